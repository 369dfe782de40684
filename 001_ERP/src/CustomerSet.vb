''' <summary>
''' The customers of a company. Wraps a VB Collection, so indexes start at 1.
''' </summary>
<Serializable()> Public Class CustomerSet
    Private mCol As Collection

    Public Sub New()
        mCol = New Collection
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal index As Integer) As Customer
        Get
            Return mCol.Item(index)
        End Get
    End Property
    ''' <summary>
    ''' Adds C; Key, Before and After as in Collection.Add (all may be left out).
    ''' </summary>
    Public Sub Add(ByVal C As Customer, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        mCol.Add(C, Key, Before, After)
    End Sub
End Class
