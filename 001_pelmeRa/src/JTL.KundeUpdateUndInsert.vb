' Two shared functions write one customer to SQL Server through stored procedures in the Kunde
' schema, each sending a single row as the table-valued parameter @Daten and reading back the
' procedure's return value. The update path builds an ADO.NET DataTable column by column, pairs
' every data column except kKunde with a Boolean xFlag_ column, fills one row and passes the table
' with AddWithValue together with @kBenutzer. The insert path describes its columns with
' SqlMetaData, fills one SqlDataRecord by position and passes an array holding that record as a
' Structured parameter. Both open their own connection from the given connection string and write
' database errors to the console instead of throwing, returning 0 in that case.
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Server

Partial Public Class JTL

    ''' <summary>
    ''' Updates one customer through Kunde.spKundeUpdate. The call passes one row as a table-valued
    ''' parameter, together with the acting user. It returns the procedure's return value, or 0
    ''' if the database call fails.
    ''' </summary>
    Public Shared Function spKundeUpdate(ByVal dbString As String, ByVal kBenutzer As Integer, ByVal kKunde As Integer, ByVal kInetKunde As Integer, ByVal kKundenKategorie As Integer, ByVal cKundenNr As String, ByVal fRabatt As Decimal, ByVal cNewsletter As String, ByVal cEbayName As String, ByVal kBuyer As Integer, ByVal cGeburtstag As String, ByVal cWWW As String, ByVal cSperre As String, ByVal kKundenGruppe As Integer, ByVal nDrittland As Integer, ByVal nZahlungsziel As Integer, ByVal kSprache As Integer, ByVal cHerkunft As String, ByVal cHRNr As String, ByVal kZahlungsart As Integer, ByVal nDebitorennr As Integer, ByVal cSteuerNr As String, ByVal nKreditlimit As Integer, ByVal kKundenDrucktext As Integer, ByVal nMahnstopp As Integer, ByVal nMahnrhythmus As Integer, ByVal kFirma As Integer, ByVal fProvision As Decimal, ByVal nVertreter As Integer, ByVal fSkonto As Decimal, ByVal nSkontoInTagen As Integer)
        'create table type
        Dim table As New Data.DataTable

        'create columns
        Dim col As New DataColumn

        ' A table-valued parameter built from a DataTable is matched to the server's table type by
        ' column position, not by name, so the order of these Add calls has to follow that type's
        ' column order. Moving, inserting or removing a column here shifts every later value into
        ' the wrong server column.
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "kKunde"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "kInetKunde"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        ' From here on, each data column is followed by a Boolean column named xFlag_ plus its
        ' name. The row below sets each one to True or False, and Kunde.spKundeUpdate receives
        ' them alongside the values.
        col.ColumnName = "xFlag_kInetKunde"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "kKundenKategorie"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_kKundenKategorie"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "cKundenNr"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_cKundenNr"
        table.Columns.Add(col)

        col = New DataColumn
        ' No parameter of this function supplies dErstellt. The row fills it with DBNull, so the
        ' column exists only to keep the positions of the later columns aligned with the table
        ' type.
        col.DataType = System.Type.GetType("System.DateTime")
        col.ColumnName = "dErstellt"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_dErstellt"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Decimal")
        col.ColumnName = "fRabatt"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_fRabatt"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "cNewsletter"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_cNewsletter"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "cEbayName"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_cEbayName"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "kBuyer"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_kBuyer"
        table.Columns.Add(col)

        ' cGeburtstag is sent as text rather than as a DateTime, so whatever string the caller
        ' passes reaches the procedure unchanged.
        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "cGeburtstag"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_cGeburtstag"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "cWWW"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_cWWW"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "cSperre"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_cSperre"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "kKundenGruppe"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_kKundenGruppe"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "nDrittland"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_nDrittland"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "nZahlungsziel"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_nZahlungsziel"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "kSprache"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_kSprache"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "cHerkunft"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_cHerkunft"
        table.Columns.Add(col)

        ' cKassenKunde has no matching parameter either. The row fills it with a fixed value.
        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "cKassenKunde"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_cKassenKunde"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "cHRNr"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_cHRNr"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "kZahlungsart"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_kZahlungsart"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "nDebitorennr"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_nDebitorennr"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "cSteuerNr"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_cSteuerNr"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "nKreditlimit"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_nKreditlimit"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "kKundenDrucktext"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_kKundenDrucktext"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "nMahnstopp"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_nMahnstopp"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "nMahnrhythmus"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_nMahnrhythmus"
        table.Columns.Add(col)

        col = New DataColumn
        ' kFirma is a Byte column although the parameter is an Integer. DataRow converts the value
        ' when it is stored, so kFirma must lie between 0 and 255.
        col.DataType = System.Type.GetType("System.Byte")
        col.ColumnName = "kFirma"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_kFirma"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Decimal")
        col.ColumnName = "fProvision"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_fProvision"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "nVertreter"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_nVertreter"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Decimal")
        col.ColumnName = "fSkonto"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_fSkonto"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "nSkontoInTagen"
        table.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "xFlag_nSkontoInTagen"
        table.Columns.Add(col)

        'eine zeile hinzufügen
        Dim row As DataRow = table.NewRow
        ' kKunde is the only column without an xFlag_ companion.
        row("kKunde") = kKunde
        row("kInetKunde") = kInetKunde
        ' Only ten flags are set to True: kKundenKategorie, cKundenNr, cWWW, kKundenGruppe,
        ' kSprache, cHerkunft, cHRNr, nDebitorennr, cSteuerNr and kFirma. Every other value, for
        ' example fRabatt or nKreditlimit, is still written into the row but carries a False flag.
        ' Turning a flag on or off changes what the procedure receives for that field without
        ' changing the signature.
        row("xFlag_kInetKunde") = False
        row("kKundenKategorie") = kKundenKategorie
        row("xFlag_kKundenKategorie") = True
        row("cKundenNr") = cKundenNr
        row("xFlag_cKundenNr") = True
        ' dErstellt is sent as DBNull with its flag False, because the caller gives no creation
        ' time.
        row("dErstellt") = DBNull.Value
        row("xFlag_dErstellt") = False
        row("fRabatt") = fRabatt
        row("xFlag_fRabatt") = False
        row("cNewsletter") = cNewsletter
        row("xFlag_cNewsletter") = False
        row("cEbayName") = cEbayName
        row("xFlag_cEbayName") = False
        row("kBuyer") = kBuyer
        row("xFlag_kBuyer") = False
        row("cGeburtstag") = cGeburtstag
        row("xFlag_cGeburtstag") = False
        row("cWWW") = cWWW
        row("xFlag_cWWW") = True
        row("cSperre") = cSperre
        row("xFlag_cSperre") = False
        row("kKundenGruppe") = kKundenGruppe
        row("xFlag_kKundenGruppe") = True
        row("nDrittland") = nDrittland
        row("xFlag_nDrittland") = False
        row("nZahlungsziel") = nZahlungsziel
        row("xFlag_nZahlungsziel") = False
        row("kSprache") = kSprache
        row("xFlag_kSprache") = True
        row("cHerkunft") = cHerkunft
        row("xFlag_cHerkunft") = True
        ' cKassenKunde is always "N" here, the same literal that the insert sends.
        row("cKassenKunde") = "N"
        row("xFlag_cKassenKunde") = False
        row("cHRNr") = cHRNr
        row("xFlag_cHRNr") = True
        row("kZahlungsart") = kZahlungsart
        row("xFlag_kZahlungsart") = False
        row("nDebitorennr") = nDebitorennr
        row("xFlag_nDebitorennr") = True
        row("cSteuerNr") = cSteuerNr
        row("xFlag_cSteuerNr") = True
        row("nKreditlimit") = nKreditlimit
        row("xFlag_nKreditlimit") = False
        row("kKundenDrucktext") = kKundenDrucktext
        row("xFlag_kKundenDrucktext") = False
        row("nMahnstopp") = nMahnstopp
        row("xFlag_nMahnstopp") = False
        row("nMahnrhythmus") = nMahnrhythmus
        row("xFlag_nMahnrhythmus") = False
        ' Any value that cannot be stored in its column's type, such as a kFirma of 300 in the
        ' Byte column, raises an exception while the row is filled. That happens before the Try,
        ' so the exception reaches the caller instead of turning into a return value of 0.
        row("kFirma") = kFirma
        row("xFlag_kFirma") = True
        row("fProvision") = fProvision
        row("xFlag_fProvision") = False
        row("nVertreter") = nVertreter
        row("xFlag_nVertreter") = False
        row("fSkonto") = fSkonto
        row("xFlag_fSkonto") = False
        row("nSkontoInTagen") = nSkontoInTagen
        row("xFlag_nSkontoInTagen") = False
        ' NewRow only creates a detached row. Without this Add, the table would be sent with zero
        ' rows.
        table.Rows.Add(row)

        Try
            ' The Using block disposes the connection on every exit path, including the early
            ' Return and an exception thrown inside.
            Using connection = New SqlConnection(dbString)
                Dim cmd As SqlCommand = connection.CreateCommand()
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "Kunde.spKundeUpdate"

                ' AddWithValue with a DataTable yields a Structured parameter. No TypeName is set
                ' because, for a stored procedure call, the server takes the table type from the
                ' procedure's own parameter declaration.
                cmd.Parameters.AddWithValue("@Daten", table)
                ' Only the update sends the acting user. The insert has no @kBenutzer.
                cmd.Parameters.Add(New SqlParameter("@kBenutzer", kBenutzer))

                ' The name of a ReturnValue parameter is not sent to the server. The parameter
                ' only receives the integer from the procedure's RETURN statement once
                ' ExecuteNonQuery has completed.
                Dim returnValue = cmd.Parameters.Add("@ReturnValue", SqlDbType.Int)
                returnValue.Direction = ParameterDirection.ReturnValue

                connection.Open()

                cmd.ExecuteNonQuery()
                ' kKunde is ByVal, so this reassignment only reuses the local variable. The
                ' caller's argument is unchanged, and the value returned is whatever the procedure
                ' returned, not necessarily the kKunde that was passed in.
                kKunde = cmd.Parameters("@ReturnValue").Value

                Console.WriteLine("Completed Updating the database")
                connection.Close()
                ' Returning inside Using still disposes the connection before control leaves the
                ' function.
                Return kKunde
            End Using

        Catch e As Exception
            ' Errors from opening, executing or reading the result are only written to the
            ' console. The caller then gets back 0, as from the customer inserts.
            Console.WriteLine(e.ToString())
        End Try
        ' Reached only through the Catch, so 0 stands for a failed call. A procedure that itself
        ' returns 0 cannot be told apart from a failure.
        Return 0
    End Function

    ''' <summary>
    ''' Inserts one customer through Kunde.spkundeInsert and returns the procedure's return value,
    ''' or 0 if the database call fails. Unlike the update, it also sends address and contact fields
    ''' such as cFirma, cVorname, cStrasse, cPLZ, cEMail and cUSTID. It uses no xFlag_ columns and
    ''' no user parameter.
    ''' </summary>
    Public Shared Function spkundeInsert(ByVal dbString As String, ByVal kInternalId As Integer, ByVal kInetKunde As Integer, ByVal kKundenKategorie As Integer, ByVal cKundenNr As String, ByVal cFirma As String, ByVal cAnrede As String, ByVal cTitel As String, ByVal cVorname As String, ByVal cName As String, ByVal cStrasse As String, ByVal cPLZ As String, ByVal cOrt As String, ByVal cLand As String, ByVal cTel As String, ByVal cFax As String, ByVal cEMail As String, ByVal cMobil As String, ByVal fRabatt As Decimal, ByVal cUSTID As String, ByVal cNewsletter As String, ByVal cZusatz As String, ByVal cEbayName As String, ByVal kBuyer As Integer, ByVal cAdressZusatz As String, ByVal cGeburtstag As String, ByVal cWWW As String, ByVal cSperre As String, ByVal cPostID As String, ByVal kKundenGruppe As Integer, ByVal nDrittland As Integer, ByVal nZahlungsziel As Integer, ByVal kSprache As Integer, ByVal cISO As String, ByVal cBundesland As String, ByVal cHerkunft As String, ByVal cHRNr As String, ByVal kZahlungsart As Integer, ByVal nDebitorennr As Integer, ByVal cSteuerNr As String, ByVal nKreditlimit As Integer, ByVal kKundenDrucktext As Integer, ByVal nMahnstopp As Integer, ByVal nMahnrhythmus As Integer, ByVal kFirma As Integer, ByVal fProvision As Decimal, ByVal nVertreter As Integer, ByVal fSkonto As Decimal, ByVal nSkontoInTagen As Integer)
        ' Joins year, month and day with hyphens and no zero padding, so a single-digit month or
        ' day stays one digit. CDate parses this text later, which drops the time of day, so
        ' dErstellt becomes midnight of the current local day.
        Dim dat As String = System.DateTime.Now.Year & "-" & System.DateTime.Now.Month & "-" & System.DateTime.Now.Day
        ' useServerDefault is True for kInternalId. The value placed in this column below is
        ' therefore not sent, and the default of the server's table type is used in its place.
        Dim edkinternalid As New SqlMetaData("kInternalId", SqlDbType.Int, True, False, SortOrder.Unspecified, -1)
        Dim edkinetkunde As New SqlMetaData("kInetKunde", SqlDbType.Int)
        Dim edkkundenkategorie As New SqlMetaData("kKundenKategorie", SqlDbType.Int)
        ' Name, SQL type and maximum length in each SqlMetaData describe one column of the
        ' server's table type. VarChar lengths such as 30 here are the limits the record declares
        ' for those strings.
        Dim edckundennr As New SqlMetaData("cKundenNr", SqlDbType.VarChar, 30)
        Dim edcfirma As New SqlMetaData("cFirma", SqlDbType.VarChar, 128)
        Dim edcanrede As New SqlMetaData("cAnrede", SqlDbType.VarChar, 30)
        Dim edctitel As New SqlMetaData("cTitel", SqlDbType.VarChar, 64)
        Dim edcvorname As New SqlMetaData("cVorname", SqlDbType.VarChar, 126)
        Dim edcname As New SqlMetaData("cName", SqlDbType.VarChar, 126)
        Dim edcstrasse As New SqlMetaData("cStrasse", SqlDbType.VarChar, 255)
        Dim edcplz As New SqlMetaData("cPLZ", SqlDbType.VarChar, 24)
        Dim edcort As New SqlMetaData("cOrt", SqlDbType.VarChar, 64)
        Dim edcland As New SqlMetaData("cLand", SqlDbType.VarChar, 64)
        Dim edctel As New SqlMetaData("cTel", SqlDbType.VarChar, 30)
        Dim edcfax As New SqlMetaData("cFax", SqlDbType.VarChar, 30)
        Dim edcemail As New SqlMetaData("cEMail", SqlDbType.VarChar, 255)
        ' dErstellt sits between cEMail and cMobil, so the CDate value in SetValues has to stay at
        ' that same position.
        Dim edderstellt As New SqlMetaData("dErstellt", SqlDbType.DateTime)
        Dim edcmobil As New SqlMetaData("cMobil", SqlDbType.VarChar, 30)
        ' Precision 25 with scale 13 allows 25 − 13 = 12 digits before the decimal point and 13
        ' after. fProvision and fSkonto use the same definition.
        Dim edfrabatt As New SqlMetaData("fRabatt", SqlDbType.Decimal, 25, 13)
        Dim edcustid As New SqlMetaData("cUSTID", SqlDbType.VarChar, 20)
        Dim edcnewsletter As New SqlMetaData("cNewsletter", SqlDbType.VarChar, 1)
        Dim edczusatz As New SqlMetaData("cZusatz", SqlDbType.VarChar, 60)
        Dim edcebayname As New SqlMetaData("cEbayName", SqlDbType.VarChar, 60)
        Dim edkbuyer As New SqlMetaData("kBuyer", SqlDbType.Int)
        Dim edcadresszusatz As New SqlMetaData("cAdressZusatz", SqlDbType.VarChar, 255)
        Dim edcgeburtstag As New SqlMetaData("cGeburtstag", SqlDbType.VarChar, 10)
        Dim edcwww As New SqlMetaData("cWWW", SqlDbType.VarChar, 255)
        Dim edcsperre As New SqlMetaData("cSperre", SqlDbType.VarChar, 1)
        Dim edcpostid As New SqlMetaData("cPostID", SqlDbType.VarChar, 255)
        Dim edkkundengruppe As New SqlMetaData("kKundenGruppe", SqlDbType.Int)
        ' nDrittland is declared TinyInt, but SetValues always puts CByte(0) in this position, so
        ' the insert sends 0 whatever the nDrittland parameter holds.
        Dim edndrittland As New SqlMetaData("nDrittland", SqlDbType.TinyInt)
        Dim ednzahlungsziel As New SqlMetaData("nZahlungsziel", SqlDbType.Int)
        Dim edksprache As New SqlMetaData("kSprache", SqlDbType.Int)
        Dim edciso As New SqlMetaData("cISO", SqlDbType.VarChar, 5)
        Dim edcbundesland As New SqlMetaData("cBundesland", SqlDbType.VarChar, 255)
        Dim edcherkunft As New SqlMetaData("cHerkunft", SqlDbType.VarChar, 255)
        ' cKassenKunde is a fixed-length Char(1). SetValues fills it with the literal "N",
        ' matching the update.
        Dim edckassenkunde As New SqlMetaData("cKassenKunde", SqlDbType.Char, 1)
        Dim edchrnr As New SqlMetaData("cHRNr", SqlDbType.VarChar, 255)
        Dim edkzahlungsart As New SqlMetaData("kZahlungsart", SqlDbType.Int)
        Dim eddebitorennr As New SqlMetaData("nDebitorennr", SqlDbType.Int)
        Dim edcsteuernr As New SqlMetaData("cSteuerNr", SqlDbType.VarChar, 255)
        Dim ednkreditlimit As New SqlMetaData("nKreditlimit", SqlDbType.Int)
        Dim edkkundendrucktext As New SqlMetaData("kKundenDrucktext", SqlDbType.Int)
        Dim ednmahnstopp As New SqlMetaData("nMahnstopp", SqlDbType.TinyInt)
        Dim ednmahnrhythmus As New SqlMetaData("nMahnrhythmus", SqlDbType.Int)
        ' kFirma, nMahnstopp and nVertreter are TinyInt columns. Their Integer parameters go
        ' through CByte in SetValues, which throws an OverflowException for values outside 0 to
        ' 255. That happens before any Try, so the caller sees the exception.
        Dim edkfirma As New SqlMetaData("kFirma", SqlDbType.TinyInt)
        Dim edfprovision As New SqlMetaData("fProvision", SqlDbType.Decimal, 25, 13)
        Dim ednvertreter As New SqlMetaData("nVertreter", SqlDbType.TinyInt)
        Dim edfskonto As New SqlMetaData("fSkonto", SqlDbType.Decimal, 25, 13)
        Dim ednskontointagen As New SqlMetaData("nSkontoInTagen", SqlDbType.Int)

        ' The order of the metadata in this constructor fixes each column's ordinal in the record.
        ' It must follow the server table type and match the order of the values in SetValues.
        Dim RowDaten = New SqlDataRecord(edkinternalid, edkinetkunde, edkkundenkategorie, edckundennr, edcfirma, edcanrede, edctitel, edcvorname,
                                         edcname, edcstrasse, edcplz, edcort, edcland, edctel, edcfax, edcemail, edderstellt, edcmobil,
                                         edfrabatt, edcustid, edcnewsletter, edczusatz, edcebayname, edkbuyer, edcadresszusatz, edcgeburtstag,
                                         edcwww, edcsperre, edcpostid, edkkundengruppe, edndrittland, ednzahlungsziel, edksprache, edciso,
                                         edcbundesland, edcherkunft, edckassenkunde, edchrnr, edkzahlungsart, eddebitorennr, edcsteuernr, ednkreditlimit,
                                         edkkundendrucktext, ednmahnstopp, ednmahnrhythmus, edkfirma, edfprovision, ednvertreter, edfskonto, ednskontointagen)

        ' SetValues assigns purely by position. The TinyInt columns receive Byte values through
        ' CByte, because the record checks each value against its column's SQL type. Swapping two
        ' arguments of the same type, such as two strings, would put them in the wrong columns.
        RowDaten.SetValues(kInternalId, kInetKunde, kKundenKategorie, cKundenNr, cFirma, cAnrede, cTitel, cVorname,
                           cName, cStrasse, cPLZ, cOrt, cLand, cTel, cFax, cEMail, CDate(dat), cMobil,
                           fRabatt, cUSTID, cNewsletter, cZusatz, cEbayName, kBuyer, cAdressZusatz, cGeburtstag,
                           cWWW, cSperre, cPostID, kKundenGruppe, CByte(0), nZahlungsziel, kSprache, cISO,
                           cBundesland, cHerkunft, "N", cHRNr, kZahlungsart, nDebitorennr, cSteuerNr, nKreditlimit,
                           kKundenDrucktext, CByte(nMahnstopp), nMahnrhythmus, CByte(kFirma), fProvision, CByte(nVertreter), fSkonto, nSkontoInTagen)

        ' Stays 0 if opening, executing or reading the return value fails, so 0 is the failure
        ' result.
        Dim kKunde As Integer = 0
        Try
            Using connection = New SqlConnection(dbString)
                ' The connection is opened before the command is built. A failure here, such as an
                ' unreachable server, skips the inner block and is handled by the outer Catch.
                connection.Open()
                Try
                    Using Kommando = New SqlClient.SqlCommand("Kunde.spkundeInsert", connection)
                        Kommando.CommandType = CommandType.StoredProcedure
                        ' Structured plus an array of SqlDataRecord sends exactly one row. As in
                        ' the update, no TypeName is set and the procedure's parameter declaration
                        ' supplies the table type.
                        Dim parDaten As New SqlClient.SqlParameter("@Daten", SqlDbType.Structured)
                        parDaten.SqlValue = New SqlDataRecord() {RowDaten}
                        Kommando.Parameters.Add(parDaten)
                        ' Receives the integer from the procedure's RETURN statement after
                        ' execution.
                        Kommando.Parameters.Add("@ReturnValue", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                        Kommando.ExecuteNonQuery()
                        ' CInt runs inside the inner Try, so a return value that cannot be
                        ' converted is only logged, and kKunde keeps 0.
                        kKunde = CInt(Kommando.Parameters("@ReturnValue").Value)
                    End Using
                Catch e As Exception
                    ' Command errors are caught here, so execution continues to the Close call
                    ' below and the function still returns normally.
                    Console.WriteLine(e.ToString())
                End Try
                ' Runs whether or not the command failed. The Using block would also close the
                ' connection when disposing it.
                connection.Close()
            End Using
        Catch e As Exception
            ' Catches errors from creating or opening the connection, for example an invalid
            ' connection string, and writes them to the console in the same way.
            Console.WriteLine(e.ToString())
        End Try
        ' Either the procedure's return value or 0. The method itself never throws for database
        ' errors, only for the CByte conversions made before the Try.
        Return kKunde
    End Function

End Class
