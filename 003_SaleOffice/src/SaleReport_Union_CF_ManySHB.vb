' Builds a sales, stock and receivables report over one or several Bu entries by running
' SaleReport_Union_CF once per Bu and folding the per-Bu tables into the first one, keyed by
' customer CF_ID and PS_ID. Ini_Data (or the Bu and BuList properties) must be set before any
' report, detail or check call, because every method reads that state together with the grids and
' labels handed in. With the report table bound to fgReport, SetupColumnHeader and Merge_Data lay
' out the grid, fgMR_EnterCell shows the detail behind a cell, and CheckReportWithDetailSum
' compares cells with their detail sums.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports DataControl.DC
Imports DataControl.AA
Imports C1_Common.CCommon
Imports ERP

Public Class SaleReport_Union_CF_ManySHB
    ''' <summary>
    ''' iBu is used whenever BuList holds exactly one entry; the one-entry report paths and both
    ''' Exe_Query_By_Func_Name overloads read it instead of BuList(0), so the two must agree.
    ''' </summary>
    Dim iBu As Bu
    Dim dgvRDetail As DataGridView
    ''' <summary>
    ''' The size of this list decides every path: Nothing or empty gives no result, one entry uses
    ''' iBu, and more entries are queried one by one and merged.
    ''' </summary>
    Dim iBuList As List(Of Bu)
    Dim fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Dim Ac_Book As Ac_Book
    Dim lbl As C1.Win.C1Ribbon.RibbonLabel
    Dim tssQueryStatus As ToolStripStatusLabel
    ''' <summary>
    ''' Ye and Mo start as the current year and month and are replaced by Ini_Data; every
    ''' SaleReport_Union_CF created here is initialised with them.
    ''' </summary>
    Dim Ye As Integer = Year(Today)
    Dim Mo As Integer = Month(Today)
    Property Bu() As Bu
        Get
            Return iBu
        End Get
        Set(ByVal value As Bu)
            iBu = value
        End Set
    End Property

    Property BuList() As List(Of Bu)
        Get
            Return iBuList
        End Get
        Set(ByVal value As List(Of Bu))
            iBuList = value
        End Set
    End Property
    ''' <summary>
    ''' The report grid; the header, merge, cell-detail and check methods all work on it through the
    ''' fgMR field.
    ''' </summary>
    Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = value
        End Set
    End Property
    ''' <summary>
    ''' Receives every table shown by the ShowDetail_ methods.
    ''' </summary>
    Property DgvDetail() As DataGridView
        Get
            Return dgvRDetail
        End Get
        Set(ByVal value As DataGridView)
            dgvRDetail = value
        End Set
    End Property

    ''' <summary>
    ''' CheckReportWithDetailSum writes its row progress to this label, so it must be set before a
    ''' check runs.
    ''' </summary>
    Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property


    Property StatusLabel() As ToolStripStatusLabel
        Get
            Return tssQueryStatus
        End Get
        Set(ByVal value As ToolStripStatusLabel)
            tssQueryStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Must run before any report, detail or check call. The list is stored through the field and
    ''' the single Bu through the property, which here has the same effect.
    ''' </summary>
    Public Sub Ini_Data(ByVal _Bs As List(Of Bu), ByVal _B As Bu, ByVal _Ye As Integer, ByVal _Mo As Integer)
        iBuList = _Bs
        Bu = _B
        Ye = _Ye
        Mo = _Mo
    End Sub

    ''' <summary>
    ''' Stop flag polled once per row by CheckReportWithDetailSum; CheckReportWithDetailSum_Stop
    ''' sets it, and the loop sees the change because it pumps messages with DoEvents.
    ''' </summary>
    Dim _CheckDetailStop As Boolean = False
    Private Property CheckDetailStop() As Boolean
        Get
            Return _CheckDetailStop
        End Get
        Set(ByVal value As Boolean)
            _CheckDetailStop = value
        End Set
    End Property


    ''' <summary>
    ''' Entry point of the sales report: one entry returns that table unchanged, several return the
    ''' merged table, and Nothing or an empty BuList returns Nothing.
    ''' </summary>
    Function Real_Time_Stat_Sale() As DataTable
        Dim LMYe As Integer = GetLM_Ye(New Date(Ye, Mo, 1))    '上个月年 , 用于给 上月结余 取数
        Dim LMMo As Integer = GetLM_Mo(New Date(Ye, Mo, 1))    '上个月月



        If iBuList Is Nothing Then Return Nothing
        If iBuList.Count = 1 Then
            Return One_Ac_Book_Stat()

        ElseIf iBuList.Count > 1 Then
            Return More_Ac_Book_Stat()

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Hands the whole report to one SaleReport_Union_CF built from iBu, passing on the grids and
    ''' status label so it can use them.
    ''' </summary>
    Private Function One_Ac_Book_Stat() As DataTable
        Dim shb As New SaleReport_Union_CF
        shb.Ini_Data(iBu, Ye, Mo)
        shb.DgvDetail = Me.DgvDetail
        shb.fgReport = Me.fgReport
        shb.StatusLabel = Me.StatusLabel
        Return shb.Real_Time_Stat_Sale


    End Function

    ''' <summary>
    ''' Builds one table per Bu, then merges tables 2..n into table 1 in place, so the returned
    ''' object is the first table. Row-level columns are added into the row with the same CF_ID and
    ''' PS_ID. Customer-level columns (the 汇总, receivable and cumulative money columns) are added
    ''' once per source table per customer onto every row of that customer. Rows whose PS_ID is new
    ''' for a known customer are inserted beside that customer's rows; rows of unknown customers are
    ''' appended.
    ''' </summary>
    Private Function More_Ac_Book_Stat() As DataTable
        Dim shbList As New List(Of SaleReport_Union_CF)
        Dim dtResultList As New List(Of DataTable)
        Dim dtResult As DataTable
        Dim CF_ID_Exist_List As List(Of Integer)
        ' Each Bu gets its own SaleReport_Union_CF instance, initialised with the shared period
        ' and the shared grids.
        For i As Integer = 0 To iBuList.Count - 1
            Dim shb As New SaleReport_Union_CF
            shb.Ini_Data(iBuList(i), Ye, Mo)
            shb.DgvDetail = Me.DgvDetail
            shb.fgReport = Me.fgReport
            shb.StatusLabel = Me.StatusLabel
            Dim dt As DataTable = shb.Real_Time_Stat_Sale
            dtResultList.Add(dt)
        Next

        '现开始根据CF_ID累加数据,支持不同账簿下的相同的客户累加
        dtResult = dtResultList.Item(0)
        ' The loop starts at 1 because table 0 is the merge target; with a single table nothing is
        ' merged.
        For n As Integer = 1 To dtResultList.Count - 1
            Dim dt As DataTable = dtResultList.Item(n)  '待累加的数据列表
            ' The list is rebuilt for each source table because each table carries its own
            ' customer-level totals, which must be added exactly once per table.
            CF_ID_Exist_List = New List(Of Integer)  '这是已经累加过的客户id,再找到需要累计的客户不能再次累加以保证正确.
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim r As DataRow = dt.Rows(i) '待累加的一行数据
                Dim CF_ID As Integer = r.Item("CF_ID")

                Dim PS_ID As Integer = r.Item("PS_ID")

                '先看 待累加 行即r是否要断开CF. 因为我们需要在 dtResult 找到需要累加的行
                '1. 先用CF_ID和PS_ID来确定
                Dim rdest As DataRow = Find_In_Table_First_Row(dtResult, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID})
                ' No row matches both keys, so either this PS_ID is new for the customer in the
                ' merged table or the customer itself is new.
                If rdest Is Nothing = True Then
                    '说明dtResult不能匹配 目前正在处理的这一行.应该从dtResult中寻找CF_ID ,因为CF_ID 可能匹配,但PS_ID不匹配,这个时候要插入.
                    Dim rdest拼CF_ID As DataRow = Find_In_Table_First_Row(dtResult, "CF_ID", New Object() {CF_ID})
                    If rdest拼CF_ID Is Nothing = True Then
                        '说明连CF_ID也完全在dtresult不存在,则新增
                        AppendRow(dtResult, r)

                        ' Recording the appended customer sends later rows of the same customer
                        ' from this table down the insert path, where they copy customer-level
                        ' values from this row instead of adding them again.
                        CF_ID_Exist_List.Add(CF_ID)
                    Else
                        '如果CF_ID匹配上,则插入本行,插入位置 是最后一个磅重CF_ID的行+1
                        If CF_ID_Exist_List.Contains(CF_ID) = True Then
                            ' The customer was already summed for this table, so the incoming row
                            ' takes the merged customer-level values from the customer's first
                            ' row; every row of the customer then carries the same totals, which
                            ' Merge_Data shows as one cell.
                            For Each colName As String In New String() {"库存金额汇总", "结余金额汇总", "应收款上月结余", "本月票额", "转账", "承兑", "三包罚款", "应收款本月结余", "本月出库金额汇总", "累计出库金额", "累计结算金额汇总", "累计回款", "累计三包"}
                                r.Item(colName) = rdest拼CF_ID.Item(colName)
                            Next
                        End If
                        ' InsertRow puts the row next to the customer's existing rows instead of
                        ' at the end, keeping each customer's block contiguous.
                        InsertRow(dtResult, r)
                        '在这里需要,如果是第一个插入的行,则需要在dtResult表中创建一行以存放当前 CF_ID 的所有合计数.
                        If CF_ID_Exist_List.Contains(CF_ID) = False Then '不存在,新建行,为对应 的 CF_ID新增一行以容纳累加的合计数. 后续这一行会一直用不会再建立了.
                            ' All rows of the customer are selected, whatever their PS_ID, because
                            ' each of them carries the same customer-level totals.
                            Dim rss交结账累加() As DataRow = dtResult.Select("CF_ID=" & CStr(CF_ID))
                            Dim r满足累加条件 As DataRow
                            ' A detached snapshot of the first customer row is taken before any
                            ' update. Summing from it instead of from rdest拼CF_ID, which is itself
                            ' among the rows overwritten, keeps every row at base plus incoming.
                            ' Example: rows holding 转账 100 and an incoming 40 all end at 140;
                            ' summing from the live row would give later rows 180.
                            r满足累加条件 = dtResult.NewRow
                            Call CopyRow(rdest拼CF_ID, r满足累加条件)
                            '注意这个累加行不在dtResult中,只在CF_ID_Exist_List中添加累加过的客户,给断开的客户累加数.
                            For i_SUM_CF As Integer = 0 To rss交结账累加.Length - 1

                                rss交结账累加(i_SUM_CF).Item("库存金额汇总") = PlusNullable(r满足累加条件.Item("库存金额汇总"), r.Item("库存金额汇总"))
                                rss交结账累加(i_SUM_CF).Item("结余金额汇总") = PlusNullable(r满足累加条件.Item("结余金额汇总"), r.Item("结余金额汇总"))

                                rss交结账累加(i_SUM_CF).Item("应收款上月结余") = PlusNullable(r满足累加条件.Item("应收款上月结余"), r.Item("应收款上月结余"))


                                rss交结账累加(i_SUM_CF).Item("本月票额") = PlusNullable(r满足累加条件.Item("本月票额"), r.Item("本月票额"))
                                rss交结账累加(i_SUM_CF).Item("转账") = PlusNullable(r满足累加条件.Item("转账"), r.Item("转账"))
                                rss交结账累加(i_SUM_CF).Item("承兑") = PlusNullable(r满足累加条件.Item("承兑"), r.Item("承兑"))
                                rss交结账累加(i_SUM_CF).Item("三包罚款") = PlusNullable(r满足累加条件.Item("三包罚款"), r.Item("三包罚款"))

                                rss交结账累加(i_SUM_CF).Item("应收款本月结余") = PlusNullable(r满足累加条件.Item("应收款本月结余"), r.Item("应收款本月结余"))

                                rss交结账累加(i_SUM_CF).Item("本月出库金额汇总") = PlusNullable(r满足累加条件.Item("本月出库金额汇总"), r.Item("本月出库金额汇总"))
                                rss交结账累加(i_SUM_CF).Item("累计出库金额") = PlusNullable(r满足累加条件.Item("累计出库金额"), r.Item("累计出库金额"))
                                rss交结账累加(i_SUM_CF).Item("累计结算金额汇总") = PlusNullable(r满足累加条件.Item("累计结算金额汇总"), r.Item("累计结算金额汇总"))
                                rss交结账累加(i_SUM_CF).Item("累计回款") = PlusNullable(r满足累加条件.Item("累计回款"), r.Item("累计回款"))
                                rss交结账累加(i_SUM_CF).Item("累计三包") = PlusNullable(r满足累加条件.Item("累计三包"), r.Item("累计三包"))

                            Next

                            CF_ID_Exist_List.Add(CF_ID) '已经合并过的 客户ID存放在这里
                        End If
                    End If
                Else
                    '如果CF_ID和PS_ID 都匹配上,累加汇总数.
                    '累加非CF汇总数   累加CF数
                    Dim r满足累加条件 As DataRow
                    ' Snapshot taken before any column of rdest changes, because rdest is also one
                    ' of the customer rows overwritten by the customer-level sums below.
                    r满足累加条件 = dtResult.NewRow
                    Call CopyRow(rdest, r满足累加条件)
                    ' Row-level columns are added every time a matching row arrives, with no
                    ' CF_ID_Exist_List guard. Example: 上月结余 10 in the merged table and 5 incoming
                    ' gives 15.
                    rdest.Item("上月结余") = PlusNullable(rdest.Item("上月结余"), r.Item("上月结余"))



                    rdest.Item("公司出库") = PlusNullable(rdest.Item("公司出库"), r.Item("公司出库"))
                    rdest.Item("配套入库") = PlusNullable(rdest.Item("配套入库"), r.Item("配套入库"))

                    rdest.Item("不合格入库") = PlusNullable(rdest.Item("不合格入库"), r.Item("不合格入库"))

                    rdest.Item("配套出库") = PlusNullable(rdest.Item("配套出库"), r.Item("配套出库"))
                    rdest.Item("备品出库") = PlusNullable(rdest.Item("备品出库"), r.Item("备品出库"))
                    rdest.Item("零售出库") = PlusNullable(rdest.Item("零售出库"), r.Item("零售出库"))
                    rdest.Item("0公里") = PlusNullable(rdest.Item("0公里"), r.Item("0公里"))
                    rdest.Item("三包") = PlusNullable(rdest.Item("三包"), r.Item("三包"))
                    rdest.Item("其它") = PlusNullable(rdest.Item("其它"), r.Item("其它"))
                    rdest.Item("本月结余") = PlusNullable(rdest.Item("本月结余"), r.Item("本月结余"))
                    rdest.Item("合格结余") = PlusNullable(rdest.Item("合格结余"), r.Item("合格结余"))
                    rdest.Item("不合格结余") = PlusNullable(rdest.Item("不合格结余"), r.Item("不合格结余"))
                    rdest.Item("在途") = PlusNullable(rdest.Item("在途"), r.Item("在途"))

                    rdest.Item("库存金额(75%)") = PlusNullable(rdest.Item("库存金额(75%)"), r.Item("库存金额(75%)"))

                    rdest.Item("结算上月结余") = PlusNullable(rdest.Item("结算上月结余"), r.Item("结算上月结余"))
                    rdest.Item("结算本月入库") = PlusNullable(rdest.Item("结算本月入库"), r.Item("结算本月入库"))
                    rdest.Item("结算数量") = PlusNullable(rdest.Item("结算数量"), r.Item("结算数量"))
                    rdest.Item("金额") = PlusNullable(rdest.Item("金额"), r.Item("金额"))
                    rdest.Item("本月退件") = PlusNullable(rdest.Item("本月退件"), r.Item("本月退件"))
                    rdest.Item("结算本月结余") = PlusNullable(rdest.Item("结算本月结余"), r.Item("结算本月结余"))

                    rdest.Item("结余金额") = PlusNullable(rdest.Item("结余金额"), r.Item("结余金额"))


                    rdest.Item("累计入库") = PlusNullable(rdest.Item("累计入库"), r.Item("累计入库"))
                    rdest.Item("累计出库") = PlusNullable(rdest.Item("累计出库"), r.Item("累计出库"))
                    rdest.Item("本月出库金额") = PlusNullable(rdest.Item("本月出库金额"), r.Item("本月出库金额"))
                    rdest.Item("累计结算数量") = PlusNullable(rdest.Item("累计结算数量"), r.Item("累计结算数量"))


                    ' Customer-level columns are added only for the first row of this customer in
                    ' the current source table; later rows of the same customer from that table
                    ' leave the totals as they are.
                    If CF_ID_Exist_List.Contains(CF_ID) = False Then
                        '后续CF相同,则不必再做CF的合计,直接累加
                        '先知道有几条满足累加条件
                        Dim rss交结账累加() As DataRow = dtResult.Select("CF_ID=" & CStr(CF_ID))
                        For i_SUM_CF As Integer = 0 To rss交结账累加.Length - 1
                            rss交结账累加(i_SUM_CF).Item("库存金额汇总") = PlusNullable(r满足累加条件.Item("库存金额汇总"), r.Item("库存金额汇总"))
                            rss交结账累加(i_SUM_CF).Item("结余金额汇总") = PlusNullable(r满足累加条件.Item("结余金额汇总"), r.Item("结余金额汇总"))

                            rss交结账累加(i_SUM_CF).Item("应收款上月结余") = PlusNullable(r满足累加条件.Item("应收款上月结余"), r.Item("应收款上月结余"))


                            rss交结账累加(i_SUM_CF).Item("本月票额") = PlusNullable(r满足累加条件.Item("本月票额"), r.Item("本月票额"))
                            rss交结账累加(i_SUM_CF).Item("转账") = PlusNullable(r满足累加条件.Item("转账"), r.Item("转账"))
                            rss交结账累加(i_SUM_CF).Item("承兑") = PlusNullable(r满足累加条件.Item("承兑"), r.Item("承兑"))
                            rss交结账累加(i_SUM_CF).Item("三包罚款") = PlusNullable(r满足累加条件.Item("三包罚款"), r.Item("三包罚款"))

                            rss交结账累加(i_SUM_CF).Item("应收款本月结余") = PlusNullable(r满足累加条件.Item("应收款本月结余"), r.Item("应收款本月结余"))

                            rss交结账累加(i_SUM_CF).Item("本月出库金额汇总") = PlusNullable(r满足累加条件.Item("本月出库金额汇总"), r.Item("本月出库金额汇总"))
                            rss交结账累加(i_SUM_CF).Item("累计出库金额") = PlusNullable(r满足累加条件.Item("累计出库金额"), r.Item("累计出库金额"))
                            rss交结账累加(i_SUM_CF).Item("累计结算金额汇总") = PlusNullable(r满足累加条件.Item("累计结算金额汇总"), r.Item("累计结算金额汇总"))
                            rss交结账累加(i_SUM_CF).Item("累计回款") = PlusNullable(r满足累加条件.Item("累计回款"), r.Item("累计回款"))
                            rss交结账累加(i_SUM_CF).Item("累计三包") = PlusNullable(r满足累加条件.Item("累计三包"), r.Item("累计三包"))
                        Next

                        CF_ID_Exist_List.Add(CF_ID) '已经合并过的 客户ID存放在这里
                    End If

                End If
            Next
        Next

        Return dtResult
    End Function

    ''' <summary>
    ''' Places a row inside its customer's block. It goes after the last row with the same 项目 and
    ''' CF_ID, otherwise after the last row of that CF_ID, otherwise at the end; a negative index
    ''' means no such row. Example: with rows ordered CF_ID 5, 5, 7 and no 项目 match, a new CF_ID 5
    ''' row goes to index 2, between the two customers.
    ''' </summary>
    Sub InsertRow(ByVal dt As DataTable, ByVal dr As DataRow)

        Dim CF_ID As Integer = dr.Item("CF_ID")
        Dim 项目 As String = dr.Item("项目")

        Dim i As Integer = GetLastIndexOfRow(dt, "项目", 项目, "CF_ID", CF_ID)
        If i >= 0 Then '按CF_ID插入正确
            Call DataControl.DC.InsertRow(dt, dr, i + 1)
            Return
        End If
        i = GetLastIndexOfRow(dt, "CF_ID", CF_ID)
        If i >= 0 Then
            Call DataControl.DC.InsertRow(dt, dr, i + 1)
        Else
            Call AppendRow(dt, dr)
        End If


    End Sub

#Region "报表相关"
    ''' <summary>
    ''' Renames data columns to short captions for the lowest header row, then fills the two group
    ''' header rows above it. Captions are looked up by column name and the group titles by
    ''' position, so the grid's columns must match the report table in name and order.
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


        '至此 fgMR.Row(0)为一级标题 fgMR.Row(1)为最低一级标题  fgMR.Row(2)实物数据标题

        fgMR.Rows(0).Move(2)

        ' s1 holds one top-level title per data column in column order, and neighbouring equal
        ' titles, such as the six 本月出库 entries, merge into one spanning header. Both lists hold 50
        ' titles, so the grid needs at least 51 columns counting the fixed column 0.
        Dim s1 As New List(Of String)
        s1.AddRange({"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", _
                     "上月结余", _
                     "入库", "入库", "入库", _
                     "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", _
                     "本月结余", "本月结余", "本月结余", "本月结余", _
                     "库存金额(75%)", _
                     "库存金额汇总", _
                     "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", _
                     "客户处结余金额", "客户处结余金额汇总", _
                     "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", _
                     "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计"}) 		'一级标题
        ' Second header level; where s1, s2 and the caption row repeat the same text, the three
        ' header rows can merge vertically into one cell.
        Dim s2 As New List(Of String)
        s2.AddRange({"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", _
                     "上月结余", _
                     "公司出库", "配套入库", "不合格入库", _
                     "配套", "备品", "零售", "退货", "退货", "其它", "结余", "其中", "其中", "其中", _
                     "库存金额(75%)", _
                     "库存金额汇总", _
                     "上月结余", "本月入库", "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余", _
                     "客户处结余金额", "客户处结余金额汇总", _
                     "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", _
                     "入库", "出库", "出库", "出库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"}) '二级标题
        ' Column 0 is the row-header column, so grid column i takes title i-1.
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR.Item(0, i) = s1(i - 1)
            fgMR.Item(1, i) = s2(i - 1)
        Next

        ' Merging must be enabled on both the header rows and the columns for equal neighbouring
        ' titles to join.
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True


        fgMR.Rows(0).TextAlign = Global.C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = Global.C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = Global.C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter


        For i As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowMerging = True
        Next


        ' CF_ID stays in the grid because the detail and check code read it by name, but it is
        ' hidden; CF_ID and 客户 are set to merge so each customer's name spans its block.
        cfg_Hide_Columns(fgMR, "CF_ID")
        cfg_Set_Col_Merging(fgMR, "CF_ID,客户")
        cfg_Set_Width(fgMR, "客户", 40)

        cfg_AutoSize_Columns(fgMR, "PS_ID,版本")

        ' Every column from 上月结余 rightwards gets the same fixed width of 55.
        For i As Integer = fgMR.Cols.Item("上月结余").Index To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 55
        Next

        ' Sorting is switched off for all data columns, so a click cannot reorder rows and break
        ' up the customer blocks that the merging depends on.
        For i As Integer = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowSorting = False
        Next


    End Sub

    ''' <summary>
    ''' Rebuilds merging after data is bound: old ranges are cleared, then columns are merged from
    ''' row 3, the first row below the three header rows. The customer-level money columns are
    ''' merged with CF_ID as a further argument, so each customer's shared total can show as one
    ''' cell; this relies on the block order kept by InsertRow.
    ''' </summary>
    Public Sub Merge_Data()

        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill

        MergeCol(fgMR, 3, "CF_ID")
        MergeCol(fgMR, 3, "项目")
        MergeCol(fgMR, 3, "客户")
        MergeCol(fgMR, 3, "CF_ID", "库存金额汇总")

        MergeCol(fgMR, 3, "CF_ID", "结余金额汇总")

        MergeCol(fgMR, 3, "CF_ID", "应收款上月结余")


        MergeCol(fgMR, 3, "CF_ID", "本月票额")
        MergeCol(fgMR, 3, "CF_ID", "转账")
        MergeCol(fgMR, 3, "CF_ID", "承兑")
        MergeCol(fgMR, 3, "CF_ID", "三包罚款")

        MergeCol(fgMR, 3, "CF_ID", "应收款本月结余")


        MergeCol(fgMR, 3, "CF_ID", "本月出库金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "累计出库金额")
        MergeCol(fgMR, 3, "CF_ID", "累计结算金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "累计回款")
        MergeCol(fgMR, 3, "CF_ID", "累计三包")

    End Sub
#End Region

    ''' <summary>
    ''' Runs when the current report cell changes and shows the rows behind it in the detail grid.
    ''' Only data rows below the three header rows with a non-zero CF_ID and PS_ID are handled;
    ''' every other case returns and leaves the detail grid as it was.
    ''' </summary>
    Public Sub fgMR_EnterCell()

        If fgMR.Col <= 0 Or fgMR.Row <= 2 Then Return   '=0 是因为当DataSource=Nothing 会触发AfterEdit事件
        If fgMR.DataSource Is Nothing = True Then Return
        If fgMR.Rows.Count <= fgMR.Row Then Return
        If fgMR.Cols.Contains("CF_ID") = False Then Return
        If IsDBNull(fgMR.Item(fgMR.Row, "CF_ID")) = True Then Return
        ' Zero is handled like a missing ID, so rows without a real customer or PS_ID never start
        ' a query.
        If fgMR.Item(fgMR.Row, "CF_ID") = 0 Then Return

        If IsDBNull(fgMR.Item(fgMR.Row, "PS_ID")) = True Then Return
        If fgMR.Item(fgMR.Row, "PS_ID") = 0 Then Return

        Dim CF_ID As Integer = fgMR.Item(fgMR.Row, "CF_ID")
        Dim PS_ID As Integer = fgMR.Item(fgMR.Row, "PS_ID")
        ' Row-level columns query by CF_ID and PS_ID; the receivable and customer-level money
        ' columns query by CF_ID alone. Some columns share a query: 结算数量 and 金额 both show invoiced
        ' quantities, and 本月退件 shows the same rows as 不合格入库.
        Select Case fgMR.Cols(fgMR.Col).Name
            Case "上月结余" : Call ShowDetail_InvLm(CF_ID, PS_ID) '上月结余

            Case "公司出库" : Call ShowDetail_LocalOut(CF_ID, PS_ID)
            Case "配套入库" : Call ShowDetail_GoodIn(CF_ID, PS_ID)
            Case "不合格入库" : Call ShowDetail_NotGoodIn(CF_ID, PS_ID)

            Case "配套出库" : Call ShowDetail_GoodOut(CF_ID, PS_ID)
            Case "备品出库" : Call ShowDetail_BackOut(CF_ID, PS_ID)
            Case "零售出库" : Call ShowDetail_RetailOut(CF_ID, PS_ID)

            Case "0公里" : Call ShowDetail_NGOut(CF_ID, PS_ID)

            Case "三包" : Call ShowDetail_WarrantIn(CF_ID, PS_ID)

            Case "其它" : Call ShowDetail_OtherOut(CF_ID, PS_ID)

            Case "本月结余" : Call ShowDetail_Inv(CF_ID, PS_ID)
            Case "合格结余" : Call ShowDetail_Inv_Good(CF_ID, PS_ID)
            Case "不合格结余" : Call ShowDetail_Inv_NotGood(CF_ID, PS_ID)

            Case "在途" : Call ShowDetail_OnWay(CF_ID, PS_ID)
            Case "结算上月结余" : Call ShowDetail_NotInvoicedLm(CF_ID, PS_ID)
            Case "结算本月入库" : Call ShowDetail_GoodOut_BackOut(CF_ID, PS_ID)

            Case "结算数量" : Call ShowDetail_InvoicedQty(CF_ID, PS_ID)
            Case "金额" : Call ShowDetail_InvoicedQty(CF_ID, PS_ID)


            Case "本月退件" : Call ShowDetail_NotGoodIn(CF_ID, PS_ID)
            Case "结算本月结余" : Call ShowDetail_NotInvoiced(CF_ID, PS_ID)

            Case "应收款上月结余" : ShowDetail_NotPayLM(CF_ID)
            Case "本月票额" : Call ShowDetail_Invoiced(CF_ID)

            Case "转账" : Call ShowDetail_Cash(CF_ID)
            Case "承兑" : Call ShowDetail_Acceptance(CF_ID)
            Case "三包罚款" : Call ShowDetail_Warrant_Money(CF_ID)

            Case "应收款本月结余" : Call ShowDetail_NotPay(CF_ID)


            Case "累计入库" : Call ShowDetail_SetIn_Accu(CF_ID, PS_ID)
            Case "累计出库" : Call ShowDetail_SetOut_Accu(CF_ID, PS_ID)
            Case "累计出库金额"
                Call ShowDetail_SetOut_Value_Accu(CF_ID)
            Case "累计结算数量" : Call ShowDetail_Invoiced_Accu(CF_ID, PS_ID)
            Case "累计结算金额汇总"
                Call ShowDetail_Invoiced_Value_Accu(CF_ID)
            Case "累计回款" : Call ShowDetail_Pay_Accu(CF_ID)
            Case "累计三包" : Call ShowDetail_Punish_Accu(CF_ID)
            ' Columns with no detail query, such as names or the 汇总 columns, clear the detail grid
            ' so it never keeps rows from a different column.
            Case Else
                dgvRDetail.DataSource = Nothing
        End Select

    End Sub

    ''' <summary>
    ''' Each ShowDetail_ method runs its named query over all Bu entries through
    ''' Exe_Query_By_Func_Name and binds the result. Clearing DataSource first drops the previous
    ''' table's columns before the new one binds. Here 事业部 is hidden, and quantities show thousands
    ''' separators with at most two decimals.
    ''' </summary>
    Sub ShowDetail_InvLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_InvLm", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Hide_Columns(DgvDetail, "事业部")
        DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub

    Sub ShowDetail_LocalOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_LocalOut", CF_ID, PS_ID)


        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail

        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    Sub ShowDetail_GoodIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodIn", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail

        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_NotGoodIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_NotGoodIn", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
    End Sub

    Sub ShowDetail_GoodOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodOut", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_BackOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_BackOut", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    Sub ShowDetail_GoodOut_BackOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_GoodOut_BackOut", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    Sub ShowDetail_RetailOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_RetailOut", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    Sub ShowDetail_NGOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_NGOut", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    Sub ShowDetail_WarrantIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_WarrantIn", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    Sub ShowDetail_OtherOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_OtherOut", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' The in-transit query is called GetDetail_Inv_Onway, unlike the method name; the check loop
    ''' uses the same query name for the 在途 column.
    ''' </summary>
    Sub ShowDetail_OnWay(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_Onway", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "发货数,入库数,在途数量", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "Delivery_ID")

    End Sub
    Sub ShowDetail_Inv(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_M", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub


    Sub ShowDetail_Inv_Good(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_Good", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub

    Sub ShowDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Inv_NotGood", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Shows the uninvoiced balance carried from last month; CheckReportWithDetailSum compares the
    ''' 结算上月结余 cell with the sum of its 未开票数 column.
    ''' </summary>
    Sub ShowDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_NotInvoicedLM", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Serves both the 结算数量 and 金额 columns; 含税单价 keeps up to ten decimals, while quantity and
    ''' amount keep up to two.
    ''' </summary>
    Sub ShowDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_InvoicedQty", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_NotInvoiced", CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Hide_Columns_Empty(dgvRDetail, "生产基地,SV_ID")
        DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")

    End Sub

    Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_NotPayLM", CF_ID)

        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub

    Sub ShowDetail_Invoiced(ByVal CF_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(DgvDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_Cash(ByVal CF_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Cash", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Acceptance", CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' The 0.00 pattern always shows two decimals, so 5 appears as 5.00, unlike the ##0.## pattern
    ''' used for quantities.
    ''' </summary>
    Sub ShowDetail_Warrant_Money(ByVal CF_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Warrant_Money", CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub


    Sub ShowDetail_NotPay(ByVal CF_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_NotPay", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_SetIn_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_SetIn_Accu", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    Sub ShowDetail_SetOut_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_SetOut_Accu", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")

    End Sub

    Sub ShowDetail_SetOut_Value_Accu(ByVal CF_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_SetOut_Value_Accu", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")

    End Sub
    Sub ShowDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced_Accu", CF_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")


    End Sub
    Sub ShowDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Invoiced_Value_Accu", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")

    End Sub
    Sub ShowDetail_Pay_Accu(ByVal CF_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Pay_Accu", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub

    Sub ShowDetail_Punish_Accu(ByVal CF_ID As Integer)
        Dim dtDetail As DataTable = Exe_Query_By_Func_Name("GetDetail_Punish_Accu", CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dtDetail
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.00")
    End Sub
    ''' <summary>
    ''' Runs a detail query by name for one CF_ID and PS_ID. It returns Nothing for an empty BuList,
    ''' uses iBu alone for one entry, and otherwise concatenates the rows of every Bu in list order.
    ''' A single SaleReport_Union_CF is reused and re-initialised before each query.
    ''' </summary>
    Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim shbStock As New SaleReport_Union_CF
        If iBuList.Count = 0 Then
            Return Nothing

        ElseIf iBuList.Count = 1 Then
            shbStock.Ini_Data(Bu, Ye, Mo)
            Return shbStock.Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID)
        Else
            Dim dt As DataTable = Nothing
            For i As Integer = 0 To iBuList.Count - 1
                shbStock.Ini_Data(iBuList(i), Ye, Mo)   '均使用账簿初始化


                Dim ndt As DataTable = shbStock.Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID)
                If i = 0 Then
                    dt = ndt
                Else
                    ' Later results are appended into the first result, so the returned object is
                    ' the first query's table, holding every Bu's rows.
                    AppendTable(dt, ndt)
                End If
            Next
            Return dt
        End If
    End Function

    ''' <summary>
    ''' Customer-only overload with the same logic, used for the receivable and cumulative money
    ''' details, which take no PS_ID.
    ''' </summary>
    Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        Dim shbStock As New SaleReport_Union_CF
        If iBuList.Count = 0 Then
            Return Nothing

        ElseIf iBuList.Count = 1 Then
            shbStock.Ini_Data(Bu, Ye, Mo)
            Return shbStock.Exe_Query_By_Func_Name(FuncName, CF_ID)
        Else
            Dim dt As DataTable = Nothing
            For i As Integer = 0 To iBuList.Count - 1
                shbStock.Ini_Data(iBuList(i), Ye, Mo)   '均使用账簿初始化


                Dim ndt As DataTable = shbStock.Exe_Query_By_Func_Name(FuncName, CF_ID)
                If i = 0 Then
                    dt = ndt
                Else
                    AppendTable(dt, ndt)
                End If
            Next
            Return dt
        End If
    End Function

    ''' <summary>
    ''' Checks each report cell that has a detail source against the sum of its detail rows, and
    ''' marks differences with the DetailNotMatch style. A selection of more than one cell limits
    ''' the check to the selected rows. A single-cell selection leaves R1 and R2 at 0, so the whole
    ''' data area is checked.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim R1 As Integer
        Dim R2 As Integer
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            R1 = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            R2 = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If

        If R1 = 0 And R2 = 0 Then
            R1 = fgMR.Rows.Fixed
            R2 = fgMR.Rows.Count - 1
        End If
        ' The bounds are clamped to the data rows, so selected header rows are skipped. Example:
        ' with 3 fixed rows and rows 1 to 5 selected, rows 3 to 5 are checked.
        For i As Integer = Math.Max(R1, fgMR.Rows.Fixed) To Math.Min(R2, fgMR.Rows.Count - 1)
            If CheckDetailStop = True Then Exit For

            ' The label counts data rows from 1: with 3 fixed rows, grid row 3 shows 第1行.
            lbl.Text = "第" & CStr(i - fgMR.Rows.Fixed + 1) & "行"
            ' DoEvents keeps the form responsive and lets a click that calls
            ' CheckReportWithDetailSum_Stop run between rows.
            System.Windows.Forms.Application.DoEvents()


            ' Each call pairs a report column with a column of the same query that fgMR_EnterCell
            ' shows for that cell, so the pairs must stay in step with that dispatch.
            CheckSum(i, "上月结余", "GetDetail_InvLm", "剩余数量")


            CheckSum(i, "配套入库", "GetDetail_GoodIn", "数量")
            CheckSum(i, "不合格入库", "GetDetail_NotGoodIn", "数量")

            CheckSum(i, "配套出库", "GetDetail_GoodOut", "数量")
            CheckSum(i, "备品出库", "GetDetail_BackOut", "数量")
            CheckSum(i, "零售出库", "GetDetail_RetailOut", "数量")
            CheckSum(i, "0公里", "GetDetail_NGOut", "数量")
            CheckSum(i, "三包", "GetDetail_WarrantIn", "数量")
            CheckSum(i, "其它", "GetDetail_OtherOut", "数量")
            CheckSum(i, "本月结余", "GetDetail_Inv_M", "剩余数量")
            CheckSum(i, "合格结余", "GetDetail_Inv_Good", "剩余数量")
            CheckSum(i, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
            CheckSum(i, "在途", "GetDetail_Inv_Onway", "在途数量")

            ' The 汇总 columns have no query of their own and are checked against the sum of a
            ' row-level column over the same customer's rows in the report.
            CheckSum_ByMySelf(i, "库存金额汇总", "库存金额(75%)")
            CheckSum(i, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            Call CheckSum(i, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")

            Call CheckSum(i, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            Call CheckSum(i, "金额", "GetDetail_InvoicedQty", "含税金额")

            CheckSum(i, "本月退件", "GetDetail_NotGoodIn", "数量")
            CheckSum(i, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")


            CheckSum_ByMySelf(i, "结余金额汇总", "结余金额")



            ' The customer-level columns are compared with customer-only queries, so every row of
            ' a customer runs the same query again.
            CheckSum_CF(i, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
            CheckSum_CF(i, "本月票额", "GetDetail_Invoiced", "金额")
            CheckSum_CF(i, "转账", "GetDetail_Cash", "金额")
            CheckSum_CF(i, "承兑", "GetDetail_Acceptance", "金额")
            CheckSum_CF(i, "三包罚款", "GetDetail_Warrant_Money", "金额")

            CheckSum_CF(i, "应收款本月结余", "GetDetail_NotPay", "未支付金额")

            CheckSum(i, "累计入库", "GetDetail_SetIn_Accu", "数量")
            CheckSum(i, "累计出库", "GetDetail_SetOut_Accu", "数量")

            CheckSum_ByMySelf(i, "本月出库金额汇总", "本月出库金额")

            CheckSum_CF(i, "累计出库金额", "GetDetail_SetOut_Value_Accu", "金额")
            CheckSum(i, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            CheckSum_CF(i, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
            CheckSum_CF(i, "累计回款", "GetDetail_Pay_Accu", "金额")
            CheckSum_CF(i, "累计三包", "GetDetail_Punish_Accu", "金额")

            System.Windows.Forms.Application.DoEvents()
        Next
        lbl.Text = ""
    End Sub

    ''' <summary>
    ''' Compares one row-level report cell with the sum of DetailCol in its detail query. An empty
    ''' or zero cell with no detail rows counts as a match; otherwise a difference of 1 or more
    ''' marks the cell. Example: report 100.4 against detail 100 passes, while report 102 against
    ''' detail 100 is marked.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim PS_ID As Integer = fgMR.Item(Ri, "PS_ID")

        Dim Ci As Integer
        Dim dtDetail As DataTable
        Dim j As Boolean = False

        Ci = fgMR.Cols(ColName).Index
        dtDetail = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, PS_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dtDetail Is Nothing = True OrElse dtDetail.Rows.Count = 0) Then
            j = True
            Return
        End If

        Dim reportSum As Decimal = Isnull(fgMR.Item(Ri, Ci), 0)
        ' DetailCol goes into the Compute expression without brackets, unlike in
        ' CheckSum_ByMySelf, so it must be a name the expression parser accepts as it stands.
        Dim detailSum As Decimal = Isnull(dtDetail.Compute("Sum(" & DetailCol & ")", ""), 0)

        If Math.Abs(reportSum - detailSum) >= 1 Then
            j = False
        Else
            j = True
            Return


        End If
        ' Only a mismatch changes the cell style; a matching cell keeps whatever style it already
        ' has, including a mark from an earlier run.
        If Not j Then
            Call SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub
    ''' <summary>
    ''' Same comparison as CheckSum, but for customer-level columns, with the detail queried by
    ''' CF_ID only.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim Ci As Integer
        Dim dtDetail As DataTable
        Dim j As Boolean = False

        Ci = fgMR.Cols(ColName).Index
        dtDetail = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)

        If (IsDBNull(fgMR.Item(Ri, Ci)) OrElse fgMR.Item(Ri, Ci) = 0) And (dtDetail Is Nothing = True OrElse dtDetail.Rows.Count = 0) Then
            j = True
            Return
        End If


        Dim reportSum As Decimal = Isnull(fgMR.Item(Ri, Ci), 0)
        Dim detailSum As Decimal = Isnull(dtDetail.Compute("Sum(" & DetailCol & ")", ""), 0)

        If Math.Abs(reportSum - detailSum) >= 1 Then
            j = False
        Else
            j = True
            Return


        End If

        If Not j Then
            Call SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub


    ''' <summary>
    ''' Compares a customer-level total with the sum of a row-level column over every row of the
    ''' grid's DataSource that shares this row's CF_ID, with no database query. The DataSource must
    ''' be a DataTable. Example: customer rows with 库存金额(75%) 30 and 45 expect 库存金额汇总 75.
    ''' </summary>
    Private Sub CheckSum_ByMySelf(ByVal Ri As Integer, ByVal ColName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim Ci As Integer
        Dim dtDetail As DataTable
        Dim j As Boolean = False

        Ci = fgMR.Cols(ColName).Index
        dtDetail = fgMR.DataSource


        Dim reportSum As Decimal = Isnull(fgMR.Item(Ri, Ci), 0)
        ' Brackets let names with parentheses or percent signs, such as 库存金额(75%), be used in the
        ' Compute expression.
        Dim detailSum As Decimal = Isnull(dtDetail.Compute("Sum([" & DetailCol & "])", "CF_ID=" & CF_ID), 0)

        If Math.Abs(reportSum - detailSum) >= 1 Then
            j = False
        Else
            j = True
            Return
        End If

        If Not j Then
            Call SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub


    ''' <summary>
    ''' Only requests a stop; the running check sees it at the start of its next row.
    ''' </summary>
    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True

    End Sub

    ''' <summary>
    ''' A style named DetailNotMatch must already exist in fgMR.Styles for this lookup to succeed.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles.Item("DetailNotMatch"))
    End Sub

    ''' <summary>
    ''' Excess-stock report with the same dispatch as Real_Time_Stat_Sale: one entry, several
    ''' entries merged, or Nothing when BuList is Nothing or empty.
    ''' </summary>
    Function Real_Time_Stat_Inv_Too_Much() As DataTable
        Dim LMYe As Integer = GetLM_Ye(New Date(Ye, Mo, 1))    '上个月年 , 用于给 上月结余 取数
        Dim LMMo As Integer = GetLM_Mo(New Date(Ye, Mo, 1))    '上个月月


        If iBuList Is Nothing Then Return Nothing
        If iBuList.Count = 1 Then
            Return One_Ac_Book_Stat_Inv_Too_Much()

        ElseIf iBuList.Count > 1 Then
            Return More_Ac_Book_Stat_Inv_Too_Much()

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Only the report grid is handed to the delegate; this path sets no detail grid or status
    ''' label on it.
    ''' </summary>
    Private Function One_Ac_Book_Stat_Inv_Too_Much() As DataTable
        Dim shb As New SaleReport_Union_CF
        shb.Ini_Data(iBu, Ye, Mo)
        shb.fgReport = Me.fgReport
        Return shb.Real_Time_Stat_Inv_Too_Much(Ye, Mo)
    End Function

    ''' <summary>
    ''' Merges the per-Bu excess-stock tables into the first one. No customer-level column is summed
    ''' here. Rows that match no customer are appended, rows with a new PS_ID are inserted beside
    ''' their customer, and rows matching both keys have their stock and outgoing quantities added
    ''' and their penalty figures recomputed from the new totals.
    ''' </summary>
    Private Function More_Ac_Book_Stat_Inv_Too_Much() As DataTable
        Dim shbList As New List(Of SaleReport_Union_CF)
        Dim dtResultList As New List(Of DataTable)
        Dim dtResult As DataTable
        Dim CF_ID_Exist_List As List(Of Integer)
        For i As Integer = 0 To iBuList.Count - 1
            Dim shb As New SaleReport_Union_CF
            shb.Ini_Data(iBuList(i), Ye, Mo)
            shb.fgReport = Me.fgReport
            Dim dt As DataTable = shb.Real_Time_Stat_Inv_Too_Much(Ye, Mo)
            dtResultList.Add(dt)
        Next

        '现开始根据CF_ID累加数据,支持不同账簿下的相同的客户累加
        dtResult = dtResultList.Item(0)
        For n As Integer = 1 To dtResultList.Count - 1
            Dim dt As DataTable = dtResultList.Item(n)  '待累加的数据列表
            CF_ID_Exist_List = New List(Of Integer)  '这是已经累加过的客户id,再找到需要累计的客户不能再次累加以保证正确.
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim r As DataRow = dt.Rows(i) '待累加的一行数据
                Dim CF_ID As Integer = r.Item("CF_ID")

                Dim PS_ID As Integer = r.Item("PS_ID")

                '先看 待累加 行即r是否要断开CF. 因为我们需要在 dtResult 找到需要累加的行
                '1. 先用CF_ID和PS_ID来确定
                Dim rdest As DataRow = Find_In_Table_First_Row(dtResult, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID})
                If rdest Is Nothing = True Then
                    '说明dtResult不能匹配 目前正在处理的这一行(与CF_ID,PS_ID数据相同的行)
                    Dim rdest拼CF_ID As DataRow = Find_In_Table_First_Row(dtResult, "CF_ID", New Object() {CF_ID})
                    If rdest拼CF_ID Is Nothing = True Then
                        '说明连客户信息也不一致,后续再无与本行 信息完整匹配的行;
                        '直接插入到最后一个客户的最后一行,
                        AppendRow(dtResult, r)

                    Else
                        '匹配上不包括PS_ID的客户信息,所以需要插入

                        InsertRow(dtResult, r)

                        If CF_ID_Exist_List.Contains(CF_ID) = False Then '不存在,新建行
                            '先知道有几条满足累加条件
                            Dim rss交结账累加() As DataRow = dtResult.Select("CF_ID=" & CStr(CF_ID))
                            Dim r满足累加条件 As DataRow
                            r满足累加条件 = dtResult.NewRow
                            Call CopyRow(rdest拼CF_ID, r满足累加条件)
                            '注意这个累加行不在dtResult中,只在CF_ID_Exist_List中添加累加过的客户,给断开的客户累加数.


                            CF_ID_Exist_List.Add(CF_ID) '已经合并过的 客户ID存放在这里


                        End If

                    End If

                Else
                    '匹配上CF_ID和PS_ID,累加汇总数.
                    Dim r满足累加条件 As DataRow
                    r满足累加条件 = dtResult.NewRow
                    Call CopyRow(rdest, r满足累加条件)


                    ' Only 本月结余 and 本月出库 are summed; 单价含税 and 天数 are taken from the merged table's
                    ' row.
                    rdest.Item("本月结余") = PlusNullable(rdest.Item("本月结余"), r.Item("本月结余"))
                    rdest.Item("本月出库") = PlusNullable(rdest.Item("本月出库"), r.Item("本月出库"))
                    ' The excess rate is fixed at 0.01 for merged rows, replacing whatever rate
                    ' the source tables held.
                    rdest.Item("超出率") = 0.01
                    Dim 本月金额 As Decimal = Isnull(rdest.Item("单价含税"), 0)
                    Dim 本月结余 As Decimal = Isnull(rdest.Item("本月结余"), 0)
                    ' The daily load is the month's outgoing quantity divided by 26, stored in an
                    ' Integer and so rounded to the nearest whole number, with ties to even.
                    ' Example: 530 / 26 = 20.38 gives 20.
                    Dim 本月日装车量 As Integer = CDec(Isnull(rdest.Item("本月出库"), 0)) / 26

                    Dim 天数 As Integer = rdest.Item("天数")
                    rdest.Item("日装车量") = 本月日装车量
                    ' Required stock is 天数 times the daily load, and stock above it is the excess.
                    ' Example: 天数 15 and a daily load of 20 require 300; 本月结余 350 leaves 50 over,
                    ' worth 600 at 单价含税 12, for a penalty of 600 × 0.01 = 6.
                    rdest.Item("公司要求库存") = 天数 * 本月日装车量
                    If 本月结余 > (天数 * 本月日装车量) Then
                        '如果实际 本月结余 大于 天数 * 本月日装车量 则需要上交罚款
                        Dim 库存超出数量 As Integer = (本月结余 - (天数 * 本月日装车量))
                        rdest.Item("库存超出数量") = 库存超出数量
                        rdest.Item("库存超出金额") = 库存超出数量 * 本月金额
                        rdest.Item("库存超出罚款额") = 库存超出数量 * 本月金额 * rdest.Item("超出率")
                    Else
                        ' At or below the required stock, all three excess fields are zeroed, so
                        ' values carried over from the first table are replaced.
                        rdest.Item("库存超出数量") = 0
                        rdest.Item("库存超出金额") = 0
                        rdest.Item("库存超出罚款额") = 0
                    End If

                End If
            Next
        Next
        ' Returns the first table object, which now holds the merged rows.
        Return dtResult
    End Function

End Class
