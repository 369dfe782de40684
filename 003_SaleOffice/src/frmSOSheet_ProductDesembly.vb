' A dialog form for taking apart a finished product. The user picks a customer facility, the
' parent product version, one of its lots and a quantity. The child components are then loaded
' from AW_Product_BOM into the grid fg, each with its BOM quantity times the entered quantity. On
' OK the input is checked against the BOM. Two sheets of the combined account sheet Asc are then
' filled: one gets a single parent-product row and the other gets the grid rows. Both are saved
' together through WExe_SO, inserting a new document or updating an existing one.
Imports DataControl
Imports DataControl.BaseTable
Imports DataControl.DC
Imports C1.Win.C1FlexGrid
Imports C1_Common

Public Class frmSOSheet_ProductDesembly

#Region "Variables and Properites Definition"
    ''' <summary>
    ''' Result of the last save, exposed through the Op property once OK has run.
    ''' </summary>
    Dim mOp As DataControl.Op
    ''' <summary>
    ''' Add_New unless a constructor sets another mode; many steps branch on Add_New versus Update.
    ''' </summary>
    Dim fm As DataControl.OP_Mode = OP_Mode.Add_New
    Dim Wa As ERP.WareHouse
    Dim Bo As ERP.Ac_Book
    Dim Ti As ERP.Ac_Title
    Dim dtSelect As DataTable
    Dim MsgTitle As String = "驻外办事处辅助管理系统"
    Dim originalDT As DataTable ' To Keep Original Information;
    ''' <summary>
    ''' The working sheet, always Asc.Ac_Sheets(1); its Entity and EntityName are set here before
    ''' they are copied to both sheets on save.
    ''' </summary>
    Dim Sheet As ERP.Ac_Sheet
    Dim Asc As ERP.t_Account_Sheet_Combine
    Dim Deleted As New ArrayList
    ''' <summary>
    ''' Set True while an existing sheet loads into the grid so fg_AfterEdit ignores edits made by
    ''' the loading itself.
    ''' </summary>
    Dim Suspend As Boolean = False

    Dim ItemFilter As String
    Dim IniItem As ArrayList
    Public ReadOnly Property Op() As DataControl.Op
        Get
            Return mOp
        End Get
    End Property
    ''' <summary>
    ''' Keyed by a grid DataRow; each value is the per-lot stock table for that row, with the amount
    ''' taken from each lot in its 批次出库数 column.
    ''' </summary>
    Public Property dicOutTable As Dictionary(Of DataRow, DataTable) = New Dictionary(Of DataRow, DataTable)
    Public Property P_PS As ERP.t_Ps_Version
#End Region

#Region "Initailise "
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用后添加任何初始化。

    End Sub

    ''' <summary>
    ''' Constructor for a new document. A working sheet is picked only for the 销售产品出库 title
    ''' combination. The Ini steps run inside Try, so any failure while building the form is shown
    ''' in a message box rather than thrown.
    ''' </summary>
    Public Sub New(ByVal xMode As DataControl.OP_Mode, ByVal xW As ERP.WareHouse, ByVal xBo As ERP.Ac_Book, ByVal xTc As ERP.t_Ac_Title_Combine)

        Me.New()
        Try
            fm = xMode
            Wa = xW
            Bo = xBo

            Asc = New ERP.t_Account_Sheet_Combine(Wa, xBo, xTc)
            Select Case xTc.Title
                Case ERP.t_Ac_Title_Combine.Title_Combine.销售产品出库
                    Sheet = Asc.Ac_Sheets(1)
                    Ti = Sheet.Ac_Title
            End Select

            IniTitle()
            IniEntity()
            IniOther()
            IniInsert()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Constructor for editing an existing combined sheet. The saved header and grid are loaded by
    ''' IniUpdate instead of building an empty sheet.
    ''' </summary>
    Public Sub New(ByVal xMode As DataControl.OP_Mode, ByVal xW As ERP.WareHouse, ByVal xB As ERP.Ac_Book, ByVal xAsc As ERP.t_Account_Sheet_Combine)

        Me.New()
        fm = xMode
        Wa = xW
        Bo = xB
        Asc = xAsc

        Sheet = xAsc.Ac_Sheets(1)
        Ti = Sheet.Ac_Title
        IniTitle()
        IniEntity()
        IniUpdate()
        IniOther()

    End Sub
    Private Sub IniTitle()

        Me.Text = Sheet.Ac_Warehouse.Name & " " & Sheet.Ac_Book.Name & " " & Sheet.Ac_Title.Act

        lblTitle.Text = Asc.Ac_Title.f_ATC_Name
        If fm = OP_Mode.Update Then
            lblTitle.Text = lblTitle.Text & "  修改单据"
        End If

    End Sub
    ''' <summary>
    ''' The entity button gets its customer handler only when the title's entity type is Customer;
    ''' with NoOption the entity controls are hidden.
    ''' </summary>
    Private Sub IniEntity()
        Select Case Sheet.Ac_Title.Entity
            Case ERP.EntityType.NoOption
                lblEntity.Visible = False
                txtEntity.Visible = False
                btnEntity.Visible = False
            Case ERP.EntityType.Customer
                lblEntity.Text = Sheet.Ac_Title.EntityName
                AddHandler btnEntity.Click, AddressOf btnEntity_Click_Customer
        End Select

        IniEntity_NoOtherOptions()
    End Sub
    ''' <summary>
    ''' Preselects values when there is no choice. If exactly one customer facility is linked to
    ''' this warehouse, it becomes the entity. If the warehouse's BOM has exactly one parent
    ''' product, that product is chosen and its children are listed with quantity 0.
    ''' </summary>
    Private Sub IniEntity_NoOtherOptions()
        Select Case Ti.ID
            Case ERP.Ac_Title.Title_No_SaleOffice.销售产品出库
                '- WareHouse CF_AW
                Dim TL As DataTable = DC.GetTable("Select Customer_Facility.CF_ID, Isnull(Customer_Chinese_Name,'')+' '+isnull(Customer_English_Name,'') As 客户,CF_Chinese_Name As [客户工厂/机构],CF_Address As 地址 " & _
                    "From Bu_Customer " & _
                    "Inner Join Customer On Bu_Customer.Customer_ID=Customer.Customer_ID " & _
                    " Inner Join Customer_Facility On Customer.Customer_ID=Customer_Facility.Customer_ID " & _
                    " Where Bu_Customer.Bu_ID=" & Bo.Bu.ID & " And Customer_Facility.CF_ID IN " & _
                    "(Select CF_AW.CF_ID From CF_AW " & _
                    DC.Join("CF_AW,Awarehouse,AW_ID") & DC.Join("Awarehouse,Warehouse,Warehouse_ID") & "Where Warehouse.Warehouse_ID=" & Wa.ID & ")", True)
                ' Zero or several matches leave the entity empty, so the user must choose it with
                ' the button.
                If TL.Rows.Count = 1 Then
                    Sheet.Entity = TL.Rows(0)("CF_ID")
                    Sheet.EntityName = TL.Rows(0)("客户工厂/机构")
                    txtEntity.Text = TL.Rows(0)("客户工厂/机构")
                End If

                '- Product_ID 
                Dim tAW_PS_BOM As DataTable = DC.GetTable("Select Distinct P_PS_ID From AW_Product_BOM Where AW_ID=" & Wa.AW_ID, True)
                If tAW_PS_BOM.Rows.Count = 1 Then
                    P_PS = New ERP.t_Ps_Version(tAW_PS_BOM.Rows(0)("P_PS_ID"))
                    txtNewProduct.Text = P_PS.Show_Name
                    Load_C_PS(P_PS, 0)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Lists the business unit's customer facilities linked to this warehouse and stores the picked
    ''' row as the sheet entity; it acts only for the 分解零件入库 title.
    ''' </summary>
    Private Sub btnEntity_Click_Customer(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Select Case Ti.ID
            Case ERP.Ac_Title.Title_No_SaleOffice.分解零件入库
                Dim xF As New ERP.frmSelectAnything
                xF.Text = "选择客户"
                xF.dgvItem.DataSource = DC.GetTable("Select Customer_Facility.CF_ID, Isnull(Customer_Chinese_Name,'')+' '+isnull(Customer_English_Name,'') As 客户,CF_Chinese_Name As [客户工厂/机构],CF_Address As 地址 " & _
                 "From Bu_Customer " & _
                 "Inner Join Customer On Bu_Customer.Customer_ID=Customer.Customer_ID " & _
                 " Inner Join Customer_Facility On Customer.Customer_ID=Customer_Facility.Customer_ID " & _
                 " Where Bu_Customer.Bu_ID=" & Bo.Bu.ID & " And Customer_Facility.CF_ID IN " & _
                 "(Select CF_AW.CF_ID From CF_AW " & _
                    DC.Join("CF_AW,Awarehouse,AW_ID") & DC.Join("Awarehouse,Warehouse,Warehouse_ID") & "Where Warehouse.Warehouse_ID=" & Wa.ID & ")", True)
                xF.dgvItem.Columns("CF_ID").Visible = False
                If xF.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Sheet.Entity = xF.dgvItem.CurrentRow.Cells("CF_ID").Value
                    Sheet.EntityName = xF.dgvItem.CurrentRow.Cells("客户工厂/机构").Value
                    txtEntity.Text = xF.dgvItem.CurrentRow.Cells("客户工厂/机构").Value
                End If
                xF.Dispose()
        End Select
    End Sub
    Private Sub IniOther()

    End Sub
    ''' <summary>
    ''' Binds an empty grid shaped by the sheet's new-content query, then applies the column layout.
    ''' </summary>
    Private Sub IniInsert()
        fg.DataSource = Nothing
        Dim dt As DataTable = DC.GetTable(Sheet.NewSheetContent_SQL(False), True)
        fg.DataSource = dt

        FormatTable()
        IniInsert_Other_Column()
        Setup_Sheet_For_Insert()
    End Sub
    ''' <summary>
    ''' CCommon is called with a column-name list and a flag. Technical id columns are hidden and
    ''' product description columns are made read-only. For real-out titles the 状态 column is always
    ''' locked, and 批次 is also locked when updating.
    ''' </summary>
    Private Sub FormatTable()
        CCommon.CFG_Hide_Columns(fg, "Ac_ID,Item_ID,IV_ID,LotID,State,LotStatus_ID", False)
        CCommon.CFG_Hide_Columns(fg, "Product_ID", False)
        CCommon.CFG_AutoSize_Columns(fg, "PS_ID,单位,版本", 0)

        fg.Cols("单位").AllowEditing = False
        CCommon.CFG_ReadOnly_Columns(fg, "Product_ID,PS_ID,名称,产品通称,客户零件号,版本,单位,数量", False)
        If Sheet.Ac_Title.Is_Real_Out And fm = OP_Mode.Update Then
            CCommon.CFG_ReadOnly_Columns(fg, "批次", False)
        End If
        If Sheet.Ac_Title.Is_Real_Out Then
            CCommon.CFG_ReadOnly_Columns(fg, "状态", False)
        End If

    End Sub

    Private Sub IniInsert_Other_Column()
        Select Case fm
            Case OP_Mode.Add_New
            Case OP_Mode.Update
        End Select

    End Sub

    Private Sub Setup_Sheet_For_Insert()
        Select Case fm
            Case OP_Mode.Add_New
        End Select
    End Sub

    ''' <summary>
    ''' Loads the saved header and rows. State defaults to "Insert" so any row added later is marked
    ''' as new, while loaded rows keep their stored State. The grid is not editable in this mode.
    ''' </summary>
    Private Sub IniUpdate()

        Suspend = True
        LoadSheet()
        fg.DataSource = Nothing
        Dim dt As DataTable = DC.GetTable(Sheet.LoadSheetContent_SQL(), True)
        dt.Columns("State").DefaultValue = "Insert"
        fg.DataSource = dt
        fg.AllowEditing = False
        FormatTable()
        IniInsert_Other_Column()
        CCommon.CFG_Hide_Columns(fg, "库存", False)
        Setup_Sheet_For_Update()
        Suspend = False

    End Sub

    Private Sub LoadSheet()

        txtRecord.Text = Sheet.Rno
        dtpDate.Value = Sheet.Ac_Day
        txtEntity.Text = Sheet.EntityName
        txtRemark.Text = Sheet.Remark

    End Sub

    ''' <summary>
    ''' In update mode the parent product, quantity and lot come from the first row of sheet 1.
    ''' Those inputs and the child recalculation button are locked so the document's structure
    ''' cannot change.
    ''' </summary>
    Private Sub Setup_Sheet_For_Update()
        If fm = OP_Mode.Update Then
            btnEntity.Enabled = False
            Select Case Ti.ID_SO
                Case ERP.Ac_Title.Title_No_SaleOffice.分解零件入库
                    Asc.Ac_Sheets(1).Load_dtSheet()
                    Dim dr As DataRow = Asc.Ac_Sheets(1).dtSheet.Rows(0)
                    If dr IsNot Nothing Then
                        Dim tPS_ID As Long = dr("PS_ID")
                        P_PS = New ERP.t_Ps_Version(tPS_ID)
                        txtNewProduct.Text = P_PS.Show_Name
                        btnSelectCombined.Enabled = False
                        txtQty.Text = dr("数量")
                        txtQty.ReadOnly = True

                        Dim tLotID As Long = dr("LotID")
                        Dim tL As New ERP.t_Lot(Bo.Bu.Lot_Table, tLotID)
                        cboLot.DropDownStyle = ComboBoxStyle.Simple
                        cboLot.Text = tL.f_LotNo
                        cboLot.Enabled = False
                    End If
                    CCommon.CFG_ReadOnly_Columns(fg, "批次", False)
                    btnCalItems.Enabled = False
            End Select
        End If
    End Sub

#End Region

    ''' <summary>
    ''' An entity is required first because the product list and the lot query are both filtered by
    ''' Sheet.Entity.
    ''' </summary>
    Private Sub btnSelectCombined_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectCombined.Click
        If Sheet.Entity = 0 Then
            MsgBox("请先选择客户。")
            Exit Sub
        End If
        Dim xF As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.sop_Combined_SuOC, {Wa.AW_ID, Bo.ID, Sheet.Entity})
        If xF.ShowDialog = Windows.Forms.DialogResult.OK Then
            P_PS = New ERP.t_Ps_Version(xF.Selected_PS_ID)
            txtNewProduct.Text = P_PS.Show_Name
            ' Lots of the chosen product held for this customer, except LotStatus_ID 108. Each
            ' label is the lot number plus stock, and includes the status name when the status is
            ' not 101.
            Dim dt As DataTable = DC.GetTable("Select Lot.LotID, " & _
                    " (Case When Lot.LotStatus_ID=101 Then Lot.LotNo + ' '+ Convert(nvarchar(50),Inv_Qty) +'个' " & _
                    " Else Lot.LotNo + ' ' + LotStatus.LotStatus + ' '+ Convert(nvarchar(50),Inv_Qty) +'个' End) " & _
                    " As NoQ " & _
                    " From " & Bo.Inv_Table & " As Inv " & _
                    " Inner Join " & Bo.Bu.Lot_Table & " As Lot On Lot.LotID=Inv.LotID " & _
                    " Inner Join LotStatus On Lot.LotStatus_ID=LotStatus.LotStatus_ID " & _
                    " Where Lot.Des_ID=" & Sheet.Entity & " And Inv.PS_ID=" & xF.Selected_PS_ID & " And Not Lot.LotStatus_ID=108", True)
            Me.cboLot.DataSource = dt
            Me.cboLot.DisplayMember = "NoQ"
            Me.cboLot.ValueMember = "LotID"
        End If
        xF.Dispose()
    End Sub


    ''' <summary>
    ''' Rebuilds the grid with one row per BOM child of the parent, quantity = Qty*C_Qty; e.g. Qty 5
    ''' and C_Qty 2 gives 10. Lot id starts at 0 and status at 101.
    ''' </summary>
    Private Sub Load_C_PS(ByVal P_PS As ERP.t_Ps_Version, ByVal Qty As Long)
        Dim dt As DataTable = DC.GetTable("Select Null As Ac_ID, PS_Version.PS_ID, PS_Version.Product_ID,Product.Item_ID, PS_Version.IV_ID," & _
                    "Product.Product_Chinese_Name As 名称,Product.Abb As 产品通称," & _
                    " Product.Product_PartNo As 客户零件号,PS_Version.PS_Version As 版本," & Qty & "*C_Qty As 数量, Item_Unit As 单位, 0 As LotID, '' As 批次, 101 As LotStatus_ID,'' As 备注,'' As State " & _
                    "From AW_Product_BOM As AW " & _
                    " Inner Join PS_Version On PS_Version.PS_ID=AW.C_PS_ID " & _
                    " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                    " Inner Join Item On Item.Item_ID=Product.Item_ID " & _
                    "Where P_PS_ID=" & CType(P_PS, ERP.t_Ps_Version).IDValue, True)
        fg.DataSource = dt
        ' With Qty 0, used for preselection, no lot numbers are generated; otherwise each child
        ' row gets a freshly issued lot number for the sheet date.
        If Qty > 0 Then
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim n As DataRow = dt.Rows(i)
                Dim PSID As Integer = n.Item("PS_ID")
                Dim PS As New ERP.t_Ps_Version(CLng(PSID))
                n.Item("批次") = ERP.t_Lot.NewLotNo(Bo.Bu.Lot_Table, Bo.Bu.ID, Bo.ID, PS.f_IV_ID, dtpDate.Value)
            Next
        End If
        FormatTable()
    End Sub

    ''' <summary>
    ''' Fetches the stock-by-lot table for this row's product and the current entity. Dictionary.Add
    ''' throws if the row already has an entry.
    ''' </summary>
    Private Sub Ini_DicDrDataTable_802(ByVal dr As DataRow)
        Dim PSID As Integer = dr.Item("PS_ID")
        Dim tEID As Integer = Sheet.Entity
        Dim dt As DataTable = Sheet.Ac_Book.dtGet_SO_Inv_Good(tEID, PSID)
        dicOutTable.Add(dr, dt)
    End Sub


    Private Sub btnEntity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEntity.Click

    End Sub

    ''' <summary>
    ''' Fills the record number from the chosen date.
    ''' </summary>
    Private Sub btnFillNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFillNo.Click
        txtRecord.Text = DataControl.AA.DateToString(dtpDate.Value)
    End Sub

    ''' <summary>
    ''' Recalculates the child rows from the entered parent quantity. The Decimal is passed to a
    ''' Long parameter, so a fractional entry is rounded to a whole number.
    ''' </summary>
    Private Sub btnCalItems_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCalItems.Click
        If P_PS Is Nothing Then Exit Sub
        If IsNumeric(txtQty.Text) Then
            Dim Qty As Decimal = CDec(txtQty.Text)
            Load_C_PS(P_PS, Qty)
        Else
            MsgBox("请输入分解产品的个数。")
        End If


    End Sub

#Region "Change sheet row State"

    ''' <summary>
    ''' Reacts to grid edits only when not loading. Quantity or status edits mark the row for
    ''' update. Sale-out titles in new mode also keep the lot allocation and the quantity in step
    ''' with each other.
    ''' </summary>
    Private Sub fg_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fg.AfterEdit
        If Suspend = False Then
            If fg.Cols(e.Col).Name = "数量" Then ChangeRowState(e.Row)
            If fg.Cols(e.Col).Name = "状态" Then
                Dim n As String = fg(e.Row, e.Col)
                ' The typed status name is looked up; on any exception it is ignored and
                ' LotStatus_ID keeps its old value.
                Try
                    Dim tLS As New ERP.t_LotStatus
                    tLS.ExistAndFill("LotStatus='" & Replace(n, "'", "''") & "'")
                    fg(e.Row, "LotStatus_ID") = tLS.IDValue
                Catch ex As Exception

                End Try
                ChangeRowState(e.Row)
            End If

            If DC.Equals_Any(Sheet.Ac_Title.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.销售产品出库) AndAlso fm = OP_Mode.Add_New Then
                If fg.Cols(e.Col).Name = "数量" Then
                    Dim DrSheet As DataRow = fg.Rows(e.Row).DataSource.Row
                    UpdateDrDataTable_802(DrSheet)
                End If

                ' After a lot edit the quantity becomes the sum allocated across lots; this
                ' requires the row to already have an entry in dicOutTable, otherwise the lookup
                ' throws.
                If fg.Cols(e.Col).Name = "批次" Then
                    Dim DrSheet As DataRow = fg.Rows(e.Row).DataSource.Row
                    Dim Q As Decimal = CDec(DC.Isnull(dicOutTable(DrSheet).Compute("Sum(批次出库数)", ""), 0))
                    DrSheet("数量") = Q
                    fg.Invalidate(e.Row, fg.Cols("数量").Index)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only in update mode, and only rows whose State is an empty string, become "Update". Rows
    ''' already "Insert" or "Update" and rows with a null State are left as they are.
    ''' </summary>
    Private Sub ChangeRowState(ByVal RI As Integer)
        If fm = OP_Mode.Add_New Then 'or None
        ElseIf fm = OP_Mode.Update Then
            If Not IsDBNull(fg(RI, "State")) Then
                If fg(RI, "State") = "" Then fg(RI, "State") = "Update"
            End If
        End If
    End Sub

#End Region

#Region " Retrieve Lot No.  "

    ''' <summary>
    ''' Spreads the row's quantity over the entity's lots in the order returned, filling each lot
    ''' fully before the next. E.g. 250 over lots of 100 and 200 gives 100 and 150. If stock runs
    ''' out every lot is taken whole and the rest is not allocated. The table is then stored for the
    ''' row and summarised into 批次.
    ''' </summary>
    Private Sub UpdateDrDataTable_802(ByVal dr As DataRow)
        Dim tEID As Integer = Sheet.Entity
        Dim PSID As Integer = dr.Item("PS_ID")
        Dim Q As Decimal = CDec(Isnull(dr("数量"), 0))

        Dim dt As DataTable = Sheet.Ac_Book.dtGet_SO_Inv_Good(tEID, PSID)

        For i As Integer = 0 To dt.Rows.Count - 1
            Dim rQ As Decimal = dt.Rows(i).Item("库存数量")
            If Q <= rQ Then
                dt.Rows(i).Item("批次出库数") = Q
                Exit For
            Else
                dt.Rows(i).Item("批次出库数") = rQ
                Q = Q - rQ
            End If
        Next
        dicOutTable(dr) = dt
        dr("批次") = Sheet.Ac_Book.dtGet_SO_Inv_String(dt)

    End Sub

#End Region


#Region "Click OK"

    ''' <summary>
    ''' Validation must pass before anything is written. Fill_ASC moves the form values into Asc,
    ''' then the executor inserts or updates. Setting DialogResult closes the modal form with OK, so
    ''' callers read Op afterwards.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If Check_Sheet() = False Then
            Exit Sub
        End If

        Fill_ASC()
        If fm = OP_Mode.Add_New Then
            Dim xEx As New WExe_SO
            mOp = xEx.Insert_CT_Many(Asc)
        Else
            Dim xEx As New WExe_SO
            mOp = xEx.Update_CT_Sheets(Asc)
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

#Region "Check Sheet"
    ''' <summary>
    ''' Checks run in order and stop at the first failure with a message. A lot is required only for
    ''' new documents because in update mode the lot is fixed. Finally the child quantities must
    ''' match the BOM.
    ''' </summary>
    Private Function Check_Sheet() As Boolean
        If Sheet.Ac_Title.Entity > 0 Then
            If Sheet.Entity = 0 Then
                MsgBox("尚未选择发生方。", MsgBoxStyle.Information, MsgTitle)
                Return False
            End If
        End If

        If txtRecord.Text.Trim = "" Then
            MsgBox("尚未输入单据号。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If


        If P_PS Is Nothing Then
            MsgBox("尚未选择出库的分解产品。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        If fm = OP_Mode.Add_New AndAlso cboLot.SelectedValue Is Nothing Then
            MsgBox("尚未选择出库的分解产品的批次。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        If txtQty.Text.Trim = "" Then
            MsgBox("尚未选择出库的分解产品的数量。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        If Not IsNumeric(txtQty.Text.Trim) Then
            MsgBox("尚未选择出库的分解产品的数量。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        If DirectCast(fg.DataSource, DataTable).Rows.Count = 0 Then
            MsgBox("尚未选择入库的子总成/零件的数量。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        If Not Check_Data_Desembly_Match_Qty() Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' For each BOM child of the parent, the grid quantities for that PS_ID are summed and must
    ''' equal C_Qty times the entered parent quantity. E.g. C_Qty 3 and quantity 4 needs a total of
    ''' 12, and a missing child sums to 0. Grid rows for products not in the BOM are not checked.
    ''' </summary>
    Private Function Check_Data_Desembly_Match_Qty() As Boolean
        Dim dt As DataTable = DirectCast(fg.DataSource, DataTable)
        Dim tBOM_dt As DataTable = DC.GetTable("Select C_PS_ID,C_Qty From AW_Product_BOM Where P_PS_ID=" & CType(P_PS, ERP.t_Ps_Version).IDValue, True)

        Dim Qty As Decimal = CDec(txtQty.Text)

        For i As Int32 = 0 To tBOM_dt.Rows.Count - 1
            Dim tpsID As Integer = tBOM_dt.Rows(i).Item("C_PS_ID")
            Dim Ps_Qty As Decimal = tBOM_dt.Rows(i).Item("C_Qty")
            Dim SheetPsItemQty As Decimal = CDec(Isnull(Find_In_Table_Compute(dt, "PS_ID", New Object() {tpsID}, "Sum(数量)"), 0))
            If SheetPsItemQty <> Ps_Qty * Qty Then
                Dim tPS As New ERP.t_Ps_Version(CLng(tpsID))
                MsgBox("分解出库的子总成(" & tPS.Show_PartNo_Name & ")的数量不相符。")
                Return False
            End If
        Next
        Return True
    End Function

#End Region
    ''' <summary>
    ''' Only the 销售产品出库 combination is filled; other titles leave Asc unchanged before saving.
    ''' </summary>
    Private Sub Fill_ASC()
        Select Case Asc.Ac_Title.Title
            Case ERP.t_Ac_Title_Combine.Title_Combine.销售产品出库
                If fm = OP_Mode.Add_New Then Fill_ASC_18()
                If fm = OP_Mode.Update Then Fill_ASC_18_Update()
        End Select
    End Sub
    ''' <summary>
    ''' Both sheets get the same header values: date, entity, record number and remark. Sheet 0
    ''' receives one parent row with the chosen lot and its status, and sheet 1 receives the grid's
    ''' child rows.
    ''' </summary>
    Private Sub Fill_ASC_18()
        Asc.Ac_Sheets(0).FillIn(dtpDate.Value.Date, Sheet.Entity, Sheet.EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)
        Asc.Ac_Sheets(1).FillIn(dtpDate.Value.Date, Sheet.Entity, Sheet.EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)

        Dim dt As DataTable = DirectCast(fg.DataSource, DataTable)
        Dim dtIn As DataTable = dt.Clone

        ' The row is added before its fields are set; columns not set stay null in the cloned
        ' schema.
        Dim nr As DataRow = dtIn.NewRow : dtIn.Rows.Add(nr)
        nr("Item_ID") = CType(P_PS, ERP.t_Ps_Version).Product.f_Item_ID
        nr("IV_ID") = P_PS.f_IV_ID
        nr("Product_ID") = P_PS.f_Product_ID
        nr("PS_ID") = P_PS.IDValue
        ' SelectedValue is non-null here because Check_Sheet requires it in new mode.
        Dim tLotID As Long = cboLot.SelectedValue
        nr("LotID") = tLotID
        Dim tL As New ERP.t_Lot(Sheet.Bu.Lot_Table, tLotID)
        nr("LotStatus_ID") = tL.f_LotStatus_ID
        nr("批次") = tL.f_LotNo
        nr("数量") = Me.txtQty.Text

        Asc.Ac_Sheets(0).dtSheet = dtIn
        Asc.Ac_Sheets(1).dtSheet = dt

    End Sub
    ''' <summary>
    ''' Both headers are refilled and sheet 0 takes the grid. The first row of sheet 1 gets the
    ''' entered quantity and is marked "Update" only when its stored quantity differs from the text
    ''' box.
    ''' </summary>
    Private Sub Fill_ASC_18_Update()
        Asc.Ac_Sheets(0).FillIn(dtpDate.Value.Date, Sheet.Entity, Sheet.EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)
        Asc.Ac_Sheets(1).FillIn(dtpDate.Value.Date, Sheet.Entity, Sheet.EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)

        Dim dt As DataTable = DirectCast(fg.DataSource, DataTable)
        Asc.Ac_Sheets(0).dtSheet = dt
        Dim dtIn As DataTable = dt.Clone

        Dim tSheet As DataRow = Asc.Ac_Sheets(1).dtSheet.Rows(0)

        If Asc.Ac_Sheets(1).dtSheet.Rows(0)("数量") <> Me.txtQty.Text Then tSheet("State") = "Update"
        tSheet("数量") = Me.txtQty.Text

    End Sub

#End Region

    ''' <summary>
    ''' Expands each grid row into one row per lot whose 批次出库数 is positive, copying the row and
    ''' setting its lot id, lot number, quantity and, when both tables have the column, status.
    ''' Every grid row must have an entry in dicOutTable, or the indexer throws.
    ''' </summary>
    Private Function Get_Sheet_In_Data_Table() As DataTable
        Dim dt As DataTable = DirectCast(fg.DataSource, DataTable)
        Dim dt_new As DataTable = dt.Clone

        For i As Integer = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(i)
            Dim dt_out As DataTable = dicOutTable(dr)
            For j As Integer = 0 To dt_out.Rows.Count - 1
                Dim dr_out As DataRow = dt_out.Rows(j)
                If DC.Isnull(dr_out.Item("批次出库数"), 0) > 0 Then
                    Dim pLotID As Long = dr_out.Item("LotID")
                    Dim dr_new As DataRow = dt_new.NewRow
                    CopyRow(dr, dr_new)
                    dr_new("LotID") = pLotID
                    dr_new("数量") = dr_out.Item("批次出库数")
                    dr_new("批次") = New ERP.t_Lot(Sheet.Bu.Lot_Table, pLotID).f_LotNo
                    If dt.Columns.Contains("LotStatus_ID") And dt_out.Columns.Contains("LotStatus_ID") Then dr_new("LotStatus_ID") = dr_out.Item("LotStatus_ID")
                    dt_new.Rows.Add(dr_new)
                End If
            Next

        Next

        Return dt_new
    End Function

    ''' <summary>
    ''' Shows the sum of the selected cells.
    ''' </summary>
    Private Sub fg_SelChange(sender As Object, e As EventArgs) Handles fg.SelChange
        lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(fg)
    End Sub
End Class
