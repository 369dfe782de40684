''' <summary>
''' The account books of a company or a business unit, one Ac_Book per row of Bu_Ac.
''' </summary>
Public Class Ac_Books
    Inherits List(Of Ac_Book)

    ''' <summary>
    ''' The books of a company: each row of dtBuAc (Bu_Ac joined with Bu) becomes a book of the
    ''' company's business unit with that Bu_ID.
    ''' </summary>
    Public Sub New(ByVal C As Company, ByVal dtBuAc As DataTable)
        MyBase.New()
        For i As Integer = 0 To dtBuAc.Rows.Count - 1
            Dim R As DataRow = dtBuAc.Rows(i)
            Add(New Ac_Book(C.GetBu(CLng(R("Bu_ID"))), R))
        Next
    End Sub

    ''' <summary>
    ''' The books of one business unit, from its Bu_Ac rows.
    ''' </summary>
    Public Sub New(ByVal iBu As Bu, ByVal dtBuAc As DataTable)
        MyBase.New()
        For i As Integer = 0 To dtBuAc.Rows.Count - 1
            Add(New Ac_Book(iBu, dtBuAc.Rows(i)))
        Next
    End Sub

    ''' <summary>
    ''' The book with that Ac_Book_ID, or Nothing when the list has none.
    ''' </summary>
    Public Function Get_Book_By_ID(ByVal Ac_Book_ID As Long) As Ac_Book
        For Each B As Ac_Book In Me
            If B.ID = Ac_Book_ID Then Return B
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The active book of that kind that was opened last (highest Ac_Book_ID), or Nothing.
    ''' </summary>
    Public Function Get_Active_Book(ByVal T As Ac_Book_Type) As Ac_Book
        Dim Found As Ac_Book = Nothing
        For Each B As Ac_Book In Me
            If B.Ac_Type = T AndAlso B.Active Then
                If Found Is Nothing OrElse B.ID > Found.ID Then Found = B
            End If
        Next
        Return Found
    End Function

    ''' <summary>
    ''' The book of the external warehouse W that business unit Bu_ID keeps there (an 在外仓库帐
    ''' book of that unit among the warehouse's books), the active one opened last if there are
    ''' several; Nothing when the unit keeps no book in W.
    ''' </summary>
    Public Function Get_Abroad_Warehouse_Ac_Book(ByVal W As WareHouse, ByVal Bu_ID As Integer) As Ac_Book
        Dim Found As Ac_Book = Nothing
        For Each B As Ac_Book In Me
            If B.Ac_Type = Ac_Book_Type.在外仓库帐 AndAlso B.Bu IsNot Nothing AndAlso B.Bu.ID = Bu_ID Then
                If Found Is Nothing _
                    OrElse (B.Active AndAlso Not Found.Active) _
                    OrElse (B.Active = Found.Active AndAlso B.ID > Found.ID) Then
                    Found = B
                End If
            End If
        Next
        Return Found
    End Function
End Class
