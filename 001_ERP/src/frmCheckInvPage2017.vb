' Records a stock count for one business unit and ledger type (Ac). The first constructor creates
' a new t_CheckInventory header, and the second reopens an existing one. A scan or a pick dialog
' loads either theIV or thePS, and each load clears the other. The load fills the read-only fields
' and, when Wa is set, shows book stock in fgInv and fgLotNo. Quantity is entered as packages ×
' per-package plus loose pieces, and btnSaveRec inserts a t_CheckInventoryItem under theCI and
' reloads fgCI. Rows in fgCI can then be flagged deleted or have a lot label printed, and Ac
' decides which branch runs in the scan, pick and save handlers.
Imports System.Windows.Forms
Imports DataControl
Imports C1_Common
Imports C1.Win.C1FlexGrid
Public Class frmCheckInvPage2017
    ''' <summary>
    ''' The first constructor always sets Wa, while the second sets Wa only when the record has a
    ''' warehouse ID and is the only place Wc is set. The stock grids in Load_IV and Load_PS are
    ''' filled only while Wa is not Nothing.
    ''' </summary>
    Dim Wa As WareHouse
    Dim Wc As Wc
    Dim B As Bu
    Dim Ac As Ac_Book_Type
    ''' <summary>
    ''' The count header that every saved item points to through f_CI_ID. Both constructors set it
    ''' before any item can be loaded or saved.
    ''' </summary>
    Dim theCI As t_CheckInventory
    ''' <summary>
    ''' After a load, at most one of theIV and thePS is set, because Load_IV clears thePS and
    ''' Load_PS clears theIV. The save branches read whichever one their ledger type needs.
    ''' </summary>
    Dim theIV As t_Item_Version
    Dim thePS As t_Ps_Version

    ''' <summary>
    ''' Both other constructors chain here first, so the controls exist before they write into them.
    ''' </summary>
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
    ''' <summary>
    ''' Starts a new count: the header row is inserted as soon as the form is constructed, even if
    ''' nothing is counted afterwards. Load_Basic_Ist runs last because its query needs B and Ac.
    ''' </summary>
    Public Sub New(ByVal iWa As WareHouse, ByVal iBu As Bu, ByVal iAc As Ac_Book_Type)
        Me.New()
        Wa = iWa
        B = iBu
        Ac = iAc
        '
        txtWarehouse.Text = Wa.Name
        txtBu.Text = B.Name
        txtAcType.Text = Ac.ToString
        txtExer.Text = theRole.HR_Name

        '生成盘存记录
        theCI = New t_CheckInventory
        theCI.f_Ac_Type = Ac
        theCI.f_Warehouse_ID = Wa.ID
        theCI.f_Bu_ID = B.ID
        theCI.f_Editor = theRole.HR_ID
        theCI.f_Editor_name = theRole.HR_Name
        theCI.f_Insert_Time = DC.Get_Db_Now()
        ' Items saved later take theCI.IDValue as their CI_ID, so the header must be inserted
        ' before any save.
        theCI.Insert()

        Load_Basic_Ist()
    End Sub
    ''' <summary>
    ''' Reopens an existing count. Warehouse and production line are looked up only when their IDs
    ''' are positive, and the title shows the record's ID and name. Load_CII lists the items already
    ''' counted before the storage list is filled.
    ''' </summary>
    Public Sub New(ByVal Ci As t_CheckInventory)
        Me.New()
        theCI = Ci
        If Ci.f_Warehouse_ID > 0 Then
            Wa = RALDATEC.GetWarehouse(Ci.f_Warehouse_ID)
        End If
        If Ci.f_WC_ID > 0 Then
            Wc = RALDATEC.GetWc(Ci.f_WC_ID)
        End If
        B = RALDATEC.GetBu(Ci.f_Bu_ID)
        ' Turns the stored ledger type back into the enum; the first constructor saved Ac into
        ' this same field.
        Ac = CType(Ci.f_Ac_Type, Ac_Book_Type)

        If Not Wa Is Nothing Then
            lblWarehouse.Text = "仓库"
            txtWarehouse.Text = Wa.Name
        End If

        ' Runs after the warehouse block, so if a record has both IDs, the label and the text show
        ' the production line.
        If Not Wc Is Nothing Then
            lblWarehouse.Text = "生产线"
            txtWarehouse.Text = Wc.WC_Name
        End If


        txtBu.Text = B.Name
        txtAcType.Text = Ac.ToString
        txtExer.Text = theRole.HR_Name
        Me.Text = "盘存记录 - #" & Ci.f_CI_ID & "『" & Ci.f_CI_Name & "』"

        Load_CII()
        Load_Basic_Ist()
    End Sub

    ''' <summary>
    ''' Fills cboIst with active (Mark=1) storage for this Bu and ledger type. When a storage
    ''' belongs to a layout, its name is prefixed with the layout name, so layout "A" with storage
    ''' "01" shows as "A.01". Distinct drops identical join rows, but a storage linked to two
    ''' layouts still appears once per layout name.
    ''' </summary>
    Private Sub Load_Basic_Ist()
        '仓库的所有库位
        Dim DT As DataTable
        ' B.ID and Ac pass through CInt before being joined into the SQL text.
        DT = DC.GetTable("Select Distinct S.Ist_No, Convert(int,S.Ist_ID) As Ist_ID, Case When ISL.ISL_ID Is null Then S.Ist_Name Else ISL.Layout_Name +'.'+S.Ist_Name End As Ist_Name " & _
                         " From Item_Storage As S " & _
                         " Left Join Item_Storage_Layout_Item As ISLI on S.IST_ID = ISLI.IST_ID " & _
                         " Left Join Item_Storage_Layout As ISL On ISL.ISL_ID= ISLI.ISL_ID " & _
                         " Where S.Mark=1 And S.Bu_ID=" & CInt(B.ID) & " And S.Ac_Type=" & CInt(Ac) & _
                         " Order By S.Ist_No", True)
        Me.cboIst.DataSource = DT
        cboIst.ValueMember = "Ist_ID"
        cboIst.DisplayMember = "Ist_Name"
    End Sub
    '
    Private Sub Load_CII()
        ''####fgCI
        Dim DT As DataTable
        DT = theCI.Load_CheckInventoryItem
        fgCI.DataSource = DT
        ' Key columns are hidden rather than dropped, because PrintCILabel and btnDelete still
        ' read CII_ID, CI_ID, LotID and LotStatus_ID from the bound rows.
        CCommon.cfg_Hide_Columns(fgCI, "CII_ID,CI_ID,Product_ID,LotID,LotStatus_ID", False)
        CCommon.cfg_Format_Columns(fgCI, "单件数量,散件,数量,ERP库存", "###,###,###,###,###,##0.####")
        CCommon.cfg_Mark_Row_No(fgCI)
        CCommon.cfg_AutoSize_Columns(Me.fgCI, "Ist_ID,Item_ID,IV_ID,PS_ID,名称,版本,完整件数,单位,散件,数量,方式,单件数量", 0)
        CCommon.cfg_Format_Columns(fgCI, "时间", "f")
    End Sub

    ''' <summary>
    ''' Acts only on Enter. For the parts ledger, numeric text is taken as an IV_ID; otherwise the
    ''' text goes through each decoder, and every decoder that succeeds calls Load_IV, so the last
    ''' match wins. The box is cleared only when something loaded, so an unrecognised code stays
    ''' visible. For the finished-goods ledger, only numeric PS IDs are handled. Other ledger types
    ''' do nothing on scan and use btnSelectIV instead.
    ''' </summary>
    Private Sub txtScan_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtScan.KeyPress
        If (Ac = Ac_Book_Type.零部件帐) Then
            If e.KeyChar <> vbCr Then Exit Sub
            Dim s As String
            s = Me.txtScan.Text
            '
            If IsNumeric(s) Then    '判断是IV_ID条码
                Load_IV(s)
                txtScan.Text = ""

            Else
                Dim t As t_Supplier_Manu_Lot_Item
                t = RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(s)
                Dim m1 As t_Supplier_Manu_Middle_Box
                m1 = RaldatecBarcode.DeCode_Supplier_Manu_Middle_Box(s)
                Dim m2 As t_Supplier_Manu_Top_Box
                m2 = RaldatecBarcode.DeCode_Supplier_Manu_Top_Box(s)

                Dim t1 As t_Account_Storage_Part2_Inv
                '判断是供应商装配条码
                t1 = RaldatecBarcode.Decode_Old_Inv_VC(s)
                ' The decoded object is rebuilt from its ID, and f_IV_ID is read from the rebuilt
                ' record. The same pattern follows for the middle and top box.
                If Not t Is Nothing Then
                    t = New t_Supplier_Manu_Lot_Item(t.f_SMLI_ID)
                    Load_IV(t.f_IV_ID)
                    txtScan.Text = ""
                End If
                If Not m1 Is Nothing Then
                    m1 = New t_Supplier_Manu_Middle_Box(m1.f_SMM_ID)
                    Load_IV(m1.f_IV_ID)
                    txtScan.Text = ""
                End If
                If Not m2 Is Nothing Then
                    m2 = New t_Supplier_Manu_Top_Box(m2.f_SMT_ID)
                    Load_IV(m2.f_IV_ID)
                    txtScan.Text = ""
                End If
                ' Unlike the three decoders above, this result is used as decoded, without a
                ' reload.
                If Not t1 Is Nothing Then
                    Load_IV(t1.f_IV_ID)
                    txtScan.Text = ""
                End If
            End If
        End If
        If (Ac = Ac_Book_Type.成品帐) Then
            If e.KeyChar <> vbCr Then Exit Sub
            Dim s As String
            s = Me.txtScan.Text
            '
            If IsNumeric(s) Then    '判断是IV_ID条码
                Load_PS(s)
                txtScan.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' If the ID is not found, nothing changes and the previous selection stays in place. On
    ''' success, theIV is set and thePS cleared, so the save branches see only this item. Input_Ini
    ''' then resets the entry fields for a fresh count.
    ''' </summary>
    Private Sub Load_IV(ByVal IVString As String)
        Dim t As New t_Item_Version
        If t.IDExistAndFill(IVString) Then
            theIV = t
            thePS = Nothing
            txtItem_ID.Text = t.f_Item_ID
            txtItem.Text = t.objItem_ID.f_Item
            txtItem_Name.Text = t.objItem_ID.f_Item_Name
            txtDrawNo.Text = t.objItem_ID.f_Item_DrawNo
            txtVer.Text = t.f_Item_Version
            txtUnit.Text = t.objItem_ID.f_Item_Unit
            txtUnitExchange.Text = t.objItem_ID.f_Item_Unit_Exchange

            If Not Wa Is Nothing Then
                Load_IV_EPR_Inv()
                Load_IV_LotNo()
            End If
            Input_Ini()
        End If
    End Sub
    ''' <summary>
    ''' Fills only TextBox1/TextBox2, which save stores as f_Item_ID_PS/f_Item_PS. It leaves theIV
    ''' and the counted item untouched.
    ''' </summary>
    Private Sub Load_IV_PS(ByVal IVString As String)
        Dim t As New t_Item_Version
        If t.IDExistAndFill(IVString) Then

            TextBox1.Text = t.f_Item_ID
            TextBox2.Text = t.objItem_ID.f_Item
        End If
    End Sub
    ''' <summary>
    ''' Shows book stock for theIV, so it may only run after Load_IV has set it. The radio buttons
    ''' choose the statuses: good gives one, backup gives one, and any other choice gives the five
    ''' problem statuses.
    ''' </summary>
    Private Sub Load_IV_EPR_Inv()
        ''####fgInv
        Dim status() As LotStatus
        '
        If Me.rbGoodStatus.Checked Then
            status = {LotStatus.正常使用}
        ElseIf Me.rbBackStatus.Checked Then
            status = {LotStatus.备品备件}
        Else
            status = {LotStatus.待报废, LotStatus.待返修, LotStatus.待退货, LotStatus.零公里退货, LotStatus.暂停使用}
        End If
        '
        Dim DT As DataTable
        DT = B.Storage_Part2_Definition.dtGet_Item_Storage_Sub_Inv_ByIV(theIV.f_IV_ID, status)
        fgInv.DataSource = DT
        CCommon.cfg_Hide_Columns(fgInv, "Ist_ID,Sub_Ist_ID,LotID,IV_ID,LotStatus_ID", False)
        CCommon.cfg_Format_Columns(fgInv, "库存", "###,###,###,###,###,##0.####")
        CCommon.cfg_AutoSize_Columns(Me.fgInv, "物料版本,单元,入库日期,状态,批次号,在库日期,质保天数", 0)
        '
        '小计
        Dim ColIndex_Qty As Integer
        ' The Subtotal call adds a grand-total row summing the 库存 column, which is looked up by
        ' its caption.
        ColIndex_Qty = fgInv.Cols("库存").Index
        '
        fgInv.Subtotal(AggregateEnum.Sum, 0, 0, ColIndex_Qty)
    End Sub
    ''' <summary>
    ''' Fills fgLotNo with the same status filter as fgInv, then moves the selection to a lot that
    ''' still has stock. That selected row is what btnSaveRec reads as LotID when cbLotNo is
    ''' checked.
    ''' </summary>
    Private Sub Load_IV_LotNo()
        ''####fgInv
        Dim status() As LotStatus
        '
        If Me.rbGoodStatus.Checked Then
            status = {LotStatus.正常使用}
        ElseIf Me.rbBackStatus.Checked Then
            status = {LotStatus.备品备件}
        Else
            status = {LotStatus.待报废, LotStatus.待返修, LotStatus.待退货, LotStatus.零公里退货, LotStatus.暂停使用}
        End If
        '
        Dim DT As DataTable
        DT = B.Storage_Part2_Definition.dtGet_Item_Storage_Sub_LotNo_More_ByIV(theIV.f_IV_ID, status)
        Me.fgLotNo.DataSource = DT
        CCommon.cfg_Hide_Columns(Me.fgLotNo, "Ist_ID,Sub_Ist_ID,LotID,IV_ID,LotStatus_ID", False)
        CCommon.cfg_Format_Columns(Me.fgLotNo, "库存", "###,###,###,###,###,##0.####")
        CCommon.cfg_AutoSize_Columns(Me.fgLotNo, "入库日期,状态,批次号", 0)
        '
        For i As Integer = 1 To (Me.fgLotNo.Rows.Count - 1)
            ' The loop starts at 1 to skip the header row, and it stops at the first lot with
            ' stock above zero. If no lot has stock, the selection is left where binding put it.
            If (Me.fgLotNo.Item(i, "库存") > 0) Then Me.fgLotNo.Row = i : Exit Sub
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Load_IV for a product version. Because theIV is cleared here, Input_Ini leaves
    ''' cnQtyPerContainer at whatever value it already held.
    ''' </summary>
    Public Sub Load_PS(ByVal PSString As String)
        Dim t As New t_Ps_Version
        If t.IDExistAndFill(PSString) Then
            thePS = t
            theIV = Nothing
            txtPS_ID.Text = t.IDValue
            txtItem_ID.Text = t.Product.f_Item_ID
            txtItem.Text = t.Product.f_Abb
            txtItem_Name.Text = t.Product.f_Product_Chinese_Name
            txtDrawNo.Text = t.Product.f_Product_PartNo
            txtVer.Text = t.f_PS_Version
            txtUnit.Text = t.Product.Item.f_Item_Unit
            txtUnitExchange.Text = ""

            If Not Wa Is Nothing Then
                Load_PS_EPR_Inv()
            End If
            Input_Ini()
        End If
    End Sub
    ''' <summary>
    ''' Like Load_IV_PS, this fills only TextBox1/TextBox2, here from a product version, and does
    ''' not change thePS.
    ''' </summary>
    Public Sub Load_PS1(ByVal PSString As String)
        '指定成品
        Dim t As New t_Ps_Version
        If t.IDExistAndFill(PSString) Then
            TextBox1.Text = t.Product.f_Item_ID
            TextBox2.Text = t.Product.f_Abb
        End If
    End Sub
    ''' <summary>
    ''' Product stock uses the same status choice as Load_IV_EPR_Inv. Sub_Ist_ID is not in this hide
    ''' list, and fgLotNo is not reloaded for products.
    ''' </summary>
    Private Sub Load_PS_EPR_Inv()
        ''####fgInv
        Dim status() As LotStatus
        If Me.rbGoodStatus.Checked Then
            status = {LotStatus.正常使用}
        ElseIf Me.rbBackStatus.Checked Then
            status = {LotStatus.备品备件}
        Else
            status = {LotStatus.待报废, LotStatus.待返修, LotStatus.待退货, LotStatus.零公里退货, LotStatus.暂停使用}
        End If
        Dim DT As DataTable
        DT = t_Account_Storage_Inv.Get_Pro_Storage_Inv_By_PS_ID(B, thePS.IDValue, status)

        Me.fgInv.DataSource = DT
        CCommon.cfg_Hide_Columns(fgInv, "Ist_ID,LotID,IV_ID,LotStatus_ID", False)
        CCommon.cfg_Format_Columns(fgInv, "库存", "###,###,###,###,###,##0.####")
        CCommon.cfg_AutoSize_Columns(Me.fgInv, "物料版本,单元,入库日期,状态,批次号,在库日期,质保天数", 0)
        '
        '小计
        Dim ColIndex_Qty As Integer
        ColIndex_Qty = fgInv.Cols("库存").Index
        '
        fgInv.Subtotal(AggregateEnum.Sum, 0, 0, ColIndex_Qty)
    End Sub

    ''' <summary>
    ''' Defaults the per-package quantity to the item's unit exchange only when that is above 1;
    ''' otherwise the previous value stays. The resets fire ValueChanged, so Sum_Qty recomputes
    ''' cneQty. For example, with an exchange of 50 the result is 0×50+0=0.
    ''' </summary>
    Private Sub Input_Ini()
        If Not theIV Is Nothing Then
            If theIV.objItem_ID.f_Item_Unit_Exchange > 1 Then
                cnQtyPerContainer.Value = theIV.objItem_ID.f_Item_Unit_Exchange
            End If
        End If
        cnDiscreteQty.Value = 0
        cnePackageN.Value = 0
        cnSingleWeight.Value = 0
        txtRemark.Text = ""
    End Sub
#Region "保存"

    ''' <summary>
    ''' Location and lot are gathered once for all branches. Then Ac picks one of three branches,
    ''' and each builds, inserts and reloads one item. Afterwards TextBox1/TextBox2 are cleared, but
    ''' theIV and thePS stay, so the same item can be saved again at another location.
    ''' </summary>
    Private Sub btnSaveRec_Click(sender As Object, e As EventArgs) Handles btnSaveRec.Click
        If Not IsNumeric(cnePackageN.Value) Then
            MsgBox("请输入包装数/箱数/件数")
            Exit Sub
        End If
        If Not IsNumeric(cneQty.Value) Then
            MsgBox("请输入数量")
            Exit Sub
        End If

        ' Location IDs default to 0 when nothing numeric is selected.
        Dim iInv_Ist As Integer = 0
        If IsNumeric(cboIst.SelectedValue) Then
            iInv_Ist = cboIst.SelectedValue
        End If

        Dim iInv_SubIst As Integer = 0
        If IsNumeric(cboSubIst.SelectedValue) Then
            iInv_SubIst = cboSubIst.SelectedValue
        End If

        Dim LotID As Long = 0
        ' A lot is stored only when cbLotNo is checked and a data row is selected in fgLotNo.
        ' Otherwise LotID stays 0.
        If cbLotNo.Checked Then
            If Not fgLotNo.DataSource Is Nothing Then
                If fgLotNo.Row > 0 Then
                    LotID = fgLotNo.Item(fgLotNo.Row, "LotID")
                End If
            End If
        End If
        Dim sManuLotNo As String = txtManuLotno.Text.Trim
        ' This branch needs theIV to be loaded. Saving before an item is picked is refused.
        If Ac = Ac_Book_Type.零部件帐 Or Ac = Ac_Book_Type.线边仓账 Then
            If theIV Is Nothing Then
                MsgBox("请先扫描或选择物料")
                Exit Sub
            End If
            Dim new_t_CI_Item As New t_CheckInventoryItem
            '
            Dim ss As LotStatus
            ' The third radio choice is saved as 暂停使用 alone, even though the stock grids show five
            ' statuses for it.
            If rbGoodStatus.Checked Then
                ss = LotStatus.正常使用
            ElseIf rbBackStatus.Checked Then
                ss = LotStatus.备品备件
            Else
                ss = LotStatus.暂停使用
            End If
            Dim oldCI_Item As New t_CheckInventoryItem
            ' When the warning is on, the code looks for an item in this same count with the same
            ' IV and status. Answering No to the prompt cancels the save.
            If cbSameItemWarning.Checked Then
                '检查同状态的盘点项目
                If oldCI_Item.ExistAndFill("CI_ID=" & theCI.IDValue & " And IV_ID=" & theIV.IDValue & " And Status_ID=" & ss) Then
                    If MsgBox("在当前记录的盘存表上，已经有同状态的此物料，数量为[" & oldCI_Item.f_Qty & "]，确定要保存吗？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
                Else
                    oldCI_Item.ExistAndFill("IV_ID=" & theIV.IDValue & " And Status_ID=" & ss & " And Abs(Datediff(d,Insert_Time,Getdate()))<2")
                End If
            End If

            ' f_No is set only when txtNo holds a number; any other text leaves it unset.
            If IsNumeric(txtNo.Text) Then
                new_t_CI_Item.f_No = txtNo.Text
            End If
            new_t_CI_Item.f_Ist_ID = iInv_Ist
            ' Among the three branches, only this one saves the sub-location and the lot.
            new_t_CI_Item.f_Sub_Ist_ID = iInv_SubIst
            new_t_CI_Item.f_StoreArea = Me.txtStorageArea.Text.Trim
            new_t_CI_Item.f_Item_ID = theIV.f_Item_ID '
            new_t_CI_Item.f_IV_ID = theIV.f_IV_ID '
            new_t_CI_Item.f_CheckerName = Me.txtExer.Text
            new_t_CI_Item.f_CI_ID = theCI.IDValue
            new_t_CI_Item.f_Insert_Time = DC.Get_Db_Now
            new_t_CI_Item.f_IsSame = cbSame.Checked
            new_t_CI_Item.f_PackageN = cnePackageN.Value
            new_t_CI_Item.f_Qty = cneQty.Value
            new_t_CI_Item.f_Status_ID = ss
            new_t_CI_Item.f_Remark = txtRemark.Text
            new_t_CI_Item.f_ManuLotNo = sManuLotNo
            new_t_CI_Item.f_LotID = LotID
            ' A TextBox's Text is a string and never DBNull, so the test here only skips an empty
            ' box.
            If Not (IsDBNull(Me.TextBox1.Text) Or (Me.TextBox1.Text = "")) Then
                new_t_CI_Item.f_Item_ID_PS = TextBox1.Text
            End If
            If Not (IsDBNull(TextBox2.Text) Or (TextBox2.Text = "")) Then
                new_t_CI_Item.f_Item_PS = TextBox2.Text
            End If
            '
            If IsNumeric(cnDiscreteQty.Value) Then
                new_t_CI_Item.f_DiscreteQty = CDec(cnDiscreteQty.Value)
            End If
            If IsNumeric(cnQtyPerContainer.Value) Then
                new_t_CI_Item.f_SinglePackageQty = CDec(cnQtyPerContainer.Value)
            End If
            If IsNumeric(cnSingleWeight.Value) Then
                new_t_CI_Item.f_SingleWeight = CDec(cnSingleWeight.Value)
            End If
            ' rbCount marks the quantity as counted; any other choice saves False.
            If Me.rbCount.Checked Then
                new_t_CI_Item.f_IsCounting = True
            Else
                new_t_CI_Item.f_IsCounting = False
            End If

            ' Load_CII re-reads the whole list from theCI, which makes the new row appear in fgCI.
            new_t_CI_Item.Insert()
            Load_CII()
        End If

        ' Finished-goods branch. PS, product, item and IV IDs all come from the loaded product
        ' version. This branch does not set a sub-location or a lot.
        If Ac = Ac_Book_Type.成品帐 Then
            If thePS Is Nothing Then
                MsgBox("请先扫描或选择成品")
                Exit Sub
            End If
            Dim new_t_CI_Item As New t_CheckInventoryItem
            '
            Dim ss As LotStatus
            If rbGoodStatus.Checked Then
                ss = LotStatus.正常使用
            ElseIf rbBackStatus.Checked Then
                ss = LotStatus.备品备件
            Else
                ss = LotStatus.暂停使用
            End If

            '检查同状态的盘点项目。如果有，警告；
            Dim oldCI_Item As New t_CheckInventoryItem
            If cbSameItemWarning.Checked Then
                If oldCI_Item.ExistAndFill("CI_ID=" & theCI.IDValue & " And PS_ID=" & thePS.IDValue & " And Status_ID=" & ss) Then
                    If MsgBox("在当前记录的盘存表上，已经有同状态的此物料，数量为[" & oldCI_Item.f_Qty & "]，确定要保存吗？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
                Else
                    oldCI_Item.ExistAndFill("PS_ID=" & thePS.IDValue & " And Status_ID=" & ss & " And Abs(Datediff(d,Insert_Time,Getdate()))<2")
                End If
            End If

            If IsNumeric(txtNo.Text) Then
                new_t_CI_Item.f_No = txtNo.Text
            End If
            new_t_CI_Item.f_Ist_ID = iInv_Ist
            new_t_CI_Item.f_StoreArea = Me.txtStorageArea.Text.Trim
            new_t_CI_Item.f_PS_ID = thePS.IDValue
            new_t_CI_Item.f_Product_ID = thePS.f_Product_ID '
            new_t_CI_Item.f_Item_ID = thePS.Product.f_Item_ID '
            new_t_CI_Item.f_IV_ID = thePS.f_IV_ID

            new_t_CI_Item.f_CheckerName = Me.txtExer.Text
            new_t_CI_Item.f_CI_ID = theCI.IDValue
            new_t_CI_Item.f_Insert_Time = DC.Get_Db_Now
            new_t_CI_Item.f_IsSame = cbSame.Checked
            new_t_CI_Item.f_PackageN = cnePackageN.Value
            new_t_CI_Item.f_Qty = cneQty.Value
            new_t_CI_Item.f_Status_ID = ss
            new_t_CI_Item.f_Remark = txtRemark.Text
            new_t_CI_Item.f_ManuLotNo = sManuLotNo
            If Not (IsDBNull(TextBox1.Text) Or (TextBox1.Text = "")) Then
                new_t_CI_Item.f_Item_ID_PS = TextBox1.Text
            End If
            If Not (IsDBNull(TextBox2.Text) Or (TextBox2.Text = "")) Then
                new_t_CI_Item.f_Item_PS = TextBox2.Text
            End If
            '
            If IsNumeric(cnDiscreteQty.Value) Then
                new_t_CI_Item.f_DiscreteQty = CDec(cnDiscreteQty.Value)
            End If
            If IsNumeric(cnQtyPerContainer.Value) Then
                new_t_CI_Item.f_SinglePackageQty = CDec(cnQtyPerContainer.Value)
            End If
            If IsNumeric(cnSingleWeight.Value) Then
                new_t_CI_Item.f_SingleWeight = CDec(cnSingleWeight.Value)
            End If
            If rbCount.Checked Then
                new_t_CI_Item.f_IsCounting = True
            Else
                new_t_CI_Item.f_IsCounting = False
            End If

            new_t_CI_Item.Insert()
            Load_CII()

        End If


        ' This ledger type accepts either a product or an item, and it refuses only when neither
        ' is loaded.
        If Ac = Ac_Book_Type.完工区帐 Then
            If thePS Is Nothing And theIV Is Nothing Then
                MsgBox("请先扫描或选择物料")
                Exit Sub
            End If
            Dim new_t_CI_Item As New t_CheckInventoryItem
            '
            Dim ss As LotStatus
            If rbGoodStatus.Checked Then
                ss = LotStatus.正常使用
            ElseIf rbBackStatus.Checked Then
                ss = LotStatus.备品备件
            Else
                ss = LotStatus.暂停使用
            End If

            '检查同状态的盘点项目。如果有，警告；
            Dim oldCI_Item As New t_CheckInventoryItem
            If cbSameItemWarning.Checked Then
                ' Here the duplicate check looks only at the current count and has no further
                ' query.
                If Not thePS Is Nothing Then
                    If oldCI_Item.ExistAndFill("CI_ID=" & theCI.IDValue & " And PS_ID=" & thePS.IDValue & " And Status_ID=" & ss) Then
                        If MsgBox("在当前记录的盘存表上，已经有同状态的此物料，数量为[" & oldCI_Item.f_Qty & "]，确定要保存吗？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
                    End If
                Else
                    If oldCI_Item.ExistAndFill("CI_ID=" & theCI.IDValue & " And IV_ID=" & theIV.IDValue & " And Status_ID=" & ss) Then
                        If MsgBox("在当前记录的盘存表上，已经有同状态的此物料，数量为[" & oldCI_Item.f_Qty & "]，确定要保存吗？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
                    End If
                End If

            End If
            If IsNumeric(txtNo.Text) Then
                new_t_CI_Item.f_No = txtNo.Text
            End If
            new_t_CI_Item.f_Ist_ID = iInv_Ist
            new_t_CI_Item.f_StoreArea = Me.txtStorageArea.Text.Trim
            ' A product takes priority. For an item, the PS and product IDs are written as 0.
            If Not thePS Is Nothing Then
                new_t_CI_Item.f_PS_ID = thePS.IDValue
                new_t_CI_Item.f_Product_ID = thePS.f_Product_ID '
                new_t_CI_Item.f_Item_ID = thePS.Product.f_Item_ID '
                new_t_CI_Item.f_IV_ID = thePS.f_IV_ID '
            Else
                new_t_CI_Item.f_PS_ID = 0
                new_t_CI_Item.f_Product_ID = 0
                new_t_CI_Item.f_Item_ID = theIV.f_Item_ID '
                new_t_CI_Item.f_IV_ID = theIV.f_IV_ID '
            End If

            new_t_CI_Item.f_CheckerName = Me.txtExer.Text
            new_t_CI_Item.f_CI_ID = theCI.IDValue
            new_t_CI_Item.f_Insert_Time = DC.Get_Db_Now
            new_t_CI_Item.f_IsSame = cbSame.Checked
            new_t_CI_Item.f_PackageN = cnePackageN.Value
            new_t_CI_Item.f_Qty = cneQty.Value
            new_t_CI_Item.f_Status_ID = ss
            new_t_CI_Item.f_Remark = txtRemark.Text
            new_t_CI_Item.f_ManuLotNo = sManuLotNo
            If Not (IsDBNull(TextBox1.Text) Or (TextBox1.Text = "")) Then
                new_t_CI_Item.f_Item_ID_PS = TextBox1.Text
            End If
            If Not (IsDBNull(TextBox2.Text) Or (TextBox2.Text = "")) Then
                new_t_CI_Item.f_Item_PS = TextBox2.Text
            End If
            '
            If IsNumeric(cnDiscreteQty.Value) Then
                new_t_CI_Item.f_DiscreteQty = CDec(cnDiscreteQty.Value)
            End If
            If IsNumeric(cnQtyPerContainer.Value) Then
                new_t_CI_Item.f_SinglePackageQty = CDec(cnQtyPerContainer.Value)
            End If
            If IsNumeric(cnSingleWeight.Value) Then
                new_t_CI_Item.f_SingleWeight = CDec(cnSingleWeight.Value)
            End If
            If rbCount.Checked Then
                new_t_CI_Item.f_IsCounting = True
            Else
                new_t_CI_Item.f_IsCounting = False
            End If

            new_t_CI_Item.Insert()
            Load_CII()
        End If
        ' Focus returns to the scan box so the next barcode can be read straight away.
        txtScan.Focus()
        TextBox1.Text = ""
        TextBox2.Text = ""
    End Sub

#End Region

    Private Sub C1SplitterPanel1_Click(sender As Object, e As EventArgs) Handles C1SplitterPanel1.Click

    End Sub

    ''' <summary>
    ''' Puts the cursor in the scan box as the form opens, so scanner input lands there.
    ''' </summary>
    Private Sub frmCheckInventoryPage_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        txtScan.Focus()
    End Sub

    ''' <summary>
    ''' One handler covers all three inputs. cneQty is not listed, so a hand-typed total stays until
    ''' one of these three changes.
    ''' </summary>
    Private Sub cnePackageQty_ValueChanged(sender As Object, e As EventArgs) Handles cnePackageN.ValueChanged, cnQtyPerContainer.ValueChanged, cnDiscreteQty.ValueChanged
        Sum_Qty()
    End Sub
    ''' <summary>
    ''' The total is packages × per-package plus loose pieces: 3 packages of 20 with 5 loose gives
    ''' 65. If loose is empty, the total is 3×20=60. If per-package is empty, packages are 0 and
    ''' loose is 7, the total is 7. If only per-package is numeric, the total equals one package.
    ''' </summary>
    Private Sub Sum_Qty()
        If IsNumeric(cnePackageN.Value) And IsNumeric(cnQtyPerContainer.Value) And IsNumeric(cnDiscreteQty.Value) Then
            Me.cneQty.Value = cnePackageN.Value * cnQtyPerContainer.Value + cnDiscreteQty.Value
        ElseIf IsNumeric(cnePackageN.Value) And IsNumeric(cnQtyPerContainer.Value) Then
            Me.cneQty.Value = cnePackageN.Value * cnQtyPerContainer.Value
        ElseIf IsNumeric(cnePackageN.Value) AndAlso cnePackageN.Value = 0 AndAlso IsNumeric(cnDiscreteQty.Value) Then
            Me.cneQty.Value = cnDiscreteQty.Value
        ElseIf IsNumeric(cnQtyPerContainer.Value) Then
            Me.cneQty.Value = cnQtyPerContainer.Value
        End If
    End Sub

    Private Sub btnUpdateUnitExchange_Click(sender As Object, e As EventArgs)
        If Not theIV Is Nothing Then
            If IsNumeric(cnQtyPerContainer.Value) Then
                Dim bb As Decimal = cnQtyPerContainer.Value
                theIV.objItem_ID.f_Item_Unit_Exchange = bb
                theIV.objItem_ID.Update("Item_Unit_Exchange")
                txtUnitExchange.Text = bb
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the pick dialog that matches the ledger type and loads the choice through the same
    ''' Load_IV or Load_PS path as a scan.
    ''' </summary>
    Private Sub btnSelectIV_Click(sender As Object, e As EventArgs) Handles btnSelectIV.Click
        If Ac = Ac_Book_Type.零部件帐 Or Ac = Ac_Book_Type.线边仓账 Then
            Dim f As New frmSelectItem3(B, en_Bu_Select_Item_Option.All, New Long() {})
            f.ShowItemImage = False
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim iv_ID As Integer = f.IV_ID
                Load_IV(iv_ID)
            End If
        End If

        If Ac = Ac_Book_Type.成品帐 Then
            Dim f1 As New frmSelectProduct(B, en_Bu_Select_Product_Option.Bu_All, New Long() {})
            If f1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim iPS As Integer = f1.Selected_PS_ID
                Load_PS(iPS)
            End If
        End If

        ' This dialog lists products and items together. A PS_ID above 0 means a product was
        ' picked; otherwise the item's IV_ID is loaded.
        If Ac = Ac_Book_Type.完工区帐 Then
            Dim f As New frmSelectItem3(B, en_Bu_Select_Item_Option.All_WithPro, New Long() {})  '第三版，列出所有的产品+所有的料件
            f.ShowItemImage = False
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim PS_ID As Integer = f.Get_PS_ID()
                Dim IV_ID As Integer = f.IV_ID
                If PS_ID > 0 Then
                    Load_PS(PS_ID)
                Else
                    Load_IV(IV_ID)
                End If
            End If
        End If
    End Sub

    Private Sub txtScan_TextChanged(sender As Object, e As EventArgs) Handles txtScan.TextChanged

    End Sub

    ''' <summary>
    ''' Treats the remark as an arithmetic expression and shows its value, so "12+8*3" gives 36.
    ''' </summary>
    Private Sub btnSumRemark_Click(sender As Object, e As EventArgs) Handles btnSumRemark.Click
        Dim s As String
        s = txtRemark.Text
        If s.Trim = "" Then Exit Sub
        Dim dt As New DataTable
        Try
            ' An invalid expression, or a result that cannot convert to Decimal, throws here and
            ' lands in the message below.
            Dim value As Decimal = dt.Compute(s, "")
            txtSumRemark.Text = value
        Catch ex As Exception
            MsgBox("无法运算备注中的表达式")
        End Try
    End Sub

    ''' <summary>
    ''' Passes a fixed lot date and the matching lot-number string to PrintCILabel.
    ''' </summary>
    Private Sub btnPrintCheckTag_Click(sender As Object, e As EventArgs) Handles btnPrintCheckTag.Click
        '只打印选中行的标签
        Dim d As New DateTime(2017, 9, 1)
        PrintCILabel(d, "20170901")
    End Sub
    ''' <summary>
    ''' Prints a label for the current fgCI row only. Nothing happens unless the grid has the listed
    ''' columns.
    ''' </summary>
    Private Sub PrintCILabel(ByVal LotDate As DateTime, ByVal LotNo As String)
        '只打印选中行的标签
        Dim r As C1.Win.C1FlexGrid.Row
        r = CCommon.Get_Current_Row(fgCI)
        If Not r Is Nothing Then
            If fgCI.Cols.Contains("IV_ID") AndAlso fgCI.Cols.Contains("CII_ID") AndAlso fgCI.Cols.Contains("CI_ID") AndAlso fgCI.Cols.Contains("Ist_ID") AndAlso fgCI.Cols.Contains("数量") AndAlso fgCI.Cols.Contains("LotStatus_ID") Then
                Dim IV_ID As Integer = r.Item("IV_ID")
                Dim iv As New t_Item_Version(IV_ID)

                Dim iCII_ID As Long = r.Item("CII_ID")
                Dim iCI_ID As Long = r.Item("CI_ID")
                Dim iQty As Decimal = r.Item("数量")
                Dim Ist_ID As Integer = DC.Isnull(r.Item("Ist_ID"), 0)
                Dim Sub_Ist_ID As Integer = DC.Isnull(r.Item("Sub_Ist_ID"), 0)
                Dim LotStatus As LotStatus = r.Item("LotStatus_ID")
                Dim LotID As Long = DC.Isnull(r.Item("LotID"), 0)
                ' A row without a lot first gets a count lot generated from its own values, and
                ' the new f_LotID is passed to the label dialog.
                If LotID = 0 Then
                    LotID = t_CheckInventoryLot.GenerateInventoryLot(B.ID, Ac, IV_ID, Ist_ID, LotStatus, LotDate, LotNo, iCII_ID, iCI_ID, iQty).f_LotID
                End If
                Dim f As New frmPrintLotLabel(Ist_ID, Sub_Ist_ID, IV_ID, LotID, iQty)
                f.ShowDialog()
            End If


        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected count item, but only for the person who entered it; the check compares
    ''' checker names.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If Not (fgCI.DataSource Is Nothing) Then
            If fgCI.Row > 0 AndAlso fgCI.Cols.Contains("CII_ID") Then
                Dim iCII_ID As Long = fgCI.Item(fgCI.Row, "CII_ID")
                Dim t As New t_CheckInventoryItem(iCII_ID)
                Dim sCII As String = fgCI.Item(fgCI.Row, "名称")
                If t.f_CheckerName <> theRole.HR_Name Then
                    MsgBox("数据输入者本人才可以删除。")
                    Exit Sub
                End If
                ' Any answer other than No goes ahead.
                If MsgBox("确定要删除[" & sCII & "]的盘存记录吗？", MsgBoxStyle.YesNo) <> MsgBoxResult.No Then
                    ' The row leaves the grid at once. The database record is not removed; it is
                    ' only flagged as deleted.
                    DirectCast(fgCI.DataSource, DataTable).Rows.Remove(fgCI.Rows(fgCI.Row).DataSource.Row)

                    ' The deleted flag, the deleting user's name and the time are set, then saved
                    ' with Update_DirtyCols.
                    t.f_Deleted = True
                    t.f_DeletedByName = theRole.HR_Name
                    t.f_DeletedTime = DC.Get_Db_Now_ByLocal
                    t.Update_DirtyCols()

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Changing the storage reloads the sub-location list and sets the area text to the storage's
    ''' full name.
    ''' </summary>
    Private Sub cboIst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboIst.SelectedIndexChanged
        If IsNumeric(cboIst.SelectedValue) Then
            Dim Ist_ID As Long = cboIst.SelectedValue
            '子库位
            Dim SubIst_DT As DataTable
            ' Sub-locations with Ist_ID=0 are offered under every storage, alongside those of the
            ' chosen storage; deleted ones are excluded.
            SubIst_DT = DC.GetTable("Select Sub_Ist_ID,Ist_Name From Item_Storage_Sub Where (Ist_ID=0 Or Ist_ID=" & Ist_ID & ")  And Ist_Deleted =0 ", True)

            cboSubIst.DataSource = SubIst_DT
            cboSubIst.DisplayMember = "Ist_Name"
            cboSubIst.ValueMember = "Sub_Ist_ID"

            Dim Ist As New t_Item_Storage(Ist_ID)
            txtStorageArea.Text = Ist.Get_Full_Name
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the area text from storage and sub-location. A sub-location ID of 0 gives the
    ''' storage name alone.
    ''' </summary>
    Private Sub cboSubIst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubIst.SelectedIndexChanged
        If IsNumeric(cboIst.SelectedValue) Then
            Dim Ist_ID As Long = cboIst.SelectedValue
            If IsNumeric(cboSubIst.SelectedValue) Then
                Dim SubIst_ID As Long = cboSubIst.SelectedValue
                '库区
                Dim Ist As New t_Item_Storage(Ist_ID)
                txtStorageArea.Text = Ist.Get_Full_Name
                '库位
                If SubIst_ID > 0 Then
                    ' Storage "A.01" with sub-location "S3" gives "A.01.S3".
                    Dim SubIst As New t_Item_Storage_Sub(SubIst_ID)
                    txtStorageArea.Text = Ist.Get_Full_Name & "." & SubIst.f_Ist_Name
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the 指定成品 target shown in TextBox1/TextBox2. The parts ledger picks an item version, and
    ''' the finished-goods and line-side ledgers pick a product. 完工区帐 has no branch here.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '指定成品
        If Ac = Ac_Book_Type.零部件帐 Then
            Dim f As New frmSelectItem3(B, en_Bu_Select_Item_Option.All, New Long() {})
            f.ShowItemImage = False
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim iv_ID As Integer = f.IV_ID
                Load_IV_PS(iv_ID)
            End If
        End If

        If Ac = Ac_Book_Type.成品帐 Then
            Dim f1 As New frmSelectProduct(B, en_Bu_Select_Product_Option.Bu_All, New Long() {})
            If f1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim iPS As Integer = f1.Selected_PS_ID
                Load_PS1(iPS)
            End If
        End If

        If Ac = Ac_Book_Type.线边仓账 Then
            Dim f1 As New frmSelectProduct(B, en_Bu_Select_Product_Option.Bu_All, New Long() {})
            If f1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim iPS As Integer = f1.Selected_PS_ID
                Load_PS1(iPS)
            End If
        End If
    End Sub
End Class
