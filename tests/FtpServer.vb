' Test helper: a real FTP server (Debian's pyftpdlib) on a free port of 127.0.0.1 with its own
' folder and the login user / passwort.
Public Class FtpServer
    Implements IDisposable

    Public ReadOnly Ordner As String = IO.Path.Combine(IO.Path.GetTempPath(), "sylador-ftp-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As Integer
    Private ReadOnly _prozess As Process

    ''' <summary>Port 0 takes a free port; the code's FluentFTP calls name no port and need 21.</summary>
    Public Sub New(Optional ByVal anschluss As Integer = 0)
        IO.Directory.CreateDirectory(Ordner)
        Port = anschluss
        If Port = 0 Then
            Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            l.Start()
            Port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
            l.Stop()
        End If
        _prozess = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & Port & " -w -d " & Ordner & " -u user -P passwort") With {.UseShellExecute = False, .RedirectStandardError = True})
        For i As Integer = 1 To 50
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", Port)
                End Using
                Return
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
    End Sub

    ''' <summary>Waits until the file has arrived and its size has settled.</summary>
    Public Function Datei(ByVal name As String) As String
        Dim pfad As String = IO.Path.Combine(Ordner, name)
        Dim groesse As Long = -1
        For i As Integer = 1 To 50
            If IO.File.Exists(pfad) AndAlso New IO.FileInfo(pfad).Length = groesse AndAlso groesse > 0 Then Return IO.File.ReadAllText(pfad)
            groesse = If(IO.File.Exists(pfad), New IO.FileInfo(pfad).Length, -1)
            Threading.Thread.Sleep(200)
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _prozess.Kill()
        _prozess.WaitForExit()
    End Sub
End Class
