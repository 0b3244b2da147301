' Hosts a Crystal Reports journal viewer inside a user control that COM clients can embed through
' the Interop Forms Toolkit, with click, double-click and unload events passed out to the host.
' The host sets ConnectionString and TipJurnal before IdAuthor, because the IdAuthor setter
' immediately fills the three combo boxes from those values. Picking a version in cboVersiune
' loads the report name into strReportName. The search button then runs a stored procedure through
' ADODB and creates the matching report class in the shared field rpt. It fills the header texts,
' optionally shifts the column layout, binds the recordset and shows the report in the viewer.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports ADODB
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.InteropFormTools
''' <summary>
''' The attribute ties the class, its default interface and its event interface to the three GUID
''' constants below, so COM clients find the control by them; changing a value gives it a new COM
''' identity.
''' </summary>
<ComClass(lorsadex_Report_001.ClassId, lorsadex_Report_001.InterfaceId, lorsadex_Report_001.EventsId)> _
Public Class lorsadex_Report_001 : Inherits System.Windows.Forms.UserControl
    Public Const ClassId As String = "e87885cd-d083-4e42-a15d-0c44e80d3203"
    Public Const InterfaceId As String = "a7f4ccb9-4566-4b7e-ab8d-f29c4aef5739"
    Public Const EventsId As String = "8b7d7ab7-a819-4686-bad1-f532c143558d"

    Public Delegate Sub ClickEventHandler()
    ''' <summary>
    ''' Click and DblClick carry no arguments, so a COM host learns only that the event happened,
    ''' not where or with which button.
    ''' </summary>
    Public Event Click As ClickEventHandler

    Public Delegate Sub DblClickEventHandler()
    Public Event DblClick As DblClickEventHandler

    Public Delegate Sub UnloadEventHandler()
    ''' <summary>
    ''' Raised only by the close button; the control never closes itself, so the host must handle
    ''' this event to remove it.
    ''' </summary>
    Public Event Unload As UnloadEventHandler

#Region " Windows Forms Designer generated code "

    ''' <summary>
    ''' Runs during COM registration of the assembly and hands the type to the toolkit's helper, as
    ''' does Unregister below for removal.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), _
     ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ' Call our helper function to take care of this nasty business. 
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never), _
     ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ' Call our helper function to take care of this nasty business. 
        ComRegistration.UnregisterControl(t)
    End Sub

#End Region


#Region " Event Handlers "

    ' Handles the Click event of the underlying UserControl and passes it 
    ' on to our caller. 
    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    ' Handles the DoubleClick event of the underlying UserControl and 
    ' passes it on to our caller. 
    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub

#End Region

#Region " Tweaks "
    '
    ' Some "tweaks" I found in the MSDN News Group for Interop Forms Toolkit. 

    ' Ensure that the visible state is stored in the underlying control. 
    ' (VB.NET appears to lose the property set sometimes without this) 
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property

    ' Ensure that the enabled state is stored in the underlying control. 
    ' (VB.NET appears to lose the property set sometimes without this) 
    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    ' Provide "Click-Through" events for all constituent controls. 
    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Each child control is wired as it is added, so leaving any child reaches
        ' ValidationHandler and can raise Leave and validation for the control as a whole.
        ActiveXControlHelpers.WireUpHandlers(e.Control, New System.EventHandler(AddressOf ValidationHandler))
    End Sub

#End Region

#Region " .NET Specific Properties "

    ''' <summary>
    ''' COM callers see colors as OLE integers; the helper converts both ways, so reading back a set
    ''' value returns the OLE form of the stored ForeColor.
    ''' </summary>
    Public Shadows Property ForegroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(Value)
        End Set
    End Property

    Public Shadows Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(Value)
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Nothing and the setter always stores Nothing; a non-null value
    ''' only triggers the message box first.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            If Not (Value Is Nothing) Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, " + _
                       "please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

#End Region
    ' Property for a user control 
    Dim m_IdAuthor As Integer
    Public Property IdAuthor() As Integer
        Get
            IdAuthor = m_IdAuthor
        End Get
        Set(ByVal value As Integer)
            m_IdAuthor = value
            ' Reloads all three combos on every set, reading strConnect and m_TipJurnal, so those
            ' must already hold their final values.
            INIT_CONTROLS()
        End Set
    End Property
    Dim m_Dela As Date
    ''' <summary>
    ''' The setter pushes the value into dtpDela, but the getter returns the stored field, so a date
    ''' the user changes in the picker is not reflected here; the search reads the picker itself.
    ''' </summary>
    Public Property Dela() As Date
        Get
            Return m_Dela
        End Get
        Set(ByVal value As Date)
            m_Dela = value
            dtpDela.Value = m_Dela
        End Set
    End Property

    Dim m_PanaLa As Date
    ''' <summary>
    ''' Same as Dela: set once into dtpPanaLa, while the search uses the picker's current value.
    ''' </summary>
    Public Property PanaLa() As Date
        Get
            Return m_PanaLa
        End Get
        Set(ByVal value As Date)
            m_PanaLa = value
            dtpPanaLa.Value = m_PanaLa
        End Set
    End Property

    Dim m_TipJurnal As Integer ' 1 = Vanzari , 2= Cumparari
    ''' <summary>
    ''' Setting this does not reload anything; it takes effect at the next INIT_CONTROLS and the
    ''' next search, which has branches only for 1 and 2.
    ''' </summary>
    Public Property TipJurnal() As Integer
        Get
            Return m_TipJurnal
        End Get
        Set(ByVal value As Integer)
            m_TipJurnal = value

        End Set
    End Property

    Dim strConnect As String
    ''' <summary>
    ''' FILL_HEADER_REPORT takes the text before the first ";" and strips "UID=" to show the user,
    ''' so "UID=u1;Database=d" prints "Utilizator : u1". The search adds the OLE DB provider prefix
    ''' itself, so this string must not contain one.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            ConnectionString = strConnect
        End Get
        Set(Value As String)
            strConnect = Value
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub
#Region " ActiveX Support "

    ' Handles the LostFocus event of the underlying UserControl and 
    ' auto-fires the Leave/Validating/Validated events if needed. 
    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        OnCreateControl()

        'Add any initialization after the InitializeComponent() call

    End Sub
    ' Tell Win32 that we actually support being activated, then call the base class implementation in UserControl 
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Standard Win32 message numbers; only WM_PARENTNOTIFY is checked together with its
        ' WParam, which here carries the mouse message a child received.
        Const WM_SETFOCUS As Integer = &H7
        Const WM_PARENTNOTIFY As Integer = &H210
        Const WM_DESTROY As Integer = &H2
        Const WM_LBUTTONDOWN As Integer = &H201
        Const WM_RBUTTONDOWN As Integer = &H204

        ' In general the user control infrastructure handles ActivateX events quite well, however it oes not raise the OnEnter method when using ActiveX. 
        ' So we need to do that ourselves. 
        If m.Msg = WM_SETFOCUS Then
            OnEnter(EventArgs.Empty)
        ElseIf m.Msg = WM_PARENTNOTIFY Then
            ' A click on a child control can arrive before focus does; OnEnter is raised only if
            ' focus is not already inside, so Enter is not raised twice.
            If m.WParam.ToInt32 = WM_LBUTTONDOWN OrElse m.WParam.ToInt32 = WM_RBUTTONDOWN Then
                If Not Me.ContainsFocus Then
                    OnEnter(EventArgs.Empty)
                End If
            End If
        ElseIf m.Msg = WM_DESTROY AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then
            ' Instead of relying on the destructor being executed at an indetermine time in the future 
            ' we will call disposed immediately as we know that this is ActiveX which relies on AddRef/Release(0) 
            Me.Dispose()
        End If
        ' The base handler runs after every branch, so the extra steps above add to normal message
        ' processing and never replace it.
        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' Checking ContainsFocus first means that moving focus between two children of this control
    ''' raises nothing; Leave and validation fire only when focus has left the control entirely.
    ''' </summary>
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Don't try to fire events if we are in a state of flux. 
        If ContainsFocus Then
            Return
        End If
        ' Call the OnLeave event. 
        OnLeave(e)
        ' Call validation if needed. 
        If Me.CausesValidation Then
            ' Call the OnValdating method. 
            Dim ev As New System.ComponentModel.CancelEventArgs
            OnValidating(ev)
            ' When validation is cancelled but no child is active, the Else branch still raises
            ' Validated.
            If ev.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                ' !!! VALIDATION FAILED !!! 
                Me.ActiveControl.Focus()
            Else
                ' !!! VALIDATION SUCCEEDED !!! 
                OnValidated(e)

            End If
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Written by cboVersiune_ValueChanged and read by the search to pick the report class; a name
    ''' that matches no branch makes the search end without showing anything.
    ''' </summary>
    Dim strReportName As String
    ''' <summary>
    ''' Held as Object so that FILL_HEADER_REPORT and Design_Report can reach sections and objects
    ''' by name, late bound, on whichever report class was created.
    ''' </summary>
    Dim rpt As Object

    ''' <summary>
    ''' Configures each combo with the connection and its query and then loads it; an exception
    ''' shows its message and leaves any combos after the failing one unconfigured.
    ''' </summary>
    Public Sub INIT_CONTROLS()
        Try

            cboVersiune.sSQLConexiune = strConnect
            ' The version list depends on m_TipJurnal, so a journal type set after IdAuthor is not
            ' reflected until IdAuthor is set again.
            cboVersiune.sSQLScript = "Select Versiune , Descriere from ProcTaxe_Versiuni (nolock) where TipJurnal = " & m_TipJurnal & "order by 2 "
            cboVersiune.INIT_CONTROLS()



            cboPartener.sSQLConexiune = strConnect
            cboPartener.Bound = True
            cboPartener.sBoundId = " IdPartener"
            cboPartener.sBoundText = " Nume as Partener , CodFiscal as [Cod fiscal]"
            cboPartener.sBoundWhere = " Visible =-1"
            cboPartener.Table_Bound = "ap_Parteneri "
            cboPartener.INIT_CONTROLS()

            cboTipTaxa.sSQLConexiune = strConnect
            ' The tax list is filtered by m_IdAuthor and sorted on its second column, the
            ' description.
            cboTipTaxa.sSQLScript = " Select     p1.IdProcTaxe   ," _
                                    & " p1.Description as Descriere   , a.AccountNr + ' ' +  a.Description as Cont , p1.Taxa as [Procent T.V.A.]  , p1.Type as Tip  " _
                                    & " from   ProcTaxe p1  (nolock) " _
                                    & "  inner join Account a (nolock) on p1.IdAccountCC = a.IdAccount " _
                                    & " where IdAuthor = " & m_IdAuthor & " order by 2 "
            cboTipTaxa.INIT_CONTROLS()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Requires a chosen version, runs the journal procedure for TipJurnal 1 or 2, creates the
    ''' report class that strReportName names, then fills, lays out, binds and displays it.
    ''' </summary>
    Private Sub cbutCautare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbutCautare.Click
        Dim rst As Recordset = New Recordset
        Dim cn As Connection = Nothing
        ' Both stay 0 for report classes whose branch sets no values, which makes the
        ' Design_Report call below be skipped.
        Dim lLeft, lStep As Long

        Try

            ' A Value of 0 means no version is chosen; the search stops before any connection is
            ' opened.
            If cboVersiune.Value = 0 Then
                MsgBox("Selectati o varianta pentru jurnal !", MsgBoxStyle.Information)
                Exit Sub
            End If

            cn = New Connection
            ' ADODB needs the provider named in the string, so it is prefixed to the stored
            ' connection string.
            cn.Open("Provider=SQLOLEDB;" & strConnect)
            If m_TipJurnal = 1 Then
                ' The escaped slashes in the format give literal "/" whatever the culture's date
                ' separator, so the dates always go in month-first with slashes.
                rst = cn.Execute("exec [FIN_JURNAL_VANZARI_VERSIUNI] " & m_IdAuthor & " , '" & Format(dtpDela.Value, "MM\/dd\/yyyy") _
                                                  & "' , '" & Format(dtpPanaLa.Value, "MM\/dd\/yyyy") _
                                                  & "' , " & cboPartener.Value & "  , " & cboTipTaxa.Value _
                                                  & " ," _
                                                  & " 6, 17," & cboVersiune.Value)
                If strReportName = "CR_REPORT_JVN" Then
                    rpt = New CR_REPORT_JVN
                ElseIf strReportName = "CR_REGISTRU_VANZARI_NORMAL" Then
                    ' Worked example for this report: fields in a laid-out section land at 4592,
                    ' 5567, 6542 and so on, each 975 units right of the last.
                    lLeft = 4592
                    lStep = 975
                    rpt = New CR_REGISTRU_VANZARI_NORMAL
                ElseIf strReportName = "CR_REGISTRU_VANZARI_NORMAL_2010" Then
                    lLeft = 4592
                    lStep = 900
                    rpt = New CR_REGISTRU_VANZARI_NORMAL_2010
                ElseIf strReportName = "CR_REGISTRU_VANZARI_SPECIAL" Then
                    lLeft = 5000
                    lStep = 1614
                    rpt = New CR_REGISTRU_VANZARI_SPECIAL
                Else
                    ' An unknown report name leaves the viewer showing the previous report; the
                    ' Finally block still closes the connection.
                    Exit Sub
                End If
            ElseIf m_TipJurnal = 2 Then
                rst = cn.Execute("exec [FIN_JURNAL_CUMPARARI_VERSIUNI] " & m_IdAuthor & " , '" & Format(dtpDela.Value, "MM\/dd\/yyyy") _
                                                  & "' , '" & Format(dtpPanaLa.Value, "MM\/dd\/yyyy") _
                                                  & "' , " & cboPartener.Value & "  , " & cboTipTaxa.Value _
                                                  & " ," _
                                                  & " 6, 17," & cboVersiune.Value)
                If strReportName = "CR_REGISTRU_CUMPARARI" Then
                    rpt = New CR_REGISTRU_CUMPARARI
                ElseIf strReportName = "CR_REGISTRU_CUMPARARI_CONTINUARE" Then
                    rpt = New CR_REGISTRU_CUMPARARI_CONTINUARE
                ElseIf strReportName = "CR_REGISTRU_CUMPARARI_NORMAL" Then
                    lLeft = 4592
                    lStep = 780
                    rpt = New CR_REGISTRU_CUMPARARI_NORMAL
                ElseIf strReportName = "CR_REGISTRU_CUMPARARI_SPECIAL" Then
                    lLeft = 4592
                    lStep = 1153
                    rpt = New CR_REGISTRU_CUMPARARI_SPECIAL
                Else
                    Exit Sub
                End If
            End If

            ' Needs rpt already created by the branches above and cboVersiune still holding the
            ' chosen version, because it reads header texts for that version.
            FILL_HEADER_REPORT()
            If lLeft <> 0 Or lStep <> 0 Then
                ' Reports with both left at zero keep the layout they were designed with.
                Me.Design_Report(lStep, lLeft)
            End If

            ' The recordset from the procedure feeds the report's first table.
            rpt.Database.Tables(0).SetDataSource(rst)
            ' The report shown so far is released before the new one takes its place.
            If Not CrystalReportViewer1.ReportSource Is Nothing Then CrystalReportViewer1.ReportSource.Dispose()
            CrystalReportViewer1.ReportSource = rpt

            CrystalReportViewer1.Zoom(1)
            rpt.Refresh()
            ' Drops only this local reference; the report keeps its data source.
            rst = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Closed here on every path, also after a report name that matches no branch or a
            ' failure.
            If Not cn Is Nothing Then cn.Close()
        End Try
    End Sub

    Private Sub cbutInchidere_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbutInchidere.Click
        RaiseEvent Unload()
    End Sub

    ''' <summary>
    ''' From the On Error Resume Next onward every failing statement is skipped, so a missing
    ''' section, object, row or connection leaves the rest of the header being filled as far as it
    ''' can.
    ''' </summary>
    Private Sub FILL_HEADER_REPORT()
        Dim cmd As SqlClient.SqlCommand
        Dim rst As SqlClient.SqlDataReader
        Dim cn As SqlClient.SqlConnection
        Dim lzText As TextObject
        Dim str() As String

        ' Each detail row of the chosen version names a text object in Section2 (FieldName) and
        ' the caption to give it (FieldText).
        cmd = New SqlClient.SqlCommand("Select *  from ProcTaxe_Versiuni_Detalii (nolock)  where Versiune = " & cboVersiune.Value)
        On Error Resume Next
        cn = New SqlClient.SqlConnection(strConnect)
        cn.Open()
        cmd.Connection = cn
        rst = cmd.ExecuteReader
        If Not rst Is Nothing Then
            While rst.Read
                ' Cleared first, so a name missing from Section2 changes no other object's caption.
                lzText = Nothing
                lzText = rpt.Section2.ReportObjects(rst("FieldName"))
                lzText.Text = CType(rst("FieldText"), String)
            End While
        End If

        lzText = Nothing
        ' Section13 is tried first and Section9 used when the object is not found there, so the
        ' same routine serves report classes that place these fields in either section.
        lzText = rpt.Section13.ReportObjects("txtDela")
        If lzText Is Nothing Then
            lzText = rpt.Section9.ReportObjects("txtDela")
        End If
        ' The format gives day, the culture's abbreviated month name and year, separated by
        ' literal dots.
        lzText.Text = Format(dtpDela.Value, "dd.MMM.yyyy")
        lzText.ObjectFormat.HorizontalAlignment = CrystalDecisions.Shared.Alignment.HorizontalCenterAlign
        lzText = Nothing
        lzText = rpt.Section13.ReportObjects("txtPanaLa")
        If lzText Is Nothing Then
            lzText = rpt.Section9.ReportObjects("txtPanaLa")
        End If
        lzText.Text = " " & Format(dtpPanaLa.Value, "dd.MMM.yyyy")
        lzText.ObjectFormat.HorizontalAlignment = CrystalDecisions.Shared.Alignment.HorizontalCenterAlign
        lzText = Nothing
        lzText = rpt.Section13.ReportObjects("txtData")
        If lzText Is Nothing Then
            lzText = rpt.Section9.ReportObjects("txtData")
        End If
        ' The print date comes from dtpDataPrintarii, set to the current time on Load but editable
        ' by the user before searching.
        lzText.Text = "Printat :" & Format(dtpDataPrintarii.Value, "dd.MMM.yyyy")
        lzText.ObjectFormat.HorizontalAlignment = CrystalDecisions.Shared.Alignment.LeftAlign
        Dim strDelimiter() As String = {";"}

        lzText = Nothing
        lzText = rpt.Section13.ReportObjects("txtUtilizator")
        If lzText Is Nothing Then
            lzText = rpt.Section9.ReportObjects("txtUtilizator")
        End If
        str = strConnect.Split(strDelimiter, System.StringSplitOptions.None)

        ' Only the first segment of the connection string is used, with any "UID=" text removed.
        lzText.Text = "Utilizator : " & Replace(str(0), "UID=", "")
        lzText.ObjectFormat.HorizontalAlignment = CrystalDecisions.Shared.Alignment.HorizontalCenterAlign


        ' The reader and connection are closed only at the end, after all text objects are set.
        rst.Close()
        rst = Nothing

        cn.Close()
        cn = Nothing
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Loads the report name stored for the newly chosen version. isnull turns a NULL column into
    ''' an empty string, so the cast cannot fail on it; with no matching row strReportName keeps its
    ''' earlier value, and with several rows the last one wins.
    ''' </summary>
    Private Sub cboVersiune_ValueChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cboVersiune.ValueChanged
        Dim cmd As SqlClient.SqlCommand
        Dim rst As SqlClient.SqlDataReader
        Dim cn As SqlClient.SqlConnection

        cmd = New SqlClient.SqlCommand("Select isnull(ReportName,'') as ReportName  from ProcTaxe_Versiuni (nolock) where Versiune = " & cboVersiune.Value)
        cn = New SqlClient.SqlConnection(strConnect)
        cn.Open()
        cmd.Connection = cn
        rst = cmd.ExecuteReader
        If Not rst Is Nothing Then
            While rst.Read
                strReportName = CType(rst(0), String)
            End While
        End If


        rst.Close()
        rst = Nothing

        cn.Close()
        cn = Nothing
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Walks every section of rpt and repositions objects in those named Section8, Section10,
    ''' Section12 and Section4. In each, matching field objects take positions mLeft + mStep × n in
    ''' collection order, n counting from 0; the collection order therefore decides which column
    ''' each field lands in.
    ''' </summary>
    Public Sub Design_Report(ByVal mStep As Long, ByVal mLeft As Long)
        Dim slnObj As LineObject
        Dim rpo As ReportObjects
        Dim scs As Sections ' Report Sections
        Dim sc, ro As Object

        Dim lngS, lngNr, lngTop, lngBottom As Long
        scs = rpt.ReportDefinition.Sections
        For Each sc In scs
            ' Only fields whose names start with "ss" move here; for example, with mLeft 4592 and
            ' mStep 780 the first three go to 4592, 5372 and 6152.
            If sc.Name = "Section8" Then ' STRUCTURA JURNAL Dispersat
                lngS = 1
                lngNr = 0
                rpo = sc.ReportObjects
                For Each ro In rpo
                    If ro.Kind = ReportObjectKind.FieldObject Then
                        If Mid(ro.Name, 1, 2) = "ss" Then
                            ro.Left = mLeft + mStep * lngNr
                            lngNr = lngNr + 1
                        End If
                    End If
                Next
            End If
            If sc.Name = "Section10" Then ' STRUCTURA JURNAL Vanzari normal
                lngS = 1
                lngNr = 0
                rpo = sc.ReportObjects
                For Each ro In rpo
                    If ro.Kind = ReportObjectKind.FieldObject Then
                        If Mid(ro.Name, 1, 3) = "sss" Then
                            ro.Left = mLeft + mStep * lngNr
                            lngNr = lngNr + 1
                        End If
                    End If
                Next
            End If
            If sc.Name = "Section12" Then 'Antetul
                lngS = 1
                lngNr = 0
                rpo = sc.ReportObjects
                For Each ro In rpo
                    If ro.Kind = ReportObjectKind.FieldObject Then
                        ' A one-letter prefix here also matches names starting with "ss", "sss" or
                        ' "st".
                        If Mid(ro.Name, 1, 1) = "s" Then
                            ro.Left = mLeft + mStep * lngNr
                            lngNr = lngNr + 1
                        End If
                    End If
                    ' Every line in this section turns red, but only lines whose number is 610 or
                    ' above are moved.
                    If ro.Kind = ReportObjectKind.LineObject Then
                        slnObj = CType(ro, LineObject)
                        slnObj.LineColor = Color.Red
                        ' The text from the fifth character on is read as a number, so "Line610"
                        ' gives 610; a name whose remainder is not numeric throws, which the
                        ' search's Catch reports.
                        If CLng(Mid(slnObj.Name, 5)) >= 610 Then
                            lngTop = slnObj.Top
                            lngBottom = slnObj.Bottom
                            ' The line's original top and bottom are saved and written back after
                            ' the horizontal move, so its vertical extent is kept.
                            slnObj.Top = 0
                            slnObj.Bottom = 0

                            ' Equal Left and Right make a vertical line. Line k (from 1) lands at
                            ' mLeft + mStep × k, which is where field k lands, so the lines fall
                            ' at the positions of the second and later fields: 5372, 6152 and so
                            ' on in the example above.
                            slnObj.Right = mLeft + mStep * lngS
                            slnObj.Left = mLeft + mStep * lngS
                            slnObj.Top = lngTop
                            slnObj.Bottom = lngBottom
                            slnObj.LineStyle = LineStyle.SingleLine
                            lngS = lngS + 1
                        End If

                    End If
                Next
            End If

            If sc.Name = "Section4" Then ' STRUCTURA JURNAL SECTIUNEA SPECIALA VANZARI
                lngS = 1
                lngNr = 0
                rpo = sc.ReportObjects
                For Each ro In rpo
                    If ro.Kind = ReportObjectKind.FieldObject Then
                        If Mid(ro.Name, 1, 2) = "st" Then
                            ro.Left = mLeft + mStep * lngNr
                            lngNr = lngNr + 1
                        End If
                    End If
                Next
            End If
        Next sc


    End Sub



    Private Sub lorsadex_Report_001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        ' Errors are ignored here, so a failure to set the print date does not stop the control
        ' from loading.
        dtpDataPrintarii.Value = Now()

    End Sub

    Private Sub cboVersiune_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboVersiune.Load

    End Sub

End Class
