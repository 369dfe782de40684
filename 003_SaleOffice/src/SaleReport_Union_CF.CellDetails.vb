' Drills down from a cell of the summary grid fgMR to the detail rows behind that figure.
' fgMR_EnterCell reads CF_ID and PS_ID from the current row and dispatches on the column name to a
' ShowDetail_* routine that binds dgvRDetail. GetDetailDataTable maps largely the same names to
' GetDetail_* functions that return a table without binding it. GetDetail_InvLm builds the
' opening-balance detail: lot remainders from before the period start, followed by rows from an
' in-transit query.
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports DataControl
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports CellNotesVB

Partial Public Class SaleReport_Union_CF


#Region "展示明细数据"
    ''' <summary>
    ''' Skips column 0, rows 0 to 2, unbound or out-of-range rows, and grids without a CF_ID column;
    ''' the cell's column Name, not its caption, picks the detail view.
    ''' </summary>
    Public Sub fgMR_EnterCell()
        If fgMR Is Nothing OrElse (fgMR.Col <= 0 Or fgMR.Row <= 2) Then Return
        If fgMR.DataSource Is Nothing OrElse fgMR.Rows.Count <= fgMR.Row Then Return
        If fgMR.Cols.Contains("CF_ID") = False Then Return
        If IsDBNull(fgMR(fgMR.Row, "CF_ID")) Then Return
        ' A DBNull or zero CF_ID or PS_ID stops the lookup, so even columns that only use CF_ID,
        ' such as 转账 or 承兑, need a nonzero PS_ID on the row.
        If fgMR(fgMR.Row, "CF_ID") = 0 Then Return
        If IsDBNull(fgMR(fgMR.Row, "PS_ID")) Then Return
        If fgMR(fgMR.Row, "PS_ID") = 0 Then Return
        Dim CF_ID As Integer = fgMR(fgMR.Row, "CF_ID")
        Dim PS_ID As Integer = fgMR(fgMR.Row, "PS_ID")
        Dim fgMR_Col_Name As String = fgMR.Cols(fgMR.Col).Name
        Select Case fgMR_Col_Name
            Case "上月结余"
                ShowDetail_InvLm(CF_ID, PS_ID)
            Case "公司出库"
                ShowDetail_LocalOut(CF_ID, PS_ID)
            Case "配套入库"
                ShowDetail_GoodIn(CF_ID, PS_ID)
            Case "不合格入库"
                ShowDetail_NotGoodIn(CF_ID, PS_ID)
            Case "配套出库"
                ShowDetail_GoodOut(CF_ID, PS_ID)
            Case "备品出库"
                ShowDetail_BackOut(CF_ID, PS_ID)
            Case "零售出库"
                ShowDetail_RetailOut(CF_ID, PS_ID)
            Case "0公里"
                ShowDetail_NGOut(CF_ID, PS_ID)
            Case "三包"
                ShowDetail_WarrantIn(CF_ID, PS_ID)
            Case "其它"
                ShowDetail_OtherOut(CF_ID, PS_ID)
            Case "本月结余"
                ShowDetail_Inv(CF_ID, PS_ID)
            Case "合格结余"
                ShowDetail_Inv_Good(CF_ID, PS_ID)
            Case "不合格结余"
                ShowDetail_Inv_NotGood(CF_ID, PS_ID)
            Case "在途"
                ShowDetail_OnWay(CF_ID, PS_ID)
            Case "结算上月结余"
                ShowDetail_NotInvoicedLm(CF_ID, PS_ID)
            Case "结算本月入库"
                ShowDetail_GoodOut_BackOut(CF_ID, PS_ID)
            Case "结算数量"
                ShowDetail_InvoicedQty(CF_ID, PS_ID)
            ' 金额 opens the same invoiced-quantity detail as 结算数量, and 本月退件 below reuses the 不合格入库
            ' detail.
            Case "金额"
                ShowDetail_InvoicedQty(CF_ID, PS_ID)
            Case "本月退件"
                ShowDetail_NotGoodIn(CF_ID, PS_ID)
            Case "结算本月结余"
                ShowDetail_NotInvoiced(CF_ID, PS_ID)
            Case "应收款上月结余"
                ShowDetail_NotPayLM(CF_ID)
            Case "本月票额"
                ShowDetail_Invoiced(CF_ID)
            Case "转账"
                ShowDetail_Cash(CF_ID)
            Case "承兑"
                ShowDetail_Acceptance(CF_ID)
            Case "三包罚款"
                ShowDetail_Warrant_Money(CF_ID)
            Case "应收款本月结余"
                ShowDetail_NotPay(CF_ID)
            Case "累计入库"
                ShowDetail_SetIn_Accu(CF_ID, PS_ID)
            Case "累计出库"
                ShowDetail_SetOut_Accu(CF_ID, PS_ID)
            Case "本月出库金额"
                ' Unlike the other branches, this receives neither CF_ID nor PS_ID.
                Show_Sum_Customer_Month_Out_Value()
            Case "累计出库金额"
                ShowDetail_SetOut_Value_Accu(CF_ID)
            Case "累计结算数量"
                ShowDetail_Invoiced_Accu(CF_ID, PS_ID)
            Case "累计结算金额汇总"
                ShowDetail_Invoiced_Value_Accu(CF_ID)
            Case "累计回款"
                ShowDetail_Pay_Accu(CF_ID)
            Case "累计三包"
                ShowDetail_Punish_Accu(CF_ID)
            Case Else
                ' Any column without a detail view clears the detail grid, so stale rows from a
                ' previous cell are not left showing.
                dgvRDetail.DataSource = Nothing
        End Select
    End Sub


    ''' <summary>
    ''' Returns Nothing for names it does not map, including 公司出库 and 本月出库金额, so callers must test
    ''' for Nothing. 本月结余 goes to GetDetail_Inv_M here rather than through ShowDetail_Inv.
    ''' </summary>
    Private Function GetDetailDataTable(ByVal ColName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Select Case ColName
            Case "上月结余"
                Return GetDetail_InvLm(CF_ID, PS_ID)
            Case "配套入库"
                Return GetDetail_GoodIn(CF_ID, PS_ID)
            Case "不合格入库"
                Return GetDetail_NotGoodIn(CF_ID, PS_ID)
            Case "配套出库"
                Return GetDetail_GoodOut(CF_ID, PS_ID)
            Case "备品出库"
                Return GetDetail_BackOut(CF_ID, PS_ID)
            Case "零售出库"
                Return GetDetail_RetailOut(CF_ID, PS_ID)
            Case "0公里"
                Return GetDetail_NGOut(CF_ID, PS_ID)
            Case "三包"
                Return GetDetail_WarrantIn(CF_ID, PS_ID)
            Case "其它"
                Return GetDetail_OtherOut(CF_ID, PS_ID)
            Case "本月结余"
                Return GetDetail_Inv_M(CF_ID, PS_ID)
            Case "合格结余"
                Return GetDetail_Inv_Good(CF_ID, PS_ID)
            Case "不合格结余"
                Return GetDetail_Inv_NotGood(CF_ID, PS_ID)
            Case "在途"
                Return GetDetail_Inv_OnWay(CF_ID, PS_ID)
            Case "结算上月结余"
                Return GetDetail_NotInvoicedLm(CF_ID, PS_ID)
            Case "结算本月入库"
                Return GetDetail_GoodOut_BackOut(CF_ID, PS_ID)
            Case "结算数量"
                Return GetDetail_InvoicedQty(CF_ID, PS_ID)
            Case "金额"
                Return GetDetail_InvoicedQty(CF_ID, PS_ID)
            Case "本月退件"
                Return GetDetail_NotGoodIn(CF_ID, PS_ID)
            Case "结算本月结余"
                Return GetDetail_NotInvoiced(CF_ID, PS_ID)
            Case "应收款上月结余"
                Return GetDetail_NotPayLM(CF_ID)
            Case "本月票额"
                Return GetDetail_Invoiced(CF_ID)
            Case "转账"
                Return GetDetail_Cash(CF_ID)
            Case "承兑"
                Return GetDetail_Acceptance(CF_ID)
            Case "三包罚款"
                Return GetDetail_Warrant_Money(CF_ID)
            Case "应收款本月结余"
                ' This case binds dgvRDetail as a side effect and still returns Nothing.
                ShowDetail_NotPay(CF_ID)
                Return Nothing
            Case "累计入库"
                Return GetDetail_SetIn_Accu(CF_ID, PS_ID)
            Case "累计出库"
                Return GetDetail_SetOut_Accu(CF_ID, PS_ID)
            Case "累计出库金额"
                Return GetDetail_SetOut_Value_Accu(CF_ID)
            Case "累计结算数量"
                Return GetDetail_Invoiced_Accu(CF_ID, PS_ID)
            Case "累计结算金额汇总"
                Return GetDetail_Invoiced_Value_Accu(CF_ID)
            Case "累计回款"
                Return GetDetail_Pay_Accu(CF_ID)
            Case "累计三包"
                Return GetDetail_Punish_Accu(CF_ID)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Builds the start of a SQL select list: two quoted literals aliased 事业部 and 客户, e.g. " 'A' As
    ''' 事业部, 'B' As 客户, ". The trailing comma means the caller must append at least one more column.
    ''' Each name passes through DC.Y first.
    ''' </summary>
    Public Function Get_CF_CC(ByVal CF_ID As Integer) As String
        Dim Str As String
        Dim CF As New ERP.t_Customer_Facility(CF_ID)

        Str = " '" & DC.Y(iBu.CC.f_CC_Name) & "' As 事业部, '" & DC.Y(CF.f_CF_Chinese_Name) & "' As 客户, "
        Return Str
    End Function


#Region "期初"
    ''' <summary>
    ''' The source is reset to Nothing before rebinding so the previous view's columns do not
    ''' linger. Formatting runs after binding and applies only to the two quantity columns:
    ''' thousands separators and at most two decimals. If the getter returns Nothing, the grid stays
    ''' empty.
    ''' </summary>
    Private Sub ShowDetail_InvLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim DT As DataTable = GetDetail_InvLm(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Returns Nothing when no account book is found for this business unit and customer. In that
    ''' case the in-transit rows are not fetched either.
    ''' </summary>
    Private Function GetDetail_InvLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim M1_Begin As Date = Get_SD()
        Dim Book As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If Book Is Nothing Then Return Nothing
        ' Nets Ac_IO*Ac_Quantity per lot over status IDs 101, 102, 106 and 107, before M1_Begin,
        ' for this PS_ID. Only lots with a nonzero net are kept; for example, +100 in and -60 out
        ' leaves 40. These are joined to the lot table for date, original quantity and
        ' description, and to LotStatus for the status text. Lots are limited to those whose
        ' Des_ID is this customer.
        Dim Str As String = "select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量," & _
                " LotStatus.LotStatus As 状态,L.LotDescription As 描述" & _
                " from " & _
                " (Select LotID, " & _
                " Sum(Ac_IO*Ac_Quantity) As Qty From [" & Book.Ac_Table & "] " & _
                " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ") " & _
                " And Ac_Date< '" & M1_Begin & "' And PS_ID= " & PS_ID & _
                " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                " Where L.Des_ID=" & CF_ID
        ' A year and month are derived from the first day of Ye/Mo through DC.GetLM_Ye and
        ' DC.GetLM_Mo. They feed the in-transit query below.
        Dim LmYe As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LmMo As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))
        Dim Tmp_DT1 As DataTable = DC.GetTable(ShowDetail_OnWay_Detail_V3(LmYe, LmMo, CF_ID, PS_ID), True)
        ' The lot query's aliases define the schema of the returned table; in-transit rows are
        ' added into that schema.
        Dim Tmp_DT2 As DataTable = DC.GetTable(Str, True)
        Dim I As Integer
        Dim R As DataRow
        ' Each in-transit row is mapped onto the lot columns. Ship date becomes 入库日期, shipped
        ' quantity 原批次数量, in-transit quantity 剩余数量, the literal 在途 the status, and the tracking
        ' number the description. They follow the lot rows.
        For I = 0 To Tmp_DT1.Rows.Count - 1
            R = Tmp_DT1.Rows(I)
            Dim NewR As DataRow = Tmp_DT2.NewRow
            NewR("入库日期") = R("发货日期")
            NewR("原批次数量") = R("发货数")
            NewR("剩余数量") = R("在途数量")
            NewR("状态") = "在途"
            NewR("描述") = R("跟踪号")
            Tmp_DT2.Rows.Add(NewR)
        Next
        Return Tmp_DT2
    End Function
#End Region
#End Region
End Class
