<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class lorsadex_Numerical_Box
    Inherits System.Windows.Forms.TextBox
#Region "Windows Form Designer generated code "

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'lorsadex_Numerical_Box
        '
        Me.Size = New System.Drawing.Size(543, 20)
        Me.ResumeLayout(False)

    End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		'Required by the Windows Form Designer
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

#End Region

End Class
