Imports DataControl

''' <summary>
''' Table: Account_Sheet_Combine (t_Account_Sheet_Combine). A combined sheet: the sheets one combined
''' title (ATC_ID) wrote together in a book at a warehouse. Its sheets are listed in Account_Sheet_Combine_SID
''' and carry its ASC_ID.
''' </summary>
Public Class t_Account_Sheet_Combine
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Account_Sheet_Combine
        e_ASC_ID
        e_ATC_ID
        e_Ac_Book_ID
        e_Bu_ID
        e_WID
        e_Remark
    End Enum
    Public Const c_ASC_ID As String = "ASC_ID"
    Public Const c_ATC_ID As String = "ATC_ID"
    Public Const c_Ac_Book_ID As String = "Ac_Book_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_WID As String = "WID"
    Public Const c_Remark As String = "Remark"

    Public Const cl_Field As String = "ASC_ID,ATC_ID,Ac_Book_ID,Bu_ID,WID,Remark"
    Public Const cl_Field_C As String = "ASC_ID,ATC_ID,Ac_Book_ID,Bu_ID,WID,Remark"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Account_Sheet_Combine"

    Private Shared ReadOnly mIDCol As String = c_ASC_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "asc_id", "atc_id", "ac_book_id", "bu_id", "wid", "remark"
        })

#Region "3.Field lists"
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
            Return "ASC_ID,ATC_ID,Ac_Book_ID,Bu_ID,WID,Remark"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "ASC_ID,ATC_ID,Ac_Book_ID,Bu_ID,WID,Remark"
        End Get
    End Property
#End Region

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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Account_Sheet_Combine.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Account_Sheet_Combine"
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

    Public Function GetColName(index As en_Account_Sheet_Combine) As String
        Return Cols(index)
    End Function

    Public Property f_ASC_ID() As Long
        Get
            Return GetValue(c_ASC_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_ASC_ID, Value)
            NewDirtyCol(c_ASC_ID)
        End Set
    End Property
    Public Property f_ATC_ID() As Integer
        Get
            Return GetValue(c_ATC_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_ATC_ID, Value)
            NewDirtyCol(c_ATC_ID)
        End Set
    End Property
    Public Property f_Ac_Book_ID() As Integer
        Get
            Return GetValue(c_Ac_Book_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Book_ID, Value)
            NewDirtyCol(c_Ac_Book_ID)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_WID() As Integer
        Get
            Return GetValue(c_WID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_WID, Value)
            NewDirtyCol(c_WID)
        End Set
    End Property
    Public Property f_Remark() As String
        Get
            Return GetValue(c_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Remark, Value)
            NewDirtyCol(c_Remark)
        End Set
    End Property

#Region "9.Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub

#End Region

    Private mAc_Title As t_Ac_Title_Combine
    Private mAc_Sheets As New List(Of Ac_Sheet)

    ''' <summary>
    ''' A new combined sheet of that combination in book Book at warehouse W: one new sheet per
    ''' title of the combination, in its order.
    ''' </summary>
    Public Sub New(ByVal W As WareHouse, ByVal Book As Ac_Book, ByVal Tc As t_Ac_Title_Combine)
        MyBase.New()
        mAc_Title = Tc
        f_ATC_ID = Tc.f_ATC_ID
        f_Ac_Book_ID = CInt(Book.ID)
        f_Bu_ID = Book.Bu.ID
        f_WID = W.ID
        For Each TitleID As Integer In Tc.Sheet_Title_IDs
            mAc_Sheets.Add(New Ac_Sheet(W, Book, Book.Get_Ac_Title(TitleID)))
        Next
    End Sub

    ''' <summary>
    ''' The title of the combination (Ac_Title_Combine row of ATC_ID).
    ''' </summary>
    Public ReadOnly Property Ac_Title As t_Ac_Title_Combine
        Get
            If mAc_Title Is Nothing AndAlso f_ATC_ID <> 0 Then mAc_Title = New t_Ac_Title_Combine(CType(f_ATC_ID, t_Ac_Title_Combine.Title_Combine))
            Return mAc_Title
        End Get
    End Property

    ''' <summary>
    ''' The sheets of the combined sheet in their order. A stored combined sheet reads them from
    ''' Account_Sheet_Combine_SID (by Seq) out of its book's business unit's sheet table.
    ''' </summary>
    Public ReadOnly Property Ac_Sheets As List(Of Ac_Sheet)
        Get
            If mAc_Sheets.Count = 0 AndAlso IDValue > 0 Then
                Dim Book As New Ac_Book(CLng(f_Ac_Book_ID))
                Dim L As List(Of t_Account_Sheet_Combine_SID) = (New t_Account_Sheet_Combine_SID).ListMe(t_Account_Sheet_Combine_SID.c_ASC_ID, IDValue)
                L.Sort(Function(a, b) a.f_Seq.CompareTo(b.f_Seq))
                For Each S As t_Account_Sheet_Combine_SID In L
                    mAc_Sheets.Add(New Ac_Sheet(Book.Bu.Account_Sheet_Table, S.f_SID))
                Next
            End If
            Return mAc_Sheets
        End Get
    End Property

    ''' <summary>
    ''' The operation code an Op of this combined sheet is logged under.
    ''' </summary>
    Public Function Get_OP_ID(ByVal Mode As OP_Mode) As Op.op_Account_Combine_Sheet
        Select Case Mode
            Case OP_Mode.Update
                Return Op.op_Account_Combine_Sheet.Update
            Case OP_Mode.Delete
                Return Op.op_Account_Combine_Sheet.Delete
            Case Else
                Return Op.op_Account_Combine_Sheet.Insert
        End Select
    End Function

    ''' <summary>
    ''' The name an Op of this combined sheet is logged under: the combination's name and what is
    ''' done to it.
    ''' </summary>
    Public Function Get_OP_Name(ByVal Mode As OP_Mode) As String
        Dim N As String = If(Ac_Title Is Nothing, "", Ac_Title.f_ATC_Name)
        Select Case Mode
            Case OP_Mode.Update
                Return N & "-修改"
            Case OP_Mode.Delete
                Return N & "-删除"
            Case Else
                Return N & "-新增"
        End Select
    End Function

End Class
