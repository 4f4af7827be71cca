' W7 article sync with the marketplace hub through frmArtikel.
Public Class Artikelabgleich
    Implements IClassFixture(Of WebDienste)

    ''' <summary>
    ''' The fixture is taken only so that xUnit creates the shared WebDienste before the test runs;
    ''' the instance itself is not used here.
    ''' </summary>
    Public Sub New(ByVal web As WebDienste)
    End Sub

    <Fact>
    Public Sub Einstellen_AktualisierenUndLoeschenAmHub()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Dim cs As String = db.Verbindung
            ' The apikey 'schluessel' and the talravan interface row are the settings the form's
            ' hub calls below depend on.
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_api (email, apikey) VALUES ('haendler@example.org', 'schluessel')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var3, var5, var9) VALUES ('talravan', '3', 'True', '1', '1', '1')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikel (kArtikel, cArtNr, cBarcode, fVKNetto, kSteuerklasse, cAktiv) VALUES (1, 'A-1', '4001', 10, 1, 'Y')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikelBeschreibung (kArtikel, kSprache, kPlattform, cName, cBeschreibung) VALUES (1, 1, 1, 'Artikel A-1', 'Gut')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tlagerbestand (kArtikel, fVerfuegbar) VALUES (1, 5)")
            ' Two shop links, both with nAktion 1, let the assertion after the update show which
            ' one gets reset.
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikelShop (kArtikel, kShop, cInet, nAktion) VALUES (1, 3, 'Y', 1), (1, 4, 'Y', 1)")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_tArtikel (kWawiArtikel, cArtNr, cEAN, cMarktplatzArtNr, kShop, cType, cAction, cStatus, cCondition) VALUES (1, 'A-1', '4001', 'A-1', 3, 'Artikel', 'Upload', 'Neu', 'NEW')")
            Using f As New welvoLia.frmArtikel()
                f.Show()
                ' Showing the form is expected to record exactly one check in SYLADOR_api.
                Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT nPruefungen FROM dbo.SYLADOR_api"))
                CType(Element(f, "cmbPlattform"), ComboBox).SelectedIndex = 1
                Dim grid = CType(Element(f, "adgvArtikel"), DataGridView)
                Assert.Equal(1, grid.Rows.Count)
                ' Clearing the current cell first proves that the search, not the initial grid
                ' state, selects the matching row.
                grid.CurrentCell = Nothing
                Suchen(f, "adgvArtikelSuche_Search", "A-1")
                Assert.Equal("A-1", grid.CurrentCell.Value)
                ' The cell click handler is private, so it is invoked by reflection to load row 0
                ' into the detail fields.
                Dim klick = f.GetType().GetMethod("adgvArtikel_CellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                klick.Invoke(f, {Nothing, New DataGridViewCellEventArgs(0, 0)})
                Assert.Equal("Artikelnummer: A-1", Element(f, "lblArtikelnummer").Text)
                Assert.Equal({"Artikel wurde neu angelegt."}, MitAntwort(Sub() Klicken(f, "cmdEinstellen_Click"), "OK"))
                ' Concatenating cError means that any stored error text would make the result
                ' differ from Uploaded.
                Assert.Equal("Uploaded", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT cStatus || cError FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = 1"))
                ' The stored hash is what later updates and deletes use to address the product at
                ' the hub, which keys products by platform and hash.
                Assert.NotEqual("", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT cProductHash FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = 1"))
                klick.Invoke(f, {Nothing, New DataGridViewCellEventArgs(0, 0)})
                ' A second upload of the same article must take the update path instead of
                ' creating it again.
                Assert.Equal({"Artikel wurde geupdatet."}, MitAntwort(Sub() Klicken(f, "cmdEinstellen_Click"), "OK"))
                Assert.Equal("Uploaded", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT cStatus || cError FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = 1"))
                ' Ordered by kShop, "0|1" means that only shop 3, the article's marketplace shop,
                ' was reset to 0, while shop 4 kept its 1.
                Assert.Equal("0|1", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT GROUP_CONCAT(nAktion, '|') FROM (SELECT nAktion FROM dbo.tArtikelShop ORDER BY kShop)"))
                grid.Rows(0).Selected = True
                ' The confirmation is answered Yes (English or German button label), and the final
                ' message must list every updated article number.
                Dim menue = MitAntwort(Sub() Klicken(f, "ArtikelUpdatenToolStripMenuItem_Click"), "Yes", "Ja", "OK")
                Assert.Equal("Die folgenden Artikel wurden aktualisiert:" & vbNewLine & "A-1", menue.Last())
                klick.Invoke(f, {Nothing, New DataGridViewCellEventArgs(0, 0)})
                Assert.Equal({"Artikel wurde aus dem Abgleich gelöscht."}, MitAntwort(Sub() Klicken(f, "cmdLöschen_Click"), "OK"))
                ' The row is re-created without cEAN so that the local reset below has something
                ' to remove.
                pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_tArtikel (kWawiArtikel, cArtNr, cMarktplatzArtNr, kShop, cType, cAction, cStatus, cCondition) VALUES (1, 'A-1', 'A-1', 3, 'Artikel', 'Upload', 'Neu', 'NEW')")
                CType(Element(f, "cmbStatus"), ComboBox).SelectedIndex = 0
                klick.Invoke(f, {Nothing, New DataGridViewCellEventArgs(0, 0)})
                Assert.Equal("Artikel erfolgreich zurückgesetzt", MitAntwort(Sub() Klicken(f, "cmdLokalLöschen_Click"), "Yes", "Ja", "OK").Last())
                ' A local reset must delete the sync row entirely, not just change its status.
                Assert.Equal("0", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT COUNT(*) FROM dbo.SYLADOR_tArtikel"))
            End Using
            ' Article B-2 has no tlagerbestand row, so this checks that AddProduct still uploads
            ' an article without stock data.
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikel (kArtikel, cArtNr, cBarcode, fVKNetto, kSteuerklasse, cAktiv) VALUES (2, 'B-2', '4002', 10, 1, 'Y')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikelBeschreibung (kArtikel, kSprache, kPlattform, cName) VALUES (2, 1, 1, 'Ohne Lager')")
            welvoLia.clAllgemein.AddProduct("talravan", "schluessel", "2", "1", "3", "1", "1")
            Assert.Equal("Uploaded", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT cStatus FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = 2"))
        End Using
    End Sub

End Class
