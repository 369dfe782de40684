' Maps one row of the Sale_Need_Plan table onto a BaseTable subclass. Each column is exposed as a
' typed f_ property whose setter also passes the column name to NewDirtyCol. The en_Sale_Need_Plan
' enum indexes the lowercase mCols list, and GetColName and FS turn enum values into the
' column-name strings that SetValue and the Update overloads hand to the base class. Three obj
' properties lazily load the related rows from the foreign-key columns, using this instance's Op.
' ListMe and DictionaryMe wrap query rows in new instances, and a field-to-control registry copies
' values between the object and WinForms controls in either direction.
Imports DataControl

''' <summary>Table: Sale_Need_Plan (t_Sale_Need_Plan) 
'''</summary>
Public Class t_Sale_Need_Plan
    Inherits BaseTable

    ''' <summary>
    ''' Column-name constants in their database casing; the same fifteen names appear in the same
    ''' order in cl_Field, s_F and mCols, and that order must match en_Sale_Need_Plan.
    ''' </summary>
    Public Const c_SP_ID As String = "SP_ID"
    Public Const c_SPM_ID As String = "SPM_ID"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_PS_ID As String = "PS_ID"
    Public Const c_InvBy20 As String = "InvBy20"
    Public Const c_OnWayBy20 As String = "OnWayBy20"
    Public Const c_FutureInBy20 As String = "FutureInBy20"
    Public Const c_FutureOutBy20 As String = "FutureOutBy20"
    Public Const c_InvEnd As String = "InvEnd"
    Public Const c_PlanQty As String = "PlanQty"
    Public Const c_InsertTime As String = "InsertTime"
    Public Const c_LastUpdateTime As String = "LastUpdateTime"
    Public Const c_Deleted As String = "Deleted"
    Public Const c_DeletedTime As String = "DeletedTime"
    Public Const c_SP_Remark As String = "SP_Remark"


    ''' <summary>
    ''' cl_Field and cl_Field_C hold identical lists, matching what s_F and s_F_C return.
    ''' </summary>
    Public Const cl_Field As String = "SP_ID,SPM_ID,Product_ID,PS_ID,InvBy20,OnWayBy20,FutureInBy20,FutureOutBy20,InvEnd,PlanQty,InsertTime,LastUpdateTime,Deleted,DeletedTime,SP_Remark"
    Public Const cl_Field_C As String = "SP_ID,SPM_ID,Product_ID,PS_ID,InvBy20,OnWayBy20,FutureInBy20,FutureOutBy20,InvEnd,PlanQty,InsertTime,LastUpdateTime,Deleted,DeletedTime,SP_Remark"

    ''' <summary>
    ''' Empty lists: this table names no column in the sum or decimal categories.
    ''' </summary>
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    '2.字段名,私有变量
    Dim mDefault_ConnectionString As String


    Dim mDefault_DataBase As String

    ''' <summary>
    ''' Starts as the default table name; constructors taking UserDefineTableName overwrite it only
    ''' after the base constructor returns.
    ''' </summary>
    Dim mTable As String = "Sale_Need_Plan"

    ''' <summary>
    ''' Caches for the related rows behind objSPM_ID, objProduct_ID and objPS_ID; each starts as
    ''' Nothing and is filled on first read.
    ''' </summary>
    Private _objSPM_ID As t_Sale_Need_Plan_Month
    Private _objProduct_ID As t_Product
    Private _objPS_ID As t_Ps_Version

    ''' <summary>
    ''' Registry read by Fill_Control_By_Object and Fill_Object_By_Control; registering the same
    ''' field twice throws from Dictionary.Add until ClearControlPair empties it.
    ''' </summary>
    Private Dic_Field_Control As New Dictionary(Of en_Sale_Need_Plan, Control)
    ''' <summary>
    ''' For Boolean fields shown as two radio buttons: Item1 is checked when the value is True,
    ''' Item2 when it is anything else.
    ''' </summary>
    Private Dic_Field_RadioButton As _
        New Dictionary(Of en_Sale_Need_Plan, Tuple(Of RadioButton, RadioButton))

    ''' <summary>
    ''' Shared by all instances; the ID column is SP_ID, at enum position 0.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_SP_ID
    ''' <summary>
    ''' Lowercase names indexed by the integer value of en_Sale_Need_Plan in GetColName, so position
    ''' i must hold the column of the enum member with value i; e.g. e_PlanQty = 9 maps to
    ''' "planqty".
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "sp_id", "spm_id", "product_id", "ps_id", "invby20", "onwayby20", "futureinby20", "futureoutby20", "invend", "planqty", "inserttime", "lastupdatetime", "deleted", "deletedtime", "sp_remark"
        })


    '-----------------------------------------------------------------------
#Region "3.各catch到각field에대한Property"

    ''' <summary>
    ''' Every decimal and sum property returns an empty string, consistent with the empty cl_Dot and
    ''' cl_Sum constants.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return "" '2位小数点型
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return "" '2位小数点型(名称)
        End Get
    End Property

    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return "" '4位小数点型
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return "" '4位小数点型(名称)
        End Get
    End Property

    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return "" '10位小数点型
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return "" '10位小数点型(名称)
        End Get
    End Property

    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return "" '合计型
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return "" '合计型(名称)
        End Get
    End Property

    ''' <summary>
    ''' Same list as cl_Field, in database casing, unlike the lowercase mCols.
    ''' </summary>
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "SP_ID,SPM_ID,Product_ID,PS_ID,InvBy20,OnWayBy20,FutureInBy20,FutureOutBy20,InvEnd,PlanQty,InsertTime,LastUpdateTime,Deleted,DeletedTime,SP_Remark"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "SP_ID,SPM_ID,Product_ID,PS_ID,InvBy20,OnWayBy20,FutureInBy20,FutureOutBy20,InvEnd,PlanQty,InsertTime,LastUpdateTime,Deleted,DeletedTime,SP_Remark"
        End Get
    End Property

#End Region

    '-----------------------------------------------------------------------

    '5.连接字符串,DataBase,Table Property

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
    ''' The empty check also catches mTable being Nothing, because VB compares Nothing equal to "";
    ''' that is its state while the base constructor runs, before field initializers execute. A
    ''' caller passing "" as UserDefineTableName also ends up with the default name.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Sale_Need_Plan"
            End If
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' Declared without a return type, so it returns Object; the enum converts to its integer
    ''' position in Cols, and a value outside 0 to 14 makes the list indexer throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Sale_Need_Plan)
        Return Cols(index)
    End Function

    '8.field들에대한Property
    Public Property f_SP_ID() As Long
        Get
            ' Pattern shared by every f_ property: the getter converts whatever the base GetValue
            ' returns to the property type, and the setter stores through the base SetValue and
            ' then passes the column constant to NewDirtyCol.
            Return MyBase.GetValue(c_SP_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SP_ID, Value)
            ' Called unconditionally, so assigning a value equal to the current one still records
            ' the column.
            NewDirtyCol(c_SP_ID)
        End Set
    End Property
    Public Property f_SPM_ID() As Long
        Get
            Return MyBase.GetValue(c_SPM_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SPM_ID, Value)
            NewDirtyCol(c_SPM_ID)
        End Set
    End Property
    ''' <summary>
    ''' Product_ID and PS_ID are Integer while the other ID columns are Long; the obj properties
    ''' pass these typed values to the related classes' constructors.
    ''' </summary>
    Public Property f_Product_ID() As Integer
        Get
            Return MyBase.GetValue(c_Product_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Product_ID, Value)
            NewDirtyCol(c_Product_ID)
        End Set
    End Property
    Public Property f_PS_ID() As Integer
        Get
            Return MyBase.GetValue(c_PS_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_PS_ID, Value)
            NewDirtyCol(c_PS_ID)
        End Set
    End Property
    Public Property f_InvBy20() As Long
        Get
            Return MyBase.GetValue(c_InvBy20)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_InvBy20, Value)
            NewDirtyCol(c_InvBy20)
        End Set
    End Property
    Public Property f_OnWayBy20() As Long
        Get
            Return MyBase.GetValue(c_OnWayBy20)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_OnWayBy20, Value)
            NewDirtyCol(c_OnWayBy20)
        End Set
    End Property
    Public Property f_FutureInBy20() As Long
        Get
            Return MyBase.GetValue(c_FutureInBy20)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_FutureInBy20, Value)
            NewDirtyCol(c_FutureInBy20)
        End Set
    End Property
    Public Property f_FutureOutBy20() As Long
        Get
            Return MyBase.GetValue(c_FutureOutBy20)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_FutureOutBy20, Value)
            NewDirtyCol(c_FutureOutBy20)
        End Set
    End Property
    Public Property f_InvEnd() As Long
        Get
            Return MyBase.GetValue(c_InvEnd)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_InvEnd, Value)
            NewDirtyCol(c_InvEnd)
        End Set
    End Property
    Public Property f_PlanQty() As Long
        Get
            Return MyBase.GetValue(c_PlanQty)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_PlanQty, Value)
            NewDirtyCol(c_PlanQty)
        End Set
    End Property
    ''' <summary>
    ''' For InsertTime, LastUpdateTime and DeletedTime, Fill_All treats #1/1/1900# as "leave
    ''' unchanged".
    ''' </summary>
    Public Property f_InsertTime() As Date
        Get
            Return MyBase.GetValue(c_InsertTime)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_InsertTime, Value)
            NewDirtyCol(c_InsertTime)
        End Set
    End Property
    Public Property f_LastUpdateTime() As Date
        Get
            Return MyBase.GetValue(c_LastUpdateTime)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_LastUpdateTime, Value)
            NewDirtyCol(c_LastUpdateTime)
        End Set
    End Property
    Public Property f_Deleted() As Boolean
        Get
            Return MyBase.GetValue(c_Deleted)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Deleted, Value)
            NewDirtyCol(c_Deleted)
        End Set
    End Property
    Public Property f_DeletedTime() As Date
        Get
            Return MyBase.GetValue(c_DeletedTime)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_DeletedTime, Value)
            NewDirtyCol(c_DeletedTime)
        End Set
    End Property
    Public Property f_SP_Remark() As String
        Get
            Return MyBase.GetValue(c_SP_Remark)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_SP_Remark, Value)
            NewDirtyCol(c_SP_Remark)
        End Set
    End Property

#Region "9.构造函数"

    '==============================================================================================================
    '01.클래스初始化(Table默认构造函数)
    '==============================================================================================================
    Public Sub New()
        ' Leaves mTable at its initializer value "Sale_Need_Plan".
        MyBase.New()
    End Sub

    Public Sub New(UserDefineTableName As String)
        MyBase.New()
        ' Runs after MyBase.New(), so while the base constructor runs, Table still yields the
        ' default name rather than UserDefineTableName.
        mTable = UserDefineTableName
    End Sub

    '==============================================================================================================
    '02.ID有时，其他栏目设定默认值，用此构造函数
    '==============================================================================================================
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    Public Sub New(mop As Op, Dr As DataRow)
        MyBase.New(mop, Dr)
    End Sub

    '==============================================================================================================
    '03.ID有时，用此构造函数，自动赋值到field
    '==============================================================================================================
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub

    Public Sub New(UserDefineTableName As String, ID As Long)
        ' The custom name is also passed to the base constructor, because any work that
        ' constructor does happens before mTable is set on the next line.
        MyBase.New(UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub
    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub

    '==============================================================================================================
    '04.事务中有ID用此构造函数，自动赋值到field
    '==============================================================================================================
    Public Sub New(T As SqlClient.SqlTransaction, ID As Long)
        ' Passes the transaction and ID to the base constructor; no Op is assigned here.
        MyBase.New(T, ID)
    End Sub

    '==============================================================================================================
    '05.Table有Field个数超过30个时，分两个constructor，自动赋值到field object
    '==============================================================================================================
    Public Sub New(mop As Op)
        ' Unlike New(mop, ID), the Op is assigned after the parameterless base constructor rather
        ' than passed into it.
        MyBase.New()
        MyBase.Op = mop
    End Sub

    Public Sub New(mop As Op, UserDefineTableName As String)
        MyBase.New()
        MyBase.Op = mop
        mTable = UserDefineTableName
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub

    Public Sub New(mop As Op, UserDefineTableName As String, ID As Long)
        MyBase.New(mop, UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub

    '==============================================================================================================
    '06.按照特定的field，加载数据(一件)
    '==============================================================================================================
    Public Sub New(WhereField As String, WhereFieldValue() As Object)
        MyBase.New(WhereField, WhereFieldValue)
    End Sub
    Public Sub New(mop As Op, WhereField As String, WhereFieldValue() As Object)
        MyBase.New(mop, WhereField, WhereFieldValue)
    End Sub

#End Region

    '----------------------------------------------------------------
#Region "10.有关联的表,定义此表专用的的实体变量和Property"

    Public Property objSPM_ID() As t_Sale_Need_Plan_Month
        Get
            ' Loads only when nothing is cached and the key is positive; with a zero or negative
            ' key the property returns Nothing or whatever was cached earlier, including an object
            ' set through the setter.
            If _objSPM_ID Is Nothing AndAlso f_SPM_ID > 0 Then
                ' A failed load is ignored and the property returns Nothing; a failed reload below
                ' drops the object cached for the old key.
                Try
                    _objSPM_ID = New t_Sale_Need_Plan_Month(MyBase.Op, f_SPM_ID)
                Catch ex As Exception
                End Try
            End If
            ' Reloads when the key column changed after caching; e.g. a cached IDValue of 5 with
            ' f_SPM_ID now 7 loads row 7 through the same Op.
            If Not _objSPM_ID Is Nothing AndAlso f_SPM_ID > 0 AndAlso _
                    _objSPM_ID.IDValue <> f_SPM_ID Then
                Try
                    _objSPM_ID = New t_Sale_Need_Plan_Month(MyBase.Op, f_SPM_ID)
                Catch ex As Exception
                    _objSPM_ID = Nothing
                End Try
            End If
            Return _objSPM_ID
        End Get
        Set(value As t_Sale_Need_Plan_Month)
            ' Replaces the cache without touching f_SPM_ID; if the new object's IDValue differs
            ' from a positive f_SPM_ID, the next read discards it and reloads.
            _objSPM_ID = value
        End Set
    End Property

    Public Property objProduct_ID() As t_Product
        Get
            ' Same two-step lazy load as objSPM_ID, keyed on f_Product_ID.
            If _objProduct_ID Is Nothing AndAlso f_Product_ID > 0 Then
                Try
                    _objProduct_ID = New t_Product(MyBase.Op, f_Product_ID)
                Catch ex As Exception
                End Try
            End If
            If Not _objProduct_ID Is Nothing AndAlso f_Product_ID > 0 AndAlso _
                    _objProduct_ID.IDValue <> f_Product_ID Then
                Try
                    _objProduct_ID = New t_Product(MyBase.Op, f_Product_ID)
                Catch ex As Exception
                    _objProduct_ID = Nothing
                End Try
            End If
            Return _objProduct_ID
        End Get
        Set(value As t_Product)
            _objProduct_ID = value
        End Set
    End Property

    Public Property objPS_ID() As t_Ps_Version
        Get
            ' Same two-step lazy load as objSPM_ID, keyed on f_PS_ID.
            If _objPS_ID Is Nothing AndAlso f_PS_ID > 0 Then
                Try
                    _objPS_ID = New t_Ps_Version(MyBase.Op, f_PS_ID)
                Catch ex As Exception
                End Try
            End If
            If Not _objPS_ID Is Nothing AndAlso f_PS_ID > 0 AndAlso _
                    _objPS_ID.IDValue <> f_PS_ID Then
                Try
                    _objPS_ID = New t_Ps_Version(MyBase.Op, f_PS_ID)
                Catch ex As Exception
                    _objPS_ID = Nothing
                End Try
            End If
            Return _objPS_ID
        End Get
        Set(value As t_Ps_Version)
            _objPS_ID = value
        End Set
    End Property

#End Region

    '----------------------------------------------------------------
#Region "아래나오는Update命令사용각field의값을지정한다."

    Public Overloads Sub SetValue(F() As en_Sale_Need_Plan, FV() As Object)
        ' A length mismatch is rejected before any value is written.
        If F.GetLength(0) <> FV.GetLength(0) Then
            Throw New Exception("赋值列个数与值个数不等。")
        End If

        ' An exception on any pair ends the loop silently, leaving earlier pairs written and later
        ' ones skipped. Values go straight to the base SetValue, so unlike the f_ setters this
        ' path does not call NewDirtyCol.
        Try
            For i = 0 To F.GetLength(0) - 1
                Call MyBase.SetValue(GetColName(F(i)), FV(i))
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

    '-------------------------------------------------------------------------------
#Region "加载该条Record"

    Public Overloads Sub Update(F() As en_Sale_Need_Plan)
        ' FS turns the enum array into a comma-separated column list for the base Update; the
        ' transaction and Op overloads differ only in what they pass along.
        MyBase.Update(FS(F))
    End Sub
    Public Overloads Sub Update(T As SqlClient.SqlTransaction, F() As en_Sale_Need_Plan)
        MyBase.Update(T, FS(F))
    End Sub
    Public Overloads Sub Update(mop As Op, F() As en_Sale_Need_Plan)
        MyBase.Update(mop, FS(F))
    End Sub

    Public Overloads Sub Update(F As en_Sale_Need_Plan)
        ' The single-field overloads hand the name from GetColName directly to the string-based
        ' Update instead of going through FS.
        Me.Update(GetColName(F))
    End Sub
    Public Overloads Sub Update(T As SqlClient.SqlTransaction, F As en_Sale_Need_Plan)
        Me.Update(T, GetColName(F))
    End Sub
    Public Overloads Sub Update(mop As Op, F As en_Sale_Need_Plan)
        Me.Update(mop, GetColName(F))
    End Sub

    ''' <summary>
    ''' Joins the mapped names with commas in array order; e.g. {e_InvEnd, e_PlanQty} gives
    ''' "invend,planqty", an empty array gives "", and duplicates are kept.
    ''' </summary>
    Public Function FS(F() As en_Sale_Need_Plan) As String
        Dim FStr As String
        Select Case F.Length
            Case 0
                FStr = ""
            Case 1
                FStr = GetColName(F(0))
            Case Else
                FStr = GetColName(F(0))
                For i = 1 To F.Length - 1
                    FStr = FStr & "," & GetColName(F(i))
                Next
        End Select

        Return FStr
    End Function

    '==============================================================================================================
    '13.用Field对象加载数据(一件)
    '==============================================================================================================
    Public Sub Fill_All( _
                     Optional p_SPM_ID As Long = 0, _
                     Optional p_Product_ID As Integer = 0, _
                     Optional p_PS_ID As Integer = 0, _
                     Optional p_InvBy20 As Long = 0, _
                     Optional p_OnWayBy20 As Long = 0, _
                     Optional p_FutureInBy20 As Long = 0, _
                     Optional p_FutureOutBy20 As Long = 0, _
                     Optional p_InvEnd As Long = 0, _
                     Optional p_PlanQty As Long = 0, _
                     Optional p_InsertTime As Date = #1/1/1900#, _
                     Optional p_LastUpdateTime As Date = #1/1/1900#, _
                     Optional p_Deleted As Boolean = False, _
                     Optional p_DeletedTime As Date = #1/1/1900#, _
                     Optional p_SP_Remark As String = "")
        ' SP_ID is not set here, so the current row key is kept. The numeric, Boolean and remark
        ' fields are always overwritten, so an omitted argument resets its field to 0, False or
        ' "".
        f_SPM_ID = p_SPM_ID
        f_Product_ID = p_Product_ID
        f_PS_ID = p_PS_ID
        f_InvBy20 = p_InvBy20
        f_OnWayBy20 = p_OnWayBy20
        f_FutureInBy20 = p_FutureInBy20
        f_FutureOutBy20 = p_FutureOutBy20
        f_InvEnd = p_InvEnd
        f_PlanQty = p_PlanQty
        ' #1/1/1900# marks "not supplied": these three dates are assigned only when another date
        ' is passed, keeping any value already held, such as one set by Other_Ini. That exact date
        ' cannot be written through Fill_All.
        If p_InsertTime <> #1/1/1900# Then f_InsertTime = p_InsertTime
        If p_LastUpdateTime <> #1/1/1900# Then f_LastUpdateTime = p_LastUpdateTime
        f_Deleted = p_Deleted
        If p_DeletedTime <> #1/1/1900# Then f_DeletedTime = p_DeletedTime
        f_SP_Remark = p_SP_Remark
    End Sub

#End Region

    '----------------------------------------------------------------
#Region "列表加载"

    Public Overloads Function ListMe(WhereField As String, WhereFieldValue As Object) As List(Of t_Sale_Need_Plan)
        Dim L As New List(Of t_Sale_Need_Plan)
        ' SmartQuery selects all columns filtered by WhereField. Each row becomes an instance
        ' built through New(DataRow), which receives neither this object's Op nor a custom table
        ' name.
        Dim DT As DataTable = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To DT.Rows.Count - 1
            Dim t As New t_Sale_Need_Plan(DT.Rows(i))
            L.Add(t)
        Next
        Return L
    End Function
    ''' <summary>
    ''' Array form of WhereFieldValue; otherwise the same as the overload above.
    ''' </summary>
    Public Overloads Function ListMe(WhereField As String, WhereFieldValue() As Object) As List(Of t_Sale_Need_Plan)
        Dim L As New List(Of t_Sale_Need_Plan)
        Dim DT As DataTable = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To DT.Rows.Count - 1
            Dim t As New t_Sale_Need_Plan(DT.Rows(i))
            L.Add(t)
        Next
        Return L
    End Function
    Public Overloads Function ListMe(IDList As List(Of Long)) As List(Of t_Sale_Need_Plan)
        Dim L As New List(Of t_Sale_Need_Plan)
        ' Rows are selected by ID; the list follows the DataTable's row order, and IDs with no
        ' matching row simply produce no entry.
        Dim DT As DataTable = SmartQuery("*", IDList)
        For i = 0 To DT.Rows.Count - 1
            Dim t As New t_Sale_Need_Plan(DT.Rows(i))
            L.Add(t)
        Next
        Return L
    End Function

    Public Overloads Function DictionaryMe(WhereField As String, WhereFieldValue As Object) As Dictionary(Of Long, t_Sale_Need_Plan)
        Dim D As New Dictionary(Of Long, t_Sale_Need_Plan)
        Dim DT As DataTable = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To DT.Rows.Count - 1
            Dim t As New t_Sale_Need_Plan(DT.Rows(i))
            ' Keyed by IDValue; if two rows share an ID, Dictionary.Add throws ArgumentException
            ' and no dictionary is returned.
            D.Add(t.IDValue, t)
        Next
        Return D
    End Function
    Public Overloads Function DictionaryMe(WhereField As String, WhereFieldValue() As Object) As Dictionary(Of Long, t_Sale_Need_Plan)
        Dim D As New Dictionary(Of Long, t_Sale_Need_Plan)
        Dim DT As DataTable = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To DT.Rows.Count - 1
            Dim t As New t_Sale_Need_Plan(DT.Rows(i))
            D.Add(t.IDValue, t)
        Next
        Return D
    End Function
    Public Overloads Function DictionaryMe(IDList As List(Of Long)) As Dictionary(Of Long, t_Sale_Need_Plan)
        Dim D As New Dictionary(Of Long, t_Sale_Need_Plan)
        Dim DT As DataTable = SmartQuery("*", IDList)
        For i = 0 To DT.Rows.Count - 1
            Dim t As New t_Sale_Need_Plan(DT.Rows(i))
            D.Add(t.IDValue, t)
        Next
        Return D
    End Function

#End Region

    '----------------------------------------------------------------
#Region "Object <--> Control"

    ''' <summary>
    ''' Must be called before registering a field again, since both Add methods throw on a repeated
    ''' field.
    ''' </summary>
    Public Sub ClearControlPair()
        Dic_Field_Control.Clear()
        Dic_Field_RadioButton.Clear()
    End Sub
    Public Sub Add_ControlPair(Field As en_Sale_Need_Plan, Ctrl As Control)
        ' One control per field; a field registered in both dictionaries is handled by both loops
        ' of each fill method.
        Dic_Field_Control.Add(Field, Ctrl)
    End Sub

    Public Sub Add_RadioButtonPair(Field As en_Sale_Need_Plan, _
                                   RadioTrue As RadioButton, RadioFalse As RadioButton)
        Dim rg As New Tuple(Of RadioButton, RadioButton)(RadioTrue, RadioFalse)
        Dic_Field_RadioButton.Add(Field, rg)
    End Sub

    Public Sub Fill_Control_By_Object()
        ' Copies each registered field into its control according to the control type. Each
        ' assignment has its own Try, so a failed conversion leaves only that control unchanged.
        ' Controls of other types are skipped.
        For Each Field In Dic_Field_Control.Keys
            Dim Ctrl As Control = Dic_Field_Control(Field)
            If TypeOf (Ctrl) Is Label Then
                Try
                    DirectCast(Ctrl, Label).Text = GetValue(GetColName(Field))
                Catch ex As Exception
                End Try
            End If

            If TypeOf (Ctrl) Is TextBox Then
                Try
                    DirectCast(Ctrl, TextBox).Text = GetValue(GetColName(Field))
                Catch ex As Exception
                End Try
            End If

            If TypeOf (Ctrl) Is ComboBox Then
                Try
                    ' A ComboBox without a DataSource shows the value as text; a bound one selects
                    ' the item whose value equals it.
                    If DirectCast(Ctrl, ComboBox).DataSource Is Nothing Then
                        DirectCast(Ctrl, ComboBox).Text = GetValue(GetColName(Field))
                    Else
                        DirectCast(Ctrl, ComboBox).SelectedValue = GetValue(GetColName(Field))
                    End If
                Catch ex As Exception
                End Try
            End If

            If TypeOf (Ctrl) Is DateTimePicker Then
                Try
                    ' Date.MinValue is treated as empty and leaves the picker's current Value in
                    ' place.
                    If Not GetValue(GetColName(Field)) = Date.MinValue Then
                        DirectCast(Ctrl, DateTimePicker).Value = GetValue(GetColName(Field))
                    End If
                Catch ex As Exception
                End Try
            End If

            If TypeOf (Ctrl) Is CheckBox Then
                Try
                    DirectCast(Ctrl, CheckBox).Checked = GetValue(GetColName(Field))
                Catch ex As Exception
                End Try
            End If
        Next

        For Each Field In Dic_Field_RadioButton.Keys
            Dim rp As Tuple(Of RadioButton, RadioButton) = Dic_Field_RadioButton(Field)
            ' There is no Try here, so an exception from GetValue or the comparison reaches the
            ' caller; any value other than True checks Item2.
            If GetValue(GetColName(Field)) = True Then
                rp.Item1.Checked = True
                rp.Item2.Checked = False
            Else
                rp.Item1.Checked = False
                rp.Item2.Checked = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reverse of Fill_Control_By_Object: reads each registered control and writes it through
    ''' SetPropertyValue, swallowing failures one control at a time.
    ''' </summary>
    Public Sub Fill_Object_By_Control()
        For Each Field In Dic_Field_Control.Keys
            Dim Ctrl As Control = Dic_Field_Control(Field)
            If TypeOf (Ctrl) Is Label Then
                Try
                    SetPropertyValue(GetColName(Field), DirectCast(Ctrl, Label).Text)
                Catch ex As Exception
                End Try
            End If


            If TypeOf (Ctrl) Is TextBox Then
                Try
                    SetPropertyValue(GetColName(Field), DirectCast(Ctrl, TextBox).Text)
                Catch ex As Exception
                End Try
            End If

            If TypeOf (Ctrl) Is ComboBox Then
                Try
                    If DirectCast(Ctrl, ComboBox).DataSource Is Nothing Then
                        SetPropertyValue(GetColName(Field), DirectCast(Ctrl, ComboBox).Text)
                    Else
                        SetPropertyValue(GetColName(Field), DirectCast(Ctrl, ComboBox).SelectedValue)
                    End If
                Catch ex As Exception
                End Try
            End If

            If TypeOf (Ctrl) Is DateTimePicker Then
                Try
                    ' The picker's Value is written even when it was left untouched because the
                    ' stored date was Date.MinValue, so a round trip replaces MinValue with the
                    ' picker's date.
                    SetPropertyValue(GetColName(Field), DirectCast(Ctrl, DateTimePicker).Value)
                Catch ex As Exception
                End Try
            End If

            If TypeOf (Ctrl) Is CheckBox Then
                Try
                    SetPropertyValue(GetColName(Field), DirectCast(Ctrl, CheckBox).Checked)
                Catch ex As Exception
                End Try
            End If
        Next

        For Each Field In Dic_Field_RadioButton.Keys
            Dim rp As Tuple(Of RadioButton, RadioButton) = Dic_Field_RadioButton(Field)
            Try
                ' Only Item1 is read: if it is checked, True is written, and otherwise False,
                ' including when neither button is checked.
                SetPropertyValue(GetColName(Field), rp.Item1.Checked)
            Catch ex As Exception
            End Try
        Next
    End Sub

#End Region

    '-----------------------------------------------------------------------------------
#Region "01.默认值"
    Public Overrides Sub Other_Ini()
        ' The base defaults are applied first and then overridden: Deleted becomes False, and
        ' InsertTime and LastUpdateTime are set by two separate calls. DeletedTime keeps whatever
        ' the base leaves in it.
        MyBase.Other_Ini()
        With Me '设定具体的初期值
            .f_Deleted = False
            .f_InsertTime = DC.Get_Db_Now_ByLocal()
            .f_LastUpdateTime = DC.Get_Db_Now_ByLocal()
        End With
    End Sub

#End Region

#Region "52.此类(数组)各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Member values are positions in mCols: e_SP_ID is 0 and each later member adds one, up to
    ''' e_SP_Remark = 14. Inserting or reordering members without matching mCols makes GetColName
    ''' return the wrong column.
    ''' </summary>
    Public Enum en_Sale_Need_Plan
        '0.ID
        e_SP_ID = 0

        '1.普通field
        e_SPM_ID
        e_Product_ID
        e_PS_ID
        e_InvBy20
        e_OnWayBy20
        e_FutureInBy20
        e_FutureOutBy20
        e_InvEnd
        e_PlanQty

        '2.field 共通
        e_InsertTime
        e_LastUpdateTime
        e_Deleted
        e_DeletedTime
        e_SP_Remark
    End Enum

#End Region
End Class
