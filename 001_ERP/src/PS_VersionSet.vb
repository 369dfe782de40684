''' <summary>
''' The versions of one product. Wraps a VB Collection, so indexes start at 1.
''' </summary>
<Serializable()> Public Class PS_VersionSet
    Private mCol As Collection

    Public Sub New()
        mCol = New Collection
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal index As Integer) As PS_Version
        Get
            Return mCol.Item(index)
        End Get
    End Property
    Public Sub Add(ByVal V As PS_Version)
        mCol.Add(V)
    End Sub
    ''' <summary>
    ''' The version whose PS_ID is PS_ID, or Nothing.
    ''' </summary>
    Public Function Item_ByPS(ByVal PS_ID As Long) As PS_Version
        For i As Integer = 1 To mCol.Count
            If Item(i).ID = PS_ID Then Return Item(i)
        Next
        Return Nothing
    End Function
End Class
