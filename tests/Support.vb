Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The SQL Server stand-in, started once with the database script and the sample rows.</summary>
Public Class Database
    Implements IDisposable

    Public Shared ReadOnly Root As String = FindRoot()
    Private ReadOnly mServer As Process
    Public ReadOnly ConnectionString As String

    Public Sub New()
        Me.New(IO.Path.Combine(Root, "database", "erp.sql"), IO.Path.Combine(Root, "example", "data.sql"))
    End Sub

    Friend Sub New(ByVal ParamArray scripts() As String)
        Dim arguments As String = """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServerStandIn.exe") & """ 0"
        For Each script As String In scripts
            arguments &= " """ & script & """"
        Next
        mServer = Process.Start(New ProcessStartInfo("mono", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim port As String = mServer.StandardOutput.ReadLine().Split(":"c)(1)
        ConnectionString = "UID=tester;PWD=secret;Data Source=127.0.0.1," & port & ";Initial Catalog=erp"
    End Sub

    Private Shared Function FindRoot() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        While Not IO.File.Exists(IO.Path.Combine(folder, "database", "erp.sql"))
            folder = IO.Path.GetDirectoryName(folder.TrimEnd(IO.Path.DirectorySeparatorChar))
        End While
        Return folder
    End Function

    ''' <summary>The first column of the first row; a detail id given binds to @IdDet.</summary>
    Public Function Scalar(ByVal sql As String, Optional ByVal idDet As Long = 0) As Object
        Using connection As New SqlClient.SqlConnection(ConnectionString)
            connection.Open()
            Dim command As New SqlClient.SqlCommand(sql, connection)
            If idDet <> 0 Then command.Parameters.AddWithValue("@IdDet", idDet)
            Return command.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mServer.Kill()
    End Sub

End Class

<CollectionDefinition("db")>
Public Class DatabaseCollection
    Implements ICollectionFixture(Of Database)
End Class

''' <summary>What a person does on the screen: shows controls, types keys, answers message boxes.</summary>
Public Module Screen

    ''' <summary>Shows the controls on a new form, on a screen cleared of earlier tests' windows.</summary>
    Public Function Show(ByVal ParamArray controls() As Control) As Form
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
            open.Dispose()
        Next
        Dim host As New Form() With {.Width = 1200, .Height = 800, .StartPosition = FormStartPosition.Manual, .Location = New Drawing.Point(0, 0)}
        Dim top As Integer = 10
        For Each item As Control In controls
            item.Location = New Drawing.Point(10, top)
            top += item.Height + 10
            host.Controls.Add(item)
        Next
        host.Show()
        host.Activate()
        Pump()
        Return host
    End Function

    Public Sub Pump()
        For i As Integer = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    Private Sub Send(ByVal target As Control, ByVal msg As Integer, ByVal wParam As Integer)
        Dim args() As Object = {Message.Create(target.Handle, msg, New IntPtr(wParam), IntPtr.Zero)}
        GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
    End Sub

    ''' <summary>A key pressed and released on the control, with the character it types, if any.</summary>
    Public Sub Press(ByVal target As Control, ByVal key As Keys, Optional ByVal typed As String = Nothing)
        Send(target, &H100, key)
        If typed IsNot Nothing Then Send(target, &H102, AscW(typed))
        Send(target, &H101, key)
        Pump()
    End Sub

    Public Sub Type(ByVal target As Control, ByVal text As String)
        For Each c As Char In text
            Dim key As Keys = If(Char.IsDigit(c), Keys.D0 + (AscW(c) - 48), If(Char.IsLetter(c), CType(AscW(Char.ToUpper(c)), Keys), Keys.None))
            If c = "."c Then key = Keys.OemPeriod
            If c = ","c Then key = Keys.Oemcomma
            If c = "-"c Then key = Keys.OemMinus
            If c = " "c Then key = Keys.Space
            Press(target, key, c)
        Next
    End Sub

    ''' <summary>Real keys through the X server (xdotool), to the control that holds Mono's focus.</summary>
    Public Sub Keyboard(ByVal keys As String)
        Dim tool As Process = Process.Start("xdotool", "mousemove 1100 750 key " & keys)
        Dim context As New ApplicationContext()
        Dim timer As New Timer() With {.Interval = 50}
        Dim ticksAfter As Integer = 0
        AddHandler timer.Tick, Sub()
                                   If tool.HasExited Then ticksAfter += 1
                                   If ticksAfter = 3 Then timer.Stop() : context.ExitThread()
                               End Sub
        timer.Start()
        Application.Run(context)
    End Sub

    ''' <summary>A real mouse click at a point of the control (its middle if none), too late to make a double-click.</summary>
    Public Sub Click(ByVal target As Control, Optional ByVal at As Drawing.Point = Nothing)
        Threading.Thread.Sleep(SystemInformation.DoubleClickTime)
        Dim spot As Drawing.Point = target.PointToScreen(If(at.IsEmpty, New Drawing.Point(target.Width \ 2, target.Height \ 2), at))
        Process.Start("xdotool", "mousemove " & spot.X & " " & spot.Y & " click 1").WaitForExit()
        Pump()
    End Sub

    ''' <summary>Runs the action and closes every message box it shows; gives their texts.</summary>
    Public Function Answering(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       Dim text As FieldInfo = open.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                       If text IsNot Nothing Then texts.Add(CStr(text.GetValue(open))) : open.Close()
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
            Pump()
        Finally
            timer.Stop()
        End Try
        Return texts
    End Function

    ''' <summary>Raises a control's event through its own protected On... method.</summary>
    Public Sub Raise(ByVal target As Object, ByVal method As String, ByVal args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {args})
    End Sub

    ''' <summary>The list of a combo's drop-down form.</summary>
    Public Function DropDownList(ByVal box As norneNo.lorsadex_ComboBox) As ListView
        Return CType(Field(Field(box, "_xfrm"), "_lstComboList"), ListView)
    End Function

    ''' <summary>A private member of a control, read as its own code reads it.</summary>
    Public Function Field(ByVal owner As Object, ByVal name As String) As Object
        Return owner.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(owner)
    End Function

End Module
