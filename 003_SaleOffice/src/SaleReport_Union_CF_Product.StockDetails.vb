' Produces the drill-down tables behind the cells of a sales report, keyed by column label,
' customer facility ID and product ID. GetDetailDataTable picks a GetDetail_* function, which
' builds SQL over the account book tables and runs it through DC.GetTable. Each ShowDetail_* sub
' wraps one of these functions by binding its result to dgvRDetail and formatting its quantity
' columns. Most queries find the customer's book with Ac_Book.Get_Aw_AcBook_By_CF_ID, return
' Nothing when there is none, and keep Ac_Date from Get_SD (inclusive) to Get_ED (exclusive). The
' "上月结余" detail joins lot balances with in-transit rows from the batch built by
' ShowDetail_OnWay_Detail_V3.
Imports DataControl
Imports ERP

Partial Public Class SaleReport_Union_CF_Product

    ''' <summary>
    ''' Matches the clicked column label to its detail query, and a label with no Case returns
    ''' Nothing. Some labels share a query: "结算数量" and "金额" both use GetDetail_InvoicedQty, and
    ''' "本月退件" reuses GetDetail_NotGoodIn, like "不合格入库". The receivables cases and several
    ''' cumulative cases pass only CF_ID, so for them Product_ID has no effect.
    ''' </summary>
    Private Function GetDetailDataTable(ByVal ColName As String, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Select Case ColName

            Case "上月结余" : Return GetDetail_InvLm(CF_ID, Product_ID)

                '进仓
            Case "配套入库" : Return GetDetail_GoodIn(CF_ID, Product_ID)
            Case "不合格入库" : Return GetDetail_NotGoodIn(CF_ID, Product_ID)
            Case "配套出库" : Return GetDetail_GoodOut(CF_ID, Product_ID)
            Case "备品出库" : Return GetDetail_BackOut(CF_ID, Product_ID)
            Case "零售出库" : Return GetDetail_RetailOut(CF_ID, Product_ID)
            Case "0公里" : Return GetDetail_NGOut(CF_ID, Product_ID)
            Case "三包" : Return GetDetail_WarrantIn(CF_ID, Product_ID)
            Case "其它" : Return GetDetail_OtherOut(CF_ID, Product_ID)
                '结余
            Case "本月结余" : Return GetDetail_Inv_M(CF_ID, Product_ID)
            Case "合格结余" : Return GetDetail_Inv_Good(CF_ID, Product_ID)
            Case "不合格结余" : Return GetDetail_Inv_NotGood(CF_ID, Product_ID)
            Case "在途" : Return GetDetail_Inv_OnWay(CF_ID, Product_ID)

                '结算
            Case "结算上月结余" : Return GetDetail_NotInvoicedLm(CF_ID, Product_ID)
            Case "结算本月入库" : Return GetDetail_GoodOut_BackOut(CF_ID, Product_ID)
            Case "结算数量", "金额" : Return GetDetail_InvoicedQty(CF_ID, Product_ID)
            Case "本月退件" : Return GetDetail_NotGoodIn(CF_ID, Product_ID)
            Case "结算本月结余" : Return GetDetail_NotInvoiced(CF_ID, Product_ID)

                '应收帐款
            Case "应收款上月结余" : Return GetDetail_NotPayLM(CF_ID)
            Case "本月票额" : Return GetDetail_Invoiced(CF_ID)
            Case "转账" : Return GetDetail_Cash(CF_ID)
            Case "承兑" : Return GetDetail_Acceptance(CF_ID)
            Case "三包罚款" : Return GetDetail_Warrant_Money(CF_ID)
            Case "应收款本月结余" : ShowDetail_NotPay(CF_ID)

                '累计
            Case "累计入库" : Return GetDetail_SetIn_Accu(CF_ID, Product_ID)  '累计入库
            Case "累计出库" : Return GetDetail_SetOut_Accu(CF_ID, Product_ID)  '累计出库
            Case "累计出库金额" : Return GetDetail_SetOut_Value_Accu(CF_ID)  '累计出库金额
            Case "累计结算数量" : Return GetDetail_Invoiced_Accu(CF_ID, Product_ID)  '累计结算数量
            Case "累计结算金额汇总" : Return GetDetail_Invoiced_Value_Accu(CF_ID)  '累计结算金额汇总

            Case "累计回款" : Return GetDetail_Pay_Accu(CF_ID)
            Case "累计三包" : Return GetDetail_Punish_Accu(CF_ID) '累计三包
            Case Else : Return Nothing
        End Select
    End Function 'GetDetailDataTable

    ''' <summary>
    ''' Returns a piece of a select list, not a whole query: two constant columns, 事业部 and 客户, and a
    ''' trailing comma and space, so a caller can put its own columns straight after it. Each name
    ''' goes through DC.Y before it is placed between single quotes.
    ''' </summary>
    Public Function Get_CF_CC(ByVal CF_ID As Integer) As String
        Dim iBuFacility As New ERP.t_Customer_Facility(CF_ID)

        Return " '" & DC.Y(Me.iBu.CC.f_CC_Name) & "' As 事业部, '" & DC.Y(iBuFacility.f_CF_Chinese_Name) & "' As 客户, "
    End Function

    ''' <summary>
    ''' Setting DataSource to Nothing first unbinds the earlier detail table, so the grid takes its
    ''' columns from the new table. The format string groups thousands and shows at most two
    ''' decimals; for example, 1234.5 shows as "1,234.5".
    ''' </summary>
    Private Sub ShowDetail_InvLm(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DT As DataTable = GetDetail_InvLm(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Builds the opening balance. For each lot, it sums Ac_IO*Ac_Quantity over the four inbound
    ''' Status_IDs dated before the window start. It drops lots whose sum is zero, then joins the
    ''' lot table and LotStatus and keeps lots whose Des_ID is the customer.
    ''' </summary>
    Private Function GetDetail_InvLm(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim FromDate As Date = Me.Get_SD()
        Dim AcBk As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(Me.iBu.ID, CF_ID)
        If AcBk Is Nothing Then Return Nothing

        Dim s_Sql As String
        s_Sql = "select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态,L.LotDescription As 描述 " _
                & " from " _
                & " (Select LotID, " _
                & " Sum(Ac_IO*Ac_Quantity) As Qty" _
                & " From [" & AcBk.Ac_Table & "] " _
                & " Where (Status_ID=" & ERP.Status_ID.产成品入库 & " Or Status_ID=" & ERP.Status_ID.查验入库 & " Or Status_ID=" & ERP.Status_ID.合格品入库 & " Or Status_ID=" & ERP.Status_ID.不合格品入库 & ")" _
                & " And Ac_Date< '" & FromDate & "' And Product_ID= " & Product_ID _
                & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " _
                & " Inner Join " & Me.iBu.Lot_Table & " As L On Lx.LotID=L.LotID " _
                & " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " _
                & " Where L.Des_ID=" & CF_ID

        '月初在途
        Dim LMY As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        ' The year and month come from DC helpers applied to the first day of the Ye/Mo fields.
        ' ShowDetail_OnWay_Detail_V3 then adds one month to that pair to get its own cutoff date.
        Dim LMM As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))
        ' Only SQL text comes back here. It is a multi-statement batch that creates temp tables,
        ' so it has to run as a single DC.GetTable call.
        Dim SQL_SWI_D = Me.ShowDetail_OnWay_Detail_V3(LMY, LMM, CF_ID, Product_ID)
        Dim D_SWI_D = DC.GetTable(SQL_SWI_D, True)
        ' The column names of D_InvLm come from the aliases in s_Sql. The in-transit rows added
        ' below must use exactly those names, or the Dr(...) assignments fail.
        Dim D_InvLm = DC.GetTable(s_Sql, True)
        ' Each in-transit delivery becomes one balance row. The ship date fills 入库日期, the shipped
        ' count fills 原批次数量, the open quantity fills 剩余数量, the status is the literal "在途", and the
        ' tracking number goes in 描述.
        For I = 0 To D_SWI_D.Rows.Count - 1
            Dim dRow As DataRow = D_SWI_D.Rows(I)
            Dim Dr = D_InvLm.NewRow
            Dr("入库日期") = dRow("发货日期")
            Dr("原批次数量") = dRow("发货数")
            Dr("剩余数量") = dRow("在途数量")
            Dr("状态") = "在途"
            Dr("描述") = dRow("跟踪号")
            D_InvLm.Rows.Add(Dr)
        Next

        Return D_InvLm
    End Function


    ''' <summary>
    ''' Returns a T-SQL batch that fills #CF_PS_Delivery, #tempShb_Ac and #tempSo_Ac and ends with
    ''' one select of deliveries still in transit at FromDate. FromDate is the first day of the
    ''' month after (Y, M); for M = 12, DateAdd rolls it into the next year.
    ''' </summary>
    Private Function ShowDetail_OnWay_Detail_V3(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As String

        Dim FromDate As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))
        Dim AcBk As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(Me.iBu.ID, CF_ID)
        ' With no book, the method returns a query that yields zero rows, so the caller still gets
        ' a table with no rows rather than an error.
        If AcBk Is Nothing Then Return "Select Top 0 Bu_ID From Bu"

        '获取发货单的帐套
        Dim Sql1 As String = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID " _
                           & " From Account_Delivery As AD " _
                           & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                           & " Where ADS.CF_ID=" & CF_ID & " And Isnull(AD.Done,0)=0 " _
                           & " And ADS.Ac_Title_ID In (657,658) " _
                           & " And AD.Bu_ID=" & Me.iBu.ID

        '获取结算单的帐套
        Dim Sql2 As String = "Select Distinct Ac.Delivery_ID,ADS.Ac_Book_ID" _
                            & " From " & AcBk.Ac_Table & " As AC " _
                            & " Inner Join Account_Delivery_Sheet As ADS On AC.Delivery_ID=ADS.Delivery_ID " _
                            & " Where Ac.Ac_Entity=" & CF_ID & " And Ac.Product_ID=" & Product_ID & " And Ac.Ac_Title_ID=801" _
                            & " And Isnull(Ac.Delivery_ID,0) > 0 And AC.Ac_Date>='" & FromDate & "' "

        '获取15号后的发货单
        Dim Sql3 As String = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID " _
                           & " From Account_Delivery As AD " _
                           & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                           & " Where ADS.CF_ID=" & CF_ID & " And AD.Delivery_Date>='" & FromDate & "' " _
                           & " And ADS.Ac_Title_ID In (657,658) " _
                           & " And AD.Bu_ID=" & Me.iBu.ID

        ' Union merges the three candidate delivery sets and removes duplicate rows. The sets are:
        ' this customer's deliveries not marked Done; deliveries with title 801 entries for this
        ' product in the customer's book on or after FromDate; and deliveries dated on or after
        ' FromDate.
        Dim SqlAllAcBk_Delivery = Sql1 & " Union " & vbCrLf & Sql2 & " Union " & vbCrLf & Sql3
        ' Finds the distinct books named on the delivery sheets. Shipped quantities are read from
        ' each of those book tables below.
        Dim DVA As List(Of Object) = DC.Get_Distinct_IDs(DC.GetTable(SqlAllAcBk_Delivery, True), "Ac_Book_ID")
        Dim Sql_SWI_Pre As String
        ' Stores one row per delivery sheet line, so a delivery with several lines appears several
        ' times. Later subqueries therefore use Select Distinct on Delivery_ID. Done is set to 0
        ' when it is null, so "Done = 0" also matches unset flags.
        Sql_SWI_Pre = "Select Company.Brief As 公司, Dx.Delivery_ID,Isnull(AD.Done,0) As Done, AD.Delivery_Date, ADS.SID, AD.TrackNo " _
                    & " Into #CF_PS_Delivery" _
                    & " From (Select Distinct Delivery_ID From (" & SqlAllAcBk_Delivery & ") As Dx0) As Dx " _
                    & " Inner Join Account_Delivery As AD On Dx.Delivery_ID=AD.Delivery_ID " _
                    & " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID" _
                    & " Inner Join Company On AD.Company_ID=Company.Company_ID" _
                    & " Where ADS.CF_ID=" & CF_ID & " And ADS.Ac_Title_ID In (657,658)" _
                    & " And AD.Bu_ID=" & Me.iBu.ID & "; " & vbCrLf

        ' Drops any leftover #tempShb_Ac and creates it again with a fixed schema. The inserts for
        ' each book then have a known target, even when several books add to it.
        Dim Sql_tempShb_Ac As String = ""
        Sql_tempShb_Ac &= " if object_id('tempdb..#tempShb_Ac') is not null "
        Sql_tempShb_Ac &= " drop table #tempShb_Ac ; "
        Sql_tempShb_Ac &= " Create Table #tempShb_Ac (Ac_Date datetime, Delivery_ID bigint, SID  bigint, Ac_Quantity decimal(19,2)); "

        ' If DVA is empty, no insert is added and #tempShb_Ac stays empty. Every shipped-quantity
        ' subquery then returns no rows, and their Left Joins give nulls.
        If DVA.Count > 0 Then
            For I = 0 To DVA.Count - 1
                Dim Ac_Book_ID As Long = DVA(I)
                Dim Ac_Table = Me.iBu.Company.Ac_Books.Get_Book_By_ID(Ac_Book_ID).Ac_Table
                ' Copies the entries for this product from one shipping book, matched on both the
                ' sheet line SID and the delivery.
                Sql_tempShb_Ac &= "Insert Into #tempShb_Ac (Ac_Date,Delivery_ID,SID,Ac_Quantity) " _
                             & " Select Ac_Date,D.Delivery_ID,D.SID,Ac_Quantity" _
                             & " From " & Ac_Table & " As Ac " _
                             & " Inner Join #CF_PS_Delivery AS D On D.SID=Ac.SID And D.Delivery_ID=Ac.Delivery_ID" _
                             & " Where Ac.Product_ID=" & Product_ID & " ; "
            Next
        End If

        '所有发货单里日期小于15号应该入库的数量
        Dim Sql_Ac_In As String = ""
        ' #tempSo_Ac holds the customer-side entries, from the customer's own book with Ac_Entity
        ' = CF_ID, that are tied to the collected deliveries. These are the quantities received
        ' against each delivery.
        Sql_Ac_In = "Select Ac_Date,AD.Delivery_ID,Ac_Quantity " _
                  & " Into #tempSo_Ac" _
                  & " From " & AcBk.Ac_Table & " As Ac " _
                  & " Inner Join (Select Distinct Delivery_ID From #CF_PS_Delivery) As AD On Ac.Delivery_ID=AD.Delivery_ID" _
                  & " Where Product_ID=" & Product_ID & " And Ac_Entity=" & CF_ID & "; "

        Dim Sql_OnWay_Print As String = "" '0公里在途量清单
        ' For deliveries not done, gives shipped minus received, with no receipts counted as 0,
        ' and keeps only nonzero results. For example, 10 shipped and 4 received gives an OnWayQty
        ' of 6.
        Sql_OnWay_Print = "Select Delivery_Out.Delivery_ID, Delivery_Out.Delivery_Qty,SoIn.In_Qty, Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) As OnWayQty " _
                        & " From (" & "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty" _
                               & " From #CF_PS_Delivery As D " _
                               & " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " _
                               & " Where D.Done = 0 " _
                               & " Group By D.Delivery_ID " _
                             & ") As Delivery_Out " _
                        & " Left Join (" & "Select D.Delivery_ID, Sum(Ac_Quantity) As In_Qty" _
                                   & " From #tempSo_Ac As AC " _
                                   & " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID" _
                                   & " Where D.Done = 0 " _
                                   & " Group By D.Delivery_ID" _
                             & ") As SOIn On Delivery_Out.Delivery_ID=SOIn.Delivery_ID" _
                        & " Where Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) <>0 "

        Dim Sql_0gong_InQty As String = "" '0公里实到数量清单
        ' Shipped quantity for each delivery dated on or after FromDate. The final formula takes
        ' these away because they were not yet in transit at the cutoff.
        Sql_0gong_InQty = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty" _
                         & " From #CF_PS_Delivery As D " _
                         & " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " _
                         & " Where D.Delivery_Date>='" & FromDate & "' " _
                         & " Group By D.Delivery_ID "

        Dim Sql_SOMinusSI_M As String = "" '当月0公里发货
        ' Quantity received on or after FromDate. The final formula adds it back, since at the
        ' cutoff it was still in transit.
        Sql_SOMinusSI_M = "Select Ac.Delivery_ID, Sum(Ac_Quantity) As In_Qty" _
                        & " From #tempSo_Ac As AC " _
                        & " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " _
                        & " Where AC.Ac_Date>='" & FromDate & "' " _
                        & " Group By Ac.Delivery_ID "

        Dim Sql_Delivery_Qty As String = "" '所有发货量:截止目前所有总部发往该客户该产品的数量
        ' Total shipped for each delivery, with no date limit. It is shown only as 发货数.
        Sql_Delivery_Qty = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty" _
                           & " From #CF_PS_Delivery As D " _
                           & " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " _
                           & " Group By D.Delivery_ID "

        Dim Sql_SOIn_SWiTime As String = ""
        ' Quantity received before FromDate, shown as 入库数.
        Sql_SOIn_SWiTime = "Select D.Delivery_ID, Sum(Ac_Quantity) As InQty" _
                         & " From #tempSo_Ac As Ac" _
                         & " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " _
                         & " Where AC.Ac_Date<'" & FromDate & "' " _
                         & " Group by D.Delivery_ID "

        Dim Ret_Sql As String
        ' 在途数量 = current open remainder + received after the cutoff − shipped after the cutoff,
        ' and only results above zero are kept. Example: 10 shipped before the cutoff, 4 received
        ' before it and 3 after: 3 + 3 − 0 = 6 in transit at the cutoff. A delivery dated after
        ' the cutoff with 5 shipped and nothing received gives 5 + 0 − 5 = 0, so it is left out.
        Ret_Sql = Sql_SWI_Pre & vbCrLf & Sql_tempShb_Ac & vbCrLf & Sql_Ac_In & vbCrLf _
                & "Select Ad.Delivery_ID, AD.公司, Delivery_Date As 发货日期, TrackNo As 跟踪号, Ori_Delivery.Delivery_Qty As 发货数, Ori_In.InQty As 入库数, " _
                & " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As 在途数量 " _
                & " From (Select Distinct 公司,Delivery_ID, Delivery_Date, TrackNo From #CF_PS_Delivery) As AD " _
                & " Left Join (" & Sql_OnWay_Print & ") As VNow On VNow.Delivery_ID=AD.Delivery_ID " _
                & " Left Join (" & Sql_SOMinusSI_M & ") As AI On AD.Delivery_ID=AI.Delivery_ID " _
                & " Left Join (" & Sql_0gong_InQty & ") As SO On AD.Delivery_ID=SO.Delivery_ID  " _
                & " Left Join (" & Sql_Delivery_Qty & ") As Ori_Delivery On Ori_Delivery.Delivery_ID=AD.Delivery_ID " _
                & " Left Join (" & Sql_SOIn_SWiTime & ") As Ori_In On Ori_In.Delivery_ID=AD.Delivery_ID " _
                & " Where Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) > 0 " _
                & " Order By Delivery_Date"
        Return Ret_Sql
    End Function


    Public Sub ShowDetail_LocalOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DT As DataTable = GetDetail_LocalOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub


    ''' <summary>
    ''' Covers every book of type 业务出库帐 returned for the report window, and returns Nothing when
    ''' there are none. Each book adds a select for titles 657/658 with the Get_CF_CC columns in
    ''' front. Union All keeps rows that are identical across books, because plain Union would merge
    ''' them.
    ''' </summary>
    Public Function GetDetail_LocalOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim BK As List(Of Ac_Book) = Me.iBu.Get_Ac_Books_byType(Ac_Book_Type.业务出库帐, Me.Get_SD, Me.Get_ED)

        If BK.Count = 0 Then Return Nothing

        Dim Sql_LocalOut As String = ""
        For I = 0 To BK.Count - 1
            Dim ABk As Ac_Book = BK(I)
            Dim Sql_LanOut_Each As String = " Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期, Ac_Quantity As 数量 " _
                                            & " From " & ABk.Ac_Table & " As Ac " _
                                            & " Where Ac_Title_ID In (" & 658 & "," & 657 & ") " _
                                            & " And Ac_Date>='" & Me.Get_SD() & "' And Ac_Date<'" & Me.Get_ED() & "' " _
                                            & " And Ac_Entity=" & CF_ID & " And Product_ID=" & Product_ID

            ' The first book starts the string, so the query never begins with a stray Union All.
            If I = 0 Then
                Sql_LocalOut = Sql_LanOut_Each
            Else
                Sql_LocalOut = Sql_LocalOut _
                             & " Union All " _
                             & Sql_LanOut_Each
            End If
        Next

        Return DC.GetTable(Sql_LocalOut, True)
    End Function


    '进仓
    Private Sub ShowDetail_GoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DT As DataTable = GetDetail_GoodIn(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    '进仓
    Private Function GetDetail_GoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        ' Lists the in-window entries for this customer and product under the listed title IDs.
        ' Ac_Quantity is shown as stored, with no Ac_IO sign applied.
        Dim AcBk As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(Me.iBu.ID, CF_ID)
        If AcBk Is Nothing Then Return Nothing

        Dim s_Sql As String
        s_Sql = "Select Ac_Date As 日期,"
        s_Sql &= " Ac_Quantity As 数量 "
        s_Sql &= "  From [" & AcBk.Ac_Table & "] "
        s_Sql &= " Where Ac_Date>='" & Me.Get_SD() & "' And Ac_Date< '" & Me.Get_ED() & "'"
        s_Sql &= " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        s_Sql &= " And Ac_Title_ID In (800,801,804,807,808,809,840,841,843) "
        Return DC.GetTable(s_Sql, True)
    End Function


    '不合格入库
    Private Sub ShowDetail_NotGoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DT As DataTable = GetDetail_NotGoodIn(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    '不合格入库
    Private Function GetDetail_NotGoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        ' Uses title 820 only. The same rows also serve the "本月退件" column through
        ' GetDetailDataTable.
        Dim AcBk As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(Me.iBu.ID, CF_ID)
        If AcBk Is Nothing Then Return Nothing

        Dim s_Sql As String
        s_Sql = "Select Ac_Date As 日期,"
        s_Sql &= " Ac_Quantity As 数量 "
        s_Sql &= "  From [" & AcBk.Ac_Table & "] "
        s_Sql &= " Where Ac_Date>='" & Me.Get_SD() & "' And Ac_Date< '" & Me.Get_ED() & "'"
        s_Sql &= " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        s_Sql &= " And Ac_Title_ID In (820) "
        Return DC.GetTable(s_Sql, True)
    End Function

    Private Sub ShowDetail_GoodOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DT As DataTable = GetDetail_GoodOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Unlike the inbound queries, this one applies the sign -Ac_IO * Ac_Quantity: an entry with
    ''' Ac_IO = -1 and quantity 5 shows as 5, and one with Ac_IO = 1 shows as -5. It also adds the
    ''' company brief as a constant 公司 column.
    ''' </summary>
    Private Function GetDetail_GoodOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim AcBk As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(Me.iBu.ID, CF_ID)
        If AcBk Is Nothing Then Return Nothing

        Dim s_Sql As String
        s_Sql = "Select '" & DC.Y(Me.iBu.Company.Brief) & "' As 公司, Ac_Date As 日期,"
        s_Sql &= " -Ac.Ac_IO * Ac_Quantity As 数量 "
        s_Sql &= "  From [" & AcBk.Ac_Table & "] As Ac "
        s_Sql &= " Where Ac_Date>='" & Me.Get_SD() & "' And Ac_Date< '" & Me.Get_ED() & "'"
        s_Sql &= " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        s_Sql &= " And Ac_Title_ID In (802,805,821) "
        Return DC.GetTable(s_Sql, True)
    End Function

    '备品出库
    Private Sub ShowDetail_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DT As DataTable = GetDetail_BackOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    '备品出库
    Private Function GetDetail_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        ' The same shape as GetDetail_GoodIn, limited to title 811, with quantities shown unsigned
        ' as stored.
        Dim AcBk As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(Me.iBu.ID, CF_ID)
        If AcBk Is Nothing Then Return Nothing

        Dim s_Sql As String
        s_Sql = "Select Ac_Date As 日期,"
        s_Sql &= " Ac_Quantity As 数量 "
        s_Sql &= "  From [" & AcBk.Ac_Table & "] "
        s_Sql &= " Where Ac_Date>='" & Me.Get_SD() & "' And Ac_Date< '" & Me.Get_ED() & "'"
        s_Sql &= " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        s_Sql &= " And Ac_Title_ID In (811) "

        Return DC.GetTable(s_Sql, True)
    End Function

End Class
