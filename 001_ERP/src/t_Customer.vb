''' <summary>
''' Table: Customer. A customer group (the customer's facilities, Customer_Facility, point to it by Customer_ID).
''' </summary>
Public Class t_Customer
    Inherits BaseTable

    Public Const c_Customer_Chinese_Name As String = "Customer_Chinese_Name"

    Private Shared ReadOnly mIDCol As String = "Customer_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "customer_id", "customer_chinese_name", "customer_english_name", "company_id", "customer_remark", "customer_website"
        })
    Dim mTable As String = "Customer"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Customer.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "Customer"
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

    Public Property f_Customer_Chinese_Name() As String
        Get
            Return GetValue(c_Customer_Chinese_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Customer_Chinese_Name, Value)
            NewDirtyCol(c_Customer_Chinese_Name)
        End Set
    End Property

#Region "Constructors"
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub

    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub

#End Region
End Class
