''' <summary>
''' Table: Sale_Report_Sub. One business unit that a saved sale report (Sale_Report, SR_ID) covers:
''' a report over several units (各个公司销售表) keeps one row per unit, so it is found again only for the same units.
''' </summary>
Public Class t_Sale_Report_Sub
    Inherits BaseTable

    Public Const c_SR_ID As String = "SR_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_CC_ID As String = "CC_ID"
    Public Const c_Company_ID As String = "Company_ID"

    Private Shared ReadOnly mIDCol As String = "SRS_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "srs_id", "sr_id", "bu_id", "cc_id", "company_id"
        })
    Dim mTable As String = "Sale_Report_Sub"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Sale_Report_Sub.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "Sale_Report_Sub"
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

    ''' <summary>
    ''' The saved report (Sale_Report.SR_ID) this unit belongs to.
    ''' </summary>
    Public Property f_SR_ID() As Long
        Get
            Return GetValue(c_SR_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SR_ID, Value)
            NewDirtyCol(c_SR_ID)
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
    Public Property f_CC_ID() As Integer
        Get
            Return GetValue(c_CC_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CC_ID, Value)
            NewDirtyCol(c_CC_ID)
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

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub

#End Region
End Class
