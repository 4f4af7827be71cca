' P1 to P9: the JTL database library's jobs against the SQL Server stand-in.
Public Class PelmeRaJobs
    Implements IClassFixture(Of Datenbank)

    Private ReadOnly db As Datenbank
    Private ReadOnly cs As String

    Public Sub New(ByVal db As Datenbank)
        Me.db = db
        cs = db.Verbindung
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row as text, which is "" for no row or NULL (see
    ''' PelmeRaBasis).
    ''' </summary>
    Private Function Wert(ByVal sql As String) As String
        Return pelmeRa.Basis.dbAbfrageEinfach(cs, sql)
    End Function

    ''' <summary>The same login on a port where no server listens.</summary>
    Private Function OhneServer() As String
        Return cs.Replace("127.0.0.1," & db.Server.Port & ";", "127.0.0.1,1;")
    End Function

    <Fact>
    Public Sub P1_spBestellungAnlegen_legtBestellungAnUndGibtDenSchluessel()
        ' JTL takes the procedure name, the connection and then name/value pairs. The decimal
        ' 4.95D must come back exactly, with no rounding.
        Dim k As Integer = CInt(JTL("spBestellungAnlegen", cs, "kKunde", 7, "cBestellNr", "B-1", "cInetBestellnr", "EXT-1", "kShop", 3, "fVersandBruttoPreis", 4.95D))
        Assert.True(k > 0)
        Assert.Equal("EXT-1", Wert("SELECT cInetBestellNr FROM dbo.tBestellung WHERE kBestellung = " & k))
        Assert.Equal(4.95D, CDec(Wert("SELECT fVersandBruttoPreis FROM dbo.tBestellung WHERE kBestellung = " & k)))
        ' The Ab15 variant gets only two fields. The assertion shows the customer key is still
        ' stored.
        Dim k15 As Integer = CInt(JTL("spBestellungAnlegenAb15", cs, "kKunde", 8, "cBestellNr", "B-2"))
        Assert.Equal("8", Wert("SELECT kKunde FROM dbo.tBestellung WHERE kBestellung = " & k15))
        pelmeRa.JTL.spBestellungLöschen(cs, k)
        Assert.Equal("0", Wert("SELECT COUNT(*) FROM dbo.tBestellung WHERE kBestellung = " & k))
    End Sub

    <Fact>
    Public Sub P1_BestellungAnlegen_uebernimmtRueckhaltegrundUndDaten()
        ' Each versioned variant must store kRueckhalteGrund and dBezahlt. The VB date literal is
        ' written month/day, so it matches the yyyy-mm-dd text passed in.
        For Each name In {"spBestellungAnlegenAb11", "spBestellungAnlegenAb12", "spBestellungAnlegenAb13", "spBestellungAnlegenAb15"}
            Dim k As Integer = CInt(JTL(name, cs, "kRueckhalteGrund", 4, "dBezahlt", "2026-12-01"))
            Assert.Equal("4", Wert("SELECT kRueckhalteGrund FROM dbo.tBestellung WHERE kBestellung = " & k))
            Assert.Equal(#12/1/2026#, CDate(Wert("SELECT dBezahlt FROM dbo.tBestellung WHERE kBestellung = " & k)))
        Next
        Dim kAlt As Integer = CInt(JTL("spBestellungAnlegen", cs, "dVersandt", "2026-12-02"))
        Assert.Equal(#12/2/2026#, CDate(Wert("SELECT dVersandt FROM dbo.tBestellung WHERE kBestellung = " & kAlt)))
    End Sub

    <Fact>
    Public Sub P1_P2_gebenDieVerbindungAuchNachEinemFehlerZurueck()
        ' With Max Pool Size=1 there is a single pooled connection. If a failing call kept it, the
        ' next call would wait for the pool and fail after the 3-second timeout. Both Replace
        ' calls need those exact substrings in cs.
        Dim eine As String = cs.Replace("Pooling=false", "Max Pool Size=1").Replace("Connect Timeout=10", "Connect Timeout=3")
        For Each name In {"spBestellungAnlegen", "spBestellungAnlegenAb12", "spBestellungAnlegenAb13", "spBestellungAnlegenAb15"}
            ' nZahlungsziel 300 is expected to make the call throw. The successful call on the
            ' next line then proves the one connection was given back.
            Assert.ThrowsAny(Of Exception)(Function() JTL(name, eine, "nZahlungsziel", 300))
            Assert.True(CInt(JTL(name, eine, "kKunde", 3)) > 0)
        Next
        ' The same check for the position procedure, with an nType that makes it throw.
        Assert.ThrowsAny(Of Exception)(Function() JTL("spBestellposAnlegen", eine, "nType", 300))
        Assert.True(CInt(JTL("spBestellposAnlegen", eine, "kBestellung", 3)) > 0)
    End Sub

    <Fact>
    Public Sub P1_AuftragAb18_mitAdresseUndPositionenErgibtEckdaten()
        Dim kAuftrag As Integer = CInt(JTL("BestellungAnlegenAb18", cs, "kKunde", 5, "cAuftragsNr", "AU-1", "cExterneAuftragsnummer", "TV-9", "cWaehrung", "EUR", "fFaktor", 1D))
        Assert.Equal("TV-9", Wert("SELECT cExterneAuftragsnummer FROM Verkauf.tAuftrag WHERE kAuftrag = " & kAuftrag))
        JTL("VerkaufAdresseAnlegen", cs, "kAuftrag", kAuftrag, "kKunde", 5, "cName", "Muster", "cOrt", "Berlin", "nTyp", 1)
        Assert.Equal("Berlin", Wert("SELECT cOrt FROM Verkauf.tAuftragAdresse WHERE kAuftrag = " & kAuftrag & " AND nTyp = 1"))
        ' Two positions are added: 2 × 10 = 20 net for the article and 1 × 5 = 5 for the shipping
        ' line with nType 2.
        JTL("BestellpositionAnlegen", cs, "kAuftrag", kAuftrag, "cArtNr", "A1", "fAnzahl", 2D, "fVkNetto", 10D, "fMwSt", 19D)
        JTL("BestellpositionAnlegen", cs, "kAuftrag", kAuftrag, "cName", "Versand", "fAnzahl", 1D, "fVkNetto", 5D, "fMwSt", 19D, "nType", 2)
        pelmeRa.JTL.spAuftragEckdatenBerechnen(cs, kAuftrag)
        ' The totals are 20 + 5 = 25 net, and with 19 % tax 25 × 1.19 = 29.75 gross. The expected
        ' numbers depend on spAuftragEckdatenBerechnen running after both positions exist.
        Assert.Equal(25D, CDec(Wert("SELECT fWertNetto FROM Verkauf.tAuftragEckdaten WHERE kAuftrag = " & kAuftrag)))
        Assert.Equal(29.75D, CDec(Wert("SELECT fWertBrutto FROM Verkauf.tAuftragEckdaten WHERE kAuftrag = " & kAuftrag)))
    End Sub

    <Fact>
    Public Sub P1_P2_AuftragAb18UndPositionMitKommaAlsDezimaltrenner()
        ' de-DE writes decimals with a comma. The values 1.5, 2.5 and 9.99 must still be stored
        ' unchanged, and Finally restores the thread's culture even when an assertion fails.
        Dim kultur = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim kAuftrag As Integer = CInt(JTL("BestellungAnlegenAb18", cs, "kKunde", 9, "fFaktor", 1.5D))
            Assert.Equal(1.5D, CDec(Wert("SELECT fFaktor FROM Verkauf.tAuftrag WHERE kAuftrag = " & kAuftrag)))
            JTL("BestellpositionAnlegen", cs, "kAuftrag", kAuftrag, "fAnzahl", 1D)
            ' Wert returns the key as text, so it is converted with CInt before it is passed back
            ' into the procedure.
            Dim kAP As String = Wert("SELECT kAuftragPosition FROM Verkauf.tAuftragPosition WHERE kAuftrag = " & kAuftrag)
            JTL("BestellpositionAendern", cs, "kAuftragPosition", CInt(kAP), "fAnzahl", 2.5D, "fVkNetto", 9.99D)
            Assert.Equal(2.5D, CDec(Wert("SELECT fAnzahl FROM Verkauf.tAuftragPosition WHERE kAuftragPosition = " & kAP)))
            Assert.Equal(9.99D, CDec(Wert("SELECT fVkNetto FROM Verkauf.tAuftragPosition WHERE kAuftragPosition = " & kAP)))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = kultur
        End Try
    End Sub

    <Fact>
    Public Sub P2_Bestellpositionen_anlegenAendernLoeschen()
        Dim kPos As Integer = CInt(JTL("spBestellposAnlegen", cs, "kBestellung", 50, "cArtNr", "A1", "nAnzahl", 3D, "fVKNetto", 4.5D))
        Assert.Equal("3", Wert("SELECT nAnzahl FROM dbo.tbestellpos WHERE kBestellPos = " & kPos))
        JTL("spBestellposAendern", cs, "kBestellpos", kPos, "kBestellung", 50, "cArtNr", "A2", "nAnzahl", 5D)
        Assert.Equal("A2", Wert("SELECT cArtNr FROM dbo.tbestellpos WHERE kBestellPos = " & kPos))
        JTL("spBestellposLoeschen", cs, "kBestellpos", kPos)
        Assert.Equal("0", Wert("SELECT COUNT(*) FROM dbo.tbestellpos WHERE kBestellPos = " & kPos))

        Dim kAuftrag As Integer = CInt(JTL("BestellungAnlegenAb18", cs, "kKunde", 6))
        JTL("BestellpositionAnlegen", cs, "kAuftrag", kAuftrag, "cArtNr", "B1", "fAnzahl", 1D)
        Dim kAP As String = Wert("SELECT kAuftragPosition FROM Verkauf.tAuftragPosition WHERE kAuftrag = " & kAuftrag)
        JTL("BestellpositionAendern", cs, "kAuftragPosition", CInt(kAP), "cArtNr", "B2", "fAnzahl", 4D)
        Assert.Equal("B2", Wert("SELECT cArtNr FROM Verkauf.tAuftragPosition WHERE kAuftragPosition = " & kAP))
        ' The newer delete takes both the position key and the order key. The count checks that no
        ' position of the order remains.
        JTL("BestellpositionLoeschen", cs, "kAuftragPosition", CInt(kAP), "kAuftrag", kAuftrag)
        Assert.Equal("0", Wert("SELECT COUNT(*) FROM Verkauf.tAuftragPosition WHERE kAuftrag = " & kAuftrag))
    End Sub

    <Fact>
    Public Sub P3_KundenAnlegenAendernUndPruefen()
        ' Four customer insert variants are used, and each must return a key whose row carries the
        ' given cKundenNr.
        Dim k16 As Integer = CInt(JTL("spkundeInsertAb16", cs, "cKundenNr", "K-16", "cFirma", "Erste GmbH", "cName", "Erst", "cEMail", "a@example.org", "kKundenGruppe", 1, "kSprache", 1))
        Assert.Equal("K-16", Wert("SELECT cKundenNr FROM dbo.tkunde WHERE kKunde = " & k16))
        Dim k15 As Integer = CInt(JTL("spkundeInsertAb15370", cs, "cKundenNr", "K-15", "cFirma", "Zweite GmbH"))
        Dim kc As Integer = CInt(JTL("spkundeInsertCompat", cs, "cKundenNr", "K-C", "nDrittland", 1))
        Dim kalt As Integer = CInt(JTL("spkundeInsert", cs, "cKundenNr", "K-ALT", "cFirma", "Dritte GmbH"))
        Assert.Equal({"K-15", "K-C", "K-ALT"}, {k15, kc, kalt}.Select(Function(k) Wert("SELECT cKundenNr FROM dbo.tkunde WHERE kKunde = " & k)).ToArray())
        Assert.Equal("1", Wert("SELECT nDrittland FROM dbo.tkunde WHERE kKunde = " & kc))
        ' The update returns the customer key on success. kFirma and cKundenNr must be stored
        ' (296, 297), but the cSperre 'Y' passed here must not be (298).
        Assert.Equal(k16, CInt(JTL("spKundeUpdate", cs, "kKunde", k16, "kFirma", 1, "cKundenNr", "K-16B", "cSperre", "Y")))
        Assert.Equal(0, CInt(JTL("spKundeUpdate", OhneServer(), "kKunde", k16)))
        Assert.Equal("1", Wert("SELECT kFirma FROM dbo.tkunde WHERE kKunde = " & k16))
        Assert.Equal("K-16B", Wert("SELECT cKundenNr FROM dbo.tkunde WHERE kKunde = " & k16))
        Assert.NotEqual("Y", Wert("SELECT cSperre FROM dbo.tkunde WHERE kKunde = " & k16))
        ' KundePruefen gives "1" for a known company name and "0" for an unknown one, with the
        ' other four arguments empty.
        Assert.Equal("1", pelmeRa.Tools.KundePruefen(cs, "Erste GmbH", "", "", "", ""))
        Assert.Equal("0", pelmeRa.Tools.KundePruefen(cs, "Unbekannt AG", "", "", "", ""))
    End Sub

    <Fact>
    Public Sub P4_spZahlungErstellen_buchtDenBetragMitCent()
        JTL("spZahlungErstellen", cs, "cName", "Vorkasse", "fBetrag", 12.34D, "kBestellung", 77, "kZahlungsart", 1, "nZahlungstyp", 1)
        Assert.Equal(12.34D, CDec(Wert("SELECT fBetrag FROM dbo.tZahlung WHERE kBestellung = 77")))
        Assert.ThrowsAny(Of Exception)(Function() JTL("spZahlungErstellen", OhneServer(), "cName", "Vorkasse", "kBestellung", 78))
    End Sub

    <Fact>
    Public Sub P5_NummernUndSchluesselZaehlenWeiter()
        ' Two calls in a row must give consecutive numbers. They are compared as Long, so the text
        ' format of the number does not matter.
        Dim erste As String = CStr(pelmeRa.JTL.spNaechsteNummer(cs, "Auftrag", 1))
        Dim zweite As String = CStr(pelmeRa.JTL.spNaechsteNummer(cs, "Auftrag", 1))
        Assert.Equal(CLng(erste) + 1, CLng(zweite))
        ' spGetAndUpdatePK returns the current key and moves it on, and tpk reads the next one.
        ' For example, if pk is 40, tpk must return "41".
        Dim pk As Integer = CInt(pelmeRa.JTL.spGetAndUpdatePK(cs, "tBestellung"))
        Assert.Equal(CStr(pk + 1), pelmeRa.Basis.tpk(cs, "tBestellung"))
    End Sub

    <Fact>
    Public Sub P6_AttributAnlegenUndAmAuftragSetzen()
        ' The attribute is found afterwards only by its name, hn_test, in tAttributSprache.
        pelmeRa.JTL.spAddAttribut(cs, "", "hn_test", "sylador", "Test", 0, 1, 0, 0, "a" & vbCrLf & "b", 0)
        Dim kAttribut As String = Wert("SELECT kAttribut FROM dbo.tAttributSprache WHERE cName = 'hn_test'")
        Assert.NotEqual("", kAttribut)
        ' Setting the attribute on order 900 must return a true value. The stored value is then
        ' read through the join of the attribute and its language row.
        Assert.True(CBool(pelmeRa.JTL.ServiceAuftragAttributSetzen(cs, 900, CInt(kAttribut))))
        Assert.Equal("1", Wert("SELECT tAAS.nWertInt FROM Verkauf.tAuftragAttribut AS tAA JOIN Verkauf.tAuftragAttributSprache AS tAAS ON tAAS.kAuftragAttribut = tAA.kAuftragAttribut WHERE tAA.kAuftrag = 900"))
    End Sub

    <Fact>
    Public Sub P7_LieferantenbestellungBekommtDenNeuenStatus()
        ' A supplier order is inserted with status 600 so that the change to 650 can be seen.
        pelmeRa.Basis.dbUpdate(cs, "INSERT INTO dbo.tLieferantenBestellung (kLieferantenBestellung, nStatus) VALUES (31, 600)")
        pelmeRa.JTL.spLieferantenBestellungStatusAendern(cs, 31, 650)
        Assert.Equal("650", Wert("SELECT nStatus FROM dbo.tLieferantenBestellung WHERE kLieferantenBestellung = 31"))
    End Sub

    <Fact>
    Public Sub P8_ShopAnlegenUndVersion()
        ' tpk before the insert is the key the new shop must get, and afterwards it must be one
        ' higher. The apostrophe in the name checks that quoting is kept in the stored text.
        Dim vorher As String = pelmeRa.Basis.tpk(cs, "tShop")
        Dim kShop As String = CStr(pelmeRa.JTL.ShopAnlegen(cs, "O'Neil Shop", "1"))
        Assert.Equal(vorher, kShop)
        Assert.Equal("O'Neil Shop", Wert("SELECT cName FROM dbo.tShop WHERE kShop = " & kShop))
        Assert.Equal(CStr(CInt(kShop) + 1), pelmeRa.Basis.tpk(cs, "tShop"))
        ' getJTLdbVersion must return the same text as cVersion in tVersion.
        Assert.Equal(Wert("SELECT cVersion FROM dbo.tVersion"), CStr(pelmeRa.JTL.getJTLdbVersion(cs)))
    End Sub

End Class
