Imports System.Drawing
Imports System.IO
Imports System.Runtime.CompilerServices

''' <summary>
''' The ERP file library: file hosts and libraries loaded at start, entries opened and
''' browsed, access decided, uploads and synchronising, renaming, properties, versions and
''' deletion, search, thumbnails and image scaling, new file versions, the generic
''' table helpers and the two image tools. Each test makes a library database of its own in
''' the stand-in (from db/05_filelib.sql, under a new name), its library rows, people and local files under
''' /tmp, and works through t_PFT, t_FV, t_File_Lib and ERP_RALDATEC as their callers do.
''' </summary>
Public Class FileLibraryTests

    ''' <summary>
    ''' CallerFilePath fills Here with the path of this source file when it is compiled, so the
    ''' script is found at ../db/05_filelib.sql next to the tests folder whatever the working
    ''' directory is at run time; callers must leave Here out.
    ''' </summary>
    Private Shared Function LibScript(<CallerFilePath> Optional Here As String = "") As String
        Return Path.Combine(Path.GetDirectoryName(Here), "..", "db", "05_filelib.sql")
    End Function

    ''' <summary>
    ''' Builds a fresh library database for one test: it reads the library script, renames the
    ''' database in its text, and runs it batch by batch. It returns the new name, which NewLib,
    ''' Entry and Version then put in front of dbo.PFT, dbo.FV and the other library tables.
    ''' </summary>
    Private Shared Function NewLibDb() As String
        Dim Db As String = "FL_" & Tag()
        ' The replacement is plain text over the whole script, so every identifier that contains
        ' RALDATEC_File is renamed, not only the database name. For example, a name
        ' RALDATEC_File_X would become FL_<tag>_X.
        Dim Text As String = File.ReadAllText(LibScript()).Replace("RALDATEC_File", Db)
        ' All batches run in order on this one open connection, so a later batch may use objects
        ' that an earlier batch created.
        Using Cn As New SqlClient.SqlConnection(DC.Get_Connection_DB_String(""))
            Cn.Open()
            ' GO separates batches for the tools, not for SQL Server, so the text is cut by hand.
            ' Only a line that is exactly GO, followed by LF or CRLF, separates batches. A CR
            ' before the GO stays at the end of the previous batch, where it is only whitespace.
            For Each Batch As String In Text.Split(New String() {vbLf & "GO" & vbLf, vbLf & "GO" & vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                ' Blank batches are skipped. So is a batch that opens with USE [RALDATEC], so the
                ' script cannot switch this connection to the main database. Trimming first means
                ' leading blank lines do not hide the USE.
                If Batch.Trim = "" OrElse Batch.Trim.StartsWith("USE [RALDATEC]") Then Continue For
                Using Cmd As New SqlClient.SqlCommand(Batch, Cn)
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' The name of the freshly built database; every row this test writes for its libraries
        ' goes into the tables under this name.
        Return Db
    End Function

    ''' <summary>
    ''' Replaces the global role, so every later call that reads ERP_RALDATEC.theRole acts as this
    ''' person. The name "员工" &amp; HR_ID is what the version test expects back in UploaderName.
    ''' </summary>
    Private Shared Sub SignIn(HR_ID As Integer)
        ERP_RALDATEC.theRole = New Role With {.HR_ID = HR_ID, .HR_Name = "员工" & HR_ID, .IP = "127.0.0.1", .Mac = "02-00-00-00-00-01"}
    End Sub

    ''' <summary>
    ''' Creates a library in three steps: the File_Lib row, then its root folder entry (NodeID "/",
    ''' named after the library), then Root_FI_ID pointing at that entry. The root entry needs the
    ''' library's ID, so this order is fixed. The library is loaded through Get_Lib only after both
    ''' writes.
    ''' </summary>
    Private Shared Function NewLib(Db As String, Type As t_File_Lib_Type.File_Lib_Type, Owner As Integer, Optional Deleted As Boolean = False) As t_File_Lib
        Dim Name As String = "库" & Tag()
        ' Deleted is kept on the library row; the start test shows that a library stored with
        ' Deleted=True is left out of FileLibs by Ini_File_System.
        Dim ID As Integer = CInt(DC.Insert("File_Lib", "Db_Name,File_Lib_Type_ID,Owner_ID,Lib_Name,Deleted", New Object() {Db, CInt(Type), Owner, Name, Deleted}, "File_Lib_ID"))
        Dim Root As Long = Entry(Db, ID, 0, "/", Name, True, Owner)
        ' Root_FI_ID can only be set once the root entry exists, hence the separate update after
        ' the insert.
        DC.ExecuteNonQuery("Update File_Lib Set Root_FI_ID=" & Root & " Where File_Lib_ID=" & ID)
        Return t_File_Lib.Get_Lib(ID)
    End Function

    ''' <summary>
    ''' Writes one PFT row directly. Folder is the parent's FI_ID (0 for a library root), Node is
    ''' the hierarchical path given by the caller (for example "/1/2/"), and FF marks a folder.
    ''' Limited marks a limited folder. Real_Deleted marks an entry that is removed for good.
    ''' </summary>
    Private Shared Function Entry(Db As String, Lib_ID As Integer, Folder As Long, Node As String, Name As String, FF As Boolean, Creater As Integer,
                                  Optional Limited As Boolean = False, Optional Real_Deleted As Boolean = False) As Long
        ' A folder, or a name without a dot, gets an empty extension; otherwise the extension is
        ' the text after the last dot. So "报告旧.doc" gives "doc" and "a.b.txt" gives "txt".
        Dim Ext As String = If(FF OrElse Not Name.Contains("."), "", Name.Substring(Name.LastIndexOf(".") + 1))
        ' Active_FV starts at 0 until Version points it at a version. Real_Deleted fills both the
        ' Deleted and the Real_Deleted columns. ShortCut, Hide, F_Hide and Shared start False; the
        ' shortcut test sets ShortCut afterwards with its own update.
        Return DC.Insert("[" & Db & "].dbo.PFT", "File_Lib_ID,Folder,FF,ShortCut,Name,Ext,Active_FV,Creater,CreationTime,Deleted,Real_Deleted,Hide,F_Hide,Shared,Limited,NodeID",
                         New Object() {Lib_ID, Folder, FF, False, Name, Ext, 0, Creater, Now, Real_Deleted, Real_Deleted, False, False, False, Limited, Node}, "FI_ID")
    End Function

    ''' <summary>
    ''' Writes a version row with number No and the given Length, always marked Small, then makes it
    ''' the entry's active version. So the last Version call for an entry wins: in the thumbnail
    ''' test V2 is active and V1 is not.
    ''' </summary>
    Private Shared Function Version(Db As String, Lib_ID As Integer, FI_ID As Long, No As Integer, Length As Long, Optional Abstract As String = "") As Long
        Dim ID As Long = DC.Insert("[" & Db & "].dbo.FV", "FI_ID,FV,Length,File_Lib_ID,UpdateTime,OriModifyTime,Abstract,Small",
                                   New Object() {FI_ID, No, Length, Lib_ID, Now, Now, Abstract, True}, "FV_ID")
        ' The entry's lengths are read through its active version: after this update the opening
        ' test expects f.txt's FV.f_Length to be 1000.
        DC.ExecuteNonQuery("Update [" & Db & "].dbo.PFT Set Active_FV=" & ID & " Where FI_ID=" & FI_ID)
        Return ID
    End Function

    ''' <summary>
    ''' Each call makes a new directory under the system temp path. Directory.CreateDirectory
    ''' returns its DirectoryInfo and does nothing if the directory already exists. Nothing here
    ''' removes it afterwards.
    ''' </summary>
    Private Shared Function LocalDir() As DirectoryInfo
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "erp14-" & Tag()))
    End Function

    <Fact>
    Public Sub start_loads_file_hosts_and_libraries_in_use()
        Dim Db As String = NewLibDb()
        ' A file host row with address, port and an empty password; after Ini_File_System it is
        ' read back by FileHost_ID from FileDbServers.
        Dim Host As Integer = CInt(DC.Insert("FileHost", "FileHostIP,FileHostPort,FileHostPW", New Object() {"127.0.0.1", "1433", ""}, "FileHost_ID"))
        Dim Boss As Integer = NewHR("经理" & Tag())
        Dim Pro As Integer = CInt(DC.Insert("Program", "Manager", New Object() {Boss}, "Program_ID"))
        Dim Dep As Integer = CInt(DC.Insert("Department", "Department_Name", New Object() {"部门" & Tag()}, "Department_ID"))
        Dim PL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.Program, Pro)
        Dim DL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.Department, Dep)
        Dim HL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.FHR, Boss)
        Dim Gone As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.Program, Pro, True)

        ' Ini_File_System runs only after every row exists, because the assertions read the
        ' collections it fills, not the database.
        ERP_RALDATEC.Ini_File_System()

        Assert.Equal("127.0.0.1", CStr(ERP_RALDATEC.FileDbServers(Host).GetValue("FileHostIP")))
        Assert.True(ERP_RALDATEC.FileLibs.ContainsKey(PL.IDValue))
        Assert.False(ERP_RALDATEC.FileLibs.ContainsKey(Gone.IDValue))
        ' Assert.Same shows that the lookups by program and by department return the instance held
        ' in FileLibs, not a second copy loaded from the database.
        Assert.Same(ERP_RALDATEC.FileLibs(PL.IDValue), ERP_RALDATEC.Get_Pro_File_Lib(Pro))
        Assert.Same(ERP_RALDATEC.FileLibs(DL.IDValue), ERP_RALDATEC.Get_Dep_File_Lib(Dep))
        Assert.Equal(Db, ERP_RALDATEC.Get_File_Lib(HL.IDValue).f_Db_Name)
        ' A Role that has only HR_ID set still finds the person's own library, the FHR library
        ' owned by Boss.
        Assert.Equal(HL.IDValue, New Role With {.HR_ID = Boss}.File_Lib.IDValue)
    End Sub

    <Fact>
    Public Sub an_entry_opens_in_its_library_with_its_folder_path_version_and_contents()
        Dim Db As String = NewLibDb()
        Dim Me_ As Integer = NewHR("甲" & Tag())
        Dim FL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.FHR, Me_)
        ' The tree is root, then A (/1/), then B (/1/1/), then f.txt (/1/1/1/); g.txt sits in A at
        ' /1/2/. NodeIDs are given by hand, and f.txt's three segments match the level 3 asserted
        ' below.
        Dim Root As Long = Root_Of(FL)
        Dim A As Long = Entry(Db, FL.IDValue, Root, "/1/", "A", True, Me_)
        Dim B As Long = Entry(Db, FL.IDValue, A, "/1/1/", "B", True, Me_)
        Dim F As Long = Entry(Db, FL.IDValue, B, "/1/1/1/", "f.txt", False, Me_)
        Dim G As Long = Entry(Db, FL.IDValue, A, "/1/2/", "g.txt", False, Me_)
        ' f.txt gets 1000 bytes and g.txt 24, so everything below A adds up to 1024.
        Version(Db, FL.IDValue, F, 1, 1000)
        Version(Db, FL.IDValue, G, 1, 24)
        ' A shortcut in A to a file of another library.
        Dim Db2 As String = NewLibDb()
        Dim FL2 As t_File_Lib = NewLib(Db2, t_File_Lib_Type.File_Lib_Type.FHR, Me_)
        Dim Far As Long = Entry(Db2, FL2.IDValue, Root_Of(FL2), "/1/", "远.txt", False, Me_)
        Dim SC As Long = Entry(Db, FL.IDValue, A, "/1/3/", "远.txt", False, Me_)
        DC.ExecuteNonQuery("Update [" & Db & "].dbo.PFT Set ShortCut=1, Des_Lib_ID=" & FL2.IDValue & ", Des_File=" & Far & " Where FI_ID=" & SC)
        ' Ini_File_System runs again after the second library exists, so the shortcut's target
        ' library is found when DesFile is resolved.
        ERP_RALDATEC.Ini_File_System()
        SignIn(Me_)

        Dim PF_ As New t_PFT(FL, F)
        Assert.True(PF_.Is_Real_File())
        Assert.Equal(3, PF_.GetLevel())
        ' The full path starts with the library's name in place of the root and joins the levels
        ' with backslashes: <Lib_Name>\A\B\f.txt.
        Assert.Equal(FL.f_Lib_Name & "\A\B\f.txt", PF_.Get_Full_Path())
        Assert.Equal("B", PF_.Folder.f_Name)
        Assert.Equal(1000L, PF_.FV.f_Length)
        Assert.True(PF_.Instant_Check_Exist())

        ' This constructor takes the library by its Long ID, unlike the one given a t_File_Lib
        ' just above; both lead to the same library.
        Dim PA As New t_PFT(CLng(FL.IDValue), A)
        Assert.True(PF_.IsDescendantOf(PA))
        Assert.Equal(B, PA.Get_Direct_Sub_By_Name("B").f_FI_ID)
        ' B is a folder, so the lookup limited to files returns Nothing even though the name
        ' matches.
        Assert.Null(PA.Get_Direct_Sub_File_By_Name("B"))
        Dim Subs As List(Of t_PFT) = PA.Get_ListOf_Sub_Files()
        ' The list holds B and g.txt but not the shortcut, while the content statistics below
        ' count three direct objects, the shortcut included.
        Assert.Equal(New String() {"B", "g.txt"}, Subs.Select(Function(q) q.f_Name).ToArray)
        Assert.Equal(24L, Subs(1).FV.f_Length)
        ' 1000 from f.txt (inside B) plus 24 from g.txt gives 1024; the shortcut adds nothing.
        Assert.Equal(1024L, PA.Get_Size())
        ' Three direct objects (B, g.txt and the shortcut) and two files in all below A (f.txt and
        ' g.txt).
        Assert.StartsWith("直接对象：3个，所有下属文件2个", PA.Get_Content_Stat())
        Dim PS As New t_PFT(FL, SC)
        Assert.True(PS.Is_ShortCutFile())
        ' The shortcut's target is resolved in the second library, so its library reports Db2.
        Assert.Equal(Far, PS.DesFile.f_FI_ID)
        Assert.Equal(Db2, PS.DesFile.File_Lib.f_Db_Name)
    End Sub

    ''' <summary>
    ''' Access in a department's library: the department's people read and write but do not delete, a
    ''' limited folder admits only the people of its rows (also to the files in it) whatever the library
    ''' gives, a shared folder opens what lies in it to everyone it names, the creator of a folder may do
    ''' anything with it, and a countersigning reader may read the file.
    ''' </summary>
    <Fact>
    Public Sub access_follows_library_limited_and_shared_folders_creator_and_readers()
        Dim Db As String = NewLibDb()
        Dim Dep As Integer = CInt(DC.Insert("Department", "Department_Name", New Object() {"部门" & Tag()}, "Department_ID"))
        Dim Member As Integer = NewHR("成员" & Tag()), Guest As Integer = NewHR("客" & Tag())
        Dim Outsider As Integer = NewHR("外人" & Tag()), Maker As Integer = NewHR("创建者" & Tag()), Reader As Integer = NewHR("会签" & Tag())
        ' This HR_Adm row ties Member to the department; no other person in the test is linked to
        ' it, so Member alone gets the department library's read and write.
        DC.Insert("HR_Adm", "HR_ID,Department_ID,Role_ID,Prime", New Object() {Member, Dep, 1, True}, "HR_Adm_ID")
        Dim FL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.Department, Dep)
        Dim Root As Long = Root_Of(FL)
        ' Everything is created by Maker: P (/1/) holds the countersigned file, L (/2/) is limited
        ' and holds LF, and S (/3/) is shared and holds the folder S1.
        Dim P As Long = Entry(Db, FL.IDValue, Root, "/1/", "公共", True, Maker)
        Dim PF_ As Long = Entry(Db, FL.IDValue, P, "/1/1/", "会签.doc", False, Maker)
        Dim L As Long = Entry(Db, FL.IDValue, Root, "/2/", "受限", True, Maker, Limited:=True)
        Dim LF As Long = Entry(Db, FL.IDValue, L, "/2/1/", "机密.doc", False, Maker)
        Dim S As Long = Entry(Db, FL.IDValue, Root, "/3/", "共享", True, Maker)
        Dim S1 As Long = Entry(Db, FL.IDValue, S, "/3/1/", "共享子", True, Maker)
        ' Guest gets read on the limited folder L only; no other row names L.
        DC.Insert("File_Limit_Folder", "File_Lib_ID,FI_ID,HR_ID,Access", New Object() {FL.IDValue, L, Guest, CInt(File_Access.Read)}, "FLF_ID")
        ' An HR_ID of DBNull shares S with everyone, for reading.
        DC.Insert("File_Share_Folder", "File_Lib_ID,FI_ID,HR_ID,Access", New Object() {FL.IDValue, S, DBNull.Value, CInt(File_Access.Read)}, "FSF_ID")
        ' The NR row makes Reader a countersigning reader of PF_ and nothing else.
        DC.Insert("NR", "File_Lib_ID,FI_ID,HR_ID", New Object() {FL.IDValue, PF_, Reader}, "NR_ID")
        ERP_RALDATEC.Ini_File_System()
        SignIn(Member)
        Dim Lib_ As t_File_Lib = ERP_RALDATEC.Get_File_Lib(FL.IDValue)
        ' Open builds a new t_PFT on each call, so nothing cached by one check carries over into
        ' the next.
        Dim Open As Func(Of Long, t_PFT) = Function(ID) New t_PFT(Lib_, ID)

        ' The library: its department's people read and write, nobody else; deleting is the creator's.
        Assert.True(Open(P).Is_Accessible_For_HR(Member, File_Access.Write))
        Assert.False(Open(P).Is_Accessible_For_HR(Member, File_Access.Delete))
        Assert.False(Open(P).Is_Accessible_For_HR(Outsider, File_Access.Read))
        Assert.True(Open(P).Is_Accessible_For_HR(Maker, File_Access.Delete))
        ' A limited folder and its files: only the rights of its rows count.
        Assert.True(Open(L).Is_Accessible_For_HR(Guest, File_Access.Read))
        Assert.False(Open(L).Is_Accessible_For_HR(Guest, File_Access.Write))
        ' Member's department rights do not reach into L: only its File_Limit_Folder rows count
        ' there, and the same holds for the file LF below.
        Assert.False(Open(L).Is_Accessible_For_HR(Member, File_Access.Read))
        Assert.True(Open(LF).Is_Accessible_For_HR(Guest, File_Access.Read))
        Assert.False(Open(LF).Is_Accessible_For_HR(Member, File_Access.Read))
        ' The root contains L, which denies Member, so the check is True for Member and False for
        ' Guest, whose row admits reading.
        Assert.True(Open(Root).Contain_Limited_And_No_Access(Member, File_Access.Read))
        Assert.False(Open(Root).Contain_Limited_And_No_Access(Guest, File_Access.Read))
        ' A folder shared to everyone for reading, and what lies in it.
        Assert.True(Open(S1).Is_Accessible_For_HR(Outsider, File_Access.Read))
        ' The share grants reading only, so writing in S1 is refused even to someone it admits.
        Assert.False(Open(S1).Is_Accessible_For_HR(Outsider, File_Access.Write))
        ' For Outsider only S is readable among the root's direct entries; P is the department's
        ' and L is limited.
        Assert.Equal(New Long() {S}, Open(Root).Get_Sub_Files_Readable(Outsider).Select(Function(x) x.f_FI_ID).ToArray)
        ' The countersigning reader reads the file (asked while someone else is signed in), but may not change it.
        Assert.True(Open(PF_).Is_Accessible_For_HR(Reader, File_Access.Read))
        Assert.False(Open(PF_).Is_Accessible_For_HR(Reader, File_Access.Write))
        ' Outsider cannot read PF_, which shows that Reader's read right comes from the NR row
        ' alone.
        Assert.False(Open(PF_).Is_Accessible_For_HR(Outsider, File_Access.Read))
    End Sub

    ''' <summary>
    ''' Reads the root entry's FI_ID that NewLib stored on the library row.
    ''' </summary>
    Private Shared Function Root_Of(FL As t_File_Lib) As Long
        Return CLng(DC.GetRow("Select Root_FI_ID From File_Lib Where File_Lib_ID=" & FL.IDValue)("Root_FI_ID"))
    End Function

    ''' <summary>
    ''' Reads the stored bytes of one version and decodes them as UTF-8. File.WriteAllText writes
    ''' UTF-8 without a byte order mark by default, so "aaaa" on disk compares equal to "aaaa" here.
    ''' </summary>
    Private Shared Function Stored(Db As String, FV_ID As Long) As String
        Return System.Text.Encoding.UTF8.GetString(CType(DC.GetRow("Select Data From [" & Db & "].dbo.FileData Where FV_ID=" & FV_ID)("Data"), Byte()))
    End Function

    ''' <summary>
    ''' Local files and folders dropped on a library folder (op_Upload_MixFiles) are written whole,
    ''' with their bytes and the local path; later the local folder's changes (a newer file, a new file, a
    ''' new subfolder) are found and carried over in one synchronising upload.
    ''' </summary>
    <Fact>
    Public Sub local_files_and_folders_upload_and_later_changes_synchronise()
        Dim Db As String = NewLibDb()
        Dim Me_ As Integer = NewHR("甲" & Tag())
        Dim FL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.FHR, Me_)
        Dim X As Long = Entry(Db, FL.IDValue, Root_Of(FL), "/1/", "上传", True, Me_)
        ERP_RALDATEC.Ini_File_System()
        SignIn(Me_)
        Dim Local As DirectoryInfo = LocalDir()
        Dim Up As DirectoryInfo = Local.CreateSubdirectory("up")
        File.WriteAllText(Path.Combine(Up.FullName, "b.txt"), "bbb")
        File.WriteAllText(Path.Combine(Up.CreateSubdirectory("sub").FullName, "c.txt"), "cc")
        Dim A As String = Path.Combine(Local.FullName, "a.txt")
        File.WriteAllText(A, "aaaa")

        Dim PX As New t_PFT(ERP_RALDATEC.Get_File_Lib(FL.IDValue), X)
        ' The result follows the order of the dropped paths: up first, then a.txt.
        Dim Done As List(Of t_PFT) = PX.op_Upload_MixFiles(New String() {Up.FullName, A})

        Assert.Equal(New String() {"up", "a.txt"}, Done.Select(Function(q) q.f_Name).ToArray)
        Dim PA As t_PFT = PX.Get_Direct_Sub_File_By_Name("a.txt")
        Assert.Equal("txt", PA.f_Ext)
        ' "aaaa" is four bytes.
        Assert.Equal(4L, PA.FV.f_Length)
        Assert.Equal("aaaa", Stored(Db, PA.f_Active_FV))
        Dim PUp As t_PFT = PX.Get_Direct_Sub_Folder_By_Name("up")
        Dim PC As t_PFT = PUp.Get_Direct_Sub_Folder_By_Name("sub").Get_Direct_Sub_File_By_Name("c.txt")
        Assert.True(PC.IsDescendantOf(PUp))
        Assert.Equal("cc", Stored(Db, PC.f_Active_FV))
        ' The library remembers which local folder "up" was uploaded from; that path is what later
        ' synchronising compares against.
        Assert.Equal(Up.FullName, t_File_Lib.Try_To_GetLocalPath_From_History_Access(PUp))

        ' b.txt is rewritten and its time moved an hour ahead, so it is newer than the uploaded
        ' version whatever the clock resolution. d.txt and sub2\e.txt are new, and sub\c.txt is
        ' unchanged.
        File.WriteAllText(Path.Combine(Up.FullName, "b.txt"), "bbb2")
        File.SetLastWriteTime(Path.Combine(Up.FullName, "b.txt"), Now.AddHours(1))
        File.WriteAllText(Path.Combine(Up.FullName, "d.txt"), "d")
        File.WriteAllText(Path.Combine(Up.CreateSubdirectory("sub2").FullName, "e.txt"), "e")
        Dim Diff As DataTable = PUp.CompareLocalFolderGetFilesToUpload(Up)
        ' Each row becomes "type name action", sorted ordinally, so the unchanged c.txt must not
        ' appear at all.
        Assert.Equal(New String() {"文件 b.txt 更新", "文件 d.txt 上传", "文件夹 sub2 上传"},
                     Diff.Rows.Cast(Of DataRow).Select(Function(r) r("类型") & " " & Path.GetFileName(CStr(r("本地文件"))) & " " & r("操作")).OrderBy(Function(q) q, StringComparer.Ordinal).ToArray)
        ' The differences found just above are carried over in one call.
        Assert.True(t_File_Lib.op_Sync_Upload_Folder(Diff, Up, PUp, 0, Nothing))

        Dim PB As t_PFT = PUp.Get_Direct_Sub_File_By_Name("b.txt")
        ' The update of b.txt adds version 2 rather than replacing version 1.
        Assert.Equal(2, CInt(PB.FV.f_FV))
        Assert.Equal("bbb2", Stored(Db, PB.f_Active_FV))
        Assert.Equal("d", Stored(Db, PUp.Get_Direct_Sub_File_By_Name("d.txt").f_Active_FV))
        Assert.Equal("e", Stored(Db, PUp.Get_Direct_Sub_Folder_By_Name("sub2").Get_Direct_Sub_File_By_Name("e.txt").f_Active_FV))
        ' A second comparison right after the upload finds nothing left to do.
        Assert.Equal(0, PUp.CompareLocalFolderGetFilesToUpload(Up).Rows.Count)
    End Sub

    ''' <summary>
    ''' An uploaded file is renamed (keeping its extension), gets a remark and key words, is covered
    ''' by a second version and switched back to the first; a folder goes to the recycle bin with what
    ''' is in it.
    ''' </summary>
    <Fact>
    Public Sub rename_properties_active_version_and_delete_write_the_library()
        Dim Db As String = NewLibDb()
        Dim Me_ As Integer = NewHR("甲" & Tag())
        Dim FL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.FHR, Me_)
        Dim X As Long = Entry(Db, FL.IDValue, Root_Of(FL), "/1/", "文档", True, Me_)
        Dim Y As Long = Entry(Db, FL.IDValue, Root_Of(FL), "/2/", "旧", True, Me_)
        Dim YF As Long = Entry(Db, FL.IDValue, Y, "/2/1/", "旧.txt", False, Me_)
        ERP_RALDATEC.Ini_File_System()
        SignIn(Me_)
        Dim Lib_ As t_File_Lib = ERP_RALDATEC.Get_File_Lib(FL.IDValue)
        Dim A As String = Path.Combine(LocalDir().FullName, "a.txt")
        File.WriteAllText(A, "v1")
        ' The upload returns the new entry in folder X, and FV1 keeps its first version for the
        ' switch back below.
        Dim P As t_PFT = New t_PFT(Lib_, X).Instant_Exe_Upload_File(A)
        Dim FV1 As Long = P.f_Active_FV

        ' A colon is refused in a file name.
        Assert.False(t_PFT.ValidFileName("a:b", False))
        Assert.True(P.Rename("报告"))
        ' Passing the current name keeps the name and changes only the remark and key words.
        P.Change_Property(P.f_Name, "备注", "关键")
        File.WriteAllText(A, "v2")
        ' Covering returns the same object P and gives it a new active version holding "v2".
        Assert.Same(P, P.Instant_Exe_Upload_File_Cover(P, A))
        Dim Row As DataRow = DC.GetRow("Select * From [" & Db & "].dbo.PFT Where FI_ID=" & P.f_FI_ID)
        ' The rename kept the extension: "报告" became "报告.txt".
        Assert.Equal("报告.txt", CStr(Row("Name")))
        Assert.Equal("备注", CStr(Row("File_Remark")))
        Assert.Equal("关键", CStr(Row("KeyWord")))
        Assert.NotEqual(FV1, CLng(Row("Active_FV")))
        Assert.Equal("v2", Stored(Db, CLng(Row("Active_FV"))))

        ' The switch back is checked twice: in the stored row, and in a freshly loaded entry whose
        ' version number is 1.
        Assert.True(P.Change_Active_FV(FV1))
        Assert.Equal(FV1, CLng(DC.GetRow("Select Active_FV From [" & Db & "].dbo.PFT Where FI_ID=" & P.f_FI_ID)("Active_FV")))
        Assert.Equal(1, CInt(New t_PFT(Lib_, P.f_FI_ID).FV.f_FV))

        ' Deleting folder Y also marks its file YF. Both rows get Deleted=1 and the signed-in
        ' person as Deleter, and ordering by FI_ID puts Y before YF because Y was created first.
        Assert.True(New t_PFT(Lib_, Y).Instant_Exe_Delete_Files())
        Dim Gone As DataTable = DC.GetTable("Select FI_ID, Deleted, Deleter From [" & Db & "].dbo.PFT Where Deleted=1 Order By FI_ID", True)
        Assert.Equal(New Long() {Y, YF}, Gone.Rows.Cast(Of DataRow).Select(Function(r) CLng(r("FI_ID"))).ToArray)
        Assert.All(Gone.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(Me_, CInt(r("Deleter"))))
    End Sub

    ''' <summary>
    ''' A search below a folder finds the entries whose names hold the text, at every level, with
    ''' their path; not the folder's neighbours nor entries removed for good. A content search finds
    ''' the file whose active version's abstract holds the text.
    ''' </summary>
    <Fact>
    Public Sub search_finds_names_below_a_folder_with_their_paths()
        Dim Db As String = NewLibDb()
        Dim Me_ As Integer = NewHR("甲" & Tag())
        Dim FL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.FHR, Me_)
        Dim X As Long = Entry(Db, FL.IDValue, Root_Of(FL), "/1/", "文档", True, Me_)
        ' The monthly report directly under X has a version whose abstract is "本月产量与质量", which the
        ' content search below relies on.
        Version(Db, FL.IDValue, Entry(Db, FL.IDValue, X, "/1/1/", "月报告.doc", False, Me_), 1, 10, "本月产量与质量")
        Dim S As Long = Entry(Db, FL.IDValue, X, "/1/2/", "子", True, Me_)
        ' The weekly report lies one level deeper, in S, with 20 bytes, so it shows that the name
        ' search reaches every level.
        Version(Db, FL.IDValue, Entry(Db, FL.IDValue, S, "/1/2/1/", "周报告.xls", False, Me_), 1, 20)
        ' 其他.txt is in the same folder but its name lacks the text.
        Entry(Db, FL.IDValue, S, "/1/2/2/", "其他.txt", False, Me_)
        ' 报告旧.doc matches by name but was removed for good, so it must not be found.
        Entry(Db, FL.IDValue, X, "/1/3/", "报告旧.doc", False, Me_, Real_Deleted:=True)
        Dim Z As Long = Entry(Db, FL.IDValue, Root_Of(FL), "/2/", "外", True, Me_)
        ' 报告外.doc lies under Z, a neighbour of X, outside the searched folder.
        Entry(Db, FL.IDValue, Z, "/2/1/", "报告外.doc", False, Me_)
        ERP_RALDATEC.Ini_File_System()
        SignIn(Me_)

        ' The name text is "报告" and the content text is empty.
        Dim Found As DataTable = New t_PFT(ERP_RALDATEC.Get_File_Lib(FL.IDValue), X).dtSearch_SP("报告", "")

        ' Rows are sorted by FI_ID, that is by creation order, so the monthly report comes before
        ' the weekly one.
        Dim Rows = Found.Rows.Cast(Of DataRow).OrderBy(Function(r) CLng(r("FI_ID"))).ToArray
        Assert.Equal(New String() {"月报告.doc", "周报告.xls"}, Rows.Select(Function(r) CStr(r("Name"))).ToArray)
        ' The Path column starts with the library name and names every folder down to the file.
        Assert.Equal(FL.f_Lib_Name & "\文档\子\周报告.xls", CStr(Rows(1)("Path")))
        Assert.Equal(20L, CLng(Rows(1)("Length")))
        ' Both hits are plain files, so the list is all real files and is not a single folder.
        Dim L As List(Of t_PFT) = t_PFT.Get_ListOf_SP_File_Search(Found)
        Assert.True(t_PFT.ListIsAllRealFile(L))
        Assert.False(t_PFT.ListIsOneFolder(L))
        ' The name text is empty and the content text is "质量", which only the monthly report's
        ' abstract holds.
        Dim ByText As DataTable = New t_PFT(ERP_RALDATEC.Get_File_Lib(FL.IDValue), X).dtSearch_SP("", "质量")
        Assert.Equal("月报告.doc", CStr(ByText.Rows.Cast(Of DataRow).Single()("Name")))
    End Sub

    ''' <summary>
    ''' Encodes a blank square bitmap of Size pixels as PNG; the thumbnail assertions only check the
    ''' width.
    ''' </summary>
    Private Shared Function Png(Size As Integer) As Byte()
        Using B As New Bitmap(Size, Size), M As New MemoryStream
            B.Save(M, Imaging.ImageFormat.Png)
            Return M.ToArray
        End Using
    End Function

    ''' <summary>
    ''' A version's thumbnails (128 and 256) come from its Thumbnail row, a version without one has
    ''' none; pictures are scaled to icon sizes.
    ''' </summary>
    <Fact>
    Public Sub thumbnails_of_a_version_and_images_scaled_to_icon_sizes()
        Dim Db As String = NewLibDb()
        Dim Me_ As Integer = NewHR("甲" & Tag())
        Dim FL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.FHR, Me_)
        Dim F As Long = Entry(Db, FL.IDValue, Root_Of(FL), "/1/", "图.png", False, Me_)
        ' V2 is written last, so it is the active version, and only V1 gets a Thumbnail row.
        Dim V1 As Long = Version(Db, FL.IDValue, F, 1, 100)
        Dim V2 As Long = Version(Db, FL.IDValue, F, 2, 100)
        DC.Insert("[" & Db & "].dbo.Thumbnail", "FV_ID,TN128,TN256", New Object() {V1, Png(128), Png(256)}, "FV_ID")
        ERP_RALDATEC.Ini_File_System()
        Dim Lib_ As t_File_Lib = ERP_RALDATEC.Get_File_Lib(FL.IDValue)

        Dim T As New t_FV(Lib_, V1)
        Assert.Equal(256, T.Thumbnail256.Width)
        Assert.Equal(128, T.Thumbnail128.Width)
        ' V2 has no Thumbnail row, so its thumbnail is Nothing.
        Assert.Null(New t_FV(Lib_, V2).Thumbnail128)
        ' The output is square whatever the input's shape: 100 by 50 becomes 32 by 32, and 20 by
        ' 40 becomes 16 by 16.
        Assert.Equal(New Size(32, 32), ERP_RALDATEC.Zoom32(New Bitmap(100, 50)).Size)
        Assert.Equal(New Size(16, 16), ERP_RALDATEC.Zoom16(New Bitmap(20, 40)).Size)
    End Sub

    ''' <summary>
    ''' A new version of a file records the local file (length, path, times, uploader) and the
    ''' storage on the uploader's own network, is small under 1 MB, becomes the entry's FV and is
    ''' written in the caller's operation; a version made from another copies the file's facts.
    ''' </summary>
    <Fact>
    Public Sub a_new_version_records_the_local_file_and_the_storage_of_the_uploaders_network()
        Dim Db As String = NewLibDb()
        Dim Me_ As Integer = NewHR("甲" & Tag())
        Dim FL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.FHR, Me_)
        ' Two storage rows for the same library: one on a far host and one on 127.0.0.1. The
        ' version is expected to record the second one, Store.
        Dim Far As Integer = CInt(DC.Insert("FileHost", "FileHostIP", New Object() {"10.9.9.9"}, "FileHost_ID"))
        Dim Near As Integer = CInt(DC.Insert("FileHost", "FileHostIP", New Object() {"127.0.0.1"}, "FileHost_ID"))
        DC.Insert("File_lib_Storage", "File_Lib_ID,FileHost_ID,FileDB", New Object() {FL.IDValue, Far, Db}, "FLS_ID")
        Dim Store As Long = DC.Insert("File_lib_Storage", "File_Lib_ID,FileHost_ID,FileDB", New Object() {FL.IDValue, Near, Db}, "FLS_ID")
        Dim F As Long = Entry(Db, FL.IDValue, Root_Of(FL), "/1/", "a.bin", False, Me_)
        Dim G As Long = Entry(Db, FL.IDValue, Root_Of(FL), "/2/", "b.bin", False, Me_)
        ERP_RALDATEC.Ini_File_System()
        SignIn(Me_)
        Dim Lib_ As t_File_Lib = ERP_RALDATEC.Get_File_Lib(FL.IDValue)
        Dim Small As String = Path.Combine(LocalDir().FullName, "a.bin")
        ' New Byte(9) has ten elements, because VB array bounds give the upper index; the file is
        ' 10 bytes.
        File.WriteAllBytes(Small, New Byte(9) {})
        Dim Big As String = Path.Combine(LocalDir().FullName, "big.bin")
        File.WriteAllBytes(Big, New Byte(1048575) {})

        Dim P As New t_PFT(Lib_, F)
        ' The version is built from the local file with number 1 and an abstract; it is read back
        ' only after mop.Commit().
        Dim V As New t_FV(P, 1S, New FileInfo(Small), "摘要")
        Dim mop As New Op(2000001, "版本", False, False, "")
        V.Insert(mop)
        mop.Commit()
        ' Inserting the version made it the entry's FV, the same instance.
        Assert.Same(V, P.FV)
        Dim Row As DataRow = DC.GetRow("Select * From [" & Db & "].dbo.FV Where FV_ID=" & V.IDValue)
        Assert.Equal(10L, CLng(Row("Length")))
        Assert.Equal(New FileInfo(Small).FullName, CStr(Row("OriginalPath")))
        ' Of the two storage rows, the one on the uploader's own address is recorded.
        Assert.Equal(Store, CLng(Row("FLS_ID")))
        Assert.True(CBool(Row("Small")))
        ' "员工" & Me_ is the name SignIn gave the role.
        Assert.Equal("员工" & Me_, CStr(Row("UploaderName")))
        Assert.Equal("摘要", CStr(Row("Abstract")))
        Assert.Equal(F, CLng(Row("FI_ID")))

        Dim PG As New t_PFT(Lib_, G)
        ' The 1 MB file is not marked small.
        Assert.False(New t_FV(PG, 1S, New FileInfo(Big), "").f_Small)
        ' A version made from V keeps V's length and original path, but belongs to G and becomes
        ' G's FV.
        Dim Copy As New t_FV(PG, 2S, V)
        Assert.Same(Copy, PG.FV)
        Assert.Equal(10L, Copy.f_Length)
        Assert.Equal(V.f_OriginalPath, Copy.f_OriginalPath)
        Assert.Equal(G, Copy.f_FI_ID)
    End Sub

    ''' <summary>
    ''' The table class of a table is found by its name, and a query's bare field names are put
    ''' with their table so that the query still runs.
    ''' </summary>
    <Fact>
    Public Sub table_class_by_name_and_fields_put_with_their_table()
        Dim Db As String = NewLibDb()
        Dim Me_ As Integer = NewHR("甲" & Tag())
        Dim FL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.FHR, Me_)
        Dim X As Long = Entry(Db, FL.IDValue, Root_Of(FL), "/1/", "文档", True, Me_)
        Entry(Db, FL.IDValue, X, "/1/1/", "a.txt", False, Me_)

        Assert.IsType(Of t_PFT)(ERP_RALDATEC.Get_BaseTable("PFT"))
        ' An unknown table name gives Nothing.
        Assert.Null(ERP_RALDATEC.Get_BaseTable("NoSuch" & Tag()))
        ' The query separates Name and Ext with a full-width comma. The expected result has an
        ' ASCII comma and the PFT. prefix on every field, including the one in Where.
        Dim S As String = ERP_RALDATEC.Translate_SQL_With_Alias("Select Name，Ext From PFT Where Folder=" & X)
        Assert.Equal("Select PFT.Name,PFT.Ext From PFT Where PFT.Folder=" & X, S)
        ' The translated query runs against the library and finds the one file under X.
        Dim DT As DataTable = FL.GetTable(S)
        Assert.Equal("a.txt", CStr(DT.Rows(0)("Name")))
    End Sub

    ''' <summary>
    ''' Builds a minimal 16 by 16, 32-bit ICO in memory. The size field is 40 + 1024 + 64: a 40-byte
    ''' header, 256 pixels of 4 bytes, and a mask of 16 rows of 4 bytes. The offset is 22: a 6-byte
    ''' file header plus one 16-byte directory entry.
    ''' </summary>
    Private Shared Function Ico(C As Color) As Byte()
        Using M As New MemoryStream, W As New BinaryWriter(M)
            W.Write(0S) : W.Write(1S) : W.Write(1S)
            W.Write(CByte(16)) : W.Write(CByte(16)) : W.Write(CByte(0)) : W.Write(CByte(0))
            W.Write(1S) : W.Write(32S) : W.Write(40 + 1024 + 64) : W.Write(22)
            ' The bitmap header gives height 32 because an icon's height counts both the colour
            ' image and the mask; the image size, 1024 + 64, repeats the sum above.
            W.Write(40) : W.Write(16) : W.Write(32) : W.Write(1S) : W.Write(32S)
            W.Write(0) : W.Write(1024 + 64) : W.Write(0) : W.Write(0) : W.Write(0) : W.Write(0)
            ' 256 pixels, each written blue, green, red, then alpha 255, so the whole icon is one
            ' opaque colour.
            For i As Integer = 1 To 256
                W.Write(C.B) : W.Write(C.G) : W.Write(C.R) : W.Write(CByte(255))
            Next
            ' 64 zero bytes form the mask; all zero means every pixel is shown.
            W.Write(New Byte(63) {})
            Return M.ToArray
        End Using
    End Function

    ''' <summary>
    ''' With a folder named in frmIcon_Image, 转换 writes every .ico of it as a picture under jpg\.
    ''' </summary>
    <Fact>
    Public Sub icons_of_a_folder_are_saved_as_pictures_under_jpg()
        ' The jpg subfolder exists beforehand. The text file must not be converted.
        Dim D As DirectoryInfo = LocalDir()
        D.CreateSubdirectory("jpg")
        File.WriteAllBytes(Path.Combine(D.FullName, "红.ico"), Ico(Color.Red))
        File.WriteAllBytes(Path.Combine(D.FullName, "蓝.ico"), Ico(Color.Blue))
        File.WriteAllText(Path.Combine(D.FullName, "说明.txt"), "")

        ' The form is shown and its messages pumped before the path is typed, so its loading has
        ' run; Button1 is 转换.
        Using F As New frmIcon_Image
            F.Show()
            Application.DoEvents()
            Find(Of TextBox)(F, "txtPath").Text = D.FullName
            Find(Of Button)(F, "Button1").PerformClick()
        End Using

        ' Only the two icons are written, each under its own name with .jpg, and the text file is
        ' ignored.
        Assert.Equal(New String() {"红.jpg", "蓝.jpg"}, D.GetDirectories("jpg")(0).GetFiles.Select(Function(q) q.Name).OrderBy(Function(q) q, StringComparer.Ordinal).ToArray)
        Using B As New Bitmap(Path.Combine(D.FullName, "jpg", "蓝.jpg"))
            Assert.Equal(New Size(16, 16), B.Size)
            ' The centre pixel keeps the icon's blue.
            Assert.Equal(Color.Blue.ToArgb, B.GetPixel(8, 8).ToArgb)
        End Using
    End Sub

    ''' <summary>
    ''' A program's library: its manager may do anything, everyone else only reads. A file updated
    ''' from its local copy gets a new version only when that copy was changed after the upload.
    ''' </summary>
    <Fact>
    Public Sub Program_library_rights_and_update_from_the_local_copy_only_when_newer()
        Dim Db As String = NewLibDb()
        Dim Boss As Integer = NewHR("经理" & Tag()), Other As Integer = NewHR("乙" & Tag())
        Dim Pro As Integer = CInt(DC.Insert("Program", "Manager", New Object() {Boss}, "Program_ID"))
        Dim FL As t_File_Lib = NewLib(Db, t_File_Lib_Type.File_Lib_Type.Program, Pro)
        ' Boss creates the folder that the file is uploaded into.
        Dim X As Long = Entry(Db, FL.IDValue, Root_Of(FL), "/1/", "设计", True, Boss)
        ERP_RALDATEC.Ini_File_System()
        SignIn(Boss)
        Dim A As String = Path.Combine(LocalDir().FullName, "图纸.txt")
        File.WriteAllText(A, "r1")
        Dim P As t_PFT = New t_PFT(ERP_RALDATEC.Get_File_Lib(FL.IDValue), X).Instant_Exe_Upload_File(A)

        ' Boss manages the program, so Boss may delete. Other may read the file and its folder but
        ' not write.
        Assert.True(P.Is_Accessible_For_HR(Boss, File_Access.Delete))
        Assert.True(P.Is_Accessible_For_HR(Other, File_Access.Read))
        Assert.False(P.Is_Accessible_For_HR(Other, File_Access.Write))
        Assert.True(P.Folder.Is_Accessible_For_HR(Other, File_Access.Read))
        Assert.False(P.Folder.Is_Accessible_For_HR(Other, File_Access.Write))

        ' The local copy is unchanged since the upload, so no version is added.
        Assert.False(P.Instant_Update_File())
        File.WriteAllText(A, "r2")
        ' The copy is changed and its time moved an hour ahead, so it counts as newer than the
        ' upload.
        File.SetLastWriteTime(A, Now.AddHours(1))
        Assert.True(P.Instant_Update_File())
        Dim Again As New t_PFT(ERP_RALDATEC.Get_File_Lib(FL.IDValue), P.f_FI_ID)
        ' The update from the local copy made version 2, holding "r2".
        Assert.Equal(2, CInt(Again.FV.f_FV))
        Assert.Equal("r2", Stored(Db, Again.f_Active_FV))
    End Sub

End Class
