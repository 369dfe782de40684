''' <summary>
''' Table: Cu_Pay. A payment received from a customer facility: unit, customer, facility, date, amount, currency,
''' whether it came as an acceptance bill, and how much of it is linked to invoices (Associated_Invoice_Sum,
''' the sum of its Cu_Pay_Invoice rows).
''' </summary>
Public Class t_Cu_pay
    Inherits BaseTable

    Public Const c_CP_ID As String = "CP_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Customer_ID As String = "Customer_ID"
    Public Const c_CF_ID As String = "CF_ID"
    Public Const c_Pay_Date As String = "Pay_Date"
    Public Const c_Pay_Money As String = "Pay_Money"
    Public Const c_Currency As String = "Currency"
    Public Const c_Associated_Invoice_Sum As String = "Associated_Invoice_Sum"
    Public Const c_Remark As String = "Remark"

    Private Shared ReadOnly mIDCol As String = "CP_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cp_id", "company_id", "bu_id", "customer_id", "cf_id", "pay_date", "pay_money", "currency", "is_acceptance", "acceptance_no", "acceptance_due_date", "associated_invoice_sum", "remark"
        })
    Dim mTable As String = "Cu_Pay"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Cu_Pay.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "Cu_Pay"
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

    Public Property f_CP_ID() As Long
        Get
            Return GetValue(c_CP_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CP_ID, Value)
            NewDirtyCol(c_CP_ID)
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
    Public Property f_Pay_Date() As Date
        Get
            Return GetValue(c_Pay_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Pay_Date, Value)
            NewDirtyCol(c_Pay_Date)
        End Set
    End Property
    Public Property f_Pay_Money() As Decimal
        Get
            Return GetValue(c_Pay_Money)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Pay_Money, Value)
            NewDirtyCol(c_Pay_Money)
        End Set
    End Property
    ''' <summary>
    ''' Currency.CID of the payment.
    ''' </summary>
    Public Property f_Currency() As Integer
        Get
            Return GetValue(c_Currency)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Currency, Value)
            NewDirtyCol(c_Currency)
        End Set
    End Property
    Public Property f_Remark() As String
        Get
            Return GetValue(c_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Remark, Value)
            NewDirtyCol(c_Remark)
        End Set
    End Property

#Region "Constructors"
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub

#End Region

    Private _objCF_ID As t_Customer_Facility
    Private _objCustomer_ID As t_Customer
    Private _objCurrency As t_Currency

    ''' <summary>
    ''' The paying facility (read again when CF_ID changes).
    ''' </summary>
    Public ReadOnly Property objCF_ID As t_Customer_Facility
        Get
            If _objCF_ID Is Nothing OrElse _objCF_ID.IDValue <> f_CF_ID Then _objCF_ID = New t_Customer_Facility(CLng(f_CF_ID))
            Return _objCF_ID
        End Get
    End Property

    ''' <summary>
    ''' The paying customer group (read again when Customer_ID changes).
    ''' </summary>
    Public ReadOnly Property objCustomer_ID As t_Customer
        Get
            If _objCustomer_ID Is Nothing OrElse _objCustomer_ID.IDValue <> f_Customer_ID Then _objCustomer_ID = New t_Customer(CLng(f_Customer_ID))
            Return _objCustomer_ID
        End Get
    End Property

    ''' <summary>
    ''' The payment's currency (read again when Currency changes).
    ''' </summary>
    Public ReadOnly Property objCurrency As t_Currency
        Get
            If _objCurrency Is Nothing OrElse _objCurrency.f_CID <> f_Currency Then _objCurrency = New t_Currency(CLng(f_Currency))
            Return _objCurrency
        End Get
    End Property

    ''' <summary>
    ''' Saves the links of payment Pay to invoices as edited (EditState Insert, Update or Delete) in one
    ''' transaction, then recomputes the payment's Associated_Invoice_Sum and, for every invoice whose links
    ''' changed, its Payed_Money (the sum of its links) and Pay_Status (0 nothing paid, 1 partly, 2 paid in full).
    ''' Returns the Op, or Nothing when it failed (shown).
    ''' </summary>
    Public Shared Function op_Associate_Pay_And_Invoice(ByVal Pay As t_Cu_pay, ByVal PIList As List(Of t_Cu_Pay_Invoice)) As Op
        Dim mop As Op = Nothing
        Try
            mop = New Op(706030, "客户付款关联发票", True, True, "")
            Dim CIs As New List(Of Long)
            For Each PI As t_Cu_Pay_Invoice In PIList
                Select Case PI.EditState
                    Case VbEditState.Insert
                        PI.f_CP_ID = Pay.IDValue
                        PI.Insert(mop)
                    Case VbEditState.Update
                        PI.Update_DirtyCols(mop)
                    Case VbEditState.Delete
                        PI.Delete(mop)
                End Select
                If Not CIs.Contains(PI.f_CI_ID) Then CIs.Add(PI.f_CI_ID)
            Next
            Dim Links As New t_Cu_Pay_Invoice
            Links.Op = mop
            Dim Sum As Decimal = 0
            For Each r As DataRow In Links.SmartQuery(t_Cu_Pay_Invoice.c_PI_Money, t_Cu_Pay_Invoice.c_CP_ID, Pay.IDValue).Rows
                Sum += CDec(DC.Isnull(r(0), 0))
            Next
            mop.Update(Pay.Table, c_Associated_Invoice_Sum, New Object() {Sum}, c_CP_ID, Pay.IDValue)
            For Each CI_ID As Long In CIs
                Dim Payed As Decimal = 0
                For Each r As DataRow In Links.SmartQuery(t_Cu_Pay_Invoice.c_PI_Money, t_Cu_Pay_Invoice.c_CI_ID, CI_ID).Rows
                    Payed += CDec(DC.Isnull(r(0), 0))
                Next
                Dim CI As New t_Cu_Invoice(mop, CI_ID)
                If CI.IDValue <= 0 Then Continue For
                CI.f_Payed_Money = Payed
                If Payed <= 0 Then
                    CI.SetValue_Dirty(t_Cu_Invoice.c_Pay_Status, 0)
                ElseIf Payed < CI.f_CI_MoneyPlusTax Then
                    CI.SetValue_Dirty(t_Cu_Invoice.c_Pay_Status, 1)
                Else
                    CI.SetValue_Dirty(t_Cu_Invoice.c_Pay_Status, 2)
                End If
                CI.Update_DirtyCols(mop)
            Next
            mop.Commit()
            mop.OP_Result = Pay.IDValue
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("付款关联保存失败：" & ex.Message)
            Return Nothing
        End Try
        Return mop
    End Function

    ''' <summary>
    ''' Saves the links of payment Pay to sale lines as frmCU_SVP leaves them: the SVP_IDs in Deleted are removed,
    ''' rows of Links (SVP_ID, SV_ID, 金额, State) in State "Insert" are added and in State "Update" get their amount,
    ''' in one transaction; then each sale whose links changed gets its Payed state from the sum of its links
    ''' against its signed amount Ac_IO*S_Value (0 nothing paid, 1 partly, 2 in full). Returns the Op, or Nothing
    ''' when it failed (shown).
    ''' </summary>
    Public Shared Function op_Associate_Pay_And_SV(ByVal Pay As t_Cu_pay, ByVal Links As DataTable, ByVal Deleted As ArrayList) As Op
        Dim mop As Op = Nothing
        Try
            mop = New Op(706031, "客户付款关联销售", True, True, "")
            ' SV_Pay read through a record over that table, so the reads run in this transaction with parameters.
            Dim SVP As New t_sale_value("SV_Pay")
            SVP.Op = mop
            Dim SVs As New List(Of Long)
            For Each SVP_ID As Object In Deleted
                For Each r As DataRow In SVP.SmartQuery("SV_ID", "SVP_ID", SVP_ID).Rows
                    If Not SVs.Contains(CLng(r(0))) Then SVs.Add(CLng(r(0)))
                Next
                mop.Delete("SV_Pay", "SVP_ID", SVP_ID)
            Next
            For Each R As DataRow In Links.Rows
                Select Case DC.NotNull(R("State"))
                    Case "Insert"
                        mop.Insert("SV_Pay", "SV_ID,CP_ID,Money", New Object() {R("SV_ID"), Pay.IDValue, R("金额")}, "SVP_ID")
                    Case "Update"
                        mop.Update("SV_Pay", "Money", New Object() {R("金额")}, "SVP_ID", R("SVP_ID"))
                    Case Else
                        Continue For
                End Select
                If Not SVs.Contains(CLng(R("SV_ID"))) Then SVs.Add(CLng(R("SV_ID")))
            Next
            For Each SV_ID As Long In SVs
                Dim Payed As Decimal = 0
                For Each r As DataRow In SVP.SmartQuery("Money", "SV_ID", SV_ID).Rows
                    Payed += CDec(DC.Isnull(r(0), 0))
                Next
                Dim SV As New t_sale_value(mop, SV_ID)
                If SV.IDValue <= 0 Then Continue For
                Dim Due As Decimal = Math.Abs(SV.f_Ac_IO * SV.f_S_Value)
                SV.f_Payed = If(Payed = 0, 0, If(Math.Abs(Payed) < Due, 1, 2))
                SV.Update_DirtyCols(mop)
            Next
            mop.Commit()
            mop.OP_Result = Pay.IDValue
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("付款关联保存失败：" & ex.Message)
            Return Nothing
        End Try
        Return mop
    End Function
End Class
