' Connects the program to the TalraVan REST service: it gets and stores a bearer token, creates,
' updates or deletes single offers, and downloads orders into nested classes that mirror the JSON.
' GetApiToken runs first in every other call. It reads the stored token and its expiry from the
' database, and when the token is empty or expired it calls GetToken, which fills the shared
' TokenList. GetApiToken then writes that token back to the database and clears the list. The
' offer and order calls build JSON with Newtonsoft, send it with RestSharp to the base URL in
' My.Settings.TalraVanUrl, and return the HTTP result as a short status string. HoleBestellungen
' empties the shared OrderList before each fetch, so callers must read it before the next call.
Imports RestSharp
Imports Newtonsoft.Json
Imports pelmeRa.Basis

''' <summary>
''' All members are Shared, so TokenList and OrderList exist once per process and are used by every
''' caller and every channel.
''' </summary>
Public Class clTalraVan

    ''' <summary>
    ''' Shape of the token endpoint's JSON. GetToken deserializes a 200 response into it, but
    ''' GetApiToken only uses access_token; expires_in is read separately from the raw JSON.
    ''' </summary>
    Public Class TokenObjekt
        Public Property access_token As String
        Public Property token_type As String
        Public Property expires_in As Integer
        Public Property roles As String
        Public Property issued As String
        Public Property expires As String
    End Class
    ''' <summary>
    ''' Offer fields with the names SendeArtikel sends, plus ShippingGroup and VatRate; SendeArtikel
    ''' builds its body from an anonymous type instead.
    ''' </summary>
    Public Class Rootobject
        Public Property Price As Double
        Public Property Quantity As Integer
        Public Property OfferIdentifier As String
        Public Property ShippingGroup As String
        Public Property VatRate As Integer
        Public Property Sku As String
    End Class

    ''' <summary>
    ''' Top level of the order export response: Data holds the orders, and the other fields describe
    ''' the batch. HoleBestellungen stores each deserialized instance in OrderList.
    ''' </summary>
    Public Class RootobjectOrder
        Public Property Total As Integer
        Public Property BatchStart As Integer
        Public Property BatchSize As Integer
        Public Property Prev As Object
        Public Property _Next As Object
        Public Property Data As List(Of Datum)
    End Class

    ''' <summary>
    ''' One exported order with customer, addresses and payments, and its items grouped per dealer
    ''' in DealerCarts. Properties typed Object accept any JSON value, including null.
    ''' </summary>
    Public Class Datum
        Public Property Id As String
        Public Property DealerCarts As List(Of Dealercart)
        Public Property Partition As Integer
        Public Property OrderDate As Date
        Public Property ExternalSystemCode As String
        Public Property ExternalOrderNumber As String
        Public Property InternalOrderNumber As Integer
        Public Property Approved As Boolean
        ''' <summary>
        ''' Nullable so that a JSON null can be read; Newtonsoft cannot put null into a plain Date
        ''' and would fail the whole deserialization.
        ''' </summary>
        Public Property ApprovedDate As Date?
        Public Property Vouchers As Object
        Public Property TotalVouchers As Single
        Public Property TotalVouchersNet As Single
        Public Property Customer As Customer
        Public Property InvoiceAddress As Invoiceaddress
        Public Property DeliveryAddress As Deliveryaddress
        Public Property Payments As Payments
        Public Property CheckoutNote As Object
        Public Property Token As String
        Public Property TotalItems As Single
        Public Property TotalItemsNet As Single
        Public Property TotalDiscounts As Single
        Public Property Total As Single
        Public Property TotalDiscounted As Single
        Public Property TotalNet As Single
        Public Property PaymentTotal As Single
        Public Property Source As String
    End Class

    Public Class Customer
        Public Property Salutation As Object
        Public Property Title As Object
        Public Property Name As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property Company As Object
        Public Property HrNumber As Object
        Public Property TaxNumber As Object
        Public Property Blocked As Boolean
        Public Property CustomerId As String
        Public Property EMail As String
        Public Property Phones As Object
        Public Property Taxation As Object
        Public Property Birthdate As Object
        Public Property Parameters As Object
    End Class

    ''' <summary>
    ''' Invoice and delivery addresses have identical fields but separate classes, each with its own
    ''' country class (Country and Country1). Country2 under Shipping has the same shape again.
    ''' </summary>
    Public Class Invoiceaddress
        Public Property CustomerAddressType As Integer
        Public Property isDefault As Boolean
        Public Property CustomerAddressId As Integer
        Public Property Id As Integer
        Public Property Salutation As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property Name As String
        Public Property Company As String
        Public Property Co As Object
        Public Property Street As String
        Public Property StreetName As String
        Public Property StreetNumber As String
        Public Property AddressLine1 As Object
        Public Property Postalcode As String
        Public Property City As String
        Public Property Country As Country
        Public Property Phone As String
        Public Property Latitude As Object
        Public Property Longitude As Object
    End Class

    Public Class Country
        Public Property Code As String
        Public Property IntName As String
    End Class

    Public Class Deliveryaddress
        Public Property CustomerAddressType As Integer
        Public Property isDefault As Boolean
        Public Property CustomerAddressId As Integer
        Public Property Id As Integer
        Public Property Salutation As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property Name As String
        Public Property Company As String
        Public Property Co As Object
        Public Property Street As String
        Public Property StreetName As String
        Public Property StreetNumber As String
        Public Property AddressLine1 As Object
        Public Property Postalcode As String
        Public Property City As String
        Public Property Country As Country1
        Public Property Phone As String
        Public Property Latitude As Object
        Public Property Longitude As Object
    End Class

    Public Class Country1
        Public Property Code As String
        Public Property IntName As String
    End Class

    Public Class Payments
        Public Property SelectedPaymentType As String
        Public Property Transactions As List(Of Transaction)
        Public Property PaymentReferenceNumbers As Paymentreferencenumbers
        Public Property Total As Single
    End Class

    Public Class Paymentreferencenumbers
        Public Property uvn As String
        Public Property token As String
    End Class

    Public Class Transaction
        Public Property ChangeDate As Date
        Public Property PaymentDate As Date
        Public Property Id As Integer
        Public Property Amount As Single
        Public Property CurrencyCode As String
        Public Property PaymentMethod As String
        Public Property Temporary As Boolean
        Public Property TransactionText As String
        Public Property TransactionReference As String
        Public Property BankAccountNumber As Object
        Public Property BankCode As Object
        Public Property PayerName As String
        Public Property AdministratorId As Object
        Public Property OrderNumber As String
        Public Property CreateDate As Date
        Public Property RefundDate As Object
    End Class

    ''' <summary>
    ''' Part of an order that belongs to one Application; its LineItems group the items by Shipping.
    ''' </summary>
    Public Class Dealercart
        Public Property Id As String
        Public Property Partition As Integer
        Public Property OrderId As String
        Public Property OrderDate As Date
        Public Property InvoiceNumber As Object
        Public Property Message As String
        Public Property ExternalSystemCode As String
        Public Property ExternalSystemId As Integer
        Public Property Application As Application
        Public Property LineItems As List(Of Lineitem)
        Public Property CartStatus As Integer
        Public Property TotalItems As Single
        Public Property TotalItemsNet As Single
        Public Property Total As Single
        Public Property TotalNet As Single
        Public Property TotalShipping As Single
        Public Property TotalShippingNet As Single
        Public Property TotalDiscounts As Single
    End Class

    Public Class Application
        Public Property Id As Integer
        Public Property Identifier As String
        Public Property LegalName As String
        Public Property DisplayName As String
        Public Property Contact As String
    End Class

    Public Class Lineitem
        Public Property Shipping As Shipping
        Public Property Items As List(Of Item)
        Public Property Total As Single
        Public Property TotalNet As Single
        Public Property DiscountsTotal As Single
        Public Property Message As Object
    End Class

    Public Class Shipping
        Public Property Id As Integer
        Public Property Carrier As String
        Public Property Currency As String
        Public Property Value As Single
        Public Property ValueNet As Single
        ''' <summary>
        ''' The brackets let the reserved word Type serve as a property name.
        ''' </summary>
        Public Property [Type] As String
        Public Property _Default As Boolean
        Public Property VatIncluded As Single
        Public Property VatAbsoluteIncluded As Single
        Public Property MinDurationDays As Integer
        Public Property MaxDurationDays As Integer
        Public Property VatRate As Single
        Public Property ShippingRegion As Object
        Public Property Country As Country2
        Public Property ShippingType As Shippingtype
    End Class

    Public Class Country2
        Public Property Code As String
        Public Property IntName As String
    End Class

    Public Class Shippingtype
        Public Property Id As Integer
        Public Property Service As String
        Public Property TrackingUri As String
        Public Property SelfPickUp As Boolean
    End Class

    Public Class Item
        Public Property Product As Product
        Public Property Offer As Offer
        Public Property ProductNumber As String
        Public Property MainImage As String
        Public Property Amount As Integer
        Public Property VatRate As Single
        Public Property VatAmount As Single
        Public Property Price As Single
        Public Property NetPrice As Single
        Public Property Discounts As Object
        Public Property DiscountsTotal As Single
        Public Property SubTotal As Single
        Public Property SubTotalNet As Single
        Public Property ItemStatus As Integer
        Public Property LineItemId As String
        Public Property Message As String
        ''' <summary>
        ''' Nullable for the same reason as ApprovedDate: the JSON may carry null here.
        ''' </summary>
        Public Property ChangeDate As Date?
    End Class

    Public Class Product
        Public Property Title As String
        Public Property Identifier As String
        Public Property Partition As Object
    End Class

    Public Class Offer
        Public Property ExternalSystemIdentifier As Object
        Public Property ExternalOfferNumber As Object
        Public Property SecurityHash As String
        Public Property AvailableQuantity As Integer
        Public Property Category As Object
        Public Property Price As Single
        Public Property Vat As Single
        Public Property ProductDeprecated As Object
        Public Property Product As Object
        Public Property ShippingGroupId As Object
        Public Property ShippingGroup As Object
        Public Property Active As Boolean
        Public Property Currency As Object
        Public Property Hash As Integer
        Public Property OfferNumber As Object
        Public Property Sku As String
    End Class

    ''' <summary>
    ''' Holds an order id, a message and one shipped item; Items is a single VersendetesItem, not a
    ''' list.
    ''' </summary>
    Public Class TrackingSender
        Public Property OrderId As String
        Public Property Items As VersendetesItem
        Public Property Message As String
    End Class

    Public Class VersendetesItem
        Public Property Sku As String
        Public Property Amount As Integer
        Public Property Status As Integer
        Public Property PricePerUnit As Single
    End Class

    ''' <summary>
    ''' Used as the var1 filter in the channel query, as cSchnittstelle in the token table, and as
    ''' the second argument to Verschluessel.
    ''' </summary>
    Public Shared Schnittstelle As String = "TalraVan"
    ''' <summary>
    ''' Matched against var2 in the channel query.
    ''' </summary>
    Public Shared SchnittstellenType As String = "MARKT"
    ''' <summary>
    ''' Filled by GetToken through AddTokenList and emptied by GetApiToken once the token is stored.
    ''' Right after a GetToken call it holds at most that call's token.
    ''' </summary>
    Public Shared TokenList As List(Of TokenObjekt)
    ''' <summary>
    ''' Filled by AddOrderListe from HoleBestellungen and cleared at the start of every
    ''' HoleBestellungen call.
    ''' </summary>
    Public Shared OrderList As List(Of RootobjectOrder)
    ''' <summary>
    ''' Posts a form-encoded password grant to the token path. Callers learn success only through
    ''' TokenList. The return value is expires_in on 200, a fixed text on 500, the server's
    ''' error_description for other statuses, and an empty string for an empty body.
    ''' </summary>
    Public Shared Function GetToken(username As String, password As String)
        'Diese Funktion dient nur dazu Tokens zu besorgen
        If Not TokenList Is Nothing Then TokenList.Clear()
        Dim _Client As New RestSharp.RestClient(My.Settings.TalraVanUrl)
        Dim request As New RestSharp.RestRequest("token", Method.POST)
        request.AddHeader("content-type", "application/x-www-form-urlencoded")
        ' Uri.EscapeDataString encodes characters such as & and = so they cannot split the
        ' username or password into extra form fields.
        request.AddParameter("application/x-www-form-urlencoded", "grant_type=password&username=" & Uri.EscapeDataString(username) & "&password=" & Uri.EscapeDataString(password) & "", ParameterType.RequestBody)
        Dim response As RestSharp.RestResponse = _Client.Execute(request)
        If Not response.Content = "" Then
            ' Parsed untyped so that error bodies, which lack the token fields, can still be read
            ' by key below.
            Dim responseJson As Object = JsonConvert.DeserializeObject(response.Content)
            If response.StatusCode = 200 Then
                Dim content_ As TokenObjekt = JsonConvert.DeserializeObject(Of TokenObjekt)(response.Content)
                AddTokenList(content_)
                Return responseJson("expires_in")
            ElseIf response.StatusCode = 500 Then
                Return "Value cannot be null. User or Password"
            Else
                Return responseJson("error_description")
            End If
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Returns a bearer token for the channel, or an empty string if none could be obtained. A
    ''' stored token is reused only while its expiry lies in the future and the stored value is not
    ''' empty. Otherwise a new token is requested with the channel's credentials and saved with an
    ''' expiry 24 hours from now, regardless of the expires_in the server sent.
    ''' </summary>
    Public Shared Function GetApiToken(KanalName As String)
        Dim Jetzt As DateTime = Now
        Dim cToken As String
        Dim ListKanalDetails As ArrayList = New ArrayList
        ' Channel row: column 4 is passed to GetToken as the username, and column 5, run through
        ' Verschluessel with Schnittstelle, as the password. Every branch that requests a token
        ' reads ListKanalDetails(0), so at least one row must match.
        ListKanalDetails = dbArrayList(dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & Replace(KanalName, "'", "''") & "' AND var1 = '" & Schnittstelle & "' AND var2 = '" & SchnittstellenType & "'")
        Dim ListAktuellerToken As ArrayList = New ArrayList
        ' Row 0 of this result is read as the token in column 0 and the expiry in column 1.
        ListAktuellerToken = dbArrayList(dbString, APIDataString(Schnittstelle, KanalName))
        If ListAktuellerToken.Count > 0 Then
            cToken = ListAktuellerToken(0)(0)
            Dim dTokenAblauf As DateTime = Convert.ToDateTime(ListAktuellerToken(0)(1))
            '1: Prüfung ob der Token noch nicht abgelaufen ist
            If dTokenAblauf > Jetzt Then '= Aktueller Token ist funktionsfähig
                ' An unexpired expiry with an empty token still needs a request. If that request
                ' fails, cToken keeps the empty stored value and is returned below.
                If ListAktuellerToken(0)(0) = "" Then
                    'Bisher kein Wert in der Spalte
                    GetToken(ListKanalDetails(0)(4), solroTec.Basis.Verschluessel(ListKanalDetails(0)(5), Schnittstelle))
                    If TokenList IsNot Nothing AndAlso TokenList.Count > 0 Then
                        ' Each entry overwrites the same config row, so the last one wins; after
                        ' GetToken the list holds at most one entry.
                        For Each Eintrag In TokenList
                            cToken = Eintrag.access_token
                            ' The "s" format writes the expiry as sortable text like
                            ' yyyy-MM-ddTHH:mm:ss, which the database can read back as a date.
                            dbUpdate(dbString, "UPDATE dbo.SYLADOR_tAbgleichConfig SET cToken = '" & Replace(cToken, "'", "''") & "', dTokenAblauf = '" & Now.AddHours(24).ToString("s") & "' WHERE cSchnittstelle = '" & Schnittstelle & "' AND cSchnittstelleName = '" & Replace(KanalName, "'", "''") & "'")
                        Next
                        ' Emptied so the token does not stay in the shared list after it has been
                        ' stored.
                        If Not TokenList Is Nothing Then TokenList.Clear()
                        Return cToken
                    End If
                End If
                Return cToken
            Else
                ' Expired token: a new one is always requested. If the request fails, control
                ' falls through to the final empty return.
                GetToken(ListKanalDetails(0)(4), solroTec.Basis.Verschluessel(ListKanalDetails(0)(5), Schnittstelle))
                If TokenList IsNot Nothing AndAlso TokenList.Count > 0 Then
                    For Each Eintrag In TokenList
                        cToken = Eintrag.access_token
                        dbUpdate(dbString, "UPDATE dbo.SYLADOR_tAbgleichConfig SET cToken = '" & Replace(cToken, "'", "''") & "', dTokenAblauf = '" & Now.AddHours(24).ToString("s") & "' WHERE cSchnittstelle = '" & Schnittstelle & "' AND cSchnittstelleName = '" & Replace(KanalName, "'", "''") & "'")
                    Next
                    If Not TokenList Is Nothing Then TokenList.Clear()
                    Return cToken
                End If
            End If

        Else
            '2: Wenn nicht dann neuen anfordern. Hole Benutzer und Passwort aus der Abgleich_Config. Die Schnittstelle ist hierbei der eigene Shop
            'KanalDetails(0) = Kundennummer -> Username. KanalDetails(5) = Verschlüsseltes Passwort -> Encrypted Password
            GetToken(ListKanalDetails(0)(4), solroTec.Basis.Verschluessel(ListKanalDetails(0)(5), Schnittstelle))
            ' This branch runs when no stored token row exists at all.
            Dim Rückgabe As String = ""
            If TokenList IsNot Nothing AndAlso TokenList.Count > 0 Then
                For Each Eintrag In TokenList
                    Rückgabe = Eintrag.access_token
                    dbUpdate(dbString, "UPDATE dbo.SYLADOR_tAbgleichConfig SET cToken = '" & Replace(Rückgabe, "'", "''") & "', dTokenAblauf = '" & Now.AddHours(24).ToString("s") & "' WHERE cSchnittstelle = '" & Schnittstelle & "' AND cSchnittstelleName = '" & Replace(KanalName, "'", "''") & "'")
                Next
                If Not TokenList Is Nothing Then TokenList.Clear()
                Return Rückgabe
            End If
        End If
        ' Reached only when a token request produced no token.
        Return ""
    End Function
    ''' <summary>
    ''' Creates or updates one offer with a gross price and capped stock. Besides the columns listed
    ''' below, ArtikelData(0)(5) is read as the tax class key. Returns the status as a string, with
    ''' 999 for any status other than 200, 400, 404 or 500.
    ''' </summary>
    Public Shared Function SendeArtikel(KanalName As String, ArtikelData As ArrayList, kFirma As String, MaxBestand As Integer)
        'ArtikelData(0)(0) = Price
        'ArtikelData(0)(1) = Quantity
        'ArtikelData(0)(2) = OfferIdentifier
        'ArtikelData(0)(3) = Sku
        Dim Token As String = GetApiToken(KanalName)

        'Verwenden beim berechnen der VK-Brutto
        Dim MwST As String = dbAbfrageEinfach(dbString, "SELECT fSteuersatz FROM dbo.tSteuercache WHERE dbo.tSteuercache.kSteuerklasse = '" & ArtikelData(0)(5) & "' AND dbo.tSteuercache.kFirma = '" & Replace(kFirma, "'", "''") & "'")

        ' Gross price from the net price in ArtikelData(0)(0): a net price of 10 at rate 19 gives
        ' factor 0.19 and 10 × 0.19 + 10 = 11.9.
        Dim MeinVKBrutto As Double = 0
        Dim MwStSatz As Double = MwST
        Dim MeinFaktor As Double = MwStSatz / 100
        'Berechnen von mein VK-Brutto
        MeinVKBrutto = ArtikelData(0)(0) * MeinFaktor + ArtikelData(0)(0)

        'Bestand beim abgleich prüfen
        Dim Bestand As Integer = 0
        ' Stock is capped at MaxBestand. Quantity 15 with MaxBestand 10 gives 15 − 10 = 5 > 0, so
        ' 10 is sent; quantity 7 gives −3, so 7 is sent. With MaxBestand 0 this block is skipped
        ' and Bestand stays 0, so quantity 0 is sent.
        If Not MaxBestand = 0 Then
            Dim MeinBestand As Integer = ArtikelData(0)(1) - MaxBestand
            If MeinBestand > 0 Then
                Bestand = MaxBestand
            Else
                Bestand = ArtikelData(0)(1)
            End If
        End If

        ' The price is rounded to two decimals only after the gross calculation, so 11.904 is sent
        ' as 11.9.
        Dim Data As String = JsonConvert.SerializeObject(New With {
            Key .Price = Convert.ToDouble(Math.Round(MeinVKBrutto, 2)),
            Key .Quantity = Bestand,
            Key .OfferIdentifier = CStr(ArtikelData(0)(2)),
            Key .Sku = CStr(ArtikelData(0)(3))
        })
        Dim _Client As New RestSharp.RestClient(My.Settings.TalraVanUrl)
        Dim request As New RestSharp.RestRequest("/api/v2/Seller/Offers/Single/CreateOrUpdate", Method.PUT)
        request.AddHeader("content-type", "application/json")
        request.AddHeader("Acept", "application/json")
        ' The token from GetApiToken goes into a bearer header; if it is empty, the request is
        ' still sent with just "Bearer ".
        request.AddHeader("Authorization", "Bearer " & Token)
        request.AddParameter("application/json", Data, ParameterType.RequestBody)
        Dim response As RestSharp.RestResponse = _Client.Execute(request)
        If response.StatusCode = 200 Then
            Return "200"
        ElseIf response.StatusCode = 400 Then
            Return "400"
        ElseIf response.StatusCode = 404 Then
            Return "404"
        ElseIf response.StatusCode = 500 Then
            Return "500"
        Else
            Return "999"
        End If
    End Function
    ''' <summary>
    ''' Deletes one offer identified only by the SKU in ArtikelData(0)(3). A body containing "not
    ''' found" returns 888 before any status check, so such a response never yields 404. Otherwise
    ''' the status mapping matches SendeArtikel.
    ''' </summary>
    Public Shared Function DeleteArtikel(KanalName As String, ArtikelData As ArrayList, kFirma As String)
        'Dieses Skript löscht ein gewünschtes Artikel im TalraVan.
        Dim Token As String = GetApiToken(KanalName)
        Dim _Data As String = JsonConvert.SerializeObject(New With {
                                                          Key .sku = ArtikelData(0)(3)
                                                          }, Formatting.None)

        Dim _Client As New RestSharp.RestClient(My.Settings.TalraVanUrl)
        Dim request As New RestSharp.RestRequest("/api/v1/offers/single/Delete", Method.DELETE) 'Nur V1 verwenden für delete, da bei v2 alles 1 mal löscht!
        request.AddHeader("content-type", "application/json")
        request.AddHeader("Acept", "application/json")
        request.AddHeader("Authorization", "Bearer " & Token)
        request.AddParameter("application/json", _Data, ParameterType.RequestBody)
        Dim response As RestSharp.RestResponse = _Client.Execute(request)
        ' String.Contains is case-sensitive, so only this exact lowercase phrase leads to 888.
        If response.Content.Contains("not found") Then
            Return "888"
        Else
            If response.StatusCode = 200 Then
                Return "200"
            ElseIf response.StatusCode = 400 Then
                Return "400"
            ElseIf response.StatusCode = 404 Then
                Return "404"
            ElseIf response.StatusCode = 500 Then
                Return "500"
            Else
                Return "999"
            End If
        End If

    End Function
    ''' <summary>
    ''' Fetches orders from AbrufDatum to now in one export request and stores the deserialized
    ''' answer in OrderList. Returns 200 on success, 404 or 500 as received, and 999 for other
    ''' statuses or an empty body. Only the 200 path adds to OrderList after the initial clear.
    ''' </summary>
    Public Shared Function HoleBestellungen(KanalName As String, AbrufDatum As Date)
        ' Cleared before the token call, so a failed fetch leaves OrderList empty, or Nothing if
        ' it was never created.
        If Not OrderList Is Nothing Then OrderList.Clear()
        Dim Token As String = GetApiToken(KanalName)
        ' The "u" format writes yyyy-MM-dd HH:mm:ssZ without converting to UTC, so both bounds are
        ' local times marked with Z.
        Dim _Data As String = JsonConvert.SerializeObject(New With {
                                                         Key .BatchSize = 200,
                                                         Key .[From] = AbrufDatum.ToString("u"),
                                                         Key .[To] = Date.Now.ToString("u")
                                                         })
        Dim _Client As New RestSharp.RestClient(My.Settings.TalraVanUrl)
        Dim request As New RestSharp.RestRequest("/api/v2/ExternalSystem/Orders/Export", Method.POST)
        request.AddHeader("content-type", "application/json")
        request.AddHeader("Acept", "application/json")
        request.AddHeader("Authorization", "Bearer " & Token)
        request.AddParameter("application/json", _Data, ParameterType.RequestBody)
        Dim response As RestSharp.RestResponse = _Client.Execute(request)
        If Not response.Content = "" Then
            Dim responseJson As Object = JsonConvert.DeserializeObject(response.Content)
            If response.StatusCode = 200 Then
                ' Typed deserialization into RootobjectOrder; a null in any non-nullable Date
                ' field makes this throw.
                Dim content As RootobjectOrder = JsonConvert.DeserializeObject(Of RootobjectOrder)(response.Content)
                AddOrderListe(content)
                Return "200"
            ElseIf response.StatusCode = 404 Then
                Return "404"
            ElseIf response.StatusCode = 500 Then
                Return "500"
            Else
                Return "999"
            End If
        Else
            Return "999"
        End If
    End Function
#Region "Shared Functions"
    ''' <summary>
    ''' Creates OrderList on first use, then appends. The Nothing return carries no meaning.
    ''' </summary>
    Public Shared Function AddOrderListe(Bestellung As RootobjectOrder)
        If OrderList Is Nothing Then OrderList = New List(Of RootobjectOrder)()
        OrderList.Add(Bestellung)
        Return Nothing
    End Function
    ''' <summary>
    ''' Same lazy creation for TokenList; GetToken calls it once per successful token response.
    ''' </summary>
    Public Shared Function AddTokenList(Feedback As TokenObjekt)
        If TokenList Is Nothing Then TokenList = New List(Of TokenObjekt)()
        TokenList.Add(Feedback)
        Return Nothing
    End Function
#End Region


End Class
