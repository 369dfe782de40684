Imports DataControl

''' <summary>Table: Login (t_Login)
''' ERP accounts: the encrypted password of a person and the rights and settings of the account.
''' </summary>
Public Class t_Login
    Inherits BaseTable

    ''' <summary>
    ''' Each c_ constant is a column name in the database's own casing. The f_ properties pass these
    ''' names to GetValue, SetValue and NewDirtyCol. mCols holds the same names in lower case.
    ''' </summary>
    Public Const c_Login_ID As String = "Login_ID"
    Public Const c_HR_ID As String = "HR_ID"
    Public Const c_Role_ID As String = "Role_ID"
    Public Const c_Department_ID As String = "Department_ID"
    Public Const c_Password As String = "Password"
    Public Const c_Initial_PW As String = "Initial_PW"
    Public Const c_RemLoginPassword As String = "RemLoginPassword"
    Public Const c_Date_Limit As String = "Date_Limit"
    Public Const c_DL_Unit As String = "DL_Unit"
    Public Const c_RecordInsert As String = "RecordInsert"
    Public Const c_RecordUpdate As String = "RecordUpdate"
    Public Const c_RecordDelete As String = "RecordDelete"
    Public Const c_FileReadScope As String = "FileReadScope"
    Public Const c_FileModifyScope As String = "FileModifyScope"
    Public Const c_FileDeleteScope As String = "FileDeleteScope"
    Public Const c_FolderReadScope As String = "FolderReadScope"
    Public Const c_MyDoc As String = "MyDoc"
    Public Const c_MySent As String = "MySent"
    Public Const c_PageShowEnabled As String = "PageShowEnabled"
    Public Const c_PageNumber As String = "PageNumber"
    Public Const c_ShowExt As String = "ShowExt"
    Public Const c_PPP_Accum_Start_Date As String = "PPP_Accum_Start_Date"
    Public Const c_CCC_Default_Only_Public As String = "CCC_Default_Only_Public"
    Public Const c_BindIP As String = "BindIP"
    Public Const c_BindMac As String = "BindMac"
    Public Const c_File_ShowHide As String = "File_ShowHide"

    ''' <summary>
    ''' Names all 26 columns in the order of en_Login and mCols, separated by commas without spaces.
    ''' s_F and s_F_C both return this string. A new column therefore has to be added here, to
    ''' en_Login and to mCols, at the same position in all three.
    ''' </summary>
    Public Const cl_Field As String = "Login_ID,HR_ID,Role_ID,Department_ID,Password,Initial_PW,RemLoginPassword,Date_Limit,DL_Unit,RecordInsert,RecordUpdate,RecordDelete,FileReadScope,FileModifyScope,FileDeleteScope,FolderReadScope,MyDoc,MySent,PageShowEnabled,PageNumber,ShowExt,PPP_Accum_Start_Date,CCC_Default_Only_Public,BindIP,BindMac,File_ShowHide"

    ''' <summary>
    ''' The values are given explicitly from 0 to 25 and must match positions in mCols, because
    ''' GetColName indexes Cols with them directly. For example, e_BindIP = 23 reads mCols(23),
    ''' which is "bindip".
    ''' </summary>
    Public Enum en_Login
        e_Login_ID = 0
        e_HR_ID = 1
        e_Role_ID = 2
        e_Department_ID = 3
        e_Password = 4
        e_Initial_PW = 5
        e_RemLoginPassword = 6
        e_Date_Limit = 7
        e_DL_Unit = 8
        e_RecordInsert = 9
        e_RecordUpdate = 10
        e_RecordDelete = 11
        e_FileReadScope = 12
        e_FileModifyScope = 13
        e_FileDeleteScope = 14
        e_FolderReadScope = 15
        e_MyDoc = 16
        e_MySent = 17
        e_PageShowEnabled = 18
        e_PageNumber = 19
        e_ShowExt = 20
        e_PPP_Accum_Start_Date = 21
        e_CCC_Default_Only_Public = 22
        e_BindIP = 23
        e_BindMac = 24
        e_File_ShowHide = 25
    End Enum

    ''' <summary>
    ''' These are per-instance backing fields for the two overridden connection properties. They
    ''' stay Nothing until a caller sets them, and only those property setters assign them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Login"

    ''' <summary>
    ''' One value shared by every t_Login. IDCol returns it with the casing "Login_ID", which
    ''' differs from the lower-case "login_id" at index 0 of Cols.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Login_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Login.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "login_id", "hr_id", "role_id", "department_id", "password", "initial_pw", "remloginpassword", "date_limit", "dl_unit", "recordinsert", "recordupdate", "recorddelete", "filereadscope", "filemodifyscope", "filedeletescope", "folderreadscope", "mydoc", "mysent", "pageshowenabled", "pagenumber", "showext", "ppp_accum_start_date", "ccc_default_only_public", "bindip", "bindmac", "file_showhide"
        })

    ''' <summary>
    ''' All eight s_FDot and s_FSum lists of this table are empty strings. Only s_F and s_F_C name
    ''' columns, and both give the full cl_Field list.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field
        End Get
    End Property

    ''' <summary>
    ''' A plain get and set over mDefault_ConnectionString with no check or fallback, so reading it
    ''' before any set gives Nothing.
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to Login.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' VB's = treats Nothing as equal to "", so this test also catches the Nothing that
            ' mTable holds while the base constructor runs. The fallback is written back into
            ' mTable, so later reads skip the assignment.
            If mTable = "" Then
                mTable = "Login"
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
    ''' Returns the one shared List itself, not a copy. An edit made through Cols by any caller
    ''' would be seen by every t_Login instance and by GetColName.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property
    ''' <summary>
    ''' Maps an en_Login value to its lower-case name by position. GetColName(en_Login.e_Password)
    ''' is Cols(4), "password", whereas c_Password is "Password". A value outside 0 to 25 makes the
    ''' List indexer throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Login) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Every f_ property follows one pattern. The getter returns GetValue for its column, converted
    ''' implicitly to the property type. The setter stores through SetValue and then marks the
    ''' column with NewDirtyCol, which Set_New_Password depends on before it calls Update_DirtyCols.
    ''' </summary>
    Public Property f_HR_ID() As Integer
        Get
            Return GetValue(c_HR_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_HR_ID, Value)
            NewDirtyCol(c_HR_ID)
        End Set
    End Property
    ''' <summary>
    ''' Holds the encrypted text, not the password itself. Check_PassWord decrypts it before
    ''' comparing and answers False when decryption throws. Only output of Simple3Des.EncryptData
    ''' should be assigned here, as Set_New_Password does.
    ''' </summary>
    Public Property f_Password() As String
        Get
            Return GetValue(c_Password)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Password, Value)
            NewDirtyCol(c_Password)
        End Set
    End Property
    ''' <summary>
    ''' Set_New_Password assigns False here after the old password has been checked and the new one
    ''' stored.
    ''' </summary>
    Public Property f_Initial_PW() As Boolean
        Get
            Return GetValue(c_Initial_PW)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Initial_PW, Value)
            NewDirtyCol(c_Initial_PW)
        End Set
    End Property
    ''' <summary>
    ''' RememberLoginPassword sets this column directly in the database with an UPDATE. An instance
    ''' loaded before that call keeps its old value here.
    ''' </summary>
    Public Property f_RemLoginPassword() As Boolean
        Get
            Return GetValue(c_RemLoginPassword)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_RemLoginPassword, Value)
            NewDirtyCol(c_RemLoginPassword)
        End Set
    End Property
    Public Property f_Date_Limit() As Integer
        Get
            Return GetValue(c_Date_Limit)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Date_Limit, Value)
            NewDirtyCol(c_Date_Limit)
        End Set
    End Property
    Public Property f_DL_Unit() As String
        Get
            Return GetValue(c_DL_Unit)
        End Get
        Set(ByVal Value As String)
            SetValue(c_DL_Unit, Value)
            NewDirtyCol(c_DL_Unit)
        End Set
    End Property
    Public Property f_RecordInsert() As Boolean
        Get
            Return GetValue(c_RecordInsert)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_RecordInsert, Value)
            NewDirtyCol(c_RecordInsert)
        End Set
    End Property
    Public Property f_RecordUpdate() As Boolean
        Get
            Return GetValue(c_RecordUpdate)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_RecordUpdate, Value)
            NewDirtyCol(c_RecordUpdate)
        End Set
    End Property
    Public Property f_RecordDelete() As Boolean
        Get
            Return GetValue(c_RecordDelete)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_RecordDelete, Value)
            NewDirtyCol(c_RecordDelete)
        End Set
    End Property
    Public Property f_FileReadScope() As Integer
        Get
            Return GetValue(c_FileReadScope)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_FileReadScope, Value)
            NewDirtyCol(c_FileReadScope)
        End Set
    End Property
    Public Property f_FileModifyScope() As Integer
        Get
            Return GetValue(c_FileModifyScope)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_FileModifyScope, Value)
            NewDirtyCol(c_FileModifyScope)
        End Set
    End Property
    Public Property f_FileDeleteScope() As Integer
        Get
            Return GetValue(c_FileDeleteScope)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_FileDeleteScope, Value)
            NewDirtyCol(c_FileDeleteScope)
        End Set
    End Property
    Public Property f_FolderReadScope() As Integer
        Get
            Return GetValue(c_FolderReadScope)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_FolderReadScope, Value)
            NewDirtyCol(c_FolderReadScope)
        End Set
    End Property
    Public Property f_MyDoc() As Long
        Get
            Return GetValue(c_MyDoc)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_MyDoc, Value)
            NewDirtyCol(c_MyDoc)
        End Set
    End Property
    Public Property f_MySent() As Long
        Get
            Return GetValue(c_MySent)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_MySent, Value)
            NewDirtyCol(c_MySent)
        End Set
    End Property
    Public Property f_PageShowEnabled() As Boolean
        Get
            Return GetValue(c_PageShowEnabled)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_PageShowEnabled, Value)
            NewDirtyCol(c_PageShowEnabled)
        End Set
    End Property
    Public Property f_PageNumber() As Integer
        Get
            Return GetValue(c_PageNumber)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_PageNumber, Value)
            NewDirtyCol(c_PageNumber)
        End Set
    End Property
    Public Property f_ShowExt() As Boolean
        Get
            Return GetValue(c_ShowExt)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_ShowExt, Value)
            NewDirtyCol(c_ShowExt)
        End Set
    End Property
    Public Property f_PPP_Accum_Start_Date() As Date
        Get
            Return GetValue(c_PPP_Accum_Start_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_PPP_Accum_Start_Date, Value)
            NewDirtyCol(c_PPP_Accum_Start_Date)
        End Set
    End Property
    Public Property f_CCC_Default_Only_Public() As Boolean
        Get
            Return GetValue(c_CCC_Default_Only_Public)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_CCC_Default_Only_Public, Value)
            NewDirtyCol(c_CCC_Default_Only_Public)
        End Set
    End Property
    Public Property f_BindIP() As String
        Get
            Return GetValue(c_BindIP)
        End Get
        Set(ByVal Value As String)
            SetValue(c_BindIP, Value)
            NewDirtyCol(c_BindIP)
        End Set
    End Property
    Public Property f_BindMac() As String
        Get
            Return GetValue(c_BindMac)
        End Get
        Set(ByVal Value As String)
            SetValue(c_BindMac, Value)
            NewDirtyCol(c_BindMac)
        End Set
    End Property
    Public Property f_File_ShowHide() As Boolean
        Get
            Return GetValue(c_File_ShowHide)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_File_ShowHide, Value)
            NewDirtyCol(c_File_ShowHide)
        End Set
    End Property

#Region "9.构造函数"
    ''' <summary>
    ''' Each constructor only forwards its arguments to the matching BaseTable constructor; loading
    ''' a row by ID or from a DataRow happens there.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "Password"
    ''' <summary>
    ''' True when PW is the account's password (stored encrypted by Simple3Des).
    ''' </summary>
    Public Function Check_PassWord(ByVal PW As String) As Boolean
        ' A new Simple3Des is created on each call, and nothing is kept between checks.
        Dim D As New Simple3Des
        Dim Stored As String
        Try
            ' A Nothing stored password is passed to DecryptData as "". Any exception raised
            ' during decryption makes the check return False instead of reaching the caller.
            Stored = D.DecryptData(If(f_Password, ""))
        Catch ex As Exception
            Return False
        End Try
        ' A Nothing PW is compared as "". The decrypted plain text is compared with it using VB
        ' string equality, and no hashing or trimming is applied.
        Return Stored = If(PW, "")
    End Function
    ''' <summary>
    ''' Stores New_PW (encrypted) once Old_PW is checked, and clears the mark that the password was
    ''' set by the administrator. False, with nothing changed, when Old_PW is wrong.
    ''' </summary>
    Public Function Set_New_Password(ByVal Old_PW As String, ByVal New_PW As String) As Boolean
        ' The old password is checked first. A wrong Old_PW returns before either field is set, so
        ' nothing is marked dirty or written.
        If Not Check_PassWord(Old_PW) Then Return False
        Dim E As New Simple3Des
        ' The encrypted form is stored so that Check_PassWord can decrypt and compare it later.
        f_Password = E.EncryptData(New_PW)
        f_Initial_PW = False
        ' Runs after both setters, so f_Password and f_Initial_PW are both marked by NewDirtyCol
        ' by this point. An exception here propagates to the caller, and True is not returned.
        Update_DirtyCols()
        Return True
    End Function
#End Region

#Region "Shared finders"
    ''' <summary>
    ''' The account of the person, or Nothing when the person has none.
    ''' </summary>
    Public Shared Function Get_Account(ByVal HR_ID As Integer) As t_Login
        ' HR_ID is not built into the SQL text; it is passed for @p0. Top 1 with Order By Login_ID
        ' means that when a person has several Login rows, the one with the lowest Login_ID is
        ' returned.
        Dim dr As DataRow = PRow("Select Top 1 * From Login Where HR_ID=@p0 Order By Login_ID", HR_ID)
        ' No matching row gives Nothing rather than an empty t_Login, so callers must test for
        ' Nothing before using the result.
        If dr Is Nothing Then Return Nothing
        Return New t_Login(dr)
    End Function
    ''' <summary>
    ''' The account when PW is its password. Otherwise the user is told why and Nothing is returned.
    ''' </summary>
    Public Shared Function Check_PassWord(ByVal HR_ID As Integer, ByVal PW As String) As t_Login
        ' Shares its name with the instance Check_PassWord but is Shared and takes HR_ID as its
        ' first argument; the compiler picks the overload by the argument list.
        Dim L As t_Login = Get_Account(HR_ID)
        If L Is Nothing Then
            ' The two failures show different messages but both return Nothing, so the caller
            ' cannot tell them apart from the return value alone.
            MsgBox("用户不存在！", MsgBoxStyle.Information, "登录ERP")
            Return Nothing
        End If
        ' This branch also runs when the stored password cannot be decrypted, because the instance
        ' check catches that case and returns False. The wrong-password message is then shown.
        If Not L.Check_PassWord(PW) Then
            MsgBox("密码不正确！", MsgBoxStyle.Information, "登录ERP")
            Return Nothing
        End If
        Return L
    End Function
    ''' <summary>
    ''' People who signed in on this PC's address, the most recent first (HR_ID, HR_Name).
    ''' </summary>
    Public Shared Function Get_Recent_Login_Name_On_This_IP() As DataTable
        ' The inner join drops LoginActive rows whose HR_ID has no HR row. Grouping by person and
        ' taking Max(LoginTime) gives one row per person. Each row also carries the LastLogin
        ' column used for ordering. The value passed for @p0 is the string form of Op.MyIP.
        Return PTable("Select HR.HR_ID, HR.HR_Name, Max(LoginActive.LoginTime) As LastLogin From LoginActive " &
                      "Inner Join HR On HR.HR_ID=LoginActive.HR_ID Where LoginActive.IP=@p0 " &
                      "Group By HR.HR_ID, HR.HR_Name Order By LastLogin Desc", Op.MyIP.ToString)
    End Function
    ''' <summary>
    ''' Marks the person's account as keeping its password on this PC, so the sign-in form fills it in.
    ''' </summary>
    Public Shared Sub RememberLoginPassword(ByVal HR_ID As Integer)
        ' Updates every Login row with this HR_ID, not only the one Get_Account would return. When
        ' there is no such row, nothing changes.
        PExec("Update Login Set RemLoginPassword=1 Where HR_ID=@p0", HR_ID)
    End Sub
#End Region
End Class
