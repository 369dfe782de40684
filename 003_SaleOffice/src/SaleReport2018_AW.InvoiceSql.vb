' Builds SQL text for a sales report covering one area (AW.F_AW_ID) and the business unit or
' company held by the class; none of these functions runs a query, they only return strings. Most
' start from the same subquery of CF_IDs linked to the area through cf_aw and customer_facility.
' Date bounds are half-open, either from Get_SD() to Get_ED() or, for the accumulated variants,
' from January 1 of Ye up to Get_ED(). Results are keyed by CF_ID and PS_ID, or by CF_ID alone for
' payment and receivable figures, so a caller can line them up per facility. The two queries that
' split invoice lines create the session temp table #temp_SVCII and must be sent as whole batches.
Imports C1.Win.C1FlexGrid
Imports System.Text.RegularExpressions
Imports System.Collections.Generic
Imports C1_Common.CCommon
Imports C1.Win.C1FlexGrid.Util
Imports System.Drawing.Color
Imports DataControl
Imports DataControl.DC
Imports ERP

Partial Public Class SaleReport2018_AW

#Region " 销售原始数据取数 "

    ''' <summary>
    ''' 外贸出货累计
    ''' </summary>
    Private Function SQL_Local_Out_Accu() As String
        ' Each supply book found for the window from Get_SD to Get_ED stores its entries in its
        ' own table (Ac_Table), so the loop below writes one SELECT per book.
        Dim Books As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.Supply, Get_SD, Get_ED)
        ' With no book there is no table to read, so a zero-row query with the same three columns
        ' is returned and a caller can still join or union it.
        If Books.Count = 0 Then
            Return " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        End If
        ' The accumulation starts on January 1 of Ye rather than at Get_SD. For example, Ye = 2018
        ' and Get_ED = 1 March 2018 cover January and February.
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL_Join As String = ""
        For i = 0 To Books.Count - 1
            Dim iBook As Ac_Book = Books(i)
            Dim SQL_S As String
            ' Quantity is the negated sum of Ac_IO*Ac_Quantity. Two rows with Ac_IO = -1 and
            ' quantities 10 and 5 give -((-10)+(-5)) = 15.
            SQL_S = "Select Ac_Entity As CF_ID, PS_ID, -Sum(Ac_IO*Ac_Quantity) As Qty From " & iBook.Ac_Table & " As Ac "
            SQL_S &= " Where Ac_Title_ID In (" & 658 & "," & 657 & "," & 606 & "," & 616 & ") "
            SQL_S &= " And Ac_Date>=" & Date_Y(SD) & " And Ac_Date<" & Date_Y(Get_ED)
            SQL_S &= " Group By Ac_Entity, PS_ID "
            ' The first book starts the text and each later book is appended with UNION ALL, which
            ' keeps rows that repeat across books so they can be summed.
            If i = 0 Then
                SQL_Join = SQL_S
            Else
                SQL_Join = SQL_Join & " Union All " & SQL_S
            End If
        Next

        ' Each book's SELECT is already grouped, so a second grouping is needed only with several
        ' books, where one CF_ID/PS_ID pair can come back once per table and must be merged into
        ' one row.
        If Books.Count > 1 Then
            SQL_Join = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & SQL_Join & ") As XX Group By CF_ID, PS_ID "
        End If
        Return SQL_Join
    End Function


    ''' <summary>
    ''' 用于统计之前已开票的合格数量，以更新
    ''' </summary>
    Private Function SQL_Invoiced_Normal()
        ' Inner join with customer_facility keeps only cf_aw rows whose facility also exists
        ' there.
        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        ' Invoice line IDs linked through SV_CII to sale values under the listed title IDs,
        ' limited to the area's facilities; DISTINCT keeps one row per line even when several sale
        ' values point to it.
        Dim SV_CII_IDs As String = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) And CF_ID In (" & SQL_CF & ") "
        Dim SQL As String = ""
        ' SELECT INTO fails if the temp table already exists in the session, so any earlier copy
        ' is dropped first; the semicolons keep drop, fill and query in one batch.
        SQL &= " if object_id('tempdb..#temp_SVCII') is not null "
        SQL &= " drop table #temp_SVCII ; "
        SQL &= " Select * Into #temp_SVCII From (" & SV_CII_IDs & ") As X; "
        SQL &= "Select "
        SQL &= " Cu_Invoice.CF_ID, CII.PS_ID, "
        SQL &= " Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        ' Left join plus the "X.CII_ID is null" test below keeps only invoice lines absent from
        ' #temp_SVCII. SQL_Invoiced_Normal_Not takes the linked lines, so the two split the same
        ' invoice lines between them.
        SQL &= " Left Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & theBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = " & Date_Y(Get_SD()) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED()) & " "
        SQL &= " And Cu_Invoice.CF_ID In (" & SQL_CF & ") "
        ' Type 4 invoices are left out here; SQL_Warrent_Punish counts only that type.
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " And X.CII_ID is null "
        SQL &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' 销售数量调整
    ''' </summary>
    Private Function SQL_Sale_Adjust()
        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        ' Sums S_Qty and S_ValuePlusTax for title 2300 as stored, with no Ac_IO factor, unlike
        ' SQL_Not_Invoiced_Qty.
        Dim SQL As String = "Select CF_ID,PS_ID,Sum(S_Qty) As Qty, Sum(S_ValuePlusTax) As Value From Sale_Value "
        SQL &= "  Where Ac_Title_ID=2300  "
        SQL &= " And CF_ID In (" & SQL_CF & ") "
        SQL &= " And Sale_Value.Bu_ID=" & theBu.ID
        SQL &= " And Sale_Value.S_Date> = " & Date_Y(Get_SD()) & " And Sale_Value.S_Date< " & Date_Y(Get_ED()) & " "
        SQL &= " Group By CF_ID, PS_ID "
        Return SQL
    End Function


    ''' <summary>
    ''' Same query as SQL_Invoiced_Normal except that the inner join below keeps only invoice lines
    ''' found in #temp_SVCII.
    ''' </summary>
    Private Function SQL_Invoiced_Normal_Not()
        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim SV_CII_IDs As String = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) And CF_ID In (" & SQL_CF & ") "
        Dim SQL As String = ""
        SQL &= " if object_id('tempdb..#temp_SVCII') is not null "
        SQL &= " drop table #temp_SVCII ; "
        SQL &= " Select * Into #temp_SVCII From (" & SV_CII_IDs & ") As X; "
        SQL &= "Select "
        SQL &= " Cu_Invoice.CF_ID, CII.PS_ID, "
        SQL &= " Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & theBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = " & Date_Y(Get_SD()) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED()) & " "
        SQL &= " And Cu_Invoice.CF_ID In (" & SQL_CF & ") "
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Totals all the area's invoice lines in the period per CF_ID/PS_ID, without the
    ''' linked/unlinked split; the dates go in as quoted text instead of through Date_Y.
    ''' </summary>
    Private Function SQL_Invoiced()

        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim SQL As String = "Select "
        SQL &= " Cu_Invoice.CF_ID, CII.PS_ID, "
        SQL &= " Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Where "
        ' Period queries filter by theBu.ID, while SQL_Invoiced_Accu filters by iBu.ID.
        SQL &= " Cu_Invoice.Bu_ID=" & theBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID In (" & SQL_CF & ") "
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Same totals as SQL_Invoiced, but from January 1 of Ye up to Get_ED().
    ''' </summary>
    Private Function SQL_Invoiced_Accu()
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim SQL As String = "Select "
        SQL &= " Cu_Invoice.CF_ID, CII.PS_ID, "
        SQL &= " Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = " & Date_Y(SD) & " And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID In (" & SQL_CF & ") "
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Returns what is still not invoiced per CF_ID/PS_ID at the end of month M of year Y: sale
    ''' quantity and value minus invoiced quantity and value, both counted up to ED.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        Dim SQL As String = "Select "
        ' Value is S_ValuePlusTax*Ac_IO; when that is null it falls back to Ac_IO*S_Qty*price. A
        ' row with null value, Ac_IO = 1, S_Qty = 10 and price 2.5 gives 25.
        SQL &= "CF_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty, Sum(Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr)) As SV_Value "
        SQL &= " From Sale_Value "
        ' One price row per facility and product, grouped so the left join cannot repeat sale
        ' rows: max PricePlusTax, or max BackupPlusTax when no PricePlusTax is present; Product_ID
        ' 0 is skipped.
        SQL &= " Left Join (Select CF_ID As CF, Product_ID As P, isnull(max(PricePlusTax),max(BackupPlusTax)) As Pr From Cu_Pr where Not Product_ID=0 Group by CF_id, Product_ID) As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        ' iBook here is the class-level member, not the loop variable of SQL_Local_Out_Accu.
        SQL &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQL &= " And " & t_sale_value.SQL_No_NotNormal_Title("Sale_Value")
        ' There is no lower date bound, so the figure covers every sale before ED, not only month
        ' M.
        SQL &= " And S_Date <'" & ED & "' "
        ' Rows with CF_ID or PS_ID of zero or below are ignored, here and in the invoiced half.
        SQL &= " And CF_ID>0 And PS_ID>0 "
        SQL &= " Group By CF_ID,PS_ID "

        Dim SQL_Invoiced As String = " Select "
        ' Invoiced value adds tax to the linked amount: Money 100 with TaxRate 0.13 gives 113.
        SQL_Invoiced &= " Sale_Value.CF_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty, Sum(SV_Cii.Money*(1+CII.TaxRate)) As Invoiced_Value "
        SQL_Invoiced &= " From Sale_Value "
        SQL_Invoiced &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Invoiced &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Invoiced &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Invoiced &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQL_Invoiced &= " And " & t_sale_value.SQL_No_NotNormal_Title("Sale_Value")
        SQL_Invoiced &= " And Sale_Value.S_Date <'" & ED & "' "
        SQL_Invoiced &= " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        ' Both the sale date and the invoice date must fall before ED, so an invoice issued after
        ' month end leaves that quantity still counted as not invoiced.
        SQL_Invoiced &= " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Invoiced &= " Group By Sale_Value.CF_ID, Sale_Value.PS_ID "


        ' A left join keeps pairs that have no invoice at all, with isnull turning their invoiced
        ' side into 0. SV_Qty 100 with Invoiced_Qty 60 gives 40; an invoiced pair with no sale row
        ' is dropped.
        Return "Select SV.Cf_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty, " _
            & "Isnull(SV_Value,0)-isnull(Invoiced_Value,0) As Value " _
            & " From (" & SQL & ") As SV " _
            & " Left Join (" & SQL_Invoiced & ") As Invoiced " _
            & " On SV.CF_ID=Invoiced.CF_ID And Sv.PS_ID = Invoiced.PS_ID "


    End Function

    Private Function SQL_Get_Price() As String
        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim SQL As String
        ' Net-of-tax price, taken from the first matching case: Price as is when
        ' ContractPriceIncludeTax = 0; Price/(1+TaxRate) when it is 1 (113 at 0.13 gives 100);
        ' PricePlusTax/(1+TaxRate) when Price is 0; otherwise BackUpPlusTax/(1+TaxRate). A null
        ' Price matches none of the first three and falls through to the backup price.
        Dim NoTaxPriceSQL As String = "Case When ContractPriceIncludeTax=0 And Price>0 Then Price " _
            & " When ContractPriceIncludeTax=1 And Price>0 Then Price/(1+TaxRate) " _
            & " When Price=0 And PricePlusTax>0 Then PricePlusTax/(1+TaxRate) " _
            & " Else BackUpPlusTax/(1+TaxRate) End As 不含税价, "

        ' Current prices in force on Get_SD (EffectiveDate <= SD < ExpireDate) that have at least
        ' one nonzero tax-inclusive price.
        SQL = "Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID," _
            & NoTaxPriceSQL _
            & " TaxRate, PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " _
            & " From cu_pr " _
            & "  Where cu_pr.cf_id in (" + SQL_CF + ") And '" + Get_SD() + "' >= cu_pr.EffectiveDate And '" + Get_SD() + "' < ExpireDate " _
            & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Dim SQL_2 As String
        ' Same filter on the history table; UNION ALL keeps both rows if a facility and product
        ' match in cu_pr and cu_pr_his.
        SQL_2 = "Select CF_ID, PS_ID, Product_ID," _
            & NoTaxPriceSQL _
            & "TaxRate,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " _
            & " From cu_pr_his " _
            & "  Where cf_id in (" + SQL_CF + ") And '" + Get_SD() + "' >= EffectiveDate And '" + Get_SD() + "' < ExpireDate " _
            & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Return SQL & " union all " & SQL_2
    End Function

    ''' <summary>
    ''' Prices in cu_pr whose ExpireDate is on or before Get_SD. CalPrice is always
    ''' PricePlusTax/(1+TaxRate), whatever ContractPriceIncludeTax says.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String
        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim NoTaxPriceSQL As String = "Case When ContractPriceIncludeTax=0 And Price>0 Then Price " _
            & " When ContractPriceIncludeTax=1 And Price>0 Then Price/(1+TaxRate) " _
            & " When Price=0 And PricePlusTax>0 Then PricePlusTax/(1+TaxRate) " _
            & " Else BackUpPlusTax/(1+TaxRate) End As 不含税价, "

        Dim SQL As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID," _
            & NoTaxPriceSQL _
            & "TaxRate,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价, PricePlusTax/(1+TaxRate) AS CalPrice" _
            & " From cu_pr " _
            & "  Where cu_pr.cf_id in (" + SQL_CF + ") And '" + Get_SD() + "' >= ExpireDate " _
            & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
        Return SQL
    End Function

    ''' <summary>
    ''' Receivable balance per facility at Get_SD: invoice totals before SD minus payments before
    ''' SD, across the whole company (Company_ID), leaving out SubjectCompany_ID 6.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        Dim SD As Date = Get_SD()
        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim SQL_Invoice As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQL_Invoice &= " Where  Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID In (" & SQL_CF & ") And CI_Date<'" & SD & "' "
        SQL_Invoice &= " And Cu_Invoice.SubjectCompany_ID<>6"
        SQL_Invoice &= " Group By Cu_Invoice.CF_ID "

        Dim SQL_Pay As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        ' The Sum and the Where rely on columns of CU_Pay_Invoice and Cu_Invoice, which these two
        ' DC.Join calls add after FROM CU_Pay.
        SQL_Pay &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_Pay &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_Pay &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        ' Payments are matched to the area through CU_Pay.CF_ID, not through the invoice's CF_ID.
        SQL_Pay &= " And CU_Pay.CF_ID In (" & SQL_CF & ") And Pay_Date<'" & SD & "' "
        SQL_Pay &= " And Cu_Invoice.SubjectCompany_ID<>6 "
        SQL_Pay &= " Group By CU_Pay.CF_ID "

        Dim SQL As String
        ' A full outer join keeps facilities that have only invoices or only payments, and isnull
        ' takes CF_ID from whichever side exists. Invoice 500 with no payment gives 500; payment
        ' 200 with no invoice gives -200.
        SQL = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay" _
            & " From " _
            & "(" & SQL_Invoice & ") As IV " _
            & " Full Outer Join (" & SQL_Pay & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Same balance as SQL_NotPay_Lm, but counted up to Get_ED, so the pair gives an opening and a
    ''' closing balance.
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim ED As Date = Get_ED()
        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim SQL_Invoice As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQL_Invoice &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID In (" & SQL_CF & ") And CI_Date<'" & ED & "' "
        SQL_Invoice &= " And Cu_Invoice.SubjectCompany_ID<>6"
        SQL_Invoice &= " Group By Cu_Invoice.CF_ID "

        Dim SQL_Pay As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        SQL_Pay &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_Pay &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_Pay &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Pay &= " And CU_Pay.CF_ID In (" & SQL_CF & ") And Pay_Date<'" & ED & "' "
        SQL_Pay &= " And Cu_Invoice.SubjectCompany_ID<>6 "
        SQL_Pay &= " Group By CU_Pay.CF_ID "

        Dim SQL As String
        SQL = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay" _
            & " From " _
            & "(" & SQL_Invoice & ") As IV " _
            & " Full Outer Join (" & SQL_Pay & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL
    End Function

    Private Function SQL_NotPay_PS() As String
        ' Distinct customer, facility, product and invoice keys from Sale_Value for the company,
        ' excluding the listed titles, rows with null PS_ID and rows with CF_ID 0; there is no
        ' date or area filter.
        Dim SQL_Pay As String = "Select Distinct Customer_ID,CF_ID, PS_ID, Item_ID, Product_ID, IV_ID From Sale_Value " _
            & "Where Ac_Title_ID Not In (" & 2302 & "," & 2306 & "," & 2303 & ") " _
            & " And Sale_Value.Company_ID=" & iBu.Company.ID _
            & " And Not PS_ID Is null And Not CF_ID = 0 "

        Return SQL_Pay

    End Function
    Private Function SQL_NotPay_PS2() As String
        ' Distinct keys from invoice lines where the invoice belongs to the company either as
        ' Company_ID or as SubjectCompany_ID, with Pay_Status below 2 and PS_ID above 0.
        Dim SQL_Pay As String = "Select Distinct Customer_ID,CF_ID, PS_ID, Item_ID, Product_ID, IV_ID  FROM Cu_invoice 
            Inner Join CII On Cu_Invoice.Ci_ID=Cii.Ci_ID
            Where (Company_ID=" & iBu.Company.ID & " OR SubjectCompany_ID=" & iBu.Company.ID & ") And Pay_Status <" & 2 & " And PS_ID>0 "


        Return SQL_Pay

    End Function

    Private Function SQL_Pay()
        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim SQL As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        ' Payments are split by Is_Acceptance, with null counted as 0 and so as cash. A row with
        ' any value other than 0 or 1 adds to Pay but to neither Cash nor Acceptance.
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        SQL &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And CU_Pay.CF_ID In (" & SQL_CF & ") And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.SubjectCompany_ID<>6 "
        SQL &= " Group By CU_Pay.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Same split as SQL_Pay, but from January 1 of Ye up to Get_ED.
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim SQL_Pay As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        SQL_Pay &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQL_Pay &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        SQL_Pay &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_Pay &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_Pay &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Pay &= " And CU_Pay.CF_ID In (" & SQL_CF & ") And Pay_Date>=" & Date_Y(SD) & " And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay &= " And Cu_Invoice.SubjectCompany_ID<>6 "
        SQL_Pay &= " Group By CU_Pay.CF_ID "
        Return SQL_Pay
    End Function
    Private Function SQL_Warrent_Punish_Kou() As String
        ' Takes the area's facility subquery from AW.SQL_Get_CF, where the other functions write
        ' it inline.
        Dim SQL_CF As String = AW.SQL_Get_CF

        Dim SQL As String
        SQL = "Select "
        ' Linked amounts plus tax on invoice lines whose sale value has title 2351, negated so
        ' they subtract when added to other figures. Money 100 at TaxRate 0.13 gives -113.
        SQL &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And Cu_Invoice.CF_ID In (" & SQL_CF & ") "
        SQL &= " And Cu_Invoice.CI_Type<> 4 "
        SQL &= " And Sale_Value.Ac_Title_ID = " & 2351
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function
    Private Function SQL_Warrent_Punish_Kou_Accu() As String
        ' Same as SQL_Warrent_Punish_Kou but from January 1 of Ye, with the inline facility
        ' subquery.
        Dim SD As New Date(Ye, 1, 1)

        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim SQL As String
        SQL = "Select "
        SQL &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = " & Date_Y(SD) & " And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And Cu_Invoice.CF_ID In (" & SQL_CF & ") "
        SQL &= " And Cu_Invoice.CI_Type<> 4 "
        SQL &= " And Sale_Value.Ac_Title_ID = " & 2351
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function

    Private Function SQL_Warrent_Punish() As String
        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim SQL As String
        SQL = "Select "
        ' Takes the whole invoice total CI_MoneyPlusTax, negated, for type 4 invoices only; those
        ' are the ones the invoiced-quantity queries leave out.
        SQL &= " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And Cu_Invoice.CF_ID In (" & SQL_CF & ") "
        SQL &= " And Cu_Invoice.CI_Type=4 "
        SQL &= " Group By Cu_Invoice.CF_ID "

        Return SQL
    End Function
    Private Function SQL_Warrent_Punish_Accu() As String
        ' Same as SQL_Warrent_Punish, but from January 1 of Ye up to Get_ED.
        Dim SD As New Date(Ye, 1, 1)

        Dim SQL_CF As String = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.F_AW_ID

        Dim SQL As String
        SQL = "Select "
        SQL &= " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = " & Date_Y(SD) & " And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And Cu_Invoice.CF_ID In (" & SQL_CF & ") "
        SQL &= " And Cu_Invoice.CI_Type=4 "
        SQL &= " Group By Cu_Invoice.CF_ID "

        Return SQL
    End Function
#End Region

#Region "依赖于原始数据的统计"


    Public Sub Hide_Sum_Cols(ByVal f As C1FlexGrid)
        Dim Isum As String
        ' The summary column names go to cfg_Hide_Columns as one comma-separated string, together
        ' with False.
        Isum = "应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计回款,累计三包"
        cfg_Hide_Columns(f, Isum, False)
    End Sub

#End Region

End Class
