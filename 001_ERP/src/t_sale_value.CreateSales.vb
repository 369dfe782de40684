' Creates, reconciles and deletes sales-value records that are tied to ledger rows in a business
' unit's account books. Two queries list a customer's sales that are not yet checked, one row by
' row and one grouped. Two methods set or clear the checked flag. Each op_Sale_* method maps the
' unit's books of one type by ID and opens a single Op. For each selected ledger row it re-reads
' the row, inserts a t_sale_value and writes the new SV_ID back to that row. It then commits, or
' on any exception rolls back, closes the connection, shows the error and returns Nothing.
' op_Sale_Delete unlinks and deletes records under the same Op pattern.
Imports System.Data.SqlClient
Imports DataControl.DC
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.Math
Imports C1.Win.C1FlexGrid
Imports DataControl.MySqlHelper


Partial Public Class t_sale_value
    Inherits BaseTable

#Region "重要字段名称"
#End Region

#Region "======================对账/结算明细================================"

    ''' <summary>
    ''' Returns the unchecked sales rows of one business unit and one customer for reconciliation,
    ''' one line per Sale_Value record. Rows titled 销售折让 are left out, and temporary-price rows stay
    ''' in but are marked 临时价格. Quantity is multiplied by Ac_IO, so a row with Ac_IO -1 and S_Qty 20
    ''' shows 数量 -20.
    ''' </summary>
    Public Shared Function _Sale_Get_Authorized_To_Be_Checked(ByVal Bu_ID As Integer, _
                                                ByVal D As DateOption, _
                                                ByVal F As String, _
                                                ByVal Customer_ID As Integer, _
                                                ByVal Cur_CF_ID As Integer) As DataTable
        Dim S As String = ""
        '对账与结算表
        S = "Select " & _
            " Sale_Value.SV_ID,Sale_Value.Ac_IO,Sale_Value.Product_ID,Sale_Value.PS_ID,Sale_Value.Item_ID,Sale_Value.IV_ID,Sale_Value.IsTemp," & _
            "Isnull(Customer_Facility.CF_Chinese_Name,CF_English_name) As 客户工厂,Sale_Value.CF_ID,Sale_Value.Sub_Entity_Name As 生产基地," & _
            " Sale_Value.Program_ID, Program.Program_Name As 项目," & _
            " Account_Delivery.Contract_No As 客户运单号," & _
            "Sale_Value.Ac_Title_ID, Ac_Title.Ac_Title As 科目,S_Date As 发生日期," & _
            "Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本," & _
            " Invoice_Item_name As 开票品名, Invoice_Item_Spec As 开票规格, " & _
            "Sale_Value.Ac_IO*S_Qty As 数量,S_Price As 单价,S_Value As 金额,S_ValuePlusTax As 含税金额, Currency.Currency As 币种, " & _
            "Sale_Value.PayDate As 应收期限," & _
            "dbo.SV_Get_Invoiced(Sale_Value.SV_ID) as 开票," & _
            " Case When Sale_Value.IsTemp=1 Then '临时价格' Else '' End As 临时价格, " & _
            " SV_Remark As 备注 " & _
            " From Sale_Value " & _
            DC.LeftJoin("Sale_Value", "Bu_Ac", c_Ac_Book_ID) & _
            DC.LeftJoin("Sale_Value", "Item", c_Item_ID) & _
            DC.LeftJoin("Sale_Value", "Product", c_Product_ID) & _
            DC.LeftJoin("Sale_Value", "PS_Version", c_PS_ID) & _
            DC.Join("Sale_Value", "Customer_Facility", c_CF_ID) & _
            DC.LeftJoin("Sale_Value", c_Currency, c_Currency, "CID") & _
            DC.LeftJoin("Sale_Value", "Invoice_Status", c_S_Invoice, "IS_ID") & _
            DC.LeftJoin("Sale_Value", "Program", c_Program_ID) & _
            " Left Join Account_Delivery_Sheet On Account_Delivery_Sheet.Ac_Book_ID=Sale_Value.Ac_Book_ID And Account_Delivery_Sheet.SID=Sale_Value.SID " & _
            DC.LeftJoin("Account_Delivery_Sheet", "Account_Delivery", c_Delivery_ID) & _
            DC.LeftJoin("Sale_Value", "Ac_Title", c_Ac_Title_ID) & _
            " Where Sale_Value.Bu_ID=" & Bu_ID
        S &= ERP.Bu.MakeUp_Query_Date(c_S_Date, D, #1/1/1900#, #1/1/1900#)
        ' The filter text from SQL_Sale_Value_Filter follows a literal " And ", so it must always
        ' return a complete predicate. An empty string would leave the query ending in "And".
        S &= " And " & SQL_Sale_Value_Filter(F)
        ' The customer is matched through Customer_Facility, so a sales row is listed only if its
        ' CF_ID resolves to a facility of this customer.
        S &= " And Customer_Facility.Customer_ID=" & Customer_ID
        ' Isnull treats a NULL Checked value as unchecked, so rows that never had the flag set are
        ' still listed.
        S &= " And Isnull(Sale_Value.Checked,0)=0"
        S &= " And Sale_Value.Ac_Title_ID <> " & Ac_Title.Title_No.销售折让
        ' A Cur_CF_ID of zero or less means every facility of the customer; a positive value
        ' narrows the list to that one facility.
        If Cur_CF_ID > 0 Then
            S &= " And Sale_Value.CF_ID=" & Cur_CF_ID
        End If

        Return GetTable(S, True)
    End Function

    ''' <summary>
    ''' Grouped version of the query above, taking a Customer object and using its ID. It returns
    ''' one line per facility, product version, invoice name/spec and currency. Quantity and amounts
    ''' are summed after multiplying by Ac_IO, so 100 at Ac_IO 1 plus 30 at Ac_IO -1 gives 数量合计 70.
    ''' 平均单价 is a plain Avg of S_Price: prices 10 and 12 give 11 whatever the quantities.
    ''' </summary>
    Public Shared Function _Sale_Get_Authorized_To_Be_Checked_Sum(ByVal Bu_ID As Integer, _
                                                ByVal D As DateOption, _
                                                ByVal F As String, _
                                                ByVal C As Customer, _
                                                ByVal Cur_CF_ID As Integer) As DataTable
        Dim S As String = ""
        S = "Select " & _
            "Sale_Value.PS_ID," & _
            "Sale_Value.CF_Name As 客户工厂,Sale_Value.CF_ID," & _
            "Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本," & _
            " Invoice_Item_name As 开票品名, Invoice_Item_Spec As 开票规格, " & _
            "Sum(S_Qty*Sale_Value.Ac_IO) As 数量合计,Avg(S_Price) As 平均单价,Sum(S_Value*Sale_Value.Ac_IO) As 金额合计, Sum(S_ValuePlusTax*Sale_Value.Ac_IO) As 含税金额合计, Currency.Currency As 币种 " & _
            " From Sale_Value " & _
            DC.LeftJoin("Sale_Value", "Bu_Ac", c_Ac_Book_ID) & _
            DC.LeftJoin("Sale_Value", "Item", c_Item_ID) & _
            DC.LeftJoin("Sale_Value", "Product", c_Product_ID) & _
            DC.LeftJoin("Sale_Value", "PS_Version", c_PS_ID) & _
            DC.Join("Sale_Value", "Customer_Facility", c_CF_ID) & _
            DC.LeftJoin("Sale_Value", c_Currency, c_Currency, "CID") & _
            DC.LeftJoin("Sale_Value", "Invoice_Status", c_S_Invoice, "IS_ID") & _
            DC.LeftJoin("Sale_Value", "Program", c_Program_ID) & _
            DC.LeftJoin("Sale_Value", "Ac_Title", c_Ac_Title_ID) & _
            " Where Sale_Value.Bu_ID=" & Bu_ID
        S &= ERP.Bu.MakeUp_Query_Date(c_S_Date, D, #1/1/1900#, #1/1/1900#)
        S &= " And " & SQL_Sale_Value_Filter(F)
        S &= " And Customer_Facility.Customer_ID=" & C.ID
        S &= " And Isnull(Sale_Value.Checked,0)=0"
        ' Unlike the detail query, rows with a temporary price are excluded, so these totals cover
        ' only records whose IsTemp is 0 or NULL.
        S &= " And Isnull(Sale_Value.IsTemp,0)=0 "
        S &= " And Sale_Value.Ac_Title_ID <> " & Ac_Title.Title_No.销售折让
        If Cur_CF_ID > 0 Then
            S &= " And Sale_Value.CF_ID=" & Cur_CF_ID
        End If
        ' Every non-aggregated column in the select list must appear in this Group By. A column
        ' added to the select list needs adding here too, or SQL Server rejects the query.
        S &= " Group By Sale_Value.CF_ID,Sale_Value.CF_Name,"
        S &= ""
        S &= "Sale_Value.PS_ID,Product.Abb,Product.Product_PartNo,PS_Version.PS_Version,Sale_Value.Invoice_Item_Name,Sale_Value.Invoice_Item_Spec,Currency.Currency "
        Return GetTable(S, True)
    End Function


    ''' <summary>
    ''' Loads the records named in SV_List and marks each one as checked. It stamps the current
    ''' role's HR ID and name, and the time from Get_Db_Now. Each record is saved by its own
    ''' Update_DirtyCols call, with no shared Op, so records updated before a failure stay checked.
    ''' </summary>
    Public Shared Function Check_Sale_Value(ByVal SV_List As List(Of Long))
        Dim SV As New t_sale_value
        Dim L As List(Of t_sale_value) = SV.ListMe(SV_List)
        Dim SV_item As t_sale_value
        For i As Integer = 0 To L.Count - 1
            SV_item = L.Item(i)
            SV_item.f_Checked = True
            SV_item.f_Check_OP_Editor = theRole.HR_ID
            SV_item.f_Check_OP_Editor_Name = theRole.HR_Name
            SV_item.f_Check_OP_Time = Get_Db_Now()

            SV_item.Update_DirtyCols()
        Next
    End Function
    ''' <summary>
    ''' Clears the checked flag on the given records, returning False or True. The records are
    ''' scanned first, so one invoiced record stops the whole call with a message before any record
    ''' changes.
    ''' </summary>
    Public Shared Function Check_Sale_Value_Ini_Not_Checked(ByVal SV_List As List(Of Long))
        Dim SV As New t_sale_value
        Dim L As List(Of t_sale_value) = SV.ListMe(SV_List)
        For i As Integer = 0 To L.Count - 1
            ' Any non-zero f_S_Invoice counts as invoiced here. The delete method further down
            ' uses >= 1 for the same test.
            If L.Item(i).f_S_Invoice <> 0 Then
                MsgBox("销售记录已经开票，无法恢复为未开票！")
                Return False
            End If
        Next
        Dim SV_item As t_sale_value

        For i As Integer = 0 To L.Count - 1
            SV_item = L.Item(i)
            SV_item.f_Checked = False
            SV_item.Update_DirtyCols()
        Next
        Return True
    End Function
#End Region
#Region "生成销售"
    ''' <summary>
    ''' 生成销售，出库给其它车间
    ''' </summary>
    Public Shared Function op_Sale_Bu(ByVal B As Bu, ByVal AcR As System.Collections.ArrayList) As Op
        ' Holds the transaction returned to the caller; it stays Nothing, or is reset to Nothing,
        ' when any step fails.
        Dim op As Op = Nothing
        '生成销售
        Dim B_PCB_List As List(Of Ac_Book) = B.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
        ' Maps each finished-goods book of this unit by ID. A selected row from any other book
        ' gets Nothing for AcB, so the later use of AcB.Ac_Table throws and rolls back the whole
        ' batch.
        Dim BH As New Hashtable
        ' Hashtable.Add throws on a duplicate key, and this loop runs before the Try, so such an
        ' error is not caught by this method.
        For i As Integer = 0 To B_PCB_List.Count - 1
            BH.Add(B_PCB_List.Item(i).ID, B_PCB_List.Item(i))
        Next
        Try
            ' Every insert and ledger update below goes through this one Op, so the batch is
            ' committed or rolled back as a whole.
            op = New Op(op_Code.销售_出库转销售, "出库给其他车间--生成销售", True, True, "")

            For i As Integer = 0 To AcR.Count - 1   ' 生成销售记录, 将所有资料、切孔资料生成销售记录.交货给其它生产基地客户
                Dim R As DataRow = CType(AcR(i), DataRow)
                Dim AcB_ID As Int64 = R(c_Ac_Book_ID)
                Dim AcB As Ac_Book = CType(BH.Item(AcB_ID), Ac_Book)
                Dim Ac_ID As Int64 = R(c_Ac_ID)
                Dim S As New t_sale_value

                ' Re-reads the ledger row by Ac_ID through the op, so the title and SV_ID checks
                ' use the current database values, not the caller's copy.
                R = op.GetRow("Select * From " & AcB.Ac_Table & " Where Ac_ID=" & Ac_ID)
                Dim AcTitle As Ac_Title.Title_No = CType(R(c_Ac_Title_ID), Ac_Title.Title_No)
                ' Only 出库 and 库存帐重估增加 rows that have no SV_ID are converted. A row already linked
                ' by an earlier run is skipped, so running again on the same selection adds no
                ' duplicates.
                If (AcTitle = Ac_Title.Title_No.出库 Or AcTitle = Ac_Title.Title_No.库存帐重估增加) AndAlso _
                    IsDBNull(R(c_SV_ID)) Then
                    S.f_Ac_Book_ID = AcB.ID
                    S.f_Ac_ID = Ac_ID
                    ' An outbound 出库 row becomes a positive 收货 sale (Ac_IO 1). A revaluation
                    ' increase becomes a negative 库存帐重估减少 entry (Ac_IO -1).
                    Select Case AcTitle
                        Case Ac_Title.Title_No.出库
                            S.f_Ac_IO = 1
                            S.f_Ac_Title_ID = Ac_Title.Title_No.收货
                        Case Ac_Title.Title_No.库存帐重估增加
                            S.f_Ac_IO = -1
                            S.f_Ac_Title_ID = Ac_Title.Title_No.库存帐重估减少
                    End Select
                    S.f_Bu_ID = B.ID
                    S.f_Program_ID = op_CPP.Get_Program_ID_By_Product_ID_CF_ID(R(c_Product_ID), R("Ac_entity"))
                    S.f_CF_ID = R("Ac_Entity")
                    S.f_Company_ID = RALDATEC.ID
                    S.f_Customer_ID = (New t_Customer_Facility(S.f_CF_ID)).f_Customer_ID
                    S.f_Item_ID = R(c_Item_ID)
                    S.f_IV_ID = R(c_IV_ID)
                    S.f_opDate = Now
                    S.f_Product_ID = R(c_Product_ID)
                    S.f_PS_ID = R(c_PS_ID)
                    S.f_S_Date = R("ac_date")
                    ' The sign lives in Ac_IO, not in the quantity. An outbound ledger quantity of
                    ' -50 is stored as S_Qty 50.
                    S.f_S_Qty = Abs(R("Ac_quantity"))
                    S.f_SID = R(c_SID)
                    S.f_S_Invoice = 0
                    S.f_Payed = 0
                    S.f_SV_LotID = R("LotID")
                    S.f_SV_LotTable = "Lot"
                    ' Insert must run before the next line, because S.IDValue is only available
                    ' once the record exists.
                    S.Insert(op)  '新加入快码
                    ' Writing the new SV_ID into the ledger row links it to the sale, which is
                    ' exactly what the IsDBNull(SV_ID) test checks on later runs.
                    op.Update(AcB.Ac_Table, c_SV_ID, S.IDValue, c_Ac_ID, Ac_ID)
                    If R.Table.Columns.Contains("登记") Then
                        R.Item("登记") = True
                    End If
                End If

            Next
            ' Commits only after every row has been processed; an exception on any row reaches the
            ' Catch and rolls back the earlier inserts as well.
            op.Commit()
        Catch ex As Exception
            If op IsNot Nothing Then
                op.RollBack()
            End If
            op = Nothing
            DC.CloseConnection()
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        Return op
    End Function
    ''' <summary>
    ''' 生成销售,从发货,出大账，金额的销售，以会计帐为准
    ''' op_Sale_EXW 从发货--生成销售
    ''' </summary>
    Public Shared Function op_Sale_EXW(ByVal B As Bu, ByVal AcR As System.Collections.ArrayList) As Op
        ' Same flow as op_Sale_Bu, over finished-goods books, for shipped goods. It adds the
        ' program from the account sheet, the delivery ID, editor stamps and contract pricing.
        Dim op As Op = Nothing
        '生成销售
        Dim B_PCB_List As List(Of Ac_Book) = B.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
        Dim BH As New Hashtable
        For i As Integer = 0 To B_PCB_List.Count - 1
            BH.Add(B_PCB_List.Item(i).ID, B_PCB_List.Item(i))
        Next
        Try
            op = New Op(op_Code.销售_发货生成, "从发货--生成销售", True, True, "")

            For i As Integer = 0 To AcR.Count - 1   ' 生成销售记录
                Dim R As DataRow = CType(AcR(i), DataRow)
                Dim AcB_ID As Int64 = R(c_Ac_Book_ID)
                Dim AcB As Ac_Book = CType(BH.Item(AcB_ID), Ac_Book)
                Dim Ac_ID As Int64 = R(c_Ac_ID)
                Dim S As New t_sale_value

                R = op.GetRow("Select * From " & AcB.Ac_Table & " Where Ac_ID=" & Ac_ID)
                Dim sID As Int64 = R(c_SID)
                ' Loads the account sheet for the row's SID inside the same op; its
                ' f_Out_Program_ID is used for the program below.
                Dim Accessory As New t_Account_Sheet(op, sID)

                Dim AcTitle As Ac_Title.Title_No = CType(R(c_Ac_Title_ID), Ac_Title.Title_No)
                ' Skips rows that already carry an SV_ID and refund rows titled 货物退回_退钱.
                If CLng(DC.Isnull(R(c_SV_ID), 0)) <= 0 AndAlso AcTitle <> Ac_Title.Title_No.货物退回_退钱 AndAlso IsDBNull(R(c_SV_ID)) Then
                    S.f_Ac_Book_ID = AcB.ID
                    S.f_Ac_ID = Ac_ID
                    ' The listed titles become revenue (主营业务收入, Ac_IO 1), and a revaluation
                    ' increase becomes a negative 库存帐重估减少. Any other title leaves Ac_IO and
                    ' Ac_Title_ID unassigned by this method.
                    Select Case AcTitle
                        Case 657, Ac_Title.Title_No.返修_再销售_正常收费, Ac_Title.Title_No.销售折让_赔偿
                            S.f_Ac_IO = 1
                            S.f_Ac_Title_ID = Ac_Title_SV.主营业务收入
                        Case Ac_Title.Title_No.库存帐重估增加
                            S.f_Ac_IO = -1
                            S.f_Ac_Title_ID = Ac_Title.Title_No.库存帐重估减少
                    End Select

                    S.f_Company_ID = RALDATEC.ID
                    S.f_Bu_ID = B.ID
                    S.f_CF_ID = R("Ac_Entity")
                    ' Customer ID and facility name are looked up through objCF_ID only for a
                    ' positive CF_ID; otherwise they keep their initial values.
                    If S.f_CF_ID > 0 Then
                        S.f_Customer_ID = S.objCF_ID.f_Customer_ID
                        S.f_CF_Name = S.objCF_ID.f_CF_Chinese_Name
                    End If
                    ' A program ID recorded on the account sheet takes priority; the product and
                    ' facility lookup is used only when that ID is zero or less.
                    If Accessory.f_Out_Program_ID > 0 Then
                        S.f_Program_ID = Accessory.f_Out_Program_ID
                    Else
                        S.f_Program_ID = op_CPP.Get_Program_ID_By_Product_ID_CF_ID(R(c_Product_ID), R("Ac_entity"))
                    End If
                    S.f_Item_ID = R(c_Item_ID)
                    S.f_IV_ID = R(c_IV_ID)
                    S.f_opDate = Now
                    S.f_Product_ID = R(c_Product_ID)
                    S.f_PS_ID = R(c_PS_ID)
                    S.f_S_Date = R("ac_date")
                    S.f_S_Qty = Abs(R("Ac_quantity"))
                    S.f_SID = R(c_SID)
                    ' A NULL delivery ID on the ledger row is stored as 0.
                    S.f_Delivery_ID = DC.Isnull(R(c_Delivery_ID), 0)
                    S.f_S_Invoice = 0
                    S.f_Payed = 0
                    S.f_RecDate = Get_Db_Now()
                    S.f_Editor = theRole.HR_ID
                    S.f_Editor_Name = theRole.HR_Name
                    S.f_Checked = False
                    ' Runs after product, facility, quantity and date are set and before Insert,
                    ' so whatever it sets on S is saved with the new record.
                    S.Update_Price_Value_By_Contract()
                    S.Insert(op)  '新加入快码
                    op.Update(AcB.Ac_Table, c_SV_ID, S.IDValue, c_Ac_ID, Ac_ID)
                    If R.Table.Columns.Contains("登记") Then
                        R.Item("登记") = True
                    End If
                End If

            Next
            op.Commit()
        Catch ex As Exception
            If op IsNot Nothing Then
                op.RollBack()
            End If
            op = Nothing
            DC.CloseConnection()
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        Return op
    End Function
    ''' <summary>
    ''' 生成销售，在外仓库出库的
    ''' </summary>
    Public Shared Function op_Sale_AW(ByVal B As Bu,
                                      ByVal AcR As System.Collections.ArrayList) As Op

        ' Same transaction pattern over the unit's 在外仓库帐 books. The per-row work is handed to
        ' op_Sale_AW_sub with the shared op.
        Dim op As Op = Nothing
        '生成销售
        Dim B_PCB_List As List(Of Ac_Book) = B.Get_Ac_Books_byType(Ac_Book_Type.在外仓库帐)

        Dim BH As New Hashtable
        For i As Integer = 0 To B_PCB_List.Count - 1
            BH.Add(B_PCB_List.Item(i).ID, B_PCB_List.Item(i))
        Next
        Try
            op = New Op(op_Code.销售_从外部仓库, "从外部仓库--生成销售", True, True, "")

            For i As Integer = 0 To AcR.Count - 1   ' 生成销售记录
                Dim R As DataRow = CType(AcR(i), DataRow)
                Dim AcB_ID As Int64 = R(c_Ac_Book_ID)
                Dim AcB As Ac_Book = CType(BH.Item(AcB_ID), Ac_Book)
                Dim Ac_ID As Int64 = R(c_Ac_ID)
                ' Passes the op itself, so the sub's writes can take part in this method's commit
                ' or rollback.
                op_Sale_AW_sub(op, AcB, Ac_ID, 0)
            Next
            op.Commit()
        Catch ex As Exception
            If op IsNot Nothing Then
                op.RollBack()
            End If
            op = Nothing
            DC.CloseConnection()
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        Return op

    End Function
    ''' <summary>
    ''' 生成销售，从寄存仓
    ''' </summary>
    Public Shared Function op_Sale_Deposit(ByVal B As Bu, ByVal AcR As System.Collections.ArrayList) As Op
        ' Same flow as op_Sale_Bu, over the unit's 成品寄存客户帐 books. It fills the basic sale fields
        ' only, with no contract pricing, editor stamp or delivery ID.
        Dim op As Op = Nothing
        '生成销售
        Dim B_PCB_List As List(Of Ac_Book) = B.Get_Ac_Books_byType(Ac_Book_Type.成品寄存客户帐)
        Dim BH As New Hashtable
        For i As Integer = 0 To B_PCB_List.Count - 1
            BH.Add(B_PCB_List.Item(i).ID, B_PCB_List.Item(i))
        Next
        Try
            op = New Op(op_Code.销售_寄存仓转销售, "从寄存仓库--生成销售", True, True, "")

            For i As Integer = 0 To AcR.Count - 1   ' 生成销售记录, 将所有资料、切孔资料生成销售记录
                Dim R As DataRow = CType(AcR(i), DataRow)
                Dim AcB_ID As Int64 = R(c_Ac_Book_ID)
                Dim AcB As Ac_Book = CType(BH.Item(AcB_ID), Ac_Book)
                Dim Ac_ID As Int64 = R(c_Ac_ID)
                Dim S As New t_sale_value

                ' Re-reads the ledger row inside the op so the SV_ID and title checks see current
                ' data.
                R = op.GetRow("Select * From " & AcB.Ac_Table & " Where Ac_ID=" & Ac_ID)
                Dim AcTitle As Ac_Title.Title_No = CType(R(c_Ac_Title_ID), Ac_Title.Title_No)
                ' Only an unlinked 减少 row is turned into a sale here. 减少 sets
                ' Ac_IO and the title.
                If IsDBNull(R(c_SV_ID)) AndAlso AcTitle = Ac_Title.Title_No.减少 Then
                    S.f_Ac_Book_ID = AcB.ID
                    S.f_Ac_ID = Ac_ID
                    Select Case AcTitle
                        Case Ac_Title.Title_No.减少
                            S.f_Ac_IO = 1
                            S.f_Ac_Title_ID = 2304 '发货寄存到客户仓库
                    End Select

                    S.f_Bu_ID = B.ID
                    S.f_Program_ID = op_CPP.Get_Program_ID_By_Product_ID_CF_ID(R(c_Product_ID), R("Ac_entity"))
                    S.f_CF_ID = R("Ac_Entity")
                    S.f_Company_ID = RALDATEC.ID
                    S.f_Customer_ID = (New t_Customer_Facility(S.f_CF_ID)).f_Customer_ID
                    S.f_Item_ID = R(c_Item_ID)
                    S.f_IV_ID = R(c_IV_ID)
                    S.f_opDate = Now
                    S.f_Product_ID = R(c_Product_ID)
                    S.f_PS_ID = R(c_PS_ID)
                    S.f_S_Date = R("ac_date")
                    S.f_S_Qty = Abs(R("Ac_quantity"))
                    S.f_SID = R(c_SID)
                    S.f_S_Invoice = 0
                    S.f_Payed = 0
                    S.Insert(op)  '新加入快码
                    op.Update(AcB.Ac_Table, c_SV_ID, S.IDValue, c_Ac_ID, Ac_ID)
                    If R.Table.Columns.Contains("登记") Then
                        R.Item("登记") = True
                    End If
                End If

            Next
            op.Commit()
        Catch ex As Exception
            If op IsNot Nothing Then
                op.RollBack()
            End If
            op = Nothing
            DC.CloseConnection()
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        Return op
    End Function
    ''' <summary>
    ''' op_Sale_Delete(本来不可以删除，但加上错的不开票，导致账类Sale_Value无法同源删除)
    ''' </summary>
    Public Shared Function op_Sale_Delete(ByVal AcR As System.Collections.ArrayList) As Op
        ' A Nothing or empty list returns Nothing without asking the user.
        If AcR Is Nothing Then
            op_Sale_Delete = Nothing
            Exit Function
        End If
        If AcR.Count = 0 Then
            op_Sale_Delete = Nothing
            Exit Function
        End If
        ' Answering No to the confirmation returns Nothing and changes nothing.
        If MsgBox("删除销售项，将同时删除销售金额。确定要删除这些销售项吗？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            op_Sale_Delete = Nothing
            Exit Function
        End If

        Dim L As New List(Of t_sale_value)
        ' Here AcR holds SV_ID values, not DataRows as in the creation methods. Every record is
        ' loaded and checked before the Op opens. One checked or invoiced record (S_Invoice >= 1)
        ' cancels the whole delete.
        For i As Integer = 0 To AcR.Count - 1
            Dim SV_ID As Long = CLng(AcR.Item(i))
            Dim SV As New t_sale_value(SV_ID)
            If SV.f_Checked = True OrElse SV.f_S_Invoice >= 1 Then
                MsgBox("已对账或者已开票，不能删除销售款。")
                Return Nothing
            End If
            L.Add(SV)
        Next
        Dim op As Op = Nothing
        Try
            op = New Op(op_Code.销售价格, "删除销售项", True, True, "")
            For i As Integer = 0 To L.Count - 1
                Dim R As t_sale_value = L.Item(i)
                Dim Bu_Ac_ID As Long = R.f_Ac_Book_ID
                Dim Ac_ID As Long = R.f_Ac_ID

                ' Finds the ledger table name from bu_ac for the record's book. A missing book
                ' makes Rows(0) throw, which rolls back the deletes made so far.
                Dim t As DataTable = GetTable("select ac_table from bu_ac where ac_book_id=" & Bu_Ac_ID, True)
                Dim Ac_Table As String = t.Rows(0).Item("ac_table")
                ' Writes the SV_ID column of the linked ledger row through the same op before the
                ' sales record itself is deleted.
                op.Update(Ac_Table, c_SV_ID, New Object(0) {}, c_Ac_ID, Ac_ID, "")

                ' The delete joins the same Op, so the ledger update and the record removal commit
                ' or roll back together.
                R.Delete(op)
            Next
            op.Commit()
        Catch ex As Exception
            If op IsNot Nothing Then
                op.RollBack()
            End If
            op = Nothing
            DC.CloseConnection()
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        ' Returns the committed op, or Nothing if an exception was caught.
        op_Sale_Delete = op
    End Function
#End Region

End Class
