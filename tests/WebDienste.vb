' Test helper: the web service stand-in in this process, on a free port, with the data folder
' of stubs/WebServices, and welvoLia's address settings pointed at it.
Public Class WebDienste
    Implements IDisposable

    Public ReadOnly Dienste As WebServices.Dienste
    Public ReadOnly Daten As String

    Public Sub New()
        Daten = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(WebDienste).Assembly.Location), "..", "..", "..", "..", "stubs", "WebServices", "daten"))
        Dienste = New WebServices.Dienste(0, Daten)
        Dim basis As String = "http://127.0.0.1:" & Dienste.Port
        Dim einstellungen = Type.GetType("welvoLia.My.MySettings, welvoLia").GetProperty("Default").GetValue(Nothing)
        For Each e In {({"FloraAtHomeUrl", basis & "/floraathome/v2.0"}), ({"TalraVanUrl", basis & "/talravan"}), ({"MarktplatzHubUrl", basis & "/hub/{0}"}), ({"ShopsyncUrl", basis & "/shopsync"})}
            CallByName(einstellungen, "Item", CallType.Let, e(0), e(1))
        Next
    End Sub

    ''' <summary>A further stand-in whose Mirakl serves copies of the data folder's first order,
    ''' each changed by the action with its number.</summary>
    Public Function MiraklMit(ByVal anzahl As Integer, ByVal aendern As Action(Of Integer, Newtonsoft.Json.Linq.JToken)) As WebServices.Dienste
        Dim ordner As String = IO.Path.Combine(IO.Path.GetTempPath(), "sylador-mirakl-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(ordner)
        Dim vorlage = Newtonsoft.Json.Linq.JArray.Parse(IO.File.ReadAllText(IO.Path.Combine(Daten, "mirakl-bestellungen.json")))(0)
        Dim liste As New Newtonsoft.Json.Linq.JArray
        For i As Integer = 1 To anzahl
            Dim o = vorlage.DeepClone()
            aendern(i, o)
            liste.Add(o)
        Next
        IO.File.WriteAllText(IO.Path.Combine(ordner, "mirakl-bestellungen.json"), liste.ToString())
        Return New WebServices.Dienste(0, ordner)
    End Function

    Public ReadOnly Property Adresse As String
        Get
            Return "http://127.0.0.1:" & Dienste.Port
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Dienste.Beenden()
    End Sub
End Class
