<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutomatikWorker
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpWorkerkontrolle = New System.Windows.Forms.TabPage()
        Me.txtWorker = New System.Windows.Forms.TextBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblTitel = New System.Windows.Forms.Label()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.AutoWorker = New System.ComponentModel.BackgroundWorker()
        Me.WorkerTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.tpWorkerkontrolle.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpWorkerkontrolle)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1008, 561)
        Me.TabControl1.TabIndex = 0
        '
        'tpWorkerkontrolle
        '
        Me.tpWorkerkontrolle.Controls.Add(Me.txtWorker)
        Me.tpWorkerkontrolle.Controls.Add(Me.lblStatus)
        Me.tpWorkerkontrolle.Controls.Add(Me.lblTitel)
        Me.tpWorkerkontrolle.Controls.Add(Me.cmdStop)
        Me.tpWorkerkontrolle.Controls.Add(Me.cmdStart)
        Me.tpWorkerkontrolle.Location = New System.Drawing.Point(4, 22)
        Me.tpWorkerkontrolle.Name = "tpWorkerkontrolle"
        Me.tpWorkerkontrolle.Padding = New System.Windows.Forms.Padding(3)
        Me.tpWorkerkontrolle.Size = New System.Drawing.Size(1000, 535)
        Me.tpWorkerkontrolle.TabIndex = 0
        Me.tpWorkerkontrolle.Text = "Workerkontrolle"
        Me.tpWorkerkontrolle.UseVisualStyleBackColor = True
        '
        'txtWorker
        '
        Me.txtWorker.Location = New System.Drawing.Point(8, 6)
        Me.txtWorker.Multiline = True
        Me.txtWorker.Name = "txtWorker"
        Me.txtWorker.Size = New System.Drawing.Size(813, 521)
        Me.txtWorker.TabIndex = 5
        '
        'lblStatus
        '
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(830, 70)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(156, 18)
        Me.lblStatus.TabIndex = 4
        Me.lblStatus.Text = "Beendet"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTitel
        '
        Me.lblTitel.AutoSize = True
        Me.lblTitel.Location = New System.Drawing.Point(827, 7)
        Me.lblTitel.Name = "lblTitel"
        Me.lblTitel.Size = New System.Drawing.Size(91, 39)
        Me.lblTitel.TabIndex = 3
        Me.lblTitel.Text = "Manueller Worker" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Aktueller Status:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'cmdStop
        '
        Me.cmdStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStop.Location = New System.Drawing.Point(830, 106)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(75, 23)
        Me.cmdStop.TabIndex = 1
        Me.cmdStop.Text = "Stop"
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'cmdStart
        '
        Me.cmdStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStart.Location = New System.Drawing.Point(911, 106)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(75, 23)
        Me.cmdStart.TabIndex = 0
        Me.cmdStart.Text = "Starten"
        Me.cmdStart.UseVisualStyleBackColor = True
        '
        'AutoWorker
        '
        Me.AutoWorker.WorkerReportsProgress = True
        Me.AutoWorker.WorkerSupportsCancellation = True
        '
        'WorkerTimer
        '
        Me.WorkerTimer.Interval = 300000
        '
        'frmAutomatikWorker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 561)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmAutomatikWorker"
        Me.Text = "frmAutomatikWorker"
        Me.TabControl1.ResumeLayout(False)
        Me.tpWorkerkontrolle.ResumeLayout(False)
        Me.tpWorkerkontrolle.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents tpWorkerkontrolle As TabPage
    Friend WithEvents cmdStart As Button
    Friend WithEvents cmdStop As Button
    Friend WithEvents lblTitel As Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents txtWorker As System.Windows.Forms.TextBox
    Friend WithEvents AutoWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents WorkerTimer As Timer
End Class
