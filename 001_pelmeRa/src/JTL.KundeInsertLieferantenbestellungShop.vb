' Creates customers, changes a supplier order's status and registers a shop, all against a SQL
' Server database reached through a connection string that each function receives. The three
' customer functions take the same long list of arguments and turn it into a one-row table-valued
' argument, @Daten, for the stored procedure Kunde.spkundeInsert. They then read that procedure's
' integer return value. The first customer function builds the row as a DataTable, while the other
' two fill a MyKunde or MyKunde16 object and send it as an SqlDataRecord array. No state is kept
' between calls. ShopAnlegen must read the tpk counter before it advances it, and only then
' inserts the shop row.
Imports Microsoft.SqlServer.Server
Imports System.Data.Common
Imports System.Data.SqlClient
Imports pelmeRa.spKundeInsert

Partial Public Class JTL
    Public Shared Function spkundeInsertCompat(dbString As String, kInternalId As Integer, kInetKunde As Integer, kKundenKategorie As Integer, cKundenNr As String, cFirma As String, cAnrede As String, cTitel As String, cVorname As String, cName As String, cStrasse As String, cPLZ As String, cOrt As String, cLand As String, cTel As String, cFax As String, cEMail As String, cMobil As String, fRabatt As Decimal, cUSTID As String, cNewsletter As String, cZusatz As String, cEbayName As String, kBuyer As Integer,
                                               cAdressZusatz As String, cGeburtstag As String, cWWW As String, cSperre As String, cPostID As String, kKundenGruppe As Integer, nDrittland As Integer, nZahlungsziel As Integer, kSprache As Integer, cISO As String, cBundesland As String, cHerkunft As String, cHRNr As String, kZahlungsart As Integer, nDebitorennr As Integer, cSteuerNr As String, nKreditlimit As Integer, kKundenDrucktext As Integer,
                                               nMahnstopp As Integer, nMahnrhythmus As Integer,
                                               kFirma As Integer, fProvision As Decimal, nVertreter As Integer,
                                               fSkonto As Decimal, nSkontoInTagen As Integer) As Object


        ' The table only ever gets one row, so each call inserts exactly one customer.
        Dim kundeTable As New DataTable
        Dim IdColumn As New DataColumn
        IdColumn.DataType = System.Type.GetType("System.Int32")
        IdColumn.ColumnName = "kInternalId"
        ' Each Columns.Add appends at the next ordinal, so inserting or moving a column here
        ' shifts every later value one slot on the server side.
        kundeTable.Columns.Add(IdColumn)

        Dim kInetKundeColumn As New DataColumn
        kInetKundeColumn.DataType = System.Type.GetType("System.Int32")
        kInetKundeColumn.ColumnName = "kInetKunde"
        kundeTable.Columns.Add(kInetKundeColumn)

        Dim kKundenKategorieColumn As New DataColumn
        kKundenKategorieColumn.DataType = System.Type.GetType("System.Int32")
        kKundenKategorieColumn.ColumnName = "kKundenKategorie"
        kundeTable.Columns.Add(kKundenKategorieColumn)

        Dim cKundenNrColumn As New DataColumn
        cKundenNrColumn.DataType = System.Type.GetType("System.String")
        cKundenNrColumn.ColumnName = "cKundenNr"
        kundeTable.Columns.Add(cKundenNrColumn)

        Dim cFirmaColumn As New DataColumn
        cFirmaColumn.DataType = System.Type.GetType("System.String")
        cFirmaColumn.ColumnName = "cFirma"
        kundeTable.Columns.Add(cFirmaColumn)

        Dim cAnredeColumn As New DataColumn
        cAnredeColumn.DataType = System.Type.GetType("System.String")
        cAnredeColumn.ColumnName = "cAnrede"
        kundeTable.Columns.Add(cAnredeColumn)

        Dim cTitelColumn As New DataColumn
        cTitelColumn.DataType = System.Type.GetType("System.String")
        cTitelColumn.ColumnName = "cTitel"
        kundeTable.Columns.Add(cTitelColumn)

        Dim cVornameColumn As New DataColumn
        cVornameColumn.DataType = System.Type.GetType("System.String")
        cVornameColumn.ColumnName = "cVorname"
        kundeTable.Columns.Add(cVornameColumn)

        Dim cNameColumn As New DataColumn
        cNameColumn.DataType = System.Type.GetType("System.String")
        cNameColumn.ColumnName = "cName"
        kundeTable.Columns.Add(cNameColumn)

        Dim cStrasseColumn As New DataColumn
        cStrasseColumn.DataType = System.Type.GetType("System.String")
        cStrasseColumn.ColumnName = "cStrasse"
        kundeTable.Columns.Add(cStrasseColumn)

        Dim cPLZColumn As New DataColumn
        cPLZColumn.DataType = System.Type.GetType("System.String")
        cPLZColumn.ColumnName = "cPLZ"
        kundeTable.Columns.Add(cPLZColumn)

        Dim cOrtColumn As New DataColumn
        cOrtColumn.DataType = System.Type.GetType("System.String")
        cOrtColumn.ColumnName = "cOrt"
        kundeTable.Columns.Add(cOrtColumn)

        Dim cLandColumn As New DataColumn
        cLandColumn.DataType = System.Type.GetType("System.String")
        cLandColumn.ColumnName = "cLand"
        kundeTable.Columns.Add(cLandColumn)

        Dim cTelColumn As New DataColumn
        cTelColumn.DataType = System.Type.GetType("System.String")
        cTelColumn.ColumnName = "cTel"
        kundeTable.Columns.Add(cTelColumn)

        Dim cFaxColumn As New DataColumn
        cFaxColumn.DataType = System.Type.GetType("System.String")
        cFaxColumn.ColumnName = "cFax"
        kundeTable.Columns.Add(cFaxColumn)

        Dim cEMailColumn As New DataColumn
        cEMailColumn.DataType = System.Type.GetType("System.String")
        cEMailColumn.ColumnName = "cEMail"
        kundeTable.Columns.Add(cEMailColumn)

        ' dErstellt has no matching argument and is always filled with today's date further down.
        Dim dErstelltColumn As New DataColumn
        dErstelltColumn.DataType = System.Type.GetType("System.DateTime")
        dErstelltColumn.ColumnName = "dErstellt"
        kundeTable.Columns.Add(dErstelltColumn)

        Dim cMobilColumn As New DataColumn
        cMobilColumn.DataType = System.Type.GetType("System.String")
        cMobilColumn.ColumnName = "cMobil"
        kundeTable.Columns.Add(cMobilColumn)

        ' The Decimal column keeps fRabatt at full decimal precision instead of turning it into a
        ' floating-point value.
        Dim fRabattColumn As New DataColumn
        fRabattColumn.DataType = System.Type.GetType("System.Decimal")
        fRabattColumn.ColumnName = "fRabatt"
        kundeTable.Columns.Add(fRabattColumn)

        Dim cUstIdColumn As New DataColumn
        cUstIdColumn.DataType = System.Type.GetType("System.String")
        cUstIdColumn.ColumnName = "cUSTID"
        kundeTable.Columns.Add(cUstIdColumn)

        Dim cNewsletterColumn As New DataColumn
        cNewsletterColumn.DataType = System.Type.GetType("System.String")
        cNewsletterColumn.ColumnName = "cNewsletter"
        kundeTable.Columns.Add(cNewsletterColumn)

        Dim cZusatzColumn As New DataColumn
        cZusatzColumn.DataType = System.Type.GetType("System.String")
        cZusatzColumn.ColumnName = "cZusatz"
        kundeTable.Columns.Add(cZusatzColumn)

        Dim cEbayNameColumn As New DataColumn
        cEbayNameColumn.DataType = System.Type.GetType("System.String")
        cEbayNameColumn.ColumnName = "cEbayName"
        kundeTable.Columns.Add(cEbayNameColumn)

        Dim kBuyerColumn As New DataColumn
        kBuyerColumn.DataType = System.Type.GetType("System.Int32")
        kBuyerColumn.ColumnName = "kBuyer"
        kundeTable.Columns.Add(kBuyerColumn)

        Dim cAdressZusatzColumn As New DataColumn
        cAdressZusatzColumn.DataType = System.Type.GetType("System.String")
        cAdressZusatzColumn.ColumnName = "cAdressZusatz"
        kundeTable.Columns.Add(cAdressZusatzColumn)

        Dim cGeburtstagColumn As New DataColumn
        cGeburtstagColumn.DataType = System.Type.GetType("System.String")
        cGeburtstagColumn.ColumnName = "cGeburtstag"
        kundeTable.Columns.Add(cGeburtstagColumn)

        Dim cWWWColumn As New DataColumn
        cWWWColumn.DataType = System.Type.GetType("System.String")
        cWWWColumn.ColumnName = "cWWW"
        kundeTable.Columns.Add(cWWWColumn)

        Dim cSperreColumn As New DataColumn
        cSperreColumn.DataType = System.Type.GetType("System.String")
        cSperreColumn.ColumnName = "cSperre"
        kundeTable.Columns.Add(cSperreColumn)

        Dim cPostIDColumn As New DataColumn
        cPostIDColumn.DataType = System.Type.GetType("System.String")
        cPostIDColumn.ColumnName = "cPostID"
        kundeTable.Columns.Add(cPostIDColumn)

        Dim kKundenGruppeColumn As New DataColumn
        kKundenGruppeColumn.DataType = System.Type.GetType("System.Int32")
        kKundenGruppeColumn.ColumnName = "kKundenGruppe"
        kundeTable.Columns.Add(kKundenGruppeColumn)

        Dim nDrittlandColumn As New DataColumn
        nDrittlandColumn.DataType = System.Type.GetType("System.Int32")
        nDrittlandColumn.ColumnName = "nDrittland"
        kundeTable.Columns.Add(nDrittlandColumn)

        Dim nZahlungszielColumn As New DataColumn
        nZahlungszielColumn.DataType = System.Type.GetType("System.Int32")
        nZahlungszielColumn.ColumnName = "nZahlungsziel"
        kundeTable.Columns.Add(nZahlungszielColumn)

        Dim kSpracheColumn As New DataColumn
        kSpracheColumn.DataType = System.Type.GetType("System.Int32")
        kSpracheColumn.ColumnName = "kSprache"
        kundeTable.Columns.Add(kSpracheColumn)

        Dim cISOColumn As New DataColumn
        cISOColumn.DataType = System.Type.GetType("System.String")
        cISOColumn.ColumnName = "cISO"
        kundeTable.Columns.Add(cISOColumn)

        Dim cBundeslandColumn As New DataColumn
        cBundeslandColumn.DataType = System.Type.GetType("System.String")
        cBundeslandColumn.ColumnName = "cBundesland"
        kundeTable.Columns.Add(cBundeslandColumn)

        Dim cHerkunftColumn As New DataColumn
        cHerkunftColumn.DataType = System.Type.GetType("System.String")
        cHerkunftColumn.ColumnName = "cHerkunft"
        kundeTable.Columns.Add(cHerkunftColumn)

        ' cKassenKunde also has no argument and is always set to the literal "N" further down.
        Dim cKassenKundeColumn As New DataColumn
        cKassenKundeColumn.DataType = System.Type.GetType("System.String")
        cKassenKundeColumn.ColumnName = "cKassenKunde"
        kundeTable.Columns.Add(cKassenKundeColumn)

        Dim cHRNrColumn As New DataColumn
        cHRNrColumn.DataType = System.Type.GetType("System.String")
        cHRNrColumn.ColumnName = "cHRNr"
        kundeTable.Columns.Add(cHRNrColumn)

        Dim kZahlungsartColumn As New DataColumn
        kZahlungsartColumn.DataType = System.Type.GetType("System.Int32")
        kZahlungsartColumn.ColumnName = "kZahlungsart"
        kundeTable.Columns.Add(kZahlungsartColumn)

        Dim nDebitorennrColumn As New DataColumn
        nDebitorennrColumn.DataType = System.Type.GetType("System.Int32")
        nDebitorennrColumn.ColumnName = "nDebitorennr"
        kundeTable.Columns.Add(nDebitorennrColumn)

        Dim cSteuerNrColumn As New DataColumn
        cSteuerNrColumn.DataType = System.Type.GetType("System.String")
        cSteuerNrColumn.ColumnName = "cSteuerNr"
        kundeTable.Columns.Add(cSteuerNrColumn)

        ' nKreditlimit is typed Int32, so the credit limit travels as a whole number with no
        ' fractional part.
        Dim nKreditlimitColumn As New DataColumn
        nKreditlimitColumn.DataType = System.Type.GetType("System.Int32")
        nKreditlimitColumn.ColumnName = "nKreditlimit"
        kundeTable.Columns.Add(nKreditlimitColumn)

        Dim kKundenDrucktextColumn As New DataColumn
        kKundenDrucktextColumn.DataType = System.Type.GetType("System.Int32")
        kKundenDrucktextColumn.ColumnName = "kKundenDrucktext"
        kundeTable.Columns.Add(kKundenDrucktextColumn)

        Dim nMahnstoppColumn As New DataColumn
        nMahnstoppColumn.DataType = System.Type.GetType("System.Int32")
        nMahnstoppColumn.ColumnName = "nMahnstopp"
        kundeTable.Columns.Add(nMahnstoppColumn)

        Dim nMahnrhythmusColumn As New DataColumn
        nMahnrhythmusColumn.DataType = System.Type.GetType("System.Int32")
        nMahnrhythmusColumn.ColumnName = "nMahnrhythmus"
        kundeTable.Columns.Add(nMahnrhythmusColumn)

        ' Here kFirma is a full Int32 with no range check, while the record-based functions below
        ' squeeze it into a Byte.
        Dim kFirmaColumn As New DataColumn
        kFirmaColumn.DataType = System.Type.GetType("System.Int32")
        kFirmaColumn.ColumnName = "kFirma"
        kundeTable.Columns.Add(kFirmaColumn)

        Dim fProvisionColumn As New DataColumn
        fProvisionColumn.DataType = System.Type.GetType("System.Decimal")
        fProvisionColumn.ColumnName = "fProvision"
        kundeTable.Columns.Add(fProvisionColumn)

        Dim nVertreterColumn As New DataColumn
        nVertreterColumn.DataType = System.Type.GetType("System.Int32")
        nVertreterColumn.ColumnName = "nVertreter"
        kundeTable.Columns.Add(nVertreterColumn)

        Dim fSkontoColumn As New DataColumn
        fSkontoColumn.DataType = System.Type.GetType("System.Decimal")
        fSkontoColumn.ColumnName = "fSkonto"
        kundeTable.Columns.Add(fSkontoColumn)

        Dim nSkontoInTagenColumn As New DataColumn
        nSkontoInTagenColumn.DataType = System.Type.GetType("System.Int32")
        nSkontoInTagenColumn.ColumnName = "nSkontoInTagen"
        kundeTable.Columns.Add(nSkontoInTagenColumn)

        'Kunden adden
        Dim rowClient As DataRow = kundeTable.NewRow
        'kunde - kopfdaten

        rowClient("kInternalId") = kInternalId
        rowClient("kInetKunde") = kInetKunde
        rowClient("kKundenKategorie") = kKundenKategorie
        rowClient("cKundenNr") = cKundenNr
        rowClient("cFirma") = cFirma
        rowClient("cAnrede") = cAnrede
        rowClient("cTitel") = cTitel
        rowClient("cVorname") = cVorname
        rowClient("cName") = cName
        rowClient("cStrasse") = cStrasse
        rowClient("cPLZ") = cPLZ
        rowClient("cOrt") = cOrt
        rowClient("cLand") = cLand
        rowClient("cTel") = cTel
        rowClient("cFax") = cFax
        rowClient("cEMail") = cEMail
        ' Date.Today holds the local date at midnight, so a customer created at 15:42 is stored
        ' with time 00:00:00.
        rowClient("dErstellt") = Date.Today
        rowClient("cMobil") = cMobil
        rowClient("fRabatt") = fRabatt
        rowClient("cUSTID") = cUSTID
        rowClient("cNewsletter") = cNewsletter
        rowClient("cZusatz") = cZusatz
        rowClient("cEbayName") = cEbayName
        rowClient("kBuyer") = kBuyer
        rowClient("cAdressZusatz") = cAdressZusatz
        rowClient("cGeburtstag") = cGeburtstag
        rowClient("cWWW") = cWWW
        rowClient("cSperre") = cSperre
        rowClient("cPostID") = cPostID

        rowClient("kKundenGruppe") = kKundenGruppe
        rowClient("nDrittland") = nDrittland
        rowClient("nZahlungsziel") = nZahlungsziel
        rowClient("kSprache") = kSprache
        rowClient("cISO") = cISO
        rowClient("cBundesland") = cBundesland
        rowClient("cHerkunft") = cHerkunft
        ' Every customer inserted through this function is flagged "N" in cKassenKunde, whatever
        ' the caller passes.
        rowClient("cKassenKunde") = "N"
        rowClient("cHRNr") = cHRNr
        rowClient("kZahlungsart") = kZahlungsart
        rowClient("nDebitorennr") = nDebitorennr
        rowClient("cSteuerNr") = cSteuerNr
        rowClient("nKreditlimit") = nKreditlimit
        rowClient("kKundenDrucktext") = kKundenDrucktext

        rowClient("nMahnstopp") = nMahnstopp
        rowClient("nMahnrhythmus") = nMahnrhythmus

        rowClient("kFirma") = kFirma
        rowClient("fProvision") = fProvision
        rowClient("nVertreter") = nVertreter

        rowClient("fSkonto") = fSkonto
        rowClient("nSkontoInTagen") = nSkontoInTagen


        ' NewRow only creates a detached row; a row that never reaches Rows would leave the table
        ' empty and send no customer at all.
        kundeTable.Rows.Add(rowClient) 'Hier wird nämlich erst die neuzeile der tabelle des Kunden hinzugefügt!

        ' Nothing assigned to an Integer is 0, and that value stays in place when any later step
        ' throws.
        Dim returnValue As Integer = Nothing
        Try
            Using dbConnection As New SqlConnection(dbString)
                Dim dbCommand As SqlCommand = dbConnection.CreateCommand
                dbCommand.CommandType = CommandType.StoredProcedure
                dbCommand.CommandText = "Kunde.spkundeInsert"
                ' When AddWithValue gets a DataTable it infers SqlDbType.Structured. No TypeName
                ' is set, so the table type comes from the stored procedure's own declaration of
                ' @Daten.
                Dim dbKundenDaten As SqlParameter = dbCommand.Parameters.AddWithValue("@Daten", kundeTable)
                ' A ReturnValue parameter takes the value of the procedure's RETURN statement, not
                ' any result set or output parameter.
                dbCommand.Parameters.Add("@ReturnValue", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                dbConnection.Open()
                dbCommand.ExecuteNonQuery()
                ' The return value is only filled in after ExecuteNonQuery has finished, so it
                ' must be read after execution.
                returnValue = CInt(dbCommand.Parameters("@ReturnValue").Value)
                System.Console.WriteLine("Completed Updating the database")
                dbConnection.Close()
                ' Returning inside the Using block still disposes the connection, so Close above
                ' and this Return both leave it closed.
                Return returnValue
            End Using

        Catch ex As System.Exception
            ' ToString writes the exception type, message and stack trace. The exception is
            ' swallowed here and control falls to the final Return with 0.
            System.Console.WriteLine(ex.ToString)
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Runs Lieferantenbestellung.spLieferantenBestellungStatusAendern with the order key and the
    ''' new status, both as integer inputs. It reads no result. The function has no Return
    ''' statement, so its Object result is always Nothing. Unlike the customer functions it catches
    ''' nothing, so database errors reach the caller.
    ''' </summary>
    Public Shared Function spLieferantenBestellungStatusAendern(dbString As String, kLieferantenBestellung As Integer, nStatus As Integer) As Object
        ' Declared through the DbConnection and DbCommand base types, but the objects created are
        ' SqlClient types, so SqlParameter objects are the right kind to add.
        Dim MyCon As DbConnection = New SqlConnection
        MyCon.ConnectionString = dbString

        Dim MyCmd As DbCommand = New SqlCommand
        MyCmd.CommandType = CommandType.StoredProcedure
        MyCmd.CommandText = "Lieferantenbestellung.spLieferantenBestellungStatusAendern"
        MyCmd.Connection = MyCon

        'Datenbankparameter
        MyCmd.Parameters.Add(New SqlParameter("@kLieferantenBestellung", SqlDbType.Int))
        ' Parameters are first added untyped by value and then filled by name lookup, so each name
        ' string must match the one used in Add exactly.
        MyCmd.Parameters.Add(New SqlParameter("@nStatus", SqlDbType.Int))

        'Parameter-Werte übertragen
        MyCmd.Parameters("@kLieferantenBestellung").Value = kLieferantenBestellung
        ' Both values are plain Integers, so no conversion or range check happens before they
        ' reach the server.
        MyCmd.Parameters("@nStatus").Value = nStatus

        'Richtung
        MyCmd.Parameters("@kLieferantenBestellung").Direction = ParameterDirection.Input
        ' Input is already the default direction, so these two lines change nothing in how the
        ' call behaves.
        MyCmd.Parameters("@nStatus").Direction = ParameterDirection.Input

        'Query ausführen
        MyCon.Open()
        ' Open runs before the Try, so Finally only covers execution. If ExecuteNonQuery throws,
        ' the connection is still closed and the exception then propagates.
        Try
            MyCmd.ExecuteNonQuery()
        Finally
            MyCon.Close()
        End Try

    End Function

    Public Shared Function spkundeInsertAb15370(dbString As String, kInternalId As Integer, kInetKunde As Integer, kKundenKategorie As Integer, cKundenNr As String, cFirma As String, cAnrede As String, cTitel As String, cVorname As String, cName As String, cStrasse As String, cPLZ As String, cOrt As String, cLand As String, cTel As String, cFax As String, cEMail As String, cMobil As String, fRabatt As Decimal, cUSTID As String, cNewsletter As String, cZusatz As String, cEbayName As String, kBuyer As Integer,
                                               cAdressZusatz As String, cGeburtstag As String, cWWW As String, cSperre As String, cPostID As String, kKundenGruppe As Integer, nDrittland As Integer, nZahlungsziel As Integer, kSprache As Integer, cISO As String, cBundesland As String, cHerkunft As String, cHRNr As String, kZahlungsart As Integer, nDebitorennr As Integer, cSteuerNr As String, nKreditlimit As Integer, kKundenDrucktext As Integer,
                                               nMahnstopp As Integer, nMahnrhythmus As Integer,
                                               kFirma As Integer, fProvision As Decimal, nVertreter As Integer,
                                               fSkonto As Decimal, nSkontoInTagen As Integer) As Object
        ' Stays 0 unless the procedure call completes and its return value is read.
        Dim returnValue As Integer = Nothing
        Try
            Dim my_Kunde = New MyKunde()
            'kunde - kopfdaten
            '' Informationen zum Kunden bereitstellen


            my_Kunde.kInternalId = kInternalId
            my_Kunde.kInetKunde = kInetKunde
            my_Kunde.kKundenKategorie = kKundenKategorie
            my_Kunde.cKundenNr = cKundenNr
            my_Kunde.cFirma = cFirma
            my_Kunde.cAnrede = cAnrede
            my_Kunde.cTitel = cTitel
            my_Kunde.cVorname = cVorname
            my_Kunde.cName = cName
            my_Kunde.cStrasse = cStrasse
            my_Kunde.cPLZ = cPLZ
            my_Kunde.cOrt = cOrt
            my_Kunde.cLand = cLand
            my_Kunde.cTel = cTel
            my_Kunde.cFax = cFax
            my_Kunde.cEMail = cEMail
            ' As in the DataTable variant, the creation date is today's local date at midnight
            ' rather than the current time.
            my_Kunde.dErstellt = Date.Today
            my_Kunde.cMobil = cMobil
            my_Kunde.fRabatt = fRabatt
            my_Kunde.cUSTID = cUSTID
            my_Kunde.cNewsletter = cNewsletter
            my_Kunde.cZusatz = cZusatz
            my_Kunde.cEbayName = cEbayName
            my_Kunde.kBuyer = kBuyer
            my_Kunde.cAdressZusatz = cAdressZusatz
            my_Kunde.cGeburtstag = cGeburtstag
            my_Kunde.cWWW = cWWW
            my_Kunde.cSperre = cSperre
            my_Kunde.cPostID = cPostID

            my_Kunde.kKundenGruppe = kKundenGruppe
            my_Kunde.nZahlungsziel = nZahlungsziel
            my_Kunde.kSprache = kSprache
            my_Kunde.cISO = cISO
            my_Kunde.cBundesland = cBundesland
            my_Kunde.cHerkunft = cHerkunft
            ' The cKassenKunde flag is fixed to "N" here as well.
            my_Kunde.cKassenKunde = "N"
            my_Kunde.cHRNr = cHRNr
            my_Kunde.kZahlungsart = kZahlungsart
            my_Kunde.nDebitorennr = nDebitorennr
            my_Kunde.cSteuerNr = cSteuerNr
            my_Kunde.nKreditlimit = nKreditlimit
            my_Kunde.kKundenDrucktext = kKundenDrucktext

            ' CByte accepts only 0 to 255. For example, nMahnstopp = 300 raises an
            ' OverflowException, which the Catch turns into a console message and a return of 0
            ' before any connection is opened.
            my_Kunde.nMahnstopp = CByte(nMahnstopp)
            my_Kunde.nMahnrhythmus = nMahnrhythmus

            ' kFirma goes through the same Byte conversion, so company keys above 255 or below 0
            ' make the whole call fail.
            my_Kunde.kFirma = CByte(kFirma)
            my_Kunde.fProvision = fProvision
            ' nVertreter also has to fit in a Byte, or the call fails the same way.
            my_Kunde.nVertreter = CByte(nVertreter)

            my_Kunde.fSkonto = fSkonto
            my_Kunde.nSkontoInTagen = nSkontoInTagen


            ' A structured SqlParameter accepts any IEnumerable of SqlDataRecord, and each element
            ' becomes one table row, so this array yields exactly one customer row.
            Dim records As SqlDataRecord() = {my_Kunde.ToDataRecord()}

            ' The connection is opened only after the record has been built, so errors while
            ' filling the object never touch the database.
            Using connection As New SqlConnection(dbString)

                '' Öffnen der Datenbankverbindung
                connection.Open()

                '' Vorbereiten eines SQL-Command-Objekts
                Using command As SqlCommand = New SqlCommand("Kunde.spkundeInsert", connection)
                    command.CommandType = CommandType.StoredProcedure

                    ' SqlDbType.Structured is set explicitly, without a TypeName, so the server
                    ' takes the table type from the procedure's declaration of @Daten.
                    Dim kunden_parameter As SqlParameter = New SqlParameter("@Daten", SqlDbType.Structured)
                    kunden_parameter.SqlValue = records
                    ' With CommandType.StoredProcedure the parameters bind by name, so adding
                    ' @ReturnValue before @Daten has no effect on the call.
                    command.Parameters.Add("@ReturnValue", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                    command.Parameters.Add(kunden_parameter)
                    command.ExecuteNonQuery()
                    ' The return value is only available once ExecuteNonQuery has returned, which
                    ' is why it is read here and not earlier.
                    returnValue = CInt(command.Parameters("@ReturnValue").Value)
                    Return returnValue
                End Using
            End Using

        Catch ex As System.Exception
            ' Only ex.Message is printed, unlike the DataTable variant, which prints the full
            ' exception text.
            System.Console.WriteLine(ex.Message)
        End Try
        Return returnValue
    End Function

    Public Shared Function spkundeInsertAb16(dbString As String, kInternalId As Integer, kInetKunde As Integer, kKundenKategorie As Integer, cKundenNr As String, cFirma As String, cAnrede As String, cTitel As String, cVorname As String, cName As String, cStrasse As String, cPLZ As String, cOrt As String, cLand As String, cTel As String, cFax As String, cEMail As String, cMobil As String, fRabatt As Decimal, cUSTID As String, cNewsletter As String, cZusatz As String, cEbayName As String, kBuyer As Integer,
                                               cAdressZusatz As String, cGeburtstag As String, cWWW As String, cSperre As String, cPostID As String, kKundenGruppe As Integer, nDrittland As Integer, nZahlungsziel As Integer, kSprache As Integer, cISO As String, cBundesland As String, cHerkunft As String, cHRNr As String, kZahlungsart As Integer, nDebitorennr As Integer, cSteuerNr As String, nKreditlimit As Integer, kKundenDrucktext As Integer,
                                               nMahnstopp As Integer, nMahnrhythmus As Integer,
                                               kFirma As Integer, fProvision As Decimal, nVertreter As Integer,
                                               fSkonto As Decimal, nSkontoInTagen As Integer) As Object
        Dim returnValue As Integer = Nothing
        Try
            ' The assignments below start at kInetKunde; kInternalId is never set on this object.
            Dim my_Kunde = New MyKunde16()
            'kunde - kopfdaten
            '' Informationen zum Kunden bereitstellen
            my_Kunde.kInetKunde = kInetKunde
            my_Kunde.kKundenKategorie = kKundenKategorie
            my_Kunde.cKundenNr = cKundenNr
            my_Kunde.cFirma = cFirma
            my_Kunde.cAnrede = cAnrede
            my_Kunde.cTitel = cTitel
            my_Kunde.cVorname = cVorname
            my_Kunde.cName = cName
            my_Kunde.cStrasse = cStrasse
            my_Kunde.cPLZ = cPLZ
            my_Kunde.cOrt = cOrt
            my_Kunde.cLand = cLand
            my_Kunde.cTel = cTel
            my_Kunde.cFax = cFax
            my_Kunde.cEMail = cEMail
            ' Creation date is again today's local date at midnight.
            my_Kunde.dErstellt = Date.Today
            my_Kunde.cMobil = cMobil
            my_Kunde.fRabatt = fRabatt
            my_Kunde.cUSTID = cUSTID
            my_Kunde.cNewsletter = cNewsletter
            my_Kunde.cZusatz = cZusatz
            my_Kunde.cEbayName = cEbayName
            my_Kunde.kBuyer = kBuyer
            my_Kunde.cAdressZusatz = cAdressZusatz
            my_Kunde.cGeburtstag = cGeburtstag
            my_Kunde.cWWW = cWWW
            my_Kunde.cSperre = cSperre
            my_Kunde.cPostID = cPostID

            my_Kunde.kKundenGruppe = kKundenGruppe
            my_Kunde.nZahlungsziel = nZahlungsziel
            my_Kunde.kSprache = kSprache
            my_Kunde.cISO = cISO
            my_Kunde.cBundesland = cBundesland
            my_Kunde.cHerkunft = cHerkunft
            my_Kunde.cKassenKunde = "N"
            my_Kunde.cHRNr = cHRNr
            my_Kunde.kZahlungsart = kZahlungsart
            my_Kunde.nDebitorennr = nDebitorennr
            my_Kunde.cSteuerNr = cSteuerNr
            my_Kunde.nKreditlimit = nKreditlimit
            my_Kunde.kKundenDrucktext = kKundenDrucktext

            ' The same 0 to 255 Byte range applies here to nMahnstopp, kFirma and nVertreter, and
            ' an OverflowException ends the call with a return of 0.
            my_Kunde.nMahnstopp = CByte(nMahnstopp)
            my_Kunde.nMahnrhythmus = nMahnrhythmus

            my_Kunde.kFirma = CByte(kFirma)
            my_Kunde.fProvision = fProvision
            my_Kunde.nVertreter = CByte(nVertreter)

            my_Kunde.fSkonto = fSkonto
            my_Kunde.nSkontoInTagen = nSkontoInTagen


            ' One-element array, so one customer row is sent as @Daten.
            Dim records As SqlDataRecord() = {my_Kunde.ToDataRecord()}


            Using connection As New SqlConnection(dbString)

                '' Öffnen der Datenbankverbindung
                connection.Open()

                '' Vorbereiten eines SQL-Command-Objekts
                Using command As SqlCommand = New SqlCommand("Kunde.spKundeInsert", connection)
                    command.CommandType = CommandType.StoredProcedure

                    ' Same explicit Structured parameter without a TypeName as in the previous
                    ' function.
                    Dim kunden_parameter As SqlParameter = New SqlParameter("@Daten", SqlDbType.Structured)
                    kunden_parameter.SqlValue = records
                    command.Parameters.Add("@ReturnValue", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                    command.Parameters.Add(kunden_parameter)
                    command.ExecuteNonQuery()
                    ' Read after execution, because a ReturnValue parameter is only filled once
                    ' the procedure has finished.
                    returnValue = CInt(command.Parameters("@ReturnValue").Value)
                    Return returnValue
                End Using
            End Using

        Catch ex As System.Exception
            ' Only the message is printed, and the function falls through to return 0.
            System.Console.WriteLine(ex.Message)
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Takes the current tpk value for tShop as the new shop key and writes that value plus one
    ''' back as the next free key. It then inserts a tShop row in which only kShop, cName and kFirma
    ''' come from the arguments; every other column gets a fixed literal. Example: if Basis.tpk
    ''' returns "12", the counter is updated to "13", the shop is inserted with kShop '12', and "12"
    ''' is returned.
    ''' </summary>
    Public Shared Function ShopAnlegen(dbString As String, Shopname As String, kFirma As String) As Object
        'tpk
        Dim tShopID As String = Basis.tpk(dbString, "tShop")
        ' CDbl requires the stored counter to be numeric text, or it throws an
        ' InvalidCastException. CStr then turns the sum back into text, so "12" becomes "13".
        Dim naechsteShopID As String = CStr(CDbl(tShopID) + 1)
        ' Each single quote is doubled so it can sit inside a quoted SQL literal. For example,
        ' Max's Laden becomes Max''s Laden in the statement.
        Dim safeShopname As String = Replace(Shopname, "'", "''")
        Dim safeFirma As String = Replace(kFirma, "'", "''")
        ' The counter is advanced before the insert runs, so if the insert then fails, the key
        ' read above stays used up and the next call gets the following number.
        Basis.dbUpdate(dbString, "UPDATE dbo.tpk SET nummer = '" & naechsteShopID & "' WHERE cName = 'tShop'") 'tpk
        ' Every value, numeric columns included, is written as a quoted string literal, so the
        ' server converts each one to its column type. Only the shop name and kFirma pass through
        ' the quote doubling above.
        Basis.dbUpdate(dbString, "INSERT INTO dbo.tShop (kShop, cAPIKey, cName, cServerWeb, cBenutzerWeb, cPasswortWeb, nHttpPut, nShopAuftragsNr, nGesperrt, kFirma, nAngebot, kKategorie, nTyp, kAlterShop) VALUES ('" & tShopID & "', '" & "sylador" & "', '" & safeShopname & "', '" & "sylador" & "', '" & "DO_NOT_CHANGE_1" & "', '" & "', '" & "1" & "', '" & "0" & "', '" & "0" & "', '" & safeFirma & "', '" & "0" & "', '" & "0" & "', '" & "3" & "', '" & "" & "')")
        ' Returns the key read before the increment, which is the kShop value that was just
        ' inserted, as a String boxed in Object.
        Return tShopID
    End Function
End Class
