' Keeps a formatted number in T1's text and makes keyboard edits follow a numeric pattern with
' grouping and a fixed count of decimals. Each keystroke passes through T1_KeyDown, which refuses
' keys, then T1_KeyPress, which lets a leading minus or a decimal separator back in, then
' T1_KeyUp, which reformats the text through TxtNumFormat, moves the caret and raises Change. The
' pct* fields back the public properties, and the ct* working copies are loaded from them when
' focus enters and are used by formatting and by the range check in T1_Validating. Handlers end at
' a "bye" label that calls sbHandler, which reports only a nonzero Err.Number.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms.RightToLeft
Imports System.Windows.Forms.ToolBarButtonStyle
Imports System.Windows.Forms.ToolBarTextAlign
Imports System.Windows.Forms.BorderStyle

<System.Runtime.InteropServices.ProgId("NumBox_NET.NumBox"), _
 System.Drawing.ToolBoxBitmap(GetType(NumBox), "NumBox.ToolboxBitmap")> _
 Partial Public Class NumBox

#Region "Events"
    ''' <summary>
    ''' Raised by the matching property setters, with no arguments and whether or not the value
    ''' really changed.
    ''' </summary>
    Public Event FontChange()
    Public Event LockedChange()
    Public Event ValueMinChange()
    Public Event TextValueChange()
    Public Event BackColorChange()
    Public Event ValueChange()
    Public Event BorderStyleChange()
    Public Event EnabledChange()
    Public Event SelLengthChange()
    Public Event SelTextChange()
    Public Event SelStartChange()
    Public Event NoDecimalDigitsChange()
    Public Event AlignmentChange()
    Public Event AppearanceChange()
    Public Event ForeColorChange()
    Public Event ValueMaxChange()
#End Region

#Region "Internal Variables"
    ' ---------------------------------------------------------------------------------------------------.
    '  Variables declaration area:                                                                       .
    ' ---------------------------------------------------------------------------------------------------
    Dim defValue As Double
    ''' <summary>
    ''' Defaults filled by DefValues and applied by UserControl_Initialize and
    ''' UserControl_InitProperties.
    ''' </summary>
    Dim defValueMax As Double
    Dim defValueMin As Double
    Dim defNoDecimalDigits As Short
    Dim defForeColor As System.Drawing.Color
    Dim defBackcolor As System.Drawing.Color
    Dim defFont As System.Drawing.Font
    Dim defAlignment As System.Drawing.ContentAlignment
    Dim defAppearance As AppearanceConstants
    Dim defBorderStyle As System.Windows.Forms.BorderStyle
    Dim defLocked As Boolean
    Dim defEnabled As Boolean
    Dim bKeyRefused As Boolean
    ''' <summary>
    ''' The pct* fields back NoDecimalDigits, ValueMin and ValueMax.
    ''' </summary>
    Dim pctNrDec As Short
    Dim pctMin As Double
    Dim pctMax As Double
    ''' <summary>
    ''' Decimal separator of the current culture, only ever "." or ","; it is detected in T1_Enter,
    ''' in UserControl_Initialize and again on each read of Value.
    ''' </summary>
    Dim ctDecSep As String
    ''' <summary>
    ''' Pattern such as "##,##0.00" for two decimals, rebuilt whenever ctNrDec changes.
    ''' </summary>
    Dim ctFormat As String
    ''' <summary>
    ''' The ct* fields are working copies. ctNrDec is updated at once by NoDecimalDigits, but ctMin
    ''' and ctMax only take new property values on the next T1_Enter.
    ''' </summary>
    Dim ctNrDec As Short
    Dim ctMin As Double
    Dim ctMax As Double
    ''' <summary>
    ''' sXIni is the text captured in T1_KeyDown, and sXFin is the text after T1_KeyUp; when they
    ''' differ, Change is raised.
    ''' </summary>
    Dim sXIni As String
    Dim sXFin As String
#End Region

#Region "Events Declaration"
    ''' <summary>
    ''' These replace the base control's events and are raised from the T1 handlers with Me as
    ''' sender.
    ''' </summary>
    Public Shadows Event Change(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Shadows Event Click(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Shadows Event DblClick(ByVal Sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' The key events carry the nested argument classes, whose fields are copies; the handlers
    ''' never read them back, so a host that edits them does not change the keystroke.
    ''' </summary>
    Public Shadows Event KeyDown(ByVal Sender As Object, ByVal e As NumBox.KeyDownEventArgs)
    Public Shadows Event KeyPress(ByVal Sender As Object, ByVal e As NumBox.KeyPressEventArgs)
    Public Shadows Event KeyUp(ByVal Sender As Object, ByVal e As NumBox.KeyUpEventArgs)
#End Region

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Runs after InitializeComponent because setting Value writes T1.Text.
        UserControl_Initialize()
    End Sub

#Region "Internal Procedures"
    Private Sub DefValues()
        defValue = 0
        ' Bounds this wide let a fresh control accept practically any value until ValueMin and
        ' ValueMax are set.
        defValueMin = -1.79769313486232E+108
        defValueMax = 1.79769313486232E+108
        defNoDecimalDigits = 0
        defForeColor = System.Drawing.SystemColors.WindowText
        defBackcolor = System.Drawing.SystemColors.Window
        ' TopRight (4) shares no bits with &H111 or &H222, so the Alignment setter maps it to
        ' right alignment.
        defAlignment = System.Drawing.ContentAlignment.TopRight
        defAppearance = AppearanceConstants.x3D
        defBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        defLocked = False
        defEnabled = True
        sbHandler("DefValues", Err.Number, Err.Description)
    End Sub

    Private Sub T1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles T1.Click
        RaiseEvent Click(Me, Nothing)
    End Sub

    Private Sub T1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles T1.DoubleClick
        RaiseEvent DblClick(Me, Nothing)
    End Sub

    Private Sub T1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles T1.Enter
        On Error GoTo bye
        ' Entering focus is the moment property values become the working copies used for
        ' formatting and validation.
        ctNrDec = pctNrDec
        ctMin = pctMin
        ctMax = pctMax
        ctDecSep = ","
        ' Format(0.0, "0.0") gives "0.0" only where the culture's decimal separator is "."; any
        ' other culture is assumed to use ",".
        If VB.Format(0.0#, "0.0") = "0.0" Then
            ctDecSep = "."
        End If
        ctFormat = "##,##0" & IIf(ctNrDec > 0, "." & New String("0", ctNrDec), "")
        ' Rewrites the text with exactly ctNrDec decimals; with ctNrDec = 2, "1234.5" typically
        ' becomes "1,234.50" under a "." culture.
        T1.Text = FormatNumber(CDbl(T1.Text), ctNrDec)
        If Len(T1.Text) > 0 Then
            ' Selecting everything makes the first typed digit replace the whole value.
            T1.SelectionStart = 0
            T1.SelectionLength = Len(T1.Text)
        End If
bye:
        ' The label is also reached on success; sbHandler stays silent when Err.Number is 0.
        sbHandler("T_GotFocus", Err.Number, Err.Description)
    End Sub

    Private Sub T1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles T1.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData holds the modifier flags above bit 16, so the division leaves Shift = 1, Control
        ' = 2, Alt = 4; Shift+5 gives &H10035 \ &H10000 = 1.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim cInitial As String
        Dim pInitial As Short
        Dim pAux As Short
        On Error GoTo bye
        ' bKeyRefused is reset on every key and read by T1_KeyPress and T1_KeyUp. When it is True
        ' the character of this key is swallowed and the key events are not raised to the host.
        bKeyRefused = False
        cInitial = T1.Text
        sXIni = T1.Text
        pInitial = T1.SelectionStart
        ' Refuses a Backspace or Delete that would erase the decimal separator. Mid is 1-based, so
        ' Mid(text, caret, 1) is the character left of the caret and caret + 1 is the one right of
        ' it: in "12.50" a Backspace at caret 3 or a Delete at caret 2 both hit ".". When the
        ' caret is at 0 nothing is checked.
        If ctNrDec > 0 And pInitial > 0 And (KeyCode = System.Windows.Forms.Keys.Back Or KeyCode = System.Windows.Forms.Keys.Delete) Then
            pAux = pInitial
            If KeyCode = System.Windows.Forms.Keys.Delete Then
                pAux = pAux + 1
            End If
            ' With the character suppressed, T1_KeyPress does not run for this key, but T1_KeyUp
            ' still reformats because the refused key was Back.
            If IsChrDecimal(Mid(cInitial, pAux, 1)) Then
                bKeyRefused = True
                eventArgs.SuppressKeyPress = True
                Exit Sub
            End If
        End If
        ' Other refused keys are only flagged here; their character still reaches T1_KeyPress,
        ' which drops it unless it is a leading minus or the separator.
        If Not IsKeyCodeOk(KeyCode, Shift) Then
            bKeyRefused = True
            ' Only the local copy is cleared; the key itself is stopped later through bKeyRefused.
            KeyCode = 0
            Exit Sub
        End If
        ' Only accepted keys reach the host's KeyDown.
        RaiseEvent KeyDown(Me, New KeyDownEventArgs(KeyCode, Shift))
bye: sbHandler("T_KeyDown", Err.Number, Err.Description)
    End Sub


    ''' <summary>
    ''' Returns False for Return, letters A–Z (65–90), all codes from 170 up (the punctuation keys,
    ''' minus, comma and period among them), digits 48–57 held with any modifier, numpad divide,
    ''' multiply and add, and Space. Numpad digits, numpad subtract and numpad decimal stay allowed.
    ''' </summary>
    Private Function IsKeyCodeOk(ByRef KeyCode As Short, ByRef Shift As Short) As Boolean
        On Error GoTo bye
        IsKeyCodeOk = True
        If KeyCode = System.Windows.Forms.Keys.Return Then
            IsKeyCodeOk = False : Exit Function
        End If
        ' And binds tighter than Or, so the Shift test applies only to the 48–57 digit range.
        If KeyCode >= 65 And KeyCode <= 90 Or KeyCode >= 170 Or KeyCode >= 48 And KeyCode <= 57 And Shift <> 0 Or (KeyCode = System.Windows.Forms.Keys.Divide Or KeyCode = System.Windows.Forms.Keys.Multiply Or KeyCode = System.Windows.Forms.Keys.Add Or KeyCode = System.Windows.Forms.Keys.Space) Then
            IsKeyCodeOk = False
        End If
bye: sbHandler("IsKeyCodeOk", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' "." counts as a separator even where ctDecSep is ",", so both are protected from deletion.
    ''' </summary>
    Private Function IsChrDecimal(ByRef c As String) As Boolean
        On Error GoTo bye
        IsChrDecimal = False
        If c = ctDecSep Or c = "." Then
            IsChrDecimal = True
        End If
bye: sbHandler("IsChrDecimal", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Takes the text and the 0-based caret after a keystroke and returns the reformatted text and
    ''' the caret position that keeps the caret beside the same digits.
    ''' </summary>
    Private Sub TxtNumFormat(ByRef sIni As String, ByRef pIni As Short, ByRef sFin As String, ByRef pFin As Short)
        On Error GoTo bye
        ' A just-typed second separator leaves the text non-numeric until FirstCharDot below
        ' removes the older one, so it is tested without separators.
        If Not IsNumeric(Replace(sIni, ctDecSep, "")) Then
            sIni = FormatNumber(pIni, ctNrDec)
        End If
        Dim AllowDotAtFirst As Boolean = False
        Dim FirstCharDot As Boolean = False
        Dim DecimalInLeft As Boolean = False
        Dim lenSino As Short
        lenSino = Len(sIni)
        sFin = sIni
        pFin = pIni
        ' Empty text is returned unchanged, with the caret as given.
        If lenSino = 0 Then Exit Sub
        ' Classifies the caret: a separator just left of it means one was just typed; a separator
        ' anywhere further left means the caret is in the decimals; a separator only to the right
        ' just records that one exists.
        If pIni > 0 Then
            If IsChrDecimal(Mid(sIni, pIni, 1)) Then
                AllowDotAtFirst = True
                FirstCharDot = True
                DecimalInLeft = True
            ElseIf InStr(VB.Left(sIni, pIni), ctDecSep) > 0 Then
                AllowDotAtFirst = True
                DecimalInLeft = True
            ElseIf InStr(sIni, ctDecSep) > 0 Then
                AllowDotAtFirst = True
            End If
        End If
        ' Keeps only the separator just typed. With "123.45" and "." typed after "1", the text
        ' "1.23.45" becomes "1" & "." & "2345" = "1.2345", which formats to "1.23".
        If FirstCharDot Then
            sFin = Replace(VB.Left(sIni, pIni - 1), ctDecSep, "") & ctDecSep & Replace(Mid(sIni, pIni + 1), ctDecSep, "")
        End If
        If Len(sFin) >= 2 Then
            ' Any minus after the first character is dropped, so a sign can only lead.
            sFin = VB.Left(sFin, 1) & Replace(Mid(sFin, 2, Len(sFin)), "-", "")
        End If
        ' When the text has no separator yet, formatting will append one plus ctNrDec zeros, so
        ' those characters are added to the expected length and do not move the caret: "5" with
        ' caret 1 and two decimals gives 4, and "5.00" leaves the caret at 1.
        If Not AllowDotAtFirst And ctNrDec > 0 Then
            lenSino = lenSino + ctNrDec + 1
        End If
        ' A bare negative zero such as "-0.00" for two decimals is left as typed instead of being
        ' passed to FormatNumber.
        If sFin = "-0" & IIf(ctNrDec > 0, ctDecSep & New String("0", ctNrDec), "") Then
        Else
            sFin = FormatNumber(sFin, ctNrDec)
        End If
        ' InStr is 1-based, so the separator's position is the caret just after it; "1.23" gives
        ' 2.
        If FirstCharDot Then
            pFin = InStr(sFin, ctDecSep)
        Else

            ' The caret shifts by however much the length grew, so new group separators push it
            ' right: typing "4" at the end of "123" gives "1,234" and caret 4 + 5 - 4 = 5. Inside
            ' the decimals it stays put, because extra digits are rounded off: "1.293" becomes
            ' "1.29" with the caret still after "9".
            If Not DecimalInLeft And pIni + Len(sFin) - lenSino > 0 Then
                pFin = pIni + Len(sFin) - lenSino
            End If
        End If
bye: sbHandler("txtNumFormat", Err.Number, Err.Description)
    End Sub


    ''' <summary>
    ''' Runs between T1_KeyDown and T1_KeyUp and decides whether the character is inserted.
    ''' </summary>
    Private Sub T1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles T1.KeyPress
        Dim KeyAscii As Short
        KeyAscii = Asc(eventArgs.KeyChar)
        On Error GoTo bye
        If bKeyRefused Then
            ' Undoes the refusal made by IsKeyCodeOk for the minus and separator keys: a minus is
            ' allowed only at position 0, and the separator only when decimals are configured.
            If Chr(KeyAscii) = "-" And T1.SelectionStart = 0 Or Chr(KeyAscii) = ctDecSep And ctNrDec > 0 Then
                bKeyRefused = False
            End If
        End If
        ' Refused characters are not raised to the host.
        If bKeyRefused Then
            KeyAscii = 0
        Else
            RaiseEvent KeyPress(Me, New KeyPressEventArgs(KeyAscii))
        End If
bye: sbHandler("T_KeyPress", Err.Number, Err.Description)
        ' Written after the label so that the character is still set and cancelled when an error
        ' occurred; Handled with a zero character keeps T1 from inserting anything.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub T1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles T1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim KeyCodeIni As Short
        Dim PFin As Short
        Dim S1 As String
        On Error GoTo bye
        S1 = ""
        KeyCodeIni = KeyCode
        ' Drops a leading character that is not a digit, the separator or a minus, such as a group
        ' separator left first after a deletion.
        If Not IsNumeric(VB.Left(T1.Text, 1)) And VB.Left(T1.Text, 1) <> ctDecSep And VB.Left(T1.Text, 1) <> "-" Then
            T1.Text = Mid(T1.Text, 2, Len(T1.Text))
        End If
        If bKeyRefused Then
            KeyCode = 0
        End If
        ' Reformats after accepted keys and also after a refused Backspace; the other refused keys
        ' left the text unchanged.
        If Not bKeyRefused Or bKeyRefused And KeyCodeIni = System.Windows.Forms.Keys.Back Then
            Dim sIni2 As String = T1.Text
            Dim pIniNew As Short = T1.SelectionStart
            TxtNumFormat(sIni2, pIniNew, S1, PFin)
            ' The text and caret are rewritten only when formatting changed something, so an
            ' unchanged entry keeps its own caret and selection.
            If sIni2 <> S1 Then
                T1.Text = S1
                T1.Select(PFin, 0)
            End If
        End If
        If Not bKeyRefused Then
            RaiseEvent KeyUp(Me, New KeyUpEventArgs(KeyCode, Shift))
        End If
        sXFin = T1.Text
        ' An emptied box is refilled with a formatted zero ("0.00" for two decimals), and Change
        ' is raised even if that zero equals the earlier text.
        If sXFin <> sXIni Or Len(T1.Text) = 0 Then
            If Len(T1.Text) = 0 Then
                T1.Text = FormatNumber(0, ctNrDec)
                sXFin = T1.Text
            End If
            sXIni = sXFin
            RaiseEvent Change(Me, Nothing)
        End If
bye: sbHandler("T_KeyUp", Err.Number, Err.Description)
    End Sub

    Private Sub T1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles T1.Leave
        On Error GoTo bye
        ' Text that is not numeric is replaced with zero before the final reformat, so CDbl below
        ' always gets a number.
        If Not IsNumeric(T1.Text) Then
            T1.Text = FormatNumber(0, ctNrDec)
        End If
        If IsDBNull(T1.Text) Then
            T1.Text = FormatNumber(0, ctNrDec)
        End If
        If Len(Trim(T1.Text)) = 0 Then
            T1.Text = FormatNumber(0, ctNrDec)
        End If
        ' Leaves focus with exactly ctNrDec decimals.
        T1.Text = FormatNumber(CDbl(T1.Text), ctNrDec)
bye: sbHandler("T_LostFocus", Err.Number, Err.Description)
    End Sub

    Private Sub T1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T1.TextChanged
    End Sub

    Private Sub T1_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles T1.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        On Error GoTo bye
        Dim cText As String
        cText = T1.Text
        ' The group separator is taken to be whichever of "." and "," is not the decimal
        ' separator, and it is stripped before CDbl, which reads the decimal separator.
        If ctDecSep = "," Then
            cText = Replace(cText, ".", "")
        Else
            cText = Replace(cText, ",", "")
        End If

        ' The bounds are the working copies taken on T1_Enter. An out-of-range value shows a
        ' message naming the entered text and the bound, and Cancel keeps focus in the control.
        If CDbl(cText) < ctMin Then
            MsgBox("Numarul introdus (" & T1.Text & ") este prea mic!" & vbLf & vbLf & "MINIMUL ADMIS: " & FormatNumber(ctMin, ctNrDec), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Validare")
            Cancel = True
        ElseIf CDbl(cText) > ctMax Then
            MsgBox("Numarul introdus (" & T1.Text & ") este prea mare!" & vbLf & vbLf & "MAXIMUL ADMIS: " & FormatNumber(ctMax, ctNrDec), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Validare")
            Cancel = True
        End If
bye: sbHandler("T_Validate", Err.Number, Err.Description)
        ' Copied after the label so that the result is passed back on every path.
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Shared error reporter called at the end of most procedures; it shows the error, with the
    ''' procedure name, only for a nonzero number.
    ''' </summary>
    Private Sub sbHandler(ByRef SubFun As String, ByRef errNumber As Integer, ByRef errDescription As String)
        On Error GoTo bye
        ' With no pending error it returns without any message.
        If errNumber = 0 Then Exit Sub
bye:
        ' After the message, Err is cleared so the next sbHandler call does not report the same
        ' error again.
        MsgBox(errDescription & " (" & errNumber & ")" & vbLf & "(" & SubFun & ")", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "lanviBex")
        Err.Clear()
    End Sub

    Private Sub UserControl_Initialize()
        On Error GoTo bye
        DefValues()
        ' NoDecimalDigits is set before Value so that the initial zero is formatted with the right
        ' number of decimals.
        NoDecimalDigits = defNoDecimalDigits
        Value = defValue
        ValueMin = defValueMin
        ValueMax = defValueMax
        ctDecSep = ","
        ' Same culture test as in T1_Enter.
        If VB.Format(0.0#, "0.0") = "0.0" Then
            ctDecSep = "."
        End If
        ctFormat = "##,##0" & IIf(ctNrDec > 0, "." & New String("0", ctNrDec), "")
bye: sbHandler("UserControl_Initialize", Err.Number, Err.Description)
    End Sub

    ''' <summary>
    ''' Resets every public property to its default through the setters, so each matching change
    ''' event is raised.
    ''' </summary>
    Private Sub UserControl_InitProperties()
        DefValues()
        ForeColor = defForeColor
        BackColor = defBackcolor
        Font = defFont
        Alignment = defAlignment
        NoDecimalDigits = defNoDecimalDigits
        Value = defValue
        ValueMin = defValueMin
        ValueMax = defValueMax
        BorderStyle = defBorderStyle
        Locked = defLocked
        Enabled = defEnabled
    End Sub

#End Region

#Region "Public Properties"
    ' ---------------------------------------------------------------------------------------------------.
    '  Available Properties:                                                                             .
    ' ---------------------------------------------------------------------------------------------------'

    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return T1.ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            T1.ForeColor = Value
            RaiseEvent ForeColorChange()
        End Set
    End Property

    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return T1.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            T1.BackColor = Value
            RaiseEvent BackColorChange()
        End Set
    End Property

    Public Overrides Property Font() As System.Drawing.Font
        Get
            Return T1.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            T1.Font = Value
            RaiseEvent FontChange()
        End Set
    End Property

    Public Property Alignment() As System.Drawing.ContentAlignment
        Get
            ' The text box aligns only horizontally: Left, Right and Center read back as the top row.
            Return Choose(T1.TextAlign + 1, System.Drawing.ContentAlignment.TopLeft, System.Drawing.ContentAlignment.TopRight, System.Drawing.ContentAlignment.TopCenter)
        End Get
        Set(ByVal Value As System.Drawing.ContentAlignment)
            If IsDBNull(Value) Then Value = 0
            ' The left column of the alignments (&H111) is Left, the middle one (&H222) Center, the rest Right.
            T1.TextAlign = IIf(Value And &H111, System.Windows.Forms.HorizontalAlignment.Left, IIf(Value And &H222, System.Windows.Forms.HorizontalAlignment.Center, System.Windows.Forms.HorizontalAlignment.Right))
            RaiseEvent AlignmentChange()
        End Set
    End Property

    Public Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return T1.BorderStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.BorderStyle)
            On Error GoTo bye
            If IsDBNull(Value) Then Value = 0
            T1.BorderStyle = Value
            RaiseEvent BorderStyleChange()
bye: sbHandler("Property Let BorderStyle", Err.Number, Err.Description)
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return T1.Enabled
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo bye
            If IsDBNull(Value) Then Value = True
            T1.Enabled = Value
            RaiseEvent EnabledChange()
bye: sbHandler("Property Let Enabled", Err.Number, Err.Description)
        End Set
    End Property

    Public Property Locked() As Boolean
        Get
            Return T1.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo bye
            If IsDBNull(Value) Then Value = False
            T1.ReadOnly = Value
            RaiseEvent LockedChange()
bye: sbHandler("Property Let Locked", Err.Number, Err.Description)
        End Set
    End Property

    ''' <summary>
    ''' Reading the value can write T1.Text: an empty text becomes "0", and a lone minus becomes a
    ''' formatted zero.
    ''' </summary>
    Public Property Value() As Double
        Get
            On Error GoTo bye
            If IsDBNull(T1.Text) Then T1.Text = CStr(0)
            If Len(T1.Text) = 0 Then T1.Text = CStr(0)
            If T1.Text = "-" Then T1.Text = FormatNumber(0, ctNrDec)
            Dim valTmp As String = T1.Text
            ' Re-derives the separator from FormatNumber(0.5, 1), whose second character is "." or
            ' ","; the result is kept in the shared ctDecSep.
            ctDecSep = FormatNumber(0.5, 1).Substring(1, 1)
            If ctDecSep = "," Then
                valTmp = Replace(valTmp, ".", "")
            Else
                valTmp = Replace(valTmp, ",", "")
            End If
            ' The group separator, taken to be the other of "." and ",", has been stripped, so
            ' CDbl reads "1,234.50" as 1234.5 in a "." culture.
            Value = CDbl(valTmp)
bye: sbHandler("Property Get Value", Err.Number, Err.Description)
        End Get
        Set(ByVal Value As Double)
            On Error GoTo bye
            If IsDBNull(Value) Then Value = 0
            ' Formatting uses ctNrDec, so NoDecimalDigits should be set first. Only ValueChange is
            ' raised, not Change.
            T1.Text = FormatNumber(Value, ctNrDec)
            RaiseEvent ValueChange()
bye: sbHandler("Property Let Value", Err.Number, Err.Description)
        End Set
    End Property

    Public Property ValueMin() As Double
        Get
            Return pctMin
        End Get
        Set(ByVal Value As Double)
            On Error GoTo bye
            If IsDBNull(Value) Then Value = defValueMin
            ' Stored only in pctMin; the range check sees it after the next T1_Enter (ValueMax
            ' works the same way).
            pctMin = Value
            RaiseEvent ValueMinChange()
bye: sbHandler("Property Let ValueMin", Err.Number, Err.Description)
        End Set
    End Property

    Public Property ValueMax() As Double
        Get
            Return pctMax
        End Get
        Set(ByVal Value As Double)
            On Error GoTo bye
            If IsDBNull(Value) Then Value = defValueMax
            pctMax = Value
            RaiseEvent ValueMaxChange()
bye: sbHandler("Property Let ValueMax", Err.Number, Err.Description)
        End Set
    End Property

    Public Property NoDecimalDigits() As Short
        Get
            Return pctNrDec
        End Get
        Set(ByVal Value As Short)
            On Error GoTo bye
            If IsDBNull(Value) Then Value = 0
            ' The existing text is not reformatted here; the new digit count shows on the next
            ' T1_Enter, T1_Leave, key edit or Value set.
            pctNrDec = Value
            ctNrDec = pctNrDec
            ctFormat = "##,##0" & IIf(ctNrDec > 0, "." & New String("0", ctNrDec), "")
            RaiseEvent NoDecimalDigitsChange()
bye: sbHandler("Property Let NoDecimalDigits", Err.Number, Err.Description)
        End Set
    End Property

    Public Property TextValue() As String
        Get
            Return T1.Text
        End Get
        Set(ByVal Value As String)
            ' Raw text goes in without formatting or range checking; the next key edit or T1_Leave
            ' reformats it.
            T1.Text = Value
            RaiseEvent TextValueChange()
        End Set
    End Property

    Public Property SelLength() As Integer
        Get
            SelLength = T1.SelectionLength
        End Get
        Set(ByVal Value As Integer)
            T1.SelectionLength = Value
            RaiseEvent SelLengthChange()
        End Set
    End Property

    Public Property SelStart() As Integer
        Get
            SelStart = T1.SelectionStart
        End Get
        Set(ByVal Value As Integer)
            T1.SelectionStart = Value
            RaiseEvent SelStartChange()
        End Set
    End Property

    Public Property SelText() As String
        Get
            SelText = T1.SelectedText
        End Get
        Set(ByVal Value As String)
            T1.SelectedText = Value
            RaiseEvent SelTextChange()
        End Set
    End Property

#End Region

    ' ---------------------------------------------------------------------------------------------------.
    '  Events info:                                                                                      .
    ' --------------------------------------------------------------------------------------------------'

    <System.Runtime.InteropServices.ProgId("KeyUpEventArgs_NET.KeyUpEventArgs")> Public NotInheritable Class KeyUpEventArgs
        Inherits EventArgs
        Public KeyCode As Short
        Public Shift As Short
        ''' <summary>
        ''' The constructor's ByRef parameters are copied into the fields, so the caller's variables
        ''' are not tied to the event arguments.
        ''' </summary>
        Public Sub New(ByRef KeyCode As Short, ByRef Shift As Short)
            Me.KeyCode = KeyCode
            Me.Shift = Shift
        End Sub
    End Class


    <System.Runtime.InteropServices.ProgId("KeyPressEventArgs_NET.KeyPressEventArgs")> Public NotInheritable Class KeyPressEventArgs
        Inherits EventArgs
        Public KeyAscii As Short
        Public Sub New(ByRef KeyAscii As Short)
            Me.KeyAscii = KeyAscii
        End Sub
    End Class


    <System.Runtime.InteropServices.ProgId("KeyDownEventArgs_NET.KeyDownEventArgs")> Public NotInheritable Class KeyDownEventArgs
        Inherits EventArgs
        Public KeyCode As Short
        Public Shift As Short

        Public Sub New(ByRef KeyCode As Short, ByRef Shift As Short)
            Me.KeyCode = KeyCode
            Me.Shift = Shift
        End Sub
    End Class

    Public Enum AppearanceConstants As Integer
        Flat = 0
        x3D = 1
    End Enum

    Private Sub NumBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The control's height always follows T1's height, so only the width can be resized.
        Me.Height = T1.Height
    End Sub

    Private Sub NumBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
