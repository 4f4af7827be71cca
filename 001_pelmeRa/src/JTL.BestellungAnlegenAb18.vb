' Writes sales orders into the Verkauf schema of a SQL Server database. BestellungAnlegenAb18
' creates the order header in tAuftrag and returns its new key. VerkaufAdresseAnlegen and
' BestellpositionAnlegen add address and position rows that take such a key as kAuftrag, and
' BestellpositionAendern rewrites an existing position. Every function opens its own SqlConnection
' from the passed connection string, so no transaction spans the calls, and rows already written
' stay when a later call fails. Text values go in as command parameters, while numbers and dates
' are concatenated into the SQL text, and Option Strict Off lets the Decimals, Objects and query
' results below convert implicitly.
Option Strict Off
Imports System.Data.SqlClient

Partial Public Class JTL

    ''' <summary>
    ''' Inserts one order header and returns the key SQL Server generated for it, or 0 if anything
    ''' from opening the connection to reading the key throws. kBenutzer is written twice, once as
    ''' kBenutzer and once as kBenutzerErstellt. dErstellt comes from GETDATE() on the server, not
    ''' from a parameter.
    ''' </summary>
    Public Shared Function BestellungAnlegenAb18(dbString As String, kBenutzer As Integer, kKunde As Integer, cAuftragsNr As String, nType As Integer,
        kShopauftrag As Integer, nBeschreibung As Integer, cInet As String, cWaehrung As String, fFaktor As Decimal, kShop As Integer,
        kFirmaHistory As Integer, kPlattform As Integer, kSprache As Integer, cExterneAuftragsnummer As String, nSteuereinstellung As Integer,
        cEbayUsername As String, cShopZahlungsmodul As String, nHatUpload As Integer, fZusatzGewicht As Decimal, cVersandlandISO As String,
        cVersandlandBundeslandKuerzel As String, cVersandlandWaehrung As String, fVersandlandWaehrungFaktor As Decimal, kVersandArt As Integer,
        nZahlungszielTage As Integer, dVoraussichtlichesLieferdatum As String, dAuslieferdatum As String, fSkonto As Decimal, nSkontoTage As Integer,
        kVorgangsstatus As Integer, nStorno As Integer, nKomplettAusgeliefert As Integer, nLieferPrioritaet As Integer, nPremiumVersand As Integer,
        kRueckhaltegrund As Integer, kZahlungsart As Integer, kWarenlager As Integer, nIstExterneRechnung As Integer, nIstReadOnly As Integer,
        nMaxLiefertage As Integer, cOutboundId As String, kFulfillmentLieferant As Integer, cUstId As String, nArchiv As Integer, nReserviert As Integer,
        nDebitorennr As Integer, nAuftragStatus As Integer, cKundenAuftragsnummer As String, cAmazonServiceLevel As String, dExternesErstelldatum As String,
        kFarbe As Integer, fFinanzierungskosten As Decimal, kAuftragQuelle As Integer, nAuftragQuelleAktion As Integer, kArtikelKarton As Integer,
        cKundenNr As String, kKundengruppe As Integer, dErstelltWawi As String, dAuslieferungAb As String, cKundeUstId As String, nPending As Integer)

        ' The Using block closes the connection on both paths, whether the function returns the
        ' new key or 0 from the Catch.
        Using connection = New SqlClient.SqlConnection(dbString)

            ' Only this function in the class catches exceptions, so a caller has to check for 0
            ' before passing the result on as kAuftrag for address or position rows.
            Try
                connection.Open()

                ' Each Decimal is turned into text by the current culture and any comma is swapped
                ' for a dot, so fFaktor 1.5 under a German culture becomes "1,5", then "1.5",
                ' which SQL reads as a number. A date string that is empty, or Nothing (VB
                ' compares Nothing as equal to String.Empty), writes NULL. Any other date string
                ' is parsed by Convert.ToDateTime and written back as a quoted literal in the
                ' current culture's date format.
                Dim sQuery As String = "INSERT INTO Verkauf.tAuftrag (kBenutzer, kKunde, cAuftragsNr, nType, dErstellt, kShopauftrag, " +
                    "nBeschreibung, cInet, cWaehrung, fFaktor, kShop, kFirmaHistory, kPlattform, kSprache, cExterneAuftragsnummer, " +
                    "nSteuereinstellung, cEbayUsername, cShopZahlungsmodul, nHatUpload, fZusatzGewicht, cVersandlandISO, cVersandlandBundeslandKuerzel, " +
                    "cVersandlandWaehrung, fVersandlandWaehrungFaktor, kVersandArt, nZahlungszielTage, dVoraussichtlichesLieferdatum, " +
                    "dAuslieferdatum, fSkonto, nSkontoTage, kVorgangsstatus, nStorno, nKomplettAusgeliefert, nLieferPrioritaet, " +
                    "nPremiumVersand, kRueckhaltegrund, kZahlungsart, kWarenlager, nIstExterneRechnung, nIstReadOnly, nMaxLiefertage, " +
                    "cOutboundId, kFulfillmentLieferant, cUstId, nArchiv, nReserviert, nDebitorennr, nAuftragStatus, cKundenAuftragsnummer, " +
                    "cAmazonServiceLevel, dExternesErstelldatum, kFarbe, fFinanzierungskosten, kAuftragQuelle, nAuftragQuelleAktion, " +
                    "kArtikelKarton, cKundenNr, kKundengruppe, dErstelltWawi, dAuslieferungAb, cKundeUstId, nPending, kBenutzerErstellt) " +
                    "VALUES (" & kBenutzer & ", " & kKunde & ", @cAuftragsNr, " & nType & ", GETDATE(), " &
                    kShopauftrag & ", " & nBeschreibung & ", @cInet, @cWaehrung, " & Replace(fFaktor, ",", ".") & ", " & kShop & ", " & kFirmaHistory &
                    ", " & kPlattform & ", " & kSprache & ", @cExterneAuftragsnummer, " & nSteuereinstellung & ", @cEbayUsername" &
                    ", @cShopZahlungsmodul, " & nHatUpload & ", " & Replace(fZusatzGewicht, ",", ".") & ", @cVersandlandISO, @cVersandlandBundeslandKuerzel" &
                    ", @cVersandlandWaehrung, " & Replace(fVersandlandWaehrungFaktor, ",", ".") & ", " & kVersandArt & ", " & nZahlungszielTage & ", " &
                    If(dVoraussichtlichesLieferdatum <> String.Empty, "'" & Convert.ToDateTime(dVoraussichtlichesLieferdatum) & "'", "NULL") & ", " &
                    If(dAuslieferdatum <> String.Empty, "'" & Convert.ToDateTime(dAuslieferdatum) & "'", "NULL") & ", " & Replace(fSkonto, ",", ".") & ", " & nSkontoTage & ", " &
                    kVorgangsstatus & ", " & nStorno & ", " & nKomplettAusgeliefert & ", " & nLieferPrioritaet & ", " & nPremiumVersand & ", " &
                    kRueckhaltegrund & ", " & kZahlungsart & ", " & kWarenlager & ", " & nIstExterneRechnung & ", " & nIstReadOnly & ", " &
                    nMaxLiefertage & ", @cOutboundId, " & kFulfillmentLieferant & ", @cUstId, " & nArchiv & ", " & nReserviert &
                    ", " & nDebitorennr & ", " & nAuftragStatus & ", @cKundenAuftragsnummer, @cAmazonServiceLevel, " &
                    If(dExternesErstelldatum <> String.Empty, "'" & Convert.ToDateTime(dExternesErstelldatum) & "'", "NULL") & ", " & kFarbe & ", " &
                    Replace(fFinanzierungskosten, ",", ".") & ", " & kAuftragQuelle & ", " & nAuftragQuelleAktion & ", " & kArtikelKarton &
                    ", @cKundenNr, " & kKundengruppe & ", " & If(dErstelltWawi <> String.Empty, "'" & Convert.ToDateTime(dErstelltWawi) & "'", "NULL") & ", " &
                    If(dAuslieferungAb <> String.Empty, "'" & Convert.ToDateTime(dAuslieferungAb) & "'", "NULL") & ", @cKundeUstId, " & nPending & ", " & kBenutzer & ");" &
                    "SELECT SCOPE_IDENTITY();"

                ' The batch ends with SELECT SCOPE_IDENTITY(), so the command returns the identity
                ' created by this INSERT in the same scope, not one created by a trigger.
                Dim command As New SqlClient.SqlCommand(sQuery, connection)

                ' Every @ placeholder in the SQL text gets a value here, and Nothing becomes an
                ' empty string, so these columns receive '' rather than NULL and no parameter is
                ' left without a value.
                command.Parameters.AddWithValue("@cAuftragsNr", If(cAuftragsNr, String.Empty))
                command.Parameters.AddWithValue("@cInet", If(cInet, String.Empty))
                command.Parameters.AddWithValue("@cWaehrung", If(cWaehrung, String.Empty))
                command.Parameters.AddWithValue("@cExterneAuftragsnummer", If(cExterneAuftragsnummer, String.Empty))
                command.Parameters.AddWithValue("@cEbayUsername", If(cEbayUsername, String.Empty))
                command.Parameters.AddWithValue("@cShopZahlungsmodul", If(cShopZahlungsmodul, String.Empty))
                command.Parameters.AddWithValue("@cVersandlandISO", If(cVersandlandISO, String.Empty))
                command.Parameters.AddWithValue("@cVersandlandBundeslandKuerzel", If(cVersandlandBundeslandKuerzel, String.Empty))
                command.Parameters.AddWithValue("@cVersandlandWaehrung", If(cVersandlandWaehrung, String.Empty))
                command.Parameters.AddWithValue("@cOutboundId", If(cOutboundId, String.Empty))
                command.Parameters.AddWithValue("@cUstId", If(cUstId, String.Empty))
                command.Parameters.AddWithValue("@cKundenAuftragsnummer", If(cKundenAuftragsnummer, String.Empty))
                command.Parameters.AddWithValue("@cAmazonServiceLevel", If(cAmazonServiceLevel, String.Empty))
                command.Parameters.AddWithValue("@cKundenNr", If(cKundenNr, String.Empty))
                command.Parameters.AddWithValue("@cKundeUstId", If(cKundeUstId, String.Empty))

                ' SCOPE_IDENTITY arrives as a Decimal boxed in an Object, and with Option Strict
                ' Off it is converted to Integer on assignment, so 1234D becomes 1234.
                Dim kAuftrag As Integer = command.ExecuteScalar()

                connection.Close()

                Return kAuftrag

            Catch ex As Exception

                ' The exception is reported only as its message on the console, and the caller
                ' sees 0 instead.
                Console.WriteLine(ex.Message)

                Return 0
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Adds one address row for an order and returns the row count that ExecuteNonQuery reports, 1
    ''' when the insert succeeds; this is not a key. There is no Try here, so a failed open or
    ''' insert throws to the caller.
    ''' </summary>
    Public Shared Function VerkaufAdresseAnlegen(dbString As String, kAuftrag As Integer, kKunde As Integer, cFirma As String, cAnrede As String, cTitel As String, cVorname As String, cName As String, cStrasse As String, cPLZ As String, cOrt As String, cLand As String, cTel As String, cZusatz As String, cAdressZusatz As String, cPostID As String, cMobil As String, cMail As String, cFax As String, cBundesland As String, cISO As String, nTyp As Integer, nZolldokumenteErforderlich As Integer)
        Using connection = New SqlClient.SqlConnection(dbString)

            connection.Open()

            ' kAuftrag, kKunde, nTyp and nZolldokumenteErforderlich are written as quoted literals
            ' such as '42', and SQL Server converts them to the column types implicitly.
            Dim sQuery As String = "INSERT INTO Verkauf.tAuftragAdresse (kAuftrag, kKunde, cFirma, cAnrede, cTitel, cVorname, cName, cStrasse, cPLZ, cOrt, cLand, cTel, cZusatz, cAdressZusatz, cPostID, cMobil, cMail, cFax, cBundesland, cISO, nTyp, nZolldokumenteErforderlich) " +
                "VALUES ('" & kAuftrag & "', '" & kKunde & "', @cFirma , @cAnrede, @cTitel, @cVorname, @cName, @cStrasse, @cPLZ, @cOrt, @cLand, @cTel, @cZusatz, @cAdressZusatz, @cPostID, @cMobil, " &
                "@cMail, @cFax, @cBundesland, @cISO, '" & nTyp & "', '" & nZolldokumenteErforderlich & "');"

            Dim command As New SqlClient.SqlCommand(sQuery, connection)

            'Replace all nothings in a string with the value System.DBNull.Value
            command.Parameters.AddWithValue("@cFirma", If(cFirma Is Nothing, DBNull.Value, cFirma))
            command.Parameters.AddWithValue("@cAnrede", If(cAnrede Is Nothing, DBNull.Value, cAnrede))
            command.Parameters.AddWithValue("@cTitel", If(cTitel Is Nothing, DBNull.Value, cTitel))
            command.Parameters.AddWithValue("@cVorname", If(cVorname Is Nothing, DBNull.Value, cVorname))
            command.Parameters.AddWithValue("@cName", If(cName Is Nothing, DBNull.Value, cName))
            command.Parameters.AddWithValue("@cStrasse", If(cStrasse Is Nothing, DBNull.Value, cStrasse))
            command.Parameters.AddWithValue("@cPLZ", If(cPLZ Is Nothing, DBNull.Value, cPLZ))
            command.Parameters.AddWithValue("@cOrt", If(cOrt Is Nothing, DBNull.Value, cOrt))
            command.Parameters.AddWithValue("@cZusatz", If(cZusatz Is Nothing, DBNull.Value, cZusatz))
            command.Parameters.AddWithValue("@cAdressZusatz", If(cAdressZusatz Is Nothing, DBNull.Value, cAdressZusatz))
            command.Parameters.AddWithValue("@cPostID", If(cPostID Is Nothing, DBNull.Value, cPostID))

            ' Country, contact and state fields follow a different rule from the name and street
            ' fields above. Nothing becomes an empty string, so these columns never receive NULL
            ' from this function, while the fields above can.
            command.Parameters.AddWithValue("@cLand", If(cLand, String.Empty))
            command.Parameters.AddWithValue("@cTel", If(cTel, String.Empty))
            command.Parameters.AddWithValue("@cMobil", If(cMobil, String.Empty))
            command.Parameters.AddWithValue("@cMail", If(cMail, String.Empty))
            command.Parameters.AddWithValue("@cFax", If(cFax, String.Empty))
            command.Parameters.AddWithValue("@cBundesland", If(cBundesland, String.Empty))
            command.Parameters.AddWithValue("@cISO", If(cISO, String.Empty))

            ' nAdresse holds the affected row count, not the new address key.
            Dim nAdresse As Integer = command.ExecuteNonQuery()

            connection.Close()

            Return nAdresse
        End Using
    End Function

    ''' <summary>
    ''' Adds one position under kAuftrag and returns its generated key, read through SCOPE_IDENTITY
    ''' in the same batch as the header insert does. Exceptions propagate to the caller.
    ''' </summary>
    Public Shared Function BestellpositionAnlegen(dbString As String, kArtikel As Integer, kAuftrag As Integer, cArtNr As String, nReserviert As Integer, cName As String, cHinweis As String, fAnzahl As Decimal, fEkNetto As Decimal, fVkNetto As Decimal, fRabatt As Decimal, fMwSt As Decimal, nSort As Integer, cNameStandard As String, kSteuerklasse As Integer, nType As Integer, cEinheit As String, nHatUpload As Integer, kKonfigVater As Integer, kKonfigItem As Integer, kAmazonBestellungPos As Integer, kAuftragStueckliste As Integer, kEbayTransaction As Integer, fFaktor As Decimal, kSteuerschluessel As Integer, fWertNettoGesamtFixiert As Decimal, fWertBruttoGesamtFixiert As Decimal, cFNSKU As String)
        Using connection = New SqlClient.SqlConnection(dbString)

            connection.Open()

            ' The five optional references kKonfigVater, kKonfigItem, kAmazonBestellungPos,
            ' kAuftragStueckliste and kEbayTransaction use 0 to mean none. A 0 writes NULL, and
            ' any other value is written as its digits, so kKonfigVater 17 puts 17 in the text.
            ' Decimals get the same comma-to-dot swap as in the header and are quoted, so fAnzahl
            ' 2.5 under a German culture ends up as '2.5'.
            Dim sQuery As String = "INSERT INTO Verkauf.tAuftragPosition (kArtikel, kAuftrag, cArtNr, nReserviert, cName, cHinweis, fAnzahl, fEkNetto, fVkNetto, fRabatt, fMwSt, nSort, cNameStandard, kSteuerklasse, nType, cEinheit, nHatUpload, kKonfigVater, kKonfigItem, kAmazonBestellungPos, kAuftragStueckliste, kEbayTransaction, fFaktor, kSteuerschluessel, fWertNettoGesamtFixiert, fWertBruttoGesamtFixiert, cFNSKU) " &
                "VALUES ('" & kArtikel & "', '" & kAuftrag & "', @cArtNr, '" & nReserviert & "', @cName, @cHinweis, '" & Replace(fAnzahl, ",", ".") & "', '" & Replace(fEkNetto, ",", ".") & "', '" & Replace(fVkNetto, ",", ".") & "', '" & Replace(fRabatt, ",", ".") & "', '" & Replace(fMwSt, ",", ".") & "', '" & nSort & "', @cNameStandard, '" & kSteuerklasse & "', '" & nType & "', @cEinheit, '" &
                nHatUpload & "', " & If(kKonfigVater <> 0, kKonfigVater, "NULL") & ", " & If(kKonfigItem <> 0, kKonfigItem, "NULL") & ", " & If(kAmazonBestellungPos <> 0, kAmazonBestellungPos, "NULL") & ", " & If(kAuftragStueckliste <> 0, kAuftragStueckliste, "NULL") & ", " & If(kEbayTransaction <> 0, kEbayTransaction, "NULL") & ", '" & Replace(fFaktor, ",", ".") & "', '" & kSteuerschluessel & "', '" & Replace(fWertNettoGesamtFixiert, ",", ".") & "', '" & Replace(fWertBruttoGesamtFixiert, ",", ".") & "', @cFNSKU);" & "Select SCOPE_IDENTITY();"

            Dim command As New SqlClient.SqlCommand(sQuery, connection)

            ' cName and cNameStandard are passed as given. The other text parameters below map
            ' Nothing to an empty string.
            command.Parameters.AddWithValue("@cName", cName)
            command.Parameters.AddWithValue("@cNameStandard", cNameStandard)
            command.Parameters.AddWithValue("@cArtNr", If(cArtNr, String.Empty))
            command.Parameters.AddWithValue("@cHinweis", If(cHinweis, String.Empty))
            command.Parameters.AddWithValue("@cEinheit", If(cEinheit, String.Empty))
            command.Parameters.AddWithValue("@cFNSKU", If(cFNSKU, String.Empty))

            ' The SCOPE_IDENTITY result goes through the same implicit Object-to-Integer
            ' conversion as in the header insert.
            Dim kAuftragPosition As Integer = command.ExecuteScalar()

            connection.Close()

            Return kAuftragPosition
        End Using
    End Function

    ''' <summary>
    ''' Overwrites the position whose key is kAuftragPosition and returns the affected row count: 1
    ''' when that key exists and 0 when it does not. Only columns in the SET list change, so
    ''' kAuftrag, nReserviert, kAmazonBestellungPos, kEbayTransaction and cFNSKU keep their stored
    ''' values.
    ''' </summary>
    Public Shared Function BestellpositionAendern(dbString As String, kAuftragPosition As Integer, kArtikel As Integer, cArtNr As String, cName As String, cHinweis As String, fAnzahl As Decimal, fEkNetto As Decimal, fVkNetto As Decimal, fRabatt As Decimal, fMwSt As Decimal, nSort As Integer, cNameStandard As String, kSteuerklasse As Integer, nType As Integer, cEinheit As String, nHatUpload As Integer, kKonfigVater As Integer, kKonfigItem As Integer, kAuftragStueckliste As Integer, fFaktor As Decimal, kSteuerschluessel As Integer, fWertNettoGesamtFixiert As Decimal, fWertBruttoGesamtFixiert As Decimal)
        Using connection = New SqlClient.SqlConnection(dbString)

            connection.Open()

            ' A 0 for kKonfigVater, kKonfigItem or kAuftragStueckliste clears that reference to
            ' NULL, so a caller must pass the current value to keep it. Decimals again have their
            ' comma swapped for a dot and are quoted, and the WHERE clause matches the key as a
            ' quoted literal.
            Dim sQuery As String = "UPDATE Verkauf.tAuftragPosition SET " &
                "kArtikel = '" & kArtikel & "', cArtNr = @cArtNr, cName = @cName, cHinweis = @cHinweis, fAnzahl = '" & Replace(fAnzahl, ",", ".") & "', " &
                "fEkNetto = '" & Replace(fEkNetto, ",", ".") & "', fVkNetto = '" & Replace(fVkNetto, ",", ".") & "', fRabatt = '" & Replace(fRabatt, ",", ".") & "', fMwSt = '" & Replace(fMwSt, ",", ".") & "', nSort = '" & CStr(nSort) & "', " &
                "cNameStandard = @cNameStandard, kSteuerklasse = '" & kSteuerklasse & "', nType = '" & nType & "', cEinheit = @cEinheit, nHatUpload = '" & CStr(nHatUpload) & "', " &
                "kKonfigVater = " & If(kKonfigVater <> 0, kKonfigVater, "NULL") & ", kKonfigItem = " & If(kKonfigItem <> 0, kKonfigItem, "NULL") & ", kAuftragStueckliste = " & If(kAuftragStueckliste <> 0, kAuftragStueckliste, "NULL") & ", fFaktor = '" & Replace(fFaktor, ",", ".") &
                "', kSteuerschluessel = '" & kSteuerschluessel & "', fWertNettoGesamtFixiert = '" & Replace(fWertNettoGesamtFixiert, ",", ".") & "', fWertBruttoGesamtFixiert = '" & Replace(fWertBruttoGesamtFixiert, ",", ".") & "' WHERE kAuftragPosition = '" & kAuftragPosition & "'"

            Dim command As New SqlClient.SqlCommand(sQuery, connection)

            ' Here every text column, including cName and cNameStandard, turns Nothing into an
            ' empty string before the update.
            command.Parameters.AddWithValue("@cArtNr", If(cArtNr, String.Empty))
            command.Parameters.AddWithValue("@cName", If(cName, String.Empty))
            command.Parameters.AddWithValue("@cHinweis", If(cHinweis, String.Empty))
            command.Parameters.AddWithValue("@cNameStandard", If(cNameStandard, String.Empty))
            command.Parameters.AddWithValue("@cEinheit", If(cEinheit, String.Empty))

            ' nErfolg is the row count from ExecuteNonQuery, and no exception handling wraps it,
            ' so database errors reach the caller.
            Dim nErfolg As Integer = command.ExecuteNonQuery()

            connection.Close()

            Return nErfolg
        End Using
    End Function

End Class
