''' <summary>Table: DS_Item_Income_Send (t_DS_Item_Income_Send)
''' A run of boxes taken from the receiving point to the warehouse by one person: the boxes are the
''' DS_Item_Income_Item rows whose DIIS is this run. OP_Done marks a run whose boxes are all put in
''' stock; its ledger entries carry DIIS_ID.
''' </summary>
Public Partial Class t_DS_Item_Income_Send
    Inherits BaseTable

    ''' <summary>
    ''' Column names passed to GetValue, SetValue and NewDirtyCol by the f_ properties below; each
    ''' must name a column of the table, matching its entry in mCols apart from case.
    ''' </summary>
    Public Const c_DIIS_ID As String = "DIIS_ID"
    Public Const c_Sender As String = "Sender"
    Public Const c_Sender_Name As String = "Sender_Name"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Send_Time As String = "Send_Time"
    Public Const c_Done_Time As String = "Done_Time"
    Public Const c_OP_Done As String = "OP_Done"

    ''' <summary>
    ''' The field list that s_F returns; cl_Field_C holds the same seven names and is what s_F_C
    ''' returns.
    ''' </summary>
    Public Const cl_Field As String = "DIIS_ID,Sender,Sender_Name,Company_ID,Send_Time,Done_Time,OP_Done"
    Public Const cl_Field_C As String = "DIIS_ID,Sender,Sender_Name,Company_ID,Send_Time,Done_Time,OP_Done"
    ''' <summary>
    ''' The table has no summed or fixed-decimal columns, so the sum and decimal lists are empty and
    ''' the s_FSum and s_FDot overrides return these empty strings.
    ''' </summary>
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    ''' <summary>
    ''' Per-instance connection string and database, read and written only through the Default_
    ''' properties; nothing in this class assigns them, so they start as Nothing.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "DS_Item_Income_Send"

    ''' <summary>
    ''' DIIS_ID is the key column the IDCol override reports to the base class.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_DIIS_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_DS_Item_Income_Send; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"diis_id", "sender", "sender_name", "company_id", "send_time", "done_time", "op_done"})

#Region "固定代码"
    ''' <summary>
    ''' Each of these overrides returns one of the constants above, so changing a list means
    ''' changing its constant.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return cl_Dot2
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return cl_Dot2_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return cl_Dot4
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return cl_Dot4_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return cl_Dot10
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return cl_Dot10_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return cl_Sum
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return cl_Sum_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field_C
        End Get
    End Property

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to DS_Item_Income_Send.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "DS_Item_Income_Send"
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
    ''' The enum value is used as a list index: e_Send_Time is 4, so Cols(4) gives "send_time", in
    ''' the lower case kept in mCols.
    ''' </summary>
    Public Function GetColName(index As en_DS_Item_Income_Send)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Each setter stores the value and then marks the column dirty, so a dirty-column update
    ''' writes it; the key is a Long while the other ID columns are Integers.
    ''' </summary>
    Public Property f_DIIS_ID() As Long
        Get
            Return MyBase.GetValue(c_DIIS_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_DIIS_ID, Value)
            NewDirtyCol(c_DIIS_ID)
        End Set
    End Property
    Public Property f_Sender() As Integer
        Get
            Return MyBase.GetValue(c_Sender)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Sender, Value)
            NewDirtyCol(c_Sender)
        End Set
    End Property
    Public Property f_Sender_Name() As String
        Get
            Return MyBase.GetValue(c_Sender_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Sender_Name, Value)
            NewDirtyCol(c_Sender_Name)
        End Set
    End Property
    Public Property f_Company_ID() As Integer
        Get
            Return MyBase.GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
        End Set
    End Property
    ''' <summary>
    ''' Get_My_Last_Unfinished_Send orders a sender's open runs by this time, newest first, with
    ''' DIIS_ID breaking ties.
    ''' </summary>
    Public Property f_Send_Time() As Date
        Get
            Return MyBase.GetValue(c_Send_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Send_Time, Value)
            NewDirtyCol(c_Send_Time)
        End Set
    End Property
    Public Property f_Done_Time() As Date
        Get
            Return MyBase.GetValue(c_Done_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Done_Time, Value)
            NewDirtyCol(c_Done_Time)
        End Set
    End Property
    ''' <summary>
    ''' False or null marks a run that is still open; Get_My_Last_Unfinished_Send looks only for
    ''' those.
    ''' </summary>
    Public Property f_OP_Done() As Boolean
        Get
            Return MyBase.GetValue(c_OP_Done)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_OP_Done, Value)
            NewDirtyCol(c_OP_Done)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' All constructors hand straight to BaseTable; the DataRow form wraps a row already read, as
    ''' Get_My_Last_Unfinished_Send does.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "Run"
    ''' <summary>Lot packages of the run (set before op_Save_New_Send).</summary>
    Public Property SMLI_List As New List(Of Long)
    ''' <summary>Middle boxes of the run.</summary>
    Public Property SMM_List As New List(Of Long)
    ''' <summary>Top boxes of the run.</summary>
    Public Property SMT_List As New List(Of Long)

    ''' <summary>Sets who takes the run (HR_ID and name), for which company, when, and its state.</summary>
    Public Sub Fill_All(Sender As Integer, Sender_Name As String, Company_ID As Integer, Send_Time As Date, Done_Time As Date, OP_Done As Boolean)
        ' Every assignment goes through its f_ setter, so all six columns become dirty even when a
        ' value is unchanged.
        f_Sender = Sender
        f_Sender_Name = Sender_Name
        f_Company_ID = Company_ID
        f_Send_Time = Send_Time
        f_Done_Time = Done_Time
        f_OP_Done = OP_Done
    End Sub

    ''' <summary>
    ''' Stores the run and ties each listed box's line (DS_Item_Income_Item.DIIS) to it, in one
    ''' transaction. Returns the committed Op, or Nothing when it failed (nothing is stored).
    ''' </summary>
    Public Function op_Save_New_Send() As Op
        ' Declared outside the Try so the Catch can pass it to Op.AfterFail; if the Op constructor
        ' itself throws, Nothing is passed.
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "op_Save_New_Send", False, False, "")
            ' The run is inserted before the Tie calls because they write this run's IDValue into
            ' the box lines.
            Insert(mop)
            Tie(mop, "SMLI_ID", SMLI_List)
            Tie(mop, "SMM_ID", SMM_List)
            Tie(mop, "SMT_ID", SMT_List)
            ' The new run's ID travels back to the caller on the returned Op.
            mop.OP_Result = IDValue
            mop.Commit()
            Return mop
        Catch ex As Exception
            Op.AfterFail(mop)
            ' The exception is not rethrown, so callers learn of failure only by the Nothing
            ' result.
            Return Nothing
        End Try
    End Function
    Private Sub Tie(mop As Op, Col As String, IDs As List(Of Long))
        ' A Nothing list ties no boxes, and IDs of zero or below are skipped: for Col SMM_ID and
        ' IDs {12, 0, 15}, the lines whose SMM_ID is 12 or 15 get DIIS set to this run's ID, all
        ' in the caller's transaction.
        If IDs Is Nothing Then Exit Sub
        For Each ID In IDs
            If ID <= 0 Then Continue For
            mop.Update("DS_Item_Income_Item", "DIIS", New Object() {IDValue}, Col, ID)
        Next
    End Sub
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_DS_Item_Income_Send
        ''' <summary>
        ''' A new column must be added at the same position here and in mCols, or GetColName returns
        ''' the wrong name for every later member.
        ''' </summary>
        e_DIIS_ID = 0
        e_Sender
        e_Sender_Name
        e_Company_ID
        e_Send_Time
        e_Done_Time
        e_OP_Done
    End Enum
#End Region
End Class
