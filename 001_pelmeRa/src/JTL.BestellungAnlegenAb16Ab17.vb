' Creates order header rows in the Verkauf.tAuftrag table of a SQL Server database and returns the
' new row's identity key. Both shared functions take every column value as a separate argument and
' open their own connection from the given connection string. Each sends one batch that inserts
' the row and selects SCOPE_IDENTITY(), then returns that value as an Integer. They share no
' state, so they can be called in any order. The first also writes nIstDropshipping and lets
' errors reach the caller; the second omits that column and turns errors raised after the
' connection is built into a console message and a return value of 0.
Partial Public Class JTL

#Region "Wawision Datenbank"

    ''' <summary>
    ''' Inserts one order row, including nIstDropshipping, and returns its new identity. String
    ''' arguments may be Nothing and are stored as empty strings. The five date arguments are text
    ''' that is either empty, which is stored as NULL, or parsable by Convert.ToDateTime. Nothing
    ''' here handles errors, so any failure to open the connection, parse a date or run the insert
    ''' is thrown to the caller.
    ''' </summary>
    Public Shared Function BestellungAnlegenAb16(dbString As String, ByVal kBenutzer As Integer, ByVal kKunde As Integer, ByVal cAuftragsNr As String, ByVal nType As Integer, ByVal kShopauftrag As Integer, ByVal nBeschreibung As Integer, ByVal cInet As String, ByVal cWaehrung As String, ByVal fFaktor As Decimal, ByVal kShop As Integer, ByVal kFirmaHistory As Integer, ByVal kPlattform As Integer, ByVal kSprache As Integer,
                                                 ByVal cExterneAuftragsnummer As String, ByVal nSteuereinstellung As Integer, ByVal cEbayUsername As String, ByVal cShopZahlungsmodul As String, ByVal nHatUpload As Integer, ByVal fZusatzGewicht As Decimal, ByVal cVersandlandISO As String, ByVal cVersandlandBundeslandKuerzel As String, ByVal cVersandlandWaehrung As String,
                                                 ByVal fVersandlandWaehrungFaktor As Decimal, ByVal kVersandArt As Integer, ByVal nZahlungszielTage As Integer, ByVal dVoraussichtlichesLieferdatum As String, ByVal dAuslieferdatum As String, ByVal fSkonto As Decimal, ByVal nSkontoTage As Integer, ByVal kVorgangsstatus As Integer, ByVal nStorno As Integer, ByVal nKomplettAusgeliefert As Integer,
                                                 ByVal nLieferPrioritaet As Integer, ByVal nPremiumVersand As Integer, ByVal kRueckhaltegrund As Integer, ByVal kZahlungsart As Integer, ByVal kWarenlager As Integer, ByVal nIstExterneRechnung As Integer, ByVal nIstReadOnly As Integer, ByVal nMaxLiefertage As Integer, ByVal cOutboundId As String, ByVal kFulfillmentLieferant As Integer, ByVal cUstId As String,
                                                 ByVal nArchiv As Integer, ByVal nReserviert As Integer, ByVal nDebitorennr As Integer, ByVal nAuftragStatus As Integer, ByVal cKundenAuftragsnummer As String, ByVal cAmazonServiceLevel As String, ByVal dExternesErstelldatum As String, ByVal kFarbe As Integer, ByVal fFinanzierungskosten As Decimal, ByVal kAuftragQuelle As Integer,
                                                 ByVal nAuftragQuelleAktion As Integer, ByVal kArtikelKarton As Integer, ByVal cKundenNr As String, ByVal kKundengruppe As Integer, ByVal dErstelltWawi As String, ByVal dAuslieferungAb As String, ByVal cKundeUstId As String, ByVal nIstDropshipping As Integer, ByVal nPending As Integer)

        ' The Using block disposes the connection on every exit, including the Return below and
        ' any exception, so no connection stays open after the function ends.
        Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbString)
            ' Each call opens its own connection and keeps nothing between calls, so a caller that
            ' inserts many orders opens one connection per order.
            con.Open()
            ' The column list and the VALUES list are matched by position, so adding or removing a
            ' column means editing both lists at the same place. dErstellt is not a parameter; it
            ' takes the server clock through GETDATE(). SELECT SCOPE_IDENTITY() sits in the same
            ' batch, so it is in the same scope as the INSERT and yields the key of this row, not
            ' a key created by a trigger or another session.
            Dim sql As String = "INSERT INTO Verkauf.tAuftrag (kBenutzer, kKunde, cAuftragsNr, nType, dErstellt, kShopauftrag, nBeschreibung, cInet, cWaehrung, fFaktor, kShop, kFirmaHistory, kPlattform, kSprache, cExterneAuftragsnummer, nSteuereinstellung, cEbayUsername, cShopZahlungsmodul, " &
                                            "nHatUpload, fZusatzGewicht, cVersandlandISO, cVersandlandBundeslandKuerzel, cVersandlandWaehrung, fVersandlandWaehrungFaktor, kVersandArt, nZahlungszielTage, dVoraussichtlichesLieferdatum, dAuslieferdatum, fSkonto, nSkontoTage, kVorgangsstatus, nStorno, nKomplettAusgeliefert, nLieferPrioritaet, nPremiumVersand, kRueckhaltegrund, kZahlungsart, " &
                                            "kWarenlager, nIstExterneRechnung, nIstReadOnly, nMaxLiefertage, cOutboundId, kFulfillmentLieferant, cUstId, nArchiv, nReserviert, nDebitorennr, nAuftragStatus, cKundenAuftragsnummer, cAmazonServiceLevel, dExternesErstelldatum, kFarbe, fFinanzierungskosten, kAuftragQuelle, nAuftragQuelleAktion, kArtikelKarton, cKundenNr, kKundengruppe, " &
                                            "dErstelltWawi, dAuslieferungAb, cKundeUstId, nIstDropshipping, nPending) VALUES (@kBenutzer, @kKunde, @cAuftragsNr, @nType, GETDATE(), @kShopauftrag, @nBeschreibung, @cInet, @cWaehrung, @fFaktor, @kShop, @kFirmaHistory, @kPlattform, @kSprache, @cExterneAuftragsnummer, @nSteuereinstellung, @cEbayUsername, @cShopZahlungsmodul, " &
                                            "@nHatUpload, @fZusatzGewicht, @cVersandlandISO, @cVersandlandBundeslandKuerzel, @cVersandlandWaehrung, @fVersandlandWaehrungFaktor, @kVersandArt, @nZahlungszielTage, @dVoraussichtlichesLieferdatum, @dAuslieferdatum, @fSkonto, @nSkontoTage, @kVorgangsstatus, @nStorno, @nKomplettAusgeliefert, @nLieferPrioritaet, @nPremiumVersand, @kRueckhaltegrund, @kZahlungsart, " &
                                            "@kWarenlager, @nIstExterneRechnung, @nIstReadOnly, @nMaxLiefertage, @cOutboundId, @kFulfillmentLieferant, @cUstId, @nArchiv, @nReserviert, @nDebitorennr, @nAuftragStatus, @cKundenAuftragsnummer, @cAmazonServiceLevel, @dExternesErstelldatum, @kFarbe, @fFinanzierungskosten, @kAuftragQuelle, @nAuftragQuelleAktion, @kArtikelKarton, @cKundenNr, @kKundengruppe, " &
                                            "@dErstelltWawi, @dAuslieferungAb, @cKundeUstId, @nIstDropshipping, @nPending);" &
                                            "SELECT SCOPE_IDENTITY();"

            ' Parameters are matched by name, so the order of the AddWithValue calls below does
            ' not matter. Every @name in the SQL text must still get a parameter here, or the
            ' server rejects the batch because a value was not supplied.
            Dim cmd As New SqlClient.SqlCommand(sql, con)
            ' AddWithValue takes the SQL type from the .NET type of the value: Integer goes as
            ' int, Decimal as decimal, String as nvarchar and DateTime as datetime.
            cmd.Parameters.AddWithValue("@kBenutzer", kBenutzer)
            cmd.Parameters.AddWithValue("@kKunde", kKunde)
            ' If(x, String.Empty) replaces Nothing with an empty string. A parameter whose value
            ' is Nothing counts as not supplied and makes the command fail, so string columns
            ' written here never receive NULL.
            cmd.Parameters.AddWithValue("@cAuftragsNr", If(cAuftragsNr, String.Empty))
            cmd.Parameters.AddWithValue("@nType", nType)
            cmd.Parameters.AddWithValue("@kShopauftrag", kShopauftrag)
            cmd.Parameters.AddWithValue("@nBeschreibung", nBeschreibung)
            cmd.Parameters.AddWithValue("@cInet", If(cInet, String.Empty))
            cmd.Parameters.AddWithValue("@cWaehrung", If(cWaehrung, String.Empty))
            ' For Decimal arguments, AddWithValue takes precision and scale from the value itself.
            ' For example, 1.25 is sent with scale 2, and the column's declared scale then decides
            ' what is stored.
            cmd.Parameters.AddWithValue("@fFaktor", fFaktor)
            cmd.Parameters.AddWithValue("@kShop", kShop)
            cmd.Parameters.AddWithValue("@kFirmaHistory", kFirmaHistory)
            cmd.Parameters.AddWithValue("@kPlattform", kPlattform)
            cmd.Parameters.AddWithValue("@kSprache", kSprache)
            cmd.Parameters.AddWithValue("@cExterneAuftragsnummer", If(cExterneAuftragsnummer, String.Empty))
            cmd.Parameters.AddWithValue("@nSteuereinstellung", nSteuereinstellung)
            cmd.Parameters.AddWithValue("@cEbayUsername", If(cEbayUsername, String.Empty))
            cmd.Parameters.AddWithValue("@cShopZahlungsmodul", If(cShopZahlungsmodul, String.Empty))
            cmd.Parameters.AddWithValue("@nHatUpload", nHatUpload)
            cmd.Parameters.AddWithValue("@fZusatzGewicht", fZusatzGewicht)
            cmd.Parameters.AddWithValue("@cVersandlandISO", If(cVersandlandISO, String.Empty))
            cmd.Parameters.AddWithValue("@cVersandlandBundeslandKuerzel", If(cVersandlandBundeslandKuerzel, String.Empty))
            cmd.Parameters.AddWithValue("@cVersandlandWaehrung", If(cVersandlandWaehrung, String.Empty))
            cmd.Parameters.AddWithValue("@fVersandlandWaehrungFaktor", fVersandlandWaehrungFaktor)
            cmd.Parameters.AddWithValue("@kVersandArt", kVersandArt)
            cmd.Parameters.AddWithValue("@nZahlungszielTage", nZahlungszielTage)
            ' An empty string gives DBNull.Value, so the column is stored as NULL. In VB a string
            ' that is Nothing compares equal to String.Empty, so Nothing also yields NULL. Any
            ' other text is parsed by Convert.ToDateTime under the current culture and throws
            ' FormatException if it is not a date. CObj makes both branches of If type Object, so
            ' the expression has one result type to pass to AddWithValue. The other four date
            ' parameters use the same pattern.
            cmd.Parameters.AddWithValue("@dVoraussichtlichesLieferdatum", If(dVoraussichtlichesLieferdatum <> String.Empty, CObj(Convert.ToDateTime(dVoraussichtlichesLieferdatum)), DBNull.Value))
            cmd.Parameters.AddWithValue("@dAuslieferdatum", If(dAuslieferdatum <> String.Empty, CObj(Convert.ToDateTime(dAuslieferdatum)), DBNull.Value))
            cmd.Parameters.AddWithValue("@fSkonto", fSkonto)
            cmd.Parameters.AddWithValue("@nSkontoTage", nSkontoTage)
            cmd.Parameters.AddWithValue("@kVorgangsstatus", kVorgangsstatus)
            cmd.Parameters.AddWithValue("@nStorno", nStorno)
            cmd.Parameters.AddWithValue("@nKomplettAusgeliefert", nKomplettAusgeliefert)
            cmd.Parameters.AddWithValue("@nLieferPrioritaet", nLieferPrioritaet)
            cmd.Parameters.AddWithValue("@nPremiumVersand", nPremiumVersand)
            cmd.Parameters.AddWithValue("@kRueckhaltegrund", kRueckhaltegrund)
            cmd.Parameters.AddWithValue("@kZahlungsart", kZahlungsart)
            cmd.Parameters.AddWithValue("@kWarenlager", kWarenlager)
            cmd.Parameters.AddWithValue("@nIstExterneRechnung", nIstExterneRechnung)
            cmd.Parameters.AddWithValue("@nIstReadOnly", nIstReadOnly)
            cmd.Parameters.AddWithValue("@nMaxLiefertage", nMaxLiefertage)
            cmd.Parameters.AddWithValue("@cOutboundId", If(cOutboundId, String.Empty))
            cmd.Parameters.AddWithValue("@kFulfillmentLieferant", kFulfillmentLieferant)
            cmd.Parameters.AddWithValue("@cUstId", If(cUstId, String.Empty))
            cmd.Parameters.AddWithValue("@nArchiv", nArchiv)
            cmd.Parameters.AddWithValue("@nReserviert", nReserviert)
            cmd.Parameters.AddWithValue("@nDebitorennr", nDebitorennr)
            cmd.Parameters.AddWithValue("@nAuftragStatus", nAuftragStatus)
            cmd.Parameters.AddWithValue("@cKundenAuftragsnummer", If(cKundenAuftragsnummer, String.Empty))
            cmd.Parameters.AddWithValue("@cAmazonServiceLevel", If(cAmazonServiceLevel, String.Empty))
            ' No format is given to Convert.ToDateTime. A date text that parses on one machine can
            ' fail, or have day and month read the other way, on a machine with another culture.
            cmd.Parameters.AddWithValue("@dExternesErstelldatum", If(dExternesErstelldatum <> String.Empty, CObj(Convert.ToDateTime(dExternesErstelldatum)), DBNull.Value))
            cmd.Parameters.AddWithValue("@kFarbe", kFarbe)
            cmd.Parameters.AddWithValue("@fFinanzierungskosten", fFinanzierungskosten)
            cmd.Parameters.AddWithValue("@kAuftragQuelle", kAuftragQuelle)
            cmd.Parameters.AddWithValue("@nAuftragQuelleAktion", nAuftragQuelleAktion)
            cmd.Parameters.AddWithValue("@kArtikelKarton", kArtikelKarton)
            cmd.Parameters.AddWithValue("@cKundenNr", If(cKundenNr, String.Empty))
            cmd.Parameters.AddWithValue("@kKundengruppe", kKundengruppe)
            cmd.Parameters.AddWithValue("@dErstelltWawi", If(dErstelltWawi <> String.Empty, CObj(Convert.ToDateTime(dErstelltWawi)), DBNull.Value))
            cmd.Parameters.AddWithValue("@dAuslieferungAb", If(dAuslieferungAb <> String.Empty, CObj(Convert.ToDateTime(dAuslieferungAb)), DBNull.Value))
            cmd.Parameters.AddWithValue("@cKundeUstId", If(cKundeUstId, String.Empty))
            cmd.Parameters.AddWithValue("@nIstDropshipping", nIstDropshipping)
            cmd.Parameters.AddWithValue("@nPending", nPending)
            ' ExecuteScalar returns the first column of the first result row, here the value of
            ' SCOPE_IDENTITY(). SQL Server returns that as a numeric type, so it arrives as a
            ' Decimal and is converted to Integer implicitly. For example, a new key of 1057
            ' arrives as Decimal 1057 and becomes Integer 1057. A key above Integer.MaxValue
            ' raises an OverflowException here instead of being returned.
            Dim id As Integer = cmd.ExecuteScalar()
            ' Closing here ends the connection before the Return. The Dispose at End Using would
            ' also close it, so removing this line changes only when it closes, not whether.
            con.Close()
            Return id


        End Using

    End Function

    ''' <summary>
    ''' Runs the same insert as BestellungAnlegenAb16 but without the nIstDropshipping column, so
    ''' that column gets the table's default or NULL. Errors inside the Try are written to the
    ''' console and the function returns 0. A caller must therefore treat 0 as "no row created"
    ''' instead of waiting for an exception.
    ''' </summary>
    Public Shared Function BestellungAnlegenAb17(dbString As String, ByVal kBenutzer As Integer, ByVal kKunde As Integer, ByVal cAuftragsNr As String, ByVal nType As Integer, ByVal kShopauftrag As Integer, ByVal nBeschreibung As Integer, ByVal cInet As String, ByVal cWaehrung As String, ByVal fFaktor As Decimal, ByVal kShop As Integer, ByVal kFirmaHistory As Integer, ByVal kPlattform As Integer, ByVal kSprache As Integer,
                                                 ByVal cExterneAuftragsnummer As String, ByVal nSteuereinstellung As Integer, ByVal cEbayUsername As String, ByVal cShopZahlungsmodul As String, ByVal nHatUpload As Integer, ByVal fZusatzGewicht As Decimal, ByVal cVersandlandISO As String, ByVal cVersandlandBundeslandKuerzel As String, ByVal cVersandlandWaehrung As String,
                                                 ByVal fVersandlandWaehrungFaktor As Decimal, ByVal kVersandArt As Integer, ByVal nZahlungszielTage As Integer, ByVal dVoraussichtlichesLieferdatum As String, ByVal dAuslieferdatum As String, ByVal fSkonto As Decimal, ByVal nSkontoTage As Integer, ByVal kVorgangsstatus As Integer, ByVal nStorno As Integer, ByVal nKomplettAusgeliefert As Integer,
                                                 ByVal nLieferPrioritaet As Integer, ByVal nPremiumVersand As Integer, ByVal kRueckhaltegrund As Integer, ByVal kZahlungsart As Integer, ByVal kWarenlager As Integer, ByVal nIstExterneRechnung As Integer, ByVal nIstReadOnly As Integer, ByVal nMaxLiefertage As Integer, ByVal cOutboundId As String, ByVal kFulfillmentLieferant As Integer, ByVal cUstId As String,
                                                 ByVal nArchiv As Integer, ByVal nReserviert As Integer, ByVal nDebitorennr As Integer, ByVal nAuftragStatus As Integer, ByVal cKundenAuftragsnummer As String, ByVal cAmazonServiceLevel As String, ByVal dExternesErstelldatum As String, ByVal kFarbe As Integer, ByVal fFinanzierungskosten As Decimal, ByVal kAuftragQuelle As Integer,
                                                 ByVal nAuftragQuelleAktion As Integer, ByVal kArtikelKarton As Integer, ByVal cKundenNr As String, ByVal kKundengruppe As Integer, ByVal dErstelltWawi As String, ByVal dAuslieferungAb As String, ByVal cKundeUstId As String, ByVal nPending As Integer)

        ' The connection is constructed outside the Try. Constructing it parses the connection
        ' string, so a malformed dbString throws here, is not caught below, and still reaches the
        ' caller.
        Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbString)
            ' Everything from opening the connection to reading the key is inside this Try. A
            ' failed Open, an unparsable date string or a database error all end in the Catch with
            ' the result 0.
            Try


                con.Open()
                ' This is the batch from BestellungAnlegenAb16 without nIstDropshipping and its
                ' parameter. The column and VALUES lists still correspond by position, and the
                ' trailing SELECT SCOPE_IDENTITY() supplies the return value.
                Dim sql As String = "INSERT INTO Verkauf.tAuftrag (kBenutzer, kKunde, cAuftragsNr, nType, dErstellt, kShopauftrag, nBeschreibung, cInet, cWaehrung, fFaktor, kShop, kFirmaHistory, kPlattform, kSprache, cExterneAuftragsnummer, nSteuereinstellung, cEbayUsername, cShopZahlungsmodul, " &
                                                "nHatUpload, fZusatzGewicht, cVersandlandISO, cVersandlandBundeslandKuerzel, cVersandlandWaehrung, fVersandlandWaehrungFaktor, kVersandArt, nZahlungszielTage, dVoraussichtlichesLieferdatum, dAuslieferdatum, fSkonto, nSkontoTage, kVorgangsstatus, nStorno, nKomplettAusgeliefert, nLieferPrioritaet, nPremiumVersand, kRueckhaltegrund, kZahlungsart, " &
                                                "kWarenlager, nIstExterneRechnung, nIstReadOnly, nMaxLiefertage, cOutboundId, kFulfillmentLieferant, cUstId, nArchiv, nReserviert, nDebitorennr, nAuftragStatus, cKundenAuftragsnummer, cAmazonServiceLevel, dExternesErstelldatum, kFarbe, fFinanzierungskosten, kAuftragQuelle, nAuftragQuelleAktion, kArtikelKarton, cKundenNr, kKundengruppe, " &
                                                "dErstelltWawi, dAuslieferungAb, cKundeUstId, nPending) VALUES (@kBenutzer, @kKunde, @cAuftragsNr, @nType, GETDATE(), @kShopauftrag, @nBeschreibung, @cInet, @cWaehrung, @fFaktor, @kShop, @kFirmaHistory, @kPlattform, @kSprache, @cExterneAuftragsnummer, @nSteuereinstellung, @cEbayUsername, @cShopZahlungsmodul, " &
                                                "@nHatUpload, @fZusatzGewicht, @cVersandlandISO, @cVersandlandBundeslandKuerzel, @cVersandlandWaehrung, @fVersandlandWaehrungFaktor, @kVersandArt, @nZahlungszielTage, @dVoraussichtlichesLieferdatum, @dAuslieferdatum, @fSkonto, @nSkontoTage, @kVorgangsstatus, @nStorno, @nKomplettAusgeliefert, @nLieferPrioritaet, @nPremiumVersand, @kRueckhaltegrund, @kZahlungsart, " &
                                                "@kWarenlager, @nIstExterneRechnung, @nIstReadOnly, @nMaxLiefertage, @cOutboundId, @kFulfillmentLieferant, @cUstId, @nArchiv, @nReserviert, @nDebitorennr, @nAuftragStatus, @cKundenAuftragsnummer, @cAmazonServiceLevel, @dExternesErstelldatum, @kFarbe, @fFinanzierungskosten, @kAuftragQuelle, @nAuftragQuelleAktion, @kArtikelKarton, @cKundenNr, @kKundengruppe, " &
                                                "@dErstelltWawi, @dAuslieferungAb, @cKundeUstId, @nPending);" &
                                                "SELECT SCOPE_IDENTITY();"

                ' Each @name in the batch above needs a matching AddWithValue call below. Adding a
                ' placeholder to the text without adding its parameter makes execution fail, and
                ' the Catch turns that failure into a result of 0.
                Dim cmd As New SqlClient.SqlCommand(sql, con)
                cmd.Parameters.AddWithValue("@kBenutzer", kBenutzer)
                cmd.Parameters.AddWithValue("@kKunde", kKunde)
                cmd.Parameters.AddWithValue("@cAuftragsNr", If(cAuftragsNr, String.Empty))
                cmd.Parameters.AddWithValue("@nType", nType)
                cmd.Parameters.AddWithValue("@kShopauftrag", kShopauftrag)
                cmd.Parameters.AddWithValue("@nBeschreibung", nBeschreibung)
                cmd.Parameters.AddWithValue("@cInet", If(cInet, String.Empty))
                cmd.Parameters.AddWithValue("@cWaehrung", If(cWaehrung, String.Empty))
                cmd.Parameters.AddWithValue("@fFaktor", fFaktor)
                cmd.Parameters.AddWithValue("@kShop", kShop)
                cmd.Parameters.AddWithValue("@kFirmaHistory", kFirmaHistory)
                cmd.Parameters.AddWithValue("@kPlattform", kPlattform)
                cmd.Parameters.AddWithValue("@kSprache", kSprache)
                cmd.Parameters.AddWithValue("@cExterneAuftragsnummer", If(cExterneAuftragsnummer, String.Empty))
                cmd.Parameters.AddWithValue("@nSteuereinstellung", nSteuereinstellung)
                cmd.Parameters.AddWithValue("@cEbayUsername", If(cEbayUsername, String.Empty))
                cmd.Parameters.AddWithValue("@cShopZahlungsmodul", If(cShopZahlungsmodul, String.Empty))
                cmd.Parameters.AddWithValue("@nHatUpload", nHatUpload)
                cmd.Parameters.AddWithValue("@fZusatzGewicht", fZusatzGewicht)
                cmd.Parameters.AddWithValue("@cVersandlandISO", If(cVersandlandISO, String.Empty))
                cmd.Parameters.AddWithValue("@cVersandlandBundeslandKuerzel", If(cVersandlandBundeslandKuerzel, String.Empty))
                cmd.Parameters.AddWithValue("@cVersandlandWaehrung", If(cVersandlandWaehrung, String.Empty))
                cmd.Parameters.AddWithValue("@fVersandlandWaehrungFaktor", fVersandlandWaehrungFaktor)
                cmd.Parameters.AddWithValue("@kVersandArt", kVersandArt)
                cmd.Parameters.AddWithValue("@nZahlungszielTage", nZahlungszielTage)
                ' Dates are handled as in BestellungAnlegenAb16: Nothing or empty text gives NULL,
                ' and other text is parsed by Convert.ToDateTime. A parse failure here does not
                ' propagate; it lands in the Catch, so one bad date string yields 0 and no row,
                ' leaving only the console message as a trace.
                cmd.Parameters.AddWithValue("@dVoraussichtlichesLieferdatum", If(dVoraussichtlichesLieferdatum <> String.Empty, CObj(Convert.ToDateTime(dVoraussichtlichesLieferdatum)), DBNull.Value))
                cmd.Parameters.AddWithValue("@dAuslieferdatum", If(dAuslieferdatum <> String.Empty, CObj(Convert.ToDateTime(dAuslieferdatum)), DBNull.Value))
                cmd.Parameters.AddWithValue("@fSkonto", fSkonto)
                cmd.Parameters.AddWithValue("@nSkontoTage", nSkontoTage)
                cmd.Parameters.AddWithValue("@kVorgangsstatus", kVorgangsstatus)
                cmd.Parameters.AddWithValue("@nStorno", nStorno)
                cmd.Parameters.AddWithValue("@nKomplettAusgeliefert", nKomplettAusgeliefert)
                cmd.Parameters.AddWithValue("@nLieferPrioritaet", nLieferPrioritaet)
                cmd.Parameters.AddWithValue("@nPremiumVersand", nPremiumVersand)
                cmd.Parameters.AddWithValue("@kRueckhaltegrund", kRueckhaltegrund)
                cmd.Parameters.AddWithValue("@kZahlungsart", kZahlungsart)
                cmd.Parameters.AddWithValue("@kWarenlager", kWarenlager)
                cmd.Parameters.AddWithValue("@nIstExterneRechnung", nIstExterneRechnung)
                cmd.Parameters.AddWithValue("@nIstReadOnly", nIstReadOnly)
                cmd.Parameters.AddWithValue("@nMaxLiefertage", nMaxLiefertage)
                cmd.Parameters.AddWithValue("@cOutboundId", If(cOutboundId, String.Empty))
                cmd.Parameters.AddWithValue("@kFulfillmentLieferant", kFulfillmentLieferant)
                cmd.Parameters.AddWithValue("@cUstId", If(cUstId, String.Empty))
                cmd.Parameters.AddWithValue("@nArchiv", nArchiv)
                cmd.Parameters.AddWithValue("@nReserviert", nReserviert)
                cmd.Parameters.AddWithValue("@nDebitorennr", nDebitorennr)
                cmd.Parameters.AddWithValue("@nAuftragStatus", nAuftragStatus)
                cmd.Parameters.AddWithValue("@cKundenAuftragsnummer", If(cKundenAuftragsnummer, String.Empty))
                cmd.Parameters.AddWithValue("@cAmazonServiceLevel", If(cAmazonServiceLevel, String.Empty))
                cmd.Parameters.AddWithValue("@dExternesErstelldatum", If(dExternesErstelldatum <> String.Empty, CObj(Convert.ToDateTime(dExternesErstelldatum)), DBNull.Value))
                cmd.Parameters.AddWithValue("@kFarbe", kFarbe)
                cmd.Parameters.AddWithValue("@fFinanzierungskosten", fFinanzierungskosten)
                cmd.Parameters.AddWithValue("@kAuftragQuelle", kAuftragQuelle)
                cmd.Parameters.AddWithValue("@nAuftragQuelleAktion", nAuftragQuelleAktion)
                cmd.Parameters.AddWithValue("@kArtikelKarton", kArtikelKarton)
                cmd.Parameters.AddWithValue("@cKundenNr", If(cKundenNr, String.Empty))
                cmd.Parameters.AddWithValue("@kKundengruppe", kKundengruppe)
                cmd.Parameters.AddWithValue("@dErstelltWawi", If(dErstelltWawi <> String.Empty, CObj(Convert.ToDateTime(dErstelltWawi)), DBNull.Value))
                cmd.Parameters.AddWithValue("@dAuslieferungAb", If(dAuslieferungAb <> String.Empty, CObj(Convert.ToDateTime(dAuslieferungAb)), DBNull.Value))
                cmd.Parameters.AddWithValue("@cKundeUstId", If(cKundeUstId, String.Empty))
                cmd.Parameters.AddWithValue("@nPending", nPending)
                ' The Decimal from SCOPE_IDENTITY() is converted to Integer as in
                ' BestellungAnlegenAb16. If the conversion overflows, the exception is caught and
                ' the function returns 0 instead.
                Dim id As Integer = cmd.ExecuteScalar()
                ' The connection is closed here only on success. On the error path it is not
                ' closed in this block, but the Dispose at End Using still closes it.
                con.Close()
                Return id

            Catch ex As Exception

                ' Only the exception message goes to standard output; the exception type, the
                ' stack trace and any inner exception are dropped.
                Console.WriteLine(ex.Message)
                ' 0 is the failure result, so callers can tell success from failure only by
                ' comparing the returned key with 0.
                Return 0
            End Try
        End Using

    End Function

#End Region
End Class
