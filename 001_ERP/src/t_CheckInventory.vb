Imports DataControl

''' <summary>
''' Table: CheckInventory (t_CheckInventory). One stock count (盘存表) of a unit's books of one type
''' (Ac_Type) in a warehouse or at a production line; its lines are CheckInventoryItem rows.
''' Selected/InLine tick it for the warehouse-stock and the work-in-progress comparisons; a frozen
''' count takes no more lines.
''' </summary>
Public Class t_CheckInventory
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_CheckInventory
        e_CI_ID
        e_CI_Name
        e_Ac_Type
        e_Bu_ID
        e_Warehouse_ID
        e_WC_ID
        e_CheckDate
        e_Editor
        e_Editor_name
        e_Insert_Time
        e_Selected
        e_InLine
        e_Frozen
        e_FronzenBy
        e_FrozenTime
    End Enum

    Public Const c_CI_ID As String = "CI_ID"
    Public Const c_CI_Name As String = "CI_Name"
    Public Const c_Ac_Type As String = "Ac_Type"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Warehouse_ID As String = "Warehouse_ID"
    Public Const c_WC_ID As String = "WC_ID"
    Public Const c_CheckDate As String = "CheckDate"
    Public Const c_Editor As String = "Editor"
    Public Const c_Editor_name As String = "Editor_name"
    Public Const c_Insert_Time As String = "Insert_Time"
    Public Const c_Selected As String = "Selected"
    Public Const c_InLine As String = "InLine"
    Public Const c_Frozen As String = "Frozen"
    Public Const c_FronzenBy As String = "FronzenBy"
    Public Const c_FrozenTime As String = "FrozenTime"

    Public Const cl_Field As String = "CI_ID,CI_Name,Ac_Type,Bu_ID,Warehouse_ID,WC_ID,CheckDate,Editor,Editor_name,Insert_Time,Selected,InLine,Frozen,FronzenBy,FrozenTime"
    Public Const cl_Field_C As String = "CI_ID,CI_Name,Ac_Type,Bu_ID,Warehouse_ID,WC_ID,CheckDate,Editor,Editor_name,Insert_Time,Selected,InLine,Frozen,FronzenBy,FrozenTime"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "CheckInventory"

    Private Shared ReadOnly mIDCol As String = c_CI_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "ci_id", "ci_name", "ac_type", "bu_id", "warehouse_id", "wc_id", "checkdate", "editor", "editor_name", "insert_time", "selected", "inline", "frozen", "fronzenby", "frozentime"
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
            Return "CI_ID,CI_Name,Ac_Type,Bu_ID,Warehouse_ID,WC_ID,CheckDate,Editor,Editor_name,Insert_Time,Selected,InLine,Frozen,FronzenBy,FrozenTime"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "CI_ID,CI_Name,Ac_Type,Bu_ID,Warehouse_ID,WC_ID,CheckDate,Editor,Editor_name,Insert_Time,Selected,InLine,Frozen,FronzenBy,FrozenTime"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to CheckInventory.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "CheckInventory"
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

    Public Function GetColName(index As en_CheckInventory) As String
        Return Cols(index)
    End Function

    Public Property f_CI_ID() As Long
        Get
            Return GetValue(c_CI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CI_ID, Value)
            NewDirtyCol(c_CI_ID)
        End Set
    End Property
    Public Property f_CI_Name() As String
        Get
            Return GetValue(c_CI_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CI_Name, Value)
            NewDirtyCol(c_CI_Name)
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
    Public Property f_Bu_ID() As Integer
        Get
            Return GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_Warehouse_ID() As Integer
        Get
            Return GetValue(c_Warehouse_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Warehouse_ID, Value)
            NewDirtyCol(c_Warehouse_ID)
        End Set
    End Property
    Public Property f_WC_ID() As Integer
        Get
            Return GetValue(c_WC_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_WC_ID, Value)
            NewDirtyCol(c_WC_ID)
        End Set
    End Property
    Public Property f_CheckDate() As Date
        Get
            Return GetValue(c_CheckDate)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_CheckDate, Value)
            NewDirtyCol(c_CheckDate)
        End Set
    End Property
    Public Property f_Editor() As Integer
        Get
            Return GetValue(c_Editor)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Editor, Value)
            NewDirtyCol(c_Editor)
        End Set
    End Property
    Public Property f_Editor_name() As String
        Get
            Return GetValue(c_Editor_name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Editor_name, Value)
            NewDirtyCol(c_Editor_name)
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
    Public Property f_Selected() As Boolean
        Get
            Return GetValue(c_Selected)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Selected, Value)
            NewDirtyCol(c_Selected)
        End Set
    End Property
    Public Property f_InLine() As Boolean
        Get
            Return GetValue(c_InLine)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_InLine, Value)
            NewDirtyCol(c_InLine)
        End Set
    End Property
    Public Property f_Frozen() As Boolean
        Get
            Return GetValue(c_Frozen)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Frozen, Value)
            NewDirtyCol(c_Frozen)
        End Set
    End Property
    Public Property f_FronzenBy() As Integer
        Get
            Return GetValue(c_FronzenBy)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_FronzenBy, Value)
            NewDirtyCol(c_FronzenBy)
        End Set
    End Property
    Public Property f_FrozenTime() As Date
        Get
            Return GetValue(c_FrozenTime)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_FrozenTime, Value)
            NewDirtyCol(c_FrozenTime)
        End Set
    End Property

#Region "9.Constructors"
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
    ''' Names and versions of the counted goods: a line with a product version (PS_ID&gt;0) is shown
    ''' by its product, the others by their item. "I" is the CheckInventoryItem row.
    ''' </summary>
    Private Const Goods_Join As String =
        " Left Join Item On Item.Item_ID=I.Item_ID Left Join Item_Version On Item_Version.IV_ID=I.IV_ID " &
        " Left Join PS_Version On PS_Version.PS_ID=I.PS_ID Left Join Product On Product.Product_ID=PS_Version.Product_ID " &
        " Left Join LotStatus On LotStatus.LotStatus_ID=I.Status_ID "
    Private Const Goods_Cols As String =
        "Case When Isnull(I.PS_ID,0)>0 Then Product.Abb Else Item.Item End As 编码, " &
        "Case When Isnull(I.PS_ID,0)>0 Then Product.Product_Chinese_Name Else Item.Item_Name End As 名称, " &
        "Case When Isnull(I.PS_ID,0)>0 Then PS_Version.PS_Version Else Item_Version.Item_Version End As 版本, " &
        "Item.Item_Unit As 单位, LotStatus.LotStatus As 状态"
    Private Const Goods_Group As String =
        "Case When Isnull(I.PS_ID,0)>0 Then Product.Abb Else Item.Item End, " &
        "Case When Isnull(I.PS_ID,0)>0 Then Product.Product_Chinese_Name Else Item.Item_Name End, " &
        "Case When Isnull(I.PS_ID,0)>0 Then PS_Version.PS_Version Else Item_Version.Item_Version End, " &
        "Item.Item_Unit, LotStatus.LotStatus"

    ''' <summary>
    ''' The counts of unit B's Ac-type books taken in warehouse W, inserted within the period Opt,
    ''' newest first: CI_ID, 盘存名称, 仓库库存 (counted as warehouse stock), 在制品 (counted as
    ''' work in progress), 盘存日期, 时间 (entered), 录入人, 冻结.
    ''' </summary>
    Public Shared Function Load(ByVal B As Bu, ByVal W As WareHouse, ByVal Ac As Ac_Book_Type, ByVal Opt As DateOption) As DataTable
        Return Load_By("Warehouse_ID", W.ID, B, Ac, Opt)
    End Function

    ''' <summary>
    ''' The counts of unit B's Ac-type books taken at production line W (see the warehouse form).
    ''' </summary>
    Public Shared Function Load(ByVal B As Bu, ByVal W As Wc, ByVal Ac As Ac_Book_Type, ByVal Opt As DateOption) As DataTable
        Return Load_By("WC_ID", W.ID, B, Ac, Opt)
    End Function

    Private Shared Function Load_By(ByVal PlaceCol As String, ByVal Place As Integer, ByVal B As Bu, ByVal Ac As Ac_Book_Type, ByVal Opt As DateOption) As DataTable
        Return PTable("Select CI_ID, CI_Name As 盘存名称, Convert(bit,Isnull(Selected,0)) As 仓库库存, Convert(bit,Isnull(InLine,0)) As 在制品, " &
                      "CheckDate As 盘存日期, Insert_Time As 时间, Editor_name As 录入人, Convert(bit,Isnull(Frozen,0)) As 冻结 " &
                      "From CheckInventory Where Bu_ID=@p0 And Ac_Type=@p1 And " & PlaceCol & "=@p2 And Insert_Time>=@p3 And Insert_Time<@p4 " &
                      "Order By Insert_Time Desc, CI_ID Desc",
                      B.ID, CInt(Ac), Place, Bu.Query_Date_Start(Opt, Today), Bu.Query_Date_End(Opt, Today))
    End Function

    ''' <summary>
    ''' Every line still standing (not deleted) of the counts in CI_List, one row per line in count
    ''' and entry order, with the goods' names: CII_ID, CI_ID, 盘存表, Ist_ID, 库位, Item_ID, IV_ID,
    ''' PS_ID, Product_ID, 编码, 名称, 版本, 单位, 状态, 完整件数, 单件数量, 散件, 数量, 方式, 盘点人,
    ''' 时间, 备注. Only counts of unit B's Ac-type books are taken.
    ''' </summary>
    Public Shared Function Load_Union_Result(ByVal B As Bu, ByVal Ac As Ac_Book_Type, ByVal CI_List As List(Of Long)) As DataTable
        Return PTable("Select I.CII_ID, I.CI_ID, CI.CI_Name As 盘存表, I.Ist_ID, Item_Storage.Ist_Name As 库位, I.Item_ID, I.IV_ID, I.PS_ID, I.Product_ID, " &
                      Goods_Cols & ", I.PackageN As 完整件数, I.SinglePackageQty As 单件数量, I.DiscreteQty As 散件, I.Qty As 数量, " &
                      "Case When I.IsCounting=1 Then '计数' Else '称重' End As 方式, I.CheckerName As 盘点人, I.Insert_Time As 时间, I.Remark As 备注 " &
                      "From CheckInventoryItem As I Inner Join CheckInventory As CI On CI.CI_ID=I.CI_ID " &
                      "Left Join Item_Storage On Item_Storage.Ist_ID=I.Ist_ID " & Goods_Join &
                      "Where CI.Bu_ID=@p0 And CI.Ac_Type=@p1 And I.CI_ID In " & DC.SQL_Get_List_For_In(CI_List) & " And Isnull(I.Deleted,0)=0 " &
                      "Order By I.CI_ID, I.Insert_Time, I.CII_ID", B.ID, CInt(Ac))
    End Function

    ''' <summary>
    ''' The counts in CI_List added up per goods version and status (Item_ID, IV_ID, PS_ID,
    ''' Product_ID, 编码, 名称, 版本, 单位, 状态, 数量, 散件) and set against the stock of unit B's
    ''' active Ac-type book (ERP库存, by IV_ID and status); 差值 = 数量 - ERP库存. Goods in stock but
    ''' not counted are listed with 数量 0. In Item_ID order.
    ''' </summary>
    Public Shared Function Load_Combine_Result(ByVal B As Bu, ByVal Ac As Ac_Book_Type, ByVal CI_List As List(Of Long)) As DataTable
        Dim Counted As DataTable = Combine(B, Ac, CI_List)
        Counted.Columns.Add("ERP库存", GetType(Decimal))
        Counted.Columns.Add("差值", GetType(Decimal))
        Dim R0 As DataRow = PRow("Select Top 1 Inv_Table From Bu_Ac Where Bu_ID=@p0 And Ac_Type=@p1 And Active=1 Order By Ac_Book_ID Desc", B.ID, CInt(Ac))
        Dim Inv As DataTable = Nothing
        If R0 IsNot Nothing AndAlso Not IsDBNull(R0("Inv_Table")) Then
            Dim Tb As String = "[" & Replace(CStr(R0("Inv_Table")), "]", "]]") & "]"
            Inv = PTable("Select Inv.IV_ID, Inv.Status_ID, Sum(Inv.Inv_Qty) As Q From " & Tb & " As Inv Group By Inv.IV_ID, Inv.Status_ID Having Sum(Inv.Inv_Qty)<>0")
        End If
        Dim Seen As New HashSet(Of String)
        For Each R As DataRow In Counted.Rows
            Dim Key As String = DC.Isnull(R("IV_ID"), 0) & "|" & DC.Isnull(R("Status_ID"), 0)
            Seen.Add(Key)
            Dim Q As Decimal = 0
            If Inv IsNot Nothing Then Q = CDec(DC.Isnull(DC.Find_In_Table(Inv, "IV_ID,Status_ID", New Object() {R("IV_ID"), R("Status_ID")}, "Q"), 0))
            R("ERP库存") = Q
            R("差值") = CDec(DC.Isnull(R("数量"), 0)) - Q
        Next
        If Inv IsNot Nothing Then
            For Each I As DataRow In Inv.Rows
                If Seen.Contains(DC.Isnull(I("IV_ID"), 0) & "|" & DC.Isnull(I("Status_ID"), 0)) Then Continue For
                Dim G As DataRow = PRow("Select I.Item_ID, I.IV_ID, Isnull(P.PS_ID,0) As PS_ID, Isnull(P.Product_ID,0) As Product_ID, " &
                                        "Item.Item As 编码, Item.Item_Name As 名称, I.Item_Version As 版本, Item.Item_Unit As 单位, " &
                                        "(Select LotStatus From LotStatus Where LotStatus_ID=@p1) As 状态 " &
                                        "From Item_Version As I Left Join Item On Item.Item_ID=I.Item_ID " &
                                        "Left Join (Select Top 1 PS_ID, Product_ID, IV_ID From PS_Version Where IV_ID=@p0 Order By PS_ID Desc) As P On P.IV_ID=I.IV_ID " &
                                        "Where I.IV_ID=@p0", I("IV_ID"), I("Status_ID"))
                Dim N As DataRow = Counted.NewRow
                If G IsNot Nothing Then
                    For Each C As DataColumn In G.Table.Columns
                        If Counted.Columns.Contains(C.ColumnName) Then N(C.ColumnName) = G(C)
                    Next
                End If
                N("IV_ID") = I("IV_ID")
                N("Status_ID") = I("Status_ID")
                N("数量") = 0D
                N("散件") = 0D
                N("ERP库存") = CDec(I("Q"))
                N("差值") = -CDec(I("Q"))
                Counted.Rows.Add(N)
            Next
        End If
        Dim V As New DataView(Counted)
        V.Sort = "Item_ID, IV_ID, Status_ID"
        Return V.ToTable()
    End Function

    ''' <summary>
    ''' The in-line (work in progress) counts in CI_List added up per goods version and status, as
    ''' Load_Combine_Result but without the book stock.
    ''' </summary>
    Public Shared Function Load_Combine_Result_InLine(ByVal B As Bu, ByVal Ac As Ac_Book_Type, ByVal CI_List As List(Of Long)) As DataTable
        Return Combine(B, Ac, CI_List)
    End Function

    Private Shared Function Combine(ByVal B As Bu, ByVal Ac As Ac_Book_Type, ByVal CI_List As List(Of Long)) As DataTable
        Return PTable("Select I.Item_ID, I.IV_ID, Isnull(I.PS_ID,0) As PS_ID, Isnull(I.Product_ID,0) As Product_ID, I.Status_ID, " & Goods_Cols & ", " &
                      "Sum(I.Qty) As 数量, Sum(Isnull(I.DiscreteQty,0)) As 散件 " &
                      "From CheckInventoryItem As I Inner Join CheckInventory As CI On CI.CI_ID=I.CI_ID " & Goods_Join &
                      "Where CI.Bu_ID=@p0 And CI.Ac_Type=@p1 And I.CI_ID In " & DC.SQL_Get_List_For_In(CI_List) & " And Isnull(I.Deleted,0)=0 " &
                      "Group By I.Item_ID, I.IV_ID, Isnull(I.PS_ID,0), Isnull(I.Product_ID,0), I.Status_ID, " & Goods_Group & " " &
                      "Order By I.Item_ID, I.IV_ID, I.Status_ID", B.ID, CInt(Ac))
    End Function

    ''' <summary>
    ''' The lines of this count still standing (not deleted), in entry order: CII_ID, CI_ID, Ist_ID,
    ''' Sub_Ist_ID, 库位, Item_ID, IV_ID, PS_ID, Product_ID, LotID, LotStatus_ID, 编码, 名称, 版本,
    ''' 单位, 状态, 完整件数, 单件数量, 散件, 数量, 方式, 盘点人, 时间, 备注.
    ''' </summary>
    Public Function Load_CheckInventoryItem() As DataTable
        Return PTable("Select I.CII_ID, I.CI_ID, I.Ist_ID, I.Sub_Ist_ID, Item_Storage.Ist_Name As 库位, I.Item_ID, I.IV_ID, I.PS_ID, I.Product_ID, " &
                      "I.LotID, I.Status_ID As LotStatus_ID, " & Goods_Cols & ", I.PackageN As 完整件数, I.SinglePackageQty As 单件数量, " &
                      "I.DiscreteQty As 散件, I.Qty As 数量, Case When I.IsCounting=1 Then '计数' Else '称重' End As 方式, " &
                      "I.CheckerName As 盘点人, I.Insert_Time As 时间, I.Remark As 备注 " &
                      "From CheckInventoryItem As I Left Join Item_Storage On Item_Storage.Ist_ID=I.Ist_ID " & Goods_Join &
                      "Where I.CI_ID=@p0 And Isnull(I.Deleted,0)=0 Order By I.Insert_Time, I.CII_ID", IDValue)
    End Function

    ''' <summary>
    ''' True when the count holds no line (deleted lines included), so that it may be deleted.
    ''' </summary>
    Public ReadOnly Property Is_Empty_Item As Boolean
        Get
            Dim R As DataRow = PRow("Select Count(*) As N From CheckInventoryItem Where CI_ID=@p0", IDValue)
            Return R Is Nothing OrElse CInt(R("N")) = 0
        End Get
    End Property
End Class
