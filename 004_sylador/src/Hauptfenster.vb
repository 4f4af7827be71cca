''' <summary>
''' The main window: one button for each window of the program, and an exit.
''' </summary>
Public Class Hauptfenster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The window is sized so that the 280-wide buttons fit inside its 320 width, minus the panel's
    ''' 10 padding on each side.
    ''' </summary>
    Public Sub New()
        Text = "sylador"
        Size = New Size(320, 420)
        StartPosition = FormStartPosition.CenterScreen
        ' A top-down FlowLayoutPanel stacks the buttons in the order they are added, so the list
        ' below sets the order on screen.
        Dim liste As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(10)}
        Controls.Add(liste)
        ' Each entry pairs a button caption with the action it runs. "Automatischer Abgleich"
        ' opens no window; it calls the connector with the welvoLia.Basis connection values, which
        ' the start fills before this window is built.
        Dim eintraege As New List(Of KeyValuePair(Of String, Action)) From {
            New KeyValuePair(Of String, Action)("Marktplätze und Dropshipping", Sub() Zeigen(New welvoLia.frmPlattformen())),
            New KeyValuePair(Of String, Action)("Artikelabgleich", Sub() Zeigen(New welvoLia.frmArtikel())),
            New KeyValuePair(Of String, Action)("Automatischer Abgleich", Sub() welvoLia.Basis.ConnectorAufruf(welvoLia.Basis.dbString, welvoLia.Basis.dbServer, welvoLia.Basis.dbName, welvoLia.Basis.dbUser, welvoLia.Basis.dbPasswort)),
            New KeyValuePair(Of String, Action)("Plattform-Einstellungen", Sub() Zeigen(New garleDor.frmPlattformen())),
            New KeyValuePair(Of String, Action)("duo-spiel", Sub() Zeigen(New Automat())),
            New KeyValuePair(Of String, Action)("Shop löschen", Sub() Zeigen(New vbShopDelete())),
            New KeyValuePair(Of String, Action)("Info", Sub() Zeigen(New diaHilfe())),
            New KeyValuePair(Of String, Action)("Beenden", Sub() Close())}
        For Each eintrag In eintraege
            Dim knopf As New Button With {.Text = eintrag.Key, .Width = 280, .Height = 36}
            Dim aktion As Action = eintrag.Value
            ' The handler ignores the sender and event arguments and only runs the action of its
            ' own entry.
            AddHandler knopf.Click, Sub() aktion()
            liste.Controls.Add(knopf)
        Next
    End Sub

    ''' <summary>
    ''' ShowDialog is modal, so the main window stays blocked until the opened window closes.
    ''' </summary>
    Private Shared Sub Zeigen(ByVal fenster As Form)
        fenster.ShowDialog()
    End Sub
End Class
