Imports DataControl

''' <summary>Table: Item (t_Item)
''' One material record. Item.IV_ID points at the current Item_Version; the same material under
''' another version is a row of Item_Version.
''' </summary>
Public Class t_Item
    Inherits BaseTable

    ''' <summary>
    ''' The c_ constants are the column names that the f_ properties pass to GetValue, SetValue and
    ''' NewDirtyCol. Each one also appears in cl_Field, cl_Field_C and, in lower case, in mCols, so
    ''' renaming a column means changing all four in step.
    ''' </summary>
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_Item As String = "Item"
    Public Const c_Item_Name As String = "Item_Name"
    Public Const c_Item_DrawNo As String = "Item_DrawNo"
    Public Const c_Item_Spec2 As String = "Item_Spec2"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_Item_Type_ID As String = "Item_Type_ID"
    Public Const c_Item_Unit As String = "Item_Unit"
    Public Const c_Item_Unit_Exchange As String = "Item_Unit_Exchange"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "Item_ID,Item,Item_Name,Item_English_Name,Item_DrawNo,Item_Specification,Item_Spec2,Item_Version,IV_ID,Item_Type_ID,Item_Color,Item_Material,Item_Unit,Item_Unit2,Item_Unit_Exchange,Item_Unit_Integer,Item_Make_Buy,Warehouse_ID,Item_Remark,Company_ID,Item_Product_ID,KisCode,Item_Net_Weight,Item_Package_Weight,Item_Package_Net_Weight,Item_Package_Unit,Quality_Guarantee_Days,Item_Alias,Class1,Class2,Class3,Paper,Drawer,Standard,Grades"
    ''' <summary>
    ''' cl_Field_C holds the same 35 names in the same order as cl_Field. s_F returns the first list
    ''' and s_F_C the second.
    ''' </summary>
    Public Const cl_Field_C As String = "Item_ID,Item,Item_Name,Item_English_Name,Item_DrawNo,Item_Specification,Item_Spec2,Item_Version,IV_ID,Item_Type_ID,Item_Color,Item_Material,Item_Unit,Item_Unit2,Item_Unit_Exchange,Item_Unit_Integer,Item_Make_Buy,Warehouse_ID,Item_Remark,Company_ID,Item_Product_ID,KisCode,Item_Net_Weight,Item_Package_Weight,Item_Package_Net_Weight,Item_Package_Unit,Quality_Guarantee_Days,Item_Alias,Class1,Class2,Class3,Paper,Drawer,Standard,Grades"
    ''' <summary>
    ''' These eight lists are empty, so no column of Item is listed for summing or for 2-, 4- or
    ''' 10-place formatting. The s_FSum and s_FDot properties return these empty strings unchanged.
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
    ''' These are per-instance backing fields for the two overridden properties below. A new
    ''' instance starts with Nothing in both, and only the property setters write them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Item"

    ''' <summary>
    ''' The key column is Item_ID, which is the same constant that f_Item_ID reads and writes. It is
    ''' shared, so every t_Item reports the same IDCol.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Item_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"item_id", "item", "item_name", "item_english_name", "item_drawno", "item_specification", "item_spec2", "item_version", "iv_id", "item_type_id", "item_color", "item_material", "item_unit", "item_unit2", "item_unit_exchange", "item_unit_integer", "item_make_buy", "warehouse_id", "item_remark", "company_id", "item_product_id", "kiscode", "item_net_weight", "item_package_weight", "item_package_net_weight", "item_package_unit", "quality_guarantee_days", "item_alias", "class1", "class2", "class3", "paper", "drawer", "standard", "grades"})

#Region "固定代码"
    ''' <summary>
    ''' Every s_F... property returns a constant, so the value is fixed for the class and the same
    ''' for every instance.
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

    ''' <summary>
    ''' The connection string is stored per instance, not shared, so setting it on one t_Item leaves
    ''' other instances unchanged.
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Item.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' When a base constructor reads Table, mTable is still Nothing, and a VB comparison of
            ' Nothing with "" is True. The name is therefore set to "Item" here and kept in the
            ' field from then on.
            If mTable = "" Then
                mTable = "Item"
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
    ''' The shared list itself is returned, not a copy. A caller that adds or removes entries
    ''' changes the column list for every t_Item.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

#End Region

#Region "字段映射"
    ''' <summary>
    ''' Each setter stores the value first and then passes the same column name to NewDirtyCol. The
    ''' getters convert GetValue's result to the property's declared type.
    ''' </summary>
    Public Property f_Item_ID() As Integer
        Get
            Return MyBase.GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    Public Property f_Item() As String
        Get
            Return MyBase.GetValue(c_Item)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Item, Value)
            NewDirtyCol(c_Item)
        End Set
    End Property
    Public Property f_Item_Name() As String
        Get
            Return MyBase.GetValue(c_Item_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Item_Name, Value)
            NewDirtyCol(c_Item_Name)
        End Set
    End Property
    Public Property f_Item_DrawNo() As String
        Get
            Return MyBase.GetValue(c_Item_DrawNo)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Item_DrawNo, Value)
            NewDirtyCol(c_Item_DrawNo)
        End Set
    End Property
    Public Property f_Item_Spec2() As String
        Get
            Return MyBase.GetValue(c_Item_Spec2)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Item_Spec2, Value)
            NewDirtyCol(c_Item_Spec2)
        End Set
    End Property
    ''' <summary>
    ''' Only nine of the 35 columns have a typed property. Columns such as Item_Version or
    ''' Company_ID appear in cl_Field and mCols but have neither a c_ constant nor an f_ accessor
    ''' here.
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
    Public Property f_Item_Type_ID() As Integer
        Get
            Return MyBase.GetValue(c_Item_Type_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Item_Type_ID, Value)
            NewDirtyCol(c_Item_Type_ID)
        End Set
    End Property
    Public Property f_Item_Unit() As String
        Get
            Return MyBase.GetValue(c_Item_Unit)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Item_Unit, Value)
            NewDirtyCol(c_Item_Unit)
        End Set
    End Property
    ''' <summary>
    ''' This property is typed Double, unlike the Integer ID properties and the String text
    ''' properties. Its value goes to SetValue as a Double.
    ''' </summary>
    Public Property f_Item_Unit_Exchange() As Double
        Get
            Return MyBase.GetValue(c_Item_Unit_Exchange)
        End Get
        Set(ByVal Value As Double)
            MyBase.SetValue(c_Item_Unit_Exchange, Value)
            NewDirtyCol(c_Item_Unit_Exchange)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' Each constructor only forwards its arguments to the BaseTable constructor of the same shape.
    ''' The ID forms take a Long, so an Integer key such as f_Item_ID widens implicitly.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    ''' <summary>
    ''' Both arguments are forwarded unchanged to the matching base constructor.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "需独立开发的表函数"
    ''' <summary>
    ''' Search condition over the Item table for the words of Filter (split on spaces): each word
    ''' must appear in the code, name, spec, drawing number or KIS code, or equal the Item_ID. With
    ''' Precise each word must equal one of them. The caller's query must name the table Item.
    ''' </summary>
    Public Shared Function SQL_Item_Filter(ByVal Filter As String, ByVal Precise As Boolean) As String
        ' The text columns and the ID columns are passed as separate comma-separated lists,
        ' because words are matched as text against the first list but only by equality against
        ' the second. For example, with Filter "M8 bolt" and Precise False, a row matches when
        ' "M8" occurs in, say, Item_Spec2 and "bolt" occurs in Item_Name.
        Const TextCols As String = "Item.Item,Item.Item_Name,Item.Item_Spec2,Item.Item_DrawNo,Item.KisCode"
        Const IDCols As String = "Item.Item_ID"
        ' Precise only chooses which builder is called, and both builders get identical column
        ' lists. With Precise True, the "M8 bolt" example matches only when each word equals a
        ' whole column value.
        If Precise Then
            Return DC.SQL_MakeUp_Multi_Filter_Precise(TextCols, IDCols, Filter)
        Else
            Return DC.SQL_MakeUp_Multi_Filter(TextCols, IDCols, Filter)
        End If
    End Function

    ''' <summary>
    ''' SQL_Item_Filter widened to the finished product of the item: the words are also matched
    ''' against the product's part number, names and abbreviation, and against the IDs of the
    ''' product and its version. The caller's query must join Item, PS_Version and Product under
    ''' those names.
    ''' </summary>
    Public Shared Function SQL_Item_Product_Filter(ByVal Filter As String, ByVal Precise As Boolean) As String
        ' The text list adds three Product columns to the five Item ones. The ID list adds the
        ' product and version keys, so a word "12" can match Item_ID 12, Product_ID 12 or PS_ID
        ' 12.
        Const TextCols As String = "Item.Item,Item.Item_Name,Item.Item_Spec2,Item.Item_DrawNo,Item.KisCode," &
                                   "Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb"
        ' PS_Version appears only in this ID list. The caller's query must still join PS_Version
        ' under that name even when only text words are expected.
        Const IDCols As String = "Item.Item_ID,Product.Product_ID,PS_Version.PS_ID"
        If Precise Then
            Return DC.SQL_MakeUp_Multi_Filter_Precise(TextCols, IDCols, Filter)
        Else
            Return DC.SQL_MakeUp_Multi_Filter(TextCols, IDCols, Filter)
        End If
    End Function
#End Region

End Class
