Imports DataControl

''' <summary>Table: File_Share_Folder (t_File_Share_Folder)
''' A shared folder of a file library: its owner opens it to other people. The rows of one folder
''' (File_Lib_ID, FI_ID) each give a right (Access, a File_Access) to one person (HR_ID), or to
''' everyone when HR_ID is empty.
''' </summary>
<Serializable()> _
Public Class t_File_Share_Folder
    Inherits BaseTable

    Public Const c_FSF_ID As String = "FSF_ID"
    Public Const c_File_Lib_ID As String = "File_Lib_ID"
    Public Const c_FI_ID As String = "FI_ID"

    Public Const cl_Field As String = "FSF_ID,File_Lib_ID,FI_ID,HR_ID,Access"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "File_Share_Folder"

    Private Shared ReadOnly mIDCol As String = c_FSF_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "fsf_id", "file_lib_id", "fi_id", "hr_id", "access"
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to File_Share_Folder.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "File_Share_Folder"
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

    Public Property f_File_Lib_ID() As Integer
        Get
            Return GetValue(c_File_Lib_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_File_Lib_ID, Value)
            NewDirtyCol(c_File_Lib_ID)
        End Set
    End Property
    Public Property f_FI_ID() As Long
        Get
            Return GetValue(c_FI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_FI_ID, Value)
            NewDirtyCol(c_FI_ID)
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

    Private mFolder As t_PFT
    ''' <summary>
    ''' The folder itself, read once from its library.
    ''' </summary>
    Friend ReadOnly Property Folder As t_PFT
        Get
            If mFolder Is Nothing Then
                mFolder = New t_PFT(t_File_Lib.Get_Lib(f_File_Lib_ID), f_FI_ID)
            End If
            Return mFolder
        End Get
    End Property
    ''' <summary>
    ''' Whether PFT is this folder or lies anywhere below it (same library, NodeID a descendant).
    ''' </summary>
    Public Function Contain_PFT(PFT As t_PFT) As Boolean
        If PFT.f_File_Lib_ID <> f_File_Lib_ID Then Return False
        If PFT.f_FI_ID = f_FI_ID Then Return True
        Return PFT.IsDescendantOf(Folder)
    End Function
    ''' <summary>
    ''' True when a row of the folder gives that right or a higher one to HR_ID or to everyone.
    ''' </summary>
    Public Function Is_Accessible_For_HR(HR_ID As Integer, Access As File_Access) As Boolean
        Return PRow("Select Top 1 FSF_ID From File_Share_Folder Where File_Lib_ID=@p0 And FI_ID=@p1 And (HR_ID=@p2 Or HR_ID Is Null) And Access>=@p3", f_File_Lib_ID, f_FI_ID, HR_ID, CInt(Access)) IsNot Nothing
    End Function
End Class
