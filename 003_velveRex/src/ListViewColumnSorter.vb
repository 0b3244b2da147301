' Sorts ListView rows by comparing the text of one chosen column, for use as a ListView item
' sorter. Order picks the direction. Ascending compares x to y, and any other value swaps them.
' Within each direction, two numeric texts are compared as numbers, two date texts as dates, and
' anything else as strings. A row that lacks the column counts as an empty string.
Option Strict Off
Option Explicit On

Public Class ListViewColumnSorter
    Implements System.Collections.IComparer

    Public Sub New()

        ColumnToSort = 0

        OrderOfSort = System.Windows.Forms.SortOrder.None

        ObjectCompare = New System.Collections.CaseInsensitiveComparer
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim listviewX As System.Windows.Forms.ListViewItem
        Dim listviewY As System.Windows.Forms.ListViewItem


        listviewX = CType(x, System.Windows.Forms.ListViewItem)

        listviewY = CType(y, System.Windows.Forms.ListViewItem)

        Dim item_v1 As String
        ' A row with fewer subitems than the column index sorts as empty text. For example,
        ' SortColumn 3 on an item with only 2 subitems yields "".
        If listviewX.SubItems.Count <= ColumnToSort Then
            item_v1 = ""
        Else
            item_v1 = listviewX.SubItems(ColumnToSort).Text
        End If

        Dim item_v2 As String
        If listviewY.SubItems.Count <= ColumnToSort Then
            item_v2 = ""
        Else
            item_v2 = listviewY.SubItems(ColumnToSort).Text
        End If

        ' Any Order other than Ascending sorts descending by swapping the operands, and that
        ' includes None, the value the constructor sets.
        If OrderOfSort = System.Windows.Forms.SortOrder.Ascending Then
            ' Numbers are tried before dates and text. As numbers, "5" comes before "10", whereas
            ' a string comparison would put "10" first.
            If IsNumeric(item_v1) And IsNumeric(item_v2) Then

                Compare = CDbl(item_v1).CompareTo(CDbl(item_v2))
            ElseIf IsDate(item_v1) And IsDate(item_v2) Then
                Compare = DateTime.Parse(item_v1).CompareTo(DateTime.Parse(item_v2))
            Else
                ' String.Compare here is case-sensitive and culture-aware, so it ignores the
                ' case-insensitive comparer stored in the constructor.
                Compare = String.Compare(item_v1, item_v2)
            End If
        Else
            If IsNumeric(item_v1) And IsNumeric(item_v2) Then

                Compare = CDbl(item_v2).CompareTo(CDbl(item_v1))
            ElseIf IsDate(item_v1) And IsDate(item_v2) Then

                Compare = DateTime.Parse(item_v2).CompareTo(DateTime.Parse(item_v1))
            Else
                Compare = String.Compare(item_v2, item_v1)
            End If
        End If

    End Function
    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)

            ColumnToSort = Value

        End Set
        Get

            SortColumn = ColumnToSort
        End Get
    End Property
    Public Property Order() As System.Windows.Forms.SortOrder
        Set(ByVal Value As System.Windows.Forms.SortOrder)

            OrderOfSort = Value

        End Set
        Get

            Order = OrderOfSort
        End Get
    End Property

    Private ColumnToSort As Integer

    Private OrderOfSort As System.Windows.Forms.SortOrder

    Private ObjectCompare As System.Collections.CaseInsensitiveComparer
End Class
