' Builds SQL text for a per-customer sales report. Each private function returns one query string
' that the rest of the class can run or nest as a subquery, grouped by CF_ID and often PS_ID.
' Dates come from Get_SD() as an inclusive start and Get_ED() as an exclusive end. The _Accu
' variants replace the start with January 1 of Ye, so they cover the year up to Get_ED(). Queries
' over account books fetch the books iBu returns for a type and join one SELECT per book table
' with Union All. Values and dates are concatenated straight into the text, with each Date turned
' into a string by Visual Basic's default conversion.
Partial Public Class SaleReport_Union_CF

    Private Function SQL_Local_Out() As String
        Dim iAcs As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local_Out, Get_SD(), Get_ED())
        ' With no books this returns a query with the same three columns but zero rows, so a
        ' caller that nests or joins it still gets valid SQL.
        If iAcs.Count = 0 Then Return " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Dim SQL As String = ""
        For I As Integer = 0 To iAcs.Count - 1
            Dim iAc As ERP.Ac_Book = iAcs(I)
            ' Each book table is summed separately per Ac_Entity and PS_ID, over the two title IDs
            ' and the period.
            Dim iSQL As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(Ac_Quantity) As Qty " & _
               "From " & iAc.Ac_Table & " As Ac  " & _
               "Where Ac_Title_ID In (" & 658 & "," & 657 & ") " & _
               " And Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "' Group By Ac_Entity, PS_ID "
            ' The first book starts the string and each later one is appended after Union All,
            ' which keeps duplicate rows rather than merging equal rows from different books.
            If I = 0 Then
                SQL = iSQL
            Else
                SQL &= " Union All " & iSQL
            End If
        Next
        ' After Union All the same CF_ID/PS_ID pair can appear once per book, so the outer
        ' grouping sums them again. For example, book A giving (5,7,10) and book B giving (5,7,3)
        ' become one row (5,7,13). With a single book the inner Group By already yields unique
        ' pairs, so the wrapper is skipped.
        If iAcs.Count > 1 Then
            SQL = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & SQL & ") As XX Group By CF_ID, PS_ID "
        End If
        Return SQL
    End Function

    ''' <summary>
    ''' For each Repair book, fetched here without a date range, aggregates per lot Des_ID, PS_ID
    ''' and Product_ID. It splits Ac_Quantity into eight columns by Ac_Title_ID.
    ''' </summary>
    Private Function SQL_In_Out()
        Dim iAcs As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Repair)
        Dim SQL As String = ""
        For I As Integer = 0 To iAcs.Count - 1
            Dim iAc As ERP.Ac_Book = iAcs(I)
            Dim iSQL As String = "Select L.Des_ID As CF_ID, PS_ID,Product_ID,"
            ' Columns using Ac_IO*Ac_Quantity follow the sign of Ac_IO, while SetOut and NGOut
            ' negate it: a row with Ac_IO -1 and quantity 4 adds 4 to SetOut. BackOut, RetailOut
            ' and OtherOut sum Ac_Quantity without Ac_IO.
            iSQL &= " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            iSQL &= " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            iSQL &= " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            iSQL &= " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            iSQL &= " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            iSQL &= " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            iSQL &= " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            iSQL &= " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "
            iSQL &= "  From [" & iAc.Ac_Table & "] As Ac "
            ' The inner join keeps only book rows whose LotID matches a row in iBu.Lot_Table.
            iSQL &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            iSQL &= " Where Ac.Ac_Date>='" & Get_SD() & "' And Ac.Ac_Date< '" & Get_ED() & "'"
            iSQL &= " Group By L.Des_ID, Ac.PS_ID, Ac.Product_ID " & vbCrLf
            ' There is no outer regrouping here, so with several books the same
            ' CF_ID/PS_ID/Product_ID can appear once per book, and a consumer needing one row per
            ' key has to sum them. With no books the loop never runs and the result is an empty
            ' string.
            If I = 0 Then
                SQL = iSQL & vbCrLf
            Else
                SQL &= " Union All " & vbCrLf & iSQL
            End If
        Next
        Return SQL
    End Function

    ''' <summary>
    ''' Same columns and joins as SQL_In_Out, but the range starts on January 1 of Ye instead of
    ''' Get_SD().
    ''' </summary>
    Private Function SQL_In_Out_Accu()
        Dim iAcs As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Repair)
        Dim SQL As String = ""
        Dim SD As New Date(Ye, 1, 1)
        For I As Integer = 0 To iAcs.Count - 1
            Dim iAc As ERP.Ac_Book = iAcs(I)
            Dim iSQL As String = "Select L.Des_ID As CF_ID, PS_ID,Product_ID,"
            iSQL &= " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            iSQL &= " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            iSQL &= " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            iSQL &= " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            iSQL &= " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            iSQL &= " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            iSQL &= " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            iSQL &= " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "
            iSQL &= "  From [" & iAc.Ac_Table & "] As Ac "
            iSQL &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            iSQL &= " Where Ac.Ac_Date>='" & SD & "' And Ac.Ac_Date< '" & Get_ED() & "'"
            iSQL &= " Group By L.Des_ID, Ac.PS_ID, Ac.Product_ID " & vbCrLf
            If I = 0 Then
                SQL = iSQL & vbCrLf
            Else
                SQL &= " Union All " & vbCrLf & iSQL
            End If
        Next
        Return SQL
    End Function

    ''' <summary>
    ''' Totals invoiced quantity and tax-inclusive value per CF_ID and PS_ID for this Bu's invoices
    ''' dated in the period. Invoices of CI_Type 4 are left out; SQL_Warrent_Punish selects exactly
    ''' those instead.
    ''' </summary>
    Private Function SQL_Invoiced()
        Dim SQL As String = "Select "
        SQL &= " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID =" & iBu.ID
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Year-to-date form of SQL_Invoiced, with identical filters and the start moved to January 1
    ''' of Ye.
    ''' </summary>
    Private Function SQL_Invoiced_Accu()
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL &= " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Per CF_ID and PS_ID, takes the sale quantity and value recorded before ED and subtracts what
    ''' was invoiced against those sales before ED. Both subqueries are bounded only by ED, so the
    ''' result is a running balance since the earliest data rather than one month's movement.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        Dim SQL_SV As String = "Select "
        ' S_ValuePlusTax is used when present; when null, the value falls back to Ac_IO*S_Qty
        ' times the price from X. For example S_Qty 10, Ac_IO 1, no stored value and Pr 2.5
        ' contribute 25.
        SQL_SV &= "CF_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty, Sum(Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr)) As SV_Value "
        SQL_SV &= " From Sale_Value "
        ' X gives one price per CF_ID and Product_ID: the largest PricePlusTax, or the largest
        ' BackupPlusTax when that maximum is null, skipping Product_ID 0. Because it is a left
        ' join, a sale with neither a stored value nor a price adds null, which Sum ignores.
        SQL_SV &= " Left Join (Select CF_ID As CF, Product_ID As P, isnull(max(PricePlusTax),max(BackupPlusTax)) As Pr From Cu_Pr where Not Product_ID=0 Group by CF_id, Product_ID) As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        SQL_SV &= " Where "
        SQL_SV &= " Sale_Value.Bu_ID=" & iBu.ID
        SQL_SV &= " And S_Date <'" & ED & "' "
        ' Rows with CF_ID or PS_ID of zero or less are excluded here and in the invoiced subquery,
        ' so both sides cover the same keys.
        SQL_SV &= " And CF_ID>0 And PS_ID>0 "
        SQL_SV &= " Group By CF_ID,PS_ID "

        Dim SQL_Invoiced As String = " Select "
        ' Invoiced value is rebuilt from the SV_CII link amount times one plus the line's TaxRate,
        ' so only the share of each invoice line linked to a sale counts.
        SQL_Invoiced &= " Sale_Value.CF_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty, Sum(SV_Cii.Money*(1+CII.TaxRate)) As Invoiced_Value "
        SQL_Invoiced &= " From Sale_Value "
        SQL_Invoiced &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Invoiced &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Invoiced &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Invoiced &= " Where Sale_Value.Bu_ID=" & iBu.ID
        SQL_Invoiced &= " And Sale_Value.S_Date <'" & ED & "' "
        SQL_Invoiced &= " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        ' An amount counts as invoiced only if both the sale and its invoice fall before ED.
        SQL_Invoiced &= " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Invoiced &= " Group By Sale_Value.CF_ID, Sale_Value.PS_ID "

        ' The left join keeps sales with no invoice at all, and Isnull treats their invoiced
        ' figures as 0; selling 10 with nothing invoiced gives Qty 10.
        Dim V As String = "Select SV.Cf_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty, Isnull(SV_Value,0)-isnull(Invoiced_Value,0) As Value "
        V &= " From (" & SQL_SV & ") As SV "
        V &= " Left Join (" & SQL_Invoiced & ") As Invoiced "
        V &= " On SV.CF_ID=Invoiced.CF_ID And Sv.PS_ID = Invoiced.PS_ID "

        Return V
    End Function

    ''' <summary>
    ''' Returns prices in force on Get_SD() from both cu_pr and cu_pr_his: EffectiveDate on or
    ''' before it, ExpireDate after it, and at least one nonzero price. Union all keeps a row from
    ''' each table when both match.
    ''' </summary>
    Private Function SQL_Get_Price() As String
        Dim SQL As String = "Select CU_PR.CF_ID, Cu_PR.PS_ID,Cu_Pr.Product_ID,PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价  " & _
         "From cu_pr   " & _
         "Where  '" & Get_SD() & "' >= cu_pr.EffectiveDate And '" & Get_SD() & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Dim SQL2 As String = "Select CF_ID, PS_ID, Product_ID, PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价  " & _
         "From cu_pr_his   " & _
         "Where  '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "

        Return SQL & " union all " & SQL2

    End Function

    ''' <summary>
    ''' Returns cu_pr rows already expired on Get_SD(), with the same nonzero-price filter and
    ''' column aliases as SQL_Get_Price.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String
        Return "Select CU_PR.CF_ID, Cu_PR.PS_ID, Cu_Pr.Product_ID, PricePlusTax As 批量含税价,BackUpPlusTax As 备品含税价  " & _
         "From cu_pr   " & _
         "Where  '" & Get_SD() & "' >= ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(BackUpPlusTax,0)<>0) "
    End Function

    ''' <summary>
    ''' Balance per CF_ID as of Get_SD(). It takes this company and Bu's invoice totals dated before
    ''' that day and subtracts payments applied to the company's invoices with Pay_Date before it.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        Dim ED As Date = Get_SD()
        Dim SQL As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQL &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And Cu_Invoice.Bu_ID=" & iBu.ID & " And CI_Date<'" & ED & "' "
        SQL &= " Group By Cu_Invoice.CF_ID "

        Dim SQL2 As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        SQL2 &= DataControl.DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL2 &= DataControl.DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL2 &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL2 &= " And Pay_Date<'" & ED & "' "
        SQL2 &= " Group By CU_Pay.CF_ID "

        ' The full outer join keeps customers found on only one side, and Isnull supplies the
        ' CF_ID and a zero for the missing total. Invoices of 100 with no payment give 100, and a
        ' payment of 30 with no invoice gives -30.
        Dim SQL_X As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        SQL_X &= "(" & SQL & ") As IV "
        SQL_X &= " Full Outer Join (" & SQL2 & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL_X
    End Function

    ''' <summary>
    ''' Same balance as SQL_NotPay_Lm, but cut at Get_ED() instead of Get_SD().
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim ED As Date = Get_ED()
        Dim SQL As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQL &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And Cu_Invoice.Bu_ID=" & iBu.ID & " And CI_Date<'" & ED & "' "
        SQL &= " Group By Cu_Invoice.CF_ID "

        Dim SQL2 As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay From CU_Pay "
        SQL2 &= DataControl.DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL2 &= DataControl.DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL2 &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL2 &= " And Pay_Date<'" & ED & "' "
        SQL2 &= " Group By CU_Pay.CF_ID "

        Dim SQL_X As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From "
        SQL_X &= "(" & SQL & ") As IV "
        SQL_X &= " Full Outer Join (" & SQL2 & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL_X
    End Function

    ''' <summary>
    ''' Payments dated in the period per CF_ID, split by Is_Acceptance into Cash (null or 0) and
    ''' Acceptance (1). Any other value counts in Pay but in neither split.
    ''' </summary>
    Private Function SQL_Pay() As String
        Dim SQL2 As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        SQL2 &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQL2 &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        SQL2 &= DataControl.DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL2 &= DataControl.DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL2 &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL2 &= " And  Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL2 &= " Group By CU_Pay.CF_ID "
        Return SQL2
    End Function
    ''' <summary>
    ''' Year-to-date form of SQL_Pay, starting January 1 of Ye.
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim iSD As New Date(Ye, 1, 1)
        Dim SQL2 As String = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        SQL2 &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQL2 &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance  From CU_Pay "
        SQL2 &= DataControl.DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL2 &= DataControl.DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL2 &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL2 &= " And  Pay_Date>='" & iSD & "' And Pay_Date<'" & Get_ED() & "' "
        SQL2 &= " Group By CU_Pay.CF_ID "
        Return SQL2
    End Function

    ''' <summary>
    ''' Per CF_ID, negates the tax-inclusive value of invoice-to-sale links in the period whose sale
    ''' row has Ac_Title_ID 2351, skipping CI_Type 4 invoices.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou() As String
        Dim SQL As String = "Select "
        ' Money*(1+TaxRate) rebuilds the tax-inclusive amount: 100 at rate 0.13 gives 113,
        ' reported as -113.
        SQL &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CI_Type<> 4 "
        SQL &= " And Sale_Value.Ac_Title_ID = " & 2351
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function
    ''' <summary>
    ''' Year-to-date form of SQL_Warrent_Punish_Kou, from January 1 of Ye.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou_Accu() As String
        Dim iSD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & iSD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CI_Type<> 4 "
        SQL &= " And Sale_Value.Ac_Title_ID = " & 2351
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Per CF_ID, negates the CI_MoneyPlusTax of this Bu's CI_Type 4 invoices in the period, the
    ''' type SQL_Invoiced excludes, so these totals come out with the opposite sign.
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
    ''' Year-to-date form of SQL_Warrent_Punish, from January 1 of Ye.
    ''' </summary>
    Private Function SQL_Warrent_Punish_Accu() As String
        Dim iSD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL &= " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & iSD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Type=4 "
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function

End Class
