Imports DataControl

''' <summary>
''' Table: WMR (t_WMR). A unit's warehouse financial monthly report (仓库财务月报) of one month; its
''' lines are WMR_Item rows.
''' </summary>
Public Class t_WMR
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_WMR
        e_WR_ID
        e_Bu_ID
        e_Year
        e_Month
        e_Title
        e_Deleted
    End Enum

    ''' <summary>
    ''' The c_ constants hold the mixed-case names used by the f_ properties, while mCols holds the
    ''' same names in lower case. cl_Field, cl_Field_C, s_F and s_F_C repeat the c_ names in enum
    ''' order, so a column added here must be added in every one of these places.
    ''' </summary>
    Public Const c_WR_ID As String = "WR_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Year As String = "Year"
    Public Const c_Month As String = "Month"
    Public Const c_Title As String = "Title"
    Public Const c_Deleted As String = "Deleted"

    Public Const cl_Field As String = "WR_ID,Bu_ID,Year,Month,Title,Deleted"
    Public Const cl_Field_C As String = "WR_ID,Bu_ID,Year,Month,Title,Deleted"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "WMR"

    ''' <summary>
    ''' mIDCol and mCols are Shared, so every t_WMR instance gets the same string from IDCol and the
    ''' same List object from Cols. A change made to the list through Cols is therefore seen by all
    ''' instances.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_WR_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "wr_id", "bu_id", "year", "month", "title", "deleted"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' The two-, four- and ten-decimal lists and both sum lists are empty for this header table, so
    ''' a caller that formats or totals by them finds no column. Only s_F and s_F_C name columns.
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
            Return "WR_ID,Bu_ID,Year,Month,Title,Deleted"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "WR_ID,Bu_ID,Year,Month,Title,Deleted"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to WMR.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "WMR"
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
    ''' The enum value is used directly as the list index. GetColName(en_WMR.e_Bu_ID) reads Cols(1)
    ''' and returns the lower-case "bu_id", not the c_Bu_ID spelling "Bu_ID".
    ''' </summary>
    Public Function GetColName(index As en_WMR) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Every f_ property reads through GetValue with its c_ name, and its setter calls SetValue and
    ''' then NewDirtyCol with that same name. The declared types (Long for WR_ID, Integer for Bu_ID,
    ''' Year and Month) set what callers get back.
    ''' </summary>
    Public Property f_WR_ID() As Long
        Get
            Return GetValue(c_WR_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_WR_ID, Value)
            NewDirtyCol(c_WR_ID)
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
    Public Property f_Year() As Integer
        Get
            Return GetValue(c_Year)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Year, Value)
            NewDirtyCol(c_Year)
        End Set
    End Property
    Public Property f_Month() As Integer
        Get
            Return GetValue(c_Month)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Month, Value)
            NewDirtyCol(c_Month)
        End Set
    End Property
    Public Property f_Title() As String
        Get
            Return GetValue(c_Title)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Title, Value)
            NewDirtyCol(c_Title)
        End Set
    End Property
    Public Property f_Deleted() As Boolean
        Get
            Return GetValue(c_Deleted)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Deleted, Value)
            NewDirtyCol(c_Deleted)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' Each constructor except the last only forwards its arguments to the BaseTable constructor
    ''' with the same parameter list.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub
    Public Sub New(ByVal T As SqlClient.SqlTransaction, ByVal ID As Long)
        MyBase.New(T, ID)
    End Sub
    ''' <summary>
    ''' A new record whose SQL runs through mop; no row is loaded.
    ''' </summary>
    Public Sub New(ByVal mop As Op)
        MyBase.New()
        MyBase.Op = mop
    End Sub
#End Region

    ''' <summary>
    ''' The lines of financial monthly report WR_ID for editing, one per item in item-code order:
    ''' RowID (WRI_ID), WR_ID, ID and Item_ID (the item), IV_ID, 物料编码, 名称, 图号, 规格, the
    ''' figures of WMR_Item, and State ("" for a stored line). Fields is filled with the field each
    ''' column stands for, in column order, so that an edit of column n is logged under Fields(n).
    ''' </summary>
    Public Shared Function WMR_Edit(ByVal WR_ID As Long, ByVal Fields As List(Of String)) As DataTable
        ' Figure_Cols yields the 35 names from Inv_lm through Remark, spelled as in cl_Field. This
        ' one list feeds both the SELECT and Fields, which keeps the two aligned.
        Dim Figures As List(Of String) = t_WMR_Item.Figure_Cols()
        ' The nine fixed columns come first. Item_ID is selected twice, once as ID and once under
        ' its own name, so Fields later holds "Item_ID" at positions 2 and 3.
        Dim Sel As New List(Of String)(New String() {"I.WRI_ID As RowID", "I.WR_ID", "I.Item_ID As ID", "I.Item_ID", "I.IV_ID",
                                                     "Item.Item As 物料编码", "Item.Item_Name As 名称", "Item.Item_DrawNo As 图号", "Item.Item_Spec2 As 规格"})
        For Each F As String In Figures
            Sel.Add("I." & F)
        Next
        ' The literal adds a State column of empty strings as the 45th and last column (9 fixed,
        ' 35 figures, 1 State), matching the last name added to Fields.
        Sel.Add("'' As State")
        ' WR_ID goes in as parameter @p0, not as text. The Left Join keeps a line whose Item_ID
        ' has no Item row, with its item columns null. Ordering by Item.Item and then WRI_ID puts
        ' lines with the same item code in WRI_ID order.
        Dim dt As DataTable = PTable("Select " & String.Join(",", Sel) & " From WMR_Item As I Left Join Item On Item.Item_ID=I.Item_ID " &
                                     "Where I.WR_ID=@p0 Order By Item.Item, I.WRI_ID", WR_ID)
        ' When Fields is Nothing the table is still returned and no names are produced. Otherwise
        ' its old content is cleared, so it ends with exactly one name per result column: column 0
        ' maps to WRI_ID, column 9 to Inv_lm and column 44 to State.
        If Fields IsNot Nothing Then
            Fields.Clear()
            ' These are the stored names behind the nine aliases above, in the same order; for
            ' example, RowID maps back to WRI_ID and 物料编码 to Item.
            Fields.AddRange(New String() {"WRI_ID", "WR_ID", "Item_ID", "Item_ID", "IV_ID", "Item", "Item_Name", "Item_DrawNo", "Item_Spec2"})
            Fields.AddRange(Figures)
            Fields.Add("State")
        End If
        Return dt
    End Function
End Class
