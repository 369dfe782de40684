' Adds product rows to the sheet grid through a product picker dialog, then validates and saves
' the sheet when OK is pressed. The add-row handler chooses an Add_PS variant from Ti.ID_SO. Each
' variant appends rows to the DataTable bound to fg, and most also set a 库存 stock value from the
' account book and register the row with a matching Ini_DicDrDataTable routine. On OK, the path
' depends on whether Asc is set. A single Sheet goes through Check_Sheet, Fill_Sheet and the
' quantity checks before WExe_SO inserts or updates it. A combined title instead fills both
' Asc.Ac_Sheets from one out-table and inserts them together. Every check reads the 数量 and 库存
' values of the grid, so rows must already be in the bound table before OK runs.
Imports DataControl
Imports DataControl.ErrorControl
Imports ERP
Imports ERP.Ac_Title
Imports ERP.ERP_SHB

Partial Public Class frmSOSheet
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------
    ' 输入 其他录入 销售 返利
    '------------------------------------------------------------------------------



    Private Sub btnAddRow_ByProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRow_ByProgram.Click
        '如果是出库单 型号来自上期库存表
        If DC.Equals_Any(Ti.ID_SO, Title_No_SaleOffice.入库_发出商品,
                         CType(800, Title_No_SaleOffice),
                         CType(809, Title_No_SaleOffice),
                         CType(804, Title_No_SaleOffice),
                         CType(817, Title_No_SaleOffice),
                         CType(820, Title_No_SaleOffice),
                         CType(821, Title_No_SaleOffice)) Then
            ' A party must be chosen first because Sheet.Entity is the second filter key passed to
            ' the picker, and zero means none is selected.
            If Sheet.Entity = 0 Then
                MsgBox("请选择客户。", MsgBoxStyle.Information, MsgTitle)
                Exit Sub
            End If
            Dim key As Integer = Sheet.Entity
            Dim selectOption As SO_Select_Program_Option = SO_Select_Program_Option.Ini_SO_Warehouse_Inventory
            ' The picker receives the business unit, Bo, an inventory selection mode and a key
            ' array of warehouse ID then entity; every branch of this handler builds it this way
            ' and differs only in which Add_PS routine takes the selection.
            Dim frmS As New frmSelectProgram(Bo.Bu, Bo, selectOption, New Long() {Wa.AW_ID, Sheet.Entity})
            ' Rows are added only when the user confirms; on cancel nothing is added, but the
            ' picker is still disposed below.
            If frmS.ShowDialog = DialogResult.OK Then
                Me.Add_PS(frmS.Select_PS_List)
            End If
            frmS.Dispose()
        End If

        '出库单 暂估入库  寄售入库 寄售出库  
        If DC.Equals_Any(Ti.ID_SO, Title_No_SaleOffice.出库_暂估入库, CType(802, Title_No_SaleOffice), CType(805, Title_No_SaleOffice),
                         Title_No_SaleOffice.入库_寄售回存,
                         Title_No_SaleOffice.入库_暂估报废,
                         Title_No_SaleOffice.出库_暂估出库,
                         Title_No_SaleOffice.入库_暂估产占) Then
            ' Same entity requirement as above, since the entity also becomes the stock owner key
            ' used in Add_PS_802.
            If Sheet.Entity = 0 Then
                MsgBox("尚未选择发生方", MsgBoxStyle.Information, MsgTitle)
                Exit Sub
            End If
            Dim key As Integer = Sheet.Entity
            Dim selectOption As SO_Select_Program_Option = SO_Select_Program_Option.Ini_SO_Warehouse_Inventory
            Dim frmS As New frmSelectProgram(Bo.Bu, Bo, selectOption, New Long() {Wa.AW_ID, Sheet.Entity})
            If frmS.ShowDialog = DialogResult.OK Then
                Me.Add_PS_802(frmS.Select_PS_List)
            End If
            frmS.Dispose()
        End If
        '寄售入库拒收入库
        If DC.Equals_Any(Ti.ID_SO, Title_No_SaleOffice.入库_寄售发出, CType(810, Title_No_SaleOffice)) Then
            If Sheet.Entity = 0 Then
                MsgBox("尚未选择发生方", MsgBoxStyle.Information, MsgTitle)
                Exit Sub
            End If
            Dim key As Integer = Sheet.Entity
            Dim selectOption As SO_Select_Program_Option = SO_Select_Program_Option.Ini_SO_Warehouse_Inventory
            Dim frmS As New frmSelectProgram(Bo.Bu, Bo, selectOption, New Long() {Wa.AW_ID, Sheet.Entity})
            If frmS.ShowDialog = DialogResult.OK Then
                Me.Add_PS_810(frmS.Select_PS_List)
            End If
            frmS.Dispose()
        End If
        '寄售拒收
        If DC.Equals_Any(Ti.ID_SO, Title_No_SaleOffice.出库_寄售拒收, CType(830, Title_No_SaleOffice)) Then
            ' Unlike the earlier branches, an entity is demanded only when the title itself
            ' requires one (Ac_Title.Entity non-zero); otherwise the picker opens with entity 0.
            If Sheet.Ac_Title.Entity <> 0 And Sheet.Entity = 0 Then
                MsgBox("尚未选择发生方", MsgBoxStyle.Information, MsgTitle)
                Exit Sub
            End If
            Dim key As Integer = Sheet.Entity
            Dim selectOption As SO_Select_Program_Option = SO_Select_Program_Option.Ini_SO_Warehouse_Inventory
            Dim frmS As New frmSelectProgram(Bo.Bu, Bo, selectOption, New Long() {Wa.AW_ID, Sheet.Entity})
            If frmS.ShowDialog = DialogResult.OK Then
                Me.Add_PS_830(frmS.Select_PS_List)
            End If
            frmS.Dispose()
        End If


        '入库单 暂估出库 返回入库
        If DC.Equals_Any(Ti.ID_SO, Title_No_SaleOffice.入库_暂估消耗, CType(825, Title_No_SaleOffice)) Then
            ' Same conditional entity rule as the 830 branch.
            If Sheet.Ac_Title.Entity <> 0 And Sheet.Entity = 0 Then
                MsgBox("尚未选择发生方", MsgBoxStyle.Information, MsgTitle)
                Exit Sub
            End If
            Dim key As Integer = Sheet.Entity
            Dim selectOption As SO_Select_Program_Option = SO_Select_Program_Option.Ini_SO_Warehouse_Inventory
            Dim frmS As New frmSelectProgram(Bo.Bu, Bo, selectOption, New Long() {Wa.AW_ID, Sheet.Entity})
            If frmS.ShowDialog = DialogResult.OK Then
                Me.Add_PS_825(frmS.Select_PS_List)
            End If
            frmS.Dispose()
        End If

        ' Row numbers are refreshed once after the branches, even when no branch matched or the
        ' picker was cancelled; only the early Exit Sub paths skip it.
        Mark_Row_No()

    End Sub
    ''' <summary>
    ''' 添加数据 为出库单
    ''' </summary>
    ''' <param name="SelectedPS"></param>
    ''' <remarks></remarks>
    Private Sub Add_PS(ByVal SelectedPS As List(Of t_Ps_Version))
        ' Rows go into the DataTable bound to the grid, so they appear in fg through binding
        ' rather than being added to the grid directly.
        Dim dt As DataTable = fg.DataSource

        ' An empty selection adds nothing.
        For i As Integer = 0 To SelectedPS.Count - 1

            Dim dr As DataRow

            dr = dt.NewRow

            ' This variant passes the whole version object and sets no 库存 value, unlike the other
            ' Add_PS routines.
            Me.Fill_Product_Info(dr, SelectedPS(i))

            dt.Rows.Add(dr)

        Next

    End Sub

    ''' <summary>
    ''' Adds one row for a product ID with stock looked up for owner CF_ID, then moves the grid
    ''' cursor to the last row's 数量 cell so the user can type the quantity. The new row is returned
    ''' to the caller.
    ''' </summary>
    Private Function Add_PS_802(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataRow
        Dim dt As DataTable = fg.DataSource
        Dim dr As DataRow
        dr = dt.NewRow
        Me.Fill_Product_Info(dr, PS_ID)
        ' Stock here is looked up per owner and product through Get_SO_Inv_Good, not summed by lot
        ' status as in the 810, 830 and 825 variants.
        dr("库存") = Sheet.Ac_Book.Get_SO_Inv_Good(CF_ID, PS_ID)
        dt.Rows.Add(dr)
        ' Rows.Count - 1 is the last grid row, where the just-appended row shows up.
        fg.Row = fg.Rows.Count - 1
        fg.Col = fg.Cols("数量").Index
        '增加
        Ini_DicDrDataTable_802(dr)
        Return dr
    End Function

    ''' <summary>
    ''' Each selected version contributes only its f_PS_ID, and Sheet.Entity is the stock owner for
    ''' every row; after the loop the cursor rests on the last row added.
    ''' </summary>
    Private Sub Add_PS_802(ByVal SelectedPS As List(Of t_Ps_Version))
        Dim dt As DataTable = fg.DataSource
        For i As Integer = 0 To SelectedPS.Count - 1
            Dim CF_ID As Integer = Sheet.Entity
            Add_PS_802(CF_ID, SelectedPS(i).f_PS_ID)
        Next
    End Sub

    Private Sub Add_PS_810(ByVal SelectedPS As List(Of t_Ps_Version))
        Dim dt As DataTable = fg.DataSource
        For i As Integer = 0 To SelectedPS.Count - 1

            Dim dr As DataRow

            dr = dt.NewRow

            Me.Fill_Product_Info(dr, SelectedPS(i))
            ' Stock counts only lots in the three listed statuses, so a lot in any other status
            ' does not add to what this row shows as available.
            dr("库存") = Sheet.Ac_Book.Get_SO_Inv_ByStatus(SelectedPS(i).f_PS_ID, New List(Of LotStatus) From {
                 LotStatus.库存良品, LotStatus.新进暂收, LotStatus.暂停待处理})
            dt.Rows.Add(dr)
            ' Registration follows Rows.Add, the same order used in every variant that registers
            ' rows.
            Ini_DicDrDataTable_810(dr)
        Next
    End Sub
    Private Sub Add_PS_830(ByVal SelectedPS As List(Of t_Ps_Version))
        Dim dt As DataTable = fg.DataSource
        For i As Integer = 0 To SelectedPS.Count - 1

            Dim dr As DataRow

            dr = dt.NewRow

            Me.Fill_Product_Info(dr, SelectedPS(i))
            ' Same pattern as Add_PS_810, but the counted statuses use 三包退货 in place of 库存良品.
            dr("库存") = Sheet.Ac_Book.Get_SO_Inv_ByStatus(SelectedPS(i).f_PS_ID, New List(Of LotStatus) From {
                    LotStatus.三包退货, LotStatus.新进暂收, LotStatus.暂停待处理})
            dt.Rows.Add(dr)
            Ini_DicDrDataTable_830(dr)
        Next
    End Sub

    Private Sub Add_PS_825(ByVal SelectedPS As List(Of t_Ps_Version))
        Dim dt As DataTable = fg.DataSource
        For i As Integer = 0 To SelectedPS.Count - 1

            Dim CT_KH As Integer = Sheet.Entity
            Dim dr As DataRow

            dr = dt.NewRow

            ' The stock lookup below sums five lot statuses, the widest set of any variant here.
            Me.Fill_Product_Info(dr, SelectedPS(i))
            '只有入库_发出商品     库存里面除去 发出 代客加工赠送 借出试用
            dr("库存") = Sheet.Ac_Book.Get_SO_Inv_ByStatus(SelectedPS(i).f_PS_ID, New List(Of LotStatus) From {
                LotStatus.库存良品, CType(106, LotStatus), LotStatus.新进暂收,
                    LotStatus.暂停待处理, LotStatus.三包退货})
            dt.Rows.Add(dr)
            Ini_DicDrDataTable_825(dr)
        Next

    End Sub

    ''' <summary>
    ''' Asc holds a combined title that writes two linked sheets; when it is Nothing, only the
    ''' single Sheet is saved.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Asc Is Nothing Then
            '直接录入，何况是组合科目的调拨呢
            Ok_Sheet()
        Else
            OK_Sheet_Combine()
        End If
    End Sub
    ''' <summary>
    ''' Check_Sheet validates signs and stock from the grid before Fill_Sheet copies the header
    ''' controls. The all-zero and lot-description checks then follow. Any failure leaves the dialog
    ''' open with nothing saved.
    ''' </summary>
    Private Sub Ok_Sheet()
        If Me.Check_Sheet Then
            Me.Fill_Sheet()
            '数量不能全为空
            If Me.Check_Data_Qty_All_Null Then
                MsgBox("数量不能全为空。", MsgBoxStyle.Information, MsgTitle)
                Exit Sub
            End If

            If Me.Check_Data_NG_Lot_Description = True Then
            Else
                Exit Sub
            End If
            Dim dt As DataTable = Nothing
            ' For a normal sheet, real-in titles build the in-table; other titles build the
            ' out-table on insert and reuse the grid table as is on update.
            If cbRed.Checked = False Then
                If Sheet.Ac_Title.Is_Real_In Then
                    dt = Get_Sheet_In_Data_Table()
                Else
                    If fm = OP_Mode.Insert Then
                        dt = Get_Sheet_Out_Data_Table()
                    Else
                        dt = fg.DataSource
                    End If


                End If
            End If
            '兼容做红冲是出库的情况
            If cbRed.Checked = True Then
                ' For a red sheet, only the 出库_返回入库 title builds a table here, from the lots
                ' entered for reversal.
                If Sheet.Ac_Title.ID_SO = Title_No_SaleOffice.出库_返回入库 Then
                    '做红冲就是要填写批次的
                    dt = Get_Sheet_Minus_Out_Data_Table()
                    ' An empty minus table means no lot was filled in, so saving stops with a
                    ' prompt.
                    If dt.Rows.Count = 0 Then
                        MsgBox("请填写红冲入库[实际是出库]的批次", MsgBoxStyle.OkOnly)
                        Exit Sub
                    End If
                End If
            End If
            ' dt is still Nothing for a red sheet of any title other than 出库_返回入库, so those stop
            ' here without a message.
            If dt Is Nothing Then Exit Sub
            Dim mSale As New WExe_SO
            ' mOp receives the result of whichever call matches fm; the update call also passes
            ' the Deleted rows.
            If fm = OP_Mode.Insert Then
                mOp = mSale.SO_Exe_Act_Data(Sheet, dt)
            End If

            If fm = OP_Mode.Update Then
                mOp = mSale.SO_Update_Act_Data(Sheet, dt, Deleted)
            End If

            DialogResult = Windows.Forms.DialogResult.OK
        End If


    End Sub
    ''' <summary>
    ''' Runs the same Check_Sheet and quantity checks, but fills the two Asc sheets instead of
    ''' Sheet. It writes only in Insert mode, and in other modes it only sets DialogResult.
    ''' </summary>
    Private Sub OK_Sheet_Combine()
        If Check_Sheet() Then
            Fill_ASC()
            '数量不能全为空
            If Check_Data_Qty_All_Null() Then
                MsgBox("数量不能全为空。", MsgBoxStyle.Information, MsgTitle)
                Exit Sub
            End If
            If Check_Data_NG_Lot_Description() = True Then
            Else
                Exit Sub
            End If

            If fm = OP_Mode.Insert Then
                Dim mSale As New WExe_SO
                mOp = mSale.Insert_CT_Many(Asc)
            End If
            DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub
    ''' <summary>
    ''' Copies the header controls into Sheet, keeping only the date part of the picker value. The
    ''' typed entity name is used only when the title's Entity is -1.
    ''' </summary>
    Private Sub Fill_Sheet()
        Sheet.Ac_Day = dtpDate.Value.Date
        Sheet.Rno = txtRecord.Text
        Sheet.Remark = txtRemark.Text
        Sheet.Doer = theRole.HR_ID
        If Sheet.Ac_Title.Entity = -1 Then
            Sheet.EntityName = txtEntity.Text.Trim
        End If
        ' When SelectedValue is not numeric, or reading it throws, the sub-entity fields keep
        ' their earlier values and the exception is ignored.
        Try
            If IsNumeric(cboCF_Base.SelectedValue) Then
                Sheet.Sub_Entity_ID = cboCF_Base.SelectedValue
                Sheet.Sub_Entity_Name = cboCF_Base.Text
            End If
        Catch ex As Exception

        End Try
        ' IsRed is only ever set to True here and is never reset to False.
        If cbRed.Checked Then
            Sheet.IsRed = True
        End If

    End Sub
    Private Sub Fill_ASC()
        ' Each combined title maps to one fill routine; the last case lists two titles with no
        ' body, so their Asc sheets are not filled here.
        Select Case Asc.Ac_Title.Title
            Case t_Ac_Title_Combine.Title_Combine.出库_返回入库
                Fill_ASC_16()
            Case t_Ac_Title_Combine.Title_Combine.消耗_返回入库
                Fill_ASC_19()

            Case t_Ac_Title_Combine.Title_Combine.出库_寄售发出
                Fill_ASC_22()
            Case t_Ac_Title_Combine.Title_Combine.出库_寄售回存
                Fill_ASC_23()
            Case t_Ac_Title_Combine.Title_Combine.消耗_代客加工回存, t_Ac_Title_Combine.Title_Combine.消耗_寄售回存

        End Select

    End Sub


    ''' <summary>
    ''' Both sheets get the main entity. Sheet 0 takes the out-table as built, and sheet 1 takes a
    ''' copy whose rows have LotID 0 and status 暂停待处理, so the second movement carries no lot.
    ''' </summary>
    Private Sub Fill_ASC_16()
        Asc.Ac_Sheets(0).FillIn(dtpDate.Value.Date, Sheet.Entity, Sheet.EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)
        Asc.Ac_Sheets(1).FillIn(dtpDate.Value.Date, Sheet.Entity, Sheet.EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)
        Dim dt As DataTable = Get_Sheet_Out_Data_Table()
        Asc.Ac_Sheets(0).dtSheet = dt

        ' The copy keeps the lot resets from changing the rows held by sheet 0.
        Dim dt_ As DataTable = dt.Copy
        For i As Integer = 0 To dt_.Rows.Count - 1
            'LotID 和  LotStatus_ID
            dt_.Rows(i).Item("LotID") = 0
            dt_.Rows(i).Item("LotStatus_ID") = LotStatus.暂停待处理
        Next

        Asc.Ac_Sheets(1).dtSheet = dt_
    End Sub
    ''' <summary>
    ''' Unlike Fill_ASC_16, sheet 1 keeps its own entity (Check_Sheet requires it to be non-zero),
    ''' and only LotID is cleared, so each row keeps its original LotStatus_ID.
    ''' </summary>
    Private Sub Fill_ASC_19()
        Asc.Ac_Sheets(0).FillIn(dtpDate.Value.Date, Sheet.Entity, Sheet.EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)
        Asc.Ac_Sheets(1).FillIn(dtpDate.Value.Date, Asc.Ac_Sheets(1).Entity, Asc.Ac_Sheets(1).EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)
        Dim dt As DataTable = Get_Sheet_Out_Data_Table()
        Asc.Ac_Sheets(0).dtSheet = dt

        Dim dt_ As DataTable = dt.Copy
        For i As Integer = 0 To dt_.Rows.Count - 1
            'LotID 和  LotStatus_ID
            dt_.Rows(i).Item("LotID") = 0
        Next

        Asc.Ac_Sheets(1).dtSheet = dt_
    End Sub
    ''' <summary>
    ''' Sheet 1 first takes over the main entity and sub-entity, so the FillIn call below passes
    ''' those same values back; lot status is set through DC.SetDataRow.
    ''' </summary>
    Private Sub Fill_ASC_22()
        Asc.Ac_Sheets(1).Entity = Sheet.Entity
        Asc.Ac_Sheets(1).EntityName = Sheet.EntityName
        Asc.Ac_Sheets(1).Sub_Entity_ID = Sheet.Sub_Entity_ID
        Asc.Ac_Sheets(1).Sub_Entity_Name = Sheet.Sub_Entity_Name
        Asc.Ac_Sheets(0).FillIn(dtpDate.Value.Date, Sheet.Entity, Sheet.EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)
        Asc.Ac_Sheets(1).FillIn(dtpDate.Value.Date, Asc.Ac_Sheets(1).Entity, Asc.Ac_Sheets(1).EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)
        Dim dt As DataTable = Get_Sheet_Out_Data_Table()
        Asc.Ac_Sheets(0).dtSheet = dt

        Dim dt_ As DataTable = dt.Copy
        For i As Integer = 0 To dt_.Rows.Count - 1
            'LotID 和  LotStatus_ID
            dt_.Rows(i).Item("LotID") = 0
            DC.SetDataRow(dt_.Rows(i), "LotStatus_ID", CType(106, LotStatus))
        Next

        Asc.Ac_Sheets(1).dtSheet = dt_
    End Sub
    ''' <summary>
    ''' Same as Fill_ASC_22 except that the copied rows get status 库存良品.
    ''' </summary>
    Private Sub Fill_ASC_23()
        Asc.Ac_Sheets(1).Entity = Sheet.Entity
        Asc.Ac_Sheets(1).EntityName = Sheet.EntityName
        Asc.Ac_Sheets(1).Sub_Entity_ID = Sheet.Sub_Entity_ID
        Asc.Ac_Sheets(1).Sub_Entity_Name = Sheet.Sub_Entity_Name
        Asc.Ac_Sheets(0).FillIn(dtpDate.Value.Date, Sheet.Entity, Sheet.EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)
        Asc.Ac_Sheets(1).FillIn(dtpDate.Value.Date, Asc.Ac_Sheets(1).Entity, Asc.Ac_Sheets(1).EntityName, txtRecord.Text.Trim, 0, 0, 0, txtRemark.Text, 0, 0)
        Dim dt As DataTable = Get_Sheet_Out_Data_Table()
        Asc.Ac_Sheets(0).dtSheet = dt

        Dim dt_ As DataTable = dt.Copy
        For i As Integer = 0 To dt_.Rows.Count - 1
            'LotID 和  LotStatus_ID
            dt_.Rows(i).Item("LotID") = 0
            DC.SetDataRow(dt_.Rows(i), "LotStatus_ID", LotStatus.库存良品)
        Next

        Asc.Ac_Sheets(1).dtSheet = dt_
    End Sub
    ''' <summary>
    ''' Returns False at the first failing rule, after showing a message; the checks run in the
    ''' order written.
    ''' </summary>
    Private Function Check_Sheet() As Boolean
        ' An entity is required only for titles whose Entity is positive; a title Entity of -1
        ' takes a typed name in Fill_Sheet instead.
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
        ' For the combined 消耗_返回入库 title, the second sheet's own entity is required because
        ' Fill_ASC_19 copies it as is.
        If Asc IsNot Nothing Then
            If Asc.Ac_Title.Title = t_Ac_Title_Combine.Title_Combine.消耗_返回入库 Then
                If Asc.Ac_Sheets(1).Entity = 0 Then
                    MsgBox("尚未选择新的客户所属。", MsgBoxStyle.Information, MsgTitle)
                    Return False
                End If
            End If
        End If
        If Check_Data_Must_Be_Minus() = False Then
            Return False
        End If
        ' Stock sufficiency is checked for real-out titles on normal sheets, and for real-in
        ' titles on red sheets.
        If cbRed.Checked = False Then

            If Sheet.Ac_Title.Is_Real_Out Then
                If Check_Data_Out_Qty_Enough() = False Then
                    Return False
                End If
            End If
        End If

        '入库状态下 红冲出库  需要看看
        '兼容做红冲是出库的情况
        If cbRed.Checked = True Then

            If Sheet.Ac_Title.Is_Real_In Then
                If Check_Data_Minus_Out_Qty_Enough() = False Then
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Sign rule: a title that is not Positive needs every quantity at or below zero, a Positive
    ''' title needs every quantity at or above zero, and a red sheet flips the rule. Null reads as
    ''' 0, so zero and empty rows pass either way. For example, a Positive red sheet with quantities
    ''' 5 and -2 fails at the first row.
    ''' </summary>
    Private Function Check_Data_Must_Be_Minus() As Boolean
        If cbRed.Checked = False Then
            If Sheet.Ac_Title.Positive = False Then
                Dim IsBeMinus As Boolean = True
                Dim dt As DataTable = fg.DataSource
                For i As Integer = 0 To dt.Rows.Count - 1
                    If DC.Isnull(dt.Rows(i).Item("数量"), 0) > 0 Then
                        IsBeMinus = False
                        Exit For
                    End If
                Next
                If IsBeMinus = True Then
                    Return True
                Else
                    MsgBox("当前出入库科目要求填写负数。", MsgBoxStyle.Information, MsgTitle)
                    Return False
                End If
            Else
                Dim Ispositive As Boolean = True
                Dim dt As DataTable = fg.DataSource
                For i As Integer = 0 To dt.Rows.Count - 1
                    If DC.Isnull(dt.Rows(i).Item("数量"), 0) < 0 Then
                        Ispositive = False
                        Exit For
                    End If
                Next
                If Ispositive = True Then
                    Return True
                Else
                    MsgBox("当前出入库科目要求填写正数。", MsgBoxStyle.Information, MsgTitle)
                    Return False
                End If
            End If
        Else
            '如果做红冲
            If Sheet.Ac_Title.Positive = False Then
                Dim Ispositive As Boolean = True
                Dim dt As DataTable = fg.DataSource
                For i As Integer = 0 To dt.Rows.Count - 1
                    If DC.Isnull(dt.Rows(i).Item("数量"), 0) < 0 Then
                        Ispositive = False
                        Exit For
                    End If
                Next
                If Ispositive = True Then
                    Return True
                Else
                    MsgBox("当前出入库科目做红冲时要求填写正数。", MsgBoxStyle.Information, MsgTitle)
                    Return False
                End If
            Else
                Dim IsBeMinus As Boolean = True
                Dim dt As DataTable = fg.DataSource
                For i As Integer = 0 To dt.Rows.Count - 1
                    If DC.Isnull(dt.Rows(i).Item("数量"), 0) > 0 Then
                        IsBeMinus = False
                        Exit For
                    End If
                Next
                If IsBeMinus = True Then
                    Return True
                Else
                    MsgBox("当前出入库科目做红冲时要求填写负数。", MsgBoxStyle.Information, MsgTitle)
                    Return False
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns True when every 数量 is null or zero, which includes an empty table.
    ''' </summary>
    Private Function Check_Data_Qty_All_Null() As Boolean
        Dim dt As DataTable = fg.DataSource
        Dim AllNull As Boolean = True
        For i As Integer = 0 To dt.Rows.Count - 1
            If DC.Isnull(dt.Rows(i).Item("数量"), 0) <> 0 Then
                AllNull = False
                Exit For

            End If
        Next
        Return AllNull
    End Function
    ''' <summary>
    ''' The required amount is 数量 * IO * -1. With IO -1 and 数量 5, a row needs 5, so stock 3 fails.
    ''' Each short row shows its own message with its grid row index and the loop continues. The
    ''' check is skipped when either column is missing.
    ''' </summary>
    Private Function Check_Data_Out_Qty_Enough() As Boolean
        Dim Enough As Boolean = True
        If (fg.Cols.Contains("库存") And fg.Cols.Contains("数量")) Then
            For i As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                If DC.Isnull(fg.Item(i, "库存"), 0) < DC.Isnull(fg.Item(i, "数量"), 0) * Sheet.IO * -1 Then
                    MsgBox("第" & i & "行库存不够出库。")
                    Enough = False
                End If
            Next
        End If
        Return Enough
    End Function
    '兼容 红冲的时候 出库单时 库存不够的情况
    Private Function Check_Data_Minus_Out_Qty_Enough() As Boolean
        ' The red version uses the negated amount, 数量 * IO, so with IO -1 and 数量 -4 a row needs
        ' stock of 4.
        Dim Enough As Boolean = True
        '红冲单据
        If (fg.Cols.Contains("库存") And fg.Cols.Contains("数量")) Then
            For i As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                If DC.Isnull(fg.Item(i, "库存"), 0) < -(DC.Isnull(fg.Item(i, "数量"), 0) * Sheet.IO * -1) Then
                    MsgBox("第" & i & "行库存不够出库。")
                    Enough = False
                End If
            Next
        End If
        Return Enough
    End Function

End Class
