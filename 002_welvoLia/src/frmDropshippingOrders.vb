' Lists dropshipping orders from SQL Server for a chosen interface and channel, and lets the user
' send one order, fetch its tracking or view its status. Picking an interface fills the channel
' list from SYLADOR_schnittstellen rows with var2 'DROP'. Picking a channel enables the status
' list and reloads; each status change reloads again and switches which action button is enabled.
' DatenNeuLaden turns the status into a code, builds the query and hands it to GetData, which
' fills a fresh table behind the shared BindingSource. Menu items only forward to the buttons.
Imports System.Data.SqlClient
Imports pelmeRa

Public Class frmDropshippingOrders
    Dim dt As New DataTable
    ''' <summary>
    ''' Holds the adapter of the latest load; GetData replaces it each time and ties a command
    ''' builder to it.
    ''' </summary>
    Dim da As SqlDataAdapter
    Dim ds As New DataSet
    ''' <summary>
    ''' The grid is bound to this once; reloads only swap its DataSource, so the grid never needs
    ''' rebinding.
    ''' </summary>
    Dim bs As New BindingSource

    Private Sub frmDropshippingOrders_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        adgvDropshippingOrders.DataSource = bs

        ' Channel and status stay locked until an interface, and then a channel, has been picked.
        cmbDropshippingKanalName.Enabled = False
        cmbStatus.Enabled = False

    End Sub

    Function OrderDatenLeeren()

        ' GetData rewrites this label after every load, even a failed one, so it then shows how
        ' many rows the grid still holds.
        lblDatensaetze.Text = "Datensätze: n/a"

    End Function

    Private Sub DatenNeuLaden()

        OrderDatenLeeren()

        Dim strStatus As String = "(Alle)"

        ' Maps the shown status to the code passed to the query builder, e.g. "Freigegeben" gives
        ' "650"; "(Alle)" and every other entry end up as "%".
        If cmbStatus.SelectedItem.ToString = "Offen" Then
            strStatus = "600"
        ElseIf cmbStatus.SelectedItem.ToString = "Freigegeben" Then
            strStatus = "650"
        ElseIf cmbStatus.SelectedItem.ToString = "Abgeschlossen" Then
            strStatus = "700"
        ElseIf cmbStatus.SelectedItem.ToString <> String.Empty Or cmbStatus.SelectedItem.ToString <> " " Or cmbStatus.SelectedItem.ToString = "(Alle)" Then
            strStatus = "%"
        End If


        ' While the first interface entry is selected nothing is loaded, and the grid keeps its
        ' previous rows.
        If cmbDropshippingInterface.SelectedIndex <> 0 And cmbDropshippingKanalName.SelectedItem.ToString <> String.Empty Then
            Dim alKanal As New ArrayList

            ' Single quotes are doubled so the names stay inside their SQL string literals.
            alKanal = dbArrayList(dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & Replace(cmbDropshippingKanalName.SelectedItem.ToString, "'", "''") & "' AND var1 = '" & Replace(CStr(cmbDropshippingInterface.SelectedItem), "'", "''") & "' AND var2 = 'DROP'")

            ' Only the first matching row is used. Its columns are taken by position 8 and 3, so
            ' the column order of SYLADOR_schnittstellen fixes what is passed here.
            GetData(BuildDropshippingOrdersListString(alKanal(0)(8).ToString(), alKanal(0)(3).ToString(), strStatus))

        End If


    End Sub

    Private Sub GetData(ByVal selectCommand As String)

        OrderDatenLeeren()

        Try

            ' A new adapter per call, built from the finished query text and the connection string
            ' dbString.
            da = New SqlDataAdapter(selectCommand, dbString)

            Dim cb As New SqlCommandBuilder(da)

            Dim tabelle As New DataTable
            ' Invariant culture keeps sorting and filtering of the table independent of the user's
            ' locale.
            tabelle.Locale = Globalization.CultureInfo.InvariantCulture

            da.Fill(tabelle)
            ' Swapping the source rebinds the grid to the new columns and rows.
            bs.DataSource = tabelle

            adgvDropshippingOrders.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader)
        Catch ex As SqlException
            MessageBox.Show("Für diese Abfrage gibt es keine Artikel.")
        End Try

        ' Refreshed after every load so the search toolbar offers the columns of the current
        ' query.
        Me.adgvDropshippingOrdersSearch.SetColumns(Me.adgvDropshippingOrders.Columns)

        lblDatensaetze.Text = "Datensätze: " & adgvDropshippingOrders.Rows.Count.ToString

    End Sub

    Private Sub adgvDropshippingOrdersSearch_Search(sender As Object, e As Zuby.ADGV.AdvancedDataGridViewSearchToolBarSearchEventArgs) Handles adgvDropshippingOrdersSearch.Search

        OrderDatenLeeren()

        Dim wrapped As Boolean = True
        Dim cell As DataGridViewCell = Nothing
        Dim startColumn As Integer = 0
        Dim startRow As Integer = 0

        'Get startint point
        If Not e.FromBegin AndAlso Me.adgvDropshippingOrders.CurrentCell IsNot Nothing Then
            ' Without FromBegin, the search starts at the cell after the current one, row by row.
            ' With 5 columns, current cell (row 2, column 4) gives a start at (row 3, column 0).
            ' Without a current cell the search starts at the first cell.
            Dim colFinish As Boolean = Me.adgvDropshippingOrders.CurrentCell.ColumnIndex + 1 >= Me.adgvDropshippingOrders.ColumnCount
            Dim rowFinish As Boolean = Me.adgvDropshippingOrders.CurrentCell.RowIndex + 1 >= Me.adgvDropshippingOrders.RowCount

            ' When the current cell is the very last cell, the search starts on that cell itself;
            ' with 3 rows and 5 columns, (2,4) stays (2,4).
            If (colFinish And rowFinish) Then
                startColumn = Me.adgvDropshippingOrders.CurrentCell.ColumnIndex
                startRow = Me.adgvDropshippingOrders.CurrentCell.RowIndex
            Else
                startColumn = If(colFinish, 0, Me.adgvDropshippingOrders.CurrentCell.ColumnIndex + 1)
                startRow = Me.adgvDropshippingOrders.CurrentCell.RowIndex + If(colFinish, 1, 0)
            End If
        End If

        'Searching from the starting point to the end of datagridview
        cell = Me.adgvDropshippingOrders.FindCell(e.ValueToSearch, If(Not (e.ColumnToSearch Is Nothing), e.ColumnToSearch.Name, Nothing), startRow, startColumn, e.WholeWord, e.CaseSensitive)
        'If the searching didn't start from the beginning and we didn't find the value then are there values in the rows before the starting cell (if wrapping is choosen)?
        If cell Is Nothing AndAlso wrapped Then
            'Searching from the beginning to the end of the datagridview
            cell = Me.adgvDropshippingOrders.FindCell(e.ValueToSearch, If(Not (e.ColumnToSearch Is Nothing), e.ColumnToSearch.Name, Nothing), 0, 0, e.WholeWord, e.CaseSensitive)
        End If

        ' If neither pass finds the value, the current cell and selection stay as they were.
        If Not cell Is Nothing Then Me.adgvDropshippingOrders.CurrentCell = cell

    End Sub

    Private Sub cmbDropshippingInterface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDropshippingInterface.SelectedIndexChanged

        ' Going back to the first entry only locks the channel list; its old names and the grid
        ' stay.
        If cmbDropshippingInterface.SelectedIndex <> 0 Then

            cmbDropshippingKanalName.Enabled = True
            ' Cleared first so channels of the previously chosen interface do not remain.
            cmbDropshippingKanalName.Items.Clear()

            Dim alKanalnamen As Array = Array1(dbString, "SELECT name FROM dbo.SYLADOR_schnittstellen WHERE var1 = '" & Replace(cmbDropshippingInterface.SelectedItem.ToString, "'", "''") & "' AND var2 = 'DROP'")

            ' With no matching rows the channel list is left empty but enabled.
            If alKanalnamen.GetLength(0) > 0 Then

                Dim i As Integer = alKanalnamen.GetLength(0)
                i -= 1
                For ix = 0 To i

                    cmbDropshippingKanalName.Items.Add(alKanalnamen(ix))

                Next

            End If

        Else

            cmbDropshippingKanalName.Enabled = False

            Exit Sub

        End If

    End Sub

    Private Sub cmbDropshippingKanalName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDropshippingKanalName.SelectedIndexChanged

        ' Only a non-blank channel name unlocks the status list and triggers a load.
        If cmbDropshippingKanalName.SelectedItem IsNot Nothing AndAlso cmbDropshippingKanalName.SelectedItem.ToString <> String.Empty AndAlso cmbDropshippingKanalName.SelectedItem.ToString <> " " Then
            cmbStatus.Enabled = True
            ' If this actually changes the index, the status handler runs as well and loads the
            ' data again.
            cmbStatus.SelectedIndex = 0
            DatenNeuLaden()
        Else
            Exit Sub
        End If

    End Sub

    Private Sub cmbStatus_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStatus.SelectedIndexChanged

        If cmbStatus.SelectedItem.ToString <> String.Empty Or cmbStatus.SelectedIndex.ToString <> " " Then

            DatenNeuLaden()

            ' "Offen" allows only sending, "Freigegeben" only tracking, any other status neither
            ' action.
            If cmbStatus.SelectedItem.ToString = "Offen" Then
                btnDropshippingOrderSend.Enabled = True
                btnDropshippingOrderGetTracking.Enabled = False
            ElseIf cmbStatus.SelectedItem.ToString = "Freigegeben" Then
                btnDropshippingOrderSend.Enabled = False
                btnDropshippingOrderGetTracking.Enabled = True
            Else
                btnDropshippingOrderSend.Enabled = False
                btnDropshippingOrderGetTracking.Enabled = False
            End If


        Else
            Exit Sub
        End If

    End Sub

    Private Sub btnDropshippingOrderSend_Click(sender As Object, e As EventArgs) Handles btnDropshippingOrderSend.Click

        ' Acts only when exactly one row is selected; the order ID is read from the first cell of
        ' the current row.
        If Me.adgvDropshippingOrders.SelectedRows.Count > 0 And Me.adgvDropshippingOrders.SelectedRows.Count < 2 Then
            clOrderMiddleware.SendDropshippingOrder(dbString, ERPSystem, Me.cmbDropshippingInterface.SelectedItem.ToString, Me.cmbDropshippingKanalName.SelectedItem.ToString, Me.adgvDropshippingOrders.CurrentRow.Cells(0).Value.ToString, "Manuell")
            ' Reloads after the call so the grid lists the orders for the chosen status afresh.
            DatenNeuLaden()
        Else
            Exit Sub
        End If

    End Sub

    Private Sub tsmiDropshippingOrderSend_Click(sender As Object, e As EventArgs) Handles tsmiDropshippingOrderSend.Click

        ' PerformClick does nothing while the button is disabled, so the status-based enabling
        ' also governs this menu item.
        btnDropshippingOrderSend.PerformClick()

    End Sub

    Private Sub btnDropshippingOrderGetTracking_Click(sender As Object, e As EventArgs) Handles btnDropshippingOrderGetTracking.Click

        If Me.adgvDropshippingOrders.SelectedRows.Count > 0 And Me.adgvDropshippingOrders.SelectedRows.Count < 2 Then
            clOrderMiddleware.GetDropshippingOrderTracking(dbString, ERPSystem, Me.cmbDropshippingInterface.SelectedItem.ToString, Me.cmbDropshippingKanalName.SelectedItem.ToString, Me.adgvDropshippingOrders.CurrentRow.Cells(0).Value.ToString, "Manuell")
            DatenNeuLaden()
        Else
            Exit Sub
        End If

    End Sub

    Private Sub tsmiGetDropshippingOrderTracking_Click(sender As Object, e As EventArgs) Handles tsmiGetDropshippingOrderTracking.Click

        btnDropshippingOrderGetTracking.PerformClick()

    End Sub

    Private Sub StatusToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StatusToolStripMenuItem.Click

        btnOrderStatus.PerformClick()

    End Sub

    Private Sub btnOrderStatus_Click(sender As Object, e As EventArgs) Handles btnOrderStatus.Click

        If Me.adgvDropshippingOrders.SelectedRows.Count > 0 And Me.adgvDropshippingOrders.SelectedRows.Count < 2 Then

            ' A new status window per click, given one entry describing the interface, channel,
            ' the kind "DropshippingOrder" and the order ID.
            Dim frmStatusWindow As New frmStatusWindow

            Dim statusEintrag As New frmStatusWindow.StatusFenster
            statusEintrag.ERPSystem = ERPSystem
            statusEintrag.KanalName = Me.cmbDropshippingKanalName.SelectedItem.ToString
            statusEintrag.Plattform = Me.cmbDropshippingInterface.SelectedItem.ToString
            statusEintrag.Art = "DropshippingOrder"
            statusEintrag.ID = Me.adgvDropshippingOrders.CurrentRow.Cells(0).Value.ToString
            frmStatusWindow.AddStatusFenster(statusEintrag)

            frmStatusWindow.ShowDialog()

            ' ShowDialog blocks, so the entry list is cleared only after the user closes the
            ' window.
            frmStatusWindow.StatusFensterList.Clear()

        Else
            Exit Sub
        End If

    End Sub
End Class
