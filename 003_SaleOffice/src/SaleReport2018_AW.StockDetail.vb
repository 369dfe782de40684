' Builds the detail tables behind a sales and stock report. Each public GetDetail_ method builds
' one SQL Server query string and returns the DataTable from DataControl.DC.GetTable. The query is
' filtered by a CF_ID and a PS_ID, and also uses the report period (Get_SD/Get_ED or the Ye/Mo
' fields), the class book iBook and the business unit iBu. Posting lists pick rows by Ac_Title_ID
' sets within the half-open range from Get_SD() up to, but not including, Get_ED(). Stock lists
' total each lot's postings up to the period end, and the two uninvoiced lists compare sale values
' with their invoice lines. Every query puts Get_CF_CC(CF_ID) directly before its first column.
Imports ERP
Imports DataControl.DC
Partial Public Class SaleReport2018_AW


    ''' <summary>
    ''' Lists Ac_Title_ID 616 postings for CF_ID and PS_ID from every Ot-type book that iBu returns
    ''' for the period, merged into one query. When that list is empty it returns Nothing rather
    ''' than an empty table, so callers must test for Nothing.
    ''' </summary>
    Public Function GetDetail_AW_ReturnToCompany(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim iBooks As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.Ot, Get_SD(), Get_ED())
        If iBooks.Count = 0 Then Return Nothing

        Dim sql As String = ""
        ' Each book keeps its postings in its own table, so one SELECT is built per book. All
        ' branches share the same column list, which Union All needs.
        For i As Integer = 0 To iBooks.Count - 1
            Dim iBook As Ac_Book = iBooks.Item(i)
            Dim subSQL As String
            subSQL = "Select " & Get_CF_CC(CF_ID) & "Ac_Title.Ac_Title As 科目, Ac_Date As 日期, -Ac.Ac_IO*Ac_Quantity As 数量, Ac_Remark As 备注" _
                & " From " & iBook.Ac_Table & " As Ac " _
                & Join("Ac", "Ac_Title", "Ac_Title_ID") _
                & " Where Ac.Ac_Title_ID In (616)  And Ac.Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "' And Ac.Ac_Entity=" & CF_ID & " And PS_ID=" & PS_ID
            ' The first branch starts the statement and each later one is appended, so two books
            ' give "A Union All B". Union All keeps duplicate rows across books.
            If i = 0 Then
                sql = subSQL
            Else
                sql = sql & " Union All " & subSQL
            End If
        Next

        Return DataControl.DC.GetTable(sql, True)
    End Function


    ''' <summary>
    ''' Merges two sources into one table. The first is 820/830 postings in the class book iBook
    ''' whose lot has Des_ID equal to CF_ID, tagged with one constant 登账 label. The second is 616
    ''' postings matched on Ac_Entity from each Ot book, tagged with another label.
    ''' </summary>
    Public Function GetDetail_CF_ReturnToAW(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim sql As String = ""
        sql = sql & "Select " & Get_CF_CC(CF_ID) & "'外库' As 登账,Ac_Title.Ac_Title As 科目, Ac.Ac_Date As 日期,"
        sql = sql & " -Ac.Ac_IO * Ac_Quantity As 数量, Ac.Ac_Remark As 备注 "
        ' iBook here is the class-level book. The block-local iBook declared inside the loop below
        ' shadows it only within that loop.
        sql = sql & "  From [" & iBook.Ac_Table & "] As Ac "
        sql = sql & Join("Ac", "Ac_Title", "Ac_Title_ID")
        ' The lot table is joined so that the customer test can use the lot's Des_ID rather than
        ' the posting's Ac_Entity.
        sql = sql & Join("Ac", iBook.Bu.Lot_Table, "LotID")
        sql = sql & " Where " & iBook.Bu.Lot_Table & ".Des_ID=" & CF_ID & " And Ac.Ac_Date>='" & Get_SD() & "' And Ac.Ac_Date< '" & Get_ED() & "'"
        sql = sql & " And Ac.PS_ID=" & PS_ID & vbCrLf
        sql = sql & " And Ac.Ac_Title_ID In (820,830) "

        Dim iBooks As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.Ot, Get_SD(), Get_ED())
        ' When there are no Ot books in the period, only the 820/830 rows built above are returned.
        If iBooks.Count = 0 Then Return DataControl.DC.GetTable(sql, True)

        ' The 820/830 branch has already opened the statement, so every Ot-book branch is appended
        ' with Union All. Its constant label keeps the six columns in the same order as the first
        ' branch.
        For i As Integer = 0 To iBooks.Count - 1
            Dim iBook As Ac_Book = iBooks.Item(i)
            Dim subSQL As String
            subSQL = "Select " & Get_CF_CC(CF_ID) & "'成品仓库' As 登账, Ac_Title.Ac_Title As 科目, Ac_Date As 日期, -Ac.Ac_IO*Ac_Quantity As 数量, Ac_Remark As 备注" _
                & " From " & iBook.Ac_Table & " As Ac " _
                & Join("Ac", "Ac_Title", "Ac_Title_ID") _
                & " Where Ac.Ac_Title_ID In (616)  And Ac.Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "' And Ac.Ac_Entity=" & CF_ID & " And PS_ID=" & PS_ID
            sql = sql & " Union All " & subSQL
        Next

        Return DataControl.DC.GetTable(sql, True)
    End Function

    ''' <summary>
    ''' Lists 820 postings in iBook where the posting's Ac_Entity is CF_ID. The quantity is Ac_IO
    ''' times Ac_Quantity, negated, so a row with Ac_IO -1 and quantity 5 shows 5.
    ''' </summary>
    Public Function GetDetail_NotGoodIn(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim sql As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
        sql = sql & " -Ac_IO*Ac_Quantity As 数量, Ac_Remark As 备注 "
        sql = sql & "  From [" & iBook.Ac_Table & "] "
        sql = sql & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql = sql & " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql = sql & " And Ac_Title_ID In (820) "

        Return DataControl.DC.GetTable(sql, True)
    End Function

    ''' <summary>
    ''' Lists 802, 805 and 821 postings matched on the posting's Ac_Entity, with the lot number and
    ''' 生产基地 columns. The quantity is negated by Ac_IO, the same way as above.
    ''' </summary>
    Public Function GetDetail_GoodOut(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim sql As String = "Select " & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        sql = sql & "AcLotNo As 批次, -Ac.Ac_IO*Ac_Quantity As 数量,Ac_Remark As 备注 "
        sql = sql & "  From [" & iBook.Ac_Table & "] As Ac "
        sql = sql & Join("Ac", "Ac_Title", "Ac_Title_ID")
        sql = sql & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql = sql & " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql = sql & " And Ac.Ac_Title_ID In (802,805,821) "

        Return DataControl.DC.GetTable(sql, True)
    End Function

    ''' <summary>
    ''' Lists 811 postings with raw Ac_Quantity, so the posting direction is not applied. The table
    ''' has no alias here, so its columns are qualified with the full table name.
    ''' </summary>
    Public Function GetDetail_BackOut(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim sql As String = "Select " & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        sql = sql & " Ac_Quantity As 数量, Ac_Remark As 备注 "
        sql = sql & "  From [" & iBook.Ac_Table & "] "
        sql = sql & Join(iBook.Ac_Table, "Ac_Title", "Ac_Title_ID")
        sql = sql & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql = sql & " And " & iBook.Ac_Table & ".Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql = sql & " And " & iBook.Ac_Table & ".Ac_Title_ID In (811) "

        Return DataControl.DC.GetTable(sql, True)
    End Function


    ''' <summary>
    ''' Puts the GoodOut titles and the BackOut title 811 into one list, without a remark column.
    ''' Here 811 rows are signed by -Ac_IO, unlike GetDetail_BackOut. An 811 row with Ac_IO 1 and
    ''' quantity 4 shows -4 here but 4 there.
    ''' </summary>
    Public Function GetDetail_GoodOut_BackOut(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim sql As String = "Select " & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        sql = sql & " -Ac.Ac_IO*Ac_Quantity As 数量 "
        sql = sql & "  From [" & iBook.Ac_Table & "] As Ac "
        sql = sql & Join("Ac", "Ac_Title", "Ac_Title_ID")
        sql = sql & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql = sql & " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql = sql & " And Ac.Ac_Title_ID In (802,805,811,821) "

        Return DataControl.DC.GetTable(sql, True)
    End Function

    ''' <summary>
    ''' Finds 810 postings whose lot in iBu.Lot_Table has Des_ID equal to CF_ID. The retail customer
    ''' name is taken from the posting itself, and the quantity is raw Ac_Quantity.
    ''' </summary>
    Public Function GetDetail_RetailOut(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim sql As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,Ac.Ac_Entity_Name As 零售客户,"
        sql = sql & " Ac_Quantity As 数量, Ac_Remark As 备注 "
        sql = sql & "  From [" & iBook.Ac_Table & "] As Ac "
        sql = sql & " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        sql = sql & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql = sql & " And L.Des_ID = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql = sql & " And Ac_Title_ID In (810) "

        Return DataControl.DC.GetTable(sql, True)
    End Function

    ''' <summary>
    ''' Lists 830 postings matched through the lot's Des_ID, with raw Ac_Quantity. Des_ID, PS_ID and
    ''' Ac_Title_ID are unqualified, so each must occur in only one joined table.
    ''' </summary>
    Public Function GetDetail_NGOut(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim sql As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
        sql = sql & " Ac_Quantity As 数量, Ac_Remark As 备注 "
        sql = sql & "  From [" & iBook.Ac_Table & "] "
        sql = sql & Join(iBook.Ac_Table, iBu.Lot_Table, "LotID")
        sql = sql & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql = sql & " And Des_ID=" & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql = sql & " And Ac_Title_ID In (830) "

        Return DataControl.DC.GetTable(sql, True)
    End Function

    ''' <summary>
    ''' Lists 817 postings matched on the posting's Ac_Entity, with raw Ac_Quantity and no joins.
    ''' </summary>
    Public Function GetDetail_WarrantIn(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim sql As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
        sql = sql & " Ac_Quantity As 数量, Ac_Remark As 备注 "
        sql = sql & "  From [" & iBook.Ac_Table & "] "
        sql = sql & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql = sql & " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql = sql & " And Ac_Title_ID In (817) "

        Return DataControl.DC.GetTable(sql, True)
    End Function


    ''' <summary>
    ''' Lists postings under six title IDs whose lot is destined for CF_ID. The lot join feeds the
    ''' Des_ID test and the Ac_Title join feeds the title name and title filter.
    ''' </summary>
    Public Function GetDetail_ManuOut(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim sql As String = "Select " & Get_CF_CC(CF_ID) & "Ac.Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        sql = sql & " -Ac.Ac_IO*Ac.Ac_Quantity As 数量, Ac.Ac_Remark as 备注 "
        sql = sql & "  From [" & iBook.Ac_Table & "]  As Ac "
        sql = sql & Join("Ac", iBook.Bu.Lot_Table, "LotID")
        sql = sql & Join("Ac", "Ac_Title", "Ac_Title_ID")
        sql = sql & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql = sql & " And Des_ID = " & CF_ID & " And Ac.PS_ID=" & PS_ID & vbCrLf
        sql = sql & " And Ac_Title.Ac_Title_ID In (807,808,840,841,842,843) "

        Return DataControl.DC.GetTable(sql, True)
    End Function

    ''' <summary>
    ''' Lists 825 postings. The customer test uses the lot's Des_ID, while 发生方 shows the posting's
    ''' own entity name, so the two may differ.
    ''' </summary>
    Public Function GetDetail_OtherOut(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim sql As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,Ac_Entity_Name As 发生方,Ac_Title.Ac_Title As 科目,"
        sql = sql & " Ac_Quantity As 数量, Ac_Remark As 备注 "
        sql = sql & "  From [" & iBook.Ac_Table & "] "
        sql = sql & Join(iBook.Ac_Table, iBook.Bu.Lot_Table, "LotID")
        sql = sql & Join(iBook.Ac_Table, "Ac_Title", "Ac_Title_ID")
        sql = sql & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql = sql & " And Des_ID = " & CF_ID & " And " & iBook.Ac_Table & ".PS_ID=" & PS_ID & vbCrLf
        sql = sql & " And Ac_Title.Ac_Title_ID In (825) "

        Return DataControl.DC.GetTable(sql, True)
    End Function

    '在库存数
    Public Function GetDetail_Inv_M(CF_ID As Integer, PS_ID As Integer) As DataTable
        ' Starts from the on-hand lot table and then appends in-transit rows to it, so the result
        ' keeps the schema returned by GetDetail_Inv.
        Dim dtL As DataTable = GetDetail_Inv(CF_ID, PS_ID)
        Dim dtL_onway As DataTable = GetDetail_Inv_Onway(CF_ID, PS_ID)
        ' Each in-transit row is copied into a new row of dtL. Every column named on the left must
        ' exist in dtL or the DataRow indexer throws. Columns that are not assigned stay DBNull.
        For i As Integer = 0 To dtL_onway.Rows.Count - 1
            Dim row As DataRow = dtL_onway.Rows(i)
            Dim rowNew As DataRow = dtL.NewRow
            rowNew("事业部") = row("事业部")
            rowNew("客户") = row("客户")
            rowNew("入库日期") = row("发货日期")
            rowNew("原批次数量") = row("发货数")
            rowNew("剩余数量") = row("在途数量")
            ' 状态 gets fixed text instead of a LotStatus lookup. That value is the only way to tell
            ' in-transit rows from stock rows.
            rowNew("状态") = "在途"
            rowNew("描述") = row("跟踪号")

            dtL.Rows.Add(rowNew)

        Next
        Return dtL
    End Function

    ''' <summary>
    ''' Gives each lot's balance at the period end by summing Ac_IO*Ac_Quantity over all postings
    ''' before Get_ED(), with no start date. It keeps only lots whose Des_ID is CF_ID.
    ''' </summary>
    Public Function GetDetail_Inv(CF_ID As Integer, PS_ID As Integer) As DataTable
        Return DataControl.DC.GetTable("select " & Get_CF_CC(CF_ID) & _
                                       "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, " & _
                                       "LotStatus.LotStatus As 状态,L.LotDescription As 描述 " & _
                                       "from  (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty" & _
                                       " From [" & iBook.Ac_Table & "] " & _
                                       " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ") " & _
                                       " And Ac_Date< '" & Get_ED() & "' And PS_ID= " & PS_ID & _
                                       " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                                       " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                                       " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                                       " Where L.Des_ID=" & CF_ID, True)
    End Function

    ''' <summary>
    ''' Same balance calculation limited to statuses 101 and 106. It returns only the date and the
    ''' two quantities, so the LotStatus join affects which rows appear but adds no column.
    ''' </summary>
    Public Function GetDetail_Inv_Good(CF_ID As Integer, PS_ID As Integer) As DataTable
        Return DataControl.DC.GetTable("select" & Get_CF_CC(CF_ID) & _
                                       "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量 " & _
                                       " from  (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty" & _
                                       " From [" & iBook.Ac_Table & "] " & _
                                       " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & ") " & _
                                       " And Ac_Date< '" & Get_ED() & "' And PS_ID= " & PS_ID & _
                                       " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                                       " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                                       " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                                       " Where L.Des_ID=" & CF_ID, True)
    End Function
    ''' <summary>
    ''' Same balance calculation limited to statuses 107 and 102, with the status and description
    ''' columns kept.
    ''' </summary>
    Public Function GetDetail_Inv_NotGood(CF_ID As Integer, PS_ID As Integer) As DataTable
        Return DataControl.DC.GetTable("select " & Get_CF_CC(CF_ID) & _
                                       "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, " & _
                                       "LotStatus.LotStatus As 状态,L.LotDescription As 描述 " & _
                                       "from  (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty" & _
                                       " From [" & iBook.Ac_Table & "] " & _
                                       " Where (Status_ID=" & 107 & " Or Status_ID=" & 102 & ") " & _
                                       " And Ac_Date< '" & Get_ED() & "' And PS_ID= " & PS_ID & _
                                       " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                                       " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                                       " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                                       " Where L.Des_ID=" & CF_ID, True)
    End Function

    '明细查询：未开票数明细
    Public Function GetDetail_NotInvoicedLM(CF_ID As Integer, PS_ID As Integer) As DataTable
        ' The first day of the report month (Ye, Mo) goes through GetLM_Ye/GetLM_Mo. The resulting
        ' year and month pair becomes the cut-off month for the uninvoiced query.
        Dim Y_LM As Integer = GetLM_Ye(New Date(Ye, Mo, 1))
        Dim M_LM As Integer = GetLM_Mo(New Date(Ye, Mo, 1))
        Return DataControl.DC.GetTable(SQL_Not_Invoiced_Qty_Detail_LM(Y_LM, M_LM, CF_ID, PS_ID), True)
    End Function

    '明细查询：未开票数明细
    Public Function GetDetail_NotInvoicedLY(CF_ID As Integer, PS_ID As Integer) As DataTable
        ' Uses December of the year before Ye as the cut-off, so the list shows sale values still
        ' uninvoiced at that year end.
        Return DataControl.DC.GetTable(SQL_Not_Invoiced_Qty_Detail(Ye - 1, 12, CF_ID, PS_ID), True)
    End Function

    ''' <summary>
    ''' Returns, without running it, the SQL for sale values dated before the end of month (Y, M)
    ''' whose signed quantity is not fully covered by invoice lines dated before that end. It adds
    ''' invoice numbers and quantities from the month given by GetNM_Ye/GetNM_Mo.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Qty_Detail_LM(Y As Integer, M As Integer, CF_ID As Integer, PS_ID As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        ' Bounds of the month after (Y, M). Only the 本月开票 columns use them; the cumulative balance
        ' uses ED.
        Dim Y_NM As Integer = DataControl.DC.GetNM_Ye(Y, M)
        Dim M_NM As Integer = DataControl.DC.GetNM_Mo(Y, M)
        Dim SD_NM As Date = Get_SD(Y_NM, M_NM)
        Dim ED_NM As Date = Get_ED(Y_NM, M_NM)

        ' Invoice lines for this customer and PS_ID dated inside that following month. Invoices
        ' with CI_Type 4 are left out of this list only.
        Dim subSQL As String = "Select "
        subSQL = subSQL & " Cu_Invoice.CI_No, SV_CII.SV_ID, SV_CII.Qty "
        subSQL = subSQL & " From Cu_Invoice "
        subSQL = subSQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        subSQL = subSQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        subSQL = subSQL & " Where "
        subSQL = subSQL & " Cu_Invoice.CI_Date> = '" & SD_NM & "' And Cu_Invoice.CI_Date< '" & ED_NM & "' "
        subSQL = subSQL & " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID

        subSQL = subSQL & " And Not Cu_Invoice.CI_Type=4 "

        ' Collapses the invoice lines to one row per SV_ID, summing Qty and joining CI_No values
        ' with FOR XML PATH. stuff then removes the leading comma, so ",A,B" becomes "A,B". subSQL
        ' is inlined twice because the inner list is correlated on SV_ID.
        Dim subSQL_Q As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        subSQL_Q = subSQL_Q & "stuff((Select ',' + CI_No From (" & subSQL & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & subSQL & ") As a "
        subSQL_Q = subSQL_Q & " Group By a.SV_ID "

        ' Cumulative invoiced quantity per sale value. It counts invoices of any type dated before
        ' ED, on sale values of this book dated before ED.
        Dim subSQL_IV As String = " Select "
        subSQL_IV = subSQL_IV & " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        subSQL_IV = subSQL_IV & " From Sale_Value "
        subSQL_IV = subSQL_IV & " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        subSQL_IV = subSQL_IV & " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        subSQL_IV = subSQL_IV & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        subSQL_IV = subSQL_IV & " Where Sale_Value.Ac_Book_ID=" & iBook.id
        subSQL_IV = subSQL_IV & " And Sale_Value.S_Date <'" & ED & "' "
        subSQL_IV = subSQL_IV & " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID

        subSQL_IV = subSQL_IV & " And CU_Invoice.CI_Date <'" & ED & "' "
        subSQL_IV = subSQL_IV & " Group By Sale_Value.SV_ID "

        Dim sql As String = "Select " & Get_CF_CC(CF_ID) & ""
        sql = sql & " S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数, "
        sql = sql & " n.CI_No As 本月开票号, n.Qty As 本月开票数 "
        sql = sql & " From Sale_Value "
        sql = sql & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        ' Left joins keep sale values with no invoice. Their Invoiced_Qty is null, Isnull turns it
        ' into 0, and the whole signed quantity shows as uninvoiced, with empty 本月 columns.
        sql = sql & " Left Join (" & subSQL_IV & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        sql = sql & " Left Join (" & subSQL_Q & ") As n On Sale_Value.SV_ID=n.SV_ID "
        sql = sql & " Where Sale_Value.Ac_Book_ID=" & iBook.id
        ' t_sale_value.SQL_No_NotNormal_Title adds a condition on the Sale_Value rows.
        ' SQL_Not_Invoiced_Qty_Detail does not apply it, so the two lists can differ for the same
        ' month.
        sql = sql & " And " & t_sale_value.SQL_No_NotNormal_Title("Sale_Value")
        sql = sql & " And S_Date <'" & ED & "' "
        sql = sql & " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID

        ' Hides fully invoiced values. With Ac_IO 1, S_Qty 100 and 60 invoiced the row shows 40;
        ' with 100 invoiced it is dropped.
        sql = sql & " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Return sql
    End Function


    '未开票数明细【Y,M】当月累计未开票统计表
    '本期开票数计入【Y,M】
    Private Function SQL_Not_Invoiced_Qty_Detail(Y As Integer, M As Integer, CF_ID As Integer, PS_ID As Integer) As String
        ' Same cumulative uninvoiced balance before the end of (Y, M). Here the invoice column
        ' lists every invoice linked to each open sale value, each number followed by its date.
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        Dim subSQL_IV As String = " Select "
        subSQL_IV = subSQL_IV & " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        subSQL_IV = subSQL_IV & " From Sale_Value "
        subSQL_IV = subSQL_IV & " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        subSQL_IV = subSQL_IV & " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        subSQL_IV = subSQL_IV & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        subSQL_IV = subSQL_IV & " Where Sale_Value.Ac_Book_ID=" & iBook.id
        subSQL_IV = subSQL_IV & " And Sale_Value.S_Date <'" & ED & "' "
        subSQL_IV = subSQL_IV & " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID

        subSQL_IV = subSQL_IV & " And CU_Invoice.CI_Date <'" & ED & "' "
        subSQL_IV = subSQL_IV & " Group By Sale_Value.SV_ID "

        ' The inner join with IVed keeps only sale values that are still open but already have at
        ' least one invoice line before ED. This set is used only to limit the invoice list below.
        Dim subSQL_SVL As String = "Select "
        subSQL_SVL = subSQL_SVL & " Sale_Value.SV_ID, S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目,"
        subSQL_SVL = subSQL_SVL & " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        subSQL_SVL = subSQL_SVL & " From Sale_Value "
        subSQL_SVL = subSQL_SVL & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        subSQL_SVL = subSQL_SVL & " Inner Join (" & subSQL_IV & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        subSQL_SVL = subSQL_SVL & " Where Sale_Value.Ac_Book_ID=" & iBook.id
        subSQL_SVL = subSQL_SVL & " And S_Date <'" & ED & "' "
        subSQL_SVL = subSQL_SVL & " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID

        subSQL_SVL = subSQL_SVL & " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        ' No date bound is placed on these invoices, so invoices dated after ED also appear in the
        ' 发票号 list, while 已开票数 counts only those before ED.
        Dim subSQL As String = "Select "
        subSQL = subSQL & " Cu_Invoice.CI_No,Cu_Invoice.CI_Date,  SV_CII.SV_ID, SV_CII.Qty "
        subSQL = subSQL & " From Cu_Invoice "
        subSQL = subSQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        subSQL = subSQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        subSQL = subSQL & " Inner Join (" & subSQL_SVL & ") As sl on sl.SV_ID=SV_CII.SV_ID "

        subSQL = subSQL & " Where "
        subSQL = subSQL & "  Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID

        subSQL = subSQL & " And Not Cu_Invoice.CI_Type=4 "

        Dim subSQL_Q As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        ' Each entry is CI_No, a space and CI_Date in CONVERT style 111 (yyyy/mm/dd). Entries are
        ' joined by commas, and the first comma is removed by stuff.
        subSQL_Q = subSQL_Q & "stuff((Select ',' + CI_No+' '+ CONVERT(varchar(100), CI_Date,111) From (" & subSQL & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & subSQL & ") As a "
        subSQL_Q = subSQL_Q & " Group By a.SV_ID "


        Dim sql As String = "Select " & Get_CF_CC(CF_ID) & ""
        sql = sql & " Sale_Value.SV_ID, S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目,"
        sql = sql & " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, n.CI_No As 发票号, "
        sql = sql & " Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        sql = sql & " From Sale_Value "
        sql = sql & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        ' Left joins again keep sale values with no invoice at all. For them 已开票数 and 发票号 are null
        ' and 未开票数 equals the full signed quantity.
        sql = sql & " Left Join (" & subSQL_IV & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        sql = sql & " Left Join (" & subSQL_Q & ") As n on N.SV_ID=Sale_Value.SV_ID "
        sql = sql & " Where Sale_Value.Ac_Book_ID=" & iBook.id
        sql = sql & " And S_Date <'" & ED & "' "
        sql = sql & " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID

        ' Applies the same nonzero-balance rule as the subquery above, so the final rows and the
        ' rows that feed the invoice list agree on which values are still open.
        sql = sql & " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Return sql
    End Function


End Class
