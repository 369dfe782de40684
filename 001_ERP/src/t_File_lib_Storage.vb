Imports DataControl

''' <summary>Table: File_lib_Storage (t_File_lib_Storage)
''' A storage place of a file library: the file host (FileHost_ID) and the database on it (FileDB)
''' that keep the contents of file versions. An upload goes to the storage whose host is on the
''' uploader's own network (t_File_Lib.GetFileLibStorage), and the version keeps its FLS_ID.
''' </summary>
<Serializable()> _
Public Class t_File_lib_Storage
    Inherits BaseTable

    Public Const c_FLS_ID As String = "FLS_ID"

    Public Const cl_Field As String = "FLS_ID,File_Lib_ID,FileHost_ID,FileDB"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "File_lib_Storage"

    Private Shared ReadOnly mIDCol As String = c_FLS_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "fls_id", "file_lib_id", "filehost_id", "filedb"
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to File_lib_Storage.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "File_lib_Storage"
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

    Public Property f_FLS_ID() As Long
        Get
            Return GetValue(c_FLS_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_FLS_ID, Value)
            NewDirtyCol(c_FLS_ID)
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
End Class
