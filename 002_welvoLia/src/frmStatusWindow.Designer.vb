<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatusWindow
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
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblNummer = New System.Windows.Forms.Label()
        Me.lblObjekt = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpAllgemein = New System.Windows.Forms.TabPage()
        Me.tpLog = New System.Windows.Forms.TabPage()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tpJSON = New System.Windows.Forms.TabPage()
        Me.txtJSON = New System.Windows.Forms.TextBox()
        Me.lblAllgemeinStatus = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.tpAllgemein.SuspendLayout()
        Me.tpLog.SuspendLayout()
        Me.tpJSON.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 9)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(58, 13)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name: n/a"
        '
        'lblNummer
        '
        Me.lblNummer.AutoSize = True
        Me.lblNummer.Location = New System.Drawing.Point(12, 31)
        Me.lblNummer.Name = "lblNummer"
        Me.lblNummer.Size = New System.Drawing.Size(69, 13)
        Me.lblNummer.TabIndex = 1
        Me.lblNummer.Text = "Nummer: n/a"
        '
        'lblObjekt
        '
        Me.lblObjekt.AutoSize = True
        Me.lblObjekt.Location = New System.Drawing.Point(302, 9)
        Me.lblObjekt.Name = "lblObjekt"
        Me.lblObjekt.Size = New System.Drawing.Size(61, 13)
        Me.lblObjekt.TabIndex = 2
        Me.lblObjekt.Text = "Objekt: n/a"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpAllgemein)
        Me.TabControl1.Controls.Add(Me.tpLog)
        Me.TabControl1.Controls.Add(Me.tpJSON)
        Me.TabControl1.Location = New System.Drawing.Point(12, 57)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(440, 381)
        Me.TabControl1.TabIndex = 3
        '
        'tpAllgemein
        '
        Me.tpAllgemein.Controls.Add(Me.lblAllgemeinStatus)
        Me.tpAllgemein.Location = New System.Drawing.Point(4, 22)
        Me.tpAllgemein.Name = "tpAllgemein"
        Me.tpAllgemein.Padding = New System.Windows.Forms.Padding(3)
        Me.tpAllgemein.Size = New System.Drawing.Size(432, 355)
        Me.tpAllgemein.TabIndex = 0
        Me.tpAllgemein.Text = "Allgemein"
        Me.tpAllgemein.UseVisualStyleBackColor = True
        '
        'tpLog
        '
        Me.tpLog.Controls.Add(Me.ListView1)
        Me.tpLog.Location = New System.Drawing.Point(4, 22)
        Me.tpLog.Name = "tpLog"
        Me.tpLog.Padding = New System.Windows.Forms.Padding(3)
        Me.tpLog.Size = New System.Drawing.Size(432, 355)
        Me.tpLog.TabIndex = 1
        Me.tpLog.Text = "Logfile"
        Me.tpLog.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(3, 3)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(426, 349)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Vorgang"
        Me.ColumnHeader1.Width = 75
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Status"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Message"
        Me.ColumnHeader3.Width = 167
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Datum"
        Me.ColumnHeader4.Width = 120
        '
        'tpJSON
        '
        Me.tpJSON.Controls.Add(Me.txtJSON)
        Me.tpJSON.Location = New System.Drawing.Point(4, 22)
        Me.tpJSON.Name = "tpJSON"
        Me.tpJSON.Padding = New System.Windows.Forms.Padding(3)
        Me.tpJSON.Size = New System.Drawing.Size(432, 355)
        Me.tpJSON.TabIndex = 2
        Me.tpJSON.Text = "JSON"
        Me.tpJSON.UseVisualStyleBackColor = True
        '
        'txtJSON
        '
        Me.txtJSON.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtJSON.Location = New System.Drawing.Point(3, 3)
        Me.txtJSON.Multiline = True
        Me.txtJSON.Name = "txtJSON"
        Me.txtJSON.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtJSON.Size = New System.Drawing.Size(426, 349)
        Me.txtJSON.TabIndex = 0
        '
        'lblAllgemeinStatus
        '
        Me.lblAllgemeinStatus.AutoSize = True
        Me.lblAllgemeinStatus.Location = New System.Drawing.Point(7, 7)
        Me.lblAllgemeinStatus.Name = "lblAllgemeinStatus"
        Me.lblAllgemeinStatus.Size = New System.Drawing.Size(43, 13)
        Me.lblAllgemeinStatus.TabIndex = 0
        Me.lblAllgemeinStatus.Text = "Status: "
        '
        'frmStatusWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 450)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblObjekt)
        Me.Controls.Add(Me.lblNummer)
        Me.Controls.Add(Me.lblName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmStatusWindow"
        Me.Text = "Status"
        Me.TabControl1.ResumeLayout(False)
        Me.tpAllgemein.ResumeLayout(False)
        Me.tpAllgemein.PerformLayout()
        Me.tpLog.ResumeLayout(False)
        Me.tpJSON.ResumeLayout(False)
        Me.tpJSON.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblName As Label
    Friend WithEvents lblNummer As Label
    Friend WithEvents lblObjekt As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents tpAllgemein As TabPage
    Friend WithEvents tpLog As TabPage
    Friend WithEvents ListView1 As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents tpJSON As TabPage
    Friend WithEvents txtJSON As TextBox
    Friend WithEvents lblAllgemeinStatus As Label
End Class
