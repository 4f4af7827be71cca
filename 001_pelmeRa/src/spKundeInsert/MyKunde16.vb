Imports Microsoft.SqlServer.Server
Imports System.Data.SqlClient
Imports System.Data.SqlTypes


Namespace spKundeInsert
    ''' <summary>
    ''' Holds one customer's data and turns it into a single SqlDataRecord, in the column layout the
    ''' customer-insert procedure receives.
    ''' </summary>
    Public Class MyKunde16
        ''' <summary>
        ''' Its column metadata asks the server to use its default value, marks the column as not a
        ''' unique key and gives it no sort order. It is also the only Integer property that is not
        ''' Nullable, so an unset instance sends 0.
        ''' </summary>
        Public Property kInternalId As Integer

        ''' <summary>
        ''' Nullable, so an unset value stays Nothing instead of becoming 0. kKundenKategorie,
        ''' kBuyer, kKundenGruppe and the other Nullable(Of Integer) properties behave the same way.
        ''' </summary>
        Public Property kInetKunde As Nullable(Of Integer)

        Public Property kKundenKategorie As Nullable(Of Integer)

        ''' <summary>
        ''' Sent as VarChar(30). Each string property has its own limit in ToDataRecord, ranging
        ''' from 1 to 255 characters.
        ''' </summary>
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
        ''' Goes to a SQL datetime column, which only holds dates from the year 1753 onward, a
        ''' narrower range than a .NET DateTime allows.
        ''' </summary>
        Public Property dErstellt As Nullable(Of DateTime)

        Public Property cMobil As String

        ''' <summary>
        ''' Sent as Decimal(25, 13), which leaves 12 digits before the point and 13 after it. For
        ''' example, 3.5 is stored as 3.5000000000000. fProvision and fSkonto use the same precision
        ''' and scale.
        ''' </summary>
        Public Property fRabatt As Decimal

        Public Property cUSTID As String

        ''' <summary>
        ''' The column is VarChar(1), so only a single character fits. cSperre has the same limit.
        ''' </summary>
        Public Property cNewsletter As String

        Public Property cZusatz As String

        Public Property cEbayName As String

        Public Property kBuyer As Nullable(Of Integer)

        Public Property cAdressZusatz As String

        ''' <summary>
        ''' Kept as text in a VarChar(10) column. A date written as "1980-05-17" uses exactly those
        ''' 10 characters.
        ''' </summary>
        Public Property cGeburtstag As String

        Public Property cWWW As String

        Public Property cSperre As String

        Public Property cPostID As String

        Public Property kKundenGruppe As Nullable(Of Integer)

        Public Property nZahlungsziel As Nullable(Of Integer)

        Public Property kSprache As Nullable(Of Integer)

        ''' <summary>
        ''' The column is VarChar(5).
        ''' </summary>
        Public Property cISO As String

        Public Property cBundesland As String

        Public Property cHerkunft As String

        ''' <summary>
        ''' Unlike the other one-character fields, this one is sent as fixed-length Char(1) rather
        ''' than VarChar.
        ''' </summary>
        Public Property cKassenKunde As String

        Public Property cHRNr As String

        Public Property kZahlungsart As Nullable(Of Integer)

        Public Property nDebitorennr As Nullable(Of Integer)

        Public Property cSteuerNr As String

        Public Property nKreditlimit As Nullable(Of Integer)

        Public Property kKundenDrucktext As Nullable(Of Integer)

        ''' <summary>
        ''' A Byte property mapped to TinyInt, so values run from 0 to 255. kFirma and nVertreter
        ''' use the same mapping.
        ''' </summary>
        Public Property nMahnstopp As Byte

        Public Property nMahnrhythmus As Integer

        Public Property kFirma As Byte

        ''' <summary>
        ''' Unlike fRabatt and fSkonto, this decimal is Nullable and may be left as Nothing.
        ''' </summary>
        Public Property fProvision As Nullable(Of Decimal)

        Public Property nVertreter As Byte

        Public Property fSkonto As Decimal

        ''' <summary>
        ''' This is the last of the 49 columns. Any new property must be added at the end of both
        ''' the metadata list and the SetValues call, or at matching positions in each.
        ''' </summary>
        Public Property nSkontoInTagen As Integer


        ''' <summary>
        ''' Builds a new record on every call, so the caller owns the result.
        ''' </summary>
        Public Function ToDataRecord() As SqlDataRecord
            ' The metadata fixes each column's name, SQL type, and length or precision. These
            ' define the shape of the record that SetValues fills.
            Dim myKunden As New SqlDataRecord(
    New SqlMetaData("kInternalId", SqlDbType.Int, True, False, SortOrder.Unspecified, -1),
   New SqlMetaData("kInetKunde", SqlDbType.Int),
   New SqlMetaData("kKundenKategorie", SqlDbType.Int),
   New SqlMetaData("cKundenNr", SqlDbType.VarChar, 30),
   New SqlMetaData("cFirma", SqlDbType.VarChar, 128),
   New SqlMetaData("cAnrede", SqlDbType.VarChar, 30),
   New SqlMetaData("cTitel", SqlDbType.VarChar, 64),
   New SqlMetaData("cVorname", SqlDbType.VarChar, 126),
   New SqlMetaData("cName", SqlDbType.VarChar, 126),
   New SqlMetaData("cStrasse", SqlDbType.VarChar, 255),
   New SqlMetaData("cPLZ", SqlDbType.VarChar, 24),
   New SqlMetaData("cOrt", SqlDbType.VarChar, 64),
   New SqlMetaData("cLand", SqlDbType.VarChar, 64),
   New SqlMetaData("cTel", SqlDbType.VarChar, 30),
   New SqlMetaData("cFax", SqlDbType.VarChar, 30),
   New SqlMetaData("cEMail", SqlDbType.VarChar, 255),
   New SqlMetaData("dErstellt", SqlDbType.DateTime),
   New SqlMetaData("cMobil", SqlDbType.VarChar, 30),
   New SqlMetaData("fRabatt", SqlDbType.Decimal, 25, 13),
   New SqlMetaData("cUSTID", SqlDbType.VarChar, 20),
   New SqlMetaData("cNewsletter", SqlDbType.VarChar, 1),
   New SqlMetaData("cZusatz", SqlDbType.VarChar, 60),
   New SqlMetaData("cEbayName", SqlDbType.VarChar, 60),
   New SqlMetaData("kBuyer", SqlDbType.Int),
   New SqlMetaData("cAdressZusatz", SqlDbType.VarChar, 255),
   New SqlMetaData("cGeburtstag", SqlDbType.VarChar, 10),
   New SqlMetaData("cWWW", SqlDbType.VarChar, 255),
   New SqlMetaData("cSperre", SqlDbType.VarChar, 1),
   New SqlMetaData("cPostID", SqlDbType.VarChar, 255),
   New SqlMetaData("kKundenGruppe", SqlDbType.Int),
   New SqlMetaData("nZahlungsziel", SqlDbType.Int),
   New SqlMetaData("kSprache", SqlDbType.Int),
   New SqlMetaData("cISO", SqlDbType.VarChar, 5),
   New SqlMetaData("cBundesland", SqlDbType.VarChar, 255),
   New SqlMetaData("cHerkunft", SqlDbType.VarChar, 255),
   New SqlMetaData("cKassenKunde", SqlDbType.Char, 1),
   New SqlMetaData("cHRNr", SqlDbType.VarChar, 255),
   New SqlMetaData("kZahlungsart", SqlDbType.Int),
   New SqlMetaData("nDebitorennr", SqlDbType.Int),
   New SqlMetaData("cSteuerNr", SqlDbType.VarChar, 255),
   New SqlMetaData("nKreditlimit", SqlDbType.Int),
   New SqlMetaData("kKundenDrucktext", SqlDbType.Int),
   New SqlMetaData("nMahnstopp", SqlDbType.TinyInt),
   New SqlMetaData("nMahnrhythmus", SqlDbType.Int),
   New SqlMetaData("kFirma", SqlDbType.TinyInt),
   New SqlMetaData("fProvision", SqlDbType.Decimal, 25, 13),
   New SqlMetaData("nVertreter", SqlDbType.TinyInt),
   New SqlMetaData("fSkonto", SqlDbType.Decimal, 25, 13),
   New SqlMetaData("nSkontoInTagen", SqlDbType.Int)
)

            ' SetValues is positional, so the order of arguments must match the column order above
            ' exactly, 49 values for 49 columns. If a property is moved or added in one list and
            ' not the other, values land in the wrong columns, or fail to convert.
            myKunden.SetValues(Me.kInternalId, Me.kInetKunde, Me.kKundenKategorie, Me.cKundenNr, Me.cFirma, Me.cAnrede, Me.cTitel, Me.cVorname, Me.cName, Me.cStrasse, Me.cPLZ, Me.cOrt, Me.cLand, Me.cTel, Me.cFax, Me.cEMail, Me.dErstellt, Me.cMobil, Me.fRabatt, Me.cUSTID, Me.cNewsletter, Me.cZusatz, Me.cEbayName, Me.kBuyer, Me.cAdressZusatz, Me.cGeburtstag, Me.cWWW, Me.cSperre, Me.cPostID, Me.kKundenGruppe, Me.nZahlungsziel, Me.kSprache, Me.cISO, Me.cBundesland, Me.cHerkunft, Me.cKassenKunde, Me.cHRNr, Me.kZahlungsart, Me.nDebitorennr, Me.cSteuerNr, Me.nKreditlimit, Me.kKundenDrucktext, Me.nMahnstopp, Me.nMahnrhythmus, Me.kFirma, Me.fProvision, Me.nVertreter, Me.fSkonto, Me.nSkontoInTagen)

            ' The record holds the values as they were at the time of the call. Changing
            ' properties afterwards does not alter it, so call ToDataRecord again to get a fresh
            ' record.
            Return myKunden
        End Function

    End Class
End Namespace
