Imports DataControl

''' <summary>Table: File_Lib (t_File_Lib)
''' A file library: its entries (PFT), versions (FV) and thumbnails live in a database of its own,
''' Db_Name. File_Lib_Type_ID (t_File_Lib_Type.File_Lib_Type) says whose library it is, Owner_ID names
''' the owner, Root_FI_ID is the root folder's FI_ID; Deleted=1 takes it out of use.
''' </summary>
<Serializable()> _
Partial Public Class t_File_Lib
    Inherits BaseTable

    Public Const c_File_Lib_ID As String = "File_Lib_ID"
    Public Const c_Db_Name As String = "Db_Name"
    Public Const c_File_Lib_Type_ID As String = "File_Lib_Type_ID"
    Public Const c_Owner_ID As String = "Owner_ID"
    Public Const c_Lib_Name As String = "Lib_Name"

    Public Const cl_Field As String = "File_Lib_ID,Db_Name,File_Lib_Type_ID,Owner_ID,Lib_Name,Root_FI_ID,Deleted"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "File_Lib"

    Private Shared ReadOnly mIDCol As String = c_File_Lib_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "file_lib_id", "db_name", "file_lib_type_id", "owner_id", "lib_name", "root_fi_id", "deleted"
        })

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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to File_Lib.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "File_Lib"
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

    Public Property f_Db_Name() As String
        Get
            Return GetValue(c_Db_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Db_Name, Value)
            NewDirtyCol(c_Db_Name)
        End Set
    End Property
    Public Property f_File_Lib_Type_ID() As Integer
        Get
            Return GetValue(c_File_Lib_Type_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_File_Lib_Type_ID, Value)
            NewDirtyCol(c_File_Lib_Type_ID)
        End Set
    End Property
    Public Property f_Owner_ID() As Integer
        Get
            Return GetValue(c_Owner_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Owner_ID, Value)
            NewDirtyCol(c_Owner_ID)
        End Set
    End Property
    Public Property f_Lib_Name() As String
        Get
            Return GetValue(c_Lib_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Lib_Name, Value)
            NewDirtyCol(c_Lib_Name)
        End Set
    End Property

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
#End Region

#Region "取文件库"
    ''' <summary>
    ''' The library File_Lib_ID, or Nothing when there is no such row.
    ''' </summary>
    Public Shared Function Get_Lib(File_Lib_ID As Integer) As t_File_Lib
        Dim dr As DataRow = PRow("Select * From File_Lib Where File_Lib_ID=@p0", File_Lib_ID)
        If dr Is Nothing Then Return Nothing
        Return New t_File_Lib(dr)
    End Function
    ''' <summary>
    ''' The library of the given kind that Owner_ID owns and that is in use (Deleted=0), or Nothing.
    ''' For example (FHR, HR_ID) gives the person's own library.
    ''' </summary>
    Public Shared Function Get_Lib(Type As t_File_Lib_Type.File_Lib_Type, Owner_ID As Integer) As t_File_Lib
        Dim dr As DataRow = PRow("Select Top 1 * From File_Lib Where File_Lib_Type_ID=@p0 And Owner_ID=@p1 And Deleted=0 Order By File_Lib_ID", CInt(Type), Owner_ID)
        If dr Is Nothing Then Return Nothing
        Return New t_File_Lib(dr)
    End Function
#End Region

#Region "文件库数据库"
    ''' <summary>
    ''' A new, open connection to the library's own database (Db_Name). The caller closes it.
    ''' </summary>
    Public Function OpenSQLConnection_Manage_DB() As SqlClient.SqlConnection
        Dim Cn As New SqlClient.SqlConnection(DC.Get_Connection_DB_String(f_Db_Name))
        Cn.Open()
        Return Cn
    End Function
    ''' <summary>
    ''' Runs Sql in the library's own database and returns its rows.
    ''' </summary>
    Public Function GetTable(Sql As String) As DataTable
        Using Cn As SqlClient.SqlConnection = OpenSQLConnection_Manage_DB()
            Return DC.GetTable(Cn, Sql)
        End Using
    End Function
    ''' <summary>
    ''' First row of Sql run in the library's own database, or Nothing when there is none.
    ''' </summary>
    Public Function GetRow(Sql As String) As DataRow
        Dim dt As DataTable = GetTable(Sql)
        If dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)
    End Function
#End Region

#Region "存储位置"
    ''' <summary>
    ''' The storage of this library on the uploader's own network: the first of the library's storages
    ''' (by FLS_ID) whose file host has an address in the same /24 network as IP, so that a file
    ''' uploaded inside a site's network stays on that site's host. Nothing when none matches.
    ''' </summary>
    Public Function GetFileLibStorage(IP As String) As t_File_lib_Storage
        Dim dt As DataTable = PTable("Select S.*, H.FileHostIP From File_lib_Storage S Inner Join FileHost H On S.FileHost_ID=H.FileHost_ID Where S.File_Lib_ID=@p0 Order By S.FLS_ID", CInt(IDValue))
        For i As Integer = 0 To dt.Rows.Count - 1
            If Same_Network(IP, DC.NotNull(dt.Rows(i)("FileHostIP"))) Then
                Return New t_File_lib_Storage(dt.Rows(i))
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' True when both are IPv4 addresses whose first three parts are equal ("10.1.2.7" and "10.1.2.30").
    ''' </summary>
    Private Shared Function Same_Network(IP1 As String, IP2 As String) As Boolean
        If IP1 Is Nothing OrElse IP2 Is Nothing Then Return False
        Dim A() As String = IP1.Trim.Split("."c)
        Dim B() As String = IP2.Trim.Split("."c)
        If A.Length <> 4 OrElse B.Length <> 4 Then Return False
        For i As Integer = 0 To 2
            If A(i) <> B(i) Then Return False
        Next
        Return True
    End Function
#End Region

#Region "权限"
    ''' <summary>
    ''' Whether HR_ID administers this library, which gives every right on all of its entries: the
    ''' owner of a person's library, the manager (Program.Manager) of a program's library. A
    ''' department's library has no single administrator.
    ''' </summary>
    Public Function Is_Adminable_For_HR(HR_ID As Integer) As Boolean
        Select Case CType(f_File_Lib_Type_ID, t_File_Lib_Type.File_Lib_Type)
            Case t_File_Lib_Type.File_Lib_Type.FHR
                Return f_Owner_ID = HR_ID
            Case t_File_Lib_Type.File_Lib_Type.Program
                Return PRow("Select Program_ID From Program Where Program_ID=@p0 And Manager=@p1", f_Owner_ID, HR_ID) IsNot Nothing
        End Select
        Return False
    End Function
    ''' <summary>
    ''' The rights the library itself gives HR_ID: an administrator has them all. In a department's
    ''' library the department's people (HR_Adm rows of the department) may read and write; in a
    ''' program's library everyone may read. Deleting is left to the administrator, and limited or
    ''' shared folders give rights of their own (t_PFT).
    ''' </summary>
    Public Function Is_Accessible_For_HR(HR_ID As Integer, Access As File_Access) As Boolean
        If Is_Adminable_For_HR(HR_ID) Then Return True
        Select Case CType(f_File_Lib_Type_ID, t_File_Lib_Type.File_Lib_Type)
            Case t_File_Lib_Type.File_Lib_Type.Department
                If Access = File_Access.Delete Then Return False
                Return PRow("Select HR_ID From HR_Adm Where HR_ID=@p0 And Department_ID=@p1", HR_ID, f_Owner_ID) IsNot Nothing
            Case t_File_Lib_Type.File_Lib_Type.Program
                Return Access = File_Access.Read
        End Select
        Return False
    End Function
#End Region
End Class
