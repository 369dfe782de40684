Imports DataControl

''' <summary>
''' Holds one Product row together with its owning Program, its product-structure versions
''' (PS_Version) and a parts-list tree. The tree is built under a root Material from the per-version
''' table named in PS_Table. Every material loaded into the tree is also collected in the flat
''' mMaterials list, which GetMaterial searches.
''' </summary>
<Serializable()> Public Class Product
    Private mID As Long
    Private mName, mEnglishName, mPartNo, mRALDATEC_PartNo As String
    Private mProgram As Program
    Private mDescription, mVersion As String
    ''' <summary>
    ''' mCurrentVersion is the loaded version whose Version equals mVersion. mEditingVersion, when
    ''' set, replaces it as the version Prepare_BOM_For_Edit and LoadBom(BR) work on.
    ''' </summary>
    Private mCurrentVersion, mEditingVersion As PS_Version
    Private mStatus, mDrawNo As String
    Private mPackageID As Long
    Private mCustomerDrawNo As String
    ''' <summary>
    ''' An empty set means "not loaded yet": both LoadProduct_Versions overloads exit early when
    ''' this set already has entries.
    ''' </summary>
    Private mPS_Versions As PS_VersionSet
    Private mItemID As Long
    Private mBOM_Relations As BOM_RelationSet
    ''' <summary>
    ''' A flat list of the root material plus every child material added by the LoadBom overloads.
    ''' The same item can appear more than once because each parts-list line creates its own
    ''' Material.
    ''' </summary>
    Private mMaterials As MaterialSet
    ''' <summary>
    ''' The root of the parts-list tree. Top-level lines are attached to it by matching their PIV_ID
    ''' against its IV_ID.
    ''' </summary>
    Private mMaterial As Material
    Private mAssembly_Line_Design_ID As Long
    ''' <summary>
    ''' Stops LoadBom(V) and LoadBom(T, V) from loading the tree twice. UnloadBom and ReLoadBom
    ''' clear it.
    ''' </summary>
    Private mBomLoaded As Boolean
    Private mAssemblyLineDesign As AssemblyLineDesign
    Private mMPT_ID As Long
    Private mUse_Exist_Product As Boolean
    Private mPID As Integer
    Private mPhrase_ID As ProgramPhrase
    Private mDesigner As Integer
    Private mEditor As Integer
    Private mAbb As String
    Private mPaperStoragePosition As String
    Private mCarCode As String
    Private mCertificate_Product_Name As String
    Private mCertificate_Product_Name_Remark As String
    Private mCF_PName As String
    Private mSTP_ID As Integer
    Private mFirst_class As String
    Private mSecondary_class As String
    Private mRemark As String
    Private mShare As Boolean
    Private mAudit As Boolean
    ''' <summary>
    ''' The PS_ID of the product's current version row. The constructors use it to look up the IV_ID
    ''' for the root material.
    ''' </summary>
    Private mCurrent_PS As Long
    Property Certificate_Product_Name As String
        Get
            Return mCertificate_Product_Name
        End Get
        Set(ByVal value As String)
            mCertificate_Product_Name = value
        End Set
    End Property
    Property Certificate_Product_Name_Remark As String
        Get
            Return mCertificate_Product_Name_Remark
        End Get
        Set(ByVal value As String)
            mCertificate_Product_Name_Remark = value
        End Set
    End Property
    Property CF_PName As String
        Get
            Return mCF_PName
        End Get
        Set(ByVal value As String)
            mCF_PName = value
        End Set
    End Property
    Property STP_ID As Integer
        Get
            Return mSTP_ID
        End Get
        Set(ByVal value As Integer)
            mSTP_ID = value
        End Set
    End Property
    Property First_class As String
        Get
            Return mFirst_class
        End Get
        Set(ByVal value As String)
            mFirst_class = value
        End Set
    End Property
    Property Secondary_class As String
        Get
            Return mSecondary_class
        End Get
        Set(ByVal value As String)
            mSecondary_class = value
        End Set
    End Property
    Property RALDATEC_PartNo As String
        Get
            Return mRALDATEC_PartNo
        End Get
        Set(ByVal value As String)
            mRALDATEC_PartNo = value
        End Set
    End Property
    Property Paper_Storage_Position As String
        Get
            Return mPaperStoragePosition
        End Get
        Set(ByVal value As String)
            mPaperStoragePosition = value
        End Set
    End Property
    Property Abb As String
        Get
            Return mAbb
        End Get
        Set(ByVal value As String)
            mAbb = value
        End Set
    End Property
    Property Editor As Integer
        Get
            Return mEditor
        End Get
        Set(ByVal value As Integer)
            mEditor = value
        End Set
    End Property
    Property Designer As Integer
        Get
            Return mDesigner
        End Get
        Set(ByVal value As Integer)
            mDesigner = value
        End Set
    End Property
    Property Phrase_ID As ProgramPhrase
        Get
            Return mPhrase_ID
        End Get
        Set(ByVal value As ProgramPhrase)
            mPhrase_ID = value
        End Set
    End Property
    Property Use_Exist_Product As Boolean
        Get
            Return mUse_Exist_Product
        End Get
        Set(ByVal value As Boolean)
            mUse_Exist_Product = value
        End Set
    End Property
    Property MPT_ID As Long
        Get
            Return mMPT_ID
        End Get
        Set(ByVal value As Long)
            mMPT_ID = value
        End Set
    End Property
    Property PID As Integer
        Get
            Return mPID
        End Get
        Set(ByVal value As Integer)
            mPID = value
        End Set
    End Property
    Property PackageID As Long
        Get
            Return mPackageID
        End Get
        Set(ByVal value As Long)
            mPackageID = value
        End Set
    End Property
    Property ID As Long
        Get
            Return mID
        End Get
        Set(value As Long)
            mID = value
        End Set
    End Property
    Property Assembly_Line_Design_ID As Long
        Get
            Return mAssembly_Line_Design_ID
        End Get
        Set(ByVal value As Long)
            mAssembly_Line_Design_ID = value
        End Set
    End Property
    Property Name As String
        Get
            Return mName
        End Get
        Set(value As String)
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
    Property PartNo As String
        Get
            Return mPartNo
        End Get
        Set(Value As String)
            mPartNo = Value
        End Set
    End Property
    Property Program As Program
        Get
            Return mProgram
        End Get
        Set(ByVal value As Program)
            mProgram = value
        End Set
    End Property

    Property Description As String
        Get
            Return mDescription
        End Get
        Set(Value As String)
            mDescription = Value
        End Set
    End Property

    Property CurrentVersion As PS_Version
        Get
            ' Clearing the set first makes the Count guard in LoadProduct_Versions let the load
            ' run. If no loaded row matches mVersion, this stays Nothing and every later read
            ' queries again.
            If mCurrentVersion Is Nothing Then
                mPS_Versions = New PS_VersionSet
                LoadProduct_Versions()
            End If
            Return mCurrentVersion
        End Get
        Set(value As PS_Version)
            mCurrentVersion = value
        End Set
    End Property
    Property EditingVersion As PS_Version
        Get
            If mEditingVersion Is Nothing Then
                ' Falls back to the field, not the CurrentVersion property, so reading this never
                ' loads versions. It returns Nothing when neither version is set.
                Return mCurrentVersion
            Else
                Return mEditingVersion
            End If

        End Get
        Set(value As PS_Version)
            mEditingVersion = value
        End Set
    End Property

    Property Status As String
        Get
            Return mStatus
        End Get
        Set(Value As String)
            mStatus = Value
        End Set
    End Property

    Property DrawNo As String
        Get
            Return mDrawNo
        End Get
        Set(Value As String)
            mDrawNo = Value
        End Set
    End Property

    Property CustomerDrawNo As String
        Get
            Return mCustomerDrawNo
        End Get
        Set(Value As String)
            mCustomerDrawNo = Value
        End Set
    End Property
    Property PS_Versions As PS_VersionSet
        Get
            ' Loads on first read. LoadProduct_Versions reads this property again, finds the new
            ' empty set and fills it.
            If mPS_Versions Is Nothing Then
                mPS_Versions = New PS_VersionSet
                LoadProduct_Versions()
            End If
            Return mPS_Versions
        End Get
        Set(Value As PS_VersionSet)
            mPS_Versions = Value
        End Set
    End Property
    Property ItemID As Long
        Get
            Return mItemID
        End Get
        Set(Value As Long)
            mItemID = Value
        End Set
    End Property
    ReadOnly Property ShowName As String
        Get
            ' For example, Name "Bracket", PartNo "P-100" and Version "A" give "Bracket P-100 A".
            ' ToString returns the same text.
            Return Name + " " + mPartNo + " " + mVersion
        End Get
    End Property
    Property Materials As MaterialSet
        Get
            Return mMaterials
        End Get
        Set(Value As MaterialSet)
            mMaterials = Value
        End Set
    End Property
    Property Material As Material
        Get
            ' Builds the root material lazily, and only for a product with an item. With no
            ' current version it is built from the item id. Otherwise it is built from the current
            ' version's IV_ID, so reading CurrentVersion here may trigger a version load.
            If mMaterial Is Nothing AndAlso mItemID <> 0 Then
                If CurrentVersion Is Nothing Then
                    mMaterial = New Material(mItemID, ERP_RALDATEC.RALDATEC)
                Else
                    mMaterial = New Material(CurrentVersion.IV_ID)
                End If
                ' Keeps the root in the flat list so GetMaterial can find it.
                mMaterials.Add(mMaterial)
            End If
            Return mMaterial
        End Get
        Set(value As Material)
            mMaterial = value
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
    Property AssemblyLineDesign As AssemblyLineDesign
        Get
            Return mAssemblyLineDesign
        End Get
        Set(ByVal value As AssemblyLineDesign)
            mAssemblyLineDesign = value
        End Set
    End Property
    Property Version As String
        Get
            Return mVersion
        End Get
        Set(ByVal value As String)
            mVersion = value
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
    Property Share As Boolean
        Get
            Return mShare
        End Get
        Set(ByVal value As Boolean)
            mShare = value
        End Set
    End Property
    Property Audit As Boolean
        Get
            Return mAudit
        End Get
        Set(ByVal value As Boolean)
            mAudit = value
        End Set
    End Property
    Property Current_PS As Long
        Get
            Return mCurrent_PS
        End Get
        Set(ByVal value As Long)
            mCurrent_PS = value
        End Set
    End Property
    Property CarCode As String
        Get
            Return mCarCode
        End Get
        Set(ByVal value As String)
            mCarCode = value
        End Set
    End Property
    ''' <summary>
    ''' Creates empty sets so later Add calls never meet Nothing. The other constructors chain here
    ''' first.
    ''' </summary>
    Public Sub New()
        mBomLoaded = False
        mPS_Versions = New PS_VersionSet
        mMaterials = New MaterialSet
    End Sub
    ''' <summary>
    ''' Loads by id without a transaction. The root material is not built here; the Material getter
    ''' builds it on first read.
    ''' </summary>
    Public Sub New(ByVal Product_ID As Long)
        Me.New()
        Dim dr As DataRow
        dr = DC.GetRow("Select * From Product Where Product_ID=" & Product_ID)
        mProgram = New Program(dr.Item("Program_ID"))
        FillMeByDr(dr)
    End Sub
    ''' <summary>
    ''' Copies the Product columns into fields. Nullable columns go through DC.Isnull with defaults
    ''' of 0, "", False or ProgramPhrase.意向阶段. Product_partno, Product_Version, Use_Exist_Product
    ''' and Current_PS are read without a default. Program and Assembly_Line_Design_ID are not set
    ''' here.
    ''' </summary>
    Private Sub FillMeByDr(dr As DataRow)
        mID = dr.Item("Product_ID")
        mName = DC.NotNull(dr.Item("Product_Chinese_Name"))
        mEnglishName = DC.NotNull(dr.Item("Product_English_Name"))
        mPartNo = dr.Item("Product_partno")
        mDescription = DC.NotNull(dr.Item("Product_Description"))
        mCustomerDrawNo = DC.NotNull(dr.Item("Product_Customer_Drawno"))
        mDrawNo = DC.NotNull(dr.Item("Product_DrawNo"))
        mStatus = DC.NotNull(dr.Item("Product_status"))
        mVersion = dr.Item("Product_Version")
        mItemID = CLng(DC.Isnull(dr.Item("Item_ID"), 0))
        mMPT_ID = CLng(DC.Isnull(dr.Item("MPT_ID"), 0))
        mPackageID = CLng(DC.Isnull(dr.Item("Package_ID"), 0))
        mUse_Exist_Product = dr.Item("Use_Exist_Product")
        mPID = CInt(DC.Isnull(dr.Item("PID"), 0))
        mPhrase_ID = CInt(DC.Isnull(dr.Item("Phrase_ID"), ProgramPhrase.意向阶段))
        mDesigner = CInt(DC.Isnull(dr.Item("Designer"), 0))
        mEditor = CInt(DC.Isnull(dr.Item("editor"), 0))
        mAbb = DC.Isnull(dr.Item("Abb"), "")
        mRemark = DC.Isnull(dr.Item("Product_Remark"), "")
        mShare = DC.Isnull(dr.Item("Share"), False)
        mAudit = DC.Isnull(dr.Item("Audit"), False)
        mCurrent_PS = dr.Item("Current_PS")
        mPaperStoragePosition = DC.Isnull(dr.Item("Paper_Storage_Position"), "")
        mRALDATEC_PartNo = DC.Isnull(dr.Item("RALDATEC_PartNo"), "")
        mCarCode = DC.Isnull(dr.Item("Car_Code"), "")
        mCF_PName = DC.Isnull(dr.Item("CF_PName"), "")
        mCertificate_Product_Name = DC.Isnull(dr.Item("Certificate_Product_Name"), "")
        mCertificate_Product_Name_Remark = DC.Isnull(dr.Item("Certificate_Product_Name_Remark"), "")
        mSTP_ID = CInt(DC.Isnull(dr.Item("STP_ID"), 0))
    End Sub

    ''' <summary>
    ''' Loads everything inside the caller's transaction T. The program comes from
    ''' ERP_RALDATEC.RALDATEC.GetProgram rather than a new Program.
    ''' </summary>
    Public Sub New(ByVal T As SqlClient.SqlTransaction, ByVal Product_ID As Long)
        Me.New()
        Dim dr As DataRow
        dr = DC.GetRow("Select * From Product Where Product_ID=" & Product_ID, T)
        mProgram = ERP_RALDATEC.RALDATEC.GetProgram(dr.Item("Program_ID"))
        FillMeByDr(dr)
        ' Finds the item version of the current PS row, so the root material matches the version
        ' the product points at.
        Dim IV_ID As Integer = DC.GetRow("Select * From PS_Version Where PS_ID=" & Current_PS, T).Item("IV_ID")
        If mItemID > 0 Then
            mMaterial = New Material(T, IV_ID)
            mMaterials.Add(mMaterial)
        End If
        ' The set is replaced before loading so the Count guard in LoadProduct_Versions(T) does
        ' not skip the load.
        mPS_Versions = New PS_VersionSet
        LoadProduct_Versions(T)
    End Sub
    ''' <summary>
    ''' Builds from a row the caller already read. If the Current_PS row is missing, IV_ID stays 0
    ''' and the root material is built with 0. Versions are not loaded here; they load lazily.
    ''' </summary>
    Public Sub New(ByVal Dr As DataRow, ByVal Prm As Program)
        Me.New()
        mProgram = Prm
        FillMeByDr(Dr)
        Dim drp As DataRow = DC.GetRow("Select * From PS_Version Where PS_ID=" & mCurrent_PS)
        Dim IV_ID As Integer
        If drp IsNot Nothing Then IV_ID = drp.Item("IV_ID")
        If mItemID > 0 Then
            mMaterial = New Material(IV_ID)
            mMaterials.Add(mMaterial)
        End If
    End Sub

    ''' <summary>
    ''' A bulk-loading form: the item, PS_Version and Item_Version data come from preloaded tables,
    ''' so no query runs per product. The Select result is indexed at (0), so dtPS must contain the
    ''' Current_PS row. Program.Customer must be set on Prm.
    ''' </summary>
    Public Sub New(ByVal Dr As DataRow, dtItem As DataTable, dtPS As DataTable, dtIV As DataTable, Prm As Program)
        Me.New()
        mProgram = Prm
        FillMeByDr(Dr)
        Dim IV_ID As Integer = dtPS.Select("PS_ID=" & Current_PS)(0).Item("IV_ID")
        If mItemID > 0 Then
            mMaterial = New Material(mItemID, dtItem, IV_ID, dtIV, Me.Program.Customer.Company)
            mMaterials.Add(mMaterial)
        End If
    End Sub

    ''' <summary>
    ''' Makes each PS_Version row an object that points back to this product. The row whose Version
    ''' equals mVersion becomes mCurrentVersion; if several match, the last one wins. A second call
    ''' does nothing while the set has entries; use ReLoadProduct_Versions to force a reload.
    ''' </summary>
    Public Sub LoadProduct_Versions()
        Dim dt As DataTable
        If PS_Versions.Count > 0 Then Exit Sub
        dt = DC.GetTable("Select * from PS_Version Where Product_ID=" & mID, True)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim Ver As New PS_Version(dt.Rows(i))
            If Ver.Version = mVersion Then
                mCurrentVersion = Ver
            End If
            Ver.Product = Me
            mPS_Versions.Add(Ver)
        Next
    End Sub
    Public Sub ReLoadProduct_Versions()
        ' Assigning an empty set lets the guard pass. mCurrentVersion is not cleared, so it keeps
        ' its old object when no row matches mVersion.
        PS_Versions = New PS_VersionSet
        LoadProduct_Versions()
    End Sub

    ''' <summary>
    ''' Same as the other overload, but reads through transaction T with DC.T_GetTable.
    ''' </summary>
    Public Sub LoadProduct_Versions(ByVal T As SqlClient.SqlTransaction)
        Dim dt As DataTable
        If PS_Versions.Count > 0 Then Exit Sub
        dt = DC.T_GetTable(T, "Select * from PS_Version Where Product_ID=" & mID)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim Ver As New PS_Version(dt.Rows(i))
            If Ver.Version = mVersion Then
                mCurrentVersion = Ver
            End If
            Ver.Product = Me
            mPS_Versions.Add(Ver)
        Next
    End Sub
    ''' <summary>
    ''' Creates a version in memory only and adds it to mPS_Versions; nothing is written until
    ''' UpdateVersion inserts it. Reading CurrentVersion here may load the versions first.
    ''' </summary>
    Public Function NewPS_Version(ByVal Version As String) As PS_Version
        Dim PS As New PS_Version
        PS.Product = Me
        PS.Version = Version
        If CurrentVersion Is Nothing Then
            ' For example, product 42 with version "B" gives "PS_42_B". If that table exists, a
            ' random suffix is added: CInt rounds NextDouble*10 to 0 through 10, so 0.37 gives
            ' "PS_42_B_4".
            PS.PS_Table = "PS_" & mID & "_" & Version
            If DC.Check_Table_Exist(PS.PS_Table) Then
                PS.PS_Table &= "_" & CInt(New System.Random().NextDouble * 10)
            End If
        Else
            If CurrentVersion.PS_Table <> "" Then
                PS.PS_Table = "PS_" & mID & "_" & Version
                If DC.Check_Table_Exist(PS.PS_Table) Then
                    PS.PS_Table &= "_" & CInt(New System.Random().NextDouble * 10)
                End If
            Else
                ' When the current version has no parts-list table, the new version gets none
                ' either.
                PS.PS_Table = ""
            End If
        End If
        mPS_Versions.Add(PS)
        Return PS
    End Function
    Public Sub ReLoadCurrentVersion()
        ' PS_VersionSet is indexed from 1 here. The first version whose Version equals mVersion
        ' becomes current; with no match, CurrentVersion is left unchanged.
        For i As Integer = 1 To PS_Versions.Count
            If mVersion = PS_Versions(i).Version Then
                CurrentVersion = PS_Versions(i)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the current version's name and the editable product columns in one transaction on
    ''' DC's shared connection. Product_Version is written from mCurrentVersion.Version, so the
    ''' product row and its version row stay equal. On any exception, including a product with no
    ''' current version, it rolls back, shows the message and returns False. The connection is
    ''' closed in Finally either way.
    ''' </summary>
    Public Function Update() As Boolean
        Dim B As Boolean = True
        DC.Connection.Open()
        Dim T As SqlClient.SqlTransaction = DC.Connection.BeginTransaction()
        Try
            DC.ExecuteNonQuery(T, "Update PS_Version Set PS_Version='" & DC.Y(CurrentVersion.Version) & "' Where PS_ID=" & CurrentVersion.ID)
            DC.Update(T, "Product", "Product_Chinese_Name,Product_English_Name,Product_PartNo,Product_Description,Product_DrawNo,Product_Customer_DrawNo,Product_Version,Share", New Object() {mName, mEnglishName, mPartNo, mDescription, mDrawNo, mCustomerDrawNo, mCurrentVersion.Version, mShare}, "Product_ID", mID)
            T.Commit()
        Catch ex As Exception
            T.Rollback()
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            B = False
        Finally
            DC.Connection.Close()
        End Try

        Return B
    End Function

    Public Sub UpdateMPT_ID()
        ' Writes only the value already set through MPT_ID, outside any transaction.
        DC.ExecuteNonQuery("Update Product Set MPT_ID=" & mMPT_ID & " Where Product_ID=" & mID)
    End Sub

    Public Sub UpdateAssembly_Line_Design_ID()
        ' Writes only the value already set through Assembly_Line_Design_ID, outside any
        ' transaction.
        DC.ExecuteNonQuery("Update Product Set Assembly_Line_Design_ID=" & mAssembly_Line_Design_ID & " Where Product_ID= " & mID)
    End Sub

    Public Sub CreatBOM(ByVal V As PS_Version)
        ' ParentRowID holds the ID of the parent line, with 0 for top-level lines; PIV_ID and
        ' CIV_ID hold the parent's and the child's item version. Unlike CreatePS_Table, this runs
        ' outside a transaction and creates no triggers.
        DC.ExecuteNonQuery("Create Table [" & V.PS_Table & "] (ID int IDENTITY(1,1) Primary Key, ParentRowID int, PIV_ID int, CIV_ID int, Quantity real,OrderID smallint,Remark Text, Unit nvarchar(10), Unit2 nvarchar(10),UnitExchange float,Qty2 real)")
    End Sub

    ''' <summary>
    ''' Creates a new product version in order: a new item version row, an Item row pointing at it,
    ''' the PS_Version row, then the version's parts-list table with its three triggers and the
    ''' copied lines, then the product's version name. All database steps share one transaction. The
    ''' new PS object is added to mPS_Versions and Version is changed before the transaction starts,
    ''' and the rollback does not undo these in-memory changes. Returns True only after the commit.
    ''' </summary>
    Public Function UpdateVersion(ByVal NV As String, ByVal EffectiveDate As Date, ByVal Des As String, Optional ByVal NIV As String = "") As Boolean
        Dim B As Boolean = False
        Dim PS As PS_Version
        PS = NewPS_Version(NV)
        Version = NV
        PS.EffectiveDate = EffectiveDate
        PS.Description = Des
        DC.Connection.Open()
        Dim T As SqlClient.SqlTransaction = DC.Connection.BeginTransaction()
        Try
            ' For example, with ItemID 7 and NIV "C", a new Item_Version row (7, "C") is inserted.
            ' Its generated IV_ID becomes the new version's IV_ID and the Item row's current
            ' IV_ID.
            Dim IV_ID As Long = DC.Insert(T, "Item_Version", "Item_ID,Item_Version", New Object() {ItemID, NIV}, "IV_ID")
            PS.IV_ID = IV_ID
            DC.Update(T, "Item", "IV_ID,Item_Version", New Object() {IV_ID, NIV}, " Where Item_ID = " & ItemID)

            ' The new PS_ID is needed before the triggers are created, because it is written into
            ' their text.
            Dim PS_ID As Long = DC.Insert(T, "PS_Version", "Product_ID,PS_Version,IV_ID,PS_Table,PS_EffectiveDate,Version_Description", New Object() {ID, NV, IV_ID, PS.PS_Table, PS.EffectiveDate, PS.Description}, "PS_ID")
            PS.ID = PS_ID
            ' NewPS_Version leaves the table name empty when the current version has no parts-list
            ' table; the new version then has none either.
            If PS.PS_Table <> "" Then
                DC.T_ExecuteNonQuery(T, "Create Table [" & PS.PS_Table & "] (ID int IDENTITY(1,1) Primary Key, ParentRowID int, PIV_ID int, CIV_ID int, Quantity real, OrderID int,Remark ntext NULL, Unit nvarchar(10), Unit2 nvarchar(10),UnitExchange float,Qty2 real)")
                ' The resource scripts hold #TableName and #PS_ID placeholders, which are replaced
                ' before each script runs.
                Dim SqlCode As String = My.Resources.Resources.TR_PS_Insert
                SqlCode = SqlCode.Replace("#TableName", PS.PS_Table)
                SqlCode = SqlCode.Replace("#PS_ID", PS_ID)
                DC.T_ExecuteNonQuery(T, SqlCode)

                SqlCode = My.Resources.Resources.TR_PS_Update
                SqlCode = SqlCode.Replace("#TableName", PS.PS_Table)
                SqlCode = SqlCode.Replace("#PS_ID", PS_ID)
                DC.T_ExecuteNonQuery(T, SqlCode)

                SqlCode = My.Resources.Resources.TR_PS_Delete
                SqlCode = SqlCode.Replace("#TableName", PS.PS_Table)
                SqlCode = SqlCode.Replace("#PS_ID", PS_ID)
                DC.T_ExecuteNonQuery(T, SqlCode)

                ' The lines are copied from the current version; a product without one starts empty.
                If mCurrentVersion IsNot Nothing Then
                    ' CurrentVersion still refers to the old version here, because it is
                    ' reassigned only after the copy. Identity insert keeps the old IDs, so every
                    ' ParentRowID still points at the right parent line.
                    SqlCode = "Set Identity_Insert [" & PS.PS_Table & "] On" & vbCrLf
                    SqlCode &= "Insert Into [" & PS.PS_Table & "] (ID,ParentRowID,PIV_ID,CIV_ID,Quantity,OrderID,Remark,Unit,Unit2,UnitExchange,Qty2)" & _
                                " Select ID,ParentRowID,PIV_ID,CIV_ID,Quantity,OrderID,Remark,Unit,Unit2,UnitExchange,Qty2 From [" & CurrentVersion.PS_Table & "]" & vbCrLf
                    ' Top-level lines must carry the new root item version, because LoadBom
                    ' attaches lines to the root by PIV_ID. For example, after the copy a line
                    ' with ParentRowID 0 and PIV_ID 50 gets PIV_ID set to the new IV_ID.
                    SqlCode &= "Set Identity_Insert [" & PS.PS_Table & "] Off " & vbCrLf & _
                               "Update [" & PS.PS_Table & "] Set PIV_ID=" & IV_ID & " Where ParentRowID=0 "
                    DC.T_ExecuteNonQuery(T, SqlCode)
                End If
            End If


            ' Written after the version row exists, so Product_Version names a version that is
            ' already stored.
            DC.T_ExecuteNonQuery(T, "Update Product Set Product_Version='" & DC.Y(NV) & "' Where Product_ID=" & mID)
            CurrentVersion = PS

            ' Replaces the root material with one for the new item version, read inside the same
            ' transaction.
            Material = New Material(T, IV_ID)
            T.Commit()
            B = True
        Catch ex As Exception
            T.Rollback()
            MsgBox(ex.ToString)
            Stop
            B = False
        Finally
            DC.Connection.Close()
        End Try
        Return B
    End Function

    ''' <summary>
    ''' Creates a version's parts-list table inside T. It then runs TR_PS_Drop with the table name,
    ''' then the insert, update and delete trigger scripts. V.ID must already hold the version's
    ''' PS_ID, since it is written into the triggers. This table uses smallint for OrderID and Text
    ''' for Remark, whereas UpdateVersion creates int and ntext.
    ''' </summary>
    Public Sub CreatePS_Table(ByVal T As SqlClient.SqlTransaction, ByVal V As PS_Version)
        DC.T_ExecuteNonQuery(T, "Create Table [" & V.PS_Table & "] (ID int IDENTITY(1,1) Primary Key, ParentRowID int, PIV_ID int, CIV_ID int, Quantity real,OrderID smallint,Remark Text, Unit nvarchar(10), Unit2 nvarchar(10),UnitExchange float,Qty2 real)")
        DC.T_ExecuteNonQuery(T, My.Resources.TR_PS_Drop.Replace("#TableName", V.PS_Table))
        For Each TR As String In New String() {My.Resources.TR_PS_Insert, My.Resources.TR_PS_Update, My.Resources.TR_PS_Delete}
            DC.T_ExecuteNonQuery(T, TR.Replace("#TableName", V.PS_Table).Replace("#PS_ID", V.ID))
        Next
    End Sub

    Public Sub UpdateItemID()
        ' Reading Material may build the root material lazily before its ID is written.
        DC.ExecuteNonQuery("Update Product Set Item_ID=" & Material.ID & " Where Product_ID=" & ID)
    End Sub
    Public Sub LoadBom(ByVal V As PS_Version)
        ' Loads only once, and only for a version whose table name is set and whose table exists.
        ' Otherwise nothing happens and mBomLoaded is left as it was.
        If Not mBomLoaded AndAlso V IsNot Nothing AndAlso V.PS_Table <> "" AndAlso DC.Check_Table_Exist(V.PS_Table) Then
            Dim dtVersion As DataTable

            ' Each line is joined to its child's item version, exposed as Item_Version, and to the
            ' item's current version, exposed as Latest_Version. The inner joins leave out lines
            ' whose CIV_ID has no Item_Version row. Ordering by OrderID fixes the order in which
            ' siblings are added.
            dtVersion = DC.GetTable("Select Item_Version.Item_Version As Item_Version,Item.Item_Version As Latest_Version,* From [" & V.PS_Table & "]" & _
                            " Inner Join Item_Version On [" & V.PS_Table & "].CIV_ID=Item_Version.IV_ID" & _
                            " Inner Join Item On Item.Item_ID=Item_Version.Item_ID" & _
                            " Order by [" & V.PS_Table & _
                        "].OrderID", False)
            ' Starts the recursion at the root material with parent row 0, the value top-level
            ' lines carry.
            LoadBom(Material, 0, dtVersion)
            mBomLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Drops the loaded tree and leaves only the root in Materials. mMaterial is used directly, so
    ''' the root material must already exist.
    ''' </summary>
    Public Sub UnloadBom()
        mBomLoaded = False
        mMaterial.BOM_Relations = New BOM_RelationSet
        Materials = New MaterialSet
        Materials.Add(Material)
    End Sub

    ''' <summary>
    ''' Loads the tree inside T without checking that the table exists, and reads the table without
    ''' the item joins. Each child material is read through T by its CIV_ID.
    ''' </summary>
    Public Sub LoadBom(ByVal T As SqlClient.SqlTransaction, ByVal V As PS_Version)
        Dim dtVersion As DataTable
        If Not mBomLoaded Then
            dtVersion = DC.T_GetTable(T, "Select * From [" & V.PS_Table & "] Order by OrderID")
            LoadBom(T, Material, 0, dtVersion)
            mBomLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Loads the subtree below one relation's child from the editing version's table, using the
    ''' relation's ID as the parent row. It ignores mBomLoaded. Any exception, such as a missing
    ''' table, is swallowed and leaves the child without children.
    ''' </summary>
    Public Sub LoadBom(ByVal BR As BOM_Relation)
        Try
            Dim dt As DataTable = DC.GetTable("Select * From [" & EditingVersion.PS_Table & "] Order by OrderID", True)
            LoadBom(BR.Child, BR.ID, dt)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub LoadBom(ByVal PM As Material, ByVal PR As Long, ByVal dtVersion As DataTable)
        Dim M As Material
        Dim R As BOM_Relation
        For i As Integer = 0 To dtVersion.Rows.Count - 1
            If dtVersion.Rows(i).Item("ParentRowID") = PR And dtVersion.Rows(i).Item("PIV_ID") = PM.IV_ID Then
                ' Builds the child from the joined row, so its item data comes from the query in
                ' LoadBom(V).
                M = New Material(dtVersion.Rows(i))

                mMaterials.Add(M)
                ' Qty2 defaults to 0 when null. Units are not passed in this overload.
                R = New BOM_Relation(Me, dtVersion.Rows(i).Item("ID"), dtVersion.Rows(i).Item("ParentRowID"), PM, M, dtVersion.Rows(i).Item("Quantity"), DC.NotNull(dtVersion.Rows(i).Item("Remark")), dtVersion.Rows(i).Item("OrderID"), DC.Isnull(dtVersion.Rows(i).Item("Qty2"), 0))
                PM.BOM_Relations.Add(R)
                ' Recurses with this line's ID as the parent row, so the whole subtree is built
                ' depth-first.
                LoadBom(M, dtVersion.Rows(i).Item("ID"), dtVersion)

            End If
        Next

    End Sub
    Private Sub LoadBom(ByVal T As SqlClient.SqlTransaction, ByVal PM As Material, ByVal PR As Long, ByVal dtVersion As DataTable)
        For i As Integer = 0 To dtVersion.Rows.Count - 1
            Dim r As DataRow = dtVersion.Rows(i)
            ' Uses the same parent-matching rule as the other recursive overload.
            If r.Item("ParentRowID") = PR And r.Item("PIV_ID") = PM.IV_ID Then
                Dim M As New Material(T, r.Item("CIV_ID"))

                mMaterials.Add(M)
                ' Unlike the other overload, this one passes Unit, Unit2, UnitExchange and Qty2
                ' straight from the row, with no null defaults.
                Dim R1 As New BOM_Relation(Me, r.Item("ID"), r.Item("ParentRowID"), PM, M, _
                                           r.Item("Quantity"), DC.NotNull(r.Item("Remark")), _
                                           r.Item("OrderID"), r.Item("Unit"), r.Item("Unit2"), _
                                           r.Item("UnitExchange"), r.Item("Qty2"))
                PM.BOM_Relations.Add(R1)
                LoadBom(T, M, dtVersion.Rows(i).Item("ID"), dtVersion)

            End If
        Next

    End Sub
    ''' <summary>
    ''' Clears the flag, the root's relations and the flat list, keeping only the root, so
    ''' LoadBom(V) rebuilds from scratch. Reading Material may build the root lazily first.
    ''' </summary>
    Public Sub ReLoadBom(ByVal V As PS_Version)
        mBomLoaded = False
        Material.BOM_Relations = New BOM_RelationSet
        mMaterials = New MaterialSet
        mMaterials.Add(Material)
        LoadBom(V)
    End Sub

    ''' <summary>
    ''' Order matters here. Versions are loaded so Item_ByPS can find the chosen PS_ID. The root
    ''' material is replaced with the one for that version's IV_ID, so the top-level lines' PIV_ID
    ''' match it. The current version is re-picked, and then the tree of the editing version is
    ''' rebuilt.
    ''' </summary>
    Public Sub Prepare_BOM_For_Edit(ByVal PSV As t_Ps_Version)
        LoadProduct_Versions()

        EditingVersion = PS_Versions.Item_ByPS(PSV.f_PS_ID)

        ' Setting Material does not add it to the flat list; ReLoadBom below resets mMaterials and
        ' adds it.
        Material = New Material(PSV.f_IV_ID)

        ReLoadCurrentVersion()
        ReLoadBom(EditingVersion)
    End Sub

    Public Sub Prepare_BOM_For_Edit(ByVal PS_ID As Integer)
        ' Reads the version record for PS_ID and delegates to the overload above.
        Dim PSV As New t_Ps_Version(PS_ID)
        Prepare_BOM_For_Edit(PSV)
    End Sub

    Public Function GetMaterial(ByVal Item As String) As Material
        ' A linear search of the 1-based list that returns the first material whose Item matches,
        ' or Nothing. Duplicates from repeated parts-list lines are never reached.
        For i As Integer = 1 To mMaterials.Count
            If mMaterials(i).Item = Item Then
                Return mMaterials(i)
            End If
        Next
        Return Nothing
    End Function

    Public Function GetMaterial(ByVal IVID As Long) As Material
        ' Same search by item version; the first match wins, or Nothing when none matches.
        For i As Integer = 1 To mMaterials.Count
            If mMaterials(i).IV_ID = IVID Then
                Return mMaterials(i)
            End If
        Next
        Return Nothing
    End Function

    Public Sub LoadAssemblyLineDesign()
        ' FillMeByDr does not read mAssembly_Line_Design_ID, so it is 0 unless set through
        ' Assembly_Line_Design_ID first.
        mAssemblyLineDesign = New AssemblyLineDesign(mAssembly_Line_Design_ID)
    End Sub

    Public Overrides Function ToString() As String
        Return ShowName
    End Function

    Public Sub Show()
        MsgBox("Sorry,还没开发")
    End Sub

    Public Function dt_Get_PS() As DataTable
        ' Returns one row per version of this product, joined to its item version, with display
        ' column aliases. Versions whose IV_ID has no Item_Version row are left out by the inner
        ' join.
        Return DC.GetTable("Select PS_Version.Product_ID, PS_ID As PS_ID, PS_Version 版本,Item_Version.Item_ID,Item_Version.IV_ID,Item_Version.Item_Version As 物料版本,PS_EffectiveDate As 生效日期,PS_Table As [Bom表名], Version_Description As 描述," & _
                        "  Active As 在产, Dirty As 需更新BOM " & _
                        "  From PS_Version  Inner Join Item_Version On Item_Version.IV_ID=PS_Version.IV_ID " & _
                        " Where Product_ID=" & ID, True)
    End Function

    ''' <summary>
    ''' Maps a PS_ID to the Item_ID of the product that owns that version.
    ''' </summary>
    Public Shared Function Convert_PS_2_Item(ByVal PS_ID As Integer) As Integer
        Dim drPS As DataRow
        drPS = DC.GetRow("Select Item_ID From Product inner join ps_version on product.Product_ID=ps_version.product_ID where ps_version.ps_id=" & PS_ID)
        Return drPS.Item("Item_ID")
    End Function

    Public Shared Function Good_Get_Pro(ByVal Item_ID As Integer) As Single
        Dim dr As DataRow
        ' Returns the result of the database function dbo.Get_Item_Good_Pro for the item,
        ' converted to Single.
        dr = DC.GetRow("select dbo.Get_Item_Good_Pro(" & Item_ID & ") As Good")
        Return dr.Item("Good")
    End Function
    ''' <summary>
    ''' Re-reads the product row and rebuilds the versions, current version and parts-list tree.
    ''' Unlike FillMeByDr, it leaves Current_PS, Paper_Storage_Position, RALDATEC_PartNo, CarCode,
    ''' CF_PName, the certificate names and STP_ID unchanged. If the row is gone, nothing changes.
    ''' </summary>
    Public Sub Refresh()
        Dim dr As DataRow
        dr = DC.GetRow("Select * From Product Where Product_ID=" & mID)
        If dr IsNot Nothing Then
            mProgram = ERP_RALDATEC.RALDATEC.GetProgram(dr.Item("Program_ID"))
            mName = DC.NotNull(dr.Item("Product_Chinese_Name"))
            mEnglishName = DC.NotNull(dr.Item("Product_English_Name"))
            mPartNo = dr.Item("Product_partno")
            mDescription = DC.NotNull(dr.Item("Product_Description"))
            mCustomerDrawNo = DC.NotNull(dr.Item("Product_Customer_Drawno"))
            mDrawNo = DC.NotNull(dr.Item("Product_DrawNo"))
            mStatus = DC.NotNull(dr.Item("Product_status"))
            mVersion = dr.Item("Product_Version")
            mItemID = CLng(DC.Isnull(dr.Item("Item_ID"), 0))
            mMPT_ID = CLng(DC.Isnull(dr.Item("MPT_ID"), 0))
            mPackageID = CLng(DC.Isnull(dr.Item("Package_ID"), 0))
            mUse_Exist_Product = dr.Item("Use_Exist_Product")
            mPID = CInt(DC.Isnull(dr.Item("PID"), 0))
            mPhrase_ID = CInt(DC.Isnull(dr.Item("Phrase_ID"), ProgramPhrase.意向阶段))
            mDesigner = CInt(DC.Isnull(dr.Item("Designer"), 0))
            mEditor = CInt(DC.Isnull(dr.Item("editor"), 0))
            mAbb = DC.Isnull(dr.Item("Abb"), "")
            mRemark = DC.Isnull(dr.Item("Product_Remark"), "")
            mShare = DC.Isnull(dr.Item("Share"), False)
            mAudit = DC.Isnull(dr.Item("Audit"), False)
            ' The root's item version is found by the version name in Product_Version rather than
            ' by Current_PS.
            Dim IV_ID As Integer = DC.GetRow("Select * From PS_Version Where Product_ID=" & mID & " And PS_Version='" & DC.Y(mVersion) & "'").Item("IV_ID")
            If mItemID > 0 Then
                ' Removes the entry mMaterials.ItemByID returns for the refreshed ItemID before
                ' adding the new root.
                mMaterials.Remove(mMaterials.ItemByID(ItemID))
                mMaterial = New Material(IV_ID)
                mMaterials.Add(mMaterial)
            End If
            ReLoadProduct_Versions()
            ReLoadCurrentVersion()
            ' ReLoadBom then empties mMaterials again and rebuilds it from the new root.
            ReLoadBom(CurrentVersion)
        End If
    End Sub
End Class
