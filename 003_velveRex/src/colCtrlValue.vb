''' <summary>
''' Provides a typed list of clsCtrlValue built on CollectionBase. Remove with an out-of-range index
''' shows a message box and leaves the list unchanged. Item does not check its index.
''' </summary>
Public Class colCtrlValue
    Inherits System.Collections.CollectionBase

    Public Sub Add(ByVal mCtrl As clsCtrlValue)
        List.Add(mCtrl)
    End Sub

    Public Sub Remove(ByVal index As Integer) 'remove Item index from the Collection
        If index > Count - 1 Or index < 0 Then
            System.Windows.Forms.MessageBox.Show("Index not valid!")
        Else
            List.RemoveAt(index)
        End If
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As clsCtrlValue
        Get
            Item = CType(List.Item(index), clsCtrlValue)
        End Get
    End Property


End Class
