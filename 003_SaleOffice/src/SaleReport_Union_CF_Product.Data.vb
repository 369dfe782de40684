' Builds the query text and in-memory totals behind a report of quantities and values per customer
' facility (CF_ID) and product for one month, as part of SaleReport_Union_CF_Product. Most SQL_
' functions repeat one SELECT per account-book table returned by iBu and join the copies with
' Union All, producing rows keyed by CF_ID and Product_ID: opening stock, closing good/NG stock,
' monthly and year-to-date movements, local sales-out, goods on the way and invoices. Get_SD and
' Get_ED bound the month as a half-open range, and every month-based query depends on them. The
' Cal_ functions take the resulting DataTables plus a current and an old price table and total
' quantity times price for one CF_ID. GetCFList, GetProductList and GetCF_ProductList collect the
' IDs found in those tables and put them in display order.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports DataControl

Partial Public Class SaleReport_Union_CF_Product

    ''' <summary>
    ''' Returns the price used to value back-out quantities for one CF_ID/Product_ID pair by a
    ''' four-step fallback: first price column of dtPrice, then the second column of dtPrice, then
    ''' the same two columns of dtOldPrice. For example, if dtPrice holds 0 in the first column and
    ''' 12.5 in the second, the result is 12.5 and dtOldPrice is never searched.
    ''' </summary>
    Private Function Get_Product_Price_Back(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, _
                                            ByVal CF_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Dim Price As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", {CF_ID, Product_ID}, "备品含税价"), 0)
        ' A price whose magnitude is below 0.0001 counts as absent and moves on to the next
        ' source, so a stored zero also triggers the fallback.
        If Math.Abs(Price) < 0.0001 Then
            Price = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", {CF_ID, Product_ID}, "批量含税价"), 0)
            If Math.Abs(Price) < 0.0001 Then
                ' dtOldPrice is searched only after both columns of dtPrice fail.
                Price = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", {CF_ID, Product_ID}, "备品含税价"), 0)
                If Math.Abs(Price) < 0.0001 Then
                    Price = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", {CF_ID, Product_ID}, "批量含税价"), 0)
                End If
            End If
        End If
        ' If all four lookups fail, the last result is returned, so a missing price values the
        ' quantity at about zero rather than raising an error.
        Return Price
    End Function

    ''' <summary>
    ''' Values one facility's good stock plus its goods on the way at 0.75 of the price from
    ''' Get_Product_Price. dtInv must have a GoodQty column, as SQL_Inv produces, and dtOnWay a Qty
    ''' column, as the on-way queries produce.
    ''' </summary>
    Private Function Cal_Inv_Value_90P_CF(ByVal CF_ID As Integer, ByVal dtInv As DataTable, ByVal dtOnWay As DataTable, _
                                        ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal


        ' The filter is built by concatenation, so CF_ID must be a plain integer; a facility with
        ' no rows adds nothing to the total.
        Dim Rows() As DataRow = dtInv.Select("CF_ID=" & CF_ID)
        Dim Value As Decimal : Value = 0
        For I = 0 To Rows.Length - 1
            Dim Product_ID As Long = Rows(I)("Product_ID")
            Dim Price As Decimal = Get_Product_Price(dtPrice, dtOldPrice, CF_ID, Product_ID)
            ' Example: GoodQty 10 at a price of 4 adds 10 * 4 * 0.75 = 30 to Value.
            Dim V_90P As Decimal = Rows(I)("GoodQty") * Price * 0.75
            Value = Value + V_90P
        Next

        ' Rows is reused for the on-way table, and those rows add to the same running total.
        Rows = dtOnWay.Select("CF_ID=" & CF_ID)
        For I = 0 To Rows.Length - 1
            Dim Product_ID As Long = Rows(I)("Product_ID")
            Dim Price As Decimal = Get_Product_Price(dtPrice, dtOldPrice, CF_ID, Product_ID)
            Dim V_90P As Decimal = Rows(I)("Qty") * Price * 0.75
            Value = Value + V_90P
        Next
        ' The total passes through a format pattern that keeps at most two decimals before it is
        ' returned as Decimal.
        Cal_Inv_Value_90P_CF = Format(Value, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' Values one facility's set-out and back-out quantities from rows shaped like SQL_In_Out
    ''' output. Set-out uses the normal price and back-out the price from Get_Product_Price_Back.
    ''' </summary>
    Private Function Cal_SetOut_BackOut_Value(ByVal CF_ID As Integer, ByVal dtIO As DataTable, _
                                    ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim Rows() As DataRow = dtIO.Select("CF_ID=" & CF_ID)
        Dim Value As Decimal : Value = 0
        For I = 0 To Rows.Length - 1
            Dim Product_ID As Long = Rows(I)("Product_ID")
            Dim Price As Decimal = Get_Product_Price(dtPrice, dtOldPrice, CF_ID, Product_ID)
            Dim SetOutValue As Decimal = Rows(I)("SetOut") * Price
            ' Back-out is priced separately because Get_Product_Price_Back prefers different price
            ' columns than the normal price lookup.
            Dim PriceBack As Decimal = Get_Product_Price_Back(dtPrice, dtOldPrice, CF_ID, Product_ID)
            Dim BackOutValue As Decimal = DC.Isnull(Rows(I)("BackOut"), 0) * PriceBack
            Value = Value + SetOutValue
            ' Example: SetOut 10 at price 5 gives 50, BackOut 2 at back price 3 gives 6, so this
            ' row adds 56.
            Value = Value + BackOutValue
        Next
        Cal_SetOut_BackOut_Value = Format(Value, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' Collects the distinct CF_IDs that appear in any of the given tables, then reorders them from
    ''' the database. Each table passed in must have a CF_ID column.
    ''' </summary>
    Private Function GetCFList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim Result As New List(Of Long)
        For J = 0 To dt.Length - 1
            Dim dt1 = dt(J)
            For I = 0 To dt1.Rows.Count - 1
                Dim CF_ID As Integer = dt1.Rows(I)("CF_ID")
                ' Contains keeps the first occurrence only, so an ID found in several tables or
                ' rows is listed once.
                If Not Result.Contains(CF_ID) Then
                    Result.Add(CF_ID)
                End If
            Next
        Next
        ' The list is rebuilt from Customer_Facility to sort it by Customer_ID, then CF_ID. An ID
        ' that has no row in that table is dropped from the result.
        Result = DC.Column_To_ListOfLong(DC.GetTable("Select CF_ID From Customer_Facility Where CF_ID In " & _
                      DC.SQL_Get_List_For_In(Result) & " Order By Customer_ID,CF_ID ", True), "CF_ID")

        Return Result
    End Function

    ''' <summary>
    ''' Distinct Product_IDs across all given tables in first-seen order, with no database round
    ''' trip and no sorting.
    ''' </summary>
    Private Function GetProductList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim Result As New List(Of Long)
        For J = 0 To dt.Length - 1
            Dim dt1 = dt(J)
            For I = 0 To dt1.Rows.Count - 1
                Dim Product_ID As Integer = dt1.Rows(I)("Product_ID")
                If Not Result.Contains(Product_ID) Then
                    Result.Add(Product_ID)
                End If
            Next
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Gathers the products that the given tables hold for one CF_ID, then reorders them by
    ''' Pm_PD.Program_ID and Pm_PD.No through left joins. Products with no Pm_PD row are kept
    ''' because the joins are left joins.
    ''' </summary>
    Private Function GetCF_ProductList(ByVal CF_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)

        Dim Result As New List(Of Long)
        For J = 0 To dt.Length - 1
            Dim Rows() As DataRow = dt(J).Select("CF_ID=" & CF_ID)
            For I = 0 To Rows.Length - 1
                Dim Product_ID As Integer = Rows(I)("Product_ID")
                If Not Result.Contains(Product_ID) Then
                    Result.Add(Product_ID)
                End If
            Next
        Next
        ' The ordering query replaces the collected list, so the returned order comes from the
        ' program data, not from the tables.
        Result = DC.Column_To_ListOfLong(DC.GetTable("Select Product.Product_ID " & _
               "From Product " & _
               " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
               " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID & _
               " Where Product.Product_ID In " & DC.SQL_Get_List_For_In(Result) & _
               " Order By Pm_PD.Program_ID, Pm_PD.No ", True), "Product_ID")
        Return Result
    End Function

    ''' <summary>
    ''' First day of the report month, built from the class-level Ye and Mo; this is the inclusive
    ''' lower bound used by the monthly queries.
    ''' </summary>
    Private Function Get_SD() As Date
        Return New Date(Ye, Mo, 1)
    End Function

    ''' <summary>
    ''' Same as Get_SD() but for an explicit year and month, used by the on-way queries.
    ''' </summary>
    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Return New Date(Ye, Mo, 1)
    End Function


    ''' <summary>
    ''' Exclusive upper bound: the first day of the month after the report month. DateAdd handles
    ''' the year rollover, so month 12 of year Y gives month 1 of year Y + 1.
    ''' </summary>
    Private Function Get_ED() As Date
        Dim ED As Date = New Date(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function


    ''' <summary>
    ''' Explicit-argument form of Get_ED, paired with Get_SD(Y, M).
    ''' </summary>
    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Dim ED As Date = New Date(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function

    ''' <summary>
    ''' Product details for the given products. The inner joins mean only products that have a
    ''' PS_Version, a Pm_PD link, a Cu_Pm row and a Program are returned, and a product linked to
    ''' several programs or versions yields several rows.
    ''' </summary>
    Private Function SQL_Product(ByVal All_ProductList As List(Of Long)) As String
        Return "Select Pm_PD.No, Product.Product_ID,PS_ID ,PS_Version.Product_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " & _
                        " From PS_Version " & _
                        " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                        " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                        " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                        " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " & _
                        " Where PS_Version.Product_ID In " & DC.SQL_Get_List_For_In(All_ProductList)
    End Function


    ''' <summary>
    ''' Opening stock per destination (L.Des_ID as CF_ID) and product: every movement dated before
    ''' the first day of the report month, limited to statuses 101, 102, 106 and 107.
    ''' </summary>
    Private Function SQL_Inv_Lm() As String
        Dim LT As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Inventory)
        Dim SD As Date = Get_SD()
        Dim Sql As String = ""
        ' With no inventory books, a zero-row query with the same three columns is returned so the
        ' caller still gets a usable empty table.
        If LT.Count = 0 Then
            Return "Select Top 0 0 As CF_ID, 0 As Product_ID, 0 As Qty "
        Else
            For I = 0 To LT.Count - 1
                Dim Ac_Book As ERP.Ac_Book = LT(I)
                ' The inner query nets Ac_IO * Ac_Quantity per lot and product and drops lots that
                ' net to zero before the lot table maps each lot to its destination.
                Dim SS As String = "Select L.Des_ID As CF_ID, Lx.Product_ID, Sum(Lx.Qty) As Qty from " & _
                                  " (Select LotID, Product_ID, Sum(Ac_IO*Ac_Quantity) As Qty " & _
                                  "From [" & Ac_Book.Ac_Table & "] " & _
                                  " Where (Status_ID=101 Or Status_ID=106 Or Status_ID=107 Or Status_ID=102) " & _
                                  " And Ac_Date< '" & SD & "'" & _
                                  " Group By LotID, Product_ID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                                  " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                                  " Group By L.Des_ID, Lx.Product_ID "
                ' Each book adds its own SELECT; rows are not merged across books, so one
                ' CF_ID/Product_ID pair can appear once per book.
                If I = 0 Then
                    Sql = SS & vbCrLf
                Else
                    Sql = Sql & " Union All " & vbCrLf & SS
                End If
            Next
            Return Sql
        End If

    End Function

    ''' <summary>
    ''' On-way quantity at the end of month M of year Y, summed from Sale_Out books whose range
    ''' starts one year before the month start and ends at the month end.
    ''' </summary>
    Private Function SQL_OnWay(ByVal Y As Integer, ByVal M As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        ' Looking back one year picks up books that may still hold deliveries posted earlier but
        ' not yet arrived at month end.
        Dim LT As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Sale_Out, DateAdd(DateInterval.Year, -1, SD), ED)

        Dim Part_A1, Part_A As String

        Dim Part_B As String = ""

        For I = 0 To LT.Count - 1
            Dim Ac_Book As ERP.Ac_Book = LT(I)

            Dim SSTemp = "Select Ac.Ac_Entity, Ac.Product_ID, Sum(Ac_Quantity) As Qty From Account_Delivery As AD " & vbCrLf
            SSTemp = SSTemp & " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            SSTemp = SSTemp & " Inner Join " & Ac_Book.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            ' First part: deliveries marked done but arriving on or after the month end, while
            ' their postings fall before it, so they were still travelling at month end.
            SSTemp = SSTemp & " Where ADS.Done=1 And ADS.Arrive_Date>='" & ED & "' And Ac.Ac_Date<'" & ED & "' " & vbCrLf
            SSTemp = SSTemp & " Group By Ac.Ac_Entity, Ac.Product_ID " & vbCrLf
            If I = 0 Then
                Part_B = SSTemp
            Else
                Part_B = Part_B & " Union All " & vbCrLf & SSTemp
            End If
        Next
        ' Per-book results are summed again so each entity/product pair appears once in this part.
        Part_A = "Select Ac_Entity As CF_ID, Product_ID, Sum(Qty) As Qty From (" & Part_B & ") As SS Group by Ac_Entity, Product_ID "

        Part_B = ""

        For I = 0 To LT.Count - 1
            Dim Ac_Book As ERP.Ac_Book = LT(I)
            Dim SSTemp = "Select Ac.Ac_Entity, Ac.Product_ID, Sum(Ac_Quantity) As Qty From Account_Delivery As AD " & vbCrLf
            SSTemp = SSTemp & " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            SSTemp = SSTemp & " Inner Join " & Ac_Book.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            ' Second part: deliveries not marked done (Done null or 0) that were posted before
            ' month end, counted as still on the way.
            SSTemp = SSTemp & " Where Isnull(ADS.Done,0)=0 And Ac.Ac_Date<'" & ED & "' " & vbCrLf
            SSTemp = SSTemp & " Group By Ac.Ac_Entity, Ac.Product_ID " & vbCrLf
            If I = 0 Then
                Part_B = SSTemp
            Else
                Part_B = Part_B & " Union All " & vbCrLf & SSTemp
            End If
        Next
        Part_A1 = "Select Ac_Entity As CF_ID, Product_ID, Sum(Qty) As Qty From (" & Part_B & ") As SS Group by Ac_Entity, Product_ID "
        ' Both parts are added together per CF_ID and Product_ID to give one on-way Qty per pair.
        Return "Select CF_ID, Product_ID, Sum(Qty) As Qty From (" & Part_A & " Union All " & Part_A1 & ") As OnWay Group by CF_ID, Product_ID "
    End Function


    ''' <summary>
    ''' Alternative on-way calculation for this business unit. It starts from what is on the way now
    ''' and works back to month end: open deliveries minus what has already been received, plus
    ''' receipts dated after the month, minus deliveries dated after the month.
    ''' </summary>
    Private Function SQL_OnWay_V2(ByVal Y As Integer, ByVal M As Integer) As String

        Dim LT As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Inventory)
        Dim Part_A1 As String = ""
        Dim Part_A2 As String

        'Phần 1: Từ các lệnh điều phối chưa về đến nay.
        Dim Ac_Now As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table " & _
                                    "From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                    " Where Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID, True)

        ' Only the book tables that open deliveries actually reference are queried, taken from
        ' Bu_Ac through Account_Delivery_Sheet.
        If Ac_Now.Rows.Count > 0 Then
            Dim Part_T1_A As String = ""
            For I = 0 To Ac_Now.Rows.Count - 1
                Dim Ac_Table As String = Ac_Now.Rows(I)("Ac_Table")
                Dim SSTemp As String = "Select ADS.CF_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty " & _
                                    "From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join " & Ac_Table & " As Ac On Ac.SID=ADS.SID " & _
                                    " Where Isnull(AD.Done,0)=0 " & _
                                    " And ADS.Ac_Title_ID In (657,658) " & _
                                    " And AD.Bu_ID=" & iBu.ID & _
                                    " Group By ADS.CF_ID, Ac.Product_ID "

                If I = 0 Then
                    Part_T1_A = SSTemp
                Else
                    Part_T1_A = Part_T1_A & vbCrLf & " Union All " & vbCrLf & SSTemp
                End If
            Next
            ' With several books, the per-book rows are summed so each CF_ID/Product_ID appears
            ' once before the join below.
            If Ac_Now.Rows.Count > 1 Then
                Part_T1_A = "Select CF_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & Part_T1_A & ") As Books " & _
                                "Group By CF_ID, Product_ID "
            End If

            Dim Part_T1_B As String = ""
            For I = 0 To LT.Count - 1
                Dim Ac_Book As ERP.Ac_Book = LT(I)
                ' Books without a table name are skipped, so Part_T1_B grows only from books that
                ' name a table.
                If Ac_Book.Ac_Table <> "" Then
                    Dim SSTemp As String = "Select Ac.Ac_Entity As CF_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty " & _
                                            "From " & Ac_Book.Ac_Table & " As AC " & _
                                            " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
                                            " Where Isnull(AD.Done,0)=0 " & _
                                            " And AD.Bu_ID=" & iBu.ID & _
                                            " Group By Ac.Ac_Entity, Ac.Product_ID "
                    If Part_T1_B = "" Then
                        Part_T1_B = SSTemp
                    Else
                        Part_T1_B = Part_T1_B & " Union All " & SSTemp
                    End If
                End If
            Next
            ' The full outer join keeps pairs that exist on only one side. Example: 100 delivered
            ' on open deliveries and 30 already received gives OnWayQty 70; a received-only pair
            ' gives a negative value.
            Part_A1 = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.Product_ID,SOIn.Product_ID) As Product_ID, " & _
                      " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty " & _
                      " From (" & Part_T1_A & ") As Delivery_Out " & _
                      " Full Outer Join (" & Part_T1_B & ") As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.Product_ID=SOIn.Product_ID "
        Else
            ' No open deliveries: a zero-row placeholder keeps the column names used by the final
            ' join.
            Part_A1 = "Select Top 0 0 As CF_ID, 0 As Product_ID, " & _
                      " 0 As OnWayQty "
        End If


        'Phần 2: Từ các lệnh điều phối đã về trong tháng
        Dim D_ED As Date = DateAdd(DateInterval.Month, 1, (New Date(Y, M, 1)))
        ' D_ED is the first day after the report month, so this finds the book tables behind
        ' deliveries dated after the month closed.
        Dim Ac_Delivery_Arrive As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table " & _
                                    "From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                    " Where AD.Delivery_Date>='" & D_ED & "' " & _
                                    " And ADS.Ac_Title_ID In (657,658) " & _
                                    " And AD.Bu_ID=" & iBu.ID, True)

        Part_A2 = ""
        If Ac_Delivery_Arrive.Rows.Count > 0 Then
            For I = 0 To Ac_Delivery_Arrive.Rows.Count - 1
                Dim Ac_Table As String = Ac_Delivery_Arrive.Rows(I)("Ac_Table")
                Dim SSTemp As String = "Select ADS.CF_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty " & _
                                    "From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join " & Ac_Table & " As Ac On Ac.SID=ADS.SID " & _
                                    " Where AD.Delivery_Date>='" & D_ED & "' " & _
                                    " And ADS.Ac_Title_ID In (657,658) " & _
                                    " And AD.Bu_ID=" & iBu.ID & _
                                    " Group By ADS.CF_ID, Ac.Product_ID"
                If I = 0 Then
                    Part_A2 = SSTemp
                Else
                    Part_A2 = Part_A2 & vbCrLf & " Union All " & vbCrLf & SSTemp
                End If
            Next
            ' Summing across books gives one row per pair before it is left-joined into the final
            ' query.
            If Ac_Delivery_Arrive.Rows.Count > 1 Then
                Part_A2 = "Select CF_ID, Product_ID , Sum(Delivery_Qty) As Delivery_Qty From (" & Part_A2 & ") As Books " & _
                            "Group By CF_ID, Product_ID , Product_ID"
            End If
        Else
            ' Zero-row placeholder so the final left join still has Delivery_Qty to read.
            Part_A2 = "Select Top 0 0 As CF_ID,  0 As Product_ID, 0 As Delivery_Qty "
        End If


        'Phần 3: Các sổ INs đã về trong tháng.
        Dim Part_B As String = ""
        For I = 0 To LT.Count - 1
            Dim Ac_Book As ERP.Ac_Book = LT(I)
            If Ac_Book.Ac_Table <> "" Then
                ' Receipts with title 801 that carry a Delivery_ID and are dated after the month
                ' end; they are added back because that stock was still on the way at month end.
                Dim SSTemp As String = "Select Ac.Ac_Entity As CF_ID, Ac.Product_ID, " & _
                                        " Sum(Ac_Quantity) As In_Qty " & _
                                        "From " & Ac_Book.Ac_Table & " As AC " & _
                                        " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0" & _
                                        " And AC.Ac_Date>='" & D_ED & "' " & _
                                        " Group By Ac.Ac_Entity, Ac.Product_ID"
                If Part_B = "" Then
                    Part_B = SSTemp
                Else
                    Part_B = Part_B & " Union All " & SSTemp
                End If
            End If
        Next
        ' When no book contributes, a zero-row placeholder keeps In_Qty available to the final
        ' query.
        If Part_B = "" Then
            Part_B = "Select Top 0 0 As CF_ID, 0 As Product_ID, 0 As In_Qty "
        End If
        ' Qty = on-way now + received after the month − delivered after the month. Example:
        ' OnWayQty 70, In_Qty 20 and Delivery_Qty 50 give 40. Because SO is left-joined, a pair
        ' found only in the post-month deliveries produces no row.
        Return "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID," & _
               " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty " & _
               "From (" & Part_A1 & ") As VNow " & _
               " Full Outer Join (" & Part_B & ") As AI On VNow.CF_ID=AI.CF_ID And " & _
               "VNow.Product_ID=AI.Product_ID " & _
               " Left Join (" & Part_A2 & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.Product_ID,AI.Product_ID)=SO.Product_ID "

    End Function

    ''' <summary>
    ''' Closing stock at the end of the report month per destination and product, split into GoodQty
    ''' (statuses 101, 106) and NGQty (statuses 107, 102).
    ''' </summary>
    Private Function SQL_Inv() As String
        Dim LT As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Inventory)
        Dim Result As String = ""
        For I = 0 To LT.Count - 1
            Dim Ac_Book As ERP.Ac_Book = LT(I)

            Dim SS As String = " Select L.Des_ID As CF_ID, Lx.Product_ID,  "
            SS = SS & " Sum(Case When Status_ID=101 Or Status_ID=106 Then Qty Else 0 End) As GoodQty, "
            SS = SS & " Sum(Case When Status_ID=107 Or Status_ID=102 Then Qty Else 0 End) As NGQty  "
            SS = SS & " from "
            SS = SS & " (Select LotID, Status_ID, Product_ID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & Ac_Book.Ac_Table & "] "
            SS = SS & " Where (Status_ID=101 Or Status_ID=106 Or Status_ID=107 Or Status_ID=102) "
            SS = SS & " And Ac_Date< '" & Get_ED() & "'"
            ' Grouping by status before the outer sum keeps good and NG quantities of the same lot
            ' apart; lot/status groups that net to zero are dropped.
            SS = SS & " Group By LotID,Status_ID, Product_ID Having Sum(Ac_IO*Ac_Quantity) <> 0) As Lx "
            SS = SS & " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID "
            SS = SS & " Group By L.Des_ID, Lx.Product_ID "

            ' Rows are unioned per book and not merged, so callers must allow a pair to appear
            ' more than once.
            If I = 0 Then
                Result = SS & vbCrLf
            Else
                Result = Result & " Union All " & vbCrLf & SS
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Local sales-out quantity per entity and product within the report month, counting only
    ''' titles 657 and 658 from Sale_Out books active in that month.
    ''' </summary>
    Private Function SQL_Local_Out() As String
        Dim LT As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Sale_Out, Get_SD(), Get_ED())
        If LT.Count = 0 Then
            ' With no books in range, a zero-row query with the expected columns is returned.
            Return " Select Top 0 0 As CF_ID, 0 As Product_ID, 0 As Qty "
        End If

        Dim Part_B As String = ""

        For I = 0 To LT.Count - 1
            Dim Ac_Book As ERP.Ac_Book = LT(I)

            Dim SSTemp = "Select Ac_Entity As CF_ID, Product_ID, Sum(Ac_Quantity) As Qty From " & Ac_Book.Ac_Table & " As Ac " & _
                            " Where Ac_Title_ID In (658,657) " & _
                            " And Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "' " & _
                            "Group By Ac_Entity, Product_ID "
            If I = 0 Then
                Part_B = SSTemp
            Else
                Part_B = Part_B & " Union All " & SSTemp
            End If
        Next
        ' With more than one book, the union is summed so each CF_ID/Product_ID appears once; a
        ' single book already gives one row per pair.
        If LT.Count > 1 Then
            Part_B = "Select CF_ID, Product_ID, Sum(Qty) As Qty From (" & Part_B & ") As XX Group By CF_ID, Product_ID "
        End If
        Return Part_B
    End Function



    ''' <summary>
    ''' Movements within the report month per destination and product, grouped into in and out
    ''' columns by Ac_Title_ID. SetIn, NGIn and WarrantIn keep the Ac_IO sign; SetOut and NGOut
    ''' negate it; BackOut, RetailOut and OtherOut use the raw quantity.
    ''' </summary>
    Private Function SQL_In_Out()
        Dim LT As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Inventory)
        Dim Result As String = ""

        For I = 0 To LT.Count - 1
            Dim Ac_Book As ERP.Ac_Book = LT(I)
            Dim SS As String = "Select L.Des_ID As CF_ID, Product_ID,"
            SS = SS & " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            SS = SS & " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            ' Negating Ac_IO makes outgoing movements positive: an 802 entry with Ac_IO = -1 and
            ' quantity 5 adds +5 to SetOut.
            SS = SS & " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            SS = SS & " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            SS = SS & " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            SS = SS & " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            SS = SS & " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            SS = SS & " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "
            SS = SS & "  From [" & Ac_Book.Ac_Table & "] As Ac "
            SS = SS & " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            SS = SS & " Where Ac.Ac_Date>='" & Get_SD() & "' And Ac.Ac_Date< '" & Get_ED() & "'"
            SS = SS & " Group By L.Des_ID, Ac.Product_ID " & vbCrLf

            If I = 0 Then
                Result = SS & vbCrLf
            Else
                Result = Result & " Union All " & vbCrLf & SS

            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Year-to-date version of SQL_In_Out, from the first day of year Ye up to the end of the
    ''' report month. The CASE lists must stay identical to SQL_In_Out for the monthly and
    ''' cumulative figures to match.
    ''' </summary>
    Private Function SQL_In_Out_Accu()
        Dim LT As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Inventory)
        Dim Result As String = ""
        ' Only the start date differs from SQL_In_Out; the end is still Get_ED().
        Dim SD As Date = New Date(Ye, 1, 1)
        For I = 0 To LT.Count - 1
            Dim Ac_Book As ERP.Ac_Book = LT(I)
            Dim SS As String = "Select L.Des_ID As CF_ID, Product_ID,"
            SS = SS & " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            SS = SS & " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            SS = SS & " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            SS = SS & " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            SS = SS & " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            SS = SS & " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            SS = SS & " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            SS = SS & " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "
            SS = SS & "  From [" & Ac_Book.Ac_Table & "] As Ac "
            SS = SS & " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            SS = SS & " Where Ac.Ac_Date>='" & SD & "' And Ac.Ac_Date< '" & Get_ED() & "'"
            SS = SS & " Group By L.Des_ID, Ac.Product_ID " & vbCrLf
            If I = 0 Then
                Result = SS & vbCrLf
            Else
                Result = Result & " Union All " & vbCrLf & SS

            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Invoiced quantity and MoneyPlusTax per facility and product for this business unit, using
    ''' invoice dates within the report month.
    ''' </summary>
    Private Function SQL_Invoiced()
        Dim Result = "Select "
        Result = Result & " Cu_Invoice.CF_ID, CII.Product_ID, " & _
                   " Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        Result = Result & " From Cu_Invoice "
        Result = Result & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID " & _
                          " Where "
        Result = Result & " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        Result = Result & " And Cu_Invoice.Bu_ID =" & iBu.ID
        ' Invoices with CI_Type 4 are excluded from both the quantity and the value totals.
        Result = Result & " And Not Cu_Invoice.CI_Type=4 "
        Result = Result & " Group By CII.Product_ID, Cu_Invoice.CF_ID "
        Return Result
    End Function


End Class
