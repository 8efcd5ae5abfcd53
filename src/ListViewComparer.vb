' Orders ListView rows by the text of one subitem column, acting as an IComparer over ListViewItem
' objects. Each comparison strips commas from both cells, then uses the first kind that fits both:
' dates, sizes ending in B/KB/MB, plain numbers, and finally ordinary string order. Descending
' order swaps the operands. The column and direction are set only in the constructor, so changing
' either needs a new comparer.
Imports System.Collections
Imports System.Windows.Forms

Friend Class ListViewComparer
    Implements IComparer
    Private m_ColumnNumber As Integer
    Private m_SortOrder As SortOrder

    Public Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder)
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim item_x As ListViewItem
        Dim item_y As ListViewItem
        Dim string_x As String
        Dim string_y As String

        item_x = CType(x, ListViewItem)
        item_y = CType(y, ListViewItem)

        ' A row with fewer subitems than the column index gets an empty string. That fails the
        ' date, size and numeric tests, so the comparison falls through to string order.
        If item_x.SubItems.Count <= m_ColumnNumber Then
            string_x = ""
        Else
            string_x = item_x.SubItems(m_ColumnNumber).Text
            ' Commas are removed so "1,234" is read as 1234 in the numeric and size branches.
            string_x = string_x.Replace(",", "")
        End If

        If item_y.SubItems.Count <= m_ColumnNumber Then
            string_y = ""
        Else
            string_y = item_y.SubItems(m_ColumnNumber).Text
            string_y = string_y.Replace(",", "")
        End If

        If m_SortOrder = SortOrder.Ascending Then
            ' Both cells must match the same kind. When one is a date and the other is a number,
            ' they compare as text.
            If IsDate(string_x) And IsDate(string_y) Then
                Return Date.Compare(CDate(string_x), CDate(string_y))
            ElseIf IsSize(string_x) And IsSize(string_y) Then
                ' Val reads the leading number and stops at the space, so "2 KB" gives 2, which is
                ' scaled to 2048, and "1.5 MB" becomes 1572864. A " B" suffix keeps the raw value.
                Dim x_value As Double = Val(string_x)
                If string_x.EndsWith(" MB") Then
                    x_value *= (1024 * 1024)
                ElseIf string_x.EndsWith(" KB") Then
                    x_value *= 1024
                End If


                Dim y_value As Double = Val(string_y)
                If string_y.EndsWith(" MB") Then
                    y_value *= (1024 * 1024)
                ElseIf string_y.EndsWith(" KB") Then
                    y_value *= 1024
                End If

                Return x_value.CompareTo(y_value)
            ElseIf IsNumeric(string_x) And IsNumeric(string_y) Then
                Dim x_value As Double = Val(string_x)
                Dim y_value As Double = Val(string_y)

                Return x_value.CompareTo(y_value)
            Else
                Return String.Compare(string_x, string_y)
            End If
        Else
            ' Descending order mirrors each ascending branch with the operands swapped.
            If IsDate(string_x) And IsDate(string_y) Then
                Return Date.Compare(CDate(string_y), CDate(string_x))
            ElseIf IsSize(string_x) And IsSize(string_y) Then
                Dim x_value As Double = Val(string_x)
                If string_x.EndsWith(" MB") Then
                    x_value *= (1024 * 1024)
                ElseIf string_x.EndsWith(" KB") Then
                    x_value *= 1024
                End If


                Dim y_value As Double = Val(string_y)
                If string_y.EndsWith(" MB") Then
                    y_value *= (1024 * 1024)
                ElseIf string_y.EndsWith(" KB") Then
                    y_value *= 1024
                End If

                Return y_value.CompareTo(x_value)
            ElseIf IsNumeric(string_x) And IsNumeric(string_y) Then
                Dim x_value As Double = Val(string_x)
                Dim y_value As Double = Val(string_y)

                Return y_value.CompareTo(x_value)
            Else
                Return String.Compare(string_y, string_x)
            End If
        End If
    End Function

    ''' <summary>
    ''' Only the suffix is tested, so "abc KB" counts as a size, and Val turns it into 0.
    ''' </summary>
    Private Function IsSize(ByVal TestString As String) As Boolean
        Return TestString.EndsWith(" B") Or TestString.EndsWith(" KB") Or TestString.EndsWith(" MB")
    End Function
End Class
