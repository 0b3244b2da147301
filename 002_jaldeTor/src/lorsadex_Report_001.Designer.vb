<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class lorsadex_Report_001
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(lorsadex_Report_001))
        Me.CrystalReportViewer1 = New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.dtpDataPrintarii = New System.Windows.Forms.DateTimePicker
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboPartener = New norneNo.lorsadex_ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboTipTaxa = New norneNo.lorsadex_ComboBox
        Me.dtpPanaLa = New System.Windows.Forms.DateTimePicker
        Me.dtpDela = New System.Windows.Forms.DateTimePicker
        Me.cboVersiune = New norneNo.lorsadex_ComboBox
        Me.cbutCautare = New velveRex.lorsadexButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cbutInchidere = New velveRex.lorsadexButton
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CrystalReportViewer1
        '
        Me.CrystalReportViewer1.ActiveViewIndex = -1
        Me.CrystalReportViewer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CrystalReportViewer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CrystalReportViewer1.Location = New System.Drawing.Point(3, 129)
        Me.CrystalReportViewer1.Name = "CrystalReportViewer1"
        Me.CrystalReportViewer1.SelectionFormula = ""
        Me.CrystalReportViewer1.Size = New System.Drawing.Size(1152, 568)
        Me.CrystalReportViewer1.TabIndex = 3
        Me.CrystalReportViewer1.ViewTimeSelectionFormula = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.dtpDataPrintarii)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cboPartener)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cboTipTaxa)
        Me.GroupBox1.Controls.Add(Me.dtpPanaLa)
        Me.GroupBox1.Controls.Add(Me.dtpDela)
        Me.GroupBox1.Controls.Add(Me.cboVersiune)
        Me.GroupBox1.Location = New System.Drawing.Point(3, -2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(482, 127)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 11)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 17)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Data printarii"
        '
        'dtpDataPrintarii
        '
        Me.dtpDataPrintarii.CalendarFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpDataPrintarii.CustomFormat = "dd.MMMM.yyyy"
        Me.dtpDataPrintarii.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDataPrintarii.Location = New System.Drawing.Point(109, 11)
        Me.dtpDataPrintarii.Margin = New System.Windows.Forms.Padding(1)
        Me.dtpDataPrintarii.Name = "dtpDataPrintarii"
        Me.dtpDataPrintarii.Size = New System.Drawing.Size(141, 20)
        Me.dtpDataPrintarii.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 17)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Tip taxa"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 17)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Partener"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 17)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Versiune jurnal"
        '
        'cboPartener
        '
        Me.cboPartener.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cboPartener.Bound = False
        Me.cboPartener.Columns = CType(0, Short)
        Me.cboPartener.DropWidth = 0
        Me.cboPartener.FirstfromListSelected = False
        Me.cboPartener.IndexPicture = CType(6, Short)
        Me.cboPartener.ItemSelected = Nothing
        Me.cboPartener.Key = Nothing
        Me.cboPartener.Location = New System.Drawing.Point(109, 79)
        Me.cboPartener.MaxDate = New Date(CType(0, Long))
        Me.cboPartener.MinDate = New Date(CType(0, Long))
        Me.cboPartener.Name = "cboPartener"
        Me.cboPartener.sBoundId = Nothing
        Me.cboPartener.sBoundText = Nothing
        Me.cboPartener.sBoundWhere = Nothing
        Me.cboPartener.Size = New System.Drawing.Size(367, 21)
        Me.cboPartener.TabIndex = 4
        Me.cboPartener.Table_Bound = Nothing
        Me.cboPartener.TabSelectColor = System.Drawing.Color.Empty
        Me.cboPartener.Value = 0
        Me.cboPartener.ValueDate = New Date(CType(0, Long))
        Me.cboPartener.ViewType = CType(0, Short)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 17)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Perioada"
        '
        'cboTipTaxa
        '
        Me.cboTipTaxa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cboTipTaxa.Bound = False
        Me.cboTipTaxa.Columns = CType(0, Short)
        Me.cboTipTaxa.DropWidth = 0
        Me.cboTipTaxa.FirstfromListSelected = False
        Me.cboTipTaxa.IndexPicture = CType(6, Short)
        Me.cboTipTaxa.ItemSelected = Nothing
        Me.cboTipTaxa.Key = Nothing
        Me.cboTipTaxa.Location = New System.Drawing.Point(109, 101)
        Me.cboTipTaxa.MaxDate = New Date(CType(0, Long))
        Me.cboTipTaxa.MinDate = New Date(CType(0, Long))
        Me.cboTipTaxa.Name = "cboTipTaxa"
        Me.cboTipTaxa.sBoundId = Nothing
        Me.cboTipTaxa.sBoundText = Nothing
        Me.cboTipTaxa.sBoundWhere = Nothing
        Me.cboTipTaxa.Size = New System.Drawing.Size(367, 21)
        Me.cboTipTaxa.TabIndex = 5
        Me.cboTipTaxa.Table_Bound = Nothing
        Me.cboTipTaxa.TabSelectColor = System.Drawing.Color.Empty
        Me.cboTipTaxa.Value = 0
        Me.cboTipTaxa.ValueDate = New Date(CType(0, Long))
        Me.cboTipTaxa.ViewType = CType(0, Short)
        '
        'dtpPanaLa
        '
        Me.dtpPanaLa.CalendarFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpPanaLa.CustomFormat = "dd.MMMM.yyyy"
        Me.dtpPanaLa.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpPanaLa.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpPanaLa.Location = New System.Drawing.Point(335, 34)
        Me.dtpPanaLa.Name = "dtpPanaLa"
        Me.dtpPanaLa.Size = New System.Drawing.Size(141, 20)
        Me.dtpPanaLa.TabIndex = 2
        '
        'dtpDela
        '
        Me.dtpDela.CalendarFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpDela.CustomFormat = "dd.MMMM.yyyy"
        Me.dtpDela.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDela.Location = New System.Drawing.Point(109, 34)
        Me.dtpDela.Margin = New System.Windows.Forms.Padding(1)
        Me.dtpDela.Name = "dtpDela"
        Me.dtpDela.Size = New System.Drawing.Size(141, 20)
        Me.dtpDela.TabIndex = 1
        '
        'cboVersiune
        '
        Me.cboVersiune.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cboVersiune.Bound = False
        Me.cboVersiune.Columns = CType(0, Short)
        Me.cboVersiune.DropWidth = 0
        Me.cboVersiune.FirstfromListSelected = False
        Me.cboVersiune.IndexPicture = CType(6, Short)
        Me.cboVersiune.ItemSelected = Nothing
        Me.cboVersiune.Key = Nothing
        Me.cboVersiune.Location = New System.Drawing.Point(109, 57)
        Me.cboVersiune.MaxDate = New Date(CType(0, Long))
        Me.cboVersiune.MinDate = New Date(CType(0, Long))
        Me.cboVersiune.Name = "cboVersiune"
        Me.cboVersiune.sBoundId = Nothing
        Me.cboVersiune.sBoundText = Nothing
        Me.cboVersiune.sBoundWhere = Nothing
        Me.cboVersiune.Size = New System.Drawing.Size(367, 21)
        Me.cboVersiune.TabIndex = 3
        Me.cboVersiune.Table_Bound = Nothing
        Me.cboVersiune.TabSelectColor = System.Drawing.Color.Empty
        Me.cboVersiune.Value = 0
        Me.cboVersiune.ValueDate = New Date(CType(0, Long))
        Me.cboVersiune.ViewType = CType(0, Short)
        '
        'cbutCautare
        '
        Me.cbutCautare.ButtonValue = 0
        Me.cbutCautare.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cbutCautare.ImageIndex = 5
        Me.cbutCautare.ImageList = Me.ImageList1
        Me.cbutCautare.Location = New System.Drawing.Point(489, 3)
        Me.cbutCautare.Name = "cbutCautare"
        Me.cbutCautare.Size = New System.Drawing.Size(125, 30)
        Me.cbutCautare.TabIndex = 1
        Me.cbutCautare.Text = "Vizualizare"
        Me.cbutCautare.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbutCautare.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Save.ico")
        Me.ImageList1.Images.SetKeyName(1, "102.ico")
        Me.ImageList1.Images.SetKeyName(2, "Shut Down 0.ico")
        Me.ImageList1.Images.SetKeyName(3, "New.ico")
        Me.ImageList1.Images.SetKeyName(4, "WorkFlow.ico")
        Me.ImageList1.Images.SetKeyName(5, "Binoclu.ico")
        Me.ImageList1.Images.SetKeyName(6, "Printer.ico")
        '
        'cbutInchidere
        '
        Me.cbutInchidere.ButtonValue = 0
        Me.cbutInchidere.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cbutInchidere.ImageIndex = 2
        Me.cbutInchidere.ImageList = Me.ImageList1
        Me.cbutInchidere.Location = New System.Drawing.Point(491, 95)
        Me.cbutInchidere.Name = "cbutInchidere"
        Me.cbutInchidere.Size = New System.Drawing.Size(125, 30)
        Me.cbutInchidere.TabIndex = 2
        Me.cbutInchidere.Text = "Inchidere"
        Me.cbutInchidere.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbutInchidere.UseVisualStyleBackColor = True
        '
        'lorsadex_Report_001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbutInchidere)
        Me.Controls.Add(Me.cbutCautare)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CrystalReportViewer1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "lorsadex_Report_001"
        Me.Size = New System.Drawing.Size(1158, 702)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CrystalReportViewer1 As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboTipTaxa As norneNo.lorsadex_ComboBox
    Friend WithEvents dtpPanaLa As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDela As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboVersiune As norneNo.lorsadex_ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbutCautare As velveRex.lorsadexButton
    Friend WithEvents cbutInchidere As velveRex.lorsadexButton
    Friend WithEvents cboPartener As norneNo.lorsadex_ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dtpDataPrintarii As System.Windows.Forms.DateTimePicker

End Class
