''' <summary>
''' The programs of one customer. Wraps a VB Collection, so indexes start at 1.
''' </summary>
<Serializable()> Public Class ProgramSet
    Private mCol As Collection

    Public Sub New()
        mCol = New Collection
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal index As Integer) As Program
        Get
            Return mCol.Item(index)
        End Get
    End Property
    Public Sub Add(ByVal P As Program)
        mCol.Add(P)
    End Sub
End Class
