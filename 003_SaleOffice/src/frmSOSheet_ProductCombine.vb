' Edits a pair of linked inventory sheets for one assembly operation. Ac_Sheets(0) issues the
' component sub-assemblies and Ac_Sheets(1) receives the assembled product into stock. The grid fg
' lists component rows built from AW_Product_BOM and scaled by the assembly quantity. Each grid
' row is spread over stock lots into a per-row lot table kept in dicOutTable. On OK, Check_Sheet
' validates the form and Fill_ASC turns the grid and that dictionary into the two sheet tables.
' WExe_SO then saves them and the result is exposed through Op.
Imports DataControl
Imports C1_Common

Public Class frmSOSheet_ProductCombine
    ''' <summary>
    ''' Set by btnOK_Click from the save call; callers read it through Op after the dialog returns
    ''' OK.
    ''' </summary>
    Private mOp As Op
    Public ReadOnly Property Op() As Op
        Get
            Return mOp
        End Get
    End Property
    ''' <summary>
    ''' Chooses between the insert and update paths in nearly every method; the parameterless
    ''' constructor leaves it at Insert.
    ''' </summary>
    Private fm As OP_Mode = OP_Mode.Insert

    Private Wa As ERP.WareHouse
    Private Bo As ERP.Ac_Book
    Private Ti As ERP.Ac_Title

    Private dtSelect As DataTable
    Private MsgTitle As String = "驻外办事处辅助管理系统"

    Private originalDT As DataTable
    ''' <summary>
    ''' Always Asc.Ac_Sheets(0), the issuing sheet for the components; its title, book and entity
    ''' drive the lookups and checks.
    ''' </summary>
    Private Sheet As ERP.Ac_Sheet
    Private Asc As ERP.t_Account_Sheet_Combine
    Private Deleted As New ArrayList

    ''' <summary>
    ''' True while IniUpdate fills the grid, so fg_AfterEdit ignores the edits made by loading.
    ''' </summary>
    Private Suspend As Boolean = False
    Private ItemFilter As String
    Private IniItem As ArrayList

    ''' <summary>
    ''' Keyed by the grid's own DataRow objects; each value holds that row's candidate lots, with
    ''' 批次出库数 giving the quantity taken from each lot. Get_Sheet_Out_Data_Table expects every grid
    ''' row to have an entry.
    ''' </summary>
    Public Property dicOutTable() As New Dictionary(Of DataRow, DataTable)

    Private _P_PS As ERP.t_Ps_Version
    Public Property P_PS() As ERP.t_Ps_Version
        Get
            Return _P_PS
        End Get
        Set(ByVal value As ERP.t_Ps_Version)
            _P_PS = value
        End Set
    End Property

#Region "Constructor"

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' Insert path: builds a new combined sheet from the warehouse, book and combine title, then
    ''' prepares an empty grid.
    ''' </summary>
    Public Sub New(ByVal xMode As OP_Mode, ByVal xW As ERP.WareHouse, ByVal xBo As ERP.Ac_Book, ByVal xTc As ERP.t_Ac_Title_Combine)
        Me.New()
        Try
            fm = xMode
            Wa = xW
            Bo = xBo

            ' Only the 简单装配 combine title sets Sheet and Ti here, and the Ini methods below read
            ' both.
            Asc = New ERP.t_Account_Sheet_Combine(Wa, xBo, xTc)
            Select Case xTc.Title
                Case ERP.t_Ac_Title_Combine.Title_Combine.简单装配
                    Me.Sheet = Me.Asc.Ac_Sheets(0)
                    Me.Ti = Me.Sheet.Ac_Title
            End Select

            'initialize window members
            IniTitle()
            IniEntity()
            IniOther()
            IniInsert()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Update path: reuses an existing combined sheet and loads its saved rows instead of an empty
    ''' template.
    ''' </summary>
    Public Sub New(ByVal xMode As OP_Mode, ByVal xW As ERP.WareHouse, ByVal xB As ERP.Ac_Book, ByVal xAsc As ERP.t_Account_Sheet_Combine)
        Me.New()
        fm = xMode
        Wa = xW
        Bo = xB
        'load sheet object
        Asc = xAsc
        Me.Sheet = Me.Asc.Ac_Sheets(0)
        Me.Ti = Me.Sheet.Ac_Title

        'initialize window members
        IniTitle()
        IniEntity()
        IniUpdate()
        IniOther()
    End Sub

#End Region

    Private Sub IniTitle()
        ' The caption joins the warehouse, book and title names with spaces.
        Me.Text = Me.Sheet.Ac_Warehouse.Name & " " & Me.Sheet.Ac_Book.Name & " " & Me.Sheet.Ac_Title.Act

        Me.lblTitle.Text = Asc.Ac_Title.f_ATC_Name

        ' Update mode appends a marker to the title label.
        If fm = OP_Mode.Update Then
            Me.lblTitle.Text = Me.lblTitle.Text & "  修改单据"
        End If

    End Sub

    Private Sub IniEntity()
        ' When the title has no entity, the entity controls are hidden; for the customer entity
        ' type the picker handler is attached here at run time, not through Handles.
        Select Case Me.Sheet.Ac_Title.Entity
            Case ERP.EntityType.no
                Me.lblEntity.Visible = False
                Me.txtEntity.Visible = False
                Me.btnEntity.Visible = False
            Case ERP.EntityType.Customer_笨鸟中心2
                Me.lblEntity.Text = Me.Sheet.Ac_Title.EntityName
                AddHandler Me.btnEntity.Click, AddressOf Me.btnEntity_Click_Customer
        End Select

        ' Runs for every entity type and may preselect the customer and the assembled product.
        IniEntity_NoOtherOptions()
    End Sub

    'there is only one choice for prefix
    Private Sub IniEntity_NoOtherOptions()
        ' For 产成品入库, lists the business unit's customer facilities that are linked to this
        ' warehouse through CF_AW and Awarehouse.
        Select Case Ti.ID
            Case ERP.Ac_Title.Title_No_SaleOffice.产成品入库
                Dim Dt As DataTable
                Dt = DC.GetTable("Select Customer_Facility.CF_ID, Isnull(Customer_Chinese_Name,'')+' '+isnull(Customer_English_Name,'') As 客户,CF_Chinese_Name As [客户工厂/机构],CF_Address As 地址 " & _
                                     "From Bu_Customer Inner Join Customer On Bu_Customer.Customer_ID=Customer.Customer_ID " & _
                                     " Inner Join Customer_Facility On Customer.Customer_ID=Customer_Facility.Customer_ID " & _
                                     " Where Bu_Customer.Bu_ID=" & Bo.Bu.ID & _
                                    " And Customer_Facility.CF_ID IN (Select CF_AW.CF_ID From CF_AW " & DC.Join("CF_AW,Awarehouse,AW_ID") & DC.Join("Awarehouse,Warehouse,Warehouse_ID") & _
                                           "Where Warehouse.Warehouse_ID=" & Wa.ID & ")" _
                                    , True)
                ' A single candidate is chosen automatically; with none or several, the user must
                ' pick one with btnEntity.
                If Dt.Rows.Count = 1 Then
                    Me.Sheet.Entity = Dt.Rows(0).Item("CF_ID")
                    Me.Sheet.EntityName = Dt.Rows(0).Item("客户工厂/机构")
                    Me.txtEntity.Text = Dt.Rows(0).Item("客户工厂/机构")
                End If

                ' Likewise, if the warehouse's BOM has exactly one parent product version, that
                ' product is preselected and its components are shown with quantity 0.
                Dim Dt_PS_ID As DataTable = DC.GetTable("Select Distinct P_PS_ID From AW_Product_BOM Where AW_ID=" & Wa.AW_ID, True)
                If Dt_PS_ID.Rows.Count = 1 Then
                    P_PS = New ERP.t_Ps_Version(Dt_PS_ID.Rows(0)("P_PS_ID"))
                    txtNewProduct.Text = P_PS.Show_Name
                    Load_C_PS(P_PS, 0)
                End If

        End Select

    End Sub

    Private Sub btnEntity_Click_Customer(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' For 产成品入库 the list is limited to facilities linked to this warehouse; for any other
        ' title it holds every facility of the business unit.
        Select Case Ti.ID
            Case ERP.Ac_Title.Title_No_SaleOffice.产成品入库
                Dim ASP As New ERP.frmSelectAnything
                ASP.Text = "选择客户"
                ASP.dgvItem.DataSource = DC.GetTable("Select Customer_Facility.CF_ID, Isnull(Customer_Chinese_Name,'')+' '+isnull(Customer_English_Name,'') As 客户,CF_Chinese_Name As [客户工厂/机构],CF_Address As 地址 " & _
                                      "From Bu_Customer Inner Join Customer On Bu_Customer.Customer_ID=Customer.Customer_ID " & _
                                      " Inner Join Customer_Facility On Customer.Customer_ID=Customer_Facility.Customer_ID " & _
                                      " Where Bu_Customer.Bu_ID=" & Bo.Bu.ID & _
                                      " And Customer_Facility.CF_ID IN (Select CF_AW.CF_ID From CF_AW " & DC.Join("CF_AW,Awarehouse,AW_ID") & DC.Join("Awarehouse,Warehouse,Warehouse_ID") & _
                                              "Where Warehouse.Warehouse_ID=" & Wa.ID & ")" _
                                       , True)
                ' CF_ID stays in the data source so the selected row's id can still be read after
                ' it is hidden.
                ASP.dgvItem.Columns("CF_ID").Visible = False
                If ASP.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Sheet.Entity = ASP.dgvItem.CurrentRow.Cells("CF_ID").Value
                    Me.Sheet.EntityName = ASP.dgvItem.CurrentRow.Cells("客户工厂/机构").Value
                    Me.txtEntity.Text = ASP.dgvItem.CurrentRow.Cells("客户工厂/机构").Value
                End If
                ASP.Dispose()
            Case Else
                Dim ASP As New ERP.frmSelectAnything
                ASP.Text = "选择客户"
                ASP.dgvItem.DataSource = DC.GetTable("Select Customer_Facility.CF_ID, Isnull(Customer_Chinese_Name,'')+' '+isnull(Customer_English_Name,'') As 客户,CF_Chinese_Name As [客户工厂/机构],CF_Address As 地址 " & _
                                      "From Bu_Customer Inner Join Customer On Bu_Customer.Customer_ID=Customer.Customer_ID " & _
                                      " Inner Join Customer_Facility On Customer.Customer_ID=Customer_Facility.Customer_ID " & _
                                      " Where Bu_Customer.Bu_ID=" & Bo.Bu.ID _
                                       , True)
                ASP.dgvItem.Columns("CF_ID").Visible = False
                If ASP.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Sheet.Entity = ASP.dgvItem.CurrentRow.Cells("CF_ID").Value
                    Me.Sheet.EntityName = ASP.dgvItem.CurrentRow.Cells("客户工厂/机构").Value
                    Me.txtEntity.Text = ASP.dgvItem.CurrentRow.Cells("客户工厂/机构").Value
                End If
                ASP.Dispose()
        End Select
    End Sub


    Private Sub IniOther()

    End Sub

    Private Sub IniInsert()
        ' The data source is cleared before the new template table is bound, so the grid rebuilds
        ' its columns.
        Me.fg.DataSource = Nothing
        Dim Dt As DataTable = DC.GetTable(Me.Sheet.NewSheetContent_SQL(False), True)
        Me.fg.DataSource = Dt

        FormatTable()
        IniInsert_Other_Column()
        Setup_Sheet_For_Insert()
    End Sub

    Private Sub FormatTable()
        ' Hides key and bookkeeping columns and locks the descriptive product columns so that only
        ' quantities, lots and status stay editable.
        CCommon.cfg_Hide_Columns(Me.fg, "Ac_ID,Item_ID,IV_ID,LotID,State,LotStatus_ID")
        CCommon.cfg_Hide_Columns(Me.fg, "Product_ID")

        CCommon.cfg_AutoSize_Columns(Me.fg, "PS_ID,单位,版本", 0)
        fg.Cols("单位").AllowEditing = False

        CCommon.cfg_ReadOnly_Columns(Me.fg, "Product_ID,PS_ID,名称,产品通称,客户零件号,版本,单位,库存")

        ' On sheets that really issue stock, lots are locked when updating, and the status column
        ' is always locked.
        If Me.Sheet.Ac_Title.Is_Real_Out And Me.fm = OP_Mode.Update Then
            CCommon.cfg_ReadOnly_Columns(Me.fg, "批次")
        End If
        If Me.Sheet.Ac_Title.Is_Real_Out Then
            CCommon.cfg_ReadOnly_Columns(Me.fg, "状态")
        End If


    End Sub

    Private Sub IniInsert_Other_Column()
        Select Case fm
            Case OP_Mode.Insert
            Case OP_Mode.Update
        End Select
    End Sub

    Private Sub Setup_Sheet_For_Insert()
        Select Case fm
            Case OP_Mode.Insert
        End Select
    End Sub

    Private Sub IniUpdate()
        ' Suspend stays on until loading ends so that fg_AfterEdit does not treat loaded values as
        ' user edits.
        Suspend = True
        LoadSheet()

        Me.fg.DataSource = Nothing
        Dim Dt As DataTable = DC.GetTable(Me.Sheet.LoadSheetContent_SQL, True)
        ' Rows the user adds afterwards default to State "Insert"; loaded rows keep their stored
        ' State, which ChangeRowState reads.
        Dt.Columns("State").DefaultValue = "Insert"
        Me.fg.DataSource = Dt

        FormatTable()
        IniInsert_Other_Column()

        ' Stock on hand has no meaning for a saved sheet, so the column is hidden.
        CCommon.cfg_Hide_Columns(Me.fg, "库存")

        Setup_Sheet_For_Update()
        Suspend = False

    End Sub

    Private Sub LoadSheet()
        Me.txtRecord.Text = Me.Sheet.Rno
        Me.dtpDate.Value = Me.Sheet.Ac_Day
        Me.txtEntity.Text = Me.Sheet.EntityName
        Me.txtRemark.Text = Me.Sheet.Remark

    End Sub

    Private Sub Setup_Sheet_For_Update()
        Select Case Me.fm
            Case OP_Mode.Update
                ' In update mode the customer cannot change, and for 产成品入库 the assembled product,
                ' lot and quantity are restored from the receiving sheet.
                Me.btnEntity.Enabled = False

                Select Case Me.Ti.ID_SO
                    Case ERP.Ac_Title.Title_No_SaleOffice.产成品入库
                        ' The first row of Ac_Sheets(1) holds the assembled product that was
                        ' received.
                        Asc.Ac_Sheets(1).Load_dtSheet()
                        Dim Dr As DataRow = Asc.Ac_Sheets(1).dtSheet.Rows(0)
                        If Dr IsNot Nothing Then
                            Dim xP_PS_ID As Long = Dr("PS_ID")
                            Me.P_PS = New ERP.t_Ps_Version(xP_PS_ID)
                            Me.txtNewProduct.Text = P_PS.Show_Name()
                            Me.txtLotNo.Text = Dr("批次")
                            Me.txtQty.Text = Dr("数量")
                        End If

                        ' Lots, automatic lot filling and component recalculation are locked
                        ' because the component lines are already saved.
                        CCommon.cfg_ReadOnly_Columns(Me.fg, "批次")

                        Me.cbAutoLot.Visible = False
                        Me.btnCalItems.Enabled = False
                End Select
        End Select
    End Sub


    Private Sub btnSelectCombined_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectCombined.Click
        ' Entity 0 means no customer has been chosen; the product list and stock lookups below
        ' depend on it.
        If Me.Sheet.Entity = 0 Then
            MsgBox("请先选择客户。")
            Return
        End If
        ' The picker is limited to 内装总成 products of this warehouse's AW_ID.
        Dim SFP As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.内装总成, {Wa.AW_ID})
        If SFP.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.P_PS = New ERP.t_Ps_Version(SFP.Selected_PS_ID)
            ' Only the product changes here; the component grid is rebuilt when btnCalItems is
            ' pressed.
            Me.txtNewProduct.Text = Me.P_PS.Show_Name()

        End If
        SFP.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the BOM of the chosen parent version, with each component's 数量 set to
    ''' Qty times its C_Qty. For example, Qty 5 with C_Qty 2 gives 10. LotID, 批次 and State start
    ''' empty and 库存 starts at 0.
    ''' </summary>
    Private Sub Load_C_PS(ByVal P_PS As ERP.t_Ps_Version, ByVal Qty As Long)
        Dim Dt As DataTable = DC.GetTable("Select Null As Ac_ID, PS_Version.PS_ID, PS_Version.Product_ID,Product.Item_ID, PS_Version.IV_ID,Product.Product_Chinese_Name As 名称,Product.Abb As 产品通称, Product.Product_PartNo As 客户零件号,PS_Version.PS_Version As 版本,0.0 As 库存," & Qty & "*C_Qty As 数量, Item_Unit As 单位, 0 As LotID, '' As 批次, '' As 备注,'' As State " & _
                                    "From AW_Product_BOM As AW " & _
                                    " Inner Join PS_Version On PS_Version.PS_ID=AW.C_PS_ID" & _
                                    " Inner Join Product On Product.Product_ID=PS_Version.Product_ID" & _
                                    " Inner Join Item On Item.Item_ID=Product.Item_ID" & _
                                    " Where P_PS_ID=" & P_PS.IDValue _
                                    , True)
        Me.fg.DataSource = Dt
        ' With Qty 0 the rows only show the BOM structure; no stock lookup or lot allocation is
        ' made and dicOutTable gets no entries.
        If Qty > 0 Then
            fg.Cols("批次").Editor = Me.LotEditor
            For RI As Integer = 0 To Dt.Rows.Count - 1
                With Dt.Rows(RI)
                    Dim SID As Integer = .Item("PS_ID")
                    ' Stock on hand for this customer facility and component version.
                    .Item("库存") = Me.Sheet.Ac_Book.Get_SO_Inv_Good(Me.Sheet.Entity, SID)

                    ' Spreads the row's quantity over the available lots and writes the lot
                    ' summary into 批次.
                    UpdateDrDataTable_802(Dt.Rows(RI))
                    ' The lot column stays visible only when automatic lot filling is checked.
                    CCommon.cfg_Hide_Columns(Me.fg, "批次", Me.cbAutoLot.Checked = False)
                End With
            Next
        End If
        FormatTable()
    End Sub

    ''' <summary>
    ''' Seeds the dictionary with the lot table for one row without allocating anything;
    ''' Dictionary.Add throws if the row already has an entry.
    ''' </summary>
    Private Sub Ini_DicDrDataTable_802(ByVal dr As DataRow)
        With Me.Sheet.Ac_Book
            Dim PS_ID As Integer = dr("PS_ID")
            Dim CF_ID As Integer = Me.Sheet.Entity
            Dim Dt As DataTable = .dtGet_SO_Inv_Good(CF_ID, PS_ID)
            dicOutTable.Add(dr, Dt)
        End With
    End Sub

    Private Sub btnFillLotno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFillLotno.Click
        ' A lot number can be generated only after the assembled product is chosen, because its
        ' IV_ID is part of the input.
        If Me.P_PS Is Nothing = False Then
            Me.txtLotNo.Text = ERP.t_Lot.NewLotNo(Me.Bo.Bu.Lot_Table, Me.Bo.Bu.ID, Me.Bo.ID, Me.P_PS.f_IV_ID, Me.dtpDate.Value)
        End If
    End Sub

    Private Sub btnEntity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEntity.Click

    End Sub

    Private Sub btnFillNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFillNo.Click
        ' The record number is derived from the sheet date.
        Me.txtRecord.Text = AA.DateToString(Me.dtpDate.Value)
    End Sub


    Private Sub btnCalItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalItems.Click
        ' A fractional quantity is rounded to a whole number when passed to Load_C_PS, whose Qty
        ' parameter is Long.
        If IsNumeric(Me.txtQty.Text) AndAlso Me.P_PS IsNot Nothing Then
            Dim Qty As Decimal = Me.txtQty.Text
            Load_C_PS(Me.P_PS, Qty)
        End If
    End Sub

    Private Sub fg_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fg.AfterEdit
        ' Skips all handling while IniUpdate is loading data.
        If Me.Suspend = True Then Exit Sub
        Select Case fg.Cols(e.Col).Name
            Case "数量"
                ChangeRowState(e.Row)
            Case "状态"
                ' Looks up the id of the typed status text, with single quotes doubled for the SQL
                ' filter. If the lookup fails, the error is ignored and LotStatus_ID keeps its old
                ' value.
                Dim LotStatus As String = Me.fg(e.Row, e.Col)
                Try
                    Dim Lot_Status As New ERP.t_LotStatus
                    Lot_Status.ExistAndFill("LotStatus='" & Replace(LotStatus, "'", "''") & "'")
                    Me.fg(e.Row, "LotStatus_ID") = Lot_Status.IDValue
                Catch ex As Exception

                End Try
                ChangeRowState(e.Row)
        End Select

        ' Lot allocation is kept in step only for new 产成品入库 sheets.
        If DC.Equals_Any(Me.Sheet.Ac_Title.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.产成品入库) AndAlso fm = OP_Mode.Insert Then
            Select Case fg.Cols(e.Col).Name
                Case "数量"
                    Dim dr As DataRow = fg.Rows(e.Row).DataSource.Row
                    ' Changing a quantity reallocates the row over its lots from the start.
                    UpdateDrDataTable_802(dr)
                Case "批次"
                    Dim dr As DataRow = fg.Rows(e.Row).DataSource.Row
                    ' After the lot dropdown edits the row's lot table, the row quantity becomes
                    ' the sum of the per-lot quantities; no lots gives 0.
                    Dim QtySO As Decimal = DC.Isnull(dicOutTable(dr).Compute("Sum(批次出库数)", ""), 0)
                    dr("数量") = QtySO
                    fg.Invalidate(e.Row, fg.Cols("数量").Index)
            End Select

        End If
    End Sub

    Private Sub fg_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fg.BeforeEdit
        ' Before a lot cell is edited, the dropdown gets this row's product, current quantity and
        ' the shared dictionary so that it can edit the row's lot table in place.
        If fm = OP_Mode.Insert AndAlso DC.Equals_Any(Me.Sheet.Ac_Title.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.产成品入库) Then
            Select Case fg.Cols(e.Col).Name
                Case "批次"
                    Dim PS_ID As Long = fg(e.Row, "PS_ID")
                    Dim Qty As Decimal = DC.Isnull(fg(e.Row, "数量"), 0)
                    Dim dr As DataRow = fg.Rows(e.Row).DataSource.Row
                    Ini_LotEditor(dr, PS_ID, Qty)
            End Select
        End If
    End Sub

    Private Sub Ini_LotEditor(ByVal Dr As DataRow, ByVal PS_ID As Long, ByVal IniOutQty As Decimal)
        CType(Me.LotEditor.DropDownForm, ucSelectLots).Ini_Editor(Me.Sheet, Me.Sheet.Entity, PS_ID, IniOutQty, Dr, dicOutTable)
    End Sub

    ''' <summary>
    ''' Only update mode tracks changes: a row whose State is an empty string becomes "Update",
    ''' while "Insert" and DBNull values stay as they are.
    ''' </summary>
    Private Sub ChangeRowState(ByVal RI As Integer)
        Select Case Me.fm
            Case OP_Mode.Insert

            Case OP_Mode.Update
                If Not IsDBNull(Me.fg(RI, "State")) AndAlso Me.fg(RI, "State") = "" Then
                    Me.fg(RI, "State") = "Update"
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Fills 批次出库数 greedily in the order dtGet_SO_Inv_Good returns the lots. For 数量 10 and lots
    ''' holding 4, 3 and 8, the result is 4, 3 and 3, and the loop stops there. If 数量 is larger than
    ''' all stock, each lot gives its full stock and the rest is left unallocated.
    ''' </summary>
    Private Sub UpdateDrDataTable_802(ByVal dr As DataRow)
        With Me.Sheet.Ac_Book
            Dim CF_ID As Integer = Me.Sheet.Entity
            Dim PS_ID As Integer = dr("PS_ID")
            Dim QtySO As Decimal = DC.Isnull(dr("数量"), 0)
            Dim Dt As DataTable = .dtGet_SO_Inv_Good(CF_ID, PS_ID)
            For R As Integer = 0 To Dt.Rows.Count - 1
                Dim Qty_Dt As Decimal = Dt.Rows(R)("库存数量")
                If QtySO <= Qty_Dt Then
                    Dt.Rows(R)("批次出库数") = QtySO
                    Exit For
                Else
                    Dt.Rows(R)("批次出库数") = Qty_Dt
                    QtySO = QtySO - Qty_Dt
                End If
            Next
            ' Replaces any earlier lot table for the row, then writes the summary text of the
            ' allocation back into the visible 批次 cell.
            dicOutTable(dr) = Dt
            dr("批次") = .dtGet_SO_Inv_String(Dt)
        End With
    End Sub

    Private Sub cbAutoLot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAutoLot.CheckedChanged
        ' With automatic lots on, the lot column is shown and 数量 is locked, because fg_AfterEdit
        ' derives the quantity from the chosen lots.
        CCommon.cfg_Hide_Columns(Me.fg, "批次", Me.cbAutoLot.Checked = False)
        CCommon.cfg_ReadOnly_Columns(Me.fg, "数量", Me.cbAutoLot.Checked)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Nothing is saved and the dialog stays open until every check passes.
        If Check_Sheet() Then
            Fill_ASC()

            If Me.fm = OP_Mode.Insert Then
                Dim w As New WExe_SO
                ' Insert mode creates all sheets of the combination; update mode rewrites the
                ' existing ones.
                mOp = w.Insert_CT_Many(Asc)
            Else
                Dim w As New WExe_SO
                mOp = w.Update_CT_Sheets(Asc)
            End If
            ' Setting DialogResult closes the modal dialog and tells the caller to read Op.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Function Check_Sheet() As Boolean
        ' A customer is required only when the title defines an entity type greater than zero.
        If Me.Sheet.Ac_Title.Entity > 0 AndAlso Me.Sheet.Entity = 0 Then
            MsgBox("尚未选择发生方。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        If Me.txtRecord.Text.Trim = "" Then
            MsgBox("尚未输入单据号。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        If Me.P_PS Is Nothing Then
            MsgBox("尚未选择入库的装配产品。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        If Me.txtLotNo.Text.Trim = "" Then
            MsgBox("尚未选择入库的装配产品的批次。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        ' Blank and non-numeric quantities show the same message.
        If Me.txtQty.Text.Trim = "" Then
            MsgBox("尚未选择入库的装配产品的数量。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        If Not IsNumeric(Me.txtQty.Text.Trim) Then
            MsgBox("尚未选择入库的装配产品的数量。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        ' There must be at least one component row to issue.
        If CType(Me.fg.DataSource, DataTable).Rows.Count = 0 Then
            MsgBox("尚未选择出库的产品的数量。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        If Check_Data_Qty_All_Null() Then
            MsgBox("数量不能全为空。", MsgBoxStyle.Information, MsgTitle)
            Return False
        End If

        ' The component totals must match the BOM, and then each row's stock must cover its
        ' quantity.
        If Not Check_Data_Assembly_Match_Qty() Then
            Return False
        End If

        If Not Check_Data_Assembly_Qty_Enough() Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True when every row's 数量 is null or zero, and also when the table has no rows.
    ''' </summary>
    Private Function Check_Data_Qty_All_Null() As Boolean
        Dim Dt As DataTable = CType(Me.fg.DataSource, DataTable)
        Dim RT As Boolean = True

        For R As Integer = 0 To Dt.Rows.Count - 1
            If DC.Isnull(Dt.Rows(R).Item("数量"), 0) <> 0 Then
                RT = False
                Exit For
            End If
        Next
        Return RT
    End Function

    ''' <summary>
    ''' For each BOM child, the grid quantities for that PS_ID must add up to exactly C_Qty times
    ''' the assembly quantity. With C_Qty 2 and quantity 5, the rows must total 10; both 9 and 11
    ''' fail at the first mismatching child.
    ''' </summary>
    Private Function Check_Data_Assembly_Match_Qty() As Boolean
        Dim Dt As DataTable = CType(Me.fg.DataSource, DataTable)

        Dim Dt_SubAssembly As DataTable = DC.GetTable("Select C_PS_ID,C_Qty From AW_Product_BOM Where P_PS_ID=" & Me.P_PS.IDValue, True)
        Dim Qty As Decimal = Me.txtQty.Text

        For R As Integer = 0 To Dt_SubAssembly.Rows.Count - 1
            Dim C_PS_ID As Integer = Dt_SubAssembly.Rows(R)("C_PS_ID")
            Dim C_Qty As Decimal = Dt_SubAssembly.Rows(R)("C_Qty")
            If DC.Isnull(DC.Find_In_Table_Compute(Dt, "PS_ID", New Object() {C_PS_ID}, "Sum(数量)"), 0) <> (C_Qty * Qty) Then
                Dim t_Ps As New ERP.t_Ps_Version(C_PS_ID)
                MsgBox("组装出库的子总成(" & t_Ps.Show_PartNo_Name & ")的数量不够。")
                Return False
            End If
        Next
        Return True
    End Function

    Private Function Check_Data_Assembly_Qty_Enough() As Boolean
        Dim RT As Boolean = True

        ' Checks every data row after the fixed header rows and reports each shortfall before
        ' returning, using the grid row index in the message.
        For R As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            If fg.Cols.Contains("库存") And fg.Cols.Contains("数量") Then
                If fg(R, "库存") < fg(R, "数量") Then
                    MsgBox("第" & R & "行子总成库存不够出库。")
                    RT = False
                End If
            End If
        Next

        Return RT
    End Function

    Private Sub Fill_ASC()
        ' Only the 简单装配 combination fills the sheets; any other title leaves Asc unchanged before
        ' saving.
        Select Case Asc.Ac_Title.Title
            Case ERP.t_Ac_Title_Combine.Title_Combine.简单装配
                If fm = OP_Mode.Insert Then
                    Fill_ASC_17()
                End If
                If fm = OP_Mode.Update Then
                    Fill_ASC_17_Update()
                End If
        End Select
    End Sub

    Private Sub Fill_ASC_17()
        ' Both sheets get the same date, customer, record number and remark, so the issue and the
        ' receipt stay paired.
        Asc.Ac_Sheets(0).FillIn(Me.dtpDate.Value.Date, Me.Sheet.Entity, Me.Sheet.EntityName, Me.txtRecord.Text.Trim, 0, 0, 0, Me.txtRemark.Text, 0, 0)
        Asc.Ac_Sheets(1).FillIn(Me.dtpDate.Value.Date, Me.Sheet.Entity, Me.Sheet.EntityName, Me.txtRecord.Text.Trim, 0, 0, 0, Me.txtRemark.Text, 0, 0)

        ' The issuing sheet gets one row per lot actually drawn, not one row per grid line.
        Dim Dt As DataTable = Get_Sheet_Out_Data_Table()
        Asc.Ac_Sheets(0).dtSheet = Dt

        ' The receiving table copies the grid's schema and holds a single row for the assembled
        ' product with its lot and quantity.
        Dim Dt_In As DataTable = Dt.Clone
        Dim Dr_In As DataRow = Dt_In.NewRow
        Dt_In.Rows.Add(Dr_In)
        Dr_In("Item_ID") = P_PS.Product.f_Item_ID
        Dr_In("IV_ID") = P_PS.f_IV_ID
        Dr_In("Product_ID") = P_PS.f_Product_ID
        Dr_In("PS_ID") = P_PS.IDValue
        Dr_In("数量") = txtQty.Text
        Dr_In("批次") = txtLotNo.Text.Trim

        Asc.Ac_Sheets(1).dtSheet = Dt_In

    End Sub

    Private Sub Fill_ASC_17_Update()
        Asc.Ac_Sheets(0).FillIn(Me.dtpDate.Value.Date, Me.Sheet.Entity, Me.Sheet.EntityName, Me.txtRecord.Text.Trim, 0, 0, 0, Me.txtRemark.Text, 0, 0)
        Asc.Ac_Sheets(1).FillIn(Me.dtpDate.Value.Date, Me.Sheet.Entity, Me.Sheet.EntityName, Me.txtRecord.Text.Trim, 0, 0, 0, Me.txtRemark.Text, 0, 0)

        Dim Dt As DataTable = CType(Me.fg.DataSource, DataTable)
        ' In update mode the issuing sheet takes the grid rows directly, with the State values
        ' ChangeRowState set.
        Asc.Ac_Sheets(0).dtSheet = Dt

        Dim Dt_In As DataTable = Dt.Clone
        Dim Dr_In As DataRow = Me.Asc.Ac_Sheets(1).dtSheet.Rows(0)
        ' The saved receipt row is edited in place and marked "Update" when its quantity differs
        ' from the text box.
        If Asc.Ac_Sheets(1).dtSheet.Rows(0)("数量") <> Me.txtQty.Text Then
            Dr_In("State") = "Update"
        End If
        Dr_In("数量") = txtQty.Text
        Dr_In("批次") = txtLotNo.Text.Trim

    End Sub


    Private Function Get_Sheet_Out_Data_Table() As DataTable
        ' Expands each grid row into one output row per lot with a positive 批次出库数. For example, a
        ' row allocated 4, 3 and 3 over three lots gives three rows with those quantities and
        ' their own LotIDs, while a row with no allocation gives none.
        Dim Dt_Source As DataTable = CType(Me.fg.DataSource, DataTable)
        Dim Dt As DataTable = Dt_Source.Clone
        For R As Integer = 0 To Dt_Source.Rows.Count - 1
            Dim Dr_View As DataRow = Dt_Source.Rows(R)
            ' The dictionary indexer throws if a grid row has no lot table, so every row must have
            ' gone through UpdateDrDataTable_802.
            Dim Dt_ViewDetail As DataTable = Me.dicOutTable(Dr_View)
            For RD As Integer = 0 To Dt_ViewDetail.Rows.Count - 1
                Dim Dr_ViewDetail As DataRow = Dt_ViewDetail.Rows(RD)
                If DC.Isnull(Dr_ViewDetail("批次出库数"), 0) > 0 Then
                    Dim LotID As Long = Dr_ViewDetail("LotID")
                    Dim Dr_In As DataRow = Dt.NewRow
                    DC.CopyRow(Dr_View, Dr_In)
                    Dr_In("LotID") = LotID
                    Dr_In("数量") = Dr_ViewDetail("批次出库数")
                    ' The lot number is read from the business unit's lot table for the LotID
                    ' instead of using the summary text in 批次.
                    Dr_In("批次") = New ERP.t_Lot(Me.Sheet.Bu.Lot_Table, LotID).f_LotNo
                    ' The status is copied only when both the grid and the lot table have a
                    ' LotStatus_ID column.
                    If Dt_Source.Columns.Contains("LotStatus_ID") And Dt_ViewDetail.Columns.Contains("LotStatus_ID") Then
                        Dr_In("LotStatus_ID") = Dr_ViewDetail("LotStatus_ID")
                    End If
                    Dt.Rows.Add(Dr_In)
                End If
            Next
        Next
        Return Dt
    End Function

    Private Sub fg_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles fg.SelChange
        ' Shows the total of the selected cells whenever the grid selection changes.
        Me.lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(Me.fg)
    End Sub
End Class
