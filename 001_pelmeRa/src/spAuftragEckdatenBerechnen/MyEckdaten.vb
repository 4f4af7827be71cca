Namespace spAuftragEckdatenBerechnen
    ''' <summary>
    ''' One order whose key figures Verkauf.spAuftragEckdatenBerechnen recalculates, passed as a
    ''' row of its structured parameter.
    ''' </summary>
    Public Class MyEckdaten

        Public Property kAuftrag As Integer

        Public Function ToDataRecord() As Microsoft.SqlServer.Server.SqlDataRecord
            Dim rec As Microsoft.SqlServer.Server.SqlDataRecord = New Microsoft.SqlServer.Server.SqlDataRecord(
                New Microsoft.SqlServer.Server.SqlMetaData("kAuftrag", SqlDbType.Int)
            )
            rec.SetValues(kAuftrag)
            Return rec
        End Function

    End Class
End Namespace
