' Help dialog that fills a version line when it loads, opens web pages from its links and picture,
' and closes with OK when the OK button is pressed.
Imports JTLwawiExtern
Imports System.Windows.Forms

Public Class diaHilfe

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Setting DialogResult lets a caller using ShowDialog read OK once the form closes.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub lblLink1_LinkClicked(sender As Object, e As Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLink1.LinkClicked
        ' Passing a URL to Process.Start has the shell open it in the default browser.
        System.Diagnostics.Process.Start("https://issues.vx.example")
    End Sub
    Private Sub LinkLabel2_LinkClicked(sender As Object, e As Windows.Forms.LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start("https://guide.vx.example")
    End Sub

    Private Sub diaHilfe_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim wawi As New CJTLwawiExtern
        ' The label joins three values on one line, separated by spaces: the application's product
        ' version, the version reported by the new wawi object, and verBRA.
        lblVersion.Text = "Version:" & Application.ProductVersion & "     " & _
            "Wawi: " & wawi.JTL_GetVersion & "     " & _
            "Datenbank: " & verBRA

    End Sub

    Private Sub lblDoku_LinkClicked(sender As Object, e As Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblDoku.LinkClicked
        System.Diagnostics.Process.Start("https://guide.vx.example")
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As System.EventArgs) Handles PictureBox1.Click
        System.Diagnostics.Process.Start("https://www.vx.example")
    End Sub
End Class
