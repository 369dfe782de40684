''' <summary>Table: MPIWC_ISS_Sheet (t_MPIWC_ISS_Sheet)
''' An issue sheet: parts handed from the warehouse to a production plan line (MPIWC_ID) of a work
''' centre at ISS_Moment by Issuer; Accepted when the line signed for them.
''' </summary>
Public Class t_MPIWC_ISS_Sheet
    Inherits BaseTable

    Public Const c_MIS_ID As String = "MIS_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_WC_ID As String = "WC_ID"
    Public Const c_MPIWC_ID As String = "MPIWC_ID"
    Public Const c_ISS_Moment As String = "ISS_Moment"
    Public Const c_Issuer As String = "Issuer"
    Public Const c_Issuer_name As String = "Issuer_name"
    Public Const c_Accepted As String = "Accepted"
    Public Const c_Accepted_Moment As String = "Accepted_Moment"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "MIS_ID,Bu_ID,WC_ID,MPIWC_ID,ISS_Moment,Issuer,Issuer_name,Accepted,Accepted_Moment"
    Public Const cl_Field_C As String = "MIS_ID,Bu_ID,WC_ID,MPIWC_ID,ISS_Moment,Issuer,Issuer_name,Accepted,Accepted_Moment"
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "MPIWC_ISS_Sheet"

    Private Shared ReadOnly mIDCol As String = c_MIS_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_MPIWC_ISS_Sheet; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"mis_id", "bu_id", "wc_id", "mpiwc_id", "iss_moment", "issuer", "issuer_name", "accepted", "accepted_moment"})

#Region "固定代码"
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return cl_Dot2
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return cl_Dot2_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return cl_Dot4
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return cl_Dot4_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return cl_Dot10
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return cl_Dot10_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return cl_Sum
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return cl_Sum_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field_C
        End Get
    End Property

    Public Overrides Property Default_ConnectionString() As String
        Get
            Return mDefault_ConnectionString
        End Get
        Set(ByVal Value As String)
            mDefault_ConnectionString = Value
        End Set
    End Property

    Public Overrides Property Default_DataBase() As String
        Get
            Return mDefault_DataBase
        End Get
        Set(ByVal Value As String)
            mDefault_DataBase = Value
        End Set
    End Property

    ''' <summary>
    ''' The base constructors run before the field initialisers, so an empty name falls back to MPIWC_ISS_Sheet.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "MPIWC_ISS_Sheet"
            End If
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

    Public Function GetColName(index As en_MPIWC_ISS_Sheet)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    Public Property f_MIS_ID() As Long
        Get
            Return MyBase.GetValue(c_MIS_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_MIS_ID, Value)
            NewDirtyCol(c_MIS_ID)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return MyBase.GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_WC_ID() As Integer
        Get
            Return MyBase.GetValue(c_WC_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_WC_ID, Value)
            NewDirtyCol(c_WC_ID)
        End Set
    End Property
    Public Property f_MPIWC_ID() As Long
        Get
            Return MyBase.GetValue(c_MPIWC_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_MPIWC_ID, Value)
            NewDirtyCol(c_MPIWC_ID)
        End Set
    End Property
    Public Property f_ISS_Moment() As Date
        Get
            Return MyBase.GetValue(c_ISS_Moment)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_ISS_Moment, Value)
            NewDirtyCol(c_ISS_Moment)
        End Set
    End Property
    Public Property f_Issuer() As Integer
        Get
            Return MyBase.GetValue(c_Issuer)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Issuer, Value)
            NewDirtyCol(c_Issuer)
        End Set
    End Property
    Public Property f_Issuer_name() As String
        Get
            Return MyBase.GetValue(c_Issuer_name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Issuer_name, Value)
            NewDirtyCol(c_Issuer_name)
        End Set
    End Property
    Public Property f_Accepted() As Boolean
        Get
            Return MyBase.GetValue(c_Accepted)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Accepted, Value)
            NewDirtyCol(c_Accepted)
        End Set
    End Property
    Public Property f_Accepted_Moment() As Date
        Get
            Return MyBase.GetValue(c_Accepted_Moment)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Accepted_Moment, Value)
            NewDirtyCol(c_Accepted_Moment)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_MPIWC_ISS_Sheet
        e_MIS_ID = 0
        e_Bu_ID
        e_WC_ID
        e_MPIWC_ID
        e_ISS_Moment
        e_Issuer
        e_Issuer_name
        e_Accepted
        e_Accepted_Moment
    End Enum
#End Region
End Class
