<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Automat
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpAuto = New System.Windows.Forms.GroupBox()
        Me.lblStatusText = New System.Windows.Forms.Label()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.progressSchn = New System.Windows.Forms.ProgressBar()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.grpAuto.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpAuto
        '
        Me.grpAuto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAuto.AutoSize = True
        Me.grpAuto.Controls.Add(Me.lblStatusText)
        Me.grpAuto.Controls.Add(Me.cmdStop)
        Me.grpAuto.Controls.Add(Me.Label1)
        Me.grpAuto.Controls.Add(Me.cmdStart)
        Me.grpAuto.Controls.Add(Me.progressSchn)
        Me.grpAuto.Controls.Add(Me.lblStatus)
        Me.grpAuto.Location = New System.Drawing.Point(1, 1)
        Me.grpAuto.Name = "grpAuto"
        Me.grpAuto.Size = New System.Drawing.Size(1367, 203)
        Me.grpAuto.TabIndex = 10
        Me.grpAuto.TabStop = False
        Me.grpAuto.Text = "Automatische Schnittstellen"
        '
        'lblStatusText
        '
        Me.lblStatusText.AutoSize = True
        Me.lblStatusText.Location = New System.Drawing.Point(12, 41)
        Me.lblStatusText.Name = "lblStatusText"
        Me.lblStatusText.Size = New System.Drawing.Size(187, 13)
        Me.lblStatusText.TabIndex = 3
        Me.lblStatusText.Text = "Status des Automatischen Durchlaufs:"
        '
        'cmdStop
        '
        Me.cmdStop.Location = New System.Drawing.Point(286, 109)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(75, 75)
        Me.cmdStop.TabIndex = 5
        Me.cmdStop.Text = "Stop"
        Me.cmdStop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(202, 93)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Automatische Schnittstellen:"
        '
        'cmdStart
        '
        Me.cmdStart.Location = New System.Drawing.Point(205, 109)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(75, 75)
        Me.cmdStart.TabIndex = 2
        Me.cmdStart.Text = "Start"
        Me.cmdStart.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdStart.UseVisualStyleBackColor = True
        '
        'progressSchn
        '
        Me.progressSchn.Location = New System.Drawing.Point(205, 41)
        Me.progressSchn.Name = "progressSchn"
        Me.progressSchn.Size = New System.Drawing.Size(583, 23)
        Me.progressSchn.TabIndex = 6
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(12, 93)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(124, 13)
        Me.lblStatus.TabIndex = 4
        Me.lblStatus.Text = "Programm nicht gestartet"
        '
        'Automat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1367, 552)
        Me.Controls.Add(Me.grpAuto)
        Me.Name = "Automat"
        Me.Text = "Form2"
        Me.grpAuto.ResumeLayout(False)
        Me.grpAuto.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpAuto As System.Windows.Forms.GroupBox
    Friend WithEvents lblStatusText As System.Windows.Forms.Label
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents progressSchn As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
