' Builds and runs SQL that lists the ledger rows behind each figure of a per-customer, per-product
' sales and stock report, and binds each result to the shared grid dgvRDetail. Each ShowDetail_
' method calls a matching GetDetail_ function, which builds SQL text from the customer ID, the
' product ID, the account table iBook.Ac_Table and the period bounds Get_SD/Get_ED, then executes
' it with DC.GetTable. The in-transit figure comes from SQL_Detail_OnWay_Detail_V3. It first
' queries which account books hold the relevant deliveries, then returns one batch that fills
' temporary tables and reads them. GetDetail_Inv_M appends those in-transit rows to the lot
' inventory listing so both appear in one table.
Imports DataControl
Partial Public Class SaleReport_ByCF_Product
    ''' <summary>
    ''' Returns a batch rather than running it, though it does run one query while building. The
    ''' batch rebuilds each delivery's quantity in transit at the start of the month after Y/M from
    ''' present figures: the current open balance, plus receipts dated on or after that month end,
    ''' minus shipments dated on or after it. Only deliveries for CF_ID, the current business unit
    ''' (iBu) and titles 657/658 are considered.
    ''' </summary>
    Function SQL_Detail_OnWay_Detail_V3(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As String
        ' M_End is the first day of the month after Y/M, and DateAdd rolls the year, so M=12 gives
        ' January 1 of Y+1. Every date filter below compares against it, so >= M_End means after
        ' the reported month.
        Dim M_End As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))
        Dim SCB1, SCB2, SCB3, SCB4, SCB5, SCB6 As String

        ' Three unioned sets collect candidate deliveries. SCB1 takes those still open, SCB2 those
        ' with receipts of the product in this book after month end, and SCB3 those shipped after
        ' month end. A delivery that is closed now may still have been in transit at month end,
        ' which is why SCB2 and SCB3 are needed besides SCB1.
        SCB1 = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID From Account_Delivery As AD " & _
              " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
              " Where ADS.CF_ID=" & CF_ID & " And Isnull(AD.Done,0)=0 " & _
              " And ADS.Ac_Title_ID In (657,658) " & _
              " And AD.Bu_ID=" & iBu.ID
        SCB2 = "Select Distinct Ac.Delivery_ID,ADS.Ac_Book_ID From " & iBook.Ac_Table & " As AC " & _
                " Inner Join Account_Delivery_Sheet As ADS On AC.Delivery_ID=ADS.Delivery_ID " & _
        " Where Ac.Ac_Entity=" & CF_ID & " And Ac.Product_ID=" & Product_ID & " And Ac.Ac_Title_ID=801 And Isnull(Ac.Delivery_ID,0) > 0 And AC.Ac_Date>='" & M_End & "' "
        SCB3 = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID From Account_Delivery As AD " & _
                " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                " Where ADS.CF_ID=" & CF_ID & " And AD.Delivery_Date>='" & M_End & "' And ADS.Ac_Title_ID In (657,658) " & _
                " And AD.Bu_ID=" & iBu.ID

        ' Union rather than Union All, so a Delivery_ID/Ac_Book_ID pair found by more than one set
        ' appears once.
        Dim S As String = SCB1 & " Union " & vbCrLf & SCB2 & " Union " & vbCrLf & SCB3

        ' Runs S at once, separately from the returned batch, to learn which account books the
        ' deliveries were posted in. The table name of each book is needed to write the inserts in
        ' SCB5.
        Dim ACB4 As List(Of Object) = DC.Get_Distinct_IDs(DC.GetTable(S, True), "Ac_Book_ID")
        ' Fills #CF_PS_Delivery with one row per delivery sheet line (SID). A delivery with
        ' several lines appears several times, which is why later subqueries use Select Distinct
        ' over it. The CF and title filters are applied again because SCB2 finds deliveries
        ' through the book table without them.
        SCB4 = "Select Dx.Delivery_ID,Isnull(AD.Done,0) As Done, AD.Delivery_Date, ADS.SID, AD.TrackNo,ADS.Ac_Title_ID,Ac_Title.Ac_Title " & _
                " Into #CF_PS_Delivery From (" & S & ") As Dx " & _
                " Inner Join Account_Delivery As AD On Dx.Delivery_ID=AD.Delivery_ID " & _
                " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & _
                " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = ADS.Ac_Title_ID " & _
                " Where ADS.CF_ID=" & CF_ID & " And ADS.Ac_Title_ID In (657,658) " & _
                " And AD.Bu_ID=" & iBu.ID & "; " & vbCrLf

        SCB5 = ""
        ' Dropping any leftover table of the same name keeps the Create from failing when the
        ' batch runs again on the same connection.
        SCB5 &= " if object_id('tempdb..#tempRaldatec_Ac') is not null "
        SCB5 &= " drop table #tempRaldatec_Ac ; "
        SCB5 &= " Create Table #tempRaldatec_Ac (Ac_Date datetime, Delivery_ID bigint, SID  bigint, Ac_Quantity decimal(19,2)); "
        ' If no books are found, the table is created but stays empty. The shipped sums then come
        ' out null, and the Isnull terms in the final Select count them as zero.
        If ACB4.Count > 0 Then
            For i As Integer = 0 To ACB4.Count - 1
                Dim AcID As Long = ACB4(i)
                Dim Ac_Table As String = iBu.Get_Ac_Book_ByID(AcID).Ac_Table
                ' Each book table adds its rows for the product that match a sheet line on both
                ' SID and Delivery_ID. The inserts are appended one after another to the same
                ' batch text.
                SCB5 &= "Insert Into #tempRaldatec_Ac (Ac_Date,Delivery_ID,SID,Ac_Quantity) " & _
                        " Select Ac_Date,D.Delivery_ID,D.SID,Ac_Quantity From " & Ac_Table & " As Ac " & _
                        " Inner Join #CF_PS_Delivery AS D On D.SID=Ac.SID And D.Delivery_ID=Ac.Delivery_ID " & _
                    " Where Ac.Product_ID=" & Product_ID & " ; "
            Next
        End If

        SCB6 = ""
        ' #tempSo_Ac holds this book's receipt postings for the product and customer against the
        ' collected deliveries. Select Into creates the table, so it must not already exist on the
        ' connection.
        SCB6 = "Select Ac_Date,AD.Delivery_ID,Ac_Quantity Into #tempSo_Ac From " & iBook.Ac_Table & " As Ac " & _
                    " Inner Join (Select Distinct Delivery_ID From #CF_PS_Delivery) As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
                    " Where Product_ID=" & Product_ID & " And Ac_Entity=" & CF_ID & "; "

        Dim SCB7, SCB8, SCB9 As String
        SCB7 = ""
        SCB8 = ""

        ' SCB8 sums the shipped quantity of each delivery still open (Done = 0) across its sheet
        ' lines.
        SCB8 = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
                " Inner Join #tempRaldatec_Ac As Ac On Ac.SID=D.SID " & _
                " Where D.Done = 0 " & _
                " Group By D.Delivery_ID "


        ' SCB9 sums what has been received against each still-open delivery, whatever the date.
        SCB9 = "Select D.Delivery_ID, Sum(Ac_Quantity) As In_Qty From #tempSo_Ac As AC " & _
                " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
                " Where D.Done = 0 " & _
                " Group By D.Delivery_ID "

        ' SCB7 is the current open balance per delivery. When nothing has been received, In_Qty is
        ' null and Isnull makes the balance the full shipped quantity. Balances of zero are left
        ' out.
        SCB7 = "Select Delivery_Out.Delivery_ID, Delivery_Out.Delivery_Qty,SoIn.In_Qty, Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) As OnWayQty " & _
                " From (" & SCB8 & ") As Delivery_Out " & _
                " Left Join (" & SCB9 & ") As SOIn On Delivery_Out.Delivery_ID=SOIn.Delivery_ID " & _
                " Where Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) <>0 "


        Dim SCB10, SCB11, SCB12 As String
        SCB11 = ""

        ' SCB11 is the quantity on deliveries dated after the reported month; it was not yet in
        ' transit at month end, so the final Select subtracts it.
        SCB11 = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
                " Inner Join #tempRaldatec_Ac As Ac On Ac.SID=D.SID " & _
                " Where D.Delivery_Date>='" & M_End & "' " & _
                " Group By D.Delivery_ID "


        ' SCB12 is the quantity received after month end; it was still in transit at month end, so
        ' the final Select adds it back.
        SCB12 = "Select Ac.Delivery_ID, Sum(Ac_Quantity) As In_Qty From #tempSo_Ac As AC " & _
                " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
                " Where AC.Ac_Date>='" & M_End & "' " & _
                " Group By Ac.Delivery_ID "

        SCB10 = ""
        ' SCB10 is each delivery's total shipped quantity, regardless of date or Done, shown as
        ' 发货数.
        SCB10 = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
                " Inner Join #tempRaldatec_Ac As Ac On Ac.SID=D.SID " & _
                " Group By D.Delivery_ID "

        ' SCB13 is the quantity received before month end, shown as 入库数.
        Dim SCB13 As String = "Select D.Delivery_ID, Sum(Ac_Quantity) As InQty From #tempSo_Ac As Ac " & _
                " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
                " Where AC.Ac_Date<'" & M_End & "' " & _
                " Group by D.Delivery_ID "

        ' The batch must run as one command on one connection so that the temp tables made by SCB4
        ' to SCB6 are visible to the final Select. In transit = VNow + AI - SO: an open balance of
        ' 30, 20 received after month end and 10 shipped after it give 40. Only rows above zero
        ' are kept, ordered by delivery date.
        Return SCB4 & vbCrLf & _
                SCB5 & vbCrLf & _
                SCB6 & vbCrLf & _
                    "Select " & Get_CF_CC(CF_ID) & "Ad.Delivery_ID, Delivery_Date As 发货日期, TrackNo As 跟踪号,Ac_Title As 科目, Ori_Delivery.Delivery_Qty As 发货数, Ori_In.InQty As 入库数, " & _
                     " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As 在途数量 " & _
                    " From (Select Distinct Delivery_ID, Delivery_Date, TrackNo,Ac_Title From #CF_PS_Delivery) As AD " & _
                    " Left Join (" & SCB7 & ") As VNow On VNow.Delivery_ID=AD.Delivery_ID " & _
                    " Left Join (" & SCB12 & ") As AI On AD.Delivery_ID=AI.Delivery_ID " & _
                    " Left Join (" & SCB11 & ") As SO On AD.Delivery_ID=SO.Delivery_ID  " & _
                    " Left Join (" & SCB10 & ") As Ori_Delivery On Ori_Delivery.Delivery_ID=AD.Delivery_ID " & _
                    " Left Join (" & SCB13 & ") As Ori_In On Ori_In.Delivery_ID=AD.Delivery_ID " & _
                    " Where Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) > 0 " & _
                    " Order By Delivery_Date"

    End Function


    ''' <summary>
    ''' Uses the form's Ye and Mo as the reported month. GetDetail_Inv_M reads 发货日期, 发货数, 在途数量 and
    ''' 跟踪号 from this result by name.
    ''' </summary>
    Function GetDetail_Inv_Onway(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim SCMD As String = SQL_Detail_OnWay_Detail_V3(Ye, Mo, CF_ID, Product_ID)
        Return DC.GetTable(SCMD, True)
    End Function
#Region "Local Out"
    ''' <summary>
    ''' Setting DataSource to Nothing before binding the new table lets the grid rebuild its columns
    ''' for the new result's shape. The 数量 column is then number-formatted; the other Show methods
    ''' follow the same pattern.
    ''' </summary>
    Public Sub ShowDetail_LocalOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_LocalOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Function GetDetail_LocalOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        ' Stock books are chosen by the period bounds, and each book has its own account table to
        ' read.
        Dim ACB1 As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Stock, Get_SD, Get_ED)
        ' With no book there is nothing to query, so Nothing is returned and the grid is bound to
        ' Nothing.
        If ACB1.Count = 0 Then
            Return Nothing
        End If
        Dim SACB1 As String = ""
        For i As Integer = 0 To ACB1.Count - 1
            Dim ACB2 As ERP.Ac_Book = ACB1(i)
            ' Titles 657/658 are the delivery titles also used by the in-transit query. The period
            ' is half-open: Get_SD is included and Get_ED is excluded.
            Dim SCMD As String = " Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期, Ac_Quantity As 数量 " & _
            " From " & ACB2.Ac_Table & " As Ac " & _
            " Where Ac_Title_ID In (658,657) " & _
            " And Ac_Date>='" & Get_SD() & "' And Ac_Date<'" & Get_ED() & "' And Ac_Entity=" & CF_ID & " And Product_ID=" & Product_ID
            ' The first query starts the text and later ones are appended with Union All, which
            ' keeps identical rows from different books.
            If i = 0 Then
                SACB1 = SCMD
            Else
                SACB1 &= " Union All " & SCMD
            End If
        Next
        Return DC.GetTable(SACB1, True)
    End Function
#End Region
#Region "Good In"
    Public Sub ShowDetail_GoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_GoodIn(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Function GetDetail_GoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        ' Multiplying by Ac_IO lets the posting direction set the sign of each quantity; the
        ' titles listed below are all counted as good goods received.
        Dim SCMD As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
        SCMD &= " dbo.Get_Title(Ac_Title_ID) As 科目, Ac_IO*Ac_Quantity As 数量 "
        SCMD &= "  From [" & iBook.Ac_Table & "] "
        SCMD &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SCMD &= " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SCMD &= " And Ac_Title_ID In (800,801,804,807,808,809,840,841,843) "
        Return DC.GetTable(SCMD, True)
    End Function
#End Region
#Region "Not Good In"
    Public Sub ShowDetail_NotGoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_NotGoodIn(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Only title 820, shown as the raw Ac_Quantity with no Ac_IO sign.
    ''' </summary>
    Public Function GetDetail_NotGoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim SCMD As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
        SCMD &= " Ac_Quantity As 数量 "
        SCMD &= "  From [" & iBook.Ac_Table & "] "
        SCMD &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SCMD &= " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SCMD &= " And Ac_Title_ID In (820) "
        Return DC.GetTable(SCMD, True)
    End Function
#End Region
#Region "Good Out"
    ''' <summary>
    ''' Unlike the plain detail views, this one also passes the 生产基地 column to
    ''' DV_Hide_Columns_Empty.
    ''' </summary>
    Public Sub ShowDetail_GoodOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_GoodOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Function GetDetail_GoodOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        ' The sign is the negative of GetDetail_GoodIn's, so a posting with Ac_IO*Ac_Quantity of
        ' -5 shows 5. Ac_Title is joined on the alias Ac, and Ac_Title_ID is qualified with Ac
        ' because both tables carry that column.
        Dim SCMD As String = "Select " & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        SCMD &= "AcLotNo As 批次, -Ac.Ac_IO*Ac_Quantity As 数量 "
        SCMD &= "  From [" & iBook.Ac_Table & "] As Ac "
        SCMD &= DataControl.DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
        SCMD &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SCMD &= " And Ac.Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SCMD &= " And Ac.Ac_Title_ID In (802,805,821) "
        Return DC.GetTable(SCMD, True)
    End Function
#End Region
#Region "Return Out"
    Public Sub ShowDetail_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_BackOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' With no alias, the table name itself is used for the join and to qualify columns. The
    ''' quantity is shown raw, without the Ac_IO sign.
    ''' </summary>
    Public Function GetDetail_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim SCMD As String = "Select " & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        SCMD &= " Ac_Quantity As 数量 "
        SCMD &= "  From [" & iBook.Ac_Table & "] "
        SCMD &= DataControl.DC.Join(iBook.Ac_Table, "Ac_Title", "Ac_Title_ID")
        SCMD &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SCMD &= " And " & iBook.Ac_Table & ".Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SCMD &= " And " & iBook.Ac_Table & ".Ac_Title_ID In (811) "
        Return DC.GetTable(SCMD, True)
    End Function
#End Region
#Region "Good + Backup Out"
    Public Sub ShowDetail_GoodOut_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_GoodOut_BackOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Combines the GoodOut titles 802, 805 and 821 with the BackOut title 811. Here, unlike in
    ''' GetDetail_BackOut, 811 rows also take the -Ac_IO sign.
    ''' </summary>
    Public Function GetDetail_GoodOut_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim SCMD As String = "Select " & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        SCMD &= " -Ac.Ac_IO*Ac_Quantity As 数量 "
        SCMD &= "  From [" & iBook.Ac_Table & "] As Ac "
        SCMD &= DataControl.DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
        SCMD &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SCMD &= " And Ac.Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SCMD &= " And Ac.Ac_Title_ID In (802,805,811,821) "
        Return DC.GetTable(SCMD, True)
    End Function
#End Region
#Region "Retail Out"
    Public Sub ShowDetail_RetailOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_RetailOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Finds the customer through the lot's Des_ID, not Ac_Entity, so Ac_Entity_Name can show the
    ''' retail buyer of each posting.
    ''' </summary>
    Public Function GetDetail_RetailOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim SCMD As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,Ac.Ac_Entity_Name As 零售客户,"
        SCMD &= " Ac_Quantity As 数量 "
        SCMD &= "  From [" & iBook.Ac_Table & "] As Ac "
        SCMD &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        SCMD &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SCMD &= " And L.Des_ID = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SCMD &= " And Ac_Title_ID In (810) "
        Return DC.GetTable(SCMD, True)
    End Function
#End Region
#Region "NG Out"
    Public Sub ShowDetail_NGOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_NGOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Like RetailOut, matches the customer on the lot table's Des_ID through the LotID join, for
    ''' title 830.
    ''' </summary>
    Public Function GetDetail_NGOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim SCMD As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
        SCMD &= " Ac_Quantity As 数量 "
        SCMD &= "  From [" & iBook.Ac_Table & "] "
        SCMD &= DataControl.DC.Join(iBook.Ac_Table, iBu.Lot_Table, "LotID")
        SCMD &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SCMD &= " And Des_ID=" & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SCMD &= " And Ac_Title_ID In (830) "
        Return DC.GetTable(SCMD, True)
    End Function
#End Region
#Region "Warrant In"
    Public Sub ShowDetail_WarrantIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_WarrantIn(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Filters on Ac_Entity directly, for title 817, showing raw quantities.
    ''' </summary>
    Public Function GetDetail_WarrantIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim SCMD As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
        SCMD &= " Ac_Quantity As 数量 "
        SCMD &= "  From [" & iBook.Ac_Table & "] "
        SCMD &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SCMD &= " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SCMD &= " And Ac_Title_ID In (817) "
        Return DC.GetTable(SCMD, True)
    End Function
#End Region
#Region "Other Out"
    Public Sub ShowDetail_OtherOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_OtherOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Takes the lot table from iBook.Bu rather than iBu, and matches the customer on the lot's
    ''' Des_ID for titles 825 and 842.
    ''' </summary>
    Public Function GetDetail_OtherOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim SCMD As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,Ac_Entity_Name As 发生方,"
        SCMD &= " Ac_Quantity As 数量 "
        SCMD &= "  From [" & iBook.Ac_Table & "] "
        SCMD &= DataControl.DC.Join(iBook.Ac_Table, iBook.Bu.Lot_Table, "LotID")
        SCMD &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SCMD &= " And Des_ID = " & CF_ID & " And [" & iBook.Ac_Table & "].Product_ID=" & Product_ID & vbCrLf
        SCMD &= " And Ac_Title_ID In (825,842) "
        Return DC.GetTable(SCMD, True)
    End Function
#End Region
#Region "On way Detail"
    ''' <summary>
    ''' Runs the same query as GetDetail_Inv_Onway, formats its three quantity columns and passes
    ''' Delivery_ID to DV_Hide_Columns.
    ''' </summary>
    Public Sub ShowDetail_OnWay(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim SCMD As String
        Dim Tb As DataTable
        SCMD = SQL_Detail_OnWay_Detail_V3(Ye, Mo, CF_ID, Product_ID)
        Tb = DC.GetTable(SCMD, True)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Format_Columns(dgvRDetail, "发货数,入库数,在途数量", "###,###,###,###,###,##0.##")
        AA.DV_Hide_Columns(dgvRDetail, "Delivery_ID", False)


    End Sub
#End Region
#Region "Inventory"
    Public Sub ShowDetail_Inv(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_Inv_M(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Requires GetDetail_Inv's table to have every column written below. 事业部 and 客户 are not named
    ''' in either select list, so they come from the text returned by Get_CF_CC.
    ''' </summary>
    Function GetDetail_Inv_M(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim Tb As DataTable = GetDetail_Inv(CF_ID, Product_ID)
        Dim TbOnway As DataTable = GetDetail_Inv_Onway(CF_ID, Product_ID)
        ' Each in-transit row becomes one inventory row: ship date as 入库日期, shipped quantity as
        ' 原批次数量 and in-transit quantity as 剩余数量.
        For i As Integer = 0 To TbOnway.Rows.Count - 1
            Dim rw As DataRow = TbOnway.Rows(i)
            Dim newr As DataRow = Tb.NewRow
            newr("事业部") = rw("事业部")
            newr("客户") = rw("客户")
            newr("入库日期") = rw("发货日期")
            newr("原批次数量") = rw("发货数")
            newr("剩余数量") = rw("在途数量")
            ' The fixed status 在途 marks these rows as in transit, and the tracking number fills
            ' the description.
            newr("状态") = "在途"
            newr("描述") = rw("跟踪号")
            Tb.Rows.Add(newr)

        Next
        Return Tb
    End Function

    ''' <summary>
    ''' Nets each lot as Sum(Ac_IO*Ac_Quantity) over statuses 101, 106, 107 and 102 before Get_ED.
    ''' For example, +100 in and -40 out leave 60. A lot netting to zero is dropped by Having, and
    ''' only lots whose Des_ID is the customer are kept.
    ''' </summary>
    Public Function GetDetail_Inv(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Return DC.GetTable("select " & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态,L.LotDescription As 描述 " & _
        "from  (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] " & _
        " Where (Status_ID=101 Or Status_ID=106 Or Status_ID=107 Or Status_ID=102) " & _
          " And Ac_Date< '" & Get_ED() & "' And Product_ID= " & Product_ID & _
               " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx  Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                 " Where L.Des_ID=" & CF_ID, True)
    End Function

    Public Sub ShowDetail_Inv_Good(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_Inv_Good(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb

        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Same netting limited to statuses 101/106, without status or description columns. Together
    ''' with GetDetail_Inv_NotGood's 107/102 these make up GetDetail_Inv's status set.
    ''' </summary>
    Public Function GetDetail_Inv_Good(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Return DC.GetTable("select" & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量  " & _
       "from  (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] " & _
        " Where (Status_ID=101 Or Status_ID=106) " & _
         " And Ac_Date< '" & Get_ED() & "' And Product_ID= " & Product_ID & _
              " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx  Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
               " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                " Where L.Des_ID=" & CF_ID, True)
    End Function

    Public Sub ShowDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim Tb As DataTable = GetDetail_Inv_NotGood(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Tb

        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Same netting limited to statuses 107/102, keeping the status and description columns.
    ''' </summary>
    Function GetDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Return DC.GetTable("select " & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态,L.LotDescription As 描述 " & _
            "from  (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] " & _
             " Where (Status_ID=107 Or Status_ID=102) " & _
              " And Ac_Date< '" & Get_ED() & "' And Product_ID= " & Product_ID & _
                   " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx  Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                   " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                     " Where L.Des_ID=" & CF_ID, True)
    End Function
#End Region
End Class
