' Connects the program to a remote shop service over REST using RestSharp. The base address comes
' from My.Settings.FloraAtHomeUrl, and the API key is sent as an apitoken header on every request.
' Product calls parse the JSON reply into the nested model classes, keep the latest parsed reply
' in a shared list, and turn the products into clArticleMiddleware.Artikel records handed to
' clArticleMiddleware.AddArticleList. Order calls build a JSON body with CreateOrderJSONBody, post
' it with CreateOrder and later fetch barcodes with GetShippingInformation, and both report
' outcomes as clOrderMiddleware.OrderFeedback records. All fields are Shared, so each product or
' tracking call replaces what the previous call of the same kind left in its list.
Imports Newtonsoft.Json
Imports RestSharp

Public Class clFloraAtHome
    ''' <summary>
    ''' Set by OrderNew; because the field is Shared, the parent passed by the most recent caller
    ''' from any instance is the one held.
    ''' </summary>
    Shared orderParent As clOrderMiddleware

        ''' <summary>
        ''' Set by ArticleNew; Shared like orderParent, so the last call wins for the whole class.
        ''' </summary>
        Shared articleParent As clArticleMiddleware
        ''' <summary>
        ''' Latest parsed products/get reply, filled by AddArticleList and read back as Item(0) by
        ''' GetProducts straight afterwards.
        ''' </summary>
        Private Shared ArticleList As List(Of RootobjectProduct)

        ''' <summary>
        ''' Latest parsed products/recent reply, shared by GetDeletedProducts, GetChangedProducts
        ''' and GetNewProducts, each of which overwrites it before reading Item(0).
        ''' </summary>
        Private Shared ArticleListRecent As List(Of clFloraAtHome.ChangedProducts)

        ''' <summary>
        ''' Parsed barcode replies; GetShippingInformation clears it at its start and
        ''' AddOrderTracking appends, so after one call it holds only that call's reply.
        ''' </summary>
        Shared TrackingList As List(Of RootOrder)
    ''' <summary>
    ''' Asks the service whether ArticleNumber is available in the amount Menge, which defaults to
    ''' "1" and is sent as text. Returns True only for a non-empty body with status 200. The body's
    ''' content is not inspected, so any 200 reply counts as available, and every other outcome
    ''' returns False.
    ''' </summary>
    Public Shared Function ProductsAvailability(apiKey As String, ArticleNumber As String, Optional Menge As String = "1")

        Dim ThisObject As Object

        'RestSharp Client
        Dim client = New RestClient(My.Settings.FloraAtHomeUrl)

        Dim request = New RestRequest("products/availability", Method.GET)

        ' The key goes in an HTTP header named apitoken, as in every request of this class, never
        ' in the query string.
        request.AddParameter("apitoken", apiKey, ParameterType.HttpHeader)
        request.AddParameter("productcode", ArticleNumber, ParameterType.QueryString)
        request.AddParameter("requested_amount", Menge, ParameterType.QueryString)

        Dim response As RestResponse = client.Execute(request)

        ' An empty body counts as failure before the status code is looked at, so a 200 with no
        ' content still gives False.
        If response.Content <> "" Then

            ThisObject = JsonConvert.DeserializeObject(response.Content)

            If response.StatusCode = 200 Then

                Return True

            Else
                Return False
            End If

        Else

            Return False

        End If

    End Function
    ''' <summary>
    ''' Loads the full product list and passes every product on to clArticleMiddleware. The result
    ''' is untyped. It is True after a 200 reply has been processed, the raw response body for 401
    ''' or 503, and an empty string for any other status or an empty body. A caller has to tell
    ''' these cases apart by value and type, not treat the result as a Boolean.
    ''' </summary>
    Public Shared Function GetProducts(apiKey As String)

        Dim ThisObject As Object

        'RestSharp Client
        Dim client = New RestClient(My.Settings.FloraAtHomeUrl)

        Dim request = New RestRequest("products/get", Method.GET)

        request.AddParameter("apitoken", apiKey, ParameterType.HttpHeader)

        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then

            ThisObject = JsonConvert.DeserializeObject(response.Content)

            If response.StatusCode = 200 Then

                ' Newtonsoft maps the JSON keys onto RootobjectProduct and its nested classes by
                ' property name.
                Dim ParsedProductList As RootobjectProduct = JsonConvert.DeserializeObject(Of RootobjectProduct)(response.Content)

                'Article Liste abfüllen
                AddArticleList(ParsedProductList)


                ' AddArticleList has just replaced the shared list's only entry, so Item(0) is
                ' this reply. An empty products array adds nothing and still returns True.
                For Each Produkt In ArticleList.Item(0).products

                    ' Products without images get no Bildlink; for the others only the first entry
                    ' of images becomes Bildlink and any further entries are dropped.
                    If Produkt.images.Length = 0 Then

                        ' Copies the English category, name and description and the Dutch name and
                        ' description. Preis receives purchaseprice, which the model holds as a
                        ' string.
                        Dim artGet As New clArticleMiddleware.Artikel With
                    {
                        .Artikelnummer = Produkt.productcode,
                        .Preis = Produkt.purchaseprice,
                        .Kategorie = Produkt.languages.english.category,
                        .Beschreibung_EN = Produkt.languages.english.description,
                        .Bezeichnung_EN = Produkt.languages.english.productname,
                        .Bezeichnung_NL = Produkt.languages.dutch.productname,
                        .Beschreibung_NL = Produkt.languages.dutch.description
                    }
                        clArticleMiddleware.AddArticleList(artGet)

                    ElseIf Produkt.images.Length > 0 Then

                        Dim artGet As New clArticleMiddleware.Artikel With
                    {
                        .Artikelnummer = Produkt.productcode,
                        .Preis = Produkt.purchaseprice,
                        .Kategorie = Produkt.languages.english.category,
                        .Beschreibung_EN = Produkt.languages.english.description,
                        .Bezeichnung_EN = Produkt.languages.english.productname,
                        .Bezeichnung_NL = Produkt.languages.dutch.productname,
                        .Beschreibung_NL = Produkt.languages.dutch.description,
                        .Bildlink = Produkt.images(0)
                    }
                        clArticleMiddleware.AddArticleList(artGet)
                    End If

                Next

                ' True is returned only after each product has been handed to
                ' clArticleMiddleware.AddArticleList.
                Return True

            ElseIf response.StatusCode = 401 Then

                ' For 401 and 503 the response text itself is returned instead of a Boolean, the
                ' same in all four product-list methods.
                Return response.Content

            ElseIf response.StatusCode = 503 Then

                Return response.Content

            Else
                Return ""
            End If

        Else

            Return ""

        End If

    End Function

    ''' <summary>
    ''' Fetches products/recent since SinceDate and forwards only the deleted part of the reply.
    ''' Deleted products are built into Artikel records and passed to
    ''' clArticleMiddleware.AddArticleList exactly as new and changed ones are, so the record itself
    ''' carries no deleted marker. Returns True when a deleted list was present, False when the
    ''' reply had none, and the same body-or-empty-string results as GetProducts for other statuses.
    ''' </summary>
    Public Shared Function GetDeletedProducts(apiKey As String, SinceDate As Date)

        Dim ThisObject As Object

        Dim client = New RestClient(My.Settings.FloraAtHomeUrl)

        Dim request = New RestRequest("products/recent", Method.GET)

        request.AddParameter("apitoken", apiKey, ParameterType.HttpHeader)
        ' SinceDate is handed over as a Date and turned into query text by RestSharp. All three
        ' recent-product methods send this identical request and differ only in which list they
        ' read.
        request.AddParameter("fromdt", SinceDate, ParameterType.QueryString)

        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then

            ThisObject = JsonConvert.DeserializeObject(response.Content)

            If response.StatusCode = 200 Then

                Dim ParsedProduct As ChangedProducts = JsonConvert.DeserializeObject(Of ChangedProducts)(response.Content)

                'Article Liste abfüllen
                AddArticleListRecent(ParsedProduct)

                ' A reply without a deleted list gives False, which differs from an empty list: an
                ' empty list passes this check, adds nothing and returns True.
                If ArticleListRecent.Item(0).products.deleted IsNot Nothing Then


                    For Each Produkt In ArticleListRecent.Item(0).products.deleted

                        ' Same image rule as in GetProducts: the first image, if there is one,
                        ' becomes Bildlink.
                        If Produkt.images.Length = 0 Then

                            Dim artGet As New clArticleMiddleware.Artikel With
                        {
                            .Artikelnummer = Produkt.productcode,
                            .Preis = Produkt.purchaseprice,
                            .Kategorie = Produkt.languages.english.category,
                            .Beschreibung_EN = Produkt.languages.english.description,
                            .Bezeichnung_EN = Produkt.languages.english.productname,
                            .Bezeichnung_NL = Produkt.languages.dutch.productname,
                            .Beschreibung_NL = Produkt.languages.dutch.description
                        }
                            clArticleMiddleware.AddArticleList(artGet)

                        ElseIf Produkt.images.Length > 0 Then

                            Dim artGet As New clArticleMiddleware.Artikel With
                        {
                            .Artikelnummer = Produkt.productcode,
                            .Preis = Produkt.purchaseprice,
                            .Kategorie = Produkt.languages.english.category,
                            .Beschreibung_EN = Produkt.languages.english.description,
                            .Bezeichnung_EN = Produkt.languages.english.productname,
                            .Bezeichnung_NL = Produkt.languages.dutch.productname,
                            .Beschreibung_NL = Produkt.languages.dutch.description,
                            .Bildlink = Produkt.images(0)
                        }
                            clArticleMiddleware.AddArticleList(artGet)
                        End If

                    Next
                    Return True

                Else
                    Return False
                End If


            ElseIf response.StatusCode = 401 Then

                Return response.Content

            ElseIf response.StatusCode = 503 Then

                Return response.Content

            Else

                Return ""

            End If

        Else

            Return ""

        End If

    End Function

    ''' <summary>
    ''' Same request as GetDeletedProducts but forwards the updated list. Neither method reuses the
    ''' ArticleListRecent filled by the other, so calling both costs two round trips for the same
    ''' data. Return values follow the same rules: True, False, the body text for 401 or 503, or an
    ''' empty string.
    ''' </summary>
    Public Shared Function GetChangedProducts(apiKey As String, SinceDate As Date)

        Dim ThisObject As Object

        Dim client = New RestClient(My.Settings.FloraAtHomeUrl)

        Dim request = New RestRequest("products/recent", Method.GET)

        request.AddParameter("apitoken", apiKey, ParameterType.HttpHeader)
        request.AddParameter("fromdt", SinceDate, ParameterType.QueryString)

        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then

            ThisObject = JsonConvert.DeserializeObject(response.Content)

            If response.StatusCode = 200 Then

                Dim ParsedProduct As ChangedProducts = JsonConvert.DeserializeObject(Of ChangedProducts)(response.Content)

                'Article Liste abfüllen
                AddArticleListRecent(ParsedProduct)

                ' No updated list gives False; an empty one gives True with nothing added.
                If ArticleListRecent.Item(0).products.updated IsNot Nothing Then


                    For Each Produkt In ArticleListRecent.Item(0).products.updated

                        If Produkt.images.Length = 0 Then

                            Dim artGet As New clArticleMiddleware.Artikel With
                        {
                            .Artikelnummer = Produkt.productcode,
                            .Preis = Produkt.purchaseprice,
                            .Kategorie = Produkt.languages.english.category,
                            .Beschreibung_EN = Produkt.languages.english.description,
                            .Bezeichnung_EN = Produkt.languages.english.productname,
                            .Bezeichnung_NL = Produkt.languages.dutch.productname,
                            .Beschreibung_NL = Produkt.languages.dutch.description
                        }
                            clArticleMiddleware.AddArticleList(artGet)

                        ElseIf Produkt.images.Length > 0 Then

                            Dim artGet As New clArticleMiddleware.Artikel With
                        {
                            .Artikelnummer = Produkt.productcode,
                            .Preis = Produkt.purchaseprice,
                            .Kategorie = Produkt.languages.english.category,
                            .Beschreibung_EN = Produkt.languages.english.description,
                            .Bezeichnung_EN = Produkt.languages.english.productname,
                            .Bezeichnung_NL = Produkt.languages.dutch.productname,
                            .Beschreibung_NL = Produkt.languages.dutch.description,
                            .Bildlink = Produkt.images(0)
                        }
                            clArticleMiddleware.AddArticleList(artGet)
                        End If

                    Next
                    Return True

                Else
                    Return False
                End If


            ElseIf response.StatusCode = 401 Then

                Return response.Content

            ElseIf response.StatusCode = 503 Then

                Return response.Content

            Else
                Return ""
            End If

        Else

            Return ""

        End If

    End Function
    ''' <summary>
    ''' Third variant of the products/recent call, forwarding the added list. The Artikel mapping
    ''' and the return values follow the same rules as GetChangedProducts.
    ''' </summary>
    Public Shared Function GetNewProducts(apiKey As String, SinceDate As Date)

        Dim ThisObject As Object

        Dim client = New RestClient(My.Settings.FloraAtHomeUrl)

        Dim request = New RestRequest("products/recent", Method.GET)

        request.AddParameter("apitoken", apiKey, ParameterType.HttpHeader)
        request.AddParameter("fromdt", SinceDate, ParameterType.QueryString)

        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then

            ThisObject = JsonConvert.DeserializeObject(response.Content)

            If response.StatusCode = 200 Then

                Dim ParsedProduct As ChangedProducts = JsonConvert.DeserializeObject(Of ChangedProducts)(response.Content)

                'Article Liste abfüllen
                AddArticleListRecent(ParsedProduct)

                ' No added list gives False; an empty one gives True with nothing added.
                If ArticleListRecent.Item(0).products.added IsNot Nothing Then


                    For Each Produkt In ArticleListRecent.Item(0).products.added

                        If Produkt.images.Length = 0 Then

                            Dim artGet As New clArticleMiddleware.Artikel With
                        {
                            .Artikelnummer = Produkt.productcode,
                            .Preis = Produkt.purchaseprice,
                            .Kategorie = Produkt.languages.english.category,
                            .Beschreibung_EN = Produkt.languages.english.description,
                            .Bezeichnung_EN = Produkt.languages.english.productname,
                            .Bezeichnung_NL = Produkt.languages.dutch.productname,
                            .Beschreibung_NL = Produkt.languages.dutch.description
                        }
                            clArticleMiddleware.AddArticleList(artGet)

                        ElseIf Produkt.images.Length > 0 Then

                            Dim artGet As New clArticleMiddleware.Artikel With
                        {
                            .Artikelnummer = Produkt.productcode,
                            .Preis = Produkt.purchaseprice,
                            .Kategorie = Produkt.languages.english.category,
                            .Beschreibung_EN = Produkt.languages.english.description,
                            .Bezeichnung_EN = Produkt.languages.english.productname,
                            .Bezeichnung_NL = Produkt.languages.dutch.productname,
                            .Beschreibung_NL = Produkt.languages.dutch.description,
                            .Bildlink = Produkt.images(0)
                        }
                            clArticleMiddleware.AddArticleList(artGet)
                        End If

                    Next
                    Return True

                Else
                    Return False
                End If

            ElseIf response.StatusCode = 401 Then

                Return response.Content

            ElseIf response.StatusCode = 503 Then

                Return response.Content

            Else
                Return ""
            End If

        Else

            Return ""

        End If

    End Function

    ''' <summary>
    ''' Posts a JSON order body, as produced by CreateOrderJSONBody, to orders/create and records
    ''' the outcome as an OrderFeedback with modul "OrderUpload". Only status 201 with a non-empty
    ''' ordercode gives True and an OK feedback carrying that code as ordernumberExtern. Every other
    ''' non-empty reply adds exactly one Error feedback and returns False. An empty body returns
    ''' False without any feedback.
    ''' </summary>
    Public Shared Function CreateOrder(apiKEY As String, JSONBody As String)

        Dim ThisObject As Object

        'RestSharp Client
        Dim client = New RestClient(My.Settings.FloraAtHomeUrl)

        Dim request = New RestRequest("orders/create", Method.POST)

        request.AddHeader("Accept", "application/json")
        request.AddHeader("Content-Type", "application/json")

        request.AddParameter("apitoken", apiKEY, ParameterType.HttpHeader)
        ' With ParameterType.RequestBody, RestSharp takes the parameter name as the content type
        ' and sends JSONBody unchanged as the request body.
        request.AddParameter("application/json", JSONBody, ParameterType.RequestBody)

        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then

            ThisObject = JsonConvert.DeserializeObject(response.Content)

            ' Success here is 201, not 200 as for the read calls.
            If response.StatusCode = 201 Then

                ' ThisObject is the untyped JSON parse, indexed by key through late binding. A 201
                ' whose ordercode is empty skips this block and ends in the "No Status" feedback
                ' below.
                If ThisObject("ordercode") <> "" Then

                    ' statusCode holds the name that ToString gives the HttpStatusCode value, so a
                    ' 201 is stored as "Created", not as digits.
                    Dim OrderFeed = New clOrderMiddleware.OrderFeedback() With
                    {
                        .modul = "OrderUpload",
                        .status = "OK",
                        .ordernumberExtern = ThisObject("ordercode"),
                        .message = "OK",
                        .statusCode = response.StatusCode.ToString()
                    }

                    clOrderMiddleware.AddOrderFeedback(OrderFeed)

                    Return True

                End If

            ElseIf response.StatusCode = 400 Then

                ' Only the 400 case is also written to the database log through modDbLogging; 401
                ' and 503 go to the feedback list alone.
                modDbLogging.dbLogging(Basis.dbString, "OrderUpload", "Error", "", "Bad request, missing fields")

                Dim OrderFeed = New clOrderMiddleware.OrderFeedback() With
                {
                    .modul = "OrderUpload",
                    .status = "Error",
                    .ordernumberExtern = "",
                    .message = "Bad request, missing fields",
                    .statusCode = response.StatusCode.ToString()
                }

                clOrderMiddleware.AddOrderFeedback(OrderFeed)

                Return False

            ElseIf response.StatusCode = 401 Then

                Dim OrderFeed = New clOrderMiddleware.OrderFeedback() With
                {
                    .modul = "OrderUpload",
                    .status = "Error",
                    .ordernumberExtern = "",
                    .message = "Forbidden operation/unauthorized",
                    .statusCode = response.StatusCode.ToString()
                }

                clOrderMiddleware.AddOrderFeedback(OrderFeed)

                Return False

            ElseIf response.StatusCode = 503 Then

                Dim OrderFeed = New clOrderMiddleware.OrderFeedback() With
                {
                    .modul = "OrderUpload",
                    .status = "Error",
                    .ordernumberExtern = "",
                    .message = "Service temporary unavailable",
                    .statusCode = response.StatusCode.ToString()
                }

                clOrderMiddleware.AddOrderFeedback(OrderFeed)

                Return False

            End If

            ' Reached by any status not handled above and by a 201 without an order code; for
            ' example a 500 reply gives message "No Status" with statusCode "InternalServerError".
            Dim OrderFeed2 = New clOrderMiddleware.OrderFeedback() With
            {
                .modul = "OrderUpload",
                .status = "Error",
                .ordernumberExtern = "",
                .message = "No Status",
                .statusCode = response.StatusCode.ToString()
            }

            clOrderMiddleware.AddOrderFeedback(OrderFeed2)

            Return False
        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' Requests the barcodes of one order and reports them as OrderFeedback with modul
    ''' "OrderTracking". Returns True only on 200. An empty body returns False with no feedback,
    ''' while each non-empty reply with another status adds one Error feedback and returns False.
    ''' </summary>
    Public Shared Function GetShippingInformation(apiKey As String, OrderNumber As String)

        'Liste ggf. entleeren beim Funktionsaufruf
        If TrackingList IsNot Nothing Then TrackingList.Clear()

        Dim ThisObject As Object

        'RestSharp Client
        Dim client = New RestClient(My.Settings.FloraAtHomeUrl)

        Dim request = New RestRequest("orders/barcodes", Method.POST)

        request.AddParameter("apitoken", apiKey, ParameterType.HttpHeader)
        ' The order number goes in the query string although the method is POST, and no request
        ' body is sent.
        request.AddParameter("ordernumber", OrderNumber, ParameterType.QueryString)

        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then

            ' 504 is handled before the body is parsed, so its content never reaches the JSON
            ' parser.
            If response.StatusCode = 504 Then

                Dim OrderFeed = New clOrderMiddleware.OrderFeedback() With
                {
                    .modul = "OrderTracking",
                    .status = "Error",
                    .ordernumberExtern = "",
                    .message = "Gateway Timeout",
                    .statusCode = response.StatusCode.ToString()
                }

                clOrderMiddleware.AddOrderFeedback(OrderFeed)

                Return False


            End If


            ThisObject = JsonConvert.DeserializeObject(response.Content)

            If response.StatusCode = 200 Then

                'JSON nach Typisiertem Objekt konvertieren
                Dim OrderTrack As RootOrder = JsonConvert.DeserializeObject(Of RootOrder)(response.Content)

                'Add Order to List
                AddOrderTracking(OrderTrack)


                'Schleife bzw. foreach um nach Anzahl der Artikel den Status zu übergeben.
                For Each Track In TrackingList

                    ' With the list cleared at the start, it holds this reply's single entry here,
                    ' so one OK feedback is added per successful call. TrackingID joins all
                    ' barcode values with ", ": barcodes A1 and B2 give "A1, B2", and a missing
                    ' barcodes array is replaced by an empty one, giving an empty string.
                    Dim OrderFeed3 = New clOrderMiddleware.OrderFeedback() With
                    {
                        .modul = "OrderTracking",
                        .ordernumberExtern = OrderNumber,
                        .message = "OK",
                        .status = "OK",
                        .statusCode = response.StatusCode.ToString(),
                        .TrackingID = String.Join(", ", If(Track.order.barcodes, New Barcode() {}).Select(Function(b) b.barcode))
                    }

                    clOrderMiddleware.AddOrderFeedback(OrderFeed3)

                Next

                Return True

            ElseIf response.StatusCode = 400 Then

                ' As in CreateOrder, only 400 is also logged to the database. The feedback message
                ' differs from the logged text, and the Error feedbacks leave ordernumberExtern
                ' empty, so only OK feedbacks carry OrderNumber.
                modDbLogging.dbLogging(Basis.dbString, "OrderTracking", "Error", "", "Bad request, missing fields")

                Dim OrderFeed = New clOrderMiddleware.OrderFeedback() With
                {
                    .modul = "OrderTracking",
                    .status = "Error",
                    .ordernumberExtern = "",
                    .message = "Missing required parameter",
                    .statusCode = response.StatusCode.ToString()
                }

                clOrderMiddleware.AddOrderFeedback(OrderFeed)

                Return False

            ElseIf response.StatusCode = 401 Then

                Dim OrderFeed = New clOrderMiddleware.OrderFeedback() With
                {
                    .modul = "OrderTracking",
                    .status = "Error",
                    .ordernumberExtern = "",
                    .message = "API token invalid",
                    .statusCode = response.StatusCode.ToString()
                }

                clOrderMiddleware.AddOrderFeedback(OrderFeed)

                Return False

            ElseIf response.StatusCode = 404 Then

                Dim OrderFeed = New clOrderMiddleware.OrderFeedback() With
                {
                    .modul = "OrderTracking",
                    .status = "Error",
                    .ordernumberExtern = "",
                    .message = "Order number not found",
                    .statusCode = response.StatusCode.ToString()
                }

                clOrderMiddleware.AddOrderFeedback(OrderFeed)

                Return False

            ElseIf response.StatusCode = 503 Then

                Dim OrderFeed = New clOrderMiddleware.OrderFeedback() With
                {
                    .modul = "OrderTracking",
                    .status = "Error",
                    .ordernumberExtern = "",
                    .message = "Service temporary unavailable",
                    .statusCode = response.StatusCode.ToString()
                }

                clOrderMiddleware.AddOrderFeedback(OrderFeed)

                Return False

            End If


            ' Any status not handled above, e.g. 500, gets this generic Error feedback with
            ' message "No Status".
            Dim OrderFeed2 = New clOrderMiddleware.OrderFeedback() With
            {
                .modul = "OrderTracking",
                .status = "Error",
                .ordernumberExtern = "",
                .message = "No Status",
                .statusCode = response.StatusCode.ToString()
            }

            clOrderMiddleware.AddOrderFeedback(OrderFeed2)

            Return False

        Else

            Return False

        End If

    End Function


    ''' <summary>
    ''' An instance method that writes a Shared field, so whichever instance calls it last sets the
    ''' parent for the whole class.
    ''' </summary>
    Public Sub OrderNew(parent As clOrderMiddleware)
        orderParent = parent
    End Sub

    ''' <summary>
    ''' Works like OrderNew, for the article parent.
    ''' </summary>
    Public Sub ArticleNew(parent As clArticleMiddleware)
        articleParent = parent
    End Sub

    'Begin Models
    Public Class Rootobject
    ''' <summary>
    ''' Order payload serialized by CreateOrderJSONBody. Property names become the JSON keys as
    ''' written, and any property it does not set is sent as null.
    ''' </summary>
    Public Property referenceWebshop As String
    Public Property referenceCustomer As String
    Public Property companyname As String
    Public Property department As String
    Public Property firstname As String
    Public Property lastname As String
    Public Property street As String
    Public Property buildingName As String
    ''' <summary>
    ''' Nullable, so an unknown floor or house number serializes as null rather than 0.
    ''' </summary>
    Public Property floor As Integer?
    Public Property housenumber As Integer?
    Public Property housenumberAddition As String
    Public Property postalcode As String
    Public Property city As String
    Public Property area As String
    Public Property region As String
    Public Property country As String
    Public Property doorcode As String
    Public Property remark As String
    Public Property phone As String
    Public Property email As String
    Public Property productcodedelivery As String
    Public Property productoptions As Productoption
    Public Property deliverydate As String
    Public Property orderlines As List(Of Orderline)
    End Class

    ''' <summary>
    ''' CreateOrderJSONBody never fills this, so productoptions goes out as null.
    ''' </summary>
    Public Class Productoption
    Public Property characteristic As String
    Public Property _option As String
    End Class

    ''' <summary>
    ''' One order position. The price fields are Single, so prices are carried at single precision
    ''' into the JSON.
    ''' </summary>
    Public Class Orderline
        Public Property productcode As String
        Public Property quantity As Integer
        Public Property text As String
        Public Property sales_price_item As Single
        Public Property sales_price_total As Single
        Public Property sales_price_currency As String
    End Class

    ''' <summary>
    ''' Builds the indented JSON text for CreateOrder from three ArrayLists of rows, each row
    ''' indexed by column number through late binding. Only the first row of OrderData and of
    ''' OrderDeliveryAdress is read, while every row of OrderPositionData becomes one Orderline.
    ''' Address columns holding DBNull become empty strings; order and position columns are used as
    ''' they are, with no DBNull check.
    ''' </summary>
    Public Shared Function CreateOrderJSONBody(OrderData As ArrayList, OrderPositionData As ArrayList, OrderDeliveryAdress As ArrayList)

        Dim OrderList = New List(Of Orderline)

        For i As Integer = 0 To OrderPositionData.Count - 1

            ' Position row columns are 0 productcode, 1 quantity and 2 text; columns 4 and 3 are
            ' passed in that order to Tools.Netto2BruttoCalc for the item price, and column 5 is
            ' the currency. The total is that item price times the quantity, e.g. an item price of
            ' 12.5 and a quantity of 4 give 50.
            OrderList.Add(New Orderline() With
            {
                    .productcode = OrderPositionData(i)(0),
                    .quantity = OrderPositionData(i)(1),
                    .text = OrderPositionData(i)(2),
                    .sales_price_item = Tools.Netto2BruttoCalc(OrderPositionData(i)(4), OrderPositionData(i)(3)),
                    .sales_price_total = Tools.Netto2BruttoCalc(OrderPositionData(i)(4), OrderPositionData(i)(3)) * OrderPositionData(i)(1),
                    .sales_price_currency = OrderPositionData(i)(5)
            })

        Next

        Dim OrderObject = New Rootobject()

        ' Column 0 of the first order row is the webshop reference, column 1 the customer
        ' reference.
        OrderObject.referenceWebshop = OrderData(0)(0)
        OrderObject.referenceCustomer = OrderData(0)(1)

        ' Address row columns 0 to 8 map to company, department, first name, last name, street,
        ' postal code, city, country and email; each DBNull becomes an empty string.
        If Not IsDBNull(OrderDeliveryAdress(0)(0)) Then
            OrderObject.companyname = OrderDeliveryAdress(0)(0)
        Else
            OrderObject.companyname = ""
        End If

        If Not IsDBNull(OrderDeliveryAdress(0)(1)) Then
            OrderObject.department = OrderDeliveryAdress(0)(1)
        Else
            OrderObject.department = ""
        End If


        If Not IsDBNull(OrderDeliveryAdress(0)(2)) Then
            OrderObject.firstname = OrderDeliveryAdress(0)(2)
        Else
            OrderObject.firstname = ""
        End If

        If Not IsDBNull(OrderDeliveryAdress(0)(3)) Then
            OrderObject.lastname = OrderDeliveryAdress(0)(3)
        Else
            OrderObject.lastname = ""
        End If

        If Not IsDBNull(OrderDeliveryAdress(0)(4)) Then
            OrderObject.street = OrderDeliveryAdress(0)(4)
        Else
            OrderObject.street = ""
        End If

        If Not IsDBNull(OrderDeliveryAdress(0)(5)) Then
            OrderObject.postalcode = OrderDeliveryAdress(0)(5)
        Else
            OrderObject.postalcode = ""
        End If

        If Not IsDBNull(OrderDeliveryAdress(0)(6)) Then
            OrderObject.city = OrderDeliveryAdress(0)(6)
        Else
            OrderObject.city = ""
        End If

        If Not IsDBNull(OrderDeliveryAdress(0)(7)) Then
            OrderObject.country = OrderDeliveryAdress(0)(7)
        Else
            OrderObject.country = ""
        End If

        If Not IsDBNull(OrderDeliveryAdress(0)(8)) Then
            OrderObject.email = OrderDeliveryAdress(0)(8)
        Else
            OrderObject.email = ""
        End If

        ' These three are set to Nothing explicitly, so they serialize as null. buildingName,
        ' housenumberAddition, area, region, remark, phone, productcodedelivery and deliverydate
        ' are never set, so they are null as well.
        OrderObject.floor = Nothing
        OrderObject.doorcode = Nothing
        OrderObject.housenumber = Nothing

        OrderObject.orderlines = OrderList

        Dim Body As String

        ' Indented formatting only adds whitespace; the service receives the same keys and values
        ' either way.
        Body = JsonConvert.SerializeObject(OrderObject, Newtonsoft.Json.Formatting.Indented)

        Return Body


    End Function

#Region "Article"

    ''' <summary>
    ''' Shape of the products/get reply that GetProducts parses and stores through AddArticleList.
    ''' </summary>
    Public Class RootobjectProduct
        Public Property products As List(Of Product)
    End Class

    ''' <summary>
    ''' purchaseprice is a string and goes unchanged into Artikel.Preis; potsize, height,
    ''' linnaeusname, numberperorder, branches and grower are parsed but not forwarded.
    ''' </summary>
    Public Class Product
        Public Property timestamp As String
        Public Property productcode As String
        Public Property potsize As Single
        Public Property height As Single
        Public Property linnaeusname As String
        Public Property numberperorder As Integer
        Public Property purchaseprice As String
        Public Property branches As Integer?
        Public Property images As String()
        Public Property languages As Languages
        Public Property grower As String
    End Class

    Public Class Languages
        Public Property english As English
        Public Property dutch As Dutch
    End Class

    ''' <summary>
    ''' Of this class only productname, category and description are copied into Artikel; of Dutch
    ''' only productname and description.
    ''' </summary>
    Public Class English
        Public Property language As String
        Public Property productname As String
        Public Property category As String
        Public Property promotionaltext As String
        Public Property description As String
        Public Property specifications As String
        Public Property caretips As String
        Public Property aboutgrower As String
    End Class

    Public Class Dutch
        Public Property language As String
        Public Property productname As String
        Public Property category As String
        Public Property promotionaltext As String
        Public Property description As String
        Public Property specifications As String
        Public Property caretips As String
        Public Property aboutgrower As String
    End Class

    ''' <summary>
    ''' Shape of the products/recent reply: a products object with separate added, updated and
    ''' deleted lists, any of which may be absent.
    ''' </summary>
    Public Class ChangedProducts
        Public Property products As ChangedProduct
    End Class

    Public Class ChangedProduct
        Public Property added As List(Of Added)
        Public Property updated As List(Of Updated)
        Public Property deleted As List(Of Deleted)
    End Class

    ''' <summary>
    ''' Added, Updated and Deleted have the same members as Product but their own language classes,
    ''' so each of the three recent-product methods repeats the Artikel mapping for its type.
    ''' </summary>
    Public Class Added
        Public Property timestamp As String
        Public Property productcode As String
        Public Property potsize As Single
        Public Property height As Single
        Public Property linnaeusname As String
        Public Property numberperorder As Integer
        Public Property purchaseprice As String
        Public Property branches As Integer?
        Public Property images As String()
        Public Property languages As LanguagesAdded
        Public Property grower As String
    End Class

    Public Class LanguagesAdded
        Public Property english As EnglishAdded
        Public Property dutch As DutchAdded
    End Class

    Public Class EnglishAdded
        Public Property language As String
        Public Property productname As String
        Public Property category As String
        Public Property promotionaltext As String
        Public Property description As String
        Public Property specifications As String
        Public Property caretips As String
        Public Property aboutgrower As String
    End Class

    Public Class DutchAdded
        Public Property language As String
        Public Property productname As String
        Public Property category As String
        Public Property promotionaltext As String
        Public Property description As String
        Public Property specifications As String
        Public Property caretips As String
        Public Property aboutgrower As String
    End Class

    Public Class Updated
        Public Property timestamp As String
        Public Property productcode As String
        Public Property potsize As Single
        Public Property height As Single
        Public Property linnaeusname As String
        Public Property numberperorder As Integer
        Public Property purchaseprice As String
        Public Property branches As Integer?
        Public Property images As String()
        Public Property languages As LanguagesUpdated
        Public Property grower As String
    End Class

    Public Class LanguagesUpdated
        Public Property english As EnglishUpdated
        Public Property dutch As DutchUpdated
    End Class

    Public Class EnglishUpdated
        Public Property language As String
        Public Property productname As String
        Public Property category As String
        Public Property promotionaltext As String
        Public Property description As String
        Public Property specifications As String
        Public Property caretips As String
        Public Property aboutgrower As String
    End Class

    Public Class DutchUpdated
        Public Property language As String
        Public Property productname As String
        Public Property category As String
        Public Property promotionaltext As String
        Public Property description As String
        Public Property specifications As String
        Public Property caretips As String
        Public Property aboutgrower As String
    End Class

    Public Class Deleted
        Public Property timestamp As String
        Public Property productcode As String
        Public Property potsize As Single
        Public Property height As Single
        Public Property linnaeusname As String
        Public Property numberperorder As Integer
        Public Property purchaseprice As String
        Public Property branches As Integer?
        Public Property images As String()
        Public Property languages As LanguagesDeleted
        Public Property grower As String
    End Class

    Public Class LanguagesDeleted
        Public Property english As EnglishDeleted
        Public Property dutch As DutchDeleted
    End Class

    Public Class EnglishDeleted
        Public Property language As String
        Public Property productname As String
        Public Property category As String
        Public Property promotionaltext As String
        Public Property description As String
        Public Property specifications As String
        Public Property caretips As String
        Public Property aboutgrower As String
    End Class

    Public Class DutchDeleted
        Public Property language As String
        Public Property productname As String
        Public Property category As String
        Public Property promotionaltext As String
        Public Property description As String
        Public Property specifications As String
        Public Property caretips As String
        Public Property aboutgrower As String
    End Class

#End Region

#Region "Order"


    ''' <summary>
    ''' Shape of the orders/barcodes reply parsed by GetShippingInformation.
    ''' </summary>
    Public Class RootOrder
        Public Property order As Order
    End Class

    Public Class Order
        Public Property ordernumber As String
        Public Property webshop_reference As String
        Public Property customer_reference As String
        Public Property barcodes As Barcode()
    End Class

    ''' <summary>
    ''' Only barcode is read, to build TrackingID; productcode, partner_barcode and the two
    ''' track-and-trace links are parsed but not forwarded.
    ''' </summary>
    Public Class Barcode
        Public Property productcode As String
        Public Property barcode As String
        Public Property partner_barcode As String
        Public Property tracktracelink_nl As String
        Public Property tracktracelink_en As String
    End Class

#End Region




    'End Models

    'Begin Lists

    Public Shared Function AddArticleList(ByVal Feedback As RootobjectProduct)

        ' The list is created on first use and holds only the latest parsed response, which the
        ' readers take as Item(0).
        If ArticleList Is Nothing Then
            ArticleList = New List(Of RootobjectProduct)
        End If
        ArticleList.Clear()

        ArticleList.Add(Feedback)

    End Function

    ''' <summary>
    ''' Called by all three products/recent methods, so whichever ran last decides what the list
    ''' holds.
    ''' </summary>
    Public Shared Function AddArticleListRecent(ByVal Feedback As ChangedProducts)

        ' The list is created on first use and holds only the latest parsed response, which the
        ' readers take as Item(0).
        If ArticleListRecent Is Nothing Then
            ArticleListRecent = New List(Of ChangedProducts)
        End If
        ArticleListRecent.Clear()

        ArticleListRecent.Add(Feedback)

    End Function


    ''' <summary>
    ''' Unlike the two article lists, this one is only appended to here; GetShippingInformation
    ''' clears it before each request. Like the other Add functions it has no Return statement, so
    ''' it returns Nothing.
    ''' </summary>
    Public Shared Function AddOrderTracking(ByVal Feedback As RootOrder)

        If TrackingList Is Nothing Then
            TrackingList = New List(Of RootOrder)
        End If

        TrackingList.Add(Feedback)

    End Function

End Class
