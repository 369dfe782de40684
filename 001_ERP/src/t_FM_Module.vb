Imports DataControl

''' <summary>Table: FM_Module (t_FM_Module)
''' Function modules: the group a permission-checked function belongs to.
''' </summary>
Public Class t_FM_Module
    Inherits BaseTable

    ''' <summary>
    ''' Column names with their database capitals, used as keys for GetValue, SetValue and
    ''' NewDirtyCol.
    ''' </summary>
    Public Const c_FM_ID As String = "FM_ID"
    Public Const c_Fun_Module As String = "Fun_Module"

    ''' <summary>
    ''' Both columns in en_FM_Module order, returned by s_F and s_F_C.
    ''' </summary>
    Public Const cl_Field As String = "FM_ID,Fun_Module"

    ''' <summary>
    ''' These values index mCols: e_Fun_Module = 1 gives "fun_module"; keep both in the same order.
    ''' </summary>
    Public Enum en_FM_Module
        e_FM_ID = 0
        e_Fun_Module = 1
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "FM_Module"

    ''' <summary>
    ''' Shared key column; t_FM_Fun.FM_Module compares this record's IDValue with its own f_FM_ID to
    ''' decide whether to reload.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_FM_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_FM_Module.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "fm_id", "fun_module"
        })

    ''' <summary>
    ''' This table has no decimal-place or sum columns, so every such list is empty.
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

    ''' <summary>
    ''' Kept per instance rather than shared.
    ''' </summary>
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to FM_Module.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The name is written back, so the fallback runs at most once per instance.
            If mTable = "" Then
                mTable = "FM_Module"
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
    ''' Converts the enum to its index into mCols; a value outside 0 to 1 makes the List indexer
    ''' throw.
    ''' </summary>
    Public Function GetColName(index As en_FM_Module) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Fun_Module is the only typed column; FM_ID has no property here and t_FM_Fun reaches it
    ''' through IDValue.
    ''' </summary>
    Public Property f_Fun_Module() As String
        Get
            Return GetValue(c_Fun_Module)
        End Get
        Set(ByVal Value As String)
            ' The value is stored first, then the same column goes to NewDirtyCol.
            SetValue(c_Fun_Module, Value)
            NewDirtyCol(c_Fun_Module)
        End Set
    End Property

#Region "9.构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    ''' <summary>
    ''' Loads by FM_ID through the base constructor that takes a Long.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    ''' <summary>
    ''' t_FM_Fun.FM_Module calls this overload with its own Op, so the module is read under the same
    ''' Op as the function.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region
End Class
