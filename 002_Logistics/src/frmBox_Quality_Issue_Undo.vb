' A scanning form that collects sealed packages into a grid and then clears their seal. Each
' barcode entered in txtBox is tried as a lot item, a middle box and a top box. Each decoded
' package passes checks before Process_Mi_Load adds one row: it must exist, must not already be in
' the grid, must not sit inside an outer box, must be frozen, must be warehoused, and must share a
' Bu with earlier rows. The grid's table and the xBu field are the shared state. Ini_Table must
' build the table before any scan, and btnOK then calls op_Logis_Freeze_Undo for every row.
Imports ERP
Imports SHB_Supplier_Service
Imports DataControl.DC

Public Class frmBox_Quality_Issue_Undo
    ''' <summary>
    ''' Holds the Bu of the first row added. Every later row must have the same ID. It goes back to
    ''' Nothing when the delete button empties the grid.
    ''' </summary>
    Dim xBu As Bu = Nothing
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Call Ini_Table()
    End Sub

    Sub Ini_Table()
        ' Top 0 returns only the schema. The '' and 0 aliases create empty columns that
        ' Process_Mi_Load fills by name, so these aliases must match the row(...) keys used there.
        Dim tb As DataTable = GetTable("Select Top 0 Box_Name as 包装形式,SMT_ID,SMM_ID,SMLI_ID,Bu_ID,''As 车间,Item_ID,IV_ID,'' As 图号,'' As 名称, '' As 规格,'' As 版本, LotID,ManuLot As 生产批次,'' As 入库批次, No, Box_Qty As 数量,0 As Ist_ID, 0 As Sub_Ist_ID From DS_Item_Income_Item ", True)
        Me.fgBOX.DataSource = tb
        Format_Box()
    End Sub
    Private Sub Format_Box()
        ' The ID columns stay in the table even though they are hidden. The duplicate checks and
        ' btnOK read them.
        C1_Common.CCommon.cfg_Hide_Columns(Me.fgBOX, "Bu_ID,SMLI_ID,SMM_ID,SMT_ID,IV_ID,LotID,Ist_ID,Sub_Ist_ID", False)
        C1_Common.CCommon.cfg_Hide_Columns(Me.fgBOX, "生产日期", False)
        ' This mask adds group separators, keeps at least one integer digit and shows up to four
        ' decimals. For example, 1234.5 shows as 1,234.5 and 0 shows as 0.
        C1_Common.CCommon.cfg_Format_Columns(Me.fgBOX, "数量", "###,###,###,###,###,##0." & New String("#", 4))
        Me.fgBOX.AutoSizeCols()
    End Sub

    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBox.KeyPress
        ' Chr(13) is the Enter key, which completes a scan.
        If e.KeyChar = Chr(13) Then
            Dim X As String = txtBox.Text.Trim
            Process_Input_Load(X)
        End If
    End Sub

    Private Sub Process_Input_Load(ByVal X As String)
        ' All three decoders run on the same text. If more than one of them returns an object,
        ' each matching load runs in turn.
        Dim Mi As t_Supplier_Manu_Lot_Item = ShbBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        Dim MM As t_Supplier_Manu_Middle_Box = ShbBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        Dim MT As t_Supplier_Manu_Top_Box = ShbBarcode.DeCode_Supplier_Manu_Top_Box(X)
        If Mi Is Nothing And MM Is Nothing And MT Is Nothing Then
            Call MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Get_Label_Err_Box_Fake), MsgBoxStyle.OkOnly, "发货选择包装")
            Me.txtBox.Text = ""
            Exit Sub
        End If
        ' The box is cleared before the checks, so the next scan starts empty even when a check
        ' below rejects this one.
        Me.txtBox.Text = ""
        If Mi IsNot Nothing Then
            Call Process_Mi_Load(Mi)
        End If
        If MM IsNot Nothing Then
            Call Process_MM_Load(MM)
        End If
        If MT IsNot Nothing Then
            Call Process_MT_Load(MT)
        End If
    End Sub
    Private Sub Process_Mi_Load(ByVal Li As t_Supplier_Manu_Lot_Item)
        If Li.IDExistAndFill(Li.f_SMLI_ID) = False Then
            Call MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Get_Label_Err_Box_Non_Exist), MsgBoxStyle.OkOnly, "选择包装")
            Me.txtBox.Focus()
            Exit Sub
        End If
        ' SMLI_ID is numeric, so it is put into the Select filter without quotes.
        If CType(Me.fgBOX.DataSource, DataTable).Select("SMLI_ID=" & Li.f_SMLI_ID).Length > 0 Then
            Call MsgBox("此包已存在与表格。", MsgBoxStyle.OkOnly, "选择包装")
            Me.txtBox.Focus()
            Exit Sub
        End If
        Dim xDIII As t_DS_Item_Income_Item = Li.Get_DIII_And_Everything
        ' A lot item that already belongs to a middle or top box is refused, so it can only reach
        ' the grid through its outer box.
        If xDIII.f_SMM_ID > 0 Or xDIII.f_SMT_ID > 0 Then
            Call MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Get_Masagara), MsgBoxStyle.OkOnly, "选择包装")
            Exit Sub
        End If
        Dim DII As New t_DS_Item_Income(Li.f_DII_ID)
        ' The Bu taken from the income header chooses the box definition. That definition reports
        ' the frozen flag and the remaining quantity used below.
        Dim xBox As t_Bu_Part_Box_Basic = ERP_SHB.SHB.GetBu(DII.f_Bu_ID).Part_Box_Definition.Get_Box_Inv_Info(Li)
        If xBox.f_Freezed = False Then
            Call MsgBox("并没有封存")
            Exit Sub
        End If
        ' This calls the overload that builds the row, passing the box's remaining quantity rather
        ' than a quantity stored on the item.
        Call Process_Mi_Load(xDIII, xBox.f_Left_Qty)
    End Sub
    ''' <summary>
    ''' Every box type ends up here. This method makes the final null, warehouse and Bu checks and
    ''' then appends one row.
    ''' </summary>
    Private Sub Process_Mi_Load(ByVal DIII As t_DS_Item_Income_Item, ByVal Left_Qty As Decimal)
        If DIII Is Nothing Then
            Call MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Get_Label_Err_Box_Fake), MsgBoxStyle.OkOnly, "选择包装")
            Me.txtBox.Focus()
            Exit Sub
        End If
        If DIII.f_WarehouseIn = False Then
            Call MsgBox("此包装尚未入库。", MsgBoxStyle.OkOnly, "选择包装")
            Me.txtBox.Focus()
            Exit Sub
        End If
        ' The first accepted row fixes xBu. For example, if the first row has Bu_ID 3, a later
        ' package with Bu_ID 5 is refused and the grid keeps only Bu 3 rows.
        If xBu Is Nothing Then
            xBu = ERP_SHB.SHB.GetBu(DIII.f_Bu_ID)
        Else
            If xBu.ID <> DIII.f_Bu_ID Then
                Call MsgBox("不同车间的物料不可同时运送入库。", MsgBoxStyle.OkOnly, "物流入库")
                Exit Sub
            End If
        End If
        ' The data source is the table created in Ini_Table. Adding a row to it updates fgBOX
        ' directly.
        Dim tb As DataTable = Me.fgBOX.DataSource
        Dim row As DataRow = tb.NewRow
        row("包装形式") = DIII.f_Box_Name
        row("SMT_ID") = DIII.f_SMT_ID
        row("SMM_ID") = DIII.f_SMM_ID
        row("SMLI_ID") = DIII.f_SMLI_ID
        row("Bu_ID") = DIII.f_Bu_ID
        row("车间") = DIII.objBu_ID.f_BU_Name
        row("Item_ID") = DIII.f_Item_ID
        row("IV_ID") = DIII.f_IV_ID
        row("图号") = DIII.objItem_ID.f_Item_DrawNo
        row("名称") = DIII.objItem_ID.f_Item_Name
        row("规格") = DIII.objItem_ID.f_Item_Spec2
        row("版本") = DIII.objIV_ID.f_Item_Version
        row("生产批次") = DIII.f_ManuLot
        row("入库批次") = DIII.objLotID.f_LotNo
        row("No") = DIII.f_No
        row("数量") = Left_Qty
        tb.Rows.Add(row)
        ' Formatting runs again so the hidden columns and the column widths also apply to the new
        ' row.
        Call Format_Box()
    End Sub

    Private Sub Process_MM_Load(ByVal LM As t_Supplier_Manu_Middle_Box)
        '检查中箱是否存在
        If LM.IDExistAndFill(LM.f_SMM_ID) = False Then
            Call MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Get_Label_Err_Box_Non_Exist), MsgBoxStyle.OkOnly, "选择包装")
            Me.txtBox.Focus()
            Exit Sub
        End If
        '检查是否在grid内
        If CType(Me.fgBOX.DataSource, DataTable).Select("SMM_ID=" & LM.f_SMM_ID).Length > 0 Then
            Call MsgBox("此包已存在与表格。", MsgBoxStyle.OkOnly, "选择包装")
            Me.txtBox.Focus()
            Exit Sub
        End If
        '检查中箱是否已装入大箱
        Dim xDIII As t_DS_Item_Income_Item = LM.Get_DIII_And_Everything
        ' A middle box already packed into a top box is refused, so the top box has to be scanned
        ' instead.
        If xDIII.f_SMT_ID > 0 Then
            Call MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Get_Masagara), MsgBoxStyle.OkOnly, "选择包装")
            Exit Sub
        End If
        Dim DII As New t_DS_Item_Income(LM.f_DII_ID)
        Dim xBox As t_Bu_Part_Box_Middle = ERP_SHB.SHB.GetBu(DII.f_Bu_ID).Part_Box_Definition.Get_Box_Inv_Info(LM)
        If xBox.f_Freezed = False Then
            Call MsgBox("并没有封存")
            Exit Sub
        End If
        Call Process_Mi_Load(xDIII, xBox.f_Left_Qty)
    End Sub

    Private Sub Process_MT_Load(ByVal LT As t_Supplier_Manu_Top_Box)
        '检查大箱是否真的存在
        If LT.IDExistAndFill(LT.f_SMT_ID) = False Then
            Call MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Get_Label_Err_Box_Non_Exist), MsgBoxStyle.OkOnly, "选择包装")
            Me.txtBox.Focus()
            Exit Sub
        End If
        '检查是否已经在grid中
        If CType(Me.fgBOX.DataSource, DataTable).Select("SMT_ID=" & LT.f_SMT_ID).Length > 0 Then
            Call MsgBox("此包已存在与表格。", MsgBoxStyle.OkOnly, "选择包装")
            Me.txtBox.Focus()
            Exit Sub
        End If
        ' A top box is the outermost level, so it needs no containment check. It uses Get_DIII
        ' instead of Get_DIII_And_Everything.
        Dim xDIII As t_DS_Item_Income_Item = LT.Get_DIII
        Dim DII As New t_DS_Item_Income(LT.f_DII_ID)
        Dim xBox As t_Bu_Part_Box_Top = ERP_SHB.SHB.GetBu(DII.f_Bu_ID).Part_Box_Definition.Get_Box_Inv_Info(LT)
        If xBox.f_Freezed = False Then
            Call MsgBox("并没有封存")
            Exit Sub
        End If
        Call Process_Mi_Load(xDIII, xBox.f_Left_Qty)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim tb As DataTable = Me.fgBOX.DataSource
        If tb Is Nothing Then Exit Sub
        If tb.Rows.Count = 0 Then Exit Sub
        ' Each row is reloaded from its stored IDs, and its box inventory is fetched again before
        ' the undo runs.
        For i As Integer = 0 To tb.Rows.Count - 1
            Dim row As DataRow = tb.Rows(i)
            Dim SMT_ID As Int64 = row("SMT_ID")
            Dim SMM_ID As Int64 = row("SMM_ID")
            Dim SMLI_ID As Int64 = row("SMLI_ID")
            Dim DIII As ERP.t_DS_Item_Income_Item = ERP.t_DS_Item_Income_Item.Get_DIII(SMLI_ID, SMM_ID, SMT_ID)
            ' The row type is found from the outermost non-zero ID. For example, SMT_ID 12 with
            ' SMM_ID 0 is a top box, and SMT_ID 0 with SMM_ID 7 is a middle box.
            If SMT_ID > 0 Then
                Dim Box_Top As New t_Supplier_Manu_Top_Box(SMT_ID)
                Dim DII As New t_DS_Item_Income(Box_Top.f_DII_ID)
                Dim BPBD As ERP.t_Bu_Part_Box_Definition = ERP_SHB.SHB.GetBu(DII.f_Bu_ID).Part_Box_Definition
                Dim xBox As t_Bu_Part_Box_Top = BPBD.Get_Box_Inv_Info(Box_Top)
                ERP.t_DS_Item_Income.op_Logis_Freeze_Undo(BPBD, xBox)
            ElseIf SMM_ID > 0 Then
                Dim Box_Middle As New t_Supplier_Manu_Middle_Box(SMM_ID)
                Dim DII As New t_DS_Item_Income(Box_Middle.f_DII_ID)
                Dim BPBD As ERP.t_Bu_Part_Box_Definition = ERP_SHB.SHB.GetBu(DII.f_Bu_ID).Part_Box_Definition
                Dim xBox As t_Bu_Part_Box_Middle = BPBD.Get_Box_Inv_Info(Box_Middle)
                ERP.t_DS_Item_Income.op_Logis_Freeze_Undo(BPBD, xBox)
            ElseIf SMM_ID <= 0 Then
                Dim Box_Lot As New t_Supplier_Manu_Lot_Item(SMLI_ID)
                Dim DII As New t_DS_Item_Income(Box_Lot.f_DII_ID)
                Dim BPBD As ERP.t_Bu_Part_Box_Definition = ERP_SHB.SHB.GetBu(DII.f_Bu_ID).Part_Box_Definition
                Dim xBox As t_Bu_Part_Box_Basic = BPBD.Get_Box_Inv_Info(Box_Lot)
                ERP.t_DS_Item_Income.op_Logis_Freeze_Undo(BPBD, xBox)
            End If
        Next
        Call MsgBox("封存解除Ok")
        ' Setting DialogResult closes the form when it was shown with ShowDialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnDeleteBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteBox.Click
        ' Row -1 means nothing is selected. Rows below Rows.Fixed are header rows and cannot be
        ' removed.
        If Me.fgBOX.Row <> -1 Then
            If Me.fgBOX.Row >= Me.fgBOX.Rows.Fixed Then
                Try
                    Me.fgBOX.RemoveItem(Me.fgBOX.Row)
                    ' Once only header rows remain, xBu is cleared so the next scan can come from
                    ' any Bu.
                    If Me.fgBOX.Rows.Count <= Me.fgBOX.Rows.Fixed Then xBu = Nothing
                    Me.txtBox.Focus()
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
End Class
