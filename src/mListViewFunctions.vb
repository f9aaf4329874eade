''' <summary>
''' Sorts a ListView by a clicked column: the two entry procedures read the caller's current sort
''' column by reference, choose a direction, move a two-character "&gt; " or "&lt; " marker from the
''' old header text to the new one, and install a ListViewComparer before calling Sort. The header
''' marker is the only stored record of the current direction, so callers must pass the same header
''' variable on every call. When objGlobalSettings.intAllowColumnSorting is 0, the sorter and
''' remembered column are cleared instead. The comparer orders cell text as numbers, then dates,
''' then strings, and a separate comparer orders groups by header text.
''' </summary>
Module mListViewFunctions
    ''' <summary>
    ''' Clicking the same column toggles direction: a header marked "&gt; " (ascending) becomes
    ''' descending, and anything else becomes ascending. A different column always starts ascending.
    ''' </summary>
    Public Sub lvwBooks_ColumnClick(ByRef lvwBooks As ListView, ByRef m_SortingColumn As ColumnHeader, ByVal eColumn As Integer)
        On Error Resume Next
        If objGlobalSettings.intAllowColumnSorting = 0 Then
            m_SortingColumn = Nothing
            lvwBooks.ListViewItemSorter = Nothing
            Exit Sub
        End If

        ' Get the new sorting column. 
        Dim new_sorting_column As ColumnHeader =
            lvwBooks.Columns(eColumn)

        ' Figure out the new sorting order.
        Dim sort_order As System.Windows.Forms.SortOrder
        ' On the first sort there is no previous marker to strip; afterwards, Substring(2) removes
        ' the two-character marker from the old header before it is placed on the new one.
        If m_SortingColumn Is Nothing Then
            ' New column. Sort ascending.
            sort_order = System.Windows.Forms.SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sorting_column.Equals(m_SortingColumn) Then
                ' Same column. Switch the sort order.
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = System.Windows.Forms.SortOrder.Descending
                Else
                    sort_order = System.Windows.Forms.SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                sort_order = System.Windows.Forms.SortOrder.Ascending
            End If

            ' Remove the old sort indicator.
            m_SortingColumn.Text =
                m_SortingColumn.Text.Substring(2)
        End If

        ' Display the new sort order.
        m_SortingColumn = new_sorting_column
        If sort_order = System.Windows.Forms.SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' Create a comparer.
        lvwBooks.ListViewItemSorter = New mListViewFunctions.ListViewComparer(eColumn, sort_order)

        ' Sort.
        lvwBooks.Sort()
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Same flow as the click handler, except that the test here is for "&lt; ". Re-applying the
    ''' same column therefore keeps its current direction ("&lt; " stays descending, "&gt; " stays
    ''' ascending) instead of toggling it.
    ''' </summary>
    Public Sub lvwBooks_Load(ByRef lvwBooks As ListView, ByRef m_SortingColumn As ColumnHeader, ByVal eColumn As Integer)
        On Error Resume Next

        If objGlobalSettings.intAllowColumnSorting = 0 Then
            m_SortingColumn = Nothing
            lvwBooks.ListViewItemSorter = Nothing
            Exit Sub
        End If

        ' Get the new sorting column. 
        Dim new_sorting_column As ColumnHeader =
            lvwBooks.Columns(eColumn)

        ' Figure out the new sorting order.
        Dim sort_order As System.Windows.Forms.SortOrder
        If m_SortingColumn Is Nothing Then
            ' New column. Sort ascending.
            sort_order = System.Windows.Forms.SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sorting_column.Equals(m_SortingColumn) Then
                ' Same column. Switch the sort order.
                If m_SortingColumn.Text.StartsWith("< ") Then
                    sort_order = System.Windows.Forms.SortOrder.Descending
                Else
                    sort_order = System.Windows.Forms.SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                sort_order = System.Windows.Forms.SortOrder.Ascending
            End If

            ' Remove the old sort indicator.
            m_SortingColumn.Text =
                m_SortingColumn.Text.Substring(2)
        End If

        ' Display the new sort order.
        m_SortingColumn = new_sorting_column
        If sort_order = System.Windows.Forms.SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' Create a comparer.
        lvwBooks.ListViewItemSorter = New mListViewFunctions.ListViewComparer(eColumn, sort_order)

        ' Sort.
        lvwBooks.Sort()
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Orders ListViewGroup objects by Header with String.CompareTo. For descending order the
    ''' operands are swapped rather than the result negated.
    ''' </summary>
    Private Class groupSorter
        Implements IComparer(Of ListViewGroup)

        Private RequiredSortOrder As SortOrder

        Public Sub New(ByRef RequiredOrder As SortOrder)
            RequiredSortOrder = RequiredOrder
        End Sub

        Public Function Compare(ByVal x As ListViewGroup, ByVal y As ListViewGroup) As Integer Implements System.Collections.Generic.IComparer(Of System.Windows.Forms.ListViewGroup).Compare
            If RequiredSortOrder = SortOrder.Ascending Then
                Return x.Header.CompareTo(y.Header)
            Else
                Return y.Header.CompareTo(x.Header)
            End If
        End Function

    End Class

    ''' <summary>
    ''' IComparer given to ListView.ListViewItemSorter; it holds the column index and direction
    ''' fixed at construction.
    ''' </summary>
    Public Class ListViewComparer
        Implements IComparer

        Private m_ColumnNumber As Integer
        Private m_SortOrder As SortOrder

        Public Sub New(ByVal column_number As Integer,
                       ByVal sort_order As SortOrder)
            m_ColumnNumber = column_number
            m_SortOrder = sort_order
        End Sub

        Public Function Compare(ByVal x As Object,
                                ByVal y As Object) As Integer _
        Implements IComparer.Compare
            Dim item_x As ListViewItem = DirectCast(x, ListViewItem)
            Dim item_y As ListViewItem = DirectCast(y, ListViewItem)

            ' Compare the two items.
            On Error Resume Next
            Dim string_x As String
            ' A row with fewer subitems than the column index compares as an empty string, so
            ' short rows sort like blank cells.
            If item_x.SubItems.Count <=
                m_ColumnNumber Then
                string_x = ""
            Else
                string_x = item_x.SubItems(m_ColumnNumber).Text
            End If
            Dim string_y As String
            If item_y.SubItems.Count <=
                m_ColumnNumber Then
                string_y = ""
            Else
                string_y = item_y.SubItems(m_ColumnNumber).Text
            End If

            If m_SortOrder = SortOrder.Ascending Then
                ' Numeric order applies only when both cells are numeric, so "9" sorts before
                ' "10", whereas as strings "10" comes first. Mixed pairs fall through to the date
                ' test and then to ordinal-free String.Compare.
                If IsNumeric(string_x) And IsNumeric(string_y) Then
                    Return CDbl(string_x).CompareTo(
                        CDbl(string_y))
                ElseIf IsDate(string_x) And IsDate(string_y) Then
                    Return CDate(string_x).CompareTo(
                        CDate(string_y))
                Else
                    Return String.Compare(string_x,
                        string_y)
                End If
            Else
                ' Descending order repeats the same three-way test with x and y swapped.
                If IsNumeric(string_x) And IsNumeric(string_y) Then
                    Return CDbl(string_y).CompareTo(
                        CDbl(string_x))
                ElseIf IsDate(string_x) And IsDate(string_y) Then
                    Return CDate(string_y).CompareTo(
                    CDate(string_x))
                Else
                    Return String.Compare(string_y,
                        string_x)
                End If

            End If
lExitFunction:
            Err.Clear()
        End Function
    End Class
End Module
