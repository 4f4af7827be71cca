' JTL-Wawi's stored procedures that the code calls, as a plain stand-in: each does the table
' work its callers expect on the SQLite database and returns what they read.
Public Class Prozeduren

    ''' <summary>Column order of Kunde.spKundeInsert's @Daten (the newer type has no nDrittland).</summary>
    Private Shared ReadOnly KundeSpalten As String() = ("kInternalId kInetKunde kKundenKategorie cKundenNr cFirma cAnrede cTitel cVorname cName cStrasse cPLZ cOrt cLand cTel cFax cEMail dErstellt cMobil fRabatt cUSTID cNewsletter cZusatz cEbayName kBuyer cAdressZusatz cGeburtstag cWWW cSperre cPostID kKundenGruppe nDrittland nZahlungsziel kSprache cISO cBundesland cHerkunft cKassenKunde cHRNr kZahlungsart nDebitorennr cSteuerNr nKreditlimit kKundenDrucktext nMahnstopp nMahnrhythmus kFirma fProvision nVertreter fSkonto nSkontoInTagen").Split(" "c)
    ''' <summary>Column order of Kunde.spKundeUpdate's @Daten after kKunde: each value with its xFlag.</summary>
    Private Shared ReadOnly KundeUpdateSpalten As String() = ("kInetKunde kKundenKategorie cKundenNr dErstellt fRabatt cNewsletter cEbayName kBuyer cGeburtstag cWWW cSperre kKundenGruppe nDrittland nZahlungsziel kSprache cHerkunft cKassenKunde cHRNr kZahlungsart nDebitorennr cSteuerNr nKreditlimit kKundenDrucktext nMahnstopp nMahnrhythmus kFirma fProvision nVertreter fSkonto nSkontoInTagen").Split(" "c)
    ''' <summary>Column order of Zahlungsabgleich.spZahlungErstellen's @type.</summary>
    Private Shared ReadOnly ZahlungSpalten As String() = ("cName dDatum fBetrag kBestellung kBenutzer nAnzahlung cHinweis kZahlungsart nKeinExport cSKRManuell cExternalTransactionId kZahlungsabgleichUmsatz nZuweisungstyp nZahlungstyp cZuweisungsinfo nZuweisungswertung fOffenerBetrag").Split(" "c)

    Public Shared Function Aufrufen(ByVal s As SqlAusfuehrung, ByVal name As String, ByVal p As List(Of RpcParameter), ByVal ergebnisse As List(Of Ergebnis)) As Integer
        Dim kurz As String = name.Replace("[", "").Replace("]", "")
        If kurz.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase) Then kurz = kurz.Substring(4)
        Dim werte As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each par In p
            werte(par.Name.TrimStart("@"c)) = par.Wert
        Next
        Select Case kurz.ToLowerInvariant()
            Case "spbestellunganlegen"
                werte.Remove("kBestellung")
                Ausgabe(p, "@kBestellung", Einfuegen(s, "tBestellung", werte))
            Case "spbestellposanlegen"
                werte.Remove("kBestellpos")
                werte("fAnzahl") = werte("nAnzahl")
                werte("tBestellung_kBestellung") = werte("kBestellung")
                Ausgabe(p, "@kBestellpos", Einfuegen(s, "tbestellpos", werte))
            Case "spbestellposaendern"
                Aendern(s, "tbestellpos", "kBestellPos", werte)
            Case "spbestellposloeschen"
                s.Abfrage("DELETE FROM tbestellpos WHERE kBestellPos = @k", "@k", werte("kBestellpos"))
            Case "spbestellungloeschen"
                s.Abfrage("DELETE FROM tbestellpos WHERE kBestellung = @k", "@k", werte("kBestellung"))
                s.Abfrage("DELETE FROM tBestellung WHERE kBestellung = @k", "@k", werte("kBestellung"))
            Case "spgetnextnummer"
                Dim nummer As Long = Zaehler(s, CStr(werte("cName")), 10000, Convert.ToInt32(If(IsDBNull(werte("nNoUpdate")), 0, werte("nNoUpdate"))) = 0)
                Ausgabe(p, "@cNeueNummer", nummer.ToString())
            Case "spgetandupdatepk"
                Ausgabe(p, "@kId", Zaehler(s, CStr(werte("cName")), 1, True))
            Case "spaddattribut"
                Dim attribut As New Dictionary(Of String, Object)(werte, StringComparer.OrdinalIgnoreCase)
                attribut.Remove("cName")
                Dim kAttribut As Long = Einfuegen(s, "tAttribut", attribut)
                werte("kAttribut") = kAttribut
                Einfuegen(s, "tAttributSprache", werte)
            Case "kunde.spkundeinsert"
                Dim kKunde As Long = 0
                For Each zeile In CType(werte("Daten"), List(Of Object()))
                    Dim namen As List(Of String) = KundeSpalten.ToList()
                    If zeile.Length = namen.Count - 1 Then namen.Remove("nDrittland")
                    Dim kunde As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    For i As Integer = 0 To Math.Min(namen.Count, zeile.Length) - 1
                        kunde(namen(i)) = zeile(i)
                    Next
                    kKunde = Convert.ToInt64(s.Wert("SELECT IFNULL(MAX(kKunde), 0) + 1 FROM tkunde"))
                    kunde("kKunde") = kKunde
                    Einfuegen(s, "tkunde", kunde)
                    kunde("cMail") = kunde("cEMail")
                    kunde("nStandard") = 1
                    kunde("nTyp") = 1
                    Einfuegen(s, "tAdresse", kunde)
                Next
                Return CInt(kKunde)
            Case "kunde.spkundeupdate"
                Dim kGeaendert As Integer = 0
                For Each zeile In CType(werte("Daten"), List(Of Object()))
                    Dim aenderung As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    aenderung("kKunde") = zeile(0)
                    kGeaendert = CInt(zeile(0))
                    For i As Integer = 0 To KundeUpdateSpalten.Length - 1
                        If 2 * i + 2 < zeile.Length AndAlso Not IsDBNull(zeile(2 * i + 2)) AndAlso Convert.ToBoolean(zeile(2 * i + 2)) Then aenderung(KundeUpdateSpalten(i)) = zeile(2 * i + 1)
                    Next
                    Aendern(s, "tkunde", "kKunde", aenderung)
                Next
                Return kGeaendert
            Case "verkauf.spauftrageckdatenberechnen"
                For Each zeile In CType(werte("Auftrag"), List(Of Object()))
                    s.Abfrage("DELETE FROM Verkauf.tAuftragEckdaten WHERE kAuftrag = @k", "@k", zeile(0))
                    s.Abfrage("INSERT INTO Verkauf.tAuftragEckdaten (kAuftrag, fWertNetto, fWertBrutto, fZahlung, fGutschrift, fOffenerWert, nZahlungStatus) " &
                              "SELECT @k, IFNULL(SUM(n), 0), IFNULL(SUM(n * (1 + IFNULL(fMwSt, 0) / 100.0)), 0), 0, 0, IFNULL(SUM(n * (1 + IFNULL(fMwSt, 0) / 100.0)), 0), 0 " &
                              "FROM (SELECT IFNULL(fVkNetto, 0) * IFNULL(fAnzahl, 0) * (1 - IFNULL(fRabatt, 0) / 100.0) AS n, fMwSt FROM Verkauf.tAuftragPosition WHERE kAuftrag = @k)", "@k", zeile(0))
                Next
            Case "zahlungsabgleich.spzahlungerstellen"
                Dim ohneBestellung As Integer = 0
                For Each zeile In CType(werte("type"), List(Of Object()))
                    Dim zahlung As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    For i As Integer = 0 To Math.Min(ZahlungSpalten.Length, zeile.Length) - 1
                        zahlung(ZahlungSpalten(i)) = zeile(i)
                    Next
                    If IsDBNull(zahlung("kBestellung")) Then ohneBestellung = 1
                    Einfuegen(s, "tZahlung", zahlung)
                Next
                Return ohneBestellung
            Case "lieferantenbestellung.splieferantenbestellungstatusaendern"
                s.Abfrage("UPDATE tLieferantenBestellung SET nStatus = @n WHERE kLieferantenBestellung = @k", "@n", werte("nStatus"), "@k", werte("kLieferantenBestellung"))
            Case Else
                ' The text matches SQL Server's error for a missing procedure, but it arrives as
                ' an InvalidOperationException instead of the SqlException that SqlClient raises.
                Throw New InvalidOperationException("Could not find stored procedure '" & name & "'.")
        End Select
        Return 0
    End Function

    Private Shared Sub Ausgabe(ByVal p As List(Of RpcParameter), ByVal name As String, ByVal wert As Object)
        For Each par In p
            If String.Equals(par.Name, name, StringComparison.OrdinalIgnoreCase) Then par.Wert = wert
        Next
    End Sub

    ''' <summary>The number of a dbo.tpk counter; advanced by one when weiter is set.</summary>
    Private Shared Function Zaehler(ByVal s As SqlAusfuehrung, ByVal name As String, ByVal start As Long, ByVal weiter As Boolean) As Long
        Dim wert As Object = s.Wert("SELECT nummer FROM tpk WHERE cName = @n", "@n", name)
        If IsDBNull(wert) Then
            s.Abfrage("INSERT INTO tpk (cName, nummer) VALUES (@n, @w)", "@n", name, "@w", start)
            wert = start
        End If
        If weiter Then s.Abfrage("UPDATE tpk SET nummer = @w WHERE cName = @n", "@n", name, "@w", Convert.ToInt64(wert) + 1)
        Return Convert.ToInt64(wert)
    End Function

    Private Shared Function Spalten(ByVal s As SqlAusfuehrung, ByVal tabelle As String) As List(Of String)
        Return s.Abfrage("PRAGMA table_info(" & tabelle & ")").Zeilen.Select(Function(z) CStr(z(1))).ToList()
    End Function

    ''' <summary>Inserts the values whose names are columns of the table; returns the new key.</summary>
    Private Shared Function Einfuegen(ByVal s As SqlAusfuehrung, ByVal tabelle As String, ByVal werte As Dictionary(Of String, Object)) As Long
        Dim namen = Spalten(s, tabelle).Where(Function(n) werte.ContainsKey(n)).ToList()
        Dim args As New List(Of Object)
        For i As Integer = 0 To namen.Count - 1
            args.Add("@p" & i) : args.Add(werte(namen(i)))
        Next
        s.Abfrage("INSERT INTO " & tabelle & " (" & String.Join(", ", namen) & ") VALUES (" & String.Join(", ", namen.Select(Function(n, i) "@p" & i)) & ")", args.ToArray())
        Return s.LetzteId()
    End Function

    Private Shared Sub Aendern(ByVal s As SqlAusfuehrung, ByVal tabelle As String, ByVal schluessel As String, ByVal werte As Dictionary(Of String, Object))
        Dim namen = Spalten(s, tabelle).Where(Function(n) werte.ContainsKey(n) AndAlso Not n.Equals(schluessel, StringComparison.OrdinalIgnoreCase)).ToList()
        If namen.Count = 0 Then Return
        Dim args As New List(Of Object) From {"@schluessel", werte(schluessel)}
        For i As Integer = 0 To namen.Count - 1
            args.Add("@p" & i) : args.Add(werte(namen(i)))
        Next
        s.Abfrage("UPDATE " & tabelle & " SET " & String.Join(", ", namen.Select(Function(n, i) n & " = @p" & i)) & " WHERE " & schluessel & " = @schluessel", args.ToArray())
    End Sub

End Class
