Imports System.IO
Imports DataControl
Imports RALDATEC_Communication
''' <summary>
''' Company holds one company's identity fields and a set of child collections that mostly load on
''' first read, when their backing field is Nothing; Customers and Suppliers also reload whenever
''' their set is empty. Instance lookups search this company first and then the other companies of a
''' group. Shared members handle sign-in, login audit rows and permission checks, all of which read
''' or set the shared theRole.
''' </summary>
<Serializable()> _
Public Class Company
    ''' <summary>
    ''' Company_ID of the loaded row. Most company-scoped queries below concatenate it, so a
    ''' constructor must have set it before any lazy loader or lookup runs.
    ''' </summary>
    Private mID As Integer
    Private mChineseName As String
    Private mEnglishName As String
    Private mAddress As String
    Private mTelephone As String
    Private mFax As String
    Private mPostNo As String
    ''' <summary>
    ''' Both constructors create this set empty. Load and the Customers getter then add into it, so
    ''' neither may run on an instance whose constructors were skipped.
    ''' </summary>
    Private mCustomers As CustomerSet
    Private mWareHouses As WareHouseSet
    Private mWcs As Wcs
    ''' <summary>
    ''' Both constructors create this set empty, and Load_Suppliers appends into it rather than
    ''' replacing it.
    ''' </summary>
    Private mSuppliers As SupplierSet
    Private mFacility As Facility
    Private mBOFDLoaded As Boolean = False
    ''' <summary>
    ''' Created by both constructors and filled only by LoadFacilityDefinition. That method appends
    ''' the whole Facility_Definition table on each call and never clears the set first.
    ''' </summary>
    Private mFacilityDefinitions As FacilityDefinitionSet
    Private mDepartments As Departments
    Private mOrgs As Orgs
    ''' <summary>
    ''' Read from the Company row. When a column is null, the constructors put a built-in default
    ''' into the host, port and password fields, while FileDB goes through DC.NotNull.
    ''' </summary>
    Private mFileDB As String, mFileHostIP As String, mFileHostPort As String, mFileHostPW As String
    Private mBrief As String
    Private mGroup As Group
    Private mTitles As Titles
    Private _dataRow As DataRow
    Private _tDepartment As DataTable
    Private mBus As Bus
    Private mAc_Books As Ac_Books
    ''' <summary>
    ''' Filled from the PV_Table column, or an empty string when the column is null.
    ''' </summary>
    Private mPV As String
    Private mSV As String

    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property
    Public Property ChineseName() As String
        Get
            Return mChineseName
        End Get
        Set(ByVal Value As String)
            mChineseName = Value
        End Set
    End Property
    Public Property EnglishName() As String
        Get
            Return mEnglishName
        End Get
        Set(ByVal Value As String)
            mEnglishName = Value
        End Set
    End Property
    Public Property Address() As String
        Get
            Return mAddress
        End Get
        Set(ByVal Value As String)
            mAddress = Value
        End Set
    End Property
    Public Property Telephone() As String
        Get
            Return mTelephone
        End Get
        Set(ByVal Value As String)
            mTelephone = Value
        End Set
    End Property
    Public Property Fax() As String
        Get
            Return mFax
        End Get
        Set(ByVal Value As String)
            mFax = Value
        End Set
    End Property
    Public Property PostNo() As String
        Get
            Return mPostNo
        End Get
        Set(ByVal Value As String)
            mPostNo = Value
        End Set
    End Property
    Public Property Customers() As CustomerSet
        Get
            ' The query runs again whenever the set is Nothing or empty. A company with no
            ' matching customers therefore queries the database on every read.
            If mCustomers Is Nothing OrElse mCustomers.Count = 0 Then
                ' Takes every customer linked through Bu_Customer to any Bu row. The query has no
                ' Company_ID filter, so customers of other companies' business units are included.
                Dim dt As DataTable = DC.GetTable("Select * From Customer Where Customer_ID In (Select Distinct Customer_ID From Bu_Customer Inner Join Bu On Bu_Customer.Bu_ID=Bu.Bu_ID)", True)
                ' Assigning through the property setter replaces mCustomers, and the loop then
                ' adds each row into that new set with Me as its company.
                Customers = New CustomerSet
                For i As Integer = 0 To dt.Rows.Count - 1
                    mCustomers.Add(New Customer(dt.Rows(i), Me))
                Next
            End If
            Return mCustomers
        End Get
        Set(ByVal Value As CustomerSet)
            mCustomers = Value
        End Set
    End Property
    Public Property WareHouses() As WareHouseSet
        Get
            ' New() already fills mWareHouses, so this lazy load matters only for instances built
            ' from a DataRow or after the field has been set to Nothing.
            If mWareHouses Is Nothing Then
                Call Load_Warehouse()
            End If
            Return mWareHouses
        End Get
        Set(ByVal Value As WareHouseSet)
            mWareHouses = Value
        End Set
    End Property
    Public Property Wcs() As Wcs
        Get
            ' Loads the P_WC rows of this company on first read. Every GetWc call reads this
            ' property, so the first call triggers the load.
            If mWcs Is Nothing Then
                Call Load_Wc()
            End If
            Return mWcs
        End Get
        Set(ByVal value As Wcs)
            mWcs = value
        End Set
    End Property
    Public Property Suppliers() As SupplierSet
        Get
            ' Like Customers, this reloads while the set is empty. Load_Suppliers adds into the
            ' existing mSuppliers, so the set must not be Nothing here; both constructors ensure
            ' that.
            If mSuppliers Is Nothing OrElse mSuppliers.Count = 0 Then
                Call Load_Suppliers()
            End If
            Return mSuppliers
        End Get
        Set(ByVal Value As SupplierSet)
            mSuppliers = Value
        End Set
    End Property
    Public Property Facility() As Facility
        Get
            Return mFacility
        End Get
        Set(ByVal Value As Facility)
            mFacility = Value
        End Set
    End Property
    Public Property Departments() As Departments
        Get
            ' Load_Departments assigns through the property setter, so the getter returns that
            ' freshly built collection on the same call.
            If mDepartments Is Nothing Then
                Call Load_Departments()
            End If
            Return mDepartments
        End Get
        Set(ByVal value As Departments)
            mDepartments = value
        End Set
    End Property
    Public Property Orgs() As Orgs
        Get
            If mOrgs Is Nothing Then
                ' mOrgs must be created before Load_Organization runs, because the loader adds
                ' roots through the Orgs property. If the field were still Nothing at that point,
                ' the getter would start the load again and recurse without end.
                mOrgs = New Orgs
                Call Load_Organization()
            End If
            Return mOrgs
        End Get
        Set(ByVal Value As Orgs)
            mOrgs = Value
        End Set
    End Property
    Public Property FileDB() As String
        Get
            Return mFileDB
        End Get
        Set(ByVal Value As String)
            mFileDB = Value
        End Set
    End Property
    Public Property FileHostIP() As String
        Get
            Return mFileHostIP
        End Get
        Set(ByVal Value As String)
            mFileHostIP = Value
        End Set
    End Property
    Public Property FileHostPort() As String
        Get
            Return mFileHostPort
        End Get
        Set(ByVal Value As String)
            mFileHostPort = Value
        End Set
    End Property
    Public Property FileHostPW() As String
        Get
            Return mFileHostPW
        End Get
        Set(ByVal Value As String)
            mFileHostPW = Value
        End Set
    End Property

    Public Property Group() As Group
        Get
            Return mGroup
        End Get
        Set(ByVal Value As Group)
            mGroup = Value
        End Set
    End Property
    Public Property Titles() As Titles
        Get
            ' LoadTitle reads every Ac_Title row without a company filter, so all companies hold
            ' equal title sets.
            If mTitles Is Nothing Then
                Call LoadTitle()
            End If
            Return mTitles
        End Get
        Set(ByVal Value As Titles)
            mTitles = Value
        End Set
    End Property
    Public Property Bus() As Bus
        Get
            ' Load_Bus also builds three definition dictionaries, so the first read of Bus costs
            ' four loads.
            If mBus Is Nothing Then
                Call Load_Bus()
            End If
            Return mBus
        End Get
        Set(ByVal Value As Bus)
            mBus = Value
        End Set
    End Property
    Public Property Brief As String
        Get
            Return mBrief
        End Get
        Set(value As String)
            mBrief = value
        End Set
    End Property
    Public Property Ac_Books() As Ac_Books
        Get
            ' Loads the Bu_Ac rows of this company's business units. GetAc_Book and the ledger
            ' queries below depend on this property.
            If mAc_Books Is Nothing Then
                Load_Ac_Books()
            End If
            Return mAc_Books
        End Get
        Set(value As Ac_Books)
            mAc_Books = value
        End Set
    End Property

    Public Property PV_Table() As String
        Get
            Return mPV
        End Get
        Set(value As String)
            mPV = value
        End Set
    End Property
    Public Property SV_Table() As String
        Get
            Return mSV
        End Get
        Set(value As String)
            mSV = value
        End Set
    End Property

    Private mCompany_Enabled As Boolean
    Public Property Company_Enabled As Boolean
        Get
            Return mCompany_Enabled
        End Get
        Set(value As Boolean)
            mCompany_Enabled = value
        End Set
    End Property

    Private _Share_Company As Integer
    Public Property Share_Company As Integer
        Get
            Return _Share_Company
        End Get
        Set(value As Integer)
            _Share_Company = value
        End Set
    End Property
    Private _FC As t_Financial_Center
    Public Property FC As t_Financial_Center
        Get
            ' The financial centre is looked up only while _FC is Nothing. When no t_FC_Company
            ' row exists, or its f_FC_ID is zero or less, _FC stays Nothing and the next read
            ' queries again.
            If _FC Is Nothing Then
                Dim FCC As New t_FC_Company
                ' The filter is built from ID, so a company with ID 3 looks for the row matching
                ' "Company_ID=3". Only an FC_ID above zero leads to a t_Financial_Center being
                ' built.
                If FCC.ExistAndFill("Company_ID=" & ID) Then
                    Dim FC_ID As Integer = FCC.f_FC_ID
                    If FC_ID > 0 Then
                        _FC = New t_Financial_Center(FC_ID)
                    End If
                End If
            End If
            Return _FC
        End Get
        Set(value As t_Financial_Center)
            _FC = value
        End Set
    End Property

    ''' <summary>
    ''' Fills mCustomers with full Customer objects. The five tables are fetched once and handed to
    ''' every Customer constructor, so no per-customer product, item or version queries are needed.
    ''' </summary>
    Public Sub Load()
        ' A customer qualifies when it owns a program of this company or its own Company_ID is
        ' this company. Distinct collapses customers that have several such programs into one row,
        ' and the left join keeps customers that have no programs.
        Dim dtCus As DataTable = DC.GetTable("Select Distinct Customer.Customer_ID As Customer_ID From Customer Left Join Program On Customer.Customer_ID=Program.Customer_ID Where Program.Company_ID=" & mID & " or Customer.Company_ID=" & mID, True)
        Dim dtProg As DataTable = DC.GetTable("Select * From Program Where Company_ID=" & mID, True)
        Dim dtProduct As DataTable = DC.GetTable("Select * From Product", True)
        Dim dtItem As DataTable = DC.GetTable("Select * From Item", True)
        Dim dtIV As DataTable = DC.GetTable("Select * From Item_Version", True)
        Dim dtPS As DataTable = DC.GetTable("Select * From PS_Version", True)
        For i As Integer = 0 To dtCus.Rows.Count - 1
            Dim Cus As New Customer(dtCus.Rows(i), dtProg, dtProduct, dtItem, dtPS, dtIV, Me)
            ' The three trailing Add arguments are left empty, so the optional parameters of
            ' CustomerSet.Add take their defaults.
            mCustomers.Add(Cus, , , )
        Next
    End Sub
    ''' <summary>
    ''' Works like Load but takes the data tables from the caller. Only the list of qualifying
    ''' customer IDs is queried here, and each Customer is built from its ID plus the shared tables.
    ''' </summary>
    Public Sub Load(ByVal dtCus As DataTable, ByVal dtProg As DataTable, ByVal dtProd As DataTable, ByVal dtItem As DataTable, ByVal dtIV As DataTable, ByVal dtPS As DataTable)
        Dim dtrCus As DataTable = DC.GetTable("Select Distinct Customer.Customer_ID As Customer_ID From Customer Left Join Program On Customer.Customer_ID=Program.Customer_ID Where Program.Company_ID=" & mID & " or Customer.Company_ID=" & mID, True)
        For i As Integer = 0 To dtrCus.Rows.Count - 1
            ' The order of arguments to Customer differs from the parameter order here: dtPS is
            ' passed before dtIV.
            Dim Cus As New Customer(CInt(dtrCus.Rows(i)("Customer_ID")), dtCus, dtProg, dtProd, dtItem, dtPS, dtIV, Me)
            mCustomers.Add(Cus, , , )
        Next
    End Sub
    Public Sub LoadFacilityDefinition()
        ' Each call appends every Facility_Definition row to mFacilityDefinitions. ID goes through
        ' CLng and the definition text through CStr, so a null in either column fails the
        ' conversion, while a null Remark goes through DC.NotNull.
        Dim dt As DataTable = DC.GetTable("Select * From Facility_Definition", True)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim FD As New FacilityDefinition
            FD.ID = CLng(dt.Rows(i)("ID"))
            FD.FacilityDifinition = CStr(dt.Rows(i)("Facility_Definition"))
            FD.Remark = DC.NotNull(dt.Rows(i)("Remark"))
            mFacilityDefinitions.Add(FD)
        Next
    End Sub

    Public Sub LoadTitle()
        Dim dt As DataTable = DC.GetTable("Select * From Ac_Title", True)
        ' Replaces mTitles outright, so calling it again discards titles looked up earlier.
        mTitles = New Titles(dt)
    End Sub
    Private Sub Load_Bus()
        ' Only this company's Bu rows are passed in, but the three definition dictionaries come
        ' from each type's LoadAll and are handed to Bus whole.
        Dim dt As DataTable = DC.GetTable("Select * From Bu Where Bu.Company_ID=" & Me.ID, True)
        Dim dtAsPart As Dictionary(Of Integer, t_Account_Storage_Part_Definition) = t_Account_Storage_Part_Definition.LoadAll
        Dim dtApPart2 As Dictionary(Of Integer, t_Account_Storage_Part2_Definition) = t_Account_Storage_Part2_Definition.LoadAll
        Dim dtBuPartBox As Dictionary(Of Integer, t_Bu_Part_Box_Definition) = t_Bu_Part_Box_Definition.LoadAll
        mBus = New Bus(Me, dt, dtAsPart, dtApPart2, dtBuPartBox)
    End Sub
    Public Sub Load_Bu(ByVal dtBu As DataTable)
        ' Builds Bus from a caller-supplied table without the definition dictionaries that
        ' Load_Bus passes.
        mBus = New Bus(Me, dtBu)
    End Sub
    Public Sub Load_Ac_Books()
        ' Joins Bu_Ac to Bu so that only the account books of this company's business units are
        ' selected.
        Dim dtBuAc As DataTable = DC.GetTable("Select * From Bu_Ac Inner Join Bu ON Bu_Ac.Bu_ID=Bu.Bu_ID Where Bu.Company_ID=" & Me.ID, True)
        mAc_Books = New Ac_Books(Me, dtBuAc)
    End Sub
    Public Sub Load_Ac_Books(ByVal dtBuAc As DataTable)
        ' Lets a caller that already holds the Bu_Ac rows build the books without another query.
        mAc_Books = New Ac_Books(Me, dtBuAc)
    End Sub
    Private Sub Load_Suppliers()
        ' Reads every Supplier row without a company filter and sets Company to Me on each, so
        ' every Company instance holds its own copy of all suppliers.
        Dim dt As DataTable = DC.GetTable("Select * From Supplier", True)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim Sup As New Supplier(dt.Rows(i))
            Sup.Company = Me
            mSuppliers.Add(Sup, , , )
        Next
    End Sub

    Public Sub Save()

    End Sub

    ''' <summary>
    ''' Builds the company from the first row of the Company table, whatever company that row
    ''' belongs to. Unlike the DataRow constructor, it also loads warehouses straight away.
    ''' </summary>
    Public Sub New()
        ' Rows(0) throws when the Company table is empty, so an empty table makes construction
        ' fail.
        Dim mdr As DataRow = DC.GetTable("Select * From Company", True).Rows(0)
        Me.mID = mdr("Company_ID")
        ' These three fields and the ID are assigned without a null check, so a null in those
        ' columns fails the conversion.
        Me.mChineseName = mdr("Company_Chinese_Name")
        Me.mEnglishName = mdr("Company_English_Name")
        Me.mAddress = mdr("Company_Address")
        ' Optional text columns go through DC.NotNull, while the columns below use DC.Isnull with
        ' an explicit fallback.
        Me.mFax = DC.NotNull(mdr("Company_Fax"))
        Me.mTelephone = DC.NotNull(mdr("Company_Telephone"))
        Me.mPostNo = DC.NotNull(mdr("Company_PostNo"))
        Me.mFileDB = DC.NotNull(mdr("FileDB"))
        Me.mFileHostIP = DC.Isnull(mdr("FileHostIP"), "192.168.1.97")
        Me.mFileHostPort = DC.Isnull(mdr("FileHostPort"), "1433")
        Me.mFileHostPW = DC.Isnull(mdr("FileHostPW"), "<FILE_HOST_PASSWORD>")
        Me.mPV = DC.Isnull(mdr("PV_Table"), "")
        Me.mBrief = DC.Isnull(mdr("Brief"), "")
        Me.mCustomers = New CustomerSet
        Me.mSuppliers = New SupplierSet
        Me.mFacilityDefinitions = New FacilityDefinitionSet
        ' A null Company_Enabled counts as enabled, and a null Share_Company becomes 0.
        Me.mCompany_Enabled = DC.Isnull(mdr("Company_Enabled"), True)
        Me.Share_Company = DC.Isnull(mdr("Share_Company"), 0)

        ' Filled eagerly here, so the WareHouses getter never needs to lazy-load for instances
        ' built this way.
        Dim dt As DataTable = DC.GetTable("Select * from Warehouse where company_ID=" & mID, True)
        mWareHouses = New WareHouseSet(Me, dt)
    End Sub
    ''' <summary>
    ''' Used when the caller already holds the Company row, for example when building the list of
    ''' companies in a group. Warehouses are left for the WareHouses getter to load.
    ''' </summary>
    Public Sub New(ByVal mdr As DataRow)
        Me.mID = mdr("Company_ID")
        Me.mChineseName = mdr("Company_Chinese_Name")
        Me.mEnglishName = mdr("Company_English_Name")
        Me.mAddress = mdr("Company_Address")
        Me.mFax = DC.NotNull(mdr("Company_Fax"))
        Me.mTelephone = DC.NotNull(mdr("Company_Telephone"))
        Me.mPostNo = DC.NotNull(mdr("Company_PostNo"))
        Me.mFileDB = DC.NotNull(mdr("FileDB"))
        Me.mFileHostIP = DC.Isnull(mdr("FileHostIP"), "192.168.1.97")
        Me.mFileHostPort = DC.Isnull(mdr("FileHostPort"), "1433")
        Me.mFileHostPW = DC.Isnull(mdr("FileHostPW"), "<FILE_HOST_PASSWORD>")
        Me.mPV = DC.Isnull(mdr("PV_Table"), "")
        Me.mBrief = DC.Isnull(mdr("Brief"), "")
        Me.mCompany_Enabled = DC.Isnull(mdr("Company_Enabled"), True)
        Me.Share_Company = DC.Isnull(mdr("Share_Company"), 0)
        Me.mCustomers = New CustomerSet
        Me.mSuppliers = New SupplierSet
        Me.mFacilityDefinitions = New FacilityDefinitionSet
    End Sub
    Public Sub Load_Departments()
        ' Goes through the property setter, so the Departments getter sees a non-Nothing value
        ' afterwards and does not load again.
        Dim dt As DataTable = DC.GetTable("Select * From Department Where Company_ID=" & mID, True)
        Me.Departments = New Departments(Me, dt)
    End Sub
    Public Function GetProduct(ByVal Product_ID As Long) As Product
        ' IDs of zero or less return Nothing without touching the database. Any positive ID is
        ' handed to the Product constructor.
        If Product_ID <= 0 Then Return Nothing
        Return New Product(Product_ID)
    End Function
    Public Function GetProduct(ByVal T As SqlClient.SqlTransaction, ByVal Product_ID As Long) As Product
        ' Same guard as the overload above, but the Product is read inside the caller's
        ' transaction.
        If Product_ID <= 0 Then Return Nothing
        Return New Product(T, Product_ID)
    End Function
    Public Function GetProduct_byItem(ByVal Item_ID As Long) As Product
        ' Uses the first Product row whose Item_ID matches, and builds a fresh Program for it from
        ' Program_ID. Nothing comes back when no product references the item.
        Dim dr As DataRow = DC.GetRow("Select * From Product Where Item_ID=" & Item_ID)
        If dr Is Nothing Then Return Nothing
        Dim Program_ID As Long = dr("Program_ID")
        Dim mPg As New Program(Program_ID)
        Return New Product(dr, mPg)
    End Function
    Public Function GetProduct_ByPS(ByVal PS_ID As Long) As Product
        ' Indexing the result of DC.GetRow assumes a PS_Version row exists for PS_ID. The
        ' Product_ID found is narrowed to Integer before GetProduct widens it back to Long.
        Dim P_ID As Integer = DC.GetRow("Select Product_ID From PS_Version Where PS_ID=" & PS_ID)("Product_ID")
        Return GetProduct(P_ID)
    End Function
    Public Function GetProgram(ByVal Program_ID As Long) As Program
        Return New Program(Program_ID)
    End Function
    ''' <summary>
    ''' Scans every program of every customer of every company in Group.Companys, and so forces
    ''' Customers to load for each company. The first program whose Root equals the argument wins.
    ''' </summary>
    Public Function GetProgram_ByRoot(ByVal Root As Long) As Program
        For i As Integer = 1 To Group.Companys.Count
            Dim myCom As Company = Group.Companys(i)
            For j As Integer = 1 To myCom.Customers.Count
                For k As Integer = 1 To myCom.Customers(j).Programs.Count
                    If myCom.Customers(j).Programs(k).Root = Root Then Return myCom.Customers(j).Programs(k)
                Next
            Next
        Next
        Return Nothing
    End Function
    Public Function GetDepartment(ByVal dep_ID As Integer) As Department
        ' Searches all companies of Group, including this one, in Group order.
        For i As Integer = 1 To Group.Companys.Count
            Dim mC As Company = Group.Companys(i)
            ' Departments is indexed from zero, whereas Group.Companys and the other sets here are
            ' indexed from one.
            For j As Integer = 0 To mC.Departments.Count - 1
                If mC.Departments.Item(j).ID = dep_ID Then Return mC.Departments.Item(j)
            Next
        Next
        Return Nothing
    End Function
    Public Function GetSupplier(ByVal SupplierID As Integer) As t_Supplier
        ' Only an ID of zero short-circuits. Negative IDs still reach the t_Supplier constructor.
        If SupplierID = 0 Then Return Nothing
        Return New t_Supplier(SupplierID)
    End Function
    Public Function GetCustomer(ByVal Cus_ID As Integer) As Customer
        ' This company's customers are checked first, then every company in Group again, including
        ' this one.
        For i As Integer = 1 To Customers.Count
            If Customers(i).ID = Cus_ID Then
                Return Customers(i)
            End If
        Next
        For i As Integer = 1 To Group.Companys.Count
            Dim myCom As Company = Group.Companys(i)
            For j As Integer = 1 To myCom.Customers.Count
                If myCom.Customers(j).ID = Cus_ID Then
                    Return myCom.Customers(j)
                End If
            Next
        Next
        ' An ID found nowhere still yields a Customer, built from the ID alone and not added to
        ' any set.
        Return New Customer(Cus_ID)
    End Function
    Public Function GetSupDepartment(ByVal dep_ID As Integer) As Department
        ' Returns the Parent department of the org whose Child is dep_ID, or Nothing when dep_ID
        ' is a root or unknown.
        Return GetSupDepartment(Orgs, dep_ID)
    End Function
    ''' <summary>
    ''' Depth-first search through the org tree. At each level the direct children are tested before
    ''' the subtree of each child.
    ''' </summary>
    Private Function GetSupDepartment(ByVal Orgs As Orgs, ByVal dep_ID As Integer) As Department
        For i As Integer = 1 To Orgs.Count
            ' For a root org the Parent is Nothing, so a root department yields Nothing, exactly
            ' as if it had not been found.
            If Orgs.Item(i).Child.ID = dep_ID Then Return Orgs.Item(i).Parent
            Dim supDepartment As Department = GetSupDepartment(Orgs.Item(i).Child.Orgs, dep_ID)
            If Not supDepartment Is Nothing Then Return supDepartment
        Next
        Return Nothing
    End Function
    Public Function LocateDepartment(ByVal dep_ID As Integer) As Org
        ' Returns the Org node that wraps department dep_ID, which gives the caller both the
        ' parent and the child list.
        Return LocateDepartment(Orgs, dep_ID)
    End Function
    Private Function LocateDepartment(ByVal Orgs As Orgs, ByVal dep_ID As Integer) As Org
        For i As Integer = 1 To Orgs.Count
            If Orgs.Item(i).Child.ID = dep_ID Then Return Orgs.Item(i)
            ' Recursion goes through Child.Orgs, which Load_Organization filled while building the
            ' tree. The search finds only departments that are attached to the org tree.
            Dim myOrg As Org = LocateDepartment(Orgs.Item(i).Child.Orgs, dep_ID)
            If Not myOrg Is Nothing Then Return myOrg
        Next
        Return Nothing
    End Function
    Public Function GetWarehouse(ByVal WID As Integer) As WareHouse
        ' This company's warehouses are searched first, then every company in Group. Reading
        ' WareHouses for each company can trigger its warehouse load.
        For i As Integer = 1 To WareHouses.Count
            If WareHouses(i).ID = WID Then
                Return WareHouses(i)
            End If
        Next
        For i As Integer = 1 To Group.Companys.Count
            Dim myCom As Company = Group.Companys(i)
            For j As Integer = 1 To myCom.WareHouses.Count
                If myCom.WareHouses(j).ID = WID Then
                    Return myCom.WareHouses(j)
                End If
            Next
        Next
        Return Nothing
    End Function
    Public Function GetWarehouse_ByTable(ByVal Table As String) As WareHouse
        ' Matches on the Ac_Table text with a VB string comparison. The first warehouse found, in
        ' this company and then in group order, wins.
        For i As Integer = 1 To WareHouses.Count
            If WareHouses(i).Ac_Table = Table Then
                Return WareHouses(i)
            End If
        Next
        For i As Integer = 1 To Group.Companys.Count
            Dim myCom As Company = Group.Companys(i)
            For j As Integer = 1 To myCom.WareHouses.Count
                If myCom.WareHouses(j).Ac_Table = Table Then
                    Return myCom.WareHouses(j)
                End If
            Next
        Next
        Return Nothing
    End Function
    Public Function GetWc(ByVal WCID As Integer) As Wc
        ' Same two-stage search as GetWarehouse, over the Wcs collections.
        For i As Integer = 1 To Wcs.Count
            If Wcs(i).ID = WCID Then
                Return Wcs(i)
            End If
        Next
        For i As Integer = 1 To Group.Companys.Count
            Dim myCom As Company = Group.Companys(i)
            For j As Integer = 1 To myCom.Wcs.Count
                If myCom.Wcs(j).ID = WCID Then
                    Return myCom.Wcs(j)
                End If
            Next
        Next
        Return Nothing
    End Function
    Public Function GetTitle(ByVal TitleID As Integer) As Title
        ' Titles is keyed by the ID's text, so title 1001 is looked up under the key "1001".
        Return Titles.Item(CStr(TitleID))
    End Function
    Public Function GetBu(ByVal BU_ID As Long) As Bu
        ' This company's Bus are checked first. The fallback loop walks the Companys list of the
        ' global group object used here, not this instance's Group property.
        For i As Integer = 1 To Bus.Count
            Dim Bu As Bu = Bus(i)
            If Bu.ID = BU_ID Then Return Bu
        Next
        For i As Integer = 1 To RALDATECGroup.Companys.Count
            Dim myCom As Company = RALDATECGroup.Companys(i)
            For j As Integer = 1 To myCom.Bus.Count
                Dim Bu As Bu = myCom.Bus(j)
                If Bu.ID = BU_ID Then Return Bu
            Next
        Next
        Return Nothing
    End Function
    Public Function GetBu(ByVal BuName As String) As Bu
        ' Compares names exactly. When two business units share a name, the one in this company
        ' wins, then the first one in group order.
        For i As Integer = 1 To Bus.Count
            Dim Bu As Bu = Bus(i)
            If Bu.Name = BuName Then Return Bu
        Next
        For i As Integer = 1 To RALDATECGroup.Companys.Count
            Dim myCom As Company = RALDATECGroup.Companys(i)
            For j As Integer = 1 To myCom.Bus.Count
                Dim Bu As Bu = myCom.Bus(j)
                If Bu.Name = BuName Then Return Bu
            Next
        Next
        Return Nothing
    End Function
    Public Function GetBu_BySupplier_ID(ByVal Bu_Supplier_ID As Long) As Bu
        ' Looks up a business unit by its ID_Supplier link, in the same order as the other GetBu
        ' overloads.
        For i As Integer = 1 To Bus.Count
            Dim Bu As Bu = Bus(i)
            If Bu.ID_Supplier = Bu_Supplier_ID Then Return Bu
        Next
        For i As Integer = 1 To RALDATECGroup.Companys.Count
            Dim myCom As Company = RALDATECGroup.Companys(i)
            For j As Integer = 1 To myCom.Bus.Count
                Dim Bu As Bu = myCom.Bus(j)
                If Bu.ID_Supplier = Bu_Supplier_ID Then Return Bu
            Next
        Next
        Return Nothing
    End Function
    Public Function GetBu_ByCF_ID(ByVal Bu_CF_ID As Long) As Bu
        ' Looks up a business unit by its ID_CF link, in the same order as the other GetBu
        ' overloads.
        For i As Integer = 1 To Bus.Count
            Dim Bu As Bu = Bus(i)
            If Bu.ID_CF = Bu_CF_ID Then Return Bu
        Next
        For i As Integer = 1 To RALDATECGroup.Companys.Count
            Dim myCom As Company = RALDATECGroup.Companys(i)
            For j As Integer = 1 To myCom.Bus.Count
                Dim Bu As Bu = myCom.Bus(j)
                If Bu.ID_CF = Bu_CF_ID Then Return Bu
            Next
        Next
        Return Nothing
    End Function
    Public Function GetAc_Book(ByVal Ac_Book_ID As Integer) As Ac_Book
        ' Only this company's books are searched. An unknown ID falls back to a new Ac_Book built
        ' from the ID alone.
        For Each ACB As Ac_Book In Ac_Books
            If ACB.ID = Ac_Book_ID Then Return ACB
        Next
        Return New Ac_Book(Ac_Book_ID)
    End Function

    Private Sub Load_Organization()
        ' OrderID sets the order of the rows, which is the order siblings are added into each Orgs
        ' collection.
        Dim dt As DataTable = DC.GetTable("Select * From Org Where Company_ID=" & mID & " Order By OrderID", True)
        Call Load_Organization(dt)
    End Sub
    Private Sub Load_Organization(ByVal Dt As DataTable)
        ' Entry point for a whole table. Passing Nothing as the parent starts from the root rows.
        Load_Organization(Nothing, Dt)
    End Sub
    Private Sub Load_Organization(ByVal drsOrg() As DataRow)
        Load_Organization(Nothing, drsOrg)
    End Sub
    ''' <summary>
    ''' Builds the org tree recursively. PID 0 marks a root, and any other PID holds the parent
    ''' department's ID, not an Org ID. For rows (PID 0, CID 10) and (PID 10, CID 11), department 10
    ''' becomes a root org and department 11 is attached under it. The PID and CID links must form a
    ''' tree, because a cycle would recurse without end.
    ''' </summary>
    Private Sub Load_Organization(ByVal P As Department, ByVal dt As DataTable)
        Dim dep As Department
        Dim Org As Org
        If P Is Nothing Then
            ' DataTable.Select filters the rows, so each level scans the whole table again.
            Dim drs() As DataRow = dt.Select("PID=0")
            For i As Integer = 0 To drs.Length - 1
                dep = Departments.Get_ByID(CInt(drs(i)("CID")))
                ' A row whose CID names no known department is skipped together with its whole
                ' subtree, because the recursion for that subtree never starts.
                If dep Is Nothing Then Continue For
                Org = New Org(Me, drs(i)("ID"), Nothing, dep, drs(i)("OrderID"))
                Orgs.Add(Org)
                Call Load_Organization(dep, dt)
            Next
        Else
            ' Children are matched on the parent Department's ID, the same value New_Org and
            ' MoveOrg write into PID.
            Dim drs() As DataRow = dt.Select("PID=" & P.ID)
            For i As Integer = 0 To drs.Length - 1
                dep = Departments.Get_ByID(CInt(drs(i)("CID")))
                If dep Is Nothing Then Continue For
                Org = New Org(Me, drs(i)("ID"), P, dep, drs(i)("OrderID"))
                P.Orgs.Add(Org)
                Call Load_Organization(dep, dt)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Array version of the same recursion. It tests PID row by row instead of using
    ''' DataTable.Select, and it has no skip for rows with an unknown department.
    ''' </summary>
    Private Sub Load_Organization(ByVal P As Department, ByVal drsOrg() As DataRow)
        Dim dep As Department
        Dim Org As Org
        If P Is Nothing Then
            For i As Integer = 0 To drsOrg.Length - 1
                ' PID is compared through late binding, so the column value is converted for the
                ' comparison with 0 or P.ID.
                If drsOrg(i)("PID") = 0 Then
                    dep = Departments.Get_ByID(CInt(drsOrg(i)("CID")))
                    Org = New Org(Me, drsOrg(i)("ID"), Nothing, dep, drsOrg(i)("OrderID"))
                    Orgs.Add(Org)
                    Call Load_Organization(dep, drsOrg)
                End If
            Next
        Else
            For i As Integer = 0 To drsOrg.Length - 1
                If drsOrg(i)("PID") = P.ID Then
                    dep = Departments.Get_ByID(CInt(drsOrg(i)("CID")))
                    Org = New Org(Me, drsOrg(i)("ID"), P, dep, drsOrg(i)("OrderID"))
                    P.Orgs.Add(Org)
                    Call Load_Organization(dep, drsOrg)
                End If
            Next
        End If
    End Sub
    Private Sub Load_Warehouse()
        ' Replaces any existing warehouse set with this company's rows.
        Dim dt As DataTable = DC.GetTable("Select * from Warehouse where company_ID=" & mID, True)
        mWareHouses = New WareHouseSet(Me, dt)
    End Sub

    Private Sub Load_Wc()
        ' Replaces any existing Wcs with this company's P_WC rows.
        Dim dt As DataTable = DC.GetTable("Select * from P_WC where company_ID=" & mID, True)
        mWcs = New Wcs(Me, dt)
    End Sub
    ''' <summary>
    ''' Creates a Department and its Org link in one transaction, then mirrors both in memory. When
    ''' P is Nothing the new department becomes a root org of this company; otherwise it is attached
    ''' under P. Returns Nothing if the database part fails.
    ''' </summary>
    Public Function New_Org(ByVal P As Department, ByVal Dep_Name As String, ByVal Dep_English_Name As String, ByVal Dep_Des As String,
                            ByVal Dep_Bu_ID As Integer, ByVal Dep_Hide As Boolean, ByVal IsSubGroup As Boolean, ByVal IsVirtual As Boolean) As Org
        ' The transaction is opened on DC.Connection, so the connection is opened explicitly here
        ' and closed in the Finally block.
        DC.Connection.Open()
        Dim ts As SqlClient.SqlTransaction = DC.Connection.BeginTransaction
        Dim Sql As String
        Dim Department_ID As Long, Org_ID As Long
        Try
            ' Bit-like columns receive 1 or 0, for example Dep_Hide True becomes 1.
            Dim iHide As Integer = CInt(IIf(Dep_Hide, 1, 0))
            Dim iSubGroup As Integer = CInt(IIf(IsSubGroup, 1, 0))
            Dim iIsVirtual As Integer = CInt(IIf(IsVirtual, 1, 0))
            Sql = "Insert Into Department (Department_Name,Department_English_Name,Department_Description,Company_ID,Hide,SubGroup,IsVirtual)" &
                " Values ('" & DC.Y(Dep_Name) & "','" & DC.Y(Dep_English_Name) & "','" & DC.Y(Dep_Des) & "'," & ID & "," & iHide & "," & iSubGroup & "," & iIsVirtual & ")"
            ' Appending Scope_Identity to the insert returns the new Department_ID in the same
            ' round trip and on the same transaction.
            Department_ID = DC.T_GetRow(ts, Sql & "; Select Scope_Identity() As ID")("ID")
            If P Is Nothing Then
                ' Root orgs are stored with PID 0, the marker Load_Organization uses to find
                ' roots.
                Sql = "Insert Into Org (PID,CID,Company_ID) Values (0," & Department_ID & "," & ID & ")"
                Org_ID = DC.T_GetRow(ts, Sql & "; Select Scope_Identity() As ID")("ID")
                ' OrderID is set to the org's own identity. An org inserted with ID 57 gets
                ' OrderID 57, and that value is what Load_Organization sorts by.
                Sql = "Update Org Set OrderID=" & Org_ID & " Where ID=" & Org_ID
                DC.T_ExecuteNonQuery(ts, Sql)
            Else
                Sql = "Insert Into Org (PID,CID,Company_ID) Values (" & P.ID & "," & Department_ID & "," & ID & ")"
                Org_ID = DC.T_GetRow(ts, Sql & "; Select Scope_Identity() As ID")("ID")
                Sql = "Update Org Set OrderID=" & Org_ID & " Where ID=" & Org_ID
                DC.T_ExecuteNonQuery(ts, Sql)
            End If
            ' Nothing is committed until both inserts and the update have run, so a failed org
            ' insert leaves no orphan Department row.
            ts.Commit()
        Catch ex As Exception
            ts.Rollback()
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            ' Finally still closes the connection before this Nothing is returned.
            Return Nothing
        Finally
            DC.Connection.Close()
        End Try
        ' The in-memory Department is built only after the commit, from the values the caller
        ' passed in.
        Dim dep As New Department(Department_ID, Dep_Name, Dep_English_Name, Dep_Des, Dep_Bu_ID, Dep_Hide, IsSubGroup, IsVirtual)
        If P Is Nothing Then
            dep.Company_ID = ID
            dep.Company = Me
        Else
            ' A child inherits Company_ID and Company from its parent department rather than
            ' taking this company's.
            dep.Company_ID = P.Company_ID
            dep.Company = P.Company
        End If
        ' The in-memory Org gets Org_ID as its OrderID, matching the value written to the
        ' database.
        Dim Org As Org = New Org(Me, Org_ID, P, dep, Org_ID)
        ' Exceptions while adding to the in-memory collections are swallowed. The database rows
        ' stay committed and the Org is still returned.
        Try
            Departments.Add(dep)
            If P Is Nothing Then
                Orgs.Add(Org)
            Else
                P.Orgs.Add(Org)
            End If
        Catch ex As Exception
        End Try
        Return Org
    End Function
    ''' <summary>
    ''' Checks a department and role pair against the stored, encrypted password. On success it sets
    ''' the shared theRole without writing any login log.
    ''' </summary>
    Public Shared Function Login(ByVal Department As Long, ByVal Role As Long, ByVal Password As String) As Boolean
        Dim Str As String = "Select Password From Login Where Department_ID=" & Department & " And Role_ID=" & Role
        Dim dt As DataTable
        Try
            ' Any failure while querying is reported as a connection problem and returns False.
            dt = DC.GetTable(Str, True)
        Catch ex As Exception
            MsgBox("数据库连接不正确！")
            Return False
        End Try
        If dt.Rows.Count = 0 Then
            MsgBox("用户不存在！")
            Return False
        Else
            ' Only the first Login row for the pair is used. Its Password is decrypted with
            ' Simple3Des and compared as plain text with the input.
            Dim mPW As String = dt.Rows(0)("Password")
            Dim DEStr As New Simple3Des
            If Password <> DEStr.DecryptData(mPW) Then
                MsgBox("密码不正确！")
                Return False
            End If
        End If
        theRole = New Role(Role)
        Return True
    End Function
    ''' <summary>
    ''' Full sign-in. It checks that the department belongs to the company, checks the person's
    ''' password, logs out any current role, then sets theRole and theOrg and records the login.
    ''' Each failure shows a message and returns False.
    ''' </summary>
    Public Shared Function Login(ByVal Department As Long, ByVal Role As Long, ByVal HR As Long, ByVal Password As String) As Boolean
        ' EU.Ini_EU runs before any check, in both debug and release builds.
        EU.Ini_EU()
#If DEBUG Then
        ' In DEBUG builds, when this check on EU passes, the password and department checks are
        ' skipped entirely and the role is built straight from the arguments.
        If EU.Is_Evtetix_Program_PC Then
            theRole = New Role(Role, HR)
            EU.Do_The_Hour_Watch(theRole.HR_ID, theRole.HR_Name)
            AfterLogin_Register_Me()

            theOrg = t_QRQC_Org.Get_My_Org_As_Dep_Member
            If theOrg Is Nothing Then theOrg = t_QRQC_Org.Get_My_Major_Org
            Return True
        End If
#End If

        ' The department must belong to the global company object's ID. The department check does
        ' not use Me, because the method is Shared.
        Dim Str As String = "Select * From Department Where Company_ID=" & RALDATEC.ID & " And Department_ID=" & Department
        Dim dt As DataTable = DC.GetTable(Str, True)
        If dt.Rows.Count = 0 Then
            MsgBox("公司与部门不匹配。")
            Return False
        End If
        ' The password is looked up by HR_ID alone. The Department and Role arguments are not used
        ' to select the Login row.
        Str = "Select Password From Login Where HR_ID=" & HR
        dt = DC.GetTable(Str, True)
        If dt.Rows.Count = 0 Then
            MsgBox("用户不存在！", MsgBoxStyle.Information)
            Return False
        Else
            Dim mPW As String = dt.Rows(0)("Password")
            Dim DEStr As New Simple3Des
            ' Takes the SPW row with the highest ID. If the SPW table is empty, indexing the
            ' result fails before any comparison.
            Dim SPW As String = DC.GetRow("Select SPW From SPW Order By ID Desc ")("SPW")
            ' The input passes when it matches either the decrypted SPW value or the person's own
            ' decrypted password. Both values are decrypted on every attempt, because And
            ' evaluates both sides.
            If Password <> DEStr.DecryptData(SPW) And Password <> DEStr.DecryptData(mPW) Then
                MsgBox("密码不正确！", MsgBoxStyle.Information, "登录系统")
                Return False
            End If
        End If

        ' When someone is already signed in, a logout row is written and their LoginActive row is
        ' marked inactive before theRole is replaced.
        If theRole IsNot Nothing Then
            Company.Db_Record_Login_Log(False)
            Company.DB_Record_Login_User_Out()
        End If
        ' Replacing theRole must come before the hour watch and org lookup, because both read the
        ' new role.
        theRole = New Role(Role, HR)
        EU.Do_The_Hour_Watch(theRole.HR_ID, theRole.HR_Name)

        ' Prefers the org where the user is a department member and falls back to their major org,
        ' so theOrg can still be Nothing.
        theOrg = t_QRQC_Org.Get_My_Org_As_Dep_Member
        If theOrg Is Nothing Then theOrg = t_QRQC_Org.Get_My_Major_Org

        ' Registration runs last, because it writes log rows from the fields of the new theRole.
        AfterLogin_Register_Me()

        Return True
    End Function
    ''' <summary>
    ''' Outside DEBUG builds the body compiles to Return False. In DEBUG builds it signs in only
    ''' when the local IP and MAC match fixed values, taking Role_ID from the first Login row of the
    ''' named person.
    ''' </summary>
    Public Shared Function Login_Debug(ByVal HR_Name As String) As Boolean
#If DEBUG Then
        Dim HR_ID As Long = AA.HR_Convert_Name_To_ID(HR_Name, False)
        Dim CurrentIP As String = Raldatec_Serv.MyIP.ToString
        Dim CurrentMac As String = Raldatec_Serv.MyMac
        If CurrentIP = "172.16.2.18" And CurrentMac = "00:00:5E:00:53:01" Then
            Dim Role_ID As Long = DC.GetTable("Select * From Login Where HR_ID=" & HR_ID, True).Rows(0)("Role_ID")
            theRole = New Role(Role_ID, HR_ID)
            AfterLogin_Register_Me()
            Return True
        Else
            Return False
        End If
#Else
        Return False
#End If
    End Function
    Public Shared Sub AfterLogin_Register_Me()
        ' Must run after theRole is set, since every step reads it. The order is: login log row,
        ' PC marked active, user marked active, EU login, then UpdateBindIP.
        Db_Record_Login_Log(True)
        DB_Record_Login_PC_Active()
        DB_Record_Login_User_Active()
        EU.EU.Login_In(theRole.HR_ID)
        theRole.UpdateBindIP()
    End Sub
    Public Shared Function Get_PW(ByVal Department As Long, ByVal Role As Long, ByVal HR As Long) As String
        ' Needs an exact department, role and person match. DC.GetRow is indexed directly, so the
        ' row must exist.
        Dim DS As String = "Select Password From Login Where Department_ID=" & Department & " And Role_ID=" & Role & " And HR_ID=" & HR
        Dim mPW As String = DC.GetRow(DS)("Password")
        Dim DEStr As New Simple3Des
        Dim PW As String = DEStr.DecryptData(mPW)
        Return PW
    End Function
    ''' <summary>
    ''' IO True writes a login row with IO=1 and needs theRole set. IO False writes a logout row
    ''' with IO=0, and only when theRole exists. Failures show a message box instead of propagating.
    ''' </summary>
    Public Shared Sub Db_Record_Login_Log(ByVal IO As Boolean)
        Try
            If IO Then
                DC.Insert("LoginLog", "HR_ID,Role_ID,Login_ID,Department_ID,Company_ID,IP,Mac,PC,IO", New Object() {theRole.HR_ID, theRole.ID, theRole.Login_ID,
                          theRole.Department_ID, RALDATEC.ID, theRole.IP, theRole.Mac, My.Computer.Name, 1}, "LID")
            ElseIf theRole IsNot Nothing Then
                DC.Insert("LoginLog", "HR_ID,Role_ID,Login_ID,Department_ID,Company_ID,IP,Mac,PC,IO", New Object() {theRole.HR_ID, theRole.ID, theRole.Login_ID,
                          theRole.Department_ID, RALDATEC.ID, theRole.IP, theRole.Mac, My.Computer.Name, 0}, "LID")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    Public Shared Sub DB_Record_Login_PC_Active()
        Try
            Dim PCIP As String = Raldatec_Serv.MyIP.ToString
            Dim dr As DataTable
            ' Upsert keyed on the local IP. An existing LoginPC row is reactivated with a fresh
            ' server-side LoginTime, and a new IP gets a new row. Errors are ignored.
            dr = DC.GetTable("Select * From LoginPC Where IP='" & PCIP & "'", True)
            If dr.Rows.Count > 0 Then
                DC.Update("LoginPC", "Active,IP,LoginTime,PC", New Object() {1, PCIP, New Exp("Getdate()"), My.Computer.Name},
                          "Where [LoginPC].[IP]='" & PCIP & "'")
            Else
                DC.Insert("LoginPC", "Active,IP,LoginTime,PC", New Object() {1, PCIP, New Exp("Getdate()"), My.Computer.Name}, "LPID")
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Shared Sub DB_Record_Login_PC_Out()
        Try
            Dim PCIP As String = Raldatec_Serv.MyIP.ToString
            ' Marks every LoginPC row with the local IP as inactive. Errors are ignored.
            DC.Update("LoginPC", "Active", New Object() {0}, "Where [LoginPC].[IP]='" & PCIP & "'")
        Catch ex As Exception
        End Try
    End Sub
    Public Shared Sub DB_Record_Login_User_Active()
        Try
            ' Upsert keyed on Login_ID. The insert branch does not list LoginTime, while the
            ' update branch stamps it with Getdate(). Errors are ignored.
            Dim dt As DataTable = DC.GetTable("Select * From LoginActive Where Login_ID=" & theRole.Login_ID, True)
            If dt.Rows.Count > 0 Then
                DC.Update("LoginActive", "Active,IP,Mac,PC,LoginTime", New Object() {1, theRole.IP, theRole.Mac, My.Computer.Name, New Exp("Getdate()")},
                          "Where [LoginActive].[Login_ID]=" & theRole.Login_ID)
            Else
                DC.Insert("LoginActive", "Login_ID,HR_ID,Active,IP,Mac,PC", New Object() {theRole.Login_ID, theRole.HR_ID, 1, theRole.IP, theRole.Mac, My.Computer.Name}, "ActiveID")
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Shared Sub DB_Record_Login_User_Out()
        ' Without a current role there is nothing to mark. Otherwise every LoginActive row for
        ' this HR_ID and IP is set inactive.
        If theRole Is Nothing Then Return
        Try
            DC.Update("LoginActive", "Active", New Object() {0}, "Where HR_ID=" & theRole.HR_ID & " And IP='" & theRole.IP & "'")
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function Login_Pretend() As Object
        ' Sets theRole to Role.Debuger2. No return value is assigned, so callers receive Nothing.
        theRole = Role.Debuger2

    End Function
    Public Shared Sub MsgComunication(ByVal DepID As Long)
        ' Lists the people attached, through HR_Adm, to roles of the given department. When none
        ' exist, only the no-permission line is shown.
        Dim dt As DataTable = DC.GetTable("Select Department_Name,Role,HR_Name,HR_Telephone,HR_Cellphone,HR_Email" &
                                          " From Role" &
                                          " Inner Join Department On Role.Department_ID=Department.Department_ID" &
                                          " Inner Join HR_Adm On HR_Adm.Role_ID=Role.Role_ID" &
                                          " Inner Join HR On Hr_Adm.HR_ID=HR.HR_ID" &
                                          " Where Role.Department_ID=" & DepID, True)
        Dim Str As String = "你无权进行此操作！" & vbCrLf & vbCrLf
        If dt.Rows.Count > 0 Then
            Str += "如果需要进行此操作，你可以联系下列人员：" & vbCrLf
            For i As Integer = 0 To dt.Rows.Count - 1
                ' Each contact becomes one line of department, role, name, telephone, cellphone
                ' and email, separated by spaces.
                Str += dt.Rows(i)("Department_Name") & " " & dt.Rows(i)("Role") & " " & dt.Rows(i)("HR_Name") & " " & dt.Rows(i)("HR_Telephone") & " " & dt.Rows(i)("HR_Cellphone") & " " & dt.Rows(i)("HR_Email") & vbCrLf
            Next
        End If
        MsgBox(Str)
    End Sub
    Public Shared Sub MsgComunication(ByVal DepID As Long, ByVal RID As Long)
        ' Narrows the list to one role and uses the role's own Telephone, Cellphone and Email
        ' columns instead of joining HR records.
        Dim dt As DataTable = DC.GetTable("Select Department_Name,Role,Telephone,Cellphone,Email" &
                                          " From Role" &
                                          " Inner Join Department On Role.Department_ID=Department.Department_ID" &
                                          " Where Role.Department_ID=" & DepID & " And Role_ID=" & RID, True)
        Dim Str As String = "你无权进行此操作！" & vbCrLf & vbCrLf
        If dt.Rows.Count > 0 Then
            Str += "如果需要进行此操作，你可以联系下列人员：" & vbCrLf
            For i As Integer = 0 To dt.Rows.Count - 1
                Str += dt.Rows(i)("Department_Name") & " " & dt.Rows(i)("Role") & " " & dt.Rows(i)("Telephone") & " " & dt.Rows(i)("Cellphone") & " " & dt.Rows(i)("Email") & vbCrLf
            Next
        End If
        MsgBox(Str)
    End Sub
    Public Function Program_New(ByVal Pm As String, ByVal Cus As Integer, ByVal Phrase As ProgramPhrase, ByVal Start As Date, ByVal Manager As Integer, ByVal Remark As String) As Integer
        ' The return value is what DC.Insert yields for the new Program row. The in-memory update
        ' below runs only when that value is positive.
        Dim i As Integer = DC.Insert("Program", New String() {"Company_ID", "Program_Name", "Customer_ID", "Program_Phrase", "Start_Date", "Manager", "Remark"}, New Object() {ID, Pm, Cus, Phrase, Start.Date, Manager, Remark}, "Ac_ID")
        If i > 0 Then
            Dim nPm As New Program
            nPm.ID = i
            nPm.Name = Pm
            nPm.Manager = Manager
            nPm.Remark = Remark
            Dim myCus As Customer = Nothing
            Dim IsLocal As Boolean = False
            ' When the customer is already in this company's set, the new program is attached to
            ' that instance directly.
            For j As Integer = 1 To Customers.Count
                If Customers(j).ID = Cus Then
                    IsLocal = True
                    myCus = Customers(j)
                    Exit For
                End If
            Next
            If Not IsLocal Then
                ' A customer from elsewhere is copied into a new Customer owned by this company,
                ' with an empty ProgramSet, and added to Customers. The copy, not the original,
                ' receives the program.
                Dim eCus As Customer = GetCustomer(Cus)
                myCus = New Customer
                myCus.ID = eCus.ID
                myCus.Company = Me
                myCus.ChineseName = eCus.ChineseName
                myCus.EnglishName = eCus.EnglishName
                myCus.Logo = eCus.Logo
                myCus.Remark = eCus.Remark
                myCus.Programs = New ProgramSet
                Customers.Add(myCus)
            End If
            nPm.Customer = myCus
            myCus.Programs.Add(nPm)
        End If
        ' The caller gets the same value DC.Insert returned, so zero or less signals that nothing
        ' was added in memory.
        Return i
    End Function
    Public Sub Program_Update(ByVal P As Program, ByVal PName As String, ByVal Phrase As ProgramPhrase, ByVal Start As Date, ByVal Manager As Integer, ByVal Remark As String)
        ' Writes the database row first and then copies the same values onto the in-memory
        ' Program, so both stay in step once the update returns.
        DC.Update("Program", "Program_Name,Program_Phrase,Start_Date,Manager,Remark", New Object() {PName, Phrase, Start, Manager, Remark}, "Program_ID", P.ID)
        P.Name = PName
        P.Phrase = Phrase
        P.StartDate = Start
        P.Manager = Manager
        P.Remark = Remark
    End Sub
    ''' <summary>
    ''' Inserts a customer and stores its logo in one transaction. It returns the new Customer added
    ''' to this company's set, or Nothing after a rollback.
    ''' </summary>
    Public Function Customer_New(ByVal En As String, ByVal Cn As String, ByVal Web As String, ByVal R As String, ByVal Logo As Image) As Customer
        DC.Connection.Open()
        Dim ts As SqlClient.SqlTransaction = DC.Connection.BeginTransaction
        ' This local ID shadows the ID property inside the method, so it holds the new
        ' Customer_ID.
        Dim ID As Integer
        Try
            ' Company_ID is taken from the global company object's ID, not from Me.ID.
            ID = DC.T_GetRow(ts, "Insert Into Customer (Customer_Chinese_Name,Customer_English_Name,Customer_WebSite, Customer_Remark,Company_ID)" &
                                 " Values ('" & DC.Y(Cn) & "','" & DC.Y(En) & "','" & DC.Y(Web) & "','" & DC.Y(R) & "'," & RALDATEC.ID & "); Select Scope_Identity() As I")("I")
            Dim ImgBuffer As Byte()
            Dim MI As MemoryStream = New MemoryStream()
            ' The logo is stored as JPEG bytes. A Logo of Nothing throws here, and the whole
            ' insert is rolled back.
            Logo.Save(MI, System.Drawing.Imaging.ImageFormat.Jpeg)
            ReDim ImgBuffer(MI.Length - 1)
            ImgBuffer = MI.ToArray()
            Dim C As New SqlClient.SqlCommand
            C.Connection = ts.Connection
            ' The image bytes go through an SqlParameter of type Image, and the command is bound
            ' to the same transaction as the insert.
            C.Parameters.Add(New SqlClient.SqlParameter("@Logo", SqlDbType.Image))
            C.Parameters("@Logo").Value = ImgBuffer
            C.CommandText = "Update Customer Set Customer_Logo=@logo Where Customer_ID=" & ID
            C.Transaction = ts
            C.ExecuteNonQuery()
            Dim nc As New Customer
            nc.ID = ID
            nc.Logo = Logo
            nc.Company = Me
            nc.EnglishName = En
            nc.ChineseName = Cn
            nc.WebSite = Web
            nc.Remark = R
            nc.Programs = New ProgramSet
            ' The customer is added to the in-memory set before the commit.
            Me.Customers.Add(nc)
            Customer_New = nc
            ts.Commit()
            MI.Close()
            MI.Dispose()
        Catch ex As Exception
            ' A failure anywhere, including the logo update, undoes the Customer insert as well.
            ts.Rollback()
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Customer_New = Nothing
        Finally
            DC.Connection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Creates a product inside one transaction, along one of three paths. The first path creates a
    ''' new item, item version and parts-list table. The second reuses material M and creates a new
    ''' parts-list table. The third, when Exist_P_ID is non-zero, reuses M and shares the parts-list
    ''' table of an existing product. Returns True only after the commit.
    ''' </summary>
    Public Shared Function Product_New(ByVal P As Product, ByVal M As Material, ByVal Exist_P_ID As Long) As Boolean
        Product_New = False
        DC.Connection.Open()
        Dim ts As SqlClient.SqlTransaction = DC.Connection.BeginTransaction
        Try
            Dim Sql As String
            If Not P.Use_Exist_Product Then
                ' Item_ID, Package_ID and MPT_ID start at 0 because the item does not exist yet.
                ' Item_ID is back-filled once the Item row has been inserted.
                Sql = "Insert Into Product (Program_ID,Product_Chinese_Name,Product_English_Name,Product_PartNo,Product_Description,Product_DrawNo,Product_Customer_DrawNo,Product_Version,Item_ID,Package_ID,MPT_ID,Use_Exist_Product)" &
                    " Values (" & P.Program.ID & ",'" & DC.Y(P.Name) & "','" & DC.Y(P.EnglishName) & "','" & DC.Y(P.PartNo) & "','" & DC.Y(P.Description) & "','" &
                    DC.Y(P.DrawNo) & "','" & DC.Y(P.CustomerDrawNo) & "','" & DC.Y(P.CurrentVersion.Version) & "',0,0,0,0)"
                ' The product must exist first, because the Item insert needs it as
                ' Item_Product_ID.
                P.ID = CLng(DC.T_GetRow(ts, Sql & "; Select Scope_Identity() AS ID")("ID"))
                M.Product_ID = P.ID
                Sql = "Insert Into Item (Item,Item_DrawNo,Item_Name,Item_Product_ID,Item_English_Name,Item_Specification,Item_Spec2,Item_Version,Item_Type_ID,Item_Color,Item_Material," &
                      " Item_Unit,Item_Unit2,Item_Unit_Exchange,Item_Make_Buy,Warehouse_ID,Item_Remark,Company_ID)" &
                      " Values ('" & DC.Y(M.Item) & "','" & DC.Y(M.DrawNo) & "','" & DC.Y(M.Name) & "'," & M.Product_ID & ",'" & DC.Y(M.EnglishName) & "','" & DC.Y(M.Specification) & "','" & DC.Y(M.Spec2) & "','" & DC.Y(M.Version) &
                      "'," & M.Type & ",'" & DC.Y(M.Color) & "','" & DC.Y(M.Material) & "','" & DC.Y(M.Unit) & "','" & DC.Y(M.Unit2) & "'," & M.UnitExchange & ",'" & DC.Y(M.MB) & "'," & M.WareHouse.ID & ",'" & DC.Y(M.Remark) & "'," & M.Company_ID & ")"
                Dim LID As Long = CLng(DC.T_GetRow(ts, Sql & "; Select Scope_Identity() As ID")("ID"))
                M.ID = LID
                P.Material = M
                ' Links the new item to M's warehouse through a W_Item row.
                Sql = "Insert Into W_Item (Warehouse_ID,Item_ID) Values (" & M.WareHouse.ID & "," & LID & ")"
                DC.ExecuteNonQuery(ts, Sql)
                Sql = "Update Product Set Item_ID=" & M.ID & " Where Product_ID=" & P.ID
                DC.T_ExecuteNonQuery(ts, Sql)
                ' The item version's effective date is the server's GetDate(). Its ID is then
                ' back-filled into Item.IV_ID and copied to the product's current version.
                Sql = "Insert Into Item_Version (Item_ID,Item_Version,IV_EffectiveDate) Values (" & LID & ",'" & M.Version & "',GetDate())"
                M.IV_ID = CInt(DC.T_GetRow(ts, Sql & "; Select Scope_Identity() As ID")("ID"))
                Sql = "Update Item Set IV_ID=" & M.IV_ID & " Where Item_ID=" & M.ID
                DC.T_ExecuteNonQuery(ts, Sql)
                P.CurrentVersion.IV_ID = M.IV_ID
                P.Version = P.CurrentVersion.Version

                ' The parts-list table is named after product ID and version. Product 12 at
                ' version A gives PS_12_A; if that exists, PS_12_A_1, PS_12_A_2 and so on are
                ' tried until a free name is found.
                Dim PST As String = "PS_" & P.ID & "_" & P.Version
                If DC.Check_Table_Exist(ts, PST) Then
                    Dim i As Integer = 1
                    Do While DC.Check_Table_Exist(ts, PST & "_" & i)
                        i = i + 1
                    Loop
                    PST = PST & "_" & i
                End If
                P.CurrentVersion.PS_Table = PST
                ' The PS_Version row is inserted before the table and its triggers, because the
                ' trigger texts need its new PS_ID.
                Sql = "Insert Into PS_Version (Product_ID, PS_Version, IV_ID, PS_Table, PS_EffectiveDate,Version_Description)" &
                    " Values (" & P.ID & ",'" & DC.Y(P.CurrentVersion.Version) & "'," & P.CurrentVersion.IV_ID & ",'" & DC.Y(P.CurrentVersion.PS_Table) & "','" & P.CurrentVersion.EffectiveDate & "','" & DC.Y(P.CurrentVersion.Description) & "')"
                Dim M_PS As Long = DC.T_GetRow(ts, Sql & "; Select Scope_Identity() As ID")("ID")

                ' Every parts-list table gets the same column layout, and Update_PS_Function
                ' selects a subset of those columns.
                Sql = "Create Table [" & P.CurrentVersion.PS_Table & "] (ID int IDENTITY(1,1) Primary Key, ParentRowID int, PIV_ID int, CIV_ID int, Quantity real,OrderID smallint,Remark Text, Unit nvarchar(10), Unit2 nvarchar(10),UnitExchange float,Qty2 real)"
                DC.T_ExecuteNonQuery(ts, Sql)

                Dim PT As String = P.CurrentVersion.PS_Table
                ' Each trigger script comes from a resource with #TableName, and for three of them
                ' #PS_ID, replaced by this table's values. The Drop script runs first.
                Sql = My.Resources.TR_PS_Drop.Replace("#TableName", PT)
                DC.T_ExecuteNonQuery(ts, Sql)
                Dim TR_I As String = My.Resources.TR_PS_Insert.Replace("#TableName", PT)
                TR_I = TR_I.Replace("#PS_ID", M_PS)
                DC.T_ExecuteNonQuery(ts, TR_I)
                Dim TR_U As String = My.Resources.TR_PS_Update.Replace("#TableName", PT)
                TR_U = TR_U.Replace("#PS_ID", M_PS)
                DC.T_ExecuteNonQuery(ts, TR_U)
                Dim TR_D As String = My.Resources.TR_PS_Delete.Replace("#TableName", PT)
                TR_D = TR_D.Replace("#PS_ID", M_PS)
                DC.T_ExecuteNonQuery(ts, TR_D)

                ' Regenerates dbo.PS inside the same transaction so that it includes the new
                ' table. It must follow the PS_Version insert, which it reads.
                Update_PS_Function(ts)

            Else
                ' Reusing existing material M: the product points at M.ID, with Use_Exist_Product
                ' set to 1, and takes M's item version, but still gets a parts-list table of its
                ' own.
                If Exist_P_ID = 0 Then
                    Sql = "Insert Into Product (Program_ID,Product_Chinese_Name,Product_English_Name,Product_PartNo,Product_Description,Product_DrawNo,Product_Customer_DrawNo,Product_Version,Item_ID,Package_ID,MPT_ID,Use_Exist_Product)" &
                  " Values (" & P.Program.ID & ",'" & DC.Y(P.Name) & "','" & DC.Y(P.EnglishName) & "','" & DC.Y(P.PartNo) & "','" & DC.Y(P.Description) & "','" &
                  DC.Y(P.DrawNo) & "','" & DC.Y(P.CustomerDrawNo) & "','" & DC.Y(P.CurrentVersion.Version) & "'," & M.ID & ",0,0,1)"
                    P.ID = DC.GetRow(ts, Sql & "; Select Scope_Identity() AS ID")("ID")
                    P.CurrentVersion.IV_ID = M.IV_ID
                    P.Version = P.CurrentVersion.Version
                    Dim PST As String = "PS_" & P.ID & "_" & P.Version
                    If DC.Check_Table_Exist(ts, PST) Then
                        Dim i As Integer = 1
                        Do While DC.Check_Table_Exist(ts, PST & "_" & i)
                            i = i + 1
                        Loop
                        PST = PST & "_" & i
                    End If
                    P.CurrentVersion.PS_Table = PST
                    Sql = "Insert Into PS_Version (Product_ID, PS_Version, IV_ID, PS_Table, PS_EffectiveDate,Version_Description)" &
                        " Values (" & P.ID & ",'" & DC.Y(P.CurrentVersion.Version) & "'," & P.CurrentVersion.IV_ID & ",'" & DC.Y(P.CurrentVersion.PS_Table) & "','" & P.CurrentVersion.EffectiveDate & "','" & DC.Y(P.CurrentVersion.Description) & "')"
                    Dim M_PS As Long = DC.T_GetRow(ts, Sql & "; Select Scope_Identity() As ID")("ID")
                    Sql = "Create Table [" & P.CurrentVersion.PS_Table & "] (ID int IDENTITY(1,1) Primary Key, ParentRowID int, PIV_ID int, CIV_ID int, Quantity real,OrderID smallint,Remark Text, Unit nvarchar(10), Unit2 nvarchar(10),UnitExchange float,Qty2 real)"
                    DC.T_ExecuteNonQuery(ts, Sql)
                    Dim PT As String = P.CurrentVersion.PS_Table
                    Sql = My.Resources.TR_PS_Drop.Replace("#TableName", PT)
                    DC.T_ExecuteNonQuery(ts, Sql)
                    Dim TR_I As String = My.Resources.TR_PS_Insert.Replace("#TableName", PT)
                    TR_I = TR_I.Replace("#PS_ID", M_PS)
                    DC.T_ExecuteNonQuery(ts, TR_I)
                    Dim TR_U As String = My.Resources.TR_PS_Update.Replace("#TableName", PT)
                    TR_U = TR_U.Replace("#PS_ID", M_PS)
                    DC.T_ExecuteNonQuery(ts, TR_U)
                    Dim TR_D As String = My.Resources.TR_PS_Delete.Replace("#TableName", PT)
                    TR_D = TR_D.Replace("#PS_ID", M_PS)
                    DC.T_ExecuteNonQuery(ts, TR_D)

                    Update_PS_Function(ts)
                Else
                    ' Sharing another product's parts list: only Product and PS_Version rows are
                    ' written, and PS_Table names the existing product's table. No table or
                    ' trigger is created.
                    Sql = "Insert Into Product (Program_ID,Product_Chinese_Name,Product_English_Name,Product_PartNo,Product_Description,Product_DrawNo,Product_Customer_DrawNo,Product_Version,Item_ID,Package_ID,MPT_ID,Use_Exist_Product)" &
                      " Values (" & P.Program.ID & ",'" & DC.Y(P.Name) & "','" & DC.Y(P.EnglishName) & "','" & DC.Y(P.PartNo) & "','" & DC.Y(P.Description) & "','" &
                      DC.Y(P.DrawNo) & "','" & DC.Y(P.CustomerDrawNo) & "','" & DC.Y(P.CurrentVersion.Version) & "'," & M.ID & ",0,0,1)"
                    P.ID = DC.T_GetRow(ts, Sql & "; Select Scope_Identity() AS ID")("ID")
                    P.CurrentVersion.IV_ID = M.IV_ID
                    P.Version = P.CurrentVersion.Version
                    ' The existing product must have a PS_Version for M.IV_ID. Otherwise Rows(0)
                    ' throws and the whole product insert is rolled back.
                    Dim Dt As DataTable = DC.T_GetTable(ts, "Select PS_Table From PS_Version Inner Join Product On PS_Version.Product_ID=Product.Product_ID Where Product.Product_ID=" & Exist_P_ID & " And IV_ID=" & M.IV_ID)
                    P.CurrentVersion.PS_Table = Dt.Rows(0)("PS_Table")
                    Sql = "Insert Into PS_Version (Product_ID, PS_Version, IV_ID, PS_Table, PS_EffectiveDate,Version_Description)" &
                        " Values (" & P.ID & ",'" & DC.Y(P.CurrentVersion.Version) & "'," & P.CurrentVersion.IV_ID & ",'" & DC.Y(P.CurrentVersion.PS_Table) & "','" & P.CurrentVersion.EffectiveDate & "','" & DC.Y(P.CurrentVersion.Description) & "')"
                    DC.T_ExecuteNonQuery(ts, Sql)
                End If
            End If
            ' The result turns True only after the commit. Any exception rolls back every insert
            ' and table creation of the path taken.
            ts.Commit()
            Product_New = True
        Catch ex As Exception
            ts.Rollback()
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Product_New = False
        Finally
            DC.Connection.Close()
        End Try
    End Function
    Public Shared Sub Update_PS_Function(ByVal T As SqlClient.SqlTransaction)
        Dim SQL As String = "--使用穷举法，实现输入表名称字符串，来获得Ps表，此表仅用于读取数据，不能写入数据" & vbCrLf
        ' ALTER requires dbo.PS to exist already. The whole function body is rebuilt from the
        ' current PS_Version rows each time.
        SQL += "ALTER  FUNCTION [dbo].[PS] (@Table nvarchar(20))  " & vbCrLf
        SQL += "RETURNS @PS Table" & vbCrLf
        SQL += "(ID int,ParentRowID int, PIV_ID int,CIV_ID int, Quantity real, OrderID smallint,Remark ntext)" & vbCrLf
        SQL += "As" & vbCrLf
        SQL += "BEGIN " & vbCrLf
        ' A version without a parts-list table (NewPS_Version leaves its name empty) has no branch.
        Dim dt As DataTable = DC.GetTable(T, "Select * From PS_Version Where PS_Table<>''")
        For i As Integer = 0 To dt.Rows.Count - 1
            ' One If branch per version. Two rows naming PS_12_A and PS_13_B give two branches,
            ' and a @Table value matching neither returns an empty @PS.
            SQL += "If @Table='" & dt.Rows(i)("PS_Table") & "' Insert Into @PS Select [ID],ParentRowID,PIV_ID,CIV_ID,Quantity,OrderID,Remark From [" & dt.Rows(i)("PS_Table") & "]" & vbCrLf
        Next
        SQL += "Return" & vbCrLf
        SQL += "End" & vbCrLf
        DC.ExecuteNonQuery(T, SQL)
    End Sub
    Public Shared Function MoveOrg(ByVal DesCom As Company, ByVal OOrg As Org) As Boolean
        ' Moves an org to the root of the target company by setting its PID to 0. Only database
        ' rows change; the in-memory Orgs trees are not updated.
        MoveOrg = True
        DC.Connection.Open()
        Dim ts As SqlClient.SqlTransaction = DC.Connection.BeginTransaction
        Try
            Dim Sql As String = "Update Org Set Company_ID=" & DesCom.ID & ",PID=0 Where ID=" & OOrg.ID
            DC.ExecuteNonQuery(ts, Sql)
            ' Is compares object references, so the department's Company_ID changes only when
            ' OOrg.Company is a different instance from DesCom.
            If OOrg.Company Is DesCom = False Then
                Sql = "Update Department Set Company_ID=" & DesCom.ID & " Where Department_ID=" & OOrg.Child.ID
                DC.ExecuteNonQuery(ts, Sql)
            End If
            ts.Commit()
            MoveOrg = True
        Catch ex As Exception
            ts.Rollback()
            ' Any failure rolls back both updates and reports False without a message.
            MoveOrg = False
        Finally
            DC.Connection.Close()
        End Try
    End Function
    Public Shared Function MoveOrg(ByVal DesOrg As Org, ByVal OOrg As Org) As Boolean
        MoveOrg = True
        DC.Connection.Open()
        Dim ts As SqlClient.SqlTransaction = DC.Connection.BeginTransaction
        Try
            ' Re-parents under the destination org's child department, whose ID goes into PID, and
            ' moves the org to that department's company.
            Dim Sql As String = "Update Org Set Company_ID=" & DesOrg.Company.ID & ",PID=" & DesOrg.Child.ID & " Where ID=" & OOrg.ID
            DC.ExecuteNonQuery(ts, Sql)
            ' As in the other overload, the Department row follows only when the companies are
            ' different instances.
            If OOrg.Company Is DesOrg.Company = False Then
                Sql = "Update Department Set Company_ID=" & DesOrg.Company.ID & " Where Department_ID=" & OOrg.Child.ID
                DC.ExecuteNonQuery(ts, Sql)
            End If
            ts.Commit()
            MoveOrg = True
        Catch ex As Exception
            ts.Rollback()
            MoveOrg = False
        Finally
            DC.Connection.Close()
        End Try
    End Function
    Public Shared Function Item_Convert_ID_To_Name(ByVal Item_ID As Long) As String
        ' IDs of zero or less give an empty string without a query.
        If Item_ID <= 0 Then Return ""
        ' The name is built as code, name and Spec2 separated by spaces, so item A100 named Bolt
        ' with Spec2 M6 reads "A100 Bolt M6". A null Spec2 becomes an empty string.
        Dim Sql As String = "Select Item+' '+Item_Name+' '+isnull(Item_Spec2,'') As Name From Item Where Item_ID=" & Item_ID
        Return DC.GetRow(Sql)("Name")
    End Function
    Public Shared Function PS_Convert_ID_To_Name(ByVal PS_ID As Integer) As String
        ' IDs of zero or less give an empty string. Otherwise the result is the product's abb and
        ' the version joined by a space.
        If PS_ID <= 0 Then Return ""
        Dim Sql As String = "select abb + ' ' + ps_version.ps_version as name" & _
                            " from ps_version" & _
                            " inner join product on product.product_id=ps_version.product_id" & _
                            " where ps_version.ps_id=" & PS_ID
        Return DC.GetRow(Sql)("name")
    End Function
    Public Shared Sub ComboBox_New_Item(ByVal cbo As ComboBox)
        ' Blank or whitespace-only text is ignored.
        If cbo.Text.Trim = "" Then Exit Sub
        Dim nItem As String = cbo.Text.Trim
        Dim found As Boolean = False
        ' Scans every entry, so a match anywhere in the list prevents the add. The trimmed text is
        ' added once at most.
        For Each obj As String In cbo.Items
            If nItem = obj Then
                found = True
            End If
        Next
        If found = False Then
            cbo.Items.Add(nItem)
        End If
    End Sub
    ''' <summary>
    ''' Builds one SELECT per active part-ledger book (Ac_Book_Type.零部件帐) of every business unit of
    ''' this company, joined with UNION, for today's entries.
    ''' </summary>
    Public Function db_Get_Today_Part_Ac() As DataTable
        Dim Sql As String = ""
        For iBu As Integer = 1 To Bus.Count
            Dim bu As Bu = Bus(iBu)
            For iAc As Integer = 0 To bu.Ac_Books.Count - 1
                Dim Ac As Ac_Book = bu.Ac_Books(iAc)
                ' Only the today queries also require Active; the multi-day overloads include
                ' inactive part books as well.
                If Ac.Ac_Type = Ac_Book_Type.零部件帐 And Ac.Active = True Then
                    ' The book name becomes the first column, so rows from different books stay
                    ' distinguishable after the union. Lot and item-version joins are inner joins,
                    ' so entries without a matching lot or version are left out.
                    Dim Cel As String = "Select '" & Ac.Name & "' As 帐,Ac_Date As 日期,dbo.get_IO(Ac_IO) as [出/入库],dbo.Get_Title(Ac_Title_ID) As 科目,Item.Item_ID,Item.Item As 物料编码,Item.Item_Name As 物料,Item.Item_Spec2 As 规格" &
                        ",Ac_Quantity As 数量, Ac_Unit As 单位,Ac_Left as 结存,Lot.LotNo 批次" &
                        ",Ac_Entity_Name As 发生方,Ac_RecordNo As 单据号,Cast(Ac_Remark As nvarchar(200)) As 备注 " &
                        " From  " & Ac.Ac_Table & " Inner Join Item_Version On Item_Version.IV_ID=" & Ac.Ac_Table & ".IV_ID " &
                        " Inner Join Item On Item.Item_ID=Item_Version.Item_ID " &
                        " Inner Join Lot On Lot.LotID=" & Ac.Ac_Table & ".LotID " &
                        " Where Ac_Date='" & Today & "' "
                    ' The first select starts the string and later ones are appended with UNION.
                    ' When no book qualifies, the string stays empty and that empty text is what
                    ' reaches DC.GetTable.
                    If Sql = "" Then
                        Sql = Cel
                    Else
                        Sql += " Union " & Cel
                    End If
                End If
            Next
        Next
        Return DC.GetTable(Sql, True)
    End Function
    Public Function db_Get_Today_Part_Ac(ByVal Filter As String) As DataTable
        Dim Sql As String = ""
        For iBu As Integer = 1 To Bus.Count
            Dim bu As Bu = Bus(iBu)
            For iAc As Integer = 0 To bu.Ac_Books.Count - 1
                Dim Ac As Ac_Book = bu.Ac_Books(iAc)
                If Ac.Ac_Type = Ac_Book_Type.零部件帐 And Ac.Active = True Then
                    ' Same query as the unfiltered overload, with the condition that
                    ' DC.SQL_MakeUp_Multi_Filter builds from Filter, over the listed text columns
                    ' and Item.Item_ID, added with And.
                    Dim Cel As String = "Select '" & Ac.Name & "' As 帐,Ac_Date As 日期,dbo.get_IO(Ac_IO) as [出/入库],dbo.Get_Title(Ac_Title_ID) As 科目,Item.Item_ID,Item.Item As 物料编码,Item.Item_Name As 物料,Item.Item_Spec2 As 规格" &
                        ",Ac_Quantity As 数量, Ac_Unit As 单位,Ac_Left as 结存,Lot.LotNo 批次" &
                        ",Ac_Entity_Name As 发生方,Ac_RecordNo As 单据号,Cast(Ac_Remark As nvarchar(200)) As 备注 " &
                        " From  " & Ac.Ac_Table & " Inner Join Item_Version On Item_Version.IV_ID=" & Ac.Ac_Table & ".IV_ID " &
                        " Inner Join Item On Item.Item_ID=Item_Version.Item_ID " &
                        " Inner Join Lot On Lot.LotID=" & Ac.Ac_Table & ".LotID " &
                        " Where Ac_Date='" & Today & "' And " & DC.SQL_MakeUp_Multi_Filter("'" & Ac.Name & "',Item.Item,Item.Item_Name,Item.Item_Spec2,Lot.LotNo,Ac_RecordNo,Ac_Entity_Name,Cast(Ac_Remark As nvarchar(200))", "Item.Item_ID", Filter)
                    If Sql = "" Then
                        Sql = Cel
                    Else
                        Sql += " Union " & Cel
                    End If
                End If
            Next
        Next
        Return DC.GetTable(Sql, True)
    End Function
    Public Function db_Get_7_Days_Part_Ac() As DataTable
        Dim Sql As String = ""
        For iBu As Integer = 1 To Bus.Count
            Dim bu As Bu = Bus(iBu)
            For iAc As Integer = 0 To bu.Ac_Books.Count - 1
                Dim Ac As Ac_Book = bu.Ac_Books(iAc)
                If Ac.Ac_Type = Ac_Book_Type.零部件帐 Then
                    ' DateDiff in days of 7 or less keeps today and the seven days before it. With
                    ' today as day 10, day 3 gives 7 and is kept, while day 2 gives 8 and is
                    ' dropped. Later dates give negative values and are kept too.
                    Dim Cel As String = "Select '" & Ac.Name & "' As 帐,Ac_Date As 日期,dbo.get_IO(Ac_IO) as [出/入库],dbo.Get_Title(Ac_Title_ID) As 科目,Item.Item_ID,Item.Item As 物料编码,Item.Item_Name As 物料,Item.Item_Spec2 As 规格" &
                        ",Ac_Quantity As 数量, Ac_Unit As 单位,Ac_Left as 结存,Lot.LotNo 批次" &
                        ",Ac_Entity_Name As 发生方,Ac_RecordNo As 单据号,Cast(Ac_Remark As nvarchar(200)) As 备注 " &
                        " From  " & Ac.Ac_Table & " Inner Join Item_Version On Item_Version.IV_ID=" & Ac.Ac_Table & ".IV_ID " &
                        " Inner Join Item On Item.Item_ID=Item_Version.Item_ID " &
                        " Inner Join Lot On Lot.LotID=" & Ac.Ac_Table & ".LotID " &
                        " Where Datediff(day,Ac_Date,'" & Today & "')<=7 "
                    If Sql = "" Then
                        Sql = Cel
                    Else
                        Sql += " Union " & Cel
                    End If
                End If
            Next
        Next
        Return DC.GetTable(Sql, True)
    End Function
    Public Function db_Get_7_Days_Part_Ac(ByVal Filter As String) As DataTable
        Dim Sql As String = ""
        For iBu As Integer = 1 To Bus.Count
            Dim bu As Bu = Bus(iBu)
            For iAc As Integer = 0 To bu.Ac_Books.Count - 1
                Dim Ac As Ac_Book = bu.Ac_Books(iAc)
                If Ac.Ac_Type = Ac_Book_Type.零部件帐 Then
                    ' Seven-day window of the overload above, narrowed by the filter condition.
                    Dim Cel As String = "Select '" & Ac.Name & "' As 帐,Ac_Date As 日期,dbo.get_IO(Ac_IO) as [出/入库],dbo.Get_Title(Ac_Title_ID) As 科目,Item.Item_ID,Item.Item As 物料编码,Item.Item_Name As 物料,Item.Item_Spec2 As 规格" &
                        ",Ac_Quantity As 数量, Ac_Unit As 单位,Ac_Left as 结存,Lot.LotNo 批次" &
                        ",Ac_Entity_Name As 发生方,Ac_RecordNo As 单据号,Cast(Ac_Remark As nvarchar(200)) As 备注 " &
                        " From  " & Ac.Ac_Table & " Inner Join Item_Version On Item_Version.IV_ID=" & Ac.Ac_Table & ".IV_ID " &
                        " Inner Join Item On Item.Item_ID=Item_Version.Item_ID " &
                        " Inner Join Lot On Lot.LotID=" & Ac.Ac_Table & ".LotID " &
                        " Where Datediff(day,Ac_Date,'" & Today & "')<=7 And " & DC.SQL_MakeUp_Multi_Filter("'" & Ac.Name & "',Item.Item,Item.Item_Name,Item.Item_Spec2,Lot.LotNo,Ac_RecordNo,Ac_Entity_Name,Cast(Ac_Remark As nvarchar(200))", "Item.Item_ID", Filter)
                    If Sql = "" Then
                        Sql = Cel
                    Else
                        Sql += " Union " & Cel
                    End If
                End If
            Next
        Next
        Return DC.GetTable(Sql, True)
    End Function
    Public Function db_Get_30_Days_Part_Ac() As DataTable
        Dim Sql As String = ""
        For iBu As Integer = 1 To Bus.Count
            Dim bu As Bu = Bus(iBu)
            For iAc As Integer = 0 To bu.Ac_Books.Count - 1
                Dim Ac As Ac_Book = bu.Ac_Books(iAc)
                If Ac.Ac_Type = Ac_Book_Type.零部件帐 Then
                    ' Same window rule with 30 days: entries whose date lies 30 or fewer days
                    ' before today are kept.
                    Dim Cel As String = "Select '" & Ac.Name & "' As 帐,Ac_Date As 日期,dbo.get_IO(Ac_IO) as [出/入库],dbo.Get_Title(Ac_Title_ID) As 科目,Item.Item_ID,Item.Item As 物料编码,Item.Item_Name As 物料,Item.Item_Spec2 As 规格" &
                        ",Ac_Quantity As 数量, Ac_Unit As 单位,Ac_Left as 结存,Lot.LotNo 批次" &
                        ",Ac_Entity_Name As 发生方,Ac_RecordNo As 单据号,Cast(Ac_Remark As nvarchar(200)) As 备注 " &
                        " From  " & Ac.Ac_Table & " Inner Join Item_Version On Item_Version.IV_ID=" & Ac.Ac_Table & ".IV_ID " &
                        " Inner Join Item On Item.Item_ID=Item_Version.Item_ID " &
                        " Inner Join Lot On Lot.LotID=" & Ac.Ac_Table & ".LotID " &
                        " Where Datediff(day,Ac_Date,'" & Today & "')<=30 "
                    If Sql = "" Then
                        Sql = Cel
                    Else
                        Sql += " Union " & Cel
                    End If
                End If
            Next
        Next
        Return DC.GetTable(Sql, True)
    End Function
    Public Function db_Get_30_Days_Part_Ac(ByVal Filter As String) As DataTable
        Dim Sql As String = ""
        For iBu As Integer = 1 To Bus.Count
            Dim bu As Bu = Bus(iBu)
            For iAc As Integer = 0 To bu.Ac_Books.Count - 1
                Dim Ac As Ac_Book = bu.Ac_Books(iAc)
                If Ac.Ac_Type = Ac_Book_Type.零部件帐 Then
                    ' Thirty-day window narrowed by the filter condition.
                    Dim Cel As String = "Select '" & Ac.Name & "' As 帐,Ac_Date As 日期,dbo.get_IO(Ac_IO) as [出/入库],dbo.Get_Title(Ac_Title_ID) As 科目,Item.Item_ID,Item.Item As 物料编码,Item.Item_Name As 物料,Item.Item_Spec2 As 规格" &
                        ",Ac_Quantity As 数量, Ac_Unit As 单位,Ac_Left as 结存,Lot.LotNo 批次" &
                        ",Ac_Entity_Name As 发生方,Ac_RecordNo As 单据号,Cast(Ac_Remark As nvarchar(200)) As 备注 " &
                        " From  " & Ac.Ac_Table & " Inner Join Item_Version On Item_Version.IV_ID=" & Ac.Ac_Table & ".IV_ID " &
                        " Inner Join Item On Item.Item_ID=Item_Version.Item_ID " &
                        " Inner Join Lot On Lot.LotID=" & Ac.Ac_Table & ".LotID " &
                        " Where Datediff(day,Ac_Date,'" & Today & "')<=30 And " & DC.SQL_MakeUp_Multi_Filter("'" & Ac.Name & "',Item.Item,Item.Item_Name,Item.Item_Spec2,Lot.LotNo,Ac_RecordNo,Ac_Entity_Name,Cast(Ac_Remark As nvarchar(200))", "Item.Item_ID", Filter)
                    If Sql = "" Then
                        Sql = Cel
                    Else
                        Sql += " Union " & Cel
                    End If
                End If
            Next
        Next
        Return DC.GetTable(Sql, True)
    End Function
    Public Function db_Get_60_Days_Part_Ac() As DataTable
        Dim Sql As String = ""
        For iBu As Integer = 1 To Bus.Count
            Dim bu As Bu = Bus(iBu)
            For iAc As Integer = 0 To bu.Ac_Books.Count - 1
                Dim Ac As Ac_Book = bu.Ac_Books(iAc)
                If Ac.Ac_Type = Ac_Book_Type.零部件帐 Then
                    ' Same window rule with 60 days.
                    Dim Cel As String = "Select '" & Ac.Name & "' As 帐,Ac_Date As 日期,dbo.get_IO(Ac_IO) as [出/入库],dbo.Get_Title(Ac_Title_ID) As 科目,Item.Item_ID,Item.Item As 物料编码,Item.Item_Name As 物料,Item.Item_Spec2 As 规格" &
                        ",Ac_Quantity As 数量, Ac_Unit As 单位,Ac_Left as 结存,Lot.LotNo 批次" &
                        ",Ac_Entity_Name As 发生方,Ac_RecordNo As 单据号,Cast(Ac_Remark As nvarchar(200)) As 备注 " &
                        " From  " & Ac.Ac_Table & " Inner Join Item_Version On Item_Version.IV_ID=" & Ac.Ac_Table & ".IV_ID " &
                        " Inner Join Item On Item.Item_ID=Item_Version.Item_ID " &
                        " Inner Join Lot On Lot.LotID=" & Ac.Ac_Table & ".LotID " &
                        " Where Datediff(day,Ac_Date,'" & Today & "')<=60 "
                    If Sql = "" Then
                        Sql = Cel
                    Else
                        Sql += " Union " & Cel
                    End If
                End If
            Next
        Next
        Return DC.GetTable(Sql, True)
    End Function
    Public Function db_Get_60_Days_Part_Ac(ByVal Filter As String) As DataTable
        Dim Sql As String = ""
        For iBu As Integer = 1 To Bus.Count
            Dim bu As Bu = Bus(iBu)
            For iAc As Integer = 0 To bu.Ac_Books.Count - 1
                Dim Ac As Ac_Book = bu.Ac_Books(iAc)
                If Ac.Ac_Type = Ac_Book_Type.零部件帐 Then
                    ' Sixty-day window narrowed by the filter condition.
                    Dim Cel As String = "Select '" & Ac.Name & "' As 帐,Ac_Date As 日期,dbo.get_IO(Ac_IO) as [出/入库],dbo.Get_Title(Ac_Title_ID) As 科目,Item.Item_ID,Item.Item As 物料编码,Item.Item_Name As 物料,Item.Item_Spec2 As 规格" &
                        ",Ac_Quantity As 数量, Ac_Unit As 单位,Ac_Left as 结存,Lot.LotNo 批次" &
                        ",Ac_Entity_Name As 发生方,Ac_RecordNo As 单据号,Cast(Ac_Remark As nvarchar(200)) As 备注 " &
                        " From  " & Ac.Ac_Table & " Inner Join Item_Version On Item_Version.IV_ID=" & Ac.Ac_Table & ".IV_ID " &
                        " Inner Join Item On Item.Item_ID=Item_Version.Item_ID " &
                        " Inner Join Lot On Lot.LotID=" & Ac.Ac_Table & ".LotID " &
                        " Where Datediff(day,Ac_Date,'" & Today & "')<=60 And " & DC.SQL_MakeUp_Multi_Filter("'" & Ac.Name & "',Item.Item,Item.Item_Name,Item.Item_Spec2,Lot.LotNo,Ac_RecordNo,Ac_Entity_Name,Cast(Ac_Remark As nvarchar(200))", "Item.Item_ID", Filter)
                    If Sql = "" Then
                        Sql = Cel
                    Else
                        Sql += " Union " & Cel
                    End If
                End If
            Next
        Next
        Return DC.GetTable(Sql, True)
    End Function
    Public Function db_Get_Month_Purchase_Ac(ByVal Dx As DateTime) As DataTable
        ' The calendar year and month of Dx select the entries, so any day within the month gives
        ' the same result.
        Dim nYear As Integer = Year(Dx)
        Dim nMonth As Integer = Month(Dx)
        Dim Sql As String = ""
        For iBu As Integer = 1 To Bus.Count
            Dim bu As Bu = Bus(iBu)
            For iAc As Integer = 0 To bu.Ac_Books.Count - 1
                Dim Ac As Ac_Book = bu.Ac_Books(iAc)
                If Ac.Ac_Type = Ac_Book_Type.零部件帐 Then
                    Dim Cel As String = "Select '" & Ac.Name & "' As 帐,Ac_Date As 日期,dbo.get_IO(Ac_IO) as [出/入库],dbo.Get_Title(Ac_Title_ID) As 科目,Item.Item_ID,Item.Item As 物料编码,Item.Item_Name As 物料,Item.Item_Spec2 As 规格" &
                        ",Ac_Quantity As 数量, Ac_Unit As 单位,Ac_Left as 结存,Lot.LotNo 批次" &
                        ",Ac_Entity_Name As 发生方,Ac_RecordNo As 单据号,Cast(Ac_Remark As nvarchar(200)) As 备注 " &
                        " From  " & Ac.Ac_Table & " Inner Join Item_Version On Item_Version.IV_ID=" & Ac.Ac_Table & ".IV_ID " &
                        " Inner Join Item On Item.Item_ID=Item_Version.Item_ID " &
                        " Inner Join Lot On Lot.LotID=" & Ac.Ac_Table & ".LotID " &
                        " Where Datepart(yyyy,Ac_Date)=" & nYear & " And DatePart(month,Ac_Date)=" & nMonth & " And (" & Ac_Title.Get_Title_Purchase("") & ") "
                    If Sql = "" Then
                        Sql = Cel
                    Else
                        Sql += " Union " & Cel
                    End If
                End If
            Next
        Next
        Return DC.GetTable(Sql, True)
    End Function
    ''' <summary>
    ''' Sends one batch that rebuilds two temp tables, fills #PIS from each business unit's active
    ''' part-ledger book and returns its rows. Each row gives stock of good lots, average daily use
    ''' and days of stock.
    ''' </summary>
    Public Function db_Get_Part_Inventory() As DataTable
        Dim Sql As String = ""

        Sql = ""
        ' Dropping the temp tables first lets the batch run again on the same connection without
        ' create errors.
        Sql = " if object_id('tempdb..#PIS') is not null "
        Sql += " drop table #PIS ; "
        Sql += " Create Table #PIS ([Bu_ID] int NULL, [业务] nvarchar(30) NULL, Item_ID int NULL, IV_ID int NULL, Item nvarchar(200) NULL, Item_Name nvarchar(200) NULL, [规格] nvarchar(100) NULL, [版本] nvarchar(10) NULL, [库存] real NULL, [日均用量] real NULL, [库存可用天数] real NULL) ; "
        Sql += " if object_id('tempdb..#WMX') is not null "
        Sql += " drop table #WMX ; "
        Sql += " Create Table #WMX (Bu_ID int NULL, Item_ID int NULL, IV_ID int NULL, Ave_Use real NULL); "
        ' For each Bu, item and item version group, the WMR_Item row with the highest WRI_ID
        ' supplies Ave_Use, and a null becomes 0.
        Dim SQLWMX As String = " Insert Into #WMX (Bu_ID,Item_ID,IV_ID,Ave_Use) " & _
                " Select W.Bu_ID,Item_ID,IV_ID,Isnull(Ave_Use,0) As Ave_Use " & _
                " From WMR_Item Inner Join " & _
                " (Select Bu_ID,Max(WRI_ID) As LatestID " & _
                " From WMR_Item Inner Join WMR On WMR_Item.WR_ID=WMR.WR_ID " & _
                " Group By WMR.Bu_ID,Item_ID,IV_ID " & _
                " ) As W On W.LatestID=WMR_Item.WRI_ID; "
        Sql += SQLWMX
        For iBu As Integer = 1 To Bus.Count
            Dim B As Bu = Bus(iBu)
            ' Only the active part book of each business unit counts. A unit without one, or whose
            ' book has an empty Inv_Table, is left out.
            Dim P As Ac_Book = B.Ac_Books.Get_Active_Book(Ac_Book_Type.零部件帐)
            If P Is Nothing OrElse P.Inv_Table = "" Then Continue For
            ' Stock is the sum of Inv_Qty over lots whose status is LotStatus.良品. Days of stock is
            ' stock divided by average use: 300 on hand at 20 a day gives 15. When use is null or
            ' 0, days of stock is null instead of a division error.
            Dim Fld As String = "Insert Into #PIS (Bu_ID, [业务],Item_ID,IV_ID,Item,Item_Name,[规格],[版本],[库存],[日均用量],[库存可用天数]) " & _
                                " Select " & B.ID & " As Bu_ID,'" & B.Name & "' As 业务,Inv.Item_ID,Inv.IV_ID,Item.Item,Item.Item_Name,Item.Item_Spec2 As 规格," & _
                                "Item_Version.Item_Version As 版本, Inv.Inv As 库存,Isnull(AveT.Ave_Use,0) As 日均用量, " & _
                                " (case when AveT.Ave_Use Is null or AveT.Ave_Use=0 then null else Inv.Inv/AveT.Ave_Use end) As 库存可用天数 " & _
                                " From " & _
                                " (Select I.Item_ID As Item_ID,I.IV_ID As IV_ID,Sum(Inv_Qty) As Inv From " & P.Inv_Table & " As I " & _
                                " Inner Join Lot On Lot.LotID=I.LotID And Lot.LotStatus_ID=" & LotStatus.良品 & " " & _
                                " Group By I.Item_ID,I.IV_ID) As Inv " & _
                                " Left Join #WMX As AveT " & _
                                " On AveT.IV_ID=Inv.IV_ID And AveT.Bu_ID=" & B.ID & " Inner Join Item_Version On Item_Version.IV_ID=Inv.IV_ID " & _
                                " Inner Join Item ON Item.Item_ID=Item_Version.Item_ID; " & vbCrLf
            Sql += Fld
        Next
        ' All per-unit inserts run in the same batch before this final select, so the returned
        ' table is the only result the caller reads.
        Sql += "Select * From #PIS; "
        Return DC.GetTable(Sql, True)
    End Function
    ''' <summary>
    ''' Same inventory report restricted to items that match the text F through
    ''' t_Item.SQL_Item_Filter. The matching IDs are collected once into #FInvIS, and every later
    ''' step filters on it.
    ''' </summary>
    Public Function db_Get_Part_Inventory(ByVal F As String) As DataTable
        Dim Sql As String = ""

        Sql = " if object_id('tempdb..#FInvIS') is not null "
        Sql += " drop table #FInvIS ; "
        Sql += " Create Table #FInvIS ([Item_ID] int NULL) ; "
        Sql += " Insert Into #FInvIS (Item_ID) Select Item_ID From Item Where " & t_Item.SQL_Item_Filter(F, False) & " ;"

        Sql += " if object_id('tempdb..#PIS') is not null "
        Sql += " drop table #PIS ; "
        Sql += " Create Table #PIS ([Bu_ID] int NULL, [业务] nvarchar(30) NULL, Item_ID int NULL, IV_ID int NULL, Item nvarchar(200) NULL, Item_Name nvarchar(200) NULL, [规格] nvarchar(100) NULL, [版本] nvarchar(10) NULL, [库存] real NULL, [日均用量] real NULL, [库存可用天数] real NULL) ; "
        Sql += " if object_id('tempdb..#WMX') is not null "
        Sql += " drop table #WMX ; "
        Sql += " Create Table #WMX (Bu_ID int NULL, Item_ID int NULL, IV_ID int NULL, Ave_Use real NULL); "
        ' The latest usage is computed only for items in #FInvIS, which keeps the #WMX table
        ' smaller.
        Dim SQLWMX As String = " Insert Into #WMX (Bu_ID,Item_ID,IV_ID,Ave_Use) " & _
                " Select W.Bu_ID,Item_ID,IV_ID,Isnull(Ave_Use,0) As Ave_Use " & _
                " From WMR_Item Inner Join " & _
                " (Select Bu_ID,Max(WRI_ID) As LatestID " & _
                " From WMR_Item Inner Join WMR On WMR_Item.WR_ID=WMR.WR_ID " & _
                " Where WMR_Item.Item_ID In (Select Item_ID From #FInvIS) " & _
                " Group By WMR.Bu_ID,Item_ID,IV_ID " & _
                " ) As W On W.LatestID=WMR_Item.WRI_ID; "
        Sql += SQLWMX

        For iBu As Integer = 1 To Bus.Count
            Dim B As Bu = Bus(iBu)
            Dim P As Ac_Book = B.Ac_Books.Get_Active_Book(Ac_Book_Type.零部件帐)
            If P Is Nothing OrElse P.Inv_Table = "" Then Continue For
            ' Restricts both the stock sum and the final item join to #FInvIS items.
            Dim Fld As String = "Insert Into #PIS (Bu_ID, [业务],Item_ID,IV_ID,Item,Item_Name,[规格],[版本],[库存],[日均用量],[库存可用天数]) " & _
                                " Select " & B.ID & " As Bu_ID,'" & B.Name & "' As 业务,Inv.Item_ID,Inv.IV_ID,Item.Item,Item.Item_Name,Item.Item_Spec2 As 规格," & _
                                "Item_Version.Item_Version As 版本, Inv.Inv As 库存,Isnull(AveT.Ave_Use,0) As 日均用量, " & _
                                " (case when AveT.Ave_Use Is null or AveT.Ave_Use=0 then null else Inv.Inv/AveT.Ave_Use end) As 库存可用天数 " & _
                                " From " & _
                                " (Select I.Item_ID As Item_ID,I.IV_ID As IV_ID,Sum(Inv_Qty) As Inv From " & P.Inv_Table & " As I " & _
                                " Inner Join Lot On Lot.LotID=I.LotID And Lot.LotStatus_ID=" & LotStatus.良品 & " " & _
                                " Where I.Item_ID In (Select Item_ID From #FInvIS) " & _
                                " Group By I.Item_ID,I.IV_ID) As Inv " & _
                                " Left Join #WMX As AveT " & _
                                " On AveT.IV_ID=Inv.IV_ID And AveT.Bu_ID=" & B.ID & " Inner Join Item_Version On Item_Version.IV_ID=Inv.IV_ID " & _
                                " Inner Join Item ON Item.Item_ID=Item_Version.Item_ID " & _
                                " Where Item.Item_ID In (Select Item_ID From #FInvIS); "
            Sql += Fld
        Next
        Sql += " Select * From #PIS ;"
        Return DC.GetTable(Sql, True)
    End Function
    Public Function Get_Part_Inv_Tables() As List(Of String)
        ' Collects each distinct Inv_Table of the part-ledger books of this company's business
        ' units, active or not, in first-seen order. An empty Inv_Table is not filtered out.
        Dim Tbs As New List(Of String)
        For iBu As Integer = 1 To Bus.Count
            Dim B As Bu = Bus(iBu)
            For iAc As Integer = 0 To B.Ac_Books.Count - 1
                If B.Ac_Books(iAc).Ac_Type = Ac_Book_Type.零部件帐 Then
                    If Tbs.IndexOf(B.Ac_Books(iAc).Inv_Table) = -1 Then Tbs.Add(B.Ac_Books(iAc).Inv_Table)
                End If
            Next
        Next
        Return Tbs
    End Function

    Public Sub ComboBox_Bind_Bu(cbo As ComboBox)
        ' Binds the business units of this company, showing bu_name and returning bu_ID as the
        ' selected value.
        cbo.DataSource = DC.GetTable("select * from bu where company_id=" & Me.ID, True)
        cbo.DisplayMember = "bu_name"
        cbo.ValueMember = "bu_ID"
    End Sub

    ''' <summary>
    ''' Permission check for a function within a company scope. A matching FM_Permit row decides the
    ''' result; without one, Check_Permit_Ex is tried. Unless Silent is set, each refusal shows a
    ''' message naming the module and function.
    ''' </summary>
    Public Function Check_Permit(ByVal FunID As t_FM_Fun.en_Fun, ByVal xCom As Company, Optional ByVal xIDCol As String = "", Optional ByVal xIDValue As Long = 0L, _
                                 Optional ByVal ExQueryID As Long = 0L, Optional ByVal Silent As Boolean = False) As Boolean
        ' Scope 1 matches with no further condition, scope 2 when XID is this company's ID, and
        ' scope 5 when the exact column name and value match. For example, xIDCol Order_ID with
        ' xIDValue 42 matches only a scope-5 row holding Order_ID and 42.
        Dim F_Str As String = "(FA_Scope_ID=1 OR (FA_Scope_ID=2 And XID=" & xCom.ID & _
            ") Or (Fa_Scope_ID = 5 And xIDCol='" & DC.Y(xIDCol) & "' And xIDValue=" & xIDValue & ")) "

        Dim mFun As New t_FM_Fun(FunID)
        ' Rows are matched on the current person's HR_ID, so theRole must be set before any check.
        Dim dtPmt As DataTable = DC.GetTable("Select * From FM_Permit Where HR_ID=" & theRole.HR_ID & " And Fun_ID=" & mFun.f_Fun_ID & " And " & F_Str, True)
        If dtPmt.Rows.Count = 0 Then
            ' With no explicit permit row, the extra scope query decides. Its refusal still
            ' produces the "not authorised" message unless Silent is set.
            If Check_Permit_Ex(FunID, xIDCol, ExQueryID) Then
                Return True
            Else
                If Not Silent Then
                    MsgBox("你（" & theRole.HR_Name & "）未获得授权，执行本操作 [" & mFun.FM_Module.f_Fun_Module & "." & mFun.f_Fun_Name & "]。")
                End If
                Return False
            End If
        Else
            ' Only the first returned row is examined. It must be both enabled and permitting; a
            ' disabled row or a denying row refuses, even if another matching row would allow.
            Dim myPmt As New t_FM_Permit(dtPmt.Rows(0))
            If Not myPmt.f_Enabled Then
                If Not Silent Then
                    MsgBox("你（" & theRole.HR_Name & "）的授权许可处于未生效状态。 [" & mFun.FM_Module.f_Fun_Module & "." & mFun.f_Fun_Name & "]。")
                End If
                Return False
            End If
            If Not myPmt.f_Permit Then
                If Not Silent Then
                    MsgBox("你（" & theRole.HR_Name & "）被禁止执行本操作 [" & mFun.FM_Module.f_Fun_Module & "." & mFun.f_Fun_Name & "]。")
                End If
                Return False
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Same check for a business unit, which adds scopes 3 and 4.
    ''' </summary>
    Public Function Check_Permit(ByVal FunID As t_FM_Fun.en_Fun, ByVal xBu As Bu, Optional ByVal xIDCol As String = "", Optional ByVal xIDValue As Long = 0L, _
                                 Optional ByVal ExQueryID As Long = 0L, Optional ByVal Silent As Boolean = False) As Boolean
        ' Scope 2 matches the unit's company, scope 3 its CC_ID and scope 4 the unit's own ID, in
        ' addition to the global and column-value scopes.
        Dim F_Str As String = "(FA_Scope_ID=1 OR (FA_Scope_ID=2 And XID=" & xBu.Company.ID & _
            ") Or (FA_Scope_ID=3 And XID=" & xBu.CC_ID & ") Or (Fa_Scope_ID=4 And XID=" & xBu.ID & _
            ") Or (Fa_Scope_ID = 5 And xIDCol='" & DC.Y(xIDCol) & "' And xIDValue=" & xIDValue & ")) "

        Dim mFun As New t_FM_Fun(FunID)
        Dim dtPmt As DataTable = DC.GetTable("Select * From FM_Permit Where HR_ID=" & theRole.HR_ID & " And Fun_ID=" & mFun.f_Fun_ID & " And " & F_Str, True)
        If dtPmt.Rows.Count = 0 Then
            If Check_Permit_Ex(FunID, xIDCol, ExQueryID) Then
                Return True
            Else
                If Not Silent Then
                    MsgBox("你（" & theRole.HR_Name & "）未获得授权，执行本操作 [" & mFun.FM_Module.f_Fun_Module & "." & mFun.f_Fun_Name & "]。")
                End If
                Return False
            End If
        Else
            Dim myPmt As New t_FM_Permit(dtPmt.Rows(0))
            If Not myPmt.f_Enabled Then
                If Not Silent Then
                    MsgBox("你（" & theRole.HR_Name & "）的授权许可处于未生效状态。 [" & mFun.FM_Module.f_Fun_Module & "." & mFun.f_Fun_Name & "]。")
                End If
                Return False
            End If
            If Not myPmt.f_Permit Then
                If Not Silent Then
                    MsgBox("你（" & theRole.HR_Name & "）被禁止执行本操作 [" & mFun.FM_Module.f_Fun_Module & "." & mFun.f_Fun_Name & "]。")
                End If
                Return False
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Same check with only the global scope and the column-value scope, for callers that have no
    ''' company or business unit at hand.
    ''' </summary>
    Public Function Check_Permit(ByVal FunID As t_FM_Fun.en_Fun, ByVal xIDCol As String, ByVal xIDValue As Long, _
                                 Optional ByVal ExQueryID As Long = 0L, Optional ByVal Silent As Boolean = False) As Boolean
        ' Only scope 1 or an exact scope-5 column and value match can produce a permit row here.
        Dim F_Str As String = "(FA_Scope_ID=1 OR (Fa_Scope_ID = 5 And xIDCol='" & DC.Y(xIDCol) & "' And xIDValue=" & xIDValue & ")) "

        Dim mFun As New t_FM_Fun(FunID)
        Dim dtPmt As DataTable = DC.GetTable("Select * From FM_Permit Where HR_ID=" & theRole.HR_ID & " And Fun_ID=" & mFun.f_Fun_ID & " And " & F_Str, True)
        If dtPmt.Rows.Count = 0 Then
            If Check_Permit_Ex(FunID, xIDCol, ExQueryID) Then
                Return True
            Else
                If Not Silent Then
                    MsgBox("你（" & theRole.HR_Name & "）未获得授权，执行本操作 [" & mFun.FM_Module.f_Fun_Module & "." & mFun.f_Fun_Name & "]。")
                End If
                Return False
            End If
        Else
            Dim myPmt As New t_FM_Permit(dtPmt.Rows(0))
            If Not myPmt.f_Enabled Then
                If Not Silent Then
                    MsgBox("你（" & theRole.HR_Name & "）的授权许可处于未生效状态。 [" & mFun.FM_Module.f_Fun_Module & "." & mFun.f_Fun_Name & "]。")
                End If
                Return False
            End If
            If Not myPmt.f_Permit Then
                If Not Silent Then
                    MsgBox("你（" & theRole.HR_Name & "）被禁止执行本操作 [" & mFun.FM_Module.f_Fun_Module & "." & mFun.f_Fun_Name & "]。")
                End If
                Return False
            End If
            Return True
        End If
    End Function

    Public Function Check_Permit_Ex(ByVal FunID As t_FM_Fun.en_Fun, ByVal xIDCol As String, ByVal ExQueryID As Long) As Boolean
        ' Looks up the extra scope rule by function and column name. No rule means False.
        Dim dtPmt As DataTable = DC.GetTable("Select * From FM_xScope Where Fun_ID=" & FunID & " And xIDCol='" & DC.Y(xIDCol) & "'", True)
        If dtPmt.Rows.Count = 0 Then Return False
        Dim dr As DataRow = dtPmt.Rows(0)
        ' A rule missing its ID column name or its query text gives False.
        If IsDBNull(dr("ExQueryIDCol")) Or IsDBNull(dr("ExQueryString")) Then Return False
        If dr("ExQueryIDCol") = "" Or dr("ExQueryString") = "" Then Return False
        Dim ExQueryIDCol As String = dr("ExQueryIDCol")
        ' In the stored query, "@" plus the ID column name is replaced by ExQueryID, and "@HR_ID"
        ' by the current person's ID. With ExQueryIDCol Order_ID and ExQueryID 42, "@Order_ID"
        ' becomes 42 before the query runs.
        Dim dtEx As DataTable = DC.GetTable(CStr(dr("ExQueryString")).Replace("@" & ExQueryIDCol, CStr(ExQueryID)).Replace("@HR_ID", CStr(theRole.HR_ID)), True)
        ' The query must return at least one row with a Match column, and only the first row's
        ' value is read.
        Dim ExQueryReturn As Integer = CInt(dtEx.Rows(0)("Match"))
        If ExQueryReturn = 0 Then Return False
        ' A Match of 0 gives False and a positive value gives True. A negative value reaches the
        ' end of the function, which returns the Boolean default False.
        If ExQueryReturn > 0 Then Return True
    End Function

End Class
