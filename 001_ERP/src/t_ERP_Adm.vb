Imports DataControl

''' <summary>Table: ERP_Adm (t_ERP_Adm)
''' The ERP administrator password (encrypted by Simple3Des); the newest row counts.
''' </summary>
Public Class t_ERP_Adm
    Inherits BaseTable

    Public Const c_Adm_ID As String = "Adm_ID"
    Public Const c_Adm_PW As String = "Adm_PW"

    ''' <summary>
    ''' This string serves as both s_F and s_F_C. The two names keep the order of en_ERP_Adm and
    ''' mCols.
    ''' </summary>
    Public Const cl_Field As String = "Adm_ID,Adm_PW"

    Public Enum en_ERP_Adm
        e_Adm_ID = 0
        e_Adm_PW = 1
    End Enum

    ''' <summary>
    ''' These connection settings are held per instance and stay Nothing until assigned.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "ERP_Adm"

    ''' <summary>
    ''' One value is shared by all instances, and Adm_ID is also the column Get_EPR_Adm_PW sorts on
    ''' to find the newest row.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Adm_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_ERP_Adm.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "adm_id", "adm_pw"
        })

    ''' <summary>
    ''' No column here is summed or shown with fixed decimals, so these eight properties return
    ''' empty strings.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to ERP_Adm.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Nothing also equals an empty string in Visual Basic, so an unset field takes this
            ' fallback as well.
            If mTable = "" Then
                mTable = "ERP_Adm"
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
    ''' <summary>
    ''' The enum value indexes mCols. For example, e_Adm_PW (1) gives "adm_pw", and a value outside
    ''' 0 to 1 raises ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_ERP_Adm) As String
        Return Cols(index)
    End Function


#Region "9.构造函数"
    ''' <summary>
    ''' Only a parameterless constructor and a DataRow constructor exist, and neither has a typed
    ''' property to fill.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

    ''' <summary>
    ''' The administrator password in clear text. With none set nobody can become administrator,
    ''' so an error is raised instead of returning an empty password.
    ''' </summary>
    Public Shared Function Get_EPR_Adm_PW() As String
        ' Rows with a null Adm_PW are skipped, and the highest Adm_ID among the rest is read. For
        ' example, with row 1 (password set), row 2 (null) and row 3 (password set), row 3 is
        ' used. If only row 2 existed, no row would come back.
        Dim dr As DataRow = PRow("Select Top 1 Adm_PW From ERP_Adm Where Adm_PW Is Not Null Order By Adm_ID Desc")
        ' OrElse stops before dr is indexed when no row came back. A stored value that yields an
        ' empty string is refused just like a missing row.
        If dr Is Nothing OrElse DC.NotNull(dr("Adm_PW")) = "" Then
            Throw New Exception("系统管理员密码未设置。")
        End If
        ' The stored text goes through Simple3Des.DecryptData and the result is returned as it is.
        ' An exception raised while decrypting is not caught here.
        Dim D As New Simple3Des
        Return D.DecryptData(CStr(dr("Adm_PW")))
    End Function
End Class
