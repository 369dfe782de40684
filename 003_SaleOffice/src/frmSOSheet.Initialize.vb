' Prepares the sale-office sheet form for inserting or editing, with behaviour chosen by the
' numeric sale-office code of the sheet's title. IniInsert and IniUpdate each reload the content
' table, bind it to fg, run FormatTable and then a mode-specific setup that sets column defaults,
' status combo lists, lot editors and button states per code. IniOther applies the remaining
' code-driven switches such as the cbRed, cbAutoLot and cbAllowBadLot checkboxes.
' After_Select_Delivery replaces the content rows with the quantities still outstanding on a
' chosen delivery, and it relies on fg.DataSource already being a DataTable from one of the
' loaders.
Imports ERP
Imports DataControl
Imports C1_Common

Partial Public Class frmSOSheet
    Inherits System.Windows.Forms.Form

#Region " DBClass "

    ''' <summary>
    ''' Runs once a delivery and its sheets have been picked, and copies the entity, delivery and
    ''' selected sheets onto Sheet before rebuilding the rows.
    ''' </summary>
    Private Sub After_Select_Delivery(ByVal Delivery As ERP.t_Account_Delivery, ByVal Selected_CF_ID As Integer, ByVal SelectedSheet As List(Of ERP.t_Account_Delivery_Sheet))
        Sheet.Entity = Selected_CF_ID
        Sheet.EntityName = (New ERP.t_Customer_Facility(Selected_CF_ID)).f_CF_Chinese_Name
        Sheet.Delivery_ID = Delivery.f_Delivery_ID
        Delivery.Selected_ADS = SelectedSheet
        Sheet.Account_Delivery = Delivery
        txtEntity.Text = Sheet.EntityName
        ' The expected date is the shipping date plus f_ETA days, so an ETA of 3 gives a date
        ' three days after shipping.
        dtpDate.Value = DateAdd(DateInterval.Day, Delivery.f_ETA, Delivery.f_Shiping_Date)
        Dim Dt_Content As DataTable = fg.DataSource
        ' Existing rows are cleared so that picking a delivery again replaces the lines instead of
        ' appending to them.
        Dt_Content.Rows.Clear()
        Dim Dt_ADS_Content As DataTable
        Dt_ADS_Content = t_Account_Delivery.Delivery_get_Content_Account_Details_By_Product(Selected_CF_ID, SelectedSheet)
        Dim Dt_Arrive_State As DataTable = Delivery.Delivery_get_Content_Account_Arrived_Stat(Bo, Nothing)
        For xi As Integer = 0 To Dt_ADS_Content.Rows.Count - 1
            Dim Dr_ADS As DataRow = Dt_ADS_Content.Rows(xi)
            Dim Dr_Sheet As DataRow = Dt_Content.NewRow
            Dim PS_ID As Long = Dr_ADS("PS_ID")
            ' The Status_ID column value is converted to the LotStatus enum so that it can be used
            ' both as a lookup key and to build t_LotStatus.
            Dim LotStatus_ID As LotStatus = Dr_ADS("Status_ID")
            Dim P As New t_Ps_Version(PS_ID)
            Fill_Product_Info(Dr_Sheet, P)
            DC.SetDataRow(Dr_Sheet, "LotStatus_ID", LotStatus_ID)
            DC.SetDataRow(Dr_Sheet, "状态", (New t_LotStatus(LotStatus_ID)).f_LotStatus)
            Dim Old_Qty As Object
            ' The arrived quantity is matched on both PS_ID and Status_ID, so the same product in
            ' two lot statuses is netted separately.
            Old_Qty = DC.Find_In_Table(Dt_Arrive_State, "PS_ID,Status_ID", New Object() {PS_ID, LotStatus_ID}, "Q")
            ' The remaining quantity is the delivered Qty minus what has already arrived, with
            ' nulls counted as 0; for example Qty 100 with 40 arrived gives 60, and a product with
            ' no arrival row keeps its full 100.
            Dr_Sheet.Item("数量") = DC.Isnull(Dr_ADS("Qty"), 0) - DC.Isnull(Old_Qty, 0)

            ' With cbRed checked, fully arrived lines (remaining 0) are dropped, and each kept
            ' line gets its 库存 from the book's stock in status _101正常使用 before
            ' Ini_DicDrDataTable_802 is run on it; unchecked, zero lines are kept.
            If (cbRed.Checked) Then
                If (Dr_Sheet.Item("数量") = 0) Then
                    Continue For
                Else
                    Dr_Sheet.Item("库存") = Sheet.Ac_Book.Get_SO_Inv_ByStatus(PS_ID, New List(Of LotStatus) From {ERP.LotStatus._101正常使用})
                    Ini_DicDrDataTable_802(Dr_Sheet)
                End If

            End If

            Dt_Content.Rows.Add(Dr_Sheet)
        Next
    End Sub

#End Region

#Region " Initialize "

    Private Sub IniOther()
        ' SO is the title's sale-office code, and every branch below is chosen by its numeric
        ' value.
        Dim SO As ERP.Ac_Title.Title_No_SaleOffice = Sheet.Ac_Title.ID_SO
        If SO = 801 Then
            Me.cbRed.Visible = True
        Else
            Me.cbRed.Visible = False
        End If

        If SO = 801 Then
            Me.btnAddRow_ByProgram.Enabled = False
            ' For code 801 the delivery object is rebuilt from the stored Delivery_ID only when an
            ' entity is already set (Entity > 0).
            If Sheet.Entity > 0 Then
                Sheet.Account_Delivery = New t_Account_Delivery(Sheet.Delivery_ID)
            End If

        End If
        Select Case SO
            Case 802, 805, 810
                ' These insert-only branches show cbAutoLot, attach LotEditor to 批次 and pass the
                ' inverse of cbAutoLot.Checked as the flag for the 批次 hide call.
                If Me.fm = DataControl.OP_Mode.Insert Then
                    cbAutoLot.Visible = True
                    fg.Cols("批次").Editor = LotEditor
                    If cbAutoLot.Checked Then
                        CCommon.cfg_Hide_Columns(Me.fg, "批次", False)
                    Else
                        CCommon.cfg_Hide_Columns(Me.fg, "批次", True)
                    End If
                End If
            Case 811
            Case 825, 830, 860
                If Me.fm = DataControl.OP_Mode.Insert Then
                    cbAutoLot.Visible = True
                    fg.Cols("批次").Editor = LotEditor
                    If cbAutoLot.Checked Then
                        CCommon.cfg_Hide_Columns(Me.fg, "批次", False)
                    Else
                        CCommon.cfg_Hide_Columns(Me.fg, "批次", True)
                    End If
                End If

            Case 831, 833
                ' For 831 and 833 automatic lots are forced off and the box is locked, whatever
                ' the mode.
                cbAutoLot.Checked = False
                cbAutoLot.Enabled = False
        End Select

        If Sheet.Ac_Title.ID_SO = ERP.Ac_Title.Title_No_SaleOffice._811_客户退货入 Then
            Me.cbAllowBadLot.Visible = True
        End If
        If Sheet.Ac_Title.ID_SO = ERP.Ac_Title.Title_No_SaleOffice._830_领用入 Then
            Me.cbAllowBadLot.Visible = True
            Me.cbAllowBadLot.Text = "允许退回合格批次"
        End If

        ' When an existing sheet of a real-out title is edited, no rows can be added by hand or by
        ' program.
        If Me.fm = DataControl.OP_Mode.Update AndAlso Sheet.Ac_Title.Is_Real_Out Then
            Me.btnAddRow.Enabled = False
            Me.btnAddRow_ByProgram.Enabled = False
        End If

    End Sub

    Private Sub IniInsert()
        ' DataSource is detached before the new table is bound, and the order that follows
        ' matters: FormatTable and the setup reach columns by name, so they need the new table
        ' bound first.
        fg.DataSource = Nothing
        ' The content query depends on cbRed, so the state of that box at this point decides which
        ' kind of empty sheet is loaded.
        Dim Sql As String = Sheet.NewSheetContent_SQL(Me.cbRed.Checked)
        Dim Dt As DataTable = DC.GetTable(Sql, True)
        fg.DataSource = Dt
        FormatTable()
        IniInsert_Other_Column()
        Setup_Sheet_For_Insert()
    End Sub

    Private Sub FormatTable()
        CCommon.cfg_Hide_Columns(Me.fg, "Ac_ID,Item_ID,IV_ID,LotID,State,LotStatus_ID", False)
        CCommon.cfg_Hide_Columns(fg, "Product_ID", False)
        CCommon.cfg_AutoSize_Columns(fg, "PS_ID,单位,版本", 0)
        fg.Cols("单位").AllowEditing = False
        CCommon.cfg_ReadOnly_Columns(Me.fg, "Product_ID,PS_ID,名称,产品通称,客户零件号,版本,单位,库存", False)

        ' The 批次 read-only call applies only when editing a real-out sheet, while the 状态 call
        ' below applies to real-out titles in either mode.
        If Sheet.Ac_Title.Is_Real_Out And Me.fm = OP_Mode.Update Then
            CCommon.cfg_ReadOnly_Columns(Me.fg, "批次", False)
        End If

        If Sheet.Ac_Title.Is_Real_Out Then
            CCommon.cfg_ReadOnly_Columns(Me.fg, "状态", False)
        End If
        If Sheet.Ac_Book.Ac_Type = Ac_Book_Type.出货确认单 Then
            CCommon.cfg_Hide_Columns(Me.fg, "批次,状态", False)
        End If
    End Sub

    Private Sub IniInsert_Other_Column()
    End Sub

    Private Sub AddLotStatusCol()
    End Sub

    Private Sub Setup_Sheet_For_Insert()
        ' The code-specific setup runs only in Insert mode; the 备注 editor at the end is attached
        ' in every mode.
        If fm = OP_Mode.Insert Then
            Select Case Sheet.Ac_Title.ID_SO
                Case 800, 809
                    Dim Dt As DataTable = CType(fg.DataSource, DataTable)
                    ' DefaultValue fills only rows added later, so new lines start as 正常使用 with
                    ' status _101正常使用 unless the user picks another.
                    Dt.Columns("状态").DefaultValue = "正常使用"
                    Dt.Columns("LotStatus_ID").DefaultValue = ERP.LotStatus._101正常使用
                    CCommon.cfg_ReadOnly_Columns(Me.fg, "LotStatus_ID", False)
                    CCommon.cfg_AutoSize_Columns(Me.fg, "LotStatus_ID", 0)

                    ' The combo list joins the LotStatus names of rows with Outside=1, separated
                    ' by "|"; three rows A, B and C give "A|B|C", and an empty result leaves the
                    ' list as "".
                    Dim LT As DataTable = DC.GetTable("Select * From LotStatus Where Outside=1", True)
                    Dim ComboList As String = ""
                    For i As Integer = 0 To LT.Rows.Count - 1
                        If ComboList = "" Then
                            ComboList = LT.Rows(i).Item("LotStatus")
                        Else
                            ComboList = ComboList & "|" & LT.Rows(i).Item("LotStatus")
                        End If
                    Next
                    fg.Cols("状态").ComboList = ComboList
                Case 802, 805, 811, 842, 860
                    Me.cbAutoLot.Visible = True
                    Me.fg.Cols("批次").Editor = LotEditor

                    If cbAutoLot.Checked Then
                        CCommon.cfg_Hide_Columns(Me.fg, "批次", False)
                    Else
                        CCommon.cfg_Hide_Columns(Me.fg, "批次", True)
                    End If
                Case 831, 833
                    Me.cbAutoLot.Visible = True
                    Me.fg.Cols("批次").Editor = LotEditor
                    CCommon.cfg_Hide_Columns(Me.fg, "批次", True)
                    ' For 831 and 833 the read-only flag of 数量 follows cbAutoLot.Checked at setup
                    ' time.
                    CCommon.cfg_ReadOnly_Columns(Me.fg, "数量", cbAutoLot.Checked)
                Case 817
                    Dim Dt As DataTable = CType(fg.DataSource, DataTable)
                    Dt.Columns("状态").DefaultValue = "三包退货"
                    Dt.Columns("LotStatus_ID").DefaultValue = ERP.LotStatus._108三包退货
                    CCommon.cfg_ReadOnly_Columns(Me.fg, "状态", False)

                Case 820
                    Dim Dt As DataTable = CType(fg.DataSource, DataTable)
                    Dt.Columns("状态").DefaultValue = "零公里退货"
                    Dt.Columns("LotStatus_ID").DefaultValue = ERP.LotStatus._107零公里退货
                    CCommon.cfg_ReadOnly_Columns(Me.fg, "LotStatus_ID", False)
                    CCommon.cfg_AutoSize_Columns(Me.fg, "LotStatus_ID", 0)

                    Dim LT As DataTable = DC.GetTable("Select * From LotStatus Where Outside=1", True)
                    Dim ComboList As String = ""
                    For i As Integer = 0 To LT.Rows.Count - 1
                        If ComboList = "" Then
                            ComboList = LT.Rows(i).Item("LotStatus")
                        Else
                            ComboList = ComboList & "|" & LT.Rows(i).Item("LotStatus")
                        End If
                    Next
                    fg.Cols("状态").ComboList = ComboList
                Case 821
                    Dim Dt As DataTable = CType(fg.DataSource, DataTable)
                    Dt.Columns("状态").DefaultValue = "正常使用"
                    Dt.Columns("LotStatus_ID").DefaultValue = ERP.LotStatus._101正常使用
                    CCommon.cfg_ReadOnly_Columns(Me.fg, "状态", False)

                Case 812
                    ' Code 812 forces manual lots and locks the checkbox, whereas 810, 825 and 830
                    ' below clear it but leave it enabled.
                    Me.cbAutoLot.Visible = True
                    Me.cbAutoLot.Checked = False
                    Me.cbAutoLot.Enabled = False
                    Me.fg.Cols("批次").Editor = LotEditor
                    CCommon.cfg_Hide_Columns(Me.fg, "批次", True)

                Case 810, 825, 830
                    Me.cbAutoLot.Visible = True
                    Me.cbAutoLot.Checked = False
                    Me.fg.Cols("批次").Editor = LotEditor
                    CCommon.cfg_Hide_Columns(Me.fg, "批次", True)
            End Select
            ' A red 801 sheet gets the lot editor with automatic lots switched off and locked;
            ' since Checked has just been set False, the 批次 hide call receives True.
            If cbRed.Checked Then
                Select Case Sheet.Ac_Title.ID_SO
                    Case 801
                        Me.cbAutoLot.Visible = True
                        Me.cbAutoLot.Checked = False
                        Me.cbAutoLot.Enabled = False
                        Me.fg.Cols("批次").Editor = LotEditor
                        If cbAutoLot.Checked Then
                            CCommon.cfg_Hide_Columns(Me.fg, "批次", False)
                        Else
                            CCommon.cfg_Hide_Columns(Me.fg, "批次", True)
                        End If

                End Select
            End If

        End If

        fg.Cols("备注").Editor = RemarkEditor

    End Sub

    Private Sub IniUpdate()
        ' Suspend stays True while the saved sheet is loaded and formatted and is reset only at
        ' the end, so nothing between these two assignments may exit early.
        Suspend = True

        LoadSheet()
        fg.DataSource = Nothing
        Dim Dt As DataTable = DC.GetTable(Sheet.LoadSheetContent_SQL, True)
        ' Loaded rows keep the State values from the query; only rows added during editing default
        ' to "Insert".
        Dt.Columns("State").DefaultValue = "Insert"
        fg.DataSource = Dt
        FormatTable()
        IniInsert_Other_Column()
        CCommon.cfg_Hide_Columns(Me.fg, "库存", False)
        Setup_Sheet_For_Update()
        Suspend = False
    End Sub

    Private Sub LoadSheet()
        txtRecord.Text = Sheet.Rno
        dtpDate.Value = Sheet.Ac_Day
        txtEntity.Text = Sheet.EntityName
        txtRemark.Text = Sheet.Remark
    End Sub

    Private Sub Setup_Sheet_For_Update()
        If fm = OP_Mode.Update Then
            btnEntity.Enabled = False
            Try
                ' If assigning Sub_Entity_ID throws, the catch swallows it, the combo keeps its
                ' current selection and stays enabled, and the rest of the setup still runs.
                cboCF_Base.SelectedValue = Sheet.Sub_Entity_ID
                cboCF_Base.Enabled = False
            Catch ex As Exception

            End Try


            ' These branches test Ti rather than Sheet.Ac_Title, unlike the insert setup.
            Select Case Ti.ID_SO
                Case 800, 809
                    Dim Dt As DataTable = CType(fg.DataSource, DataTable)
                    Dt.Columns("状态").DefaultValue = "正常使用"
                    Dt.Columns("LotStatus_ID").DefaultValue = ERP.LotStatus._101正常使用
                    CCommon.cfg_ReadOnly_Columns(Me.fg, "LotStatus_ID", False)
                    CCommon.cfg_AutoSize_Columns(Me.fg, "LotStatus_ID", 0)

                    Dim LT As DataTable = DC.GetTable("Select * From LotStatus Where Outside=1", True)
                    Dim ComboList As String = ""
                    For i As Integer = 0 To LT.Rows.Count - 1
                        If ComboList = "" Then
                            ComboList = LT.Rows(i).Item("LotStatus")
                        Else
                            ComboList = ComboList & "|" & LT.Rows(i).Item("LotStatus")
                        End If
                    Next
                    fg.Cols("状态").ComboList = ComboList
                Case 802, 805, 842
                    CCommon.cfg_ReadOnly_Columns(Me.fg, "批次", False)
                Case 812, 815
                    ' Sheets with code 812 or 815 cannot be changed when reopened: the editable
                    ' columns get the read-only call and the add, delete and OK buttons are
                    ' disabled.
                    CCommon.cfg_ReadOnly_Columns(Me.fg, "数量,备注", False)
                    btnAddRow.Enabled = False
                    btnAddRow_ByProgram.Enabled = False
                    btnDeleteRow.Enabled = False
                    btnOK.Enabled = False
                Case 817, 820
                    CCommon.cfg_ReadOnly_Columns(Me.fg, "状态", False)
            End Select
            If Ti.Is_Real_Out Then
                CCommon.cfg_ReadOnly_Columns(Me.fg, "批次,状态", False)
            End If


        End If


    End Sub

#End Region

End Class
