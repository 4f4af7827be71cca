''' <summary>
''' Hosts one page form at a time in the right panel of Mainsplit, picked from the tree on the left.
''' Picking a node under Dropshipping or Marktplätze builds a new form and passes it to
''' SetFormSplit, which disposes the form held in p2Form before embedding the new one. Picking
''' either group node closes the current form.
''' </summary>
Public Class frmPlattformen
    Public p2Form As Form
    Public Sub SetFormSplit(ByVal f As Form)
        If p2Form IsNot Nothing Then p2Form.Dispose()
        p2Form = f
        p2Form.FormBorderStyle = FormBorderStyle.None
        ' A form must stop being top-level before it can be added to another control's Controls
        ' collection.
        p2Form.TopLevel = False
        p2Form.Dock = System.Windows.Forms.DockStyle.Fill
        p2Form.Show()
        Mainsplit.Panel2.Controls.Add(p2Form)
    End Sub
    Private Sub frmPlattformen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        tvPlattformen.ExpandAll()
    End Sub

    Private Sub tvPlattformen_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvPlattformen.AfterSelect
        If tvPlattformen.SelectedNode.Text.ToString = "Marktplätze" Then
            If p2Form IsNot Nothing Then p2Form.Close()
        ElseIf tvPlattformen.SelectedNode.Text.ToString = "Dropshipping" Then
            If p2Form IsNot Nothing Then p2Form.Close()
        Else
            ' Leaf nodes are matched by their parent's caption and their own exact caption, so
            ' renaming a tree node stops its page from opening.
            If tvPlattformen.SelectedNode.Parent.Text = "Dropshipping" Then
                If tvPlattformen.SelectedNode.Text.ToString = "Bestellungen" Then
                    Me.SetFormSplit(New frmDropshippingOrders)
                ElseIf tvPlattformen.SelectedNode.Text.ToString = "Artikel" Then
                    Me.SetFormSplit(New frmDropshippingArtikel)
                End If
            ElseIf tvPlattformen.SelectedNode.Parent.Text = "Marktplätze" Then
                If tvPlattformen.SelectedNode.Text.ToString = "Artikel" Then
                    Me.SetFormSplit(New frmMarktplatzArtikel)
                ElseIf tvPlattformen.SelectedNode.Text.ToString = "Bestellungen" Then
                    Me.SetFormSplit(New frmMarkplatzOrders)
                End If
            End If
        End If

    End Sub

    Private Sub btnAbgleichStarten_Click(sender As Object, e As EventArgs) Handles btnAbgleichStarten.Click
        ' Shown modally, so this form waits until the worker form is closed.
        Dim frm As New frmAutomatikWorker
        frm.ShowDialog()
    End Sub


End Class
