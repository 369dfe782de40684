' Builds and shows drill-down detail for one CF_ID, alone or with a Product_ID. Each ShowDetail_
' Sub gets a DataTable from its GetDetail_ Function, binds it to dgvRDetail and formats columns by
' their Chinese alias names. The GetDetail_ functions build SQL Server text by concatenation from
' the report's Ye, Mo, iBook, iBu and the Get_SD/Get_ED bounds, then run it through GetTable. The
' not-invoiced queries subtract summed SV_CII quantities from signed sale quantities
' (Ac_IO*S_Qty), and the refund builders only return SQL text. Because the format calls match
' aliases by name, renaming an alias in SQL needs the same change in the Show method.
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting
Imports C1.Win.C1FlexGrid
Imports DataControl
Imports DataControl.DC
Imports System.Data


Partial Public Class SaleReport_ByCF_Product


    Public Sub ShowDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = GetDetail_NotInvoicedLM(CF_ID, Product_ID)
        ' DataSource is reset to Nothing before the new table is assigned, so the previous
        ' detail's binding is dropped and the grid binds afresh to this table.
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        ' With this pattern, 1234.5 shows as 1,234.5, a whole number shows without decimals, and 0
        ' shows as 0.
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")

    End Sub

    ''' <summary>
    ''' Passes Y and M to the LM builder, using the values DC.GetLM_Ye and GetLM_Mo return for day 1
    ''' of the report's Ye/Mo.
    ''' </summary>
    Public Function GetDetail_NotInvoicedLM(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim NYe As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim NMo As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))
        Dim sSQL As String = SQL_Not_Invoiced_Qty_Detail_LM(NYe, NMo, CF_ID, Product_ID)
        Return GetTable(sSQL, True)
    End Function

    Public Sub ShowDetail_NotInvoicedLY(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = GetDetail_NotInvoicedLY(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")

    End Sub

    ''' <summary>
    ''' The period is fixed at month 12 of the year before Ye, so Mo has no effect here. The table
    ''' has the same shape as GetDetail_NotInvoiced, including SV_ID and 发票号.
    ''' </summary>
    Public Function GetDetail_NotInvoicedLY(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim sSQL As String = SQL_Not_Invoiced_Qty_Detail(Ye - 1, 12, CF_ID, Product_ID)
        Return GetTable(sSQL, True)
    End Function

    ''' <summary>
    ''' Lists sale values of this book, CF_ID and product dated before Get_ED(Y, M) whose signed
    ''' quantity is not fully covered by invoice lines dated before that bound. Beside each row it
    ''' shows the invoice numbers and quantity invoiced within the Get_SD/Get_ED range of the month
    ''' that GetNM_Ye/GetNM_Mo give for Y, M.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Qty_Detail_LM(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)
        Dim NYe As Integer = GetNM_Ye(Y, M), NMo As Integer = GetNM_Mo(Y, M)
        Dim NSD As Date = Get_SD(NYe, NMo)
        Dim NED As Date = Get_ED(NYe, NMo)

        ' Takes invoice lines for this CF_ID and product dated from NSD up to but not including
        ' NED, skipping CI_Type 4. A NULL CI_Type makes Not ... = 4 unknown, so those lines are
        ' dropped as well.
        Dim sSQLInvoice As String = "Select "
        sSQLInvoice &= " Cu_Invoice.CI_No, SV_CII.SV_ID, SV_CII.Qty "
        sSQLInvoice &= " From Cu_Invoice "
        sSQLInvoice &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        sSQLInvoice &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        sSQLInvoice &= " Where "
        sSQLInvoice &= " Cu_Invoice.CI_Date> = '" & NSD & "' And Cu_Invoice.CI_Date< '" & NED & "' "
        sSQLInvoice &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.Product_ID=" & Product_ID
        sSQLInvoice &= " And Not Cu_Invoice.CI_Type=4 "

        Dim sSQLNIV As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        ' FOR XML PATH('') joins a row's invoice numbers as ",A,B" and STUFF drops the first
        ' character, giving "A,B". XML escaping turns & or < inside a number into &amp; or &lt;.
        ' sSQLInvoice is inlined twice, so it must stay valid as a derived table in both places.
        sSQLNIV &= "stuff((Select ',' + CI_No From (" & sSQLInvoice & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & sSQLInvoice & ") As a "
        sSQLNIV &= " Group By a.SV_ID "

        ' Gives, per sale value, the total SV_CII quantity on invoices dated before ED. Unlike
        ' sSQLInvoice there is no CI_Type filter, so type-4 invoices count toward Invoiced_Qty
        ' here.
        Dim sSQLIV As String = " Select "
        sSQLIV &= " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        sSQLIV &= " From Sale_Value "
        sSQLIV &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        sSQLIV &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        sSQLIV &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        sSQLIV &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQLIV &= " And Sale_Value.S_Date <'" & ED & "' "
        sSQLIV &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.Product_ID=" & Product_ID
        sSQLIV &= " And CU_Invoice.CI_Date <'" & ED & "' "
        sSQLIV &= " Group By Sale_Value.SV_ID "

        ' Get_CF_CC's text is spliced straight in front of the first column, so it must be empty
        ' or end with a comma for the statement to parse.
        Dim sSQL As String = "Select " & Get_CF_CC(CF_ID)
        sSQL &= " S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数, "
        sSQL &= " n.CI_No As 本月开票号, n.Qty As 本月开票数 "
        sSQL &= " From Sale_Value "
        sSQL &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        ' Left joins keep sale values that have no invoice at all. Their Invoiced_Qty is NULL,
        ' ISNULL turns it into 0, and the whole signed quantity is reported as not invoiced. The
        ' join to n only adds annotation and never removes a row.
        sSQL &= " Left Join (" & sSQLIV & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        sSQL &= " Left Join (" & sSQLNIV & ") As n On Sale_Value.SV_ID=n.SV_ID "
        sSQL &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQL &= " And S_Date <'" & ED & "' "
        sSQL &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.Product_ID=" & Product_ID
        ' Drops fully invoiced rows. Example: Ac_IO=1, S_Qty=100 and Invoiced_Qty=60 give 原数量 100
        ' and 未开票数 40, and the row stays. With Invoiced_Qty=100 the difference is 0 and the row
        ' goes. With Ac_IO=-1, S_Qty=10 and no invoices, both columns show -10.
        sSQL &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Return sSQL
    End Function

    ''' <summary>
    ''' Applies the same not-invoiced test as the LM builder, cut at Get_ED(Y, M), but lists every
    ''' linked non-type-4 invoice with its date instead of one month's invoices. The query is built
    ''' in stages: candidate sale values, their invoice lines, a per-SV list, and then the final
    ''' select.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty_Detail(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        ' Gives, per sale value, the quantity on invoices dated before ED. It is used twice below:
        ' as an inner join to pick candidates and as a left join in the final select.
        Dim sSQLInvoice As String = " Select ", sSQL As String
        sSQLInvoice &= " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        sSQLInvoice &= " From Sale_Value "
        sSQLInvoice &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        sSQLInvoice &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        sSQLInvoice &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        sSQLInvoice &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQLInvoice &= " And Sale_Value.S_Date <'" & ED & "' "
        sSQLInvoice &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.Product_ID=" & Product_ID
        sSQLInvoice &= " And CU_Invoice.CI_Date <'" & ED & "' "
        sSQLInvoice &= " Group By Sale_Value.SV_ID "

        ' The first value of sSQL keeps only sale values that have some invoice before ED and
        ' still show a nonzero remainder. It is embedded into sSql_Inv before sSQL is overwritten
        ' for the final select, so this order of steps must be kept.
        sSQL = "Select "
        sSQL &= " Sale_Value.SV_ID, S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目,"
        sSQL &= " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        sSQL &= " From Sale_Value "
        sSQL &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        sSQL &= " Inner Join (" & sSQLInvoice & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        sSQL &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQL &= " And S_Date <'" & ED & "' "
        sSQL &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.Product_ID=" & Product_ID
        sSQL &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        ' Takes invoice lines for the candidate sale values. There is no CI_Date filter, so
        ' invoices of any date linked to them are listed, while Invoiced_Qty counts only those
        ' before ED.
        Dim sSql_Inv As String = "Select "
        sSql_Inv &= " Cu_Invoice.CI_No,Cu_Invoice.CI_Date,  SV_CII.SV_ID, SV_CII.Qty "
        sSql_Inv &= " From Cu_Invoice "
        sSql_Inv &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        sSql_Inv &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        sSql_Inv &= " Inner Join (" & sSQL & ") As sl on sl.SV_ID=SV_CII.SV_ID "
        sSql_Inv &= " Where "
        sSql_Inv &= "  Cu_Invoice.CF_ID=" & CF_ID & " And CII.Product_ID=" & Product_ID
        sSql_Inv &= " And Not Cu_Invoice.CI_Type=4 "

        ' Each entry is CI_No, a space, and CI_Date in CONVERT style 111 (yyyy/mm/dd). After STUFF
        ' removes the leading comma the result reads like 'No1 yyyy/mm/dd,No2 yyyy/mm/dd'. Because
        ' sSql_Inv is inlined twice, the candidate query runs inside both derived tables.
        Dim sSQLNIV As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        sSQLNIV &= "stuff((Select ',' + CI_No+' '+ CONVERT(varchar(100), CI_Date,111) From (" & sSql_Inv & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & sSql_Inv & ") As a "
        sSQLNIV &= " Group By a.SV_ID "

        ' The left joins bring back sale values with no invoice at all, which the candidate
        ' query's inner join left out. For these rows 已开票数 and 发票号 are NULL and 未开票数 is the full
        ' signed quantity.
        sSQL = "Select " & Get_CF_CC(CF_ID)
        sSQL &= " Sale_Value.SV_ID, S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目,"
        sSQL &= " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, n.CI_No As 发票号, "
        sSQL &= " Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        sSQL &= " From Sale_Value "
        sSQL &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        sSQL &= " Left Join (" & sSQLInvoice & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        sSQL &= " Left Join (" & sSQLNIV & ") As n on N.SV_ID=Sale_Value.SV_ID "
        sSQL &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQL &= " And S_Date <'" & ED & "' "
        sSQL &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.Product_ID=" & Product_ID
        sSQL &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Return sSQL

    End Function


    ''' <summary>
    ''' Returns, per CF_ID and product pair, the signed quantity and tax-inclusive value of
    ''' Ac_Title_ID 2350 sale values dated from 1 January of Y up to Get_ED(Y, M), minus what
    ''' invoices dated before that bound cover. Only pairs with both IDs above zero appear, and
    ''' pairs whose remainder is zero are still returned.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Refund_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        Dim FD As Date = New Date(Y, 1, 1)
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        Dim sSQLSV As String = "Select "
        ' When S_ValuePlusTax is NULL the value falls back to Ac_IO*S_Qty*X.Pr. Example: S_Qty 10,
        ' Ac_IO -1, no stored value and Pr 5 give -50. If X has no matching row the term is NULL
        ' and SUM skips it.
        sSQLSV &= "CF_ID, Product_ID, Sum(S_Qty*Ac_IO) As SV_Qty, Sum(Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr)) As SV_Value "
        sSQLSV &= " From Sale_Value "
        ' X holds one price per CF/product: MAX(PricePlusTax), or MAX(BackupPlusTax) when every
        ' PricePlusTax in the group is NULL. Cu_Pr rows with Product_ID 0 are ignored.
        sSQLSV &= " Left Join (Select CF_ID As CF, Product_ID As P, isnull(max(PricePlusTax),max(BackupPlusTax)) As Pr From Cu_Pr where Not Product_ID=0 Group by CF_id, Product_ID) As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        sSQLSV &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQLSV &= " And Sale_Value.Ac_Title_ID=" & 2350
        sSQLSV &= " And S_Date >='" & FD & "' "
        sSQLSV &= " And S_Date <'" & ED & "' "
        sSQLSV &= " And CF_ID>0 And Product_ID>0 "
        sSQLSV &= " Group By CF_ID,Product_ID "

        Dim sSQLIV As String = " Select "
        ' Invoiced value is Money*(1+TaxRate). A NULL TaxRate makes that line NULL, so SUM leaves
        ' it out; GetDetail_InvoicedQty instead treats a NULL rate as 0. No CI_Type filter applies
        ' here.
        sSQLIV &= " Sale_Value.CF_ID, Sale_Value.Product_ID, Sum(SV_Cii.Qty) As Invoiced_Qty, Sum(SV_Cii.Money*(1+CII.TaxRate)) As Invoiced_Value "
        sSQLIV &= " From Sale_Value "
        sSQLIV &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        sSQLIV &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        sSQLIV &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        sSQLIV &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQLIV &= " And Sale_Value.Ac_Title_ID=" & 2350
        sSQLIV &= " And Sale_Value.S_Date >='" & FD & "' "
        sSQLIV &= " And Sale_Value.S_Date <'" & ED & "' "
        sSQLIV &= " And Sale_Value.CF_ID>0 And Sale_Value.Product_ID>0 "
        sSQLIV &= " And CU_Invoice.CI_Date <'" & ED & "' "
        sSQLIV &= " Group By Sale_Value.CF_ID, Sale_Value.Product_ID "

        ' SV drives the result, so a pair that has invoices but no sale values in the range is
        ' absent. A pair with no invoices keeps its full quantity and value through ISNULL.
        Dim sSQL As String = "Select SV.Cf_ID, SV.Product_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty, Isnull(SV_Value,0)-isnull(Invoiced_Value,0) As Value "
        sSQL &= " From (" & sSQLSV & ") As SV "
        sSQL &= " Left Join (" & sSQLIV & ") As Invoiced "
        sSQL &= " On SV.CF_ID=Invoiced.CF_ID And Sv.Product_ID = Invoiced.Product_ID "
        Return sSQL
    End Function

    ''' <summary>
    ''' Returns the sale-value aggregate of SQL_Not_Invoiced_Refund_Qty on its own, with the columns
    ''' named Qty and Value. The two copies of the filter and price fallback must stay identical for
    ''' their figures to agree.
    ''' </summary>
    Public Function SQL_Refund_Year_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        Dim FD As Date = New Date(Y, 1, 1)
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)
        Dim sSQLSV As String = "Select "
        sSQLSV &= "CF_ID, Product_ID, Sum(S_Qty*Ac_IO) As Qty, Sum(Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr)) As Value "
        sSQLSV &= " From Sale_Value "
        sSQLSV &= " Left Join (Select CF_ID As CF, Product_ID As P, isnull(max(PricePlusTax),max(BackupPlusTax)) As Pr From Cu_Pr where Not Product_ID=0 Group by CF_id, Product_ID) As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        sSQLSV &= " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        sSQLSV &= " And Sale_Value.Ac_Title_ID=" & 2350
        sSQLSV &= " And S_Date >='" & FD & "' "
        sSQLSV &= " And S_Date <'" & ED & "' "
        sSQLSV &= " And CF_ID>0 And Product_ID>0 "
        sSQLSV &= " Group By CF_ID,Product_ID "
        Return sSQLSV
    End Function
    ''' <summary>
    ''' The unit price keeps up to ten decimals, so a tax-inclusive price with a long fraction is
    ''' not cut to two places in the grid.
    ''' </summary>
    Public Sub ShowDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = GetDetail_InvoicedQty(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        AA.DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")


    End Sub
    ''' <summary>
    ''' Returns one row per invoice line for iBu.ID in the Get_SD()/Get_ED() range. It reads CII.Qty
    ''' directly, so a line counts whether or not it is linked to a sale value. A NULL TaxRate is
    ''' taken as 0 in the unit price, for example Price 10 at rate 0.13 gives 11.3, while 含税金额 is
    ''' the stored MoneyPlusTax.
    ''' </summary>
    Public Function GetDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim sSQL As String = "Select " & Get_CF_CC(CF_ID)
        sSQL &= " Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码,  CII.Qty As 开票数量, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价, MoneyPlusTax As 含税金额 "
        sSQL &= " From Cu_Invoice "
        sSQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        sSQL &= " Where "
        sSQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        sSQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        sSQL &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.Product_ID=" & Product_ID
        sSQL &= " And Not Cu_Invoice.CI_Type=4 "

        Return GetTable(sSQL, True)
    End Function

    Public Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = GetDetail_NotInvoiced(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地,SV_ID")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")

    End Sub
    ''' <summary>
    ''' Uses the report's own Ye and Mo, so the cut-off is Get_ED(Ye, Mo). The LY variant differs
    ''' only in the period it passes.
    ''' </summary>
    Public Function GetDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim sSQL As String = SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, Product_ID)
        Return GetTable(sSQL, True)
    End Function


    Public Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_NotPayLM(CF_ID)
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")

    End Sub
    ''' <summary>
    ''' Returns invoices of this company and CF_ID dated before Get_SD(), where the unpaid amount
    ''' counts only payments dated before that same date. Example: an invoice of 1000 with 400 paid
    ''' before SD shows 未支付金额 600. Payments on or after SD do not reduce it, and a fully paid
    ''' invoice (remainder 0) is left out.
    ''' </summary>
    Public Function GetDetail_NotPayLM(ByVal CF_ID As Integer) As DataTable
        Dim SD As Date = Get_SD()
        Dim sSQLPI As String, sSQL As String
        Dim dt As DataTable


        ' Sums payments per invoice. The company filter is applied only in the outer query, which
        ' joins on CI_ID.
        sSQLPI = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        sSQLPI &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        sSQLPI &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        sSQLPI &= " Where Cu_Invoice.CF_ID=" & CF_ID
        sSQLPI &= " And Cu_Pay.Pay_Date<'" & SD & "' "
        sSQLPI &= " Group By Cu_Pay_Invoice.CI_ID "

        sSQL = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额 From Cu_Invoice "
        sSQL &= " Left Join (" & sSQLPI & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        sSQL &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & SD & "' "
        sSQL &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "

        dt = GetTable(sSQL, True)
        Return dt

    End Function

    Public Sub ShowDetail_Invoiced(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(DgvDetail, "金额", "###,###,###,###,###,##0.##")

    End Sub

    ''' <summary>
    ''' Returns invoices for iBu.ID dated in the Get_SD()/Get_ED() range, excluding CI_Type 4. A
    ''' NULL CI_Type makes &lt;&gt; 4 unknown, so those invoices are excluded too. This method
    ''' filters by Bu_ID, whereas GetDetail_NotPayLM filters by Company_ID.
    ''' </summary>
    Public Function GetDetail_Invoiced(ByVal CF_ID As Integer) As DataTable
        Dim sSQL As String = "Select " & Get_CF_CC(CF_ID)
        sSQL &= " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额 "
        sSQL &= " From Cu_Invoice "
        sSQL &= " Where "
        sSQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        sSQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        sSQL &= " And Cu_Invoice.CF_ID = " & CF_ID

        sSQL &= " And Cu_Invoice.CI_Type<>4 "
        Return GetTable(sSQL, True)
    End Function


    Public Sub ShowDetail_Cash(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Cash(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Returns non-acceptance payments (Is_Acceptance NULL or 0) in the Get_SD()/Get_ED() range.
    ''' The first branch takes those booked under this company; the second, through sSQLCP_ID, takes
    ''' those booked under another company that meet the delegation condition below.
    ''' </summary>
    Public Function GetDetail_Cash(ByVal CF_ID As Integer) As DataTable
        Dim sSQL As String
        sSQL = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额 "
        sSQL &= " From Cu_Pay "
        sSQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        sSQL &= " And  isnull(Is_Acceptance,0)=0 "

        'Case 1: 同事A支付了另外一个公司客户的费用（生产基地属于BU1），但是不由A开票，而是代理公司开票。此时需要统计在代理公司（公司C）的收款中（生成一个Record，BU为生产基地所在的BU1，Company为开票公司C）。
        Dim sSQLCP_ID As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        sSQLCP_ID &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        sSQLCP_ID &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        sSQLCP_ID &= DC.Join("Cu_Pay", "Bu", "Bu_ID")
        ' A payment qualifies when it settles at least one invoice of this company, is itself
        ' booked under a different company, and its Bu's Delegate_Bu_ID points to a Bu of this
        ' company. Distinct stops a payment linked to several invoices from being repeated by the
        ' P2 join.
        sSQLCP_ID &= " Inner Join Bu As Delegate On Bu.Delegate_Bu_ID=Delegate.Bu_ID "
        sSQLCP_ID &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        sSQLCP_ID &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        sSQLCP_ID &= " And Delegate.Company_ID=" & iBu.Company.ID
        sSQLCP_ID &= " And CU_Pay.CF_ID=" & CF_ID

        Dim sSQL_Other As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额 "
        sSQL_Other &= " From Cu_Pay "
        sSQL_Other &= " Inner Join (" & sSQLCP_ID & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        sSQL_Other &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        sSQL_Other &= " And  isnull(Is_Acceptance,0)=0 "

        ' The two branches cannot overlap, because one requires Company_ID equal to this company
        ' and the other unequal, so Union All adds no duplicates. Both select lists must keep the
        ' same columns in the same order.
        Dim FullTable As String = sSQL & " Union All " & sSQL_Other
        Return GetTable(FullTable, True)
    End Function

    Public Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Acceptance(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")

    End Sub
    ''' <summary>
    ''' Mirrors GetDetail_Cash with Is_Acceptance = 1 and two extra columns. Any change to the
    ''' delegation condition has to be made in both methods.
    ''' </summary>
    Public Function GetDetail_Acceptance(ByVal CF_ID As Integer) As DataTable
        Dim sSQL As String
        sSQL = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        sSQL &= " From Cu_Pay "
        sSQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        sSQL &= " And  isnull(Is_Acceptance,0)=1 "

        'Case 1: 同事A支付了另外一个公司客户的费用（生产基地属于BU1），但是不由A开票，而是代理公司开票。此时需要统计在代理公司（公司C）的收款中（生成一个Record，BU为生产基地所在的BU1，Company为开票公司C）。
        Dim sSQLCP_ID As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        sSQLCP_ID &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        sSQLCP_ID &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        sSQLCP_ID &= DC.Join("Cu_Pay", "Bu", "Bu_ID")
        sSQLCP_ID &= " Inner Join Bu As Delegate On Bu.Delegate_Bu_ID=Delegate.Bu_ID "
        sSQLCP_ID &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        sSQLCP_ID &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        sSQLCP_ID &= " And Delegate.Company_ID=" & iBu.Company.ID
        sSQLCP_ID &= " And CU_Pay.CF_ID=" & CF_ID

        Dim sSQL_Other As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        sSQL_Other &= " From Cu_Pay "
        sSQL_Other &= " Inner Join (" & sSQLCP_ID & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        sSQL_Other &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        sSQL_Other &= " And  isnull(Is_Acceptance,0)=1 "

        Dim FullTable As String = sSQL & " Union All " & sSQL_Other
        Return GetTable(FullTable, True)
    End Function
    ''' <summary>
    ''' Uses two fixed decimals, so 5 shows as 5.00 where the other detail grids show 5.
    ''' </summary>
    Public Sub ShowDetail_Warrant_Money(ByVal CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Warrant_Money(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub

End Class
