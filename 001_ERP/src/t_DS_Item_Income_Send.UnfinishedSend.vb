''' <summary>
''' The rest of t_DS_Item_Income_Send: the signed-in user's runs (ERP_RALDATEC.theRole).
''' </summary>
Partial Public Class t_DS_Item_Income_Send
    ''' <summary>
    ''' The signed-in user's latest run whose boxes are not all in stock yet (OP_Done not set),
    ''' to take up again; Nothing when there is none.
    ''' </summary>
    Public Shared Function Get_My_Last_Unfinished_Send() As t_DS_Item_Income_Send
        Dim dr As DataRow = ERP_Sql.PRow("Select Top 1 * From DS_Item_Income_Send Where Sender=@p0 And IsNull(OP_Done,0)=0 Order By Send_Time Desc, DIIS_ID Desc",
                                         ERP_RALDATEC.theRole.HR_ID)
        If dr Is Nothing Then Return Nothing
        Return New t_DS_Item_Income_Send(dr)
    End Function
End Class
