' Checks the sales report grid for calculation mismatches and saves or reloads the company's
' monthly report. MarkNotMatchInvoiceNot reads each data row of fgReport and applies the "CalErr"
' style to the same row index in fgCF. Save and Load both build a t_Sale_Report from the company,
' cost center and business-unit IDs, Ye, Mo and the Assemble type. Save writes dtMR and
' CurrencyList, and Load reads them back. Both set Current_SR.
Imports DataControl
Imports System.Math
Imports ERP
Partial Public Class SaleReport2018_Company

    Public Sub MarkNotMatchInvoiceNot()


        With Me.fgReport
            If .Cols.Contains("结算数量") And .Cols.Contains("含税单价") And .Cols.Contains("金额") Then
                Dim cIdx_二次校验结果 As Integer = fgCF.Cols("金额").Index
                For r As Integer = .Rows.Fixed To .Rows.Count - 1

                    Dim Qty As Object = .Item(r, "结算数量")
                    Dim uPrice As Object = .Item(r, "含税单价")
                    Dim Amount As Object = .Item(r, "金额")
                    ' A row is flagged only when all three values are positive and quantity times
                    ' unit price differs from the amount by more than 1. For example, 10 × 2.5 =
                    ' 25 passes against an amount of 26 but is marked against 27.
                    If DC.Isnull(uPrice, 0) > 0 _
                        And DC.Isnull(Qty, 0) > 0 And DC.Isnull(Amount, 0) > 0 _
                        AndAlso Math.Abs(Qty * uPrice - Amount) > 1 Then
                        fgCF.SetCellStyle(r, cIdx_二次校验结果, "CalErr")
                    End If

                Next
            End If
            '纪阶段报表中标出钉子，以保证更方便的核对每个明细之间的关联关系
            If .Cols.Contains("累计结算数量") And .Cols.Contains("期初未结算数量") And .Cols.Contains("结算本月结余") And .Cols.Contains("累计出库") Then
                ' This table holds the refund quantities not yet invoiced for Ye and Mo. Each row
                ' looks up its own value by CF_ID and PS_ID to complete the balance equation.
                Dim dtNIR As DataTable = DC.GetTable(SQL_Not_Invoiced_Refund_Qty(Ye, Mo, t_Sale_Report.SettleScope.Company_Segement_End_Date_Sold_Qty), True)
                Dim dic结算结余 As Integer = .Cols("结算本月结余").Index
                For r As Integer = .Rows.Fixed To .Rows.Count - 1
                    Dim ps_id As Integer = CInt(.Item(r, "PS_ID"))
                    Dim cf_id As Integer = CInt(.Item(r, "CF_ID"))
                    Dim 期初结存 As Decimal = DC.Isnull(.Item(r, "期初未结算数量"), 0)
                    Dim 出库数量 As Decimal = DC.Isnull(.Item(r, "累计出库"), 0)
                    Dim 结算数量 As Decimal = DC.Isnull(.Item(r, "累计结算数量"), 0)
                    Dim 结算月末结余 As Decimal = DC.Isnull(.Item(r, "结算本月结余"), 0)
                    Dim 本月退回结算数量 As Decimal = DC.Isnull(DC.Find_In_Table(dtNIR, "CF_ID,PS_ID", New Object() {cf_id, ps_id}, "Qty"), 0)
                    ' Opening balance plus outbound plus refunds minus settled should equal the
                    ' month-end balance within 1. For example, 5 + 20 + 2 − 18 = 9 against a
                    ' stored balance of 7 is marked.
                    If Abs(期初结存 + 出库数量 + 本月退回结算数量 - 结算数量 - 结算月末结余) > 1 Then
                        fgCF.SetCellStyle(r, dic结算结余, "CalErr")

                        ' The note lists each term and the computed total next to the stored
                        ' balance, so the mismatch can be read from the cell itself.
                        Dim Explain As String = "期初数 " + Format(期初结存, "###,###,###,###,###,##0.##") + " + 销售出库 " &
                                                  DC.FormatDot2(出库数量) & " + 退货 " &
                                                  Format(本月退回结算数量, "###,###,###,###,###,##0.##") & " - 开票 " &
                                                  DC.FormatDot2(结算数量) & " = " &
                                                  DC.FormatDot2(期初结存 + 出库数量 + 本月退回结算数量 - 结算数量) &
                                                  " <> 结算结余 " & DC.FormatDot2(结算月末结余)
                        Dim cNote As New CellNotesVB.CellNote(Explain)
                        fgCF.SetUserData(r, dic结算结余, cNote)

                    End If
                Next
            End If

        End With
    End Sub

    Public Sub Save()
        Dim sr As New t_Sale_Report
        sr.Fill_New_Report(iBu.Company.ID, 0, iBu.CC_ID, iBu.ID, 0, Ye, Mo, t_Sale_Report.SaleReportType.Assemble, dtMR, CurrencyList)


        Dim opResult As Op = t_Sale_Report.Save_New_Report(sr)
        ' When the result is Nothing, Current_SR stays unchanged and no message appears.
        If opResult IsNot Nothing Then
            Me.Current_SR = opResult.OP_Result_Object
            MsgBox("报表已经保存", , "销售月报")
        End If
    End Sub
    ' Public Delegate Sub SR_ShownEventHandler()  ' repeat; declared in the SR_Shown event of SaleReport2018_Company.vb

    Friend Function Load() As Boolean
        Dim sr As New ERP.t_Sale_Report
        sr.Fill_New_Report(iBu.Company.ID, 0, iBu.CC_ID, iBu.ID, 0, Ye, Mo, t_Sale_Report.SaleReportType.Assemble, Nothing, Nothing)
        ' On success, the loaded product table and currency list replace dtMR and CurrencyList
        ' before Load_Sale_Report redraws the grids.
        If sr.Load() Then
            _CF_ID = 0
            dtMR = sr.dtProduct
            Me.CurrencyList = sr.CurrencyList
            ' This expects at least one currency; the first one in the list becomes the displayed
            ' currency.
            Me.ShowCurrency = Me.CurrencyList(0)
            Load_Sale_Report()
            Me.fgCF.Enabled = True
            Me.fgPro.Enabled = True
            Show_Process("当前加载报表，保存者:" + sr.f_Editor_Name + "@" + CStr(sr.f_Insert_Time))
            Current_SR = sr
            Return True

        End If
        ' This is reached when sr.Load fails, leaving the grids, dtMR and Current_SR as they were.
        Return False
    End Function
End Class
