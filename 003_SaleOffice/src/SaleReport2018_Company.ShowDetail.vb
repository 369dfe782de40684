' Drives drill-down detail grids for a report form. Entering a cell in fgCF refreshes a per-CF_ID
' total and moves fgPro to the same column. Entering a cell in fgPro or fgSinglePro takes the
' column name, CF_ID and PS_ID. It looks up a query function for that column in
' DicColName_GetDetail or DicColName_GetDetail_CF, binds the result to a detail grid and formats
' it. The same cell entry loads the column's stored description into _txtColDes, which is written
' back on LostFocus after an edit. Two query builders return lot balances and in-transit delivery
' quantities; they read the form's Ye and Mo fields, which the single-product handler sets before
' querying.
Imports ERP
Imports C1.Win.C1FlexGrid
Imports DataControl.DC
Imports C1_Common
Imports System.Collections.Generic

Partial Public Class SaleReport2018_Company

    ' Public WithEvents fgDetail As C1.Win.C1FlexGrid.C1FlexGrid  ' repeat; declared in SaleReport2018_Company.vb (properties)
    ' Public WithEvents fgDetail_Single As C1.Win.C1FlexGrid.C1FlexGrid
    ' Public WithEvents PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel

    Public Sub CFSubTotal(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid)
        ' Earlier subtotals are cleared first, so calling this again does not stack total rows.
        ' With -1 for level and group column, the next Subtotal call adds one grand-total row
        ' below the data, captioned 合计 in the 客户图号 column, which also becomes the tree column.
        f.Subtotal(AggregateEnum.Clear)
        If f.Cols.Contains("客户图号") Then
            Dim i_cp = f.Cols("客户图号").Index
            f.Tree.Column = i_cp
            f.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
            f.Subtotal(AggregateEnum.None, -1, -1, i_cp, "合计")
        End If
        If f.Cols.Contains("上月结余") Then
            Dim i_up_Mo = f.Cols("上月结余").Index
            ' Every column from 上月结余 to the last one is summed in the total row except the two
            ' unit-price columns; columns placed before 上月结余 are never summed.
            For xc = i_up_Mo To f.Cols.Count - 1
                If f.Cols(xc).Name <> "不含税单价" And f.Cols(xc).Name <> "含税单价" Then
                    f.Subtotal(AggregateEnum.Sum, -1, -1, xc)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mirrors Set_Fg_Handle; the fgPro handler sits under the fgCF null check, so fgPro is
    ''' expected to exist whenever fgCF does.
    ''' </summary>
    Sub Remove_Fg_Handle()
        If fgCF IsNot Nothing Then
            RemoveHandler fgCF.EnterCell, AddressOf fgMR_EnterCell
            RemoveHandler fgPro.EnterCell, AddressOf fgMR_EnterCell_ByCF 'fgPro
        End If

        If fgSinglePro IsNot Nothing Then
            RemoveHandler fgSinglePro.EnterCell, AddressOf fgSingProduct_EnterCell
        End If
    End Sub
    ''' <summary>
    ''' Attaches the handlers Remove_Fg_Handle detaches; calling it twice without a removal in
    ''' between subscribes each handler twice, so one cell entry runs it twice.
    ''' </summary>
    Sub Set_Fg_Handle()
        If fgCF IsNot Nothing Then
            AddHandler fgCF.EnterCell, AddressOf fgMR_EnterCell
            AddHandler fgPro.EnterCell, AddressOf fgMR_EnterCell_ByCF
        End If

        If fgSinglePro IsNot Nothing Then
            AddHandler fgSinglePro.EnterCell, AddressOf fgSingProduct_EnterCell
        End If
    End Sub

    Private Sub fgMR_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not TypeOf (sender) Is C1.Win.C1FlexGrid.C1FlexGrid Then Exit Sub
        ' A CF_ID of zero or less from fgCF's current row stops the handler before anything
        ' changes.
        Dim CF_ID As Long = CCommon.Get_Current_Row_ID(fgCF, "CF_ID")
        If CF_ID <= 0 Then Exit Sub
        ' The _CF_ID field caches the last CF_ID shown, so ShowPart_fgCFTotal runs only when the
        ' row changes to another CF_ID, not on every column move within a row.
        If _CF_ID <> CF_ID Then
            ShowPart_fgCFTotal(CF_ID)
            _CF_ID = CF_ID
        End If

        Try
            ' Keeps fgPro on the column with the same name as fgCF's current column; column 0 and
            ' names fgPro lacks are ignored, and any exception from the move is swallowed.
            If fgCF.Col > 0 Then
                Dim Col_Name = fgCF.Cols(fgCF.Col).Name
                If fgPro.Cols.Contains(Col_Name) Then
                    fgPro.Col = fgPro.Cols(Col_Name).Index
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
    Private Sub fgMR_EnterCell_ByCF(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgPro.EnterCell
        If TypeOf (sender) Is C1.Win.C1FlexGrid.C1FlexGrid Then
            Dim f As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            ' Rows 0 to 2 are header rows whose texts form the column description below, so only
            ' cells from row 3 and column 1 on trigger a detail query.
            If f.Col <= 0 Or f.Row <= 2 Then Exit Sub
            If f.DataSource Is Nothing Then Exit Sub
            ' Guards against a Row index at or beyond the row count.
            If f.Rows.Count <= f.Row Then Exit Sub

            ' Both IDs must be present and non-zero; otherwise the detail pane keeps its previous
            ' content.
            If Not f.Cols.Contains("CF_ID") Then Exit Sub
            If IsDBNull(f(f.Row, "CF_ID")) Then Exit Sub
            If f(f.Row, "CF_ID") = 0 Then Exit Sub

            If IsDBNull(f(f.Row, "PS_ID")) Then Exit Sub
            If f(f.Row, "PS_ID") = 0 Then Exit Sub

            ' These locals shadow the _CF_ID field, so this handler does not touch the cache used
            ' by fgMR_EnterCell.
            Dim _CF_ID As Integer = CInt(f(f.Row, "CF_ID"))
            Dim _PS_ID = CInt(f(f.Row, "PS_ID"))
            Dim Col_Name = f.Cols(f.Col).Name
            ' Joins the three header cells of the current column with slashes, e.g. A, B and C
            ' give A/B/C, shown in the panel caption.
            Dim Get_Col_Des As String = f(0, f.Col) & "/" & f(1, f.Col) & "/" & f(2, f.Col)
            CommonShowDetail(fgDetail, Col_Name, _CF_ID, _PS_ID)
            PanelDetailDes.Text = "列注释：" & Get_Col_Des

            ' Setting Text raises TextChanged, which sets ColDesChanged to True; resetting it
            ' after loading keeps a merely loaded description from being saved on the next
            ' LostFocus. Tag holds the column name the text belongs to.
            Dim ColDes = t_Sale_Report_Col_Des.Get_Col_Des(Col_Name)
            _txtColDes.Text = ColDes
            _txtColDes.Tag = Col_Name
            ColDesChanged = False
        End If
    End Sub

    Private Sub fgSingProduct_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf (sender) Is C1.Win.C1FlexGrid.C1FlexGrid Then
            Dim f As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            If f.Col <= 0 Or f.Row <= 2 Then Exit Sub
            If f.DataSource Is Nothing Then Exit Sub
            If f.Rows.Count <= f.Row Then Exit Sub

            ' Year and month come from the row; they are stored in Me.Ye and Me.Mo before
            ' CommonShowDetail because GetDetail_InvLm and GetDetail_Inv_Onway read those fields
            ' rather than parameters. CInt throws if either cell is DBNull.
            If Not f.Cols.Contains("年") Or Not f.Cols.Contains("月") Then Exit Sub
            Dim Ye As Integer = CInt(f(f.Row, "年"))
            Dim Mo As Integer = CInt(f(f.Row, "月"))
            Me.Ye = Ye
            Me.Mo = Mo

            ' For this grid the IDs come from Single_CF_ID and Single_PS_ID, not from the row as
            ' with fgPro.
            Dim _CF_ID As Integer = Single_CF_ID
            Dim _PS_ID = Single_PS_ID
            Dim Col_Name = f.Cols(f.Col).Name
            Dim Col_Des As String = f(0, f.Col) & "/" & f(1, f.Col) & "/" & f(2, f.Col)
            CommonShowDetail(fgDetail_Single, Col_Name, _CF_ID, _PS_ID)
            ' Without PanelDetailDes the handler stops after filling the grid, so the description
            ' box keeps the previous column's text and Tag.
            If PanelDetailDes Is Nothing Then Exit Sub
            PanelDetailDes.Text = "列注释：" & Col_Des

            Dim ColDes = t_Sale_Report_Col_Des.Get_Col_Des(Col_Name)
            _txtColDes.Text = ColDes
            _txtColDes.Tag = Col_Name
            ColDesChanged = False
        End If
    End Sub

    Private Sub _txtColDes_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtColDes.LostFocus
        ' Saves only after an edit since the last load; an empty column name or empty text is not
        ' written, so a description cannot be cleared through this box.
        If ColDesChanged = False Then Exit Sub
        Dim txtName As String = CStr(_txtColDes.Tag)
        Dim txtValue As String = _txtColDes.Text
        If txtName <> "" And txtValue <> "" Then
            t_Sale_Report_Col_Des.Update_Col_Des(txtName, txtValue)
        End If
    End Sub

    Private Sub _txtColDes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtColDes.TextChanged
        ColDesChanged = True
    End Sub

    ''' <summary>
    ''' Fills grid f with the detail for column ColName and one CF_ID/PS_ID pair, then formats it;
    ''' shared by both detail handlers.
    ''' </summary>
    Public Sub CommonShowDetail(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid, ByVal ColName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.Facility)
        Dim FuncName As String
        Dim Get_CommonTable As DataTable = Nothing
        ' DicColName_GetDetail is checked first and its function gets CF_ID, PS_ID and SC;
        ' DicColName_GetDetail_CF functions get only CF_ID and SC. A column in neither map leaves
        ' the table Nothing, so the grid is emptied instead of showing the previous detail.
        If DicColName_GetDetail.ContainsKey(ColName) Then
            FuncName = DicColName_GetDetail(ColName)
            Get_CommonTable = Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID, SC)

        ElseIf DicColName_GetDetail_CF.ContainsKey(ColName) Then
            FuncName = DicColName_GetDetail_CF(ColName)
            Get_CommonTable = Exe_Query_By_Func_Name(FuncName, CF_ID, SC)
        End If
        ' Unbinding and clearing merged ranges before binding drops merges that belonged to the
        ' previous table's layout.
        f.DataSource = Nothing
        f.MergedRanges.Clear()
        f.DataSource = Get_CommonTable
        FormatDetailCommon(f)
    End Sub

    Public Sub FormatDetailCommon(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid)
        ' The ##0.## pattern shows up to two decimals with group separators, e.g. 1234567.891
        ' shows as 1,234,567.89.
        CCommon.cfg_Format_Columns(f, "金额,未支付金额,含税金额", "###,###,###,###,###,##0.##")
        CCommon.cfg_Format_Columns(f, "数量", "###,###,###,###,###,##0.##")
        CCommon.cfg_Format_Columns(f, "发货数,在途数,原批次数量,剩余数量,原数量,未开票数,本月开票数,开票数量,已开票数,入库数,在途数量", "###,###,###,###,###,##0.##")
        ' Custom merging means only ranges added by MergeCol apply; they are cleared first because
        ' the grid is reused for different tables.
        f.AllowMerging = AllowMergingEnum.Custom
        f.MergedRanges.Clear()
        CCommon.MergeCol(f, 1, "帐本,事业部,客户,生产基地,结算公司,科目,帐")
        ' 生产基地 is hidden only when empty, while the ID columns are hidden outright.
        CCommon.cfg_Hide_Columns_Empty(f, "生产基地")
        CCommon.cfg_Hide_Columns(f, "SV_ID,Delivery_ID,CII_ID", False)
        CCommon.SetSuggestMergeRowWidth(f, f.Styles.Normal, "帐本,事业部,客户,生产基地,结算公司,科目,帐")

        ' Totals for the listed quantity and amount columns go below the data, as in CFSubTotal.
        f.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        CCommon.Basic_SubTotalSum(f, "数量,金额,剩余数量,原数量,已开票数,未开票数,本月开票数,开票数量,未支付金额,含税金额", True)
    End Sub

#Region "发出库在途"
    ''' <summary>
    ''' Returns, across the CF_ID's account books, lots with a non-zero balance before the date from
    ''' Get_SD, then appends in-transit deliveries as extra rows. It returns Nothing when there are
    ''' no books, which CommonShowDetail binds as an empty grid.
    ''' </summary>
    Function GetDetail_InvLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.Facility) As DataTable

        Dim d As Date = Get_SD()
        Dim listACB = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
        If listACB Is Nothing OrElse listACB.Count = 0 Then Return Nothing
        Dim SQL As String = ""
        Dim SQL1 As String = ""
        For i = 0 To listACB.Count - 1
            Dim acb = listACB(i)
            ' A lot's balance is Sum(Ac_IO*Ac_Quantity) over rows with Status_ID 101, 102, 106 or
            ' 107 dated before d for this PS_ID. For example, +100 and -40 give 剩余数量 60, while +50
            ' and -50 cancel and the Having clause drops the lot. Each book adds its own name in
            ' 帐本.
            SQL1 = "Select '" & DataControl.DC.Y(acb.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态,L.LotDescription As 描述 from " & _
                            " (Select LotID, " & _
                            " Sum(Ac_IO*Ac_Quantity) As Qty From [" & acb.Ac_Table & "] " & _
                            " Where (Status_ID=101" & _
                            " Or Status_ID=106" & _
                            " Or Status_ID=107" & _
                            " Or Status_ID=102) " & _
                            " And Ac_Date< '" & d & "' And PS_ID= " & PS_ID & _
                            " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                            " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                            " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " & _
                            " Where L.Des_ID=" & CF_ID
            ' For Customer, only rows matching ZenleVo_CP are kept. For ZenlevoFacility, those rows
            ' are excluded. For Facility, no filter applies.
            If SC = t_Sale_Report.SettleScope.Customer Then
                SQL1 &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")" & vbCrLf
            End If
            If SC = t_Sale_Report.SettleScope.ZenlevoFacility Then
                SQL1 &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")" & vbCrLf
            End If
            ' The first book's query starts the text and later ones are joined with Union, which
            ' also drops identical rows across books.
            If i = 0 Then
                SQL = SQL1
            Else
                SQL &= " Union " & vbCrLf & SQL1
            End If
        Next
        If SQL = "" Then Return Nothing

        Dim table = DataControl.DC.GetTable(SQL, True)
        ' Transit rows use the year and month returned by GetLM_Ye and GetLM_Mo for the first day
        ' of Me.Ye/Me.Mo, so Me.Mo must hold 1 to 12 before this runs.
        Dim Ye = DataControl.DC.GetLM_Ye(New Date(Me.Ye, Me.Mo, 1))
        Dim Mo = DataControl.DC.GetLM_Mo(New Date(Me.Ye, Me.Mo, 1))
        Dim tb_OnWay_Out_Now = DataControl.DC.GetTable(Me.SQL_Detail_OnWay_Detail_V3(Ye, Mo, CF_ID, PS_ID, SC), True)
        Dim cf As New t_Customer_Facility(CF_ID)
        ' Each in-transit delivery becomes a row with 帐本 set to 发货在途: ship date into 入库日期, shipped
        ' quantity into 原批次数量, in-transit quantity into 剩余数量 and tracking number into 描述. The
        ' query result must carry 事业部 and 客户 columns, or these assignments throw. The empty
        ' fallback query adds no rows.
        For i = 0 To tb_OnWay_Out_Now.Rows.Count - 1
            Dim r As DataRow = tb_OnWay_Out_Now.Rows(i)
            Dim r_new As DataRow = table.NewRow
            r_new("帐本") = "发货在途"
            r_new("事业部") = iBu.CC.f_CC_Name
            r_new("客户") = cf.f_CF_Chinese_Name
            r_new("入库日期") = r("发货日期")
            r_new("原批次数量") = r("发货数")
            r_new("剩余数量") = r("在途数量")
            r_new("状态") = "在途"
            r_new("描述") = r("跟踪号")
            table.Rows.Add(r_new)
        Next

        Return table
    End Function

    ''' <summary>
    ''' Builds, without running it, one SQL batch listing deliveries still in transit as at d.
    ''' Because it creates temp tables and then selects from them, it must be sent as a single
    ''' command. When the CF_ID has no books, it returns a query with no rows.
    ''' </summary>
    Function SQL_Detail_OnWay_Detail_V3(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.Facility) As String

        ' d is the first day of the month after Y/M; M=12 gives January of Y+1.
        Dim d As DateTime = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))

        '在途数 
        '1. 发货-收货 
        '2. 收货后回退 
        '发出本月库存数 本月发出在途表
        Dim _Acb = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
        If _Acb Is Nothing OrElse _Acb.Count = 0 Then Return "Select Top 0 Bu_ID From Bu"

        ' Candidate deliveries come from three sets joined by Union. The first is open (Done 0)
        ' deliveries of this CF_ID with Ac_Title_ID 657 or 658. The second is deliveries with
        ' title 801 entries for this PS_ID dated on or after d. The third is deliveries dated on
        ' or after d. The later-dated ones let the final select roll quantities back to d.
        Dim s_CF_PS_Delivery As String = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID From Account_Delivery As AD " & _
                                         " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                         " Where ADS.CF_ID=" & CF_ID & _
                                         " And Isnull(AD.Done,0)=0 " & _
                                         " And ADS.Ac_Title_ID In (657,658) " & _
                                         " And AD.Bu_ID=" & iBu.ID

        Dim s_Rui_CF_PS_Delivery As String = ""
        Dim s_Rui_CF_PS_Delivery_1 As String = ""
        For x = 0 To _Acb.Count - 1
            Dim _ac_table = _Acb(x).Ac_Table
            s_Rui_CF_PS_Delivery_1 = "Select Distinct Ac.Delivery_ID,ADS.Ac_Book_ID From " & _ac_table & " As AC " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AC.Delivery_ID=ADS.Delivery_ID " & _
                                    " Where Ac.Ac_Entity=" & CF_ID & _
                                    " And Ac.PS_ID=" & PS_ID & _
                                    " And Ac.Ac_Title_ID=801" & _
                                    " And Isnull(Ac.Delivery_ID,0) > 0" & _
                                    " And AC.Ac_Date>='" & d & "' "
            If x = 0 Then
                s_Rui_CF_PS_Delivery = s_Rui_CF_PS_Delivery_1
            Else
                s_Rui_CF_PS_Delivery &= " Union  " & s_Rui_CF_PS_Delivery_1
            End If
        Next
        Dim s_Delivery_new = "Select Distinct AD.Delivery_ID,ADS.Ac_Book_ID From Account_Delivery As AD " & _
                             " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                             " Where ADS.CF_ID=" & CF_ID & _
                             " And AD.Delivery_Date>='" & d & "'" & _
                             " And ADS.Ac_Title_ID In (657,658) " & _
                             " And AD.Bu_ID=" & iBu.ID
        Dim s_Delivery_Rui As String = s_CF_PS_Delivery & " Union " & vbCrLf & _
                                        s_Rui_CF_PS_Delivery & " Union " & vbCrLf & _
                                        s_Delivery_new
        ' Runs the candidate union once just to collect distinct Ac_Book_IDs; those books, not the
        ' CF_ID's own books, are scanned for the shipment side.
        Dim li_acb As List(Of Object) = DataControl.DC.Get_Distinct_IDs(DataControl.DC.GetTable(s_Delivery_Rui, True), "Ac_Book_ID")


        ' SELECT INTO creates #CF_PS_Delivery with one row per sheet line (SID); the scope filter
        ' is applied here, so all later steps see only in-scope deliveries.
        Dim Idx_CF_PS_Delivery As String = "Select Dx.Delivery_ID,Isnull(AD.Done,0) As Done, AD.Delivery_Date, ADS.SID, AD.TrackNo Into #CF_PS_Delivery From (" & s_Delivery_Rui & ") As Dx " & _
                                           " Inner Join Account_Delivery As AD On Dx.Delivery_ID=AD.Delivery_ID " & _
                                           " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & _
                                           " Where ADS.CF_ID=" & CF_ID & _
                                           " And ADS.Ac_Title_ID In (657,658) " & _
                                           " And AD.Bu_ID=" & iBu.ID

        If SC = t_Sale_Report.SettleScope.Customer Then
            Idx_CF_PS_Delivery &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
        End If
        If SC = t_Sale_Report.SettleScope.ZenlevoFacility Then
            Idx_CF_PS_Delivery &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
        End If
        Idx_CF_PS_Delivery &= ";" & vbCrLf

        ' #tempShb_Ac holds shipment-side entries matched on both SID and Delivery_ID; it is
        ' dropped and recreated so a rerun in the same session starts empty. With no book IDs it
        ' stays empty and every shipped sum below is null.
        Dim s_Insert_Shb_Ac As String = ""
        s_Insert_Shb_Ac &= " if object_id('tempdb..#tempShb_Ac') is not null "
        s_Insert_Shb_Ac &= " drop table #tempShb_Ac ; "
        s_Insert_Shb_Ac &= " Create Table #tempShb_Ac (Ac_Date datetime, Delivery_ID bigint, SID  bigint, Ac_Quantity decimal(19,2)); "
        If li_acb.Count > 0 Then
            For iShb_Rui_Ac = 0 To li_acb.Count - 1  '生产基地账本
                Dim ac_id = CLng(li_acb(iShb_Rui_Ac))
                Dim Shb_Ac_Table = iBu.Get_Ac_Book_ByID(CInt(ac_id)).Ac_Table
                s_Insert_Shb_Ac &= "Insert Into #tempShb_Ac (Ac_Date,Delivery_ID,SID,Ac_Quantity) " & _
                    " Select Ac_Date,D.Delivery_ID,D.SID,Ac_Quantity From " & Shb_Ac_Table & " As Ac " & _
                    " Inner Join #CF_PS_Delivery AS D On D.SID=Ac.SID And D.Delivery_ID=Ac.Delivery_ID " & _
                    " Where Ac.PS_ID=" & PS_ID & " ; "
            Next
        End If

        ' #tempSo_Ac holds receiving-side entries from each of the CF_ID's books, matched on
        ' Delivery_ID only and filtered to this PS_ID, CF_ID and scope.
        Dim s_Insert_So_Ac As String = ""
        s_Insert_So_Ac &= " if object_id('tempdb..#tempSo_Ac') is not null "
        s_Insert_So_Ac &= " drop table #tempSo_Ac ; "
        s_Insert_So_Ac &= " Create Table #tempSo_Ac (Ac_Date datetime, Delivery_ID bigint, Ac_Quantity decimal(19,2)); "
        Dim s_Ac_Item = ""
        For iSo_Rui_Ac = 0 To _Acb.Count - 1 '供应商账本
            Dim acb = _Acb(iSo_Rui_Ac)
            s_Ac_Item = " Insert Into #tempSo_Ac (Ac_Date,Delivery_ID,Ac_Quantity)" & _
                " Select Ac_Date,AD.Delivery_ID,Ac_Quantity From " & acb.Ac_Table & " As Ac " & _
                " Inner Join (Select Distinct Delivery_ID From #CF_PS_Delivery) As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
                " Where PS_ID=" & PS_ID & " And Ac_Entity=" & CF_ID
            If SC = t_Sale_Report.SettleScope.Customer Then
                s_Ac_Item &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            End If
            If SC = t_Sale_Report.SettleScope.ZenlevoFacility Then
                s_Ac_Item &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            End If
            s_Ac_Item &= ";" & vbCrLf
            s_Insert_So_Ac &= vbCrLf & s_Ac_Item

        Next

        Dim sOut_Qty As String = ""
        Dim sIn_Qty As String = ""

        ' sOut_Qty and sIn_Qty sum shipped and received quantities for open deliveries; s_Qty
        ' keeps those with a non-zero difference as OnWayQty, the outstanding quantity now.
        sOut_Qty = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
                   " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " & _
                   " Where D.Done = 0 " & _
                   " Group By D.Delivery_ID "

        sIn_Qty = "Select D.Delivery_ID, Sum(Ac_Quantity) As In_Qty From #tempSo_Ac As AC " & _
                  " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
                  " Where D.Done = 0 " & _
                  " Group By D.Delivery_ID "

        Dim s_Qty As String = "Select Delivery_Out.Delivery_ID, Delivery_Out.Delivery_Qty,SoIn.In_Qty, Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) As OnWayQty " & _
                              " From (" & sOut_Qty & ") As Delivery_Out " & _
                              " Left Join (" & sIn_Qty & ") As SOIn On Delivery_Out.Delivery_ID=SOIn.Delivery_ID " & _
                              " Where Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) <>0 "

        Dim In_Qty As String = ""
        Dim Out_Qty As String = ""

        ' In_Qty sums shipment-side quantities of deliveries dated on or after d and is joined as
        ' SO; Out_Qty sums receiving-side entries booked on or after d and is joined as AI, so
        ' In_Qty is the shipped side despite its name.
        In_Qty = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
                   " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " & _
                   " Where D.Delivery_Date>='" & d & "' " & _
                   " Group By D.Delivery_ID "

        Out_Qty = "Select Ac.Delivery_ID, Sum(Ac_Quantity) As In_Qty From #tempSo_Ac As AC " & _
                  " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
                  " Where AC.Ac_Date>='" & d & "' " & _
                  " Group By Ac.Delivery_ID "
        Dim s_Ori_Out_Qty = ""
        ' s_Ori_Out_Qty gives each delivery's full shipped quantity (发货数); s_Ori_In_Qty gives what
        ' was received before d (入库数).
        s_Ori_Out_Qty = "Select D.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #CF_PS_Delivery As D " & _
                   " Inner Join #tempShb_Ac As Ac On Ac.SID=D.SID " & _
                   " Group By D.Delivery_ID "
        Dim s_Ori_In_Qty = ""
        s_Ori_In_Qty = "Select D.Delivery_ID, Sum(Ac_Quantity) As InQty From #tempSo_Ac As Ac " & _
                   " Inner Join (Select Distinct Delivery_ID, Done From #CF_PS_Delivery) As D On Ac.Delivery_ID=D.Delivery_ID " & _
                   " Where AC.Ac_Date<'" & d & "' " & _
                   " Group by D.Delivery_ID "

        ' 在途数量 = OnWayQty + receipts after d − shipments dated after d. Example: shipped 100
        ' before d, received 60 with 20 of it after d, gives 40 + 20 − 0 = 60. A delivery dated
        ' after d shipping 50 with nothing received gives 50 + 0 − 50 = 0 and is dropped by the >
        ' 0 filter. Closed deliveries lack OnWayQty, so they count only through receipts after d.
        Dim sTran = Idx_CF_PS_Delivery & vbCrLf & _
                    s_Insert_Shb_Ac & vbCrLf & _
                    s_Insert_So_Ac & vbCrLf & _
                    "Select " & Get_CF_CC(CF_ID) & "Ad.Delivery_ID, Delivery_Date As 发货日期," & _
                    " TrackNo As 跟踪号, Ori_Delivery.Delivery_Qty As 发货数, Ori_In.InQty As 入库数, " & _
                    " Isnull(VNow.OnWayQty,0)+" & _
                    " Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As 在途数量 " & _
                    " From (Select Distinct Delivery_ID, Delivery_Date, TrackNo From #CF_PS_Delivery) As AD " & _
                    " Left Join (" & s_Qty & ") As VNow On VNow.Delivery_ID=AD.Delivery_ID " & _
                    " Left Join (" & Out_Qty & ") As AI On AD.Delivery_ID=AI.Delivery_ID " & _
                    " Left Join (" & In_Qty & ") As SO On AD.Delivery_ID=SO.Delivery_ID " & _
                    "  Left Join (" & s_Ori_Out_Qty & ") As Ori_Delivery On Ori_Delivery.Delivery_ID=AD.Delivery_ID " & _
                    " Left Join (" & s_Ori_In_Qty & ") As Ori_In On Ori_In.Delivery_ID=AD.Delivery_ID " & _
                    " Where Isnull(VNow.OnWayQty,0)+" & _
                    " Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) > 0 " & _
                    " Order By Delivery_Date"

        Return sTran

    End Function

#End Region

    ''' <summary>
    ''' Runs the in-transit query for the month held in Me.Ye/Me.Mo itself, whereas GetDetail_InvLm
    ''' uses the month from GetLM_Ye/GetLM_Mo.
    ''' </summary>
    Public Function GetDetail_Inv_Onway(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.Facility) As DataTable
        Dim SQL = Me.SQL_Detail_OnWay_Detail_V3(Me.Ye, Me.Mo, CF_ID, PS_ID, SC)
        Return DataControl.DC.GetTable(SQL, True)
    End Function

End Class
