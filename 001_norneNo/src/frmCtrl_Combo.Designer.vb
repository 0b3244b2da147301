<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCtrl_Combo
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents tmrFocus As System.Windows.Forms.Timer
    Public WithEvents _lstComboList_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstComboList As System.Windows.Forms.ListView
    '**********************************************************************************
    '* Form Name:           frmCtrl_Combo
    '* Created:             09/11/2003
    '* PURPOSE              Contains the LORSADEX_Combo Control
    '* Modified             08/12/08 Arranged Font parameters for Display Enhancement
    '**********************************************************************************
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.tmrFocus = New System.Windows.Forms.Timer(components)
        Me.lstComboList = New System.Windows.Forms.ListView
        Me._lstComboList_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'tmrFocus
        '
        Me.tmrFocus.Interval = 2
        '
        'lstComboList
        '
        Me.lstComboList.BackColor = System.Drawing.SystemColors.Window
        Me.lstComboList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstComboList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lstComboList_ColumnHeader_1})
        Me.lstComboList.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstComboList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstComboList.FullRowSelect = True
        Me.lstComboList.HideSelection = False
        Me.lstComboList.LabelWrap = False
        Me.lstComboList.Location = New System.Drawing.Point(0, 0)
        Me.lstComboList.MultiSelect = False
        Me.lstComboList.Name = "lstComboList"
        Me.lstComboList.Size = New System.Drawing.Size(282, 100)
        Me.lstComboList.TabIndex = 0
        Me.lstComboList.UseCompatibleStateImageBehavior = False
        Me.lstComboList.View = System.Windows.Forms.View.Details
        '
        '_lstComboList_ColumnHeader_1
        '
        Me._lstComboList_ColumnHeader_1.Text = ""
        Me._lstComboList_ColumnHeader_1.Width = 236
        '
        'frmCtrl_Combo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(396, 164)
        Me.ControlBox = False
        Me.Controls.Add(Me.lstComboList)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCtrl_Combo"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
