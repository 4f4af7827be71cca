Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient

Partial Public Class JTL


    ''' <summary>
    ''' Deletes only when the position belongs to the given order, so a mismatched pair removes
    ''' nothing. Returns the number of rows removed, which is 0 when no row matches.
    ''' </summary>
    Public Shared Function BestellpositionLoeschen(ByVal dbString As String, ByVal kAuftragPosition As Integer, ByVal kAuftrag As Integer)
        ' The Using block disposes the connection even when Open or the DELETE throws, so an
        ' exception never leaves it open. The explicit Close before Return only ends it a little
        ' earlier on the normal path.
        Using connection = New SqlConnection(dbString)
            connection.Open()
            ' Both keys are sent as typed Int parameters rather than pasted into the text, so the
            ' statement text is the same on every call and only the values change.
            Dim query As String = "DELETE FROM Verkauf.tAuftragPosition WHERE kAuftragPosition = @kAuftragPosition AND kAuftrag = @kAuftrag"
            Dim command As SqlCommand = New SqlCommand(query, connection)
            command.Parameters.Add("@kAuftragPosition", SqlDbType.Int).Value = kAuftragPosition
            command.Parameters.Add("@kAuftrag", SqlDbType.Int).Value = kAuftrag
            Dim i As Integer

            i = command.ExecuteNonQuery()
            connection.Close()
            ' The function declares no return type, so the count reaches the caller boxed in an
            ' Object. Under Option Strict Off, a caller comparing it with 0 relies on a run-time
            ' conversion.
            Return i
        End Using
    End Function


    Public Shared Function spBestellposAnlegen(ByVal dbString As String,
                                               ByVal kArtikel As Integer,
                                               ByVal kBestellung As Integer,
                                               ByVal fVKPreis As Decimal,
                                               ByVal fMwSt As Decimal,
                                               ByVal nAnzahl As Decimal,
                                               ByVal fRabatt As Decimal,
                                               ByVal cString As String,
                                               ByVal fVKNetto As Decimal,
                                               ByVal cArtNr As String,
                                               ByVal nType As Integer,
                                               ByVal cHinweis As String,
                                               ByVal nHatUpload As Integer,
                                               ByVal cUnique As String,
                                               ByVal kKonfigitem As Integer,
                                               ByVal nDropshipping As Integer,
                                               ByVal fEkNetto As Decimal,
                                               ByVal cOrderItemId As String,
                                               ByVal cItemId As String,
                                               ByVal cTransactionID As String,
                                               ByVal kAmazonBestellungPos As Integer,
                                               ByVal nSort As Integer,
                                               ByVal kBestellStueckliste As Integer)
        ' The variables are typed as DbConnection and DbCommand, but the objects are SqlClient
        ' ones. The SqlParameter objects added below rely on the command underneath being a
        ' SqlCommand.
        Dim mySQLConnection As DbConnection = New SqlConnection
        mySQLConnection.ConnectionString = dbString
        Dim SQLCommand As DbCommand = New SqlCommand
        ' With StoredProcedure, SqlClient treats CommandText as the name of a procedure to call
        ' rather than as a batch of SQL text.
        SQLCommand.CommandType = CommandType.StoredProcedure
        SQLCommand.CommandText = "spBestellposAnlegen"
        ' The connection is attached here but opened only after every parameter is set up, so an
        ' error while building parameters never leaves an open connection behind.
        SQLCommand.Connection = mySQLConnection
        ' With CommandType.StoredProcedure, parameters are matched by name, so the order of these
        ' Add calls need not follow the procedure's declaration.
        SQLCommand.Parameters.Add(New SqlParameter("@kArtikel", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@kBestellung", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@fVKPreis", SqlDbType.Decimal))
        SQLCommand.Parameters.Add(New SqlParameter("@fMwSt", SqlDbType.Decimal))
        SQLCommand.Parameters.Add(New SqlParameter("@nAnzahl", SqlDbType.Decimal))
        SQLCommand.Parameters.Add(New SqlParameter("@fRabatt", SqlDbType.Decimal))
        ' Input strings longer than the Size given here are cut to that length by SqlParameter,
        ' without an error.
        SQLCommand.Parameters.Add(New SqlParameter("@cString", SqlDbType.VarChar, 255))
        SQLCommand.Parameters.Add(New SqlParameter("@fVKNetto", SqlDbType.Decimal))
        ' Text sizes differ per parameter: @cArtNr takes 100 characters, @cHinweis 2000 and
        ' @cUnique only 30, so the same truncation rule cuts each at a different length.
        SQLCommand.Parameters.Add(New SqlParameter("@cArtNr", SqlDbType.VarChar, 100))
        ' TinyInt holds 0 to 255. An nType outside that range fails when the command runs, not
        ' when the value is assigned.
        SQLCommand.Parameters.Add(New SqlParameter("@nType", SqlDbType.TinyInt))
        SQLCommand.Parameters.Add(New SqlParameter("@cHinweis", SqlDbType.VarChar, 2000))
        SQLCommand.Parameters.Add(New SqlParameter("@nHatUpload", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@cUnique", SqlDbType.VarChar, 30))
        SQLCommand.Parameters.Add(New SqlParameter("@kKonfigitem", SqlDbType.Int))
        ' @nDropshipping is TinyInt as well, so the 0 to 255 range described for @nType also
        ' applies to nDropshipping, which the method accepts as an Integer.
        SQLCommand.Parameters.Add(New SqlParameter("@nDropshipping", SqlDbType.TinyInt))
        SQLCommand.Parameters.Add(New SqlParameter("@fEkNetto", SqlDbType.Decimal))
        ' The three external identifiers are VarChar, not NVarChar, so characters outside the
        ' server's code page are not kept as sent.
        SQLCommand.Parameters.Add(New SqlParameter("@cOrderItemId", SqlDbType.VarChar, 255))
        SQLCommand.Parameters.Add(New SqlParameter("@cItemId", SqlDbType.VarChar, 255))
        SQLCommand.Parameters.Add(New SqlParameter("@cTransactionID", SqlDbType.VarChar, 255))
        SQLCommand.Parameters.Add(New SqlParameter("@kAmazonBestellungPos", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@nSort", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@kBestellStueckliste", SqlDbType.Int))
        ' @cEinheit and @nEckDatenNichtAktualisieren have no matching method argument; their
        ' values come from constants further down.
        SQLCommand.Parameters.Add(New SqlParameter("@cEinheit", SqlDbType.VarChar, 255))
        SQLCommand.Parameters.Add(New SqlParameter("@nEckDatenNichtAktualisieren", SqlDbType.Int))
        ' @kBestellpos never gets a Value here, because the procedure fills it; only its name and
        ' Int type matter before the call.
        SQLCommand.Parameters.Add(New SqlParameter("@kBestellpos", SqlDbType.Int))
        ' Parameters are looked up by name, so a misspelled name in any of these lines throws an
        ' IndexOutOfRangeException from the collection instead of being silently skipped.
        SQLCommand.Parameters("@kArtikel").Value = kArtikel
        SQLCommand.Parameters("@kBestellung").Value = kBestellung
        SQLCommand.Parameters("@fVKPreis").Value = fVKPreis
        SQLCommand.Parameters("@fMwSt").Value = fMwSt
        SQLCommand.Parameters("@nAnzahl").Value = nAnzahl
        SQLCommand.Parameters("@fRabatt").Value = fRabatt
        ' A Nothing string is not sent as SQL NULL. The parameter then counts as not supplied, and
        ' the procedure rejects that unless it declares a default.
        SQLCommand.Parameters("@cString").Value = cString
        SQLCommand.Parameters("@fVKNetto").Value = fVKNetto
        SQLCommand.Parameters("@cArtNr").Value = cArtNr
        SQLCommand.Parameters("@nType").Value = nType
        SQLCommand.Parameters("@cHinweis").Value = cHinweis
        SQLCommand.Parameters("@nHatUpload").Value = nHatUpload
        SQLCommand.Parameters("@cUnique").Value = cUnique
        SQLCommand.Parameters("@kKonfigitem").Value = kKonfigitem
        SQLCommand.Parameters("@nDropshipping").Value = nDropshipping
        SQLCommand.Parameters("@fEkNetto").Value = fEkNetto
        SQLCommand.Parameters("@cOrderItemId").Value = cOrderItemId
        SQLCommand.Parameters("@cItemId").Value = cItemId
        SQLCommand.Parameters("@cTransactionID").Value = cTransactionID
        SQLCommand.Parameters("@kAmazonBestellungPos").Value = kAmazonBestellungPos
        SQLCommand.Parameters("@nSort").Value = nSort
        SQLCommand.Parameters("@kBestellStueckliste").Value = kBestellStueckliste
        ' The unit is always passed as SQL NULL, whatever the caller supplies elsewhere.
        SQLCommand.Parameters("@cEinheit").Value = DBNull.Value
        ' Always 0 from this method. Callers have no way to change it.
        SQLCommand.Parameters("@nEckDatenNichtAktualisieren").Value = 0
        ' Input is already the direction of a newly created SqlParameter, so this block restates
        ' the default for each caller-supplied value; the Output assignment on @kBestellpos is the
        ' one that changes behaviour.
        SQLCommand.Parameters("@kArtikel").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kBestellung").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@fVKPreis").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@fMwSt").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nAnzahl").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@fRabatt").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cString").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@fVKNetto").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cArtNr").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nType").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cHinweis").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nHatUpload").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cUnique").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kKonfigitem").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nDropshipping").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@fEkNetto").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cOrderItemId").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cItemId").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cTransactionID").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kAmazonBestellungPos").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nSort").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kBestellStueckliste").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cEinheit").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nEckDatenNichtAktualisieren").Direction = ParameterDirection.Input
        ' The only output parameter. It carries the key of the inserted line back to the caller.
        SQLCommand.Parameters("@kBestellpos").Direction = ParameterDirection.Output
        ' Open sits outside the Try: if it throws, there is nothing to close, and the Finally only
        ' ever covers a connection that did open.
        mySQLConnection.Open()
        Try
            ' The row count from ExecuteNonQuery is discarded; the result of this method comes
            ' solely from the output parameter.
            SQLCommand.ExecuteNonQuery()
        Finally
            ' Runs whether the call succeeds or throws, so the connection is always closed. With
            ' no Catch, any SqlException still reaches the caller unchanged.
            mySQLConnection.Close()
        End Try
        ' Output values are filled in once ExecuteNonQuery returns, so reading @kBestellpos after
        ' Close still works. With no declared return type the caller gets an Object. It is
        ' DBNull.Value if the procedure never assigns the key.
        Return SQLCommand.Parameters("@kBestellpos").Value
    End Function

    ''' <summary>
    ''' Deletes one order line through spBestellposLoeschen, identified only by kBestellpos. The
    ''' function has no Return, so the caller receives Nothing; success shows only as the absence of
    ''' an exception.
    ''' </summary>
    Public Shared Function spBestellposLoeschen(ByVal dbString As String,
                                               ByVal kBestellpos As Integer)
        Dim mySQLConnection As DbConnection = New SqlConnection
        mySQLConnection.ConnectionString = dbString
        Dim SQLCommand As DbCommand = New SqlCommand
        SQLCommand.CommandType = CommandType.StoredProcedure
        SQLCommand.CommandText = "spBestellposLoeschen"
        SQLCommand.Connection = mySQLConnection
        ' @xBestellpos is declared as Xml but is always sent as SQL NULL below, so kBestellpos is
        ' the only value that identifies the line.
        SQLCommand.Parameters.Add(New SqlParameter("@xBestellpos", SqlDbType.Xml))
        SQLCommand.Parameters.Add(New SqlParameter("@kBestellpos", SqlDbType.Int))
        ' DBNull.Value, not Nothing, is what makes this parameter go to the procedure as an
        ' explicit NULL.
        SQLCommand.Parameters("@xBestellpos").Value = DBNull.Value
        SQLCommand.Parameters("@kBestellpos").Value = kBestellpos
        SQLCommand.Parameters("@xBestellpos").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kBestellpos").Direction = ParameterDirection.Input
        ' Same sequence as in spBestellposAnlegen: open after setup, execute, close in Finally.
        mySQLConnection.Open()
        Try
            SQLCommand.ExecuteNonQuery()
        Finally
            mySQLConnection.Close()
        End Try
    End Function


    ''' <summary>
    ''' Changes an existing order line through spBestellposAendern. The arguments, parameter types
    ''' and sizes match spBestellposAnlegen one for one, with kBestellpos added first, and the same
    ''' two constants are sent. A type or size change in one method therefore has a twin in the
    ''' other.
    ''' </summary>
    Public Shared Function spBestellposAendern(ByVal dbString As String,
                                               ByVal kBestellpos As Integer,
                                               ByVal kArtikel As Integer,
                                               ByVal kBestellung As Integer,
                                               ByVal fVKPreis As Decimal,
                                               ByVal fMwSt As Decimal,
                                               ByVal nAnzahl As Decimal,
                                               ByVal fRabatt As Decimal,
                                               ByVal cString As String,
                                               ByVal fVKNetto As Decimal,
                                               ByVal cArtNr As String,
                                               ByVal nType As Integer,
                                               ByVal cHinweis As String,
                                               ByVal nHatUpload As Integer,
                                               ByVal cUnique As String,
                                               ByVal kKonfigitem As Integer,
                                               ByVal nDropshipping As Integer,
                                               ByVal fEkNetto As Decimal,
                                               ByVal cOrderItemId As String,
                                               ByVal cItemId As String,
                                               ByVal cTransactionID As String,
                                               ByVal kAmazonBestellungPos As Integer,
                                               ByVal nSort As Integer,
                                               ByVal kBestellStueckliste As Integer)
        ' Built the same way as the insert: declare each parameter, fill its value, set its
        ' direction, then open, execute and close.
        Dim mySQLConnection As DbConnection = New SqlConnection
        mySQLConnection.ConnectionString = dbString
        Dim SQLCommand As DbCommand = New SqlCommand
        SQLCommand.CommandType = CommandType.StoredProcedure
        SQLCommand.CommandText = "spBestellposAendern"
        SQLCommand.Connection = mySQLConnection
        ' Here @kBestellpos is added first and given a value from the caller, because the
        ' procedure needs it to find the line to change.
        SQLCommand.Parameters.Add(New SqlParameter("@kBestellpos", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@kArtikel", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@kBestellung", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@fVKPreis", SqlDbType.Decimal))
        SQLCommand.Parameters.Add(New SqlParameter("@fMwSt", SqlDbType.Decimal))
        SQLCommand.Parameters.Add(New SqlParameter("@nAnzahl", SqlDbType.Decimal))
        SQLCommand.Parameters.Add(New SqlParameter("@fRabatt", SqlDbType.Decimal))
        SQLCommand.Parameters.Add(New SqlParameter("@cString", SqlDbType.VarChar, 255))
        SQLCommand.Parameters.Add(New SqlParameter("@fVKNetto", SqlDbType.Decimal))
        SQLCommand.Parameters.Add(New SqlParameter("@cArtNr", SqlDbType.VarChar, 100))
        SQLCommand.Parameters.Add(New SqlParameter("@nType", SqlDbType.TinyInt))
        SQLCommand.Parameters.Add(New SqlParameter("@cHinweis", SqlDbType.VarChar, 2000))
        SQLCommand.Parameters.Add(New SqlParameter("@nHatUpload", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@cUnique", SqlDbType.VarChar, 30))
        SQLCommand.Parameters.Add(New SqlParameter("@kKonfigitem", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@nDropshipping", SqlDbType.TinyInt))
        SQLCommand.Parameters.Add(New SqlParameter("@fEkNetto", SqlDbType.Decimal))
        SQLCommand.Parameters.Add(New SqlParameter("@cOrderItemId", SqlDbType.VarChar, 255))
        SQLCommand.Parameters.Add(New SqlParameter("@cItemId", SqlDbType.VarChar, 255))
        SQLCommand.Parameters.Add(New SqlParameter("@cTransactionID", SqlDbType.VarChar, 255))
        SQLCommand.Parameters.Add(New SqlParameter("@kAmazonBestellungPos", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@nSort", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@kBestellStueckliste", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@cEinheit", SqlDbType.VarChar, 255))
        SQLCommand.Parameters.Add(New SqlParameter("@nEckDatenNichtAktualisieren", SqlDbType.Int))
        SQLCommand.Parameters("@kBestellpos").Value = kBestellpos
        SQLCommand.Parameters("@kArtikel").Value = kArtikel
        SQLCommand.Parameters("@kBestellung").Value = kBestellung
        SQLCommand.Parameters("@fVKPreis").Value = fVKPreis
        SQLCommand.Parameters("@fMwSt").Value = fMwSt
        SQLCommand.Parameters("@nAnzahl").Value = nAnzahl
        SQLCommand.Parameters("@fRabatt").Value = fRabatt
        SQLCommand.Parameters("@cString").Value = cString
        SQLCommand.Parameters("@fVKNetto").Value = fVKNetto
        SQLCommand.Parameters("@cArtNr").Value = cArtNr
        SQLCommand.Parameters("@nType").Value = nType
        SQLCommand.Parameters("@cHinweis").Value = cHinweis
        SQLCommand.Parameters("@nHatUpload").Value = nHatUpload
        SQLCommand.Parameters("@cUnique").Value = cUnique
        SQLCommand.Parameters("@kKonfigitem").Value = kKonfigitem
        SQLCommand.Parameters("@nDropshipping").Value = nDropshipping
        SQLCommand.Parameters("@fEkNetto").Value = fEkNetto
        SQLCommand.Parameters("@cOrderItemId").Value = cOrderItemId
        SQLCommand.Parameters("@cItemId").Value = cItemId
        SQLCommand.Parameters("@cTransactionID").Value = cTransactionID
        SQLCommand.Parameters("@kAmazonBestellungPos").Value = kAmazonBestellungPos
        SQLCommand.Parameters("@nSort").Value = nSort
        SQLCommand.Parameters("@kBestellStueckliste").Value = kBestellStueckliste
        ' As in spBestellposAnlegen, the unit goes as SQL NULL and the flag as 0, whatever the
        ' arguments are.
        SQLCommand.Parameters("@cEinheit").Value = DBNull.Value
        SQLCommand.Parameters("@nEckDatenNichtAktualisieren").Value = 0
        ' These Input assignments restate the default direction, as in spBestellposAnlegen.
        SQLCommand.Parameters("@kArtikel").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kBestellung").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@fVKPreis").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@fMwSt").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nAnzahl").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@fRabatt").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cString").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@fVKNetto").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cArtNr").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nType").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cHinweis").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nHatUpload").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cUnique").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kKonfigitem").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nDropshipping").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@fEkNetto").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cOrderItemId").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cItemId").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cTransactionID").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kAmazonBestellungPos").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nSort").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kBestellStueckliste").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cEinheit").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nEckDatenNichtAktualisieren").Direction = ParameterDirection.Input
        ' Unlike in spBestellposAnlegen, @kBestellpos is an input here: it selects the line to
        ' change.
        SQLCommand.Parameters("@kBestellpos").Direction = ParameterDirection.Input
        mySQLConnection.Open()
        Try
            ' The row count is not read, so the method returns the same result whether or not the
            ' procedure changed a row.
            SQLCommand.ExecuteNonQuery()
        Finally
            mySQLConnection.Close()
        End Try
        ' The string "OK" is the only result. Errors come back as exceptions from ExecuteNonQuery.
        Return "OK"
    End Function

    ''' <summary>
    ''' Deletes a whole order through the procedure spBestellungLoeschen. The VB name is spelled
    ''' with ö but the procedure name with oe, so a search in the database needs the second
    ''' spelling. No value is returned; failures arrive as exceptions.
    ''' </summary>
    Public Shared Function spBestellungLöschen(ByVal dbString As String,
                                               ByVal kBestellung As Integer)
        Dim mySQLConnection As DbConnection = New SqlConnection
        mySQLConnection.ConnectionString = dbString
        Dim SQLCommand As DbCommand = New SqlCommand
        SQLCommand.CommandType = CommandType.StoredProcedure
        SQLCommand.CommandText = "spBestellungLoeschen"
        SQLCommand.Connection = mySQLConnection
        ' Like @xBestellpos in spBestellposLoeschen, @xBestellung is always NULL, so only
        ' kBestellung identifies the order.
        SQLCommand.Parameters.Add(New SqlParameter("@xBestellung", SqlDbType.Xml))
        SQLCommand.Parameters.Add(New SqlParameter("@kBestellung", SqlDbType.Int))
        SQLCommand.Parameters("@xBestellung").Value = DBNull.Value
        SQLCommand.Parameters("@kBestellung").Value = kBestellung
        SQLCommand.Parameters("@xBestellung").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kBestellung").Direction = ParameterDirection.Input
        mySQLConnection.Open()
        Try
            SQLCommand.ExecuteNonQuery()
        Finally
            mySQLConnection.Close()
        End Try
    End Function

    Public Shared Function spNaechsteNummer(ByVal dbString As String, ByVal cName As String, ByVal kFirma As Integer)
        Dim mySQLConnection As DbConnection = New SqlConnection
        mySQLConnection.ConnectionString = dbString
        Dim SQLCommand As DbCommand = New SqlCommand
        SQLCommand.CommandType = CommandType.StoredProcedure
        SQLCommand.CommandText = "spGetNextNummer"
        SQLCommand.Connection = mySQLConnection
        ' @cName is VarChar 100, so a longer name is truncated before it reaches the procedure,
        ' which then looks up a different, shorter name.
        SQLCommand.Parameters.Add(New SqlParameter("@cName", SqlDbType.VarChar, 100))
        SQLCommand.Parameters.Add(New SqlParameter("@kFirma", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@nNoUpdate", SqlDbType.TinyInt))
        ' The output is limited to 30 characters. A longer value from the procedure would be cut
        ' to that size.
        SQLCommand.Parameters.Add(New SqlParameter("@cNeueNummer", SqlDbType.VarChar, 30))
        SQLCommand.Parameters("@cName").Value = cName
        SQLCommand.Parameters("@kFirma").Value = kFirma
        ' @nNoUpdate is always sent as 0 from this method.
        SQLCommand.Parameters("@nNoUpdate").Value = 0
        SQLCommand.Parameters("@cName").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kFirma").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nNoUpdate").Direction = ParameterDirection.Input
        ' @cNeueNummer is the only output and gets no value beforehand, so whatever comes back was
        ' set by the procedure.
        SQLCommand.Parameters("@cNeueNummer").Direction = ParameterDirection.Output
        mySQLConnection.Open()
        Try
            SQLCommand.ExecuteNonQuery()
        Finally
            mySQLConnection.Close()
        End Try
        ' Returned as Object, so a caller that needs a String must convert it. The value is
        ' DBNull.Value if the procedure sets no number.
        Return SQLCommand.Parameters("@cNeueNummer").Value
    End Function

    Public Shared Function spGetAndUpdatePK(ByVal dbString As String, ByVal cName As String)
        Dim mySQLConnection As DbConnection = New SqlConnection
        mySQLConnection.ConnectionString = dbString
        Dim SQLCommand As DbCommand = New SqlCommand
        SQLCommand.CommandType = CommandType.StoredProcedure
        SQLCommand.CommandText = "spGetAndUpdatePK"
        SQLCommand.Connection = mySQLConnection
        SQLCommand.Parameters.Add(New SqlParameter("@cName", SqlDbType.VarChar, 100))
        ' @kId has no value of its own before the call. If the procedure leaves it unset, it comes
        ' back as DBNull.Value.
        SQLCommand.Parameters.Add(New SqlParameter("@kId", SqlDbType.Int))
        SQLCommand.Parameters("@cName").Value = cName
        SQLCommand.Parameters("@cName").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kId").Direction = ParameterDirection.Output
        mySQLConnection.Open()
        Try
            SQLCommand.ExecuteNonQuery()
        Finally
            mySQLConnection.Close()
        End Try
        ' The caller must convert this Object. Under Option Strict Off, assigning it to an Integer
        ' converts implicitly and fails at run time when the value is DBNull.
        Return SQLCommand.Parameters("@kId").Value
    End Function

    ''' <summary>
    ''' Adds an attribute through spAddAttribut. No value is returned, and failures surface only as
    ''' exceptions.
    ''' </summary>
    Public Shared Function spAddAttribut(ByVal dbString As String, ByVal cWertVarChar As String, ByVal cName As String, ByVal cGruppeName As String,
                                                ByVal cBeschreibung As String, ByVal kSprache As Integer, ByVal kFeldTyp As Integer, ByVal nIstStandard As Integer,
                                                ByVal nIstMehrsprachig As Integer, ByVal cWertListe As String, ByVal nBezugstyp As Integer)
        Dim mySQLConnection As DbConnection = New SqlConnection
        mySQLConnection.ConnectionString = dbString
        Dim SQLCommand As DbCommand = New SqlCommand
        SQLCommand.CommandType = CommandType.StoredProcedure
        SQLCommand.CommandText = "spAddAttribut"
        SQLCommand.Connection = mySQLConnection
        ' @cWertVarChar is sent as NVarChar with size 100, so longer input is cut to 100
        ' characters.
        SQLCommand.Parameters.Add(New SqlParameter("@cWertVarChar", SqlDbType.NVarChar, 100))
        ' @cName is VarChar while the other text parameters are NVarChar. Only @cName is therefore
        ' limited to the characters of the server's code page.
        SQLCommand.Parameters.Add(New SqlParameter("@cName", SqlDbType.VarChar, 100))
        SQLCommand.Parameters.Add(New SqlParameter("@cGruppeName", SqlDbType.NVarChar, 100))
        ' @cBeschreibung allows 300 characters, the widest text parameter of this call.
        SQLCommand.Parameters.Add(New SqlParameter("@cBeschreibung", SqlDbType.NVarChar, 300))
        SQLCommand.Parameters.Add(New SqlParameter("@kSprache", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@kFeldTyp", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@nIstStandard", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@nIstMehrsprachig", SqlDbType.Int))
        SQLCommand.Parameters.Add(New SqlParameter("@cWertListe", SqlDbType.NVarChar, 100))
        ' nBezugstyp and the other integer arguments are passed unchanged as Int; this method
        ' checks none of their ranges.
        SQLCommand.Parameters.Add(New SqlParameter("@nBezugstyp", SqlDbType.Int))
        SQLCommand.Parameters("@cWertVarChar").Value = cWertVarChar
        SQLCommand.Parameters("@cName").Value = cName
        SQLCommand.Parameters("@cGruppeName").Value = cGruppeName
        SQLCommand.Parameters("@cBeschreibung").Value = cBeschreibung
        SQLCommand.Parameters("@kSprache").Value = kSprache
        SQLCommand.Parameters("@kFeldTyp").Value = kFeldTyp
        SQLCommand.Parameters("@nIstStandard").Value = nIstStandard
        SQLCommand.Parameters("@nIstMehrsprachig").Value = nIstMehrsprachig
        SQLCommand.Parameters("@cWertListe").Value = cWertListe
        SQLCommand.Parameters("@nBezugstyp").Value = nBezugstyp
        ' Directions are set in a different order from the Add calls. This is harmless because
        ' each parameter is looked up by name.
        SQLCommand.Parameters("@cName").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cWertVarChar").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cGruppeName").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cBeschreibung").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kSprache").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@kFeldTyp").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nIstStandard").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nIstMehrsprachig").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@cWertListe").Direction = ParameterDirection.Input
        SQLCommand.Parameters("@nBezugstyp").Direction = ParameterDirection.Input
        ' The Finally closes the connection even if spAddAttribut raises an error, and that error
        ' still propagates to the caller.
        mySQLConnection.Open()
        Try
            SQLCommand.ExecuteNonQuery()
        Finally
            mySQLConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Records one payment through Zahlungsabgleich.spZahlungErstellen and returns the procedure's
    ''' RETURN value. A failure is written to the console and thrown on to the caller.
    ''' </summary>
    Public Shared Function spZahlungErstellen(ByVal dbString As String, ByVal cName As String, ByVal dDatum As Date,
                                               ByVal fBetrag As Decimal, ByVal kBestellung As Integer, ByVal kBenutzer As Integer,
                                               ByVal nAnzahlung As Integer, ByVal cHinweis As String, ByVal kZahlungsart As Integer,
                                               ByVal nKeinExport As Integer, ByVal cSKRManuell As String, ByVal cExternalTransactionId As String,
                                               ByVal kZahlungsabgleichUmsatz As Integer, ByVal nZuweisungstyp As Integer,
                                               ByVal nZahlungstyp As Integer, ByVal cZuweisungsinfo As String,
                                               ByVal nZuweisungswertung As Integer, ByVal fOffenerBetrag As Decimal)
        ' Starts at 0 and is assigned only from the procedure's RETURN value after a successful
        ' call.
        Dim returnValue As Integer = 0
        Try
            ' Each argument is copied unchanged into the record field of the same name; this
            ' method itself neither converts nor checks any of them.
            Dim myZahlung As New pelmeRa.spZahlungErstellen.MyZahlung
            With myZahlung
                .cName = cName
                .dDatum = dDatum
                .fBetrag = fBetrag
                .kBestellung = kBestellung
                .kBenutzer = kBenutzer
                .nAnzahlung = nAnzahlung
                .cHinweis = cHinweis
                .kZahlungsart = kZahlungsart
                .nKeinExport = nKeinExport
                .cSKRManuell = cSKRManuell
                .cExternalTransactionId = cExternalTransactionId
                .kZahlungsabgleichUmsatz = kZahlungsabgleichUmsatz
                .nZuweisungstyp = nZuweisungstyp
                .nZahlungstyp = nZahlungstyp
                .cZuweisungsinfo = cZuweisungsinfo
                .nZuweisungswertung = nZuweisungswertung
                .fOffenerBetrag = fOffenerBetrag
            End With

            ' The record is wrapped in a one-element array so that @type receives it as a table
            ' value holding exactly one row.
            Dim zahlungRecords() = {myZahlung.ToDataRecord}
            ' Unlike the procedure calls above, this one uses Using blocks, which dispose the
            ' command and the connection whether ExecuteNonQuery succeeds or throws.
            Using cn = New SqlConnection(dbString)
                cn.Open()
                ' The procedure name carries its schema, Zahlungsabgleich, so it resolves
                ' regardless of the login's default schema.
                Using SqlCommand = New SqlClient.SqlCommand("Zahlungsabgleich.spZahlungErstellen", cn)
                    SqlCommand.CommandType = CommandType.StoredProcedure

                    ' No TypeName is set. For a stored-procedure call, SQL Server takes the table
                    ' type from the procedure's own declaration of @type.
                    Dim sqlp As System.Data.SqlClient.SqlParameter = New SqlClient.SqlParameter("@type", SqlDbType.Structured)
                    sqlp.SqlValue = zahlungRecords
                    ' Holds the procedure's RETURN value. SQL Server sets it even when the
                    ' procedure ends without an explicit RETURN, and it is then 0.
                    SqlCommand.Parameters.Add("@ReturnValue", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                    ' The return-value parameter is added before @type, but order does not matter:
                    ' SqlClient recognises it by its direction, and the name @ReturnValue is used
                    ' only to read it back here.
                    SqlCommand.Parameters.Add(sqlp)

                    ' The return value can only be read after ExecuteNonQuery has finished; before
                    ' that the ReturnValue parameter holds nothing.
                    SqlCommand.ExecuteNonQuery()
                    returnValue = CInt(SqlCommand.Parameters("@ReturnValue").Value)
                    ' Returning inside the Using blocks still disposes the command and the
                    ' connection on the way out.
                    Return returnValue
                End Using
            End Using
        Catch ex As Exception
            ' Any failure, from filling the record to executing the call, is reported on the
            ' console and rethrown, since a 0 could not be told apart from a procedure that
            ' returned 0 itself.
            Console.WriteLine(ex.Message)
            ' Throw without an argument keeps the original stack trace, so the caller sees where
            ' inside SqlClient or the record code the failure started.
            Throw
        End Try

        Return returnValue
    End Function


    ''' <summary>
    ''' Gives order kAuftrag the attribute kAttribut, plus one language row with kSprache 0 and
    ''' value 1, on one open connection.
    ''' </summary>
    Public Shared Function ServiceAuftragAttributSetzen(ByVal dbString As String, ByVal kAuftrag As Integer, ByVal kAttribut As Integer)
        ' Both INSERT commands run on this one connection, opened once. The Using disposes it even
        ' if either statement throws.
        Using cn = New SqlConnection(dbString)

            cn.Open()
            ' SCOPE_IDENTITY yields the key generated by this INSERT in this batch, not one from
            ' triggers or other sessions. It comes back as a decimal, so it is converted with
            ' CInt.
            Dim query As String = "INSERT INTO Verkauf.tAuftragAttribut (kAuftrag, kAttribut) VALUES (@kAuftrag, @kAttribut);Select SCOPE_IDENTITY();"
            Dim SQlCommand As New SqlCommand(query, cn)
            SQlCommand.Parameters.Add("@kAuftrag", SqlDbType.Int).Value = kAuftrag
            SQlCommand.Parameters.Add("@kAttribut", SqlDbType.Int).Value = kAttribut
            ' The INSERT produces no result set, so ExecuteScalar reads the first column of the
            ' SELECT that follows it.
            Dim kAuftragAttribut As Integer = CInt(SQlCommand.ExecuteScalar())

            ' This row points to the key just read, so it must run after the first insert.
            ' kSprache 0 and nWertInt 1 are the same for every call.
            Dim query2 As String = "INSERT INTO Verkauf.tAuftragAttributSprache (kAuftragAttribut, kSprache, nWertInt) VALUES (@kAuftragAttribut, 0, 1);"
            ' Worked example: if the first insert yields key 57, this command inserts the row (57,
            ' 0, 1) into the language table.
            Dim SQlCommand2 As New SqlCommand(query2, cn)
            SQlCommand2.Parameters.Add("@kAuftragAttribut", SqlDbType.Int).Value = kAuftragAttribut
            Dim i As Integer = SQlCommand2.ExecuteNonQuery()

            ' Closed explicitly before the method leaves. The Using would close it as well, and on
            ' an exception only the Using does.
            cn.Close()
            ' True is the only value returned. A database error surfaces as an exception instead.
            Return True
        End Using

    End Function

End Class
