Imports System.Data.SqlClient

''' <summary>
''' Plain database calls on the JTL database, used by every part. Reached unqualified through
''' Imports pelmeRa or Imports pelmeRa.Basis.
''' </summary>
Public Module Basis

    ''' <summary>
    ''' First column of the first row as String; "" for no row, NULL or no result set.
    ''' </summary>
    Public Function dbAbfrageEinfach(ByVal dbString As String, ByVal sql As String) As String
        Using cn As New SqlConnection(dbString)
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                Dim wert As Object = cmd.ExecuteScalar()
                If wert Is Nothing OrElse IsDBNull(wert) Then Return ""
                Return CStr(wert)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs a statement that returns no rows.
    ''' </summary>
    Public Function dbUpdate(ByVal dbString As String, ByVal sql As String) As Integer
        Using cn As New SqlConnection(dbString)
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Every row of the query as an ArrayList of its fields, DBNull kept.
    ''' </summary>
    Public Function dbArrayList(ByVal dbString As String, ByVal sql As String) As ArrayList
        Dim zeilen As New ArrayList
        Using cn As New SqlConnection(dbString)
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    Do While dr.Read()
                        Dim felder(dr.FieldCount - 1) As Object
                        dr.GetValues(felder)
                        zeilen.Add(New ArrayList(felder))
                    Loop
                End Using
            End Using
        End Using
        Return zeilen
    End Function

    ''' <summary>
    ''' The first column of every row; an empty array when there is no row.
    ''' </summary>
    Public Function Array1(ByVal dbString As String, ByVal sql As String) As Array
        Dim werte As New ArrayList
        For Each zeile As ArrayList In dbArrayList(dbString, sql)
            werte.Add(zeile(0))
        Next
        Return werte.ToArray()
    End Function

    ''' <summary>
    ''' The current number of a counter row in dbo.tpk. The caller advances the counter.
    ''' </summary>
    Public Function tpk(ByVal dbString As String, ByVal cName As String) As String
        Using cn As New SqlConnection(dbString)
            cn.Open()
            Using cmd As New SqlCommand("SELECT nummer FROM dbo.tpk WHERE cName = @cName", cn)
                cmd.Parameters.AddWithValue("@cName", cName)
                Dim wert As Object = cmd.ExecuteScalar()
                If wert Is Nothing OrElse IsDBNull(wert) Then Return ""
                Return CStr(wert)
            End Using
        End Using
    End Function

End Module
