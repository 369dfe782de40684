' Builds a customer-by-product sales, stock, invoicing and receivables report across several
' accounting books by running one SaleReport_ByCF per book and merging the returned DataTables on
' CF_ID and PS_ID. Callers set the warehouses, books and grids through the properties, then call
' Real_Time_Stat_Sale or Real_Time_Stat_Inv_Too_Much, which also store the year and month that
' every later detail query uses. SetupColumnHeader and Merge_Data lay out the bound grid with
' three header rows and merged per-customer cells. Detail views and the consistency checks fetch
' rows through Exe_Query_By_Func_Name, which runs a named query per book and appends the results.
Imports C1.Win.C1FlexGrid
Imports DataControl

''' <summary>
''' Keeps no report data between calls except the chosen period; each report or detail request
''' builds fresh SaleReport_ByCF instances from the values held in the properties below.
''' </summary>
Public Class SaleReport_ByCF_ManySHB

#Region " Attributes "

    Private Wa As ERP.WareHouse
    Private AW As ERP.t_Awarehouse
    Private iBook As ERP.Ac_Book
    ''' <summary>
    ''' The number of books here decides every branch below: none gives Nothing, one delegates
    ''' directly, and more than one runs a query per book and merges the results.
    ''' </summary>
    Private iBooks As List(Of ERP.Ac_Book)
    Private iBu As ERP.Bu

    ''' <summary>
    ''' Target of every ShowDetail method; each call rebinds it to a new detail table.
    ''' </summary>
    Private dgvRDetail As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' The same grid object is exposed as fgReport, so code that reads through fgReport and styles
    ''' cells through fgMR is working on one grid.
    ''' </summary>
    Private fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Only Merge_Data_InvTM touches this grid; the inventory-excess table itself is returned to
    ''' the caller, not bound here.
    ''' </summary>
    Private fgInvTM As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Shows progress while CheckReportWithDetailSum runs and is cleared when it ends.
    ''' </summary>
    Private lbl As C1.Win.C1Ribbon.RibbonLabel

    ''' <summary>
    ''' Ye and Mo default to the current year and month and are overwritten by each statistics call.
    ''' The detail queries read them, so details reflect the period of the last report built, or
    ''' today's period if none has been built yet.
    ''' </summary>
    Private Ye As Integer = Year(Today)
    Private Mo As Integer = Month(Today)

#End Region

#Region " Order Information "

    ''' <summary>
    ''' Passed unchanged to every per-book SaleReport_ByCF and to Ini_Data for detail queries.
    ''' </summary>
    Public Property Warehouse() As ERP.WareHouse
        Get
            Return Wa
        End Get
        Set(ByVal Value As ERP.WareHouse)
            Wa = Value
        End Set
    End Property

    Public Property AWarehouse() As ERP.t_Awarehouse
        Get
            Return AW
        End Get
        Set(ByVal Value As ERP.t_Awarehouse)
            AW = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only on the single-book paths of the sales statistics and the detail queries; the
    ''' multi-book paths and the inventory-excess report take Bu from each book.
    ''' </summary>
    Public Property Bu() As ERP.Bu
        Get
            Return iBu
        End Get
        Set(ByVal Value As ERP.Bu)
            iBu = Value
        End Set
    End Property

    Public Property Ac_Book() As ERP.Ac_Book
        Get
            Return iBook
        End Get
        Set(ByVal Value As ERP.Ac_Book)
            iBook = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before any detail query, since Exe_Query_By_Func_Name reads Count without a
    ''' Nothing check. The statistics methods do check for Nothing.
    ''' </summary>
    Public Property Ac_Books() As List(Of ERP.Ac_Book)
        Get
            Return iBooks
        End Get
        Set(ByVal Value As List(Of ERP.Ac_Book))
            iBooks = Value
        End Set
    End Property

    ''' <summary>
    ''' Handed to each per-book SaleReport_ByCF and read back by the layout, merge and check methods
    ''' of this class.
    ''' </summary>
    Public Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal Value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = Value
        End Set
    End Property

    Public Property fgInvTooMuch() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgInvTM
        End Get
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgInvTM = value
        End Set
    End Property

    Public Property DgvDetail() As System.Windows.Forms.DataGridView
        Get
            Return dgvRDetail
        End Get
        Set(ByVal Value As System.Windows.Forms.DataGridView)
            dgvRDetail = Value
        End Set
    End Property

    Public Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property

#End Region

#Region " Query And Update Detail Data "

    ''' <summary>
    ''' Entry point for the sales report. It records the period in Ye and Mo before dispatching on
    ''' the book count. Cal_All_Cols is passed through to SaleReport_ByCF unchanged.
    ''' </summary>
    Public Function Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable

        Ye = _Ye
        Mo = _Mo

        ' Both calls receive the first day of the requested month; their return values are not
        ' used here.
        DC.GetLM_Ye(New Date(Ye, Mo, 1))
        DC.GetLM_Mo(New Date(Ye, Mo, 1))

        ' An unset book list and an empty list both yield Nothing, so callers must handle a
        ' missing table.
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
    ''' With a single book there is nothing to merge, so the SaleReport_ByCF result is returned as
    ''' is.
    ''' </summary>
    Private Function One_Ac_Book_Stat(ByVal Ye As Integer, ByVal Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable

        Dim ReportProc As SaleReport_ByCF = New SaleReport_ByCF
        With ReportProc
            .Warehouse = Warehouse
            .AWarehouse = AWarehouse
            ' Bu comes from this object's Bu property, not from the book, so for one book the
            ' caller must set Bu to match it.
            .Bu = iBu
            .Ac_Book = iBooks(0)
            .DgvDetail = DgvDetail
            .fgReport = fgReport
        End With

        ' The returned table is whatever SaleReport_ByCF builds; its column set is what
        ' SetupColumnHeader and Merge_Data expect.
        Return ReportProc.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)

    End Function

    ''' <summary>
    ''' Merges the per-book tables into the first one. Row-level columns are added for matching
    ''' (CF_ID, PS_ID) rows. Customer-level columns, which hold one total repeated on every row of a
    ''' customer, are adjusted once per customer per source table. New rows are inserted next to
    ''' their customer's existing rows, which keeps each customer contiguous for the CF_ID merging
    ''' done in Merge_Data.
    ''' </summary>
    Private Function More_Ac_Book_Stat(ByVal Ye As Integer, ByVal Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable

        Dim DR As DataRow

        Dim ReportProcS As New List(Of SaleReport_ByCF)
        Dim Dt_list As New List(Of DataTable)

        ' Each book gets its own processor with that book's Bu, so each sub-table covers only one
        ' book.
        For I = 0 To iBooks.Count - 1
            Dim ReportProc As SaleReport_ByCF = New SaleReport_ByCF
            With ReportProc
                .Warehouse = Warehouse
                .AWarehouse = AWarehouse
                .Bu = iBooks(I).Bu
                .Ac_Book = iBooks(I)
                .DgvDetail = DgvDetail
                .fgReport = fgReport
            End With

            Dim Dt_Sub As DataTable
            ' All books are queried before any merging starts, so the merged result is not
            ' available until every book has returned.
            Dt_Sub = ReportProc.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
            Dt_list.Add(Dt_Sub)

        Next

        Dim dt_all, Dt_Cur As DataTable

        ' The first book's table is the accumulator and is changed in place. It is the object
        ' returned, and its row order is the base order of the report.
        dt_all = Dt_list(0)

        Dim CF_ID, PS_ID As Integer
        Dim ProjectName As String

        Dim Find_CF As List(Of Integer)

        ' Index starts at 1 because table 0 is already the accumulator. Rows are inserted into
        ' dt_all only, so walking Dt_Cur by index stays stable.
        For Index = 1 To Dt_list.Count - 1

            Dt_Cur = Dt_list(Index)

            ' Reset for each source table, so that each table's customer-level figures are added
            ' into the totals once, no matter how many of its rows belong to that customer.
            Find_CF = New List(Of Integer)

            ' For example, customer 7 has rows for PS_ID 1 and 2 in book A with 转账 = 100 on both.
            ' Book B has PS_ID 1 with 转账 = 40. Its row matches, so the row-level columns are
            ' combined. Since 7 is not yet in Find_CF, both customer-7 rows become 140.
            For RI = 0 To Dt_Cur.Rows.Count - 1

                DR = Dt_Cur.Rows(RI)

                CF_ID = DR("CF_ID")
                ' A null project name becomes an empty string so it can be used as a lookup value
                ' for GetLastIndexOfRow.
                ProjectName = DC.Isnull(DR("项目"), "")
                PS_ID = DR("PS_ID")

                Dim Dr_Find As DataRow
                ' Rows are matched on the customer and product-structure pair only; 项目 takes no
                ' part in matching, only in placement.
                Dr_Find = DC.Find_In_Table_First_Row(dt_all, "CF_ID,PS_ID", CF_ID, PS_ID)

                If Dr_Find Is Nothing Then

                    ' If not find then check repeat file for first find
                    Dim DR_A_CF As DataRow = DC.Find_In_Table_First_Row(dt_all, "CF_ID", CF_ID)

                    ' A customer unseen in the accumulator is appended at the end. Its
                    ' customer-level figures are already complete from this table, so it is marked
                    ' in Find_CF straight away.
                    If DR_A_CF Is Nothing Then  ' Not find any customer

                        DC.AppendRow(dt_all, DR)
                        Find_CF.Add(CF_ID)

                    Else ' Find the customer

                        ' The row is placed after the last row with the same customer and project.
                        ' If there is none, it goes after the customer's last row. This keeps rows
                        ' grouped by customer, then by project.
                        Dim LastIndex As Integer = DC.GetLastIndexOfRow(dt_all, "CF_ID", CF_ID, "项目", ProjectName)
                        Dim LastIndex_CF As Integer = DC.GetLastIndexOfRow(dt_all, "CF_ID", CF_ID)

                        ' Appends when neither index is found. Otherwise it prefers the project
                        ' position, then the customer position. InsertRow at last index + 1 places
                        ' the row directly after that match.
                        If LastIndex_CF = -1 And LastIndex = -1 Then

                            DC.AppendRow(dt_all, DR)

                        ElseIf LastIndex >= 0 Then
                            DC.InsertRow(dt_all, DR, LastIndex + 1)
                        Else
                            DC.InsertRow(dt_all, DR, LastIndex_CF + 1)
                        End If

                        ' On the first row of this customer from the current table, every row of
                        ' that customer, including the one just inserted, gets the old total plus
                        ' this row's customer-level figures.
                        If Not Find_CF.Contains(CF_ID) Then

                            ' Get already row and update for sum 
                            Dim DRs As DataRow()

                            ' The Select runs after the insert, so the new row is among DRs and
                            ' receives the combined totals too.
                            DRs = dt_all.Select("CF_ID=" & CF_ID)

                            Dim LastRow As DataRow
                            LastRow = dt_all.NewRow
                            ' A detached copy of the customer's first row gives one fixed base
                            ' value. Every row then receives the same base + DR sum, independent
                            ' of what each row held before.
                            DC.CopyRow(DR_A_CF, LastRow)

                            ' Only columns holding one value per customer are combined here;
                            ' row-level quantities of an unmatched row are taken from DR
                            ' unchanged.
                            For Ir = 0 To DRs.Length - 1

                                DRs(Ir)("库存金额汇总") = DC.PlusNullable(LastRow("库存金额汇总"), DR("库存金额汇总"))
                                DRs(Ir)("结余金额汇总") = DC.PlusNullable(LastRow("结余金额汇总"), DR("结余金额汇总"))

                                DRs(Ir)("应收款上月结余") = DC.PlusNullable(LastRow("应收款上月结余"), DR("应收款上月结余"))

                                DRs(Ir)("本月票额") = DC.PlusNullable(LastRow("本月票额"), DR("本月票额"))
                                DRs(Ir)("转账") = DC.PlusNullable(LastRow("转账"), DR("转账"))
                                DRs(Ir)("承兑") = DC.PlusNullable(LastRow("承兑"), DR("承兑"))
                                DRs(Ir)("三包罚款") = DC.PlusNullable(LastRow("三包罚款"), DR("三包罚款"))

                                DRs(Ir)("应收款本月结余") = DC.PlusNullable(LastRow("应收款本月结余"), DR("应收款本月结余"))

                                DRs(Ir)("本月出库金额汇总") = DC.PlusNullable(LastRow("本月出库金额汇总"), DR("本月出库金额汇总"))
                                DRs(Ir)("期初未结算金额汇总") = DC.PlusNullable(LastRow("期初未结算金额汇总"), DR("期初未结算金额汇总"))

                                DRs(Ir)("累计出库金额") = DC.PlusNullable(LastRow("累计出库金额"), DR("累计出库金额"))
                                DRs(Ir)("累计结算金额汇总") = DC.PlusNullable(LastRow("累计结算金额汇总"), DR("累计结算金额汇总"))
                                DRs(Ir)("累计回款") = DC.PlusNullable(LastRow("累计回款"), DR("累计回款"))
                                DRs(Ir)("累计三包") = DC.PlusNullable(LastRow("累计三包"), DR("累计三包"))

                            Next

                            ' Marks the customer as done for this table, so later rows of the same
                            ' customer in this table do not add the customer-level figures again.
                            Find_CF.Add(CF_ID)

                        Else
                            ' For later rows of an already-combined customer, the customer-level
                            ' columns are copied from the customer's first row to all its rows.
                            ' The newly inserted row thus shows the merged totals instead of its
                            ' own book's figures.
                            For Each D As DataRow In dt_all.Select("CF_ID=" & CF_ID)
                                For Each ColN As String In New String() {"库存金额汇总", "结余金额汇总", "应收款上月结余", "本月票额", "转账", "承兑", "三包罚款", "应收款本月结余", "本月出库金额汇总", "期初未结算金额汇总", "累计出库金额", "累计结算金额汇总", "累计回款", "累计三包"}
                                    D(ColN) = DR_A_CF(ColN)
                                Next
                            Next
                        End If

                    End If
                Else

                    Dim CR As DataRow

                    ' CR is taken before any column is changed. Its customer-level values are the
                    ' base for the totals below, while Dr_Find's row-level columns are updated in
                    ' place.
                    CR = dt_all.NewRow
                    DC.CopyRow(Dr_Find, CR)

                    ' Row-level quantities and amounts of a matched row are combined field by
                    ' field. Columns not listed, such as names and prices, keep the first book's
                    ' values.
                    Dr_Find("上月结余") = DC.PlusNullable(Dr_Find("上月结余"), DR("上月结余"))

                    Dr_Find("公司出库") = DC.PlusNullable(Dr_Find("公司出库"), DR("公司出库"))
                    Dr_Find("配套入库") = DC.PlusNullable(Dr_Find("配套入库"), DR("配套入库"))
                    Dr_Find("不合格入库") = DC.PlusNullable(Dr_Find("不合格入库"), DR("不合格入库"))

                    Dr_Find("配套出库") = DC.PlusNullable(Dr_Find("配套出库"), DR("配套出库"))
                    Dr_Find("备品出库") = DC.PlusNullable(Dr_Find("备品出库"), DR("备品出库"))
                    Dr_Find("零售出库") = DC.PlusNullable(Dr_Find("零售出库"), DR("零售出库"))
                    Dr_Find("0公里") = DC.PlusNullable(Dr_Find("0公里"), DR("0公里"))
                    Dr_Find("三包") = DC.PlusNullable(Dr_Find("三包"), DR("三包"))
                    Dr_Find("其它") = DC.PlusNullable(Dr_Find("其它"), DR("其它"))

                    Dr_Find("本月结余") = DC.PlusNullable(Dr_Find("本月结余"), DR("本月结余"))

                    Dr_Find("合格结余") = DC.PlusNullable(Dr_Find("合格结余"), DR("合格结余"))
                    Dr_Find("不合格结余") = DC.PlusNullable(Dr_Find("不合格结余"), DR("不合格结余"))

                    Dr_Find("在途") = DC.PlusNullable(Dr_Find("在途"), DR("在途"))
                    Dr_Find("库存金额(75%)") = DC.PlusNullable(Dr_Find("库存金额(75%)"), DR("库存金额(75%)"))

                    Dr_Find("结算上月结余") = DC.PlusNullable(Dr_Find("结算上月结余"), DR("结算上月结余"))
                    Dr_Find("结算本月入库") = DC.PlusNullable(Dr_Find("结算本月入库"), DR("结算本月入库"))

                    Dr_Find("结算数量") = DC.PlusNullable(Dr_Find("结算数量"), DR("结算数量"))
                    Dr_Find("金额") = DC.PlusNullable(Dr_Find("金额"), DR("金额"))
                    Dr_Find("本月退件") = DC.PlusNullable(Dr_Find("本月退件"), DR("本月退件"))
                    Dr_Find("结算本月结余") = DC.PlusNullable(Dr_Find("结算本月结余"), DR("结算本月结余"))

                    Dr_Find("结余金额") = DC.PlusNullable(Dr_Find("结余金额"), DR("结余金额"))

                    Dr_Find("期初未结算数量") = DC.PlusNullable(Dr_Find("期初未结算数量"), DR("期初未结算数量"))
                    Dr_Find("期初未结算金额") = DC.PlusNullable(Dr_Find("期初未结算金额"), DR("期初未结算金额"))

                    Dr_Find("累计入库") = DC.PlusNullable(Dr_Find("累计入库"), DR("累计入库"))
                    Dr_Find("累计出库") = DC.PlusNullable(Dr_Find("累计出库"), DR("累计出库"))
                    Dr_Find("本月出库金额") = DC.PlusNullable(Dr_Find("本月出库金额"), DR("本月出库金额"))

                    Dr_Find("累计结算数量") = DC.PlusNullable(Dr_Find("累计结算数量"), DR("累计结算数量"))

                    ' Same once-per-customer rule as in the unmatched branch, but the base comes
                    ' from the snapshot of the matched row taken before its update.
                    If Not Find_CF.Contains(CF_ID) Then

                        ' Get already row and update for sum 
                        Dim DRs As DataRow()

                        DRs = dt_all.Select("CF_ID=" & CF_ID)

                        For Ir = 0 To DRs.Length - 1

                            ' Every row of the customer is set from CR + DR, never from its own
                            ' cell. Repeated runs for the same table are prevented by Find_CF, not
                            ' by the arithmetic.
                            DRs(Ir)("库存金额汇总") = DC.PlusNullable(CR("库存金额汇总"), DR("库存金额汇总"))
                            DRs(Ir)("结余金额汇总") = DC.PlusNullable(CR("结余金额汇总"), DR("结余金额汇总"))

                            DRs(Ir)("应收款上月结余") = DC.PlusNullable(CR("应收款上月结余"), DR("应收款上月结余"))

                            DRs(Ir)("本月票额") = DC.PlusNullable(CR("本月票额"), DR("本月票额"))
                            DRs(Ir)("转账") = DC.PlusNullable(CR("转账"), DR("转账"))
                            DRs(Ir)("承兑") = DC.PlusNullable(CR("承兑"), DR("承兑"))
                            DRs(Ir)("三包罚款") = DC.PlusNullable(CR("三包罚款"), DR("三包罚款"))

                            DRs(Ir)("应收款本月结余") = DC.PlusNullable(CR("应收款本月结余"), DR("应收款本月结余"))

                            DRs(Ir)("本月出库金额汇总") = DC.PlusNullable(CR("本月出库金额汇总"), DR("本月出库金额汇总"))
                            DRs(Ir)("期初未结算金额汇总") = DC.PlusNullable(CR("期初未结算金额汇总"), DR("期初未结算金额汇总"))

                            DRs(Ir)("累计出库金额") = DC.PlusNullable(CR("累计出库金额"), DR("累计出库金额"))
                            DRs(Ir)("累计结算金额汇总") = DC.PlusNullable(CR("累计结算金额汇总"), DR("累计结算金额汇总"))
                            DRs(Ir)("累计回款") = DC.PlusNullable(CR("累计回款"), DR("累计回款"))
                            DRs(Ir)("累计三包") = DC.PlusNullable(CR("累计三包"), DR("累计三包"))

                        Next

                        Find_CF.Add(CF_ID)

                    End If
                End If
            Next
        Next

        ' Returns Dt_list(0) itself after merging. Later books contribute only through rows
        ' appended to it or values combined into it.
        Return dt_all

    End Function

    ''' <summary>
    ''' Must run after the report table is bound to fgMR, because every caption and header
    ''' assignment looks columns up by name. It sets short captions, moves the caption row down and
    ''' writes two header text rows above it. Cells with equal text can then be merged into group
    ''' headers.
    ''' </summary>
    Public Sub SetupColumnHeader()
        With fgMR
            .Cols("配套出库").Caption = "配套"
            .Cols("备品出库").Caption = "备品"
            .Cols("零售出库").Caption = "零售"

            .Cols("本月结余").Caption = "结余"
            .Cols("合格结余").Caption = "合格"
            .Cols("不合格结余").Caption = "不合格"

            .Cols("结算上月结余").Caption = "上月结余"
            .Cols("结算本月入库").Caption = "本月入库"

            .Cols("结算数量").Caption = "数量"
            .Cols("结算本月结余").Caption = "本月结余"

            .Cols("结余金额").Caption = "客户处结余金额"
            .Cols("结余金额汇总").Caption = "客户处结余金额汇总"

            .Cols("应收款上月结余").Caption = "上月结余"
            .Cols("三包罚款").Caption = "三包"
            .Cols("应收款本月结余").Caption = "本月结余"

            .Cols("期初未结算数量").Caption = "数量"
            .Cols("期初未结算金额").Caption = "金额"
            .Cols("期初未结算金额汇总").Caption = "金额汇总"

            .Cols("累计入库").Caption = "入库"
            .Cols("累计出库").Caption = "数量"

            .Cols("本月出库金额").Caption = "本月销售金额"
            .Cols("本月出库金额汇总").Caption = "本月金额汇总"

            .Cols("累计出库金额").Caption = "累计金额"
            .Cols("累计结算数量").Caption = "数量"
            .Cols("累计结算金额汇总").Caption = "金额"

            .Cols("累计回款").Caption = "回款"
            .Cols("累计三包").Caption = "三包"

            ' The original caption row moves from index 0 to index 2. That frees rows 0 and 1 for
            ' the group labels written below, giving three header rows in total.
            .Rows(0).Move(2)

            Dim header1, header2 As List(Of String)
            header1 = New List(Of String)
            ' Each list holds 53 entries, one per grid column after column 0, in the table's
            ' column order. Adding, removing or reordering a report column needs a matching change
            ' in both lists.
            header1.AddRange(New String() {"CF_ID" _
                                           , "客户", "项目", "No", "Product_ID", "PS_ID" _
                                          , "名称", "编码", "客户图号", "版本" _
                                          , "上月结余" _
                                          , "入库", "入库", "入库" _
                                          , "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库" _
                                          , "本月销售金额" _
                                          , "本月结余", "本月结余", "本月结余", "本月结余" _
                                          , "库存金额(75%)", "库存金额汇总" _
                                          , "客户结算情况", "客户结算情况", "客户结算情况" _
                                          , "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况" _
                                          , "客户处结余金额", "客户处结余金额汇总" _
                                          , "应收款", "应收款", "应收款", "应收款", "应收款", "应收款" _
                                          , "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", _
                                           "累计", "累计", "累计"})

            header2 = New List(Of String)
            header2.AddRange(New String() {"CF_ID" _
                                           , "客户", "项目", "No", "Product_ID", "PS_ID" _
                                          , "名称", "编码", "客户图号", "版本" _
                                          , "上月结余" _
                                          , "公司出库", "配套入库", "不合格入库" _
                                          , "配套", "备品", "零售", "退货", "退货", "其它" _
                                          , "本月销售金额" _
                                          , "结余", "其中", "其中", "其中" _
                                          , "库存金额(75%)", "库存金额汇总" _
                                          , "上月结余", "本月入库", "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余" _
                                          , "客户处结余金额", "客户处结余金额汇总" _
                                          , "上月结余", "本月票额" _
                                          , "本月收回", "本月收回", "本月收回", "本月结余" _
                                          , "期初未结算", "期初未结算", "期初未结算" _
                                          , "入库", "出库", "出库", "出库", "结算(开票)", "结算(开票)" _
                                          , "回款", "三包"})

            ' Column 0 is skipped, so header entry i - 1 belongs to grid column i. A grid with
            ' more than 54 columns would read past the end of the lists.
            For i As Integer = 1 To .Cols.Count - 1
                .Item(0, i) = header1(i - 1)
                .Item(1, i) = header2(i - 1)
            Next

            ' Row merging is enabled on all three header rows so repeated labels such as "应收款"
            ' span their columns.
            .Rows(0).AllowMerging = True
            .Rows(1).AllowMerging = True
            .Rows(2).AllowMerging = True

            .Rows(0).TextAlign = TextAlignEnum.CenterCenter
            .Rows(1).TextAlign = TextAlignEnum.CenterCenter
            .Rows(2).TextAlign = TextAlignEnum.CenterCenter

            For i As Integer = 0 To .Cols.Count - 1
                .Cols(i).AllowMerging = True
            Next

            ' CF_ID stays in the table because matching, merging and the checks read it, but it is
            ' hidden from view.
            C1_Common.CCommon.cfg_Hide_Columns(fgMR, "CF_ID", False)
            C1_Common.CCommon.cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)

            C1_Common.CCommon.cfg_Set_Width(fgMR, "客户", 40)
            C1_Common.CCommon.cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)
            ' Every column from "上月结余" to the last gets a fixed width of 55, so this depends on
            ' that column coming before all numeric columns.
            For Ci As Integer = fgMR.Cols("上月结余").Index To .Cols.Count - 1
                .Cols(Ci).Width = 55
            Next

            ' Set No Sort For All Columns

            For i As Integer = 1 To .Cols.Count - 1
                ' Sorting is turned off because reordering rows would break the per-customer
                ' grouping that the merges and the customer-level totals rely on.
                .Cols(i).AllowSorting = False
            Next

        End With
    End Sub


    ''' <summary>
    ''' Rebuilds the merged cell ranges from scratch, so it must be called again after the data
    ''' changes. Custom merging means only the ranges added here are merged.
    ''' </summary>
    Public Sub Merge_Data()
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = AllowMergingEnum.Custom

        ' The argument 3 is the first row after the three header rows built in SetupColumnHeader.
        ' Customer identity columns are merged first.
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID")
        C1_Common.CCommon.MergeCol(fgMR, 3, "项目")
        C1_Common.CCommon.MergeCol(fgMR, 3, "客户")

        ' Customer-level columns are merged with CF_ID as the key, so each customer's repeated
        ' total shows once, spanning its rows. This matches the identical values the merge in
        ' More_Ac_Book_Stat writes to every row of a customer.
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "库存金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "结余金额汇总")

        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "应收款上月结余")
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "本月票额")
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "转账")
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "承兑")
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "三包罚款")
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "应收款本月结余")

        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "期初未结算金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "本月出库金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "累计出库金额")
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "累计结算金额汇总")

        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "累计回款")
        C1_Common.CCommon.MergeCol(fgMR, 3, "CF_ID", "累计三包")

    End Sub

    ''' <summary>
    ''' Each ShowDetail method runs its named detail query across all books for the chosen cell and
    ''' binds the result to the detail grid. Methods taking PS_ID show row-level detail; those
    ''' taking only CF_ID show customer-level detail.
    ''' </summary>
    Public Sub ShowDetail_InvLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_InvLm", CF_ID, PS_ID)

        ' Clearing the binding first makes the grid drop the previous detail table before binding
        ' the new one, whose columns may differ.
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        ' Hiding and formatting are applied after binding, because they act on the columns the new
        ' table generated.
        AA.DV_Hide_Columns(DgvDetail, "事业部", False)
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")

    End Sub


    Public Sub ShowDetail_GoodIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_GoodIn", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_NotGoodIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_NotGoodIn", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

    End Sub

    Public Sub ShowDetail_GoodOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_GoodOut", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        ' The "生产基地" column is passed to DV_Hide_Columns_Empty for the outbound details.
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_BackOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_BackOut", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")

    End Sub

    ''' <summary>
    ''' This query combines good and backup outbound rows. CheckReportWithDetailSum compares its sum
    ''' against "结算本月入库".
    ''' </summary>
    Public Sub ShowDetail_GoodOut_BackOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_GoodOut_BackOut", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_RetailOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_RetailOut", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_NGOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_NGOut", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_WarrantIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_WarrantIn", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_OtherOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_OtherOut", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")

    End Sub

    ''' <summary>
    ''' In-transit detail; the Delivery_ID column is hidden after binding.
    ''' </summary>
    Public Sub ShowDetail_OnWay(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Inv_Onway", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "发货数,入库数,在途数量", "###,###,###,###,###,##0.##")
        AA.DV_Hide_Columns(dgvRDetail, "Delivery_ID", False)


    End Sub

    Public Sub ShowDetail_Inv(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Inv_M", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_Inv_Good(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Inv_Good", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Inv_NotGood", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_NotInvoicedLM", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_InvoicedQty", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        ' Unit prices are shown with up to ten decimals, while quantities and amounts use two.
        AA.DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_NotInvoiced", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地,SV_ID")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_NotInvoicedLY(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_NotInvoicedLY", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")

    End Sub

    ''' <summary>
    ''' Unlike the other detail views, this one binds without clearing the previous data source
    ''' first.
    ''' </summary>
    Public Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_NotPayLM", CF_ID)

        dgvRDetail.DataSource = dt
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")

    End Sub

    ''' <summary>
    ''' Customer-level detail, queried by CF_ID alone, to match the per-customer "本月票额" total.
    ''' </summary>
    Public Sub ShowDetail_Invoiced(ByVal CF_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Invoiced", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(DgvDetail, "金额", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_Cash(ByVal CF_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Cash", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Acceptance", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")

    End Sub


    Public Sub ShowDetail_Warrant_Money(ByVal CF_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Warrant_Money", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        ' Amounts here always show two decimals ("0.00"), while "0.##" elsewhere drops trailing
        ' zeros.
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")

    End Sub

    Public Sub ShowDetail_NotPay(ByVal CF_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_NotPay", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_SetIn_Accu", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_SetOut_Accu", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_SetOut_Value_Accu(ByVal CF_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_SetOut_Value_Accu", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")

    End Sub

    Public Sub ShowDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Invoiced_Accu", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")

    End Sub

    Public Sub ShowDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Invoiced_Value_Accu", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")

    End Sub

    Public Sub ShowDetail_Pay_Accu(ByVal CF_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Pay_Accu", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_Punish_Accu(ByVal CF_ID As Integer)

        Dim dt As DataTable
        dt = Exe_Query_By_Func_Name("GetDetail_Punish_Accu", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt

        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")

    End Sub

    Public Sub Show_Detail_By_Func_Name(ByVal ShowDetailFunName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer)


    End Sub


    ''' <summary>
    ''' Runs a named detail query for one (CF_ID, PS_ID) over every selected book and merges the
    ''' results by appending tables. The period comes from the Ye and Mo fields, so this should
    ''' follow a statistics call for the intended month.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable


        Dim ReportProc As SaleReport_ByCF = New SaleReport_ByCF
        ' An empty book list gives Nothing; callers such as CheckSum treat a Nothing table like an
        ' empty one.
        If Ac_Books.Count = 0 Then
            Return Nothing
        ElseIf Ac_Books.Count = 1 Then
            ' With one book, the query takes this object's Bu and that book, as Real_Time_Stat_Sale does.
            ReportProc.Ini_Data(Wa, AW, Bu, Ac_Books(0), Ye, Mo)
            Exe_Query_By_Func_Name = ReportProc.Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID)
        Else

            ' One processor is reused across books; Ini_Data is called before each query to point
            ' it at the next book.
            Dim Full_Dt As DataTable = Nothing
            For I = 0 To Ac_Books.Count - 1

                Dim A_Ac_Book As ERP.Ac_Book = Ac_Books(I)

                ReportProc.Ini_Data(Wa, AW, A_Ac_Book.Bu, A_Ac_Book, Ye, Mo)
                Dim DT_Sub As DataTable = ReportProc.Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID)

                ' The first book's table becomes the result object, and later books' rows are
                ' appended to it. An empty first table still fixes the column layout.
                If I = 0 Then
                    Full_Dt = DT_Sub
                Else
                    ' Rows are appended without any deduplication or summing, so a detail view
                    ' lists each book's rows one after another.
                    DC.AppendTable(Full_Dt, DT_Sub)
                End If

            Next

            Exe_Query_By_Func_Name = Full_Dt

        End If

    End Function

    ''' <summary>
    ''' Customer-level variant of the query above; it runs the same per-book loop and append but
    ''' passes only CF_ID.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable

        Dim ReportProc As SaleReport_ByCF = New SaleReport_ByCF

        If Ac_Books.Count = 0 Then
            Return Nothing
        ElseIf Ac_Books.Count = 1 Then

            ReportProc.Ini_Data(Wa, AW, Bu, Ac_Books(0), Ye, Mo)
            Exe_Query_By_Func_Name = ReportProc.Exe_Query_By_Func_Name(FuncName, CF_ID)

        Else

            Dim Full_Dt As DataTable = Nothing
            For I = 0 To Ac_Books.Count - 1

                Dim A_Ac_Book As ERP.Ac_Book = Ac_Books(I)

                ReportProc.Ini_Data(Wa, AW, A_Ac_Book.Bu, A_Ac_Book, Ye, Mo)
                Dim DT_Sub As DataTable = ReportProc.Exe_Query_By_Func_Name(FuncName, CF_ID)

                If I = 0 Then
                    Full_Dt = DT_Sub
                Else
                    DC.AppendTable(Full_Dt, DT_Sub)
                End If

            Next

            Exe_Query_By_Func_Name = Full_Dt

        End If

    End Function

    ''' <summary>
    ''' Cancellation flag for CheckReportWithDetailSum. It is set from outside through
    ''' CheckReportWithDetailSum_Stop and read once per row.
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

    ''' <summary>
    ''' Compares report cells with the sums of their detail queries and styles mismatching cells. A
    ''' multi-cell selection limits the check to the selected rows; otherwise every data row is
    ''' checked. Each row runs over thirty queries across every book, so this is slow on large
    ''' reports.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()

        CheckDetailStop = False

        Dim R1, R2 As Integer

        ' R1 and R2 are set only for a selection spanning more than one cell. A single selected
        ' cell leaves both at 0.
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            R1 = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            R2 = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If

        ' Zero on both ends means no range was taken, so the whole data area is checked.
        If R1 = 0 And R2 = 0 Then
            R1 = fgMR.Rows.Fixed
            R2 = fgMR.Rows.Count - 1
        End If

        ' The range is clamped so header rows are never checked. For example, with three fixed
        ' rows and a selection of rows 1 to 5, rows 3 to 5 are checked.
        For I = Math.Max(R1, fgMR.Rows.Fixed) To Math.Min(R2, fgMR.Rows.Count - 1)

            ' Tested at the start of each row, so a stop request takes effect before the next row
            ' begins; the current row is always finished.
            If CheckDetailStop Then Exit For

            lbl.Text = "第" & I - fgMR.Rows.Fixed + 1 & "行"
            ' Lets the UI repaint the progress text and handle a click that calls
            ' CheckReportWithDetailSum_Stop while the loop runs. With three fixed rows, grid row 3
            ' shows as row 1.
            Application.DoEvents()

            CheckSum(I, "上月结余", "GetDetail_InvLm", "剩余数量")
            CheckSum(I, "配套入库", "GetDetail_GoodIn", "数量")
            CheckSum(I, "不合格入库", "GetDetail_NotGoodIn", "数量")

            CheckSum(I, "配套出库", "GetDetail_GoodOut", "数量")
            CheckSum(I, "备品出库", "GetDetail_BackOut", "数量")
            CheckSum(I, "零售出库", "GetDetail_RetailOut", "数量")
            CheckSum(I, "0公里", "GetDetail_NGOut", "数量")
            CheckSum(I, "三包", "GetDetail_WarrantIn", "数量")
            CheckSum(I, "其它", "GetDetail_OtherOut", "数量")

            CheckSum(I, "本月结余", "GetDetail_Inv_M", "剩余数量")
            CheckSum(I, "合格结余", "GetDetail_Inv_Good", "剩余数量")
            CheckSum(I, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
            CheckSum(I, "在途", "GetDetail_Inv_Onway", "在途数量")
            ' Summary columns have no detail query; they are checked against the sum of their
            ' row-level column over the customer's rows.
            CheckSum_ByMySelf(I, "库存金额汇总", "库存金额(75%)")

            CheckSum(I, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            CheckSum(I, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
            CheckSum(I, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            CheckSum(I, "金额", "GetDetail_InvoicedQty", "含税金额")
            CheckSum(I, "本月退件", "GetDetail_NotGoodIn", "数量")
            CheckSum(I, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
            CheckSum_ByMySelf(I, "结余金额汇总", "结余金额")

            ' Receivable and cumulative amount columns hold one value per customer, so their
            ' detail queries take only CF_ID.
            CheckSum_CF(I, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
            CheckSum_CF(I, "本月票额", "GetDetail_Invoiced", "金额")
            CheckSum_CF(I, "转账", "GetDetail_Cash", "金额")
            CheckSum_CF(I, "承兑", "GetDetail_Acceptance", "金额")
            CheckSum_CF(I, "三包罚款", "GetDetail_Warrant_Money", "金额")
            CheckSum_CF(I, "应收款本月结余", "GetDetail_NotPay", "未支付金额")

            CheckSum(I, "累计入库", "GetDetail_SetIn_Accu", "数量")
            CheckSum(I, "累计出库", "GetDetail_SetOut_Accu", "数量")
            CheckSum_ByMySelf(I, "本月出库金额汇总", "本月出库金额")
            CheckSum_CF(I, "累计出库金额", "GetDetail_SetOut_Value_Accu", "金额")
            CheckSum(I, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            CheckSum_CF(I, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
            CheckSum_CF(I, "累计回款", "GetDetail_Pay_Accu", "金额")
            CheckSum_CF(I, "累计三包", "GetDetail_Punish_Accu", "金额")

            Application.DoEvents()

        Next

        lbl.Text = ""

    End Sub

    ''' <summary>
    ''' Checks one row-level cell against the sum of DetailCol from the per-row detail query.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)

        Dim Ci As Integer, dt As DataTable
        Dim CF_ID, PS_ID As Integer
        Dim Report_Value, Detail_Value As Decimal
        Dim Bl As Boolean = False

        CF_ID = fgMR(Ri, "CF_ID")
        PS_ID = fgMR(Ri, "PS_ID")
        Ci = fgMR.Cols(ColName).Index
        ' Runs the query for every book of the current period, exactly as the matching ShowDetail
        ' view would.
        dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, PS_ID)

        ' An empty or zero report cell with no detail rows counts as consistent and is skipped.
        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            Bl = True
            Exit Sub
        End If

        Report_Value = DC.Isnull(fgMR(Ri, Ci), 0)
        ' The column name goes into the expression without brackets, so DetailCol must be a plain
        ' name. A null sum, as for an empty table, counts as 0.
        Detail_Value = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)


        ' A difference of 1 or more is a mismatch. For example, 100.4 against 99.5 differs by 0.9
        ' and passes, while 101 against 100 is flagged.
        If Math.Abs(Report_Value - Detail_Value) >= 1 Then
            Bl = False
        Else
            Bl = True
            Exit Sub
        End If

        ' Only a mismatch changes the style; matching cells keep whatever style they had, so marks
        ' from an earlier run stay.
        If Not Bl Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Same comparison as CheckSum, for customer-level columns queried by CF_ID alone.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)

        Dim Ci As Integer, dt As DataTable
        Dim CF_ID As Integer
        Dim Report_Value, Detail_Value As Decimal
        Dim Bl As Boolean = False

        CF_ID = fgMR(Ri, "CF_ID")
        Ci = fgMR.Cols(ColName).Index
        dt = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)

        If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            Bl = True
            Exit Sub
        End If

        Report_Value = DC.Isnull(fgMR(Ri, Ci), 0)
        Detail_Value = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)

        If Math.Abs(Report_Value - Detail_Value) >= 1 Then
            Bl = False
        Else
            Bl = True
            Exit Sub
        End If

        If Not Bl Then
            SetDetailSumNotMatchStyle(Ri, Ci)
        End If

    End Sub

    ''' <summary>
    ''' Checks a customer-level summary cell against the sum of a row-level column over all of the
    ''' customer's rows in the bound table, with no database query.
    ''' </summary>
    Private Sub CheckSum_ByMySelf(ByVal Ri As Integer, ByVal ColName As String, ByVal DetailCol As String)

        Dim Ci As Integer, dt As DataTable
        Dim CF_ID As Integer
        Dim Report_Value, Detail_Value As Decimal
        Dim Bl As Boolean = False

        CF_ID = fgMR(Ri, "CF_ID")
        Ci = fgMR.Cols(ColName).Index

        ' Requires fgMR to be bound directly to a DataTable; the sum covers the whole table, not
        ' just the visible rows.
        dt = CType(fgMR.DataSource, DataTable)

        Report_Value = DC.Isnull(fgMR(Ri, Ci), 0)
        ' The column name is bracketed because names such as "库存金额(75%)" contain parentheses. For
        ' example, rows of 300 and 200 sum to 500 and match a total of 500.
        Detail_Value = DC.Isnull(dt.Compute("Sum([" & DetailCol & "])", "CF_ID=" & CF_ID), 0)

        If Math.Abs(Report_Value - Detail_Value) >= 1 Then
            Bl = False
        Else
            Bl = True
            Exit Sub
        End If

        If Not Bl Then SetDetailSumNotMatchStyle(Ri, Ci)

    End Sub

    ''' <summary>
    ''' Only sets the flag; the running check sees it at its next row, after DoEvents has let this
    ''' call through.
    ''' </summary>
    Public Sub CheckReportWithDetailSum_Stop()

        CheckDetailStop = True

    End Sub

    ''' <summary>
    ''' The style is looked up by name in the grid's Styles collection, so "DetailNotMatch" must be
    ''' defined on the grid.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)

        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))

    End Sub

    ''' <summary>
    ''' Collects not-invoiced refund quantities and values per customer and product from every book.
    ''' Rows with the same (CF_ID, PS_ID) are combined and new rows are placed after their
    ''' customer's last row. It returns the first book's table, extended with the others.
    ''' </summary>
    Private Function dt_Get_Not_Invoiced_Refund() As DataTable

        Dim I As Integer
        Dim RA, RB As DataRow
        Dim Dt, Dt_ALL, Dt_A As DataTable

        Dim RsProc As New List(Of SaleReport_ByCF)
        Dim Dt_list As New List(Of DataTable)

        For I = 0 To iBooks.Count - 1
            Dim Rp As SaleReport_ByCF = New SaleReport_ByCF
            With Rp
                .Warehouse = Warehouse
                .AWarehouse = AWarehouse
                .Bu = iBooks(I).Bu
                .Ac_Book = iBooks(I)
                .DgvDetail = DgvDetail
                .fgReport = fgReport
            End With
            ' Each book's SQL comes from its own SaleReport_ByCF and uses the stored Ye and Mo.
            Dt = DC.GetTable(Rp.SQL_Not_Invoiced_Refund_Qty(Ye, Mo), True)
            Dt_list.Add(Dt)
        Next

        ' Assumes at least one book; an empty list would fail on this index.
        Dt_ALL = Dt_list(0)

        Dim CF_ID, PS_ID As Integer

        For I = 1 To Dt_list.Count - 1

            Dt_A = Dt_list(I)

            For Ii = 0 To Dt_A.Rows.Count - 1
                RA = Dt_A.Rows(Ii)

                CF_ID = RA("CF_ID")
                PS_ID = RA("PS_ID")

                RB = DC.Find_In_Table_First_Row(Dt_ALL, "CF_ID,PS_ID", CF_ID, PS_ID)

                ' An unmatched row is appended for a new customer, or inserted after the
                ' customer's last row, so customers stay grouped.
                If RB Is Nothing Then
                    If DC.Find_In_Table_First_Row(Dt_ALL, "CF_ID", CF_ID) Is Nothing Then
                        DC.AppendRow(Dt_ALL, RA)
                    Else
                        ' A last index of -1 falls back to appending.
                        Dim LastIndex As Integer = DC.GetLastIndexOfRow(Dt_ALL, "CF_ID", CF_ID)
                        If LastIndex = -1 Then
                            DC.AppendRow(Dt_ALL, RA)
                        Else
                            DC.InsertRow(Dt_ALL, RA, LastIndex + 1)
                        End If
                    End If

                Else

                    Dim CR As DataRow
                    CR = Dt_ALL.NewRow
                    DC.CopyRow(RB, CR)

                    ' Only Qty and Value are combined for a matched row; other columns keep the
                    ' first book's values.
                    RB("Qty") = DC.PlusNullable(RB("Qty"), RA("Qty"))
                    RB("Value") = DC.PlusNullable(RB("Value"), RA("Value"))

                End If
            Next

        Next

        dt_Get_Not_Invoiced_Refund = Dt_ALL

    End Function

    ''' <summary>
    ''' Marks report cells whose figures do not agree arithmetically. Each of the two checks runs
    ''' only when its columns exist in the grid. Marked cells get the "CalErr" style, and the
    ''' balance check also attaches a note explaining the numbers.
    ''' </summary>
    Public Sub MarkNotMatchInvoiceNot()


        ' The price-times-quantity check needs all three columns; reports without "单价含税" skip it.
        If fgReport.Cols.Contains("结算数量") And fgReport.Cols.Contains("单价含税") And fgReport.Cols.Contains("金额") Then

            ' Mark Count Error 

            Dim Ci As Integer

            Ci = fgMR.Cols("金额").Index

            For Ri As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1

                Dim Qty, Price, Value As Object
                Qty = fgReport(Ri, "结算数量")
                Price = fgReport(Ri, "单价含税")
                Value = fgReport(Ri, "金额")

                ' Only rows with positive price, quantity and amount are checked, so empty, zero
                ' or negative values never get flagged.
                If DC.Isnull(Price, 0) > 0 And DC.Isnull(Qty, 0) > 0 And DC.Isnull(Value, 0) > 0 Then
                    ' For example, 10 × 3.5 = 35 against an amount of 37 differs by 2 and is
                    ' flagged. Note that this test uses > 1 while CheckSum flags at >= 1.
                    If Math.Abs(Qty * Price - Value) > 1 Then
                        fgMR.SetCellStyle(Ri, Ci, "CalErr")
                    End If
                End If

            Next

        End If

        ' Checks that opening unbilled quantity + cumulative outbound + refunds - cumulative
        ' invoiced equals the closing unbilled balance.
        If fgReport.Cols.Contains("累计结算数量") And fgReport.Cols.Contains("期初未结算数量") And fgReport.Cols.Contains("结算本月结余") And fgReport.Cols.Contains("累计出库") Then
            ' Mark Count Error 

            Dim Dt_R As DataTable = dt_Get_Not_Invoiced_Refund()

            ' The mark goes on the closing unbilled balance column.
            Dim Ci As Integer = fgReport.Cols("结算本月结余").Index

            For Ri As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1

                Dim PS_ID, CF_ID As Integer

                PS_ID = fgReport(Ri, "PS_ID")
                CF_ID = fgReport(Ri, "CF_ID")

                Dim B_Qty, C_Qty, AccQty, NowQty, RefundQty As Decimal

                B_Qty = DC.Isnull(fgReport(Ri, "期初未结算数量"), 0)
                C_Qty = DC.Isnull(fgReport(Ri, "累计出库"), 0)
                AccQty = DC.Isnull(fgReport(Ri, "累计结算数量"), 0)
                NowQty = DC.Isnull(fgReport(Ri, "结算本月结余"), 0)

                ' Refund quantity is looked up per (CF_ID, PS_ID) in the merged refund table, with
                ' 0 as the DC.Isnull fallback.
                RefundQty = DC.Isnull(DC.Find_In_Table(Dt_R, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)

                ' For example, opening 5 + outbound 100 + refund 2 - invoiced 90 = 17. Against a
                ' balance of 15 this differs by 2, so the cell is marked.
                If Math.Abs(B_Qty + C_Qty + RefundQty - AccQty - NowQty) > 1 Then
                    fgMR.SetCellStyle(Ri, Ci, "CalErr")

                    Dim Err_Message As String

                    ' The message spells out each term and the computed result, so the user can
                    ' see which figure breaks the balance.
                    Err_Message = "期初数 " & Format(B_Qty, "###,###,###,###,###,##0.##") & " + 销售出库 " & DC.FormatDot2(C_Qty)
                    Err_Message = Err_Message & " + 退货 " & Format(RefundQty, "###,###,###,###,###,##0.##")
                    Err_Message = Err_Message & " - 开票 " & DC.FormatDot2(AccQty)
                    Err_Message = Err_Message & " = " & DC.FormatDot2(B_Qty + C_Qty + RefundQty - AccQty)

                    Err_Message = Err_Message & " <> 结算结余 " & DC.FormatDot2(NowQty)

                    ' The note is stored as the cell's user data; displaying it is left to the
                    ' grid's note handling.
                    Dim note As New CellNotesVB.CellNote(Err_Message)
                    fgMR.SetUserData(Ri, Ci, note)

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Entry point for the stock-excess report. It records the period like Real_Time_Stat_Sale.
    ''' Cal_All_Cols is accepted but not passed on to either branch.
    ''' </summary>
    Public Function Real_Time_Stat_Inv_Too_Much(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable

        Ye = _Ye
        Mo = _Mo

        DC.GetLM_Ye(New Date(Ye, Mo, 1))
        DC.GetLM_Mo(New Date(Ye, Mo, 1))

        ' Same dispatch as the sales report: no list or an empty list gives Nothing.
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
    ''' Unlike the single-book sales path, this takes Bu from the book itself, and no detail grid is
    ''' handed over.
    ''' </summary>
    Private Function One_Ac_Book_Stat_Inv_Too_Much(ByVal Ye As Integer, ByVal Mo As Integer) As DataTable

        Dim ReportProc As SaleReport_ByCF = New SaleReport_ByCF
        With ReportProc
            .Warehouse = Warehouse
            .AWarehouse = AWarehouse
            .Ac_Book = iBooks(0)
            .Bu = iBooks(0).Bu
            .fgReport = fgReport
        End With

        Return ReportProc.Real_Time_Stat_Inv_Too_Much(Ye, Mo)

    End Function

    ''' <summary>
    ''' Merges per-book stock-excess tables into the first one. Matched rows have their month-end
    ''' stock and outbound quantities combined, and their derived excess fields recomputed from the
    ''' combined figures. Unmatched rows are placed by customer and project as in More_Ac_Book_Stat,
    ''' keeping the values computed by their own book.
    ''' </summary>
    Private Function More_Ac_Book_Stat_Inv_Too_Much(ByVal Ye As Integer, ByVal Mo As Integer) As DataTable

        Dim DR As DataRow

        Dim ReportProcS As New List(Of SaleReport_ByCF)
        Dim Dt_list As New List(Of DataTable)

        For I = 0 To iBooks.Count - 1
            Dim ReportProc As SaleReport_ByCF = New SaleReport_ByCF
            With ReportProc
                .Warehouse = Warehouse
                .AWarehouse = AWarehouse
                .Bu = iBooks(I).Bu
                .Ac_Book = iBooks(I)
                .fgReport = fgReport
            End With

            Dim Dt_Sub As DataTable
            Dt_Sub = ReportProc.Real_Time_Stat_Inv_Too_Much(Ye, Mo)
            Dt_list.Add(Dt_Sub)

        Next

        Dim dt_all, Dt_Cur As DataTable

        dt_all = Dt_list(0)

        Dim CF_ID, PS_ID As Integer
        Dim ProjectName As String

        Dim Find_CF As List(Of Integer)

        ' Find_CF is still tracked per table, but no customer-level totals are adjusted in this
        ' report.
        For Index = 1 To Dt_list.Count - 1

            Dt_Cur = Dt_list(Index)

            Find_CF = New List(Of Integer)

            For RI = 0 To Dt_Cur.Rows.Count - 1

                DR = Dt_Cur.Rows(RI)

                CF_ID = DR("CF_ID")
                ProjectName = DC.Isnull(DR("项目"), "")
                PS_ID = DR("PS_ID")

                Dim Dr_Find As DataRow
                Dr_Find = DC.Find_In_Table_First_Row(dt_all, "CF_ID,PS_ID", CF_ID, PS_ID)

                ' Unmatched rows are placed exactly as in More_Ac_Book_Stat.
                If Dr_Find Is Nothing Then

                    ' If not find then check repeat file for first find
                    Dim DR_A_CF As DataRow = DC.Find_In_Table_First_Row(dt_all, "CF_ID", CF_ID)

                    If DR_A_CF Is Nothing Then  ' Not find any customer

                        DC.AppendRow(dt_all, DR)

                    Else ' Find the customer

                        Dim LastIndex As Integer = DC.GetLastIndexOfRow(dt_all, "CF_ID", CF_ID, "项目", ProjectName)
                        Dim LastIndex_CF As Integer = DC.GetLastIndexOfRow(dt_all, "CF_ID", CF_ID)

                        If LastIndex_CF = -1 And LastIndex = -1 Then

                            DC.AppendRow(dt_all, DR)

                        ElseIf LastIndex >= 0 Then
                            DC.InsertRow(dt_all, DR, LastIndex + 1)
                        Else
                            DC.InsertRow(dt_all, DR, LastIndex_CF + 1)
                        End If

                        ' Only records the customer; the copied row is not used for any sum in
                        ' this report.
                        If Not Find_CF.Contains(CF_ID) Then
                            ' Get already row and update for sum 
                            Dim DRs As DataRow()

                            DRs = dt_all.Select("CF_ID=" & CF_ID)

                            Dim LastRow As DataRow
                            LastRow = dt_all.NewRow
                            DC.CopyRow(DR_A_CF, LastRow)


                            Find_CF.Add(CF_ID)

                        End If

                    End If
                Else

                    Dim AR As DataRow

                    AR = dt_all.NewRow
                    DC.CopyRow(Dr_Find, AR)

                    ' After these two quantities are combined, everything derived from them is
                    ' recomputed for the merged row.
                    Dr_Find("本月结余") = DC.PlusNullable(Dr_Find("本月结余"), DR("本月结余"))
                    Dr_Find("本月出库") = DC.PlusNullable(Dr_Find("本月出库"), DR("本月出库"))

                    ' Calculate the fine 

                    Dr_Find.Item("超出率") = 0.01
                    Dim Up, Qty As Decimal
                    Dim DayQty As Integer

                    Up = DC.Isnull(Dr_Find.Item("单价含税"), 0)
                    Qty = DC.Isnull(Dr_Find.Item("本月结余"), 0)

                    ' Monthly outbound is divided by 26 and stored in an Integer, which rounds to
                    ' a whole number. For example, 530 / 26 = 20.38 becomes 20.
                    DayQty = CDec(DC.Isnull(Dr_Find.Item("本月出库"), 0)) / 26

                    ' "天数" must hold a value, since a DBNull cannot convert to Integer.
                    Dim DayN As Integer = Dr_Find.Item("天数")

                    Dr_Find.Item("日装车量") = DayQty
                    ' The required stock is the number of days times the rounded daily quantity,
                    ' so rounding DayQty also rounds the requirement to a multiple of DayN.
                    Dr_Find.Item("公司要求库存") = DayN * DayQty

                    ' For example, with a daily volume of 20 and 5 days, the required stock is
                    ' 100. A stock of 130 gives an excess of 30, which at a price of 2.5 is worth
                    ' 75 with a fine of 0.75. When stock is within the requirement, the excess
                    ' fields are set to zero.
                    If Qty > DayN * DayQty Then
                        ' The excess is stored as an Integer, so a fractional stock rounds. For
                        ' example, 130.6 against 100 gives 31.
                        Dim ExtQty As Integer = Qty - DayN * DayQty

                        Dr_Find.Item("库存超出数量") = ExtQty
                        Dr_Find.Item("库存超出金额") = ExtQty * Up
                        Dr_Find.Item("库存超出罚款额") = ExtQty * Up * Dr_Find.Item("超出率")
                    Else
                        Dr_Find.Item("库存超出数量") = 0
                        Dr_Find.Item("库存超出金额") = 0
                        Dr_Find.Item("库存超出罚款额") = 0
                    End If

                End If
            Next
        Next

        Return dt_all

    End Function

    ''' <summary>
    ''' Rebuilds the customer merges for the stock-excess grid; the 1 here marks the row that
    ''' merging starts from in that grid.
    ''' </summary>
    Public Sub Merge_Data_InvTM()
        fgInvTM.MergedRanges.Clear()
        fgInvTM.AllowMerging = AllowMergingEnum.Custom

        C1_Common.CCommon.MergeCol(fgInvTM, 1, "CF_ID")
        C1_Common.CCommon.MergeCol(fgInvTM, 1, "项目")
        C1_Common.CCommon.MergeCol(fgInvTM, 1, "客户")

    End Sub

#End Region
End Class
