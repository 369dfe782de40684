''' <summary>
''' Table: Customer_Facility. One facility (plant) of a customer group (Customer_ID): its names, the currency it
''' is invoiced in (CF_Currency, a Currency.CID), its address, the days an invoice may stay unpaid (Invoice_Pay_Days),
''' the days goods may stay uninvoiced (OutInvDays), and whether it belongs to the group itself (BelongToRaldatec).
''' </summary>
Public Class t_Customer_Facility
    Inherits BaseTable

    Public Const c_CF_ID As String = "CF_ID"
    Public Const c_Customer_ID As String = "Customer_ID"
    Public Const c_CF_Chinese_Name As String = "CF_Chinese_Name"
    Public Const c_CF_English_Name As String = "CF_English_Name"
    Public Const c_CF_Currency As String = "CF_Currency"
    Public Const c_CF_Address As String = "CF_Address"
    Public Const c_Invoice_Pay_Days As String = "Invoice_Pay_Days"
    Public Const c_OutInvDays As String = "OutInvDays"
    Public Const c_BelongToRaldatec As String = "BelongToRaldatec"

    Private Shared ReadOnly mIDCol As String = "CF_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cf_id", "customer_id", "cf_chinese_name", "cf_english_name", "cf_currency", "cf_country", "cf_address", "invoice_pay_days", "outinvdays", "belongtoraldatec", "namehelperpy"
        })
    Dim mTable As String = "Customer_Facility"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Customer_Facility.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "Customer_Facility"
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

    Public Property f_CF_ID() As Integer
        Get
            Return GetValue(c_CF_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CF_ID, Value)
            NewDirtyCol(c_CF_ID)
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
    Public Property f_CF_Chinese_Name() As String
        Get
            Return GetValue(c_CF_Chinese_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CF_Chinese_Name, Value)
            NewDirtyCol(c_CF_Chinese_Name)
        End Set
    End Property
    Public Property f_CF_English_Name() As String
        Get
            Return GetValue(c_CF_English_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CF_English_Name, Value)
            NewDirtyCol(c_CF_English_Name)
        End Set
    End Property
    ''' <summary>
    ''' Currency.CID of the facility's invoices; 0 when not set.
    ''' </summary>
    Public Property f_CF_Currency() As Integer
        Get
            Return GetValue(c_CF_Currency)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CF_Currency, Value)
            NewDirtyCol(c_CF_Currency)
        End Set
    End Property
    Public Property f_CF_Address() As String
        Get
            Return GetValue(c_CF_Address)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CF_Address, Value)
            NewDirtyCol(c_CF_Address)
        End Set
    End Property
    Public Property f_Invoice_Pay_Days() As Integer
        Get
            Return GetValue(c_Invoice_Pay_Days)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Invoice_Pay_Days, Value)
            NewDirtyCol(c_Invoice_Pay_Days)
        End Set
    End Property
    Public Property f_OutInvDays() As Integer
        Get
            Return GetValue(c_OutInvDays)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_OutInvDays, Value)
            NewDirtyCol(c_OutInvDays)
        End Set
    End Property
    ''' <summary>
    ''' True for a facility of the group's own companies (its stock is not a customer's).
    ''' </summary>
    Public Property f_BelongToRaldatec() As Boolean
        Get
            Return GetValue(c_BelongToRaldatec)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_BelongToRaldatec, Value)
            NewDirtyCol(c_BelongToRaldatec)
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

    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub

#End Region

    Private mCustomer As Customer

    ''' <summary>
    ''' The facility's customer group, found through the company (ERP_RALDATEC.RALDATEC.GetCustomer) the
    ''' first time it is read.
    ''' </summary>
    Public ReadOnly Property Customer As Customer
        Get
            If mCustomer Is Nothing OrElse mCustomer.ID <> f_Customer_ID Then
                mCustomer = ERP_RALDATEC.RALDATEC.GetCustomer(f_Customer_ID)
            End If
            Return mCustomer
        End Get
    End Property

    ''' <summary>
    ''' The name shown for the facility: its Chinese name, or the English name when that is empty.
    ''' </summary>
    Public Function GetShowName() As String
        If DC.NotNull(f_CF_Chinese_Name).Trim <> "" Then Return f_CF_Chinese_Name
        Return DC.NotNull(f_CF_English_Name)
    End Function

    ''' <summary>
    ''' The facilities of the IDs in IDList, by CF_ID (IDs without a facility are not in it).
    ''' </summary>
    Public Function DictionaryMe(ByVal IDList As List(Of Long)) As Dictionary(Of Long, t_Customer_Facility)
        Dim Dic As New Dictionary(Of Long, t_Customer_Facility)
        Dim dt = SmartQuery("*", IDList)
        For i = 0 To dt.Rows.Count - 1
            Dim n As New t_Customer_Facility(dt.Rows(i))
            Dic.Add(n.IDValue, n)
        Next
        Return Dic
    End Function
End Class
