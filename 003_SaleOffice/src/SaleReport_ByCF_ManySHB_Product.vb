' Builds a sales, stock and receivables report per customer and product across several account
' books. It runs SaleReport_ByCF_Product once per book and folds every further book's table into
' the first book's table, then sets up, merges and audits that table in a C1FlexGrid. Callers
' first set the warehouse, business unit, book list and grids through the properties, then call
' Real_Time_Stat_Sale or Real_Time_Stat_Inv_Too_Much, which also store the year and month that the
' later detail queries reuse. The ShowDetail methods and the check routines run named detail
' queries once per book and stack the results, either binding them to the detail DataGridView or
' comparing their sums with report cells. Customer-level totals are repeated on every row of a
' customer, and Merge_Data merges those columns by CF_ID for display.
Imports C1.Win.C1FlexGrid
Imports C1_Common.CCommon
Imports DataControl.AA
Imports DataControl.DC
Imports ERP

Public Class SaleReport_ByCF_ManySHB_Product
    Dim Wa As ERP.WareHouse
    Dim AW As ERP.t_Awarehouse
    Dim iBook As ERP.Ac_Book
    ''' <summary>
    ''' Book list that drives every per-book loop: one entry takes the single-book path, more than
    ''' one entry takes the merge path, and an empty list or Nothing makes the statistics methods
    ''' return Nothing.
    ''' </summary>
    Dim iBooks As List(Of ERP.Ac_Book)
    Dim iBu As ERP.Bu
    Dim dgvRDetail As DataGridView
    ''' <summary>
    ''' Report grid shared by the fgReport property, so fgReport and fgMR refer to the same object
    ''' throughout this class.
    ''' </summary>
    Dim fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Dim fgInvTM As C1.Win.C1FlexGrid.C1FlexGrid
    Dim lbl As C1.Win.C1Ribbon.RibbonLabel
    Public Property Warehouse As ERP.WareHouse
        Get
            Return Wa
        End Get
        Set(ByVal Value As ERP.WareHouse)
            Wa = Value
        End Set
    End Property
    Public Property AWarehouse As ERP.t_Awarehouse
        Get
            Return AW
        End Get
        Set(ByVal Value As ERP.t_Awarehouse)
            AW = Value
        End Set
    End Property
    Public Property Bu As ERP.Bu
        Get
            Return iBu
        End Get
        Set(ByVal Value As ERP.Bu)
            iBu = Value
        End Set
    End Property
    Public Property Ac_Book As ERP.Ac_Book
        Get
            Return iBook
        End Get
        Set(ByVal Value As ERP.Ac_Book)
            iBook = Value
        End Set
    End Property
    Public Property Ac_Books As List(Of ERP.Ac_Book)
        Get
            Return iBooks
        End Get
        Set(ByVal Value As List(Of ERP.Ac_Book))
            iBooks = Value
        End Set
    End Property
    Public Property fgReport As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal Value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = Value
        End Set
    End Property
    Public Property fgInvTooMuch As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgInvTM
        End Get
        Set(ByVal Value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgInvTM = Value
        End Set
    End Property
    Public Property DgvDetail As System.Windows.Forms.DataGridView
        Get
            Return dgvRDetail
        End Get
        Set(ByVal Value As System.Windows.Forms.DataGridView)
            dgvRDetail = Value
        End Set
    End Property
    '显示Label
    Public Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Get
            ' Returns through the property-name assignment; the label holds the row-progress text
            ' during CheckReportWithDetailSum.
            ShowCellInfoLabel = lbl
        End Get
        Set(ByVal Value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = Value
        End Set
    End Property
    ''' <summary>
    ''' Period used by every later detail query; it starts at today's year and month and is replaced
    ''' on each statistics call.
    ''' </summary>
    Dim Ye As Integer = Year(Today)
    Dim Mo As Integer = Month(Today)
    ''' <summary>
    ''' Set by CheckReportWithDetailSum_Stop and read once per row by the check loop, so a stop
    ''' takes effect before the next row starts.
    ''' </summary>
    Dim _CheckDetailStop As Boolean = False
    Private Property CheckDetailStop As Boolean
        Get
            Return _CheckDetailStop
        End Get
        Set(ByVal value As Boolean)
            _CheckDetailStop = value
        End Set
    End Property
    ''' <summary>
    ''' Entry point for the sales report. It stores the period before delegating so the ShowDetail
    ''' and check methods query the same month later.
    ''' </summary>
    Public Function Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Ye = _Ye
        Mo = _Mo

        ' An out-of-range month or year makes the Date constructor throw here, before the book
        ' list is checked.
        GetLM_Ye(New Date(Ye, Mo, 1))
        GetLM_Mo(New Date(Ye, Mo, 1))
        ' With no book list there is nothing to query, and the caller gets Nothing instead of an
        ' empty table.
        If iBooks Is Nothing Then Return Nothing

        If iBooks.Count = 1 Then
            Return One_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)
        ElseIf iBooks.Count > 1 Then
            Return More_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Single-book case: the result of SaleReport_ByCF_Product is returned unchanged, with the Bu
    ''' property of this object rather than the book's own Bu.
    ''' </summary>
    Private Function One_Ac_Book_Stat(ByVal Ye As Integer, ByVal Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Dim S As New SaleReport_ByCF_Product
        S.Warehouse = Warehouse
        S.AWarehouse = AWarehouse
        S.Bu = iBu
        S.Ac_Book = iBooks(0)
        S.DgvDetail = DgvDetail
        S.fgReport = fgReport
        Return S.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)

    End Function
    ''' <summary>
    ''' Runs the report once per book, each with that book's own Bu, then merges tables 2..n into
    ''' the first table, which is changed in place and returned. Product rows with a matching CF_ID
    ''' and Product_ID are added column by column. New products are placed next to their customer's
    ''' rows. The customer-level total columns are added once per customer per source table.
    ''' </summary>
    Private Function More_Ac_Book_Stat(ByVal Ye As Integer, ByVal Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Dim ABooks As New List(Of SaleReport_ByCF_Product)
        Dim DTs As New List(Of DataTable)
        For i As Integer = 0 To iBooks.Count - 1
            Dim S As New SaleReport_ByCF_Product
            S.Warehouse = Warehouse
            S.AWarehouse = AWarehouse
            S.Bu = iBooks(i).Bu
            S.Ac_Book = iBooks(i)
            S.DgvDetail = DgvDetail
            S.fgReport = fgReport
            Dim DT As DataTable = S.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
            DTs.Add(DT)
        Next
        ' The first book's table becomes the accumulator, so its column set, row order and
        ' non-summed columns such as names and prices win.
        Dim T As DataTable = DTs(0)
        Dim CFIDs As List(Of Integer)
        For i As Integer = 1 To DTs.Count - 1
            Dim DT2 As DataTable = DTs(i)
            ' Reset for each source table: it records which customers have already had this
            ' table's totals added, so that each further book adds them once per customer.
            CFIDs = New List(Of Integer)
            For i2 As Integer = 0 To DT2.Rows.Count - 1
                Dim R As DataRow = DT2.Rows(i2)
                Dim CF_ID As Integer = R("CF_ID")
                ' An empty project name still takes part in the project lookup below, so rows
                ' without a project group with other rows that have none.
                Dim ProjectName As String = Isnull(R("项目"), "")
                'Project_ID可能是0，Product_ID、Prepare_ID 、 Contract_ID 可能是0
                Dim Product_ID As Integer = R("Product_ID")
                ' Looks for the same customer and product already in the accumulator; when found,
                ' its quantities and amounts are added to it rather than a new row being added.
                Dim G As DataRow = Find_In_Table_First_Row(T, "CF_ID,Product_ID", CF_ID, Product_ID)
                If G Is Nothing Then
                    ' First row of this customer in the accumulator. It is read before any insert,
                    ' so it still holds the totals from before this row.
                    Dim NR As DataRow = Find_In_Table_First_Row(T, "CF_ID", CF_ID)
                    If NR Is Nothing Then
                        AppendRow(T, R)
                        CFIDs.Add(CF_ID)
                    Else
                        Dim LII_P As Integer = GetLastIndexOfRow(T, "CF_ID", CF_ID, "项目", ProjectName)
                        Dim LII_C As Integer = GetLastIndexOfRow(T, "CF_ID", CF_ID)

                        ' Any index of zero or above counts as a project match. Otherwise the row
                        ' goes after the customer's last row.
                        If LII_C = -1 And LII_P = -1 Then
                            AppendRow(T, R)
                        Else
                            If LII_P >= 0 Then
                                InsertRow(T, R, LII_P + 1)
                            Else
                                InsertRow(T, R, LII_C + 1)
                            End If
                        End If
                        ' Only the first row of a customer in each source table contributes its
                        ' totals; for later rows of that customer the totals already added are
                        ' just spread again.
                        If CFIDs.Contains(CF_ID) = False Then
                            Dim Ds() As DataRow = T.Select("CF_ID=" & CF_ID)
                            Dim SumR As DataRow = T.NewRow
                            ' The base comes from the pre-existing customer row, not from each row
                            ' in Ds, because the row just placed from R already carries R's own
                            ' totals and would double them. Example: the customer shows 库存金额汇总 100
                            ' and R brings 40, so every row of the customer gets 140.
                            CopyRow(NR, SumR)
                            For I1 As Integer = 0 To Ds.Length - 1
                                Ds(I1)("库存金额汇总") = PlusNullable(SumR("库存金额汇总"), R("库存金额汇总"))
                                Ds(I1)("结余金额汇总") = PlusNullable(SumR("结余金额汇总"), R("结余金额汇总"))
                                Ds(I1)("应收款上月结余") = PlusNullable(SumR("应收款上月结余"), R("应收款上月结余"))
                                Ds(I1)("本月票额") = PlusNullable(SumR("本月票额"), R("本月票额"))
                                Ds(I1)("转账") = PlusNullable(SumR("转账"), R("转账"))
                                Ds(I1)("承兑") = PlusNullable(SumR("承兑"), R("承兑"))
                                Ds(I1)("三包罚款") = PlusNullable(SumR("三包罚款"), R("三包罚款"))
                                Ds(I1)("应收款本月结余") = PlusNullable(SumR("应收款本月结余"), R("应收款本月结余"))

                                Ds(I1)("本月出库金额汇总") = PlusNullable(SumR("本月出库金额汇总"), R("本月出库金额汇总"))
                                Ds(I1)("期初未结算金额汇总") = PlusNullable(SumR("期初未结算金额汇总"), R("期初未结算金额汇总"))
                                Ds(I1)("累计出库金额") = PlusNullable(SumR("累计出库金额"), R("累计出库金额"))
                                Ds(I1)("累计结算金额汇总") = PlusNullable(SumR("累计结算金额汇总"), R("累计结算金额汇总"))
                                Ds(I1)("累计回款") = PlusNullable(SumR("累计回款"), R("累计回款"))
                                Ds(I1)("累计三包") = PlusNullable(SumR("累计三包"), R("累计三包"))


                            Next
                            '统计应收款余额合计
                            CFIDs.Add(CF_ID)
                        Else
                            ' Repeats the customer's current totals on all its rows, including the
                            ' new product row that arrived with its own book's figures. In the
                            ' example above, a second new product carrying 40 is overwritten with
                            ' 140.
                            For Each D As DataRow In T.Select("CF_ID=" & CF_ID)
                                For Each ColN As String In New String() {"库存金额汇总", "结余金额汇总", "应收款上月结余", "本月票额", "转账", "承兑", "三包罚款", "应收款本月结余", "本月出库金额汇总", "期初未结算金额汇总", "累计出库金额", "累计结算金额汇总", "累计回款", "累计三包"}
                                    D(ColN) = NR(ColN)
                                Next
                            Next
                        End If
                    End If
                Else
                    ' Snapshot of the matched row taken before the per-product sums below; the
                    ' customer-total columns are not in that list, so the snapshot keeps their
                    ' pre-merge values.
                    Dim SumR As DataRow = T.NewRow
                    CopyRow(G, SumR)
                    ' Product-level quantities and amounts are summed into the existing row;
                    ' columns not listed here keep the first book's value.
                    G("上月结余") = PlusNullable(G("上月结余"), R("上月结余"))
                    G("公司出库") = PlusNullable(G("公司出库"), R("公司出库"))
                    G("配套入库") = PlusNullable(G("配套入库"), R("配套入库"))
                    G("不合格入库") = PlusNullable(G("不合格入库"), R("不合格入库"))
                    G("配套出库") = PlusNullable(G("配套出库"), R("配套出库"))
                    G("备品出库") = PlusNullable(G("备品出库"), R("备品出库"))
                    G("零售出库") = PlusNullable(G("零售出库"), R("零售出库"))
                    G("0公里") = PlusNullable(G("0公里"), R("0公里"))
                    G("三包") = PlusNullable(G("三包"), R("三包"))
                    G("其它") = PlusNullable(G("其它"), R("其它"))
                    G("本月结余") = PlusNullable(G("本月结余"), R("本月结余"))
                    G("合格结余") = PlusNullable(G("合格结余"), R("合格结余"))
                    G("不合格结余") = PlusNullable(G("不合格结余"), R("不合格结余"))
                    G("在途") = PlusNullable(G("在途"), R("在途"))
                    '库存金额(75%)、库存金额汇总
                    G("库存金额(75%)") = PlusNullable(G("库存金额(75%)"), R("库存金额(75%)"))
                    G("结算上月结余") = PlusNullable(G("结算上月结余"), R("结算上月结余"))
                    G("结算本月入库") = PlusNullable(G("结算本月入库"), R("结算本月入库"))
                    G("结算数量") = PlusNullable(G("结算数量"), R("结算数量"))
                    G("金额") = PlusNullable(G("金额"), R("金额"))
                    G("本月退件") = PlusNullable(G("本月退件"), R("本月退件"))
                    G("结算本月结余") = PlusNullable(G("结算本月结余"), R("结算本月结余"))
                    G("结余金额") = PlusNullable(G("结余金额"), R("结余金额"))
                    '期初未结算数量、期初未结算金额、期初未结算金额汇总、累计入库、累计出库、本月出库金额、累计出库金额、累计结算数量、累计结算金额汇总、累计回款、累计三包
                    G("期初未结算数量") = PlusNullable(G("期初未结算数量"), R("期初未结算数量"))
                    G("期初未结算金额") = PlusNullable(G("期初未结算金额"), R("期初未结算金额"))
                    G("累计入库") = PlusNullable(G("累计入库"), R("累计入库"))
                    G("累计出库") = PlusNullable(G("累计出库"), R("累计出库"))
                    G("本月出库金额") = PlusNullable(G("本月出库金额"), R("本月出库金额"))
                    G("累计结算数量") = PlusNullable(G("累计结算数量"), R("累计结算数量"))

                    ' Same once-per-customer rule as above: the first matching row for a customer
                    ' in this source table adds its totals to every row of that customer.
                    If CFIDs.Contains(CF_ID) = False Then
                        Dim Ds() As DataRow = T.Select("CF_ID=" & CF_ID)
                        For I1 As Integer = 0 To Ds.Length - 1


                            Ds(I1)("库存金额汇总") = PlusNullable(SumR("库存金额汇总"), R("库存金额汇总"))
                            Ds(I1)("结余金额汇总") = PlusNullable(SumR("结余金额汇总"), R("结余金额汇总"))
                            Ds(I1)("应收款上月结余") = PlusNullable(SumR("应收款上月结余"), R("应收款上月结余"))
                            Ds(I1)("本月票额") = PlusNullable(SumR("本月票额"), R("本月票额"))
                            Ds(I1)("转账") = PlusNullable(SumR("转账"), R("转账"))
                            Ds(I1)("承兑") = PlusNullable(SumR("承兑"), R("承兑"))
                            Ds(I1)("三包罚款") = PlusNullable(SumR("三包罚款"), R("三包罚款"))
                            Ds(I1)("应收款本月结余") = PlusNullable(SumR("应收款本月结余"), R("应收款本月结余"))

                            Ds(I1)("本月出库金额汇总") = PlusNullable(SumR("本月出库金额汇总"), R("本月出库金额汇总"))
                            Ds(I1)("期初未结算金额汇总") = PlusNullable(SumR("期初未结算金额汇总"), R("期初未结算金额汇总"))
                            Ds(I1)("累计出库金额") = PlusNullable(SumR("累计出库金额"), R("累计出库金额"))
                            Ds(I1)("累计结算金额汇总") = PlusNullable(SumR("累计结算金额汇总"), R("累计结算金额汇总"))
                            Ds(I1)("累计回款") = PlusNullable(SumR("累计回款"), R("累计回款"))
                            Ds(I1)("累计三包") = PlusNullable(SumR("累计三包"), R("累计三包"))

                        Next
                        '统计应收款余额合计
                        CFIDs.Add(CF_ID)
                    End If

                End If
            Next
        Next
        Return T
    End Function
    ''' <summary>
    ''' Lays out the three header rows of the report grid. The column captions become the third row,
    ''' and group and sub-group titles fill the first two rows. This relies on the data columns
    ''' being in the fixed order that the title lists match by position.
    ''' </summary>
    Sub SetupColumnHeader()
        '交叉合并
        fgMR.Cols("配套出库").Caption = "配套"
        fgMR.Cols("备品出库").Caption = "备品"
        fgMR.Cols("零售出库").Caption = "零售"
        fgMR.Cols("本月结余").Caption = "结余"
        fgMR.Cols("合格结余").Caption = "合格"
        fgMR.Cols("不合格结余").Caption = "不合格"
        fgMR.Cols("结算上月结余").Caption = "上月结余"
        fgMR.Cols("结算本月入库").Caption = "本月入库"
        fgMR.Cols("结算数量").Caption = "数量"
        fgMR.Cols("结算本月结余").Caption = "本月结余"
        fgMR.Cols("结余金额").Caption = "客户处结余金额"
        fgMR.Cols("结余金额汇总").Caption = "客户处结余金额汇总"

        fgMR.Cols("应收款上月结余").Caption = "上月结余"
        fgMR.Cols("三包罚款").Caption = "三包"

        fgMR.Cols("应收款本月结余").Caption = "本月结余"
        fgMR.Cols("期初未结算数量").Caption = "数量"
        fgMR.Cols("期初未结算金额").Caption = "金额"
        fgMR.Cols("期初未结算金额汇总").Caption = "金额汇总"
        fgMR.Cols("累计入库").Caption = "入库"
        fgMR.Cols("累计出库").Caption = "数量"
        fgMR.Cols("本月出库金额").Caption = "本月销售金额"
        fgMR.Cols("本月出库金额汇总").Caption = "本月金额汇总"
        fgMR.Cols("累计出库金额").Caption = "累计金额"
        fgMR.Cols("累计结算数量").Caption = "数量"
        fgMR.Cols("累计结算金额汇总").Caption = "金额"
        fgMR.Cols("累计回款").Caption = "回款"
        fgMR.Cols("累计三包").Caption = "三包"


        ' Moves the caption row to the third position so the two title rows written below sit
        ' above it.
        fgMR.Rows(0).Move(2)
        '设置大标题（第一行） 
        Dim LR1 As New List(Of String)

        ' Group titles, one per grid column from column 1 on; equal neighbouring titles form the
        ' wide group headings. Both lists hold 51 entries, so the grid may have at most 52
        ' columns, counting column 0.
        LR1.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "名称", "编码", "客户图号", "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月销售金额", "本月结余", "本月结余", "本月结余", "本月结余", "库存金额(75%)", "库存金额汇总", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户处结余金额", "客户处结余金额汇总", "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计"})
        '设置小标题（第二行）
        Dim LR2 As New List(Of String)
        LR2.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "名称", "编码", "客户图号", "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", "本月销售金额", "结余", "其中", "其中", "其中", "库存金额(75%)", "库存金额汇总", "上月结余", "本月入库", "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余", "客户处结余金额", "客户处结余金额汇总", "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", "期初未结算", "期初未结算", "期初未结算", "入库", "出库", "出库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})

        ' Column 0 is skipped, so list entry i-1 belongs to grid column i.
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR(0, i) = LR1(i - 1)
            fgMR(1, i) = LR2(i - 1)
        Next

        '合并第三行，只合并
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True
        fgMR.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = TextAlignEnum.CenterCenter
        For i As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowMerging = True
        Next

        cfg_Hide_Columns(fgMR, "CF_ID", False)
        cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
        cfg_Set_Width(fgMR, "客户", 40)
        cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)
        '设置固定列宽度,Bom列
        For i As Integer = fgMR.Cols("上月结余").Index To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 55
        Next

        ' Sorting is turned off so the row order built by the merge step, with each customer's
        ' rows together, stays in place for the merged cells.
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowSorting = False
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the merged ranges after the data changes. Clearing first stops stale ranges from a
    ''' previous load from covering the wrong rows.
    ''' </summary>
    Sub Merge_Data()
        fgMR.MergedRanges.Clear()

        fgMR.AllowMerging = AllowMergingEnum.Custom
        ' Row 3 is the first data row after the three header rows set up in SetupColumnHeader.
        MergeCol(fgMR, 3, "CF_ID")
        MergeCol(fgMR, 3, "项目")
        MergeCol(fgMR, 3, "客户")

        ' The customer-level total columns are merged by CF_ID, which matches how the merge step
        ' repeats one total on every row of a customer.
        Dim StartRi As Integer = 3
        MergeCol(fgMR, StartRi, "CF_ID", "库存金额汇总")
        MergeCol(fgMR, StartRi, "CF_ID", "结余金额汇总")
        MergeCol(fgMR, StartRi, "CF_ID", "应收款上月结余")
        MergeCol(fgMR, StartRi, "CF_ID", "本月票额")
        MergeCol(fgMR, StartRi, "CF_ID", "转账")
        MergeCol(fgMR, StartRi, "CF_ID", "承兑")
        MergeCol(fgMR, StartRi, "CF_ID", "三包罚款")
        MergeCol(fgMR, StartRi, "CF_ID", "应收款本月结余")

        MergeCol(fgMR, StartRi, "CF_ID", "期初未结算金额汇总")
        MergeCol(fgMR, StartRi, "CF_ID", "本月出库金额汇总")
        MergeCol(fgMR, StartRi, "CF_ID", "累计出库金额")
        MergeCol(fgMR, StartRi, "CF_ID", "累计结算金额汇总")
        MergeCol(fgMR, StartRi, "CF_ID", "累计回款")
        MergeCol(fgMR, StartRi, "CF_ID", "累计三包")
    End Sub
    ''' <summary>
    ''' Each ShowDetail method fetches one named detail query for the clicked customer and product
    ''' through Exe_Query_By_Func_Name, so with several books the rows of all books are stacked.
    ''' </summary>
    Sub ShowDetail_InvLm(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_InvLm", CF_ID, Product_ID)
        ' Clearing the binding first makes the grid rebuild its columns for the new table's schema
        ' instead of keeping the previous query's columns.
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Hide_Columns(DgvDetail, "事业部", False)
        ' Shows thousand separators and up to two decimals, with no trailing zeros.
        DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_GoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodIn", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_NotGoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_NotGoodIn", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
    End Sub
    Sub ShowDetail_GoodOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_BackOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_GoodOut_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodOut_BackOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_RetailOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_RetailOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_NGOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_NGOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_WarrantIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_WarrantIn", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_OtherOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_OtherOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_OnWay(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_Onway", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "发货数,入库数,在途数量", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "Delivery_ID", False)
    End Sub
    Sub ShowDetail_Inv(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_M", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_Inv_Good(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_Good", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_NotGood", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_NotInvoicedLM", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_InvoicedQty", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        ' The unit price allows up to ten decimals so small prices are not shown rounded.
        DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_NotInvoiced", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Hide_Columns_Empty(dgvRDetail, "生产基地,SV_ID")
        DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_NotInvoicedLY(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_NotInvoicedLY", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Customer-level detail methods take no product, because these amounts are kept per customer.
    ''' </summary>
    Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_NotPayLM", CF_ID)
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_Invoiced(ByVal CF_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced", CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(Me.DgvDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_Cash(ByVal CF_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Cash", CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Acceptance", CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_Warrant_Money(ByVal CF_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Warrant_Money", CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        ' This pattern always shows two decimals, unlike the .## patterns used for quantities.
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub

    Sub ShowDetail_NotPay(ByVal CF_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_NotPay", CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_SetIn_Accu", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_SetOut_Accu", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_SetOut_Value_Accu(ByVal CF_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_SetOut_Value_Accu", CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub


    Sub ShowDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced_Accu", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub
    Sub ShowDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced_Value_Accu", CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub
    Sub ShowDetail_Pay_Accu(ByVal CF_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Pay_Accu", CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub

    Sub ShowDetail_Punish_Accu(ByVal CF_ID As Integer)
        Dim DG As DataTable = Exe_Query_By_Func_Name("GetDetail_Punish_Accu", CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DG
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub
    ''' <summary>
    ''' Runs a per-customer, per-product detail query for the current period and book list. With one
    ''' book it uses the Bu and Ac_Book properties; with several it uses each book's own Bu and
    ''' stacks the tables in book order. No rows are merged by key here.
    ''' </summary>
    Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim Rp As New SaleReport_ByCF_Product
        ' An empty book list yields Nothing; the callers treat Nothing like an empty table.
        If Ac_Books.Count = 0 Then
            Return Nothing
        ElseIf Ac_Books.Count = 1 Then
            Rp.Ini_Data(Wa, AW, Bu, Ac_Book, Ye, Mo)
            Return Rp.Exe_Query_By_Func_Name(FuncName, CF_ID, Product_ID)
        Else
            Dim T As DataTable = Nothing
            For i As Integer = 0 To Ac_Books.Count - 1
                Dim AB As Ac_Book = Ac_Books(i)
                ' One report object is re-initialised for each book with the same period, so each
                ' query sees only that book.
                Rp.Ini_Data(Wa, AW, AB.Bu, AB, Ye, Mo)
                Dim T1 As DataTable = Rp.Exe_Query_By_Func_Name(FuncName, CF_ID, Product_ID)
                If i = 0 Then
                    T = T1
                Else
                    ' Rows of later books are appended to the first book's table, which is changed
                    ' in place and returned.
                    AppendTable(T, T1)
                End If
            Next
            Return T

        End If
    End Function

    ''' <summary>
    ''' Customer-only overload used by the receivables and accumulated-amount details; it follows
    ''' the same zero, one or many-book rules as the product overload.
    ''' </summary>
    Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        Dim Rp As New SaleReport_ByCF_Product
        If Ac_Books.Count = 0 Then
            Return Nothing
        ElseIf Ac_Books.Count = 1 Then
            Rp.Ini_Data(Wa, AW, Bu, Ac_Book, Ye, Mo)
            Return Rp.Exe_Query_By_Func_Name(FuncName, CF_ID)
        Else
            Dim T As DataTable = Nothing
            For i As Integer = 0 To Ac_Books.Count - 1
                Dim AB As Ac_Book = Ac_Books(i)
                Rp.Ini_Data(Wa, AW, AB.Bu, AB, Ye, Mo)
                Dim T1 As DataTable = Rp.Exe_Query_By_Func_Name(FuncName, CF_ID)
                If i = 0 Then
                    T = T1
                Else
                    AppendTable(T, T1)
                End If
            Next
            Return T

        End If
    End Function
    ''' <summary>
    ''' Checks report cells against the sums of their detail queries and styles any cell that
    ''' differs by one or more. It runs on the selected rows, or on all data rows when the selection
    ''' is a single cell.
    ''' </summary>
    Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim R1, R2 As Integer
        ' R1 and R2 stay 0 for a single-cell selection, and the next test turns that into the
        ' whole report. Example: a selection from row 7 up to row 4 checks rows 4 to 7.
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            R1 = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            R2 = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If

        If R1 = 0 And R2 = 0 Then
            R1 = fgMR.Rows.Fixed
            R2 = fgMR.Rows.Count - 1
        End If

        ' The range is clamped to the data rows, so header rows in a selection are skipped.
        For Ri As Integer = Math.Max(R1, fgMR.Rows.Fixed) To Math.Min(R2, fgMR.Rows.Count - 1)
            '核对数据是否一致
            If CheckDetailStop = True Then Exit For
            ' Shows the position among data rows, counting from 1, not the grid row index.
            lbl.Text = "第" & (Ri - fgMR.Rows.Fixed + 1) & "行"
            ' Lets the window repaint and lets a stop button run CheckReportWithDetailSum_Stop
            ' while the loop is busy.
            Application.DoEvents()
            CheckSum(Ri, "上月结余", "GetDetail_InvLm", "剩余数量")
            CheckSum(Ri, "配套入库", "GetDetail_GoodIn", "数量")
            CheckSum(Ri, "不合格入库", "GetDetail_NotGoodIn", "数量")
            CheckSum(Ri, "配套出库", "GetDetail_GoodOut", "数量")
            CheckSum(Ri, "备品出库", "GetDetail_BackOut", "数量")
            CheckSum(Ri, "零售出库", "GetDetail_RetailOut", "数量")
            CheckSum(Ri, "0公里", "GetDetail_NGOut", "数量")
            CheckSum(Ri, "三包", "GetDetail_WarrantIn", "数量")
            CheckSum(Ri, "其它", "GetDetail_OtherOut", "数量")
            CheckSum(Ri, "本月结余", "GetDetail_Inv_M", "剩余数量")
            CheckSum(Ri, "合格结余", "GetDetail_Inv_Good", "剩余数量")
            CheckSum(Ri, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
            CheckSum(Ri, "在途", "GetDetail_Inv_Onway", "在途数量")
            ' Customer total columns are checked against the sum of their product column over the
            ' grid's own data, not against a query.
            CheckSum_ByMySelf(Ri, "库存金额汇总", "库存金额(75%)")
            CheckSum(Ri, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            CheckSum(Ri, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
            CheckSum(Ri, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            ' 金额 and 结算数量 come from the same query, one checked against the amount column and the
            ' other against the quantity column.
            CheckSum(Ri, "金额", "GetDetail_InvoicedQty", "含税金额")
            CheckSum(Ri, "本月退件", "GetDetail_NotGoodIn", "数量")
            CheckSum(Ri, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
            CheckSum_ByMySelf(Ri, "结余金额汇总", "结余金额")

            ' Receivable amounts are kept per customer, so these checks query by CF_ID only.
            CheckSum_CF(Ri, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
            CheckSum_CF(Ri, "本月票额", "GetDetail_Invoiced", "金额")
            CheckSum_CF(Ri, "转账", "GetDetail_Cash", "金额")
            CheckSum_CF(Ri, "承兑", "GetDetail_Acceptance", "金额")
            CheckSum_CF(Ri, "三包罚款", "GetDetail_Warrant_Money", "金额")
            CheckSum_CF(Ri, "应收款本月结余", "GetDetail_NotPay", "未支付金额")

            ' Each CheckSum call runs its query once per book, so one row costs many database
            ' round trips.
            CheckSum(Ri, "累计入库", "GetDetail_SetIn_Accu", "数量")
            CheckSum(Ri, "累计出库", "GetDetail_SetOut_Accu", "数量")
            CheckSum_ByMySelf(Ri, "本月出库金额汇总", "本月出库金额")
            CheckSum_CF(Ri, "累计出库金额", "GetDetail_SetOut_Value_Accu", "金额")
            CheckSum(Ri, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            CheckSum_CF(Ri, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
            CheckSum_CF(Ri, "累计回款", "GetDetail_Pay_Accu", "金额")
            CheckSum_CF(Ri, "累计三包", "GetDetail_Punish_Accu", "金额")

            Application.DoEvents()
        Next

        lbl.Text = ""
    End Sub
    ''' <summary>
    ''' Compares one product cell with the sum of one column of its detail query. An empty or zero
    ''' cell with no detail rows is taken as a match. Gaps below 1 are tolerated: 100 against 100.6
    ''' passes, while 100 against 101 is styled.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer,
                         ByVal ColName As String,
                         ByVal GetDetailFuncName As String,
                         ByVal DetailCol As String _
                         )
        ' The customer and product come from hidden columns of the same row, so both columns must
        ' stay in the grid even when hidden.
        Dim CF_ID As Integer = fgMR(Ri, "CF_ID")
        Dim Product_ID As Integer = fgMR(Ri, "Product_ID")

        Dim Ci As Integer, Err As Boolean
        Err = False
        Dim DT As DataTable
        Ci = fgMR.Cols(ColName).Index
        DT = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Product_ID)
        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (DT Is Nothing OrElse DT.Rows.Count = 0) Then
            Err = True
            Return
        End If

        Dim NMR As Decimal = Isnull(fgMR(Ri, Ci), 0)
        ' The column name is placed unbracketed in the expression, so it must be a plain DataTable
        ' column name.
        Dim NDT As Decimal = Isnull(DT.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(NMR - NDT) >= 1 Then
            Err = False
        Else
            Err = True
            Return
        End If
        If Err = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
    ''' <summary>
    ''' Same comparison as CheckSum, but the detail query is run only by customer.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer,
                         ByVal ColName As String,
                         ByVal GetDetailFuncName As String,
                         ByVal DetailCol As String _
                         )
        Dim CF_ID As Integer = fgMR(Ri, "CF_ID")

        Dim Ci As Integer, Err As Boolean
        Err = False
        Dim DT As DataTable
        Ci = fgMR.Cols(ColName).Index
        DT = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (DT Is Nothing OrElse DT.Rows.Count = 0) Then
            Err = True
            Return
        End If

        Dim NMR As Decimal = Isnull(fgMR(Ri, Ci), 0)
        Dim NDT As Decimal = Isnull(DT.Compute("Sum(" & DetailCol & ")", ""), 0)
        If Math.Abs(NMR - NDT) >= 1 Then
            Err = False
        Else
            Err = True
            Return
        End If
        If Err = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
    ''' <summary>
    ''' Checks a repeated customer total against the sum of one column over all rows of that
    ''' customer in the bound table. Example: rows with 库存金额(75%) of 30 and 70 need 库存金额汇总 within 1
    ''' of 100.
    ''' </summary>
    Private Sub CheckSum_ByMySelf(ByVal Ri As Integer,
                         ByVal ColName As String,
                         ByVal DetailCol As String _
                         )
        Dim CF_ID As Integer = fgMR(Ri, "CF_ID")

        Dim Ci As Integer, Err As Boolean
        Err = False
        Dim DT As DataTable
        Ci = fgMR.Cols(ColName).Index
        ' Expects the grid to be bound directly to a DataTable.
        DT = fgMR.DataSource


        Dim NMR As Decimal = Isnull(fgMR(Ri, Ci), 0)
        ' Brackets are needed because names such as 库存金额(75%) contain characters that the
        ' DataTable expression syntax would otherwise read as operators.
        Dim NDT As Decimal = Isnull(DT.Compute("Sum([" & DetailCol & "])", "CF_ID=" & CF_ID), 0)
        If Math.Abs(NMR - NDT) >= 1 Then
            Err = False
        Else
            Err = True
            Return
        End If
        If Err = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub
    ''' <summary>
    ''' Only raises the flag; the running check finishes the row it is on and stops before the next
    ''' one.
    ''' </summary>
    Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub
    ''' <summary>
    ''' Uses the DetailNotMatch style, which must already be defined on the report grid.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))
    End Sub
    ''' <summary>
    ''' Builds the not-yet-invoiced refund quantities per book and merges them by CF_ID and
    ''' Product_ID: matching rows add Qty and Value, and new products go after their customer's last
    ''' row. It expects at least one book, because the first table is used as the accumulator.
    ''' </summary>
    Private Function dt_Get_Not_Invoiced_Refund() As DataTable
        Dim Rps As New List(Of SaleReport_ByCF_Product)
        Dim DTs As New List(Of DataTable)
        For i As Integer = 0 To iBooks.Count - 1
            Dim S As New SaleReport_ByCF_Product
            S.Warehouse = Warehouse
            S.AWarehouse = AWarehouse
            S.Bu = iBooks(i).Bu
            S.Ac_Book = iBooks(i)
            S.DgvDetail = DgvDetail
            S.fgReport = fgReport

            ' The SQL text comes from the per-book report object, and its period is the one stored
            ' by the last statistics call.
            Dim DT As DataTable = GetTable(S.SQL_Not_Invoiced_Refund_Qty(Ye, Mo), True)
            DTs.Add(DT)
        Next
        Dim T As DataTable = DTs(0)
        For i As Integer = 1 To DTs.Count - 1
            Dim DT As DataTable = DTs(i)
            For i2 As Integer = 0 To DT.Rows.Count - 1
                Dim R As DataRow = DT.Rows(i2)
                Dim CF_ID As Integer = R("CF_ID")
                Dim Product_ID As Integer = R("Product_ID")
                Dim G As DataRow = Find_In_Table_First_Row(T, "CF_ID,Product_ID", CF_ID, Product_ID)
                If G Is Nothing Then
                    Dim NR As DataRow = Find_In_Table_First_Row(T, "CF_ID", CF_ID)
                    If NR Is Nothing Then
                        AppendRow(T, R)
                    Else
                        Dim LII_C As Integer = GetLastIndexOfRow(T, "CF_ID", CF_ID)
                        If LII_C = -1 Then
                            AppendRow(T, R)
                        Else
                            InsertRow(T, R, LII_C + 1)
                        End If

                    End If
                Else
                    Dim SumR As DataRow = T.NewRow
                    CopyRow(G, SumR)
                    ' Only Qty and Value are summed; any other column keeps the first book's
                    ' value.
                    G("Qty") = PlusNullable(G("Qty"), R("Qty"))
                    G("Value") = PlusNullable(G("Value"), R("Value"))
                End If
            Next
        Next
        Return T
    End Function
    ''' <summary>
    ''' Same merge as dt_Get_Not_Invoiced_Refund, over the refund quantities for the year up to the
    ''' stored month; MarkNotMatchInvoiceNot uses it for the returns term of its balance check.
    ''' </summary>
    Private Function dt_Get_Year_Refund() As DataTable
        Dim Rps As New List(Of SaleReport_ByCF_Product)
        Dim DTs As New List(Of DataTable)
        For i As Integer = 0 To iBooks.Count - 1
            Dim S As New SaleReport_ByCF_Product
            S.Warehouse = Warehouse
            S.AWarehouse = AWarehouse
            S.Bu = iBooks(i).Bu
            S.Ac_Book = iBooks(i)
            S.DgvDetail = DgvDetail
            S.fgReport = fgReport

            Dim DT As DataTable = GetTable(S.SQL_Refund_Year_Qty(Ye, Mo), True)
            DTs.Add(DT)
        Next
        Dim T As DataTable = DTs(0)
        For i As Integer = 1 To DTs.Count - 1
            Dim DT As DataTable = DTs(i)
            For i2 As Integer = 0 To DT.Rows.Count - 1
                Dim R As DataRow = DT.Rows(i2)
                Dim CF_ID As Integer = R("CF_ID")
                Dim Product_ID As Integer = R("Product_ID")
                Dim G As DataRow = Find_In_Table_First_Row(T, "CF_ID,Product_ID", CF_ID, Product_ID)
                If G Is Nothing Then
                    Dim NR As DataRow = Find_In_Table_First_Row(T, "CF_ID", CF_ID)
                    If NR Is Nothing Then
                        AppendRow(T, R)
                    Else
                        Dim LII_C As Integer = GetLastIndexOfRow(T, "CF_ID", CF_ID)
                        If LII_C = -1 Then
                            AppendRow(T, R)
                        Else
                            InsertRow(T, R, LII_C + 1)
                        End If

                    End If
                Else
                    Dim SumR As DataRow = T.NewRow
                    CopyRow(G, SumR)
                    G("Qty") = PlusNullable(G("Qty"), R("Qty"))
                    G("Value") = PlusNullable(G("Value"), R("Value"))
                End If
            Next
        Next
        Return T
    End Function
    ''' <summary>
    ''' Marks two kinds of calculation mismatch, each run only when all of its columns are present:
    ''' invoiced amount against quantity times price, and the settlement balance identity. Flagged
    ''' cells get the CalErr style.
    ''' </summary>
    Sub MarkNotMatchInvoiceNot()
        If fgReport.Cols.Contains("结算数量") And fgReport.Cols.Contains("单价含税") And fgReport.Cols.Contains("金额") Then
            Dim Ci As Integer = fgMR.Cols("金额").Index
            For Ri As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1

                Dim Qty As Object = fgReport(Ri, "结算数量")
                Dim Price_I_T As Object = fgReport(Ri, "单价含税")
                Dim Money As Object = fgReport(Ri, "金额")
                ' Rows with a zero or empty quantity, price or amount are skipped. Example: 10 ×
                ' 12.5 = 125 against an amount of 123 differs by 2, so the amount cell is flagged.
                If Isnull(Price_I_T, 0) > 0 And Isnull(Qty, 0) > 0 And Isnull(Money, 0) > 0 AndAlso Math.Abs((Qty * Price_I_T) - Money) > 1 Then
                    fgMR.SetCellStyle(Ri, Ci, "CalErr")
                End If
            Next
        End If

        If fgReport.Cols.Contains("累计结算数量") And fgReport.Cols.Contains("期初未结算数量") And fgReport.Cols.Contains("结算本月结余") And fgReport.Cols.Contains("累计出库") Then
            ' Fetched once, before the row loop, so each row needs only a table lookup.
            Dim DT As DataTable = dt_Get_Year_Refund()
            Dim Ci As Integer = fgReport.Cols("结算本月结余").Index
            For Ri As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
                Dim Product_ID As Integer = fgReport(Ri, "Product_ID")
                Dim CF_ID As Integer = fgReport(Ri, "CF_ID")
                '期初未结算数量  +  累计出库 + 累计退货数 = 累计结算数量 + 结算本月结余
                Dim Beginning_Remain As Decimal = Isnull(fgReport(Ri, "期初未结算数量"), 0)
                Dim Qty_Out_As_Month As Decimal = Isnull(fgReport(Ri, "累计出库"), 0)
                Dim Qty_Out_Accu As Decimal = Isnull(fgReport(Ri, "累计结算数量"), 0)
                Dim Qty_Out_Rem As Decimal = Isnull(fgReport(Ri, "结算本月结余"), 0)

                ' A customer and product with no refund row count as zero returns.
                Dim Qty_Return_As_Month As Decimal = Isnull(Find_In_Table(DT, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "Qty"), 0)

                ' Example: 20 opening + 100 out + 5 returned − 90 invoiced = 35; a 结算本月结余 of 30
                ' differs by 5 and is flagged.
                If Math.Abs(Beginning_Remain + Qty_Out_As_Month + Qty_Return_As_Month - Qty_Out_Accu - Qty_Out_Rem) > 1 Then
                    fgMR.SetCellStyle(Ri, Ci, "CalErr")


                    ' The note spells out each term and the computed result beside the shown
                    ' balance, so the user can see which part is off.
                    Dim Notes As String = "期初数 " & Format(Beginning_Remain, "###,###,###,###,###,##0.##") & " + " & "销售出库 " & FormatDot2(Qty_Out_As_Month) & " + 退货 " & Format(Qty_Return_As_Month, "###,###,###,###,###,##0.##") & " - 开票 " & FormatDot2(Qty_Out_Accu) & " = " & FormatDot2(Beginning_Remain + Qty_Out_As_Month + Qty_Return_As_Month - Qty_Out_Accu) & " <> 结算结余 " & FormatDot2(Qty_Out_Rem)

                    ' The note is stored as user data on the flagged cell, where the cell-note
                    ' display can show it.
                    Dim CellNote As New CellNotesVB.CellNote(Notes)
                    fgMR.SetUserData(Ri, Ci, CellNote)
                End If


            Next
        End If

    End Sub
    ''' <summary>
    ''' Entry point for the excess-stock report, with the same period storing and zero, one or
    ''' many-book dispatch as Real_Time_Stat_Sale.
    ''' </summary>
    Public Function Real_Time_Stat_Inv_Too_Much(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Ye = _Ye
        Mo = _Mo

        GetLM_Ye(New Date(Ye, Mo, 1))
        GetLM_Mo(New Date(Ye, Mo, 1))
        If iBooks Is Nothing Then Return Nothing

        If iBooks.Count = 1 Then
            Return One_Ac_Book_Stat_Inv_Too_Much(Ye, Mo)
        ElseIf iBooks.Count > 1 Then
            Return More_Ac_Book_Stat_Inv_Too_Much(Ye, Mo)
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Single-book case, here using the book's own Bu.
    ''' </summary>
    Private Function One_Ac_Book_Stat_Inv_Too_Much(ByVal Ye As Integer, ByVal Mo As Integer) As DataTable
        Dim S As New SaleReport_ByCF_Product
        S.Warehouse = Warehouse
        S.AWarehouse = AWarehouse
        S.Ac_Book = iBooks(0)
        S.Bu = iBooks(0).Bu
        S.fgReport = fgReport
        Return S.Real_Time_Stat_Inv_Too_Much(Ye, Mo)

    End Function
    ''' <summary>
    ''' Merges the per-book excess-stock tables with the same placement rules as More_Ac_Book_Stat.
    ''' Only rows found for the same customer and product are summed and have their derived columns
    ''' recomputed; rows added from later books keep the values their own book computed.
    ''' </summary>
    Private Function More_Ac_Book_Stat_Inv_Too_Much(ByVal Ye As Integer, ByVal Mo As Integer) As DataTable
        Dim ABooks As New List(Of SaleReport_ByCF_Product)
        Dim DTs As New List(Of DataTable)
        For i As Integer = 0 To iBooks.Count - 1
            Dim S As New SaleReport_ByCF_Product
            S.Warehouse = Warehouse
            S.AWarehouse = AWarehouse
            S.Bu = iBooks(i).Bu
            S.Ac_Book = iBooks(i)
            S.fgReport = fgReport
            Dim DT As DataTable = S.Real_Time_Stat_Inv_Too_Much(Ye, Mo)
            DTs.Add(DT)
        Next
        Dim T As DataTable = DTs(0)
        Dim CFIDs As List(Of Integer)
        For i As Integer = 1 To DTs.Count - 1
            Dim DT2 As DataTable = DTs(i)
            ' Reset for each source table, as in the sales merge.
            CFIDs = New List(Of Integer)
            For i2 As Integer = 0 To DT2.Rows.Count - 1
                Dim R As DataRow = DT2.Rows(i2)
                Dim CF_ID As Integer = R("CF_ID")
                Dim ProjectName As String = Isnull(R("项目"), "")
                Dim Product_ID As Integer = R("Product_ID")
                ' An existing customer and product adds this book's stock and month outflow, and
                ' the requirement and excess are then recomputed from the combined figures.
                Dim G As DataRow = Find_In_Table_First_Row(T, "CF_ID,Product_ID", CF_ID, Product_ID)
                If G Is Nothing Then
                    Dim NR As DataRow = Find_In_Table_First_Row(T, "CF_ID", CF_ID)
                    If NR Is Nothing Then
                        AppendRow(T, R)
                    Else
                        Dim LII_P As Integer = GetLastIndexOfRow(T, "CF_ID", CF_ID, "项目", ProjectName)
                        Dim LII_C As Integer = GetLastIndexOfRow(T, "CF_ID", CF_ID)

                        If LII_C = -1 And LII_P = -1 Then
                            AppendRow(T, R)
                        Else
                            If LII_P >= 0 Then
                                InsertRow(T, R, LII_P + 1)
                            Else
                                InsertRow(T, R, LII_C + 1)
                            End If
                        End If
                        If CFIDs.Contains(CF_ID) = False Then
                            Dim Ds() As DataRow = T.Select("CF_ID=" & CF_ID)
                            Dim SumR As DataRow = T.NewRow
                            CopyRow(NR, SumR)
                            CFIDs.Add(CF_ID)
                        End If
                    End If
                Else
                    Dim SumR As DataRow = T.NewRow
                    CopyRow(G, SumR)
                    G("本月结余") = PlusNullable(G("本月结余"), R("本月结余"))
                    G("本月出库") = PlusNullable(G("本月出库"), R("本月出库"))
                    ' The penalty rate is always 0.01 for merged rows, whatever the source table
                    ' held.
                    G("超出率") = 0.01
                    Dim Price_I_T As Decimal = Isnull(G("单价含税"), 0)
                    Dim Inv_Qty As Decimal = Isnull(G("本月结余"), 0)
                    ' Daily quantity is the month's outflow over 26, rounded by Convert.ToInt32 to
                    ' the nearest integer, with halves going to the even value. Example: 260 gives
                    ' 10, so 35 days need 350; 65 gives 2.5, which becomes 2.
                    Dim Day_Qty As Integer = Convert.ToInt32(CDec(Isnull(G("本月出库"), 0)) / 26)
                    Dim Days As Integer = G("天数")
                    G("日装车量") = Day_Qty
                    G("公司要求库存") = Days * Day_Qty
                    ' The excess fields are set when stock is over the requirement and zeroed
                    ' otherwise. Example: 400 in stock is 50 over; at a price of 20 that is 1000,
                    ' and the penalty is 10.
                    If Inv_Qty > Days * Day_Qty Then
                        Dim Over_Qty As Integer = Convert.ToInt32(Inv_Qty - Days * Day_Qty)
                        G("库存超出数量") = Over_Qty
                        G("库存超出金额") = Over_Qty * Price_I_T
                        G("库存超出罚款额") = Over_Qty * Price_I_T * G("超出率")
                    Else
                        G("库存超出数量") = 0
                        G("库存超出金额") = 0
                        G("库存超出罚款额") = 0
                    End If
                End If
            Next
        Next
        Return T
    End Function
    ''' <summary>
    ''' Clears the old ranges before merging the excess-stock grid by customer and project.
    ''' </summary>
    Sub Merge_Data_InvTM()
        fgInvTM.MergedRanges.Clear()

        fgInvTM.AllowMerging = AllowMergingEnum.Custom
        ' Merging starts at row 1, so this grid has a single header row, unlike the three header
        ' rows of the sales report.
        MergeCol(fgInvTM, 1, "CF_ID")
        MergeCol(fgInvTM, 1, "项目")
        MergeCol(fgInvTM, 1, "客户")
    End Sub

End Class
