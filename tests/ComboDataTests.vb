Imports norneNo

''' <summary>
''' The "db" collection gives this class the shared Database through its constructor, and xUnit runs
''' the tests of one collection one after another, so they all read the same seeded rows.
''' </summary>
<Collection("db")>
Public Class ComboDataTests

    ''' <summary>
    ''' Only its ConnectionString is used, handed to the combo and to the readers below.
    ''' </summary>
    Private ReadOnly mDatabase As Database

    Public Sub New(ByVal database As Database)
        mDatabase = database
    End Sub

    <Fact>
    Public Sub N3_INIT_CONTROLS_fills_the_list_with_the_first_column_as_hidden_key()
        ' The query selects the id first, so the expected list shows only Nume and CodFiscal as
        ' columns, while each row keeps the id as its Tag and in its key "k" & id. Partner 2 is
        ' therefore the item "k2".
        Dim box As New lorsadex_ComboBox()
        Dim host As Form = Show(box)
        box.sSQLConexiune = mDatabase.ConnectionString
        box.sSQLScript = "Select IdPartener, Nume, CodFiscal from ap_Parteneri where Visible = -1 order by 2"
        box.INIT_CONTROLS()
        Assert.Equal(3, box.ItemsCount)
        Dim list As ListView = DropDownList(box)
        Assert.Equal({"Nume", "CodFiscal"}, list.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToArray())
        Dim item As ListViewItem = list.Items("k2")
        Assert.Equal("Alba Trans SA", item.Text)
        Assert.Equal("RO222", item.SubItems(1).Text)
        Assert.Equal(2, CInt(item.Tag))
        ' Setting Value to an id must find the row with that Tag and put its first visible cell
        ' into Text, here the name of partner 3.
        box.Value = 3
        Assert.Equal("Beta Market SRL", box.Text)
        host.Close()
    End Sub

    <Fact>
    Public Sub N6_FillListView_formats_numbers_nulls_and_dates_with_the_first_column_shown_or_hidden()
        ' The left join on journal type 2 gives partner 1 no journal row, so its Total, Data and
        ' IdJurnal arrive as nulls. Partner 2 has one row, which checks the non-null formatting
        ' beside them.
        Const Sql As String = "Select p.IdPartener, p.Nume, j.Total, j.Data, j.IdJurnal from ap_Parteneri p left join FIN_Jurnal j on j.IdPartener = p.IdPartener and j.TipJurnal = 2 where p.IdPartener in (1, 2) order by p.IdPartener"
        ' The checks run twice. When the first column is hidden, every expected column index and
        ' cell array shifts left by one, which skip applies.
        For Each shown As Boolean In {True, False}
            Dim list As New ListView() With {.View = View.Details}
            Dim host As Form = Show(list)
            Using connection As New SqlClient.SqlConnection(mDatabase.ConnectionString)
                connection.Open()
                Dim reader As SqlClient.SqlDataReader = New SqlClient.SqlCommand(Sql, connection).ExecuteReader()
                ' FillListView reads straight from the open reader, so it must run inside the
                ' Using block, before the connection is closed.
                Call New clsMain().FillListView(list, reader, shown)
            End Using
            Dim skip As Integer = If(shown, 0, 1)
            Assert.Equal({"IdPartener", "Nume", "Total", "Data", "IdJurnal"}.Skip(skip).ToArray(), list.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToArray())
            ' The numeric Total column must be right-aligned and the text column Nume
            ' left-aligned.
            Assert.Equal(HorizontalAlignment.Right, list.Columns(2 - skip).TextAlign)
            Assert.Equal(HorizontalAlignment.Left, list.Columns(1 - skip).TextAlign)
            Dim cells = Function(row As ListViewItem) row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()
            ' A null number shows as "0.00" or "0" and a null date as blank. A value such as 59.50
            ' keeps two decimals, and a date shows as "20 Jan 2024".
            Assert.Equal({"1", "Alfa Construct SRL", "0.00", "", "0"}.Skip(skip).ToArray(), cells(list.Items("k1")))
            Assert.Equal({"2", "Alba Trans SA", "59.50", "20 Jan 2024", "3"}.Skip(skip).ToArray(), cells(list.Items("k2")))
            ' The Beige back colour is expected on partner 1's Total cell. Keys and Tag still come
            ' from IdPartener even when that column is hidden.
            Assert.Equal(Drawing.Color.Beige, list.Items("k1").SubItems(2 - skip).BackColor)
            Assert.Equal(2, CInt(list.Items("k2").Tag))
            Assert.True(list.Visible)
            host.Close()
        Next

        ' With the first column hidden, a null text shows blank and the rows after it still load.
        Dim nulls As New ListView() With {.View = View.Details}
        Dim nullsHost As Form = Show(nulls)
        Using connection As New SqlClient.SqlConnection(mDatabase.ConnectionString)
            connection.Open()
            Dim reader As SqlClient.SqlDataReader = New SqlClient.SqlCommand("Select p.IdPartener, j.NrDocument from ap_Parteneri p left join FIN_Jurnal j on j.IdPartener = p.IdPartener and j.TipJurnal = 2 where p.IdPartener in (1, 2) order by p.IdPartener", connection).ExecuteReader()
            ' The list of message texts returned for the fill must be empty. With IdPartener
            ' hidden, NrDocument becomes each item's text, and partner 1's is null.
            Assert.Empty(Answering(Sub() Call New clsMain().FillListView(nulls, reader, False)))
        End Using
        Assert.Equal({"", "C001"}, nulls.Items.Cast(Of ListViewItem).Select(Function(x) x.Text).ToArray())
        nullsHost.Close()
    End Sub

End Class
