Imports DataControl

''' <summary>
''' The titles of an account book: every row of table Ac_Title, in Ac_Title_ID order, each bound to
''' the book (Ac_Title.Ac_Book).
''' </summary>
Public Class Ac_Titles
    Inherits List(Of Ac_Title)

    Public Sub New(ByVal Book As Ac_Book)
        MyBase.New()
        Dim dt As DataTable = DC.GetTable("Select * From Ac_Title Order By Ac_Title_ID", True)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim T As New Ac_Title(dt.Rows(i))
            T.Ac_Book = Book
            Add(T)
        Next
    End Sub
End Class
