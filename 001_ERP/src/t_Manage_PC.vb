Imports DataControl

''' <summary>Table: LoginPC (t_Manage_PC)
''' The PCs the programs run on, keyed by address; User_Name is the person the PC is given to, and
''' Program_PC marks a program (development) PC (see EU.Is_Evtetix_Program_PC).
''' </summary>
Public Class t_Manage_PC
    Inherits BaseTable

    Public Const c_LPID As String = "LPID"
    Public Const c_IP As String = "IP"
    Public Const c_PC As String = "PC"
    Public Const c_Active As String = "Active"
    Public Const c_LoginTime As String = "LoginTime"
    Public Const c_User_Name As String = "User_Name"
    Public Const c_Program_PC As String = "Program_PC"

    Public Const cl_Field As String = "LPID,IP,PC,Active,LoginTime,User_Name,Program_PC"

    Public Enum en_LoginPC
        e_LPID = 0
        e_IP = 1
        e_PC = 2
        e_Active = 3
        e_LoginTime = 4
        e_User_Name = 5
        e_Program_PC = 6
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "LoginPC"

    Private Shared ReadOnly mIDCol As String = c_LPID
    ''' <summary>
    ''' Lower-case column names in the order of en_LoginPC.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "lpid", "ip", "pc", "active", "logintime", "user_name", "program_pc"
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to LoginPC.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "LoginPC"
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
    Public Function GetColName(index As en_LoginPC) As String
        Return Cols(index)
    End Function

    Public Property f_IP() As String
        Get
            Return GetValue(c_IP)
        End Get
        Set(ByVal Value As String)
            SetValue(c_IP, Value)
            NewDirtyCol(c_IP)
        End Set
    End Property
    Public Property f_PC() As String
        Get
            Return GetValue(c_PC)
        End Get
        Set(ByVal Value As String)
            SetValue(c_PC, Value)
            NewDirtyCol(c_PC)
        End Set
    End Property
    Public Property f_User_Name() As String
        Get
            Return GetValue(c_User_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_User_Name, Value)
            NewDirtyCol(c_User_Name)
        End Set
    End Property

#Region "9.构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

    ''' <summary>
    ''' Sets ERP_RALDATEC.thePC to this PC's row, found by its address. A PC not registered yet gets
    ''' a new, unsaved record with its address and name (the sign-in registers it).
    ''' </summary>
    Public Shared Sub Ini_thePC()
        Dim IP As String = Op.MyIP.ToString
        Dim dr As DataRow = PRow("Select Top 1 * From LoginPC Where IP=@p0 Order By LPID Desc", IP)
        Dim PC As t_Manage_PC
        If dr Is Nothing Then
            PC = New t_Manage_PC
            PC.f_IP = IP
            PC.f_PC = My.Computer.Name
        Else
            PC = New t_Manage_PC(dr)
        End If
        ERP_RALDATEC.thePC = PC
    End Sub
    ''' <summary>
    ''' The person the PC is given to; when none is recorded, the last person who signed in on it.
    ''' "" when nobody has.
    ''' </summary>
    Public Function Get_User_Name() As String
        If DC.NotNull(f_User_Name).Trim <> "" Then Return f_User_Name.Trim
        Dim dr As DataRow = PRow("Select Top 1 HR.HR_Name From LoginActive Inner Join HR On HR.HR_ID=LoginActive.HR_ID " &
                                 "Where LoginActive.IP=@p0 Order By LoginActive.LoginTime Desc", DC.NotNull(f_IP))
        If dr Is Nothing Then Return ""
        Return DC.NotNull(dr("HR_Name"))
    End Function
End Class
