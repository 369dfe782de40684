Imports DataControl

''' <summary>Table: Item_Type (t_Item_Type)
''' A material type. Is_WuJin_Type marks hardware types (name plus field spec must be unique),
''' Is_Equip_Type equipment types; Item_Type_Description explains the type to the person entering a material.
''' </summary>
Public Class t_Item_Type
    Inherits BaseTable

    ''' <summary>
    ''' Only these three columns have constants and properties here; Item_Type_Name and
    ''' Is_Equip_Type appear only in the field lists and in mCols.
    ''' </summary>
    Public Const c_Item_Type_ID As String = "Item_Type_ID"
    Public Const c_Item_Type_Description As String = "Item_Type_Description"
    Public Const c_Is_WuJin_Type As String = "Is_WuJin_Type"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "Item_Type_ID,Item_Type_Name,Item_Type_Description,Is_Equip_Type,Is_WuJin_Type"
    ''' <summary>
    ''' cl_Field_C holds exactly the same list as cl_Field, and s_F and s_F_C return them.
    ''' </summary>
    Public Const cl_Field_C As String = "Item_Type_ID,Item_Type_Name,Item_Type_Description,Is_Equip_Type,Is_WuJin_Type"
    ''' <summary>
    ''' The sum and decimal-place lists are all empty, so their s_ properties return "".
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
    ''' These are plain per-instance stores behind the Default_ properties, and they stay Nothing
    ''' until set.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' The Table getter falls back to this same name if the field is still empty when it is read.
    ''' </summary>
    Dim mTable As String = "Item_Type"

    ''' <summary>
    ''' This is shared by every instance; IDCol returns Item_Type_ID as the key.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Item_Type_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"item_type_id", "item_type_name", "item_type_description", "is_equip_type", "is_wujin_type"})

#Region "固定代码"
    ''' <summary>
    ''' Each property in this region returns the constant of the same suffix.
    ''' </summary>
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Item_Type.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The name is written back, so an instance goes through the fallback at most once.
            If mTable = "" Then
                mTable = "Item_Type"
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
    ''' This class has no enum or GetColName, so the order of mCols matters only to code that reads
    ''' Cols; the list returned is shared, not a copy.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

#End Region

#Region "字段映射"
    ''' <summary>
    ''' This is text for the person entering a material; the getter converts GetValue implicitly to
    ''' String.
    ''' </summary>
    Public Property f_Item_Type_Description() As String
        Get
            ' Reads the Item_Type_Description column through the base class, converting what
            ' GetValue returns implicitly to String.
            Return MyBase.GetValue(c_Item_Type_Description)
        End Get
        Set(ByVal Value As String)
            ' The value is stored first and then the same column constant goes to NewDirtyCol.
            MyBase.SetValue(c_Item_Type_Description, Value)
            NewDirtyCol(c_Item_Type_Description)
        End Set
    End Property
    ''' <summary>
    ''' This is true for hardware types, whose name together with field spec must be unique.
    ''' </summary>
    Public Property f_Is_WuJin_Type() As Boolean
        Get
            ' Reads the Is_WuJin_Type column through the base class, with an implicit conversion
            ' of what GetValue returns to Boolean.
            Return MyBase.GetValue(c_Is_WuJin_Type)
        End Get
        Set(ByVal Value As Boolean)
            ' The flag is stored before NewDirtyCol is told about the column, and both calls name
            ' the same column.
            MyBase.SetValue(c_Is_WuJin_Type, Value)
            NewDirtyCol(c_Is_WuJin_Type)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' This is the only constructor, so every t_Item_Type is built from a row ID; there is no
    ''' parameterless, DataRow or Op overload.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
#End Region

End Class
