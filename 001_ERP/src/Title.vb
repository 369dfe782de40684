''' <summary>
''' A title as a company keeps it (Company.Titles, Company.GetTitle): an Ac_Title read from its row
''' of table Ac_Title, not bound to a book.
''' </summary>
Public Class Title
    Inherits Ac_Title

    Public Sub New(ByVal R As DataRow)
        MyBase.New(R)
    End Sub
End Class
