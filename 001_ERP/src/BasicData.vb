''' <summary>
''' Department wraps one row of the Department table, filled either from a row the caller already
''' has or by reading the row for a given ID, and Departments holds a list of them tied to one
''' Company. Instances do not follow the database: Update writes straight to the table without
''' touching the object's fields. GetUpperDepartment follows the Org table from a department to its
''' parent, and Get_DepOrder walks that chain upward to build one numeric sort key with three
''' decimal digits per level.
''' </summary>
Public Class Department
    Private mID As Integer
    Private mName As String
    Private mEnglish_Name As String
    Private mDescription As String
    Private mOrgs As Orgs
    Private mCompany As Company
    Private mBelong As Org
    Private mPersonal_Documents As Long
    Private mRoot As Long
    Private mHide As Boolean
    Private mSettle_Bu_ID As Integer
    Private mFile_Lib_ID As Integer
    Private mDep_Level As Integer
    Private mDep_Level_No As Integer
    Private mDep_Order As Long
    Private _Company_ID As Integer
    Private _SubGroup As Boolean
    Private _IsVirtual As Boolean 'true: are department virtual, false: Are physical departments
    Property Company_ID As Integer
        Get
            Return _Company_ID
        End Get
        Set(ByVal value As Integer)
            _Company_ID = value
        End Set
    End Property
    ''' <summary>
    ''' Builds a department from values alone; Company_ID, Root, File_Lib_ID, Personal_Documents and
    ''' the level fields stay at 0, and Company and Belong stay Nothing until set.
    ''' </summary>
    Public Sub New(ByVal I As Integer, ByVal N As String, ByVal En As String, ByVal D As String, ByVal B As Integer, ByVal Hide As Boolean, ByVal IsSubGroup As Boolean, ByVal V As Boolean)
        mID = I
        mName = N
        mEnglish_Name = En
        mDescription = D
        mOrgs = New Orgs
        mHide = Hide
        mSettle_Bu_ID = B
        Me.SubGroup = IsSubGroup
        Me.IsVirtual = V

    End Sub
    ''' <summary>
    ''' Department_ID, Department_Name and Company_ID are read directly, while every other column
    ''' goes through Isnull or NotNull with a default; Company and Belong are left for the caller to
    ''' set.
    ''' </summary>
    Public Sub New(ByVal Dr As DataRow)
        mID = Dr("Department_ID")
        mName = Dr("Department_Name")
        Me.Company_ID = Dr("Company_ID")
        mEnglish_Name = DataControl.DC.Isnull(Dr("Department_English_Name"), "")
        mDescription = DataControl.DC.NotNull(Dr("Department_Description"))
        mPersonal_Documents = DataControl.DC.Isnull(Dr("Personal_Documents"), 0)
        mRoot = DataControl.DC.Isnull(Dr("Root"), 0)
        mHide = DataControl.DC.Isnull(Dr("Hide"), False)
        mSettle_Bu_ID = DataControl.DC.Isnull(Dr("Settle_Bu_ID"), 0)
        mFile_Lib_ID = DataControl.DC.Isnull(Dr("File_Lib_ID"), 0)
        mDep_Level = DataControl.DC.Isnull(Dr("Dep_Level"), 0)
        mDep_Level_No = DataControl.DC.Isnull(Dr("Dep_Level_No"), 0)
        mDep_Order = DataControl.DC.Isnull(Dr("Dep_Order"), 0)
        Me.SubGroup = DataControl.DC.Isnull(Dr("Subgroup"), False)
        Me.IsVirtual = DataControl.DC.Isnull(Dr("IsVirtual"), False)
        mOrgs = New Orgs
    End Sub

    ''' <summary>
    ''' Reads the row for DepID and maps it exactly as the DataRow constructor does, so keep the two
    ''' column lists in step when a column is added.
    ''' </summary>
    Public Sub New(ByVal DepID As Integer)

        Dim Dr As DataRow = DataControl.DC.GetRow("Select * From Department Where Department_ID=" & DepID, Nothing)
        Me.mID = Dr("Department_ID")
        Me.mName = Dr("Department_Name")
        Me.Company_ID = Dr("Company_ID")
        mEnglish_Name = DataControl.DC.Isnull(Dr("Department_English_Name"), "")
        mDescription = DataControl.DC.NotNull(Dr("Department_Description"))
        mPersonal_Documents = DataControl.DC.Isnull(Dr("Personal_Documents"), 0)
        mRoot = DataControl.DC.Isnull(Dr("Root"), 0)
        mHide = DataControl.DC.Isnull(Dr("Hide"), False)
        mSettle_Bu_ID = DataControl.DC.Isnull(Dr("Settle_Bu_ID"), 0)
        mFile_Lib_ID = DataControl.DC.Isnull(Dr("File_Lib_ID"), 0)
        mDep_Level = DataControl.DC.Isnull(Dr("Dep_Level"), 0)
        mDep_Level_No = DataControl.DC.Isnull(Dr("Dep_Level_No"), 0)
        mDep_Order = DataControl.DC.Isnull(Dr("Dep_Order"), 0)
        Me.SubGroup = DataControl.DC.Isnull(Dr("Subgroup"), False)
        Me.IsVirtual = DataControl.DC.Isnull(Dr("IsVirtual"), False)
        mOrgs = New Orgs
    End Sub

    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    Public Property English_Name() As String
        Get
            Return mEnglish_Name
        End Get
        Set(ByVal Value As String)
            mEnglish_Name = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal Value As String)
            mDescription = Value
        End Set
    End Property

    Public Property Orgs() As Orgs
        Get
            Return mOrgs
        End Get
        Set(ByVal Value As Orgs)
            mOrgs = Value
        End Set
    End Property

    Public Property Company() As Company
        Get
            Return mCompany
        End Get
        Set(ByVal Value As Company)
            mCompany = Value
        End Set
    End Property

    Public Property Belong() As Org
        Get
            Return mBelong
        End Get
        Set(ByVal Value As Org)
            mBelong = Value
        End Set
    End Property

    Public Property Root() As Long
        Get
            Return mRoot
        End Get
        Set(ByVal Value As Long)
            mRoot = Value
        End Set
    End Property

    Public Property File_Lib_ID() As Integer
        Get
            Return mFile_Lib_ID
        End Get
        Set(ByVal Value As Integer)
            mFile_Lib_ID = Value
        End Set
    End Property


    Public Property Personal_Documents() As Long
        Get
            Return mPersonal_Documents
        End Get
        Set(ByVal Value As Long)
            mPersonal_Documents = Value
        End Set
    End Property

    Public Property Hide() As Boolean
        Get
            Return mHide
        End Get
        Set(ByVal Value As Boolean)
            mHide = Value
        End Set
    End Property


    Public Property Settle_Bu_ID() As Integer
        Get
            Return mSettle_Bu_ID
        End Get
        Set(ByVal Value As Integer)
            mSettle_Bu_ID = Value
        End Set
    End Property

    Public Property Dep_Level() As Integer
        Get
            Return mDep_Level
        End Get
        Set(ByVal Value As Integer)
            mDep_Level = Value
        End Set
    End Property

    Public Property Dep_Level_No() As Integer
        Get
            Return mDep_Level_No
        End Get
        Set(ByVal Value As Integer)
            mDep_Level_No = Value
        End Set
    End Property

    Public Property Dep_Order() As Long
        Get
            Return mDep_Order
        End Get
        Set(ByVal Value As Long)
            mDep_Order = Value
        End Set
    End Property
    Property SubGroup As Boolean
        Get
            Return _SubGroup
        End Get
        Set(ByVal value As Boolean)
            _SubGroup = value
        End Set
    End Property
    Property IsVirtual As Boolean
        Get
            Return _IsVirtual
        End Get
        Set(ByVal value As Boolean)
            _IsVirtual = value
        End Set
    End Property

    ''' <summary>
    ''' Writes to the row whose Department_ID is the ID argument, which need not be this object's
    ''' ID, and leaves this object's fields unchanged, so callers must set the properties or reload
    ''' to see new values. Booleans are sent as 1 or 0.
    ''' </summary>
    Public Function Update(ByVal ID As Long, ByVal N As String, ByVal EN As String, ByVal Des As String, ByVal Bu_ID As Integer, ByVal Hide As Boolean, ByVal IsSubGroup As Boolean, ByVal IsVirtual As Boolean) As Boolean
        Dim H As Integer = IIf(Hide, 1, 0)
        Dim subGroup As Integer = IIf(IsSubGroup, 1, 0)
        Dim isVrt As Integer = IIf(IsVirtual, 1, 0)
        Return DataControl.DC.ExecuteNonQuery("Update Department Set Department_Name='" & DataControl.DC.Y(N) & "', Department_English_Name='" & DataControl.DC.Y(EN) & "', Department_Description='" & DataControl.DC.Y(Des) & "', Settle_Bu_ID=" & Bu_ID & ", Hide=" & H & ", subGroup =" & subGroup & ",IsVirtual = " & isVrt & "  Where Department_ID=" & ID)
    End Function


    ''' <summary>
    ''' Org links a child (CID) to its parent (PID); only the first matching Org row is read. No Org
    ''' row or a PID of 0 gives Nothing, which ends the climb in Get_DepOrder. The parent is built
    ''' from its row, so its Company is not set.
    ''' </summary>
    Public Function GetUpperDepartment() As Department
        Dim CT1 As DataTable = DataControl.DC.GetTable("Select * From Org Where CID=" & ID, True)
        If CT1.Rows.Count = 0 Then Return Nothing
        Dim CDPID1 As Integer = CT1.Rows(0)("PID")
        If CDPID1 = 0 Then Return Nothing
        Dim DR1 As DataRow = DataControl.DC.GetRow("Select * From Department Where Department_ID=" & CDPID1, Nothing)
        Return New Department(DR1)
    End Function

    ''' <summary>
    ''' Level 1 holds its 1-based rank among its company's level-1 departments (by orderid) times
    ''' 10^15; levels 2 to 6 add Dep_Level_No times 1000^(6 - level) to the parent's key. Example: a
    ''' level-3 department numbered 7, under a level-2 numbered 4, under the third level-1
    ''' department, gives 3*10^15 + 4*10^12 + 7*10^9 = 3,004,007,000,000,000.
    ''' </summary>
    Public Shared Function Get_DepOrder(ByVal Dep As Department) As Long
        ' A missing parent adds nothing to the key.
        If Dep Is Nothing Then Return 0
        If Dep.Dep_Level = 1 Then
            ' Level 1 returns without recursing; the Isnull default of 1 stands in as the rank
            ' when Find_In_Table finds nothing for this ID.
            Return CLng(DataControl.DC.Isnull(DataControl.DC.Find_In_Table(DataControl.DC.GetTable("Select ROW_NUMBER() Over (order by orderid) As R, Department_ID From Org " & " Inner Join Department On org.CID=Department.Department_ID " & " Where Org.Company_ID=" & Dep.Company_ID & " And Department.Dep_Level=1 ", True), "Department_ID", CLng(Dep.ID), "R"), 1)) * 1000L * 1000L * 1000L * 1000L * 1000L
        End If
        ' The loop multiplies by 1000 once per level from Dep_Level up to 5: level 2 gives 10^12,
        ' level 5 gives 1000, level 6 gives 1. A level of 0 also lands here, with M = 10^18.
        ' Levels stay apart in the key only while each Dep_Level_No is below 1000.
        If Dep.Dep_Level <= 6 Then
            Dim M As Long = 1
            For I As Integer = Dep.Dep_Level To 5
                M *= 1000
            Next
            Return Dep.Dep_Level_No * M + Get_DepOrder(Dep.GetUpperDepartment)
        Else
            ' Deeper levels add no digits of their own, so they tie with their nearest ancestor at
            ' level 6 or above.
            Return Get_DepOrder(Dep.GetUpperDepartment)
        End If
    End Function


    ''' <summary>
    ''' True when no HR_Adm row names this department; a missing result row counts the same as a
    ''' count of 0.
    ''' </summary>
    Friend Function HaveNoHR() As Boolean
        Dim Cnt As DataRow = DataControl.DC.GetRow("Select Count(*) As C From HR_Adm Where Department_ID=" & ID, Nothing)
        If Cnt Is Nothing Then Return True
        If Cnt("C") > 0 Then Return False Else Return True
    End Function
End Class
''' <summary>
''' Typed list over CollectionBase's InnerList; the row-based constructors stamp each department
''' with the given Company.
''' </summary>
Public Class Departments
    Inherits CollectionBase

    Public Function Add(ByVal Value As Department) As Department
        InnerList.Add(Value)
        Return Value
    End Function

    Public Function Item(ByVal Index As Integer) As Department
        Return CType(InnerList(Index), Department)
    End Function

    Public Sub Remove(ByVal Value As Department)
        InnerList.Remove(Value)
    End Sub

    ''' <summary>
    ''' Removes by value, so if the same instance also sits earlier in the list, that earlier entry
    ''' goes instead; a Nothing entry is left in place, and an index out of range throws.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        Dim Vvalue As Department = CType(Me.InnerList(index), Department)
        If Not Vvalue Is Nothing Then InnerList.Remove(Vvalue)
    End Sub
    Public Sub New()

    End Sub
    Public Sub New(ByVal Com As Company, ByVal dt As DataTable)


        ' Each row goes through the DataRow constructor, so Department_ID, Department_Name and
        ' Company_ID must be filled in every row.
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim Dep As Department = New Department(dt.Rows(i))
            Dep.Company = Com
            InnerList.Add(Dep)
        Next
    End Sub
    Public Sub New(ByVal Com As Company, ByVal drsDep As DataRow())

        For i As Integer = 0 To drsDep.Length - 1
            Dim Dep As Department = New Department(drsDep(i))
            Dep.Company = Com
            InnerList.Add(Dep)
        Next
    End Sub
    ''' <summary>
    ''' Linear scan returning the first department with a matching ID, or Nothing when none matches.
    ''' </summary>
    Public Function Get_ByID(ByVal ID As Integer) As Department
        For Each DP As Department In InnerList
            If DP.ID = ID Then Return DP
        Next
        Return Nothing
    End Function
End Class
