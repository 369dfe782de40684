''' <summary>
''' The suppliers of a company, indexed from 1 like WareHouseSet, or by key.
''' </summary>
<Serializable()> _
Public Class SupplierSet
    Private mCol As New List(Of Supplier)
    Private mKeys As New Dictionary(Of String, Supplier)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Adds S at the end, or before / after the supplier at the given position (from 1) or of
    ''' the given key. Key, when given, must be new.
    ''' </summary>
    Public Sub Add(ByVal S As Supplier, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        If Key IsNot Nothing Then mKeys.Add(Key, S)
        If Before IsNot Nothing Then
            mCol.Insert(Position(Before), S)
        ElseIf After IsNot Nothing Then
            mCol.Insert(Position(After) + 1, S)
        Else
            mCol.Add(S)
        End If
    End Sub
    Private Function Position(ByVal Where As Object) As Integer
        If TypeOf Where Is String Then Return mCol.IndexOf(mKeys(CStr(Where)))
        Return CInt(Where) - 1
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property

    ''' <summary>
    ''' The index-th supplier, from 1 to Count.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Supplier
        Get
            Return mCol(index - 1)
        End Get
    End Property
End Class
