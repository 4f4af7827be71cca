' P10: pelmeRa's database helpers and interface settings, through the SQL Server stand-in.
Public Class PelmeRaBasis
    Implements IClassFixture(Of Datenbank)

    Private ReadOnly db As Datenbank

    Public Sub New(ByVal db As Datenbank)
        Me.db = db
        ' If the version table is missing, the IF returns no row, dbAbfrageEinfach gives "", and
        ' the tables are created. Otherwise the fixture's existing tables are reused as they are.
        If pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "IF OBJECT_ID(N'dbo.SYLADOR_version','U') IS NOT NULL SELECT version FROM dbo.SYLADOR_version") = "" Then db.SyladorTabellenAnlegen()
    End Sub

    <Fact>
    Public Sub dbAbfrageEinfach_gibtLeerFuerKeineZeileUndNull()
        ' A query that matches no row gives an empty string, not Nothing and not an exception.
        Assert.Equal("", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT cName FROM dbo.tShop WHERE kShop = 999"))
        ' This row's var30 is NULL and also gives "". A caller of dbAbfrageEinfach therefore
        ' cannot tell NULL from a missing row.
        Assert.Equal("", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT var30 FROM dbo.SYLADOR_schnittstellen WHERE name = 'duo-spiel'"))
        Assert.Equal("Meine Firma", pelmeRa.Basis.dbAbfrageEinfach(db.Verbindung, "SELECT cName FROM dbo.tFirma WHERE kFirma = 1"))
    End Sub

    <Fact>
    Public Sub dbArrayList_behaeltDbNullUndArray1IstNieNothing()
        Dim zeilen As ArrayList = pelmeRa.Basis.dbArrayList(db.Verbindung, "SELECT name, var1, var30 FROM dbo.SYLADOR_schnittstellen WHERE name = 'intrastat'")
        Assert.Equal(1, zeilen.Count)
        ' Unlike dbAbfrageEinfach, dbArrayList keeps DBNull in the row, as the next assertion
        ' checks.
        Assert.Equal("Bitte Wählen", zeilen(0).Item(1))
        Assert.True(IsDBNull(zeilen(0)(2)))
        ' When no row matches, Array1 returns an empty array, never Nothing, so callers can read
        ' Length without a null check.
        Dim leer As Array = pelmeRa.Basis.Array1(db.Verbindung, "SELECT name FROM dbo.SYLADOR_schnittstellen WHERE name = 'gibt-es-nicht'")
        Assert.NotNull(leer)
        Assert.Equal(0, leer.Length)
    End Sub

    <Fact>
    Public Sub Schnittstellen_ladenZeileUndMeldenFehlendeAbgleichConfig()
        Dim zeile As Array = pelmeRa.Schnittstellen.SchnittstellenLaden(db.Verbindung, "duo-spiel")
        Assert.Equal("duo-spiel", zeile(0))
        Assert.Equal("adresse", zeile(4))
        ' An unknown interface name gives a marker string as element 0 instead of throwing.
        Assert.Equal("##unbekannte-schnittstelle-sylador##", pelmeRa.Schnittstellen.dbAbgleichConfig(db.Verbindung, "gibt-es-nicht")(0))
    End Sub

End Class
