' Creates an order by calling the SQL Server stored procedure spBestellungAnlegen and returns the
' key the procedure assigns. One shared function builds a command on a new connection made from
' the given connection string. It declares each procedure parameter with its SQL type, fills the
' values from its arguments or from fixed constants, and sets the directions. Then it opens the
' connection, executes once and reads back the output key. Parameters must be declared before
' their values and directions are set by name, and the output must be read after execution and
' before the connection closes. Nothing is kept between calls, since each call builds its own
' connection and command.
Imports System.Data.Common
Imports System.Data.SqlClient






Partial Public Class JTL
    ' sp Bestellung anlegen und die BestellID zurückgeben
    Public Shared Function spBestellungAnlegenAb12(ByVal dbString As String, ByVal kRechnung As Int32, ByVal kBenutzer As Int32, ByVal kAdresse As Int32, ByVal kText As Int32, ByVal kKunde As Int32, ByVal cBestellNr As String, ByVal cTyp As String, ByVal cAnmerkung As String, ByVal dErstellt As Date, ByVal nZahlungsziel As Int32, ByVal kVersandArt As Int32, ByVal fVersandBruttoPreis As Decimal, ByVal fRabatt As Decimal, ByVal kInetBestellung As Int32, ByVal cVersandInfo As String, ByVal dVersandt As String, ByVal cIdentCode As String, ByVal cBeschreibung As String, ByVal cInet As String, ByVal dLieferdatum As String, ByVal kBestellHinweis As Int32, ByVal cErloeskonto As String, ByVal cWaehrung As String, ByVal fFaktor As Decimal, ByVal kShop As Int32, ByVal kFirma As Int32, ByVal kLogistik As Int32, ByVal nPlatform As Int32, ByVal kSprache As Int32, ByVal fGutschein As Decimal, ByVal dGedruckt As String, ByVal dMailVersandt As String, ByVal cInetBestellnr As String, ByVal kZahlungsArt As Int32, ByVal kLieferAdresse As Int32, ByVal kRechnungsAdresse As Int32, ByVal nIGL As Int32, ByVal nUSTFrei As Int32, ByVal cStatus As String, ByVal dVersandMail As String, ByVal dZahlungsMail As String, ByVal cUserName As String, ByVal cVerwendungszweck As String, ByVal fSkonto As Decimal, ByVal kColor As Int32, ByVal nStorno As Int32, ByVal cModulID As String, ByVal nZahlungsTyp As Int32, ByVal nHatUpload As Int32, ByVal fZusatzGewicht As Decimal, ByVal nKomplettAusgeliefert As Int32, ByVal dBezahlt As String, ByVal kSplitBestellung As Int32, ByVal nGesperrt As Int32, ByVal cPUIZahlungsdaten As String, ByVal nPrio As Int32, ByVal kRueckhalteGrund As Int32, ByVal cJfoid As String, ByVal kFulfillmentLieferant As Int32, ByVal cKundenauftragsnummer As String) As Object

        ' A new SqlConnection is created on every call, typed as the DbConnection base class; it
        ' stays closed until just before execution, so an exception while building parameters
        ' leaves no open connection behind.
        Dim cn As DbConnection = New SqlConnection
        cn.ConnectionString = dbString

        ' With CommandType.StoredProcedure, SqlClient passes parameters to the procedure by name,
        ' so each name declared below must match the procedure's own parameter names, while their
        ' order in the collection does not matter.
        Dim cmd As DbCommand = New SqlCommand
        cmd.CommandType = System.Data.CommandType.StoredProcedure
        cmd.CommandText = "spBestellungAnlegen"
        ' The connection is attached but not opened here; the whole command is built before any
        ' round trip to the server.
        cmd.Connection = cn


        ' @kBestellung is declared first but never given a value, because it is the procedure's
        ' output and is read back after execution as this function's result.
        cmd.Parameters.Add(New SqlParameter("@kBestellung", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@kRechnung", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@kBenutzer", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@kAdresse", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@kText", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@kKunde", SqlDbType.Int))
        ' For strings, the declared size caps what SqlClient sends, so a 45-character order number
        ' would reach the procedure as its first 40 characters rather than raising an error.
        cmd.Parameters.Add(New SqlParameter("@cBestellNr", SqlDbType.VarChar, 40))
        ' @cType, @cBeschreibung and @cInet are Char(1), so only the first character of each
        ' argument is passed, by the same size rule.
        cmd.Parameters.Add(New SqlParameter("@cType", SqlDbType.Char, 1))
        ' @cAnmerkung is the widest sized parameter at 4500 characters; longer notes are cut to
        ' that length.
        cmd.Parameters.Add(New SqlParameter("@cAnmerkung", SqlDbType.VarChar, 4500))
        cmd.Parameters.Add(New SqlParameter("@dErstellt", SqlDbType.DateTime))
        ' TinyInt parameters receive Int32 arguments, so values must lie between 0 and 255; for
        ' example, nZahlungsziel = 300 cannot be converted and makes the call fail when the
        ' command executes.
        cmd.Parameters.Add(New SqlParameter("@nZahlungsziel", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlParameter("@kVersandArt", SqlDbType.Int))
        ' No precision or scale is given for @fVersandBruttoPreis, so SqlClient infers them from
        ' the Decimal value assigned below.
        cmd.Parameters.Add(New SqlParameter("@fVersandBruttoPreis", SqlDbType.Decimal))
        cmd.Parameters.Add(New SqlParameter("@fRabatt", SqlDbType.Decimal, 28, CStr(15)))
        cmd.Parameters.Add(New SqlParameter("@kInetBestellung", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@cVersandInfo", SqlDbType.VarChar, 255))
        cmd.Parameters.Add(New SqlParameter("@dVersandt", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlParameter("@cIdentCode", SqlDbType.VarChar, 255))
        cmd.Parameters.Add(New SqlParameter("@cBeschreibung", SqlDbType.Char, 1))
        cmd.Parameters.Add(New SqlParameter("@cInet", SqlDbType.Char, 1))
        cmd.Parameters.Add(New SqlParameter("@dLieferdatum", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlParameter("@kBestellHinweis", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@cErloeskonto", SqlDbType.VarChar, 64))
        cmd.Parameters.Add(New SqlParameter("@cWaehrung", SqlDbType.VarChar, 20))
        cmd.Parameters.Add(New SqlParameter("@fFaktor", SqlDbType.Decimal, 28, CStr(15)))
        cmd.Parameters.Add(New SqlParameter("@kShop", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@kFirma", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@kLogistik", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@nPlatform", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlParameter("@kSprache", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@fGutschein", SqlDbType.Decimal, 28, CStr(15)))
        cmd.Parameters.Add(New SqlParameter("@dGedruckt", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlParameter("@dMailVersandt", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlParameter("@cInetBestellnr", SqlDbType.VarChar, 50))
        cmd.Parameters.Add(New SqlParameter("@kZahlungsArt", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@kLieferAdresse", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@kRechnungsAdresse", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@nIGL", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlParameter("@nUStFrei", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlParameter("@cStatus", SqlDbType.VarChar, 255))
        cmd.Parameters.Add(New SqlParameter("@dVersandMail", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlParameter("@dZahlungsMail", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlParameter("@cUserName", SqlDbType.VarChar, 255))
        cmd.Parameters.Add(New SqlParameter("@cVerwendungszweck", SqlDbType.VarChar, 255))
        cmd.Parameters.Add(New SqlParameter("@fSkonto", SqlDbType.Decimal, 28, CStr(15)))
        cmd.Parameters.Add(New SqlParameter("@kColor", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@nStorno", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlParameter("@cModulID", SqlDbType.VarChar, 255))
        cmd.Parameters.Add(New SqlParameter("@nZahlungsTyp", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@nHatUpload", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@fZusatzGewicht", SqlDbType.Decimal, 28, CStr(15)))
        cmd.Parameters.Add(New SqlParameter("@nKomplettAusgeliefert", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlParameter("@dBezahlt", SqlDbType.DateTime))
        cmd.Parameters.Add(New SqlParameter("@kSplitBestellung", SqlDbType.Int))
        ' Parameters declared without a size, as here and for several below, take their length
        ' from the value at execution time, so no truncation applies to them.
        cmd.Parameters.Add(New SqlParameter("@cPUIZahlungsdaten", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlParameter("@nPrio", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlParameter("@cVersandlandISO", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlParameter("@cUstId", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlParameter("@kRueckhalteGrund", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@nPremium", SqlDbType.TinyInt))
        cmd.Parameters.Add(New SqlParameter("@cJfoid", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlParameter("@kFulfillmentLieferant", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@cKundenauftragsnummer", SqlDbType.VarChar))
        ' @nIstExterneRechnung is a Bit; the integer 0 assigned to it below reaches the procedure
        ' as false.
        cmd.Parameters.Add(New SqlParameter("@nIstExterneRechnung", SqlDbType.Bit))
        ' Values are set by looking parameters up by name; a name that differs from its
        ' declaration above throws at this point rather than quietly adding a new parameter.
        cmd.Parameters("@kRechnung").Value = kRechnung
        cmd.Parameters("@kBenutzer").Value = kBenutzer
        cmd.Parameters("@kAdresse").Value = kAdresse
        cmd.Parameters("@kText").Value = kText
        cmd.Parameters("@kKunde").Value = kKunde
        ' String arguments pass through unchanged: unlike the date strings, an empty string is
        ' sent as an empty value, and Nothing is not turned into DBNull here.
        cmd.Parameters("@cBestellNr").Value = cBestellNr
        cmd.Parameters("@cType").Value = cTyp
        cmd.Parameters("@cAnmerkung").Value = cAnmerkung
        ' dErstellt is already a Date and is sent directly; an unset Date value lies below the
        ' range of the SQL datetime type, so the call would fail on execution.
        cmd.Parameters("@dErstellt").Value = dErstellt
        cmd.Parameters("@nZahlungsziel").Value = nZahlungsziel
        cmd.Parameters("@kVersandArt").Value = kVersandArt
        cmd.Parameters("@fVersandBruttoPreis").Value = fVersandBruttoPreis
        cmd.Parameters("@fRabatt").Value = fRabatt
        cmd.Parameters("@kInetBestellung").Value = kInetBestellung
        cmd.Parameters("@cVersandInfo").Value = cVersandInfo
        ' An empty or Nothing date string is sent as SQL NULL, here and for the dates below.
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
        ' The shipping country ISO code and the VAT id have no matching argument and are always
        ' sent as NULL.
        cmd.Parameters("@cVersandlandISO").Value = DBNull.Value
        cmd.Parameters("@cUstId").Value = DBNull.Value
        ' @nPremium, like @nIstExterneRechnung below, is fixed at 0 for every order created
        ' through this function, whatever the caller passes.
        cmd.Parameters("@nPremium").Value = 0
        cmd.Parameters("@kRueckhalteGrund").Value = kRueckhalteGrund
        cmd.Parameters("@cJfoid").Value = DBNull.Value
        cmd.Parameters("@kFulfillmentLieferant").Value = kFulfillmentLieferant
        cmd.Parameters("@cKundenauftragsnummer").Value = cKundenauftragsnummer
        cmd.Parameters("@nIstExterneRechnung").Value = 0


        ' Only @kBestellung is an output; every other parameter is an input. Input is already the
        ' default direction of a new SqlParameter, which is why @kInetBestellung, absent from this
        ' block, still reaches the procedure as an input.
        cmd.Parameters("@kBestellung").Direction = System.Data.ParameterDirection.Output
        cmd.Parameters("@kRechnung").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kBenutzer").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kAdresse").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kText").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kKunde").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cBestellNr").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cType").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cAnmerkung").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@dErstellt").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@nZahlungsziel").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kVersandArt").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@fVersandBruttoPreis").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@fRabatt").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cVersandInfo").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@dVersandt").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cIdentCode").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cBeschreibung").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cInet").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@dLieferdatum").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kBestellHinweis").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cErloeskonto").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cWaehrung").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@fFaktor").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kShop").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kFirma").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kLogistik").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@nPlatform").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kSprache").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@fGutschein").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@dGedruckt").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@dMailVersandt").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cInetBestellnr").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kZahlungsArt").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kLieferAdresse").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kRechnungsAdresse").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@nIGL").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@nUStFrei").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cStatus").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@dVersandMail").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@dZahlungsMail").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cUserName").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cVerwendungszweck").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@fSkonto").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kColor").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@nStorno").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cModulID").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@nZahlungsTyp").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@nHatUpload").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@fZusatzGewicht").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@nKomplettAusgeliefert").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@dBezahlt").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kSplitBestellung").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cPUIZahlungsdaten").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@nPrio").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cVersandlandISO").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@nPremium").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kRueckhalteGrund").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cUstId").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cJfoid").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@kFulfillmentLieferant").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@cKundenauftragsnummer").Direction = System.Data.ParameterDirection.Input
        cmd.Parameters("@nIstExterneRechnung").Direction = System.Data.ParameterDirection.Input

        ' Open sits outside the Try, so if opening fails the exception goes to the caller and
        ' nothing needs closing; once the connection is open, the Finally closes it whether
        ' execution succeeds or throws.
        cn.Open()
        Try
            ' The procedure runs once. The affected-row count is discarded because only the output
            ' key is needed, and any error raised by the server surfaces here as an exception to
            ' the caller.
            cmd.ExecuteNonQuery()

            ' The output value is read after execution and before the Finally closes the
            ' connection. It is returned as an Object without conversion, so callers cast it
            ' themselves, and it is DBNull.Value if the procedure leaves the output NULL.
            Return cmd.Parameters("@kBestellung").Value
        Finally
            ' Close returns the physical connection to the SqlClient pool when pooling is on,
            ' which is the default, so repeated calls with the same connection string reuse
            ' connections.
            cn.Close()
        End Try
    End Function



End Class
