Imports DataControl

''' <summary>Table: Financial_Center (t_Financial_Center)
''' Financial centres: the accounting office a company books under (see t_FC_Company).
''' </summary>
Public Class t_Financial_Center
    Inherits BaseTable

    ''' <summary>
    ''' The column-name constants match the entries of cl_Field and mCols, so a change to one of
    ''' them needs the same change in the others.
    ''' </summary>
    Public Const c_FC_ID As String = "FC_ID"
    Public Const c_FC_Name As String = "FC_Name"

    Public Const cl_Field As String = "FC_ID,FC_Name"

    ''' <summary>
    ''' The value of each member is an index into mCols, so members and list entries must stay in
    ''' the same order.
    ''' </summary>
    Public Enum en_Financial_Center
        e_FC_ID = 0
        e_FC_Name = 1
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' The Table property also checks this name, because the field may still be empty when the base
    ''' constructor asks for it.
    ''' </summary>
    Dim mTable As String = "Financial_Center"

    ''' <summary>
    ''' FC_ID is the identity column that IDCol reports.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_FC_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Financial_Center.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "fc_id", "fc_name"
        })

    ''' <summary>
    ''' These column-list overrides, s_FDot2 through s_FSum_C, each return an empty string, so this
    ''' table names no columns for those groups.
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
    ''' <summary>
    ''' Only s_F and s_F_C carry the full list, and both return the same string.
    ''' </summary>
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
    ''' Both settings are kept per instance and have no value until a caller sets them.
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to Financial_Center.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Financial_Center"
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
    ''' The enum is used as a list index, so e_FC_Name (1) gives "fc_name". A number outside 0 to 1
    ''' makes the List indexer throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Financial_Center) As String
        Return Cols(index)
    End Function


#Region "9.构造函数"
    ''' <summary>
    ''' Each of the three constructors only passes its argument on to the BaseTable constructor with
    ''' the same parameters.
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
