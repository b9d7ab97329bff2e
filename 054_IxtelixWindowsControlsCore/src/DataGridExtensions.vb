Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Zellen eines DataGrids finden und fokussieren.
''' </summary>
Public Module DataGridExtensions

    ''' <summary>
    ''' Die Zelle in Zeile rowIndex und Spalte columnIndex, oder Nothing.
    ''' </summary>
    <Extension()>
    Public Function GetCell(dg As DataGrid, rowIndex As Integer, columnIndex As Integer) As DataGridCell
        ' An out-of-range index or a missing grid yields Nothing rather than an exception, so
        ' callers need only a null check.
        If dg Is Nothing OrElse rowIndex < 0 OrElse rowIndex >= dg.Items.Count OrElse columnIndex < 0 OrElse columnIndex >= dg.Columns.Count Then Return Nothing
        ' ContainerFromIndex returns Nothing for rows that UI virtualization has not generated
        ' yet.
        Dim row As DataGridRow = TryCast(dg.ItemContainerGenerator.ContainerFromIndex(rowIndex), DataGridRow)
        If row Is Nothing Then
            ' Die Zeile ist virtualisiert: erst hineinscrollen, dann erzeugen.
            dg.UpdateLayout()
            dg.ScrollIntoView(dg.Items(rowIndex))
            ' The lookup is retried only once. If the row is still not realized after scrolling,
            ' the method gives up on the next line.
            row = TryCast(dg.ItemContainerGenerator.ContainerFromIndex(rowIndex), DataGridRow)
        End If
        If row Is Nothing Then Return Nothing
        ' The cells presenter sits inside the row's template. A freshly realized row may not have
        ' applied its template yet, so the template is applied and the search is repeated.
        Dim presenter As DataGridCellsPresenter = FindChild(Of DataGridCellsPresenter)(row)
        If presenter Is Nothing Then
            row.ApplyTemplate()
            presenter = FindChild(Of DataGridCellsPresenter)(row)
        End If
        If presenter Is Nothing Then Return Nothing
        ' The presenter generates cells by column index. With column virtualization, a cell that
        ' is off screen has no container until its column is scrolled into view.
        Dim cell As DataGridCell = TryCast(presenter.ItemContainerGenerator.ContainerFromIndex(columnIndex), DataGridCell)
        If cell Is Nothing Then
            dg.ScrollIntoView(row.Item, dg.Columns(columnIndex))
            cell = TryCast(presenter.ItemContainerGenerator.ContainerFromIndex(columnIndex), DataGridCell)
        End If
        ' This can still be Nothing when the second cell lookup also fails.
        Return cell
    End Function

    ''' <summary>
    ''' Fokussiert die Zelle der Spalte columnIndex in der gewählten Zeile (ohne Auswahl die erste
    ''' Zeile); beginEdit startet die Bearbeitung.
    ''' </summary>
    <Extension()>
    Public Function TrySetFocusCell(dg As DataGrid, Optional columnIndex As Integer = 0, Optional beginEdit As Boolean = False) As Boolean
        If dg Is Nothing OrElse dg.Items.Count = 0 Then Return False
        ' Without a selection, row 0 is used. For example, SelectedIndex -1 gives row 0 and
        ' SelectedIndex 3 gives row 3. A bad columnIndex makes GetCell return Nothing, so the
        ' method returns False before dg.Columns(columnIndex) is indexed.
        Dim rowIndex As Integer = If(dg.SelectedIndex < 0, 0, dg.SelectedIndex)
        Dim cell As DataGridCell = dg.GetCell(rowIndex, columnIndex)
        If cell Is Nothing Then Return False
        ' CurrentCell is what the grid's keyboard navigation and BeginEdit act on. The two focus
        ' calls that follow move logical focus and keyboard focus to the cell.
        dg.CurrentCell = New DataGridCellInfo(dg.Items(rowIndex), dg.Columns(columnIndex))
        cell.Focus()
        Keyboard.Focus(cell)
        ' BeginEdit edits the CurrentCell, so it must come after the assignment above.
        If beginEdit Then dg.BeginEdit()
        Return True
    End Function

    ''' <summary>
    ''' Wie TrySetFocusCell, wählt die Zeile aber zuerst aus.
    ''' </summary>
    <Extension()>
    Public Function TrySetFocusAndSelectCell(dg As DataGrid, Optional columnIndex As Integer = 0) As Boolean
        If dg Is Nothing OrElse dg.Items.Count = 0 Then Return False
        ' An existing selection is kept. Only an empty selection becomes row 0, which
        ' TrySetFocusCell then targets. This variant never starts editing.
        If dg.SelectedIndex < 0 Then dg.SelectedIndex = 0
        Return dg.TrySetFocusCell(columnIndex)
    End Function

    <Extension()>
    Public Function TryFocusToFirstCell(dg As DataGrid) As Boolean
        ' This targets column 0 of the selected row, or of row 0 when nothing is selected, so it
        ' is not necessarily the grid's first row. It never begins editing.
        Return dg.TrySetFocusCell(0)
    End Function

    ''' <summary>
    ''' Searches the visual tree depth first. Each child is tested before its descendants, so the
    ''' first match in child order wins. The result is Nothing when no descendant is of type T.
    ''' </summary>
    Private Function FindChild(Of T As Visual)(parent As Visual) As T
        For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(parent) - 1
            Dim child As Visual = TryCast(VisualTreeHelper.GetChild(parent, i), Visual)
            Dim found As T = TryCast(child, T)
            If found Is Nothing AndAlso child IsNot Nothing Then found = FindChild(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

End Module
