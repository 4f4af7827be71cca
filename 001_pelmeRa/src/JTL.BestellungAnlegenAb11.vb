' Creates an order by calling the stored procedure spBestellungAnlegen over a new SqlConnection,
' and returns the key that the procedure writes into its output parameter @kBestellung. The shared
' function makes four fixed passes over one SqlCommand. It first declares every parameter with its
' SQL type and size, then assigns values from its arguments, then sets each parameter's direction.
' Only after that does it open the connection and execute. Dates that arrive as strings go through
' DatumOderNull before assignment, and the connection is closed in a Finally block whether or not
' execution succeeds.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.Common


Partial Public Class JTL

    Public Shared Function spBestellungAnlegenAb11(ByVal dbString As String,
      ByVal kRechnung As Integer,
      ByVal kBenutzer As Integer,
      ByVal kAdresse As Integer,
      ByVal kText As Integer,
      ByVal kKunde As Integer,
      ByVal cBestellNr As String,
      ByVal cTyp As String,
      ByVal cAnmerkung As String,
      ByVal dErstellt As Date,
      ByVal nZahlungsziel As Integer,
      ByVal kVersandArt As Integer,
      ByVal fVersandBruttoPreis As Decimal,
      ByVal fRabatt As Decimal,
      ByVal kInetBestellung As Integer,
      ByVal cVersandInfo As String,
      ByVal dVersandt As String,
      ByVal cIdentCode As String,
      ByVal cBeschreibung As String,
      ByVal cInet As String,
      ByVal dLieferdatum As String,
      ByVal kBestellHinweis As Integer,
      ByVal cErloeskonto As String,
      ByVal cWaehrung As String,
      ByVal fFaktor As Decimal,
      ByVal kShop As Integer,
      ByVal kFirma As Integer,
      ByVal kLogistik As Integer,
      ByVal nPlatform As Integer,
      ByVal kSprache As Integer,
      ByVal fGutschein As Decimal,
      ByVal dGedruckt As String,
      ByVal dMailVersandt As String,
      ByVal cInetBestellnr As String,
      ByVal kZahlungsArt As Integer,
      ByVal kLieferAdresse As Integer,
      ByVal kRechnungsAdresse As Integer,
      ByVal nIGL As Integer,
      ByVal nUSTFrei As Integer,
      ByVal cStatus As String,
      ByVal dVersandMail As String,
      ByVal dZahlungsMail As String,
      ByVal cUserName As String,
      ByVal cVerwendungszweck As String,
      ByVal fSkonto As Decimal,
      ByVal kColor As Integer,
      ByVal nStorno As Integer,
      ByVal cModulID As String,
      ByVal nZahlungsTyp As Integer,
      ByVal nHatUpload As Integer,
      ByVal fZusatzGewicht As Decimal,
      ByVal nKomplettAusgeliefert As Integer,
      ByVal dBezahlt As String,
      ByVal kSplitBestellung As Integer,
      ByVal nGesperrt As Integer,
      ByVal cPUIZahlungsdaten As String,
      ByVal nPrio As Integer,
      ByVal kRueckhalteGrund As Integer) As Object

        ' Both are declared through the provider-neutral base types, but the code below creates
        ' SqlClient objects and adds SqlParameter instances, so the method is tied to SQL Server.
        Dim Verbindung As DbConnection = Nothing
        Dim Kommando As DbCommand = Nothing

        ' Each call creates its own connection and shares it with nothing else. The connection
        ' stays closed until all parameters are prepared, so the setup passes never hold a
        ' database connection.
        Verbindung = New SqlConnection
        Verbindung.ConnectionString = dbString

        Kommando = New SqlCommand
        Kommando.CommandType = CommandType.StoredProcedure
        ' With CommandType.StoredProcedure, CommandText is the bare procedure name and parameters
        ' are bound by name, so each "@..." name below has to match a parameter of
        ' spBestellungAnlegen.
        Kommando.CommandText = "spBestellungAnlegen"
        Kommando.Connection = Verbindung

        ' Input
        Kommando.Parameters.Add(New SqlParameter("@kBestellung", SqlDbType.Int)) 'Auftragsnummer
        ' @kBestellung, added just above, is the only parameter that never receives a value; it is
        ' made an output parameter further down and carries the new order key back after
        ' execution.
        Kommando.Parameters.Add(New SqlParameter("@kRechnung", SqlDbType.Int)) 'Rechnungsnummer

        Kommando.Parameters.Add(New SqlParameter("@kBenutzer", SqlDbType.Int))  ' Benutzer
        Kommando.Parameters.Add(New SqlParameter("@kAdresse", SqlDbType.Int))  ' Rechnungs-/Lieferadresse
        Kommando.Parameters.Add(New SqlParameter("@kText", SqlDbType.Int)) 'Text Introtext + Endtext
        Kommando.Parameters.Add(New SqlParameter("@kKunde", SqlDbType.Int)) ' Kundennummer

        ' The size given to a VarChar or Char parameter is the most data sent for its value, so a
        ' 45-character order number would reach the procedure as its first 40 characters; @cType,
        ' @cBeschreibung and @cInet each carry a single character.
        Kommando.Parameters.Add(New SqlParameter("@cBestellNr", SqlDbType.VarChar, 40)) 'Auftragsnummer
        Kommando.Parameters.Add(New SqlParameter("@cType", SqlDbType.Char, 1)) 'Type
        Kommando.Parameters.Add(New SqlParameter("@cAnmerkung", SqlDbType.VarChar, 4500)) 'Anmerkung/Hinweise auf der Bestellung

        Kommando.Parameters.Add(New SqlParameter("@dErstellt", SqlDbType.DateTime)) 'erstellt
        ' TinyInt holds 0 to 255, so an Integer argument outside that range, such as a payment
        ' term of 300, cannot be converted and makes execution throw rather than being clipped;
        ' the same applies to every TinyInt parameter here.
        Kommando.Parameters.Add(New SqlParameter("@nZahlungsziel", SqlDbType.TinyInt)) 'Zahlungsziel

        Kommando.Parameters.Add(New SqlParameter("@kVersandArt", SqlDbType.Int))  'VersandArt
        Kommando.Parameters.Add(New SqlParameter("@fVersandBruttoPreis", SqlDbType.Decimal))  'Versandkosten

        ' Precision 28 with scale 15 leaves 13 digits before the decimal point and 15 after, so a
        ' discount of 12.5 or a currency factor of 1.0836 passes unchanged; @fFaktor, @fGutschein,
        ' @fSkonto and @fZusatzGewicht use the same shape.
        Kommando.Parameters.Add(New SqlParameter("@fRabatt", SqlDbType.Decimal, 28, 15))  ' Rabatt
        Kommando.Parameters.Add(New SqlParameter("@kInetBestellung", SqlDbType.Int))   ' InternetBestellungsNr = kBestellHinweis
        Kommando.Parameters.Add(New SqlParameter("@cVersandInfo", SqlDbType.VarChar, 255)) ' Versandinfo
        Kommando.Parameters.Add(New SqlParameter("@dVersandt", SqlDbType.DateTime)) ' Versanddatum
        Kommando.Parameters.Add(New SqlParameter("@cIdentCode", SqlDbType.VarChar, 255)) ' IdentCode Vorgang
        Kommando.Parameters.Add(New SqlParameter("@cBeschreibung", SqlDbType.Char, 1)) ' Endbetrag von JTL errechnen lassen: VP oder NP?
        Kommando.Parameters.Add(New SqlParameter("@cInet", SqlDbType.Char, 1)) ' Kennzeichen das es eine Internet Bestellung ist
        Kommando.Parameters.Add(New SqlParameter("@dLieferdatum", SqlDbType.DateTime)) 'LieferDatum
        Kommando.Parameters.Add(New SqlParameter("@kBestellHinweis", SqlDbType.Int)) 'BestellHinweisNr = InternetBestellungsNr 
        Kommando.Parameters.Add(New SqlParameter("@cErloeskonto", SqlDbType.VarChar, 64)) ' Erlöskonto-Nr.
        Kommando.Parameters.Add(New SqlParameter("@cWaehrung", SqlDbType.VarChar, 20)) ' Währung
        Kommando.Parameters.Add(New SqlParameter("@fFaktor", SqlDbType.Decimal, 28, 15)) ' Faktor bei Währungsfremden Bestellungen
        Kommando.Parameters.Add(New SqlParameter("@kShop", SqlDbType.Int))  ' Kennzeichen das es, wenn über das JTL Webinterface die Bestellung angelegt wird
        Kommando.Parameters.Add(New SqlParameter("@kFirma", SqlDbType.Int)) ' Firma, da Mandanten auch einen Warenbestand haben, also mit Übergabe des Mandanten auch eine Firma anzugeben
        Kommando.Parameters.Add(New SqlParameter("@kLogistik", SqlDbType.Int)) ' Lagerort (Logistik) da Mandanten auch einen Warenbestand haben, also mit Übergabe des Mandanten auch ein Lagerort anzugeben
        Kommando.Parameters.Add(New SqlParameter("@nPlatform", SqlDbType.TinyInt)) ' nPlatform = Kennung für den Shop (1;"JTLShop", 2;"StandAlone", 3;"JTLConnector") 
        Kommando.Parameters.Add(New SqlParameter("@kSprache", SqlDbType.Int))  ' Sprache

        Kommando.Parameters.Add(New SqlParameter("@fGutschein", SqlDbType.Decimal, 28, 15))  ' fGutschein
        Kommando.Parameters.Add(New SqlParameter("@dGedruckt", SqlDbType.DateTime)) ' Druckdatum
        Kommando.Parameters.Add(New SqlParameter("@dMailVersandt", SqlDbType.DateTime)) ' Kennzeichen das eine EMail versendet worden ist
        Kommando.Parameters.Add(New SqlParameter("@cInetBestellnr", SqlDbType.VarChar, 50)) ' Internetbestellnummer, Shop BEstellnummer
        Kommando.Parameters.Add(New SqlParameter("@kZahlungsArt", SqlDbType.Int)) ' Zahlungsart
        Kommando.Parameters.Add(New SqlParameter("@kLieferAdresse", SqlDbType.Int))  ' Lieferadresse
        Kommando.Parameters.Add(New SqlParameter("@kRechnungsAdresse", SqlDbType.Int))  ' Rechnungsadresse
        Kommando.Parameters.Add(New SqlParameter("@nIGL", SqlDbType.TinyInt)) ' Innergemeinschaftliche Lieferung
        Kommando.Parameters.Add(New SqlParameter("@nUStFrei", SqlDbType.TinyInt))  'USt. komplett frei?

        Kommando.Parameters.Add(New SqlParameter("@cStatus", SqlDbType.VarChar, 255))   'Status der Bestellung
        Kommando.Parameters.Add(New SqlParameter("@dVersandMail", SqlDbType.DateTime))  'Datum der Versand-Mail
        Kommando.Parameters.Add(New SqlParameter("@dZahlungsMail", SqlDbType.DateTime)) 'Datum der Zahlungs-Mail
        Kommando.Parameters.Add(New SqlParameter("@cUserName", SqlDbType.VarChar, 255)) 'Legt den User fest, der die Bestellung gemacht hat. Standard ist der aktuelle User

        Kommando.Parameters.Add(New SqlParameter("@cVerwendungszweck", SqlDbType.VarChar, 255)) 'Verwendungszweck
        Kommando.Parameters.Add(New SqlParameter("@fSkonto", SqlDbType.Decimal, 28, 15)) 'Skonto in Prozent

        Kommando.Parameters.Add(New SqlParameter("@kColor", SqlDbType.Int)) 'FarbKz
        Kommando.Parameters.Add(New SqlParameter("@nStorno", SqlDbType.TinyInt)) 'Storno Ja-Nein
        Kommando.Parameters.Add(New SqlParameter("@cModulID", SqlDbType.VarChar, 255))

        Kommando.Parameters.Add(New SqlParameter("@nZahlungsTyp", SqlDbType.Int))
        Kommando.Parameters.Add(New SqlParameter("@nHatUpload", SqlDbType.Int))
        Kommando.Parameters.Add(New SqlParameter("@fZusatzGewicht", SqlDbType.Decimal, 28, 15))
        Kommando.Parameters.Add(New SqlParameter("@nKomplettAusgeliefert", SqlDbType.TinyInt))
        Kommando.Parameters.Add(New SqlParameter("@dBezahlt", SqlDbType.DateTime))
        Kommando.Parameters.Add(New SqlParameter("@kSplitBestellung", SqlDbType.Int))
        ' @cPUIZahlungsdaten, @cVersandlandISO and @cUstId are declared VarChar without a size, so
        ' no length is fixed here and SqlClient infers the size from the value assigned.
        Kommando.Parameters.Add(New SqlParameter("@cPUIZahlungsdaten", SqlDbType.VarChar))
        Kommando.Parameters.Add(New SqlParameter("@nPrio", SqlDbType.TinyInt))
        ' ab JTL-Wawi 0.084
        Kommando.Parameters.Add(New SqlParameter("@cVersandlandISO", SqlDbType.VarChar))
        ' @cVersandlandISO and @cUstId have no matching function arguments; they are filled with
        ' fixed values in the value pass, not from the caller.
        Kommando.Parameters.Add(New SqlParameter("@cUstId", SqlDbType.VarChar))
        ' ab JTL WaWi 1.0
        Kommando.Parameters.Add(New SqlParameter("@kRueckhalteGrund", SqlDbType.Int))
        ' @nPremium likewise has no argument and gets a fixed value, while @kRueckhalteGrund,
        ' declared beside it, comes from the caller.
        Kommando.Parameters.Add(New SqlParameter("@nPremium", SqlDbType.TinyInt))

        ' Values are assigned only after every parameter exists, because each lookup through the
        ' collection's indexer needs a parameter already added under exactly that name. A
        ' misspelled or missing name raises an exception here, before any connection is opened.
        Kommando.Parameters("@kRechnung").Value = kRechnung
        Kommando.Parameters("@kBenutzer").Value = kBenutzer
        Kommando.Parameters("@kAdresse").Value = kAdresse
        Kommando.Parameters("@kText").Value = kText
        Kommando.Parameters("@kKunde").Value = kKunde
        ' Text arguments are assigned directly without any conversion or trimming; only the string
        ' dates are routed through DatumOderNull.
        Kommando.Parameters("@cBestellNr").Value = cBestellNr
        Kommando.Parameters("@cType").Value = cTyp
        Kommando.Parameters("@cAnmerkung").Value = cAnmerkung
        ' dErstellt is a Date, a value type that always holds a value, so unlike the optional
        ' dates it goes straight to its DateTime parameter.
        Kommando.Parameters("@dErstellt").Value = dErstellt
        Kommando.Parameters("@nZahlungsziel").Value = nZahlungsziel
        Kommando.Parameters("@kVersandArt").Value = kVersandArt
        Kommando.Parameters("@fVersandBruttoPreis").Value = fVersandBruttoPreis
        Kommando.Parameters("@fRabatt").Value = fRabatt
        Kommando.Parameters("@kInetBestellung").Value = kInetBestellung
        Kommando.Parameters("@cVersandInfo").Value = cVersandInfo
        ' Whatever DatumOderNull returns becomes the parameter value unchanged. The same call
        ' feeds @dLieferdatum, @dGedruckt, @dMailVersandt, @dVersandMail, @dZahlungsMail and
        ' @dBezahlt, so any change to how these dates are read belongs in DatumOderNull rather
        ' than here.
        Kommando.Parameters("@dVersandt").Value = DatumOderNull(dVersandt)
        Kommando.Parameters("@cIdentCode").Value = cIdentCode
        Kommando.Parameters("@cBeschreibung").Value = cBeschreibung
        Kommando.Parameters("@cInet").Value = cInet
        Kommando.Parameters("@dLieferdatum").Value = DatumOderNull(dLieferdatum)
        Kommando.Parameters("@kBestellHinweis").Value = kBestellHinweis
        Kommando.Parameters("@cErloeskonto").Value = cErloeskonto
        Kommando.Parameters("@cWaehrung").Value = cWaehrung
        Kommando.Parameters("@fFaktor").Value = fFaktor
        Kommando.Parameters("@kShop").Value = kShop
        Kommando.Parameters("@kFirma").Value = kFirma
        Kommando.Parameters("@kLogistik").Value = kLogistik
        Kommando.Parameters("@nPlatform").Value = nPlatform
        Kommando.Parameters("@kSprache").Value = kSprache
        Kommando.Parameters("@fGutschein").Value = fGutschein
        Kommando.Parameters("@dGedruckt").Value = DatumOderNull(dGedruckt)
        Kommando.Parameters("@dMailVersandt").Value = DatumOderNull(dMailVersandt)
        Kommando.Parameters("@cInetBestellnr").Value = cInetBestellnr
        Kommando.Parameters("@kZahlungsArt").Value = kZahlungsArt
        Kommando.Parameters("@kLieferAdresse").Value = kLieferAdresse
        Kommando.Parameters("@kRechnungsAdresse").Value = kRechnungsAdresse
        Kommando.Parameters("@nIGL").Value = nIGL
        Kommando.Parameters("@nUStFrei").Value = nUSTFrei
        Kommando.Parameters("@cStatus").Value = cStatus
        Kommando.Parameters("@dVersandMail").Value = DatumOderNull(dVersandMail)
        Kommando.Parameters("@dZahlungsMail").Value = DatumOderNull(dZahlungsMail)
        Kommando.Parameters("@cUserName").Value = cUserName
        Kommando.Parameters("@cVerwendungszweck").Value = cVerwendungszweck
        Kommando.Parameters("@fSkonto").Value = fSkonto
        Kommando.Parameters("@kColor").Value = kColor
        Kommando.Parameters("@nStorno").Value = nStorno
        Kommando.Parameters("@cModulID").Value = cModulID
        Kommando.Parameters("@nZahlungsTyp").Value = nZahlungsTyp
        Kommando.Parameters("@nHatUpload").Value = nHatUpload
        Kommando.Parameters("@fZusatzGewicht").Value = fZusatzGewicht
        Kommando.Parameters("@nKomplettAusgeliefert").Value = nKomplettAusgeliefert
        Kommando.Parameters("@dBezahlt").Value = DatumOderNull(dBezahlt)
        Kommando.Parameters("@kSplitBestellung").Value = kSplitBestellung
        Kommando.Parameters("@cPUIZahlungsdaten").Value = cPUIZahlungsdaten
        Kommando.Parameters("@nPrio").Value = nPrio

        ' ab JTL-Wawi 0.084
        Kommando.Parameters("@cVersandlandISO").Value = DBNull.Value
        ' Shipping country ISO code and VAT ID are never taken from the caller; on every call they
        ' reach the procedure as database NULL.
        Kommando.Parameters("@cUstId").Value = DBNull.Value
        ' @nPremium is fixed at 0 for every order created through this method.
        Kommando.Parameters("@nPremium").Value = 0
        Kommando.Parameters("@kRueckhalteGrund").Value = kRueckhalteGrund

        ' Directions can be set after the values because nothing is sent until ExecuteNonQuery.
        ' @kBestellung is the single Output parameter, and its Value is filled in by that
        ' execution.
        Kommando.Parameters("@kBestellung").Direction = ParameterDirection.Output 'Auftragsnummer
        ' Input is already the default direction of a SqlParameter, so these assignments change
        ' nothing at run time; they only list every parameter the procedure receives.
        Kommando.Parameters("@kRechnung").Direction = ParameterDirection.Input 'Rechnungsnummer
        Kommando.Parameters("@kBenutzer").Direction = ParameterDirection.Input  ' Benutzer
        Kommando.Parameters("@kAdresse").Direction = ParameterDirection.Input  ' Rechnungs-/Lieferadresse
        Kommando.Parameters("@kText").Direction = ParameterDirection.Input 'Text Introtext + Endtext
        Kommando.Parameters("@kKunde").Direction = ParameterDirection.Input ' Kundennummer
        Kommando.Parameters("@cBestellNr").Direction = ParameterDirection.Input  'Auftragsnummer
        Kommando.Parameters("@cType").Direction = ParameterDirection.Input  'Type
        Kommando.Parameters("@cAnmerkung").Direction = ParameterDirection.Input ' Anmerkung
        Kommando.Parameters("@dErstellt").Direction = ParameterDirection.Input 'erstellt
        Kommando.Parameters("@nZahlungsziel").Direction = ParameterDirection.Input 'Zahlungsziel
        Kommando.Parameters("@kVersandArt").Direction = ParameterDirection.Input  'VersandArt
        Kommando.Parameters("@fVersandBruttoPreis").Direction = ParameterDirection.Input  'Versandkosten
        Kommando.Parameters("@fRabatt").Direction = ParameterDirection.Input  ' Rabatt
        ' The direction pass skips @kInetBestellung, which therefore keeps the default direction
        ' Input and is still sent like its neighbours.
        Kommando.Parameters("@cVersandInfo").Direction = ParameterDirection.Input ' Versandinfo
        Kommando.Parameters("@dVersandt").Direction = ParameterDirection.Input ' Versanddatum
        Kommando.Parameters("@cIdentCode").Direction = ParameterDirection.Input ' IdentCode Vorgang
        Kommando.Parameters("@cBeschreibung").Direction = ParameterDirection.Input  ' Endbetrag von JTL errechnen lassen: VP oder NP?
        Kommando.Parameters("@cInet").Direction = ParameterDirection.Input ' Kennzeichen das es eine Internet Bestellung ist
        Kommando.Parameters("@dLieferdatum").Direction = ParameterDirection.Input 'LieferDatum
        Kommando.Parameters("@kBestellHinweis").Direction = ParameterDirection.Input ' BestellHinweisNr = InternetBestellungsNr 
        Kommando.Parameters("@cErloeskonto").Direction = ParameterDirection.Input  ' Erlöskonto-Nr.
        Kommando.Parameters("@cWaehrung").Direction = ParameterDirection.Input  ' Währung
        Kommando.Parameters("@fFaktor").Direction = ParameterDirection.Input ' Faktor bei Währungsfremden Bestellungen
        Kommando.Parameters("@kShop").Direction = ParameterDirection.Input   ' Kennzeichen das es, wenn über das JTL Webinterface die Bestellung angelegt wird
        Kommando.Parameters("@kFirma").Direction = ParameterDirection.Input  ' Firma, da Mandanten auch einen Warenbestand haben, also mit Übergabe des Mandanten auch eine Firma anzugeben
        Kommando.Parameters("@kLogistik").Direction = ParameterDirection.Input  ' Lagerort (Logistik) da Mandanten auch einen Warenbestand haben, also mit Übergabe des Mandanten auch ein Lagerort anzugeben
        Kommando.Parameters("@nPlatform").Direction = ParameterDirection.Input  ' Kennung 2 für den Shop
        Kommando.Parameters("@kSprache").Direction = ParameterDirection.Input  ' Sprache für Bestellung 1=Deutsch 2=Englisch
        Kommando.Parameters("@fGutschein").Direction = ParameterDirection.Input  ' fGutschein in der EUSt
        Kommando.Parameters("@dGedruckt").Direction = ParameterDirection.Input  ' Druckdatum
        Kommando.Parameters("@dMailVersandt").Direction = ParameterDirection.Input  ' Kennzeichen das eine EMail versendet worden ist
        Kommando.Parameters("@cInetBestellnr").Direction = ParameterDirection.Input  ' Internetbestellnummer, Shop BEstellnummer
        Kommando.Parameters("@kZahlungsArt").Direction = ParameterDirection.Input  ' Zahlungsart
        Kommando.Parameters("@kLieferAdresse").Direction = ParameterDirection.Input  ' Lieferadresse
        Kommando.Parameters("@kRechnungsAdresse").Direction = ParameterDirection.Input  ' Rechnungsdresse
        Kommando.Parameters("@nIGL").Direction = ParameterDirection.Input ' Innergemeinschaftliche Lieferung
        Kommando.Parameters("@nUStFrei").Direction = ParameterDirection.Input ' USt. komplett frei?
        Kommando.Parameters("@cStatus").Direction = ParameterDirection.Input  ' Status der Bestellung
        Kommando.Parameters("@dVersandMail").Direction = ParameterDirection.Input  ' Datum der Versand-Mail
        Kommando.Parameters("@dZahlungsMail").Direction = ParameterDirection.Input  ' Datum der Zahlungs-Mail
        Kommando.Parameters("@cUserName").Direction = ParameterDirection.Input  ' Legt den User fest, der die Bestellung gemacht hat. Standard ist der aktuelle User
        Kommando.Parameters("@cVerwendungszweck").Direction = ParameterDirection.Input  '  Verwendungszweck
        Kommando.Parameters("@fSkonto").Direction = ParameterDirection.Input  '  Skonto in Prozent
        Kommando.Parameters("@kColor").Direction = ParameterDirection.Input  '  FarbKz
        Kommando.Parameters("@nStorno").Direction = ParameterDirection.Input  '  Storno Ja-Nein
        Kommando.Parameters("@cModulID").Direction = ParameterDirection.Input
        Kommando.Parameters("@nZahlungsTyp").Direction = ParameterDirection.Input
        Kommando.Parameters("@nHatUpload").Direction = ParameterDirection.Input
        Kommando.Parameters("@fZusatzGewicht").Direction = ParameterDirection.Input
        Kommando.Parameters("@nKomplettAusgeliefert").Direction = ParameterDirection.Input
        Kommando.Parameters("@dBezahlt").Direction = ParameterDirection.Input
        Kommando.Parameters("@kSplitBestellung").Direction = ParameterDirection.Input
        Kommando.Parameters("@cPUIZahlungsdaten").Direction = ParameterDirection.Input
        Kommando.Parameters("@nPrio").Direction = ParameterDirection.Input
        Kommando.Parameters("@cVersandlandISO").Direction = ParameterDirection.Input
        Kommando.Parameters("@nPremium").Direction = ParameterDirection.Input
        Kommando.Parameters("@kRueckhalteGrund").Direction = ParameterDirection.Input
        Kommando.Parameters("@cUstId").Direction = ParameterDirection.Input


        ' Open sits outside the Try, so if the connection cannot be opened the exception leaves
        ' the method directly and Finally does not run; at that point nothing is open that would
        ' need closing.
        Verbindung.Open()
        Try
            ' ExecuteNonQuery runs the procedure and writes output values back into their
            ' parameters. Any error raised by the procedure surfaces here as an exception, the
            ' return assignment below is skipped, and the caller receives no key.
            Kommando.ExecuteNonQuery()

            ' Rückgabe Auftragsnummer
            spBestellungAnlegenAb11 = Kommando.Parameters("@kBestellung").Value
        Finally
            ' Closing in Finally releases the connection on both success and failure; an exception
            ' from ExecuteNonQuery still propagates to the caller after the close.
            Verbindung.Close()
        End Try

    End Function

End Class
