' Fills the product grid for one CF_ID in the currently shown currency from the month report table
' dtMR, formats it and raises SR_Shown. It also styles report cells whose price has no current
' price entry, whose quantity times price does not match the amount, or whose settlement balance
' does not reconcile, attaching the calculation as a cell note. Save packs dtMR and CurrencyList
' into a t_Sale_Report and stores it. Load fills one with the same keys, reads it back and
' replaces dtMR, CurrencyList and ShowCurrency before rebuilding the view.
Imports C1.Win.C1FlexGrid
Imports DataControl
Imports DataControl.C_Data
Imports C1.Win.C1Command
Imports ERP
Imports CellNotesVB


Partial Public Class SaleReport2018_AW


#Region "Some Functions to Show Report"
    Public Shadows Event SR_Shown As SR_ShownEventHandler

    Public Sub ShowPart_fgPro(CF_ID As Long)

        Dim dtP As DataTable
        Dim CurrentCurrencyID As Integer

        CurrentCurrencyID = ShowCurrency.f_CID

        ' The filter combines both keys, e.g. CF_ID 12 and currency 2 give "CF_ID=12 And
        ' Currency=2"; ShowCurrency must already be set.
        dtP = DC.SelectTable_OriginalOrder(dtMR, "CF_ID=" & CF_ID & " And Currency=" & CurrentCurrencyID)
        ' When fgPro is Nothing the table is fetched but nothing is shown and SR_Shown is not
        ' raised.
        If fgPro IsNot Nothing Then

            fgPro.DataSource = dtP

            SetupColumnHeader(fgPro)
            Merge_Data(fgPro)      ' Sum Column
            Format_Data(fgPro)
            Format_Data_CF(fgPro)
            Hide_Sum_Cols(fgPro)


            ' Quantity and amount columns keep at most two decimals with thousands grouping, so
            ' 1234.5 shows as "1,234.5".
            C1_Common.CCommon.cfg_Format_Columns(fgPro, "上月结余,上月结余金额," & _
                                                 "公司出库,配套入库,客户退件给公司,外库退件给公司,本月入库小计,本月入库金额,其它入库," & _
                                                 "配套出库,备品出库,提取客户退件,客户提取小计,客户提取金额,零售出库,组装分拆,其它出库," & _
                                                 "结余客户退件,本月结余,合格结余,不合格结余,在途,库存金额," & _
                                                 "结算上月结余,结算上月结余金额,结算本月入库,结算数量,结算金额,结算价差金额,销售调整数量,销售调整金额,其它发票金额,结算金额小计," & _
                                                 "结算本月结余,结余金额," & _
                                                 "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余," & _
                                                 "累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额,累计回款,累计三包", _
                                                 "###,###,###,###,###,##0.##")

            ' Unit prices allow up to ten decimals so small prices are not rounded away.
            C1_Common.CCommon.cfg_Format_Columns(fgPro, "含税单价,不含税单价", "###,###,###,###,###,##0.##########")
            CFSubTotal(fgPro)

            ' Raised only after the grid is bound, formatted and subtotalled.
            RaiseEvent SR_Shown()
        End If
    End Sub
    Public Sub MarkObsoletePrice()
        If fgReport.Cols.Contains("含税单价") = False Then Exit Sub


        Dim dtP As DataTable
        dtP = DC.GetTable(SQL_Get_Price(), True)

        Dim index_col_Price As Integer = fgReport.Cols("含税单价").Index
        For i As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
            Dim PS_ID As Integer, CF_ID As Integer
            PS_ID = fgReport(i, "PS_ID")
            CF_ID = fgReport(i, "CF_ID")

            ' A row is marked when it shows a positive price but the price lookup for its CF_ID
            ' and PS_ID gives 0.001 or less; e.g. price 5.2 with lookup 0 is marked, while a null
            ' price counts as 0 and is never marked.
            If DC.Isnull(fgReport(i, index_col_Price), 0) > 0 AndAlso _
                CDbl(Get_PS_Price(dtP, CF_ID, PS_ID)) <= 0.001 Then
                'Mark Obsolete Price
                fgCF.SetCellStyle(i, index_col_Price, "ObsoletePrice")
            End If
        Next
    End Sub
    Public Sub MarkNotMatchInvoiceNot()
        Dim index_col As Integer
        Dim i As Integer

        If fgReport.Cols.Contains("结算数量") And fgReport.Cols.Contains("含税单价") And fgReport.Cols.Contains("金额") Then
            index_col = fgCF.Cols("金额").Index
            With fgReport
                For i = .Rows.Fixed To .Rows.Count - 1

                    Dim Qty, Price, Amount
                    Qty = fgReport(i, "结算数量")
                    Price = fgReport(i, "含税单价")
                    Amount = fgReport(i, "金额")

                    ' All three values must be positive, and a difference of up to 1 is tolerated:
                    ' qty 3, price 10.5, amount 30 differ by 1.5 and are marked.
                    If DC.Isnull(Price, 0) > 0 And DC.Isnull(Qty, 0) > 0 And DC.Isnull(Amount, 0) > 0 _
                       AndAlso Math.Abs(Qty * Price - Amount) > 1 Then
                        fgCF.SetCellStyle(i, index_col, "CalErr")
                    End If

                Next
            End With
        End If

        '2.2. Mark Total Qty <> Qty of Cal Until This Month
        If fgReport.Cols.Contains("累计结算数量") And fgReport.Cols.Contains("期初未结算数量") And _
            fgReport.Cols.Contains("结算本月结余") And fgReport.Cols.Contains("累计出库") Then

            Dim dt As DataTable
            ' Return quantities not yet invoiced for the report's year and month, looked up per
            ' CF_ID and PS_ID; a missing row counts as 0.
            dt = DC.GetTable(SQL_Not_Invoiced_Refund_Qty(Ye, Mo), True)
            index_col = fgReport.Cols("结算本月结余").Index
            With fgReport
                For i = .Rows.Fixed To .Rows.Count - 1
                    Dim PS_ID As Integer, CF_ID As Integer, Old_Qty As Decimal, Saled_Qty As Decimal, Total_Invoice_Qty As Decimal, Cur_Inv_Qty As Decimal
                    PS_ID = fgReport(i, "PS_ID")
                    CF_ID = fgReport(i, "CF_ID")

                    Old_Qty = DC.Isnull(fgReport(i, "期初未结算数量"), 0)
                    Saled_Qty = DC.Isnull(fgReport(i, "累计出库"), 0)
                    Total_Invoice_Qty = DC.Isnull(fgReport(i, "累计结算数量"), 0)
                    Cur_Inv_Qty = DC.Isnull(fgReport(i, "结算本月结余"), 0)
                    Dim Total_Return_Qty As Decimal
                    Total_Return_Qty = DC.Isnull(DC.Find_In_Table(dt, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)

                    ' Opening uninvoiced plus cumulative out plus returns minus cumulative
                    ' invoiced must equal the settlement balance within 1; e.g. 10 + 50 + 2 - 40 =
                    ' 22 against a balance of 20 is marked.
                    If Math.Abs(Old_Qty + Saled_Qty + Total_Return_Qty - Total_Invoice_Qty - Cur_Inv_Qty) > 1 Then
                        fgCF.SetCellStyle(i, index_col, "CalErr")

                        Dim Notes_Invice As String
                        Notes_Invice = "期初数 " & Format(Old_Qty, "###,###,###,###,###,##0.##") & " + 销售出库 " & DC.FormatDot2(Saled_Qty) & " + 退货 " & Format(Total_Return_Qty, "###,###,###,###,###,##0.##") & " - 开票 " & DC.FormatDot2(Total_Invoice_Qty) & _
                        " = " & DC.FormatDot2(Old_Qty + Saled_Qty + Total_Return_Qty - Total_Invoice_Qty) & _
                        " <> 结算结余 " & DC.FormatDot2(Cur_Inv_Qty)
                        Dim oNote As New CellNote(Notes_Invice)
                        ' The note spelling out the sum is stored as the cell's user data.
                        fgCF.SetUserData(i, index_col, oNote)
                    End If

                Next
            End With
        End If

    End Sub
#End Region


#Region "Save/Get Report"
    Sub Save()
        Dim s As New t_Sale_Report
        s.Fill_New_Report(iBu.Company.ID, AW.IDValue, iBu.CC_ID, iBu.ID, iBook.ID, Ye, Mo, _
                   t_Sale_Report.SaleReportType.MonthReport, dtMR, CurrencyList)

        Dim saveResult As Op
        saveResult = t_Sale_Report.Save_New_Report(s)
        ' When the save returns Nothing, no message is shown and Current_SR keeps its previous
        ' value.
        If saveResult IsNot Nothing Then
            Current_SR = saveResult.OP_Result_Object
            MsgBox("报表已经保存", , "销售月报")
        End If

    End Sub
    Friend Sub Load()
        Dim sr As New t_Sale_Report

        ' Same keys as Save but no table or currencies, so the report object only identifies what
        ' to load.
        sr.Fill_New_Report(iBu.Company.ID, AW.IDValue, iBu.CC_ID, iBu.ID, iBook.ID, Ye, Mo, _
                     t_Sale_Report.SaleReportType.MonthReport, Nothing, Nothing)

        If sr.Load() Then
            dtMR = sr.dtProduct
            CurrencyList = sr.CurrencyList

            ' The first currency in the loaded list becomes the one ShowPart_fgPro filters by.
            ShowCurrency = CurrencyList(0)


            Load_Sale_Report()
            ' The grids are enabled only after a successful load.
            fgCF.Enabled = True
            fgPro.Enabled = True

            Me.Show_Process("当前加载报表，保存者:" & sr.f_Editor_Name & "@" & sr.f_Insert_Time)
            Current_SR = sr
        End If
    End Sub
#End Region

    ''' <summary>
    ''' SR_Shown carries no arguments.
    ''' </summary>
    Public Delegate Sub SR_ShownEventHandler()

End Class
