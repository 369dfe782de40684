Imports DataControl.DC
Imports DataControl.tb
Partial Public Class frmSOSheet
    Inherits System.Windows.Forms.Form

    Public ReadOnly Property Op() As DataControl.Op
        Get
            Return mOp
        End Get
    End Property

#Region "Variable"
    ''' <summary>
    ''' mFm holds the mode exactly as the constructors set it through fm. The fm getter maps every
    ''' new-sheet mode to Insert and Edit or Modify to Update, so the rest of the form compares
    ''' against fm rather than mFm.
    ''' </summary>
    Private mFm As DataControl.OP_Mode = DataControl.OP_Mode.Add
    Private MsgTitle As String = "驻外办事处辅助管理系统"
    ''' <summary>
    ''' Deleted collects the Ac_ID values, as Long, of stored rows taken out while in update mode.
    ''' Both Empty_Detail_Table and btnDeleteRow_Click add to it.
    ''' </summary>
    Private Deleted As New ArrayList
    ''' <summary>
    ''' Suspend makes the check-box, date-independent and grid handlers return at once while it is
    ''' True.
    ''' </summary>
    Private Suspend As Boolean = False
    ''' <summary>
    ''' dicOutTable maps each grid DataRow to its lot table, which has the columns 库存数量 and 批次出库数.
    ''' DataRow keys compare by reference, so removing a grid row must also remove its entry, as
    ''' btnDeleteRow_Click does.
    ''' </summary>
    Public Property dicOutTable() As Dictionary(Of DataRow, DataTable) = New Dictionary(Of DataRow, DataTable)
    Private DeliveryDone As Boolean = False
#End Region

#Region "Form Relative"
    ''' <summary>
    ''' The other constructors chain here first, so the designer's controls exist before any Ini
    ''' step touches them.
    ''' </summary>
    Public Sub New()
        ' ***** For Win Form designer
        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        '  ***** End
    End Sub
    ''' <summary>
    ''' Order matters here: fm, Wa, Bo, Ti and Sheet must all be set before IniTitle and IniEntity
    ''' read Sheet.Ac_Title and Ti. IniInsert then prepares the rows of a new sheet.
    ''' </summary>
    Public Sub New(ByVal xMode As DataControl.OP_Mode, ByVal xW As ERP.WareHouse, ByVal xB As ERP.Ac_Book, ByVal xT As ERP.Ac_Title)
        Me.New()
        fm = xMode
        Wa = xW
        Bo = xB
        Ti = xT
        Sheet = New ERP.Ac_Sheet(xW, xB, xT)
        IniTitle()
        IniEntity()
        IniInsert()
        IniOther()
    End Sub
    ''' <summary>
    ''' Builds the new sheet first, then preselects a delivery. It takes the delivery's first
    ''' customer facility for the warehouse's AW_ID and that facility's delivery sheets, and feeds
    ''' them to After_Select_Delivery, the same step btnEntity_Click_Delivery runs after a pick.
    ''' </summary>
    Public Sub New(ByVal xMode As DataControl.OP_Mode, ByVal xW As ERP.WareHouse, ByVal xB As ERP.Ac_Book, ByVal xT As ERP.Ac_Title, ByVal D As ERP.t_Account_Delivery)
        Me.New(xMode, xW, xB, xT)
        Dim xCF_ID As Long = D.Get_First_CF(xW.AW_ID)
        Dim SDs As List(Of ERP.t_Account_Delivery_Sheet) = D.GetListOfAccount_Delivery_Sheet_By_CF_ID(xCF_ID)
        After_Select_Delivery(D, xCF_ID, SDs)
    End Sub
    ''' <summary>
    ''' Opens a stored sheet. The title comes from the sheet itself, and IniUpdate loads its rows in
    ''' place of IniInsert. fm is set before IniTitle, so the title gets "  修改单据" appended.
    ''' </summary>
    Public Sub New(ByVal xMode As DataControl.OP_Mode, ByVal xW As ERP.WareHouse, ByVal xB As ERP.Ac_Book, ByVal xAc_Sheet As ERP.Ac_Sheet)
        Me.New()
        fm = xMode
        Wa = xW
        Bo = xB
        Ti = xAc_Sheet.Ac_Title
        Sheet = xAc_Sheet
        IniTitle()
        IniEntity()
        IniUpdate()
        IniOther()
    End Sub
    ''' <summary>
    ''' Combined title: Asc builds the combination's sheets. Unlike the other constructors, IniOther
    ''' runs before IniInsert. Any exception from these steps is shown in a message box, and the
    ''' form is still constructed.
    ''' </summary>
    Public Sub New(ByVal xMode As DataControl.OP_Mode, ByVal xW As ERP.WareHouse, ByVal xBo As ERP.Ac_Book, ByVal xTc As ERP.t_Ac_Title_Combine)
        Me.New()
        Try
            fm = xMode
            Wa = xW
            Bo = xBo
            Asc = New ERP.t_Account_Sheet_Combine(Wa, xBo, xTc)
            ' Check the Asc
            Select Case xTc.Title
                ' Only the 出库 and 退库 combinations listed here take Asc's first sheet as Sheet and
                ' its title as Ti. For any other combination, neither is assigned here.
                Case ERP.t_Ac_Title_Combine.Title_Combine.出库_出库 _
                    , ERP.t_Ac_Title_Combine.Title_Combine.出库_一般销售 _
                    , ERP.t_Ac_Title_Combine.Title_Combine.出库_取货 _
                    , ERP.t_Ac_Title_Combine.Title_Combine.出库_销售
                    Sheet = Asc.Ac_Sheets(0)
                    Ti = Sheet.Ac_Title
                Case ERP.t_Ac_Title_Combine.Title_Combine.退库_一般销售 _
                    , ERP.t_Ac_Title_Combine.Title_Combine.退库_出库
                    Sheet = Asc.Ac_Sheets(0)
                    Ti = Sheet.Ac_Title
                Case Else

            End Select
            IniTitle()
            IniEntity()
            IniOther()
            IniInsert()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub IniTitle()
        ' The window caption is the warehouse name, the book name and the title's Act, joined by
        ' spaces.
        Text = Sheet.Ac_Warehouse.Name & " " & Sheet.Ac_Book.Name & " " & Sheet.Ac_Title.Act
        ' IO = 1 is labelled as an in-sheet (入库单); every other IO value is labelled as an
        ' out-sheet.
        If Sheet.Ac_Title.IO = 1 Then lblTitle.Text = "入库单 - " & Sheet.Ac_Title.Act Else lblTitle.Text = "出库单 - " & Sheet.Ac_Title.Act
        ' A combined title's name replaces the in/out label. The update marker is appended after
        ' this, so it stays in both cases.
        If Asc IsNot Nothing Then lblTitle.Text = Asc.Ac_Title.f_ATC_Name
        If fm = DataControl.OP_Mode.Update Then lblTitle.Text = lblTitle.Text & "  修改单据"
    End Sub
    Private Sub IniEntity()
        ' The title's entity type decides how the entity is chosen. Customer-facility and delivery
        ' titles attach a picker to btnEntity with AddHandler, so IniEntity must run only once per
        ' form or each click fires twice. None hides the entity controls. Any other type lets the
        ' user type a free name under 发生方.
        Select Case Sheet.Ac_Title.Entity
            Case ERP.EntityType.Customer_Facility
                lblEntity.Text = Sheet.Ac_Title.EntityName
                AddHandler btnEntity.Click, AddressOf btnEntity_Click_Customer
                ' Only the invoice-type titles in this list show the customer-base label and
                ' combo.
                If Equals_Any(Sheet.Ac_Title.ID_SO _
                            , ERP.Ac_Title.Title_No_SaleOffice.销售发票 _
                            , ERP.Ac_Title.Title_No_SaleOffice.计提发票 _
                            , ERP.Ac_Title.Title_No_SaleOffice.客户退票 _
                            , ERP.Ac_Title.Title_No_SaleOffice.计提折扣发票 _
                            , ERP.Ac_Title.Title_No_SaleOffice.红冲计提发票 _
                            , ERP.Ac_Title.Title_No_SaleOffice.红冲计提折扣发票 _
                            ) Then
                    lblCF_Base.Visible = True
                    cboCF_Base.Visible = True
                End If
            Case ERP.EntityType.Delivery
                lblEntity.Text = Sheet.Ac_Title.EntityName
                AddHandler btnEntity.Click, AddressOf btnEntity_Click_Delivery
            Case ERP.EntityType.None
                lblEntity.Visible = False : txtEntity.Visible = False : btnEntity.Visible = False
            Case Else
                lblEntity.Text = "发生方"
                txtEntity.ReadOnly = False
                btnEntity.Visible = False
        End Select

        ' 内部收入出库发票 fixes the entity to the warehouse's own customer facility. Its name is the
        ' Chinese name, a space, then the English name.
        If CType(Sheet.Ac_Title.ID, ERP.Ac_Title.Title_No) = ERP.Ac_Title.Title_No.内部收入出库发票 Then
            Sheet.Entity = Wa.CF_ID
            Dim xCF As New ERP.t_Customer_Facility(Wa.CF_ID)
            Sheet.EntityName = xCF.f_CF_Chinese_Name & " " & xCF.f_CF_English_Name
        End If

        ' 客户退货 shows the second entity row for the new owner, and moves the grid to 10 pixels
        ' below that row.
        If CType(Sheet.Ac_Title.ID_SO, ERP.Ac_Title.Title_No_SaleOffice) = ERP.Ac_Title.Title_No_SaleOffice.客户退货 Then
            lblEntity2.Visible = True
            txtEntity2.Visible = True
            btnSelectEntity2.Visible = True
            fg.Top = lblEntity2.Bottom + 10
        End If

        ' The base combo loads the bases of whatever Sheet.Entity holds at this point. Any error
        ' is swallowed, leaving the combo unbound.
        Try
            cboCF_Base.DataSource = GetTable("Select CFB_ID, CF_Base_Name From CF_Base Where CF_ID=" & Sheet.Entity, True)
            cboCF_Base.DisplayMember = "CF_Base_Name"
            cboCF_Base.ValueMember = "CFB_ID"
        Catch ex As Exception
        End Try


        IniEntity_NoOtherOptions()
    End Sub
    Private Sub IniEntity_NoOtherOptions()
        ' Defaults are set only for new sheets. Stock-movement titles leave the entity empty.
        ' 内部收入出库发票 only makes the entity label and text box visible.
        If fm <> DataControl.OP_Mode.Update Then
            Select Case DirectCast(Ti.ID, ERP.Ac_Title.Title_No_SaleOffice)
                Case ERP.Ac_Title.Title_No_SaleOffice.盘盈, ERP.Ac_Title.Title_No_SaleOffice.盘亏, ERP.Ac_Title.Title_No_SaleOffice.损耗入库, ERP.Ac_Title.Title_No_SaleOffice.拆开销毁, ERP.Ac_Title.Title_No_SaleOffice.清出不要, ERP.Ac_Title.Title_No_SaleOffice.拆盒, ERP.Ac_Title.Title_No_SaleOffice.组盒, ERP.Ac_Title.Title_No_SaleOffice.手工装车, ERP.Ac_Title.Title_No_SaleOffice.退库
                    Exit Sub
                Case ERP.Ac_Title.Title_No_SaleOffice.一般销售发票, ERP.Ac_Title.Title_No_SaleOffice.销售发票, ERP.Ac_Title.Title_No_SaleOffice.计提发票, ERP.Ac_Title.Title_No_SaleOffice.客户退货, ERP.Ac_Title.Title_No_SaleOffice.客户退票, ERP.Ac_Title.Title_No_SaleOffice.厂内销售发票, ERP.Ac_Title.Title_No_SaleOffice.计提折扣发票, ERP.Ac_Title.Title_No_SaleOffice.红冲计提发票, ERP.Ac_Title.Title_No_SaleOffice.红冲计提折扣发票
                    ' The candidates are the customer facilities of the book's Bu that are linked
                    ' to this warehouse through CF_AW, Awarehouse and Warehouse. If exactly one
                    ' matches, it becomes the entity without asking.
                    Dim dt As DataTable = GetTable("Select Customer_Facility.CF_ID, Isnull(Customer_Chinese_Name,'')+' '+isnull(Customer_English_Name,'') As 客户,CF_Chinese_Name As [客户工厂/机构],CF_Address As 地址 " _
                                                    & "From Bu_Customer Inner Join Customer On Bu_Customer.Customer_ID=Customer.Customer_ID " _
                                                    & " Inner Join Customer_Facility On Customer.Customer_ID=Customer_Facility.Customer_ID " _
                                                    & " Where Bu_Customer.Bu_ID=" & Bo.Bu.ID & " And Customer_Facility.CF_ID IN (Select CF_AW.CF_ID From CF_AW " & Join("CF_AW,Awarehouse,AW_ID") & Join("Awarehouse,Warehouse,Warehouse_ID") & "Where Warehouse.Warehouse_ID=" & Wa.ID & ")", True)
                    If dt.Rows.Count = 1 Then
                        Sheet.Entity = dt.Rows(0)("CF_ID")
                        Sheet.EntityName = dt.Rows(0)("客户工厂/机构")
                        txtEntity.Text = dt.Rows(0)("客户工厂/机构")
                    Else
                        ' With zero or several candidates, the entity used most often for this
                        ' title in the book's Ac_Table becomes the default. Example: rows naming A
                        ' three times and B once pick A. Ties fall to whichever group the server
                        ' returns first.
                        Dim dtMaxCustInMove As DataTable = GetTable("Select Top 1 Ac_Entity, Ac_Entity_Name From " & Bo.Ac_Table & " Where Ac_Title_ID=" & Ti.ID & " Group By Ac_Entity, Ac_Entity_Name  Order By Count(*) Desc ", True)
                        ' No earlier sheet of this title leaves the entity empty.
                        If dtMaxCustInMove.Rows.Count <= 0 Then Exit Sub
                        Sheet.Entity = dtMaxCustInMove.Rows(0)("Ac_Entity")
                        Sheet.EntityName = dtMaxCustInMove.Rows(0)("Ac_Entity_Name")
                        txtEntity.Text = dtMaxCustInMove.Rows(0)("Ac_Entity_Name")
                    End If
                    Exit Sub
                Case ERP.Ac_Title.Title_No_SaleOffice.内部收入出库发票
                    lblEntity.Visible = True
                    txtEntity.Visible = True

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Both branches differ only in their query. Invoice and return titles list the Bu's facilities
    ''' linked to this warehouse; every other title lists all of the Bu's facilities.
    ''' </summary>
    Private Sub btnEntity_Click_Customer(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Select Case DirectCast(Ti.ID, ERP.Ac_Title.Title_No_SaleOffice)
            Case ERP.Ac_Title.Title_No_SaleOffice.一般销售发票, ERP.Ac_Title.Title_No_SaleOffice.销售发票, ERP.Ac_Title.Title_No_SaleOffice.计提发票, ERP.Ac_Title.Title_No_SaleOffice.客户退货, ERP.Ac_Title.Title_No_SaleOffice.客户退票, ERP.Ac_Title.Title_No_SaleOffice.计提折扣发票, ERP.Ac_Title.Title_No_SaleOffice.红冲计提发票, ERP.Ac_Title.Title_No_SaleOffice.红冲计提折扣发票
                Dim F As New ERP.frmSelectAnything
                F.Text = "选择客户"
                F.dgvItem.DataSource = GetTable("Select Customer_Facility.CF_ID, Isnull(Customer_Chinese_Name,'')+' '+isnull(Customer_English_Name,'') As 客户,CF_Chinese_Name As [客户工厂/机构],CF_Address As 地址 " _
                                                & "From Bu_Customer Inner Join Customer On Bu_Customer.Customer_ID=Customer.Customer_ID " _
                                                & " Inner Join Customer_Facility On Customer.Customer_ID=Customer_Facility.Customer_ID " _
                                                & " Where Bu_Customer.Bu_ID=" & Bo.Bu.ID & " And Customer_Facility.CF_ID IN (Select CF_AW.CF_ID From CF_AW " & Join("CF_AW,Awarehouse,AW_ID") & Join("Awarehouse,Warehouse,Warehouse_ID") & "Where Warehouse.Warehouse_ID=" & Wa.ID & ")", True)
                F.dgvItem.Columns("CF_ID").Visible = False
                ' On OK the choice becomes the entity and the product rows are emptied, because
                ' their stock and lots were read for the previous customer. Cancelling changes
                ' nothing, but the base combo below is reloaded anyway.
                If F.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Sheet.Entity = F.dgvItem.CurrentRow.Cells("CF_ID").Value
                    Sheet.EntityName = F.dgvItem.CurrentRow.Cells("客户工厂/机构").Value
                    txtEntity.Text = F.dgvItem.CurrentRow.Cells("客户工厂/机构").Value
                    Empty_Detail_Table()
                End If
                F.Dispose()
            Case Else
                Dim F As New ERP.frmSelectAnything
                F.Text = "选择客户"
                F.dgvItem.DataSource = GetTable("Select Customer_Facility.CF_ID, Isnull(Customer_Chinese_Name,'')+' '+isnull(Customer_English_Name,'') As 客户,CF_Chinese_Name As [客户工厂/机构],CF_Address As 地址 " _
                                                & "From Bu_Customer Inner Join Customer On Bu_Customer.Customer_ID=Customer.Customer_ID " _
                                                & " Inner Join Customer_Facility On Customer.Customer_ID=Customer_Facility.Customer_ID " _
                                                & " Where Bu_Customer.Bu_ID=" & Bo.Bu.ID, True)
                F.dgvItem.Columns("CF_ID").Visible = False
                If F.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Sheet.Entity = F.dgvItem.CurrentRow.Cells("CF_ID").Value
                    Sheet.EntityName = F.dgvItem.CurrentRow.Cells("客户工厂/机构").Value
                    txtEntity.Text = F.dgvItem.CurrentRow.Cells("客户工厂/机构").Value
                    Empty_Detail_Table()
                End If
                F.Dispose()
        End Select
        ' The base combo is refilled for the entity now set, with errors ignored, as in IniEntity.
        Try
            cboCF_Base.DataSource = GetTable("Select CFB_ID, CF_Base_Name From CF_Base Where CF_ID=" & Sheet.Entity, True)
            cboCF_Base.DisplayMember = "CF_Base_Name"
            cboCF_Base.ValueMember = "CFB_ID"
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnEntity_Click_Delivery(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The picker is limited to the book's Bu, new arrivals for the sale office, and this
        ' warehouse's AW_ID. Using disposes the dialog on every exit path.
        Using F As New frmSelectDelivery(Bo.Bu, en_Bu_Delivery_Option.New_Arrival_For_SaleOffice, New Long() {Wa.AW_ID})
            ' Cancelling leaves the sheet untouched.
            If F.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            Dim DeliveryID = F.Select_Delivery_ID
            Dim xCF_ID = F.Select_CF_ID
            Dim D As New ERP.t_Account_Delivery(DeliveryID)

            ' An error from After_Select_Delivery is shown as an exclamation box under MsgTitle
            ' instead of escaping the click handler.
            Try
                After_Select_Delivery(D, xCF_ID, F.ListOfSelection)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MsgTitle)
            End Try
        End Using
    End Sub
#End Region

End Class
