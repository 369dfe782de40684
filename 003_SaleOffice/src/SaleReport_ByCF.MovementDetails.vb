Partial Public Class SaleReport_ByCF

#Region "In phieu sau giao hang (SoOnTrack)"

    ''' <summary>
    ''' Returns one SQL batch and does not return rows; it runs two lookup queries itself while
    ''' building the text. The batch fills four temp tables and ends with a select that lists each
    ''' delivery of customer CF_ID that still has a positive quantity of product PS_ID in transit at
    ''' the end of month (Y, M). Nothing in this file calls it; SQL_Detail_OnWay_Detail_V3 builds
    ''' the same output columns from its own temp tables.
    ''' </summary>
    Private Function ShowDetail_OnWay_Detail_V2(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String
        Dim SQL_onWay As String = ""

        Dim Books As DataTable
        ' Finds every ledger book, with its table name, that holds sheet lines of this customer on
        ' a delivery whose Done flag is 0 or NULL. Each book keeps its lines in its own table, so
        ' the quantity queries below need one branch per book.
        Books = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " _
                                             & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                             & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                                             & " Where ADS.CF_ID=" & CF_ID & " And Isnull(AD.Done,0)=0 ", True)

        ' SQL_OutDelivery is assigned only when at least one book is found, and it is read only in
        ' that same branch.
        Dim SQL_OutDelivery As String
        'cong so luong xuat o cac so khac
        If Books.Rows.Count > 0 Then
            Dim SQL_OutDeliveryOp As String = ""
            ' Each branch sums Ac_Quantity per delivery for this product, matching the book's rows
            ' to the delivery sheets by SID.
            For i As Integer = 0 To Books.Rows.Count - 1
                Dim AcTableX As String = Books.Rows(i).Item("Ac_Table")
                Dim SQLX As String = "Select AD.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " _
                                     & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                     & " Inner Join " & AcTableX & " As Ac On Ac.SID=ADS.SID " _
                                     & " Where ADS.CF_ID=" & CF_ID & " And Ac.PS_ID=" & PS_ID & " And Isnull(AD.Done,0)=0 " _
                                     & " Group By AD.Delivery_ID "
                ' The first branch starts the text and every later one is appended with Union All.
                ' Union All keeps two books' identical (Delivery_ID, quantity) rows, where Union
                ' would drop one and undercount.
                If i = 0 Then
                    SQL_OutDeliveryOp = SQLX
                Else
                    SQL_OutDeliveryOp = SQL_OutDeliveryOp & vbCrLf & " Union All " & vbCrLf & SQLX
                End If
            Next
            ' With several books, a delivery can come back once per book, so an outer Group By
            ' adds those rows together. For example, 40 in one book and 60 in another give one row
            ' of 100. With a single book the rows are already one per delivery.
            If Books.Rows.Count > 1 Then
                SQL_OutDeliveryOp = "Select Delivery_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SQL_OutDeliveryOp & ") As Books Group By Delivery_ID "
            End If
            ' Receipts come from the current book's table: rows with this customer as Ac_Entity
            ' and this product, linked through Delivery_ID to a delivery that is still open.
            SQL_OutDelivery = "Select AD.Delivery_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " _
                                     & " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID" _
                                     & " Where Ac.Ac_Entity=" & CF_ID & " And PS_ID=" & PS_ID & " And Isnull(AD.Done,0)=0 " _
                                     & " Group By AD.Delivery_ID "

            ' OnWayQty is the shipped quantity minus the received quantity for each open delivery.
            ' The left join keeps deliveries with no receipt yet, and Isnull counts their receipts
            ' as 0, so 100 shipped with 60 received gives 40.
            SQL_onWay = "Select Delivery_Out.Delivery_ID, Delivery_Out.Delivery_Qty,SoIn.In_Qty, Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) As OnWayQty " _
                        & " From (" & SQL_OutDeliveryOp & ") As Delivery_Out " _
                        & " Left Join (" & SQL_OutDelivery & ") As SOIn On Delivery_Out.Delivery_ID=SOIn.Delivery_ID "

            'Loc truong hop SL xuat = SL nhap
            SQL_onWay = "Select Delivery_Out.Delivery_ID, Delivery_Out.Delivery_Qty,SoIn.In_Qty, Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) As OnWayQty " _
                        & " From (" & SQL_OutDeliveryOp & ") As Delivery_Out " _
                        & " Left Join (" & SQL_OutDelivery & ") As SOIn On Delivery_Out.Delivery_ID=SOIn.Delivery_ID " _
                        & " Where Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) <>0 "
        Else
            ' Top 0 yields no rows but keeps the four column names, so the Select Into and the
            ' joins later in the batch still work when no book has an open delivery.
            SQL_onWay = "Select Top 0 0 As Delivery_ID,0 As Delivery_Qty, 0 As In_Qty, 0 As OnWayQty "
        End If

        ' DateStart is the first day of the month after (Y, M); M 12 rolls over to month 1 of Y+1.
        ' Every "after the period" filter below uses >= DateStart, and every "up to the period"
        ' filter uses < DateStart.
        Dim DateStart As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))


        'Tong so luong xuat tu dau cho den ky truoc
        Dim SQL_TTL_Out_LastMTH As String
        'cong so luong xuat o cac so khac
        Books = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " _
                                             & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                             & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                                             & " Where ADS.CF_ID=" & CF_ID & " And AD.Delivery_Date>='" & DateStart & "' ", True)
        ' This part collects the quantity shipped on deliveries dated on or after DateStart,
        ' whatever their Done flag. These are shipments made after the reported month, which the
        ' final formula takes back out.
        SQL_TTL_Out_LastMTH = ""
        If Books.Rows.Count > 0 Then
            Dim SqlMaster_TTL_Out_LastMTH As String = ""
            ' This loop builds the branches book by book and combines them in the same way as the
            ' open-delivery loop above, with Union All and then an outer sum when there is more
            ' than one book.
            For i As Integer = 0 To Books.Rows.Count - 1
                Dim AcTableX As String = Books.Rows(i).Item("Ac_Table")
                Dim SQLX As String = "Select AD.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " _
                                     & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                     & " Inner Join " & AcTableX & " As Ac On Ac.SID=ADS.SID " _
                                     & " Where ADS.CF_ID=" & CF_ID & " And Ac.PS_ID=" & PS_ID _
                                     & " And AD.Delivery_Date>='" & DateStart & "' " _
                                     & " Group By AD.Delivery_ID "
                If i = 0 Then
                    SqlMaster_TTL_Out_LastMTH = SQLX
                Else
                    SqlMaster_TTL_Out_LastMTH = SqlMaster_TTL_Out_LastMTH & vbCrLf & " Union All " & vbCrLf & SQLX
                End If
            Next
            If Books.Rows.Count > 1 Then
                SqlMaster_TTL_Out_LastMTH = "Select Delivery_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SqlMaster_TTL_Out_LastMTH & ") As Books Group By Delivery_ID "
            End If
            SQL_TTL_Out_LastMTH = SqlMaster_TTL_Out_LastMTH
        Else
            ' An empty result with matching columns, so the later Select Into still creates
            ' #temp_SAfterOut.
            SQL_TTL_Out_LastMTH = "Select Top 0 0 As Delivery_ID, 0 As Delivery_Qty "
        End If

        Dim SqlTTL_IN_LastMTH As String
        ' Sums receipts on or after DateStart in the current book, taking only title 801 rows that
        ' carry a delivery link (Delivery_ID > 0). These are goods received after the month, which
        ' were still in transit at its end.
        SqlTTL_IN_LastMTH = "Select Delivery_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " _
            & " Where Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID _
            & " And Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & DateStart & "' " _
            & " Group By Delivery_ID "


        Dim SqlDelivery As String
        ' Union merges the IDs from the three temp tables into one distinct list. The text reads
        ' those tables, so it can only run in the same batch after they are created.
        SqlDelivery = "Select Distinct Delivery_ID From #temp_SVNow As VNow " & vbCrLf _
                    & " Union Select Distinct Delivery_ID From #temp_SAfterIn As AI " & vbCrLf _
                    & " Union Select Distinct Delivery_ID From #temp_SAfterOut As SO "

        'Gộp Delivery_ID
        Dim SQL_temp As String = ""
        ' Select Into creates each table from its query. Only #tempDelivery is dropped beforehand
        ' when it already exists.
        SQL_temp = " Select * Into #temp_SVNow From (" & SQL_onWay & ") As VNow; "
        SQL_temp = SQL_temp & " Select * Into #temp_SAfterIn From (" & SqlTTL_IN_LastMTH & ") As SI; "
        SQL_temp = SQL_temp & " Select * Into #temp_SAfterOut From (" & SQL_TTL_Out_LastMTH & ") As SO; "
        SQL_temp = SQL_temp & " if object_id('tempdb..#tempDelivery') is not null "
        SQL_temp = SQL_temp & " drop table #tempDelivery ; "
        SQL_temp = SQL_temp & " Select * Into #tempDelivery From (" & SqlDelivery & ") As DS;  "

        Dim SQL_Final As String = SQL_temp
        ' This call runs the temp-table statements as well as the book lookup. The Select Into
        ' statements return no rows, so the table that comes back is the distinct list of books
        ' that hold sheet lines for any delivery in the merged list.
        Books = DataControl.DC.GetTable(SQL_temp _
                                            & "Select Distinct Ac_Book_ID From Account_Delivery_Sheet As ADS " _
                                            & " Inner Join (" & SqlDelivery & ") As D On ADS.Delivery_ID=D.Delivery_ID ", True)
        Dim SqlSoDetail As String = ""
        If Books.Rows.Count > 0 Then
            'Lấy số lượng xuất cho danh sách các Dsach SO đang mở theo PO cần tính
            For i As Integer = 0 To Books.Rows.Count - 1
                ' Each book ID is resolved through
                ' ERP.ERP_RALDATEC.RALDATEC.Ac_Books.Get_Book_By_ID to find the table that holds
                ' its rows.
                Dim Ac_Book_ID As Integer = Books.Rows(i).Item("Ac_Book_ID")
                Dim Ac_Table As String = ERP.ERP_RALDATEC.RALDATEC.Ac_Books.Get_Book_By_ID(Ac_Book_ID).Ac_Table
                ' No date or Done filter is applied here, so the branch gives each delivery's
                ' whole shipped quantity for this customer and product. It becomes the 发货数 column.
                Dim SQLX As String = "Select DS.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #tempDelivery As DS" _
                                     & "  Inner Join Account_Delivery_Sheet As ADS On DS.Delivery_ID=ADS.Delivery_ID" _
                                     & "  Inner Join " & Ac_Table & " As Ac On Ac.SID=ADS.SID" _
                                     & "  Where ADS.CF_ID=" & CF_ID _
                                     & " And Ac.PS_ID=" & PS_ID _
                                     & "  Group By DS.Delivery_ID "

                If i = 0 Then
                    SqlSoDetail = SQLX
                Else
                    ' These branches are joined with Union All for the same reason as above:
                    ' identical rows from different books must all be counted.
                    SqlSoDetail = SqlSoDetail & " Union All " & SQLX
                End If
            Next
            If Books.Rows.Count > 1 Then
                SqlSoDetail = "Select Delivery_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SqlSoDetail & ") As Books Group By Delivery_ID "
            End If
        Else
            ' Empty fallback with the Delivery_ID and Delivery_Qty columns that the final left
            ' join reads.
            SqlSoDetail = " Select Top 0 0 As Delivery_ID, 0 As Delivery_Qty "
        End If
        Dim SqlDeliveryInDetail As String
        ' Receipts dated before DateStart, matched to the merged delivery list by Delivery_ID.
        ' This is the 入库数 column, the quantity received up to the end of the month.
        SqlDeliveryInDetail = "Select Ds.Delivery_ID, Sum(Ac_Quantity) As InQty From " & iBook.Ac_Table & " As Ac" _
                                & "  Inner Join #tempDelivery As DS on Ac.Delivery_ID=Ds.Delivery_ID" _
                                & "  Where AC.Ac_Date<" & "'" & DateStart & "'" _
                                & " And PS_ID=" & PS_ID _
                                & " Group by Ds.Delivery_ID "

        ' The returned text starts with the same temp-table statements, so it creates its own temp
        ' tables when executed as a single batch.
        SQL_Final = SQL_temp
        ' 在途数量 is the in-transit quantity now, plus what was received after the month, minus what
        ' was shipped after it. For example, a delivery shipped in the month with 100 units, 30
        ' received in the month and 20 received later, gives 50 + 20 − 0 = 70. A delivery of 100
        ' shipped after the month with nothing received gives 100 + 0 − 100 = 0, and the > 0
        ' filter drops it.
        SQL_Final = SQL_Final _
                      & "Select Ad.Delivery_ID, Account_Delivery.Delivery_Date As 发货日期, Account_Delivery.TrackNo As 跟踪号, Ori_Delivery.Delivery_Qty As 发货数, Ori_In.InQty As 入库数, " _
                              & " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As 在途数量 " _
                              & " From #tempDelivery As AD" _
                              & "  Inner Join Account_Delivery On AD.Delivery_ID=Account_Delivery.Delivery_ID" _
                              & "  Left Join #temp_SVNow As VNow On VNow.Delivery_ID=AD.Delivery_ID" _
                              & "  Left Join #temp_SAfterIn As AI On AD.Delivery_ID=AI.Delivery_ID" _
                              & "  Left Join #temp_SAfterOut As SO On AD.Delivery_ID=SO.Delivery_ID " _
                              & "  Left Join (" & SqlSoDetail & ") As Ori_Delivery On Ori_Delivery.Delivery_ID=AD.Delivery_ID" _
                              & "  Left Join (" & SqlDeliveryInDetail & ") As Ori_In On Ori_In.Delivery_ID=AD.Delivery_ID" _
                     & "  Where Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) > 0 " _
                              & " Order By Account_Delivery.Delivery_Date"

        Return SQL_Final
    End Function

    ''' <summary>
    ''' Returns one SQL batch for the deliveries of customer CF_ID that still have product PS_ID in
    ''' transit at the end of month (Y, M). Only delivery sheets with title 657 or 658 in the
    ''' current business unit count. The batch fills #CF_PS_Delivery, #tempRaldatec_Ac and
    ''' #tempSo_Ac before the final select, so it must run as one batch. While building, it runs
    ''' only the query that finds the books.
    ''' </summary>
    Public Function SQL_Detail_OnWay_Detail_V3(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String
        Dim DateStart As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))

        'Lay ma Delivery
        Dim Sql_CF_Delivery As String
        ' Candidate set 1 is the open deliveries (Done 0 or NULL) of this customer in the current
        ' business unit whose sheets carry title 657 or 658.
        Dim Sql_CF_Delivery_1 As String = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID From Account_Delivery As AD " _
                                        & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                        & " Where ADS.CF_ID=" & CF_ID & " And Isnull(AD.Done,0)=0 " _
                                        & " And ADS.Ac_Title_ID In (657,658) " _
                                        & " And AD.Bu_ID=" & iBu.ID

        ' Candidate set 2 is deliveries that received this product from this customer on or after
        ' DateStart (title 801 in the current book). It keeps them even if they are already done,
        ' because they were still in transit at the end of the month. Ac_Book_ID comes from every
        ' sheet of the delivery, with no customer or title filter.
        Dim Sql_CF_Delivery_2 As String = "Select Distinct Ac.Delivery_ID,ADS.Ac_Book_ID From " & iBook.Ac_Table & " As AC" _
                                            & "  Inner Join Account_Delivery_Sheet As ADS On AC.Delivery_ID=ADS.Delivery_ID" _
                                            & "  Where Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID _
                                            & " And Ac.Ac_Title_ID=801 And Isnull(Ac.Delivery_ID,0) > 0 And AC.Ac_Date>='" & DateStart & "' "

        ' Candidate set 3 is deliveries dated on or after DateStart, whatever their Done flag.
        ' Their shipped quantity is subtracted again in the final formula.
        Dim Sql_CF_Delivery_3 As String = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID From Account_Delivery As AD " _
                                        & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                        & " Where ADS.CF_ID=" & CF_ID _
                                        & " And AD.Delivery_Date>='" & DateStart & "'" _
                                        & " And ADS.Ac_Title_ID In (657,658) " _
                                        & " And AD.Bu_ID=" & iBu.ID

        ' Union removes repeated (Delivery_ID, Ac_Book_ID) pairs, so a delivery found by several
        ' sets is listed once per book.
        Sql_CF_Delivery = Sql_CF_Delivery_1 & " Union " & vbCrLf _
                          & Sql_CF_Delivery_2 & " Union " & vbCrLf _
                          & Sql_CF_Delivery_3
        'Tim loai so
        Dim ListBook As List(Of Object) = DataControl.DC.Get_Distinct_IDs(DataControl.DC.GetTable(Sql_CF_Delivery, True), "Ac_Book_ID")
        'Lay toan bo Delivery_ID

        Dim Sql_CF_PS_Delivery_Data As String = "Select Dx.Delivery_ID,Isnull(AD.Done,0) As Done," _
                                                & " AD.Delivery_Date, ADS.SID, AD.TrackNo" _
                                                & " Into #CF_PS_Delivery" _
                                                & " From (" & Sql_CF_Delivery & ") As Dx" _
                                                & "  Inner Join Account_Delivery As AD On Dx.Delivery_ID=AD.Delivery_ID" _
                                                & "  Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID" _
                                                & "  Where ADS.CF_ID=" & CF_ID _
                                                & " And ADS.Ac_Title_ID In (657,658) " _
                                                & " And AD.Bu_ID=" & iBu.ID & "; " & vbCrLf
        'Ket hop them so luong nhap theo ms V3

        Dim Sql_tempRaldatec_Ac As String = ""
        ' The table is dropped and recreated on every run. An explicit Create Table fixes the
        ' column types, so the inserts from several book tables land in the same columns.
        Sql_tempRaldatec_Ac = Sql_tempRaldatec_Ac & " if object_id('tempdb..#tempRaldatec_Ac') is not null "
        Sql_tempRaldatec_Ac = Sql_tempRaldatec_Ac & " drop table #tempRaldatec_Ac ; "
        ' Quantities are stored as decimal(19,2), so any value with more than two decimals is
        ' rounded to two when it is inserted.
        Sql_tempRaldatec_Ac = Sql_tempRaldatec_Ac & " Create Table #tempRaldatec_Ac (Ac_Date datetime, Delivery_ID bigint, SID  bigint, Ac_Quantity decimal(19,2)); "

        ' Each book found above adds its rows for this product, matched on both SID and
        ' Delivery_ID. If no book is found, #tempRaldatec_Ac stays empty and every shipped
        ' quantity in the report is NULL.
        If ListBook.Count > 0 Then
            For i As Integer = 0 To ListBook.Count - 1
                ' List items are typed as Object, so the ID is converted to Long here and narrowed
                ' to Integer for iBu.Get_Ac_Book_ByID.
                Dim Ac_Book_ID As Long = ListBook(i)
                Dim Ac As String = iBu.Get_Ac_Book_ByID(CInt(Ac_Book_ID)).Ac_Table
                Sql_tempRaldatec_Ac = Sql_tempRaldatec_Ac _
                                       & "Insert Into #tempRaldatec_Ac (Ac_Date,Delivery_ID,SID,Ac_Quantity) " _
                                       & " Select Ac_Date,D.Delivery_ID,D.SID,Ac_Quantity From " & Ac & " As Ac" _
                                       & "  Inner Join #CF_PS_Delivery AS D On D.SID=Ac.SID And D.Delivery_ID=Ac.Delivery_ID" _
                                       & "  Where Ac.PS_ID=" & PS_ID & " ; "
            Next
        End If

        ' #tempSo_Ac holds the current book's rows for this customer and product on any candidate
        ' delivery, with no title filter. It is the source of every received quantity below.
        Dim Sql_tempSo_Ac As String = ""
        ''Them cac Delivery chua duoc khai bao So hoac cac Delivery khai bao sai so
        Sql_tempSo_Ac = "Select Ac_Date,AD.Delivery_ID,Ac_Quantity Into #tempSo_Ac" _
                                & " From " & iBook.Ac_Table & " As Ac" _
                                & "  Inner Join (Select Distinct Delivery_ID From #CF_PS_Delivery) As AD On Ac.Delivery_ID=AD.Delivery_ID" _
                                & "  Where PS_ID=" & PS_ID _
                                & " And Ac_Entity=" & CF_ID & "; "
        Dim SqlSoDetail As String = ""

        Dim SqlDeliveryOutDetail As String = ""
        ' This sums the shipped quantity of open deliveries only. The Done = 0 test works because
        ' the Done column in #CF_PS_Delivery already has NULL replaced by 0.
        SqlDeliveryOutDetail = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty" _
                             & " From #CF_PS_Delivery As D" _
                             & "  Inner Join #tempRaldatec_Ac As Ac On Ac.SID=D.SID" _
                             & "  Where D.Done = 0 " _
                             & " Group By D.Delivery_ID "
        Dim SqlDeliveryInDetail As String
        ' #CF_PS_Delivery has one row per sheet line, so the Distinct subquery leaves one row per
        ' delivery. Without it, a delivery with three sheet lines would count each receipt three
        ' times.
        SqlDeliveryInDetail = "Select D.Delivery_ID, Sum(Ac_Quantity) As In_Qty" _
                      & " From #tempSo_Ac As AC" _
                      & "  Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID" _
                      & "  Where D.Done = 0 " _
                      & " Group By D.Delivery_ID "

        'Nếu có SO thì lọc ra Deliveryn
        SqlSoDetail = "Select Delivery_Out.Delivery_ID, Delivery_Out.Delivery_Qty,SoIn.In_Qty, Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) As OnWayQty " _
                    & " From (" & SqlDeliveryOutDetail & ") As Delivery_Out " _
                    & " Left Join (" & SqlDeliveryInDetail & ") As SOIn On Delivery_Out.Delivery_ID=SOIn.Delivery_ID " _
                    & " Where Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) <>0 "

        'Tong so luong xuat tu dau cho den ky truoc
        Dim SqlDeliveryOutDetail_LastMTH As String = ""
        ' This sums the shipped quantity of deliveries dated on or after DateStart, whatever their
        ' Done flag, and the final formula subtracts it.
        SqlDeliveryOutDetail_LastMTH = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty" _
                             & " From #CF_PS_Delivery As D" _
                             & "  Inner Join #tempRaldatec_Ac As Ac On Ac.SID=D.SID" _
                             & "  Where D.Delivery_Date>='" & DateStart & "' " _
                             & " Group By D.Delivery_ID "
        Dim SqlDeliveryInDetail_LastMTH As String = ""
        ' This sums receipts dated on or after DateStart, and the final formula adds them back.
        ' Both the date and the Delivery_ID come from the book row.
        SqlDeliveryInDetail_LastMTH = "Select Ac.Delivery_ID, Sum(Ac_Quantity) As In_Qty" _
                      & " From #tempSo_Ac As AC" _
                      & "  Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID" _
                      & "  Where AC.Ac_Date>='" & DateStart & "' " _
                      & " Group By Ac.Delivery_ID "

        'Tong so luong xuat tu dau cho hien tai
        Dim SqlDeliveryOutDetail_All As String = ""
        ' There is no date or Done filter here, so 发货数 is each delivery's whole shipped quantity.
        SqlDeliveryOutDetail_All = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty" _
                             & " From #CF_PS_Delivery As D" _
                             & "  Inner Join #tempRaldatec_Ac As Ac On Ac.SID=D.SID" _
                             & "  Group By D.Delivery_ID "
        'Tong sl nhap cho den ky truoc
        Dim SqlTTL_IN_LastMTH As String
        ' These are receipts dated before DateStart, so 入库数 is what had arrived by the end of the
        ' month.
        SqlTTL_IN_LastMTH = "Select D.Delivery_ID, Sum(Ac_Quantity) As InQty" _
                        & " From #tempSo_Ac As Ac" _
                        & "  Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID" _
                        & "  Where AC.Ac_Date<" & "'" & DateStart & "'" _
                        & "  Group by D.Delivery_ID "

        ' The batch runs in order: fill #CF_PS_Delivery, then #tempRaldatec_Ac, then #tempSo_Ac,
        ' then the final select. The final select uses the same formula as V2: in transit now,
        ' plus received after the month, minus shipped after the month. For example, 100 shipped
        ' in the month, 30 received in the month and 20 received later give 50 + 20 − 0 = 70. Only
        ' rows above 0 are kept, ordered by delivery date.
        Return Sql_CF_PS_Delivery_Data _
                                    & vbCrLf & Sql_tempRaldatec_Ac & vbCrLf & Sql_tempSo_Ac & vbCrLf _
                                        & "Select " & Get_CF_CC(CF_ID) & "Ad.Delivery_ID, Delivery_Date As 发货日期, TrackNo As 跟踪号, Ori_Delivery.Delivery_Qty As 发货数, Ori_In.InQty As 入库数, " _
                                    & " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As 在途数量" _
                                    & "  From (Select Distinct Delivery_ID, Delivery_Date, TrackNo From #CF_PS_Delivery) As AD" _
                                    & "  Left Join (" & SqlSoDetail & ") As VNow On VNow.Delivery_ID=AD.Delivery_ID" _
                                    & "  Left Join (" & SqlDeliveryInDetail_LastMTH & ") As AI On AD.Delivery_ID=AI.Delivery_ID" _
                                    & "  Left Join (" & SqlDeliveryOutDetail_LastMTH & ") As SO On AD.Delivery_ID=SO.Delivery_ID " _
                                    & "  Left Join (" & SqlDeliveryOutDetail_All & ") As Ori_Delivery On Ori_Delivery.Delivery_ID=AD.Delivery_ID" _
                                    & "  Left Join (" & SqlTTL_IN_LastMTH & ") As Ori_In On Ori_In.Delivery_ID=AD.Delivery_ID" _
                                   & "  Where Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) > 0 " _
                                            & " Order By Delivery_Date"

    End Function

    ''' <summary>
    ''' The month comes from the control's Ye and Mo. GetDetail_Inv_M adds these rows to the lot
    ''' stock list.
    ''' </summary>
    Public Function GetDetail_Inv_Onway(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As System.Data.DataTable
        Dim SqlDetail As String = SQL_Detail_OnWay_Detail_V3(Ye, Mo, CF_ID, PS_ID)
        Dim _DT As DataTable
        _DT = DataControl.DC.GetTable(SqlDetail, True)
        Return _DT
    End Function
#End Region

#Region "Cac ham hien thi chi tiet SX,Retail,LostOut"
    ''' <summary>
    ''' Every ShowDetail_* method here follows the same steps: fetch the table, rebind dgvRDetail,
    ''' then format the quantity column.
    ''' </summary>
    Public Sub ShowDetail_LocalOut(CF_ID As Integer, PS_ID As Integer)
        Dim _DT As DataTable = GetDetail_LocalOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = _DT
        ' The format adds thousands separators and at most two decimals, and shows a zero quantity
        ' as 0.
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Lists this customer's title 657 and 658 quantities in the report period from every book of
    ''' the Local_Transfering type. The book list is filtered by the same Get_SD and Get_ED bounds
    ''' as the rows.
    ''' </summary>
    Public Function GetDetail_LocalOut(CF_ID As Integer, PS_ID As Integer) As DataTable

        'Chuyen noi bo
        Dim Books As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Local_Transfering, Get_SD(), Get_ED())
        ' When there is no such book, the method returns Nothing, and the caller binds Nothing to
        ' the grid, which leaves it empty.
        If Books.Count = 0 Then
            Return Nothing
        End If
        Dim SQL_Local_Transfering As String = ""
        For i As Integer = 0 To Books.Count - 1
            Dim Book As ERP.Ac_Book = Books.Item(i)
            Dim SQL As String
            ' The period is half-open: Ac_Date >= Get_SD() and < Get_ED(), so a row dated exactly
            ' at the end bound falls into the next period.
            SQL = " Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期, Ac_Quantity As 数量 " _
                    & " From " & Book.Ac_Table & " As Ac " _
                    & " Where Ac_Title_ID In (" & 658 & "," & 657 & ") " _
                    & " And Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "'" _
                    & " And Ac_Entity=" & CF_ID & " And PS_ID=" & PS_ID

            ' The per-book selects are joined with Union All, so identical rows from different
            ' books all appear.
            If i = 0 Then
                SQL_Local_Transfering = SQL
            Else
                SQL_Local_Transfering = SQL_Local_Transfering & " Union All " & SQL
            End If
        Next

        Return DataControl.DC.GetTable(SQL_Local_Transfering, True)

    End Function

    Public Sub ShowDetail_GoodIn(CF_ID As Integer, PS_ID As Integer)
        Dim _DT As DataTable = GetDetail_GoodIn(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = _DT
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Incoming goods titles for this customer and product in the period, with the quantity signed
    ''' by Ac_IO. A reversing entry with Ac_IO −1 therefore shows as a negative quantity.
    ''' </summary>
    Public Function GetDetail_GoodIn(CF_ID As Integer, PS_ID As Integer) As DataTable
        'Chuyen noi bo
        Dim SQL_Local_Transfering As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
        ' The title name comes from the database function dbo.Get_Title and not from a join.
        SQL_Local_Transfering = SQL_Local_Transfering & " dbo.Get_Title(Ac_Title_ID) As 科目, Ac_IO*Ac_Quantity As 数量 "
        SQL_Local_Transfering = SQL_Local_Transfering & "  From [" & iBook.Ac_Table & "] "
        SQL_Local_Transfering = SQL_Local_Transfering & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SQL_Local_Transfering = SQL_Local_Transfering & " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        SQL_Local_Transfering = SQL_Local_Transfering & " And Ac_Title_ID In (800,801,804,807,808,809,840,841,843) "
        Return DataControl.DC.GetTable(SQL_Local_Transfering, True)
    End Function

    Public Sub ShowDetail_NotGoodIn(CF_ID As Integer, PS_ID As Integer)
        Dim _DT As DataTable = GetDetail_NotGoodIn(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = _DT
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Lists title 820 rows for this customer and product in the period, with the quantity
    ''' unsigned.
    ''' </summary>
    Public Function GetDetail_NotGoodIn(CF_ID As Integer, PS_ID As Integer) As DataTable
        'Chuyen noi bo
        Dim SQL_Local_Transfering As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
        SQL_Local_Transfering = SQL_Local_Transfering & " Ac_Quantity As 数量 "
        SQL_Local_Transfering = SQL_Local_Transfering & "  From [" & iBook.Ac_Table & "] "
        SQL_Local_Transfering = SQL_Local_Transfering & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SQL_Local_Transfering = SQL_Local_Transfering & " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        SQL_Local_Transfering = SQL_Local_Transfering & " And Ac_Title_ID In (820) "
        Return DataControl.DC.GetTable(SQL_Local_Transfering, True)
    End Function

    Public Sub ShowDetail_GoodOut(CF_ID As Integer, PS_ID As Integer)
        Dim _DT As DataTable = GetDetail_GoodOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = _DT
        ' The 生产基地 column is hidden when it has no values.
        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Outgoing titles 802, 805 and 821. The quantity is negated with Ac_IO, so an outflow row with
    ''' Ac_IO −1 and quantity 5 shows 5.
    ''' </summary>
    Public Function GetDetail_GoodOut(CF_ID As Integer, PS_ID As Integer) As DataTable
        'Chuyen noi bo
        Dim SQL_Local_Transfering As String = "Select " & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        SQL_Local_Transfering = SQL_Local_Transfering & "AcLotNo As 批次, -Ac.Ac_IO*Ac_Quantity As 数量 "
        SQL_Local_Transfering = SQL_Local_Transfering & "  From [" & iBook.Ac_Table & "] As Ac "
        ' DC.Join is given the alias Ac, which matches the From clause, and the title name is read
        ' from the joined Ac_Title table.
        SQL_Local_Transfering = SQL_Local_Transfering & DataControl.DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
        SQL_Local_Transfering = SQL_Local_Transfering & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SQL_Local_Transfering = SQL_Local_Transfering & " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        SQL_Local_Transfering = SQL_Local_Transfering & " And Ac.Ac_Title_ID In (802,805,821) "
        Return DataControl.DC.GetTable(SQL_Local_Transfering, True)
    End Function

    Public Sub ShowDetail_BackOut(CF_ID As Integer, PS_ID As Integer)
        Dim _DT As DataTable = GetDetail_BackOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = _DT
        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Title 811 rows. There is no alias here, so the join and the filters name the book table
    ''' directly. The quantity is shown unsigned.
    ''' </summary>
    Public Function GetDetail_BackOut(CF_ID As Integer, PS_ID As Integer) As DataTable
        'Chuyen noi bo
        Dim SQL_Local_Transfering As String
        SQL_Local_Transfering = "Select " & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        SQL_Local_Transfering = SQL_Local_Transfering & " Ac_Quantity As 数量 "
        SQL_Local_Transfering = SQL_Local_Transfering & "  From [" & iBook.Ac_Table & "] "
        SQL_Local_Transfering = SQL_Local_Transfering & DataControl.DC.Join(iBook.Ac_Table, "Ac_Title", "Ac_Title_ID")
        SQL_Local_Transfering = SQL_Local_Transfering & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SQL_Local_Transfering = SQL_Local_Transfering & " And " & iBook.Ac_Table & ".Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        SQL_Local_Transfering = SQL_Local_Transfering & " And " & iBook.Ac_Table & ".Ac_Title_ID In (811) "
        Return DataControl.DC.GetTable(SQL_Local_Transfering, True)
    End Function

    Public Sub ShowDetail_GoodOut_BackOut(CF_ID As Integer, PS_ID As Integer)
        Dim _DT As DataTable = GetDetail_GoodOut_BackOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = _DT
        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Covers both the outgoing titles and title 811. Every row here is signed as −Ac_IO ×
    ''' quantity, so a title 811 row can show a different sign from the one in GetDetail_BackOut.
    ''' </summary>
    Public Function GetDetail_GoodOut_BackOut(CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim SQL_Local_Transfering As String
        SQL_Local_Transfering = "Select " & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        SQL_Local_Transfering = SQL_Local_Transfering & " -Ac.Ac_IO*Ac_Quantity As 数量 "
        SQL_Local_Transfering = SQL_Local_Transfering & "  From [" & iBook.Ac_Table & "] As Ac "
        SQL_Local_Transfering = SQL_Local_Transfering & DataControl.DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
        SQL_Local_Transfering = SQL_Local_Transfering & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SQL_Local_Transfering = SQL_Local_Transfering & " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        SQL_Local_Transfering = SQL_Local_Transfering & " And Ac.Ac_Title_ID In (802,805,811,821) "
        Return DataControl.DC.GetTable(SQL_Local_Transfering, True)
    End Function

    Public Sub ShowDetail_RetailOut(CF_ID As Integer, PS_ID As Integer)
        Dim _DT As DataTable = GetDetail_RetailOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = _DT
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Title 810 rows. The customer is matched through the lot's Des_ID rather than the row's
    ''' Ac_Entity, and the retail customer's name comes from Ac_Entity_Name.
    ''' </summary>
    Public Function GetDetail_RetailOut(CF_ID As Integer, PS_ID As Integer) As DataTable
        'Retail
        Dim SQL_Local_Transfering As String
        SQL_Local_Transfering = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,Ac.Ac_Entity_Name As 零售客户,"
        SQL_Local_Transfering = SQL_Local_Transfering & " Ac_Quantity As 数量 "
        SQL_Local_Transfering = SQL_Local_Transfering & "  From [" & iBook.Ac_Table & "] As Ac "
        ' An inner join to the business unit's lot table drops every row without a matching LotID.
        SQL_Local_Transfering = SQL_Local_Transfering & " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        SQL_Local_Transfering = SQL_Local_Transfering & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SQL_Local_Transfering = SQL_Local_Transfering & " And L.Des_ID = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        SQL_Local_Transfering = SQL_Local_Transfering & " And Ac_Title_ID In (810) "

        Return DataControl.DC.GetTable(SQL_Local_Transfering, True)


    End Function

    ''' <summary>
    ''' GetDetail_NGOut lists title 830 rows in the period, matched to the customer through the
    ''' lot's Des_ID.
    ''' </summary>
    Public Sub ShowDetail_NGOut(CF_ID As Integer, PS_ID As Integer)
        Dim _DT As DataTable = GetDetail_NGOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = _DT
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
#End Region


End Class
