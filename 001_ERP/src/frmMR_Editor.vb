''' <summary>
''' Edits one monthly report, or one supplier's, item's or product's run of monthly rows, in the
''' grid dgv, keeping a one-row totals grid dgvSum aligned underneath it. A constructor stores MT,
''' MID and either iBu or CC_ID, then calls LoadNewMR. LoadNewMR sets the table and key names that
''' every audit record carries and hands off to one loader, which binds a DataTable, fills Fields
''' and SumList and builds the totals. Cell edits, added rows and removed rows are logged as
''' t_EditMsg entries in opEdits, and rows are marked through their State column. btnSave passes the
''' table, the Deleted keys and the log to a save routine chosen by MT. The recalculation menu
''' regenerates figures and writes differing values back into cells, which routes them through the
''' same edit logging.
''' </summary>
Public Class frmMR_Editor
    ''' <summary>
    ''' Chooses the loader in LoadNewMR and the branch taken by the insert, delete, save,
    ''' recalculation and month-insertion handlers.
    ''' </summary>
    Dim MT As MR_Type
    ''' <summary>
    ''' Its meaning depends on MT: the monthly report ID for the three warehouse report types, the
    ''' supplier ID for the two supplier types, the item ID for the part type limited to one item,
    ''' and the PS ID for the product type limited to one product. Every audit record stores it as
    ''' f_SubIDVal.
    ''' </summary>
    Dim MID As Long
    ''' <summary>
    ''' The Bu constructor sets it, and the three warehouse report loaders replace it with the
    ''' report's own Bu_ID. The two loaders limited to one item or product, and both month-insertion
    ''' handlers, read iBu.Name or iBu.ID without setting it, so for those types it must come from
    ''' the constructor.
    ''' </summary>
    Dim iBu As Bu
    ''' <summary>
    ''' Read from the report header's Ac_Type column by the two quantity report loaders. It is
    ''' passed to Update_MR on save.
    ''' </summary>
    Dim AcType As Ac_Book_Type  '记录其帐套类型
    ''' <summary>
    ''' Bound as the DataSource of cboFindString. Locate inserts each new search string at position
    ''' 0, so the most recent search appears first.
    ''' </summary>
    Dim FindString As New ArrayList    '记录打过的字符串,用于搜索
    ''' <summary>
    ''' Compare_Cell also overwrites this value just before it assigns a cell. The CellValueChanged
    ''' log entry raised by that assignment therefore records the pre-recalculation value.
    ''' </summary>
    Dim CellOldValue As String '记录单元格编辑前的旧的值
    ''' <summary>
    ''' Filled only by the delete handler, with the RowID of every removed row whose State is not
    ''' "Insert". It is handed to the warehouse save routines. btnSave clears opEdits but does not
    ''' empty this list.
    ''' </summary>
    Dim Deleted As New ArrayList    '保存已经删除的行的Prime key，只有Prime key大于零的才保存起来。
    ''' <summary>
    ''' AllowInsert and AllowDelete are read only when the context menu opens. The two supplier
    ''' report types set both to False in LoadNewMR.
    ''' </summary>
    Dim AllowInsert As Boolean = True   '默认允许插入物料
    Dim AllowDelete As Boolean = True   '允许删除行
    Dim AllowUpdate As Boolean = True
    ''' <summary>
    ''' Built in each parameterized constructor as a copy of dgv's default style with a YellowGreen
    ''' background. The copy keeps the grid's default style unchanged, and every edited cell shares
    ''' this one instance.
    ''' </summary>
    Dim EditedCellStyle As DataGridViewCellStyle  '单元格被编辑后油漆的颜色
    ''' <summary>
    ''' An ordered log that btnSave passes on and then clears. ReMarkAfterSort replays its "Update"
    ''' entries to repaint edited cells after the rows move.
    ''' </summary>
    Dim opEdits As New Edits          '编辑操作记录
    ''' <summary>
    ''' Indexed by grid column position in dgv_CellValueChanged to obtain f_Field, while the grid
    ''' column name supplies f_FieldAlias. Its order must therefore follow the order of the bound
    ''' table's columns.
    ''' </summary>
    Dim Fields As New List(Of String)
    ''' <summary>
    ''' Name of the grid column whose value becomes f_ContentID in each Update and Delete record.
    ''' </summary>
    Dim ContentIDField As String
    ''' <summary>
    ''' ObID, DtName, IDCol and SubIDCol are copied unchanged into every t_EditMsg. They tell the
    ''' save side which object, table, key column and parent key column an edit belongs to.
    ''' </summary>
    Dim ObID As DataControl.en_Ob
    Dim DtName, IDCol, SubIDCol As String
    ''' <summary>
    ''' Column names to be summed into dgvSum. Ini_ShowSum and ReCalculateSum skip any name that the
    ''' bound table or the grid lacks, so one long list can serve several report layouts.
    ''' </summary>
    Dim SumList As List(Of String) '需要求和的列表字段单
    ''' <summary>
    ''' Set only by the Integer constructor. It restricts the SMR_CC queries and the detail lookups
    ''' to one CC.
    ''' </summary>
    Dim CC_ID As Integer
    ''' <summary>
    ''' 记录当前选择的行和列值,由基本的Filter_DGC函数使用
    ''' </summary>
    Public RI, CI As Integer
    ''' <summary>
    ''' Every other constructor chains here through Me.New. This way the designer controls exist,
    ''' and the search combo is bound, before any report data is touched.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        cboFindString.DataSource = FindString
    End Sub
    ''' <summary>
    ''' 创建新的月报编辑
    ''' </summary>
    ''' <param name="mtype"></param>
    ''' <param name="mr_id"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal mtype As MR_Type, ByVal mr_id As Long)
        ' Must run first, because EditedCellStyle copies dgv.DefaultCellStyle and dgv exists only
        ' after InitializeComponent.
        Me.New()
        Me.MT = mtype
        Me.MID = mr_id
        Me.EditedCellStyle = New DataGridViewCellStyle(dgv.DefaultCellStyle)
        Me.EditedCellStyle.BackColor = Color.YellowGreen
        ' Called last, because the loaders read MT and MID, which are assigned just above.
        Call LoadNewMR()
    End Sub
    ''' <summary>
    ''' 创建月报编辑（仓库）
    ''' </summary>
    ''' <param name="mtype"></param>
    ''' <param name="xB"></param>
    ''' <param name="id"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal mtype As MR_Type, ByVal xB As Bu, ByVal id As Long)
        Me.New()
        Me.MT = mtype
        Me.MID = id
        ' For the warehouse report types this value is replaced by the report's own Bu_ID during
        ' loading. For the types limited to one item or product it stays and drives the queries.
        Me.iBu = xB
        Me.EditedCellStyle = New DataGridViewCellStyle(dgv.DefaultCellStyle)
        Me.EditedCellStyle.BackColor = Color.YellowGreen
        Call LoadNewMR()
    End Sub
    ''' <summary>
    ''' Used for the CC supplier report type. MID is the supplier ID here, and CC_ID feeds the
    ''' SMR_CC filters and Bu.Get_CB_Link.
    ''' </summary>
    Public Sub New(ByVal mtype As MR_Type, ByVal xCC_ID As Integer, ByVal id As Long)
        Me.New()
        Me.MT = mtype
        Me.MID = id
        Me.CC_ID = xCC_ID
        Me.EditedCellStyle = New DataGridViewCellStyle(dgv.DefaultCellStyle)
        Me.EditedCellStyle.BackColor = Color.YellowGreen
        Call LoadNewMR()
    End Sub
    ''' <summary>
    ''' 查看并编辑月报
    ''' </summary>
    ''' <remarks>写SQL语句的时候注意根据Deleted字段和Company_ID字段分析</remarks>
    Public Sub LoadNewMR()
        ' Each case fixes the audit metadata first and only then loads, so a loader can already
        ' rely on ContentIDField and the key names. A MT that matches no case leaves the grid
        ' unbound.
        Select Case MT
            Case MR_Type.仓库财务月报
                ObID = DataControl.en_Ob.仓库财务月报
                DtName = "WMR_Item"
                IDCol = "WRI_ID"
                SubIDCol = "WR_ID"
                ContentIDField = "IV_ID"
                Call LoadNewMR_WMR_Item()
            Case MR_Type.仓库库存月报_零件_仅数量
                ObID = DataControl.en_Ob.仓库库存月报_零件_仅数量
                DtName = "WMRi_Item"
                IDCol = "MRI_ID"
                SubIDCol = "MR_ID"
                ContentIDField = "IV_ID"
                Call LoadNewMR_Inv_Part()
            Case MR_Type.仓库库存月报_成品_仅数量
                ObID = DataControl.en_Ob.仓库库存月报_成品_仅数量
                DtName = "WMRi_Item"
                IDCol = "MRI_ID"
                SubIDCol = "MR_ID"
                ContentIDField = "PS_ID"
                Call LoadNewMR_Inv_Product()
            Case MR_Type.供应商月报_限定供应商
                ObID = DataControl.en_Ob.供应商月报_限定供应商
                DtName = "SMR_Item"
                IDCol = "MRI_ID"
                SubIDCol = "Supplier_ID"
                ContentIDField = "MR_ID"
                ' Supplier reports show one supplier's rows across many months, so the context
                ' menu offers no adding or removing of rows for them.
                AllowInsert = False
                AllowDelete = False
                Call LoadNewMR_SMR_Supplier()
            Case MR_Type.供应商月报_主体_限定供应商
                ObID = DataControl.en_Ob.供应商月报_主体_限定供应商
                DtName = "SMR_CC_Item"
                IDCol = "MRI_ID"
                SubIDCol = "Supplier_ID"
                ContentIDField = "MR_ID"
                AllowInsert = False
                AllowDelete = False
                Call LoadNewMR_SMR_CC_Supplier()
            ' The two types limited to one item or product reuse their parent types' ObID. They
            ' swap the roles of the keys: SubIDCol names the item or PS column and ContentIDField
            ' is MR_ID, because each grid row is a different month's report.
            Case MR_Type.仓库库存月报_零件_仅数量_限定物料
                ObID = DataControl.en_Ob.仓库库存月报_零件_仅数量
                DtName = "WMRi_Item"
                IDCol = "MRI_ID"
                SubIDCol = "Item_ID"
                ContentIDField = "MR_ID"
                Call LoadNewMR_Inv_Part_Item()
            Case MR_Type.仓库库存月报_成品_仅数量_限定成品
                ObID = DataControl.en_Ob.仓库库存月报_成品_仅数量
                DtName = "WMRi_Item"
                IDCol = "MRI_ID"
                SubIDCol = "PS_ID"
                ContentIDField = "MR_ID"
                Call LoadNewMR_Inv_Product_PS()
        End Select
    End Sub
    ''' <summary>
    ''' 加载一个新的仓库月财务月报
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadNewMR_WMR_Item()
        ' Loads the report header by MID. Its Bu_ID, year and month build the window title.
        Dim iM As New t_WMR(MID)
        Me.txtTitle.Text = iM.f_Title
        Me.iBu = RALDATEC.GetBu(iM.f_Bu_ID)
        Me.Text = "仓库财务月报" & Me.iBu.Name & " " & CStr(iM.f_Year) & "年" & CStr(iM.f_Month) & "月"
        ' Clearing the source first makes the next bind rebuild the columns for the new table
        ' instead of merging them with old ones.
        Me.dgv.DataSource = Nothing
        Dim iWMR_Item As New t_WMR_Item
        ' Me.Fields is handed over together with the report ID. Column positions in the returned
        ' table must match it for the audit field names to line up.
        Me.dgv.DataSource = t_WMR.WMR_Edit(MID, Me.Fields)
        ' The same type-specific formatting goes to both grids, so the totals columns look like
        ' the data columns above them.
        iWMR_Item.FormatDgv(Me.dgv)
        iWMR_Item.FormatDgv(Me.dgvSum)
        '下面定义允许修改的列
        DataControl.AA.DV_ReadOnly_Columns(dgv, "WR_ID,Item_ID,IV_ID,物料编码,名称,图号,规格", True)
        ' The final False argument is passed as given, with RowID, IV_ID and State as the columns
        ' named. Format_PrepareTable is not called for this type.
        DataControl.AA.DV_Hide_Columns(Me.dgv, "RowID,IV_ID,State", False)
        '上面定义允许修改的列
        SumList = New List(Of String)(iWMR_Item.s_FSum_C.Split(CChar(",")))
        ' Must follow the SumList assignment. Ini_ShowSum reads SumList, and any exception inside
        ' it is swallowed, leaving dgvSum unbound.
        Call Ini_ShowSum()
    End Sub
    ''' <summary>
    ''' 加载一个新的零件仓库库存月报，用于编辑
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadNewMR_Inv_Part()
        '显示标题
        Dim dr As DataRow = DataControl.DC.GetRow("Select * from wmri where mr_id=" & Me.MID)
        Dim Y As Integer = CInt(dr("Year"))
        Dim M As Integer = CInt(dr("Month"))
        Dim T As String = DataControl.DC.NotNull(dr("Title"))
        Me.txtTitle.Text = T
        Dim Bu_ID As Integer = CInt(dr("Bu_ID"))
        Me.AcType = CInt(dr("Ac_Type"))
        Me.iBu = RALDATEC.GetBu(Bu_ID) '通过DB获得的ID检索Bu内存表
        Me.Text = "仓库库存月报 " & Me.iBu.Name & " " & CStr(Y) & "年" & CStr(M) & "月"
        '显示标题，下面显示列表
        Me.dgv.DataSource = Nothing
        ' Returns the editable rows of this part report and receives Me.Fields, which is later
        ' indexed by column position for audit names.
        Dim dt As DataTable = Me.iBu.WMRi_Get_Month_Report_Part_For_Edit(Me.MID, Me.Fields)
        dt.Columns("State").DefaultValue = "Insert" '每一行都默认是插入行，你在dgvr行定位的时候如果没有发生数据变化就应该不保存
        Me.dgv.DataSource = dt
        '定义合计列
        SumList = New List(Of String)("上月数量,重算上月库存,P_LM,V_LM,本月采购数量,自制车间入库,其它入库,OtherIn_V,In_P,入库数量小计,In_V,出库数量小计,Out_V,结转数量,Inv_V,P,P2,Inv_V2,发国内,Out_Inside_V,发国外,Out_Outside_V,发样品,Out_Sample_V,其它出库,Out_Other_V,生产入库,ManuIn_V,Y_ManuIn_Qty,Y_ManuIn_V,Y_OtherIn_Qty,Y_OtherIn_V,本年累计入库,Y_In_V,本年累计出库,Y_Out_V,生产出库,其它出库数量,委外入库,委外出库,上月待处理数量,本月待处理数量,上月委外库存结余,本月委外库存结余,集团内采购数量,集团内销售数量".Split(CChar(",")))
        '定义合计列
        Call Ini_ShowSum()
        ' Runs after Ini_ShowSum so that dgvSum is already bound and receives the same formats and
        ' hidden columns as dgv.
        Call Format_PrepareTable()
    End Sub
    ''' <summary>
    ''' 加载仓库成品库存月报
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadNewMR_Inv_Product()
        Dim dr As DataRow = DataControl.DC.GetRow("Select * from wmri where mr_id=" & Me.MID)
        Dim Y As Integer = CInt(dr("Year"))
        Dim M As Integer = CInt(dr("Month"))
        Dim T As String = DataControl.DC.NotNull(dr("Title"))
        Me.txtTitle.Text = T
        Dim Bu_ID As Integer = CInt(dr("Bu_ID"))
        Me.AcType = CInt(dr("Ac_Type"))
        Me.iBu = RALDATEC.GetBu(Bu_ID) '根据数据库返回的ID，通过Bu内存表获得
        Me.Text = "仓库库存月报 " & Me.iBu.Name & " " & CStr(Y) & "年" & CStr(M) & "月"
        '显示标题，下面显示列表
        Me.dgv.DataSource = Nothing
        Dim dt As DataTable
        Dim iWMRi_Item As New t_WMRi_Item
        ' PS_ID is selected twice, once aliased as ID for GotoRow and ReMarkAfterSort, and once as
        ' PS_ID, the ContentIDField of this type. State comes back as an empty string, so loaded
        ' rows read as unchanged and only rows created afterwards pick up the "Insert" default.
        dt = DataControl.DC.Query_Alias(iWMRi_Item.Table, "WMRi_Item.MRI_ID As RowID,WMRi_Item.MR_ID,PS_ID As ID,Product_ID,PS_ID,Item_ID,IV_ID,dbo.Get_PS_Info(PS_ID) As 产品,Inv_lm,In_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,Y_IN,Y_Out,Remark,'' As State", _
                                  "", "MR_ID=" & Me.MID, "")
        ' Audit field names for this layout, assigned by hand because Query_Alias does not return
        ' them. Each position must correspond to a grid column index in dgv_CellValueChanged.
        Me.Fields = New List(Of String)(New String() {"RowID", "ID", "MR_ID", "Product_ID", "PS_ID", "Item_ID", "IV_ID", "产品", "Inv_lm", "In_Qty", "Out_Inside", "Out_Outside", "Out_Sample", "Out_Other", "Out_Qty", "Inv_Qty", "Y_IN", "Y_Out", "Remark", "State"})
        dt.Columns("State").DefaultValue = "Insert" '每一行都默认是插入行，你在dgvr行定位的时候如果没有发生数据变化就应该不保存
        Me.dgv.DataSource = dt
        '定义合计列
        SumList = New List(Of String)("上月数量,重算上月库存,P_LM,V_LM,本月采购数量,自制车间入库,其它入库,OtherIn_V,In_P,入库数量小计,In_V,出库数量小计,Out_V,结转数量,Inv_V,P,P2,Inv_V2,发国内,Out_Inside_V,发国外,Out_Outside_V,发样品,Out_Sample_V,其它出库,Out_Other_V,生产入库,ManuIn_V,Y_ManuIn_Qty,Y_ManuIn_V,Y_OtherIn_Qty,Y_OtherIn_V,本年累计入库,Y_In_V,本年累计出库,Y_Out_V,生产出库,其它出库数量,委外入库,委外出库,上月待处理数量,本月待处理数量,上月委外库存结余,本月委外库存结余,集团内采购数量,集团内销售数量".Split(CChar(",")))
        '定义合计列
        Call Ini_ShowSum()
        Call Format_PrepareTable()
        ' Applied after Format_PrepareTable, so the product-specific formats and visibility
        ' settings are the last ones written.
        iWMRi_Item.FormatDgv(Me.dgv)
        DataControl.AA.DV_ReadOnly_Columns(Me.dgv, "MR_ID,ID,PS_ID,Item_ID,产品", True)
        DataControl.AA.DV_Hide_Columns(Me.dgv, "Product_ID", False)
        DataControl.AA.DV_Autosize_Columns(Me.dgv, "MR_ID,ID,PS_ID,Item_ID,产品", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
    End Sub
    ''' <summary>
    ''' 显示动零件物料的仓库库存明细帐
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadNewMR_Inv_Part_Item()
        ' MID is used as the item ID. It filters WMRi_Item.Item_ID below and builds the Material
        ' shown in the title.
        Dim iIV_ID As Integer = CInt(Me.MID)
        Dim iMaterial As New Material(iIV_ID, RALDATEC)
        Me.txtTitle.Text = iMaterial.ShowItemName2
        ' iBu is not loaded here. It must have been supplied by the Bu constructor, or the Name
        ' access fails.
        Me.Text = "仓库库存月报 " & Me.iBu.Name & " " & iMaterial.ShowItemName2
        '显示标题，下面显示列表
        Me.dgv.DataSource = Nothing
        ' Joins each item row to its report header to get year and month. The filter keeps the
        ' current business unit, Ac_Type 1, this item and non-deleted headers, and the result is
        ' sorted by year and month. The month-insertion handlers rely on that order, taking the
        ' first row as the earliest month and the last row as the latest.
        Dim dt As DataTable = DataControl.DC.Query_Alias("WMRi_Item", "MRI_ID As RowID,WMRi.MR_ID,WMRi.Year As 年,WMRi.Month As 月,Inv_Lm,Inv_Lm_Re,InvNG_LM,PurIn_Qty,PurBuIn_Qty,SelfIn_Qty,ManuIn_Qty,WWIn_Qty,OtherIn_Qty,ManuOut_Qty,SellBuOut_Qty,WWOut_Qty,OtherOut_Qty,Inv_Qty,InvNG_Qty,Y_In,Y_Out,InvWWK_Lm,InvWWK_Qty,WMRi_Item.Remark,'' As State", _
                                        "Inner Join WMRi On WMRi.MR_ID=WMRi_Item.MR_ID", _
                                        "WMRi.Bu_ID=" & CStr(Me.iBu.ID) & " And WMRi.Ac_Type=" & CStr(1) & " And Item_ID=" & CStr(iIV_ID) & " And WMRi.Deleted=0", _
                                        "WMRi.Year,WMRi.Month")
        Me.Fields = New List(Of String)(New String() {"RowID", "MR_ID", "Year", "Month", "Inv_lm", "Inv_lm_Re", "InvNG_LM", "PurIn_Qty", "PurBuIn_Qty", "SelfIn_Qty", _
                                                      "ManuIn_Qty", "WWIn_Qty", "OtherIn_Qty", "ManuOut_Qty", "SellBuOut_Qty", "WWOut_Qty", "OtherOut_Qty", "Inv_Qty", "InvNG_Qty", "Y_IN", "Y_Out", "InvWWK_Lm", "InvWWK_Qty", "Remark", "State"})
        dt.Columns("State").DefaultValue = "Insert" '每一行都默认是插入行，你在dgvr行定位的时候如果没有发生数据变化就应该不保存
        Me.dgv.DataSource = dt
        '定义合计列
        SumList = New List(Of String)("上月数量,重算上月库存,P_LM,V_LM,本月采购数量,自制车间入库,其它入库,OtherIn_V,In_P,入库数量小计,In_V,出库数量小计,Out_V,结转数量,Inv_V,P,P2,Inv_V2,发国内,Out_Inside_V,发国外,Out_Outside_V,发样品,Out_Sample_V,其它出库,Out_Other_V,生产入库,ManuIn_V,Y_ManuIn_Qty,Y_ManuIn_V,Y_OtherIn_Qty,Y_OtherIn_V,本年累计入库,Y_In_V,本年累计出库,Y_Out_V,生产出库,其它出库数量,委外入库,委外出库,上月待处理数量,本月待处理数量,上月委外库存结余,本月委外库存结余,集团内采购数量,集团内销售数量".Split(CChar(",")))
        '定义合计列
        Call Ini_ShowSum()
        ' The helper hides RowID, MR_ID and State, so the user sees only the year, month and
        ' quantity columns.
        Call Format_PrepareTable()
    End Sub
    ''' <summary>
    ''' 仓库成品库存月报显示全部
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadNewMR_Inv_Product_PS()
        ' MID is treated as a PS ID. The product found through it supplies only the title text.
        Dim P As Product = RALDATEC.GetProduct_ByPS(Me.MID)
        Me.txtTitle.Text = P.ShowName
        '显示标题，下面显示列表
        Me.Text = "仓库库存月报 " & Me.iBu.Name & " " & P.ShowName
        Me.dgv.DataSource = Nothing
        '定义dgv.datasource
        Dim T As New t_WMRi_Item
        ' The rows are read with Me.iBu's ID, the same unit the window title uses.
        Dim dt As DataTable = t_WMRi.WMRi_Get_ByPs_Only_Qty_Edit(CInt(Me.iBu.ID), CInt(Me.MID))
        dt.Columns("State").DefaultValue = "Insert" '每一行都默认是插入行，你在dgvr行定位的时候如果没有发生数据变化就应该不保存
        Me.dgv.DataSource = dt
        ' The audit names are assigned after binding. They take effect only when a cell changes,
        ' so the order of these two steps does not matter here.
        Me.Fields = New List(Of String)(New String() {"RowID", "MR_ID", "Year", "Month", "Inv_lm", "Inv_Lm_Re", "ManuIn_Qty", "OtherIn_Qty", "In_Qty", "Out_Inside", "Out_Outside", "Out_Sample", "Out_Other", "Out_Qty", "Inv_Qty", "Y_ManuIn_Qty", "Y_OtherIn_Qty", "Y_IN", "Y_Out", "Remark", "State"})
        '定义合计列
        SumList = New List(Of String)("上月数量,重算上月库存,P_LM,V_LM,本月采购数量,自制车间入库,其它入库,OtherIn_V,In_P,入库数量小计,In_V,出库数量小计,Out_V,结转数量,Inv_V,P,P2,Inv_V2,发国内,Out_Inside_V,发国外,Out_Outside_V,发样品,Out_Sample_V,其它出库,Out_Other_V,生产入库,ManuIn_V,Y_ManuIn_Qty,Y_ManuIn_V,Y_OtherIn_Qty,Y_OtherIn_V,本年累计入库,Y_In_V,本年累计出库,Y_Out_V,生产出库,其它出库数量,委外入库,委外出库,上月待处理数量,本月待处理数量,上月委外库存结余,本月委外库存结余,集团内采购数量,集团内销售数量".Split(CChar(",")))
        '定义合计列
        Call Ini_ShowSum()
        Call Format_PrepareTable()
    End Sub
    ''' <summary>
    ''' MID is the supplier ID. The grid shows that supplier's item row from every supplier monthly
    ''' report of the current company, ordered by year and month.
    ''' </summary>
    Private Sub LoadNewMR_SMR_Supplier()
        Dim iSupplier As New t_Supplier(Me.MID)
        Me.Text = "供应商月报纵向查看 - " & iSupplier.f_Name
        Me.txtTitle.Text = iSupplier.f_Name
        Me.dgv.DataSource = Nothing
        Dim iSMR_Item As New t_SMR_Item
        ' LinkUpString joins the pieces into one select list. The filter combines the supplier and
        ' the company ID, and the year and month come from the joined SMR header.
        Me.dgv.DataSource = DataControl.DC.Query_Alias("SMR_Item", DataControl.DC.LinkUpString(New String() {"MRI_ID As RowID,SMR.MR_ID,Supplier_ID", _
            "SMR.Year", "SMR.Month", "LNotPay", "LNotInvoice", "LNotP_I", _
            "MPQ", "MPV", "MPayable", "MInvoice", "MPay", "MNotPay", "MNotInvoice", "MNotP_I", _
            "YPV", "YInvoice", "YPay", _
            "SMR_Item.Remark", "'' As State"}), _
            "Inner Join SMR On SMR.MR_ID=SmR_Item.MR_ID", _
            "Supplier_ID=" & Me.MID & " And Company_ID=" & RALDATEC.ID, _
            "SMR.Year,SMR.Month")
        ' Runs before Ini_ShowSum, so at this point it formats and hides columns in dgv only. The
        ' format calls on dgvSum happen before dgvSum is rebound.
        Call Format_PrepareTable()
        Me.Fields = New List(Of String)(New String() {"RowID", "MR_ID", _
                            "Supplier_ID", "Year", "Month", "LNotPay", "LNotInvoice", "LNotP_I", _
                            "MPQ", "MPV", "MPayable", "MInvoice", "MPay", "MNotPay", "MNotInvoice", "MNotP_I", _
                            "YPV", "YInvoice", "YPay", "Remark"})
        '定义合计列
        SumList = New List(Of String)("截止上月已开票未付款,截止上月已到货未开票,截止上月应付款,本月采购数量,本月采购金额,本月应付款,本月登记发票,本月付款,截止本月已开票未付款,截止本月已到货未开票,截止本月应付款,本年采购金额,本年登记发票,本年付款,YNotInvoice2".Split(CChar(",")))
        '定义合计列
        Call Ini_ShowSum()
        iSMR_Item.FormatDgv(Me.dgv)
        iSMR_Item.FormatDgv(Me.dgvSum)
        ' Supplier_ID and the header-derived MR_ID, Year and Month are locked, after TSL_Many
        ' turns them into grid column names. The monthly figures stay editable.
        DataControl.AA.DV_ReadOnly_Columns(Me.dgv, "Supplier_ID," & DataControl.DC.TSL_Many("SMR", "MR_ID,Year,Month"), True)
    End Sub
    Private Sub LoadNewMR_SMR_CC_Supplier()
        Dim iSupplier As New t_Supplier(Me.MID)
        Me.Text = "主体业务--供应商月报纵向查看 - " & iSupplier.f_Name
        Me.txtTitle.Text = iSupplier.f_Name
        Me.dgv.DataSource = Nothing
        Dim iSMR_Item As New t_SMR_CC_Item
        ' Same shape as the plain supplier query, with CC_ID added to the filter so only the
        ' reports of this CC are listed.
        Me.dgv.DataSource = DataControl.DC.Query_Alias("SMR_CC_Item", DataControl.DC.LinkUpString(New String() {"MRI_ID As RowID,SMR_CC.MR_ID,Supplier_ID", _
            "SMR_CC.Year", "SMR_CC.Month", "LNotPay", "LNotInvoice", "LNotP_I", _
            "MPQ", "MPV", "MPayable", "MInvoice", "MPay", "MNotPay", "MNotInvoice", "MNotP_I", _
            "YPV", "YInvoice", "YPay", _
            "SMR_CC_Item.Remark", "'' As State"}), _
            "Inner Join SMR_CC On SMR_CC.MR_ID=SmR_CC_Item.MR_ID", _
            "Supplier_ID=" & Me.MID & " And Company_ID=" & RALDATEC.ID & " And CC_ID=" & CC_ID, _
            "SMR_CC.Year,SMR_CC.Month")
        Call Format_PrepareTable()
        Me.Fields = New List(Of String)(New String() {"RowID", "MR_ID", _
                            "Supplier_ID", "Year", "Month", "LNotPay", "LNotInvoice", "LNotP_I", _
                            "MPQ", "MPV", "MPayable", "MInvoice", "MPay", "MNotPay", "MNotInvoice", "MNotP_I", _
                            "YPV", "YInvoice", "YPay", "Remark"})
        '定义合计列
        SumList = New List(Of String)("截止上月已开票未付款,截止上月已到货未开票,截止上月应付款,LNotPay_Re,LNotInvoice_Re,本月采购数量,本月采购金额,MPV_NoTax,本月应付款,本月登记发票,本月付款,截止本月已开票未付款,截止本月已到货未开票,截止本月应付款,本年采购金额,本年登记发票,本年付款,未开票2,已确认不计价".Split(CChar(",")))
        '定义合计列
        Call Ini_ShowSum()
        iSMR_Item.FormatDgv(Me.dgv)
        iSMR_Item.FormatDgv(Me.dgvSum)
        DataControl.AA.DV_ReadOnly_Columns(Me.dgv, "Supplier_ID," & DataControl.DC.TSL_Many("SMR_CC", "MR_ID,Year,Month"), True)
    End Sub
    ''' <summary>
    ''' 编辑月报之后需要呈现的格式
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Format_PrepareTable()
        'dgv需要处理格式
        'dum需要处理格式
        DataControl.AA.DV_Format_Columns(Me.dgv, "上月数量,本月入库数量,本月采购数量,其它入库,发国内,发国外,发样品,本月出库数量,结转数量,本年累计入库,本年累计出库,自制车间入库", "###,###,###,###,###,##0.####")
        ' The three format groups give quantities up to four decimals, amounts two, and prices
        ' ten. The helper receives the column names as one comma-separated string.
        DataControl.AA.DV_Format_Columns(Me.dgv, "上月金额,出库不变价,结转金额,入库金额,出库金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(Me.dgv, "上月价格,入库不变价,出库不变价,结转不变价,", "###,###,###,###,###,##0.##########")
        ' Hides the key and state columns under both spellings used by the layouts, so whichever
        ' name the bound table carries is hidden.
        DataControl.AA.DV_Hide_Columns(Me.dgv, "RowID,mri_id,MR_ID,iv_ID,State", False)
        DataControl.AA.DV_ReadOnly_Columns(Me.dgv, "ID,名称,物料编码", True)
        ' Alternating row colour. It is separate from EditedCellStyle, which is set per cell and
        ' overrides it.
        Me.dgv.AlternatingRowsDefaultCellStyle.BackColor = Color.Azure
        '格式onlyQty汇总显示
        DataControl.AA.DV_Format_Columns(Me.dgvSum, "上月数量,本月入库数量,本月采购数量,其它入库,发国内,发国外,发样品,本月出库数量,结转数量,本年累计入库,本年累计出库,自制车间入库", "###,###,###,###,###,##0.####")
        DataControl.AA.DV_Format_Columns(Me.dgvSum, "上月金额,出库不变价,结转金额,入库金额,出库金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(Me.dgvSum, "上月价格,入库不变价,出库不变价,结转不变价,", "###,###,###,###,###,##0.##########")
        DataControl.AA.DV_Hide_Columns(Me.dgvSum, "RowID,mri_id,mr_ID,iv_ID,State", False)
    End Sub
    ''' <summary>
    ''' -初始化合计行显示，认为dgv是可以List的,是没有脏数据的（接着dgv排序过的数据就不需要再增加“DATA_NG=0”的Filter了）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Ini_ShowSum()
        Try
            Dim dt As DataTable = CType(Me.dgv.DataSource, DataTable) '获得原始数据的需要的字段的值
            ' Clone copies the columns but not the rows, so dgvSum's columns keep the same order
            ' as dgv's, and the loops that copy visibility and width by index depend on that.
            Dim dtSum As DataTable = dt.Clone
            Dim dr0 As DataRow = dtSum.NewRow
            For I As Integer = 0 To SumList.Count - 1
                If dt.Columns.Contains(SumList.Item(I)) Then
                    ' Square brackets let column names containing Chinese characters or other
                    ' special characters parse inside the Compute expression.
                    dr0(SumList.Item(I)) = dt.Compute("Sum([" & dtSum.Columns(SumList.Item(I)).ColumnName & "])", "")
                End If
            Next
            dtSum.Rows.Add(dr0)
            Me.dgvSum.DataSource = dtSum
            ' The loop runs over dgv's columns and indexes dgvSum by the same position. This is
            ' valid only because dtSum was cloned from the same table.
            For I As Integer = 0 To dgv.Columns.Count - 1
                Me.dgvSum.Columns(I).Visible = Me.dgv.Columns(I).Visible
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fills a totals row from a fixed list of column names instead of SumList. 结转数量 appears twice
    ''' and is simply computed twice. A name missing from the table throws, and the Catch leaves
    ''' dgvSum unchanged.
    ''' </summary>
    Private Sub ShowSumInvMR_Product()
        Try
            Dim dt As DataTable
            Dim dum As DataTable
            dt = Me.dgv.DataSource
            dum = dt.Clone
            Dim SumColumns As New List(Of String)              '表头，需要合计
            SumColumns.AddRange(New String() {"上月数量", "本月入库数量", "结转数量", "本月出库数量", "结转数量", "本年累计入库", "本年累计出库", "发国内", "发国外", "发样品"})
            Dim dr0 As DataRow
            dr0 = dum.NewRow
            For I As Integer = 0 To SumColumns.Count - 1
                dr0(SumColumns.Item(I)) = dt.Compute("Sum([" & dum.Columns(SumColumns.Item(I)).ColumnName & "])", "")
            Next
            dum.Rows.Add(dr0)
            Me.dgvSum.DataSource = dum
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 重新算法合计行
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReCalculateSum()
        Dim dt As DataTable = Me.dgv.DataSource
        For I As Integer = 0 To SumList.Count - 1 '循环每一个列表，准备计算求和
            If Me.dgv.Columns.Contains(SumList.Item(I)) Then
                dgvSum.Rows.Item(0).Cells(SumList.Item(I)).Value = dt.Compute("Sum([" & SumList.Item(I) & "])", "")
            End If
        Next
    End Sub
    Private Sub dgv_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgv.CellBeginEdit
        ' Captured before the edit starts because CellValueChanged fires only after the value has
        ' been replaced, and the log entry needs the previous text.
        CellOldValue = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
    End Sub
    ''' <summary>
    ''' 重新标记单元格颜色
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgv_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.CellLeave
        ' Leaving any cell repaints every logged edit, which restores colours after the grid
        ' redraws or reorders rows.
        Call ReMarkAfterSort()
    End Sub
    ''' <summary>
    ''' Turns one cell change into an "Update" audit record. RowID, the ContentIDField value, the
    ''' column alias and the positional field name from Fields are combined with the operator's ID,
    ''' IP and machine name. The row is then marked, the cell painted and the totals refreshed.
    ''' </summary>
    Private Sub dgv_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.CellValueChanged
        ' Edits to State itself are not logged. This also stops the assignment to State further
        ' down from logging itself again when it re-raises this event.
        If dgv.Columns(e.ColumnIndex).Name = "State" Then Exit Sub '增加了行,用Insert命令取代Update命令，不再需要用插入的行记录编辑过程
        ' New rows carry RowID 0, so their Update records have IDVal 0. Saving such a row depends
        ' on its "Insert" state rather than on this record.
        Dim RI As Long = CLng(dgv.Rows(e.RowIndex).Cells("RowID").Value)
        Dim CI As Long = CLng(dgv.Rows(e.RowIndex).Cells(ContentIDField).Value)
        Dim FieldName As String = dgv.Columns(e.ColumnIndex).Name
        Dim iC As New t_EditMsg With {.f_ObID = CInt(ObID), .f_DT = DtName, .f_DML = "Update", .f_IDCol = IDCol _
                       , .f_IDVal = RI, .f_SubIDCol = SubIDCol, .f_SubIDVal = MID _
                       , .f_ContentID = CI, .f_FieldAlias = FieldName, .f_Field = Me.Fields(e.ColumnIndex) _
                       , .f_OLDValue = Me.CellOldValue, .f_OPer = theRole.HR_ID _
                       , .f_OPIP = theRole.IP, .f_OPPC = My.Computer.Name}
        Me.opEdits.Add(iC)
        ' Only rows whose State is the empty string become "Update". A row already marked "Insert"
        ' keeps that state, so it is still inserted with its final values.
        If dgv.Rows(e.RowIndex).Cells("State").Value = "" Then dgv.Rows(e.RowIndex).Cells("State").Value = "Update" '保存这个行的状态，如果状态不是Insert的话  执行Update记录
        ' A cell in the column the grid is sorted on is not painted here. ReMarkAfterSort repaints
        ' it from the log on the next RowLeave, CellLeave or Sorted event.
        If dgv.SortedColumn Is Nothing OrElse dgv.SortedColumn.Name <> dgv.Columns(e.ColumnIndex).Name Then  '本列没有排序过
            dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Style = EditedCellStyle
        End If
        ' Totals are refreshed on every logged change, including the changes Compare_Cell makes
        ' during recalculation.
        ReCalculateSum() '重新计算合计行
    End Sub
    ''' <summary>
    ''' An empty handler suppresses the DataGridView's default error dialog, so an unparsable entry
    ''' in a cell fails silently.
    ''' </summary>
    Private Sub dgv_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgv.DataError

    End Sub
    Private Sub dgv_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.RowLeave
        Call ReMarkAfterSort()
    End Sub
    ''' <summary>
    ''' 重新回到dirty的cell，标记颜色
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub dgv_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv.Sorted
        ReMarkAfterSort()
    End Sub
    ''' <summary>
    ''' Cell styles belong to grid rows, not to data rows, so after a sort they stay in place while
    ''' the data moves. This replays every "Update" record to find its cell by RowID and paints it
    ''' again, then paints the ID cell of every row whose RowID is 0. The cost grows with the number
    ''' of edits times the number of rows.
    ''' </summary>
    Private Sub ReMarkAfterSort()
        For Each iC As t_EditMsg In Me.opEdits
            If iC.f_DML = "Update" Then '该项目是一个update记录
                Dim R As DataGridViewCell = LookUpCell(iC)
                If R IsNot Nothing Then R.Style = EditedCellStyle
            End If
        Next
        For I As Integer = 0 To dgv.Rows.Count - 1 '检查新插入的行
            ' Identifies rows added in the grid, since only they were given RowID 0. This needs an
            ' "ID" column, which the warehouse report layouts provide.
            If dgv.Rows(I).Cells("RowID").Value = 0 Then '新插入的行
                dgv.Rows(I).Cells("ID").Style = EditedCellStyle
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the cell named by the record's field alias in the first row whose RowID equals
    ''' f_IDVal. It returns Nothing when no row matches, for example after that row was deleted. All
    ''' new rows have RowID 0, so a record logged on any of them resolves to the first such row.
    ''' </summary>
    Private Function LookUpCell(ByVal iC As t_EditMsg) As DataGridViewCell
        For I As Integer = 0 To dgv.Rows.Count - 1
            If dgv.Rows(I).Cells("RowID").Value = iC.f_IDVal Then Return dgv.Rows(I).Cells(iC.f_FieldAlias)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' 新增一行
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 新增一行ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 新增一行ToolStripMenuItem.Click
        Select Case Me.MT
            Case MR_Type.仓库财务月报 '允许往里面增加物料
                ' The picker receives the current report ID, together with a WMR-specific option
                ' value.
                Dim newProForm As New frmSelectItem3(Me.iBu, en_Bu_Select_Item_Option.WMR_Edit_To_Add_Part, New Long() {Me.MID})
                If newProForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim dt As DataTable = CType(dgv.DataSource, DataTable)
                    Dim dr As DataRow = dt.NewRow
                    ' Reads the choice from the picker's current row after it returns OK. A dialog
                    ' with no current row would throw here.
                    Dim iIV_ID As Integer = CInt(newProForm.dgvItem.CurrentRow.Cells("iV_ID").Value) '新选择的零件ID
                    Dim iMaterial As New Material(iIV_ID)
                    dr("RowID") = 0
                    dr("ID") = iMaterial.ID
                    dr("IV_ID") = iIV_ID
                    dr("名称") = iMaterial.Name
                    dr("物料编码") = iMaterial.Item
                    dr("图号") = iMaterial.DrawNo
                    dr("规格") = iMaterial.Spec2
                    dr("State") = "Insert"
                    ' Ini_Dr fills the remaining columns of the new row before it is added, so the
                    ' totals and the formats do not meet unexpected nulls.
                    Dim iWMR_Item As New t_WMR_Item(dr)
                    iWMR_Item.Ini_Dr(dr)
                    dt.Rows.Add(dr)
                    Dim iC As New t_EditMsg With {.f_ObID = CInt(ObID), .f_DT = DtName, .f_DML = "Insert", .f_IDCol = IDCol _
                                    , .f_IDVal = 0, .f_SubIDCol = SubIDCol, .f_SubIDVal = MID _
                                    , .f_ContentID = iIV_ID, .f_FieldAlias = "", .f_Field = "" _
                                    , .f_OLDValue = "", .f_OPer = theRole.HR_ID _
                                    , .f_OPIP = theRole.IP, .f_OPPC = My.Computer.Name}
                    opEdits.Add(iC)
                    Call GotoRow(iMaterial.ID)
                End If
            ' For the part quantity report the numeric columns are zeroed explicitly instead of
            ' through Ini_Dr, so the later Sum computations treat the new row as zero.
            Case MR_Type.仓库库存月报_零件_仅数量 '允许往里面增加零件
                Dim newProForm As New frmSelectItem3(Me.iBu, en_Bu_Select_Item_Option.WMRi_Edit_To_Add_Part, New Long() {Me.MID})
                If newProForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim dt As DataTable = CType(dgv.DataSource, DataTable)
                    Dim dr As DataRow = dt.NewRow
                    Dim iIV_ID As Integer = CInt(newProForm.dgvItem.CurrentRow.Cells("iV_ID").Value) '新选择的零件ID
                    Dim iMaterial As New Material(iIV_ID)
                    dr("RowID") = 0
                    dr("ID") = iMaterial.ID
                    dr("IV_ID") = iIV_ID
                    dr("名称") = iMaterial.Name
                    dr("物料编码") = iMaterial.Item
                    dr("上月数量") = 0
                    dr("本月采购数量") = 0
                    dr("其它入库") = 0
                    dr("本月出库数量") = 0
                    dr("结转数量") = 0
                    dr("本年累计入库") = 0
                    dr("本年累计出库") = 0
                    dr("备注") = ""
                    dt.Rows.Add(dr)
                    Dim iC As New t_EditMsg With {.f_ObID = CInt(ObID), .f_DT = DtName, .f_DML = "Insert", .f_IDCol = IDCol _
                                    , .f_IDVal = 0, .f_SubIDCol = SubIDCol, .f_SubIDVal = MID _
                                    , .f_ContentID = iIV_ID, .f_FieldAlias = "", .f_Field = "" _
                                    , .f_OLDValue = "", .f_OPer = theRole.HR_ID _
                                    , .f_OPIP = theRole.IP, .f_OPPC = My.Computer.Name}
                    opEdits.Add(iC)
                    Call GotoRow(iMaterial.ID)
                End If
            Case MR_Type.仓库库存月报_成品_仅数量
                Dim newProForm As New frmSelectProduct(Me.iBu, en_Bu_Select_Product_Option.Bu_WMRi_New_Product)
                If newProForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim dt As DataTable = CType(dgv.DataSource, DataTable)
                    Dim iPS_ID As Long = newProForm.Selected_PS_ID
                    Dim iProduct_ID As Long = newProForm.Selected_Product_ID
                    Dim iProduct As Product = RALDATEC.GetProduct(iProduct_ID)
                    Dim iV As New t_Ps_Version(iPS_ID)
                    Dim dr As DataRow = dt.NewRow
                    ' Initialises the defaults first, so the key columns assigned afterwards are
                    ' not overwritten.
                    Call New t_WMRi_Item().Ini_Dr(dr)
                    dr("RowID") = 0
                    dr("Product_ID") = iProduct_ID
                    dr("Item_ID") = iProduct.ItemID
                    dr("IV_ID") = iV.f_IV_ID
                    dr("PS_ID") = iPS_ID
                    dr("State") = "Insert" '每一行都默认是插入行，你在dgvr行定位的时候如果没有发生数据变化就应该不保存
                    ' Shows the product's abbreviation when it has one and otherwise its display
                    ' name.
                    dr("产品") = IIf(iProduct.Abb = "", iProduct.ShowName, iProduct.Abb)
                    ' ID is set to the PS ID, matching the loader's "PS_ID As ID" alias, so
                    ' GotoRow below can find the row.
                    dr("ID") = iPS_ID
                    dt.Rows.Add(dr)
                    Dim iC As New t_EditMsg With {.f_ObID = CInt(ObID), .f_DT = DtName, .f_DML = "Insert", .f_IDCol = IDCol _
                                                   , .f_IDVal = 0, .f_SubIDCol = SubIDCol, .f_SubIDVal = MID _
                                                   , .f_ContentID = iPS_ID, .f_FieldAlias = "", .f_Field = "" _
                                                   , .f_OLDValue = "", .f_OPer = theRole.HR_ID _
                                                   , .f_OPIP = theRole.IP, .f_OPPC = My.Computer.Name}
                    opEdits.Add(iC)
                    Call GotoRow(iPS_ID)
                End If
            Case Else
                MsgBox("未开发")
        End Select
    End Sub
    ''' <summary>
    ''' 定位行
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <remarks></remarks>
    Private Sub GotoRow(ByVal ID As Long)
        If dgv.Columns.Contains("ID") Then
            For I As Integer = 0 To dgv.RowCount - 1
                If dgv.Rows(I).Cells("ID").Value = ID Then
                    dgv.CurrentCell = dgv.Rows(I).Cells("ID")
                    Exit Sub
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Available only for the three warehouse report types. It logs a "Delete" record for the
    ''' current row, with its RowID and content ID, and then removes the row from the bound table.
    ''' </summary>
    Private Sub 删除行ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除行ToolStripMenuItem.Click
        Select Case Me.MT
            Case MR_Type.仓库财务月报, MR_Type.仓库库存月报_成品_仅数量, MR_Type.仓库库存月报_零件_仅数量
                Dim dt As DataTable = CType(dgv.DataSource, DataTable)
                If Me.dgv.CurrentRow IsNot Nothing Then
                    Dim RI As Long = CLng(dgv.CurrentRow.Cells("RowID").Value) '直接获取行的Key
                    Dim CI As Long = CLng(dgv.CurrentRow.Cells(ContentIDField).Value)
                    Dim iC As New t_EditMsg With {.f_ObID = CInt(ObID), .f_DT = DtName, .f_DML = "Delete", .f_IDCol = IDCol _
                                    , .f_IDVal = RI, .f_SubIDCol = SubIDCol, .f_SubIDVal = MID _
                                    , .f_ContentID = CI, .f_FieldAlias = "", .f_Field = "" _
                                    , .f_OLDValue = "", .f_OPer = theRole.HR_ID _
                                    , .f_OPIP = theRole.IP, .f_OPPC = My.Computer.Name}
                    Me.opEdits.Add(iC)
                    ' The current row's DataBoundItem is a DataRowView, and its Row is the DataRow
                    ' that will be removed.
                    Dim dr As DataRow = dgv.CurrentRow.DataBoundItem.Row
                    ' Rows.Remove drops the row outright instead of marking it deleted, so the
                    ' table alone no longer shows the removal. A row that was never saved needs
                    ' nothing more, while a saved row's key is kept in Deleted for the save
                    ' routine.
                    If dgv.CurrentRow.Cells("State").Value = "Insert" Then '正在编辑但是还没有保存的行(已经保存的行没有机会删除了，用专门的命令操作)，直接删除
                        dt.Rows.Remove(dr)
                    Else
                        Deleted.Add(dr("RowID")) '检查是否在删除列表中，如果不是，加进去
                        dt.Rows.Remove(dr)
                    End If
                End If
            Case Else
                MsgBox("未开发")
        End Select
    End Sub
    ''' <summary>
    ''' Hands the current table and the edit log to a save routine chosen by MT. The warehouse
    ''' report types go through iBu and also pass the Deleted keys, while the supplier types and the
    ''' types limited to one item or product go through theBu with MID as the key. A MT outside
    ''' these cases saves nothing, but the log is still cleared.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Select Case Me.MT
            Case MR_Type.仓库财务月报
                Me.iBu.Update_MR_WMR(Me.MID, Me.txtTitle.Text.Trim, CType(dgv.DataSource, DataTable), Deleted, Me.opEdits)
            Case MR_Type.仓库库存月报_零件_仅数量, MR_Type.仓库库存月报_成品_仅数量
                Me.iBu.Update_MR(Me.MT, Me.MID, Me.txtTitle.Text.Trim, CType(dgv.DataSource, DataTable), Deleted, Me.opEdits, AcType)
            Case MR_Type.供应商月报_限定供应商
                theBu.Update_SMR_Supplier(CInt(Me.MID), CType(dgv.DataSource, DataTable), Me.opEdits)
            Case MR_Type.供应商月报_主体_限定供应商
                theBu.Update_SMR_CC_Supplier(CInt(Me.MID), CType(dgv.DataSource, DataTable), Me.opEdits)
            Case MR_Type.仓库库存月报_零件_仅数量_限定物料
                theBu.Update_MR_Part_Item(CInt(Me.MID), CType(dgv.DataSource, DataTable), Me.opEdits)
            Case MR_Type.仓库库存月报_成品_仅数量_限定成品
                theBu.Update_MR_Product_PS(CInt(Me.MID), CType(dgv.DataSource, DataTable), Me.opEdits)
        End Select
        ' Clearing the log means later colour replays and saves start fresh. State values in the
        ' grid and the Deleted list are left as they are.
        Me.opEdits.Clear()
    End Sub
    ''' <summary>
    ''' 搜索函数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Locate()
        Dim iString As String = Me.cboFindString.Text
        Dim Temp_Dt As ArrayList = Me.cboFindString.DataSource
        ' Only a string not yet in the history is added. The SelectedIndexChanged handler is
        ' detached while the list is rebound, otherwise resetting DataSource would call Locate
        ' again from inside Locate.
        If Temp_Dt.IndexOf(iString) = -1 Then
            Temp_Dt.Insert(0, iString)
            RemoveHandler cboFindString.SelectedIndexChanged, AddressOf cboFindString_SelectedIndexChanged
            Me.cboFindString.DataSource = Nothing '重新定义数据源
            Me.cboFindString.DataSource = Temp_Dt
            AddHandler cboFindString.SelectedIndexChanged, AddressOf cboFindString_SelectedIndexChanged
            Me.cboFindString.Refresh()
        End If
        ' Resets the position when rows were removed or the grid reloaded since the last search,
        ' so RI never points past the last row.
        If RI >= dgv.Rows.Count Then
            RI = 0
            CI = 0
        End If
        If dgv.Rows.Count = 0 Then
            MsgBox("找不到正在搜索的数据。", MsgBoxStyle.Information)
            Exit Sub
        End If
        '1.从下一列开始查找
        Dim I As Integer = CI
        For K As Integer = I To dgv.Columns.Count - 1
            ' IsDBNull is tested with AndAlso, so the string conversion never sees a null, and
            ' numeric values are compared as their text. Visible is combined with a plain And, so
            ' hidden columns are skipped, but only after the text test has been evaluated.
            If Not IsDBNull(dgv.Rows(RI).Cells(K).Value) AndAlso CType(dgv.Rows(RI).Cells(K).Value, String).ToUpper.Contains(iString.ToUpper) And dgv.Columns(K).Visible Then
                dgv.CurrentCell = dgv.Rows(RI).Cells(K)
                CI = K + 1
                Exit Sub
            End If
        Next
        '2.从下一行开始查找
        For J As Integer = RI + 1 To dgv.Rows.Count - 1
            For K As Integer = 0 To dgv.Columns.Count - 1
                If Not IsDBNull(dgv.Rows(J).Cells(K).Value) AndAlso CType(dgv.Rows(J).Cells(K).Value, String).ToUpper.Contains(iString.ToUpper) And dgv.Columns(K).Visible Then
                    dgv.CurrentCell = dgv.Rows(J).Cells(K)
                    RI = J
                    CI = K + 1
                    Exit Sub
                End If
            Next
        Next
        '3.从开始循环
        For J As Integer = 0 To RI - 1
            For K As Integer = 0 To dgv.ColumnCount - 1
                If Not IsDBNull(dgv.Rows(J).Cells(K).Value) AndAlso CType(dgv.Rows(J).Cells(K).Value, String).ToUpper.Contains(iString.ToUpper) And dgv.Columns(K).Visible Then
                    dgv.CurrentCell = dgv.Rows(J).Cells(K)
                    RI = J
                    CI = K + 1
                    Exit Sub
                End If
            Next
        Next
        '4.从当前行开始查找到当前CELL,也没有找到
        For K As Integer = 0 To CI - 1
            If Not IsDBNull(dgv.Rows(RI).Cells(K).Value) AndAlso CType(dgv.Rows(RI).Cells(K).Value, String).ToUpper.Contains(iString.ToUpper) And dgv.Columns(K).Visible Then
                dgv.CurrentCell = dgv.Rows(RI).Cells(K)
                CI = K + 1
                Exit Sub
            End If
        Next
        '没有找到
        MsgBox("找不到正在搜索的数据。", MsgBoxStyle.Information)
    End Sub

    Private Sub btnLocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLocate.Click
        Call Locate()
    End Sub

    ''' <summary>
    ''' Pressing Enter (character 13) in the combo starts the search.
    ''' </summary>
    Private Sub cboFindString_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboFindString.KeyPress
        If e.KeyChar = ChrW(13) Then
            Call Locate()
        End If
    End Sub

    ''' <summary>
    ''' Choosing an earlier string from the history also searches immediately. Locate detaches this
    ''' handler while it rebinds the list.
    ''' </summary>
    Private Sub cboFindString_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFindString.SelectedIndexChanged
        Call Locate()
    End Sub
    ''' <summary>
    ''' Keeps the totals grid's row headers as wide as the data grid's, so their columns stay
    ''' aligned horizontally.
    ''' </summary>
    Private Sub dgv_RowHeadersWidthSizeModeChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewAutoSizeModeEventArgs) Handles dgv.RowHeadersWidthSizeModeChanged
        dgvSum.RowHeadersWidth = dgv.RowHeadersWidth
    End Sub

    ''' <summary>
    ''' Copies visibility, and the width of visible columns, from dgv to dgvSum position by
    ''' position, on the assumption that both share the cloned schema. It is skipped while dgv has
    ''' no rows, and an index error, such as dgvSum having more columns, silently ends the copy.
    ''' </summary>
    Private Sub dgv_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgv.ColumnWidthChanged
        Try
            If dgv.Rows.Count = 0 Then Exit Sub
            For i As Integer = 0 To dgvSum.Columns.Count - 1
                dgvSum.Columns(i).Visible = dgv.Columns(i).Visible
                If dgv.Columns(i).Visible Then dgvSum.Columns(i).Width = dgv.Columns(i).Width
            Next
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Adds up the numeric cells in a multi-cell selection, shows the total in lblSum and copies it
    ''' to the clipboard. For example, selecting cells holding 2, 3.5 and "abc" counts two numbers
    ''' and shows "求和 = 5.5". Non-numeric cells are ignored.
    ''' </summary>
    Private Sub dgv_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv.SelectionChanged
        If dgv.SelectedCells.Count <= 1 Then
            Me.lblSum.Text = ""
            Exit Sub
        End If
        Dim I As Integer = 0
        Dim iSum As Double = 0
        For Each GI As DataGridViewCell In Me.dgv.SelectedCells
            If IsNumeric(GI.Value) Then
                I += 1
                iSum += GI.Value
            End If
        Next
        If I <= 1 Then '用>1是因为微软把Rows[i].Cells[0]算在了Selected_Cells中
            Me.lblSum.Text = ""
            Exit Sub
        End If
        '显示合计的结果
        Me.lblSum.Text = "求和 = " & Format(iSum, "###,###,###,###,###.####")
        My.Computer.Clipboard.SetText(CStr(iSum))
    End Sub
    ''' <summary>
    ''' Enables or disables the add and delete items each time the menu opens, according to the
    ''' flags set by LoadNewMR.
    ''' </summary>
    Private Sub cmEditor_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmEditor.Opening
        If Me.AllowInsert Then
            新增一行ToolStripMenuItem.Enabled = True
        Else
            新增一行ToolStripMenuItem.Enabled = False
        End If
        If Me.AllowDelete Then
            删除行ToolStripMenuItem.Enabled = True
        Else
            删除行ToolStripMenuItem.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Sender Menu item
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsmReCalFromThisRowOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmReCalFromThisRowOn.Click

        Select Case Me.MT
            Case MR_Type.供应商月报_主体_限定供应商
                Call ReCal_SMR_CC_Supplier()
            Case MR_Type.供应商月报_限定供应商
                Call ReCal_SMR_Supplier()
            Case MR_Type.仓库库存月报_零件_仅数量_限定物料
                Call ReCal_WMRi_Part_Item()
            Case MR_Type.仓库库存月报_成品_仅数量_限定成品
                Call ReCal_WMRi_Product_PS()
            Case Else
                MsgBox("没有开发...")
        End Select
    End Sub
    ''' <summary>
    ''' Reads the current row's report to get its period, derives a start month from it with
    ''' GetNM_Ye and GetNM_Mo, and takes the latest SMR_CC report of this CC as the end. It
    ''' regenerates this supplier's figures for that span. For each returned month that has a grid
    ''' row, the listed fields are compared and any differing value is written into the cell.
    ''' </summary>
    Private Sub ReCal_SMR_CC_Supplier()
        If dgv.CurrentRow Is Nothing Then Exit Sub
        ''获取新算法核算数据
        Dim SupplierID As Integer = CInt(Me.MID)
        Dim MRID As Long = CLng(Me.dgv.CurrentRow.Cells("MR_ID").Value)
        Dim SMRCC As New t_SMR_CC(MRID)
        Dim Ye As Integer = SMRCC.f_Year
        Dim Mo As Integer = SMRCC.f_Month
        ' And binds tighter than Or, so a row is refused when its year is before 2011, or when it
        ' is 2011 with a month up to 7. For example, 2011/7 is refused and 2011/8 proceeds.
        If Ye < 2011 Or Ye = 2011 And Mo <= 7 Then
            MsgBox("算法变更，无法核算2011年7月之前的数据。")
            Exit Sub
        End If
        Dim NM_Ye As Integer = DataControl.DC.GetNM_Ye(Ye, Mo)
        Dim NM_Mo As Integer = DataControl.DC.GetNM_Mo(Ye, Mo)
        ' The newest SMR_CC report of this CC, by year and then month, fixes the end of the
        ' regenerated span. CInt throws if no such report exists.
        Dim MR_ID As Integer = CInt(DataControl.DC.GetRow("Select Top 1 MR_ID As M From SMR_CC Where CC_ID=" & CStr(Me.CC_ID) & " Order By Year desc, Month Desc")("M"))
        Dim SMRCC_Ming As New t_SMR_CC(MR_ID)
        Dim NMRYe, NMR_MO As Integer
        NMRYe = SMRCC_Ming.f_Year
        NMR_MO = SMRCC_Ming.f_Month
        Dim dt As DataTable = theBu.SMR_CC_Generate_Supplier_2012_05(Me.CC_ID, SupplierID, NM_Ye, NM_Mo, NMRYe, NMR_MO) '可以强制算到新月报生成日期例如11月
        ' A regenerated month without a matching grid row is skipped with Continue For, so gaps in
        ' the grid do not stop the comparison of later months.
        For I As Integer = 0 To dt.Rows.Count - 1
            Dim dr0 As New t_SMR_CC_Item(dt.Rows(I))
            Dim Ye0 As Integer = CInt(dt.Rows(I)("Year"))
            Dim Mo0 As Integer = CInt(dt.Rows(I)("Month"))
            Dim R As DataGridViewRow = GetRow_SMR_CC(Ye0, Mo0)
            If R Is Nothing Then Continue For
            ' Each Compare_Cell that changes a value raises CellValueChanged. The change is
            ' therefore logged as an Update with the old value that Compare_Cell stored, the row
            ' is marked and the totals are refreshed. 截止上月应付款 is compared twice, and the second
            ' pass finds it already equal.
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_截止上月应付款)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_截止上月已到货未开票)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_截止上月已开票未付款)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_本月登记发票)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_截止本月已到货未开票)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_截止本月应付款)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_截止本月已开票未付款)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_本月付款)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_截止上月应付款)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_本月应付款)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_本月采购数量)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_本月采购金额)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_本年登记发票)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_本年付款)
            Compare_Cell(R, dr0, t_SMR_CC_Item.en_SMR_CC_Item.e_本年采购金额)
        Next
    End Sub
    ''' <summary>
    ''' Regenerates one part's quantity rows. It starts from the month GetNM_Ye and GetNM_Mo derive
    ''' from the current row's report, and ends at the latest WMRi header, which this query picks
    ''' with no Bu, type or Deleted filter.
    ''' </summary>
    Private Sub ReCal_WMRi_Part_Item()
        If dgv.CurrentRow Is Nothing Then Exit Sub
        ''获取新算法核算数据
        Dim iIV_ID As Integer = CInt(Me.MID)
        Dim MRID As Long = CLng(Me.dgv.CurrentRow.Cells("MR_ID").Value)
        Dim iWr As New t_WMRi(MRID)
        Dim Ye As Integer = iWr.f_Year
        Dim Mo As Integer = iWr.f_Month
        Dim NM_Ye As Integer = DataControl.DC.GetNM_Ye(Ye, Mo)
        Dim NM_Mo As Integer = DataControl.DC.GetNM_Mo(Ye, Mo)
        Dim MR_ID As Integer = CInt(DataControl.DC.GetRow("Select Top 1 MR_ID As M From WMRi  Order By Year desc, Month Desc")("M"))
        Dim WR_Ming As New t_WMRi(MR_ID)
        Dim NMRYe, NMR_MO As Integer
        NMRYe = WR_Ming.f_Year
        NMR_MO = WR_Ming.f_Month
        ' iBu must already be set, which for this type means it came from the constructor.
        Dim dt As DataTable = iBu.WMRi_Part_Generate_Item(iIV_ID, NM_Ye, NM_Mo, NMRYe, NMR_MO)
        Compare_WMRi_Part_Re(dt)
    End Sub
    ''' <summary>
    ''' Compares each regenerated month with the grid row of the same year and month, field by
    ''' field. Unlike the supplier routines, the first regenerated month with no grid row ends the
    ''' whole loop, so no later months are compared.
    ''' </summary>
    Private Sub Compare_WMRi_Part_Re(ByVal Re As DataTable)
        For I As Integer = 0 To Re.Rows.Count - 1
            Dim dr0 As DataRow = Re.Rows(I)
            Dim Ye As Integer = CInt(dr0("年"))
            Dim Mo As Integer = CInt(dr0("月"))
            Dim R As DataGridViewRow = GetRow_WMRi(Ye, Mo)
            If R Is Nothing Then Exit For
            ' Only names present in both the regenerated table and the grid can be compared. The
            ' Contains check covers the regenerated side, while R.Cells(tFN) needs a grid column
            ' with exactly that name.
            Dim FN() As String = "上月数量,上月待处理数量,本月采购数量,集团内采购数量,自制车间入库,生产入库,委外入库,其它入库,生产出库,集团内销售数量,委外出库,其它出库数量,结转数量,本月待处理数量,本年累计入库,本年累计出库,上月委外库存结余,本月委外库存结余".Split(CChar(","))
            For J As Integer = 0 To FN.Length - 1
                Dim tFN As String = FN(J)
                If Re.Columns.Contains(tFN) Then
                    Compare_Cell(R, dr0, tFN)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 重新核算仓库成品库存月报探数量
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReCal_WMRi_Product_PS()
        If dgv.CurrentRow Is Nothing Then Exit Sub
        ''获取新算法核算数据
        Dim iPS_ID As Integer = CInt(Me.MID)
        Dim MRID As Long = CLng(Me.dgv.CurrentRow.Cells("MR_ID").Value)
        Dim iWr As New t_WMRi(MRID)
        Dim Ye As Integer = iWr.f_Year
        Dim Mo As Integer = iWr.f_Month
        Dim NM_Ye As Integer = DataControl.DC.GetNM_Ye(Ye, Mo)
        Dim NM_Mo As Integer = DataControl.DC.GetNM_Mo(Ye, Mo)
        Dim MR_ID As Integer = CInt(DataControl.DC.GetRow("Select Top 1 MR_ID As M From WMRi Where Isnull(Deleted,0)=0 Order By Year desc, Month Desc")("M"))
        Dim WR_Ming As New t_WMRi(MR_ID)
        Dim NMRYe, NMR_MO As Integer
        NMRYe = WR_Ming.f_Year
        NMR_MO = WR_Ming.f_Month
        Dim dt As DataTable = iBu.WMRi_Product_Generate_PS_ID_V2019(iPS_ID, NM_Ye, NM_Mo, NMRYe, NMR_MO)
        Compare_WMRi_Pro_Re(dt)
    End Sub
    ''' <summary>
    ''' Same month-matching and early stop as the part comparison, with the product's own quantity
    ''' and running-total columns.
    ''' </summary>
    Private Sub Compare_WMRi_Pro_Re(ByVal Re As DataTable)
        For I As Integer = 0 To Re.Rows.Count - 1
            Dim dr0 As DataRow = Re.Rows(I)
            Dim Ye As Integer = CInt(dr0("年"))
            Dim Mo As Integer = CInt(dr0("月"))
            Dim R As DataGridViewRow = GetRow_WMRi(Ye, Mo)
            If R Is Nothing Then Exit For
            Dim FN() As String = "上月数量,生产入库,其它入库,入库数量小计,发国内,发国外,发样品,其它出库,出库数量小计,结转数量,累计生产入库,累计其它入库,累计入库,累计出库".Split(CChar(","))
            For J As Integer = 0 To FN.Length - 1
                Dim tFN As String = FN(J)
                If Re.Columns.Contains(tFN) Then
                    Compare_Cell(R, dr0, tFN)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 按照进销存年月搜索
    ''' </summary>
    ''' <param name="Ye"></param>
    ''' <param name="Mo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRow_SMR_CC(ByVal Ye As Integer, ByVal Mo As Integer) As DataGridViewRow
        For I As Integer = 0 To Me.dgv.Rows.Count - 1
            If dgv.Rows(I).Cells(DataControl.DC.TSL_Many("SMR_CC", "Year")).Value = Ye And dgv.Rows(I).Cells(DataControl.DC.TSL_Many("SMR_CC", "Month")).Value = Mo Then Return dgv.Rows(I)
        Next
        Return Nothing
    End Function
    Private Function GetRow_SMR(ByVal Ye As Integer, ByVal Mo As Integer) As DataGridViewRow
        For I As Integer = 0 To Me.dgv.Rows.Count - 1
            If dgv.Rows(I).Cells(DataControl.DC.TSL_Many("SMR", "Year")).Value = Ye And dgv.Rows(I).Cells(DataControl.DC.TSL_Many("SMR", "Month")).Value = Mo Then Return dgv.Rows(I)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Locates a month by the 年 and 月 columns, which the quantity layouts must provide. The part
    ''' query aliases them directly.
    ''' </summary>
    Private Function GetRow_WMRi(ByVal Ye As Integer, ByVal Mo As Integer) As DataGridViewRow
        For I As Integer = 0 To Me.dgv.Rows.Count - 1
            If dgv.Rows(I).Cells("年").Value = Ye And dgv.Rows(I).Cells("月").Value = Mo Then Return dgv.Rows(I)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' 比较单元格，如果不相等则显示
    ''' </summary>
    ''' <param name="R">行</param>
    ''' <param name="ro">数据</param>
    ''' <param name="f">字段</param>
    ''' <remarks></remarks>
    Private Sub Compare_Cell(ByVal R As DataGridViewRow, ByVal ro As t_SMR_CC_Item, ByVal f As t_SMR_CC_Item.en_SMR_CC_Item)
        Dim C As DataGridViewCell = R.Cells(DataControl.DC.TSL(ro.Table, CStr(ro.GetColName(f))))
        If DataControl.DC.Isnull(C.Value, 0) <> DataControl.DC.Isnull(ro.GetValue(CStr(ro.GetColName(f))), 0) Then
            CellOldValue = CStr(DataControl.DC.Isnull(C.Value, 0))
            C.ToolTipText = "原数据 = " & CellOldValue '在Tooltip中显示原始数据
            C.Value = ro.GetValue(CStr(ro.GetColName(f)))
        End If
    End Sub
    ''' <summary>
    ''' Same comparison for plain supplier report items. The column name comes from the t_SMR_Item
    ''' enum through GetColName and TSL.
    ''' </summary>
    Private Sub Compare_Cell(ByVal R As DataGridViewRow, ByVal ro As t_SMR_Item, ByVal f As t_SMR_Item.en_SMR_Item)
        Dim C As DataGridViewCell = R.Cells(DataControl.DC.TSL(ro.Table, CStr(ro.GetColName(f))))
        If DataControl.DC.Isnull(C.Value, 0) <> DataControl.DC.Isnull(ro.GetValue(CStr(ro.GetColName(f))), 0) Then
            CellOldValue = CStr(DataControl.DC.Isnull(C.Value, 0))
            C.ToolTipText = "原数据 = " & CellOldValue '在Tooltip中显示原始数据
            C.Value = ro.GetValue(CStr(ro.GetColName(f)))
        End If
    End Sub
    ''' <summary>
    ''' Same comparison for warehouse quantity items, keyed by the t_WMRi_Item enum.
    ''' </summary>
    Private Sub Compare_Cell(ByVal R As DataGridViewRow, ByVal ro As t_WMRi_Item, ByVal f As t_WMRi_Item.en_WMRi_Item)
        Dim C As DataGridViewCell = R.Cells(DataControl.DC.TSL(ro.Table, CStr(ro.GetColName(f))))
        If DataControl.DC.Isnull(C.Value, 0) <> DataControl.DC.Isnull(ro.GetValue(CStr(ro.GetColName(f))), 0) Then
            CellOldValue = CStr(DataControl.DC.Isnull(C.Value, 0))
            C.ToolTipText = "原数据 = " & CellOldValue '在Tooltip中显示原始数据
            C.Value = ro.GetValue(CStr(ro.GetColName(f)))
        End If
    End Sub
    ''' <summary>
    ''' Variant for generated DataRows, where the grid column and the source column have the same
    ''' name, so no translation is needed.
    ''' </summary>
    Private Sub Compare_Cell(ByVal R As DataGridViewRow, ByVal ro As DataRow, ByVal f As String)
        Dim C As DataGridViewCell = R.Cells(f)
        If DataControl.DC.Isnull(C.Value, 0) <> DataControl.DC.Isnull(ro(f), 0) Then
            CellOldValue = CStr(DataControl.DC.Isnull(C.Value, 0))
            C.ToolTipText = "原数据 = " & CellOldValue '在Tooltip中显示原始数据
            C.Value = ro(f)
        End If
    End Sub
    ''' <summary>
    ''' Same flow as the CC version, without the 2011 cutoff. The end month is the latest SMR report
    ''' of the current company, and months missing from the grid are skipped.
    ''' </summary>
    Private Sub ReCal_SMR_Supplier()
        If dgv.CurrentRow Is Nothing Then Exit Sub
        ''获取新算法核算数据
        Dim SupplierID As Integer = CInt(Me.MID)
        Dim MRID As Long = CLng(Me.dgv.CurrentRow.Cells("MR_ID").Value)
        Dim SMR As New t_SMR(MRID)
        Dim Ye As Integer = SMR.f_Year
        Dim Mo As Integer = SMR.f_Month
        Dim NM_Ye As Integer = DataControl.DC.GetNM_Ye(Ye, Mo)
        Dim NM_Mo As Integer = DataControl.DC.GetNM_Mo(Ye, Mo)
        Dim MR_ID As Integer = CInt(DataControl.DC.GetRow("Select Top 1 MR_ID As M From SMR Where Company_ID=" & CStr(RALDATEC.ID) & " Order By Year desc, Month Desc")("M"))
        Dim SMR_Ming As New t_SMR(MR_ID)
        Dim NMRYe, NMR_MO As Integer
        NMRYe = SMR_Ming.f_Year
        NMR_MO = SMR_Ming.f_Month
        Dim dt As DataTable = theBu.SMR_Generate_Supplier(SupplierID, NM_Ye, NM_Mo, NMRYe, NMR_MO)
        For I As Integer = 0 To dt.Rows.Count - 1
            Dim dr0 As New t_SMR_Item(dt.Rows(I))
            Dim Ye0 As Integer = CInt(dt.Rows(I)("Year"))
            Dim Mo0 As Integer = CInt(dt.Rows(I)("Month"))
            Dim R As DataGridViewRow = GetRow_SMR(Ye0, Mo0)
            If R Is Nothing Then Continue For
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_截止上月应付款)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_截止上月已到货未开票)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_截止上月已开票未付款)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_本月登记发票)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_截止本月已到货未开票)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_截止本月应付款)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_截止本月已开票未付款)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_本月付款)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_截止上月应付款)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_本月应付款)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_本月采购数量)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_本月采购金额)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_本年登记发票)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_本年付款)
            Compare_Cell(R, dr0, t_SMR_Item.en_SMR_Item.e_本年采购金额)
        Next
    End Sub

#Region "主体单位的供应商月报"
    ''' <summary>
    ''' On entering a cell of a supplier report, the detail grid is cleared first. Columns without a
    ''' detail query therefore show an empty list, and the status field then compares the cell with
    ''' the stored value.
    ''' </summary>
    Private Sub dgv_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.CellEnter
        Select Case Me.MT
            Case MR_Type.供应商月报_限定供应商
                dgvDetails.DataSource = Nothing
                Call Show_Details_SMR(e)
                Call Show_Cell_MR_Data_SMR(e)
            Case MR_Type.供应商月报_主体_限定供应商
                dgvDetails.DataSource = Nothing
                Call Show_Details_SMR_CC(e)
                Call Show_Cell_MR_Data_SMR_CC(e)
        End Select
    End Sub
    ''' <summary>
    ''' Shows the source records behind the entered cell for this supplier, limited to the CC's
    ''' business units. The month-level columns filter on the row's year and month, and the
    ''' year-level columns filter on the year only.
    ''' </summary>
    Private Sub Show_Details_SMR_CC(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim curCol As DataGridViewColumn = dgv.Columns(e.ColumnIndex)
        Dim Supplier_ID As Integer = CInt(Me.MID)
        Dim Ye As Integer = CInt(dgv.Rows(e.RowIndex).Cells(DataControl.DC.TSL_Many("SMR_CC", "Year")).Value)
        Dim Mo As Integer = CInt(dgv.Rows(e.RowIndex).Cells(DataControl.DC.TSL_Many("SMR_CC", "Month")).Value)
        ' The string from Get_CB_Link is placed directly after "In " in the SQL filters below, so
        ' it must already be a parenthesised list.
        Dim Bu_IDs As String = Bu.Get_CB_Link(Me.CC_ID)
        Dim iLong As Long = CLng(dgv.Rows(e.RowIndex).Cells("RowID").Value)
        ' Reloads the stored item by RowID on every cell entry, which means one database read per
        ' cell move.
        Dim iSMR_Item As New t_SMR_CC_Item(iLong)
        ' Column names are compared with the translated aliases of the item table's fields. Cases
        ' with no statements leave the detail grid empty.
        Select Case curCol.Name
            Case DataControl.DC.TSL(iSMR_Item.Table, "LNotInvoice")

            Case DataControl.DC.TSL(iSMR_Item.Table, "LNotP_I") '截止上个月已收货未付款
                '显示截至上个月已到货没有收到发票的信息
            Case DataControl.DC.TSL(iSMR_Item.Table, "LNotPay") '本月关闭发票的信息

            Case DataControl.DC.TSL(iSMR_Item.Table, "MInvoice") '本月关闭发票的信息
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "MInvoice")
                ' Invoices are assigned to a month by their received date, not their invoice date.
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Supplier_Invoice", "Si_Date,SI_RecDate,Si_No,SI_MoneyPlusTax", "", _
                            "Supplier_ID=" & CStr(Supplier_ID) & _
                            " And Company_ID=" & CStr(RALDATEC.ID) & _
                            " And DatePart(yyyy,Si_RecDate)=" & Ye & _
                            " And DatePart(month,Si_RecDate)=" & Mo & _
                            " And Bu_ID In " & Bu_IDs)
            Case DataControl.DC.TSL(iSMR_Item.Table, "MNotInvoice")

            Case DataControl.DC.TSL(iSMR_Item.Table, "MNotP_I") '本月没有关闭的发票,已收但是尚未付款

            Case DataControl.DC.TSL(iSMR_Item.Table, "MNotPay")

            Case DataControl.DC.TSL(iSMR_Item.Table, "MPay") '本月发票的信息
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "MPay")
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Supplier_Pay", "SP_Date,SP_Pay", "", _
                            "Supplier_ID=" & CStr(Supplier_ID) & _
                            " And Company_ID=" & CStr(RALDATEC.ID) & _
                            " And DatePart(yyyy,SP_Date)=" & Ye & _
                            " And DatePart(month,SP_Date)=" & Mo & _
                            " And Bu_ID In " & Bu_IDs)
            Case DataControl.DC.TSL(iSMR_Item.Table, "MPayable")

            Case DataControl.DC.TSL(iSMR_Item.Table, "MPQ") '本月采购数量
                '通过SMR取数，现有的程序不再使用
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "MPQ")
                ' The purchase quantity detail comes from a CC-scoped routine of theBu, not from a
                ' query written here.
                Me.dgvDetails.DataSource = ERP_RALDATEC.theBu.Ac_Get_Purchase_CCScope(Me.CC_ID, Supplier_ID, Ye, Mo)
            Case DataControl.DC.TSL(iSMR_Item.Table, "MPV") '本月采购金额
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "MPV")
                ' The left join finds items flagged with SMR 0 for this supplier. "Not
                ' Isnull(NoSMR.SMR,1) = 0" keeps unmatched items, where null becomes 1, and drops
                ' the flagged ones. An item with a SMR 0 entry is excluded, and an item with no
                ' entry is listed.
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Purchase_Value", "P_Date,Item.Item_ID,Item.Item,Item.Item_Name,P_Qty,P_Price,P_Value", _
                                                                      " Left Join Item ON Item.Item_ID=Purchase_Value.Item_ID " & _
                                                                      "Left Join (Select Distinct Item_ID, SMR From Supplier_Material Where Company_ID=" & CStr(RALDATEC.ID) & " And Supplier_ID=" & CStr(Supplier_ID) & " And SMR=0) As NoSMR  On Purchase_Value.Item_ID=NoSMR.Item_ID ", _
                                                                      " Not Isnull(NoSMR.SMR,1) = 0 " & _
                                                                      " And Supplier_ID=" & CStr(Supplier_ID) & " And Purchase_Value.Company_ID=" & CStr(RALDATEC.ID) & _
                                                                      " And DatePart(yyyy,P_Date)=" & Ye & _
                                                                      " And DatePart(month,P_Date)=" & Mo & _
                                                                      " And Bu_ID In " & Bu_IDs)

            Case DataControl.DC.TSL(iSMR_Item.Table, "YInvoice") '今年发票信息
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "YInvoice")
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Supplier_Invoice", "Si_Date,SI_RecDate,Si_No,SI_MoneyPlusTax", "", _
                            "Supplier_ID=" & CStr(Supplier_ID) & _
                            " And Company_ID=" & CStr(RALDATEC.ID) & _
                            " And DatePart(yyyy,Si_RecDate)=" & Ye & _
                            " And Bu_ID In " & Bu_IDs)
            Case DataControl.DC.TSL(iSMR_Item.Table, "YPay") '今年发票信息
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "YPay")
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Supplier_Pay", "SP_Date,SP_Pay", "", _
                            "Supplier_ID=" & CStr(Supplier_ID) & _
                            " And Company_ID=" & CStr(RALDATEC.ID) & _
                            " And DatePart(yyyy,SP_Date)=" & Ye & _
                            " And Bu_ID In " & Bu_IDs)
            Case DataControl.DC.TSL(iSMR_Item.Table, "YPV") '今年采购金额信息
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "YPV")
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Purchase_Value", "RecDate,Item.Item_ID,Item.Item,Item.Item_Name,P_Qty,P_Price,P_Value", _
                                                                      "Left Join Item ON Item.Item_ID=Purchase_Value.Item_ID", _
                                                                      "Supplier_ID=" & CStr(Supplier_ID) & _
                                                                      " And Purchase_Value.Company_ID=" & CStr(RALDATEC.ID) & _
                                                                      " And DatePart(yyyy,RecDate)=" & Ye & _
                                                                      " And Bu_ID In " & Bu_IDs)
        End Select
        ' The formats are applied after whichever query ran. A name missing from the current
        ' detail table is simply not matched.
        DataControl.AA.DV_Autosize_Columns(Me.dgvDetails, DataControl.DC.TSL("SMR_CC", "Month") & ",Item_ID", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
        DataControl.AA.DV_Format_Columns(Me.dgvDetails, "数量", "###,###,###,###,###,##0.####")
        DataControl.AA.DV_Format_Columns(Me.dgvDetails, DataControl.DC.TSL_Many("Purchase_Value", "P_Price,P_Value") & "," & _
                                                                 DataControl.DC.TSL_Many("Supplier_Invoice", "SI_MoneyPlusTax") & "," & _
                                                                DataControl.DC.TSL_Many("SMR_CC_Item", "LNotP_I,MPV,MPay,MNotP_I") & "," & _
                                                                DataControl.DC.TSL_Many("Supplier_Pay", "SP_Pay"), _
                                         "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Compares the grid value of a summed column with the value stored in the database for the
    ''' same item. A match shows green, and a mismatch shows pink with the difference. For example,
    ''' a grid 1200 against a stored 1000 shows "…:1,000 差额:200".
    ''' </summary>
    Private Sub Show_Cell_MR_Data_SMR_CC(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim curCol As DataGridViewColumn = dgv.Columns(e.ColumnIndex)
        Dim ID As Integer = CInt(Me.MID)
        Dim Ye As Integer = CInt(dgv.Rows(e.RowIndex).Cells(DataControl.DC.TSL_Many("SMR_CC", "Year")).Value)
        Dim Mo As Integer = CInt(dgv.Rows(e.RowIndex).Cells(DataControl.DC.TSL_Many("SMR_CC", "Month")).Value)
        Dim Bu_IDs As String = Bu.Get_CB_Link(Me.CC_ID)
        Dim iLong As Long = CLng(dgv.Rows(e.RowIndex).Cells("RowID").Value)
        Dim iSMR_Item As New t_SMR_CC_Item(iLong)
        tssMR_Data_Value.Text = ""
        ' Contains is a substring test on the comma-separated list, so a column name that is part
        ' of a longer listed name also passes.
        If iSMR_Item.s_FSum_C.Contains(curCol.Name) Then '求和，可以显示date_get_ng
            If IsDBNull(dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) = False Then
                Dim CV As Decimal = CDec(dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                ' TSL_R maps the grid alias back to the table field, so the stored value is read
                ' by its real column name.
                Dim DV As Decimal = CDec(iSMR_Item.GetValue(DataControl.DC.TSL_R(iSMR_Item.Table & "." & CStr(curCol.Name))))
                If DV = CV Then
                    Me.tssMR_Data_Value.BackColor = Color.LightGreen
                    Me.tssMR_Data_Value.Text = curCol.Name & ":" & Format(DV, "###,###,###,###,###,##0.##")
                Else
                    Me.tssMR_Data_Value.BackColor = Color.LightPink
                    Me.tssMR_Data_Value.Text = curCol.Name & ":" & Format(DV, "###,###,###,###,###,##0.##") & " 差额:" & CV - DV
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same drill-down as the CC version but over the whole company, with no business-unit filter.
    ''' Monthly purchase value is taken by RecDate, with no exclusion join.
    ''' </summary>
    Private Sub Show_Details_SMR(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim curCol As DataGridViewColumn = dgv.Columns(e.ColumnIndex)
        Dim Supplier_ID As Integer = CInt(Me.MID)
        Dim Ye As Integer = CInt(dgv.Rows(e.RowIndex).Cells(DataControl.DC.TSL_Many("SMR", "Year")).Value)
        Dim Mo As Integer = CInt(dgv.Rows(e.RowIndex).Cells(DataControl.DC.TSL_Many("SMR", "Month")).Value)
        Dim iLong As Long = CLng(dgv.Rows(e.RowIndex).Cells("RowID").Value)
        Dim iSMR_Item As New t_SMR_Item(iLong)
        Select Case curCol.Name
            Case DataControl.DC.TSL(iSMR_Item.Table, "LNotInvoice")

            Case DataControl.DC.TSL(iSMR_Item.Table, "LNotP_I") '截止上个月已收货未付款
                '显示截至上个月已到货没有收到发票的信息
            Case DataControl.DC.TSL(iSMR_Item.Table, "LNotPay") '本月关闭发票的信息

            Case DataControl.DC.TSL(iSMR_Item.Table, "MInvoice") '本月关闭发票的信息
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "MInvoice")
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Supplier_Invoice", "Si_Date,SI_RecDate,Si_No,SI_MoneyPlusTax", "", _
                            "Supplier_ID=" & CStr(Supplier_ID) & _
                            " And Company_ID=" & CStr(RALDATEC.ID) & _
                            " And DatePart(yyyy,Si_RecDate)=" & Ye & _
                            " And DatePart(month,Si_RecDate)=" & Mo)
            Case DataControl.DC.TSL(iSMR_Item.Table, "MNotInvoice")

            Case DataControl.DC.TSL(iSMR_Item.Table, "MNotP_I") '本月没有关闭的发票,已收但是尚未付款

            Case DataControl.DC.TSL(iSMR_Item.Table, "MNotPay")

            Case DataControl.DC.TSL(iSMR_Item.Table, "MPay") '本月发票的信息
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "MPay")
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Supplier_Pay", "SP_Date,SP_Pay", "", _
                            "Supplier_ID=" & CStr(Supplier_ID) & _
                            " And Company_ID=" & CStr(RALDATEC.ID) & _
                            " And DatePart(yyyy,SP_Date)=" & Ye & _
                            " And DatePart(month,SP_Date)=" & Mo)
            Case DataControl.DC.TSL(iSMR_Item.Table, "MPayable")

            Case DataControl.DC.TSL(iSMR_Item.Table, "MPQ") '本月采购数量

                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "MPQ")
                Me.dgvDetails.DataSource = theBu.Ac_Get_Purchase_CompanyScope(Supplier_ID, Ye, Mo)
            Case DataControl.DC.TSL(iSMR_Item.Table, "MPV") '本月采购金额
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "MPV")
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Purchase_Value", "RecDate,Item.Item_ID,Item.Item,Item.Item_Name,P_Qty,P_Price,P_Value", _
                                                                      "Left Join Item ON Item.Item_ID=Purchase_Value.Item_ID", _
                                                                      "Supplier_ID=" & CStr(Supplier_ID) & _
                                                                      " And Purchase_Value.Company_ID=" & CStr(RALDATEC.ID) & _
                                                                      " And DatePart(yyyy,RecDate)=" & Ye & _
                                                                      " And DatePart(month,RecDate)=" & Mo)
            Case DataControl.DC.TSL(iSMR_Item.Table, "YInvoice") '今年发票信息
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "YInvoice")
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Supplier_Invoice", "Si_Date,SI_RecDate,Si_No,SI_MoneyPlusTax", "", _
                            "Supplier_ID=" & CStr(Supplier_ID) & _
                            " And Company_ID=" & CStr(RALDATEC.ID) & _
                            " And DatePart(yyyy,Si_RecDate)=" & Ye)
            Case DataControl.DC.TSL(iSMR_Item.Table, "YPay") '今年发票信息
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "YPay")
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Supplier_Pay", "SP_Date,SP_Pay", "", _
                            "Supplier_ID=" & CStr(Supplier_ID) & _
                            " And Company_ID=" & CStr(RALDATEC.ID) & _
                            " And DatePart(yyyy,SP_Date)=" & Ye)
            Case DataControl.DC.TSL(iSMR_Item.Table, "YPV") '今年采购金额信息
                Me.lblDetail.Text = DataControl.DC.TSL(iSMR_Item.Table, "YPV")
                Me.dgvDetails.DataSource = DataControl.DC.Query_Alias("Purchase_Value", "RecDate,Item.Item_ID,Item.Item,Item.Item_Name,P_Qty,P_Price,P_Value", _
                                                                      "Left Join Item ON Item.Item_ID=Purchase_Value.Item_ID", _
                                                                      "Supplier_ID=" & CStr(Supplier_ID) & _
                                                                      " And Purchase_Value.Company_ID=" & CStr(RALDATEC.ID) & _
                                                                      " And DatePart(yyyy,RecDate)=" & Ye)
        End Select
        DataControl.AA.DV_Autosize_Columns(Me.dgvDetails, DataControl.DC.TSL("SMR", "Month") & ",Item_ID", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
        DataControl.AA.DV_Format_Columns(Me.dgvDetails, "数量", "###,###,###,###,###,##0.####")
        DataControl.AA.DV_Format_Columns(Me.dgvDetails, DataControl.DC.TSL_Many("Purchase_Value", "P_Price,P_Value") & "," & _
                                                                 DataControl.DC.TSL_Many("Supplier_Invoice", "SI_MoneyPlusTax") & "," & _
                                                                DataControl.DC.TSL_Many("SMR_Item", "LNotP_I,MPV,MPay,MNotP_I") & "," & _
                                                                DataControl.DC.TSL_Many("Supplier_Pay", "SP_Pay"), _
                                         "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Same stored-versus-grid check as the CC version, for plain supplier report items.
    ''' </summary>
    Private Sub Show_Cell_MR_Data_SMR(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim curCol As DataGridViewColumn = dgv.Columns(e.ColumnIndex)
        Dim ID As Integer = CInt(Me.MID)
        Dim Ye As Integer = CInt(dgv.Rows(e.RowIndex).Cells(DataControl.DC.TSL_Many("SMR", "Year")).Value)
        Dim Mo As Integer = CInt(dgv.Rows(e.RowIndex).Cells(DataControl.DC.TSL_Many("SMR", "Month")).Value)
        Dim iLong As Long = CLng(dgv.Rows(e.RowIndex).Cells("RowID").Value)
        Dim iSMR_Item As New t_SMR_Item(iLong)
        tssMR_Data_Value.Text = ""
        If iSMR_Item.s_FSum_C.Contains(curCol.Name) Then '求和，可以显示date_get_ng
            If IsDBNull(dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) = False Then
                Dim CV As Decimal = CDec(dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                Dim DV As Decimal = CDec(iSMR_Item.GetValue(DataControl.DC.TSL_R(iSMR_Item.Table & "." & CStr(curCol.Name))))
                If DV = CV Then
                    Me.tssMR_Data_Value.BackColor = Color.LightGreen
                    Me.tssMR_Data_Value.Text = curCol.Name & ":" & Format(DV, "###,###,###,###,###,##0.##")
                Else
                    Me.tssMR_Data_Value.BackColor = Color.LightPink
                    Me.tssMR_Data_Value.Text = curCol.Name & ":" & Format(DV, "###,###,###,###,###,##0.##") & " 差额:" & CV - DV
                End If
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Sums the selected detail cells through a helper and shows the result. A failure leaves the
    ''' previous text in place.
    ''' </summary>
    Private Sub dgvDetails_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvDetails.SelectionChanged
        Try
            Dim Result As Double = DataControl.AA.DV_SelectedCell_Sum(Me.dgvDetails)
            Me.tssDetail_Sum.Text = "和=" & Format(Result, "###,###,###,###,###,##0.####")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 插入遗漏的月份行
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsmInsertMissedMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmInsertMissedMonth.Click
        If Me.MT = MR_Type.仓库库存月报_成品_仅数量_限定成品 Then
            Dim iV As New t_Ps_Version(Me.MID)
            Dim dt As DataTable = CType(dgv.DataSource, DataTable)
            If dt.Rows.Count = 0 Then Exit Sub
            ' Assumes the rows are ordered by year and month, so the first row is the earliest
            ' month and the last is the latest.
            Dim SY As Integer = CInt(dt.Rows(0)("年"))
            Dim SM As Integer = CInt(dt.Rows(0)("月"))
            Dim EY As Integer = CInt(dt.Rows(dt.Rows.Count - 1)("年"))
            Dim EM As Integer = CInt(dt.Rows(dt.Rows.Count - 1)("月"))
            Dim NM_Ye As Integer = DataControl.DC.GetNM_Ye(SY, SM)
            Dim NM_Mo As Integer = DataControl.DC.GetNM_Mo(SY, SM)
            ' Months are compared as year*12+month. For example, with rows for 2019/10, 2019/11
            ' and 2020/1, the walk checks 2019/11, which exists, then 2019/12 (24240 < 24241),
            ' which is missing and gets inserted.
            Do While NM_Ye * 12 + NM_Mo < EY * 12 + EM
                If DataControl.DC.Find_In_Table_First_Row(dt, "年,月", New Object() {NM_Ye, NM_Mo}) Is Nothing Then '找不到本月的Key
                    Dim iWMR As New t_WMRi
                    iWMR = t_WMRi.Get_WMR(CInt(Me.iBu.ID), Ac_Book_Type.成品帐, NM_Ye, NM_Mo)
                    ' A month with no header is passed over silently, and the walk continues with
                    ' the following month.
                    If iWMR Is Nothing Then
                        '这个月没有库存月报，产生了错误之处啊
                    Else
                        Dim drIns As New t_WMRi_Item
                        drIns.f_MR_ID = CInt(iWMR.IDValue)
                        drIns.f_Product_ID = iV.f_Product_ID
                        drIns.f_ps_id = CInt(Me.MID)
                        drIns.f_Item_ID = CInt(iV.Product.f_Item_ID)
                        drIns.f_IV_ID = iV.f_IV_ID
                        drIns.Insert()
                        ' Reloading rebinds the grid from the database, so unsaved cell values are
                        ' replaced, while opEdits keeps its entries.
                        Call LoadNewMR_Inv_Product_PS()
                        Exit Sub
                    End If
                End If
                Dim tEY As Integer = NM_Ye
                Dim tEM As Integer = NM_Mo
                NM_Ye = DataControl.DC.GetNM_Ye(tEY, tEM)
                NM_Mo = DataControl.DC.GetNM_Mo(tEY, tEM)
            Loop
        ElseIf Me.MT = MR_Type.仓库库存月报_零件_仅数量_限定物料 Then
            Dim iM As New t_Item(Me.MID)
            Dim dt As DataTable = CType(dgv.DataSource, DataTable)
            If dt.Rows.Count = 0 Then Exit Sub
            Dim SY As Integer = CInt(dt.Rows(0)("年"))
            Dim SM As Integer = CInt(dt.Rows(0)("月"))
            Dim EY As Integer = CInt(dt.Rows(dt.Rows.Count - 1)("年"))
            Dim EM As Integer = CInt(dt.Rows(dt.Rows.Count - 1)("月"))
            Dim NM_Ye As Integer = DataControl.DC.GetNM_Ye(SY, SM)
            Dim NM_Mo As Integer = DataControl.DC.GetNM_Mo(SY, SM)
            Do While NM_Ye * 12 + NM_Mo < EY * 12 + EM
                If DataControl.DC.Find_In_Table_First_Row(dt, "年,月", New Object() {NM_Ye, NM_Mo}) Is Nothing Then '找不到本月的Key
                    Dim iWMR As New t_WMRi
                    iWMR = t_WMRi.Get_WMR(CInt(Me.iBu.ID), Ac_Book_Type.零部件帐, NM_Ye, NM_Mo)
                    If iWMR Is Nothing Then
                        '这个月没有库存月报，产生了错误之处啊
                    Else
                        Dim drIns As New t_WMRi_Item
                        drIns.f_MR_ID = CInt(iWMR.IDValue)
                        drIns.f_Item_ID = CInt(Me.MID)
                        drIns.f_IV_ID = iM.f_IV_ID
                        drIns.Insert()
                        Call LoadNewMR_Inv_Part_Item()
                        Exit Sub
                    End If
                End If
                Dim tEY As Integer = NM_Ye
                Dim tEM As Integer = NM_Mo
                NM_Ye = DataControl.DC.GetNM_Ye(tEY, tEM)
                NM_Mo = DataControl.DC.GetNM_Mo(tEY, tEM)
            Loop
        End If
    End Sub
    ''' <summary>
    ''' 插入前一月
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsmInsertPreMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmInsertPreMonth.Click
        If Me.MT = MR_Type.仓库库存月报_成品_仅数量_限定成品 Then
            Dim iV As New t_Ps_Version(Me.MID)
            Dim dt As DataTable = CType(dgv.DataSource, DataTable)
            If dt.Rows.Count = 0 Then Exit Sub
            Dim Y As Integer = CInt(dt.Rows(0)("年"))
            Dim M As Integer = CInt(dt.Rows(0)("月"))
            Dim NM_Ye As Integer = DataControl.DC.GetLM_Ye(Y, M)
            Dim NM_Mo As Integer = DataControl.DC.GetLM_Mo(Y, M)
            Dim iWMR As t_WMRi = t_WMRi.Get_WMR(CInt(Me.iBu.ID), Ac_Book_Type.成品帐, NM_Ye, NM_Mo)
            If iWMR IsNot Nothing Then
                Dim drIns As New t_WMRi_Item
                drIns.f_MR_ID = CInt(iWMR.IDValue)
                drIns.f_Product_ID = iV.f_Product_ID
                drIns.f_ps_id = CInt(Me.MID)
                drIns.f_Item_ID = CInt(iV.Product.f_Item_ID)
                drIns.f_IV_ID = iV.f_IV_ID
                drIns.Insert()
                Call LoadNewMR_Inv_Product_PS()
            End If
        ElseIf Me.MT = MR_Type.仓库库存月报_零件_仅数量_限定物料 Then
            Dim iM As New t_Item(Me.MID)
            Dim dt As DataTable = CType(dgv.DataSource, DataTable)
            If dt.Rows.Count = 0 Then Exit Sub
            Dim Y As Integer = CInt(dt.Rows(0)("年"))
            Dim M As Integer = CInt(dt.Rows(0)("月"))
            Dim NM_Ye As Integer = DataControl.DC.GetLM_Ye(Y, M)
            Dim NM_Mo As Integer = DataControl.DC.GetLM_Mo(Y, M)
            Dim iWMR As t_WMRi = t_WMRi.Get_WMR(CInt(Me.iBu.ID), Ac_Book_Type.零部件帐, NM_Ye, NM_Mo)
            If iWMR IsNot Nothing Then
                Dim drIns As New t_WMRi_Item
                drIns.f_MR_ID = CInt(iWMR.IDValue)
                drIns.f_Item_ID = CInt(Me.MID)
                drIns.f_IV_ID = iM.f_IV_ID
                drIns.Insert()
                Call LoadNewMR_Inv_Part_Item()
            End If
        End If
    End Sub
End Class
