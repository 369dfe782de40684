Imports DataControl

''' <summary>Table: PS_Version (t_Ps_Version)
''' A structure version of a product. PS_Table names its parts-list table PS_&lt;Product_ID&gt;_&lt;Version&gt;;
''' IV_ID is the material version the product is made as in this version.
''' </summary>
Public Class t_Ps_Version
    Inherits BaseTable

    ''' <summary>
    ''' The f_ properties use these column names. PS_Table, PS_EffectiveDate, Version_Description,
    ''' Active and Dirty have no typed accessor here.
    ''' </summary>
    Public Const c_PS_ID As String = "PS_ID"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_PS_Version As String = "PS_Version"
    Public Const c_IV_ID As String = "IV_ID"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "PS_ID,Product_ID,PS_Version,IV_ID,PS_Table,PS_EffectiveDate,Version_Description,Active,Dirty"
    ''' <summary>
    ''' Identical to cl_Field and returned by s_F_C. Keep it, cl_Field and mCols in the same
    ''' nine-column order.
    ''' </summary>
    Public Const cl_Field_C As String = "PS_ID,Product_ID,PS_Version,IV_ID,PS_Table,PS_EffectiveDate,Version_Description,Active,Dirty"
    ''' <summary>
    ''' Each is passed out unchanged by the s_ override of the same name, and each _C value by the
    ''' _C override.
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
    ''' Per-instance storage for the Default_ properties, Nothing until a setter runs.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' Set only after MyBase.New returns, so the Table getter sees Nothing if the base constructor
    ''' asks for the table name.
    ''' </summary>
    Dim mTable As String = "PS_Version"

    ''' <summary>
    ''' Shared key column name returned by IDCol.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_PS_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"ps_id", "product_id", "ps_version", "iv_id", "ps_table", "ps_effectivedate", "version_description", "active", "dirty"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to PS_Version.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Nothing compares equal to "" in VB, so the unset field also falls back, and the
            ' result is written back for later calls.
            If mTable = "" Then
                mTable = "PS_Version"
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

#End Region

#Region "字段映射"
    Public Property f_PS_ID() As Integer
        Get
            Return MyBase.GetValue(c_PS_ID)
        End Get
        Set(ByVal Value As Integer)
            ' Each setter pairs SetValue with NewDirtyCol on the same column name, in that order.
            MyBase.SetValue(c_PS_ID, Value)
            NewDirtyCol(c_PS_ID)
        End Set
    End Property
    Public Property f_Product_ID() As Integer
        Get
            Return MyBase.GetValue(c_Product_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Product_ID, Value)
            NewDirtyCol(c_Product_ID)
        End Set
    End Property
    ''' <summary>
    ''' The version is a string, and Show_Name appends it as it stands, e.g. "A2".
    ''' </summary>
    Public Property f_PS_Version() As String
        Get
            Return MyBase.GetValue(c_PS_Version)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_PS_Version, Value)
            NewDirtyCol(c_PS_Version)
        End Set
    End Property
    Public Property f_IV_ID() As Integer
        Get
            Return MyBase.GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "关联对象"
    ''' <summary>
    ''' Cache for Product. It is filled on the first call that sees a positive f_Product_ID and is
    ''' not cleared if the key later changes.
    ''' </summary>
    Private _objProduct_ID As t_Product

    ''' <summary>
    ''' 对象:t_Product;外键:f_Product_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public ReadOnly Property Product As t_Product
        Get
            ' A key of 0 or less returns Nothing, and the check runs again on the next call.
            If _objProduct_ID Is Nothing AndAlso f_Product_ID > 0 Then
                _objProduct_ID = New t_Product(MyBase.Op, f_Product_ID)
            End If
            Return _objProduct_ID
        End Get
    End Property

    ''' <summary>
    ''' The product's short name (通称), or its Chinese name when it has none, without the version.
    ''' </summary>
    Public Function Show_Name_WithOut_Ver() As String
        ' Product is read several times below. The first read may load the record; later reads
        ' return the cached object. With no product the result is "".
        If Product Is Nothing Then Return ""
        ' The short name is chosen only when its trimmed text is non-empty, so an all-blank Abb
        ' falls through to the Chinese name. The chosen Abb itself is returned untrimmed.
        If DC.NotNull(Product.f_Abb).Trim <> "" Then
            Return Product.f_Abb
        Else
            Return DC.NotNull(Product.f_Product_Chinese_Name)
        End If
    End Function

    ''' <summary>
    ''' Show_Name_WithOut_Ver followed by the version, e.g. "Bracket A2".
    ''' </summary>
    Public Function Show_Name() As String
        ' Trim drops the joining space when one side is empty. Abb "Bracket" with version "A2"
        ' gives "Bracket A2", while no product and version "A2" gives "A2".
        Return (Show_Name_WithOut_Ver() & " " & f_PS_Version).Trim
    End Function

    ''' <summary>
    ''' The customer part number with the product's Chinese name.
    ''' </summary>
    Public Function Show_PartNo_Name() As String
        ' Unlike t_Product.ShowName, the result is trimmed. Part number "P-100" with name
        ' "Bracket" gives "P-100 Bracket".
        If Product Is Nothing Then Return ""
        Return (DC.NotNull(Product.f_Product_PartNo) & " " & DC.NotNull(Product.f_Product_Chinese_Name)).Trim
    End Function
#End Region

End Class
