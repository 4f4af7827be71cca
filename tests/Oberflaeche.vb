' Test helper: runs a window's own event handler and answers the message boxes it opens, as a
' user would, so that no box is left waiting.
Imports System.Reflection

Public Module Oberflaeche

    ''' <summary>Calls a Handles-method of the form, e.g. "cmdDelete_Click".</summary>
    Public Sub Klicken(ByVal fenster As Object, ByVal handler As String)
        fenster.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(fenster, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>Runs the form's search handler for the text, continuing from the current cell.</summary>
    Public Sub Suchen(ByVal fenster As Object, ByVal handler As String, ByVal text As String)
        fenster.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fenster, {Nothing, New Zuby.ADGV.AdvancedDataGridViewSearchToolBarSearchEventArgs With {.ValueToSearch = text}})
    End Sub

    ''' <summary>A control of the form by its Designer name.</summary>
    Public Function Element(ByVal fenster As Object, ByVal name As String) As Object
        Return fenster.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(fenster)
    End Function

    ''' <summary>
    ''' Runs the action; every message box it opens is answered with the first of the button
    ''' texts that it shows. Returns the texts of the boxes.
    ''' </summary>
    Public Function MitAntwort(ByVal aktion As Action, ParamArray antworten As String()) As List(Of String)
        Dim texte As New List(Of String)
        Dim uhr As New Timer With {.Interval = 100}
        AddHandler uhr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     If Not f.GetType().FullName.Contains("MessageBox") Then Continue For
                                     Dim knoepfe = Alle(f).OfType(Of Button)().ToList()
                                     Dim knopf = knoepfe.FirstOrDefault(Function(b) antworten.Any(Function(a) b.Text.Replace("&", "").Equals(a, StringComparison.OrdinalIgnoreCase)))
                                     If knopf Is Nothing Then knopf = knoepfe.FirstOrDefault()
                                     Dim feld = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                     texte.Add(If(feld Is Nothing, f.Text, CStr(feld.GetValue(f))))
                                     knopf?.PerformClick()
                                 Next
                             End Sub
        uhr.Start()
        Try
            aktion()
        Finally
            uhr.Stop()
        End Try
        Return texte
    End Function

    ''' <summary>Runs the action and closes the first window of type T that it opens; returns it.</summary>
    Public Function Geoeffnet(Of T As Form)(ByVal aktion As Action) As T
        Dim fenster As T = Nothing
        Dim uhr As New Timer With {.Interval = 100}
        AddHandler uhr.Tick, Sub()
                                 Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                 If f IsNot Nothing AndAlso fenster Is Nothing Then
                                     fenster = f
                                     f.Close()
                                 End If
                             End Sub
        uhr.Start()
        Try
            aktion()
        Finally
            uhr.Stop()
        End Try
        Return fenster
    End Function

    ''' <summary>Runs the action; the file dialog it opens saves to the given path.</summary>
    Public Sub MitDateiname(ByVal dialog As FileDialog, ByVal pfad As String, ByVal aktion As Action)
        Dim uhr As New Timer With {.Interval = 200}
        AddHandler uhr.Tick, Sub()
                                 Dim felder = BindingFlags.NonPublic Or BindingFlags.Instance
                                 Dim form = CType(GetType(FileDialog).GetField("form", felder).GetValue(dialog), Form)
                                 If form Is Nothing OrElse Not form.Visible Then Return
                                 uhr.Stop()
                                 CType(GetType(FileDialog).GetField("fileNameComboBox", felder).GetValue(dialog), ComboBox).Text = pfad
                                 CType(GetType(FileDialog).GetField("openSaveButton", felder).GetValue(dialog), Button).PerformClick()
                             End Sub
        uhr.Start()
        Try
            aktion()
        Finally
            uhr.Stop()
        End Try
    End Sub

    Private Function Alle(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(Alle(k)))
    End Function

End Module
