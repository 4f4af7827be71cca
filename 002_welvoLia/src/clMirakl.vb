' Connects a seller account to the Mirakl marketplace API through RestSharp. CheckAPIKey tests a
' key against the account endpoint. CreateOwnFields writes two Truffaut value lists into the
' attribute tables, but only for the production URL. GetOrders pages through the order endpoint
' for one configured channel. The shared Schnittstelle and SchnittstellenType values pick that
' channel's row, whose URL and key columns drive the requests.
Imports HN.Markt.Mirakl
Imports HN.Markt.Mirakl.OrderGet
Imports Newtonsoft.Json
Imports RestSharp

Public Class clMirakl


    Public Shared Schnittstelle As String = "Mirakl"
    Public Shared SchnittstellenType As String = "MARKT"

    ''' <summary>
    ''' Returns True only when the account request answers 200 with a non-empty body. An empty body
    ''' or any other status gives False.
    ''' </summary>
    Public Shared Function CheckAPIKey(APIUrl As String, apikey As String)

        'https://sellerdocs.truffautmktplc.com/mirajl-connect/mmp/english/sellers/getting-started.html

        Dim client As RestClient = New RestClient(APIUrl)

        Dim request As RestRequest
        Dim response As RestResponse

        request = New RestRequest("api/account")

        request.AddHeader("content-type", "application/json")
        request.AddHeader("Accept", "application/json")
        ' The key is sent as is in the Authorization header, with no scheme prefix in front of it.
        request.AddHeader("Authorization", apikey)

        response = client.Execute(request)

        If response.Content <> "" Then

            Dim jsonObj As Object = JsonConvert.DeserializeObject(response.Content) 'Deserialisierung

            If response.StatusCode = Net.HttpStatusCode.OK Then

                Return True

            Else

                Return False

            End If

        Else

            Return False

        End If


    End Function

    Public Shared Function CreateOwnFields(dbString As String, APIURL As String, kSprache As String)

        ' Runs only for the Truffaut production host, matched exactly with or without a trailing
        ' slash. Any other URL leaves the database unchanged.
        If APIURL = "https://tru-prod.mirakl.net" Or APIURL = "https://tru-prod.mirakl.net/" Then

#Region " Befüllung der Attribut-Werte "

            ' Each attribute is updated if a row with its name already exists and created
            ' otherwise, so repeated calls refresh the value list instead of adding it again.
            Dim AnzahlKategorienVorhanden As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "  SELECT COUNT(*) FROM dbo.tAttributSprache WHERE cName = 'TruffautCategories|sylador'")

            If CInt(AnzahlKategorienVorhanden) > 0 Then

                ' Single quotes in the value list are doubled so the text stays inside the SQL
                ' string literal.
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.tAttributSprache SET cWertListe = '" & Replace(CStr(modMirakl.returnTruffautCategories), "'", "''") & "' WHERE  cName = 'TruffautCategories|sylador'")

            Else

                pelmeRa.JTL.spAddAttribut(dbString, "", "TruffautCategories|sylador", "sylador|Mirakl|Truffaut", "Die Kategorien des Marktplatzes Truffaut", 0, 5, 0, 0, modMirakl.returnTruffautCategories, 0)

            End If

            Dim AnzahlProduktTypVorhanden As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "  SELECT COUNT(*) FROM dbo.tAttributSprache WHERE cName = 'TruffautProductType|sylador'")

            If CInt(AnzahlProduktTypVorhanden) > 0 Then

                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.tAttributSprache SET cWertListe = '" & Replace(CStr(modMirakl.returnTruffautProductType), "'", "''") & "' WHERE  cName = 'TruffautProductType|sylador'")

            Else

                pelmeRa.JTL.spAddAttribut(dbString, "", "TruffautProductType|sylador", "sylador|Mirakl|Truffaut", "Die Produkttypen des Marktplatzes Truffaut", 0, 5, 0, 0, modMirakl.returnTruffautProductType, 0)

            End If

            ' Runs after both branches, so newly created and existing attributes end up with the
            ' same flags. The subquery expects exactly one row with that name.
            pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.tAttribut SET nIstFreifeld = 1, nAusgabeweg = 2, nIstStandard = 1 WHERE kAttribut = (SELECT kAttribut FROM dbo.tAttributSprache WHERE cName = 'TruffautCategories|sylador')")

            pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.tAttribut SET nIstFreifeld = 1, nAusgabeweg = 2, nIstStandard = 1 WHERE kAttribut = (SELECT kAttribut FROM dbo.tAttributSprache WHERE cName = 'TruffautProductType|sylador')")

#End Region

        End If

    End Function

    Public Shared Function GetOrders(KanalName As String, AbrufDatum As Date)


        ' Clearing first keeps orders from an earlier call out of this result. The null check
        ' covers a list that was never created.
        OrderGet.OrderList?.Clear()

        Dim KanalZeilen As New ArrayList

        ' The channel name is quote-escaped. Only the first matching row is used, and an empty
        ' result makes KanalZeilen(0) fail. Column 5 holds the base URL and column 4 the
        ' Authorization key.
        KanalZeilen = pelmeRa.Basis.dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & Replace(KanalName, "'", "''") & "' AND var1 = '" & Schnittstelle & "' AND var2 = '" & SchnittstellenType & "'")



        Dim client As RestClient = New RestClient(CStr(KanalZeilen(0)(5)))

        Dim request As RestRequest
        Dim response As RestResponse

        ' Mirakl returns the orders in pages; the following pages are added to the first one,
        ' which the import reads, until total_count orders have arrived.
        Dim offset As Integer = 0
        Do
            request = New RestRequest("api/orders")

            request.AddHeader("content-type", "application/json")
            request.AddHeader("Accept", "application/json")
            request.AddHeader("Authorization", KanalZeilen(0)(4))

            request.AddQueryParameter("start_date", AbrufDatum.ToString("yyyy-MM-dd'T'HH:mm:ss'Z'"))
            request.AddQueryParameter("customer_debited", True)
            request.AddQueryParameter("offset", offset)

            response = client.Execute(request)

            If response.Content <> "" Then

                Dim jsonObj As Object = JsonConvert.DeserializeObject(response.Content) 'Deserialisierung

                If response.StatusCode = Net.HttpStatusCode.OK Then

                    Dim deserializedResponse As Rootobject = JsonConvert.DeserializeObject(Of OrderGet.Rootobject)(response.Content)

                    If offset = 0 Then AddOrderListe(deserializedResponse) Else OrderGet.OrderList(0).orders.AddRange(deserializedResponse.orders)
                    ' Example: with total_count 250 and pages of 100, offset goes 0, 100, 200,
                    ' 250, and the loop then ends. An empty page also ends it, so a total_count
                    ' that is never reached cannot loop forever.
                    offset += deserializedResponse.orders.Count
                    If deserializedResponse.orders.Count > 0 AndAlso offset < deserializedResponse.total_count Then Continue Do

                    ' The status is returned as a string. Only 404 and 500 get their own codes,
                    ' and every other non-200 status gives 999.
                    Return "200"

                ElseIf response.StatusCode = Net.HttpStatusCode.NotFound Then

                    Return "404"

                ElseIf response.StatusCode = Net.HttpStatusCode.InternalServerError Then

                    Return "500"

                Else

                    Return "999"

                End If

            Else

                ' An empty body returns Boolean False instead of a status string, so callers
                ' receive different types.
                Return False

            End If
        Loop

    End Function

End Class
