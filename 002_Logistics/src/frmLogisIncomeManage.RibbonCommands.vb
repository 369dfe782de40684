' Ribbon command handlers for the incoming-goods form, with the grids as their shared state. Most
' handlers read DII_ID from the current row of one of the grids (fgII, fgII_Rework, fgII_Outer,
' fgII_IQC, fgII_Review, fgOnway) and load a t_DS_Item_Income for it. Edit handlers check who
' committed the record and its case before opening a modal editor, and reload or refresh the grid
' only when the dialog returns OK. Keystrokes reaching the form are buffered in Code while
' Scanning is set, and a carriage return sends the buffer to the barcode lookup, which selects the
' matching fgII row. Other groups list in-transit shipments, keep the deputy-service supplier
' list, manage rework items, print records and box tags, and start or resume warehouse sends.
Imports DataControl
Imports Web_Supplier_Service
Imports ERP
Imports C1_Common.CCommon

Partial Public Class frmLogisIncomeManage
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Private Const Inch_cm As Decimal = 2.54D

#Region "Scan barcode"

    ''' <summary>
    ''' Only codes that begin with the DII prefix are handled, and the text after those three
    ''' characters must be numeric. For example, "DII1234" selects ID 1234, while "DII12A" or any
    ''' other prefix is ignored with no message.
    ''' </summary>
    Private Sub Get_A_Barcode(ByVal xCode As String)
        If xCode.StartsWith("DII") Then
            Dim sID As String = xCode.Substring(3)
            If IsNumeric(sID) Then
                ' The string converts implicitly to Long; IsNumeric also accepts values such as
                ' "12.5", which this conversion rounds to a whole number.
                Dim ID As Long = sID

                fgII_Goto_ID(ID)
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Searches fgII's DII_ID column with FindRow, starting at the first non-fixed row, with
    ''' wrap-around enabled by the last argument. It does nothing when the grid is unbound or has no
    ''' DII_ID column.
    ''' </summary>
    Private Sub fgII_Goto_ID(ByVal ID As Long)
        If fgII.DataSource Is Nothing Then Exit Sub
        If Not fgII.Cols.Contains("DII_ID") Then Exit Sub

        Dim idxCol As Integer = fgII.Cols("DII_ID").Index

        Dim idxRow As Integer = fgII.FindRow(ID, fgII.Rows.Fixed, idxCol, True)

        ' FindRow returns -1 when the ID is absent; requiring a value above 0 also keeps the
        ' selection off header row 0.
        If idxRow > 0 Then
            fgII.Select(idxRow, idxCol)
        End If
    End Sub

    ''' <summary>
    ''' Builds a scanned code one character at a time. The first key after a finished scan clears
    ''' Code and sets Scanning, so each scan starts from an empty buffer. For example, keys D, I, I,
    ''' 5, Enter call Get_A_Barcode("DII5") and leave Code empty and Scanning False.
    ''' </summary>
    Private Sub frmLogisItemIncoming_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Me.Scanning = False Then
            Me.Code = ""
            Me.Scanning = True
        End If

        ' A carriage return ends the scan, and the Cr itself is never appended to the code.
        If e.KeyChar = ControlChars.Cr Then
            Get_A_Barcode(Me.Code)
            Me.Scanning = False
            Me.Code = ""
        Else
            Dim aChar As String = e.KeyChar.ToString()
            Me.Code = Me.Code & aChar
        End If
    End Sub

#End Region


#Region "角色"
#End Region

    Private Sub fgII_AfterSelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgII.AfterSelChange

    End Sub

    Private Sub fgII_AfterRowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgII.AfterRowColChange
        ' Row and column are grid indexes, so the fixed header rows and columns are counted.
        lblCurrentCell.Text = "行:" + e.NewRange.TopRow.ToString + "; 列：" + e.NewRange.LeftCol.ToString
    End Sub


    ''' <summary>
    ''' Only the user whose HR_ID committed the record may edit it, and only when its case is
    ''' Rework; records of other cases are rejected here with a message. The rework grid reloads
    ''' only when the editor returns OK.
    ''' </summary>
    Private Sub rbItemIncomeModify_Rework_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbItemIncomeModify_Rework.Click

        Dim R As C1.Win.C1FlexGrid.Row = Get_Current_Row(fgII_Rework)
        If R Is Nothing Then Exit Sub

        Dim DII_ID As Long = CLng(R("DII_ID"))
        Dim aDII As New t_DS_Item_Income(DII_ID)
        If aDII.f_DII_Commited_By_Who <> ERP_SHB.theRole.HR_ID Then
            MsgBox("限于录入者本人的记录。")
            Exit Sub
        End If

        If aDII.f_WSS_Case <> t_DS_Item_Income_Case.enWSS_Case.Rework Then
            MsgBox("不在此处修改。")
            Exit Sub
        End If

        Dim frm As New frmItemIncoming(aDII, t_DS_Item_Income_Case.enWSS_Case.Rework)
        If frm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        LoadProcessingDII_Rework(fgII_Rework)
    End Sub

    ''' <summary>
    ''' GetCurrentFGII returns zero or below when there is no usable selection. After OK, the same
    ''' DII instance that went to the dialog is passed to Refresh_Current_Row.
    ''' </summary>
    Private Sub rbDII_SendToWarehouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDII_SendToWarehouse.Click
        Dim DII_ID As Long = GetCurrentFGII()
        If DII_ID <= 0 Then Exit Sub
        Dim DII As New t_DS_Item_Income(DII_ID)
        Dim frmItemIncoming_SendToWarehouse As New frmII_SendToWarehouse(DII)
        If frmItemIncoming_SendToWarehouse.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        Refresh_Current_Row(DII)

    End Sub

    ''' <summary>
    ''' Shared handler for the role combo and the four role buttons. Only a RibbonButton with a
    ''' numeric Tag changes the role, so an event raised by the combo itself, whose sender is not a
    ''' button, does nothing. The Tag is cast to Logis_Role and stored in MyRole, and the combo
    ''' caption is set to the button text with its dropdown closed. The main list then reloads with
    ''' the default date option and no filter.
    ''' </summary>
    Private Sub rcbRole_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rcbRole.SelectedIndexChanged _
        , rbRoleSender.Click _
        , rbRoleReceiver.Click _
        , rbRoleIQC.Click _
        , rbRoleLogistics.Click

        Dim bt As C1.Win.C1Ribbon.RibbonButton = TryCast(sender, C1.Win.C1Ribbon.RibbonButton)
        If bt IsNot Nothing AndAlso IsNumeric(bt.Tag) Then
            Dim theRole As t_DS_Item_Income.Logis_Role = CInt(bt.Tag)
            MyRole = theRole
            Select Case theRole
                Case t_DS_Item_Income.Logis_Role.供应商

                Case t_DS_Item_Income.Logis_Role.收货员

                Case t_DS_Item_Income.Logis_Role.IQC

                Case t_DS_Item_Income.Logis_Role.物流

            End Select
            rcbRole.Text = bt.Text
            rcbRole.DroppedDown = False

            LoadProcessingDII(DateOption.缺省, "")
        End If
    End Sub

    ''' <summary>
    ''' Checks run in this order: the record exists (if not, it exits silently), the caller
    ''' committed it, it is not yet reworked, neither the IQC report nor warehouse accounting is
    ''' committed, its case is Rework, and the user confirms. The first check that fails exits.
    ''' </summary>
    Private Sub rbItemIncomeDelete_Rework_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbItemIncomeDelete_Rework.Click
        Dim R As C1.Win.C1FlexGrid.Row = Get_Current_Row(fgII_Rework)
        If R Is Nothing Then Exit Sub

        Dim DII_ID As Long = CLng(R("DII_ID"))
        Dim aDII As New t_DS_Item_Income
        If Not aDII.IDExistAndFill(DII_ID) Then
            Exit Sub
        End If
        If aDII.f_DII_Commited_By_Who <> ERP_SHB.theRole.HR_ID Then
            MsgBox("限于录入者删除本人的记录。")
            Exit Sub
        End If
        If aDII.f_DII_Reworked Then
            MsgBox("已经完成翻检。")
            Exit Sub
        End If
        ' Or evaluates both flags, and either one blocks the deletion.
        If aDII.f_Income_Check_Report_Commited Or aDII.f_Warehouse_Accounted Then
            MsgBox("已经完成检验/已经入库。")
            Exit Sub
        End If

        If aDII.f_WSS_Case <> t_DS_Item_Income_Case.enWSS_Case.Rework Then
            MsgBox("不在此处操作。")
            Exit Sub
        End If

        If MsgBox("确定要删除吗(DII_ID=" & aDII.IDValue & ")？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub


        ' Update_DirtyCols saves the changes that Fill_Delete_Info made on the record; the rework
        ' grid is then reloaded.
        aDII.Fill_Delete_Info()
        aDII.Update_DirtyCols()
        LoadProcessingDII_Rework(fgII_Rework)
    End Sub

    ''' <summary>
    ''' Reloads the record by ID, so a row whose record no longer exists exits silently. The IQC
    ''' dialog is owned by this form, and only OK refreshes the row.
    ''' </summary>
    Private Sub rbDII_IQCResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDII_IQCResult.Click
        Dim DII_ID As Long = GetCurrentFGII(fgII_IQC)
        If DII_ID <= 0 Then Exit Sub
        Dim aDII As New t_DS_Item_Income
        If Not aDII.IDExistAndFill(DII_ID) Then
            Exit Sub
        End If
        Dim frm As New frmII_IQC(aDII)
        If frm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

        Refresh_Current_Row(aDII)

    End Sub

    ''' <summary>
    ''' Follows the IQC handler's pattern, but also exits without a message when the record does not
    ''' need a technical NG review.
    ''' </summary>
    Private Sub rbII_NG_Review_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbII_NG_Review.Click
        Dim DII_ID As Long = GetCurrentFGII(fgII_Review)
        If DII_ID <= 0 Then Exit Sub
        Dim aDII As New t_DS_Item_Income
        If Not aDII.IDExistAndFill(DII_ID) Then
            Exit Sub
        End If
        If Not aDII.f_Tech_NGReview_Need Then
            Exit Sub
        End If
        Dim frm As New frmII_NG_Review(aDII)
        If frm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

        Refresh_Current_Row(aDII)

    End Sub

    Private Sub fgII_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fgII.Click

    End Sub


    Private Sub rbDII_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDII_Refresh.Click
        LoadProcessingDII(DateOption.缺省, "")
    End Sub

    ''' <summary>
    ''' It has no Handles clause, so no ribbon click reaches it through this declaration; it ignores
    ''' the dialog result and reloads nothing.
    ''' </summary>
    Private Sub rbItemIncomeNewByBarcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim aForm As New frmScanManifest
        aForm.StartPosition = FormStartPosition.CenterParent
        aForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' The three query buttons differ only in the date window (week, all, month), and each passes
    ''' the trimmed filter text; Refresh passes an empty filter instead.
    ''' </summary>
    Private Sub rbQuery7Days_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryWeek.Click
        LoadProcessingDII(DateOption.近一周, txtQueryFilter.Text.Trim)
    End Sub

    Private Sub rbQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQuery.Click
        LoadProcessingDII(DateOption.所有, txtQueryFilter.Text.Trim)
    End Sub

    Private Sub rbQueryMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryMonth.Click
        LoadProcessingDII(DateOption.近一月, txtQueryFilter.Text.Trim)
    End Sub


    Private Sub rbQuerySupplierOnWay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQuerySupplierOnWay.Click
        Query_OnWay()
    End Sub
    ''' <summary>
    ''' DataSource is set to Nothing before the new table is bound, so the previous binding is
    ''' cleared first. Existing merged ranges are cleared and merging is set to Custom, so MergeCol
    ''' builds its ranges again on every reload. Company and workshop are merged by themselves,
    ''' while the supplier, shipment and contact columns are merged with DSIM_ID given as the
    ''' leading key column.
    ''' </summary>
    Private Sub Query_OnWay()
        Dim theTable As DataTable = t_DS_Item_Income.dtGetProcessingDII_SupplierOnWay
        fgOnway.DataSource = Nothing
        fgOnway.DataSource = theTable

        fgOnway.MergedRanges.Clear()
        fgOnway.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

        MergeCol(fgOnway, 1, "公司")
        MergeCol(fgOnway, 1, "车间")

        MergeCol(fgOnway, 1, "DSIM_ID", "供应商")
        MergeCol(fgOnway, 1, "DSIM_ID", "供方联系人")
        MergeCol(fgOnway, 1, "DSIM_ID", "供方联系电话")
        MergeCol(fgOnway, 1, "DSIM_ID", "发货单号")
        MergeCol(fgOnway, 1, "DSIM_ID", "发货时间")
        MergeCol(fgOnway, 1, "DSIM_ID", "需用时")
        MergeCol(fgOnway, 1, "DSIM_ID", "已用时")
        MergeCol(fgOnway, 1, "DSIM_ID", "剩余时")
        MergeCol(fgOnway, 1, "DSIM_ID", "物流公司")
        MergeCol(fgOnway, 1, "DSIM_ID", "物流号")
        MergeCol(fgOnway, 1, "DSIM_ID", "物流联系人")
        MergeCol(fgOnway, 1, "DSIM_ID", "物流联系电话")
        MergeCol(fgOnway, 1, "DSIM_ID", "接收联系人")
        MergeCol(fgOnway, 1, "DSIM_ID", "接收联系人电话")

        ' The ID columns are only hidden, not removed, because GetCurrentOnWayDSIM and Print_DII
        ' read DSIM_ID and DII_ID from the current row.
        cfg_Hide_Columns(fgOnway, "DSIM_ID,Company_ID,Supplier_ID,DII_ID", False)

        cfg_Format_Columns(fgOnway, "发货时间", "yyyy/MM/dd HH:mm")
        ' The format shows thousands separators and up to four decimals; for example, 1234.5
        ' renders as 1,234.5 and 0 renders as 0.
        cfg_Format_Columns(fgOnway, "数量,散件", "###,###,###,###,###,##0.####")

        cfg_AutoSize_Columns(fgOnway, "Item_ID,数量,件数,散件,版本,规格", 0)
        cfg_AutoSize_Columns(fgOnway, "需用时,已用时,剩余时", 0)

        ' These contact and logistics columns get a fixed width of 54 instead of being autosized
        ' like the quantity and time columns.
        cfg_Set_Width(fgOnway, "供方联系人,供方联系电话,物流公司,物流号,物流联系人,物流联系电话,接收联系人,接收联系人电话", 54)

        fgOnway.Rows(0).Height = 40
    End Sub

    ''' <summary>
    ''' Returns -1 for any unusable selection: an unbound grid, a current row below fgII's fixed-row
    ''' count, column 0, or a table with no DSIM_ID column. Otherwise it returns the DSIM_ID of the
    ''' current row.
    ''' </summary>
    Private Function GetCurrentOnWayDSIM() As Long
        If fgOnway.DataSource Is Nothing Then
            Return -1
        End If

        If fgOnway.Row < fgII.Rows.Fixed Then
            Return -1
        End If

        If fgOnway.Col = 0 Then Return -1

        If Not fgOnway.Cols.Contains("DSIM_ID") Then Return -1

        Return CLng(fgOnway(fgOnway.Row, "DSIM_ID"))
    End Function


    Private Sub rbAcceptSupplierIncome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAcceptSupplierIncome.Click
        Dim aForm As New frmScanManifest
        aForm.StartPosition = FormStartPosition.CenterParent
        ' The in-transit list is reloaded only when the scan dialog confirms with OK.
        If aForm.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        Query_OnWay()
    End Sub

    Private Sub rbDeputySupplierQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeputySupplierQuery.Click
        Load_Deputy_Supplier()
    End Sub
    ''' <summary>
    ''' Lists visible suppliers (Hide=0) whose DeputyService flag is 1; Isnull turns a NULL flag
    ''' into 0, so suppliers that were never set are left out. The grid is read-only, and its
    ''' columns are sized to their content.
    ''' </summary>
    Private Sub Load_Deputy_Supplier()
        Dim sqlSupplier As String = "Select Supplier_ID, Name As 供应商, BriefName As 简称, Si_Type As 产品类型 " + _
        "From Supplier " + _
        "Where Hide=0 And Isnull(DeputyService,0)=1 "

        Dim theTable As DataTable = DC.GetTable(sqlSupplier, True)
        fgDeputySupplier.DataSource = theTable

        fgDeputySupplier.AllowEditing = False

        fgDeputySupplier.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' A cancelled or empty InputBox gives an empty string and exits. The name must equal
    ''' Supplier.Name. If several suppliers share it, only the first row returned has its
    ''' DeputyService flag set, and only the changed columns are saved.
    ''' </summary>
    Private Sub rbDeputySupplierNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeputySupplierNew.Click
        Dim strSupplier As String = InputBox("输入运行代理服务的供应商的名称：", "增加供应商代理")
        If strSupplier = "" Then Exit Sub

        Dim theTable As DataTable = DC.GetTable("Select * From Supplier Where Name ='" + DC.Y(strSupplier) + "' ", True)
        If theTable.Rows.Count = 0 Then
            MsgBox(strSupplier + "不在供应商名录中。")
            Exit Sub
        End If
        Dim theSupplier As New t_Supplier(theTable.Rows(0))
        theSupplier.f_DeputyService = True
        theSupplier.Update_DirtyCols()

        Load_Deputy_Supplier()
    End Sub

    ''' <summary>
    ''' Clears the DeputyService flag instead of deleting the supplier, so the supplier stays in the
    ''' master list and can be added again by name.
    ''' </summary>
    Private Sub rbDeputySupplierDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeputySupplierDelete.Click
        Dim R As C1.Win.C1FlexGrid.Row = Get_Current_Row(fgDeputySupplier)
        If R Is Nothing Then Exit Sub

        Dim Supplier_ID As Integer = CInt(R("Supplier_ID"))
        Dim theSupplier As New t_Supplier(Supplier_ID)
        theSupplier.f_DeputyService = False
        theSupplier.Update_DirtyCols()

        Load_Deputy_Supplier()
    End Sub

    ''' <summary>
    ''' Sets shared ClsSupplier state (the checked-in supplier and RunCase Invoice) before creating
    ''' frmSupply with no arguments. The Rework and Outer handlers instead pass the case and the
    ''' record to frmSupply's constructor.
    ''' </summary>
    Private Sub rbDeputySupplier_Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeputySupplier_Run.Click
        Const 供应商 = "供应商"
        Dim R As C1.Win.C1FlexGrid.Row = Get_Current_Row(fgDeputySupplier)
        If R Is Nothing Then Exit Sub
        Dim Supplier_ID As Integer = R("Supplier_ID")
        Dim sSupplier As String = R(供应商)

        ClsSupplier.InnerCheckIn(New t_Supplier(Supplier_ID))

        ClsSupplier.RunCase = t_DS_Item_Income_Case.enWSS_Case.Invoice

        Dim SS As New frmSupply
        SS.ShowDialog()
    End Sub

    Private Sub rbReworkItemAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReworkItemAdd.Click

        Dim SS As New frmReworkItem
        ' The rework item list reloads only when the add dialog returns OK.
        If SS.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        Load_Item_Rework()
    End Sub

    Private Sub rbReworkItemQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReworkItemQuery.Click
        Load_Item_Rework()
    End Sub

    ''' <summary>
    ''' Binds the rework item query as read-only with adding disabled, and hides RI_ID, which the
    ''' remove handler still reads from the selected row.
    ''' </summary>
    Private Sub Load_Item_Rework()
        Dim theTable As DataTable = t_Item_Rework.Query_Item_Rework
        fgItemRework.DataSource = theTable

        fgItemRework.AllowEditing = False
        fgItemRework.AllowAddNew = False

        cfg_Hide_Columns(fgItemRework, "RI_ID", False)
    End Sub

    ''' <summary>
    ''' Deletes the selected rework item at once, with no confirmation prompt, and then reloads the
    ''' list.
    ''' </summary>
    Private Sub rbReworkItemRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReworkItemRemove.Click
        Dim R As C1.Win.C1FlexGrid.Row = Get_Current_Row(fgItemRework)
        If R Is Nothing Then Exit Sub

        Dim RI_ID As Long = CLng(R("RI_ID"))
        Dim aRI As New t_Item_Rework(RI_ID)
        aRI.Delete()

        Load_Item_Rework()
    End Sub

    Private Sub rbQueryDSII_Rework_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryDSII_Rework.Click
        LoadProcessingDII_Rework(fgII_Rework)
    End Sub

    ''' <summary>
    ''' Opens frmSupply in the Rework case for the selected record; the grid is not reloaded
    ''' afterwards, whatever the dialog returns.
    ''' </summary>
    Private Sub rbReworkDoneWSS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReworkDoneWSS.Click
        Dim R As C1.Win.C1FlexGrid.Row = Get_Current_Row(fgII_Rework)
        If R Is Nothing Then Exit Sub

        Dim DII_ID As Long = CLng(R("DII_ID"))
        Dim aDII As New t_DS_Item_Income(DII_ID)

        Dim SS As New frmSupply(t_DS_Item_Income_Case.enWSS_Case.Rework, aDII)
        SS.ShowDialog()
    End Sub

    Private Sub rbQueryDSII_ToBeIQC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryDSII_ToBeIQC.Click
        LoadProcessingDII_IQC(fgII_IQC)

    End Sub

    Private Sub rbQueryDSII_NGReview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryDSII_NGReview.Click
        LoadProcessingDII_Review(fgII_Review)
    End Sub

    Private Sub rbPrintDII_Onway_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrintDII_Onway.Click
        Print_DII(fgOnway)
    End Sub

    ''' <summary>
    ''' Shared by four print buttons. It exits silently when no row is current, when the grid has no
    ''' DII_ID column, or when the current cell is not numeric. Otherwise it opens the print form
    ''' modelessly with Show, so several can stay open at once.
    ''' </summary>
    Private Sub Print_DII(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        If Get_Current_Row(fg) Is Nothing Then
            Exit Sub
        End If

        If Not fg.Cols.Contains("DII_ID") Then
            Exit Sub
        End If

        If Not IsNumeric(fg(fg.Row, "DII_ID")) Then
            Exit Sub
        End If

        Dim DII_ID As Long = CLng(fg(fg.Row, "DII_ID"))
        Dim theDII As New t_DS_Item_Income(DII_ID)
        Dim frm As New frmPrintDII(theDII)
        frm.Show()
    End Sub

    Private Sub rbQueryDSII_IQC_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryDSII_IQC_Done.Click
        LoadProcessingDII_IQC_Done(fgII_IQC)
    End Sub

    Private Sub rbII_IQC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbII_IQC.Click

    End Sub

    Private Sub rbQuerySupplierOnWayRecentAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQuerySupplierOnWayRecentAccept.Click
        LoadProcessingDII_SupplierOnWay_RecentAccept(fgOnway)
    End Sub

    Private Sub rbQueryDSII_NGReview_DoneRecent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryDSII_NGReview_DoneRecent.Click
        LoadProcessingDII_Review_Done(fgII_Review)
    End Sub

    Private Sub rbQueryDSII_ReworkDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryDSII_ReworkDone.Click
        LoadProcessingDII_Rework_Done(fgII_Rework)
    End Sub

    Private Sub rbItemIncomeNew_Outer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbItemIncomeNew_Outer.Click
        ' New outer-processing entries are created from MyRole, so the role last picked in the
        ' role selector is what frmItemIncoming receives.
        Dim frm As New frmItemIncoming(MyRole, t_DS_Item_Income_Case.enWSS_Case.Outer)
        If frm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        LoadProcessingDII_Outer(fgII_Outer)
    End Sub

    Private Sub rbOuterDIIQuery_Outering_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOuterDIIQuery_Outering.Click
        LoadProcessingDII_Outer(fgII_Outer)
    End Sub


    ''' <summary>
    ''' Opens frmSupply in the Outer case for the selected record, without reloading the grid
    ''' afterwards.
    ''' </summary>
    Private Sub rbOuter_DII_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOuter_DII.Click
        Dim R As C1.Win.C1FlexGrid.Row = Get_Current_Row(fgII_Outer)
        If R Is Nothing Then Exit Sub

        Dim DII_ID As Long = CLng(R("DII_ID"))
        Dim aDII As New t_DS_Item_Income(DII_ID)

        Dim SS As New frmSupply(t_DS_Item_Income_Case.enWSS_Case.Outer, aDII)
        SS.ShowDialog()
    End Sub

    ''' <summary>
    ''' Works like the rework edit: only the committing user may edit, the case must be Outer, and
    ''' the outer grid reloads only on OK.
    ''' </summary>
    Private Sub rbItemIncomeModify_Outer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbItemIncomeModify_Outer.Click
        Dim R As C1.Win.C1FlexGrid.Row = Get_Current_Row(fgII_Outer)
        If R Is Nothing Then Exit Sub

        Dim DII_ID As Long = CLng(R("DII_ID"))
        Dim aDII As New t_DS_Item_Income(DII_ID)
        If aDII.f_DII_Commited_By_Who <> ERP_SHB.theRole.HR_ID Then
            MsgBox("限于录入者本人的记录。")
            Exit Sub
        End If

        If aDII.f_WSS_Case <> t_DS_Item_Income_Case.enWSS_Case.Outer Then
            MsgBox("不在此处修改。")
            Exit Sub
        End If

        Dim frm As New frmItemIncoming(aDII, t_DS_Item_Income_Case.enWSS_Case.Outer)
        If frm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        LoadProcessingDII_Outer(fgII_Outer)
    End Sub

    Private Sub rbOuterDIIQuery_OuteringDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOuterDIIQuery_OuteringDone.Click
        LoadProcessingDII_Outer_Done(fgII_Outer)
    End Sub

    ''' <summary>
    ''' The checks run in order: the record exists, the caller committed it, outer processing is not
    ''' done, the case is Outer, and the user confirms. After that, Fill_Delete_Info marks the
    ''' record and Update_DirtyCols saves only the changed columns.
    ''' </summary>
    Private Sub rbItemIncomeDelete_Outer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbItemIncomeDelete_Outer.Click
        Dim R As C1.Win.C1FlexGrid.Row = Get_Current_Row(fgII_Outer)
        If R Is Nothing Then Exit Sub

        Dim DII_ID As Long = CLng(R("DII_ID"))
        Dim aDII As New t_DS_Item_Income
        If Not aDII.IDExistAndFill(DII_ID) Then
            Exit Sub
        End If
        If aDII.f_DII_Commited_By_Who <> ERP_SHB.theRole.HR_ID Then
            MsgBox("限于录入者删除本人的记录。")
            Exit Sub
        End If
        If aDII.f_Outer_Done Then
            MsgBox("已经完成外加工。")
            Exit Sub
        End If

        If aDII.f_WSS_Case <> t_DS_Item_Income_Case.enWSS_Case.Outer Then
            MsgBox("不在此处操作。")
            Exit Sub
        End If

        If MsgBox("确定要删除吗(DII_ID=" & aDII.IDValue & ")？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub


        aDII.Fill_Delete_Info()
        aDII.Update_DirtyCols()
        LoadProcessingDII_Outer(fgII_Outer)
    End Sub


    Private Sub rbPrintDII_Rework_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrintDII_Rework.Click
        Print_DII(fgII_Rework)
    End Sub

    Private Sub rbPrintDII_Outer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrintDII_Outer.Click
        Print_DII(fgII_Outer)
    End Sub

    Private Sub rbPrintDII_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrintDII.Click
        Print_DII(fgII)
    End Sub

    Private Sub rbQueryToWarehouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryToWarehouse.Click
        LoadProcessingDII_ToWarehouse(fgII_Warehosue)
    End Sub

    Private Sub rbPrintBoxTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrintBoxTag.Click
        ' Collects the DIII_ID values of the selected rows in fgBox_Warehouse. A Nothing or empty
        ' list means nothing to print; otherwise the box-tag form opens modelessly with the whole
        ' list.
        Dim DIII_IDList As List(Of Long) = cfg_Get_Selected_ID_List(fgBox_Warehouse, "DIII_ID")
        If IsNothing(DIII_IDList) Then Exit Sub
        If DIII_IDList.Count = 0 Then Exit Sub

        Dim frm As New frmPrintBox(DIII_IDList)
        frm.Show()
    End Sub


    Private Sub rbToWarehouse_Take_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbToWarehouse_Take.Click
        ' Opens frmToWarehouse with no existing send, ignores its result and reloads nothing.
        Dim frm As New frmToWarehouse()
        frm.ShowDialog()
        Return
    End Sub

    Private Sub rbToWarehouse_Take_Resume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbToWarehouse_Take_Resume.Click
        ' Nothing from Get_My_Last_Unfinished_Send means no unfinished send was found, and the
        ' click does nothing; otherwise that send is passed to frmToWarehouse.
        Dim aToWarehouse As t_DS_Item_Income_Send = t_DS_Item_Income_Send.Get_My_Last_Unfinished_Send
        If IsNothing(aToWarehouse) Then Exit Sub

        Dim frm As New frmToWarehouse(aToWarehouse)
        frm.ShowDialog()
    End Sub

    Private Sub rbReworkStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReworkStart.Click

    End Sub

End Class
