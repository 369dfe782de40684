' Wraps one row of a file library's PFT table, which can be a file, a folder or a shortcut to
' either, and holds its hierarchy position as a HierarchyID in f_NodeID. Related objects (the
' library, the active version, the parent folder, the shortcut target) are loaded lazily and
' cached in private fields. The library's database name must be set as the connection default
' before any row is loaded, which is why every constructor and Other_Ini does that first. Paths,
' sizes, subtree listings and searches are built as SQL against the library's database using
' NodeID ancestry. Access for an HR_ID is decided by ordered layers: admin, limited folders,
' library-wide grants, shared folders and creator. Uploads compare a local directory with the
' stored children and then hand the resulting difference table to t_File_Lib operations.
Imports DataControl
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports C1.Win.C1Command.C1CommandDock

<Serializable()>
Partial Public Class t_PFT
    Inherits BaseTable
    ''' <summary>
    ''' Exposes f_FI_ID, the row key used in every WHERE clause built here and, together with
    ''' f_File_Lib_ID, the basis of equality.
    ''' </summary>
    Public Property FI_ID As Long
        Get
            Return f_FI_ID
        End Get
        Set(ByVal value As Long)
            f_FI_ID = value
        End Set
    End Property
    ''' <summary>
    ''' Cached active version; filled by the FV getter, or replaced directly by New_PFT_With_FV,
    ''' Change_Active_FV and Update_My_FV.
    ''' </summary>
    Private mFV As t_FV
    ''' <summary>
    ''' Loads the version only when f_Active_FV is positive. With 0 the getter returns Nothing and
    ''' tries again on every call, because nothing is cached.
    ''' </summary>
    Public Property FV() As t_FV
        Get
            If mFV Is Nothing Then
                ' Reads File_Lib first, so the library is resolved, or created from its id, before
                ' the version is loaded.
                If f_Active_FV > 0 Then mFV = New t_FV(File_Lib, f_Active_FV)
            End If
            Return mFV
        End Get
        Set(ByVal value As t_FV)
            mFV = value
        End Set
    End Property
    Private mDes As t_PFT
    ''' <summary>
    ''' Target of a shortcut row. It is loaded through the (library id, FI_ID) constructor, so the
    ''' target can live in a different library from this row.
    ''' </summary>
    Public Property DesFile() As t_PFT
        Get
            If mDes Is Nothing Then
                ' All three conditions must hold: the row is a shortcut and both the target
                ' library id and the target file id are nonzero; otherwise the getter returns
                ' Nothing.
                If f_ShortCut And f_Des_Lib_ID <> 0 And f_Des_File <> 0 Then
                    mDes = New t_PFT(f_Des_Lib_ID, f_Des_File)
                End If
            End If
            Return mDes
        End Get
        Set(ByVal value As t_PFT)
            mDes = value
        End Set
    End Property
    Private mFolder As t_PFT = Nothing
    ''' <summary>
    ''' Parent folder, loaded from the same library by the f_Folder id. A row with f_Folder of 0 or
    ''' less has no parent object and returns Nothing.
    ''' </summary>
    Public Property Folder() As t_PFT
        Get
            If mFolder Is Nothing Then
                If f_Folder > 0 Then
                    mFolder = New t_PFT(File_Lib, f_Folder)
                End If
            End If
            Return mFolder
        End Get
        Set(ByVal value As t_PFT)
            mFolder = value
        End Set
    End Property
    ''' <summary>
    ''' Builds a fresh index value from the three keys on each call; it is filled field by field and
    ''' not cached.
    ''' </summary>
    Public ReadOnly Property PFT_Index As PFT_Index
        Get
            Dim Idx As PFT_Index
            Idx.File_Lib_ID = f_File_Lib_ID
            Idx.FI_ID = f_FI_ID
            Idx.NodeID = f_NodeID
            Return Idx
        End Get
    End Property
    ''' <summary>
    ''' Canonical text of the HierarchyID (for example "/2/5/"). It is spliced into
    ''' Convert(HierarchyID,'...') by the path, size, subtree and search queries.
    ''' </summary>
    Public ReadOnly Property NodeString As String
        Get
            Return f_NodeID.ToString
        End Get
    End Property
    ''' <summary>
    ''' For another t_PFT, equality is decided by operator =, meaning same library and same FI_ID.
    ''' Any other object falls back to the base comparison.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf (obj) Is t_PFT Then
            Return Me = CType(obj, t_PFT)
        Else
            Return MyBase.Equals(obj)
        End If
    End Function
    ''' <summary>
    ''' Nothing on either side, including both sides, yields False. Two instances loaded separately
    ''' for library 3, FI_ID 40 are equal; FI_ID 40 in library 3 and FI_ID 40 in library 4 are not.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As t_PFT, ByVal obj2 As t_PFT) As Boolean
        If obj1 Is Nothing Or obj2 Is Nothing Then Return False
        If obj1.f_File_Lib_ID = obj2.f_File_Lib_ID AndAlso obj1.f_FI_ID = obj2.f_FI_ID Then
            Return True
        Else
            Return False
        End If
    End Operator
    ''' <summary>
    ''' The exact opposite of operator =, so Nothing on either side yields True.
    ''' </summary>
    Public Shared Operator <>(ByVal obj1 As t_PFT, ByVal obj2 As t_PFT) As Boolean
        If obj1 Is Nothing Or obj2 Is Nothing Then Return True
        If obj1.f_File_Lib_ID = obj2.f_File_Lib_ID AndAlso obj1.f_FI_ID = obj2.f_FI_ID Then
            Return False
        Else
            Return True
        End If
    End Operator
    Private _File_Lib As t_File_Lib
    ''' <summary>
    ''' Resolves the library lazily: first through ERP_SHB.Get_File_Lib, and if that gives Nothing,
    ''' by constructing a t_File_Lib from f_File_Lib_ID.
    ''' </summary>
    Public Property File_Lib() As t_File_Lib
        Get
            If _File_Lib Is Nothing Then
                _File_Lib = ERP_SHB.Get_File_Lib(f_File_Lib_ID)
            End If
            If _File_Lib Is Nothing Then
                _File_Lib = New t_File_Lib(f_File_Lib_ID)
            End If
            Return _File_Lib
        End Get
        Set(ByVal value As t_File_Lib)
            _File_Lib = value
        End Set
    End Property
    ''' <summary>
    ''' Points the base connection defaults at the given library's database before the row is
    ''' fetched. The later GetRow and any BaseTable update then target that database, and the passed
    ''' library object becomes the cached File_Lib.
    ''' </summary>
    Public Sub New(FLib As t_File_Lib, FI_ID As Long)
        Default_ConnectionString = DC.Get_Connection_DB_String(FLib.f_Db_Name)
        Default_DataBase = FLib.f_Db_Name
        _File_Lib = FLib
        ' Table and IDCol come from BaseTable. FI_ID is concatenated as a number, and a single row
        ' is fetched and copied into the fields.
        Dim S As String = "Select * From " & Table & " Where " & IDCol & "=" & FI_ID
        Dim Dr As DataRow = FLib.GetRow(S)
        FillObject_ByDataRow(Dr)
    End Sub
    ''' <summary>
    ''' Same load as the library-object constructor, but the library is looked up by id. Unlike the
    ''' File_Lib getter there is no fallback construction, and _File_Lib is dereferenced
    ''' immediately.
    ''' </summary>
    Public Sub New(FLib_ID As Long, FI_ID As Long)
        _File_Lib = ERP_SHB.Get_File_Lib(FLib_ID)
        Default_ConnectionString = DC.Get_Connection_DB_String(_File_Lib.f_Db_Name)
        Default_DataBase = _File_Lib.f_Db_Name
        Dim S As String = "Select * From " & Table & " Where " & IDCol & "=" & FI_ID
        Dim Dr As DataRow = _File_Lib.GetRow(S)
        FillObject_ByDataRow(Dr)
    End Sub
    ''' <summary>
    ''' When the row carries a positive library id, replaces the cached library with
    ''' t_File_Lib.Get_Lib and repoints the connection defaults at its database. A row with id 0
    ''' keeps whatever defaults were already set.
    ''' </summary>
    Public Overrides Sub Other_Ini()
        If f_File_Lib_ID > 0 Then
            File_Lib = t_File_Lib.Get_Lib(f_File_Lib_ID)
            Default_ConnectionString = DC.Get_Connection_DB_String(_File_Lib.f_Db_Name)
            Default_DataBase = _File_Lib.f_Db_Name
        End If
    End Sub
    ''' <summary>
    ''' Behaves like the parameterless Other_Ini; the DataRow argument is not read.
    ''' </summary>
    Public Overrides Sub Other_Ini(Dr As DataRow)
        If f_File_Lib_ID > 0 Then
            File_Lib = t_File_Lib.Get_Lib(f_File_Lib_ID)
            Default_ConnectionString = DC.Get_Connection_DB_String(_File_Lib.f_Db_Name)
            Default_DataBase = _File_Lib.f_Db_Name
        End If
    End Sub
    ''' <summary>
    ''' Builds both objects from one joined row, such as the rows from dtGetDirectSubFiles, so no
    ''' second query is needed for the version. When FV_ID is empty or 0, as on a left join with no
    ''' version, FV is left to the lazy getter.
    ''' </summary>
    Public Shared Function New_PFT_With_FV(dr As DataRow) As t_PFT
        Dim f As New t_PFT(dr)
        If DC.Isnull(dr("FV_ID"), 0) > 0 Then
            f.FV = New t_FV(dr)
        End If
        Return f
    End Function
    ''' <summary>
    ''' Returns the library name followed by backslash-separated folder names down to this node. A
    ''' null NodeID gives "" and a level-0 node gives only the library name.
    ''' </summary>
    Public Function Get_Full_Path() As String
        If f_NodeID.IsNull Then
            Return ""
        End If
        Dim S As String = NodeString
        Dim L As Integer
        L = GetLevel()
        If L = 0 Then
            Return File_Lib.f_Lib_Name
        End If
        ' The whole lookup runs as one SQL batch: it parses the node text once into @Nx and then
        ' declares one variable per ancestor.
        Dim SNodeDeclare As String = "Declare @Nx HierarchyID;" & vbCrLf
        SNodeDeclare &= "Select @Nx = Convert(HierarchyID,'" & S & "');" & vbCrLf
        ' GetAncestor(0) is the node itself, so @N0..@N(L-1) cover this node and every ancestor
        ' except the level-0 root. For "/2/5/" (L=2), @N0=/2/5/ and @N1=/2/.
        For N As Integer = 0 To L - 1
            Dim d As String
            d = "Declare @N" & N & " HierarchyID;" & vbCrLf
            d &= "Select @N" & N & " = @Nx.GetAncestor(" & N & ");" & vbCrLf
            SNodeDeclare &= d
        Next
        Dim SNode As String = "@N0"
        For N As Integer = 1 To L - 1
            SNode &= ",@N" & N
        Next
        ' Ordering by level puts the top-most folder first. The result is then read in order,
        ' giving for example "Lib\A\B".
        SNodeDeclare &= "Select * From PFT Where NodeID In (" & SNode & ") Order By NodeID.GetLevel()"
        Dim DT As DataTable = File_Lib.GetTable(SNodeDeclare)
        Dim SS = File_Lib.f_Lib_Name
        ' Appends each name with a backslash; rows the IN list does not find are simply absent
        ' from the path.
        For i As Integer = 0 To DT.Rows.Count - 1
            SS = SS & "\" & DT.Rows(i)(c_Name)
        Next
        Return SS
    End Function
    ''' <summary>
    ''' 获取文件夹的目录层次。
    ''' No.1     0
    ''' |--No.2  1
    ''' |--No.3  1
    ''' |--|--No.4    2
    ''' |--|--|--No.5    3
    ''' </summary>
    Public Function GetLevel() As Integer
        ' Null NodeID gives -1, which callers can tell apart from the root level 0.
        If f_NodeID.IsNull Then
            Return -1
        End If
        ' GetLevel is read through Object, and a boxed SqlInt16 is unwrapped through its Value.
        ' Any other result is converted with CInt.
        Dim Lvl As Object = f_NodeID.GetLevel()
        If TypeOf Lvl Is SqlTypes.SqlInt16 Then
            Return CType(Lvl, SqlTypes.SqlInt16).Value
        Else
            Return CInt(Lvl)
        End If
    End Function
#Region "返回共享文件夹"
    ''' <summary>
    ''' Looks up the share record by library id and FI_ID through DC. Only the first matching row is
    ''' used, and Nothing is returned when there is none.
    ''' </summary>
    Public Function Get_Share_Folder_Info() As t_File_Share_Folder
        Dim DT As DataTable = DC.GetTable("Select * From File_Share_Folder Where File_Lib_ID=" & f_File_Lib_ID & " And FI_ID=" & f_FI_ID, True)
        If DT.Rows.Count = 0 Then Return Nothing
        Return New t_File_Share_Folder(DT.Rows(0))
    End Function
#End Region
#Region "返回受限访问文件夹"
    ''' <summary>
    ''' Same lookup pattern as the share record, against File_Limit_Folder. Nothing means the row
    ''' has no limit record, even if its Limited flag is set.
    ''' </summary>
    Public Function Get_Limit_Folder_Info() As t_File_Limit_Folder
        Dim DT As DataTable = DC.GetTable("Select * From File_Limit_Folder Where File_Lib_ID=" & f_File_Lib_ID & " And FI_ID=" & f_FI_ID, True)
        If DT.Rows.Count = 0 Then Return Nothing
        Return New t_File_Limit_Folder(DT.Rows(0))
    End Function
#End Region
#Region "是否副本/快捷方式/文件/文件夹"
    '实副本
    Public Function Is_Real_File() As Boolean
        ' The four predicates split the (FF, ShortCut) flag pairs: (False, False) is a real file,
        ' (True, True) a shortcut folder, (False, True) a shortcut file and (True, False) a
        ' folder, so exactly one of them holds for any row.
        If f_FF = False And f_ShortCut = False Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function Is_ShortCutFolder() As Boolean
        If f_FF And f_ShortCut Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function Is_ShortCutFile() As Boolean
        If Not f_FF And f_ShortCut Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function Is_Folder() As Boolean
        If f_FF And Not f_ShortCut Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function Is_A_NR_File() As Boolean
        ' Counts NR_File rows for this library and FI_ID through DC; any count above zero gives
        ' True.
        Dim Row1 As DataRow = DC.GetRow("Select Count(*) As C From NR_File Where File_Lib_ID=" & f_File_Lib_ID & " And FI_ID=" & FI_ID)
        If Row1("C") > 0 Then
            Return True
        End If
        Return False
    End Function
    Public Function Is_A_Au_File() As Boolean
        ' Same count-based test against the Au_File table.
        Dim Row1 As DataRow = DC.GetRow("Select Count(*) As C From Au_File Where File_Lib_ID=" & f_File_Lib_ID & " And FI_ID=" & FI_ID)
        If Row1("C") > 0 Then
            Return True
        End If
        Return False
    End Function
#End Region
#Region "文件大小"
    ''' <summary>
    ''' Plain folders sum the Length of each active version under this node. Real files take their
    ''' own version length, and shortcuts of either kind return 0.
    ''' </summary>
    Public Function Get_Size() As Long
        Dim BT As Long = 0
        If Is_Folder() Then
            ' IsDescendantOf counts the folder itself. Hidden and really deleted rows are
            ' excluded, and the inner join skips rows whose Active_FV matches no FV row; Isnull
            ' turns an empty subtree into 0.
            Dim S1 As String = "Select Isnull(Sum(Length),0) As L From PFT Inner Join FV On PFT.Active_FV=FV.FV_ID Where PFT.Real_Deleted =0 And PFT.Hide=0 And PFT.NodeID.IsDescendantOf(Convert(HierarchyID,'" & NodeString & "')) = 1"
            BT = File_Lib.GetRow(S1)("L")
        End If
        If Is_Real_File() Then
            BT = FV.f_Length
        End If
        Return BT
    End Function
#End Region
#Region "文件夹权限"
    Public Function Shared_Folders_Have_Me() As List(Of t_File_Share_Folder)
    End Function
#End Region
#Region "变更最新版本号。"
    ''' <summary>
    ''' 变更最新版本号。
    ''' </summary>
    Public Function Change_Active_FV(Another_FV_ID As Long) As Boolean
        ' Asking for the version already active is a no-op that returns True. Otherwise the column
        ' is saved and the cached FV is reloaded, and True is returned.
        If f_Active_FV = Another_FV_ID Then Return True

        f_Active_FV = Another_FV_ID
        ' Persists only the Active_Fv column through BaseTable.Update, before FV is rebuilt from
        ' the new id.
        Update("Active_Fv")
        FV = New t_FV(File_Lib, f_Active_FV)
        Return True
    End Function
    ''' <summary>
    ''' The in-memory id and FV are set first, and the column update is then queued on the caller's
    ''' Op against the library's database. Saving happens when the caller finishes that Op, not
    ''' here.
    ''' </summary>
    Public Sub Update_My_FV(mop As DataControl.Op, NewFV As t_FV)
        f_Active_FV = NewFV.f_FV_ID
        FV = NewFV
        mop.Update("PFT", c_Active_FV, New Object() {NewFV.f_FV_ID}, c_FI_ID, f_FI_ID, File_Lib.f_Db_Name)
    End Sub
#End Region
    ''' <summary>
    ''' Passes a comma-separated column list straight to the base update, as Change_Property does
    ''' with "Name,File_Remark,KeyWord".
    ''' </summary>
    Public Overloads Sub Update(F As String)
        MyBase.Update(F)
    End Sub
#Region "属性修改"
    ''' <summary>
    ''' Sets the three fields and writes them together in a single Update call.
    ''' </summary>
    Public Function Change_Property(Name As String, Remark As String, KeyWords As String)

        f_Name = Name
        f_File_Remark = Remark

        f_KeyWord = KeyWords
        Update("Name,File_Remark,KeyWord")
    End Function
#End Region
#Region "获取直属子文件（夹）"
    Public Function Get_Direct_Sub_By_Name(Name As String) As t_PFT
        ' Searches only direct children with this exact name, and Real_Deleted must equal this
        ' row's own flag, so a really deleted folder searches among really deleted children. The
        ' name is passed through DC.Y before quoting, and only the first row is used.
        Dim S = "Select * From PFT Where Folder=" & f_FI_ID & " And Name='" & DC.Y(Name) & "' And Real_Deleted=" & IIf(f_Real_Deleted, 1, 0)
        Dim Dt As DataTable = File_Lib.GetTable(S)
        If Dt.Rows.Count = 0 Then Return Nothing
        Return New t_PFT(Dt.Rows(0))
    End Function
    Public Function Get_Direct_Sub_File_By_Name(Name As String) As t_PFT
        ' FF=0 keeps non-folder rows, so shortcut files match here as well as real files.
        Dim S = "Select * From PFT Where Folder=" & f_FI_ID & " And Name='" & DC.Y(Name) & "' And Real_Deleted=" & IIf(f_Real_Deleted, 1, 0) & " And FF=0 "
        Dim Dt As DataTable = File_Lib.GetTable(S)
        If Dt.Rows.Count = 0 Then Return Nothing
        Return New t_PFT(Dt.Rows(0))
    End Function
    Public Function Get_Direct_Sub_Folder_By_Name(FolderName As String) As t_PFT
        ' FF=1 keeps folder rows, which includes shortcut folders.
        Dim S = "Select * From PFT Where Folder=" & f_FI_ID & " And Name='" & DC.Y(FolderName) & "' And Real_Deleted=" & IIf(f_Real_Deleted, 1, 0) & " And FF=1 "
        Dim Dt As DataTable = File_Lib.GetTable(S)
        If Dt.Rows.Count = 0 Then Return Nothing
        Return New t_PFT(Dt.Rows(0))
    End Function
#End Region
    ''' <summary>
    ''' Lists direct children in the same deletion state as this row. Folders are kept only when the
    ''' given HR_ID can read them; files and shortcut files are always kept.
    ''' </summary>
    Public Function Get_Sub_Files_Readable(HR_ID As Integer) As List(Of t_PFT)
        Dim ret As New List(Of t_PFT)
        Dim DT1 As DataTable = File_Lib.GetTable("Select * From PFT Where Folder=" & f_FI_ID & " And Real_Deleted=" & IIf(f_Real_Deleted, 1, 0))
        For i As Integer = 0 To DT1.Rows.Count - 1
            Dim P1 As New t_PFT(DT1.Rows(i))
            If P1.Is_Folder() Then
                If P1.Is_Accessible_For_HR(HR_ID, File_Access.Read) Then ret.Add(P1)
            Else
                ret.Add(P1)
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Rows from different libraries are never related. Within one library the HierarchyID test
    ''' also returns True for the node itself.
    ''' </summary>
    Public Function IsDescendantOf(P As t_PFT) As Boolean
        If f_File_Lib_ID <> P.f_File_Lib_ID Then Return False
        Return f_NodeID.IsDescendantOf(P.f_NodeID)
    End Function
    Public Overrides Function ToString() As String
        Return f_File_Lib_ID & " " & f_FI_ID & " " & f_Name
    End Function
    ''' <summary>
    ''' Re-reads full PFT rows for a table that only needs File_Lib_ID and Fi_ID columns, running
    ''' one IN query per distinct library. A Nothing table returns Nothing and an empty table
    ''' returns an empty list. Output is grouped by library in order of first appearance, and a
    ''' repeated FI_ID yields a single row.
    ''' </summary>
    Public Shared Function Convert_DT_To_List(DT As DataTable) As List(Of t_PFT)
        If DT Is Nothing Then Return Nothing
        Dim LP As New List(Of t_PFT)
        Dim LL As New List(Of Integer)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim FLID As Integer = DT.Rows(i)(c_File_Lib_ID)
            If Not LL.Contains(FLID) Then LL.Add(FLID)
        Next
        For i As Integer = 0 To LL.Count - 1
            Dim FLID As Integer = LL(i)
            ' Picks this library's rows out of the input table; DC.SQL_Get_List then builds the IN
            ' list from their Fi_ID values.
            Dim DRs() As DataRow = DT.Select("File_Lib_ID=" & FLID)
            Dim Flib As t_File_Lib = t_File_Lib.Get_Lib(FLID)
            Dim SIDs = DC.SQL_Get_List(DRs, "Fi_ID")
            Dim DTT As DataTable = Flib.GetTable("Select * From PFT Where FI_ID In " & SIDs)
            For j As Integer = 0 To DTT.Rows.Count - 1
                Dim PFT1 As New t_PFT(DTT.Rows(j))
                LP.Add(PFT1)
            Next
        Next
        Return LP
    End Function
    ''' <summary>
    ''' Checks the current role (theRole.HR_ID) for Read access.
    ''' </summary>
    Public Function Is_Limited_And_No_Access() As Boolean
        Return Is_Limited_And_No_Access(theRole.HR_ID, File_Access.Read)
    End Function
    ''' <summary>
    ''' True only when the Limited flag is set, a limit record exists and that record denies access.
    ''' An unlimited row, or one missing its record, returns False, so False does not mean access is
    ''' granted.
    ''' </summary>
    Public Function Is_Limited_And_No_Access(HR_ID As Integer, Access As File_Access) As Boolean
        If f_Limited = False Then Return False
        Dim LFL As t_File_Limit_Folder = Get_Limit_Folder_Info()
        If LFL Is Nothing Then Return False
        Return Not LFL.Is_Accessible_For_HR(HR_ID, Access)
    End Function
    ''' <summary>
    ''' Mirror of Is_Limited_And_No_Access: True only when a limit record exists and grants access.
    ''' For an unlimited row both methods return False.
    ''' </summary>
    Public Function Is_Limited_And_Have_Access(HR_ID As Integer, Access As File_Access) As Boolean
        If f_Limited = False Then Return False
        Dim LFL As t_File_Limit_Folder = Get_Limit_Folder_Info()
        If LFL Is Nothing Then Return False
        Return LFL.Is_Accessible_For_HR(HR_ID, Access)
    End Function
    ''' <summary>
    ''' Checks the current role for Read access.
    ''' </summary>
    Public Function Contain_Limited_And_No_Access() As Boolean
        Return Contain_Limited_And_No_Access(theRole.HR_ID, File_Access.Read)
    End Function
    ''' <summary>
    ''' Asks the library for the limit folders related to this node and returns True as soon as one
    ''' denies access. A Nothing or empty list gives False.
    ''' </summary>
    Public Function Contain_Limited_And_No_Access(HR_ID As Integer, Access As File_Access) As Boolean
        Dim List_Limit_Folder As List(Of t_File_Limit_Folder) = File_Lib.Get_Sub_File_Limit_Folders(Me)
        If List_Limit_Folder Is Nothing OrElse List_Limit_Folder.Count = 0 Then Return False
        Dim Is_A_Access As Boolean = True
        For i As Integer = 0 To List_Limit_Folder.Count - 1
            If List_Limit_Folder(i).Is_Accessible_For_HR(HR_ID, Access) = False Then
                Is_A_Access = False
                Exit For
            End If
        Next
        Return Not Is_A_Access
    End Function
    Public Function Is_Accessible_For_HR() As Boolean
        Return Is_Accessible_For_HR(theRole.HR_ID, File_Access.Read)
    End Function
    ''' <summary>
    ''' Only plain folders take the folder rules. Real files and both kinds of shortcut go through
    ''' the file rules.
    ''' </summary>
    Public Function Is_Accessible_For_HR(HR_ID As Integer, Access As File_Access) As Boolean
        If Is_Folder() Then
            Return Is_Accessible_For_HR_Folder(HR_ID, Access)
        Else
            Return Is_Accessible_For_HR_File(HR_ID, Access)
        End If
    End Function
    ''' <summary>
    ''' Checks run in a fixed order and the first decisive result wins. Because the limit checks
    ''' come before the library-wide and creator grants, a limit record that denies access cannot be
    ''' overridden by those later grants.
    ''' </summary>
    Private Function Is_Accessible_For_HR_Folder(HR_ID As Integer, Access As File_Access) As Boolean

#Region "断受限访问文件夹"
        If File_Lib.Is_Adminable_For_HR(HR_ID) Then Return True
        If Is_Limited_And_Have_Access(HR_ID, Access) Then Return True
        If Is_Limited_And_No_Access(HR_ID, Access) Then Return False
        ' Only for Delete: every limited subfolder below must also allow Delete. Otherwise an
        ' informational message is shown and access is refused.
        If Access = File_Access.Delete AndAlso Check_Delete_Sub_Limit_Folder_OK() = False Then
            MsgBox("文件夹含有受限访问的内容，该内容你没有获得删除授权。", MsgBoxStyle.Information)
            Return False
        End If
#End Region
#Region "文件库层次的权限授权"
        ' Library-wide grant; it is reached only when no limit record decided the outcome above.
        If File_Lib.Is_Accessible_For_HR(HR_ID, Access) Then Return True
#End Region
#Region "检查是否在共享文件夹里面，而且是开放权限给你"
        ' Grants access when any shared folder of the library both contains this folder and grants
        ' the requested access to this HR_ID.
        If File_Lib.File_Share_Folders IsNot Nothing Then
            For i As Integer = 0 To File_Lib.File_Share_Folders.Count - 1
                Dim FSF As t_File_Share_Folder = File_Lib.File_Share_Folders(i)
                If FSF.Contain_PFT(Me) AndAlso FSF.Is_Accessible_For_HR(HR_ID, Access) Then Return True
            Next
        End If
#End Region
#Region "是創建者"
        ' The creator passes last, after every other grant has been tried.
        If f_Creater = HR_ID Then Return True
#End Region
        Return False
    End Function
    ''' <summary>
    ''' Collects limited folders strictly below this node that are not really deleted; FI_ID&lt;&gt;
    ''' excludes the node itself. Each one is checked for Delete by the current role, stopping at
    ''' the first denial. Rows without a limit record do not block.
    ''' </summary>
    Private Function Check_Delete_Sub_Limit_Folder_OK() As Boolean
        Dim S As String = "Select * From PFT Where FF=1 And Limited=1 And Real_Deleted=0 And NodeID.IsDescendantOf(CONVERT(HierarchyID,'" & NodeString & "'))=1 And FI_ID<>" & f_FI_ID
        Dim DT As DataTable = File_Lib.GetTable(S)
        If DT.Rows.Count = 0 Then Return True
        Dim Result As Boolean = True
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim P As New t_PFT(DT.Rows(i))
            Dim LFL As t_File_Limit_Folder = P.Get_Limit_Folder_Info()
            If LFL IsNot Nothing AndAlso LFL.Is_Accessible_For_HR(theRole.HR_ID, File_Access.Delete) = False Then
                Result = False
                Exit For
            End If
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Admin and creator pass first. For Read, co-sign and audit readers of the file pass
    ''' next.
    ''' </summary>
    Private Function Is_Accessible_For_HR_File(HR_ID As Integer, Access As File_Access) As Boolean
        '管理者
        If File_Lib.Is_Adminable_For_HR(HR_ID) Then Return True
        '是創建者
        If f_Creater = HR_ID Then Return True

        ' Only Read gets the co-sign and audit reader shortcuts; other access kinds go straight on
        ' to the limit-folder check.
        Select Case Access
            Case File_Access.Read
#Region "是會簽文件讀者"
                If t_NR.Check_Reader(Me, HR_ID) Then Return True
#End Region
#Region "是審計文件讀者"
                If t_Audit.Check_Reader(Me, HR_ID) Then Return True
#End Region
        End Select


        '这个文件是否在受限访问文件夹
        If File_Lib.File_Limit_Folders IsNot Nothing Then
            ' The first limit folder that contains the file decides the outcome outright.
            ' Library-wide and shared-folder grants are therefore never reached for a file inside
            ' a limit folder.
            For i1 As Integer = 0 To File_Lib.File_Limit_Folders.Count - 1
                Dim LFL As t_File_Limit_Folder = File_Lib.File_Limit_Folders(i1)
                If LFL.Contain_PFT(Me) Then
                    If LFL.Is_Accessible_For_HR(HR_ID, Access) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        End If

        '文件库层次的权限授权
        If File_Lib.Is_Accessible_For_HR(HR_ID, Access) Then Return True

        '检查是否在共享文件夹里面，而且是开放权限给你
        If File_Lib.File_Share_Folders IsNot Nothing Then
            ' Same shared-folder grant as the folder rules, reached only when no limit folder
            ' contains the file.
            For i As Integer = 0 To File_Lib.File_Share_Folders.Count - 1
                Dim FSF As t_File_Share_Folder = File_Lib.File_Share_Folders(i)
                If FSF.Contain_PFT(Me) AndAlso FSF.Is_Accessible_For_HR(HR_ID, Access) Then Return True
            Next
        End If

        ' No layer granted access.
        Return False
    End Function
#Region "文件图标"
    ''' <summary>
    ''' Folders use the c_Folder icon and shortcuts the c_ShortCut icon. Real files use a
    ''' per-extension "_Big" icon from ERP_SHB.Imgs, loaded on first use.
    ''' </summary>
    Public Function Get_File_Icon32() As System.Drawing.Icon
        If Is_Folder() Then
            Return ERP_SHB.Imgs(c_Folder)
        ElseIf Is_Real_File() Then
            If Imgs_HasIcon(f_Ext) = False Then
                Imgs_LoadIcon(f_Ext)
            End If
            Return ERP_SHB.Imgs(f_Ext & "_Big")
        Else
            Return ERP_SHB.Imgs(c_ShortCut)
        End If
    End Function
    ''' <summary>
    ''' Same selection as Get_File_Icon32, but real files take the "_Small" icon of their extension.
    ''' </summary>
    Public Function Get_File_Icon16() As System.Drawing.Icon
        If Is_Folder() Then
            Return ERP_SHB.Imgs(c_Folder)
        ElseIf Is_Real_File() Then
            If Imgs_HasIcon(f_Ext) = False Then
                Imgs_LoadIcon(f_Ext)
            End If
            Return ERP_SHB.Imgs(f_Ext & "_Small")
        Else
            Return ERP_SHB.Imgs(c_ShortCut)
        End If
    End Function
    ''' <summary>
    ''' Checking only the "_Big" key is enough because Imgs_LoadIcon adds both keys together or
    ''' neither.
    ''' </summary>
    Private Function Imgs_HasIcon(Ext As String) As Boolean
        If ERP_SHB.Imgs.ContainsKey(Ext & "_Big") Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Creates a temporary file with the extension, reads its large and small shell icons, caches
    ''' them under Ext_Big and Ext_Small, and deletes the temporary file.
    ''' </summary>
    Public Shared Sub Imgs_LoadIcon(Ext As String)
        Try
            ' Prevents a second Add of an existing key, which would throw on the dictionary.
            If ERP_SHB.Imgs.ContainsKey(Ext & "_Big") Then Exit Sub
            Dim TempNLogFileName As String = ERP_SHB.GetTempFile(Ext)
            Dim theIcon As System.Drawing.Icon = ERP_SHB.SH_Icon(TempNLogFileName)
            Dim theIconSmall As System.Drawing.Icon = ERP_SHB.SH_IconSmall(TempNLogFileName)
            ' When no large icon comes back, nothing is cached, so the next call for that
            ' extension tries again.
            If theIcon IsNot Nothing Then
                ERP_SHB.Imgs.Add(Ext & "_Big", theIcon)
                ERP_SHB.Imgs.Add(Ext & "_Small", theIconSmall)
            End If
            My.Computer.FileSystem.DeleteFile(TempNLogFileName)
        Catch ex As Exception

        End Try

    End Sub
#End Region
#Region "所有子层级文件夹和子直属文件"
    ''' <summary>
    ''' Returns plain, visible, not really deleted folders at every depth below this node, excluding
    ''' the node itself.
    ''' </summary>
    Public Function dtGetSubFolders_All_Levels() As DataTable
        Dim S As String = "Select * From PFT Where FF=1 And ShortCut=0 And Hide=0 And Real_Deleted=0 And NodeID.IsDescendantOf(CONVERT(HierarchyID,'" & NodeString & "'))=1 And FI_ID<>" & f_FI_ID
        Return File_Lib.GetTable(S)
    End Function
    ''' <summary>
    ''' Lists direct children joined to their active version, with folders first and then the oldest
    ''' created first. Rows with Deleted, Hide or ShortCut set are left out. Empty-string columns
    ''' keep the table shape expected by callers.
    ''' </summary>
    Public Function dtGetDirectSubFiles() As DataTable
        Dim Fl As t_File_Lib = ERP_SHB.Get_File_Lib(f_File_Lib_ID)
        Dim DbName As String = Fl.f_Db_Name

        Dim S1 As String = ""
        S1 &= "SELECT PFT.FI_ID, PFT.Program_ID, PFT.Company_ID, PFT.Department_ID, PFT.Folder, PFT.FF, PFT.ShortCut, PFT.Des_File, PFT.Name, PFT.Ext, PFT.Active_FV, PFT.Creater, PFT.CreationTime, PFT.ReadScope, PFT.ModifyScope, PFT.AccessPassword, PFT.DeleteScope, PFT.Ref_Count, PFT.KeyWord, PFT.Deleted, PFT.Deleter, PFT.DeleteTime, PFT.File_Remark, PFT.Hide, FV.FV_ID,FV.FV, FV.UpdateTime, FV.Length, shb.dbo.Get_KB(fv.length) As KB, FV.LastAccessTime, FV.OriginalPC, FV.OriginalPath, FV.FV_Remark, FV.FileDB, FV.OriCreateTime, FV.OriModifyTime, FV.OriAccessTime, FV.OriAttribHide, FV.OriAttribReadonly, FV.OriAttribArchive, FV.OriIP, FV.OriMac,fv.FileHostIP,Fv.Filedb,FV.FLS_ID,FV.Small,FV.UploaderName, '' AS Abstract,'' As Downloader,  PFT.CreaterName, '' As Department_Name, '' As Program_Name, pft.f_hide,PFT.File_Lib_ID,PFT.NodeID, PFT.Shared, PFT.Limited "
        ' The left join also requires FV.FI_ID to match this row, so a child with no version, such
        ' as a folder, still appears with null FV columns.
        S1 &= " FROM  PFT Left JOIN  FV ON PFT.FI_ID = FV.FI_ID AND PFT.Active_FV = FV.FV_ID "
        S1 &= " Where PFT.Folder=" & f_FI_ID & " And PFT.Deleted = 0 And PFT.Hide=0 And PFT.ShortCut=0"
        S1 &= " Order By FF Desc, PFT.CreationTime Asc"
        ' Uses the library's management connection and closes it once the table has been read.
        Dim Cn As SqlClient.SqlConnection = Fl.OpenSQLConnection_Manage_DB
        Dim dt As DataTable = DC.GetTable(Cn, S1)
        Cn.Close()
        Return dt
    End Function
    ''' <summary>
    ''' Each row carries its version columns, so New_PFT_With_FV fills FV without extra queries.
    ''' </summary>
    Public Function Get_ListOf_Sub_Files() As List(Of t_PFT)
        Dim dt As DataTable = dtGetDirectSubFiles()
        Dim L As New List(Of t_PFT)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim P As t_PFT = t_PFT.New_PFT_With_FV(dt.Rows(i))
            L.Add(P)
        Next
        Return L
    End Function
#End Region
#Region "文件重命名"
    ''' <summary>
    ''' NewName is a base name. For a real file with an extension, "report" plus Ext "docx" becomes
    ''' "report.docx", while folders and shortcuts store the name exactly as given. Invalid names
    ''' return False after ValidFileName's message.
    ''' </summary>
    Public Function Rename(NewName As String) As Boolean
        If ValidFileName(NewName) = False Then Return False
        If Is_Real_File() And f_Ext <> "" Then NewName = NewName & "." & f_Ext
        ' The statement switches to the library's database itself, because it runs on a separately
        ' created Op.
        Dim S1 As String = "Use [" & File_Lib.f_Db_Name & "]; Update PFT Set Name='" & DC.Y(NewName) & "' Where FI_ID=" & f_FI_ID
        Dim RenameOK As Boolean = True
        Try
            Dim X1 = New DataControl.Op(2000008, "重命名", False, False, "")
            X1.ExecuteNonQuery(S1)
            X1.Commit()
            ' The in-memory name changes only after Commit succeeds. On an exception the details
            ' are shown and False is returned.
            f_Name = NewName
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            RenameOK = False
        End Try
        Return RenameOK
    End Function
    ''' <summary>
    ''' Rejects names that are blank after trimming, and names containing any of the nine characters
    ''' \ / : ? * " &lt; &gt; |. The first failing check returns. Every character check shows the
    ''' same message listing all nine, and only when ShowMsg is True.
    ''' </summary>
    Public Shared Function ValidFileName(Name As String, Optional ShowMsg As Boolean = True) As Boolean
        If Name.Trim = "" Then
            If ShowMsg Then MsgBox("文件名不能为空！")
            Return False
        End If
        If Name.Contains("\") Then
            If ShowMsg Then MsgBox("文件名中不可以包含下列字符：" & vbCrLf & vbCrLf & "\/:?*""<>|")
            Return False
        End If
        If Name.Contains("/") Then
            If ShowMsg Then MsgBox("文件名中不可以包含下列字符：" & vbCrLf & vbCrLf & "\/:?*""<>|")
            Return False
        End If
        If Name.Contains(":") Then
            If ShowMsg Then MsgBox("文件名中不可以包含下列字符：" & vbCrLf & vbCrLf & "\/:?*""<>|")
            Return False
        End If
        If Name.Contains("?") Then
            If ShowMsg Then MsgBox("文件名中不可以包含下列字符：" & vbCrLf & vbCrLf & "\/:?*""<>|")
            Return False
        End If
        If Name.Contains("*") Then
            If ShowMsg Then MsgBox("文件名中不可以包含下列字符：" & vbCrLf & vbCrLf & "\/:?*""<>|")
            Return False
        End If
        If Name.Contains("""") Then
            If ShowMsg Then MsgBox("文件名中不可以包含下列字符：" & vbCrLf & vbCrLf & "\/:?*""<>|")
            Return False
        End If
        If Name.Contains("<") Then
            If ShowMsg Then MsgBox("文件名中不可以包含下列字符：" & vbCrLf & vbCrLf & "\/:?*""<>|")
            Return False
        End If
        If Name.Contains(">") Then
            If ShowMsg Then MsgBox("文件名中不可以包含下列字符：" & vbCrLf & vbCrLf & "\/:?*""<>|")
            Return False
        End If
        If Name.Contains("|") Then
            If ShowMsg Then MsgBox("文件名中不可以包含下列字符：" & vbCrLf & vbCrLf & "\/:?*""<>|")
            Return False
        End If
        Return True
    End Function
#End Region
#Region "文件夹概要信息"
    ''' <summary>
    ''' Builds a summary string from three queries on the library database. It reports direct
    ''' children at any visibility, the number of visible non-shortcut files at every depth below,
    ''' and their total active-version size formatted by AA.Get_MB.
    ''' </summary>
    Public Function Get_Content_Stat() As String
        Dim S As String
        ' Direct children only, so hidden rows and subfolders both count here.
        S = "Select Count(*) As C From PFT Where Real_Deleted = 0 And Folder=" & f_FI_ID
        Dim C As Long = File_Lib.GetRow(S)("C")
        S = "Select Count(*) As C From PFT Where FF=0 And ShortCut=0 And Hide=0 And Real_Deleted=0 And NodeID.IsDescendantOf(CONVERT(HierarchyID,'" & NodeString & "'))=1 And FI_ID<>" & f_FI_ID
        Dim C1 As Long = File_Lib.GetRow(S)("C")
        ' Uses the same file filter as the previous count. The inner join drops files with no
        ' matching version, and Isnull turns an empty result into 0.
        S = "Select Isnull(Sum(FV.Length),0) As C From PFT " & vbCrLf & "        Inner Join FV On PFT.Active_FV=FV.FV_ID" & vbCrLf & "        Where FF=0 And ShortCut=0 And Hide=0 And Real_Deleted=0 And NodeID.IsDescendantOf(CONVERT(HierarchyID,'" & NodeString & "'))=1 And PFT.FI_ID<>" & f_FI_ID
        Dim C2 As Long = File_Lib.GetRow(S)("C")
        Return "直接对象：" & C & "个，所有下属文件" & C1 & "个，文件大小" & AA.Get_MB(C2)
    End Function
#End Region
    ''' <summary>
    ''' Returns the text after the last backslash: "C:\a\b.txt" gives "b.txt". Without a backslash
    ''' LastIndexOf is -1, so the whole string comes back; a trailing backslash gives "".
    ''' </summary>
    Public Shared Function GetShortFileName(FullFilePath As String) As String
        Dim i As Integer = FullFilePath.LastIndexOf("\")
        Return FullFilePath.Substring(i + 1)

    End Function
    ''' <summary>
    ''' Re-reads the row directly from the library database, qualified by database name, so the
    ''' check reflects the stored state rather than the loaded fields. A missing row or Real_Deleted
    ''' set gives False.
    ''' </summary>
    Public Function Instant_Check_Exist() As Boolean
        If File_Lib Is Nothing Then Return False
        Dim dt As DataTable = DC.GetTable("Select Fi_ID, Hide, Real_Deleted From " & File_Lib.f_Db_Name & ".dbo.PFT Where FI_ID=" & FI_ID, True)
        If dt.Rows.Count = 0 Then Return False
        ' A null Real_Deleted is treated as False, so the row counts as existing.
        If DC.Isnull(dt.Rows(0)(c_Real_Deleted), False) = True Then Return False
        Return True
    End Function
#Region "搜索"
    ''' <summary>
    ''' Searches below this folder. The filter comes from the file name text and the content text,
    ''' and the query runs on the library database.
    ''' </summary>
    Public Function dtSearch_SP(txtFileName As String, txtFileTxt As String) As DataTable
        Dim SQL_Find1 As String = Get_Search_SQL_Finds(txtFileName, txtFileTxt)
        Dim S As String = Get_Search_SQL(Me, SQL_Find1)
        Return File_Lib.GetTable(S)
    End Function
    ''' <summary>
    ''' With only a name it builds a LIKE '%name%' filter, and with both it adds a full-text
    ''' CONTAINS on FV.Abstract. With an empty name only the CONTAINS part is used, so the caller
    ''' must supply at least one of the two.
    ''' </summary>
    Public Shared Function Get_Search_SQL_Finds(xn As String, xc As String) As String
        Dim sf As String
        If xn <> "" Then
            sf = "Name Like '%" & DC.Y(xn) & "%'"
            If xc <> "" Then sf &= " And Contains(Fv.Abstract,'" & DC.Y(xc) & "') "
        Else
            sf = "Contains(Fv.Abstract,'" & DC.Y(xc) & "')"
        End If
        Return sf
    End Function
    ''' <summary>
    ''' Returns every not really deleted row below the folder, excluding the folder itself, with
    ''' version columns, a KB figure and a Path from dbo.Get_Full_Path. Find_Where_SQL is appended
    ''' after "And", so it must be a complete predicate. The left join keeps rows that have no
    ''' version.
    ''' </summary>
    Public Shared Function Get_Search_SQL(Folder As t_PFT, Find_Where_SQL As String) As String
        Dim SQ1 As String
        SQ1 = "Select PFT.*," & s_FV() & ",shb.dbo.Get_KB(fv.length) As KB, dbo.Get_Full_Path(PFT.FI_ID) As Path "
        SQ1 &= " From PFT " & " Left Join FV On PFT.Active_FV=FV.FV_ID "
        SQ1 &= " Where PFT.Real_Deleted =0 And PFT.FI_ID<>" & Folder.f_FI_ID & " And NodeID.IsDescendantOf(Convert(HierarchyID,'" & Folder.NodeString & "')) = 1  And " & Find_Where_SQL
        Return SQ1
    End Function
    ''' <summary>
    ''' Lists FV columns qualified by table name, for use alongside PFT.* in the search query.
    ''' </summary>
    Public Shared Function s_FV() As String
        Dim S As String = ""
        S &= "[FV].[FV_ID],[FV].[FI_ID],[FV].[FV],[FV].[UpdateTime],[FV].[Length],[FV].[LastAccessTime],[FV].[OriginalPC],[FV].[OriginalPath],[FV].[FV_Remark]," & vbCrLf
        S &= "[FV].[FileDB],[FV].[FileHostIP],[FV].[OriCreateTime],[FV].[OriModifyTime],[FV].[OriAccessTime],[FV].[OriAttribHide],[FV].[OriAttribReadonly]," & vbCrLf
        S &= "[FV].[OriAttribArchive],[FV].[OriIP],[FV].[OriMac],[FV].[Old_FV]" & vbCrLf
        Return S
    End Function
#End Region
#Region "上传："
#Region "上传文件夹：工具函数。--------------------------------"
    ''' <summary>
    ''' For a drive root such as C:\ the DirectoryInfo Name is the root itself and contains ":\". A
    ''' name starting with "\\" is also rejected. An ordinary subfolder's Name is just its last
    ''' segment and passes.
    ''' </summary>
    Public Shared Function Check_Upload_Folder_Net_Or_WholeDriver(LocalPath As String) As Boolean
        Dim di As New DirectoryInfo(LocalPath)
        If di.Name.StartsWith("\\") Then Return True
        If di.Name.Contains(":\") Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Starts a fresh difference table and fills it recursively, starting from this folder.
    ''' </summary>
    Public Function CompareLocalFolderGetFilesToUpload(LocalDi As DirectoryInfo) As DataTable
        Dim dtDiff As DataTable = BuildCompareResultDataTable()
        CompareGetFilesToUpload(dtDiff, LocalDi, Me)
        Return dtDiff
    End Function
    ''' <summary>
    ''' 返回一个空的 comparefoldet 结果表。
    ''' </summary>
    Public Function BuildCompareResultDataTable() As DataTable
        Dim DT As New DataTable
        DC.Build_DataTable_Add_Column(DT, "类型", "System.String")
        DC.Build_DataTable_Add_Column(DT, "本地文件", "System.String")
        DC.Build_DataTable_Add_Column(DT, "操作", "System.String")
        DC.Build_DataTable_Add_Column(DT, c_FI_ID, "System.Int64")
        DC.Build_DataTable_Add_Column(DT, "文件个数", "System.Int64")
        Return DT
    End Function
    ''' <summary>
    ''' Appends one difference row. FI_ID is 0 for items that do not exist yet.
    ''' </summary>
    Public Sub InsertNewDiff(dtDiff As DataTable, Type As String, LocalFile As String, Operation As String, FI_ID As Long, Count As Long)
        Dim DR As DataRow = dtDiff.NewRow
        DR("类型") = Type
        DR("本地文件") = LocalFile
        DR("操作") = Operation
        DR(c_FI_ID) = FI_ID
        DR("文件个数") = Count
        dtDiff.Rows.Add(DR)
    End Sub
    ''' <summary>
    ''' Walks a local directory against one stored folder and adds a row for each file to upload or
    ''' update and each folder to upload whole. Existing subfolders are compared recursively. A
    ''' folder the current role cannot read because of a limit record is skipped entirely, together
    ''' with its subtree.
    ''' </summary>
    Public Sub CompareGetFilesToUpload(dtDiff As DataTable, LocalDi As DirectoryInfo, NetFolder As t_PFT)
        '本地的文件，是否已经在网上存在并验证是相同的。
        If NetFolder.Is_Limited_And_No_Access(theRole.HR_ID, File_Access.Read) Then Exit Sub

        Dim Dt As DataTable = PF.dtGetFile(NetFolder)
        '文件
        For Each Fi As FileInfo In LocalDi.GetFiles
            Dim FName As String = Fi.Name
            ' Matches on FF=0, ShortCut=0 and the exact name, so a stored shortcut with the same
            ' name does not count and the local file is treated as new.
            Dim Dr As DataRow = DC.Find_In_Table_First_Row(Dt, "FF,ShortCut,Name", 0, 0, FName)
            '没有这样的文件.
            If Dr Is Nothing Then
                InsertNewDiff(dtDiff, "文件", Fi.FullName, "上传", 0, 1)
            Else
                Dim FFT As t_PFT = New_PFT_With_FV(Dr)
                ' An existing file is marked for update only when the role can write it and the
                ' local copy is later modified. Otherwise it produces no row.
                If FFT.Is_Accessible_For_HR(ERP_SHB.theRole.HR_ID, File_Access.Write) Then
                    If t_File_Lib.IsLocalFileLaterModified(Fi, FFT) Then
                        InsertNewDiff(dtDiff, "文件", Fi.FullName, "更新", Dr(c_FI_ID), 1)
                    End If
                End If
            End If
        Next

        '文件夹
        For Each Di As DirectoryInfo In LocalDi.GetDirectories
            Dim DName As String = Di.Name
            Dim Dr As DataRow = DC.Find_In_Table_First_Row(Dt, "FF,ShortCut,Name", 1, 0, DName)

            If Dr Is Nothing Then
                '没有这个文件夹，递归计算文件数，返回上传整个文件夹。
                Dim FileCount As Long = t_File_Lib.GetLocalFolder_AllSubFileCount(Di)
                InsertNewDiff(dtDiff, "文件夹", Di.FullName, "上传", 0, FileCount)
            Else
                ' Recurses with the stored folder as the new reference point, so nested
                ' differences are added to the same table.
                Dim F1 As New t_PFT(Dr)
                CompareGetFilesToUpload(dtDiff, Di, F1)
            End If
        Next
    End Sub
#End Region
#Region "上传文件或者文件夹。"
#Region "上传文件。"
    ''' <summary>
    ''' Uploads each file picked in a multi-select dialog. Files that are declined or refused are
    ''' left out of the result, and cancelling the dialog returns an empty list.
    ''' </summary>
    Public Function Exe_UploadFiles(Optional pbProgress As Object = Nothing) As List(Of t_PFT)
        Dim LP As New List(Of t_PFT)
        Dim Dlg As New OpenFileDialog
        Dlg.Multiselect = True
        Dlg.Title = "从本地电脑上传文件到服务器，请选择文件..."
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To Dlg.FileNames.Length - 1
                Dim FullFileName As String = Dlg.FileNames(i)
                Dim PFT As t_PFT = Exe_UploadFile(FullFileName, pbProgress)

                If PFT IsNot Nothing Then LP.Add(PFT)
            Next
        End If
        Return LP
    End Function
    ''' <summary>
    ''' A name clash with an existing non-folder child asks whether to overwrite. Overwriting
    ''' requires PF.CheckFileAccess_Deletable and returns the existing object, while answering No
    ''' reaches the end of the function, which yields Nothing.
    ''' </summary>
    Private Function Exe_UploadFile(FullFileName As String, Optional pbProgress As Object = Nothing) As t_PFT
        Dim FILI As New FileInfo(FullFileName)
        Dim FileName As String = FILI.Name
        Dim ExistFile As t_PFT = Get_Direct_Sub_File_By_Name(FileName)
        If ExistFile Is Nothing Then
            Return Instant_Exe_Upload_File(FullFileName, pbProgress)
        Else
            If MsgBox("当前文件夹已经存在文件" & FileName & "，是否覆盖?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "文件上传") = MsgBoxResult.Yes Then
                If PF.CheckFileAccess_Deletable(ExistFile) = False Then
                    MsgBox("你没有获得授权，删除/覆盖此文件[" & ExistFile.f_Name & "]。", MsgBoxStyle.Information, "文件系统")
                    Return Nothing
                Else
                    Instant_Exe_Upload_File_Cover(ExistFile, FullFileName, pbProgress)
                    Return ExistFile
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' The new row object comes from the Op's OP_Result_Object. When the Op is Nothing the function
    ''' ends without a value and returns Nothing.
    ''' </summary>
    Public Function Instant_Exe_Upload_File(LocalFileFullPath As String, Optional pbProgress As Object = Nothing) As t_PFT
        Dim mop As DataControl.Op = t_File_Lib.op_Upload_File(New FileInfo(LocalFileFullPath), Me, pbProgress)
        If mop IsNot Nothing Then Return mop.OP_Result_Object
    End Function
    ''' <summary>
    ''' Same pattern as Instant_Exe_Upload_File, using the cover operation on the existing row.
    ''' </summary>
    Public Function Instant_Exe_Upload_File_Cover(ExistFile As t_PFT, LocalFileFullPath As String, Optional pbProgress As Object = Nothing) As t_PFT
        Dim mop As DataControl.Op = t_File_Lib.op_Upload_File_Cover(New FileInfo(LocalFileFullPath), ExistFile, pbProgress)
        If mop IsNot Nothing Then Return mop.OP_Result_Object
    End Function
#End Region
#Region "上传文件夹"
    ''' <summary>
    ''' Picks a folder in a dialog and refuses drive roots and paths caught by
    ''' Check_Upload_Folder_Net_Or_WholeDriver. A cancelled dialog returns Nothing.
    ''' </summary>
    Public Function Exe_UploadFolder(Optional Pb As Object = Nothing) As t_PFT
        Dim fd As New FolderBrowserDialog
        fd.Description = "上传整个文件夹"
        If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Check_Upload_Folder_Net_Or_WholeDriver(fd.SelectedPath) Then
                MsgBox("不可以上传整个驱动盘或网络路径", MsgBoxStyle.Information, "上传文件夹")
                Return Nothing
            Else
                Return Exe_UploadFolder(fd.SelectedPath, Pb)
            End If
        End If
    End Function
    ''' <summary>
    ''' A local folder whose name matches no direct child folder is uploaded as new. An existing one
    ''' goes through the interactive sync instead.
    ''' </summary>
    Public Function Exe_UploadFolder(LocalFolderPath As String, Optional Pb As Object = Nothing) As t_PFT
        Dim LocalDIFO As New DirectoryInfo(LocalFolderPath)
        Dim LocalFolderName As String = LocalDIFO.Name
        Dim ExistFolder As t_PFT = Get_Direct_Sub_Folder_By_Name(LocalFolderName)
        If ExistFolder Is Nothing Then
            Return Instant_Exe_Upload_Folder(LocalFolderPath, Pb)
        Else
            Instant_SyncUpdateFolder(LocalDIFO, ExistFolder, Pb)
        End If
    End Function
    ''' <summary>
    ''' Uploads the whole local tree under this folder through t_File_Lib.op_Upload_Folder and
    ''' returns the Op's result object.
    ''' </summary>
    Public Function Instant_Exe_Upload_Folder(LocalFolderFullPath As String, Optional Pb As Object = Nothing) As t_PFT
        Dim mop As DataControl.Op = t_File_Lib.op_Upload_Folder(New DirectoryInfo(LocalFolderFullPath), Me, 0, Pb)
        If mop IsNot Nothing Then Return mop.OP_Result_Object
    End Function
#End Region
#Region "更新一个文件夹。"
    ''' <summary>
    ''' Yes shows the differences before uploading, No uploads directly and Cancel stops. The
    ''' comparison runs in both the Yes and No cases; an empty difference table returns False
    ''' without uploading.
    ''' </summary>
    Public Function Instant_SyncUpdateFolder(LocalDi As DirectoryInfo, ExistFolder As t_PFT, Optional pbUploading As Object = Nothing) As Boolean
        Dim V As DialogResult = MsgBox("文件夹" & LocalDi.Name & "已经存在！" & vbCrLf & _
        "系统将判断已有文件夹与本地文件夹的差异。是否要查看内容差异？" & vbCrLf & _
        "'是'：显示内容差异，再决定是否继续上传；" & vbCrLf & _
        "'否'：开始上传更新；" & vbCrLf & _
        "'取消'：取消本操作，停止上传。", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Information, "上传文件夹")
        If V = Windows.Forms.DialogResult.Cancel Then Return False
        Dim dtCompare As DataTable = ExistFolder.CompareLocalFolderGetFilesToUpload(LocalDi)
        If dtCompare.Rows.Count = 0 Then
            '没有差异，不用更新。
            Return False
        End If
        If V = Windows.Forms.DialogResult.Yes Then
            Dim FCR As New frmCompareFolderResult(dtCompare)
            FCR.StartPosition = FormStartPosition.CenterParent
            Dim RF As DialogResult = FCR.ShowDialog()
            ' Cancelling the comparison form also stops, before anything is uploaded.
            If RF = Windows.Forms.DialogResult.Cancel Then Return False
        End If
        Return Instant_Exe_Sync_Upload_Folder(dtCompare, ExistFolder, LocalDi, pbUploading)
    End Function
    ''' <summary>
    ''' Hands the difference table to t_File_Lib.op_Sync_Upload_Folder and returns its result.
    ''' </summary>
    Private Function Instant_Exe_Sync_Upload_Folder(dtDiff As DataTable, ExistFolder As t_PFT, LocalDi As DirectoryInfo, Optional pbUploading As Object = Nothing) As Boolean
        Return t_File_Lib.op_Sync_Upload_Folder(dtDiff, LocalDi, ExistFolder, 0, pbUploading)
    End Function
#End Region
#End Region
    ''' <summary>
    ''' Re-uploads a real file from the local path recorded on its active version. It does so only
    ''' when that file still exists, is later modified and the user may delete or overwrite the row.
    ''' True means the cover Op came back.
    ''' </summary>
    Public Function Instant_Update_File(Optional pbProgress As Object = Nothing) As Boolean
        If Not Is_Real_File() Then Return False
        If FV Is Nothing Then Return False
        Dim LocalFullPath As String = FV.f_OriginalPath
        If LocalFullPath = "" Then Return False
        Dim FIFO As New FileInfo(LocalFullPath)
        If FIFO.Exists = False Then Return False
        If t_File_Lib.IsLocalFileLaterModified(FIFO, Me) Then
            If PF.CheckFileAccess_Deletable(Me) = False Then
                MsgBox("你没有获得授权，删除/覆盖此文件[" & f_Name & "]。", MsgBoxStyle.Information, "文件系统")
                Return False
            Else
                If t_File_Lib.op_Upload_File_Cover(FIFO, Me, pbProgress) IsNot Nothing Then Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Finds the folder's local path from access history and always shows the difference form
    ''' before uploading. Finding no differences reports this and returns True, since nothing needs
    ''' to change.
    ''' </summary>
    Public Function Instant_Update_Folder(Optional pbProgress As Object = Nothing) As Boolean
        If Not Is_Folder() Then Return False
        Dim LocalPath As String = t_File_Lib.Try_To_GetLocalPath_From_History_Access(Me)
        If LocalPath = "" Then
            MsgBox("系统无法获知该文件夹对应的本地路径(最近一次的上传/下载路径)", MsgBoxStyle.Information, "文件系统")
            Return False
        Else
            Dim DIFO As New DirectoryInfo(LocalPath)
            If DIFO.Exists = False Then
                MsgBox("系统检索到该文件夹对应的本地路径：" & LocalPath & "；此路径无法在当前电脑上找到。", MsgBoxStyle.Information, "文件系统")
                Return False
            Else
                Dim dtSyncUpload As DataTable = CompareLocalFolderGetFilesToUpload(DIFO)
                If dtSyncUpload.Rows.Count = 0 Then
                    MsgBox("该文件夹与本地文件没有找到差异。", MsgBoxStyle.Information, "文件系统")
                    Return True
                Else
                    Dim frm1 As New frmCompareFolderResult(dtSyncUpload)
                    frm1.StartPosition = FormStartPosition.CenterParent
                    If frm1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Return False
                    Dim ExeResult As Boolean = Instant_Exe_Sync_Upload_Folder(dtSyncUpload, Me, DIFO, pbProgress)
                    If ExeResult Then
                        MsgBox("该文件夹完成上传更新！", MsgBoxStyle.Information, "文件系统")
                    End If
                    Return ExeResult
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Uploads a mixed list of local paths. Each path goes to the folder or file upload, and only
    ''' non-Nothing results are collected.
    ''' </summary>
    Public Function op_Upload_MixFiles(LocalFilePaths() As String, Optional Pb As Object = Nothing) As List(Of t_PFT)
        Dim LP As New List(Of t_PFT)
        For i As Integer = 0 To LocalFilePaths.Length - 1
            Dim LocalPath As String = LocalFilePaths(i)
            Dim isFolder As Boolean = False
            ' A trailing backslash marks a folder without touching the disk. Otherwise the
            ' Directory attribute read from the path decides.
            If LocalPath.EndsWith("\") Then
                isFolder = True
            ElseIf (My.Computer.FileSystem.GetFileInfo(LocalPath).Attributes And FileAttributes.Directory) = 0 Then
                isFolder = False
            Else
                isFolder = True
            End If
            If isFolder Then
                Dim FPT As t_PFT = Exe_UploadFolder(LocalPath, Pb)
                If FPT IsNot Nothing Then LP.Add(FPT)
            Else
                Dim FPT As t_PFT = Exe_UploadFile(LocalPath, Pb)
                If FPT IsNot Nothing Then LP.Add(FPT)
            End If
        Next
        Return LP
    End Function
#End Region
    ''' <summary>
    ''' True when the delete Op came back.
    ''' </summary>
    Public Function Instant_Exe_Delete_Files() As Boolean
        Dim X As DataControl.Op = t_File_Lib.op_Delete_File_Or_Folder(Me)
        If X IsNot Nothing Then Return True Else Return False
    End Function
#Region "两个搜索工具"
    ''' <summary>
    ''' Wraps each search row directly without re-querying, unlike Convert_DT_To_List. FV is not
    ''' filled from the joined columns and is left to the lazy getter.
    ''' </summary>
    Public Shared Function Get_ListOf_SP_File_Search(dtSearch As DataTable) As List(Of t_PFT)
        Dim Result As New List(Of t_PFT)
        For i As Integer = 0 To dtSearch.Rows.Count - 1
            Dim P As New t_PFT(dtSearch.Rows(i))
            Result.Add(P)
        Next
        Return Result
    End Function
    ''' <summary>
    ''' An empty list counts as all real files and returns True.
    ''' </summary>
    Public Shared Function ListIsAllRealFile(L As List(Of t_PFT)) As Boolean
        For Each PT As t_PFT In L
            If PT.Is_Real_File = False Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' True only for a list of exactly one plain folder.
    ''' </summary>
    Public Shared Function ListIsOneFolder(L As List(Of t_PFT)) As Boolean
        If L.Count <> 1 Then Return False
        Return L(0).Is_Folder
    End Function
    ''' <summary>
    ''' Returns the local path recorded on the last real access when f_Access is 1, 2 or 3, for
    ''' folders and files alike. Any other f_Access value reaches the end of the function and yields
    ''' Nothing, and no access record gives "".
    ''' </summary>
    Public Function GetLocalPath() As String
        Dim LastAccess As t_Access = t_Access.GetLastRealAccess(Me)
        If LastAccess Is Nothing Then Return ""
        If Is_Folder() Then
            If LastAccess.f_Access = 1 Or LastAccess.f_Access = 3 Then
                Return LastAccess.f_LocalPath
            ElseIf LastAccess.f_Access = 2 Then
                Return LastAccess.f_LocalPath
            End If
        Else
            If LastAccess.f_Access = 1 Or LastAccess.f_Access = 3 Then
                Return LastAccess.f_LocalPath
            ElseIf LastAccess.f_Access = 2 Then
                Return LastAccess.f_LocalPath
            End If
        End If
    End Function
#End Region

    ''' <summary>
    ''' Members follow the PFT column names with an e_ prefix. Their values run from 0 in
    ''' declaration order, from e_FI_ID = 0 to e_Limited = 36.
    ''' </summary>
    Public Enum en_PFT
        e_FI_ID
        e_Company_ID
        e_Department_ID
        e_Program_ID
        e_Folder
        e_FF
        e_ShortCut
        e_Des_Lib_ID
        e_Des_File
        e_Name
        e_Ext
        e_Active_FV
        e_Creater
        e_CreationTime
        e_ReadScope
        e_ModifyScope
        e_DeleteScope
        e_AccessPassword
        e_Ref_Count
        e_KeyWord
        e_Deleted
        e_Deleter
        e_DeleteTime
        e_File_Remark
        e_Hide
        e_NetPath
        e_F_Hide
        e_Old_FI
        e_File_Lib_ID
        e_NodeID
        e_New_ID
        e_Old_ID
        e_File_Data_Missed
        e_Real_Deleted
        e_CreaterName
        e_Shared
        e_Limited
    End Enum
End Class
