' Builds and runs the detail queries for one CF_ID and PS_ID pair of a sales report. Each query
' returns a DataTable from DataControl.DC.GetTable, except the SQL_ helpers, which return the SQL
' text itself. The ledger and lot queries get the account books from
' ERP.Ac_Book.Get_Aw_AcBooks_By_CF_ID, build one Select per book and join them with Union All. The
' invoicing queries work on Sale_Value instead, summing SV_CII links to invoice lines to find how
' much of each sale row is invoiced. The queries share class state: iBu for the business unit and
' its lot table, Ye and Mo for the report month, and Get_SD/Get_ED for the date window, which is
' bounded start-inclusive and end-exclusive wherever both ends are used. Where the SettleScope
' argument is applied, the default adds nothing, while Only_Hbrz and No_Hbrz append an Exists or
' Not Exists on ZenleVo_CP.
Partial Public Class SaleReport2018_Company

    ''' <summary>
    ''' Lists the ledger rows in the report window whose title is one of six fixed IDs. The quantity
    ''' is negated through -Ac_IO*Ac_Quantity, so a row with Ac_IO = -1 and quantity 50 shows 50.
    ''' When there are no books it returns Nothing rather than an empty table, so callers must test
    ''' for Nothing.
    ''' </summary>
    Public Function GetDetail_ManuOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As DataTable
        Dim SQL As String = ""
        Dim iBooks As List(Of ERP.Ac_Book) = ERP.Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)

        ' A null list and an empty list are treated alike, and no SQL is sent to the database.
        If iBooks Is Nothing OrElse iBooks.Count = 0 Then
            Return Nothing
        End If
        Dim iSQL As String = ""

        ' Each book adds one Select, and the Selects are joined with Union All, which keeps
        ' identical rows, and the book name column keeps rows from different books apart.
        For i = 0 To iBooks.Count - 1
            Dim iBook As ERP.Ac_Book = iBooks(i)

            ' The book name goes in as a constant column, so every row can be traced to its book.
            ' Union All matches columns by position, so every Select built in this loop must keep
            ' the same column order.
            SQL = "Select '" & DataControl.DC.Y(iBook.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "Ac.Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
            ' Converting to nvarchar(500) cuts any remark longer than 500 characters.
            SQL &= " -Ac.Ac_IO*Ac.Ac_Quantity As 数量, Convert(nvarchar(500),Ac.Ac_Remark) As 备注 "
            ' The table name comes from the book itself, so each pass of the loop reads a
            ' different ledger table, which is why it is bracketed.
            SQL &= "  From [" & iBook.Ac_Table & "]  As Ac "
            SQL &= DataControl.DC.Join("Ac", iBook.Bu.Lot_Table, "LotID")
            SQL &= DataControl.DC.Join("Ac", "Ac_Title", "Ac_Title_ID")

            ' The window is half-open: a row dated exactly at Get_ED() belongs to the next period,
            ' not this one.
            SQL &= " Where Ac_Date>=" & DataControl.DC.Date_Y(Get_SD()) & " And Ac_Date< " & DataControl.DC.Date_Y(Get_ED()) & ""
            SQL &= " And Des_ID = " & CF_ID & " And Ac.PS_ID=" & PS_ID & vbCrLf
            SQL &= " And Ac_Title.Ac_Title_ID In (807,808,840,841,842,843) "
            ' The default SettleScope adds neither clause. Only one of these two lines can fire
            ' for a given SC.
            If SC = ERP.t_Sale_Report.SettleScope.Only_Hbrz Then SQL &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = ERP.t_Sale_Report.SettleScope.No_Hbrz Then SQL &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"

            ' Only the first Select starts the text, so the finished SQL never begins with Union
            ' All.
            If i = 0 Then
                iSQL = SQL
            Else
                iSQL &= " Union All " & vbCrLf & SQL
            End If
        Next

        Return DataControl.DC.GetTable(iSQL, True)

    End Function

    ''' <summary>
    ''' Same per-book Union All pattern as GetDetail_ManuOut, but for the single title ID 825. It
    ''' shows Ac_Quantity as stored, without the Ac_IO sign, and adds the entity name column.
    ''' </summary>
    Public Function GetDetail_OtherOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As DataTable
        Dim SQL As String = ""
        Dim iBooks As List(Of ERP.Ac_Book) = ERP.Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)

        If iBooks Is Nothing OrElse iBooks.Count = 0 Then
            Return Nothing
        End If
        Dim iSQL As String = ""

        For i = 0 To iBooks.Count - 1
            Dim iBook As ERP.Ac_Book = iBooks(i)

            SQL = "Select '" & DataControl.DC.Y(iBook.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "Ac_Date As 日期,Ac_Entity_Name As 发生方,"
            SQL &= " Ac_Quantity As 数量, Convert(nvarchar(500),Ac_Remark) As 备注 "
            SQL &= "  From [" & iBook.Ac_Table & "] "
            ' No alias is given to the ledger table here, so the join and the PS_ID test below
            ' refer to it by its full table name.
            SQL &= DataControl.DC.Join(iBook.Ac_Table, iBook.Bu.Lot_Table, "LotID")


            SQL &= " Where Ac_Date>=" & DataControl.DC.Date_Y(Get_SD()) & " And Ac_Date< " & DataControl.DC.Date_Y(Get_ED()) & ""
            SQL &= " And Des_ID = " & CF_ID & " And " & iBook.Ac_Table & ".PS_ID=" & PS_ID & vbCrLf
            SQL &= " And Ac_Title_ID In (825) "
            If SC = ERP.t_Sale_Report.SettleScope.Only_Hbrz Then SQL &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = ERP.t_Sale_Report.SettleScope.No_Hbrz Then SQL &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"

            If i = 0 Then
                iSQL = SQL
            Else
                iSQL &= " Union All " & vbCrLf & SQL
            End If
        Next

        Return DataControl.DC.GetTable(iSQL, True)

    End Function


    ''' <summary>
    ''' Merges stock lots with in-transit rows. Each row from GetDetail_Inv_Onway is mapped onto the
    ''' lot columns: ship date to 入库日期, shipped amount to 原批次数量, in-transit amount to 剩余数量, tracking
    ''' number to 描述, and status set to 在途. SC is not passed to GetDetail_Inv_Onway, so the
    ''' in-transit rows get no scope filter.
    ''' </summary>
    Public Function GetDetail_Inv_M(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As DataTable
        Dim iT As DataTable = GetDetail_Inv(CF_ID, PS_ID, SC)
        Dim iT_O As DataTable = GetDetail_Inv_Onway(CF_ID, PS_ID)
        ' When GetDetail_Inv finds no books, an empty table with the same column names is built so
        ' the in-transit rows still have somewhere to go. Its columns are typed Object.
        If iT Is Nothing Then
            iT = New DataTable()
            For Each iName As String In New String() {"帐本", "事业部", "客户", "入库日期", "原批次数量", "剩余数量", "状态", "描述"}
                iT.Columns.Add(iName, GetType(Object))
            Next
        End If

        For iii = 0 To iT_O.Rows.Count - 1
            Dim iRO As DataRow = iT_O.Rows(iii)
            ' The 帐本 column is never set, so in-transit rows leave it as DBNull.
            Dim iNewRow As DataRow = iT.NewRow()
            iNewRow.Item("事业部") = iRO.Item("事业部")
            iNewRow.Item("客户") = iRO.Item("客户")
            iNewRow.Item("入库日期") = iRO.Item("发货日期")
            iNewRow.Item("原批次数量") = iRO.Item("发货数")
            iNewRow.Item("剩余数量") = iRO.Item("在途数量")
            iNewRow.Item("状态") = "在途"
            iNewRow.Item("描述") = iRO.Item("跟踪号")
            iT.Rows.Add(iNewRow)
        Next

        Return iT

    End Function

    ''' <summary>
    ''' Shows, per book, each lot still holding stock at the end of the window. The inner query sums
    ''' Ac_IO*Ac_Quantity by LotID over rows with four status IDs dated before Get_ED(), with no
    ''' start date, so the balance is cumulative. Lots whose sum is zero are dropped. For example,
    ''' +100 then -30 gives 70 in 剩余数量, while +100, -30, -70 gives 0 and the lot is left out.
    ''' </summary>
    Public Function GetDetail_Inv(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As DataTable

        Dim SQL As String = ""
        Dim iBooks As List(Of ERP.Ac_Book) = ERP.Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)

        If iBooks Is Nothing OrElse iBooks.Count = 0 Then
            Return Nothing
        End If
        Dim iSQL As String = ""

        For i = 0 To iBooks.Count - 1
            Dim iBook As ERP.Ac_Book = iBooks(i)

            ' PS_ID is filtered inside the grouped subquery, but Des_ID is tested on the lot table
            ' afterwards. Both inner joins drop any balance whose LotID or LotStatus_ID has no
            ' matching row.
            SQL = "select '" & DataControl.DC.Y(iBook.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态,L.LotDescription As 描述 " & _
                      "from " & _
                      " (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] " & _
                      " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ")" & _
                      " And Ac_Date< " & DataControl.DC.Date_Y(Get_ED()) & " And PS_ID= " & PS_ID & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                      " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                      " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                      " Where L.Des_ID=" & CF_ID & ""
            If SC = ERP.t_Sale_Report.SettleScope.Only_Hbrz Then SQL &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = ERP.t_Sale_Report.SettleScope.No_Hbrz Then SQL &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"

            If i = 0 Then
                iSQL = SQL
            Else
                iSQL &= " Union All " & vbCrLf & SQL
            End If
        Next

        Return DataControl.DC.GetTable(iSQL, True)

    End Function

    ''' <summary>
    ''' Same lot balance as GetDetail_Inv, but only ledger rows with status 101 or 106 are summed,
    ''' and the status and description columns are left out. The status is per ledger row, not per
    ''' lot, so a lot with rows in both status groups shows here with only its partial sum.
    ''' </summary>
    Public Function GetDetail_Inv_Good(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As DataTable

        Dim SQL As String = ""
        Dim iBooks As List(Of ERP.Ac_Book) = ERP.Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)

        If iBooks Is Nothing OrElse iBooks.Count = 0 Then
            Return Nothing
        End If
        Dim iSQL As String = ""

        For i = 0 To iBooks.Count - 1
            Dim iBook As ERP.Ac_Book = iBooks(i)

            SQL = "select '" & DataControl.DC.Y(iBook.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量  " & _
                      "from " & _
                      " (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] " & _
                      " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & ")" & _
                      " And Ac_Date< " & DataControl.DC.Date_Y(Get_ED()) & " And PS_ID= " & PS_ID & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                      " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                      " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                      " Where L.Des_ID=" & CF_ID & ""
            If SC = ERP.t_Sale_Report.SettleScope.Only_Hbrz Then SQL &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = ERP.t_Sale_Report.SettleScope.No_Hbrz Then SQL &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"

            If i = 0 Then
                iSQL = SQL
            Else
                iSQL &= " Union All " & vbCrLf & SQL
            End If
        Next

        Return DataControl.DC.GetTable(iSQL, True)


    End Function


    ''' <summary>
    ''' Counterpart of GetDetail_Inv_Good for status 107 and 102. Together the two cover the four
    ''' statuses that GetDetail_Inv sums, so for a given lot their two remaining amounts add up to
    ''' the GetDetail_Inv figure.
    ''' </summary>
    Public Function GetDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As DataTable

        Dim SQL As String = ""
        Dim iBooks As List(Of ERP.Ac_Book) = ERP.Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)

        If iBooks Is Nothing OrElse iBooks.Count = 0 Then
            Return Nothing
        End If
        Dim iSQL As String = ""

        For i = 0 To iBooks.Count - 1
            Dim iBook As ERP.Ac_Book = iBooks(i)

            SQL = "select '" & DataControl.DC.Y(iBook.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态,L.LotDescription As 描述 " & _
                      "from " & _
                      " (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] " & _
                      " Where (Status_ID=" & 107 & " Or Status_ID=" & 102 & ")" & _
                      " And Ac_Date< " & DataControl.DC.Date_Y(Get_ED()) & " And PS_ID= " & PS_ID & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                      " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                      " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                      " Where L.Des_ID=" & CF_ID & ""
            If SC = ERP.t_Sale_Report.SettleScope.Only_Hbrz Then SQL &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = ERP.t_Sale_Report.SettleScope.No_Hbrz Then SQL &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"

            If i = 0 Then
                iSQL = SQL
            Else
                iSQL &= " Union All " & vbCrLf & SQL
            End If
        Next

        Return DataControl.DC.GetTable(iSQL, True)


    End Function

    ''' <summary>
    ''' Builds the first day of Ye/Mo, passes it to DC.GetLM_Ye and DC.GetLM_Mo, and hands the year
    ''' and month they return to SQL_Not_Invoiced_Qty_Detail_LM.
    ''' </summary>
    Public Function GetDetail_NotInvoicedLM(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As DataTable
        Dim LM_Y As Integer = DataControl.DC.GetLM_Ye(New DateTime(Ye, Mo, 1))
        Dim LM_Mo As Integer = DataControl.DC.GetLM_Mo(New DateTime(Ye, Mo, 1))

        Return DataControl.DC.GetTable(SQL_Not_Invoiced_Qty_Detail_LM(LM_Y, LM_Mo, CF_ID, PS_ID, SC), True)
    End Function

    ''' <summary>
    ''' Always reports as of December of the year before Ye; for example, Ye = 2019 gives Y = 2018,
    ''' M = 12. The private builder it calls runs ERP.t_sale_value.Update_Real_Invoiced first, so
    ''' this getter has a database side effect.
    ''' </summary>
    Public Function GetDetail_NotInvoicedLY(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As DataTable
        Return DataControl.DC.GetTable(SQL_Not_Invoiced_Qty_Detail(Ye - 1, 12, CF_ID, PS_ID, SC), True)
    End Function


    ''' <summary>
    ''' Returns SQL listing sale rows dated before the end of month Y/M that are still not fully
    ''' invoiced as of that end. Beside each row it shows the invoices issued in the month that
    ''' follows.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Qty_Detail_LM(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As String
        Dim SD As DateTime = Get_SD(Y, M)
        Dim ED As DateTime = Get_ED(Y, M)

        ' The month after Y/M gives the window for the invoice numbers and quantities shown in
        ' 本月开票号 and 本月开票数.
        Dim NM_Y As Integer = DataControl.DC.GetNM_Ye(Y, M)
        Dim NM_Mo As Integer = DataControl.DC.GetNM_Mo(Y, M)

        Dim NM_SD As DateTime = Get_SD(NM_Y, NM_Mo)
        Dim NM_ED As DateTime = Get_ED(NM_Y, NM_Mo)

        ' Gives one row per SV_CII link on invoices of CF_ID dated in that following month,
        ' limited to lines of PS_ID and leaving out CI_Type 4.
        Dim iSV_Cii As String
        iSV_Cii = "Select "
        iSV_Cii &= " Cu_Invoice.CI_No, SV_CII.SV_ID, SV_CII.Qty "
        iSV_Cii &= " From Cu_Invoice "
        iSV_Cii &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        iSV_Cii &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        iSV_Cii &= " Where "
        iSV_Cii &= " Cu_Invoice.CI_Date> = " & DataControl.DC.Date_Y(NM_SD) & " And Cu_Invoice.CI_Date< " & DataControl.DC.Date_Y(NM_ED) & " "
        iSV_Cii &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        iSV_Cii &= " And Not Cu_Invoice.CI_Type=4 "

        Dim iSl_Inv As String
        ' The For Xml Path subquery concatenates ',' + CI_No for every link of the same SV_ID, and
        ' Stuff removes the leading comma. For example, links on invoices A1 (30) and B2 (20) give
        ' CI_No "A1,B2" and Qty 50. The iSV_Cii text is embedded twice, once for the outer group
        ' and once for the inner concatenation.
        iSl_Inv = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        iSl_Inv &= "stuff((Select ',' + CI_No From (" & iSV_Cii & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & iSV_Cii & ") As a "
        iSl_Inv &= " Group By a.SV_ID "

        ' Invoiced quantity per sale row: both the sale date and the invoice date must fall before
        ' ED. No CI_Type test is made here, so type 4 invoices count toward the invoiced total
        ' even though they are left out of the invoice-number list.
        Dim iSQL_IVed As String = " Select "

        iSQL_IVed &= " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        iSQL_IVed &= " From Sale_Value "
        iSQL_IVed &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        iSQL_IVed &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        iSQL_IVed &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "

        iSQL_IVed &= " Where Sale_Value.Bu_ID=" & iBu.ID
        iSQL_IVed &= " And Sale_Value.S_Date <" & DataControl.DC.Date_Y(ED) & " "
        iSQL_IVed &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        iSQL_IVed &= " And CU_Invoice.CI_Date <" & DataControl.DC.Date_Y(ED) & " "
        iSQL_IVed &= " And " & ERP.t_sale_value.SQL_No_NotNormal_Title("Sale_Value")

        iSQL_IVed &= " Group By Sale_Value.SV_ID "

        Dim iSQL As String
        iSQL = "Select " & Get_CF_CC(CF_ID) & ""
        ' 未开票数 is the signed sale quantity minus what has been invoiced. For example, Ac_IO = 1,
        ' S_Qty = 100 and 60 invoiced gives 40. With no invoice the left join yields null, 已开票数
        ' stays null and 未开票数 is 100.
        iSQL &= " S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数, "
        iSQL &= " n.CI_No As 本月开票号, n.Qty As 本月开票数 "

        iSQL &= " From Sale_Value "
        iSQL &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "

        iSQL &= " Left Join (" & iSQL_IVed & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        iSQL &= " Left Join (" & iSl_Inv & ") As n On Sale_Value.SV_ID=n.SV_ID "
        iSQL &= " Where Sale_Value.Bu_ID=" & iBu.ID

        iSQL &= " And " & ERP.t_sale_value.SQL_No_NotNormal_Title("Sale_Value")
        iSQL &= " And S_Date <" & DataControl.DC.Date_Y(ED) & " "
        iSQL &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID

        ' The Select aliases cannot be used in Where, so the expression is repeated to drop fully
        ' invoiced rows. The next line also leaves out rows where S_Real_Invoiced_Qty is 0 and
        ' S_Invoice is 2 at the same time.
        iSQL &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        iSQL &= " And Not (S_Real_Invoiced_Qty=0 And Sale_Value.S_Invoice=2) "
        If SC = ERP.t_Sale_Report.SettleScope.Only_Hbrz Then iSQL &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
        If SC = ERP.t_Sale_Report.SettleScope.No_Hbrz Then iSQL &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
        Return iSQL
    End Function

    ''' <summary>
    ''' Like SQL_Not_Invoiced_Qty_Detail_LM, but it lists every invoice ever linked to each open
    ''' sale row, with its date, instead of only the next month's invoices.
    ''' ERP.t_sale_value.Update_Real_Invoiced runs here, before the SQL is returned, and so before
    ''' the caller runs the query, which filters on S_Real_Invoiced_Qty.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty_Detail(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As String
        Dim SD As DateTime = Get_SD(Y, M)
        Dim ED As DateTime = Get_ED(Y, M)

        ERP.t_sale_value.Update_Real_Invoiced(CF_ID, PS_ID)

        Dim iSQL_IVed As String = " Select "
        iSQL_IVed &= " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        iSQL_IVed &= " From Sale_Value "
        iSQL_IVed &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        iSQL_IVed &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        iSQL_IVed &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "


        iSQL_IVed &= " Where Sale_Value.Bu_ID=" & iBu.ID
        iSQL_IVed &= " And Sale_Value.S_Date <" & DataControl.DC.Date_Y(ED) & " "
        iSQL_IVed &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        iSQL_IVed &= " And CU_Invoice.CI_Date <" & DataControl.DC.Date_Y(ED) & " "
        iSQL_IVed &= " And " & ERP.t_sale_value.SQL_No_NotNormal_Title("Sale_Value")

        iSQL_IVed &= " Group By Sale_Value.SV_ID "

        ' This inner query only picks which sale rows get invoice listings. It inner-joins IVed,
        ' so it keeps just rows with at least one invoice before ED and a nonzero balance, and it
        ' has no scope or S_Invoice test.
        Dim iSQL As String
        iSQL = "Select "
        iSQL &= " Sale_Value.SV_ID, S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目,"
        iSQL &= " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        iSQL &= " From Sale_Value "
        iSQL &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "


        iSQL &= " Inner Join (" & iSQL_IVed & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        iSQL &= " Where Sale_Value.Bu_ID=" & iBu.ID

        iSQL &= " And S_Date <" & DataControl.DC.Date_Y(ED) & " "
        iSQL &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID

        iSQL &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        iSQL &= " And " & ERP.t_sale_value.SQL_No_NotNormal_Title("Sale_Value")

        ' Collects every invoice link of those sale rows for CF_ID and PS_ID except CI_Type 4.
        ' There is no date bound, so invoices dated after ED also appear in 发票号.
        Dim iSl_inv_cii As String
        iSl_inv_cii = "Select "
        iSl_inv_cii &= " Cu_Invoice.CI_No,Cu_Invoice.CI_Date,  SV_CII.SV_ID, SV_CII.Qty "
        iSl_inv_cii &= " From Cu_Invoice "
        iSl_inv_cii &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        iSl_inv_cii &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        iSl_inv_cii &= " Inner Join (" & iSQL & ") As sl on sl.SV_ID=SV_CII.SV_ID "
        iSl_inv_cii &= " Where "
        iSl_inv_cii &= "  Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        iSl_inv_cii &= " And Not Cu_Invoice.CI_Type=4 "


        Dim iSl_Inv As String
        iSl_Inv = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        ' Each list entry is the invoice number, a space, and CI_Date converted with style 111
        ' (yyyy/mm/dd). Entries are joined by commas after Stuff removes the first comma.
        iSl_Inv &= "stuff((Select ',' + CI_No+' '+ CONVERT(varchar(100), CI_Date,111) From (" & iSl_inv_cii & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & iSl_inv_cii & ") As a "
        iSl_Inv &= " Group By a.SV_ID "


        ' Left joins keep sale rows that have no invoice at all: 已开票数 and 发票号 are null for them,
        ' while 未开票数 equals the full signed quantity.
        Dim iSQL_m As String
        iSQL_m = "Select " & Get_CF_CC(CF_ID) & ""
        iSQL_m &= " Sale_Value.SV_ID, S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目,"
        iSQL_m &= " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, n.CI_No As 发票号, "
        iSQL_m &= " Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "

        iSQL_m &= " From Sale_Value "
        iSQL_m &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "

        iSQL_m &= " Left Join (" & iSQL_IVed & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        iSQL_m &= " Left Join (" & iSl_Inv & ") As n on N.SV_ID=Sale_Value.SV_ID "
        iSQL_m &= " Where Sale_Value.Bu_ID=" & iBu.ID

        iSQL_m &= " And " & ERP.t_sale_value.SQL_No_NotNormal_Title("Sale_Value")

        iSQL_m &= " And S_Date <" & DataControl.DC.Date_Y(ED) & " "
        iSQL_m &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID

        iSQL_m &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        iSQL_m &= " And Not (Sale_Value.S_Real_Invoiced_Qty=0 And Sale_Value.S_Invoice=2) "
        If SC = ERP.t_Sale_Report.SettleScope.Only_Hbrz Then iSQL_m &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
        If SC = ERP.t_Sale_Report.SettleScope.No_Hbrz Then iSQL_m &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"

        Return iSQL_m
    End Function


    ''' <summary>
    ''' Returns SQL with one row per CF_ID/PS_ID pair for title 2350 before the end of Y/M. Qty is
    ''' the signed sale quantity minus the invoiced quantity, and Value is the tax-inclusive sale
    ''' value minus the tax-inclusive invoiced value. SC is not used.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Refund_Qty(ByVal Y As Integer, ByVal M As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As String
        Dim SD As DateTime = Get_SD(Y, M)
        Dim ED As DateTime = Get_ED(Y, M)

        Dim iSQL_SV As String = "Select "
        ' The value uses S_ValuePlusTax when it is present; otherwise it falls back to quantity
        ' times price X.Pr. For example, Ac_IO = 1, S_Qty = 10 and Pr = 5 give 50. If both are
        ' null, Sum skips that row's value.
        iSQL_SV &= "CF_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty, Sum(Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr)) As SV_Value "
        iSQL_SV &= " From Sale_Value "
        ' Max ignores nulls, so Pr is the largest PricePlusTax of the CF_ID and product, and falls
        ' back to the largest BackupPlusTax only when every PricePlusTax is null.
        iSQL_SV &= " Left Join (Select CF_ID As CF, Product_ID As P, isnull(max(PricePlusTax),max(BackupPlusTax)) As Pr From Cu_Pr where Not Product_ID=0 Group by CF_id, Product_ID) As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        iSQL_SV &= " Where Sale_Value.Bu_ID=" & iBu.ID
        iSQL_SV &= " And Sale_Value.Ac_Title_ID=" & 2350
        iSQL_SV &= " And S_Date <" & DataControl.DC.Date_Y(ED) & " "
        ' Rows whose CF_ID or PS_ID is not positive are left out here and in iSQL_Inv, so the two
        ' sides group the same set of pairs.
        iSQL_SV &= " And CF_ID>0 And PS_ID>0 "
        iSQL_SV &= " Group By CF_ID,PS_ID "

        Dim iSQL_Inv As String = " Select "
        ' The invoiced value adds tax to each linked amount, with a null rate counted as 0. For
        ' example, Money 100 at rate 0.13 gives 113.
        iSQL_Inv &= " Sale_Value.CF_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty, Sum(SV_Cii.Money*(1+isnull(CII.TaxRate,0))) As Invoiced_Value "
        iSQL_Inv &= " From Sale_Value "
        iSQL_Inv &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        iSQL_Inv &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        iSQL_Inv &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "

        iSQL_Inv &= " Where Sale_Value.Bu_ID=" & iBu.ID
        iSQL_Inv &= " And Sale_Value.Ac_Title_ID=" & 2350
        iSQL_Inv &= " And Sale_Value.S_Date <" & DataControl.DC.Date_Y(ED) & " "
        iSQL_Inv &= " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        iSQL_Inv &= " And CU_Invoice.CI_Date <" & DataControl.DC.Date_Y(ED) & " "
        iSQL_Inv &= " Group By Sale_Value.CF_ID, Sale_Value.PS_ID "

        Dim iSQL_All As String
        ' The left join keeps pairs that have never been invoiced. Isnull turns their missing
        ' invoiced figures into 0, so Qty and Value equal the full sale totals.
        iSQL_All = "Select SV.Cf_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty, Isnull(SV_Value,0)-isnull(Invoiced_Value,0) As Value "
        iSQL_All &= " From (" & iSQL_SV & ") As SV "
        iSQL_All &= " Left Join (" & iSQL_Inv & ") As Invoiced "
        iSQL_All &= " On SV.CF_ID=Invoiced.CF_ID And Sv.PS_ID = Invoiced.PS_ID "
        Return iSQL_All
    End Function

    ''' <summary>
    ''' Lists invoice lines of CF_ID and PS_ID dated in the report window, except CI_Type 4, that
    ''' have no SV_CII link to a sale row under four fixed title IDs. The temp table filters by
    ''' CF_ID only, so a link under another PS_ID still takes a line out. The SQL is one batch sent
    ''' to GetTable, and only its last statement selects rows.
    ''' </summary>
    Public Function GetDetail_InvoicedNormalQty(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As ERP.t_Sale_Report.SettleScope = ERP.t_Sale_Report.SettleScope.全部) As DataTable

        ' A temp table is used so the invoice query below can join on it. It is dropped first so
        ' that a second run on the same connection does not fail at Select Into. Distinct keeps
        ' one row per CII_ID, so the left join on it never repeats an invoice line; the Is Null
        ' test below keeps only the lines with no link in it.
        Dim iTemp_ As String = "select distinct CII_ID from sv_cii Inner join sale_value on sv_cii.sv_id=sale_value.sv_ID where Sale_value.Ac_Title_ID in (2305,2349,2351,2399) And CF_ID = " & CF_ID
        Dim SQL As String = ""
        SQL &= ""
        SQL &= " if object_id('tempdb..#temp_SVCII') is not null "
        SQL &= " drop table #temp_SVCII ; "
        SQL &= " Select * Into #temp_SVCII From (" & iTemp_ & ") As X; "

        SQL &= " Select " & Get_CF_CC(CF_ID) & ""
        ' 含税单价 is computed as (1 + rate) × Price, with a null rate counted as 0; for example,
        ' Price 10 at 0.13 gives 11.3. 含税金额 is read from the stored MoneyPlusTax, not recomputed.
        SQL &= " Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码,  CII.Qty As 开票数量,isnull(CII.TaxRate,0) As 税率, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价, MoneyPlusTax As 含税金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Left Join #temp_SVCII As X On X.CII_ID=CII.CII_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = " & DataControl.DC.Date_Y(Get_SD()) & " And Cu_Invoice.CI_Date< " & DataControl.DC.Date_Y(Get_ED()) & " "
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " And X.CII_ID Is null "
        If SC = ERP.t_Sale_Report.SettleScope.Only_Hbrz Then SQL &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
        If SC = ERP.t_Sale_Report.SettleScope.No_Hbrz Then SQL &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
        Return DataControl.DC.GetTable(SQL, True)
    End Function
End Class
