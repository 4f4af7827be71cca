' Stand-in for JTL-Wawi's SQL Server: a small TDS 7.4 server that Mono's SqlClient talks to
' unchanged. It runs the statements on SQLite (see SqlAusfuehrung) and serves the JTL stored
' procedures the code calls (see Prozeduren). A new database file gets the schema of jtl.sql.
' Start: mono SqlServer.exe [port, default 14330] [SQLite file, default jtl.db]
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class TdsServer

    Private ReadOnly _listener As TcpListener
    Public ReadOnly Property DateiPfad As String
    Public ReadOnly Property Port As Integer

    Public Sub New(ByVal port As Integer, ByVal dateiPfad As String)
        Me.DateiPfad = IO.Path.GetFullPath(dateiPfad)
        _listener = New TcpListener(IPAddress.Loopback, port)
        _listener.Start()
        Me.Port = CType(_listener.LocalEndpoint, IPEndPoint).Port
        SqlAusfuehrung.DatenbankAnlegen(Me.DateiPfad)
        Dim t As New Thread(AddressOf Annehmen) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub Annehmen()
        Try
            Do
                Dim client As TcpClient = _listener.AcceptTcpClient()
                Dim v As New TdsVerbindung(client, DateiPfad)
                Dim t As New Thread(AddressOf v.Bedienen) With {.IsBackground = True}
                t.Start()
            Loop
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        Catch ex As InvalidOperationException
        End Try
    End Sub

    Public Sub Beenden()
        _listener.Stop()
    End Sub

    Public Shared Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 14330)
        Dim datei As String = If(args.Length > 1, args(1), "jtl.db")
        Dim server As New TdsServer(port, datei)
        Console.WriteLine("SQL Server stand-in on 127.0.0.1," & server.Port & ", database " & server.DateiPfad)
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Class
