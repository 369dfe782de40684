' Builds the SQL text behind a company sales report for the business unit in iBu, with each
' statement assembled by string concatenation through the DC helper and bounded by the period from
' Get_SD and Get_ED. One group compares sold against invoiced quantities and values: either per
' contract and product spec as one query, or month by month with running totals for a single pair.
' Another group pulls contract prices effective at, expired before or starting after the period
' start. The rest compute receivable balances before or at the end of the period, the spec
' combinations still tied to unpaid invoices, and payments received within the period. Only the
' single-pair overload runs queries itself, and it also writes Current_PS_PR as a side effect.
Imports ERP
Imports ERP.ListComboCls
Imports DataControl

Partial Public Class SaleReport2018_Company
    Inherits SaleReportParentCalc

#Region "SQL Function"
    ''' <summary>
    ''' Returns a query of rows keyed by CF_ID and PS_ID: sold quantity and tax-inclusive value
    ''' minus invoiced quantity and value, over all sales of the unit dated before the end of month
    ''' Y/M.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(ByVal Y As Integer, ByVal M As Integer) As String

        Get_SD(Y, M)
        ' EDay is an exclusive bound; every sale and invoice date filter below uses "<" against
        ' it.
        Dim EDay As Date = Get_ED(Y, M)
        Dim SQL_Price As String = ""
        ' SQL_Price gives one tax-inclusive price per CF and product. When the contract price
        ' includes tax, PricePlusTax is preferred, then BackupPlusTax. Otherwise Price*(1+TaxRate)
        ' is used (Price 100 at TaxRate 0.13 gives 113), falling back to the tax-inclusive fields
        ' when Price is 0. Rows matching no branch yield NULL, which MAX ignores.
        SQL_Price = SQL_Price + " Select CF_ID As CF, Product_ID As P, "
        SQL_Price = SQL_Price + " max("
        SQL_Price = SQL_Price + " Case When Cu_Pr.ContractPriceIncludeTax=1 And Isnull(PricePlusTax,0)>0 then PricePlusTax"
        SQL_Price = SQL_Price + " When Cu_Pr.ContractPriceIncludeTax=1 And Isnull(BackupPlusTax,0)>0 then BackupPlusTax"
        SQL_Price = SQL_Price + " When Cu_Pr.ContractPriceIncludeTax=0 And Isnull(Cu_Pr.Price,0)>0 then Cu_Pr.Price* (1+isnull(TaxRate,0)) "
        SQL_Price = SQL_Price + " When Cu_Pr.ContractPriceIncludeTax=0  And Isnull(Cu_Pr.Price,0)=0 And Isnull(PricePlusTax,0)>0 Then PricePlusTax"
        SQL_Price = SQL_Price + " When Cu_Pr.ContractPriceIncludeTax=0  And Isnull(Cu_Pr.Price,0)=0 And Isnull(BackupPlusTax,0)>0 Then BackupPlusTax"
        SQL_Price = SQL_Price + " End"
        SQL_Price = SQL_Price + " ) As Pr"
        SQL_Price = SQL_Price + " From Cu_Pr where Not Product_ID=0"
        SQL_Price = SQL_Price + " Group by CF_id, Product_ID"

        ' S_SV: sold totals per CF/PS, with Ac_IO as a multiplier on every quantity. Lines with
        ' S_INVOICE=2 and no real invoiced quantity are valued at X.Pr. Other lines use
        ' S_ValuePlusTax, or quantity times X.Pr when that is NULL. A missing price row makes the
        ' product NULL, which SUM skips.
        Dim S_SV As String = "Select "
        S_SV = S_SV + "CF_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty, "
        S_SV = S_SV + " Sum("
        S_SV = S_SV + " Case When SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 Then S_Qty*Ac_IO*X.Pr "
        S_SV = S_SV + " Else Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr) End "
        S_SV = S_SV + ") As SV_Value"
        S_SV = S_SV + " From Sale_Value "
        S_SV = S_SV + " Left Join (" & SQL_Price & ") As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        S_SV = S_SV + " Where Sale_Value.Bu_ID=" & iBu.ID
        ' The same SQL_No_NotNormal_Title filter is repeated in each subquery so the sold and
        ' invoiced sides cover the same sale lines.
        S_SV = S_SV + " And " & t_Sale_Value.SQL_No_NotNormal_Title("Sale_Value")
        S_SV = S_SV + " And S_Date < " & DC.Date_Y(EDay) & " "
        S_SV = S_SV + " And CF_ID>0 And PS_ID>0 "
        S_SV = S_SV + " Group By CF_ID,PS_ID "

        ' S_Real_Inv: per sale line, the quantity and money linked through SV_CII to invoices
        ' dated before EDay. The inner joins leave out lines with no invoice link.
        Dim S_Real_Inv As String = "Select Sale_Value.sv_id, sum(SV_CII.Qty) As real_invoiced_qty, sum(SV_Cii.Money) As real_invoiced_value "
        S_Real_Inv = S_Real_Inv + " From Sale_Value "
        S_Real_Inv = S_Real_Inv + " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        S_Real_Inv = S_Real_Inv + " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        S_Real_Inv = S_Real_Inv + " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        S_Real_Inv = S_Real_Inv + " Where Sale_Value.Bu_ID=" & iBu.ID
        S_Real_Inv = S_Real_Inv + " And Sale_Value.S_Date <" & DC.Date_Y(EDay)
        S_Real_Inv = S_Real_Inv + " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        S_Real_Inv = S_Real_Inv + " And Cu_Invoice.CI_Date<" & DC.Date_Y(EDay)
        S_Real_Inv = S_Real_Inv + " And " & t_Sale_Value.SQL_No_NotNormal_Title("Sale_Value")
        S_Real_Inv = S_Real_Inv + " Group By Sale_Value.SV_ID "

        ' SQL_Inv: invoiced totals per CF/PS. A line with S_INVOICE=2 and no real invoiced
        ' quantity counts as fully invoiced at the same X.Pr value S_SV gives it, so it nets to
        ' zero. Other lines use the linked quantity and money*(1+S_TaxRate), for example 1000 at
        ' 0.13 giving 1130. Unlinked lines give NULL and add nothing.
        Dim SQL_Inv As String = " Select "
        SQL_Inv = SQL_Inv + " Sale_Value.CF_ID, Sale_Value.PS_ID,"
        SQL_Inv = SQL_Inv + "Sum(Case When SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 Then S_Qty*Ac_IO Else Real_Invoice.real_invoiced_qty End) As Invoiced_Qty, "
        SQL_Inv = SQL_Inv + "Sum(Case When SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 Then  S_Qty*Ac_IO * X.Pr Else Real_Invoice.real_invoiced_value * (1+Sale_Value.S_TaxRate) End) As Invoiced_Value "
        SQL_Inv = SQL_Inv + " From Sale_Value "
        SQL_Inv = SQL_Inv + " Left Join (" & S_Real_Inv & ") As Real_Invoice On Sale_Value.SV_ID=Real_Invoice.SV_ID "
        SQL_Inv = SQL_Inv + " Left Join (" & SQL_Price & ") As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        SQL_Inv = SQL_Inv + " Where Sale_Value.Bu_ID=" & iBu.ID
        SQL_Inv = SQL_Inv + " And Sale_Value.S_Date <" & DC.Date_Y(EDay)
        SQL_Inv = SQL_Inv + " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        SQL_Inv = SQL_Inv + " And " & t_Sale_Value.SQL_No_NotNormal_Title("Sale_Value")
        SQL_Inv = SQL_Inv + " Group By Sale_Value.CF_ID, Sale_Value.PS_ID  "

        ' The left join keeps pairs with no invoices at their full sold amounts (sold 50, invoiced
        ' 30 gives Qty 20). The filter tests quantity only, so a pair whose quantities match but
        ' whose values differ is dropped.
        Dim SQL As String = "Select SV.Cf_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty,"
        SQL = SQL + " Isnull(SV_Value,0)-Isnull(Invoiced_Value,0) As Value "
        SQL = SQL + " From (" & S_SV & ") As SV "
        SQL = SQL + " Left Join (" & SQL_Inv & ") As Invoiced "
        SQL = SQL + " On SV.CF_ID=Invoiced.CF_ID And Sv.PS_ID = Invoiced.PS_ID "
        SQL = SQL + " Where  Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) <> 0 "
        Return SQL

    End Function
    ''' <summary>
    ''' Returns a batch script that gives, for one CF/PS, running not-invoiced quantity and value
    ''' per month from the first sale month through the month after EndDate. The script creates the
    ''' temp tables #SV and #NIV, so it must run as one batch. Before returning, it queries the
    ''' price and the existing months directly.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As String

        ' ED is the first day of the month after EndDate (EndDate in March gives the first of
        ' April) and serves as the exclusive date bound.
        Dim SD As Date = DC.GetMonth_FirstDay(StartDate)
        Dim ED As Date = DC.GetMonth_FirstDay(DateAdd(DateInterval.Month, 1, EndDate))

        ' The spec version is loaded only to get the product id for the price lookup.
        Dim LastPS As New t_Ps_Version(PS_ID)

        ' Uses the same price CASE as the first overload but is filtered to this CF and product
        ' with no Group By, so MAX returns at most one row.
        Dim SQL_Price As String = ""
        SQL_Price = SQL_Price + " Select  "
        SQL_Price = SQL_Price + " max("
        SQL_Price = SQL_Price + " Case When Cu_Pr.ContractPriceIncludeTax=1 And Isnull(PricePlusTax,0)>0 Then PricePlusTax"
        SQL_Price = SQL_Price + " When Cu_Pr.ContractPriceIncludeTax=1 And Isnull(BackupPlusTax,0)>0 Then BackupPlusTax"
        SQL_Price = SQL_Price + " When Cu_Pr.ContractPriceIncludeTax=0 And Isnull(Cu_Pr.Price,0)>0 Then Cu_Pr.Price* (1+isnull(TaxRate,0)) "
        SQL_Price = SQL_Price + " When Cu_Pr.ContractPriceIncludeTax=0  And Isnull(Cu_Pr.Price,0)=0 And Isnull(PricePlusTax,0)>0 Then PricePlusTax"
        SQL_Price = SQL_Price + " When Cu_Pr.ContractPriceIncludeTax=0  And Isnull(Cu_Pr.Price,0)=0 And Isnull(BackupPlusTax,0)>0 Then BackupPlusTax"
        SQL_Price = SQL_Price + " End"
        SQL_Price = SQL_Price + " ) As Pr"
        SQL_Price = SQL_Price + " From Cu_Pr where Not Product_ID=0"
        SQL_Price = SQL_Price & " And CF_ID=" & CF_ID & " And Product_ID=" & LastPS.f_Product_ID


        ' LastPrice stays 0 when there is no price row or PR is NULL. It is then written into
        ' later SQL as a literal, so price-based valuations become 0.
        Dim LastPrice As Decimal = 0
        Dim Value As Object = DC.GetRow(SQL_Price)
        If Not Value Is Nothing Then
            LastPrice = DC.Isnull(DC.GetRow(SQL_Price)("PR"), 0)
        End If

        ' Exposes the looked-up price on the shared field Current_PS_PR.
        Current_PS_PR = LastPrice

        ' SQL_SV: sold quantity and value per year and month for this pair before ED, valued with
        ' LastPrice in place of the joined price.
        Dim SQL_SV As String = "Select "
        SQL_SV = SQL_SV + "DatePart(yyyy,S_Date) As Y, DatePart(month,S_Date) As M, Sum(S_Qty*Ac_IO) As SV_Qty, "
        SQL_SV = SQL_SV + " Sum("
        SQL_SV = SQL_SV + " Case When SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 Then S_Qty*Ac_IO*" & LastPrice
        SQL_SV = SQL_SV + " Else Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*" & LastPrice & ") End "
        SQL_SV = SQL_SV + ") As SV_Value "
        SQL_SV = SQL_SV + " From Sale_Value "
        SQL_SV = SQL_SV + " Where Sale_Value.Bu_ID=" & iBu.ID
        SQL_SV = SQL_SV + " And " & t_Sale_Value.SQL_No_NotNormal_Title("Sale_Value")
        SQL_SV = SQL_SV + " And S_Date <" & DC.Date_Y(ED) & " "
        SQL_SV = SQL_SV + " And CF_ID=" & CF_ID & " And PS_ID= " & PS_ID
        SQL_SV = SQL_SV + " Group By DatePart(yyyy,S_Date),DatePart(month,S_Date)  "

        ' The earliest sale date of the pair, with no Bu_ID filter, starts the month range; SD is
        ' used when there are no sales. Only its year and month are read later.
        Dim SV_Start_Date As DataRow = DC.GetRow("Select Min(S_Date) As D From Sale_Value Where PS_ID=" & PS_ID & " And CF_ID=" & CF_ID)
        Dim Start_Y_M As Date = SD
        If Not SV_Start_Date Is Nothing Then
            Start_Y_M = DC.Isnull(SV_Start_Date("D"), SD)
        End If

        Dim SQL As String = ""
        ' The script begins by materializing the monthly sales into #SV.
        SQL = "Select * Into #SV From (" & SQL_SV & ") As X ; "

        ' Runs the same monthly query client-side to learn which months already have rows.
        Dim _T_SV As DataTable = DC.GetTable(SQL_SV, True)
        Dim SQL_Where As String = ""
        ' Walks every month from Start_Y_M through ED's month, both included, and inserts a zero
        ' row for each month missing from #SV. For example, with a January start and ED in April,
        ' months Jan–Apr are checked, and if only Feb has sales, Jan, Mar and Apr are inserted.
        For i As Integer = 0 To DateDiff(DateInterval.Month, Start_Y_M, ED)
            Dim TD As Date = DateAdd(DateInterval.Month, i, Start_Y_M)
            Dim AR As DataRow = DC.Find_In_Table_First_Row(_T_SV, "Y,M", TD.Year, TD.Month)
            If AR Is Nothing Then
                SQL_Where = SQL_Where & vbCrLf & "Insert Into #SV (Y,M,SV_Qty,SV_Value) Values (" & TD.Year & "," & TD.Month & ",0,0); "
            End If
        Next

        ' SQL_Inv_1: linked invoiced quantity and money per sale line and invoice date, restricted
        ' to invoices dated before ED.
        Dim SQL_Inv_1 As String = "Select Sale_Value.sv_id,Cu_Invoice.CI_Date,sum(SV_CII.Qty) As real_invoiced_qty, sum(SV_Cii.Money) As real_invoiced_value "
        SQL_Inv_1 = SQL_Inv_1 + " From Sale_Value "
        SQL_Inv_1 = SQL_Inv_1 + " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Inv_1 = SQL_Inv_1 + " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Inv_1 = SQL_Inv_1 + " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Inv_1 = SQL_Inv_1 + " Where Sale_Value.Bu_ID=" & iBu.ID
        SQL_Inv_1 = SQL_Inv_1 + " And Sale_Value.S_Date <" & DC.Date_Y(ED)
        SQL_Inv_1 = SQL_Inv_1 + " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID= " & PS_ID
        SQL_Inv_1 = SQL_Inv_1 + " And Cu_Invoice.CI_Date<" & DC.Date_Y(ED)
        SQL_Inv_1 = SQL_Inv_1 + " And " & t_Sale_Value.SQL_No_NotNormal_Title("Sale_Value")
        SQL_Inv_1 = SQL_Inv_1 + " Group By Sale_Value.SV_ID,Cu_Invoice.CI_Date "

        ' One row per sale line and invoice date, dated by the invoice, or by the sale date when
        ' there is no linked invoice. The S_INVOICE=2 rule matches the first overload, priced with
        ' LastPrice.
        Dim SQL_Inv As String = " Select "
        SQL_Inv = SQL_Inv + " Isnull(Real_Invoice.CI_Date,Sale_Value.S_Date) As CI_Date, "
        SQL_Inv = SQL_Inv + "(Case When SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 Then S_Qty*Ac_IO Else Real_Invoice.real_invoiced_qty End) As Invoiced_Qty, "
        SQL_Inv = SQL_Inv + "(Case When SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 Then  S_Qty*Ac_IO * " & LastPrice & " Else Real_Invoice.real_invoiced_value * (1+Sale_Value.S_TaxRate) End) As Invoiced_Value "
        SQL_Inv = SQL_Inv + " From Sale_Value "
        SQL_Inv = SQL_Inv + " Left Join (" & SQL_Inv_1 & ") As Real_Invoice On Sale_Value.SV_ID=Real_Invoice.SV_ID "
        SQL_Inv = SQL_Inv + " Where Sale_Value.Bu_ID=" & iBu.ID
        SQL_Inv = SQL_Inv + " And Sale_Value.S_Date <" & DC.Date_Y(ED)
        SQL_Inv = SQL_Inv + " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID= " & PS_ID
        SQL_Inv = SQL_Inv + " And " & t_Sale_Value.SQL_No_NotNormal_Title("Sale_Value")

        ' Buckets invoiced amounts by the year and month of that date.
        Dim SQL_INV_2 As String = "Select Datepart(yyyy,CI_Date) As Y, DatePart(month,Ci_Date) As M," & vbCrLf &
                "                Sum(Invoiced_Qty) As Invoiced_Qty, Sum(Invoiced_Value) As Invoiced_Value" & vbCrLf &
                "                From (" & SQL_Inv & ") As SI " & vbCrLf &
                "                Group By  Datepart(yyyy,CI_Date), DatePart(month,Ci_Date)  "

        ' The full outer join keeps months that appear on only one side. DQty and DValue are sold
        ' minus invoiced within each month, stored in #NIV.
        Dim SQL_NotInvoiced_List As String = "Select Isnull(SV.Y,Invoiced.Y) As Y, Isnull(SV.M,Invoiced.M) As M, Isnull(Sv.SV_Qty,0) - isnull(Invoiced.Invoiced_Qty,0) As DQty,"
        SQL_NotInvoiced_List = SQL_NotInvoiced_List + " Isnull(SV_Value,0)-Isnull(Invoiced_Value,0) As DValue "
        SQL_NotInvoiced_List = SQL_NotInvoiced_List + " Into #NIV "
        SQL_NotInvoiced_List = SQL_NotInvoiced_List + " From #SV As SV "
        SQL_NotInvoiced_List = SQL_NotInvoiced_List + " Full Outer Join (" & SQL_INV_2 & ") As Invoiced "
        SQL_NotInvoiced_List = SQL_NotInvoiced_List + " On SV.Y=Invoiced.Y And Sv.M = Invoiced.M; "

        ' Order matters: #SV is created, then the zero rows are inserted, then #NIV is built from
        ' #SV.
        SQL = SQL & vbCrLf & SQL_Where & vbCrLf & SQL_NotInvoiced_List

        ' The key Y*100+M orders months across years. Each row sums DQty and DValue over all
        ' months up to its own, so monthly DQty of 10, -4 and 6 give 10, 6 and 12.
        Dim SQL_N_Q As String = SQL & " Select Y,M, NotInvoicedQty = Isnull((Select Sum(Sub.DQty) From #NIV As Sub " &
                                 " Where Sub.Y*100+Sub.M <= Ori.Y*100+Ori.M),0), " &
                                 "  NotInvoicedValue = Isnull((Select Sum(Sub.DValue) From #NIV As Sub " &
                                 " Where Sub.Y*100+Sub.M <= Ori.Y*100+Ori.M),0)  " &
                                 " From #NIV As Ori "


        Return SQL_N_Q

    End Function

    ''' <summary>
    ''' Tax-exclusive price per CF/PS/product effective at period start, from both cu_pr and
    ''' cu_pr_his. UNION ALL keeps rows from both tables even when their keys match. In _f, a
    ''' tax-inclusive Price of 113 at TaxRate 0.13 gives 100; otherwise PricePlusTax, then
    ''' BackUpPlusTax, is divided by (1+TaxRate).
    ''' </summary>
    Private Function SQL_Get_Price() As String

        Dim _f As String = "Case When ContractPriceIncludeTax=0 And Price>0 Then Price " +
        " When ContractPriceIncludeTax=1 And Price>0 Then Price/(1+TaxRate) " +
        " When Price=0 And PricePlusTax>0 Then PricePlusTax/(1+TaxRate) " +
        " Else BackUpPlusTax/(1+TaxRate) End As 不含税价, "

        ' A row is in effect when EffectiveDate <= period start < ExpireDate. Rows where both
        ' tax-inclusive prices are 0 or NULL are excluded.
        Dim CFPSP As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID," & _f & " TaxRate, PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " &
                              " From cu_pr  " &
                              " Where  " & DC.Date_Y(Get_SD()) & " >= cu_pr.EffectiveDate And " &
                              DC.Date_Y(Get_SD()) & " < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Dim CFPSP_His As String = "Select CF_ID, PS_ID, Product_ID," & _f & "TaxRate,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " &
                              " From cu_pr_his  " &
                              " Where  " & DC.Date_Y(Get_SD()) & " >= EffectiveDate And " &
                              DC.Date_Y(Get_SD()) & " < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Return CFPSP & " union all " & CFPSP_His

    End Function

    ''' <summary>
    ''' Cu_Pr rows that expired on or before period start. CalPrice always divides PricePlusTax by
    ''' (1+TaxRate), whatever ContractPriceIncludeTax holds.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String

        Dim _f As String = "Case When ContractPriceIncludeTax=0 And Price>0 Then Price " +
        " When ContractPriceIncludeTax=1 And Price>0 Then Price/(1+TaxRate) " +
        " When Price=0 And PricePlusTax>0 Then PricePlusTax/(1+TaxRate) " +
        " Else BackUpPlusTax/(1+TaxRate) End As 不含税价, "

        Dim CFPSP As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID," & _f & "TaxRate,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价, PricePlusTax/(1+TaxRate) AS CalPrice" &
                              " From cu_pr  " &
                              " Where  " & DC.Date_Y(Get_SD()) & " >= ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Return CFPSP

    End Function

    ''' <summary>
    ''' Cu_Pr rows whose EffectiveDate is after period start, with the same price CASE.
    ''' </summary>
    Private Function SQL_Get_Price_Future() As String

        Dim _f As String = "Case When ContractPriceIncludeTax=0 And Price>0 Then Price " +
        " When ContractPriceIncludeTax=1 And Price>0 Then Price/(1+TaxRate) " +
        " When Price=0 And PricePlusTax>0 Then PricePlusTax/(1+TaxRate) " +
        " Else BackUpPlusTax/(1+TaxRate) End As 不含税价, "

        Dim CFPSP As String = " Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID," & _f & " TaxRate, PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " &
                              " From cu_pr  " &
                              " Where  " & DC.Date_Y(Get_SD()) & " < cu_pr.EffectiveDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "


        Return CFPSP

    End Function

    ''' <summary>
    ''' Receivable balance per CF before period start. Invoice totals minus payments allocated
    ''' through Cu_Pay_Invoice are combined with payments that have no associated invoice sum. SC
    ''' filters only the invoice-linked parts by SubjectCompany_ID.
    ''' </summary>
    Private Function SQL_NotPay_Lm(Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.ALL) As String
        Dim SD As Date = Get_SD()

        Dim S_I As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        S_I = S_I + " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " AND Cu_Invoice.Bu_ID= " & iBu.ID & "  And CI_Date <" & DC.Date_Y(SD) & " "
        If SC = t_Sale_Report.SettleScope.SH Then
            S_I = S_I & " And Cu_Invoice.SubjectCompany_ID=6"
        End If
        If SC = t_Sale_Report.SettleScope.NO_SH Then
            S_I = S_I & " And Cu_Invoice.SubjectCompany_ID<>6"
        End If

        S_I = S_I + " Group By Cu_Invoice.CF_ID "

        Dim S_P As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        S_P = S_P & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        S_P = S_P & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        S_P = S_P & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        S_P = S_P & " And Pay_Date<'" & SD & "' "
        If SC = t_Sale_Report.SettleScope.SH Then
            S_P = S_P & " And Cu_Invoice.SubjectCompany_ID=6 "
        End If
        If SC = t_Sale_Report.SettleScope.NO_SH Then
            S_P = S_P & " And Cu_Invoice.SubjectCompany_ID<>6 "
        End If
        S_P = S_P & " AND CU_Invoice.Bu_ID= " & iBu.ID & " Group By CU_Pay.CF_ID "

        ' The full outer join keeps CFs with only invoices or only payments; an invoice total of
        ' 500 and payments of 300 give 200.
        Dim SQL_IV_P As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        SQL_IV_P = SQL_IV_P & "(" & S_I & ") As IV "
        SQL_IV_P = SQL_IV_P & " Full Outer Join (" & S_P & ") As P On IV.CF_ID=P.CF_ID "


        ' Unassociated payments are negated so that adding them lowers the balance.
        Dim SQL_Unsigned_Pay As String = "Select CF_ID, -Sum(Pay_Money) As LeftPay From Cu_Pay Where Company_ID=" & iBu.Company.ID & " And Isnull(Associated_Invoice_Sum,0)=0 And Pay_Date<" & DC.Date_Y(SD) & "  AND CU_Pay.Bu_ID= " & iBu.ID & " Group By CF_ID "


        ' UNION ALL plus Group By adds both parts per CF, so 200 and -50 give 150.
        Return "Select CF_ID, Sum(LeftPay) As LeftPay From ((" & SQL_IV_P & ") Union All (" & SQL_Unsigned_Pay & ")) As U Group By CF_ID "
    End Function
    ''' <summary>
    ''' Same balance calculation as SQL_NotPay_Lm, but bounded by period end ED instead of period
    ''' start.
    ''' </summary>
    Private Function SQL_NotPay(Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.ALL) As String


        Dim ED As Date = Get_ED()

        Dim S_I As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        S_I = S_I & " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CI_Date<" & DC.Date_Y(ED) & " "
        If SC = t_Sale_Report.SettleScope.SH Then
            S_I = S_I & " And Cu_Invoice.SubjectCompany_ID=6 "
        End If
        If SC = t_Sale_Report.SettleScope.NO_SH Then
            S_I = S_I & " And Cu_Invoice.SubjectCompany_ID<>6 "
        End If

        S_I = S_I & "  AND Cu_Invoice.Bu_ID= " & iBu.ID & " Group By Cu_Invoice.CF_ID "

        Dim S_P As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        S_P = S_P & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        S_P = S_P & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        S_P = S_P & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        S_P = S_P & " And  Pay_Date<'" & ED & "' "
        If SC = t_Sale_Report.SettleScope.SH Then
            S_P = S_P & " And Cu_Invoice.SubjectCompany_ID=6 "
        End If
        If SC = t_Sale_Report.SettleScope.NO_SH Then
            S_P = S_P & " And Cu_Invoice.SubjectCompany_ID<>6 "
        End If
        S_P = S_P & " AND Cu_Invoice.Bu_ID= " & iBu.ID & " Group By CU_Pay.CF_ID "

        Dim SQL_IV_P As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        SQL_IV_P = SQL_IV_P & "(" & S_I & ") As IV "
        SQL_IV_P = SQL_IV_P & " Full Outer Join (" & S_P & ") As P On IV.CF_ID=P.CF_ID "


        Dim SQL_Unsigned_Pay As String = "Select CF_ID, -Sum(Pay_Money) As LeftPay From Cu_Pay Where Company_ID=" & iBu.Company.ID & " And Isnull(Associated_Invoice_Sum,0)=0 And Pay_Date<" & DC.Date_Y(ED) & " AND CU_Pay.Bu_ID= " & iBu.ID & " Group By CF_ID "


        Return "Select CF_ID, Sum(LeftPay) As LeftPay From ((" & SQL_IV_P & ") Union All (" & SQL_Unsigned_Pay & ")) As U Group By CF_ID "
    End Function
    ''' <summary>
    ''' Distinct customer/CF/spec/item/product/IV combinations from the company's sale lines,
    ''' excluding the three listed Ac_Title_ID values, rows with NULL PS_ID and rows with CF_ID 0.
    ''' </summary>
    Private Function SQL_NotPay_PS() As String
        Return "Select Distinct Customer_ID,CF_ID, PS_ID, Item_ID, Product_ID, IV_ID From Sale_Value Where Ac_Title_ID Not In (" & 2302 & "," & 2306 & "," & 2303 & ")  And Sale_Value.Company_ID=" & iBu.Company.ID & " And Not PS_ID Is null And Not CF_ID = 0 "
    End Function
    ''' <summary>
    ''' Combinations on invoice lines of invoices with Pay_Status below 2, plus those on invoices
    ''' with Pay_Status 2 or more that have a payment in or after the period start year. Company_ID
    ''' or SubjectCompany_ID may match, and UNION removes duplicates across both parts.
    ''' </summary>
    Private Function SQL_NotPay_PS2() As String
        Dim Cu_CII As String = "Select Distinct Customer_ID,CF_ID, PS_ID, Item_ID, Product_ID, IV_ID  FROM Cu_invoice " & vbCrLf &
            "            Inner Join CII On Cu_Invoice.Ci_ID=Cii.Ci_ID" & vbCrLf &
            "            Where (Company_ID=" & iBu.Company.ID & " OR SubjectCompany_ID=" & iBu.Company.ID & ") And Pay_Status <" & 2 & " And PS_ID>0 "

        Dim CU_Invoiced As String = "Select Distinct Cu_invoice.Customer_ID,Cu_invoice.CF_ID, PS_ID, Item_ID, Product_ID, IV_ID  FROM Cu_invoice " & vbCrLf &
            "            Inner Join CII On Cu_Invoice.Ci_ID=Cii.Ci_ID" & vbCrLf &
            "            Inner Join Cu_Pay_Invoice On Cu_Pay_Invoice.CI_ID=Cu_Invoice.CI_ID " & vbCrLf &
            "            Inner Join Cu_Pay On Cu_Pay.CP_ID = Cu_Pay_Invoice.CP_ID " & vbCrLf &
            "            Where (Cu_invoice.Company_ID=" & iBu.Company.ID & " OR Cu_invoice.SubjectCompany_ID=" & iBu.Company.ID & ") And Cu_invoice.Pay_Status >=" & 2 & " And PS_ID>0 And DatePart(yyyy,Cu_Pay.Pay_Date)>= " & Get_SD().Year
        Return Cu_CII & " Union " & CU_Invoiced

    End Function
    ''' <summary>
    ''' Payments dated in [period start, period end) per CF, split into Cash (Is_Acceptance NULL or
    ''' 0) and Acceptance (1). Pay includes every amount, so other Is_Acceptance values count only
    ''' in Pay. Invoice-allocated sums and unassociated payments are added together per CF, and SC
    ''' filters only the allocated part.
    ''' </summary>
    Private Function SQL_Pay(Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.ALL) As String


        Dim S_P_C As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        S_P_C = S_P_C & " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        S_P_C = S_P_C & " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        S_P_C = S_P_C & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        S_P_C = S_P_C & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        S_P_C = S_P_C & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        S_P_C = S_P_C & " And Pay_Date>=" & DC.Date_Y(Get_SD()) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " "
        If SC = t_Sale_Report.SettleScope.SH Then
            S_P_C = S_P_C & " And Cu_Invoice.SubjectCompany_ID=6 "
        End If
        If SC = t_Sale_Report.SettleScope.NO_SH Then
            S_P_C = S_P_C & " And Cu_Invoice.SubjectCompany_ID<>6 "
        End If
        S_P_C = S_P_C & "  AND Cu_Invoice.Bu_ID= " & iBu.ID & " Group By CU_Pay.CF_ID "


        Dim S_Cu_P As String = "Select CF_ID, Sum(Pay_Money) As Pay,  Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance  From Cu_Pay Where Company_ID=" & iBu.Company.ID & " And Isnull(Associated_Invoice_Sum,0)=0  And Pay_Date>=" & DC.Date_Y(Get_SD()) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " AND Cu_Pay.Bu_ID= " & iBu.ID & " Group By CF_ID "

        Return "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance  From (" & S_P_C & " Union All " & S_Cu_P & ") As UP Group By CF_ID "


    End Function
#End Region

End Class
