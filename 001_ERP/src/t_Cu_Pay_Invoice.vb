''' <summary>
''' Table: Cu_Pay_Invoice. The part (PI_Money) of a customer payment (Cu_Pay, CP_ID) that pays an invoice
''' (Cu_Invoice, CI_ID), with a remark.
''' </summary>
Public Class t_Cu_Pay_Invoice
    Inherits BaseTable

    Public Const c_CP_ID As String = "CP_ID"
    Public Const c_CI_ID As String = "CI_ID"
    Public Const c_PI_Money As String = "PI_Money"
    Public Const c_CC_Remark As String = "CC_Remark"

    Private Shared ReadOnly mIDCol As String = "CP_CI_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cp_ci_id", "cp_id", "ci_id", "pi_money", "cc_remark"
        })
    Dim mTable As String = "Cu_Pay_Invoice"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Cu_Pay_Invoice.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "Cu_Pay_Invoice"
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
    Public Property f_CI_ID() As Long
        Get
            Return GetValue(c_CI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CI_ID, Value)
            NewDirtyCol(c_CI_ID)
        End Set
    End Property
    Public Property f_PI_Money() As Decimal
        Get
            Return GetValue(c_PI_Money)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_PI_Money, Value)
            NewDirtyCol(c_PI_Money)
        End Set
    End Property
    Public Property f_CC_Remark() As String
        Get
            Return GetValue(c_CC_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CC_Remark, Value)
            NewDirtyCol(c_CC_Remark)
        End Set
    End Property

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub

#End Region

    ''' <summary>
    ''' What t_Cu_pay.op_Associate_Pay_And_Invoice does with the link.
    ''' </summary>
    Public Property EditState As VbEditState = VbEditState.Update

    ''' <summary>
    ''' Sets all fields of a new link: payment CP_ID pays Money of invoice CI_ID, with Remark.
    ''' </summary>
    Public Sub Fill_All(ByVal CP_ID As Long, ByVal CI_ID As Long, ByVal Money As Decimal, ByVal Remark As String)
        f_CP_ID = CP_ID
        f_CI_ID = CI_ID
        f_PI_Money = Money
        f_CC_Remark = Remark
    End Sub
End Class
