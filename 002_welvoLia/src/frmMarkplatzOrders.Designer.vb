<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMarkplatzOrders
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
        Me.adgvMarketplaceOrders = New Zuby.ADGV.AdvancedDataGridView()
        Me.btnOrderStatus = New System.Windows.Forms.Button()
        Me.btnDropshippingOrderGetTracking = New System.Windows.Forms.Button()
        Me.btnMarketplaceOrdersGet = New System.Windows.Forms.Button()
        Me.cmbMarktKanalName = New System.Windows.Forms.ComboBox()
        Me.lblDatensaetze = New System.Windows.Forms.Label()
        Me.adgvMarketplaceOrdersSearch = New Zuby.ADGV.AdvancedDataGridViewSearchToolBar()
        Me.cmbStatus = New System.Windows.Forms.ComboBox()
        Me.cmbMarktInterface = New System.Windows.Forms.ComboBox()
        Me.dtpSinceDate = New System.Windows.Forms.DateTimePicker()
        CType(Me.adgvMarketplaceOrders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'adgvMarketplaceOrders
        '
        Me.adgvMarketplaceOrders.AllowUserToAddRows = False
        Me.adgvMarketplaceOrders.AllowUserToDeleteRows = False
        Me.adgvMarketplaceOrders.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.adgvMarketplaceOrders.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.adgvMarketplaceOrders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.adgvMarketplaceOrders.FilterAndSortEnabled = True
        Me.adgvMarketplaceOrders.FilterStringChangedInvokeBeforeDatasourceUpdate = True
        Me.adgvMarketplaceOrders.Location = New System.Drawing.Point(12, 83)
        Me.adgvMarketplaceOrders.Name = "adgvMarketplaceOrders"
        Me.adgvMarketplaceOrders.ReadOnly = True
        Me.adgvMarketplaceOrders.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.adgvMarketplaceOrders.RowHeadersVisible = False
        Me.adgvMarketplaceOrders.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToFirstHeader
        Me.adgvMarketplaceOrders.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.adgvMarketplaceOrders.Size = New System.Drawing.Size(984, 443)
        Me.adgvMarketplaceOrders.SortStringChangedInvokeBeforeDatasourceUpdate = True
        Me.adgvMarketplaceOrders.TabIndex = 14
        '
        'btnOrderStatus
        '
        Me.btnOrderStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOrderStatus.Location = New System.Drawing.Point(12, 532)
        Me.btnOrderStatus.Name = "btnOrderStatus"
        Me.btnOrderStatus.Size = New System.Drawing.Size(77, 23)
        Me.btnOrderStatus.TabIndex = 20
        Me.btnOrderStatus.Text = "Status"
        Me.btnOrderStatus.UseVisualStyleBackColor = True
        '
        'btnDropshippingOrderGetTracking
        '
        Me.btnDropshippingOrderGetTracking.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDropshippingOrderGetTracking.Location = New System.Drawing.Point(95, 532)
        Me.btnDropshippingOrderGetTracking.Name = "btnDropshippingOrderGetTracking"
        Me.btnDropshippingOrderGetTracking.Size = New System.Drawing.Size(123, 23)
        Me.btnDropshippingOrderGetTracking.TabIndex = 19
        Me.btnDropshippingOrderGetTracking.Text = "Tracking senden"
        Me.btnDropshippingOrderGetTracking.UseVisualStyleBackColor = True
        '
        'btnMarketplaceOrdersGet
        '
        Me.btnMarketplaceOrdersGet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMarketplaceOrdersGet.Location = New System.Drawing.Point(873, 532)
        Me.btnMarketplaceOrdersGet.Name = "btnMarketplaceOrdersGet"
        Me.btnMarketplaceOrdersGet.Size = New System.Drawing.Size(123, 23)
        Me.btnMarketplaceOrdersGet.TabIndex = 18
        Me.btnMarketplaceOrdersGet.Text = "Bestellungen abholen"
        Me.btnMarketplaceOrdersGet.UseVisualStyleBackColor = True
        '
        'cmbMarktKanalName
        '
        Me.cmbMarktKanalName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMarktKanalName.FormattingEnabled = True
        Me.cmbMarktKanalName.Location = New System.Drawing.Point(246, 36)
        Me.cmbMarktKanalName.Name = "cmbMarktKanalName"
        Me.cmbMarktKanalName.Size = New System.Drawing.Size(228, 21)
        Me.cmbMarktKanalName.TabIndex = 17
        '
        'lblDatensaetze
        '
        Me.lblDatensaetze.AutoSize = True
        Me.lblDatensaetze.Location = New System.Drawing.Point(12, 67)
        Me.lblDatensaetze.Name = "lblDatensaetze"
        Me.lblDatensaetze.Size = New System.Drawing.Size(84, 13)
        Me.lblDatensaetze.TabIndex = 16
        Me.lblDatensaetze.Text = "Datensätze: n/a"
        '
        'adgvMarketplaceOrdersSearch
        '
        Me.adgvMarketplaceOrdersSearch.AllowMerge = False
        Me.adgvMarketplaceOrdersSearch.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.adgvMarketplaceOrdersSearch.Location = New System.Drawing.Point(0, 0)
        Me.adgvMarketplaceOrdersSearch.MaximumSize = New System.Drawing.Size(0, 27)
        Me.adgvMarketplaceOrdersSearch.MinimumSize = New System.Drawing.Size(0, 27)
        Me.adgvMarketplaceOrdersSearch.Name = "adgvMarketplaceOrdersSearch"
        Me.adgvMarketplaceOrdersSearch.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.adgvMarketplaceOrdersSearch.Size = New System.Drawing.Size(1008, 27)
        Me.adgvMarketplaceOrdersSearch.TabIndex = 15
        Me.adgvMarketplaceOrdersSearch.Text = "AdvancedDataGridViewSearchToolBar1"
        '
        'cmbStatus
        '
        Me.cmbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStatus.FormattingEnabled = True
        Me.cmbStatus.Items.AddRange(New Object() {"Offen", "Freigegeben", "Abgeschlossen", "Storniert"})
        Me.cmbStatus.Location = New System.Drawing.Point(480, 36)
        Me.cmbStatus.Name = "cmbStatus"
        Me.cmbStatus.Size = New System.Drawing.Size(228, 21)
        Me.cmbStatus.TabIndex = 13
        '
        'cmbMarktInterface
        '
        Me.cmbMarktInterface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMarktInterface.FormattingEnabled = True
        Me.cmbMarktInterface.Items.AddRange(New Object() {""})
        Me.cmbMarktInterface.Location = New System.Drawing.Point(12, 36)
        Me.cmbMarktInterface.Name = "cmbMarktInterface"
        Me.cmbMarktInterface.Size = New System.Drawing.Size(228, 21)
        Me.cmbMarktInterface.TabIndex = 12
        '
        'dtpSinceDate
        '
        Me.dtpSinceDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpSinceDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpSinceDate.Location = New System.Drawing.Point(774, 535)
        Me.dtpSinceDate.MinDate = New Date(2020, 1, 1, 0, 0, 0, 0)
        Me.dtpSinceDate.Name = "dtpSinceDate"
        Me.dtpSinceDate.Size = New System.Drawing.Size(93, 20)
        Me.dtpSinceDate.TabIndex = 21
        '
        'frmMarkplatzOrders
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 561)
        Me.Controls.Add(Me.dtpSinceDate)
        Me.Controls.Add(Me.adgvMarketplaceOrders)
        Me.Controls.Add(Me.btnOrderStatus)
        Me.Controls.Add(Me.btnDropshippingOrderGetTracking)
        Me.Controls.Add(Me.btnMarketplaceOrdersGet)
        Me.Controls.Add(Me.cmbMarktKanalName)
        Me.Controls.Add(Me.lblDatensaetze)
        Me.Controls.Add(Me.adgvMarketplaceOrdersSearch)
        Me.Controls.Add(Me.cmbStatus)
        Me.Controls.Add(Me.cmbMarktInterface)
        Me.Name = "frmMarkplatzOrders"
        Me.Text = "frmMarkplatzOrders"
        CType(Me.adgvMarketplaceOrders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents adgvMarketplaceOrders As Zuby.ADGV.AdvancedDataGridView
    Friend WithEvents btnOrderStatus As Button
    Friend WithEvents btnDropshippingOrderGetTracking As Button
    Friend WithEvents btnMarketplaceOrdersGet As Button
    Friend WithEvents cmbMarktKanalName As ComboBox
    Friend WithEvents lblDatensaetze As Label
    Friend WithEvents adgvMarketplaceOrdersSearch As Zuby.ADGV.AdvancedDataGridViewSearchToolBar
    Friend WithEvents cmbStatus As ComboBox
    Friend WithEvents cmbMarktInterface As ComboBox
    Friend WithEvents dtpSinceDate As DateTimePicker
End Class
