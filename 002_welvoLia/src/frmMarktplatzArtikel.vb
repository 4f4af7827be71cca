''' <summary>
''' Lets the user pick an active marketplace interface and one of its channels, then shows that
''' channel's articles in a filterable grid and sends or deletes a single selected article. Loading
''' the form fills the interface list, and selection changes cascade into the channel list, then
''' into DatenNeuLaden and GetData. GetData rebinds the shared BindingSource bs, which the grid
''' keeps as its source. After a send or delete, the grid is reloaded. The search toolbar moves the
''' current cell to the next match.
''' </summary>
Public Class frmMarktplatzArtikel
    Dim dt As New DataTable
    Dim da As SqlClient.SqlDataAdapter
    Dim ds As New DataSet
    Dim bs As New BindingSource
    Dim SchnittstellenTyp As String = "MARKT"

    Private Sub frmMarktplatzArtikel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The grid is bound once to bs, so later loads only swap bs.DataSource.
        adgvMarktArticles.DataSource = bs

        ' Only interfaces of type MARKT whose var10 column holds 'True' are listed.
        Dim sql As String = "SELECT var1 FROM dbo.SYLADOR_schnittstellen WHERE var2 = '" & SchnittstellenTyp & "' AND var10 = 'True'"
        Dim Aktiveliste As Array

        Aktiveliste = pelmeRa.Basis.Array1(dbString, sql)

        If Aktiveliste.GetLength(0) > 0 Then
            For i As Integer = 0 To Aktiveliste.GetLength(0) - 1
                cmbMarktInterface.Items.Add(Aktiveliste(i))
            Next

            ' Setting the index raises cmbMarktInterface_SelectedIndexChanged right away, so the
            ' channel box state is set during load.
            cmbMarktInterface.SelectedIndex = 0
        End If

    End Sub

    Private Sub cmbMarktInterface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMarktInterface.SelectedIndexChanged
        Dim list_name As Array = Nothing

        ' Index 0 counts as no choice. The channel box is disabled and keeps its old items, and no
        ' channels are loaded.
        If cmbMarktInterface.SelectedIndex = 0 Then
            cmbMarktKanalName.Enabled = False
            Exit Sub
        End If

        cmbMarktKanalName.Enabled = True
        cmbMarktKanalName.Items.Clear()

        list_name = pelmeRa.Basis.Array1(dbString, "SELECT name FROM dbo.SYLADOR_schnittstellen WHERE var1 = '" & cmbMarktInterface.SelectedItem.ToString.Replace("'", "''") & "' AND var2 = '" & SchnittstellenTyp & "'")

        If list_name.GetLength(0) > 0 Then
            For i As Integer = 0 To list_name.GetLength(0) - 1
                cmbMarktKanalName.Items.Add(list_name(i))
            Next
        End If
    End Sub

    Private Sub cmbMarktKanalName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMarktKanalName.SelectedIndexChanged
        DatenNeuLaden()
    End Sub

    Public Function ArtikelDatenLeeren()
        ' Resets the record counter before each load or search, so a failed step leaves "n/a"
        ' rather than a stale count.
        lblDatensaetze.Text = "Datensätze: n/a"

    End Function

    Private Sub DatenNeuLaden()
        ArtikelDatenLeeren()

        ' An interface and a non-empty channel name must both be chosen; otherwise the grid keeps
        ' its previous data.
        If cmbMarktInterface.SelectedIndex = 0 OrElse cmbMarktKanalName.SelectedItem Is Nothing OrElse cmbMarktKanalName.SelectedItem.ToString = "" Then Exit Sub

        Dim Einstellungen As New ArrayList
        Einstellungen = pelmeRa.Basis.dbArrayList(dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & cmbMarktKanalName.SelectedItem.ToString.Replace("'", "''") & "' AND var1 = '" & Replace(CStr(cmbMarktInterface.SelectedItem), "'", "''") & "' AND var2 = '" & SchnittstellenTyp & "'")

        ' Fields 3 and 13 of the first matching settings row feed BuildMarktArtikelListString,
        ' whose result becomes the SELECT text for the grid.
        GetData(BuildMarktArtikelListString(Einstellungen(0)(3).ToString, Einstellungen(0)(13).ToString))
    End Sub

    Private Sub GetData(ByVal selectCommand As String)
        ArtikelDatenLeeren()

        Try
            da = New SqlClient.SqlDataAdapter(selectCommand, dbString)
            ' The command builder derives insert, update and delete commands from the adapter's
            ' select text.
            Dim commandBuilder As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(da)

            Dim tabelle As New DataTable
            tabelle.Locale = System.Globalization.CultureInfo.InvariantCulture
            ' Filling a fresh table replaces the grid's contents instead of appending rows to the
            ' old table.
            da.Fill(tabelle)
            bs.DataSource = tabelle

            adgvMarktArticles.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader)

        Catch ex As SqlClient.SqlException
            ' Only SqlException is caught here. The earlier table stays bound, and the lines below
            ' still run.
            MessageBox.Show("Für diese Abfrage gibt es keine Artikel.")
        End Try

        ' The search toolbar's column choices are rebuilt from the grid's current columns after
        ' every load.
        Me.adgvMarktArticlesSearch.SetColumns(Me.adgvMarktArticles.Columns)

        lblDatensaetze.Text = "Datensätze: " & adgvMarktArticles.Rows.Count.ToString
    End Sub

    Private Sub adgvMarktArticlesSearch_Search(sender As Object, e As Zuby.ADGV.AdvancedDataGridViewSearchToolBarSearchEventArgs) Handles adgvMarktArticlesSearch.Search
        ArtikelDatenLeeren()

        Dim wrapSearch As Boolean = True
        Dim startColumn As Integer = 0
        Dim startRow As Integer = 0

        ' Unless the search restarts from the top, it continues after the current cell. For
        ' example, with 3 columns and the current cell in column 2 of row 5, it continues at
        ' column 0 of row 6. At the last cell, it starts on the current cell itself.
        If Not e.FromBegin AndAlso Me.adgvMarktArticles.CurrentCell IsNot Nothing Then
            Dim endColumn As Boolean = Me.adgvMarktArticles.CurrentCell.ColumnIndex + 1 >= Me.adgvMarktArticles.ColumnCount
            Dim endRow As Boolean = Me.adgvMarktArticles.CurrentCell.RowIndex + 1 >= Me.adgvMarktArticles.RowCount

            If endColumn AndAlso endRow Then
                startColumn = Me.adgvMarktArticles.CurrentCell.ColumnIndex
                startRow = Me.adgvMarktArticles.CurrentCell.RowIndex
            Else
                startColumn = If(endColumn, 0, Me.adgvMarktArticles.CurrentCell.ColumnIndex + 1)
                startRow = Me.adgvMarktArticles.CurrentCell.RowIndex + If(endColumn, 1, 0)
            End If
        End If

        Dim resultado As DataGridViewCell = Me.adgvMarktArticles.FindCell(e.ValueToSearch, If(Not e.ColumnToSearch Is Nothing, e.ColumnToSearch.Name, Nothing), startRow, startColumn, e.WholeWord, e.CaseSensitive)

        ' wrapSearch is always True, so a miss triggers a second pass from row 0, column 0.
        If resultado Is Nothing AndAlso wrapSearch Then
            resultado = Me.adgvMarktArticles.FindCell(e.ValueToSearch, If(Not e.ColumnToSearch Is Nothing, e.ColumnToSearch.Name, Nothing), 0, 0, e.WholeWord, e.CaseSensitive)
        End If

        If Not resultado Is Nothing Then
            Me.adgvMarktArticles.CurrentCell = resultado
        End If
    End Sub

    Private Sub cmdArtikelSenden_Click(sender As Object, e As EventArgs) Handles cmdArtikelSenden.Click
        ' Acts only when exactly one row is selected, and passes the first cell of the current row
        ' as the article key.
        If adgvMarktArticles.SelectedRows.Count > 0 And adgvMarktArticles.SelectedRows.Count < 2 Then
            clArticleMiddleware.SendArticleFull(dbString, ERPSystem, cmbMarktInterface.SelectedItem.ToString, cmbMarktKanalName.SelectedItem.ToString, SchnittstellenTyp, adgvMarktArticles.CurrentRow.Cells(0).Value.ToString, "Manuell")
            DatenNeuLaden()
        End If
    End Sub

    Private Sub cmdDeleteArtikel_Click(sender As Object, e As EventArgs) Handles cmdDeleteArtikel.Click
        If adgvMarktArticles.SelectedRows.Count > 0 And adgvMarktArticles.SelectedRows.Count < 2 Then
            clArticleMiddleware.DeleteArticle(dbString, ERPSystem, cmbMarktInterface.SelectedItem.ToString, cmbMarktKanalName.SelectedItem.ToString, SchnittstellenTyp, adgvMarktArticles.CurrentRow.Cells(0).Value.ToString, "Manuell")
            ' Reloading shows the article list as it stands after the deletion.
            DatenNeuLaden()
        End If
    End Sub
End Class
