''' <summary>
''' Writes orders from clOrderData.OrderListe into the ERP database, together with their customers,
''' addresses and positions. For each order, JTLCreateOrder finds or creates the customer, creates
''' the order with the variant that matches the shared ERPVersion string, and then runs
''' spAuftragEckdatenBerechnen on it. JTLCreateOrderPos adds one line to an existing order key, and
''' it too branches on ERPVersion. Below version 1.6 the code writes address rows into the dbo
''' tables before the order is created. From 1.6 on it writes through the Verkauf schema and
''' attaches the addresses after the order exists. All SQL is built by concatenation, and SqlText
''' escapes the text fields.
''' </summary>
Class modJTLOrders

    ''' <summary>
    ''' Orders are processed in list order, and only the kAuftrag of the last order is returned, as
    ''' an untyped Object. An empty list returns 0. A last order that fails returns 0 even when
    ''' earlier orders were created.
    ''' </summary>
    Public Shared Function JTLCreateOrder(ByVal dbString As String)
        Dim nEntwicklerversion As String = ERPVersion.Replace(".", "")
        ' Declared outside the loop and set to 0 for each order, so an order whose creation
        ' fails keeps 0, skips the steps after creation and is returned as 0.
        Dim kAuftrag As Integer

        ' A caught failure ends only the current order through Continue For, and the loop moves on
        ' to the next one.
        For Each Order As clOrderData.Order In clOrderData.OrderListe
            kAuftrag = 0
            ' An existing customer is matched only by the billing e-mail on an address with nTyp =
            ' 1. No match, or no e-mail, leads to a new customer and a new customer number.
            Dim kKunde As String = If(Order.cRAMail = "", "", pelmeRa.Basis.dbAbfrageEinfach(Basis.dbString, "SELECT kKunde FROM dbo.tAdresse WHERE cMail = '" & SqlText(Order.cRAMail) & "' AND nTyp = 1"))
            ' This holds the customer key used by every later insert. The printed customer number
            ' is kept in cKundenNr.
            Dim nKundenNr As Integer = 0
            Dim cKundenNr As String
            ' This branch runs only when the e-mail lookup returned no key. A found key goes to
            ' the Else branch, which reuses that customer and makes no workflow call.
            If kKunde = "" Or kKunde.Length <= 0 Then
                ' The customer number is drawn from the company's "Kunde" series before any branch
                ' runs, and each branch stores it with the new customer.
                cKundenNr = pelmeRa.JTL.spNaechsteNummer(Basis.dbString, "Kunde", Order.kFirma)
                Dim sql As String = ""
                ' From 1.6 on the version is compared as a version, so 1.10 counts above 1.6. Below
                ' it the version strings are compared as text, character by character. "1600"
                ' sorts above "15370" because '6' > '5', so the branch order decides which
                ' procedure runs, and the first matching branch wins.
                If nEntwicklerversion <= "10118" Then
                    ' In this version range the customer row is written directly. The key comes
                    ' from spGetAndUpdatePK first, and then one INSERT fills every column with
                    ' fixed defaults, such as cAktiv 'Y', cHaendler 'N' and today's date as
                    ' yyyy-MM-dd in dErstellt.
                    Using DBConn As New SqlClient.SqlConnection(Basis.dbString)
                        DBConn.Open()
                        nKundenNr = pelmeRa.JTL.spGetAndUpdatePK(Basis.dbString, "tKunde")
                        sql = "INSERT INTO dbo.tkunde (kKunde, kInetKunde, kKundenKategorie, cKundenNr, cFirma, cAnrede, cTitel, cVorname, cName, " &
                                      "cStrasse, cPLZ, cOrt, cLand, cTel, cFax, cEMail, cAnmerkung, dErstellt, cAktiv, cMobil, cHaendler, fRabatt, cUSTID, " &
                                      " cNewsletter, cZusatz, cZHaenden, cEbayName, kBuyer, cAdressZusatz, cGeburtstag, cWWW, cSperre, cPostID, " &
                                      "kKundenGruppe, nDrittland, nZahlungsziel, kSprache, cISO, cBundesland, cHerkunft, cKassenKunde, cStatus, " &
                                      "cHRNr, kZahlungsart, nDebitorennr, cSteuerNr, nKreditlimit, kKundenDrucktext, nMahnstopp, nMahnrhytmus) " &
                                    "Values ( '" & nKundenNr & "', '0', '0', '" & cKundenNr & "', '" & SqlText(Order.cRAFirma) & "', '" & SqlText(Order.cRAAnrede) & "', '" & SqlText(Order.cRATitel) & "', '" & SqlText(Order.cRAVorname) & "', '" & SqlText(Order.cRAName) & "', " &
                                                "'" & SqlText(Order.cRAStrasse) & "', '" & SqlText(Order.cRAPLZ) & "', '" & SqlText(Order.cRAOrt) & "', '" & SqlText(Order.cRALand) & "', '" & SqlText(Order.cRATel) & "', '" & SqlText(Order.cRAFax) & "', '" & SqlText(Order.cRAMail) & "', '', '" & Date.Now.ToString("yyyy-MM-dd") & "', 'Y', '" & SqlText(Order.cRAMobil) & "', 'N', '0', '" & SqlText(Order.cRAUSTID) & "', " &
                                                " 'N', '" & SqlText(Order.cRAZusatz) & "', '', '', '0', '" & SqlText(Order.cRAAdressZusatz) & "', '', '', 'N', '" & SqlText(Order.cRAPostID) & "', '" & Order.kKundenGruppe & "', '0', '0', '" & Order.kSprache & "', '" & SqlText(Order.cRAISO) & "', '" & SqlText(Order.cRABundesland) & "', '" & SqlText(Order.cHerkunft) & "', 'N', '', '" & SqlText(Order.cHRNr) & "', '" & Order.kZahlungsart & "', '0', '', '0', '', '0', '0')"
                        ' The INSERT runs on the connection opened here, while the key above came
                        ' from a separate call that takes only the connection string.
                        Dim C As New SqlClient.SqlCommand(sql, DBConn)
                        Dim rowsAffected As Integer = C.ExecuteNonQuery
                        DBConn.Close()
                    End Using
                ElseIf New Version(ERPVersion) >= New Version(1, 6, 0, 0) Then
                    ' The stored-procedure branches return the new customer key directly. The 1.6,
                    ' 15370 and 1400 calls pass the same argument list and differ only in the
                    ' procedure they reach.
                    nKundenNr = pelmeRa.JTL.spkundeInsertAb16(Basis.dbString, 1, 0, 0, cKundenNr, Order.cRAFirma, Order.cRAAnrede, Order.cRATitel, Order.cRAVorname, Order.cRAName, Order.cRAStrasse, Order.cRAPLZ, Order.cRAOrt, Order.cRALand, Order.cRATel, Order.cRAFax, Order.cRAMail, Order.cRAMobil, 0, Order.cRAUSTID, "N", Order.cRAZusatz, "", 0, Order.cRAAdressZusatz, "", "", "N", Order.cRAPostID, Order.kKundenGruppe, 0, 0, Order.kSprache, Order.cRAISO, Order.cRABundesland, Order.cHerkunft, Order.cHRNr, Order.kZahlungsart, 0, "", 0, 0, 0, 0, Order.kFirma, 0.0, 0, 0, 0)
                ElseIf nEntwicklerversion >= "15370" Then
                    nKundenNr = pelmeRa.JTL.spkundeInsertAb15370(Basis.dbString, 1, 0, 0, cKundenNr, Order.cRAFirma, Order.cRAAnrede, Order.cRATitel, Order.cRAVorname, Order.cRAName, Order.cRAStrasse, Order.cRAPLZ, Order.cRAOrt, Order.cRALand, Order.cRATel, Order.cRAFax, Order.cRAMail, Order.cRAMobil, 0, Order.cRAUSTID, "N", Order.cRAZusatz, "", 0, Order.cRAAdressZusatz, "", "", "N", Order.cRAPostID, Order.kKundenGruppe, 0, 0, Order.kSprache, Order.cRAISO, Order.cRABundesland, Order.cHerkunft, Order.cHRNr, Order.kZahlungsart, 0, "", 0, 0, 0, 0, Order.kFirma, 0.0, 0, 0, 0)
                ElseIf nEntwicklerversion >= "1400" Then
                    nKundenNr = pelmeRa.JTL.spkundeInsertCompat(Basis.dbString, 1, 0, 0, cKundenNr, Order.cRAFirma, Order.cRAAnrede, Order.cRATitel, Order.cRAVorname, Order.cRAName, Order.cRAStrasse, Order.cRAPLZ, Order.cRAOrt, Order.cRALand, Order.cRATel, Order.cRAFax, Order.cRAMail, Order.cRAMobil, 0, Order.cRAUSTID, "N", Order.cRAZusatz, "", 0, Order.cRAAdressZusatz, "", "", "N", Order.cRAPostID, Order.kKundenGruppe, 0, 0, Order.kSprache, Order.cRAISO, Order.cRABundesland, Order.cHerkunft, Order.cHRNr, Order.kZahlungsart, 0, "", 0, 0, 0, 0, Order.kFirma, 0.0, 0, 0, 0)
                ElseIf nEntwicklerversion >= "1100" Then
                    ' This is the same direct INSERT as the first branch. The column lists differ
                    ' only in the last name, nMahnrhythmus here and nMahnrhytmus there, so the two
                    ' statements are not interchangeable.
                    Using DBConn As New SqlClient.SqlConnection(Basis.dbString)
                        DBConn.Open()
                        nKundenNr = pelmeRa.JTL.spGetAndUpdatePK(Basis.dbString, "tKunde")
                        sql = "INSERT INTO dbo.tkunde (kKunde, kInetKunde, kKundenKategorie, cKundenNr, cFirma, cAnrede, cTitel, cVorname, cName, " &
                                     "cStrasse, cPLZ, cOrt, cLand, cTel, cFax, cEMail, cAnmerkung, dErstellt, cAktiv, cMobil, cHaendler, fRabatt, cUSTID, " &
                                     " cNewsletter, cZusatz, cZHaenden, cEbayName, kBuyer, cAdressZusatz, cGeburtstag, cWWW, cSperre, cPostID, " &
                                     "kKundenGruppe, nDrittland, nZahlungsziel, kSprache, cISO, cBundesland, cHerkunft, cKassenKunde, cStatus, " &
                                     "cHRNr, kZahlungsart, nDebitorennr, cSteuerNr, nKreditlimit, kKundenDrucktext, nMahnstopp, nMahnrhythmus) " &
                                 "Values ( '" & nKundenNr & "', '0', '0', '" & cKundenNr & "', '" & SqlText(Order.cRAFirma) & "', '" & SqlText(Order.cRAAnrede) & "', '" & SqlText(Order.cRATitel) & "', '" & SqlText(Order.cRAVorname) & "', '" & SqlText(Order.cRAName) & "', " &
                                             "'" & SqlText(Order.cRAStrasse) & "', '" & SqlText(Order.cRAPLZ) & "', '" & SqlText(Order.cRAOrt) & "', '" & SqlText(Order.cRALand) & "', '" & SqlText(Order.cRATel) & "', '" & SqlText(Order.cRAFax) & "', '" & SqlText(Order.cRAMail) & "', '', '" & Date.Now.ToString("yyyy-MM-dd") & "', 'Y', '" & SqlText(Order.cRAMobil) & "', 'N', '0', '" & SqlText(Order.cRAUSTID) & "', " &
                                             " 'N', '" & SqlText(Order.cRAZusatz) & "', '', '', '0', '" & SqlText(Order.cRAAdressZusatz) & "', '', '', 'N', '" & SqlText(Order.cRAPostID) & "', '" & Order.kKundenGruppe & "', '0', '0', '" & Order.kSprache & "', '" & SqlText(Order.cRAISO) & "', '" & SqlText(Order.cRABundesland) & "', '" & SqlText(Order.cHerkunft) & "', 'N', '', '" & SqlText(Order.cHRNr) & "', '" & Order.kZahlungsart & "', '0', '', '0', '', '0', '0')"
                        Dim C As New SqlClient.SqlCommand(sql, DBConn)
                        Dim rowsAffected As Integer = C.ExecuteNonQuery
                        DBConn.Close()
                    End Using
                End If

                ' This runs only for a newly created customer, after its key exists. It passes the
                ' server, database and login values, the order's user and the new customer key to
                ' the external workflow call.
                Dim conn As New JTLwawiExtern.CJTLwawiExtern
                conn.JTL_WorkflowKunde(dbServer, dbName, dbUser, dbPasswort, Order.kBenutzer, nKundenNr, 1)
            Else
                ' An existing customer keeps its key. Its customer number is read back from tKunde
                ' so the later address and order inserts can carry it.
                nKundenNr = CInt(kKunde)
                cKundenNr = pelmeRa.Basis.dbAbfrageEinfach(Basis.dbString, "SELECT cKundenNr FROM dbo.tKunde WHERE kKunde = '" & nKundenNr & "'")
            End If

            ' Below 1.6, each order gets its own new billing and delivery rows, even for an
            ' existing customer. Their keys go to the order procedure, so the order points to
            ' exactly these rows.
            If New Version(ERPVersion) < New Version(1, 6, 0, 0) Then
                Dim nRechnungsadresse As Integer = pelmeRa.JTL.spGetAndUpdatePK(Basis.dbString, "trechnungsadresse")
                Dim nLieferadresse As Integer


                Using DBConn As New SqlClient.SqlConnection(Basis.dbString)
                    DBConn.Open()

                    ' The billing row copies the RA fields and the customer number, and cZHaenden
                    ' is left empty.
                    Dim sql = "INSERT INTO dbo.trechnungsadresse (kRechnungsAdresse, kKunde, cFirma, cAnrede, cTitel, cVorname, cName, cStrasse, " &
                                                     "cPLZ, cOrt, cLand, cTel, cZusatz, cAdressZusatz, cPostID, cMobil, cMail, cFax, cBundesland, cISO, cKundenNr, cZHaenden) " &
                    "VALUES('" & nRechnungsadresse & "', '" & nKundenNr & "', '" & SqlText(Order.cRAFirma) & "', '" & SqlText(Order.cRAAnrede) & "', '" & SqlText(Order.cRATitel) & "', '" & SqlText(Order.cRAVorname) & "', '" & SqlText(Order.cRAName) & "', '" & SqlText(Order.cRAStrasse) & "', " &
                    "'" & SqlText(Order.cRAPLZ) & "', '" & SqlText(Order.cRAOrt) & "', '" & SqlText(Order.cRALand) & "', '" & SqlText(Order.cRATel) & "', '" & SqlText(Order.cRAZusatz) & "', '" & SqlText(Order.cRAAdressZusatz) & "', '" & SqlText(Order.cRAPostID) & "', '" & SqlText(Order.cRAMobil) & "', '" & SqlText(Order.cRAMail) & "', '" & SqlText(Order.cRAFax) & "', '" & SqlText(Order.cRABundesland) & "', '" & SqlText(Order.cRAISO) & "', '" & cKundenNr & "', '')"
                    Dim C As New SqlClient.SqlCommand(sql, DBConn)
                    ' A failing insert skips the order, so no order points to a missing billing
                    ' address; it is returned as 0.
                    Try
                        Dim rowsAffected As Integer = C.ExecuteNonQuery

                    Catch ex As Exception
                        ' Continue For leaves the Using block, which still disposes DBConn, so
                        ' skipping Close does not leave the connection open.
                        Continue For
                    End Try
                    DBConn.Close()
                End Using

                ' The delivery key is drawn only after the billing insert has succeeded.
                nLieferadresse = pelmeRa.JTL.spGetAndUpdatePK(Basis.dbString, "tlieferadresse")

                Using DBConn As New SqlClient.SqlConnection(Basis.dbString)
                    DBConn.Open()
                    ' This row is filled from the LA fields, which can differ from the billing
                    ' fields.
                    Dim sql = "INSERT INTO dbo.tlieferadresse (kLieferAdresse,kKunde,cFirma,cAnrede,cTitel,cVorname,cName,cStrasse,cPLZ,cOrt,cLand,cTel,cZusatz,cAdressZusatz,cPostID,cMobil,cMail,cFax,cBundesland,cISO) " &
                "VALUES('" & nLieferadresse & "', '" & nKundenNr & "','" & SqlText(Order.cLAFirma) & "', '" & SqlText(Order.cLAAnrede) & "', '" & SqlText(Order.cLATitel) & "', '" & SqlText(Order.cLAVorname) & "', '" & SqlText(Order.cLAName) & "', '" & SqlText(Order.cLAStrasse) & "', '" & SqlText(Order.cLAPLZ) & "', '" & SqlText(Order.cLAOrt) & "', '" & SqlText(Order.cLALand) & "', '" & SqlText(Order.cLATel) & "', '" & SqlText(Order.cLAZusatz) & "', '" & SqlText(Order.cLAAdressZusatz) & "', '" & SqlText(Order.cLAPostID) & "', '" & SqlText(Order.cLAMobil) & "', '" & SqlText(Order.cLAMail) & "', '" & SqlText(Order.cLAFax) & "', '" & SqlText(Order.cLABundesland) & "', '" & SqlText(Order.cLAISO) & "')"
                    Dim C As New SqlClient.SqlCommand(sql, DBConn)
                    ' A failing insert skips the order, as for the billing address.
                    Try

                        Dim rowsAffected As Integer = C.ExecuteNonQuery
                    Catch ex As Exception
                        Continue For
                    End Try
                    DBConn.Close()
                End Using

                ' This is the company's own country code. It selects the company's VAT ID below,
                ' and both are passed to the 1300 and 1500 variants.
                Dim Land As String = pelmeRa.Basis.dbAbfrageEinfach(Basis.dbString, "SELECT cLandISO FROM dbo.tFirma WHERE kFirma = '" & Order.kFirma & "'")
                Dim cWaehrung As String = pelmeRa.Basis.dbAbfrageEinfach(Basis.dbString, "SELECT cWaehrung FROM dbo.tland WHERE cISO = '" & Land & "'")
                Dim cUSTID As String = pelmeRa.Basis.dbAbfrageEinfach(Basis.dbString, "SELECT cUStId FROM dbo.tFirmaUStIdNr WHERE kFirma = '" & Order.kFirma & "' AND cLandISO = '" & Land & "'")
                ' The next number from the "Auftrag" series is the order number of each creation
                ' call below; the external order number goes in cInetBestellnr.
                Dim cAuftragsNr As String = pelmeRa.JTL.spNaechsteNummer(Basis.dbString, "Auftrag", Order.kFirma)

                ' An exception here is written to the console, and the loop goes on with the next
                ' order.
                Try
                    ' Worked examples of the text comparison: "1.5.37" gives "15370", which is not
                    ' <= "10118" but is >= "1500" because '3' > '0', so spBestellungAnlegenAb15
                    ' runs. "1.2.5" gives "125", which first matches ">= "1200"" and so runs the
                    ' Ab12 variant. Every variant receives today's date at midnight, the currency
                    ' "EUR", the external order number and the two address keys inserted above.
                    If nEntwicklerversion <= "10118" Then
                        kAuftrag = pelmeRa.JTL.spBestellungAnlegen(Basis.dbString, 1, Order.kBenutzer, 0, 0, nKundenNr, cAuftragsNr, "B", "", CDate(Date.Now.ToString("yyyy-MM-dd")), 0, Order.kVersandArt, 0, 0, 0, "", Nothing, "", "N", "N", Nothing, 0, "", "EUR", 1, Order.kShop, Order.kFirma, 0, 1, 1, 0, Nothing, Nothing, Order.cExterneAuftragsnummer, Order.kZahlungsartOrder, nLieferadresse, nRechnungsadresse, 0, 0, "", Nothing, Nothing, "", "", 0, Order.kFarbe, 0, "", 0, 0, 0, 0, Nothing, 0, 0, "", 0)
                    ElseIf nEntwicklerversion >= "1500" Then
                        kAuftrag = pelmeRa.JTL.spBestellungAnlegenAb15(Basis.dbString, 1, Order.kBenutzer, 0, 0, nKundenNr, cAuftragsNr, "B", "", CDate(Date.Now.ToString("yyyy-MM-dd")), 0, Order.kVersandArt, 0, 0, 0, "", Nothing, "", "N", "N", Nothing, 0, "", "EUR", 1, Order.kShop, Order.kFirma, 0, 1, 1, 0, Nothing, Nothing, Order.cExterneAuftragsnummer, Order.kZahlungsartOrder, nLieferadresse, nRechnungsadresse, 0, 0, "", Nothing, Nothing, "", "", 0, Order.kFarbe, 0, "", 0, 0, 0, 0, Nothing, 0, 0, "", 0, 0, 0, 0, "", "", "", "", "", "", 0, Land, cUSTID)
                    ElseIf nEntwicklerversion >= "1300" Then
                        kAuftrag = pelmeRa.JTL.spBestellungAnlegenAb13(Basis.dbString, 1, Order.kBenutzer, 0, 0, nKundenNr, cAuftragsNr, "B", "", CDate(Date.Now.ToString("yyyy-MM-dd")), 0, Order.kVersandArt, 0, 0, 0, "", Nothing, "", "N", "N", Nothing, 0, "", "EUR", 1, Order.kShop, Order.kFirma, 0, 1, 1, 0, Nothing, Nothing, Order.cExterneAuftragsnummer, Order.kZahlungsartOrder, nLieferadresse, nRechnungsadresse, 0, 0, "", Nothing, Nothing, "", "", 0, Order.kFarbe, 0, "", 0, 0, 0, 0, Nothing, 0, 0, "", 0, 0, 0, 0, "", "", "", "", "", "", 0, Land, cUSTID)
                    ElseIf nEntwicklerversion >= "1200" Then
                        ' The Ab12 call ends with a shorter tail than Ab13 and Ab15 and gets
                        ' neither Land nor cUSTID. Ab11 stops earlier still.
                        kAuftrag = pelmeRa.JTL.spBestellungAnlegenAb12(Basis.dbString, 1, Order.kBenutzer, 0, 0, nKundenNr, cAuftragsNr, "B", "", CDate(Date.Now.ToString("yyyy-MM-dd")), 0, Order.kVersandArt, 0, 0, 0, "", Nothing, "", "N", "N", Nothing, 0, "", "EUR", 1, Order.kShop, Order.kFirma, 0, 1, 1, 0, Nothing, Nothing, Order.cExterneAuftragsnummer, Order.kZahlungsartOrder, nLieferadresse, nRechnungsadresse, 0, 0, "", Nothing, Nothing, "", "", 0, Order.kFarbe, 0, "", 0, 0, 0, 0, Nothing, 0, 0, "", 0, 0, "", 0, "")
                    ElseIf nEntwicklerversion >= "1100" Then
                        kAuftrag = pelmeRa.JTL.spBestellungAnlegenAb11(Basis.dbString, 1, Order.kBenutzer, 0, 0, nKundenNr, cAuftragsNr, "B", "", CDate(Date.Now.ToString("yyyy-MM-dd")), 0, Order.kVersandArt, 0, 0, 0, "", Nothing, "", "N", "N", Nothing, 0, "", "EUR", 1, Order.kShop, Order.kFirma, 0, 1, 1, 0, Nothing, Nothing, Order.cExterneAuftragsnummer, Order.kZahlungsartOrder, nLieferadresse, nRechnungsadresse, 0, 0, "", Nothing, Nothing, "", "", 0, Order.kFarbe, 0, "", 0, 0, 0, 0, Nothing, 0, 0, "", 0, 0)
                    End If
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                End Try
                If kAuftrag = 0 Then Continue For

            End If

            ' From 1.6 on, no address rows are written before the order. The order is created
            ' first, and its addresses are then attached through kAuftrag.
            If New Version(ERPVersion) >= New Version(1, 6, 0, 0) Then
                ' These are fixed starting values for the creation call, and none of them changes
                ' before the call.
                Dim kShopauftrag As Integer = 0
                Dim nSkontoTage As Integer = 0
                Dim kVorgangsstatus As Integer = 0
                Dim nStorno As Integer = 0
                Dim nKomplettAusgeliefert As Integer = 0
                Dim nPending As Decimal = 0

                ' This takes the highest tFirmaHistory key for the company and passes it to the
                ' creation call as the company reference.
                Dim kFirmaHistory As Integer = Convert.ToInt32(pelmeRa.Basis.dbAbfrageEinfach(Basis.dbString, "SELECT TOP 1 kFirmaHistory FROM dbo.tFirmaHistory WHERE kFirma = '" & Order.kFirma & " ' ORDER BY kFirmaHistory DESC"))
                ' This is the same country lookup as in the pre-1.6 path. The country's currency
                ' and that currency's tWaehrung factor, matched through cEAMapping, follow.
                Dim cVersandlandISO As String = pelmeRa.Basis.dbAbfrageEinfach(Basis.dbString, "Select cLandISO FROM dbo.tFirma WHERE kFirma = '" & Order.kFirma & "'")

                Dim cVersandlandWaehrung As String = pelmeRa.Basis.dbAbfrageEinfach(Basis.dbString, "SELECT cWaehrung FROM dbo.tland WHERE cISO = '" & cVersandlandISO & "'")
                ' The factor is read as a Double and stored as a Decimal. The order's own currency
                ' is passed separately with a fixed factor of 1.0.
                Dim fVersandlandWaehrungFaktor As Decimal = Convert.ToDouble(pelmeRa.Basis.dbAbfrageEinfach(Basis.dbString, "SELECT fFaktor FROM dbo.tWaehrung WHERE cEAMapping = '" & cVersandlandWaehrung & "'"))
                ' The document number uses the same "Auftrag" series as the pre-1.6 path and is
                ' drawn before the order is created.
                Dim cVerkaufsbelegnummer As String = pelmeRa.JTL.spNaechsteNummer(Basis.dbString, "Auftrag", Order.kFirma)

                ' An exception here is written to the console. With no order created, the address
                ' and total steps below are skipped.
                Try
                    ' These are checked from newest to oldest, because a version at or above 1.8
                    ' also passes the 1.7 and 1.6 tests. The 1600 variant takes two trailing
                    ' zeros where the others take nPending.
                    If New Version(ERPVersion) >= New Version(1, 8, 0, 0) Then
                        ' The Ab18 and Ab17 calls pass identical arguments, including the order's
                        ' currency, platform, language, payment term, customer group and external
                        ' creation date.
                        kAuftrag = pelmeRa.JTL.BestellungAnlegenAb18(Basis.dbString, Order.kBenutzer, Convert.ToInt32(nKundenNr), cVerkaufsbelegnummer, 1, kShopauftrag, 0, "N", Order.cWaehrung, Convert.ToDecimal(1.0), Order.kShop, kFirmaHistory, Order.kPlattform, Order.kSpracheOrder, Order.cExterneAuftragsnummer, 0, "", "", 0, Convert.ToDecimal(0.0), cVersandlandISO, "", cVersandlandWaehrung, fVersandlandWaehrungFaktor, Order.kVersandArt, Order.nZahlungsziel, "", "", Convert.ToDecimal(0.0), nSkontoTage, kVorgangsstatus, nStorno, nKomplettAusgeliefert, 0, 0, 0, Order.kZahlungsartOrder, 0, 0, 0, 0, "", 0, Order.cUstId, 0, 0, 0, 0, "", "", Order.dExternesErstelldatum.Value, Order.kFarbe, Convert.ToDecimal(0.0), 0, 0, 0, cKundenNr, Order.kKundengruppeOrder, Date.Now.ToString("yyyy-MM-dd HH: mm:ss"), "", Order.cRAUSTID, nPending)
                    ElseIf New Version(ERPVersion) >= New Version(1, 7, 0, 0) Then
                        kAuftrag = pelmeRa.JTL.BestellungAnlegenAb17(Basis.dbString, Order.kBenutzer, Convert.ToInt32(nKundenNr), cVerkaufsbelegnummer, 1, kShopauftrag, 0, "N", Order.cWaehrung, Convert.ToDecimal(1.0), Order.kShop, kFirmaHistory, Order.kPlattform, Order.kSpracheOrder, Order.cExterneAuftragsnummer, 0, "", "", 0, Convert.ToDecimal(0.0), cVersandlandISO, "", cVersandlandWaehrung, fVersandlandWaehrungFaktor, Order.kVersandArt, Order.nZahlungsziel, "", "", Convert.ToDecimal(0.0), nSkontoTage, kVorgangsstatus, nStorno, nKomplettAusgeliefert, 0, 0, 0, Order.kZahlungsartOrder, 0, 0, 0, 0, "", 0, Order.cUstId, 0, 0, 0, 0, "", "", Order.dExternesErstelldatum.Value, Order.kFarbe, Convert.ToDecimal(0.0), 0, 0, 0, cKundenNr, Order.kKundengruppeOrder, Date.Now.ToString("yyyy-MM-dd HH: mm:ss"), "", Order.cRAUSTID, nPending)
                    ElseIf New Version(ERPVersion) >= New Version(1, 6, 0, 0) Then
                        kAuftrag = pelmeRa.JTL.BestellungAnlegenAb16(Basis.dbString, Order.kBenutzer, Convert.ToInt32(nKundenNr), cVerkaufsbelegnummer, 1, kShopauftrag, 0, "N", Order.cWaehrung, Convert.ToDecimal(1.0), Order.kShop, kFirmaHistory, Order.kPlattform, Order.kSpracheOrder, Order.cExterneAuftragsnummer, 0, "", "", 0, Convert.ToDecimal(0.0), cVersandlandISO, "", cVersandlandWaehrung, fVersandlandWaehrungFaktor, Order.kVersandArt, Order.nZahlungsziel, "", "", Convert.ToDecimal(0.0), nSkontoTage, kVorgangsstatus, nStorno, nKomplettAusgeliefert, 0, 0, 0, Order.kZahlungsartOrder, 0, 0, 0, 0, "", 0, Order.cUstId, 0, 0, 0, 0, "", "", Order.dExternesErstelldatum.Value, Order.kFarbe, Convert.ToDecimal(0.0), 0, 0, 0, cKundenNr, Order.kKundengruppeOrder, Date.Now.ToString("yyyy-MM-dd HH: mm:ss"), "", Order.cRAUSTID, 0, 0)
                    End If
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                End Try
                If kAuftrag = 0 Then Continue For

                ' This must run after the order is created, because it needs kAuftrag. The
                ' delivery and billing calls differ only in their source fields and the
                ' second-to-last argument, 0 here and 1 below.
                pelmeRa.JTL.VerkaufAdresseAnlegen(Basis.dbString, kAuftrag, nKundenNr, Order.cLAFirma, Order.cLAAnrede, Order.cLATitel, Order.cLAVorname, Order.cLAName, Order.cLAStrasse, Order.cLAPLZ, Order.cLAOrt, Order.cLALand, Order.cLATel, Order.cLAZusatz, Order.cLAAdressZusatz, Order.cLAPostID, Order.cLAMobil, Order.cLAMail, Order.cLAFax, Order.cLABundesland, Order.cLAISO, 0, 0)
                ' The billing address attached to the order is taken from the RA fields.
                pelmeRa.JTL.VerkaufAdresseAnlegen(Basis.dbString, kAuftrag, nKundenNr, Order.cRAFirma, Order.cRAAnrede, Order.cRATitel, Order.cRAVorname, Order.cRAName, Order.cRAStrasse, Order.cRAPLZ, Order.cRAOrt, Order.cRALand, Order.cRATel, Order.cRAZusatz, Order.cRAAdressZusatz, Order.cRAPostID, Order.cRAMobil, Order.cRAMail, Order.cRAFax, Order.cRABundesland, Order.cRAISO, 1, 0)
            End If

            ' This is reached only with a non-zero kAuftrag in either version path, because every
            ' failure above ends in Continue For, so it runs once per created order.
            pelmeRa.JTL.spAuftragEckdatenBerechnen(Basis.dbString, kAuftrag)

        Next

        ' Only the key of the last order leaves the method, and the keys of earlier orders are not
        ' kept here.
        Return kAuftrag
    End Function
    ''' <summary>
    ''' Adds one position to the order whose key is kBestellung. Below 1.6 the position is written
    ''' through spBestellposAnlegen, and from 1.6 on through BestellpositionAnlegen, which also
    ''' expands bill-of-materials components. The passed nType and fSteuersatz can be replaced
    ''' before use.
    ''' </summary>
    Public Shared Function JTLCreateOrderPos(kBestellung As String, cArtNr As String, cArtikelBeschreibung As String, fVKNetto As Decimal, fSteuersatz As Integer, nAnzahl As Decimal, nType As Integer, kSteuerzone As String)
        ' This lookup runs before cArtNr is checked, so it also runs for an empty article number,
        ' and its result is then replaced by "0".
        Dim kArtikel As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kArtikel FROM dbo.tArtikel WHERE cArtNr = '" & SqlText(cArtNr) & "'")
        ' The passed nType is always replaced: 1 when cArtNr names a known article, 0 when cArtNr
        ' is set but unknown, and 2 when it is empty. Types 0 and 2 use the article key "0".
        If cArtNr <> "" Then
            nType = 0
            If kArtikel <> "" Then
                nType = 1
            Else
                nType = 0
                kArtikel = "0"
            End If
        Else
            nType = 2
            kArtikel = "0"
        End If

        Dim kSteuerklasse As String = ""
        Dim kStSchl As Integer
        Dim fEKNetto As String = ""

        ' Only a known article supplies its own tax class and purchase price. The other types take
        ' the tax class marked nStandard = 1 and a purchase price of 0.00. In both cases kStSchl
        ' is the tax key for that class in the given zone.
        If nType = 1 Then
            kSteuerklasse = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kSteuerklasse FROM dbo.tArtikel WHERE kArtikel = '" & kArtikel & "'")
            kStSchl = Convert.ToInt32(pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kStSchl FROM dbo.tSteuersatz WHERE kSteuerzone = '" & SqlText(kSteuerzone) & "' AND kSteuerklasse = '" & kSteuerklasse & "'"))
            fEKNetto = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT fEKNetto FROM dbo.tArtikel WHERE kArtikel = '" & kArtikel & "'")
        Else
            kSteuerklasse = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kSteuerklasse FROM dbo.tSteuerklasse WHERE nStandard = '1'")
            kStSchl = Convert.ToInt32(pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kStSchl FROM dbo.tSteuersatz WHERE kSteuerzone = '" & SqlText(kSteuerzone) & "' AND kSteuerklasse = '" & kSteuerklasse & "'"))
            fEKNetto = "0.00"
        End If
        ' In the old schema the customer comes from dbo.tBestellung. A standard billing address
        ' outside "DE" that has a VAT ID sets the rate to 0. A missing address also counts as not
        ' "DE", but the VAT ID check then finds nothing, so the rate stays.
        If New Version(ERPVersion) < New Version(1, 6, 0, 0) Then
            Dim kKunde As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kKunde FROM dbo.tBestellung WHERE kBestellung = '" & SqlText(kBestellung) & "'")
            If pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cISO FROM dbo.tAdresse WHERE kKunde = '" & kKunde & "' AND nStandard = 1 AND nTyp = 1") <> "DE" Then
                If pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cUSTID IS NULL THEN '' ELSE cUSTID END FROM dbo.tAdresse WHERE kKunde = '" & kKunde & "' AND nStandard = 1 AND nTyp = 1") <> "" Then
                    fSteuersatz = "0"
                End If
            End If
            ' Gross = net × (1 + rate / 100). Because '/' yields a Double, an Integer rate of 19
            ' gives 0.19 rather than 0. For a net of 10 at rate 19 the gross is 11.9, and at rate
            ' 0 it equals the net. The result is kept as text.
            Dim fVKBrutto As String = fVKNetto * ((fSteuersatz / 100) + 1)
            ' The old procedure receives the article key as Int64, the gross and net unit prices,
            ' the rate, the quantity, the type and the purchase price.
            pelmeRa.JTL.spBestellposAnlegen(dbString, Convert.ToInt64(kArtikel), kBestellung, fVKBrutto, fSteuersatz, nAnzahl, 0, cArtikelBeschreibung, fVKNetto, cArtNr, nType, "", 0, Nothing, 0, 0, fEKNetto, Nothing, Nothing, Nothing, 0, 0, 0)

        Else
            ' The new position sorts after the order's highest existing nSort. nSort is text, but
            ' += 1 adds numerically, so "5" becomes 6. An order with no positions starts at 1.
            Dim nSort As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT TOP 1 nSort FROM Verkauf.tAuftragPosition WHERE kAuftrag = '" & SqlText(kBestellung) & "' ORDER BY nSort DESC")
            If nSort <> "" Then
                nSort += 1
            Else
                nSort = 1
            End If
            ' In the new schema the customer comes from Verkauf.tAuftrag. The zero-rate rule and
            ' the gross price below repeat the old-schema steps.
            Dim kKunde As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kKunde FROM Verkauf.tAuftrag WHERE kAuftrag = '" & SqlText(kBestellung) & "'")
            If pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT cISO FROM dbo.tAdresse WHERE kKunde = '" & kKunde & "' AND nStandard = 1 AND nTyp = 1") <> "DE" Then
                If pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT CASE WHEN cUSTID IS NULL THEN '' ELSE cUSTID END FROM dbo.tAdresse WHERE kKunde = '" & kKunde & "' AND nStandard = 1 AND nTyp = 1") <> "" Then
                    fSteuersatz = "0"
                End If
            End If
            Dim fVKBrutto As String = fVKNetto * ((fSteuersatz / 100) + 1)
            ' A bill-of-materials key above 0 makes this position a head with component positions.
            ' A missing value becomes "0", which adds no components.
            Dim kStueckliste As String = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kStueckliste FROM dbo.tArtikel WHERE kArtikel = '" & kArtikel & "'")
            If kStueckliste = "" Then
                kStueckliste = "0"
            End If
            ' This returns the new position key. The last two totals are the unit prices times the
            ' quantity, so a net of 10, a gross of 11.9 and a quantity of 3 give 30 and 35.7.
            Dim kAuftragPosition As String = pelmeRa.JTL.BestellpositionAnlegen(dbString, Convert.ToInt64(kArtikel), Convert.ToInt64(kBestellung), cArtNr, 0, cArtikelBeschreibung, "", nAnzahl, Convert.ToDecimal(fEKNetto), fVKNetto, 0.0, fSteuersatz, Convert.ToInt32(nSort), cArtikelBeschreibung, CInt(kSteuerklasse), nType, "", 0, 0, 0, 0, 0, 0, 1, kStSchl, fVKNetto * nAnzahl, Convert.ToDecimal(fVKBrutto) * nAnzahl, "")
            If CInt(kStueckliste) > 0 Then
                ' The head position points kAuftragStueckliste at its own key, and each component
                ' below passes that same key in its creation call.
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE Verkauf.tAuftragPosition SET kAuftragStueckliste = '" & kAuftragPosition & "' WHERE kAuftragPosition = '" & kAuftragPosition & "'")

                Dim Stuecklistearray As New ArrayList
                ' Rows are read by column position. Stueckliste(1) is the component article key
                ' and Stueckliste(2) its quantity per head unit, so 3 heads with 2 per head order
                ' 6 pieces.
                Stuecklistearray = pelmeRa.Basis.dbArrayList(dbString, "SELECT * FROM dbo.tStueckliste WHERE kStueckliste = '" & kStueckliste & "'")
                For Each Stueckliste In Stuecklistearray
                    Dim cSteuersatz As String = ""
                    Dim kStSchlStueckliste As Integer
                    If nType = 1 Then
                        ' The component's tax class is read from its own article and, together
                        ' with the zone, gives its tax key.
                        cSteuersatz = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kSteuerklasse FROM dbo.tArtikel WHERE kArtikel = '" & Stueckliste(1) & "'")
                        kStSchlStueckliste = Convert.ToInt32(pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kStSchl FROM dbo.tSteuersatz WHERE kSteuerzone = '" & SqlText(kSteuerzone) & "' AND kSteuerklasse = '" & cSteuersatz & "'"))

                    Else
                        kSteuerklasse = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kSteuerklasse FROM dbo.tSteuerklasse WHERE nStandard = '1'")
                        kStSchl = Convert.ToInt32(pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kStSchl FROM dbo.tSteuersatz WHERE kSteuerzone = '" & SqlText(kSteuerzone) & "' AND kSteuerklasse = '" & cSteuersatz & "'"))

                    End If
                    ' Each component takes the next sort value after the head, so a head at 4 with
                    ' two components places them at 5 and 6.
                    nSort += 1
                    Dim tArtikelBeschreibung As New ArrayList
                    ' This fetches the component's article number and its name for kShop = 0, and
                    ' only the first returned row is used.
                    tArtikelBeschreibung = pelmeRa.Basis.dbArrayList(dbString, "SELECT tArtikel.cArtNr, tArtikelBeschreibung.cName FROM dbo.tArtikel 
                                                                             LEFT JOIN dbo.tArtikelBeschreibung ON tArtikelBeschreibung.kArtikel = tArtikel.kArtikel
                                                                             WHERE tArtikelBeschreibung.kShop = 0 AND tArtikel.kArtikel = '" & Stueckliste(1) & "'")
                    ' Components are written with type 1, zero prices and zero totals, and they
                    ' carry the head's kAuftragPosition.
                    pelmeRa.JTL.BestellpositionAnlegen(dbString, Convert.ToInt64(Stueckliste(1)), Convert.ToInt64(kBestellung), tArtikelBeschreibung(0)(0), 0, tArtikelBeschreibung(0)(1), "", nAnzahl * Stueckliste(2), 0.0, 0.0, 0.0, 0.0, Convert.ToInt32(nSort), tArtikelBeschreibung(0)(1), CInt(cSteuersatz), 1, "", 0, 0, 0, 0, CInt(kAuftragPosition), 0, 1, kStSchlStueckliste, Decimal.Zero, Decimal.Zero, "")
                Next
            End If
        End If
        ' Every path returns Nothing, so callers get no position key.
        Return Nothing
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside a quoted SQL literal: it's becomes
    ''' it''s. Nothing is returned unchanged, and '&amp;' joins Nothing as empty text.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        Return value.Replace("'", "''")
    End Function

End Class
