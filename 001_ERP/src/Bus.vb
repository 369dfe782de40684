''' <summary>
''' The business units of a company, indexed from 1 like Companys.
''' </summary>
<Serializable()> _
Public Class Bus
    Private mCol As New List(Of Bu)

    ''' <summary>
    ''' One Bu per row of dtBu (rows of table Bu), each with its storage and box definitions taken
    ''' from the dictionaries by Bu_ID.
    ''' </summary>
    Public Sub New(ByVal C As Company, ByVal dtBu As DataTable,
                   ByVal dtAsPart As Dictionary(Of Integer, t_Account_Storage_Part_Definition),
                   ByVal dtApPart2 As Dictionary(Of Integer, t_Account_Storage_Part2_Definition),
                   ByVal dtBuPartBox As Dictionary(Of Integer, t_Bu_Part_Box_Definition))
        For i As Integer = 0 To dtBu.Rows.Count - 1
            mCol.Add(New Bu(C, dtBu.Rows(i), dtAsPart, dtApPart2, dtBuPartBox))
        Next
    End Sub
    ''' <summary>
    ''' One Bu per row of dtBu that belongs to company C (dtBu may hold the units of every company).
    ''' </summary>
    Public Sub New(ByVal C As Company, ByVal dtBu As DataTable)
        For i As Integer = 0 To dtBu.Rows.Count - 1
            Dim dr As DataRow = dtBu.Rows(i)
            If dtBu.Columns.Contains("Company_ID") AndAlso Not IsDBNull(dr("Company_ID")) AndAlso CInt(dr("Company_ID")) <> C.ID Then Continue For
            mCol.Add(New Bu(C, dr, Nothing, Nothing, Nothing))
        Next
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property
    ''' <summary>
    ''' The index-th unit, from 1 to Count.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Bu
        Get
            Return mCol(index - 1)
        End Get
    End Property
End Class
