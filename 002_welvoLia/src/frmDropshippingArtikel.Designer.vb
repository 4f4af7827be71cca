<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDropshippingArtikel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.cmbDropshippingKanalName = New System.Windows.Forms.ComboBox()
        Me.cmbDropshippingArticleSelector = New System.Windows.Forms.ComboBox()
        Me.cmbDropshippingInterface = New System.Windows.Forms.ComboBox()
        Me.adgvDropshippingArticleSearch = New Zuby.ADGV.AdvancedDataGridViewSearchToolBar()
        Me.lblDatensaetze = New System.Windows.Forms.Label()
        Me.btnCreateCSVFile = New System.Windows.Forms.Button()
        Me.adgvDropshippingArticles = New Zuby.ADGV.AdvancedDataGridView()
        Me.sfdCSVImportFile = New System.Windows.Forms.SaveFileDialog()
        Me.dtpChangesSince = New System.Windows.Forms.DateTimePicker()
        Me.btnGetArticleStock = New System.Windows.Forms.Button()
        CType(Me.adgvDropshippingArticles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbDropshippingKanalName
        '
        Me.cmbDropshippingKanalName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDropshippingKanalName.FormattingEnabled = True
        Me.cmbDropshippingKanalName.Location = New System.Drawing.Point(203, 30)
        Me.cmbDropshippingKanalName.Name = "cmbDropshippingKanalName"
        Me.cmbDropshippingKanalName.Size = New System.Drawing.Size(172, 21)
        Me.cmbDropshippingKanalName.TabIndex = 8
        '
        'cmbDropshippingArticleSelector
        '
        Me.cmbDropshippingArticleSelector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDropshippingArticleSelector.FormattingEnabled = True
        Me.cmbDropshippingArticleSelector.Items.AddRange(New Object() {"Alle Artikel", "Artikel ohne Wawi zuordnung", "Artikel mit Wawi zuordnung"})
        Me.cmbDropshippingArticleSelector.Location = New System.Drawing.Point(381, 30)
        Me.cmbDropshippingArticleSelector.Name = "cmbDropshippingArticleSelector"
        Me.cmbDropshippingArticleSelector.Size = New System.Drawing.Size(170, 21)
        Me.cmbDropshippingArticleSelector.TabIndex = 7
        '
        'cmbDropshippingInterface
        '
        Me.cmbDropshippingInterface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDropshippingInterface.FormattingEnabled = True
        Me.cmbDropshippingInterface.Items.AddRange(New Object() {"", "Flora@Home", "EDC"})
        Me.cmbDropshippingInterface.Location = New System.Drawing.Point(12, 30)
        Me.cmbDropshippingInterface.Name = "cmbDropshippingInterface"
        Me.cmbDropshippingInterface.Size = New System.Drawing.Size(185, 21)
        Me.cmbDropshippingInterface.TabIndex = 6
        '
        'adgvDropshippingArticleSearch
        '
        Me.adgvDropshippingArticleSearch.AllowMerge = False
        Me.adgvDropshippingArticleSearch.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.adgvDropshippingArticleSearch.Location = New System.Drawing.Point(0, 0)
        Me.adgvDropshippingArticleSearch.MaximumSize = New System.Drawing.Size(0, 27)
        Me.adgvDropshippingArticleSearch.MinimumSize = New System.Drawing.Size(0, 27)
        Me.adgvDropshippingArticleSearch.Name = "adgvDropshippingArticleSearch"
        Me.adgvDropshippingArticleSearch.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.adgvDropshippingArticleSearch.Size = New System.Drawing.Size(1008, 27)
        Me.adgvDropshippingArticleSearch.TabIndex = 12
        Me.adgvDropshippingArticleSearch.Text = "AdvancedDataGridViewSearchToolBar1"
        '
        'lblDatensaetze
        '
        Me.lblDatensaetze.AutoSize = True
        Me.lblDatensaetze.Location = New System.Drawing.Point(12, 54)
        Me.lblDatensaetze.Name = "lblDatensaetze"
        Me.lblDatensaetze.Size = New System.Drawing.Size(84, 13)
        Me.lblDatensaetze.TabIndex = 13
        Me.lblDatensaetze.Text = "Datensätze: n/a"
        '
        'btnCreateCSVFile
        '
        Me.btnCreateCSVFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCreateCSVFile.Location = New System.Drawing.Point(12, 526)
        Me.btnCreateCSVFile.Name = "btnCreateCSVFile"
        Me.btnCreateCSVFile.Size = New System.Drawing.Size(119, 23)
        Me.btnCreateCSVFile.TabIndex = 14
        Me.btnCreateCSVFile.Text = "CSV erstellen"
        Me.btnCreateCSVFile.UseVisualStyleBackColor = True
        '
        'adgvDropshippingArticles
        '
        Me.adgvDropshippingArticles.AllowUserToAddRows = False
        Me.adgvDropshippingArticles.AllowUserToDeleteRows = False
        Me.adgvDropshippingArticles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.adgvDropshippingArticles.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.adgvDropshippingArticles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.adgvDropshippingArticles.FilterAndSortEnabled = True
        Me.adgvDropshippingArticles.FilterStringChangedInvokeBeforeDatasourceUpdate = True
        Me.adgvDropshippingArticles.Location = New System.Drawing.Point(12, 77)
        Me.adgvDropshippingArticles.Name = "adgvDropshippingArticles"
        Me.adgvDropshippingArticles.ReadOnly = True
        Me.adgvDropshippingArticles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.adgvDropshippingArticles.RowHeadersVisible = False
        Me.adgvDropshippingArticles.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToFirstHeader
        Me.adgvDropshippingArticles.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.adgvDropshippingArticles.Size = New System.Drawing.Size(984, 443)
        Me.adgvDropshippingArticles.SortStringChangedInvokeBeforeDatasourceUpdate = True
        Me.adgvDropshippingArticles.TabIndex = 15
        '
        'sfdCSVImportFile
        '
        Me.sfdCSVImportFile.DefaultExt = "csv"
        Me.sfdCSVImportFile.Filter = "CSV Files (*.csv*)|*.csv|Alle Dateien|*.*"
        '
        'dtpChangesSince
        '
        Me.dtpChangesSince.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpChangesSince.Location = New System.Drawing.Point(557, 31)
        Me.dtpChangesSince.Name = "dtpChangesSince"
        Me.dtpChangesSince.Size = New System.Drawing.Size(92, 20)
        Me.dtpChangesSince.TabIndex = 16
        '
        'btnGetArticleStock
        '
        Me.btnGetArticleStock.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGetArticleStock.Location = New System.Drawing.Point(884, 526)
        Me.btnGetArticleStock.Name = "btnGetArticleStock"
        Me.btnGetArticleStock.Size = New System.Drawing.Size(112, 23)
        Me.btnGetArticleStock.TabIndex = 17
        Me.btnGetArticleStock.Text = "Bestand abfragen"
        Me.btnGetArticleStock.UseVisualStyleBackColor = True
        '
        'frmDropshippingArtikel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 561)
        Me.Controls.Add(Me.btnGetArticleStock)
        Me.Controls.Add(Me.dtpChangesSince)
        Me.Controls.Add(Me.adgvDropshippingArticles)
        Me.Controls.Add(Me.btnCreateCSVFile)
        Me.Controls.Add(Me.lblDatensaetze)
        Me.Controls.Add(Me.adgvDropshippingArticleSearch)
        Me.Controls.Add(Me.cmbDropshippingKanalName)
        Me.Controls.Add(Me.cmbDropshippingArticleSelector)
        Me.Controls.Add(Me.cmbDropshippingInterface)
        Me.Name = "frmDropshippingArtikel"
        Me.Text = "frmDropshippingArtikel"
        CType(Me.adgvDropshippingArticles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmbDropshippingKanalName As ComboBox
    Friend WithEvents cmbDropshippingArticleSelector As ComboBox
    Friend WithEvents cmbDropshippingInterface As ComboBox
    Friend WithEvents adgvDropshippingArticleSearch As Zuby.ADGV.AdvancedDataGridViewSearchToolBar
    Friend WithEvents lblDatensaetze As Label
    Friend WithEvents btnCreateCSVFile As Button
    Friend WithEvents adgvDropshippingArticles As Zuby.ADGV.AdvancedDataGridView
    Friend WithEvents sfdCSVImportFile As SaveFileDialog
    Friend WithEvents dtpChangesSince As DateTimePicker
    Friend WithEvents btnGetArticleStock As Button
End Class
