' W9 TDEU exports, W10 FTP, W12 SQL export, W14 Mirakl fields: welvoLia's public calls.
Public Class WelvoLiaAufrufe

    ''' <summary>
    ''' This builds a folder path below the executable's directory and creates it. CreateDirectory
    ''' does nothing if the folder already exists, so repeated calls are harmless.
    ''' </summary>
    Private Shared Function Programmordner(ByVal ParamArray teile As String()) As String
        Dim pfad As String = IO.Path.Combine({IO.Path.GetDirectoryName(Application.ExecutablePath)}.Concat(teile).ToArray())
        IO.Directory.CreateDirectory(pfad)
        Return pfad
    End Function

    <Fact>
    Public Sub TDEU_schreibtUmlagerungUndLieferantenbestellungNurEinmal()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            ' The welvoLia calls below take no connection string, so they are pointed at the test
            ' database first.
            db.WelvoLiaVerbinden()
            Dim cs As String = db.Verbindung
            ' TDEU writes its CSV files into this folder, so it must exist before the export.
            Dim export As String = Programmordner("Downloads", "TDEU", "Export")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tlieferadresse (kLieferAdresse, cFirma) VALUES (1, 'Meine Firma')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tBestellung (kBestellung, cType, kLieferAdresse) VALUES (70, 'U', 1)")
            ' A position for article A-1 with quantity 4 is added to order 70 through the stored
            ' procedure.
            Dim kPos As Integer = CInt(JTL("spBestellposAnlegen", cs, "kBestellung", 70, "cArtNr", "A-1", "nAnzahl", 4D))
            ' The file name is built from the order key: order 70 gives Umlagerung-70.csv.
            Assert.Equal("Umlagerung-70.csv", CStr(welvoLia.TDEU.UmlagerungenSenden("3", "1")))
            ' The file has a header followed by one semicolon-separated line per position: article
            ' number and quantity.
            Assert.Equal({"ArtikelNr;ZulaufMenge", "A-1;4"}, IO.File.ReadAllLines(IO.Path.Combine(export, "Umlagerung-70.csv")))
            ' The second call returns "False", so order 70 is not exported a second time.
            Assert.Equal("False", CStr(welvoLia.TDEU.UmlagerungenSenden("3", "1")))

            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tLieferantenBestellungLA (kLieferantenBestellungLA, cFirma) VALUES (1, 'Meine Firma')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tLieferantenBestellung (kLieferantenBestellung, kLieferantenBestellungLA, nStatus) VALUES (80, 1, 600)")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tLieferantenBestellungPos (kLieferantenBestellung, cArtNr, fMenge) VALUES (80, 'B-2', 3)")
            ' Supplier order 80 and its single position B-2 with quantity 3 become
            ' Lieferantenbestellung-80.csv.
            Dim datei As String = CStr(welvoLia.TDEU.LieferantenBestellungSenden("3", "1"))
            Assert.Equal("Lieferantenbestellung-80.csv", datei)
            Assert.Equal({"ArtikelNr;ZulaufMenge", "B-2;3"}, IO.File.ReadAllLines(IO.Path.Combine(export, datei)))
            ' The export is recorded as exactly one SYLADOR_tBestellung row with cArt 'LieferBest'
            ' for order 80.
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT COUNT(*) FROM dbo.SYLADOR_tBestellung WHERE cArt = 'LieferBest' AND cWawiBestellung = '80'"))
        End Using
    End Sub

    <Fact>
    Public Sub FTP_PruefenHochladenUndHerunterladen()
        ' The test FTP server listens on port 21 and serves the local folder ftp.Ordner. It stops
        ' when the Using block ends.
        Using ftp As New FtpServer(21)
            IO.Directory.CreateDirectory(IO.Path.Combine(ftp.Ordner, "ein"))
            ' FTPtest is true only when both the login and the folder work. A wrong password or a
            ' missing folder each give False.
            Assert.True(welvoLia.Tools.FTPtest("127.0.0.1", "user", "passwort", "/ein"))
            Assert.False(welvoLia.Tools.FTPtest("127.0.0.1", "user", "falsch", "/ein"))
            Assert.False(welvoLia.Tools.FTPtest("127.0.0.1", "user", "passwort", "/gibt-es-nicht"))
            ' GetTempFileName creates an empty file, and its content is written on the next line.
            Dim lokal As String = IO.Path.GetTempFileName()
            IO.File.WriteAllText(lokal, "Inhalt")
            Assert.True(welvoLia.Tools.FTPUpload("127.0.0.1", "user", "passwort", "/ein/datei.txt", lokal))
            Assert.Equal("Inhalt", IO.File.ReadAllText(IO.Path.Combine(ftp.Ordner, "ein", "datei.txt")))
            ' The download goes to a new file, so the matching content can only have come from the
            ' server.
            Dim zurueck As String = lokal & ".zurueck"
            Assert.True(welvoLia.Tools.FTPDownload("127.0.0.1", "user", "passwort", "/ein/datei.txt", zurueck))
            Assert.Equal("Inhalt", IO.File.ReadAllText(zurueck))
        End Using
    End Sub

    <Fact>
    Public Sub SQLExport_schreibtDieZeilenAlsCsv()
        Using db As New Datenbank()
            db.WelvoLiaVerbinden()
            ' SQLExport writes into the Downloads folder below the startup path, so that folder is
            ' created first.
            Programmordner("Downloads")
            welvoLia.clAllgemein.SQLExport("firmen", "SELECT kFirma, cName FROM dbo.tFirma")
            Dim zeilen = IO.File.ReadAllLines(IO.Path.Combine(Application.StartupPath, "Downloads", "firmen.csv"))
            ' Each column name in the header is followed by ';', and each data row also ends with
            ' ';'.
            Assert.Equal("kFirma;cName;", zeilen(0))
            Assert.Equal("1;Meine Firma;", zeilen(1))
        End Using
    End Sub

    <Fact>
    Public Sub Mirakl_LegtDieTruffautFelderAnUndAktualisiertSie()
        Using db As New Datenbank()
            db.WelvoLiaVerbinden()
            welvoLia.clMirakl.CreateOwnFields(db.Verbindung, "https://tru-prod.mirakl.net", "1")
            ' The second call adds a trailing slash to the address. The count of "1" below shows
            ' it updates the existing fields instead of adding them again.
            welvoLia.clMirakl.CreateOwnFields(db.Verbindung, "https://tru-prod.mirakl.net/", "1")
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT COUNT(*) FROM dbo.tAttributSprache WHERE cName = 'TruffautCategories|sylador'"))
            ' The product-type attribute must be created as a free field, with nIstFreifeld set to
            ' 1.
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT nIstFreifeld FROM dbo.tAttribut WHERE kAttribut = (SELECT kAttribut FROM dbo.tAttributSprache WHERE cName = 'TruffautProductType|sylador')"))
            Assert.Contains("Jardin", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT cWertListe FROM dbo.tAttributSprache WHERE cName = 'TruffautCategories|sylador'"))
        End Using
    End Sub

    <Fact>
    Public Sub JTLAmeise_startetDieAmeiseMitVorlageUndDatei()
        Using db As New Datenbank()
            db.WelvoLiaVerbinden()
            ' JTLAmeise refers to this template by its key, 4.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.ameise_importvorlage (kImportVorlage, kImportTyp, cName) VALUES (4, 13, 'Artikelexport')")
            Dim datei As String = IO.Path.Combine(Programmordner("Downloads"), "ameise-export.csv")
            ' The old file is deleted first, so the wait loop only sees a file written by this
            ' run.
            IO.File.Delete(datei)
            welvoLia.clAllgemein.JTLAmeise("talravan", "E", "4", "ameise-export", "True")
            ' The file appears only after JTLAmeise returns. The loop polls up to 100 times with
            ' 100 ms between polls, about 10 seconds in all.
            For i As Integer = 1 To 100
                If IO.File.Exists(datei) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' The extra pause gives the writer time to finish after the file first appears.
            Threading.Thread.Sleep(200)
            Assert.Equal({"kImportVorlage;cName", "4;Artikelexport"}, IO.File.ReadAllLines(datei))
        End Using
    End Sub

    <Fact>
    Public Sub TDEU_BestellungUndTrackingDownload()
        ' Both the database and the FTP server are disposed when the block ends.
        Using db As New Datenbank(), ftp As New FtpServer(21)
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Dim cs As String = db.Verbindung
            Dim export As String = Programmordner("Downloads", "TDEU", "Export")
            Dim import As String = Programmordner("Downloads", "TDEU", "Import", "tracking")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tlieferadresse (kLieferAdresse, cVorname, cName, cStrasse, cPLZ, cOrt, cISO) VALUES (1, 'Anna', 'Muster', 'Weg 1', '10115', 'Berlin', 'DE')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tBestellung (kBestellung, kLieferAdresse) VALUES (70, 1)")
            Dim kPos As Integer = CInt(JTL("spBestellposAnlegen", cs, "kBestellung", 70, "cArtNr", "A-1", "cString", "Artikel A-1; rot", "nAnzahl", 2D, "fVKNetto", 9.5D))
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tLieferschein (kLieferschein, kBestellung, cLieferscheinNr, dErstellt) VALUES (11, 70, 'LS-11', GETDATE())")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tLieferscheinPos (kLieferschein, kBestellPos, fAnzahl) VALUES (11, " & kPos & ", 2)")
            ' The call takes the delivery note key 11, and the file is named after its number
            ' LS-11.
            Assert.Equal("Order-LS-11.csv", CStr(welvoLia.TDEU.BestellungSenden("3", "11")))
            Dim zeilen = IO.File.ReadAllLines(IO.Path.Combine(export, "Order-LS-11.csv"))
            Assert.Equal(2, zeilen.Length)
            Assert.StartsWith("LS-11;", zeilen(1))
            ' The line carries the address from tlieferadresse, then quantity 2 and price 9.5
            ' written with four decimals and a dot, then the quoted text.
            Assert.EndsWith(";Anna;Muster;Weg 1;10115;Berlin;DE;2.0000;A-1;""Artikel A-1; rot"";EUR;9.5000", zeilen(1))

            ' The 'TDEU-Halle' interface holds the FTP user in var10, the password in var11 in the
            ' form Entschluessel produces, and the host in var12.
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var10, var11, var12) VALUES ('TDEU-Halle', '3', 'user', '" & solroTec.Basis.Entschluessel("passwort", "<ENCRYPTION_KEY>") & "', '127.0.0.1')")
            IO.Directory.CreateDirectory(IO.Path.Combine(ftp.Ordner, "FTP_out", "tracking"))
            IO.File.WriteAllText(IO.Path.Combine(ftp.Ordner, "FTP_out", "tracking", "tracking-1.csv"), "LS-11;3S123")
            ' One file was waiting in FTP_out/tracking, so the result is 1.
            Assert.Equal(1, CInt(welvoLia.Tools.ftpTrackingDownload("TDEU-Halle")))
            Assert.Equal("LS-11;3S123", IO.File.ReadAllText(IO.Path.Combine(import, "tracking-1.csv")))
            ' The remote file is gone after the download, so it is not fetched a second time.
            Assert.False(IO.File.Exists(IO.Path.Combine(ftp.Ordner, "FTP_out", "tracking", "tracking-1.csv")))
        End Using
    End Sub

    <Fact>
    Public Sub FTP_BestellungenUndTagesdateienHerunterladen()
        Using db As New Datenbank(), ftp As New FtpServer(21)
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Dim downloads As String = Programmordner("Downloads")
            IO.Directory.CreateDirectory(IO.Path.Combine(ftp.Ordner, "out"))
            ' The FTP login as the platform settings dialog saves it.
            Dim f = PlattformEinstellungen.Oeffnen(0)
            Element(f, "txtAdresseFTP").Text = "127.0.0.1"
            Element(f, "txtUserFTP").Text = "user"
            Element(f, "txtKennwortFTP").Text = "passwort"
            Element(f, "txtVerzeichnisImport").Text = "/out"
            Element(f, "txtVerzeichnissExport").Text = "/out"
            MitAntwort(Sub() Klicken(f, "btnDUOPrüfen_Click"), "OK")
            Klicken(f, "cmdSpeichern_Click")
            IO.File.WriteAllText(IO.Path.Combine(ftp.Ordner, "out", "Orders-7.csv"), "7;A-1")
            ' Two day files sit side by side, one named with today's date and one old one.
            IO.File.WriteAllText(IO.Path.Combine(ftp.Ordner, "out", "stand-" & Date.Now.ToString("yyyy-MM-dd") & ".csv"), "heute")
            IO.File.WriteAllText(IO.Path.Combine(ftp.Ordner, "out", "stand-2001-01-01.csv"), "alt")
            Dim ziel As String = IO.Path.Combine(downloads, "tagesstand.csv")
            Assert.True(welvoLia.Tools.FTPMultiDownloader("127.0.0.1", "user", "passwort", "/out", ziel))
            ' The file named with today's date is the one downloaded to ziel.
            Assert.Equal("heute", IO.File.ReadAllText(ziel))
            ' Only the orders file is counted, so the day files do not match this download.
            Assert.Equal(1, CInt(welvoLia.Tools.ftpBestellungDownload("talravan")))
            Assert.Equal("7;A-1", IO.File.ReadAllText(IO.Path.Combine(downloads, "Orders-7.csv")))
            ' Three files were written, and after both downloads two remain on the server.
            Assert.Equal(2, IO.Directory.GetFiles(IO.Path.Combine(ftp.Ordner, "out")).Length)
        End Using
    End Sub

    <Fact>
    Public Sub stringConvertierer_ersetztUmlauteAusUtf8()
        ' The input is UTF-8 text misread as a single-byte code page, and stringConvertierer has
        ' to turn it back into the German letters.
        Assert.Equal("Müller Straße Ärger Übel", welvoLia.Tools.stringConvertierer("MÃ¼ller StraÃŸe Ã„rger Ãœbel"))
    End Sub

End Class
