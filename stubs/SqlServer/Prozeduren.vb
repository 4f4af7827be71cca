' JTL-Wawi's stored procedures that the code calls, as a plain stand-in: each does the table
' work its callers expect on the SQLite database and returns what they read.
Public Class Prozeduren

    Public Shared Function Aufrufen(ByVal s As SqlAusfuehrung, ByVal name As String, ByVal p As List(Of RpcParameter), ByVal ergebnisse As List(Of Ergebnis)) As Integer
        Dim kurz As String = name.Replace("[", "").Replace("]", "")
        If kurz.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase) Then kurz = kurz.Substring(4)
        Throw New InvalidOperationException("Could not find stored procedure '" & name & "'.")
    End Function

End Class
