' Builds T-SQL text for a sales report. It covers stock movements, invoiced and adjusted sales,
' amounts still to invoice, contract prices, receivables and payments. Each function returns one
' string, and nothing is executed here. Sub-queries are nested as derived tables and joined or
' combined with Union. Most results are then filtered by Not Exists against ZenleVo_CP() on CF_ID
' and PS_ID. Several batches first drop and fill a temp table (#SO_IO, #temp_SVCII,
' #NotInvoicedQty), then select from it. The whole string must run as one batch so the temp table
' exists when the final select reads it. Period queries run from Get_SD up to, but not including,
' Get_ED. The _Accu variants start on January 1 of Ye instead.
Imports System.Data.SqlClient
Imports ERP
Imports C1.Win.C1FlexGrid
Imports DataControl.StrSql
Imports DataControl
Partial Public Class SaleReport2018_Company_Shanghai


#Region "Inventory"
    '-- 转作流动资金 1000(SD)
    '-- 日常流动资金 1000(Y)

    '********************************************得到年度累计的进出的语句**********************************************
    '双控和用友差别
    Private Function SQL_In_Out_Accu()

        ' One grouped SELECT is built for each account book of type ZhangWuBook returned here, and
        ' the pieces are stacked with Union All below.
        Dim lac As List(Of ERP.Ac_Book)
        lac = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.ZhangWuBook)
        Dim sCfrom As String = ""

        ' This text is placed first in the returned batch, ahead of the Select Into #SO_IO, so a
        ' #SO_IO left in the session is handled before it is filled again.
        Dim SO_IO As String = DC.GetTempTable("#SO_IO") '如果已经存在，就删除

        ' Year-to-date start. With Ye = 2018 and Get_ED = 2018-04-01, rows dated 2018-01-01
        ' through 2018-03-31 are counted, because the end bound is exclusive.
        Dim SVSD As Date = New Date(Ye, 1, 1)


        ' The loop needs at least one book. With none, sCfrom stays empty and the derived table in
        ' sLotIO has no query inside it.
        For I = 0 To lac.Count - 1
            Dim ab As ERP.Ac_Book = lac(I)

            Dim sSelect As String
            ' "In" columns multiply Ac_Quantity by Ac_IO and most "out" columns by -Ac_IO. If a
            ' row has Ac_IO = -1 and Ac_Quantity = 5 under title 802, SetOut gets 5. BackOut,
            ' RetailOut and OtherOut add Ac_Quantity with no Ac_IO factor. Title 800 is listed in
            ' both IniIn and OtherIn, so such a row adds to both columns.
            sSelect = "Select L.Des_ID As CF_ID, PS_ID, Ac.Product_ID,"
            ''引入文件:客户、期初库存
            sSelect = sSelect & " Sum(Case When Ac_Title_ID In (800) Then Ac_IO*Ac_Quantity Else 0 End) As IniIn, "
            '科目:期初库存，其他入库
            sSelect = sSelect & " Sum(Case When Ac_Title_ID In (800,809) Then Ac_IO*Ac_Quantity Else 0 End) As OtherIn, "
            '科目:生产订单入库
            sSelect = sSelect & " Sum(Case When Ac_Title_ID In (801,804) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            '科目:生产领用，生产订单抟换入，生产订单抟换出
            sSelect = sSelect & " Sum(Case When Ac_Title_ID In (807,808,840,841,842,843) Then -Ac_IO*Ac_Quantity Else 0 End) As ManuOut, "
            '科目:不良品转成新件入库
            sSelect = sSelect & " Sum(Case When Ac_Title_ID In (820) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            '科目:销售订单出库，销售订单维修出库，销售订单维修抟出
            sSelect = sSelect & " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            '科目:后工程退货入库
            sSelect = sSelect & " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            '科目:零售出库
            sSelect = sSelect & " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            '科目:不良品出库
            sSelect = sSelect & " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            '科目:领用出库
            sSelect = sSelect & " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            ' This is the last column, so it has no trailing comma before the From clause.
            sSelect = sSelect & " Sum(Case When Ac_Title_ID In (825) Then Ac_Quantity Else 0 End) As OtherOut "

            ' The book's own table name is bracketed. The lot join supplies L.Des_ID, which is
            ' reported as CF_ID.
            sSelect = sSelect & "  From [" & ab.Ac_Table & "] As Ac "
            sSelect = sSelect & " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            ' The date range is half-open, [SVSD, Get_ED), so a movement dated exactly on Get_ED
            ' is left out.
            sSelect = sSelect & " Where Ac.Ac_Date>=" & DC.Date_Y(SVSD) & " And Ac.Ac_Date< " & DC.Date_Y(Get_ED) & ""
            ' Grouping happens inside each book, so one CF/PS/Product can appear once per book.
            ' Those rows are merged again in sSelect2.
            sSelect = sSelect & " Group By L.Des_ID, Ac.PS_ID,Ac.Product_ID " & vbCrLf

            ' Union All is needed rather than Union. Suppose two books each yield (CF 5, PS 7,
            ' Product 9, SetIn 10). Union would collapse these identical rows into one and lose
            ' 10. Union All keeps both, and sSelect2 then gives 20.
            If I = 0 Then
                sCfrom = (sSelect & vbCrLf)
            Else
                sCfrom = sCfrom & " Union All " & vbCrLf & sSelect
            End If
        Next

        ' This materializes every book's rows into #SO_IO, which the final select reads in the
        ' same batch.
        Dim sLotIO As String = " Select * Into #SO_IO From (" & sCfrom & ") As UX; "

        ' This regroups the union across books so each CF/PS/Product appears once with totals
        ' summed over every book.
        Dim sSelect2 As String = "Select CF_ID,PS_ID,Product_ID," & vbCrLf & _
            "            Sum(OtherIn) As OtherIn,Sum(SetIn) As SetIn,Sum(ManuOut) As ManuOut,Sum(NGIn) As NGIn," & vbCrLf & _
            "            Sum(SetOut) As SetOut,Sum(BackOut) As BackOut,Sum(RetailOut) As RetailOut, Sum(NGOut) As NGOut," & vbCrLf & _
            "            Sum(WarrantIn) As WarrantIn, Sum(OtherOut) As OtherOut " & vbCrLf & _
            "            From #SO_IO As UX Group By CF_ID,PS_ID,Product_ID "

        Dim sInOut As String
        ' Customer/product pairs returned by ZenleVo_CP are removed by matching on both CF_ID and
        ' PS_ID, and Product_ID plays no part.
        sInOut = "Select * From (" & sSelect2 & ") As S Where " & _
                " Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "

        ' The order is required: the #SO_IO preparation, then the fill, then the filtered select.
        SQL_In_Out_Accu = SO_IO & sLotIO & sInOut

    End Function

    '********************************************得到已开票的语句---正常的****************************************
    '获取“已开票” 
    '可以全部替代的
    Private Function SQL_Invoiced_Normal()
        '排除一个客户的错误开票，代码15071501-------------------------------------
        Dim SQLByTitle As String
        ' Distinct keeps each CII_ID once. The left join below would otherwise repeat an invoice
        ' line for every matching sale_value row and multiply its Qty and money.
        SQLByTitle = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) "

        Dim sCreateTempTable As String = ""
        ' Dropping first lets the batch run repeatedly in one session without failing on an
        ' existing #temp_SVCII.
        sCreateTempTable = sCreateTempTable & " if object_id('tempdb..#temp_SVCII') is not null "
        sCreateTempTable = sCreateTempTable & " drop table #temp_SVCII ; "
        sCreateTempTable = sCreateTempTable & " Select * Into #temp_SVCII From (" & SQLByTitle & ") As X; "

        'Invoiced
        Dim sSelect5 As String = "Select "
        sSelect5 = sSelect5 & " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        sSelect5 = sSelect5 & " From Cu_Invoice "
        sSelect5 = sSelect5 & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        ' A left join followed by "X.CII_ID is null" keeps only invoice lines absent from
        ' #temp_SVCII. SQL_Invoiced_Normal_Not uses an inner join on the same list, so the two
        ' functions split the same invoice lines between them.
        sSelect5 = sSelect5 & " Left Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        sSelect5 = sSelect5 & " Where "
        sSelect5 = sSelect5 & " Cu_Invoice.Bu_ID=" & theBu.ID
        ' The period runs from Get_SD inclusive to Get_ED exclusive, on the invoice date.
        sSelect5 = sSelect5 & " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        ' Invoices whose CI_Type is 4 are excluded from the totals.
        sSelect5 = sSelect5 & " And Not Cu_Invoice.CI_Type=4 "
        sSelect5 = sSelect5 & " And X.CII_ID is null "
        ' This yields one row per customer and product pair, summing quantity and tax-inclusive
        ' money.
        sSelect5 = sSelect5 & " Group By CII.PS_ID, Cu_Invoice.CF_ID "

        ' The temp-table text comes first in the string, so #temp_SVCII exists before the select
        ' that joins it.
        SQL_Invoiced_Normal = sCreateTempTable & "Select * From (" & sSelect5 & ") As S Where " & _
            " Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "

    End Function
    '********************************************得到已开票的语句---销售调整****************************************
    Private Function SQL_Sale_Adjust()
        Dim sSelect9 As String
        ' Only Sale_Value rows with Ac_Title_ID 2300 in this business unit and period are summed
        ' per CF/PS.
        sSelect9 = "Select CF_ID,PS_ID,Sum(S_Qty) As Qty, Sum(S_ValuePlusTax) As Value From Sale_Value "
        sSelect9 = sSelect9 & "  Where Ac_Title_ID=2300  "
        sSelect9 = sSelect9 & " And Sale_Value.Bu_ID=" & theBu.ID
        sSelect9 = sSelect9 & " And Sale_Value.S_Date> = " & DC.Date_Y(Get_SD()) & " And Sale_Value.S_Date< " & DC.Date_Y(Get_ED()) & " "
        sSelect9 = sSelect9 & " Group By CF_ID, PS_ID "

        ' The same ZenleVo_CP() exclusion used by the invoice queries is applied, so matching
        ' pairs drop out here too.
        SQL_Sale_Adjust = "Select * From (" & sSelect9 & ") As S Where " & _
                " Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "

    End Function
    '********************************************得到已开票的语句---不正常的****************************************
    '获取“已开票” 
    '可以全部替代的
    Private Function SQL_Invoiced_Normal_Not()
        '排除一个客户的错误开票，代码15071501-------------------------------------
        Dim SQLByTitle As String
        ' This list matches SQL_Invoiced_Normal, so lines tied to 2351 that it drops are
        ' picked up here.
        SQLByTitle = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) "

        Dim sCreateTempTable As String = ""
        sCreateTempTable = sCreateTempTable & " if object_id('tempdb..#temp_SVCII') is not null "
        sCreateTempTable = sCreateTempTable & " drop table #temp_SVCII ; "
        sCreateTempTable = sCreateTempTable & " Select * Into #temp_SVCII From (" & SQLByTitle & ") As X; "

        'Invoiced
        Dim sSelect5 As String = "Select "
        sSelect5 = sSelect5 & " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        sSelect5 = sSelect5 & " From Cu_Invoice "
        sSelect5 = sSelect5 & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        ' The inner join keeps only invoice lines listed in #temp_SVCII. For example, if a period
        ' has lines A, B and C and only B is listed, this query totals B while SQL_Invoiced_Normal
        ' totals A and C.
        sSelect5 = sSelect5 & " Inner Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        sSelect5 = sSelect5 & " Where "
        sSelect5 = sSelect5 & " Cu_Invoice.Bu_ID=" & theBu.ID
        sSelect5 = sSelect5 & " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        sSelect5 = sSelect5 & " And Not Cu_Invoice.CI_Type=4 "
        sSelect5 = sSelect5 & " Group By CII.PS_ID, Cu_Invoice.CF_ID "

        ' vbCrLf separates the temp-table statements from the final select.
        SQL_Invoiced_Normal_Not = sCreateTempTable & vbCrLf & "Select * From (" & sSelect5 & ") As S Where " & _
            " Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
    End Function

    '********************************************已开票的语句************************************************
    Private Function SQL_Invoiced()
        '获取“已开票” 
        Dim sSelect5 As String = "Select "
        ' No split by sale title is made here. Unlike the _Normal pair, invoices with
        ' SubjectCompany_ID 6 are also excluded.
        sSelect5 = sSelect5 & " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        sSelect5 = sSelect5 & " From Cu_Invoice "
        sSelect5 = sSelect5 & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        sSelect5 = sSelect5 & " Where "
        sSelect5 = sSelect5 & " Cu_Invoice.Bu_ID=" & theBu.ID
        sSelect5 = sSelect5 & " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        sSelect5 = sSelect5 & " And Not Cu_Invoice.CI_Type=4 "
        sSelect5 = sSelect5 & " And Not Cu_Invoice.SubjectCompany_ID=6 "
        sSelect5 = sSelect5 & " Group By CII.PS_ID, Cu_Invoice.CF_ID "

        Dim s As String
        s = "Select * From (" & sSelect5 & ") As S Where " & _
            " Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
        SQL_Invoiced = s

    End Function

    '********************************************已开票的语句累计************************************************
    Private Function SQL_Invoiced_Accu()
        ' The range runs year to date from January 1 of Ye to Get_ED. Here the business-unit
        ' filter uses iBu.ID, where SQL_Invoiced uses theBu.ID.
        Dim SVSD As Date = New Date(Ye, 1, 1)

        '获取“已开票” 
        Dim sSelect5 As String = "Select "
        sSelect5 = sSelect5 & " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        sSelect5 = sSelect5 & " From Cu_Invoice "
        sSelect5 = sSelect5 & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        sSelect5 = sSelect5 & " Where "
        sSelect5 = sSelect5 & " Cu_Invoice.Bu_ID=" & iBu.ID
        sSelect5 = sSelect5 & " And Cu_Invoice.CI_Date> = " & DC.Date_Y(SVSD) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED()) & " "
        sSelect5 = sSelect5 & " And Not Cu_Invoice.CI_Type=4 "
        sSelect5 = sSelect5 & " And Not Cu_Invoice.SubjectCompany_ID=6 "
        sSelect5 = sSelect5 & " Group By CII.PS_ID, Cu_Invoice.CF_ID "

        Dim s As String
        s = "Select * From (" & sSelect5 & ") As S Where " & _
        " Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "

        SQL_Invoiced_Accu = s
    End Function

    '获取未开票的数量剩余
    Private Function SQL_Not_Invoiced_Qty(Y As Integer, M As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        ' Only ED is used below. Every figure is cumulative up to ED rather than limited to one
        ' month.
        Dim ED As Date = Get_ED(Y, M)

        Dim sPRSelect As String
        sPRSelect = ""
        ' One tax-inclusive price is taken per customer and product, the largest across that
        ' pair's Cu_Pr rows. For example, ContractPriceIncludeTax = 0, Price = 100 and TaxRate =
        ' 0.13 give 113. If no branch matches, CASE yields null, and Pr is null when every row
        ' does.
        sPRSelect = sPRSelect & " Select CF_ID As CF, Product_ID As P, "
        sPRSelect = sPRSelect & " max("
        sPRSelect = sPRSelect & " Case When Cu_Pr.ContractPriceIncludeTax=1 And Isnull(PricePlusTax,0)>0 then PricePlusTax"
        sPRSelect = sPRSelect & " When Cu_Pr.ContractPriceIncludeTax=1 And Isnull(BackupPlusTax,0)>0 then BackupPlusTax"
        sPRSelect = sPRSelect & " When Cu_Pr.ContractPriceIncludeTax=0 And Isnull(Cu_Pr.Price,0)>0 then Cu_Pr.Price* (1+isnull(TaxRate,0)) "
        sPRSelect = sPRSelect & " When Cu_Pr.ContractPriceIncludeTax=0  And Isnull(Cu_Pr.Price,0)=0 And Isnull(PricePlusTax,0)>0 Then PricePlusTax"
        sPRSelect = sPRSelect & " When Cu_Pr.ContractPriceIncludeTax=0  And Isnull(Cu_Pr.Price,0)=0 And Isnull(BackupPlusTax,0)>0 Then BackupPlusTax"
        sPRSelect = sPRSelect & " End"
        sPRSelect = sPRSelect & " ) As Pr"
        sPRSelect = sPRSelect & " From Cu_Pr where Not Product_ID=0"
        sPRSelect = sPRSelect & " Group by CF_id, Product_ID"

        'Get SV by CF,PS
        Dim sSV As String
        sSV = "Select "
        ' Quantities are signed by Ac_IO, so rows with a negative Ac_IO reduce SV_Qty.
        sSV = sSV & "CF_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty, "
        sSV = sSV & " Sum("
        ' A row with S_INVOICE = 2 and no real invoiced quantity is valued at Pr. Otherwise
        ' S_ValuePlusTax is used, falling back to quantity × Pr when it is null. For example, with
        ' S_Qty 10, Ac_IO 1, Pr 113 and a null S_ValuePlusTax, the row adds 1130.
        sSV = sSV & " Case When SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 Then S_Qty*Ac_IO*X.Pr "
        sSV = sSV & " Else Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr) End "
        sSV = sSV & ") As SV_Value"

        sSV = sSV & " From Sale_Value "
        ' A left join keeps sales that have no price row. Their quantity still counts, but a value
        ' computed from Pr becomes null and is skipped by SUM.
        sSV = sSV & " Left Join (" & sPRSelect & ") As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        sSV = sSV & " Where Sale_Value.Bu_ID=" & theBu.ID
        ' The title filter text from ERP.t_sale_value.SQL_No_NotNormal_Title is applied to both
        ' sSV and sRealInvoiced.
        sSV = sSV & " And " & ERP.t_sale_value.SQL_No_NotNormal_Title("Sale_Value")

        sSV = sSV & " And S_Date < " & DC.Date_Y(ED) & " "
        ' Only rows with positive CF_ID and PS_ID enter the totals, the same condition used in
        ' sRealInvoiced and sInvoiced.
        sSV = sSV & " And CF_ID>0 And PS_ID>0 "
        sSV = sSV & " Group By CF_ID,PS_ID "
        '*************************************************************************************

        '6603版本
        '1 根据Item_ID，至SV_CII-CII-Cu_Invoice-沈阳001版，累计RealInvoicedQty，RealInvoicedValue--------------------
        'Get Real Invoiced by CF, PS
        Dim sRealInvoiced As String
        ' Per sale row, this totals the quantity and money linked through SV_CII. Only invoices
        ' dated before ED count.
        sRealInvoiced = "select Sale_Value.sv_id, sum(SV_CII.Qty) As real_invoiced_qty, sum(SV_Cii.Money) As real_invoiced_value "
        sRealInvoiced = sRealInvoiced & " From Sale_Value "
        sRealInvoiced = sRealInvoiced & " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        sRealInvoiced = sRealInvoiced & " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        sRealInvoiced = sRealInvoiced & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        sRealInvoiced = sRealInvoiced & " Where Sale_Value.Bu_ID=" & theBu.ID
        sRealInvoiced = sRealInvoiced & " And Sale_Value.S_Date <" & DC.Date_Y(ED)
        sRealInvoiced = sRealInvoiced & " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        sRealInvoiced = sRealInvoiced & " And Cu_Invoice.CI_Date<" & DC.Date_Y(ED)
        sRealInvoiced = sRealInvoiced & " And " & ERP.t_sale_value.SQL_No_NotNormal_Title("Sale_Value")
        ' Grouping by SV_ID gives at most one row per sale, so the join back to Sale_Value does
        ' not duplicate sale rows.
        sRealInvoiced = sRealInvoiced & " Group By Sale_Value.SV_ID "
        '*************************************************************************************
        'Get Invoiced by CF, PS
        Dim sInvoiced As String
        sInvoiced = " Select "
        sInvoiced = sInvoiced & " Sale_Value.CF_ID, Sale_Value.PS_ID,"
        ' A row with S_INVOICE = 2 and no real invoiced quantity counts its whole signed quantity
        ' as invoiced. Otherwise the linked real quantity is used. With no link that value is
        ' null, and SUM ignores it.
        sInvoiced = sInvoiced & "Sum(CASE WHEN SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 THEN S_Qty*Ac_IO Else Real_Invoice.real_invoiced_qty END) As Invoiced_Qty, "
        ' Linked invoice money is grossed up by the sale row's tax rate. For example, 1000 at
        ' S_TaxRate 0.13 becomes 1130.
        sInvoiced = sInvoiced & "Sum(CASE WHEN SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 THEN  S_Qty*Ac_IO * X.Pr Else Real_Invoice.real_invoiced_value * (1+Sale_Value.S_TaxRate) END) As Invoiced_Value "
        sInvoiced = sInvoiced & " From Sale_Value "
        sInvoiced = sInvoiced & " Left Join (" & sRealInvoiced & ") As Real_Invoice On Sale_Value.SV_ID=Real_Invoice.SV_ID "
        sInvoiced = sInvoiced & " Left Join (" & sPRSelect & ") As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        sInvoiced = sInvoiced & " Where Sale_Value.Bu_ID=" & theBu.ID
        sInvoiced = sInvoiced & " And Sale_Value.S_Date <" & DC.Date_Y(ED)
        sInvoiced = sInvoiced & " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        sInvoiced = sInvoiced & " Group By Sale_Value.CF_ID, Sale_Value.PS_ID  "
        '*************************************************************************************


        Dim ss As String = ""
        ' The remaining quantity is sold minus invoiced. For example, SV_Qty 120 and Invoiced_Qty
        ' 100 leave 20. A pair with no invoiced row keeps all 120 through isnull.
        ss = "Select SV.Cf_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty,"
        ss = ss & " Isnull(SV_Value,0)-Isnull(Invoiced_Value,0) As Value "
        ss = ss & " From (" & sSV & ") As SV "
        ss = ss & " Left Join (" & sInvoiced & ") As Invoiced "
        ss = ss & " On SV.CF_ID=Invoiced.CF_ID And Sv.PS_ID = Invoiced.PS_ID "
        ' Only the quantity decides which rows are kept. A pair whose quantity nets to 0 is
        ' dropped even if its value difference is not 0.
        ss = ss & " Where  Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) <> 0 "

        SQL_Not_Invoiced_Qty = ""
        ' The result is materialized into #NotInvoicedQty, then the ZenleVo_CP() exclusion is
        ' applied when reading it back in the same batch.
        SQL_Not_Invoiced_Qty = SQL_Not_Invoiced_Qty & " if object_id('tempdb..#NotInvoicedQty') is not null "
        SQL_Not_Invoiced_Qty = SQL_Not_Invoiced_Qty & " drop table #NotInvoicedQty; "
        SQL_Not_Invoiced_Qty = SQL_Not_Invoiced_Qty & "Select * Into #NotInvoicedQty From (" & ss & ") AS S; " & vbCrLf
        SQL_Not_Invoiced_Qty = SQL_Not_Invoiced_Qty & "Select * From #NotInvoicedQty As S Where " & _
            " Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "

    End Function

    '********************************************获取Price的****************************************************************
    '价格也使用截至报告bg的时间
    Private Function SQL_Get_Price() As String
        ' The CASE derives a tax-exclusive price. For example, ContractPriceIncludeTax = 1, Price
        ' = 113 and TaxRate = 0.13 give 100. When Price is 0 and PricePlusTax is 0 or null, the
        ' Else branch uses BackUpPlusTax. A null Price also falls through to Else.
        Dim sCheckTaxRate As String = "Case When ContractPriceIncludeTax=0 And Price>0 Then Price " & _
                " When ContractPriceIncludeTax=1 And Price>0 Then Price/(1+TaxRate) " & _
                " When Price=0 And PricePlusTax>0 Then PricePlusTax/(1+TaxRate) " & _
                " Else BackUpPlusTax/(1+TaxRate) End As 不含税价, "

        ' Current rows are kept when Get_SD falls in [EffectiveDate, ExpireDate) and at least one
        ' tax-inclusive price is nonzero.
        Dim sTemp As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID," & sCheckTaxRate & _
        " TaxRate, PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
        " From cu_pr " & _
        "  Where  '" & Get_SD() & "' >= cu_pr.EffectiveDate And '" & Get_SD() & "' < ExpireDate " & _
        " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        ' History rows are selected with the same rule. Union All keeps a pair valid in both cu_pr
        ' and cu_pr_his as two rows.
        Dim sTemp2 As String = "Select CF_ID, PS_ID, Product_ID," & sCheckTaxRate & _
        "TaxRate,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
        " From cu_pr_his  " & _
        " Where  '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate " & _
        " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "


        SQL_Get_Price = sTemp & " union all " & sTemp2
    End Function


    Private Function SQL_Get_OldPrice() As String
        Dim sCheckTaxRate As String = "Case When ContractPriceIncludeTax=0 And Price>0 Then Price " & _
                " When ContractPriceIncludeTax=1 And Price>0 Then Price/(1+TaxRate) " & _
                " When Price=0 And PricePlusTax>0 Then PricePlusTax/(1+TaxRate) " & _
                " Else BackUpPlusTax/(1+TaxRate) End As 不含税价, "

        ' This selects cu_pr rows whose ExpireDate is on or before Get_SD. CalPrice divides only
        ' PricePlusTax by 1 + TaxRate, whereas the CASE column can fall back to Price or
        ' BackUpPlusTax.
        Dim sTemp As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID," & sCheckTaxRate & _
        "TaxRate,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价," & _
        " PricePlusTax/(1+TaxRate) AS CalPrice From cu_pr " & _
        "  Where  '" & Get_SD() & "' >= ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
        SQL_Get_OldPrice = sTemp
    End Function

    '获得未来版本的价格---这个版本怎么样，很有问题,未来应该没有  到底需要不需要呢
    Private Function SQL_Get_Price_Future() As String
        Dim sCheckTaxRate As String = "Case When ContractPriceIncludeTax=0 And Price>0 Then Price " & _
                " When ContractPriceIncludeTax=1 And Price>0 Then Price/(1+TaxRate) " & _
                " When Price=0 And PricePlusTax>0 Then PricePlusTax/(1+TaxRate) " & _
                " Else BackUpPlusTax/(1+TaxRate) End As 不含税价, "

        ' This keeps only cu_pr rows that take effect after Get_SD. cu_pr_his is not consulted.
        Dim sTemp As String = " Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID," & sCheckTaxRate & _
        " TaxRate, PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " & _
        " From cu_pr " & _
        "  Where  " & DC.Date_Y(Get_SD()) & " < cu_pr.EffectiveDate " & _
        " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        SQL_Get_Price_Future = sTemp
    End Function
    '********************************************Get NotPay***************************************************************
    Private Function SQL_NotPay_Lm() As String
        ' This computes the receivable per customer just before the period starts. Invoices and
        ' invoice-linked payments are both cut off at SD.
        Dim SD As Date = Get_SD()
        '计算app值
        Dim sSelect1 As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        sSelect1 = sSelect1 & " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CI_Date<'" & SD & "' "
        sSelect1 = sSelect1 & " And Cu_Invoice.SubjectCompany_ID<>6"
        sSelect1 = sSelect1 & " Group By Cu_Invoice.CF_ID "
        Dim sSelect2 As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        sSelect2 = sSelect2 & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        sSelect2 = sSelect2 & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        sSelect2 = sSelect2 & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        sSelect2 = sSelect2 & " And Pay_Date<'" & SD & "' "
        sSelect2 = sSelect2 & " And Cu_Invoice.SubjectCompany_ID<>6 "
        sSelect2 = sSelect2 & " Group By CU_Pay.CF_ID "
        ' The full outer join keeps customers with only invoices or only payments, and isnull
        ' treats the missing side as 0. For example, invoices of 5000 and linked payments of 3000
        ' leave 2000.
        Dim sSelect3 As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        sSelect3 = sSelect3 & "(" & sSelect1 & ") As IV "
        sSelect3 = sSelect3 & " Full Outer Join (" & sSelect2 & ") As P On IV.CF_ID=P.CF_ID "

        ' Payments with no associated invoice sum are subtracted as negative LeftPay. Continuing
        ' the example, a further unlinked 500 brings the customer to 1500.
        Dim sSelect4 As String = "Select CF_ID, -Sum(Pay_Money) As LeftPay From Cu_Pay Where Company_ID=" & iBu.Company.ID & " And Isnull(Associated_Invoice_Sum,0)=0 And Pay_Date<" & DC.Date_Y(SD) & " Group By CF_ID "
        ' Union All, unlike Union, keeps a row of sSelect4 that equals a row of sSelect3 in both
        ' CF_ID and LeftPay, so both count in the sum.
        SQL_NotPay_Lm = "Select CF_ID, Sum(LeftPay) As LeftPay From ((" & sSelect3 & ") Union All (" & sSelect4 & ")) As U Group By CF_ID "

    End Function

    Private Function SQL_NotPay() As String

        ' This is the same computation as SQL_NotPay_Lm, with the cutoff at the period end Get_ED
        ' instead of its start.
        Dim ED As Date = Get_ED()

        '计算app值
        Dim sSelect1 As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        sSelect1 = sSelect1 & " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CI_Date<'" & ED & "' "
        sSelect1 = sSelect1 & " And Cu_Invoice.SubjectCompany_ID<>6"
        sSelect1 = sSelect1 & " Group By Cu_Invoice.CF_ID "
        Dim sSelect2 As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        sSelect2 = sSelect2 & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        sSelect2 = sSelect2 & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        sSelect2 = sSelect2 & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        sSelect2 = sSelect2 & " And  Pay_Date<'" & ED & "' "
        sSelect2 = sSelect2 & " And Cu_Invoice.SubjectCompany_ID<>6 "

        '6是自己0
        sSelect2 = sSelect2 & " Group By CU_Pay.CF_ID "
        Dim sSelect3 As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        sSelect3 = sSelect3 & "(" & sSelect1 & ") As IV "
        sSelect3 = sSelect3 & " Full Outer Join (" & sSelect2 & ") As P On IV.CF_ID=P.CF_ID "

        Dim sSelect4 As String = "Select CF_ID, -Sum(Pay_Money) As LeftPay From Cu_Pay Where Company_ID=" & iBu.Company.ID & " And Isnull(Associated_Invoice_Sum,0)=0 And Pay_Date<" & DC.Date_Y(ED) & " Group By CF_ID "
        ' The linked balance and the unlinked payments are summed per customer, giving one LeftPay
        ' row for each CF_ID.
        SQL_NotPay = "Select CF_ID, Sum(LeftPay) As LeftPay From ((" & sSelect3 & ") Union All (" & sSelect4 & ")) As U Group By CF_ID "

    End Function

    Private Function SQL_NotPay_PS() As String
        '数据相差1089.85
        'S_ValuePlusTax <> 0

        Dim s01 As String '
        ' This lists distinct customer, product and item combinations from sale rows of this
        ' company, excluding titles 2302, 2306 and 2303 and rows with a null PS_ID or a CF_ID of
        ' 0.
        s01 = "Select Distinct Customer_ID,CF_ID, PS_ID, Item_ID, Product_ID, IV_ID From Sale_Value Where Ac_Title_ID Not In (" & 2302 & "," & 2306 & "," & 2303 & ")  And Sale_Value.Company_ID=" & iBu.Company.ID & _
            " And Not PS_ID Is null And Not CF_ID = 0 "

        SQL_NotPay_PS = s01

    End Function

    Private Function SQL_NotPay_PS2() As String

        Dim s81 As String '关联
        ' Combinations from invoices with Pay_Status below 2 are included when the company is
        ' either the invoice's Company_ID or its SubjectCompany_ID.
        s81 = "Select Distinct Customer_ID,CF_ID, PS_ID, Item_ID, Product_ID, IV_ID  FROM Cu_invoice " & vbCrLf & _
    "            Inner Join CII On Cu_Invoice.Ci_ID=Cii.Ci_ID" & vbCrLf & _
    "            Where (Company_ID=" & iBu.Company.ID & " OR SubjectCompany_ID=" & iBu.Company.ID & ") And Pay_Status <" & 2 & " And PS_ID>0 "

        '最后一次收款之后仍有未付款的型号时，也要显示在收款单上
        Dim s83 As String '关联

        ' Invoices with Pay_Status 2 or more are included only when a payment against them is
        ' dated in Get_SD's year or later.
        s83 = "Select Distinct Cu_invoice.Customer_ID,Cu_invoice.CF_ID, PS_ID, Item_ID, Product_ID, IV_ID  FROM Cu_invoice " & vbCrLf & _
    "            Inner Join CII On Cu_Invoice.Ci_ID=Cii.Ci_ID" & vbCrLf & _
    "            Inner Join Cu_Pay_Invoice On Cu_Pay_Invoice.CI_ID=Cu_Invoice.CI_ID " & vbCrLf & _
    "            Inner Join Cu_Pay On Cu_Pay.CP_ID = Cu_Pay_Invoice.CP_ID " & vbCrLf & _
    "            Where (Cu_invoice.Company_ID=" & iBu.Company.ID & " OR Cu_invoice.SubjectCompany_ID=" & iBu.Company.ID & ") And Cu_invoice.Pay_Status >=" & 2 & " And PS_ID>0 And DatePart(yyyy,Cu_Pay.Pay_Date)>= " & Get_SD.Year

        ' Union, not Union All, removes combinations that appear in both s81 and s83, so each
        ' combination is listed once.
        SQL_NotPay_PS2 = s81 & " Union " & s83

    End Function

    '********************************************Get Pay******************************************************************
    Private Function SQL_Pay() As String
        '计算
        Dim sSelect7 As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        ' Payments are split by Is_Acceptance, with null treated as 0. For example, PI_Money 1000
        ' with a null flag adds 1000 to Cash. A flag other than 0 or 1 counts in Pay but in
        ' neither Cash nor Acceptance.
        sSelect7 = sSelect7 & " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        sSelect7 = sSelect7 & " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance "
        sSelect7 = sSelect7 & " From CU_Pay "
        sSelect7 = sSelect7 & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        sSelect7 = sSelect7 & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        sSelect7 = sSelect7 & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        sSelect7 = sSelect7 & " And Pay_Date>=" & DC.Date_Y(Get_SD()) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " "
        sSelect7 = sSelect7 & " And Cu_Invoice.SubjectCompany_ID<>6 "
        sSelect7 = sSelect7 & " Group By CU_Pay.CF_ID "
        ' Payments with no associated invoice sum are taken from Cu_Pay directly, with the same
        ' cash and acceptance split, so they also count in the period totals.
        Dim sSelect8 As String = "Select CF_ID, Sum(Pay_Money) As Pay, " & _
            " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash," & _
            " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance " & _
            " From Cu_Pay Where Company_ID=" & iBu.Company.ID & " And Isnull(Associated_Invoice_Sum,0)=0 " & _
            " And Pay_Date>=" & DC.Date_Y(Get_SD()) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & _
            " Group By CF_ID "

        ' The linked and unlinked parts are summed per customer. Union All keeps both even when
        ' their figures are identical.
        SQL_Pay = "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance " & _
            " From (" & sSelect7 & " Union All " & sSelect8 & ") As UP Group By CF_ID "

    End Function

    ''' <summary>
    ''' This is the same as SQL_Pay but year to date, from January 1 of Ye up to Get_ED exclusive.
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        '计算
        Dim SVSD As Date = New Date(Ye, 1, 1)

        Dim sSelect7 As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        sSelect7 = sSelect7 & " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        sSelect7 = sSelect7 & " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance "
        sSelect7 = sSelect7 & " From CU_Pay "
        sSelect7 = sSelect7 & DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        sSelect7 = sSelect7 & DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        sSelect7 = sSelect7 & " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        sSelect7 = sSelect7 & " And Pay_Date>=" & DC.Date_Y(SVSD) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & " "
        sSelect7 = sSelect7 & " And Cu_Invoice.SubjectCompany_ID<>6 "
        sSelect7 = sSelect7 & " Group By CU_Pay.CF_ID "
        Dim sSelect8 As String = "Select CF_ID, Sum(Pay_Money) As Pay, " & _
            " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash," & _
            " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance " & _
            " From Cu_Pay Where Company_ID=" & iBu.Company.ID & " And Isnull(Associated_Invoice_Sum,0)=0 " & _
            " And Pay_Date>=" & DC.Date_Y(SVSD) & " And Pay_Date<" & DC.Date_Y(Get_ED()) & _
            " Group By CF_ID "

        ' The two parts are combined per CF_ID exactly as in SQL_Pay, giving Pay = Cash +
        ' Acceptance whenever every Is_Acceptance is 0, 1 or null.
        SQL_Pay_Accu = "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance " & _
            " From (" & sSelect7 & " Union All " & sSelect8 & ") As UP Group By CF_ID "

    End Function

#End Region

End Class
