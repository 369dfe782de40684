''' <summary>
''' The materials met while a product's BOM is loaded. Wraps a VB Collection, so indexes start at 1.
''' </summary>
<Serializable()> Public Class MaterialSet
    Private mCol As Collection

    Public Sub New()
        mCol = New Collection
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal index As Integer) As Material
        Get
            Return mCol.Item(index)
        End Get
    End Property
    Public Sub Add(ByVal M As Material)
        mCol.Add(M)
    End Sub
    ''' <summary>
    ''' The first material whose Item_ID is ItemID, or Nothing.
    ''' </summary>
    Public Function ItemByID(ByVal ItemID As Long) As Material
        For i As Integer = 1 To mCol.Count
            If Item(i).ID = ItemID Then Return Item(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Removes the first occurrence of M (by reference); Nothing or a material not in the set
    ''' changes nothing.
    ''' </summary>
    Public Sub Remove(ByVal M As Material)
        If M Is Nothing Then Exit Sub
        For i As Integer = 1 To mCol.Count
            If mCol.Item(i) Is M Then
                mCol.Remove(i)
                Exit Sub
            End If
        Next
    End Sub
End Class
