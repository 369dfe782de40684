' Checks each data row of the fgMR summary grid against detail queries and marks any cell whose
' value differs from the summed details by 1 or more. It also builds the grid's three-row header,
' formats and merges its cells, and assembles a per-customer SQL union over account books.
' CheckReportWithDetailSum walks the rows and, for each checked column, calls CheckSum,
' CheckSum_CF or CheckSum_ByMySelf. The first two resolve a detail method by its name through
' reflection in Exe_Query_By_Func_Name. The shared CheckDetailStop flag lets
' CheckReportWithDetailSum_Stop end a running check, because the loop yields to the UI through
' Application.DoEvents.
Imports ERP
Imports System.Reflection
Imports DataControl
Imports C1_Common

Partial Public Class SaleReport_Union_CF


    ''' <summary>
    ''' Picks the rows to check. If the selection spans more than one cell, the selected rows are
    ''' used in either drag direction: r1=7 and r2=4 give rows 4 to 7. Otherwise RiS and Rie stay at
    ''' 0 and every data row is checked.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim RiS, Rie As Integer
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            RiS = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            Rie = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If
        If RiS = 0 And Rie = 0 Then
            RiS = fgMR.Rows.Fixed
            Rie = fgMR.Rows.Count - 1
        End If

        ' Clamping keeps the loop off the fixed header rows and inside the grid, even when the
        ' selection covers header rows.
        For Ri As Integer = Math.Max(RiS, fgMR.Rows.Fixed) To Math.Min(Rie, (fgMR.Rows.Count - 1))
            ' Tested once before each row, so a stop request lets the current row's checks finish
            ' and then ends the loop.
            If CheckDetailStop Then
                Exit For
            End If
            ' Shows a 1-based data row number: the first row after the fixed rows reads "第1行".
            tssQueryStatus.Text = "第" & (Ri - fgMR.Rows.Fixed + 1) & "行"
            Application.DoEvents()

            ' CheckSum passes the row's CF_ID and PS_ID to the detail method. CheckSum_CF passes
            ' only CF_ID. CheckSum_ByMySelf needs no query and sums the grid's own data.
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

            CheckSum_ByMySelf(Ri, "库存金额汇总", "库存金额(75%)")

            CheckSum(Ri, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            CheckSum(Ri, "结算本月入库", "GetDetail_GoodOut_BackOut", "数量")

            ' The same detail method is checked twice, first against its quantity column and then,
            ' on the next line, against its amount column.
            CheckSum(Ri, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            CheckSum(Ri, "金额", "GetDetail_InvoicedQty", "含税金额")

            CheckSum(Ri, "本月退件", "GetDetail_NotGoodIn", "数量")

            CheckSum(Ri, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")

            CheckSum_ByMySelf(Ri, "结余金额汇总", "结余金额")

            CheckSum_CF(Ri, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")
            CheckSum_CF(Ri, "本月票额", "GetDetail_Invoiced", "金额")
            CheckSum_CF(Ri, "转账", "GetDetail_Cash", "金额")
            CheckSum_CF(Ri, "承兑", "GetDetail_Acceptance", "金额")
            CheckSum_CF(Ri, "三包罚款", "GetDetail_Warrant_Money", "金额")
            CheckSum_CF(Ri, "应收款本月结余", "GetDetail_NotPay", "未支付金额")

            CheckSum(Ri, "累计入库", "GetDetail_SetIn_Accu", "数量")
            CheckSum(Ri, "累计出库", "GetDetail_SetOut_Accu", "数量")

            CheckSum_ByMySelf(Ri, "本月出库金额汇总", "本月出库金额")

            CheckSum_CF(Ri, "累计出库金额", "GetDetail_SetOut_Value_Accu", "金额")
            CheckSum(Ri, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            CheckSum_CF(Ri, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
            CheckSum_CF(Ri, "累计回款", "GetDetail_Pay_Accu", "金额")
            CheckSum_CF(Ri, "累计三包", "GetDetail_Punish_Accu", "金额")


            Application.DoEvents()
        Next Ri


        ' Cleared whether the loop ran to the end or was stopped.
        tssQueryStatus.Text = ""
    End Sub

    ''' <summary>
    ''' Can take effect mid-check only because the checking loop calls Application.DoEvents, which
    ''' lets a UI event run this method.
    ''' </summary>
    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub

    ''' <summary>
    ''' Needs a style named "DetailNotMatch" in fgMR.Styles. The check methods only ever set this
    ''' style and never reset a cell, so a cell marked on an earlier run stays marked.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))
    End Sub

    ''' <summary>
    ''' A cell that is empty or 0 with no detail rows counts as a match. With details present, a
    ''' difference under 1 is a match: 100.4 against 99.6 differs by 0.8 and passes, while 100
    ''' against 98.9 differs by 1.1 and is marked.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer
        Dim PS_ID As Integer

        Dim ColIdx As Integer
        Dim Dt As DataTable
        Dim DtMatch As Boolean
        Dim ReportRowValue As Decimal
        Dim SumByDetailValue As Decimal

        DtMatch = False
        CF_ID = fgMR.Item(Ri, "CF_ID")
        PS_ID = fgMR.Item(Ri, "PS_ID")
        ColIdx = fgMR.Cols(ColName).Index
        Dt = Me.Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, PS_ID)
        ' Uses And rather than AndAlso, so both sides are evaluated. The cell value is compared
        ' with 0 through late binding.
        If (IsDBNull(fgMR.Item(Ri, ColIdx)) OrElse fgMR.Item(Ri, ColIdx) = 0) And (Dt Is Nothing OrElse Dt.Rows.Count = 0) Then
            DtMatch = True
            Exit Sub
        End If
        ReportRowValue = DC.Isnull(fgMR.Item(Ri, ColIdx), 0)
        If ReportRowValue <> 0 AndAlso Dt Is Nothing Then DtMatch = False
        If Dt IsNot Nothing Then
            ' On a table with no rows, Sum returns DBNull, and DC.Isnull is given 0 as the default
            ' for it. A nonzero cell with an empty detail table therefore compares against 0.
            SumByDetailValue = DC.Isnull(Dt.Compute("Sum(" & DetailCol & ")", ""), 0)
            If Math.Abs(ReportRowValue - SumByDetailValue) >= 1 Then
                DtMatch = False
            Else
                DtMatch = True : Exit Sub
            End If
        End If
        If Not DtMatch Then SetDetailSumNotMatchStyle(Ri, ColIdx)
    End Sub

    ''' <summary>
    ''' Same rule as CheckSum, but the detail method receives only CF_ID. Every row of one customer
    ''' is therefore compared with the same customer-wide total.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer
        Dim PS_ID As Integer

        Dim ColIdx As Integer
        Dim Dt As DataTable
        Dim DtMatch As Boolean
        Dim ReportRowValue As Decimal
        Dim SumByDetailValue As Decimal

        DtMatch = False
        CF_ID = fgMR.Item(Ri, "CF_ID")
        ColIdx = fgMR.Cols(ColName).Index
        Dt = Me.Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
        If (IsDBNull(fgMR.Item(Ri, ColIdx)) OrElse fgMR.Item(Ri, ColIdx) = 0) And (Dt Is Nothing OrElse Dt.Rows.Count = 0) Then
            DtMatch = True
            Exit Sub
        End If
        ReportRowValue = DC.Isnull(fgMR.Item(Ri, ColIdx), 0)
        ' A nonzero cell whose detail method returned no DataTable is marked at once.
        If Dt Is Nothing Then SetDetailSumNotMatchStyle(Ri, ColIdx) : Exit Sub
        SumByDetailValue = DC.Isnull(Dt.Compute("Sum(" & DetailCol & ")", ""), 0)

        If Math.Abs(ReportRowValue - SumByDetailValue) >= 1 Then
            DtMatch = False
        Else
            DtMatch = True : Exit Sub
        End If

        If Not DtMatch Then SetDetailSumNotMatchStyle(Ri, ColIdx)
    End Sub

    ''' <summary>
    ''' Compares a summary column with the sum of a per-row column over all rows of the grid's
    ''' DataTable that share this row's CF_ID. For example, three rows with 库存金额(75%) of 10, 20 and
    ''' 30 sum to 60, so a 库存金额汇总 of 60.5 passes. DetailCol is bracketed because names such as
    ''' 库存金额(75%) contain parentheses. fgMR.DataSource must be a DataTable.
    ''' </summary>
    Private Sub CheckSum_ByMySelf(ByVal Ri As Integer, ByVal ColName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer
        Dim PS_ID As Integer

        Dim ColIdx As Integer
        Dim Dt As DataTable
        Dim DtMatch As Boolean
        Dim ReportRowValue As Decimal
        Dim SumByDetailValue As Decimal

        DtMatch = False
        CF_ID = fgMR.Item(Ri, "CF_ID")
        ColIdx = fgMR.Cols(ColName).Index
        Dt = DirectCast(fgMR.DataSource, DataTable)
        ReportRowValue = DC.Isnull(fgMR.Item(Ri, ColIdx), 0)
        SumByDetailValue = DC.Isnull(Dt.Compute("Sum([" & DetailCol & "])", "CF_ID=" & CF_ID), 0)

        If Math.Abs(ReportRowValue - SumByDetailValue) >= 1 Then
            DtMatch = False
        Else
            DtMatch = True : Exit Sub
        End If

        If Not DtMatch Then SetDetailSumNotMatchStyle(Ri, ColIdx)
    End Sub

    ''' <summary>
    ''' Finds an instance method of this class by name, ignoring case and whether it is public or
    ''' private, and invokes it with (CF_ID, PS_ID). A result that is not a DataTable becomes
    ''' Nothing. The named method must exist exactly once, or GetMethod returns Nothing or throws
    ''' AmbiguousMatchException.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim O As Object
        O = Me.GetType().GetMethod(FuncName, BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Me, New Object() {CF_ID, PS_ID})
        If TypeOf (O) Is DataTable Then
            Return O
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' One-argument form used by CheckSum_CF: the target method receives only CF_ID.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        Dim O As Object
        O = Me.GetType().GetMethod(FuncName, BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Me, New Object() {CF_ID})
        If TypeOf (O) Is DataTable Then
            Return O
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Captions set here become the bottom header row. Rows 0 and 1 then get group texts, and equal
    ''' neighbouring texts merge into spanning headers, so 本月出库 spans 配套, 备品 and 零售.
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

        ' Moves the caption row to position 2 so that rows 0 and 1 can be overwritten with group
        ' labels. This needs at least three fixed rows.
        fgMR.Rows(0).Move(2)


        Dim A0 As New List(Of String)
        A0.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "ITEM_ID", "名称", "编码", "客户图号", "版本", "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月销售金额", "本月结余", "本月结余", "本月结余", "本月结余", "库存金额(75%)", "库存金额汇总", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户处结余金额", "客户处结余金额汇总", "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计"})

        Dim A1 As New List(Of String)

        A1.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "ITEM_ID", "名称", "编码", "客户图号", "版本", "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", "本月销售金额", "结余", "其中", "其中", "其中", "库存金额(75%)", "库存金额汇总", "上月结余", "本月入库", "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余", "客户处结余金额", "客户处结余金额汇总", "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", "期初未结算", "期初未结算", "期初未结算", "入库", "出库", "出库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})
        ' Column 0 holds the row number, so list entry k labels column k+1. A0 and A1 must have at
        ' least Cols.Count-1 entries.
        For I As Integer = 1 To fgMR.Cols.Count - 1
            fgMR.Item(0, I) = A0(I - 1)
            fgMR.Item(1, I) = A1(I - 1)
        Next
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True
        fgMR.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        For I As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(I).AllowMerging = True
        Next

        CCommon.cfg_Hide_Columns(fgMR, "CF_ID", False)
        CCommon.cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
        CCommon.cfg_Set_Width(fgMR, "客户", 40)
        CCommon.cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)

        ' Every column from 上月结余 to the last one gets the same width of 55.
        Dim StartColIndex As Integer = fgMR.Cols("上月结余").Index
        For I As Integer = StartColIndex To fgMR.Cols.Count - 1
            fgMR.Cols(I).Width = 55
        Next

        For I As Integer = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(I).AllowSorting = False
        Next

    End Sub

    ''' <summary>
    ''' Data starts at row 3 after the three header rows, so row 3 is numbered 1.
    ''' </summary>
    Public Sub Format_Data()
        fgMR.Cols.Frozen = fgMR.Cols.Item("版本").Index
        CCommon.cfg_Set_Width(fgMR, "No", 40)

        For I As Integer = 3 To fgMR.Rows.Count - 1
            fgMR.Item(I, 0) = I - 2
        Next

        ' Amount columns always show two decimals. Quantity columns, in the next call, show up to
        ' two decimals only when present.
        CCommon.cfg_Format_Columns(fgMR, "库存金额汇总,结余金额汇总,应收款上月结余,本月票额,转账,承兑,应收款本月结余,本月出库金额汇总,累计出库金额,累计结算金额汇总,累计回款,累计三包,期初未结算金额,期初未结算金额汇总", "###,###,###,###,###,##0.00")
        CCommon.cfg_Format_Columns(fgMR, "累计入库,累计出库,累计结算数量,期初未结算数量", "###,###,###,###,###,##0.##")

    End Sub

    ''' <summary>
    ''' Formats whichever grid is passed in, not fgMR.
    ''' </summary>
    Public Sub Format_Data_InvTM(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid)
        CCommon.cfg_Hide_Columns(f, "CF_ID", False)
        CCommon.cfg_Hide_Columns(f, "Product_ID", False)
        CCommon.cfg_AutoSize_Columns(f, "版本,PS_ID", 0)

        CCommon.cfg_Format_Columns(f, "库存超出金额,库存超出罚款额", "###,###,###,###,###,##0.00")
        CCommon.cfg_Set_Width(f, "No", 40)

        CCommon.cfg_Mark_Row_No(f)

    End Sub

    ''' <summary>
    ''' Clears old merges before rebuilding, so repeated calls do not pile up ranges. The 3 matches
    ''' the first data row used in Format_Data, and the CF_ID pairs cover the customer-level columns
    ''' that CheckSum_CF and CheckSum_ByMySelf compare per CF_ID.
    ''' </summary>
    Public Sub Merge_Data()
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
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
        CCommon.MergeCol(fgMR, 3, "CF_ID", "期初未结算金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "本月出库金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计出库金额")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计结算金额汇总")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计回款")
        CCommon.MergeCol(fgMR, 3, "CF_ID", "累计三包")
    End Sub

    ''' <summary>
    ''' Same merging as Merge_Data for the key columns only, passing 1 where Merge_Data passes 3.
    ''' </summary>
    Public Sub Merge_Data_InvTM()
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        CCommon.MergeCol(fgMR, 1, "CF_ID")
        CCommon.MergeCol(fgMR, 1, "项目")
        CCommon.MergeCol(fgMR, 1, "客户")
    End Sub

    Public Sub Show_Sum_Customer_Month_Out_Value()

    End Sub

    ''' <summary>
    ''' Builds one SELECT per account book of type Ac_SetOut. Each SELECT joins the book to the lot
    ''' table, takes the lot's Des_ID as CF_ID and sums quantities into fixed buckets by
    ''' Ac_Title_ID. Some buckets apply Ac_IO, some negate it and some use the raw quantity.
    ''' </summary>
    Public Function Get_Sum_Customer_Month_Out_Value() As DataTable

        Dim accs As List(Of Ac_Book)
        accs = iBu.Get_Ac_Books_byType(Ac_Book_Type.Ac_SetOut)
        Dim sSql As String = ""
        For I As Integer = 0 To accs.Count - 1
            Dim ac As Ac_Book = accs(I)
            Dim sSql_Set_In_Tmp As String
            sSql_Set_In_Tmp = "Select L.Des_ID As CF_ID, PS_ID,"
            sSql_Set_In_Tmp &= " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            sSql_Set_In_Tmp &= " Sum(Case When Ac_Title_ID In (820) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            sSql_Set_In_Tmp &= " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            sSql_Set_In_Tmp &= " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            sSql_Set_In_Tmp &= " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            sSql_Set_In_Tmp &= " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            sSql_Set_In_Tmp &= " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            sSql_Set_In_Tmp &= " Sum(Case When Ac_Title_ID In (825,842) Then Ac_Quantity Else 0 End) As OtherOut "

            sSql_Set_In_Tmp &= "  From " & "[" & ac.Ac_Table & "] As Ac "
            sSql_Set_In_Tmp &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "

            ' The date range is half-open: it includes Get_SD() and excludes Get_ED().
            sSql_Set_In_Tmp &= " Where Ac.Ac_Date>='" & Me.Get_SD() & "' And Ac.Ac_Date< '" & Me.Get_ED() & "'"
            sSql_Set_In_Tmp &= " Group By L.Des_ID, Ac.PS_ID " & vbCrLf
            ' The first piece has no prefix and each later one is prefixed with Union All, so
            ' three books give A Union All B Union All C. Every piece has the same column list,
            ' which keeps the union aligned.
            If I = 0 Then
                sSql = sSql_Set_In_Tmp & vbCrLf
            Else
                sSql &= " Union All " & vbCrLf & sSql_Set_In_Tmp
            End If
        Next
    End Function

End Class
