' Role holds one user's role, permissions, contact details and per-user display settings. The
' (role, HR) constructor fills them from a joined Login/Role/HR query, and the (login, HR-admin)
' constructor fills them from typed records. Those two constructors also capture the local MAC and
' IP, which UpdateBindIP writes back as the login's binding. Fill_Insert_Operator and
' Fill_Delete_Operator stamp audit columns on records, and Department and File_Lib are loaded
' lazily. Org links a parent and child Department and saves the tree recursively in one SQL
' transaction, with Orgs as its 1-based keyed collection, Roles as a 0-based Role list and HR as a
' wrapper over one HR row.
Imports System.Management
Public Class Role
    ''' <summary>
    ''' Shared preset built by an object initializer with no database read, so every field not named
    ''' keeps its type default: Mac and IP stay Nothing, PageNumber is 0 and Insert/Update/Delete
    ''' are False.
    ''' </summary>
    Public Shared Debuger As New Role With {.ID = 29, .Department_ID = 45, .BindIP = "203.0.113.99", .Login_ID = 33, .MyDoc = 20759, .HR_ID = 249, .HR_Name = "测试甲", .FileDB = "测试甲_45_249", .FileHostIP = "192.168.1.249", .FileHostPort = "1111", .FileHostPW = "<password>"}
    Public Shared Debuger2 As New Role With {.ID = 13, .Department_ID = 17, .BindIP = "203.0.113.45", .Login_ID = 24, .MyDoc = 21593, .HR_ID = 357, .HR_Name = "测试乙", .FileDB = "测试乙_17_357", .FileHostIP = "192.168.1.249", .FileHostPort = "1111", .FileHostPW = "<password>"}
    ''' <summary>
    ''' Leaves every field at its default; the shared presets rely on it together with their
    ''' initializers.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Two reads: role name, description and department come from Role, then permissions come from
    ''' a Login row selected by Role_ID alone. HR, contact details, MAC/IP and page settings are not
    ''' set, so HR_ID and Login_ID stay 0.
    ''' </summary>
    Public Sub New(ByVal RID As Long)
        Dim X As DataRow = DataControl.DC.GetRow("Select * From Role Where Role_ID=" & RID, Nothing)
        mID = RID
        mRole = X("Role")
        mDescription = X("Description")
        mDepartment_ID = X("Department_ID")

        X = DataControl.DC.GetRow("Select * From Login Where Role_ID=" & RID, Nothing)
        mDate_Limit = X("Date_Limit")
        mDL_Unit = X("DL_Unit")
        mInsert = X("RecordInsert")
        mUpdate = X("RecordUpdate")
        mDelete = X("RecordDelete")
        mFileRead = X("FileReadScope")
        mFileModify = X("FileModifyScope")
        mFileDelete = X("FileDeleteScope")
        ' File_ShowHide is the only column passed through Isnull here; every other column is
        ' assigned straight from the row.
        mFile_ShowHide = DataControl.DC.Isnull(X("File_ShowHide"), False)
    End Sub
    ''' <summary>
    ''' Needs a Login row matching both role and HR. Nullable columns get defaults through Isnull:
    ''' DL_Unit "", FolderRead/MyDoc/MySent 0, PageShowEnabled True, PageNumber 100, ShowExt False,
    ''' PPP_Accum_Start_Date today and CCC_Default_Only_Public True.
    ''' </summary>
    Public Sub New(ByVal RID As Long, ByVal HR As Long)
        Dim X As DataRow = DataControl.DC.GetRow("Select * From Login Inner Join Role On Login.Role_ID=Role.Role_ID Inner Join HR On Login.HR_ID=HR.HR_ID Where Login.Role_ID=" & RID & " And Login.HR_ID=" & HR, Nothing)
        mID = RID
        ' Kept so UpdateBindIP can address this user's Login row.
        mLoginID = X("Login_ID")
        mRole = X("Role")
        mDescription = X("Description")
        mDepartment_ID = X("Department_ID")
        mHR_ID = HR
        mHR_Name = X("HR_Name")
        mTelephone = DataControl.DC.NotNull(X("HR_Telephone"))
        mCellPhone = DataControl.DC.NotNull(X("HR_Cellphone"))
        mEmail = DataControl.DC.NotNull(X("HR_Email"))
        mDate_Limit = X("Date_Limit")
        mDL_Unit = DataControl.DC.Isnull(X("DL_Unit"), "")
        mInsert = X("RecordInsert")
        mUpdate = X("RecordUpdate")
        mDelete = X("RecordDelete")
        mFileRead = X("FileReadScope")
        mFileModify = X("FileModifyScope")
        mFileDelete = X("FileDeleteScope")
        mFolderRead = DataControl.DC.Isnull(X("FolderReadScope"), 0)
        mIsMaster = X("IsMaster")
        mMyDoc = DataControl.DC.Isnull(X("MyDoc"), 0)
        mMySent = DataControl.DC.Isnull(X("MySent"), 0)
        mPageShowEnabled = DataControl.DC.Isnull(X("PageShowEnabled"), True)
        ' Assigning the field skips the PageNumber setter, so a stored value above 1000 is kept as
        ' loaded rather than capped.
        mPageNumber = DataControl.DC.Isnull(X("PageNumber"), 100)
        mShowExt = DataControl.DC.Isnull(X("ShowExt"), False)
        ' Assigning the fields directly for this date and the flag below avoids their setters,
        ' which would otherwise write an Update Login statement during construction.
        mPPP_Accum_Start_Date = DataControl.DC.Isnull(X("PPP_Accum_Start_Date"), Today)
        mCCC_Default_Only_Public = DataControl.DC.Isnull(X("CCC_Default_Only_Public"), True)

        ' Takes the MAC of the first IP-enabled adapter in WMI enumeration order. If no adapter is
        ' IP-enabled, mMac stays Nothing.
        ' WMI is not there under Mono: the messaging layer's MAC of this PC is taken then.
        Try
        Using searcher = New ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration")
            For Each adapter As ManagementObject In searcher.Get()
                If CType(adapter("IPEnabled"), Boolean) Then
                    mMac = adapter("MACAddress")
                    Exit For
                End If
            Next
        End Using
        Catch ex As NotImplementedException
            mMac = RALDATEC_Communication.Raldatec_Serv.MyMac
        End Try
        ' Stored as text; UpdateBindIP compares it with BindIP, and Is_Debuging_Role compares it
        ' with a fixed address.
        mIP = Op.MyIP.ToString
        ' A null binding becomes "", which makes UpdateBindIP write the current IP and MAC as the
        ' new binding.
        mBindIP = DataControl.DC.Isnull(X("BindIP"), "")
        mBindMAC = DataControl.DC.Isnull(X("BindMac"), "")
        mFile_ShowHide = DataControl.DC.Isnull(X("File_ShowHide"), False)
    End Sub
    ''' <summary>
    ''' Same result as the (role, HR) constructor but without a query: L supplies permissions and
    ''' settings, while HA supplies role, department, HR and contact data. IsMaster comes from the
    ''' role object.
    ''' </summary>
    Public Sub New(ByVal L As t_Login, ByVal HA As t_HR_Adm)
        mID = HA.f_Role_ID
        mLoginID = L.IDValue
        mRole = HA.objRole_ID.f_Role
        mDescription = HA.objRole_ID.f_Description
        mDepartment_ID = HA.f_Department_ID
        mHR_ID = HA.f_HR_ID
        mHR_Name = HA.objHR_ID.f_HR_Name
        mTelephone = HA.objHR_ID.f_HR_Telephone
        mCellPhone = HA.objHR_ID.f_HR_Cellphone
        mEmail = HA.objHR_ID.f_HR_Email
        mDate_Limit = L.f_Date_Limit
        mDL_Unit = L.f_DL_Unit
        mInsert = L.f_RecordInsert
        mUpdate = L.f_RecordUpdate
        mDelete = L.f_RecordDelete
        mFileRead = L.f_FileReadScope
        mFileModify = L.f_FileModifyScope
        mFileDelete = L.f_FileDeleteScope
        mFolderRead = L.f_FolderReadScope
        mIsMaster = HA.objRole_ID.f_IsMaster
        mMyDoc = L.f_MyDoc
        mMySent = L.f_MySent
        mPageShowEnabled = L.f_PageShowEnabled
        mPageNumber = L.f_PageNumber
        mShowExt = L.f_ShowExt
        mPPP_Accum_Start_Date = L.f_PPP_Accum_Start_Date
        mCCC_Default_Only_Public = L.f_CCC_Default_Only_Public
        ' WMI is not there under Mono: the messaging layer's MAC of this PC is taken then.
        Try
        Using searcher = New ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration")
            For Each adapter As ManagementObject In searcher.Get()
                If CType(adapter("IPEnabled"), Boolean) Then
                    mMac = adapter("MACAddress")
                    Exit For
                End If
            Next
        End Using
        Catch ex As NotImplementedException
            mMac = RALDATEC_Communication.Raldatec_Serv.MyMac
        End Try
        mIP = Op.MyIP.ToString
        mBindIP = L.f_BindIP
        mBindMAC = L.f_BindMac
        mFile_ShowHide = L.f_File_ShowHide
    End Sub
    ''' <summary>
    ''' Changes only the role, description, department and master flag. HR identity, login
    ''' permissions and MAC/IP are kept, and the Department getter reloads on next read once the IDs
    ''' differ.
    ''' </summary>
    Public Sub Switch_Dep(ByVal HA As t_HR_Adm)
        mID = HA.f_Role_ID
        mRole = HA.objRole_ID.f_Role
        mDescription = HA.objRole_ID.f_Description
        mDepartment_ID = HA.f_Department_ID
        mIsMaster = HA.objRole_ID.f_IsMaster
    End Sub
    ''' <summary>
    ''' Writes the current IP and MAC to the Login row for mLoginID when no binding is stored or the
    ''' stored IP differs. A changed MAC with an unchanged IP writes nothing, and any exception is
    ''' discarded. Since VB compares Nothing as equal to "", a BindIP never loaded also takes the
    ''' first branch.
    ''' </summary>
    Public Sub UpdateBindIP()
        Try
            If mBindIP = "" Then
                ' mBindIP and mBindMAC are not refreshed after the write, so another call on this
                ' instance with a changed IP writes again.
                DC.Update("Login", "BindIP,BindMac", New Object() {mIP, mMac}, "Login_ID", mLoginID)
            ElseIf mBindIP <> mIP Then
                DC.Update("Login", "BindIP,BindMac", New Object() {mIP, mMac}, "Login_ID", mLoginID)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 获取本人负责进展中的项目
    ''' </summary>
    Public Function dtGetMyProgram() As DataTable
        ' Uses the signed-in role from ERP_RALDATEC.theRole, not this instance. The left join to
        ' Team gives one row per team member, so Distinct collapses them to one row per program.
        ' Remark is converted to nvarchar because SQL Server cannot apply Distinct to text
        ' columns.
        Return DataControl.DC.GetTable("Select Distinct Program.Program_ID,Company_ID,Program_Name,Customer_ID,CD_ID,Program_Status,Start_Date,Manager,Program_Phrase,Bu_ID,CF_ID,PM_Code,Program_Contact_Person,Program_Delivery_Plant,Program_BillTo,Root,Convert(nvarchar(200),Remark) As Remark,CarType From Program Left Join Team On Program.Program_ID=Team.Program_ID Where Manager=" & ERP_RALDATEC.theRole.HR_ID & " Or Team.HR_ID=" & ERP_RALDATEC.theRole.HR_ID, True)
    End Function
    ''' <summary>
    ''' True only when IP equals one fixed address. IP is set only by the two MAC-detecting
    ''' constructors, so a preset or parameterless instance, whose IP is Nothing, returns False.
    ''' </summary>
    Public Function Is_Debuging_Role() As Boolean
        If IP = "192.168.0.99" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Takes the service companies recorded for this role's department and falls back to
    ''' dtGetMyCompany when there are none. SQL_Get_List then turns the Company_ID column into the
    ''' returned value, whose type is undeclared and so Object.
    ''' </summary>
    Public Function Get_Service_Companys_For_SQL()
        Dim dt As DataTable = t_Dep_Service_Company.dtGetServiceCompany(Department_ID)
        If dt.Rows.Count = 0 Then
            dt = t_Dep_Service_Company.dtGetMyCompany()
        End If
        Return DataControl.DC.SQL_Get_List(dt, "Company_ID")
    End Function
    ''' <summary>
    ''' Returns who and when through ByRef parameters; the time uses the same Get_Db_Now_ByLocal
    ''' source as the audit stamps below.
    ''' </summary>
    Public Sub Fill_Who_When(ByRef HR_ID As Integer, ByRef HR_Name As String, ByRef op_Time As DateTime)
        HR_ID = Me.HR_ID
        HR_Name = Me.HR_Name
        op_Time = DataControl.DC.Get_Db_Now_ByLocal
    End Sub
    ''' <summary>
    ''' Insert half of the audit pair: Deleted is cleared, and Insert_Time plus editor ID and name
    ''' are stamped from this role.
    ''' </summary>
    Public Sub Fill_Insert_Operator(ByVal X As DataControl.BaseTable)
        X.SetValue_Dirty("Deleted", False)
        X.SetValue_Dirty("Insert_Time", DataControl.DC.Get_Db_Now_ByLocal)
        X.SetValue_Dirty("Editor", HR_ID)
        X.SetValue_Dirty("EditorName", HR_Name)
    End Sub
    ''' <summary>
    ''' Delete half of the pair: the record is flagged Deleted rather than removed. DeletedByWho and
    ''' DeletedByName both receive HR_Name.
    ''' </summary>
    Public Sub Fill_Delete_Operator(ByVal X As DataControl.BaseTable)
        X.SetValue_Dirty("Deleted", True)
        X.SetValue_Dirty("Deleted_Time", DataControl.DC.Get_Db_Now_ByLocal)
        X.SetValue_Dirty("DeletedBy", HR_ID)
        X.SetValue_Dirty("DeletedByWho", HR_Name)
        X.SetValue_Dirty("DeletedByName", HR_Name)
    End Sub

    ''' <summary>
    ''' Mixes sources: company and department come from this instance's Department, but the name
    ''' comes from theRole. The result has the form Brief.DepartmentName.HRName.
    ''' </summary>
    Public Function GetNameWithComDep() As String
        Return Department.Company.Brief & "." & Department.Name & "." & theRole.HR_Name
    End Function
#Region "Property"
    Private mID As Integer
    Public Property ID() As Integer
        Get
            Return CInt(mID)
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    Private mRole As String
    Public Property Role() As String
        Get
            Return mRole
        End Get
        Set(ByVal Value As String)
            mRole = Value
        End Set
    End Property
    Private mDescription As String
    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal Value As String)
            mDescription = Value
        End Set
    End Property
    Private mTelephone As String
    Public Property Telephone() As String
        Get
            Return mTelephone
        End Get
        Set(ByVal Value As String)
            mTelephone = Value
        End Set
    End Property
    Private mCellPhone As String
    Public Property CellPhone() As String
        Get
            Return mCellPhone
        End Get
        Set(ByVal Value As String)
            mCellPhone = Value
        End Set
    End Property
    Private mEmail As String
    Public Property Email() As String
        Get
            Return mEmail
        End Get
        Set(ByVal Value As String)
            mEmail = Value
        End Set
    End Property

    Private mDepartment_ID As Integer
    Public Property Department_ID() As Integer
        Get
            Return mDepartment_ID
        End Get
        Set(ByVal Value As Integer)
            mDepartment_ID = Value
        End Set
    End Property
    ''' <summary>
    ''' Cached Department, reloaded when empty or when its ID no longer equals mDepartment_ID.
    ''' Changing Department_ID from 45 to 17, or calling Switch_Dep, makes the next read fetch
    ''' department 17. A Department assigned with a different ID is replaced on the next read.
    ''' </summary>
    Private _dep As Department
    Public Property Department() As Department
        Get
            If _dep Is Nothing Then
                _dep = ERP_RALDATEC.RALDATEC.GetDepartment(Department_ID)
            Else
                If _dep.ID <> mDepartment_ID Then
                    _dep = ERP_RALDATEC.RALDATEC.GetDepartment(Department_ID)
                End If
            End If
            Return _dep
        End Get
        Set(ByVal Value As Department)
            _dep = Value
        End Set
    End Property
    Private mDate_Limit As Integer
    Public Property Date_Limit() As Integer
        Get
            Return CInt(mDate_Limit)
        End Get
        Set(ByVal Value As Integer)
            mDate_Limit = Value
        End Set
    End Property
    Private mDL_Unit As String
    Public Property DL_Unit() As String
        Get
            Return mDL_Unit
        End Get
        Set(ByVal Value As String)
            mDL_Unit = Value
        End Set
    End Property
    ''' <summary>
    ''' No constructor here sets this flag, so it stays False unless assigned.
    ''' </summary>
    Private mSelect As Boolean
    Public Property [Select]() As Boolean
        Get
            Return mSelect
        End Get
        Set(ByVal Value As Boolean)
            mSelect = Value
        End Set
    End Property
    Private mInsert As Boolean
    Public Property Insert() As Boolean
        Get
            Return mInsert
        End Get
        Set(ByVal Value As Boolean)
            mInsert = Value
        End Set
    End Property
    Private mUpdate As Boolean
    Public Property Update() As Boolean
        Get
            Return mUpdate
        End Get
        Set(ByVal Value As Boolean)
            mUpdate = Value
        End Set
    End Property
    Private mDelete As Boolean
    Public Property Delete() As Boolean
        Get
            Return mDelete
        End Get
        Set(ByVal Value As Boolean)
            mDelete = Value
        End Set
    End Property
    Private mHR_ID As Integer
    Public Property HR_ID() As Integer
        Get
            Return mHR_ID
        End Get
        Set(ByVal Value As Integer)
            mHR_ID = Value
        End Set
    End Property
    Private mHR_Name As String
    Public Property HR_Name() As String
        Get
            Return mHR_Name
        End Get
        Set(ByVal Value As String)
            mHR_Name = Value
        End Set
    End Property
    Private mFileRead As Integer
    Public Property FileRead() As Integer
        Get
            Return mFileRead
        End Get
        Set(ByVal Value As Integer)
            mFileRead = Value
        End Set
    End Property
    Private mFolderRead As Integer
    Public Property FolderRead() As Integer
        Get
            Return mFolderRead
        End Get
        Set(ByVal Value As Integer)
            mFolderRead = Value
        End Set
    End Property
    Private mFileModify As Integer
    Public Property FileModify() As Integer
        Get
            Return mFileModify
        End Get
        Set(ByVal Value As Integer)
            mFileModify = Value
        End Set
    End Property
    Private mFileDelete As Integer
    Public Property FileDelete() As Integer
        Get
            Return mFileDelete
        End Get
        Set(ByVal Value As Integer)
            mFileDelete = Value
        End Set
    End Property
    Private mIsMaster As Boolean
    Public Property IsMaster() As Boolean
        Get
            Return mIsMaster
        End Get
        Set(ByVal Value As Boolean)
            mIsMaster = Value
        End Set
    End Property
    Private mIP As String
    Public Property IP() As String
        Get
            Return mIP
        End Get
        Set(ByVal Value As String)
            mIP = Value
        End Set
    End Property
    Private mMac As String
    Public Property Mac() As String
        Get
            Return mMac
        End Get
        Set(ByVal Value As String)
            mMac = Value
        End Set
    End Property
    ''' <summary>
    ''' Stays 0 when the MyDoc column is null or a constructor does not set it.
    ''' </summary>
    Private mMyDoc As Long = 0
    Public Property MyDoc() As Long
        Get
            Return mMyDoc
        End Get
        Set(ByVal Value As Long)
            mMyDoc = Value
        End Set
    End Property
    Private mMySent As Long = 0
    Public Property MySent() As Long
        Get
            Return mMySent
        End Get
        Set(ByVal Value As Long)
            mMySent = Value
        End Set
    End Property
    Private mPageShowEnabled As Boolean
    Public Property PageShowEnabled() As Boolean
        Get
            Return mPageShowEnabled
        End Get
        Set(ByVal Value As Boolean)
            mPageShowEnabled = Value
        End Set
    End Property
    Private mPageNumber As Integer
    Public Property PageNumber() As Integer
        Get
            Return mPageNumber
        End Get
        Set(ByVal Value As Integer)
            ' Stores first, then caps: setting 1500 leaves 1000, while 0 or negative values are
            ' kept unchanged.
            mPageNumber = Value
            If Value > 1000 Then
                mPageNumber = 1000
            End If
        End Set
    End Property
    Private mShowExt As Boolean
    Public Property ShowExt() As Boolean
        Get
            Return mShowExt
        End Get
        Set(ByVal Value As Boolean)
            mShowExt = Value
        End Set
    End Property
    Private mLoginID As Long
    Public Property Login_ID() As Long
        Get
            Return mLoginID
        End Get
        Set(ByVal Value As Long)
            mLoginID = Value
        End Set
    End Property
    ''' <summary>
    ''' Each Role gets its own RecMsg instance at construction.
    ''' </summary>
    Private mRecMsg As New RALDATEC_Communication.RecMsg
    Public Property RecMsg() As RALDATEC_Communication.RecMsg
        Get
            Return mRecMsg
        End Get
        Set(ByVal Value As RALDATEC_Communication.RecMsg)
            mRecMsg = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the binding as loaded; UpdateBindIP writes to the database without changing it.
    ''' </summary>
    Private mBindIP As String
    Public Property BindIP() As String
        Get
            Return mBindIP
        End Get
        Set(ByVal Value As String)
            mBindIP = Value
        End Set
    End Property
    Private mBindMAC As String
    Public Property BindMAC() As String
        Get
            Return mBindMAC
        End Get
        Set(ByVal Value As String)
            mBindMAC = Value
        End Set
    End Property

    ''' <summary>
    ''' No constructor fills the file-host fields; in this file only the shared presets set them.
    ''' </summary>
    Private mFile_IP As String
    Public Property FileHostIP() As String
        Get
            Return mFile_IP
        End Get
        Set(ByVal Value As String)
            mFile_IP = Value
        End Set
    End Property
    Private mFile_DB As String
    Public Property FileDB() As String
        Get
            Return mFile_DB
        End Get
        Set(ByVal Value As String)
            mFile_DB = Value
        End Set
    End Property
    Private mFile_Pw As String
    Public Property FileHostPW() As String
        Get
            Return mFile_Pw
        End Get
        Set(ByVal Value As String)
            mFile_Pw = Value
        End Set
    End Property
    Private mFile_Port As String
    Public Property FileHostPort() As String
        Get
            Return mFile_Port
        End Get
        Set(ByVal Value As String)
            mFile_Port = Value
        End Set
    End Property

    Private mFile_ShowHide As Boolean
    Public Property File_ShowHide() As Boolean
        Get
            Return mFile_ShowHide
        End Get
        Set(ByVal Value As Boolean)
            mFile_ShowHide = Value
        End Set
    End Property
    Private mFile_Lib As t_File_Lib
    Public Property File_Lib() As t_File_Lib
        Get
            ' Loaded once using HR_ID at first read; unlike Department, a later HR_ID change does
            ' not trigger a reload.
            If mFile_Lib Is Nothing Then
                mFile_Lib = t_File_Lib.Get_Lib(t_File_Lib_Type.File_Lib_Type.FHR, HR_ID)
            End If
            Return mFile_Lib
        End Get
        Set(ByVal Value As t_File_Lib)
            mFile_Lib = Value
        End Set
    End Property
    Private mPPP_Accum_Start_Date As Date
    Public Property PPP_Accum_Start_Date() As Date
        Get
            Return mPPP_Accum_Start_Date
        End Get
        Set(ByVal Value As Date)
            mPPP_Accum_Start_Date = Value
            ' Persists immediately to every Login row of this HR_ID, not only this Login_ID. The
            ' date becomes text through VB's default conversion, so the literal follows the
            ' current culture's date format.
            DataControl.DC.ExecuteNonQuery("Update Login Set PPP_Accum_Start_Date='" & Value & "'  Where  HR_ID=" & HR_ID)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False here, while the (role, HR) constructor substitutes True for a null column.
    ''' </summary>
    Private mCCC_Default_Only_Public As Boolean = False
    Public Property CCC_Default_Only_Public() As Boolean
        Get
            Return mCCC_Default_Only_Public
        End Get
        Set(ByVal Value As Boolean)
            mCCC_Default_Only_Public = Value
            ' The flag is stored in the database as 1 or 0.
            Dim vpublic As Integer = IIf(mCCC_Default_Only_Public, 1, 0)
            DataControl.DC.ExecuteNonQuery("Update Login Set CCC_Default_Only_Public=" & vpublic & " Where  HR_ID=" & HR_ID)
        End Set
    End Property
#End Region

    Private _Is_ERP_Adm As Boolean = False
    ''' <summary>
    ''' Prompts for the admin password only until the first success. After that, Is_ERP_Adm stays
    ''' True for this instance and later calls return True with no prompt.
    ''' </summary>
    Public Function TryToLoginAs_ERP_Adm() As Boolean
        If Is_ERP_Adm = True Then
            Return True
        Else
            If InputBox("请输入系统管理员密码：", "系统管理") = t_ERP_Adm.Get_EPR_Adm_PW Then
                Is_ERP_Adm = True
                Return True
            Else
                Return False
            End If
        End If
    End Function
    Public Property Is_ERP_Adm() As Boolean
        Get
            Return _Is_ERP_Adm
        End Get
        Set(ByVal value As Boolean)
            _Is_ERP_Adm = value
        End Set
    End Property
End Class
''' <summary>
''' Typed wrapper over CollectionBase; positions are 0-based, unlike Orgs.
''' </summary>
Public Class Roles
    Inherits System.Collections.CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Function Add(ByVal Value As Role) As Role
        MyBase.InnerList.Add(Value)
        Return Value
    End Function

    Public Function Item(ByVal Index As Integer) As Role
        Return CType(MyBase.InnerList.Item(Index), Role)
    End Function

    ''' <summary>
    ''' Removes the first entry equal to Value. Role does not override Equals, so this matches by
    ''' reference and does nothing when the value is absent.
    ''' </summary>
    Public Sub Remove(ByVal Value As Role)
        MyBase.InnerList.Remove(Value)
    End Sub
    ''' <summary>
    ''' An out-of-range index throws from the inner list before the Nothing check; a Nothing entry
    ''' at a valid index is left in place.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        Dim t As Role = CType(Me.InnerList.Item(index), Role)
        If Not t Is Nothing Then
            Me.InnerList.RemoveAt(index)
        End If
    End Sub
End Class

''' <summary>
''' An Org is one parent-child link between departments, with OrderID giving the child's position
''' under its parent.
''' </summary>
Public Class Org
    Public Sub New()

    End Sub
    Public Sub New(ByVal Com As Company, ByVal ID As Integer, ByVal P As Department, ByVal C As Department, ByVal OrderID As Integer)
        Me.mCompany = Com
        Me.mID = ID
        Me.mParent = P
        Me.mChild = C
        Me.mOrderID = OrderID
        ' Points the child's Belong back at this link; Level walks upward through Belong.
        If Not C Is Nothing Then
            C.Belong = Me
        End If
    End Sub
#Region " 属性 "
    Private mCompany As Company
    Public Property Company() As Company
        Get
            Return mCompany
        End Get
        Set(ByVal Value As Company)
            mCompany = Value
        End Set
    End Property

    Private mID As Integer
    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    Private mParent As Department
    Public Property Parent() As Department
        Get
            Return mParent
        End Get
        Set(ByVal Value As Department)
            mParent = Value
        End Set
    End Property

    Private mChild As Department
    Public Property Child() As Department
        Get
            Return mChild
        End Get
        Set(ByVal Value As Department)
            mChild = Value
        End Set
    End Property

    Private mOrderID As Integer
    Public Property OrderID() As Integer
        Get
            Return mOrderID
        End Get
        Set(ByVal Value As Integer)
            mOrderID = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero when there is no parent, else the parent department's own link level plus one. For
    ''' example, a link under a root-level child department has level 1. Every ancestor department
    ''' needs Belong set for this to work.
    ''' </summary>
    Public ReadOnly Property Level() As Integer
        Get
            If Me.Parent Is Nothing OrElse Not TypeOf Parent Is Department Then
                Return 0
            Else
                Return Me.Parent.Belong.Level + 1
            End If
        End Get
    End Property

    Private _SubGroup As Boolean
    Public Property SubGroup() As Boolean
        Get
            Return _SubGroup
        End Get
        Set(ByVal value As Boolean)
            _SubGroup = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Opens the shared connection and saves this link and its whole subtree in one transaction.
    ''' Any error shows a message, rolls everything back and returns False. The connection is closed
    ''' in every case.
    ''' </summary>
    Public Function Save() As Boolean
        DC.Connection.Open()
        Dim T As SqlClient.SqlTransaction = DC.Connection.BeginTransaction()
        Try
            Save_Loop(T)
            T.Commit()
            Return True
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            T.Rollback()
            Return False
        Finally
            DC.Connection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Needs an open connection and transaction T. It inserts this link, reads back its new ID,
    ''' then renumbers the child's links 1..n in collection order and saves each depth-first. A
    ''' child with three links gets OrderIDs 1, 2 and 3.
    ''' </summary>
    Public Sub Save_Loop(ByVal T As SqlClient.SqlTransaction)
        Dim SQL As String = "Insert Into Org (PID,CID,OrderID) Values (" & Me.mParent.ID & "," & Me.mChild.ID & "," & Me.mOrderID & ")"
        DC.T_ExecuteNonQuery(T, SQL)
        ' The identity value generated by this connection's insert is taken as this row's ID.
        SQL = "Select Convert(int, @@IDENTITY) As ID"
        Me.mID = DC.T_GetTable(T, SQL).Rows(0).Item("ID")
        For i As Integer = 1 To Me.Child.Orgs.Count
            Me.mChild.Orgs(i).mOrderID = i
            Me.Child.Orgs(i).Save_Loop(T)
        Next
    End Sub
    ''' <summary>
    ''' Writes only OrderID, locating the row by parent and child IDs rather than by ID.
    ''' </summary>
    Public Sub Update()
        DC.ExecuteNonQuery("Update Org Set OrderID=" & Me.mOrderID & " Where PID=" & Me.mParent.ID & " And CID=" & Me.mChild.ID)
    End Sub
End Class
Public Class Orgs
    ''' <summary>
    ''' VB Collection: positions run from 1 to Count and entries may carry optional string keys.
    ''' </summary>
    Private mCol As New Microsoft.VisualBasic.Collection
    Public ReadOnly Property Count() As Integer
        Get
            Return Me.mCol.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Org
        Get
            Return CType(Me.mCol.Item(index), Org)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As String) As Org
        Get
            Return CType(Me.mCol.Item(index), Org)
        End Get
    End Property

    ''' <summary>
    ''' Before wins when both Before and After are given. GetIndex returns 0 for an Org not in the
    ''' collection, which is outside the Collection's 1-based range. The default key, vbNullString,
    ''' means the entry has no key.
    ''' </summary>
    Public Sub Add(ByVal Org As Org, Optional ByVal key As String = vbNullString, Optional ByVal Before As Org = Nothing, Optional ByVal After As Org = Nothing)
        If Before Is Nothing And After Is Nothing Then
            Me.mCol.Add(Org, key, Nothing, Nothing)
        ElseIf Not Before Is Nothing Then
            Dim AnoIndex As Integer = GetIndex(Before)
            Me.mCol.Add(Org, key, AnoIndex, Nothing)
        Else
            Dim AnoIndex As Integer = GetIndex(After)
            Me.mCol.Add(Org, key, Nothing, AnoIndex)
        End If
    End Sub


    Public Sub Remove(ByVal index As Integer)
        Me.mCol.Remove(index)
    End Sub

    Public Sub Remove(ByVal index As String)
        Me.mCol.Remove(index)
    End Sub

    ''' <summary>
    ''' Removes only the first entry that is the same reference; an absent Org leaves the collection
    ''' unchanged.
    ''' </summary>
    Public Sub Remove(ByVal Org As Org)
        For i As Integer = 1 To Me.mCol.Count
            If CType(Me.mCol.Item(i), Org) Is Org Then
                Me.mCol.Remove(i)
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the 1-based position by reference identity, or 0 when the Org is absent.
    ''' </summary>
    Public Function GetIndex(ByVal O As Org) As Integer
        For i As Integer = 1 To Me.mCol.Count
            If CType(Me.mCol.Item(i), Org) Is O Then
                Return i
            End If
        Next
        Return 0
    End Function
End Class

''' <summary>
''' Wraps a single HR row read by ID; the indexer returns any column by name. With the parameterless
''' constructor dr is Nothing, so the indexer needs the ID constructor to have run.
''' </summary>
Public Class HR
    Private dr As DataRow

    Public Sub New()

    End Sub
    Public Sub New(ByVal mHR_ID As Integer)
        dr = DC.GetRow("Select * From HR Where HR_ID=" & mHR_ID, Nothing)
    End Sub
    Default Public ReadOnly Property Data(ByVal Field As String) As Object
        Get
            Return dr.Item(Field)
        End Get
    End Property
End Class
