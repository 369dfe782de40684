''' <summary>Table: Account_Storage_Part_Definition (t_Account_Storage_Part_Definition)
''' One row per business unit: the names of its part stock table by storage area
''' (Table_Storage_Inv) and of the matching movement table (Table_Storage_Account).
''' </summary>
Public Class t_Account_Storage_Part_Definition
    Inherits BaseTable

    ''' <summary>
    ''' Bu_ID is also the key through mIDCol, so each business unit has at most one definition row.
    ''' </summary>
    Public Const c_Bu_ID As String = "Bu_ID"
    ''' <summary>
    ''' The values stored under these two columns are themselves table names, not stock data.
    ''' </summary>
    Public Const c_Table_Storage_Inv As String = "Table_Storage_Inv"
    Public Const c_Table_Storage_Account As String = "Table_Storage_Account"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "Bu_ID,Table_Storage_Inv,Table_Storage_Account"
    ''' <summary>
    ''' Holds the same list as cl_Field, so s_F and s_F_C return equal strings.
    ''' </summary>
    Public Const cl_Field_C As String = "Bu_ID,Table_Storage_Inv,Table_Storage_Account"
    ''' <summary>
    ''' The Sum and Dot lists are all empty, so their overrides below name no columns for this
    ''' table.
    ''' </summary>
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    ''' <summary>
    ''' Per-instance settings that stay Nothing until assigned through the Default_ properties.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' None of this class's constructors assign mTable. After construction Table therefore always
    ''' returns this initialiser value.
    ''' </summary>
    Dim mTable As String = "Account_Storage_Part_Definition"

    Private Shared ReadOnly mIDCol As String = c_Bu_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Account_Storage_Part_Definition; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"bu_id", "table_storage_inv", "table_storage_account"})

#Region "固定代码"
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return cl_Dot2
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return cl_Dot2_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return cl_Dot4
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return cl_Dot4_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return cl_Dot10
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return cl_Dot10_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return cl_Sum
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return cl_Sum_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field_C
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Account_Storage_Part_Definition.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' A Nothing string equals "" in VB, so a read made during a base constructor, before
            ' the initialiser has run, still gets the default name.
            If mTable = "" Then
                mTable = "Account_Storage_Part_Definition"
            End If
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property

    ''' <summary>
    ''' Returns the shared list itself, so a change through it affects every instance and
    ''' GetColName.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' The result is typed Object because no return type is declared. For example,
    ''' e_Table_Storage_Account (2) gives "table_storage_account"; any value outside 0 to 2 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Account_Storage_Part_Definition)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Declared Integer, while New(ID) takes a Long. The getter relies on an implicit conversion
    ''' from the Object that GetValue returns.
    ''' </summary>
    Public Property f_Bu_ID() As Integer
        Get
            Return MyBase.GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_Table_Storage_Inv() As String
        Get
            Return MyBase.GetValue(c_Table_Storage_Inv)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Table_Storage_Inv, Value)
            NewDirtyCol(c_Table_Storage_Inv)
        End Set
    End Property
    Public Property f_Table_Storage_Account() As String
        Get
            Return MyBase.GetValue(c_Table_Storage_Account)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Table_Storage_Account, Value)
            NewDirtyCol(c_Table_Storage_Account)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The ID is handed straight to the base constructor. Through IDCol it refers to the Bu_ID key
    ''' column.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

#Region "Shared"
    ''' <summary>Every unit's definition, keyed by Bu_ID.</summary>
    Public Shared Function LoadAll() As Dictionary(Of Integer, t_Account_Storage_Part_Definition)
        ' Reads the whole table and wraps each row with New(Dr). An empty table yields an empty
        ' dictionary.
        Dim RTV As New Dictionary(Of Integer, t_Account_Storage_Part_Definition)
        For Each dr As DataRow In DC.GetTable("Select * From Account_Storage_Part_Definition", True).Rows
            Dim D As New t_Account_Storage_Part_Definition(dr)
            ' Assigning through the indexer means a repeated Bu_ID replaces the earlier entry
            ' instead of throwing, as Add would. The last row read for a unit wins.
            RTV(D.f_Bu_ID) = D
        Next
        Return RTV
    End Function
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Account_Storage_Part_Definition
        ''' <summary>
        ''' These values must match the positions in mCols (0 to 2), since GetColName uses them as
        ''' list indexes.
        ''' </summary>
        e_Bu_ID = 0
        e_Table_Storage_Inv
        e_Table_Storage_Account
    End Enum
#End Region
End Class
