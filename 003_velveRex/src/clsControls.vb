' Keeps a typed list of clsControl objects for one detail record, loads that list from a query,
' and saves the controls' current values in one SQL batch. Each constructor opens a connection,
' runs the query and builds one clsControl per row from the row's first column. Salvare checks
' required fields, then builds a batch that optionally retires the old values, obtains @Id and
' inserts one value row per control. It hands the batch to glExecuteSqlTransaction and stores the
' returned id in IdDet. Failures are shown in message boxes rather than thrown.
Option Strict Off
Option Explicit On

Imports ADODB

Public Class clsControls
    Inherits System.Collections.CollectionBase

    'local variable(s) to hold property value(s)
    Private mvarId As Long 'local copy
    Private mvarIdDet As Long 'local copy
    Public Property Id() As Long
        Get
            Id = mvarId
        End Get
        Set(ByVal Value As Long)
            mvarId = Value
        End Set
    End Property
    Public Property IdDet() As Long
        Get
            IdDet = mvarIdDet
        End Get
        Set(ByVal Value As Long)
            mvarIdDet = Value
        End Set
    End Property
    Public Sub Add(ByVal mCtrl As clsControl)
        List.Add(mCtrl)
    End Sub

    Public Sub Remove(ByVal index As Integer) 'remove Item index from the Collection
        ' An out-of-range index shows a message and leaves the list unchanged instead of throwing.
        If index > Count - 1 Or index < 0 Then
            System.Windows.Forms.MessageBox.Show("Index not valid!")
        Else
            List.RemoveAt(index)
        End If
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As clsControl
        Get
            Item = CType(List.Item(index), clsControl)
        End Get
    End Property
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' If the query fails partway, the controls already added stay in the collection and the error
    ''' is only shown.
    ''' </summary>
    Public Sub New(ByVal strSQL As String, ByVal strConectare As String, ByVal controls As Object, ByVal mySettings As clsDBSettings)
        Dim sqlConnect As System.Data.SqlClient.SqlConnection = Nothing
        Try

            sqlConnect = New System.Data.SqlClient.SqlConnection(strConectare)
            Dim myDR As System.Data.SqlClient.SqlDataReader
            sqlConnect.Open()


            Dim sqlComm As New System.Data.SqlClient.SqlCommand(strSQL)
            Dim mCtrl As clsControl
            sqlComm.Connection = sqlConnect
            myDR = sqlComm.ExecuteReader
            If Not myDR Is Nothing Then
                ' Open table
                While myDR.Read
                    ' The row's first column is the control's key. The connection string, the
                    ' controls container and the settings are passed on so each clsControl can
                    ' load itself.
                    mCtrl = New clsControl(myDR.Item(0), strConectare, controls, mySettings)
                    Add(mCtrl)
                End While
                myDR.Close()
                myDR = Nothing
            End If
            sqlComm.Connection = Nothing
            sqlComm.Dispose()
            sqlComm = Nothing

            sqlConnect.Close()
            sqlConnect = Nothing

        Catch ex As Exception
            ' Closing the connection also closes a reader left open by the failure.
            If Not sqlConnect Is Nothing Then sqlConnect.Close()
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores IdDetaliu in IdDet before connecting, so IdDet is set even if the query fails. Each
    ''' control is also built with that same detail id.
    ''' </summary>
    Public Sub New(ByVal strSQL As String, ByVal IdDetaliu As Long, ByVal strConectare As String, ByVal controls As Object, ByVal mySettings As clsDBSettings)
        Dim sqlConnect As System.Data.SqlClient.SqlConnection = Nothing
        Try
            mvarIdDet = IdDetaliu

            sqlConnect = New System.Data.SqlClient.SqlConnection(strConectare)
            Dim myDR As System.Data.SqlClient.SqlDataReader
            sqlConnect.Open()


            Dim sqlComm As New System.Data.SqlClient.SqlCommand(strSQL)
            Dim mCtrl As clsControl
            sqlComm.Connection = sqlConnect
            myDR = sqlComm.ExecuteReader
            If Not myDR Is Nothing Then
                ' Open table
                While myDR.Read
                    mCtrl = New clsControl(myDR.Item(0), IdDetaliu, strConectare, controls, mySettings)
                    Add(mCtrl)
                End While
                myDR.Close()
                myDR = Nothing
            End If
            sqlComm.Connection = Nothing
            sqlComm.Dispose()
            sqlComm = Nothing

            sqlConnect.Close()
            sqlConnect = Nothing

        Catch ex As Exception
            ' Closing the connection also closes a reader left open by the failure.
            If Not sqlConnect Is Nothing Then sqlConnect.Close()
            MsgBox(ex.Message)
        End Try
        mySettings = Nothing
    End Sub
    Public Function Salvare(ByVal strConnect As String, ByVal IdUser As Long, ByVal mySettings As clsDBSettings, Optional ByVal ShowConfirmationMessage As Boolean = True) As Boolean
        Dim mCtrl As clsControl
        Dim i As Integer
        Dim strSQL As String = ""
        Try
            ' When Id is nonzero, the previous values of the detail in IdDet get Stare = 0 inside
            ' the same batch, before the new rows are inserted.
            If Me.Id <> 0 Then
                strSQL &= " Update " & mySettings.ValueTable & " set Stare = 0 where " & mySettings.DenIdTable & " = " & Me.IdDet
            End If

            ' @Id is declared here and used by every insert below. The settings' strSave_GET_Id
            ' text follows the declaration and is the only part of the batch that can assign it.
            strSQL &= "  Declare @Id as int ; set nocount on " & mySettings.strSave_GET_Id

            For i = 0 To List.Count - 1
                mCtrl = List.Item(i)
                ' Each control receives the current detail id before its value is written.
                mCtrl.Id = mvarIdDet


                If mCtrl.Tip = clsUtil.TipValoare.Text Then
                    ' A required text box left empty stops the save. The control gets focus and
                    ' the function returns False without running any SQL.
                    If mCtrl.CampObligatoriu And mCtrl.Control.text = "" Then
                        MsgBox("Introduceti o descriere ! ", MsgBoxStyle.Information)
                        mCtrl.Control.select()
                        Exit Function
                    Else
                        ' Single quotes are doubled so the text stays inside its SQL literal; for
                        ' example, it's becomes 'it''s'.
                        strSQL &= " Insert into " & mySettings.ValueTable & " Select @Id , " & mCtrl.IdTipDetaliu & ", 0 , '" & Replace(mCtrl.Control.text, "'", "''") & "',-1 , " & IdUser & " , getdate() " & vbNewLine
                    End If
                End If
                If mCtrl.Tip = clsUtil.TipValoare.Combo Then
                    ' For a combo, a value of 0 counts as no selection.
                    If mCtrl.CampObligatoriu And mCtrl.Control.value = 0 Then
                        MsgBox("Selectati o valoare din lista " & LCase(mCtrl.Nume) & " !", MsgBoxStyle.Information)
                        mCtrl.Control.select()
                        Exit Function
                    Else
                        strSQL &= " Insert into " & mySettings.ValueTable & " Select @Id , " & mCtrl.IdTipDetaliu & ", 0 , '" & Replace(Convert.ToString(mCtrl.Control.value), "'", "''") & "',-1 , " & IdUser & ", getdate() "
                    End If
                End If
                If mCtrl.Tip = clsUtil.TipValoare.Numeric Then
                    ' A disabled numeric control is never treated as missing, even when it is
                    ' required.
                    If mCtrl.CampObligatoriu And mCtrl.Control.value = 0 And mCtrl.Control.Enabled = True Then
                        MsgBox("Introduceti o valoare in campul " & LCase(mCtrl.Nume) & " ! ", MsgBoxStyle.Information)
                        mCtrl.Control.select()
                        Exit Function
                    Else
                        strSQL &= " Insert into " & mySettings.ValueTable & " Select @Id, " & mCtrl.IdTipDetaliu & ", 0 , '" & FormatN(mCtrl.Control.value) & "',-1 , " & IdUser & " , getdate() "
                    End If
                End If
                If mCtrl.Tip = clsUtil.TipValoare.Check Then
                    ' Check boxes are never validated. They store the text of Checked, "True" or
                    ' "False".
                    strSQL &= " Insert into " & mySettings.ValueTable & " Select @Id , " & mCtrl.IdTipDetaliu & ", 0 , '" & mCtrl.Control.Checked.ToString & "',-1 , " & IdUser & " , getdate() "
                End If
                If mCtrl.Tip = clsUtil.TipValoare.Data Then
                    ' An enabled date control writes month/day/year, with the slashes escaped so
                    ' they stay literal whatever the culture's separator. A disabled one writes
                    ' SQL null.
                    If mCtrl.Control.Enabled = True Then
                        strSQL &= " Insert into " & mySettings.ValueTable & " Select @Id , " & mCtrl.IdTipDetaliu & ", 0 , '" & Format(mCtrl.Control.value, "MM\/dd\/yyyy") & "',-1 , " & IdUser & " , getdate() "
                    Else
                        strSQL &= " Insert into " & mySettings.ValueTable & " Select @Id , " & mCtrl.IdTipDetaliu & ", 0 , null ,-1 , " & IdUser & " , getdate() "
                    End If
                End If
            Next i

            ' The final Select @Id returns the value that glExecuteSqlTransaction gives back as
            ' the saved detail id.
            strSQL &= " Set nocount off  Select @Id"

            Me.IdDet = glExecuteSqlTransaction(strConnect, strSQL)
            ' Salvare is True only for an id greater than 0. A zero or negative result leaves it
            ' False with no message.
            If Me.IdDet > 0 Then
                Salvare = True
                If ShowConfirmationMessage Then
                    MsgBox("Inregistrarea a fost salvata in baza de date !", MsgBoxStyle.Information)
                End If
            End If

        Catch ex As Exception
            ' With ShowConfirmationMessage off, failures are silent, and the caller must check the
            ' False result.
            Salvare = False
            If ShowConfirmationMessage Then
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Function

End Class
