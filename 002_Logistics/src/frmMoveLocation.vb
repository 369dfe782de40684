' Runs a two-phase workflow for moving scanned packages to new warehouse locations, with every row
' held in a DataTable bound to fgBOX. In the loading phase, scanned lot-package, middle-box or
' top-box labels are validated and added as rows. btnFinishLoad_Click then saves a send record and
' switches to the unloading phase. In that phase, scanned box labels select a row and scanned
' storage labels assign it a destination. OK moves each assigned row and removes the ones that
' succeed. The phase is read from which buttons are enabled, and the fields xBu and send carry the
' first row's Bu and the saved send record to Get_Result_Ac.
Imports DataControl.DC

Public Class frmMoveLocation
    Dim op As DataControl.OP_Mode = DataControl.OP_Mode.OP_ADD
    ''' <summary>
    ''' Set only after op_Save_New_Send succeeds; while it is Nothing, Get_Result_Ac returns Cancel.
    ''' </summary>
    Dim send As ERP.t_DS_Item_Income_Send
    ''' <summary>
    ''' Bu of the first accepted row; every later row must share it, and it is not cleared when rows
    ''' are deleted.
    ''' </summary>
    Dim xBu As ERP.Bu = Nothing

    Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' With the OK buttons disabled, IsUnloading is False, so scans are handled as loading
        ' input until btnFinishLoad_Click enables them.
        btnOK.Enabled = False
        btnOKAndContinue.Enabled = False
        Ini_Loading_List()
    End Sub

    ''' <summary>
    ''' Builds the empty grid schema; the hidden ID columns carry the keys that OK and the duplicate
    ''' checks read back.
    ''' </summary>
    Private Sub Ini_Loading_List()

        Dim dt As New DataTable
        Dim dc As New DataColumn("包装形式", GetType(String))
        dt.Columns.Add(dc)
        dc = New DataColumn("SMT_ID", GetType(Int64))
        dt.Columns.Add(dc)
        dc = New DataColumn("SMM_ID", GetType(Int64))
        dt.Columns.Add(dc)
        dc = New DataColumn("SMLI_ID", GetType(Int64))
        dt.Columns.Add(dc)
        dc = New DataColumn("Bu_ID", GetType(Integer))
        dt.Columns.Add(dc)
        dc = New DataColumn("车间", GetType(String))
        dt.Columns.Add(dc)
        dc = New DataColumn("IV_ID", GetType(Integer))
        dt.Columns.Add(dc)
        dc = New DataColumn("图号", GetType(String))
        dt.Columns.Add(dc)
        dc = New DataColumn("名称", GetType(String))
        dt.Columns.Add(dc)
        dc = New DataColumn("规格", GetType(String))
        dt.Columns.Add(dc)
        dc = New DataColumn("版本", GetType(String))
        dt.Columns.Add(dc)
        dc = New DataColumn("生产批次", GetType(String))
        dt.Columns.Add(dc)
        dc = New DataColumn("生产日期", GetType(Date))
        dt.Columns.Add(dc)
        dc = New DataColumn("No", GetType(Integer))
        dt.Columns.Add(dc)
        ' The ReadOnly flag is set on the column just added, so No, 数量, 当下仓库位置 and 建议仓库位置 become
        ' read-only while 仓库位置 stays writable for the storage scans.
        dc.ReadOnly = True
        dc = New DataColumn("数量", GetType(Decimal))
        dt.Columns.Add(dc)
        dc.ReadOnly = True
        dc = New DataColumn("当下仓库位置", GetType(String))
        dt.Columns.Add(dc)
        dc.ReadOnly = True
        dc = New DataColumn("建议仓库位置", GetType(String))
        dt.Columns.Add(dc)
        dc.ReadOnly = True
        dc = New DataColumn("仓库位置", GetType(String))
        dt.Columns.Add(dc)

        dc = New DataColumn("Ist_ID", GetType(Integer))
        dt.Columns.Add(dc)
        dc = New DataColumn("Sub_Ist_ID", GetType(Integer))
        dt.Columns.Add(dc)
        ' Finished starts as DBNull on new rows; OK reads it through Isnull with a default of
        ' False.
        dc = New DataColumn("Finished", GetType(Boolean))
        dt.Columns.Add(dc)


        fgBOX.DataSource = dt

        Format_Box()

    End Sub

    Private Sub Format_Box()
        ' Re-applied after every row is added so hiding and column widths stay consistent as the
        ' grid refreshes.
        C1_Common.CCommon.cfg_Hide_Columns(fgBOX, "Bu_ID,SMLI_ID,SMM_ID,SMT_ID,IV_ID,Ist_ID,Sub_Ist_ID,LoadTime,Finished", False)
        C1_Common.CCommon.cfg_Hide_Columns(fgBOX, "生产日期", False)
        ' Thousands separators and up to four decimals, e.g. 1234.5 shows as 1,234.5 and 12 as 12.
        C1_Common.CCommon.cfg_Format_Columns(fgBOX, "数量", "###,###,###,###,###,##0.####")
        fgBOX.AutoSizeCols()
        fgBOX.Cols("建议仓库位置").Width = 200
        fgBOX.Cols("仓库位置").Width = 200
    End Sub

    ''' <summary>
    ''' The phase is inferred from button state: btnFinishLoad is disabled once loading is finished.
    ''' </summary>
    Private Function IsLoading() As Boolean
        If btnFinishLoad.Enabled Then Return True Else Return False
    End Function

    Private Function IsUnloading() As Boolean
        If btnOK.Enabled Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Only Enter triggers processing; the whole trimmed text is treated as one barcode.
    ''' </summary>
    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBox.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then
            Dim Xk As String = txtBox.Text.Trim
            If IsLoading() Then
                Process_Input_Load(Xk)
                Return
            End If
            If IsUnloading() Then
                Process_Input_Unload(Xk)
                Return
            End If

        End If
    End Sub

    Private Sub btnFinishLoad_Click(sender As System.Object, e As System.EventArgs) Handles btnFinishLoad.Click
        If fgBOX.DataSource Is Nothing Then
            Return

        End If
        ' Equal counts mean the grid has only header rows and no data rows.
        If (fgBOX.Rows.Count = fgBOX.Rows.Fixed) Then
            MsgBox("装载清单为空。")
            Return
        End If
        Dim dt = DirectCast(fgBOX.DataSource, DataTable)

        Dim tmp As New ERP.t_DS_Item_Income_Send

        ' Stamps the new send record with the current role's HR ID and name, the company ID and
        ' the database time.
        tmp.Fill_All(ERP.ERP_RALDATEC.theRole.HR_ID, ERP.ERP_RALDATEC.theRole.HR_Name, ERP.ERP_RALDATEC.RALDATEC.ID, Get_Db_Now_ByLocal, #1/1/1900#, False)
        tmp.f_OP_Done = False

        ' The ID lists are collected from the loaded rows through Get_Distinct_Long_IDs, one list
        ' per box level.
        tmp.SMLI_List = Get_Distinct_Long_IDs(dt, "SMLI_ID")
        tmp.SMM_List = Get_Distinct_Long_IDs(dt, "SMM_ID")
        tmp.SMT_List = Get_Distinct_Long_IDs(dt, "SMT_ID")

        ' A failed save leaves the form in the loading phase, so the user can retry without losing
        ' rows.
        If tmp.op_Save_New_Send Is Nothing Then Return

        send = tmp

        ' Switching phases: deleting rows and finishing the load are locked, and the OK buttons
        ' enable IsUnloading.
        btnDeleteBox.Enabled = False
        btnFinishLoad.Enabled = False
        btnOK.Enabled = True
        btnOKAndContinue.Enabled = True
        txtBox.Focus()
        ' Row 1 is the first data row below a single header row, so a storage scan straight after
        ' this applies to it.
        fgBOX.Row = 1
    End Sub

#Region "Loading Input"

    ''' <summary>
    ''' 处理添加。
    ''' </summary>
    ''' <param name="X"></param>
    ''' <remarks></remarks>
    Private Sub Process_Input_Load(ByVal X As String)

        ' The same text is tried against all three label decoders; each non-null result is
        ' processed, in lot, middle, top order.
        Dim Li = ERP.RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        Dim LM = ERP.RaldatecBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        Dim LT = ERP.RaldatecBarcode.DeCode_Supplier_Manu_Top_Box(X)

        If Li Is Nothing And LM Is Nothing And LT Is Nothing Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Invalid_Label), , "发货选择包装")
            ' The input is cleared in both branches so the next scan starts from an empty box.
            txtBox.Text = ""
            Return
        Else
            txtBox.Text = ""
        End If

        If Li IsNot Nothing Then Process_Mi_Load(Li)
        If LM IsNot Nothing Then Process_MM_Load(LM)
        If LT IsNot Nothing Then Process_MT_Load(LT)
    End Sub

    ''' <summary>
    ''' 处理小箱的添加。
    ''' </summary>
    ''' <param name="Li"></param>
    ''' <remarks></remarks>
    Private Sub Process_Mi_Load(ByVal Li As ERP.t_Supplier_Manu_Lot_Item)
        If Not Li.IDExistAndFill(Li.f_SMLI_ID) Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Package_Not_Exist), , "选择包装")
            txtBox.Focus()
            Return
        End If

        ' DataTable.Select guards against the same package being loaded twice.
        If DirectCast(Me.fgBOX.DataSource, DataTable).Select("SMLI_ID=" & Li.f_SMLI_ID).Length > 0 Then
            MsgBox("此包已存在与表格。", , "选择包装")
            txtBox.Focus()
            Return
        End If

        Dim x = Li.Get_DIII_And_Everything
        ' A lot package whose record carries a positive SMM_ID or SMT_ID is refused here, so it
        ' can only be added through its outer box.
        If x.f_SMM_ID > 0 Or x.f_SMT_ID > 0 Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Must_Pick_Up_As_LI), , "选择包装")
            Return
        End If

        ' 获得收货时的Inv信息
        Dim t_Income As New ERP.t_DS_Item_Income(Li.f_DII_ID)
        ' Inventory details are looked up through the Part_Box_Definition of the Bu that received
        ' the income record.
        Dim t_Box_Basic = ERP.ERP_RALDATEC.RALDATEC.GetBu(t_Income.f_Bu_ID).Part_Box_Definition.Get_Box_Inv_Info(Li)

        If t_Box_Basic Is Nothing Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.No_WH_At_All))
            Return
        End If

        ' 检查在库的数量是否和me.item已有的Left_QTY一致
        If ERP.t_DS_Item_Income.Check_Box_Storage_Info_Oneness(t_Box_Basic) Then
            Dim Storage = t_Box_Basic.Get_Storage_Area

            Process_Mi_Load(x, t_Box_Basic.f_Left_Qty, Storage)
        End If
    End Sub

    ''' <summary>
    ''' Common row builder shared by all three box levels; it receives the remaining quantity and
    ''' current location already resolved by the caller.
    ''' </summary>
    Private Sub Process_Mi_Load(ByVal DIII As ERP.t_DS_Item_Income_Item, ByVal Left_Qty As Decimal, ByVal CurrentStorage As String)
        If DIII Is Nothing Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Invalid_Label), , "选择包装")
            txtBox.Focus()
            Return
        End If
        If DIII.f_WarehouseIn = False Then
            MsgBox("此包装尚未入库。", , "选择包装")
            txtBox.Focus()
            Return
        End If
        ' The first accepted row fixes xBu; a later row from another Bu is rejected, so one move
        ' never mixes Bu values.
        If xBu Is Nothing Then
            xBu = ERP.ERP_RALDATEC.RALDATEC.GetBu(DIII.f_Bu_ID)
        ElseIf Not xBu.ID = DIII.f_Bu_ID Then
            MsgBox("不同车间的物料不可同时运送入库。", , "物流入库")
            Return
        End If

        Dim dt = DirectCast(fgBOX.DataSource, DataTable)
        Dim dr As DataRow = dt.NewRow

        dr("包装形式") = DIII.f_Box_Name
        dr("SMT_ID") = DIII.f_SMT_ID
        dr("SMM_ID") = DIII.f_SMM_ID
        dr("SMLI_ID") = DIII.f_SMLI_ID
        dr("Bu_ID") = DIII.f_Bu_ID
        dr("车间") = DIII.objBu_ID.f_BU_Name
        dr("IV_ID") = DIII.f_IV_ID
        dr("图号") = DIII.objItem_ID.f_Item_DrawNo
        dr("名称") = DIII.objItem_ID.f_Item_Name
        dr("规格") = DIII.objItem_ID.f_Item_Spec2
        dr("版本") = DIII.objIV_ID.f_Item_Version
        dr("生产批次") = DIII.f_ManuLot
        dr("生产日期") = DIII.f_ManuDate
        dr("当下仓库位置") = CurrentStorage
        dr("No") = DIII.f_No
        dr("数量") = Left_Qty


        ' The suggested location comes from the item's storage info under the monthly-plan book
        ' type for this Bu.
        Dim StorageStr = ERP.t_Item_Storage.Get_Item_Storage_Info(DIII.f_Bu_ID, ERP.Ac_Book_Type.Ac_Book_Type_Month_Plan, DIII.f_Item_ID)
        dr("建议仓库位置") = StorageStr

        dt.Rows.Add(dr)
        Format_Box()
    End Sub

    ''' <summary>
    ''' 处理中箱的装载。
    ''' </summary>
    ''' <param name="LM"></param>
    ''' <remarks></remarks>
    Private Sub Process_MM_Load(ByVal LM As ERP.t_Supplier_Manu_Middle_Box)
        If Not LM.IDExistAndFill(LM.f_SMM_ID) Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Package_Not_Exist), , "选择包装")
            txtBox.Focus()
            Return
        End If

        If DirectCast(Me.fgBOX.DataSource, DataTable).Select("SMM_ID=" & LM.f_SMM_ID).Length > 0 Then
            MsgBox("此包已存在与表格。", , "选择包装")
            txtBox.Focus()
            Return
        End If

        Dim x = LM.Get_DIII_And_Everything
        ' A middle box that sits inside a top box is refused, so it must be loaded through the top
        ' box.
        If x.f_SMT_ID > 0 Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Must_Pick_Up_As_LI), , "选择包装")
            Return
        End If

        Dim t_Income As New ERP.t_DS_Item_Income(LM.f_DII_ID)
        Dim t_Box_Definition = ERP.ERP_RALDATEC.RALDATEC.GetBu(t_Income.f_Bu_ID).Part_Box_Definition
        Dim t_Box_Basic = t_Box_Definition.Get_Box_Inv_Info(LM)
        If t_Box_Basic Is Nothing Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.No_WH_At_All))
            Return
        End If

        If ERP.t_DS_Item_Income.Check_Box_Storage_Info_Oneness(t_Box_Basic) Then
            Dim Storage = t_Box_Basic.Get_Storage_Area

            Process_Mi_Load(x, t_Box_Basic.f_Left_Qty, Storage)
        End If
    End Sub

    ''' <summary>
    ''' 处理大箱的装载。
    ''' </summary>
    ''' <param name="LT"></param>
    ''' <remarks></remarks>
    Private Sub Process_MT_Load(ByVal LT As ERP.t_Supplier_Manu_Top_Box)
        If Not LT.IDExistAndFill(LT.f_SMT_ID) Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Package_Not_Exist), , "选择包装")
            txtBox.Focus()
            Return
        End If

        If DirectCast(Me.fgBOX.DataSource, DataTable).Select("SMT_ID=" & LT.f_SMT_ID).Length > 0 Then
            MsgBox("此包已存在与表格。", , "选择包装")
            txtBox.Focus()
            Return
        End If

        ' Top boxes have no outer box, so no nesting check is needed before reading their record.
        Dim x = LT.Get_DIII
        Dim t_Income As New ERP.t_DS_Item_Income(LT.f_DII_ID)
        Dim t_Box_Definition = ERP.ERP_RALDATEC.RALDATEC.GetBu(t_Income.f_Bu_ID).Part_Box_Definition
        Dim t_Box_Basic = t_Box_Definition.Get_Box_Inv_Info(LT)
        If t_Box_Basic Is Nothing Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.No_WH_At_All))
            Return
        End If
        If ERP.t_DS_Item_Income.Check_Box_Storage_Info_Oneness(t_Box_Basic) Then
            Dim Storage = t_Box_Basic.Get_Storage_Area

            Process_Mi_Load(x, t_Box_Basic.f_Left_Qty, Storage)
        End If
    End Sub

#End Region


#Region "Unloading Input"

    ''' <summary>
    ''' 处理移动。
    ''' </summary>
    ''' <param name="X"></param>
    ''' <remarks></remarks>
    Private Sub Process_Input_Unload(ByVal X As String)

        ' Unlike loading, storage-location and sub-location labels are also accepted here.
        Dim Li = ERP.RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        Dim LM = ERP.RaldatecBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        Dim LT = ERP.RaldatecBarcode.DeCode_Supplier_Manu_Top_Box(X)
        Dim IST = ERP.RaldatecBarcode.Decode_Item_Storage(X)
        Dim ISTS = ERP.RaldatecBarcode.Decode_Item_Storage_Sub(X)

        If Li Is Nothing And LM Is Nothing And LT Is Nothing And IST Is Nothing And ISTS Is Nothing Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Invalid_Label), , "选择包装")
            txtBox.Text = ""
            Return
        Else
            txtBox.Text = ""
        End If


        If Li IsNot Nothing Then Process_Mi_UnLoad(Li)
        If LM IsNot Nothing Then Process_MM_UnLoad(LM)
        If LT IsNot Nothing Then Process_MT_UnLoad(LT)

        ' Box labels only move the selection; a storage label is then applied to the selected row,
        ' and a full location wins over a sub-location.
        If IST IsNot Nothing Then Process_Ist_UnLoad(IST) Else If ISTS IsNot Nothing Then Process_SubIst_UnLoad(ISTS)
    End Sub

    Private Sub Process_Mi_UnLoad(ByVal Li As ERP.t_Supplier_Manu_Lot_Item)
        If Not Li.IDExistAndFill(Li.f_SMLI_ID) Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Invalid_Label), , "选择包装")
            txtBox.Focus()
            Return
        End If
        ' Selects the grid row whose SMLI_ID matches, so a following storage scan targets that
        ' package.
        C1_Common.CCommon.cfg_Locate_Row(fgBOX, "SMLI_ID", Li.IDValue)
    End Sub

    Private Sub Process_MM_UnLoad(ByVal LM As ERP.t_Supplier_Manu_Middle_Box)
        If Not LM.IDExistAndFill(LM.f_SMM_ID) Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Invalid_Label), , "选择包装")
            txtBox.Focus()
            Return
        End If
        C1_Common.CCommon.cfg_Locate_Row(fgBOX, "SMM_ID", LM.IDValue)
    End Sub

    Private Sub Process_MT_UnLoad(ByVal LT As ERP.t_Supplier_Manu_Top_Box)
        If Not LT.IDExistAndFill(LT.f_SMT_ID) Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Invalid_Label), , "选择包装")
            txtBox.Focus()
            Return
        End If
        C1_Common.CCommon.cfg_Locate_Row(fgBOX, "SMT_ID", LT.IDValue)
    End Sub

    Private Sub Process_Ist_UnLoad(ByVal Ist As ERP.t_Item_Storage)
        ' With no data row selected, the storage scan is ignored.
        If Me.fgBOX.Row = -1 OrElse Me.fgBOX.Row < fgBOX.Rows.Fixed Then Return

        If CInt(Me.fgBOX.Item(Me.fgBOX.Row, "Bu_ID")) <> Ist.f_Bu_ID Then
            MsgBox("警告，车间错误，来料车间标识与仓库位置的车间标识不符。")
            Return
        End If

        ' Unchecked, only the current row gets the location and Sub_Ist_ID is reset to 0. Checked,
        ' every row with the same IV_ID gets it.
        If cbSameItemSameSite.Checked = False Then
            Me.fgBOX(Me.fgBOX.Row, "Ist_ID") = Ist.f_IST_ID
            Me.fgBOX(Me.fgBOX.Row, "Sub_Ist_ID") = 0
            Me.fgBOX(Me.fgBOX.Row, "仓库位置") = Ist.Get_Full_Name
        Else
            Dim ivid = CType(Me.fgBOX.Item(Me.fgBOX.Row, "IV_ID"), Long)
            ' For example, if three rows share IV_ID 42, one scan assigns the same Ist_ID and name
            ' to all three.
            Dim lst = C1_Common.CCommon.cfg_Get_Rows(fgBOX, "IV_ID", ivid)
            For I = 0 To lst.Count - 1
                Dim r = lst.Item(I)
                r.Item("Ist_ID") = Ist.f_IST_ID
                r.Item("Sub_Ist_ID") = 0
                r.Item("仓库位置") = Ist.Get_Full_Name
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same as Process_Ist_UnLoad, but it also records the sub-location ID instead of 0.
    ''' </summary>
    Private Sub Process_SubIst_UnLoad(ByVal Ist As ERP.t_Item_Storage_Sub)
        If Me.fgBOX.Row = -1 Then Return

        If CInt(Me.fgBOX.Item(Me.fgBOX.Row, "Bu_ID")) <> Ist.f_Bu_ID Then
            MsgBox("警告，车间错误，来料车间标识与仓库位置的车间标识不符。")
            Return
        End If

        If cbSameItemSameSite.Checked = False Then
            Me.fgBOX(Me.fgBOX.Row, "Ist_ID") = Ist.f_Ist_ID
            Me.fgBOX(Me.fgBOX.Row, "Sub_Ist_ID") = Ist.f_Sub_Ist_ID

            Me.fgBOX(Me.fgBOX.Row, "仓库位置") = Ist.Get_Full_Name
        Else
            Dim ivid = CType(Me.fgBOX.Item(Me.fgBOX.Row, "IV_ID"), Long)
            Dim lst = C1_Common.CCommon.cfg_Get_Rows(fgBOX, "IV_ID", ivid)
            For I = 0 To lst.Count - 1
                Dim r = lst.Item(I)
                r.Item("Ist_ID") = Ist.f_Ist_ID
                r.Item("Sub_Ist_ID") = Ist.f_Sub_Ist_ID
                r.Item("仓库位置") = Ist.Get_Full_Name
            Next
        End If


    End Sub

#End Region


    Private Sub btnDeleteBox_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteBox.Click

        ' Deletion is possible only in the loading phase, because btnFinishLoad_Click disables
        ' this button.
        If Me.fgBOX.Row = -1 OrElse Me.fgBOX.Row < fgBOX.Rows.Fixed Then Return

        Try
            ' Any exception from RemoveItem is swallowed, so a failed delete leaves the grid
            ' unchanged without a message.
            Me.fgBOX.RemoveItem(Me.fgBOX.Row)
            txtBox.Focus()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        OK()

        ' The dialog closes only when every row was moved; if any row fails or has no destination,
        ' the form stays open.
        If DirectCast(fgBOX.DataSource, DataTable).Rows.Count = 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Moves each row that has a destination and is not yet finished, then removes the moved rows
    ''' from the table.
    ''' </summary>
    Sub OK()
        Dim dt = DirectCast(fgBOX.DataSource, DataTable)

        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

        Dim Result_List As New List(Of DataRow)

        For I = 0 To dt.Rows.Count - 1
            Dim dr = dt.Rows.Item(I)

            ' Rows without an IST_ID above 0 are skipped and stay in the grid for a later OK.
            If DataControl.DC.Isnull(dr.Item("Finished"), False) = False And DataControl.DC.Isnull(dr.Item("IST_ID"), 0) > 0 Then
                Dim R_SMT = CLng(dr.Item("SMT_ID"))
                Dim R_SMM = CLng(dr.Item("SMM_ID"))
                Dim R_SMLI = CLng(dr.Item("SMLI_ID"))
                Dim tmp = ERP.t_DS_Item_Income_Item.Get_DIII(R_SMLI, R_SMM, R_SMT)
                Dim Next_IST = CInt(dr.Item("IST_ID"))
                Dim Next_Sub_IST = CInt(dr.Item("Sub_Ist_ID"))
                Dim Result As Boolean

                ' The box level is chosen by the IDs: SMT_ID > 0 means top box, else SMM_ID <= 0
                ' means lot package, else middle box, e.g. SMT 0 and SMM 15 takes the middle-box
                ' branch.
                If R_SMT > 0 Then
                    Dim LT As New ERP.t_Supplier_Manu_Top_Box(R_SMT)
                    Dim x As New ERP.t_DS_Item_Income(LT.f_DII_ID)
                    Dim bu = ERP.ERP_RALDATEC.RALDATEC.GetBu(x.f_Bu_ID).Part_Box_Definition
                    Dim y = bu.Get_Box_Inv_Info(LT)

                    Result = ERP.t_DS_Item_Income.op_Logis_Move(bu, y, Next_IST, Next_Sub_IST)

                ElseIf R_SMM <= 0 Then
                    Dim m = New ERP.t_Supplier_Manu_Lot_Item(R_SMLI)
                    Dim x = New ERP.t_DS_Item_Income(m.f_DII_ID)
                    Dim bu = ERP.ERP_RALDATEC.RALDATEC.GetBu(x.f_Bu_ID).Part_Box_Definition
                    Dim y = bu.Get_Box_Inv_Info(m)
                    Result = ERP.t_DS_Item_Income.op_Logis_Move(bu, y, Next_IST, Next_Sub_IST)
                Else
                    Dim LM As New ERP.t_Supplier_Manu_Middle_Box(R_SMM)
                    Dim x As New ERP.t_DS_Item_Income(LM.f_DII_ID)
                    Dim bu = ERP.ERP_RALDATEC.RALDATEC.GetBu(x.f_Bu_ID).Part_Box_Definition
                    Dim y = bu.Get_Box_Inv_Info(LM)
                    Result = ERP.t_DS_Item_Income.op_Logis_Move(bu, y, Next_IST, Next_Sub_IST)
                End If

                If Result Then
                    ' Marking Finished keeps the row from being moved again if removal were
                    ' skipped.
                    dr.Item("Finished") = True
                    Result_List.Add(dr)
                Else
                    ' Row numbers are 1-based positions in the table at this call, e.g. index 0
                    ' reports row 1.
                    MsgBox("第" & (I + 1) & "行，未能移库。", , "物流系统")
                End If
            End If
        Next

        ' Removal happens after the loop because removing inside the indexed loop would shift the
        ' remaining rows.
        For I = 0 To Result_List.Count - 1
            dt.Rows.Remove(Result_List.Item(I))
        Next

    End Sub
    
    Private Sub btnOKAndContinue_Click(sender As System.Object, e As System.EventArgs) Handles btnOKAndContinue.Click
        OK()

        If DirectCast(fgBOX.DataSource, DataTable).Rows.Count = 0 Then
            ' Retry instead of OK tells the caller the user chose to continue.
            Me.DialogResult = Windows.Forms.DialogResult.Retry
        End If
    End Sub

    ''' <summary>
    ''' Shows the result form for the Bu and send record built earlier, and returns Cancel if either
    ''' is missing.
    ''' </summary>
    Public Function Get_Result_Ac() As Windows.Forms.DialogResult
        If xBu Is Nothing Then Return Windows.Forms.DialogResult.Cancel
        If send Is Nothing Then Return Windows.Forms.DialogResult.Cancel

        Dim frm As New frmShowToWarehouseResult(xBu, send)
        Return frm.ShowDialog
    End Function

    Private Sub btnReturn_Click(sender As Object, e As EventArgs) Handles btnReturn.Click
        txtBox.Focus()
        ' Simulates Enter in txtBox, so its KeyPress handler processes the current text as a scan.
        SendKeys.Send("{Enter}")
    End Sub

    Private Sub frmToWarehouse_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        txtBox.Focus()
    End Sub

    ''' <summary>
    ''' In the unloading phase, keys typed while the grid has focus build up in Scan until Enter, so
    ''' scanning works without returning focus to txtBox.
    ''' </summary>
    Private Sub fgBOX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles fgBOX.KeyPress
        If IsUnloading() Then
            If e.KeyChar = ChrW(Keys.Return) Then
                Process_Input_Unload(Scan)
                Scan = ""
            Else
                Scan &= e.KeyChar
            End If
        End If
    End Sub

    Private Sub frmMoveLocation_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        txtBox.Focus()
    End Sub

    ''' <summary>
    ''' Buffer for scanner characters received by fgBOX_KeyPress; it is emptied after each Enter.
    ''' </summary>
    Dim Scan As String = ""
End Class
