' Shows the status of queued requests when the form loads, walking the shared StatusFensterList
' that callers fill through AddStatusFenster beforehand. For a dropshipping order from JTL it
' loads the order header, position and delivery address rows, and for Flora@Home it builds a JSON
' order body from them. It then fills the labels, the log list and the JSON text box. The fields
' persist across loop iterations, so with several entries the title, labels, log and JSON of the
' last entry are what remain visible.
Imports pelmeRa

Public Class frmStatusWindow

    ''' <summary>
    ''' Shared by every instance and Nothing until the first AddStatusFenster call; this form never
    ''' clears it, so entries accumulate across openings.
    ''' </summary>
    Public Shared StatusFensterList As List(Of StatusFenster)
    ''' <summary>
    ''' These fields carry over between loop iterations; an entry with another Art or ERP system
    ''' still shows the previous entry's data and JSON.
    ''' </summary>
    Private VorgangsArt As String = ""
    Private LoggingArt As String = ""
    Private VorgangsArray As New ArrayList
    Private OrderData As New ArrayList
    Private OrderPositionData As New ArrayList
    Private OrderDeliveryAdress As New ArrayList
    Private JSONBody As String = ""

    Private Sub frmStatusWindow_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not StatusFensterList Is Nothing Then
            For Each StatusFenster As StatusFenster In StatusFensterList
                Select Case StatusFenster.Art
                    Case "DropshippingOrder"
                        VorgangsArt = "Dropshipping Bestellung"
                        LoggingArt = "OrderUpload"

                        Select Case StatusFenster.ERPSystem
                            Case "JTL"
                                ' All three queries are keyed by the entry's ID and replace the
                                ' earlier arrays.
                                OrderData = dbArrayList(dbString, modDbAbfragenJTL.OrderDataString(StatusFenster.ID))
                                OrderPositionData = dbArrayList(dbString, modDbAbfragenJTL.OrderPositionDataString(StatusFenster.ID))
                                OrderDeliveryAdress = dbArrayList(dbString, modDbAbfragenJTL.OrderDeliveryAdressString(StatusFenster.ID))
                            Case Else
                                Exit Select
                        End Select

                        Select Case StatusFenster.Plattform
                            Case "Flora@Home"
                                ' JSON is built only when header and address rows exist; positions
                                ' may be empty.
                                If OrderData.Count > 0 AndAlso OrderDeliveryAdress.Count > 0 Then JSONBody = clFloraAtHome.CreateOrderJSONBody(OrderData, OrderPositionData, OrderDeliveryAdress)

                            Case Else
                                Exit Select
                        End Select

                    Case Else
                        Exit Select
                End Select

                ' The title uses the ID even when VorgangsArt is empty, e.g. "Status für:  - 123".
                Me.Text = "Status für: " & VorgangsArt & " - " & StatusFenster.ID

                ' Without a row in both the order data and the delivery address the labels stay
                ' empty. The name label joins columns 0, 2 and 3 of the first address row as "c0 -
                ' c2 c3".
                If OrderData.Count > 0 AndAlso OrderDeliveryAdress.Count > 0 Then BaueLabels(OrderDeliveryAdress(0)(0) & " - " & OrderDeliveryAdress(0)(2) & " " & OrderDeliveryAdress(0)(3), VorgangsArt, OrderData(0)(0))
                ' The ListView is cleared on each call, so only the last entry's log rows stay.
                StatusList(LoggingArt, StatusFenster.ID)

                txtJSON.Text = JSONBody
            Next
        End If
    End Sub

    Private Sub BaueLabels(Name As String, Objekt As String, nummer As String)
        lblName.Text = Name
        lblNummer.Text = nummer
        lblObjekt.Text = Objekt
    End Sub

    ''' <summary>
    ''' Fills the log tab with the SYLADOR_tLogging rows of the process and its ID, oldest first.
    ''' </summary>
    Private Sub StatusList(cVorgang As String, cVorgangID As String)
        ListView1.Items.Clear()
        Using cn As New SqlClient.SqlConnection(dbString)
            cn.Open()
            Using cmd As New SqlClient.SqlCommand("SELECT cVorgang, cStatus, cMessage, dErstellt FROM dbo.SYLADOR_tLogging WHERE cVorgang = @cVorgang AND cVorgangID = @cVorgangID ORDER BY dErstellt, kID", cn)
                cmd.Parameters.AddWithValue("@cVorgang", cVorgang)
                cmd.Parameters.AddWithValue("@cVorgangID", cVorgangID)
                Using dr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        ' Columns follow the SELECT order; DBNull values become empty strings
                        ' through ToString.
                        ListView1.Items.Add(New ListViewItem({dr(0).ToString(), dr(1).ToString(), dr(2).ToString(), dr(3).ToString()}))
                    End While
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Describes one request; Art picks the process, ERPSystem and Plattform pick the query and
    ''' JSON builders.
    ''' </summary>
    Class StatusFenster
        Property Art As String
        Property ID As String
        Property ERPSystem As String
        Property KanalName As String
        Property Plattform As String
    End Class

    ''' <summary>
    ''' Creates the list on first use and appends without checking for duplicates; it returns no
    ''' value.
    ''' </summary>
    Shared Function AddStatusFenster(Feedback As StatusFenster)
        If StatusFensterList Is Nothing Then StatusFensterList = New List(Of StatusFenster)
        Call StatusFensterList.Add(Feedback)
    End Function

End Class
