''' <summary>
''' The button the report control uses, with a value of its own for the host.
''' </summary>
Public Class lorsadexButton
    Inherits System.Windows.Forms.Button

    Private mvarButtonValue As Integer 'local copy
    Public Property ButtonValue() As Integer
        Get
            ButtonValue = mvarButtonValue
        End Get
        Set(ByVal Value As Integer)
            mvarButtonValue = Value
        End Set
    End Property

End Class
