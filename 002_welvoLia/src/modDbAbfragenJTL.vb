''' <summary>
''' Builds T-SQL SELECT statements as strings for a SQL Server database: supplier orders with their
''' linked sales order, positions and delivery address, shop article lists, per-article price and
''' stock data, stored API tokens, and marketplace order lists. None of the functions runs a query,
''' so the caller executes the returned text. Every caller-supplied value passes through SqlText and
''' is wrapped in single quotes, so numeric keys arrive as quoted literals that SQL Server converts
''' implicitly. The functions share no state, so they can be called in any order.
''' </summary>
Module modDbAbfragenJTL
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' literal, e.g. O'Neil becomes
    ''' O'Neil with the quote doubled, which the server reads back as one quote.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function
    ''' <summary>
    ''' Has no As clause, so it returns Object. EK-Net. comes from a correlated subquery summing
    ''' fEKNetto over the order's positions, rounded to numeric(10,2); an order without positions
    ''' gets NULL there. The last line ends in a SQL -- comment, so text appended to this string
    ''' without a line break would be ignored by the server.
    ''' </summary>
    Public Function BuildDropshippingOrdersListString(ByVal kFirma As String, ByVal kLieferant As String, ByVal Status As String)
        Dim ReturnString As String = "SELECT tLB.kLieferantenBestellung as IntID, tLB.cEigeneBestellnummer AS Lieferantenbestellung, tLB.dErstellt AS Erstelldatum, tLB.cWaehrungISO AS Währung,
                    tkunde.cKundenNr AS Kundennummer, tLB.cBezugsAuftragsNummer as Auftragsnummer, 
                    CONVERT( numeric(10,2), (SELECT SUM(fEKNetto) FROM dbo.tLieferantenBestellungPos WHERE tLieferantenBestellungPos.kLieferantenBestellung = tLB.kLieferantenbestellung)) AS 'EK-Net.'
                    FROM dbo.tLieferantenBestellung AS tLB
                    LEFT JOIN dbo.tkunde ON tkunde.kKunde = tLB.kKunde
                    LEFT JOIN Verkauf.tAuftrag ON tAuftrag.cAuftragsNr = tLB.cBezugsAuftragsNummer
                    WHERE tLB.kFirma = '" & SqlText(kFirma) & "' AND tLB.kLieferant = '" & SqlText(kLieferant) & "' 
                    AND tLB.nStatus = '" & SqlText(Status) & "' --AND tLB.nDropshipping = '1'"
        Return ReturnString
    End Function
    ''' <summary>
    ''' Columns are read by ordinal: the thirteen listed ones come first at indexes 0 to 12,
    ''' followed by every column of all three joined tables from *. As a result, names such as
    ''' cKundennummer or cFirma can occur more than once.
    ''' </summary>
    Public Function BuildDropshippingOrdersString(ByVal OrderNumber As String)
        Dim ReturnString As String = "SELECT tAuftrag.cExterneAuftragsnummer, LBLA.cKundennummer,
            LBLA.cFirma, LBLA.cFirmenZusatz, LBLA.cVorname, LBLA.cNachname, LBLA.cStrasse, LBLA.cAdresszusatz, LBLA.cPLZ, LBLA.cOrt, LBLA.cLandISO, LBLA.cTel, lbla.cMail,
            * FROM dbo.tLieferantenBestellung AS LB
            LEFT JOIN Verkauf.tAuftrag ON tAuftrag.cAuftragsNr = LB.cBezugsAuftragsNummer
            LEFT JOIN dbo.tLieferantenBestellungLA AS LBLA ON LB.kLieferantenBestellungLA = LBLA.kLieferantenBestellungLA
            WHERE LB.kLieferantenBestellung = '" & SqlText(OrderNumber) & "'"
        Return ReturnString
    End Function
    ''' <summary>
    ''' Builds exactly the same statement as BuildDropshippingOrdersString, so a change to one must
    ''' be copied to the other to keep them in step.
    ''' </summary>
    Public Function DropshippingOrdersPositions(ByVal OrderNumber As String)
        Dim ReturnString As String = "SELECT tAuftrag.cExterneAuftragsnummer, LBLA.cKundennummer,
            LBLA.cFirma, LBLA.cFirmenZusatz, LBLA.cVorname, LBLA.cNachname, LBLA.cStrasse, LBLA.cAdresszusatz, LBLA.cPLZ, LBLA.cOrt, LBLA.cLandISO, LBLA.cTel, lbla.cMail,
            * FROM dbo.tLieferantenBestellung AS LB
            LEFT JOIN Verkauf.tAuftrag ON tAuftrag.cAuftragsNr = LB.cBezugsAuftragsNummer
            LEFT JOIN dbo.tLieferantenBestellungLA AS LBLA ON LB.kLieferantenBestellungLA = LBLA.kLieferantenBestellungLA
            WHERE LB.kLieferantenBestellung = '" & SqlText(OrderNumber) & "'"
        Return ReturnString
    End Function
    ''' <summary>
    ''' Reaches the sales order through the delivery note: supplier order, then tLieferschein, then
    ''' tAuftrag via kBestellung, then the order totals. A supplier order without a delivery note
    ''' still yields one row, but its order columns are NULL. An unknown ID yields no row.
    ''' </summary>
    Public Function OrderDataString(ByVal OrderInternalID As String)
        Dim ReturnString = "SELECT tAU.cAuftragsNr, tAU.cExterneAuftragsnummer, tLB.kLieferschein, tLB.nStatus, tAUECK.fWertNetto, tAUECK.fWertBrutto
                        FROM dbo.tLieferantenBestellung AS tLB
                        LEFT JOIN dbo.tLieferschein as tLS ON tLS.kLieferschein = tLB.kLieferschein
                        LEFT JOIN Verkauf.tAuftrag AS tAU ON tAU.kAuftrag = tLS.kBestellung
						LEFT JOIN Verkauf.tAuftragEckdaten as tAUECK ON tAU.kAuftrag = tAUECK.kAuftrag
                        WHERE tLB.kLieferantenBestellung = '" & SqlText(OrderInternalID) & "'"
        Return ReturnString
    End Function
    ''' <summary>
    ''' Returns one row per supplier order position. Each position is traced to its delivery note
    ''' position and from there to the sales order position for name, VAT and net price. FORMAT
    ''' returns text: with '#' a quantity of 2 becomes "2" and 0 becomes an empty string. N2 follows
    ''' the session language, e.g. 1234.5 becomes 1,234.50 in English.
    ''' </summary>
    Public Function OrderPositionDataString(ByVal OrderInternalID As String)
        Dim ReturnString = "SELECT tLBP.cLieferantenArtNr, FORMAT(tLBP.fMenge, '#') AS Bestellmenge, tAUP.cName, FORMAT(tAUP.fMwSt, '##') AS MwSt, FORMAT(tAUP.fVkNetto, 'N2') AS VKNetto, tAU.cWaehrung FROM dbo.tLieferantenBestellung AS tLB
								LEFT JOIN dbo.tLieferantenBestellungPos as tLBP ON tLBP.kLieferantenBestellung = tLB.kLieferantenBestellung
                                LEFT JOIN dbo.tLieferschein as tLS ON tLS.kLieferschein = tLB.kLieferschein
                                LEFT JOIN dbo.tLieferscheinPos as tLSP ON tLSP.kLieferscheinPos = tLBP.kLieferscheinPos
								LEFT JOIN Verkauf.tAuftrag as tAU ON tAU.kAuftrag = tLS.kBestellung
                                LEFT JOIN Verkauf.tAuftragPosition AS tAUP ON tAUP.kAuftragPosition = tLSP.kBestellPos
                                WHERE tLB.kLieferantenBestellung = '" & SqlText(OrderInternalID) & "'"
        Return ReturnString
    End Function
    ''' <summary>
    ''' Selects only the address with nTyp 0. The WHERE test on tAUA.kKunde discards rows where that
    ''' address is missing or belongs to another customer than the supplier order, so the result can
    ''' be empty even for a valid ID.
    ''' </summary>
    Public Function OrderDeliveryAdressString(ByVal OrderInternalID As String)

        Dim ReturnString As String = "SELECT tAUA.cFirma, tAUA.cZusatz, tAUA.cVorname, tAUA.cName, tAUA.cStrasse, tAUA.cPLZ, tAUA.cOrt, tAUA.cISO, 
                                    tAUA.cMail as cMail
                                    FROM dbo.tLieferantenBestellung AS tLB
                                    LEFT JOIN dbo.tLieferschein as tLS ON tLS.kLieferschein = tLB.kLieferschein
                                    LEFT JOIN Verkauf.tAuftrag AS tAU ON tAU.kAuftrag = tLS.kBestellung
                                    LEFT JOIN Verkauf.tAuftragAdresse AS tAUA ON tAUA.kAuftrag = tLS.kBestellung AND tAUA.nTyp = 0
        	                        LEFT JOIN Verkauf.tAuftragAdresse AS tAURA ON tAURA.kAuftrag = tLS.kBestellung AND tAURA.nTyp = 1
                                    WHERE tLB.kLieferantenBestellung = '" & SqlText(OrderInternalID) & "' AND tAUA.kKunde = tLB.kKunde"
        Return ReturnString
    End Function
    ''' <summary>
    ''' The description join uses fixed shop keys 4 and 0 rather than the kShop argument. An article
    ''' described under both keys therefore appears twice. Articles without a SYLADOR_tArtikel row
    ''' for this shop come back with NULL upload date and status.
    ''' </summary>
    Public Function BuildMarktArtikelListString(ByVal kShop As String, ByVal kSprache As String)
        Dim ReturnString As String = "SELECT tAS.kArtikel AS kArtikel, tA.cArtNr AS Artikelnummer, tAB.cName AS Artikelname, tA.cBarcode AS Barcode, SYLADOR_tArtikel.dLetzterUpload AS 'Letzter Upload', SYLADOR_tArtikel.cStatus AS 'Status' FROM dbo.tArtikelShop AS tAS
                                    JOIN dbo.tArtikel AS tA ON tAS.kArtikel = tA.kArtikel
                                    JOIN dbo.tArtikelBeschreibung AS tAB ON tAS.kArtikel = tAB.kArtikel AND (tAB.kShop = '4' or tAB.kShop = '0')
                                    LEFT JOIN dbo.SYLADOR_tArtikel ON tAS.kArtikel = kWawiArtikel AND SYLADOR_tArtikel.kShop = '" & SqlText(kShop) & "'
                                    WHERE tAB.kSprache = '" & SqlText(kSprache) & "' AND tAS.kShop = '" & SqlText(kShop) & "'"
        Return ReturnString
    End Function
    ''' <summary>
    ''' Both columns are unnamed and must be read by ordinal. Because the CASE branches mix '' with
    ''' a datetime, SQL Server gives the result the datetime type, so a missing expiry comes back as
    ''' 1900-01-01 00:00 rather than an empty string.
    ''' </summary>
    Public Function APIDataString(ByVal cSchnittstelle As String, ByVal cSchnittstelleName As String)
        Dim ReturnString As String = "SELECT CASE WHEN cToken IS NULL THEN '' ELSE cToken END, 
                                        CASE WHEN dTokenAblauf IS NULL THEN '' ELSE dTokenAblauf END 
                                        FROM dbo.SYLADOR_tAbgleichConfig
                                        WHERE cSchnittstelle = '" & SqlText(cSchnittstelle) & "' AND cSchnittstelleName = '" & SqlText(cSchnittstelleName) & "'"
        Return ReturnString
    End Function
    Public Function ArtikelDataString(ByVal kArtikel As String, ByVal kShop As String)
        ' Price falls back in steps: the price detail for the given shop, then the one for shop 0,
        ' then tArtikel.fVKNetto. Quantity is available stock minus the buffer. It can be
        ' negative, and it is NULL when the article has no tlagerbestand row. Barcode prefers a
        ' non-empty ISBN. Several matching stock or price rows multiply the result rows.
        Dim ReturnString As String = "SELECT CASE WHEN tPreisDetail.fNettopreis IS NULL THEN (
                                        SELECT CASE WHEN tPreisDetail.fNettoPreis IS NULL THEN tArtikel.fVKNetto ELSE tPreisDetail.fNettoPreis END FROM dbo.tArtikel
                                        LEFT JOIN dbo.tPreis ON tPreis.kArtikel = tArtikel.kArtikel AND tPreis.kShop = 0 
                                        LEFT JOIN dbo.tPreisDetail ON tPreisDetail.kPreis = tPreis.kPreis
                                        WHERE tArtikel.kArtikel = '" & SqlText(kArtikel) & "'
                                        )
                                        ELSE tPreisDetail.fNettopreis END AS Price, 
                                    (tlagerbestand.fVerfuegbar - tArtikel.nPuffer) AS Quantitiy,
                                    CASE WHEN LEN(tArtikel.cISBN) > 0 THEN tArtikel.cISBN ELSE tArtikel.cBarcode END as Barcode, 
                                    tArtikel.cArtNr AS SKU, 
                                    CASE WHEN kStueckliste IS NULL THEN '' ELSE kStueckliste END,
                                    kSteuerklasse
                                    FROM dbo.tArtikel 
                                    LEFT JOIN dbo.tlagerbestand ON tArtikel.kArtikel = tlagerbestand.kArtikel
                                    LEFT JOIN dbo.tPreis ON tPreis.kArtikel = tArtikel.kArtikel AND tpreis.kShop = '" & SqlText(kShop) & "'
                                    LEFT JOIN dbo.tPreisDetail On tPreisDetail.kPreis = tPreis.kPreis
                                    WHERE tArtikel.kArtikel = '" & SqlText(kArtikel) & "' "

        Return ReturnString
    End Function
    Public Function ArtikelDataStringOnlySylador(ByVal kArtikel As String, ByVal kShop As String)
        ' Keeps the column order of ArtikelDataString (price, stock, barcode, SKU,
        ' bill-of-materials key), so callers can read both by ordinal. The constant '0' takes the
        ' sixth position, where ArtikelDataString returns kSteuerklasse.
        Dim ReturnString As String = "SELECT fMarktplatzPreis, kBestand, cEAN, cMarktplatzArtNr, kStücklisteID, '0' FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & SqlText(kArtikel) & "' AND kShop = '" & SqlText(kShop) & "'"
        Return ReturnString
    End Function
    ''' <summary>
    ''' Filters on delivery status and shop. kShop is applied both to the view and to the join, so
    ''' status rows from other shops are never matched. Several SYLADOR_tBestellung rows for one
    ''' order repeat that order in the result.
    ''' </summary>
    Public Function MarktplatzOrderListing(ByVal kShop As String, ByVal nStatus As String)
        ' Orders with no SYLADOR_tBestellung row for this shop still appear, with a NULL Sylador
        ' Status.
        Dim ReturnString As String = "SELECT kAuftrag AS 'Interne Nummer', cAuftragsnummer AS Auftragsnummer,
                                    fAuftragswertBrutto AS 'Brutto Wert', cStatustext AS Status,
                                    SYLADOR_tBestellung.cStatus AS 'Sylador Status'
                                    FROM Verkauf.lvAuftragsverwaltung 
                                    LEFT JOIN dbo.SYLADOR_tBestellung ON SYLADOR_tBestellung.cWawiBestellung = kAuftrag AND SYLADOR_tBestellung.kShop = '" & SqlText(kShop) & "'
                                    WHERE nLieferstatus = '" & SqlText(nStatus) & "' AND lvAuftragsverwaltung.kShop = '" & SqlText(kShop) & "'"
        Return ReturnString
    End Function
End Module
