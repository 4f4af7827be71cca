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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPlattformen))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lvPlattformen = New System.Windows.Forms.ListView()
        Me.colPlattform = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tcEinstellungen = New System.Windows.Forms.TabControl()
        Me.tpAllgemein = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txtShopName = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cmbZahlungsart = New System.Windows.Forms.ComboBox()
        Me.txtTextVorNummer = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblFarbe = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cmbSprache = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmbVersandart = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cmbFarbwahl = New System.Windows.Forms.ComboBox()
        Me.cmbKundengruppe = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbBenutzer = New System.Windows.Forms.ComboBox()
        Me.chkPlattformAktiv = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbFirma = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tpImExport = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.numArtikelUpdateMenge = New System.Windows.Forms.NumericUpDown()
        Me.numArtikelUpdateTime = New System.Windows.Forms.NumericUpDown()
        Me.numArtikelKomplettMenge = New System.Windows.Forms.NumericUpDown()
        Me.numArtikelKomplettTime = New System.Windows.Forms.NumericUpDown()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.chkLagerbestandImport = New System.Windows.Forms.CheckBox()
        Me.chkBestellungImport = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.chkEinlagerungExport = New System.Windows.Forms.CheckBox()
        Me.chkBestelldatenExport = New System.Windows.Forms.CheckBox()
        Me.chkArtikelExport = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tpFTP = New System.Windows.Forms.TabPage()
        Me.btnDUOPrüfen = New System.Windows.Forms.Button()
        Me.txtVerzeichnissExport = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtVerzeichnisImport = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtAdresseFTP = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtUserFTP = New System.Windows.Forms.TextBox()
        Me.txtKennwortFTP = New System.Windows.Forms.TextBox()
        Me.tpFFA = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cmbFFALager = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.cmdAnlegen = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cmbFFAImportvorlage = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cmdSchließen = New System.Windows.Forms.Button()
        Me.cmdSpeichern = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblSpeicherHilfe = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tcEinstellungen.SuspendLayout()
        Me.tpAllgemein.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tpImExport.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        CType(Me.numArtikelUpdateMenge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numArtikelUpdateTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numArtikelKomplettMenge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numArtikelKomplettTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.tpFTP.SuspendLayout()
        Me.tpFFA.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lvPlattformen)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(373, 456)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Plattformen"
        '
        'lvPlattformen
        '
        Me.lvPlattformen.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colPlattform})
        Me.lvPlattformen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPlattformen.FullRowSelect = True
        Me.lvPlattformen.GridLines = True
        Me.lvPlattformen.HideSelection = False
        Me.lvPlattformen.Location = New System.Drawing.Point(3, 18)
        Me.lvPlattformen.MultiSelect = False
        Me.lvPlattformen.Name = "lvPlattformen"
        Me.lvPlattformen.Size = New System.Drawing.Size(367, 435)
        Me.lvPlattformen.TabIndex = 0
        Me.lvPlattformen.UseCompatibleStateImageBehavior = False
        Me.lvPlattformen.View = System.Windows.Forms.View.Details
        '
        'colPlattform
        '
        Me.colPlattform.Text = "Plattform"
        Me.colPlattform.Width = 360
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.tcEinstellungen)
        Me.GroupBox2.Location = New System.Drawing.Point(391, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(684, 456)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Einstellungen"
        '
        'tcEinstellungen
        '
        Me.tcEinstellungen.Controls.Add(Me.tpAllgemein)
        Me.tcEinstellungen.Controls.Add(Me.tpImExport)
        Me.tcEinstellungen.Controls.Add(Me.tpFTP)
        Me.tcEinstellungen.Controls.Add(Me.tpFFA)
        Me.tcEinstellungen.Dock = System.Windows.Forms.DockStyle.Top
        Me.tcEinstellungen.Location = New System.Drawing.Point(3, 18)
        Me.tcEinstellungen.Name = "tcEinstellungen"
        Me.tcEinstellungen.SelectedIndex = 0
        Me.tcEinstellungen.Size = New System.Drawing.Size(678, 432)
        Me.tcEinstellungen.TabIndex = 0
        '
        'tpAllgemein
        '
        Me.tpAllgemein.Controls.Add(Me.GroupBox4)
        Me.tpAllgemein.Controls.Add(Me.GroupBox3)
        Me.tpAllgemein.Controls.Add(Me.Label3)
        Me.tpAllgemein.Location = New System.Drawing.Point(4, 22)
        Me.tpAllgemein.Name = "tpAllgemein"
        Me.tpAllgemein.Padding = New System.Windows.Forms.Padding(3)
        Me.tpAllgemein.Size = New System.Drawing.Size(670, 406)
        Me.tpAllgemein.TabIndex = 0
        Me.tpAllgemein.Text = "Allgemein"
        Me.tpAllgemein.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.Button1)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 300)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(655, 100)
        Me.GroupBox4.TabIndex = 7
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Fehlerbehebung"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(191, 44)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(459, 52)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(254, 26)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Bei Problemen mit der Synchronisation, können " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sie hier den JTL-Wawi " &
    "Shop zurücksetzen"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(9, 71)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(142, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Zurücksetzen"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label40)
        Me.GroupBox3.Controls.Add(Me.txtShopName)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.cmbZahlungsart)
        Me.GroupBox3.Controls.Add(Me.txtTextVorNummer)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.lblFarbe)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.cmbSprache)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.cmbVersandart)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.cmbFarbwahl)
        Me.GroupBox3.Controls.Add(Me.cmbKundengruppe)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.cmbBenutzer)
        Me.GroupBox3.Controls.Add(Me.chkPlattformAktiv)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.cmbFirma)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 42)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(655, 252)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Grundlegende Einstellungen"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(436, 24)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(65, 13)
        Me.Label40.TabIndex = 54
        Me.Label40.Text = "Shopname:"
        '
        'txtShopName
        '
        Me.txtShopName.Location = New System.Drawing.Point(507, 21)
        Me.txtShopName.Name = "txtShopName"
        Me.txtShopName.Size = New System.Drawing.Size(142, 22)
        Me.txtShopName.TabIndex = 53
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(112, 188)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(72, 13)
        Me.Label18.TabIndex = 51
        Me.Label18.Text = "Zahlungsart:"
        '
        'cmbZahlungsart
        '
        Me.cmbZahlungsart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZahlungsart.FormattingEnabled = True
        Me.cmbZahlungsart.Location = New System.Drawing.Point(191, 185)
        Me.cmbZahlungsart.Name = "cmbZahlungsart"
        Me.cmbZahlungsart.Size = New System.Drawing.Size(204, 21)
        Me.cmbZahlungsart.TabIndex = 52
        '
        'txtTextVorNummer
        '
        Me.txtTextVorNummer.Location = New System.Drawing.Point(191, 212)
        Me.txtTextVorNummer.Name = "txtTextVorNummer"
        Me.txtTextVorNummer.Size = New System.Drawing.Size(204, 22)
        Me.txtTextVorNummer.TabIndex = 50
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(30, 215)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(155, 13)
        Me.Label13.TabIndex = 49
        Me.Label13.Text = "Text vor I-Net Bestellnummer:"
        '
        'lblFarbe
        '
        Me.lblFarbe.Location = New System.Drawing.Point(402, 105)
        Me.lblFarbe.Name = "lblFarbe"
        Me.lblFarbe.Size = New System.Drawing.Size(60, 15)
        Me.lblFarbe.TabIndex = 48
        Me.lblFarbe.Text = "Auftrag"
        Me.lblFarbe.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(134, 161)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(51, 13)
        Me.Label17.TabIndex = 46
        Me.Label17.Text = "Sprache:"
        '
        'cmbSprache
        '
        Me.cmbSprache.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSprache.FormattingEnabled = True
        Me.cmbSprache.Location = New System.Drawing.Point(191, 158)
        Me.cmbSprache.Name = "cmbSprache"
        Me.cmbSprache.Size = New System.Drawing.Size(204, 21)
        Me.cmbSprache.TabIndex = 47
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(30, 132)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(153, 13)
        Me.Label16.TabIndex = 44
        Me.Label16.Text = "Versandart für Bestellungen:"
        '
        'cmbVersandart
        '
        Me.cmbVersandart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVersandart.FormattingEnabled = True
        Me.cmbVersandart.Location = New System.Drawing.Point(191, 129)
        Me.cmbVersandart.Name = "cmbVersandart"
        Me.cmbVersandart.Size = New System.Drawing.Size(204, 21)
        Me.cmbVersandart.TabIndex = 45
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(57, 105)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(127, 13)
        Me.Label15.TabIndex = 42
        Me.Label15.Text = "Farbe für Bestellungen:"
        '
        'cmbFarbwahl
        '
        Me.cmbFarbwahl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFarbwahl.FormattingEnabled = True
        Me.cmbFarbwahl.Location = New System.Drawing.Point(191, 102)
        Me.cmbFarbwahl.Name = "cmbFarbwahl"
        Me.cmbFarbwahl.Size = New System.Drawing.Size(204, 21)
        Me.cmbFarbwahl.TabIndex = 43
        '
        'cmbKundengruppe
        '
        Me.cmbKundengruppe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKundengruppe.FormattingEnabled = True
        Me.cmbKundengruppe.Location = New System.Drawing.Point(191, 75)
        Me.cmbKundengruppe.Name = "cmbKundengruppe"
        Me.cmbKundengruppe.Size = New System.Drawing.Size(204, 21)
        Me.cmbKundengruppe.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(95, 78)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Kundengruppe:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(79, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "JTL-Wawi Benutzer:"
        '
        'cmbBenutzer
        '
        Me.cmbBenutzer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBenutzer.FormattingEnabled = True
        Me.cmbBenutzer.Location = New System.Drawing.Point(191, 48)
        Me.cmbBenutzer.Name = "cmbBenutzer"
        Me.cmbBenutzer.Size = New System.Drawing.Size(204, 21)
        Me.cmbBenutzer.TabIndex = 5
        '
        'chkPlattformAktiv
        '
        Me.chkPlattformAktiv.AutoSize = True
        Me.chkPlattformAktiv.Location = New System.Drawing.Point(507, 50)
        Me.chkPlattformAktiv.Name = "chkPlattformAktiv"
        Me.chkPlattformAktiv.Size = New System.Drawing.Size(142, 17)
        Me.chkPlattformAktiv.TabIndex = 0
        Me.chkPlattformAktiv.Text = "Schnittstelle aktivieren"
        Me.chkPlattformAktiv.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(147, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Firma:"
        '
        'cmbFirma
        '
        Me.cmbFirma.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFirma.FormattingEnabled = True
        Me.cmbFirma.Location = New System.Drawing.Point(191, 21)
        Me.cmbFirma.Name = "cmbFirma"
        Me.cmbFirma.Size = New System.Drawing.Size(204, 21)
        Me.cmbFirma.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(399, 26)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Nehmen Sie im folgenden die Grundeinstellungen für die Schnittstelle vor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Diese entsprechen, den Einste" &
    "llungen aus der JTL-Wawi Shopkonfiguration."
        '
        'tpImExport
        '
        Me.tpImExport.Controls.Add(Me.GroupBox11)
        Me.tpImExport.Controls.Add(Me.GroupBox6)
        Me.tpImExport.Controls.Add(Me.GroupBox5)
        Me.tpImExport.Controls.Add(Me.Label14)
        Me.tpImExport.Location = New System.Drawing.Point(4, 22)
        Me.tpImExport.Name = "tpImExport"
        Me.tpImExport.Padding = New System.Windows.Forms.Padding(3)
        Me.tpImExport.Size = New System.Drawing.Size(670, 406)
        Me.tpImExport.TabIndex = 2
        Me.tpImExport.Text = "Im-/Export"
        Me.tpImExport.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.numArtikelUpdateMenge)
        Me.GroupBox11.Controls.Add(Me.numArtikelUpdateTime)
        Me.GroupBox11.Controls.Add(Me.numArtikelKomplettMenge)
        Me.GroupBox11.Controls.Add(Me.numArtikelKomplettTime)
        Me.GroupBox11.Controls.Add(Me.Label35)
        Me.GroupBox11.Controls.Add(Me.Label36)
        Me.GroupBox11.Controls.Add(Me.Label37)
        Me.GroupBox11.Controls.Add(Me.Label38)
        Me.GroupBox11.Controls.Add(Me.Label39)
        Me.GroupBox11.Controls.Add(Me.Label34)
        Me.GroupBox11.Controls.Add(Me.Label33)
        Me.GroupBox11.Controls.Add(Me.Label32)
        Me.GroupBox11.Controls.Add(Me.Label31)
        Me.GroupBox11.Controls.Add(Me.Label30)
        Me.GroupBox11.Location = New System.Drawing.Point(292, 45)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(372, 337)
        Me.GroupBox11.TabIndex = 9
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Zeit- / Mengen Optionen"
        '
        'numArtikelUpdateMenge
        '
        Me.numArtikelUpdateMenge.Location = New System.Drawing.Point(60, 179)
        Me.numArtikelUpdateMenge.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.numArtikelUpdateMenge.Minimum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.numArtikelUpdateMenge.Name = "numArtikelUpdateMenge"
        Me.numArtikelUpdateMenge.Size = New System.Drawing.Size(100, 22)
        Me.numArtikelUpdateMenge.TabIndex = 17
        Me.numArtikelUpdateMenge.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'numArtikelUpdateTime
        '
        Me.numArtikelUpdateTime.Enabled = False
        Me.numArtikelUpdateTime.Location = New System.Drawing.Point(60, 147)
        Me.numArtikelUpdateTime.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numArtikelUpdateTime.Minimum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.numArtikelUpdateTime.Name = "numArtikelUpdateTime"
        Me.numArtikelUpdateTime.Size = New System.Drawing.Size(100, 22)
        Me.numArtikelUpdateTime.TabIndex = 16
        Me.numArtikelUpdateTime.Value = New Decimal(New Integer() {120, 0, 0, 0})
        '
        'numArtikelKomplettMenge
        '
        Me.numArtikelKomplettMenge.Location = New System.Drawing.Point(60, 72)
        Me.numArtikelKomplettMenge.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.numArtikelKomplettMenge.Minimum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.numArtikelKomplettMenge.Name = "numArtikelKomplettMenge"
        Me.numArtikelKomplettMenge.Size = New System.Drawing.Size(100, 22)
        Me.numArtikelKomplettMenge.TabIndex = 15
        Me.numArtikelKomplettMenge.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'numArtikelKomplettTime
        '
        Me.numArtikelKomplettTime.Location = New System.Drawing.Point(60, 40)
        Me.numArtikelKomplettTime.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.numArtikelKomplettTime.Minimum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.numArtikelKomplettTime.Name = "numArtikelKomplettTime"
        Me.numArtikelKomplettTime.Size = New System.Drawing.Size(100, 22)
        Me.numArtikelKomplettTime.TabIndex = 14
        Me.numArtikelKomplettTime.Value = New Decimal(New Integer() {240, 0, 0, 0})
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(165, 181)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(101, 13)
        Me.Label35.TabIndex = 13
        Me.Label35.Text = "Artikel hochladen."
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(28, 181)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(28, 13)
        Me.Label36.TabIndex = 11
        Me.Label36.Text = "und"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(166, 149)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(201, 13)
        Me.Label37.TabIndex = 10
        Me.Label37.Text = "Sekunden den Abgleich durchführen,"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(28, 149)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(26, 13)
        Me.Label38.TabIndex = 9
        Me.Label38.Text = "Alle"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(6, 125)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(89, 13)
        Me.Label39.TabIndex = 8
        Me.Label39.Text = "Artikel Updates:"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(165, 74)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(101, 13)
        Me.Label34.TabIndex = 6
        Me.Label34.Text = "Artikel hochladen."
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(28, 74)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(28, 13)
        Me.Label33.TabIndex = 4
        Me.Label33.Text = "und"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(166, 42)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(201, 13)
        Me.Label32.TabIndex = 3
        Me.Label32.Text = "Sekunden den Abgleich durchführen,"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(28, 42)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(26, 13)
        Me.Label31.TabIndex = 2
        Me.Label31.Text = "Alle"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(6, 18)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(136, 13)
        Me.Label30.TabIndex = 1
        Me.Label30.Text = "Artikel Komplettabgleich:"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chkLagerbestandImport)
        Me.GroupBox6.Controls.Add(Me.chkBestellungImport)
        Me.GroupBox6.Location = New System.Drawing.Point(9, 204)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(277, 178)
        Me.GroupBox6.TabIndex = 8
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Importeinstellungen"
        '
        'chkLagerbestandImport
        '
        Me.chkLagerbestandImport.AutoSize = True
        Me.chkLagerbestandImport.Location = New System.Drawing.Point(7, 45)
        Me.chkLagerbestandImport.Name = "chkLagerbestandImport"
        Me.chkLagerbestandImport.Size = New System.Drawing.Size(159, 17)
        Me.chkLagerbestandImport.TabIndex = 19
        Me.chkLagerbestandImport.Text = "Lagerbestand importieren"
        Me.chkLagerbestandImport.UseVisualStyleBackColor = True
        '
        'chkBestellungImport
        '
        Me.chkBestellungImport.AutoSize = True
        Me.chkBestellungImport.Location = New System.Drawing.Point(7, 22)
        Me.chkBestellungImport.Name = "chkBestellungImport"
        Me.chkBestellungImport.Size = New System.Drawing.Size(152, 17)
        Me.chkBestellungImport.TabIndex = 0
        Me.chkBestellungImport.Text = "Bestelldaten importieren"
        Me.chkBestellungImport.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkEinlagerungExport)
        Me.GroupBox5.Controls.Add(Me.chkBestelldatenExport)
        Me.GroupBox5.Controls.Add(Me.chkArtikelExport)
        Me.GroupBox5.Location = New System.Drawing.Point(9, 45)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(277, 153)
        Me.GroupBox5.TabIndex = 7
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Exporteinstellungen"
        '
        'chkEinlagerungExport
        '
        Me.chkEinlagerungExport.AutoSize = True
        Me.chkEinlagerungExport.Location = New System.Drawing.Point(7, 67)
        Me.chkEinlagerungExport.Name = "chkEinlagerungExport"
        Me.chkEinlagerungExport.Size = New System.Drawing.Size(196, 17)
        Me.chkEinlagerungExport.TabIndex = 22
        Me.chkEinlagerungExport.Text = "Einlagerung/Lieferungen senden"
        Me.chkEinlagerungExport.UseVisualStyleBackColor = True
        '
        'chkBestelldatenExport
        '
        Me.chkBestelldatenExport.AutoSize = True
        Me.chkBestelldatenExport.Location = New System.Drawing.Point(7, 44)
        Me.chkBestelldatenExport.Name = "chkBestelldatenExport"
        Me.chkBestelldatenExport.Size = New System.Drawing.Size(130, 17)
        Me.chkBestelldatenExport.TabIndex = 21
        Me.chkBestelldatenExport.Text = "Bestelldaten senden"
        Me.chkBestelldatenExport.UseVisualStyleBackColor = True
        '
        'chkArtikelExport
        '
        Me.chkArtikelExport.AutoSize = True
        Me.chkArtikelExport.Location = New System.Drawing.Point(7, 21)
        Me.chkArtikelExport.Name = "chkArtikelExport"
        Me.chkArtikelExport.Size = New System.Drawing.Size(121, 17)
        Me.chkArtikelExport.TabIndex = 1
        Me.chkArtikelExport.Text = "Artikel exportieren"
        Me.chkArtikelExport.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 3)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(368, 26)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "Stellen Sie bitte hier ein, welche speziellen Anforderungen Sie an den " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Im" &
    "port und Export für die gewählte Schnittstelle haben."
        '
        'tpFTP
        '
        Me.tpFTP.Controls.Add(Me.btnDUOPrüfen)
        Me.tpFTP.Controls.Add(Me.txtVerzeichnissExport)
        Me.tpFTP.Controls.Add(Me.Label12)
        Me.tpFTP.Controls.Add(Me.Label9)
        Me.tpFTP.Controls.Add(Me.txtVerzeichnisImport)
        Me.tpFTP.Controls.Add(Me.Label7)
        Me.tpFTP.Controls.Add(Me.txtAdresseFTP)
        Me.tpFTP.Controls.Add(Me.Label8)
        Me.tpFTP.Controls.Add(Me.Label10)
        Me.tpFTP.Controls.Add(Me.Label11)
        Me.tpFTP.Controls.Add(Me.txtUserFTP)
        Me.tpFTP.Controls.Add(Me.txtKennwortFTP)
        Me.tpFTP.Location = New System.Drawing.Point(4, 22)
        Me.tpFTP.Name = "tpFTP"
        Me.tpFTP.Padding = New System.Windows.Forms.Padding(3)
        Me.tpFTP.Size = New System.Drawing.Size(670, 406)
        Me.tpFTP.TabIndex = 1
        Me.tpFTP.Text = "FTP Konfiguration"
        Me.tpFTP.UseVisualStyleBackColor = True
        '
        'btnDUOPrüfen
        '
        Me.btnDUOPrüfen.Location = New System.Drawing.Point(202, 180)
        Me.btnDUOPrüfen.Name = "btnDUOPrüfen"
        Me.btnDUOPrüfen.Size = New System.Drawing.Size(127, 23)
        Me.btnDUOPrüfen.TabIndex = 51
        Me.btnDUOPrüfen.Text = "FTP Zugang prüfen"
        Me.btnDUOPrüfen.UseVisualStyleBackColor = True
        '
        'txtVerzeichnissExport
        '
        Me.txtVerzeichnissExport.Location = New System.Drawing.Point(202, 151)
        Me.txtVerzeichnissExport.Name = "txtVerzeichnissExport"
        Me.txtVerzeichnissExport.Size = New System.Drawing.Size(462, 22)
        Me.txtVerzeichnissExport.TabIndex = 49
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(57, 154)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(138, 13)
        Me.Label12.TabIndex = 50
        Me.Label12.Text = "Verzeichniss Exportdaten:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 3)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(361, 39)
        Me.Label9.TabIndex = 48
        Me.Label9.Text = "Fügen Sie hier bitte die speziellen Schnittstellendaten ein." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Diese erhalten Sie von den beauft" &
    "ragen Mitarbeitern des duo-shops." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'txtVerzeichnisImport
        '
        Me.txtVerzeichnisImport.Location = New System.Drawing.Point(202, 123)
        Me.txtVerzeichnisImport.Name = "txtVerzeichnisImport"
        Me.txtVerzeichnisImport.Size = New System.Drawing.Size(462, 22)
        Me.txtVerzeichnisImport.TabIndex = 46
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(56, 126)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(139, 13)
        Me.Label7.TabIndex = 47
        Me.Label7.Text = "Verzeichniss Importdaten:"
        '
        'txtAdresseFTP
        '
        Me.txtAdresseFTP.Location = New System.Drawing.Point(202, 97)
        Me.txtAdresseFTP.Name = "txtAdresseFTP"
        Me.txtAdresseFTP.Size = New System.Drawing.Size(462, 22)
        Me.txtAdresseFTP.TabIndex = 42
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(126, 100)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 13)
        Me.Label8.TabIndex = 45
        Me.Label8.Text = "Adresse FTP:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(116, 74)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 13)
        Me.Label10.TabIndex = 44
        Me.Label10.Text = "Kennwort FTP:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(92, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(104, 13)
        Me.Label11.TabIndex = 43
        Me.Label11.Text = "Benutzername FTP:"
        '
        'txtUserFTP
        '
        Me.txtUserFTP.Location = New System.Drawing.Point(202, 45)
        Me.txtUserFTP.Name = "txtUserFTP"
        Me.txtUserFTP.Size = New System.Drawing.Size(462, 22)
        Me.txtUserFTP.TabIndex = 40
        '
        'txtKennwortFTP
        '
        Me.txtKennwortFTP.Location = New System.Drawing.Point(202, 71)
        Me.txtKennwortFTP.Name = "txtKennwortFTP"
        Me.txtKennwortFTP.Size = New System.Drawing.Size(462, 22)
        Me.txtKennwortFTP.TabIndex = 41
        '
        'tpFFA
        '
        Me.tpFFA.Controls.Add(Me.GroupBox7)
        Me.tpFFA.Controls.Add(Me.Label19)
        Me.tpFFA.Location = New System.Drawing.Point(4, 22)
        Me.tpFFA.Name = "tpFFA"
        Me.tpFFA.Padding = New System.Windows.Forms.Padding(3)
        Me.tpFFA.Size = New System.Drawing.Size(670, 406)
        Me.tpFFA.TabIndex = 3
        Me.tpFFA.Text = "FullFillment Allgemein"
        Me.tpFFA.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label27)
        Me.GroupBox7.Controls.Add(Me.cmbFFALager)
        Me.GroupBox7.Controls.Add(Me.Label26)
        Me.GroupBox7.Controls.Add(Me.cmdAnlegen)
        Me.GroupBox7.Controls.Add(Me.Label20)
        Me.GroupBox7.Controls.Add(Me.cmbFFAImportvorlage)
        Me.GroupBox7.Location = New System.Drawing.Point(9, 42)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(655, 216)
        Me.GroupBox7.TabIndex = 7
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Grundlegende Einstellungen"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(146, 132)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(38, 13)
        Me.Label27.TabIndex = 52
        Me.Label27.Text = "Lager:"
        '
        'cmbFFALager
        '
        Me.cmbFFALager.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFFALager.FormattingEnabled = True
        Me.cmbFFALager.Location = New System.Drawing.Point(191, 129)
        Me.cmbFFALager.Name = "cmbFFALager"
        Me.cmbFFALager.Size = New System.Drawing.Size(204, 21)
        Me.cmbFFALager.TabIndex = 53
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(84, 161)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(101, 13)
        Me.Label26.TabIndex = 51
        Me.Label26.Text = "Attribute anlegen:"
        '
        'cmdAnlegen
        '
        Me.cmdAnlegen.Location = New System.Drawing.Point(191, 156)
        Me.cmdAnlegen.Name = "cmdAnlegen"
        Me.cmdAnlegen.Size = New System.Drawing.Size(204, 23)
        Me.cmdAnlegen.TabIndex = 50
        Me.cmdAnlegen.Text = "Anlegen"
        Me.cmdAnlegen.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(12, 105)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(173, 13)
        Me.Label20.TabIndex = 48
        Me.Label20.Text = "Importvorlage für Lagerbestand:"
        '
        'cmbFFAImportvorlage
        '
        Me.cmbFFAImportvorlage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFFAImportvorlage.FormattingEnabled = True
        Me.cmbFFAImportvorlage.Location = New System.Drawing.Point(191, 102)
        Me.cmbFFAImportvorlage.Name = "cmbFFAImportvorlage"
        Me.cmbFFAImportvorlage.Size = New System.Drawing.Size(204, 21)
        Me.cmbFFAImportvorlage.TabIndex = 49
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 3)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(399, 26)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = "Nehmen Sie im folgenden die Grundeinstellungen für die Schnittstelle vor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Diese entsprechen, den Einste" &
    "llungen aus der JTL-Wawi Shopkonfiguration."
        '
        'cmdSchließen
        '
        Me.cmdSchließen.Location = New System.Drawing.Point(1000, 474)
        Me.cmdSchließen.Name = "cmdSchließen"
        Me.cmdSchließen.Size = New System.Drawing.Size(75, 23)
        Me.cmdSchließen.TabIndex = 1
        Me.cmdSchließen.Text = "Schließen"
        Me.cmdSchließen.UseVisualStyleBackColor = True
        '
        'cmdSpeichern
        '
        Me.cmdSpeichern.Location = New System.Drawing.Point(919, 474)
        Me.cmdSpeichern.Name = "cmdSpeichern"
        Me.cmdSpeichern.Size = New System.Drawing.Size(75, 23)
        Me.cmdSpeichern.TabIndex = 2
        Me.cmdSpeichern.Text = "Speichern"
        Me.cmdSpeichern.UseVisualStyleBackColor = True
        '
        'lblSpeicherHilfe
        '
        Me.lblSpeicherHilfe.Image = My.Resources.Resources.info
        Me.lblSpeicherHilfe.Location = New System.Drawing.Point(892, 479)
        Me.lblSpeicherHilfe.Name = "lblSpeicherHilfe"
        Me.lblSpeicherHilfe.Size = New System.Drawing.Size(21, 18)
        Me.lblSpeicherHilfe.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.lblSpeicherHilfe, "Bitte testen Sie vorher die Einstellungen unter den jeweiligen Plattformeinstellun" &
        "gen.")
        '
        'frmPlattformen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1087, 509)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblSpeicherHilfe)
        Me.Controls.Add(Me.cmdSpeichern)
        Me.Controls.Add(Me.cmdSchließen)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmPlattformen"
        Me.Text = "Plattformen konfigurieren"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.tcEinstellungen.ResumeLayout(False)
        Me.tpAllgemein.ResumeLayout(False)
        Me.tpAllgemein.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tpImExport.ResumeLayout(False)
        Me.tpImExport.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        CType(Me.numArtikelUpdateMenge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numArtikelUpdateTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numArtikelKomplettMenge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numArtikelKomplettTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.tpFTP.ResumeLayout(False)
        Me.tpFTP.PerformLayout()
        Me.tpFFA.ResumeLayout(False)
        Me.tpFFA.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSchließen As System.Windows.Forms.Button
    Friend WithEvents cmdSpeichern As System.Windows.Forms.Button
    Friend WithEvents lvPlattformen As System.Windows.Forms.ListView
    Friend WithEvents colPlattform As System.Windows.Forms.ColumnHeader
    Friend WithEvents tcEinstellungen As System.Windows.Forms.TabControl
    Friend WithEvents tpAllgemein As System.Windows.Forms.TabPage
    Friend WithEvents tpFTP As System.Windows.Forms.TabPage
    Friend WithEvents chkPlattformAktiv As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cmbFirma As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbBenutzer As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbKundengruppe As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmbSprache As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmbVersandart As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmbFarbwahl As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtVerzeichnisImport As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtAdresseFTP As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtUserFTP As System.Windows.Forms.TextBox
    Friend WithEvents txtKennwortFTP As System.Windows.Forms.TextBox
    Friend WithEvents txtVerzeichnissExport As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblFarbe As System.Windows.Forms.Label
    Friend WithEvents btnDUOPrüfen As System.Windows.Forms.Button
    Friend WithEvents txtTextVorNummer As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblSpeicherHilfe As System.Windows.Forms.Label
    Friend WithEvents tpImExport As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkBestellungImport As System.Windows.Forms.CheckBox
    Friend WithEvents chkArtikelExport As System.Windows.Forms.CheckBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cmbZahlungsart As System.Windows.Forms.ComboBox
    Friend WithEvents tpFFA As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents cmbFFAImportvorlage As System.Windows.Forms.ComboBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents cmdAnlegen As System.Windows.Forms.Button
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents cmbFFALager As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents numArtikelUpdateMenge As System.Windows.Forms.NumericUpDown
    Friend WithEvents numArtikelUpdateTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents numArtikelKomplettMenge As System.Windows.Forms.NumericUpDown
    Friend WithEvents numArtikelKomplettTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtShopName As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents chkEinlagerungExport As System.Windows.Forms.CheckBox
    Friend WithEvents chkBestelldatenExport As System.Windows.Forms.CheckBox
    Friend WithEvents chkLagerbestandImport As System.Windows.Forms.CheckBox
End Class
