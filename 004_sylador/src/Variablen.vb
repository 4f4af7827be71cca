''' <summary>
''' Values that the start sets once for the whole program.
''' </summary>
Public Module Variablen
    ''' <summary>Connection string of the JTL database.</summary>
    Public DatenbankString As String
    Public dbString As String
    ''' <summary>The schema version that the last DBUpdaten step writes.</summary>
    Public verBRA As String = "1.1.0.3"
    ''' <summary>Version of the JTL-Wawi database (dbo.tVersion).</summary>
    Public WawiVers As String
End Module
