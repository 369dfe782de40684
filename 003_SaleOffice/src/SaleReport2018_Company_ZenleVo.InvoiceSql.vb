' Builds SQL text for a per-customer sales report and runs none of it. It covers stock movement
' totals across accounting books, invoiced amounts split by their link to sale-value rows,
' uninvoiced balances, contract price lookups and receivable balances. Most queries keep only the
' CF_ID/PS_ID pairs returned by ZenleVo_CP and use the half-open range from Get_SD up to Get_ED;
' the accumulated variants start at January 1 of Ye. Several functions return multi-statement
' batches that create #SO_IO or #temp_SVCII, so each returned string must run as one batch in one
' session.
Imports DataControl
Imports ERP

Partial Public Class SaleReport2018_Company_ZenleVo

    ''' <summary>
    ''' Builds one grouped SELECT per book from Get_Ac_Books_byType(None) and joins them with Union
    ''' All. It loads the result into #SO_IO and then regroups it, so the returned text is the
    ''' DC.GetTempTable output, then the insert, then the final select.
    ''' </summary>
    Private Function SQL_In_Out()
        Dim iBks = iBu.Get_Ac_Books_byType(Ac_Book_Type.None)
        Dim ioSQL As String = ""
        Dim In_OutT = DC.GetTempTable("#SO_IO")
        Dim theSD As New Date(Ye, 1, 1)

        ' The first book starts ioSQL and each later book is prefixed with Union All, so the text
        ' never begins with a dangling Union All.
        For B = 0 To iBks.Count - 1
            Dim iBk As Ac_Book = iBks(B)
            Dim eSQL As String = "Select L.Des_ID As CF_ID, Ac.PS_ID,Ac.Product_ID,"
            ' Sign handling differs by column. Columns using -Ac_IO turn rows with negative Ac_IO
            ' into positive amounts: a title 807 row with Ac_IO=-1 and quantity 5 adds 5 to
            ' ManuOut. BackOut, RetailOut and OtherOut take Ac_Quantity with no direction applied.
            eSQL += " Sum(Case When Ac_Title_ID In (800,809) Then Ac_IO*Ac_Quantity Else 0 End) As OtherIn, "
            eSQL += " Sum(Case When Ac_Title_ID In (801,804) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            eSQL += " Sum(Case When Ac_Title_ID In (807,808,840,841,842,843) Then -Ac_IO*Ac_Quantity Else 0 End) As ManuOut, "
            eSQL += " Sum(Case When Ac_Title_ID In (820) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            eSQL += " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            eSQL += " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            eSQL += " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            eSQL += " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            eSQL += " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            eSQL += " Sum(Case When Ac_Title_ID In (825) Then Ac_Quantity Else 0 End) As OtherOut "

            ' The table name comes from each book, so each branch of the union reads a different
            ' table. The brackets allow names that need quoting.
            eSQL &= "  From [" & iBk.Ac_Table & "] As Ac "
            eSQL &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            ' The inner join keeps only movements whose lot destination and PS_ID appear in
            ' ZenleVo_CP.
            eSQL &= " Inner Join (" & ZenleVo_CP() & ") As R On R.CF_ID=L.Des_ID And R.PS_ID=Ac.PS_ID "

            ' The range includes Get_SD and excludes Get_ED, so a movement dated exactly on Get_ED
            ' is not counted.
            eSQL &= " Where Ac.Ac_Date>='" & Get_SD() & "' And Ac.Ac_Date< " & DC.Date_Y(Get_ED) & ""
            eSQL &= " Group By L.Des_ID, Ac.PS_ID,Ac.Product_ID " & vbCrLf
            If B = 0 Then
                ioSQL = eSQL & vbCrLf
            Else
                ioSQL &= " Union All " & vbCrLf & eSQL
            End If
        Next

        ' The union runs once into #SO_IO so the regrouping below can read the per-book rows as a
        ' single table.
        Dim iSQL = "Select * Into #SO_IO From (" & ioSQL & ") As UX; "
        ' The second grouping is needed because the same CF_ID/PS_ID/Product_ID key can appear
        ' once per book. Summing here merges them into one row per key.
        Dim eSQL2 = "Select CF_ID,PS_ID,Product_ID,
            Sum(OtherIn) As OtherIn,Sum(SetIn) As SetIn,Sum(ManuOut) As ManuOut,Sum(NGIn) As NGIn,
            Sum(SetOut) As SetOut,Sum(BackOut) As BackOut,Sum(RetailOut) As RetailOut, Sum(NGOut) As NGOut,
            Sum(WarrantIn) As WarrantIn, Sum(OtherOut) As OtherOut 
            From #SO_IO As UX Group By CF_ID,PS_ID,Product_ID "

        SQL_In_Out = In_OutT & iSQL & eSQL2

    End Function

    ''' <summary>
    ''' Has the same shape as SQL_In_Out, but covers January 1 of Ye up to Get_ED. The per-book rows
    ''' also carry an IniIn column; the final select does not read it, so it does not reach the
    ''' output.
    ''' </summary>
    Private Function SQL_In_Out_Accu()
        Dim iBks = iBu.Get_Ac_Books_byType(Ac_Book_Type.None)
        Dim ioSQL As String = ""
        Dim In_OutT = DC.GetTempTable("#SO_IO")
        Dim theSD = New Date(Ye, 1, 1)

        For B = 0 To iBks.Count - 1
            Dim iBk As Ac_Book = iBks(B)
            Dim eSQL As String = "Select L.Des_ID As CF_ID, Ac.PS_ID, Ac.Product_ID,"
            eSQL += " Sum(Case When Ac_Title_ID In (800) Then Ac_IO*Ac_Quantity Else 0 End) As IniIn, "
            eSQL += " Sum(Case When Ac_Title_ID In (800,809) Then Ac_IO*Ac_Quantity Else 0 End) As OtherIn, "
            eSQL += " Sum(Case When Ac_Title_ID In (801,804) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            eSQL += " Sum(Case When Ac_Title_ID In (807,808,840,841,842,843) Then -Ac_IO*Ac_Quantity Else 0 End) As ManuOut, "
            eSQL += " Sum(Case When Ac_Title_ID In (820) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            eSQL += " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            eSQL += " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            eSQL += " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            eSQL += " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            eSQL += " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            eSQL += " Sum(Case When Ac_Title_ID In (825) Then Ac_Quantity Else 0 End) As OtherOut "

            eSQL &= "  From [" & iBk.Ac_Table & "] As Ac "
            eSQL &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            eSQL &= " Inner Join (" & ZenleVo_CP() & ") As R On R.CF_ID=L.Des_ID And R.PS_ID=Ac.PS_ID "
            ' With Ye=2018 this keeps movements from 2018-01-01 up to the day before Get_ED.
            eSQL &= " Where Ac.Ac_Date>=" & DC.Date_Y(theSD) & " And Ac.Ac_Date< " & DC.Date_Y(Get_ED) & ""
            eSQL &= " Group By L.Des_ID, Ac.PS_ID,Ac.Product_ID " & vbCrLf

            If B = 0 Then
                ioSQL = eSQL & vbCrLf
            Else
                ioSQL &= " Union All " & vbCrLf & eSQL
            End If
        Next

        Dim iSQL = " Select * Into #SO_IO From (" & ioSQL & ") As UX; "
        Dim eSQL2 = "Select CF_ID,PS_ID,Product_ID,
            Sum(OtherIn) As OtherIn,Sum(SetIn) As SetIn,Sum(ManuOut) As ManuOut,Sum(NGIn) As NGIn,
            Sum(SetOut) As SetOut,Sum(BackOut) As BackOut,Sum(RetailOut) As RetailOut, Sum(NGOut) As NGOut,
            Sum(WarrantIn) As WarrantIn, Sum(OtherOut) As OtherOut 
            From #SO_IO As UX Group By CF_ID,PS_ID,Product_ID "

        SQL_In_Out_Accu = In_OutT & iSQL & eSQL2

    End Function

    ''' <summary>
    ''' Sums invoice lines for the period that are not linked through sv_cii to any sale_value row
    ''' with the listed titles. It first rebuilds #temp_SVCII and then anti-joins it.
    ''' </summary>
    Private Function SQL_Invoiced_Normal()
        Dim eSQL = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) "

        Dim iSQL As String = ""
        iSQL &= ""
        ' The drop-if-exists lets this batch rerun in a session where this or another function
        ' already created #temp_SVCII.
        iSQL &= " if object_id('tempdb..#temp_SVCII') is not null "
        iSQL &= " drop table #temp_SVCII ; "
        iSQL &= " Select * Into #temp_SVCII From (" & eSQL & ") As X; "

        eSQL = "Select "
        eSQL &= " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        eSQL &= " From Cu_Invoice "
        eSQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        eSQL &= " Inner Join (" & ZenleVo_CP() & ") AS R On R.CF_ID=Cu_Invoice.CF_ID And R.PS_ID=CII.PS_ID "
        eSQL &= " Left Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        eSQL &= " Where "
        eSQL &= " Cu_Invoice.Bu_ID=" & theBu.ID

        eSQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED) & " "
        ' Invoices of CI_Type 4 are excluded here and in every other invoice query in this class.
        eSQL &= " And Not Cu_Invoice.CI_Type=4 "
        eSQL &= " And X.CII_ID is null "

        eSQL &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "

        Return iSQL & eSQL
    End Function


    ''' <summary>
    ''' Sums only the invoice lines that are linked to sale_value rows with title 2300. It
    ''' inner-joins the rebuilt #temp_SVCII, whose distinct CII_IDs keep a line linked to several
    ''' such rows from being summed more than once.
    ''' </summary>
    Private Function SQL_Invoiced_Normal_Adjust()
        Dim eSQL = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID=2300  "


        Dim iSQL As String = ""
        iSQL &= ""
        iSQL &= " if object_id('tempdb..#temp_SVCII') is not null "
        iSQL &= " drop table #temp_SVCII ; "
        iSQL &= " Select * Into #temp_SVCII From (" & eSQL & ") As X; "

        eSQL = "Select "
        eSQL &= " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        eSQL &= " From Cu_Invoice "
        eSQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        eSQL &= " Inner Join (" & ZenleVo_CP() & ") As R ON R.CF_ID=Cu_Invoice.CF_ID And R.PS_ID=Cii.PS_ID "
        eSQL &= " Inner Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        eSQL &= " Where "
        eSQL &= " Cu_Invoice.Bu_ID=" & theBu.ID

        eSQL &= " And Cu_Invoice.CI_Date> = " & DC.Date_Y(Get_SD) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED) & " "
        eSQL &= " And Cu_Invoice.Bu_ID=" & theBu.ID

        eSQL &= " And Not Cu_Invoice.CI_Type=4 "

        eSQL &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "

        Return iSQL & eSQL
    End Function


    ''' <summary>
    ''' Totals title 2300 rows straight from Sale_Value per CF_ID/PS_ID for the period, without
    ''' going through invoices. The result is then filtered by ZenleVo_CP.
    ''' </summary>
    Private Function SQL_Sale_Adjust()
        Dim iSQL = "Select CF_ID,PS_ID,Sum(S_Qty) As Qty, Sum(S_ValuePlusTax) As Value From Sale_Value "
        iSQL &= "  Where Ac_Title_ID=2300  "

        iSQL &= " And Sale_Value.Bu_ID=" & theBu.ID
        iSQL &= " And Sale_Value.S_Date> = " & DC.Date_Y(Get_SD) & " And Sale_Value.S_Date< " & DC.Date_Y(Get_ED) & " "

        iSQL &= " Group By CF_ID, PS_ID "

        ' Exists filters by ZenleVo_CP without joining it, so a repeated pair there does not
        ' multiply the sums.
        Return "Select * From (" & iSQL & ") As S Where  Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
    End Function

    ''' <summary>
    ''' Uses the same #temp_SVCII set as SQL_Invoiced_Normal but inner-joins it, so it returns the
    ''' linked lines that function leaves out. The ZenleVo_CP filter is applied after grouping.
    ''' </summary>
    Private Function SQL_Invoiced_Normal_Not()
        ' This title list matches SQL_Invoiced_Normal, so lines tied to 2351 that it drops are
        ' picked up here.
        Dim eSQL = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) "

        Dim iSQL As String = ""
        iSQL &= ""
        iSQL &= " if object_id('tempdb..#temp_SVCII') is not null "
        iSQL &= " drop table #temp_SVCII ; "
        iSQL &= " Select * Into #temp_SVCII From (" & eSQL & ") As X; "

        eSQL = "Select "
        eSQL &= " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        eSQL &= " From Cu_Invoice "
        eSQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        eSQL &= " Inner Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        eSQL &= " Where "
        eSQL &= " Cu_Invoice.Bu_ID=" & theBu.ID

        eSQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED) & " "
        eSQL &= " And Not Cu_Invoice.CI_Type=4 "
        eSQL &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "

        ' vbCrLf separates the temp-table statements from the final select in the returned batch.
        Return iSQL & vbCrLf & "Select * From (" & eSQL & ") As S Where  Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
    End Function

    ''' <summary>
    ''' Sums every invoice line for the period whatever its sale-value link, grouped per
    ''' CF_ID/PS_ID.
    ''' </summary>
    Private Function SQL_Invoiced()
        Dim eSQL = "Select "
        eSQL &= " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        eSQL &= " From Cu_Invoice "
        eSQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        eSQL &= " Inner Join (" & ZenleVo_CP() & ") AS R ON R.CF_ID=Cu_Invoice.CF_ID And R.PS_ID=CII.PS_ID "
        eSQL &= " Where "
        eSQL &= " Cu_Invoice.Bu_ID=" & theBu.ID

        eSQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED) & " "
        eSQL &= " And Not Cu_Invoice.CI_Type=4 "
        eSQL &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return eSQL
    End Function

    ''' <summary>
    ''' Is the year-to-date form of SQL_Invoiced, running from January 1 of Ye to Get_ED. It filters
    ''' on iBu.ID where the others use theBu.ID.
    ''' </summary>
    Private Function SQL_Invoiced_Accu()
        Dim theSD = New Date(Ye, 1, 1)
        Dim eSQL = "Select "
        eSQL &= " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        eSQL &= " From Cu_Invoice "
        eSQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        eSQL &= " Inner Join (" & ZenleVo_CP() & ") AS R ON R.CF_ID=Cu_Invoice.CF_ID And R.PS_ID=CII.PS_ID "
        eSQL &= " Where "
        eSQL &= " Cu_Invoice.Bu_ID=" & iBu.ID

        eSQL &= " And Cu_Invoice.CI_Date> = " & DC.Date_Y(theSD) & " And Cu_Invoice.CI_Date< " & DC.Date_Y(Get_ED) & " "
        eSQL &= " And Not Cu_Invoice.CI_Type=4 "
        eSQL &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return eSQL
    End Function

    ''' <summary>
    ''' Returns, per CF_ID/PS_ID, cumulative sale-value quantity and tax-inclusive value before the
    ''' end of month M of year Y, minus the amount treated as invoiced. eSQL_Pr supplies prices,
    ''' eSQL_SV the sales, and eSQL feeding eSQL2 the invoiced side.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(Y As Integer, M As Integer) As String
        Dim theSD = Get_SD(Y, M)
        Dim theED = Get_ED(Y, M)

        Dim eSQL_Pr = ""
        eSQL_Pr &= " Select CF_ID As CF, Product_ID As P, "
        ' Each Cu_Pr row yields a tax-inclusive price and Max picks one per CF/product. For
        ' example, ContractPriceIncludeTax=0, Price=10 and TaxRate=0.13 give 11.3. A row matching
        ' no branch yields NULL, which Max ignores. Cu_Pr rows of any date take part.
        eSQL_Pr &= " max("
        eSQL_Pr &= " Case When Cu_Pr.ContractPriceIncludeTax=1 And Isnull(PricePlusTax,0)>0 then PricePlusTax"
        eSQL_Pr &= " When Cu_Pr.ContractPriceIncludeTax=1 And Isnull(BackupPlusTax,0)>0 then BackupPlusTax"
        eSQL_Pr &= " When Cu_Pr.ContractPriceIncludeTax=0 And Isnull(Cu_Pr.Price,0)>0 then Cu_Pr.Price* (1+isnull(TaxRate,0)) "
        eSQL_Pr &= " When Cu_Pr.ContractPriceIncludeTax=0  And Isnull(Cu_Pr.Price,0)=0 And Isnull(PricePlusTax,0)>0 Then PricePlusTax"
        eSQL_Pr &= " When Cu_Pr.ContractPriceIncludeTax=0  And Isnull(Cu_Pr.Price,0)=0 And Isnull(BackupPlusTax,0)>0 Then BackupPlusTax"
        eSQL_Pr &= " End"
        eSQL_Pr &= " ) As Pr"
        eSQL_Pr += " From Cu_Pr where Not Product_ID=0"
        eSQL_Pr &= " Group by CF_id, Product_ID"

        Dim eSQL_SV = "Select "
        eSQL_SV &= "CF_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty, "
        eSQL_SV &= " Sum("
        ' Sales flagged S_INVOICE=2 with no real invoiced quantity are valued at the looked-up
        ' price. Other rows use S_ValuePlusTax*Ac_IO and fall back to the price only when that is
        ' NULL. A missing price makes the row NULL, which Sum skips.
        eSQL_SV &= " Case When SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 Then S_Qty*Ac_IO*X.Pr "
        eSQL_SV &= " Else Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr) End "
        eSQL_SV &= ") As SV_Value"
        eSQL_SV &= " From Sale_Value "
        eSQL_SV &= " Left Join (" & eSQL_Pr & ") As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        eSQL_SV &= " Where Sale_Value.Bu_ID=" & theBu.ID
        eSQL_SV &= " And " & t_sale_value.SQL_No_NotNormal_Title("Sale_Value")
        ' There is no lower date bound, so the balance is cumulative from the first sale up to
        ' theED.
        eSQL_SV &= " And S_Date <'" & theED & "' "
        eSQL_SV &= " And CF_ID>0 And PS_ID>0 "
        eSQL_SV &= " Group By CF_ID,PS_ID "

        ' Gives, per SV_ID, the quantity and money linked through SV_CII, counting only invoices
        ' dated before theED.
        Dim eSQL = "select Sale_Value.sv_id, sum(SV_CII.Qty) As real_invoiced_qty, sum(SV_Cii.Money) As real_invoiced_value "
        eSQL &= " From Sale_Value "
        eSQL &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        eSQL &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        eSQL &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "

        eSQL &= " Where Sale_Value.Bu_ID=" & theBu.ID
        eSQL &= " And Sale_Value.S_Date <" & DC.Date_Y(theED)
        eSQL &= " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        eSQL &= " And Cu_Invoice.CI_Date<" & DC.Date_Y(theED)
        eSQL &= " And " & t_sale_value.SQL_No_NotNormal_Title("Sale_Value")

        eSQL &= " Group By Sale_Value.SV_ID "
        Dim eSQL2 = " Select "
        eSQL2 &= " Sale_Value.CF_ID, Sale_Value.PS_ID,"
        ' Rows flagged S_INVOICE=2 with no real invoiced quantity count their whole sale quantity
        ' and price-based value as invoiced. Other rows use the linked amounts, with untaxed Money
        ' grossed up by S_TaxRate: 100 at 0.13 gives 113, matching the tax-inclusive SV_Value.
        eSQL2 &= "Sum(CASE WHEN SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 THEN S_Qty*Ac_IO Else Real_Invoice.real_invoiced_qty END) As Invoiced_Qty, "
        eSQL2 &= "Sum(CASE WHEN SALE_VALUE.S_INVOICE=2 And Isnull(S_Real_Invoiced_Qty,0)=0 THEN  S_Qty*Ac_IO * X.Pr Else Real_Invoice.real_invoiced_value * (1+Sale_Value.S_TaxRate) END) As Invoiced_Value "

        eSQL2 &= " From Sale_Value "
        eSQL2 &= " Inner Join (" & ZenleVo_CP() & ") As R ON R.CF_ID= Sale_Value.CF_ID And R.PS_ID= Sale_Value.PS_ID "
        eSQL2 &= " Left Join (" & eSQL & ") As Real_Invoice On Sale_Value.SV_ID=Real_Invoice.SV_ID "
        eSQL2 &= " Left Join (" & eSQL_Pr & ") As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        eSQL2 &= " Where Sale_Value.Bu_ID=" & theBu.ID

        eSQL2 &= " And Sale_Value.S_Date <" & DC.Date_Y(theED)
        eSQL2 &= " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        eSQL2 &= " Group By Sale_Value.CF_ID, Sale_Value.PS_ID  "

        ' Takes the difference per pair. For example, SV_Qty 50 and Invoiced_Qty 30 give Qty 20.
        ' Pairs with no invoiced row count as zero invoiced, and a pair whose quantities net to
        ' zero is dropped even if its values differ.
        Return "Select SV.Cf_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty," _
                & " Isnull(SV_Value,0)-Isnull(Invoiced_Value,0) As Value " _
                & " From (" & eSQL_SV & ") As SV " _
                & " Inner Join (" & ZenleVo_CP() & ") As R ON R.CF_ID= SV.CF_ID And R.PS_ID= SV.PS_ID " _
                & " Left Join (" & eSQL2 & ") As Invoiced " _
                & " On SV.CF_ID=Invoiced.CF_ID And Sv.PS_ID = Invoiced.PS_ID " _
                & " Where  Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) <> 0 "

    End Function

    ''' <summary>
    ''' Lists contract prices in effect on Get_SD, meaning EffectiveDate up to Get_SD and ExpireDate
    ''' after it, from both cu_pr and cu_pr_his. Union All keeps a pair found in both tables twice.
    ''' </summary>
    Private Function SQL_Get_Price() As String
        ' Gives the tax-exclusive price. Price is used as is when the contract excludes tax and
        ' divided by (1+TaxRate) when it includes it; otherwise PricePlusTax or BackUpPlusTax is
        ' divided. For example, Price 113 under a tax-inclusive contract at 0.13 gives 100. The
        ' trailing comma lets the next column follow directly.
        Dim fSQL = "Case When ContractPriceIncludeTax=0 And Price>0 Then Price " _
                & " When ContractPriceIncludeTax=1 And Price>0 Then Price/(1+TaxRate) " _
                & " When Price=0 And PricePlusTax>0 Then PricePlusTax/(1+TaxRate) " _
                & " Else BackUpPlusTax/(1+TaxRate) End As 不含税价, "

        Dim eSQL = "Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID," & fSQL & " TaxRate, PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " _
                    & " From cu_pr   Where  '" & Get_SD() & "' >= cu_pr.EffectiveDate And '" & Get_SD() & "' < ExpireDate " _
                    & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
        Dim eSQL2 = "Select CF_ID, PS_ID, Product_ID," & fSQL & "TaxRate,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " _
                    & " From cu_pr_his   Where  '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate " _
                    & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Return eSQL & " union all " & eSQL2
    End Function

    ''' <summary>
    ''' Lists cu_pr rows whose ExpireDate is on or before Get_SD, using the same tax-exclusive rule.
    ''' The extra CalPrice column derives only from PricePlusTax.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String
        Dim fSQL = "Case When ContractPriceIncludeTax=0 And Price>0 Then Price " _
                   & " When ContractPriceIncludeTax=1 And Price>0 Then Price/(1+TaxRate) " _
                   & " When Price=0 And PricePlusTax>0 Then PricePlusTax/(1+TaxRate) " _
                   & " Else BackUpPlusTax/(1+TaxRate) End As 不含税价, "
        Return "Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID," & fSQL & "TaxRate,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价" _
                  & ", PricePlusTax/(1+TaxRate) AS CalPrice From cu_pr   Where  '" & Get_SD() & "' >= ExpireDate " _
                    & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
    End Function

    ''' <summary>
    ''' Lists cu_pr rows whose EffectiveDate comes after Get_SD, so none of them is in effect yet.
    ''' </summary>
    Private Function SQL_Get_Price_Future() As String
        Dim fSQL = "Case When ContractPriceIncludeTax=0 And Price>0 Then Price " _
                & " When ContractPriceIncludeTax=1 And Price>0 Then Price/(1+TaxRate) " _
                & " When Price=0 And PricePlusTax>0 Then PricePlusTax/(1+TaxRate) " _
                & " Else BackUpPlusTax/(1+TaxRate) End As 不含税价, "

        Return " Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_PR.Product_ID," & fSQL & " TaxRate, PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价 " _
                  & " From cu_pr   Where  " & DC.Date_Y(Get_SD) & " < cu_pr.EffectiveDate " _
                  & " And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
    End Function

    ''' <summary>
    ''' Gives the receivable balance per CF_ID before Get_SD: invoice totals minus payments
    ''' allocated to invoices, plus unallocated payments as negatives. For example, invoices of
    ''' 1000, allocated payments of 600 and unallocated payments of 100 leave 300.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        Dim theSD = Get_SD()

        Dim iSQL = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        iSQL &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CI_Date<'" & theSD & "' "

        iSQL &= " And Cu_Invoice.SubjectCompany_ID=6"

        iSQL &= " Group By Cu_Invoice.CF_ID "

        Dim pSQL = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        ' The DC.Join calls chain CU_Pay to CU_Pay_Invoice and then to Cu_Invoice using the key
        ' names passed.
        pSQL &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        pSQL &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")

        pSQL &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        pSQL &= " And Pay_Date<'" & theSD & "' "

        pSQL &= " And Cu_Invoice.SubjectCompany_ID=6 "
        pSQL &= " Group By CU_Pay.CF_ID "

        ' The full outer join keeps customers that have only invoices or only payments. Isnull
        ' takes the CF_ID from whichever side exists and treats a missing total as 0.
        Dim eSQL = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "

        eSQL &= "(" & iSQL & ") As IV "
        eSQL &= " Full Outer Join (" & pSQL & ") As P On IV.CF_ID=P.CF_ID "

        ' Payments with no associated invoice sum are counted separately and negated, so they
        ' still reduce the balance.
        Dim zSQL = "Select CF_ID, -Sum(Pay_Money) As LeftPay From Cu_Pay Where Company_ID=6 And Isnull(Associated_Invoice_Sum,0)=0 And Pay_Date<" & DC.Date_Y(theSD) & " Group By CF_ID "

        Return "Select CF_ID, Sum(LeftPay) As LeftPay From ((" & eSQL & ") Union All (" & zSQL & ")) As U Group By CF_ID "

    End Function

    ''' <summary>
    ''' Is the same balance as SQL_NotPay_Lm, but its cutoff is Get_ED, which the variable theSD
    ''' holds here.
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim theSD = Get_ED()

        Dim iSQL = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        iSQL &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CI_Date<'" & theSD & "' "

        iSQL &= " And Cu_Invoice.SubjectCompany_ID=6"
        iSQL &= " Group By Cu_Invoice.CF_ID "

        Dim pSQL = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        pSQL &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        pSQL &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        pSQL &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        pSQL &= " And  Pay_Date<'" & theSD & "' "
        pSQL &= " And Cu_Invoice.SubjectCompany_ID=6 "
        pSQL &= " Group By CU_Pay.CF_ID "

        Dim eSQL = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "

        eSQL &= "(" & iSQL & ") As IV "
        eSQL &= " Full Outer Join (" & pSQL & ") As P On IV.CF_ID=P.CF_ID "

        Dim zSQL = "Select CF_ID, -Sum(Pay_Money) As LeftPay From Cu_Pay Where Company_ID=6 And Isnull(Associated_Invoice_Sum,0)=0 And Pay_Date<" & DC.Date_Y(theSD) & " Group By CF_ID "

        Return "Select CF_ID, Sum(LeftPay) As LeftPay From ((" & eSQL & ") Union All (" & zSQL & ")) As U Group By CF_ID "
    End Function

    ''' <summary>
    ''' Lists distinct customer, PS, item, product and IV_ID combinations from Sale_Value for the
    ''' company, excluding three titles. It has no date filter.
    ''' </summary>
    Private Function SQL_NotPay_PS() As String
        Dim iSQL = "Select Distinct Customer_ID,CF_ID, PS_ID, Item_ID, Product_ID, IV_ID From Sale_Value"
        iSQL &= " Where Ac_Title_ID Not In (" & 2302 & "," & 2306 & "," & 2303 & ") " _
                & " And Sale_Value.Company_ID=" & iBu.Company.ID _
                & " And Not PS_ID Is null And Not CF_ID = 0 "

        Return iSQL

    End Function
    ''' <summary>
    ''' Lists distinct key combinations from invoice lines where the company is the issuer or the
    ''' subject. It takes lines with Pay_Status below 2, plus lines at 2 or above that have a
    ''' payment dated in or after Get_SD's year. Union removes rows repeated across the two parts.
    ''' </summary>
    Private Function SQL_NotPay_PS2() As String
        Dim iSQL = "Select Distinct Customer_ID,CF_ID, PS_ID, Item_ID, Product_ID, IV_ID  FROM Cu_invoice 
            Inner Join CII On Cu_Invoice.Ci_ID=Cii.Ci_ID
            Where (Company_ID=" & iBu.Company.ID & " OR SubjectCompany_ID=" & iBu.Company.ID & ") And Pay_Status <" & 2 & " And PS_ID>0 "

        Dim iSQL2 = "Select Distinct Cu_invoice.Customer_ID,Cu_invoice.CF_ID, PS_ID, Item_ID, Product_ID, IV_ID  FROM Cu_invoice 
            Inner Join CII On Cu_Invoice.Ci_ID=Cii.Ci_ID
            Inner Join Cu_Pay_Invoice On Cu_Pay_Invoice.CI_ID=Cu_Invoice.CI_ID 
            Inner Join Cu_Pay On Cu_Pay.CP_ID = Cu_Pay_Invoice.CP_ID 
            Where (Cu_invoice.Company_ID=" & iBu.Company.ID & " OR Cu_invoice.SubjectCompany_ID=" & iBu.Company.ID & ") And Cu_invoice.Pay_Status >=" & 2
        iSQL2 &= " And PS_ID>0 And DatePart(yyyy,Cu_Pay.Pay_Date)>= " & Get_SD.Year

        Return iSQL & " Union " & iSQL2

    End Function

End Class
