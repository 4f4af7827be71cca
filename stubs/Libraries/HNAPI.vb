' Stand-in for HN.API: the licence server, which always refuses here, and the usage metering,
' which records nothing beyond a console line.
Namespace HN.API

    Public Class Basis
        ''' <summary>
        ''' Licence check: this stand-in always refuses.
        ''' </summary>
        Public Shared Function APIKeygueltig(ByVal email As String, ByVal apiKey As String) As Boolean
            Return False
        End Function
    End Class

    Public Class Tracking
        Public Shared Sub OrderTracking(ByVal apiKey As String, ByVal produkt As String, ByVal schnittstelle As String, ByVal anzahl As String, ByVal netto As Object, ByVal brutto As Object)
            Console.WriteLine("Tracking: " & produkt & " " & schnittstelle & " " & anzahl & " " & CStr(netto) & " " & CStr(brutto))
        End Sub
    End Class

End Namespace
