' W11 price and text helpers, W15 One DC order: jobs that need no server.
Public Class WelvoLiaHelfer

    <Fact>
    Public Sub NettoUndBrutto_rechnenAufZweiStellen()
        ' 12 / 1.19 = 10.0840…, rounded to 10.08.
        Assert.Equal(10.08D, welvoLia.Tools.Brutto2NettoCalc("12", "19"))
        ' 9.95 × 1.19 = 11.8405, rounded to 11.84.
        Assert.Equal(11.84D, welvoLia.Tools.Netto2BruttoCalc("9.95", "19"))
        ' 10 × 1.07 gives 10.7 exactly.
        Assert.Equal(10.7D, CDec(welvoLia.Tools.Netto2BruttoCalc("10", "7")))
        Dim kultur = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE uses a comma as the decimal separator, yet "9.95" must still be read as 9.95, so
        ' parsing must not depend on the thread culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Equal(11.84D, welvoLia.Tools.Netto2BruttoCalc("9.95", "19"))
            ' 11.99 / 1.19 = 10.0756…, rounded to 10.08.
            Assert.Equal(10.08D, welvoLia.Tools.Brutto2NettoCalc("11.99", "19"))
            ' A Decimal argument must give the same result as the string "9.95".
            Assert.Equal(11.84D, welvoLia.Tools.Netto2BruttoCalc(9.95D, "19"))
        Finally
            ' The original culture is restored so that later code on this thread is unaffected.
            Threading.Thread.CurrentThread.CurrentCulture = kultur
        End Try
    End Sub

    <Fact>
    Public Sub SplitHousenumberAndStreet_nimmtDieHausnummerAmEnde()
        ' The house number is the last word of the address. An address with no such number, such
        ' as "Am Markt", gives "".
        Assert.Equal("12a", welvoLia.Tools.SplitHousenumberAndStreet("Hauptstraße 12a"))
        Assert.Equal("5-7", welvoLia.Tools.SplitHousenumberAndStreet("Weg 5-7"))
        Assert.Equal("", welvoLia.Tools.SplitHousenumberAndStreet("Am Markt"))
    End Sub

    <Fact>
    Public Sub CreateXMLOrder_schreibtEinenArtikelJeStueckUndDieAdresse()
        ' Each inner ArrayList is one record. The first field of the order record is the order
        ' number.
        Dim auftrag As New ArrayList From {New ArrayList From {"AU-100"}}
        Dim positionen As New ArrayList From {New ArrayList From {"A1", 2}, New ArrayList From {"B2", 1}}
        ' The DBNull second field is left out of the receiver name, giving "Anna Muster GmbH".
        Dim adresse As New ArrayList From {New ArrayList From {"Anna", DBNull.Value, "Muster", "GmbH", "Hauptstraße 12a", "12345", "Berlin", "AT", "anna@example.org"}}
        Dim einstellungen = Type.GetType("welvoLia.My.MySettings, welvoLia").GetProperty("Default").GetValue(Nothing)
        ' CreateXMLOrder reads its API key from the welvoLia settings, so the key is set there
        ' first.
        CallByName(einstellungen, "Item", CallType.Let, "OneDCApiKey", "schluessel-1")
        Dim xml As XDocument = XDocument.Parse(welvoLia.clOne_DC.CreateXMLOrder(auftrag, positionen, adresse))
        Assert.Equal("schluessel-1", xml.Root.Element("customerdetails").Element("apikey").Value)
        Dim empfaenger As XElement = xml.Root.Element("receiver")
        Assert.Equal("Anna Muster GmbH", empfaenger.Element("name").Value)
        Assert.Equal("7", empfaenger.Element("country").Value)
        ' The street line is split the same way as in SplitHousenumberAndStreet: "Hauptstraße 12a"
        ' gives street and house_nr separately.
        Assert.Equal("Hauptstraße", empfaenger.Element("street").Value)
        Assert.Equal("12a", empfaenger.Element("house_nr").Value)
        Assert.Equal("AU-100", empfaenger.Element("own_ordernumber").Value)
        ' No dhl_postid element is written for this address.
        Assert.Null(empfaenger.Element("dhl_postid"))
        ' Each piece becomes its own products entry: A1 with quantity 2 appears twice, then B2
        ' once.
        Assert.Equal({"A1", "A1", "B2"}, xml.Root.Element("products").Elements("products").Select(Function(p) p.Element("artnr").Value).ToArray())
        Dim ohneZeilen As XDocument = XDocument.Parse(welvoLia.clOne_DC.CreateXMLOrder(auftrag, New ArrayList, adresse))
        ' An empty position list still writes the products element, just without any children.
        Assert.Empty(ohneZeilen.Root.Element("products").Elements())
    End Sub

End Class
