' Carries the fields of one payment and turns them into a SqlDataRecord, the row object used for
' table-valued parameters and server-side results. Each column in the record is named after its
' property and has a fixed SQL type and size. Callers fill the properties first and then call
' ToDataRecord. Each call builds a fresh record from the current values.
Namespace spZahlungErstellen
    Public Class MyZahlung

        Public Property cName As String
        Public Property dDatum As Date?
        ''' <summary>
        ''' fBetrag is a plain Decimal and always has a value, 0 if never set. Most other value
        ''' properties are nullable and may stay Nothing.
        ''' </summary>
        Public Property fBetrag As Decimal
        Public Property kBestellung As Integer?
        Public Property kBenutzer As Integer?
        Public Property nAnzahlung As Integer?
        Public Property cHinweis As String
        Public Property kZahlungsart As Integer?
        Public Property nKeinExport As Integer?
        Public Property cSKRManuell As String
        Public Property cExternalTransactionId As String
        Public Property kZahlungsabgleichUmsatz As Integer?
        Public Property nZuweisungstyp As Integer?
        Public Property nZahlungstyp As Integer?
        Public Property cZuweisungsinfo As String
        Public Property nZuweisungswertung As Integer?
        ''' <summary>
        ''' fOffenerBetrag is nullable, unlike fBetrag. It maps to the last column, with the same
        ''' decimal precision and scale.
        ''' </summary>
        Public Property fOffenerBetrag As Decimal?

        ''' <summary>
        ''' The record has seventeen columns, declared in the same order as the properties above.
        ''' </summary>
        Public Function ToDataRecord() As Microsoft.SqlServer.Server.SqlDataRecord
            ' Both amounts use precision 28 and scale 15, which leaves 13 digits before the
            ' decimal point. For example, 12.5 is held as 12.500000000000000. cName, cHinweis and
            ' cSKRManuell are VarChar. cExternalTransactionId and cZuweisungsinfo are NVarChar,
            ' which stores Unicode text.
            Dim rec As Microsoft.SqlServer.Server.SqlDataRecord = New Microsoft.SqlServer.Server.SqlDataRecord(
                New Microsoft.SqlServer.Server.SqlMetaData("cName", SqlDbType.VarChar, 255),
                New Microsoft.SqlServer.Server.SqlMetaData("dDatum", SqlDbType.DateTime),
                New Microsoft.SqlServer.Server.SqlMetaData("fBetrag", SqlDbType.Decimal, 28, 15),
                New Microsoft.SqlServer.Server.SqlMetaData("kBestellung", SqlDbType.Int),
                New Microsoft.SqlServer.Server.SqlMetaData("kBenutzer", SqlDbType.Int),
                New Microsoft.SqlServer.Server.SqlMetaData("nAnzahlung", SqlDbType.TinyInt),
                New Microsoft.SqlServer.Server.SqlMetaData("cHinweis", SqlDbType.VarChar, 255),
                New Microsoft.SqlServer.Server.SqlMetaData("kZahlungsart", SqlDbType.Int),
                New Microsoft.SqlServer.Server.SqlMetaData("nKeinExport", SqlDbType.TinyInt),
                New Microsoft.SqlServer.Server.SqlMetaData("cSKRManuell", SqlDbType.VarChar, 255),
                New Microsoft.SqlServer.Server.SqlMetaData("cExternalTransactionId", SqlDbType.NVarChar, 255),
                New Microsoft.SqlServer.Server.SqlMetaData("kZahlungsabgleichUmsatz", SqlDbType.Int),
                New Microsoft.SqlServer.Server.SqlMetaData("nZuweisungstyp", SqlDbType.TinyInt),
                New Microsoft.SqlServer.Server.SqlMetaData("nZahlungstyp", SqlDbType.TinyInt),
                New Microsoft.SqlServer.Server.SqlMetaData("cZuweisungsinfo", SqlDbType.NVarChar, 128),
                New Microsoft.SqlServer.Server.SqlMetaData("nZuweisungswertung", SqlDbType.Int),
                New Microsoft.SqlServer.Server.SqlMetaData("fOffenerBetrag", SqlDbType.Decimal, 28, 15)
            )

            ' Values are assigned by position, so this argument order must match the metadata
            ' order exactly. Adding or moving a property means changing both lists. The TinyInt
            ' columns take a Byte and only hold 0 to 255, and the string columns are declared with
            ' a 255 or 128 character limit.
            rec.SetValues(cName, dDatum, fBetrag, kBestellung, kBenutzer, CType(nAnzahlung, Byte?), cHinweis, kZahlungsart, CType(nKeinExport, Byte?), cSKRManuell, cExternalTransactionId, kZahlungsabgleichUmsatz, CType(nZuweisungstyp, Byte?), CType(nZahlungstyp, Byte?), cZuweisungsinfo, nZuweisungswertung, fOffenerBetrag)

            ' The record holds values only as they were at the moment of the call.
            Return rec
        End Function

    End Class
End Namespace
