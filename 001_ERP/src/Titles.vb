''' <summary>
''' All titles of table Ac_Title, keyed by their Ac_Title_ID as text (Company.GetTitle looks a title
''' up with Titles.Item(CStr(TitleID))).
''' </summary>
Public Class Titles
    Private ReadOnly mItems As New Dictionary(Of String, Title)

    ''' <summary>
    ''' One Title per row of the table (Select * From Ac_Title).
    ''' </summary>
    Public Sub New(ByVal dt As DataTable)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim T As New Title(dt.Rows(i))
            mItems(CStr(T.ID)) = T
        Next
    End Sub

    ''' <summary>
    ''' The title with that ID, or Nothing when the table has none.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As Title
        Get
            Dim T As Title = Nothing
            If mItems.TryGetValue(Key, T) Then Return T
            Return Nothing
        End Get
    End Property
End Class
