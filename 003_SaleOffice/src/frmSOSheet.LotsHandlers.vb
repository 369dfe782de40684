Imports DataControl
Imports ERP
Imports C1_Common

''' <summary>
''' Rest of frmSOSheet: the grid rows' lots, the tables handed to WExe_SO on OK, and the handlers
''' of the dialog's buttons, check boxes and grid.
''' </summary>
Partial Public Class frmSOSheet
    Inherits System.Windows.Forms.Form

#Region " Mode "
    ''' <summary>
    ''' The dialog's mode. Callers open it with Insert, Add, Add_New, ADDNEW or New_Mode for a new
    ''' sheet and with Update, Edit or Modify for a stored one; the dialog reads every new-sheet mode
    ''' as Insert and every stored-sheet mode as Update.
    ''' </summary>
    Private Property fm As OP_Mode
        Get
            Select Case mFm
                Case OP_Mode.Add, OP_Mode.Add_New, OP_Mode.ADDNEW, OP_Mode.New_Mode, OP_Mode.OP_ADD, OP_Mode.Create
                    Return OP_Mode.Insert
                Case OP_Mode.Edit, OP_Mode.Modify
                    Return OP_Mode.Update
                Case Else
                    Return mFm
            End Select
        End Get
        Set(value As OP_Mode)
            mFm = value
        End Set
    End Property
#End Region

#Region " Rows and lots "

    ''' <summary>
    ''' Runs a query whose values are passed as @p0, @p1, ... parameters, on a connection of its own.
    ''' </summary>
    Friend Shared Function Query_P(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Using Cn As New SqlClient.SqlConnection(DC.Get_Connection_DB_String(""))
            Using Cmd As New SqlClient.SqlCommand(Sql, Cn)
                For i As Integer = 0 To Values.Length - 1
                    Cmd.Parameters.AddWithValue("@p" & i, Values(i))
                Next
                Dim Dt As New DataTable
                Using Da As New SqlClient.SqlDataAdapter(Cmd)
                    Da.Fill(Dt)
                End Using
                Return Dt
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Numbers the grid rows in their fixed column.
    ''' </summary>
    Private Sub Mark_Row_No()
        CCommon.cfg_Mark_Row_No(fg)
    End Sub

    ''' <summary>
    ''' Empties the product rows after the customer changed: stock and lots were read for the old
    ''' customer. Stored rows taken out go to Deleted.
    ''' </summary>
    Private Sub Empty_Detail_Table()
        Dim dt As DataTable = TryCast(fg.DataSource, DataTable)
        If dt Is Nothing Then Exit Sub
        For Each dr As DataRow In dt.Rows
            If fm = OP_Mode.Update AndAlso dt.Columns.Contains("Ac_ID") AndAlso Not IsDBNull(dr("Ac_ID")) Then
                Deleted.Add(CLng(dr("Ac_ID")))
            End If
        Next
        dt.Rows.Clear()
        dicOutTable.Clear()
    End Sub

    ''' <summary>
    ''' Spreads the row's quantity over its lots in the order the lot table lists them, each lot
    ''' up to its stock, and shows the picks in 批次. Quantity 25 over lots of 10 and 20 gives 10
    ''' and 15.
    ''' </summary>
    Private Sub Allot_Lots(ByVal dr As DataRow)
        If Not dicOutTable.ContainsKey(dr) Then Exit Sub
        Dim Dt As DataTable = dicOutTable(dr)
        Dim QtySO As Decimal = Math.Abs(CDec(DC.Isnull(dr("数量"), 0)))
        For R As Integer = 0 To Dt.Rows.Count - 1
            Dim Qty_Dt As Decimal = DC.Isnull(Dt.Rows(R)("库存数量"), 0)
            If QtySO <= Qty_Dt Then
                Dt.Rows(R)("批次出库数") = QtySO
                QtySO = 0
            Else
                Dt.Rows(R)("批次出库数") = Qty_Dt
                QtySO = QtySO - Qty_Dt
            End If
        Next
        If dr.Table.Columns.Contains("批次") Then dr("批次") = Sheet.Ac_Book.dtGet_SO_Inv_String(Dt)
    End Sub

    ''' <summary>
    ''' Lot picks of a row: the sum of 批次出库数 in its lot table.
    ''' </summary>
    Private Function Lot_Qty(ByVal dr As DataRow) As Decimal
        If Not dicOutTable.ContainsKey(dr) Then Return 0
        Return DC.Isnull(dicOutTable(dr).Compute("Sum(批次出库数)", ""), 0)
    End Function

    ''' <summary>
    ''' One row per picked lot of each grid row, the quantity being the lot's pick with the sign
    ''' of the row's quantity. Rows without a lot table are skipped.
    ''' </summary>
    Private Function Split_By_Lots(ByVal Rows As IEnumerable(Of DataRow)) As DataTable
        Dim Dt_Source As DataTable = CType(fg.DataSource, DataTable)
        Dim Dt As DataTable = Dt_Source.Clone
        For Each Dr_View As DataRow In Rows
            If Not dicOutTable.ContainsKey(Dr_View) Then Continue For
            Dim Sign As Integer = If(DC.Isnull(Dr_View("数量"), 0) < 0, -1, 1)
            Dim Dt_Lots As DataTable = dicOutTable(Dr_View)
            For Each Dr_Lot As DataRow In Dt_Lots.Rows
                If DC.Isnull(Dr_Lot("批次出库数"), 0) > 0 Then
                    Dim LotID As Long = Dr_Lot("LotID")
                    Dim Dr_Out As DataRow = Dt.NewRow
                    DC.CopyRow(Dr_View, Dr_Out)
                    Dr_Out("LotID") = LotID
                    Dr_Out("数量") = Sign * CDec(Dr_Lot("批次出库数"))
                    Dr_Out("批次") = New ERP.t_Lot(Sheet.Bu.Lot_Table, LotID).f_LotNo
                    If Dt.Columns.Contains("LotStatus_ID") And Dt_Lots.Columns.Contains("LotStatus_ID") Then
                        Dr_Out("LotStatus_ID") = Dr_Lot("LotStatus_ID")
                    End If
                    Dt.Rows.Add(Dr_Out)
                End If
            Next
        Next
        Return Dt
    End Function

    ''' <summary>
    ''' Rows with a quantity, in grid order. Stored rows (update) are kept whatever their quantity.
    ''' </summary>
    Private Function Rows_With_Qty() As List(Of DataRow)
        Dim L As New List(Of DataRow)
        For Each dr As DataRow In CType(fg.DataSource, DataTable).Rows
            If DC.Isnull(dr("数量"), 0) <> 0 OrElse DC.Isnull(dr("State"), "Insert") <> "Insert" Then L.Add(dr)
        Next
        Return L
    End Function

    ''' <summary>
    ''' Rows of an in-sheet: each row with a quantity as it stands, with the temporary lot number
    ''' the row got when it was added.
    ''' </summary>
    Private Function Get_Sheet_In_Data_Table() As DataTable
        Dim Dt As DataTable = CType(fg.DataSource, DataTable).Clone
        For Each dr As DataRow In Rows_With_Qty()
            Dt.ImportRow(dr)
        Next
        Return Dt
    End Function

    ''' <summary>
    ''' Rows of a new out-sheet: a row that takes from lots becomes one row per picked lot. With
    ''' 自动批次 the quantity is spread over the lots first; without it the picks must add up to the
    ''' quantity, else the row is named and Nothing is returned. Rows without lots go as they are.
    ''' </summary>
    Private Function Get_Sheet_Out_Data_Table() As DataTable
        Dim Dt As DataTable = CType(fg.DataSource, DataTable).Clone
        Dim L As List(Of DataRow) = Rows_With_Qty()
        For i As Integer = 0 To L.Count - 1
            Dim dr As DataRow = L(i)
            If dicOutTable.ContainsKey(dr) Then
                If cbAutoLot.Visible And cbAutoLot.Checked Then Allot_Lots(dr)
                If Lot_Qty(dr) <> Math.Abs(CDec(DC.Isnull(dr("数量"), 0))) Then
                    MsgBox("第" & (i + 1) & "行 " & DC.NotNull(dr("名称")) & " 的批次出库数与数量不符。", MsgBoxStyle.Information, MsgTitle)
                    Return Nothing
                End If
                For Each Dr_Lot As DataRow In Split_By_Lots({dr}).Rows
                    Dt.ImportRow(Dr_Lot)
                Next
            Else
                Dt.ImportRow(dr)
            End If
        Next
        Return Dt
    End Function

    ''' <summary>
    ''' Rows of a red in-sheet (it takes goods out again): only the lots picked in 批次 are taken, one
    ''' row per lot. No pick gives an empty table.
    ''' </summary>
    Private Function Get_Sheet_Minus_Out_Data_Table() As DataTable
        Return Split_By_Lots(Rows_With_Qty())
    End Function

    ''' <summary>
    ''' An in-row under a status other than 合格 needs its 不合格说明 in 备注.
    ''' </summary>
    Private Function Check_Data_NG_Lot_Description() As Boolean
        If Not Sheet.Ac_Title.Is_Real_In Then Return True
        Dim dt As DataTable = fg.DataSource
        If Not dt.Columns.Contains("LotStatus_ID") Then Return True
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(i)
            If DC.Isnull(dr("数量"), 0) = 0 OrElse IsDBNull(dr("LotStatus_ID")) Then Continue For
            If CInt(dr("LotStatus_ID")) <> LotStatus.合格 AndAlso DC.NotNull(dr("备注")).Trim = "" Then
                MsgBox("第" & (i + 1) & "行 " & DC.NotNull(dr("名称")) & " 不是合格品，请在备注中填写不合格说明。", MsgBoxStyle.Information, MsgTitle)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' A stored row whose content was edited is saved as "Update"; new rows stay "Insert".
    ''' </summary>
    Private Sub ChangeRowState(ByVal RI As Integer)
        If fm <> OP_Mode.Update Then Exit Sub
        If Not IsDBNull(fg(RI, "State")) AndAlso fg(RI, "State") = "" Then
            fg(RI, "State") = "Update"
        End If
    End Sub

    ''' <summary>
    ''' Reads the lot table of a row again, with or without the lots 允许... lets in (811, 830).
    ''' </summary>
    Private Sub Reload_Row_Lots(ByVal dr As DataRow)
        dicOutTable.Remove(dr)
        Select Case Sheet.Ac_Title.ID_SO
            Case ERP.Ac_Title.Title_No_SaleOffice._811_客户退货入
                If cbAllowBadLot.Checked Then Ini_DicDrDataTable_811_Plus(dr) Else Ini_DicDrDataTable_811(dr)
            Case ERP.Ac_Title.Title_No_SaleOffice._830_领用入
                If cbAllowBadLot.Checked Then Ini_DicDrDataTable_830Plus(dr) Else Ini_DicDrDataTable_830(dr)
        End Select
        If dr.Table.Columns.Contains("批次") Then dr("批次") = DBNull.Value
    End Sub

#End Region

#Region " Buttons "

    ''' <summary>
    ''' Takes the current row out; a stored row's Ac_ID goes to Deleted for the update.
    ''' </summary>
    Private Sub btnDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteRow.Click
        If fg.Row < fg.Rows.Fixed Then Exit Sub
        Dim drv As DataRowView = TryCast(fg.Rows(fg.Row).DataSource, DataRowView)
        If drv Is Nothing Then Exit Sub
        Dim dr As DataRow = drv.Row
        If fm = OP_Mode.Update AndAlso DC.Isnull(dr("State"), "Insert") <> "Insert" AndAlso Not IsDBNull(dr("Ac_ID")) Then
            Deleted.Add(CLng(dr("Ac_ID")))
        End If
        dicOutTable.Remove(dr)
        dr.Table.Rows.Remove(dr)
        Mark_Row_No()
    End Sub

    ''' <summary>
    ''' Document number from the date, e.g. 20261214.
    ''' </summary>
    Private Sub btnFillNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFillNo.Click
        txtRecord.Text = AA.DateToString(dtpDate.Value)
    End Sub

    ''' <summary>
    ''' Pastes quantities copied from a sheet (one a line, the last cell of the line) into 数量 from
    ''' the current row down, as if typed.
    ''' </summary>
    Private Sub btnPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPaste.Click
        If Not Clipboard.ContainsText Then Exit Sub
        Dim Lines() As String = Clipboard.GetText.Replace(vbCr, "").Split(vbLf)
        Dim R As Integer = Math.Max(fg.Row, fg.Rows.Fixed)
        Dim C As Integer = fg.Cols("数量").Index
        For Each Line As String In Lines
            If Line.Trim = "" Then Continue For
            If R >= fg.Rows.Count Then Exit For
            Dim Cells() As String = Line.Split(vbTab)
            Dim V As String = Cells(Cells.Length - 1).Trim
            If IsNumeric(V) Then
                fg(R, C) = CDec(V)
                fg_AfterEdit(fg, New C1.Win.C1FlexGrid.RowColEventArgs(R, C))
            End If
            R += 1
        Next
    End Sub

    ''' <summary>
    ''' The new owner of the goods (客户退货): a customer facility of the book's Bu. Kept in the
    ''' second sheet of a combined title.
    ''' </summary>
    Private Sub btnSelectEntity2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectEntity2.Click
        Dim F As New ERP.frmSelectAnything
        F.Text = "选择新客户"
        F.dgvItem.DataSource = Query_P("Select Customer_Facility.CF_ID, Isnull(Customer_Chinese_Name,'')+' '+isnull(Customer_English_Name,'') As 客户,CF_Chinese_Name As [客户工厂/机构],CF_Address As 地址 " _
                                     & "From Bu_Customer Inner Join Customer On Bu_Customer.Customer_ID=Customer.Customer_ID " _
                                     & " Inner Join Customer_Facility On Customer.Customer_ID=Customer_Facility.Customer_ID " _
                                     & " Where Bu_Customer.Bu_ID=@p0", CLng(Bo.Bu.ID))
        F.dgvItem.Columns("CF_ID").Visible = False
        If F.ShowDialog() <> Windows.Forms.DialogResult.OK OrElse F.dgvItem.CurrentRow Is Nothing Then Exit Sub
        Dim CF_ID As Integer = F.dgvItem.CurrentRow.Cells("CF_ID").Value
        Dim CF_Name As String = F.dgvItem.CurrentRow.Cells("客户工厂/机构").Value
        txtEntity2.Text = CF_Name
        If Asc IsNot Nothing Then
            Asc.Ac_Sheets(1).Entity = CF_ID
            Asc.Ac_Sheets(1).EntityName = CF_Name
        End If
    End Sub

    ''' <summary>
    ''' Fills the rows from a take-out template of the customer (提货单模板), in the template's
    ''' order, each product once; quantities are typed or pasted afterwards.
    ''' </summary>
    Private Sub btnSelectTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectTemplate.Click
        If Sheet.Entity = 0 Then
            MsgBox("请选择客户。", MsgBoxStyle.Information, MsgTitle)
            Exit Sub
        End If
        Dim F As New ERP.frmSelectAnything
        F.Text = "选择出库模板"
        F.dgvItem.DataSource = Query_P("Select ST_ID, Template_Name As 模板名称 From Sheet_Template " &
                                     "Where Bu_ID=@p0 And CF_ID=@p1 And Isnull(Deleted,0) = 0", CLng(Bo.Bu.ID), CLng(Sheet.Entity))
        F.dgvItem.Columns("ST_ID").Visible = False
        If F.ShowDialog() <> Windows.Forms.DialogResult.OK OrElse F.dgvItem.CurrentRow Is Nothing Then Exit Sub
        Dim ST_ID As Long = F.dgvItem.CurrentRow.Cells("ST_ID").Value
        Dim Items As DataTable = Query_P("Select PS_ID From Sheet_Template_Item Where ST_ID=@p0 Order By No", ST_ID)
        Dim dt As DataTable = fg.DataSource
        For Each Item As DataRow In Items.Rows
            Dim PS_ID As Integer = Item("PS_ID")
            If dt.Select("PS_ID=" & PS_ID).Length > 0 Then Continue For
            If Sheet.Ac_Title.Is_Real_Out Then
                Add_PS_802(Sheet.Entity, PS_ID)
            Else
                Add_PS(PS_ID)
            End If
        Next
        Mark_Row_No()
    End Sub

#End Region

#Region " Check boxes and date "

    ''' <summary>
    ''' 自动批次: the lots are allotted from the typed quantity and 批次 is hidden; without it 批次
    ''' shows the lot drop-down and 数量 follows the picks.
    ''' </summary>
    Private Sub cbAutoLot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAutoLot.CheckedChanged
        If Suspend OrElse fg.DataSource Is Nothing OrElse Not fg.Cols.Contains("批次") Then Exit Sub
        CCommon.cfg_Hide_Columns(fg, "批次", Not cbAutoLot.Checked)
        CCommon.cfg_ReadOnly_Columns(fg, "数量", cbAutoLot.Checked)
    End Sub

    ''' <summary>
    ''' 允许使用不合格批次 (811) / 允许退回合格批次 (830): the rows' lot tables are read again with or
    ''' without those lots; picks made so far are dropped.
    ''' </summary>
    Private Sub cbAllowBadLot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAllowBadLot.CheckedChanged
        If Suspend OrElse fg.DataSource Is Nothing Then Exit Sub
        For Each dr As DataRow In CType(fg.DataSource, DataTable).Rows
            Reload_Row_Lots(dr)
            If cbAutoLot.Visible And cbAutoLot.Checked Then Allot_Lots(dr)
        Next
    End Sub

    ''' <summary>
    ''' 红冲: the rows of a new sheet are built again for a red (or plain) sheet, with the delivery's
    ''' lines when one was chosen.
    ''' </summary>
    Private Sub cbRed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRed.CheckedChanged
        If Suspend OrElse fm <> OP_Mode.Insert OrElse Sheet Is Nothing Then Exit Sub
        dicOutTable.Clear()
        IniInsert()
        If Sheet.Account_Delivery IsNot Nothing AndAlso Sheet.Entity > 0 AndAlso Sheet.Account_Delivery.Selected_ADS IsNot Nothing Then
            After_Select_Delivery(Sheet.Account_Delivery, Sheet.Entity, Sheet.Account_Delivery.Selected_ADS)
        End If
        Mark_Row_No()
    End Sub

    ''' <summary>
    ''' The sheet's day follows the picker.
    ''' </summary>
    Private Sub dtpDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpDate.ValueChanged
        If Sheet Is Nothing Then Exit Sub
        Sheet.Ac_Day = dtpDate.Value.Date
    End Sub

#End Region

#Region " Grid "

    ''' <summary>
    ''' Before the lot drop-down or the remark drop-down opens, it gets the row it edits.
    ''' </summary>
    Private Sub fg_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fg.BeforeEdit
        If Suspend OrElse e.Row < fg.Rows.Fixed Then Exit Sub
        Dim drv As DataRowView = TryCast(fg.Rows(e.Row).DataSource, DataRowView)
        If drv Is Nothing Then Exit Sub
        Dim dr As DataRow = drv.Row
        Select Case fg.Cols(e.Col).Name
            Case "批次"
                If fg.Cols(e.Col).Editor Is LotEditor Then
                    If Not dicOutTable.ContainsKey(dr) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    Dim PS_ID As Long = dr("PS_ID")
                    Dim Qty As Decimal = Math.Abs(CDec(DC.Isnull(dr("数量"), 0)))
                    CType(LotEditor.DropDownForm, ucSelectLots).Ini_Editor(Sheet, Sheet.Entity, PS_ID, Qty, dr, dicOutTable)
                End If
            Case "备注"
                If IsDBNull(dr("PS_ID")) Then Exit Sub
                Dim LS As LotStatus = DC.Isnull(dr("LotStatus_ID"), LotStatus.合格)
                CType(RemarkEditor.DropDownForm, ucEditRemark).Ini_Editor(Sheet, CLng(dr("PS_ID")), LS)
        End Select
    End Sub

    ''' <summary>
    ''' 数量 typed: with 自动批次 the lots are allotted again. 批次 picked: 数量 becomes the picks'
    ''' sum. 状态 chosen: LotStatus_ID follows it. Edited stored rows become "Update".
    ''' </summary>
    Private Sub fg_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fg.AfterEdit
        If Suspend OrElse e.Row < fg.Rows.Fixed Then Exit Sub
        Dim drv As DataRowView = TryCast(fg.Rows(e.Row).DataSource, DataRowView)
        If drv Is Nothing Then Exit Sub
        Dim dr As DataRow = drv.Row
        Select Case fg.Cols(e.Col).Name
            Case "数量"
                If dicOutTable.ContainsKey(dr) AndAlso cbAutoLot.Visible AndAlso cbAutoLot.Checked Then Allot_Lots(dr)
            Case "批次"
                If dicOutTable.ContainsKey(dr) AndAlso fg.Cols(e.Col).Editor Is LotEditor Then
                    Dim Sign As Integer = If(DC.Isnull(dr("数量"), 0) < 0, -1, 1)
                    dr("数量") = Sign * Lot_Qty(dr)
                    fg.Invalidate(e.Row, fg.Cols("数量").Index)
                End If
            Case "状态"
                Dim LT As DataTable = Query_P("Select LotStatus_ID, LotStatus From LotStatus")
                For Each S As DataRow In LT.Rows
                    If DC.NotNull(S("LotStatus")) = DC.NotNull(fg(e.Row, e.Col)) Then
                        fg(e.Row, "LotStatus_ID") = S("LotStatus_ID")
                        Exit For
                    End If
                Next
        End Select
        ChangeRowState(e.Row)
    End Sub

#End Region

End Class
