' Builds and runs SQL reports on Sale_Value rows for one business unit, returning each result as a
' DataTable from DC.GetTable or PTable. The summary reports keep only programs where the current
' role's HR_ID is the program manager or a team member. They pivot months or years into columns in
' stages: an inner query groups by the period, a middle query sums the per-period columns, and an
' outer query joins names and renames columns with Chinese captions. The invoice and payment
' queries list sale rows that still have quantity or money outstanding, computed as the signed
' sale figure minus what SV_CII or SV_Pay already records.
Option Explicit On
Imports System
Imports DataControl
Imports C1.Win.C1FlexGrid
Partial Public Class t_sale_value
    Inherits BaseTable

#Region "数据结构"
    'Fields
#End Region

#Region "新 Sale_Value.Sale_Sum"
    ''' <summary>
    ''' Returns one row per customer facility and currency for year Ye, with quantity and value for
    ''' each month plus yearly totals. Value is summed from S_Value as stored, without the Ac_IO
    ''' factor used in the program reports.
    ''' </summary>
    Public Shared Function _Sale_Sum_Get_Authorized_All_CF_Year_Month(ByVal Bu_ID As Integer, ByVal Ye As Long) As DataTable
        Dim Condi As String

        ' Bu_ID, Ye and the role's HR_ID are concatenated straight into the SQL text as numbers.
        ' The subquery keeps sale rows whose program is managed by the role or whose team includes
        ' it.
        Condi = " Sale_Value.Bu_ID=" & Bu_ID & " And Datepart(yyyy,Sale_Value.S_Date)=" & Ye
        Condi += " And Sale_Value.Program_ID In (Select Program.Program_ID From Program Left Join Team On Program.Program_ID=Team.Program_ID Where Program.Manager=" & ERP_SHB.theRole.HR_ID & " Or Team.Hr_ID=" & ERP_SHB.theRole.HR_ID & ")"

        Dim B As String
        B = "Select "
        B += " CF_ID,"
        For i As Integer = 1 To 12
            ' Because the inner query also groups by the month, each inner row belongs to one
            ' month. Only its own Qn/Vn column gets the sum and the other eleven are 0.
            B += " Case When DatePart(MM,S_Date)=" & i & " Then Sum(S_Qty) Else 0 End As Q" & i & ","
            B += " Case When DatePart(MM,S_Date)=" & i & " Then Sum(S_Value) Else 0 End As V" & i & ","
        Next
        B += " Currency "
        B += " From Sale_Value "
        B += " Where "
        B += Condi & " And Not Currency Is Null "
        ' Rows with a null Currency are left out here, so they never reach the currency join in
        ' the outer query.
        B += " Group By CF_ID,DatePart(MM,S_Date),Currency "

        Dim A As String
        A = ""
        A = "Select "
        A += " A.CF_ID, Customer_Facility.CF_Chinese_Name As 客户工厂, Currency.Currency As 币种,A.Currency As CID,"
        For i As Integer = 1 To 12
            ' Summing the inner rows collapses the months into one row per facility and currency.
            ' For example, 10 units in January and 4 in March give Q1=10, Q3=4 and 0 elsewhere.
            A += " Sum(Q" & i & ") As [" & i & "月销量], Sum(V" & i & ") As [" & i & "月金额],"
        Next
        For i As Integer = 1 To 12
            If i = 1 Then
                A += "Sum(Q" & i & ")"
            Else
                A += "+Sum(Q" & i & ")"
            End If
        Next
        ' The yearly total is the sum of the twelve monthly sums, so the example above gives 14.
        A += " As [" & Ye & "年销量],"
        For i As Integer = 1 To 12
            If i = 1 Then
                A += "Sum(V" & i & ")"
            Else
                A += "+Sum(V" & i & ")"
            End If
        Next
        A += " As [" & Ye & "年销售额] "
        A += " From (" & B & ") As A "
        ' The inner query's Currency is exposed as CID so the currency name can be joined in
        ' alongside the raw id.
        A += DC.Join("A", "Customer_Facility", c_CF_ID)
        A += DC.Join("A", c_Currency, c_Currency, "CID")
        A += " Group By A.CF_ID, A.Currency, Customer_Facility.CF_Chinese_Name,Currency.Currency "

        Return DC.GetTable(A, True)
    End Function
    ''' <summary>
    ''' Returns one row per facility, product and currency for year Ye, with total quantity, total
    ''' value and average price, ordered by facility and product abbreviation.
    ''' </summary>
    Public Shared Function _Sale_Sum_Get_Authorized_All_CF_Product_Year(ByVal Bu_ID As Integer, ByVal Ye As Long) As DataTable
        Dim Condi As String

        Condi = " Sale_Value.Bu_ID=" & Bu_ID & " And Datepart(yyyy,Sale_Value.S_Date)=" & Ye
        Condi += " And Sale_Value.Program_ID In (Select Program.Program_ID From Program Left Join Team On Program.Program_ID=Team.Program_ID Where Program.Manager=" & ERP_SHB.theRole.HR_ID & " Or Team.Hr_ID=" & ERP_SHB.theRole.HR_ID & ")"

        Dim A As String
        A = ""
        A += " Select CF_ID, Product_ID, Currency, Sum(S_Qty) As Q, Sum(S_Value) As V From Sale_Value "
        ' Unlike the monthly report, rows with a null S_Value are also excluded before summing.
        A += " Where " & Condi & " And Not S_Value Is Null And Not Currency Is Null"
        A += " Group By CF_ID, Product_ID, Currency "

        Return DC.GetTable("Select " & Ye & " As 年," &
                           " Customer_Facility.CF_Chinese_Name As 客户工厂," &
                           " Product.Product_ID,Product.Product_Chinese_Name As 产品,Product.Abb As 产品通称,Product.Product_PartNo As 客户零件号," &
                           "Q As 数量," & "V As 金额, Case When Isnull(Q,0)=0 Then Null Else V/Q End As 均价, Currency.Currency As 币种 " &
                           " From (" & A & ") As A " &
                           DC.Join("A", "Customer_Facility", c_CF_ID) &
                           DC.Join("A", c_Currency, c_Currency, "CID") &
                           DC.Join("A", "Product", c_Product_ID) &
                           " Order By A.CF_ID,Product.Abb", True)
    End Function
    ''' <summary>
    ''' Monthly quantity-only pivot per facility and product for year Ye. It has no currency column,
    ''' so quantities from every currency are added together.
    ''' </summary>
    Public Shared Function _Sale_Sum_Get_Authorized_All_CF_Product_Year_Month_Q(ByVal Bu_ID As Integer, ByVal Ye As Long) As DataTable

        Dim C As String
        C = "Select "
        C += " CF_ID,"
        For i As Integer = 1 To 12
            C += " Case When DatePart(MM,S_Date)=" & i & " Then Sum(S_Qty) Else 0 End As Q" & i & ","
        Next
        C += " Product_ID "
        C += " From Sale_Value "
        C += " Where Bu_ID=" & Bu_ID & " And Datepart(yyyy,S_Date)=" & Ye
        ' The role's HR_ID is not concatenated here. The query refers to @p0 for both the manager
        ' and the team test, and the value is passed to PTable with the query text.
        C += " And Sale_Value.Program_ID In (Select Program.Program_ID From Program Left Join Team On Program.Program_ID=Team.Program_ID Where Program.Manager=@p0 Or Team.Hr_ID=@p0)"
        C += " Group By CF_ID,Product_ID,DatePart(MM,S_Date) "

        Dim B As String
        B = ""
        B = "Select "
        B += " A.CF_ID, A.Product_ID,"
        For i As Integer = 1 To 12
            B += " Sum(Q" & i & ") As Q" & i & ", "
        Next
        For i As Integer = 1 To 12
            If i = 1 Then
                B += "Sum(Q" & i & ")"
            Else
                B += "+Sum(Q" & i & ")"
            End If
        Next
        ' YQ adds the twelve monthly sums, so it equals the row's total quantity for the year.
        B += " As YQ "
        B += " From (" & C & ") As A "
        B += " Group By A.CF_ID, A.Product_ID"

        Dim A As String
        A = "Select "
        A += "Customer_Facility.CF_ID, Customer_Facility.CF_Chinese_Name As 客户工厂,"
        A += " Product.Product_ID,Product.Product_Chinese_Name As 产品,Product.Abb As 产品通称,Product.Product_PartNo As 客户零件号,"
        For i As Integer = 1 To 12
            A += "Q" & i & " As [" & i & "月],"
        Next
        A += "YQ As [" & Ye & "年合计] "
        A += " From (" & B & ") As B "
        A += DC.Join("B", "Customer_Facility", c_CF_ID)
        A += DC.Join("B", "Product", c_Product_ID)
        A += " Order By B.CF_ID,Product.Abb"

        ' The role's HR_ID goes to PTable as the single argument after the query, for the @p0
        ' references above.
        Return PTable(A, ERP_SHB.theRole.HR_ID)


    End Function
    ''' <summary>
    ''' Pivots quantity and signed value by year for each authorized program, one column pair per
    ''' year, plus grand totals. The column set depends on which years the first query finds.
    ''' </summary>
    Public Shared Function _Sale_Sum_Get_Authorized_All_Program(ByVal Bu_ID As Integer) As DataTable

        Dim Condi As String
        Condi = " Sale_Value.Bu_ID=" & Bu_ID
        Condi += " And Sale_Value.Program_ID In (Select Program.Program_ID From Program Left Join Team On Program.Program_ID=Team.Program_ID Where Program.Manager=" & ERP_SHB.theRole.HR_ID & " Or Team.Hr_ID=" & ERP_SHB.theRole.HR_ID & ")"

        Dim Tb As DataTable
        ' The year list is read from every Sale_Value row, with no Bu_ID or role filter. A program
        ' with no sales in one of those years shows 0 there, because every inner row's Case gives
        ' 0 for that year.
        Tb = DC.GetTable("Select Distinct datepart(yyyy,S_Date) AS Y From Sale_Value Order By datepart(yyyy,S_Date)", True)

        Dim B As String
        B = "Select "
        B += " Program_ID,"
        For i As Integer = 0 To Tb.Rows.Count - 1
            Dim Y As Long
            ' Item returns an Object, so this assignment relies on implicit conversion to Long.
            Y = Tb.Rows(i).Item("Y")
            B += " Case When DatePart(yyyy,S_Date)=" & Y & " Then Sum(S_Qty) Else 0 End AS Q" & Y & ","
            ' Value is Ac_IO*S_Value, so each row's amount is signed by its Ac_IO before summing.
            B += " Case When DatePart(yyyy,S_Date)=" & Y & " Then Sum(Ac_IO*S_Value) Else 0 End AS V" & Y & ","
        Next
        B += " DatePart(yyyy,S_Date) As Y "
        B += " From Sale_Value "
        B += " Where " & Condi
        B += " Group By Program_ID,DatePart(yyyy,S_Date) "

        Dim A As String
        A = ""
        A = "Select "
        A += " A.Program_ID,"
        For i As Integer = 0 To Tb.Rows.Count - 1
            Dim Y As Long
            Y = Tb.Rows(i).Item("Y")
            A += " Sum(Q" & Y & ") As Q" & Y & ", "
            A += " Sum(V" & Y & ") As V" & Y & ", "
        Next
        ' The first year starts the expression without a leading plus. This keeps the generated
        ' SQL valid however many years are listed.
        For i As Integer = 0 To Tb.Rows.Count - 1
            Dim Y As Long
            Y = Tb.Rows(i).Item("Y")
            If i = 0 Then
                A += "Sum(Q" & Y & ")"
            Else
                A += "+Sum(Q" & Y & ")"
            End If
        Next
        A += " As YQ,"
        For i As Integer = 0 To Tb.Rows.Count - 1
            Dim Y As Long
            Y = Tb.Rows(i).Item("Y")
            If i = 0 Then
                A += "Sum(V" & Y & ")"
            Else
                A += "+Sum(V" & Y & ")"
            End If
        Next
        A += " As YV "
        A += " From (" & B & ") As A "
        A += " Group By A.Program_ID "

        Dim Bs As String
        Bs = "Select "
        Bs += "Program.Program_ID,Program.Program_Name As 项目,"
        For i As Integer = 0 To Tb.Rows.Count - 1
            Dim Y As Long
            Y = Tb.Rows(i).Item("Y")
            Bs += "Q" & Y & " As [" & Y & "年数量],"
            Bs += "V" & Y & " As [" & Y & "年金额],"
        Next
        ' Totals carry fixed captions because they span all listed years rather than a single Ye.
        Bs += "YQ As [数量合计],YV as [金额合计]"

        Bs += " From (" & A & ") As B "
        Bs += DC.Join("B", "Program", c_Program_ID)
        ' Ordering by Program.Customer_ID groups programs of the same customer together, then by
        ' program id.
        Bs += " Order By Program.Customer_ID, B.Program_ID"

        Return DC.GetTable(Bs, True)

    End Function
    ''' <summary>
    ''' Same staged pivot as the year report, but by month within year Ye for each authorized
    ''' program, with quantity and Ac_IO-signed value per month and yearly totals.
    ''' </summary>
    Public Shared Function _Sale_Sum_Get_Authorized_All_Program_Year(ByVal Bu_ID As Integer, ByVal Ye As Long) As DataTable

        Dim Condi As String
        Condi = " Sale_Value.Bu_ID=" & Bu_ID & " And DatePart(yyyy,S_Date)=" & Ye
        Condi += " And Sale_Value.Program_ID In (Select Program.Program_ID From Program Left Join Team On Program.Program_ID=Team.Program_ID Where Program.Manager=" & ERP_SHB.theRole.HR_ID & " Or Team.Hr_ID=" & ERP_SHB.theRole.HR_ID & ")"

        Dim B As String
        B = "Select "
        B += " Program_ID,"
        For i As Integer = 1 To 12
            B += " Case When DatePart(MM,S_Date)=" & i & " Then Sum(S_Qty) Else 0 End AS Q" & i & ","
            B += " Case When DatePart(MM,S_Date)=" & i & " Then Sum(Ac_IO*S_Value) Else 0 End AS V" & i & ","
        Next
        ' The extra month column M must be grouped too. Its presence means the inner query yields
        ' one row per program and month.
        B += " DatePart(MM,S_Date) As M "
        B += " From Sale_Value "
        B += " Where " & Condi
        B += " Group By Program_ID,DatePart(MM,S_Date) "

        Dim A As String
        A = ""
        A = "Select "
        A += " A.Program_ID,"
        For i As Integer = 1 To 12
            A += " Sum(Q" & i & ") As Q" & i & ", "
            A += " Sum(V" & i & ") As V" & i & ", "
        Next
        For i As Integer = 1 To 12
            If i = 1 Then
                A += "Sum(Q" & i & ")"
            Else
                A += "+Sum(Q" & i & ")"
            End If
        Next
        A += " As YQ,"
        For i As Integer = 1 To 12
            If i = 1 Then
                A += "Sum(V" & i & ")"
            Else
                A += "+Sum(V" & i & ")"
            End If
        Next
        A += " As YV "
        A += " From (" & B & ") As A "
        A += " Group By A.Program_ID "

        Dim Bs As String
        Bs = "Select "
        Bs += "Program.Program_ID,Program.Program_Name As 项目,"
        For i As Integer = 1 To 12
            Bs += "Q" & i & " As [" & i & "月数量],"
            Bs += "V" & i & " As [" & i & "月金额],"
        Next
        ' The total captions embed Ye, so the column names change with the requested year.
        Bs += "YQ As [" & Ye & "年数量合计],YV as [" & Ye & "年金额合计]"

        Bs += " From (" & A & ") As B "
        Bs += DC.Join("B", "Program", c_Program_ID)
        Bs += " Order By Program.Customer_ID, B.Program_ID"

        Return DC.GetTable(Bs, True)

    End Function
#End Region

#Region "Invoice_Item"
    ''' <summary>
    ''' Lists checked sale rows of one facility that are not marked S_Invoice=2 and still have
    ''' uninvoiced quantity. Each row carries the pending quantity and amount.
    ''' </summary>
    Public Shared Function _Sale_Get_Not_Complete_Invoiced(ByVal Bu_ID As Integer, ByVal CF_ID As Long) As DataTable

        Dim A As String
        A = "Select "
        A += " Sale_Value.CF_ID,Sale_Value.Sub_Entity_Name AS 生产基地,Bu_Ac.Name As 账本,Program.Program_Name As 项目,"
        A += "Product.Abb As 产品通称,Invoice_Item_No As 开票编码, Invoice_Item_Name As 货物,Invoice_Item_Spec As 规格型号,"
        A += "Ac_Title_ID,dbo.Get_Title(Sale_Value.Ac_Title_ID) As 科目,S_Date As 发生日期,"
        ' Pending quantity is Ac_IO*S_Qty minus the quantity already linked in SV_CII. For
        ' example, S_Qty 100 with Ac_IO 1 and 60 already invoiced leaves 40.
        A += "Ac_IO*S_Qty-Isnull(Ied.Q,0) As 待开数量,"
        ' Pending money is computed the same way from S_Value and the SV_CII money, converted to
        ' decimal(19,4).
        A += "S_Price As 单价, S_TaxRate As 税率, Convert(decimal(19,4),Sale_Value.Ac_IO * S_Value - isnull(V,0)) As 待开金额,"
        A += "Currency.Currency As 币种,Currency.CID, "
        A += " Sale_Value.SV_ID,Sale_Value.Ac_IO,Sale_Value.Product_ID,Sale_Value.PS_ID,Sale_Value.Item_ID,Sale_Value.IV_ID,"
        ' 包含 is a constant 0 bit on every row, which gives the result a boolean column that starts
        ' false.
        A += "Invoice_Status.Is_status As 开票, Convert(bit,0) As 包含 "
        A += " From Sale_Value "
        A += " Left Join ("
        A += " Select Sale_Value.SV_ID,Sum(Qty) As Q, Sum(Money) As V From SV_CII "
        ' The invoiced-sum subquery is limited to the same facility and to sale rows not marked
        ' S_Invoice=2, matching the outer filter.
        A += DC.Join("SV_CII", "Sale_Value", c_SV_ID) & " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.S_Invoice<>2 "
        A += " Group By Sale_Value.SV_ID "
        A += ") As Ied On Ied.SV_ID=Sale_Value.SV_ID "
        A += DC.LeftJoin("Sale_Value", "Bu_Ac", c_Ac_Book_ID)
        A += DC.LeftJoin("Sale_Value", "Program", c_Program_ID)
        A += DC.LeftJoin("Sale_Value", "Product", c_Product_ID)
        A += DC.LeftJoin("Sale_Value", c_Currency, c_Currency, "CID")
        A += DC.LeftJoin("Sale_Value", "Invoice_Status", c_S_Qty_Invoice, "IS_ID")
        A += " Where Sale_Value.Bu_ID=" & Bu_ID
        A += " And Sale_Value.CF_ID=" & CF_ID
        A += " And (Sale_Value.S_Invoice<>2) "
        A += " And Not Sale_Value.S_Value Is Null "
        A += " And Sale_Value.Checked=1 "
        ' Rows whose pending quantity is exactly 0 drop out, so fully invoiced rows are hidden
        ' even if money remains.
        A += " And Ac_IO*S_Qty-Isnull(Ied.Q,0) <> 0 "
        A += " Order By Program.Program_ID,Sale_Value.PS_ID,Sale_Value.S_Date "

        Return DC.GetTable(A, True)

    End Function
    ''' <summary>
    ''' Variant used while editing invoice CI_ID. Quantities and money already on that invoice are
    ''' not subtracted, so its own lines still count as open.
    ''' </summary>
    Public Shared Function _Sale_Get_Not_Complete_Invoiced_Edit(ByVal Bu_ID As Integer, ByVal CF_ID As Long, ByVal CI_ID As Long) As DataTable
        Dim A As String
        A = "Select "
        A &= "Sale_Value.CF_ID,Sale_Value.Sub_Entity_Name AS 生产基地,Bu_Ac.Name As 账本, Program.Program_name as 项目,Product.Abb As 产品通称,Invoice_Item_No As 开票编码, Invoice_Item_Name As 货物,Invoice_Item_Spec As 规格型号," & vbCrLf
        A &= "Ac_Title_ID,dbo.Get_Title(Sale_Value.Ac_Title_ID) As 科目,S_Date As 发生日期," & vbCrLf
        A &= " Sale_Value.SV_ID,Sale_Value.Ac_IO,Sale_Value.Product_ID,Sale_Value.PS_ID,Sale_Value.Item_ID,Sale_Value.IV_ID," & vbCrLf
        A &= "Ac_IO*S_Qty-Isnull(Ied.Q,0) As 待开数量,S_Price As 单价,Convert(decimal(19,4),Sale_Value.Ac_IO*S_Value - isnull(V,0)) As 待开金额,S_TaxRate As 税率,Currency.Currency As 币种,Currency.CID, " & vbCrLf
        A &= "Invoice_Status.Is_status As 开票," & vbCrLf
        ' 包含 is 1 when the sale row has an SV_CII entry under invoice CI_ID, as found by the Cx
        ' join below, and 0 otherwise.
        A &= "convert(bit,case when cx.sv_cii_id is null then 0 else 1 end) as 包含 " & vbCrLf
        A &= " From Sale_Value " & vbCrLf
        A &= DC.Join("Sale_Value", "Program", c_Program_ID)
        A &= " Left Join (" & vbCrLf
        A &= " Select Sale_Value.SV_ID,Sum(SV_CII.Qty) As Q, Sum(SV_CII.Money) As V From SV_CII " & vbCrLf
        A &= DC.Join("SV_CII", "Sale_Value", c_SV_ID) & vbCrLf
        A &= DC.Join("sv_CII", "CII", "CII_ID") & vbCrLf
        A &= " Where Sale_Value.CF_ID=" & CF_ID & " And Not Sale_Value.S_Value is Null " & vbCrLf
        ' Excluding CII rows of CI_ID here is what makes the edited invoice's own amounts appear
        ' as still pending.
        A &= " And CII.CI_ID<>" & CI_ID & " Group By Sale_Value.SV_ID " & vbCrLf
        A &= ") As Ied On Ied.SV_ID=Sale_Value.SV_ID " & vbCrLf
        A &= DC.LeftJoin("Sale_Value", "Product", c_Product_ID) & vbCrLf
        A &= DC.LeftJoin("Sale_Value", c_Currency, c_Currency, "CID") & vbCrLf
        A &= DC.LeftJoin("Sale_Value", "Invoice_Status", c_S_Qty_Invoice, "IS_ID") & vbCrLf
        A &= DC.LeftJoin("Sale_Value", "Bu_Ac", c_Ac_Book_ID)
        A &= " Left Join (Select sv_cii.sv_cii_id,sv_id from sv_cii inner join cii on sv_cii.cii_id=cii.cii_id where cii.ci_id=" & CI_ID & ") As Cx on cx.SV_ID=sale_value.sv_id " & vbCrLf
        A &= " Where Sale_Value.Bu_ID=" & Bu_ID & vbCrLf
        A &= " And Sale_Value.CF_ID=" & CF_ID & vbCrLf
        A &= " And Not Sale_Value.S_Value Is Null" & vbCrLf
        ' This version has no S_Invoice filter. A row is shown only when both its pending money
        ' and its pending quantity are non-zero.
        A &= " And Not Sale_Value.Ac_IO*S_Value - isnull(V,0)=0"
        A &= " And Sale_Value.Checked=1 "
        ' Sale rows with Ac_Title_ID 2307 are always excluded from the edit list.
        A &= " And Sale_Value.Ac_Title_ID<>" & 2307
        A &= " And Ac_IO*S_Qty-Isnull(Ied.Q,0) <> 0 "
        ' Rows already on the edited invoice sort first, then by program, PS_ID and sale date.
        A &= " Order By convert(bit,case when cx.sv_cii_id is null then 0 else 1 end) Desc, Program.Program_ID, Sale_Value.PS_ID, Sale_Value.S_Date "
        Return DC.GetTable(A, True)
    End Function
#End Region

#Region "Customers_Payment"

    ''' <summary>
    ''' Lists sale rows of one facility and currency that are not marked Payed=2. It shows each
    ''' row's signed amount and the part not yet covered by SV_Pay.
    ''' </summary>
    Public Shared Function _Sale_Get_Not_Complete_Payed(ByVal Bu_ID As Integer, ByVal CF_ID As Integer, ByVal Currency As Integer) As DataTable

        Dim A As String
        A = "Select "
        A += " Sale_Value.SV_ID,Sale_Value.Ac_IO,Sale_Value.Product_ID,Sale_Value.PS_ID,Sale_Value.Item_ID,Sale_Value.IV_ID,"
        A += "Ac_Title_ID,dbo.Get_Title(Sale_Value.Ac_Title_ID) As 科目,S_Date As 发生日期,"
        A += "Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本,"
        ' Unpaid is Ac_IO*S_Value minus the summed SV_Pay money. For example, 1000 with Ac_IO 1
        ' and 400 paid gives 600, and with no payments V is null and counts as 0.
        A += "S_Price As 单价,Sale_Value.Ac_IO*S_Value As 金额,Sale_Value.Ac_IO*S_Value - isnull(V,0) As 未付金额,Currency.Currency As 币种,Currency.CID, "
        A += "cp_status As 支付状态,"
        A += "Sale_Value.PayDate As 应收期限,"
        A += "Bu_Ac.Name As 来源账本 "
        A += " From Sale_Value "
        A += " Left Join ("
        A += " Select Sum(Money) As V,Sale_Value.SV_ID From SV_Pay "
        ' The payment sum is restricted to the same facility and to rows not marked Payed=2,
        ' matching the outer filter.
        A += DC.Join("SV_Pay", "Sale_Value", c_SV_ID) & " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.Payed<>2 "
        A += " Group By Sale_Value.SV_ID "
        A += ") As Ied On Ied.SV_ID=Sale_Value.SV_ID "
        A += DC.LeftJoin("Sale_Value", "Bu_Ac", c_Ac_Book_ID)
        A += DC.LeftJoin("Sale_Value", "Item", c_Item_ID)
        A += DC.LeftJoin("Sale_Value", "Product", c_Product_ID)
        A += DC.LeftJoin("Sale_Value", "PS_Version", c_PS_ID)
        A += DC.LeftJoin("Sale_Value", c_Currency, c_Currency, "CID")
        A += DC.Join("Sale_Value", "Cu_Pay_Status", c_Payed, "cps_ID")
        A += " Where Sale_Value.Bu_ID=" & Bu_ID
        A += " And Sale_Value.CF_ID=" & CF_ID
        A += " And (Sale_Value.payed<>2) "
        A += " And Not Sale_Value.S_Value Is Null "
        ' The currency filter keeps every listed amount in one currency.
        A += " And Sale_Value.Currency=" & Currency

        Return DC.GetTable(A, True)

    End Function
    ''' <summary>
    ''' Variant for editing payment CP_ID. Facility and currency come from the stored payment itself
    ''' rather than from the caller.
    ''' </summary>
    Public Shared Function _Sale_Get_Not_Complete_Payed_Edit(ByVal Bu_ID As Integer, ByVal CP_ID As Long) As DataTable

        Dim Tb As t_Cu_pay
        ' Constructing t_Cu_pay with CP_ID supplies f_CF_ID and f_Currency, which the rest of the
        ' query depends on.
        Tb = New t_Cu_pay(CP_ID)

        Dim CF_ID As Integer
        Dim Currency As Integer
        CF_ID = Tb.f_CF_ID
        Currency = Tb.f_Currency

        Dim A As String
        A = "Select "
        A += " Sale_Value.SV_ID,Sale_Value.Ac_IO,Sale_Value.Product_ID,Sale_Value.PS_ID,Sale_Value.Item_ID,Sale_Value.IV_ID,"
        A += "Ac_Title_ID,dbo.Get_Title(Sale_Value.Ac_Title_ID) As 科目,S_Date As 发生日期,"
        A += "Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本,"
        A += "S_Price As 单价,Sale_Value.Ac_IO*S_Value As 金额,Sale_Value.Ac_IO*S_Value - isnull(V,0) As 未付金额,Currency.Currency As 币种,Currency.CID, "
        A += "cp_status As 支付状态,"
        A += "Sale_Value.PayDate As 应收期限,"
        A += "Bu_Ac.Name As 来源账本,convert(bit,case when px.svp_id is null then 0 else 1 end) as 支付 "
        A += " From Sale_Value "
        A += " Left Join ("
        A += " Select Sum(Money) As V,Sale_Value.SV_ID From SV_Pay "
        A += DC.Join("SV_Pay", "Sale_Value", c_SV_ID)
        A += " Where Sale_Value.CF_ID=" & CF_ID & " And Not Sale_Value.S_Value Is null And Sale_Value.Currency=" & Currency
        ' Money from payment CP_ID is left out of the paid sum, so rows it covers show their
        ' amount as still unpaid while editing.
        A += " And SV_Pay.CP_ID<>" & CP_ID
        A += " Group By Sale_Value.SV_ID "
        A += ") As Ied On Ied.SV_ID=Sale_Value.SV_ID "
        A += DC.LeftJoin("Sale_Value", "Bu_Ac", c_Ac_Book_ID)
        A += DC.LeftJoin("Sale_Value", "Item", c_Item_ID)
        A += DC.LeftJoin("Sale_Value", "Product", c_Product_ID)
        A += DC.LeftJoin("Sale_Value", "PS_Version", c_PS_ID)
        A += DC.LeftJoin("Sale_Value", c_Currency, c_Currency, "CID")
        A += DC.Join("Sale_Value", "Cu_Pay_Status", c_Payed, "cps_ID")
        ' 支付 is 1 when the sale row has an SV_Pay entry under CP_ID, as found by this px join.
        A += " Left Join (select sv_pay.svp_id,sv_id from sv_pay where cp_id=" & CP_ID & ") as px on px.sv_id=sale_value.sv_id "
        A += " Where Sale_Value.Bu_ID=" & Bu_ID
        A += " And Sale_Value.CF_ID=" & CF_ID
        A += " And Not Sale_Value.S_Value Is Null "
        A += " And Sale_Value.Currency=" & Currency
        ' Rows with zero remaining unpaid amount after excluding CP_ID are dropped. Payed status
        ' is not checked in this version.
        A += " And Not (Sale_Value.Ac_IO*S_Value - isnull(V,0))=0"

        Return DC.GetTable(A, True)

    End Function
#End Region

#Region "Sale Reports"

#End Region

End Class
