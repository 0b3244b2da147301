Imports CrystalDecisions.CrystalReports.Engine
Imports jaldeTor
Imports norneNo

''' <summary>
''' This class shares the "db" collection's Database and its seeded partners, journals and
''' documents.
''' </summary>
<Collection("db")>
Public Class ReportTests

    Private ReadOnly mDatabase As Database

    Public Sub New(ByVal database As Database)
        mDatabase = database
    End Sub

    ''' <summary>
    ''' The helper builds and shows the report control for all of 2024 with author 1. TipJurnal 1
    ''' gives the sales versions and 2 the purchase versions. Pump processes pending messages before
    ''' the control is inspected.
    ''' </summary>
    Private Function Report(ByVal tipJurnal As Integer, ByRef host As Form) As lorsadex_Report_001
        Dim control As New lorsadex_Report_001()
        host = Show(control)
        control.ConnectionString = mDatabase.ConnectionString
        control.TipJurnal = tipJurnal
        control.IdAuthor = 1
        control.Dela = New Date(2024, 1, 1)
        control.PanaLa = New Date(2024, 12, 31)
        Pump()
        Return control
    End Function

    Private Shared Function Combo(ByVal control As lorsadex_Report_001, ByVal name As String) As lorsadex_ComboBox
        ' Child controls are read through private fields named "_" plus the designer name.
        Return CType(Field(control, "_" & name), lorsadex_ComboBox)
    End Function

    Private Shared Function Texts(ByVal combo As lorsadex_ComboBox) As String()
        Dim list As ListView = DropDownList(combo)
        ' Each row is flattened into its visible cells joined by "|", for example "Alba Trans
        ' SA|RO222".
        Return list.Items.Cast(Of ListViewItem).Select(Function(x) String.Join("|", x.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray()
    End Function

    Private Shared Function Text(ByVal section As Section, ByVal name As String) As String
        Return CType(section.ReportObjects(name), TextObject).Text
    End Function

    <Fact>
    Public Sub R1_IdAuthor_fills_the_versions_and_tax_types_and_the_period_sets_the_pickers()
        Dim host As Form = Nothing
        ' Setting IdAuthor and the period must fill the version and tax-type combos from the
        ' database and move both period pickers. The print-date picker must hold the current time,
        ' to within five minutes.
        Dim control As lorsadex_Report_001 = Report(1, host)
        Assert.Equal({"Jurnal vanzari JVN", "Jurnal vanzari normal"}, Texts(Combo(control, "cboVersiune")))
        Assert.Equal({"TVA 19%|4427 TVA colectata|19.00|1", "TVA 9%|4426 TVA deductibila|9.00|1"}, Texts(Combo(control, "cboTipTaxa")))
        Assert.Equal(New Date(2024, 1, 1), CType(Field(control, "_dtpDela"), DateTimePicker).Value)
        Assert.Equal(New Date(2024, 12, 31), CType(Field(control, "_dtpPanaLa"), DateTimePicker).Value)
        Assert.True((Now - CType(Field(control, "_dtpDataPrintarii"), DateTimePicker).Value).TotalMinutes < 5)
        host.Close()
    End Sub

    <Fact>
    Public Sub N4_a_typed_prefix_and_Enter_search_the_partners_and_a_Value_shows_its_name()
        Dim host As Form = Nothing
        Dim control As lorsadex_Report_001 = Report(1, host)
        Dim partner As lorsadex_ComboBox = Combo(control, "cboPartener")
        Dim text As TextBox = CType(Field(partner, "_txtSelectie"), TextBox)
        ' Typed text shows uppercase ("al" becomes "AL"). Enter searches partners by that prefix,
        ' ignoring case, opens the list sorted by name and selects the first match, Alba Trans SA
        ' (id 2).
        Type(text, "al")
        Assert.Equal("AL", partner.Text)
        Press(text, Keys.Enter)
        Assert.True(CType(Field(partner, "_xfrm"), Form).Visible)
        Assert.Equal({"Alba Trans SA|RO222", "Alfa Construct SRL|RO111"}, Texts(partner))
        Assert.Equal({"2", "k2", "Alba Trans SA"}, {CStr(partner.Value), partner.Key, partner.Text})

        ' Partner 3 is not among the search matches, yet setting its id still shows its name.
        partner.Value = 3
        Assert.Equal("Beta Market SRL", partner.Text)
        host.Close()
    End Sub

    <Fact>
    Public Sub R2_R3_a_sales_version_shows_its_report_with_captions_columns_and_rows()
        Dim host As Form = Nothing
        Dim control As lorsadex_Report_001 = Report(1, host)
        ' Version 1 must set strReportName to the normal sales report, and Search must then run
        ' without any message.
        Combo(control, "cboVersiune").Value = 1
        Assert.Equal("CR_REGISTRU_VANZARI_NORMAL", Field(control, "strReportName"))
        Dim messages As List(Of String) = Answering(Sub() CType(Field(control, "_cbutCautare"), Button).PerformClick())
        Assert.Empty(messages)

        Dim viewer As CrystalDecisions.Windows.Forms.CrystalReportViewer = CType(Field(control, "_CrystalReportViewer1"), CrystalDecisions.Windows.Forms.CrystalReportViewer)
        ' The viewer must hold the typed sales report. The checks cover its captions, the period
        ' in dd.MMM.yyyy (the end date with a leading space), the print stamp and the user line.
        Dim rpt As CR_REGISTRU_VANZARI_NORMAL = Assert.IsType(Of CR_REGISTRU_VANZARI_NORMAL)(viewer.ReportSource)
        Assert.Equal("Jurnal de vanzari", Text(rpt.Section2, "Text1"))
        Assert.Equal("Baza impozabila 19%", Text(rpt.Section2, "Text2"))
        Assert.Equal("01.Jan.2024", Text(rpt.Section13, "txtDela"))
        Assert.Equal(" 31.Dec.2024", Text(rpt.Section13, "txtPanaLa"))
        Assert.StartsWith("Printat :", Text(rpt.Section13, "txtData"))
        Assert.Equal("Utilizator : tester", Text(rpt.Section13, "txtUtilizator"))
        ' Report object positions are in twips. The three columns in Section8 sit 975 twips apart,
        ' and the lines in Section12 keep the same spacing from 5567, with the second line ending
        ' at 600.
        Assert.Equal({4592, 5567, 6542}, rpt.Section8.ReportObjects.Select(Function(x) x.Left).ToArray())
        Dim lines As LineObject() = rpt.Section12.ReportObjects.OfType(Of LineObject)().ToArray()
        Assert.Equal({0, 5567, 6542, 7517}, lines.Select(Function(x) x.Left).ToArray())
        Assert.Equal(600, lines(1).Bottom)
        ' The table must hold only the sales documents F001 and F002 for the period.
        Assert.Equal({"F001", "F002"}, rpt.Database.Tables(0).Rows.Cast(Of DataRowView)().Select(Function(x) CStr(x("NrDocument"))).ToArray())
        host.Close()
    End Sub

    <Fact>
    Public Sub R3_a_purchase_version_shows_its_report_and_no_version_gives_a_message()
        Dim host As Form = Nothing
        Dim control As lorsadex_Report_001 = Report(2, host)
        Dim search As Button = CType(Field(control, "_cbutCautare"), Button)
        Dim viewer As CrystalDecisions.Windows.Forms.CrystalReportViewer = CType(Field(control, "_CrystalReportViewer1"), CrystalDecisions.Windows.Forms.CrystalReportViewer)
        ' With no version chosen, Search gives one message and leaves the viewer without a report.
        Assert.Equal({"Selectati o varianta pentru jurnal !"}, Answering(Sub() search.PerformClick()))
        Assert.Null(viewer.ReportSource)

        ' Version 3 must give the purchase report, with its user line in Section9 and the single
        ' document C001.
        Combo(control, "cboVersiune").Value = 3
        Assert.Empty(Answering(Sub() search.PerformClick()))
        Dim rpt As CR_REGISTRU_CUMPARARI = Assert.IsType(Of CR_REGISTRU_CUMPARARI)(viewer.ReportSource)
        Assert.Equal("Jurnal de cumparari", Text(rpt.Section2, "Text1"))
        Assert.Equal("Utilizator : tester", Text(rpt.Section9, "txtUtilizator"))
        Assert.Equal({"C001"}, rpt.Database.Tables(0).Rows.Cast(Of DataRowView)().Select(Function(x) CStr(x("NrDocument"))).ToArray())
        host.Close()
    End Sub

    <Fact>
    Public Sub R4_Inchidere_raises_Unload()
        Dim host As Form = Nothing
        Dim control As lorsadex_Report_001 = Report(1, host)
        Dim unloaded As Boolean = False
        ' The Inchidere button's click must raise the control's Unload event.
        AddHandler control.Unload, Sub() unloaded = True
        CType(Field(control, "_cbutInchidere"), Button).PerformClick()
        Assert.True(unloaded)
        host.Close()
    End Sub

    <Fact>
    Public Sub R5_COM_host_surface()
        Dim control As New lorsadex_Report_001()
        Dim other As New TextBox()
        Dim host As Form = Show(control, other)
        ' Both colour properties take OLE colours. A plain RGB value sets BackColor directly,
        ' while the two values with the high bit set must map to the system colours checked below.
        control.BackgroundColor = Drawing.ColorTranslator.ToOle(Drawing.Color.Red)
        control.ForegroundColor = Drawing.ColorTranslator.ToOle(Drawing.Color.Blue)
        Assert.Equal(Drawing.Color.Red.ToArgb(), control.BackColor.ToArgb())
        Assert.Equal(Drawing.ColorTranslator.ToOle(Drawing.Color.Blue), control.ForegroundColor)
        control.BackgroundColor = &H8000000F
        control.ForegroundColor = &H80000008
        Assert.Equal(Drawing.SystemColors.Control, control.BackColor)
        Assert.Equal(Drawing.SystemColors.WindowText, control.ForeColor)

        ' Setting a background image must yield exactly this message and leave BackgroundImage
        ' unset.
        Assert.Equal({"Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead."},
                     Answering(Sub() control.BackgroundImage = New Drawing.Bitmap(4, 4)))
        Assert.Null(control.BackgroundImage)

        Dim events As New List(Of String)
        AddHandler control.Leave, Sub() events.Add("Leave")
        AddHandler control.Validated, Sub() events.Add("Validated")
        ' Moving focus from a child picker to the other TextBox must raise the control's own Leave
        ' and Validated events.
        CType(Field(control, "_dtpDela"), DateTimePicker).Focus()
        Pump()
        other.Focus()
        Pump()
        Assert.Contains("Leave", events)
        Assert.Contains("Validated", events)

        ' Register and Unregister are private shared methods, called through reflection. Register
        ' must create the Control subkey under the current user's CLSID key, written with the
        ' uppercased ClassId in braces, and Unregister must remove that whole key.
        Dim key As String = "Software\Classes\CLSID\{" & lorsadex_Report_001.ClassId.ToUpperInvariant() & "}"
        Dim register As Reflection.MethodInfo = GetType(lorsadex_Report_001).GetMethod("Register", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        register.Invoke(Nothing, {GetType(lorsadex_Report_001)})
        Assert.NotNull(Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key & "\Control"))
        GetType(lorsadex_Report_001).GetMethod("Unregister", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Invoke(Nothing, {GetType(lorsadex_Report_001)})
        Assert.Null(Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key))
        host.Close()
    End Sub

    <Fact>
    Public Sub R6_each_cached_report_creates_a_new_typed_report_laid_out_as_its_accessors_name()
        ' These are the six cached report classes checked below.
        Dim cached As CrystalDecisions.ReportSource.ICachedReport() = {New CachedCR_REGISTRU_VANZARI_NORMAL(), New CachedCR_REGISTRU_VANZARI_NORMAL_2010(), New CachedCR_REGISTRU_VANZARI_SPECIAL(),
                                                                     New CachedCR_REGISTRU_CUMPARARI_CONTINUARE(), New CachedCR_REGISTRU_CUMPARARI_NORMAL(), New CachedCR_REGISTRU_CUMPARARI_SPECIAL()}
        For Each source As CrystalDecisions.ReportSource.ICachedReport In cached
            ' Each CreateReport call must return a new report whose type name is the cached class
            ' name without "Cached" and which has 16 sections. Every Section-typed property must
            ' return the section that carries the property's own name.
            Dim first As ReportDocument = source.CreateReport()
            Assert.NotSame(first, source.CreateReport())
            Assert.Equal(source.GetType().Name, "Cached" & first.GetType().Name)
            Assert.Equal(16, first.ReportDefinition.Sections.Count)
            For Each accessor As Reflection.PropertyInfo In first.GetType().GetProperties().Where(Function(p) p.PropertyType Is GetType(Section))
                Assert.Equal(accessor.Name, CType(accessor.GetValue(first), Section).Name)
            Next
        Next
    End Sub

End Class
