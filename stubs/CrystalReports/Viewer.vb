' Stand-in for the Crystal Reports viewer (CrystalDecisions.Windows.Forms): once it has a
' ReportSource it shows the report plainly, section by section the texts of its text objects, then
' the rows of its data source in a grid.
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine

Namespace CrystalDecisions.Windows.Forms

    Public Class CrystalReportViewer
        Inherits UserControl

        Private ReadOnly mTexts As New TextBox() With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Top, .Height = 160, .ScrollBars = ScrollBars.Vertical}
        Private ReadOnly mRows As New DataGridView() With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Private WithEvents mReport As ReportDocument

        Public Sub New()
            Controls.Add(mRows)
            Controls.Add(mTexts)
        End Sub

        Public Property ActiveViewIndex As Integer
        Public Property SelectionFormula As String
        Public Property ViewTimeSelectionFormula As String

        Public Property ReportSource As Object
            Get
                Return mReport
            End Get
            Set(ByVal value As Object)
                mReport = CType(value, ReportDocument)
                ShowReport()
            End Set
        End Property

        ''' <summary>1 fits the page width, 2 the whole page; any other number is a percentage.</summary>
        Public Sub Zoom(ByVal ZoomLevel As Integer)
            Dim size As Single = 8.25F * If(ZoomLevel > 2, ZoomLevel / 100.0F, 1.0F)
            mTexts.Font = New System.Drawing.Font(mTexts.Font.FontFamily, size)
            mRows.Font = mTexts.Font
        End Sub

        Private Sub mReport_Refreshed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mReport.Refreshed
            ShowReport()
        End Sub

        Private Sub ShowReport()
            Dim lines As New System.Text.StringBuilder()
            If mReport IsNot Nothing Then
                For Each section As Section In mReport.ReportDefinition.Sections
                    For Each item As ReportObject In section.ReportObjects
                        If TypeOf item Is TextObject Then lines.AppendLine(section.Name & ": " & CType(item, TextObject).Text)
                    Next
                Next
                mRows.DataSource = mReport.Database.Tables(0).Rows
            Else
                mRows.DataSource = Nothing
            End If
            mTexts.Text = lines.ToString()
        End Sub

    End Class

End Namespace
