' Routes article jobs for one sales channel to a dropshipper or shop interface and records the
' upload results in the database. Each public job first reads the channel's row from
' SYLADOR_schnittstellen, where fixed column positions supply a credential string, a shop key and
' settings. Dropshipper jobs then call clFloraAtHome, and upload and delete jobs call clTalraVan.
' Upload outcomes go through ArtikelDBLogger into SYLADOR_tArtikel and tArtikelShop, and
' successful deletes go through ArtikelDBDelete. When AbgleichType is "Manuell" the outcome is
' shown in a message box instead of being returned, so the caller then receives Nothing.
Imports JTLwawiExtern
Imports Newtonsoft.Json
Imports RestSharp
Imports pelmeRa
Imports pelmeRa.Basis

Public Class clArticleMiddleware

#Region "Artikel Abruf"
    ''' <summary>
    ''' One article record with English and Dutch names and descriptions; the price and image link
    ''' are kept as plain strings.
    ''' </summary>
    Public Class Artikel
        Public Property Artikelnummer As String
        Public Property Bezeichnung_EN As String
        Public Property Beschreibung_EN As String
        Public Property Bezeichnung_NL As String
        Public Property Beschreibung_NL As String
        Public Property Preis As String
        Public Property Kategorie As String
        Public Property Bildlink As String
    End Class

    ''' <summary>
    ''' Shared by every caller in the process and stays Nothing until AddArticleList first creates
    ''' it.
    ''' </summary>
    Public Shared ArtikelListe As List(Of Artikel)

    Public Shared Function GetSingleArticleInfo(dbString As String, ERPSystem As String, Dropshipper As String, KanalName As String, ArticleInternalID As String)
        Dim ArtikelData As New ArrayList


        If ERPSystem = "JTL" Then

        End If
        If Dropshipper = "Flora@Home" Then

        End If


    End Function


#End Region
#Region "Artikel Empfangen/Abrufen"
    ''' <summary>
    ''' Returns True as soon as clFloraAtHome.GetProducts returns, whatever that call did with the
    ''' products. For any other dropshipper no value is returned, so the caller gets Nothing.
    ''' </summary>
    Public Shared Function GetFullArticleList(dbString As String, ERPSystem As String, Dropshipper As String, KanalName As String)
        Dim ArtikelData As New ArrayList


        If ERPSystem = "JTL" Then

        End If


        Dim APIData As New ArrayList

        ' The var2 = 'DROP' filter restricts the lookup to dropshipper rows, and only the first
        ' matching row is read below. The lookup uses Basis.dbString, not the dbString parameter.
        APIData = dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & SqlWert(KanalName) & "' AND var1 = '" & SqlWert(Dropshipper) & "' AND var2 = 'DROP'")

        If Dropshipper = "Flora@Home" Then
            Dim originalString As String = ""
            ' The flag in column 6 selects which stored credential string is passed to the
            ' supplier: column 5 when it is "True", otherwise column 4. These indices depend on
            ' the column order of SYLADOR_schnittstellen, because the query uses SELECT *. If no
            ' row matches the channel and dropshipper, reading Item(0) throws.
            If APIData.Item(0).Item(6) = "True" Then
                originalString = APIData.Item(0).Item(5)
            Else
                originalString = APIData.Item(0).Item(4)
            End If

            clFloraAtHome.GetProducts(originalString)

            Return True
        Else

        End If
    End Function
    ''' <summary>
    ''' Uses the same channel lookup and credential choice as GetFullArticleList, then asks the
    ''' supplier for products removed since DateSince.
    ''' </summary>
    Public Shared Function GetDeletedArticleList(dbString As String, ERPSystem As String, Dropshipper As String, KanalName As String, DateSince As Date)
        Dim ArtikelData As New ArrayList


        If ERPSystem = "JTL" Then

        End If


        Dim APIData As New ArrayList

        APIData = dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & SqlWert(KanalName) & "' AND var1 = '" & SqlWert(Dropshipper) & "' AND var2 = 'DROP'")
        If Dropshipper = "Flora@Home" Then
            Dim originalString As String = ""
            ' Same column choice as in GetFullArticleList: column 5 when column 6 is "True",
            ' otherwise column 4.
            If APIData.Item(0).Item(6) = "True" Then
                originalString = APIData.Item(0).Item(5)
            Else
                originalString = APIData.Item(0).Item(4)
            End If

            clFloraAtHome.GetDeletedProducts(originalString, DateSince)

            Return True
        Else

        End If
    End Function

#End Region
#Region "Artikel Update"
    ''' <summary>
    ''' Same lookup and credential choice, then requests products changed since DateSince. Returns
    ''' True once the call returns.
    ''' </summary>
    Public Shared Function GetUpdatedArticleList(dbString As String, ERPSystem As String, Dropshipper As String, KanalName As String, DateSince As Date)
        Dim ArtikelData As New ArrayList

        If ERPSystem = "JTL" Then

        End If

        Dim APIData As New ArrayList

        APIData = dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & SqlWert(KanalName) & "' AND var1 = '" & SqlWert(Dropshipper) & "' AND var2 = 'DROP'")

        If Dropshipper = "Flora@Home" Then
            Dim originalString As String = ""
            If APIData.Item(0).Item(6) = "True" Then
                originalString = APIData.Item(0).Item(5)
            Else
                originalString = APIData.Item(0).Item(4)
            End If

            clFloraAtHome.GetChangedProducts(originalString, DateSince)

            Return True
        Else

        End If

    End Function

    ''' <summary>
    ''' Same lookup and credential choice, then requests products added since DateSince. Returns
    ''' True once the call returns.
    ''' </summary>
    Public Shared Function GetNewArticleList(dbString As String, ERPSystem As String, Dropshipper As String, KanalName As String, DateSince As Date)
        Dim ArtikelData As New ArrayList


        If ERPSystem = "JTL" Then

        End If


        Dim APIData As New ArrayList

        APIData = dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & SqlWert(KanalName) & "' AND var1 = '" & SqlWert(Dropshipper) & "' AND var2 = 'DROP'")

        If Dropshipper = "Flora@Home" Then
            Dim originalString As String = ""
            If APIData.Item(0).Item(6) = "True" Then
                originalString = APIData.Item(0).Item(5)
            Else
                originalString = APIData.Item(0).Item(4)
            End If

            clFloraAtHome.GetNewProducts(originalString, DateSince)

            Return True
        Else

        End If
    End Function

#End Region
#Region "Artikel Bestand abfrage"
    ''' <summary>
    ''' Asks the dropshipper whether quantity Menge of the article can be supplied. Automatic runs
    ''' receive True or False, and manual runs get a message and Nothing.
    ''' </summary>
    Public Shared Function GetArticleStock(dbString As String, ERPSystem As String, Dropshipper As String, KanalName As String, ArticleInternalID As String, Menge As String, AbgleichType As String)
        Dim APIData As New ArrayList

        APIData = dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & SqlWert(KanalName) & "' AND var1 = '" & SqlWert(Dropshipper) & "' AND var2 = 'DROP'")


        If Dropshipper = "Flora@Home" Then
            Dim originalString As String = ""
            If APIData.Item(0).Item(6) = "True" Then
                originalString = APIData.Item(0).Item(5)
            Else
                originalString = APIData.Item(0).Item(4)
            End If

            ' Menge is passed on as the caller's string, without any numeric conversion here.
            If clFloraAtHome.ProductsAvailability(originalString, ArticleInternalID, Menge) = True Then
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Angefragte Menge ist verfügbar.")
                Else
                    Return True
                End If
            Else
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Artikel ist nicht verfügbar.")
                Else
                    Return False
                End If
            End If
        Else

        End If
    End Function

#End Region
#Region "Artikel Versende"

    ''' <summary>
    ''' Reads the interface row matching channel, interface name and type, loads the article from
    ''' the ERP database for that shop, sends it to the shop and logs the result. The returned value
    ''' depends on the status code the send call reports.
    ''' </summary>
    Public Shared Function SendArticleFull(dbString As String, ERPSystem As String, Schnittstelle As String, KanalName As String, SchnittstellenType As String, ArticleInternalID As String, AbgleichType As String)
        Dim ArtikelData As New ArrayList




        Dim DateSince = Now.AddHours(-24)


        Dim ShopSystem As New ArrayList
        ShopSystem = dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & SqlWert(KanalName) & "' AND var1 = '" & SqlWert(Schnittstelle) & "' AND var2 = '" & SqlWert(SchnittstellenType) & "'")


        Dim APIData As New ArrayList

        APIData = dbArrayList(Basis.dbString, APIDataString(Schnittstelle, KanalName))

        If ERPSystem = "JTL" Then
            ' Column 3 of the interface row serves as the shop key (kShop) for both the article
            ' query and the log entries. Only the JTL branch fills ArtikelData, so any other ERP
            ' system leaves it empty and the check below returns False.
            ArtikelData = dbArrayList(dbString, ArtikelDataString(ArticleInternalID, ShopSystem.Item(0).Item(3)))
        End If

        ' With no article rows for this shop the method stops before sending anything, and no log
        ' entry is written.
        If ArtikelData.Count <= 0 Then
            Return False
        End If


        If Schnittstelle = "TalraVan" Then
            ' Priority comes from column 15. A DBNull value keeps 0, a numeric value is used as
            ' is, and any other text gives 100. For example, "5" gives 5, "abc" gives 100 and
            ' DBNull gives 0.
            Dim Priorität As Integer = 0

            If Not IsDBNull(ShopSystem.Item(0).Item(15)) Then
                If IsNumeric(ShopSystem.Item(0).Item(15)) Then
                    Priorität = ShopSystem.Item(0).Item(15)
                Else
                    Priorität = 100
                End If
            End If

            ' Column 8 of the interface row is passed through as the third argument. The result is
            ' a status code held as a string, such as "200".
            Dim SendStatus As String = clTalraVan.SendeArtikel(KanalName, ArtikelData, ShopSystem.Item(0).Item(8), Priorität)

            ' Logging runs before the status is evaluated, so every send is recorded, including
            ' codes not handled below.
            ArtikelDBLogger(ArticleInternalID, ShopSystem.Item(0).Item(3), SendStatus, ArtikelData)
            ' Codes 200, 400, 404, 500 and 999 are mapped; any other code falls through and the
            ' function returns Nothing.
            If SendStatus = "200" Then
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Artikel erfolgreich hochgeladen/akualisiert.")
                Else
                    Return True
                End If

            ElseIf SendStatus = "400" Then
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Fehlerhafter upload des Artikels.")
                Else
                    Return False
                End If
            ElseIf SendStatus = "404" Then
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("API Fehler, bitte Support kontaktieren.")
                Else
                    Return False
                End If

            ElseIf SendStatus = "500" Then
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Fehler in der DUO API")
                Else
                    Return False
                End If

            ElseIf SendStatus = "999" Then
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Allgemeiner Fehler.")
                Else
                    Return False
                End If
            End If


        ElseIf Schnittstelle = "Mirakl" Then


        End If
    End Function


    ''' <summary>
    ''' Works like SendArticleFull but calls the shop's delete operation. It has no empty-data
    ''' check, so ArtikelData reaches DeleteArtikel even when both queries found nothing.
    ''' </summary>
    Public Shared Function DeleteArticle(dbString As String, ERPSystem As String, Schnittstelle As String, KanalName As String, SchnittstellenType As String, ArticleInternalID As String, AbgleichType As String)
        Dim ArtikelData As New ArrayList


        Dim DateSince = Now.AddHours(-24)


        Dim ShopSystem As New ArrayList
        ShopSystem = dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & SqlWert(KanalName) & "' AND var1 = '" & SqlWert(Schnittstelle) & "' AND var2 = '" & SqlWert(SchnittstellenType) & "'")


        Dim APIData As New ArrayList

        APIData = dbArrayList(Basis.dbString, APIDataString(Schnittstelle, KanalName))

        If ERPSystem = "JTL" Then
            ArtikelData = dbArrayList(dbString, ArtikelDataString(ArticleInternalID, ShopSystem.Item(0).Item(3)))
            If ArtikelData.Count <= 0 Then
                ' If the ERP query finds no row, the article data is read from the Sylador tables
                ' instead, so an article present only there can still be deactivated.
                ArtikelData = dbArrayList(dbString, ArtikelDataStringOnlySylador(ArticleInternalID, ShopSystem.Item(0).Item(3)))
            End If
        End If


        If Schnittstelle = "TalraVan" Then

            ' As with uploads, column 8 is passed through and the result is a status code string.
            ' Here "888" is also handled, and failures are not logged.
            Dim SendStatus As String = clTalraVan.DeleteArtikel(KanalName, ArtikelData, ShopSystem.Item(0).Item(8))


            ' The queue entry and the local sync row are removed only when the shop deleted the
            ' offer or no longer lists it, so a failed call can be repeated.
            If SendStatus = "200" Then
                ArtikelDBDelete(ArticleInternalID, ShopSystem.Item(0).Item(3), ArtikelData)
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Artikel erfolgreich deaktiviert.")
                Else
                    Return True
                End If

            ElseIf SendStatus = "400" Then
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Fehlerhafter upload des Artikels.")
                Else
                    Return False
                End If
            ElseIf SendStatus = "404" Then
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("API Fehler, bitte Support kontaktieren.")
                Else
                    Return False
                End If

            ElseIf SendStatus = "500" Then
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Fehler in der DUO API")
                Else
                    Return False
                End If
            ElseIf SendStatus = "888" Then
                ArtikelDBDelete(ArticleInternalID, ShopSystem.Item(0).Item(3), ArtikelData)
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Artikel entfernt.")
                Else
                    Return True
                End If

            ElseIf SendStatus = "999" Then
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Allgemeiner Fehler.")
                Else
                    Return False
                End If
            Else

            End If


        Else

        End If

    End Function

#End Region
#Region "Artikel Datenbank Funktionen"

    ''' <summary>
    ''' Creates the shared list on first use and appends the record without checking for duplicates,
    ''' so the same article added twice appears twice.
    ''' </summary>
    Public Shared Function AddArticleList(Feedback As Artikel)
        If ArtikelListe Is Nothing Then
            ArtikelListe = New List(Of Artikel)
        End If
        ArtikelListe.Add(Feedback)
    End Function

    ''' <summary>
    ''' Records the outcome of one upload in SYLADOR_tArtikel, creating the row first if needed. The
    ''' kArtikel and kShop values must be numeric because the insert passes them through CInt.
    ''' </summary>
    Public Shared Function ArtikelDBLogger(kArtikel As String, kShop As String, Status As String, Artikeldaten As ArrayList)

        ' Stays Nothing for any status outside the Select cases. String concatenation then writes
        ' an empty cError, so for example status "302" stores cError ''.
        Dim ErrorDetailCode As String

        Select Case Status
            Case "200"
                ErrorDetailCode = "OK"
            Case "400"
                ErrorDetailCode = "Fehlerhafte Anfrage"
            Case "404"
                ErrorDetailCode = "API Fehler"
            Case "500"
                ErrorDetailCode = "API Intern Fehler, erneut versuchen"
            Case "999"
                ErrorDetailCode = "ERROR 999 - Support Kontaktieren"
            Case Else
        End Select

        If dbAbfrageEinfach(dbString, "SELECT * FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & SqlWert(kArtikel) & "' AND kShop = '" & SqlWert(kShop) & "'") Is "" Then
            ' Only the first row of Artikeldaten is read. item(3) fills cArtNr, cMarktplatzArtNr
            ' and cArtikelnummerHash, item(4) kStücklisteID, item(2) cEAN, item(1) kBestand and
            ' item(0) fMarktplatzPreis. New rows start with cAction 'AddProduct', an empty cStatus
            ' and cCondition 'NEW'.
            dbAbfrageEinfach(dbString, "INSERT INTO dbo.SYLADOR_tArtikel 
            (kWawiArtikel, kStücklisteID, cArtNr, cEAN, cMarktplatzArtNr, kShop, cType, cAction, cStatus, kBestand, fMarktplatzPreis, cCondition, cArtikelnummerHash) VALUES 
            ('" & CInt(kArtikel) & "', '" & SqlWert(Artikeldaten(0).item(4)) & "', '" & SqlWert(Artikeldaten(0).item(3)) & "', '" & SqlWert(Artikeldaten(0).item(2)) & "', '" & SqlWert(Artikeldaten(0).item(3)) & "', '" & CInt(kShop) & "', 'Artikel', 'AddProduct', '', '" & SqlWert(Artikeldaten(0).item(1)) & "', '" & SqlWert(Artikeldaten(0).item(0)) & "', 'NEW', '" & SqlWert(Artikeldaten(0).item(3)) & "')")
        End If

        ' On success the ERP shop entry for this article and shop gets cInet 'N' and nAktion '0'.
        ' The Sylador row is then marked Uploaded, and cProductHash takes the same item(3) value
        ' used for cArtikelnummerHash.
        If Status = "200" Then
            dbUpdate(dbString, "UPDATE dbo.tArtikelShop SET cInet = 'N', nAktion = '0' WHERE kArtikel = '" & SqlWert(kArtikel) & "' AND kShop = '" & SqlWert(kShop) & "'")
            ' The "s" format gives a sortable local timestamp with no time zone, which SQL Server
            ' can parse regardless of culture.
            dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cAction = 'Nothing', cStatus = 'Uploaded', dLetzterUpload = '" & Date.Now.ToString("s") & "', cProductHash = '" & SqlWert(Artikeldaten(0).item(3)) & "' WHERE kWawiArtikel = '" & SqlWert(kArtikel) & "' AND kShop = '" & SqlWert(kShop) & "'")
        Else
            ' Every non-200 status marks the row as an error and stores the text chosen in the
            ' Select above.
            dbUpdate(dbString, "UPDATE dbo.SYLADOR_tArtikel SET cAction = 'Error', cStatus = 'Fehlerhaft', dLetzterUpload = '" & Date.Now.ToString("s") & "', cError = '" & ErrorDetailCode & "' WHERE kWawiArtikel = '" & SqlWert(kArtikel) & "' AND kShop = '" & SqlWert(kShop) & "'")
        End If
    End Function

    ''' <summary>
    ''' Removes the queued tArtikel entry for this article and shop, then its SYLADOR_tArtikel row.
    ''' Artikeldaten is not read.
    ''' </summary>
    Public Shared Function ArtikelDBDelete(kArtikel As String, kShop As String, Artikeldaten As ArrayList)
        dbUpdate(dbString, "DELETE FROM dbo.tQueue WHERE kWert = '" & SqlWert(kArtikel) & "' AND kShop = '" & SqlWert(kShop) & "' AND cName = 'tArtikel'")
        dbUpdate(dbString, "DELETE FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & SqlWert(kArtikel) & "' AND kShop = '" & SqlWert(kShop) & "'")

    End Function

    ''' <summary>
    ''' Turns Nothing or DBNull into "" and doubles each single quote so the value fits inside a
    ''' quoted SQL literal; for example, it's becomes it''s. Numeric keys in the insert go through
    ''' CInt instead.
    ''' </summary>
    Private Shared Function SqlWert(Wert As Object) As String
        If Wert Is Nothing OrElse IsDBNull(Wert) Then
            Return ""
        End If
        Return CStr(Wert).Replace("'", "''")
    End Function


#End Region

End Class
