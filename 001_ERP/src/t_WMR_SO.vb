Imports DataControl

''' <summary>
''' Table: WMR_SO (t_WMR_SO). The monthly stock report of a unit's products in an outside warehouse
''' (sale office) for one month; its lines are WMR_SO_Item rows.
''' </summary>
Public Class t_WMR_SO
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_WMR_SO
        ''' <summary>
        ''' MR_ID (0) is the key. GetColName maps each value to the same position of mCols; for
        ''' example, e_AW_ID (10) gives "aw_id".
        ''' </summary>
        e_MR_ID
        e_Title
        e_Year
        e_Month
        e_Insert_Time
        e_IP
        e_Mac
        e_EditorName
        e_Remark
        e_Ac_Type
        e_AW_ID
        e_Bu_ID
        e_Deleted
    End Enum

    ''' <summary>
    ''' Mixed-case column names used by the f_ properties. Delete_WMR also uses c_MR_ID as the key
    ''' column name in both WMR_SO and WMR_SO_Item.
    ''' </summary>
    Public Const c_MR_ID As String = "MR_ID"
    Public Const c_Title As String = "Title"
    Public Const c_Year As String = "Year"
    Public Const c_Month As String = "Month"
    Public Const c_Insert_Time As String = "Insert_Time"
    Public Const c_IP As String = "IP"
    Public Const c_Mac As String = "Mac"
    Public Const c_EditorName As String = "EditorName"
    Public Const c_Remark As String = "Remark"
    Public Const c_Ac_Type As String = "Ac_Type"
    Public Const c_AW_ID As String = "AW_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Deleted As String = "Deleted"

    ''' <summary>
    ''' The same 13 names in enum order, also returned by s_F and s_F_C.
    ''' </summary>
    Public Const cl_Field As String = "MR_ID,Title,Year,Month,Insert_Time,IP,Mac,EditorName,Remark,Ac_Type,AW_ID,Bu_ID,Deleted"
    Public Const cl_Field_C As String = "MR_ID,Title,Year,Month,Insert_Time,IP,Mac,EditorName,Remark,Ac_Type,AW_ID,Bu_ID,Deleted"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "WMR_SO"

    ''' <summary>
    ''' These are shared: every instance returns this one key name and this one List object from
    ''' IDCol and Cols.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_MR_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "mr_id", "title", "year", "month", "insert_time", "ip", "mac", "editorname", "remark", "ac_type", "aw_id", "bu_id", "deleted"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' All formatting and sum lists are empty, so none of this header's columns are formatted or
    ''' summed by them. The quantities are on the lines that Load_MR_Item reads.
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
            Return "MR_ID,Title,Year,Month,Insert_Time,IP,Mac,EditorName,Remark,Ac_Type,AW_ID,Bu_ID,Deleted"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "MR_ID,Title,Year,Month,Insert_Time,IP,Mac,EditorName,Remark,Ac_Type,AW_ID,Bu_ID,Deleted"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to WMR_SO.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "WMR_SO"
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

    Public Function GetColName(index As en_WMR_SO) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Each f_ setter calls SetValue and then NewDirtyCol with its c_ name. MR_ID is Long,
    ''' Insert_Time a Date, Deleted a Boolean, and the remaining columns are String or Integer.
    ''' </summary>
    Public Property f_MR_ID() As Long
        Get
            Return GetValue(c_MR_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_MR_ID, Value)
            NewDirtyCol(c_MR_ID)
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
    Public Property f_Insert_Time() As Date
        Get
            Return GetValue(c_Insert_Time)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Insert_Time, Value)
            NewDirtyCol(c_Insert_Time)
        End Set
    End Property
    Public Property f_IP() As String
        Get
            Return GetValue(c_IP)
        End Get
        Set(ByVal Value As String)
            SetValue(c_IP, Value)
            NewDirtyCol(c_IP)
        End Set
    End Property
    Public Property f_Mac() As String
        Get
            Return GetValue(c_Mac)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Mac, Value)
            NewDirtyCol(c_Mac)
        End Set
    End Property
    Public Property f_EditorName() As String
        Get
            Return GetValue(c_EditorName)
        End Get
        Set(ByVal Value As String)
            SetValue(c_EditorName, Value)
            NewDirtyCol(c_EditorName)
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
    Public Property f_Ac_Type() As Integer
        Get
            Return GetValue(c_Ac_Type)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Type, Value)
            NewDirtyCol(c_Ac_Type)
        End Set
    End Property
    Public Property f_AW_ID() As Integer
        Get
            Return GetValue(c_AW_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_AW_ID, Value)
            NewDirtyCol(c_AW_ID)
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
    ''' Sets every field of a new report: title, month, when, from which machine (IP, Mac) and by
    ''' whom it was made, remark, book type, outside warehouse, unit and the deleted flag.
    ''' </summary>
    Public Sub Fill_All(ByVal Title As String, ByVal Year As Integer, ByVal Month As Integer, ByVal Insert_Time As Date, ByVal IP As String,
                        ByVal Mac As String, ByVal EditorName As String, ByVal Remark As String, ByVal Ac_Type As Integer,
                        ByVal AW_ID As Integer, ByVal Bu_ID As Integer, ByVal Deleted As Integer)
        ' MR_ID is not set here. Each assignment goes through an f_ setter, so all 12 other
        ' columns are passed to NewDirtyCol, even when a value equals the one already held.
        f_Title = Title
        f_Year = Year
        f_Month = Month
        f_Insert_Time = Insert_Time
        f_IP = IP
        f_Mac = Mac
        f_EditorName = EditorName
        f_Remark = Remark
        f_Ac_Type = Ac_Type
        f_AW_ID = AW_ID
        f_Bu_ID = Bu_ID
        ' Deleted arrives as an Integer, and any nonzero value becomes True: 0 gives False, while
        ' 1 and -1 both give True.
        f_Deleted = (Deleted <> 0)
    End Sub

    ''' <summary>
    ''' Removes this report and its lines, in one transaction.
    ''' </summary>
    Public Sub Delete_WMR()
        ' A record whose IDValue is 0 or negative is left alone, and no Op is created.
        If IDValue <= 0 Then Exit Sub
        ' The Op is created before Try, so a failure in its constructor is not passed to
        ' AfterFail.
        Dim mop As New Op(0, "WMR_SO", "删除月报", OP_Mode.Delete)
        Try
            ' Lines with this MR_ID are deleted first and the header second, both through the same
            ' Op. Commit is reached only when both calls return without an exception.
            mop.Delete("WMR_SO_Item", c_MR_ID, IDValue)
            mop.Delete("WMR_SO", c_MR_ID, IDValue)
            mop.Commit()
        Catch ex As Exception
            ' On any exception the Op is handed to AfterFail, and the exception is rethrown with a
            ' bare Throw, which keeps its original stack trace for the caller.
            DataControl.Op.AfterFail(mop)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The latest (by year and month) report of the outside warehouse for that unit that is not
    ''' deleted, or Nothing.
    ''' </summary>
    Public Shared Function Get_Lastest_MR(ByVal AW_ID As Integer, ByVal Bu_ID As Integer) As t_WMR_SO
        ' Isnull(Deleted,0)=0 counts a null Deleted as not deleted. Sorting by Year, then Month,
        ' then MR_ID, all descending, picks month 1 of a later year over month 12 of the year
        ' before. Among reports of the same month, the one with the highest MR_ID wins.
        Dim R As DataRow = PRow("Select Top 1 * From WMR_SO Where AW_ID=@p0 And Bu_ID=@p1 And Isnull(Deleted,0)=0 " &
                                "Order By [Year] Desc, [Month] Desc, MR_ID Desc", AW_ID, Bu_ID)
        ' No matching row gives Nothing rather than an empty object, so callers must test the
        ' result before use.
        If R Is Nothing Then Return Nothing
        Return New t_WMR_SO(R)
    End Function

    ''' <summary>
    ''' The lines of this report with their products, in product order: 名称, 编码, 客户图号, 版本, then the
    ''' quantities under their report names (上月合格结余 ... 本月不合格结余, 本月结余 being both
    ''' closing balances together).
    ''' </summary>
    Public Function Load_MR_Item() As DataTable
        ' This object's IDValue is passed as @p0. Both joins are Left Joins, so a line whose
        ' Product or PS_Version row is missing still appears, with null name, code or version.
        ' 本月结余 adds the two closing quantities through Isnull, so Inv_Qty 10 with InvNG_Qty null
        ' gives 10, where a plain sum would give null. Lines are ordered by Product.Abb, then by
        ' PS_ID.
        Return PTable("Select I.Product_ID, I.PS_ID, Product.Product_Chinese_Name As 名称, Product.Abb As 编码, Product.Product_PartNo As 客户图号, PS_Version.PS_Version As 版本, " &
                      "I.Inv_LM As 上月合格结余, I.InvNG_LM As 上月不合格结余, I.In_Qty As 本月合格入库, I.InNG_Qty As 本月不合格入库, " &
                      "I.OtherIn_Qty As 其它入库, I.Customer_Take_Qty As 配套, I.Customer_Backup_Qty As 备品, I.AfterMarket_Qty As 售后, " &
                      "I.ECR_Back_Qty As 退工程变更, I.Zero_Back_Qty As 退零公里退货, I.Warranty_Back_Qty As 退三包索赔, I.OtherOut_Qty As 其它出库, " &
                      "I.Inv_Qty As 本月合格结余, I.InvNG_Qty As 本月不合格结余, Isnull(I.Inv_Qty,0)+Isnull(I.InvNG_Qty,0) As 本月结余 " &
                      "From WMR_SO_Item As I Left Join PS_Version On PS_Version.PS_ID=I.PS_ID " &
                      "Left Join Product On Product.Product_ID=I.Product_ID Where I.MR_ID=@p0 Order By Product.Abb, I.PS_ID", IDValue)
    End Function
End Class
