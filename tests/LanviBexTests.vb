Imports lanviBex

Public Class LanviBexTests

    Private Shared Function Box(ByVal number As NumBox) As TextBox
        ' The NumBox's inner text box is reached through its private field _T1.
        Return CType(Field(number, "_T1"), TextBox)
    End Function

    <Fact>
    Public Sub L1_NumBox_formats_the_value_and_groups_typed_digits_keeping_the_caret()
        Dim number As New NumBox() With {.NoDecimalDigits = 2}
        ' A spare TextBox is shown before the NumBox, so the Tab at the start of the keystrokes
        ' below moves focus into the NumBox.
        Dim host As Form = Show(New TextBox(), number)
        number.Value = 1234.5
        Assert.Equal("1,234.50", number.TextValue)
        Dim changes As Integer = 0
        AddHandler number.Change, Sub(s, e) changes += 1

        ' After 12345 the text is regrouped as "12,345.00". The caret stays just after the last
        ' typed digit: six characters in, counting the comma.
        Keyboard("Tab 1 2 3 4 5")
        Assert.Equal("12,345.00", number.TextValue)
        Assert.Equal(6, number.SelStart)
        Assert.Equal(12345, number.Value)
        Assert.True(changes > 0)
        ' Home then Right puts the caret after the "1", and 987 is inserted there: 1 + 987 + 2345
        ' reads 19,872,345.00.
        Keyboard("Home Right 9 8 7")
        Assert.Equal("19,872,345.00", number.TextValue)

        ' Alignment maps onto the inner box's TextAlign, with TopLeft giving Left, and the value
        ' set reads back unchanged.
        number.Alignment = Drawing.ContentAlignment.TopLeft
        Assert.Equal(HorizontalAlignment.Left, Box(number).TextAlign)
        number.Alignment = Drawing.ContentAlignment.TopRight
        Assert.Equal(Drawing.ContentAlignment.TopRight, number.Alignment)
        host.Close()
    End Sub

    <Fact>
    Public Sub L1_NumBox_refuses_letters_and_a_second_separator_and_leaves_an_empty_box_as_0()
        Dim number As New NumBox() With {.NoDecimalDigits = 2}
        Dim host As Form = Show(number)
        Box(number).Focus()
        Pump()
        ' The letter is refused, so "12a" leaves 12.00, and ".5" goes into the decimals. Typing a
        ' second "." must not create a second separator: the expected text becomes 125.00.
        Type(Box(number), "12a")
        Assert.Equal("12.00", number.TextValue)
        Type(Box(number), ".5")
        Assert.Equal("12.50", number.TextValue)
        Type(Box(number), ".")
        Assert.Equal("125.00", number.TextValue)
        Keyboard("Home minus Right Right Right Delete")
        Assert.Equal("-125.00", number.TextValue)

        Box(number).Text = ""
        ' Leaving an empty box writes 0 with the configured two decimals.
        Raise(Box(number), "OnLeave", EventArgs.Empty)
        Assert.Equal("0.00", number.TextValue)
        host.Close()
    End Sub

    <Fact>
    Public Sub L1_NumBox_outside_its_limits_shows_a_message_and_keeps_the_focus()
        ' For 5 and for 500 validation yields exactly one message, naming the value and the broken
        ' limit, both with two decimals. It also sets Cancel, which keeps the focus in the box.
        Dim number As New NumBox() With {.NoDecimalDigits = 2, .ValueMin = 10, .ValueMax = 100}
        Dim host As Form = Show(number)
        Box(number).Focus()
        Pump()
        For Each item In {Tuple.Create(5.0, "Numarul introdus (5.00) este prea mic!" & vbLf & vbLf & "MINIMUL ADMIS: 10.00"),
                          Tuple.Create(500.0, "Numarul introdus (500.00) este prea mare!" & vbLf & vbLf & "MAXIMUL ADMIS: 100.00")}
            number.Value = item.Item1
            Dim validating As New ComponentModel.CancelEventArgs()
            Assert.Equal({item.Item2}, Answering(Sub() Raise(Box(number), "OnValidating", validating)))
            Assert.True(validating.Cancel)
        Next
        ' 50 lies inside 10..100, so there is no message and Cancel stays False.
        number.Value = 50
        Dim valid As New ComponentModel.CancelEventArgs()
        Assert.Empty(Answering(Sub() Raise(Box(number), "OnValidating", valid)))
        Assert.False(valid.Cancel)
        host.Dispose()

        ' Where the decimal separator is a comma, the fraction still counts against the maximum.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' The current culture is saved first, and the Finally restores it so later tests keep
        ' their own separators.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ro-RO")
        Try
            Dim comma As New NumBox() With {.NoDecimalDigits = 2, .ValueMax = 100}
            host = Show(comma)
            Box(comma).Focus()
            Pump()
            ' 100.5 exceeds the maximum only by its fraction, and under ro-RO the message prints
            ' it as "100,50".
            comma.Value = 100.5
            Assert.Equal({"Numarul introdus (100,50) este prea mare!" & vbLf & vbLf & "MAXIMUL ADMIS: 100,00"}, Answering(Sub() Raise(Box(comma), "OnValidating", New ComponentModel.CancelEventArgs())))
            host.Dispose()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub L2_Numerical_Box_takes_digits_one_separator_and_a_leading_minus_and_formats_on_leave()
        Dim number As New lorsadex_Numerical_Box() With {.NoDecimalDigits = 2}
        Dim host As Form = Show(number)
        number.Text = ""
        number.Focus()
        Pump()
        ' In "-1a2,.3.4-" the letter and the comma are dropped, only the first "." is kept, and
        ' only the leading minus survives, which gives -12.34.
        Type(number, "-1a2,.3.4-")
        Assert.Equal("-12.34", number.Text)
        Assert.Equal(-12.34, number.Value)
        Assert.Equal(-12.34D, number.DecimalValue)
        Raise(number, "OnLeave", EventArgs.Empty)
        Assert.Equal("-12.34", number.Text)
        ' A lone "-" does not parse, so Value keeps the last number, -12.34.
        number.Text = "-"
        Assert.Equal(-12.34, number.Value)

        number.Text = "1234"
        ' Leaving formats the number with grouping and two decimals, and text that is not a number
        ' becomes "0.00".
        Raise(number, "OnLeave", EventArgs.Empty)
        Assert.Equal("1,234.00", number.Text)
        Assert.Equal(1234, number.IntValue)
        number.Text = "abc"
        Raise(number, "OnLeave", EventArgs.Empty)
        Assert.Equal("0.00", number.Text)

        number.Text = ""
        ' A space is refused unless AllowSpace is True.
        Type(number, "1 2")
        Assert.Equal("12", number.Text)
        number.AllowSpace = True
        number.Text = ""
        Type(number, "1 2")
        Assert.Equal("1 2", number.Text)
        host.Close()
    End Sub

End Class
