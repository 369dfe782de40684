' Maps rows of the Sale_Need_Plan_Month table onto a BaseTable subclass, and builds SQL text for
' stock and in-transit quantities. Typed f_ properties read and write column values through
' GetValue and SetValue and record each written column with NewDirtyCol. The enum's ordinals index
' the lowercase column list, so enum-based SetValue, Update and FS calls can turn fields into
' column names. Controls must be registered with Add_ControlPair or Add_RadioButtonPair before
' Fill_Control_By_Object or Fill_Object_By_Control can copy values between the row and a WinForms
' screen. Shared methods build UNION ALL queries over per-book account tables chosen at run time.
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports DataControl
Imports DataControl.DC
Public Class t_Sale_Need_Plan_Month
    Inherits BaseTable

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' In VB the field initializer for mTable runs after MyBase.New returns, so without this
    ''' assignment the default table name would replace the one passed in.
    ''' </summary>
    Public Sub New(ByVal UserDefineTableName As String)
        MyBase.New()
        mTable = UserDefineTableName
    End Sub

    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    Public Sub New(ByVal mop As Op, ByVal Dr As DataRow)
        MyBase.New(mop, Dr)
    End Sub

    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub

    ''' <summary>
    ''' The base receives the table name directly, and the assignment afterwards keeps the Table
    ''' property consistent with it once the mTable initializer has run.
    ''' </summary>
    Public Sub New(ByVal UserDefineTableName As String, ByVal ID As Long)
        MyBase.New(UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub

    Public Sub New(ByVal UserDefineTableName As String, ByVal Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub

    Public Sub New(ByVal T As SqlTransaction, ByVal ID As Long)
        MyBase.New(T, ID)
    End Sub

    ''' <summary>
    ''' Op is stored after base construction, and the objBu_ID and objCompany_ID getters pass it on
    ''' when they load related rows.
    ''' </summary>
    Public Sub New(ByVal mop As Op)
        MyBase.New()
        Op = mop
    End Sub

    Public Sub New(ByVal mop As Op, ByVal UserDefineTableName As String)
        MyBase.New()
        Op = mop
        mTable = UserDefineTableName
    End Sub

    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub

    Public Sub New(ByVal mop As Op, ByVal UserDefineTableName As String, ByVal ID As Long)
        MyBase.New(mop, UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub

    Public Sub New(ByVal WhereField As String, ByVal WhereFieldValue() As Object)
        MyBase.New(WhereField, WhereFieldValue)
    End Sub

    Public Sub New(ByVal mop As Op, ByVal WhereField As String, ByVal WhereFieldValue() As Object)
        MyBase.New(mop, WhereField, WhereFieldValue)
    End Sub


#Region "    Define Property"

    ''' <summary>
    ''' Column-name constants in the same casing as the database columns, used as keys for GetValue,
    ''' SetValue and NewDirtyCol in the f_ properties.
    ''' </summary>
    Public Const c_SPM_ID As String = "SPM_ID"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Plan_Year As String = "Plan_Year"
    Public Const c_Plan_Month As String = "Plan_Month"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Editor As String = "Editor"
    Public Const c_Editor_Name As String = "Editor_Name"
    Public Const c_Create_Time As String = "Create_Time"
    Public Const c_LastUpdateTime As String = "LastUpdateTime"
    Public Const c_Released As String = "Released"
    Public Const c_ReleasedTime As String = "ReleasedTime"
    Public Const c_Deleted As String = "Deleted"
    Public Const c_DeletedTime As String = "DeletedTime"

#End Region

#Region " Col Info "
    ''' <summary>
    ''' Both field lists name all thirteen columns in table order. The sum and decimal-place lists
    ''' are empty, so none of the columns belongs to those groups.
    ''' </summary>
    Public Const cl_Field As String = "SPM_ID,Company_ID,Plan_Year,Plan_Month,Bu_ID,Editor,Editor_Name,Create_Time,LastUpdateTime,Released,ReleasedTime,Deleted,DeletedTime"
    Public Const cl_Field_C As String = "SPM_ID,Company_ID,Plan_Year,Plan_Month,Bu_ID,Editor,Editor_Name,Create_Time,LastUpdateTime,Released,ReleasedTime,Deleted,DeletedTime"
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""


    ''' <summary>
    ''' These overrides only hand the column-list constants above to BaseTable. None of them
    ''' computes anything.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2() As String
        Get
            Return cl_Dot2
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C() As String
        Get
            Return cl_Dot2_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4() As String
        Get
            Return cl_Dot4
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C() As String
        Get
            Return cl_Dot4_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10() As String
        Get
            Return cl_Dot10
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C() As String
        Get
            Return cl_Dot10_C
        End Get
    End Property

    Public Overrides ReadOnly Property s_FSum() As String
        Get
            Return cl_Sum
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C() As String
        Get
            Return cl_Sum_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_F() As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C() As String
        Get
            Return cl_Field_C
        End Get
    End Property
    ''' <summary>
    ''' Ordinals 0 to 12 must match the positions in mCols, because GetColName indexes that list
    ''' with the enum value. For example, e_Plan_Month is 3 and mCols(3) is "plan_month". Reordering
    ''' either the enum or the list silently maps fields to the wrong columns.
    ''' </summary>
    Public Enum en_Sale_Need_Plan_Month
        e_SPM_ID
        e_Company_ID
        e_Plan_Year
        e_Plan_Month
        e_Bu_ID
        e_Editor
        e_Editor_Name
        e_Create_Time
        e_LastUpdateTime
        e_Released
        e_ReleasedTime
        e_Deleted
        e_DeletedTime
    End Enum
#End Region

#Region "   Meta Info"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Sale_Need_Plan_Month"

    Public Overrides Property Default_ConnectionString() As String
        Get
            Return mDefault_ConnectionString
        End Get
        Set(ByVal value As String)
            mDefault_ConnectionString = value
        End Set
    End Property
    Public Overrides Property Default_DataBase() As String
        Get
            Return mDefault_DataBase
        End Get
        Set(ByVal value As String)
            mDefault_DataBase = value
        End Set
    End Property
    Public Overrides ReadOnly Property Table() As String
        Get
            ' VB string equality treats Nothing as equal to "", so this also restores the default
            ' name when the getter runs before the field initializer, for example from the base
            ' constructor.
            If mTable = "" Then
                mTable = "Sale_Need_Plan_Month"
            End If
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol() As String
        Get
            Return mIDCol
        End Get
    End Property

    Public Overrides ReadOnly Property Cols() As System.Collections.Generic.List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' Shared and read-only, so every instance reports SPM_ID as its key column.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = "SPM_ID"
    ''' <summary>
    ''' One shared list for all instances, and Cols returns it by reference, so adding or removing
    ''' entries through Cols changes the column list, and the enum mapping, for every instance.
    ''' </summary>
    Private Shared ReadOnly mCols As List(Of String) = New List(Of String) From {"spm_id", "company_id", "plan_year", "plan_month", "bu_id", "editor", "editor_name",
"create_time", "lastupdatetime", "released", "releasedtime", "deleted", "deletedtime"
   }
    ''' <summary>
    ''' Has no declared return type, so it returns the lowercase column name as Object. An enum
    ''' value outside 0 to 12 makes the list indexer throw.
    ''' </summary>
    Public Function GetColName(ByVal index As en_Sale_Need_Plan_Month)
        Return Cols(index)
    End Function


#End Region

#Region "    Define Field"

    ''' <summary>
    ''' Each getter converts the stored value to the property type implicitly. Each setter stores
    ''' the value and then calls NewDirtyCol, so the column is recorded as changed. Reading a column
    ''' that holds a value that cannot be converted raises a cast exception.
    ''' </summary>
    Public Property f_SPM_ID As Long
        Get
            Return GetValue(c_SPM_ID)
        End Get
        Set(ByVal value As Long)
            SetValue(c_SPM_ID, value)
            NewDirtyCol(c_SPM_ID)
        End Set
    End Property

    Public Property f_Company_ID As Integer
        Get
            Return GetValue(c_Company_ID)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_Company_ID, value)
            NewDirtyCol(c_Company_ID)
        End Set
    End Property

    Public Property f_Plan_Year As Integer
        Get
            Return GetValue(c_Plan_Year)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_Plan_Year, value)
            NewDirtyCol(c_Plan_Year)
        End Set
    End Property

    Public Property f_Plan_Month As Integer
        Get
            Return GetValue(c_Plan_Month)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_Plan_Month, value)
            NewDirtyCol(c_Plan_Month)
        End Set
    End Property

    Public Property f_Bu_ID As Integer
        Get
            Return GetValue(c_Bu_ID)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_Bu_ID, value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property

    Public Property f_Editor As Integer
        Get
            Return GetValue(c_Editor)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_Editor, value)
            NewDirtyCol(c_Editor)
        End Set
    End Property

    Public Property f_Editor_Name As String
        Get
            Return GetValue(c_Editor_Name)
        End Get
        Set(ByVal value As String)
            SetValue(c_Editor_Name, value)
            NewDirtyCol(c_Editor_Name)
        End Set
    End Property

    Public Property f_Create_Time As Date
        Get
            Return GetValue(c_Create_Time)
        End Get
        Set(ByVal value As Date)
            SetValue(c_Create_Time, value)
            NewDirtyCol(c_Create_Time)
        End Set
    End Property

    Public Property f_LastUpdateTime As Date
        Get
            Return GetValue(c_LastUpdateTime)
        End Get
        Set(ByVal value As Date)
            SetValue(c_LastUpdateTime, value)
            NewDirtyCol(c_LastUpdateTime)
        End Set
    End Property

    ''' <summary>
    ''' The Boolean getters use the same implicit conversion, so a stored 0 or 1 reads as False or
    ''' True.
    ''' </summary>
    Public Property f_Released As Boolean
        Get
            Return GetValue(c_Released)
        End Get
        Set(ByVal value As Boolean)
            SetValue(c_Released, value)
            NewDirtyCol(c_Released)
        End Set
    End Property

    Public Property f_ReleasedTime As Date
        Get
            Return GetValue(c_ReleasedTime)
        End Get
        Set(ByVal value As Date)
            SetValue(c_ReleasedTime, value)
            NewDirtyCol(c_ReleasedTime)
        End Set
    End Property

    Public Property f_Deleted As Boolean
        Get
            Return GetValue(c_Deleted)
        End Get
        Set(ByVal value As Boolean)
            SetValue(c_Deleted, value)
            NewDirtyCol(c_Deleted)
        End Set
    End Property

    Public Property f_DeletedTime As Date
        Get
            Return GetValue(c_DeletedTime)
        End Get
        Set(ByVal value As Date)
            SetValue(c_DeletedTime, value)
            NewDirtyCol(c_DeletedTime)
        End Set
    End Property

#End Region

#Region "  Define Join Table"
    ''' <summary>
    ''' Cached related Bu row, loaded on demand from f_Bu_ID.
    ''' </summary>
    Dim _objBu_ID As t_Bu
    Public Property objBu_ID() As t_Bu
        Get
            ' Loads lazily only when f_Bu_ID is positive. Any exception from the t_Bu constructor
            ' is swallowed, leaving the cache Nothing.
            If _objBu_ID Is Nothing Then
                If Me.f_Bu_ID > 0 Then
                    Try
                        _objBu_ID = New t_Bu(Op, Me.f_Bu_ID)
                    Catch ex As Exception
                    End Try
                End If
            End If

            ' Reloads when f_Bu_ID has changed since caching. For example, an object cached for ID
            ' 3 is replaced on the next read after f_Bu_ID becomes 5. When f_Bu_ID is 0 or less,
            ' whatever is cached, including an object given to the setter, is returned unchanged.
            If Not _objBu_ID Is Nothing Then
                If Me.f_Bu_ID > 0 Then
                    If _objBu_ID.IDValue <> Me.f_Bu_ID Then
                        Try
                            _objBu_ID = New t_Bu(Op, Me.f_Bu_ID)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If

            Return _objBu_ID
        End Get

        Set(ByVal value As t_Bu)
            ' Stores the object without touching f_Bu_ID. If its IDValue differs from a positive
            ' f_Bu_ID, the next read replaces it.
            _objBu_ID = value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy-load and reload-on-mismatch pattern as objBu_ID, keyed on f_Company_ID and built
    ''' with the current Op.
    ''' </summary>
    Dim _objCompany_ID As t_Company
    Public Property objCompany_ID() As t_Company
        Get
            If _objCompany_ID Is Nothing Then
                If Me.f_Company_ID > 0 Then
                    Try
                        _objCompany_ID = New t_Company(Op, Me.f_Company_ID)
                    Catch ex As Exception
                    End Try
                End If
            End If

            If Not _objCompany_ID Is Nothing Then
                If Me.f_Company_ID > 0 Then
                    If _objCompany_ID.IDValue <> Me.f_Company_ID Then
                        Try
                            _objCompany_ID = New t_Company(Op, Me.f_Company_ID)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If

            Return _objCompany_ID
        End Get

        Set(ByVal value As t_Company)
            _objCompany_ID = value
        End Set
    End Property

#End Region


#Region "   SetValue Update FS"
    Public Overloads Sub SetValue(ByVal F() As en_Sale_Need_Plan_Month, ByVal FV() As Object)
        ' Throws before assigning anything when the two arrays differ in length.
        If F.GetLength(0) <> FV.GetLength(0) Then Throw New Exception("赋值列个数与值个数不等。")
        ' Pairs are applied in order and any exception is swallowed, so a failing pair stops the
        ' loop and leaves the earlier pairs applied. Unlike the f_ setters, this path does not
        ' call NewDirtyCol.
        Try
            For i As Integer = 0 To F.GetLength(0) - 1
                SetValue(GetColName(F(i)), FV(i))
            Next i
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each enum-based Update overload turns its fields into a column-name list, through FS or
    ''' GetColName, and passes it to the matching base Update overload: plain, with a
    ''' SqlTransaction, or with an Op.
    ''' </summary>
    Public Overloads Sub Update(ByVal F() As en_Sale_Need_Plan_Month)
        Update(FS(F))
    End Sub
    Public Overloads Sub Update(ByVal T As SqlTransaction, ByVal F() As en_Sale_Need_Plan_Month)
        Update(T, FS(F))
    End Sub
    Public Overloads Sub Update(ByVal mop As Op, ByVal F() As en_Sale_Need_Plan_Month)
        Update(mop, FS(F))
    End Sub

    Public Overloads Sub Update(ByVal F As en_Sale_Need_Plan_Month)
        Update(GetColName(F))
    End Sub
    Public Overloads Sub Update(ByVal T As SqlTransaction, ByVal F As en_Sale_Need_Plan_Month)
        Update(T, GetColName(F))
    End Sub
    Public Overloads Sub Update(ByVal mop As Op, ByVal F As en_Sale_Need_Plan_Month)
        Update(mop, GetColName(F))
    End Sub

    ''' <summary>
    ''' Joins the lowercase column names with commas and no spaces. For example, {e_Plan_Year,
    ''' e_Bu_ID} gives "plan_year,bu_id" and an empty array gives "".
    ''' </summary>
    Public Function FS(ByVal F() As en_Sale_Need_Plan_Month) As String
        If F.Length = 0 Then
            Return ""
        ElseIf F.Length = 1 Then
            Return GetColName(F(0))
        Else
            Dim Result As String = GetColName(F(0))
            For i As Integer = 1 To F.Length - 1
                Result = Result & "," & GetColName(F(i))
            Next i
            Return Result
        End If
    End Function

#End Region

#Region "  Fill Sub& Dictionary):To Fill Every Field and List(Of Me) W Where Field"
    ''' <summary>
    ''' Assigns every column except SPM_ID through the f_ setters, so each assigned column is
    ''' recorded with NewDirtyCol.
    ''' </summary>
    Public Sub Fill_All(
           Optional ByVal p_Company_ID As Integer = 0,
           Optional ByVal p_Plan_Year As Integer = 0,
           Optional ByVal p_Plan_Month As Integer = 0,
           Optional ByVal p_Bu_ID As Integer = 0,
           Optional ByVal p_Editor As Integer = 0,
           Optional ByVal p_Editor_Name As String = "",
           Optional ByVal p_Create_Time As Date = #1/1/1900#,
           Optional ByVal p_LastUpdateTime As Date = #1/1/1900#,
           Optional ByVal p_Released As Boolean = False,
           Optional ByVal p_ReleasedTime As Date = #1/1/1900#,
           Optional ByVal p_Deleted As Boolean = False,
           Optional ByVal p_DeletedTime As Date = #1/1/1900#)
        ' Integer, string and Boolean arguments are always assigned, so an omitted one overwrites
        ' the current value with 0, "" or False.
        f_Company_ID = p_Company_ID
        f_Plan_Year = p_Plan_Year
        f_Plan_Month = p_Plan_Month
        f_Bu_ID = p_Bu_ID
        f_Editor = p_Editor
        f_Editor_Name = p_Editor_Name
        ' The date arguments use their default value as a "not given" sign. A date equal to the
        ' default is skipped, which keeps the existing column value and leaves it unmarked.
        If p_Create_Time <> #1/1/1900# Then f_Create_Time = p_Create_Time
        If p_LastUpdateTime <> #1/1/1900# Then f_LastUpdateTime = p_LastUpdateTime
        f_Released = p_Released
        If p_ReleasedTime <> #1/1/1900# Then f_ReleasedTime = p_ReleasedTime
        f_Deleted = p_Deleted
        If p_DeletedTime <> #1/1/1900# Then f_DeletedTime = p_DeletedTime
    End Sub
#End Region

#Region "    ListObj(Of Me) AND Dictionary(Of ID, Me)  W Where Field"
    ''' <summary>
    ''' Make Me a List of Obj
    ''' </summary>
    Public Function ListMe(ByVal WhereField As String, ByVal WhereFieldValue As Object) As List(Of t_Sale_Need_Plan_Month)
        ' Selects all columns through SmartQuery and wraps each row with the DataRow constructor.
        ' The new objects use the default table name and do not receive this instance's Op or
        ' custom table name. No matching rows gives an empty list.
        Dim Result As New List(Of t_Sale_Need_Plan_Month)
        Dim DT As DataTable = SmartQuery("*", WhereField, WhereFieldValue)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim NewR As New t_Sale_Need_Plan_Month(DT.Rows(i))
            Result.Add(NewR)
        Next
        Return Result
    End Function

    Public Function ListMe(ByVal WhereField As String, ByVal WhereFieldValue() As Object) As List(Of t_Sale_Need_Plan_Month)
        Dim Result As New List(Of t_Sale_Need_Plan_Month)
        Dim DT As DataTable = SmartQuery("*", WhereField, WhereFieldValue)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim NewR As New t_Sale_Need_Plan_Month(DT.Rows(i))
            Result.Add(NewR)
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Same as above, with the rows selected by a list of ID values instead of a where field.
    ''' </summary>
    Public Function ListMe(ByVal IDList As List(Of Long)) As List(Of t_Sale_Need_Plan_Month)
        Dim Result As New List(Of t_Sale_Need_Plan_Month)
        Dim DT As DataTable = SmartQuery("*", IDList)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim NewR As New t_Sale_Need_Plan_Month(DT.Rows(i))
            Result.Add(NewR)
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Keyed by each row's IDValue. Dictionary.Add throws if two rows give the same key, which ends
    ''' the call without returning a partial result.
    ''' </summary>
    Public Function DictionaryMe(ByVal WhereField As String, ByVal WhereFieldValue As Object) As Dictionary(Of Long, t_Sale_Need_Plan_Month)
        Dim Result As New Dictionary(Of Long, t_Sale_Need_Plan_Month)
        Dim DT As DataTable = SmartQuery("*", WhereField, WhereFieldValue)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim NewR As New t_Sale_Need_Plan_Month(DT.Rows(i))
            Result.Add(NewR.IDValue, NewR)
        Next
        Return Result
    End Function

    Public Function DictionaryMe(ByVal WhereField As String, ByVal WhereFieldValue() As Object) As Dictionary(Of Long, t_Sale_Need_Plan_Month)
        Dim Result As New Dictionary(Of Long, t_Sale_Need_Plan_Month)
        Dim DT As DataTable = SmartQuery("*", WhereField, WhereFieldValue)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim NewR As New t_Sale_Need_Plan_Month(DT.Rows(i))
            Result.Add(NewR.IDValue, NewR)
        Next
        Return Result
    End Function

    Public Function DictionaryMe(ByVal IDList As List(Of Long)) As Dictionary(Of Long, t_Sale_Need_Plan_Month)
        Dim Result As New Dictionary(Of Long, t_Sale_Need_Plan_Month)
        Dim DT As DataTable = SmartQuery("*", IDList)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim NewR As New t_Sale_Need_Plan_Month(DT.Rows(i))
            Result.Add(NewR.IDValue, NewR)
        Next
        Return Result
    End Function

#End Region

#Region "     Fill by Control   "

    ''' <summary>
    ''' Field-to-control registrations used by the two Fill_ methods. Registering the same field
    ''' twice makes Dictionary.Add throw, and ClearControlPair empties both maps so a screen can
    ''' register again.
    ''' </summary>
    Dim Dic_Field_Control As New Dictionary(Of en_Sale_Need_Plan_Month, Control)
    Dim Dic_Field_RadioButton As New Dictionary(Of en_Sale_Need_Plan_Month, Tuple(Of RadioButton, RadioButton))
    Public Sub ClearControlPair()
        Dic_Field_Control.Clear()
        Dic_Field_RadioButton.Clear()
    End Sub
    Public Sub Add_ControlPair(ByVal Field As en_Sale_Need_Plan_Month, ByVal Ctrl As Control)
        Dic_Field_Control.Add(Field, Ctrl)
    End Sub
    ''' <summary>
    ''' Item1 is the button that means True and Item2 the button that means False.
    ''' </summary>
    Public Sub Add_RadioButtonPair(ByVal Field As en_Sale_Need_Plan_Month, ByVal RadioTrue As RadioButton, ByVal RadioFalse As RadioButton)
        Dim Item As Tuple(Of RadioButton, RadioButton) = New Tuple(Of RadioButton, RadioButton)(RadioTrue, RadioFalse)
        Dic_Field_RadioButton.Add(Field, Item)
    End Sub
    '服务器--->内存--->控件
    Public Sub Fill_Control_By_Object()
        ' Each control type gets its own Try, so a value that fails to convert leaves that control
        ' as it was and the loop moves on. A ComboBox with no DataSource shows the value as text.
        ' With a DataSource, the value selects the matching item.
        For Each k As en_Sale_Need_Plan_Month In Dic_Field_Control.Keys
            Dim Ctrl As Control = Dic_Field_Control(k)
            If TypeOf Ctrl Is Label Then
                Try : DirectCast(Ctrl, Label).Text = GetValue(GetColName(k)) : Catch ex As Exception : End Try
            End If
            If TypeOf Ctrl Is TextBox Then
                Try : DirectCast(Ctrl, TextBox).Text = GetValue(GetColName(k)) : Catch ex As Exception : End Try
            End If
            If TypeOf Ctrl Is ComboBox Then
                Try
                    If DirectCast(Ctrl, ComboBox).DataSource Is Nothing Then
                        DirectCast(Ctrl, ComboBox).Text = GetValue(GetColName(k))
                    Else
                        DirectCast(Ctrl, ComboBox).SelectedValue = GetValue(GetColName(k))
                    End If
                Catch ex As Exception
                End Try
            End If
            If TypeOf Ctrl Is DateTimePicker Then
                Try
                    ' A column equal to Date.MinValue is not written, so the picker keeps its
                    ' current value rather than receiving the minimum date.
                    If Not GetValue(GetColName(k)) = Date.MinValue Then DirectCast(Ctrl, DateTimePicker).Value = CDate(GetValue(GetColName(k)))
                Catch ex As Exception
                End Try
            End If
            If TypeOf Ctrl Is CheckBox Then
                Try : DirectCast(Ctrl, CheckBox).Checked = GetValue(GetColName(k)) : Catch ex As Exception : End Try
            End If
        Next
        ' Checks the True button when the column compares equal to True and the False button
        ' otherwise. This loop has no Try, so a value that cannot be compared with True raises out
        ' of the call after the other controls have already been filled.
        For Each k As en_Sale_Need_Plan_Month In Dic_Field_RadioButton.Keys
            Dim Item As Tuple(Of RadioButton, RadioButton) = Dic_Field_RadioButton(k)
            If GetValue(GetColName(k)) = True Then
                Item.Item1.Checked = True
                Item.Item2.Checked = False
            Else
                Item.Item1.Checked = False
                Item.Item2.Checked = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reverse of Fill_Control_By_Object. Values go through SetPropertyValue with the lowercase
    ''' column name rather than through the f_ setters, and each control is converted inside its own
    ''' swallowed Try.
    ''' </summary>
    Public Sub Fill_Object_By_Control()
        For Each k As en_Sale_Need_Plan_Month In Dic_Field_Control.Keys
            Dim Ctrl As Control = Dic_Field_Control(k)
            If TypeOf Ctrl Is Label Then
                Try : SetPropertyValue(GetColName(k), DirectCast(Ctrl, Label).Text) : Catch ex As Exception : End Try
            End If
            If TypeOf Ctrl Is TextBox Then
                Try : SetPropertyValue(GetColName(k), DirectCast(Ctrl, TextBox).Text) : Catch ex As Exception : End Try
            End If
            If TypeOf Ctrl Is ComboBox Then
                Try
                    If DirectCast(Ctrl, ComboBox).DataSource Is Nothing Then
                        SetPropertyValue(GetColName(k), DirectCast(Ctrl, ComboBox).Text)
                    Else
                        ' A bound ComboBox supplies SelectedValue, which is Nothing when no item
                        ' is selected.
                        SetPropertyValue(GetColName(k), DirectCast(Ctrl, ComboBox).SelectedValue)
                    End If
                Catch ex As Exception
                End Try
            End If
            If TypeOf Ctrl Is DateTimePicker Then
                Try : SetPropertyValue(GetColName(k), DirectCast(Ctrl, DateTimePicker).Value) : Catch ex As Exception : End Try
            End If
            If TypeOf Ctrl Is CheckBox Then
                Try : SetPropertyValue(GetColName(k), DirectCast(Ctrl, CheckBox).Checked) : Catch ex As Exception : End Try
            End If
        Next
        For Each k As en_Sale_Need_Plan_Month In Dic_Field_RadioButton.Keys
            Dim Item As Tuple(Of RadioButton, RadioButton) = Dic_Field_RadioButton(k)
            ' Only the True button is read. The False button of the pair is used only when filling
            ' the controls.
            Try : SetPropertyValue(GetColName(k), Item.Item1.Checked) : Catch ex As Exception : End Try
        Next
    End Sub
#End Region

#Region "    Count    "

    ''' <summary>
    ''' Starts from a business unit and a plan month. It builds query text for released, not-deleted
    ''' monthly need-plan rows of that year and month, then a finished-goods stock query, and then
    ''' calls SQL_OnWay_V2 for the same cutoff day.
    ''' </summary>
    Public Shared Function Create_MonthPlan(B As ERP.Bu, PlanMonth As Date) As ERP.t_Sale_Need_Plan_Month
        Dim strSQL As String = "Select * From SO_Need_Plan_Month As SM Inner Join SO_Need_Plan As S On SM.SOPM_ID=S.SOPM_ID " _
                                & " Where SM.Deleted=0 And S.Deleted=0 And SM.Released=1 And SM.Plan_Year=" & PlanMonth.Year & " And SM.Plan_Month=" & PlanMonth.Month
        Dim Result As t_Sale_Need_Plan_Month

        '【1 】UnionAc_SQL: 找到 最近20日的 库存表
        Dim UnionAc_SQL As String = ""
        ' Stock is summed over every finished-goods book of the unit (Ac_Book_Type.成品帐), each kept
        ' in its own account table.
        Dim LBooks As List(Of Ac_Book) = B.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
        Dim LastM As Date = DateAdd(DateInterval.Month, -1, PlanMonth)
        ' The cutoff is the 20th of the month before the plan month. A plan month in March gives
        ' the 20th of February, and January gives the 20th of December of the previous year,
        ' because DateAdd rolls the year back.
        Dim Y20 As Date = New Date(LastM.Year, LastM.Month, 20)
        For i1 As Integer = 0 To LBooks.Count - 1
            Dim Table As String = LBooks(i1).Ac_Table
            ' Ac_IO times Ac_Quantity gives the net movement, so the sum up to the cutoff is the
            ' on-hand quantity for each Product_ID and PS_ID. Only rows with LotStatus.正常使用 count.
            Dim SQL As String = "Select Product_ID,PS_ID, Sum(Ac_IO*Ac_Quantity) As InvQty From " & Table & vbCrLf _
                 & " Where LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date<='" & Date_To_SQL_String(Y20) & "' " _
                  & " Group By Product_ID,PS_ID "
            ' The first book starts the text and later books are appended with UNION ALL, so rows
            ' from different books are all kept.
            If i1 = 0 Then
                UnionAc_SQL = SQL & vbCrLf
            Else
                UnionAc_SQL = UnionAc_SQL & " Union All " & SQL & vbCrLf
            End If
        Next

        ' Re-groups the union so that a product held in several books yields a single Inv20 total
        ' per Product_ID and PS_ID.
        UnionAc_SQL = "Select Product_ID,PS_ID, Sum(InvQty) As Inv20 " _
            & " From (" & UnionAc_SQL & ") As X20 Group by Product_ID, PS_ID "
        ' Passes the same cutoff as the stock query, as year, month and day 20.
        SQL_OnWay_V2(B, Y20.Year, Y20.Month, 20)
        Return Result
    End Function

    ''' <summary>
    ''' Returns SQL text giving, per CF_ID and PS_ID, the quantity in transit at the end of day
    ''' Y-M-D. That is the open quantity now, plus receipts booked after the cutoff, minus shipments
    ''' made after the cutoff. For example, 60 open now, 30 received later and 50 shipped later
    ''' gives 60 + 30 - 50 = 40. The method only builds text and runs just the two book-table
    ''' lookups.
    ''' </summary>
    Public Shared Function SQL_OnWay_V2(ByVal iBu As ERP.Bu, ByVal Y As Integer, ByVal M As Integer, ByVal D As Integer) As String
        ' New Date throws for an impossible day, for example day 30 of February.
        Dim xDate As Date = New Date(Y, M, D)
        ' Outside-warehouse books (Ac_Book_Type.在外仓库帐), where receipts against shipments are
        ' recorded.
        Dim ICBS As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.在外仓库帐)
        Dim sqlOnWay = ""

        ' Finds the distinct account tables that hold sheets of this unit's shipments not yet
        ' marked Done. A Done value of NULL counts as not done.
        Dim DT As DataTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table" _
                                                      & " From Account_Delivery As AD " _
                                                      & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                                      & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                                                      & " Where Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID, True)

        ' With no open shipments, the placeholder on the Else branch yields an empty result with
        ' the same columns, so the final join still works.
        If DT.Rows.Count > 0 Then
            Dim SQLOut As String = ""
            For i1 As Integer = 0 To DT.Rows.Count - 1
                Dim AcTable As String = DT.Rows(i1).Item("Ac_Table")
                ' Shipped quantity per CF_ID and PS_ID from one book table, joined to the shipment
                ' sheets by SID.
                Dim SQL As String = "Select ADS.CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As Delivery_Qty" &
                                    " From Account_Delivery As AD " &
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                                    " Inner Join " & AcTable & " As Ac On Ac.SID=ADS.SID " &
                                    " Where Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID &
                                    " Group By ADS.CF_ID, Ac.PS_ID "
                If i1 = 0 Then
                    SQLOut = SQL
                Else
                    SQLOut = SQLOut & vbCrLf & " Union All " & vbCrLf & SQL
                End If
            Next
            ' With a single book the query is already grouped per key. With several books the same
            ' key can appear in each branch of the union, so it is summed again.
            If DT.Rows.Count > 1 Then
                SQLOut = "Select CF_ID, PS_ID, Sum(Delivery_Qty) As Delivery_Qty" &
                                    " From (" & SQLOut & ") As Books Group By CF_ID, PS_ID "
            End If

            ' Receipts in outside-warehouse books tied by Delivery_ID to this unit's open
            ' shipments, with Ac_Entity reported as CF_ID so it lines up with the shipment side.
            ' Books with a blank Ac_Table are skipped.
            Dim SQLIn As String = ""
            For i2 As Integer = 0 To ICBS.Count - 1
                Dim IB As Ac_Book = ICBS(i2)
                If IB.Ac_Table <> "" Then
                    Dim SQL As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As In_Qty" &
                                        " From " & IB.Ac_Table & " As AC " &
                                        " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " &
                                        " Where Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID &
                                        " Group By Ac.Ac_Entity, Ac.PS_ID "
                    If SQLIn = "" Then
                        SQLIn = SQL
                    Else
                        SQLIn = SQLIn & " Union All " & SQL
                    End If
                End If
            Next
            ' Open shipments minus receipts already booked against those shipments. Example: 100
            ' shipped and 40 received gives OnWayQty 60; a receipt with no matching shipment row
            ' gives a negative figure. The full outer join keeps keys found on only one side, and
            ' the Isnull calls take the key from whichever side exists and count a missing
            ' quantity as 0. With no outside-warehouse book that has an Ac_Table, SQLIn is an
            ' empty result with the same columns.
            If SQLIn = "" Then SQLIn = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As In_Qty "
            sqlOnWay = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID, " _
                            & " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty " _
                            & " From (" & SQLOut & ") As Delivery_Out " _
                            & " Full Outer Join (" & SQLIn & ") As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "
        Else
            ' Empty placeholder with the OnWayQty column for a unit with no open shipments.
            sqlOnWay = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As OnWayQty "
        End If

        '-------------每样-----------
        Dim StarTDate As Date = DateAdd(DateInterval.Day, 1, xDate)
        ' Looks up the book tables of shipments dated on or after the day after the cutoff,
        ' whether or not they are Done. Comparing with the next midnight excludes the whole cutoff
        ' day even when Delivery_Date carries a time.
        Dim DT2 As DataTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table" _
                                                      & " From Account_Delivery As AD " _
                                                      & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                                                      & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                                                      & " Where AD.Delivery_Date>='" & Date_To_SQL_String(StarTDate) & "' And AD.Bu_ID=" & iBu.ID, True)

        Dim sqlAfterOnWay = ""

        If DT2.Rows.Count > 0 Then
            For i1 As Integer = 0 To DT2.Rows.Count - 1
                Dim AcTable As String = DT2.Rows(i1).Item("Ac_Table")
                ' Per-book quantities shipped after the cutoff, grouped per CF_ID and PS_ID in the
                ' same way as the open-shipment query.
                Dim SQL As String = "Select ADS.CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As Delivery_Qty" &
                                    " From Account_Delivery As AD " &
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                                    " Inner Join " & AcTable & " As Ac On Ac.SID=ADS.SID " &
                                    " Where AD.Delivery_Date>='" & Date_To_SQL_String(StarTDate) & "' And AD.Bu_ID=" & iBu.ID &
                                    " Group By ADS.CF_ID, Ac.PS_ID "
                If i1 = 0 Then
                    sqlAfterOnWay = SQL
                Else
                    sqlAfterOnWay = sqlAfterOnWay & vbCrLf & " Union All " & vbCrLf & SQL
                End If
            Next
            ' Sums keys that occur in more than one book, as for the open shipments above.
            If DT2.Rows.Count > 1 Then
                sqlAfterOnWay = "Select CF_ID, PS_ID, Sum(Delivery_Qty) As Delivery_Qty" &
                                    " From (" & sqlAfterOnWay & ") As Books Group By CF_ID, PS_ID "
            End If
        Else
            ' Empty placeholder so that the left join below still has a source.
            sqlAfterOnWay = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Delivery_Qty "
        End If


        ' Receipts booked after the cutoff in outside-warehouse books. Only rows with Ac_Title_ID
        ' 801 and a positive Delivery_ID are counted, and a NULL Delivery_ID counts as 0, so those
        ' rows are excluded.
        Dim sqlAIn = ""
        For i2 As Integer = 0 To ICBS.Count - 1
            Dim IB As Ac_Book = ICBS(i2)
            If IB.Ac_Table <> "" Then
                Dim SQL As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As In_Qty" &
                                    " From " & IB.Ac_Table & " As AC " &
                                    " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & Date_To_SQL_String(StarTDate) & "' " &
                                    " Group By Ac.Ac_Entity, Ac.PS_ID "
                If sqlAIn = "" Then
                    sqlAIn = SQL
                Else
                    sqlAIn = sqlAIn & " Union All " & SQL
                End If
            End If
        Next

        ' With no outside-warehouse book that has a table, the receipts side becomes an empty
        ' result with matching columns.
        If sqlAIn = "" Then
            sqlAIn = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As In_Qty "
        End If

        ' The full outer join keeps keys that have only open quantity or only later receipts, and
        ' Isnull takes the key from whichever side exists. Later shipments are left-joined on that
        ' combined key, so a key that appears only in later shipments adds no row. Each missing
        ' quantity counts as 0.
        Return "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID, " _
                     & "Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty " _
                     & "From (" & sqlOnWay & ") As VNow " _
                     & " Full Outer Join (" & sqlAIn & ") As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " _
                     & " Left Join (" & sqlAfterOnWay & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "
    End Function

#End Region


End Class
