<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmArtikel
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
        Me.scArtikel = New System.Windows.Forms.SplitContainer()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tslblDatensätze = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.adgvArtikelSuche = New Zuby.ADGV.AdvancedDataGridViewSearchToolBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbPlattform = New System.Windows.Forms.ComboBox()
        Me.cmbStatus = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.adgvArtikel = New Zuby.ADGV.AdvancedDataGridView()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.cmdLokalLöschen = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.pbArtikelStatus = New System.Windows.Forms.PictureBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblLetzterUpload = New System.Windows.Forms.Label()
        Me.lblFehlermeldung = New System.Windows.Forms.Label()
        Me.lblPlattform = New System.Windows.Forms.Label()
        Me.lblArtikelnummer = New System.Windows.Forms.Label()
        Me.lblArtikel = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdEinstellen = New System.Windows.Forms.Button()
        Me.cmdLöschen = New System.Windows.Forms.Button()
        Me.pbArtikelBild = New System.Windows.Forms.PictureBox()
        Me.rkMenueLVArtikel = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AktionAufPlattformToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ArtikelUpdatenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArtikelLöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.LokaleAktionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.LöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.scArtikel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scArtikel.Panel1.SuspendLayout()
        Me.scArtikel.Panel2.SuspendLayout()
        Me.scArtikel.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.adgvArtikel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.pbArtikelStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.pbArtikelBild, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.rkMenueLVArtikel.SuspendLayout()
        Me.SuspendLayout()
        '
        'scArtikel
        '
        Me.scArtikel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scArtikel.IsSplitterFixed = True
        Me.scArtikel.Location = New System.Drawing.Point(0, 0)
        Me.scArtikel.Name = "scArtikel"
        '
        'scArtikel.Panel1
        '
        Me.scArtikel.Panel1.Controls.Add(Me.StatusStrip1)
        Me.scArtikel.Panel1.Controls.Add(Me.GroupBox1)
        Me.scArtikel.Panel1.Controls.Add(Me.GroupBox2)
        '
        'scArtikel.Panel2
        '
        Me.scArtikel.Panel2.Controls.Add(Me.GroupBox6)
        Me.scArtikel.Panel2.Controls.Add(Me.GroupBox4)
        Me.scArtikel.Panel2.Controls.Add(Me.GroupBox3)
        Me.scArtikel.Panel2.Controls.Add(Me.pbArtikelBild)
        Me.scArtikel.Size = New System.Drawing.Size(1433, 622)
        Me.scArtikel.SplitterDistance = 530
        Me.scArtikel.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslblDatensätze})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 600)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(530, 22)
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tslblDatensätze
        '
        Me.tslblDatensätze.Name = "tslblDatensätze"
        Me.tslblDatensätze.Size = New System.Drawing.Size(88, 17)
        Me.tslblDatensätze.Text = "Datensätze: n/a"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.adgvArtikelSuche)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cmbPlattform)
        Me.GroupBox1.Controls.Add(Me.cmbStatus)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(524, 113)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Status"
        '
        'adgvArtikelSuche
        '
        Me.adgvArtikelSuche.AllowMerge = False
        Me.adgvArtikelSuche.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.adgvArtikelSuche.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.adgvArtikelSuche.Location = New System.Drawing.Point(3, 83)
        Me.adgvArtikelSuche.MaximumSize = New System.Drawing.Size(0, 27)
        Me.adgvArtikelSuche.MinimumSize = New System.Drawing.Size(0, 27)
        Me.adgvArtikelSuche.Name = "adgvArtikelSuche"
        Me.adgvArtikelSuche.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.adgvArtikelSuche.Size = New System.Drawing.Size(518, 27)
        Me.adgvArtikelSuche.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Plattform"
        '
        'cmbPlattform
        '
        Me.cmbPlattform.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPlattform.FormattingEnabled = True
        Me.cmbPlattform.Items.AddRange(New Object() {"(Bitte wählen)"})
        Me.cmbPlattform.Location = New System.Drawing.Point(72, 13)
        Me.cmbPlattform.Name = "cmbPlattform"
        Me.cmbPlattform.Size = New System.Drawing.Size(163, 21)
        Me.cmbPlattform.TabIndex = 1
        '
        'cmbStatus
        '
        Me.cmbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStatus.FormattingEnabled = True
        Me.cmbStatus.Items.AddRange(New Object() {"(Alle)", "Fehlerhaft", "Erfolgreich"})
        Me.cmbStatus.Location = New System.Drawing.Point(72, 40)
        Me.cmbStatus.Name = "cmbStatus"
        Me.cmbStatus.Size = New System.Drawing.Size(163, 21)
        Me.cmbStatus.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.AutoSize = True
        Me.GroupBox2.Controls.Add(Me.adgvArtikel)
        Me.GroupBox2.Cursor = System.Windows.Forms.Cursors.No
        Me.GroupBox2.Location = New System.Drawing.Point(3, 122)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(530, 475)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'adgvArtikel
        '
        Me.adgvArtikel.AllowUserToAddRows = False
        Me.adgvArtikel.AllowUserToDeleteRows = False
        Me.adgvArtikel.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.adgvArtikel.Cursor = System.Windows.Forms.Cursors.Default
        Me.adgvArtikel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.adgvArtikel.FilterAndSortEnabled = True
        Me.adgvArtikel.Location = New System.Drawing.Point(3, 16)
        Me.adgvArtikel.Name = "adgvArtikel"
        Me.adgvArtikel.ReadOnly = True
        Me.adgvArtikel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.adgvArtikel.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.adgvArtikel.Size = New System.Drawing.Size(524, 456)
        Me.adgvArtikel.TabIndex = 0
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cmdLokalLöschen)
        Me.GroupBox6.Location = New System.Drawing.Point(635, 143)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(87, 79)
        Me.GroupBox6.TabIndex = 9
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Lokale Aktion"
        '
        'cmdLokalLöschen
        '
        Me.cmdLokalLöschen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLokalLöschen.Image = My.Resources.Resources.fileclose
        Me.cmdLokalLöschen.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdLokalLöschen.Location = New System.Drawing.Point(9, 19)
        Me.cmdLokalLöschen.Name = "cmdLokalLöschen"
        Me.cmdLokalLöschen.Size = New System.Drawing.Size(60, 50)
        Me.cmdLokalLöschen.TabIndex = 8
        Me.cmdLokalLöschen.Text = "Reset"
        Me.cmdLokalLöschen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdLokalLöschen.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdLokalLöschen.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.pbArtikelStatus)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.lblLetzterUpload)
        Me.GroupBox4.Controls.Add(Me.lblFehlermeldung)
        Me.GroupBox4.Controls.Add(Me.lblPlattform)
        Me.GroupBox4.Controls.Add(Me.lblArtikelnummer)
        Me.GroupBox4.Controls.Add(Me.lblArtikel)
        Me.GroupBox4.Location = New System.Drawing.Point(147, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(575, 125)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Artikelinformationen"
        '
        'pbArtikelStatus
        '
        Me.pbArtikelStatus.Location = New System.Drawing.Point(518, 28)
        Me.pbArtikelStatus.Name = "pbArtikelStatus"
        Me.pbArtikelStatus.Size = New System.Drawing.Size(50, 50)
        Me.pbArtikelStatus.TabIndex = 9
        Me.pbArtikelStatus.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(525, 12)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(37, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Status"
        '
        'lblLetzterUpload
        '
        Me.lblLetzterUpload.AutoSize = True
        Me.lblLetzterUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLetzterUpload.Location = New System.Drawing.Point(6, 68)
        Me.lblLetzterUpload.Name = "lblLetzterUpload"
        Me.lblLetzterUpload.Size = New System.Drawing.Size(120, 16)
        Me.lblLetzterUpload.TabIndex = 7
        Me.lblLetzterUpload.Text = "Letzter Upload: n/a"
        '
        'lblFehlermeldung
        '
        Me.lblFehlermeldung.AutoSize = True
        Me.lblFehlermeldung.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFehlermeldung.Location = New System.Drawing.Point(6, 106)
        Me.lblFehlermeldung.Name = "lblFehlermeldung"
        Me.lblFehlermeldung.Size = New System.Drawing.Size(123, 16)
        Me.lblFehlermeldung.TabIndex = 6
        Me.lblFehlermeldung.Text = "Fehlermeldung: n/a"
        '
        'lblPlattform
        '
        Me.lblPlattform.AutoSize = True
        Me.lblPlattform.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlattform.Location = New System.Drawing.Point(6, 52)
        Me.lblPlattform.Name = "lblPlattform"
        Me.lblPlattform.Size = New System.Drawing.Size(85, 16)
        Me.lblPlattform.TabIndex = 0
        Me.lblPlattform.Text = "Plattform: n/a"
        '
        'lblArtikelnummer
        '
        Me.lblArtikelnummer.AutoSize = True
        Me.lblArtikelnummer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArtikelnummer.Location = New System.Drawing.Point(6, 16)
        Me.lblArtikelnummer.Name = "lblArtikelnummer"
        Me.lblArtikelnummer.Size = New System.Drawing.Size(118, 16)
        Me.lblArtikelnummer.TabIndex = 5
        Me.lblArtikelnummer.Text = "Artikelnummer: n/a"
        '
        'lblArtikel
        '
        Me.lblArtikel.AutoSize = True
        Me.lblArtikel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArtikel.Location = New System.Drawing.Point(6, 34)
        Me.lblArtikel.Name = "lblArtikel"
        Me.lblArtikel.Size = New System.Drawing.Size(70, 16)
        Me.lblArtikel.TabIndex = 4
        Me.lblArtikel.Text = "Artikel: n/a"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdEinstellen)
        Me.GroupBox3.Controls.Add(Me.cmdLöschen)
        Me.GroupBox3.Location = New System.Drawing.Point(147, 143)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(138, 79)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Aktionen auf Plattform"
        '
        'cmdEinstellen
        '
        Me.cmdEinstellen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEinstellen.Image = My.Resources.Resources.ok
        Me.cmdEinstellen.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEinstellen.Location = New System.Drawing.Point(6, 19)
        Me.cmdEinstellen.Name = "cmdEinstellen"
        Me.cmdEinstellen.Size = New System.Drawing.Size(60, 50)
        Me.cmdEinstellen.TabIndex = 6
        Me.cmdEinstellen.Text = "Einstellen"
        Me.cmdEinstellen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEinstellen.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdEinstellen.UseVisualStyleBackColor = True
        '
        'cmdLöschen
        '
        Me.cmdLöschen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLöschen.Image = My.Resources.Resources.cancel
        Me.cmdLöschen.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdLöschen.Location = New System.Drawing.Point(72, 19)
        Me.cmdLöschen.Name = "cmdLöschen"
        Me.cmdLöschen.Size = New System.Drawing.Size(60, 50)
        Me.cmdLöschen.TabIndex = 1
        Me.cmdLöschen.Text = "Löschen"
        Me.cmdLöschen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdLöschen.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdLöschen.UseVisualStyleBackColor = True
        '
        'pbArtikelBild
        '
        Me.pbArtikelBild.Image = My.Resources.Resources.keinBild
        Me.pbArtikelBild.Location = New System.Drawing.Point(13, 12)
        Me.pbArtikelBild.Name = "pbArtikelBild"
        Me.pbArtikelBild.Size = New System.Drawing.Size(125, 125)
        Me.pbArtikelBild.TabIndex = 2
        Me.pbArtikelBild.TabStop = False
        '
        'rkMenueLVArtikel
        '
        Me.rkMenueLVArtikel.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AktionAufPlattformToolStripMenuItem, Me.ToolStripMenuItem2, Me.ArtikelUpdatenToolStripMenuItem, Me.ArtikelLöschenToolStripMenuItem, Me.ToolStripMenuItem1, Me.LokaleAktionToolStripMenuItem, Me.ToolStripMenuItem4, Me.LöschenToolStripMenuItem})
        Me.rkMenueLVArtikel.Name = "rkMenueLVArtikel"
        Me.rkMenueLVArtikel.Size = New System.Drawing.Size(183, 132)
        '
        'AktionAufPlattformToolStripMenuItem
        '
        Me.AktionAufPlattformToolStripMenuItem.Name = "AktionAufPlattformToolStripMenuItem"
        Me.AktionAufPlattformToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.AktionAufPlattformToolStripMenuItem.Text = "Aktion auf Plattform"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(179, 6)
        '
        'ArtikelUpdatenToolStripMenuItem
        '
        Me.ArtikelUpdatenToolStripMenuItem.Image = My.Resources.Resources.ok
        Me.ArtikelUpdatenToolStripMenuItem.Name = "ArtikelUpdatenToolStripMenuItem"
        Me.ArtikelUpdatenToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ArtikelUpdatenToolStripMenuItem.Text = "Artikel updaten"
        '
        'ArtikelLöschenToolStripMenuItem
        '
        Me.ArtikelLöschenToolStripMenuItem.Image = My.Resources.Resources.cancel
        Me.ArtikelLöschenToolStripMenuItem.Name = "ArtikelLöschenToolStripMenuItem"
        Me.ArtikelLöschenToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ArtikelLöschenToolStripMenuItem.Text = "Artikel löschen"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(179, 6)
        '
        'LokaleAktionToolStripMenuItem
        '
        Me.LokaleAktionToolStripMenuItem.Name = "LokaleAktionToolStripMenuItem"
        Me.LokaleAktionToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.LokaleAktionToolStripMenuItem.Text = "Lokale Aktion"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(179, 6)
        '
        'LöschenToolStripMenuItem
        '
        Me.LöschenToolStripMenuItem.Image = My.Resources.Resources.fileclose
        Me.LöschenToolStripMenuItem.Name = "LöschenToolStripMenuItem"
        Me.LöschenToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.LöschenToolStripMenuItem.Text = "Reset"
        '
        'frmArtikel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1433, 622)
        Me.Controls.Add(Me.scArtikel)
        Me.Name = "frmArtikel"
        Me.Text = "frmArtikel"
        Me.scArtikel.Panel1.ResumeLayout(False)
        Me.scArtikel.Panel1.PerformLayout()
        Me.scArtikel.Panel2.ResumeLayout(False)
        CType(Me.scArtikel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scArtikel.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.adgvArtikel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.pbArtikelStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.pbArtikelBild, System.ComponentModel.ISupportInitialize).EndInit()
        Me.rkMenueLVArtikel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents scArtikel As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rkMenueLVArtikel As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ArtikelUpdatenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArtikelLöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbStatus As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPlattform As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblPlattform As System.Windows.Forms.Label
    Friend WithEvents cmdLöschen As System.Windows.Forms.Button
    Friend WithEvents pbArtikelBild As System.Windows.Forms.PictureBox
    Friend WithEvents lblArtikel As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblArtikelnummer As System.Windows.Forms.Label
    Friend WithEvents cmdEinstellen As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblLetzterUpload As System.Windows.Forms.Label
    Friend WithEvents lblFehlermeldung As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pbArtikelStatus As System.Windows.Forms.PictureBox
    Friend WithEvents adgvArtikel As Zuby.ADGV.AdvancedDataGridView
    Friend WithEvents adgvArtikelSuche As Zuby.ADGV.AdvancedDataGridViewSearchToolBar
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents cmdLokalLöschen As Button
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents AktionAufPlattformToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents LokaleAktionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents LöschenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents tslblDatensätze As ToolStripStatusLabel
End Class
