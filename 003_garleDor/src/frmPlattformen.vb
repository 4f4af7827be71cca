' Lets the user pick a sales platform from a list and edit its connection settings on tab pages,
' stored in SYLADOR_schnittstellen, SYLADOR_tAbgleichConfig and related shop tables. Selecting a
' platform calls PlattformenWählen, which adds the tabs that platform uses, creates its database
' rows on first use, loads them into SchnittstellenArray and AbgleichConfig, and then calls
' FelderFüllen to fill the controls. Switching to another platform first runs PlattformSpeichern
' for the old one, so both arrays must still hold the old platform's rows at that moment. For
' talravan and TDEU-Halle, saving and switching stay locked until the FTP check in
' btnDUOPrüfen_Click succeeds. AttributeAnlegen is a separate action that creates two attributes
' when they are missing.
Imports pelmeRa.Basis
Imports pelmeRa.Schnittstellen
Imports solroTec.Basis
Imports welvoLia.Tools

''' <summary>
''' PlattformGewählt, SchnittstellenArray and AbgleichConfig together describe the one platform
''' currently loaded, and PlattformSpeichern writes back using all three, so they must always be
''' changed together.
''' </summary>
Public Class frmPlattformen

    ''' <summary>
    ''' Positions line up with the varN columns of SYLADOR_schnittstellen: PlattformSpeichern writes
    ''' var3 for what FelderFüllen reads from index 3, and so on up to 23. Index 1 holds the shop
    ''' key, written as var1 when the row is created, and is used as kShop/kWebShop.
    ''' </summary>
    Public SchnittstellenArray As Array
    ''' <summary>
    ''' Index 0 is compared with the marker "##unbekannte-schnittstelle-sylador##" to detect a
    ''' missing row. Indices 1 to 4 are complete time, complete quantity, update time and update
    ''' quantity, in the order PlattformSpeichern writes them.
    ''' </summary>
    Public AbgleichConfig As Array
    ''' <summary>
    ''' An empty value means no platform has been loaded yet. Otherwise it holds the name used as
    ''' the key in SYLADOR_schnittstellen and SYLADOR_tAbgleichConfig.
    ''' </summary>
    Public PlattformGewählt As String = ""
    Public duoFTPtest As String

    ''' <summary>
    ''' Fills the fixed platform list and the colour names, then removes all four settings tabs so
    ''' none shows until a platform is chosen. The colour names must match the ones compared in
    ''' kColor and cmbFarbwahl_SelectedIndexChanged.
    ''' </summary>
    Private Sub frmPlattformen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lvPlattformen.Items.Add("talravan")
        lvPlattformen.Items.Add("TDEU-Halle")
        cmbFarbwahl.Items.Add("Rot")
        cmbFarbwahl.Items.Add("Orange")
        cmbFarbwahl.Items.Add("Grün")
        cmbFarbwahl.Items.Add("Gelb")
        cmbFarbwahl.Items.Add("Grau")
        cmbFarbwahl.Items.Add("Pink")
        cmbFarbwahl.Items.Add("Lila")
        cmbFarbwahl.Items.Add("Hellblau")
        cmbFarbwahl.Items.Add("Weiß")


        tabsEntfernen()

        ' The save hint is shown only while a platform waits for a successful FTP check.
        lblSpeicherHilfe.Visible = False

    End Sub

    ''' <summary>
    ''' Unlike cmdSpeichern_Click, this handler does not call PlattformSpeichern before closing.
    ''' </summary>
    Private Sub cmdSchließen_Click(sender As Object, e As EventArgs) Handles cmdSchließen.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ignores an empty selection and a reselection of the loaded platform. On the first choice it
    ''' only loads. On a change it saves first and only then overwrites PlattformGewählt.
    ''' </summary>
    Private Sub lvPlattformen_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvPlattformen.SelectedIndexChanged
        ' Count - 1 = -1 holds only when nothing is selected, as happens when the old item is
        ' deselected before the new one is selected; doing nothing keeps the current platform
        ' loaded.
        If lvPlattformen.SelectedItems.Count - 1 = -1 Then
        ElseIf PlattformGewählt = "" Then
            ' SubItems.Item(0) is the item's own text, which is the platform name added in
            ' frmPlattformen_Load and used as the database key.
            PlattformGewählt = lvPlattformen.SelectedItems(0).SubItems.Item(0).Text
            tabsEntfernen()
            PlattformenWählen()
        ElseIf PlattformGewählt = lvPlattformen.SelectedItems(0).SubItems.Item(0).Text Then
        Else
            ' Must run before PlattformGewählt changes: its WHERE clauses use the old name, and
            ' SchnittstellenArray(1) still holds the old shop key.
            PlattformSpeichern()
            PlattformGewählt = lvPlattformen.SelectedItems(0).SubItems.Item(0).Text
            ' The old platform's tabs are taken away so that the new platform's set replaces them
            ' rather than adding to them.
            tabsEntfernen()

            PlattformenWählen()


        End If
    End Sub

    ''' <summary>
    ''' Removes all four settings pages. PlattformenWählen adds back the ones the chosen platform
    ''' uses, and the order of its Add calls sets the tab order.
    ''' </summary>
    Private Sub tabsEntfernen()
        tcEinstellungen.TabPages.Remove(tpAllgemein)
        tcEinstellungen.TabPages.Remove(tpFTP)
        tcEinstellungen.TabPages.Remove(tpImExport)
        tcEinstellungen.TabPages.Remove(tpFFA)
    End Sub

    ''' <summary>
    ''' Converts a value to text for use inside a quoted SQL literal by doubling each single quote.
    ''' For example, Lager 'A' becomes Lager ''A'', which stays within the surrounding quotes.
    ''' </summary>
    Private Function SqlWert(Wert As Object) As String
        Return Replace(CStr(Wert), "'", "''")
    End Function

    ''' <summary>
    ''' Turns each combo box's display name back into its key with one lookup query. It then writes
    ''' the shop language, the customer group, the shop name, the sync intervals and the interface
    ''' row. It expects SchnittstellenArray and PlattformGewählt to belong to the same platform.
    ''' </summary>
    Private Sub PlattformSpeichern()

        Dim kFirma As String = dbAbfrageEinfach(dbString, "SELECT kFirma FROM dbo.tfirma WHERE cName = '" & SqlWert(cmbFirma.SelectedItem) & "'")
        Dim kBenutzer As String = dbAbfrageEinfach(dbString, "SELECT kBenutzer FROM dbo.tbenutzer WHERE cLogin = '" & SqlWert(cmbBenutzer.SelectedItem) & "'")
        Dim kKundengruppe As String = dbAbfrageEinfach(dbString, "SELECT kKundengruppe FROM dbo.tKundengruppe WHERE cName = '" & SqlWert(cmbKundengruppe.SelectedItem) & "'")
        ' var6 stores the colour name and var7 stores this numeric string, so the two are always
        ' saved as a pair.
        Dim kColor As String = Me.kColor(cmbFarbwahl.SelectedItem)
        Dim kVersandart As String = dbAbfrageEinfach(dbString, "SELECT kVersandart FROM dbo.tversandart WHERE cName = '" & SqlWert(cmbVersandart.SelectedItem) & "'")
        Dim kSprache As String = dbAbfrageEinfach(dbString, "SELECT kSprache FROM dbo.tSpracheUsed WHERE cNameDeu = '" & SqlWert(cmbSprache.SelectedItem) & "'")
        Dim kZahlungsart As String = dbAbfrageEinfach(dbString, "SELECT kZahlungsart FROM dbo.tZahlungsart WHERE cName = '" & SqlWert(cmbZahlungsart.SelectedItem) & "'")


        ' Language and customer group rows are keyed by the shop key in SchnittstellenArray(1). An
        ' empty lookup result means there is no row yet, so one is inserted with nStandard 1
        ' instead of being updated.
        Dim ExsSprache As String = dbAbfrageEinfach(dbString, "SELECT kSprache FROM dbo.tShopSprache WHERE kWebShop = '" & SchnittstellenArray(1) & "'")
        If ExsSprache <> "" Then
            dbUpdate(dbString, "UPDATE dbo.tShopSprache SET kSprache = '" & kSprache & "' WHERE kWebShop = '" & SchnittstellenArray(1) & "'")
        Else
            dbUpdate(dbString, "INSERT INTO dbo.tShopSprache (kWebShop, kSprache, nStandard) VALUES ('" & SchnittstellenArray(1) & "', '" & kSprache & "', '1')")
        End If

        ' Same update-or-insert pattern as the language row, applied to the shop's customer group.
        Dim ExsKundengruppe As String = dbAbfrageEinfach(dbString, "SELECT kKundenGruppe FROM dbo.tShopKundenGruppe WHERE kWebShop = '" & SchnittstellenArray(1) & "'")
        If ExsKundengruppe <> "" Then
            dbUpdate(dbString, "UPDATE dbo.tShopKundenGruppe SET kKundenGruppe = '" & kKundengruppe & "' WHERE kWebShop = '" & SchnittstellenArray(1) & "'")
        Else
            dbUpdate(dbString, "INSERT INTO dbo.tShopKundenGruppe (kWebShop, kKundengruppe, nStandard) VALUES ('" & SchnittstellenArray(1) & "', '" & kKundengruppe & "', '1')")
        End If

        '######################################################
        ' Schnittstelle Konfiguration

        Dim kAmeiseImportvorlage As String = dbAbfrageEinfach(dbString, "SELECT kImportVorlage FROM dbo.ameise_importvorlage WHERE cName = '" & SqlWert(cmbFFAImportvorlage.SelectedItem) & "'")
        ' Like the other lookups, an unselected box or an unknown name yields the no-row result,
        ' and that value is what gets stored in the interface row.
        Dim kFFALager As String = dbAbfrageEinfach(dbString, "SELECT kWarenLager FROM dbo.tWarenLager WHERE cName = '" & SqlWert(cmbFFALager.SelectedItem) & "'")


        ' The "sylador: " prefix is stripped again in FelderFüllen, so the text box holds the name
        ' without it. Rows created by PlattformenWählen for Cdiscount and TDEU-Halle have no
        ' prefix until the first save.
        dbUpdate(dbString, "UPDATE dbo.tShop SET cName = 'sylador: " & SqlWert(txtShopName.Text) & "' WHERE kShop = '" & SchnittstellenArray(1) & "'")

        ' The four up-down values are written as text. The row is matched by PlattformGewählt, so
        ' an UPDATE that finds no row changes nothing. PlattformenWählen inserts default rows for
        ' talravan and TDEU-Halle whenever AbgleichConfig(0) holds the missing-row marker.
        dbUpdate(dbString, "UPDATE dbo.SYLADOR_tAbgleichConfig SET cArtikelKomplettTime = '" & numArtikelKomplettTime.Value.ToString & "', cArtikelKomplettMenge = '" & numArtikelKomplettMenge.Value.ToString & "', cArtikelUpdateTime = '" & numArtikelUpdateTime.Value.ToString & "', cArtikelUpdateMenge = '" & numArtikelUpdateMenge.Value.ToString & "'WHERE cSchnittstelle = '" & PlattformGewählt & "'")

        ' Check boxes are stored as "True"/"False" text and assigned back to Checked on load. var6
        ' holds the colour name and var7 holds its kColor value. var11 goes through Entschluessel
        ' with the same key that FelderFüllen passes to Verschluessel, so both calls and the key
        ' must change together; welvoLia's FTP downloads read var11 with that key too.
        dbUpdate(dbString, "UPDATE dbo.SYLADOR_schnittstellen SET var2 = '" & CStr(chkPlattformAktiv.Checked) & "', var3 = '" & kFirma & "', var4 = '" & kBenutzer & "', var5 = '" & kKundengruppe & "', var6 = '" & cmbFarbwahl.SelectedItem & "', var7 = '" & kColor & "', var8 = '" & kVersandart & "', var9 = '" & kSprache & "', var10 = '" & SqlWert(txtUserFTP.Text) & "', var11= '" & SqlWert(Entschluessel(txtKennwortFTP.Text, "<ENCRYPTION_KEY>")) & "', var12 = '" & SqlWert(txtAdresseFTP.Text) & "', var13 = '" & SqlWert(txtVerzeichnisImport.Text) & "', var14 = '" & SqlWert(txtVerzeichnissExport.Text) & "', var15 = '" & SqlWert(txtTextVorNummer.Text) & "', var16 = '" & chkArtikelExport.Checked.ToString & "', var17 = '" & chkBestellungImport.Checked.ToString & "', var18 = '" & kZahlungsart & "', var19 = '" & kFFALager & "', var20 = '" & chkLagerbestandImport.Checked.ToString & "', var21 = '" & chkBestelldatenExport.Checked.ToString & "', var22 = '" & kAmeiseImportvorlage & "', var23 = '" & chkEinlagerungExport.Checked.ToString & "' WHERE name = '" & PlattformGewählt & "'")

    End Sub

    ''' <summary>
    ''' Maps each of the nine colour names to a fixed numeric string. Any other input, including no
    ''' selection, reaches the final Else and gets the same value as Weiß. These names and the lists
    ''' in frmPlattformen_Load and cmbFarbwahl_SelectedIndexChanged must stay in step.
    ''' </summary>
    Private Function kColor(Farbe As String)
        If Farbe = "Rot" Then
            Return "255"
        ElseIf Farbe = "Orange" Then
            Return "32767"
        ElseIf Farbe = "Grün" Then
            Return "65280"
        ElseIf Farbe = "Gelb" Then
            Return "65535"
        ElseIf Farbe = "Grau" Then
            Return "8355711"
        ElseIf Farbe = "Pink" Then
            Return "16711935"
        ElseIf Farbe = "Lila" Then
            Return "16744576"
        ElseIf Farbe = "Hellblau" Then
            Return "16776960"
        ElseIf Farbe = "Weiß" Then
            Return "16777215"
        Else
            Return "16777215"
        End If
    End Function

    ''' <summary>
    ''' Rebuilds every lookup combo box from its table, then sets the controls from
    ''' SchnittstellenArray and AbgleichConfig, so both arrays must be loaded first. Stored keys are
    ''' turned back into display names with one query each, and SelectedItem is set to that name;
    ''' since the lists were just cleared, a name not in the list leaves the box without a
    ''' selection.
    ''' </summary>
    Private Sub FelderFüllen()
        cmbFirma.Items.Clear()
        cmbBenutzer.Items.Clear()
        cmbKundengruppe.Items.Clear()
        ' cmbFarbwahl is not cleared because its nine names are fixed at load. It is reset to Weiß
        ' so a platform with no stored colour shows white instead of the previous platform's
        ' colour.
        cmbFarbwahl.SelectedItem = "Weiß"
        cmbVersandart.Items.Clear()
        cmbSprache.Items.Clear()
        cmbZahlungsart.Items.Clear()
        cmbFFALager.Items.Clear()
        cmbFFAImportvorlage.Items.Clear()

        Dim Schnittstelle As String = SchnittstellenArray(0)

        ' Each list below follows one pattern: GetLength(0) minus one is the last index. A result
        ' with three names loops 0 To 2, and a result of length 0 loops 0 To -1 and adds nothing.
        Dim Firmen As Array = Array1(dbString, "SELECT cName FROM dbo.tfirma WHERE cName IS NOT NULL")
        Dim FirmenLength As Integer = Firmen.GetLength(0)
        FirmenLength = FirmenLength - 1

        For FirmenCounter As Integer = 0 To FirmenLength
            Dim Firma As String = Firmen(FirmenCounter)
            cmbFirma.Items.Add(Firma)
        Next

        Dim Benutzer As Array = Array1(dbString, "SELECT cLogin FROM dbo.tbenutzer")
        Dim BenutzerLength As Integer = Benutzer.GetLength(0)
        BenutzerLength = BenutzerLength - 1

        For BenutzerCounter As Integer = 0 To BenutzerLength
            Dim Login As String = Benutzer(BenutzerCounter)
            cmbBenutzer.Items.Add(Login)
        Next

        Dim Kundengruppen As Array = Array1(dbString, "SELECT cName FROM dbo.tKundenGruppe")
        Dim KundengruppenLength As Integer = Kundengruppen.GetLength(0)
        KundengruppenLength = KundengruppenLength - 1

        For KundengruppenCounter As Integer = 0 To KundengruppenLength
            Dim Kundengruppe As String = Kundengruppen(KundengruppenCounter)
            cmbKundengruppe.Items.Add(Kundengruppe)
        Next

        Dim Versandarten As Array = Array1(dbString, "SELECT cName FROM dbo.tversandart")
        Dim VersandartenLength As Integer = Versandarten.GetLength(0)
        VersandartenLength = VersandartenLength - 1

        For VersandartenCounter As Integer = 0 To VersandartenLength
            Dim Versandart As String = Versandarten(VersandartenCounter)
            cmbVersandart.Items.Add(Versandart)
        Next


        Dim Sprachen As Array = Array1(dbString, "SELECT cNameDeu FROM dbo.tSpracheUsed")
        Dim SprachenLength As Integer = Sprachen.GetLength(0)
        SprachenLength = SprachenLength - 1

        For SprachenCounter As Integer = 0 To SprachenLength
            Dim Sprache As String = Sprachen(SprachenCounter)
            cmbSprache.Items.Add(Sprache)
        Next

        Dim Zahlungsarten As Array = Array1(dbString, "SELECT cName FROM dbo.tZahlungsart")
        Dim ZahlungsartenLength As Integer = Zahlungsarten.GetLength(0)
        ZahlungsartenLength = ZahlungsartenLength - 1

        For ZahlungsartenCounter As Integer = 0 To ZahlungsartenLength
            Dim Zahlungsart As String = Zahlungsarten(ZahlungsartenCounter)
            cmbZahlungsart.Items.Add(Zahlungsart)
        Next

        Dim AmeiseImportvorlagen As Array = Array1(dbString, "SELECT cName FROM eazybusiness.dbo.ameise_importvorlage WHERE kImportTyp = '13'")
        Dim AmeiseImportvorlagenLength As Integer = AmeiseImportvorlagen.GetLength(0)
        AmeiseImportvorlagenLength = AmeiseImportvorlagenLength - 1

        For AmeiseImportvorlagenCounter As Integer = 0 To AmeiseImportvorlagenLength
            Dim AmeiseImportvorlage As String = AmeiseImportvorlagen(AmeiseImportvorlagenCounter)
            cmbFFAImportvorlage.Items.Add(AmeiseImportvorlage)
        Next

        Dim FFALagerarten As Array = Array1(dbString, "SELECT cName FROM dbo.tWarenlager")
        Dim FFALagerartenLength As Integer = FFALagerarten.GetLength(0)
        FFALagerartenLength = FFALagerartenLength - 1

        For FFALagerartenCounter As Integer = 0 To FFALagerartenLength
            Dim FFALagerart As String = FFALagerarten(FFALagerartenCounter)
            cmbFFALager.Items.Add(FFALagerart)
        Next

        ' Replace removes every occurrence of the prefix, not only a leading one.
        txtShopName.Text = Replace(dbAbfrageEinfach(dbString, "SELECT cName FROM dbo.tShop WHERE kShop = '" & SchnittstellenArray(1) & "'"), "sylador: ", "")

        ' Informationen ausfüllen.

        chkPlattformAktiv.Checked = SchnittstellenArray(2)

        ' Each IsDBNull test leaves the control in its cleared or default state when the column
        ' was never written. var2 is read without such a test because every row-creating insert in
        ' PlattformenWählen sets it.
        If IsDBNull(SchnittstellenArray(3)) = True Then
        Else
            ' var3 holds kFirma. The name is fetched again so it can be matched against the list
            ' that was just filled.
            cmbFirma.SelectedItem = dbAbfrageEinfach(dbString, "SELECT cName FROM dbo.tfirma WHERE kFirma = '" & SchnittstellenArray(3) & "'")
        End If


        If IsDBNull(SchnittstellenArray(4)) = True Then
        Else
            cmbBenutzer.SelectedItem = dbAbfrageEinfach(dbString, "SELECT cLogin FROM dbo.tbenutzer WHERE kBenutzer = '" & SchnittstellenArray(4) & "'")
        End If

        If IsDBNull(SchnittstellenArray(5)) = True Then
        Else
            cmbKundengruppe.SelectedItem = dbAbfrageEinfach(dbString, "SELECT cName FROM dbo.tKundengruppe WHERE kKundengruppe = '" & SchnittstellenArray(5) & "'")
        End If

        If IsDBNull(SchnittstellenArray(6)) = True Then
        Else
            ' var6 holds the colour name itself, so no lookup is needed. var7 is never read back,
            ' because kColor derives it again on save.
            cmbFarbwahl.SelectedItem = SchnittstellenArray(6)
        End If

        If IsDBNull(SchnittstellenArray(8)) = True Then
        Else
            cmbVersandart.SelectedItem = dbAbfrageEinfach(dbString, "SELECT cName FROM dbo.tversandart WHERE kVersandart = '" & SchnittstellenArray(8) & "'")
        End If

        If IsDBNull(SchnittstellenArray(9)) = True Then
        Else
            cmbSprache.SelectedItem = dbAbfrageEinfach(dbString, "SELECT cNameDeu FROM dbo.tSpracheUsed WHERE kSprache = '" & SchnittstellenArray(9) & "'")
        End If

        If IsDBNull(SchnittstellenArray(10)) = True Then
        Else
            txtUserFTP.Text = SchnittstellenArray(10)
        End If

        If IsDBNull(SchnittstellenArray(11)) = True Then
        Else
            txtKennwortFTP.Text = Verschluessel(SchnittstellenArray(11), "<ENCRYPTION_KEY>")
        End If

        If IsDBNull(SchnittstellenArray(12)) = True Then
        Else
            txtAdresseFTP.Text = SchnittstellenArray(12)
        End If

        If IsDBNull(SchnittstellenArray(13)) = True Then
        Else
            txtVerzeichnisImport.Text = SchnittstellenArray(13)
        End If

        If IsDBNull(SchnittstellenArray(14)) = True Then
        Else
            txtVerzeichnissExport.Text = SchnittstellenArray(14)
        End If

        If IsDBNull(SchnittstellenArray(15)) = True Then
        Else
            txtTextVorNummer.Text = SchnittstellenArray(15)
        End If

        If IsDBNull(SchnittstellenArray(16)) = True Then
        Else
            chkArtikelExport.Checked = SchnittstellenArray(16)
        End If

        If IsDBNull(SchnittstellenArray(17)) = True Then
        Else
            chkBestellungImport.Checked = SchnittstellenArray(17)
        End If

        If IsDBNull(SchnittstellenArray(18)) = True Then
        Else
            cmbZahlungsart.SelectedItem = dbAbfrageEinfach(dbString, "SELECT cName FROM dbo.tZahlungsart WHERE kZahlungsart = '" & SchnittstellenArray(18) & "'")
        End If

        If IsDBNull(SchnittstellenArray(19)) = True Then
        Else
            cmbFFALager.SelectedItem = dbAbfrageEinfach(dbString, "SELECT cName FROM dbo.tWarenLager WHERE kWarenLager = '" & SchnittstellenArray(19) & "'")
        End If

        If IsDBNull(SchnittstellenArray(20)) = True Then
        Else
            chkLagerbestandImport.Checked = SchnittstellenArray(20)
        End If

        If IsDBNull(SchnittstellenArray(21)) = True Then
        Else
            chkBestelldatenExport.Checked = SchnittstellenArray(21)
        End If

        If IsDBNull(SchnittstellenArray(22)) = True Then
        Else
            cmbFFAImportvorlage.SelectedItem = dbAbfrageEinfach(dbString, "SELECT cName FROM eazybusiness.dbo.ameise_importvorlage WHERE kImportVorlage = '" & SchnittstellenArray(22) & "'")
        End If

        If IsDBNull(SchnittstellenArray(23)) = True Then
        Else
            chkEinlagerungExport.Checked = SchnittstellenArray(23)
        End If

        If IsDBNull(AbgleichConfig(1)) = True Then
        Else
            ' Setting a value outside Minimum/Maximum throws. The allowed ranges are 120 to 600
            ' here, 25 to 10,000,000 for both quantities, and 120 to 10,000 for numArtikelUpdateTime.
            ' The inserted defaults 120, 25, 125 and 25 fall within these ranges.
            numArtikelKomplettTime.Value = CInt(AbgleichConfig(1))
        End If

        ' Each remaining assignment is subject to the range limits described above; a stored value
        ' outside them throws here.
        If IsDBNull(AbgleichConfig(2)) = True Then
        Else
            numArtikelKomplettMenge.Value = CInt(AbgleichConfig(2))
        End If

        If IsDBNull(AbgleichConfig(3)) = True Then
        Else
            numArtikelUpdateTime.Value = CInt(AbgleichConfig(3))
        End If

        If IsDBNull(AbgleichConfig(4)) = True Then
        Else
            numArtikelUpdateMenge.Value = CInt(AbgleichConfig(4))
        End If

    End Sub


    ''' <summary>
    ''' Previews the chosen colour on lblFarbe. A value outside the nine names leaves the previous
    ''' colour in place.
    ''' </summary>
    Private Sub cmbFarbwahl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFarbwahl.SelectedIndexChanged
        If cmbFarbwahl.SelectedItem = "Rot" Then
            lblFarbe.BackColor = Color.Red
        ElseIf cmbFarbwahl.SelectedItem = "Orange" Then
            lblFarbe.BackColor = Color.Orange
        ElseIf cmbFarbwahl.SelectedItem = "Grün" Then
            lblFarbe.BackColor = Color.Lime
        ElseIf cmbFarbwahl.SelectedItem = "Gelb" Then
            lblFarbe.BackColor = Color.Yellow
        ElseIf cmbFarbwahl.SelectedItem = "Grau" Then
            lblFarbe.BackColor = Color.DimGray
        ElseIf cmbFarbwahl.SelectedItem = "Pink" Then
            lblFarbe.BackColor = Color.Fuchsia
        ElseIf cmbFarbwahl.SelectedItem = "Lila" Then
            lblFarbe.BackColor = Color.MediumPurple
        ElseIf cmbFarbwahl.SelectedItem = "Hellblau" Then
            lblFarbe.BackColor = Color.Aqua
        ElseIf cmbFarbwahl.SelectedItem = "Weiß" Then
            lblFarbe.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Shows the tabs a platform uses and loads its rows. If the rows do not exist, it first
    ''' creates a tShop row, a SYLADOR_schnittstellen row and a SYLADOR_tAbgleichConfig row.
    ''' </summary>
    Public Function PlattformenWählen()
        ' Resets the colour before any branch runs, so the preview does not keep the previous
        ' platform's choice.
        cmbFarbwahl.SelectedItem = "Weiß"

        ' talravan shows the general tab and disables saving and the platform list. The user
        ' cannot save or switch platforms until btnDUOPrüfen_Click reports a working FTP
        ' connection.
        If PlattformGewählt = "talravan" Then

            tcEinstellungen.TabPages.Add(tpAllgemein)
            cmdSpeichern.Enabled = False
            lblSpeicherHilfe.Visible = True
            lvPlattformen.Enabled = False

            ' The stock import option is hidden for talravan and shown again in the TDEU-Halle
            ' branch.
            chkLagerbestandImport.Visible = False

            '  prüfung hier auf schnittstelle durchführen.
            Dim duo As String = dbAbfrageEinfach(dbString, "SELECT name FROM dbo.SYLADOR_schnittstellen WHERE name = 'talravan'")

            ' A non-empty name means the interface row exists. The sync config lives in a separate
            ' table and may still be missing, which is why the marker check follows.
            If duo <> "" Then
                SchnittstellenArray = SchnittstellenLaden(dbString, "talravan")
                AbgleichConfig = dbAbgleichConfig(dbString, PlattformGewählt)

                If AbgleichConfig(0) = "##unbekannte-schnittstelle-sylador##" Then
                    dbUpdate(dbString, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cArtikelKomplettTime, cArtikelKomplettMenge, cArtikelUpdateTime, cArtikelUpdateMenge) VALUES ('" & PlattformGewählt & "', '120', '25', '125', '25')")
                End If

                ' Reloaded after the possible insert so that AbgleichConfig holds real values, not
                ' the marker row, when FelderFüllen reads it.
                AbgleichConfig = dbAbgleichConfig(dbString, PlattformGewählt)

                tcEinstellungen.TabPages.Add(tpFTP)
                tcEinstellungen.TabPages.Add(tpImExport)
                FelderFüllen()

            Else

                ' First use: the key read through tpk becomes the new kShop, and the tShop counter
                ' in dbo.tpk is set to that key plus one. For example, "17" + 1 gives 18, so the
                ' next creation gets a different key; a non-numeric value would throw here.
                Dim kShop As String = tpk(dbString, "tShop")
                Dim nummer As String = kShop + 1
                dbUpdate(dbString, "UPDATE dbo.tpk SET nummer = '" & nummer & "' WHERE cName = 'tShop'")
                ' The shop name already carries the prefix that PlattformSpeichern writes. The
                ' same kShop goes into var1 below, which links tShopSprache and tShopKundenGruppe
                ' to this shop.
                dbUpdate(dbString, "INSERT INTO dbo.tShop (kShop, cAPIKey, cName, cServerWeb, cBenutzerWeb, cPasswortWeb, nHttpPut, nShopAuftragsNr, nGesperrt, kFirma, nAngebot, kKategorie, nTyp, kAlterShop) VALUES ('" & kShop & "', 'sylador', '" & "sylador: " & "talravan" & "', 'sylador', 'DO_NOT_CHANGE_1', '" & "" & "', '1', '0', '1', '1', '0', '0', '3', '" & "" & "')")
                ' var2 'FALSE' keeps the new platform inactive until the user enables it and
                ' saves.
                dbUpdate(dbString, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2) VALUES ('talravan', '" & kShop & "', 'FALSE')")
                dbUpdate(dbString, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cArtikelKomplettTime, cArtikelKomplettMenge, cArtikelUpdateTime, cArtikelUpdateMenge) VALUES ('talravan', '120', '25', '125', '25')")
                ' Loaded back from the database so the arrays reflect the rows just inserted
                ' before FelderFüllen reads them.
                SchnittstellenArray = SchnittstellenLaden(dbString, "talravan")
                AbgleichConfig = dbAbgleichConfig(dbString, PlattformGewählt)

                tcEinstellungen.TabPages.Add(tpFTP)
                tcEinstellungen.TabPages.Add(tpImExport)
                FelderFüllen()

            End If

        ElseIf PlattformGewählt = "Cdiscount" Then

            ' This branch adds only the general tab and leaves saving and the platform list
            ' enabled.
            tcEinstellungen.TabPages.Add(tpAllgemein)

            Dim Cdiscount As String = ""

            '  prüfung hier auf schnittstelle durchführen.
            Cdiscount = dbAbfrageEinfach(dbString, "SELECT name FROM dbo.SYLADOR_schnittstellen WHERE name = 'Cdiscount'")

            If Cdiscount <> "" Then
                SchnittstellenArray = SchnittstellenLaden(dbString, "Cdiscount")
                FelderFüllen()
            Else
                Dim kShop As String = tpk(dbString, "tShop")
                Dim nummer As String = kShop + 1
                dbUpdate(dbString, "UPDATE dbo.tpk SET nummer = '" & nummer & "' WHERE cName = 'tShop'")
                dbUpdate(dbString, "INSERT INTO dbo.tShop (kShop, cAPIKey, cName, cServerWeb, cBenutzerWeb, cPasswortWeb, nHttpPut, nShopAuftragsNr, nGesperrt, kFirma, nAngebot, kKategorie, nTyp, kAlterShop) VALUES ('" & kShop & "', 'sylador', '" & "Cdiscount - Test" & "', 'sylador', 'DO_NOT_CHANGE_1', '" & "" & "', '1', '0', '1', '1', '0', '0', '3', '" & "" & "')")
                dbUpdate(dbString, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2) VALUES ('Cdiscount', '" & kShop & "', 'FALSE')")
                dbUpdate(dbString, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cArtikelKomplettTime, cArtikelKomplettMenge, cArtikelUpdateTime, cArtikelUpdateMenge) VALUES ( '" & PlattformGewählt & "', '120', '25', '125', '25')")
                SchnittstellenArray = SchnittstellenLaden(dbString, "Cdiscount")

                FelderFüllen()
            End If
        ElseIf PlattformGewählt = "TDEU-Halle" Then

            ' TDEU-Halle also uses the fulfilment tab and, like talravan, stays locked until the
            ' FTP test passes.
            tcEinstellungen.TabPages.Add(tpAllgemein)
            ' Tabs appear in the order they are added: general, import/export, FTP, then
            ' fulfilment.
            tcEinstellungen.TabPages.Add(tpImExport)
            tcEinstellungen.TabPages.Add(tpFTP)
            tcEinstellungen.TabPages.Add(tpFFA)

            lvPlattformen.Enabled = False
            cmdSpeichern.Enabled = False
            lblSpeicherHilfe.Visible = True
            chkLagerbestandImport.Visible = True

            Dim TDEU As String = ""

            '  prüfung hier auf schnittstelle durchführen.
            TDEU = dbAbfrageEinfach(dbString, "SELECT name FROM dbo.SYLADOR_schnittstellen WHERE name = 'TDEU-Halle'")

            If TDEU <> "" Then
                SchnittstellenArray = SchnittstellenLaden(dbString, "TDEU-Halle")
                AbgleichConfig = dbAbgleichConfig(dbString, PlattformGewählt)

                If AbgleichConfig(0) = "##unbekannte-schnittstelle-sylador##" Then
                    dbUpdate(dbString, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cArtikelKomplettTime, cArtikelKomplettMenge, cArtikelUpdateTime, cArtikelUpdateMenge) VALUES ('" & PlattformGewählt & "', '120', '25', '125', '25')")
                End If

                AbgleichConfig = dbAbgleichConfig(dbString, PlattformGewählt)

                FelderFüllen()
            Else
                ' Same key allocation and three-row creation as in the talravan branch, except
                ' that the shop name is stored without the prefix.
                Dim kShop As String = tpk(dbString, "tShop")
                Dim nummer As String = kShop + 1
                dbUpdate(dbString, "UPDATE dbo.tpk SET nummer = '" & nummer & "' WHERE cName = 'tShop'")
                dbUpdate(dbString, "INSERT INTO dbo.tShop (kShop, cAPIKey, cName, cServerWeb, cBenutzerWeb, cPasswortWeb, nHttpPut, nShopAuftragsNr, nGesperrt, kFirma, nAngebot, kKategorie, nTyp, kAlterShop) VALUES ('" & kShop & "', 'sylador', '" & "TDEU-Halle" & "', 'sylador', 'DO_NOT_CHANGE_1', '" & "" & "', '1', '0', '1', '1', '0', '0', '3', '" & "" & "')")
                dbUpdate(dbString, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2) VALUES ('TDEU-Halle', '" & kShop & "', 'FALSE')")
                dbUpdate(dbString, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cArtikelKomplettTime, cArtikelKomplettMenge, cArtikelUpdateTime, cArtikelUpdateMenge) VALUES ( '" & PlattformGewählt & "', '120', '25', '125', '25')")
                SchnittstellenArray = SchnittstellenLaden(dbString, "TDEU-Halle")
                AbgleichConfig = dbAbgleichConfig(dbString, PlattformGewählt)

                FelderFüllen()
            End If
        End If
    End Function

    ''' <summary>
    ''' With no platform loaded there is nothing to write, and PlattformSpeichern would have no
    ''' SchnittstellenArray to use. Otherwise the loaded platform is saved and the dialog then
    ''' closes.
    ''' </summary>
    Private Sub cmdSpeichern_Click(sender As Object, e As EventArgs) Handles cmdSpeichern.Click
        If PlattformGewählt = "" Then
            Me.Close()
        Else
            PlattformSpeichern()
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' All five FTP fields must be filled before FTPtest runs, but only the address, user, password
    ''' and import folder are passed to it; the export folder is only checked for being non-empty.
    ''' On success the locks set by PlattformenWählen are lifted; on failure they stay set.
    ''' </summary>
    Private Sub btnDUOPrüfen_Click(sender As Object, e As EventArgs) Handles btnDUOPrüfen.Click
        Dim duoTest As Boolean


        If txtAdresseFTP.Text = "" Or txtKennwortFTP.Text = "" Or txtUserFTP.Text = "" Or txtVerzeichnisImport.Text = "" Or txtVerzeichnissExport.Text = "" Then
            MessageBox.Show("Die FTP Daten sind nicht ausgefüllt, bitte korrigieren.")
        Else
            duoTest = FTPtest(txtAdresseFTP.Text, txtUserFTP.Text, txtKennwortFTP.Text, txtVerzeichnisImport.Text)
            If duoTest = True Then
                MessageBox.Show("FTP Daten sind in Ordnung. Schnittstelle wurde gespeichert.")
                cmdSpeichern.Enabled = True
                lblSpeicherHilfe.Visible = False
                lvPlattformen.Enabled = True
                ' Saving here writes under the current PlattformGewählt, so a passed test is
                ' stored even if the dialog is then closed with cmdSchließen.
                PlattformSpeichern()
            Else
                cmdSpeichern.Enabled = False
                lblSpeicherHilfe.Visible = True
                lvPlattformen.Enabled = False
                MessageBox.Show("FTP Daten sind Fehlerhaft, bitte Einstellungen korrigieren.")
            End If
        End If
    End Sub

    Private Sub cmdAnlegen_Click(sender As Object, e As EventArgs) Handles cmdAnlegen.Click
        AttributeAnlegen()
    End Sub
    ''' <summary>
    ''' Creates the JTL attributes that the article sync reads (hn_color, hn_size) when they are
    ''' missing.
    ''' </summary>
    Public Sub AttributeAnlegen()
        ' Each name is checked with its own connection and a parameterised count. spAddAttribut is
        ' called only when no tAttributSprache row has that cName, so names already present are
        ' skipped.
        For Each cName As String In {"hn_color", "hn_size"}
            Using cn As New SqlClient.SqlConnection(dbString), cmd As New SqlClient.SqlCommand("SELECT COUNT(*) FROM dbo.tAttributSprache WHERE cName = @cName", cn)
                cmd.Parameters.AddWithValue("@cName", cName)
                cn.Open()
                If CInt(cmd.ExecuteScalar()) = 0 Then
                    pelmeRa.JTL.spAddAttribut(dbString, "", cName, "sylador", "Wird vom Artikelabgleich gelesen", 0, 1, 0, 0, "", 0)
                End If
            End Using
        Next
        ' Shown after the loop whether or not anything was created.
        MessageBox.Show("Attribute hn_color und hn_size sind angelegt.")
    End Sub
End Class
