' Checks the sales report's summary cells against detail data, flags suspect prices and balances,
' and builds a live table of excess stock per customer and part. Each CheckSum_ method takes one
' grid row: it reads CF_ID (and PS_ID for quantity checks), gets a detail table, sums one column
' with DataTable.Compute, and compares that sum with the row's summary cell. Only a gap of 1 or
' more calls SetDetailSumNotMatchStyle. The grids fgMR and fgReport, and the period fields Ye and
' Mo, are shared state. Real_Time_Stat_Inv_Too_Much sets Ye and Mo, and MarkNotMatchInvoiceNot
' reads them, so the period must be set before that check runs.
Imports C1.Win.C1FlexGrid

Partial Public Class SaleReport_ByCF

    ' Public Property fgReport As C1FlexGrid  ' repeat; declared in SaleReport_ByCF.vb

#Region " 验证单元格 "

#Region " 验证本月入库汇总核验数据 "

    ''' <summary>
    ''' Checks the cumulative inbound cell of row Ri against the sum of 数量 in
    ''' GetDetail_SetIn_Accu(CF_ID, PS_ID). The row must hold CF_ID and PS_ID values that convert to
    ''' Integer.
    ''' </summary>
    Private Sub CheckSum_Accu_SetIn(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim PS_ID As Integer = fgMR.Item(Ri, "PS_ID")

        Dim ColIndex As Integer
        Dim vdt_DataToCheck As DataTable

        Dim IsCheckPass As Boolean = False

        ' 获取当前总数列位置
        ColIndex = fgMR.Cols("累计入库").Index

        ' 获取验证数据
        vdt_DataToCheck = GetDetail_SetIn_Accu(CF_ID, PS_ID)

        ' 当验证值为0 验证表没有数据
        If (IsDBNull(fgMR.Item(Ri, ColIndex)) OrElse fgMR.Item(Ri, ColIndex) = 0) And (vdt_DataToCheck Is Nothing OrElse vdt_DataToCheck.Rows.Count = 0) Then
            ' A blank or zero cell with a Nothing or empty detail table counts as a match.
            ' Returning here also keeps Compute from being called on a Nothing table.
            IsCheckPass = True
            Exit Sub
        End If

        ' 获取验证值 比较值
        Dim CheckData As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, ColIndex), 0)
        ' Compute with an empty filter sums every detail row. A sum over zero rows comes back as
        ' DBNull, so a zero cell with no detail ends up compared with 0.
        Dim CompareData As Decimal = DataControl.DC.Isnull(vdt_DataToCheck.Compute("Sum(数量)", ""), 0)

        ' 为了消除小数位数不精确产生的误差 验证时 无需验证相差1以内的
        If Math.Abs(CheckData - CompareData) >= 1 Then
            ' The gap uses >= 1. Cell 100.4 against detail 99.6 differs by 0.8 and passes, but
            ' cell 101 against detail 100 differs by exactly 1 and is marked.
            IsCheckPass = False
        Else
            IsCheckPass = True
            ' Every passing path exits here, so the style call below runs only on a mismatch.
            Exit Sub
        End If

        ' 验证不通过 则标识单元格
        If Not IsCheckPass Then SetDetailSumNotMatchStyle(Ri, ColIndex)

    End Sub

#End Region

#Region " 验证累计出库汇总核验数据 "

    ''' <summary>
    ''' Same check as CheckSum_Accu_SetIn, applied to the cumulative outbound cell and the detail
    ''' from GetDetail_SetOut_Accu(CF_ID, PS_ID).
    ''' </summary>
    Private Sub CheckSum_Accu_SetOut(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim PS_ID As Integer = fgMR.Item(Ri, "PS_ID")

        Dim ColIndex As Integer
        Dim vdt_DataToCheck As DataTable

        Dim IsCheckPass As Boolean = False

        ' 获取当前总数列位置
        ColIndex = fgMR.Cols("累计出库").Index

        ' 获取验证数据
        vdt_DataToCheck = GetDetail_SetOut_Accu(CF_ID, PS_ID)

        ' 当验证值为0 验证表没有数据
        If (IsDBNull(fgMR.Item(Ri, ColIndex)) OrElse fgMR.Item(Ri, ColIndex) = 0) And (vdt_DataToCheck Is Nothing OrElse vdt_DataToCheck.Rows.Count = 0) Then
            IsCheckPass = True
            ' Same early pass as the inbound check: an empty cell with no detail rows is accepted
            ' before Compute is reached.
            Exit Sub
        End If

        ' 获取验证值 比较值
        Dim CheckData As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, ColIndex), 0)
        Dim CompareData As Decimal = DataControl.DC.Isnull(vdt_DataToCheck.Compute("Sum(数量)", ""), 0)

        ' 为了消除小数位数不精确产生的误差 验证时 无需验证相差1以内的
        If Math.Abs(CheckData - CompareData) >= 1 Then
            IsCheckPass = False
        Else
            IsCheckPass = True
            Exit Sub
        End If

        ' 验证不通过 则标识单元格
        If Not IsCheckPass Then SetDetailSumNotMatchStyle(Ri, ColIndex)

    End Sub

#End Region

#Region " 验证本月出库金额汇总是否和明细一致 "

    ''' <summary>
    ''' Compares the monthly outbound value summary with the sum of 本月出库金额 over the grid's own
    ''' DataSource rows for the same CF_ID. The summary is a per-customer total repeated on each of
    ''' that customer's rows. DataSource must be a DataTable for the assignment to work.
    ''' </summary>
    Private Sub CheckSum_Inv_Out_Value_Sum(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim ColIndex As Integer
        Dim vdt_DataToCheck As DataTable

        Dim IsCheckPass As Boolean = False

        ' 获取当前总数列位置
        ColIndex = fgMR.Cols("本月出库金额汇总").Index

        ' 获取验证数据
        vdt_DataToCheck = fgMR.DataSource

        ' 获取验证值 比较值
        Dim CheckData As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, ColIndex), 0)
        ' CF_ID is an Integer, so the filter reads like "CF_ID=5". For example, rows for customer
        ' 5 with 300 and 200 give 500, and the summary cell must be within 1 of that.
        Dim CompareData As Decimal = DataControl.DC.Isnull(vdt_DataToCheck.Compute("Sum(本月出库金额)", "CF_ID=" & CF_ID), 0)

        ' 为了消除小数位数不精确产生的误差 验证时 无需验证相差1以内的
        If Math.Abs(CheckData - CompareData) >= 1 Then
            IsCheckPass = False
        Else
            IsCheckPass = True
            Exit Sub
        End If

        ' 验证不通过 则标识单元格
        If Not IsCheckPass Then SetDetailSumNotMatchStyle(Ri, ColIndex)

    End Sub

#End Region

#Region " 验证累计出库金额汇总是否和明细一致 "

    ''' <summary>
    ''' Compares the cumulative outbound value with the sum of 金额 from
    ''' GetDetail_SetOut_Value_Accu(CF_ID), keyed by customer only. There is no early exit, so that
    ''' call must return a table rather than Nothing.
    ''' </summary>
    Private Sub CheckSum_Accu_Inv_Out_Value_Sum(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim ColIndex As Integer
        Dim vdt_DataToCheck As DataTable

        Dim IsCheckPass As Boolean = False

        ' 获取当前总数列位置
        ColIndex = fgMR.Cols("累计出库金额").Index

        ' 获取验证数据
        vdt_DataToCheck = GetDetail_SetOut_Value_Accu(CF_ID)

        ' 获取验证值 比较值
        Dim CheckData As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, ColIndex), 0)
        ' A detail table with no rows gives a DBNull sum here, so a blank or zero cell with no
        ' detail is still compared with no value.
        Dim CompareData As Decimal = DataControl.DC.Isnull(vdt_DataToCheck.Compute("Sum(金额)", ""), 0)

        ' 为了消除小数位数不精确产生的误差 验证时 无需验证相差1以内的
        If Math.Abs(CheckData - CompareData) >= 1 Then
            IsCheckPass = False
        Else
            IsCheckPass = True
            Exit Sub
        End If

        ' 验证不通过 则标识单元格
        If Not IsCheckPass Then SetDetailSumNotMatchStyle(Ri, ColIndex)

    End Sub

#End Region

#Region " 验证累计结算数量汇总是否和明细一致 "

    ''' <summary>
    ''' Compares the cumulative invoiced quantity with the sum of 开票数量 from
    ''' GetDetail_Invoiced_Accu(CF_ID, PS_ID). It has no empty-table shortcut, so the detail call
    ''' must return a table.
    ''' </summary>
    Private Sub CheckSum_Accu_Invo_Qty(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")
        Dim PS_ID As Integer = fgMR.Item(Ri, "PS_ID")

        Dim ColIndex As Integer
        Dim vdt_DataToCheck As DataTable

        Dim IsCheckPass As Boolean = False

        ' 获取当前总数列位置
        ColIndex = fgMR.Cols("累计结算数量").Index

        ' 获取验证数据
        vdt_DataToCheck = GetDetail_Invoiced_Accu(CF_ID, PS_ID)

        ' 获取验证值 比较值
        Dim CheckData As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, ColIndex), 0)
        Dim CompareData As Decimal = DataControl.DC.Isnull(vdt_DataToCheck.Compute("Sum(开票数量)", ""), 0)

        ' 为了消除小数位数不精确产生的误差 验证时 无需验证相差1以内的
        If Math.Abs(CheckData - CompareData) >= 1 Then
            IsCheckPass = False
        Else
            IsCheckPass = True
            Exit Sub
        End If

        ' 验证不通过 则标识单元格
        If Not IsCheckPass Then SetDetailSumNotMatchStyle(Ri, ColIndex)

    End Sub


#End Region

#Region " 验证累计结算金额汇总是否和明细一致 "

    ''' <summary>
    ''' Compares the cumulative invoiced value summary with the sum of 含税金额 from
    ''' GetDetail_Invoiced_Value_Accu(CF_ID), per customer.
    ''' </summary>
    Private Sub CheckSum_Accu_Invo_Value(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim ColIndex As Integer
        Dim vdt_DataToCheck As DataTable

        Dim IsCheckPass As Boolean = False

        ' 获取当前总数列位置
        ColIndex = fgMR.Cols("累计结算金额汇总").Index

        ' 获取验证数据
        vdt_DataToCheck = GetDetail_Invoiced_Value_Accu(CF_ID)

        ' 获取验证值 比较值
        Dim CheckData As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, ColIndex), 0)
        Dim CompareData As Decimal = DataControl.DC.Isnull(vdt_DataToCheck.Compute("Sum(含税金额)", ""), 0)

        ' 为了消除小数位数不精确产生的误差 验证时 无需验证相差1以内的
        If Math.Abs(CheckData - CompareData) >= 1 Then
            IsCheckPass = False
        Else
            IsCheckPass = True
            Exit Sub
        End If

        ' 验证不通过 则标识单元格
        If Not IsCheckPass Then SetDetailSumNotMatchStyle(Ri, ColIndex)

    End Sub

#End Region

#Region " 验证累计回款合计是否和明细一致 "

    ''' <summary>
    ''' Compares the cumulative payment cell with the sum of 金额 from GetDetail_Pay_Accu(CF_ID), per
    ''' customer.
    ''' </summary>
    Private Sub CheckSum_Accu_Pay(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim ColIndex As Integer
        Dim vdt_DataToCheck As DataTable

        Dim IsCheckPass As Boolean = False

        ' 获取当前总数列位置
        ColIndex = fgMR.Cols("累计回款").Index

        ' 获取验证数据
        vdt_DataToCheck = GetDetail_Pay_Accu(CF_ID)

        ' 获取验证值 比较值
        Dim CheckData As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, ColIndex), 0)
        Dim CompareData As Decimal = DataControl.DC.Isnull(vdt_DataToCheck.Compute("Sum(金额)", ""), 0)

        ' 为了消除小数位数不精确产生的误差 验证时 无需验证相差1以内的
        If Math.Abs(CheckData - CompareData) >= 1 Then
            IsCheckPass = False
        Else
            IsCheckPass = True
            Exit Sub
        End If

        ' 验证不通过 则标识单元格
        If Not IsCheckPass Then SetDetailSumNotMatchStyle(Ri, ColIndex)

    End Sub

#End Region

#Region " 验证累计罚款是否和明细一致 "

    ''' <summary>
    ''' Compares the 累计三包 column with the sum of 金额 from GetDetail_Punish_Accu(CF_ID), using the
    ''' same 1-unit tolerance as the other checks.
    ''' </summary>
    Private Sub CheckSum_Accu_Punish(ByVal Ri As Integer)
        Dim CF_ID As Integer = fgMR.Item(Ri, "CF_ID")

        Dim ColIndex As Integer
        Dim vdt_DataToCheck As DataTable

        Dim IsCheckPass As Boolean = False

        ' 获取当前总数列位置
        ColIndex = fgMR.Cols("累计三包").Index

        ' 获取验证数据
        vdt_DataToCheck = GetDetail_Punish_Accu(CF_ID)

        ' 获取验证值 比较值
        Dim CheckData As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, ColIndex), 0)
        Dim CompareData As Decimal = DataControl.DC.Isnull(vdt_DataToCheck.Compute("Sum(金额)", ""), 0)

        ' 为了消除小数位数不精确产生的误差 验证时 无需验证相差1以内的
        If Math.Abs(CheckData - CompareData) >= 1 Then
            IsCheckPass = False
        Else
            IsCheckPass = True
            Exit Sub
        End If

        ' 验证不通过 则标识单元格
        If Not IsCheckPass Then SetDetailSumNotMatchStyle(Ri, ColIndex)

    End Sub

#End Region

#Region " 根据统计字段名调用统计函数 "

    ''' <summary>
    ''' Finds a public instance method by name, ignoring case, and calls it with CF_ID and PS_ID. An
    ''' unknown name leaves GetMethod returning Nothing, so Invoke throws. A name with several
    ''' overloads throws AmbiguousMatchException. Any result that is not a DataTable, including
    ''' Nothing, is returned as Nothing.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim Val_Ret As Object
        Val_Ret = Me.GetType.GetMethod(FuncName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase).Invoke(Me, New Object() {CF_ID, PS_ID})

        If TypeOf Val_Ret Is DataTable Then
            Return Val_Ret
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Single-argument form of the name lookup above: the target method must take one parameter
    ''' that accepts CF_ID. A non-DataTable result again becomes Nothing.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        Dim Val_Ret As Object
        Val_Ret = Me.GetType.GetMethod(FuncName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase).Invoke(Me, New Object() {CF_ID})

        If TypeOf Val_Ret Is DataTable Then
            Return Val_Ret
        Else
            Return Nothing
        End If
    End Function

#End Region

#End Region

#Region " 标识无效单价 "

    ''' <summary>
    ''' Marks a tax-inclusive price as obsolete when the price table has no usable current price for
    ''' that customer and part. The price table is loaded once, before the loop, rather than once
    ''' per row.
    ''' </summary>
    Sub MarkObsoletePrice()
        If Not fgReport.Cols.Contains("单价含税") Then Return
        Dim vdt_Price As DataTable = DataControl.DC.GetTable(SQL_Get_Price(), True)
        Dim ColIndex As Integer = fgReport.Cols("单价含税").Index
        Dim Ri As Integer

        For Ri = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
            Dim PS_ID As Integer = fgReport.Item(Ri, "PS_ID")
            Dim CF_ID As Integer = fgReport.Item(Ri, "CF_ID")

            ' Rows whose price cell is blank, zero or negative are skipped, so only prices
            ' actually shown can be marked.
            If DataControl.DC.Isnull(fgReport.Item(Ri, ColIndex), 0) <= 0 Then Continue For

            Dim Price As Decimal = Get_PS_Price(vdt_Price, CF_ID, PS_ID)
            ' A lookup at or below 0.001, including 0, counts as no current price. A row showing
            ' 12.5 whose lookup returns 0 gets the ObsoletePrice style.
            If Price <= 0.001 Then
                fgMR.SetCellStyle(Ri, ColIndex, "ObsoletePrice")
            End If

        Next
    End Sub


#End Region

#Region " 标识结算时数量金额不匹配 欠票数量与退数量不匹配 "

    ''' <summary>
    ''' Runs two independent checks, each only when its columns exist: quantity times price against
    ''' amount, then the settlement balance equation.
    ''' </summary>
    Sub MarkNotMatchInvoiceNot()
        If fgReport.Cols.Contains("结算数量") And fgReport.Cols.Contains("单价含税") And fgReport.Cols.Contains("金额") Then
            Dim ColIndex = fgMR.Cols("金额").Index
            For Ri As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
                Dim Qty As Object = fgReport.Item(Ri, "结算数量")
                Dim Price As Object = fgReport.Item(Ri, "单价含税")
                Dim Value As Object = fgReport.Item(Ri, "金额")

                ' Only rows with all three values positive are tested. The late-bound Object
                ' product is compared with a tolerance above 1. For example, 10 × 2.35 = 23.5
                ' against an amount of 23 passes, but against 25 it gets CalErr.
                If DataControl.DC.Isnull(Price, 0) > 0 And DataControl.DC.Isnull(Qty, 0) > 0 And DataControl.DC.Isnull(Value, 0) > 0 Then
                    If Math.Abs(Qty * Price - Value) > 1 Then
                        fgMR.SetCellStyle(Ri, ColIndex, "CalErr")
                    End If
                End If
            Next
        End If

        ' 本月未开票数量 + 退数量 = 本月结余 
        If fgReport.Cols.Contains("累计结算数量") And fgReport.Cols.Contains("期初未结算数量") And fgReport.Cols.Contains("结算本月结余") And fgReport.Cols.Contains("累计出库") Then
            ' The refund quantities come from the Ye and Mo fields, so they reflect whichever
            ' period was last stored there.
            Dim vdt_Not_Invoiced_Refund_Qty As DataTable = DataControl.DC.GetTable(SQL_Not_Invoiced_Refund_Qty(Ye, Mo), True)
            Dim ColIndex = fgReport.Cols("结算本月结余").Index
            For Ri As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
                Dim PS_ID As Integer = fgReport.Item(Ri, "PS_ID")
                Dim CF_ID As Integer = fgReport.Item(Ri, "CF_ID")

                Dim Bef_Invoiced_Qty As Decimal = DataControl.DC.Isnull(fgReport.Item(Ri, "期初未结算数量"), 0)
                Dim Out_Qty As Decimal = DataControl.DC.Isnull(fgReport.Item(Ri, "累计出库"), 0)

                Dim Accu_Invoiced_Qty As Decimal = DataControl.DC.Isnull(fgReport.Item(Ri, "累计结算数量"), 0)
                Dim Remain_Qty As Decimal = DataControl.DC.Isnull(fgReport.Item(Ri, "结算本月结余"), 0)

                ' The refund quantity is matched on both CF_ID and PS_ID. Rows with no refund
                ' entry go through the same Isnull wrapper with 0 as the default.
                Dim Refund_Qty As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(vdt_Not_Invoiced_Refund_Qty, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)

                ' Opening + cumulative outbound + refund − cumulative invoiced should equal the
                ' remainder. For example, 100 + 50 + 5 − 120 = 35 against a remainder of 33
                ' differs by 2, so the cell is marked and annotated.
                If Math.Abs((Bef_Invoiced_Qty + Out_Qty + Refund_Qty) - Accu_Invoiced_Qty - Remain_Qty) > 1 Then
                    fgMR.SetCellStyle(Ri, ColIndex, "CalErr")
                    Dim Notes As String = "期初数 " & Format(Bef_Invoiced_Qty, "###,###,###,###,###,##0.##") & " + 累计销售出库 " & DataControl.DC.FormatDot2(Out_Qty) & " + 退货 " & Format(Refund_Qty, "###,###,###,###,###,##0.##") & " - 累计开票 " & DataControl.DC.FormatDot2(Accu_Invoiced_Qty) & " = " & DataControl.DC.FormatDot2(Bef_Invoiced_Qty + Out_Qty + Refund_Qty - Accu_Invoiced_Qty) & " <> 结算结余 " & DataControl.DC.FormatDot2(Remain_Qty)
                    ' The note lists each term and the computed result next to the remainder, and
                    ' is stored as the cell's UserData.
                    Dim CN As New CellNotesVB.CellNote(Notes)
                    fgMR.SetUserData(Ri, ColIndex, CN)
                End If

            Next
        End If
    End Sub
#End Region

#Region " 实时统计欠票过多 "
    ''' <summary>
    ''' Builds one row per customer and part: month outbound, month-end balance, required stock and
    ''' any excess with its value and penalty. Setting Ye and Mo first matters because SQL_OnWay_V2
    ''' takes them and the other SQL builders may rely on the same period fields.
    ''' </summary>
    Public Function Real_Time_Stat_Inv_Too_Much(ByVal Y As Integer, ByVal M As Integer) As DataTable
        Ye = Y
        Mo = M
        Dim vdt_GR As DataTable = DataControl.DC.GetTable(SQL_Inv(), True)
        Dim vdt_In_Out As DataTable = DataControl.DC.GetTable(SQL_In_Out(), True)
        Dim vdt_Accu_Invoice As DataTable = DataControl.DC.GetTable(SQL_OnWay_V2(Ye, Mo), True)
        Dim vdt_Price As DataTable = DataControl.DC.GetTable(SQL_Get_Price(), True)
        Dim vdt_OlderPrice As DataTable = DataControl.DC.GetTable(SQL_Get_OldPrice(), True)

        ' A Top 0 query returns no rows, only the column set. The 0.01 and 0.0 literals give the
        ' price and rate columns a non-integer type so fractional values fit.
        Dim vdt_V = DataControl.DC.GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, 0 As 本月结余, 0 As 本月出库, 0 As 日装车量, 0 As 天数, 0 As 公司要求库存, 0 As 库存超出数量,0.0 As 单价含税, 0.0 As 库存超出金额, 0.01 As 超出率, 0.0 As 库存超出罚款额 ", True)

        ' The customer and part ID lists are built from the union of the three quantity tables.
        ' They then limit the program metadata query to just those IDs.
        Dim lst_CF As Generic.List(Of Long) = GetCFList(New DataTable() {vdt_GR, vdt_Accu_Invoice, vdt_In_Out})
        Dim lst_PS As Generic.List(Of Long) = GetPSList(New DataTable() {vdt_GR, vdt_Accu_Invoice, vdt_In_Out})

        Dim vdt_Program As DataTable = DataControl.DC.GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version  From PS_Version  " & _
                                                               "Inner Join Product On Product.Product_ID=PS_Version.Product_ID  " & _
                                                               "Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID  " & _
                                                               "Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID  " & _
                                                               "Inner Join Program On Program.Program_ID=Pm_PD.Program_ID  " & _
                                                               "Where PS_Version.PS_ID In " & DataControl.DC.SQL_Get_List_For_In(lst_PS) & " And Cu_Pm.CF_ID In " & DataControl.DC.SQL_Get_List_For_In(lst_CF), True)

        For Each CF_ID As Long In lst_CF
            ' Only the parts that appear for this customer in the three tables get a row.
            Dim lst_Filter_PS As Generic.List(Of Long) = GetCF_PSList(CF_ID, New DataTable() {vdt_GR, vdt_Accu_Invoice, vdt_In_Out})

            Dim C As New ERP.t_Customer_Facility(CF_ID)
            For Each PS_ID As Long In lst_Filter_PS
                Dim DR As DataRow = vdt_V.NewRow
                Dim PS_Row As DataRow = DataControl.DC.Find_In_Table_First_Row(vdt_Program, "PS_ID", PS_ID)

                ' If a part is missing from the program query, its fields are loaded through
                ' ERP.t_Ps_Version instead. No is left unset, and 天数 is 0, so the required stock
                ' for that row becomes 0.
                If Not PS_Row Is Nothing Then
                    DR("CF_ID") = CF_ID
                    DR("客户") = C.f_CF_Chinese_Name
                    DR("项目") = PS_Row("Program_Name")
                    DR("No") = PS_Row("NO")
                    DR("Product_ID") = PS_Row("Product_ID") '' 2015-12-07 原因: 同一物料号多编码
                    DR("PS_ID") = PS_ID
                    DR("名称") = PS_Row("Product_Chinese_Name")
                    DR("编码") = PS_Row("Abb")
                    DR("客户图号") = PS_Row("Product_PartNo")
                    DR("版本") = PS_Row("PS_Version")
                    DR("天数") = DataControl.DC.Isnull(C.f_OutInvDays, 0)
                Else
                    Dim PS As New ERP.t_Ps_Version(PS_ID)
                    DR("CF_ID") = CF_ID
                    DR("客户") = C.f_CF_Chinese_Name
                    DR("项目") = PS.Product.Program.f_Program_Name
                    DR("Product_ID") = PS.f_Product_ID '' 2015-12-07 原因: 同一物料号多编码
                    DR("PS_ID") = PS_ID
                    DR("名称") = PS.Product.f_Product_Chinese_Name
                    DR("编码") = PS.Product.f_Abb
                    DR("客户图号") = PS.Product.f_Product_PartNo
                    DR("版本") = PS.f_PS_Version
                    DR("天数") = 0
                End If

                Dim Product_ID As Integer = DR("Product_ID")

                ' The price lookup also receives the older price table and Product_ID along with
                ' CF_ID and PS_ID.
                Dim Price As Decimal = Get_PS_Price(vdt_Price, vdt_OlderPrice, CF_ID, PS_ID, Product_ID)

                ' With a zero price, 单价含税 stays DBNull. Any excess value and penalty below then
                ' come out as 0.
                If Price <> 0 Then DR("单价含税") = Price
                DR("超出率") = 0.01

                Dim SetOut As Decimal = DataControl.DC.Find_In_Table_Qty(vdt_In_Out, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "SetOut")
                Dim SetOutBack As Decimal = DataControl.DC.Find_In_Table_Qty(vdt_In_Out, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "BackOut")
                ' The month outbound is normal outbound plus the BackOut quantity.
                Dim Out As Decimal = SetOut + SetOutBack
                DR("本月出库") = Out

                Dim InvoQty As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(vdt_Accu_Invoice, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "Qty"), 0)

                Dim GoodQty As Decimal = DataControl.DC.Find_In_Table_Qty(vdt_GR, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "GoodQty")
                Dim NGQty As Decimal = DataControl.DC.Find_In_Table_Qty(vdt_GR, "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, "NGQty")

                ' The balance counts good stock, NG stock and the on-way invoice quantity
                ' together.
                Dim InvQty As Decimal = GoodQty + NGQty + InvoQty

                DR("本月结余") = InvQty

                ' The daily quantity is month outbound over 26, rounded by Convert.ToInt32 to the
                ' nearest even integer on ties. For example, 520 gives 20, 7 days gives a required
                ' 140, and a balance of 200 gives an excess of 60.
                Dim IN_DayMake As Integer = Convert.ToInt32(Out / 26)
                Dim Days As Integer = DR("天数")

                DR("日装车量") = IN_DayMake
                DR("公司要求库存") = Days * IN_DayMake

                ' Continuing that example at price 10, the excess value is 600 and the penalty at
                ' the 0.01 rate is 6. Rows not above the requirement leave the three excess
                ' columns DBNull.
                If InvQty > Days * IN_DayMake Then

                    Dim Too_Much As Integer = Convert.ToInt32(InvQty - Days * IN_DayMake)

                    DR("库存超出数量") = Too_Much
                    DR("库存超出金额") = Too_Much * Price
                    DR("库存超出罚款额") = Too_Much * Price * DR("超出率")

                End If

                vdt_V.Rows.Add(DR)
            Next

        Next

        ' The four listed quantity columns are passed to CleanZero once, after every row has been
        ' added.
        DataControl.DC.CleanZero(vdt_V, "本月结余,本月出库,日装车量,公司要求库存")

        Return vdt_V
    End Function
#End Region

End Class
