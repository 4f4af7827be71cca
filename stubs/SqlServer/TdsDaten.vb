' Reading and writing the TDS data formats of the SQL Server stand-in.
Imports System.IO
Imports System.Text

''' <summary>A result column: name and the type it goes out as (bigint, int, smallint, tinyint,
''' bit, decimal, float, datetime, string, binary).</summary>
Public Class Spalte
    Public Property Name As String
    Public Property Typ As String
    Public Property Skala As Integer
End Class

''' <summary>A result set (Spalten and Zeilen) or, for other statements, a row count.</summary>
Public Class Ergebnis
    Public Property Spalten As List(Of Spalte)
    Public Property Zeilen As New List(Of Object())
    Public Property Anzahl As Integer
End Class

Public Class RpcParameter
    Public Property Name As String
    Public Property Ausgabe As Boolean
    Public Property Wert As Object
    ''' <summary>The type the value goes back as when it is an OUTPUT parameter.</summary>
    Public Property Typ As New Spalte
    ''' <summary>Rows of a table-valued parameter, by column position.</summary>
    Public Property Tabelle As List(Of Object())
End Class

Public Class TdsLeser
    Private ReadOnly _d As Byte()
    Private _p As Integer
    Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)

    Public Sub New(ByVal daten As Byte(), ByVal start As Integer)
        _d = daten
        _p = start
    End Sub

    Public ReadOnly Property Ende As Boolean
        Get
            Return _p >= _d.Length
        End Get
    End Property

    Public Function Spitze() As Byte
        Return _d(_p)
    End Function

    Public Function Byte1() As Byte
        _p += 1
        Return _d(_p - 1)
    End Function

    Public Function UInt16() As Integer
        _p += 2
        Return BitConverter.ToUInt16(_d, _p - 2)
    End Function

    Public Function Int32() As Integer
        _p += 4
        Return BitConverter.ToInt32(_d, _p - 4)
    End Function

    Public Function Bytes(ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(_d, _p, b, 0, n)
        _p += n
        Return b
    End Function

    Public Function Unicode(ByVal zeichen As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(zeichen * 2))
    End Function

    Public Function BVarChar() As String
        Return Unicode(Byte1())
    End Function

    Private Class TypInfo
        Public Code As Byte
        Public Laenge As Integer
        Public Skala As Integer
        Public Spalten As List(Of TypInfo)
    End Class

    Public Function Parameter() As RpcParameter
        Dim p As New RpcParameter With {.Name = BVarChar()}
        p.Ausgabe = (Byte1() And 1) = 1
        Dim t As TypInfo = TypLesen()
        If t.Code = &HF3 Then
            p.Tabelle = TabelleLesen(t)
            p.Wert = p.Tabelle
        Else
            p.Wert = WertLesen(t)
        End If
        p.Typ = AlsSpalte(t, p.Name)
        Return p
    End Function

    Private Shared Function AlsSpalte(ByVal t As TypInfo, ByVal name As String) As Spalte
        Dim typ As String
        Select Case t.Code
            Case &H26, &H30, &H34, &H38, &H7F
                typ = If(t.Laenge = 8, "bigint", If(t.Laenge = 1, "tinyint", If(t.Laenge = 2, "smallint", "int")))
            Case &H68, &H32 : typ = "bit"
            Case &H6A, &H6C, &H6E, &H3C, &H7A : typ = "decimal"
            Case &H6D, &H3E, &H3B : typ = "float"
            ' Date, datetime2 and datetimeoffset OUTPUT parameters all come back as datetime here,
            ' and time or uniqueidentifier ones fall through to string, whereas SQL Server returns
            ' an OUTPUT parameter with the type it was declared with.
            Case &H6F, &H3D, &H3A, &H28, &H2A, &H2B : typ = "datetime"
            Case &HA5, &HAD, &H22 : typ = "binary"
            Case Else : typ = "string"
        End Select
        Return New Spalte With {.Name = name, .Typ = typ, .Skala = If(t.Code = &H6E OrElse t.Code = &H3C OrElse t.Code = &H7A, 4, t.Skala)}
    End Function

    Private Function TypLesen() As TypInfo
        Dim t As New TypInfo With {.Code = Byte1()}
        Select Case t.Code
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                t.Laenge = Byte1()
            Case &H6A, &H6C
                t.Laenge = Byte1() : Byte1() : t.Skala = Byte1()
            Case &H28
            Case &H29, &H2A, &H2B
                t.Skala = Byte1()
            Case &HA7, &HAF, &HE7, &HEF
                t.Laenge = UInt16() : Bytes(5)
            Case &HA5, &HAD
                t.Laenge = UInt16()
            Case &H23, &H63
                t.Laenge = Int32() : Bytes(5)
            Case &H22
                t.Laenge = Int32()
            Case &HF1
                If Byte1() = 1 Then BVarChar() : BVarChar() : Unicode(UInt16())
                t.Laenge = &HFFFF
            Case &H30, &H32 : t.Laenge = 1
            Case &H34 : t.Laenge = 2
            Case &H38, &H3A, &H3B, &H7A : t.Laenge = 4
            Case &H7F, &H3E, &H3D, &H3C : t.Laenge = 8
            Case &HF3
                BVarChar() : BVarChar() : BVarChar()
                Dim anzahl As Integer = UInt16()
                t.Spalten = New List(Of TypInfo)
                If anzahl <> &HFFFF Then
                    For i As Integer = 1 To anzahl
                        Int32()
                        Dim flags As Integer = UInt16()
                        Dim s As TypInfo = TypLesen()
                        BVarChar()
                        If (flags And &H200) <> 0 Then s.Laenge = -1
                        t.Spalten.Add(s)
                    Next
                End If
                Do
                    Dim token As Byte = Byte1()
                    If token = &H10 Then
                        Bytes(UInt16() * 3)
                    ElseIf token = &H11 Then
                        Bytes(UInt16() * 2)
                    Else
                        Exit Do
                    End If
                Loop
            Case Else
                ' Any type code not listed stops the request with NotSupportedException in this
                ' stub, while SQL Server also accepts further parameter types such as sql_variant.
                Throw New NotSupportedException("TDS-Typ " & t.Code)
        End Select
        Return t
    End Function

    Private Function TabelleLesen(ByVal t As TypInfo) As List(Of Object())
        Dim zeilen As New List(Of Object())
        While Byte1() = &H1
            Dim zeile(t.Spalten.Count - 1) As Object
            For i As Integer = 0 To t.Spalten.Count - 1
                zeile(i) = If(t.Spalten(i).Laenge = -1, DBNull.Value, WertLesen(t.Spalten(i)))
            Next
            zeilen.Add(zeile)
        End While
        Return zeilen
    End Function

    Private Function Plp() As Byte()
        Dim gesamt As ULong = BitConverter.ToUInt64(Bytes(8), 0)
        If gesamt = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n As Integer = Int32()
            If n = 0 Then Exit Do
            ms.Write(Bytes(n), 0, n)
        Loop
        Return ms.ToArray()
    End Function

    Private Function WertLesen(ByVal t As TypInfo) As Object
        Select Case t.Code
            Case &HF1
                Dim xml As Byte() = Plp()
                Return If(xml Is Nothing, CObj(DBNull.Value), Encoding.Unicode.GetString(xml))
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD
                Dim roh As Byte()
                If t.Laenge = &HFFFF Then
                    roh = Plp()
                Else
                    Dim n As Integer = UInt16()
                    roh = If(n = &HFFFF, Nothing, Bytes(n))
                End If
                If roh Is Nothing Then Return DBNull.Value
                If t.Code = &HA5 OrElse t.Code = &HAD Then Return roh
                Return If(t.Code = &HE7 OrElse t.Code = &HEF, Encoding.Unicode.GetString(roh), Ansi.GetString(roh))
            Case &H23, &H63, &H22
                Dim n As Integer = Int32()
                If n = -1 Then Return DBNull.Value
                Dim roh As Byte() = Bytes(n)
                If t.Code = &H22 Then Return roh
                Return If(t.Code = &H63, Encoding.Unicode.GetString(roh), Ansi.GetString(roh))
        End Select
        Dim laenge As Integer
        Select Case t.Code
            Case &H30, &H32, &H34, &H38, &H7F, &H3E, &H3B, &H3D, &H3A, &H3C, &H7A
                laenge = t.Laenge
            Case Else
                laenge = Byte1()
        End Select
        If laenge = 0 Then Return DBNull.Value
        Dim b As Byte() = Bytes(laenge)
        Select Case t.Code
            Case &H26, &H30, &H34, &H38, &H7F
                Select Case laenge
                    Case 1 : Return CInt(b(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(b, 0))
                    Case 4 : Return BitConverter.ToInt32(b, 0)
                    Case Else : Return BitConverter.ToInt64(b, 0)
                End Select
            Case &H68, &H32
                Return b(0) <> 0
            Case &H6D, &H3E, &H3B
                Return If(laenge = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
            Case &H6E, &H3C, &H7A
                If laenge = 4 Then Return BitConverter.ToInt32(b, 0) / 10000D
                Return ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D
            Case &H6A, &H6C
                Dim betrag(15) As Byte
                Array.Copy(b, 1, betrag, 0, laenge - 1)
                Dim wert As New Decimal(BitConverter.ToInt32(betrag, 0), BitConverter.ToInt32(betrag, 4), BitConverter.ToInt32(betrag, 8), b(0) = 0, CByte(t.Skala))
                Return wert
            Case &H6F, &H3D, &H3A
                If laenge = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
            Case &H28
                Return New Date(1, 1, 1).AddDays(b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16))
            Case &H2A, &H2B
                Dim zeitLaenge As Integer = If(t.Skala <= 2, 3, If(t.Skala <= 4, 4, 5))
                Dim einheiten As Long = 0
                For i As Integer = zeitLaenge - 1 To 0 Step -1
                    einheiten = (einheiten << 8) Or b(i)
                Next
                Dim tage As Integer = b(zeitLaenge) Or (CInt(b(zeitLaenge + 1)) << 8) Or (CInt(b(zeitLaenge + 2)) << 16)
                Return New Date(1, 1, 1).AddDays(tage).AddTicks(einheiten * CLng(10 ^ (7 - t.Skala)))
            Case &H24
                Return New Guid(b).ToString()
        End Select
        Return DBNull.Value
    End Function
End Class

Public Class TokenSchreiber
    Private ReadOnly _ms As New MemoryStream()

    Public Function Daten() As Byte()
        Return _ms.ToArray()
    End Function

    Public Sub Byte1(ByVal b As Byte)
        _ms.WriteByte(b)
    End Sub

    Public Sub Bytes(ByVal b As Byte())
        _ms.Write(b, 0, b.Length)
    End Sub

    Public Sub UInt16(ByVal v As Integer)
        Bytes(BitConverter.GetBytes(CUShort(v And &HFFFF)))
    End Sub

    Public Sub UInt16BE(ByVal v As Integer)
        Byte1(CByte((v >> 8) And &HFF)) : Byte1(CByte(v And &HFF))
    End Sub

    Public Sub Int32(ByVal v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub BVarChar(ByVal s As String)
        Byte1(CByte(s.Length))
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub UsVarChar(ByVal s As String)
        UInt16(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChange(ByVal typ As Byte, ByVal neu As String, ByVal alt As String)
        Dim e As New TokenSchreiber()
        e.Byte1(typ) : e.BVarChar(neu) : e.BVarChar(alt)
        Byte1(&HE3) : UInt16(e.Daten().Length) : Bytes(e.Daten())
    End Sub

    Public Sub Done(ByVal status As Integer, ByVal befehl As Integer, ByVal anzahl As Long, ByVal token As Byte)
        Byte1(token) : UInt16(status) : UInt16(befehl) : Bytes(BitConverter.GetBytes(anzahl))
    End Sub

    Public Sub Spalten(ByVal spalten As List(Of Spalte))
        Byte1(&H81) : UInt16(spalten.Count)
        For Each s In spalten
            ' Every column goes out with user type 0 and flags 1, so each is announced as
            ' nullable, while SQL Server sets these flags per column from its definition.
            Int32(0) : UInt16(1)
            TypInfo(s)
            BVarChar(If(s.Name, ""))
        Next
    End Sub

    Private Sub TypInfo(ByVal s As Spalte)
        Select Case s.Typ
            Case "bigint" : Byte1(&H26) : Byte1(8)
            Case "int" : Byte1(&H26) : Byte1(4)
            Case "smallint" : Byte1(&H26) : Byte1(2)
            Case "tinyint" : Byte1(&H26) : Byte1(1)
            Case "bit" : Byte1(&H68) : Byte1(1)
            ' Every decimal column is described as 17 bytes with precision 38 and only its scale
            ' varies, unlike SQL Server, which sends the column's own precision and the matching
            ' byte length.
            Case "decimal" : Byte1(&H6A) : Byte1(17) : Byte1(38) : Byte1(CByte(s.Skala))
            Case "float" : Byte1(&H6D) : Byte1(8)
            Case "datetime" : Byte1(&H6F) : Byte1(8)
            Case "binary" : Byte1(&HA5) : UInt16(&HFFFF)
            ' Every string column is announced as nvarchar(max) with one fixed collation, and
            ' binary ones as varbinary(max), whereas SQL Server reports the declared type, length
            ' and collation of each column.
            Case Else : Byte1(&HE7) : UInt16(&HFFFF) : Bytes(New Byte() {&H9, &H4, &HD0, &H0, &H34})
        End Select
    End Sub

    Public Sub Zeile(ByVal spalten As List(Of Spalte), ByVal werte As Object())
        Byte1(&HD1)
        For i As Integer = 0 To spalten.Count - 1
            Wert(spalten(i), werte(i))
        Next
    End Sub

    Private Sub Plp(ByVal b As Byte())
        Bytes(BitConverter.GetBytes(CULng(b.Length)))
        If b.Length > 0 Then Int32(b.Length) : Bytes(b)
        Int32(0)
    End Sub

    Public Sub Wert(ByVal s As Spalte, ByVal v As Object)
        Dim leer As Boolean = v Is Nothing OrElse IsDBNull(v)
        Select Case s.Typ
            Case "string", "binary"
                If leer Then
                    Bytes(BitConverter.GetBytes(ULong.MaxValue))
                ElseIf TypeOf v Is Byte() Then
                    Plp(CType(v, Byte()))
                Else
                    Plp(Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
                End If
                Return
        End Select
        If leer Then Byte1(0) : Return
        Select Case s.Typ
            Case "bigint" : Byte1(8) : Bytes(BitConverter.GetBytes(Convert.ToInt64(v)))
            Case "int" : Byte1(4) : Bytes(BitConverter.GetBytes(Convert.ToInt32(v)))
            Case "smallint" : Byte1(2) : Bytes(BitConverter.GetBytes(Convert.ToInt16(v)))
            Case "tinyint" : Byte1(1) : Byte1(Convert.ToByte(v))
            Case "bit" : Byte1(1) : Byte1(If(Convert.ToBoolean(v), CByte(1), CByte(0)))
            Case "float" : Byte1(8) : Bytes(BitConverter.GetBytes(Convert.ToDouble(v)))
            Case "decimal"
                Dim d As Decimal = Math.Round(Convert.ToDecimal(v, Globalization.CultureInfo.InvariantCulture), s.Skala)
                Dim ganz As Decimal = Decimal.Truncate(Math.Abs(d) * CDec(10 ^ s.Skala))
                Dim bits As Integer() = Decimal.GetBits(ganz)
                Byte1(17) : Byte1(If(d < 0, CByte(0), CByte(1)))
                Int32(bits(0)) : Int32(bits(1)) : Int32(bits(2)) : Int32(0)
            Case "datetime"
                Dim d As Date = CDate(v)
                Dim tage As Integer = (d.Date - New Date(1900, 1, 1)).Days
                Dim teile As Long = CLng(Math.Round(d.TimeOfDay.Ticks / 10000D * 0.3D))
                If teile >= 25920000 Then teile = 25919999
                Byte1(8) : Int32(tage) : Bytes(BitConverter.GetBytes(CUInt(teile)))
        End Select
    End Sub

    Public Sub ReturnValue(ByVal ordinal As Integer, ByVal p As RpcParameter)
        Byte1(&HAC) : UInt16(ordinal) : BVarChar(p.Name) : Byte1(1) : Int32(0) : UInt16(1)
        TypInfo(p.Typ)
        Wert(p.Typ, p.Wert)
    End Sub
End Class
