' Holds one customer's fields as typed properties and turns them into a SqlDataRecord, a single
' row whose column schema is declared here column by column. ToDataRecord is the only behaviour:
' it builds the column metadata, fills the values by position and returns the record. The record
' has one column more than the class has properties. That extra column, nDrittland, is always
' filled with zero.
Imports Microsoft.SqlServer.Server

Namespace spKundeInsert
''' <summary>
''' Plain settable state with no checks of its own, so lengths, ranges and types are first tested
''' when ToDataRecord hands the values to SqlDataRecord.
''' </summary>
Public Class MyKunde
    ''' <summary>
    ''' Feeds the first column of the record, which is declared to take the server's default value
    ''' rather than a sent one.
    ''' </summary>
    Public Property kInternalId As Integer
    Public Property kInetKunde As Integer?
    Public Property kKundenKategorie As Integer?
    Public Property cKundenNr As String
    Public Property cFirma As String
    Public Property cAnrede As String
    Public Property cTitel As String
    Public Property cVorname As String
    Public Property cName As String
    Public Property cStrasse As String
    Public Property cPLZ As String
    Public Property cOrt As String
    Public Property cLand As String
    Public Property cTel As String
    Public Property cFax As String
    Public Property cEMail As String
    ''' <summary>
    ''' Maps to the SQL DateTime type, whose range starts in the year 1753, so an earlier DateTime
    ''' such as DateTime.MinValue cannot be represented in that column.
    ''' </summary>
    Public Property dErstellt As DateTime?
    Public Property cMobil As String
    ''' <summary>
    ''' Declared as decimal(25,13) in the record, which allows 12 digits before the point and 13
    ''' after, so 2.5 fits and is carried with scale 13. fProvision and fSkonto use the same
    ''' precision.
    ''' </summary>
    Public Property fRabatt As Decimal
    Public Property cUSTID As String
    ''' <summary>
    ''' The record types this as VarChar of length 1, a one-character flag. cSperre is typed the
    ''' same way, and cKassenKunde is a fixed Char of length 1.
    ''' </summary>
    Public Property cNewsletter As String
    Public Property cZusatz As String
    Public Property cEbayName As String
    Public Property kBuyer As Integer?
    Public Property cAdressZusatz As String
    ''' <summary>
    ''' Kept as text and typed as VarChar of at most 10 characters, not as a date type.
    ''' </summary>
    Public Property cGeburtstag As String
    Public Property cWWW As String
    Public Property cSperre As String
    Public Property cPostID As String
    ''' <summary>
    ''' In the record, nDrittland directly follows this column. It has no property and always
    ''' receives the byte 0.
    ''' </summary>
    Public Property kKundenGruppe As Integer?
    Public Property nZahlungsziel As Integer?
    Public Property kSprache As Integer?
    Public Property cISO As String
    Public Property cBundesland As String
    Public Property cHerkunft As String
    Public Property cKassenKunde As String
    Public Property cHRNr As String
    Public Property kZahlungsart As Integer?
    Public Property nDebitorennr As Integer?
    Public Property cSteuerNr As String
    Public Property nKreditlimit As Integer?
    Public Property kKundenDrucktext As Integer?
    ''' <summary>
    ''' Byte properties go to TinyInt columns, which cover 0 to 255, the same range as Byte, so
    ''' every value fits.
    ''' </summary>
    Public Property nMahnstopp As Byte
    Public Property nMahnrhythmus As Integer
    Public Property kFirma As Byte
    Public Property fProvision As Decimal?
    Public Property nVertreter As Byte
    Public Property fSkonto As Decimal
    Public Property nSkontoInTagen As Integer

    ''' <summary>
    ''' Builds a new record on each call. The metadata is declared first, then every property is
    ''' written in one SetValues call.
    ''' </summary>
    Public Function ToDataRecord() As SqlDataRecord
        ' The order of these SqlMetaData entries fixes each column's ordinal. Lengths on VarChar
        ' and Char entries are the maximum sizes the record accepts.
        Dim itm As New SqlDataRecord(
            New SqlMetaData("kInternalId", Data.SqlDbType.Int, True, False, Data.SqlClient.SortOrder.Unspecified, -1),
            New SqlMetaData("kInetKunde", Data.SqlDbType.Int),
            New SqlMetaData("kKundenKategorie", Data.SqlDbType.Int),
            New SqlMetaData("cKundenNr", Data.SqlDbType.VarChar, 30),
            New SqlMetaData("cFirma", Data.SqlDbType.VarChar, 128),
            New SqlMetaData("cAnrede", Data.SqlDbType.VarChar, 30),
            New SqlMetaData("cTitel", Data.SqlDbType.VarChar, 64),
            New SqlMetaData("cVorname", Data.SqlDbType.VarChar, 126),
            New SqlMetaData("cName", Data.SqlDbType.VarChar, 126),
            New SqlMetaData("cStrasse", Data.SqlDbType.VarChar, 255),
            New SqlMetaData("cPLZ", Data.SqlDbType.VarChar, 24),
            New SqlMetaData("cOrt", Data.SqlDbType.VarChar, 64),
            New SqlMetaData("cLand", Data.SqlDbType.VarChar, 64),
            New SqlMetaData("cTel", Data.SqlDbType.VarChar, 30),
            New SqlMetaData("cFax", Data.SqlDbType.VarChar, 30),
            New SqlMetaData("cEMail", Data.SqlDbType.VarChar, 255),
            New SqlMetaData("dErstellt", Data.SqlDbType.DateTime),
            New SqlMetaData("cMobil", Data.SqlDbType.VarChar, 30),
            New SqlMetaData("fRabatt", Data.SqlDbType.Decimal, 25, 13),
            New SqlMetaData("cUSTID", Data.SqlDbType.VarChar, 20),
            New SqlMetaData("cNewsletter", Data.SqlDbType.VarChar, 1),
            New SqlMetaData("cZusatz", Data.SqlDbType.VarChar, 60),
            New SqlMetaData("cEbayName", Data.SqlDbType.VarChar, 60),
            New SqlMetaData("kBuyer", Data.SqlDbType.Int),
            New SqlMetaData("cAdressZusatz", Data.SqlDbType.VarChar, 255),
            New SqlMetaData("cGeburtstag", Data.SqlDbType.VarChar, 10),
            New SqlMetaData("cWWW", Data.SqlDbType.VarChar, 255),
            New SqlMetaData("cSperre", Data.SqlDbType.VarChar, 1),
            New SqlMetaData("cPostID", Data.SqlDbType.VarChar, 255),
            New SqlMetaData("kKundenGruppe", Data.SqlDbType.Int),
            New SqlMetaData("nDrittland", Data.SqlDbType.TinyInt),
            New SqlMetaData("nZahlungsziel", Data.SqlDbType.Int),
            New SqlMetaData("kSprache", Data.SqlDbType.Int),
            New SqlMetaData("cISO", Data.SqlDbType.VarChar, 5),
            New SqlMetaData("cBundesland", Data.SqlDbType.VarChar, 255),
            New SqlMetaData("cHerkunft", Data.SqlDbType.VarChar, 255),
            New SqlMetaData("cKassenKunde", Data.SqlDbType.Char, 1),
            New SqlMetaData("cHRNr", Data.SqlDbType.VarChar, 255),
            New SqlMetaData("kZahlungsart", Data.SqlDbType.Int),
            New SqlMetaData("nDebitorennr", Data.SqlDbType.Int),
            New SqlMetaData("cSteuerNr", Data.SqlDbType.VarChar, 255),
            New SqlMetaData("nKreditlimit", Data.SqlDbType.Int),
            New SqlMetaData("kKundenDrucktext", Data.SqlDbType.Int),
            New SqlMetaData("nMahnstopp", Data.SqlDbType.TinyInt),
            New SqlMetaData("nMahnrhythmus", Data.SqlDbType.Int),
            New SqlMetaData("kFirma", Data.SqlDbType.TinyInt),
            New SqlMetaData("fProvision", Data.SqlDbType.Decimal, 25, 13),
            New SqlMetaData("nVertreter", Data.SqlDbType.TinyInt),
            New SqlMetaData("fSkonto", Data.SqlDbType.Decimal, 25, 13),
            New SqlMetaData("nSkontoInTagen", Data.SqlDbType.Int)
        )

        ' SetValues assigns purely by position, so this list must follow the metadata order
        ' exactly. To add a field, insert both its metadata and its value at the same index. The
        ' CByte(0) in 31st place fills nDrittland.
        itm.SetValues(
            Me.kInternalId,
            Me.kInetKunde,
            Me.kKundenKategorie,
            Me.cKundenNr,
            Me.cFirma,
            Me.cAnrede,
            Me.cTitel,
            Me.cVorname,
            Me.cName,
            Me.cStrasse,
            Me.cPLZ,
            Me.cOrt,
            Me.cLand,
            Me.cTel,
            Me.cFax,
            Me.cEMail,
            Me.dErstellt,
            Me.cMobil,
            Me.fRabatt,
            Me.cUSTID,
            Me.cNewsletter,
            Me.cZusatz,
            Me.cEbayName,
            Me.kBuyer,
            Me.cAdressZusatz,
            Me.cGeburtstag,
            Me.cWWW,
            Me.cSperre,
            Me.cPostID,
            Me.kKundenGruppe,
            CByte(0),
            Me.nZahlungsziel,
            Me.kSprache,
            Me.cISO,
            Me.cBundesland,
            Me.cHerkunft,
            Me.cKassenKunde,
            Me.cHRNr,
            Me.kZahlungsart,
            Me.nDebitorennr,
            Me.cSteuerNr,
            Me.nKreditlimit,
            Me.kKundenDrucktext,
            Me.nMahnstopp,
            Me.nMahnrhythmus,
            Me.kFirma,
            Me.fProvision,
            Me.nVertreter,
            Me.fSkonto,
            Me.nSkontoInTagen
        )

        ' The caller receives a record with all 50 columns set.
        Return itm
    End Function

End Class
End Namespace
