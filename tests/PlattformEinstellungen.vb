' G1: the platform settings dialog.
Public Class PlattformEinstellungen

    Private Shared Function Wert(ByVal db As Datenbank, ByVal sql As String) As String
        Return pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, sql)
    End Function

    ''' <summary>
    ''' Shows the form and selects the list item at the given index. DoEvents lets the selection
    ''' handlers run before the form is returned.
    ''' </summary>
    Friend Shared Function Oeffnen(ByVal plattform As Integer) As garleDor.frmPlattformen
        Dim f As New garleDor.frmPlattformen()
        f.Show()
        CType(Element(f, "lvPlattformen"), ListView).Items(plattform).Selected = True
        Application.DoEvents()
        Return f
    End Function

    <Fact>
    Public Sub Plattform_wirdAngelegtGespeichertUndMitFtpPruefungFreigegeben()
        ' The FTP server runs on port 21 for the length of the test. Only the import folder is
        ' created under its root.
        Using db As New Datenbank(), ftp As New FtpServer(21)
            db.SyladorTabellenAnlegen()
            welvoLia.Basis.dbString = db.Verbindung
            IO.Directory.CreateDirectory(IO.Path.Combine(ftp.Ordner, "import"))
            Dim f = Oeffnen(0)
            Dim kShop As String = Wert(db, "SELECT var1 FROM dbo.SYLADOR_schnittstellen WHERE name = 'talravan'")
            Assert.Equal("sylador: talravan", Wert(db, "SELECT cName FROM dbo.tShop WHERE kShop = '" & kShop & "'"))
            Assert.Equal("1", Wert(db, "SELECT COUNT(*) FROM dbo.SYLADOR_tAbgleichConfig WHERE cSchnittstelle = 'talravan'"))
            Assert.Contains(CObj("Meine Firma"), CType(Element(f, "cmbFirma"), ComboBox).Items.Cast(Of Object)())
            Assert.False(CType(Element(f, "cmdSpeichern"), Button).Enabled)

            CType(Element(f, "cmbFirma"), ComboBox).SelectedItem = "Meine Firma"
            Element(f, "txtShopName").Text = "Mein talravan"
            Element(f, "txtAdresseFTP").Text = "127.0.0.1"
            Element(f, "txtUserFTP").Text = "user"
            Element(f, "txtKennwortFTP").Text = "falsch"
            Element(f, "txtVerzeichnisImport").Text = "/import"
            Element(f, "txtVerzeichnissExport").Text = "/export"
            Assert.Equal({"FTP Daten sind Fehlerhaft, bitte Einstellungen korrigieren."}, MitAntwort(Sub() Klicken(f, "btnDUOPrüfen_Click"), "OK"))
            Assert.False(CType(Element(f, "cmdSpeichern"), Button).Enabled)
            Element(f, "txtKennwortFTP").Text = "passwort"
            ' A passing check saves the interface, and only then is Save enabled.
            Assert.Equal({"FTP Daten sind in Ordnung. Schnittstelle wurde gespeichert."}, MitAntwort(Sub() Klicken(f, "btnDUOPrüfen_Click"), "OK"))
            Assert.True(CType(Element(f, "cmdSpeichern"), Button).Enabled)
            f.Close()

            ' After closing, the shop name is stored with the "sylador: " prefix. var3 holds "1",
            ' and var11 does not hold the password in plain text.
            Assert.Equal("sylador: Mein talravan", Wert(db, "SELECT cName FROM dbo.tShop WHERE kShop = '" & kShop & "'"))
            Assert.Equal("1", Wert(db, "SELECT var3 FROM dbo.SYLADOR_schnittstellen WHERE name = 'talravan'"))
            Assert.NotEqual("passwort", Wert(db, "SELECT var11 FROM dbo.SYLADOR_schnittstellen WHERE name = 'talravan'"))

            Dim wieder = Oeffnen(0)
            ' Reopening shows the plain password again, so the stored var11 value is turned back
            ' into the password when the form loads.
            Assert.Equal("passwort", Element(wieder, "txtKennwortFTP").Text)
            Assert.Equal("Mein talravan", Element(wieder, "txtShopName").Text)
            Element(wieder, "txtVerzeichnissExport").Text = ""
            Assert.Equal({"Die FTP Daten sind nicht ausgefüllt, bitte korrigieren."}, MitAntwort(Sub() Klicken(wieder, "btnDUOPrüfen_Click"), "OK"))
            wieder.Close()
            ' Opening the dialog twice must not create a second shop or interface row.
            Assert.Equal("1", Wert(db, "SELECT COUNT(*) FROM dbo.tShop WHERE cName LIKE 'sylador:%'"))
            Assert.Equal("1", Wert(db, "SELECT COUNT(*) FROM dbo.SYLADOR_schnittstellen WHERE name = 'talravan'"))
        End Using
    End Sub

    <Fact>
    Public Sub Anlegen_erzeugtDieAttributeNurEinmal()
        Using db As New Datenbank()
            welvoLia.Basis.dbString = db.Verbindung
            Dim f As New garleDor.frmPlattformen()
            ' The form is never shown here. Two clicks on Anlegen must still leave exactly one row
            ' for each hn_ attribute.
            MitAntwort(Sub() Klicken(f, "cmdAnlegen_Click"), "OK")
            MitAntwort(Sub() Klicken(f, "cmdAnlegen_Click"), "OK")
            Assert.Equal("1", Wert(db, "SELECT COUNT(*) FROM dbo.tAttributSprache WHERE cName = 'hn_color'"))
            Assert.Equal("1", Wert(db, "SELECT COUNT(*) FROM dbo.tAttributSprache WHERE cName = 'hn_size'"))
        End Using
    End Sub

End Class
