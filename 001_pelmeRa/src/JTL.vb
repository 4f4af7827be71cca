' Calls stored procedures and queries on a SQL Server order database: it reads the version table,
' recalculates an order's key figures through a table-valued parameter, and creates a Bestellung
' through a long list of typed parameters. Each method takes a connection string, opens its own
' connection and keeps no state between calls. The only shared piece is DatumOderNull, which the
' creation method uses for its optional date strings. The two procedure calls handle errors
' differently: spAuftragEckdatenBerechnen catches every exception and returns 0, while
' spBestellungAnlegen closes its connection and lets the exception reach the caller.
Imports System.Data.SqlClient

Partial Public Class JTL
    ''' <summary>
    ''' A date argument of the order procedures: "" or Nothing goes as SQL NULL, anything else as
    ''' given.
    ''' </summary>
    Private Shared Function DatumOderNull(ByVal datum As String) As Object
        ' VB's string = operator treats Nothing as equal to "", so one comparison covers both
        ' cases. CObj gives both branches the type Object so the If operator can join them. The
        ' string is not parsed here; the provider converts it to DateTime only when the command
        ' runs, so an unreadable date fails at execution rather than at this call.
        Return If(datum = "", DBNull.Value, CObj(datum))
    End Function

#Region "JTL - Version"

    ''' <summary>
    ''' Has no declared return type, so callers receive Object. The value is whatever
    ''' Basis.dbAbfrageEinfach yields for the version table.
    ''' </summary>
    Public Shared Function getJTLdbVersion(ByVal dbString As String)
        ' The query selects every column of dbo.tVersion. How many rows or columns reach the
        ' caller depends on dbAbfrageEinfach, not on this method.
        Return Basis.dbAbfrageEinfach(dbString, "SELECT * FROM dbo.tVersion")
    End Function

#End Region

#Region "SP Halen/Prüfen"
#Region "spAuftragEckdatenBerechnen"

    ''' <summary>
    ''' No return type is declared, so the Integer result reaches callers boxed as Object. A caller
    ''' cannot tell a failure, which also yields 0, from a procedure that itself returned 0.
    ''' </summary>
    Public Shared Function spAuftragEckdatenBerechnen(ByVal dbString As String, ByVal kAuftrag As Integer)
        ' Starts at 0 so the Catch path returns 0. This includes the case where the failure is the
        ' CInt conversion at the end.
        Dim returnvalue As Integer = 0
        Try

            ' Only kAuftrag is set, so the procedure receives one order key per call.
            Dim AuftragEckdaten As New pelmeRa.spAuftragEckdatenBerechnen.MyEckdaten With {
            .kAuftrag = kAuftrag
        }
            ' A one-element array of SqlDataRecord is an IEnumerable(Of SqlDataRecord), which
            ' SqlClient accepts as the value of a Structured parameter. For kAuftrag 4711, the
            ' procedure receives a table with one row for order 4711.
            Dim rows() As Microsoft.SqlServer.Server.SqlDataRecord = New Microsoft.SqlServer.Server.SqlDataRecord() {
            AuftragEckdaten.ToDataRecord()
        }

            ' Each Using disposes its object even when the Return inside it leaves the block
            ' early.
            Using connection As New SqlConnection(dbString)
                connection.Open()
                Using cmd As New SqlCommand("Verkauf.spAuftragEckdatenBerechnen", connection)
                    cmd.CommandType = CommandType.StoredProcedure
                    ' No TypeName is set. For a call with CommandType.StoredProcedure, SQL Server
                    ' takes the table type from the procedure's own declaration of @Auftrag.
                    Dim value As New SqlClient.SqlParameter("@Auftrag", SqlDbType.Structured)
                    value.SqlValue = rows
                    ' Whatever value the procedure RETURNs lands in this parameter, but only after
                    ' ExecuteNonQuery has finished. Reading it earlier gives no result.
                    cmd.Parameters.Add("@return_value", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                    cmd.Parameters.Add(value)
                    cmd.ExecuteNonQuery()
                    ' The result must be read before the Using blocks close the command and
                    ' connection.
                    returnvalue = CInt(cmd.Parameters("@return_value").Value)
                    Return returnvalue
                End Using
            End Using

        Catch sqlex As Exception
            ' This catches every exception type, not only SqlException, including a failed Open or
            ' a failed conversion. The message goes only to the console, and control falls through
            ' to the final Return.
            System.Console.WriteLine(sqlex.Message)
        End Try
        ' Reached only after an exception, since the success path already returned inside the
        ' Using. The value here is therefore 0.
        Return returnvalue

    End Function

#End Region

#Region "Anlegen/Update"

    Public Shared Function spBestellungAnlegen(ByVal dbString As String, ByVal kRechnung As Integer, ByVal kBenutzer As Integer, ByVal kAdresse As Integer, ByVal kText As Integer, ByVal kKunde As Integer, cBestellNr As String, ByVal cTyp As String, ByVal cAnmerkung As String, ByVal dErstellt As Date, ByVal nZahlungsziel As Integer, ByVal kVersandArt As Integer, ByVal fVersandBruttoPreis As Decimal, ByVal fRabatt As Decimal, ByVal kInetBestellung As Integer, ByVal cVersandInfo As String, ByVal dVersandt As String, ByVal cIdentCode As String, ByVal cBeschreibung As String, ByVal cInet As String, ByVal dLieferdatum As String, ByVal kBestellHinweis As Integer, ByVal cErloeskonto As String, ByVal cWaehrung As String, ByVal fFaktor As Decimal, ByVal kShop As Integer, ByVal kFirma As Integer, ByVal kLogistik As Integer, ByVal nPlatform As Integer, ByVal kSprache As Integer, ByVal fGutschein As Decimal, ByVal dGedruckt As String, ByVal dMailVersandt As String, ByVal cInetBestellnr As String, ByVal kZahlungsArt As Integer, ByVal kLieferAdresse As Integer, ByVal kRechnungsAdresse As Integer, ByVal nIGL As Integer, ByVal nUSTFrei As Integer, ByVal cStatus As String, ByVal dVersandMail As String, ByVal dZahlungsMail As String, ByVal cUserName As String, ByVal cVerwendungszweck As String, ByVal fSkonto As Decimal, ByVal kColor As Integer, ByVal nStorno As Integer, ByVal cModulID As String, ByVal nZahlungsTyp As Integer, ByVal nHatUpload As Integer, ByVal fZusatzGewicht As Decimal, ByVal nKomplettAusgeliefert As Integer, ByVal dBezahlt As String, ByVal kSplitBestellung As Integer, ByVal nGesperrt As Integer, ByVal cPUIZahlungsdaten As String, ByVal nPrio As Integer) As Object
        ' The variables are typed as the common base classes while the instances are SqlClient
        ' ones. They are not in Using blocks; the Finally below closes the connection.
        Dim connection As System.Data.Common.DbConnection = New SqlClient.SqlConnection
        connection.ConnectionString = dbString

        Dim command As System.Data.Common.DbCommand = New SqlClient.SqlCommand()


        command.CommandType = Data.CommandType.StoredProcedure
        ' Without a schema prefix, SQL Server resolves the name through the caller's default
        ' schema and then dbo.
        command.CommandText = "spBestellungAnlegen"     'JTL "Hack" da Präfix dbo immer verändert wird.
        command.Connection = connection

        ' Gets no value, because its Direction is set to Output below. Its value exists only after
        ' execution.
        command.Parameters.Add(New SqlClient.SqlParameter("@kBestellung", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@kRechnung", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@kBenutzer", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@kAdresse", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@kText", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@kKunde", Data.SqlDbType.Int))
        ' For the VarChar parameters with a size, SqlClient cuts a longer input value to that size
        ' rather than rejecting it.
        command.Parameters.Add(New SqlClient.SqlParameter("@cBestellNr", Data.SqlDbType.VarChar, 40))
        command.Parameters.Add(New SqlClient.SqlParameter("@cType", Data.SqlDbType.Char, 1))
        command.Parameters.Add(New SqlClient.SqlParameter("@cAnmerkung", Data.SqlDbType.VarChar, 4500))
        command.Parameters.Add(New SqlClient.SqlParameter("@dErstellt", Data.SqlDbType.DateTime))
        ' TinyInt holds 0 to 255. An Integer such as 14 passes, but 300 cannot be converted and
        ' fails when the command runs. The same applies to the other TinyInt parameters.
        command.Parameters.Add(New SqlClient.SqlParameter("@nZahlungsziel", Data.SqlDbType.TinyInt))
        command.Parameters.Add(New SqlClient.SqlParameter("@kVersandArt", Data.SqlDbType.Int))
        ' No precision or scale is given here, unlike the other decimals, so SqlClient derives
        ' them from the value being sent.
        command.Parameters.Add(New SqlClient.SqlParameter("@fVersandBruttoPreis", Data.SqlDbType.Decimal))
        ' Precision 28 with scale 15 leaves 13 digits before the point. A discount of 19.99 goes
        ' out as 19.990000000000000.
        command.Parameters.Add(New SqlClient.SqlParameter("@fRabatt", Data.SqlDbType.Decimal, 28, 15))
        command.Parameters.Add(New SqlClient.SqlParameter("@kInetBestellung", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@cVersandInfo", Data.SqlDbType.VarChar, 255))
        command.Parameters.Add(New SqlClient.SqlParameter("@dVersandt", Data.SqlDbType.DateTime))
        command.Parameters.Add(New SqlClient.SqlParameter("@cIdentCode", Data.SqlDbType.VarChar, 255))
        command.Parameters.Add(New SqlClient.SqlParameter("@cBeschreibung", Data.SqlDbType.Char, 1))
        command.Parameters.Add(New SqlClient.SqlParameter("@cInet", Data.SqlDbType.Char, 1))
        command.Parameters.Add(New SqlClient.SqlParameter("@dLieferdatum", Data.SqlDbType.DateTime))
        command.Parameters.Add(New SqlClient.SqlParameter("@kBestellHinweis", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@cErloeskonto", Data.SqlDbType.VarChar, 64))
        command.Parameters.Add(New SqlClient.SqlParameter("@cWaehrung", Data.SqlDbType.VarChar, 20))
        command.Parameters.Add(New SqlClient.SqlParameter("@fFaktor", Data.SqlDbType.Decimal, 28, 15))
        command.Parameters.Add(New SqlClient.SqlParameter("@kShop", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@kFirma", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@kLogistik", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@nPlatform", Data.SqlDbType.TinyInt))
        command.Parameters.Add(New SqlClient.SqlParameter("@kSprache", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@fGutschein", Data.SqlDbType.Decimal, 28, 15))
        command.Parameters.Add(New SqlClient.SqlParameter("@dGedruckt", Data.SqlDbType.DateTime))
        command.Parameters.Add(New SqlClient.SqlParameter("@dMailVersandt", Data.SqlDbType.DateTime))
        command.Parameters.Add(New SqlClient.SqlParameter("@cInetBestellnr", Data.SqlDbType.VarChar, 50))
        command.Parameters.Add(New SqlClient.SqlParameter("@kZahlungsArt", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@kLieferAdresse", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@kRechnungsAdresse", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@nIGL", Data.SqlDbType.TinyInt))
        command.Parameters.Add(New SqlClient.SqlParameter("@nUStFrei", Data.SqlDbType.TinyInt))
        command.Parameters.Add(New SqlClient.SqlParameter("@cStatus", Data.SqlDbType.VarChar, 255))
        command.Parameters.Add(New SqlClient.SqlParameter("@dVersandMail", Data.SqlDbType.DateTime))
        command.Parameters.Add(New SqlClient.SqlParameter("@dZahlungsMail", Data.SqlDbType.DateTime))
        command.Parameters.Add(New SqlClient.SqlParameter("@cUserName", Data.SqlDbType.VarChar, 255))
        command.Parameters.Add(New SqlClient.SqlParameter("@cVerwendungszweck", Data.SqlDbType.VarChar, 255))
        command.Parameters.Add(New SqlClient.SqlParameter("@fSkonto", Data.SqlDbType.Decimal, 28, 15))
        command.Parameters.Add(New SqlClient.SqlParameter("@kColor", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@nStorno", Data.SqlDbType.TinyInt))
        command.Parameters.Add(New SqlClient.SqlParameter("@cModulID", Data.SqlDbType.VarChar, 255))
        command.Parameters.Add(New SqlClient.SqlParameter("@nZahlungsTyp", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@nHatUpload", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@fZusatzGewicht", Data.SqlDbType.Decimal, 28, 15))
        command.Parameters.Add(New SqlClient.SqlParameter("@nKomplettAusgeliefert", Data.SqlDbType.TinyInt))
        command.Parameters.Add(New SqlClient.SqlParameter("@dBezahlt", Data.SqlDbType.DateTime))
        command.Parameters.Add(New SqlClient.SqlParameter("@kSplitBestellung", Data.SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@nGesperrt", Data.SqlDbType.TinyInt))
        ' These VarChar parameters have no size, so the length of the actual value decides it.
        command.Parameters.Add(New SqlClient.SqlParameter("@cPUIZahlungsdaten", Data.SqlDbType.VarChar))
        command.Parameters.Add(New SqlClient.SqlParameter("@nPrio", Data.SqlDbType.TinyInt))
        command.Parameters.Add(New SqlClient.SqlParameter("@cVersandlandISO", Data.SqlDbType.VarChar))
        command.Parameters.Add(New SqlClient.SqlParameter("@cUstId", Data.SqlDbType.VarChar))
        command.Parameters.Add(New SqlClient.SqlParameter("@nPremium", Data.SqlDbType.TinyInt))

        command.Parameters("@kRechnung").Value = kRechnung
        command.Parameters("@kBenutzer").Value = kBenutzer
        command.Parameters("@kAdresse").Value = kAdresse
        command.Parameters("@kText").Value = kText
        command.Parameters("@kKunde").Value = kKunde
        ' String arguments are passed straight through. A Nothing string makes SqlClient treat the
        ' parameter as not supplied, which is not the same as the NULL that DatumOderNull sends
        ' for dates.
        command.Parameters("@cBestellNr").Value = cBestellNr
        command.Parameters("@cType").Value = cTyp
        command.Parameters("@cAnmerkung").Value = cAnmerkung
        ' dErstellt is a Date, not a string, so it never becomes NULL. Its default value lies
        ' before the earliest value SQL DateTime accepts and fails at execution.
        command.Parameters("@dErstellt").Value = dErstellt
        command.Parameters("@nZahlungsziel").Value = nZahlungsziel
        command.Parameters("@kVersandArt").Value = kVersandArt
        command.Parameters("@fVersandBruttoPreis").Value = fVersandBruttoPreis
        command.Parameters("@fRabatt").Value = fRabatt
        command.Parameters("@kInetBestellung").Value = kInetBestellung
        command.Parameters("@cVersandInfo").Value = cVersandInfo
        ' An empty or Nothing date string goes to the procedure as NULL. The same holds for
        ' @dLieferdatum, @dGedruckt, @dMailVersandt, @dVersandMail, @dZahlungsMail and @dBezahlt.
        command.Parameters("@dVersandt").Value = DatumOderNull(dVersandt)
        command.Parameters("@cIdentCode").Value = cIdentCode
        command.Parameters("@cBeschreibung").Value = cBeschreibung
        command.Parameters("@cInet").Value = cInet
        command.Parameters("@dLieferdatum").Value = DatumOderNull(dLieferdatum)
        command.Parameters("@kBestellHinweis").Value = kBestellHinweis
        command.Parameters("@cErloeskonto").Value = cErloeskonto
        command.Parameters("@cWaehrung").Value = cWaehrung
        command.Parameters("@fFaktor").Value = fFaktor
        command.Parameters("@kShop").Value = kShop
        command.Parameters("@kFirma").Value = kFirma
        command.Parameters("@kLogistik").Value = kLogistik
        command.Parameters("@nPlatform").Value = nPlatform
        command.Parameters("@kSprache").Value = kSprache
        command.Parameters("@fGutschein").Value = fGutschein
        command.Parameters("@dGedruckt").Value = DatumOderNull(dGedruckt)
        command.Parameters("@dMailVersandt").Value = DatumOderNull(dMailVersandt)
        command.Parameters("@cInetBestellnr").Value = cInetBestellnr
        command.Parameters("@kZahlungsArt").Value = kZahlungsArt
        command.Parameters("@kLieferAdresse").Value = kLieferAdresse
        command.Parameters("@kRechnungsAdresse").Value = kRechnungsAdresse
        command.Parameters("@nIGL").Value = nIGL
        command.Parameters("@nUStFrei").Value = nUSTFrei
        command.Parameters("@cStatus").Value = cStatus
        command.Parameters("@dVersandMail").Value = DatumOderNull(dVersandMail)
        command.Parameters("@dZahlungsMail").Value = DatumOderNull(dZahlungsMail)
        command.Parameters("@cUserName").Value = cUserName
        command.Parameters("@cVerwendungszweck").Value = cVerwendungszweck
        command.Parameters("@fSkonto").Value = fSkonto
        command.Parameters("@kColor").Value = kColor
        command.Parameters("@nStorno").Value = nStorno
        command.Parameters("@cModulID").Value = cModulID
        command.Parameters("@nZahlungsTyp").Value = nZahlungsTyp
        command.Parameters("@nHatUpload").Value = nHatUpload
        command.Parameters("@fZusatzGewicht").Value = fZusatzGewicht
        command.Parameters("@nKomplettAusgeliefert").Value = nKomplettAusgeliefert
        command.Parameters("@dBezahlt").Value = DatumOderNull(dBezahlt)
        command.Parameters("@kSplitBestellung").Value = kSplitBestellung
        command.Parameters("@nGesperrt").Value = nGesperrt
        command.Parameters("@cPUIZahlungsdaten").Value = cPUIZahlungsdaten
        command.Parameters("@nPrio").Value = nPrio
        ' These three have no argument in the signature. @cVersandlandISO and @cUstId are always
        ' NULL, and @nPremium is always 0.
        command.Parameters("@cVersandlandISO").Value = DBNull.Value
        command.Parameters("@cUstId").Value = DBNull.Value
        command.Parameters("@nPremium").Value = 0

        ' @kBestellung is the only non-input parameter. The Output direction must be set before
        ' ExecuteNonQuery so the procedure's value is copied back.
        command.Parameters("@kBestellung").Direction = Data.ParameterDirection.Output
        ' Input is already SqlParameter's default. That is why @kInetBestellung, which is missing
        ' from this list, is still sent as input.
        command.Parameters("@kRechnung").Direction = Data.ParameterDirection.Input
        command.Parameters("@kBenutzer").Direction = Data.ParameterDirection.Input
        command.Parameters("@kAdresse").Direction = Data.ParameterDirection.Input
        command.Parameters("@kText").Direction = Data.ParameterDirection.Input
        command.Parameters("@kKunde").Direction = Data.ParameterDirection.Input
        command.Parameters("@cBestellNr").Direction = Data.ParameterDirection.Input
        command.Parameters("@cType").Direction = Data.ParameterDirection.Input
        command.Parameters("@cAnmerkung").Direction = Data.ParameterDirection.Input
        command.Parameters("@dErstellt").Direction = Data.ParameterDirection.Input
        command.Parameters("@nZahlungsziel").Direction = Data.ParameterDirection.Input
        command.Parameters("@kVersandArt").Direction = Data.ParameterDirection.Input
        command.Parameters("@fVersandBruttoPreis").Direction = Data.ParameterDirection.Input
        command.Parameters("@fRabatt").Direction = Data.ParameterDirection.Input
        command.Parameters("@cVersandInfo").Direction = Data.ParameterDirection.Input
        command.Parameters("@dVersandt").Direction = Data.ParameterDirection.Input
        command.Parameters("@cIdentCode").Direction = Data.ParameterDirection.Input
        command.Parameters("@cBeschreibung").Direction = Data.ParameterDirection.Input
        command.Parameters("@cInet").Direction = Data.ParameterDirection.Input
        command.Parameters("@dLieferdatum").Direction = Data.ParameterDirection.Input
        command.Parameters("@kBestellHinweis").Direction = Data.ParameterDirection.Input
        command.Parameters("@cErloeskonto").Direction = Data.ParameterDirection.Input
        command.Parameters("@cWaehrung").Direction = Data.ParameterDirection.Input
        command.Parameters("@fFaktor").Direction = Data.ParameterDirection.Input
        command.Parameters("@kShop").Direction = Data.ParameterDirection.Input
        command.Parameters("@kFirma").Direction = Data.ParameterDirection.Input
        command.Parameters("@kLogistik").Direction = Data.ParameterDirection.Input
        command.Parameters("@nPlatform").Direction = Data.ParameterDirection.Input
        command.Parameters("@kSprache").Direction = Data.ParameterDirection.Input
        command.Parameters("@fGutschein").Direction = Data.ParameterDirection.Input
        command.Parameters("@dGedruckt").Direction = Data.ParameterDirection.Input
        command.Parameters("@dMailVersandt").Direction = Data.ParameterDirection.Input
        command.Parameters("@cInetBestellnr").Direction = Data.ParameterDirection.Input
        command.Parameters("@kZahlungsArt").Direction = Data.ParameterDirection.Input
        command.Parameters("@kLieferAdresse").Direction = Data.ParameterDirection.Input
        command.Parameters("@kRechnungsAdresse").Direction = Data.ParameterDirection.Input
        command.Parameters("@nIGL").Direction = Data.ParameterDirection.Input
        command.Parameters("@nUStFrei").Direction = Data.ParameterDirection.Input
        command.Parameters("@cStatus").Direction = Data.ParameterDirection.Input
        command.Parameters("@dVersandMail").Direction = Data.ParameterDirection.Input
        command.Parameters("@dZahlungsMail").Direction = Data.ParameterDirection.Input
        command.Parameters("@cUserName").Direction = Data.ParameterDirection.Input
        command.Parameters("@cVerwendungszweck").Direction = Data.ParameterDirection.Input
        command.Parameters("@fSkonto").Direction = Data.ParameterDirection.Input
        command.Parameters("@kColor").Direction = Data.ParameterDirection.Input
        command.Parameters("@nStorno").Direction = Data.ParameterDirection.Input
        command.Parameters("@cModulID").Direction = Data.ParameterDirection.Input
        command.Parameters("@nZahlungsTyp").Direction = Data.ParameterDirection.Input
        command.Parameters("@nHatUpload").Direction = Data.ParameterDirection.Input
        command.Parameters("@fZusatzGewicht").Direction = Data.ParameterDirection.Input
        command.Parameters("@nKomplettAusgeliefert").Direction = Data.ParameterDirection.Input
        command.Parameters("@dBezahlt").Direction = Data.ParameterDirection.Input
        command.Parameters("@kSplitBestellung").Direction = Data.ParameterDirection.Input
        command.Parameters("@nGesperrt").Direction = Data.ParameterDirection.Input
        command.Parameters("@cPUIZahlungsdaten").Direction = Data.ParameterDirection.Input
        command.Parameters("@nPrio").Direction = Data.ParameterDirection.Input
        command.Parameters("@cVersandlandISO").Direction = Data.ParameterDirection.Input
        command.Parameters("@nPremium").Direction = Data.ParameterDirection.Input
        command.Parameters("@cUstId").Direction = Data.ParameterDirection.Input

        ' The connection opens only once every parameter is prepared. If Open itself throws, the
        ' Try is never entered and the exception goes to the caller.
        connection.Open()
        Try
            ' There is no Catch, so a procedure error propagates to the caller after Finally has
            ' closed the connection.
            command.ExecuteNonQuery()

            ' The output value is read before Finally runs and comes back untyped. It can be
            ' DBNull if the procedure never assigns @kBestellung.
            Return command.Parameters("@kBestellung").Value
        Finally
            ' Runs after both the successful Return and an exception, so the connection is closed
            ' on either path.
            connection.Close()
        End Try
    End Function

#End Region
#End Region
End Class
