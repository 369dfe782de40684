' Checks, one grid row at a time, whether a total shown in a column of the fgCF grid agrees with
' the sum of its detail records. When the two differ by 1 or more, it passes the row and column to
' SetDetailSumNotMatchStyle. Most checks read CF_ID (and some PS_ID) from the row, fetch a detail
' DataTable through a GetDetail_ method, and total one of its columns with DataTable.Compute.
' CheckSum_Not_Invo_Value_Sum and CheckSum_Inv_Out_Value_Sum instead total a column over the
' grid's own DataSource rows that share the row's CF_ID. Exe_Query_By_Func_Name lets callers reach
' a query method by its name through reflection.
Imports System.Math
Imports C1.Win.C1FlexGrid
Imports DataControl
Partial Public Class SaleReport2018_AW
#Region "校验明细和总数"
    ''' <summary>
    ''' Compares the row's 结算本月结余 cell with the 未开票数 total of the rows that GetDetail_NotInvoiced
    ''' returns for the row's CF_ID and PS_ID.
    ''' </summary>
    Private Sub CheckSum_Not_Invo_M(ByVal Ri As Integer)'校验未开票本月结余
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim CF_Not_Invo_M As Integer
        Dim dt_Detail As DataTable
        Dim Is_Pass As Boolean = False
        ' The column is located by name, and the same index is used both to read the cell and in
        ' the styling call, so both refer to one column.
        CF_Not_Invo_M = fgCF.Cols("结算本月结余").Index
        dt_Detail = GetDetail_NotInvoiced(CF_ID, PS_ID)
        ' When the cell is DBNull or 0 and there are no detail rows, there is nothing to check and
        ' the method returns without styling. OrElse keeps a DBNull cell from reaching the = 0
        ' comparison. A zero cell with detail rows, or a non-zero cell, goes on to the sum
        ' comparison.
        If (IsDBNull(fgCF(Ri, CF_Not_Invo_M)) OrElse fgCF(Ri, CF_Not_Invo_M) = 0) And (dt_Detail Is Nothing OrElse dt_Detail.Rows.Count = 0) Then
            Is_Pass = True
            Exit Sub
        End If
        Dim Sum_Amount As Decimal = DC.Isnull(fgCF(Ri, CF_Not_Invo_M), 0)
        ' Compute with an empty filter totals 未开票数 over every row of the detail table, and the
        ' result goes through DC.Isnull with 0 like the cell value above.
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detail.Compute("Sum(未开票数)", ""), 0)
        ' Tolerance is one unit. A cell of 100.40 against a detail total of 99.60 differs by 0.80
        ' and returns here, while 100 against 98.90 differs by 1.10 and is flagged. Abs comes from
        ' the System.Math import.
        If Abs(Sum_Amount - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        ' Only a difference of at least 1 reaches this point, because the passing branch exits
        ' above, so the styling call runs every time control gets here.
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Not_Invo_M)
        End If
    End Sub
    ''' <summary>
    ''' Checks a summary column against the grid itself rather than a detail query. The row's 结余金额汇总
    ''' must match the sum of 结余金额 over all grid rows sharing its CF_ID, this row included.
    ''' </summary>
    Private Sub CheckSum_Not_Invo_Value_Sum(ByVal Ri As Integer)'校验未开票金额汇总
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim CF_Not_Invo_Value As Integer
        Dim dt_Pass As DataTable
        Dim Is_Pass As Boolean = False
        CF_Not_Invo_Value = fgCF.Cols("结余金额汇总").Index
        ' Assigning DataSource to a DataTable variable assumes the grid is bound to a DataTable.
        dt_Pass = fgCF.DataSource
        Dim Amount_Sum As Decimal = DC.Isnull(fgCF(Ri, CF_Not_Invo_Value), 0)
        ' For example, if the rows for CF_ID 7 hold 结余金额 300 and 200, Compute returns 500. A 汇总
        ' cell of 500.5 then passes, while 498 is flagged. The filter text is built by
        ' concatenating the integer CF_ID.
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Pass.Compute("Sum(结余金额)", "CF_ID=" & CF_ID), 0)
        If Abs(Amount_Sum - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Not_Invo_Value)
        End If
    End Sub

    ''' <summary>
    ''' Matches 应收款上月结余 against the 未支付金额 total from GetDetail_NotPayLM. Only CF_ID is passed, so
    ''' PS_ID plays no part in this check.
    ''' </summary>
    Private Sub CheckSum_PayLeft_LM(ByVal Ri As Integer)'校验应收款上月结余
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim CF_PayAmount_LM As Integer
        Dim dt_Detail As DataTable
        Dim Is_Pass As Boolean = False
        CF_PayAmount_LM = fgCF.Cols("应收款上月结余").Index
        dt_Detail = GetDetail_NotPayLM(CF_ID)
        ' This uses the same empty-case shortcut as CheckSum_Not_Invo_M: an empty or zero cell
        ' with no detail rows returns unstyled.
        If (IsDBNull(fgCF(Ri, CF_PayAmount_LM)) OrElse fgCF(Ri, CF_PayAmount_LM) = 0) And (dt_Detail Is Nothing OrElse dt_Detail.Rows.Count = 0) Then
            Is_Pass = True
            Exit Sub
        End If
        Dim Sum_Amount As Decimal = DC.Isnull(fgCF(Ri, CF_PayAmount_LM), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detail.Compute("Sum(未支付金额)", ""), 0)
        If Abs(Sum_Amount - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_PayAmount_LM)
        End If
    End Sub
    ''' <summary>
    ''' 本月票额 is checked against the 金额 total of GetDetail_Invoiced for the row's CF_ID.
    ''' </summary>
    Private Sub CheckSum_Inv_Value(ByVal Ri As Integer)'校验本月开票金额
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim CF_Inv_Value As Integer
        Dim dt_Detail As DataTable
        Dim Is_Pass As Boolean = False
        CF_Inv_Value = fgCF.Cols("本月票额").Index
        dt_Detail = GetDetail_Invoiced(CF_ID)
        If (IsDBNull(fgCF(Ri, CF_Inv_Value)) OrElse fgCF(Ri, CF_Inv_Value) = 0) And (dt_Detail Is Nothing OrElse dt_Detail.Rows.Count = 0) Then
            Is_Pass = True
            Exit Sub
        End If
        Dim Sum_Amount As Decimal = DC.Isnull(fgCF(Ri, CF_Inv_Value), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detail.Compute("Sum(金额)", ""), 0)
        If Abs(Sum_Amount - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Inv_Value)
        End If
    End Sub
    ''' <summary>
    ''' The 转账 column is checked against the 金额 total of GetDetail_Cash, keyed by CF_ID alone.
    ''' </summary>
    Private Sub CheckSum_Pay_Cash(ByVal Ri As Integer)'校验转账
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim CF_Pay_Cash As Integer
        Dim dt_Detail As DataTable
        Dim Is_Pass As Boolean = False
        CF_Pay_Cash = fgCF.Cols("转账").Index
        dt_Detail = GetDetail_Cash(CF_ID)
        If (IsDBNull(fgCF(Ri, CF_Pay_Cash)) OrElse fgCF(Ri, CF_Pay_Cash) = 0) And (dt_Detail Is Nothing OrElse dt_Detail.Rows.Count = 0) Then
            Is_Pass = True
            Exit Sub
        End If
        Dim Sum_Amount As Decimal = DC.Isnull(fgCF(Ri, CF_Pay_Cash), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detail.Compute("Sum(金额)", ""), 0)
        If Abs(Sum_Amount - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Pay_Cash)
        End If
    End Sub
    ''' <summary>
    ''' 承兑 is checked against 金额 from GetDetail_Acceptance. The structure matches CheckSum_Pay_Cash,
    ''' differing only in the column and the query.
    ''' </summary>
    Private Sub CheckSum_Pay_Acceptance(ByVal Ri As Integer)'校验承兑
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim CF_Pay_Acceptance As Integer
        Dim dt_Detail As DataTable
        Dim Is_Pass As Boolean = False
        CF_Pay_Acceptance = fgCF.Cols("承兑").Index
        dt_Detail = GetDetail_Acceptance(CF_ID)
        If (IsDBNull(fgCF(Ri, CF_Pay_Acceptance)) OrElse fgCF(Ri, CF_Pay_Acceptance) = 0) And (dt_Detail Is Nothing OrElse dt_Detail.Rows.Count = 0) Then
            Is_Pass = True
            Exit Sub
        End If
        Dim Sum_Amount As Decimal = DC.Isnull(fgCF(Ri, CF_Pay_Acceptance), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detail.Compute("Sum(金额)", ""), 0)
        If Abs(Sum_Amount - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Pay_Acceptance)
        End If
    End Sub
    ''' <summary>
    ''' 三包罚款 is checked against 金额 from GetDetail_Warrant_Money, with the same shortcut and 1-unit
    ''' tolerance.
    ''' </summary>
    Private Sub CheckSum_Pay_Punish(ByVal Ri As Integer)'校验三包
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim CF_Punish As Integer
        Dim dt_Detail As DataTable
        Dim Is_Pass As Boolean = False
        CF_Punish = fgCF.Cols("三包罚款").Index
        dt_Detail = GetDetail_Warrant_Money(CF_ID)
        If (IsDBNull(fgCF(Ri, CF_Punish)) OrElse fgCF(Ri, CF_Punish) = 0) And (dt_Detail Is Nothing OrElse dt_Detail.Rows.Count = 0) Then
            Is_Pass = True
            Exit Sub
        End If
        Dim Sum_Amount As Decimal = DC.Isnull(fgCF(Ri, CF_Punish), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detail.Compute("Sum(金额)", ""), 0)
        If Abs(Sum_Amount - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Punish)
        End If
    End Sub
    ''' <summary>
    ''' 应收款本月结余 is checked against 未支付金额 from GetDetail_NotPay. It pairs with CheckSum_PayLeft_LM,
    ''' which uses GetDetail_NotPayLM for the prior-balance column.
    ''' </summary>
    Private Sub CheckSum_PayLeft_M(ByVal Ri As Integer)'校验应收款本月结余
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim CF_PayAmount_M As Integer
        Dim dt_Detail As DataTable
        Dim Is_Pass As Boolean = False
        CF_PayAmount_M = fgCF.Cols("应收款本月结余").Index
        dt_Detail = GetDetail_NotPay(CF_ID)
        If (IsDBNull(fgCF(Ri, CF_PayAmount_M)) OrElse fgCF(Ri, CF_PayAmount_M) = 0) And (dt_Detail Is Nothing OrElse dt_Detail.Rows.Count = 0) Then
            Is_Pass = True
            Exit Sub
        End If
        Dim Sum_Amount As Decimal = DC.Isnull(fgCF(Ri, CF_PayAmount_M), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detail.Compute("Sum(未支付金额)", ""), 0)
        If Abs(Sum_Amount - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_PayAmount_M)
        End If
    End Sub
    ''' <summary>
    ''' This compares quantity rather than money: 累计入库 against the 数量 total of GetDetail_SetIn_Accu,
    ''' keyed by CF_ID and PS_ID. The same 1-unit tolerance applies, so a gap of 0.5 in quantity
    ''' passes.
    ''' </summary>
    Private Sub CheckSum_Accu_SetIn(ByVal Ri As Integer)'校验累计入库
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim CF_Accu_SetIn As Integer
        Dim dt_Detail As DataTable
        Dim Is_Pass As Boolean = False
        CF_Accu_SetIn = fgCF.Cols("累计入库").Index
        dt_Detail = GetDetail_SetIn_Accu(CF_ID, PS_ID)
        If (IsDBNull(fgCF(Ri, CF_Accu_SetIn)) OrElse fgCF(Ri, CF_Accu_SetIn) = 0) And (dt_Detail Is Nothing OrElse dt_Detail.Rows.Count = 0) Then
            Is_Pass = True
            Exit Sub
        End If
        Dim Sum_Amount As Decimal = DC.Isnull(fgCF(Ri, CF_Accu_SetIn), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detail.Compute("Sum(数量)", ""), 0)
        If Abs(Sum_Amount - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Accu_SetIn)
        End If
    End Sub
    ''' <summary>
    ''' 累计出库 is checked against 数量 from GetDetail_SetOut_Accu, mirroring CheckSum_Accu_SetIn.
    ''' </summary>
    Private Sub CheckSum_Accu_SetOut(ByVal Ri As Integer)'校验累计出库
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim CF_Accu_SetOut As Integer
        Dim dt_Detail As DataTable
        Dim Is_Pass As Boolean = False
        CF_Accu_SetOut = fgCF.Cols("累计出库").Index
        dt_Detail = GetDetail_SetOut_Accu(CF_ID, PS_ID)
        If (IsDBNull(fgCF(Ri, CF_Accu_SetOut)) OrElse fgCF(Ri, CF_Accu_SetOut) = 0) And (dt_Detail Is Nothing OrElse dt_Detail.Rows.Count = 0) Then
            Is_Pass = True
            Exit Sub
        End If
        Dim Sum_Amount As Decimal = DC.Isnull(fgCF(Ri, CF_Accu_SetOut), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detail.Compute("Sum(数量)", ""), 0)
        If Abs(Sum_Amount - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Accu_SetOut)
        End If
    End Sub

    ''' <summary>
    ''' This is a grid-level summary check like CheckSum_Not_Invo_Value_Sum: 本月出库金额汇总 is compared
    ''' with the sum of 本月出库金额 over the DataSource rows sharing the CF_ID.
    ''' </summary>
    Private Sub CheckSum_Inv_Out_Value_Sum(ByVal Ri As Integer)'校验本月出库金额汇总
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim CF_Out_Value As Integer
        Dim dt_Pass As DataTable
        Dim Is_Pass As Boolean = False
        CF_Out_Value = fgCF.Cols("本月出库金额汇总").Index
        dt_Pass = fgCF.DataSource
        Dim Amount_Sum As Decimal = DC.Isnull(fgCF(Ri, CF_Out_Value), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Pass.Compute("Sum(本月出库金额)", "CF_ID=" & CF_ID), 0)
        If Abs(Amount_Sum - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Out_Value)
        End If
    End Sub

    ''' <summary>
    ''' This accumulated check has no empty-case shortcut, so the comparison always runs, with the
    ''' cell and the detail total each passed through DC.Isnull with 0.
    ''' </summary>
    Private Sub CheckSum_Accu_Inv_Out_Value_Sum(ByVal Ri As Integer)'校验累计出库金额汇总
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim CF_Accu_Out_Value As Integer
        Dim dt_Detal As DataTable
        Dim Is_Pass As Boolean = False
        CF_Accu_Out_Value = fgCF.Cols("累计出库金额").Index
        dt_Detal = GetDetail_SetOut_Value_Accu(CF_ID, PS_ID)
        Dim Amount_Sum As Decimal = DC.Isnull(fgCF(Ri, CF_Accu_Out_Value), 0)
        ' When the detail table has no rows, DataTable.Compute returns DBNull for the Sum, and
        ' that DBNull is what reaches DC.Isnull here.
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detal.Compute("Sum(金额)", ""), 0)
        If Abs(Amount_Sum - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Accu_Out_Value)
        End If
    End Sub

    ''' <summary>
    ''' 累计结算数量 is checked against 开票数量 from GetDetail_Invoiced_Accu. Although the variables are
    ''' named Amount_, the values compared are quantities.
    ''' </summary>
    Private Sub CheckSum_Accu_Invo_Qty(ByVal Ri As Integer)'校验累计结算数量
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim CF_Accu_Invo_Qty As Integer
        Dim dt_Detal As DataTable
        Dim Is_Pass As Boolean = False
        CF_Accu_Invo_Qty = fgCF.Cols("累计结算数量").Index
        dt_Detal = GetDetail_Invoiced_Accu(CF_ID, PS_ID)
        Dim Amount_Sum As Decimal = DC.Isnull(fgCF(Ri, CF_Accu_Invo_Qty), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detal.Compute("Sum(开票数量)", ""), 0)
        If Abs(Amount_Sum - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Accu_Invo_Qty)
        End If
    End Sub

    ''' <summary>
    ''' Despite 汇总 in the column name, this check compares against a detail query
    ''' (GetDetail_Invoiced_Value_Accu, column 含税金额), not against the grid's DataSource.
    ''' </summary>
    Private Sub CheckSum_Accu_Invo_Value(ByVal Ri As Integer)'校验累计结算金额汇总
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim PS_ID As Integer = fgCF(Ri, "PS_ID")
        Dim CF_Accu_Invo_Value As Integer
        Dim dt_Detal As DataTable
        Dim Is_Pass As Boolean = False
        CF_Accu_Invo_Value = fgCF.Cols("累计结算金额汇总").Index
        dt_Detal = GetDetail_Invoiced_Value_Accu(CF_ID, PS_ID)
        Dim Amount_Sum As Decimal = DC.Isnull(fgCF(Ri, CF_Accu_Invo_Value), 0)
        ' 含税金额 is the summed detail column here, whereas most other money checks sum a column
        ' named 金额.
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detal.Compute("Sum(含税金额)", ""), 0)
        If Abs(Amount_Sum - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Accu_Invo_Value)
        End If
    End Sub
    ''' <summary>
    ''' 累计回款 is checked against 金额 from GetDetail_Pay_Accu, keyed by CF_ID only and with no
    ''' empty-case shortcut.
    ''' </summary>
    Private Sub CheckSum_Accu_Pay(ByVal Ri As Integer)'校验累计回款
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim CF_Pay_Accu As Integer
        Dim dt_Detail As DataTable
        Dim Is_Pass As Boolean = False
        CF_Pay_Accu = fgCF.Cols("累计回款").Index
        dt_Detail = GetDetail_Pay_Accu(CF_ID)
        Dim Sum_Amount As Decimal = DC.Isnull(fgCF(Ri, CF_Pay_Accu), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detail.Compute("Sum(金额)", ""), 0)
        If Abs(Sum_Amount - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Pay_Accu)
        End If
    End Sub
    ''' <summary>
    ''' 累计三包 is checked against 金额 from GetDetail_Punish_Accu, using the same CF_ID-only shape as
    ''' CheckSum_Accu_Pay.
    ''' </summary>
    Private Sub CheckSum_Accu_Punish(ByVal Ri As Integer)'校验累计三包
        Dim CF_ID As Integer = fgCF(Ri, "CF_ID")
        Dim CF_Punish_Accu As Integer
        Dim dt_Detail As DataTable
        Dim Is_Pass As Boolean = False
        CF_Punish_Accu = fgCF.Cols("累计三包").Index
        dt_Detail = GetDetail_Punish_Accu(CF_ID)
        Dim Sum_Amount As Decimal = DC.Isnull(fgCF(Ri, CF_Punish_Accu), 0)
        Dim Amount_Detail As Decimal = DC.Isnull(dt_Detail.Compute("Sum(金额)", ""), 0)
        If Abs(Sum_Amount - Amount_Detail) >= 1 Then : Is_Pass = False
        Else : Is_Pass = True : Exit Sub : End If
        If Not Is_Pass Then
            SetDetailSumNotMatchStyle(Ri, CF_Punish_Accu)
        End If
    End Sub
    ''' <summary>
    ''' Runs a query method chosen by name at run time, passing CF_ID and PS_ID as its two
    ''' arguments. It returns that method's DataTable, or Nothing when no public instance method
    ''' matches or the result is not a DataTable.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        ' IgnoreCase lets a name such as getdetail_setin_accu find GetDetail_SetIn_Accu. Only
        ' public instance members are searched, so Private methods such as the CheckSum_ routines
        ' here are not found.
        Dim _method As System.Reflection.MethodInfo = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
        If _method IsNot Nothing Then
            ' The arguments are passed as boxed Integers in declaration order, so the target must
            ' take two parameters that accept them.
            Dim _Result As Object = _method.Invoke(Me, {CF_ID, PS_ID})
            If TypeOf _Result Is DataTable Then Return _Result
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' This single-argument form serves queries keyed by CF_ID alone, such as GetDetail_Pay_Accu
    ''' and GetDetail_Cash.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        ' The lookup uses the same case-insensitive public-instance search as the two-argument
        ' overload and invokes the match with CF_ID as its only argument.
        Dim _Result As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Invoke(Me, {CF_ID})
        ' Any non-DataTable result yields Nothing, including the Nothing that Invoke returns for a
        ' method with no return value.
        If TypeOf _Result Is DataTable Then Return _Result Else Return Nothing
    End Function

#End Region
End Class
