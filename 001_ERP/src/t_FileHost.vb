Imports DataControl

''' <summary>Table: FileHost (t_FileHost)
''' A file host: a server that keeps file-library databases and storage (address, port, password),
''' loaded at start into ERP_RALDATEC.FileDbServers by FileHost_ID. The address is data: where the
''' programs run for a test it names this machine.
''' </summary>
<Serializable()> _
Public Class t_FileHost
    Inherits BaseTable

    Public Const c_FileHost_ID As String = "FileHost_ID"

    Public Const cl_Field As String = "FileHost_ID,FileHostIP,FileHostPort,FileHostPW"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "FileHost"

    Private Shared ReadOnly mIDCol As String = c_FileHost_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "filehost_id", "filehostip", "filehostport", "filehostpw"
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to FileHost.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "FileHost"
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


#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region
End Class
