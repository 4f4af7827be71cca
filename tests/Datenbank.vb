' Test helper: the SQL Server stand-in in this process, on a free port, with a new database.
Public Class Datenbank
    Implements IDisposable

    Public ReadOnly Server As SqlServer.TdsServer
    Public ReadOnly Verbindung As String
    Private ReadOnly _datei As String

    Public Sub New()
        _datei = IO.Path.Combine(IO.Path.GetTempPath(), "sylador-test-" & Guid.NewGuid().ToString("N") & ".db")
        Server = New SqlServer.TdsServer(0, _datei)
        Verbindung = "Data Source=127.0.0.1," & Server.Port & ";Initial Catalog=eazybusiness;User ID=sa;Password=sylador;Connect Timeout=10;Pooling=false"
    End Sub

    ''' <summary>Runs the program's own migration chain, as the start does on a new database.</summary>
    Public Sub SyladorTabellenAnlegen()
        sylador.Variablen.DatenbankString = Verbindung
        Dim schritte As New sylador.DBUpdaten()
        schritte.V1()
    End Sub

    ''' <summary>Sets welvoLia.Basis as the program's start does.</summary>
    Public Sub WelvoLiaVerbinden()
        welvoLia.Basis.dbString = Verbindung
        welvoLia.Basis.dbServer = "127.0.0.1," & Server.Port
        welvoLia.Basis.dbName = "eazybusiness"
        welvoLia.Basis.dbUser = "sa"
        welvoLia.Basis.dbPasswort = "sylador"
        welvoLia.Basis.ERPSystem = "JTL"
        welvoLia.Basis.ERPVersion = pelmeRa.JTL.getJTLdbVersion(Verbindung)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Beenden()
    End Sub
End Class
