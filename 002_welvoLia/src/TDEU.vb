' Each export function writes one semicolon-separated CSV beside the executable and then logs it
' with clAllgemein.syladorBestellungEintragen. UmlagerungenSenden and LieferantenBestellungSenden
' first look up the warehouse's recipient company. They then use NOT EXISTS against the SYLADOR
' table to choose one order that has not been exported yet. BestellungSenden exports whichever
' delivery note the caller passes in, and it uses CsvFeld to protect its free-text columns. All
' three return the bare file name on success and the text "False" otherwise. Callers must
' therefore compare the result with that string rather than with a Boolean.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports RestSharp

''' <summary>
''' Sends documents from the merchandise-management database to the fulfilment warehouse as
''' semicolon-separated CSV files under Downloads\TDEU\Export and records each one in
''' SYLADOR_tBestellung as "Erledigt".
''' </summary>
Public Class TDEU

#Region "Export"

    ''' <summary>
    ''' The function has no declared return type, so it returns Object holding a String. The order
    ''' lookup yields one String, so each call exports at most one transfer order. Three pending
    ''' orders need three calls.
    ''' </summary>
    Public Shared Function UmlagerungenSenden(kShop As String, kWarenlager As String)
        ' The warehouse is tied to its orders only through this company name, which the query
        ' below compares with tLieferadresse.cFirma. Apostrophes are doubled so a name like
        ' "O'Brien" stays inside the SQL literal.
        Dim cFirma As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cEmpfaengerFirma FROM dbo.tWarenlager WHERE kWarenlager = '" + Replace(kWarenlager, "'", "''") + "'")
        ' Only transfer orders (cType 'U') without a SYLADOR row of type 'Umlagerung' qualify. The
        ' SYLADOR entry written after the export is what keeps an order from being sent twice.
        Dim kBestellung As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "
                                                               SELECT kBestellung FROM dbo.tBestellung 
                                                                LEFT JOIN dbo.tLieferadresse AS tLiefer ON tLiefer.kLieferadresse = tBestellung.kLieferAdresse WHERE tBestellung.cType = 'U' AND tLiefer.cFirma = '" + Replace(cFirma, "'", "''") + "' AND NOT EXISTS 
                                                                (
                                                            	SELECT 1
                                                               	FROM dbo.SYLADOR_tBestellung AS tKOSYNCbest
                                                            	WHERE tKOSYNCbest.cWawiBestellung = tBestellung.kBestellung
                                                                AND tKOSYNCbest.cArt = 'Umlagerung'
                                                                )")

        ' An empty lookup means no pending transfer order for this company, and the function
        ' returns before any file is created.
        If kBestellung <> "" Then
            ' FileMode.Create overwrites an existing file of the same name. The Export folder must
            ' already exist, because this constructor runs outside the Try and its
            ' DirectoryNotFoundException goes straight to the caller.
            Dim dtStream As New FileStream(System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\Downloads\TDEU\Export\Umlagerung-" & kBestellung & ".csv", FileMode.Create)
            ' Passing Encoding.UTF8 to StreamWriter writes a byte order mark at the start of the
            ' file, before the header row.
            Dim oWriter As New StreamWriter(dtStream, System.Text.Encoding.UTF8)

            ' Each row after this header holds the article number and the incoming quantity, for
            ' example "A-100;5".
            oWriter.WriteLine("ArtikelNr;ZulaufMenge")

            Dim sql As String = "SELECT * FROM dbo.tbestellpos WHERE tBestellung_kBestellung = @kBestellung"
            Try
                ' The Using block closes the connection even when an exception jumps to the Catch
                ' below.
                Using connection As New SqlConnection(dbString)
                    Dim command As New SqlCommand(sql, connection)
                    command.Parameters.AddWithValue("@kBestellung", kBestellung)
                    connection.Open()
                    Dim reader As SqlDataReader = command.ExecuteReader()

                    While reader.Read()
                        If reader.HasRows Then
                            ' Convert.ToInt32 rounds a fractional quantity to the nearest even
                            ' integer: 2.5 becomes 2 and 3.5 becomes 4. A DBNull quantity throws
                            ' InvalidCastException, which the Catch handles by deleting the file.
                            oWriter.WriteLine(reader("cArtNr") & ";" & Convert.ToInt32(reader("nAnzahl")))
                        Else
                            Return "False"
                        End If
                    End While

                    connection.Close()
                End Using
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                ' The partial file is closed and removed, so nothing half-written is sent.
                oWriter.Close()
                ' dtStream.Name holds the full path. The writer is closed first because an open
                ' handle would stop File.Delete from removing the file.
                File.Delete(dtStream.Name)
                ' This return comes before the SYLADOR entry, so a failed order stays pending and
                ' is picked up again on the next call.
                Return "False"
            End Try
            ' Closing flushes the writer's buffer to disk. It comes before the SYLADOR entry so an
            ' order marked as exported always has a complete file.
            oWriter.Close()

            'Eintragen für verarbeitung
            clAllgemein.syladorBestellungEintragen(dbString, kShop, "TDEU-Halle", kBestellung, "", Date.Now, "0.00", "Umlagerung", "", "Erledigt", "", "1", "0", "", "")

            ' Only the file name is returned. The caller has to join it with Downloads\TDEU\Export
            ' to reach the file.
            Return "Umlagerung-" & kBestellung & ".csv"
        Else
            Return "False"
        End If
    End Function

    ''' <summary>
    ''' Same flow as UmlagerungenSenden, for supplier orders, tracked in SYLADOR under type
    ''' 'LieferBest'.
    ''' </summary>
    Public Shared Function LieferantenBestellungSenden(kShop As String, kWarenlager As String)
        'Datem vom Laden suchen
        Dim cFirma As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cEmpfaengerFirma FROM dbo.tWarenlager WHERE kWarenlager = '" + Replace(kWarenlager, "'", "''") + "'")
        ' The kLieferantenBestellungLA filter skips supplier orders without a delivery-address
        ' record, and the cFirma match keeps only orders delivered to this warehouse's company.
        Dim kLieferantenBestellung As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kLieferantenBestellung FROM dbo.tLieferantenBestellung AS tLieferBest
                                                                                        LEFT JOIN dbo.tLieferantenBestellungLA AS tLiefer ON tLiefer.kLieferantenBestellungLA = tLieferBest.kLieferantenBestellungLA WHERE tLieferBest.kLieferantenBestellungLA != '0' AND tLiefer.cFirma = '" + Replace(cFirma, "'", "''") + "' AND NOT EXISTS
                                                                                        (
                                                                                        	SELECT 1
                                                                                        	FROM dbo.SYLADOR_tBestellung AS tKOSYNCbest
                                                                                        	WHERE tKOSYNCbest.cWawiBestellung = tLieferBest.kLieferantenBestellung
                                                                                        	AND tKOSYNCbest.cArt = 'LieferBest'
                                                                                        )")
        'kundenspezifisch
        If kLieferantenBestellung <> "" Then
            ' As with transfers, an earlier file for the same supplier order is overwritten, and a
            ' missing Export folder throws before the Try.
            Dim dtStream As New FileStream(System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\Downloads\TDEU\Export\Lieferantenbestellung-" & kLieferantenBestellung & ".csv", FileMode.Create)
            Dim oWriter As New StreamWriter(dtStream, System.Text.Encoding.UTF8)
            oWriter.WriteLine("ArtikelNr;ZulaufMenge")

            Dim sql As String = "SELECT * FROM dbo.tLieferantenBestellungPos WHERE kLieferantenBestellung = @kLieferantenBestellung"
            Try
                Using connection As New SqlConnection(dbString)
                    Dim command As New SqlCommand(sql, connection)
                    command.Parameters.AddWithValue("@kLieferantenBestellung", kLieferantenBestellung)
                    connection.Open()
                    Dim reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        If reader.HasRows Then
                            ' Quantities come from fMenge here rather than nAnzahl, with the same
                            ' round-to-even conversion, so 1.5 becomes 2.
                            oWriter.WriteLine(reader("cArtNr") & ";" & Convert.ToInt32(reader("fMenge")))
                        Else
                            Return "False"
                        End If
                    End While

                    connection.Close()
                End Using
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                ' The partial file is closed and removed, so nothing half-written is sent.
                oWriter.Close()
                File.Delete(dtStream.Name)
                ' No SYLADOR entry is written on failure, so the supplier order is retried on the
                ' next call.
                Return "False"
            End Try
            ' The flush happens here, before the SYLADOR row that keeps this order out of the next
            ' lookup.
            oWriter.Close()

            'Eintragen für verarbeitung
            clAllgemein.syladorBestellungEintragen(dbString, kShop, "TDEU-Halle", kLieferantenBestellung, "", Date.Now, "0.00", "LieferBest", "", "Erledigt", "", "1", "0", "", "")

            ' The name uses the database key kLieferantenBestellung, so it matches the
            ' cWawiBestellung value stored in SYLADOR.
            Return "Lieferantenbestellung-" & kLieferantenBestellung & ".csv"
        Else
            Return "False"
        End If
    End Function

    ''' <summary>
    ''' Exportiert einen Lieferschein als Order-CSV.
    ''' </summary>
    ''' <param name="kShop">Shopkey</param>
    ''' <param name="kLieferschein">LieferscheinlKey</param>
    ''' <returns>Fileinfo.</returns>
    Public Shared Function BestellungSenden(kShop As String, kLieferschein As String)
        ' Unlike the two exports above, the caller picks the delivery note, and nothing here
        ' checks SYLADOR. Calling twice exports the note again.
        If kLieferschein <> "" Then
            ' The delivery note number becomes both the file-name suffix and the OrderId column of
            ' every row.
            Dim cLieferscheinNr As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cLieferscheinNr FROM dbo.tLieferschein WHERE kLieferschein = '" + Replace(kLieferschein, "'", "''") + "'")

            ' Exporting the same note again produces the same name, and FileMode.Create replaces
            ' the earlier file.
            Dim dtStream As New FileStream(System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\Downloads\TDEU\Export\Order-" & cLieferscheinNr & ".csv", FileMode.Create)
            Dim oWriter As New StreamWriter(dtStream, System.Text.Encoding.UTF8)
            ' Jeder Zeile im TDEU des csv Docs
            oWriter.WriteLine("OrderId;CreationDate;DeliveryCompany;DeliveryFirstname;DeliveryLastname;DeliveryStreet;DeliveryZipCode;DeliveryCity;DeliveryCountry;Qty;product_sku;product_name;Currency;net_price")

            ' Jeder erstellte Order hat ein Datum
            Dim dErstellt As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT dErstellt FROM dbo.tLieferschein WHERE kLieferschein = '" + Replace(kLieferschein, "'", "''") + "'")
            ' Jeder Order hat eine Bestellnummer
            Dim kBestellung As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kBestellung FROM dbo.tLieferschein WHERE kLieferschein = '" + Replace(kLieferschein, "'", "''") + "'")
            ' The delivery address is reached in two steps: from the note to its order, then from
            ' the order to kLieferAdresse.
            Dim kLieferAdresse As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kLieferAdresse FROM dbo.tBestellung WHERE kBestellung = '" + kBestellung + "'")

            ' The CASE turns NULL into an empty string, so a missing company, first name or other
            ' address part becomes an empty column and the row keeps its column count.
            Dim cFirma As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cFirma IS NULL THEN '' ELSE cFirma END FROM dbo.tlieferadresse WHERE kLieferadresse = '" + kLieferAdresse + "'")
            Dim cVorname As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cVorname IS NULL THEN '' ELSE cVorname END FROM dbo.tlieferadresse WHERE kLieferadresse = '" + kLieferAdresse + "'")
            Dim cName As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cName IS NULL THEN '' ELSE cName END FROM dbo.tlieferadresse WHERE kLieferadresse = '" + kLieferAdresse + "'")
            Dim cStrasse As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cStrasse IS NULL THEN '' ELSE cStrasse END FROM dbo.tlieferadresse WHERE kLieferadresse = '" + kLieferAdresse + "'")
            Dim cPLZ As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cPLZ IS NULL THEN '' ELSE cPLZ END FROM dbo.tlieferadresse WHERE kLieferadresse = '" + kLieferAdresse + "'")
            Dim cOrt As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cOrt IS NULL THEN '' ELSE cOrt END FROM dbo.tlieferadresse WHERE kLieferadresse = '" + kLieferAdresse + "'")
            Dim cISO As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cISO IS NULL THEN '' ELSE cISO END FROM dbo.tlieferadresse WHERE kLieferadresse = '" + kLieferAdresse + "'")

            Dim sql As String = "SELECT * FROM dbo.tLieferscheinPos WHERE kLieferschein = @kLieferschein"

            Try
                Using connection As New SqlConnection(dbString)
                    Dim command As New SqlCommand(sql, connection)
                    command.Parameters.AddWithValue("@kLieferschein", kLieferschein)
                    connection.Open()
                    Dim reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        If reader.HasRows Then
                            ' For each delivery line, the linked order position supplies the
                            ' article number, name and net price. These are three separate lookups
                            ' made while the reader is still open.
                            Dim cArtNr As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cArtNr FROM dbo.tbestellpos WHERE kBestellPos = '" & reader("kBestellPos") & "'")
                            Dim cName1 As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cString FROM dbo.tbestellpos WHERE kBestellPos = '" & reader("kBestellPos") & "'")
                            Dim cPreis As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT fVKNetto FROM dbo.tbestellpos WHERE kBestellPos = '" & reader("kBestellPos") & "'")
                            ' Only the text before the first comma is kept. Under a culture with a
                            ' decimal comma, 3,0000 is written as 3. Under a culture with a
                            ' decimal point, 2.5 is written unchanged as 2.5.
                            Dim fAnzahl As String = CStr(reader("fAnzahl")).Split(","c)(0)

                            ' The column order matches the header. Currency is always EUR. The
                            ' date and price are written exactly as the lookups return them, while
                            ' every text field goes through CsvFeld.
                            oWriter.WriteLine(cLieferscheinNr & ";" & dErstellt & ";" & CsvFeld(cFirma) & ";" & CsvFeld(cVorname) & ";" & CsvFeld(cName) & ";" & CsvFeld(cStrasse) & ";" & CsvFeld(cPLZ) & ";" & CsvFeld(cOrt) & ";" & CsvFeld(cISO) & ";" & fAnzahl & ";" & CsvFeld(cArtNr) & ";" & CsvFeld(cName1) & ";" & "EUR" & ";" & cPreis)
                        Else
                            Return "False"
                        End If
                    End While


                    connection.Close()
                End Using
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                ' The partial file is closed and removed, so nothing half-written is sent.
                oWriter.Close()
                File.Delete(dtStream.Name)
                ' No SYLADOR entry is written on failure. That makes no difference to selection
                ' here, since this function never checks SYLADOR.
                Return "False"
            End Try
            ' The file is complete once closed, and only after that is the note recorded.
            oWriter.Close()

            'Eintragen für verarbeitung
            clAllgemein.syladorBestellungEintragen(dbString, kShop, "TDEU-Halle", kLieferschein, "", Date.Now, "0.00", "Liefersch", "", "Erledigt", "", "1", "0", "", "")
            ' SYLADOR records the key kLieferschein under type 'Liefersch', but the returned name
            ' uses cLieferscheinNr, so the two identifiers differ.
            Return "Order-" & cLieferscheinNr & ".csv"
        Else
            Return "False"
        End If
    End Function

    ''' <summary>
    ''' Puts a field holding a semicolon, quote or line break in quotes, with inner quotes doubled,
    ''' so it stays one column. Other fields are written as they are.
    ''' </summary>
    Private Shared Function CsvFeld(wert As String) As String
        ' IndexOfAny returns -1 when none of the four characters occurs, and the value is then
        ' returned unchanged. For example, Hauptstr. 5 stays as it is.
        If wert.IndexOfAny({";"c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return wert
        ' Quotes are doubled and the whole field is wrapped in quotes. For example, Bau
        ' "Nord";West becomes "Bau ""Nord"";West".
        Return """" & wert.Replace("""", """""") & """"
    End Function

#End Region
End Class
