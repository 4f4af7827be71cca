Imports System.Data.SqlClient
Imports HN.API
Imports JTLwawiExtern


Public Class Internal

    ''' <summary>
    ''' The connection string is read from Variablen.DatenbankString when each instance is created,
    ''' and both queries use that stored value.
    ''' </summary>
    Public cn As String = Variablen.DatenbankString


    'Reader mit Func mit return
    Public Function kBESTELLUNGread(auftragwawi As String)
        ' Holds the key from the last row read; it stays Nothing when no order matches or the
        ' query fails, and that Nothing is returned.
        Dim kBestellung As String

        Dim sql As String = "SELECT kBestellung FROM dbo.tBestellung WHERE cBestellNr = @cBestellNr"
        Using cn1 As New SqlConnection(cn)
            Dim cmd1 As New SqlCommand(sql, cn1)
            ' A Nothing order number is sent as an empty string, so the parameter always has a
            ' value.
            cmd1.Parameters.AddWithValue("@cBestellNr", If(auftragwawi, ""))
            Try
                cn1.Open()

                Dim reader As SqlDataReader
                reader = cmd1.ExecuteReader

                ' If several rows match, each one overwrites the one before, so the last row wins.
                While reader.Read
                    kBestellung = reader(0)
                End While

            Catch ex As Exception
                MsgBox("Verbindung kann nicht hergestellt werden, bitte Daten kontrollieren")
                Console.WriteLine("Datenbankfehler: {0}", ex.Message)
            End Try

            cn1.Close()

        End Using

        Return kBestellung

    End Function


    Public Function SQLAbfrage1(was As String, tabelle As String, where1 As String, where2 As String)
        Dim result As String
        Dim sql As String
        'Auslesen, Event Datensatz 
        sql = "SELECT " & was & " FROM " & tabelle & " WHERE " & where1 & " = @where2"

        Using cn1 As New SqlConnection(cn)
            Dim cmd1 As New SqlCommand(sql, cn1)
            cmd1.Parameters.AddWithValue("@where2", If(where2, ""))
            Try
                cn1.Open()
                Dim reader As SqlDataReader
                reader = cmd1.ExecuteReader

                While reader.Read
                    result = reader.Item(0)
                End While

            Catch ex As Exception
                MsgBox("Verbindung kann nicht hergestellt werden, bitte Daten kontrollieren bei Abfrage: " & sql)
                Console.WriteLine("Datenbankfehler: {0}", ex.Message)
            End Try
            cn1.Close()
        End Using

        Return result
    End Function


End Class
