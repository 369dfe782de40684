''' <summary>
''' Table: Sale_Report_Col_Des. The note a user writes for a column of the sale reports, one row per
''' column name (the grid column's Name); every report that shows a column of that name shows the same note.
''' </summary>
Public Class t_Sale_Report_Col_Des

    ''' <summary>
    ''' The note kept for the column ColName; "" when none is kept.
    ''' </summary>
    Public Shared Function Get_Col_Des(ByVal ColName As String) As String
        Dim dr As DataRow = ERP_Sql.PRow("Select Top 1 Col_Des From Sale_Report_Col_Des Where Col_Name=@p0", DC.NotNull(ColName))
        If dr Is Nothing Then Return ""
        Return DC.NotNull(dr("Col_Des"))
    End Function

    ''' <summary>
    ''' Keeps Des as the note of the column ColName: the row of that column is updated, or made when
    ''' there is none yet.
    ''' </summary>
    Public Shared Sub Update_Col_Des(ByVal ColName As String, ByVal Des As String)
        If ERP_Sql.PExec("Update Sale_Report_Col_Des Set Col_Des=@p1 Where Col_Name=@p0", ColName, Des) = 0 Then
            ERP_Sql.PExec("Insert Into Sale_Report_Col_Des (Col_Name,Col_Des) Values (@p0,@p1)", ColName, Des)
        End If
    End Sub

End Class
