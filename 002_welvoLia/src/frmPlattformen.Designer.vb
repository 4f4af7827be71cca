<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlattformen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Artikel")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Bestellungen")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Marktplätze", 3, 3, New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2})
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Artikel")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Bestellungen")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Dropshipping", New System.Windows.Forms.TreeNode() {TreeNode4, TreeNode5})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPlattformen))
        Me.Mainsplit = New System.Windows.Forms.SplitContainer()
        Me.tvPlattformen = New System.Windows.Forms.TreeView()
        Me.ilPlattformen = New System.Windows.Forms.ImageList(Me.components)
        Me.btnAbgleichStarten = New System.Windows.Forms.Button()
        CType(Me.Mainsplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Mainsplit.Panel1.SuspendLayout()
        Me.Mainsplit.SuspendLayout()
        Me.SuspendLayout()
        '
        'Mainsplit
        '
        Me.Mainsplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Mainsplit.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.Mainsplit.Location = New System.Drawing.Point(0, 0)
        Me.Mainsplit.Name = "Mainsplit"
        '
        'Mainsplit.Panel1
        '
        Me.Mainsplit.Panel1.Controls.Add(Me.tvPlattformen)
        Me.Mainsplit.Panel1.Controls.Add(Me.btnAbgleichStarten)
        Me.Mainsplit.Panel1MinSize = 275
        Me.Mainsplit.Size = New System.Drawing.Size(1172, 585)
        Me.Mainsplit.SplitterDistance = 275
        Me.Mainsplit.TabIndex = 0
        '
        'tvPlattformen
        '
        Me.tvPlattformen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.tvPlattformen.ImageIndex = 0
        Me.tvPlattformen.ImageList = Me.ilPlattformen
        Me.tvPlattformen.Location = New System.Drawing.Point(3, 3)
        Me.tvPlattformen.Name = "tvPlattformen"
        TreeNode1.ImageKey = "text-editor.png"
        TreeNode1.Name = "hnMarketplaceArtikel"
        TreeNode1.SelectedImageKey = "text-editor.png"
        TreeNode1.Text = "Artikel"
        TreeNode2.ImageKey = "my_documents.png"
        TreeNode2.Name = "hnMarketplaceOrders"
        TreeNode2.SelectedImageKey = "my_documents.png"
        TreeNode2.Text = "Bestellungen"
        TreeNode3.ImageIndex = 3
        TreeNode3.Name = "hnMarketplace"
        TreeNode3.SelectedImageIndex = 3
        TreeNode3.Text = "Marktplätze"
        TreeNode4.ImageKey = "text-editor.png"
        TreeNode4.Name = "hnDropshippingArtikel"
        TreeNode4.SelectedImageKey = "text-editor.png"
        TreeNode4.Text = "Artikel"
        TreeNode5.ImageKey = "my_documents.png"
        TreeNode5.Name = "hnDropshippingOrders"
        TreeNode5.SelectedImageKey = "my_documents.png"
        TreeNode5.Text = "Bestellungen"
        TreeNode6.ImageKey = "warehause.png"
        TreeNode6.Name = "hnDropshipping"
        TreeNode6.SelectedImageKey = "warehause.png"
        TreeNode6.Text = "Dropshipping"
        Me.tvPlattformen.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode3, TreeNode6})
        Me.tvPlattformen.SelectedImageIndex = 0
        Me.tvPlattformen.ShowLines = False
        Me.tvPlattformen.ShowPlusMinus = False
        Me.tvPlattformen.Size = New System.Drawing.Size(269, 541)
        Me.tvPlattformen.TabIndex = 1
        '
        'ilPlattformen
        '
        Me.ilPlattformen.ImageStream = CType(resources.GetObject("ilPlattformen.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilPlattformen.TransparentColor = System.Drawing.Color.Transparent
        Me.ilPlattformen.Images.SetKeyName(0, "text-editor.png")
        Me.ilPlattformen.Images.SetKeyName(1, "warehause.png")
        Me.ilPlattformen.Images.SetKeyName(2, "kfm.png")
        Me.ilPlattformen.Images.SetKeyName(3, "kfm_home.png")
        Me.ilPlattformen.Images.SetKeyName(4, "my_documents.png")
        '
        'btnAbgleichStarten
        '
        Me.btnAbgleichStarten.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbgleichStarten.Location = New System.Drawing.Point(12, 550)
        Me.btnAbgleichStarten.Name = "btnAbgleichStarten"
        Me.btnAbgleichStarten.Size = New System.Drawing.Size(250, 23)
        Me.btnAbgleichStarten.TabIndex = 0
        Me.btnAbgleichStarten.Text = "Abgleich starten"
        Me.btnAbgleichStarten.UseVisualStyleBackColor = True
        '
        'frmPlattformen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1172, 585)
        Me.Controls.Add(Me.Mainsplit)
        Me.Name = "frmPlattformen"
        Me.Text = "frmPlattformen"
        Me.Mainsplit.Panel1.ResumeLayout(False)
        CType(Me.Mainsplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Mainsplit.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Mainsplit As SplitContainer
    Friend WithEvents btnAbgleichStarten As Button
    Friend WithEvents tvPlattformen As TreeView
    Friend WithEvents ilPlattformen As ImageList
End Class
