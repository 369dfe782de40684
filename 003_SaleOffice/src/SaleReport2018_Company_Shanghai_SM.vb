' Lets a user drill from the product report grid fgPro into the detail rows behind a cell, and
' edit a saved description for each report column. When the user enters a cell, the column name
' picks a named query, which runs by reflection with the row's CF_ID and PS_ID, and the result is
' bound to fgData. CheckReportWithDetailSum walks a row range and hands each report column, with
' its detail query and detail column, to SR_Company.CheckSum; the shared CheckDetailStop flag lets
' CheckReportWithDetailSum_Stop end the walk. Save and Load move dtMR and CurrencyList to and from
' a t_Sale_Report keyed by company, cost centre, unit, year and month.
Imports ERP
Imports C1.Win.C1FlexGrid
Imports DataControl
Imports C1_Common.CCommon
Partial Public Class SaleReport2018_Company_Shanghai

    ' Public WithEvents fgReport As C1.Win.C1FlexGrid.C1FlexGrid  ' repeat; declared in SaleReport2018_Company_Shanghai.vb
    ' Public WithEvents PanelDetailDes As C1.Win.C1SplitContainer.C1SplitterPanel


#Region "列注释"

#End Region
#Region "事件定义"
    ''' <summary>
    ''' Parameterless handler signature; ShowPart_fgCF raises SR_Shown with no arguments once the
    ''' grid is fully formatted.
    ''' </summary>
    Public Delegate Sub SR_ShownEventHandler()

#End Region
    Private Sub fgMR_EnterCell_ByCF(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgPro.EnterCell
        If TypeOf sender Is C1.Win.C1FlexGrid.C1FlexGrid Then
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            ' Rows 0 to 2 are the header rows that are joined into ColNameDes below, so only data
            ' rows from index 3 and columns after the first can open details.
            If fg.Col > 0 And fg.Row > 2 Then
                If fg.DataSource IsNot Nothing Then
                    If fg.Rows.Count > fg.Row Then

                        If fg.Cols.Contains("CF_ID") Then
                            If Not IsDBNull(fg(fg.Row, "CF_ID")) Then
                                ' A zero CF_ID or PS_ID names no part to drill into, so the empty
                                ' branches leave the detail grid and description box unchanged.
                                If fg(fg.Row, "CF_ID") = 0 Then

                                Else
                                    If Not IsDBNull(fg(fg.Row, "PS_ID")) Then
                                        If fg(fg.Row, "PS_ID") = 0 Then

                                        Else
                                            Dim CF_ID As Integer = fg(fg.Row, "CF_ID")
                                            Dim PS_ID As Integer = fg(fg.Row, "PS_ID")

                                            Dim ColName As String = fg.Cols.Item(fg.Col).Name
                                            ' Joins the three header rows into a path, e.g.
                                            ' "A/B/C", for the panel caption.
                                            Dim ColNameDes As String = fg(0, fg.Col) & "/" & fg(1, fg.Col) & "/" & fg(2, fg.Col)
                                            CommonShowDetail(ColName, CF_ID, PS_ID)
                                            Me.PanelDetailDes.Text = "列注释：" & ColNameDes
                                            Dim s As String = t_Sale_Report_Col_Des.Get_Col_Des(ColName)
                                            Me._txtColDes.Text = s
                                            Me._txtColDes.Tag = ColName
                                            ' Assigning _txtColDes.Text above raises TextChanged,
                                            ' which sets the flag; clearing it here keeps a
                                            ' freshly loaded description from being written back
                                            ' on LostFocus.
                                            ColDesChanged = False
                                        End If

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
    ''' Writes the description back under the column name kept in Tag, only after an edit and only
    ''' when both name and text are non-empty, so an emptied box is not stored.
    ''' </summary>
    Private Sub _txtColDes_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtColDes.LostFocus
        If ColDesChanged Then
            Dim ColName As String = CStr(Me._txtColDes.Tag)
            Dim ColDes As String = Me._txtColDes.Text
            If ColName <> "" And ColDes <> "" Then
                t_Sale_Report_Col_Des.Update_Col_Des(ColName, ColDes)
            End If
        End If
    End Sub
    Private Sub _txtColDes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtColDes.TextChanged
        ColDesChanged = True
    End Sub
    ''' <summary>
    ''' The two-key table DicColName_GetDetail is checked first, and its query takes CF_ID and
    ''' PS_ID; the CF-only table is checked only if that fails. If neither has the column, dt stays
    ''' Nothing and fgData is left empty.
    ''' </summary>
    Public Sub CommonShowDetail(ByVal ColName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim FuncName As String
        Dim dt As DataTable = Nothing
        If DicColName_GetDetail.ContainsKey(ColName) Then
            FuncName = DicColName_GetDetail(ColName)
            dt = SR_Company.Exe_Query_By_Func_Name(FuncName, CF_ID, PS_ID, SC)
        ElseIf DicColName_GetDetail_CF.ContainsKey(ColName) Then
            FuncName = DicColName_GetDetail_CF(ColName)
            dt = SR_Company.Exe_Query_By_Func_Name(FuncName, CF_ID, SC)
        End If
        ' The grid is unbound and its merged ranges are cleared before the new table is bound, so
        ' merges from the previous detail do not carry over to rows of different length.
        Me.fgData.DataSource = Nothing
        Me.fgData.MergedRanges.Clear()
        Me.fgData.DataSource = dt
        FormatDetailCommon()
    End Sub
    Public Sub FormatDetailCommon()
        SR_Company.FormatDetailCommon(Me.fgData)
    End Sub
    Public Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim R1 As Integer
        Dim R2 As Integer
        ' Only a selection larger than one cell narrows the range; e.g. rows 7 to 4 gives R1 = 4
        ' and R2 = 7. A single cell leaves both at zero, which selects every data row.
        If fgPro.Selection.r1 <> fgPro.Selection.r2 Or fgPro.Selection.c1 <> fgPro.Selection.c2 Then
            R1 = Math.Min(fgPro.Selection.r1, fgPro.Selection.r2)
            R2 = Math.Max(fgPro.Selection.r1, fgPro.Selection.r2)
        End If
        If R1 = 0 And R2 = 0 Then
            R1 = fgPro.Rows.Fixed
            R2 = fgPro.Rows.Count - 1
        End If
        ' Clamps to data rows, so a selection that takes in header rows starts at the first row
        ' below them.
        R1 = Math.Max(R1, fgPro.Rows.Fixed)
        R2 = Math.Min(R2, fgPro.Rows.Count - 1)
        For n As Integer = R1 To R2
            ' The flag is read once per row, so a stop request takes effect before the next row,
            ' not partway through one.
            If CheckDetailStop Then
                Exit For
            End If
            ' Rows with a null or zero PS_ID, or a zero CF_ID, have no detail to compare and are
            ' skipped.
            If Not IsDBNull(fgPro(n, "PS_ID")) AndAlso fgPro(n, "PS_ID") <> 0 AndAlso fgPro(n, "CF_ID") <> 0 Then
                ' Shows a 1-based data row number: with 3 fixed rows, n = 3 shows row 1.
                lbl.Text = "第" & CStr(n - fgPro.Rows.Fixed + 1) & "行"
                ' DoEvents repaints the label and lets a click on the stop command run
                ' CheckReportWithDetailSum_Stop during the loop.
                System.Windows.Forms.Application.DoEvents()
                CheckSum(n, "上月结余", "GetDetail_InvLm", "剩余数量")
                CheckSum(n, "公司出库", "GetDetail_LocalOut", "数量")
                CheckSum(n, "配套入库", "GetDetail_GoodIn", "数量")
                CheckSum(n, "配套出库", "GetDetail_GoodOut", "数量")
                CheckSum(n, "备品出库", "GetDetail_BackOut", "数量")
                CheckSum(n, "零售出库", "GetDetail_RetailOut", "数量")
                CheckSum(n, "三包罚款", "GetDetail_WarrantIn", "数量")
                CheckSum(n, "其它出库", "GetDetail_OtherOut", "数量")
                CheckSum(n, "本月结余", "GetDetail_Inv_M", "剩余数量")
                CheckSum(n, "合格结余", "GetDetail_Inv_Good", "剩余数量")
                CheckSum(n, "不合格结余", "GetDetail_Inv_NotGood", "剩余数量")
                CheckSum(n, "在途", "GetDetail_Inv_Onway", "在途数量")
                CheckSum(n, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
                CheckSum(n, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")
                CheckSum(n, "结算数量", "GetDetail_InvoicedNormalQty", "开票数量")
                CheckSum(n, "结算金额", "GetDetail_InvoicedNormalQty", "含税金额") '结算的数据都放在 正常里面
                CheckSum(n, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
                CheckSum(n, "累计入库", "GetDetail_LocalOut_Accu", "数量")
                CheckSum(n, "累计出库", "GetDetail_SetOut_Accu", "数量")
                CheckSum(n, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
                System.Windows.Forms.Application.DoEvents()
            End If
        Next
        lbl.Text = ""
    End Sub
    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
        lbl.Text = ""


    End Sub
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgPro.SetCellStyle(Ri, Ci, fgPro.Styles("DetailNotMatch"))

    End Sub
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        SR_Company.CheckSum(Ri, ColName, GetDetailFuncName, DetailCol, SC)
    End Sub
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        SR_Company.CheckSum_CF(Ri, ColName, GetDetailFuncName, DetailCol, SC)
    End Sub

    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        ' FuncName must name a public instance method of this class, matched without regard to
        ' case, that takes CF_ID and PS_ID; any result that is not a DataTable is returned as
        ' Nothing.
        Dim oResult As Object = Me.[GetType]().GetMethod(FuncName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, PS_ID})
        If TypeOf oResult Is DataTable Then
            Return oResult
        Else
            Return Nothing
        End If
    End Function
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        ' Single-argument form used for queries keyed only by CF_ID; it returns a result in the
        ' same way as the two-argument form.
        Dim oResult As Object = Me.[GetType]().GetMethod(FuncName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID})
        If TypeOf oResult Is DataTable Then
            Return oResult
        Else
            Return Nothing
        End If
    End Function

    Public Sub ShowPart_fgCF(ByVal CF_ID As Long)
        ' Builds the row filter "CF_ID=<id>" over the whole report table dtMR, so fgPro shows only
        ' that part's rows.
        Dim dt As DataTable = DC.SelectTable(dtMR, "CF_ID=" & CF_ID, "")
        If fgPro IsNot Nothing Then
            fgPro.DataSource = dt
            SetupColumnHeader(fgPro)
            Merge_Data(fgPro)
            Format_Data(fgPro)
            Format_Data_CF(fgPro)
            Hide_Sum_Cols(fgPro)
            ' The format gives thousands separators, at least one integer digit and up to two
            ' decimals, e.g. 1234.5 shows as "1,234.5".
            cfg_Format_Columns(fgPro, "上月结余,上月结余金额,公司出库,配套入库,客户退件给公司,外库退件给公司,本月入库小计,本月入库金额,其它入库,配套出库,备品出库,提取客户退件,客户提取小计,客户提取金额,零售出库,组装分拆,其它出库,结余客户退件,本月结余,合格结余,不合格结余,在途,库存金额,结算上月结余,结算上月结余金额,结算本月入库,结算数量,结算金额,结算价差金额,销售调整数量,销售调整金额,其它发票金额,结算金额小计,结算本月结余,结余金额,应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计入库,累计入库金额,累计出库,累计出库金额,累计结算数量,累计结算金额,累计回款,累计三包", "###,###,###,###,###,##0.##")
            ' Unit prices keep up to ten decimals so that small per-unit values are not rounded
            ' away.
            cfg_Format_Columns(fgPro, "含税单价,不含税单价", "###,###,###,###,###,##0.##########")
            CFSubTotal(fgPro)
            ' Raised last, so handlers see the grid after binding, formatting and subtotals.
            RaiseEvent SR_Shown()
        End If

    End Sub
    Public Sub MarkObsoletePrice()
        If fgReport.Cols.Contains("含税单价") Then
            Dim dtPrice As DataTable = DC.GetTable(Me.SQL_Get_Price(), True)
            Dim pColIndex As Integer = fgReport.Cols("含税单价").Index
            For n As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
                Dim PS_ID As Integer = fgReport(n, "PS_ID")
                Dim CF_ID As Integer = fgReport(n, "CF_ID")
                ' A null price counts as 0 and is not marked. A row is marked when it shows a
                ' positive price but the current price table gives 0.001 or less for its CF_ID and
                ' PS_ID.
                If DC.Isnull(fgReport(n, pColIndex), 0) > 0 AndAlso CType(Me.Get_PS_Price(dtPrice, CF_ID, PS_ID), Double) <= 0.001 Then
                    fgCF.SetCellStyle(n, pColIndex, "ObsoletePrice")
                End If
            Next
        End If


    End Sub
    Public Sub MarkNotMatchInvoiceNot()


    End Sub

    Public Sub Save()
        Dim oSR As New ERP.t_Sale_Report
        ' Part and report IDs are passed as 0; the report is keyed by the business unit's company,
        ' cost centre and unit IDs plus Ye and Mo, and it carries dtMR and CurrencyList.
        oSR.Fill_New_Report(iBu.Company.ID, 0, iBu.CC_ID, iBu.ID, 0, Ye, Mo, ERP.t_Sale_Report.SaleReportType.Product_Report_Shanghai, dtMR, CurrencyList)
        Dim oOP As DataControl.Op = ERP.t_Sale_Report.Save_New_Report(oSR)
        ' A Nothing result leaves Current_SR unchanged and shows no message.
        If oOP IsNot Nothing Then
            Current_SR = oOP.OP_Result_Object
            MsgBox("报表已经保存", MsgBoxStyle.OkOnly, "销售月报")
        End If
    End Sub
    Friend Sub Load()
        Dim oSR As New ERP.t_Sale_Report
        ' The same key fields as Save, with no data, so Load finds the report that Save wrote for
        ' this unit and month.
        oSR.Fill_New_Report(iBu.Company.ID, 0, iBu.CC_ID, iBu.ID, 0, Ye, Mo, ERP.t_Sale_Report.SaleReportType.Product_Report_Shanghai, Nothing, Nothing)
        If oSR.Load() Then
            dtMR = oSR.dtProduct
            CurrencyList = oSR.CurrencyList
            ' The first currency in the loaded list becomes the displayed one, so the list must
            ' hold at least one entry.
            ShowCurrency = CurrencyList(0)
            ' dtMR and the currency fields are assigned before Load_Sale_Report is called and
            ' before the grids are enabled.
            Load_Sale_Report()
            fgCF.Enabled = True
            fgPro.Enabled = True
            Show_Process("当前加载报表，保存者:" & oSR.f_Editor_Name & "@" & oSR.f_Insert_Time)
            Current_SR = oSR
        End If
    End Sub
End Class
