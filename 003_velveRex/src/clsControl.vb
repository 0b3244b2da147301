Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

''' <summary>
''' One field of a detail record: its definition, read from mySettings.NomTable, and the form
''' control that shows it. Given a detail id, the field's active stored value is put into the
''' control.
''' </summary>
Public Class clsControl

    'local variable(s) to hold property value(s)
    Private mvarId As Long 'local copy
    Private mvarIdTipDetaliu As Long 'local copy
    Private mvarNume As String 'local copy
    Private mvarTip As clsUtil.TipValoare 'local copy
    Private mvarCampObligatoriu As Boolean 'local copy
    Private mvarControl As Object 'local copy

    Public Property Id() As Long
        Get
            Id = mvarId
        End Get
        Set(ByVal Value As Long)
            mvarId = Value
        End Set
    End Property
    Public ReadOnly Property IdTipDetaliu() As Long
        Get
            IdTipDetaliu = mvarIdTipDetaliu
        End Get
    End Property
    Public ReadOnly Property Nume() As String
        Get
            Nume = mvarNume
        End Get
    End Property
    Public ReadOnly Property Tip() As clsUtil.TipValoare
        Get
            Tip = mvarTip
        End Get
    End Property
    Public ReadOnly Property CampObligatoriu() As Boolean
        Get
            CampObligatoriu = mvarCampObligatoriu
        End Get
    End Property
    Public ReadOnly Property Control() As Object
        Get
            Control = mvarControl
        End Get
    End Property

    Public Sub New(ByVal IdTipDetaliu As Long, ByVal strConectare As String, ByVal controls As Object, ByVal mySettings As clsDBSettings)
        mvarIdTipDetaliu = IdTipDetaliu
        Using sqlConnect As New SqlConnection(strConectare)
            sqlConnect.Open()
            Dim sqlComm As New SqlCommand("Select Nume, Tip, CampObligatoriu, NumeControl from " & mySettings.NomTable & " where " & mySettings.DenIdNomTable & " = @IdTipDetaliu", sqlConnect)
            sqlComm.Parameters.AddWithValue("@IdTipDetaliu", IdTipDetaliu)
            Using myDR As SqlDataReader = sqlComm.ExecuteReader
                If myDR.Read Then
                    mvarNume = myDR("Nume")
                    mvarTip = myDR("Tip")
                    mvarCampObligatoriu = myDR("CampObligatoriu")
                    mvarControl = GET_Control_from_Controls(myDR("NumeControl"), controls)
                End If
            End Using
        End Using
    End Sub

    Public Sub New(ByVal IdTipDetaliu As Long, ByVal IdDetaliu As Long, ByVal strConectare As String, ByVal controls As Object, ByVal mySettings As clsDBSettings)
        Me.New(IdTipDetaliu, strConectare, controls, mySettings)
        mvarId = IdDetaliu
        Dim mValoare As Object
        Using sqlConnect As New SqlConnection(strConectare)
            sqlConnect.Open()
            Dim sqlComm As New SqlCommand("Select Valoare from " & mySettings.ValueTable & " where " & mySettings.DenIdTable & " = @IdDetaliu and " & mySettings.DenIdNomTable & " = @IdTipDetaliu and Stare = -1", sqlConnect)
            sqlComm.Parameters.AddWithValue("@IdDetaliu", IdDetaliu)
            sqlComm.Parameters.AddWithValue("@IdTipDetaliu", IdTipDetaliu)
            mValoare = sqlComm.ExecuteScalar
        End Using
        ' Values are stored as text in the forms Salvare writes: numbers with a "." separator,
        ' dates as MM/dd/yyyy, check boxes as True or False.
        If mvarControl Is Nothing Or IsDBNull(mValoare) Or mValoare Is Nothing Then Exit Sub
        Select Case mvarTip
            Case clsUtil.TipValoare.Text
                mvarControl.Text = mValoare
            Case clsUtil.TipValoare.Combo
                mvarControl.Value = CLng(mValoare)
            Case clsUtil.TipValoare.Numeric
                mvarControl.Value = Val(mValoare)
            Case clsUtil.TipValoare.Check
                mvarControl.Checked = CBool(mValoare)
            Case clsUtil.TipValoare.Data
                mvarControl.Value = Date.ParseExact(mValoare, "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        End Select
    End Sub

End Class
