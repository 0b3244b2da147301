''' <summary>
''' Holds five string settings, each kept in a private field behind a read-write property that
''' stores and returns the value unchanged, with no checks or defaults, so each one is Nothing until
''' a caller sets it.
''' </summary>
Public Class clsDBSettings
    'local variable(s) to hold property value(s)
    Private mvarNomTable As String 'local copy
    Private mvarValueTable As String 'local copy
    Private mvarDenIdTable As String 'local copy
    Private mvarDenIdNomTable As String 'local copy
    Private mvarDenWhereIdNomTable As String 'local copy
    Private mvarstrSave_GET_Id As String 'local copy
    Public Property NomTable() As String
        Get
            ' Assigning to the property name sets the Get result, the older VB style that every
            ' getter in this class uses.
            NomTable = mvarNomTable
        End Get
        Set(ByVal Value As String)
            ' Stores the value as given, including Nothing or an empty string, so callers must
            ' check it before assigning.
            mvarNomTable = Value
        End Set
    End Property


    Public Property ValueTable() As String
        Get
            ValueTable = mvarValueTable
        End Get
        Set(ByVal Value As String)
            mvarValueTable = Value
        End Set
    End Property


    Public Property DenIdTable() As String
        Get
            DenIdTable = mvarDenIdTable
        End Get
        Set(ByVal Value As String)
            mvarDenIdTable = Value
        End Set
    End Property


    Public Property DenIdNomTable() As String
        Get
            DenIdNomTable = mvarDenIdNomTable
        End Get
        Set(ByVal Value As String)
            mvarDenIdNomTable = Value
        End Set
    End Property


    Public Property strSave_GET_Id() As String
        Get
            strSave_GET_Id = mvarstrSave_GET_Id
        End Get
        Set(ByVal Value As String)
            mvarstrSave_GET_Id = Value
        End Set
    End Property

End Class
