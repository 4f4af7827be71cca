''' <summary>
''' A Windows form that lists marketplace orders for a chosen interface and channel, and can import
''' them. On load, the interfaces come from dbo.SYLADOR_schnittstellen, and choosing one fills the
''' channel list. DatenNeuLaden maps the status combo to a status code and passes it to GetData.
''' GetData fills a new DataTable into the BindingSource `bs`, which Load has already bound to the
''' grid. The search toolbar walks the grid cell by cell. The import button calls the order
''' middleware and then reloads the grid.
''' </summary>
Public Class frmMarkplatzOrders
    Dim dt As New DataTable
    Dim da As SqlClient.SqlDataAdapter
    Dim ds As New DataSet
    Dim bs As New BindingSource

    Private Sub frmMarkplatzOrders_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        adgvMarketplaceOrders.DataSource = bs
        ' Only rows where var2 is 'MARKT' and var10 is the text 'True' are offered as interfaces.
        Dim arrSchnittstelle As Array = pelmeRa.Basis.Array1(Basis.dbString, "SELECT var1 FROM dbo.SYLADOR_schnittstellen WHERE var2 = 'MARKT' AND var10 = 'True'")

        If arrSchnittstelle.GetLength(0) > 0 Then
            For i As Integer = 0 To arrSchnittstelle.GetLength(0) - 1
                cmbMarktInterface.Items.Add(arrSchnittstelle(i))
            Next
            ' Setting index 0 raises cmbMarktInterface_SelectedIndexChanged, which treats index 0
            ' as its else case, so the channel combo starts cleared and disabled.
            cmbMarktInterface.SelectedIndex = 0
        End If
    End Sub

    Private Sub cmbMarktInterface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMarktInterface.SelectedIndexChanged
        If cmbMarktInterface.SelectedIndex <> 0 Then

            If cmbMarktKanalName.Items.Count > 0 Then cmbMarktKanalName.Items.Clear()
            cmbMarktKanalName.Enabled = True

            ' Apostrophes in the selected interface are doubled so the value stays inside its SQL
            ' string literal.
            Dim arrKanalnamen As Array = pelmeRa.Basis.Array1(Basis.dbString, "SELECT name FROM dbo.SYLADOR_schnittstellen WHERE var1 = '" & cmbMarktInterface.SelectedItem.ToString.Replace("'", "''") & "' AND var2 = 'MARKT'")

            If arrKanalnamen.GetLength(0) > 0 Then
                For i As Integer = 0 To arrKanalnamen.GetLength(0) - 1
                    cmbMarktKanalName.Items.Add(arrKanalnamen(i))
                Next
            End If
        Else
            If cmbMarktKanalName.Items.Count > 0 Then cmbMarktKanalName.Items.Clear()
            cmbMarktKanalName.Enabled = False
        End If
    End Sub

    Private Sub cmbStatus_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStatus.SelectedIndexChanged
        'BestellListe leeren, da Order Status geändert wurde
        OrderDatenLeeren()
    End Sub

    ''' <summary>
    ''' Resets only the record-count label; the grid keeps its current rows and nothing is returned.
    ''' </summary>
    Public Function OrderDatenLeeren()

        lblDatensaetze.Text = "Datensätze: n/a"
    End Function

    Private Sub adgvMarketplaceOrdersSearch_Search(sender As Object, e As Zuby.ADGV.AdvancedDataGridViewSearchToolBarSearchEventArgs) Handles adgvMarketplaceOrdersSearch.Search
        OrderDatenLeeren()

        Dim wrapAround As Boolean = True
        ' Begin a new search from the beginning of the DataGridView
        ' or continue from the cell after the current one
        Dim beginColumn As Integer = 0
        Dim beginRow As Integer = 0
        ' Wrap-around stays on only for a search from the beginning or when no cell is current;
        ' continuing searches stop at the grid's end.
        If Not e.FromBegin AndAlso adgvMarketplaceOrders.CurrentCell IsNot Nothing Then
            wrapAround = False
            ' On the last cell of the last row, the search restarts at that same cell instead of
            ' moving past the grid.
            If adgvMarketplaceOrders.CurrentCell.ColumnIndex + 1 >= adgvMarketplaceOrders.ColumnCount AndAlso
                adgvMarketplaceOrders.CurrentCell.RowIndex + 1 >= adgvMarketplaceOrders.RowCount Then
                beginColumn = adgvMarketplaceOrders.CurrentCell.ColumnIndex
                beginRow = adgvMarketplaceOrders.CurrentCell.RowIndex

            Else
                ' The search moves one cell right and spills into the next row. Example: with 3
                ' columns and current cell row 2, column 2, the column+1 of 3 is ≥ 3, so it begins
                ' at row 3, column 0.
                beginColumn = If(adgvMarketplaceOrders.CurrentCell.ColumnIndex + 1 >= adgvMarketplaceOrders.ColumnCount,
                            0,
                            adgvMarketplaceOrders.CurrentCell.ColumnIndex + 1)
                beginRow = adgvMarketplaceOrders.CurrentCell.RowIndex +
                            If(adgvMarketplaceOrders.CurrentCell.ColumnIndex + 1 >= adgvMarketplaceOrders.ColumnCount, 1, 0)
            End If
        End If


        Dim c As DataGridViewCell = adgvMarketplaceOrders.FindCell(
            e.ValueToSearch,
            If(e.ColumnToSearch IsNot Nothing, e.ColumnToSearch.Name, Nothing),
            beginRow,
            beginColumn,
            e.WholeWord,
            e.CaseSensitive)

        ' A failed search from the start or from the next cell is retried once from row 0, column
        ' 0.
        If c Is Nothing AndAlso wrapAround Then
            c = adgvMarketplaceOrders.FindCell(
                e.ValueToSearch,
                If(e.ColumnToSearch IsNot Nothing, e.ColumnToSearch.Name, Nothing),
                0,
                0,
                e.WholeWord,
                e.CaseSensitive)
        End If
        If c IsNot Nothing Then
            adgvMarketplaceOrders.CurrentCell = c

        End If

    End Sub

    Private Sub GetData(ByVal selectCommand As String)
        OrderDatenLeeren()

        Try
            ' Create a DataAdapter based on the specified SelectCommand
            da = New SqlClient.SqlDataAdapter(selectCommand, Basis.dbString)

            ' Create a SqlCommandBuilder to generate SQL statements
            ' automatically

            Dim cb As New SqlClient.SqlCommandBuilder(da)


            ' A fresh table with invariant culture is filled on every call and replaces the
            ' BindingSource's data source, so rows never pile up.
            Dim tabelle As New DataTable
            tabelle.Locale = System.Globalization.CultureInfo.InvariantCulture
            da.Fill(tabelle)

            ' Bind the DataGrid control to the DataTable
            bs.DataSource = tabelle

            adgvMarketplaceOrders.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader)

        Catch ex As SqlClient.SqlException
            ' Only SQL errors are caught; the grid keeps its previous data source.
            MessageBox.Show("Für diese Abfrage gibt es keine Artikel.")

        End Try

        ' These run even after a failed query, so the search columns and the count reflect
        ' whatever the grid shows now.
        adgvMarketplaceOrdersSearch.SetColumns(adgvMarketplaceOrders.Columns)
        lblDatensaetze.Text = "Datensätze: " & adgvMarketplaceOrders.Rows.Count.ToString
    End Sub


    Private Sub DatenNeuLaden()
        OrderDatenLeeren()

        ' Orders load only when an interface other than the first is chosen and the channel text
        ' is not empty.
        If cmbMarktInterface.SelectedIndex <> 0 And cmbMarktKanalName.SelectedItem.ToString <> "" Then

            Dim arrConfig As New ArrayList

            arrConfig = pelmeRa.Basis.dbArrayList(Basis.dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & cmbMarktKanalName.SelectedItem.ToString.Replace("'", "''") & "' AND var1 = '" & Replace(CStr(cmbMarktInterface.SelectedItem), "'", "''") & "' AND var2 = 'MARKT'")

            Dim status As String = "(Alle)"

            ' The fourth column of the first matching config row goes to the listing query.
            ' "Offen" and "Freigegeben" both send "1", "Abgeschlossen" sends "5" and "Storniert"
            ' sends "0"; any other status loads nothing.
            If cmbStatus.SelectedItem.ToString = "Offen" Then
                GetData(modDbAbfragenJTL.MarktplatzOrderListing(arrConfig(0)(3).ToString(), "1"))
            ElseIf cmbStatus.SelectedItem.ToString = "Freigegeben" Then
                GetData(modDbAbfragenJTL.MarktplatzOrderListing(arrConfig(0)(3).ToString(), "1"))
            ElseIf cmbStatus.SelectedItem.ToString = "Abgeschlossen" Then
                GetData(modDbAbfragenJTL.MarktplatzOrderListing(arrConfig(0)(3).ToString(), "5"))
            ElseIf cmbStatus.SelectedItem.ToString = "Storniert" Then
                GetData(modDbAbfragenJTL.MarktplatzOrderListing(arrConfig(0)(3).ToString(), "0"))
            End If

        End If
    End Sub

    Private Sub btnMarketplaceOrdersGet_Click(sender As Object, e As EventArgs) Handles btnMarketplaceOrdersGet.Click
        ' Without a channel there is nothing to import.
        If cmbMarktKanalName.SelectedItem Is Nothing Then Exit Sub

        ' The import runs only after the user confirms the start date, interface and channel.
        If MessageBox.Show("Bestellungen seit " & dtpSinceDate.Value & vbCrLf & "für " & cmbMarktInterface.SelectedItem.ToString & vbCrLf & "Kanal " & cmbMarktKanalName.SelectedItem.ToString & vbCrLf & " importieren?", "Frage", MessageBoxButtons.YesNo) = DialogResult.Yes Then

            ' The import is tagged "Manuell" and covers orders since the chosen date; the grid is
            ' then reloaded with the current status filter.
            clOrderMiddleware.GetOpenOrderList(Basis.dbString, Basis.ERPSystem, cmbMarktInterface.SelectedItem.ToString, cmbMarktKanalName.SelectedItem.ToString, dtpSinceDate.Value, "Manuell")

            DatenNeuLaden()
        End If
    End Sub
End Class
