''' <summary>
''' A Windows form that lists the article records in SYLADOR_tArtikel for one chosen platform and
''' status, shows details for a clicked article, and sends articles to the platform or removes them
''' there through clAllgemein, or deletes their local record. On load it checks the API key, fills
''' the platform list and selects index 0; that selection fires DatenNeuLaden, as does every later
''' platform or status change and every completed action. DatenNeuLaden rebuilds the grid through
''' GetData. A cell click stores the row's first column in kArtikel and fills the detail panel,
''' while ArtikelDatenLeeren resets kArtikel to "" and disables the buttons, so after each reload
''' the user must click a row again before acting. cSchnittstellenNameURL and SchnittstellenArray
''' are set by DatenNeuLaden and read by the upload and platform-delete calls.
''' </summary>
Public Class frmArtikel
    Private kSprache As String

    Private dt As New DataTable
    Private da As SqlClient.SqlDataAdapter
    Private ds As New DataSet
    ''' <summary>
    ''' Bound to the grid in the Load handler, so replacing its DataSource in GetData swaps the grid
    ''' contents.
    ''' </summary>
    Private bs As New BindingSource

    ''' <summary>
    ''' Id of the selected article, taken from grid column 0 (kWawiArtikel). "" means no article is
    ''' selected, and the button handlers refuse to act in that case.
    ''' </summary>
    Private kArtikel As String

    ''' <summary>
    ''' Lower-cased platform name with hyphens removed, e.g. "Ab-Cd" becomes "abcd". It is passed to
    ''' every clAllgemein upload and delete call.
    ''' </summary>
    Private cSchnittstellenNameURL As String
    ''' <summary>
    ''' Settings loaded for the selected platform; only its elements 9, 1, 5 and 3 are read, and
    ''' they are passed in that order to the clAllgemein add and update calls.
    ''' </summary>
    Private SchnittstellenArray As Array

    ''' <summary>
    ''' Read from the first SYLADOR_api row by APIKeyCheck and passed to the add and update calls.
    ''' </summary>
    Private apiKey As String

    Private Sub frmArtikel_Load(sender As Object, e As EventArgs) Handles Me.Load
        APIKeyCheck()

        kSprache = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT kSprache FROM dbo.tSpracheUsed WHERE nStandard = '1'")

        'Plattformen laden
        For i = 0 To Plattformen.Length - 1
            ' A platform is listed only if a SYLADOR_schnittstellen row has exactly that name. A ""
            ' result, which includes a query error, skips it silently.
            Dim result As String = AbfrageEinfach("SELECT name FROM dbo.SYLADOR_schnittstellen WHERE name = @p0", Plattformen(i))
            If result <> "" Then
                cmbPlattform.Items.Add(result)
            End If
        Next
        ' Setting the index raises SelectedIndexChanged and so runs DatenNeuLaden, which loads no
        ' grid data for index 0. With an empty list this assignment throws, so at least one
        ' platform row must exist.
        cmbPlattform.SelectedIndex = 0
        adgvArtikel.DataSource = bs
        cmdEinstellen.Enabled = False
        cmdLöschen.Enabled = False
        cmdLokalLöschen.Enabled = False
        lblFehlermeldung.Visible = False

    End Sub

    ''' <summary>
    ''' Reads the first SYLADOR_api row, so at least one row must exist. Columns are indexed by
    ''' position: 0 email, 1 apikey, 2 dLetzterCheck ('' when NULL), 3 nPruefungen ('0' when NULL).
    ''' </summary>
    Private Sub APIKeyCheck()
        Dim alAPIKEY As New ArrayList

        alAPIKEY = pelmeRa.Basis.dbArrayList(dbString, "SELECT email as email, apikey as apikey, CASE WHEN dLetzterCheck IS NULL THEN '' ELSE dLetzterCheck END as dLetzterCheck, CASE WHEN nPruefungen IS NULL THEN '0' ELSE nPruefungen END as nPruefungen FROM dbo.SYLADOR_api")
        ' The key is stored before the validity check and is used whether or not that check
        ' passes.
        apiKey = alAPIKEY(0)(1).ToString

        ' The online check runs at most about once a day: only when the stored last-check time is
        ' more than one day in the past.
        If alAPIKEY(0)(2) < DateTime.Now.AddDays(-1) Then
            ' On a failed check the failure counter is raised by one, e.g. a stored 3 is written
            ' back as 4, and the last-check time stays unchanged. On success the time is stamped
            ' in sortable "s" format and the counter is reset. The UPDATEs have no WHERE clause,
            ' so they apply to every row.
            If HN.API.Basis.APIKeygueltig(alAPIKEY(0)(0), alAPIKEY(0)(1)) = False Then
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE SYLADOR_api SET nPruefungen = '" & alAPIKEY(0)(3) + 1 & "'")
                If alAPIKEY(0)(3) + 1 >= 10 Then
                    pelmeRa.Basis.dbUpdate(dbString, "UPDATE SYLADOR_api SET nPruefungen = '" & alAPIKEY(0)(3) + 1 & "'")
                End If
            Else
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE SYLADOR_api SET dLetzterCheck = '" & DateTime.Now.ToString("s") & "', nPruefungen = '0'")
            End If
        End If
    End Sub

    Private Function AbfrageEinfach(sql As String, ParamArray werte() As Object) As String
        Try
            Using con As New SqlClient.SqlConnection(dbString)
                Using cmd As New SqlClient.SqlCommand(sql, con)
                    For i As Integer = 0 To werte.Length - 1
                        cmd.Parameters.AddWithValue("@p" & i, If(werte(i), DBNull.Value))
                    Next
                    con.Open()
                    Dim wert As Object = cmd.ExecuteScalar()
                    If wert Is Nothing OrElse IsDBNull(wert) Then Return ""
                    Return wert.ToString
                End Using
            End Using
        Catch ex As SqlClient.SqlException
            Return ""
        End Try
    End Function

    Private Sub Ausfuehren(sql As String, ParamArray werte() As Object)
        Try
            Using con As New SqlClient.SqlConnection(dbString)
                Using cmd As New SqlClient.SqlCommand(sql, con)
                    For i As Integer = 0 To werte.Length - 1
                        cmd.Parameters.AddWithValue("@p" & i, If(werte(i), DBNull.Value))
                    Next
                    con.Open()
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As SqlClient.SqlException
        End Try
    End Sub

    ''' <summary>
    ''' Overload for queries without parameters.
    ''' </summary>
    Private Sub GetData(selectCommand As String)
        GetData(selectCommand, New Object() {})
    End Sub

    ''' <summary>
    ''' Clears the detail panel, fills a new DataTable from the query and binds it through bs. On a
    ''' SqlException it shows a message, and the grid keeps its previous table.
    ''' </summary>
    Private Sub GetData(selectCommand As String, werte As Object())

        ArtikelDatenLeeren()

        Try
            da = New SqlClient.SqlDataAdapter(selectCommand, dbString)
            For i As Integer = 0 To werte.Length - 1
                da.SelectCommand.Parameters.AddWithValue("@p" & i, If(werte(i), DBNull.Value))
            Next

            Dim cb As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(da)
            ' A fresh table on each call, so rows from the previous query are never mixed in; the
            ' invariant culture makes value formatting and comparisons independent of the machine
            ' settings.
            Dim dt As New DataTable()
            dt.Locale = System.Globalization.CultureInfo.InvariantCulture
            da.Fill(dt)

            bs.DataSource = dt

            adgvArtikel.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader)

        Catch ex As SqlClient.SqlException
            MessageBox.Show("Für diese Abfrage gibt es keine Artikel.")
        End Try

        ' This runs even after a failed query, so the search toolbar always mirrors the grid's
        ' current columns.
        adgvArtikelSuche.SetColumns(adgvArtikel.Columns)
        adgvArtikel.DisableFilterAndSort(adgvArtikel.Columns("kID"))
        adgvArtikel.DisableFilterAndSort(adgvArtikel.Columns("kWawiArtikel"))

        ' Overwrites the "n/a" set by ArtikelDatenLeeren with the row count of the new grid.
        tslblDatensätze.Text = "Datensätze: " & adgvArtikel.Rows.Count.ToString

    End Sub

    Private Sub adgvArtikelSuche_Search(sender As Object, e As Zuby.ADGV.AdvancedDataGridViewSearchToolBarSearchEventArgs) Handles adgvArtikelSuche.Search
        ' Clears kArtikel, so after a search the buttons stay disabled until a row is clicked,
        ' even though the current cell moves.
        ArtikelDatenLeeren()

        Dim wrap As Boolean = True

        Dim currentColumnIndex As Integer = 0
        Dim currentRowIndex As Integer = 0

        ' Continuing from a CurrentCell starts the search one cell after it and moves to the
        ' next row at the row end. Example: with 5 columns, cell (row 2, col 4) continues at (row
        ' 3, col 0). On the very last cell it starts at that cell itself.
        If (Not e.FromBegin) AndAlso Me.adgvArtikel.CurrentCell IsNot Nothing Then
            Dim endOfRow As Boolean = (Me.adgvArtikel.CurrentCell.ColumnIndex + 1 >= Me.adgvArtikel.ColumnCount)
            Dim endOfRows As Boolean = (Me.adgvArtikel.CurrentCell.RowIndex + 1 >= Me.adgvArtikel.RowCount)

            If (endOfRow AndAlso endOfRows) Then
                currentColumnIndex = Me.adgvArtikel.CurrentCell.ColumnIndex
                currentRowIndex = Me.adgvArtikel.CurrentCell.RowIndex
            Else
                currentColumnIndex = If(endOfRow, 0, Me.adgvArtikel.CurrentCell.ColumnIndex + 1)
                currentRowIndex = Me.adgvArtikel.CurrentCell.RowIndex + If(endOfRow, 1, 0)
            End If
        End If

        ' A Nothing column name searches all columns.
        Dim newCell As DataGridViewCell = Me.adgvArtikel.FindCell(e.ValueToSearch, If(e.ColumnToSearch IsNot Nothing, e.ColumnToSearch.Name, Nothing), currentRowIndex, currentColumnIndex, e.WholeWord, e.CaseSensitive)

        ' wrap is always True here: if nothing is found after the start cell, the search runs
        ' again from the top-left cell, so a match before the current cell is still reached.
        If (newCell Is Nothing AndAlso wrap) Then
            newCell = Me.adgvArtikel.FindCell(e.ValueToSearch, If(e.ColumnToSearch IsNot Nothing, e.ColumnToSearch.Name, Nothing), 0, 0, e.WholeWord, e.CaseSensitive)
        End If

        If (newCell IsNot Nothing) Then
            Me.adgvArtikel.CurrentCell = newCell
        End If
    End Sub

    Private Sub cmbPlattform_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPlattform.SelectedIndexChanged
        DatenNeuLaden()
    End Sub

    Private Sub cmbStatus_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStatus.SelectedIndexChanged
        DatenNeuLaden()
    End Sub

    Private Sub DatenNeuLaden()
        ArtikelDatenLeeren()
        cSchnittstellenNameURL = cmbPlattform.SelectedItem.ToString.ToLower.Replace("-", "")

        ' Must run before any upload, because the click handlers index straight into this array.
        SchnittstellenArray = pelmeRa.Schnittstellen.SchnittstellenLaden(dbString, cmbPlattform.SelectedItem.ToString)

        Dim Status As String = "(Alle)"
        ' Maps the display choices to the stored cStatus values. The result is used with LIKE,
        ' where "%" matches every status.
        If cmbStatus.SelectedItem = "Erfolgreich" Then
            Status = "Uploaded"
        ElseIf cmbStatus.SelectedItem = "Fehlerhaft" Then
            Status = "Fehlerhafte Daten"
        ElseIf cmbStatus.SelectedItem <> "" Or cmbStatus.SelectedItem <> " " Or cmbStatus.SelectedItem = "(Alle)" Then
            Status = "%"
        Else
            Status = cmbStatus.SelectedItem.ToString
        End If

        ' Index 0 loads no data, so the grid keeps whatever it showed before.
        If cmbPlattform.SelectedIndex <> 0 Then
            ' The platform's var1 value is used as kShop. When it is empty, the literal
            ' "kShopLeer" is compared against kShop instead.
            Dim Kanal As String = AbfrageEinfach("SELECT var1 FROM SYLADOR_schnittstellen WHERE name = @p0", cmbPlattform.SelectedItem.ToString)
            If Kanal = "" Then Kanal = "kShopLeer"
            ' Column order matters: the click and menu handlers read column 0 as the article id
            ' and column 1 as the article number.
            GetData("SELECT kWawiArtikel, cArtNr AS Artikelnummer, cEAN AS Barcode, cStatus AS Status, dLetzterUpload AS Aktualisierungsdatum FROM dbo.SYLADOR_tArtikel WHERE kShop = @p0 AND cStatus LIKE @p1 ", New Object() {Kanal, Status})
        End If

    End Sub

    Private Sub adgvArtikel_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles adgvArtikel.CellClick
        ' RowIndex -1 is the header row, so a header click does not change the selection.
        If e.RowIndex <> -1 Then
            If adgvArtikel.Rows.Count > 0 Then
                ArtikelDatenLeeren()
                kArtikel = adgvArtikel.Item(0, e.RowIndex).Value.ToString

                ArtikelDatenFuellen()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Called only after ArtikelDatenLeeren has reset the panel, so any status other than the two
    ''' checked below keeps the cancel image and a hidden error label.
    ''' </summary>
    Function ArtikelDatenFuellen()

        cmdEinstellen.Enabled = True
        cmdLöschen.Enabled = True
        cmdLokalLöschen.Enabled = True
        tslblDatensätze.Text = "Datensätze: " & adgvArtikel.Rows.Count.ToString

        lblArtikelnummer.Text = "Artikelnummer: " & AbfrageEinfach("SELECT cArtNr FROM dbo.tArtikel WHERE kArtikel = @p0", kArtikel)
        ' Uses the name in the language flagged nStandard = '1'.
        lblArtikel.Text = "Artikel: " & AbfrageEinfach("SELECT cName FROM dbo.tArtikelBeschreibung WHERE kSprache = " & _
                                             "(select kSprache from dbo.tSpracheUsed WHERE nStandard = '1') " & _
                                             "AND kArtikel = @p0", kArtikel)

        ' The date is shown as AbfrageEinfach turns it into text, so its format follows the
        ' current culture.
        lblLetzterUpload.Text = "Letzter Upload: " & AbfrageEinfach("SELECT dLetzterUpload FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = @p0", kArtikel)

        Dim Status As String
        Status = AbfrageEinfach("SELECT cStatus FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = @p0", kArtikel)
        If Status = "Uploaded" Then
            pbArtikelStatus.Image = My.Resources.ok
            lblFehlermeldung.Visible = False
        ElseIf Status = "Fehlerhafte Daten" Then
            pbArtikelStatus.Image = My.Resources.cancel
            lblFehlermeldung.Visible = True
            lblFehlermeldung.Text = "Fehler: " & AbfrageEinfach("SELECT cError FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = @p0", kArtikel)
        End If

        lblPlattform.Text = "Plattform: " & cmbPlattform.SelectedItem.ToString
    End Function

    ''' <summary>
    ''' Resets the selection and the detail panel. Because kArtikel becomes "", every button handler
    ''' asks for a new click until ArtikelDatenFuellen runs again.
    ''' </summary>
    Function ArtikelDatenLeeren()

        cmdEinstellen.Enabled = False
        cmdLöschen.Enabled = False
        cmdLokalLöschen.Enabled = False
        tslblDatensätze.Text = "Datensätze: n/a"

        kArtikel = ""
        pbArtikelBild.Image = My.Resources.keinBild
        If pbArtikelBild.Image IsNot Nothing Then
            pbArtikelStatus.Image = My.Resources.cancel
        End If

        lblArtikelnummer.Text = "Artikelnummer: n/a"
        lblArtikel.Text = "Artikel: n/a"
        lblPlattform.Text = "Plattform: n/a"
        lblFehlermeldung.Text = "Fehlermeldung: n/a"
        lblFehlermeldung.Visible = False
        lblLetzterUpload.Text = "Letzter Upload: n/a"


    End Function

    Private Sub cmdEinstellen_Click(sender As Object, e As EventArgs) Handles cmdEinstellen.Click
        If kArtikel = "" Then
            MessageBox.Show("Bitte zuerst einen Artikel korrekt in der Liste anklicken.", "Hinweis")
        Else

            ' CheckProductCopy decides the path: True updates an existing copy and False creates a
            ' new one. In both cases the product is sent first and its details second, with the
            ' same settings.
            If clAllgemein.CheckProductCopy(kArtikel) = True Then

                clAllgemein.UpdateProduct(cSchnittstellenNameURL, apiKey, kArtikel, SchnittstellenArray(9), SchnittstellenArray(1), SchnittstellenArray(5), SchnittstellenArray(3))
                clAllgemein.UpdateProductDetails(cSchnittstellenNameURL, apiKey, kArtikel, SchnittstellenArray(9), SchnittstellenArray(1), SchnittstellenArray(5), SchnittstellenArray(3))
                MessageBox.Show("Artikel wurde geupdatet.", "Information")

                ' The reload clears kArtikel, so a second upload needs a new click.
                DatenNeuLaden()
            Else

                clAllgemein.AddProduct(cSchnittstellenNameURL, apiKey, kArtikel, SchnittstellenArray(9), SchnittstellenArray(1), SchnittstellenArray(5), SchnittstellenArray(3))
                clAllgemein.AddProductDetails(cSchnittstellenNameURL, apiKey, kArtikel, SchnittstellenArray(9), SchnittstellenArray(1), SchnittstellenArray(5), SchnittstellenArray(3))
                MessageBox.Show("Artikel wurde neu angelegt.", "Information")

                DatenNeuLaden()
            End If
        End If
    End Sub

    Private Sub cmdLöschen_Click(sender As Object, e As EventArgs) Handles cmdLöschen.Click
        If kArtikel = "" Then
            MessageBox.Show("Bitte zuerst einen Artikel korrekt in der Liste anklicken.", "Hinweis")
        Else
            ' Removes the article on the platform named by cSchnittstellenNameURL. The message is
            ' shown once the call returns.
            clAllgemein.DeleteProduct(cSchnittstellenNameURL, kArtikel)
            MessageBox.Show("Artikel wurde aus dem Abgleich gelöscht.", "Information")
            DatenNeuLaden()
        End If
    End Sub

    Private Sub cmdLokalLöschen_Click(sender As Object, e As EventArgs) Handles cmdLokalLöschen.Click
        If kArtikel = "" Then
            MessageBox.Show("Bitte zuerst einen Artikel korrekt in der Liste anklicken.", "Hinweis")
        Else
            ' The label text already contains the "Artikelnummer: " prefix, which therefore
            ' appears inside the question.
            Dim result = MsgBox("Soll der Artikel mit der " & lblArtikelnummer.Text & " aus den Abgleichen gelöscht werden?", vbYesNo, "Löschen bestätigen")
            If result = vbYes Then
                ' Only the local tracking row is deleted; nothing is sent to the platform. CType
                ' throws if kArtikel is not numeric.
                pelmeRa.Basis.dbUpdate(dbString, "DELETE FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = '" & CType(kArtikel, Integer) & "'")

                MessageBox.Show("Artikel erfolgreich zurückgesetzt", "Information")
                DatenNeuLaden()
            End If

        End If
    End Sub

    Private Sub adgvArtikel_MouseClick(sender As Object, e As MouseEventArgs) Handles adgvArtikel.MouseClick
        ' HitTest gives RowIndex -1 over the header or empty space, so the menu opens only over a
        ' row.
        If adgvArtikel.HitTest(e.X, e.Y).RowIndex <> -1 Then
            If (e.Button = MouseButtons.Right) Then
                rkMenueLVArtikel.Show(adgvArtikel, New Point(e.X, e.Y))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The menu actions work on all selected rows, which need not include the row that was
    ''' right-clicked.
    ''' </summary>
    Private Sub LöschenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LöschenToolStripMenuItem.Click
        Dim result = MsgBox("Sollen die gewählen Artikel aus den Abgleichen gelöscht werden?", vbYesNo, "Löschen bestätigen")
        If result = vbYes Then
            Dim controlString As String = "Die folgenden Artikel wurden erfolgreich gelöscht:"
            ' The grid is reloaded only after the loop, so SelectedRows does not change while the
            ' rows are being deleted.
            For Each row As DataGridViewRow In adgvArtikel.SelectedRows
                controlString = controlString & vbNewLine & row.Cells(1).Value
                ' Column 0 supplies the id and column 1 the article number listed in the message.
                ' The message lists each row even if Ausfuehren swallowed an error.
                Ausfuehren("DELETE FROM dbo.SYLADOR_tArtikel WHERE kWawiArtikel = @p0", row.Cells(0).Value)
            Next
            MessageBox.Show(controlString, "Information")
            DatenNeuLaden()
        End If
    End Sub

    Private Sub ArtikelUpdatenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ArtikelUpdatenToolStripMenuItem.Click
        Dim result = MsgBox("Sollen die gewählten Artikel aktualisiert werden?", vbYesNo, "Aktualisieren bestätigen")
        If result = vbYes Then
            Dim controlString As String = "Die folgenden Artikel wurden aktualisiert:"
            For Each row As DataGridViewRow In adgvArtikel.SelectedRows
                controlString = controlString & vbNewLine & row.Cells(1).Value

                ' Same update-or-add decision as cmdEinstellen, made for each row, with a single
                ' reload at the end.
                If (clAllgemein.CheckProductCopy(row.Cells(0).Value) = True) Then
                    clAllgemein.UpdateProduct(cSchnittstellenNameURL, apiKey, row.Cells(0).Value, SchnittstellenArray(9), SchnittstellenArray(1), SchnittstellenArray(5), SchnittstellenArray(3))
                    clAllgemein.UpdateProductDetails(cSchnittstellenNameURL, apiKey, row.Cells(0).Value, SchnittstellenArray(9), SchnittstellenArray(1), SchnittstellenArray(5), SchnittstellenArray(3))

                Else
                    clAllgemein.AddProduct(cSchnittstellenNameURL, apiKey, row.Cells(0).Value, SchnittstellenArray(9), SchnittstellenArray(1), SchnittstellenArray(5), SchnittstellenArray(3))
                    clAllgemein.AddProductDetails(cSchnittstellenNameURL, apiKey, row.Cells(0).Value, SchnittstellenArray(9), SchnittstellenArray(1), SchnittstellenArray(5), SchnittstellenArray(3))

                End If
            Next
            MessageBox.Show(controlString, "Information")
            DatenNeuLaden()
        End If

    End Sub

    Private Sub ArtikelLöschenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ArtikelLöschenToolStripMenuItem.Click
        Dim result = MsgBox("Sollen die gewählen Artikel aus den Onlinedatenbanken gelöscht werden?", vbYesNo, "Löschen bestätigen")
        If result = vbYes Then
            Dim controlString As String = "Die folgenden Artikel wurden erfolgreich gelöscht:"
            For Each row As DataGridViewRow In adgvArtikel.SelectedRows
                controlString = controlString & vbNewLine & row.Cells(1).Value
                ' Deletes each selected article on the platform; the local records are kept.
                clAllgemein.DeleteProduct(cSchnittstellenNameURL, row.Cells(0).Value)
            Next
            MessageBox.Show(controlString, "Information")
            DatenNeuLaden()
        End If
    End Sub


End Class
