' Colour conversion, GDI drawing, window styling, shell, directory, hex and path helpers, all
' written as stateless module routines over Win32 calls. Colours travel as packed integers with
' red in the low byte. RGBRev and SetColor unpack them into 0-255 channels, while GetRGBColors
' unpacks them into the 16-bit form that DrawGradient hands to GradientFill. GradientCy and
' GradientLine are built on DrawGradient, and BlendColor resolves system colours through
' GetLngColor before mixing.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Drawing.Drawing2D

Module modMisc

    ''' <summary>
    ''' Peels the channels off by repeated division: the integer part of lColor / 65536 is blue, and
    ''' each fractional remainder times 256 gives the next byte, green and then red. Dividing by
    ''' powers of two is exact in a Double, so no rounding creeps in. For &amp;HFF (pure red), blue
    ''' is 0, green is Int(255/256) = 0, and the last remainder times 256 gives red 255. Any runtime
    ''' error jumps to Le and returns white.
    ''' </summary>
    Public Sub RGBRev(ByRef R As Short, ByRef G As Short, ByRef B As Short, ByRef lColor As Integer)
        On Error GoTo Le
        Dim br As Double, cr As Double, rest As Double
        cr = lColor / 65536
        br = Int(cr)
        rest = cr - br
        B = br
        br = (rest) * 256
        cr = Int(br)
        rest = br - cr
        G = cr
        br = (rest) * 256
        cr = Int(br)
        rest = br - cr
        R = cr

        Exit Sub
Le:     ' White
        R = 255 : G = 255 : B = 255

    End Sub

    ''' <summary>
    ''' Packs the three 0-255 channels back into an integer with red in the low byte, which is the
    ''' inverse of RGBRev.
    ''' </summary>
    Public Function GetColor(ByRef rgbtColor As modTypeEnum.RGB_Renamed) As Integer

        GetColor = RGB(rgbtColor.R, rgbtColor.G, rgbtColor.B)

    End Function

    ''' <summary>
    ''' SetClassLong edits the window class rather than the single window, so the shadow applies to
    ''' every window of hwnd's class. The existing class style bits are read first and kept.
    ''' </summary>
    Public Sub DropShadow(ByRef hwnd As Integer)

        Call SetClassLong(hwnd, GCL_STYLE, GetClassLong(hwnd, GCL_STYLE) Or CS_DROPSHADOW)
    End Sub

    ''' <summary>
    ''' Alpha weights oColorFrom and 255 - Alpha weights oColorTo, so 255 gives the from colour and
    ''' 0 the to colour. With the default of 128, a from red of 255 and a to red of 0 blend to
    ''' 255*128/255 = 128.
    ''' </summary>
    Function BlendColor(ByVal oColorFrom As System.Drawing.Color, ByVal oColorTo As System.Drawing.Color, Optional ByVal Alpha As Integer = 128) As Integer
        Dim lColorFrom As Integer
        Dim lColorTo As Integer

        Dim lRedFrom As Integer
        Dim lGreenFrom As Integer
        Dim lBlueFrom As Integer

        Dim lRedTo As Integer
        Dim lGreenTo As Integer
        Dim lBlueTo As Integer

        ' ToOle can yield a system-colour code with the high bit set, so GetLngColor turns it into
        ' a real RGB value before the channels are masked out.
        lColorFrom = GetLngColor(System.Drawing.ColorTranslator.ToOle(oColorFrom))
        lColorTo = GetLngColor(System.Drawing.ColorTranslator.ToOle(oColorTo))

        ' Red is the low byte, green the second byte and blue the third; integer division by 256
        ' and 65536 brings each one down to 0-255.
        lRedFrom = (lColorFrom And &HFF&)
        lGreenFrom = (lColorFrom And &HFF00&) \ 256
        lBlueFrom = (lColorFrom And &HFF0000) \ 65536

        lRedTo = (lColorTo And &HFF&)
        lGreenTo = (lColorTo And &HFF00&) \ 256
        lBlueTo = (lColorTo And &HFF0000) \ 65536

        BlendColor = RGB(lRedFrom * Alpha / 255 + lRedTo * (255 - Alpha) / 255,
                         lGreenFrom * Alpha / 255 + lGreenTo * (255 - Alpha) / 255,
                         lBlueFrom * Alpha / 255 + lBlueTo * (255 - Alpha) / 255)

    End Function

    ''' <summary>
    ''' X2 and Y2 are a width and a height added to X and Y, not an end point. Direction is the
    ''' GradientFill mode: 0 changes colour left to right, and 1 changes it top to bottom. The
    ''' channels go straight into TRIVERTEX, so they must already be in its 16-bit form, as
    ''' GetRGBColors makes them for GradientCy and GradientLine.
    ''' </summary>
    Public Sub DrawGradient(ByRef cHdc As Integer, ByRef X As Integer, ByRef Y As Integer, ByRef X2 As Integer, ByRef Y2 As Integer, ByRef Color1 As modTypeEnum.RGB_Renamed, ByRef Color2 As modTypeEnum.RGB_Renamed, Optional ByRef Direction As Short = 1)
        Dim yGradRect As modTypeEnum.GRADIENT_RECT

        ' Gradient TriVertex
        Dim yGradVertex(1) As modTypeEnum.TRIVERTEX

        ' Upper Left
        With yGradVertex(0)
            .X = X
            .Y = Y
            .Red = Color1.R
            .Green = Color1.G
            .Blue = Color1.B
            .Alpha = 0
        End With

        ' Lower Right
        With yGradVertex(1)
            .X = yGradVertex(0).X + X2
            .Y = yGradVertex(0).Y + Y2
            .Red = Color2.R
            .Green = Color2.G
            .Blue = Color2.B
            .Alpha = 0
        End With

        yGradRect.UpperLeft = 1
        yGradRect.LowerRight = 0

        GradientFill(cHdc, yGradVertex(0), 2, yGradRect, 1, Direction)
    End Sub

    ''' <summary>
    ''' A set high bit marks a system-colour code, and its lower bits are the index passed to
    ''' GetSysColor. Any other value is already packed RGB and is returned unchanged.
    ''' </summary>
    Public Function GetLngColor(ByRef Color As Integer) As Integer

        If (Color And &H80000000) <> 0 Then
            'It Is a system color.  Call GetSysColor.
            GetLngColor = GetSysColor(Color And &H7FFFFFFF)
        Else
            GetLngColor = Color
        End If
    End Function

    ''' <summary>
    ''' Does the same unpacking as RGBRev and has its own fallback to white if anything fails.
    ''' </summary>
    Public Function SetColor(ByRef lColor As Integer) As modTypeEnum.RGB_Renamed

        Dim R As Short, G As Short, B As Short
        Dim rColor As modTypeEnum.RGB_Renamed

        On Error GoTo Le
        RGBRev(R, G, B, lColor)

        rColor.R = R
        rColor.G = G
        rColor.B = B
        SetColor = rColor
        Exit Function

Le:     ' White

        rColor.R = 255
        rColor.G = 255
        rColor.B = 255

        SetColor = rColor
    End Function

    ''' <summary>
    ''' Hex is left-padded to six digits in the order blue, green, red. Each pair then gets "00"
    ''' appended, which puts the byte in the high half of a 16-bit channel. For &amp;H102030 the
    ''' string is "102030", giving R = &amp;H3000, G = &amp;H2000 and B = &amp;H1000.
    ''' </summary>
    Public Function GetRGBColors(ByRef lColor As Integer) As modTypeEnum.RGB_Renamed

        Dim lHex As String

        lHex = New String("0", 6 - Len(Hex(lColor))) & Hex(lColor)

        GetRGBColors.R = CShort("&H" & Mid(lHex, 5, 2) & "00")
        GetRGBColors.G = CShort("&H" & Mid(lHex, 3, 2) & "00")
        GetRGBColors.B = CShort("&H" & Mid(lHex, 1, 2) & "00")

    End Function

    ''' <summary>
    ''' This is iTotal * iPercent / 100, truncated toward zero: 200 and 25 give 20 * 250 / 100 = 50.
    ''' An error leaves the result at 0.
    ''' </summary>
    Public Function PercentOf(ByRef iTotal As Integer, ByRef iPercent As Short) As Integer

        On Error Resume Next
        PercentOf = Fix((iTotal / 10) * ((iPercent / 10) * 100) / 100)

    End Function

    ''' <summary>
    ''' Draws three colours as two halves that meet at Color2. pbHorizontal splits the height and
    ''' shades top to bottom, while pbVertical splits the width and shades left to right. Any other
    ''' orientation draws nothing.
    ''' </summary>
    Public Sub GradientCy(ByRef cHdc As Integer, ByRef X As Integer, ByRef Y As Integer, ByRef X2 As Integer, ByRef Y2 As Integer, ByRef Color1 As Integer, ByRef Color2 As Integer, ByRef Color3 As Integer, ByRef tOrientation As clsMain.MyOrientation)

        If (tOrientation) = clsMain.MyOrientation.pbHorizontal Then
            ' The first half is one unit more than half, so the halves leave no gap. They meet
            ' exactly when the size is odd and overlap by one when it is even.
            DrawGradient(cHdc, X, Y, X2, Fix(Y2 / 2) + 1, GetRGBColors(Color1), GetRGBColors(Color2), 1)
            ' The second half starts half the height above the bottom, Y + Y2. With Y = 0 and Y2
            ' = 11 the halves cover 0 to 6 and 6 to 11.
            DrawGradient(cHdc, X, Y + Y2 - Fix(Y2 / 2), X2, Fix(Y2 / 2), GetRGBColors(Color2), GetRGBColors(Color3), 1)
        ElseIf (tOrientation) = clsMain.MyOrientation.pbVertical Then
            DrawGradient(cHdc, X, Y, Fix(X2 / 2) + 1, Y2, GetRGBColors(Color1), GetRGBColors(Color2), 0)
            DrawGradient(cHdc, X + X2 - Fix(X2 / 2), Y, Fix(X2 / 2), Y2, GetRGBColors(Color2), GetRGBColors(Color3), 0)
        End If

    End Sub

    ''' <summary>
    ''' Draws a strip one unit thick and Length long in the given orientation.
    ''' </summary>
    Public Sub GradientLine(ByRef hdc As Integer, ByRef X As Integer, ByRef Y As Integer, ByRef Length As Integer, ByRef iOrientation As clsMain.MyOrientation, ByRef Color1 As Integer, ByRef Color2 As Integer)
        ' Each strip is one unit thick and uses the mode that changes colour along its length:
        ' mode 1 for vertical, mode 0 for horizontal.
        If iOrientation = clsMain.MyOrientation.pbVertical Then
            DrawGradient(hdc, X, Y, 1, Length, GetRGBColors(Color1), GetRGBColors(Color2), 1)
        Else
            DrawGradient(hdc, X, Y, Length, 1, GetRGBColors(Color1), GetRGBColors(Color2), 0)
        End If
    End Sub

    ''' <summary>
    ''' WS_EX_LAYERED must be set before SetLayeredWindowAttributes can act. The whole window then
    ''' takes the opacity bAlpha, where 0 is invisible and 255 is opaque.
    ''' </summary>
    Public Sub Transparency(ByVal hwnd As Integer, ByVal bAlpha As Byte)
        Dim lExStyle As Integer

        lExStyle = GetWindowLong(hwnd, GWL_EXSTYLE)
        lExStyle = lExStyle Or WS_EX_LAYERED
        SetWindowLong(hwnd, GWL_EXSTYLE, lExStyle)
        SetLayeredWindowAttributes(hwnd, 0, bAlpha, LWA_ALPHA)
    End Sub

    ''' <summary>
    ''' Clears the layered style, then asks for an erase and repaint of the window, its frame and
    ''' all its children.
    ''' </summary>
    Public Sub DisableAlpha(ByVal hwnd As Integer)
        Dim lExStyle As Integer, rct As clsToolTip.RECT

        lExStyle = GetWindowLong(hwnd, GWL_EXSTYLE)
        lExStyle = lExStyle And Not WS_EX_LAYERED
        SetWindowLong(hwnd, GWL_EXSTYLE, lExStyle)
        Call RedrawWindow(hwnd, rct, 0, RDW_ALLCHILDREN Or RDW_ERASE Or RDW_FRAME Or RDW_INVALIDATE)

    End Sub


    '' Shell

    Public Function ShellDocument(ByRef sDocName As String, Optional ByVal Action As String = "Open", Optional ByVal Parameters As String = vbNullString, Optional ByVal Directory As String = vbNullString, Optional ByVal WindowState As modTypeEnum.StartWindowState = modTypeEnum.StartWindowState.START_HIDDEN) As Boolean
        Dim iRslt As Object

        iRslt = ShellExecute(0, Action, sDocName, Parameters, Directory, WindowState)
        ' ShellExecute returns a value above 32 on success and 32 or less for an error, so only 33
        ' and up counts as success.
        Select Case iRslt
            Case Is < 33
                ShellDocument = False
            Case Else
                ShellDocument = True
        End Select
    End Function


    '' LibBase

    Public Function Get_WindowsDir() As String
        ' GetWindowsDirectory returns the number of characters it wrote, so Left keeps only those.
        ' A trailing backslash is added if missing; if nothing was written, the result is a lone
        ' backslash.
        Dim Buffer As String

        Buffer = Space(256)
        Buffer = Trim(Left(Buffer, GetWindowsDirectory(Buffer, 256)))

        'Set the Variable to the value
        'of the Window's directory

        If Right(Buffer, 1) <> "\" Then
            Get_WindowsDir = Buffer & "\"
        Else
            Get_WindowsDir = Buffer
        End If
    End Function

    Public Function GetSystemDir() As String
        Dim Buffer As String

        'Set the temporary variable "Buffer" to
        'a Special Field
        Buffer = Space(256)

        'Trim empty charaters
        Buffer = Trim(Left(Buffer, GetSystemDirectory(Buffer, 256)))

        ' Uses the same trimming and trailing-backslash rule as Get_WindowsDir.
        If Right(Buffer, 1) <> "\" Then
            GetSystemDir = Buffer & "\"
        Else
            GetSystemDir = Buffer
        End If

    End Function

    '' Misc

    Public Function HexEx(ByRef dnumber As Integer) As String
        ' Builds the digits least significant first by dividing by 16 through NtHC, then pads the
        ' result to six. For 300, the first pass gives remainder 12 ("C") and quotient 18. The
        ' second gives remainder 2 and quotient 1, and since 1 is at most 15 both are prefixed,
        ' giving "12C" and then "00012C". A value under 16 comes out with a leading 0, so 5
        ' becomes "05".
        Dim hnumber As String, value As Integer
        hnumber = ""
        value = dnumber
        Do
            Dim HC As Integer
            HC = NtHC(value)
            If HC > 15 Then 'mean the "value" still bigger than 15
                hnumber = Hex(value) & hnumber 'lower value just incase
            Else
                hnumber = Hex(HC) & Hex(value) & hnumber
                Exit Do
            End If
            value = HC
        Loop
        HexEx = FormatLength(hnumber, 6)
    End Function

    ''' <summary>
    ''' The ByRef argument is overwritten with the remainder of division by 16, and the quotient is
    ''' returned.
    ''' </summary>
    Private Function NtHC(ByRef l_long As Integer) As Integer
        Dim y As Integer, r As Integer, z As Integer

        y = l_long
        z = Int(y / 16)
        r = y - (z * 16)
        l_long = r
        NtHC = z

    End Function

    ''' <summary>
    ''' Trims the text, then left-pads it with zeros to iLength. Text that is already that long or
    ''' longer comes back unchanged, not cut.
    ''' </summary>
    Public Function FormatLength(ByRef sText As String, Optional ByRef iLength As Short = 6) As String

        Dim strTemp As String
        strTemp = Trim(sText)
        If Len(strTemp) < iLength Then
            ' The loop only runs on text shorter than iLength, so it stops at exactly iLength.
            Do While Not (Len(strTemp) = iLength)
                strTemp = "0" & strTemp
            Loop
        End If
        FormatLength = strTemp

    End Function

    ''' <summary>
    ''' "C:\a\b.txt" gives "b.txt". The Mid length asks for one more character than remains, which
    ''' Mid clamps. Without a backslash, the trimmed input comes back whole.
    ''' </summary>
    Public Function Get_FileNameFromPNF(ByRef strPathFilename As String) As String

        Dim iSlash As Short

        iSlash = InStrRev(strPathFilename, "\")
        If iSlash = 0 Then
            Get_FileNameFromPNF = Trim(strPathFilename)
        Else
            Get_FileNameFromPNF = Mid(strPathFilename, iSlash + 1, Len(strPathFilename) - iSlash + 1)
        End If
    End Function

    ''' <summary>
    ''' Keeps the last backslash, so "C:\a\b.txt" gives "C:\a\". Without a backslash, the trimmed
    ''' input is returned rather than an empty path.
    ''' </summary>
    Public Function Get_PathFromPNF(ByRef strPathFilename As String) As String

        Dim iSlash As Short

        iSlash = InStrRev(strPathFilename, "\")
        If iSlash = 0 Then
            Get_PathFromPNF = Trim(strPathFilename)
        Else
            Get_PathFromPNF = Left(strPathFilename, iSlash)
        End If
    End Function

    ''' <summary>
    ''' FrameRect paints only a one-unit border, while FillRect paints the whole area. GDI excludes
    ''' the right and bottom edges, so Width and Height are the exact painted size. Errors resume at
    ''' the next line, so DeleteObject still frees the brush.
    ''' </summary>
    Public Sub DrawRectangle(ByRef hdc As Long, ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Color As Integer, Optional ByRef OnlyBorder As Boolean = False)
        On Error Resume Next

        Dim rct As clsToolTip.RECT
        Dim hBrush As Integer

        rct.Left_Renamed = X
        rct.Top = Y
        rct.Right_Renamed = X + Width
        rct.Bottom = Y + Height

        hBrush = CreateSolidBrush(Color)

        If OnlyBorder Then FrameRect(hdc, rct, hBrush) Else FillRect(hdc, rct, hBrush)
        DeleteObject(hBrush)

    End Sub

End Module
