' Implements a two-phase barcode form that moves supplier packages of incoming material into
' warehouse locations. In the loading phase, scanned lot, middle-box or top-box labels are
' resolved to income items and added as rows to the fgBOX DataTable; all rows must belong to one
' workshop. btnFinishLoad saves a new send record from the row IDs and switches to the unloading
' phase. The constructor taking an existing send skips straight to that phase. While unloading,
' package scans select a row and location scans fill its Ist_ID/Sub_Ist_ID. btnOK posts each
' located row and then shows the result dialog; the phase is read from which buttons are enabled.
Imports DataControl.DC
Imports ERP
Imports C1.Win.C1FlexGrid
Imports C1_Common.CCommon

Public Class frmToWarehouse
    ''' <summary>
    ''' Only the constructor that takes an existing send sets this, to Modify; the default
    ''' constructor leaves it at None.
    ''' </summary>
    Dim op As DataControl.OP_Mode = DataControl.OP_Mode.None

    ''' <summary>
    ''' The send record that btnOK posts every row against; set by the constructor that takes a
    ''' send, or by a successful btnFinishLoad_Click, and required by Get_Result_Ac.
    ''' </summary>
    Dim Send As t_DS_Item_Income_Send

    ''' <summary>
    ''' Workshop of the load: set by the first accepted package (mapped to its possible new Bu) and
    ''' used to reject packages from other workshops and to open the result dialog.
    ''' </summary>
    Dim xBu As ERP.Bu = Nothing
    ''' <summary>
    ''' Characters typed or scanned while the grid has focus in the unloading phase, gathered until
    ''' Enter and then processed like a txtBox scan.
    ''' </summary>
    Dim Scan As String = ""

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Ini_Time()
        ' IsUnloading reads btnOK.Enabled, so disabling it here makes a new form start in the
        ' loading phase.
        btnOK.Enabled = False
        Ini_Loading_List()
    End Sub


    ''' <summary>
    ''' Builds the empty grid table; the ID columns carry keys for duplicate checks and posting, and
    ''' Finished marks rows already put into the warehouse.
    ''' </summary>
    Private Sub Ini_Loading_List()
        '初始化表格
        Dim dt As New DataTable
        Dim dc As DataColumn

        Build_DataTable_Add_Column(dt, "供应商", "System.String", Nothing)
        Build_DataTable_Add_Column(dt, "包装形式", "System.String", Nothing)
        dc = New DataColumn("SMT_ID", GetType(System.Int64))
        dt.Columns.Add(dc)
        dc = New DataColumn("SMM_ID", GetType(System.Int64))
        dt.Columns.Add(dc)
        dc = New DataColumn("SMLI_ID", GetType(System.Int64))
        dt.Columns.Add(dc)
        dc = New DataColumn("Bu_ID", GetType(System.Int32))
        dt.Columns.Add(dc)

        dc = New DataColumn("入库车间", GetType(System.String))
        dt.Columns.Add(dc)

        dc = New DataColumn("IV_ID", GetType(System.Int32))
        dt.Columns.Add(dc)


        dc = New DataColumn("图号", GetType(System.String))
        dt.Columns.Add(dc)

        dc = New DataColumn("名称", GetType(System.String))
        dt.Columns.Add(dc)

        dc = New DataColumn("规格", GetType(System.String))
        dt.Columns.Add(dc)

        dc = New DataColumn("版本", GetType(System.String))
        dt.Columns.Add(dc)

        dc = New DataColumn("生产批次", GetType(System.String))
        dt.Columns.Add(dc)

        dc = New DataColumn("生产日期", GetType(System.DateTime))
        dt.Columns.Add(dc)

        dc = New DataColumn("No", GetType(System.Int32))
        dt.Columns.Add(dc)
        ' No, 数量 and 建议仓库位置 are read-only so grid edits cannot change them; values are still
        ' written into new rows before they are added.
        dc.ReadOnly = True

        dc = New DataColumn("数量", GetType(System.Decimal))
        dt.Columns.Add(dc)
        dc.ReadOnly = True

        dc = New DataColumn("建议仓库位置", GetType(System.String))
        dt.Columns.Add(dc)
        dc.ReadOnly = True

        dc = New DataColumn("仓库位置", GetType(System.String))
        dt.Columns.Add(dc)

        dc = New DataColumn("Ist_ID", GetType(System.Int32))
        dt.Columns.Add(dc)

        dc = New DataColumn("Sub_Ist_ID", GetType(System.Int32))
        dt.Columns.Add(dc)

        dc = New DataColumn("Finished", GetType(System.Boolean))
        dt.Columns.Add(dc)

        ' The DataTable stays the grid's DataSource for the form's lifetime; every handler casts
        ' it back to add, search or post rows.
        fgBOX.DataSource = dt
        Format_Box()
    End Sub

    ''' <summary>
    ''' Opens an already saved send: loads all its income items into the grid and enables only
    ''' btnOK, so the form starts in the unloading phase.
    ''' </summary>
    Public Sub New(ByVal S As t_DS_Item_Income_Send)
        Me.New()

        op = DataControl.OP_Mode.Modify
        Send = S

        ' Reads every income item whose DIIS equals the send's ID, joined with supplier, item,
        ' version and workshop names for display.
        Dim dt As DataTable = GetTable("Select IV.IV_ID, DI.*,Bu.Bu_Name,Item.*,D.Supplier_Name " & _
        "From DS_Item_Income_Item As DI  " & _
        "Inner Join DS_Item_Income As D On DI.DII_ID=D.DII_ID " & _
        "Inner Join Item On DI.Item_ID=Item.Item_ID  " & _
        "Inner Join Item_Version IV On IV.IV_ID=DI.IV_ID  " & _
        "Inner Join Bu On DI.Bu_ID=Bu.Bu_ID  " & _
        "Where DI.DIIS=" & CStr(S.IDValue), True)
        Dim t As DataTable = CType(fgBOX.DataSource, DataTable)
        ' Starts from the current user's workshop so xBu still has a value when the send has no
        ' items; each loop pass overwrites it.
        Dim iBu As Integer = ERP_SHB.theBu.ID
        For j As Integer = 0 To dt.Rows.Count - 1
            Dim r As DataRow = dt.Rows(j)
            Dim L As New t_DS_Item_Income_Item(r)
            Dim dr As DataRow = t.NewRow
            dr("供应商") = r("Supplier_Name")
            dr("包装形式") = r("Box_Name")
            dr("SMT_ID") = Isnull(r("SMT_ID"), 0)
            dr("SMM_ID") = Isnull(r("SMM_ID"), 0)
            dr("SMLI_ID") = Isnull(r("SMLI_ID"), 0)

            ' Stores the possible new Bu ID rather than the raw one, because Process_Ist_UnLoad
            ' compares this column with the location's workshop.
            dr("Bu_ID") = Bu.Get_Possible_New_Bu_ID(CInt(r("Bu_ID")))
            dr("入库车间") = r("Bu_Name")

            dr("IV_ID") = r("IV_ID")
            dr("图号") = r("Item_DrawNo")
            dr("名称") = r("Item_Name")
            dr("规格") = r("Item_Spec2")
            dr("版本") = r("Item_Version")

            dr("生产批次") = r("ManuLot")
            dr("生产日期") = r("ManuDate")
            dr("No") = r("No")
            dr("数量") = r("Box_Qty")

            ' The suggested location is looked up in the main book (主帐) for the mapped workshop
            ' and item and shown as text only.
            Dim si As String = t_Item_Storage.Get_Item_Storage_Info(CInt(dr("Bu_ID")), Ac_Book_Type.主帐, L.f_Item_ID)
            dr("建议仓库位置") = si

            ' Items already put into the warehouse start as Finished, so btnOK_Click skips them.
            dr("Finished") = Isnull(L.f_WarehouseIn, False)

            t.Rows.Add(dr)
            ' After the loop iBu holds the last row's workshop, which becomes xBu below.
            iBu = CInt(dr("BU_ID"))
        Next
        ' Disabling btnFinishLoad and enabling btnOK makes IsLoading false and IsUnloading true,
        ' so scans now assign locations.
        btnDeleteBox.Enabled = False
        btnFinishLoad.Enabled = False
        btnOK.Enabled = True

        txtBox.Focus()
        xBu = ERP_SHB.SHB.GetBu(iBu)
    End Sub

    ''' <summary>
    ''' Called again after every added row: re-hides the key columns, resizes the columns and
    ''' renumbers the rows.
    ''' </summary>
    Private Sub Format_Box()
        cfg_Hide_Columns(fgBOX, "Bu_ID,SMLI_ID,SMM_ID,SMT_ID,IV_ID,Ist_ID,Sub_Ist_ID,LoadTime,Finished", False)
        cfg_Hide_Columns(fgBOX, "生产日期", False)
        cfg_Format_Columns(fgBOX, "数量", "###,###,###,###,###,##0.####")
        fgBOX.AutoSizeCols()
        fgBOX.Cols("建议仓库位置").Width = 200
        fgBOX.Cols("仓库位置").Width = 200

        MarkNo()
    End Sub

    ''' <summary>
    ''' Writes 1, 2, 3… into column 0 of each row after the first, which serves as the row counter;
    ''' any grid error is swallowed.
    ''' </summary>
    Public Sub MarkNo()
        Try
            For i As Integer = 1 To fgBOX.Rows.Count - 1
                fgBOX.SetData(i, 0, i)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loading phase: btnFinishLoad is enabled only until the send is saved.
    ''' </summary>
    Private Function IsLoading() As Boolean
        If btnFinishLoad.Enabled = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unloading phase: btnOK is enabled once a send exists.
    ''' </summary>
    Private Function IsUnloading() As Boolean
        If btnOK.Enabled = True Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Enter ends a scan; the trimmed text is routed to loading or unloading by phase, and other
    ''' keys just type into the box.
    ''' </summary>
    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBox.KeyPress
        If e.KeyChar = ChrW(13) Then
            Dim txt As String
            txt = txtBox.Text.Trim

            ' Loading is checked first; in the constructors and btnFinishLoad_Click both buttons
            ' are never set enabled at the same time.
            If IsLoading() Then
                Process_Input_Load(txt)
            ElseIf IsUnloading() Then
                Process_Input_Unload(txt)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends the loading phase by saving a new send that lists every package in the grid; an empty
    ''' grid is refused with a message.
    ''' </summary>
    Private Sub btnFinishLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinishLoad.Click
        If fgBOX.DataSource Is Nothing Then Exit Sub
        If fgBOX.Rows.Count = fgBOX.Rows.Fixed Then
            MsgBox("装载清单为空。")
            Exit Sub
        End If

        Dim t As DataTable = CType(fgBOX.DataSource, DataTable)
        Dim S As New t_DS_Item_Income_Send

        S.Fill_All(ERP_SHB.theRole.HR_ID, _
                   ERP_SHB.theRole.HR_Name, _
                   ERP_SHB.SHB.ID, _
                   Get_Db_Now_ByLocal(), _
                   #1/1/1900#, _
                   False)
        S.f_OP_Done = False

        ' Each list is gathered from one ID column, so a top box and the lots inside it can appear
        ' in more than one list.
        S.SMLI_List = Get_Distinct_Long_IDs(t, "SMLI_ID")
        S.SMM_List = Get_Distinct_Long_IDs(t, "SMM_ID")
        S.SMT_List = Get_Distinct_Long_IDs(t, "SMT_ID")

        ' If the save fails the form stays in the loading phase and Send keeps its previous value.
        If S.op_Save_New_Send() Is Nothing Then Exit Sub
        Send = S

        ' Deleting is disabled because the saved send already lists the rows.
        btnDeleteBox.Enabled = False
        btnFinishLoad.Enabled = False
        btnOK.Enabled = True

        txtBox.Focus()

        ' Selects the first data row so that a location scan right away applies to it.
        fgBOX.Row = 1
    End Sub

    ''' <summary>
    ''' Tries all three package decoders on the same text; each result that is not Nothing is
    ''' loaded, and text matching none of them is rejected.
    ''' </summary>
    Private Sub Process_Input_Load(ByVal X As String)
        Dim Li As t_Supplier_Manu_Lot_Item = ShbBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        Dim LM As t_Supplier_Manu_Middle_Box = ShbBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        Dim LT As t_Supplier_Manu_Top_Box = ShbBarcode.DeCode_Supplier_Manu_Top_Box(X)

        If Li Is Nothing And LM Is Nothing And LT Is Nothing Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.无有效标签), MsgBoxStyle.OkOnly, "发货选择包装")
            txtBox.Text = ""
            Exit Sub
        End If

        ' The box is cleared before processing so the next scan starts empty even if the package
        ' is then refused.
        txtBox.Text = ""
        If Not Li Is Nothing Then
            Process_Mi_Load(Li)
        End If
        If Not LM Is Nothing Then
            Process_MM_Load(LM)
        End If
        If Not LT Is Nothing Then
            Process_MT_Load(LT)
        End If
    End Sub

    ''' <summary>
    ''' Resolves a lot-package label: the ID must exist in the database and must not already be in
    ''' the grid.
    ''' </summary>
    Private Sub Process_Mi_Load(ByVal Li As t_Supplier_Manu_Lot_Item)
        If Not Li.IDExistAndFill(Li.f_SMLI_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.非法标签), MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Focus()
            Exit Sub
        End If

        ' Duplicate check by SMLI_ID; for example, scanning the same lot label twice gives a
        ' Select result of length 1 and the second scan is refused.
        If CType(fgBOX.DataSource, DataTable).Select("SMLI_ID=" & CStr(Li.f_SMLI_ID)).Length > 0 Then
            MsgBox("此包已存在与表格。", MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Focus()
            Exit Sub
        End If
        Dim DIII As t_DS_Item_Income_Item = Li.Get_DIII_And_Everything
        Process_Mi_Load(DIII)
    End Sub
    ''' <summary>
    ''' Common path for all three label kinds: checks the income item and then appends one grid row
    ''' built from it and its linked objects.
    ''' </summary>
    Private Sub Process_Mi_Load(ByVal DIII As t_DS_Item_Income_Item)
        If DIII Is Nothing Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.无有效标签), MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Focus()
            Exit Sub
        End If

        ' Packages already put into the warehouse cannot be loaded again.
        If DIII.f_WarehouseIn = True Then
            MsgBox("此包装已经入库。", MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Focus()
            Exit Sub
        End If

        Dim I As t_DS_Item_Income = DIII.objDII_ID
        ' Only incomes in status 待入库 or 部分入库 are accepted.
        If Not (I.DII_Status = t_DS_Item_Income_Status.enDII_Status.待入库 Or I.DII_Status = t_DS_Item_Income_Status.enDII_Status.部分入库) Then
            MsgBox("并非处于待入库状态", MsgBoxStyle.OkOnly, "物流入库")
            Exit Sub
        End If

        ' The first accepted package fixes xBu as the possible new Bu of its workshop.
        If xBu Is Nothing Then
            xBu = ERP_SHB.SHB.GetBu(DIII.f_Bu_ID)
            xBu = xBu.Get_Possible_New_Bu
        Else
            ' A later package passes if its workshop equals either xBu's ID or its Old_Bu_ID, so
            ' items booked under the old and the new ID of one workshop can share a load.
            If xBu.ID <> DIII.f_Bu_ID AndAlso xBu.Old_Bu_ID <> DIII.f_Bu_ID Then
                MsgBox("不同车间的物料不可同时运送入库。", MsgBoxStyle.OkOnly, "物流入库")
                Exit Sub
            End If
        End If

        Dim t As DataTable = CType(fgBOX.DataSource, DataTable)
        Dim r As DataRow = t.NewRow

        r("供应商") = I.f_Supplier_Name

        r("包装形式") = DIII.f_Box_Name

        r("SMT_ID") = DIII.f_SMT_ID
        r("SMM_ID") = DIII.f_SMM_ID
        r("SMLI_ID") = DIII.f_SMLI_ID
        ' Stored as the mapped workshop ID, which matches how the constructor fills this column.
        r("Bu_ID") = Bu.Get_Possible_New_Bu_ID(DIII.f_Bu_ID)
        r("入库车间") = DIII.objBu_ID.Get_Possible_New_Bu.f_BU_Name

        r("IV_ID") = DIII.f_IV_ID


        r("图号") = DIII.objItem_ID.f_Item_DrawNo
        r("名称") = DIII.objItem_ID.f_Item_Name
        r("规格") = DIII.objItem_ID.f_Item_Spec2
        r("版本") = DIII.objIV_ID.f_Item_Version

        r("生产批次") = DIII.f_ManuLot
        r("生产日期") = DIII.f_ManuDate
        r("No") = DIII.f_No
        r("数量") = DIII.f_Box_Qty

        Dim si As String = t_Item_Storage.Get_Item_Storage_Info(Bu.Get_Possible_New_Bu_ID(DIII.f_Bu_ID), Ac_Book_Type.主帐, DIII.f_Item_ID)
        r("建议仓库位置") = si

        t.Rows.Add(r)

        ' Format_Box renumbers the rows, so the new row gets the next number in column 0.
        Format_Box()
    End Sub

    ''' <summary>
    ''' Same as the lot-package path but keyed by SMM_ID for a middle-box label.
    ''' </summary>
    Private Sub Process_MM_Load(ByVal LM As t_Supplier_Manu_Middle_Box)
        If Not LM.IDExistAndFill(LM.f_SMM_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.非法标签), MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Focus()
            Exit Sub
        End If

        If CType(fgBOX.DataSource, DataTable).Select("SMM_ID=" & CStr(LM.f_SMM_ID)).Length > 0 Then
            MsgBox("此包已存在与表格。", MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Focus()
            Exit Sub
        End If
        Dim DIII As t_DS_Item_Income_Item = LM.Get_DIII_And_Everything
        Process_Mi_Load(DIII)
    End Sub
    ''' <summary>
    ''' Same pattern for a top-box label, keyed by SMT_ID.
    ''' </summary>
    Private Sub Process_MT_Load(ByVal LT As t_Supplier_Manu_Top_Box)
        If Not LT.IDExistAndFill(LT.f_SMT_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.非法标签), MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Focus()
            Exit Sub
        End If

        If CType(fgBOX.DataSource, DataTable).Select("SMT_ID=" & CStr(LT.f_SMT_ID)).Length > 0 Then
            MsgBox("此包已存在与表格。", MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Focus()
            Exit Sub
        End If

        ' Uses Get_DIII here, whereas the lot and middle-box paths call Get_DIII_And_Everything.
        Dim DIII As t_DS_Item_Income_Item = LT.Get_DIII
        Process_Mi_Load(DIII)
    End Sub

    '***************这儿是通过仓库标签扫描卸货的********************
    Private Sub Process_Input_Unload(ByVal X As String)
        ' Unloading accepts the three package labels plus two storage-location labels; each
        ' decoded result is handled in turn.
        Dim Li As t_Supplier_Manu_Lot_Item = ShbBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        Dim LM As t_Supplier_Manu_Middle_Box = ShbBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        Dim LT As t_Supplier_Manu_Top_Box = ShbBarcode.DeCode_Supplier_Manu_Top_Box(X)
        Dim Ist As t_Item_Storage = ShbBarcode.Decode_Item_Storage(X)
        Dim ISub As t_Item_Storage_Sub = ShbBarcode.Decode_Item_Storage_Sub(X)

        If Li Is Nothing And LM Is Nothing And LT Is Nothing And Ist Is Nothing And ISub Is Nothing Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.无有效标签), MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Text = ""
            Exit Sub
        End If

        txtBox.Text = ""
        If Not Li Is Nothing Then
            Process_Mi_UnLoad(Li)
        End If
        If Not LM Is Nothing Then
            Process_MM_UnLoad(LM)
        End If
        If Not LT Is Nothing Then
            Process_MT_UnLoad(LT)
        End If
        If Not Ist Is Nothing Then
            Process_Ist_UnLoad(Ist)
        End If
        If Not ISub Is Nothing Then
            Process_SubIst_UnLoad(ISub)
        End If
    End Sub

    ''' <summary>
    ''' A package scan while unloading only selects its grid row, so the next location scan applies
    ''' to that row.
    ''' </summary>
    Private Sub Process_Mi_UnLoad(ByVal Li As t_Supplier_Manu_Lot_Item)
        If Not Li.IDExistAndFill(Li.f_SMLI_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.无有效标签), MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Focus()
            Exit Sub
        End If

        ' cfg_Locate_Row looks for the row whose SMLI_ID equals the label's ID.
        cfg_Locate_Row(fgBOX, "SMLI_ID", Li.IDValue)

    End Sub

    ''' <summary>
    ''' Middle-box version: selects the row by SMM_ID.
    ''' </summary>
    Private Sub Process_MM_UnLoad(ByVal LM As t_Supplier_Manu_Middle_Box)
        If Not LM.IDExistAndFill(LM.f_SMM_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.无有效标签), MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Focus()
            Exit Sub
        End If

        cfg_Locate_Row(fgBOX, "SMM_ID", LM.IDValue)

    End Sub
    ''' <summary>
    ''' Top-box version: selects the row by SMT_ID.
    ''' </summary>
    Private Sub Process_MT_UnLoad(ByVal LT As t_Supplier_Manu_Top_Box)
        If Not LT.IDExistAndFill(LT.f_SMT_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.无有效标签), MsgBoxStyle.OkOnly, "选择包装")
            txtBox.Focus()
            Exit Sub
        End If

        cfg_Locate_Row(fgBOX, "SMT_ID", LT.IDValue)

    End Sub


    ''' <summary>
    ''' Assigns a storage location (with no sub-location) to the selected data row; nothing happens
    ''' when no data row is selected.
    ''' </summary>
    Private Sub Process_Ist_UnLoad(ByVal Ist As t_Item_Storage)
        If fgBOX.Row <> -1 AndAlso fgBOX.Row >= fgBOX.Rows.Fixed Then
            ' The location's workshop must equal the row's mapped Bu_ID, or the scan is refused
            ' with a warning.
            If CInt(fgBOX.GetData(fgBOX.Row, "Bu_ID")) <> Ist.f_Bu_ID Then
                MsgBox("警告，车间错误，来料车间标识与仓库位置的车间标识不符。")
                Exit Sub
            End If

            ' Unchecked: only the selected row changes. Checked: every row with the same IV_ID
            ' gets the location.
            If cbSameItemSameSite.Checked = False Then
                fgBOX.SetData(fgBOX.Row, "Ist_ID", Ist.f_IST_ID)
                fgBOX.SetData(fgBOX.Row, "Sub_Ist_ID", 0)
                fgBOX.SetData(fgBOX.Row, "仓库位置", Ist.Get_Full_Name)
            Else
                ' For example, if three rows share IV_ID 12, one location scan on any of them
                ' fills all three rows.
                Dim iv_id As Long = CLng(fgBOX.GetData(fgBOX.Row, "IV_ID"))
                Dim r1 As List(Of Row) = cfg_Get_Rows(fgBOX, "IV_ID", iv_id)
                For i As Integer = 0 To r1.Count - 1
                    Dim r As Row = r1(i)
                    r("Ist_ID") = Ist.f_IST_ID
                    r("Sub_Ist_ID") = 0
                    r("仓库位置") = Ist.Get_Full_Name
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as Process_Ist_UnLoad but for a sub-location, so both Ist_ID and Sub_Ist_ID are set;
    ''' this one only checks that a row is selected.
    ''' </summary>
    Private Sub Process_SubIst_UnLoad(ByVal Ist As t_Item_Storage_Sub)
        If fgBOX.Row <> -1 Then
            If CInt(fgBOX.GetData(fgBOX.Row, "Bu_ID")) <> Ist.f_Bu_ID Then
                MsgBox("警告，车间错误，来料车间标识与仓库位置的车间标识不符。")
                Exit Sub
            End If
            If cbSameItemSameSite.Checked = False Then
                fgBOX.SetData(fgBOX.Row, "Ist_ID", Ist.f_Ist_ID)
                fgBOX.SetData(fgBOX.Row, "Sub_Ist_ID", Ist.f_Sub_Ist_ID)
                fgBOX.SetData(fgBOX.Row, "仓库位置", Ist.Get_Full_Name)
            Else
                Dim iv_id As Long = CLng(fgBOX.GetData(fgBOX.Row, "IV_ID"))
                Dim r1 As List(Of Row) = cfg_Get_Rows(fgBOX, "IV_ID", iv_id)
                For i As Integer = 0 To r1.Count - 1
                    Dim r As Row = r1(i)
                    r("Ist_ID") = Ist.f_Ist_ID
                    r("Sub_Ist_ID") = Ist.f_Sub_Ist_ID
                    r("仓库位置") = Ist.Get_Full_Name
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Removes the selected data row; the button is disabled once the send exists, so rows can be
    ''' removed only while loading.
    ''' </summary>
    Private Sub btnDeleteBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteBox.Click
        If fgBOX.Row = -1 Then Return
        If fgBOX.Row < fgBOX.Rows.Fixed Then Return

        Try
            ' Any error from the grid is ignored, and the row numbers are not redone here.
            fgBOX.RemoveItem(fgBOX.Row)
            txtBox.Focus()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Posts each row that is not Finished and has a location; rows without a location are skipped
    ''' silently and stay open for a later press.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim t As DataTable = CType(fgBOX.DataSource, DataTable)
        If t Is Nothing Then Exit Sub
        If t.Rows.Count = 0 Then
            Return
        End If

        Dim My_New_Rows As New List(Of DataRow)
        For i As Integer = 0 To t.Rows.Count - 1
            Dim r As DataRow = t.Rows(i)
            ' IST_ID 0 or null means no location has been scanned for this row yet.
            If Isnull(r("Finished"), False) = False And Isnull(r("IST_ID"), 0) > 0 Then
                Dim SMT_ID As Long = CLng(r("SMT_ID"))
                Dim SMM_ID As Long = CLng(r("SMM_ID"))
                ' The income item is fetched again by its three package IDs, and DII is its parent
                ' income.
                Dim DIII As t_DS_Item_Income_Item = t_DS_Item_Income_Item.Get_DIII(CLng(r("SMLI_ID")), SMM_ID, SMT_ID)
                Dim DII As t_DS_Item_Income = DIII.objDII_ID
                Dim I_ID As Integer = CInt(r("IST_ID"))
                Dim Sub_I_ID As Integer = CInt(r("Sub_Ist_ID"))

                ' For the three listed income cases the income's purchase lines are adjusted
                ' before posting.
                If Equals_Any(DII.WSS_Case, t_DS_Item_Income_Case.enWSS_Case.供应商未发货至接货处, _
                           t_DS_Item_Income_Case.enWSS_Case.维修配件自行采购入库, _
                           t_DS_Item_Income_Case.enWSS_Case.采购_非订单物料_) Then
                    DII.Adjust_POI()
                End If

                Dim r2 As DataControl.Op
                Dim Need_Upcoming As Boolean = True
                ' For 转厂, the inner-Bu posting is used only when the supplier maps to a workshop
                ' and an automatic account links that supplier workshop to this income's workshop;
                ' otherwise the normal posting runs.
                If DII.WSS_Case = t_DS_Item_Income_Case.enWSS_Case.转厂 Then
                    Dim AB As New t_Auto_Bu_Account
                    Dim Supplier_Bu As t_Bu = t_Bu.GetBu_BySupplier_ID(DII.f_Supplier_ID)
                    If Not Supplier_Bu Is Nothing Then
                        If AB.Exist("Supplier_Bu_ID=" & CStr(Supplier_Bu.IDValue) & _
                                    " And Customer_Bu_ID=" & CStr(DII.f_Bu_ID)) Then
                            Need_Upcoming = False
                        End If
                    End If

                End If

                ' Both postings get the same send, item, location and sub-location; a Nothing
                ' result means failure.
                If Need_Upcoming Then
                    r2 = t_DS_Item_Income.op_Logis_Send_To_Warehouse(Me.Send, DIII, I_ID, Sub_I_ID)
                Else
                    r2 = t_DS_Item_Income.op_Logis_Send_To_Warehouse_Inner_Bu(Me.Send, DIII, I_ID, Sub_I_ID)
                End If


                ' Marking the row Finished means pressing btnOK again retries only the rows that
                ' failed or were skipped.
                If Not r2 Is Nothing Then
                    r("Finished") = True
                    My_New_Rows.Add(r)
                Else
                    ' The shown row number is i + 1, so the first table row is reported as row 1.
                    MsgBox("第" & i + 1 & "行，未能成功入库，请重复执行‘确定入库’。", MsgBoxStyle.OkOnly, "物流系统入库")
                End If

            End If
        Next

        ' The form closes with OK only when the result dialog itself returns OK; otherwise it
        ' stays open.
        If Get_Result_Ac() = System.Windows.Forms.DialogResult.OK Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Shows the result dialog for the workshop and send, or returns Cancel when either is missing.
    ''' </summary>
    Public Function Get_Result_Ac() As System.Windows.Forms.DialogResult
        If xBu Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
        If Send Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
        Dim F As New frmShowToWarehouseResult(xBu, Send)

        Return F.ShowDialog
    End Function

    ''' <summary>
    ''' Focuses the text box and sends an Enter key, so the typed text is processed as if a scan had
    ''' ended.
    ''' </summary>
    Private Sub btnReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReturn.Click
        txtBox.Focus()
        SendKeys.Send("{Enter}")
    End Sub

    ''' <summary>
    ''' Focus starts in the text box so the first scan lands there.
    ''' </summary>
    Private Sub frmToWarehouse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        txtBox.Focus()
    End Sub

    ''' <summary>
    ''' Allows scanning while the grid has focus: outside the unloading phase the keys are ignored
    ''' here.
    ''' </summary>
    Private Sub fgBOX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles fgBOX.KeyPress
        If IsUnloading() Then
            If e.KeyChar = ChrW(13) Then
                Process_Input_Unload(Scan)
                Scan = ""
            Else
                ' Characters pile up in Scan until Enter, which processes the whole string once
                ' and then clears it.
                Scan &= e.KeyChar
            End If
        End If
    End Sub
End Class
