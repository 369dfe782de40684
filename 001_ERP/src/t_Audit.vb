Imports DataControl

''' <summary>Table: Audit (t_Audit)
''' The readers of the files sent for audit (Au_File lists those files): one row per file
''' (File_Lib_ID, FI_ID) and person (HR_ID) who audits it and so may read it.
''' </summary>
<Serializable()> _
Public Class t_Audit
    Inherits BaseTable

    Public Const c_Audit_ID As String = "Audit_ID"

    Public Const cl_Field As String = "Audit_ID,File_Lib_ID,FI_ID,HR_ID"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Audit"

    Private Shared ReadOnly mIDCol As String = c_Audit_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "audit_id", "file_lib_id", "fi_id", "hr_id"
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to Audit.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Audit"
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
    ''' Whether HR_ID is one of the file's readers here.
    ''' </summary>
    Public Shared Function Check_Reader(PFT As t_PFT, HR_ID As Integer) As Boolean
        Return PRow("Select Top 1 Audit_ID From Audit Where File_Lib_ID=@p0 And FI_ID=@p1 And HR_ID=@p2", PFT.f_File_Lib_ID, PFT.f_FI_ID, HR_ID) IsNot Nothing
    End Function
End Class
