' Builds and formats the customer-facility product sales report in the C1FlexGrid fgMR, and
' computes a separate excess-inventory table for the same customers. SetupColumnHeader lays out a
' three-row header, and Format_Data then numbers and formats the data rows beneath it. Merge_Data
' applies custom merges for that layout, and Merge_Data_InvTM does the same for a layout with one
' header row. Real_Time_Stat_Inv_Too_Much gathers inventory, movement, in-transit and price tables
' and works out each customer/product's stock against a required stock level.
' Get_Sum_Customer_Month_Out_Value builds a Union All movement query across every ZC_Class account
' book.
Imports ERP
Imports C1.Win.C1FlexGrid
Imports C1_Common
Imports DataControl.DC
Imports DataControl.Format_Class
Imports System.Data.SqlClient

Partial Public Class SaleReport_Union_CF_Product

    ''' <summary>
    ''' Changing Caption leaves each column's Name unchanged, so later lookups such as Cols("上月结余")
    ''' still find columns by their original name.
    ''' </summary>
    Sub SetupColumnHeader()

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

        ' Moves the caption row from row 0 to row 2, which frees rows 0 and 1 for the two upper
        ' header bands filled in below.
        fgMR.Rows(0).Move(2)
        ' Entry k labels grid column k+1, because column 0 is the row-number column. Both lists
        ' hold 52 entries, so the grid must have no more than 53 columns.
        Dim nHeader1 As New List(Of String)
        nHeader1.AddRange(New String() {"CF_ID", "客户", "项目", "No", _
                                        "Product_ID", "PS_ID", "名称", "编码", "客户图号", "上月结余", _
                                        "入库", _
                                        "入库", _
                                        "入库", _
                                        "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月出库", "本月销售金额", _
                                        "本月结余", "本月结余", "本月结余", "本月结余", _
                                        "库存金额(75%)", "库存金额汇总", _
                                        "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", "客户结算情况", _
                                        "客户处结余金额", "客户处结余金额汇总", _
                                        "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", _
                                        "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计", "累计"})

        ' Repeated neighbouring texts, such as the two "退货" entries, merge into one header cell
        ' once row merging is enabled below.
        Dim nHeader2 As New List(Of String)
        nHeader2.AddRange(New String() {"CF_ID", "客户", "项目", "No", _
                                        "Product_ID", "PS_ID", "名称", "编码", "客户图号", "上月结余", _
                                        "公司出库", "配套入库", "不合格入库", _
                                        "配套", "备品", "零售", "退货", "退货", "其它", "本月销售金额", _
                                        "结余", "其中", "其中", "其中", _
                                        "库存金额(75%)", "库存金额汇总", _
                                        "上月结余", "本月入库", "本月结算(开票)", "本月结算(开票)", "本月结算(开票)", "本月退件", "本月结余", _
                                        "客户处结余金额", "客户处结余金额汇总", _
                                        "上月结余", "本月票额", "本月收回", "本月收回", "本月收回", "本月结余", _
                                        "期初未结算", "期初未结算", "期初未结算", _
                                        "入库", "出库", "出库", "出库", _
                                        "结算(开票)", "结算(开票)", _
                                        "回款", _
                                        "三包"})

        ' Fills header rows 0 and 1 for every column after the row-number column.
        For j As Integer = 1 To fgMR.Cols.Count - 1
            fgMR(0, j) = nHeader1(j - 1)
            fgMR(1, j) = nHeader2(j - 1)
        Next

        ' With merging allowed on rows and columns, equal adjacent header texts join horizontally
        ' and vertically into grouped bands. For example, "本月出库" spans six columns.
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(2).AllowMerging = True
        fgMR.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(2).TextAlign = TextAlignEnum.CenterCenter

        For col As Integer = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(col).AllowMerging = True
        Next

        cfg_Hide_Columns(fgMR, "CF_ID", False)
        cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
        cfg_Set_Width(fgMR, "客户", 40)
        cfg_AutoSize_Columns(fgMR, "Product_ID,版本", 0)

        ' Every column from the one named 上月结余 to the last gets the same narrow width.
        Dim nStart As Integer = fgMR.Cols("上月结余").Index
        For i As Integer = nStart To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 55
        Next

        'Set Not Allow Sorting
        For i As Integer = 1 To fgMR.Cols.Count - 1
            ' Sorting is turned off, so rows keep the loaded order that the numbering and the
            ' per-customer merges depend on.
            fgMR.Cols(i).AllowSorting = False
        Next

    End Sub

    Sub Format_Data()

        ' Freezing at the index of 客户图号 keeps the identifying columns to its left in view while
        ' the wide numeric area scrolls.
        If fgMR.Cols.Contains("客户图号") Then
            fgMR.Cols.Frozen = fgMR.Cols("客户图号").Index
        End If

        cfg_Set_Width(fgMR, "No", 40)
        ' Data starts below the three header rows, so row 3 is numbered 1, row 4 is numbered 2,
        ' and so on.
        For i As Integer = 3 To fgMR.Rows.Count - 1
            fgMR(i, 0) = i - 2
        Next

        ' Money columns always show two decimals. For example, 1234.5 displays as 1,234.50.
        cfg_Format_Columns(fgMR, "库存金额汇总,结余金额汇总,应收款上月结余,本月票额,转账,承兑,应收款本月结余,本月出库金额汇总,累计出库金额,累计结算金额汇总,累计回款,累计三包,期初未结算金额,期初未结算金额汇总", "###,###,###,###,###,##0.00")
        ' Quantity columns show at most two decimals and drop trailing zeros. For example, 12.50
        ' displays as 12.5 and 12 displays as 12.
        cfg_Format_Columns(fgMR, "累计入库,累计出库,累计结算数量,期初未结算数量", "###,###,###,###,###,##0.##")

    End Sub


    ''' <summary>
    ''' Formats whichever grid is passed in for the excess-inventory table returned by
    ''' Real_Time_Stat_Inv_Too_Much; it does not use fgMR.
    ''' </summary>
    Sub Format_Data_InvTM(ByVal f As C1FlexGrid)
        cfg_Hide_Columns(f, "CF_ID", False)
        cfg_AutoSize_Columns(f, "版本,Product_ID", 0)
        cfg_Format_Columns(f, "库存超出金额,库存超出罚款额", "###,###,###,###,###,##0.00")
        cfg_Set_Width(f, "No", 40)

        cfg_Mark_Row_No(f)
    End Sub

    Sub Merge_Data()
        ' Old ranges are cleared first so that repeated calls do not pile up merges. In Custom
        ' mode the grid merges only the ranges listed in MergedRanges.
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = AllowMergingEnum.Custom

        'Merge Row 3 in rows 0,1.2
        MergeCol(fgMR, 3, "CF_ID")

        'Merge Row 3 in rows 0,1.2 up to item
        MergeCol(fgMR, 3, "项目")

        'Merge Row 3 in rows 0,1.2 up to item
        MergeCol(fgMR, 3, "客户")

        'Merge  To Value Col
        MergeCol(fgMR, 3, "CF_ID", "库存金额汇总")
        ' Each of these calls pairs CF_ID with one customer-level amount or total column, starting
        ' at data row 3.
        MergeCol(fgMR, 3, "CF_ID", "结余金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "应收款上月结余")
        MergeCol(fgMR, 3, "CF_ID", "本月票额")
        MergeCol(fgMR, 3, "CF_ID", "转账")
        MergeCol(fgMR, 3, "CF_ID", "承兑")
        MergeCol(fgMR, 3, "CF_ID", "三包罚款")
        MergeCol(fgMR, 3, "CF_ID", "应收款本月结余")

        MergeCol(fgMR, 3, "CF_ID", "期初未结算金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "本月出库金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "累计出库金额")
        MergeCol(fgMR, 3, "CF_ID", "累计结算金额汇总")
        MergeCol(fgMR, 3, "CF_ID", "累计回款")
        MergeCol(fgMR, 3, "CF_ID", "累计三包")

    End Sub

    ''' <summary>
    ''' Uses start row 1 instead of 3, matching a layout with a single header row.
    ''' </summary>
    Sub Merge_Data_InvTM()
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = AllowMergingEnum.Custom

        'Merge Row 1 in rows 0
        MergeCol(fgMR, 1, "CF_ID")

        'Merge Row 1 in rows 0 up to item
        MergeCol(fgMR, 1, "项目")

        'Merge Row 1 in rows 0 up to item
        MergeCol(fgMR, 1, "客户")

    End Sub

    Sub Show_Sum_Customer_Month_Out_Value()
    End Sub

    Function Get_Sum_Customer_Month_Out_Value() As DataTable

        ' Builds one SELECT per ZC_Class account book and joins them with Union All, so movements
        ' across all those tables add up to rows per destination and product.
        Dim nArr As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.ZC_Class)
        Dim mSQL As String = ""

        For i As Integer = 0 To nArr.Count - 1
            With nArr(i)
                Dim nSQL As String = "Select L.Des_ID As CF_ID, Product_ID,"

                ' Inbound titles are multiplied by Ac_IO, so reversing entries reduce the total
                ' instead of adding to it.
                nSQL += " Sum(Case When Ac_Title_ID In (800,801,804,807,808,809,840,841,843) " & 'Purcash, Barter, Reg
                                             "Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "

                nSQL += " Sum(Case When Ac_Title_ID In (820) " & 'NG_SD_In
                                             "Then Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "

                ' Outbound titles are negated with -Ac_IO, which makes a normal issue count as a
                ' positive out quantity.
                nSQL += " Sum(Case When Ac_Title_ID In (802,805,821) " &   'Sale, Sale_Other, PossOut
                                             "Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "

                ' BackOut, RetailOut and OtherOut add the raw Ac_Quantity without the Ac_IO sign.
                nSQL += " Sum(Case When Ac_Title_ID In (811) " & 'Sale BackProduct
                                             "Then Ac_Quantity Else 0 End) As BackOut, "

                nSQL += " Sum(Case When Ac_Title_ID In (810) " & 'Sale Retail
                                             "Then Ac_Quantity Else 0 End) As RetailOut, "

                nSQL += " Sum(Case When Ac_Title_ID In (830) " &   'Scrap
                                             "Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "

                nSQL += " Sum(Case When Ac_Title_ID In (817) " &   'Warrant
                                             "Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "

                nSQL += " Sum(Case When Ac_Title_ID In (825,842) " & 'Tra dux
                                             "Then Ac_Quantity Else 0 End) As OtherOut "

                nSQL += "  From [" & .Ac_Table & "] As Ac "
                nSQL += " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
                ' The range includes the start date and excludes the end date, so a row dated
                ' exactly Get_ED() falls outside the period.
                nSQL += " Where Ac.Ac_Date>='" & Get_SD() & "'" & _
                      " And Ac.Ac_Date< '" & Get_ED() & "'"

                nSQL += " Group By L.Des_ID, Ac.Product_ID " & vbCrLf

                ' The first book starts the text, and each later book is appended after " Union
                ' All ".
                If i = 0 Then
                    mSQL = nSQL & vbCrLf
                Else
                    mSQL += " Union All " & vbCrLf & nSQL
                End If
            End With
        Next

        Dim t As DataTable
        Return t
    End Function

    Function Real_Time_Stat_Inv_Too_Much(ByVal Y As Integer, ByVal M As Integer) As DataTable

        ' Ye and Mo are stored on the instance before any query is built; only SQL_OnWay_V2
        ' receives them as arguments here.
        Ye = Y
        Mo = M
        Dim nDT As DataTable = GetTable(SQL_Inv(), True) 'Select current Inventory
        Dim nIn_OutDT As DataTable = GetTable(SQL_In_Out(), True)

        Dim nDT_This_Month_OnWay As DataTable = GetTable(SQL_OnWay_V2(Ye, Mo), True)
        Dim nDT_Cur_Price As DataTable = GetTable(SQL_Get_Price(), True)
        Dim nDT_Old_Price As DataTable = GetTable(SQL_Get_OldPrice(), True)

        ' A Top 0 select yields an empty table whose column names and types come from the
        ' literals. For example, 0.01 makes 超出率 a decimal column.
        Dim nDTR As DataTable = GetTable("Select Top 0 " & _
                                         "0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As Product_ID, '' As 名称,'' As 编码, " & _
                                         "'' As 客户图号,'' As 版本, " & _
                                         "0 As 本月结余, " & _
                                         "0 As 本月出库, " & _
                                         "0 As 日装车量, " & _
                                         "0 As 天数, " & _
                                         "0 As 公司要求库存, " & _
                                         "0 As 库存超出数量,0.0 As 单价含税, " & _
                                         "0.0 As 库存超出金额, 0.01 As 超出率, 0.0 As 库存超出罚款额 " & _
                                         "", True)

        '1. Get list of CF and Product
        Dim nCFList As List(Of Long) = GetCFList(New DataTable() {nDT, nDT_This_Month_OnWay, nIn_OutDT})
        ' The lists are drawn from the inventory, in-transit and movement tables together, so a
        ' pair found in any one of them still gets a row.
        Dim nProductList As List(Of Long) = GetProductList(New DataTable() {nDT, nDT_This_Month_OnWay, nIn_OutDT})
        Dim nDT_Product As DataTable = GetTable(SQL_Product(nProductList), True)

        '2. For each CF, list all Product, CF
        For Each nCF_ID As Long In nCFList
            Dim nCF_ProductList As List(Of Long) = GetCF_ProductList(nCF_ID, New DataTable() {nDT, nDT_This_Month_OnWay, nIn_OutDT})
            Dim nCustomer As New t_Customer_Facility(nCF_ID)

            '3. For each Product
            For Each nProduct_ID As Long In nCF_ProductList

                Dim nDRN As DataRow = nDTR.NewRow

                '4. Fill Basic
                Fill_dr_Basic(nDRN, nCustomer, nDT_Product, nProduct_ID)

                '5. Calculate Price
                Dim mPrice_TM As Decimal = Get_Product_Price(nDT_Cur_Price, nDT_Old_Price, nCF_ID, nProduct_ID)
                ' A zero price leaves 单价含税 unset, and the excess amounts below then come out as
                ' zero.
                If mPrice_TM <> 0 Then
                    nDRN("单价含税") = mPrice_TM
                End If

                nDRN("超出率") = 0.01  'Fine rate

                '6. Calculate This month out
                Dim mSetOut As Decimal = Find_In_Table_Qty(nIn_OutDT, "CF_ID,Product_ID", New Object() {nCF_ID, nProduct_ID}, "SetOut")
                ' Monthly out is the set-out total plus the back-out total for this
                ' customer/product pair.
                Dim mBackOut As Decimal = Find_In_Table_Qty(nIn_OutDT, "CF_ID,Product_ID", New Object() {nCF_ID, nProduct_ID}, "BackOut")
                Dim mMonthOut As Decimal = mSetOut + mBackOut
                nDRN("本月出库") = mMonthOut

                '7. Not finished SetIN, Scarp, 
                Dim mYetGotIn As Decimal = Isnull(Find_In_Table(nDT_This_Month_OnWay, "CF_ID,Product_ID", New Object() {nCF_ID, nProduct_ID}, "Qty"), 0)

                ' Current inventory counts good stock, NG stock and quantities still in transit.
                Dim mGoodQty As Decimal = Find_In_Table_Qty(nDT, "CF_ID,Product_ID", New Object() {nCF_ID, nProduct_ID}, "GoodQty")
                Dim mNGQty As Decimal = Find_In_Table_Qty(nDT, "CF_ID,Product_ID", New Object() {nCF_ID, nProduct_ID}, "NGQty")

                '8. Calculate current inventory
                Dim mCurInvQty As Decimal = mGoodQty + mNGQty + mYetGotIn

                nDRN("本月结余") = mCurInvQty

                ' The monthly out is spread over 26 working days and rounded into an Integer. For
                ' example, 520 gives 20 per day.
                Dim mDayInProduction As Integer = mMonthOut / 26
                ' 天数 is read back from the row after Fill_dr_Basic has filled it.
                Dim mNoDay As Integer = nDRN("天数")
                nDRN("日装车量") = mDayInProduction
                nDRN("公司要求库存") = mNoDay * mDayInProduction

                ' Worked example: with 20 per day and 10 days, the required stock is 200. A stock
                ' of 260 exceeds it by 60; at a price of 15 that is an excess amount of 900 and,
                ' at 0.01, a fine of 9. Stock at or below the requirement leaves all three excess
                ' columns unset.
                If mCurInvQty > mNoDay * mDayInProduction Then
                    Dim mInvGreater As Integer = mCurInvQty - mNoDay * mDayInProduction
                    nDRN("库存超出数量") = mInvGreater
                    nDRN("库存超出金额") = mInvGreater * mPrice_TM
                    nDRN("库存超出罚款额") = mInvGreater * mPrice_TM * nDRN("超出率")

                End If

                '11.Add Row.
                nDTR.Rows.Add(nDRN)
            Next
        Next

        ' Passed to CleanZero for the quantity columns before the table is returned.
        CleanZero(nDTR, "本月结余,本月出库,日装车量,公司要求库存")

        Return nDTR
    End Function

End Class
