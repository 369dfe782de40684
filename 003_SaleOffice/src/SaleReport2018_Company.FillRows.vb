' Fills one report DataRow per customer (CF_ID) and part (PS_ID) for a monthly sales report,
' copying quantities and amounts from many pre-queried DataTables into columns named in Chinese.
' Fill_Dr_IO builds stock movement columns, Fill_Dr_Invoice builds settlement columns, Fill_Dr_Pay
' builds per-customer payment columns, and Fill_Dr_Accu builds cumulative totals. Fill_Dr_Invoice
' reads "备品出库", "配套出库" and "客户提取小计", which only Fill_Dr_IO writes, so it must run after Fill_Dr_IO
' on the same row. Is_AW_CF decides several branches, so the two customer kinds get differently
' derived columns.
Imports DataControl.DC

Partial Public Class SaleReport2018_Company

    Public Sub Fill_Dr_IO(dr As DataRow, CF_ID As Integer, PS_ID As Integer, PPr As Decimal, _
                            PNT As Decimal, BackupPrice As Decimal, dtOnwayLm As DataTable, _
                            dtInvLm As DataTable, dtLocalOut As DataTable, dtIO As DataTable, dtOnWay As DataTable, _
                            dtLocalCFReturn As DataTable, dtLocalAWReturn As DataTable, dtInv As DataTable)
        Dim OnwayLm, InvLm, SetIn, OnWay As Decimal
        OnwayLm = Isnull(Find_In_Table(dtOnwayLm, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
        InvLm = Isnull(Find_In_Table(dtInvLm, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)

        ' When neither check passes, "上月结余" and its amount are left as the row already holds them.
        If Is_AW_CF_Lm(CF_ID) Then
            dr("上月结余") = OnwayLm + InvLm

            ' The Format pattern yields a string with thousands separators and at most two
            ' decimals, e.g. 1234.567 becomes "1,234.57" and 0 becomes "0".
            dr("上月结余金额") = Format(Isnull(dr("上月结余"), 0) * PPr * 1, "###,###,###,###,###,##0.##")
        ElseIf Is_AW_CF(CF_ID) Then
            dr("上月结余") = OnwayLm

            dr("上月结余金额") = Format(Isnull(dr("上月结余"), 0) * PPr * 1, "###,###,###,###,###,##0.##")
        End If
        '1公司出库
        '===================
        dr("公司出库") = Find_In_Table(dtLocalOut, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
        SetIn = Isnull(Find_In_Table(dtIO, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "SetIn"), 0)
        OnWay = Isnull(Find_In_Table(dtOnWay, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)
        ' Last month's in-transit quantity is removed and this month's added, e.g. SetIn 100,
        ' OnwayLm 20, OnWay 30 gives 110.
        dr("配套入库") = SetIn - OnwayLm + OnWay
        '2客户退件给公司
        '==============
        dr("客户退件给公司") = Find_In_Table(dtLocalCFReturn, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
        '3外库退件给公司
        '===============
        dr("外库退件给公司") = Find_In_Table(dtLocalAWReturn, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "Qty")

        ' PlusNullable is used here instead of "+" because the three lookups are stored without an
        ' Isnull fallback.
        dr("本月入库小计") = PlusNullable(dr("公司出库"), dr("客户退件给公司"), dr("外库退件给公司"))
        dr("本月入库金额") = FormatDot2(MutitudeNullable(dr("本月入库小计"), PPr))

        dr("其它入库") = Isnull(Find_In_Table(dtIO, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "OtherIn"), 0)


        ' For non-AW customers the set-out quantity is the same dtLocalOut Qty already stored in
        ' "公司出库".
        If Is_AW_CF(CF_ID) Then
            dr("配套出库") = Find_In_Table(dtIO, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")
        Else
            dr("配套出库") = Find_In_Table(dtLocalOut, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
        End If

        dr("备品出库") = Find_In_Table(dtIO, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
        dr("零售出库") = Find_In_Table(dtIO, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "RetailOut")
        If Is_AW_CF(CF_ID) Then
            dr("提取客户退件") = Find_In_Table(dtIO, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "NGIn")
        Else
            ' Non-AW customers reuse the customer-return figure as the extracted-return figure.
            dr("提取客户退件") = dr("客户退件给公司")
        End If
        '7客户提取小计
        '=============

        dr("客户提取小计") = PlusNullable(PlusNullable(dr("配套出库"), dr("备品出库")), dr("提取客户退件"))

        ' Spare-part units are priced at BackupPrice, not PPr, e.g. SetOut 10, NGIn 2, BackOut 3,
        ' PPr 5, BackupPrice 4 gives 12*5 + 3*4 = 72.
        If IsDBNull(dr("备品出库")) Then
            dr("客户提取金额") = FormatDot4(Isnull(PlusNullable(dr("配套出库"), dr("提取客户退件")), 0) * PPr)
        Else
            dr("客户提取金额") = FormatDot4(Isnull(PlusNullable(dr("配套出库"), dr("提取客户退件")), 0) * PPr + Isnull(dr("备品出库"), 0) * BackupPrice)
        End If
        dr("组装分拆") = Find_In_Table(dtIO, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "ManuOut")
        dr("其它出库") = Find_In_Table(dtIO, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "OtherOut")

        If Is_AW_CF(CF_ID) Then
            dr("合格结余") = Find_In_Table(dtInv, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "GoodQty")
            dr("不合格结余") = Find_In_Table(dtInv, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "NGQty")
            dr("在途") = OnWay
            dr("本月结余") = Isnull(dr("合格结余"), 0) + Isnull(dr("不合格结余"), 0) + OnWay
        End If

        dr("库存金额") = Format(Isnull(dr("本月结余"), 0) * PPr * 1, "###,###,###,###,###,##0.##")
    End Sub
    Public Sub Fill_Dr_Invoice(ByVal dr As DataRow, ByVal CF_ID As Integer, ByVal PS_ID As Integer, _
                ByVal PPr As Decimal, ByVal PNT As Decimal, _
                ByVal dtNotInvoiceLM As DataTable, ByVal dtInvoiced_Normal As DataTable, _
                ByVal dtSaleAdjust As DataTable, ByVal dtInvoiced_NormalNot As DataTable, _
                ByVal dtInvoiced As DataTable, ByVal dtNotInvoice As DataTable)

        ' A zero price leaves the row's existing unit-price column untouched.
        If PPr <> 0 Then
            dr("含税单价") = PPr
        End If
        If PNT <> 0 Then
            dr("不含税单价") = PNT
        End If
        dr("结算上月结余") = Find_In_Table(dtNotInvoiceLM, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
        dr("结算上月结余金额") = FormatDot2(Isnull(dr("结算上月结余"), 0) * PPr)

        ' Reads columns written by Fill_Dr_IO; for AW rows with no spare-part output only the
        ' set-out quantity counts as settlement input.
        If Is_AW_CF(CF_ID) Then
            If IsDBNull(dr("备品出库")) Then
                dr("结算本月入库") = dr("配套出库")
            Else
                dr("结算本月入库") = dr("客户提取小计")
            End If
        Else
            dr("结算本月入库") = dr("客户提取小计")
        End If
        dr("结算数量") = Find_In_Table(dtInvoiced_Normal, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty")
        dr("结算金额") = Find_In_Table(dtInvoiced_Normal, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedValue")
        ' Price difference is invoiced value minus quantity at PPr, e.g. 10 units, PPr 5, value 53
        ' gives 3.
        dr("结算价差金额") = FormatDot2(MinusNullable(dr("结算金额"), MutitudeNullable(dr("结算数量"), PPr)))
        '结算
        dr("销售调整数量") = Find_In_Table(dtSaleAdjust, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
        dr("销售调整金额") = Find_In_Table(dtSaleAdjust, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Value")
        '8其它发票
        dr("其它发票金额") = Find_In_Table(dtInvoiced_NormalNot, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedValue")
        '小计
        dr("结算金额小计") = Find_In_Table(dtInvoiced, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedValue")

        dr("结算本月结余") = Find_In_Table(dtNotInvoice, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
        dr("结余金额") = FormatDot2(MutitudeNullable(dr("结算本月结余"), PPr))
    End Sub
    Public Sub Fill_Dr_Pay(ByVal dr As DataRow, ByVal CF_ID As Integer, _
                            ByVal dtNotPayLm As DataTable, _
                            ByVal dtInvoiced As DataTable, ByVal dtPay As DataTable, ByVal dtPunish As DataTable, ByVal dtPunishKou As DataTable, _
                            ByVal dtNotPay As DataTable)
        ' Payment columns are keyed by CF_ID alone, so they are customer totals shared by every
        ' part row of that customer.
        dr("应收款上月结余") = Find_In_Table(dtNotPayLm, "CF_ID", New Object() {CF_ID}, "LeftPay")
        ' An aggregate expression is passed instead of a column, summing InvoicedValue over the
        ' customer's invoice rows.
        dr("本月票额") = Find_In_Table_Compute(dtInvoiced, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")
        dr("转账") = Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Cash")
        dr("承兑") = Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Acceptance")
        dr("回款小计") = PlusNullable(dr("转账"), dr("承兑"))
        '10三包罚款

        dr("三包罚款") = Find_In_Table(dtPunish, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
        ' Penalties from dtPunish and dtPunishKou are added, then negated so they show as
        ' deductions, e.g. 100 and 20 give -120; a null total stays null.
        dr("三包罚款") = FormatDot2(PlusNullable(dr("三包罚款"), Find_In_Table(dtPunishKou, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))
        If Not IsDBNull(dr("三包罚款")) Then
            dr("三包罚款") = -dr("三包罚款")
        End If

        dr("应收款本月结余") = Find_In_Table(dtNotPay, "CF_ID", New Object() {CF_ID}, "LeftPay")
    End Sub

    Public Sub Fill_Dr_Accu(ByVal dr As DataRow, ByVal CF_ID As Integer, ByVal PS_ID As Integer, _
                            ByVal PPr As Decimal, ByVal PNT As Decimal, _
                            ByVal BackupPrice As Decimal, _
                            ByVal dtLocalOutAccu As DataTable, ByVal dtIO_Accu As DataTable, _
                            ByVal dtLocalOutAccuBefore As DataTable, _
                            ByVal dtLocalCFReturnAccu As DataTable, ByVal dtInvoice_Accu As DataTable, _
                            ByVal dtPay_Accu As DataTable, ByVal dtPunish_Accu As DataTable, ByVal dtPunish_Kou_Accu As DataTable)
        '累计入库
        dr("累计入库") = Find_In_Table(dtLocalOutAccu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty")
        '1累计出库
        '=========
        Dim BackOutA, SetOutA As Object
        BackOutA = Find_In_Table(dtIO_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
        SetOutA = Find_In_Table(dtIO_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")

        ' Without a spare-part figure the set-out value is kept as is, so a null SetOutA stays
        ' null rather than becoming 0.
        If IsDBNull(BackOutA) Then
            dr("累计出库") = SetOutA
        Else
            dr("累计出库") = Isnull(SetOutA, 0) + Isnull(BackOutA, 0)
        End If
        dr("累计出库") = PlusNullable(dr("累计出库"), Find_In_Table(dtLocalOutAccuBefore, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"))

        If Is_AW_CF(CF_ID) Then

            Dim CFDate As Date
            CFDate = Get_AW_CF_Date(CF_ID)
            ' IniIn is subtracted only when CFDate is on or before the date built from Ye, Mo and
            ' day 1 and falls in year Ye.
            If CFDate <= New Date(Ye, Mo, 1) And CFDate.Year = Ye Then
                dr("累计出库") = MinusNullable(dr("累计出库"), Find_In_Table(dtIO_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "IniIn"))
            End If
        End If

        '10在途款调整
        Dim dtAdjust As DataTable
        ' Customers with an entry in dicOnwayAdjustMonth get their adjustment quantity from the
        ' table in dicOnWayAdjust removed from the cumulative output.
        If dicOnwayAdjustMonth.Keys.Contains(CF_ID) Then
            Dim Mo As Integer = dicOnwayAdjustMonth(CF_ID)
            dtAdjust = dicOnWayAdjust(CF_ID)
            dr("累计出库") = MinusNullable(dr("累计出库"), Find_In_Table(dtAdjust, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"))
        End If

        '1客户退件
        Dim ClientIn As Decimal
        ClientIn = Isnull(Find_In_Table(dtLocalCFReturnAccu, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)

        '2外库退件
        Dim NGIn As Decimal
        NGIn = Isnull(Find_In_Table(dtIO_Accu, "CF_ID, PS_ID", New Object() {CF_ID, PS_ID}, "NGIn"), 0)

        ' Customer returns are added only for AW customers, while NGIn below is added for every
        ' customer.
        If Is_AW_CF(CF_ID) Then
            dr("累计出库") = PlusNullable(dr("累计出库"), ClientIn)
        End If

        dr("累计出库") = PlusNullable(dr("累计出库"), NGIn)
        dr("累计入库金额") = FormatDot2(MutitudeNullable(dr("累计入库"), PPr))

        dr("累计出库金额") = FormatDot2(MutitudeNullable(dr("累计出库"), PPr))

        ' The cumulative amount priced every unit at PPr, so spare-part units are repriced to
        ' BackupPrice, e.g. BackOutA 3, PPr 5, BackupPrice 4 lowers it by 3.
        If Isnull(BackOutA, 0) > 0 Then
            If PPr <> BackupPrice Then
                '扣除备品金额
                dr("累计出库金额") = dr("累计出库金额") - BackOutA * (PPr - BackupPrice)
            End If
        End If

        dr("累计结算数量") = Find_In_Table(dtInvoice_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedQty")
        dr("累计结算金额") = Find_In_Table(dtInvoice_Accu, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "InvoicedValue")

        '2累计回款
        dr("累计回款") = Find_In_Table(dtPay_Accu, "CF_ID", New Object() {CF_ID}, "Pay")

        '3累计三包
        dr("累计三包") = Find_In_Table(dtPunish_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
        ' Same combine-and-negate rule as the monthly penalty column in Fill_Dr_Pay.
        dr("累计三包") = FormatDot2(PlusNullable(dr("累计三包"), Find_In_Table(dtPunish_Kou_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))
        If Not IsDBNull(dr("累计三包")) Then
            dr("累计三包") = -dr("累计三包")
        End If

    End Sub
End Class
