''' <summary>
''' The rest of t_Supplier_Manu_Middle_Box: the box's stock and movements in a business unit (Bu).
''' </summary>
Partial Public Class t_Supplier_Manu_Middle_Box
    ''' <summary>Whether the middle box has a stock row in the unit's Middle box table.</summary>
    Public Function Check_Bu_Box_Inv_Exist(B As Bu) As Boolean
        If B.Part_Box_Definition Is Nothing Then Return False
        Return B.Part_Box_Definition.Get_Box_Inv_Info(Me).IDValue > 0
    End Function

    ''' <summary>Whether the middle box is in the unit's stock with nothing left in it.</summary>
    Public Function Check_Box_Inv_Empty(B As Bu) As Boolean
        If B.Part_Box_Definition Is Nothing Then Return False
        Dim Inv = B.Part_Box_Definition.Get_Box_Inv_Info(Me)
        Return Inv.IDValue > 0 AndAlso (Inv.f_Empty OrElse Inv.f_Left_Qty <= 0)
    End Function

    ''' <summary>
    ''' Issues of the middle box to production lines of the unit that the line has not signed for
    ''' yet (MPIWC_ISS rows not Accepted).
    ''' </summary>
    Public Function Get_Iss_Open(B As Bu) As DataTable
        Return ERP_Sql.PTable("Select I.MI_ID, I.MIS_ID, I.MPIWC_ID, P_WC.WC_Name As 生产线, I.LotNo As 批次, I.Qty As 数量, I.Unit As 单位, " &
                           "I.ISS_Moment As 投料时刻, I.Issuer_name As 投料员 From MPIWC_ISS As I Left Join P_WC On P_WC.WC_ID=I.WC_ID " &
                           "Where I.Bu_ID=@p0 And I.SMM_ID=@p1 And IsNull(I.Accepted,0)=0 Order By I.ISS_Moment", B.ID, f_SMM_ID)
    End Function

    ''' <summary>
    ''' The unit's deliveries that sent the middle box out for repair and have not come back
    ''' (WSS_Case Rework, not DII_Reworked).
    ''' </summary>
    Public Function Get_Out_Rework(B As Bu) As DataTable
        Return ERP_Sql.PTable("Select D.DII_ID, D.DII_Date As 日期, D.Supplier_Name As 维修方, D.DII_Qty As 数量, D.DII_Unit As 单位 " &
                           "From DS_Item_Income_Item As DI Inner Join DS_Item_Income As D On D.DII_ID=DI.DII_ID " &
                           "Where DI.Bu_ID=@p0 And DI.SMM_ID=@p1 And D.WSS_Case=@p2" &
                           " And IsNull(D.DII_Reworked,0)=0 And IsNull(D.Deleted,0)=0 Order By D.DII_Date", B.ID, f_SMM_ID, CInt(t_DS_Item_Income_Case.enWSS_Case.Rework))
    End Function
End Class
