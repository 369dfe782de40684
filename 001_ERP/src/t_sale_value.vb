' Represents one sale value row: it names every column, lazily loads the business unit the row
' belongs to, and builds the query text for customer settlement sheets. Its shared op_ routines
' create sale rows from outbound sheet entries or from external warehouse journal rows, and they
' delete those rows again. Each creating routine writes the new SV_ID back onto its source row,
' and a source row that already has an SV_ID is skipped, so running the EXW or AW step again does
' not duplicate a sale. The public routines follow one pattern: build an Op, make the inserts and
' updates through it, and commit once. On an exception they roll back or call AfterFail and report
' the error in a message box. The S_Invoice status is switched in bulk, and the quantity not yet
' invoiced is S_Qty minus the summed Qty of the SV_CII rows that point at this sale.
Imports System.Data.SqlClient
Imports DataControl
Imports ERP.ERP_RALDATEC
<Serializable()>
Partial Public Class t_sale_value
    Inherits BaseTable
    ''' <summary>
    ''' Each constant is the exact column name. It is used as a DataRow index, such as r(c_SV_ID),
    ''' and as the column argument to mop.Update and Update, so renaming a column means changing its
    ''' constant here.
    ''' </summary>
    Public Const c_SV_ID As String = "SV_ID"
    Public Const c_Customer_ID As String = "Customer_ID"
    Public Const c_CF_ID As String = "CF_ID"
    Public Const c_CF_Name As String = "CF_Name"
    Public Const c_CPO_ID As String = "CPO_ID"
    Public Const c_CPOI_ID As String = "CPOI_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_PS_ID As String = "PS_ID"
    Public Const c_Program_ID As String = "Program_ID"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_CPOI_Qty As String = "CPOI_Qty"
    Public Const c_Ac_Title_ID As String = "Ac_Title_ID"
    Public Const c_Ac_IO As String = "Ac_IO"
    Public Const c_S_Date As String = "S_Date"
    Public Const c_Pallet_ID As String = "Pallet_ID"
    Public Const c_Delivery_Qty As String = "Delivery_Qty"
    Public Const c_Left_Qty As String = "Left_Qty"
    Public Const c_S_Qty_Invoice As String = "S_Qty_Invoice"
    Public Const c_S_Invoice As String = "S_Invoice"
    Public Const c_S_Real_Invoiced_Qty As String = "S_Real_Invoiced_Qty"
    Public Const c_RID As String = "RID"
    Public Const c_S_Qty As String = "S_Qty"
    Public Const c_S_Price As String = "S_Price"
    Public Const c_S_Value As String = "S_Value"
    Public Const c_S_TaxRate As String = "S_TaxRate"
    Public Const c_S_PricePlusTax As String = "S_PricePlusTax"
    Public Const c_S_ValuePlusTax As String = "S_ValuePlusTax"
    Public Const c_S_PriceTax As String = "S_PriceTax"
    Public Const c_S_ValueTax As String = "S_ValueTax"
    Public Const c_Invoice_Item_No As String = "Invoice_Item_No"
    Public Const c_Invoice_Item_Name As String = "Invoice_Item_Name"
    Public Const c_Invoice_Item_Spec As String = "Invoice_Item_Spec"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Ac_Book_ID As String = "Ac_Book_ID"
    Public Const c_Ac_ID As String = "Ac_ID"
    Public Const c_RecDate As String = "RecDate"
    Public Const c_opDate As String = "opDate"
    Public Const c_SID As String = "SID"
    Public Const c_SV_Remark As String = "SV_Remark"
    Public Const c_Delivery_ID As String = "Delivery_ID"
    Public Const c_Currency As String = "Currency"
    Public Const c_PayDate As String = "PayDate"
    Public Const c_Payed As String = "Payed"
    Public Const c_Account_Sheet_Table As String = "Account_Sheet_Table"
    Public Const c_AW_ID As String = "AW_ID"
    Public Const c_Editor As String = "Editor"
    Public Const c_Editor_Name As String = "Editor_Name"
    Public Const c_Checked As String = "Checked"
    Public Const c_Check_OP_Editor As String = "Check_OP_Editor"
    Public Const c_Check_OP_Editor_Name As String = "Check_OP_Editor_Name"
    Public Const c_Check_OP_Time As String = "Check_OP_Time"
    Public Const c_Sub_Entity_ID As String = "Sub_Entity_ID"
    Public Const c_Sub_Entity_Name As String = "Sub_Entity_Name"
    Public Const c_IsTemp As String = "IsTemp"
    Public Const c_SV_LotTable As String = "SV_LotTable"
    Public Const c_SV_LotID As String = "SV_LotID"
    ''' <summary>
    ''' cl_Field, cl_Field_C and mCols list the same columns in the same order. When a column is
    ''' added or removed, change all three together with its c_ constant.
    ''' </summary>
    Public Const cl_Field As String = "SV_ID,Customer_ID,CF_ID,CF_Name,CPO_ID,CPOI_ID,Item_ID,IV_ID,PS_ID,Program_ID,Product_ID,CPOI_Qty,Ac_Title_ID,Ac_IO,S_Date,Pallet_ID,Delivery_Qty,Left_Qty,S_Qty_Invoice,S_Invoice,S_Real_Invoiced_Qty,RID,S_Qty,S_Price,S_Value,S_TaxRate,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax,Invoice_Item_No,Invoice_Item_Name,Invoice_Item_Spec,Bu_ID,Company_ID,Ac_Book_ID,Ac_ID,RecDate,opDate,SID,SV_Remark,Delivery_ID,Currency,PayDate,Payed,Account_Sheet_Table,AW_ID,Editor,Editor_Name,Checked,Check_OP_Editor,Check_OP_Editor_Name,Check_OP_Time,Sub_Entity_ID,Sub_Entity_Name,IsTemp,SV_LotTable,SV_LotID"
    Public Const cl_Field_C As String = "SV_ID,Customer_ID,CF_ID,CF_Name,CPO_ID,CPOI_ID,Item_ID,IV_ID,PS_ID,Program_ID,Product_ID,CPOI_Qty,Ac_Title_ID,Ac_IO,S_Date,Pallet_ID,Delivery_Qty,Left_Qty,S_Qty_Invoice,S_Invoice,S_Real_Invoiced_Qty,RID,S_Qty,S_Price,S_Value,S_TaxRate,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax,Invoice_Item_No,Invoice_Item_Name,Invoice_Item_Spec,Bu_ID,Company_ID,Ac_Book_ID,Ac_ID,RecDate,opDate,SID,SV_Remark,Delivery_ID,Currency,PayDate,Payed,Account_Sheet_Table,AW_ID,Editor,Editor_Name,Checked,Check_OP_Editor,Check_OP_Editor_Name,Check_OP_Time,Sub_Entity_ID,Sub_Entity_Name,IsTemp,SV_LotTable,SV_LotID"
    ''' <summary>
    ''' cl_Sum holds the numeric columns. cl_Dot2 takes the quantities and the tax rate out of that
    ''' set, cl_Dot10 takes the price, value and tax-amount columns, and cl_Dot4 is empty.
    ''' </summary>
    Public Const cl_Sum As String = "CPOI_Qty,Delivery_Qty,Left_Qty,S_Price,S_Value,S_TaxRate,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax"
    Public Const cl_Sum_C As String = "CPOI_Qty,Delivery_Qty,Left_Qty,S_Price,S_Value,S_TaxRate,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax"
    Public Const cl_Dot2 As String = "CPOI_Qty,Delivery_Qty,Left_Qty,S_TaxRate"
    Public Const cl_Dot2_C As String = "CPOI_Qty,Delivery_Qty,Left_Qty,S_TaxRate"
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = "S_Price,S_Value,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax"
    Public Const cl_Dot10_C As String = "S_Price,S_Value,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax"
    Public Const cl_Field_With_Alias As String = ""
    Public Const cl_Field_Alias As String = ""
    Private mDefault_ConnectionString As String
    Private mDefault_DataBase As String
    ''' <summary>
    ''' Holds cached related-row objects, one per foreign-key column. objCF_ID, which the creation
    ''' routines read for the customer ID, is one of them.
    ''' </summary>
    Private _objAW_ID As t_Awarehouse
    Private _objCurrency As t_Currency
    Private _objAc_Book_ID As t_Bu_ac
    Private _objIV_ID As t_Item_Version
    Private _objSID As t_Account_Sheet
    Private _objBu_ID As t_Bu
    Private _objCustomer_ID As t_Customer
    Private _objProgram_ID As t_Program
    Private _objAc_Title_ID As t_Ac_Title
    Private _objProduct_ID As t_Product
    Private _objDelivery_ID As t_Account_Delivery
    Private _objCompany_ID As t_Company
    Private _objItem_ID As t_Item
    Private _objCF_ID As t_Customer_Facility
    Private _objPS_ID As t_Ps_Version
    Public Event Object_AfterEdit As Object_AfterEditEventHandler
    ''' <summary>
    ''' mIDCol names the key column. mCols repeats every column in lower case.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = "SV_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"sv_id", "customer_id", "cf_id", "cf_name", "cpo_id", "cpoi_id", "item_id", "iv_id", "ps_id", "program_id", "product_id", "cpoi_qty", "ac_title_id", "ac_io", "s_date", "pallet_id", "delivery_qty", "left_qty", "s_qty_invoice", "s_invoice", "s_real_invoiced_qty", "rid", "s_qty", "s_price", "s_value", "s_taxrate", "s_priceplustax", "s_valueplustax", "s_pricetax", "s_valuetax", "invoice_item_no", "invoice_item_name", "invoice_item_spec", "bu_id", "company_id", "ac_book_id", "ac_id", "recdate", "opdate", "sid", "sv_remark", "delivery_id", "currency", "paydate", "payed", "account_sheet_table", "aw_id", "editor", "editor_name", "checked", "check_op_editor", "check_op_editor_name", "check_op_time", "sub_entity_id", "sub_entity_name", "istemp", "sv_lottable", "sv_lotid"})

    ''' <summary>
    ''' The cached business unit. It is filled by the constructor, by the setter, or on the first
    ''' read of Bu.
    ''' </summary>
    Private _B As Bu    '此销售所属的业务实体

    ''' <summary>
    ''' 此销售所属的业务实体
    ''' </summary>
    Public Property Bu() As Bu
        Get
            ' Looks the unit up only when nothing is cached and f_Bu_ID is positive. A row with
            ' Bu_ID 0 therefore returns Nothing, and after one lookup a later change to f_Bu_ID
            ' does not refresh _B.
            If _B Is Nothing And f_Bu_ID > 0 Then
                _B = RALDATEC.GetBu(f_Bu_ID)
            End If
            Return _B
        End Get
        Set(ByVal value As Bu)
            _B = value
        End Set
    End Property
    ''' <summary>
    ''' 此销售所属的业务实体
    ''' </summary>
    Public Sub New(ByVal B As Bu)
        ' Chains to the constructor that takes the unit's SV_Table, so the row binds to that
        ' unit's sale table. It then caches B so that Bu never needs a lookup; a Nothing B fails
        ' on the B.SV_Table access.
        Me.New(B.SV_Table)
        _B = B
    End Sub
    ''' <summary>
    ''' To_Invoiced_Qty and To_Invoiced_Value are not in any column list. They only carry whatever
    ''' value a caller computes and stores here.
    ''' </summary>
    Private _To_Invoiced_Qty As Decimal

    ''' <summary>
    ''' 待开票数量,计算出来的.
    ''' </summary>
    Public Property To_Invoiced_Qty() As Decimal
        Get
            Return _To_Invoiced_Qty
        End Get
        Set(ByVal value As Decimal)
            _To_Invoiced_Qty = value
        End Set
    End Property
    Private _To_Invoiced_Value As Decimal

    ''' <summary>
    ''' 待开票金额，计算出来的
    ''' </summary>
    Public Property To_Invoiced_Value() As Decimal
        Get
            Return _To_Invoiced_Value
        End Get
        Set(ByVal value As Decimal)
            _To_Invoiced_Value = value
        End Set
    End Property
    ''' <summary>
    ''' 销售科目
    ''' </summary>
    Public Property Sale_Title() As Ac_Title_SV
        Get
            ' Casts the stored numeric title ID to the Ac_Title_SV enum. The setter stores the
            ' enum's Long value back, so a number with no enum member still passes through
            ' unchanged.
            Return CType(f_Ac_Title_ID, Ac_Title_SV)
        End Get
        Set(ByVal value As Ac_Title_SV)
            f_Ac_Title_ID = CType(value, Long)
        End Set
    End Property
    ''' <summary>
    ''' 是否正常的销售科目，不是“到客户处寄售” and 不是 “收客户返品”这两个科目。
    ''' </summary>
    Function IsNormalTitle() As Boolean
        ' Exactly these four title IDs count as not normal. Every other value, including 0,
        ' returns True.
        If DC.Equals_Any(f_Ac_Title_ID, 2305, 2349, 2351, 2399) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' 生成该客户应该Ini的记录（由公司初始化到电脑中的）
    ''' </summary>
    Function Get_Customer_Settle_Ini(ByVal B As Bu) As DataTable
        ' The settlement columns and joins are shared with Get_Customer_Settle. "Where 1=1" lets
        ' the title condition be added with a plain " And". The rows come back newest Ac_ID first.
        Dim T As String = "Sale_Value"
        Dim tb As DataTable
        tb = DC.GetTable("Select " & Ac_Pro_SO_Field_To_Settle(B) & _
            Ac_Pro_SO_From_Table_To_Settle(B) & _
            "Where 1=1 " & _
            " And " & T & ".Ac_Title_ID=" & Ac_Title_SV.销售初始化 & " Order By Ac_ID Desc ", True)
        Return tb
    End Function
    ''' <summary>
    ''' 生成该结算单
    ''' </summary>
    Function Get_Customer_Settle(ByVal B As Bu, ByVal Filter As String, ByVal D As DateOption) As DataTable
        Dim tb As DataTable
        ' The free-text Filter is matched across program name, facility Chinese name, product
        ' abbreviation, name, part number and item. A date clause on S_Date, built from the
        ' DateOption, is then appended, and rows are ordered by the sheet's SID ascending.
        tb = DC.GetTable("Select " & Ac_Pro_SO_Field_To_Settle(B) & _
            Ac_Pro_SO_From_Table_To_Settle(B) & _
            " Where " & DC.SQL_MakeUp_Multi_Filter("Program.Program_Name,Customer_Facility.CF_CHinese_Name,Product.Abb,Product.Product_Name,Product.Product_PartNo,Item.Item", "", "", Filter) & _
            Bu.MakeUp_Query_Date("Sale_Value.S_Date", D, #1/1/1900#, #1/1/1900#) & _
            " Order By " & B.Account_Sheet_Table & ".SID Asc ", True)
        Return tb
    End Function
    ''' <summary>
    ''' 销售结算单--所需要的字段
    ''' </summary>
    Function Ac_Pro_SO_Field_To_Settle(ByVal B As Bu) As String
        Dim T As String = "Sale_Value"
        Dim StmT As String = B.Account_Sheet_Table
        ' Chinese aliases become the grid headings. The 开票 column is a bit that is 1 only when
        ' S_Invoice is 2, with Null treated as 0. For example, S_Invoice 3 gives 0 and S_Invoice 2
        ' gives 1.
        Return T & ".SV_ID,S_Date As 日期," & T & ".Ac_IO, " & T & _
            ".CF_ID, CF_Chinese_Name As 客户, " & T & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目," & _
            T & ".Product_ID," & T & ".PS_ID," & T & ".Item_ID," & T & ".IV_ID, Program.Pm_Code As 项目代码,Product.Product_PartNo As 客户零件号,Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称,PS_Version.PS_Version As 版本,S_Qty As 数量, S_Price As 单价, S_Value As 金额, SV_Remark As 备注, " & _
            T & ".SID,  Convert(bit,Case When Isnull(S_Invoice,0)=2 Then 1 Else 0 End) 开票 "
    End Function
    ''' <summary>
    ''' 销售结算单--所需要的表格From部分
    ''' </summary>
    Function Ac_Pro_SO_From_Table_To_Settle(ByVal B As Bu) As String
        Dim StmT As String = B.Account_Sheet_Table
        Dim T As String = "Sale_Value"
        ' Every join is an inner join, so a sale whose item, version, product, PS version, title,
        ' program or facility row is missing drops out of the settlement. Program is reached
        ' through Product.Program_ID, not through Sale_Value.Program_ID. DC.Join adds the account
        ' sheet table on SID last.
        Return " From " & T & " Inner Join Item" & _
            " On Item.Item_ID=" & T & ".Item_ID " & _
            " Inner Join Item_Version" & _
            " On Item_Version.IV_ID=" & T & ".IV_ID " & _
            " Inner Join Product" & _
            " On Product.Product_ID=" & T & ".Product_ID " & _
            " Inner Join PS_Version" & _
            " On PS_Version.PS_ID=" & T & ".PS_ID " & _
            " Inner Join Ac_Title" & _
            " On Ac_Title.Ac_Title_ID = " & T & ".Ac_Title_ID " & _
            " Inner Join Program" & _
            " On Product.Program_ID=Program.Program_ID " & _
            " Inner Join Customer_Facility" & _
            " On Customer_Facility.CF_ID=" & T & ".CF_ID " & _
            DC.Join(T, StmT, c_SID)
    End Function
#Region "发货-->生成销售"

    ''' <summary>
    ''' 按照Ac_Pro中的发货记录生成销售。
    ''' </summary>
    Public Shared Function op_Sale_EXW(ByVal OutSheet As t_Account_Sheet) As DataControl.Op
        ' Reads every Ac_Pro entry of the outbound sheet, passing Nothing as the argument. Each
        ' entry can yield at most one sale row.
        Dim APL As List(Of t_AcPro) = OutSheet.Get_Sheet_Ac_Pro_List(Nothing)
        Dim mop As DataControl.Op = Nothing
        Try
            mop = New Op(706002, "从发货--生成销售", True, True, "")
            For i As Integer = 0 To APL.Count - 1
                Dim APR As t_AcPro = APL(i)
                Dim SV As New t_sale_value
                Dim OutSheet_Title_No As Ac_Title.Title_No = CType(OutSheet.f_Title, Ac_Title.Title_No)
                ' Skips entries that already have a positive SV_ID, which makes a rerun of this
                ' routine harmless. Sheets of title 665 produce no sales at all.
                If APR.f_SV_ID <= 0 AndAlso OutSheet_Title_No <> 665 Then
                    With APR
                        SV.f_Ac_Book_ID = OutSheet.Ac_Book.ID
                        SV.f_Ac_ID = APR.IDValue

                        ' Title 606 stores a negative direction with title 2350, and 657, 658 and
                        ' 662 store a positive direction with the main revenue title. Any other
                        ' sheet title leaves Ac_IO and Ac_Title_ID as the new object set them.
                        Select Case OutSheet_Title_No
                            Case 606
                                SV.f_Ac_IO = -1
                                SV.f_Ac_Title_ID = 2350
                            Case 657, 658, 662
                                SV.f_Ac_IO = 1
                                SV.f_Ac_Title_ID = Ac_Title_SV.主营业务收入
                        End Select
                        SV.f_Bu_ID = OutSheet.f_Bu_ID

                        ' The sheet's program is used only when the sheet requires one and gives a
                        ' positive ID. Otherwise the program is looked up from the product and the
                        ' facility (Ac_Entity).
                        If OutSheet.f_NeedToSpecifyProgram AndAlso OutSheet.f_Out_Program_ID > 0 Then
                            SV.f_Program_ID = OutSheet.f_Out_Program_ID
                        Else
                            SV.f_Program_ID = op_CPP.Get_Program_ID_By_Product_ID_CF_ID(APR.f_Product_ID, APR.f_Ac_Entity)
                        End If

                        SV.f_CF_ID = APR.f_Ac_Entity
                        SV.f_Company_ID = ERP_RALDATEC.RALDATEC.GetBu(SV.f_Bu_ID).Company.ID
                        ' Customer ID and facility name are filled only for a positive CF_ID,
                        ' because objCF_ID must resolve a real facility row.
                        If SV.f_CF_ID > 0 Then
                            SV.f_Customer_ID = SV.objCF_ID.f_Customer_ID
                            SV.f_CF_Name = SV.objCF_ID.f_CF_Chinese_Name
                        End If
                        SV.f_Item_ID = APR.f_Item_ID
                        SV.f_IV_ID = APR.f_IV_ID
                        SV.f_opDate = DC.Get_Db_Now
                        SV.f_Product_ID = APR.f_Product_ID
                        SV.f_PS_ID = APR.f_PS_ID
                        SV.f_S_Date = APR.f_Ac_Date
                        ' The quantity is stored as a magnitude and the direction lives in Ac_IO.
                        ' For example, an Ac_Quantity of -50 becomes an S_Qty of 50.
                        SV.f_S_Qty = Math.Abs(APR.f_Ac_Quantity)
                        SV.f_SID = OutSheet.IDValue
                        SV.f_S_Invoice = 0
                        SV.f_Payed = 0
                        SV.f_RecDate = DC.Get_Db_Now
                        SV.f_Editor = ERP_RALDATEC.theRole.HR_ID
                        SV.f_Editor_Name = ERP_RALDATEC.theRole.HR_Name
                        SV.f_Checked = False
                        SV.f_Delivery_ID = OutSheet.f_Delivery_ID
                        SV.f_SV_LotID = APR.f_LotID
                        SV.f_SV_LotTable = "Lot"
                        '用Contract中的价格，计算出数量和金额及税。
                        SV.Update_Price_Value_By_Contract()
                        SV.Insert(mop)
                        ' IDValue holds the new key only after Insert. Writing it back through the
                        ' same Op, and only to the SV_ID column, links the entry to its sale in
                        ' the same transaction.
                        APR.f_SV_ID = SV.IDValue
                        APR.Update(mop, t_sale_value.c_SV_ID)
                    End With
                End If
            Next
            ' One commit after the loop, so either every entry on the sheet gets its sale or none
            ' does.
            mop.Commit()
        Catch ex As Exception
            ' On failure the transaction is rolled back, the connection is closed and the error is
            ' shown. The function then returns Nothing, which is how callers tell that it failed.
            If mop IsNot Nothing Then
                mop.RollBack()
            End If
            mop = Nothing
            DC.CloseConnection()
            MsgBox(ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
        Return mop
    End Function

#End Region
#Region "外部仓库-->生成销售"
    ''' <summary>
    ''' 依据外部仓库的记录生成销售
    ''' </summary>
    Public Shared Function op_Sale_AW(ByVal iBook As Ac_Book, _
                                      ByVal Ac_ID As Long) As DataControl.Op
        Dim mop As DataControl.Op = Nothing
        Try
            ' Wraps op_Sale_AW_sub in its own Op. Program_ID 0 makes the sub look the program up.
            mop = New Op(706003, "从外部仓库--生成销售", True, True, "")
            op_Sale_AW_sub(mop, iBook, Ac_ID, 0)
            mop.Commit()
        Catch ex As Exception
            If mop IsNot Nothing Then
                mop.RollBack()
            End If
            mop = Nothing
            DC.CloseConnection()
            MsgBox(ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
        Return mop
    End Function
    ''' <summary>
    ''' This sub neither commits nor catches errors; the caller's Op owns the transaction. If the
    ''' journal row is already linked to a sale, nothing happens and OP_Result is left untouched.
    ''' </summary>
    Public Shared Sub op_Sale_AW_sub(ByVal mop As DataControl.Op, _
                                     ByVal iBook As Ac_Book, _
                                     ByVal Ac_ID As Long, _
                                     Optional ByVal Program_ID As Integer = 0)
        '粗粗一看外部仓库和发出做的操作是一样的，其实是不一样的：1，外部仓库是个日记账，有些是不需要发出的，比如“出库_ERP外部仓库_发货”，发出是不用处理的。2，发出的处理中的Ac_Entity_Name是发货的客户，而销售中是指该老Ac_Entity的客户，并不一定是发货的客户。所以这里写一个独立的处理，不能和发货的科目混用。
        Dim SV As New t_sale_value
        Dim r As DataRow = mop.GetRow("Select * From " & iBook.Ac_Table & " Where Ac_ID=" & Ac_ID)
        ' The title is read from the journal row itself, not from a sheet.
        Dim Title As Ac_Title.Title_No = r(c_Ac_Title_ID)
        ' A Null SV_ID counts as 0, that is, not linked yet.
        If DC.Isnull(r(c_SV_ID), 0) = 0 Then
            With SV
                .f_Ac_Book_ID = iBook.ID
                .f_Ac_ID = Ac_ID
                ' Titles 802 and 805 map to 2303, 811 to 2306 and 810 to 2307, all with a positive
                ' direction. Titles 820 and 821 map to 2350 with a negative direction, and any
                ' other title leaves both fields unset.
                Select Case Title
                    Case 802, 805
                        .f_Ac_IO = 1
                        .f_Ac_Title_ID = 2303
                    Case 811
                        .f_Ac_IO = 1
                        .f_Ac_Title_ID = 2306
                    Case 810
                        .f_Ac_IO = 1
                        .f_Ac_Title_ID = 2307
                    Case 820, 821
                        .f_Ac_IO = -1
                        .f_Ac_Title_ID = 2350
                End Select
                .f_Bu_ID = iBook.Bu.ID

                If Program_ID = 0 Then
                    .f_Program_ID = op_CPP.Get_Program_ID_By_Product_ID_CF_ID(r(c_Product_ID), r.Item("Ac_entity"))
                Else
                    .f_Program_ID = Program_ID
                End If
                ' CF_Name comes from the journal row's Ac_Entity_Name, not from the facility
                ' record that the EXW path reads.
                .f_CF_ID = r.Item("Ac_Entity")
                .f_Company_ID = iBook.Bu.Company.ID
                If .f_CF_ID > 0 Then
                    .f_Customer_ID = .objCF_ID.f_Customer_ID
                End If
                .f_CF_Name = r.Item("Ac_Entity_Name")
                ' Sub-entity fields are copied only when the row has a positive Sub_Entity_ID, and
                ' a Null name becomes "".
                If DC.Isnull(r(c_Sub_Entity_ID), 0) > 0 Then
                    .f_Sub_Entity_ID = DC.Isnull(r(c_Sub_Entity_ID), 0)
                    .f_Sub_Entity_Name = DC.Isnull(r(c_Sub_Entity_Name), "")
                End If
                .f_Item_ID = r(c_Item_ID)
                .f_IV_ID = r(c_IV_ID)
                .f_opDate = DC.Get_Db_Now
                .f_Product_ID = r(c_Product_ID)
                .f_PS_ID = r(c_PS_ID)
                .f_S_Date = r("ac_date")
                ' As in the EXW path, the stored quantity is the absolute value of Ac_quantity.
                .f_S_Qty = Math.Abs(r("Ac_quantity"))
                .f_SID = r(c_SID)
                .f_S_Invoice = 0
                .f_Payed = 0
                .f_Account_Sheet_Table = iBook.Bu.Account_Sheet_Table
                .f_SV_LotID = r("LotID")
                .f_SV_LotTable = iBook.Bu.Lot_Table
                .Insert(mop)
                ' Writes the new SV_ID back onto the journal row so the skip check above sees it.
                ' OP_Result passes the new sale ID out to the caller.
                mop.Update(iBook.Ac_Table, c_SV_ID, .IDValue, c_Ac_ID, Ac_ID)
                mop.OP_Result = .IDValue
            End With
        End If
    End Sub
    ''' <summary>
    ''' Builds the sale from the sheet and the inventory row, not from the journal row, and stores
    ''' OutQ as given, without Abs. There is no check for an existing SV_ID, so every call inserts a
    ''' row. Like op_Sale_AW_sub, it leaves commit to the caller.
    ''' </summary>
    Public Shared Sub op_Sale_AW_Auto_Out_Sub(ByVal mop As DataControl.Op, _
                                     ByVal iBook As Ac_Book, _
                                     ByVal Ac_ID As Long, _
                                     ByVal Sheet As ERP.t_Account_Sheet, _
                                     ByVal Program_ID As Integer, _
                                     ByVal Inv As t_Inv_Pro, ByVal OutQ As Integer)
        '粗粗一看外部仓库和发出做的操作是一样的，其实是不一样的：1，外部仓库是个日记账，有些是不需要发出的，比如“出库_ERP外部仓库_发货”，发出是不用处理的。2，发出的处理中的Ac_Entity_Name是发货的客户，而销售中是指该老Ac_Entity的客户，并不一定是发货的客户。所以这里写一个独立的处理，不能和发货的科目混用。
        Dim SV As New t_sale_value
        With SV
            .f_Ac_Book_ID = iBook.ID
            .f_Ac_ID = Ac_ID
            ' The direction and title are chosen from the sheet's title. Here 820 is the only
            ' negative case, and unlisted titles leave both fields unset.
            Select Case Sheet.f_Title
                Case 802, 805
                    .f_Ac_IO = 1
                    .f_Ac_Title_ID = 2303
                Case 811
                    .f_Ac_IO = 1
                    .f_Ac_Title_ID = 2306
                Case 810
                    .f_Ac_IO = 1
                    .f_Ac_Title_ID = 2307
                Case 820
                    .f_Ac_IO = -1
                    .f_Ac_Title_ID = 2350
            End Select
            .f_Bu_ID = iBook.Bu.ID

            .f_Program_ID = Program_ID

            .f_CF_ID = Sheet.f_Entity
            .f_Company_ID = iBook.Bu.Company.ID
            If .f_CF_ID > 0 Then
                .f_Customer_ID = .objCF_ID.f_Customer_ID
            End If
            .f_CF_Name = Sheet.f_Entity_Name
            .f_Sub_Entity_ID = Sheet.f_Sub_Entity_ID
            .f_Sub_Entity_Name = Sheet.f_Sub_Entity_Name
            .f_Item_ID = Inv.f_Item_ID
            .f_IV_ID = Inv.f_IV_ID
            .f_opDate = DC.Get_Db_Now
            .f_Product_ID = Inv.f_Product_ID
            .f_PS_ID = Inv.f_PS_ID
            .f_S_Date = Sheet.f_Date
            .f_S_Qty = OutQ
            .f_SID = Sheet.IDValue
            .f_Editor = ERP_RALDATEC.theRole.HR_ID
            .f_Editor_Name = ERP_RALDATEC.theRole.HR_Name

            .f_S_Invoice = 0
            .f_Payed = 0
            .f_Account_Sheet_Table = iBook.Bu.Account_Sheet_Table
            .Insert(mop)
            mop.Update(iBook.Ac_Table, c_SV_ID, .IDValue, c_Ac_ID, Ac_ID)
            mop.OP_Result = .IDValue
        End With
    End Sub

    ''' <summary>
    ''' “516_Ac 生成销售” 的逆操作
    ''' </summary>
    Public Shared Function op_Sale_AW_Delete(ByVal iBook As Ac_Book, _
                                             ByVal Ac_ID As Long, _
                                             ByVal SV_ID As Long) As DataControl.Op
        Dim mop As DataControl.Op = Nothing
        ' Loads the sale before any Op exists. Any S_Invoice above 0, whether fully or partly
        ' invoiced, blocks the delete, and the function returns Nothing after the message.
        Dim SV As New t_sale_value(SV_ID)
        If SV.f_S_Invoice > 0 Then
            MsgBox("已开票，不可删除。")
            Return Nothing
        End If

        Try
            mop = New Op(706010, "从外部仓库--销售_删除", True, True, "")
            SV.Delete(mop)
            ' Resets the journal row's SV_ID to 0 in the same transaction, so op_Sale_AW_sub can
            ' later generate the sale again.
            mop.Update(iBook.Ac_Table, c_SV_ID, 0, c_Ac_ID, Ac_ID)
            mop.Commit()
        Catch ex As Exception
            If mop IsNot Nothing Then
                mop.RollBack()
            End If
            mop = Nothing
            DC.CloseConnection()
            MsgBox(ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
        Return mop
    End Function
#End Region
    ''' <summary>
    ''' 将以前的出库记录已经开票。
    ''' </summary>
    Public Shared Function op_Sale_Invoiced_Ini_Yes(ByVal SV As List(Of Long)) As DataControl.Op
        ' A Nothing list returns Nothing. An empty list still opens and commits an Op that does
        ' nothing.
        If SV Is Nothing Then
            Return Nothing
        End If
        Dim mop As DataControl.Op = Nothing
        Dim SVL As New List(Of t_sale_value)
        ' Every row is loaded before the Try, so a failed load raises to the caller and is not
        ' handled here.
        For i As Integer = 0 To SV.Count - 1
            SVL.Add(New t_sale_value(SV(i)))
        Next
        Try
            mop = New Op(706040, "销售_初始化为已开票", True, True, "")
            For i As Integer = 0 To SVL.Count - 1
                Dim SV_R As t_sale_value = SVL(i)
                ' Status 0 becomes 2. Status 3 becomes 2 only when nothing is left to invoice:
                ' with S_Qty 100 and an SV_CII sum of 100 it becomes 2, while with a sum of 60 it
                ' stays 3. Other statuses are left as they are.
                If SV_R.f_S_Invoice = 0 Then
                    SV_R.f_S_Invoice = 2
                End If
                If SV_R.f_S_Invoice = 3 AndAlso _
                    SV_R.Get_Invoiced_Qty_Not = 0 Then
                    SV_R.f_S_Invoice = 2
                End If
                ' Called for every row, including rows whose status did not change.
                SV_R.Update_DirtyCols(mop)
            Next
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            MsgBox(ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
        Return mop
    End Function
    ''' <summary>
    ''' 将以前的出库记录已经开票取消
    ''' </summary>
    Public Shared Function op_Sale_Invoiced_Ini_NO(ByVal SV As List(Of Long)) As DataControl.Op
        If SV Is Nothing Then
            Return Nothing
        End If
        Dim mop As DataControl.Op = Nothing
        Dim SVL As New List(Of t_sale_value)
        For i As Integer = 0 To SV.Count - 1
            SVL.Add(New t_sale_value(SV(i)))
        Next
        Try
            ' Only status 2 goes back to 0. Status 3 and every other value are kept.
            mop = New Op(-1, "销售_初始化为未开票", True, True, "")
            For i As Integer = 0 To SVL.Count - 1
                Dim SV_R As t_sale_value = SVL(i)
                If SV_R.f_S_Invoice = 2 Then
                    SV_R.f_S_Invoice = 0
                End If
                SV_R.Update_DirtyCols(mop)
            Next
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            MsgBox(ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
        Return mop
    End Function
    ''' <summary>
    ''' 根据已经开票的部位，读取数量
    ''' </summary>
    Function Get_Invoiced_Qty() As Decimal
        ' Sums Qty over the SV_CII rows of this sale. Isnull makes a sale with no invoice rows
        ' return 0 instead of Null.
        Return DC.GetRow("Select Isnull(Sum(Qty),0) As Q From SV_CII Where SV_ID=" & f_SV_ID, Nothing)("Q")
    End Function
    ''' <summary>
    ''' 还没有开票的数量
    ''' </summary>
    Function Get_Invoiced_Qty_Not() As Decimal
        ' For example, S_Qty 100 with 30 invoiced gives 70. The result goes below zero if SV_CII
        ' holds more than S_Qty.
        Return f_S_Qty - Get_Invoiced_Qty()
    End Function
End Class
