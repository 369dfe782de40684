' Builds the SQL text behind a per-facility sales report and loads its drill-down tables. Most
' functions only return query strings: revenue not yet invoiced, prices in force, opening and
' closing unpaid balances, payments and invoice deductions for the period or the year to date.
' They narrow customer facilities through AW.f_AW_ID or AW.SQL_Get_CF(), and take period bounds
' from Get_SD/Get_ED or from the shared Ye and Mo. The detail part dispatches by method name
' through reflection, runs lot and in-transit queries through DataControl.DC.GetTable, merges them
' into one table and binds it to dgvRDetail.
Partial Public Class SaleReport_ByCF
#Region "SQL Functions"
#Region " Revenue"
    ''' <summary>
    ''' Returns, per CF_ID and PS_ID pair, the quantity and value shipped before the end date of Y/M
    ''' minus what has been invoiced before that date. Both sides are cumulative because neither has
    ''' a lower date bound.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        Dim SQL1 As String

        SQL1 = "Select "
        ' Ac_IO signs each row, so returns subtract. When S_ValuePlusTax is null, the value falls
        ' back to quantity times the facility's price. For example, S_Qty 10, Ac_IO -1 and price 5
        ' give -50.
        SQL1 += "CF_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty, Sum(Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr)) As SV_Value "
        SQL1 += " From Sale_Value "
        ' The price per facility and product is max(PricePlusTax), or max(BackupPlusTax) when no
        ' row has a PricePlusTax. Product_ID 0 is excluded. A left join keeps sales that have no
        ' price row; their fallback value is null and so adds nothing to the sum.
        SQL1 += " Left Join (Select CF_ID As CF, Product_ID As P, isnull(max(PricePlusTax),max(BackupPlusTax)) As Pr From Cu_Pr where Not Product_ID=0 Group by CF_id, Product_ID) As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        SQL1 &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQL1 &= " And S_Date <'" & ED & "' "
        SQL1 += " And CF_ID>0 And PS_ID>0 "
        SQL1 &= " Group By CF_ID,PS_ID "

        Dim SQL2 As String
        SQL2 = " Select "
        ' Invoiced value is the pre-tax line money grossed up by the invoice line's TaxRate. For
        ' example, 100 at 0.13 gives 113.
        SQL2 &= " Sale_Value.CF_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty, Sum(SV_Cii.Money*(1+CII.TaxRate)) As Invoiced_Value "
        SQL2 &= " From Sale_Value "
        SQL2 &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL2 &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL2 &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL2 &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQL2 &= " And Sale_Value.S_Date <'" & ED & "' "
        SQL2 &= " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        ' Invoices are counted only if dated before the same end date, so an invoice issued after
        ' the period leaves its quantity open.
        SQL2 &= " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL2 &= " Group By Sale_Value.CF_ID, Sale_Value.PS_ID "


        Dim SQL As String
        ' The left join keeps pairs with no invoices at their full shipped amounts. For example,
        ' 100 shipped and 60 invoiced leaves 40.
        SQL = "Select SV.Cf_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty, Isnull(SV_Value,0)-isnull(Invoiced_Value,0) As Value "
        SQL &= " From (" & SQL1 & ") As SV "
        SQL &= " Left Join (" & SQL2 & ") As Invoiced "
        SQL &= " On SV.CF_ID=Invoiced.CF_ID And Sv.PS_ID = Invoiced.PS_ID "

        Return SQL
    End Function

#End Region
    ''' <summary>
    ''' Returns price rows in force on Get_SD() for facilities linked to AW.f_AW_ID. EffectiveDate
    ''' is inclusive and ExpireDate exclusive. Rows where both prices are zero or null are dropped.
    ''' </summary>
    Private Function SQL_Get_Price() As String

        ' The inner join with customer_facility keeps only cf_aw entries whose facility row
        ' exists.
        Dim SQL_CF_AW As String = "select cf_aw.CF_ID " & _
            " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        '新价格
        Dim SQLNew As String
        SQLNew = "Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
            "From cu_pr  " & _
            " Where cu_pr.cf_id in (" & SQL_CF_AW & ")" & _
            " And '" & Get_SD() & "' >= cu_pr.EffectiveDate And '" & Get_SD() & "' < ExpireDate " & _
            " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
        Dim SQL_His As String
        SQL_His = "Select CF_ID, PS_ID, Product_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
            "From cu_pr_his  " & _
            " Where cf_id in (" & SQL_CF_AW & ")" & _
            " And '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate " & _
            " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        ' Union all keeps both rows when the current table and the history table each match, so
        ' one product can appear twice.
        Return SQLNew & " union all " & SQL_His
    End Function
    ''' <summary>
    ''' Returns current-table price rows whose ExpireDate is on or before Get_SD(), meaning prices
    ''' already expired at the period start.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String

        Dim SQL_CF_AW As String = "select cf_aw.CF_ID " & _
            " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim SQL As String
        SQL = "Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
            "From cu_pr  " & _
            " Where cu_pr.cf_id in (" & SQL_CF_AW & ")" & _
            " And '" & Get_SD() & "' >= ExpireDate " & _
            " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Return SQL
    End Function


    ''' <summary>
    ''' Returns each facility's unpaid balance as of Get_SD(): invoiced totals minus payment
    ''' allocations, both strictly before that date. SQL_NotPay repeats this with Get_ED() for the
    ''' closing balance.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        Dim SD As Date = Get_SD()

        Dim SQL_CF_AW As String = "select cf_aw.CF_ID " & _
            " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQL_Invoice As String
        SQL_Invoice = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQL_Invoice &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID In (" & SQL_CF_AW & ") And CI_Date<'" & SD & "' "
        SQL_Invoice &= " Group By Cu_Invoice.CF_ID "

        Dim SQL_Pay As String
        ' Payments are summed through their CU_Pay_Invoice allocations (PI_Money). Only amounts
        ' applied to an invoice of this company count, and the facility is taken from the payment,
        ' not from the invoice.
        SQL_Pay = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        SQL_Pay &= DataControl.DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_Pay &= DataControl.DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_Pay &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Pay &= " And CU_Pay.CF_ID In (" & SQL_CF_AW & ") And Pay_Date<'" & SD & "' "
        SQL_Pay &= " Group By CU_Pay.CF_ID "

        Dim SQL As String
        ' The full outer join keeps facilities that appear on only one side, and the isnull picks
        ' whichever side's CF_ID exists. For example, invoices of 1000 and payments of 300 give
        ' 700, while payments of 200 with no invoices give -200.
        SQL = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        SQL &= "(" & SQL_Invoice & ") As IV "
        SQL &= " Full Outer Join (" & SQL_Pay & ") As P On IV.CF_ID=P.CF_ID "

        Return SQL
    End Function
    ''' <summary>
    ''' Same shape as SQL_NotPay_Lm, but both cut-offs use Get_ED(), so the result is the balance
    ''' still open at the period end.
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim ED As Date = Get_ED()

        Dim SQL_CF_AW As String = "select cf_aw.CF_ID " & _
            " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQL_Invoice As String
        SQL_Invoice = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQL_Invoice &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID In (" & SQL_CF_AW & ") And CI_Date<'" & ED & "' "
        SQL_Invoice &= " Group By Cu_Invoice.CF_ID "

        Dim SQL_Pay As String
        SQL_Pay = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        SQL_Pay &= DataControl.DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_Pay &= DataControl.DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_Pay &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Pay &= " And CU_Pay.CF_ID In (" & SQL_CF_AW & ") And Pay_Date<'" & ED & "' "
        SQL_Pay &= " Group By CU_Pay.CF_ID "

        Dim SQL As String
        SQL = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        SQL &= "(" & SQL_Invoice & ") As IV "
        SQL &= " Full Outer Join (" & SQL_Pay & ") As P On IV.CF_ID=P.CF_ID "

        Return SQL
    End Function
    ''' <summary>
    ''' Returns payment allocations inside the period, from Get_SD() inclusive to Get_ED()
    ''' exclusive. Pay is the total, split into Cash (Is_Acceptance null or 0) and Acceptance
    ''' (Is_Acceptance 1).
    ''' </summary>
    Private Function SQL_Pay() As String

        Dim SQL_CF_AW As String = "select cf_aw.CF_ID " & _
            " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQL As String
        SQL = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        ' A row whose Is_Acceptance holds any other value counts in Pay but in neither Cash nor
        ' Acceptance, so Cash plus Acceptance can fall short of Pay.
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        SQL &= DataControl.DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL &= DataControl.DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And CU_Pay.CF_ID In (" & SQL_CF_AW & ") And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= " Group By CU_Pay.CF_ID "

        Return SQL
    End Function
    ''' <summary>
    ''' Year-to-date variant of SQL_Pay: the window runs from 1 January of Ye to Get_ED().
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim CY As Date = New Date(Ye, 1, 1)
        Dim SQL_CF_AW As String = "select cf_aw.CF_ID " & _
            " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQL_Pay As String
        SQL_Pay = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        SQL_Pay &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQL_Pay &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        SQL_Pay &= DataControl.DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_Pay &= DataControl.DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_Pay &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Pay &= " And CU_Pay.CF_ID In (" & SQL_CF_AW & ") And Pay_Date>='" & CY & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay &= " Group By CU_Pay.CF_ID "

        Return SQL_Pay
    End Function

    ''' <summary>
    ''' Returns, per facility, the gross value of invoice lines dated in the period that are tied to
    ''' Sale_Value rows with Ac_Title_ID 2351, skipping invoices of CI_Type 4. The facility set
    ''' comes from AW.SQL_Get_CF().
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou() As String
        Dim SQL_CF As String = AW.SQL_Get_CF()

        Dim SQL As String

        SQL = "Select "
        ' The sum is negated, so lines totalling 500 come back as -500. The gross-up here uses
        ' SV_CII.TaxRate.
        SQL += " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "

        SQL += " Where "
        SQL += " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL += " And Cu_Invoice.CF_ID In (" & SQL_CF & ") "
        SQL += " And Cu_Invoice.CI_Type<> 4 "
        SQL += " And Sale_Value.Ac_Title_ID = " & 2351
        SQL += " Group By Cu_Invoice.CF_ID "

        Return SQL
    End Function
    ''' <summary>
    ''' Year-to-date counterpart of SQL_Warrent_Punish_Kou, from 1 January of Ye to Get_ED(). It
    ''' selects facilities through the cf_aw subquery rather than AW.SQL_Get_CF().
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou_Accu() As String
        Dim CY As Date = New Date(Ye, 1, 1)
        Dim SQL_CF_AW As String = "select cf_aw.CF_ID " & _
            " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQL As String

        SQL = "Select "
        SQL += " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL += " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "

        SQL += " Where "
        SQL += " Cu_Invoice.CI_Date> = '" & CY & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL += " And Cu_Invoice.CF_ID In (" & SQL_CF_AW & ") "
        SQL += " And Cu_Invoice.CI_Type<> 4 "
        SQL += " And Sale_Value.Ac_Title_ID = " & 2351
        SQL += " Group By Cu_Invoice.CF_ID "

        Return SQL
    End Function
    ''' <summary>
    ''' Returns the negated tax-inclusive header totals of CI_Type 4 invoices dated in the period.
    ''' SQL_Warrent_Punish_Kou excludes this type, so one invoice never feeds both.
    ''' </summary>
    Private Function SQL_Warrent_Punish() As String
        Dim SQL_CF_AW As String = "select cf_aw.CF_ID " & _
           " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQL As String

        SQL = "Select "
        SQL += " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        SQL += " From Cu_Invoice "

        SQL += " Where "
        SQL += " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL += " And Cu_Invoice.CF_ID In (" & SQL_CF_AW & ") "
        SQL += " And Cu_Invoice.CI_Type=4 "
        SQL += " Group By Cu_Invoice.CF_ID "

        Return SQL
    End Function
    ''' <summary>
    ''' Year-to-date counterpart of SQL_Warrent_Punish, from 1 January of Ye to Get_ED().
    ''' </summary>
    Private Function SQL_Warrent_Punish_Accu() As String
        Dim CY As Date = New Date(Ye, 1, 1)
        Dim SQL_CF_AW As String = "select cf_aw.CF_ID " & _
           " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQL As String

        SQL = "Select "
        SQL += " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        SQL += " From Cu_Invoice "

        SQL += " Where "
        SQL += " Cu_Invoice.CI_Date> = '" & CY & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL += " And Cu_Invoice.CF_ID In (" & SQL_CF_AW & ") "
        SQL += " And Cu_Invoice.CI_Type=4 "
        SQL += " Group By Cu_Invoice.CF_ID "

        Return SQL
    End Function
#End Region

#Region "Chart Detail"
    ''' <summary>
    ''' Looks up a public instance method by name, ignoring case, and calls it with CF_ID and PS_ID.
    ''' The target must take two Integer parameters. If no public method has that name, GetMethod
    ''' returns Nothing and the Invoke call throws, so the private ShowDetail_OnWay functions cannot
    ''' be reached this way.
    ''' </summary>
    Public Sub ShowDetail(ByVal ShowDetailSubName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Me.GetType().GetMethod(ShowDetailSubName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, PS_ID})
    End Sub
    Public Sub ShowDetail_InvLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim DT As DataTable
        DT = Me.GetDetail_InvLm(CF_ID, PS_ID)

        ' Setting DataSource to Nothing first makes the grid drop its old columns before the new
        ' table is bound.
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部", False)
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
        Return

    End Sub
    ''' <summary>
    ''' Lists lots with stock remaining before Get_SD() for this facility and product, then appends
    ''' the in-transit shipments as extra rows with the same columns.
    ''' </summary>
    Public Function GetDetail_InvLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable

        Dim SD As Date = Get_SD()

        Dim SQL As String
        ' The explicit select list has no 事业部 or 客户 columns. The loop below writes both, so DTL
        ' only has them if Get_CF_CC(CF_ID) supplies them.
        SQL = "select " & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态,L.LotDescription As 描述"
        ' Only stock movements with status 101, 102, 106 or 107 are netted per lot. HAVING drops
        ' lots whose movements cancel out, so fully consumed lots are not listed.
        SQL &= " from  (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" _
              & iBook.Ac_Table & "] " _
         & " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ") " _
         & " And Ac_Date< '" & SD & "' And PS_ID= " & PS_ID _
        & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " _
             & " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " _
                 & " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " _
                & " Where L.Des_ID=" & CF_ID

        ' The in-transit query takes the year and month that GetLM_Ye/GetLM_Mo derive from the
        ' first day of Ye/Mo, not Ye and Mo themselves.
        Dim LM_Ye As Integer = DataControl.DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LM_Mo As Integer = DataControl.DC.GetLM_Mo(New Date(Ye, Mo, 1))
        Dim DT As DataTable = DataControl.DC.GetTable(SQL_Detail_OnWay_Detail_V3(LM_Ye, LM_Mo, CF_ID, PS_ID), True)

        Dim DTL As DataTable = DataControl.DC.GetTable(SQL, True)

        ' Each in-transit row is reshaped into the lot layout. Ship date becomes 入库日期, shipped
        ' quantity 原批次数量, quantity in transit 剩余数量, and the tracking number 描述. The status is
        ' fixed to 在途.
        For I As Integer = 0 To DT.Rows.Count - 1
            Dim R As DataRow = DT.Rows(I)
            Dim nR As DataRow = DTL.NewRow()
            nR("事业部") = R("事业部")
            nR("客户") = R("客户")
            nR("入库日期") = R("发货日期")
            nR("原批次数量") = R("发货数")
            nR("剩余数量") = R("在途数量")
            nR("状态") = "在途"
            nR("描述") = R("跟踪号")
            DTL.Rows.Add(nR)
        Next
        Return DTL
    End Function
    ''' <summary>
    ''' Builds one UNION ALL chain over every PD-type book whose range falls between a year before
    ''' the period start and its end. The first half takes deliveries marked done whose Arrive_Date
    ''' is on or after the end date, which were still travelling then. The second half takes
    ''' deliveries not yet done that were booked before the end date.
    ''' </summary>
    Private Function ShowDetail_OnWay(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        Dim LsB As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.PD, DateAdd(DateInterval.Year, -1, SD), ED)
        Dim SQL_InBefore, SQL_Remain As String
        Dim S As String = ""
        For I As Integer = 0 To LsB.Count - 1
            Dim B As ERP.Ac_Book = LsB.Item(I)
            Dim SQL As String
            SQL = "Select Ac.Ac_Date As 入库日期, Ac_Quantity As 原批次数量, Ac_Quantity As 剩余数量,'在途' As 批次状态,'' As 描述 From Account_Delivery As AD " & vbCrLf
            SQL &= " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            SQL &= " Inner Join " & B.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            SQL &= " Where ADS.Done=1 And ADS.Arrive_Date>='" & ED & "' And Ac.Ac_Date<'" & ED & "' " & vbCrLf
            SQL &= " And Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID
            ' The first book starts the chain, and each later book is appended with Union All.
            If I = 0 Then
                S = SQL
            Else
                S &= " Union All " & vbCrLf & SQL
            End If
        Next
        SQL_InBefore = S

        S = ""
        For I As Integer = 0 To LsB.Count - 1
            Dim B As ERP.Ac_Book = LsB.Item(I)
            Dim SQL As String
            SQL = "Select Ac.Ac_Date As 入库日期, Ac_Quantity As 原批次数量, Ac_Quantity As 剩余数量,'在途' As 批次状态,'' As 描述 From Account_Delivery As AD " & vbCrLf
            SQL &= " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            SQL &= " Inner Join " & B.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            SQL &= " Where Isnull(ADS.Done,0)=0 And Ac.Ac_Date<'" & ED & "' " & vbCrLf
            SQL &= " And Ac.Ac_Entity =" & CF_ID & " And PS_ID=" & PS_ID
            If I = 0 Then
                S = SQL
            Else
                S &= " Union All " & vbCrLf & SQL
            End If
        Next
        SQL_Remain = S

        Return SQL_InBefore & " Union All " & SQL_Remain
    End Function
    ''' <summary>
    ''' Same two-part union as ShowDetail_OnWay, but summed per delivery, with logistics name, ship
    ''' date, tracking number and ETA.
    ''' </summary>
    Private Function ShowDetail_OnWay_Detail(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        Dim LsB As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.PD, DateAdd(DateInterval.Year, -1, SD), ED)
        Dim SQL_InBefore, SQL_Remain As String
        Dim S As String = ""
        For I As Integer = 0 To LsB.Count - 1
            Dim B As ERP.Ac_Book = LsB.Item(I)
            Dim SQL As String
            SQL = "Select Lc.LC_Name As 物流, AD.Delivery_Date As 发货日期, AD.TrackNo As 跟踪号, ETA As 运输天数, Sum(Ac_Quantity) As 数量  From Account_Delivery As AD " & vbCrLf
            SQL &= " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            SQL &= " Inner Join " & B.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            SQL &= " Inner Join LC On AD.LC_ID=LC.LC_ID "
            SQL &= " Where ADS.Done=1 And ADS.Arrive_Date>='" & ED & "' And Ac.Ac_Date<'" & ED & "' " & vbCrLf
            SQL &= " And Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID
            ' Delivery_ID is in the GROUP BY, so two deliveries that share name, date and tracking
            ' number still come out as separate rows.
            SQL &= " Group By Lc.LC_Name, AD.Delivery_Date, AD.TrackNo, ETA, AD.Delivery_ID"
            If I = 0 Then
                S = SQL
            Else
                S &= " Union All " & vbCrLf & SQL
            End If
        Next
        SQL_InBefore = S

        S = ""
        For I As Integer = 0 To LsB.Count - 1
            Dim B As ERP.Ac_Book = LsB.Item(I)
            Dim SQL As String
            SQL = "Select Lc.LC_Name As 物流, AD.Delivery_Date As 发货日期, AD.TrackNo As 跟踪号, ETA As 运输天数, Sum(Ac_Quantity) As 数量 From Account_Delivery As AD " & vbCrLf
            SQL &= " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            SQL &= " Inner Join " & B.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            SQL &= " Inner Join LC On AD.LC_ID=LC.LC_ID "
            SQL &= " Where Isnull(ADS.Done,0)=0 And Ac.Ac_Date<'" & ED & "' " & vbCrLf
            SQL &= " And Ac.Ac_Entity =" & CF_ID & " And PS_ID=" & PS_ID
            SQL &= " Group By Lc.LC_Name, AD.Delivery_Date, AD.TrackNo, ETA, AD.Delivery_ID"
            If I = 0 Then
                S = SQL
            Else
                S &= " Union All " & vbCrLf & SQL
            End If
        Next
        SQL_Remain = S

        Return SQL_InBefore & " Union All " & SQL_Remain
    End Function
#End Region


End Class
