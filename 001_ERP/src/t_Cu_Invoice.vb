''' <summary>
''' Table: Cu_Invoice. An invoice to a customer facility: who issued it (SubjectCompany_ID, SubjectCC_ID), the unit,
''' customer, facility, base and program it is for, number, date, type (CI_Type 1 增值, 2 普通, 3 出口, 4 客户自开, 5 其它),
''' amounts, the date payment is expected and what has been paid (Payed_Money; Pay_Status 0 unpaid, 1 partly, 2 paid).
''' Its lines are CII rows (ListOf_CII), each linked to the sale values it invoices by SV_CII rows.
''' </summary>
Public Class t_Cu_Invoice
    Inherits BaseTable

    Public Const c_CI_ID As String = "CI_ID"
    Public Const c_CI_No As String = "CI_No"
    Public Const c_CI_Date As String = "CI_Date"
    Public Const c_CI_Type As String = "CI_Type"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_SubjectCompany_ID As String = "SubjectCompany_ID"
    Public Const c_SubjectCC_ID As String = "SubjectCC_ID"
    Public Const c_Customer_ID As String = "Customer_ID"
    Public Const c_CF_ID As String = "CF_ID"
    Public Const c_CF_Name As String = "CF_Name"
    Public Const c_CFB_ID As String = "CFB_ID"
    Public Const c_Program_ID As String = "Program_ID"
    Public Const c_CI_Money As String = "CI_Money"
    Public Const c_CI_Tax As String = "CI_Tax"
    Public Const c_CI_MoneyPlusTax As String = "CI_MoneyPlusTax"
    Public Const c_CI_Remark As String = "CI_Remark"
    Public Const c_Invoice_Limit As String = "Invoice_Limit"
    Public Const c_Expect_Pay_Date As String = "Expect_Pay_Date"
    Public Const c_Payed_Money As String = "Payed_Money"
    Public Const c_Pay_Status As String = "Pay_Status"
    Public Const c_op_Date As String = "op_Date"
    Public Const c_Editor As String = "Editor"
    Public Const c_Editor_Name As String = "Editor_Name"
    Public Const c_Insert_Time As String = "Insert_Time"

    Private Shared ReadOnly mIDCol As String = "CI_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "ci_id", "ci_no", "ci_date", "ci_type", "company_id", "bu_id", "subjectcompany_id", "subjectcc_id", "customer_id", "cf_id", "cf_name", "cfb_id", "program_id", "ci_money", "ci_tax", "ci_moneyplustax", "ci_remark", "invoice_limit", "expect_pay_date", "payed_money", "pay_status", "op_date", "editor", "editor_name", "insert_time"
        })
    Dim mTable As String = "Cu_Invoice"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Cu_Invoice.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "Cu_Invoice"
            Return mTable
        End Get
    End Property
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    Public Property f_CI_ID() As Long
        Get
            Return GetValue(c_CI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CI_ID, Value)
            NewDirtyCol(c_CI_ID)
        End Set
    End Property
    Public Property f_CI_No() As String
        Get
            Return GetValue(c_CI_No)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CI_No, Value)
            NewDirtyCol(c_CI_No)
        End Set
    End Property
    Public Property f_CI_Date() As Date
        Get
            Return GetValue(c_CI_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_CI_Date, Value)
            NewDirtyCol(c_CI_Date)
        End Set
    End Property
    Public Property f_CI_Type() As Integer
        Get
            Return GetValue(c_CI_Type)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CI_Type, Value)
            NewDirtyCol(c_CI_Type)
        End Set
    End Property
    Public Property f_Company_ID() As Integer
        Get
            Return GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_SubjectCompany_ID() As Integer
        Get
            Return GetValue(c_SubjectCompany_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_SubjectCompany_ID, Value)
            NewDirtyCol(c_SubjectCompany_ID)
        End Set
    End Property
    Public Property f_SubjectCC_ID() As Integer
        Get
            Return GetValue(c_SubjectCC_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_SubjectCC_ID, Value)
            NewDirtyCol(c_SubjectCC_ID)
        End Set
    End Property
    Public Property f_Customer_ID() As Integer
        Get
            Return GetValue(c_Customer_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Customer_ID, Value)
            NewDirtyCol(c_Customer_ID)
        End Set
    End Property
    Public Property f_CF_ID() As Integer
        Get
            Return GetValue(c_CF_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CF_ID, Value)
            NewDirtyCol(c_CF_ID)
        End Set
    End Property
    Public Property f_CF_Name() As String
        Get
            Return GetValue(c_CF_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CF_Name, Value)
            NewDirtyCol(c_CF_Name)
        End Set
    End Property
    Public Property f_CFB_ID() As Integer
        Get
            Return GetValue(c_CFB_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CFB_ID, Value)
            NewDirtyCol(c_CFB_ID)
        End Set
    End Property
    Public Property f_Program_ID() As Integer
        Get
            Return GetValue(c_Program_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Program_ID, Value)
            NewDirtyCol(c_Program_ID)
        End Set
    End Property
    Public Property f_CI_Money() As Decimal
        Get
            Return GetValue(c_CI_Money)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_CI_Money, Value)
            NewDirtyCol(c_CI_Money)
        End Set
    End Property
    Public Property f_CI_Tax() As Decimal
        Get
            Return GetValue(c_CI_Tax)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_CI_Tax, Value)
            NewDirtyCol(c_CI_Tax)
        End Set
    End Property
    Public Property f_CI_MoneyPlusTax() As Decimal
        Get
            Return GetValue(c_CI_MoneyPlusTax)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_CI_MoneyPlusTax, Value)
            NewDirtyCol(c_CI_MoneyPlusTax)
        End Set
    End Property
    Public Property f_CI_Remark() As String
        Get
            Return GetValue(c_CI_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CI_Remark, Value)
            NewDirtyCol(c_CI_Remark)
        End Set
    End Property
    ''' <summary>
    ''' The largest amount one invoice may carry (0: none).
    ''' </summary>
    Public Property f_Invoice_Limit() As Long
        Get
            Return GetValue(c_Invoice_Limit)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Invoice_Limit, Value)
            NewDirtyCol(c_Invoice_Limit)
        End Set
    End Property
    Public Property f_Expect_Pay_Date() As Date
        Get
            Return GetValue(c_Expect_Pay_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Expect_Pay_Date, Value)
            NewDirtyCol(c_Expect_Pay_Date)
        End Set
    End Property
    Public Property f_Payed_Money() As Decimal
        Get
            Return GetValue(c_Payed_Money)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Payed_Money, Value)
            NewDirtyCol(c_Payed_Money)
        End Set
    End Property
    Public Property f_op_Date() As Date
        Get
            Return GetValue(c_op_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_op_Date, Value)
            NewDirtyCol(c_op_Date)
        End Set
    End Property
    Public Property f_Editor() As Integer
        Get
            Return GetValue(c_Editor)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Editor, Value)
            NewDirtyCol(c_Editor)
        End Set
    End Property
    Public Property f_Editor_Name() As String
        Get
            Return GetValue(c_Editor_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Editor_Name, Value)
            NewDirtyCol(c_Editor_Name)
        End Set
    End Property
    Public Property f_Insert_Time() As Date
        Get
            Return GetValue(c_Insert_Time)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Insert_Time, Value)
            NewDirtyCol(c_Insert_Time)
        End Set
    End Property

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub

    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub

#End Region

    Private mListOf_CII As List(Of t_CII)

    ''' <summary>
    ''' The invoice's lines; read from CII the first time when the invoice is stored.
    ''' </summary>
    Public Property ListOf_CII As List(Of t_CII)
        Get
            If mListOf_CII Is Nothing Then
                mListOf_CII = New List(Of t_CII)
                If IDValue > 0 Then
                    Dim dt As DataTable = ERP_Sql.PTable("Select * From CII Where CI_ID=@p0 Order By CII_ID", IDValue)
                    For Each r As DataRow In dt.Rows
                        mListOf_CII.Add(New t_CII(r))
                    Next
                End If
            End If
            Return mListOf_CII
        End Get
        Set(ByVal value As List(Of t_CII))
            mListOf_CII = value
        End Set
    End Property

    ''' <summary>
    ''' Select list and joins of the invoice lists (one row per invoice).
    ''' </summary>
    Private Shared Function SQL_Invoice_List() As String
        Return "Select Cu_Invoice.CI_ID, Cu_Invoice.CI_ID As 发票ID, Cu_Invoice.Customer_ID, Cu_Invoice.CF_ID," &
               " Isnull(Customer_Facility.CF_Chinese_Name, Cu_Invoice.CF_Name) As 客户工厂, Cu_Invoice.CI_No As 发票号, Cu_Invoice.CI_Date As 开票日期," &
               " Cu_Invoice.CI_Type As 类型, Cu_Invoice.CI_Money As 金额, Cu_Invoice.CI_Tax As 税额, Cu_Invoice.CI_MoneyPlusTax As 含税金额," &
               " Isnull(Cu_Invoice.Payed_Money,0) As 已支付, Cu_Invoice.Expect_Pay_Date As 预计付款日, Cu_Invoice.CI_Remark As 备注, Cu_Invoice.Editor_Name As 录入" &
               " From Cu_Invoice Left Join Customer_Facility On Customer_Facility.CF_ID=Cu_Invoice.CF_ID"
    End Function

    ''' <summary>
    ''' The invoices of unit B to the customer (to facility CF_ID when above 0), dated within D, whose number,
    ''' remark or facility name hold every word of Filter (a number also matches the CI_ID); newest first.
    ''' </summary>
    Public Shared Function _Sale_Invoice_Get_Authorize(ByVal B As Bu, ByVal D As DateOption, ByVal Customer_ID As Integer, ByVal CF_ID As Integer, ByVal Filter As String) As DataTable
        Return _Sale_Invoice_Get_Authorize(New List(Of Bu) From {B}, D, Customer_ID, CF_ID, Filter)
    End Function

    ''' <summary>
    ''' As above, over the invoices of every unit of the list.
    ''' </summary>
    Public Shared Function _Sale_Invoice_Get_Authorize(ByVal BList As List(Of Bu), ByVal D As DateOption, ByVal Customer_ID As Integer, ByVal CF_ID As Integer, ByVal Filter As String) As DataTable
        Dim Bu_IDs As New List(Of Long)
        For Each B As Bu In BList
            Bu_IDs.Add(B.ID)
        Next
        Return ERP_Sql.PTable(SQL_Invoice_List() &
                              " Where Cu_Invoice.Bu_ID In " & DC.SQL_Get_List_For_In(Bu_IDs) &
                              " And Cu_Invoice.Customer_ID=@p0 And (@p1<=0 Or Cu_Invoice.CF_ID=@p1)" &
                              Bu.MakeUp_Query_Date("Cu_Invoice.CI_Date", D, #1/1/1900#, #1/1/1900#) &
                              " And " & DC.SQL_MakeUp_Multi_Filter("Cu_Invoice.CI_No,Cu_Invoice.CI_Remark,Customer_Facility.CF_Chinese_Name", "Cu_Invoice.CI_ID", Filter) &
                              " Order By Cu_Invoice.CI_Date Desc, Cu_Invoice.CI_ID Desc", Customer_ID, CF_ID)
    End Function

    ''' <summary>
    ''' The invoices to the facilities the outside warehouse AW serves (CF_AW) that are dated before the latest
    ''' sale they invoice (最晚销售日期).
    ''' </summary>
    Public Shared Function _Sale_Invoice_Get_Wrong_Date(ByVal AW As t_Awarehouse) As DataTable
        Return ERP_Sql.PTable("Select Cu_Invoice.CI_ID, Cu_Invoice.CI_ID As 发票ID, Cu_Invoice.Customer_ID, Cu_Invoice.CF_ID," &
                              " Customer_Facility.CF_Chinese_Name As 客户工厂, Cu_Invoice.CI_No As 发票号, Cu_Invoice.CI_Date As 开票日期," &
                              " X.Last_S_Date As 最晚销售日期, Cu_Invoice.CI_MoneyPlusTax As 含税金额, Cu_Invoice.CI_Remark As 备注" &
                              " From Cu_Invoice Left Join Customer_Facility On Customer_Facility.CF_ID=Cu_Invoice.CF_ID" &
                              " Inner Join (Select CII.CI_ID, Max(Sale_Value.S_Date) As Last_S_Date From CII" &
                              " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID Group By CII.CI_ID) As X" &
                              " On X.CI_ID=Cu_Invoice.CI_ID" &
                              " Where Cu_Invoice.CF_ID In (Select CF_ID From CF_AW Where AW_ID=@p0) And Cu_Invoice.CI_Date<X.Last_S_Date" &
                              " Order By Cu_Invoice.CI_Date Desc", AW.IDValue)
    End Function

    ''' <summary>
    ''' The invoices of unit B to facility CF_ID not fully paid whose expected payment date has passed (逾期天数).
    ''' </summary>
    Public Shared Function _Sale_Invoice_Over_Pay_DueDate_Get_Authorize(ByVal B As Bu, ByVal CF_ID As Integer) As DataTable
        Return ERP_Sql.PTable("Select Cu_Invoice.CI_ID, Cu_Invoice.Customer_ID, Cu_Invoice.CF_ID, Customer_Facility.CF_Chinese_Name As 客户工厂," &
                              " Cu_Invoice.CI_No As 发票号, Cu_Invoice.CI_Date As 开票日期, Cu_Invoice.CI_Money As 金额, Cu_Invoice.CI_Tax As 税额," &
                              " Cu_Invoice.CI_MoneyPlusTax As 含税金额, Isnull(Cu_Invoice.Payed_Money,0) As 已支付," &
                              " Cu_Invoice.CI_MoneyPlusTax-Isnull(Cu_Invoice.Payed_Money,0) As 未支付, Cu_Invoice.Expect_Pay_Date As 预计付款日," &
                              " DateDiff(day, Cu_Invoice.Expect_Pay_Date, GetDate()) As 逾期天数, Cu_Invoice.CI_Remark As 备注" &
                              " From Cu_Invoice Left Join Customer_Facility On Customer_Facility.CF_ID=Cu_Invoice.CF_ID" &
                              " Where Cu_Invoice.Bu_ID=@p0 And Cu_Invoice.CF_ID=@p1 And Isnull(Cu_Invoice.Pay_Status,0)<>2" &
                              " And Cu_Invoice.Expect_Pay_Date<GetDate() Order By Cu_Invoice.Expect_Pay_Date", B.ID, CF_ID)
    End Function

    ''' <summary>
    ''' True when person HR_ID may see (and so change) invoice CI_ID: its editor, the manager of its program or a
    ''' member of the program's team. Otherwise False, and the refusal is shown.
    ''' </summary>
    Public Shared Function Invoice_Authorize_View(ByVal CI_ID As Long, ByVal HR_ID As Integer) As Boolean
        Dim r As DataRow = ERP_Sql.PRow("Select Count(*) As N From Cu_Invoice Where CI_ID=@p0 And (Editor=@p1" &
                                        " Or Program_ID In (Select Program.Program_ID From Program Left Join Team On Program.Program_ID=Team.Program_ID" &
                                        " Where Program.Manager=@p1 Or Team.HR_ID=@p1))", CI_ID, HR_ID)
        If r IsNot Nothing AndAlso CInt(r("N")) > 0 Then Return True
        MsgBox("您不是本发票的录入人，也不是其项目的成员，不能操作本发票。")
        Return False
    End Function

    ''' <summary>
    ''' Recomputes, within mop, what sale SV_ID has had invoiced (links whose line belongs to an invoice) and
    ''' saves S_Real_Invoiced_Qty and S_Invoice: 0 none, 1 less than S_Qty, 2 all, 3 more.
    ''' </summary>
    Public Shared Sub sub_Update_SV_Invoice_Status(ByVal mop As Op, ByVal SV_ID As Long)
        ' The records are read through mop (Op set, then filled), so rows written earlier in the same
        ' transaction are seen.
        Dim SV As New t_sale_value
        SV.Op = mop
        If Not SV.IDExistAndFill(SV_ID) Then Exit Sub
        Dim L As New t_SV_CII
        L.Op = mop
        Dim Qty As Decimal = 0
        Dim Any As Boolean = False
        For Each r As DataRow In L.SmartQuery("*", t_SV_CII.c_SV_ID, SV_ID).Rows
            Dim Line As New t_CII
            Line.Op = mop
            If Not Line.IDExistAndFill(CLng(DC.Isnull(r(t_SV_CII.c_CII_ID), 0))) Then Continue For
            Dim Inv As New t_Cu_Invoice
            Inv.Op = mop
            If Not Inv.IDExistAndFill(Line.f_CI_ID) Then Continue For
            Qty += CDec(DC.Isnull(r(t_SV_CII.c_Qty), 0))
            Any = True
        Next
        SV.f_S_Real_Invoiced_Qty = Qty
        If Not Any Then
            SV.f_S_Invoice = 0
        ElseIf Qty < SV.f_S_Qty Then
            SV.f_S_Invoice = 1
        ElseIf Qty = SV.f_S_Qty Then
            SV.f_S_Invoice = 2
        Else
            SV.f_S_Invoice = 3
        End If
        SV.Update_DirtyCols(mop)
    End Sub

    ''' <summary>
    ''' Saves a new invoice with its lines and their sale links in one transaction, then recomputes the invoice
    ''' status of every sale linked. Returns the Op (OP_Result = CI_ID), or Nothing when it failed (shown).
    ''' </summary>
    Public Function op_Customer_Invoice_Insert() As Op
        Dim mop As Op = Nothing
        Try
            mop = New Op(706020, "新增客户发票", True, True, "")
            Insert(mop)
            Dim SVs As New List(Of Long)
            For Each Line As t_CII In ListOf_CII
                Line.f_CI_ID = IDValue
                Line.Insert(mop)
                For Each L As t_SV_CII In Line.ListOf_SV_CII
                    L.f_CII_ID = Line.IDValue
                    L.Insert(mop)
                    If Not SVs.Contains(L.f_SV_ID) Then SVs.Add(L.f_SV_ID)
                Next
            Next
            For Each SV_ID As Long In SVs
                sub_Update_SV_Invoice_Status(mop, SV_ID)
            Next
            mop.Commit()
            mop.OP_Result = IDValue
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("发票保存失败：" & ex.Message)
            Return Nothing
        End Try
        Return mop
    End Function

    ''' <summary>
    ''' Saves the edited invoice in one transaction: the header; the lines whose CII_ID is in Deleted go with
    ''' their links, the links whose SV_CII_ID is in Deleted2 go; lines and links marked "Insert" are added,
    ''' those marked "Update" saved. The invoice status of every sale whose links changed is recomputed.
    ''' Returns the Op, or Nothing when it failed (shown).
    ''' </summary>
    Public Function op_Customer_Invoice_Update(ByVal Deleted As ArrayList, ByVal Deleted2 As ArrayList) As Op
        Dim mop As Op = Nothing
        Try
            mop = New Op(706021, "修改客户发票", True, True, "")
            Update_DirtyCols(mop)
            Dim SVs As New List(Of Long)
            For Each X As Object In Deleted2
                Dim L As New t_SV_CII(mop, CLng(X))
                If L.IDValue <= 0 Then Continue For
                If Not SVs.Contains(L.f_SV_ID) Then SVs.Add(L.f_SV_ID)
                L.Delete(mop)
            Next
            For Each X As Object In Deleted
                Dim Line As New t_CII(mop, CLng(X))
                If Line.IDValue <= 0 Then Continue For
                For Each L As t_SV_CII In Line.ListOf_SV_CII
                    If Not SVs.Contains(L.f_SV_ID) Then SVs.Add(L.f_SV_ID)
                    L.Delete(mop)
                Next
                Line.Delete(mop)
            Next
            For Each Line As t_CII In ListOf_CII
                Select Case Line.EditState
                    Case "Insert"
                        Line.f_CI_ID = IDValue
                        Line.Insert(mop)
                    Case "Update"
                        Line.Update_DirtyCols(mop)
                End Select
                For Each L As t_SV_CII In Line.ListOf_SV_CII
                    Select Case L.EditState
                        Case "Insert"
                            L.f_CII_ID = Line.IDValue
                            L.Insert(mop)
                        Case "Update"
                            L.Update_DirtyCols(mop)
                        Case Else
                            Continue For
                    End Select
                    If Not SVs.Contains(L.f_SV_ID) Then SVs.Add(L.f_SV_ID)
                Next
            Next
            For Each SV_ID As Long In SVs
                sub_Update_SV_Invoice_Status(mop, SV_ID)
            Next
            mop.Commit()
            mop.OP_Result = IDValue
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("发票保存失败：" & ex.Message)
            Return Nothing
        End Try
        Return mop
    End Function

    ''' <summary>
    ''' Deletes invoice CI_ID of unit B with its lines and their sale links, and recomputes the invoice status of
    ''' those sales, in one transaction. An invoice with payments linked (Cu_Pay_Invoice) is refused.
    ''' Returns the Op, or Nothing when refused or failed (shown).
    ''' </summary>
    Public Shared Function op_Customer_Invoice_Delete(ByVal B As Bu, ByVal CI_ID As Long) As Op
        Dim Pays As DataRow = ERP_Sql.PRow("Select Count(*) As N From Cu_Pay_Invoice Where CI_ID=@p0", CI_ID)
        If Pays IsNot Nothing AndAlso CInt(Pays("N")) > 0 Then
            MsgBox("本发票已有客户付款关联，请先取消付款关联再删除。")
            Return Nothing
        End If
        If MsgBox("确定删除本发票（" & B.Name & "）吗？", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return Nothing
        Dim mop As Op = Nothing
        Try
            mop = New Op(706022, "删除客户发票", True, True, "")
            Dim CI As New t_Cu_Invoice(mop, CI_ID)
            If CI.IDValue <= 0 Then
                mop.RollBack()
                Return Nothing
            End If
            Dim SVs As New List(Of Long)
            For Each Line As t_CII In CI.ListOf_CII
                For Each L As t_SV_CII In Line.ListOf_SV_CII
                    If Not SVs.Contains(L.f_SV_ID) Then SVs.Add(L.f_SV_ID)
                    L.Delete(mop)
                Next
                Line.Delete(mop)
            Next
            CI.Delete(mop)
            For Each SV_ID As Long In SVs
                sub_Update_SV_Invoice_Status(mop, SV_ID)
            Next
            mop.Commit()
            mop.OP_Result = CI_ID
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("删除发票失败：" & ex.Message)
            Return Nothing
        End Try
        Return mop
    End Function

    ''' <summary>
    ''' The invoice's lines as shown (开票编码, 货物, 规格型号, 单位, 数量, 单价, 金额, 税率, 税额, 含税金额, 备注).
    ''' </summary>
    Public Function _Sale_Invoice_Get_Detail() As DataTable
        Return ERP_Sql.PTable("Select CII.CII_ID, CII.Item_ID, CII.IV_ID, CII.PS_ID, CII.Product_ID, CII.Invoice_Item_No As 开票编码," &
                              " CII.Invoice_Item_Name As 货物, CII.Invoice_Item_Spec As 规格型号, CII.Item_Unit As 单位, CII.Qty As 数量, CII.Price As 单价," &
                              " CII.Money As 金额, CII.TaxRate As 税率, CII.Tax As 税额, CII.MoneyPlusTax As 含税金额, Currency.Currency As 币种, CII.Remark As 备注" &
                              " From CII Left Join Currency On Currency.CID=CII.Currency Where CII.CI_ID=@p0 Order By CII.CII_ID", IDValue)
    End Function

    ''' <summary>
    ''' The sales the invoice's lines invoice, one row per link: the sale (facility, program, product, version,
    ''' title, quantity, price, amount) and what the link invoices of it (开票数量, 开票金额).
    ''' </summary>
    Public Function _Sale_Invoice_Get_SV_Associate() As DataTable
        Return ERP_Sql.PTable("Select SV_CII.CII_ID, Sale_Value.SV_ID, Sale_Value.Item_ID, Sale_Value.IV_ID, Sale_Value.PS_ID, Sale_Value.Product_ID," &
                              " Sale_Value.Ac_Title_ID, Sale_Value.CF_ID, Customer_Facility.CF_Chinese_Name As 客户工厂, Program.Program_Name As 项目," &
                              " Product.Abb As 产品通称, Product.Product_PartNo As 客户零件号, PS_Version.PS_Version As 版本, Ac_Title.Ac_Title As 科目," &
                              " Sale_Value.S_Date As 发生日期, Sale_Value.Ac_IO*Sale_Value.S_Qty As 数量, Sale_Value.S_Price As 单价," &
                              " Sale_Value.S_Value As 金额, Sale_Value.S_ValuePlusTax As 含税金额, Currency.Currency As 币种," &
                              " SV_CII.Qty As 开票数量, SV_CII.Money As 开票金额" &
                              " From SV_CII Inner Join CII On CII.CII_ID=SV_CII.CII_ID Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID" &
                              " Left Join Customer_Facility On Customer_Facility.CF_ID=Sale_Value.CF_ID" &
                              " Left Join Program On Program.Program_ID=Sale_Value.Program_ID" &
                              " Left Join Product On Product.Product_ID=Sale_Value.Product_ID" &
                              " Left Join PS_Version On PS_Version.PS_ID=Sale_Value.PS_ID" &
                              " Left Join Ac_Title On Ac_Title.Ac_Title_ID=Sale_Value.Ac_Title_ID" &
                              " Left Join Currency On Currency.CID=Sale_Value.Currency" &
                              " Where CII.CI_ID=@p0 Order By Sale_Value.CF_ID, Sale_Value.Program_ID, Sale_Value.Product_ID, Sale_Value.PS_ID, Sale_Value.SV_ID", IDValue)
    End Function

    ''' <summary>
    ''' The customer payments linked to this invoice: each payment (date, amount) and the part of it that pays
    ''' this invoice (支付本发票金额).
    ''' </summary>
    Public Function Query_Who_Pay_Me() As DataTable
        Return ERP_Sql.PTable("Select Cu_Pay.CP_ID, Cu_Pay.Pay_Date As 付款日期, Cu_Pay.Pay_Money As 金额," &
                              " Cu_Pay_Invoice.PI_Money As 支付本发票金额, Cu_Pay_Invoice.CC_Remark As 说明" &
                              " From Cu_Pay_Invoice Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID" &
                              " Where Cu_Pay_Invoice.CI_ID=@p0 Order By Cu_Pay.Pay_Date", IDValue)
    End Function
End Class
