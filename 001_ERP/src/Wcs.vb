''' <summary>
''' The work centres of a company, indexed from 1 like WareHouseSet.
''' </summary>
<Serializable()> _
Public Class Wcs
    Private mCol As New List(Of Wc)

    ''' <summary>
    ''' One Wc of company C per row of dtWc (rows of table P_WC).
    ''' </summary>
    Public Sub New(ByVal C As Company, ByVal dtWc As DataTable)
        For i As Integer = 0 To dtWc.Rows.Count - 1
            mCol.Add(New Wc(C, dtWc.Rows(i)))
        Next
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property

    ''' <summary>
    ''' The index-th work centre, from 1 to Count.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Wc
        Get
            Return mCol(index - 1)
        End Get
    End Property
End Class
