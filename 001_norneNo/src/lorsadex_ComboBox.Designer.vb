<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class lorsadex_ComboBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            UserControl_Terminate()
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tmrFocusT As System.Windows.Forms.Timer
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents txtSelectie As System.Windows.Forms.TextBox
    Friend WithEvents MousePos As System.Windows.Forms.Timer
    Friend WithEvents tmrFocus As System.Windows.Forms.Timer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(lorsadex_ComboBox))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrFocusT = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.txtSelectie = New System.Windows.Forms.TextBox()
        Me.MousePos = New System.Windows.Forms.Timer(Me.components)
        Me.tmrFocus = New System.Windows.Forms.Timer(Me.components)
        Me.Picture2 = New System.Windows.Forms.PictureBox()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Test"
        '
        'tmrFocusT
        '
        Me.tmrFocusT.Interval = 10000
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "dawn rosu.ico")
        Me.ImageList1.Images.SetKeyName(9, "dawn blue.ico")
        Me.ImageList1.Images.SetKeyName(10, "dawn BLUE V2.ico")
        Me.ImageList1.Images.SetKeyName(11, "dawn galben.ico")
        '
        'Timer1
        '
        Me.Timer1.Interval = 4000
        '
        'txtSelectie
        '
        Me.txtSelectie.AcceptsReturn = True
        Me.txtSelectie.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSelectie.BackColor = System.Drawing.Color.White
        Me.txtSelectie.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSelectie.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSelectie.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSelectie.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSelectie.Location = New System.Drawing.Point(0, 0)
        Me.txtSelectie.MaxLength = 0
        Me.txtSelectie.Multiline = True
        Me.txtSelectie.Name = "txtSelectie"
        Me.txtSelectie.ReadOnly = True
        Me.txtSelectie.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSelectie.Size = New System.Drawing.Size(186, 19)
        Me.txtSelectie.TabIndex = 1
        '
        'MousePos
        '
        Me.MousePos.Interval = 1
        '
        'tmrFocus
        '
        Me.tmrFocus.Interval = 1
        '
        'Picture2
        '
        Me.Picture2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Picture2.BackColor = System.Drawing.Color.Transparent
        Me.Picture2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.ErrorImage = Nothing
        Me.Picture2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture2.Image = My.Resources.Resources.play_btn
        Me.Picture2.InitialImage = Nothing
        Me.Picture2.Location = New System.Drawing.Point(183, -3)
        Me.Picture2.Margin = New System.Windows.Forms.Padding(1)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(28, 26)
        Me.Picture2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Picture2.TabIndex = 3
        Me.Picture2.TabStop = False
        '
        'lorsadex_ComboBox
        '
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.txtSelectie)
        Me.Controls.Add(Me.Picture2)
        Me.Name = "lorsadex_ComboBox"
        Me.Size = New System.Drawing.Size(208, 20)
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Picture2 As PictureBox
End Class
