' Numeric entry control that filters keystrokes, tracks the last parsed number and shows it
' formatted. OnKeyPress lets through digits, one decimal separator, one minus sign and backspace,
' plus space when AllowSpace is set. TextChanged copies each parsable text into mvarValue. Leave
' rewrites the text with mvarNoDecimalDigits fractional digits, and GotFocus turns that back into
' a plain number for editing.
Option Explicit On 
Option Strict On

Public Class lorsadex_Numerical_Box

    Private nonNumberEntered As Boolean = False
    Private ctDecSep As String
    Dim mvarValue As Double
    Dim mvarNoDecimalDigits As Short
    Dim SpaceOK As Boolean = False

    Public Property Value() As Double
        Get
            ' TextChanged keeps mvarValue at the last number in the box, so a partial entry (empty, a
            ' lone minus or separator) reads the last parsed value.
            Value = mvarValue
        End Get
        Set(ByVal Value As Double)
            mvarValue = Value
            ' Writing Text raises TextChanged, which parses the formatted text back into
            ' mvarValue. With 2 digits and a point separator, setting 1.236 shows "1.24", and
            ' Value then reads 1.24.
            Me.Text = FormatNumber(mvarValue, mvarNoDecimalDigits)
        End Set
    End Property
    Public Property NoDecimalDigits() As Short
        Get
            NoDecimalDigits = mvarNoDecimalDigits
        End Get
        Set(ByVal Value As Short)
            mvarNoDecimalDigits = Value
            Me.Text = FormatNumber(mvarValue, mvarNoDecimalDigits)
        End Set
    End Property

    Dim bExist_decimalSeparator As Boolean
    Dim bExist_groupSeparator As Boolean
    Dim bExist_negativeSign As Boolean
    Private Sub lorsadex_Numerical_Box_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        On Error Resume Next
        ' Strips the grouping and padding added on Leave, so "1,234.50" becomes "1234.5" under
        ' comma grouping. If the text does not convert, On Error Resume Next leaves it unchanged.
        Me.Text = CStr(CDbl(Me.Text))
    End Sub

    ''' <summary>
    ''' These are read from the current culture when the control is constructed. Every keystroke and
    ''' text check compares against these strings.
    ''' </summary>
    Dim numberFormatInfo As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
    Dim decimalSeparator As String = numberFormatInfo.NumberDecimalSeparator
    Dim groupSeparator As String = numberFormatInfo.NumberGroupSeparator
    Dim negativeSign As String = numberFormatInfo.NegativeSign
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        Dim keypressed As String = e.KeyChar.ToString()
        ' A minus sign is refused when one is already present, unless a selection from position 0
        ' replaces it.
        If InStr(1, Me.Text, negativeSign, CompareMethod.Text) >= 1 AndAlso (keypressed.Equals(negativeSign) And (Me.SelectionStart <> 0 Or Me.SelectionLength = 0)) Then
            e.Handled = True
            Exit Sub
        End If
        If InStr(1, Me.Text, decimalSeparator, CompareMethod.Text) >= 1 AndAlso keypressed.Equals(decimalSeparator) Then
            e.Handled = True
            Exit Sub
        End If
        ' Group separators are refused at any position, so typed numbers carry no grouping.
        If keypressed.Equals(groupSeparator) Then
            e.Handled = True
            Exit Sub
        End If

        If Char.IsDigit(e.KeyChar) Then
        Else
            If keypressed.Equals(decimalSeparator) Then
            ElseIf keypressed.Equals(groupSeparator) Then
            Else
                ' Anything other than a digit, the decimal separator or the minus sign falls to
                ' Letter. There only backspace, and space when AllowSpace is set, get through, and
                ' Handled suppresses the rest.
                If Not keypressed.Equals(negativeSign) Then GoTo Letter
            End If
            GoTo OK
Letter:
            If e.KeyChar = vbBack Then GoTo OK
            If SpaceOK AndAlso e.KeyChar = " "c Then GoTo OK
            e.Handled = True
OK:
        End If
    End Sub

    ''' <summary>
    ''' Int32.Parse with the number style accepts a zero fraction such as "12.00". It throws
    ''' OverflowException for "12.5" and FormatException for empty text.
    ''' </summary>
    Public ReadOnly Property IntValue() As Integer
        Get
            ' The number style takes the group and decimal separators that the box writes on leave.
            IntValue = Int32.Parse(Me.Text, Globalization.NumberStyles.Number)
        End Get
    End Property

    Public ReadOnly Property DecimalValue() As Decimal
        Get
            ' Uses Decimal.Parse's default number style and the current culture, so it throws on
            ' empty or non-numeric text.
            DecimalValue = Decimal.Parse(Me.Text)
        End Get
    End Property

    Public Property AllowSpace() As Boolean
        Get
            AllowSpace = SpaceOK
        End Get
        Set(ByVal Value As Boolean)
            SpaceOK = Value
        End Set
    End Property

    Private Function IsKeyCodeOk(ByRef KeyCode As Short, ByRef Shift As Short) As Boolean
        Try
            IsKeyCodeOk = True
            If KeyCode = System.Windows.Forms.Keys.Return Then
                IsKeyCodeOk = False
                Exit Function
            End If
            ' And binds tighter than Or, so digits 48 to 57 are refused only when Shift is
            ' nonzero. Letters 65 to 90, codes 170 and above, numpad divide, multiply and add, and
            ' space are refused regardless of Shift.
            If KeyCode >= 65 And KeyCode <= 90 Or KeyCode >= 170 Or (KeyCode >= 48 And KeyCode <= 57) And Shift <> 0 Or KeyCode = System.Windows.Forms.Keys.Divide Or KeyCode = System.Windows.Forms.Keys.Multiply Or KeyCode = System.Windows.Forms.Keys.Add Or KeyCode = System.Windows.Forms.Keys.Space Then
                IsKeyCodeOk = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Private Sub lorsadex_Numerical_Box_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If nonNumberEntered = True Then
            e.Handled = True
        End If
    End Sub


    Public Sub New()
        MyBase.New()
        'This call Is required by the Windows Form Designer.
        InitializeComponent()
        ctDecSep = FormatNumber(0.5, 1).Substring(1, 1) 'Gets The String Defining The Decimal Separator For The Current Locale
    End Sub
    Private Sub lorsadex_Numerical_Box_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        ' Empty or unparsable text becomes 0 so that FormatNumber below cannot fail. For example,
        ' 1234.567 with 2 digits becomes "1,234.57" under comma grouping.
        If Not IsNumeric(Me.Text) Then
            Me.Text = "0"
        End If
        Me.Text = FormatNumber(Me.Text, mvarNoDecimalDigits)
    End Sub
    Private Sub lorsadex_Numerical_Box_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
        Try
            If Me.Text = negativeSign Then Exit Sub
            If Me.Text = decimalSeparator Then Exit Sub
            If Not IsNumeric(Me.Text) Then
                Exit Sub
            Else
                mvarValue = CDbl(Me.Text)
            End If


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
