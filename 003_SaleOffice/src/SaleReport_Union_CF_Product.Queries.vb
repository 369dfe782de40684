' Builds the SQL text for a report by customer and product, and opens a detail view for the grid
' cell that was clicked. Each SQL_ function returns a query string grouped by customer (CF_ID).
' Stock and invoice figures are also grouped by product. The queries use the business unit in iBu
' and period bounds from Get_SD/Get_ED, or a year start built from Ye. The _Accu variants run the
' same totals from 1 January of Ye to the period end. fgMR_EnterCell reads the customer and
' product of the selected fgMR row and picks a ShowDetail routine by the column's name.
Imports DataControl

Partial Public Class SaleReport_Union_CF_Product

#Region "SQL"
    ''' <summary>
    ''' Year-to-date invoiced quantity and tax-inclusive value per customer and product for the
    ''' business unit. The range is half-open: from 1 January of Ye up to, but not including,
    ''' Get_ED(). Type-4 invoices are left out; the SQL_Warrent_Punish queries total them
    ''' separately.
    ''' </summary>
    Private Function SQL_Invoiced_Accu() As Object
        Dim dSD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL &= " Cu_Invoice.CF_ID, CII.Product_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & dSD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " Group By CII.Product_ID, Cu_Invoice.CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Quantity and value not yet invoiced per customer and product at the end of month Y/M. It
    ''' takes all sale movements before that end and subtracts the parts linked to invoices dated
    ''' before the same end.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(Y As Integer, M As Integer) As String
        Dim dSD As Date = Get_SD(Y, M)
        Dim dED As Date = Get_ED(Y, M)
        Dim SQL As String = "Select "
        ' Ac_IO acts as a sign on each movement, so quantities net in and out. When S_ValuePlusTax
        ' is null, the value falls back to quantity times the customer's price from X.
        SQL &= "CF_ID, Product_ID, Sum(S_Qty*Ac_IO) As SV_Qty, Sum(Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr)) As SV_Value "
        SQL &= " From Sale_Value "
        ' X holds one price per customer and product: the largest PricePlusTax, or the largest
        ' BackupPlusTax when that max is null. Rows with Product_ID 0 are excluded, and effective
        ' dates are not considered here.
        SQL &= " Left Join (Select CF_ID As CF, Product_ID As P, isnull(max(PricePlusTax),max(BackupPlusTax)) As Pr From Cu_Pr where Not Product_ID=0 Group by CF_id, Product_ID) As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        SQL &= " Where "
        SQL &= " Sale_Value.Bu_ID=" & iBu.ID
        ' There is no lower date bound, so this is a running total from the first movement.
        SQL &= " And S_Date <'" & dED & "' "
        SQL &= " And CF_ID>0 And Product_ID>0 "
        SQL &= " Group By CF_ID,Product_ID "

        Dim SQLInvoiced As String = " Select "
        ' Invoiced value comes from the linked amount times one plus the invoice line's tax rate,
        ' not from the invoice total. Only the share tied to each sale movement counts.
        SQLInvoiced &= " Sale_Value.CF_ID, Sale_Value.Product_ID, Sum(SV_Cii.Qty) As Invoiced_Qty, Sum(SV_Cii.Money*(1+CII.TaxRate)) As Invoiced_Value "
        SQLInvoiced &= " From Sale_Value "
        SQLInvoiced &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQLInvoiced &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQLInvoiced &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLInvoiced &= " Where Sale_Value.Bu_ID=" & iBu.ID
        SQLInvoiced &= " And Sale_Value.S_Date <'" & dED & "' "
        SQLInvoiced &= " And Sale_Value.CF_ID>0 And Sale_Value.Product_ID>0 "
        ' Both the sale date and the invoice date must fall before the end. Goods invoiced after
        ' the month end therefore still count as not invoiced.
        SQLInvoiced &= " And CU_Invoice.CI_Date <'" & dED & "' "
        SQLInvoiced &= " Group By Sale_Value.CF_ID, Sale_Value.Product_ID "
        ' The left join keeps customers and products with no invoices, and Isnull then subtracts
        ' 0. Example: 100 sold and 60 invoiced gives Qty 40; with no invoice at all, Qty stays
        ' 100.
        Dim SQLEnd As String = "Select SV.Cf_ID, SV.Product_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty, Isnull(SV_Value,0)-isnull(Invoiced_Value,0) As Value "
        SQLEnd &= " From (" & SQL & ") As SV "
        SQLEnd &= " Left Join (" & SQLInvoiced & ") As Invoiced "
        SQLEnd &= " On SV.CF_ID=Invoiced.CF_ID And Sv.Product_ID = Invoiced.Product_ID "
        Return SQLEnd
    End Function
    ''' <summary>
    ''' Prices in force on Get_SD(), taken from both the current table and the history table. A row
    ''' matches when EffectiveDate is on or before that day and ExpireDate is after it. Rows where
    ''' both prices are null or zero are dropped.
    ''' </summary>
    Private Function SQL_Get_Price() As String
        Dim SQLNow As String = "Select CU_PR.CF_ID, Cu_PR.Product_ID,Cu_Pr.Product_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价  From cu_pr  " _
            & " Where  '" & Get_SD() & "' >= cu_pr.EffectiveDate" _
            & " And '" & Get_SD() & "' < ExpireDate " _
            & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
        Dim SQLHis As String = "Select CF_ID, Product_ID, Product_ID, PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价  From cu_pr_his  " _
            & " Where  '" & Get_SD() & "' >= EffectiveDate" _
            & " And '" & Get_SD() & "' < ExpireDate " _
            & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        ' Union all keeps duplicates, so a product matched in both tables returns two rows. Both
        ' halves must keep the same column count and order.
        Return SQLNow & " union all " & SQLHis
    End Function
    ''' <summary>
    ''' Current-table prices whose ExpireDate is on or before Get_SD(), meaning they had already
    ''' expired when the period starts.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String
        Dim SQL As String = "Select CU_PR.CF_ID, Cu_PR.Product_ID, Cu_Pr.Product_ID, PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价  From cu_pr  " _
            & " Where  '" & Get_SD() & "' >= ExpireDate " _
            & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
        Return SQL
    End Function
    ''' <summary>
    ''' Receivable balance per customer before the period start: invoices dated before Get_SD()
    ''' minus payments dated before it.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        Dim dSD As Date = Get_SD()

        Dim SQLIV As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        ' Invoices are filtered by company and business unit, while the payments below are
        ' filtered by company only.
        SQLIV &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And Cu_Invoice.Bu_ID=" & iBu.ID & " And CI_Date<'" & dSD & "' "
        SQLIV &= " Group By Cu_Invoice.CF_ID "

        Dim SQLP As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        SQLP &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQLP &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQLP &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQLP &= " And Pay_Date<'" & dSD & "' "
        SQLP &= " Group By CU_Pay.CF_ID "
        ' The full outer join keeps customers that have only invoices or only payments, and Isnull
        ' takes whichever side's CF_ID exists. Example: invoiced 1000 and paid 300 gives 700; paid
        ' 200 with no invoice gives -200.
        Dim SQL As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        SQL &= "(" & SQLIV & ") As IV "
        SQL &= " Full Outer Join (" & SQLP & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Same balance as SQL_NotPay_Lm but cut at Get_ED(), giving the closing figure; the two differ
    ''' only in the cutoff date.
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim dED As Date = Get_ED()

        Dim SQLIV As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQLIV &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And Cu_Invoice.Bu_ID=" & iBu.ID & " And CI_Date<'" & dED & "' "
        SQLIV &= " Group By Cu_Invoice.CF_ID "

        Dim SQLP As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        SQLP &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQLP &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQLP &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQLP &= " And Pay_Date<'" & dED & "' "
        SQLP &= " Group By CU_Pay.CF_ID "

        Dim SQL As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        SQL &= "(" & SQLIV & ") As IV "
        SQL &= " Full Outer Join (" & SQLP & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL

    End Function
    ''' <summary>
    ''' Payments received in the period per customer, split by Is_Acceptance: null or 0 goes to Cash
    ''' and 1 to Acceptance. Pay sums every row, so it equals Cash plus Acceptance only when the
    ''' flag holds just 0, 1 or null.
    ''' </summary>
    Private Function SQL_Pay() As String
        Dim SQL As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance "
        SQL &= " From CU_Pay "
        SQL &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And  Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= " Group By CU_Pay.CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Same split as SQL_Pay, over 1 January of Ye to Get_ED().
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim dSD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance "
        SQL &= " From CU_Pay "
        SQL &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And  Pay_Date>='" & dSD & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= " Group By CU_Pay.CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Per-customer period total of the tax-inclusive value of invoice links whose sale movement
    ''' carries Ac_Title_ID 2351, leaving out type-4 invoices. The sum is negated so it enters
    ''' totals as a reduction.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou() As String
        Dim SQL As String = "Select "
        SQL &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SQL &= " Where "
        ' Rows come through SV_Cii, so only sale movements that have been invoiced count.
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CI_Type<> 4 "
        SQL &= " And Sale_Value.Ac_Title_ID = " & 2351
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Year-to-date form of SQL_Warrent_Punish_Kou, starting on 1 January of Ye.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou_Accu() As String
        Dim dSD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & dSD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CI_Type<> 4 "
        SQL &= " And Sale_Value.Ac_Title_ID = " & 2351
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Type-4 invoices of the business unit in the period, totalled per customer and negated, so an
    ''' invoice of 500 shows as -500.
    ''' </summary>
    Private Function SQL_Warrent_Punish() As String
        Dim SQL As String = "Select "
        SQL &= " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Type=4 "
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Year-to-date form of SQL_Warrent_Punish.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Accu() As String
        Dim dSD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL &= " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & dSD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Type=4 "
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function
#End Region

    ''' <summary>
    ''' Opens the detail for the clicked fgMR cell. Each guard exits quietly, so clicks outside data
    ''' cells, or on rows without a customer or product, do nothing.
    ''' </summary>
    Public Sub fgMR_EnterCell()
        If fgMR Is Nothing Then Exit Sub
        ' Column 0 and the first three rows are skipped as non-data cells.
        If fgMR.Col <= 0 Or fgMR.Row <= 2 Then Exit Sub
        If fgMR.DataSource Is Nothing Then Exit Sub
        If fgMR.Rows.Count <= fgMR.Row Then Exit Sub
        If fgMR.Cols.Contains("CF_ID") = False Then Exit Sub
        If IsDBNull(fgMR(fgMR.Row, "CF_ID")) Then Exit Sub
        If fgMR(fgMR.Row, "CF_ID") = 0 Then Exit Sub

        ' A nonzero Product_ID is required even for the customer-level columns below that pass
        ' only CF_ID, so those details open only from product rows.
        If IsDBNull(fgMR(fgMR.Row, "Product_ID")) Then Exit Sub
        If fgMR(fgMR.Row, "Product_ID") = 0 Then Exit Sub

        Dim CF_ID As Integer = fgMR(fgMR.Row, "CF_ID")
        Dim IP_ID As Integer = fgMR(fgMR.Row, "Product_ID")

        ' The column's Name, not its caption, selects the detail, and it must match one of the
        ' literals exactly.
        Dim Header As String = fgMR.Cols(fgMR.Col).Name

        Select Case Header
            Case "上月结余" : ShowDetail_InvLm(CF_ID, IP_ID)
            Case "公司出库" : ShowDetail_LocalOut(CF_ID, IP_ID)
            Case "配套入库" : ShowDetail_GoodIn(CF_ID, IP_ID)
            Case "不合格入库" : ShowDetail_NotGoodIn(CF_ID, IP_ID)
            Case "配套出库" : ShowDetail_GoodOut(CF_ID, IP_ID)
            Case "备品出库" : ShowDetail_BackOut(CF_ID, IP_ID)
            Case "零售出库" : ShowDetail_RetailOut(CF_ID, IP_ID)
            Case "0公里" : ShowDetail_NGOut(CF_ID, IP_ID)
            Case "三包" : ShowDetail_WarrantIn(CF_ID, IP_ID)
            Case "其它" : ShowDetail_OtherOut(CF_ID, IP_ID)
            Case "本月结余" : ShowDetail_Inv(CF_ID, IP_ID)
            Case "合格结余" : ShowDetail_Inv_Good(CF_ID, IP_ID)
            Case "不合格结余" : ShowDetail_Inv_NotGood(CF_ID, IP_ID)
            Case "在途" : ShowDetail_OnWay(CF_ID, IP_ID)
            Case "结算上月结余" : ShowDetail_NotInvoicedLm(CF_ID, IP_ID)
            Case "结算本月入库" : ShowDetail_GoodOut_BackOut(CF_ID, IP_ID)
            ' These two names share one handler, as 不合格入库 and 本月退件 also do.
            Case "结算数量", "金额" : ShowDetail_InvoicedQty(CF_ID, IP_ID)
            Case "本月退件" : ShowDetail_NotGoodIn(CF_ID, IP_ID)
            Case "结算本月结余" : ShowDetail_NotInvoiced(CF_ID, IP_ID)


            Case "应收款上月结余" : ShowDetail_NotPayLM(CF_ID)
            Case "本月票额" : ShowDetail_Invoiced(CF_ID)
            Case "转账" : ShowDetail_Cash(CF_ID)
            Case "承兑" : ShowDetail_Acceptance(CF_ID)
            Case "三包罚款" : ShowDetail_Warrant_Money(CF_ID)
            Case "应收款本月结余" : ShowDetail_NotPay(CF_ID)

            Case "累计入库" : ShowDetail_SetIn_Accu(CF_ID, IP_ID)
            Case "累计出库" : ShowDetail_SetOut_Accu(CF_ID, IP_ID)
            ' This column opens a summary that takes no customer or product.
            Case "本月出库金额" : Show_Sum_Customer_Month_Out_Value()
            Case "累计出库金额" : ShowDetail_SetOut_Value_Accu(CF_ID)
            Case "累计结算数量" : ShowDetail_Invoiced_Accu(CF_ID, IP_ID)
            Case "累计结算金额汇总" : ShowDetail_Invoiced_Value_Accu(CF_ID)
            Case "累计回款" : ShowDetail_Pay_Accu(CF_ID)
            Case "累计三包" : ShowDetail_Punish_Accu(CF_ID)

            Case Else
                ' Any other column clears the detail grid, so it does not keep showing rows from
                ' an earlier click.
                dgvRDetail.DataSource = Nothing
        End Select
    End Sub
End Class
