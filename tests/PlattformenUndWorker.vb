' W1 the platforms window and W6 the automatic worker.
Public Class PlattformenUndWorker
    Implements IClassFixture(Of WebDienste)

    Public Sub New(ByVal web As WebDienste)
    End Sub

    Private Shared Sub Waehlen(ByVal f As welvoLia.frmPlattformen, ByVal eltern As String, ByVal kind As String)
        Dim baum = CType(Element(f, "tvPlattformen"), TreeView)
        Dim knoten = baum.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = eltern)
        baum.SelectedNode = If(kind Is Nothing, knoten, knoten.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = kind))
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub Plattformen_oeffnenIhreAnsichtenUndDenWorker()
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            db.WelvoLiaVerbinden()
            Using f As New welvoLia.frmPlattformen()
                f.Show()
                Waehlen(f, "Dropshipping", "Bestellungen")
                Assert.IsType(Of welvoLia.frmDropshippingOrders)(f.p2Form)
                Waehlen(f, "Marktplätze", "Artikel")
                Assert.IsType(Of welvoLia.frmMarktplatzArtikel)(f.p2Form)
                Waehlen(f, "Marktplätze", Nothing)
                Assert.False(f.p2Form.Visible)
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
                Klicken(f, "cmdStart_Click")
                Dim log = Element(f, "txtWorker")
                Dim ende = Date.Now.AddSeconds(60)
                While Date.Now < ende AndAlso Not CType(Element(f, "WorkerTimer"), Timer).Enabled
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
                Assert.Contains("SUCCESS: Order 21 was send", log.Text)
                Assert.Contains("SUCCESS: Tracking 21 received", log.Text)
                Klicken(f, "cmdStop_Click")
            End Using
            Assert.Equal("700", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT nStatus FROM dbo.tLieferantenBestellung WHERE kLieferantenBestellung = 21"))
        End Using
    End Sub

End Class
