Imports DataControl

''' <summary>Table: Access (t_Access)
''' The history of what people did with the entries of the file libraries: one row per upload,
''' download or update of a file or folder (Access: 1 upload, 2 download, 3 update from the local
''' copy), with the person, the computer, the time and the local path the entry came from or went to.
''' </summary>
<Serializable()> _
Public Class t_Access
    Inherits BaseTable

    Public Const c_Access_ID As String = "Access_ID"
    Public Const c_Access As String = "Access"
    Public Const c_LocalPath As String = "LocalPath"

    Public Const cl_Field As String = "Access_ID,File_Lib_ID,FI_ID,HR_ID,Access,LocalPath,PC,Access_Time"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Access"

    Private Shared ReadOnly mIDCol As String = c_Access_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "access_id", "file_lib_id", "fi_id", "hr_id", "access", "localpath", "pc", "access_time"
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to Access.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Access"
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

    Public Property f_Access() As Integer
        Get
            Return GetValue(c_Access)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Access, Value)
            NewDirtyCol(c_Access)
        End Set
    End Property
    Public Property f_LocalPath() As String
        Get
            Return GetValue(c_LocalPath)
        End Get
        Set(ByVal Value As String)
            SetValue(c_LocalPath, Value)
            NewDirtyCol(c_LocalPath)
        End Set
    End Property

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

    ''' <summary>
    ''' The latest upload, download or update (Access 1 to 3) of the entry made on this computer, so
    ''' that its LocalPath is a path of this computer; Nothing when there is none.
    ''' </summary>
    Public Shared Function GetLastRealAccess(PFT As t_PFT) As t_Access
        Dim dr As DataRow = PRow("Select Top 1 * From Access Where File_Lib_ID=@p0 And FI_ID=@p1 And PC=@p2 And Access In (1,2,3) Order By Access_Time Desc, Access_ID Desc",
                                 PFT.f_File_Lib_ID, PFT.f_FI_ID, My.Computer.Name)
        If dr Is Nothing Then Return Nothing
        Return New t_Access(dr)
    End Function
End Class
