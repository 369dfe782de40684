' Lays out the C1FlexGrid sale-report grids with three header rows, custom merged cells, widths,
' styles and money formatting. The header setup routines rename captions first and then move row 0
' down to row 2. This leaves the captions as the bottom header row, and rows 0 and 1 are filled
' with group and sub-group titles. Merge_Data* and Format_Data* run on the filled grids. The
' shared methods accept any grid, while the instance methods work on the form's fgCF and fgInvTM
' grids.
Imports System
Imports System.Data.SqlClient
Imports System.Drawing.Text
Imports ERP
Imports ERP.ClsMain

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports <xmlns:VB="http://schemas.microsoft.com/vb/2009/core">

Imports C1_Common.CCommon
Imports DataControl

Partial Public Class SaleReport2018_AW
    ' Private Property fgCF As C1.Win.C1FlexGrid.C1FlexGrid  ' repeat; declared in SaleReport2018_AW.vb (WithEvents)


    Public Shared Sub RenameColCaption(f As C1.Win.C1FlexGrid.C1FlexGrid)
        ' These captions end up in the third header row after SetupColumnHeader moves row 0, so
        ' they sit under the group titles written into rows 0 and 1.
        f.Cols("上月结余").Caption = "上月结余数量"
        f.Cols("上月结余金额").Caption = "上月结余金额"

        f.Cols("公司出库").Caption = "本月入库(公司出库)"
        f.Cols("本月入库小计").Caption = "数量"
        f.Cols("本月入库金额").Caption = "金额"
        f.Cols("配套出库").Caption = "配套"
        f.Cols("备品出库").Caption = "备品"
        f.Cols("提取客户退件").Caption = "客户退件给公司"

        f.Cols("其它入库").Caption = "其它"
        f.Cols("客户提取小计").Caption = "数量"
        f.Cols("客户提取金额").Caption = "金额"
        f.Cols("零售出库").Caption = "零售"
        f.Cols("本月结余").Caption = "结余数量"
        f.Cols("合格结余").Caption = "合格"
        f.Cols("不合格结余").Caption = "不合格"
        f.Cols("其它出库").Caption = "其它"

        f.Cols("库存金额").Caption = "库存金额"
        f.Cols("结余客户退件").Caption = "客户退件给外库"

        f.Cols("结算上月结余").Caption = "数量"
        f.Cols("结算上月结余金额").Caption = "金额"
        f.Cols("结算本月入库").Caption = "本月客户提取入库"
        f.Cols("销售调整数量").Caption = "数量"
        f.Cols("销售调整金额").Caption = "金额"
        f.Cols("结算数量").Caption = "数量"
        f.Cols("结算金额").Caption = "金额"
        f.Cols("结算本月结余").Caption = "数量"
        f.Cols("结余金额").Caption = "金额"

        ' Only the receivable block is checked with Contains; every other column named here is
        ' assumed to exist in the grid.
        If f.Cols.Contains("应收款上月结余") Then
            f.Cols("应收款上月结余").Caption = "上月应收款结余"

            'Pay
            f.Cols("三包罚款").Caption = "本月其它货款(扣款)"
            f.Cols("应收款本月结余").Caption = "本月应收款结余"
            f.Cols("累计回款").Caption = "回款累计"
            f.Cols("累计三包").Caption = "其它货款(扣款)累计"

        End If

        f.Cols("累计入库").Caption = "入库数量累计"
        f.Cols("累计入库金额").Caption = "入库金额累计"
        f.Cols("累计出库").Caption = "出库数量累计"
        f.Cols("累计出库金额").Caption = "出库金额累计"
        f.Cols("累计结算数量").Caption = "结算数量累计"
        f.Cols("累计结算金额").Caption = "结算金额累计"
    End Sub

    ''' <summary>
    ''' Builds one title per grid column from the HeaderRowZero lookup, falling back to the column
    ''' name. Column 0 is skipped, so list item i-1 belongs to grid column i.
    ''' </summary>
    Public Shared Function GetHeaderZeroRow(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid) As List(Of String)
        Dim hdRow As New List(Of String)
        For i As Integer = 1 To f.Cols.Count - 1
            Dim clsName As String = f.Cols(i).Name
            If HeaderRowZero.ContainsKey(clsName) Then
                Dim cap As String = HeaderRowZero.Item(clsName)
                hdRow.Add(cap)
            Else
                hdRow.Add(clsName)
            End If
        Next
        Return hdRow
    End Function

    ''' <summary>
    ''' Same as GetHeaderZeroRow but uses the HeaderRowOne lookup for the middle header row.
    ''' </summary>
    Public Shared Function GetHeaderOneRow(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid) As List(Of String)
        Dim hdRow As New List(Of String)
        For i As Integer = 1 To f.Cols.Count - 1
            Dim clsName As String = f.Cols(i).Name
            If HeaderRowOne.ContainsKey(clsName) Then
                Dim cap As String = HeaderRowOne.Item(clsName)
                hdRow.Add(cap)
            Else
                hdRow.Add(clsName)
            End If
        Next
        Return hdRow
    End Function

    ''' <summary>
    ''' Must run after the columns exist and before Merge_Data/Format_Data, which style and merge
    ''' the header rows built here.
    ''' </summary>
    Public Shared Sub SetupColumnHeader(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid)
        RenameColCaption(f)

        ' Moving the caption row to index 2 needs at least three rows. Rows 0 and 1 then become
        ' free for the group titles below.
        f.Rows(0).Move(2)
        Dim hdRow0 As New List(Of String)
        hdRow0 = GetHeaderZeroRow(f)

        Dim hdRow1 As New List(Of String)
        hdRow1 = GetHeaderOneRow(f)

        ' The loop starts at 1 to leave the row-header column alone and to match the 0-based
        ' lists. Identical neighbouring titles, such as several equal group names, later merge
        ' into one spanning cell.
        For i As Integer = 1 To f.Cols.Count - 1
            f(0, i) = hdRow0(i - 1)
            f(1, i) = hdRow1(i - 1)
        Next

        f.Rows(0).AllowMerging = True
        f.Rows(1).AllowMerging = True
        f.Rows(2).AllowMerging = True

        f.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        f.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        f.Rows(2).TextAlign = TextAlignEnum.CenterCenter

        ' Merging must be allowed on both rows and columns for equal header texts to span
        ' horizontally and vertically.
        For i As Integer = 0 To f.Cols.Count - 1
            f.Cols(i).AllowMerging = True
        Next

        cfg_Hide_Columns(f, "Currency", False)
        cfg_Set_Col_Merging(f, "CF_ID,客户", True)
        cfg_Set_Width(f, "客户", 40)

        cfg_AutoSize_Columns(f, "PS_ID,版本,Item_ID", 0)

        ' Every column from 上月结余 to the last is treated as a numeric data column and given a
        ' uniform width of 55.
        For j As Integer = f.Cols("上月结余").Index To f.Cols.Count - 1
            f.Cols(j).Width = 55
        Next

        ' Sorting is turned off because reordering rows would break the merged customer blocks and
        ' the layered headers.
        For i As Integer = 1 To f.Cols.Count - 1
            f.Cols(i).AllowSorting = False
        Next
    End Sub

    ''' <summary>
    ''' Variant for the total grid that leaves Currency untouched and autosizes without Item_ID;
    ''' otherwise the steps match SetupColumnHeader.
    ''' </summary>
    Public Shared Sub SetupColumnHeaderTotal(ByVal ff As C1.Win.C1FlexGrid.C1FlexGrid)
        RenameColCaption(ff)

        ff.Rows(0).Move(2)
        Dim h0Rows As New List(Of String)
        h0Rows = GetHeaderZeroRow(ff)

        Dim h1Rows As New List(Of String)
        h1Rows = GetHeaderOneRow(ff)

        For i As Integer = 1 To ff.Cols.Count - 1
            ff(0, i) = h0Rows(i - 1)
            ff(1, i) = h1Rows(i - 1)
        Next

        ff.Rows(0).AllowMerging = True
        ff.Rows(1).AllowMerging = True
        ff.Rows(2).AllowMerging = True

        ff.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        ff.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        ff.Rows(2).TextAlign = TextAlignEnum.CenterCenter

        For i As Integer = 0 To ff.Cols.Count - 1
            ff.Cols(i).AllowMerging = True
        Next

        cfg_Set_Col_Merging(ff, "CF_ID,客户", True)
        cfg_Set_Width(ff, "客户", 40)

        cfg_AutoSize_Columns(ff, "PS_ID,版本", 0)

        For j As Integer = ff.Cols("上月结余").Index To ff.Cols.Count - 1
            ff.Cols(j).Width = 55
        Next

        For i As Integer = 1 To ff.Cols.Count - 1
            ff.Cols(i).AllowSorting = False
        Next
    End Sub

    ''' <summary>
    ''' Builds fgCF headers from fixed lists instead of the lookup dictionaries. Each list has 41
    ''' entries, so fgCF may have at most 42 columns (column 0 plus 41), or indexing hdRow0(i-1)
    ''' goes out of range.
    ''' </summary>
    Public Sub SetupColumnHeader_Q()
        fgCF.Cols("配套出库").Caption = "配套"
        fgCF.Cols("备品出库").Caption = "备品"
        fgCF.Cols("零售出库").Caption = "零售"
        fgCF.Cols("本月结余").Caption = "结余"
        fgCF.Cols("合格结余").Caption = "合格"
        fgCF.Cols("不合格结余").Caption = "不合格"

        fgCF.Cols("结算上月结余").Caption = "上月结余"
        fgCF.Cols("结算本月入库").Caption = "本月入库"
        fgCF.Cols("结算数量").Caption = "数量"
        fgCF.Cols("结算本月结余").Caption = "本月结余"

        fgCF.Cols("应收款上月结余").Caption = "上月结余"
        fgCF.Cols("三包罚款").Caption = "三包"
        fgCF.Cols("应收款本月结余").Caption = "本月结余"

        fgCF.Cols("累计入库").Caption = "入库"
        fgCF.Cols("累计出库").Caption = "出库"
        fgCF.Cols("累计结算数量").Caption = "数量"
        fgCF.Cols("累计结算金额汇总").Caption = "金额"
        fgCF.Cols("累计回款").Caption = "回款"
        fgCF.Cols("累计三包").Caption = "三包"

        fgCF.Rows(0).Move(2)
        Dim hdRow0 As New List(Of String)
        ' Repeated strings mark spans: the three consecutive 入库 entries merge into one group title
        ' above 公司出库, 配套入库 and 不合格入库.
        hdRow0.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", _
                      "上月结余", "入库", "入库", "入库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", _
                      "本月结余", "本月结余", "本月结余", "本月结余", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "应收款", _
                    "应收款", "应收款", "应收款", "应收款", "应收款", "累计", "累计", "累计", "累计", "累计", "累计"})

        Dim hdRow1 As New List(Of String)
        hdRow1.AddRange(New String() {"CF_ID", "客户", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", _
                      "上月结余", "公司出库", "配套入库", "不合格入库", "配套", "备品", "零售", "退货", "退货", "其它", _
                      "结余", "其中", "其中", "其中", "上月结余", "本月入库", "本月结算(开票)", "本月退件", "本月结余", "上月结余", _
                    "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", "入库", "出库", "结算(开票)", "结算(开票)", "回款", "三包"})

        For i As Integer = 1 To fgCF.Cols.Count - 1
            fgCF(0, i) = hdRow0(i - 1)
            fgCF(1, i) = hdRow1(i - 1)
        Next

        fgCF.Rows(0).AllowMerging = True
        fgCF.Rows(1).AllowMerging = True
        fgCF.Rows(2).AllowMerging = True

        fgCF.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgCF.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        fgCF.Rows(2).TextAlign = TextAlignEnum.CenterCenter

        For i As Integer = 0 To fgCF.Cols.Count - 1
            fgCF.Cols(i).AllowMerging = True
        Next

        ' CF_ID is then used as a merge key, so equal customer IDs merge adjacent rows even when
        ' the column is styled differently.
        cfg_Hide_Columns(fgCF, "CF_ID", False)
        cfg_Set_Col_Merging(fgCF, "CF_ID,客户", True)
        cfg_Set_Width(fgCF, "客户", 40)

        cfg_AutoSize_Columns(fgCF, "PS_ID,版本", 0)

        For j As Integer = fgCF.Cols("上月结余").Index To fgCF.Cols.Count - 1
            fgCF.Cols(j).Width = 55
        Next

        For i As Integer = 1 To fgCF.Cols.Count - 1
            fgCF.Cols(i).AllowSorting = False
        Next
    End Sub

    ''' <summary>
    ''' Clearing first keeps repeated calls from stacking duplicate merged ranges. In Custom mode,
    ''' the grid merges only the ranges added to MergedRanges.
    ''' </summary>
    Public Sub Merge_Data(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid)
        f.MergedRanges.Clear()

        f.AllowMerging = AllowMergingEnum.Custom

        ' These grids carry three header rows and pass 3; Merge_Data_InvTM passes 1. The two-name
        ' calls merge a value column grouped by the key column, so amounts kept once per customer
        ' show as one block.
        MergeCol(f, 3, "Customer_ID")
        MergeCol(f, 3, "Customer_ID", "客户集团")

        MergeCol(f, 3, "CF_ID")
        MergeCol(f, 3, "项目")
        MergeCol(f, 3, "客户")

        MergeCol(f, 3, "CF_ID", "库存金额汇总")

        MergeCol(f, 3, "CF_ID", "结余金额汇总")

        'Pay
        MergeCol(f, 3, "CF_ID", "应收款上月结余")
        MergeCol(f, 3, "CF_ID", "本月票额")
        MergeCol(f, 3, "CF_ID", "转账")
        MergeCol(f, 3, "CF_ID", "承兑")
        MergeCol(f, 3, "CF_ID", "回款小计")
        MergeCol(f, 3, "CF_ID", "三包罚款")
        MergeCol(f, 3, "CF_ID", "应收款本月结余")
        MergeCol(f, 3, "CF_ID", "累计回款")
        MergeCol(f, 3, "CF_ID", "累计三包")

    End Sub

    ''' <summary>
    ''' Same scheme as Merge_Data for fgCF, but also merges per-customer totals such as 本月出库金额汇总 and
    ''' 累计结算金额汇总.
    ''' </summary>
    Public Sub Merge_Data_Q()
        fgCF.MergedRanges.Clear()

        fgCF.AllowMerging = AllowMergingEnum.Custom

        MergeCol(fgCF, 3, "CF_ID")
        MergeCol(fgCF, 3, "项目")
        MergeCol(fgCF, 3, "客户")

        MergeCol(fgCF, 3, "CF_ID", "应收款上月结余")
        MergeCol(fgCF, 3, "CF_ID", "本月票额")
        MergeCol(fgCF, 3, "CF_ID", "转账")
        MergeCol(fgCF, 3, "CF_ID", "承兑")
        MergeCol(fgCF, 3, "CF_ID", "三包罚款")
        MergeCol(fgCF, 3, "CF_ID", "应收款本月结余")

        MergeCol(fgCF, 3, "CF_ID", "本月出库金额汇总")
        MergeCol(fgCF, 3, "CF_ID", "累计出库金额")
        MergeCol(fgCF, 3, "CF_ID", "累计结算金额汇总")
        MergeCol(fgCF, 3, "CF_ID", "累计回款")
        MergeCol(fgCF, 3, "CF_ID", "累计三包")
    End Sub

    Public Sub Merge_Data_InvTM()
        fgInvTM.MergedRanges.Clear()

        fgInvTM.AllowMerging = AllowMergingEnum.Custom

        MergeCol(fgInvTM, 1, "CF_ID")
        MergeCol(fgInvTM, 1, "项目")
        MergeCol(fgInvTM, 1, "客户")

    End Sub

    Public Sub Format_Data(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid)
        If f.Cols.Contains("客户图号") = True Then
            ' The frozen column count is set to the index of 客户图号, so the descriptive columns to
            ' its left stay visible while scrolling.
            f.Cols.Frozen = f.Cols("客户图号").Index
        End If
        ' Shows thousands separators and up to two decimals; 1234.5 displays as 1,234.5 and 1234
        ' as 1,234.
        cfg_Format_Columns(f, "累计入库,累计出库,累计结算数量", "###,###,###,###,###,##0.##")

        cfg_Set_Width(f, "No", 40)
        cfg_Set_Width(f, "Product_ID", 40)

        ' The taller third row gives room for the long captions set by RenameColCaption.
        f.Rows(0).Height = 20
        f.Rows(1).Height = 20
        f.Rows(2).Height = 50

        cfg_Mark_Row_No(f)

        ' Colouring row 0 at the first column of each group tints that group's merged title, for
        ' example the opening-balance and inbound blocks.
        f.SetCellStyle(0, "上月结余", f.Styles("Row_InvLM"))
        f.SetCellStyle(0, "公司出库", f.Styles("Row_InvIn"))
        f.SetCellStyle(0, "配套出库", f.Styles("Row_InvOut"))
        f.SetCellStyle(0, "结余客户退件", f.Styles("Row_InvTM"))
        f.SetCellStyle(0, "结算上月结余", f.Styles("Row_Invoice"))
        f.SetCellStyle(0, "应收款上月结余", f.Styles("Row_Pay"))
        f.SetCellStyle(0, "累计入库", f.Styles("Row_Cum"))

        cfg_Hide_Columns(f, "配套入库", False)
    End Sub

    Public Sub Format_Data_Main(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid)
        SetMoneyColStyle(f)
        MainSubTotal(f)

        cfg_AutoSize_Columns(f, "cf_ID", 0)

        cfg_Set_Width(f, "客户", 240)

        ' Autosizing failures are swallowed, and the grid then keeps its earlier widths before the
        ' minimum is applied below.
        Try
            f.AutoSizeCols(f.Rows.Fixed, f.Cols("上月结余").Index, f.Rows.Count - 1, f.Cols("累计三包").Index, 5, AutoSizeFlags.IgnoreHidden)
        Catch ex As Exception
            'skip
        End Try

        ' A floor of 44 keeps narrow numeric columns readable after autosizing; a column sized to
        ' 30 is widened to 44.
        For j As Integer = f.Cols("上月结余").Index To f.Cols("累计三包").Index
            If f.Cols(j).Width < 44 Then
                f.Cols(j).Width = 44
            End If
        Next

        f.Cols.Frozen = 2

    End Sub

    Public Sub Format_Data_CF(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid)

        ' Sizes the two group-title rows to their text so wrapped headers are not clipped.
        f.AutoSizeRow(0)
        f.AutoSizeRow(1)

        Try
            f.AutoSizeCols(f.Rows.Fixed, f.Cols("上月结余").Index, f.Rows.Count - 1, f.Cols.Count - 1, 5, AutoSizeFlags.IgnoreHidden)
        Catch ex As Exception
            'skip
        End Try

        For j As Integer = f.Cols("上月结余").Index To f.Cols.Count - 1
            If f.Cols(j).Width < 44 Then
                f.Cols(j).Width = 44
            End If
        Next
        ' Hiding the key columns last lets them still drive merging and sizing done above.
        SetSuggestMergeRowWidth(f, f.Styles.Normal, "项目")

        cfg_Hide_Columns(f, "Customer_ID,客户集团,CF_ID", False)
    End Sub

    Public Sub SetMoneyColStyle(ByVal f As C1.Win.C1FlexGrid.C1FlexGrid)
        cfg_Set_Cols_Style(f, MoneyCols, "MoneyCol")
    End Sub

    ''' <summary>
    ''' Returns one comma-separated string of money column names, which cfg_Set_Cols_Style splits to
    ''' apply the MoneyCol style. Add a new amount column here to format it as money.
    ''' </summary>
    Public Shared Function MoneyCols()
        Return "上月结余金额,本月入库金额,客户提取金额,库存金额,结算上月结余金额,结算金额,结算金额小计,结算价差金额,销售调整金额,其它发票金额,结余金额,应收款上月结余,本月票额,转账,承兑,回款小计,三包罚款,应收款本月结余,累计入库金额,累计出库金额,累计结算金额,累计回款,累计三包"
    End Function
End Class
