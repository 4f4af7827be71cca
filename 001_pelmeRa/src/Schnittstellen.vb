Imports System.Data.SqlClient

''' <summary>
''' Reads the sylador settings rows of one interface.
''' </summary>
Public Class Schnittstellen

    ''' <summary>
    ''' The SYLADOR_schnittstellen row of a name: index 0 name, index n varN, DBNull kept.
    ''' </summary>
    Public Shared Function SchnittstellenLaden(ByVal dbString As String, ByVal name As String) As Array
        Return ErsteZeile(dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = @name", name, New Object() {})
    End Function

    ''' <summary>
    ''' The SYLADOR_tAbgleichConfig row of an interface; index 0 is
    ''' "##unbekannte-schnittstelle-sylador##" when there is none.
    ''' </summary>
    Public Shared Function dbAbgleichConfig(ByVal dbString As String, ByVal name As String) As Array
        Return ErsteZeile(dbString, "SELECT * FROM dbo.SYLADOR_tAbgleichConfig WHERE cSchnittstelle = @name", name, New Object() {"##unbekannte-schnittstelle-sylador##"})
    End Function

    Private Shared Function ErsteZeile(ByVal dbString As String, ByVal sql As String, ByVal name As String, ByVal keineZeile As Object()) As Array
        Using cn As New SqlConnection(dbString)
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                cmd.Parameters.AddWithValue("@name", name)
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    If Not dr.Read() Then Return keineZeile
                    Dim felder(dr.FieldCount - 1) As Object
                    dr.GetValues(felder)
                    Return felder
                End Using
            End Using
        End Using
    End Function

End Class
