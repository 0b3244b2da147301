Imports norneNo

''' <summary>
''' No database collection is used here: every item is added by hand through Add.
''' </summary>
Public Class ComboTests

    ''' <summary>
    ''' The items go in out of key order (5, 7, 6), and the tests rely on the list keeping that
    ''' insertion order. The host is ByRef so the caller can close the form.
    ''' </summary>
    Private Shared Function Combo(ByRef host As Form) As lorsadex_ComboBox
        Dim box As New lorsadex_ComboBox()
        host = Show(box)
        box.Add(Key:="k5", Text:="Cinci", Tag:=5)
        box.Add(Key:="k7", Text:="Sapte", Tag:=7)
        box.Add(Key:="k6", Text:="Sase", Tag:=6)
        Return box
    End Function

    Private Shared Function Arrow(ByVal box As lorsadex_ComboBox) As PictureBox
        ' The arrow is reached through its private field name, so renaming that field breaks these
        ' tests.
        Return CType(Field(box, "_Picture2"), PictureBox)
    End Function

    Private Shared Function Texts(ByVal box As lorsadex_ComboBox) As String()
        Return DropDownList(box).Items.Cast(Of ListViewItem).Select(Function(x) x.Text).ToArray()
    End Function

    <Fact>
    Public Sub N1_the_arrow_opens_the_list_below_the_control_and_a_pick_sets_the_value()
        Dim host As Form = Nothing
        Dim box As lorsadex_ComboBox = Combo(host)
        Dim changes As Integer = 0
        AddHandler box.ValueChanged, Sub(s, e) changes += 1
        Assert.NotNull(Arrow(box).Image)

        ' A mouse move and a message pump come before the arrow click, as they would with a real
        ' pointer.
        Raise(box, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
        Pump()
        Raise(Arrow(box), "OnClick", EventArgs.Empty)
        Dim dropDown As Form = CType(Field(box, "_xfrm"), Form)
        Assert.True(dropDown.Visible)
        Dim corner As Drawing.Point = box.PointToScreen(Drawing.Point.Empty)
        ' The drop-down form must sit at the box's left edge, within 2 pixels, and 18 to 23 pixels
        ' below its top, just under the box.
        Assert.InRange(dropDown.Left, corner.X - 2, corner.X + 2)
        Assert.InRange(dropDown.Top, corner.Y + 18, corner.Y + 23)

        ' Items(1) is Sapte (Tag 7) because items stay in the order they were added.
        ' Double-clicking the focused, selected item commits it, hides the list and raises
        ' ValueChanged.
        Dim item As ListViewItem = DropDownList(box).Items(1)
        item.Focused = True
        item.Selected = True
        Raise(DropDownList(box), "OnDoubleClick", EventArgs.Empty)
        Pump()
        Assert.False(dropDown.Visible)
        Assert.Equal(7, box.Value)
        Assert.Equal("k7", box.Key)
        Assert.Equal("Sapte", box.Text)
        Assert.True(changes > 0)
        host.Close()
    End Sub

    <Fact>
    Public Sub N1_Enter_Escape_and_Tab_close_the_list_and_give_the_box_the_keys_and_Clear_empties_it()
        Dim host As Form = Nothing
        Dim box As lorsadex_ComboBox = Combo(host)
        Dim text As TextBox = CType(Field(box, "_txtSelectie"), TextBox)
        Dim dropDown As Form = CType(Field(box, "_xfrm"), Form)
        ' Each of these keys, sent while the list is open, must close it and give the focus back
        ' to the text box.
        For Each key As String In {"Return", "Tab", "Escape"}
            Click(Arrow(box))
            Assert.True(dropDown.Visible)
            Keyboard(key)
            Assert.False(dropDown.Visible)
            Assert.True(text.Focused)
        Next
        For Each key As Keys In {Keys.Tab, Keys.Escape}
            ' Prepare_DropDown(0, True) opens the list without the arrow. Tab or Escape pressed on
            ' the text box must close it too.
            box.Prepare_DropDown(0, True)
            Assert.True(dropDown.Visible)
            Press(text, key)
            Assert.False(dropDown.Visible)
        Next

        box.Value = 6
        ' Clear must empty the items and reset Value to 0 and Text to "".
        box.Clear()
        Assert.Equal(0, box.ItemsCount)
        Assert.Equal(0, box.Value)
        Assert.Equal("", box.Text)
        host.Close()
    End Sub

    <Fact>
    Public Sub N1_a_header_click_sorts_the_list_and_a_second_click_reverses_it()
        Dim host As Form = Nothing
        Dim box As lorsadex_ComboBox = Combo(host)
        ' The point (30, 5) lies in the header row of the first visible column, so each click
        ' there hits that column's header.
        Dim header As New Drawing.Point(30, 5)
        Click(Arrow(box))
        Click(DropDownList(box), header)
        ' The first click sorts ascending by text, so Sapte comes before Sase ('p' before 's').
        ' The second click reverses that order.
        Assert.Equal({"Cinci", "Sapte", "Sase"}, Texts(box))
        Click(DropDownList(box), header)
        Assert.Equal({"Sase", "Sapte", "Cinci"}, Texts(box))
        Keyboard("Escape")

        ' The texts of this second box are formatted amounts. Sorting must compare them as
        ' numbers, since text order would put "1,234.50" before "87.25".
        Dim amounts As New lorsadex_ComboBox()
        host.Controls.Add(amounts)
        amounts.Top = box.Bottom + 10
        For Each amount As String In {"1,234.50", "999.00", "87.25", "12,000.00"}
            amounts.Add(Key:="k" & amount, Text:=amount, Tag:=CInt(CDbl(amount)))
        Next
        Click(Arrow(amounts))
        Click(DropDownList(amounts), header)
        Assert.Equal({"87.25", "999.00", "1,234.50", "12,000.00"}, Texts(amounts))
        host.Close()
    End Sub

    <Fact>
    Public Sub N2_Up_and_Down_step_from_the_picked_item_and_stop_at_the_ends()
        Dim host As Form = Nothing
        Dim box As lorsadex_ComboBox = Combo(host)
        Dim text As TextBox = CType(Field(box, "_txtSelectie"), TextBox)
        box.Prepare_DropDown(0, True)
        ' Selecting Items(1) in the open list sets Value to 7 by itself, without a double-click.
        Dim item As ListViewItem = DropDownList(box).Items(1)
        item.Focused = True
        item.Selected = True
        Assert.Equal(7, box.Value)

        ' Down from Sapte (7) reaches Sase (6), the last item, and a second Down stays there. Up
        ' then walks back through 7 to 5 and stops at Cinci.
        Press(text, Keys.Down)
        Assert.Equal(6, box.Value)
        Assert.Equal("Sase", box.Text)
        Press(text, Keys.Down)
        Assert.Equal(6, box.Value)
        Press(text, Keys.Up)
        Assert.Equal(7, box.Value)
        Press(text, Keys.Up)
        Press(text, Keys.Up)
        Assert.Equal(5, box.Value)
        Assert.Equal("Cinci", box.Text)

        ' A Value set in code is also the starting point for Down, both before and after the list
        ' has been opened and closed with Escape.
        box.Value = 7
        Press(text, Keys.Down)
        Assert.Equal(6, box.Value)
        box.Value = 7
        Click(Arrow(box))
        Keyboard("Escape")
        Press(text, Keys.Down)
        Assert.Equal(6, box.Value)

        box.Value = 7
        Click(Arrow(box))
        ' Down while the list is open moves the selection and updates Value, Key and Text
        ' together.
        Keyboard("Down")
        Assert.Equal({"6", "k6", "Sase"}, {CStr(box.Value), box.Key, box.Text})

        Dim reported As Long = -1
        AddHandler box.ValueChanged, Sub(s, e) reported = box.Value
        ' 99 matches no Tag, so the box falls back to 0, and ValueChanged sees 0 rather than 99.
        box.Value = 99
        Assert.Equal(0, reported)
        Assert.Equal(0, box.Value)
        host.Close()
    End Sub

    <Fact>
    Public Sub N2_typed_letters_select_by_prefix_Backspace_shortens_it_and_Delete_clears_the_value()
        Dim host As Form = Nothing
        Dim box As lorsadex_ComboBox = Combo(host)
        Dim text As TextBox = CType(Field(box, "_txtSelectie"), TextBox)
        ' Doisprezece is added fourth, after Sase, so it is what Down reaches from Sase.
        box.Add(Key:="k12", Text:="Doisprezece", Tag:=12)
        Dim changes As Integer = 0
        AddHandler box.ValueChanged, Sub(s, e) changes += 1
        ' Typed letters match by prefix, ignoring case, in list order. "SAS" picks Sase (6).
        ' Backspace leaves "SA", whose first match is Sapte (7).
        Type(text, "SAS")
        Assert.Equal(6, box.Value)
        Assert.Equal("Sase", box.Text)
        Press(text, Keys.Back)
        Assert.Equal(7, box.Value)
        Assert.Equal("Sapte", box.Text)
        ' Typing "S" again restores "SAS", so Sase is picked. Opening the list must show exactly
        ' that row selected, and Down moves on to Doisprezece.
        Type(text, "S")
        Click(Arrow(box))
        Assert.Equal(6, box.Value)
        Assert.Equal("Sase", box.Text)
        Assert.Equal(1, DropDownList(box).SelectedItems.Count)
        Keyboard("Down")
        Assert.Equal("Doisprezece", box.Text)
        Keyboard("Escape")

        ' Delete on a typed match before the list's first show, then the list opened.
        box = Combo(host)
        text = CType(Field(box, "_txtSelectie"), TextBox)
        AddHandler box.ValueChanged, Sub(s, e) changes += 1
        ' "S" alone matches Sapte first, since it comes before Sase in list order.
        Type(text, "S")
        Assert.Equal(7, box.Value)
        changes = 0
        ' Delete clears Value and Text and raises ValueChanged. Opening the list afterwards must
        ' not bring back the old match or select any row.
        Press(text, Keys.Delete)
        Assert.Equal(0, box.Value)
        Assert.Equal("", box.Text)
        Assert.True(changes > 0)
        Click(Arrow(box))
        Assert.Equal(0, box.Value)
        Assert.Equal("", box.Text)
        Assert.Equal(0, DropDownList(box).SelectedItems.Count)
        Keyboard("Escape")
        Assert.Equal(0, box.Value)
        host.Close()
    End Sub

    <Fact>
    Public Sub N5_the_date_view_shows_the_date_and_takes_typed_dates_on_leaving_and_on_the_timer()
        ' ViewType 1 is the date view, where Text shows ValueDate as dd.MMM.yyyy. For example, 5
        ' March 2024 shows as "05.Mar.2024".
        Dim box As New lorsadex_ComboBox() With {.ViewType = 1}
        Dim host As Form = Show(box)
        Dim text As TextBox = CType(Field(box, "_txtSelectie"), TextBox)
        box.ValueDate = New Date(2024, 3, 5)
        Assert.Equal("05.Mar.2024", box.Text)

        ' Typed text is parsed when the text box is left and also on the focus timer's tick. Text
        ' that does not parse keeps the last date and restores its text.
        text.Text = "10.Apr.2024"
        Raise(text, "OnLeave", EventArgs.Empty)
        Assert.Equal(New Date(2024, 4, 10), box.ValueDate)
        Assert.Equal("10.Apr.2024", box.Text)

        text.Text = "12/25/2024"
        Raise(CType(Field(box, "_tmrFocusT"), Timer), "OnTick", EventArgs.Empty)
        Assert.Equal(New Date(2024, 12, 25), box.ValueDate)
        Assert.Equal("25.Dec.2024", box.Text)

        text.Text = "nu e data"
        Raise(text, "OnLeave", EventArgs.Empty)
        Assert.Equal(New Date(2024, 12, 25), box.ValueDate)
        Assert.Equal("25.Dec.2024", box.Text)
        host.Close()
    End Sub

End Class
