' Runs T-SQL batches of the SQL Server stand-in on SQLite: rewrites what SQLite lacks (schemas,
' brackets, N'..', TOP, GETDATE, DATEADD, ISNULL, CONVERT, FORMAT, LEN, SCOPE_IDENTITY, IF ...
' BEGIN ... END, sys.objects and OBJECT_ID, IDENTITY, ALTER TABLE with several columns, + on
' strings) and types the result columns from their declared types.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class SqlAusfuehrung
    Implements IDisposable

    Private ReadOnly _cn As SqliteConnection
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Public Const DatumsFormat As String = "yyyy-MM-dd HH:mm:ss"
    Private Shared ReadOnly Schemas As String = "Verkauf|Kunde|Steuern|Zahlungsabgleich|Lieferantenbestellung"

    Shared Sub New()
        SqliteFunction.RegisterFunction(GetType(FnGetDate))
        SqliteFunction.RegisterFunction(GetType(FnDateAdd))
        SqliteFunction.RegisterFunction(GetType(FnLen))
        SqliteFunction.RegisterFunction(GetType(FnFormat))
        SqliteFunction.RegisterFunction(GetType(FnConvert))
    End Sub

    Public Sub New(ByVal datei As String)
        _cn = New SqliteConnection("Data Source=" & datei & ";Version=3;Pooling=False")
        _cn.Open()
        Roh("PRAGMA busy_timeout = 10000")
    End Sub

    ''' <summary>
    ''' A new database file gets the JTL-Wawi schema and base rows of jtl.sql.
    ''' </summary>
    Public Shared Sub DatenbankAnlegen(ByVal datei As String)
        If IO.File.Exists(datei) AndAlso New IO.FileInfo(datei).Length > 0 Then Return
        Dim schema As String = IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(SqlAusfuehrung).Assembly.Location), "jtl.sql"))
        Using s As New SqlAusfuehrung(datei)
            s.Roh("PRAGMA journal_mode = WAL")
            s.Ausfuehren(schema, New Dictionary(Of String, Object))
        End Using
    End Sub

    Private Sub Roh(ByVal sql As String)
        Using cmd As New SqliteCommand(sql, _cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _cn.Dispose()
    End Sub

    ' --- Batches ----------------------------------------------------------------------------

    Public Function Ausfuehren(ByVal sql As String, ByVal werte As Dictionary(Of String, Object)) As List(Of Ergebnis)
        Dim texte As New List(Of String)
        Dim code As String = Zerlegen(sql, texte)
        Dim ergebnisse As New List(Of Ergebnis)
        Block(code, texte, werte, ergebnisse)
        Return ergebnisse
    End Function

    ''' <summary>Runs one statement with its own parameters; used by the procedures.</summary>
    Public Function Abfrage(ByVal sql As String, ByVal ParamArray namenUndWerte As Object()) As Ergebnis
        Dim werte As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To namenUndWerte.Length - 1 Step 2
            werte(CStr(namenUndWerte(i))) = namenUndWerte(i + 1)
        Next
        Dim e = Ausfuehren(sql, werte)
        Return If(e.Count > 0, e(e.Count - 1), New Ergebnis())
    End Function

    Public Function Wert(ByVal sql As String, ByVal ParamArray namenUndWerte As Object()) As Object
        Dim e = Abfrage(sql, namenUndWerte)
        If e.Spalten Is Nothing OrElse e.Zeilen.Count = 0 Then Return DBNull.Value
        Return e.Zeilen(0)(0)
    End Function

    Public Function LetzteId() As Long
        Using cmd As New SqliteCommand("SELECT last_insert_rowid()", _cn)
            Return CLng(cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' Strips comments, turns string literals into placeholders (ChrW(1) n ChrW(1)) and
    ''' [brackets] into plain names.
    ''' </summary>
    Private Shared Function Zerlegen(ByVal sql As String, ByVal texte As List(Of String)) As String
        Dim sb As New StringBuilder()
        Dim i As Integer = 0
        While i < sql.Length
            Dim c As Char = sql(i)
            If c = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                While i < sql.Length AndAlso sql(i) <> vbLf
                    i += 1
                End While
            ElseIf c = "/"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "*"c Then
                Dim ende As Integer = sql.IndexOf("*/", i + 2)
                i = If(ende < 0, sql.Length, ende + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "'"c AndAlso (i = 0 OrElse Not (Char.IsLetterOrDigit(sql(i - 1)) OrElse sql(i - 1) = "_"c))) Then
                If c <> "'"c Then i += 1
                Dim t As New StringBuilder()
                i += 1
                While i < sql.Length
                    If sql(i) = "'"c Then
                        If i + 1 < sql.Length AndAlso sql(i + 1) = "'"c Then
                            t.Append("'"c) : i += 2 : Continue While
                        End If
                        Exit While
                    End If
                    t.Append(sql(i)) : i += 1
                End While
                i += 1
                texte.Add(t.ToString())
                sb.Append(ChrW(1)).Append(texte.Count - 1).Append(ChrW(1))
            ElseIf c = "["c Then
                ' A bracketed name ends at the first ], while SQL Server reads ]] inside brackets
                ' as one literal ].
                Dim ende As Integer = sql.IndexOf("]"c, i)
                Dim name As String = sql.Substring(i + 1, ende - i - 1)
                sb.Append(If(Regex.IsMatch(name, "^\w+$"), name, """" & name & """"))
                i = ende + 1
            Else
                sb.Append(c) : i += 1
            End If
        End While
        Return sb.ToString()
    End Function

    Private Shared Function WortAn(ByVal code As String, ByVal pos As Integer, ByVal wort As String) As Boolean
        If pos + wort.Length > code.Length Then Return False
        If String.Compare(code, pos, wort, 0, wort.Length, StringComparison.OrdinalIgnoreCase) <> 0 Then Return False
        If pos > 0 AndAlso (Char.IsLetterOrDigit(code(pos - 1)) OrElse code(pos - 1) = "_"c OrElse code(pos - 1) = "@"c) Then Return False
        Dim nach As Integer = pos + wort.Length
        Return nach >= code.Length OrElse Not (Char.IsLetterOrDigit(code(nach)) OrElse code(nach) = "_"c)
    End Function

    Private Shared ReadOnly AnweisungsWoerter As String() = {"SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "SET", "BEGIN", "IF", "EXEC"}

    Private Sub Block(ByVal code As String, ByVal texte As List(Of String), ByVal werte As Dictionary(Of String, Object), ByVal ergebnisse As List(Of Ergebnis))
        Dim pos As Integer = 0
        While pos < code.Length
            If Char.IsWhiteSpace(code(pos)) OrElse code(pos) = ";"c Then pos += 1 : Continue While
            If WortAn(code, pos, "IF") Then
                Dim bedingungStart As Integer = pos + 2
                Dim tiefe As Integer = 0
                Dim p As Integer = bedingungStart
                While p < code.Length
                    If code(p) = "("c Then tiefe += 1
                    If code(p) = ")"c Then tiefe -= 1
                    If tiefe = 0 AndAlso AnweisungsWoerter.Any(Function(w) w <> "IF" AndAlso w <> "SET" AndAlso WortAn(code, p, w)) Then Exit While
                    p += 1
                End While
                Dim bedingung As String = code.Substring(bedingungStart, p - bedingungStart)
                Dim koerperEnde As Integer
                Dim rumpf As String = Koerper(code, p, koerperEnde)
                Dim wahr As Boolean = Convert.ToInt64(Einzel(Umschreiben("SELECT CASE WHEN " & bedingung & " THEN 1 ELSE 0 END")(0), texte, werte).Zeilen(0)(0)) = 1
                pos = koerperEnde
                Dim sonst As String = Nothing
                Dim q As Integer = pos
                While q < code.Length AndAlso (Char.IsWhiteSpace(code(q)) OrElse code(q) = ";"c)
                    q += 1
                End While
                If WortAn(code, q, "ELSE") Then
                    sonst = Koerper(code, q + 4, pos)
                End If
                If wahr Then
                    Block(rumpf, texte, werte, ergebnisse)
                ElseIf sonst IsNot Nothing Then
                    Block(sonst, texte, werte, ergebnisse)
                End If
            ElseIf WortAn(code, pos, "BEGIN") Then
                Dim ende As Integer
                Dim inhalt As String = Koerper(code, pos, ende)
                Block(inhalt, texte, werte, ergebnisse)
                pos = ende
            Else
                Dim ende As Integer = AnweisungsEnde(code, pos)
                Dim anweisung As String = code.Substring(pos, ende - pos)
                pos = ende
                If Regex.IsMatch(anweisung, "^\s*SET\s+(NOCOUNT|ANSI_|QUOTED_|XACT_)", RegexOptions.IgnoreCase) Then Continue While
                For Each teil In Umschreiben(anweisung)
                    Dim e As Ergebnis = Einzel(teil, texte, werte)
                    If e IsNot Nothing Then ergebnisse.Add(e)
                Next
            End If
        End While
    End Sub

    ''' <summary>The body of an IF, ELSE or BEGIN: BEGIN ... END, or one statement.</summary>
    Private Shared Function Koerper(ByVal code As String, ByVal start As Integer, ByRef ende As Integer) As String
        Dim p As Integer = start
        While p < code.Length AndAlso Char.IsWhiteSpace(code(p))
            p += 1
        End While
        If Not WortAn(code, p, "BEGIN") Then
            ende = AnweisungsEnde(code, p)
            Return code.Substring(p, ende - p)
        End If
        Dim tiefe As Integer = 0
        Dim innen As Integer = p + 5
        Dim q As Integer = p
        While q < code.Length
            If WortAn(code, q, "BEGIN") OrElse WortAn(code, q, "CASE") Then
                tiefe += 1
            ElseIf WortAn(code, q, "END") Then
                tiefe -= 1
                If tiefe = 0 Then
                    ende = q + 3
                    Return code.Substring(innen, q - innen)
                End If
            End If
            q += 1
        End While
        ende = code.Length
        Return code.Substring(innen)
    End Function

    ''' <summary>A statement ends at a ; outside parentheses, at an ELSE or END that does not
    ''' belong to a CASE, or at the start of an IF.</summary>
    Private Shared Function AnweisungsEnde(ByVal code As String, ByVal start As Integer) As Integer
        Dim tiefe As Integer = 0
        Dim cases As Integer = 0
        Dim p As Integer = start
        While p < code.Length
            Dim c As Char = code(p)
            If c = "("c Then tiefe += 1
            If c = ")"c Then tiefe -= 1
            If tiefe = 0 Then
                If c = ";"c Then Return p
                If WortAn(code, p, "CASE") Then cases += 1
                If WortAn(code, p, "END") Then
                    If cases = 0 Then Return p
                    cases -= 1
                End If
                If p > start AndAlso cases = 0 AndAlso (WortAn(code, p, "ELSE") OrElse WortAn(code, p, "IF")) Then Return p
            End If
            p += 1
        End While
        Return code.Length
    End Function

    ' --- Umschreiben ------------------------------------------------------------------------

    Private Shared Function Umschreiben(ByVal s As String) As List(Of String)
        Dim o As RegexOptions = RegexOptions.IgnoreCase
        s = Regex.Replace(s, "\bsys\.objects\b", "(SELECT name AS object_id, name, CASE type WHEN 'table' THEN 'U' ELSE 'V' END AS type FROM sqlite_master WHERE type IN ('table','view'))", o)
        s = Regex.Replace(s, "\b\w+\.dbo\.", "", o)
        s = Regex.Replace(s, "\bdbo\.", "", o)
        ' A schema table without an alias keeps its own name as alias, as SQL Server lets
        ' tAuftrag.cAuftragsNr name Verkauf.tAuftrag.
        s = Regex.Replace(s, "\b(FROM|JOIN)\s+(" & Schemas & ")\.(\w+)\b(?!\s*\.)(?!\s+(AS\s+)?(?!(ON|WHERE|LEFT|RIGHT|INNER|OUTER|CROSS|JOIN|ORDER|GROUP|WITH|UNION|HAVING|SET)\b)[A-Za-z_])", "$1 $2_$3 AS $3", o)
        s = Regex.Replace(s, "\b(" & Schemas & ")\.(?=[A-Za-z_""])", "$1_")
        s = Regex.Replace(s, "\b(CONVERT|DATEADD)\s*\(\s*([A-Za-z]\w*(\s*\(\s*[\d,\s]*\s*\))?)\s*,", "$1('$2',", o)
        s = Regex.Replace(s, "\bISNULL\s*\(", "IFNULL(", o)
        ' last_insert_rowid() is kept per connection, so unlike SCOPE_IDENTITY(), which is NULL in
        ' a scope without an insert, it still returns the rowid of an insert from an earlier
        ' batch.
        s = Regex.Replace(s, "\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b", "last_insert_rowid()", o)
        ' String + becomes || only next to a literal; column + column stays + and SQLite adds
        ' numerically, while SQL Server concatenates two character columns.
        s = Regex.Replace(s, "(\x01\d+\x01)\s*\+", "$1 ||")
        s = Regex.Replace(s, "\+\s*(\x01\d+\x01)", "|| $1")
        If Regex.IsMatch(s, "^\s*SELECT\b", o) Then s = Regex.Replace(s, "((?:\bSELECT\s+(?:DISTINCT\s+)?|,)\s*)(\w+)\s*=\s*(CASE\b.*?\bEND\b)", "$1$3 AS $2", o Or RegexOptions.Singleline)
        s = TopZuLimit(s)
        Dim liste As New List(Of String)
        If Regex.IsMatch(s, "^\s*(CREATE|ALTER)\s+TABLE\b", o) Then
            s = Regex.Replace(s, "\b\w*int\s+IDENTITY(\s*\(\s*\d+\s*,\s*\d+\s*\))?(\s+NOT\s+NULL)?\s+PRIMARY\s+KEY", "INTEGER PRIMARY KEY AUTOINCREMENT", o)
            s = Regex.Replace(s, "\bIDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", "", o)
            s = Regex.Replace(s, "\(\s*max\s*\)", "(8000)", o)
            ' NOCASE folds only ASCII letters, so unlike a case-insensitive SQL Server collation,
            ' 'ä' and 'Ä' still compare unequal.
            s = Regex.Replace(s, "\b(n?varchar|n?char|n?text)\b(\s*\(\s*(\d+|max)\s*\))?", "$0 COLLATE NOCASE", o)
            Dim m As Match = Regex.Match(s, "^\s*ALTER\s+TABLE\s+(\S+)\s+ADD\s+(?!COLUMN\b)(.*)$", o Or RegexOptions.Singleline)
            If m.Success Then
                For Each spalte In TeileAufKomma(m.Groups(2).Value)
                    liste.Add("ALTER TABLE " & m.Groups(1).Value & " ADD COLUMN " & spalte)
                Next
                Return liste
            End If
        End If
        liste.Add(s)
        Return liste
    End Function

    Private Shared Function TeileAufKomma(ByVal s As String) As List(Of String)
        Dim teile As New List(Of String)
        Dim tiefe As Integer = 0
        Dim start As Integer = 0
        For i As Integer = 0 To s.Length - 1
            If s(i) = "("c Then tiefe += 1
            If s(i) = ")"c Then tiefe -= 1
            If s(i) = ","c AndAlso tiefe = 0 Then teile.Add(s.Substring(start, i - start)) : start = i + 1
        Next
        teile.Add(s.Substring(start))
        Return teile
    End Function

    ''' <summary>TOP n / TOP (n) / TOP (@p) becomes LIMIT at the end of its SELECT.</summary>
    Private Shared Function TopZuLimit(ByVal s As String) As String
        Do
            ' PERCENT is dropped, so TOP 10 PERCENT returns 10 rows here, while SQL Server returns
            ' ten percent of the rows.
            Dim m As Match = Regex.Match(s, "\bTOP\s*(\(\s*[^)]*\)|\d+|@\w+)\s*(PERCENT\s*)?", RegexOptions.IgnoreCase)
            If Not m.Success Then Return s
            Dim rest As String = s.Substring(m.Index + m.Length)
            Dim tiefe As Integer = 0
            Dim ende As Integer = rest.Length
            For i As Integer = 0 To rest.Length - 1
                If rest(i) = "("c Then tiefe += 1
                If rest(i) = ")"c Then
                    If tiefe = 0 Then ende = i : Exit For
                    tiefe -= 1
                End If
            Next
            s = s.Substring(0, m.Index) & rest.Substring(0, ende) & " LIMIT " & m.Groups(1).Value & " " & rest.Substring(ende)
        Loop
    End Function

    Private Shared Function TexteEinsetzen(ByVal s As String, ByVal texte As List(Of String)) As String
        ' OBJECT_ID yields the object's name rather than SQL Server's int id, and the optional
        ' type argument is ignored instead of filtering by object type; a test such as
        ' OBJECT_ID(...) IS NULL still gives the same answer.
        s = Regex.Replace(s, "\bOBJECT_ID\s*\(\s*\x01(\d+)\x01\s*(,\s*\x01\d+\x01\s*)?\)", Function(m)
                                                                                                 Dim name As String = texte(CInt(m.Groups(1).Value)).Replace("[", "").Replace("]", "")
                                                                                                 name = Umschreiben("SELECT * FROM " & name)(0).Substring(14).Trim()
                                                                                                 Return "(SELECT name FROM sqlite_master WHERE type IN ('table','view') AND name = '" & name.Replace("'", "''") & "' COLLATE NOCASE)"
                                                                                             End Function, RegexOptions.IgnoreCase)
        ' CASE WHEN dX IS NULL THEN '' ELSE dX END is a datetime on SQL Server, where '' becomes
        ' 1900-01-01.
        s = Regex.Replace(s, "CASE\s+WHEN\s+((?:\w+\.)?d[A-Z]\w*)\s+IS\s+NULL\s+THEN\s+\x01(\d+)\x01\s+ELSE\s+((?:\w+\.)?d[A-Z]\w*)\s+END", Function(m) If(texte(CInt(m.Groups(2).Value)) = "" AndAlso m.Groups(1).Value = m.Groups(3).Value, "IFNULL(" & m.Groups(1).Value & ", '1900-01-01 00:00:00')", m.Value), RegexOptions.IgnoreCase)
        Return Regex.Replace(s, "\x01(\d+)\x01", Function(m)
                                                      Dim t As String = texte(CInt(m.Groups(1).Value))
                                                      Dim d As Date
                                                      ' Every literal that reads as a date is rewritten to
                                                      ' yyyy-MM-dd HH:mm:ss, also when it goes into a text
                                                      ' column, where SQL Server keeps the text as
                                                      ' written; dots mean day first and slashes month
                                                      ' first, whatever the session's DATEFORMAT.
                                                      If DatumErkennen(t, d) Then t = d.ToString(DatumsFormat, Inv)
                                                      Return "'" & t.Replace("'", "''") & "'"
                                                  End Function)
    End Function

    ''' <summary>Date texts in the forms the code writes: dd.MM.yyyy and MM/dd/yyyy, with time, and ISO 8601 (yyyy-MM-ddTHH:mm:ss).</summary>
    Public Shared Function DatumErkennen(ByVal t As String, ByRef d As Date) As Boolean
        If Date.TryParseExact(t.Trim(), "s", Inv, DateTimeStyles.None, d) Then Return True
        Dim m As Match = Regex.Match(t.Trim(), "^(\d{1,2})([./])(\d{1,2})\2(\d{4})(\s+(\d{1,2}):(\d{2})(:(\d{2}))?\s*([AP]M)?)?$", RegexOptions.IgnoreCase)
        If Not m.Success Then Return False
        Dim tag As Integer = CInt(If(m.Groups(2).Value = ".", m.Groups(1).Value, m.Groups(3).Value))
        Dim monat As Integer = CInt(If(m.Groups(2).Value = ".", m.Groups(3).Value, m.Groups(1).Value))
        Dim stunde As Integer = If(m.Groups(6).Success, CInt(m.Groups(6).Value), 0)
        If m.Groups(10).Success Then stunde = stunde Mod 12 + If(m.Groups(10).Value.ToUpper() = "PM", 12, 0)
        Try
            d = New Date(CInt(m.Groups(4).Value), monat, tag, stunde, If(m.Groups(7).Success, CInt(m.Groups(7).Value), 0), If(m.Groups(9).Success, CInt(m.Groups(9).Value), 0))
            Return True
        Catch ex As ArgumentOutOfRangeException
            Return False
        End Try
    End Function

    ' --- Ausführen und Typen ----------------------------------------------------------------

    Private Function Einzel(ByVal anweisung As String, ByVal texte As List(Of String), ByVal werte As Dictionary(Of String, Object)) As Ergebnis
        Dim sql As String = TexteEinsetzen(anweisung, texte)
        If sql.Trim() = "" Then Return Nothing
        Using cmd As New SqliteCommand(sql, _cn)
            For Each name In Regex.Matches(sql, "@\w+").Cast(Of Match)().Select(Function(m) m.Value).Distinct(StringComparer.OrdinalIgnoreCase)
                Dim schluessel As String = If(werte.ContainsKey(name), name, name.Substring(1))
                If Not werte.ContainsKey(schluessel) Then Continue For
                cmd.Parameters.Add(New SqliteParameter(name, Binden(werte(schluessel))))
            Next
            Using r As SqliteDataReader = cmd.ExecuteReader()
                If r.FieldCount = 0 Then Return New Ergebnis With {.Anzahl = Math.Max(r.RecordsAffected, 0)}
                Dim e As New Ergebnis With {.Spalten = New List(Of Spalte)}
                Dim typen As New List(Of String)
                For i As Integer = 0 To r.FieldCount - 1
                    e.Spalten.Add(New Spalte With {.Name = r.GetName(i)})
                    typen.Add(If(r.GetDataTypeName(i), "").ToLowerInvariant())
                Next
                While r.Read()
                    Dim zeile(r.FieldCount - 1) As Object
                    For i As Integer = 0 To r.FieldCount - 1
                        Try
                            zeile(i) = r.GetValue(i)
                        Catch ex As Exception
                            zeile(i) = r.GetString(i)
                        End Try
                    Next
                    e.Zeilen.Add(zeile)
                End While
                For i As Integer = 0 To e.Spalten.Count - 1
                    Typisieren(e, i, typen(i))
                Next
                Return e
            End Using
        End Using
    End Function

    Private Shared Function Binden(ByVal v As Object) As Object
        If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
        ' Dates are bound without fractional seconds, which a SQL Server datetime keeps; decimals
        ' become doubles, so digits beyond double precision are lost.
        If TypeOf v Is Date Then Return CDate(v).ToString(DatumsFormat, Inv)
        If TypeOf v Is Decimal Then Return CDbl(v)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
        Return v
    End Function

    Private Shared Sub Typisieren(ByVal e As Ergebnis, ByVal i As Integer, ByVal dekl As String)
        Dim s As Spalte = e.Spalten(i)
        Dim m As Match = Regex.Match(dekl, "^(decimal|numeric)\s*\(\s*\d+\s*,\s*(\d+)\s*\)")
        If dekl.Contains("bigint") Then
            s.Typ = "bigint"
        ElseIf dekl.Contains("tinyint") Then
            s.Typ = "tinyint"
        ElseIf dekl.Contains("smallint") Then
            s.Typ = "smallint"
        ElseIf dekl.Contains("int") Then
            s.Typ = "int"
        ElseIf dekl = "bit" OrElse dekl = "boolean" Then
            s.Typ = "bit"
        ElseIf m.Success Then
            s.Typ = "decimal" : s.Skala = CInt(m.Groups(2).Value)
        ElseIf dekl.StartsWith("decimal") OrElse dekl.StartsWith("numeric") Then
            s.Typ = "decimal" : s.Skala = 0
        ElseIf dekl.Contains("money") Then
            s.Typ = "decimal" : s.Skala = 4
        ElseIf dekl.Contains("float") OrElse dekl.Contains("real") OrElse dekl.Contains("double") Then
            s.Typ = "float"
        ElseIf dekl.Contains("date") OrElse dekl.Contains("time") Then
            s.Typ = "datetime"
        ElseIf dekl.Contains("char") OrElse dekl.Contains("text") OrElse dekl.Contains("uniqueidentifier") Then
            s.Typ = "string"
        ElseIf dekl.Contains("binary") OrElse dekl.Contains("image") OrElse dekl.Contains("blob") Then
            s.Typ = "binary"
        Else
            Dim vorhanden = e.Zeilen.Select(Function(z) z(i)).Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v)).ToList()
            Dim d As Date
            ' An expression such as CASE WHEN dX IS NULL THEN '' ELSE dX END has no declared type
            ' here; SQL Server gives it the type of dX. The JTL names tell it: d for dates, n and
            ' k for numbers.
            If Regex.IsMatch(s.Name, "^d[A-Z]") AndAlso vorhanden.Count > 0 AndAlso vorhanden.All(Function(v) TypeOf v Is Date OrElse (TypeOf v Is String AndAlso (CStr(v) = "" OrElse DatumErkennen(CStr(v), d) OrElse Date.TryParse(CStr(v), Inv, DateTimeStyles.None, d)))) Then
                dekl = "datetime"
            ElseIf Regex.IsMatch(s.Name, "^[nk][A-Z]") AndAlso vorhanden.Count > 0 AndAlso vorhanden.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer OrElse (TypeOf v Is String AndAlso Regex.IsMatch(CStr(v), "^-?\d*$"))) Then
                dekl = "int"
            End If
            If dekl <> "" Then
                Typisieren(e, i, dekl)
                Return
            End If
            If vorhanden.Count = 0 Then
                s.Typ = "string"
            ElseIf vorhanden.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer) Then
                s.Typ = If(vorhanden.All(Function(v) Convert.ToInt64(v) >= Integer.MinValue AndAlso Convert.ToInt64(v) <= Integer.MaxValue), "int", "bigint")
            ElseIf vorhanden.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal) Then
                s.Typ = "float"
            ElseIf vorhanden.All(Function(v) TypeOf v Is Byte()) Then
                s.Typ = "binary"
            ElseIf vorhanden.All(Function(v) TypeOf v Is Date) Then
                s.Typ = "datetime"
            Else
                s.Typ = "string"
            End If
        End If
        For Each z In e.Zeilen
            z(i) = Koerzieren(z(i), s.Typ)
        Next
    End Sub

    ''' <summary>Turns a stored value into the column's type as SQL Server would hold it; '' in a
    ''' number column is 0, as SQL Server converts it on insert.</summary>
    Private Shared Function Koerzieren(ByVal v As Object, ByVal typ As String) As Object
        If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
        Try
            Select Case typ
                Case "bigint", "int", "smallint", "tinyint"
                    If TypeOf v Is String Then
                        Dim t As String = CStr(v).Trim()
                        If t = "" Then Return 0L
                        Return CLng(Math.Truncate(Double.Parse(t, Inv)))
                    End If
                    If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
                    Return CLng(Math.Truncate(Convert.ToDouble(v, Inv)))
                Case "bit"
                    If TypeOf v Is String Then
                        Dim t As String = CStr(v).Trim()
                        If t.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return True
                        If t.Equals("false", StringComparison.OrdinalIgnoreCase) OrElse t = "" Then Return False
                        Return Double.Parse(t, Inv) <> 0
                    End If
                    Return Convert.ToDouble(v, Inv) <> 0
                Case "decimal"
                    If TypeOf v Is String AndAlso CStr(v).Trim() = "" Then Return 0D
                    ' The value is not rounded to the column's scale, while SQL Server rounds a
                    ' decimal(p,s) value to s places when it stores it.
                    Return Convert.ToDecimal(v, Inv)
                Case "float"
                    If TypeOf v Is String AndAlso CStr(v).Trim() = "" Then Return 0.0
                    Return Convert.ToDouble(v, Inv)
                Case "datetime"
                    If TypeOf v Is Date Then Return v
                    Dim d As Date
                    Dim t As String = Convert.ToString(v, Inv)
                    If t.Trim() = "" Then Return New Date(1900, 1, 1)
                    If DatumErkennen(t, d) Then Return d
                    Return Date.Parse(t, Inv)
                Case "string"
                    If TypeOf v Is Date Then Return CDate(v).ToString(DatumsFormat, Inv)
                    If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
                    If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
                    Return Convert.ToString(v, Inv)
            End Select
        Catch ex As FormatException
            Return DBNull.Value
        End Try
        Return v
    End Function

End Class

<SqliteFunction(Name:="GETDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
Public Class FnGetDate
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args As Object()) As Object
        ' Returns text to the second, while SQL Server's GETDATE gives a datetime with fractions
        ' of a second.
        Return Date.Now.ToString(SqlAusfuehrung.DatumsFormat, CultureInfo.InvariantCulture)
    End Function
End Class

<SqliteFunction(Name:="DATEADD", Arguments:=3, FuncType:=FunctionType.Scalar)>
Public Class FnDateAdd
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args As Object()) As Object
        If IsDBNull(args(2)) OrElse args(2) Is Nothing Then Return DBNull.Value
        Dim d As Date
        Dim t As String = Convert.ToString(args(2), CultureInfo.InvariantCulture)
        If Not SqlAusfuehrung.DatumErkennen(t, d) Then d = Date.Parse(t, CultureInfo.InvariantCulture)
        ' The count keeps its fraction for days, hours, minutes, seconds and weeks, whereas SQL
        ' Server truncates it, so 1.5 days adds 36 hours here but one day there; an unlisted
        ' datepart returns the date unchanged instead of raising an error.
        Dim n As Double = Convert.ToDouble(args(1), CultureInfo.InvariantCulture)
        Select Case CStr(args(0)).ToLowerInvariant()
            Case "dd", "d", "day" : d = d.AddDays(n)
            Case "hh", "hour" : d = d.AddHours(n)
            Case "mi", "n", "minute" : d = d.AddMinutes(n)
            Case "ss", "s", "second" : d = d.AddSeconds(n)
            Case "mm", "m", "month" : d = d.AddMonths(CInt(n))
            Case "yy", "yyyy", "year" : d = d.AddYears(CInt(n))
            Case "wk", "ww", "week" : d = d.AddDays(7 * n)
        End Select
        Return d.ToString(SqlAusfuehrung.DatumsFormat, CultureInfo.InvariantCulture)
    End Function
End Class

<SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnLen
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args As Object()) As Object
        If IsDBNull(args(0)) OrElse args(0) Is Nothing Then Return DBNull.Value
        Return Convert.ToString(args(0), CultureInfo.InvariantCulture).TrimEnd(" "c).Length
    End Function
End Class

<SqliteFunction(Name:="FORMAT", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnFormat
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args As Object()) As Object
        If IsDBNull(args(0)) OrElse args(0) Is Nothing Then Return DBNull.Value
        ' Only numbers are formatted, always with en-US rules; SQL Server's FORMAT also takes
        ' dates and uses the session language unless a third culture argument is given, which this
        ' two-argument function cannot accept.
        Return Convert.ToDecimal(args(0), CultureInfo.InvariantCulture).ToString(CStr(args(1)), CultureInfo.GetCultureInfo("en-US"))
    End Function
End Class

<SqliteFunction(Name:="CONVERT", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnConvert
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args As Object()) As Object
        If IsDBNull(args(1)) OrElse args(1) Is Nothing Then Return DBNull.Value
        Dim typ As String = CStr(args(0)).ToLowerInvariant()
        ' A text such as '2.7' becomes 2 here, while SQL Server fails to convert it to int.
        If typ.Contains("int") Then Return CLng(Math.Truncate(Convert.ToDouble(args(1), CultureInfo.InvariantCulture)))
        ' No length, scale or style is applied: CONVERT(decimal(10,2), 1.005) stays 1.005 where
        ' SQL Server rounds to 1.01, and CONVERT(varchar(3), 'abcdef') keeps the whole text where
        ' SQL Server gives 'abc'.
        If typ.StartsWith("decimal") OrElse typ.StartsWith("numeric") OrElse typ = "float" Then Return Convert.ToDouble(args(1), CultureInfo.InvariantCulture)
        Return Convert.ToString(args(1), CultureInfo.InvariantCulture)
    End Function
End Class
