Imports System.Data.SqlClient
Imports System.Text
Imports System.IO
Imports System.Globalization
Imports RestSharp
Imports Newtonsoft.Json

''' <summary>
''' Moves article data between the merchandise database and a remote marketplace hub over REST, and
''' keeps each article's sync state in the SYLADOR_tArtikel table. AddProduct creates the remote
''' product and stores the product hash it returns. UpdateProduct, AddProductDetails,
''' UpdateProductDetails and DeleteProduct all address the remote record by that stored hash, so
''' AddProduct has to succeed first. CheckArtikelCopys picks tracking rows whose last upload is old
''' enough and sends each one to UpdateProduct or DeleteProduct, depending on whether the article is
''' still linked to the shop. The row-reading helpers return each row as an object array inside an
''' ArrayList. SQLExport writes a CSV into the Downloads folder under a title, and JTLAmeise
''' launches an external tool that reads or writes a file at that same path.
''' </summary>
Public Class clAllgemein
    ''' <summary>
    ''' Records one marketplace order in SYLADOR_tBestellung. Every value goes into the statement as
    ''' a quoted literal, and the flag parameters (bBezahlt, bStorno and the others) are passed
    ''' through as text exactly as given.
    ''' </summary>
    Public Shared Function syladorBestellungEintragen(dbString As String, kShop As String, cSchnittstelle As String, cWawiBestellung As String, cMarktplatzBestellung As String, dOrderDate As Date, fSummeBrutto As Decimal, cArt As String, bBezahlt As String, cStatus As String, bStorno As String, bErledigt As String, bStatistik As String, cKdNrMarktplatz As String, bTracking As String)
        Dim InsertCMD As String

        ' The order date is written in the sortable pattern yyyy-MM-ddTHH:mm:ss. Replace turns the
        ' Decimal into text under the current culture first, so under a German culture 12,50
        ' becomes 12.50 and is read by SQL as a decimal number.
        InsertCMD = "INSERT INTO dbo.SYLADOR_tBestellung
        (kShop, cSchnittstelle, cWawiBestellung, cMarktplatzBestellung, dOrderDate, fSummeBrutto, cArt, bBezahlt, cStatus, bStorno, bErledigt, bStatistik, cKdNrMarktplatz, bTracking)
        VALUES
        ('" & SqlText(kShop) & "', '" & SqlText(cSchnittstelle) & "', '" & SqlText(cWawiBestellung) & "', '" & SqlText(cMarktplatzBestellung) & "', '" & dOrderDate.ToString("s") & "', '" & Replace(fSummeBrutto, ",", ".") & "', '" & SqlText(cArt) & "', '" & SqlText(bBezahlt) & "', '" & SqlText(cStatus) & "', '" & SqlText(bStorno) & "', '" & SqlText(bErledigt) & "', '" & SqlText(bStatistik) & "', '" & SqlText(cKdNrMarktplatz) & "', '" & SqlText(bTracking) & "')
        "

        ' The statement runs through the same helper that other code here uses for lookups. The
        ' method returns Nothing, so a caller learns of a failure only if the helper throws.
        pelmeRa.Basis.dbAbfrageEinfach(dbString, InsertCMD)
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects one article's data with one query per field, works out the gross price and stock,
    ''' makes sure a tracking row exists, and then posts the product to the hub. Every path through
    ''' the API call returns True, and the result is recorded in the tracking row's cAction, cStatus
    ''' and cError. If the tax rate or price lookup gives text that CDbl cannot read, the exception
    ''' reaches the caller before any request is sent.
    ''' </summary>
    Public Shared Function AddProduct(cSchnittstellenNameURL As String, apikey As String, kArtikel As String, kSprache As String, kShop As String, kKundenGruppe As String, kFirma As String)

        Dim kStueckliste As String
        ' The CASE turns a NULL bill-of-materials key into an empty string, so the tracking-row
        ' insert below receives '' and not NULL.
        kStueckliste = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN kStueckliste IS NULL THEN '' ELSE kStueckliste END FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim cArtNr As String
        cArtNr = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cArtNr FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim cBarcode As String
        cBarcode = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cBarcode IS NULL THEN '' ELSE cBarcode END FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim cISBN As String
        cISBN = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cISBN IS NULL THEN '' ELSE cISBN END FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim cBezeichnung As String
        ' Name and description are read only for the requested language and for the platform row
        ' with kPlattform 1.
        cBezeichnung = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cName FROM dbo.tArtikelBeschreibung WHERE kArtikel = '" & SqlText(kArtikel) & "' AND kSprache = '" & SqlText(kSprache) & "' AND kPlattform = '1'")

        Dim cBeschreibung As String
        cBeschreibung = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cBeschreibung IS NULL THEN '' ELSE cBeschreibung END FROM dbo.tArtikelBeschreibung WHERE kArtikel = '" & SqlText(kArtikel) & "' AND kSprache = '" & SqlText(kSprache) & "'  AND kPlattform = '1'")

        Dim fVerfügbarerLagerbestand As String
        ' ISNULL gives 0.0 when the stock column is NULL. When there is no stock row at all, the
        ' result is checked against the empty string below.
        fVerfügbarerLagerbestand = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT ISNULL(dbo.tlagerbestand.fVerfuegbar, 0.0) AS fVerfuegbar FROM dbo.tLagerbestand WHERE dbo.tLagerbestand.kArtikel = '" & SqlText(kArtikel) & "'")

        Dim kSteuerklasse As String
        kSteuerklasse = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kSteuerklasse FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim fNettoPreis As String
        ' The net price is looked up in three steps: first a shop-specific price; if that is
        ' empty, the customer-group price for a quantity of at most 1; if that is empty too, the
        ' article's own fVKNetto.
        fNettoPreis = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT fNettoPreis FROM dbo.tPreisDetail JOIN dbo.tPreis ON tPreisDetail.kPreis = tPreis.kPreis WHERE tPreis.kShop = '" & SqlText(kShop) & "' AND kArtikel = '" & SqlText(kArtikel) & "'")

        If fNettoPreis = "" Then
            fNettoPreis = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT fNettoPreis FROM dbo.tPreisDetail JOIN dbo.tPreis ON tPreisDetail.kPreis = tPreis.kPreis WHERE tPreis.kKundenGruppe = '" & SqlText(kKundenGruppe) & "' AND kArtikel = '" & SqlText(kArtikel) & "' AND tPreisDetail.nAnzahlAb <= '1'")
            If fNettoPreis = "" Then
                fNettoPreis = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT fVKNetto FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")
            End If
        End If


        Dim fUStSatz As String
        ' The tax rate depends on both the article's tax class and the company, so the same
        ' article can be taxed differently for different kFirma values.
        fUStSatz = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT fSteuersatz FROM dbo.tSteuercache WHERE dbo.tSteuercache.kSteuerklasse = '" & SqlText(kSteuerklasse) & "' AND dbo.tSteuercache.kFirma = '" & SqlText(kFirma) & "'")

        Dim VkBrutto As Double = 0

        ' CDbl reads the text under the current culture, so the decimal separator that comes back
        ' from the lookup has to match that culture.
        Dim UStSatz As Double = CDbl(fUStSatz)
        Dim UStFaktor As Double = UStSatz / 100

        ' Gross equals net plus net times rate/100. Example: net 10 at rate 19 gives 10 × 0.19 +
        ' 10 = 11.9.
        VkBrutto = (CDbl(fNettoPreis) * UStFaktor) + CDbl(fNettoPreis)

        Dim newProductPrice As String
        ' Assigning the Double to a String formats it under the current culture, so 11.9 can
        ' become "11,9" here. The comma is replaced with a point before the value is sent.
        newProductPrice = VkBrutto

        ' Empty stock text counts as 0. Any other value is parsed as a Double and rounded by CInt
        ' using banker's rounding, so 2.5 becomes 2 and 3.5 becomes 4.
        Dim ConvertFVerfügbarerBestand As Integer = CInt(If(fVerfügbarerLagerbestand = "", 0, Convert.ToDouble(fVerfügbarerLagerbestand)))
        Dim NewProductVerfügbarerBestand As Integer

        ' This compares strings as text, not numbers. A value starting with "-", such as "-3",
        ' sorts before "0,00000", so the stock sent stays at the Integer default of 0. Positive
        ' values like "12" take the Else branch.
        If fVerfügbarerLagerbestand < "0,00000" Then

        Else
            ' The formatted text is turned straight back into an Integer on assignment, so the
            ' stock parameter receives the whole-number stock. The format only affects the
            ' intermediate text.
            NewProductVerfügbarerBestand = ConvertFVerfügbarerBestand.ToString("0,00")
        End If

        Dim newProductID As Integer
        ' Every product is sent with category_id 1.
        newProductID = 1

        '=================== add product to db table

        If pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT * FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'") Is "" Then
            ' The insert is the only statement in the branch of the existence check above. An
            ' article that already has a tracking row keeps it as it is, and only the API call
            ' follows. The new row starts with cAction 'AddProduct' and cStatus 'Planed'. The
            ' article number fills cArtNr, cMarktplatzArtNr and cArtikelnummerHash. CInt throws if
            ' kArtikel or kShop is not numeric.
            pelmeRa.Basis.dbAbfrageEinfach(dbString, "INSERT INTO dbo.SYLADOR_tArtikel (kWawiArtikel, kStücklisteID, cArtNr, cEAN, cMarktplatzArtNr, kShop, cType, cAction, cStatus, kBestand, fMarktplatzPreis, cCondition, cArtikelnummerHash) VALUES ('" & CInt(kArtikel) & "', '" & SqlText(kStueckliste) & "', '" & SqlText(cArtNr) & "', '" & SqlText(cBarcode) & "', '" & SqlText(cArtNr) & "', '" & CInt(kShop) & "', 'Artikel', 'AddProduct', 'Planed', '" & SqlText(fVerfügbarerLagerbestand) & "', '" & SqlText(newProductPrice) & "', 'NEW', '" & SqlText(cArtNr) & "')")
        Else

        End If


        '=================== api aufruf

        Dim client As New RestClient(String.Format(My.Settings.MarktplatzHubUrl, cSchnittstellenNameURL))
        ' The base URL comes from the MarktplatzHubUrl setting, with cSchnittstellenNameURL filled
        ' into its {0} placeholder. With POST, RestSharp sends the parameters added below as form
        ' fields.
        Dim request As New RestRequest("api/v1/products", Method.POST)

        request.AddParameter("name", cBezeichnung)
        ' The price goes out with a decimal point whatever the local culture, for example "11,9"
        ' becomes "11.9".
        request.AddParameter("price", newProductPrice.Replace(",", "."))
        request.AddParameter("sku", cArtNr)
        ' The tax is sent as a percentage value, such as 19, not as the factor 0.19.
        request.AddParameter("tax", UStSatz)
        request.AddParameter("apikey", apikey)
        request.AddParameter("description", cBeschreibung)
        request.AddParameter("category_id", newProductID)
        request.AddParameter("barcode", cBarcode)
        request.AddParameter("isbn", cISBN)
        request.AddParameter("stock", NewProductVerfügbarerBestand)
        request.AddParameter("condition", "NEW")

        ' RestSharp's Execute does not throw on HTTP or network errors. A failed call usually
        ' leaves Content empty, which leads to the Else branch at the end.
        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then
            ' Without a target type, the JSON becomes a dynamic token. Its "message" member is
            ' read through late binding and compared as text.
            Dim erg = JsonConvert.DeserializeObject(response.Content)

            ' Only this exact message counts as a successful creation. Any other message is stored
            ' as an error.
            If erg("message") = "Product was Created" Then

                ' The producthash returned by the hub is stored here. The update, details and
                ' delete methods later use it to address this product remotely, so if it is
                ' missing, those requests go to an empty path segment.
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cAction = 'Nothing', cStatus = 'Uploaded', dLetzterUpload = '" & Date.Now.ToString("s") & "', cProductHash = '" & SqlText(erg("producthash")) & "' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")
                ' Setting cInet to 'N' and nAktion to '0' takes the article out of
                ' kShopArtikelArrayList, which selects only rows with cInet 'Y' and nAktion not
                ' '0'. It stays out until something flags it again.
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.tArtikelShop SET cInet = 'N', nAktion = '0' WHERE kArtikel = '" & SqlText(kArtikel) & "' AND kShop = '" & SqlText(kShop) & "'")

                Return True
            Else

                ' The hub's message is stored with single quotes doubled, so it can sit inside the
                ' SQL literal.
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cAction = 'Error', cStatus = 'Fehlerhafte Daten', cError = '" & CStr(erg("message")).Replace("'", "''") & "' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")
                Return True
            End If
        Else

            ' An empty response means no usable answer came back. The row is marked 'Fehlerhaft'
            ' with a fixed message and still returns True.
            pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cAction = 'Error', cStatus = 'Fehlerhaft', cError = 'Artikel Upload konnte nicht durchgeführt werden' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")
            Return True

        End If


    End Function

    ''' <summary>
    ''' Sends the extended article data (parent article, bill of materials, colour and size
    ''' attributes, customs code, weight, origin, packing unit) for a product that already has a
    ''' hash. It reads the whole tArtikel row and picks fields by column position. Those positions
    ''' depend on the column order of tArtikel, and if no row exists, the index access throws.
    ''' </summary>
    Public Shared Function AddProductDetails(cSchnittstellenNameURL As String, apikey As String, kArtikel As String, kSprache As String, kShop As String, kKundenGruppe As String, kFirma As String)

        '=================== Suche Artikeldetails

        Dim productDetailsArrayList As New ArrayList
        productDetailsArrayList = pelmeRa.Basis.dbArrayList(dbString, "SELECT * FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim cArtNr As String
        ' The value in column 45 of the article row is used as another article key, and that
        ' article's cArtNr is sent as cVaterArtikelNummer.
        cArtNr = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cArtNr FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(productDetailsArrayList(0)(45)) & "'")

        Dim hn_color_kARTIKELAttribut As String
        ' The attribute is found by its language name 'hn_color'. The subquery must return at most
        ' one kAttribut, otherwise SQL Server raises an error.
        hn_color_kARTIKELAttribut = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kArtikelAttribut FROM dbo.tArtikelAttribut WHERE kArtikel = '" & SqlText(kArtikel) & "' AND kAttribut = (SELECT kAttribut FROM dbo.tAttributSprache WHERE cName = 'hn_color' )")

        Dim hn_size_kARTIKELAttribut As String
        hn_size_kARTIKELAttribut = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kArtikelAttribut FROM dbo.tArtikelAttribut WHERE kArtikel = '" & SqlText(kArtikel) & "' AND kAttribut = (SELECT kAttribut FROM dbo.tAttributSprache WHERE cName = 'hn_size' )")

        Dim hn_color As String
        ' The attribute's text value is read through the kArtikelAttribut found above. An article
        ' without the attribute gives an empty key, and so no value.
        hn_color = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cWertVarchar FROM dbo.tArtikelAttributSprache WHERE kArtikelAttribut = '" & SqlText(hn_color_kARTIKELAttribut) & "'")

        Dim hn_size As String
        hn_size = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cWertVarchar FROM dbo.tArtikelAttributSprache WHERE kArtikelAttribut = '" & SqlText(hn_size_kARTIKELAttribut) & "'")

        Dim cArtikelnummerHash As String
        ' This is the hash stored by AddProduct. If AddProduct never succeeded, it is empty or
        ' NULL and the details are sent without a usable hash.
        cArtikelnummerHash = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cProductHash FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")

        '=================== api call

        Dim client As New RestClient(String.Format(My.Settings.MarktplatzHubUrl, cSchnittstellenNameURL))
        Dim request As New RestRequest("api/v1/productdetails", Method.POST)

        request.AddParameter("producthash", cArtikelnummerHash)
        request.AddParameter("cVaterArtikel", productDetailsArrayList(0)(46))
        request.AddParameter("cStueckliste", productDetailsArrayList(0)(49))
        request.AddParameter("cVaterArtikelNummer", cArtNr)
        request.AddParameter("cVariante", hn_size)
        request.AddParameter("cColor", hn_color)
        request.AddParameter("cTaricCode", productDetailsArrayList(0)(30))
        request.AddParameter("fGewicht", productDetailsArrayList(0)(37))
        request.AddParameter("cHerkunftsland", productDetailsArrayList(0)(31))
        ' Columns 26, 30, 31, 37, 46 and 49 are passed as they come from the row, so NULL columns
        ' reach RestSharp as DBNull values.
        request.AddParameter("nVPE", productDetailsArrayList(0)(26))

        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then
            Dim erg = JsonConvert.DeserializeObject(response.Content)

            ' Only this exact message counts as success.
            If erg("message") = "Productdetails insert" Then

                ' Success also clears cError, so an earlier failure message does not remain.
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cAction = 'Nothing', cStatus = 'Uploaded', cError = '', dLetzterUpload = '" & Date.Now.ToString("s") & "' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")

                Return True
            Else
                ' On failure only cStatus and cError change. cAction keeps its current value,
                ' unlike AddProduct, which sets it to 'Error'.
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cStatus = 'Fehlerhafte Daten', cError = '" & CStr(erg("message")).Replace("'", "''") & "' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")
                Return True
            End If
        Else

            pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cStatus = 'Fehlerhaft', cError = 'Artikeldetails Update konnte nicht durchgeführt werden' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")
            Return True

        End If

    End Function


    ''' <summary>
    ''' Does the same price, stock and text derivation as AddProduct, writes those values into the
    ''' tracking row, and then PATCHes the remote product addressed by its stored hash. All paths
    ''' return True, and the outcome is kept in the tracking row.
    ''' </summary>
    Public Shared Function UpdateProduct(cSchnittstellenNameURL As String, apikey As String, kArtikel As String, kSprache As String, kShop As String, kKundenGruppe As String, kFirma As String)

        '=================== Suche Artikeldetails

        Dim kStueckliste As String
        ' Reads the same fields as AddProduct, in the same way. Any change to the lookup rules
        ' needs to be made in both methods to keep created and updated products consistent.
        kStueckliste = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN kStueckliste IS NULL THEN '' ELSE kStueckliste END FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim cArtNr As String
        cArtNr = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cArtNr FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim cBarcode As String
        cBarcode = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cBarcode IS NULL THEN '' ELSE cBarcode END FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim cISBN As String
        cISBN = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cISBN IS NULL THEN '' ELSE cISBN END FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim cBezeichnung As String
        cBezeichnung = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cName FROM dbo.tArtikelBeschreibung WHERE kArtikel = '" & SqlText(kArtikel) & "' AND kSprache = '" & SqlText(kSprache) & "' AND kPlattform = '1'")

        Dim cBeschreibung As String
        cBeschreibung = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cBeschreibung IS NULL THEN '' ELSE cBeschreibung END FROM dbo.tArtikelBeschreibung WHERE kArtikel = '" & SqlText(kArtikel) & "' AND kSprache = '" & SqlText(kSprache) & "'  AND kPlattform = '1'")

        Dim fVerfügbarerLagerbestand As String
        fVerfügbarerLagerbestand = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT ISNULL(dbo.tlagerbestand.fVerfuegbar, 0.0) AS fVerfuegbar FROM dbo.tLagerbestand WHERE dbo.tLagerbestand.kArtikel = '" & SqlText(kArtikel) & "'")

        Dim kSteuerklasse As String
        kSteuerklasse = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kSteuerklasse FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim fNettoPreis As String
        ' Same fallback chain as AddProduct: shop price, then customer-group price for quantity at
        ' most 1, then fVKNetto.
        fNettoPreis = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT fNettoPreis FROM dbo.tPreisDetail JOIN dbo.tPreis ON tPreisDetail.kPreis = tPreis.kPreis WHERE tPreis.kShop = '" & SqlText(kShop) & "' AND kArtikel = '" & SqlText(kArtikel) & "'")

        If fNettoPreis = "" Then
            fNettoPreis = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT fNettoPreis FROM dbo.tPreisDetail JOIN dbo.tPreis ON tPreisDetail.kPreis = tPreis.kPreis WHERE tPreis.kKundenGruppe = '" & SqlText(kKundenGruppe) & "' AND kArtikel = '" & SqlText(kArtikel) & "' AND tPreisDetail.nAnzahlAb <= '1'")
            If fNettoPreis = "" Then
                fNettoPreis = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT fVKNetto FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")
            End If
        End If


        Dim fUStSatz As String
        fUStSatz = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT fSteuersatz FROM dbo.tSteuercache WHERE dbo.tSteuercache.kSteuerklasse = '" & SqlText(kSteuerklasse) & "' AND dbo.tSteuercache.kFirma = '" & SqlText(kFirma) & "'")

        Dim VkBrutto As Double = 0

        Dim UStSatz As Double = CDbl(fUStSatz)
        Dim UStFaktor As Double = UStSatz / 100

        ' Example: net 20 at rate 7 gives 20 × 0.07 + 20 = 21.4.
        VkBrutto = (CDbl(fNettoPreis) * UStFaktor) + CDbl(fNettoPreis)


        Dim newProductPrice As String
        newProductPrice = VkBrutto

        Dim ConvertFVerfügbarerBestand As Integer = CInt(If(fVerfügbarerLagerbestand = "", 0, Convert.ToDouble(fVerfügbarerLagerbestand)))
        Dim NewProductVerfügbarerBestand As Integer

        ' Text comparison as in AddProduct. Stock text that starts with "-" leaves the stock sent
        ' as 0.
        If fVerfügbarerLagerbestand < "0,00000" Then

        Else
            NewProductVerfügbarerBestand = ConvertFVerfügbarerBestand.ToString("0,00")
        End If


        Dim newProductID As Integer
        newProductID = 1


        '=================== update product to db table

        pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cArtNr = '" & SqlText(cArtNr) & "', cEAN = '" & SqlText(cBarcode) & "', cMarktplatzArtNr = '" & SqlText(cArtNr) & "', cAction = 'UpdateProduct', kBestand = '" & SqlText(fVerfügbarerLagerbestand) & "', fMarktplatzPreis = '" & SqlText(newProductPrice) & "' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")

        ' The hash is read after the tracking row is written. That update does not touch
        ' cProductHash, so the value from AddProduct is used.
        Dim cArtikelnummerHash As String
        cArtikelnummerHash = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cProductHash FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")


        '=================== api call

        Dim client As New RestClient(String.Format(My.Settings.MarktplatzHubUrl, cSchnittstellenNameURL))
        ' The product is addressed by its hash in the URL path, and PATCH sends only the fields
        ' listed below.
        Dim request As New RestRequest("api/v1/products/" & cArtikelnummerHash, Method.PATCH)

        request.AddParameter("name", cBezeichnung)
        request.AddParameter("price", newProductPrice.Replace(",", "."))
        request.AddParameter("sku", cArtNr)
        request.AddParameter("tax", UStSatz)
        request.AddParameter("apikey", apikey)
        request.AddParameter("description", cBeschreibung)
        request.AddParameter("category_id", newProductID)
        request.AddParameter("barcode", cBarcode)
        request.AddParameter("isbn", cISBN)
        request.AddParameter("stock", NewProductVerfügbarerBestand)
        request.AddParameter("condition", "NEW")

        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then
            Dim erg = JsonConvert.DeserializeObject(response.Content)

            ' Only this exact message counts as a successful update.
            If erg("message") = "Product updated successfully" Then

                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cAction = 'Nothing', cStatus = 'Uploaded', cError = '', dLetzterUpload = '" & Date.Now.ToString("s") & "' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")
                ' Like AddProduct, a successful update clears the shop flags so the article leaves
                ' the selection of kShopArtikelArrayList.
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.tArtikelShop SET cInet = 'N', nAktion = '0' WHERE kArtikel = '" & SqlText(kArtikel) & "' AND kShop = '" & SqlText(kShop) & "'")

                Return True
            Else
                ' cAction keeps the 'UpdateProduct' value written before the call, so the row
                ' still shows which operation failed.
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cStatus = 'Fehlerhafte Daten', cError = '" & CStr(erg("message")).Replace("'", "''") & "' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")

                Return True
            End If
        Else

            ' dLetzterUpload is left unchanged here, so CheckArtikelCopys selects this row again
            ' on its next run.
            pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cStatus = 'Fehlerhaft', cError = 'Artikel Update konnte nicht durchgeführt werden' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")

            Return True

        End If


    End Function
    ''' <summary>
    ''' Same data as AddProductDetails, sent as a PATCH to the details record named by the product
    ''' hash. Any non-success message from the hub leads to a fresh AddProductDetails call, so
    ''' details that do not exist remotely yet get created.
    ''' </summary>
    Public Shared Function UpdateProductDetails(cSchnittstellenNameURL As String, apikey As String, kArtikel As String, kSprache As String, kShop As String, kKundenGruppe As String, kFirma As String)

        '=================== Suche Artikeldetails

        Dim productDetailsArrayList As New ArrayList
        productDetailsArrayList = pelmeRa.Basis.dbArrayList(dbString, "SELECT * FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(kArtikel) & "'")

        Dim cArtNr As String
        ' Column 45 of the article row is again used as the article key for the parent article
        ' number.
        cArtNr = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cArtNr FROM dbo.tArtikel WHERE kArtikel = '" & SqlText(productDetailsArrayList(0)(45)) & "'")

        Dim hn_color_kARTIKELAttribut As String
        hn_color_kARTIKELAttribut = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kArtikelAttribut FROM dbo.tArtikelAttribut WHERE kArtikel = '" & SqlText(kArtikel) & "' AND kAttribut = (SELECT kAttribut FROM dbo.tAttributSprache WHERE cName = 'hn_color' )")

        Dim hn_size_kARTIKELAttribut As String
        hn_size_kARTIKELAttribut = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kArtikelAttribut FROM dbo.tArtikelAttribut WHERE kArtikel = '" & SqlText(kArtikel) & "' AND kAttribut = (SELECT kAttribut FROM dbo.tAttributSprache WHERE cName = 'hn_size' )")

        Dim hn_color As String
        hn_color = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cWertVarchar FROM dbo.tArtikelAttributSprache WHERE kArtikelAttribut = '" & SqlText(hn_color_kARTIKELAttribut) & "'")

        Dim hn_size As String
        hn_size = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cWertVarchar FROM dbo.tArtikelAttributSprache WHERE kArtikelAttribut = '" & SqlText(hn_size_kARTIKELAttribut) & "'")

        Dim cArtikelnummerHash As String
        cArtikelnummerHash = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cProductHash FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")

        '=================== api call

        Dim client As New RestClient(String.Format(My.Settings.MarktplatzHubUrl, cSchnittstellenNameURL))
        ' The hash appears both in the path and as the producthash field.
        Dim request As New RestRequest("api/v1/productdetails/" & cArtikelnummerHash, Method.PATCH)

        request.AddParameter("producthash", cArtikelnummerHash)
        request.AddParameter("cVaterArtikel", productDetailsArrayList(0)(46))
        request.AddParameter("cStueckliste", productDetailsArrayList(0)(49))
        request.AddParameter("cVaterArtikelNummer", cArtNr)
        request.AddParameter("cVariante", hn_size)
        request.AddParameter("cColor", hn_color)
        request.AddParameter("cTaricCode", productDetailsArrayList(0)(30))
        request.AddParameter("fGewicht", productDetailsArrayList(0)(37))
        request.AddParameter("cHerkunftsland", productDetailsArrayList(0)(31))
        request.AddParameter("nVPE", productDetailsArrayList(0)(26))

        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then
            Dim erg = JsonConvert.DeserializeObject(response.Content)

            ' Only this exact message counts as a successful update.
            If erg("message") = "Productdetails updated successfully" Then

                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cAction = 'Nothing', cStatus = 'Uploaded', cError = '', dLetzterUpload = '" & Date.Now.ToString("s") & "' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")

                Return True
            Else
                ' The status of this article then depends on the outcome of AddProductDetails.
                ' This method returns True either way.
                AddProductDetails(cSchnittstellenNameURL, apikey, kArtikel, kSprache, kShop, kKundenGruppe, kFirma)
                Return True
            End If
        Else
            ' Only an empty response is recorded here. Every other non-success case goes through
            ' the fallback above.
            pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cStatus = 'Fehlerhaft', cError = 'Artikeldetails Update konnte nicht durchgeführt werden' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")
            Return True

        End If

    End Function


    ''' <summary>
    ''' Removes a product and its details from the hub, and removes the local tracking row when the
    ''' hub confirms the deletion or no longer knows the product.
    ''' </summary>
    Public Shared Function DeleteProduct(cSchnittstellenNameURL As String, kArtikel As String)


        '=================== api call

        Dim cArtikelnummerHash As String
        ' CInt requires a numeric kArtikel and throws otherwise, before any request is sent.
        cArtikelnummerHash = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cProductHash FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & CInt(kArtikel) & "'")

        Dim client As New RestClient(String.Format(My.Settings.MarktplatzHubUrl, cSchnittstellenNameURL))
        Dim request As New RestRequest("api/v1/products/" & cArtikelnummerHash, Method.DELETE)
        Dim request2 As New RestRequest("api/v1/productdetails/" & cArtikelnummerHash, Method.DELETE)

        ' The details are deleted before the product. The details response is not checked, so only
        ' the product response decides what happens locally.
        Dim response2 As RestResponse = client.Execute(request2)
        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then
            Dim erg = JsonConvert.DeserializeObject(response.Content)

            ' After a confirmed deletion the tracking row is removed, so later runs of
            ' CheckArtikelCopys no longer see this article.
            If erg("message") = "Product deleted successfully" Then

                pelmeRa.Basis.dbUpdate(dbString, "DELETE FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & CInt(kArtikel) & "'")

                Return True
            ElseIf erg("message") = "Product was not found" Then

                pelmeRa.Basis.dbUpdate(dbString, "DELETE FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & CInt(kArtikel) & "'")

                Return True
            Else

                ' Any other message keeps the row and records the error, so the delete is tried
                ' again when the row is next selected.
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cStatus = 'Fehlerhafte Daten', cError = '" & CStr(erg("message")).Replace("'", "''") & "' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")
                Return True

            End If
        Else
            pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cStatus = 'Fehlerhaft', cError = 'Product delete ist fehlgeschlagen' WHERE kWawiArtikel = '" & SqlText(kArtikel) & "'")

            Return True
        End If


    End Function

    ''' <summary>
    ''' Has no body, so a call returns Nothing.
    ''' </summary>
    Public Shared Function GetProduct(kArtikel As String)

    End Function

    ''' <summary>
    ''' Goes through up to AbgleichMenge tracking rows of one shop whose last upload is at least one
    ''' hour old. For each row it calls UpdateProduct if the article is still linked to the shop in
    ''' tArtikelShop, and DeleteProduct if not. Successful updates set dLetzterUpload, so those rows
    ''' are not selected again for an hour. Failed ones keep their old date and come back on the
    ''' next run.
    ''' </summary>
    Public Shared Function CheckArtikelCopys(cSchnittstellenNameURL As String, apikey As String, kSprache As String, kShop As String, kKundenGruppe As String, kFirma As String, AbgleichMenge As String)

        ' The cutoff is the current time minus one hour. Rows with a NULL dLetzterUpload never
        ' match the <= comparison, so articles that were never uploaded are not selected.
        Dim CheckDatum As DateTime = Now.AddHours(-1)

        Dim strselect As String
        strselect = "SELECT TOP (@AbgleichMenge) * FROM dbo.SYLADOR_tArtikel WHERE kShop = @kShop AND dLetzterUpload <= @CheckDatum"
        Try
            '------------------------------------------------------------------------------
            ' Connection Object erstellen, SELECT-Befehl angeben,
            ' Connection-Object, Command-Object öffnen
            '------------------------------------------------------------------------------
            Using cn As New SqlConnection(dbString)
                Dim cmdSel As New SqlCommand(strselect, cn)
                ' TOP takes the number as a parameter. CInt throws for non-numeric text, and the
                ' Catch below handles that.
                cmdSel.Parameters.AddWithValue("@AbgleichMenge", CInt(AbgleichMenge))
                cmdSel.Parameters.AddWithValue("@kShop", kShop)
                cmdSel.Parameters.AddWithValue("@CheckDatum", CheckDatum)
                cn.Open()
                '------------------------------------------------------------------------------
                ' DataReader anlegen und füllen
                '------------------------------------------------------------------------------
                Dim dr As SqlDataReader
                dr = cmdSel.ExecuteReader()
                Do While dr.Read()
                    '------------------------------------------------------------------------------
                    ' Daten holen
                    '------------------------------------------------------------------------------
                    If dr.HasRows Then
                        ' The article counts as still listed if the shop link query returns
                        ' anything other than an empty string.
                        If pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT TOP 1 * FROM dbo.tArtikelShop WHERE kArtikel = '" & SqlText(dr("kWawiArtikel")) & "' AND kShop = '" & SqlText(kShop) & "'") IsNot "" Then
                            ' The reader's value is passed to UpdateProduct's String parameter,
                            ' which converts it to text.
                            UpdateProduct(cSchnittstellenNameURL, apikey, dr("kWawiArtikel"), kSprache, kShop, kKundenGruppe, kFirma)
                        Else
                            ' Articles no longer linked to the shop are removed from the hub and,
                            ' on success, from the tracking table.
                            DeleteProduct(cSchnittstellenNameURL, dr("kWawiArtikel"))
                        End If
                    End If
                Loop
                '------------------------------------------------------------------------------
                ' Datenbankverbindung trennen
                '------------------------------------------------------------------------------
                cn.Close()
            End Using
            '------------------------------------------------------------------------------
            ' Fehlermeldungen ausgeben, alle Objekte werden durch Using automatisch geschlossen
            '------------------------------------------------------------------------------
        Catch ex As Exception
            ' Any exception, including one thrown by UpdateProduct or DeleteProduct, ends the
            ' loop. Rows not yet processed are left for the next run, and the method returns
            ' Nothing.
            Console.WriteLine(ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Returns True when a tracking row with a stored product hash exists, meaning a creation
    ''' succeeded. Callers can use this to choose between creating and updating.
    ''' </summary>
    Public Shared Function CheckProductCopy(kArtikel As String)

        If pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT * FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & SqlText(kArtikel) & "' AND cProductHash IS NOT NULL") <> "" Then

            Return True

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns every tArtikelShop row of one shop joined with vStandardArtikel. Each row is an
    ''' Object array in select column order. Because of the LEFT JOIN, shop rows without a matching
    ''' view row still appear, with DBNull in the view columns. On any error it prints the message
    ''' and returns False, so callers must check the type before using the result as an ArrayList.
    ''' </summary>
    Public Shared Function kShopArtikelArrayListTDEU(dbString As String, kShop As String)
        '------------------------------------------------------------------------------
        ' ArrayList anlegen
        '------------------------------------------------------------------------------
        Dim arrReturn As New ArrayList()
        '------------------------------------------------------------------------------
        ' SELECT-Befehl definieren
        '------------------------------------------------------------------------------
        Dim strselect As String
        strselect = "SELECT * FROM dbo.tArtikelShop LEFT JOIN dbo.vStandardArtikel ON vStandardArtikel.kArtikel = tArtikelShop.kArtikel WHERE tArtikelShop.kShop = @kShop"
        Try
            '------------------------------------------------------------------------------
            ' Connection Object erstellen, SELECT-Befehl angeben,
            ' Connection-Object, Command-Object öffnen
            '------------------------------------------------------------------------------
            Using cn As New SqlConnection(dbString)
                Dim cmdSel As New SqlCommand(strselect, cn)
                cmdSel.Parameters.AddWithValue("@kShop", kShop)
                cn.Open()
                '------------------------------------------------------------------------------
                ' DataReader anlegen und füllen
                '------------------------------------------------------------------------------
                Dim dr As SqlDataReader
                dr = cmdSel.ExecuteReader()
                Do While dr.Read()
                    '------------------------------------------------------------------------------
                    ' Daten holen
                    '------------------------------------------------------------------------------
                    If dr.HasRows Then
                        ' The array bound is FieldCount - 1, so the array holds exactly FieldCount
                        ' values, which GetValues fills in column order.
                        Dim objFields(dr.FieldCount - 1) As Object
                        dr.GetValues(objFields)
                        arrReturn.Add(objFields)
                    End If
                Loop
                '------------------------------------------------------------------------------
                ' Datenbankverbindung trennen
                '------------------------------------------------------------------------------
                cn.Close()
                ' Returning inside Using still disposes the connection when the method exits.
                Return arrReturn
            End Using
            '------------------------------------------------------------------------------
            ' Fehlermeldungen ausgeben, alle Objekte werden durch Using automatisch geschlossen
            '------------------------------------------------------------------------------
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns up to TOPMenge shop articles that are marked for upload: cInet 'Y', a non-empty
    ''' barcode, a gross price above 0.01 and nAktion not '0'. Rows with a NULL barcode drop out
    ''' too, because the comparison with '' is not true for NULL. There is no ORDER BY, so which
    ''' rows fill the limit is not defined.
    ''' </summary>
    Public Shared Function kShopArtikelArrayList(dbString As String, TOPMenge As String, kShop As String)
        '------------------------------------------------------------------------------
        ' ArrayList anlegen
        '------------------------------------------------------------------------------
        Dim arrReturn As New ArrayList()
        '------------------------------------------------------------------------------
        ' SELECT-Befehl definieren
        '------------------------------------------------------------------------------
        Dim strselect As String
        ' AddProduct and UpdateProduct set cInet to 'N' and nAktion to '0' on success, and this
        ' filter relies on that so the same articles are not picked again.
        strselect = "SELECT TOP (@TOPMenge) * FROM dbo.tArtikelShop 
                                    LEFT JOIN dbo.vStandardArtikel ON vStandardArtikel.kArtikel = tArtikelShop.kArtikel 
                                    WHERE tArtikelShop.kShop = @kShop 
                                    AND tArtikelShop.cInet = 'Y' AND cBarcode != ''
                                    AND fVKbrutto > '0.01'
                                    AND nAktion != '0'"
        Try
            '------------------------------------------------------------------------------
            ' Connection Object erstellen, SELECT-Befehl angeben,
            ' Connection-Object, Command-Object öffnen
            '------------------------------------------------------------------------------
            Using cn As New SqlConnection(dbString)
                Dim cmdSel As New SqlCommand(strselect, cn)
                ' Example: TOPMenge "50" limits the result to at most 50 rows. Non-numeric text
                ' makes CInt throw, and the method then returns False.
                cmdSel.Parameters.AddWithValue("@TOPMenge", CInt(TOPMenge))
                cmdSel.Parameters.AddWithValue("@kShop", kShop)
                cn.Open()
                '------------------------------------------------------------------------------
                ' DataReader anlegen und füllen
                '------------------------------------------------------------------------------
                Dim dr As SqlDataReader
                dr = cmdSel.ExecuteReader()
                Do While dr.Read()
                    '------------------------------------------------------------------------------
                    ' Daten holen
                    '------------------------------------------------------------------------------
                    If dr.HasRows Then
                        Dim objFields(dr.FieldCount - 1) As Object
                        dr.GetValues(objFields)
                        arrReturn.Add(objFields)
                    End If
                Loop
                '------------------------------------------------------------------------------
                ' Datenbankverbindung trennen
                '------------------------------------------------------------------------------
                cn.Close()
                Return arrReturn
            End Using
            '------------------------------------------------------------------------------
            ' Fehlermeldungen ausgeben, alle Objekte werden durch Using automatisch geschlossen
            '------------------------------------------------------------------------------
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns up to TOPMenge tracking rows of a shop whose last upload is at least MinusDays days
    ''' old. Like CheckArtikelCopys, it skips rows with a NULL dLetzterUpload.
    ''' </summary>
    Public Shared Function kShopArtikelArrayListCheck(dbString As String, TOPMenge As String, kShop As String, MinusDays As String)
        '------------------------------------------------------------------------------
        ' ArrayList anlegen
        '------------------------------------------------------------------------------
        Dim arrReturn As New ArrayList()
        '------------------------------------------------------------------------------
        ' SELECT-Befehl definieren
        '------------------------------------------------------------------------------
        Dim strselect As String
        ' dateadd with the negated day count moves the cutoff back. MinusDays 7 selects rows whose
        ' last upload is at least seven days before now.
        strselect = "SELECT TOP (@TOPMenge) * FROM dbo.SYLADOR_tArtikel WHERE kShop = @kShop AND dLetzterUpload <= dateadd(DD,-@MinusDays,getdate())"
        Try
            '------------------------------------------------------------------------------
            ' Connection Object erstellen, SELECT-Befehl angeben,
            ' Connection-Object, Command-Object öffnen
            '------------------------------------------------------------------------------
            Using cn As New SqlConnection(dbString)
                Dim cmdSel As New SqlCommand(strselect, cn)
                cmdSel.Parameters.AddWithValue("@TOPMenge", CInt(TOPMenge))
                cmdSel.Parameters.AddWithValue("@kShop", kShop)
                cmdSel.Parameters.AddWithValue("@MinusDays", CInt(MinusDays))
                cn.Open()
                '------------------------------------------------------------------------------
                ' DataReader anlegen und füllen
                '------------------------------------------------------------------------------
                Dim dr As SqlDataReader
                dr = cmdSel.ExecuteReader()
                Do While dr.Read()
                    '------------------------------------------------------------------------------
                    ' Daten holen
                    '------------------------------------------------------------------------------
                    If dr.HasRows Then
                        Dim objFields(dr.FieldCount - 1) As Object
                        dr.GetValues(objFields)
                        arrReturn.Add(objFields)
                    End If
                Loop
                '------------------------------------------------------------------------------
                ' Datenbankverbindung trennen
                '------------------------------------------------------------------------------
                cn.Close()
                Return arrReturn
            End Using
            '------------------------------------------------------------------------------
            ' Fehlermeldungen ausgeben, alle Objekte werden durch Using automatisch geschlossen
            '------------------------------------------------------------------------------
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs the given query text as it is, with no parameters, and returns its rows in the same
    ''' Object-array form as the other readers, or False on error.
    ''' </summary>
    Public Shared Function kArrayList(dbString As String, cString As String)
        '------------------------------------------------------------------------------
        ' ArrayList anlegen
        '------------------------------------------------------------------------------
        Dim arrReturn As New ArrayList()
        '------------------------------------------------------------------------------
        ' SELECT-Befehl definieren
        '------------------------------------------------------------------------------
        Dim strselect As String
        strselect = cString
        Try
            '------------------------------------------------------------------------------
            ' Connection Object erstellen, SELECT-Befehl angeben,
            ' Connection-Object, Command-Object öffnen
            '------------------------------------------------------------------------------
            Using cn As New SqlConnection(dbString)
                Dim cmdSel As New SqlCommand(strselect, cn)
                cn.Open()
                '------------------------------------------------------------------------------
                ' DataReader anlegen und füllen
                '------------------------------------------------------------------------------
                Dim dr As SqlDataReader
                dr = cmdSel.ExecuteReader()
                Do While dr.Read()
                    '------------------------------------------------------------------------------
                    ' Daten holen
                    '------------------------------------------------------------------------------
                    If dr.HasRows Then
                        Dim objFields(dr.FieldCount - 1) As Object
                        dr.GetValues(objFields)
                        arrReturn.Add(objFields)
                    End If
                Loop
                '------------------------------------------------------------------------------
                ' Datenbankverbindung trennen
                '------------------------------------------------------------------------------
                cn.Close()
                Return arrReturn
            End Using
            '------------------------------------------------------------------------------
            ' Fehlermeldungen ausgeben, alle Objekte werden durch Using automatisch geschlossen
            '------------------------------------------------------------------------------
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Registers the FTP settings and sync flags for an API key with the hub. It returns True only
    ''' when the JSON answer has "erfolgreich" equal to "True", and False for any other value or an
    ''' empty response.
    ''' </summary>
    Public Shared Function AddAPIConfig(Schnittstelle As String, apikey As String, ftp_url As String, ftp_user As String, ftp_pass As String, ftp_updir As String, ftp_downdir As String, sync_products As String, sync_orders As String)

        '=================== api call

        Dim client As New RestClient(String.Format(My.Settings.MarktplatzHubUrl, Schnittstelle))
        Dim request As New RestRequest("api/v1/apiconfig", Method.POST)

        request.AddParameter("apikey", apikey)
        request.AddParameter("ftp_url", ftp_url)
        request.AddParameter("ftp_user", ftp_user)
        request.AddParameter("ftp_pass", ftp_pass)
        request.AddParameter("ftp_updir", ftp_updir)
        request.AddParameter("ftp_downdir", ftp_downdir)
        request.AddParameter("sync_products", sync_products)
        request.AddParameter("sync_orders", sync_orders)

        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then
            Dim erg = JsonConvert.DeserializeObject(response.Content)

            ' The value is compared as text, so only the exact spelling "True" (or a JSON boolean
            ' that turns into it) counts as success.
            If erg("erfolgreich") = "True" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Same fields as AddAPIConfig, sent as a PATCH to the config record named by the API key. The
    ''' key appears both in the path and in the body.
    ''' </summary>
    Public Shared Function UpdateAPIConfig(Schnittstelle As String, apikey As String, ftp_url As String, ftp_user As String, ftp_pass As String, ftp_updir As String, ftp_downdir As String, sync_products As String, sync_orders As String)

        '=================== api call

        Dim client As New RestClient(String.Format(My.Settings.MarktplatzHubUrl, Schnittstelle))
        Dim request As New RestRequest("api/v1/apiconfig/" & apikey, Method.PATCH)

        request.AddParameter("apikey", apikey)
        request.AddParameter("ftp_url", ftp_url)
        request.AddParameter("ftp_user", ftp_user)
        request.AddParameter("ftp_pass", ftp_pass)
        request.AddParameter("ftp_updir", ftp_updir)
        request.AddParameter("ftp_downdir", ftp_downdir)
        request.AddParameter("sync_products", sync_products)
        request.AddParameter("sync_orders", sync_orders)

        Dim response As RestResponse = client.Execute(request)

        If response.Content <> "" Then
            Dim erg = JsonConvert.DeserializeObject(response.Content)

            If erg("erfolgreich") = "True" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Runs a query and writes its result as a semicolon-separated file named after Importtitel in
    ''' the Downloads folder under the startup path, so JTLAmeise can use it with the same title.
    ''' Values are written as they come, without quotes, so text containing semicolons or line
    ''' breaks would shift the columns of the file.
    ''' </summary>
    Public Shared Function SQLExport(Importtitel As String, sqlquery As String)

        Dim resultString As String

        Using sqlConnection As New SqlConnection(dbString)
            Using command As New SqlCommand
                Using adapter As New SqlDataAdapter()
                    command.Connection = sqlConnection
                    command.CommandText = sqlquery
                    adapter.SelectCommand = command
                    Using table As New DataTable()
                        ' Fill opens and closes the connection itself, so no explicit Open is
                        ' needed.
                        adapter.Fill(table)

                        'Generate header
                        resultString = String.Empty
                        ' Every column name, including the last, is followed by a semicolon, so
                        ' each line ends with a trailing ";". For columns A and B the header is
                        ' "A;B;".
                        For Each col As DataColumn In table.Columns
                            resultString &= col.ColumnName & ";"
                        Next
                        resultString &= vbNewLine

                        'Generate rows
                        For Each row As DataRow In table.Rows
                            For Each col As DataColumn In table.Columns
                                ' ToString turns DBNull into an empty field and formats numbers
                                ' and dates under the current culture.
                                resultString &= row(col.ColumnName).ToString() & ";"
                            Next
                            resultString &= vbNewLine
                        Next

                        ' The False argument overwrites any existing file of the same name. The
                        ' Downloads folder has to exist already.
                        Dim writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\Downloads\" & Importtitel & ".csv", False)
                        ' WriteLine adds one more line break after the last row, so the file ends
                        ' with an empty line.
                        writer.WriteLine(resultString)
                        writer.Close()

                    End Using
                End Using
            End Using
        End Using

    End Function


    ''' <summary>
    ''' Starts the external import/export executable with the database connection values, a template
    ''' id and the CSV path in the Downloads folder next to the executable. Typ "E" passes the path
    ''' as outputfile. Any other Typ passes it as inputfile. The method starts the process and
    ''' returns Nothing without waiting for it to finish.
    ''' </summary>
    Public Shared Function JTLAmeise(cName As String, Typ As String, Template As String, Importtitel As String, Workflows As String)

        Dim WorkflowOption As String
        Dim DateiOption As String
        Dim Process As Process

        Try
            Process.Kill()
        Catch ex As Exception

        End Try

        ' Workflows is compared with a Boolean, so the text must convert to one, such as "True" or
        ' "False". Only a false value adds --no_workflows.
        If Workflows = False Then
            WorkflowOption = " --no_workflows"
        ElseIf Workflows = True Then
            WorkflowOption = ""
        Else
            WorkflowOption = ""
        End If

        DateiOption = "inputfile"
        ' "E" selects export (outputfile) and "I" selects import (inputfile). Any other code keeps
        ' the default of inputfile.
        If Typ = "E" Then
            DateiOption = "outputfile"
        ElseIf Typ = "I" Then
            DateiOption = "inputfile"
        End If

        Dim startInfo As New ProcessStartInfo()

        Dim pfad As New hnEinbindenJTL.LadePfad

        Dim encoding As Encoding
        System.Text.Encoding.GetEncoding(CultureInfo.CurrentUICulture.TextInfo.OEMCodePage)

        With startInfo
            ' Redirecting the streams requires UseShellExecute to be False.
            .UseShellExecute = False
            .RedirectStandardError = True
            .RedirectStandardOutput = True
            .RedirectStandardInput = True
            ' The file name is appended directly to pfad._wawiDLL, so that value has to end with a
            ' path separator.
            .FileName = pfad._wawiDLL & "JTL-wawi-ameise.exe"
            ' The CSV path is the executable's folder plus Downloads and the title, which is the
            ' same file SQLExport writes for that title. The path is wrapped in double quotes so
            ' folders containing spaces still form a single argument.
            .Arguments = "--server=" & dbServer & " --database=" & dbName & " --dbuser=" & dbUser & " --dbpass=" & dbPasswort & " --templateid=" & Template & " --" & DateiOption & "=""" & Path.GetDirectoryName(Application.ExecutablePath) & "\Downloads\" & Importtitel & ".csv" & """" & WorkflowOption
            .CreateNoWindow = True
            .StandardOutputEncoding = encoding
            .StandardErrorEncoding = encoding
        End With

        Process = New Process() With {
           .StartInfo = startInfo,
            .EnableRaisingEvents = True
        }

        ' Redirected output has to be read, or the child process can block once its pipe buffer
        ' fills. The asynchronous reads started next drain both streams while the method returns
        ' straight away.
        Process.Start()
        Process.BeginOutputReadLine()
        Process.BeginErrorReadLine()

        Return Nothing

    End Function

    ' Gibt einen Wert als Inhalt eines SQL-Stringliterals in einfachen Anführungszeichen zurück
    Private Shared Function SqlText(wert As Object) As String
        ' Convert.ToString gives an empty string for Nothing and for DBNull. Each single quote is
        ' doubled, so O'Neil becomes O''Neil.
        Return Convert.ToString(wert).Replace("'", "''")
    End Function

End Class
