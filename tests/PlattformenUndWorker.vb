' W1 the platforms window and W6 the automatic worker.
Public Class PlattformenUndWorker
    Implements IClassFixture(Of WebDienste)

    Public Sub New(ByVal web As WebDienste)
    End Sub

    ''' <summary>
    ''' Finds a top-level node by its text, then either that node (kind Nothing) or its child with
    ''' the given text. First throws if either is missing. DoEvents lets the selection handler run.
    ''' </summary>
    Private Shared Sub Waehlen(ByVal f As welvoLia.frmPlattformen, ByVal eltern As String, ByVal kind As String)
        Dim baum = CType(Element(f, "tvPlattformen"), TreeView)
        Dim knoten = baum.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = eltern)
        baum.SelectedNode = If(kind Is Nothing, knoten, knoten.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = kind))
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks Start and waits up to the given seconds until the pass has ended (the timer
    ''' runs again); returns the log box.</summary>
    Private Shared Function EinDurchlauf(ByVal f As welvoLia.frmAutomatikWorker, ByVal sekunden As Integer) As Object
        ' The loop ends when WorkerTimer is enabled again or the time runs out. A timeout is not
        ' reported here; the caller's log assertions catch it. DoEvents every 20 ms keeps the UI
        ' thread's messages running while the pass works.
        Klicken(f, "cmdStart_Click")
        Dim ende = Date.Now.AddSeconds(sekunden)
        While Date.Now < ende AndAlso Not CType(Element(f, "WorkerTimer"), Timer).Enabled
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return Element(f, "txtWorker")
    End Function

    <Fact>
    Public Sub Plattformen_oeffnenIhreAnsichtenUndDenWorker()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Using f As New welvoLia.frmPlattformen()
                f.Show()
                ' Selecting a child node must place the matching form in p2Form. Selecting the
                ' parent node alone hides that form (456).
                Waehlen(f, "Dropshipping", "Bestellungen")
                Assert.IsType(Of welvoLia.frmDropshippingOrders)(f.p2Form)
                Waehlen(f, "Marktplätze", "Artikel")
                Assert.IsType(Of welvoLia.frmMarktplatzArtikel)(f.p2Form)
                Waehlen(f, "Marktplätze", Nothing)
                Assert.False(f.p2Form.Visible)
                ' Geoeffnet returns the first visible worker window the click opens and closes it.
                ' NotNull proves the click opened one.
                Assert.NotNull(Geoeffnet(Of welvoLia.frmAutomatikWorker)(Sub() Klicken(f, "btnAbgleichStarten_Click")))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Worker_sendetOffeneBestellungenUndHoltTracking()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Dropshipping.Lieferantenbestellung(db.Verbindung)
            Using f As New welvoLia.frmAutomatikWorker()
                f.Show()
                ' One pass gets up to 60 seconds. Both log lines refer to supplier order 21.
                Dim log = EinDurchlauf(f, 60)
                Assert.Contains("SUCCESS: Order 21 was send", log.Text)
                Assert.Contains("SUCCESS: Tracking 21 received", log.Text)
                ' An active interface without its type cannot be read again: the run's error is shown.
                pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var10) VALUES ('Ohne Typ', 'Flora@Home', 'True')")
                ' The worker is stopped before EinDurchlauf clicks Start again, so the second pass
                ' reads the newly inserted interface row.
                Klicken(f, "cmdStop_Click")
                Assert.Contains("ERROR: ", EinDurchlauf(f, 60).Text)
                Klicken(f, "cmdStop_Click")
            End Using
            ' This is checked after the form is disposed. The pass must have left supplier order
            ' 21 at status 700.
            Assert.Equal("700", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT nStatus FROM dbo.tLieferantenBestellung WHERE kLieferantenBestellung = 21"))
        End Using
    End Sub

    <Fact>
    Public Sub Worker_laedtArtikelHochUndHoltBestellungenAmMarktplatz()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            Dim cs As String = db.Verbindung
            ' The version row is changed before WelvoLiaVerbinden runs.
            pelmeRa.Basis.dbUpdate(cs, "UPDATE dbo.tVersion SET cVersion = '1.6.0.0'")
            db.WelvoLiaVerbinden()
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var3, var4, var5, var7, var8, var9, var10, var11, var12, var13, var14, var15, var16) VALUES ('TalraVan Kanal', 'TalraVan', 'MARKT', '3', 'haendler', '" & solroTec.Basis.Entschluessel("geheim", "TalraVan") & "', '1', '1', '1', 'True', 'TV-', '1', '1', '1', '0', '1')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cArtikelKomplettTime, cArtikelKomplettMenge, cArtikelUpdateTime, cArtikelUpdateMenge, cSchnittstelleName, dLastImport) VALUES ('TalraVan', '30', '25', '1', '25', 'TalraVan Kanal', '2026-12-10 00:00:00')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikel (kArtikel, cArtNr, cBarcode, fVKNetto, kSteuerklasse, fEKNetto, nPuffer, cAktiv) VALUES (1, 'A-1', '4001', 10, 1, 5, 0, 'Y')")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikelBeschreibung (kArtikel, kSprache, kPlattform, kShop, cName) VALUES (1, 1, 1, 0, 'Artikel A-1')")
            ' Only 4 units are in stock for article 1 here.
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tlagerbestand (kArtikel, fVerfuegbar) VALUES (1, 4)")
            pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tArtikelShop (kArtikel, kShop, cInet, nAktion) VALUES (1, 3, 'Y', 1)")
            Using f As New welvoLia.frmAutomatikWorker()
                f.Show()
                Dim log = EinDurchlauf(f, 90)
                Assert.Contains("Artikel mit IntId: A-1 wird hochgeladen", log.Text)
                ' Stop after a completed pass must log the end and leave the timer off.
                Klicken(f, "cmdStop_Click")
                Assert.Contains("Worker beendet.", log.Text)
                Assert.False(CType(Element(f, "WorkerTimer"), Timer).Enabled)
                ' Stop during a pass ends it at the next article.
                pelmeRa.Basis.dbUpdate(cs, "UPDATE dbo.tArtikelShop SET cInet = 'Y', nAktion = 1")
                Klicken(f, "cmdStart_Click")
                ' Stop is clicked right after Start, with no DoEvents in between, so it lands
                ' while the pass is still running.
                Klicken(f, "cmdStop_Click")
                Dim ende = Date.Now.AddSeconds(60)
                ' Waits up to 60 seconds until Start is enabled again or the timer restarts.
                ' Either one means the interrupted pass has returned control.
                While Date.Now < ende AndAlso Not CType(Element(f, "cmdStart"), Button).Enabled AndAlso Not CType(Element(f, "WorkerTimer"), Timer).Enabled
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
                Assert.Contains("Worker auf Benutzerwunsch abgebrochen.", log.Text)
                Assert.False(CType(Element(f, "WorkerTimer"), Timer).Enabled)
            End Using
            ' This is counted after the form is disposed. The pass must have created exactly one
            ' order with the prefixed external number and one SYLADOR_tArtikel row for article 1.
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT COUNT(*) FROM Verkauf.tAuftrag WHERE cExterneAuftragsnummer = 'TV-TV-1001'"))
            Assert.Equal("1", pelmeRa.Basis.dbAbfrageEinfach(cs, "SELECT COUNT(*) FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = 1"))
        End Using
    End Sub

End Class
