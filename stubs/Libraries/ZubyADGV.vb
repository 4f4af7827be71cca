' Stand-in for the Zuby.ADGV library (AdvancedDataGridView), which NuGet does not serve here:
' a DataGridView with a real cell search, and a search tool bar that raises Search.
Namespace Zuby.ADGV

    Public Class AdvancedDataGridView
        Inherits DataGridView

        ''' <summary>
        ''' This is only stored. Unlike Zuby.ADGV, setting it adds no filter and sort menus to the
        ''' column headers in this stub.
        ''' </summary>
        Public Property FilterAndSortEnabled As Boolean
        ''' <summary>
        ''' This grid raises no filter-string or sort-string events, so these two settings change
        ''' nothing in this stub.
        ''' </summary>
        Public Property FilterStringChangedInvokeBeforeDatasourceUpdate As Boolean
        Public Property SortStringChangedInvokeBeforeDatasourceUpdate As Boolean

        Private _beobachtet As BindingSource
        Private _bindet As Boolean

        ''' <summary>
        ''' A grid bound to a BindingSource binds again when the BindingSource gets new data, so
        ''' the new rows show (Mono's DataGridView does not do that by itself).
        ''' </summary>
        Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
            MyBase.OnDataSourceChanged(e)
            If _bindet Then Return
            If _beobachtet IsNot Nothing Then RemoveHandler _beobachtet.DataSourceChanged, AddressOf NeuBinden
            _beobachtet = TryCast(DataSource, BindingSource)
            If _beobachtet IsNot Nothing Then AddHandler _beobachtet.DataSourceChanged, AddressOf NeuBinden
        End Sub

        Private Sub NeuBinden(ByVal sender As Object, ByVal e As EventArgs)
            _bindet = True
            Try
                Dim quelle As Object = DataSource
                DataSource = Nothing
                DataSource = quelle
            Finally
                _bindet = False
            End Try
        End Sub

        ''' <summary>
        ''' This only makes the column unsortable, because this stub's headers have no filter menu
        ''' to switch off.
        ''' </summary>
        Public Sub DisableFilterAndSort(ByVal column As DataGridViewColumn)
            If column IsNot Nothing Then column.SortMode = DataGridViewColumnSortMode.NotSortable
        End Sub

        ''' <summary>
        ''' The first cell from (rowIndex, columnIndex) on, row by row, whose text contains the value
        ''' (or equals it with wholeWord); only the named column when one is given.
        ''' </summary>
        Public Function FindCell(ByVal valueToFind As String, ByVal columnName As String, ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal isWholeWordSearch As Boolean, ByVal isCaseSensitive As Boolean) As DataGridViewCell
            If String.IsNullOrEmpty(valueToFind) OrElse rowIndex < 0 OrElse columnIndex < 0 Then Return Nothing
            Dim vergleich As StringComparison = If(isCaseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            For r As Integer = rowIndex To RowCount - 1
                For c As Integer = If(r = rowIndex, columnIndex, 0) To ColumnCount - 1
                    If columnName IsNot Nothing AndAlso Columns(c).Name <> columnName Then Continue For
                    Dim zelle As DataGridViewCell = Rows(r).Cells(c)
                    If Not zelle.Visible Then Continue For
                    Dim text As String = If(zelle.FormattedValue Is Nothing, "", zelle.FormattedValue.ToString())
                    If isWholeWordSearch Then
                        If String.Equals(text, valueToFind, vergleich) Then Return zelle
                    ElseIf text.IndexOf(valueToFind, vergleich) >= 0 Then
                        Return zelle
                    End If
                Next
            Next
            Return Nothing
        End Function
    End Class

    Public Class AdvancedDataGridViewSearchToolBarSearchEventArgs
        Inherits EventArgs

        Public Property ValueToSearch As String
        Public Property ColumnToSearch As DataGridViewColumn
        Public Property CaseSensitive As Boolean
        Public Property WholeWord As Boolean
        Public Property FromBegin As Boolean
    End Class

    Public Class AdvancedDataGridViewSearchToolBar
        Inherits ToolStrip

        Public Event Search(ByVal sender As Object, ByVal e As AdvancedDataGridViewSearchToolBarSearchEventArgs)

        Private ReadOnly _spalte As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly _text As New Suchfeld
        Private ReadOnly _anfang As New ToolStripButton("Vom Anfang") With {.CheckOnClick = True}
        Private ReadOnly _wort As New ToolStripButton("Ganzes Wort") With {.CheckOnClick = True}
        Private ReadOnly _gross As New ToolStripButton("Groß/klein") With {.CheckOnClick = True}
        Private ReadOnly _suchen As New ToolStripButton("Suchen")
        Private _spalten As New List(Of DataGridViewColumn)

        ''' <summary>The search text box, 160 wide in the bar's layout (Mono sizes an empty one to nothing).</summary>
        Private Class Suchfeld
            Inherits ToolStripTextBox

            Public Overrides Function GetPreferredSize(ByVal constrainingSize As Drawing.Size) As Drawing.Size
                Return New Drawing.Size(160, MyBase.GetPreferredSize(constrainingSize).Height)
            End Function
        End Class

        Public Sub New()
            MyBase.New()
            Items.AddRange(New ToolStripItem() {_spalte, _text, _anfang, _wort, _gross, _suchen})
            AddHandler _suchen.Click, Sub() SucheAusloesen()
            AddHandler _text.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then SucheAusloesen()
            SetColumns(Nothing)
        End Sub

        ''' <summary>
        ''' The columns offered; the first entry searches all of them.
        ''' </summary>
        Public Sub SetColumns(ByVal columns As DataGridViewColumnCollection)
            _spalten = New List(Of DataGridViewColumn)
            _spalte.Items.Clear()
            _spalte.Items.Add("(Alle Spalten)")
            If columns IsNot Nothing Then
                For Each c As DataGridViewColumn In columns
                    If c.Visible Then
                        _spalten.Add(c)
                        _spalte.Items.Add(c.HeaderText)
                    End If
                Next
            End If
            _spalte.SelectedIndex = 0
        End Sub

        Private Sub SucheAusloesen()
            If _text.Text.Trim() = "" Then Return
            RaiseEvent Search(Me, New AdvancedDataGridViewSearchToolBarSearchEventArgs With {
                .ValueToSearch = _text.Text,
                .ColumnToSearch = If(_spalte.SelectedIndex > 0, _spalten(_spalte.SelectedIndex - 1), Nothing),
                .CaseSensitive = _gross.Checked,
                .WholeWord = _wort.Checked,
                .FromBegin = _anfang.Checked})
        End Sub
    End Class

End Namespace
