' The example: a host for the report control, as a COM host would set it up, with the two numeric
' boxes below it. Arguments: connection string, journal type (1 sales, 2 purchases), author id.
Imports System.Windows.Forms

Public Module Program

    Public Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim form As New Form() With {.Text = "Jurnal TVA", .ClientSize = New System.Drawing.Size(1160, 760)}
        Dim report As New jaldeTor.lorsadex_Report_001() With {.Dock = DockStyle.Fill}
        Dim numbers As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 30}
        numbers.Controls.Add(New lanviBex.NumBox() With {.Width = 150, .NoDecimalDigits = 2})
        numbers.Controls.Add(New lanviBex.lorsadex_Numerical_Box() With {.Width = 150, .NoDecimalDigits = 2})
        form.Controls.Add(report)
        form.Controls.Add(numbers)
        AddHandler report.Unload, Sub() form.Close()

        report.ConnectionString = args(0)
        report.TipJurnal = CInt(args(1))
        report.IdAuthor = CInt(args(2))
        report.Dela = New Date(2024, 1, 1)
        report.PanaLa = Today
        Application.Run(form)
    End Sub

End Module
