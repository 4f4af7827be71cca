' The web services through the project's own calls: Flora@Home, TalraVan, Mirakl, the hub and
' the shopsync service (issue "Web service stand-ins"; the jobs' own tests come with their windows).
Public Class Webdienstaufrufe
    Implements IClassFixture(Of WebDienste)

    ''' <summary>
    ''' xUnit builds one WebDienste for all tests of this class and disposes it after them. Every
    ''' test therefore uses the same running service and its settings.
    ''' </summary>
    Private ReadOnly web As WebDienste

    ''' <summary>
    ''' xUnit hands the shared fixture to this constructor for each test.
    ''' </summary>
    Public Sub New(ByVal web As WebDienste)
        Me.web = web
    End Sub

    <Fact>
    Public Sub FloraAtHome_ProdukteBestellungUndBarcodes()
        ' The ?. skips the clear while ArtikelListe is still Nothing. Clearing it keeps entries
        ' from earlier calls out of the comparison below.
        welvoLia.clArticleMiddleware.ArtikelListe?.Clear()
        ' GetProducts fills the shared ArtikelListe rather than returning the products, so the
        ' next line reads them from there.
        welvoLia.clFloraAtHome.GetProducts("flora-token")
        Assert.Equal({"FAH-1001", "FAH-1002"}, welvoLia.clArticleMiddleware.ArtikelListe.Select(Function(a) a.Artikelnummer).ToArray())
        Assert.True(CBool(welvoLia.clFloraAtHome.ProductsAvailability("flora-token", "FAH-1001")))
        Assert.False(CBool(welvoLia.clFloraAtHome.ProductsAvailability("flora-token", "FAH-1003")))
        Dim koerper As String = "{""lastname"": ""Muster"", ""street"": ""Weg"", ""housenumber"": 5, ""postalcode"": ""10115"", ""city"": ""Berlin"", ""country"": ""DE"", ""referenceWebshop"": ""AU-1"", ""orderlines"": [{""productcode"": ""FAH-1001"", ""quantity"": 2}]}"
        Assert.True(CBool(welvoLia.clFloraAtHome.CreateOrder("flora-token", koerper)))
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            ' A failed upload writes a log row, so welvoLia is pointed at a test database for that
            ' call only.
            welvoLia.Basis.dbString = db.Verbindung
            Assert.False(CBool(welvoLia.clFloraAtHome.CreateOrder("flora-token", koerper.Replace("""city"": ""Berlin"", ", ""))))
            ' The service's rejection reason is stored in cMessage of an 'OrderUpload' log row.
            Assert.Equal("Bad request, missing fields", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT cMessage FROM dbo.SYLADOR_tLogging WHERE cVorgang = 'OrderUpload'"))
        End Using
        Assert.True(CBool(welvoLia.clFloraAtHome.GetShippingInformation("flora-token", "FAH100001")))
        Assert.False(CBool(welvoLia.clFloraAtHome.GetShippingInformation("flora-token", "FAH999999")))
    End Sub

    <Fact>
    Public Sub TalraVan_TokenNurMitRichtigemPasswort()
        ' With the right password the service's reply value comes back; with a wrong one, its
        ' error text does.
        Assert.Equal("86399", CStr(welvoLia.clTalraVan.GetToken("haendler", "geheim")))
        Assert.Equal("The user name or password is incorrect.", CStr(welvoLia.clTalraVan.GetToken("haendler", "falsch")))
        ' The new password contains &, + and %, which need escaping in form or URL data. The token
        ' is still expected, so GetToken has to send the password encoded.
        web.Dienste.TalraVanPasswort = "ge&heim+1%"
        Try
            Assert.Equal("86399", CStr(welvoLia.clTalraVan.GetToken("haendler", "ge&heim+1%")))
        Finally
            ' The default password is restored so that later tests on the shared fixture can still
            ' log in with "geheim".
            web.Dienste.TalraVanPasswort = "geheim"
        End Try
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            welvoLia.Basis.dbString = db.Verbindung
            ' var5 stores the password in the form produced by Entschluessel, here applied to the
            ' wrong password.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var4, var5) VALUES ('TalraVan Kanal', 'TalraVan', 'MARKT', 'haendler', '" & solroTec.Basis.Entschluessel("falsch", "TalraVan") & "')")
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.SYLADOR_tAbgleichConfig (cSchnittstelle, cSchnittstelleName) VALUES ('TalraVan', 'TalraVan Kanal')")
            ' TokenList is reset to Nothing so the result does not depend on state left behind by
            ' earlier calls.
            welvoLia.clTalraVan.TokenList = Nothing
            ' The stored password is wrong, so no token comes back and the result is the empty
            ' string.
            Assert.Equal("", CStr(welvoLia.clTalraVan.GetApiToken("TalraVan Kanal")))
        End Using
    End Sub

    <Fact>
    Public Sub Mirakl_PrueftDenSchluessel()
        Assert.True(CBool(welvoLia.clMirakl.CheckAPIKey(web.Adresse & "/mirakl", "mirakl-schluessel")))
        Assert.False(CBool(welvoLia.clMirakl.CheckAPIKey(web.Adresse & "/mirakl", "falsch")))
    End Sub

    <Fact>
    Public Sub Mirakl_HoltAlleSeitenDerBestellungen()
        ' A separate service serves 11 copies of one order with ids M-1 to M-11. The count check
        ' below sees all of them only if GetOrders collects every page.
        Dim mirakl = web.MiraklMit(11, Sub(i, o) o("order_id") = "M-" & i)
        Using db As New Datenbank()
            db.SyladorTabellenAnlegen()
            welvoLia.Basis.dbString = db.Verbindung
            ' The 'Truffaut' channel holds the key in var4 and the separate service's address in
            ' var5.
            pelmeRa.Basis.dbUpdate(db.Verbindung, "INSERT INTO dbo.SYLADOR_schnittstellen (name, var1, var2, var4, var5) VALUES ('Truffaut', 'Mirakl', 'MARKT', 'mirakl-schluessel', 'http://127.0.0.1:" & mirakl.Port & "/mirakl')")
            ' The early start date admits every order.
            Assert.Equal("200", CStr(welvoLia.clMirakl.GetOrders("Truffaut", #1/1/2000#)))
            ' The orders are read from the shared OrderList, not from the return value.
            Assert.Equal(11, HN.Markt.Mirakl.OrderGet.OrderList(0).orders.Count)
        End Using
        ' The extra service is not part of the fixture, so it is stopped here explicitly.
        mirakl.Beenden()
    End Sub

    <Fact>
    Public Sub ApiConfig_HubUndShopsyncLegenAnUndAendern()
        ' These calls run in order against the shared service. Updating fails before the config
        ' exists and succeeds once AddAPIConfig has created it.
        Assert.False(CBool(welvoLia.clAllgemein.UpdateAPIConfig("talravan", "key-1", "ftp.example", "u", "p", "/up", "/down", "1", "1")))
        Assert.True(CBool(welvoLia.clAllgemein.AddAPIConfig("talravan", "key-1", "ftp.example", "u", "p", "/up", "/down", "1", "1")))
        Assert.True(CBool(welvoLia.clAllgemein.UpdateAPIConfig("talravan", "key-1", "ftp.example", "u", "p", "/up", "/down", "0", "1")))
        Assert.True(CBool(welvoLia.TalraVan.AddAPIConfig("key-2", "ftp.example", "u", "p", "/up", "/down", "1", "0")))
        Assert.True(CBool(welvoLia.TalraVan.UpdateAPIConfig("key-2", "ftp.example", "u", "p", "/up", "/down", "1", "1")))
        ' key-3 was never added, so its update fails.
        Assert.False(CBool(welvoLia.TalraVan.UpdateAPIConfig("key-3", "ftp.example", "u", "p", "/up", "/down", "1", "1")))
    End Sub

End Class
