''' <summary>
''' Holds database connection settings in shared fields, which two entry points fill in. Each call
''' overwrites the five values set by any earlier call and then creates a frmAutomatikWorker.
''' ConnectorAufruf shows the form as a modal dialog, ConnectorHintergrund does not show it, and
''' both return True.
''' </summary>
Public Class Basis
    Public Shared Plattformen As Array = {"talravan", "TDEU-Halle"}

    Public Shared dbString As String
    Public Shared dbServer As String
    Public Shared dbName As String
    Public Shared dbUser As String
    Public Shared dbPasswort As String
    Public Shared ERPSystem As String
    Public Shared ERPVersion As String

    Public Shared Function ConnectorAufruf(ByVal dbStringIMP As String, ByVal dbServerIMP As String, ByVal dbNameIMP As String, ByVal dbUserIMP As String, ByVal dbPasswortIMP As String)
        dbString = dbStringIMP
        dbServer = dbServerIMP
        dbName = dbNameIMP
        dbUser = dbUserIMP
        dbPasswort = dbPasswortIMP

        Dim Worker As New frmAutomatikWorker
        ' ShowDialog blocks until the form closes, so True is returned only afterwards.
        Worker.ShowDialog()
        Return True
    End Function
    Public Shared Function ConnectorHintergrund(ByVal dbStringIMP As String, ByVal dbServerIMP As String, ByVal dbNameIMP As String, ByVal dbUserIMP As String, ByVal dbPasswortIMP As String)
        dbString = dbStringIMP
        dbServer = dbServerIMP
        dbName = dbNameIMP
        dbUser = dbUserIMP
        dbPasswort = dbPasswortIMP

        ' The form is constructed but never shown, so this returns True at once.
        Dim Worker As New frmAutomatikWorker
        Return True
    End Function


End Class
