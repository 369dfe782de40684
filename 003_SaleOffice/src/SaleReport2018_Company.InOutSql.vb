' Builds T-SQL text for a sales report by company (CF_ID) and PS_ID: stock movements from
' account-book tables, invoiced quantity and value from customer invoices, and sale adjustments.
' The parameterless functions cover the report period (Get_SD to Get_ED, or 1 January of Ye to
' Get_ED for the Accu variants) and group by CF_ID and PS_ID, plus Product_ID for movements. The
' overloads that take CF_ID, PS_ID and dates return one row per year and month for a single
' company and PS_ID. Account-book queries put one SELECT per book table returned by iBu into a
' UNION ALL and then sum again. Several returned strings create and fill session temp tables (#CR,
' #SO_IO, #temp_SVCII) before their final SELECT, so each string must run as one batch on one
' connection. SQL_Local_AW_Return also runs its union query through DC.GetTable while it builds
' the text.
Imports DataControl

Partial Public Class SaleReport2018_Company

    ''' <summary>
    ''' Returns monthly quantities for title 616 entries of one entity and PS_ID, with a zero row
    ''' added for each month missing from the data. The sign is -Ac_IO*Ac_Quantity, so an entry with
    ''' Ac_IO -1 and quantity 4 adds +4.
    ''' </summary>
    Private Function SQL_Local_AW_Return(ByVal CF_ID As Integer, ByVal PS_ID As Integer _
                                    , ByVal StartDate As Date, ByVal EndDate As Date) As String
        ' The date filter runs from SD up to but not including ED+1 day, so every entry dated on
        ' ED is counted.
        Dim SD As Date = DC.GetMonth_FirstDay(StartDate)
        Dim ED As Date = DC.GetMonth_LastDay(EndDate)
        ' The books come from the report period Get_SD to Get_ED, not from StartDate and EndDate,
        ' so the book list and the date filter can cover different spans.
        Dim AcB As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Bu_Adjust, Get_SD, Get_ED)
        If AcB.Count = 0 Then
            ' TOP 0 gives an empty result with the same Y, M and Qty columns, so callers always
            ' see the same shape.
            Return " Select Top 0 0 As Y, 0 As M, 0 As Qty "
        End If
        Dim iSQL As String = ""
        Dim SQLAC, SQLCreateTemp, SQLFull, SQLInsertYM As String
        ' Each book table gets the same filter. UNION ALL keeps equal rows from different books,
        ' so none of them is lost before the sum.
        For i = 0 To AcB.Count - 1
            Dim Ac As ERP.Ac_Book = AcB.Item(i)
            SQLAC = "Select Datepart(yyyy,Ac_Date) As Y, Datepart(month,Ac_Date) As M,  Sum(-Ac_IO*Ac_Quantity) As Qty From " & Ac.Ac_Table & " As Ac " _
                                 & " Where Ac_Title_ID In (" & 616 & ") " _
                                 & " And Ac_Date>=" & Date_Y(SD) & " And Ac_Date<" & Date_Y(ED.AddDays(1)) _
                                & " And Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID = " & PS_ID _
                                    & " Group By Datepart(yyyy,Ac_Date), Datepart(month,Ac_Date) "
            If i = 0 Then
                iSQL = SQLAC
            Else
                iSQL = iSQL & " Union All " & SQLAC
            End If
        Next
        ' With two or more books a Y,M pair can appear once per book, so the rows are grouped and
        ' summed again. With one book each pair is already unique.
        If AcB.Count > 1 Then
            iSQL = "Select Y, M, Sum(Qty) As Qty From (" & iSQL & ") As XX Group By Y,M "
        End If

        '================
        SQLCreateTemp = ""
        ' #CR is created only when the returned batch runs. It holds the same rows as tbData
        ' below, provided the data does not change in between.
        SQLCreateTemp = "Select * Into #CR From (" & iSQL & ") As X ; "
        ' Runs the union now, only to find which months already have rows. The result decides
        ' which zero rows to insert.
        Dim tbData As DataTable = DC.GetTable(iSQL, True)

        SQLInsertYM = ""
        Dim M As Date

        ' DateDiff counts month boundaries. For SD 1 March and ED in May it gives 2, so i runs
        ' 0..2 and covers March, April and May.
        For i = 0 To DateDiff(DateInterval.Month, SD, ED)
            M = DateAdd(DateInterval.Month, i, SD)

            ' A month with no matching Y,M row gets an insert with Qty 0, so every month in the
            ' range has a row in #CR.
            If DC.Find_In_Table_First_Row(tbData, "Y,M", M.Year, M.Month) Is Nothing Then
                SQLInsertYM = SQLInsertYM & vbCrLf & "Insert Into #CR (Y,M,Qty) Values (" & M.Year & "," & M.Month & ",0); "
            End If
        Next
        ' Creation, zero inserts and the final SELECT go out as one batch, because #CR exists only
        ' in the session that runs it. There is no ORDER BY, so row order is not fixed.
        SQLFull = SQLCreateTemp & vbCrLf & SQLInsertYM & vbCrLf _
                    & " Select Y,M,Qty From #CR "
        Return SQLFull
    End Function

    ''' <summary>
    ''' Sums movement columns per lot destination (Des_ID, returned as CF_ID), PS_ID and Product_ID
    ''' across every Bu_IO book for Get_SD to Get_ED. In-type columns use Ac_IO*Ac_Quantity and
    ''' out-type columns use -Ac_IO*Ac_Quantity. For example, title 807 with Ac_IO -1 and quantity 5
    ''' adds +5 to ManuOut.
    ''' </summary>
    Private Function SQL_In_Out() As String
        Dim lstAc As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Bu_IO)
        If lstAc.Count = 0 Then
            ' The zero-row result has the same column list as the final grouped SELECT.
            Return "Select Top 0 0 As CF_ID,0 As PS_ID, 0 As Product_ID, 0 As OtherIn, 0 As SetIn, 0 As ManuOut, 0 As NGIn, 0 As SetOut, 0 As BackOut, 0 As RetailOut, 0 As NGOut, 0 As WarrantIn, 0 As OtherOut "
        End If
        Dim SQL As String = ""
        ' The text from DC.GetTempTable for #SO_IO is put at the front of the returned batch, so
        ' it runs before the SELECT INTO that creates #SO_IO.
        Dim SQLCreateTemp As String = DC.GetTempTable("#SO_IO")
        Dim sSQL As String
        Dim SD As Date = New Date(Ye, 1, 1)
        For iAc = 0 To lstAc.Count - 1
            Dim ACX As ERP.Ac_Book = lstAc.Item(iAc)
            sSQL = "Select L.Des_ID As CF_ID, PS_ID,Ac.Product_ID,"
            sSQL += " Sum(Case When Ac_Title_ID In (800,809) Then Ac_IO*Ac_Quantity Else 0 End) As OtherIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (801,804) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (807,808,840,841,842,843) Then -Ac_IO*Ac_Quantity Else 0 End) As ManuOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (820) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            ' BackOut, RetailOut and OtherOut add the raw Ac_Quantity and ignore Ac_IO, so their
            ' sign comes only from the stored quantity.
            sSQL += " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (825) Then Ac_Quantity Else 0 End) As OtherOut "
            sSQL = sSQL & "  From [" & ACX.Ac_Table & "] As Ac "
            ' The inner join drops any entry whose LotID has no row in the lot table. The company
            ' comes from the lot's Des_ID, not from the entry.
            sSQL = sSQL & " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            ' The end bound is exclusive: entries dated exactly on Get_ED are not counted.
            sSQL = sSQL & " Where Ac.Ac_Date>=" & DC.Date_Y(Get_SD) & " And Ac.Ac_Date< " & DC.Date_Y(Get_ED) & ""
            sSQL += " Group By L.Des_ID, Ac.PS_ID,Ac.Product_ID " & vbCrLf
            If iAc = 0 Then
                SQL = sSQL & vbCrLf
            Else
                SQL = SQL & " Union All " & vbCrLf & sSQL
            End If
        Next
        ' The union is stored in #SO_IO and then grouped again, because the same CF_ID, PS_ID and
        ' Product_ID can come from several books.
        Dim SQLFull As String = "Select * Into #SO_IO From (" & SQL & ") As UX; "
        SQLFull += "Select CF_ID,PS_ID,Product_ID," & vbCrLf & _
                    "            Sum(OtherIn) As OtherIn,Sum(SetIn) As SetIn,Sum(ManuOut) As ManuOut,Sum(NGIn) As NGIn," & vbCrLf & _
                    "            Sum(SetOut) As SetOut,Sum(BackOut) As BackOut,Sum(RetailOut) As RetailOut, Sum(NGOut) As NGOut," & vbCrLf & _
                    "            Sum(WarrantIn) As WarrantIn, Sum(OtherOut) As OtherOut " & vbCrLf & _
                    "            From #SO_IO As UX Group By CF_ID,PS_ID,Product_ID "
        Return SQLCreateTemp & SQLFull
    End Function

    ''' <summary>
    ''' Returns monthly movement totals for one lot destination and PS_ID, from 1 January of
    ''' StartDate's year (SD_Accu) to the end of EndDate's month. Months before StartDate's month
    ''' are therefore included, which gives a year-to-date series. The books come from
    ''' Get_Ac_Books_AW_CF(CF_ID).
    ''' </summary>
    Private Function SQL_In_Out(ByVal CF_ID As Integer, ByVal PS_ID As Integer _
                                    , ByVal StartDate As Date, ByVal EndDate As Date) As String
        Dim SD_Reset As Date = New Date(StartDate.Year, StartDate.Month, 1)
        Dim SD_Accu As Date = New Date(StartDate.Year, 1, 1)
        Dim ED As Date = DC.GetMonth_LastDay(EndDate)
        Dim lstAC As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_AW_CF(CF_ID)
        Dim SQLAC, SQLY, sSQL As String
        SQLAC = ""
        For i = 0 To lstAC.Count - 1
            Dim AC As ERP.Ac_Book = lstAC.Item(i)

            sSQL = "Select Datepart(yyyy,AC.Ac_Date) As Y, datepart(month,AC.Ac_Date) As M,"
            sSQL += " Sum(Case When Ac_Title_ID In (800,809) Then Ac_IO*Ac_Quantity Else 0 End) As OtherIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (801,804) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (807,808,840,841,842,843) Then -Ac_IO*Ac_Quantity Else 0 End) As ManuOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (820) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (825) Then Ac_Quantity Else 0 End) As OtherOut "
            sSQL = sSQL & "  From [" & AC.Ac_Table & "] As Ac "
            sSQL = sSQL & " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            ' Adding one day to ED makes the exclusive bound include the last day of EndDate's
            ' month.
            sSQL = sSQL & " Where Ac.Ac_Date>=" & Date_Y(SD_Accu) & " And Ac.Ac_Date< " & Date_Y(ED.AddDays(1)) & ""
            ' Filters on the lot's Des_ID, while SQL_Local_AW_Return filters on Ac_Entity.
            sSQL = sSQL & " And L.Des_ID=" & CF_ID & " And Ac.PS_ID=" & PS_ID
            sSQL += " Group By Datepart(yyyy,AC.Ac_Date), datepart(month,AC.Ac_Date) " & vbCrLf

            If i = 0 Then
                SQLAC = sSQL & vbCrLf
            Else
                SQLAC = SQLAC & " Union All " & vbCrLf & sSQL
            End If
        Next

        ' Summing by Y,M merges the monthly rows that each book contributes.
        SQLY = "Select Y,M," & vbCrLf & _
                    "            Sum(OtherIn) As OtherIn,Sum(SetIn) As SetIn,Sum(ManuOut) As ManuOut,Sum(NGIn) As NGIn," & vbCrLf & _
                    "            Sum(SetOut) As SetOut,Sum(BackOut) As BackOut,Sum(RetailOut) As RetailOut, Sum(NGOut) As NGOut," & vbCrLf & _
                    "            Sum(WarrantIn) As WarrantIn, Sum(OtherOut) As OtherOut " & vbCrLf & _
                    "            From (" & SQLAC & " ) As UA Group By Y,M "
        ' With no books, SQLAC is empty and the grouped text above would read "From ( )". It is
        ' replaced by an empty result with the same columns.
        If SQLAC = "" Then
            SQLY = "Select Top 0 0 As Y, 0 As M," & vbCrLf & _
                    "            0 As OtherIn,0 As SetIn,0 As ManuOut,0 As NGIn," & vbCrLf & _
                    "            0 As SetOut,0 As BackOut,0 As RetailOut,0 As NGOut," & vbCrLf & _
                    "            0 As WarrantIn, 0 As OtherOut " & vbCrLf & _
                    "             "
        End If
        Return SQLY
    End Function

    ''' <summary>
    ''' Same movement totals as SQL_In_Out, but from 1 January of Ye to Get_ED (exclusive). The
    ''' inner SELECTs also compute IniIn (title 800 alone, which is also counted in OtherIn). That
    ''' column reaches #SO_IO, but the final SELECT does not return it.
    ''' </summary>
    Private Function SQL_In_Out_Accu() As String
        Dim lstAc As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Bu_IO)
        If lstAc.Count = 0 Then
            Return "Select Top 0 0 As CF_ID,0 As PS_ID, 0 As Product_ID, 0 As OtherIn, 0 As SetIn, 0 As ManuOut, 0 As NGIn, 0 As SetOut, 0 As BackOut, 0 As RetailOut, 0 As NGOut, 0 As WarrantIn, 0 As OtherOut "
        End If
        Dim SQL As String = ""
        Dim SQLCreateTemp As String = DC.GetTempTable("#SO_IO")
        Dim sSQL As String
        Dim SD_Accu As Date = New Date(Ye, 1, 1)
        For iAc = 0 To lstAc.Count - 1
            Dim ACX As ERP.Ac_Book = lstAc.Item(iAc)
            sSQL = "Select L.Des_ID As CF_ID, PS_ID, Ac.Product_ID,"
            sSQL += " Sum(Case When Ac_Title_ID In (800) Then Ac_IO*Ac_Quantity Else 0 End) As IniIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (800,809) Then Ac_IO*Ac_Quantity Else 0 End) As OtherIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (801,804) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (807,808,840,841,842,843) Then -Ac_IO*Ac_Quantity Else 0 End) As ManuOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (820) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            sSQL += " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            sSQL += " Sum(Case When Ac_Title_ID In (825) Then Ac_Quantity Else 0 End) As OtherOut "
            sSQL = sSQL & "  From [" & ACX.Ac_Table & "] As Ac "
            sSQL = sSQL & " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            sSQL = sSQL & " Where Ac.Ac_Date>=" & DC.Date_Y(SD_Accu) & " And Ac.Ac_Date< " & DC.Date_Y(Get_ED) & ""
            sSQL += " Group By L.Des_ID, Ac.PS_ID,Ac.Product_ID " & vbCrLf
            If iAc = 0 Then
                SQL = sSQL & vbCrLf
            Else
                SQL = SQL & " Union All " & vbCrLf & sSQL
            End If
        Next
        Dim SQLFull As String = "Select * Into #SO_IO From (" & SQL & ") As UX; "
        SQLFull += "Select CF_ID,PS_ID,Product_ID," & vbCrLf & _
                    "            Sum(OtherIn) As OtherIn,Sum(SetIn) As SetIn,Sum(ManuOut) As ManuOut,Sum(NGIn) As NGIn," & vbCrLf & _
                    "            Sum(SetOut) As SetOut,Sum(BackOut) As BackOut,Sum(RetailOut) As RetailOut, Sum(NGOut) As NGOut," & vbCrLf & _
                    "            Sum(WarrantIn) As WarrantIn, Sum(OtherOut) As OtherOut " & vbCrLf & _
                    "            From #SO_IO As UX Group By CF_ID,PS_ID,Product_ID "
        Return SQLCreateTemp & SQLFull
    End Function

    ''' <summary>
    ''' Invoiced quantity and MoneyPlusTax per CF_ID and PS_ID for business unit iBu.ID over Get_SD
    ''' to Get_ED. It skips invoices with CI_Type 4 and any invoice line linked through sv_cii to a
    ''' sale_value row with title 2305, 2349 or 2399.
    ''' </summary>
    Private Function SQL_Invoiced_Normal()
        Dim SQLNotIn As String = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2399) "
        ' Dropping #temp_SVCII first lets this batch run again on a connection where an earlier
        ' batch left the table behind.
        Dim SQLTemp = "" _
                & " if object_id('tempdb..#temp_SVCII') is not null " _
                & " drop table #temp_SVCII ; " _
                & " Select * Into #temp_SVCII From (" & SQLNotIn & ") As X; " _
                & "Select "
        SQLTemp += " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQLTemp += " From Cu_Invoice "
        SQLTemp += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        ' The left join together with "X.CII_ID is null" below keeps only the lines that are not
        ' in the linked set.
        SQLTemp += " Left Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        SQLTemp += " Where "

        SQLTemp = SQLTemp & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQLTemp = SQLTemp & " And Cu_Invoice.CI_Date> = " & Date_Y(Get_SD) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED) & " "
        SQLTemp += " And Not Cu_Invoice.CI_Type=4 "
        SQLTemp += " And X.CII_ID is null "
        SQLTemp += " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return SQLTemp
    End Function

    ''' <summary>
    ''' Monthly version for one company and PS_ID, from 1 January of StartDate's year to ED. Its
    ''' exclusion list also contains 2351. ED is used without adding a day, so the exclusive bound
    ''' leaves out invoices dated on ED itself.
    ''' </summary>
    Private Function SQL_Invoiced_Normal(ByVal CF_ID As Integer, ByVal PS_ID As Integer _
                                    , ByVal StartDate As Date, ByVal EndDate As Date)
        Dim SD As Date = DC.GetMonth_FirstDay(StartDate)
        Dim SD_Accu As Date = New Date(StartDate.Year, 1, 1)
        Dim ED As Date = DC.GetMonth_LastDay(EndDate)
        Dim SQLNotIn As String = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) "
        Dim SQLTemp = "" _
                & " if object_id('tempdb..#temp_SVCII') is not null " _
                & " drop table #temp_SVCII ; " _
                & " Select * Into #temp_SVCII From (" & SQLNotIn & ") As X; " _
                & "Select DatePart(yyyy,Cu_Invoice.CI_Date) As Y, DatePart(month,Cu_Invoice.CI_Date) As M,"
        SQLTemp += " Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQLTemp += " From Cu_Invoice "
        SQLTemp += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLTemp += " Left Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        SQLTemp += " Where "

        SQLTemp = SQLTemp & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQLTemp = SQLTemp & " And Cu_Invoice.CI_Date> = " & Date_Y(SD_Accu) & " And Cu_Invoice.CI_Date< " & Date_Y(ED) & " "
        SQLTemp += " And Not Cu_Invoice.CI_Type=4 "
        SQLTemp = SQLTemp & " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQLTemp += " And X.CII_ID is null "
        SQLTemp += " Group By DatePart(yyyy,Cu_Invoice.CI_Date), DatePart(month,Cu_Invoice.CI_Date) "
        Return SQLTemp
    End Function

    ''' <summary>
    ''' Sums quantity and value plus tax of title 2300 sale_value rows per CF_ID and PS_ID for
    ''' iBu.ID over Get_SD to Get_ED (exclusive).
    ''' </summary>
    Private Function SQL_Sale_Adjust()
        Dim SQLNotIn As String = "Select CF_ID,PS_ID,Sum(S_Qty) As Qty, Sum(S_ValuePlusTax) As Value From Sale_Value "
        SQLNotIn += "  Where Ac_Title_ID=2300  "
        SQLNotIn = SQLNotIn & " And Sale_Value.Bu_ID=" & iBu.ID
        SQLNotIn = SQLNotIn & " And Sale_Value.S_Date> = " & Date_Y(Get_SD) & " And Sale_Value.S_Date< " & Date_Y(Get_ED) & " "
        SQLNotIn += " Group By CF_ID, PS_ID "
        Return SQLNotIn
    End Function

    ''' <summary>
    ''' Monthly version for one company and PS_ID. It starts at SD (StartDate's month), not at 1
    ''' January, and ends before ED.
    ''' </summary>
    Private Function SQL_Sale_Adjust(ByVal CF_ID As Integer, ByVal PS_ID As Integer _
                                       , ByVal StartDate As Date, ByVal EndDate As Date)
        Dim SD As Date = DC.GetMonth_FirstDay(StartDate)
        Dim SD_Accu As Date = New Date(StartDate.Year, 1, 1)
        Dim ED As Date = DC.GetMonth_LastDay(EndDate)
        Dim SQLNotIn = "Select DatePart(yyyy,Sale_Value.S_Date) As Y, DatePart(month,Sale_Value.S_Date) As M, Sum(S_Qty) As Qty, Sum(S_ValuePlusTax) As Value From Sale_Value "
        SQLNotIn += "  Where Ac_Title_ID=2300  "
        SQLNotIn = SQLNotIn & " And Sale_Value.Bu_ID=" & iBu.ID
        SQLNotIn = SQLNotIn & " And Sale_Value.S_Date> = " & Date_Y(SD) & " And Sale_Value.S_Date< " & Date_Y(ED) & " "
        SQLNotIn = SQLNotIn & " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQLNotIn += " Group By DatePart(yyyy,Sale_Value.S_Date), DatePart(month,Sale_Value.S_Date) "
        Return SQLNotIn
    End Function

    ''' <summary>
    ''' Complement of SQL_Invoiced_Normal: the inner join keeps only lines found in #temp_SVCII. The
    ''' temp table holds distinct CII_IDs, so each line matches at most once. For the same period
    ''' and title list, the two results therefore add up to SQL_Invoiced per CF_ID and PS_ID.
    ''' </summary>
    Private Function SQL_Invoiced_Normal_Not()
        Dim SQLNotIn As String = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2399) "
        Dim SQLTemp = "" _
                & " if object_id('tempdb..#temp_SVCII') is not null " _
                & " drop table #temp_SVCII ; " _
                & " Select * Into #temp_SVCII From (" & SQLNotIn & ") As X; " _
                & "Select "
        SQLTemp += " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQLTemp += " From Cu_Invoice "
        SQLTemp += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLTemp += " Inner Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        SQLTemp += " Where "

        SQLTemp = SQLTemp & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQLTemp = SQLTemp & " And Cu_Invoice.CI_Date> = " & Date_Y(Get_SD) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED) & " "
        SQLTemp += " And Not Cu_Invoice.CI_Type=4 "
        SQLTemp += " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return SQLTemp
    End Function

    ''' <summary>
    ''' Monthly complement for one company and PS_ID, year-to-date from 1 January of StartDate's
    ''' year to ED (exclusive), with 2351 in the list.
    ''' </summary>
    Private Function SQL_Invoiced_Normal_Not(ByVal CF_ID As Integer, ByVal PS_ID As Integer _
                                             , ByVal StartDate As Date, ByVal EndDate As Date)
        Dim SD As Date = DC.GetMonth_FirstDay(StartDate)
        Dim SD_Accu As Date = New Date(StartDate.Year, 1, 1)
        Dim ED As Date = DC.GetMonth_LastDay(EndDate)
        Dim SQLNotIn As String = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) "
        Dim SQLTemp = "" _
                & " if object_id('tempdb..#temp_SVCII') is not null " _
                & " drop table #temp_SVCII ; " _
                & " Select * Into #temp_SVCII From (" & SQLNotIn & ") As X; " _
                & "Select DatePart(yyyy,Cu_Invoice.CI_Date) As Y, DatePart(month,Cu_Invoice.CI_Date) As M, "
        SQLTemp += " Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQLTemp += " From Cu_Invoice "
        SQLTemp += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLTemp += " Inner Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        SQLTemp += " Where "

        SQLTemp = SQLTemp & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQLTemp = SQLTemp & " And Cu_Invoice.CI_Date> = " & Date_Y(SD_Accu) & " And Cu_Invoice.CI_Date< " & Date_Y(ED) & " "
        SQLTemp += " And Not Cu_Invoice.CI_Type=4 "
        SQLTemp = SQLTemp & " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQLTemp += " Group By DatePart(yyyy,Cu_Invoice.CI_Date), DatePart(month,Cu_Invoice.CI_Date) "
        Return SQLTemp
    End Function


    ''' <summary>
    ''' All invoice lines per CF_ID and PS_ID for iBu.ID over the report period, except invoices
    ''' with CI_Type 4. No sale_value link is excluded.
    ''' </summary>
    Private Function SQL_Invoiced()
        Dim SQLTemp As String = "Select "
        SQLTemp += " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQLTemp += " From Cu_Invoice "
        SQLTemp += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLTemp += " Where "

        SQLTemp = SQLTemp & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQLTemp = SQLTemp & " And Cu_Invoice.CI_Date> = " & Date_Y(Get_SD) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED) & " "
        SQLTemp += " And Not Cu_Invoice.CI_Type=4 "
        SQLTemp += " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return SQLTemp
    End Function

    ''' <summary>
    ''' Same totals as SQL_Invoiced, counted from 1 January of Ye up to Get_ED.
    ''' </summary>
    Private Function SQL_Invoiced_Accu()
        Dim SD_Accu As Date = New Date(Ye, 1, 1)
        Dim SQLTemp As String = "Select "
        SQLTemp += " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQLTemp += " From Cu_Invoice "
        SQLTemp += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLTemp += " Where "

        SQLTemp = SQLTemp & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQLTemp = SQLTemp & " And Cu_Invoice.CI_Date> = " & Date_Y(SD_Accu) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED) & " "
        SQLTemp += " And Not Cu_Invoice.CI_Type=4 "
        SQLTemp += " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return SQLTemp
    End Function

    ''' <summary>
    ''' Year-to-date form of SQL_Invoiced_Normal: from 1 January of Ye to Get_ED, with the same
    ''' three-title exclusion and the same left-join null test.
    ''' </summary>
    Private Function SQL_Normal_Invoiced_Accu() As String

        Dim SD_Accu As Date = New Date(Ye, 1, 1)
        Dim SQLNotIn As String = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2399) "
        Dim SQLTemp = "" _
                & " if object_id('tempdb..#temp_SVCII') is not null " _
                & " drop table #temp_SVCII ; " _
                & " Select * Into #temp_SVCII From (" & SQLNotIn & ") As X; " _
                & "Select "
        SQLTemp += " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        SQLTemp += " From Cu_Invoice "
        SQLTemp += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQLTemp += " Left Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        SQLTemp += " Where "

        SQLTemp = SQLTemp & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQLTemp = SQLTemp & " And Cu_Invoice.CI_Date> = " & Date_Y(SD_Accu) & " And Cu_Invoice.CI_Date< " & Date_Y(Get_ED) & " "
        SQLTemp += " And Not Cu_Invoice.CI_Type=4 "
        SQLTemp += " And X.CII_ID Is null "
        SQLTemp += " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return SQLTemp
    End Function

End Class
