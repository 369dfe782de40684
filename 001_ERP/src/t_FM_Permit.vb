Imports DataControl

''' <summary>Table: FM_Permit (t_FM_Permit)
''' Grants of functions to people. FA_Scope_ID: 1 everywhere, 2 a company (XID), 3 a cost centre
''' (XID), 4 a business unit (XID), 5 one record (xIDCol = xIDValue). Enabled switches the grant on;
''' Permit False forbids the function.
''' </summary>
Public Class t_FM_Permit
    Inherits BaseTable

    ''' <summary>
    ''' Column names with their database capitals, used as keys for GetValue, SetValue and
    ''' NewDirtyCol.
    ''' </summary>
    Public Const c_FP_ID As String = "FP_ID"
    Public Const c_HR_ID As String = "HR_ID"
    Public Const c_Fun_ID As String = "Fun_ID"
    Public Const c_FA_Scope_ID As String = "FA_Scope_ID"
    Public Const c_XID As String = "XID"
    Public Const c_xIDCol As String = "xIDCol"
    Public Const c_xIDValue As String = "xIDValue"
    Public Const c_Enabled As String = "Enabled"
    Public Const c_Permit As String = "Permit"

    ''' <summary>
    ''' All nine columns in en_FM_Permit order, returned by s_F and s_F_C.
    ''' </summary>
    Public Const cl_Field As String = "FP_ID,HR_ID,Fun_ID,FA_Scope_ID,XID,xIDCol,xIDValue,Enabled,Permit"

    ''' <summary>
    ''' Each value indexes mCols and must keep that list's order: e_xIDValue = 6 gives "xidvalue",
    ''' the value that pairs with the column named under e_xIDCol = 5 for scope 5.
    ''' </summary>
    Public Enum en_FM_Permit
        e_FP_ID = 0
        e_HR_ID = 1
        e_Fun_ID = 2
        e_FA_Scope_ID = 3
        e_XID = 4
        e_xIDCol = 5
        e_xIDValue = 6
        e_Enabled = 7
        e_Permit = 8
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "FM_Permit"

    ''' <summary>
    ''' Shared key column FP_ID, reported by IDCol.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_FP_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_FM_Permit.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "fp_id", "hr_id", "fun_id", "fa_scope_id", "xid", "xidcol", "xidvalue", "enabled", "permit"
        })

    ''' <summary>
    ''' No decimal-place or sum columns here, so all these lists are empty.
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
    ''' Kept per instance, so each grant record carries its own connection string.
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to FM_Permit.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The name is written back, so the fallback runs at most once per instance.
            If mTable = "" Then
                mTable = "FM_Permit"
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
    ''' Converts the enum to its index into mCols; a value outside 0 to 8 makes the List indexer
    ''' throw.
    ''' </summary>
    Public Function GetColName(index As en_FM_Permit) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Only Enabled and Permit have typed properties; HR_ID, Fun_ID, FA_Scope_ID, XID, xIDCol and
    ''' xIDValue are reached through GetValue with their c_ constants.
    ''' </summary>
    Public Property f_Enabled() As Boolean
        Get
            Return GetValue(c_Enabled)
        End Get
        Set(ByVal Value As Boolean)
            ' SetValue stores the value first, then NewDirtyCol gets the same column; the same
            ' order holds in f_Permit.
            SetValue(c_Enabled, Value)
            NewDirtyCol(c_Enabled)
        End Set
    End Property
    ''' <summary>
    ''' A grant whose Permit reads False forbids the function, as the class summary states.
    ''' </summary>
    Public Property f_Permit() As Boolean
        Get
            Return GetValue(c_Permit)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Permit, Value)
            NewDirtyCol(c_Permit)
        End Set
    End Property

#Region "9.构造函数"
    ''' <summary>
    ''' Records are built either empty or from a DataRow; this class has no overload that takes an
    ''' ID.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region
End Class
