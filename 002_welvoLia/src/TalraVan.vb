' Sends an account's FTP and sync settings to the service at the ShopsyncUrl setting. AddAPIConfig
' creates them with a POST, and UpdateAPIConfig changes them with a PATCH addressed by the API
' key. Both send the same eight parameters and read the reply the same way, returning True only
' when the JSON answer's erfolgreich value equals "True".
Imports RestSharp
Imports Newtonsoft.Json
Public Class TalraVan
    Public Shared Function AddAPIConfig(ByVal apikey As String, ByVal ftp_url As String, ByVal ftp_user As String, ByVal ftp_pass As String, ByVal ftp_updir As String, ByVal ftp_downdir As String, ByVal sync_products As String, ByVal sync_orders As String)
        Dim client As New RestClient(My.Settings.ShopsyncUrl)
        Dim request As New RestRequest("api/v1/apiconfig", Method.POST)
        request.AddParameter("apikey", apikey)
        request.AddParameter("ftp_url", ftp_url)
        request.AddParameter("ftp_user", ftp_user)
        request.AddParameter("ftp_pass", ftp_pass)
        request.AddParameter("ftp_updir", ftp_updir)
        request.AddParameter("ftp_downdir", ftp_downdir)
        request.AddParameter("sync_products", sync_products)
        request.AddParameter("sync_orders", sync_orders)
        Dim response As RestResponse = client.Execute(request)
        ' An empty body, as after a failed connection, counts as failure; a body that is not JSON
        ' makes DeserializeObject throw instead of returning False.
        If Not response.Content = "" Then
            Dim result As Object = JsonConvert.DeserializeObject(response.Content)
            If result("erfolgreich") = "True" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Public Shared Function UpdateAPIConfig(ByVal apikey As String, ByVal ftp_url As String, ByVal ftp_user As String, ByVal ftp_pass As String, ByVal ftp_updir As String, ByVal ftp_downdir As String, ByVal sync_products As String, ByVal sync_orders As String)
        Dim client As New RestClient(My.Settings.ShopsyncUrl)
        ' The API key both selects the record in the path and is sent again as a parameter.
        Dim request As New RestRequest("api/v1/apiconfig/" & apikey, Method.PATCH)
        request.AddParameter("apikey", apikey)
        request.AddParameter("ftp_url", ftp_url)
        request.AddParameter("ftp_user", ftp_user)
        request.AddParameter("ftp_pass", ftp_pass)
        request.AddParameter("ftp_updir", ftp_updir)
        request.AddParameter("ftp_downdir", ftp_downdir)
        request.AddParameter("sync_products", sync_products)
        request.AddParameter("sync_orders", sync_orders)
        Dim response As RestResponse = client.Execute(request)
        ' The reply is checked exactly as in AddAPIConfig.
        If Not response.Content = "" Then
            Dim result As Object = JsonConvert.DeserializeObject(response.Content)
            If result("erfolgreich") = "True" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
End Class
