' W3 marketplace orders from Mirakl into JTL.
Public Class Marktplatz
    Implements IClassFixture(Of WebDienste)

    ''' <summary>
    ''' Kept because the tests read its Adresse and start further services from it.
    ''' </summary>
    Private ReadOnly web As WebDienste

    Public Sub New(ByVal web As WebDienste)
        Me.web = web
    End Sub

    ''' <summary>"Bestellungen abholen" since 2026-12-01 in the order window, with the first active
    ''' interface, its first channel and the status Offen: the boxes shown and the grid's rows.</summary>
    Private Shared Function Abholen(ByRef zeilen As Integer) As List(Of String)
        ' Boxes raised by the fetch are answered from Yes, Ja and OK; the grid's row count goes
        ' back through the ByRef zeilen.
        Using f As New welvoLia.frmMarkplatzOrders()
            f.Show()
            CType(Element(f, "cmbMarktInterface"), ComboBox).SelectedIndex = 1
            CType(Element(f, "cmbMarktKanalName"), ComboBox).SelectedIndex = 0
            CType(Element(f, "cmbStatus"), ComboBox).SelectedIndex = 0
            CType(Element(f, "dtpSinceDate"), DateTimePicker).Value = New Date(2026, 12, 1)
            Dim boxen = MitAntwort(Sub() Klicken(f, "btnMarketplaceOrdersGet_Click"), "Yes", "Ja", "OK")
            Dim grid = CType(Element(f, "adgvMarketplaceOrders"), DataGridView)
            zeilen = grid.Rows.Count
            ' After the fetch the search must find a cell reading Offen, the status of the listed
            ' orders.
            grid.CurrentCell = Nothing
            Suchen(f, "adgvMarketplaceOrdersSearch_Search", "Offen")
            Assert.Equal("Offen", grid.CurrentCell.Value)
            ' With no channel selected, a second fetch must raise no box at all.
            CType(Element(f, "cmbMarktKanalName"), ComboBox).SelectedIndex = -1
            Assert.Empty(MitAntwort(Sub() Klicken(f, "btnMarketplaceOrdersGet_Click"), "Yes", "Ja", "OK"))
            Return boxen
        End Using
    End Function

    ''' <summary>A database at the version with the Truffaut channel at the given Mirakl address, its
    ''' article, French and the tax for France.</summary>
    Private Shared Sub MiraklEinrichten(ByVal db As Datenbank, ByVal version As String, ByVal adresse As String)
        ' The version is written before WelvoLiaVerbinden, which reads it into
        ' welvoLia.Basis.ERPVersion, so the import code sees the version under test.
        pelmeRa.Basis.dbUpdate(db.Verbindung, "UPDATE dbo.tVersion SET cVersion = '" & version & "'")
        db.SyladorTabellenAnlegen()
        db.WelvoLiaVerbinden()
        Dim cs As String = db.Verbindung
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tShop (kShop, cName) VALUES (3, 'Truffaut')")
        ' The channel row points at shop 3, inserted above, uses prefix TRU- and reaches the
        ' service under the given address.
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var3, var4, var5, var6, var7, var8, var9, var10, var11, var12, var13, var14, var15, var16) VALUES ('Truffaut', 'Mirakl', 'MARKT', '3', 'mirakl-schluessel', '" & adresse & "/mirakl', '', '1', '1', '1', 'True', 'TRU-', '1', '1', '1', '0', '1')")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cSchnittstelleName) VALUES ('Mirakl', 'Truffaut')")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikel (kArtikel, cArtNr, kSteuerklasse, fEKNetto) VALUES (1, 'A-1', 1, 5)")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tSpracheUsed (kSprache, cNameDeu, cISO2, nStandard) VALUES (2, 'Französisch', 'fr', 0)")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikelBeschreibung (kArtikel, kSprache, kPlattform, cName) VALUES (1, 1, 1, 'Artikel A-1')")
        ' Tax rate 20 for class 1 when shipping from DE to FR.
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tSteuercache (kFirma, kSteuerklasse, cVersandlandIso, cZiellandIso, fSteuersatz, kSteuerzone) VALUES (1, 1, 'DE', 'FR', 20, 1)")
    End Sub

    ''' <summary>
    ''' The oldest version keeps orders in dbo.tBestellung, the two newer ones in Verkauf.tAuftrag;
    ''' the external number joins prefix TRU- with the marketplace's own order id.
    ''' </summary>
    <Theory>
    <InlineData("1.5.48.0", "SELECT COUNT(*) FROM dbo.tBestellung WHERE cInetBestellNr = 'TRU-TRU-1001-A'")>
    <InlineData("1.6.0.0", "SELECT COUNT(*) FROM Verkauf.tAuftrag WHERE cExterneAuftragsnummer = 'TRU-TRU-1001-A'")>
    <InlineData("1.10.0.0", "SELECT COUNT(*) FROM Verkauf.tAuftrag WHERE cExterneAuftragsnummer = 'TRU-TRU-1001-A'")>
    Public Sub Mirakl_BestellungenWerdenEinmalInJtlAngelegt(ByVal version As String, ByVal zaehlen As String)
        Using db As New Datenbank()
            MiraklEinrichten(db, version, web.Adresse)
            Dim cs As String = db.Verbindung
            ' The direct import with trigger Manuell must raise exactly one box, the success text.
            Dim meldungen = MitAntwort(Sub() welvoLia.clOrderMiddleware.GetOpenOrderList(cs, "JTL", "Mirakl", "Truffaut", "2026-12-01", "Manuell"), "OK")
            Assert.Equal({"Bestellungen erfolgreich angelegt."}, meldungen)
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, zaehlen))
            ' The second import, from the window: nothing new, and the grid lists the order and
            ' the shop's order that came another way.
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO Verkauf.tAuftrag (kAuftrag, kShop, cAuftragsNr) VALUES (500, 3, 'AU-500')")
            Dim zeilen As Integer
            Abholen(zeilen)
            Assert.Equal(2, zeilen)
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, zaehlen))
            ' One mapping row for the marketplace order, so the second fetch added no duplicate
            ' mapping either.
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT COUNT(*) FROM dbo.SYLADOR_tBestellung WHERE cMarktplatzBestellung LIKE '%TRU-1001-A'"))
            ' The import stamps dLastImport on the channel's comparison config row.
            Assert.NotEqual("", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT dLastImport FROM dbo.SYLADOR_tAbgleichConfig WHERE cSchnittstelleName = 'Truffaut'"))
            ' Two lines with 2.45 shipping each: the order's 4.90 shipping is booked once.
            Assert.Equal(44.8D, Math.Round(CDec(pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT fAuftragswertBrutto FROM Verkauf.lvAuftragsverwaltung WHERE kAuftrag <> 500")), 1))
        End Using
    End Sub

    <Fact>
    Public Sub Mirakl_ohneMailAufAltemSchema_neuerKundeVonHeute()
        ' A service of its own whose orders carry an empty customer_notification_email; it is
        ' stopped at the end with Beenden.
        Dim mirakl = web.MiraklMit(1, Sub(i, o) o("customer_notification_email") = "")
        Using db As New Datenbank()
            MiraklEinrichten(db, "1.2.0.0", "http://127.0.0.1:" & mirakl.Port)
            Dim cs As String = db.Verbindung
            ' Customer 99 already has an address with an empty mail; an order without mail must
            ' not be matched to it, and a new customer created today is expected instead.
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tAdresse (kKunde, cMail, nTyp, nStandard) VALUES (99, '', 1, 1)")
            Assert.Equal({"Bestellungen erfolgreich angelegt."}, MitAntwort(Sub() welvoLia.clOrderMiddleware.GetOpenOrderList(cs, "JTL", "Mirakl", "Truffaut", "2026-12-01", "Manuell"), "OK"))
            Dim kKunde As String = pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT kKunde FROM dbo.tBestellung WHERE cInetBestellNr = 'TRU-TRU-1001-A'")
            Assert.NotEqual("99", kKunde)
            Assert.Equal(Date.Today, CDate(pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT dErstellt FROM dbo.tkunde WHERE kKunde = " & kKunde)).Date)
        End Using
        mirakl.Beenden()
    End Sub

    <Fact>
    Public Sub TalraVan_BestellungWirdMitKundeUndVersandAngelegt()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Dim cs As String = db.Verbindung
            ' The version is changed after the migrations, so WelvoLiaVerbinden runs again to read
            ' it into ERPVersion.
            pelmeRa.Basis.dbUpdate(cs, "UPDATE dbo.tVersion SET cVersion = '1.6.0.0'")
            db.WelvoLiaVerbinden()
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var3, var4, var5, var6, var7, var8, var9, var10, var11, var12, var13, var14, var15, var16) VALUES ('TalraVan Kanal', 'TalraVan', 'MARKT', '3', 'haendler', '" & solroTec.Basis.Entschluessel("geheim", "TalraVan") & "', '', '1', '1', '1', 'True', 'TV-', '1', '1', '1', '0', '1')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cSchnittstelleName) VALUES ('TalraVan', 'TalraVan Kanal')")
            ' B-7 carries tax class 2, which the tax key check below relies on.
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikel (kArtikel, cArtNr, kSteuerklasse, fEKNetto) VALUES (1, 'A-1', 1, 5), (2, 'B-7', 2, 2)")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikelBeschreibung (kArtikel, kSprache, kPlattform, cName) VALUES (1, 1, 1, 'Artikel A-1')")
            Dim zeilen As Integer
            ' Last() takes the fetch's final box, the success message; one grid row means only the
            ' imported order is listed.
            Assert.Equal("Bestellungen erfolgreich angelegt.", Abholen(zeilen).Last())
            Assert.Equal(1, zeilen)
            Dim kAuftrag As String = pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT kAuftrag FROM Verkauf.tAuftrag WHERE cExterneAuftragsnummer = 'TV-TV-1001'")
            Assert.NotEqual("", kAuftrag)
            Assert.Equal("Mustermann", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT cName FROM dbo.tkunde WHERE kKunde = (SELECT kKunde FROM Verkauf.tAuftrag WHERE kAuftrag = " & kAuftrag & ")"))
            Assert.Equal("3", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT COUNT(*) FROM Verkauf.tAuftragPosition WHERE kAuftrag = " & kAuftrag))
            ' The 7 % article (tax class 2) gets the tax key of its class in the zone Deutschland.
            Assert.Equal("2", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT kSteuerschluessel FROM Verkauf.tAuftragPosition WHERE kAuftrag = " & kAuftrag & " AND cArtNr = 'B-7'"))
            ' Two address rows for the order, both with ISO code DE.
            Assert.Equal("2", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT COUNT(*) FROM Verkauf.tAuftragAdresse WHERE kAuftrag = " & kAuftrag & " AND cISO = 'DE'"))
            ' A direct second import: the order count staying 1 shows nothing is created twice.
            MitAntwort(Sub() welvoLia.clOrderMiddleware.GetOpenOrderList(cs, "JTL", "TalraVan", "TalraVan Kanal", "2026-12-01", "Manuell"), "OK")
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT COUNT(*) FROM Verkauf.tAuftrag"))
        End Using
    End Sub

End Class
