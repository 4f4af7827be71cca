' Holds shared helpers. One sends a single plain-text mail over SMTP and reports success as a
' Boolean. The other checks a company name against the address table and returns the string "1" or
' "0".
Imports System.Net.Mail

Public Class Tools

    'Senden einer eMail
    Public Shared Function SendMail(ByVal From As String, ByVal An As String, ByVal Subject As String, ByVal Body As String, ByVal Host As String, Optional ByVal Creds As System.Net.NetworkCredential = Nothing)
        Try
            Dim eMail As MailMessage = New MailMessage()
            eMail.From = New MailAddress(From)
            eMail.To.Add(An)
            eMail.Subject = Subject
            eMail.Body = Body

            Dim SMTP As SmtpClient = New SmtpClient(Host)
            If Creds IsNot Nothing Then
                SMTP.Credentials = Creds
            End If
            SMTP.Send(eMail)

            Return True
        Catch ex As Exception
            ' Any failure, from a malformed address to a refused connection, is swallowed and
            ' shows up only as False.
            Return False
        End Try
    End Function



    Public Shared Function KundePruefen(ByVal dbString As String, ByVal Firma As String, Name As String, Vorname As String, PLZ As String, Strasse As String)
        Dim Ergebnis As String = ""
        If Not Firma = "" Then
            ' Single quotes in the name are doubled before it is spliced into the SQL text. An
            ' empty Firma never queries and yields "0", as does a name with no matching standard
            ' row of type 1.
            If Firma = Basis.dbAbfrageEinfach(dbString, "SELECT cFirma FROM dbo.tAdresse WHERE nStandard = '1' AND nTyp = '1' AND cFirma = '" & Replace(Firma, "'", "''") & "' ") Then
                Ergebnis = "1"
            Else : Ergebnis = "0"
            End If
        Else : Ergebnis = "0"
        End If
        Return Ergebnis
    End Function

End Class
