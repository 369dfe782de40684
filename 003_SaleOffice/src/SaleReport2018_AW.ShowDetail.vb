' Builds the detail pane of a sales report: grand-total and converted-currency rows for the
' summary grids, cell-enter handlers that drill down from the customer grid (fgCF) to the product
' grid (fgPro) to the detail grid (fgData), and the SQL builders behind the drill-down. Entering a
' fgCF row loads fgPro for that CF_ID, cached in _CF_ID. Entering a fgPro cell maps the column
' name through DicColName_GetDetail or DicColName_GetDetail_CF to a query name, binds the result
' to fgData and formats it. The column-description box keeps the column name in its Tag and an
' edited flag in ColDesChanged, which is saved on focus loss. Each GetDetail_ function takes
' (CF_ID, PS_ID) and returns a DataTable built from account-book tables.
Imports DataControl
Imports C1.Win.C1FlexGrid
Imports ERP
Imports C1_Common.CCommon

Partial Public Class SaleReport2018_AW

    ' Public WithEvents PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel  ' repeat; declared in SaleReport2018_AW.vb (property)

    Public Sub MainSubTotal(ByVal f As C1FlexGrid)
        ' Existing subtotal rows are cleared first so repeated calls don't stack totals.
        ' The RMB row is a plain row below the grand total, so it is removed here as well.
        Dim iLast As Integer = f.Rows.Count - 1
        ' The row above must be a subtotal node, so only a row appended after the grand total is
        ' removed, not a data row whose customer is "人民币"; the count check keeps iLast - 1 inside
        ' the grid.
        If iLast > f.Rows.Fixed AndAlso f.Rows(iLast - 1).IsNode AndAlso "人民币".Equals(f.Rows(iLast)("客户")) Then
            f.Rows.Remove(iLast)
        End If
        f.Subtotal(AggregateEnum.Clear)
        f.SubtotalPosition = SubtotalPositionEnum.BelowData
        ' No grouping column (-1), so one grand-total node with caption "合计" goes in column 2, and
        ' the loop below sums columns 3 to the last into that row.
        f.Subtotal(AggregateEnum.None, -1, -1, 2, "合计")
        For I = 3 To f.Cols.Count - 1
            f.Subtotal(AggregateEnum.Sum, -1, -1, I)
        Next
        ' With BelowData the grand total is the last row, and labelling its 客户 cell lets
        ' Add_Or_Update_MoneyExchange_Row find it.
        f.Rows(f.Rows.Count - 1)("客户") = "合计"

        ' Runs after the subtotals so the converted row is never added into the sums.
        Add_Or_Update_MoneyExchange_Row(f)
    End Sub

    Sub Add_Or_Update_MoneyExchange_Row(ByVal f As C1FlexGrid)
        'Add RMB line
        If ShowCurrency.f_CID = 1 Then Return  ' 不需要转换

        ' The last row is either the grand total, where a new "人民币" row is appended and the total
        ' becomes the source, or an existing "人民币" row, which is refilled from the total above it;
        ' any other last row leaves ActRow Nothing and the method returns.
        Dim iRMB_Row As Row = f.Rows(f.Rows.Count - 1)
        Dim ActRow As Row = Nothing
        If iRMB_Row("客户") = "合计" Then
            Dim iRow = f.Rows.Add
            iRow("客户") = "人民币"
            ActRow = iRMB_Row
            iRMB_Row = iRow
        ElseIf iRMB_Row("客户") = "人民币" Then
            ActRow = f.Rows(f.Rows.Count - 2)
        End If

        If ActRow Is Nothing Or iRMB_Row Is Nothing Then Return

        ' 从 列第五的位置 上，开始到最后一列，判断 列名 是否有含有 金额的，有的话， 乘以汇率，得到人民币值
        For I = 5 To f.Cols.Count - 1
            ' Column headers are read from fixed row 2.
            Dim ColName As String = f(2, I)
            ' Only amount-like headers are converted; quantity columns stay blank in the RMB row.
            ' For example, a total of 1,000 at a rate of 7 gives 7,000.
            If ColName.Contains("金额") Or ColName.Contains("款") Or ColName.Contains("票") Then
                ' Empty or non-numeric totals are skipped, so those cells keep their old value.
                If IsNumeric(ActRow(I)) Then iRMB_Row(I) = ActRow(I) * ShowCurrency.f_RMB_Rate
            End If
        Next

    End Sub

    ''' <summary>
    ''' Clears old subtotals and adds a grand total captioned in 客户图号, which also becomes the tree
    ''' column. It then sums every column from 上月结余 to the end, except the two unit-price columns.
    ''' </summary>
    Public Sub CFSubTotal(ByVal f As C1FlexGrid)
        f.Subtotal(AggregateEnum.Clear)
        If f.Cols.Contains("客户图号") Then
            Dim Col As Integer = f.Cols("客户图号").Index
            f.Tree.Column = Col
            f.SubtotalPosition = SubtotalPositionEnum.BelowData
            f.Subtotal(AggregateEnum.None, -1, -1, Col, "合计")
        End If

        If f.Cols.Contains("上月结余") Then
            Dim FirstCol As Integer = f.Cols("上月结余").Index
            For I = FirstCol To f.Cols.Count - 1
                If f.Cols(I).Name <> "不含税单价" And f.Cols(I).Name <> "含税单价" Then
                    f.Subtotal(AggregateEnum.Sum, -1, -1, I)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Detaches both EnterCell handlers, so moving the current cell no longer loads fgPro or the
    ''' detail grid.
    ''' </summary>
    Public Sub Remove_Fg_Handle()
        RemoveHandler fgCF.EnterCell, AddressOf fgCF_EnterCell
        RemoveHandler fgPro.EnterCell, AddressOf fgPro_EnterCell
    End Sub

    Private Sub fgCF_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgCF.EnterCell
        If (TypeOf (sender) Is C1FlexGrid) Then
            ' A current row without a positive CF_ID is ignored.
            Dim iCF_ID As Long = Get_Current_Row_ID(fgCF, "CF_ID")
            If iCF_ID > 0 Then
                ' fgPro is reloaded only when the customer row changes, not on every column move
                ' within the same row.
                If _CF_ID <> iCF_ID Then
                    ShowPart_fgPro(iCF_ID)
                    _CF_ID = iCF_ID
                End If

                Try

                    ' Moves fgPro to the column of the same name, so the user stays on the same
                    ' measure when switching grids.
                    If fgCF.Col > 0 Then
                        Dim iColName As String = fgCF.Cols(fgCF.Col).Name
                        If fgPro.Cols.Contains(iColName) Then
                            fgPro.Col = fgPro.Cols(iColName).Index
                        End If
                    End If
                Catch ex As Exception


                End Try
            End If
        End If

    End Sub


    Private Sub fgPro_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgPro.EnterCell
        ' sender 是 fgPro 的 grid 控件，满足条件才查看并显示该单元格的Detail数据
        If Not (TypeOf (sender) Is C1FlexGrid) Then Return
        Dim iGrid As C1FlexGrid = sender
        ' Column 0 and rows 0–2 are headers (row 0–2 text forms ColDes below), so header clicks
        ' show nothing.
        If iGrid.Col <= 0 Or iGrid.Row <= 2 Then Return
        If iGrid.DataSource Is Nothing Then Return
        If iGrid.Rows.Count <= iGrid.Row Then Return
        If Not iGrid.Cols.Contains("CF_ID") Then Return
        ' Both CF_ID and PS_ID must be non-null and non-zero; such rows leave the detail grid and
        ' description box unchanged.
        If IsDBNull(iGrid(iGrid.Row, "CF_ID")) Then Return
        If iGrid(iGrid.Row, "CF_ID") = 0 Then Return
        If IsDBNull(iGrid(iGrid.Row, "PS_ID")) Then Return
        If iGrid(iGrid.Row, "PS_ID") = 0 Then Return ' 不是一个有效的产品id

        Dim CF_ID As Integer = iGrid(iGrid.Row, "CF_ID")
        Dim PS_ID As Integer = iGrid(iGrid.Row, "PS_ID")
        Dim ColName As String = iGrid.Cols(iGrid.Col).Name
        ' Joins the three header rows, e.g. "A/B/C".
        Dim ColDes As String = iGrid(0, iGrid.Col) & "/" & iGrid(1, iGrid.Col) & "/" & iGrid(2, iGrid.Col)

        CommonShowDetail(ColName, CF_ID, PS_ID)
        PanelDetailDes.Text = "列注释：" & ColDes
        ' The stored description is loaded and the column name kept in Tag, so the LostFocus
        ' handler knows which column to save.
        Dim DesText As String = t_Sale_Report_Col_Des.Get_Col_Des(ColName)
        _txtColDes.Text = DesText
        _txtColDes.Tag = ColName
        ' Must come after setting Text, because that assignment raises TextChanged and sets the
        ' flag to True.
        ColDesChanged = False
    End Sub

    Private Sub _txtColDes_LostFocus(sender As Object, e As EventArgs) Handles _txtColDes.LostFocus
        ' Saves only after an edit since the last load, and only when both the name and text are
        ' non-empty, so clearing the box never overwrites a stored description.
        If ColDesChanged = False Then Return
        Dim ColName As String = _txtColDes.Tag
        Dim ColDes As String = _txtColDes.Text
        If ColName <> "" And ColDes <> "" Then
            t_Sale_Report_Col_Des.Update_Col_Des(ColName, ColDes)
        End If
    End Sub
    Private Sub _txtColDes_TextChanged(sender As Object, e As EventArgs) Handles _txtColDes.TextChanged
        ' Set by user edits and by the programmatic load; fgPro_EnterCell resets it right after
        ' loading.
        ColDesChanged = True
    End Sub

    Sub CommonShowDetail(ByVal ColName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim SP As String
        Dim Dt As DataTable = Nothing
        ' The per-product map is checked first and gets both IDs; the customer-level map gets
        ' CF_ID only. A column in neither leaves Dt as Nothing, which empties the grid.
        If DicColName_GetDetail.ContainsKey(ColName) Then
            SP = DicColName_GetDetail(ColName)
            Dt = Exe_Query_By_Func_Name(SP, CF_ID, PS_ID)
        ElseIf DicColName_GetDetail_CF.ContainsKey(ColName) Then
            SP = DicColName_GetDetail_CF(ColName)
            Dt = Exe_Query_By_Func_Name(SP, CF_ID)
        End If
        ' Unbinding and clearing merges before rebinding keeps merged ranges from the previous
        ' table off the new rows.
        fgData.DataSource = Nothing
        fgData.MergedRanges.Clear()
        fgData.DataSource = Dt
        FormatDetailCommon()
    End Sub

    Sub FormatDetailCommon()
        ' Thousands separators with up to two decimals, e.g. 1234567.5 shows as 1,234,567.5.
        cfg_Format_Columns(fgData, "金额,未支付金额,含税金额,关联金额", "###,###,###,###,###,##0.##")
        cfg_Format_Columns(fgData, "数量", "###,###,###,###,###,##0.##")
        cfg_Format_Columns(fgData, "原批次数量,剩余数量,发货数,原数量,在途数量,已开票数,本月开票数,未开票数,开票数量", "###,###,###,###,###,##0.##")

        ' Custom merging uses only the ranges MergeCol adds, which are recomputed on each load
        ' after clearing.
        fgData.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

        fgData.MergedRanges.Clear()
        MergeCol(fgData, 1, "事业部,客户,生产基地,科目")
        ' Hides 生产基地 when it has no values.
        cfg_Hide_Columns_Empty(fgData, "生产基地")
        cfg_Hide_Columns(fgData, "SV_ID,Delivery_ID,CII_ID", False)

        C1_Common.CCommon.SetSuggestMergeRowWidth(fgData, fgData.Styles.Normal, "事业部,客户,生产基地,科目")

        fgData.SubtotalPosition = SubtotalPositionEnum.BelowData
        ' Appends sums below the data for the listed quantity and amount columns that exist.
        Basic_SubTotalSum(fgData, "数量,金额,剩余数量,原数量,已开票数,未开票数,本月开票数,开票数量,未支付金额,含税金额,关联金额,在途数量", True)
    End Sub

    Function GetDetail_InvLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        '历史库存
        Dim SD As Date = Me.Get_SD
        ' Opening lot balance: signed movements (Ac_IO*Ac_Quantity) for the listed status IDs
        ' dated before Get_SD are summed per lot. HAVING drops lots that net to zero (e.g. +100
        ' in, −100 out), and only lots whose Des_ID is the customer are kept.
        Dim mSQL As String = "select " & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量," & _
                " LotStatus.LotStatus As 状态,L.LotDescription As 描述 from " & _
                " (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty" & _
                " From [" & iBook.Ac_Table & "] " & _
                " Where (Status_ID=101" & _
                " Or Status_ID=106 Or Status_ID=107" & _
                " Or Status_ID=102) " & _
                " And Ac_Date< '" & SD & _
                "' And PS_ID= " & PS_ID & "" & _
                " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                " Where L.Des_ID=" & CF_ID

        ' Union
        Dim Year_Mo As Integer = DC.GetLM_Ye(New Date(Me.Ye, Me.Mo, 1)) ' 获取上个月的年份
        ' Passing the previous month makes SQL_Detail_OnWay_Detail_V3 use the first day of the
        ' report month as its cutoff, giving in-transit stock at that point.
        Dim iMo As Integer = DC.GetLM_Mo(New Date(Me.Ye, Me.Mo, 1)) ' 获取上个月的月份
        Dim iDt As DataTable = DC.GetTable(SQL_Detail_OnWay_Detail_V3(Year_Mo, iMo, CF_ID, PS_ID), True) ' 获取上个月就需要得到的数据
        Dim iDt2 As DataTable = DC.GetTable(mSQL, True)
        ' Each in-transit row is reshaped into the lot layout: ship date as 入库日期, shipped qty as
        ' 原批次数量, in-transit qty as 剩余数量, status "在途", tracking number as 描述. iDt2 must have 事业部
        ' and 客户 columns, or these assignments throw.
        For I = 0 To iDt.Rows.Count - 1
            Dim iRow As DataRow = iDt.Rows(I)
            Dim iNewRow As DataRow = iDt2.NewRow
            iNewRow("事业部") = iRow("事业部")
            iNewRow("客户") = iRow("客户")
            iNewRow("入库日期") = iRow("发货日期")
            iNewRow("原批次数量") = iRow("发货数")
            iNewRow("剩余数量") = iRow("在途数量")
            iNewRow("状态") = "在途"
            iNewRow("描述") = iRow("跟踪号")
            iDt2.Rows.Add(iNewRow)
        Next

        Return iDt2
    End Function

    ''' <summary>
    ''' 查找在途库存，下月初的在途库存
    ''' </summary>
    ''' <param name="Y"></param>
    ''' <param name="M"></param>
    ''' <param name="CF_ID"></param>
    ''' <param name="PS_ID"></param>
    ''' <returns></returns>
    Function SQL_Detail_OnWay_Detail_V3(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String
        ' Cutoff is the first day of the month after (Y, M); e.g. M = 3 gives the first of month
        ' 4.
        Dim dt_NextM_First As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))

        Dim mSQL As String
        Dim sqlCF_ID_Delivery As String
        ' Candidate deliveries come from three sources: open deliveries for this customer,
        ' deliveries with 801 postings on or after the cutoff, and deliveries dated on or after
        ' the cutoff. Later activity has to be rolled back to rebuild the balance at the cutoff.
        sqlCF_ID_Delivery = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID" & _
            " From Account_Delivery As AD " & _
            " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
            " Where ADS.CF_ID=" & CF_ID & _
            " And Isnull(AD.Done,0)=0 " & _
            " And ADS.Ac_Title_ID In (657,658) " & _
            " And AD.Bu_ID=" & iBu.ID
        mSQL = sqlCF_ID_Delivery
        Dim sqlSo_Borrow_Delivery As String
        sqlSo_Borrow_Delivery = "Select Distinct Ac.Delivery_ID,ADS.Ac_Book_ID" & _
            " From " & iBook.Ac_Table & " As AC " & _
            " Inner Join Account_Delivery_Sheet As ADS On AC.Delivery_ID=ADS.Delivery_ID " & _
            " Where Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID & _
            " And Ac.Ac_Title_ID=801" & _
            " And Isnull(Ac.Delivery_ID,0) > 0" & _
            " And AC.Ac_Date>='" & dt_NextM_First & "' "

        ' UNION removes duplicate (Delivery_ID, Ac_Book_ID) pairs between the sets.
        mSQL &= " Union " & vbNewLine & sqlSo_Borrow_Delivery
        Dim sqlSoInserted_Delivery As String
        sqlSoInserted_Delivery = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID" & _
            " From Account_Delivery As AD " & _
            " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
            " Where ADS.CF_ID=" & CF_ID & _
            " And AD.Delivery_Date>='" & dt_NextM_First & "'" & _
            " And ADS.Ac_Title_ID In (657,658) " & _
            " And AD.Bu_ID=" & iBu.ID
        mSQL &= " Union " & vbNewLine & sqlSoInserted_Delivery

        ' This query runs now, only to learn which books hold the delivery postings; the rest is
        ' returned as SQL text.
        Dim dtAc_Books As List(Of Object) = DC.Get_Distinct_IDs(DC.GetTable(mSQL, True), "Ac_Book_ID")

        ' One row per delivery sheet line (SID), so a Delivery_ID can repeat; later subqueries use
        ' SELECT DISTINCT on Delivery_ID for that reason.
        Dim mSqlPrepareData As String = "Select Dx.Delivery_ID,Isnull(AD.Done,0) As Done," & _
            " AD.Delivery_Date, ADS.SID, AD.TrackNo Into #CF_PS_Delivery" & _
            " From (" & mSQL & ") As Dx " & _
            " Inner Join Account_Delivery As AD On Dx.Delivery_ID=AD.Delivery_ID " & _
            " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & _
            " Where ADS.CF_ID=" & CF_ID & _
            " And ADS.Ac_Title_ID In (657,658) " & _
            " And AD.Bu_ID=" & iBu.ID & _
            "; " & vbNewLine
        Dim mSql_Inserting As String = ""
        ' Drop-then-create gives one #tempShb_Ac that each book's INSERT below adds to.
        mSql_Inserting &= " if object_id('tempdb..#tempShb_Ac') is not null "
        mSql_Inserting &= " drop table #tempShb_Ac ; "
        mSql_Inserting &= " Create Table #tempShb_Ac (Ac_Date datetime, Delivery_ID bigint, SID  bigint, " & _
            "Ac_Quantity decimal(19,2)); "

        ' One INSERT per book found above. With no books, the table stays empty and shipped
        ' quantities come out null.
        If dtAc_Books.Count > 0 Then
            For I = 0 To dtAc_Books.Count - 1
                Dim iBook_ID As Long = dtAc_Books(I)
                Dim sBook As String = iBu.Get_Ac_Book_ByID(iBook_ID).Ac_Table
                mSql_Inserting &= "Insert Into #tempShb_Ac (Ac_Date,Delivery_ID,SID,Ac_Quantity) " & _
                    " Select Ac_Date,D.Delivery_ID,D.SID,Ac_Quantity" & _
                    " From " & sBook & " As Ac " & _
                    " Inner Join #CF_PS_Delivery AS D On D.SID=Ac.SID And D.Delivery_ID=Ac.Delivery_ID " & _
                    " Where Ac.PS_ID=" & PS_ID & " ; "
            Next
        End If

        Dim mSql_SoInserting As String = ""
        ' Receipt side: postings in the main book for the same deliveries, product and customer.
        mSql_SoInserting = "Select Ac_Date,AD.Delivery_ID,Ac_Quantity Into #tempSo_Ac From " & _
            iBook.Ac_Table & " As Ac " & _
            " Inner Join (Select Distinct Delivery_ID From #CF_PS_Delivery) As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
            " Where PS_ID=" & PS_ID & _
            " And Ac_Entity=" & CF_ID & _
            "; "

        Dim mSql_First As String = ""


        Dim mSQLSelectOnWayNow As String = ""
        ' Shipped quantity per open delivery.
        mSQLSelectOnWayNow = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
            " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " & _
            " Where D.Done = 0 " & _
            " Group By D.Delivery_ID "

        Dim mSQLInserted_Now As String = "Select D.Delivery_ID, Sum(Ac_Quantity) As In_Qty" &
            " From #tempSo_Ac As AC " &
            " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
            " Where D.Done = 0 " & _
            " Group By D.Delivery_ID "

        ' Shipped minus received per open delivery, keeping non-zero results; e.g. 100 shipped and
        ' 60 received leaves 40.
        mSql_First = "Select Delivery_Out.Delivery_ID, Delivery_Out.Delivery_Qty,SoIn.In_Qty," &
                     " Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) As OnWayQty " &
                     " From (" & mSQLSelectOnWayNow & ") As Delivery_Out " &
                     " Left Join (" & mSQLInserted_Now & ") As SOIn On Delivery_Out.Delivery_ID=SOIn.Delivery_ID " &
                     " Where Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) <>0 "

        Dim sqlSelect_Delivery As String = ""

        ' Shipped on or after the cutoff.
        sqlSelect_Delivery = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " &
            " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " &
            " Where D.Delivery_Date>='" & dt_NextM_First & "' " &
            " Group By D.Delivery_ID "

        ' Received on or after the cutoff.
        Dim sqlSelect_InsertBack As String = "Select Ac.Delivery_ID, Sum(Ac_Quantity) As In_Qty" &
            " From #tempSo_Ac As AC " &
            " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " &
            " Where AC.Ac_Date>='" & dt_NextM_First & "' " &
            " Group By Ac.Delivery_ID "

        Dim sqlSelect_Delivery_Origin As String = "" '原数量
        ' All shipped, shown as 发货数.
        sqlSelect_Delivery_Origin = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " &
            " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " &
            " Group By D.Delivery_ID "

        Dim sqlSelect_InsertBack_Origin As String = "" '原入库量
        ' Received before the cutoff, shown as 入库数.
        sqlSelect_InsertBack_Origin = "Select D.Delivery_ID, Sum(Ac_Quantity) As InQty" &
            " From #tempSo_Ac As Ac " &
            " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " &
            " Where AC.Ac_Date<'" & dt_NextM_First & "' " &
            " Group by D.Delivery_ID "


        ' In-transit at the cutoff is current in-transit plus later receipts minus later
        ' shipments; e.g. 40 + 30 − 20 = 50. Only positive results are kept. The temp-table setup
        ' and final SELECT form one batch, so they must run as a single command.
        Dim rSQL As String = mSqlPrepareData & vbNewLine & _
                             mSql_Inserting & vbNewLine & _
                             mSql_SoInserting & _
            vbNewLine & "Select " & Get_CF_CC(CF_ID) & "Ad.Delivery_ID, Delivery_Date As 发货日期, " & _
            "TrackNo As 跟踪号, Ori_Delivery.Delivery_Qty As 发货数, Ori_In.InQty As 入库数,  " & _
            "Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As 在途数量 " & _
            " From (Select Distinct Delivery_ID, Delivery_Date, TrackNo From #CF_PS_Delivery) As AD " & _
            " Left Join (" & mSql_First & ") As VNow On VNow.Delivery_ID=AD.Delivery_ID " & _
                          " Left Join (" & sqlSelect_InsertBack & ") As AI On AD.Delivery_ID=AI.Delivery_ID " & _
                          " Left Join (" & sqlSelect_Delivery & ") As SO On AD.Delivery_ID=SO.Delivery_ID  " & _
                          " Left Join (" & sqlSelect_Delivery_Origin & ") As Ori_Delivery On Ori_Delivery.Delivery_ID=AD.Delivery_ID " & _
                          " Left Join (" & sqlSelect_InsertBack_Origin & ") As Ori_In On Ori_In.Delivery_ID=AD.Delivery_ID " & _
            " Where Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) > 0 " &
            " Order By Delivery_Date"

        Return rSQL


    End Function


    Function GetDetail_Inv_Onway(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable

        ' Uses the report month, so the cutoff is the first day of the next month.
        Return DC.GetTable(SQL_Detail_OnWay_Detail_V3(Me.Ye, Me.Mo, CF_ID, PS_ID), True)
    End Function

    ' 工厂退 客户 返库
    Function GetDetail_LocalOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        ' Product-type books for the period; with none, Nothing is returned and the detail grid is
        ' emptied.
        Dim dtBooks As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.Product, Me.Get_SD, Me.Get_ED)
        If dtBooks.Count = 0 Then
            Return Nothing
        End If

        Dim mSQL As String = ""
        For i = 0 To dtBooks.Count - 1
            Dim curBook As Ac_Book = dtBooks(i)
            ' Postings under titles 657 and 658 within [Get_SD, Get_ED) for this customer and
            ' product. UNION ALL keeps identical rows from different books.
            Dim sub_Sql As String = " Select " & Get_CF_CC(CF_ID) & "'成品库' As 帐, Ac.Ac_Date As 日期, Ac_Title.Ac_Title As 科目," & _
                " Ac.Ac_Quantity As 数量, Ac.Ac_Remark As 备注 " & _
                " From " & curBook.Ac_Table & " As Ac " & _
                DC.Join("Ac", "Ac_Title", "Ac_Title_ID") & _
                " Where Ac.Ac_Title_ID In (658,657) " & _
                " And Ac.Ac_Date>='" & Me.Get_SD & "' And Ac.Ac_Date<'" & Me.Get_ED & "'" & _
                " And Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID
            If i = 0 Then
                mSQL = sub_Sql
            Else
                mSQL &= " Union All " & sub_Sql
            End If

        Next
        Return DC.GetTable(mSQL, True)
    End Function

    Function GetDetail_GoodIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        ' Signed quantities under titles 801 and 804 in the main book within the report period.
        Dim mSQL As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
        mSQL &= " dbo.Get_Title(Ac_Title_ID) As 科目, Ac_IO*Ac_Quantity As 数量, Ac_Remark As 备注 "
        mSQL &= "  From [" & iBook.Ac_Table & "] "
        mSQL &= " Where Ac_Date>='" & Me.Get_SD & "' And Ac_Date< '" & Me.Get_ED & "'"
        mSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
        mSQL &= " And Ac_Title_ID In (801,804) "
        Return DC.GetTable(mSQL, True)
    End Function
    Function GetDetail_OtherIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        ' Same shape as GetDetail_GoodIn but for titles 800 and 809.
        Dim mSQL As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
        mSQL &= " dbo.Get_Title(Ac_Title_ID) As 科目, Ac_IO*Ac_Quantity As 数量, Ac_Remark As 备注 "
        mSQL &= "  From [" & iBook.Ac_Table & "] "
        mSQL &= " Where Ac_Date>='" & Me.Get_SD & "' And Ac_Date< '" & Me.Get_ED & "'"
        mSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
        mSQL &= " And Ac_Title_ID In (800,809) "
        Return DC.GetTable(mSQL, True)
    End Function

    ' 工厂退 公司 回库
    Function GetDetail_CF_ReturnToCompany(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim dtBooks As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.Product, Me.Get_SD, Me.Get_ED)
        If dtBooks.Count = 0 Then
            Return Nothing
        End If

        Dim mSQL As String = ""

        For i = 0 To dtBooks.Count - 1
            Dim curBook As Ac_Book = dtBooks(i)
            ' Sign is reversed: a posting with Ac_IO = −1 and quantity 5 shows as 5.
            Dim sub_sql As String = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,(-Ac_IO*Ac_Quantity) As 数量, Ac_Remark As 备注" & _
                " From " & curBook.Ac_Table & " As Ac " & _
                " Where Ac_Title_ID In (606) " & _
                " And Ac_Date>='" & Me.Get_SD & "' And Ac_Date<'" & Me.Get_ED & "'" & _
                " And Ac_Entity=" & CF_ID & " And PS_ID=" & PS_ID
            If i = 0 Then
                mSQL = sub_sql
            Else
                mSQL &= " Union All " & sub_sql
            End If
        Next
        Return DC.GetTable(mSQL, True)
    End Function

End Class
