' Stand-in for JTL-Ameise, JTL's import/export program that clAllgemein.JTLAmeise starts: a plain
' console program. It connects with the given login, names the template from
' ameise_importvorlage, reads the import file (--inputfile) or writes the export file
' (--outputfile) with the template's row, and says what it did.
Imports System.Data.SqlClient

Module Ameise

    Function Main(ByVal args As String()) As Integer
        Dim werte As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each a In args
            If a.StartsWith("--") Then
                Dim teile = a.Substring(2).Split({"="c}, 2)
                werte(teile(0)) = If(teile.Length > 1, teile(1).Trim(""""c), "")
            End If
        Next
        Try
            Dim verbindung As New SqlConnectionStringBuilder With {.DataSource = werte("server"), .InitialCatalog = werte("database"), .UserID = werte("dbuser"), .Password = werte("dbpass")}
            Dim vorlage As String
            Using cn As New SqlConnection(verbindung.ConnectionString)
                cn.Open()
                Using cmd As New SqlCommand("SELECT cName FROM dbo.ameise_importvorlage WHERE kImportVorlage = @k", cn)
                    cmd.Parameters.AddWithValue("@k", werte("templateid"))
                    vorlage = Convert.ToString(cmd.ExecuteScalar())
                End Using
            End Using
            Dim workflows As String = If(werte.ContainsKey("no_workflows"), "ohne Workflows", "mit Workflows")
            If werte.ContainsKey("inputfile") Then
                Dim zeilen As Integer = Math.Max(IO.File.ReadAllLines(werte("inputfile")).Length - 1, 0)
                Console.WriteLine("Import mit Vorlage " & vorlage & ": " & zeilen & " Zeilen aus " & werte("inputfile") & " gelesen, " & workflows & ".")
            Else
                IO.File.WriteAllLines(werte("outputfile"), {"kImportVorlage;cName", werte("templateid") & ";" & vorlage})
                Console.WriteLine("Export mit Vorlage " & vorlage & " nach " & werte("outputfile") & " geschrieben, " & workflows & ".")
            End If
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("Fehler: " & ex.Message)
            Return 1
        End Try
    End Function

End Module
