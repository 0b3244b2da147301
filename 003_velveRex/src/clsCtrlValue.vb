''' <summary>
''' Holds one control's name, its value type as a clsUtil.TipValoare, its value as a string, and a
''' procedure name. Each property only reads or writes its backing field, with no checks or
''' conversion. Any string, including Nothing, is kept exactly as assigned. Instances can be
''' gathered in a colCtrlValue.
''' </summary>
Public Class clsCtrlValue

    'local variable(s) to hold property value(s)
    Private mvarCtrlName As String 'local copy
    Private mvarCtrlTip As clsUtil.TipValoare 'local copy
    Private mvarCtrlValue As String 'local copy
    Private mvarCtrlProcName As String 'local copy
    Public Property CtrlName() As String
        Get
            CtrlName = mvarCtrlName
        End Get
        Set(ByVal Value As String)
            mvarCtrlName = Value
        End Set
    End Property


    Public Property CtrlTip() As clsUtil.TipValoare
        Get
            CtrlTip = mvarCtrlTip
        End Get
        Set(ByVal Value As clsUtil.TipValoare)
            mvarCtrlTip = Value
        End Set
    End Property


    Public Property CtrlValue() As String
        Get
            CtrlValue = mvarCtrlValue
        End Get
        Set(ByVal Value As String)
            mvarCtrlValue = Value
        End Set
    End Property


    Public Property CtrlProcName() As String
        Get
            CtrlProcName = mvarCtrlProcName
        End Get
        Set(ByVal Value As String)
            mvarCtrlProcName = Value
        End Set
    End Property


End Class
