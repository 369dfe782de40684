Imports DataControl

''' <summary>Table: Item_Version (t_Item_Version)
''' A version of a material. Item.IV_ID names the current one.
''' </summary>
Public Class t_Item_Version
    Inherits BaseTable

    ''' <summary>
    ''' IV_EffectiveDate is in cl_Field and mCols but has no constant or property here.
    ''' </summary>
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_Item_Version As String = "Item_Version"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "IV_ID,Item_ID,Item_Version,IV_EffectiveDate"
    ''' <summary>
    ''' cl_Field_C holds exactly the same list as cl_Field, and s_F and s_F_C return them.
    ''' </summary>
    Public Const cl_Field_C As String = "IV_ID,Item_ID,Item_Version,IV_EffectiveDate"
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
    ''' These are per-instance stores behind the Default_ properties, and they stay Nothing until
    ''' set.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' The Table getter falls back to this name while the field is still empty during base
    ''' construction.
    ''' </summary>
    Dim mTable As String = "Item_Version"

    ''' <summary>
    ''' This is shared by every instance; the key is IV_ID, the ID that Item.IV_ID points to.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_IV_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"iv_id", "item_id", "item_version", "iv_effectivedate"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Item_Version.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The name is written back, so an instance goes through the fallback at most once.
            If mTable = "" Then
                mTable = "Item_Version"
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
    ''' This returns the shared list itself, so a change to it is seen by every instance.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

#End Region

#Region "字段映射"
    ''' <summary>
    ''' Each getter converts the value from GetValue implicitly to the type of the property.
    ''' </summary>
    Public Property f_IV_ID() As Integer
        Get
            Return MyBase.GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
        End Set
    End Property
    ''' <summary>
    ''' This is the owning material; objItem_ID loads its t_Item from this value when it is
    ''' positive.
    ''' </summary>
    Public Property f_Item_ID() As Integer
        Get
            Return MyBase.GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Integer)
            ' Setting a new ID does not clear _objItem_ID, so an item that was already loaded
            ' stays cached; assign objItem_ID too if it was read before.
            MyBase.SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    ''' <summary>
    ''' This is the version text of the material, read and stored as a String.
    ''' </summary>
    Public Property f_Item_Version() As String
        Get
            Return MyBase.GetValue(c_Item_Version)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Item_Version, Value)
            NewDirtyCol(c_Item_Version)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' This makes an empty record, with Op left to the base class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' This passes the row ID to the base constructor.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    ''' <summary>
    ''' The Op given here is what objItem_ID later reads as MyBase.Op to load the material.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "关联对象"
    ''' <summary>
    ''' Stays Nothing until objItem_ID is first read with a positive f_Item_ID, or until it is
    ''' assigned.
    ''' </summary>
    Private _objItem_ID As t_Item

    ''' <summary>
    ''' 对象:t_Item;外键:f_Item_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objItem_ID As t_Item
        Get
            ' A load happens only when nothing is cached and the ID is positive; with f_Item_ID 0
            ' the getter returns Nothing and tries again on the next read.
            If _objItem_ID Is Nothing AndAlso f_Item_ID > 0 Then
                ' MyBase.Op is passed so that the material is read through the same Op as this
                ' version record.
                _objItem_ID = New t_Item(MyBase.Op, f_Item_ID)
            End If
            Return _objItem_ID
        End Get
        Set(value As t_Item)
            ' This replaces the cache without changing f_Item_ID; assigning Nothing makes the next
            ' read load again from f_Item_ID.
            _objItem_ID = value
        End Set
    End Property
#End Region

End Class
