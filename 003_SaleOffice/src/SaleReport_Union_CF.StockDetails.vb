' Builds SQL text for one CF_ID and PS_ID, runs it, and binds the result to the dgvRDetail grid
' for the report's drill-down views. Each ShowDetail_ method calls its GetDetail_ partner. Most
' partners look up the entity's book with ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID, keep rows in the
' half-open window Get_SD() to Get_ED(), and pick rows by a fixed set of Ac_Title_ID values. They
' return Nothing when no book is found. The in-transit view is built differently:
' ShowDetail_OnWay_Detail_V3 returns a multi-statement batch built on temp tables for the month in
' Ye and Mo. GetDetail_Inv_OnWay runs that batch directly, and GetDetail_Inv_M appends its rows to
' lot balances.
Partial Public Class SaleReport_Union_CF

#Region "Detail_V3"
    ''' <summary>
    ''' Returns SQL text, not data. Its statements create and fill the temp tables #CF_PS_Delivery,
    ''' #tempShb_Ac and #tempSo_Ac, and its final SELECT reads them, so the whole string must be run
    ''' as one batch. The result has one row per delivery still in transit at the end of month Y/M,
    ''' with columns 公司, 发货日期, 跟踪号, 发货数, 入库数 and 在途数量.
    ''' </summary>
    Private Function ShowDetail_OnWay_Detail_V3(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String
        ' D_ED is the first day of the following month. For M=12, DateAdd rolls over to January 1
        ' of Y+1, and every "on or after" filter below compares against this value.
        Dim D_ED As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))

        Dim SoAC As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        ' With no book for the entity, the query still runs but returns zero rows, so callers get
        ' an empty table instead of Nothing.
        If SoAC Is Nothing Then
            Return "Select Top 0 Bu_ID From Bu"
        End If

        Dim Dx_ByDelivery As String

        ' a1 finds deliveries for this entity and business unit that are not marked Done, limited
        ' to sheet lines with titles 657 or 658.
        Dim a1 = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID From Account_Delivery As AD " & _
            " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
            " Where ADS.CF_ID=" & CF_ID & " And Isnull(AD.Done,0)=0 " & _
            " And ADS.Ac_Title_ID In (657,658) " & _
            " And AD.Bu_ID=" & iBu.ID

        ' a2 finds deliveries that have title-801 entries in the entity's own book dated on or
        ' after D_ED. This pulls in deliveries that were open at month end but received later.
        Dim a2 = "Select Distinct Ac.Delivery_ID,ADS.Ac_Book_ID From " & SoAC.Ac_Table & " As AC " & _
            " Inner Join Account_Delivery_Sheet As ADS On AC.Delivery_ID=ADS.Delivery_ID " & _
            " Where Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID & " And Ac.Ac_Title_ID=801 And Isnull(Ac.Delivery_ID,0) > 0 And AC.Ac_Date>='" & D_ED & "' "

        ' a3 finds deliveries dated on or after D_ED. Their shipments are later subtracted back
        ' out, so they net to zero at month end.
        Dim a3 = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID From Account_Delivery As AD " & _
            " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
            " Where ADS.CF_ID=" & CF_ID & " And AD.Delivery_Date>='" & D_ED & "' " & _
            " And ADS.Ac_Title_ID In (657,658) " & _
            " And AD.Bu_ID=" & iBu.ID

        ' UNION, not UNION ALL, removes duplicate (Delivery_ID, Ac_Book_ID) pairs when a delivery
        ' matches more than one branch.
        Dx_ByDelivery = a1 & " Union " & vbCrLf & a2 & " Union " & vbCrLf & a3

        ' This query runs right away, in its own round trip, so the code knows which book tables
        ' hold the shipping entries for these deliveries.
        Dim dtACBook_List As List(Of Object) = DataControl.DC.Get_Distinct_IDs(DataControl.DC.GetTable(Dx_ByDelivery, True), "Ac_Book_ID")
        Dim sql As String
        ' Builds one row per delivery and sheet line (SID). The sheets are joined again with the
        ' same CF_ID and 657/658 filters, so deliveries found through a2 keep only this entity's
        ' lines. A NULL Done becomes 0.
        sql = "Select Company.Brief As 公司, Dx.Delivery_ID,Isnull(AD.Done,0) As Done, AD.Delivery_Date, ADS.SID, AD.TrackNo Into #CF_PS_Delivery " & _
                " From (Select Distinct Delivery_ID From (" & Dx_ByDelivery & ") As Dx0) As Dx " & _
                " Inner Join Account_Delivery As AD On Dx.Delivery_ID=AD.Delivery_ID " & _
                " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & _
                " Inner Join Company On AD.Company_ID=Company.Company_ID " & _
                " Where ADS.CF_ID=" & CF_ID & " And ADS.Ac_Title_ID In (657,658) " & _
                " And AD.Bu_ID=" & iBu.ID & "; " & vbCrLf

        ' The table is dropped first so the batch can run again on the same connection. It is
        ' always created, even with no book IDs, so later joins find an empty table rather than a
        ' missing one.
        Dim sql_Create_tempShb_Ac = ""
        sql_Create_tempShb_Ac &= " if object_id('tempdb..#tempShb_Ac') is not null "
        sql_Create_tempShb_Ac &= " drop table #tempShb_Ac ; "
        sql_Create_tempShb_Ac &= " Create Table #tempShb_Ac (Ac_Date datetime, Delivery_ID bigint, SID  bigint, Ac_Quantity decimal(19,2)); "
        If dtACBook_List.Count > 0 Then
            ' One INSERT per distinct book, each reading that book's table. Rows must match on
            ' both SID and Delivery_ID, and only PS_ID is filtered, with no date limit.
            For i = 0 To dtACBook_List.Count - 1
                Dim ACBook_ID As Long = dtACBook_List(i)
                Dim ShbAC_Table As String = iBu.Company.Ac_Books.Get_Book_By_ID(ACBook_ID).Ac_Table
                sql_Create_tempShb_Ac &= "Insert Into #tempShb_Ac (Ac_Date,Delivery_ID,SID,Ac_Quantity) " & _
                            " Select Ac_Date,D.Delivery_ID,D.SID,Ac_Quantity From " & ShbAC_Table & " As Ac " & _
                            " Inner Join #CF_PS_Delivery AS D On D.SID=Ac.SID And D.Delivery_ID=Ac.Delivery_ID " & _
                            " Where Ac.PS_ID=" & PS_ID & " ; "
            Next
        End If

        ' Collects every entry in the entity's own book, of any title or date, that belongs to one
        ' of the deliveries, filtered to this entity and PS_ID.
        Dim sql_Create_tempSo_Ac = ""
        sql_Create_tempSo_Ac = "Select Ac_Date,AD.Delivery_ID,Ac_Quantity Into #tempSo_Ac From " & SoAC.Ac_Table & " As Ac " & _
            " Inner Join (Select Distinct Delivery_ID From #CF_PS_Delivery) As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
            " Where PS_ID=" & PS_ID & " And Ac_Entity=" & CF_ID & "; "
        Dim dtVST As String = ""
        Dim Dx_SHBO As String = ""
        Dim dx_Sx As String = ""
        ' Shipped quantity per delivery, counting only deliveries with Done = 0.
        Dx_SHBO = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
                    " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " & _
                    " Where D.Done = 0 " & _
                    " Group By D.Delivery_ID "
        ' Quantity already booked into the entity's book per open delivery.
        dx_Sx = "Select D.Delivery_ID, Sum(Ac_Quantity) As In_Qty From #tempSo_Ac As AC " & _
                 " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
                 " Where D.Done = 0 " & _
                 " Group By D.Delivery_ID "
        ' Current in-transit amount per open delivery: shipped minus received, where a missing
        ' receipt counts as 0. Deliveries that net to exactly zero are dropped.
        dtVST = "Select Delivery_Out.Delivery_ID, Delivery_Out.Delivery_Qty,SoIn.In_Qty, Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) As OnWayQty " & _
                 " From (" & Dx_SHBO & ") As Delivery_Out " & _
                 " Left Join (" & dx_Sx & ") As SOIn On Delivery_Out.Delivery_ID=SOIn.Delivery_ID " & _
                 " Where Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) <>0 "

        Dim mSO = "", mSoIN = "", mSoIn1 = ""
        ' Quantity shipped on deliveries dated on or after D_ED. This is shipping that happened
        ' after month end.
        mSO = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
            " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " & _
            " Where D.Delivery_Date>='" & D_ED & "' " & _
            " Group By D.Delivery_ID "

        ' Quantity received on or after D_ED. This is receiving that happened after month end.
        mSoIN = "Select Ac.Delivery_ID, Sum(Ac_Quantity) As In_Qty From #tempSo_Ac As AC " & _
            " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
            " Where AC.Ac_Date>='" & D_ED & "' " & _
            " Group By Ac.Delivery_ID "

        ' Total shipped per delivery, regardless of Done or date. It is shown as 发货数.
        mSoIn1 = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
            " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " & _
            " Group By D.Delivery_ID "

        Dim OriSoIn As String
        ' Quantity received before D_ED. It is shown as 入库数.
        OriSoIn = "Select D.Delivery_ID, Sum(Ac_Quantity) As InQty From #tempSo_Ac As Ac " & _
            " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
            " Where AC.Ac_Date<'" & D_ED & "' " & _
            " Group by D.Delivery_ID "

        ' 在途数量 rolls today's open balance back to month end: current in-transit plus later
        ' receipts minus later shipments. Example: 100 shipped before D_ED, 30 received before it
        ' and 50 after gives VNow=20, AI=50, SO=0, so 70 was in transit. A delivery dated after
        ' D_ED with 40 shipped and nothing received gives 40+0-40=0 and is filtered out, as is any
        ' result that is negative.
        Dim sub_Sql As String = sql & vbCrLf & sql_Create_tempShb_Ac & vbCrLf & sql_Create_tempSo_Ac & vbCrLf & "Select Ad.Delivery_ID, AD.公司, Delivery_Date As 发货日期, TrackNo As 跟踪号, Ori_Delivery.Delivery_Qty As 发货数, Ori_In.InQty As 入库数, " & _
            " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As 在途数量 " & _
             " From (Select Distinct 公司,Delivery_ID, Delivery_Date, TrackNo From #CF_PS_Delivery) As AD " & _
             " Left Join (" & dtVST & ") As VNow On VNow.Delivery_ID=AD.Delivery_ID " & _
             " Left Join (" & mSoIN & ") As AI On AD.Delivery_ID=AI.Delivery_ID " & _
             " Left Join (" & mSO & ") As SO On AD.Delivery_ID=SO.Delivery_ID  " & _
             " Left Join (" & mSoIn1 & ") As Ori_Delivery On Ori_Delivery.Delivery_ID=AD.Delivery_ID " & _
            " Left Join (" & OriSoIn & ") As Ori_In On Ori_In.Delivery_ID=AD.Delivery_ID " & _
             " Where Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) > 0  Order By Delivery_Date"

        Return sub_Sql
    End Function
#End Region

    ''' <summary>
    ''' Setting DataSource to Nothing first drops the old binding, so the grid rebuilds its columns
    ''' for the new table.
    ''' </summary>
    Public Sub ShowDetail_LocalOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_LocalOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        ' Only the 数量 column gets the thousands-separated format with up to two decimals.
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Function GetDetail_LocalOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        ' Unlike the other getters, this one reads every SO-type book of the business unit for the
        ' report window, not just the entity's own book.
        Dim Ac_BookList As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.SO, Get_SD(), Get_ED())

        ' With no books there is no SQL to build, so Nothing is returned and the grid is bound to
        ' nothing.
        If Ac_BookList.Count = 0 Then
            Return Nothing
        End If

        Dim sql As String = ""
        For i = 0 To Ac_BookList.Count - 1
            Dim AcBook As ERP.Ac_Book = Ac_BookList.Item(i)
            ' Get_CF_CC(CF_ID) is pasted straight in front of "Ac_Date", so it must be empty or
            ' end with a comma. Each branch picks titles 657/658 for this entity and PS_ID inside
            ' the window.
            Dim eSQL As String = " Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期, Ac_Quantity As 数量 " & _
            " From " & AcBook.Ac_Table & " As Ac " & _
            " Where Ac_Title_ID In (658,657) " & _
            " And Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "' " & _
            " And Ac_Entity=" & CF_ID & " And PS_ID=" & PS_ID

            ' The first fragment starts the statement and later ones are attached with UNION ALL.
            ' Identical rows from different books are kept, so no quantity is lost, and every
            ' branch must produce the same column list.
            If i = 0 Then
                sql = eSQL
            Else
                sql &= " Union All " & eSQL
            End If
        Next
        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)

        Return dt
    End Function

    Private Sub ShowDetail_GoodIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_GoodIn(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Incoming goods: rows in the entity's book with any of the listed titles, dated from Get_SD()
    ''' up to but not including Get_ED().
    ''' </summary>
    Private Function GetDetail_GoodIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim bkAcSo As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If bkAcSo Is Nothing Then
            Return Nothing
        End If
        Dim sql As String

        sql = "Select Ac_Date As 日期,"
        sql &= " Ac_Quantity As 数量 "
        ' The table name is bracketed here, while the joined queries in this class use a plain
        ' name with an alias.
        sql &= "  From [" & bkAcSo.Ac_Table & "] "
        sql &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql &= " And Ac_Title_ID In (800,801,804,807,808,809,840,841,843) "

        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)

        Return dt
    End Function
    Private Sub ShowDetail_NotGoodIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_NotGoodIn(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Same shape as GetDetail_GoodIn but limited to title 820.
    ''' </summary>
    Private Function GetDetail_NotGoodIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim bkAcSo As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If bkAcSo Is Nothing Then
            Return Nothing
        End If
        Dim sql As String

        sql = "Select Ac_Date As 日期,"
        sql &= " Ac_Quantity As 数量 "
        sql &= "  From [" & bkAcSo.Ac_Table & "] "
        sql &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql &= " And Ac_Title_ID In (820) "

        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)

        Return dt
    End Function

    Private Sub ShowDetail_GoodOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_GoodOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Outgoing goods for titles 802, 805 and 821. Each row also carries the company brief as a
    ''' literal column 公司.
    ''' </summary>
    Private Function GetDetail_GoodOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim bkAcSo As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If bkAcSo Is Nothing Then
            Return Nothing
        End If
        Dim sql As String

        sql = "Select '" & DataControl.DC.Y(iBu.Company.Brief) & "' As 公司, Ac_Date As 日期,"
        ' The quantity is shown as -Ac_IO × Ac_Quantity, so its sign depends on each entry's
        ' Ac_IO. Most other detail queries here show Ac_Quantity unchanged.
        sql &= " -Ac.Ac_IO * Ac_Quantity As 数量 "
        sql &= "  From [" & bkAcSo.Ac_Table & "] As Ac "
        sql &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql &= " And Ac_Title_ID In (802,805,821) "

        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)

        Return dt
    End Function
    Private Sub ShowDetail_BackOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_BackOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Same shape as the incoming query, limited to title 811.
    ''' </summary>
    Private Function GetDetail_BackOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim bkAcSo As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If bkAcSo Is Nothing Then
            Return Nothing
        End If
        Dim sql As String

        sql = "Select Ac_Date As 日期,"
        sql &= " Ac_Quantity As 数量 "
        sql &= "  From [" & bkAcSo.Ac_Table & "] "
        sql &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql &= " And Ac_Title_ID In (811) "

        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)

        Return dt
    End Function

    Private Sub ShowDetail_GoodOut_BackOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_GoodOut_BackOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Merges the GoodOut titles with 811 into one list. It joins Ac_Title so each row shows its
    ''' title name as 科目, with the same signed quantity as GetDetail_GoodOut.
    ''' </summary>
    Private Function GetDetail_GoodOut_BackOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim bkAcSo As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If bkAcSo Is Nothing Then
            Return Nothing
        End If
        Dim sql As String

        sql = "Select Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        sql &= " -Ac.Ac_IO*Ac_Quantity As 数量 "
        sql &= "  From [" & bkAcSo.Ac_Table & "] As Ac "
        sql &= DataControl.DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
        sql &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        ' Ac_Entity and Ac_Title_ID are qualified with the Ac alias because the join brings
        ' Ac_Title's own Ac_Title_ID into scope.
        sql &= " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql &= " And Ac.Ac_Title_ID In (802,805,811,821) "

        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)

        Return dt
    End Function

    'Retail out 
    Private Sub ShowDetail_RetailOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_RetailOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Title 810 rows are tied to the entity through the lot's Des_ID, not through Ac_Entity.
    ''' Ac_Entity_Name is shown as the retail customer.
    ''' </summary>
    Private Function GetDetail_RetailOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim bkAcSo As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If bkAcSo Is Nothing Then
            Return Nothing
        End If
        Dim sql As String

        sql = "Select Ac_Date As 日期,Ac.Ac_Entity_Name As 零售客户,"
        sql &= " Ac_Quantity As 数量 "
        sql &= "  From [" & bkAcSo.Ac_Table & "] As Ac "
        sql &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        sql &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql &= " And L.Des_ID = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql &= " And Ac_Title_ID In (810) "

        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)

        Return dt
    End Function

    'NGOut 报废出库
    Private Sub ShowDetail_NGOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_NGOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Same shape as the other single-title queries, limited to title 830.
    ''' </summary>
    Private Function GetDetail_NGOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim bkAcSo As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If bkAcSo Is Nothing Then
            Return Nothing
        End If
        Dim sql As String

        sql = "Select Ac_Date As 日期,"
        sql &= " Ac_Quantity As 数量 "
        sql &= "  From [" & bkAcSo.Ac_Table & "] "
        sql &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql &= " And Ac_Title_ID In (830) "

        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)

        Return dt
    End Function

    'WarrantIn 保修入库
    Private Sub ShowDetail_WarrantIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_WarrantIn(CF_ID, PS_ID)
        dgvRDetail.DataSource = dtDetail
    End Sub
    ''' <summary>
    ''' Title 817 rows in the window. Its Show method binds the table without clearing the grid or
    ''' formatting columns.
    ''' </summary>
    Private Function GetDetail_WarrantIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim bkAcSo As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If bkAcSo Is Nothing Then
            Return Nothing
        End If
        Dim sql As String

        sql = "Select Ac_Date As 日期,"
        sql &= " Ac_Quantity As 数量 "
        sql &= "  From [" & bkAcSo.Ac_Table & "] "
        sql &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql &= " And Ac_Title_ID In (817) "

        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)

        Return dt
    End Function

    'Other Out 
    Private Sub ShowDetail_OtherOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_OtherOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = dtDetail
    End Sub
    ''' <summary>
    ''' Title 825 rows in the window, bound the same way as the warranty view.
    ''' </summary>
    Private Function GetDetail_OtherOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim bkAcSo As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If bkAcSo Is Nothing Then
            Return Nothing
        End If
        Dim sql As String

        sql = "Select Ac_Date As 日期,"
        sql &= " Ac_Quantity As 数量 "
        sql &= "  From [" & bkAcSo.Ac_Table & "] "
        sql &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        sql &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        sql &= " And Ac_Title_ID In (825) "

        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)

        Return dt
    End Function

    'Inv_OnWay 在途
    Private Sub ShowDetail_OnWay(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_Inv_OnWay(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Private Function GetDetail_Inv_OnWay(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        ' The month comes from the form's Ye and Mo fields, not from Get_SD()/Get_ED().
        Return DataControl.DC.GetTable(ShowDetail_OnWay_Detail_V3(Ye, Mo, CF_ID, PS_ID), True)
    End Function

    'Inv
    Private Sub ShowDetail_Inv(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        ' The grid shows lot balances plus in-transit rows. The two quantity columns are formatted
        ' by name, so they must match the aliases in GetDetail_Inv_M.
        dgvRDetail.DataSource = GetDetail_Inv_M(CF_ID, PS_ID)
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Builds two tables and merges them: remaining quantity per lot for this destination, plus one
    ''' row per delivery still in transit at the end of month Ye/Mo.
    ''' </summary>
    Private Function GetDetail_Inv_M(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim bkAcSo As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If bkAcSo Is Nothing Then
            Return Nothing
        End If

        Dim sql As String
        ' Each lot's balance is the sum of Ac_IO × Ac_Quantity over entries before Get_ED() with
        ' status 101, 106, 107 or 102, keeping only lots whose balance is not zero. The entity
        ' filter is applied through the lot's Des_ID, not Ac_Entity.
        sql = "select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态,L.LotDescription As 描述" & _
             " from " & _
             " (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & bkAcSo.Ac_Table & "] " & _
             " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & " Or Status_ID=" & 107 & " Or Status_ID=" & 102 & ") " & _
             " And Ac_Date< '" & Get_ED() & "' And PS_ID= " & PS_ID & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
             " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID  " & _
             " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
             " Where L.Des_ID=" & CF_ID

        ' This uses the same book lookup as the check above, so when execution gets here the batch
        ' is not the zero-row fallback.
        Dim dtRT As DataTable = DataControl.DC.GetTable(ShowDetail_OnWay_Detail_V3(Ye, Mo, CF_ID, PS_ID), True)
        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)

        ' Each in-transit row is mapped onto the lot table's columns. The shipping date becomes
        ' 入库日期, shipped quantity becomes 原批次数量, the month-end amount becomes 剩余数量, and the
        ' tracking number goes into 描述. 状态 is set to 在途 to tell these rows apart.
        For i = 0 To dtRT.Rows.Count - 1
            Dim row As DataRow = dtRT.Rows(i)

            Dim dtr As DataRow = dt.NewRow
            dtr.Item("入库日期") = row.Item("发货日期")
            dtr.Item("原批次数量") = row.Item("发货数")
            dtr.Item("剩余数量") = row.Item("在途数量")
            dtr.Item("状态") = "在途"
            dtr.Item("描述") = row.Item("跟踪号")
            dt.Rows.Add(dtr)
        Next

        Return dt
    End Function
    Private Sub ShowDetail_Inv_Good(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_Inv_Good(CF_ID, PS_ID)
        dgvRDetail.DataSource = dtDetail
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Same balance calculation as GetDetail_Inv_M, but only for statuses 101 and 106, with no
    ''' status or description columns and no in-transit rows. LotStatus is still inner-joined, so
    ''' lots without a matching status row are left out.
    ''' </summary>
    Private Function GetDetail_Inv_Good(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim bkAcSo As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If bkAcSo Is Nothing Then
            Return Nothing
        End If
        Dim sql As String
        sql = "select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量 " & _
             " from " & _
             " (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & bkAcSo.Ac_Table & "] " & _
             " Where (Status_ID=" & 101 & " Or Status_ID=" & 106 & ") " & _
             " And Ac_Date< '" & Get_ED() & "' And PS_ID= " & PS_ID & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
             " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID  " & _
             " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
             " Where L.Des_ID=" & CF_ID
        Return DataControl.DC.GetTable(sql, True)
    End Function
    ''' <summary>
    ''' Binds and formats the same two quantity columns as the good-stock view.
    ''' </summary>
    Private Sub ShowDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = GetDetail_Inv_NotGood(CF_ID, PS_ID)
        dgvRDetail.DataSource = dtDetail
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
End Class
