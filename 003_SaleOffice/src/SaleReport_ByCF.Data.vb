' Builds the SQL text and in-memory ID lists behind a sales report grouped by customer facility
' (CF_ID). The SQL_ functions return query text, not results: opening and closing stock by lot
' destination, in/out movement for the month or year to date, goods in transit at a month end,
' local deliveries, and invoiced quantities and values. The Get…List helpers merge the ID columns
' of several result tables, and the per-facility ones reorder them through the database so rows
' follow customer and program order. Period bounds come from the shared Ye and Mo fields, through
' Get_SD/Get_ED or directly, or from the Y and M passed to the transit queries, so those fields
' must be set before any query is built.
Imports ERP.StockList
Imports DataControl
Partial Public Class SaleReport_ByCF
    ''' <summary>
    ''' Values the outgoing movement of one facility. For every dtIO row of that CF_ID it adds
    ''' SetOut times the price from Get_PS_Price and BackOut times the price from Get_PS_Price_Back.
    ''' The columns read here (CF_ID, PS_ID, Product_ID, SetOut, BackOut) match those produced by
    ''' SQL_In_Out and SQL_In_Out_Accu. A facility with no rows returns 0.
    ''' </summary>
    Private Function Cal_SetOut_BackOut_Value(ByVal CF_ID As Integer, ByVal dtIO As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim rIO() As DataRow = dtIO.Select("CF_ID=" & CF_ID)
        Dim Value As Decimal = 0
        For i As Integer = 0 To rIO.Length - 1
            Dim PS_ID As Long = CType(rIO(i)("PS_ID"), Long)
            Dim ProductID As Integer = CInt(rIO(i)("Product_ID"))
            Dim SetOutCostPrice As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, ProductID)
            Dim SetOutValue As Decimal = rIO(i)("SetOut") * SetOutCostPrice
            Dim BackCostPrice As Decimal = Get_PS_Price_Back(dtPrice, dtOldPrice, CF_ID, PS_ID, ProductID)
            ' A DBNull BackOut is read as 0, so its term adds nothing.
            Dim BackOutValue As Decimal = DataControl.DC.Isnull(rIO(i)("BackOut"), 0) * BackCostPrice
            Value += SetOutValue
            Value += BackOutValue
        Next
        ' Format keeps at most two decimals, with group separators, and the string is converted
        ' back to Decimal on return, so the result is rounded to two places; for example 1234.567
        ' comes back as 1234.57.
        Return Format(Value, "###,###,###,###,###,##0.##")
    End Function
    ''' <summary>
    ''' Collects every distinct CF_ID found in the given tables, then replaces the list with the
    ''' order the database gives: by Customer_ID, then CF_ID. An ID with no Customer_Facility row is
    ''' dropped by that query, so the result may be shorter than the collected set.
    ''' </summary>
    Private Function GetCFList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim result As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim ITable As DataTable = dt(i)
            For R As Integer = 0 To ITable.Rows.Count - 1
                Dim CF_ID As Integer = ITable.Rows(R)("CF_ID")
                ' Contains keeps only the first occurrence, so an ID that appears in several
                ' tables or rows is collected once.
                If result.Contains(CF_ID) = False Then
                    result.Add(CF_ID)
                End If
            Next
        Next
        result = DataControl.DC.Column_To_ListOfLong(DataControl.DC.GetTable("Select CF_ID From Customer_Facility Where CF_ID In " & DataControl.DC.SQL_Get_List_For_In(result) & " Order By Customer_ID,CF_ID ", True), "CF_ID")
        Return result
    End Function

    ''' <summary>
    ''' Distinct PS_ID values across all given tables, in first-seen order (table order, then row
    ''' order); unlike GetCFList, no database reordering is done.
    ''' </summary>
    Private Function GetPSList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim result As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim ITable As DataTable = dt(i)
            For R As Integer = 0 To ITable.Rows.Count - 1
                Dim PS_ID As Integer = ITable.Rows(R)("PS_ID")
                If result.Contains(PS_ID) = False Then
                    result.Add(PS_ID)
                End If
            Next
        Next
        Return result
    End Function
    ''' <summary>
    ''' Same scheme as GetPSList for Product_ID; no tables, or tables with no rows, give an empty
    ''' list.
    ''' </summary>
    Private Function GetProductList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim result As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim ITable As DataTable = dt(i)
            For R As Integer = 0 To ITable.Rows.Count - 1
                Dim Product_ID As Integer = ITable.Rows(R)("Product_ID")
                If result.Contains(Product_ID) = False Then
                    result.Add(Product_ID)
                End If
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Restricts to the rows of one facility, then lets the database order the product versions:
    ''' first by the facility's program sequence Cu_PM.CF_PM_NO, then by Program_ID and the
    ''' product's position No within that program.
    ''' </summary>
    Private Function GetCF_PSList(ByVal CF_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim result As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim ITable As DataTable = dt(i)
            Dim rArr() As DataRow = ITable.Select("CF_ID=" & CF_ID)
            For R As Integer = 0 To rArr.Length - 1
                Dim PS_ID As Integer = rArr(R)("PS_ID")
                If result.Contains(PS_ID) = False Then
                    result.Add(PS_ID)
                End If
            Next
        Next
        result = DataControl.DC.Column_To_ListOfLong(DataControl.DC.GetTable("Select PS_Version.PS_ID From PS_Version " & _
                                                                             " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " & _
                                                                            " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                                                            " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID & _
                                                                            " Where PS_Version.PS_ID In " & DataControl.DC.SQL_Get_List_For_In(result) & " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "PS_ID").Distinct().ToList()
        Return result
    End Function

    ''' <summary>
    ''' Same ordering scheme as GetCF_PSList, but keyed on Product_ID and without the PS_Version
    ''' join, so any collected Product_ID that exists in Product is returned.
    ''' </summary>
    Private Function GetCF_ProductList(ByVal CF_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim result As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim ITable As DataTable = dt(i)
            Dim rArr() As DataRow = ITable.Select("CF_ID=" & CF_ID)
            For R As Integer = 0 To rArr.Length - 1
                Dim Product_ID As Integer = rArr(R)("Product_ID")
                If result.Contains(Product_ID) = False Then
                    result.Add(Product_ID)
                End If
            Next
        Next
        result = DataControl.DC.Column_To_ListOfLong(DataControl.DC.GetTable("Select Product.Product_ID " & _
                                                                             " From Product " & _
                                                                            " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                                                            " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID & _
                                                                            " Where Product.Product_ID In " & DataControl.DC.SQL_Get_List_For_In(result) & " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "Product_ID").Distinct().ToList()
        Return result
    End Function
    ''' <summary>
    ''' First day of the report month, from the shared Ye and Mo fields; the month queries use it as
    ''' the inclusive lower bound.
    ''' </summary>
    Private Function Get_SD() As Date
        Return New Date(Ye, Mo, 1)
    End Function
    ''' <summary>
    ''' Same as the parameterless form, but for an explicit year and month, so the transit query can
    ''' target a month other than Ye/Mo.
    ''' </summary>
    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Return New Date(Ye, Mo, 1)
    End Function
    ''' <summary>
    ''' First day of the following month, used as an exclusive upper bound (Ac_Date &lt; Get_ED()).
    ''' With Mo = 12, DateAdd rolls over to January of Ye + 1, which building a date from Mo + 1
    ''' could not do.
    ''' </summary>
    Private Function Get_ED() As Date
        Dim rt As New Date(Ye, Mo, 1)
        rt = DateAdd(DateInterval.Month, 1, rt)
        Return rt
    End Function
    ''' <summary>
    ''' Exclusive end for the given year and month; SQL_OnWay pairs it with Get_SD(Y, M).
    ''' </summary>
    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Dim rt As New Date(Ye, Mo, 1)
        rt = DateAdd(DateInterval.Month, 1, rt)
        Return rt
    End Function
    ''' <summary>
    ''' Opening stock per destination facility and product version. It sums every lot's net quantity
    ''' (Ac_IO times Ac_Quantity) in statuses 101, 106, 107 and 102, dated strictly before the month
    ''' start, over all lots with the same Des_ID.
    ''' </summary>
    Private Function SQL_Inv_Lm() As String
        Dim Sd As Date = Get_SD()
        Dim S As String = "select L.Des_ID As CF_ID, Lx.PS_ID, Sum(Lx.Qty) As Qty from " & _
       " (Select LotID, PS_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & Me.iBook.Ac_Table & "] " & _
       " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ") " & _
       " And Ac_Date< '" & Sd & "'" & _
       " Group By LotID, PS_ID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
       " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
       " Group By L.Des_ID, Lx.PS_ID "
        Return S
    End Function

    ''' <summary>
    ''' Builds a query for the quantity on the way at the end of month Y/M, per facility (Ac_Entity)
    ''' and PS_ID, limited to facilities linked to AW.f_AW_ID. It reads delivery history books from
    ''' one year before the month start up to its end. It counts sheets already done but arriving on
    ''' or after the month end, plus sheets not yet done, both posted before the month end.
    ''' </summary>
    Private Function SQL_OnWay(ByVal Y As Integer, ByVal M As Integer) As String
        Dim Sd As Date = Get_SD(Y, M)
        Dim Ed As Date = Get_ED(Y, M)
        ' The one-year lookback bounds which books are read; a shipment posted in an older book is
        ' not counted.
        Dim lstBook As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Afactory_Delivery_History, DateAdd(DateInterval.Year, -1, Sd), Ed)
        Dim OnWay1, OnWay2 As String
        Dim Condition As String = "select cf_aw.CF_ID " & _
         " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim SS1 As String = ""
        For i As Integer = 0 To lstBook.Count - 1
            Dim iBook As ERP.Ac_Book = lstBook(i)
            Dim SS As String = "Select Ac.Ac_Entity, Ac.PS_ID, Sum(Ac_Quantity) As Qty From Account_Delivery As AD " & vbCrLf
            SS &= " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            SS &= " Inner Join " & iBook.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            ' Done sheets count only if they arrived on or after Ed while posted before Ed, i.e.
            ' they left before the month end and were still travelling at that point.
            SS &= " Where ADS.Done=1 And ADS.Arrive_Date>='" & Ed & "' And Ac.Ac_Date<'" & Ed & "' " & vbCrLf
            SS &= " And Ac.Ac_Entity In (" & Condition & ") "
            SS &= " Group By Ac.Ac_Entity, Ac.PS_ID " & vbCrLf
            If i = 0 Then
                SS1 = SS
            Else
                SS1 &= " Union All " & vbCrLf & SS

            End If
        Next
        ' With no books the union is empty. A Top 0 select with the same columns keeps the outer
        ' Group By valid and makes it return no rows.
        If SS1 = "" Then SS1 = "Select Top 0 0 As Ac_Entity, 0 As PS_ID, 0 As Qty "
        OnWay1 = "Select Ac_Entity As CF_ID, PS_ID, Sum(Qty) As Qty From (" & SS1 & ") As SS Group by Ac_Entity, PS_ID "

        SS1 = ""
        For i As Integer = 0 To lstBook.Count - 1
            Dim iBook As ERP.Ac_Book = lstBook(i)
            Dim SS As String = "Select Ac.Ac_Entity, Ac.PS_ID, Sum(Ac_Quantity) As Qty From Account_Delivery As AD " & vbCrLf
            SS &= " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            SS &= " Inner Join " & iBook.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            ' Open sheets (Done null or 0) count whatever their arrival date; since the first
            ' branch requires Done=1, no sheet row falls into both branches.
            SS &= " Where Isnull(ADS.Done,0)=0 And Ac.Ac_Date<'" & Ed & "' " & vbCrLf
            SS &= " And Ac.Ac_Entity In (" & Condition & ") "
            SS &= " Group By Ac.Ac_Entity, Ac.PS_ID " & vbCrLf
            If i = 0 Then
                SS1 = SS
            Else
                SS1 &= " Union All " & vbCrLf & SS

            End If
        Next
        If SS1 = "" Then SS1 = "Select Top 0 0 As Ac_Entity, 0 As PS_ID, 0 As Qty "
        OnWay2 = "Select Ac_Entity As CF_ID, PS_ID, Sum(Qty) As Qty From (" & SS1 & ") As SS Group by Ac_Entity, PS_ID "

        ' Both branches are added per CF_ID and PS_ID to give the final transit quantity.
        Dim Str As String = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & OnWay1 & " Union All " & OnWay2 & ") As OnWay Group by CF_ID, PS_ID "

        Return Str
    End Function


    ''' <summary>
    ''' Rebuilds transit at the end of month Y/M from the current state and returns one batch:
    ''' temp-table setup from DC.GetTempTable, several Select Into steps, then the final select.
    ''' Current transit is open deliveries out minus what the instance book iBook already received
    ''' against them, and movement after the month is then reversed. Example: 10 on the way now, 5
    ''' received after the month and 8 delivered after the month give 10 + 5 - 8 = 7 on the way at
    ''' month end.
    ''' </summary>
    Private Function SQL_OnWay_V2(ByVal Y As Integer, ByVal M As Integer) As String
        Dim [iS] As String, iS2 As String
        Dim TableTmp As String
        TableTmp = DataControl.DC.GetTempTable("#SVNow")
        TableTmp &= DataControl.DC.GetTempTable("#SNotDoneOut")
        TableTmp &= DataControl.DC.GetTempTable("#SNotDoneIn")
        ''#Danh sách phiếu xuất chưa giao.
        Dim Condition As String = "Select Distinct cf_aw.CF_ID " & _
         " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim DeliveryList As String = "Select Distinct AD.Delivery_ID From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join (" & Condition & ") " & _
                                    " As CF On CF.CF_ID=ADS.CF_ID " & _
                                    " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) "
        ' Only books of business unit iBu that hold sheets of open deliveries for these facilities
        ' are read, so each union branch targets one Ac_Table.
        Dim BookTable As DataTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join (" & Condition & ") " & _
                                    " As CF On CF.CF_ID=ADS.CF_ID " & _
                                    " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                    " Where Isnull(AD.Done,0)=0 And Bu_Ac.Bu_ID=" & iBu.ID, True)
        If BookTable.Rows.Count > 0 Then
            Dim SearchBook As String = ""
            For i = 0 To BookTable.Rows.Count - 1
                Dim TableName As String = CType(BookTable.Rows(i)("Ac_Table"), String)
                [iS] = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join (" & Condition & ") As CF On CF.CF_ID=ADS.CF_ID " & _
                                    " Inner Join " & TableName & " As Ac On Ac.SID=ADS.SID " & _
                                    " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) " & _
                                    " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                If i = 0 Then
                    SearchBook = [iS]
                Else
                    SearchBook &= vbCrLf & " Union All " & vbCrLf & [iS]
                End If
            Next
            ' With one book each branch already has one row per CF, PS and product. With several,
            ' the same key can appear in more than one branch, so the union is regrouped and
            ' summed.
            If BookTable.Rows.Count > 1 Then
                SearchBook = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SearchBook & ") As Books Group By CF_ID, PS_ID, Product_ID "
            End If
            TableTmp &= "Select * Into #SNotDoneOut From (" & SearchBook & ") As NotDoneOut;" & vbCrLf

            ' Receipts are read only from the instance book iBook.Ac_Table. They are matched to
            ' open deliveries through Ac.Delivery_ID and to the facility through Ac_Entity.
            iS2 = "Select CF.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " & _
                                " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
                                " Inner Join (" & Condition & ") As CF On CF.CF_ID = Ac.Ac_Entity " & _
                                " Where Isnull(AD.Done,0)=0 " & _
                                " Group By CF.CF_ID, Ac.PS_ID,Ac.Product_ID "

            TableTmp &= "Select * Into #SNotDoneIn From (" & iS2 & ") As NotDoneIn; " & vbCrLf
            ' The full outer join keeps keys present on only one side. Delivered but not yet
            ' received gives Delivery_Qty - 0; received with no matching out row gives 0 - In_Qty.
            ' Product_ID is carried along but is not part of the join key.
            TableTmp &= "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID, Isnull(Delivery_Out.Product_ID,SOIn.Product_ID) As Product_ID, " & _
                     " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty " & _
                     " Into #SVNow " & _
                     " From #SNotDoneOut As Delivery_Out " & _
                     " Full Outer Join #SNotDoneIn" & vbCrLf & _
                     "                As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID; " & vbCrLf
        Else
            ' With no open-delivery books, #SVNow is created empty with the same columns, so the
            ' final join still runs; #SNotDoneOut and #SNotDoneIn are not filled in this case.
            TableTmp &= "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As OnWayQty Into #SVNow; " & vbCrLf
        End If
        ''#Phát sinh giao hàng sau.
        TableTmp &= DataControl.DC.GetTempTable("#SAfterOut")
        TableTmp &= DataControl.DC.GetTempTable("#SAfterIn")
        ' Dum is the first day after month Y/M, the same bound as Get_ED(Y, M); anything dated on
        ' or after it happened after the report month.
        Dim Dum As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))
        ' Books that hold sheets of deliveries dated on or after Dum, whether done or not.
        BookTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join (" & Condition & ") " & _
                                    " As CF On CF.CF_ID=ADS.CF_ID " & _
                                    " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                    " Where AD.Delivery_Date>='" & Dum & "' And Bu_Ac.Bu_ID=" & iBu.ID, True)
        Dim SS2 As String = ""
        If BookTable.Rows.Count > 0 Then
            For i As Integer = 0 To BookTable.Rows.Count - 1
                Dim TableName As String = CType(BookTable.Rows(i)("Ac_Table"), String)
                [iS] = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join (" & Condition & ") As CF On CF.CF_ID=ADS.CF_ID " & _
                                    " Inner Join " & TableName & " As Ac On Ac.SID=ADS.SID " & _
                                    " Where AD.Delivery_Date>='" & Dum & "' " & _
                                    " And ADS.Ac_Title_ID In (657,658) " & _
                                    " Group By ADS.CF_ID, Ac.PS_ID , Ac.Product_ID"
                If i = 0 Then
                    SS2 = [iS]
                Else
                    SS2 &= vbCrLf & " Union All " & vbCrLf & [iS]
                End If
            Next
            ' As in the open-delivery step, several books can repeat a key, so the union is summed
            ' per CF, PS and product.
            If BookTable.Rows.Count > 1 Then
                SS2 = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SS2 & ") As Books Group By CF_ID, PS_ID,Product_ID "
            End If
            TableTmp &= "Select * Into #SAfterOut From (" & SS2 & ") As AfterOut;" & vbCrLf
        Else
            ' An empty placeholder, so #SAfterOut always exists with the expected columns even
            ' when there are no later deliveries.
            SS2 = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Delivery_Qty "
            TableTmp &= "Select * Into #SAfterOut From (" & SS2 & ") As AfterOut;" & vbCrLf
        End If
        ' Receipts with title 801 tied to a delivery and dated on or after Dum are goods that
        ' arrived after the month end. They were still on the way at month end, so they are added
        ' back.
        iS2 = "Select CF.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " & _
                                " Inner Join (" & Condition & ") As CF On CF.CF_ID = Ac.Ac_Entity " & _
                                " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & Dum & "' " & _
                                " Group By CF.CF_ID, Ac.PS_ID, Ac.Product_ID "
        TableTmp &= "Select * Into #SAfterIn From (" & iS2 & ") As AfterIn;" & vbCrLf
        ' Final quantity is current transit plus later receipts minus later deliveries. #SAfterOut
        ' is left-joined, so a later delivery whose key is in neither #SVNow nor #SAfterIn
        ' produces no row.
        Dim S As String = "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID," & _
                            "Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID, " & _
                            " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty From " & _
                            " #SVNow As VNow " & _
                            " Full Outer Join #SAfterIn As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " & _
                            " Left Join #SAfterOut As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "
        ' The setup and Select Into statements come before the final select, so the returned
        ' string is one batch whose last statement yields the result rows.
        S = TableTmp & S
        Return S
    End Function

    ''' <summary>
    ''' Closing stock at the month end per destination, PS_ID and Product_ID, split into good
    ''' (statuses 101, 106) and NG (107, 102) quantities. Status_ID is kept in the inner grouping so
    ''' each status nets separately before the Case picks its column.
    ''' </summary>
    Private Function SQL_Inv() As String
        Dim S As String
        S = " Select L.Des_ID As CF_ID, Lx.PS_ID, Lx.Product_ID, " & _
                                    " Sum(Case When Status_ID=" & 101 & " Or Status_ID=" & 106 & " Then Qty Else 0 End) As GoodQty, " & _
                                    " Sum(Case When Status_ID=" & 107 & " Or Status_ID=" & 102 & " Then Qty Else 0 End) As NGQty  "
        S &= " from " & _
         " (Select LotID, Status_ID, PS_ID, Product_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & Me.iBook.Ac_Table & "] " & _
         " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ") " & _
         " And Ac_Date< '" & Get_ED() & "'" & _
         " Group By LotID,Status_ID, PS_ID,Product_ID Having Sum(Ac_IO*Ac_Quantity) <> 0) As Lx " & _
         " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
         " Group By L.Des_ID, Lx.PS_ID, Lx.Product_ID "
        Return S
    End Function
    ''' <summary>
    ''' Local deliveries in the report month: titles 657 and 658 from each delivery history book
    ''' overlapping the month, with Ac_Entity as CF_ID. No books gives an empty Top 0 select with
    ''' the same columns; several books are unioned and regrouped so each CF/PS pair appears once.
    ''' </summary>
    Private Function SQL_Local_Out() As String
        Dim lstAc_Book As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Afactory_Delivery_History, Get_SD(), Get_ED())
        Dim S As String
        If lstAc_Book.Count = 0 Then
            S = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            S = ""
            For iB As Integer = 0 To lstAc_Book.Count - 1
                Dim ITm As String
                Dim iBook As ERP.Ac_Book = lstAc_Book(iB)
                ITm = "Select Ac_Entity As CF_ID, PS_ID, Sum(Ac_Quantity) As Qty From " & iBook.Ac_Table & " As Ac " & " Where Ac_Title_ID In (" & 658 & "," & 657 & ") " & _
                    " And Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "' Group By Ac_Entity, PS_ID "
                If iB = 0 Then
                    S = ITm
                Else
                    S &= " Union All " & ITm
                End If
            Next
            If lstAc_Book.Count > 1 Then S = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & S & ") As XX" & _
                " Group By CF_ID, PS_ID "
        End If
        Return S
    End Function

    ''' <summary>
    ''' Movement in the report month per destination, PS_ID and Product_ID, with one column per
    ''' group of Ac_Title_ID values. Ins are signed Ac_IO*Ac_Quantity; SetOut and NGOut negate it so
    ''' outflows come out positive; BackOut, RetailOut and OtherOut take the raw quantity. No return
    ''' type is declared, so the string is returned as Object.
    ''' </summary>
    Private Function SQL_In_Out()
        Dim S As String = "Select L.Des_ID As CF_ID, PS_ID,Ac.Product_ID,"

        S &= " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, " & _
        " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, " & _
        " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, " & _
        " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, " & _
        " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, " & _
        " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, " & _
        " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, " & _
        " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "
        S &= "  From [" & iBook.Ac_Table & "] As Ac " & _
        " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID " & _
        " Where Ac.Ac_Date>='" & Get_SD() & "' And Ac.Ac_Date< '" & Get_ED() & "'" & _
        " Group By L.Des_ID, Ac.PS_ID,Ac.Product_ID " & vbCrLf
        Return S
    End Function

    ''' <summary>
    ''' Year-to-date version of SQL_In_Out, with the same columns and title groups. It runs from the
    ''' first of January of Ye up to Get_ED(), so for Mo = 3 it covers three months.
    ''' </summary>
    Private Function SQL_In_Out_Accu()
        Dim Sd, Ed As Date
        Ed = Get_ED()
        Sd = New Date(Ye, 1, 1)
        Dim S As String = "Select L.Des_ID As CF_ID, PS_ID, Ac.Product_ID,"

        S &= " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, " & _
        " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, " & _
        " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, " & _
        " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, " & _
        " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, " & _
        " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, " & _
        " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, " & _
        " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "
        S &= "  From [" & iBook.Ac_Table & "] As Ac " & _
        " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID " & _
        " Where Ac.Ac_Date>='" & Sd & "' And Ac.Ac_Date< '" & Ed & "'" & _
        " Group By L.Des_ID, Ac.PS_ID,Ac.Product_ID " & vbCrLf
        Return S
    End Function

    ''' <summary>
    ''' Invoiced quantity and value (MoneyPlusTax) in the report month per facility and PS_ID. It
    ''' covers invoices of Bu.ID whose facility is linked to AW.f_AW_ID and leaves out invoices with
    ''' CI_Type 4.
    ''' </summary>
    Private Function SQL_Invoiced()
        Dim ss As String = "select cf_aw.CF_ID " & _
        " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim S As String = "Select "
        S &= " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        S &= " From Cu_Invoice "
        S &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & Bu.ID.ToString
        S &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Cu_Invoice.CF_ID In (" & ss & ") "
        S &= " And Not Cu_Invoice.CI_Type=4 "
        S &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return S

    End Function

    ''' <summary>
    ''' Year-to-date counterpart of SQL_Invoiced, from the first of January of Ye to the month end,
    ''' filtered on iBu.ID.
    ''' </summary>
    Private Function SQL_Invoiced_Accu()
        Dim Sd As New Date(Ye, 1, 1)
        Dim ss As String = "select cf_aw.CF_ID " & _
        " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim S As String = "Select "
        S &= " Cu_Invoice.CF_ID, CII.PS_ID,  Sum(CII.Qty) As InvoicedQty, Sum(CII.MoneyPlusTax) As InvoicedValue  "
        S &= " From Cu_Invoice "
        S &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & iBu.ID.ToString
        S &= " And Cu_Invoice.CI_Date> = '" & Sd & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Cu_Invoice.CF_ID In (" & ss & ") "
        S &= " And Not Cu_Invoice.CI_Type=4 "
        S &= " Group By CII.PS_ID, Cu_Invoice.CF_ID "
        Return S

    End Function

End Class
