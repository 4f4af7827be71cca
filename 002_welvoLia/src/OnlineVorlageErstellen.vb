' Builds an order document as an XML string. CreateXMLOrder reads the first delivery-address row
' and the first order row, and fills a PurchaseOrder with account data from application settings,
' the receiver's address and one product entry per ordered unit. It then serializes that object
' with XmlSerializer and returns the text. EDCCountryCode turns a two-letter country code into the
' numeric string stored in the receiver's country field. The classes hold only public fields, so
' each field becomes an element of the same name.
Imports System.Xml.Serialization
''' <summary>
''' Names the root element orderdetails instead of the class name; the field names below it become
''' the nested element names.
''' </summary>
<XmlRoot("orderdetails")>
Public Class PurchaseOrder
    Public customerdetails As customerdetails
    Public receiver As receiver
    ''' <summary>
    ''' Without an XmlArrayItem name, each entry inside the products wrapper is written as a
    ''' products element, giving products/products/artnr.
    ''' </summary>
    <XmlArray("products")>
    Public products() As products
End Class
Public Class customerdetails
    Public email As String
    Public apikey As String
    Public output As String
End Class
Public Class receiver
    Public name As String
    Public street As String
    Public house_nr As String
    Public postalcode As String
    Public city As String
    Public country As String
    Public phone As String
    ''' <summary>
    ''' String fields left at Nothing are not written at all; extra_email is always set, at least to
    ''' an empty string, so it always appears, while carrier is never assigned in this file and so
    ''' is left out.
    ''' </summary>
    <XmlElement(IsNullable:=False)>
    Public extra_email As String
    Public own_ordernumber As String
    Public dhl_postid As String
    <XmlElement(IsNullable:=False)>
    Public carrier As String
End Class
Public Class products
    Public artnr As String
End Class
Public Class clOne_DC
    ''' <summary>
    ''' Each OrderPositionData row needs the article number at (0) and the quantity at (1).
    ''' OrderData(0)(0) is the order number. OrderDeliveryAdress(0) needs at least nine columns;
    ''' (4) is the street with its house number. Empty lists throw.
    ''' </summary>
    Public Shared Function CreateXMLOrder(ByVal OrderData As ArrayList, ByVal OrderPositionData As ArrayList, ByVal OrderDeliveryAdress As ArrayList)
        Dim writer As XmlSerializer = New XmlSerializer(GetType(PurchaseOrder))
        ' Because the target is a StringWriter, the XML declaration names UTF-16 as its encoding.
        Dim xmlAsString As IO.TextWriter = New IO.StringWriter()

        Dim Bestellung As New PurchaseOrder
        Dim customerdetails As New customerdetails
        ' Account email and key are read from application settings on every call; output is fixed
        ' to advanced.
        customerdetails.email = My.Settings.OneDCEmail
        customerdetails.apikey = My.Settings.OneDCApiKey
        customerdetails.output = "advanced"
        Bestellung.customerdetails = customerdetails
        Dim ReceiverDetails As New receiver
        ' Name parts are joined with single spaces, so columns 0, 2 and 3 holding "Anna", "Maria"
        ' and "Schmidt" give "Anna Maria Schmidt"; column 1 goes to dhl_postid instead.
        Dim Empfaengername As String = ""
        If Not IsDBNull(OrderDeliveryAdress(0)(0)) Then
            Empfaengername = OrderDeliveryAdress(0)(0)
        End If
        If Not IsDBNull(OrderDeliveryAdress(0)(1)) Then
            ReceiverDetails.dhl_postid = OrderDeliveryAdress(0)(1)
        End If
        If Not IsDBNull(OrderDeliveryAdress(0)(2)) Then
            Empfaengername = Empfaengername & " " & OrderDeliveryAdress(0)(2)
        End If
        If Not IsDBNull(OrderDeliveryAdress(0)(3)) Then
            Empfaengername = Empfaengername & " " & OrderDeliveryAdress(0)(3)
        End If
        ' A missing postal code or city becomes an empty string rather than Nothing, so its
        ' element is still written.
        If Not IsDBNull(OrderDeliveryAdress(0)(5)) Then
            ReceiverDetails.postalcode = OrderDeliveryAdress(0)(5)
        Else
            ReceiverDetails.postalcode = ""
        End If
        If Not IsDBNull(OrderDeliveryAdress(0)(6)) Then
            ReceiverDetails.city = OrderDeliveryAdress(0)(6)
        Else
            ReceiverDetails.city = ""
        End If

        ' A missing country falls back to "3", the same value EDCCountryCode returns for DE and
        ' for any code it does not list.
        If Not IsDBNull(OrderDeliveryAdress(0)(7)) Then
            ReceiverDetails.country = EDCCountryCode(OrderDeliveryAdress(0)(7))
        Else
            ReceiverDetails.country = "3"
        End If
        If Not IsDBNull(OrderDeliveryAdress(0)(8)) Then
            ReceiverDetails.extra_email = OrderDeliveryAdress(0)(8)
        Else
            ReceiverDetails.extra_email = ""
        End If
        ' own_ordernumber takes the first cell of the first order row; later OrderData rows are
        ' not read.
        ReceiverDetails.own_ordernumber = OrderData(0)(0)
        ReceiverDetails.name = Empfaengername
        ' Column 4 holds street and house number: "Hauptstraße 12a" gives "Hauptstraße" and "12a".
        If Not IsDBNull(OrderDeliveryAdress(0)(4)) Then
            ReceiverDetails.house_nr = Tools.SplitHousenumberAndStreet(OrderDeliveryAdress(0)(4))
            ' The street is what remains after cutting as many characters from the end as house_nr
            ' has, so this relies on the number sitting at the end: with house_nr "12a", three
            ' characters go and Trim leaves "Hauptstraße".
            ReceiverDetails.street = Left(OrderDeliveryAdress(0)(4), Len(OrderDeliveryAdress(0)(4)) - Len(ReceiverDetails.house_nr)).Trim()
        Else
            ReceiverDetails.street = ""
            ReceiverDetails.house_nr = ""
        End If
        Bestellung.receiver = ReceiverDetails
        Dim products As New products
        Dim ListArray() As products
        Dim listProducts As List(Of products) = New List(Of products)()

        For i As Integer = 0 To OrderPositionData.Count - 1
            ' Each unit ordered adds its own entry with the same article number: a row ("A100", 3)
            ' yields three A100 entries, and a quantity of 0 or less yields none.
            For Counter As Object = 0 To OrderPositionData(i)(1) - 1
                products = New products
                products.artnr = OrderPositionData(i)(0)
                listProducts.Add(products)
            Next

        Next
        ' An empty position list still serializes, as an empty products element.
        ListArray = listProducts.ToArray()

        Bestellung.products = ListArray
        writer.Serialize(xmlAsString, Bestellung)

        Return xmlAsString.ToString()

    End Function
    ''' <summary>
    ''' Matching is exact and case-sensitive, so lower-case input or any code not listed falls
    ''' through to the default "3".
    ''' </summary>
    Public Shared Function EDCCountryCode(ByVal CountryISO As String)
        Dim CountryCode As String = "3"
        Select Case CountryISO
            Case "NL"
                CountryCode = "1"
            Case "BE"
                CountryCode = "2"
            Case "DE"
                CountryCode = "3"
            Case "UK"
                CountryCode = "4"
            Case "FR"
                CountryCode = "5"
            Case "LU"
                CountryCode = "6"
            Case "AT"
                CountryCode = "7"
            Case "PT"
                CountryCode = "8"
            Case "ES"
                CountryCode = "9"
            Case "CH"
                CountryCode = "10"
            Case "SE"
                CountryCode = "11"
            Case "IT"
                CountryCode = "12"
            Case "AD"
                CountryCode = "13"
            Case "AR"
                CountryCode = "14"
            Case "AW"
                CountryCode = "15"
            Case "BA"
                CountryCode = "16"
            Case "BR"
                CountryCode = "17"
            Case "BG"
                CountryCode = "18"
            Case "CA"
                CountryCode = "19"
            Case "HR"
                CountryCode = "20"
            Case "CY"
                CountryCode = "21"
            Case "CZ"
                CountryCode = "22"
            Case "DK"
                CountryCode = "23"
            Case "EE"
                CountryCode = "24"
            Case "GR"
                CountryCode = "25"
            Case "HK"
                CountryCode = "26"
            Case "HU"
                CountryCode = "27"
            Case "IS"
                CountryCode = "28"
            Case "IE"
                CountryCode = "29"
            Case "IL"
                CountryCode = "30"
            Case "JP"
                CountryCode = "31"
            Case "MT"
                CountryCode = "32"
            Case "MX"
                CountryCode = "33"
            Case "MC"
                CountryCode = "34"
            Case "MA"
                CountryCode = "35"
            Case "AN"
                CountryCode = "36"
            Case "NZ"
                CountryCode = "37"
            Case "NO"
                CountryCode = "38"
            Case "PL"
                CountryCode = "39"
            Case "RO"
                CountryCode = "40"
            Case "SM"
                CountryCode = "41"
            Case "SG"
                CountryCode = "42"
            Case "SK"
                CountryCode = "43"
            Case "ZA"
                CountryCode = "44"
            Case "SR"
                CountryCode = "45"
            Case "TW"
                CountryCode = "46"
            Case "TH"
                CountryCode = "47"
            Case "TR"
                CountryCode = "48"
            Case "UA"
                CountryCode = "49"
            Case "AE"
                CountryCode = "50"
        End Select
        Return CountryCode
    End Function
End Class
