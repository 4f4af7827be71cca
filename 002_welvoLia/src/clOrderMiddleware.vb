' Moves orders between a JTL ERP database and outside services. It sends one ERP order to a
' dropshipper, later asks that dropshipper for tracking and books the shipment, and imports open
' marketplace orders as new ERP orders. Each public routine first reads the channel's row from
' SYLADOR_schnittstellen, whose columns, by position, supply API keys, company, user, shipping
' method, customer group, language, payment method and an order-number prefix. The dropshipper
' routines read their results from the private OrderFeedbackList, which grows only through
' AddOrderFeedback and is cleared before and after each run. In "Manuell" mode results appear in
' message boxes; in any other mode they are returned as True or False.
Imports HN.Markt.Mirakl
Imports HN.Helpers
Imports pelmeRa
Imports pelmeRa.Basis
Imports Newtonsoft.Json

''' <summary>
''' Every member is Shared, so both lists below are shared by all callers in the process, and each
''' routine depends on clearing them at its start.
''' </summary>
Public Class clOrderMiddleware
    ''' <summary>
    ''' Stays Nothing until the first AddOrderFeedback call creates it. The routines empty it with a
    ''' null check rather than replacing it, so the same list instance lives for the whole process.
    ''' </summary>
    Private Shared OrderFeedbackList As List(Of OrderFeedback)
    ''' <summary>
    ''' Filled through AddOrderList and emptied at the start and end of GetOpenOrderList. It is
    ''' separate from clOrderData.OrderListe, which the import stages one order into before
    ''' JTLCreateOrder.
    ''' </summary>
    Private Shared OrderListe As List(Of Order)

    ''' <summary>
    ''' Sends one ERP order to a dropshipper. When ERPSystem is "JTL", the order head, positions and
    ''' delivery address are loaded and the dropshipper's 'DROP' row is read; the address is then
    ''' checked, an API key is chosen, a JSON body is built and the order is posted. A missing
    ''' address field returns False in both modes. After a post in automatic mode, the first
    ''' feedback entry decides the result: True after a successful post, False after a failed one.
    ''' </summary>
    Public Shared Function SendDropshippingOrder(ByVal dbString As String, ByVal ERPSystem As String, ByVal Dropshipper As String, ByVal KanalName As String, ByVal OrderInternalID As String, ByVal AbgleichType As String)
        ' Removes entries from an earlier call, so only feedback produced by this order's request
        ' is logged and shown.
        If OrderFeedbackList IsNot Nothing Then OrderFeedbackList.Clear()
        Dim OrderList As ArrayList = New ArrayList
        Dim OrderPositionList As ArrayList = New ArrayList
        Dim OrderDeliveryAdressList As ArrayList = New ArrayList
        Dim statusCode As String = ""

        'Auftragsdaten aus ERP-System holen
        If ERPSystem = "JTL" Then OrderList = dbArrayList(dbString, modDbAbfragenJTL.OrderDataString(OrderInternalID))
        ' Each of the three lists holds database rows indexed by column position, and the code
        ' below reads only the first row, Item(0), of each.
        If ERPSystem = "JTL" Then OrderPositionList = dbArrayList(dbString, modDbAbfragenJTL.OrderPositionDataString(OrderInternalID))
        If ERPSystem = "JTL" Then OrderDeliveryAdressList = dbArrayList(dbString, modDbAbfragenJTL.OrderDeliveryAdressString(OrderInternalID))

        Dim SchnittstellenListe As ArrayList = New ArrayList
        ' Selects the channel row where var1 holds the dropshipper name and var2 is 'DROP'. Only
        ' row 0 is used. SqlText doubles any single quote, so a name such as O'Neil is sent as
        ' O''Neil.
        SchnittstellenListe = dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & SqlText(KanalName) & "' AND var1 = '" & SqlText(Dropshipper) & "' AND var2 = 'DROP'")

        ' Only this dropshipper is handled. For any other name, nothing is validated or sent, and
        ' the method only clears the feedback list at its end.
        If Dropshipper = "Flora@Home" Then
            Dim ErrorTextFloraatHome As String = ""

            ' Delivery address columns 8, 2 and 3 are checked as e-mail, first name and last name.
            ' OrElse stops the string comparison from running on a DBNull value.
            If IsDBNull(OrderDeliveryAdressList.Item(0)(8)) = True OrElse OrderDeliveryAdressList.Item(0)(8) = "" Then
                ' Messages are appended, each on its own line, so all missing fields are reported
                ' together. For example, a missing e-mail and a missing last name give two lines
                ' under one heading.
                ErrorTextFloraatHome = ErrorTextFloraatHome & vbNewLine & "- Emailadresse in Lieferadresse des Auftrags fehlt."

            End If
            If IsDBNull(OrderDeliveryAdressList.Item(0)(2)) = True OrElse OrderDeliveryAdressList.Item(0)(2) = "" Then
                ErrorTextFloraatHome = ErrorTextFloraatHome & vbNewLine & "- Vorname in Lieferadresse des Auftrags fehlt."

            End If
            If IsDBNull(OrderDeliveryAdressList.Item(0)(3)) = True OrElse OrderDeliveryAdressList.Item(0)(3) = "" Then
                ErrorTextFloraatHome = ErrorTextFloraatHome & vbNewLine & "- Nachname in Lieferadresse des Auftrags fehlt."

            End If

            ' Any missing field stops the method before the API is called. Manual mode shows the
            ' collected text first; both modes return False.
            If ErrorTextFloraatHome <> "" Then
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Folgende Fehler sind aufgetreten:" & vbNewLine & ErrorTextFloraatHome)
                    Return False
                Else
                    Return False
                End If
            End If

            Dim ApiKey As String = ""
            ' The flag in column 6 is compared as the text "True". That text selects the ApiKey in
            ' column 5, and any other value selects column 4.
            If SchnittstellenListe(0)(6) = "True" Then
                ApiKey = SchnittstellenListe(0)(5)
            Else
                ApiKey = SchnittstellenListe(0)(4)
            End If

            ' The body is built from the same three lists loaded above, so it reflects the ERP
            ' data at the moment of sending.
            Dim JSONBody As String = clFloraAtHome.CreateOrderJSONBody(OrderList, OrderPositionList, OrderDeliveryAdressList)

            ' The Boolean result only chooses the branch. The external order number, message and
            ' status code are read afterwards from the feedback entries.
            If clFloraAtHome.CreateOrder(ApiKey, JSONBody) = True Then
                ' Logging runs on both branches. SetLoggings writes every feedback entry to the
                ' log and adds one row of type "LieferBest" to the order table.
                SetLoggings(ERPSystem, KanalName, OrderInternalID)
                ' The ERP status changes to "In Bearbeitung" only on this success path; a failed
                ' send is logged but keeps its status.
                Call ChangeStatusOrderERP(dbString, ERPSystem, "In Bearbeitung", OrderInternalID)
                ' Reports the transfer to the tracking service, using the key stored in
                ' SYLADOR_api, the dropshipper name and columns 4 and 5 of the first order row.
                HN.API.Tracking.OrderTracking(dbAbfrageEinfach(Basis.dbString, "SELECT apikey FROM dbo.SYLADOR_api"), "sylador", Dropshipper, "1", OrderList(0)(4), OrderList(0)(5))

                ' In manual mode, one message is shown for each feedback entry. In automatic mode,
                ' the first entry returns True, which leaves before the closing Clear.
                For Each Feedback In OrderFeedbackList
                    If AbgleichType = "Manuell" Then
                        MessageBox.Show("Bestellung wurde erfolgreich übermittelt." & vbNewLine & "Bestellnummer: " & Feedback.ordernumberExtern)
                    Else
                        Return True
                    End If
                Next
            Else
                ' A failed send is still passed to SetLoggings, so an entry with status "Error" is
                ' stored as the order's status in the order table.
                SetLoggings(ERPSystem, KanalName, OrderInternalID)

                ' Manual mode shows each entry's message and status code; automatic mode returns
                ' False at the first entry.
                For Each Feedback In OrderFeedbackList
                    If AbgleichType = "Manuell" Then
                        MessageBox.Show("Es traten Fehler bei der Übermittlung auf" & vbNewLine & vbNewLine & Feedback.message & vbNewLine & "Statuscode: " & Feedback.statusCode)
                    Else
                        Return False
                    End If
                Next
            End If

        End If
        ' Reached in manual mode, for other dropshippers, and when no feedback entry caused a
        ' return. It leaves the list empty for the next call.
        If OrderFeedbackList IsNot Nothing Then OrderFeedbackList.Clear()
    End Function

    ''' <summary>
    ''' Polls the dropshipper for tracking on an order sent earlier. It reads the marketplace order
    ''' number stored in SYLADOR_tBestellung for this ERP order and channel, asks for shipping
    ''' information, and books each tracking number found as a JTL shipment. Afterwards it logs the
    ''' result and sets the order to "Abgeschlossen".
    ''' </summary>
    Public Shared Function GetDropshippingOrderTracking(ByVal dbString As String, ByVal ERPSystem As String, ByVal Dropshipper As String, ByVal KanalName As String, ByVal OrderInternalID As String, ByVal AbgleichType As String)
        If OrderFeedbackList IsNot Nothing Then OrderFeedbackList.Clear()
        Dim OrderList As ArrayList = New ArrayList
        Dim SchnittstellenListe As ArrayList = New ArrayList
        SchnittstellenListe = dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & SqlText(KanalName) & "' AND var1 = '" & SqlText(Dropshipper) & "' AND var2 = 'DROP'")

        ' Starts as "0", so the guard below skips the request when ERPSystem is not "JTL". For JTL
        ' it holds whatever the lookup returns.
        Dim MarktOrderID = "0"
        Dim statusCode As String = ""

        'Auftragsdaten aus ERP-System holen
        If ERPSystem = "JTL" Then OrderList = dbArrayList(dbString, modDbAbfragenJTL.OrderDataString(OrderInternalID))
        If ERPSystem = "JTL" Then MarktOrderID = dbAbfrageEinfach(Basis.dbString, "SELECT cMarktplatzBestellung FROM dbo.SYLADOR_tBestellung WHERE cWawiBestellung = '" & SqlText(OrderInternalID) & "' AND cSchnittstelle = '" & SqlText(KanalName) & "' ")

        ' Both conditions must hold: the Flora@Home dropshipper, and a stored marketplace number
        ' other than "0".
        If Dropshipper = "Flora@Home" And MarktOrderID <> "0" Then
            Dim ApiKey As String = ""

            ' The channel row comes from the same query as in SendDropshippingOrder, so the key is
            ' chosen by the same rule as when the order was sent.
            If SchnittstellenListe(0)(6) = "True" Then
                ApiKey = SchnittstellenListe(0)(5)
            Else
                ApiKey = SchnittstellenListe(0)(4)
            End If

            ' On success, the tracking numbers come back as feedback entries rather than as a
            ' return value.
            If clFloraAtHome.GetShippingInformation(ApiKey, MarktOrderID) = True Then
                Dim TrackingID As String = ""

                ' TrackingID is overwritten by each entry in turn, so each booking uses the number
                ' of the current entry.
                For Each Feedback In OrderFeedbackList
                    TrackingID = Feedback.TrackingID

                    ' An entry with an empty TrackingID books nothing and changes no status. In
                    ' manual mode it still produces the success message below, with an empty ID.
                    If TrackingID <> "" Then
                        If ERPSystem = "JTL" Then

                            Dim extWFwawiversand As JTLwawiExtern.VersanddatenImport.VersanddatenImporter = New JTLwawiExtern.VersanddatenImport.VersanddatenImporter
                            ' Books the shipment with the connection data from Basis, user key
                            ' column 9 of the channel row, and a reference made of "L" followed by
                            ' column 2 of the first order row. The shipping date is the current
                            ' time and the tracking number is attached.
                            JTLVersenden(Basis.dbServer, Basis.dbName, Basis.dbUser, Basis.dbPasswort, SchnittstellenListe.Item(0)(9), "L" & OrderList(0)(2), Date.Now(), TrackingID, "")

                            ' Logging comes before the status change. Because an entry with a
                            ' TrackingID sets both sync flags to "1" in SetLoggings, the order
                            ' table marks the order as shipped.
                            SetLoggings(ERPSystem, KanalName, OrderInternalID)
                            Call ChangeStatusOrderERP(dbString, ERPSystem, "Abgeschlossen", OrderInternalID)
                        End If
                    End If
                    ' In automatic mode, the first entry returns True, so only that entry's
                    ' tracking number is processed. Manual mode goes through every entry.
                    If AbgleichType = "Manuell" Then
                        MessageBox.Show("Bestellung wurde erfolgreich versendet." & vbNewLine & "Tracking ID: " & Feedback.TrackingID)
                    Else
                        Return True
                    End If
                Next
            Else
                ' A failed query is only reported. Nothing is logged, booked or changed in the
                ' ERP.
                For Each Feedback In OrderFeedbackList
                    If AbgleichType = "Manuell" Then
                        MessageBox.Show("Es traten Fehler bei der Übermittlung auf" & vbNewLine & vbNewLine & Feedback.message & vbNewLine & "Statuscode: " & Feedback.statusCode)
                    Else
                        Return False
                    End If
                Next

            End If
        End If
        ' Clears the list only when no Return fired inside the loops.
        If OrderFeedbackList IsNot Nothing Then OrderFeedbackList.Clear()
    End Function

    ''' <summary>
    ''' Imports open orders from TalraVan or Mirakl into JTL for one channel. Orders whose external
    ''' number already exists in the ERP are skipped, so repeated runs do not create duplicates.
    ''' </summary>
    Public Shared Function GetOpenOrderList(ByVal dbString As String, ByVal ERPSystem As String, ByVal MarktplatzInterface As String, ByVal KanalName As String, ByVal AbDatum As String, ByVal AbgleichType As String)
        ' Both staging lists start this run empty.
        If OrderListe IsNot Nothing Then OrderListe.Clear()
        If clOrderData.OrderListe IsNot Nothing Then clOrderData.OrderListe.Clear()

        Dim SchnittstellenListe As ArrayList = New ArrayList
        ' Reads the marketplace row, with var2 'MARKT'. Positionally, column 3 is the shop, 7 the
        ' shipping method, 8 the company, 9 the ERP user, 11 the order-number prefix, 12 the
        ' customer group, 13 the language, 14 the payment method and 16 the article-name switch.
        SchnittstellenListe = dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & SqlText(KanalName) & "' AND var1 = '" & SqlText(MarktplatzInterface) & "' AND var2 = 'MARKT'")

        Dim MarktDatum As Date

        ' With no start date, orders are fetched from midnight two days ago; a run on the 10th
        ' starts at 00:00 on the 8th. Otherwise the text is parsed with Convert.ToDateTime under
        ' the current culture.
        If AbDatum = "" Then
            MarktDatum = Date.Today.AddDays(-2)
        Else
            MarktDatum = Convert.ToDateTime(AbDatum)
        End If

        ' Only the two interface names below are handled. Any other value skips straight to the
        ' dLastImport update at the end.
        If MarktplatzInterface = "TalraVan" Then
            Dim statuscode As String

            ' The client returns a status code as text. Only "200" leads to reading orders from
            ' clTalraVan.OrderList(0).Data.
            statuscode = clTalraVan.HoleBestellungen(KanalName, MarktDatum)

            If statuscode = "200" Then
                ' Each marketplace order is read through its first dealer cart only: the order id,
                ' line items and total all come from DealerCarts(0).
                For Each DUOOrder In clTalraVan.OrderList(0).Data
                    Dim auftragsnummer As String = ""

                    ' The ERP version is compared with 1.6, as in JTLCreateOrder. That comparison
                    ' decides whether the lookup uses Verkauf.tAuftrag or dbo.tBestellung.
                    If New Version(Basis.ERPVersion) >= New Version(1, 6, 0, 0) Then
                        auftragsnummer = dbAbfrageEinfach(Basis.dbString, "SELECT kAuftrag FROM Verkauf.tAuftrag WHERE cExterneAuftragsnummer = '" & SqlText(SchnittstellenListe(0)(11) & DUOOrder.DealerCarts(0).OrderId) & "'")
                    Else
                        auftragsnummer = dbAbfrageEinfach(Basis.dbString, "SELECT kBestellung FROM dbo.tBestellung WHERE cInetBestellNr = '" & SqlText(SchnittstellenListe(0)(11) & DUOOrder.DealerCarts(0).OrderId) & "'")
                    End If

                    ' Both tests check the same thing: a non-empty key means an ERP order with
                    ' this external number exists, and the empty branch skips it. With prefix "X"
                    ' and order id 42, the number looked up is "X42".
                    If auftragsnummer.Length > 0 Or auftragsnummer <> "" Then

                    Else
                        ' The country of the channel's company is the ship-from country. It is
                        ' used for cVersandlandISO and as cVersandlandIso in the tax lookups
                        ' below.
                        Dim Versandlandiso As String = ""

                        'ISO Code des Versandlandes feststellen
                        Versandlandiso = dbAbfrageEinfach(Basis.dbString, "SELECT cLandISO FROM dbo.tFirma WHERE kFirma = '" & SqlText(SchnittstellenListe(0)(8)) & "'")

                        ' The order is filled field by field. Marketplace data supplies the
                        ' addresses, customer data and dates; the channel row supplies the
                        ' company, user, shop, group, language, shipping and payment keys; the
                        ' remaining fields get fixed defaults.
                        Dim Auftrag As New clOrderData.Order
                        'Datensatz schreiben
                        'tauftrag
                        Auftrag.cAmazonServiceLevel = ""
                        ' The order number comes from JTL's number range for the company in column
                        ' 8.
                        Auftrag.cAuftragsNr = JTL.spNaechsteNummer(Basis.dbString, "Auftrag", SchnittstellenListe(0)(8))
                        Auftrag.cEbayName = ""
                        Auftrag.cEbayUsername = ""
                        ' This must be built exactly like the duplicate-check key above, prefix
                        ' plus order id, or later runs would not recognise the order as already
                        ' imported.
                        Auftrag.cExterneAuftragsnummer = SchnittstellenListe(0)(11) & DUOOrder.DealerCarts(0).OrderId
                        Auftrag.cGeburtstag = DUOOrder.Customer.Birthdate
                        Auftrag.cHerkunft = MarktplatzInterface
                        Auftrag.cHRNr = DUOOrder.Customer.HrNumber
                        Auftrag.cInet = "Y"
                        Auftrag.cKassenKunde = "N"
                        Auftrag.cKundenAuftragsnummer = ""
                        Auftrag.cKundenNr = ""
                        Auftrag.cKundenNrOrder = ""
                        Auftrag.cLAAdressZusatz = DUOOrder.DeliveryAddress.AddressLine1
                        Auftrag.cLAAnrede = DUOOrder.DeliveryAddress.Salutation
                        Auftrag.cLABundesland = ""
                        Auftrag.cLAFax = ""
                        Auftrag.cLAFirma = DUOOrder.DeliveryAddress.Company
                        Auftrag.cLAISO = Countries.ConvertIsoCode3to2(DUOOrder.DeliveryAddress.Country.Code)
                        Auftrag.cLALand = DUOOrder.DeliveryAddress.Country.IntName
                        ' The customer's single e-mail address is used for both the delivery and
                        ' the billing address.
                        Auftrag.cLAMail = DUOOrder.Customer.EMail
                        Auftrag.cLAMobil = ""
                        Auftrag.cLAName = DUOOrder.DeliveryAddress.LastName
                        Auftrag.cLAOrt = DUOOrder.DeliveryAddress.City
                        Auftrag.cLAPLZ = DUOOrder.DeliveryAddress.Postalcode
                        Auftrag.cLAPostID = ""
                        Auftrag.cLAStrasse = DUOOrder.DeliveryAddress.Street
                        Auftrag.cLATel = DUOOrder.DeliveryAddress.Phone
                        Auftrag.cLATitel = ""
                        Auftrag.cLAUSTID = DUOOrder.Customer.TaxNumber
                        Auftrag.cLAVorname = DUOOrder.DeliveryAddress.FirstName
                        Auftrag.cLAZusatz = DUOOrder.DeliveryAddress.Co
                        Auftrag.cNewsletter = "N"
                        Auftrag.cRALand = DUOOrder.InvoiceAddress.Country.IntName
                        Auftrag.cRAAdressZusatz = DUOOrder.InvoiceAddress.AddressLine1
                        Auftrag.cRAAnrede = DUOOrder.InvoiceAddress.Salutation
                        Auftrag.cRABundesland = ""
                        Auftrag.cRAFax = ""
                        Auftrag.cRAFirma = DUOOrder.InvoiceAddress.Company
                        Auftrag.cRAISO = Countries.ConvertIsoCode3to2(DUOOrder.InvoiceAddress.Country.Code)
                        Auftrag.cRAMail = DUOOrder.Customer.EMail
                        Auftrag.cRAMobil = ""
                        Auftrag.cRAName = DUOOrder.InvoiceAddress.LastName
                        Auftrag.cRAOrt = DUOOrder.InvoiceAddress.City
                        Auftrag.cRAPLZ = DUOOrder.InvoiceAddress.Postalcode
                        Auftrag.cRAPostID = ""
                        Auftrag.cRAStrasse = DUOOrder.InvoiceAddress.Street
                        Auftrag.cRATel = DUOOrder.InvoiceAddress.Phone
                        Auftrag.cRATitel = ""
                        Auftrag.cRAUSTID = DUOOrder.Customer.TaxNumber
                        Auftrag.cRAVorname = DUOOrder.InvoiceAddress.FirstName
                        Auftrag.cRAZusatz = DUOOrder.InvoiceAddress.Co
                        Auftrag.cSperre = "N"
                        Auftrag.cUstId = DUOOrder.Customer.TaxNumber
                        Auftrag.cWWW = ""
                        ' The currency is fixed to EUR with factors of 1.0, so marketplace amounts
                        ' are stored without conversion.
                        Auftrag.cWaehrung = "EUR"
                        Auftrag.dErstelltOrder = Convert.ToDateTime(DUOOrder.OrderDate)
                        Auftrag.fProvision = 0.0
                        Auftrag.fSkonto = 0.0
                        Auftrag.fFaktor = 1.0
                        Auftrag.fFinanzierungskosten = 0.0
                        Auftrag.fRabatt = 0.0
                        Auftrag.fZusatzGewicht = 0.0
                        Auftrag.fSkontoOrder = 0.0
                        Auftrag.fVersandlandWaehrungFaktor = 1.0
                        Auftrag.cSteuerNr = DUOOrder.Customer.TaxNumber
                        Auftrag.cShopZahlungsmodul = DUOOrder.Payments.SelectedPaymentType
                        Auftrag.cVersandlandISO = Versandlandiso
                        Auftrag.cOutboundId = ""
                        Auftrag.cVersandlandBundeslandKuerzel = ""
                        ' The shipping-country currency is the tLand currency of the company's
                        ' country, found by the nested query on column 8.
                        Auftrag.cVersandlandWaehrung = dbAbfrageEinfach(Basis.dbString, "SELECT cWaehrung FROM dbo.tLand where cISO = (SELECT cLandISO FROM dbo.tFirma WHere kFirma = '" & SqlText(SchnittstellenListe(0)(8)) & "')")
                        Auftrag.kBenutzer = SchnittstellenListe(0)(9)
                        ' Takes the first row of tFarbe. If that table returns nothing,
                        ' Convert.ToInt32 fails on the empty text and the exception leaves the
                        ' method.
                        Auftrag.kFarbe = Convert.ToInt32(dbAbfrageEinfach(Basis.dbString, "SELECT TOP 1 kFarbe FROM dbo.tFarbe"))
                        Auftrag.dExternesErstelldatum = Convert.ToDateTime(DUOOrder.OrderDate)
                        Auftrag.kKundenDrucktext = 0
                        Auftrag.kArtikelKarton = 0
                        Auftrag.kAuftragQuelle = 0
                        Auftrag.kBuyer = 0
                        Auftrag.kFirma = SchnittstellenListe(0)(8)
                        ' Links the order to a history record of the same company, chosen by
                        ' TOP(1).
                        Auftrag.kFirmaHistory = dbAbfrageEinfach(Basis.dbString, "SELECT TOP(1) kFirmaHistory FROM dbo.tFirmaHistory WHERE kFirma = '" & SqlText(SchnittstellenListe(0)(8)) & "'")
                        Auftrag.kFulfillmentLieferant = 0
                        Auftrag.kKunde = 0
                        Auftrag.kKundenGruppe = SchnittstellenListe(0)(12)
                        Auftrag.kKundengruppeOrder = SchnittstellenListe(0)(12)
                        Auftrag.kKundenKategorie = 0
                        Auftrag.kLAInetAdresse = 0
                        Auftrag.kLAKunde = 0
                        Auftrag.kPlattform = 2
                        Auftrag.kRAKunde = 0
                        Auftrag.kShop = SchnittstellenListe(0)(3)
                        Auftrag.kRueckhaltegrund = 0
                        Auftrag.kRAInetAdresse = 0
                        Auftrag.kShopauftrag = 0
                        Auftrag.kSprache = SchnittstellenListe(0)(13)
                        Auftrag.kSpracheOrder = SchnittstellenListe(0)(13)
                        Auftrag.kVersandArt = SchnittstellenListe(0)(7)
                        Auftrag.kVorgangsstatus = 0
                        Auftrag.kWarenlager = 0
                        Auftrag.kZahlungsart = SchnittstellenListe(0)(14)
                        Auftrag.kZahlungsartOrder = SchnittstellenListe(0)(14)
                        Auftrag.nArchiv = 0
                        Auftrag.nAuftragQuelleAktion = 0
                        Auftrag.nAuftragStatus = 0
                        Auftrag.nBeschreibung = 0
                        Auftrag.nDebitorennr = 0
                        Auftrag.nDebitorennrOrder = 0
                        Auftrag.nHatUpload = 0
                        Auftrag.nIstExterneRechnung = 0
                        Auftrag.nIstReadOnly = 0
                        Auftrag.nKomplettAusgeliefert = 0
                        Auftrag.nKreditlimit = 0
                        Auftrag.nLAStandard = 1
                        Auftrag.nLATyp = 0
                        Auftrag.nRATyp = 1
                        Auftrag.nRAStandard = 1
                        Auftrag.nReserviert = 1
                        Auftrag.nLieferPrioritaet = 0
                        Auftrag.nType = 1
                        Auftrag.nMahnrhythmus = 0
                        Auftrag.nMahnstopp = 0
                        Auftrag.nMaxLiefertage = 0
                        Auftrag.nPremiumVersand = 0
                        Auftrag.nSkontoInTagen = 0
                        Auftrag.nSkontoTage = 0
                        Auftrag.nSteuereinstellung = 0
                        Auftrag.nStorno = 0
                        Auftrag.nVertreter = 0
                        Auftrag.nZahlungsziel = 0
                        Auftrag.nZahlungszielTage = 0

                        ' The order is handed over only by staging it in clOrderData.OrderListe.
                        ' JTLCreateOrder is called with just the connection string and returns the
                        ' new order key as text.
                        clOrderData.AddOrderList(Auftrag)
                        Dim kAuftrag As String = JTLCreateOrder(Basis.dbString)

                        ' The staged order is cleared either way. An empty or 0 key skips
                        ' positions, payment and logging for this order.
                        If clOrderData.OrderListe IsNot Nothing Then clOrderData.OrderListe.Clear()
                        If kAuftrag = "" OrElse kAuftrag = "0" Then Continue For

                        ' Every item inside every line item becomes one article position. After
                        ' the items of a line item, one shipping position is added for that line
                        ' item, whatever its shipping value.
                        For Each DUOOrderPos In DUOOrder.DealerCarts(0).LineItems
                            For Each DUOPos In DUOOrderPos.Items
                                ' Uses the tax class of the ERP article with the same SKU. If no
                                ' article matches, it falls back to the class flagged nStandard =
                                ' 1.
                                Dim defaultSteuerklasseID = dbAbfrageEinfach(Basis.dbString, "SELECT kSteuerklasse FROM dbo.tArtikel WHERE cArtNr = '" & SqlText(DUOPos.Offer.Sku) & "'")
                                If defaultSteuerklasseID = "" Then
                                    defaultSteuerklasseID = dbAbfrageEinfach(Basis.dbString, "SELECT kSteuerklasse FROM dbo.tSteuerklasse WHERE nStandard = 1")
                                End If

                                ' Chooses the tax zone for this company, ship-from country,
                                ' delivery country and tax class, limited to tax type 0.
                                Dim defaultSteuerzoneID = dbAbfrageEinfach(Basis.dbString, "SELECT kSteuerzone FROM Steuern.vSteuerdaten WHERE cVersandlandIso = '" & SqlText(Versandlandiso) & "'
                            AND cZiellandIso = '" & SqlText(Countries.ConvertIsoCode3to2(DUOOrder.DeliveryAddress.Country.Code)) & "'
                            AND kSteuerklasse = '" & SqlText(defaultSteuerklasseID) & "'
                            AND kFirma = '" & SqlText(SchnittstellenListe(0)(8)) & "' AND nSteuertyp = 0")

                                Dim ArtikelName = DUOPos.Product.Title

                                ' If column 16 is DBNull or False, the marketplace title is kept.
                                ' Any other value replaces it with the ERP article's name in the
                                ' default language, looked up by SKU.
                                If IsDBNull(SchnittstellenListe(0)(16)) = False Then
                                    If SchnittstellenListe(0)(16) <> False Then
                                        ArtikelName = dbAbfrageEinfach(Basis.dbString, "SELECT cName FROM dbo.tArtikelBeschreibung WHERE kSprache = (SELECT kSprache FROM dbo.tSpracheUsed WHERE nStandard = 1) AND kArtikel = (SELECT kArtikel FROM dbo.tArtikel WHERE cArtNr = '" & SqlText(DUOPos.Offer.Sku) & "')")
                                    Else
                                        ArtikelName = DUOPos.Product.Title
                                    End If
                                End If

                                ' Arguments: order key, SKU, name, net price, VAT rate, quantity,
                                ' position type and tax zone. Type 1 is used for goods, and 2
                                ' below for shipping.
                                JTLCreateOrderPos(kAuftrag, DUOPos.Offer.Sku, ArtikelName, DUOPos.NetPrice, DUOPos.VatRate, DUOPos.Amount, 1, defaultSteuerzoneID)
                            Next


                            'Versandkosten bestimmen
                            Dim defaultSteuerklasseID_ = dbAbfrageEinfach(Basis.dbString, "SELECT kSteuerklasse FROM dbo.tSteuerklasse WHERE nStandard = 1")
                            Dim Versandkosten As Decimal = Convert.ToDecimal(Brutto2NettoCalc(DUOOrderPos.Shipping.Value, DUOOrderPos.Shipping.VatRate))
                            Dim VersandArtName As String = "Versandkosten"

                            ' The marketplace's shipping type names the position when it is not
                            ' empty; otherwise the position is called "Versandkosten".
                            If DUOOrderPos.Shipping.Type <> "" Then
                                VersandArtName = DUOOrderPos.Shipping.Type
                            End If

                            ' The gross shipping value and its VAT rate go through
                            ' Brutto2NettoCalc to get the net price, and the quantity is always 1.
                            JTLCreateOrderPos(kAuftrag, "", VersandArtName, Convert.ToDecimal(Brutto2NettoCalc(DUOOrderPos.Shipping.Value, DUOOrderPos.Shipping.VatRate)), DUOOrderPos.Shipping.VatRate, 1, 2, defaultSteuerklasseID_)
                        Next
                        ' Runs only after every position, shipping included, has been added to the
                        ' order.
                        JTL.spAuftragEckdatenBerechnen(Basis.dbString, kAuftrag)

                        Dim extWFwawi As New JTLwawiExtern.CJTLwawiExtern
                        ' Fires JTL workflow event 1 for the new order as the user in column 9. It
                        ' runs before the payment is written.
                        extWFwawi.JTL_WorkflowAuftrag(Basis.dbServer, Basis.dbName, Basis.dbUser, Basis.dbPasswort, SchnittstellenListe(0)(9), kAuftrag, 1)

                        ' A payment is written only when at least one transaction exists, and only
                        ' the first transaction's date, amount and reference are used. The key
                        ' comes from spGetAndUpdatePK, the date uses the sortable "s" format
                        ' yyyy-MM-ddTHH:mm:ss, and the comma-to-dot Replace makes an amount such
                        ' as 19,99 under a German culture read as 19.99 in SQL.
                        If DUOOrder.Payments.Transactions.Count > 0 Then
                            Dim Updatestring = "INSERT INTO dbo.tZahlung (kZahlung, cName, dDatum, fBetrag, kBestellung, kBenutzer, nAnzahlung, cHinweis, kZahlungsart, nKeinExport, cSKRManuell, cExternalTransactionId, kZahlungsabgleichUmsatz, nZuweisungstyp, nZahlungstyp, cZuweisungsinfo, nZuweisungswertung)	
                                                              VALUES (" & CInt(JTL.spGetAndUpdatePK(dbString, "tZahlung")) & ", '" & SqlText(DUOOrder.Payments.SelectedPaymentType.ToString) & "', '" & Convert.ToDateTime(DUOOrder.Payments.Transactions(0).PaymentDate).ToString("s") & "', '" & Replace(Convert.ToDecimal(DUOOrder.Payments.Transactions(0).Amount), ",", ".") & "', " & CInt(kAuftrag) & ", " & CInt(SchnittstellenListe(0)(9)) & ", 0, '" & SqlText(DUOOrder.Payments.Total) & "', " & CInt(SchnittstellenListe(0)(14)) & ", 0, '', '" & SqlText(DUOOrder.Payments.Transactions(0).TransactionReference) & "', 0, 0, 0, '', 0)"

                            dbUpdate(dbString, Updatestring)

                            ' Workflow event 10 fires only when the payment total equals the first
                            ' cart's total, so a partial payment only gets event 1.
                            If DUOOrder.Payments.Total = DUOOrder.DealerCarts(0).Total Then

                                extWFwawi.JTL_WorkflowAuftrag(Basis.dbServer, Basis.dbName, Basis.dbUser, Basis.dbPasswort, SchnittstellenListe(0)(9), kAuftrag, 10)
                            End If
                        End If


                        ' The import is recorded in the SYLADOR order table with status "Abgeholt".
                        SetOrderTableERP(Basis.dbString, ERPSystem, SchnittstellenListe(0)(3), KanalName, kAuftrag, DUOOrder.InternalOrderNumber, Date.Now(), DUOOrder.TotalNet, "MarktAuftr", "0", "Abgeholt", "0", "0", "0", DUOOrder.Customer.CustomerId, "0")

                        ' Reports the import to the tracking service with the order's net total
                        ' and the cart total.
                        HN.API.Tracking.OrderTracking(dbAbfrageEinfach(Basis.dbString, "SELECT apikey FROM dbo.SYLADOR_api"), "sylador", MarktplatzInterface, "1", DUOOrder.TotalNet, DUOOrder.DealerCarts(0).Total)

                    End If

                Next

                ' Stamps the last import time once the loop has finished. In manual mode the same
                ' update runs again at the end of the method.
                Dim strUpdateString As String = "UPDATE dbo.SYLADOR_tAbgleichConfig SET dLastImport = '" & DateTime.Now.ToString("s") & "' WHERE cSchnittstelle = '" & SqlText(MarktplatzInterface) & "' AND cSchnittstelleName = '" & SqlText(KanalName) & "'"
                dbUpdate(Basis.dbString, strUpdateString)

                ' In automatic mode, True is returned here, so the closing clear and update are
                ' not reached.
                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Bestellungen erfolgreich angelegt.")
                Else
                    Return True
                End If
            Else
                ' Only 404, 500 and 999 are mapped to messages or False. Any other non-200 code
                ' shows nothing and continues to the final update.
                If statuscode = "404" Then
                    If AbgleichType = "Manuell" Then
                        MessageBox.Show("API Fehler, bitte Support kontaktieren.")
                        Exit Function
                    Else
                        Return False
                    End If
                ElseIf statuscode = "500" Then
                    If AbgleichType = "Manuell" Then
                        MessageBox.Show("Fehler in der DUO API")
                        Exit Function
                    Else
                        Return False
                    End If
                ElseIf statuscode = "999" Then
                    If AbgleichType = "Manuell" Then
                        MessageBox.Show("Allgemeiner Fehler.")
                        Exit Function
                    Else
                        Return False
                    End If
                End If
            End If


        ElseIf MarktplatzInterface = "Mirakl" Then
            ' The Mirakl client returns a status code as text, and the fetched orders are then
            ' read from OrderGet.OrderList(0).orders.
            Dim statuscode As String = clMirakl.GetOrders(KanalName, MarktDatum)

            If statuscode = "200" Then
                For Each ExternOrder In OrderGet.OrderList(0).orders
                    ' Orders that are already shipped are skipped before any database lookup.
                    If ExternOrder.order_state = "SHIPPED" Then
                        Continue For
                    End If

                    Dim strOrderID As String = ""
                    ' Same version switch and external-number check as in the TalraVan branch,
                    ' with the prefix from column 11 plus order_id.
                    If New Version(Basis.ERPVersion) >= New Version(1, 6, 0, 0) Then
                        strOrderID = dbAbfrageEinfach(Basis.dbString, "SELECT kAuftrag FROM Verkauf.tAuftrag WHERE cExterneAuftragsnummer = '" & SqlText(SchnittstellenListe(0)(11) & ExternOrder.order_id) & "'")
                    Else
                        strOrderID = dbAbfrageEinfach(Basis.dbString, "SELECT kBestellung FROM dbo.tBestellung WHERE cInetBestellNr = '" & SqlText(SchnittstellenListe(0)(11) & ExternOrder.order_id) & "'")
                    End If

                    If strOrderID.Length > 0 Or strOrderID <> "" Then
                        Continue For
                    End If

                    ' The company's country again serves as the ship-from country for
                    ' cVersandlandISO and the tax lookups.
                    Dim Versandlandiso As String = dbAbfrageEinfach(Basis.dbString, "SELECT cLandISO FROM dbo.tFirma WHERE kFirma = '" & SqlText(SchnittstellenListe(0)(8)) & "'")

                    Dim Auftrag As New clOrderData.Order
                    'Datensatz schreiben
                    'tauftrag
                    Auftrag.cAmazonServiceLevel = ""
                    Auftrag.cAuftragsNr = JTL.spNaechsteNummer(Basis.dbString, "Auftrag", SchnittstellenListe(0)(8))
                    Auftrag.cEbayName = ""
                    Auftrag.cEbayUsername = ""
                    Auftrag.cExterneAuftragsnummer = SchnittstellenListe(0)(11) & ExternOrder.order_id
                    Auftrag.cGeburtstag = ""
                    Auftrag.cHerkunft = MarktplatzInterface
                    Auftrag.cHRNr = ""
                    Auftrag.cInet = "Y"
                    Auftrag.cKassenKunde = "N"
                    Auftrag.cKundenAuftragsnummer = ""
                    Auftrag.cKundenNr = ""
                    Auftrag.cKundenNrOrder = ""
                    Auftrag.cLAAdressZusatz = ExternOrder.customer.shipping_address.street_2
                    Auftrag.cLAAnrede = ""
                    Auftrag.cLABundesland = ""
                    Auftrag.cLAFax = ""
                    Auftrag.cLAFirma = ExternOrder.customer.shipping_address.company
                    Auftrag.cLAISO = Countries.ConvertIsoCode3to2(ExternOrder.customer.shipping_address.country_iso_code)
                    ' Country names are passed through Countries.TranslateCountryName, whereas the
                    ' TalraVan branch takes IntName directly.
                    Auftrag.cLALand = Countries.TranslateCountryName(ExternOrder.customer.shipping_address.country)
                    Auftrag.cLAMail = ExternOrder.customer_notification_email
                    Auftrag.cLAMobil = ""
                    Auftrag.cLAName = ExternOrder.customer.shipping_address.lastname
                    Auftrag.cLAOrt = ExternOrder.customer.shipping_address.city
                    Auftrag.cLAPLZ = ExternOrder.customer.shipping_address.zip_code
                    Auftrag.cLAPostID = ""
                    Auftrag.cLAStrasse = ExternOrder.customer.shipping_address.street_1
                    Auftrag.cLATel = ""
                    Auftrag.cLATitel = ""
                    Auftrag.cLAUSTID = ""
                    Auftrag.cLAVorname = ExternOrder.customer.shipping_address.firstname
                    Auftrag.cLAZusatz = ExternOrder.customer.shipping_address.company_2
                    Auftrag.cNewsletter = "N"
                    Auftrag.cRALand = Countries.TranslateCountryName(ExternOrder.customer.billing_address.country)
                    Auftrag.cRAAdressZusatz = ExternOrder.customer.billing_address.street_2
                    Auftrag.cRAAnrede = ""
                    Auftrag.cRABundesland = ""
                    Auftrag.cRAFax = ""
                    Auftrag.cRAFirma = ExternOrder.customer.billing_address.company
                    Auftrag.cRAISO = Countries.ConvertIsoCode3to2(ExternOrder.customer.billing_address.country_iso_code)
                    Auftrag.cRAMail = ExternOrder.customer_notification_email
                    Auftrag.cRAMobil = ""
                    Auftrag.cRAName = ExternOrder.customer.billing_address.lastname
                    Auftrag.cRAOrt = ExternOrder.customer.billing_address.city
                    Auftrag.cRAPLZ = ExternOrder.customer.billing_address.zip_code
                    Auftrag.cRAPostID = ""
                    Auftrag.cRAStrasse = ExternOrder.customer.billing_address.street_1
                    Auftrag.cRATel = ""
                    Auftrag.cRATitel = ""
                    Auftrag.cRAUSTID = ""
                    Auftrag.cRAVorname = ExternOrder.customer.billing_address.firstname
                    Auftrag.cRAZusatz = ExternOrder.customer.billing_address.street_2
                    Auftrag.cSperre = "N"
                    Auftrag.cUstId = ""
                    Auftrag.cWWW = ""
                    Auftrag.cWaehrung = "EUR"
                    Auftrag.dErstelltOrder = Convert.ToDateTime(ExternOrder.created_date)
                    Auftrag.fProvision = 0.0
                    Auftrag.fSkonto = 0.0
                    Auftrag.fFaktor = 1.0
                    Auftrag.fFinanzierungskosten = 0.0
                    Auftrag.fRabatt = 0.0
                    Auftrag.fZusatzGewicht = 0.0
                    Auftrag.fSkontoOrder = 0.0
                    Auftrag.fVersandlandWaehrungFaktor = 1.0
                    Auftrag.cSteuerNr = ""
                    Auftrag.cShopZahlungsmodul = ExternOrder.payment_type
                    Auftrag.cVersandlandISO = Versandlandiso
                    Auftrag.cOutboundId = ""
                    Auftrag.cVersandlandBundeslandKuerzel = ""
                    Auftrag.cVersandlandWaehrung = dbAbfrageEinfach(Basis.dbString, "SELECT cWaehrung FROM dbo.tLand where cISO = (SELECT cLandISO FROM dbo.tFirma WHere kFirma = '" & SqlText(SchnittstellenListe(0)(8)) & "')")
                    Auftrag.kBenutzer = SchnittstellenListe(0)(9)
                    Auftrag.kFarbe = Convert.ToInt32(dbAbfrageEinfach(Basis.dbString, "SELECT TOP 1 kFarbe FROM dbo.tFarbe"))
                    Auftrag.dExternesErstelldatum = Convert.ToDateTime(ExternOrder.created_date)
                    Auftrag.kKundenDrucktext = 0
                    Auftrag.kArtikelKarton = 0
                    Auftrag.kAuftragQuelle = 0
                    Auftrag.kBuyer = 0
                    Auftrag.kFirma = SchnittstellenListe(0)(8)
                    Auftrag.kFirmaHistory = dbAbfrageEinfach(Basis.dbString, "SELECT TOP(1) kFirmaHistory FROM dbo.tFirmaHistory WHERE kFirma = '" & SqlText(SchnittstellenListe(0)(8)) & "'")
                    Auftrag.kFulfillmentLieferant = 0
                    Auftrag.kKunde = 0
                    Auftrag.kKundenGruppe = SchnittstellenListe(0)(12)
                    Auftrag.kKundengruppeOrder = SchnittstellenListe(0)(12)
                    Auftrag.kKundenKategorie = 0
                    Auftrag.kLAInetAdresse = 0
                    Auftrag.kLAKunde = 0
                    Auftrag.kPlattform = 2
                    Auftrag.kRAKunde = 0
                    Auftrag.kShop = SchnittstellenListe(0)(3)
                    Auftrag.kRueckhaltegrund = 0
                    Auftrag.kRAInetAdresse = 0
                    Auftrag.kShopauftrag = 0
                    Auftrag.kSprache = SchnittstellenListe(0)(13)
                    ' The order language is chosen from the billing country. Its two-letter code
                    ' is lowercased to match tSpracheUsed.cISO2, so "FR" is looked up as "fr";
                    ' kSprache itself still comes from column 13.
                    Auftrag.kSpracheOrder = dbAbfrageEinfach(Basis.dbString, "SELECT kSprache FROM dbo.tSpracheUsed WHERE cISO2 = '" & SqlText(Countries.ConvertIsoCode3to2(ExternOrder.customer.billing_address.country_iso_code).ToLower) & "'")
                    Auftrag.kVersandArt = SchnittstellenListe(0)(7)
                    Auftrag.kVorgangsstatus = 0
                    Auftrag.kWarenlager = 0
                    Auftrag.kZahlungsart = SchnittstellenListe(0)(14)
                    Auftrag.kZahlungsartOrder = SchnittstellenListe(0)(14)
                    Auftrag.nArchiv = 0
                    Auftrag.nAuftragQuelleAktion = 0
                    Auftrag.nAuftragStatus = 0
                    Auftrag.nBeschreibung = 0
                    Auftrag.nDebitorennr = 0
                    Auftrag.nDebitorennrOrder = 0
                    Auftrag.nHatUpload = 0
                    Auftrag.nIstExterneRechnung = 0
                    Auftrag.nIstReadOnly = 0
                    Auftrag.nKomplettAusgeliefert = 0
                    Auftrag.nKreditlimit = 0
                    Auftrag.nLAStandard = 1
                    Auftrag.nLATyp = 0
                    Auftrag.nRATyp = 1
                    Auftrag.nRAStandard = 1
                    Auftrag.nReserviert = 1
                    Auftrag.nLieferPrioritaet = 0
                    Auftrag.nType = 1
                    Auftrag.nMahnrhythmus = 0
                    Auftrag.nMahnstopp = 0
                    Auftrag.nMaxLiefertage = 0
                    Auftrag.nPremiumVersand = 0
                    Auftrag.nSkontoInTagen = 0
                    Auftrag.nSkontoTage = 0
                    Auftrag.nSteuereinstellung = 0
                    Auftrag.nStorno = 0
                    Auftrag.nVertreter = 0
                    Auftrag.nZahlungsziel = 0
                    Auftrag.nZahlungszielTage = 0

                    clOrderData.AddOrderList(Auftrag)
                    Dim kAuftrag As String = JTLCreateOrder(Basis.dbString)

                    ' The staged order is cleared either way. With an empty or 0 key the order is
                    ' left out of this run.
                    If clOrderData.OrderListe IsNot Nothing Then clOrderData.OrderListe.Clear()
                    If kAuftrag = "" OrElse kAuftrag = "0" Then Continue For

                    For Each ExternOrderPos In ExternOrder.order_lines
                        ' Same tax-class choice as for TalraVan: the article's class by SKU, or
                        ' the default class if the SKU is not found.
                        Dim defaultSteuerklasseID = dbAbfrageEinfach(Basis.dbString, "SELECT kSteuerklasse FROM dbo.tArtikel WHERE cArtNr = '" & SqlText(ExternOrderPos.offer_sku) & "'")
                        If defaultSteuerklasseID = "" Then
                            defaultSteuerklasseID = dbAbfrageEinfach(Basis.dbString, "SELECT kSteuerklasse FROM dbo.tSteuerklasse WHERE nStandard = 1")
                        End If

                        ' Looks up the VAT rate for this company, the two countries and the tax
                        ' class. SQL Convert(int, ...) truncates it, so 19.00 becomes 19 and 7.7
                        ' becomes 7.
                        Dim defaultSteuersatzID = dbAbfrageEinfach(Basis.dbString, "SELECT Convert(int,fSteuersatz) FROM Steuern.vSteuerdaten WHERE cVersandlandIso = '" & SqlText(Versandlandiso) & "'
                        AND cZiellandIso = '" & SqlText(Countries.ConvertIsoCode3to2(ExternOrder.customer.shipping_address.country_iso_code)) & "'
                        AND kSteuerklasse = '" & SqlText(defaultSteuerklasseID) & "'
                        AND kFirma = '" & SqlText(SchnittstellenListe(0)(8)) & "' AND nSteuertyp = 0")

                        Dim defaultSteuerzoneID = dbAbfrageEinfach(Basis.dbString, "SELECT kSteuerzone FROM Steuern.vSteuerdaten WHERE cVersandlandIso = '" & SqlText(Versandlandiso) & "'
                        AND cZiellandIso = '" & SqlText(Countries.ConvertIsoCode3to2(ExternOrder.customer.shipping_address.country_iso_code)) & "'
                        AND kSteuerklasse = '" & SqlText(defaultSteuerklasseID) & "'
                        AND kFirma = '" & SqlText(SchnittstellenListe(0)(8)) & "' AND nSteuertyp = 0")

                        ' Same name rule as for TalraVan: column 16, when not DBNull and not
                        ' False, swaps the marketplace title for the ERP article name.
                        Dim ArtikelName = ExternOrderPos.product_title

                        If IsDBNull(SchnittstellenListe(0)(16)) = False Then
                            If SchnittstellenListe(0)(16) <> False Then
                                ArtikelName = dbAbfrageEinfach(Basis.dbString, "SELECT cName FROM dbo.tArtikelBeschreibung WHERE kSprache = (SELECT kSprache FROM dbo.tSpracheUsed WHERE nStandard = 1) AND kArtikel = (SELECT kArtikel FROM dbo.tArtikel WHERE cArtNr = '" & SqlText(ExternOrderPos.offer_sku) & "')")
                            Else
                                ArtikelName = ExternOrderPos.product_title
                            End If
                        End If

                        ' The unit price is treated as gross and converted to net with the
                        ' looked-up rate. The line's quantity and the type-1 goods position are
                        ' used.
                        JTLCreateOrderPos(kAuftrag, ExternOrderPos.offer_sku, ArtikelName, Brutto2NettoCalc(ExternOrderPos.price_unit, defaultSteuersatzID.Replace(",", ".")), defaultSteuersatzID, ExternOrderPos.quantity, 1, defaultSteuerzoneID)

                        ' A shipping position is added only for lines with a positive shipping
                        ' price. It is named after the channel's shipping method in column 7 and
                        ' taxed at the line's rate.
                        If Convert.ToDouble(ExternOrderPos.shipping_price) > 0 Then
                            JTLCreateOrderPos(kAuftrag, "", dbAbfrageEinfach(Basis.dbString, "SELECT cName FROM dbo.tVersandart WHERE kVersandart = '" & SqlText(SchnittstellenListe(0)(7)) & "'"), Convert.ToDecimal(Brutto2NettoCalc(ExternOrderPos.shipping_price, defaultSteuersatzID)), defaultSteuersatzID, 1, 2, defaultSteuerzoneID)

                        End If

                    Next

                    ' Recalculates the order only after all lines and their shipping positions
                    ' exist.
                    JTL.spAuftragEckdatenBerechnen(Basis.dbString, kAuftrag)
                    Dim extWFwawi As New JTLwawiExtern.CJTLwawiExtern
                    extWFwawi.JTL_WorkflowAuftrag(Basis.dbServer, Basis.dbName, Basis.dbUser, Basis.dbPasswort, SchnittstellenListe(0)(9), kAuftrag, 1)

                    ' Every imported Mirakl order gets a payment row, dated now, for the full
                    ' total_price. cHinweis holds the payment workflow and there is no external
                    ' transaction id.
                    Dim Updatestring As String = "INSERT INTO dbo.tZahlung (kZahlung, cName, dDatum, fBetrag, kBestellung, kBenutzer, nAnzahlung, cHinweis, kZahlungsart, nKeinExport, cSKRManuell, cExternalTransactionId, kZahlungsabgleichUmsatz, nZuweisungstyp, nZahlungstyp, cZuweisungsinfo, nZuweisungswertung)	
                                                              VALUES (" & CInt(JTL.spGetAndUpdatePK(dbString, "tZahlung")) & ", '" & SqlText(ExternOrder.payment_type) & "', '" & Date.Now.ToString("s") & "', '" & Replace(Convert.ToDecimal(ExternOrder.total_price), ",", ".") & "', " & CInt(kAuftrag) & ", " & CInt(SchnittstellenListe(0)(9)) & ", 0, '" & SqlText(ExternOrder.payment_workflow) & "', " & CInt(SchnittstellenListe(0)(14)) & ", 0, '', '', 0, 0, 0, '', 0)"

                    dbUpdate(dbString, Updatestring)

                    ' Unlike the TalraVan branch, event 10 fires for every imported Mirakl order
                    ' without comparing totals.
                    extWFwawi.JTL_WorkflowAuftrag(Basis.dbServer, Basis.dbName, Basis.dbUser, Basis.dbPasswort, SchnittstellenListe(0)(9), kAuftrag, 10)

                    HN.API.Tracking.OrderTracking(dbAbfrageEinfach(Basis.dbString, "SELECT apikey FROM dbo.SYLADOR_api"), "sylador", MarktplatzInterface, "1", ExternOrder.total_price, ExternOrder.total_price)

                    ' Records the import in the SYLADOR order table with status "Abgeholt", the
                    ' plain order_id without the prefix, and the customer id.
                    SetOrderTableERP(Basis.dbString, ERPSystem, SchnittstellenListe(0)(3), KanalName, kAuftrag, ExternOrder.order_id, Date.Now(), ExternOrder.total_price, "MarktAuftr", "0", "Abgeholt", "0", "0", "0", ExternOrder.customer.customer_id, "0")
                Next

                ' Stamps the last import time after the loop. In manual mode the same stamp is
                ' written again at the end of the method.
                Dim strUpdateString As String = "UPDATE dbo.SYLADOR_tAbgleichConfig SET dLastImport = '" & DateTime.Now.ToString("s") & "' WHERE cSchnittstelle = '" & SqlText(MarktplatzInterface) & "' AND cSchnittstelleName = '" & SqlText(KanalName) & "'"
                dbUpdate(Basis.dbString, strUpdateString)

                If AbgleichType = "Manuell" Then
                    MessageBox.Show("Bestellungen erfolgreich angelegt.")
                Else
                    Return True
                End If
            Else
                ' Same status mapping as in the TalraVan branch: only 404, 500 and 999 produce a
                ' message or False.
                If statuscode = "404" Then
                    If AbgleichType = "Manuell" Then
                        MessageBox.Show("API Fehler, bitte Support kontaktieren.")
                        Exit Function
                    Else
                        Return False
                    End If
                ElseIf statuscode = "500" Then
                    If AbgleichType = "Manuell" Then
                        MessageBox.Show("Fehler in der DUO API")
                        Exit Function
                    Else
                        Return False
                    End If
                ElseIf statuscode = "999" Then
                    If AbgleichType = "Manuell" Then
                        MessageBox.Show("Allgemeiner Fehler.")
                        Exit Function
                    Else
                        Return False
                    End If
                End If
            End If
        End If

        ' This clears the class's own OrderListe. The clOrderData list was already emptied after
        ' each order.
        If OrderListe IsNot Nothing Then OrderListe.Clear()

        ' Reached after a manual success, after an unmapped status code, and for an unknown
        ' interface name. It always stamps dLastImport for this interface and channel name.
        Dim sqlstring = "UPDATE dbo.SYLADOR_tAbgleichConfig SET dLastImport = '" & DateTime.Now.ToString("s") & "' WHERE cSchnittstelle = '" & SqlText(MarktplatzInterface) & "' AND cSchnittstelleName = '" & SqlText(KanalName) & "'"

        dbUpdate(Basis.dbString, sqlstring)
    End Function

    ''' <summary>
    ''' Appends one result entry and creates the list on first use. Duplicates are kept, so each
    ''' call adds one more message and one more log line.
    ''' </summary>
    Public Shared Function AddOrderFeedback(ByVal Feedback As OrderFeedback)
        If OrderFeedbackList Is Nothing Then OrderFeedbackList = New List(Of OrderFeedback)

        OrderFeedbackList.Add(Feedback)
    End Function

    ''' <summary>
    ''' Appends one order and creates the list on first use, in the same way as AddOrderFeedback.
    ''' </summary>
    Public Shared Function AddOrderList(ByVal Bestellung As Order)
        If OrderListe Is Nothing Then OrderListe = New List(Of Order)

        OrderListe.Add(Bestellung)
    End Function

    ''' <summary>
    ''' Writes each feedback entry to dbLogging under OrderInternalID, then writes one order-table
    ''' row built from all entries. The external number and status come from the last entry, and the
    ''' sync flags are "1" if any entry had a tracking ID. For example, entries (status "OK", no
    ''' tracking) then (status "Error", tracking "T1") give status "Error", the second entry's
    ''' number, and both flags "1".
    ''' </summary>
    Public Shared Function SetLoggings(ByVal ERPSystem As String, ByVal KanalName As String, ByVal OrderInternalID As String)
        Dim OrderExternID As String = ""
        Dim ERPOrderStatus As String = ""
        ' The flags start at "0" and can only be switched to "1", so one entry with tracking is
        ' enough to set them.
        Dim Bestellsync As String = "0"
        Dim Versandsync As String = "0"

        For Each Feedback In OrderFeedbackList
            dbLogging(Basis.dbString, Feedback.modul, Feedback.status, OrderInternalID, Feedback.message)

            OrderExternID = Feedback.ordernumberExtern
            ERPOrderStatus = Feedback.status
            ' Only the exact text "Error" is kept as the status; every other status is stored as
            ' "Gesendet".
            If Feedback.status = "Error" Then
                ERPOrderStatus = Feedback.status
            Else
                ERPOrderStatus = "Gesendet"
            End If

            ' VB string comparison treats Nothing as "", so an entry whose TrackingID was never
            ' set counts as having no tracking.
            If Feedback.TrackingID <> "" Then
                Bestellsync = "1"
                Versandsync = "1"
            End If
        Next

        ' The row is written with shop 0, amount 0 and type "LieferBest", and the current time as
        ' its date.
        SetOrderTableERP(Basis.dbString, ERPSystem, 0, KanalName, OrderInternalID, OrderExternID, Date.Now(), 0, "LieferBest", "0", ERPOrderStatus, "0", Bestellsync, "0", "", Versandsync)
    End Function

    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal. Nothing and DBNull become "", other
    ''' values go through CStr, and each ' is doubled, so O'Brien becomes O''Brien and the Integer 5
    ''' becomes "5".
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        Return CStr(Value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' One result reported during a dropshipper call. modul, status and message go to the log;
    ''' ordernumberExtern and TrackingID feed the order table and the tracking booking; statusCode
    ''' appears only in failure messages.
    ''' </summary>
    Public Class OrderFeedback
        Public Property modul As String
        Public Property ordernumberExtern As String
        Public Property status As String
        Public Property message As String
        Public Property statusCode As String
        Public Property TrackingID As String
    End Class

    ''' <summary>
    ''' Order record held in this class's OrderListe through AddOrderList.
    ''' </summary>
    Public Class Order
        Public Property ExterenBestellnummer As String
        Public Property OrderDate As String
        Public Property SummeBrutto As String
        Public Property OrderType As String
        Public Property Status As String

    End Class
End Class
