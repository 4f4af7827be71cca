<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMarktplatzArtikel
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        adgvMarktArticles = New Zuby.ADGV.AdvancedDataGridView()
        lblDatensaetze = New Label()
        adgvMarktArticlesSearch = New Zuby.ADGV.AdvancedDataGridViewSearchToolBar()
        cmbMarktKanalName = New ComboBox()
        cmbMarktInterface = New ComboBox()
        cmdArtikelSenden = New Button()
        cmdDeleteArtikel = New Button()
        CType(adgvMarktArticles, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' adgvMarktArticles
        ' 
        adgvMarktArticles.AllowUserToAddRows = False
        adgvMarktArticles.AllowUserToDeleteRows = False
        adgvMarktArticles.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        adgvMarktArticles.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        adgvMarktArticles.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        adgvMarktArticles.FilterAndSortEnabled = True
        adgvMarktArticles.FilterStringChangedInvokeBeforeDatasourceUpdate = True
        adgvMarktArticles.Location = New Point(12, 83)
        adgvMarktArticles.Name = "adgvMarktArticles"
        adgvMarktArticles.ReadOnly = True
        adgvMarktArticles.RightToLeft = RightToLeft.No
        adgvMarktArticles.RowHeadersVisible = False
        adgvMarktArticles.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToFirstHeader
        adgvMarktArticles.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        adgvMarktArticles.Size = New Size(984, 443)
        adgvMarktArticles.SortStringChangedInvokeBeforeDatasourceUpdate = True
        adgvMarktArticles.TabIndex = 23
        ' 
        ' lblDatensaetze
        ' 
        lblDatensaetze.AutoSize = True
        lblDatensaetze.Location = New Point(12, 60)
        lblDatensaetze.Name = "lblDatensaetze"
        lblDatensaetze.Size = New Size(84, 13)
        lblDatensaetze.TabIndex = 21
        lblDatensaetze.Text = "Datensätze: n/a"
        ' 
        ' adgvMarktArticlesSearch
        ' 
        adgvMarktArticlesSearch.AllowMerge = False
        adgvMarktArticlesSearch.GripStyle = ToolStripGripStyle.Hidden
        adgvMarktArticlesSearch.Location = New Point(0, 0)
        adgvMarktArticlesSearch.MaximumSize = New Size(0, 27)
        adgvMarktArticlesSearch.MinimumSize = New Size(0, 27)
        adgvMarktArticlesSearch.Name = "adgvMarktArticlesSearch"
        adgvMarktArticlesSearch.RenderMode = ToolStripRenderMode.Professional
        adgvMarktArticlesSearch.Size = New Size(1008, 27)
        adgvMarktArticlesSearch.TabIndex = 20
        adgvMarktArticlesSearch.Text = "AdvancedDataGridViewSearchToolBar1"
        ' 
        ' cmbMarktKanalName
        ' 
        cmbMarktKanalName.DropDownStyle = ComboBoxStyle.DropDownList
        cmbMarktKanalName.FormattingEnabled = True
        cmbMarktKanalName.Location = New Point(203, 36)
        cmbMarktKanalName.Name = "cmbMarktKanalName"
        cmbMarktKanalName.Size = New Size(172, 21)
        cmbMarktKanalName.TabIndex = 19
        ' 
        ' cmbMarktInterface
        ' 
        cmbMarktInterface.DropDownStyle = ComboBoxStyle.DropDownList
        cmbMarktInterface.FormattingEnabled = True
        cmbMarktInterface.Items.AddRange(New Object() {""})
        cmbMarktInterface.Location = New Point(12, 36)
        cmbMarktInterface.Name = "cmbMarktInterface"
        cmbMarktInterface.Size = New Size(185, 21)
        cmbMarktInterface.TabIndex = 17
        ' 
        ' cmdArtikelSenden
        ' 
        cmdArtikelSenden.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdArtikelSenden.Location = New Point(881, 532)
        cmdArtikelSenden.Name = "cmdArtikelSenden"
        cmdArtikelSenden.Size = New Size(115, 23)
        cmdArtikelSenden.TabIndex = 24
        cmdArtikelSenden.Text = "Artikel senden"
        cmdArtikelSenden.UseVisualStyleBackColor = True
        ' 
        ' cmdDeleteArtikel
        ' 
        cmdDeleteArtikel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdDeleteArtikel.Location = New Point(760, 532)
        cmdDeleteArtikel.Name = "cmdDeleteArtikel"
        cmdDeleteArtikel.Size = New Size(115, 23)
        cmdDeleteArtikel.TabIndex = 25
        cmdDeleteArtikel.Text = "Artikel löschen"
        cmdDeleteArtikel.UseVisualStyleBackColor = True
        ' 
        ' frmMarktplatzArtikel
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1008, 561)
        Controls.Add(cmdDeleteArtikel)
        Controls.Add(cmdArtikelSenden)
        Controls.Add(adgvMarktArticles)
        Controls.Add(lblDatensaetze)
        Controls.Add(adgvMarktArticlesSearch)
        Controls.Add(cmbMarktKanalName)
        Controls.Add(cmbMarktInterface)
        Name = "frmMarktplatzArtikel"
        Text = "frmMarktplatzArtikel"
        CType(adgvMarktArticles, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents adgvMarktArticles As Zuby.ADGV.AdvancedDataGridView
    Friend WithEvents lblDatensaetze As Label
    Friend WithEvents adgvMarktArticlesSearch As Zuby.ADGV.AdvancedDataGridViewSearchToolBar
    Friend WithEvents cmbMarktKanalName As ComboBox
    Friend WithEvents cmbMarktInterface As ComboBox
    Friend WithEvents cmdArtikelSenden As Button
    Friend WithEvents cmdDeleteArtikel As Button
End Class
