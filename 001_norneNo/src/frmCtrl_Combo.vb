Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' Drop-down window for lorsadex_ComboBox. Every exit path hides it rather than closing it, so the
''' same instance and its items serve the next drop-down. VisibleChanged then hands focus back to
''' the parent's text box (userText).
''' </summary>
Friend Class frmCtrl_Combo
	Inherits System.Windows.Forms.Form
	
	Public userIdSelectie As Integer
	Public UserControl_ScaleHeight As Integer
	Public userText As System.Windows.Forms.TextBox
	Public Parent_hwnd As Integer
    Public mView As Short 'view mode 0 - grid / 1 - picture
    Public mObjParent As lorsadex_ComboBox
    Public Event ItemSelected()
    Public p_Rect As Object 'basic form RECT for setting sizes and coordinates
    Private lvwColumnSorter As ListViewColumnSorter
    ''' <summary>
    ''' Sorts rows by the text in one column. If both values are numeric they compare as numbers, if
    ''' both are dates they compare as dates, and anything else compares as text.
    ''' </summary>
    Private Class ListViewColumnSorter
        Implements IComparer

        Private ColumnToSort As Integer
        Private OrderOfSort As SortOrder
        Private ObjectCompare As CaseInsensitiveComparer

        Public Sub New()
            ColumnToSort = 0 ' Initialize the column to be sorted
            OrderOfSort = SortOrder.None ' Initialize the sort order to none
            ObjectCompare = New CaseInsensitiveComparer ' Initialize the CaseInsensitiveComparer object
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim compareResult As Integer
            Dim listviewX As ListViewItem
            Dim listviewY As ListViewItem
            ' Cast the objects to be compared to ListViewItem objects
            listviewX = CType(x, ListViewItem)
            listviewY = CType(y, ListViewItem)
            ' Compare the two items
            Dim s1 As String
            Dim s2 As String
            ' A row with fewer subitems than the sort column compares as empty text instead of
            ' throwing.
            If listviewX.SubItems.Count <= ColumnToSort Then
                s1 = ""
            Else
                s1 = listviewX.SubItems(ColumnToSort).Text
            End If
            If listviewY.SubItems.Count <= ColumnToSort Then
                s2 = ""
            Else
                s2 = listviewY.SubItems(ColumnToSort).Text
            End If

            If (OrderOfSort = SortOrder.Ascending) Then
                ' Both sides must pass the test. "9" against "10" sorts 9 first as numbers, while
                ' "10" against "abc" falls through to text order.
                If IsNumeric(s1) And IsNumeric(s2) Then
                    compareResult = CDbl(s1).CompareTo(CDbl(s2))
                ElseIf IsDate(s1) And IsDate(s2) Then
                    compareResult = Date.Parse(s1).CompareTo(Date.Parse(s2))
                Else
                    compareResult = String.Compare(s1, s2)
                End If
            Else
                ' Every order other than Ascending lands here, including the initial None.
                ' Swapping the operands reverses the order.
                If IsNumeric(s1) And IsNumeric(s2) Then
                    compareResult = CDbl(s2).CompareTo(CDbl(s1))
                ElseIf IsDate(s1) And IsDate(s2) Then
                    compareResult = Date.Parse(s2).CompareTo(Date.Parse(s1))
                Else
                    compareResult = String.Compare(s2, s1)
                End If
            End If

            Return compareResult
        End Function

        Public Property SortColumn() As Integer
            Set(ByVal Value As Integer)
                ColumnToSort = Value
            End Set
            Get
                Return ColumnToSort
            End Get
        End Property

        Public Property Order() As SortOrder
            Set(ByVal Value As SortOrder)
                OrderOfSort = Value
            End Set
            Get
                Return OrderOfSort
            End Get
        End Property
    End Class

    '**********************************************************************************
    '* Form Name:           frmCtrl_Combo
    '* Created:             09/11/2003
    '* PURPOSE              Contains the LORSADEX_Combo Control - KEY PRESSED
    '**********************************************************************************
    Public Sub frmCtrl_Combo_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim keycode As Short = eventArgs.KeyCode
        ' Moves the modifier bits down to small flags: Shift gives 1, Control 2 and Alt 4, so
        ' Ctrl+Shift+A yields 3.
        Dim shift As Short = eventArgs.KeyData \ &H10000
        ' Close the user to keep typing
        If (keycode = System.Windows.Forms.Keys.Escape Or keycode = System.Windows.Forms.Keys.Return Or keycode = System.Windows.Forms.Keys.Tab) AndAlso Me.Visible Then
            ' Hiding raises VisibleChanged, which returns focus to the parent's text box and stops the timer.
            Me.Hide()
        ElseIf keycode = System.Windows.Forms.Keys.Delete Then
            'Prohibit the deletion of text
            userText.Text = ""
        End If
    End Sub
    '**********************************************************************************
    '* Form Name:           frmCtrl_Combo
    '* Created:             09/11/2003
    '* PURPOSE              Contains the LORSADEX_Combo Control - LOAD FORM
    '**********************************************************************************
    Private Sub frmCtrl_Combo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Any failure here, such as a missing mObjParent, skips to the next statement, so the
        ' timer is still started.
        On Error Resume Next
        If lstComboList.Items.Count > 0 Then
            ' Items are keyed "k" plus the parent's value, so a value of 42 looks up "k42". An
            ' unknown key gives Nothing, and then no item is focused.
            If Not lstComboList.Items.Item("k" & mObjParent.Value) Is Nothing Then
                lstComboList.Items.Item("k" & mObjParent.Value).Focused = True
            End If
        End If
        If Not lstComboList.FocusedItem Is Nothing Then
            lstComboList.FocusedItem.EnsureVisible()
        End If
        'Make the user timer to track the mouse location active
        tmrFocus.Enabled = True
        ' KeyPreview is on, so Escape, Enter and Tab reach the form's KeyDown while the list holds
        ' focus.
        lstComboList.Focus()
    End Sub
    Private Sub frmCtrl_Combo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        On Error Resume Next 'avoid debugging issue if user clicks/focuses somewhere inside the form borders
        mObjParent.Select()
    End Sub
    Private Sub frmCtrl_Combo_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
    End Sub
    Private Sub frmCtrl_Combo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
    End Sub
    '**********************************************************************************
    '* Form Name:           frmCtrl_Combo
    '* Created:             09/11/2003
    '* PURPOSE              Contains the LORSADEX_Combo Control - on Resize
    '**********************************************************************************
    Private Sub frmCtrl_Combo_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ' Only grid view (0) fits the list to the client area; other views leave the layout alone.
        If mView = 0 Then
            lstComboList.SetBounds(0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
            If lstComboList.Columns.Count = 1 Then
                ' The column is the list width less 20, so a 396-pixel client area gives a
                ' 376-pixel column.
                lstComboList.Columns.Item(0).Width = lstComboList.Width - 20 'resize the column
            End If

            ' The parent's font is reapplied on every resize and replaces the designer font.
            If mObjParent Is Nothing = False Then lstComboList.Font = mObjParent.Font
            lstComboList.Focus()
        End If
    End Sub
    Private Sub lstComboList_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lstComboList.ColumnClick
        Try
            ' The sorter is created on the first header click with column 0 and no order. A first
            ' click on column 0 therefore takes the toggle branch and still ends ascending; any
            ' other column takes the else branch.
            If lvwColumnSorter Is Nothing Then
                lvwColumnSorter = New ListViewColumnSorter
                ' Assign the ListViewColumnSorter to the ListView.
                lstComboList.ListViewItemSorter = lvwColumnSorter
            End If
            ' Determine whether the column is the same as the last column clicked.
            If eventArgs.Column = lvwColumnSorter.SortColumn Then
                ' Reverse the current sort direction for this column.
                If lvwColumnSorter.Order = SortOrder.Ascending Then
                    lvwColumnSorter.Order = SortOrder.Descending
                Else
                    lvwColumnSorter.Order = SortOrder.Ascending
                End If
            Else
                ' Set the column number that is to be sorted; default to ascending.
                lvwColumnSorter.SortColumn = eventArgs.Column
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
            ' Perform the sort with these new sort options.
            lstComboList.Sort()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    '**********************************************************************************
    '* Form Name:           frmCtrl_Combo
    '* Created:             09/11/2003
    '* PURPOSE              Contains the LORSADEX_Combo Control
    '* Modified:            12/04/2007 when clicked an item the form is closed
    '**********************************************************************************
    Private Sub lstComboList_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstComboList.DoubleClick
        Dim selItem As ListView.SelectedListViewItemCollection = lstComboList.SelectedItems
        Try
            ' If no item selected Then exit
            If selItem Is Nothing Then Exit Sub
            Dim aItem As ListViewItem
            ' Process selected items (will always happen)
            For Each aItem In selItem
                ' The parent receives the item before the event is raised, so handlers can read
                ' it. Only the first selected item is used, and with MultiSelect off there is at
                ' most one.
                mObjParent.ItemSelected = aItem
                RaiseEvent ItemSelected()
                Exit For
            Next aItem
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' The form hides even when nothing is selected or the handoff throws.
            Me.Hide()
        End Try
    End Sub
    ''' <summary>
    ''' Runs every 2 ms while visible. It hides the form when the left button is down and the cursor
    ''' lies left of, above, right of or below it. Any nonzero key state counts as down.
    ''' </summary>
    Private Sub tmrFocus_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrFocus.Tick
        On Error Resume Next
        Dim Mouse_Pos As Point
        Dim Mouse_PosClient As Point
        Mouse_Pos = Windows.Forms.Cursor.Position
        Mouse_PosClient = Me.PointToClient(Mouse_Pos)
        Dim lLeft As Boolean
        Dim lRight As Boolean
        lLeft = GetAsyncKeyState(VK_LBUTTON)
        lRight = GetAsyncKeyState(VK_RBUTTON)

        ' When this is true the tick ends here, so the form stays open and the timer state below
        ' is not updated.
        If mObjParent.InFocusControl(Parent_hwnd) Then
            Exit Sub
        End If

        If Mouse_PosClient.X < 0 And lLeft Then
            Me.Hide()
        End If
        If Mouse_PosClient.Y < 0 And lLeft Then
            Me.Hide()
        End If

        ' With no border, the form's location maps to client point 0, 0, so the right bound is
        ' just the width: 396 for the designer size.
        If Mouse_PosClient.X > PointToClient(Me.Location).X + Me.Width And lLeft Then
            Me.Hide()
        End If

        If Mouse_PosClient.Y > PointToClient(Me.Location).Y + Me.Height And lLeft Then
            Me.Hide()
        End If
        'True - Visible status else false
        tmrFocus.Enabled = Me.Visible

    End Sub
    Private Sub lstComboList_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstComboList.ItemActivate
    End Sub
    Private Sub lstComboList_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstComboList.MouseDoubleClick
        Dim selItem As ListView.SelectedListViewItemCollection = lstComboList.SelectedItems
        ' The same double-click also raises DoubleClick, which has already handed the item on and
        ' hidden the form.
        If Not Visible Then Exit Sub
        Try
            ' If no item selected Then exit
            If selItem Is Nothing Then Exit Sub
            Dim aItem As ListViewItem
            ' Process selected items (will always happen)
            For Each aItem In selItem
                mObjParent.ItemSelected = aItem
                RaiseEvent ItemSelected()
                Exit For
            Next aItem
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Me.Hide()
        End Try
    End Sub
    Private Sub lstComboList_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles lstComboList.PreviewKeyDown
        ' Tab is a dialog key for the list: taken as input, it reaches KeyDown and closes the form.
        If e.KeyCode = System.Windows.Forms.Keys.Tab Then e.IsInputKey = True
    End Sub
    Private Sub lstComboList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstComboList.MouseLeave
    End Sub
    Private Sub lstComboList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstComboList.MouseMove
    End Sub

    Private Sub lstComboList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstComboList.SelectedIndexChanged
        Dim selItem As ListView.SelectedListViewItemCollection = lstComboList.SelectedItems
        ' Selections made while the form is hidden do not reach the parent. Unlike a double-click,
        ' a selection change leaves the form open.
        If Not Visible Then
            Exit Sub
        End If
        Try
            ' If no item selected Then exit
            If selItem Is Nothing Then Exit Sub
            Dim aItem As ListViewItem
            ' Process selected items (will always happen)
            For Each aItem In selItem
                mObjParent.ItemSelected = aItem
                RaiseEvent ItemSelected()
                Exit For
            Next aItem
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub frmCtrl_Combo_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Clearing the sorter means the next header click starts a fresh one at column 0.
        If Not Visible Then
            userText.Focus()
            lvwColumnSorter = Nothing
        Else
            ' On show, the item matching the parent's value is focused and scrolled into view, as
            ' in Load.
            If lstComboList.Items.Count > 0 Then
                If Not lstComboList.Items.Item("k" & mObjParent.Value) Is Nothing Then
                    lstComboList.Items.Item("k" & mObjParent.Value).Focused = True
                    lstComboList.Items.Item("k" & mObjParent.Value).EnsureVisible()
                End If
            End If
        End If
        tmrFocus.Enabled = Visible
    End Sub
End Class
