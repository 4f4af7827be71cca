' S1 start (the migration) and S3 shop delete, through the program's own forms.
Public Class SyladorStart

    ''' <summary>
    ''' Reads the stored schema version. The OBJECT_ID guard means the query returns no row, rather
    ''' than an error, when the version table does not exist yet, as in a brand-new database.
    ''' </summary>
    Private Shared Function Version(ByVal db As Datenbank) As String
        Return pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "IF OBJECT_ID(N'dbo.SYLADOR_version','U') IS NOT NULL SELECT version FROM dbo.SYLADOR_version")
    End Function

    <Fact>
    Public Sub DBUpdate_legtAufNeuerDatenbankAlleTabellenAn()
        Using db As New Datenbank()
            ' DBUpdate is not given a connection directly, so the test database is passed through
            ' this shared setting before the dialog runs.
            sylador.Variablen.DatenbankString = db.Verbindung
            Using f As New sylador.DBUpdate()
                ' ShowDialog blocks until the form closes, so the migration has finished when the
                ' checks below run.
                f.ShowDialog()
            End Using
            ' After a full run, the stored version must equal the program's current version value
            ' verBRA.
            Assert.Equal(sylador.Variablen.verBRA, Version(db))
            ' COUNT over sys.objects gives "1" for an existing table and "0" for a missing one.
            ' Each of these seven tables must therefore exist exactly once.
            For Each tabelle In {"SYLADOR_schnittstellen", "SYLADOR_api", "SYLADOR_tDatenbankexporte", "SYLADOR_tBestellung", "SYLADOR_tArtikel", "SYLADOR_tAbgleichConfig", "SYLADOR_tLogging"}
                Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT COUNT(*) FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & tabelle & "]')"))
            Next
            ' Besides tables, the migration also seeds data. Exactly one 'duo-spiel' interface row
            ' is expected.
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT COUNT(*) FROM dbo.SYLADOR_schnittstellen WHERE name = 'duo-spiel'"))
        End Using
    End Sub

    <Fact>
    Public Sub DBUpdate_fuehrtAeltereDatenbankAbDerGespeichertenVersionWeiter()
        Using db As New Datenbank()
            ' The test starts from the full current schema and then removes the later parts, so
            ' the database matches an older one.
            db.SyladorTabellenAnlegen()
            ' The state a database of version 1.1.0.2 has: no step V11 yet.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "DROP TABLE dbo.SYLADOR_tAbgleichConfig; DROP TABLE dbo.SYLADOR_tLogging; ALTER TABLE dbo.SYLADOR_api DROP COLUMN nPruefungen; ALTER TABLE dbo.SYLADOR_api DROP COLUMN dLetzterCheck; ALTER TABLE dbo.SYLADOR_tArtikel DROP COLUMN cProductHash; ALTER TABLE dbo.SYLADOR_tArtikel DROP COLUMN cArtikelnummerHash; UPDATE dbo.SYLADOR_version SET version = '1.1.0.2'")
            Using f As New sylador.DBUpdate()
                f.ShowDialog()
            End Using
            Assert.Equal(sylador.Variablen.verBRA, Version(db))
            ' This insert only succeeds if the migration recreated SYLADOR_tLogging with these
            ' columns. An SQL error here fails the test.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.SYLADOR_tLogging (cVorgang, cStatus, cVorgangID, cMessage, dErstellt) VALUES ('Test', 'OK', '1', 'x', GETDATE())")
            ' The query fails unless nPruefungen was added back. The UNION with '0' still yields a
            ' row when SYLADOR_api is empty, and a null count reads as '0'.
            Assert.Equal("0", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT CASE WHEN nPruefungen IS NULL THEN '0' ELSE nPruefungen END FROM dbo.SYLADOR_api UNION SELECT '0'"))
            ' Only one duo-spiel row: the earlier steps did not run again.
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT COUNT(*) FROM dbo.SYLADOR_schnittstellen WHERE name = 'duo-spiel'"))
        End Using
    End Sub

    <Fact>
    Public Sub vbShopDelete_loeschtNachJaDenShopUndSeineZeilen()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            ' vbShopDelete reads Variablen.dbString, which is a different shared setting from the
            ' DatenbankString used by DBUpdate.
            sylador.Variablen.dbString = db.Verbindung
            ' The new shop key is turned into text because it is spliced into the SQL strings
            ' below.
            Dim kShop As String = CStr(pelmeRa.JTL.ShopAnlegen(db.Verbindung, "Testshop", "1"))
            ' This 'talravan' interface row carries the shop key in var1. The checks after the
            ' delete expect it to be gone.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2) VALUES ('talravan', '" & kShop & "', 'FALSE')")
            ' This config row has no cSchnittstelleName, which is the form the later check expects
            ' the delete to remove.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle) VALUES ('talravan')")
            ' This language row belongs to the shop, and tShopSprache must be empty afterwards.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.tShopSprache (kWebShop, kSprache, nStandard) VALUES ('" & kShop & "', '1', '1')")
            ' Rows of other interfaces: duo-spiel and intrastat (var1 a flag or choice) and a DROP row
            ' whose var3, the supplier, equals the shop key; the sync settings of a TalraVan channel.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "UPDATE dbo.SYLADOR_schnittstellen SET var1 = '" & kShop & "' WHERE name IN ('duo-spiel', 'intrastat')")
            ' This row holds the shop key in var3, not var1. It must survive the delete, as the
            ' count of 3 below shows.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var3) VALUES ('Flora Kanal', 'Flora@Home', 'DROP', '" & kShop & "')")
            ' Both of these config rows have a name set, and both must still exist after the
            ' delete.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cSchnittstelleName) VALUES ('Flora@Home', 'Flora Kanal'), ('TalraVan', 'TalraVan Kanal')")
            Using f As New sylador.vbShopDelete()
                ' The form takes the shop to delete from its txtkShop text box.
                Element(f, "txtkShop").Text = kShop
                ' The first click is answered No. The only box shown must be the confirmation
                ' question, and the shop row must still exist.
                Assert.Equal({"Shop " & kShop & " wirklich löschen?"}, MitAntwort(Sub() Klicken(f, "cmdDelete_Click"), "No", "Nein"))
                Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT COUNT(*) FROM dbo.tShop WHERE kShop = " & kShop))
                ' The second click is answered Yes and then OK. One of the boxes shown must report
                ' "Gelöscht".
                Dim boxen = MitAntwort(Sub() Klicken(f, "cmdDelete_Click"), "Yes", "Ja", "OK")
                Assert.Contains(boxen, Function(b) b.Contains("Gelöscht"))
            End Using
            ' Each of these counts must be "0": the shop, every language row, the talravan
            ' interface row and the unnamed talravan config row.
            For Each abfrage In {"SELECT COUNT(*) FROM dbo.tShop WHERE kShop = " & kShop, "SELECT COUNT(*) FROM dbo.tShopSprache", "SELECT COUNT(*) FROM dbo.SYLADOR_schnittstellen WHERE name = 'talravan'", "SELECT COUNT(*) FROM dbo.SYLADOR_tAbgleichConfig WHERE cSchnittstelle = 'talravan' AND cSchnittstelleName IS NULL"}
                Assert.Equal("0", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, abfrage))
            Next
            ' The rows of the other interfaces, including the one whose var3 equals the shop key,
            ' must all remain.
            Assert.Equal("3", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT COUNT(*) FROM dbo.SYLADOR_schnittstellen WHERE name IN ('duo-spiel', 'intrastat', 'Flora Kanal')"))
            ' Only the unnamed talravan config row is removed; both named rows survive.
            Assert.Equal("2", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT COUNT(*) FROM dbo.SYLADOR_tAbgleichConfig WHERE cSchnittstelleName IN ('Flora Kanal', 'TalraVan Kanal')"))
        End Using
    End Sub

End Class
