Imports DataControl

''' <summary>Table: Org (t_Org)
''' The organisation tree: department CID sits under department PID (0 = top) in a company.
''' </summary>
Public Class t_Org
    Inherits BaseTable

    ''' <summary>
    ''' The c_ constants are the column names handed to GetValue, SetValue and NewDirtyCol, and c_ID
    ''' is also the key that IDCol reports.
    ''' </summary>
    Public Const c_ID As String = "ID"
    Public Const c_PID As String = "PID"
    Public Const c_CID As String = "CID"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_OrderID As String = "OrderID"

    ''' <summary>
    ''' cl_Field names every column in en_Org order and is what both s_F and s_F_C return, so the
    ''' two field lists are the same full list.
    ''' </summary>
    Public Const cl_Field As String = "ID,PID,CID,Company_ID,OrderID"

    ''' <summary>
    ''' Each member's number is its column's position in mCols, which GetColName indexes; e_CID = 2
    ''' gives "cid", so reordering either the enum or the list breaks the mapping.
    ''' </summary>
    Public Enum en_Org
        e_ID = 0
        e_PID = 1
        e_CID = 2
        e_Company_ID = 3
        e_OrderID = 4
    End Enum

    ''' <summary>
    ''' These back the two overridable properties below; no code in this class assigns them, so they
    ''' hold only what callers set.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Org"

    Private Shared ReadOnly mIDCol As String = c_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Org.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "id", "pid", "cid", "company_id", "orderid"
        })

    ''' <summary>
    ''' Each s_FDot and s_FSum override returns "", which hands the base class an empty list for
    ''' each of those groups.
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to Org.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Org"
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
    ''' The enum converts to its integer and indexes the shared mCols list, returning a lower-case
    ''' name; a value outside 0 to 4 throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Org) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Only CID and Company_ID have typed properties here; each setter stores the value first and
    ''' then records the column with NewDirtyCol.
    ''' </summary>
    Public Property f_CID() As Integer
        Get
            Return GetValue(c_CID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CID, Value)
            NewDirtyCol(c_CID)
        End Set
    End Property
    Public Property f_Company_ID() As Integer
        Get
            Return GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
        End Set
    End Property

#Region "9.构造函数"
    ''' <summary>
    ''' Each constructor forwards unchanged to its base counterpart; the Long overload passes a
    ''' record id.
    ''' </summary>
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
