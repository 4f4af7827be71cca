' Builds a tab-separated product feed from the database and sends it to a remote server. export
' reads its settings from the interface table, resolves the configured customer group, language
' and tax zone names to their keys, and then runs one of two product queries, chosen by
' Variablen.WawiVers. For each active article in stock it picks a net price from a primary source
' and up to five fallbacks, adds VAT and writes one line to duospielexport.txt in the executable's
' folder. It then starts an asynchronous upload of that file with the stored credentials. Each
' step opens its own connection and shows its failure in a message box, and the later steps still
' run.
Imports JTLwawiExtern
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text

''' <summary>
''' Public fields hold the settings that export loads for itself, so a caller only needs to create
''' the object and call export.
''' </summary>
Public Class duoexport

    ''' <summary>
    ''' Holds the SQL text of the most recent product query; each call to export overwrites it.
    ''' </summary>
    Public expoString As String
    Public duospielaktiv As String
    Public duospiellbl As String
    Public duospielftp As String
    Public duospieluser As String
    Public duospielpass As String
    Public duospielKdGr As String
    ''' <summary>
    ''' The key that the group lookups resolve from duospielKdGr. If no group row matches, it keeps
    ''' its previous value, which is 0 on a new instance. That value is spliced into both product
    ''' queries, so the group price join finds nothing.
    ''' </summary>
    Public duospielkKundenGruppe As Integer
    Public duospielVerz As String
    Public duospielEigenPreis As String
    Public duospielsprache As String
    Public duoSteuer As String
    ''' <summary>
    ''' Read once, when the object is constructed. export reads Variablen.DatenbankString again into
    ''' cn2 for all the later queries, so only the settings query uses this copy.
    ''' </summary>
    Public cn As String = Variablen.DatenbankString

    ''' <summary>
    ''' The steps depend on their order: settings first, then the three key lookups, then the
    ''' product query that uses those keys, then the upload of the file that the query wrote.
    ''' </summary>
    Sub export()
        ' Each of these holds a price source name. The primary one and the five fallbacks each
        ' match "UVP", "ebay", "Amazon", "Standard VK" or "Kundengruppe" exactly. Any other text
        ' selects no price, so that stage is skipped.
        Dim duospielEigenPreisSQL As String
        Dim duospielErsatzPreis1 As String
        Dim duospielErsatzPreis2 As String
        Dim duospielErsatzPreis3 As String
        Dim duospielErsatzPreis4 As String
        Dim duospielErsatzPreis5 As String
        Dim steuerzone As String
        Dim sprach As String
        Dim kunden As String

        ' Loads the interface's settings row. Columns var2 to var8 hold the login, address, group,
        ' language and tax zone names, and var22 to var27 hold the price source order.
        Dim sqlf As String = "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name='duo-spiel'"
        Using connection As New SqlConnection(cn)
            Dim command As New SqlCommand(sqlf, connection)
            Try
                connection.Open()
                Dim duoreader As SqlDataReader = command.ExecuteReader()
                ' If several rows match, the last one wins. A NULL column fails the conversion to
                ' String, which jumps to the Catch and leaves the fields after it unset.
                While duoreader.Read()
                    duospielEigenPreisSQL = duoreader("var22")
                    duospielErsatzPreis1 = duoreader("var23")
                    duospielErsatzPreis2 = duoreader("var24")
                    duospielErsatzPreis3 = duoreader("var25")
                    duospielErsatzPreis4 = duoreader("var26")
                    duospielErsatzPreis5 = duoreader("var27")
                    duospielftp = duoreader("var4")
                    duospielpass = duoreader("var3")
                    duospieluser = duoreader("var2")
                    duospielKdGr = duoreader("var5")
                    duospielEigenPreis = duoreader("var6")
                    duospielsprache = duoreader("var7")
                    duoSteuer = duoreader("var8")
                End While
                duoreader.Close()
            Catch ex As Exception
                MessageBox.Show("Error Reading EXPORT DUOSPIEL'" & ex.Message & "'")
                Console.WriteLine(ex.Message)
            End Try
        End Using
        ' The export file is written next to the running executable, and the upload reads it from
        ' the same place.
        Dim dir = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
        Dim cn2 As String = Variablen.DatenbankString
        ' Turns the configured customer group name into its numeric key for the price join.
        Dim kundengruppe = "SELECT kKundenGruppe FROM dbo.tKundenGruppe WHERE cName = @duospielKdGr"
        Using verbindung As New SqlConnection(cn2)
            Dim vCommand As New SqlCommand(kundengruppe, verbindung)
            vCommand.Parameters.AddWithValue("@duospielKdGr", duospielKdGr)
            Try
                verbindung.Open()
                Dim readBefehl1 As SqlDataReader = vCommand.ExecuteReader()
                While readBefehl1.Read() = True
                    duospielkKundenGruppe = readBefehl1.Item(0)
                End While
                verbindung.Close()
            Catch ex As Exception
                MsgBox("Verbindung kann nicht hergestellt werden, bitte Daten kontrollieren")
                Console.WriteLine(ex.Message)
            End Try
            Console.ReadLine()
        End Using
        Dim query3 As String
        ' Resolves the configured language name to its key. If nothing matches, sprach stays
        ' Nothing and the product query receives an empty string instead.
        query3 = "SELECT T1.kSprache FROM dbo.tSpracheUsed AS T1 WHERE T1.cNameDeu = @sprache "
        Dim vCommand3 As SqlCommand
        Dim readBefehl3 As SqlDataReader
        Using verbindung As New SqlConnection(cn2)
            vCommand3 = New SqlCommand(query3, verbindung)
            vCommand3.Parameters.AddWithValue("@sprache", If(duospielsprache, ""))
            Try
                verbindung.Open()
                readBefehl3 = vCommand3.ExecuteReader()
                While readBefehl3.Read()
                    sprach = readBefehl3(0)
                End While
                readBefehl3.Close()
            Catch ex As Exception
                MsgBox("Verbindung kann nicht hergestellt werden, bitte Daten kontrollieren. ERROR: 1")
                Console.WriteLine(ex.Message)
            End Try
            Console.ReadLine()
        End Using

        'Steuerzone
        Dim query As String
        ' Resolves the tax zone name, in the same way as the language, for the tax rate join in
        ' the second query.
        query = "SELECT T1.kSteuerzone FROM dbo.tSteuerzone AS T1 WHERE T1.cName = @steuer "
        Dim vCommand2 As SqlCommand
        Dim readBefehl2 As SqlDataReader
        Using verbindung As New SqlConnection(cn2)
            vCommand2 = New SqlCommand(query, verbindung)
            vCommand2.Parameters.AddWithValue("@steuer", If(duoSteuer, ""))
            Try
                verbindung.Open()
                readBefehl2 = vCommand2.ExecuteReader()
                While readBefehl2.Read()
                    steuerzone = readBefehl2(0)
                End While
                readBefehl2.Close()
            Catch ex As Exception
                MsgBox("Verbindung kann nicht hergestellt werden, bitte Daten kontrollieren. ERROR: 2")
                Console.WriteLine(ex.Message)
            End Try
            Console.ReadLine()
        End Using

        'Kundengruppe
        Dim query5 As String
        ' Runs the same group lookup again with a null-safe parameter and keeps the key as text in
        ' kunden.
        query5 = "SELECT T1.kKundenGruppe FROM dbo.tKundenGruppe AS T1 WHERE T1.cName = @kdgr "
        Using verbindung As New SqlConnection(cn2)
            Dim vCommand5 As SqlCommand = New SqlCommand(query5, verbindung)
            vCommand5.Parameters.AddWithValue("@kdgr", If(duospielKdGr, ""))
            Try
                verbindung.Open()
                Dim readBefehl5 As SqlDataReader = vCommand5.ExecuteReader()
                While readBefehl5.Read()
                    kunden = readBefehl5(0)
                End While
                readBefehl5.Close()
            Catch ex As Exception
                MsgBox("Verbindung kann nicht hergestellt werden, bitte Daten kontrollieren. ERROR: 25")
                Console.WriteLine(ex.Message)
            End Try
            Console.ReadLine()
        End Using

        ' An exact match on this version text selects the query for the older table layout; any
        ' other value uses the newer layout.
        If Variablen.WawiVers = "0.9.9923" Then
            ' The reader's column order is fixed and indexed by number below: 0 tax rate, 1
            ' article number, 2 net price, 3 UVP, 4 ebay, 5 Amazon, 6 EAN, 7 name, 8 available
            ' stock, 9 group price. The group price is 0 when the article has no price for the
            ' group.
            expoString = "SELECT DISTINCT Artikel.fMwSt AS SteuerProzent, Artikel.cArtNr AS ArtikelNr, Artikel.fVKNetto AS NettoPreis, Artikel.fUVP AS UVPPreis, Artikel.fEbayPreis AS EbayPreis, Artikel.fAmazonVK AS AmazonPreis, Artikel.cBarcode AS EAN, Artikel.cName AS Artikelname, Lager.fVerfuegbar AS Bestand, CASE WHEN KdPreise.fNettoPreis IS NULL THEN '0' ELSE KdPreise.fNettoPreis END AS KundenPreis FROM dbo.tartikel AS Artikel INNER JOIN dbo.tlagerbestand AS Lager ON Lager.kArtikel = Artikel.kArtikel LEFT JOIN dbo.tPreise AS KdPreise ON KdPreise.kArtikel = artikel.kArtikel AND KdPreise.kKundenGruppe = '" & duospielkKundenGruppe & "' WHERE artikel.cAktiv = 'Y' AND Lager.fVerfuegbar > 0"
            Using connection As New SqlConnection(cn2)
                Dim command As New SqlCommand(expoString, connection)
                Try
                    ' FileMode.Create truncates an existing file, so each run starts with just the
                    ' header line.
                    Dim fs As New FileStream(dir & "\duospielexport.txt", FileMode.Create)
                    Dim sw As New StreamWriter(fs, Encoding.UTF8)
                    sw.WriteLine("product-id-type" & vbTab & "product-id" & vbTab & "title" & vbTab & "condition-type" & vbTab & "sku" & vbTab & "quantity" & vbTab & "item-price" & vbTab & "vat-rate")
                    connection.Open()
                    Dim reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim endpreis As Double = 0
                        Dim bruttopreis As Double = 0
                        ' In this layout every price column is taken as stored, and VAT is added
                        ' afterwards.
                        If duospielEigenPreisSQL = "UVP" Then
                            endpreis = reader.Item(3)
                        ElseIf duospielEigenPreisSQL = "ebay" Then
                            endpreis = reader.Item(4)
                        ElseIf duospielEigenPreisSQL = "Amazon" Then
                            endpreis = reader.Item(5)
                        ElseIf duospielEigenPreisSQL = "Standard VK" Then
                            endpreis = reader.Item(2)
                        ElseIf duospielEigenPreisSQL = "Kundengruppe" Then
                            endpreis = reader.Item(9)
                        End If
                        ' A fallback is only tried while the price is still exactly 0. For
                        ' example, with primary "Kundengruppe" and fallback 1 "UVP", an article
                        ' with no group price reads column 9 as 0 and then takes its UVP. The
                        ' first non-zero value stops the chain.
                        If endpreis = 0 Then
                            If duospielErsatzPreis1 = "UVP" Then
                                endpreis = reader.Item(3)
                            ElseIf duospielErsatzPreis1 = "ebay" Then
                                endpreis = reader.Item(4)
                            ElseIf duospielErsatzPreis1 = "Amazon" Then
                                endpreis = reader.Item(5)
                            ElseIf duospielErsatzPreis1 = "Standard VK" Then
                                endpreis = reader.Item(2)
                            ElseIf duospielErsatzPreis1 = "Kundengruppe" Then
                                endpreis = reader.Item(9)
                            End If
                        End If
                        If endpreis = 0 Then
                            If duospielErsatzPreis2 = "UVP" Then
                                endpreis = reader.Item(3)
                            ElseIf duospielErsatzPreis2 = "ebay" Then
                                endpreis = reader.Item(4)
                            ElseIf duospielErsatzPreis2 = "Amazon" Then
                                endpreis = reader.Item(5)
                            ElseIf duospielErsatzPreis2 = "Standard VK" Then
                                endpreis = reader.Item(2)
                            ElseIf duospielErsatzPreis2 = "Kundengruppe" Then
                                endpreis = reader.Item(9)
                            End If
                        End If
                        If endpreis = 0 Then
                            If duospielErsatzPreis3 = "UVP" Then
                                endpreis = reader.Item(3)
                            ElseIf duospielErsatzPreis3 = "ebay" Then
                                endpreis = reader.Item(4)
                            ElseIf duospielErsatzPreis3 = "Amazon" Then
                                endpreis = reader.Item(5)
                            ElseIf duospielErsatzPreis3 = "Standard VK" Then
                                endpreis = reader.Item(2)
                            ElseIf duospielErsatzPreis3 = "Kundengruppe" Then
                                endpreis = reader.Item(9)
                            End If
                        End If
                        If endpreis = 0 Then
                            If duospielErsatzPreis4 = "UVP" Then
                                endpreis = reader.Item(3)
                            ElseIf duospielErsatzPreis4 = "ebay" Then
                                endpreis = reader.Item(4)
                            ElseIf duospielErsatzPreis4 = "Amazon" Then
                                endpreis = reader.Item(5)
                            ElseIf duospielErsatzPreis4 = "Standard VK" Then
                                endpreis = reader.Item(2)
                            ElseIf duospielErsatzPreis4 = "Kundengruppe" Then
                                endpreis = reader.Item(9)
                            End If
                        End If
                        If endpreis = 0 Then
                            If duospielErsatzPreis5 = "UVP" Then
                                endpreis = reader.Item(3)
                            ElseIf duospielErsatzPreis5 = "ebay" Then
                                endpreis = reader.Item(4)
                            ElseIf duospielErsatzPreis5 = "Amazon" Then
                                endpreis = reader.Item(5)
                            ElseIf duospielErsatzPreis5 = "Standard VK" Then
                                endpreis = reader.Item(2)
                            ElseIf duospielErsatzPreis5 = "Kundengruppe" Then
                                endpreis = reader.Item(9)
                            End If
                        End If
                        ' Rows whose chosen price is still 0.01 or less are skipped. This includes
                        ' rows where every source was 0 or no source name matched.
                        If endpreis > 0.01 Then
                            ' CInt rounds to the nearest integer and rounds halves to even, so 3.5
                            ' becomes 4 and 2.5 becomes 2.
                            Dim bestand As Integer = CInt(Convert.ToDouble(reader.Item(8)))
                            Dim menge As Integer = bestand.ToString("0,00")
                            Dim steuersatz As Double = reader.Item(0)
                            Dim steuerfaktor As Double = steuersatz / 100
                            ' Adds the VAT share to the net price. For example, a net price of 10
                            ' at 19 percent gives 10 * 0.19 + 10 = 11.9.
                            bruttopreis = (endpreis * steuerfaktor) + endpreis
                            ' Writes the fields in header order. The format placeholders take EAN,
                            ' name and article number, which fill product-id, title and sku. The
                            ' EAN column is product-id-type, and the condition is always NEW.
                            sw.WriteLine("EAN" & vbTab & "{0}" & vbTab & "{1}" & vbTab & "NEW" & vbTab & "{2}" & vbTab & menge & vbTab & bruttopreis & vbTab & steuersatz, reader.Item(6), reader.Item(7), reader.Item(1))
                        End If
                    End While
                    reader.Close()
                    sw.Close()
                Catch ex As Exception
                    MsgBox("Verbindung kann nicht hergestellt werden, bitte Daten kontrollieren: EXPO1")
                    Console.WriteLine(ex.Message)
                End Try
                Console.ReadLine()
            End Using
        Else
            ' The newer layout takes the tax rate from the tax zone and the name from the
            ' description row for the resolved language and platform 1. It reads the group price
            ' through the price header and detail tables, and keeps the same column order as the
            ' other query.
            expoString = "SELECT DISTINCT steuer.fSteuersatz AS SteuerProzent, artikel.cArtNr AS ArtikelNr, artikel.fVKNetto AS NettoPreis, artikel.fUVP AS UVPPreis, artikel.fEbayPreis AS EbayPreis, artikel.fAmazonVK AS AmazonPreis, artikel.cBarcode AS EAN, ArtikelBeschreibung.cName AS Artikelname, Lagerbestand.fVerfuegbar AS Lagerbestand, Kundengruppenpreis = CASE WHEN DetailPreis.fNettoPreis IS NULL THEN '0' ELSE DetailPreis.fNettoPreis END FROM tSteuersatz AS steuer INNER JOIN tArtikel AS artikel ON steuer.kSteuerklasse = artikel.kSteuerklasse INNER JOIN tArtikelBeschreibung AS ArtikelBeschreibung ON artikel.kArtikel = ArtikelBeschreibung.kArtikel INNER JOIN tlagerbestand AS Lagerbestand ON artikel.kArtikel = Lagerbestand.kArtikel LEFT JOIN tPreis AS PreisGrund ON artikel.kArtikel = PreisGrund.kArtikel AND PreisGrund.kKundenGruppe = '" & duospielkKundenGruppe & "' LEFT JOIN tPreisDetail AS DetailPreis ON PreisGrund.kPreis = DetailPreis.kPreis WHERE (steuer.kSteuerzone = @steuerzone) AND (ArtikelBeschreibung.kSprache = @sprach) AND (ArtikelBeschreibung.kPlattform = '1') AND (Lagerbestand.fVerfuegbar > 0) AND (artikel.cAktiv = 'Y')"
            Using connection As New SqlConnection(cn2)
                Dim command As New SqlCommand(expoString, connection)
                command.Parameters.AddWithValue("@steuerzone", If(steuerzone, ""))
                command.Parameters.AddWithValue("@sprach", If(sprach, ""))
                Try
                    Dim fs As New FileStream(dir & "\duospielexport.txt", FileMode.Create)
                    Dim sw As New StreamWriter(fs, Encoding.UTF8)
                    sw.WriteLine("product-id-type" & vbTab & "product-id" & vbTab & "title" & vbTab & "condition-type" & vbTab & "sku" & vbTab & "quantity" & vbTab & "item-price" & vbTab & "vat-rate")
                    connection.Open()
                    Dim reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim steuersatz As Double = reader.Item(0)
                        ' The multiplier includes the base, so 19 percent gives 1.19.
                        Dim steuerfaktor As Double = (steuersatz / 100) + 1
                        Dim endpreis As Double
                        Dim bruttopreis As Double
                        endpreis = 0
                        bruttopreis = 0
                        ' UVP, ebay and Amazon prices are treated as gross and divided by the
                        ' multiplier. Standard VK and the group price are used as net. For
                        ' example, a UVP of 11.9 at 19 percent becomes 11.9 / 1.19 = 10.
                        If duospielEigenPreisSQL = "UVP" Then
                            endpreis = reader.Item(3) / steuerfaktor
                        ElseIf duospielEigenPreisSQL = "ebay" Then
                            endpreis = reader.Item(4) / steuerfaktor
                        ElseIf duospielEigenPreisSQL = "Amazon" Then
                            endpreis = reader.Item(5) / steuerfaktor
                        ElseIf duospielEigenPreisSQL = "Standard VK" Then
                            endpreis = reader.Item(2)
                        ElseIf duospielEigenPreisSQL = "Kundengruppe" Then
                            endpreis = reader.Item(9)
                        End If
                        ' Same fallback chain as in the older branch: each stage runs only while
                        ' the price is exactly 0.
                        If endpreis = 0 Then
                            If duospielErsatzPreis1 = "UVP" Then
                                endpreis = reader.Item(3) / steuerfaktor
                            ElseIf duospielErsatzPreis1 = "ebay" Then
                                endpreis = reader.Item(4) / steuerfaktor
                            ElseIf duospielErsatzPreis1 = "Amazon" Then
                                endpreis = reader.Item(5) / steuerfaktor
                            ElseIf duospielErsatzPreis1 = "Standard VK" Then
                                endpreis = reader.Item(2)
                            ElseIf duospielErsatzPreis1 = "Kundengruppe" Then
                                endpreis = reader.Item(9)
                            End If
                        End If
                        If endpreis = 0 Then
                            If duospielErsatzPreis2 = "UVP" Then
                                endpreis = reader.Item(3) / steuerfaktor
                            ElseIf duospielErsatzPreis2 = "ebay" Then
                                endpreis = reader.Item(4) / steuerfaktor
                            ElseIf duospielErsatzPreis2 = "Amazon" Then
                                endpreis = reader.Item(5) / steuerfaktor
                            ElseIf duospielErsatzPreis2 = "Standard VK" Then
                                endpreis = reader.Item(2)
                            ElseIf duospielErsatzPreis2 = "Kundengruppe" Then
                                endpreis = reader.Item(9)
                            End If
                        End If
                        If endpreis = 0 Then
                            If duospielErsatzPreis3 = "UVP" Then
                                endpreis = reader.Item(3) / steuerfaktor
                            ElseIf duospielErsatzPreis3 = "ebay" Then
                                endpreis = reader.Item(4) / steuerfaktor
                            ElseIf duospielErsatzPreis3 = "Amazon" Then
                                endpreis = reader.Item(5) / steuerfaktor
                            ElseIf duospielErsatzPreis3 = "Standard VK" Then
                                endpreis = reader.Item(2)
                            ElseIf duospielErsatzPreis3 = "Kundengruppe" Then
                                endpreis = reader.Item(9)
                            End If
                        End If
                        If endpreis = 0 Then
                            If duospielErsatzPreis4 = "UVP" Then
                                endpreis = reader.Item(3) / steuerfaktor
                            ElseIf duospielErsatzPreis4 = "ebay" Then
                                endpreis = reader.Item(4) / steuerfaktor
                            ElseIf duospielErsatzPreis4 = "Amazon" Then
                                endpreis = reader.Item(5) / steuerfaktor
                            ElseIf duospielErsatzPreis4 = "Standard VK" Then
                                endpreis = reader.Item(2)
                            ElseIf duospielErsatzPreis4 = "Kundengruppe" Then
                                endpreis = reader.Item(9)
                            End If
                        End If
                        If endpreis = 0 Then
                            If duospielErsatzPreis5 = "UVP" Then
                                endpreis = reader.Item(3) / steuerfaktor
                            ElseIf duospielErsatzPreis5 = "ebay" Then
                                endpreis = reader.Item(4) / steuerfaktor
                            ElseIf duospielErsatzPreis5 = "Amazon" Then
                                endpreis = reader.Item(5) / steuerfaktor
                            ElseIf duospielErsatzPreis5 = "Standard VK" Then
                                endpreis = reader.Item(2)
                            ElseIf duospielErsatzPreis5 = "Kundengruppe" Then
                                endpreis = reader.Item(9)
                            End If
                        End If
                        If endpreis > 0.01 Then
                            Dim bestand As Integer = CInt(Convert.ToDouble(reader.Item(8)))
                            Dim menge As Integer = bestand.ToString("0,00")
                            ' Converts back to gross, so a price that started as a gross UVP of
                            ' 11.9 returns to 11.9.
                            bruttopreis = endpreis * steuerfaktor
                            ' Formatting to two decimals and converting back rounds the price, so
                            ' 11.904 becomes 11.9. The output then shows it without trailing
                            ' zeros.
                            bruttopreis = bruttopreis.ToString("0.00")
                            sw.WriteLine("EAN" & vbTab & "{0}" & vbTab & "{1}" & vbTab & "NEW" & vbTab & "{2}" & vbTab & menge & vbTab & bruttopreis & vbTab & steuersatz, reader.Item(6), reader.Item(7), reader.Item(1))
                        End If
                    End While
                    reader.Close()
                    sw.Close()
                Catch ex As Exception
                    MsgBox("Verbindung kann nicht hergestellt werden, bitte Daten kontrollieren: EXPO2")
                    Console.WriteLine(ex.Message)
                End Try
                Console.ReadLine()
            End Using
        End If


        ' The address in var4 must be a complete URI, because its scheme selects the transfer
        ' protocol; New Uri throws on a relative or empty address. The login comes from var2 and
        ' the password from var3.
        Dim client As New System.Net.WebClient()
        client.Credentials = New System.Net.NetworkCredential(duospieluser, duospielpass)
        ' The upload is asynchronous. export returns before it finishes, and no completion or
        ' error of the transfer is handled here; an unset or bad address is shown.
        Try
            client.UploadFileAsync(New Uri(duospielftp), dir & "\duospielexport.txt")
        Catch ex As Exception
            MsgBox("Upload kann nicht gestartet werden, bitte FTP-Daten kontrollieren")
            Console.WriteLine(ex.Message)
        End Try
    End Sub

End Class
