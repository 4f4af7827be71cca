Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Common

Partial Public Class JTL

    Public Shared Function spBestellungAnlegenAb15(ByVal dbString As String, ByVal kRechnung As Integer, ByVal kBenutzer As Integer, ByVal kAdresse As Integer, ByVal kText As Integer, ByVal kKunde As Integer, ByVal cBestellNr As String, ByVal cTyp As String, ByVal cAnmerkung As String, ByVal dErstellt As DateTime, ByVal nZahlungsziel As Integer, ByVal kVersandArt As Integer, ByVal fVersandBruttoPreis As Decimal, ByVal fRabatt As Decimal, ByVal kInetBestellung As Integer, ByVal cVersandInfo As String, ByVal dVersandt As String, ByVal cIdentCode As String, ByVal cBeschreibung As String, ByVal cInet As String, ByVal dLieferdatum As String, ByVal kBestellHinweis As Integer, ByVal cErloeskonto As String, ByVal cWaehrung As String, ByVal fFaktor As Decimal, ByVal kShop As Integer, ByVal kFirma As Integer, ByVal kLogistik As Integer, ByVal nPlatform As Integer, ByVal kSprache As Integer, ByVal fGutschein As Decimal, ByVal dGedruckt As String, ByVal dMailVersandt As String, ByVal cInetBestellnr As String, ByVal kZahlungsArt As Integer, ByVal kLieferAdresse As Integer, ByVal kRechnungsAdresse As Integer, ByVal nIGL As Integer, ByVal nUSTFrei As Integer, ByVal cStatus As String, ByVal dVersandMail As String, ByVal dZahlungsMail As String, ByVal cUserName As String, ByVal cVerwendungszweck As String, ByVal fSkonto As Decimal, ByVal kColor As Integer, ByVal nStorno As Integer, ByVal cModulID As String, ByVal nZahlungsTyp As Integer, ByVal nHatUpload As Integer, ByVal fZusatzGewicht As Decimal, ByVal nKomplettAusgeliefert As Integer, ByVal dBezahlt As String, ByVal kSplitBestellung As Integer, ByVal nGesperrt As Integer, ByVal cPUIZahlungsdaten As String, ByVal nPrio As Integer, ByVal kRueckhalteGrund As Integer, ByVal cJfoid As String, ByVal kFulfillmentLieferant As Integer, ByVal cKundenauftragsnummer As String, ByVal cKampagne As String, ByVal cKampagneParam As String, ByVal cKampagneName As String, ByVal cUserAgent As String, ByVal cReferrer As String, ByVal nMaxLiefertage As Integer, ByVal cVersandLandISO As String, ByVal cUstID As String) As Object
        ' The variable has the provider-neutral DbConnection type but holds a SqlConnection, and
        ' the SqlParameter objects below need that. Nothing is opened yet; the server is first
        ' contacted at Open, so an unreachable server fails only there.
        Dim sqlConnection1 As DbConnection = New SqlClient.SqlConnection
        ' The connection string is parsed as soon as it is assigned, so a malformed dbString
        ' throws on this line, before any parameter is built.
        sqlConnection1.ConnectionString = dbString

        ' This is also typed as DbCommand, but its Parameters collection is the SqlClient one.
        ' Adding SqlParameter instances therefore works, and the string indexer below returns them
        ' as DbParameter.
        Dim cmd As DbCommand = New SqlClient.SqlCommand
        ' With StoredProcedure, SqlClient sends the parameters by name, so the order of the Add
        ' calls below need not match the declaration order in the procedure. Every parameter the
        ' procedure declares without a default must still be present here, or execution fails.
        cmd.CommandType = CommandType.StoredProcedure
        ' The procedure name has no schema, so SQL Server looks for it first in the caller's
        ' default schema and then in dbo.
        cmd.CommandText = "spBestellungAnlegen"
        ' The command is bound to a connection that is still closed. That is allowed until
        ' ExecuteNonQuery, which needs it open.
        cmd.Connection = sqlConnection1

        ' Added without a value; it only receives the new key once its direction is set to Output
        ' further down.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kBestellung", SqlDbType.Int))
        ' Integer arguments go into Int parameters unchanged, so any value, including 0 or a
        ' negative key, is sent as given. Whether 0 counts as a valid reference is decided by the
        ' procedure.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kRechnung", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kBenutzer", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kAdresse", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kText", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kKunde", SqlDbType.Int))
        ' A fixed Size makes SqlClient send at most that many characters. A 45-character order
        ' number goes out as its first 40. The same limit applies to every sized VarChar and Char
        ' parameter below, so cType, cBeschreibung and cInet carry only their first character.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cBestellNr", SqlDbType.VarChar, 40))
        ' The SQL name is @cType although the argument is called cTyp. What matters is that this
        ' name matches the procedure's declaration, not the VB argument name.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cType", SqlDbType.Char, 1))
        ' VarChar is non-Unicode, so text is converted to the database's code page on the way in.
        ' Characters that code page cannot represent are not stored as given.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cAnmerkung", SqlDbType.VarChar, 4500))
        ' SQL Server datetime starts at 1 January 1753. An unset Date (1 January of year 1) makes
        ' ExecuteNonQuery throw instead of storing a placeholder.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dErstellt", SqlDbType.DateTime))
        ' TinyInt holds 0 to 255. An argument outside that range makes execution fail when the
        ' value is converted, and this applies to every TinyInt parameter here.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nZahlungsziel", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kVersandArt", SqlDbType.Int))
        ' This Decimal has neither precision nor scale, so SqlClient derives both from each value.
        ' For example, 4.90 goes out with precision 3 and scale 2, and the server then converts it
        ' to the declared type of the procedure parameter.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fVersandBruttoPreis", SqlDbType.Decimal))
        ' The fourth constructor argument is SourceColumn, which only matters when a data adapter
        ' fills parameters from a DataRow. It sets no scale, so this value is also sent with the
        ' precision and scale of the Decimal itself. The same holds for every Decimal parameter
        ' built with this constructor.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fRabatt", SqlDbType.Decimal, 28, "15"))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kInetBestellung", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cVersandInfo", SqlDbType.VarChar, 255))
        ' This date, like the other string-typed dates, is declared DateTime here; its string
        ' argument goes through DatumOderNull when the value is assigned.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dVersandt", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cIdentCode", SqlDbType.VarChar, 255))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cBeschreibung", SqlDbType.Char, 1))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cInet", SqlDbType.Char, 1))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dLieferdatum", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kBestellHinweis", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cErloeskonto", SqlDbType.VarChar, 64))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cWaehrung", SqlDbType.VarChar, 20))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fFaktor", SqlDbType.Decimal, 28, "15"))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kShop", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kFirma", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kLogistik", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nPlatform", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kSprache", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fGutschein", SqlDbType.Decimal, 28, "15"))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dGedruckt", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dMailVersandt", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cInetBestellnr", SqlDbType.VarChar, 50))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kZahlungsArt", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kLieferAdresse", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kRechnungsAdresse", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nIGL", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nUStFrei", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cStatus", SqlDbType.VarChar, 255))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dVersandMail", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dZahlungsMail", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cUserName", SqlDbType.VarChar, 255))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cVerwendungszweck", SqlDbType.VarChar, 255))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fSkonto", SqlDbType.Decimal, 28, "15"))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kColor", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nStorno", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cModulID", SqlDbType.VarChar, 255))
        ' nZahlungsTyp and nHatUpload are Int rather than TinyInt, unlike nZahlungsziel or
        ' nStorno, so they accept the full Integer range.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nZahlungsTyp", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nHatUpload", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fZusatzGewicht", SqlDbType.Decimal, 28, "15"))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nKomplettAusgeliefert", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dBezahlt", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kSplitBestellung", SqlDbType.Int))
        ' With no Size, the length is taken from each value, so these parameters are not cut short
        ' on the client.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cPUIZahlungsdaten", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nPrio", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cVersandlandISO", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cUstId", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kRueckhalteGrund", SqlDbType.Int))
        ' @nPremium has no matching argument and is always given 0 below. @nIstExterneRechnung,
        ' @cOutboundId, @nIstReadOnly and @cAmazonServiceLevel are filled with fixed values in the
        ' same way.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nPremium", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@kFulfillmentLieferant", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cKundenauftragsnummer", SqlDbType.VarChar))
        ' The Bit parameters receive the Integer 0 below, which SqlClient converts to false.
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nIstExterneRechnung", SqlDbType.Bit))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cKampagne", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cKampagneParam", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cKampagneName", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cUserAgent", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cReferrer", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nMaxLiefertage", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cOutboundId", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@nIstReadOnly", SqlDbType.Bit))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@cAmazonServiceLevel", SqlDbType.VarChar))
        ' The string indexer of SqlParameterCollection throws IndexOutOfRangeException for a name
        ' that was never added. Renaming a parameter therefore means changing its Add line, its
        ' value line and its direction line together.
        cmd.Parameters("@kRechnung").Value = kRechnung
        cmd.Parameters("@kBenutzer").Value = kBenutzer
        cmd.Parameters("@kAdresse").Value = kAdresse
        cmd.Parameters("@kText").Value = kText
        cmd.Parameters("@kKunde").Value = kKunde
        ' A string argument that is Nothing leaves Value as Nothing, which SqlClient treats as an
        ' omitted parameter. The procedure then uses its declared default, or fails if it has
        ' none. An explicit database NULL needs DBNull.Value, as the date fields below use.
        cmd.Parameters("@cBestellNr").Value = cBestellNr
        cmd.Parameters("@cType").Value = cTyp
        cmd.Parameters("@cAnmerkung").Value = cAnmerkung
        ' dErstellt is the only date taken as a DateTime, and it is assigned directly. A DateTime
        ' argument cannot be Nothing, so this parameter always carries a date and never NULL.
        ' Every other date goes through DatumOderNull.
        cmd.Parameters("@dErstellt").Value = dErstellt
        cmd.Parameters("@nZahlungsziel").Value = nZahlungsziel
        cmd.Parameters("@kVersandArt").Value = kVersandArt
        cmd.Parameters("@fVersandBruttoPreis").Value = fVersandBruttoPreis
        cmd.Parameters("@fRabatt").Value = fRabatt
        cmd.Parameters("@kInetBestellung").Value = kInetBestellung
        cmd.Parameters("@cVersandInfo").Value = cVersandInfo
        ' DatumOderNull receives the raw string for each of these dates, and whatever it returns
        ' becomes the parameter value as is.
        cmd.Parameters("@dVersandt").Value = DatumOderNull(dVersandt)
        cmd.Parameters("@cIdentCode").Value = cIdentCode
        cmd.Parameters("@cBeschreibung").Value = cBeschreibung
        cmd.Parameters("@cInet").Value = cInet
        cmd.Parameters("@dLieferdatum").Value = DatumOderNull(dLieferdatum)
        cmd.Parameters("@kBestellHinweis").Value = kBestellHinweis
        cmd.Parameters("@cErloeskonto").Value = cErloeskonto
        cmd.Parameters("@cWaehrung").Value = cWaehrung
        cmd.Parameters("@fFaktor").Value = fFaktor
        cmd.Parameters("@kShop").Value = kShop
        cmd.Parameters("@kFirma").Value = kFirma
        cmd.Parameters("@kLogistik").Value = kLogistik
        cmd.Parameters("@nPlatform").Value = nPlatform
        cmd.Parameters("@kSprache").Value = kSprache
        cmd.Parameters("@fGutschein").Value = fGutschein
        cmd.Parameters("@dGedruckt").Value = DatumOderNull(dGedruckt)
        cmd.Parameters("@dMailVersandt").Value = DatumOderNull(dMailVersandt)
        cmd.Parameters("@cInetBestellnr").Value = cInetBestellnr
        cmd.Parameters("@kZahlungsArt").Value = kZahlungsArt
        cmd.Parameters("@kLieferAdresse").Value = kLieferAdresse
        cmd.Parameters("@kRechnungsAdresse").Value = kRechnungsAdresse
        cmd.Parameters("@nIGL").Value = nIGL
        cmd.Parameters("@nUStFrei").Value = nUSTFrei
        cmd.Parameters("@cStatus").Value = cStatus
        cmd.Parameters("@dVersandMail").Value = DatumOderNull(dVersandMail)
        cmd.Parameters("@dZahlungsMail").Value = DatumOderNull(dZahlungsMail)
        cmd.Parameters("@cUserName").Value = cUserName
        cmd.Parameters("@cVerwendungszweck").Value = cVerwendungszweck
        cmd.Parameters("@fSkonto").Value = fSkonto
        cmd.Parameters("@kColor").Value = kColor
        cmd.Parameters("@nStorno").Value = nStorno
        cmd.Parameters("@cModulID").Value = cModulID
        cmd.Parameters("@nZahlungsTyp").Value = nZahlungsTyp
        cmd.Parameters("@nHatUpload").Value = nHatUpload
        cmd.Parameters("@fZusatzGewicht").Value = fZusatzGewicht
        cmd.Parameters("@nKomplettAusgeliefert").Value = nKomplettAusgeliefert
        cmd.Parameters("@dBezahlt").Value = DatumOderNull(dBezahlt)
        cmd.Parameters("@kSplitBestellung").Value = kSplitBestellung
        cmd.Parameters("@cPUIZahlungsdaten").Value = cPUIZahlungsdaten
        cmd.Parameters("@nPrio").Value = nPrio
        cmd.Parameters("@cVersandlandISO").Value = cVersandLandISO
        cmd.Parameters("@cUstId").Value = cUstID
        ' The procedure gets a fixed 0 here whatever the caller wants, because no argument reaches
        ' @nPremium.
        cmd.Parameters("@nPremium").Value = 0
        cmd.Parameters("@kRueckhalteGrund").Value = kRueckhalteGrund
        cmd.Parameters("@kFulfillmentLieferant").Value = kFulfillmentLieferant
        cmd.Parameters("@cKundenauftragsnummer").Value = cKundenauftragsnummer
        ' @nIstExterneRechnung is fixed to 0, which goes out as bit false for every order created
        ' through this call.
        cmd.Parameters("@nIstExterneRechnung").Value = 0
        cmd.Parameters("@cKampagne").Value = cKampagne
        cmd.Parameters("@cKampagneParam").Value = cKampagneParam
        cmd.Parameters("@cKampagneName").Value = cKampagneName
        cmd.Parameters("@cUserAgent").Value = cUserAgent
        cmd.Parameters("@cReferrer").Value = cReferrer
        cmd.Parameters("@nMaxLiefertage").Value = nMaxLiefertage
        ' An empty string is a real value, so the parameter counts as supplied and the procedure's
        ' default for @cOutboundId does not apply. A string argument left as Nothing behaves
        ' differently.
        cmd.Parameters("@cOutboundId").Value = ""
        ' @nIstReadOnly is always sent as false here.
        cmd.Parameters("@nIstReadOnly").Value = 0
        ' DBNull.Value sends an explicit NULL, which also overrides any default the procedure
        ' declares for @cAmazonServiceLevel.
        cmd.Parameters("@cAmazonServiceLevel").Value = System.DBNull.Value


        ' Only @kBestellung carries a value back; all other parameters are sent one way.
        cmd.Parameters("@kBestellung").Direction = ParameterDirection.Output
        ' Input is already the default direction of a new SqlParameter, so these lines only
        ' restate it. A parameter with no line here, such as @kInetBestellung, behaves the same
        ' way.
        cmd.Parameters("@kRechnung").Direction = ParameterDirection.Input
        cmd.Parameters("@kBenutzer").Direction = ParameterDirection.Input
        cmd.Parameters("@kAdresse").Direction = ParameterDirection.Input
        cmd.Parameters("@kText").Direction = ParameterDirection.Input
        cmd.Parameters("@kKunde").Direction = ParameterDirection.Input
        cmd.Parameters("@cBestellNr").Direction = ParameterDirection.Input
        cmd.Parameters("@cType").Direction = ParameterDirection.Input
        cmd.Parameters("@cAnmerkung").Direction = ParameterDirection.Input
        cmd.Parameters("@dErstellt").Direction = ParameterDirection.Input
        cmd.Parameters("@nZahlungsziel").Direction = ParameterDirection.Input
        cmd.Parameters("@kVersandArt").Direction = ParameterDirection.Input
        cmd.Parameters("@fVersandBruttoPreis").Direction = ParameterDirection.Input
        cmd.Parameters("@fRabatt").Direction = ParameterDirection.Input
        cmd.Parameters("@cVersandInfo").Direction = ParameterDirection.Input
        cmd.Parameters("@dVersandt").Direction = ParameterDirection.Input
        cmd.Parameters("@cIdentCode").Direction = ParameterDirection.Input
        cmd.Parameters("@cBeschreibung").Direction = ParameterDirection.Input
        cmd.Parameters("@cInet").Direction = ParameterDirection.Input
        cmd.Parameters("@dLieferdatum").Direction = ParameterDirection.Input
        cmd.Parameters("@kBestellHinweis").Direction = ParameterDirection.Input
        cmd.Parameters("@cErloeskonto").Direction = ParameterDirection.Input
        cmd.Parameters("@cWaehrung").Direction = ParameterDirection.Input
        cmd.Parameters("@fFaktor").Direction = ParameterDirection.Input
        cmd.Parameters("@kShop").Direction = ParameterDirection.Input
        cmd.Parameters("@kFirma").Direction = ParameterDirection.Input
        cmd.Parameters("@kLogistik").Direction = ParameterDirection.Input
        cmd.Parameters("@nPlatform").Direction = ParameterDirection.Input
        cmd.Parameters("@kSprache").Direction = ParameterDirection.Input
        cmd.Parameters("@fGutschein").Direction = ParameterDirection.Input
        cmd.Parameters("@dGedruckt").Direction = ParameterDirection.Input
        cmd.Parameters("@dMailVersandt").Direction = ParameterDirection.Input
        cmd.Parameters("@cInetBestellnr").Direction = ParameterDirection.Input
        cmd.Parameters("@kZahlungsArt").Direction = ParameterDirection.Input
        cmd.Parameters("@kLieferAdresse").Direction = ParameterDirection.Input
        cmd.Parameters("@kRechnungsAdresse").Direction = ParameterDirection.Input
        cmd.Parameters("@nIGL").Direction = ParameterDirection.Input
        cmd.Parameters("@nUStFrei").Direction = ParameterDirection.Input
        cmd.Parameters("@cStatus").Direction = ParameterDirection.Input
        cmd.Parameters("@dVersandMail").Direction = ParameterDirection.Input
        cmd.Parameters("@dZahlungsMail").Direction = ParameterDirection.Input
        cmd.Parameters("@cUserName").Direction = ParameterDirection.Input
        cmd.Parameters("@cVerwendungszweck").Direction = ParameterDirection.Input
        cmd.Parameters("@fSkonto").Direction = ParameterDirection.Input
        cmd.Parameters("@kColor").Direction = ParameterDirection.Input
        cmd.Parameters("@nStorno").Direction = ParameterDirection.Input
        cmd.Parameters("@cModulID").Direction = ParameterDirection.Input
        cmd.Parameters("@nZahlungsTyp").Direction = ParameterDirection.Input
        cmd.Parameters("@nHatUpload").Direction = ParameterDirection.Input
        cmd.Parameters("@fZusatzGewicht").Direction = ParameterDirection.Input
        cmd.Parameters("@nKomplettAusgeliefert").Direction = ParameterDirection.Input
        cmd.Parameters("@dBezahlt").Direction = ParameterDirection.Input
        cmd.Parameters("@kSplitBestellung").Direction = ParameterDirection.Input
        cmd.Parameters("@cPUIZahlungsdaten").Direction = ParameterDirection.Input
        cmd.Parameters("@nPrio").Direction = ParameterDirection.Input
        cmd.Parameters("@cVersandlandISO").Direction = ParameterDirection.Input
        cmd.Parameters("@nPremium").Direction = ParameterDirection.Input
        cmd.Parameters("@kRueckhalteGrund").Direction = ParameterDirection.Input
        cmd.Parameters("@cUstId").Direction = ParameterDirection.Input
        cmd.Parameters("@kFulfillmentLieferant").Direction = ParameterDirection.Input
        cmd.Parameters("@cKundenauftragsnummer").Direction = ParameterDirection.Input
        cmd.Parameters("@nIstExterneRechnung").Direction = ParameterDirection.Input
        cmd.Parameters("@cKampagne").Direction = ParameterDirection.Input
        cmd.Parameters("@cKampagneParam").Direction = ParameterDirection.Input
        cmd.Parameters("@cKampagneName").Direction = ParameterDirection.Input
        cmd.Parameters("@cUserAgent").Direction = ParameterDirection.Input
        cmd.Parameters("@cReferrer").Direction = ParameterDirection.Input
        cmd.Parameters("@nMaxLiefertage").Direction = ParameterDirection.Input
        cmd.Parameters("@cOutboundId").Direction = ParameterDirection.Input
        cmd.Parameters("@nIstReadOnly").Direction = ParameterDirection.Input
        cmd.Parameters("@cAmazonServiceLevel").Direction = ParameterDirection.Input

        ' The connection is held only for the single procedure call.
        sqlConnection1.Open()
        ' Open runs before the Try, so if it throws there is no open connection to close. Once it
        ' is open, Finally closes it whether execution succeeds or throws, and an exception from
        ' the procedure still reaches the caller.
        Try
            ' The affected-row count that ExecuteNonQuery returns is discarded; the only result
            ' used is the output parameter.
            cmd.ExecuteNonQuery()
        Finally
            ' Close hands the connection back to the pool. The output value was already copied into
            ' its parameter when ExecuteNonQuery returned, so reading it after closing still works.
            sqlConnection1.Close()
        End Try

        ' The key generated by the procedure, boxed; DBNull.Value if the procedure did not assign
        ' it.
        Return cmd.Parameters("@kBestellung").Value

    End Function

End Class
