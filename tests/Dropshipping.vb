' W5 dropshipping orders with Flora@Home through frmDropshippingOrders.
Public Class Dropshipping
    Implements IClassFixture(Of WebDienste)

    ''' <summary>
    ''' The fixture is taken but not stored: declaring IClassFixture makes xUnit build one
    ''' WebDienste before this class's first test and dispose it after the last, so the services the
    ''' forms call run throughout.
    ''' </summary>
    Public Sub New(ByVal web As WebDienste)
    End Sub

    Friend Shared Sub Lieferantenbestellung(ByVal cs As String)
        ' The channel row the forms' combo boxes list; its var11 prefix FAH- is the one the
        ' supplier article numbers below begin with.
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var3, var4, var5, var6, var7, var8, var9, var10, var11) VALUES ('Flora Kanal', 'Flora@Home', 'DROP', '5', 'flora-token', 'test-token', 'False', '5', '1', '1', 'True', 'FAH-')")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tkunde (kKunde, cKundenNr) VALUES (7, 'K-7')")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO Verkauf.tAuftrag (kAuftrag, kKunde, cAuftragsNr, cExterneAuftragsnummer, cWaehrung) VALUES (1, 7, 'AU-1', 'EXT-1', 'EUR')")
        ' Totals match the single line: 2 × 9.95 = 19.90 net, and 19.90 × 1.19 = 23.681, stored as
        ' 23.68 gross.
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO Verkauf.tAuftragEckdaten (kAuftrag, fWertNetto, fWertBrutto) VALUES (1, 19.90, 23.68)")
        ' First name and mail are filled here; the missing-fields test blanks exactly these two
        ' columns to provoke its errors.
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO Verkauf.tAuftragAdresse (kAuftrag, kKunde, nTyp, cVorname, cName, cStrasse, cPLZ, cOrt, cISO, cMail) VALUES (1, 7, 0, 'Anna', 'Muster', 'Gartenweg 5', '10115', 'Berlin', 'DE', 'anna@example.org')")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO Verkauf.tAuftragPosition (kAuftragPosition, kAuftrag, cName, fAnzahl, fVkNetto, fMwSt) VALUES (41, 1, 'Ficus', 2, 9.95, 19)")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tLieferschein (kLieferschein, kBestellung, cLieferscheinNr) VALUES (11, 1, 'LS-1')")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tLieferscheinPos (kLieferscheinPos, kLieferschein, kBestellPos, fAnzahl) VALUES (31, 11, 41, 2)")
        ' Status 600 is where the send test starts: sending moves it to 650, fetching tracking to
        ' 700, and a rejected send leaves it at 600.
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tLieferantenBestellung (kLieferantenBestellung, kLieferant, kFirma, kKunde, kLieferschein, cEigeneBestellnummer, cBezugsAuftragsNummer, cWaehrungISO, nStatus, dErstellt) VALUES (21, 5, 1, 7, 11, 'LB-1', 'AU-1', 'EUR', 600, GETDATE())")
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tLieferantenBestellungPos (kLieferantenBestellung, cLieferantenArtNr, fMenge, fEKNetto, kLieferscheinPos) VALUES (21, 'FAH-1001', 2, 9.95, 31)")
    End Sub

    ''' <summary>
    ''' Picks a status filter by index and puts row 0 of the order grid in focus and selection, so
    ''' the button clicked next works on that row; it is called again after each status change
    ''' because the order then shows under the next filter.
    ''' </summary>
    Private Shared Sub Waehlen(ByVal f As Object, ByVal status As Integer)
        CType(Element(f, "cmbStatus"), ComboBox).SelectedIndex = status
        ' DoEvents runs the queued window messages, so the grid refilled by the filter change is
        ' in place before row 0 is read.
        Application.DoEvents()
        Dim grid = CType(Element(f, "adgvDropshippingOrders"), DataGridView)
        grid.CurrentCell = grid.Rows(0).Cells(0)
        grid.Rows(0).Selected = True
    End Sub

    <Fact>
    Public Sub Bestellung_senden_und_Tracking_buchen()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Lieferantenbestellung(db.Verbindung)
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO Verkauf.tAuftragPosition (kAuftragPosition, kAuftrag, cName, fAnzahl, fVkNetto, fMwSt) VALUES (42, 1, 'Vrouw', 1, 5, 19)")
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.tLieferscheinPos (kLieferscheinPos, kLieferschein, kBestellPos, fAnzahl) VALUES (32, 11, 42, 1)")
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.tLieferantenBestellungPos (kLieferantenBestellung, cLieferantenArtNr, fMenge, fEKNetto, kLieferscheinPos) VALUES (21, 'FAH-1002', 1, 5, 32)")
            Using f As New welvoLia.frmDropshippingOrders()
                f.Show()
                ' Interface first, then channel: the channel box is filled for the chosen
                ' interface, and DoEvents lets the grid load for that channel.
                CType(Element(f, "cmbDropshippingInterface"), ComboBox).SelectedIndex = 1
                CType(Element(f, "cmbDropshippingKanalName"), ComboBox).SelectedIndex = 0
                Application.DoEvents()
                Waehlen(f, 0)
                Assert.Equal("LB-1", CType(Element(f, "adgvDropshippingOrders"), DataGridView).Rows(0).Cells(1).Value)
                ' The box is answered with OK and its text returned; exactly one box is expected,
                ' beginning with the success message.
                Dim gesendet = MitAntwort(Sub() Klicken(f, "btnDropshippingOrderSend_Click"), "OK")
                Assert.StartsWith("Bestellung wurde erfolgreich übermittelt.", Assert.Single(gesendet))
                ' dbAbfrageEinfach hands the value back as a string, hence "650".
                Assert.Equal("650", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT nStatus FROM dbo.tLieferantenBestellung WHERE kLieferantenBestellung = 21"))
                Waehlen(f, 1)
                Dim tracking = MitAntwort(Sub() Klicken(f, "btnDropshippingOrderGetTracking_Click"), "OK")
                Assert.StartsWith("Bestellung wurde erfolgreich versendet.", Assert.Single(tracking))
                Waehlen(f, 2)
                ' The status window the click opens is captured; its number label shows the
                ' customer order AU-1, not the supplier order LB-1.
                Dim status = Geoeffnet(Of welvoLia.frmStatusWindow)(Sub() Klicken(f, "btnOrderStatus_Click"))
                Assert.Equal("AU-1", Element(status, "lblNummer").Text)
                Assert.Contains("""productcode"": ""FAH-1001""", Element(status, "txtJSON").Text)
                ' The item price sent is gross: 9.95 net × 1.19 = 11.8405, rounded to 11.84.
                Assert.Contains("""sales_price_item"": 11.84", Element(status, "txtJSON").Text)
                ' Each log row is flattened to its first two columns joined by a slash, so the
                ' upload entry reads OrderUpload/OK.
                Dim log = CType(Element(status, "ListView1"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(0).Text & "/" & i.SubItems(1).Text).ToList()
                Assert.Contains("OrderUpload/OK", log)
            End Using
            ' Checked after the form is disposed: the tracking fetch has raised the status from
            ' 650 to 700.
            Assert.Equal("700", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT nStatus FROM dbo.tLieferantenBestellung WHERE kLieferantenBestellung = 21"))
            ' Both codes land in one cIdentCode joined by a comma and space, the first ending in 1
            ' and the second in 2, one per supplier order line.
            Assert.Matches("^3SFAH\d+1, 3SFAH\d+2$", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT cIdentCode FROM dbo.tVersand WHERE kLieferschein = 11"))
        End Using
    End Sub

    <Fact>
    Public Sub Artikel_ausJtlUndVonFloraAtHomeMitBestand()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            ' Same channel row as in Lieferantenbestellung except var7 is '0'; no supplier order
            ' is seeded in this test.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var3, var4, var5, var6, var7, var8, var9, var10, var11) VALUES ('Flora Kanal', 'Flora@Home', 'DROP', '5', 'flora-token', 'test-token', 'False', '0', '1', '1', 'True', 'FAH-')")
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.tArtikel (kArtikel, cArtNr) VALUES (1, 'A-1'), (2, 'A-2')")
            ' Articles of suppliers 5 and 6; only supplier 5 matches the channel's var3, so the
            ' grid must hold one row, FAH-1001.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.tliefartikel (tArtikel_kArtikel, tLieferant_kLieferant, cLiefArtNr, cName) VALUES (1, 5, 'FAH-1001', 'Ficus'), (2, 6, 'X-9', 'Fremd')")
            Using f As New welvoLia.frmDropshippingArtikel()
                f.Show()
                CType(Element(f, "cmbDropshippingInterface"), ComboBox).SelectedIndex = 1
                CType(Element(f, "cmbDropshippingKanalName"), ComboBox).SelectedIndex = 0
                Application.DoEvents()
                Dim grid = CType(Element(f, "adgvDropshippingArticles"), DataGridView)
                Assert.Equal(1, grid.Rows.Count)
                Assert.Equal("FAH-1001", grid.Rows(0).Cells(2).Value)
                grid.CurrentCell = Nothing
                Suchen(f, "adgvDropshippingArticleSearch_Search", "FAH-1001")
                Assert.Equal("FAH-1001", grid.CurrentCell.Value)
                grid.CurrentCell = grid.Rows(0).Cells(0)
                grid.Rows(0).Selected = True
                ' Comparing with a one-element array checks that exactly one box appeared,
                ' carrying the availability text.
                Assert.Equal({"Angefragte Menge ist verfügbar."}, MitAntwort(Sub() Klicken(f, "btnGetArticleStock_Click"), "OK"))

                ' Selector index 1 rebuilds the grid with named columns, read below as
                ' Artikelnummer and Beschreibung_NL, listing two articles.
                CType(Element(f, "cmbDropshippingArticleSelector"), ComboBox).SelectedIndex = 1
                Assert.Equal({"FAH-1001", "FAH-1002"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Artikelnummer").Value)).ToArray())
                Assert.Equal("Een makkelijke kamerplant.", grid.Rows(0).Cells("Beschreibung_NL").Value)
                Dim csv As String = IO.Path.Combine(IO.Path.GetTempPath(), "sylador-" & Guid.NewGuid().ToString("N") & ".csv")
                ' After writing, the code opens the file with the desktop's program; this machine has
                ' none for .csv, so that last step reports Win32Exception here.
                MitDateiname(CType(Element(f, "sfdCSVImportFile"), FileDialog), csv, Sub()
                                                                                         ' The When filter swallows only a Win32Exception
                                                                                         ' wrapped by the reflective click; any other error
                                                                                         ' from the handler still fails the test.
                                                                                         Try
                                                                                             Klicken(f, "btnCreateCSVFile_Click")
                                                                                         Catch ex As Reflection.TargetInvocationException When TypeOf ex.InnerException Is ComponentModel.Win32Exception
                                                                                         End Try
                                                                                     End Sub)
                ' Three lines for the two listed articles, with FAH-1001 on the second line and
                ' its first field ended by a semicolon.
                Dim zeilen = IO.File.ReadAllLines(csv)
                Assert.Equal(3, zeilen.Length)
                Assert.StartsWith("FAH-1001;", zeilen(1))
                ' The picker is set before the selector, whose change reloads the grid; with index
                ' 2 only FAH-1001 remains.
                CType(Element(f, "dtpChangesSince"), DateTimePicker).Value = New Date(2026, 11, 30)
                CType(Element(f, "cmbDropshippingArticleSelector"), ComboBox).SelectedIndex = 2
                Assert.Equal({"FAH-1001"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Artikelnummer").Value)).ToArray())
                CType(Element(f, "dtpChangesSince"), DateTimePicker).Value = New Date(2026, 12, 11)
                ' With the later picker value, index 3 yields an empty grid and index 4 lists only
                ' FAH-1003.
                CType(Element(f, "cmbDropshippingArticleSelector"), ComboBox).SelectedIndex = 3
                Assert.Equal(0, grid.Rows.Count)
                CType(Element(f, "cmbDropshippingArticleSelector"), ComboBox).SelectedIndex = 4
                Assert.Equal({"FAH-1003"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Artikelnummer").Value)).ToArray())
                ' Switching the interface away and back refills the channel box; a single item
                ' afterwards shows the refill does not append to the old list.
                CType(Element(f, "cmbDropshippingInterface"), ComboBox).SelectedIndex = 0
                CType(Element(f, "cmbDropshippingInterface"), ComboBox).SelectedIndex = 1
                Assert.Equal(1, CType(Element(f, "cmbDropshippingKanalName"), ComboBox).Items.Count)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Bestellung_ohnePflichtfelderMeldetDieFehlendenFelder()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Lieferantenbestellung(db.Verbindung)
            ' No WHERE clause is needed, as order 1's address is the only row; a NULL mail and an
            ' empty first name must both count as missing.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "UPDATE Verkauf.tAuftragAdresse SET cMail = NULL, cVorname = ''")
            ' The send is called directly with the supplier order key as a string, bypassing the
            ' form.
            Dim meldungen = MitAntwort(Sub() welvoLia.clOrderMiddleware.SendDropshippingOrder(db.Verbindung, "JTL", "Flora@Home", "Flora Kanal", "21", "Manuell"), "OK")
            ' One box holds all errors: a header, a blank line, then one dash line per missing
            ' field, mail before first name.
            Assert.Equal({"Folgende Fehler sind aufgetreten:" & vbNewLine & vbNewLine & "- Emailadresse in Lieferadresse des Auftrags fehlt." & vbNewLine & "- Vorname in Lieferadresse des Auftrags fehlt."}, meldungen)
            ' The status stays at 600 when the check fails.
            Assert.Equal("600", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT nStatus FROM dbo.tLieferantenBestellung WHERE kLieferantenBestellung = 21"))
        End Using
    End Sub

    <Fact>
    Public Sub Statusfenster_oeffnetAuchOhneAuftragsdaten()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            ' StatusFensterList is shared, so it is cleared of entries left by earlier tests
            ' before one is added.
            welvoLia.frmStatusWindow.StatusFensterList = Nothing
            ' A log row whose cVorgangID 99 matches the entry added below; no order or supplier
            ' order 99 exists in the database.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.SYLADOR_tLogging (cVorgang, cStatus, cVorgangID, cMessage) VALUES ('OrderUpload', 'Error', '99', 'Keine Adresse')")
            welvoLia.frmStatusWindow.AddStatusFenster(New welvoLia.frmStatusWindow.StatusFenster With {.Art = "DropshippingOrder", .ID = "99", .ERPSystem = "JTL", .Plattform = "Flora@Home"})
            Using s As New welvoLia.frmStatusWindow()
                s.Show()
                ' The window must open without order data and still show the log message in the
                ' third column.
                Assert.Equal("Keine Adresse", CType(Element(s, "ListView1"), ListView).Items(0).SubItems(2).Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Suchleiste_findetDieNaechstePassendeZelle()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Lieferantenbestellung(db.Verbindung)
            ' Two more supplier orders without delivery notes, numbered so that LB-1 is a prefix
            ' of LB-12 and LB-2 is not.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.tLieferantenBestellung (kLieferantenBestellung, kLieferant, kFirma, kKunde, cEigeneBestellnummer, nStatus) VALUES (22, 5, 1, 7, 'LB-2', 600), (23, 5, 1, 7, 'LB-12', 600)")
            Using f As New welvoLia.frmDropshippingOrders()
                f.Show()
                CType(Element(f, "cmbDropshippingInterface"), ComboBox).SelectedIndex = 1
                CType(Element(f, "cmbDropshippingKanalName"), ComboBox).SelectedIndex = 0
                Dim grid = CType(Element(f, "adgvDropshippingOrders"), DataGridView)
                Assert.Equal(3, grid.Rows.Count)
                grid.CurrentCell = Nothing
                Suchen(f, "adgvDropshippingOrdersSearch_Search", "LB-2")
                Assert.Equal("LB-2", grid.CurrentCell.Value)
                Dim suche = f.GetType().GetMethod("adgvDropshippingOrdersSearch_Search", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                ' The handler is private, so it is reached by reflection with a null sender;
                ' FromBegin True starts at the top, finding LB-1 first for the prefix LB-.
                Dim args As New Zuby.ADGV.AdvancedDataGridViewSearchToolBarSearchEventArgs With {.ValueToSearch = "LB-", .FromBegin = True}
                suche.Invoke(f, {Nothing, args})
                Assert.Equal("LB-1", grid.CurrentCell.Value)
                ' FromBegin False continues after the current cell, so the next match is LB-2.
                args.FromBegin = False
                suche.Invoke(f, {Nothing, args})
                Assert.Equal("LB-2", grid.CurrentCell.Value)
                ' With WholeWord set, searching LB-12 from the LB-2 cell lands on the LB-12 row.
                args.WholeWord = True
                args.ValueToSearch = "LB-12"
                suche.Invoke(f, {Nothing, args})
                Assert.Equal("LB-12", grid.CurrentCell.Value)
                ' As in the article test, switching the interface away and back must leave one
                ' channel, not a doubled list.
                CType(Element(f, "cmbDropshippingInterface"), ComboBox).SelectedIndex = 0
                CType(Element(f, "cmbDropshippingInterface"), ComboBox).SelectedIndex = 1
                Assert.Equal(1, CType(Element(f, "cmbDropshippingKanalName"), ComboBox).Items.Count)
            End Using
        End Using
    End Sub

End Class
