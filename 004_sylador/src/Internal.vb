Imports System.Data.SqlClient
Imports hnLoginJTL
Imports HN.API
Imports JTLwawiExtern


Public Class Internal

    Public cn As String = Variablen.DatenbankString


    'Reader mit Func mit return
    Public Function kBESTELLUNGread(auftragwawi As String)
        Dim readerling As String

        Dim _Sqlcmd1 As String = "SELECT kBestellung FROM dbo.tBestellung WHERE cBestellNr = @cBestellNr"
        Using cn1 As New SqlConnection(cn)
            Dim cmd1 As New SqlCommand(_Sqlcmd1, cn1)
            cmd1.Parameters.AddWithValue("@cBestellNr", If(auftragwawi, ""))
            Try
                cn1.Open()

                Dim af As SqlDataReader
                af = cmd1.ExecuteReader

                While af.Read
                    readerling = af(0)
                End While

            Catch ex As Exception
                MsgBox("Verbindung kann nicht hergestellt werden, bitte Daten kontrollieren")
                Console.WriteLine("Datenbankfehler: {0}", ex.Message)
            End Try

            cn1.Close()

        End Using

        Return readerling

    End Function


    Public Function SQLAbfrage1(was As String, tabelle As String, where1 As String, where2 As String)
        Dim result As String
        Dim k As String
        'Auslesen, Event Datensatz 
        k = "SELECT " & was & " FROM " & tabelle & " WHERE " & where1 & " = @where2"

        Using cn1 As New SqlConnection(cn)
            Dim cmd1 As New SqlCommand(k, cn1)
            cmd1.Parameters.AddWithValue("@where2", If(where2, ""))
            Try
                cn1.Open()
                Dim af As SqlDataReader
                af = cmd1.ExecuteReader

                While af.Read
                    result = af.Item(0)
                End While

            Catch ex As Exception
                MsgBox("Verbindung kann nicht hergestellt werden, bitte Daten kontrollieren bei Abfrage: " & k)
                Console.WriteLine("Datenbankfehler: {0}", ex.Message)
            End Try
            cn1.Close()
        End Using

        Return result
    End Function


End Class
