' Stand-in for JTLwawiExtern, JTL-Wawi's own API library (not served by any registry). The
' workflows are a plain stand-in that only reports the call; the shipping-data import really
' writes each shipment into the JTL database it was given.
Imports System.Data.SqlClient

Namespace JTLwawiExtern

    Public Class CJTLwawiExtern

        ''' <summary>
        ''' The version of this stand-in, where JTL-Wawi answers with its own.
        ''' </summary>
        Public Function JTL_GetVersion() As String
            Return GetType(CJTLwawiExtern).Assembly.GetName().Version.ToString()
        End Function

        Public Sub JTL_WorkflowAuftrag(ByVal server As String, ByVal datenbank As String, ByVal benutzer As String, ByVal passwort As String, ByVal kBenutzer As Integer, ByVal kAuftrag As Integer, ByVal nEreignis As Integer)
            Console.WriteLine("JTL-Workflow Auftrag " & kAuftrag & ", Ereignis " & nEreignis)
        End Sub

        Public Sub JTL_WorkflowKunde(ByVal server As String, ByVal datenbank As String, ByVal benutzer As String, ByVal passwort As String, ByVal kBenutzer As Integer, ByVal kKunde As Integer, ByVal nEreignis As Integer)
            Console.WriteLine("JTL-Workflow Kunde " & kKunde & ", Ereignis " & nEreignis)
        End Sub

        Public Function VersanddatenImporter(ByVal server As String, ByVal datenbank As String, ByVal benutzer As String, ByVal passwort As String, ByVal kBenutzer As Integer) As VersanddatenImport.VersanddatenImporter
            Dim verbindung As New SqlConnectionStringBuilder With {.DataSource = server, .InitialCatalog = datenbank, .UserID = benutzer, .Password = passwort}
            Return New VersanddatenImport.VersanddatenImporter With {.dbString = verbindung.ConnectionString, .kBenutzer = kBenutzer}
        End Function

    End Class

    Namespace VersanddatenImport

        ''' <summary>
        ''' Collects shipments for delivery notes ("L" followed by kLieferschein) and books them in
        ''' dbo.tVersand on Apply.
        ''' </summary>
        Public Class VersanddatenImporter
            Public Property dbString As String
            Public Property kBenutzer As Integer
            Private ReadOnly _versand As New List(Of Object())

            Public Sub Add(ByVal beleg As String, ByVal versandDatum As Date, ByVal trackingID As String, ByVal versandInfo As String)
                _versand.Add(New Object() {beleg, versandDatum, trackingID, versandInfo})
            End Sub

            Public Sub Apply()
                Using cn As New SqlConnection(dbString)
                    cn.Open()
                    For Each v As Object() In _versand
                        Dim beleg As String = CStr(v(0))
                        If Not beleg.StartsWith("L") Then Throw New ArgumentException("Unbekannter Beleg: " & beleg)
                        Using cmd As New SqlCommand("INSERT INTO dbo.tVersand (kLieferschein, kBenutzer, dVersendet, cIdentCode, cHinweis) VALUES (@kLieferschein, @kBenutzer, @dVersendet, @cIdentCode, @cHinweis)", cn)
                            cmd.Parameters.AddWithValue("@kLieferschein", CInt(beleg.Substring(1)))
                            cmd.Parameters.AddWithValue("@kBenutzer", kBenutzer)
                            cmd.Parameters.AddWithValue("@dVersendet", v(1))
                            cmd.Parameters.AddWithValue("@cIdentCode", v(2))
                            cmd.Parameters.AddWithValue("@cHinweis", v(3))
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                End Using
                _versand.Clear()
            End Sub
        End Class

    End Namespace

End Namespace
