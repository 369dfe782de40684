' Drives a two-level monthly sales report view. Entering a cell in the summary grid fgCF filters
' dtMR by that row's CF_ID into the product grid fgPro. Entering a product cell loads that
' column's detail rows into fgData and shows an editable column description. Report columns are
' also checked against sums of detail queries, and price and settlement inconsistencies are
' marked. The code shares state through _CF_ID, ColDesChanged, CheckDetailStop, dtMR, Ye/Mo and
' SC, and Load must fill dtMR and CurrencyList before the grids are enabled.
Imports DataControl
Imports ERP
Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic.DateAndTime
Imports C1_Common.CCommon
Imports C1.Win.C1Command
Imports C1.Win.C1Ribbon
Imports C1.Win.C1SplitContainer
Imports CellNotesVB
Partial Public Class SaleReport2018_Company_ZenleVo

#Region "字段"

    ' Public Property Ye As Integer  ' repeat; declared in SaleReport2018_Company_ZenleVo.vb
    ' Public Property Mo As Integer
    ' Public Property CurrencyList As List(Of t_Currency)
    ' Public Property ShowCurrency As t_Currency
    ' Public Property SR_Company As SaleReport2018_Company
    ' Public Property SC As t_Sale_Report.SettleScope
    ' Public WithEvents fgReport As C1FlexGrid  ' repeat; declared in SaleReport2018_Company_ZenleVo.vb (properties)
    ' Public WithEvents PanelDetailDes As C1SplitterPanel

    Public Delegate Sub SR_ShownEventHandler()
#End Region


#Region "加载"

#End Region


#Region "详细数据"


    ''' <summary>
    ''' fgCF is the only one declared WithEvents here; fgPro gets its EnterCell handler through
    ''' Handles and Set_Fg_Handle.
    ''' </summary>
    Private WithEvents fgCF As C1FlexGrid, fgPro As C1FlexGrid
#End Region

#Region "CF整体小计"
    ''' <summary>
    ''' Clears any earlier subtotals first, so calling this after each rebind never stacks total
    ''' rows. With -1 as level and group column, each Subtotal call adds to one grand-total row.
    ''' </summary>
    Sub CFSubTotal(ByVal f As C1FlexGrid)
        f.Subtotal(AggregateEnum.Clear)
        '合计客户图号
        If f.Cols.Contains("客户图号") Then
            Dim idxCTNO As Integer = f.Cols("客户图号").Index
            ' The caption "合计" is placed in the customer drawing-number column, which also becomes
            ' the tree column.
            f.Tree.Column = idxCTNO
            f.SubtotalPosition = SubtotalPositionEnum.BelowData
            f.Subtotal(AggregateEnum.None, -1, -1, idxCTNO, "合计")

        End If

        If f.Cols.Contains("上月结余") Then
            Dim idxOL As Integer = f.Cols("上月结余").Index
            ' Every column from 上月结余 to the last is summed, so all those columns must be numeric.
            ' Unit-price columns are skipped because a sum of prices means nothing.
            For i As Integer = idxOL To f.Cols.Count - 1
                If Not (f.Cols(i).Name = "不含税单价" Or f.Cols(i).Name = "含税单价") Then
                    f.Subtotal(AggregateEnum.Sum, -1, -1, i)
                End If
            Next

        End If

    End Sub
#End Region


#Region "检查两个Grid事件"
    ''' <summary>
    ''' Pair this with Set_Fg_Handle. AddHandler adds a new subscription on each call, so repeated
    ''' Set calls without a Remove make the handlers run more than once.
    ''' </summary>
    Sub Remove_Fg_Handle()
        RemoveHandler fgCF.EnterCell, AddressOf fgMR_EnterCell
        RemoveHandler fgPro.EnterCell, AddressOf fgMR_EnterCell_ByCF
    End Sub

    Sub Set_Fg_Handle()
        AddHandler fgCF.EnterCell, AddressOf fgMR_EnterCell
        AddHandler fgPro.EnterCell, AddressOf fgMR_EnterCell_ByCF
    End Sub

    ''' <summary>
    ''' The current fgCF row's CF_ID is cached in _CF_ID, so fgPro is rebuilt only when the selected
    ''' CF changes. Moving between columns of the same row just moves fgPro to the column with the
    ''' same name.
    ''' </summary>
    Private Sub fgMR_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf (sender) Is C1.Win.C1FlexGrid.C1FlexGrid Then
            Dim cf_newid As Long = Get_Current_Row_ID(fgCF, "CF_ID")
            ' Ids that are not positive are ignored, so the cache and fgPro stay untouched.
            If cf_newid > 0 Then
                If _CF_ID <> cf_newid Then
                    ShowPart_fgCF(cf_newid)
                    _CF_ID = cf_newid
                End If
                ' Column alignment is cosmetic, so any failure here is swallowed and the CF switch
                ' above still stands.
                Try
                    If fgCF.Col > 0 Then
                        Dim colname As String = fgCF.Cols(fgCF.Col).Name
                        If fgPro.Cols.Contains(colname) Then
                            fgPro.Col = fgPro.Cols(colname).Index
                        End If
                    End If
                Catch ex As Exception

                End Try

            End If
        End If

    End Sub

    Private Sub fgMR_EnterCell_ByCF(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgPro.EnterCell
        If TypeOf (sender) Is C1.Win.C1FlexGrid.C1FlexGrid Then
            Dim fg As C1FlexGrid = CType(sender, C1FlexGrid)
            ' Rows 0–2 are the three header rows joined at FullColName, and column 0 is the fixed
            ' column, so clicks there do nothing.
            If fg.Col <= 0 Or fg.Row <= 2 Then Exit Sub
            If Not fg.DataSource Is Nothing Then
                If fg.Rows.Count > fg.Row Then
                    If fg.Cols.Contains("CF_ID") Then
                        ' Only rows with CF_ID and PS_ID both non-null and non-zero load details.
                        ' For example, a total row with a DBNull PS_ID leaves fgData and the
                        ' description as they were.
                        If Not IsDBNull(fg.Item(fg.Row, "CF_ID")) Then
                            If fg.Item(fg.Row, "CF_ID") <> 0 Then
                                If Not IsDBNull(fg.Item(fg.Row, "PS_ID")) Then
                                    If fg.Item(fg.Row, "PS_ID") <> 0 Then
                                        Dim CF_ID As Integer = CInt(fg.Item(fg.Row, "CF_ID"))
                                        Dim PS_ID As Integer = CInt(fg.Item(fg.Row, "PS_ID"))
                                        Dim ColName As String = fg.Cols(fg.Col).Name

                                        Dim FullColName As String = ""

                                        ' The three header levels are joined with "/", for example
                                        ' "A/B/C" for headers A, B and C stacked in that column.
                                        FullColName = fg(0, fg.Col) & "/" & fg(1, fg.Col) & "/" & fg(2, fg.Col)

                                        CommonShowDetail(ColName, CF_ID, PS_ID)

                                        PanelDetailDes.Text = "列注释：" & FullColName

                                        Dim Col_Des As String = t_Sale_Report_Col_Des.Get_Col_Des(ColName)
                                        _txtColDes.Text = Col_Des
                                        _txtColDes.Tag = ColName
                                        ' Assigning Text above raises TextChanged, which sets the
                                        ' flag. Without this reset, merely viewing a column would
                                        ' save its description on LostFocus.
                                        ColDesChanged = False
                                    End If
                                End If
                            End If
                        End If

                    End If


                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' Saves only after an edit, and only when both the column name and the text are non-empty, so
    ''' clearing the box never erases a stored description.
    ''' </summary>
    Private Sub _txtColDes_LostFocus(sender As Object, e As EventArgs) Handles _txtColDes.LostFocus
        If ColDesChanged Then
            ' Tag holds the column name stored when the column was entered.
            Dim ColName As String = _txtColDes.Tag
            Dim cDes As String = _txtColDes.Text
            If ColName <> "" And cDes <> "" Then
                t_Sale_Report_Col_Des.Update_Col_Des(ColName, cDes)
            End If
        End If
    End Sub

    Private Sub _txtColDes_TextChanged(sender As Object, e As EventArgs) Handles _txtColDes.TextChanged
        ColDesChanged = True
    End Sub

#Region "显示列对应的详细"

    ''' <summary>
    ''' The PS-level dictionary is tried first and the CF-level one second, so a column listed in
    ''' both uses the query taking CF_ID and PS_ID. If neither lists it, dtDetail stays Nothing and
    ''' fgData is emptied.
    ''' </summary>
    Sub CommonShowDetail(ByVal ColName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer)


        Dim GetDetailFuncName As String
        Dim dtDetail As DataTable = Nothing

        If DicColName_GetDetail.ContainsKey(ColName) Then
            GetDetailFuncName = DicColName_GetDetail(ColName)
            dtDetail = SR_Company.Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, PS_ID, SC)

        ElseIf DicColName_GetDetail_CF.ContainsKey(ColName) Then
            GetDetailFuncName = DicColName_GetDetail_CF(ColName)
            dtDetail = SR_Company.Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, SC)

        End If

        ' Unbinding and clearing merged ranges before rebinding keeps the previous detail's merges
        ' from applying to the new rows.
        fgData.DataSource = Nothing
        fgData.MergedRanges.Clear()
        fgData.DataSource = dtDetail
        FormatDetailCommon()

    End Sub


    Sub FormatDetailCommon()
        SR_Company.FormatDetailCommon(fgData)
    End Sub

#End Region


#End Region


#Region "比较报表，检查是否匹配"
    ''' <summary>
    ''' With a multi-cell selection, only the selected rows are checked; a single-cell selection
    ''' leaves R1 and R2 at 0, so every data row is checked. For example, with 3 fixed rows, a
    ''' selection from row 7 up to row 3 checks rows 3 to 7. The loop also clamps the range to the
    ''' data rows.
    ''' </summary>
    Sub CheckReportWithDetailSum()

        CheckDetailStop = False

        Dim R1 As Integer, R2 As Integer
        If fgPro.Selection.r1 <> fgPro.Selection.r2 Or fgPro.Selection.c1 <> fgPro.Selection.c2 Then
            R1 = Math.Min(fgPro.Selection.r1, fgPro.Selection.r2)
            R2 = Math.Max(fgPro.Selection.r1, fgPro.Selection.r2)

        End If

        If R1 = 0 And R2 = 0 Then
            R1 = fgPro.Rows.Fixed
            R2 = fgPro.Rows.Count - 1
        End If

        For Ri As Integer = Math.Max(R1, fgPro.Rows.Fixed) To Math.Min(R2, fgPro.Rows.Count - 1)

            ' CheckDetailStop is read only at the start of each row, so a stop takes effect after
            ' the current row's checks finish.
            If CheckDetailStop Then
                Exit For
            End If

            If Not IsDBNull(fgPro.Item(Ri, "PS_ID")) AndAlso fgPro.Item(Ri, "PS_ID") <> 0 AndAlso fgPro.Item(Ri, "CF_ID") <> 0 Then
                ' The label shows a 1-based data row number: the first row after the fixed rows
                ' reads "第1行".
                lbl.Text = "第" & Ri - fgPro.Rows.Fixed + 1 & "行"
                ' DoEvents repaints the label and lets a stop request run
                ' CheckReportWithDetailSum_Stop while the loop is still going.
                Application.DoEvents()

                '前月结余的检查
                CheckSum(Ri, "上月结余", "GetDetail_InvLm", "剩余数量")
                '本月入库的检查
                CheckSum(Ri, "公司出库", "GetDetail_LocalOut", "数量")
                CheckSum(Ri, "配套入库", "GetDetail_GoodIn", "数量")

                '本月出库的检查
                CheckSum(Ri, "配套出库", "GetDetail_GoodOut", "数量")
                CheckSum(Ri, "备品出库", "GetDetail_BackOut", "数量")
                CheckSum(Ri, "零售出库", "GetDetail_RetailOut", "数量")

                CheckSum(Ri, "三包罚款", "GetDetail_WarrantIn", "数量")

                CheckSum(Ri, "其它出库", "GetDetail_OtherOut", "数量")


                '本月结余的检查
                CheckSum(Ri, "本月结余", "GetDetail_Inv_M", "剩余数量")
                CheckSum(Ri, "合格结余", "GetDetail_Inv_Good", "剩余数量")
                CheckSum(Ri, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")

                CheckSum(Ri, "在途", "GetDetail_Inv_Onway", "在途数量")


                '说明：结算部分的销售出库数量，以结算的进行计数
                CheckSum(Ri, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
                CheckSum(Ri, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
                CheckSum(Ri, "结算数量", "GetDetail_InvoicedNormalQty", "开票数量")
                ' The same invoice detail query is summed twice, once on its quantity column and
                ' once on its tax-inclusive amount.
                CheckSum(Ri, "结算金额", "GetDetail_InvoicedNormalQty", "含税金额")
                CheckSum(Ri, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")


                '累计的检查
                CheckSum(Ri, "累计入库", "GetDetail_LocalOut_Accu", "数量")
                CheckSum(Ri, "累计出库", "GetDetail_SetOut_Accu", "数量")
                CheckSum(Ri, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")

                Application.DoEvents()
            End If
        Next
        lbl.Text = ""

    End Sub

    Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
        lbl.Text = ""
    End Sub


    ''' <summary>
    ''' The style named "DetailNotMatch" must already exist in fgPro.Styles.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgPro.SetCellStyle(Ri, Ci, fgPro.Styles("DetailNotMatch"))
    End Sub

    ''' <summary>
    ''' Delegates to SR_Company with the current settle scope SC. The row index refers to the grid
    ''' SR_Company checks.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, _
                                  ByVal ColName As String, _
                                  ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        SR_Company.CheckSum(Ri, ColName, GetDetailFuncName, DetailCol, SC)
    End Sub
    Private Sub CheckSum_CF(ByVal Ri As Integer, _
                                 ByVal ColName As String, _
                                 ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        SR_Company.CheckSum_CF(Ri, ColName, GetDetailFuncName, DetailCol, SC)
    End Sub

    ''' <summary>
    ''' Finds a public instance method whose name matches FuncName ignoring case and invokes it with
    ''' (CF_ID, PS_ID). Any result that is not a DataTable yields Nothing. The name must resolve to
    ''' exactly one such method taking two integers.
    ''' </summary>
    Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim ooFun = Me.GetType.GetMethod(FuncName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public).Invoke(Me, {CF_ID, PS_ID})
        If TypeOf (ooFun) Is DataTable Then
            Return CType(ooFun, DataTable)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Overload for CF-level queries: the target method takes CF_ID only.
    ''' </summary>
    Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        Dim ooFun = Me.GetType.GetMethod(FuncName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public).Invoke(Me, {CF_ID})
        If TypeOf (ooFun) Is DataTable Then
            Return CType(ooFun, DataTable)
        End If
        Return Nothing
    End Function

#End Region

#Region "更新grid"
    ''' <summary>
    ''' Rebinds fgPro to the dtMR rows DC.SelectTable returns for "CF_ID=&lt;id&gt;", then rebuilds
    ''' headers, merging, formats, hidden sum columns and number formats. Subtotals are added last.
    ''' SR_Shown is raised only after all of this and only when fgPro exists.
    ''' </summary>
    Sub ShowPart_fgCF(ByVal CF_ID As Long)

        Dim dtShow As DataTable = DC.SelectTable(dtMR, "CF_ID=" & CF_ID, "")
        If Not fgPro Is Nothing Then
            fgPro.DataSource = dtShow
            SetupColumnHeader(fgPro)

            Merge_Data(fgPro)
            Format_Data(fgPro)
            Format_Data_CF(fgPro)

            Hide_Sum_Cols(fgPro)

            ' Quantities and amounts use group separators and up to two decimals, for example
            ' 1234567.891 shows as "1,234,567.89" and 0 as "0".
            cfg_Format_Columns(fgPro, "上月结余,上月结余金额,公司出库,配套入库,客户退件给公司,外库退件给公司,本月入库小计,本月入库金额,其它入库,配套出库,备品出库,提取客户退件,客户提取小计,客户提取金额,零售出库,组装分拆,其它出库,结余客户退件,本月结余,合格结余,不合格结余,在途,库存金额,结算上月结余,结算上月结余金额,结算本月入库,结算数量,结算金额,结算价差金额,销售调整数量,销售调整金额,其它发票金额,结算金额小计,结算本月结余,结余金额,应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额,累计回款,累计三包", "###,###,###,###,###,##0.##")


            ' Unit prices keep up to ten decimals so small price differences stay visible.
            cfg_Format_Columns(fgPro, "含税单价,不含税单价", "###,###,###,###,###,##0.##########")
            CFSubTotal(fgPro)
            RaiseEvent SR_Shown()
        End If

    End Sub

    ''' <summary>
    ''' Marks report prices that are positive while the price looked up from SQL_Get_Price is at
    ''' most 0.001. Indices come from fgReport but the style is set on fgCF, so the two grids must
    ''' share row and column layout.
    ''' </summary>
    Sub MarkObsoletePrice()
        '标记出没有价格

        If fgReport.Cols.Contains("含税单价") Then
            Dim tPrice As DataTable = DC.GetTable(SQL_Get_Price, True)
            Dim idx As Integer = fgReport.Cols("含税单价").Index
            For i As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
                ' Every data row must hold a CF_ID and a PS_ID that convert to Integer.
                Dim PS_ID As Integer = fgReport.Item(i, "PS_ID")
                Dim CF_ID As Integer = fgReport.Item(i, "CF_ID")
                If DC.Isnull(fgReport.Item(i, idx), 0) > 0 Then


                    If CDbl(Get_PS_Price(tPrice, CF_ID, PS_ID)) <= 0.001 Then

                        fgCF.SetCellStyle(i, idx, "ObsoletePrice")
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' The first check flags 金额 when quantity × price differs from it by more than 1. For example,
    ''' 10 × 12.35 = 123.5 against 125 differs by 1.5 and is marked, while against 124 it is not.
    ''' Rows where any of the three values is zero or missing are skipped.
    ''' </summary>
    Sub MarkNotMatchInvoiceNot()
        If fgReport.Cols.Contains("结算数量") And fgReport.Cols.Contains("含税单价") And fgReport.Cols.Contains("金额") Then

            Dim idxTotal As Integer = fgCF.Cols("金额").Index

            For i As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
                Dim Qty As Object = fgReport.Item(i, "结算数量")
                Dim Price As Object = fgReport.Item(i, "含税单价")
                Dim Total As Object = fgReport.Item(i, "金额")
                ' And evaluates all three comparisons before AndAlso tries the product.
                If CBool(DC.Isnull(Price, 0) > 0 And DC.Isnull(Qty, 0) > 0 And DC.Isnull(Total, 0) > 0) _
                AndAlso Math.Abs(Qty * Price - Total) > 1 Then
                    fgCF.SetCellStyle(i, idxTotal, "CalErr")
                End If
            Next
        End If

        ' The second check applies the settlement balance rule: opening + sales out + refunds −
        ' invoiced = closing, within 1. For example, 100 + 50 + 0 − 120 = 30 against a closing of
        ' 28 is marked, and a note with the formula is attached.
        If fgReport.Cols.Contains("累计结算数量") And fgReport.Cols.Contains("期初未结算数量") And fgReport.Cols.Contains("结算本月结余") And fgReport.Cols.Contains("累计出库") Then

            ' Refund quantities are always read for SettleMonth scope, whatever SC is; rows not
            ' found fall back to 0 through DC.Isnull.
            Dim t As DataTable = DC.GetTable(SR_Company.SQL_Not_Invoiced_Refund_Qty(Ye, Mo, t_Sale_Report.SettleScope.SettleMonth), True)

            Dim idxM As Integer = fgReport.Cols("结算本月结余").Index

            For i As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
                Dim PS_ID As Integer = fgReport.Item(i, "PS_ID")
                Dim CF_ID As Integer = fgReport.Item(i, "CF_ID")

                Dim So As Decimal = DC.Isnull(fgReport.Item(i, "期初未结算数量"), 0)
                Dim SetOut As Decimal = DC.Isnull(fgReport.Item(i, "累计出库"), 0)
                Dim Invoiced As Decimal = DC.Isnull(fgReport.Item(i, "累计结算数量"), 0)

                Dim Eo As Decimal = DC.Isnull(fgReport.Item(i, "结算本月结余"), 0)
                Dim BackOut As Decimal = DC.Isnull(DC.Find_In_Table(t, "CF_ID,PS_ID", {CF_ID, PS_ID}, "Qty"), 0)


                If Math.Abs(So + SetOut + BackOut - Invoiced - Eo) > 1 Then
                    fgCF.SetCellStyle(i, idxM, "CalErr")

                    Dim S As String = "期初数 " & Format(So, "###,###,###,###,###,##0.##") & " + 销售出库 " & DC.FormatDot2(SetOut) & " + 退货 " & Format(BackOut, "###,###,###,###,###,##0.##") & " - 开票 " & DC.FormatDot2(Invoiced) & " = " & DC.FormatDot2(So + SetOut + BackOut - Invoiced) & " <> 结算结余 " & DC.FormatDot2(Eo)

                    ' The formula text travels as cell user data, so the note appears on the
                    ' flagged closing cell.
                    Dim cn As New CellNote(S)
                    fgCF.SetUserData(i, idxM, cn)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Builds a report from the current company and business unit ids, Ye, Mo, dtMR and
    ''' CurrencyList. Current_SR changes only when Save_New_Report returns an Op; if it returns
    ''' Nothing, no message is shown.
    ''' </summary>
    Public Sub Save()

        Dim R As New t_Sale_Report
        R.Fill_New_Report(iBu.Company.ID, 0, iBu.CC_ID, iBu.ID, 0, Ye, Mo, t_Sale_Report.SaleReportType.SaleMonth_ZenleVo, dtMR, CurrencyList)

        Dim saveOp As Op = t_Sale_Report.Save_New_Report(R)
        If (Not saveOp Is Nothing) Then
            Current_SR = saveOp.OP_Result_Object
            MsgBox("报表已经保存", MsgBoxStyle.OkOnly, "销售月报")

        End If
    End Sub


    ''' <summary>
    ''' Loads the stored report for the same keys. Only on success are dtMR, currencies and the
    ''' grids replaced and the grids enabled. ShowCurrency takes the first currency, so the loaded
    ''' CurrencyList must not be empty.
    ''' </summary>
    Friend Sub Load()
        Dim R As New t_Sale_Report
        R.Fill_New_Report(iBu.Company.ID, 0, iBu.CC_ID, iBu.ID, 0, Ye, Mo, t_Sale_Report.SaleReportType.SaleMonth_ZenleVo, Nothing, Nothing)

        If (R.Load) Then
            dtMR = R.dtProduct
            CurrencyList = R.CurrencyList
            ShowCurrency = CurrencyList(0)
            Load_Sale_Report()
            fgCF.Enabled = True
            fgPro.Enabled = True

            Show_Process("当前加载报表，保存者:" & R.f_Editor_Name & "@" & R.f_Insert_Time)
            Current_SR = R
        End If
    End Sub

#End Region


End Class
