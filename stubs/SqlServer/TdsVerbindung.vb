' One client connection of the SQL Server stand-in: TDS packets in, tokens out.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Serves one TCP client of the SQL Server imitation. Bedienen reads whole TDS messages through
''' Lesen, which joins packets until one carries the end-of-message bit, and dispatches on the
''' message type to the prelogin, login, batch and RPC handlers. Each handler builds its reply with
''' TokenSchreiber and hands it to Senden, which splits it into packets of the size the login
''' negotiated. Statements run on one SqlAusfuehrung per connection, which is disposed together with
''' the socket when the loop ends.
''' </summary>
Public Class TdsVerbindung

    Private ReadOnly _client As TcpClient
    Private ReadOnly _stream As NetworkStream
    Private ReadOnly _sitzung As SqlAusfuehrung
    Private _paketGroesse As Integer = 4096
    Private Shared ReadOnly Kollation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New(ByVal client As TcpClient, ByVal datei As String)
        _client = client
        _stream = client.GetStream()
        _sitzung = New SqlAusfuehrung(datei)
    End Sub

    Public Sub Bedienen()
        Try
            Do
                Dim typ As Byte
                Dim nachricht As Byte() = Lesen(typ)
                If nachricht Is Nothing Then Exit Do
                Select Case typ
                    Case &H12 : PreloginAntworten()
                    Case &H10 : LoginAntworten(nachricht)
                    Case &H1 : BatchAusfuehren(nachricht)
                    Case &H3 : RpcAusfuehren(nachricht)
                    Case &H6
                        Dim w As New TokenSchreiber()
                        w.Done(&H20, 0, 0, &HFD)
                        Senden(w)
                    ' A transaction manager request gets a bare DONE and its payload is ignored,
                    ' whereas SQL Server carries out the requested transaction operation.
                    Case &HE
                        Dim w As New TokenSchreiber()
                        w.Done(0, 0, 0, &HFD)
                        Senden(w)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.WriteLine("TDS-Verbindung beendet: " & ex.Message)
        Finally
            _sitzung.Dispose()
            _client.Close()
        End Try
    End Sub

    ' --- Pakete -----------------------------------------------------------------------------

    Private Function Lesen(ByRef typ As Byte) As Byte()
        Dim ms As New MemoryStream()
        Do
            Dim kopf(7) As Byte
            If Not Voll(kopf, 8) Then Return Nothing
            typ = kopf(0)
            Dim laenge As Integer = (CInt(kopf(2)) << 8) Or kopf(3)
            Dim daten(laenge - 9) As Byte
            If laenge > 8 AndAlso Not Voll(daten, laenge - 8) Then Return Nothing
            ms.Write(daten, 0, laenge - 8)
            If (kopf(1) And 1) = 1 Then Return ms.ToArray()
        Loop
    End Function

    Private Function Voll(ByVal puffer As Byte(), ByVal anzahl As Integer) As Boolean
        Dim gelesen As Integer = 0
        While gelesen < anzahl
            Dim n As Integer = _stream.Read(puffer, gelesen, anzahl - gelesen)
            If n <= 0 Then Return False
            gelesen += n
        End While
        Return True
    End Function

    Private Sub Senden(ByVal w As TokenSchreiber, Optional ByVal typ As Byte = &H4)
        Dim daten As Byte() = w.Daten()
        Dim max As Integer = _paketGroesse - 8
        Dim pos As Integer = 0
        Dim nr As Byte = 1
        Do
            Dim n As Integer = Math.Min(max, daten.Length - pos)
            Dim letztes As Boolean = pos + n >= daten.Length
            Dim paket(n + 7) As Byte
            paket(0) = typ
            paket(1) = If(letztes, CByte(1), CByte(0))
            paket(2) = CByte((n + 8) >> 8)
            paket(3) = CByte((n + 8) And &HFF)
            paket(6) = nr
            Array.Copy(daten, pos, paket, 8, n)
            _stream.Write(paket, 0, paket.Length)
            pos += n
            nr = CByte((nr + 1) Mod 256)
            If letztes Then Exit Do
        Loop
    End Sub

    ' --- Anmeldung --------------------------------------------------------------------------

    Private Sub PreloginAntworten()
        Dim daten As New List(Of Byte())
        daten.Add(New Byte() {15, 0, 7, &HD0, 0, 0})
        daten.Add(New Byte() {2})
        daten.Add(New Byte() {0})
        daten.Add(New Byte() {0, 0, 0, 0})
        daten.Add(New Byte() {0})
        Dim w As New TokenSchreiber()
        Dim offset As Integer = daten.Count * 5 + 1
        For i As Integer = 0 To daten.Count - 1
            w.Byte1(CByte(i))
            w.UInt16BE(offset)
            w.UInt16BE(daten(i).Length)
            offset += daten(i).Length
        Next
        w.Byte1(&HFF)
        For Each d In daten
            w.Bytes(d)
        Next
        Senden(w)
    End Sub

    Private Sub LoginAntworten(ByVal login As Byte())
        ' Any login is accepted without checking user name or password, unlike SQL Server, which
        ' rejects unknown logins.
        Dim groesse As Integer = BitConverter.ToInt32(login, 8)
        If groesse >= 512 AndAlso groesse <= 32767 Then _paketGroesse = groesse
        Dim dbOffset As Integer = BitConverter.ToUInt16(login, 68)
        Dim dbLaenge As Integer = BitConverter.ToUInt16(login, 70)
        Dim datenbank As String = If(dbLaenge > 0, Encoding.Unicode.GetString(login, dbOffset, dbLaenge * 2), "eazybusiness")
        Dim w As New TokenSchreiber()
        w.EnvChange(1, datenbank, "master")
        Dim kol As New TokenSchreiber()
        kol.Byte1(7) : kol.Byte1(5) : kol.Bytes(Kollation) : kol.Byte1(0)
        w.Byte1(&HE3) : w.UInt16(kol.Daten().Length) : w.Bytes(kol.Daten())
        Dim ack As New TokenSchreiber()
        ack.Byte1(1)
        ack.Bytes(New Byte() {&H74, 0, 0, 4})
        ack.BVarChar("Microsoft SQL Server")
        ack.Bytes(New Byte() {15, 0, 7, &HD0})
        w.Byte1(&HAD) : w.UInt16(ack.Daten().Length) : w.Bytes(ack.Daten())
        w.EnvChange(4, _paketGroesse.ToString(), "4096")
        w.Done(0, 0, 0, &HFD)
        Senden(w)
    End Sub

    ' --- Anfragen ---------------------------------------------------------------------------

    Private Shared Function KopfUeberspringen(ByVal daten As Byte()) As Integer
        Dim gesamt As Integer = BitConverter.ToInt32(daten, 0)
        Return If(gesamt >= 4 AndAlso gesamt <= daten.Length, gesamt, 0)
    End Function

    Private Sub BatchAusfuehren(ByVal daten As Byte())
        Dim start As Integer = KopfUeberspringen(daten)
        Dim sql As String = Encoding.Unicode.GetString(daten, start, daten.Length - start)
        Dim w As New TokenSchreiber()
        Try
            Dim ergebnisse = _sitzung.Ausfuehren(sql, New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase))
            ErgebnisseSchreiben(w, ergebnisse, &HFD)
            w.Done(0, 0, 0, &HFD)
        Catch ex As Exception
            w = New TokenSchreiber()
            FehlerSchreiben(w, ex)
            w.Done(2, 0, 0, &HFD)
        End Try
        Senden(w)
    End Sub

    Private Sub ErgebnisseSchreiben(ByVal w As TokenSchreiber, ByVal ergebnisse As List(Of Ergebnis), ByVal doneToken As Byte)
        For Each e In ergebnisse
            If e.Spalten IsNot Nothing Then
                w.Spalten(e.Spalten)
                For Each zeile In e.Zeilen
                    w.Zeile(e.Spalten, zeile)
                Next
                w.Done(&H11, &HC1, e.Zeilen.Count, doneToken)
            Else
                w.Done(&H11, &HC3, e.Anzahl, doneToken)
            End If
        Next
    End Sub

    Private Sub FehlerSchreiben(ByVal w As TokenSchreiber, ByVal ex As Exception)
        Console.WriteLine("SQL-Fehler: " & ex.Message)
        Dim f As New TokenSchreiber()
        ' Every failure is reported as error 50000 with state 1 and class 16 whatever its cause,
        ' unlike SQL Server, which sends the number of the actual error.
        f.Int32(50000) : f.Byte1(1) : f.Byte1(16)
        f.UsVarChar(ex.Message)
        f.BVarChar("sylador-sql") : f.BVarChar("") : f.Int32(1)
        w.Byte1(&HAA) : w.UInt16(f.Daten().Length) : w.Bytes(f.Daten())
    End Sub

    Private Sub RpcAusfuehren(ByVal daten As Byte())
        Dim r As New TdsLeser(daten, KopfUeberspringen(daten))
        Dim w As New TokenSchreiber()
        Dim name As String
        Dim laenge As Integer = r.UInt16()
        If laenge = &HFFFF Then
            Dim id As Integer = r.UInt16()
            name = If(id = 10, "sp_executesql", "sp_" & id)
        Else
            name = r.Unicode(laenge)
        End If
        r.UInt16()
        Dim parameter As New List(Of RpcParameter)
        While Not r.Ende AndAlso r.Spitze() <> &HFF AndAlso r.Spitze() <> &H80
            parameter.Add(r.Parameter())
        End While
        Try
            Dim rueckgabe As Integer = 0
            If name = "sp_executesql" Then
                Dim werte As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For Each p In parameter.Skip(2)
                    werte(p.Name) = p.Wert
                Next
                ErgebnisseSchreiben(w, _sitzung.Ausfuehren(CStr(parameter(0).Wert), werte), &HFF)
            Else
                Dim ergebnisse As New List(Of Ergebnis)
                rueckgabe = Prozeduren.Aufrufen(_sitzung, name, parameter, ergebnisse)
                ErgebnisseSchreiben(w, ergebnisse, &HFF)
            End If
            w.Byte1(&H79) : w.Int32(rueckgabe)
            Dim ordinal As Integer = 0
            For Each p In parameter
                If p.Ausgabe Then w.ReturnValue(ordinal, p)
                ordinal += 1
            Next
            w.Done(0, &HE0, 0, &HFE)
        Catch ex As Exception
            w = New TokenSchreiber()
            FehlerSchreiben(w, ex)
            w.Done(2, &HE0, 0, &HFE)
        End Try
        Senden(w)
    End Sub

End Class
