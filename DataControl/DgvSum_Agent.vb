''' <summary>
''' Agent that sums the selected cells of a DataGridView. Forms only declare a field of this type.
''' </summary>
Public Class DgvSum_Agent
End Class
