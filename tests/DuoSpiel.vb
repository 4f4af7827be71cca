' S4 duo-spiel window and S5 duo-spiel export, S6 the internal helpers.
Public Class DuoSpiel

    ''' <summary>
    ''' Seeds one article with stock 5 and tax class 1; values are pasted into the SQL as literals,
    ''' so netto and gruppenpreis must be number text such as "10". Nothing for gruppenpreis leaves
    ''' the article without a customer group price; otherwise kPreis reuses the article key.
    ''' </summary>
    Private Shared Sub Artikel(ByVal cs As String, ByVal k As Integer, ByVal nr As String, ByVal ean As String, ByVal aktiv As String, ByVal netto As String, ByVal gruppenpreis As String)
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikel (kArtikel, cArtNr, cBarcode, cAktiv, fVKNetto, fUVP, fEbayPreis, fAmazonVK, kSteuerklasse) VALUES (" & k & ", '" & nr & "', '" & ean & "', '" & aktiv & "', " & netto & ", 0, 0, 0, 1)")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikelBeschreibung (kArtikel, kSprache, kPlattform, cName) VALUES (" & k & ", 1, 1, 'Artikel " & nr & "')")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tlagerbestand (kArtikel, fVerfuegbar) VALUES (" & k & ", 5)")
        If gruppenpreis IsNot Nothing Then
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tPreis (kPreis, kArtikel, kKundenGruppe, kShop) VALUES (" & k & ", " & k & ", 1, 0)")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tPreisDetail (kPreis, nAnzahlAb, fNettoPreis) VALUES (" & k & ", 0, " & gruppenpreis & ")")
        End If
    End Sub

    ''' <summary>
    ''' The export is written beside the program's executable, so tests read and delete it there.
    ''' </summary>
    Private Shared Function ExportDatei() As String
        Return IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "duospielexport.txt")
    End Function

    <Fact>
    Public Sub Automat_exportiertAktiveArtikelMitPreisquelleUndLaedtHoch()
        Using db As New Datenbank(), ftp As New FtpServer()
            db.SyladorTabellenAnlegen()
            ' var22 and var23 list the price sources in order, customer group price before
            ' standard sales price.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "UPDATE dbo.SYLADOR_schnittstellen SET var1 = '1', var9 = '0', var2 = 'user', var3 = 'passwort', var4 = 'ftp://127.0.0.1:" & ftp.Port & "/duospielexport.txt', var5 = 'Endkunden', var7 = 'Deutsch', var8 = 'Deutschland', var22 = 'Kundengruppe', var23 = 'Standard VK' WHERE name = 'duo-spiel'")
            ' A-1 has group price 20: 20 × 1.19 = 23.8 gross; B-2 is inactive and must not appear;
            ' C-3 has no group price, so its standard 5 net gives 5.95.
            Artikel(db.Verbindung, 1, "A-1", "4001", "Y", "10", "20")
            Artikel(db.Verbindung, 2, "B-2", "4002", "N", "10", Nothing)
            Artikel(db.Verbindung, 3, "C-3", "4003", "Y", "5", Nothing)
            Using f As New sylador.Automat()
                ' Starting must open no message box.
                Assert.Empty(MitAntwort(Sub() Klicken(f, "cmdStart_Click"), "OK"))
                Assert.Equal("duo-spiel: Aktiv" & vbNewLine & "duo-spiel Import: Inaktiv", Element(f, "lblStatus").Text)
            End Using
            Dim erwartet As String = "product-id-type" & vbTab & "product-id" & vbTab & "title" & vbTab & "condition-type" & vbTab & "sku" & vbTab & "quantity" & vbTab & "item-price" & vbTab & "vat-rate" & vbCrLf &
                "EAN" & vbTab & "4001" & vbTab & "Artikel A-1" & vbTab & "NEW" & vbTab & "A-1" & vbTab & "5" & vbTab & "23.8" & vbTab & "19" & vbCrLf &
                "EAN" & vbTab & "4003" & vbTab & "Artikel C-3" & vbTab & "NEW" & vbTab & "C-3" & vbTab & "5" & vbTab & "5.95" & vbTab & "19" & vbCrLf
            ' Turning CRLF into LF and then every LF into CRLF gives uniform CRLF endings whatever
            ' the writer used; a leading byte order mark is trimmed after.
            Dim zeilen As String = IO.File.ReadAllText(ExportDatei()).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            Assert.Equal(erwartet, zeilen.TrimStart(ChrW(&HFEFF)))
            ' The uploaded copy in the FTP folder must match the local file after the same
            ' normalisation.
            Assert.Equal(erwartet, ftp.Datei("duospielexport.txt").Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf).TrimStart(ChrW(&HFEFF)))
        End Using
    End Sub

    <Fact>
    Public Sub Export_altesSchemaNimmtDieNaechstePreisquelleUndInaktivExportiertNichts()
        Using db As New Datenbank(), ftp As New FtpServer()
            db.SyladorTabellenAnlegen()
            pelmeRa.Basis.dbUpdate(db.Verbindung, "UPDATE dbo.SYLADOR_schnittstellen SET var1 = '1', var2 = 'user', var3 = 'passwort', var4 = 'ftp://127.0.0.1:" & ftp.Port & "/duospielexport.txt', var5 = 'Endkunden', var22 = 'Kundengruppe', var23 = 'Standard VK' WHERE name = 'duo-spiel'")
            ' Name and tax rate sit in tArtikel itself; the tPreise group price is 0, so the next
            ' source, standard 10 net at 7 %, gives 10.7.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.tArtikel (kArtikel, cArtNr, cBarcode, cAktiv, fVKNetto, fUVP, fEbayPreis, fAmazonVK, fMwSt, cName) VALUES (1, 'A-1', '4001', 'Y', 10, 0, 0, 0, 7, 'Altes A'), (2, 'B-2', '4002', 'N', 10, 0, 0, 0, 7, 'Altes B')")
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.tlagerbestand (kArtikel, fVerfuegbar) VALUES (1, 2), (2, 2)")
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.tPreise (kArtikel, kKundenGruppe, fNettoPreis) VALUES (1, 1, 0)")
            ' WawiVers is shared state; the Finally clears it so later tests are not affected.
            sylador.Variablen.WawiVers = "0.9.9923"
            Try
                Dim export As New sylador.duoexport()
                Assert.Empty(MitAntwort(Sub() export.export(), "OK"))
            Finally
                sylador.Variablen.WawiVers = Nothing
            End Try
            Assert.EndsWith("EAN" & vbTab & "4001" & vbTab & "Altes A" & vbTab & "NEW" & vbTab & "A-1" & vbTab & "2" & vbTab & "10.7" & vbTab & "7", ftp.Datei("duospielexport.txt").TrimEnd())

            ' Deleting the file first lets the Exists check below prove that the inactive run
            ' wrote nothing.
            IO.File.Delete(ExportDatei())
            pelmeRa.Basis.dbUpdate(db.Verbindung, "UPDATE dbo.SYLADOR_schnittstellen SET var1 = '0' WHERE name = 'duo-spiel'")
            Using f As New sylador.Automat()
                Assert.Empty(MitAntwort(Sub() Klicken(f, "cmdStart_Click"), "OK"))
                Assert.StartsWith("duo-spiel: Inaktiv", Element(f, "lblStatus").Text)
            End Using
            Assert.False(IO.File.Exists(ExportDatei()))

            pelmeRa.Basis.dbUpdate(db.Verbindung, "DELETE FROM dbo.SYLADOR_schnittstellen WHERE name = 'duo-spiel'")
            ' With the interface row gone there are no FTP data, and the export reports that in a
            ' box.
            Assert.Contains("Upload kann nicht gestartet werden, bitte FTP-Daten kontrollieren", MitAntwort(Sub() Call New sylador.duoexport().export(), "OK"))
        End Using
    End Sub

    <Fact>
    Public Sub Internal_liestBestellschluesselUndEinzelwert()
        Using db As New Datenbank()
            sylador.Variablen.DatenbankString = db.Verbindung
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.tBestellung (cBestellNr) VALUES ('AU-7')")
            Dim intern As New sylador.Internal()
            ' kBESTELLUNGread must return the key the database assigned to order AU-7.
            Assert.Equal(CStr(intern.kBESTELLUNGread("AU-7")), pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT kBestellung FROM dbo.tBestellung WHERE cBestellNr = 'AU-7'"))
            ' SQLAbfrage1 takes the column to read, the table, the key column and its value.
            Assert.Equal("Meine Firma", CStr(intern.SQLAbfrage1("cName", "dbo.tFirma", "kFirma", "1")))
            Dim schluessel As Object = Nothing
            ' The lambda assigns the outer variable, so the reverse lookup's result survives
            ' MitAntwort, which must see no box.
            Assert.Empty(MitAntwort(Sub() schluessel = intern.SQLAbfrage1("kFirma", "dbo.tFirma", "cName", "Meine Firma"), "OK"))
            Assert.Equal("1", CStr(schluessel))
        End Using
    End Sub

End Class
