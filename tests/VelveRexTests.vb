Imports velveRex

''' <summary>The stand-in with the sample rows and five field definitions for clsControls.</summary>
Public Class FieldsDatabase
    Inherits Database
    Public Sub New()
        MyBase.New(IO.Path.Combine(Root, "database", "erp.sql"), IO.Path.Combine(Root, "example", "data.sql"), IO.Path.Combine(Root, "tests", "fields.sql"))
    End Sub
End Class

''' <summary>
''' IClassFixture gives every test here one shared FieldsDatabase, so rows saved by one test stay
''' for later ones. The assembly attribute in Support.vb keeps the tests from running at the same
''' time against it.
''' </summary>
Public Class VelveRexTests
    Implements IClassFixture(Of FieldsDatabase)

    ''' <summary>
    ''' The field definitions clsControls is built from. V1 expects five of them, each matched to
    ''' one control on the Entry form.
    ''' </summary>
    Private Const Fields As String = "Select IdTipDetaliu from Detalii_Tipuri order by IdTipDetaliu"
    Private ReadOnly mDatabase As FieldsDatabase
    Private ReadOnly mSettings As New clsDBSettings() With {.NomTable = "Detalii_Tipuri", .ValueTable = "Detalii_Valori", .DenIdTable = "IdDet", .DenIdNomTable = "IdTipDetaliu",
                                                            .strSave_GET_Id = " Insert into Detalii (DataCreare) values (getdate()) Set @Id = SCOPE_IDENTITY() "}

    ''' <summary>
    ''' xUnit passes in the shared fixture; the constructor runs again for each test, so mDatabase
    ''' is only a reference to it.
    ''' </summary>
    Public Sub New(ByVal database As FieldsDatabase)
        mDatabase = database
    End Sub

    ''' <summary>A form with one control of each kind, the date picker inside a group box.</summary>
    Private Shared Function Entry() As Form
        ' The combo's only item, key k7 with tag 7, is added once the form is shown. Fill's Value
        ' = 7 selects it, and a reload must show its text Sapte.
        Dim partner As New norneNo.lorsadex_ComboBox() With {.Name = "cboPartener"}
        Dim group As New GroupBox() With {.Name = "grpData", .Height = 60}
        ' The date picker sits inside the group box, so it is not in host.Controls directly; Find
        ' has to search child controls to reach it.
        group.Controls.Add(New DateTimePicker() With {.Name = "dtpData"})
        Dim host As Form = Show(New TextBox() With {.Name = "txtDescriere"}, partner, New lanviBex.NumBox() With {.Name = "numSuma", .NoDecimalDigits = 2},
                                New CheckBox() With {.Name = "chkActiv"}, group)
        partner.Add(Key:="k7", Text:="Sapte", Tag:=7)
        Return host
    End Function

    ''' <summary>
    ''' Searches the whole control tree, children included. It returns Object, so callers set Text,
    ''' Value and Checked late-bound. A name that matches no control throws on the (0) index.
    ''' </summary>
    Private Shared Function Find(ByVal host As Form, ByVal name As String) As Object
        Return host.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Gives every field a value, so a save only fails when a test clears one afterwards. The date
    ''' is fixed so a reload can compare it.
    ''' </summary>
    Private Shared Sub Fill(ByVal host As Form, ByVal description As String, ByVal partner As Long, ByVal sum As Double)
        Find(host, "txtDescriere").Text = description
        Find(host, "cboPartener").Value = partner
        Find(host, "numSuma").Value = sum
        Find(host, "chkActiv").Checked = True
        Find(host, "dtpData").Value = New Date(2024, 3, 5)
    End Sub

    <Fact>
    Public Sub V1_loading_finds_each_fields_control_and_type()
        Dim host As Form = Entry()
        Dim controls As New clsControls(Fields, mDatabase.ConnectionString, host.Controls, mSettings)
        ' One clsControl for each of the five definitions. The names and types below are checked
        ' in the same order as the form's controls.
        Assert.Equal(5, controls.Count)
        Assert.Equal({"txtDescriere", "cboPartener", "numSuma", "chkActiv", "dtpData"}, controls.Cast(Of clsControl).Select(Function(x) CStr(x.Control.Name)).ToArray())
        Assert.Equal({clsUtil.TipValoare.Text, clsUtil.TipValoare.Combo, clsUtil.TipValoare.Numeric, clsUtil.TipValoare.Check, clsUtil.TipValoare.Data}, controls.Cast(Of clsControl).Select(Function(x) x.Tip).ToArray())
        ' The text box is mandatory and the check box, index 3, is not.
        Assert.True(controls(0).CampObligatoriu)
        Assert.False(controls(3).CampObligatoriu)
        host.Dispose()
    End Sub

    <Fact>
    Public Sub V2_Salvare_writes_the_batch_and_a_load_of_the_new_IdDet_shows_the_values()
        Dim host As Form = Entry()
        ' The single quotes in the description must survive the save and the reload unchanged.
        Fill(host, "Prima 'nota'", 7, 1234.5)
        Dim controls As New clsControls(Fields, mDatabase.ConnectionString, host.Controls, mSettings)
        Dim saved As Boolean
        ' Answering closes the message boxes and returns their texts. A successful save shows
        ' exactly one.
        Assert.Equal({"Inregistrarea a fost salvata in baza de date !"}, Answering(Sub() saved = controls.Salvare(mDatabase.ConnectionString, 9, mSettings)))
        Assert.True(saved)
        ' IdDet holds the id that strSave_GET_Id set during the save.
        Dim id As Long = controls.IdDet
        Assert.True(id > 0)
        host.Dispose()

        host = Entry()
        ' This constructor takes the saved id and fills each control from its stored value.
        Dim loaded As New clsControls(Fields, id, mDatabase.ConnectionString, host.Controls, mSettings)
        Assert.Equal("Prima 'nota'", Find(host, "txtDescriere").Text)
        Assert.Equal(7, Find(host, "cboPartener").Value)
        Assert.Equal("Sapte", Find(host, "cboPartener").Text)
        Assert.Equal(1234.5, Find(host, "numSuma").Value)
        Assert.True(Find(host, "chkActiv").Checked)
        Assert.Equal(New Date(2024, 3, 5), Find(host, "dtpData").Value.Date)

        ' Saving again with Id <> 0 marks the detail's old values Stare = 0.
        loaded.Id = id
        Dim edit As New clsDBSettings() With {.NomTable = mSettings.NomTable, .ValueTable = mSettings.ValueTable, .DenIdTable = mSettings.DenIdTable, .DenIdNomTable = mSettings.DenIdNomTable, .strSave_GET_Id = " Set @Id = " & id}
        Find(host, "txtDescriere").Text = "A doua"
        Assert.True(loaded.Salvare(mDatabase.ConnectionString, 9, edit, False))
        Assert.Equal(id, loaded.IdDet)
        ' All five earlier values, one per field, are now marked Stare = 0. The new text is the
        ' Stare = -1 row of definition 1, the text box.
        Assert.Equal(5L, CLng(mDatabase.Scalar("Select count(*) from Detalii_Valori where IdDet = @IdDet and Stare = 0", id)))
        Assert.Equal("A doua", mDatabase.Scalar("Select Valoare from Detalii_Valori where IdDet = @IdDet and Stare = -1 and IdTipDetaliu = 1", id))
        host.Dispose()
    End Sub

    <Fact>
    Public Sub V2_each_missing_mandatory_field_stops_the_save_with_its_message_and_focus()
        ' Each case gives the control's name, the one message expected, and the action that clears
        ' that field after Fill.
        Dim cases As New List(Of Tuple(Of String, String, Action(Of Form))) From {
            Tuple.Create("txtDescriere", "Introduceti o descriere ! ", New Action(Of Form)(Sub(f) Find(f, "txtDescriere").Text = "")),
            Tuple.Create("cboPartener", "Selectati o valoare din lista partener !", New Action(Of Form)(Sub(f) Find(f, "cboPartener").Value = 0)),
            Tuple.Create("numSuma", "Introduceti o valoare in campul suma ! ", New Action(Of Form)(Sub(f) Find(f, "numSuma").Value = 0))}
        ' Counted before any save is tried; it must be the same after every case has failed.
        Dim before As Object = mDatabase.Scalar("Select count(*) from Detalii_Valori")
        For Each item In cases
            Dim host As Form = Entry()
            Fill(host, "Ceva", 7, 10)
            item.Item3.Invoke(host)
            Dim controls As New clsControls(Fields, mDatabase.ConnectionString, host.Controls, mSettings)
            Dim saved As Boolean = True
            Assert.Equal({item.Item2}, Answering(Sub() saved = controls.Salvare(mDatabase.ConnectionString, 9, mSettings)))
            Assert.False(saved)
            ' A failed save leaves focus on the field that caused it.
            Assert.Same(Find(host, item.Item1), host.ActiveControl)
            host.Dispose()
        Next
        Assert.Equal(before, mDatabase.Scalar("Select count(*) from Detalii_Valori"))
    End Sub

    <Fact>
    Public Sub V3_the_login_thread_finds_the_user_in_adm_User_else_in_admUser_and_Renunta_stops_it()
        Dim port As String = mDatabase.ConnectionString.Split(","c)(1).Split(";"c)(0)
        Dim login As New clsLoginThread("127.0.0.1," & port, "erp", "ana", "x")
        Dim finished As Integer = 0
        AddHandler login.Thread_Finalizat, Sub() finished += 1
        ' Runs on the test thread, so the checks below see its final state, and the event has
        ' fired exactly once.
        login.ThreadProc()
        Assert.True(login.Conectat)
        Assert.Equal(7, login.IdUser)
        Assert.Equal(1, finished)

        Dim script As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(script, "CREATE TABLE admUser (UsId int NOT NULL PRIMARY KEY, usCod nvarchar(50) NOT NULL)" & vbLf & "GO" & vbLf & "INSERT INTO admUser VALUES (12, N'ion')")
        Using other As New Database(script)
            Dim old As New clsLoginThread("127.0.0.1," & other.ConnectionString.Split(","c)(1).Split(";"c)(0), "erp", "ion", "x")
            old.ThreadProc()
            Assert.True(old.Conectat)
            Assert.Equal(12, old.IdUser)
        End Using

        Dim unknown As New clsLoginThread("127.0.0.1," & port, "erp", "nimeni", "x")
        Dim ended As New Threading.ManualResetEvent(False)
        AddHandler unknown.Thread_Finalizat, Sub() ended.Set()
        ' The unknown user runs on its own thread. Renunta is set after 300 ms, and the thread
        ' must then end within ten seconds, not connected, with IdUser -1.
        Dim worker As New Threading.Thread(AddressOf unknown.ThreadProc)
        worker.Start()
        Threading.Thread.Sleep(300)
        unknown.Renunta = True
        Assert.True(ended.WaitOne(10000))
        Assert.False(unknown.Conectat)
        Assert.Equal(-1, unknown.IdUser)
    End Sub

    <Fact>
    Public Sub V4_ExecuteSqlTransaction_gives_the_last_rows_first_column_and_rolls_back_on_error()
        Dim util As New clsUtil()
        ' Returns the first column of the last row. Ordering by IdAccount makes the new 91 last
        ' only if no sample account has a higher id, which this assertion relies on.
        Assert.Equal(91, util.ExecuteSqlTransaction(mDatabase.ConnectionString, "Insert into Account values (91, N'5121', N'Banca') Select IdAccount from Account order by IdAccount"))
        Dim result As Long = -1
        ' The failed batch returns 0 and shows one message naming the table, and the insert of 92
        ' is not committed.
        Dim messages As List(Of String) = Answering(Sub() result = util.ExecuteSqlTransaction(mDatabase.ConnectionString, "Insert into Account values (92, N'5311', N'Casa') Select * from NoSuchTable"))
        Assert.Equal(0, result)
        Assert.Contains("NoSuchTable", Assert.Single(messages))
        Assert.Equal(0L, CLng(mDatabase.Scalar("Select count(*) from Account where IdAccount = 92")))

        ' A script splits into batches only at lines that hold GO alone.
        Dim script As String = "Insert into Account values (93, N'GO1', N'CATEGORY')" & vbCrLf & "GO" & vbCrLf & "Update Account set Description = N'a~b' where IdAccount = 93"
        Using connection As New SqlClient.SqlConnection(mDatabase.ConnectionString)
            connection.Open()
            Dim transaction As SqlClient.SqlTransaction = connection.BeginTransaction()
            ' modMain is looked up by name in the library's assembly and called through
            ' reflection. The caller opens the transaction and commits it.
            Assert.True(GetType(clsUtil).Assembly.GetType("velveRex.modMain").GetMethod("ExecuteSQLScript").Invoke(Nothing, {connection, transaction, script}))
            transaction.Commit()
        End Using
        ' GO inside a value and the tilde neither split the script nor change the text.
        Assert.Equal("GO1 a~b", mDatabase.Scalar("Select AccountNr + ' ' + Description from Account where IdAccount = 93"))
    End Sub

    <Fact>
    Public Sub V4_the_MAC_and_IP_address_are_those_of_this_machine()
        Dim util As New clsUtil()
        ' The expected MAC comes from the first interface that is up and has an address, or "" if
        ' there is none.
        Dim up = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().FirstOrDefault(Function(n) n.OperationalStatus = Net.NetworkInformation.OperationalStatus.Up AndAlso n.GetPhysicalAddress().ToString() <> "")
        Assert.Equal(If(up Is Nothing, "", up.GetPhysicalAddress().ToString()), util.GET_MAC_ADRESS())
        Dim ip As String = util.GET_IP_ADRESS()
        ' The address returned must be one of this host's IPv4 addresses.
        Assert.Contains(ip, Net.Dns.GetHostEntry(Net.Dns.GetHostName()).AddressList.Where(Function(a) a.AddressFamily = Net.Sockets.AddressFamily.InterNetwork).Select(Function(a) a.ToString()))
    End Sub

    <Fact>
    Public Sub V5_the_sorter_compares_numbers_dates_and_text_in_either_order()
        ' Compares the second subitem, index 1, of each item.
        Dim sorter As New ListViewColumnSorter() With {.SortColumn = 1, .Order = SortOrder.Ascending}
        Dim row = Function(value As String) New ListViewItem({"x", value})
        Assert.True(sorter.Compare(row("9"), row("10")) < 0)
        ' Compared as numbers, so the larger amount comes out greater, although its text starts
        ' with a lower digit.
        Assert.True(sorter.Compare(row("1,234.50"), row("999.00")) > 0)
        ' Compared as dates, so the later year comes out greater, whichever of day or month is
        ' written first.
        Assert.True(sorter.Compare(row("02/01/2024"), row("10/01/2023")) > 0)
        Assert.True(sorter.Compare(row("beta"), row("Alfa")) > 0)
        ' An item with no subitem at index 1 sorts first.
        Assert.True(sorter.Compare(New ListViewItem("x"), row("a")) < 0)
        ' Descending reverses the sign of each result above.
        sorter.Order = SortOrder.Descending
        Assert.True(sorter.Compare(row("9"), row("10")) > 0)
        Assert.True(sorter.Compare(row("1,234.50"), row("999.00")) < 0)
        Assert.True(sorter.Compare(row("02/01/2024"), row("10/01/2023")) < 0)
        Assert.True(sorter.Compare(row("beta"), row("Alfa")) < 0)
    End Sub

End Class
