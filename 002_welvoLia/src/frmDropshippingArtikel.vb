' Lets the user choose a dropshipping interface, then a channel, then an article source, and shows
' the matching articles in a searchable grid that is bound through one BindingSource. Choosing an
' interface fills the channel list from dbo.SYLADOR_schnittstellen. Choosing a channel enables the
' article selector and loads that channel's supplier articles with SQL. For "Flora@Home", the
' other selector entries fetch lists through clArticleMiddleware and copy its ArtikelListe into a
' new table. The grid can be saved as a semicolon-separated file, or stock can be requested for
' one row, after which the grid reloads.
Imports ChoETL

Public Class frmDropshippingArtikel
    Dim dt As New DataTable
    ''' <summary>
    ''' Holds the adapter from the most recent GetData call; each query replaces it.
    ''' </summary>
    Dim da As SqlClient.SqlDataAdapter
    Dim ds As New DataSet
    ''' <summary>
    ''' The grid's only data source; every load points it at a fresh DataTable, so the grid's
    ''' columns always match whichever query ran last.
    ''' </summary>
    Dim bs As New BindingSource

    Private Sub frmDropshippingArtikel_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        adgvDropshippingArticles.DataSource = bs
        ' The dependent controls stay disabled until the earlier choices in the interface →
        ' channel → selector chain are made.
        cmbDropshippingKanalName.Enabled = False
        cmbDropshippingArticleSelector.Enabled = False
        btnCreateCSVFile.Enabled = False
        btnGetArticleStock.Enabled = False
        dtpChangesSince.Value = Date.Now()
    End Sub

    Private Sub cmbDropshippingInterface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDropshippingInterface.SelectedIndexChanged

        ' Index 0 counts as no interface. The channel combo is disabled but keeps whatever items
        ' it already had.
        If cmbDropshippingInterface.SelectedIndex <> 0 Then
            cmbDropshippingKanalName.Enabled = True
            cmbDropshippingKanalName.Items.Clear()

            Dim kanal As Array
            ' Channel names are rows whose var1 equals the interface text and whose var2 is
            ' 'DROP'; single quotes in the text are doubled before they go into the SQL string.
            kanal = pelmeRa.Basis.Array1(dbString, "SELECT name FROM dbo.SYLADOR_schnittstellen WHERE var1 = '" & cmbDropshippingInterface.SelectedItem.ToString.Replace("'", "''") & "' AND var2 = 'DROP'")
            If kanal.GetLength(0) > 0 Then
                For x = 0 To kanal.GetLength(0) - 1
                    cmbDropshippingKanalName.Items.Add(kanal(x))
                Next
            End If

        Else
            cmbDropshippingKanalName.Enabled = False
        End If


    End Sub

    Private Sub cmbDropshippingKanalName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDropshippingKanalName.SelectedIndexChanged
        ' The selector's items are rebuilt only for "Flora@Home"; for any other interface it keeps
        ' its previous items.
        If cmbDropshippingInterface.SelectedItem.ToString = "Flora@Home" Then
            cmbDropshippingArticleSelector.Items.Clear()
            cmbDropshippingArticleSelector.Items.Add("Wawi Artikel")
            cmbDropshippingArticleSelector.Items.Add("Komplettliste von Flora@Home")
            cmbDropshippingArticleSelector.Items.Add("Neue von Flora@Home")
            cmbDropshippingArticleSelector.Items.Add("Geänderte von Flora@Home")
            cmbDropshippingArticleSelector.Items.Add("Gelöschte von Flora@Home")
        End If

        ' Empty and single-space entries do not start a load.
        If cmbDropshippingKanalName.SelectedItem IsNot Nothing AndAlso cmbDropshippingKanalName.SelectedItem.ToString() <> "" AndAlso cmbDropshippingKanalName.SelectedItem.ToString() <> " " Then
            cmbDropshippingArticleSelector.Enabled = True
            ' Setting the index raises the selector's change event only if the index actually
            ' changes, and that handler already reloads for index 0; the explicit call below
            ' covers the case where the index was already 0.
            cmbDropshippingArticleSelector.SelectedIndex = 0
            DatenNeuLaden()
        End If

    End Sub


    Private Sub cmbDropshippingArticleSelector_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDropshippingArticleSelector.SelectedIndexChanged

        ' Index 0 ("Wawi Artikel") always reloads the ERP supplier articles through DatenNeuLaden.
        If cmbDropshippingArticleSelector.SelectedIndex = 0 Then
            DatenNeuLaden()
        End If

        If cmbDropshippingInterface.SelectedItem.ToString = "Flora@Home" Then
            If cmbDropshippingArticleSelector.SelectedIndex <> 0 Then

                ' The previous list is cleared so that only the call chosen below supplies
                ' ArtikelListe.
                If clArticleMiddleware.ArtikelListe IsNot Nothing Then clArticleMiddleware.ArtikelListe.Clear()

                If cmbDropshippingArticleSelector.SelectedItem.ToString = "Komplettliste von Flora@Home" Then
                    Dim result As Boolean = clArticleMiddleware.GetFullArticleList(dbString, ERPSystem, cmbDropshippingInterface.SelectedItem.ToString(), cmbDropshippingKanalName.SelectedItem.ToString())
                ElseIf cmbDropshippingArticleSelector.SelectedItem.ToString = "Gelöschte von Flora@Home" Then
                    ' The deleted, updated and new lists also take the date picker's value as
                    ' their cutoff; the complete list does not.
                    Dim result As Boolean = clArticleMiddleware.GetDeletedArticleList(dbString, ERPSystem, cmbDropshippingInterface.SelectedItem.ToString(), cmbDropshippingKanalName.SelectedItem.ToString(), dtpChangesSince.Value)
                ElseIf cmbDropshippingArticleSelector.SelectedItem.ToString = "Geänderte von Flora@Home" Then
                    Dim result As Boolean = clArticleMiddleware.GetUpdatedArticleList(dbString, ERPSystem, cmbDropshippingInterface.SelectedItem.ToString(), cmbDropshippingKanalName.SelectedItem.ToString(), dtpChangesSince.Value)
                ElseIf cmbDropshippingArticleSelector.SelectedItem.ToString = "Neue von Flora@Home" Then
                    Dim result As Boolean = clArticleMiddleware.GetNewArticleList(dbString, ERPSystem, cmbDropshippingInterface.SelectedItem.ToString(), cmbDropshippingKanalName.SelectedItem.ToString(), dtpChangesSince.Value)
                End If

                ArtikelDatenLeeren()

                If clArticleMiddleware.ArtikelListe IsNot Nothing Then
                    Try
                        ' This local table hides the form-level dt; the grid is bound to this one.
                        Dim dt = New DataTable() With {.Locale = Globalization.CultureInfo.InvariantCulture}
                        CType(clArticleMiddleware.ArtikelListe, IEnumerable).Fill(dt)


                        bs.DataSource = dt
                        adgvDropshippingArticles.AutoResizeColumns(Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader)
                    Catch ex As System.Data.SqlClient.SqlException
                        MessageBox.Show("Für diese Abfrage gibt es keine Artikel.")
                    End Try
                Else

                End If

                ' The search toolbar's column choices are refreshed because the grid's columns
                ' change with each data source.
                adgvDropshippingArticleSearch.SetColumns(adgvDropshippingArticles.Columns)

                lblDatensaetze.Text = "Datensätze: " & adgvDropshippingArticles.Rows.Count.ToString()
                ' Middleware lists can be exported but have no stock action.
                btnCreateCSVFile.Enabled = True
                btnGetArticleStock.Enabled = False
            Else
                btnCreateCSVFile.Enabled = False
            End If

            ' "Wawi Artikel" swaps the buttons: stock requests are allowed and CSV export is not.
            If cmbDropshippingArticleSelector.SelectedItem.ToString = "Wawi Artikel" Then
                btnCreateCSVFile.Enabled = False
                btnGetArticleStock.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns Nothing; callers use it only to reset the
    ''' record-count label.
    ''' </summary>
    Function ArtikelDatenLeeren()

        lblDatensaetze.Text = "Datensätze: n/a"
    End Function

    Private Sub DatenNeuLaden()

        'Daten neu abfragen
        ArtikelDatenLeeren()
        Dim view As String = "(Alle)"

        ' Because And evaluates both operands, a channel must be selected whenever this runs, even
        ' when interface index 0 is chosen.
        If cmbDropshippingInterface.SelectedIndex <> 0 And cmbDropshippingKanalName.SelectedItem.ToString() <> "" Then
            Dim kanal As New ArrayList
            ' The first returned row's fourth column (index 3) is used as the supplier key; for
            ' example, if that cell holds 42, the query below lists the articles of supplier '42'.
            kanal = pelmeRa.Basis.dbArrayList(dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & cmbDropshippingKanalName.SelectedItem.ToString.Replace("'", "''") & "' AND var1 = '" & cmbDropshippingInterface.SelectedItem & "' AND var2 = 'DROP'")
            ' The column order matters: btnGetArticleStock_Click reads Cells(2), the supplier
            ' article number.
            GetData("SELECT tART.cArtNr AS Artikelnummer,tLA.cName AS Bezeichnung, tLA.cLiefArtNr AS 'Lieferanten Artikelnummer' FROM dbo.tliefartikel AS tLA
                    JOIN dbo.tArtikel AS tART ON tART.kArtikel = tLA.tArtikel_kArtikel
                    WHERE tLA.tLieferant_kLieferant = '" & kanal(0)(3).ToString.Replace("'", "''") & "'")
        End If

    End Sub


    Private Sub GetData(ByVal selectCommand As String)
        ArtikelDatenLeeren()

        Try

            ' A new adapter is built for every query, using the connection string directly.
            da = New SqlClient.SqlDataAdapter(selectCommand, dbString)

            Dim cb As New SqlClient.SqlCommandBuilder(da)

            Dim dt = New DataTable() With {.Locale = Globalization.CultureInfo.InvariantCulture}

            da.Fill(dt)

            bs.DataSource = dt
            adgvDropshippingArticles.AutoResizeColumns(Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader)

        Catch ex As System.Data.SqlClient.SqlException
            MessageBox.Show("Für diese Abfrage gibt es keine Artikel.")

        End Try

        ' Runs even after an error, so the toolbar and the label reflect whatever the grid
        ' currently shows.
        adgvDropshippingArticleSearch.SetColumns(adgvDropshippingArticles.Columns)
        lblDatensaetze.Text = "Datensätze: " & adgvDropshippingArticles.Rows.Count.ToString()

    End Sub

    Private Sub adgvDropshippingArticleSearch_Search(sender As Object, e As Zuby.ADGV.AdvancedDataGridViewSearchToolBarSearchEventArgs) Handles adgvDropshippingArticleSearch.Search
        ArtikelDatenLeeren()
        Dim _startColumn As Integer = 0
        Dim _startRow As Integer = 0

        ' A "find next" starts searching just after the current cell, unless the toolbar asks to
        ' start from the beginning.
        If Not e.FromBegin AndAlso adgvDropshippingArticles.CurrentCell IsNot Nothing Then
            Dim _endColumn As Boolean =
                adgvDropshippingArticles.CurrentCell.ColumnIndex + 1 >= adgvDropshippingArticles.ColumnCount
            Dim _endRow As Boolean = adgvDropshippingArticles.CurrentCell.RowIndex + 1 >= adgvDropshippingArticles.RowCount

            ' For example, in a 3×5 grid: from (col 1, row 2) the search starts at (col 2, row 2);
            ' from (col 2, row 2) it wraps to (col 0, row 3); from the last cell (col 2, row 4) it
            ' starts on that same cell.
            If _endColumn AndAlso _endRow Then
                _startColumn = adgvDropshippingArticles.CurrentCell.ColumnIndex
                _startRow = adgvDropshippingArticles.CurrentCell.RowIndex
            Else
                _startColumn = If(_endColumn, 0, adgvDropshippingArticles.CurrentCell.ColumnIndex + 1)
                _startRow = adgvDropshippingArticles.CurrentCell.RowIndex + If(_endColumn, 1, 0)
            End If
        End If

        Dim dataGridViewCell As DataGridViewCell =
                adgvDropshippingArticles.FindCell(
                    e.ValueToSearch,
                    If(e.ColumnToSearch IsNot Nothing, e.ColumnToSearch.Name, Nothing),
                    _startRow,
                    _startColumn,
                    e.WholeWord,
                    e.CaseSensitive)

        ' If nothing is found after the start point, a second search starts from the top-left cell
        ' so the search wraps around.
        If dataGridViewCell Is Nothing Then
            dataGridViewCell = adgvDropshippingArticles.FindCell(
                e.ValueToSearch,
                If(e.ColumnToSearch IsNot Nothing, e.ColumnToSearch.Name, Nothing),
                0,
                0,
                e.WholeWord,
                e.CaseSensitive)
        End If

        If dataGridViewCell IsNot Nothing Then
            adgvDropshippingArticles.CurrentCell = dataGridViewCell
        End If

    End Sub

    Private Sub btnCreateCSVFile_Click(sender As Object, e As EventArgs) Handles btnCreateCSVFile.Click

        ' The suggested name joins the three selections, e.g. "Flora@Home_<channel>_Neue von
        ' Flora@Home".
        sfdCSVImportFile.FileName = cmbDropshippingInterface.SelectedItem.ToString() & "_" & cmbDropshippingKanalName.SelectedItem.ToString() & "_" & cmbDropshippingArticleSelector.SelectedItem.ToString()
        Dim filename As String = ""

        If sfdCSVImportFile.ShowDialog() = Windows.Forms.DialogResult.OK Then

            filename = sfdCSVImportFile.FileName

            ' The header line uses the visible column titles, not the data column names.
            Dim headers As String() = adgvDropshippingArticles.Columns.Cast(Of DataGridViewColumn).Select(Function(header) header.HeaderText).ToArray()
            ' The placeholder new row is skipped, and empty cells become empty strings so that
            ' every line has the same number of fields.
            Dim rows = adgvDropshippingArticles.Rows.Cast(Of DataGridViewRow).Where(Function(row) Not row.IsNewRow).
            Select(Function(row) Array.ConvertAll(row.Cells.Cast(Of DataGridViewCell).ToArray(), Function(c) If(c.Value IsNot Nothing, c.Value.ToString(), "")))

            ' An existing file at the chosen path is overwritten.
            Using sw As New IO.StreamWriter(filename)
                sw.WriteLine(String.Join(";", headers))
                For Each line In rows
                    sw.WriteLine(String.Join(";", line))
                Next
            End Using

            ' Opens the written file with whatever program is associated with its extension.
            Diagnostics.Process.Start(filename)

        End If

    End Sub

    Private Sub btnGetArticleStock_Click(sender As Object, e As EventArgs) Handles btnGetArticleStock.Click

        ' Works only when exactly one row is selected, but the values are read from CurrentRow.
        If adgvDropshippingArticles.SelectedRows.Count > 0 And adgvDropshippingArticles.SelectedRows.Count < 2 Then
            ' Cells(2) is the supplier article number from the Wawi query; "1" and "Manuell" are
            ' passed through unchanged.
            clArticleMiddleware.GetArticleStock(dbString, ERPSystem, cmbDropshippingInterface.SelectedItem.ToString(), cmbDropshippingKanalName.SelectedItem.ToString(), adgvDropshippingArticles.CurrentRow.Cells(2).Value.ToString(), "1", "Manuell")
            ' Reloads the supplier articles so the grid reflects the state after the stock
            ' request.
            DatenNeuLaden()
        End If
    End Sub


End Class
