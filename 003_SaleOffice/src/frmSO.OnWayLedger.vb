' Builds and formats the in-transit ledger grid fgOnWay and shows lot details for the cell the
' user selects. fgOnWay_Basic_Data_Extend must run on the product table before it is bound to the
' grid. It adds a shipped, received and in-transit column for each delivery, plus total columns
' and a total row. fgOnWay_Format_Merge then relies on those column names and that order to build
' a two-row merged header and to tag each delivery column with its Delivery_ID.
' fgOnWay_EnterCell_Arrive reads that tag and the second header row to load the receipt lots and
' their later outflows into dgvInDetail.
Imports DataControl
Imports C1_Common.CCommon
Imports ERP

Imports C1.Win.C1FlexGrid

Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

#Region "在途账面"
    '在途账面
    Private Sub fgOnWay_Basic_Data_Extend(ByVal dtProducts As DataTable, _
                                          ByVal dtDelivery As DataTable, ByVal dtDeliveryAc As DataTable, _
                                          ByVal dtArriveAcSum As DataTable)
        '循环添加发货、入库汇总
        Dim column As DataColumn
        Dim row As DataRow

        ' Columns are suffixed with the row index i, not the Delivery_ID, so their order follows
        ' dtDelivery's row order; fgOnWay_Format_Merge walks dtDelivery in the same order to label
        ' them.
        For i As Integer = 0 To dtDelivery.Rows.Count - 1
            '发货
            column = New DataColumn("发货" & i, System.Type.GetType("System.Int32"))
            dtProducts.Columns.Add(column)

            '入库
            column = New DataColumn("入库" & i, System.Type.GetType("System.Int32"))
            dtProducts.Columns.Add(column)
            '在途
            column = New DataColumn("在途" & i, System.Type.GetType("System.Int32"))
            dtProducts.Columns.Add(column)
        Next
        '合计
        column = New DataColumn("发货", System.Type.GetType("System.Int32"))
        dtProducts.Columns.Add(column)
        column = New DataColumn("入库", System.Type.GetType("System.Int32"))
        dtProducts.Columns.Add(column)
        column = New DataColumn("在途", System.Type.GetType("System.Int32"))
        dtProducts.Columns.Add(column)

        '按发货记录添加数据
        For i As Integer = 0 To dtDelivery.Rows.Count - 1
            ' Each delivery is crossed with each product row, giving one lookup per cell of the
            ' per-delivery columns.
            Dim Delivery_ID As Long = dtDelivery.Rows(i).Item("Delivery_ID")

            For j As Integer = 0 To dtProducts.Rows.Count - 1
                Dim PS_ID As Integer = dtProducts.Rows(j).Item("PS_ID")

                '发货
                Dim objDA As Object
                objDA = DataControl.DC.Find_In_Table(dtDeliveryAc, "Delivery_ID,PS_ID", New Object() {Delivery_ID, PS_ID}, "Qty")
                ' If no quantity is found, the cell stays unset and shows blank instead of 0.
                If Not IsDBNull(objDA) Then
                    dtProducts.Rows(j).Item("发货" & i) = objDA
                End If

                '入库
                Dim objAS As Object
                objAS = DataControl.DC.Find_In_Table(dtArriveAcSum, "Delivery_ID,PS_ID", New Object() {Delivery_ID, PS_ID}, "Qty")
                If Not IsDBNull(objAS) Then
                    dtProducts.Rows(j).Item("入库" & i) = objAS
                End If

                '计算在途(某批发货-入库)
                If Not IsDBNull(objDA) Or Not IsDBNull(objAS) Then
                    If DataControl.DC.Isnull(objDA, 0) - DataControl.DC.Isnull(objAS, 0) <> 0 Then
                        dtProducts.Rows(j).Item("在途" & i) = DataControl.DC.Isnull(objDA, 0) - DataControl.DC.Isnull(objAS, 0)
                    End If
                End If
            Next
        Next

        '按型号添加数据--合计
        For i As Integer = 0 To dtProducts.Rows.Count - 1
            Dim PS_ID As Integer = dtProducts.Rows(i).Item("PS_ID")

            '发货 在途 入库
            Dim objDA, objAS As Object
            ' These sums cover every delivery for the product. Unlike the per-delivery cells, the
            ' total in-transit value is written even when it is 0.
            objDA = DataControl.DC.Find_In_Table_Compute(dtDeliveryAc, "PS_ID", New Object() {PS_ID}, "Sum(Qty)")
            objAS = DataControl.DC.Find_In_Table_Compute(dtArriveAcSum, "PS_ID", New Object() {PS_ID}, "Sum(Qty)")

            dtProducts.Rows(i).Item("发货") = objDA
            dtProducts.Rows(i).Item("入库") = objAS
            dtProducts.Rows(i).Item("在途") = DataControl.DC.Isnull(objDA, 0) - DataControl.DC.Isnull(objAS, 0)
        Next

        '按列添加数据--合计
        row = dtProducts.NewRow
        row("版本") = "合计"
        For i As Integer = 0 To dtDelivery.Rows.Count - 1
            Dim Delivery_ID As Integer = dtDelivery.Rows(i).Item("Delivery_ID")

            '发货 在途 入库
            Dim objDA, objAS As Object
            objDA = DataControl.DC.Find_In_Table_Compute(dtDeliveryAc, "Delivery_ID", New Object() {Delivery_ID}, "Sum(Qty)")
            objAS = DataControl.DC.Find_In_Table_Compute(dtArriveAcSum, "Delivery_ID", New Object() {Delivery_ID}, "Sum(Qty)")
            row("发货" & i) = objDA
            row("入库" & i) = objAS
            '在途
            If DataControl.DC.Isnull(objDA, 0) - DataControl.DC.Isnull(objAS, 0) <> 0 Then
                row("在途" & i) = DataControl.DC.Isnull(objDA, 0) - DataControl.DC.Isnull(objAS, 0)
            End If
        Next
        ' An empty filter makes Compute sum Qty over the whole table, giving the grand totals.
        Dim ObjD As Object = dtDeliveryAc.Compute("Sum(Qty)", "")
        Dim ObjA As Object = dtArriveAcSum.Compute("Sum(Qty)", "")
        row("发货") = ObjD
        row("入库") = ObjA
        row("在途") = DataControl.DC.Isnull(ObjD, 0) - DataControl.DC.Isnull(ObjA, 0)
        dtProducts.Rows.Add(row)
    End Sub

    '在途账面
    Private Sub fgOnWay_Format_Merge(ByVal dtDelivery As DataTable, ByVal dtDeliveryAc As DataTable)
        '多表头
        Dim RowHeader0 As New List(Of String)
        ' These labels line up one-to-one with the grid columns from column 1 on. Program_ID
        ' through 最新版本 must therefore be the product table's leading columns in this order.
        RowHeader0.AddRange(New String() {"Program_ID", "Product_ID", "项目", "No", "PS_ID", "产品通称", "名称", "客户零件号", "版本", "最新版本"})
        Dim strCol As String
        Dim Width As Integer = 45

        '循环发货:
        For i As Integer = 0 To dtDelivery.Rows.Count - 1
            Dim Delivery_ID As Integer = dtDelivery.Rows(i).Item("Delivery_ID")
            '发货表头(发货月日+Conv(Done))
            Dim Ac_Title_ID As Ac_Title.Title_No_Pro = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtDeliveryAc, "Delivery_ID", Delivery_ID, "Ac_Title_ID"), Ac_Title.Title_No_Pro.销售发货)
            Dim Delivery_Date As Date = dtDelivery.Rows(i).Item("Delivery_Date")
            ' The header text is the TrackNo, a line break, and month.day without leading zeros. A
            ' check mark is appended when the delivery is Done.
            strCol = dtDelivery.Rows(i).Item("TrackNo") & vbCrLf & Delivery_Date.Month & "." & Delivery_Date.Day
            If DataControl.DC.Isnull(dtDelivery.Rows(i).Item("Done"), False) = True Then strCol &= "√"
            ' The same text is repeated for all three columns so the free merge on row 0 joins
            ' them into one group header.
            RowHeader0.AddRange(New String() {strCol, strCol, strCol})

            '设置表头格式:宽 & 格式
            fgOnWay.Cols("发货" & i).Caption = "发货"
            fgOnWay.Cols("发货" & i).Width = Width
            '发货-- 不计收发
            If Ac_Title_ID = Ac_Title.Title_No_Pro.不计收发 Then
                fgOnWay.Cols("发货" & i).Style = fgOnWay.Styles("Delivery_NotSale")
            Else
                fgOnWay.Cols("发货" & i).Style = fgOnWay.Styles("Delivery")
            End If
            ' fgOnWay_EnterCell_Arrive reads this Delivery_ID tag. Columns without it are ignored
            ' there.
            fgOnWay.Cols("发货" & i).UserData = Delivery_ID

            fgOnWay.Cols("入库" & i).Caption = "入库"
            fgOnWay.Cols("入库" & i).Width = Width
            fgOnWay.Cols("入库" & i).Style = fgOnWay.Styles("Arrive")
            fgOnWay.Cols("入库" & i).UserData = Delivery_ID

            fgOnWay.Cols("在途" & i).Caption = "在途"
            fgOnWay.Cols("在途" & i).Width = Width
            '发货-- 不计收发
            If Ac_Title_ID = Ac_Title.Title_No_Pro.不计收发 Then
                fgOnWay.Cols("在途" & i).Style = fgOnWay.Styles("OnWay_NotSale")
            Else
                fgOnWay.Cols("在途" & i).Style = fgOnWay.Styles("OnWay")
            End If
            fgOnWay.Cols("在途" & i).UserData = Delivery_ID
        Next

        '设置合计宽&样式
        fgOnWay.Cols("发货").Width = Width
        fgOnWay.Cols("发货").Style = fgOnWay.Styles("Delivery")
        fgOnWay.Cols("入库").Width = Width
        fgOnWay.Cols("入库").Style = fgOnWay.Styles("Arrive")
        fgOnWay.Cols("在途").Width = Width
        fgOnWay.Cols("在途").Style = fgOnWay.Styles("OnWay")

        ' Labels the last three columns, the totals, as a single merged group.
        RowHeader0.AddRange(New String() {"合计", "合计", "合计"})

        '定义第一行：固定行
        fgOnWay.Rows.Fixed = 2
        fgOnWay.AllowMergingFixed = AllowMergingEnum.Free

        '生成第二行数据行
        fgOnWay.Rows(0).Move(1)
        fgOnWay.Rows(0).DataType = System.Type.GetType("System.String")
        fgOnWay.Rows(0).TextAlignFixed = TextAlignEnum.CenterCenter

        '从第二列开始把RowHeader0数组赋予表头第一行（原有的列标题）
        For i As Integer = 1 To fgOnWay.Cols.Count - 1
            fgOnWay(0, i) = RowHeader0.Item(i - 1)
        Next

        '设置前几列合并
        fgOnWay.Rows(0).AllowMerging = True
        ' In the leading columns, the row 0 label equals the row 1 caption, so vertical merging
        ' turns each into one tall header cell.
        For i As Integer = 0 To fgOnWay.Cols("最新版本").Index
            fgOnWay.Cols(i).AllowMerging = True
        Next

        '设置对齐方式 
        fgOnWay.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        '文本格式
        fgOnWay.Rows(1).TextAlign = TextAlignEnum.CenterCenter

        '设置标题行高
        fgOnWay.Rows(0).Height = 40
        fgOnWay.Rows(1).Height = 20

        '----END 多表头----'
        cfg_Hide_Columns(fgOnWay, "Program_ID,Product_ID", False)

        '合并
        fgOnWay.AllowMerging = AllowMergingEnum.Custom
        MergeCol(fgOnWay, 1, "项目")

        '设置列宽
        cfg_Set_Width(fgOnWay, "项目", 60)
        cfg_Set_Width(fgOnWay, "PS_ID", 40)
        cfg_AutoSize_Columns(fgOnWay, "No,产品通称,名称,客户零件号,版本", 0)
        cfg_Set_Width(fgOnWay, "最新版本", 40)

        cfg_Set_Width(fgOnWay, "No", 40)

        '隔行着色
        For i As Integer = fgOnWay.Rows.Fixed To fgOnWay.Rows.Count - 1 Step 2 '隔行着色
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("NO").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("PS_ID").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("产品通称").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("客户零件号").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("名称").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("版本").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("最新版本").Index, fgOnWay.Styles("Alternate"))
        Next

        '标示红色
        '版本
        For i As Integer = fgOnWay.Rows.Fixed To fgOnWay.Rows.Count - 1
            ' Rows without a PS_ID, such as the total row, are skipped. Any other row whose
            ' version differs from the latest version is marked with PS_Ver_Err.
            If Not IsDBNull(fgOnWay(i, "PS_ID")) Then
                If fgOnWay(i, "版本") <> fgOnWay(i, "最新版本") Then
                    fgOnWay.SetCellStyle(i, fgOnWay.Cols("版本").Index, fgOnWay.Styles("PS_Ver_Err"))
                End If
            End If
        Next

        '冻结比例切换列
        fgOnWay.AllowFreezing = AllowFreezingEnum.Both
        ' Freezes the descriptive columns so they stay visible while the delivery columns scroll.
        fgOnWay.Cols.Frozen = fgOnWay.Cols("最新版本").Index

        '图片
        Set_Cell_Product_Image(fgOnWay)

        '个人化配置
        Set_UserStyle(fgOnWay, "PS_ID,产品通称,名称,客户零件号,版本,最新版本")
    End Sub

    Private Sub fgOnWay_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgOnWay.EnterCell
        '到货批次--
        fgOnWay_EnterCell_Arrive()
    End Sub

    Private Sub fgOnWay_EnterCell_Arrive()
        '显示到货批次
        If fgOnWay.DataSource Is Nothing OrElse fgOnWay.Col <= 0 Then Exit Sub
        ' Only the per-delivery columns carry a Delivery_ID in UserData. Descriptive and total
        ' columns fail the IsNumeric test.
        Dim objIDDelivery As Object = fgOnWay.Cols(fgOnWay.Col).UserData
        If IsNumeric(objIDDelivery) Then
            Dim IDDelivery As Long = CType(objIDDelivery, Long)
            ' Of each delivery triple, only the receipt column proceeds.
            If Not fgOnWay(1, fgOnWay.Col) = "入库" Then Exit Sub '只处理第二行为入库的列
            If Not (New t_Account_Delivery).IDExist(IDDelivery) Then Exit Sub

            ' Rows without a numeric PS_ID, such as the total row, are skipped.
            If Not IsNumeric(fgOnWay(fgOnWay.Row, "PS_ID")) Then Exit Sub
            Dim PS_ID As Integer = fgOnWay(fgOnWay.Row, "PS_ID")

            '入库批次Ac
            Dim dtArrive As DataTable = DataControl.DC.GetTable("Select Ac_Date As 入库日期, AcLotNo As 批次号, LotID, Ac_Quantity As 入库数量 " & _
                                                 " From " & iBook.Ac_Table & " As AC " & _
                                                 " Where Ac.Delivery_ID=" & IDDelivery & _
                                                 " And PS_ID=" & PS_ID, True)
            Dim listLotID As List(Of Long) = DataControl.DC.Get_Distinct_Long_IDs(dtArrive, "LotID")
            ' Outflows of the received lots are the signed movements below zero, so OutQ values
            ' are negative.
            Dim dtAcOut As DataTable = DataControl.DC.GetTable("Select Ac_Date, LotID, Ac_IO*Ac_Quantity As OutQ From " & iBook.Ac_Table & " Where LotID In " & _
                                                               DataControl.DC.SQL_Get_List_For_In(listLotID) & _
                                                               " And Ac_IO*Ac_Quantity<0 " & _
                                                               " Order By Ac_Date ", True)

            ' Adds one column per distinct outflow date, in ascending order, named by the short
            ' date string.
            Dim listDate As List(Of Object) = DataControl.DC.Find_In_Table_All_Distinct_Object(dtAcOut, "Ac_Date", "Ac_Date Asc")
            For i As Integer = 0 To listDate.Count - 1
                Dim AcDate As Date = listDate(i)
                DataControl.DC.Build_DataTable_Add_Column(dtArrive, AcDate.ToShortDateString, "System.Int32", Nothing)
            Next
            For j As Integer = 0 To dtAcOut.Rows.Count - 1
                Dim LotID As Long = dtAcOut.Rows(j).Item("LotID")
                Dim AcDate As Date = dtAcOut.Rows(j).Item("Ac_Date")

                ' Each outflow is added to the receipt row of its lot. For example, outflows of -5
                ' and -3 for the same lot and date show as -8.
                Dim row As DataRow = DataControl.DC.Find_In_Table_First_Row(dtArrive, "LotID", LotID)
                If Not row Is Nothing Then
                    ' Rows for the same lot and date are added together.
                    row.Item(AcDate.ToShortDateString) = DataControl.DC.Isnull(row.Item(AcDate.ToShortDateString), 0) + dtAcOut.Rows(j).Item("OutQ")
                End If
            Next

            ' The grid shows each receipt lot with its date, lot number and quantity, followed by
            ' its outflows per date.
            Me.dgvInDetail.DataSource = dtArrive

            DataControl.AA.DV_Hide_Columns(Me.dgvInDetail, "LotID", False)
        End If

    End Sub

    Private Sub Show_fgOnWay_Current_Cell_Info()
        ' Exits unless a data row and a non-header column are current and the grid has a PS_ID
        ' column.
        If fgOnWay.DataSource Is Nothing OrElse fgOnWay.Col <= 0 OrElse fgOnWay.Row < fgOnWay.Rows.Fixed OrElse Not fgOnWay.Cols.Contains("PS_ID") Then Exit Sub
        Dim msg As String
        msg = "当前行: " & "PS_ID=" & fgOnWay(fgOnWay.Row, "PS_ID") & _
           " 客户零件号=" & fgOnWay(fgOnWay.Row, "客户零件号")
    End Sub

    ''' <summary>
    ''' 在途账面-Loacte NO
    ''' </summary>
    Private Sub btnfgOnway_locate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnfgOnway_locate.Click
        '搜索
        cfg_Search(fgOnWay, txtfgOnway_Locate.Text.Trim)
    End Sub
#End Region

End Class
