' P9: Tools.SendMail to a real mail server on this machine (Debian's aiosmtpd on 127.0.0.1:25).
Public Class Mail

    <Fact>
    Public Sub SendMail_liefertAnDenServerUndMeldetFalscheAdresse()
        Dim postfach As String = IO.Path.Combine(IO.Path.GetTempPath(), "sylador-mail-" & Guid.NewGuid().ToString("N"))
        ' The Mailbox handler stores each received mail as a file in a maildir under postfach, new
        ' mails in its new subfolder.
        Dim server = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:25 -c aiosmtpd.handlers.Mailbox " & postfach) With {.UseShellExecute = False})
        Try
            Dim bereit As Boolean = False
            ' Polls up to 50 times with 200 ms pauses, about 10 s, until port 25 accepts a
            ' connection.
            For i As Integer = 1 To 50
                Try
                    Using c As New Net.Sockets.TcpClient("127.0.0.1", 25)
                        bereit = True
                    End Using
                    Exit For
                Catch ex As Net.Sockets.SocketException
                    Threading.Thread.Sleep(200)
                End Try
            Next
            Assert.True(bereit)
            Assert.True(CBool(pelmeRa.Tools.SendMail("shop@example.org", "kunde@example.org", "Ihre Bestellung", "Danke", "127.0.0.1")))
            Dim mails = IO.Directory.GetFiles(IO.Path.Combine(postfach, "new"))
            Assert.Single(mails)
            Assert.Contains("Subject: Ihre Bestellung", IO.File.ReadAllText(mails(0)))
            ' A sender without a valid address makes SendMail return False.
            Assert.False(CBool(pelmeRa.Tools.SendMail("keine-adresse", "kunde@example.org", "x", "y", "127.0.0.1")))
        Finally
            ' Kill in Finally stops the server even when an assertion fails, freeing port 25.
            server.Kill()
        End Try
    End Sub

End Class
