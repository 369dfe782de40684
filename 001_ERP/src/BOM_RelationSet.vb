''' <summary>
''' The BOM lines under one material (Material.BOM_Relations). Wraps a VB Collection, so indexes
''' start at 1.
''' </summary>
<Serializable()> Public Class BOM_RelationSet
    Private mCol As Collection

    Public Sub New()
        mCol = New Collection
    End Sub
    Public Sub Add(ByVal R As BOM_Relation)
        mCol.Add(R)
    End Sub
End Class
