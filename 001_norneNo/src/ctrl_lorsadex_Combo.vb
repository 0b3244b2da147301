' A dropdown input control that shows its current choice in a text box and keeps its options in a
' ListView on a separate popup form, with a second mode in which the text box edits a date. Items
' arrive either from Add calls or from a SQL Server query that the bound properties build and that
' FILL_LISTVIEW_FROM_DB runs. The KeyDown logic collects typed characters into a prefix buffer.
' Prepare_DropDown creates the popup on demand, matches that buffer against item text, and
' positions and shows the popup under the control. FILL_COMBO, the Value and Key setters, Up and
' Down, Delete and the popup's ItemSelected event all rewrite the same shared state: m_Value,
' m_Key, m_ItemSelected, crtItem and the text box text. Timers follow the mouse, focus and date
' typing, and ValueChanged is raised from most of these paths.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' The custom KeyUp, Mouse and KeyPress events shadow the base events, so a handler attached
''' through a lorsadex_ComboBox reference gets the argument classes declared here, and ValueChanged
''' is the event the designer offers by default. All list data lives on the frmCtrl_Combo held in
''' xfrm, not on the control itself.
''' </summary>
<System.Runtime.InteropServices.ProgId("ctrl_lorsadex_Combo_NET.ctrl_lorsadex_Combo")> <System.ComponentModel.DefaultEvent("ValueChanged")> <System.Drawing.ToolboxBitmap(GetType(lorsadex_ComboBox), "ctrl_lorsadex_Combo.ToolboxBitmap")> Public Class lorsadex_ComboBox
    Inherits System.Windows.Forms.UserControl
    'UPGRADE_NOTE: Terminate was upgraded to UserControl_Terminate. Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    'UPGRADE_NOTE: Initialize was upgraded to UserControl_Initialize. Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="B518DE20-BCC5-4E32-A5FA-38DC2A7E7D45"'

#Region "DECLARARE EVENIMENTE"

    ''' <summary>
    ''' InitializeComponent runs first, so the text box, the timers and Picture2 exist before
    ''' UserControl_Initialize resets the click and menu flags and puts crtItem on the first list
    ''' position.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.

        InitializeComponent()
        UserControl_Initialize()
    End Sub

#Region "KeyPressEventArgs"
	    
	    ''' <summary>
	    ''' Carries a key code as a Short. The constructor takes it ByRef but copies it into the
	    ''' public field, so a handler that changes KeyAscii does not change the caller's variable.
	    ''' </summary>
	    <System.Runtime.InteropServices.ProgId("KeyPressEventArgs_NET.KeyPressEventArgs")> Public NotInheritable Class KeyPressEventArgs
		Inherits EventArgs
		
		Public Sub New(ByRef KeyAscii As Short)
			Me.KeyAscii = KeyAscii
		End Sub
		Public KeyAscii As Short
	End Class

	    
#End Region

#Region "KeyDownEventArgs"
	    
	    ''' <summary>
	    ''' Holds a key code and a modifier mask as copied fields, in the same layout as
	    ''' KeyUpEventArgs. The public KeyDown event of the control passes the standard KeyEventArgs
	    ''' instead.
	    ''' </summary>
	    <System.Runtime.InteropServices.ProgId("KeyDownEventArgs_NET.KeyDownEventArgs")> Public NotInheritable Class KeyDownEventArgs
		Inherits EventArgs
		
		Public Sub New(ByRef KeyCode As Short, ByRef Shift As Short)
			Me.KeyCode = KeyCode
			Me.Shift = Shift
		End Sub
		Public KeyCode As Short
		Public Shift As Short
	End Class

	    
#End Region

#Region "MouseUpEventArgs"
	    
	    ''' <summary>
	    ''' Button is 1, 2 or 4 for the left, right or middle button, Shift is a mask with Shift 1,
	    ''' Ctrl 2 and Alt 4, and X and Y are in twips, as computed by the control's MouseUp
	    ''' handler. The ByRef arguments are copied into the fields.
	    ''' </summary>
	    <System.Runtime.InteropServices.ProgId("MouseUpEventArgs_NET.MouseUpEventArgs")> Public NotInheritable Class MouseUpEventArgs
		Inherits EventArgs
		
		Public Sub New(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
			Me.Button = Button
			Me.Shift = Shift
			Me.X = X
			Me.Y = Y
		End Sub
		Public Button As Short
		Public Shift As Short
		Public X As Single
		Public Y As Single
	End Class

	    
#End Region

#Region "MouseMoveEventArgs"
	    
	    ''' <summary>
	    ''' Same fields and units as MouseUpEventArgs, filled by the MouseMove handler for every
	    ''' move, with any button state.
	    ''' </summary>
	    <System.Runtime.InteropServices.ProgId("MouseMoveEventArgs_NET.MouseMoveEventArgs")> Public NotInheritable Class MouseMoveEventArgs
		Inherits EventArgs
		
		Public Sub New(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
			Me.Button = Button
			Me.Shift = Shift
			Me.X = X
			Me.Y = Y
		End Sub
		Public Button As Short
		Public Shift As Short
		Public X As Single
		Public Y As Single
	End Class

	    
#End Region

#Region "MouseDownEventArgs"
	    
	    ''' <summary>
	    ''' Same fields and units as MouseUpEventArgs. The MouseDown handler creates it only for the
	    ''' left button, so Button is 1 whenever it is raised from this class.
	    ''' </summary>
	    <System.Runtime.InteropServices.ProgId("MouseDownEventArgs_NET.MouseDownEventArgs")> Public NotInheritable Class MouseDownEventArgs
		Inherits EventArgs
		
		Public Sub New(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
			Me.Button = Button
			Me.Shift = Shift
			Me.X = X
			Me.Y = Y
		End Sub
		Public Button As Short
		Public Shift As Short
		Public X As Single
		Public Y As Single
	End Class

	    
#End Region

#Region "KeyUpEventArgs"
	    
	    ''' <summary>
	    ''' Key code and modifier mask copied from the ByRef arguments, so a handler's changes do
	    ''' not flow back.
	    ''' </summary>
	    <System.Runtime.InteropServices.ProgId("KeyUpEventArgs_NET.KeyUpEventArgs")> Public NotInheritable Class KeyUpEventArgs
		Inherits EventArgs
		
		Public Sub New(ByRef KeyCode As Short, ByRef Shift As Short)
			Me.KeyCode = KeyCode
			Me.Shift = Shift
		End Sub
		Public KeyCode As Short
		Public Shift As Short
	End Class

	    
#End Region


#Region "DECLARE"

    ''' <summary>
    ''' Set once the list has been loaded, so Up, Down and Prepare_DropDown call FILL_COMBO only the
    ''' first time. INIT_CONTROLS, Add with all default arguments and Clear set it back to False to
    ''' force the next reload.
    ''' </summary>
    Private bFillCombo As Boolean
    Private mctrlName As String

    ''' <summary>
    ''' Mouse receives the cursor's screen position on each MousePos tick. MouseOverMe receives the
    ''' position from the last MouseMove over the control. MousePos_Tick compares the two to choose
    ''' MyState.
    ''' </summary>
    Private Mouse As modTypeEnum.POINTAPI
    Private MouseOverMe As modTypeEnum.POINTAPI
    ''' <summary>
    ''' MouseClick_Renamed is True between a left MouseDown and the matching MouseUp. MenuOpened is
    ''' set by CreateMenu and cleared by tmrFocus once the popup is hidden.
    ''' </summary>
    Private MouseClick_Renamed As Boolean
    Private MenuOpened As Boolean
    Private iIconIndex As Short
    Private MyState As modTypeEnum.ButtonState
    Private MyTabState As modTypeEnum.TabSelected

    'Property Variables:
    Private m_TabSelectColor As System.Drawing.Color

    Private m_BackColor As System.Drawing.Color
    Private m_ForeColor As System.Drawing.Color

    ''' <summary>
    ''' Set by the arrow picture click before the list is shown.
    ''' </summary>
    Dim dClicked As Boolean
    'Default Property Values:
    Const m_def_sBoundWhere As String = ""
    Const m_def_sBoundId As String = ""
    Const m_def_ItemsCount As Short = 0
    Const m_def_sBoundText As String = ""
    Const m_def_Table_Bound As String = ""
    Const m_def_Bound As Boolean = False
    Const m_def_Columns As Short = 1
    Const m_def_IndexPicture As Short = 1
    Const m_def_DropWidth As Short = 0
    Const m_def_Key As Short = 0
    Const m_def_FirstfromListSelected As Short = 0
    Const m_def_ViewType As Short = 0
    Const m_def_Value As Short = 0
    Private m_def_TabSelectColor As System.Drawing.Color = System.Drawing.Color.Black
    Const m_def_MinDate As Date = #1/1/1900#
    Const m_def_MaxDate As Date = #12/31/9999#
    Const m_def_ValueDate As Date = #1/1/1900#
    Private m_sBoundGroupBy As String
    Private m_sBoundWhere As String
    Private m_sBoundId As String
    ''' <summary>
    ''' Only read from and written to the property bag. The ItemsCount getter reports the live list
    ''' count instead.
    ''' </summary>
    Private m_ItemsCount As Integer
    Private m_sBoundText As String
    Private m_Table_Bound As String
    Private m_Bound As Boolean
    Private m_Columns As Short
    ''' <summary>
    ''' The list item that matches the current value, or Nothing when no item matches. The Value
    ''' setter clears it before resolving it again from the list.
    ''' </summary>
    Private m_ItemSelected As System.Windows.Forms.ListViewItem
    Private m_IndexPicture As Short
    ''' <summary>
    ''' Popup width in the same units as Width. Zero means "use the control's width", and the Resize
    ''' handler keeps it no narrower than the control.
    ''' </summary>
    Private m_DropWidth As Integer
    ''' <summary>
    ''' Item name of the current choice. The Value setter and a pick in the popup keep it in step
    ''' with m_Value, and Delete empties it.
    ''' </summary>
    Private m_Key As String
    Private m_FirstfromListSelected As Boolean
    Private m_MinDate As Date
    Private m_MaxDate As Date
    Private m_ViewType As modHelpers.lorsadexViewType
    Private m_ValueDate As Date
    Private m_Value As Long
    ''' <summary>
    ''' Declared WithEvents so that xfrm_ItemSelected runs when the popup reports a choice.
    ''' Prepare_DropDown, FILL_COMBO and Add create it on demand, and Clear and Disposed drop it.
    ''' </summary>
    Private WithEvents xfrm As frmCtrl_Combo
    ''' <summary>
    ''' strKeyPress is the typed prefix that the KeyDown logic builds and Prepare_DropDown matches.
    ''' strKey_Search holds the prefix of the last bound query, so Enter does not re-run the same
    ''' search.
    ''' </summary>
    Dim strKeyPress As String
    Dim strKey_Search As String
    ''' <summary>
    ''' Guard that makes one selection raise ValueChanged only once. TextChanged sets it, and the
    ''' KeyDown logic and xfrm_ItemSelected reset it before they decide whether to raise the event
    ''' themselves.
    ''' </summary>
    Dim bChange As Boolean
    Dim tColorSet As modTypeEnum.ColorSet
    ''' <summary>
    ''' 1-based position of the current item, used by Up and Down. A database load and Delete set it
    ''' to 0, and Up and Down clamp it back to 1 before indexing with crtItem - 1.
    ''' </summary>
    Dim crtItem As Integer
    ''' <summary>
    ''' SqlClient connection string. FILL_COMBO queries the database only when both this and
    ''' sSQLScript are non-empty.
    ''' </summary>
    Public sSQLConexiune As String

    ''' <summary>
    ''' Query text for the next FILL_COMBO. In bound mode the Enter search and the Value setter
    ''' overwrite it, and Clear empties it.
    ''' </summary>
    Public sSQLScript As String
    ''' <summary>
    ''' The text box content as it was just before the latest key was processed, for the caller's
    ''' KeyDown handlers.
    ''' </summary>
    Public strBeforeKeydown As String

    ''' <summary>
    ''' Win32 keyboard-state functions from user32. GetKeyState is the one the KeyDown logic calls,
    ''' to read the NumLock toggle.
    ''' </summary>
    Private Declare Function SetKeyboardState Lib "user32" (ByRef lppbKeyState As Byte) As Integer
    Private Declare Function GetKeyboardState Lib "user32" (ByRef pbKeyState As Byte) As Integer
    Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Short
#End Region

#Region "PROPERTY BOUNDCHANGE GENERATED EVENT"
    ''' <summary>
    ''' Each property-change event is raised by its setter after the new value is stored, with no
    ''' arguments, so handlers read the new value from the property.
    ''' </summary>
    Public Event BoundChange()
#End Region

#Region "PROPERTY VALUEDATECHANGE GENERATED VENT"
    Public Event ValueDateChange()
#End Region

#Region "PROPERTY TABSELECTCOLORCHANGE GENERATED CHENGE EVENT"
    Public Event TabSelectColorChange()
#End Region

#Region "PROPERTY TABLE_BOUNDCHANGE GENERATED EVENT"
    Public Event Table_BoundChange()
#End Region

#Region "PROPERTY SBOUNDTEXTCHANGE GENERATED VENT"
    Public Event sBoundTextChange()
#End Region

#Region "PROPERTY FORECOLORCHANGE GENERATED VENT"
    Public Event ForeColorChange()
#End Region

#Region "PROPERTY MINDATECHANGE GENERATED VENT"
    Public Event MinDateChange()
#End Region

#Region "PROPERTY VIEWTYPECHANGE GENERATED VENT"
    Public Event ViewTypeChange()
#End Region

#Region "PROPERTY INDEXPICTURECHANGE GENERATED VENT"
    Public Event IndexPictureChange()
#End Region

#Region "PROPERTY ITEMSELECTEDCHANGE GENERATED VENT"
    Public Event ItemSelectedChange()
#End Region

#Region "PROPERTY VALUECHANGE GENERATED VENT"
    Public Event ValueChange()
#End Region

#Region "PROPERTY FIRSTFROMLISTSELECTEDCHANGE GENERATED EVENT"
    Public Event FirstfromListSelectedChange()
#End Region

#Region "PROPERTY DBCONNECTIONCHANGE GENERATED EVENT"
    Public Event DBConnectionChange()
#End Region

#Region "PROPERTY KEYCHANGE GENERATED ENVENT"
    Public Event KeyChange()
#End Region

#Region "PROPERTY MAXDATECHANGE GENERATED ENVENT"
    Public Event MaxDateChange()
#End Region

#Region "PROPERTY SBOUNDIDCHANGE GENERATED ENVENT"
    Public Event sBoundIdChange()
#End Region

#Region "PROPERTY SBOUNDGROUPBYCHANGE GENERATED EVENT"
    Public Event sBoundGroupByChange()
#End Region

#Region "PROPERTY DROPWIDTHCHANGE GENERATED EVENT"
    Public Event DropWidthChange()
#End Region

#Region "PROPERTY TEXTCHANGE GENERATED EVENT"
    Public Event TextChange()
#End Region

#Region "PROPERTY ENABLEDCHANGE GENERATED EVENT"
    Public Event EnabledChange()
#End Region

#Region "PROPERTY COLUMNSCHANGE GENERATED EVENT"
    Public Event ColumnsChange()
#End Region

#Region "PROPERTY SBOUNDWHERECHANGE GENERATED EVENT"
    Public Event sBoundWhereChange()
#End Region

#Region "PROPERTY FONTCHANGE GENERATED VENT"
    Public Event FontChange()
#End Region

#Region "PROPERTY BACKCOLORCHANGE GENERATED VENT"
    Public Event BackColorChange()
#End Region

#Region "GENERATED EVENT KEYUP"
    ''' <summary>
    ''' Shadows hides the base KeyUp event, and the same applies to the events that follow. Code
    ''' holding the control as a plain Control or UserControl still sees the base events, which
    ''' these replace only through this class.
    ''' </summary>
    Public Shadows Event KeyUp(ByVal Sender As Object, ByVal e As lorsadex_ComboBox.KeyUpEventArgs)
#End Region

#Region "GENERATED EVENT MOUSEDOWN"
    Public Shadows Event MouseDown(ByVal Sender As Object, ByVal e As lorsadex_ComboBox.MouseDownEventArgs)
#End Region

#Region "GENERATED EVENT MOUSEMOVE"
    Public Shadows Event MouseMove(ByVal Sender As Object, ByVal e As lorsadex_ComboBox.MouseMoveEventArgs)
#End Region

#Region "GENERATED EVENT MOUSEUP"
    Public Shadows Event MouseUp(ByVal Sender As Object, ByVal e As lorsadex_ComboBox.MouseUpEventArgs)
#End Region

#Region "GENERATED EVENT KEYDOWN"
    Public Shadows Event KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
#End Region

#Region "GENERATED EVENT KEYPRESS"
    Public Shadows Event KeyPress(ByVal Sender As Object, ByVal e As lorsadex_ComboBox.KeyPressEventArgs)
#End Region

#Region "GENERATED EVENT CHANGE"
    Public Shadows Event Change(ByVal Sender As Object, ByVal e As System.EventArgs)
#End Region

#Region "GENERATED EVENT VALUECHANGED"
    ''' <summary>
    ''' Raised with Me as sender and Nothing as the event arguments by text changes in list mode, by
    ''' a pick in the popup, by Delete, by typing in bound mode, by date parsing and by Clear.
    ''' Handlers must not read e.
    ''' </summary>
    Public Shadows Event ValueChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
#End Region


#Region "GENERATED EVENT LISTITEMSELECTED"
    Event ListItemSelected(ByVal Sender As Object, ByVal e As System.EventArgs)

#End Region

#End Region

    ''' <summary>
    ''' Each tick copies the cursor's screen position into Mouse and sets MyState. When the Else
    ''' branch runs, the timer turns itself off, and the next MouseMove over the control turns it on
    ''' again. DoEvents lets queued window messages run inside the tick.
    ''' </summary>
    Private Sub MousePos_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MousePos.Tick
        modDeclares.GetCursorPos(Mouse)

        If (MouseOverMe.X > Mouse.X And MouseOverMe.X < Mouse.X) And (MouseOverMe.Y > Mouse.Y And MouseOverMe.Y < Mouse.Y) Or MenuOpened = True Then
            If MouseClick_Renamed = True Then
                MyState = modTypeEnum.ButtonState.bPressed
            Else
                MyState = modTypeEnum.ButtonState.bHovered
            End If
        Else
            MyState = modTypeEnum.ButtonState.bUnselected
            MousePos.Enabled = False
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Does the same as Picture2_Click: records the click, then builds the list and shows it.
    ''' </summary>
    Private Sub cmdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        dClicked = True

        Prepare_DropDown(0, True)
    End Sub

    ''' <summary>
    ''' Runs while a date-mode text box has focus. Dots are turned into slashes before IsDate and
    ''' CDate parse the text with the current culture. Valid text is stored and rewritten as
    ''' two-digit day, short month name and four-digit year, which again contains dots and so parses
    ''' on the next tick. Invalid text is replaced by the last good date, and ValueChanged is raised
    ''' on every tick while the text parses.
    ''' </summary>
    Private Sub tmrFocusT_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrFocusT.Tick
        On Error Resume Next
        If IsDate(Replace(txtSelectie.Text, ".", "/")) Then
            m_ValueDate = CDate(Replace(txtSelectie.Text, ".", "/"))
            txtSelectie.Text = Format(m_ValueDate, "dd.MMM.yyyy")
            RaiseEvent ValueChanged(Me, Nothing)

            bChange = True

        Else
            txtSelectie.Text = Format(m_ValueDate, "dd.MMM.yyyy")
        End If
    End Sub

    ''' <summary>
    ''' Entering the text box starts a fresh prefix buffer. In list mode the box is read-only, so
    ''' typing reaches the list only through the KeyDown logic. Date mode starts tmrFocusT and
    ''' selects the whole date so typing replaces it.
    ''' </summary>
    Private Sub txtSelectie_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSelectie.Enter
        strKeyPress = ""
        txtSelectie.SelectionLength = 0
        txtSelectie.SelectionStart = 0

        txtSelectie.ReadOnly = m_ViewType = modHelpers.lorsadexViewType.ViewCombo

        tmrFocusT.Enabled = (m_ViewType = modHelpers.lorsadexViewType.ViewDate)

        If m_ViewType = modHelpers.lorsadexViewType.ViewDate Then
            txtSelectie.SelectionStart = 0
            txtSelectie.SelectionLength = Len(txtSelectie.Text)
        End If

    End Sub

    ''' <summary>
    ''' Date mode stops the parse timer and does one last parse, so the value reflects the final
    ''' text even between ticks. The LostFocus handler is then called directly so the popup is
    ''' hidden when the text box loses focus, not only when the control does.
    ''' </summary>
    Private Sub txtSelectie_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSelectie.Leave
        If m_ViewType = modHelpers.lorsadexViewType.ViewDate Then
            tmrFocusT.Enabled = False
            If IsDate(Replace(txtSelectie.Text, ".", "/")) Then
                m_ValueDate = CDate(Replace(txtSelectie.Text, ".", "/"))
                txtSelectie.Text = Format(m_ValueDate, "dd.MMM.yyyy")
                RaiseEvent ValueChanged(Me, Nothing)
            Else
                txtSelectie.Text = Format(m_ValueDate, "dd.MMM.yyyy")
            End If

        End If

        ctrl_lorsadex_Combo_LostFocus(Me, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' Drops the popup reference. The form itself is not disposed here.
    ''' </summary>
    Private Sub lorsadex_ComboBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        xfrm = Nothing
    End Sub
    ''' <summary>
    ''' Clears the typed prefix and the caret selection each time the control gets focus.
    ''' </summary>
    Private Sub ctrl_lorsadex_Combo_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.GotFocus
        strKeyPress = ""
        txtSelectie.SelectionLength = 0
        txtSelectie.SelectionStart = 0
    End Sub

    ''' <summary>
    ''' Hides the popup if it is visible. Any exception is shown in a message box and not passed on.
    ''' </summary>
    Private Sub ctrl_lorsadex_Combo_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.LostFocus
        Try
            strKeyPress = ""
            txtSelectie.SelectionLength = 0
            txtSelectie.SelectionStart = 0


            If Not xfrm Is Nothing Then
                If xfrm.Visible = True Then
                    xfrm.Hide()
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' MouseButtons.Left is &amp;H100000, so integer division turns it into 1, right into 2 and
    ''' middle into 4. ModifierKeys divided by &amp;H10000 gives Shift 1, Ctrl 2 and Alt 4, so
    ''' Ctrl+Shift gives 3. X and Y are converted from pixels to twips for the event arguments.
    ''' </summary>
    Private Sub ctrl_lorsadex_Combo_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        ' Only the left button marks a click and raises MouseDown, so right and middle presses
        ' reach no caller through this event.
        If Button = 1 Then
            MouseClick_Renamed = True
            RaiseEvent MouseDown(Me, New lorsadex_ComboBox.MouseDownEventArgs(Button, Shift, X, Y))
        End If


    End Sub

    ''' <summary>
    ''' Uses the same button and modifier conversion as MouseDown. Every move is reported, whatever
    ''' the button state.
    ''' </summary>
    Private Sub ctrl_lorsadex_Combo_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        ' Stores the screen position and starts MousePos, which then follows the cursor until it
        ' turns itself off.
        modDeclares.GetCursorPos(MouseOverMe)
        If MousePos.Enabled = False Then MousePos.Enabled = True

        RaiseEvent MouseMove(Me, New lorsadex_ComboBox.MouseMoveEventArgs(Button, Shift, X, Y))

    End Sub

    ''' <summary>
    ''' Clears the click flag on left release, so MousePos_Tick stops reporting the pressed state.
    ''' </summary>
    Private Sub ctrl_lorsadex_Combo_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        If Button = 1 Then
            MouseClick_Renamed = False
            RaiseEvent MouseUp(Me, New lorsadex_ComboBox.MouseUpEventArgs(Button, Shift, X, Y))
        End If

    End Sub

    ''' <summary>
    ''' Builds, and when bShow_DropDown is True also shows, the popup. It makes sure the form exists
    ''' for the current window handle, copies the text box font and color to the list, matches the
    ''' typed prefix in list mode and then syncs m_Value, crtItem and the text. On Error Resume Next
    ''' makes any failed lookup skip that one statement, so the following steps still run.
    ''' </summary>
    Sub Prepare_DropDown(Optional ByRef KeyCode As Short = 0, Optional ByRef bShow_DropDown As Boolean = False)
        'pregatire drop-down
        On Error Resume Next


        ' First use creates the form and tells it the parent window handle and the owning control.
        If xfrm Is Nothing Then
            xfrm = New frmCtrl_Combo
            xfrm.Parent_hwnd = Me.Handle.ToInt32
            xfrm.mObjParent = Me
        End If

        ' If the control's window handle has changed, for example after it was recreated, a new
        ' form replaces the old one. mObjParent is set again further down for every call.
        If xfrm.Parent_hwnd = Nothing Or xfrm.Parent_hwnd <> Me.Handle.ToInt32 Then

            xfrm = New frmCtrl_Combo
            xfrm.Parent_hwnd = Me.Handle.ToInt32
        End If

        ' The popup is hidden while its fonts, selection and position are changed.
        If xfrm.Visible = True Then xfrm.Visible = False


        xfrm.Font = txtSelectie.Font
        xfrm.lstComboList.Font = txtSelectie.Font
        xfrm.lstComboList.ForeColor = txtSelectie.ForeColor

        If m_ViewType = modHelpers.lorsadexViewType.ViewCombo Then

            ' The list is filled only once, unless a reset flag asks for a reload.
            If bFillCombo = False Then
                FILL_COMBO()
            End If
            ' With an empty buffer, some text shown and no resolved item, the current text becomes
            ' the prefix to match.
            If strKeyPress = "" And txtSelectie.Text <> "" And m_ItemSelected Is Nothing Then
                strKeyPress = txtSelectie.Text
            End If
            ' A stored key focuses and selects that item and scrolls it into view. If no item has
            ' the key, FocusedItem becomes Nothing and the next two lines fail and are skipped.
            If Key <> "" Then
                xfrm.lstComboList.FocusedItem = xfrm.lstComboList.Items(Key)
                xfrm.lstComboList.FocusedItem.Selected = True
                xfrm.lstComboList.FocusedItem.EnsureVisible()
            End If
            If strKeyPress <> "" Then

                ' The first search, with subitems included and from index 0, only checks whether
                ' any item matches the prefix. The second search, over item text only, chooses the
                ' item that is actually applied.
                If xfrm.lstComboList.FindItemWithText(strKeyPress, True, 0, True) Is Nothing = False Then
                    ' Until the list is first shown SelectedItems stays empty and Clear leaves the
                    ' earlier match selected, so that match is deselected first.
                    If Not m_ItemSelected Is Nothing Then m_ItemSelected.Selected = False
                    xfrm.lstComboList.SelectedItems.Clear()
                    ' If the prefix matched only in a subitem, this returns Nothing and the value
                    ' and text stay as they were.
                    m_ItemSelected = xfrm.lstComboList.FindItemWithText(strKeyPress, False, 0, True)
                    If m_ItemSelected Is Nothing = False Then
                        m_Value = CLng(m_ItemSelected.Tag)
                        txtSelectie.Text = m_ItemSelected.Text
                        m_ItemSelected.Selected = True
                        m_ItemSelected.EnsureVisible()
                        m_ItemSelected.Focused = True
                    End If
                Else
                    ' With no match, the last typed character is dropped, so "ABX" with no item
                    ' starting that way becomes "AB" for the next key.
                    If Len(strKeyPress) > 1 Then
                        strKeyPress = Microsoft.VisualBasic.Left(strKeyPress, Len(strKeyPress) - 1)
                    Else
                        strKeyPress = ""
                    End If

                End If
            End If
        End If
        ' Passes the view mode, the text box and the owning control to the form each time, since
        ' the form may have just been recreated.
        xfrm.mView = m_ViewType
        xfrm.userText = txtSelectie
        xfrm.mObjParent = Me

        ' A numeric text box Tag is passed on as the popup's current id. Delete and Clear set that
        ' Tag to 0.
        If IsNumeric(txtSelectie.Tag) Then
            xfrm.userIdSelectie = CInt(txtSelectie.Tag)
        End If


        If bShow_DropDown = True Then
            Dim rect As clsToolTip.RECT

            ' GetWindowRect gives the control's screen rectangle in pixels. The dropdown is placed
            ' at its left edge and about 20 pixels below its top.
            modDeclares.GetWindowRect(Me.Handle.ToInt32, rect)
            modMisc.Transparency(xfrm.Handle.ToInt32, 230)
            modMisc.DropShadow(xfrm.Handle.ToInt32)

            ' Each coordinate goes from pixels to twips and back, so X ends as rect.Left. At 15
            ' twips per pixel, a top of 100 gives (120 × 15 + 15) = 1815 twips, which is 121
            ' pixels.
            xfrm.SetBounds(VB6.TwipsToPixelsX(rect.Left_Renamed * VB6.TwipsPerPixelX), VB6.TwipsToPixelsY((20 + rect.Top) * VB6.TwipsPerPixelY + 15), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
            tmrFocus.Enabled = True
            ' The prefix buffer is emptied when the list opens, so the selection length set at the
            ' end of this method is 0.
            strKeyPress = ""
            xfrm.p_Rect = rect
            ' A zero drop width means the popup takes the control's width.
            If m_DropWidth = 0 Then
                m_DropWidth = Me.Width
            End If
            xfrm.Width = m_DropWidth
            ' Show(Me) makes the control's form the owner. Focus then goes back to the text box so
            ' that keys keep reaching the KeyDown logic.
            xfrm.Show(Me)
            txtSelectie.Select()
            tmrFocus.Enabled = False
        End If

        If (m_ViewType = modHelpers.lorsadexViewType.ViewCombo) Then

            ' With no value yet, the selected list item supplies both value and text. If no item
            ' is selected, SelectedItems(0) fails, and each of the three statements is skipped.
            If m_Value = 0 Then
                crtItem = xfrm.lstComboList.SelectedItems.Item(0).Index + 1
                m_Value = CLng(xfrm.lstComboList.Items.Item(crtItem - 1).Tag)
                txtSelectie.Text = xfrm.lstComboList.Items.Item(crtItem - 1).Text

            Else ' m_value<>0
                ' Items are keyed "k" followed by the value, so value 42 is looked up as "k42".
                ' Here crtItem takes the 1-based position of the item, as Up and Down count it.
                crtItem = xfrm.lstComboList.Items.Item("k" & m_Value).Index + 1
                m_ItemSelected = xfrm.lstComboList.Items.Item("k" & m_Value)
                xfrm.lstComboList.Items.Item("k" & m_Value).Selected = True
            End If

            ' Selects as many leading characters of the text as the prefix buffer holds, so the
            ' typed part stands out.
            txtSelectie.SelectionStart = 0
            txtSelectie.SelectionLength = Len(strKeyPress)
        End If

    End Sub

    ''' <summary>
    ''' While the pointer is over the control and the popup is hidden, nothing changes. Once the
    ''' popup is hidden otherwise, the menu flag and this timer are cleared. InFocusControl can
    ''' itself hide the popup when a mouse button is down outside both windows.
    ''' </summary>
    Private Sub tmrFocus_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrFocus.Tick

        If xfrm Is Nothing Then Exit Sub
        If (InFocusControl(Me.Handle.ToInt32) = True And xfrm.Visible = False) Then Exit Sub
        '==================================
        If xfrm.Visible = False Then
            MenuOpened = False
            tmrFocus.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Saves the text before the key is handled, runs the control's own KeyDown logic with the key
    ''' code and modifier mask rebuilt into a KeyEventArgs (Shift+A gives 65 Or &amp;H10000), and
    ''' then raises the public KeyDown with the text box's arguments.
    ''' </summary>
    Private Sub txtSelectie_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtSelectie.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        strBeforeKeydown = txtSelectie.Text
        'UPGRADE_WARNING: Control event KeyDown can not handle the Custom Eventargs passed. Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="DFCDE711-9694-47D7-9C50-45A99CD8E91E"'
        ctrl_lorsadex_Combo_KeyDown(Me, New System.Windows.Forms.KeyEventArgs(KeyCode Or Shift * &H10000))
        RaiseEvent KeyDown(eventSender, eventArgs)

    End Sub

    ''' <summary>
    ''' Resets the click, menu and icon state, and puts crtItem on the first list position.
    ''' </summary>
    Private Sub UserControl_Initialize()
        On Error Resume Next

        dClicked = False
        MenuOpened = False
        iIconIndex = 0

        crtItem = 1
    End Sub

    ''' <summary>
    ''' Handles both the control's own KeyDown and the keys forwarded from the text box. Arrows move
    ''' through the list, Enter and F4 open it (after a search in bound mode), Tab, Shift and Escape
    ''' close it, Delete clears the value, Backspace shortens the prefix, and other keys extend the
    ''' prefix. Caps is True when Shift is held.
    ''' </summary>
    Private Sub ctrl_lorsadex_Combo_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Caps As Boolean = (Shift And 1) > 0

        ' Reset before every key, so a TextChanged raised by this key can be told apart from an
        ' earlier one.
        bChange = False

        ' Up moves one position toward the start and stops at 1. With the cursor at 1, pressing Up
        ' keeps it at 1.
        If KeyCode = System.Windows.Forms.Keys.Up Then
            If bFillCombo = False Then
                FILL_COMBO()
            End If
            If crtItem > 1 Then
                crtItem = crtItem - 1
            End If

            If crtItem <= 0 Then
                crtItem = 1
            End If
            If xfrm.lstComboList.Items.Count > 0 Then
                xfrm.lstComboList.Items.Item(crtItem - 1).Focused = True

                m_Value = CLng(xfrm.lstComboList.Items.Item(crtItem - 1).Tag)
                ' Assigning the same text to a TextBox raises no TextChanged, so the handler is
                ' called directly. That way ValueChanged and m_ItemSelected are still updated when
                ' two items share a caption.
                If txtSelectie.Text = xfrm.lstComboList.Items.Item(crtItem - 1).Text Then
                    txtSelectie_TextChanged(Nothing, Nothing)
                Else
                    txtSelectie.Text = xfrm.lstComboList.Items.Item(crtItem - 1).Text
                End If
                m_ItemSelected = xfrm.lstComboList.Items.Item(crtItem - 1)

            End If

            txtSelectie.SelectionStart = 0
            txtSelectie.SelectionLength = 0

        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            If bFillCombo = False Then
                FILL_COMBO()
            End If
            ' Down stops at the item count: with 3 items and crtItem at 3, it stays at 3. The
            ' clamp to 1 covers crtItem left at 0 by a database load or by Delete.
            If crtItem < xfrm.lstComboList.Items.Count Then
                crtItem = crtItem + 1
            End If
            If crtItem <= 0 Then
                crtItem = 1
            End If

            If xfrm.lstComboList.Items.Count > 0 Then
                xfrm.lstComboList.Items.Item(crtItem - 1).Focused = True
                m_Value = CLng(xfrm.lstComboList.Items.Item(crtItem - 1).Tag)

                If txtSelectie.Text = xfrm.lstComboList.Items.Item(crtItem - 1).Text Then
                    txtSelectie_TextChanged(Nothing, Nothing)
                Else
                    txtSelectie.Text = xfrm.lstComboList.Items.Item(crtItem - 1).Text
                End If

                m_ItemSelected = xfrm.lstComboList.Items.Item(crtItem - 1)
            End If

            txtSelectie.SelectionStart = 0
            txtSelectie.SelectionLength = 0
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Or KeyCode = System.Windows.Forms.Keys.Right Then

            Exit Sub
        ElseIf (KeyCode = System.Windows.Forms.Keys.Tab And Shift = 1) Or (KeyCode = System.Windows.Forms.Keys.Tab And Shift = 0) Or KeyCode = System.Windows.Forms.Keys.ShiftKey Then 'shift-tab

            If Not xfrm Is Nothing Then
                If xfrm.Visible = True Then
                    xfrm.Visible = False

                End If
            End If 'xfrm nothing


        ElseIf KeyCode = System.Windows.Forms.Keys.Return Or KeyCode = System.Windows.Forms.Keys.F4 Then 'enter
            ' Builds a LIKE search on the first column of sBoundText, cut before any "as" (matched
            ' ignoring case). With id "Id", text "Name, Code", table "T", no where clause and "AB"
            ' typed, this gives "Select distinct Id, Name, Code from T (nolock) where Name like
            ' 'AB%'  order by 2". Quotes in the typed text are doubled, so O'N becomes O''N inside
            ' the literal. Ordering by column 2 sorts by the first text column.
            If m_Bound = True And m_Table_Bound <> "" And (strKeyPress <> "<none>" Or strKeyPress <> "") And strKey_Search <> strKeyPress And strKeyPress <> "" Then
                sSQLScript = "Select distinct " & m_sBoundId & ", " & m_sBoundText & " from " & m_Table_Bound & " (nolock) where " & m_sBoundWhere & IIf(m_sBoundWhere <> "", " and ", "") & Split(Split(m_sBoundText, ",", -1, CompareMethod.Text)(0), "as", -1, CompareMethod.Text)(0) & " like '" & Replace(strKeyPress, "'", "''") & "%' " & IIf(m_sBoundGroupBy <> "", " group by " & m_sBoundGroupBy, "") & " order by 2 "
                strKey_Search = strKeyPress
                FILL_COMBO()
                ' When nothing matches, both buffers are emptied, so a later Enter with the same
                ' prefix queries again.
                If xfrm.lstComboList.Items.Count = 0 Then strKeyPress = "" : strKey_Search = ""
            End If
            Prepare_DropDown(0, True)
        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            If Not xfrm Is Nothing Then
                If xfrm.Visible = True Then
                    xfrm.Visible = False
                End If
            End If
        Else

            If KeyCode = System.Windows.Forms.Keys.Delete Then
                If KeyCode = System.Windows.Forms.Keys.Delete Then
                    strKeyPress = ""
                End If
                ' Delete clears value, key, tag, text and list selection, then raises ValueChanged
                ' even if the value was already 0. Until the list is first shown Clear leaves the
                ' earlier match selected, so that match is deselected first.
                txtSelectie.Tag = 0
                m_Value = 0
                m_Key = ""
                If Not m_ItemSelected Is Nothing Then m_ItemSelected.Selected = False
                m_ItemSelected = Nothing
                txtSelectie.Text = ""
                If Not xfrm Is Nothing Then
                    xfrm.lstComboList.SelectedItems.Clear()
                    xfrm.lstComboList.FocusedItem = Nothing
                End If

                crtItem = 0
                RaiseEvent ValueChanged(Me, Nothing)
                txtSelectie.SelectionLength = 0
                txtSelectie.SelectionStart = 0
            ElseIf KeyCode = System.Windows.Forms.Keys.Back Then
                If Len(strKeyPress) > 1 Then
                    strKeyPress = Microsoft.VisualBasic.Left(strKeyPress, Len(strKeyPress) - 1)
                Else
                    strKeyPress = ""
                End If

                Prepare_DropDown(KeyCode)
            Else
                ' Keypad digits are appended only when GetKeyState(NumLock) returns exactly 1. A
                ' return value with the high (key down) bit set fails this test.
                If GetKeyState(System.Windows.Forms.Keys.NumLock) = 1 Then
                    If KeyCode = System.Windows.Forms.Keys.NumPad0 Then strKeyPress = strKeyPress & "0"
                    If KeyCode = System.Windows.Forms.Keys.NumPad1 Then strKeyPress = strKeyPress & "1"
                    If KeyCode = System.Windows.Forms.Keys.NumPad2 Then strKeyPress = strKeyPress & "2"
                    If KeyCode = System.Windows.Forms.Keys.NumPad3 Then strKeyPress = strKeyPress & "3"
                    If KeyCode = System.Windows.Forms.Keys.NumPad4 Then strKeyPress = strKeyPress & "4"
                    If KeyCode = System.Windows.Forms.Keys.NumPad5 Then strKeyPress = strKeyPress & "5"
                    If KeyCode = System.Windows.Forms.Keys.NumPad6 Then strKeyPress = strKeyPress & "6"
                    If KeyCode = System.Windows.Forms.Keys.NumPad7 Then strKeyPress = strKeyPress & "7"
                    If KeyCode = System.Windows.Forms.Keys.NumPad8 Then strKeyPress = strKeyPress & "8"
                    If KeyCode = System.Windows.Forms.Keys.NumPad9 Then strKeyPress = strKeyPress & "9"
                End If

                ' These keys append the punctuation marks or letters written here. A shifted 5
                ' adds "%".
                If KeyCode = System.Windows.Forms.Keys.OemMinus Then
                    strKeyPress = strKeyPress & "-"
                ElseIf KeyCode = System.Windows.Forms.Keys.OemPeriod Then
                    strKeyPress = strKeyPress & "."
                ElseIf KeyCode = System.Windows.Forms.Keys.OemQuestion Then
                    strKeyPress = strKeyPress & "/"
                ElseIf KeyCode = System.Windows.Forms.Keys.D5 And Caps Then
                    strKeyPress = strKeyPress & "%"
                ElseIf KeyCode = System.Windows.Forms.Keys.Space Then
                    strKeyPress = strKeyPress & " "
                ElseIf KeyCode = System.Windows.Forms.Keys.OemSemicolon Or KeyCode = System.Windows.Forms.Keys.OemQuotes Then
                    strKeyPress = strKeyPress & UCase(Chr(KeyCode))
                ElseIf KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Then
                    strKeyPress = strKeyPress & "Ă"
                ElseIf KeyCode = System.Windows.Forms.Keys.OemPipe Then
                    strKeyPress = strKeyPress & "Â"
                ElseIf KeyCode = System.Windows.Forms.Keys.OemCloseBrackets Then
                    strKeyPress = strKeyPress & "Î"
                Else
                    ' Key codes 65 to 90 append A to Z, and 48 to 57 append 0 to 9. Letters are
                    ' always added in upper case, whatever Shift or Caps Lock is doing.
                    If KeyCode > 64 And KeyCode < 91 Then strKeyPress = strKeyPress & Chr(KeyCode)
                    If KeyCode > 47 And KeyCode < 58 Then strKeyPress = strKeyPress & Chr(KeyCode)
                End If
                If KeyCode = System.Windows.Forms.Keys.Delete Then strKeyPress = ""
                ' In bound mode, typing drops the current value and the list selection and shows
                ' the raw prefix fully selected. The match waits for Enter and its query. Unbound
                ' lists are matched at once by Prepare_DropDown without being shown.
                If m_Bound = True And KeyCode <> System.Windows.Forms.Keys.Delete Then

                    m_Value = 0
                    If Not xfrm Is Nothing Then
                        If xfrm.lstComboList.SelectedItems Is Nothing = False Then
                            xfrm.lstComboList.SelectedItems.Clear()
                        End If
                    End If
                    If bChange = False Then

                        RaiseEvent ValueChanged(Me, Nothing)
                    End If
                    ' Setting the text can run TextChanged, which raises ValueChanged again while
                    ' the popup exists.
                    txtSelectie.Text = strKeyPress
                    txtSelectie.SelectionStart = 0
                    txtSelectie.SelectionLength = Len(txtSelectie.Text)
                Else
                    Prepare_DropDown(KeyCode)
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Clears the loaded flag so FILL_COMBO reloads from sSQLScript even if the list was filled
    ''' before.
    ''' </summary>
    Sub INIT_CONTROLS()
        On Error Resume Next

        bFillCombo = False
        FILL_COMBO()

    End Sub

    ''' <summary>
    ''' Loads the popup list from the database when a connection and a script are set, then selects
    ''' the item for the current value. The flag is set before loading, so callers that check it do
    ''' not load again while this runs.
    ''' </summary>
    Private Sub FILL_COMBO()

        On Error Resume Next
        If xfrm.Parent_hwnd = Nothing Then
            xfrm = New frmCtrl_Combo
            xfrm.Parent_hwnd = Me.Handle.ToInt32
        End If

        bFillCombo = True

        If sSQLConexiune <> "" And sSQLScript <> "" Then
            FILL_LISTVIEW_FROM_DB(xfrm.lstComboList, sSQLScript)

            ' After a database load the arrow position restarts, and the first Down moves it to
            ' position 1.
            crtItem = 0
        End If
        ' An empty result also empties the value and the text.
        If xfrm.lstComboList.Items.Count = 0 Then
            m_Value = 0
            txtSelectie.Text = ""
        End If
        ' Err is cleared so the check below reflects only this lookup. When no item has the key
        ' built from m_Value, Items.Item returns Nothing, .Selected fails, and Err.Number becomes
        ' non-zero.
        Err.Clear()

        xfrm.lstComboList.SelectedItems.Clear()
        xfrm.lstComboList.Items.Item("k" & m_Value).Selected = True
        '
        If Err.Number = 0 Then
            ' When a matching item exists and FirstfromListSelected is set, the first item's text
            ' is shown and scrolled into view, while m_Value keeps its own value.
            If m_FirstfromListSelected = True Then
                If xfrm.lstComboList.Items.Count > 0 Then
                    xfrm.lstComboList.Items.Item(0).EnsureVisible()
                    txtSelectie.Text = xfrm.lstComboList.Items.Item(0).Text
                End If
            Else
                If m_Value = 0 And xfrm.lstComboList.FocusedItem.Index > 1 Then
                    m_Value = CLng(xfrm.lstComboList.Items.Item("k" & m_Value).Tag)
                    txtSelectie.Text = xfrm.lstComboList.Items.Item("k" & m_Value).Text

                End If
            End If
        ElseIf m_FirstfromListSelected = True And m_Value = 0 Then
            If xfrm.lstComboList.Items.Count > 0 Then
                m_Value = CLng(xfrm.lstComboList.Items.Item(0).Tag)
                txtSelectie.Text = xfrm.lstComboList.Items.Item(0).Text
            End If
        Else : txtSelectie.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Drops the popup reference. The form is not disposed here.
    ''' </summary>
    Private Sub UserControl_Terminate()
        On Error Resume Next
        xfrm = Nothing
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Text reads and writes the text box directly. A set raises TextChange, and the text box's own
    ''' TextChanged can also raise ValueChanged in list mode.
    ''' </summary>
    Public Overrides Property Text() As String
        Get

            Text = txtSelectie.Text

        End Get
        Set(ByVal Value As String)

            txtSelectie.Text = Value

            RaiseEvent TextChange()

        End Set
    End Property

    ''' <summary>
    ''' Setting Value stores it, derives m_Key, forgets the resolved item and raises ValueChange
    ''' before any lookup. In bound mode a non-zero value first reloads the list with just that row.
    ''' The rest of the setter runs under On Error Resume Next.
    ''' </summary>
    Public Property Value() As Long
        Get
            Value = m_Value

        End Get
        Set(ByVal Value1 As Long)
            m_Value = Value1
            m_Key = "k" & m_Value
            m_ItemSelected = Nothing

            RaiseEvent ValueChange()
            On Error Resume Next
            Err.Clear()
            If m_Bound = True And m_Table_Bound <> "" And m_Value <> 0 Then
                ' With sBoundId "Id" and value 42 this gives "... where Id = 42 order by 2", so
                ' only the matching row is loaded.
                sSQLScript = "Select distinct " & m_sBoundId & ", " & m_sBoundText & " from " & m_Table_Bound & " (nolock) where " & m_sBoundWhere & IIf(m_sBoundWhere <> "", " and ", "") & m_sBoundId & " = " & m_Value & IIf(m_sBoundGroupBy <> "", " group by " & m_sBoundGroupBy, "") & " order by 2 "

                FILL_COMBO()
            End If
            ' When no item carries key "k" & value, m_ItemSelected is Nothing. The Else branch
            ' then sets the value back to 0 and clears the text, so while the list exists a value
            ' not in it does not stay.
            If Not xfrm Is Nothing Then
                xfrm.lstComboList.SelectedItems.Clear()
                ' A missing key makes this Nothing. The next two statements then fail and are
                ' skipped, so crtItem keeps its earlier position.
                m_ItemSelected = xfrm.lstComboList.Items.Item("k" & m_Value)
                m_ItemSelected.Focused = True
                crtItem = (ItemSelected.Index) + 1
                If Not m_ItemSelected Is Nothing Then
                    txtSelectie.Text = m_ItemSelected.Text
                    txtSelectie.SelectionStart = 0
                    m_ItemSelected.EnsureVisible()
                Else
                    m_Value = 0
                    txtSelectie.Text = ""
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Font belongs to the text box. Prepare_DropDown copies it to the popup and its list each time
    ''' it runs.
    ''' </summary>
    Public Overrides Property Font() As System.Drawing.Font
        Get
            Font = txtSelectie.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            txtSelectie.Font = Value

            RaiseEvent FontChange()
        End Set
    End Property

    ''' <summary>
    ''' The date is stored in every mode, but the text box shows it only in date mode.
    ''' </summary>
    Public Property ValueDate() As Date
        Get
            ValueDate = m_ValueDate
        End Get
        Set(ByVal Value As Date)
            m_ValueDate = Value
            If m_ViewType = modHelpers.lorsadexViewType.ViewDate Then
                txtSelectie.Text = Format(m_ValueDate, "dd.MMM.yyyy")
            End If
            RaiseEvent ValueDateChange()
        End Set
    End Property

    ''' <summary>
    ''' Stored as a Short and compared with the lorsadexViewType values. The text box's ReadOnly
    ''' state and the date timer follow it only on the next Enter.
    ''' </summary>
    Public Property ViewType() As Short
        Get
            ViewType = m_ViewType
        End Get
        Set(ByVal Value As Short)
            m_ViewType = Value
            RaiseEvent ViewTypeChange()
        End Set
    End Property

    Public Property MinDate() As Date
        Get
            MinDate = m_MinDate
        End Get
        Set(ByVal Value As Date)
            m_MinDate = Value
            RaiseEvent MinDateChange()
        End Set
    End Property

    Public Property MaxDate() As Date
        Get
            MaxDate = m_MaxDate
        End Get
        Set(ByVal Value As Date)
            m_MaxDate = Value

            RaiseEvent MaxDateChange()
        End Set
    End Property

    ''' <summary>
    ''' When set, FILL_COMBO and Add fill the text from the first list item when nothing matches the
    ''' current value.
    ''' </summary>
    Public Property [FirstfromListSelected]() As Boolean
        Get
            [FirstfromListSelected] = m_FirstfromListSelected
        End Get
        Set(ByVal Value As Boolean)
            m_FirstfromListSelected = Value
            RaiseEvent FirstfromListSelectedChange()
        End Set
    End Property

    ''' <summary>
    ''' Overloads hides the base Enabled so that setting it also raises EnabledChange.
    ''' </summary>
    Public Overloads Property [Enabled]() As Boolean
        Get
            [Enabled] = MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)

            MyBase.Enabled = Value

            RaiseEvent EnabledChange()
        End Set
    End Property

    ''' <summary>
    ''' Setting Key focuses the list item with that name and copies its text, value and reference.
    ''' If no item has the key, the text and value stay as they were and ItemSelected becomes
    ''' Nothing.
    ''' </summary>
    Public Property Key() As String
        Get
            On Error Resume Next
            Key = m_Key
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            m_Key = Value
            If xfrm.lstComboList.Items.Count > 0 Then


                xfrm.lstComboList.FocusedItem = xfrm.lstComboList.Items(m_Key)

                txtSelectie.Text = xfrm.lstComboList.FocusedItem.Text
                m_Value = CLng(xfrm.lstComboList.FocusedItem.Tag)
                m_ItemSelected = xfrm.lstComboList.FocusedItem

            End If
            RaiseEvent KeyChange()

        End Set
    End Property

    ''' <summary>
    ''' Setting 0 makes Prepare_DropDown fall back to the control's width when the list is next
    ''' shown.
    ''' </summary>
    Public Property DropWidth() As Integer
        Get
            DropWidth = m_DropWidth
        End Get

        Set(ByVal Value As Integer)
            m_DropWidth = Value
            RaiseEvent DropWidthChange()
        End Set
    End Property

    ''' <summary>
    ''' The event is raised before the picture changes. An index outside the image list throws here,
    ''' since this setter has no error handling.
    ''' </summary>
    Public Property IndexPicture() As Short
        Get
            IndexPicture = m_IndexPicture
        End Get
        Set(ByVal Value As Short)
            m_IndexPicture = Value
            RaiseEvent IndexPictureChange()
            Picture2.Image = ImageList1.Images(m_IndexPicture)

        End Set
    End Property

    ''' <summary>
    ''' Setting this only stores the reference. Value, Key and the text are not updated from it.
    ''' </summary>
    Public Property ItemSelected() As System.Windows.Forms.ListViewItem
        Get
            ItemSelected = m_ItemSelected
        End Get
        Set(ByVal Value As System.Windows.Forms.ListViewItem)
            m_ItemSelected = Value
            RaiseEvent ItemSelectedChange()
        End Set
    End Property

    Public Property Columns() As Short
        Get
            Columns = m_Columns
        End Get
        Set(ByVal Value As Short)
            m_Columns = Value
            RaiseEvent ColumnsChange()
        End Set
    End Property

    ''' <summary>
    ''' ForeColor belongs to the text box. Prepare_DropDown copies it to the list.
    ''' </summary>
    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            ForeColor = txtSelectie.ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            txtSelectie.ForeColor = Value

            RaiseEvent ForeColorChange()
        End Set
    End Property

    ''' <summary>
    ''' Bound switches typing to raw-prefix mode and enables database searches on Enter. Those
    ''' searches also need Table_Bound to be non-empty.
    ''' </summary>
    Public Property Bound() As Boolean
        Get
            Bound = m_Bound
        End Get
        Set(ByVal Value As Boolean)
            m_Bound = Value


            RaiseEvent BoundChange()
        End Set
    End Property

    Public Property Table_Bound() As String
        Get
            Table_Bound = m_Table_Bound
        End Get
        Set(ByVal Value As String)
            m_Table_Bound = Value


            RaiseEvent Table_BoundChange()
        End Set
    End Property

    ''' <summary>
    ''' Column list used in the SELECT. Its first column, cut before any "as", is the one the prefix
    ''' search filters on.
    ''' </summary>
    Public Property sBoundText() As String
        Get
            sBoundText = m_sBoundText
        End Get
        Set(ByVal Value As String)
            m_sBoundText = Value
            RaiseEvent sBoundTextChange()
        End Set
    End Property

    ''' <summary>
    ''' Returns the popup's live item count, or 0 while no popup has been created.
    ''' </summary>
    Public ReadOnly Property ItemsCount() As Integer
        Get
            If Not xfrm Is Nothing Then
                ItemsCount = xfrm.lstComboList.Items.Count
            End If
        End Get

    End Property

    ''' <summary>
    ''' Added after "where" with " and " joined on when it is not empty, so it must be a complete
    ''' condition with no leading "and".
    ''' </summary>
    Public Property sBoundWhere() As String
        Get
            sBoundWhere = m_sBoundWhere
        End Get
        Set(ByVal Value As String)
            m_sBoundWhere = Value

            RaiseEvent sBoundWhereChange()
        End Set
    End Property

    Public Property sBoundId() As String
        Get
            sBoundId = m_sBoundId
        End Get
        Set(ByVal Value As String)
            m_sBoundId = Value
            RaiseEvent sBoundIdChange()
        End Set
    End Property

    Public Property sBoundGroupBy() As String
        Get
            sBoundGroupBy = m_sBoundGroupBy
        End Get
        Set(ByVal Value As String)
            m_sBoundGroupBy = Value


            RaiseEvent sBoundGroupByChange()
        End Set
    End Property

    Public Property TabSelectColor() As System.Drawing.Color
        Get
            TabSelectColor = m_TabSelectColor
        End Get
        Set(ByVal Value As System.Drawing.Color)

            m_TabSelectColor = Value
            '
            RaiseEvent TabSelectColorChange()
        End Set
    End Property

    ''' <summary>
    ''' Stored here and applied to the text box. The base BackColor of the control is not set by
    ''' this property.
    ''' </summary>
    Overrides Public Property BackColor() As System.Drawing.Color
        Get
            BackColor = m_BackColor
        End Get

        Set(ByVal Value As System.Drawing.Color)

            m_BackColor = Value
            '
            RaiseEvent BackColorChange()
            txtSelectie.BackColor = m_BackColor

        End Set
    End Property

    ''' <summary>
    ''' Restores the persisted properties using the same names as WriteProperties, falling back to
    ''' the m_def_ constants. A stored DropWidth of 0 becomes the current width, and the stored
    ''' picture index is applied right away.
    ''' </summary>
    Private Sub UserControl_ReadProperties(ByRef PropBag As Object)

        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txtSelectie.Text = PropBag.ReadProperty("Text", "")
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_Value = PropBag.ReadProperty("Value", m_def_Value)
        If Not xfrm Is Nothing Then
            xfrm.Font = txtSelectie.Font
        End If
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_ValueDate = PropBag.ReadProperty("ValueDate", m_def_ValueDate)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_ViewType = PropBag.ReadProperty("ViewType", m_def_ViewType)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_MinDate = PropBag.ReadProperty("MinDate", m_def_MinDate)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_MaxDate = PropBag.ReadProperty("MaxDate", m_def_MaxDate)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_FirstfromListSelected = PropBag.ReadProperty("FirstfromListSelected", m_def_FirstfromListSelected)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        MyBase.Enabled = PropBag.ReadProperty("Enabled", True)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_Key = PropBag.ReadProperty("Key", m_def_Key)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_DropWidth = PropBag.ReadProperty("DropWidth", m_def_DropWidth)
        If m_DropWidth = 0 Then
            m_DropWidth = Me.Width
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_IndexPicture = PropBag.ReadProperty("IndexPicture", m_def_IndexPicture)
        Picture2.Image = ImageList1.Images(m_IndexPicture)

        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_Columns = PropBag.ReadProperty("Columns", m_def_Columns)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txtSelectie.BackColor = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("BackColor", System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White)))
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_BackColor = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("BackColor", System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White)))
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        txtSelectie.ForeColor = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("ForeColor", &H80000008))
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_Bound = PropBag.ReadProperty("Bound", m_def_Bound)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_Table_Bound = PropBag.ReadProperty("Table_Bound", m_def_Table_Bound)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_sBoundText = PropBag.ReadProperty("sBoundText", m_def_sBoundText)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_ItemsCount = PropBag.ReadProperty("ItemsCount", m_def_ItemsCount)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_sBoundWhere = PropBag.ReadProperty("sBoundWhere", m_def_sBoundWhere)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_sBoundId = PropBag.ReadProperty("sBoundId", m_def_sBoundId)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.ReadProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        m_TabSelectColor = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("TabSelectColor", m_def_TabSelectColor))
    End Sub

    ''' <summary>
    ''' Writes each property under the name that ReadProperties reads, each with its default value,
    ''' so both methods must change together.
    ''' </summary>
    Private Sub UserControl_WriteProperties(ByRef PropBag As Object)

        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("Text", txtSelectie.Text, "")
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("Value", m_Value, m_def_Value)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("ValueDate", m_ValueDate, m_def_ValueDate)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("ViewType", m_ViewType, m_def_ViewType)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("MinDate", m_MinDate, m_def_MinDate)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("MaxDate", m_MaxDate, m_def_MaxDate)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("FirstfromListSelected", m_FirstfromListSelected, m_def_FirstfromListSelected)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("Enabled", MyBase.Enabled, True)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("Key", m_Key, m_def_Key)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("DropWidth", m_DropWidth, m_def_DropWidth)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("IndexPicture", m_IndexPicture, m_def_IndexPicture)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("ItemSelected", m_ItemSelected, Nothing)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(. Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("Columns", m_Columns, m_def_Columns)
        'UPGRADE_WARNING: Could not resolve the default property of object PropBag.WriteProperty. Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        PropBag.WriteProperty("BackColor", System.Drawing.ColorTranslator.ToOle(txtSelectie.BackColor), 16578800)
        'UPGRADE_WARNING: Could not resolve the default property of object PropBag.WriteProperty. Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        PropBag.WriteProperty("ForeColor", System.Drawing.ColorTranslator.ToOle(txtSelectie.ForeColor), &H80000008)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("Bound", m_Bound, m_def_Bound)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("Table_Bound", m_Table_Bound, m_def_Table_Bound)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("sBoundText", m_sBoundText, m_def_sBoundText)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("ItemsCount", m_ItemsCount, m_def_ItemsCount)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("sBoundWhere", m_sBoundWhere, m_def_sBoundWhere)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("sBoundId", m_sBoundId, m_def_sBoundId)
        'UPGRADE_WARNING: Couldn't resolve default property of object PropBag.WriteProperty(). Click for more: 'ms-help://MS.VSCC.v10.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        PropBag.WriteProperty("TabSelectColor", m_TabSelectColor, m_def_TabSelectColor)
    End Sub

    ''' <summary>
    ''' Forwards text box mouse events to the control's handlers, which read the modifiers again
    ''' from ModifierKeys. The coordinates are relative to the text box, not to the control.
    ''' </summary>
    Private Sub txtSelectie_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtSelectie.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        ctrl_lorsadex_Combo_MouseDown(Me, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX((X)), VB6.TwipsToPixelsY((Y)), 0))
    End Sub

    Private Sub txtSelectie_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtSelectie.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        ctrl_lorsadex_Combo_MouseMove(Me, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX((X)), VB6.TwipsToPixelsY((Y)), 0))
    End Sub

    Private Sub txtSelectie_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtSelectie.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        ctrl_lorsadex_Combo_MouseUp(Me, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, VB6.TwipsToPixelsX((X)), VB6.TwipsToPixelsY((Y)), 0))
    End Sub

    ''' <summary>
    ''' Sets MenuOpened, then waits with DoEvents until both mouse buttons are released, and only
    ''' then starts tmrFocus. The caller stays inside this loop while a button is held.
    ''' </summary>
    Private Sub CreateMenu(ByRef X As Integer, ByRef Y As Integer)

        On Error Resume Next
        MenuOpened = True
        Dim lMouseLeft As Boolean = True
        Dim lMouseRight As Boolean = True
        While Not (lMouseLeft = False And lMouseRight = False)
            System.Windows.Forms.Application.DoEvents()
            lMouseLeft = (modDeclares.GetAsyncKeyState(VK_LBUTTON) <> 0)
            lMouseRight = (modDeclares.GetAsyncKeyState(VK_RBUTTON) <> 0)
        End While
        tmrFocus.Enabled = True

    End Sub

    ''' <summary>
    ''' Returns True only when the cursor lies inside the given window's screen rectangle, and False
    ''' otherwise. When a mouse button is down outside both that window and the popup, it also hides
    ''' the popup, so a click elsewhere closes the list.
    ''' </summary>
    Function InFocusControl(ByVal ObjecthWnd As Integer) As Boolean
        On Error Resume Next
        Dim Mouse As modTypeEnum.POINTAPI
        Dim rctControl As clsToolTip.RECT
        Dim rctList As clsToolTip.RECT
        Dim bLeft As Boolean
        Dim bRight As Boolean
        '================================

        modDeclares.GetCursorPos(Mouse)

        modDeclares.GetWindowRect(ObjecthWnd, rctControl)
        modDeclares.GetWindowRect(xfrm.Handle.ToInt32, rctList)

        bLeft = (modDeclares.GetAsyncKeyState(VK_LBUTTON) <> 0)
        bRight = (modDeclares.GetAsyncKeyState(VK_RBUTTON) <> 0)
        '============================================================

        If Mouse.X >= rctControl.Left_Renamed And Mouse.X <= rctControl.Right_Renamed And Mouse.Y >= rctControl.Top And Mouse.Y <= rctControl.Bottom Then
            InFocusControl = True
        Else
            If bLeft Or bRight Then
                If Mouse.X < rctControl.Left_Renamed Or Mouse.X > rctControl.Right_Renamed Or Mouse.Y < rctControl.Top Or Mouse.Y > rctControl.Bottom Then

                    If Mouse.X < rctList.Left_Renamed Or Mouse.X > rctList.Right_Renamed Or Mouse.Y < rctList.Top Or Mouse.Y > rctList.Bottom Then
                        InFocusControl = False
                        If xfrm.Visible = True Then

                            xfrm.Visible = False

                        End If

                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Defaults for a freshly placed control: list mode, the default date bounds, and a drop width
    ''' equal to the current width. The first picture index is applied at once.
    ''' </summary>
    Private Sub UserControl_InitProperties()

        m_Value = m_def_Value
        m_ValueDate = m_def_ValueDate
        m_ViewType = modHelpers.lorsadexViewType.ViewCombo
        m_MinDate = m_def_MinDate
        m_MaxDate = m_def_MaxDate
        m_FirstfromListSelected = m_def_FirstfromListSelected
        m_Key = m_def_Key
        m_DropWidth = Me.Width
        m_IndexPicture = m_def_IndexPicture

        Picture2.Image = ImageList1.Images(m_IndexPicture)

        m_Columns = m_def_Columns
        m_Bound = m_def_Bound
        m_Table_Bound = m_def_Table_Bound
        m_sBoundText = m_def_sBoundText
        m_ItemsCount = m_def_ItemsCount
        m_sBoundWhere = m_def_sBoundWhere
        m_sBoundId = m_def_sBoundId
    End Sub

    ''' <summary>
    ''' In list mode, any text change with a popup present resolves the item for the current value
    ''' again, raises ValueChanged and sets bChange. This lets the item-pick path skip its own
    ''' raise.
    ''' </summary>
    Private Sub txtSelectie_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSelectie.TextChanged

        If xfrm Is Nothing Then Exit Sub
        If m_ViewType = modHelpers.lorsadexViewType.ViewCombo Then

            m_ItemSelected = xfrm.lstComboList.Items.Item("k" & m_Value)
            RaiseEvent ValueChanged(Me, Nothing)
            bChange = True

        End If
    End Sub

    ''' <summary>
    ''' A pick in the popup takes its value, key, text and position from m_ItemSelected. FocusedItem
    ''' is only checked for Nothing. When the text changes, TextChanged raises ValueChanged and sets
    ''' bChange, so the event fires once. When the text is unchanged, it is raised here instead.
    ''' </summary>
    Private Sub xfrm_ItemSelected() Handles xfrm.ItemSelected
        bChange = False
        If xfrm.lstComboList.FocusedItem Is Nothing Then Exit Sub
        m_Value = CLng(m_ItemSelected.Tag)
        m_Key = m_ItemSelected.Name
        txtSelectie.Text = m_ItemSelected.Text
        crtItem = m_ItemSelected.Index + 1
        If bChange = False Then

            RaiseEvent ValueChanged(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Drops the list and all typed and query state, so the next fill starts empty. ValueChanged is
    ''' raised only if the value was non-zero: clearing 42 raises it, clearing 0 does not. Emptying
    ''' the text does not reach TextChanged's logic, because xfrm is already Nothing.
    ''' </summary>
    Public Sub Clear()
        Dim OldValue As Long
        OldValue = m_Value
        ' Disposed first, so a list still shown closes with it and its window is not left to the
        ' garbage collector.
        If Not xfrm Is Nothing Then xfrm.Dispose()
        xfrm = Nothing
        bFillCombo = False
        strKeyPress = ""
        strKey_Search = ""

        txtSelectie.Tag = 0
        txtSelectie.Text = ""
        sSQLScript = ""
        m_Value = 0
        If OldValue <> m_Value Then RaiseEvent ValueChanged(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Adds one item to the popup list, creating the form if needed, and then syncs the text and
    ''' value with it. A call with index, key, text and tag all at their defaults adds nothing: it
    ''' resets the value and marks the list as not loaded.
    ''' </summary>
    Public Sub Add(Optional ByRef Index As Integer = 0, Optional ByRef Key As String = "", Optional ByRef Text As String = "", Optional ByRef Icon As Short = 0, Optional ByRef SmallIcon As Short = 0, Optional ByRef Tag As Integer = 0)

        On Error Resume Next
        Dim oLstItm As System.Windows.Forms.ListViewItem
        If xfrm.Parent_hwnd = Nothing Then
            xfrm = New frmCtrl_Combo
            xfrm.Parent_hwnd = Me.Handle.ToInt32

        End If
        bFillCombo = True
        If Index = 0 And Key = "" And Text = "" And Tag = 0 Then
            m_Value = 0
            bFillCombo = False
            Exit Sub
        End If
        oLstItm = xfrm.lstComboList.Items.Add(Key, Text, "")
        ' The tag is stored as a string, and later read back with CLng as the item's value.
        oLstItm.Tag = CStr(Tag)
        ' Items are bold exactly when the control's font is bold.
        oLstItm.Font = VB6.FontChangeBold(oLstItm.Font, Font.Bold)

        If xfrm.lstComboList.Items.Count = 0 Then
            m_Value = 0
            txtSelectie.Text = ""
        End If
        ' Err is cleared so the check below reflects only this key lookup. A missing key leaves
        ' FocusedItem Nothing and makes Err non-zero.
        Err.Clear()
        xfrm.lstComboList.FocusedItem = xfrm.lstComboList.Items.Item("k" & m_Value)
        If Err.Number = 0 Then
            If Not m_FirstfromListSelected Then
                xfrm.lstComboList.FocusedItem.EnsureVisible()
                txtSelectie.Text = xfrm.lstComboList.FocusedItem.Text
            Else
                If m_Value = 0 And xfrm.lstComboList.FocusedItem.Index > 1 Then
                    txtSelectie.Text = xfrm.lstComboList.Items.Item(0).Text
                    m_Value = CLng(xfrm.lstComboList.Items.Item(0).Tag)
                End If
            End If
        ElseIf m_FirstfromListSelected = True And m_Value = 0 Then
            If xfrm.lstComboList.Items.Count > 0 Then
                txtSelectie.Text = xfrm.lstComboList.Items.Item(0).Text
                m_Value = CLng(xfrm.lstComboList.Items.Item(0).Tag)
            End If
        Else : txtSelectie.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Clicking the arrow picture records the click, then builds and shows the list.
    ''' </summary>
    Private Sub Picture2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Picture2.Click
        dClicked = True
        Prepare_DropDown(0, True)

    End Sub

    ''' <summary>
    ''' The arrow shows a light blue background while the pointer moves over it, and turns
    ''' transparent again when the pointer leaves.
    ''' </summary>
    Private Sub Picture2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Picture2.MouseLeave
        Picture2.BackColor = System.Drawing.Color.Transparent
    End Sub

    Private Sub Picture2_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Picture2.MouseMove
        Picture2.BackColor = System.Drawing.Color.LightBlue
    End Sub

   ''' <summary>
   ''' Opens a new connection from sSQLConexiune, runs the query and lets clsMain.FillListView fill
   ''' the list, sizing columns to their content. ClearAllPools empties every SqlClient connection
   ''' pool in the process, not only this connection's pool. Only SqlException is caught, so other
   ''' exceptions reach the caller.
   ''' </summary>
   Private Sub FILL_LISTVIEW_FROM_DB(ByRef lstView As ListView, ByVal strString As String)
        Dim conComandDB As New System.Data.SqlClient.SqlCommand(strString)
        Dim conDB As System.Data.SqlClient.SqlConnection = New System.Data.SqlClient.SqlConnection(sSQLConexiune)
        Dim drSQLResult As System.Data.SqlClient.SqlDataReader
        Try
            conDB.Open()
            conComandDB.Connection = conDB
            drSQLResult = conComandDB.ExecuteReader
            Dim mClsMain As New clsMain
            mClsMain.FillListView(lstView, drSQLResult, False, System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)
            mClsMain = Nothing
            drSQLResult.Close()
            drSQLResult = Nothing
            conComandDB.Connection = Nothing
            conComandDB.Dispose()
            conComandDB = Nothing
            Call System.Data.SqlClient.SqlConnection.ClearAllPools()
            conDB.Close()
            conDB.Dispose()
            conDB = Nothing

        Catch SqlError As SqlException
            ' After a failed query the connection is still open; closing it closes the reader too.
            conDB.Close()
            Call System.Windows.Forms.MessageBox.Show(SqlError.ToString)
        End Try

    End Sub



    Public Sub Refresh_Value()

    End Sub

    ''' <summary>
    ''' Keeps the drop width at least as wide as the control: a width of 150 raises a drop width of
    ''' 120 to 150, while 300 stays 300.
    ''' </summary>
    Private Sub lorsadex_ComboBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If m_DropWidth < Me.Width Then
            m_DropWidth = Me.Width
        End If
    End Sub


End Class
