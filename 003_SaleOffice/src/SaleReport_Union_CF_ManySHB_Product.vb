' Builds a combined customer-and-product sales report across one or more business units by running
' a per-unit report for each unit and folding the results into the first unit's table. It also
' lays out the grouped C1FlexGrid headers and merges, and shows drill-down detail in a
' DataGridView when a report cell is entered. It cross-checks the report cells against sums of
' those details. Callers set the grids and labels through the properties and call Ini_Data first,
' because every stat, detail and check method reads the stored units, year and month. Every detail
' lookup and check goes through Exe_Query_By_Func_Name, which repeats the named query for each
' unit and appends the results.
Imports DataControl
Imports C1_Common
Public Class SaleReport_Union_CF_ManySHB_Product
    ''' <summary>
    ''' Single unit used whenever iBuList holds exactly one entry: One_Ac_Book_Stat and the Count =
    ''' 1 branches of Exe_Query_By_Func_Name read this field, not iBuList(0).
    ''' </summary>
    Private iBu As ERP.Bu
    Public Property Bu() As ERP.Bu
        Get
            Return iBu
        End Get
        Set(ByVal value As ERP.Bu)
            iBu = value
        End Set
    End Property
    ''' <summary>
    ''' Its Count chooses the path. Nothing or empty gives Nothing from the stat functions, one
    ''' entry uses iBu, and more entries produce one table per unit in list order, with the first
    ''' unit's table serving as the merge base.
    ''' </summary>
    Private iBuList As List(Of ERP.Bu)
    Public Property BuList() As List(Of ERP.Bu)
        Get
            Return iBuList
        End Get
        Set(ByVal value As List(Of ERP.Bu))
            iBuList = value
        End Set
    End Property

    ''' <summary>
    ''' Report grid shared by everything below: it is handed to each per-unit report and is used by
    ''' header layout, merging, cell drill-down and the sum checks. CheckSum_ByMySelf casts its
    ''' DataSource to DataTable, so it must be bound to one.
    ''' </summary>
    Private fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Private Ac_Book As ERP.Ac_Book
    Public Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = value
        End Set
    End Property
    ''' <summary>
    ''' Target of every ShowDetail_* method; each call rebinds it, so only the latest detail is
    ''' shown.
    ''' </summary>
    Private dgvRDetail As DataGridView
    Public Property DgvDetail() As DataGridView
        Get
            Return dgvRDetail
        End Get
        Set(ByVal value As DataGridView)
            dgvRDetail = value
        End Set
    End Property
    ''' <summary>
    ''' Progress label that CheckReportWithDetailSum writes for each row and blanks at the end; it
    ''' must be assigned before a check run.
    ''' </summary>
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    Public Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property
    Private tssQueryStatus As ToolStripStatusLabel
    Public Property StatusLabel() As ToolStripStatusLabel
        Get
            Return tssQueryStatus
        End Get
        Set(ByVal value As ToolStripStatusLabel)
            tssQueryStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Report period; defaults to the current year and month at construction until Ini_Data
    ''' replaces it. Mo must stay within 1–12 because New Date(Ye, Mo, 1) is built from it.
    ''' </summary>
    Private Ye As Integer = Year(Today)
    Private Mo As Integer = Month(Today)
    ''' <summary>
    ''' Must run before any stat, detail or check call. The list and the single unit are stored
    ''' separately because the one-unit paths read _B while the multi-unit paths walk _Bs.
    ''' </summary>
    Public Sub Ini_Data(ByVal _Bs As List(Of ERP.Bu), ByVal _B As ERP.Bu, ByVal _Ye As Integer, ByVal _Mo As Integer)
        iBuList = _Bs
        Bu = _B
        Ye = _Ye
        Mo = _Mo
    End Sub
    ''' <summary>
    ''' Stop flag for a running check. CheckReportWithDetailSum resets it to False at the start and
    ''' tests it once per row, and CheckReportWithDetailSum_Stop sets it.
    ''' </summary>
    Private _CheckDetailStop As Boolean = False
    Private Property CheckDetailStop() As Boolean
        Get
            Return _CheckDetailStop
        End Get
        Set(ByVal value As Boolean)
            _CheckDetailStop = value
        End Set
    End Property
#Region "Real_Time_Stat_Sale"
    ''' <summary>
    ''' Dispatches on the unit count and returns the per-customer, per-product table for the period,
    ''' or Nothing when the list is missing or empty.
    ''' </summary>
    Public Function Real_Time_Stat_Sale() As DataTable
        ' New Date(Ye, Mo, 1) throws ArgumentOutOfRangeException when Mo is outside 1–12, so a bad
        ' month fails here before any report runs.
        DC.GetLM_Ye(New Date(Ye, Mo, 1)) : DC.GetLM_Mo(New Date(Ye, Mo, 1))
        If iBuList Is Nothing Then
            Return Nothing
        ElseIf iBuList.Count = 1 Then
            Return One_Ac_Book_Stat()
        ElseIf iBuList.Count > 1 Then
            Return More_Ac_Book_Stat()
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Delegates the whole report to one SaleReport_Union_CF_Product for iBu, passing the same
    ''' grids and status label so that report works on the shared controls.
    ''' </summary>
    Private Function One_Ac_Book_Stat() As DataTable
        Dim r As New SaleReport_Union_CF_Product
        r.Ini_Data(iBu, Ye, Mo)
        r.DgvDetail = DgvDetail
        r.fgReport = fgReport
        r.StatusLabel = StatusLabel
        Return r.Real_Time_Stat_Sale
    End Function
    ''' <summary>
    ''' Merges unit tables into dts(0). Product-level quantity columns are summed row by row.
    ''' Customer-level totals repeat the same value on every row of a customer, so they are added
    ''' once per customer per unit. Example: unit A has customer 5 with products P1 and P2, both
    ''' showing 累计回款 100; unit B has P1 and P3, both showing 40. B's P1 sets both A rows to 140; B's
    ''' P3 is inserted and copies 140, so all three rows show 140.
    ''' </summary>
    Private Function More_Ac_Book_Stat() As DataTable
        Dim rs As New List(Of SaleReport_Union_CF_Product)
        Dim dts As New List(Of DataTable)
        ' Every unit gets its own report instance, and all tables are built before any merging
        ' begins.
        For i As Integer = 0 To iBuList.Count - 1
            Dim r As New SaleReport_Union_CF_Product
            r.Ini_Data(iBuList(i), Ye, Mo)
            r.DgvDetail = DgvDetail
            r.fgReport = fgReport
            r.StatusLabel = StatusLabel
            Dim dtItem As DataTable = r.Real_Time_Stat_Sale
            dts.Add(dtItem)
        Next
        ' The first unit's table is changed in place and returned as the total; the other tables
        ' are only read.
        Dim dtTotal As DataTable = dts(0)
        For iBu As Integer = 1 To dts.Count - 1
            Dim dtItem As DataTable = dts(iBu)
            ' Reset for each unit table. It holds the CF_IDs whose customer-level totals have
            ' already received this unit's amounts, which stops a customer with N rows from being
            ' added N times.
            Dim CF_List As List(Of Integer) = New List(Of Integer)
            For i As Integer = 0 To dtItem.Rows.Count - 1
                Dim drItem As DataRow = dtItem.Rows(i)
                Dim CF_ID As Integer = drItem("CF_ID")
                Dim Product_ID As Integer = drItem("Product_ID")
                ' Looks for the same customer and product already present in the running total.
                Dim drTotal As DataRow = Find_In_Table_First_Row(dtTotal, "CF_ID,Product_ID", CF_ID, Product_ID)
                If drTotal Is Nothing Then
                    ' The product is new to the total, so the code checks whether the customer
                    ' itself already exists.
                    Dim drTotal_CF As DataRow = Find_In_Table_First_Row(dtTotal, "CF_ID", CF_ID)
                    If drTotal_CF Is Nothing Then
                        ' A customer new to the total is appended whole; the row already carries
                        ' this unit's customer totals, so the CF_ID is marked as done.
                        AppendRow(dtTotal, drItem)
                        CF_List.Add(CF_ID)
                    Else   'find CF_row, but not find CF_Pro_ID row
                        ' InsertRow places the new product row beside the customer's existing rows
                        ' instead of at the end of the table.
                        InsertRow(dtTotal, drItem)
                        ' This unit's customer totals were already added earlier, so the inserted
                        ' row copies the updated totals from the customer's first row. This keeps
                        ' every row of the customer equal.
                        If CF_List.Contains(CF_ID) Then
                            Dim drNew As DataRow = Find_In_Table_First_Row(dtTotal, "CF_ID,Product_ID", CF_ID, Product_ID)
                            For Each c As String In New String() {"库存金额汇总", "结余金额汇总", "应收款上月结余", "本月票额", "转账", "承兑", "三包罚款", "应收款本月结余", "本月出库金额汇总", "期初未结算金额汇总", "累计出库金额", "累计结算金额汇总", "累计回款", "累计三包"}
                                drNew(c) = drTotal_CF(c)
                            Next
                        End If
                        If Not CF_List.Contains(CF_ID) Then
                            ' The Select result includes the row just inserted. Each row then gets
                            ' the old customer total plus this unit's total.
                            Dim drsTotal_CF() As DataRow = dtTotal.Select("CF_ID=" & CF_ID)
                            Dim drTemp_CF As DataRow = dtTotal.NewRow
                            ' A detached snapshot from NewRow is used because drTotal_CF is itself
                            ' among the rows overwritten in the loop. Reading it directly would
                            ' add the unit's amount again to every later row.
                            CopyRow(drTotal_CF, drTemp_CF)
                            For r As Integer = 0 To drsTotal_CF.Length - 1
                                drsTotal_CF(r)("库存金额汇总") = PlusNullable(drTemp_CF("库存金额汇总"), drItem("库存金额汇总"))
                                drsTotal_CF(r)("结余金额汇总") = PlusNullable(drTemp_CF("结余金额汇总"), drItem("结余金额汇总"))
                                drsTotal_CF(r)("应收款上月结余") = PlusNullable(drTemp_CF("应收款上月结余"), drItem("应收款上月结余"))
                                drsTotal_CF(r)("本月票额") = PlusNullable(drTemp_CF("本月票额"), drItem("本月票额"))
                                drsTotal_CF(r)("转账") = PlusNullable(drTemp_CF("转账"), drItem("转账"))
                                drsTotal_CF(r)("承兑") = PlusNullable(drTemp_CF("承兑"), drItem("承兑"))
                                drsTotal_CF(r)("三包罚款") = PlusNullable(drTemp_CF("三包罚款"), drItem("三包罚款"))
                                drsTotal_CF(r)("应收款本月结余") = PlusNullable(drTemp_CF("应收款本月结余"), drItem("应收款本月结余"))
                                drsTotal_CF(r)("本月出库金额汇总") = PlusNullable(drTemp_CF("本月出库金额汇总"), drItem("本月出库金额汇总"))
                                drsTotal_CF(r)("期初未结算金额汇总") = PlusNullable(drTemp_CF("期初未结算金额汇总"), drItem("期初未结算金额汇总"))
                                drsTotal_CF(r)("累计出库金额") = PlusNullable(drTemp_CF("累计出库金额"), drItem("累计出库金额"))
                                drsTotal_CF(r)("累计结算金额汇总") = PlusNullable(drTemp_CF("累计结算金额汇总"), drItem("累计结算金额汇总"))
                                drsTotal_CF(r)("累计回款") = PlusNullable(drTemp_CF("累计回款"), drItem("累计回款"))
                                drsTotal_CF(r)("累计三包") = PlusNullable(drTemp_CF("累计三包"), drItem("累计三包"))
                            Next
                            CF_List.Add(CF_ID)
                        End If
                    End If
                Else   '找到CF_row，CF_Pro_ID row
                    ' Snapshot taken before the product sums; only its customer-level columns are
                    ' read later, and the sums below never touch those columns.
                    Dim drTemp As DataRow = dtTotal.NewRow
                    CopyRow(drTotal, drTemp)
                    ' Product-level quantities and amounts are summed for every matching row, each
                    ' unit's row adding to the same total row.
                    drTotal("上月结余") = PlusNullable(drTotal("上月结余"), drItem("上月结余"))
                    drTotal("公司出库") = PlusNullable(drTotal("公司出库"), drItem("公司出库"))
                    drTotal("配套入库") = PlusNullable(drTotal("配套入库"), drItem("配套入库"))
                    drTotal("不合格入库") = PlusNullable(drTotal("不合格入库"), drItem("不合格入库"))
                    drTotal("配套出库") = PlusNullable(drTotal("配套出库"), drItem("配套出库"))
                    drTotal("备品出库") = PlusNullable(drTotal("备品出库"), drItem("备品出库"))
                    drTotal("零售出库") = PlusNullable(drTotal("零售出库"), drItem("零售出库"))
                    drTotal("0公里") = PlusNullable(drTotal("0公里"), drItem("0公里"))
                    drTotal("三包") = PlusNullable(drTotal("三包"), drItem("三包"))
                    drTotal("其它") = PlusNullable(drTotal("其它"), drItem("其它"))
                    drTotal("本月结余") = PlusNullable(drTotal("本月结余"), drItem("本月结余"))
                    drTotal("合格结余") = PlusNullable(drTotal("合格结余"), drItem("合格结余"))
                    drTotal("不合格结余") = PlusNullable(drTotal("不合格结余"), drItem("不合格结余"))
                    drTotal("在途") = PlusNullable(drTotal("在途"), drItem("在途"))
                    drTotal("库存金额(75%)") = PlusNullable(drTotal("库存金额(75%)"), drItem("库存金额(75%)"))
                    drTotal("结算上月结余") = PlusNullable(drTotal("结算上月结余"), drItem("结算上月结余"))
                    drTotal("结算本月入库") = PlusNullable(drTotal("结算本月入库"), drItem("结算本月入库"))
                    drTotal("结算数量") = PlusNullable(drTotal("结算数量"), drItem("结算数量"))
                    drTotal("金额") = PlusNullable(drTotal("金额"), drItem("金额"))
                    drTotal("本月退件") = PlusNullable(drTotal("本月退件"), drItem("本月退件"))
                    drTotal("结算本月结余") = PlusNullable(drTotal("结算本月结余"), drItem("结算本月结余"))
                    drTotal("结余金额") = PlusNullable(drTotal("结余金额"), drItem("结余金额"))
                    drTotal("期初未结算数量") = PlusNullable(drTotal("期初未结算数量"), drItem("期初未结算数量"))
                    drTotal("期初未结算金额") = PlusNullable(drTotal("期初未结算金额"), drItem("期初未结算金额"))
                    drTotal("累计入库") = PlusNullable(drTotal("累计入库"), drItem("累计入库"))
                    drTotal("累计出库") = PlusNullable(drTotal("累计出库"), drItem("累计出库"))
                    drTotal("本月出库金额") = PlusNullable(drTotal("本月出库金额"), drItem("本月出库金额"))
                    drTotal("累计结算数量") = PlusNullable(drTotal("累计结算数量"), drItem("累计结算数量"))
                    ' Only on the first row of this customer in the current unit table: every row
                    ' of the customer gets the snapshot total plus this unit's total.
                    If Not CF_List.Contains(CF_ID) Then
                        Dim drsTotal_CF() As DataRow = dtTotal.Select("CF_ID=" & CF_ID)
                        For r As Integer = 0 To drsTotal_CF.Length - 1

                            drsTotal_CF(r)("库存金额汇总") = PlusNullable(drTemp("库存金额汇总"), drItem("库存金额汇总"))
                            drsTotal_CF(r)("结余金额汇总") = PlusNullable(drTemp("结余金额汇总"), drItem("结余金额汇总"))
                            drsTotal_CF(r)("应收款上月结余") = PlusNullable(drTemp("应收款上月结余"), drItem("应收款上月结余"))
                            drsTotal_CF(r)("本月票额") = PlusNullable(drTemp("本月票额"), drItem("本月票额"))
                            drsTotal_CF(r)("转账") = PlusNullable(drTemp("转账"), drItem("转账"))
                            drsTotal_CF(r)("承兑") = PlusNullable(drTemp("承兑"), drItem("承兑"))
                            drsTotal_CF(r)("三包罚款") = PlusNullable(drTemp("三包罚款"), drItem("三包罚款"))
                            drsTotal_CF(r)("应收款本月结余") = PlusNullable(drTemp("应收款本月结余"), drItem("应收款本月结余"))
                            drsTotal_CF(r)("本月出库金额汇总") = PlusNullable(drTemp("本月出库金额汇总"), drItem("本月出库金额汇总"))
                            drsTotal_CF(r)("累计出库金额") = PlusNullable(drTemp("累计出库金额"), drItem("累计出库金额"))
                            drsTotal_CF(r)("期初未结算金额汇总") = PlusNullable(drTemp("期初未结算金额汇总"), drItem("期初未结算金额汇总"))
                            drsTotal_CF(r)("累计结算金额汇总") = PlusNullable(drTemp("累计结算金额汇总"), drItem("累计结算金额汇总"))
                            drsTotal_CF(r)("累计回款") = PlusNullable(drTemp("累计回款"), drItem("累计回款"))
                            drsTotal_CF(r)("累计三包") = PlusNullable(drTemp("累计三包"), drItem("累计三包"))
                        Next
                        CF_List.Add(CF_ID)
                    End If
                End If
            Next
        Next
        Return dtTotal
    End Function
    ''' <summary>
    ''' Keeps rows grouped: the new row goes after the last row with the same 项目 under the same
    ''' CF_ID, otherwise after the customer's last row, otherwise at the end. Merge_Data's vertical
    ''' merges depend on these groups staying contiguous.
    ''' </summary>
    Public Sub InsertRow(ByVal dt As DataTable, ByVal dr As DataRow)
        Dim CF_ID As Integer = dr("CF_ID")
        Dim Pro_Name As String = dr("项目")
        Dim iRi As Integer = GetLastIndexOfRow(dt, "项目", Pro_Name, "CF_ID", CF_ID)
        If iRi >= 0 Then
            DC.InsertRow(dt, dr, iRi + 1)
            Return
        End If
        iRi = GetLastIndexOfRow(dt, "CF_ID", CF_ID)
        If iRi >= 0 Then
            DC.InsertRow(dt, dr, iRi + 1)
            Return
        End If
        AppendRow(dt, dr)
    End Sub
#End Region
    ''' <summary>
    ''' Looks up report columns by name, so the grid must already hold the report table's columns
    ''' before this runs. It builds three header rows: a group label, a sub label and the short
    ''' column caption.
    ''' </summary>
    Public Sub SetupColumnHeader()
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
        fgMR.Cols("累计入库").Caption = "入库"
        fgMR.Cols("累计出库").Caption = "数量"
        fgMR.Cols("本月出库金额").Caption = "本月金额"
        fgMR.Cols("本月出库金额汇总").Caption = "本月金额汇总"
        fgMR.Cols("累计出库金额").Caption = "累计金额"
        fgMR.Cols("累计结算数量").Caption = "数量"
        fgMR.Cols("累计结算金额汇总").Caption = "金额"

        fgMR.Cols("累计回款").Caption = "回款"
        fgMR.Cols("累计三包").Caption = "三包"

        ' Moves the caption row from index 0 to index 2, so rows 0 and 1 are free for the group
        ' and sub labels filled in below.
        fgMR.Rows(0).Move(2)
        ' Str_1 and Str_2 are positional: entry k labels grid column k+1. Each list holds 50
        ' entries, so a grid with more than 51 columns makes Str_1(i - 1) go out of range.
        ' Reordering the report columns means editing both lists the same way.
        Dim Str_1 As New List(Of String)
        Str_1.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "Product_ID", _
                                     "名称", "编码", "客户图号", "版本", "上月结余", _
                                     "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", _
                                     "本月结余", "本月结余", "本月结余", "本月结余", "库存金额(75%)", "库存金额汇总", _
                                     "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户处结余金额", "客户处结余金额汇总", _
                                     "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", _
                                     "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计"})
        Dim Str_2 As New List(Of String)
        Str_2.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "Product_ID", _
                                     "名称", "编码", "客户图号", "版本", "上月结余", _
                                     "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", _
                                     "结余", "其中", "其中", "其中", "库存金额(75%)", "库存金额汇总", _
                                     "上月结余", "本月入库", "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余", "客户处结余金额", "客户处结余金额汇总", _
                                     "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", _
                                     "入库", "出库", "出库", "出库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})

        ' Equal neighbouring texts, such as the three 入库 cells, merge into one spanning group
        ' header once row merging is enabled just below.
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR(0, i) = Str_1(i - 1)
            fgMR(1, i) = Str_2(i - 1)
        Next
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True
        fgMR.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        ' Column-level merging is allowed on every column so that the custom ranges added in
        ' Merge_Data can span data cells as well.
        For i As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowMerging = True
        Next

        CCommon.cfg_Hide_Columns(fgMR, "CF_ID")
        CCommon.cfg_Set_Col_Merging(fgMR, "CF_ID,客户")

        CCommon.cfg_Set_Width(fgMR, "客户", 40)
        CCommon.cfg_AutoSize_Columns(fgMR, "Product_ID,版本")
        ' Every column from 上月结余 to the last one gets width 55, which assumes all numeric columns
        ' follow 上月结余.
        For i As Integer = fgMR.Cols("上月结余").Index To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 55
        Next
        ' Sorting is turned off, so the row order built by InsertRow, which keeps customer groups
        ' together, is the order shown.
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowSorting = False
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the merged ranges from scratch in Custom mode. Row 3 is the first row below the
    ''' three header rows. Customer-level columns merge within each CF_ID group because they hold
    ''' the same value on every row of a customer.
    ''' </summary>
    Public Sub Merge_Data()
        fgMR.MergedRanges.Clear() : fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        CCommon.MergeCol(fgMR, 3, "CF_ID")
        CCommon.MergeCol(fgMR, 3, "项目")
        CCommon.MergeCol(fgMR, 3, "客户")

        CCommon.MergeCol(fgMR, 3, "CF_ID", "库存金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "结余金额汇总")

        CCommon.MergeCol(fgMR, 3, "CF_ID", "应收款上月结余")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "本月票额")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "转账")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "承兑")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "三包罚款")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "应收款本月结余")

        CCommon.MergeCol(fgMR, 3, "CF_ID", "本月出库金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计出库金额")

        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计结算金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计回款")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计三包")
    End Sub

    ''' <summary>
    ''' Drill-down for the current report cell: fills the detail grid with the records behind the
    ''' entered column's value.
    ''' </summary>
    Public Sub fgMR_EnterCell()
        '-----------------------------------------------------------------------
        If fgMR.Col <= 0 Or fgMR.Row <= 2 Then Return
        If fgMR.DataSource Is Nothing Then Return
        If fgMR.Rows.Count <= fgMR.Row Then Return
        If Not fgMR.Cols.Contains("CF_ID") Then Return
        '-----------------------------------------------------------------------
        If IsDBNull(fgMR(fgMR.Row, "CF_ID")) Then Exit Sub
        If fgMR(fgMR.Row, "CF_ID") = 0 Then Exit Sub
        If IsDBNull(fgMR(fgMR.Row, "Product_ID")) Then Exit Sub
        If fgMR(fgMR.Row, "Product_ID") = 0 Then Exit Sub
        '-----------------------------------------------------------------------
        Dim CF_ID As Integer = fgMR(fgMR.Row, "CF_ID")
        Dim Product_ID As Integer = fgMR(fgMR.Row, "Product_ID")
        ' Product-level columns query by customer and product, and customer-level columns by
        ' customer only. 金额 shares the 结算数量 query, 本月退件 reuses the 不合格入库 query, and any other
        ' column clears the detail grid.
        Select Case fgMR.Cols(fgMR.Col).Name
            Case "上月结余" : ShowDetail_InvLm(CF_ID, Product_ID)
            Case "公司出库" : ShowDetail_LocalOut(CF_ID, Product_ID)
            Case "配套入库" : ShowDetail_GoodIn(CF_ID, Product_ID)
            Case "不合格入库" : ShowDetail_NotGoodIn(CF_ID, Product_ID)
            Case "配套出库" : ShowDetail_GoodOut(CF_ID, Product_ID)
            Case "备品出库" : ShowDetail_BackOut(CF_ID, Product_ID)
            Case "零售出库" : ShowDetail_RetailOut(CF_ID, Product_ID)
            Case "0公里" : ShowDetail_NGOut(CF_ID, Product_ID)
            Case "三包" : ShowDetail_WarrantIn(CF_ID, Product_ID)
            Case "其它" : ShowDetail_OtherOut(CF_ID, Product_ID)
            Case "本月结余" : ShowDetail_Inv(CF_ID, Product_ID)
            Case "合格结余" : ShowDetail_Inv_Good(CF_ID, Product_ID)
            Case "不合格结余" : ShowDetail_Inv_NotGood(CF_ID, Product_ID)
            Case "在途" : ShowDetail_OnWay(CF_ID, Product_ID)
            Case "结算上月结余" : ShowDetail_NotInvoicedLm(CF_ID, Product_ID)
            Case "结算本月入库" : ShowDetail_GoodOut_BackOut(CF_ID, Product_ID)
            Case "结算数量" : ShowDetail_InvoicedQty(CF_ID, Product_ID)
            Case "金额" : ShowDetail_InvoicedQty(CF_ID, Product_ID)
            Case "本月退件" : ShowDetail_NotGoodIn(CF_ID, Product_ID)
            Case "结算本月结余" : ShowDetail_NotInvoiced(CF_ID, Product_ID)
            Case "应收款上月结余" : ShowDetail_NotPayLM(CF_ID)
            Case "本月票额" : ShowDetail_Invoiced(CF_ID)
            Case "转账" : ShowDetail_Cash(CF_ID)
            Case "承兑" : ShowDetail_Acceptance(CF_ID)
            Case "三包罚款" : ShowDetail_Warrant_Money(CF_ID)
            Case "应收款本月结余" : ShowDetail_NotPay(CF_ID)
            Case "累计入库" : ShowDetail_SetIn_Accu(CF_ID, Product_ID)
            Case "累计出库" : ShowDetail_SetOut_Accu(CF_ID, Product_ID)
            Case "累计出库金额" : ShowDetail_SetOut_Value_Accu(CF_ID)
            Case "累计结算数量" : ShowDetail_Invoiced_Accu(CF_ID, Product_ID)
            Case "累计结算金额汇总" : ShowDetail_Invoiced_Value_Accu(CF_ID)
            Case "累计回款" : ShowDetail_Pay_Accu(CF_ID)
            Case "累计三包" : ShowDetail_Punish_Accu(CF_ID)
            Case Else
                dgvRDetail.DataSource = Nothing
        End Select
    End Sub

#Region "Search_Detail"
    '-----------------------------------------------------------------------
    Public Sub ShowDetail_InvLm(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        ' Every ShowDetail_* method follows the same pattern: a merged query across all units, an
        ' unbind and rebind so the grid rebuilds its columns for the new table, then column
        ' formatting.
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_InvLm", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部")
        ' Read as a .NET numeric format, this pattern adds thousands separators and up to two
        ' decimals, so 1234567.5 shows as 1,234,567.5 and 12 shows as 12.
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    '-------------------------------------------------------
    Public Sub ShowDetail_LocalOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_LocalOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    '-------------------------------------------------------
    Public Sub ShowDetail_GoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodIn", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    '----------------------------------------------
    Public Sub ShowDetail_NotGoodIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotGoodIn", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
    End Sub
    '-----------------------------------------
    Public Sub ShowDetail_GoodOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_BackOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_GoodOut_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodOut_BackOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    '----------------------------------------------------
    Public Sub ShowDetail_RetailOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_RetailOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    '------------------------------------------------------------
    Public Sub ShowDetail_NGOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NGOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    '-------------------------------------------------------------------
    Public Sub ShowDetail_WarrantIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_WarrantIn", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    '-------------------------------------------------------------------
    Public Sub ShowDetail_OtherOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_OtherOut", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    '---------------------在途明细-----------------------------------------------------
    Public Sub ShowDetail_OnWay(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_Onway", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "发货数,入库数,在途数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "Delivery_ID")
    End Sub

    '-------------------------------------------------------------------------------------
    Public Sub ShowDetail_Inv(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_M", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub

    Public Sub ShowDetail_Inv_Good(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_Good", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_NotGood", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub

    '-----------------------------上月未开票情况-------------------------------------------
    Public Sub ShowDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotInvoicedLM", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
    End Sub
    '-----------------------------本月开票情况---------------------------------------------
    Public Sub ShowDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_InvoicedQty", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        ' The unit price keeps up to ten decimals, so 3.1415926535 shows in full, while quantities
        ' and amounts stop at two.
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
    End Sub
    '-----------------------------本月未开票情况---------------------------------------------
    Public Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotInvoiced", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地,SV_ID")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotPayLM", CF_ID)
        dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Invoiced(ByVal CF_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced", CF_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Cash(ByVal CF_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Cash", CF_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    '----------------------------------------------------------
    Public Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Acceptance", CF_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Warrant_Money(ByVal CF_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Warrant_Money", CF_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        ' The fixed 0.00 ending always shows two decimals, so 1234.5 appears as 1,234.50, unlike
        ' the ##0.## pattern used elsewhere.
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub
    Public Sub ShowDetail_NotPay(ByVal CF_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotPay", CF_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_SetIn_Accu", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_SetOut_Accu", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_SetOut_Value_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_SetOut_Value_Accu", CF_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub
    Public Sub ShowDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced_Accu", CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub
    Public Sub ShowDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced_Value_Accu", CF_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub
    Public Sub ShowDetail_Pay_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Pay_Accu", CF_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Punish_Accu(ByVal CF_ID As Integer)
        Dim dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Punish_Accu", CF_ID)
        dgvRDetail.DataSource = Nothing : dgvRDetail.DataSource = dt
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub
    '----------------------------------------------------------
#End Region

    '---------------------------------------------
#Region "Exe_Query_By_Func_Name"
    ''' <summary>
    ''' Runs the named customer-and-product detail query for each unit. One unit uses Bu. Several
    ''' units reuse one instance, reinitialised per unit: the first unit's result becomes the base
    ''' and the others are appended with DC.AppendTable, so rows come grouped by unit in iBuList
    ''' order.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim sr As New SaleReport_Union_CF_Product
        If iBuList.Count = 0 Then
            Return Nothing
        ElseIf iBuList.Count = 1 Then
            sr.Ini_Data(Bu, Ye, Mo)
            Return sr.Exe_Query_By_Func_Name(FuncName, CF_ID, Product_ID)
        Else
            Dim dt As DataTable = Nothing
            For i As Integer = 0 To iBuList.Count - 1
                sr.Ini_Data(iBuList(i), Ye, Mo)
                Dim dtItem As DataTable = sr.Exe_Query_By_Func_Name(FuncName, CF_ID, Product_ID)
                If i = 0 Then
                    dt = dtItem
                Else
                    DC.AppendTable(dt, dtItem)
                End If
            Next
            Return dt
        End If
    End Function
    ''' <summary>
    ''' Customer-only variant with the same per-unit loop and append order, used for receivable and
    ''' cumulative amount columns that have no product.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        Dim sr As New SaleReport_Union_CF_Product
        If iBuList.Count = 0 Then
            Return Nothing
        ElseIf iBuList.Count = 1 Then
            sr.Ini_Data(Bu, Ye, Mo)
            Return sr.Exe_Query_By_Func_Name(FuncName, CF_ID)
        Else
            Dim dt As DataTable = Nothing
            For i As Integer = 0 To iBuList.Count - 1
                sr.Ini_Data(iBuList(i), Ye, Mo)
                Dim dtItem As DataTable = sr.Exe_Query_By_Func_Name(FuncName, CF_ID)
                If i = 0 Then
                    dt = dtItem
                Else
                    DC.AppendTable(dt, dtItem)
                End If
            Next
            Return dt
        End If
    End Function
#End Region


    ''' <summary>
    ''' Re-runs each cell's detail query and paints the cell with the DetailNotMatch style when the
    ''' detail sum differs from the cell by 1 or more. The run stops early when
    ''' CheckReportWithDetailSum_Stop is called.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim r1Select, r2Select As Integer
        ' A multi-cell selection limits the check to its row span. A single cell leaves both
        ' values at 0, which then selects every data row; with 3 fixed rows and 40 rows in total,
        ' that is rows 3 to 39.
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            r1Select = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            r2Select = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If
        If r1Select = 0 And r2Select = 0 Then
            r1Select = fgMR.Rows.Fixed : r2Select = fgMR.Rows.Count - 1
        End If
        ' Clamps the span to the data rows, so a selection that includes header rows still starts
        ' at the first data row.
        For iRi As Integer = Math.Max(r1Select, fgMR.Rows.Fixed) To Math.Min(r2Select, fgMR.Rows.Count - 1)
            If CheckDetailStop = True Then Exit For
            ' Shows the data-row number counted from 1 (row 3 with 3 fixed rows shows 第1行).
            ' DoEvents lets the window repaint and handle a stop request between rows.
            lbl.Text = "第" & iRi - fgMR.Rows.Fixed + 1 & "行"
            Application.DoEvents()

            '采购数据校对-------------------------------------------------------------------
            CheckSum(iRi, "上月结余", "GetDetail_InvLm", "剩余数量")

            CheckSum(iRi, "配套入库", "GetDetail_GoodIn", "数量")
            CheckSum(iRi, "不合格入库", "GetDetail_NotGoodIn", "数量")
            '出库数据校对-----------------------------------------------------------------------
            CheckSum(iRi, "配套出库", "GetDetail_GoodOut", "数量")
            CheckSum(iRi, "备品出库", "GetDetail_BackOut", "数量")
            CheckSum(iRi, "零售出库", "GetDetail_RetailOut", "数量")
            CheckSum(iRi, "0公里", "GetDetail_NGOut", "数量")
            CheckSum(iRi, "三包", "GetDetail_WarrantIn", "数量")
            CheckSum(iRi, "其它", "GetDetail_OtherOut", "数量")
            '结余数据校对-------------------------------------------------------------------------
            CheckSum(iRi, "本月结余", "GetDetail_Inv_M", "剩余数量")
            CheckSum(iRi, "合格结余", "GetDetail_Inv_Good", "剩余数量")
            CheckSum(iRi, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")

            CheckSum(iRi, "在途", "GetDetail_Inv_Onway", "在途数量")
            ' Customer totals that are derived inside the report are checked against the report's
            ' own rows instead of a detail query.
            CheckSum_ByMySelf(iRi, "库存金额汇总", "库存金额(75%)")
            '结算情况---------------------------------------------------------------------------
            CheckSum(iRi, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            CheckSum(iRi, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
            CheckSum(iRi, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            CheckSum(iRi, "金额", "GetDetail_InvoicedQty", "含税金额")
            CheckSum(iRi, "本月退件", "GetDetail_NotGoodIn", "数量")

            CheckSum(iRi, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
            CheckSum_ByMySelf(iRi, "结余金额汇总", "结余金额")

            '已支付情况-------------------------------------------------------------------
            CheckSum_CF(iRi, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
            CheckSum_CF(iRi, "本月票额", "GetDetail_Invoiced", "金额")
            CheckSum_CF(iRi, "转账", "GetDetail_Cash", "金额")
            CheckSum_CF(iRi, "承兑", "GetDetail_Acceptance", "金额")
            CheckSum_CF(iRi, "三包罚款", "GetDetail_Warrant_Money", "金额")
            CheckSum_CF(iRi, "应收款本月结余", "GetDetail_NotPay", "未支付金额")

            CheckSum(iRi, "累计入库", "GetDetail_SetIn_Accu", "数量")
            CheckSum(iRi, "累计出库", "GetDetail_SetOut_Accu", "数量")

            CheckSum_ByMySelf(iRi, "本月出库金额汇总", "本月出库金额")
            CheckSum_CF(iRi, "累计出库金额", "GetDetail_SetOut_Value_Accu", "金额")
            CheckSum(iRi, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            CheckSum_CF(iRi, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")

            CheckSum_CF(iRi, "累计回款", "GetDetail_Pay_Accu", "金额")
            CheckSum_CF(iRi, "累计三包", "GetDetail_Punish_Accu", "金额")
            Application.DoEvents()
        Next
        lbl.Text = ""
    End Sub

    ''' <summary>
    ''' Product-level check: compares one cell with the sum of DetailCol over the merged detail
    ''' query for the row's customer and product.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = fgMR(Ri, "CF_ID")
        Dim Product_ID As Integer = fgMR(Ri, "Product_ID")
        Dim CheckFit As Boolean = False, Ci As Integer, dt As DataTable
        Ci = fgMR.Cols(ColName).Index
        dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Product_ID)
        ' A blank or zero cell with no detail rows counts as matching and needs no sum.
        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            CheckFit = True : Exit Sub
        End If

        Dim fgV As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        ' DetailCol goes into the expression without brackets, which works only for plain names.
        ' CheckSum_ByMySelf brackets its name because 库存金额(75%) contains parentheses.
        Dim dtV As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)

        ' Differences under 1 are tolerated: 100.4 against 99.6 (difference 0.8) passes, while 101
        ' against 99.9 (difference 1.1) is flagged.
        If Math.Abs(fgV - dtV) >= 1 Then
            CheckFit = False
        Else
            CheckFit = True : Exit Sub
        End If
        If CheckFit = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub
    ''' <summary>
    ''' Customer-level version of CheckSum: the detail query takes only CF_ID, and the same empty
    ''' rule and tolerance of 1 apply.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = fgMR(Ri, "CF_ID")
        Dim CheckFit As Boolean = False, Ci As Integer, dt As DataTable
        Ci = fgMR.Cols(ColName).Index
        dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            CheckFit = True : Exit Sub
        End If
        Dim fgV As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        Dim dtV As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)

        If Math.Abs(fgV - dtV) >= 1 Then
            CheckFit = False
        Else
            CheckFit = True : Exit Sub
        End If
        If CheckFit = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub
    ''' <summary>
    ''' Checks a customer total against the sum of a per-row column across every row of the bound
    ''' DataTable with the same CF_ID. Rows worth 30 and 70 should give 100 on each of the
    ''' customer's rows.
    ''' </summary>
    Private Sub CheckSum_ByMySelf(ByVal Ri As Integer, ByVal ColName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = fgMR(Ri, "CF_ID")
        Dim CheckFit As Boolean = False, Ci As Integer, dt As DataTable
        Ci = fgMR.Cols(ColName).Index
        dt = DirectCast(fgMR.DataSource, DataTable)

        Dim fgV As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
        ' Brackets let column names containing parentheses or other symbols, such as 库存金额(75%), be
        ' parsed in the Compute expression.
        Dim dtV As Decimal = DC.Isnull(dt.Compute("Sum([" & DetailCol & "])", "CF_ID=" & CF_ID), 0)
        If Math.Abs(fgV - dtV) >= 1 Then
            CheckFit = False
        Else
            CheckFit = True : Exit Sub
        End If
        If CheckFit = False Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub
    ''' <summary>
    ''' Only raises the flag: the row in progress finishes all its checks, and the loop exits before
    ''' the next row.
    ''' </summary>
    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub
    ''' <summary>
    ''' The style is looked up by name in the grid's Styles collection, so DetailNotMatch has to be
    ''' defined there before a check runs.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))
    End Sub


#Region "Real_Time_Stat_Inv_Too_Much"
    ''' <summary>
    ''' Same dispatch as Real_Time_Stat_Sale, but builds the excess-stock report through
    ''' SaleReport_Union_CF.
    ''' </summary>
    Public Function Real_Time_Stat_Inv_Too_Much() As DataTable
        DC.GetLM_Ye(New Date(Ye, Mo, 1)) : DC.GetLM_Mo(New Date(Ye, Mo, 1))
        If iBuList Is Nothing Then
            Return Nothing
        ElseIf iBuList.Count = 1 Then
            Return One_Ac_Book_Stat_Inv_Too_Much()
        ElseIf iBuList.Count > 1 Then
            Return More_Ac_Book_Stat_Inv_Too_Much()
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Delegates the whole excess-stock report for iBu to a single SaleReport_Union_CF that shares
    ''' the report grid.
    ''' </summary>
    Private Function One_Ac_Book_Stat_Inv_Too_Much() As DataTable
        Dim r As New SaleReport_Union_CF
        r.Ini_Data(iBu, Ye, Mo)
        r.fgReport = fgReport
        Return r.Real_Time_Stat_Inv_Too_Much(Ye, Mo)
    End Function
    ''' <summary>
    ''' Merges the unit tables into dts(0). Products or customers new to the total are appended or
    ''' inserted unchanged. Matching rows sum 本月结余 and 本月出库, then recompute the daily quantity,
    ''' required stock and excess columns from the combined figures.
    ''' </summary>
    Private Function More_Ac_Book_Stat_Inv_Too_Much() As DataTable
        Dim rs As New List(Of SaleReport_Union_CF)
        Dim dts As New List(Of DataTable)
        For i As Integer = 0 To iBuList.Count - 1
            Dim r As New SaleReport_Union_CF
            r.Ini_Data(iBuList(i), Ye, Mo)
            r.fgReport = fgReport
            Dim dtItem As DataTable = r.Real_Time_Stat_Inv_Too_Much(Ye, Mo)
            dts.Add(dtItem)
        Next
        Dim dtTotal As DataTable = dts(0)
        For iBu As Integer = 1 To dts.Count - 1
            Dim dtItem As DataTable = dts(iBu)
            Dim CF_List As List(Of Integer) = New List(Of Integer)
            For i As Integer = 0 To dtItem.Rows.Count - 1
                Dim drItem As DataRow = dtItem.Rows(i)
                Dim CF_ID As Integer = drItem("CF_ID")
                Dim Product_ID As Integer = drItem("Product_ID")
                Dim drTotal As DataRow = Find_In_Table_First_Row(dtTotal, "CF_ID,Product_ID", CF_ID, Product_ID)
                If drTotal Is Nothing Then
                    Dim drTotal_CF As DataRow = Find_In_Table_First_Row(dtTotal, "CF_ID", CF_ID)
                    If drTotal_CF Is Nothing Then
                        AppendRow(dtTotal, drItem)
                    Else   'find CF_row, but not find CF_Pro_ID row
                        InsertRow(dtTotal, drItem)
                        If Not CF_List.Contains(CF_ID) Then
                            Dim drsTotal_CF() As DataRow = dtTotal.Select("CF_ID=" & CF_ID)
                            Dim drTemp_CF As DataRow = dtTotal.NewRow
                            CopyRow(drTotal_CF, drTemp_CF)
                            CF_List.Add(CF_ID)
                        End If
                    End If
                Else   '找到CF_row，CF_Pro_ID row
                    Dim drTemp As DataRow = dtTotal.NewRow
                    CopyRow(drTotal, drTemp)
                    drTotal("本月结余") = PlusNullable(drTotal("本月结余"), drItem("本月结余"))
                    drTotal("本月出库") = PlusNullable(drTotal("本月出库"), drItem("本月出库"))
                    ' Merged rows always use a 1% penalty rate, which feeds 库存超出罚款额 below.
                    drTotal("超出率") = 0.01
                    Dim Unit_Price As Decimal = Isnull(drTotal("单价含税"), 0)
                    Dim Inv As Decimal = Isnull(drTotal("本月结余"), 0)
                    Dim OutM As Decimal = Isnull(drTotal("本月出库"), 0)
                    ' The Decimal quotient is rounded to the nearest even integer on assignment:
                    ' 520 gives 20, 533 (20.5) gives 20, and 559 (21.5) gives 22.
                    Dim QtyDay As Integer = OutM / 26
                    ' 天数 is converted directly, so it must be non-null on every matched row.
                    Dim Days As Integer = drTotal("天数")
                    drTotal("日装车量") = QtyDay
                    drTotal("公司要求库存") = Days * QtyDay
                    ' The excess columns are written only when stock exceeds the requirement;
                    ' otherwise they are set to zero.
                    If Inv > Days * QtyDay Then
                        ' Example: 本月结余 700, 天数 30 and a daily quantity of 20 give a required
                        ' stock of 600 and an excess of 100. With a 单价含税 of 12.5, that is 1250 in
                        ' value and a penalty of 12.5.
                        Dim q As Integer = Inv - Days * QtyDay
                        drTotal("库存超出数量") = q
                        drTotal("库存超出金额") = q * Unit_Price
                        drTotal("库存超出罚款额") = q * Unit_Price * drTotal("超出率")
                    Else
                        drTotal("库存超出数量") = 0
                        drTotal("库存超出金额") = 0
                        drTotal("库存超出罚款额") = 0
                    End If
                End If
            Next
        Next
        Return dtTotal
    End Function

#End Region

End Class
