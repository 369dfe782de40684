''' <summary>
''' The warehouses of a company, indexed from 1 like Companys and Bus.
''' </summary>
<Serializable()> _
Public Class WareHouseSet
    Private mCol As New List(Of WareHouse)

    ''' <summary>
    ''' One WareHouse of company C per row of dtWarehouse (rows of table Warehouse).
    ''' </summary>
    Public Sub New(ByVal C As Company, ByVal dtWarehouse As DataTable)
        For i As Integer = 0 To dtWarehouse.Rows.Count - 1
            mCol.Add(New WareHouse(C, dtWarehouse.Rows(i)))
        Next
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property

    ''' <summary>
    ''' The index-th warehouse, from 1 to Count.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As WareHouse
        Get
            Return mCol(index - 1)
        End Get
    End Property
    ''' <summary>
    ''' The first warehouse whose Warehouse_ID is ID, or Nothing.
    ''' </summary>
    Public Function ItemByID(ByVal ID As Integer) As WareHouse
        For Each W As WareHouse In mCol
            If W.ID = ID Then Return W
        Next
        Return Nothing
    End Function
End Class
