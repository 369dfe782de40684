' Builds a scan-to-freeze screen for packaging labels. A barcode typed or scanned into txtBox is
' decoded as a lot-item package, a middle box or a top box. Each decoded label is checked and then
' added to an empty-schema DataTable bound to fgBOX, with its remaining quantity. The field xBu
' keeps all rows in one workshop. btnOK then freezes each listed box through its workshop's box
' definition and closes the dialog with OK.
Imports DataControl.DC
Imports ERP
Imports ERP.t_Bu_Part_Box_Definition
Imports C1_Common.CCommon

Public Class frmBox_Quality_Issue
    ''' <summary>
    ''' Workshop shared by every row currently in the grid; Process_Mi_Load sets it and checks it,
    ''' and nothing else changes it.
    ''' </summary>
    Dim xBu As ERP.Bu = Nothing

    Sub New()
        InitializeComponent()
        ' The grid must be bound to the empty table here, before any scan, because the duplicate
        ' checks and row insertion cast fgBOX.DataSource to DataTable.
        Ini_Table()
    End Sub

    Sub Ini_Table()
        Dim XT As DataTable
        ' Top 0 returns no rows, only the column layout; the literal placeholders ('' and 0)
        ' create display and ID columns that are filled per scan rather than from this query.
        XT = GetTable("Select Top 0 Box_Name as 包装形式,SMT_ID,SMM_ID,SMLI_ID,Bu_ID,''As 车间,Item_ID,IV_ID,'' As 图号,'' As 名称, '' As 规格,'' As 版本, LotID,ManuLot As 生产批次,'' As 入库批次, No, Box_Qty As 数量,0 As Ist_ID, 0 As Sub_Ist_ID From DS_Item_Income_Item ", True)
        Me.fgBOX.DataSource = XT
        Format_Box()

    End Sub
    Private Sub Format_Box()
        ' ID columns stay in the table for the duplicate filters and for btnOK, but are hidden
        ' from the user.
        cfg_Hide_Columns(fgBOX, "Bu_ID,SMLI_ID,SMM_ID,SMT_ID,IV_ID,LotID,Ist_ID,Sub_Ist_ID", False)
        cfg_Hide_Columns(fgBOX, "生产日期", False)
        cfg_Format_Columns(fgBOX, "数量", "###,###,###,###,###,##0.####")

        fgBOX.AutoSizeCols()
    End Sub

    Private Sub txtBox_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtBox.KeyPress
        ' Enter arrives as character 13, which equals Keys.Enter, so the scan is processed only
        ' once the whole barcode is in.
        If AscW(e.KeyChar) = Keys.Enter Then
            Dim XBox As String = txtBox.Text.Trim
            Process_Input_Load(XBox)
        End If
    End Sub
    Private Sub Process_Input_Load(X As String)
        ' Each decoder returns Nothing when the text is not its label type; every non-Nothing
        ' result is processed below.
        Dim Li As t_Supplier_Manu_Lot_Item = ERP.RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        Dim LM As t_Supplier_Manu_Middle_Box = ERP.RaldatecBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        Dim LT As t_Supplier_Manu_Top_Box = ERP.RaldatecBarcode.DeCode_Supplier_Manu_Top_Box(X)

        If Li Is Nothing And LM Is Nothing And LT Is Nothing Then
            MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.不是合法包装标签), , "发货选择包装") : Me.txtBox.Text = "" : Exit Sub
        End If

        ' Cleared before processing so the next scan starts from an empty box even when a later
        ' check refuses this one.
        Me.txtBox.Text = ""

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


    Private Sub Process_Mi_Load(Li As t_Supplier_Manu_Lot_Item)
        If Not Li.IDExistAndFill(Li.f_SMLI_ID) Then
            MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.未登记的包装标签), , "选择包装")
            Me.txtBox.Focus() : Exit Sub
        End If

        ' The filter is built from the numeric ID, so scanning the same package twice matches its
        ' existing row and is refused.
        If CType(Me.fgBOX.DataSource, DataTable).Select("SMLI_ID=" & Li.f_SMLI_ID).Length > 0 Then
            MsgBox("此包已存在与表格。", , "选择包装")
            Me.txtBox.Focus() : Exit Sub
        End If

        Dim xDIII As t_DS_Item_Income_Item = Li.Get_DIII_And_Everything
        ' A lot item whose record has a middle or top box ID greater than zero sits inside a
        ' larger box and is refused.
        If xDIII.f_SMM_ID > 0 Or xDIII.f_SMT_ID > 0 Then
            MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.不是最小包装), , "选择包装") : Exit Sub
        End If

        Dim xDII As New t_DS_Item_Income(Li.f_DII_ID)
        ' Remaining quantity and the frozen flag come from the box definition of the workshop
        ' named on the income header.
        Dim xCars As t_Bu_Part_Box_Basic = ERP_RALDATEC.RALDATEC.GetBu(xDII.f_Bu_ID).Part_Box_Definition.Get_Box_Inv_Info(Li)
        If xCars.f_Freezed Then MsgBox("已经封存") : Exit Sub

        ' Continues in the shared overload, which applies the warehouse and workshop checks and
        ' inserts the row.
        Process_Mi_Load(xDIII, xCars.f_Left_Qty)


    End Sub
    Private Sub Process_Mi_Load(DIII As t_DS_Item_Income_Item, Left_Qty As Decimal)
        ' Reached by all three box levels, so these checks apply whatever label was scanned.
        If DIII Is Nothing Then MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.不是合法包装标签), , "选择包装") : Me.txtBox.Focus() : Exit Sub
        If Not DIII.f_WarehouseIn Then MsgBox("此包装尚未入库。", , "选择包装") : Me.txtBox.Focus() : Exit Sub

        ' The first package accepted into an empty grid fixes xBu. Later packages from any other
        ' workshop are refused.
        If xBu Is Nothing OrElse Me.fgBOX.Rows.Count <= Me.fgBOX.Rows.Fixed Then
            ' Rows.Count <= Rows.Fixed means only header rows remain, so after every row is
            ' deleted the next package may come from a different workshop.
            xBu = ERP_RALDATEC.RALDATEC.GetBu(DIII.f_Bu_ID)
        ElseIf xBu.ID <> DIII.f_Bu_ID Then
            MsgBox("不同车间的物料不可同时运送入库。", , "物流入库")
            Exit Sub
        End If

        Dim DT As DataTable = Me.fgBOX.DataSource
        Dim Dr As DataRow = DT.NewRow

        Dr("包装形式") = DIII.f_Box_Name
        Dr("SMT_ID") = DIII.f_SMT_ID
        Dr("SMM_ID") = DIII.f_SMM_ID
        Dr("SMLI_ID") = DIII.f_SMLI_ID
        Dr("Bu_ID") = DIII.f_Bu_ID
        Dr("车间") = DIII.objBu_ID.f_BU_Name
        Dr("Item_ID") = DIII.f_Item_ID
        Dr("IV_ID") = DIII.f_IV_ID
        Dr("图号") = DIII.objItem_ID.f_Item_DrawNo
        Dr("名称") = DIII.objItem_ID.f_Item_Name
        Dr("规格") = DIII.objItem_ID.f_Item_Spec2
        Dr("版本") = DIII.objIV_ID.f_Item_Version
        Dr("生产批次") = DIII.f_ManuLot
        Dr("入库批次") = DIII.objLotID.f_LotNo

        Dr("No") = DIII.f_No
        ' The quantity shown is what is left in the box, not the packed quantity.
        Dr("数量") = Left_Qty


        ' Adding to the bound table makes the row appear in fgBOX; Format_Box is run again so the
        ' new values resize the columns.
        DT.Rows.Add(Dr)

        Format_Box()

    End Sub
    Private Sub Process_MM_Load(LM As t_Supplier_Manu_Middle_Box)
        If Not LM.IDExistAndFill(LM.f_SMM_ID) Then
            MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.未登记的包装标签), , "选择包装")
            Me.txtBox.Focus() : Exit Sub
        End If

        If CType(Me.fgBOX.DataSource, DataTable).Select("SMM_ID=" & LM.f_SMM_ID).Length > 0 Then
            MsgBox("此包已存在与表格。", , "选择包装")
            Me.txtBox.Focus() : Exit Sub
        End If


        Dim xDIII As t_DS_Item_Income_Item = LM.Get_DIII_And_Everything
        ' A middle box is refused only when it sits inside a top box.
        If xDIII.f_SMT_ID > 0 Then
            MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.不是最小包装), , "选择包装") : Exit Sub
        End If

        Dim xDII As New t_DS_Item_Income(LM.f_DII_ID)
        Dim xCars As t_Bu_Part_Box_Middle = ERP_RALDATEC.RALDATEC.GetBu(xDII.f_Bu_ID).Part_Box_Definition.Get_Box_Inv_Info(LM)
        If xCars.f_Freezed Then MsgBox("已经封存") : Exit Sub

        Process_Mi_Load(xDIII, xCars.f_Left_Qty)


    End Sub
    Private Sub Process_MT_Load(LT As t_Supplier_Manu_Top_Box)
        If Not LT.IDExistAndFill(LT.f_SMT_ID) Then
            MsgBox(Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.未登记的包装标签), , "选择包装")
            Me.txtBox.Focus() : Exit Sub
        End If

        If CType(Me.fgBOX.DataSource, DataTable).Select("SMT_ID=" & LT.f_SMT_ID).Length > 0 Then
            MsgBox("此包已存在与表格。", , "选择包装")
            Me.txtBox.Focus() : Exit Sub
        End If

        ' A top box has no enclosing-box check.
        Dim xDIII As t_DS_Item_Income_Item = LT.Get_DIII
        Dim xDII As New t_DS_Item_Income(LT.f_DII_ID)
        Dim xCars As t_Bu_Part_Box_Top = ERP_RALDATEC.RALDATEC.GetBu(xDII.f_Bu_ID).Part_Box_Definition.Get_Box_Inv_Info(LT)
        If xCars.f_Freezed Then MsgBox("已经封存") : Exit Sub

        Process_Mi_Load(xDIII, xCars.f_Left_Qty)

    End Sub


    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Dim XT As DataTable = Me.fgBOX.DataSource
        If XT Is Nothing Then Exit Sub
        If XT.Rows.Count = 0 Then Exit Sub

        For Ix As Integer = 0 To XT.Rows.Count - 1
            With XT.Rows(Ix)
                ' The ID columns decide the box level. For example, SMT_ID 0 with SMM_ID 7 skips
                ' the first two branches and freezes middle box 7. SMT_ID above 0 always wins.
                Dim SMT_ID As Long = .Item("SMT_ID")
                Dim SMM_ID As Long = .Item("SMM_ID")
                Dim i As Long = .Item("SMLI_ID")

                Dim xDIII As t_DS_Item_Income_Item = t_DS_Item_Income_Item.Get_DIII(i, SMM_ID, SMT_ID)

                If SMT_ID > 0 Then
                    Dim LT As New t_Supplier_Manu_Top_Box(SMT_ID)

                    Dim xDII As New t_DS_Item_Income(LT.f_DII_ID)
                    Dim objBuPartDefi As t_Bu_Part_Box_Definition = ERP_RALDATEC.RALDATEC.GetBu(xDII.f_Bu_ID).Part_Box_Definition
                    Dim xCars As t_Bu_Part_Box_Top = objBuPartDefi.Get_Box_Inv_Info(LT)
                    ' The definition and the box info are both looked up again at confirm time,
                    ' rather than taken from the scan, so the freeze acts on current inventory
                    ' data.
                    Call t_DS_Item_Income.op_Logis_Freeze(objBuPartDefi, xCars)
                ElseIf SMM_ID <= 0 Then
                    Dim Li As New t_Supplier_Manu_Lot_Item(i)
                    Dim xDII As New t_DS_Item_Income(Li.f_DII_ID)
                    Dim objBuPartDefi As t_Bu_Part_Box_Definition = ERP_RALDATEC.RALDATEC.GetBu(xDII.f_Bu_ID).Part_Box_Definition
                    Dim xCars As t_Bu_Part_Box_Basic = objBuPartDefi.Get_Box_Inv_Info(Li)
                    Call t_DS_Item_Income.op_Logis_Freeze(objBuPartDefi, xCars)
                Else
                    Dim LM As New t_Supplier_Manu_Middle_Box(SMM_ID)
                    Dim xDII As New t_DS_Item_Income(LM.f_DII_ID)
                    Dim objBuPartDefi As t_Bu_Part_Box_Definition = ERP_RALDATEC.RALDATEC.GetBu(xDII.f_Bu_ID).Part_Box_Definition
                    Dim xCars As t_Bu_Part_Box_Middle = objBuPartDefi.Get_Box_Inv_Info(LM)
                    Call t_DS_Item_Income.op_Logis_Freeze(objBuPartDefi, xCars)
                End If
            End With
        Next
        MsgBox("封存Ok")
        ' Setting DialogResult on a form shown with ShowDialog closes it and reports OK to the
        ' caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnDeleteBox_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteBox.Click
        If Me.fgBOX.Row = -1 Then Exit Sub
        ' Row is -1 with no selection; lower indices are header rows, which must not be removed.
        If Me.fgBOX.Row < Me.fgBOX.Rows.Fixed Then Exit Sub
        Try
            Me.fgBOX.RemoveItem(Me.fgBOX.Row)
            Me.txtBox.Focus()
        Catch ex As Exception

        End Try
    End Sub

End Class
