' Fills a WinForms ListView from an open SqlDataReader. Each result column becomes a header and
' each row becomes an item. Column 0 always supplies the item key and Tag, and the caller decides
' whether it is also displayed. Decimal, integer, null and date values each get their own
' formatting, and columns are auto-sized at the end. Any exception is shown in a message box, and
' the list is made visible again.
Imports System.Data.SqlClient


Public Class clsMain

    ''' <summary>
    ''' No explicit values are given, so sd_Ascending is 0 and sd_Descending is 1.
    ''' </summary>
    Public Enum eSortDirection
        sd_Ascending
        sd_Descending
    End Enum

    Public Enum eItemType
        itNormal = 1
        itCheck = 2
        itPlaceholder = 3
        itTitle = 4
    End Enum

    Public Enum eMenuItemType
        mitNormalButton = 1
        mitCheckButton = 2
        mitMenu = 3
        mitMenu2 = 4
        mitPlaceholder = 5
        mitSeparator = 6
        mitCaption = 7
    End Enum

    Public Enum tp_ViewType
        Zi = 1
        Luna = 2
        An = 3
    End Enum

    Public Enum eComboType
        ctDateBox = 1
        ctColorPicker = 2
        ctPrinterSelect = 3
        ctDriveSelect = 4
        ctFontSelect = 5
    End Enum

    Public Enum MyOrientation
        pbHorizontal = 1
        pbVertical = 2
    End Enum

    ''' <summary>
    ''' Clears existing columns and items first, then reads every row of the reader without closing
    ''' it.
    ''' </summary>
    Public Sub FillListView(ByRef MyListView As System.Windows.Forms.ListView, _
        ByRef myData As SqlDataReader, _
        Optional ByVal bShowFirstColumn As Boolean = True, _
        Optional ByVal mColumnHeaderAutoResizeStyle As System.Windows.Forms.ColumnHeaderAutoResizeStyle = System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)
        Dim oLstItm As System.Windows.Forms.ListViewItem
        Dim oLstColHeader As System.Windows.Forms.ColumnHeader
        Dim i As Int16
        Dim myObject As Object
        Const iFromColumn As Int32 = 0

        ' Hidden while columns and rows are added, then shown again in the Finally block even
        ' after an error.
        MyListView.Visible = False
        MyListView.Clear()

        Try
        For i = iFromColumn To myData.FieldCount - 1
            ' With the first column hidden, the first pass moves i from 0 to 1, so column 0 gets
            ' no header.
            If bShowFirstColumn = False And i = 0 Then
                i = 1
            End If
            oLstColHeader = New System.Windows.Forms.ColumnHeader
            oLstColHeader.Text = myData.GetName(i)
            oLstColHeader.Width = 120
            ' Int32, Int64 and Decimal columns are right-aligned; other types keep the default
            ' alignment.
            If myData.FieldCount >= i AndAlso _
                (myData.GetFieldType(i) = System.Type.GetType("System.Int32") Or myData.GetFieldType(i) = System.Type.GetType("System.Int64") Or myData.GetFieldType(i) = System.Type.GetType("System.Decimal")) Then
                oLstColHeader.TextAlign = HorizontalAlignment.Right
            End If

            MyListView.Columns.Add(oLstColHeader)
        Next
            While myData.Read
                If bShowFirstColumn Then
                    ' Column 0 always supplies the item key ("k" plus its value) and the Tag, even
                    ' when it is not displayed. Joined to "", a null text shows blank.
                    oLstItm = MyListView.Items.Add("k" & myData.Item(0), "" & myData.Item(0), "")
                Else
                    ' With the first column hidden, column 1 becomes the item text, so the subitem
                    ' loop starts at column 2.
                    oLstItm = MyListView.Items.Add("k" & myData.Item(0), "" & myData.Item(1), "")
                End If
                oLstItm.Tag = myData.Item(0)

                For i = IIf(bShowFirstColumn = True, 1, 2) To myData.FieldCount - 1
                    If myData.IsDBNull(i) Then
                        If myData.GetFieldType(i) = System.Type.GetType("System.Decimal") Then
                            ' A null decimal shows as 0.00 on a beige background, matching
                            ' non-null decimals in the same column.
                            oLstItm.SubItems.Add(Format(0, "#,##0.00"))
                            oLstItm.UseItemStyleForSubItems = False
                            ' Subitem 0 is the item text, so column i maps to subitem i when
                            ' column 0 is shown and to i - 1 when it is hidden; for example, with
                            ' it hidden, column 2 is subitem 1.
                            oLstItm.SubItems.Item(i - IIf(bShowFirstColumn = True, 0, 1)).BackColor = Color.Beige
                        ElseIf myData.GetFieldType(i) = System.Type.GetType("System.Int32") Or myData.GetFieldType(i) = System.Type.GetType("System.Int64") Then
                            ' Null integers show as 0; null values of any other type show as
                            ' blank.
                            oLstItm.SubItems.Add("0")
                        Else
                            oLstItm.SubItems.Add("")
                        End If
                    Else
                        myObject = myData.Item(i)
                        If myObject.GetType = System.Type.GetType("System.Int32") Or myObject.GetType = System.Type.GetType("System.Int64") Or myObject.GetType = System.Type.GetType("System.Decimal") Then
                            ' numeric value
                            If myObject.GetType = System.Type.GetType("System.Decimal") Then
                                ' Decimals get thousand separators and two places, so 1234.5 shows
                                ' as 1,234.50; integers below use plain ToString with no
                                ' separators.
                                oLstItm.SubItems.Add(Format(myObject, "#,##0.00"))
                                oLstItm.UseItemStyleForSubItems = False
                                oLstItm.SubItems.Item(i - IIf(bShowFirstColumn = True, 0, 1)).BackColor = Color.Beige
                            ElseIf myObject.GetType = System.Type.GetType("System.Int32") Or myObject.GetType = System.Type.GetType("System.Int64") Then
                                oLstItm.SubItems.Add(myObject.ToString)
                            Else
                                oLstItm.SubItems.Add(myObject.ToString)
                            End If
                        ElseIf myData.GetFieldType(i) Is GetType(DateTime) Then
                            ' A value with zero hour, minute and second shows only dd MMM yyyy;
                            ' any other time adds HH:mm:ss in 24-hour form.
                            If Hour(CDate(myObject.ToString)) = 0 And Minute(CDate(myObject.ToString)) = 0 And Second(CDate(myObject.ToString)) = 0 Then
                                oLstItm.SubItems.Add(Format(CDate(myObject.ToString), "dd MMM yyyy"))
                            Else
                                oLstItm.SubItems.Add(Format(CDate(myObject.ToString), "dd MMM yyyy HH:mm:ss"))
                            End If
                        Else
                            oLstItm.SubItems.Add(myObject.ToString)
                        End If
                    End If
                Next i

                oLstItm.Tag = myData.Item(0)
            End While

            ' Sizing runs after all rows exist, so the default ColumnContent style measures the
            ' real values.
            For i = 0 To MyListView.Columns.Count - 1
                MyListView.Columns(i).AutoResize(mColumnHeaderAutoResizeStyle)
            Next

        Catch ex As Exception
            ' Rows read before the failure stay in the list.
            MessageBox.Show(ex.Message.ToString, "Data Error")
        Finally
            MyListView.Visible = True
            MyListView.Refresh()
        End Try

    End Sub

End Class
