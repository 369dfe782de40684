Imports DataControl

''' <summary>Table: ERP_Module (t_ERP_Module)
''' The programs of the suite and the oldest version (Min_EMV_ID) each may still run as.
''' </summary>
Public Class t_ERP_Module
    Inherits BaseTable

    Public Const c_EM_ID As String = "EM_ID"
    Public Const c_EM_Name As String = "EM_Name"
    Public Const c_Min_EMV_ID As String = "Min_EMV_ID"

    Public Const cl_Field As String = "EM_ID,EM_Name,Min_EMV_ID"

    Public Enum en_ERP_Module
        e_EM_ID = 0
        e_EM_Name = 1
        e_Min_EMV_ID = 2
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "ERP_Module"

    Private Shared ReadOnly mIDCol As String = c_EM_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_ERP_Module.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "em_id", "em_name", "min_emv_id"
        })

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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to ERP_Module.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "ERP_Module"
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
    Public Function GetColName(index As en_ERP_Module) As String
        Return Cols(index)
    End Function


#Region "9.构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

    ''' <summary>
    ''' Stops a program whose version is older than the oldest one its module still allows: the user
    ''' is told, ERP_RALDATEC.Ver keeps the refused version and a Module_Exception is raised. A module
    ''' with no row, or no lowest version, runs in any version.
    ''' </summary>
    Public Shared Sub Check_Ver(ByVal EM_ID As Long, ByVal EMV_ID As Long)
        Dim dr As DataRow = PRow("Select * From ERP_Module Where EM_ID=@p0", EM_ID)
        If dr Is Nothing OrElse IsDBNull(dr("Min_EMV_ID")) Then Exit Sub
        Dim MinVer As Long = CLng(dr("Min_EMV_ID"))
        If EMV_ID < MinVer Then
            ERP_RALDATEC.Ver = CInt(EMV_ID)
            MsgBox("本程序（" & DC.NotNull(dr("EM_Name")) & "）的版本已停止使用，请安装新版本后再运行。", MsgBoxStyle.Exclamation, "版本检查")
            Throw New Module_Exception("Module " & EM_ID & ": version " & EMV_ID & " is below " & MinVer & ".")
        End If
    End Sub
End Class
