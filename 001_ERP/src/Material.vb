Imports DataControl

''' <summary>
''' A material: a row of Item together with one of its versions (Item_Version). IV_ID and Version
''' are that version; a material loaded by its Item_ID takes the item's current version
''' (Item.IV_ID). BOM_Relations holds the lines under it while a product's BOM is loaded.
''' </summary>
<Serializable()> Public Class Material
    Private mID As Long
    Private mIV_ID As Integer
    Private mVersion As String = ""
    Private mItem As String = ""
    Private mName As String = ""
    Private mEnglishName As String = ""
    Private mDrawNo As String = ""
    Private mSpecification As String = ""
    Private mSpec2 As String = ""
    Private mType As Integer
    Private mColor As String = ""
    Private mMaterial As String = ""
    Private mUnit As String = ""
    Private mUnit2 As String = ""
    Private mUnitExchange As Double = 1
    Private mUnitInteger As Boolean
    Private mMB As String = "M"
    Private mWarehouse_ID As Integer
    Private mWareHouse As WareHouse
    Private mRemark As String = ""
    Private mCompany_ID As Integer
    Private mCompany As Company
    Private mProduct_ID As Integer
    Private mOwnerProduct As Product
    Private mKisCode As String = ""
    Private mNetWeight As Single
    Private mPackage_Weight As Single
    Private mPackage_Net_Weight As Single
    Private mPackage_Unit As Single
    Private mQualityGuaranteeDays As Integer
    Private mAlias As String = ""
    Private mClass1 As String = ""
    Private mClass2 As String = ""
    Private mClass3 As String = ""
    Private mPaper As String = ""
    Private mDrawer As Integer
    Private mStandard As String = ""
    Private mGrades As String = ""
    Private mBOM_Relations As New BOM_RelationSet

    Private Const SQL_By_IV As String = "Select Item.*, Item_Version.IV_ID As Ver_IV_ID, Item_Version.Item_Version As Ver_Version" &
                                        " From Item_Version Inner Join Item On Item.Item_ID=Item_Version.Item_ID" &
                                        " Where Item_Version.IV_ID=@p0"

#Region "构造函数"
    ''' <summary>
    ''' An empty material to be filled in (frmMaterial.ToMaterial) and saved by Company.Product_New.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The material version IV_ID. An unknown IV_ID leaves an empty material with that IV_ID.
    ''' </summary>
    Public Sub New(ByVal IV_ID As Long)
        Me.New(CType(Nothing, SqlClient.SqlTransaction), IV_ID)
    End Sub

    ''' <summary>
    ''' The material version IV_ID, read inside the caller's transaction T (Nothing: on its own
    ''' connection).
    ''' </summary>
    Public Sub New(ByVal T As SqlClient.SqlTransaction, ByVal IV_ID As Long)
        mIV_ID = IV_ID
        Dim dr As DataRow = ERP_Sql.PRow(T, SQL_By_IV, IV_ID)
        If dr Is Nothing Then Exit Sub
        FillItem(dr)
        mVersion = DC.NotNull(dr.Item("Ver_Version"))
    End Sub

    ''' <summary>
    ''' The item Item_ID in its current version (Item.IV_ID); Com is the company its warehouse is
    ''' looked up in. An unknown Item_ID leaves an empty material with that ID.
    ''' </summary>
    Public Sub New(ByVal Item_ID As Long, ByVal Com As Company)
        mID = Item_ID
        mCompany = Com
        Dim dr As DataRow = ERP_Sql.PRow("Select Item.*, Item_Version.IV_ID As Ver_IV_ID, Item_Version.Item_Version As Ver_Version" &
                                         " From Item Left Join Item_Version On Item_Version.IV_ID=Item.IV_ID" &
                                         " Where Item.Item_ID=@p0", Item_ID)
        If dr Is Nothing Then Exit Sub
        FillItem(dr)
        mIV_ID = CInt(DC.Isnull(dr.Item("Ver_IV_ID"), 0))
        mVersion = DC.NotNull(dr.Item("Ver_Version"))
    End Sub

    ''' <summary>
    ''' From tables loaded beforehand: the row Item_ID of dtItem (Item rows) and the row IV_ID of
    ''' dtIV (Item_Version rows). A row missing from either table leaves those fields empty.
    ''' </summary>
    Public Sub New(ByVal Item_ID As Long, ByVal dtItem As DataTable, ByVal IV_ID As Integer, ByVal dtIV As DataTable, ByVal Com As Company)
        mID = Item_ID
        mIV_ID = IV_ID
        mCompany = Com
        Dim drI() As DataRow = dtItem.Select("Item_ID=" & Item_ID)
        If drI.Length > 0 Then FillItem(drI(0))
        Dim drV() As DataRow = dtIV.Select("IV_ID=" & IV_ID)
        If drV.Length > 0 Then mVersion = DC.NotNull(drV(0).Item("Item_Version"))
    End Sub

    ''' <summary>
    ''' From a row of a product's BOM query (Product.LoadBom): the PS table row joined with its child
    ''' Item_Version and Item, whose first column Item_Version is the child's version.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        FillItem(dr)
        mIV_ID = CInt(DC.Isnull(dr.Item("CIV_ID"), 0))
        mVersion = DC.NotNull(dr.Item("Item_Version"))
    End Sub

    ''' <summary>
    ''' Copies the Item columns of dr. Columns the row does not carry keep their defaults.
    ''' </summary>
    Private Sub FillItem(ByVal dr As DataRow)
        mID = CLng(ColValue(dr, "Item_ID", 0))
        mItem = DC.NotNull(ColValue(dr, "Item", ""))
        mName = DC.NotNull(ColValue(dr, "Item_Name", ""))
        mEnglishName = DC.NotNull(ColValue(dr, "Item_English_Name", ""))
        mDrawNo = DC.NotNull(ColValue(dr, "Item_DrawNo", ""))
        mSpecification = DC.NotNull(ColValue(dr, "Item_Specification", ""))
        mSpec2 = DC.NotNull(ColValue(dr, "Item_Spec2", ""))
        mType = CInt(ColValue(dr, "Item_Type_ID", 0))
        mColor = DC.NotNull(ColValue(dr, "Item_Color", ""))
        mMaterial = DC.NotNull(ColValue(dr, "Item_Material", ""))
        mUnit = DC.NotNull(ColValue(dr, "Item_Unit", ""))
        mUnit2 = DC.NotNull(ColValue(dr, "Item_Unit2", ""))
        mUnitExchange = CDbl(ColValue(dr, "Item_Unit_Exchange", 1))
        mUnitInteger = CBool(ColValue(dr, "Item_Unit_Integer", False))
        mMB = DC.NotNull(ColValue(dr, "Item_Make_Buy", "M"))
        mWarehouse_ID = CInt(ColValue(dr, "Warehouse_ID", 0))
        mRemark = DC.NotNull(ColValue(dr, "Item_Remark", ""))
        mCompany_ID = CInt(ColValue(dr, "Company_ID", 0))
        mProduct_ID = CInt(ColValue(dr, "Item_Product_ID", 0))
        mKisCode = DC.NotNull(ColValue(dr, "KisCode", ""))
        mNetWeight = CSng(ColValue(dr, "Item_Net_Weight", 0))
        mPackage_Weight = CSng(ColValue(dr, "Item_Package_Weight", 0))
        mPackage_Net_Weight = CSng(ColValue(dr, "Item_Package_Net_Weight", 0))
        mPackage_Unit = CSng(ColValue(dr, "Item_Package_Unit", 0))
        mQualityGuaranteeDays = CInt(ColValue(dr, "Quality_Guarantee_Days", 0))
        mAlias = DC.NotNull(ColValue(dr, "Item_Alias", ""))
        mClass1 = DC.NotNull(ColValue(dr, "Class1", ""))
        mClass2 = DC.NotNull(ColValue(dr, "Class2", ""))
        mClass3 = DC.NotNull(ColValue(dr, "Class3", ""))
        mPaper = DC.NotNull(ColValue(dr, "Paper", ""))
        mDrawer = CInt(ColValue(dr, "Drawer", 0))
        mStandard = DC.NotNull(ColValue(dr, "Standard", ""))
        mGrades = DC.NotNull(ColValue(dr, "Grades", ""))
    End Sub

    Private Shared Function ColValue(ByVal dr As DataRow, ByVal Col As String, ByVal DefaultValue As Object) As Object
        If Not dr.Table.Columns.Contains(Col) Then Return DefaultValue
        Return DC.Isnull(dr.Item(Col), DefaultValue)
    End Function
#End Region

#Region "共享函数"
    ''' <summary>
    ''' True when some item already has the code Item.
    ''' </summary>
    Public Shared Function CheckExisted(ByVal Item As String) As Boolean
        Return ERP_Sql.PTable("Select Item_ID From Item Where Item=@p0", Item).Rows.Count > 0
    End Function

    ''' <summary>
    ''' The description of material type Type (Item_Type.Item_Type_Description), shown as the type
    ''' box's tooltip; "" for an unknown type.
    ''' </summary>
    Public Shared Function Get_Type_Description(ByVal Type As Short) As String
        Dim T As New t_Item_Type(Type)
        Return DC.NotNull(T.f_Item_Type_Description)
    End Function

    ''' <summary>
    ''' The auditor's acceptance of audit request IA_ID for item Item_ID: the auditor's row IAH_ID
    ''' of Item_Info_Audit_HR is marked accepted now, and the request itself is closed once none of
    ''' its auditor rows is left unaccepted.
    ''' </summary>
    Public Shared Sub Audit_Accept(ByVal Item_ID As Int64, ByVal IA_ID As Long, ByVal IAH_ID As Long)
        ERP_Sql.PExec("Update Item_Info_Audit_HR Set Accepted=1, Accept_Time=GetDate() Where IAH_ID=@p2 And IA_ID=@p1;" &
                      " Update Item_Info_Audit Set Audit_Done=1, Done_Time=GetDate() Where IA_ID=@p1 And Item_ID=@p0" &
                      " And Not Exists (Select IAH_ID From Item_Info_Audit_HR Where IA_ID=@p1 And Isnull(Accepted,0)=0)",
                      Item_ID, IA_ID, IAH_ID)
    End Sub
#End Region

#Region "实例函数"
    ''' <summary>
    ''' True when an item other than this one already has the code Item.
    ''' </summary>
    Public Function CheckRepeat(ByVal Item As String) As Boolean
        Return ERP_Sql.PTable("Select Item_ID From Item Where Item=@p0 And Item_ID<>@p1", Item, mID).Rows.Count > 0
    End Function

    ''' <summary>
    ''' Code, name and spec with the version, e.g. "10-0012 Bracket 2mm (A2)".
    ''' </summary>
    Public ReadOnly Property ShowItemName2 As String
        Get
            Dim S As String = (mItem & " " & mName & " " & mSpec2).Trim
            If mVersion <> "" Then S &= " (" & mVersion & ")"
            Return S
        End Get
    End Property

    ''' <summary>
    ''' The product this item is the material of (Item.Item_Product_ID), or Nothing when it has none
    ''' or the product no longer exists.
    ''' </summary>
    Public ReadOnly Property OwnerProduct As Product
        Get
            If mOwnerProduct Is Nothing AndAlso mProduct_ID > 0 Then
                Dim tP As New t_Product()
                If tP.IDExistAndFill(mProduct_ID) Then mOwnerProduct = New Product(CLng(mProduct_ID))
            End If
            Return mOwnerProduct
        End Get
    End Property

    ''' <summary>The short name (通称) of OwnerProduct; "" without one.</summary>
    Public ReadOnly Property OwnerProduct_Abb As String
        Get
            If OwnerProduct Is Nothing Then Return ""
            Return DC.NotNull(OwnerProduct.Abb)
        End Get
    End Property

    ''' <summary>
    ''' The warehouse the item is kept in (Item.Warehouse_ID), looked up in the material's company,
    ''' or in ERP_RALDATEC.RALDATEC when none was given.
    ''' </summary>
    Property WareHouse As WareHouse
        Get
            If mWareHouse Is Nothing AndAlso mWarehouse_ID > 0 Then
                Dim Com As Company = If(mCompany, ERP_RALDATEC.RALDATEC)
                If Com IsNot Nothing Then mWareHouse = Com.GetWarehouse(mWarehouse_ID)
            End If
            Return mWareHouse
        End Get
        Set(ByVal value As WareHouse)
            mWareHouse = value
            If value IsNot Nothing Then mWarehouse_ID = value.ID
        End Set
    End Property
#End Region

#Region "属性"
    ''' <summary>Item_ID.</summary>
    Property ID As Long
        Get
            Return mID
        End Get
        Set(ByVal value As Long)
            mID = value
        End Set
    End Property
    Property IV_ID As Integer
        Get
            Return mIV_ID
        End Get
        Set(ByVal value As Integer)
            mIV_ID = value
        End Set
    End Property
    ''' <summary>The version name of IV_ID (Item_Version.Item_Version).</summary>
    Property Version As String
        Get
            Return mVersion
        End Get
        Set(ByVal value As String)
            mVersion = value
        End Set
    End Property
    ''' <summary>The material code (Item.Item).</summary>
    Property Item As String
        Get
            Return mItem
        End Get
        Set(ByVal value As String)
            mItem = value
        End Set
    End Property
    Property Name As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property
    Property EnglishName As String
        Get
            Return mEnglishName
        End Get
        Set(ByVal value As String)
            mEnglishName = value
        End Set
    End Property
    Property DrawNo As String
        Get
            Return mDrawNo
        End Get
        Set(ByVal value As String)
            mDrawNo = value
        End Set
    End Property
    Property Specification As String
        Get
            Return mSpecification
        End Get
        Set(ByVal value As String)
            mSpecification = value
        End Set
    End Property
    Property Spec2 As String
        Get
            Return mSpec2
        End Get
        Set(ByVal value As String)
            mSpec2 = value
        End Set
    End Property
    ''' <summary>Item_Type_ID.</summary>
    Property Type As Integer
        Get
            Return mType
        End Get
        Set(ByVal value As Integer)
            mType = value
        End Set
    End Property
    Property Color As String
        Get
            Return mColor
        End Get
        Set(ByVal value As String)
            mColor = value
        End Set
    End Property
    ''' <summary>The substance the item is made of (Item.Item_Material).</summary>
    Property Material As String
        Get
            Return mMaterial
        End Get
        Set(ByVal value As String)
            mMaterial = value
        End Set
    End Property
    Property Unit As String
        Get
            Return mUnit
        End Get
        Set(ByVal value As String)
            mUnit = value
        End Set
    End Property
    Property Unit2 As String
        Get
            Return mUnit2
        End Get
        Set(ByVal value As String)
            mUnit2 = value
        End Set
    End Property
    ''' <summary>Unit2 per Unit.</summary>
    Property UnitExchange As Double
        Get
            Return mUnitExchange
        End Get
        Set(ByVal value As Double)
            mUnitExchange = value
        End Set
    End Property
    ''' <summary>Whether quantities in Unit are whole numbers.</summary>
    Property UnitInteger As Boolean
        Get
            Return mUnitInteger
        End Get
        Set(ByVal value As Boolean)
            mUnitInteger = value
        End Set
    End Property
    ''' <summary>"M" for made, "B" for bought (Item.Item_Make_Buy).</summary>
    Property MB As String
        Get
            Return mMB
        End Get
        Set(ByVal value As String)
            mMB = value
        End Set
    End Property
    Property Remark As String
        Get
            Return mRemark
        End Get
        Set(ByVal value As String)
            mRemark = value
        End Set
    End Property
    Property Company_ID As Integer
        Get
            Return mCompany_ID
        End Get
        Set(ByVal value As Integer)
            mCompany_ID = value
        End Set
    End Property
    ''' <summary>The product the item is the material of (Item.Item_Product_ID), 0 for none.</summary>
    Property Product_ID As Integer
        Get
            Return mProduct_ID
        End Get
        Set(ByVal value As Integer)
            If value <> mProduct_ID Then mOwnerProduct = Nothing
            mProduct_ID = value
        End Set
    End Property
    Property KisCode As String
        Get
            Return mKisCode
        End Get
        Set(ByVal value As String)
            mKisCode = value
        End Set
    End Property
    Property NetWeight As Single
        Get
            Return mNetWeight
        End Get
        Set(ByVal value As Single)
            mNetWeight = value
        End Set
    End Property
    Property Package_Weight As Single
        Get
            Return mPackage_Weight
        End Get
        Set(ByVal value As Single)
            mPackage_Weight = value
        End Set
    End Property
    Property Package_Net_Weight As Single
        Get
            Return mPackage_Net_Weight
        End Get
        Set(ByVal value As Single)
            mPackage_Net_Weight = value
        End Set
    End Property
    ''' <summary>Items per package.</summary>
    Property Package_Unit As Single
        Get
            Return mPackage_Unit
        End Get
        Set(ByVal value As Single)
            mPackage_Unit = value
        End Set
    End Property
    Property QualityGuaranteeDays As Integer
        Get
            Return mQualityGuaranteeDays
        End Get
        Set(ByVal value As Integer)
            mQualityGuaranteeDays = value
        End Set
    End Property
    Property Alias_ As String
        Get
            Return mAlias
        End Get
        Set(ByVal value As String)
            mAlias = value
        End Set
    End Property
    Property Class1 As String
        Get
            Return mClass1
        End Get
        Set(ByVal value As String)
            mClass1 = value
        End Set
    End Property
    Property Class2 As String
        Get
            Return mClass2
        End Get
        Set(ByVal value As String)
            mClass2 = value
        End Set
    End Property
    Property Class3 As String
        Get
            Return mClass3
        End Get
        Set(ByVal value As String)
            mClass3 = value
        End Set
    End Property
    Property Paper As String
        Get
            Return mPaper
        End Get
        Set(ByVal value As String)
            mPaper = value
        End Set
    End Property
    ''' <summary>HR_ID of the person who drew the item, 0 for none.</summary>
    Property Drawer As Integer
        Get
            Return mDrawer
        End Get
        Set(ByVal value As Integer)
            mDrawer = value
        End Set
    End Property
    Property Standard As String
        Get
            Return mStandard
        End Get
        Set(ByVal value As String)
            mStandard = value
        End Set
    End Property
    Property Grades As String
        Get
            Return mGrades
        End Get
        Set(ByVal value As String)
            mGrades = value
        End Set
    End Property
    Property BOM_Relations As BOM_RelationSet
        Get
            Return mBOM_Relations
        End Get
        Set(ByVal value As BOM_RelationSet)
            mBOM_Relations = value
        End Set
    End Property
#End Region
End Class
