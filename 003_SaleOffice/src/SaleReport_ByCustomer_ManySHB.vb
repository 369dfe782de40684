' Builds one per-customer sales, stock, settlement and receivables report over several account
' books, and drives the grids that show it. Real_Time_Stat_Sale runs a SaleReport_ByCustomer
' report for each book in Ac_Books and, when there are several books, merges the resulting tables
' into the first one, keyed by Customer_ID and PS_ID. SetupColumnHeader and Merge_Data then lay
' out the C1FlexGrid bound to that table. The ShowDetail_* methods fill the DataGridView with the
' rows behind one cell. CheckReportWithDetailSum re-runs those detail queries row by row and marks
' every grid cell that differs from its detail sum by 1 or more. The year and month from the last
' Real_Time_Stat_Sale call are kept in Ye and Mo and reused by every detail query, so the report
' should be run before any drill-down or check.
Imports DataControl
Imports CC = C1_Common.CCommon

Public Class SaleReport_ByCustomer_ManySHB
    Private Wa As ERP.WareHouse
    Private AW As ERP.t_Awarehouse
    Private iBook As ERP.Ac_Book
    Private iBooks As List(Of ERP.Ac_Book)
    Private iBu As ERP.Bu
    Private fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Private dgvRDetail As DataGridView
    ''' <summary>
    ''' Stop flag for the row-by-row check. CheckReportWithDetailSum clears it on entry and tests it
    ''' before each row. Because that loop calls Application.DoEvents, a UI event can run
    ''' CheckReportWithDetailSum_Stop mid-loop and set it, ending the check at the next row.
    ''' </summary>
    Private CheckDetailStop As Boolean
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    ''' <summary>
    ''' Report period shared by the whole object. The constructor sets it to the current month and
    ''' Real_Time_Stat_Sale overwrites it. Both Exe_Query_By_Func_Name overloads pass it to
    ''' Ini_Data, so drill-downs and checks always use the period of the last report run.
    ''' </summary>
    Dim Ye, Mo As Integer

    ''' <summary>
    ''' Defaults the period to today's year and month, so detail queries made before any report run
    ''' still have a valid period.
    ''' </summary>
    Public Sub New()
        Ye = Year(Today)
        Mo = Month(Today)
    End Sub

    Public Property Warehouse As ERP.WareHouse
        Get
            Return Wa
        End Get
        Set(value As ERP.WareHouse)
            Wa = value
        End Set
    End Property

    Public Property AWarehouse As ERP.t_Awarehouse
        Get
            Return AW
        End Get
        Set(value As ERP.t_Awarehouse)
            AW = value
        End Set
    End Property

    ''' <summary>
    ''' Business unit used only by the single-book path. With several books, each book's own Bu is
    ''' used instead, and this value is ignored.
    ''' </summary>
    Public Property Bu As ERP.Bu
        Get
            Return iBu
        End Get
        Set(value As ERP.Bu)
            iBu = value
        End Set
    End Property

    Public Property Ac_Book As ERP.Ac_Book
        Get
            Return iBook
        End Get
        Set(value As ERP.Ac_Book)
            iBook = value
        End Set
    End Property

    ''' <summary>
    ''' List of account books that drives everything here. Its count picks the single- or multi-book
    ''' path, and every detail query loops over it. A null or empty list makes Real_Time_Stat_Sale
    ''' return Nothing.
    ''' </summary>
    Public Property Ac_Books As List(Of ERP.Ac_Book)
        Get
            Return iBooks
        End Get
        Set(value As List(Of ERP.Ac_Book))
            iBooks = value
        End Set
    End Property

    ''' <summary>
    ''' Main report grid. It is handed to each per-book report and is required by SetupColumnHeader,
    ''' Merge_Data and the check methods, which read and style its cells directly.
    ''' </summary>
    Public Property fgReport As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = value
        End Set
    End Property

    ''' <summary>
    ''' Detail grid that every ShowDetail_* method rebinds. It is also passed on to each per-book
    ''' report object.
    ''' </summary>
    Public Property DgvDetail As DataGridView
        Get
            Return dgvRDetail
        End Get
        Set(value As DataGridView)
            dgvRDetail = value
        End Set
    End Property

    ''' <summary>
    ''' Label that shows check progress as "第n行" during CheckReportWithDetailSum and is emptied when
    ''' the loop ends. It must be set before a check is started.
    ''' </summary>
    Public Property ShowCellInfoLabel As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property

    ''' <summary>
    ''' Entry point for the report. It stores the period, calls the DC period helpers with the first
    ''' day of that month, then dispatches on the number of books. New Date throws if _Mo is outside
    ''' 1 to 12. The DC calls run even when Ac_Books is Nothing, because the null test comes after
    ''' them.
    ''' </summary>
    Public Function Real_Time_Stat_Sale(_Ye As Integer, _Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Ye = _Ye
        Mo = _Mo
        '================
        DC.GetLM_Ye(New Date(Ye, Mo, 1))
        DC.GetLM_Mo(New Date(Ye, Mo, 1))
        '================
        If Ac_Books Is Nothing Then Return Nothing
        If Ac_Books.Count = 1 Then
            Return One_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)
        ElseIf Ac_Books.Count > 1 Then
            Return More_Ac_Book_Stat(Ye, Mo, Cal_All_Cols)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Single-book path, which returns the per-book report's table unchanged. It passes this
    ''' object's Bu, not Ac_Books(0).Bu, so the caller's Bu setting decides the unit here.
    ''' </summary>
    Private Function One_Ac_Book_Stat(Ye As Integer, Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Dim R As New SaleReport_ByCustomer
        R.Warehouse = Warehouse
        R.AWarehouse = AWarehouse
        R.Bu = Bu
        R.Ac_Book = Ac_Books(0)
        R.DgvDetail = DgvDetail
        R.fgReport = fgReport
        '=============================
        Return R.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
    End Function

    ''' <summary>
    ''' Multi-book path. It runs one per-book report per book, each with that book's own Bu, then
    ''' folds every later table into the first one. Item-level columns are summed into the row with
    ''' the same Customer_ID and PS_ID. A row with a new PS_ID for a known customer is inserted
    ''' beside that customer's other rows. Customer-level total columns, which hold the same value
    ''' on every row of a customer, are added once per customer per source table and then written to
    ''' all of that customer's rows.
    ''' </summary>
    Private Function More_Ac_Book_Stat(Ye As Integer, Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Dim R_All_Bus As New List(Of SaleReport_ByCustomer)
        Dim R_All_Bus_Data As New List(Of DataTable)
        For i As Integer = 0 To Ac_Books.Count - 1
            Dim R As New SaleReport_ByCustomer
            R.Warehouse = Warehouse
            R.AWarehouse = AWarehouse
            R.Bu = Ac_Books(i).Bu
            R.Ac_Book = Ac_Books(i)
            R.DgvDetail = DgvDetail
            R.fgReport = fgReport
            Dim R_Data As DataTable = R.Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
            R_All_Bus_Data.Add(R_Data)
        Next
        ' The first book's table is itself the result. All appends, inserts and sums below change
        ' that table object in place, and it is what gets returned.
        Dim T_Final = R_All_Bus_Data(0) 'Final Table
        For i As Integer = 1 To R_All_Bus_Data.Count - 1
            Dim T_Final_ As DataTable = R_All_Bus_Data(i)
            ' Customers whose customer-level totals have already received this source table's
            ' values. It is rebuilt for each source table. Without it, a customer with three rows
            ' in the source table would have its totals added three times.
            Dim Cu_Cached As New List(Of Integer)
            For cr As Integer = 0 To T_Final_.Rows.Count - 1
                Dim R_ As DataRow = T_Final_.Rows(cr)
                Dim Customer_ID As Integer = R_("Customer_ID")
                ' Project value, with null read as an empty string. It is used only to pick where
                ' a new row is inserted.
                Dim Project_NoBase As String = DC.Isnull(R_("项目"), "")
                Dim PS_ID As Integer = R_("PS_ID")
                ' Exact match on customer and item. When found, the rows are merged by summing.
                ' When not found, the incoming row becomes a new row.
                Dim FD_ As DataRow = DC.Find_In_Table_First_Row(T_Final, "Customer_ID,PS_ID", Customer_ID, PS_ID)
                If FD_ Is Nothing = True Then
                    ' Customer wholly absent from the result: the row is appended as it is, and
                    ' the customer is marked as done, since its totals already come from this
                    ' source.
                    Dim FD_Cu = DC.Find_In_Table_First_Row(T_Final, "Customer_ID", Customer_ID)
                    If FD_Cu Is Nothing = True Then
                        DC.AppendRow(T_Final, R_)
                        Cu_Cached.Add(Customer_ID)
                    Else
                        ' Insertion point for a new item of a known customer. It goes after the
                        ' last row with the same customer and project; if there is none, after the
                        ' customer's last row. This keeps each customer's rows, and each project
                        ' within it, together for the per-customer merging in the grid.
                        Dim LastIndex_CuPjt As Integer = DC.GetLastIndexOfRow(T_Final, "Customer_ID", Customer_ID, "项目", Project_NoBase)
                        Dim LastIndex_Cu As Integer = DC.GetLastIndexOfRow(T_Final, "Customer_ID", Customer_ID)
                        If LastIndex_Cu = -1 And LastIndex_CuPjt = -1 Then
                            DC.AppendRow(T_Final, R_)
                        Else
                            If LastIndex_CuPjt >= 0 Then
                                DC.InsertRow(T_Final, R_, LastIndex_CuPjt + 1)
                            Else
                                DC.InsertRow(T_Final, R_, LastIndex_Cu + 1)
                            End If
                        End If
                        ' First row of this customer from this source table. The base values come
                        ' from a snapshot of the customer's first existing row, taken before the
                        ' loop writes anything. Example: the existing total is 100 and the
                        ' incoming row carries 40, so every row gets 140. Reading FD_Cu directly
                        ' inside the loop would give 180 on rows after FD_Cu itself, because FD_Cu
                        ' would already hold 140.
                        If Cu_Cached.Contains(Customer_ID) = False Then
                            ' The Select runs after the insert, so the row just inserted also
                            ' receives the summed totals.
                            Dim T_Cu_Sum_By_Rows() As DataRow = T_Final.Select("Customer_ID=" & Customer_ID)
                            Dim FD_Cu_Sum_Row As DataRow = T_Final.NewRow
                            DC.CopyRow(FD_Cu, FD_Cu_Sum_Row)
                            For C As Integer = 0 To T_Cu_Sum_By_Rows.Length - 1
                                T_Cu_Sum_By_Rows(C)("库存金额汇总") = DC.PlusNullable(FD_Cu_Sum_Row("库存金额汇总"), R_("库存金额汇总"))
                                T_Cu_Sum_By_Rows(C)("结余金额汇总") = DC.PlusNullable(FD_Cu_Sum_Row("结余金额汇总"), R_("结余金额汇总"))
                                T_Cu_Sum_By_Rows(C)("应收款上月结余") = DC.PlusNullable(FD_Cu_Sum_Row("应收款上月结余"), R_("应收款上月结余"))
                                T_Cu_Sum_By_Rows(C)("本月票额") = DC.PlusNullable(FD_Cu_Sum_Row("本月票额"), R_("本月票额"))
                                T_Cu_Sum_By_Rows(C)("转账") = DC.PlusNullable(FD_Cu_Sum_Row("转账"), R_("转账"))
                                T_Cu_Sum_By_Rows(C)("承兑") = DC.PlusNullable(FD_Cu_Sum_Row("承兑"), R_("承兑"))
                                T_Cu_Sum_By_Rows(C)("三包罚款") = DC.PlusNullable(FD_Cu_Sum_Row("三包罚款"), R_("三包罚款"))
                                T_Cu_Sum_By_Rows(C)("应收款本月结余") = DC.PlusNullable(FD_Cu_Sum_Row("应收款本月结余"), R_("应收款本月结余"))
                                T_Cu_Sum_By_Rows(C)("本月出库金额汇总") = DC.PlusNullable(FD_Cu_Sum_Row("本月出库金额汇总"), R_("本月出库金额汇总"))
                                T_Cu_Sum_By_Rows(C)("累计出库金额") = DC.PlusNullable(FD_Cu_Sum_Row("累计出库金额"), R_("累计出库金额"))
                                T_Cu_Sum_By_Rows(C)("累计结算金额汇总") = DC.PlusNullable(FD_Cu_Sum_Row("累计结算金额汇总"), R_("累计结算金额汇总"))
                                T_Cu_Sum_By_Rows(C)("累计回款") = DC.PlusNullable(FD_Cu_Sum_Row("累计回款"), R_("累计回款"))
                                T_Cu_Sum_By_Rows(C)("累计三包") = DC.PlusNullable(FD_Cu_Sum_Row("累计三包"), R_("累计三包"))
                            Next
                            Cu_Cached.Add(Customer_ID)
                        Else
                            For Each D As DataRow In T_Final.Select("Customer_ID=" & Customer_ID)
                                For Each ColN As String In New String() {"库存金额汇总", "结余金额汇总", "应收款上月结余", "本月票额", "转账", "承兑", "三包罚款", "应收款本月结余", "本月出库金额汇总", "累计出库金额", "累计结算金额汇总", "累计回款", "累计三包"}
                                    D(ColN) = FD_Cu(ColN)
                                Next
                            Next
                        End If
                    End If
                Else
                    ' Snapshot of the matched row taken before its item columns are summed. The
                    ' customer totals below are built from this snapshot, so each row of the
                    ' customer gets the same base plus increment.
                    Dim R_T_Final_ As DataRow = T_Final.NewRow
                    DC.CopyRow(FD_, R_T_Final_)
                    '=================
                    FD_("上月结余") = DC.PlusNullable(FD_("上月结余"), R_("上月结余"))
                    FD_("公司出库") = DC.PlusNullable(FD_("公司出库"), R_("公司出库"))
                    FD_("配套入库") = DC.PlusNullable(FD_("配套入库"), R_("配套入库"))
                    FD_("不合格入库") = DC.PlusNullable(FD_("不合格入库"), R_("不合格入库"))
                    FD_("配套出库") = DC.PlusNullable(FD_("配套出库"), R_("配套出库"))
                    FD_("备品出库") = DC.PlusNullable(FD_("备品出库"), R_("备品出库"))
                    FD_("零售出库") = DC.PlusNullable(FD_("零售出库"), R_("零售出库"))
                    FD_("0公里") = DC.PlusNullable(FD_("0公里"), R_("0公里"))
                    FD_("三包") = DC.PlusNullable(FD_("三包"), R_("三包"))
                    FD_("其它") = DC.PlusNullable(FD_("其它"), R_("其它"))
                    FD_("本月结余") = DC.PlusNullable(FD_("本月结余"), R_("本月结余"))
                    FD_("合格结余") = DC.PlusNullable(FD_("合格结余"), R_("合格结余"))
                    FD_("不合格结余") = DC.PlusNullable(FD_("不合格结余"), R_("不合格结余"))
                    FD_("在途") = DC.PlusNullable(FD_("在途"), R_("在途"))
                    FD_("库存金额(75%)") = DC.PlusNullable(FD_("库存金额(75%)"), R_("库存金额(75%)"))
                    FD_("结算上月结余") = DC.PlusNullable(FD_("结算上月结余"), R_("结算上月结余"))
                    FD_("结算本月入库") = DC.PlusNullable(FD_("结算本月入库"), R_("结算本月入库"))
                    FD_("结算数量") = DC.PlusNullable(FD_("结算数量"), R_("结算数量"))
                    FD_("金额") = DC.PlusNullable(FD_("金额"), R_("金额"))
                    FD_("本月退件") = DC.PlusNullable(FD_("本月退件"), R_("本月退件"))
                    FD_("结算本月结余") = DC.PlusNullable(FD_("结算本月结余"), R_("结算本月结余"))
                    FD_("结余金额") = DC.PlusNullable(FD_("结余金额"), R_("结余金额"))
                    FD_("累计入库") = DC.PlusNullable(FD_("累计入库"), R_("累计入库"))
                    FD_("累计出库") = DC.PlusNullable(FD_("累计出库"), R_("累计出库"))
                    FD_("本月出库金额") = DC.PlusNullable(FD_("本月出库金额"), R_("本月出库金额"))
                    FD_("累计结算数量") = DC.PlusNullable(FD_("累计结算数量"), R_("累计结算数量"))
                    '=================
                    If Cu_Cached.Contains(Customer_ID) = False Then
                        Dim T_Cu_Sum_By_Rows() As DataRow = T_Final.Select("Customer_ID=" & Customer_ID)
                        For C As Integer = 0 To T_Cu_Sum_By_Rows.Length - 1
                            T_Cu_Sum_By_Rows(C)("库存金额汇总") = DC.PlusNullable(R_T_Final_("库存金额汇总"), R_("库存金额汇总"))
                            T_Cu_Sum_By_Rows(C)("结余金额汇总") = DC.PlusNullable(R_T_Final_("结余金额汇总"), R_("结余金额汇总"))
                            T_Cu_Sum_By_Rows(C)("应收款上月结余") = DC.PlusNullable(R_T_Final_("应收款上月结余"), R_("应收款上月结余"))
                            T_Cu_Sum_By_Rows(C)("本月票额") = DC.PlusNullable(R_T_Final_("本月票额"), R_("本月票额"))
                            T_Cu_Sum_By_Rows(C)("转账") = DC.PlusNullable(R_T_Final_("转账"), R_("转账"))
                            T_Cu_Sum_By_Rows(C)("承兑") = DC.PlusNullable(R_T_Final_("承兑"), R_("承兑"))
                            T_Cu_Sum_By_Rows(C)("三包罚款") = DC.PlusNullable(R_T_Final_("三包罚款"), R_("三包罚款"))
                            T_Cu_Sum_By_Rows(C)("应收款本月结余") = DC.PlusNullable(R_T_Final_("应收款本月结余"), R_("应收款本月结余"))
                            T_Cu_Sum_By_Rows(C)("本月出库金额汇总") = DC.PlusNullable(R_T_Final_("本月出库金额汇总"), R_("本月出库金额汇总"))
                            T_Cu_Sum_By_Rows(C)("累计出库金额") = DC.PlusNullable(R_T_Final_("累计出库金额"), R_("累计出库金额"))
                            T_Cu_Sum_By_Rows(C)("累计结算金额汇总") = DC.PlusNullable(R_T_Final_("累计结算金额汇总"), R_("累计结算金额汇总"))
                            T_Cu_Sum_By_Rows(C)("累计回款") = DC.PlusNullable(R_T_Final_("累计回款"), R_("累计回款"))
                            T_Cu_Sum_By_Rows(C)("累计三包") = DC.PlusNullable(R_T_Final_("累计三包"), R_("累计三包"))
                        Next
                        Cu_Cached.Add(Customer_ID)
                    End If
                End If
            Next
        Next
        Return T_Final
    End Function

    ''' <summary>
    ''' Each ShowDetail_* method runs the detail query named in its first argument for every book,
    ''' stacks the results into one table, and binds it to the detail grid. The DataSource is
    ''' cleared before rebinding, which drops the previous table's columns so the new table's
    ''' columns replace them.
    ''' </summary>
    Public Sub ShowDetail_InvLm(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_InvLm", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Hide_Columns(DgvDetail, "事业部", False)
        ' In the .NET custom format "###,...,##0.##", digits are grouped with separators, at least
        ' one integer digit is shown, and up to two decimals appear. For example, 1234.5 shows as
        ' "1,234.5" and 0 shows as "0".
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Detail for the 配套入库 column, the same query that CheckSum compares against that cell.
    ''' </summary>
    Public Sub ShowDetail_GoodIn(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodIn", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Detail rows are bound with no column formatting or hiding.
    ''' </summary>
    Public Sub ShowDetail_NotGoodIn(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotGoodIn", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
    End Sub

    ''' <summary>
    ''' This query and the two following share the same post-binding steps on the 生产基地 and 数量
    ''' columns.
    ''' </summary>
    Public Sub ShowDetail_GoodOut(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_BackOut(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_BackOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Combined query that CheckReportWithDetailSum also uses for the 结算本月入库 column.
    ''' </summary>
    Public Sub ShowDetail_GoodOut_BackOut(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodOut_BackOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    Public Sub ShowDetail_RetailOut(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_RetailOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    Public Sub ShowDetail_NGOut(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NGOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    Public Sub ShowDetail_WarrantIn(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_WarrantIn", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    Public Sub ShowDetail_OtherOut(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_OtherOut", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' In-transit detail. Three quantity columns are formatted and the Delivery_ID column is passed
    ''' to AA.DV_Hide_Columns.
    ''' </summary>
    Public Sub ShowDetail_OnWay(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_Onway", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "发货数,入库数,在途数量", "###,###,###,###,###,##0.##")
        AA.DV_Hide_Columns(dgvRDetail, "Delivery_ID", False)
    End Sub

    ''' <summary>
    ''' This method and the two after it back the 本月结余, 合格结余 and 不合格结余 checks, each summing 剩余数量.
    ''' </summary>
    Public Sub ShowDetail_Inv(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_M", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub

    Public Sub ShowDetail_Inv_Good(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_Good", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")

    End Sub

    Public Sub ShowDetail_Inv_NotGood(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_NotGood", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")

    End Sub
    ''' <summary>
    ''' Detail behind the 结算上月结余 check, which sums 未开票数.
    ''' </summary>
    Public Sub ShowDetail_NotInvoicedLm(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotInvoicedLM", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        '==================
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' The 含税单价 format allows up to ten decimals, so unit prices are not rounded to two places as
    ''' amounts and quantities are.
    ''' </summary>
    Public Sub ShowDetail_InvoicedQty(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_InvoicedQty", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        AA.DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_NotInvoiced(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotInvoiced", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        '=================================================
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地,SV_ID")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Customer-level detail. This overload has no PS_ID, so the query is not narrowed to one item.
    ''' </summary>
    Public Sub ShowDetail_NotPayLM(Customer_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotPayLM", Customer_ID)
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Invoiced(Customer_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(DgvDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Cash(Customer_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Cash", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Acceptance(Customer_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Acceptance", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Public Sub ShowDetail_Warrant_Money(Customer_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Warrant_Money", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        ' The ".00" format always shows two decimals. For example, 1234.5 shows as "1,234.50",
        ' whereas the ".##" formats used elsewhere drop trailing zeros.
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub
    Public Sub ShowDetail_NotPay(Customer_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_NotPay", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub

    Public Sub ShowDetail_SetIn_Accu(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_SetIn_Accu", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    Public Sub ShowDetail_SetOut_Accu(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_SetOut_Accu", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Customer-level detail behind the 累计出库金额 check, summed over 金额.
    ''' </summary>
    Public Sub ShowDetail_SetOut_Value_Accu(Customer_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_SetOut_Value_Accu", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub

    Public Sub ShowDetail_Invoiced_Accu(Customer_ID As Integer, PS_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced_Accu", Customer_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub

    ''' <summary>
    ''' Customer-level detail behind the 累计结算金额汇总 check, summed over 含税金额.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Value_Accu(Customer_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced_Value_Accu", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
    End Sub

    Public Sub ShowDetail_Pay_Accu(Customer_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Pay_Accu", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Customer-level detail behind the 累计三包 check, formatted with two fixed decimals.
    ''' </summary>
    Public Sub ShowDetail_Punish_Accu(Customer_ID As Integer)
        Dim Dt As DataTable = Exe_Query_By_Func_Name("GetDetail_Punish_Accu", Customer_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = Dt
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub

    ''' <summary>
    ''' Sets up a three-row header. Bound column captions are shortened, the caption row is moved
    ''' down to row 2, and two group header rows are written above it. The grid needs at least three
    ''' rows for the move.
    ''' </summary>
    Public Sub SetupColumnHeader()
        fgMR.Cols("配套出库").Caption = "配套"
        fgMR.Cols("备品出库").Caption = "备品"
        fgMR.Cols("零售出库").Caption = "零售"
        '==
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
        fgMR.Cols("本月出库金额").Caption = "本月销售金额"
        fgMR.Cols("本月出库金额汇总").Caption = "本月金额汇总"
        fgMR.Cols("累计出库金额").Caption = "累计金额"

        fgMR.Cols("累计结算数量").Caption = "数量"
        fgMR.Cols("累计结算金额汇总").Caption = "金额"

        fgMR.Cols("累计回款").Caption = "回款"
        fgMR.Cols("累计三包").Caption = "三包"
        '====================
        fgMR.Rows(0).Move(2)
        '=======================
        Dim Row1_Cols As New List(Of String)
        Row1_Cols.AddRange({"Customer_ID", "客户", "项目", _
                            "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", "上月结余", _
                            "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月销售金额", "本月结余", "本月结余", "本月结余", "本月结余", "库存金额(75%)", "库存金额汇总", _
                            "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户处结余金额", "客户处结余金额汇总", _
                            "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", _
                            "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计"})
        ' Second header row, positioned the same way. The first eleven entries repeat the top row,
        ' so those identifier columns can merge vertically across the header rows.
        Dim Row2_Cols As New List(Of String)
        Row2_Cols.AddRange({"Customer_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", "上月结余", _
          "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", "本月销售金额", "结余", "其中", "其中", "其中", "库存金额(75%)", "库存金额汇总", _
          "上月结余", "本月入库", "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余", "客户处结余金额", "客户处结余金额汇总", _
          "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", "期初未结算", "期初未结算", "期初未结算", "入库", "出库", "出库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})
        For Ci As Integer = 1 To fgMR.Cols.Count - 1
            fgMR(0, Ci) = Row1_Cols(Ci - 1)
            fgMR(1, Ci) = Row2_Cols(Ci - 1)
        Next
        '==========================================
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True
        fgMR.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        For i As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowMerging = True
        Next
        CC.cfg_Hide_Columns(fgMR, "Customer_ID", False)
        CC.cfg_Set_Col_Merging(fgMR, "Customer_ID,客户", True)
        CC.cfg_Set_Width(fgMR, "客户", 40)
        CC.cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)

        ' Every column from 上月结余 to the last gets a fixed width of 55.
        For i As Integer = fgMR.Cols("上月结余").Index To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 55
        Next
        '================================================
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowSorting = False
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the grid's merges from the current data. Clearing MergedRanges first stops repeated
    ''' calls from stacking old ranges, and Custom mode makes the grid use only explicitly defined
    ''' ranges. The customer-level total columns are merged per Customer_ID, matching the way their
    ''' values are repeated on every row of a customer.
    ''' </summary>
    Public Sub Merge_Data()
        '====================
        fgMR.MergedRanges.Clear()
        '===================
        fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        '============================
        CC.MergeCol(fgMR, 3, "Customer_ID") : CC.MergeCol(fgMR, 3, "项目") : CC.MergeCol(fgMR, 3, "客户")
        CC.MergeCol(fgMR, 3, "Customer_ID", "库存金额汇总")
        CC.MergeCol(fgMR, 3, "Customer_ID", "结余金额汇总")
        CC.MergeCol(fgMR, 3, "Customer_ID", "应收款上月结余")
        CC.MergeCol(fgMR, 3, "Customer_ID", "本月票额")
        CC.MergeCol(fgMR, 3, "Customer_ID", "转账")
        CC.MergeCol(fgMR, 3, "Customer_ID", "承兑")
        CC.MergeCol(fgMR, 3, "Customer_ID", "三包罚款")
        CC.MergeCol(fgMR, 3, "Customer_ID", "应收款本月结余")
        CC.MergeCol(fgMR, 3, "Customer_ID", "期初未结算金额汇总")
        CC.MergeCol(fgMR, 3, "Customer_ID", "本月出库金额汇总")
        CC.MergeCol(fgMR, 3, "Customer_ID", "累计出库金额")
        CC.MergeCol(fgMR, 3, "Customer_ID", "累计结算金额汇总")
        CC.MergeCol(fgMR, 3, "Customer_ID", "累计回款")
        CC.MergeCol(fgMR, 3, "Customer_ID", "累计三包")
    End Sub

    ''' <summary>
    ''' Checks every cell of each row against its detail source and marks mismatches. A multi-cell
    ''' selection limits the check to the selected rows. For example, a selection dragged from row 7
    ''' up to row 4 checks rows 4 to 7. A single-cell selection leaves R1 and R2 at 0, so the whole
    ''' grid is checked. The bounds are clamped to the data rows. Each row runs about 34 checks, and
    ''' most of them query every book.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim R1, R2 As Integer
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            R1 = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            R2 = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If

        ' Zero on both bounds means no usable selection, so the range becomes all non-fixed rows.
        ' A multi-cell selection that lies wholly in row 0 also ends up here.
        If R1 = 0 And R2 = 0 Then
            R1 = fgMR.Rows.Fixed
            R2 = fgMR.Rows.Count - 1
        End If
        '=============================
        For i As Integer = Math.Max(R1, fgMR.Rows.Fixed) To Math.Min(R2, fgMR.Rows.Count - 1)
            If CheckDetailStop = True Then Exit For
            ' Row number shown relative to the first data row. For example, with three fixed rows,
            ' grid row 3 shows "第1行".
            lbl.Text = "第" & i - fgMR.Rows.Fixed + 1 & "行"
            ' Lets the label repaint and lets a stop click run before the row's queries start.
            Application.DoEvents()
            CheckSum(i, "上月结余", "GetDetail_InvLm", "剩余数量")
            CheckSum(i, "配套入库", "GetDetail_GoodIn", "数量")
            CheckSum(i, "不合格入库", "GetDetail_NotGoodIn", "数量")
            '=======================
            CheckSum(i, "配套出库", "GetDetail_GoodOut", "数量")
            CheckSum(i, "备品出库", "GetDetail_BackOut", "数量")
            CheckSum(i, "零售出库", "GetDetail_RetailOut", "数量")
            CheckSum(i, "0公里", "GetDetail_NGOut", "数量")
            CheckSum(i, "三包", "GetDetail_WarrantIn", "数量")
            CheckSum(i, "其它", "GetDetail_OtherOut", "数量")
            '=================================
            CheckSum(i, "本月结余", "GetDetail_Inv_M", "剩余数量")
            CheckSum(i, "合格结余", "GetDetail_Inv_Good", "剩余数量")
            CheckSum(i, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
            CheckSum(i, "在途", "GetDetail_Inv_Onway", "在途数量")
            ' Customer total checked against the sum of the per-row column over the same customer
            ' in the bound table, with no database query.
            CheckSum_ByMySelf(i, "库存金额汇总", "库存金额(75%)")
            '=================================
            CheckSum(i, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            CheckSum(i, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
            CheckSum(i, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            ' Same detail query as the line before, but summing 含税金额 instead of 开票数量.
            CheckSum(i, "金额", "GetDetail_InvoicedQty", "含税金额")
            CheckSum(i, "本月退件", "GetDetail_NotGoodIn", "数量")
            CheckSum(i, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
            '===================================
            CheckSum_ByMySelf(i, "结余金额汇总", "结余金额")
            ' Customer-level columns are checked with queries keyed only by Customer_ID. The same
            ' query therefore reruns for every row of the customer, and each row's cell is marked
            ' independently.
            CheckSum_Cu(i, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
            CheckSum_Cu(i, "本月票额", "GetDetail_Invoiced", "金额")
            CheckSum_Cu(i, "转账", "GetDetail_Cash", "金额")
            CheckSum_Cu(i, "承兑", "GetDetail_Acceptance", "金额")
            CheckSum_Cu(i, "三包罚款", "GetDetail_Warrant_Money", "金额")
            CheckSum_Cu(i, "应收款本月结余", "GetDetail_NotPay", "未支付金额")
            '=======================
            CheckSum(i, "累计入库", "GetDetail_SetIn_Accu", "数量")
            CheckSum(i, "累计出库", "GetDetail_SetOut_Accu", "数量")
            '=======================
            CheckSum_ByMySelf(i, "本月出库金额汇总", "本月出库金额")
            CheckSum_Cu(i, "累计出库金额", "GetDetail_SetOut_Value_Accu", "金额")
            CheckSum(i, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            CheckSum_Cu(i, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
            CheckSum_Cu(i, "累计回款", "GetDetail_Pay_Accu", "金额")
            CheckSum_Cu(i, "累计三包", "GetDetail_Punish_Accu", "金额")
            Application.DoEvents()
        Next
        lbl.Text = ""
    End Sub

    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub

    Private Sub SetDetailSumNotMatchStyle(Ri As Integer, Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))
    End Sub

    ''' <summary>
    ''' Compares one item-level cell with the sum of DetailCol over the detail query for the row's
    ''' Customer_ID and PS_ID, across all books. The cell is marked only when the two differ by 1 or
    ''' more. For example, 100 against 99.5 passes, and 100 against 98.9 is marked. This code only
    ''' ever sets the mismatch style and never resets a cell that later matches.
    ''' </summary>
    Private Sub CheckSum(Ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        '=================================================
        Dim Customer_ID As Integer = fgMR(Ri, "Customer_ID")
        Dim PS_ID As Integer = fgMR(Ri, "PS_ID")
        '==========================
        Dim Ci_Main As Integer = 0
        Dim Dt_Detail As DataTable
        Dim CanStop As Boolean = False
        '================================================
        Ci_Main = fgMR.Cols(ColName).Index

        Dt_Detail = Exe_Query_By_Func_Name(GetDetailFuncName, Customer_ID, PS_ID)
        ' ======================================================================
        If (IsDBNull(fgMR(Ri, Ci_Main)) OrElse fgMR(Ri, Ci_Main) = 0) And (Dt_Detail Is Nothing OrElse Dt_Detail.Rows.Count = 0) Then
            CanStop = True
            Exit Sub
        End If
        ' ======================================================================
        Dim V1 As Decimal = DC.Isnull(fgMR(Ri, Ci_Main), 0)
        ' DataTable.Compute with an empty filter sums over all rows. With no rows it yields
        ' DBNull, which is read as 0 here.
        Dim V2 As Decimal = DC.Isnull(Dt_Detail.Compute("Sum(" & DetailCol & ")", ""), 0)
        '================================================
        If Math.Abs(V1 - V2) >= 1 Then
            CanStop = False
        Else
            CanStop = True
            Exit Sub
        End If
        '============================================
        If CanStop = False Then
            SetDetailSumNotMatchStyle(Ri, Ci_Main)
        End If
    End Sub

    ''' <summary>
    ''' Customer-level version of CheckSum. The detail query takes only Customer_ID, and the
    ''' tolerance and skip rules are the same.
    ''' </summary>
    Private Sub CheckSum_Cu(Ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        '=================================================
        Dim Customer_ID As Integer = fgMR(Ri, "Customer_ID")
        '==========================
        Dim Ci_Main As Integer = 0
        Dim Dt_Detail As DataTable
        Dim CanStop As Boolean = False
        '================================================
        Ci_Main = fgMR.Cols(ColName).Index

        Dt_Detail = Exe_Query_By_Func_Name(GetDetailFuncName, Customer_ID)
        ' ======================================================================
        If (IsDBNull(fgMR(Ri, Ci_Main)) OrElse fgMR(Ri, Ci_Main) = 0) And (Dt_Detail Is Nothing OrElse Dt_Detail.Rows.Count = 0) Then
            CanStop = True
            Exit Sub
        End If
        ' ======================================================================
        Dim V1 As Decimal = DC.Isnull(fgMR(Ri, Ci_Main), 0)
        Dim V2 As Decimal = DC.Isnull(Dt_Detail.Compute("Sum(" & DetailCol & ")", ""), 0)
        '================================================
        If Math.Abs(V1 - V2) >= 1 Then
            CanStop = False
        Else
            CanStop = True
            Exit Sub
        End If
        '============================================
        If CanStop = False Then
            SetDetailSumNotMatchStyle(Ri, Ci_Main)
        End If
    End Sub

    ''' <summary>
    ''' Checks a customer total column against the sum of a per-row column over all rows of the same
    ''' customer in the grid's bound table. For example, rows with 库存金额(75%) values 30, 50 and 20
    ''' should each show 100 in 库存金额汇总. The column name is bracketed in the Compute expression
    ''' because names such as 库存金额(75%) contain parentheses and a percent sign.
    ''' </summary>
    Private Sub CheckSum_ByMySelf(Ri As Integer, ColName As String, DetailCol As String)
        '=================================================
        Dim Customer_ID As Integer = fgMR(Ri, "Customer_ID")
        '==========================
        Dim Ci_Main As Integer = 0
        Dim Dt_Detail As DataTable
        Dim CanStop As Boolean = False
        '================================================
        Ci_Main = fgMR.Cols(ColName).Index

        ' The grid's DataSource is taken to be the DataTable returned by Real_Time_Stat_Sale.
        Dt_Detail = fgMR.DataSource
        ' ======================================================================
        Dim V1 As Decimal = DC.Isnull(fgMR(Ri, Ci_Main), 0)
        Dim V2 As Decimal = DC.Isnull(Dt_Detail.Compute("Sum([" & DetailCol & "])", "Customer_ID=" & Customer_ID), 0)
        '================================================
        If Math.Abs(V1 - V2) >= 1 Then
            CanStop = False
        Else
            CanStop = True
            Exit Sub
        End If
        '============================================
        If CanStop = False Then
            SetDetailSumNotMatchStyle(Ri, Ci_Main)
        End If
    End Sub

    ''' <summary>
    ''' Runs a named detail query for one customer and item in every book and stacks the results. A
    ''' single SaleReport_ByCustomer is re-initialised per book with that book's Bu and the stored
    ''' period. The first book's table becomes the result, and later tables are appended to it. An
    ''' empty Ac_Books returns Nothing.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(FuncName As String, Customer_ID As Integer, PS_ID As Integer) As DataTable
        Dim re As New SaleReport_ByCustomer
        Dim Dt As DataTable = Nothing
        For i = 0 To Ac_Books.Count - 1
            ' This local hides the iBook field, so the loop never changes the Ac_Book property.
            Dim iBook As ERP.Ac_Book = Ac_Books(i)
            re.Ini_Data(Warehouse, AWarehouse, iBook.Bu, iBook, Ye, Mo)
            Dim thedata As DataTable = re.Exe_Query_By_Func_Name(FuncName, Customer_ID, PS_ID)
            If i = 0 Then
                Dt = thedata
            Else
                DC.AppendTable(Dt, thedata)
            End If
        Next
        Exe_Query_By_Func_Name = Dt
    End Function

    ''' <summary>
    ''' Customer-level overload with no PS_ID, used by the ShowDetail_* methods and CheckSum_Cu for
    ''' customer-wide amounts. Its book loop and table stacking match the overload above.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(FuncName As String, Customer_ID As Integer) As DataTable
        Dim re As New SaleReport_ByCustomer
        Dim Dt As DataTable = Nothing
        For i = 0 To Ac_Books.Count - 1
            Dim iBook As ERP.Ac_Book = Ac_Books(i)
            re.Ini_Data(Warehouse, AWarehouse, iBook.Bu, iBook, Ye, Mo)
            Dim thedata As DataTable = re.Exe_Query_By_Func_Name(FuncName, Customer_ID)
            If i = 0 Then
                Dt = thedata
            Else
                DC.AppendTable(Dt, thedata)
            End If
        Next
        Exe_Query_By_Func_Name = Dt
    End Function

End Class
