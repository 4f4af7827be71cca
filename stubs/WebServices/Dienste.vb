' Stand-in for the web services the code calls: Flora@Home (/floraathome), TalraVan (/talravan),
' Mirakl (/mirakl), the marketplace hub (/hub/{platform}) and the shopsync service (/shopsync),
' one HttpListener on 127.0.0.1. It keeps offers, orders and products in memory and serves the
' catalogue and marketplace orders of its data folder: flora-produkte.json (products with
' "timestamp" and "status" added / updated / deleted), talravan-bestellungen.json (orders with
' OrderDate) and mirakl-bestellungen.json (orders with created_date, in pages of offset / max).
' Start: mono WebServices.exe [port, default 18080] [data folder, default ./daten]
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json.Linq

''' <summary>
''' Accepts requests on a background thread and hands each one to the thread pool. There it is
''' parsed into an Anfrage: query and form values are merged into one case-insensitive dictionary,
''' or the body is kept as JSON when its text starts with a brace or bracket. Verteilen then
''' dispatches it under a single lock on the first path segment, so handlers that touch the shared
''' dictionaries never run at the same time. Flora also drops the second segment, and Hub takes it
''' as the platform. Each handler sets the HTTP status through its ByRef argument and returns the
''' JSON body, and an exception during dispatch becomes status 500 carrying its message. TalraVan
''' bearer tokens are never removed, so they stay valid for the life of the instance. Port 0 picks a
''' free loopback port by briefly binding a TcpListener.
''' </summary>
Public Class Dienste

    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _sperre As New Object
    Public ReadOnly Property Port As Integer
    ''' <summary>Logins the services accept.</summary>
    Public Property FloraToken As String = "flora-token"
    Public Property TalraVanBenutzer As String = "haendler"
    Public Property TalraVanPasswort As String = "geheim"
    Public Property MiraklSchluessel As String = "mirakl-schluessel"

    Private ReadOnly _produkte As JArray
    Private ReadOnly _talravanBestellungen As JArray
    Private ReadOnly _miraklBestellungen As JArray
    Private ReadOnly _floraBestellungen As New Dictionary(Of String, JObject)
    Private ReadOnly _token As New HashSet(Of String)
    Private ReadOnly _angebote As New Dictionary(Of String, JObject)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _hubProdukte As New Dictionary(Of String, Dictionary(Of String, String))
    Private ReadOnly _hubDetails As New Dictionary(Of String, Dictionary(Of String, String))
    Private ReadOnly _apiConfig As New Dictionary(Of String, Dictionary(Of String, String))

    Public Sub New(ByVal port As Integer, ByVal datenOrdner As String)
        _produkte = Lesen(datenOrdner, "flora-produkte.json")
        _talravanBestellungen = Lesen(datenOrdner, "talravan-bestellungen.json")
        _miraklBestellungen = Lesen(datenOrdner, "mirakl-bestellungen.json")
        If port = 0 Then
            Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
            l.Start()
            port = CType(l.LocalEndpoint, IPEndPoint).Port
            l.Stop()
        End If
        Me.Port = port
        _listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        _listener.Start()
        Dim t As New Thread(AddressOf Annehmen) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Shared Function Lesen(ByVal ordner As String, ByVal datei As String) As JArray
        Dim pfad As String = Path.Combine(ordner, datei)
        Return If(File.Exists(pfad), JArray.Parse(File.ReadAllText(pfad)), New JArray())
    End Function

    Public Sub Beenden()
        _listener.Stop()
    End Sub

    Public Shared Sub Main(ByVal args As String())
        Dim d As New Dienste(If(args.Length > 0, CInt(args(0)), 18080), If(args.Length > 1, args(1), "daten"))
        Console.WriteLine("Web service stand-in on http://127.0.0.1:" & d.Port & "/")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Private Sub Annehmen()
        Try
            Do
                Dim ctx As HttpListenerContext = _listener.GetContext()
                ThreadPool.QueueUserWorkItem(Sub() Bedienen(ctx))
            Loop
        Catch ex As HttpListenerException
        Catch ex As ObjectDisposedException
        Catch ex As InvalidOperationException
        End Try
    End Sub

    ''' <summary>A request: verb, path below the service, query and form or JSON body.</summary>
    Private Class Anfrage
        Public Verb As String
        Public Pfad As String
        Public Werte As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public Json As JToken
        Public Kopf As Specialized.NameValueCollection
    End Class

    Private Sub Bedienen(ByVal ctx As HttpListenerContext)
        Dim a As New Anfrage With {.Verb = ctx.Request.HttpMethod, .Pfad = ctx.Request.Url.AbsolutePath.Trim("/"c), .Kopf = ctx.Request.Headers}
        For Each k As String In ctx.Request.QueryString.AllKeys
            If k IsNot Nothing Then a.Werte(k) = ctx.Request.QueryString(k)
        Next
        Dim inhalt As String
        Using r As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
            inhalt = r.ReadToEnd()
        End Using
        If inhalt.TrimStart().StartsWith("{") OrElse inhalt.TrimStart().StartsWith("[") Then
            a.Json = JToken.Parse(inhalt)
        ElseIf inhalt <> "" Then
            Dim form = Web.HttpUtility.ParseQueryString(inhalt)
            For Each k As String In form.AllKeys
                If k IsNot Nothing Then a.Werte(k) = form(k)
            Next
        End If
        Dim status As Integer
        Dim antwort As JToken
        Try
            SyncLock _sperre
                antwort = Verteilen(a, status)
            End SyncLock
        Catch ex As Exception
            status = 500
            antwort = New JObject From {{"message", ex.Message}}
        End Try
        Dim daten As Byte() = Encoding.UTF8.GetBytes(antwort.ToString(Newtonsoft.Json.Formatting.None))
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = "application/json"
        ctx.Response.ContentLength64 = daten.Length
        ctx.Response.OutputStream.Write(daten, 0, daten.Length)
        ctx.Response.Close()
    End Sub

    Private Shared Function Meldung(ByVal text As String) As JObject
        Return New JObject From {{"message", text}}
    End Function

    Private Function Verteilen(ByVal a As Anfrage, ByRef status As Integer) As JToken
        Dim teile As String() = a.Pfad.Split("/"c)
        status = 200
        Select Case teile(0).ToLowerInvariant()
            Case "floraathome" : Return Flora(a, String.Join("/", teile.Skip(2)), status)
            Case "talravan" : Return TalraVan(a, String.Join("/", teile.Skip(1)), status)
            Case "mirakl" : Return Mirakl(a, String.Join("/", teile.Skip(1)), status)
            Case "hub" : Return Hub(a, teile(1), String.Join("/", teile.Skip(2)), status)
            Case "shopsync" : Return ApiConfig(a, "shopsync", String.Join("/", teile.Skip(1)), status)
        End Select
        status = 404
        Return Meldung("Not found")
    End Function

    Private Shared Function Datum(ByVal text As String) As Date
        Dim d As Date
        For Each kultur In {CultureInfo.InvariantCulture, CultureInfo.GetCultureInfo("de-DE")}
            If Date.TryParse(text, kultur, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, d) Then Return d
        Next
        Throw New FormatException("Ungültiges Datum: " & text)
    End Function

    ' --- Flora@Home ---------------------------------------------------------------------

    Private Function Flora(ByVal a As Anfrage, ByVal pfad As String, ByRef status As Integer) As JToken
        If a.Kopf("apitoken") <> FloraToken Then
            status = 401
            Return Meldung("Invalid apitoken")
        End If
        Dim aktuelle = _produkte.Cast(Of JObject)().Where(Function(p) CStr(p("status")) <> "deleted")
        Select Case pfad
            Case "products/availability"
                Dim produkt = aktuelle.FirstOrDefault(Function(p) CStr(p("productcode")) = a.Werte("productcode"))
                If produkt Is Nothing Then
                    status = 404
                    Return Meldung("Product not found")
                End If
                Return New JObject From {{"productcode", produkt("productcode")}, {"requested_amount", a.Werte("requested_amount")}, {"available", True}}
            Case "products/get"
                Return New JObject From {{"products", New JArray(aktuelle.Select(AddressOf Produkt))}}
            Case "products/recent"
                Dim seit As Date = Datum(a.Werte("fromdt"))
                Dim neu = _produkte.Cast(Of JObject)().Where(Function(p) Datum(CStr(p("timestamp"))) >= seit).ToList()
                Dim liste = New JObject
                For Each art In {"added", "updated", "deleted"}
                    liste(art) = New JArray(neu.Where(Function(p) CStr(p("status")) = art).Select(AddressOf Produkt))
                Next
                Return New JObject From {{"products", liste}}
            Case "orders/create"
                Dim o = TryCast(a.Json, JObject)
                Dim fehlt = {"lastname", "street", "postalcode", "city", "country"}.FirstOrDefault(Function(f) o Is Nothing OrElse String.IsNullOrEmpty(CStr(o(f))))
                If fehlt Is Nothing AndAlso (o("orderlines") Is Nothing OrElse Not o("orderlines").HasValues) Then fehlt = "orderlines"
                If fehlt Is Nothing Then fehlt = o("orderlines").Select(Function(l) CStr(l("productcode"))).FirstOrDefault(Function(c) Not aktuelle.Any(Function(p) CStr(p("productcode")) = c))
                If fehlt IsNot Nothing Then
                    status = 400
                    Return Meldung("The field " & fehlt & " is missing or unknown.")
                End If
                Dim code As String = "FAH" & (100000 + _floraBestellungen.Count + 1)
                _floraBestellungen(code) = o
                status = 201
                Return New JObject From {{"ordercode", code}}
            Case "orders/barcodes"
                Dim code As String = a.Werte("ordernumber")
                If code Is Nothing OrElse Not _floraBestellungen.ContainsKey(code) Then
                    status = 404
                    Return Meldung("Order " & code & " not found")
                End If
                Dim o = _floraBestellungen(code)
                Dim nr As Integer = 0
                Dim barcodes As New JArray(o("orderlines").Select(Function(l)
                                                                       nr += 1
                                                                       Return New JObject From {{"productcode", l("productcode")}, {"barcode", "3SFAH" & code.Substring(3) & nr}, {"partner_barcode", ""}, {"tracktracelink_nl", ""}, {"tracktracelink_en", ""}}
                                                                   End Function))
                Return New JObject From {{"order", New JObject From {{"ordernumber", code}, {"webshop_reference", o("referenceWebshop")}, {"customer_reference", o("referenceCustomer")}, {"barcodes", barcodes}}}}
        End Select
        status = 404
        Return Meldung("Not found")
    End Function

    Private Shared Function Produkt(ByVal p As JObject) As JObject
        Dim kopie = CType(p.DeepClone(), JObject)
        kopie.Remove("status")
        Return kopie
    End Function

    ' --- TalraVan -----------------------------------------------------------------------

    Private Function TalraVan(ByVal a As Anfrage, ByVal pfad As String, ByRef status As Integer) As JToken
        If pfad = "token" Then
            If a.Werte("grant_type") <> "password" OrElse a.Werte("username") <> TalraVanBenutzer OrElse a.Werte("password") <> TalraVanPasswort Then
                status = 400
                Return New JObject From {{"error", "invalid_grant"}, {"error_description", "The user name or password is incorrect."}}
            End If
            Dim token As String = Guid.NewGuid().ToString("N")
            _token.Add(token)
            Return New JObject From {{"access_token", token}, {"token_type", "bearer"}, {"expires_in", 86399}}
        End If
        Dim kopf As String = If(a.Kopf("Authorization"), "")
        If Not kopf.StartsWith("Bearer ") OrElse Not _token.Contains(kopf.Substring(7)) Then
            status = 401
            Return Meldung("Authorization has been denied for this request.")
        End If
        Select Case pfad.ToLowerInvariant()
            Case "api/v2/seller/offers/single/createorupdate"
                Dim angebot = TryCast(a.Json, JObject)
                If angebot Is Nothing OrElse String.IsNullOrEmpty(CStr(angebot("Sku"))) OrElse CDbl(angebot("Price")) <= 0 Then
                    status = 400
                    Return Meldung("Sku and a price above 0 are required.")
                End If
                Dim neu As Boolean = Not _angebote.ContainsKey(CStr(angebot("Sku")))
                _angebote(CStr(angebot("Sku"))) = angebot
                Return New JObject From {{"Sku", angebot("Sku")}, {"Status", If(neu, "Created", "Updated")}}
            Case "api/v1/offers/single/delete"
                Dim sku As String = If(a.Json IsNot Nothing, CStr(a.Json("sku")), a.Werte("sku"))
                If sku Is Nothing OrElse Not _angebote.Remove(sku) Then
                    status = 404
                    Return Meldung("Offer " & sku & " not found")
                End If
                Return Meldung("Offer " & sku & " deleted")
            Case "api/v2/externalsystem/orders/export"
                Dim von As Date = Datum(CStr(a.Json("From")))
                Dim bis As Date = Datum(CStr(a.Json("To")))
                Dim groesse As Integer = CInt(a.Json("BatchSize"))
                Dim treffer = _talravanBestellungen.Where(Function(o) Datum(CStr(o("OrderDate"))) >= von AndAlso Datum(CStr(o("OrderDate"))) <= bis).ToList()
                Return New JObject From {{"Total", treffer.Count}, {"BatchStart", 0}, {"BatchSize", groesse}, {"Prev", Nothing}, {"Next", Nothing}, {"Data", New JArray(treffer.Take(groesse))}}
        End Select
        status = 404
        Return Meldung("Not found")
    End Function

    ' --- Mirakl -------------------------------------------------------------------------

    Private Function Mirakl(ByVal a As Anfrage, ByVal pfad As String, ByRef status As Integer) As JToken
        If a.Kopf("Authorization") <> MiraklSchluessel Then
            status = 401
            Return Meldung("Unauthorized")
        End If
        Select Case pfad
            Case "api/account"
                Return New JObject From {{"shop_id", 1}, {"shop_name", "sylador"}, {"shop_state", "OPEN"}}
            Case "api/orders"
                Dim seit As Date = Datum(a.Werte("start_date"))
                Dim treffer = _miraklBestellungen.Where(Function(o) Datum(CStr(o("created_date"))) >= seit).ToList()
                Dim ab As Integer = If(a.Werte.ContainsKey("offset"), CInt(a.Werte("offset")), 0)
                Dim seite As Integer = If(a.Werte.ContainsKey("max"), CInt(a.Werte("max")), 10)
                Return New JObject From {{"orders", New JArray(treffer.Skip(ab).Take(seite))}, {"total_count", treffer.Count}}
        End Select
        status = 404
        Return Meldung("Not found")
    End Function

    ' --- Marktplatz-Hub und Shopsync -----------------------------------------------------

    Private Function Hub(ByVal a As Anfrage, ByVal plattform As String, ByVal pfad As String, ByRef status As Integer) As JToken
        Dim teile As String() = pfad.Split("/"c)
        If pfad.StartsWith("api/v1/apiconfig") Then Return ApiConfig(a, "hub-" & plattform, pfad, status)
        Dim produkte = If(teile.Length > 2 AndAlso teile(2) = "productdetails", _hubDetails, _hubProdukte)
        Dim art As String = If(produkte Is _hubDetails, "Productdetails", "Product")
        Dim hash As String = If(teile.Length > 3, teile(3), If(a.Werte.ContainsKey("producthash"), a.Werte("producthash"), ""))
        Dim schluessel As String = plattform & "/" & hash
        Select Case a.Verb
            Case "POST"
                If produkte Is _hubProdukte Then
                    Dim fehlt = {"name", "sku", "apikey", "price"}.FirstOrDefault(Function(f) String.IsNullOrEmpty(If(a.Werte.ContainsKey(f), a.Werte(f), "")))
                    If fehlt Is Nothing AndAlso Double.Parse(a.Werte("price"), CultureInfo.InvariantCulture) <= 0 Then fehlt = "price"
                    If fehlt IsNot Nothing Then
                        status = 400
                        Return Meldung("The " & fehlt & " field is required.")
                    End If
                    hash = BitConverter.ToString(System.Security.Cryptography.SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(plattform & "/" & a.Werte("sku")))).Replace("-", "").ToLowerInvariant()
                    _hubProdukte(plattform & "/" & hash) = a.Werte
                    Return New JObject From {{"message", "Product was Created"}, {"producthash", hash}}
                End If
                If Not _hubProdukte.ContainsKey(schluessel) Then
                    status = 404
                    Return Meldung("Product was not found")
                End If
                _hubDetails(schluessel) = a.Werte
                Return Meldung("Productdetails insert")
            Case "PATCH"
                If Not produkte.ContainsKey(schluessel) Then
                    status = 404
                    Return Meldung(art & " was not found")
                End If
                For Each w In a.Werte
                    produkte(schluessel)(w.Key) = w.Value
                Next
                Return Meldung(art & " updated successfully")
            Case "DELETE"
                If Not produkte.Remove(schluessel) Then
                    status = 404
                    Return Meldung(art & " was not found")
                End If
                Return Meldung(art & " deleted successfully")
        End Select
        status = 404
        Return Meldung("Not found")
    End Function

    Private Function ApiConfig(ByVal a As Anfrage, ByVal dienst As String, ByVal pfad As String, ByRef status As Integer) As JToken
        Dim teile As String() = pfad.Split("/"c)
        Dim apikey As String = If(teile.Length > 3, teile(3), If(a.Werte.ContainsKey("apikey"), a.Werte("apikey"), ""))
        If Not pfad.StartsWith("api/v1/apiconfig") OrElse apikey = "" Then
            status = 400
            Return New JObject From {{"erfolgreich", "False"}, {"message", "apikey is required"}}
        End If
        Dim schluessel As String = dienst & "/" & apikey
        If a.Verb = "PATCH" AndAlso Not _apiConfig.ContainsKey(schluessel) Then
            status = 404
            Return New JObject From {{"erfolgreich", "False"}, {"message", "apiconfig not found"}}
        End If
        _apiConfig(schluessel) = a.Werte
        Return New JObject From {{"erfolgreich", "True"}, {"apikey", apikey}, {"sync_products", If(a.Werte.ContainsKey("sync_products"), a.Werte("sync_products"), "")}}
    End Function

End Class
