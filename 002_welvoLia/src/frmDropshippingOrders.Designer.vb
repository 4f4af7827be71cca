<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDropshippingOrders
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
        Me.components = New System.ComponentModel.Container()
        Me.adgvDropshippingOrders = New Zuby.ADGV.AdvancedDataGridView()
        Me.cmsDropshippingOrders = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiDropshippingOrderSend = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiGetDropshippingOrderTracking = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmbDropshippingInterface = New System.Windows.Forms.ComboBox()
        Me.cmbStatus = New System.Windows.Forms.ComboBox()
        Me.adgvDropshippingOrdersSearch = New Zuby.ADGV.AdvancedDataGridViewSearchToolBar()
        Me.lblDatensaetze = New System.Windows.Forms.Label()
        Me.cmbDropshippingKanalName = New System.Windows.Forms.ComboBox()
        Me.btnDropshippingOrderSend = New System.Windows.Forms.Button()
        Me.btnDropshippingOrderGetTracking = New System.Windows.Forms.Button()
        Me.btnOrderStatus = New System.Windows.Forms.Button()
        CType(Me.adgvDropshippingOrders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsDropshippingOrders.SuspendLayout()
        Me.SuspendLayout()
        '
        'adgvDropshippingOrders
        '
        Me.adgvDropshippingOrders.AllowUserToAddRows = False
        Me.adgvDropshippingOrders.AllowUserToDeleteRows = False
        Me.adgvDropshippingOrders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.adgvDropshippingOrders.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.adgvDropshippingOrders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.adgvDropshippingOrders.ContextMenuStrip = Me.cmsDropshippingOrders
        Me.adgvDropshippingOrders.FilterAndSortEnabled = True
        Me.adgvDropshippingOrders.FilterStringChangedInvokeBeforeDatasourceUpdate = True
        Me.adgvDropshippingOrders.Location = New System.Drawing.Point(12, 77)
        Me.adgvDropshippingOrders.Name = "adgvDropshippingOrders"
        Me.adgvDropshippingOrders.ReadOnly = True
        Me.adgvDropshippingOrders.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.adgvDropshippingOrders.RowHeadersVisible = False
        Me.adgvDropshippingOrders.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToFirstHeader
        Me.adgvDropshippingOrders.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.adgvDropshippingOrders.Size = New System.Drawing.Size(984, 443)
        Me.adgvDropshippingOrders.SortStringChangedInvokeBeforeDatasourceUpdate = True
        Me.adgvDropshippingOrders.TabIndex = 5
        '
        'cmsDropshippingOrders
        '
        Me.cmsDropshippingOrders.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiDropshippingOrderSend, Me.tsmiGetDropshippingOrderTracking, Me.StatusToolStripMenuItem})
        Me.cmsDropshippingOrders.Name = "cmsDropshippingOrders"
        Me.cmsDropshippingOrders.Size = New System.Drawing.Size(171, 70)
        '
        'tsmiDropshippingOrderSend
        '
        Me.tsmiDropshippingOrderSend.Name = "tsmiDropshippingOrderSend"
        Me.tsmiDropshippingOrderSend.Size = New System.Drawing.Size(170, 22)
        Me.tsmiDropshippingOrderSend.Text = "Bestellung senden"
        '
        'tsmiGetDropshippingOrderTracking
        '
        Me.tsmiGetDropshippingOrderTracking.Name = "tsmiGetDropshippingOrderTracking"
        Me.tsmiGetDropshippingOrderTracking.Size = New System.Drawing.Size(170, 22)
        Me.tsmiGetDropshippingOrderTracking.Text = "Tracking anfragen"
        '
        'StatusToolStripMenuItem
        '
        Me.StatusToolStripMenuItem.Name = "StatusToolStripMenuItem"
        Me.StatusToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.StatusToolStripMenuItem.Text = "Status"
        '
        'cmbDropshippingInterface
        '
        Me.cmbDropshippingInterface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDropshippingInterface.FormattingEnabled = True
        Me.cmbDropshippingInterface.Items.AddRange(New Object() {"", "Flora@Home", "EDC"})
        Me.cmbDropshippingInterface.Location = New System.Drawing.Point(12, 30)
        Me.cmbDropshippingInterface.Name = "cmbDropshippingInterface"
        Me.cmbDropshippingInterface.Size = New System.Drawing.Size(228, 21)
        Me.cmbDropshippingInterface.TabIndex = 0
        '
        'cmbStatus
        '
        Me.cmbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStatus.FormattingEnabled = True
        Me.cmbStatus.Items.AddRange(New Object() {"Offen", "Freigegeben", "Abgeschlossen"})
        Me.cmbStatus.Location = New System.Drawing.Point(480, 30)
        Me.cmbStatus.Name = "cmbStatus"
        Me.cmbStatus.Size = New System.Drawing.Size(228, 21)
        Me.cmbStatus.TabIndex = 2
        '
        'adgvDropshippingOrdersSearch
        '
        Me.adgvDropshippingOrdersSearch.AllowMerge = False
        Me.adgvDropshippingOrdersSearch.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.adgvDropshippingOrdersSearch.Location = New System.Drawing.Point(0, 0)
        Me.adgvDropshippingOrdersSearch.MaximumSize = New System.Drawing.Size(0, 27)
        Me.adgvDropshippingOrdersSearch.MinimumSize = New System.Drawing.Size(0, 27)
        Me.adgvDropshippingOrdersSearch.Name = "adgvDropshippingOrdersSearch"
        Me.adgvDropshippingOrdersSearch.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.adgvDropshippingOrdersSearch.Size = New System.Drawing.Size(1008, 27)
        Me.adgvDropshippingOrdersSearch.TabIndex = 6
        Me.adgvDropshippingOrdersSearch.Text = "AdvancedDataGridViewSearchToolBar1"
        '
        'lblDatensaetze
        '
        Me.lblDatensaetze.AutoSize = True
        Me.lblDatensaetze.Location = New System.Drawing.Point(12, 61)
        Me.lblDatensaetze.Name = "lblDatensaetze"
        Me.lblDatensaetze.Size = New System.Drawing.Size(84, 13)
        Me.lblDatensaetze.TabIndex = 7
        Me.lblDatensaetze.Text = "Datensätze: n/a"
        '
        'cmbDropshippingKanalName
        '
        Me.cmbDropshippingKanalName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDropshippingKanalName.FormattingEnabled = True
        Me.cmbDropshippingKanalName.Location = New System.Drawing.Point(246, 30)
        Me.cmbDropshippingKanalName.Name = "cmbDropshippingKanalName"
        Me.cmbDropshippingKanalName.Size = New System.Drawing.Size(228, 21)
        Me.cmbDropshippingKanalName.TabIndex = 8
        '
        'btnDropshippingOrderSend
        '
        Me.btnDropshippingOrderSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDropshippingOrderSend.Location = New System.Drawing.Point(873, 526)
        Me.btnDropshippingOrderSend.Name = "btnDropshippingOrderSend"
        Me.btnDropshippingOrderSend.Size = New System.Drawing.Size(123, 23)
        Me.btnDropshippingOrderSend.TabIndex = 9
        Me.btnDropshippingOrderSend.Text = "Bestellung senden"
        Me.btnDropshippingOrderSend.UseVisualStyleBackColor = True
        '
        'btnDropshippingOrderGetTracking
        '
        Me.btnDropshippingOrderGetTracking.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDropshippingOrderGetTracking.Location = New System.Drawing.Point(744, 526)
        Me.btnDropshippingOrderGetTracking.Name = "btnDropshippingOrderGetTracking"
        Me.btnDropshippingOrderGetTracking.Size = New System.Drawing.Size(123, 23)
        Me.btnDropshippingOrderGetTracking.TabIndex = 10
        Me.btnDropshippingOrderGetTracking.Text = "Tracking anfragen"
        Me.btnDropshippingOrderGetTracking.UseVisualStyleBackColor = True
        '
        'btnOrderStatus
        '
        Me.btnOrderStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOrderStatus.Location = New System.Drawing.Point(661, 526)
        Me.btnOrderStatus.Name = "btnOrderStatus"
        Me.btnOrderStatus.Size = New System.Drawing.Size(77, 23)
        Me.btnOrderStatus.TabIndex = 11
        Me.btnOrderStatus.Text = "Status"
        Me.btnOrderStatus.UseVisualStyleBackColor = True
        '
        'frmDropshippingOrders
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 561)
        Me.Controls.Add(Me.btnOrderStatus)
        Me.Controls.Add(Me.btnDropshippingOrderGetTracking)
        Me.Controls.Add(Me.btnDropshippingOrderSend)
        Me.Controls.Add(Me.cmbDropshippingKanalName)
        Me.Controls.Add(Me.lblDatensaetze)
        Me.Controls.Add(Me.adgvDropshippingOrdersSearch)
        Me.Controls.Add(Me.adgvDropshippingOrders)
        Me.Controls.Add(Me.cmbStatus)
        Me.Controls.Add(Me.cmbDropshippingInterface)
        Me.Name = "frmDropshippingOrders"
        Me.Text = "frmDropshippingOrders"
        CType(Me.adgvDropshippingOrders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsDropshippingOrders.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents adgvDropshippingOrders As Zuby.ADGV.AdvancedDataGridView
    Friend WithEvents cmbDropshippingInterface As ComboBox
    Friend WithEvents cmbStatus As ComboBox
    Friend WithEvents adgvDropshippingOrdersSearch As Zuby.ADGV.AdvancedDataGridViewSearchToolBar
    Friend WithEvents lblDatensaetze As Label
    Friend WithEvents cmbDropshippingKanalName As ComboBox
    Friend WithEvents btnDropshippingOrderSend As Button
    Friend WithEvents cmsDropshippingOrders As ContextMenuStrip
    Friend WithEvents tsmiDropshippingOrderSend As ToolStripMenuItem
    Friend WithEvents btnDropshippingOrderGetTracking As Button
    Friend WithEvents tsmiGetDropshippingOrderTracking As ToolStripMenuItem
    Friend WithEvents btnOrderStatus As Button
    Friend WithEvents StatusToolStripMenuItem As ToolStripMenuItem
End Class
