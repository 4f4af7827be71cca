' W2 marketplace articles to TalraVan through frmMarktplatzArtikel.
Public Class MarktplatzArtikel
    Implements IClassFixture(Of WebDienste)

    ''' <summary>
    ''' The constructor keeps nothing from its parameter. Asking for the WebDienste fixture makes
    ''' xUnit create it for this class before the test runs.
    ''' </summary>
    Public Sub New(ByVal web As WebDienste)
    End Sub

    <Fact>
    Public Sub ArtikelSendenMitBruttopreisUndBestandsgrenze()
        ' The test builds its own Datenbank. The Using disposes it when the test ends, even if an
        ' assertion fails.
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Dim cs As String = db.Verbindung
            ' The first interface row. Its var3 is '3', the same shop key that the tArtikelShop
            ' row below uses and that the SYLADOR_tArtikel counts check with kShop = 3.
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var3, var4, var5, var8, var10, var13, var15) VALUES ('TalraVan Kanal', 'TalraVan', 'MARKT', '3', 'haendler', '" & solroTec.Basis.Entschluessel("geheim", "TalraVan") & "', '1', 'True', '1', '3')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cSchnittstelleName) VALUES ('TalraVan', 'TalraVan Kanal')")
            ' The second MARKT interface row, with a different var1. Its name is the only entry
            ' the channel combo must list once the interface combo moves to index 2.
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var10) VALUES ('Truffaut', 'Mirakl', 'MARKT', 'True')")
            ' Article 1 has stock 10 in tlagerbestand and cInet 'Y' in shop 3. The grid must show
            ' it as its only row.
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikel (kArtikel, cArtNr, cBarcode, fVKNetto, kSteuerklasse, nPuffer) VALUES (1, 'A-1', '4001', 10, 1, 0)")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikelBeschreibung (kArtikel, kSprache, kPlattform, kShop, cName) VALUES (1, 1, 1, 0, 'Artikel A-1')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tlagerbestand (kArtikel, fVerfuegbar) VALUES (1, 10)")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikelShop (kArtikel, kShop, cInet, nAktion) VALUES (1, 3, 'Y', 1)")
            Using f As New welvoLia.frmMarktplatzArtikel()
                f.Show()
                CType(Element(f, "cmbMarktInterface"), ComboBox).SelectedIndex = 1
                CType(Element(f, "cmbMarktKanalName"), ComboBox).SelectedIndex = 0
                Dim grid = CType(Element(f, "adgvMarktArticles"), DataGridView)
                Assert.Equal(1, grid.Rows.Count)
                ' The search helper continues from the current cell. Clearing the cell first means
                ' the search is not affected by where the grid put the cursor when it filled.
                grid.CurrentCell = Nothing
                Suchen(f, "adgvMarktArticlesSearch_Search", "A-1")
                Assert.Equal("A-1", grid.CurrentCell.Value)
                ' Row 0 is made both current and selected, so the send handler has a row to work
                ' on. Its single message box must report success.
                grid.CurrentCell = grid.Rows(0).Cells(0)
                grid.Rows(0).Selected = True
                Assert.Equal({"Artikel erfolgreich hochgeladen/akualisiert."}, MitAntwort(Sub() Klicken(f, "cmdArtikelSenden_Click"), "OK"))
                Assert.NotEqual("", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT cToken FROM dbo.SYLADOR_tAbgleichConfig WHERE cSchnittstelleName = 'TalraVan Kanal'"))
                Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT COUNT(*) FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = 1 AND kShop = 3"))
                ' The token is overwritten but its expiry is left alone. The delete click then
                ' fails with the general error, and the SYLADOR_tArtikel row is still there.
                pelmeRa.Basis.dbUpdate(cs, "UPDATE dbo.SYLADOR_tAbgleichConfig SET cToken = 'ungueltig'")
                Assert.Equal({"Allgemeiner Fehler."}, MitAntwort(Sub() Klicken(f, "cmdDeleteArtikel_Click"), "OK"))
                Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT COUNT(*) FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = 1 AND kShop = 3"))
                ' Only the expiry changes between the failing click and this one. Moving
                ' dTokenAblauf two hours into the past is what lets the same delete click succeed.
                pelmeRa.Basis.dbUpdate(cs, "UPDATE dbo.SYLADOR_tAbgleichConfig SET dTokenAblauf = DATEADD(hour, -2, GETDATE())")
                Assert.Equal({"Artikel erfolgreich deaktiviert."}, MitAntwort(Sub() Klicken(f, "cmdDeleteArtikel_Click"), "OK"))
                ' A second delete on the same row gives a different message. The first click
                ' deactivates the article and the second removes it.
                Assert.Equal({"Artikel entfernt."}, MitAntwort(Sub() Klicken(f, "cmdDeleteArtikel_Click"), "OK"))
                CType(Element(f, "cmbMarktInterface"), ComboBox).SelectedIndex = 2
                ' Switching to interface index 2 must refill the channel combo with exactly one
                ' name, that of the second interface row.
                Assert.Equal({"Truffaut"}, CType(Element(f, "cmbMarktKanalName"), ComboBox).Items.Cast(Of String)().ToArray())
            End Using
        End Using
    End Sub

End Class
