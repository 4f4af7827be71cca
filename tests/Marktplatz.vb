' W3 marketplace orders from Mirakl into JTL.
Public Class Marktplatz
    Implements IClassFixture(Of WebDienste)

    Private ReadOnly web As WebDienste

    Public Sub New(ByVal web As WebDienste)
        Me.web = web
    End Sub

    <Theory>
    <InlineData("1.5.48.0", "SELECT COUNT(*) FROM dbo.tBestellung WHERE cInetBestellNr = 'TRU-TRU-1001-A'")>
    <InlineData("1.6.0.0", "SELECT COUNT(*) FROM Verkauf.tAuftrag WHERE cExterneAuftragsnummer = 'TRU-TRU-1001-A'")>
    Public Sub Mirakl_BestellungenWerdenEinmalInJtlAngelegt(ByVal version As String, ByVal zaehlen As String)
        Using db As New Datenbank()
            pelmeRa.Basis.dbUpdate(db.Verbindung, "UPDATE dbo.tVersion SET cVersion = '" & version & "'")
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Dim cs As String = db.Verbindung
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tShop (kShop, cName) VALUES (3, 'Truffaut')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var3, var4, var5, var6, var7, var8, var9, var10, var11, var12, var13, var14, var15, var16) VALUES ('Truffaut', 'Mirakl', 'MARKT', '3', 'mirakl-schluessel', '" & web.Adresse & "/mirakl', '', '1', '1', '1', 'True', 'TRU-', '1', '1', '1', '0', '1')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cSchnittstelleName) VALUES ('Mirakl', 'Truffaut')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikel (kArtikel, cArtNr, kSteuerklasse, fEKNetto) VALUES (1, 'A-1', 1, 5)")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tSpracheUsed (kSprache, cNameDeu, cISO2, nStandard) VALUES (2, 'Französisch', 'fr', 0)")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikelBeschreibung (kArtikel, kSprache, kPlattform, cName) VALUES (1, 1, 1, 'Artikel A-1')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tSteuercache (kFirma, kSteuerklasse, cVersandlandIso, cZiellandIso, fSteuersatz, kSteuerzone) VALUES (1, 1, 'DE', 'FR', 20, 1)")
            Dim meldungen = MitAntwort(Sub() welvoLia.clOrderMiddleware.GetOpenOrderList(cs, "JTL", "Mirakl", "Truffaut", "2026-12-01", "Manuell"), "OK")
            Assert.Equal({"Bestellungen erfolgreich angelegt."}, meldungen)
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, zaehlen))
            MitAntwort(Sub() welvoLia.clOrderMiddleware.GetOpenOrderList(cs, "JTL", "Mirakl", "Truffaut", "2026-12-01", "Manuell"), "OK")
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, zaehlen))
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT COUNT(*) FROM dbo.SYLADOR_tBestellung WHERE cMarktplatzBestellung LIKE '%TRU-1001-A'"))
            Assert.NotEqual("", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT dLastImport FROM dbo.SYLADOR_tAbgleichConfig WHERE cSchnittstelleName = 'Truffaut'"))
        End Using
    End Sub

End Class
