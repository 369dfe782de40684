' Manages the item-income ribbon of the logistics form. Ribbon tabs choose which of the first
' three cdtDII pages is visible, and the buttons and filter box load incoming-item records into
' fgII, open the scan, intake and label dialogs, and change record states. Each list load goes
' through LoadProcessingDII or LoadProcessingDII_State, which take their case filter from Get_WSS
' (the pressed source toggles) and finish with Format_fgII. Row actions read DII_ID from fgII and
' write through ERP.t_DS_Item_Income, then reload the list or patch single rows. Entering a cell
' in the on-way grid replaces the shared theM manifest object and refills the text boxes bound to
' it.
Imports C1.Win.C1FlexGrid
Imports C1_Common
Imports DataControl
Partial Public Class frmExe_Logistics
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Maps the selected ribbon tab to one visible page of cdtDII. The checks are separate Ifs
    ''' rather than ElseIf, so only the one tab that matches takes effect. rtDII and rtItemIncome
    ''' both lead to tpDII.
    ''' </summary>
    Private Sub cbbItemIncome_SelectedTabChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbbItemIncome.SelectedTabChanged
        If Equals(cbbItemIncome.SelectedTab, rtOnway) Then
            '发出
            TPC_Visible(True, False, False)
            ' TPC_Visible only sets visibility, so the page is also selected explicitly to bring
            ' it to the front.
            cdtDII.SelectedTab = tpOnway

        End If

        If Equals(cbbItemIncome.SelectedTab, rtProcess) Then
            '物流中心
            TPC_Visible(False, True, False)
            cdtDII.SelectedTab = tpProcess
        End If

        ' The flags (False, False, True) set the first three tab pages by position, so tpDII is
        ' assumed to be the third page.
        If Equals(cbbItemIncome.SelectedTab, rtDII) Then
            TPC_Visible(False, False, True)
            cdtDII.SelectedTab = tpDII

        End If
        If Equals(cbbItemIncome.SelectedTab, rtItemIncome) Then
            TPC_Visible(False, False, True)
            cdtDII.SelectedTab = tpDII

        End If

        ' Selecting this tab leaves page visibility and the selected page as they were.
        If Equals(cbbItemIncome.SelectedTab, rtOuterWork) Then
            '外部流程
        End If


    End Sub
    ''' <summary>
    ''' Sets TabVisible on the tab pages by position from the flags passed in. The loop stops at the
    ''' shorter of the two counts, so extra flags are ignored and pages beyond the flags keep their
    ''' state. For example, three flags with five pages change pages 0 to 2 only.
    ''' </summary>
    Public Sub TPC_Visible(ByVal ParamArray Visible() As Boolean)
        For I As Integer = 0 To System.Math.Min(cdtDII.TabPages.Count, Visible.Length) - 1
            cdtDII.TabPages(I).TabVisible = Visible(I)

        Next

    End Sub
    ''' <summary>
    ''' Opens a fresh scan dialog each time the previous one returns Retry, so the user can scan
    ''' manifests one after another. Today's list is reloaded after the loop whatever the final
    ''' result was.
    ''' </summary>
    Private Sub rbAcceptSupplierIncome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAcceptSupplierIncome.Click
        Dim Rt As DialogResult

        Rt = New frmScanManifest With {.StartPosition = FormStartPosition.CenterParent}.ShowDialog

        While Rt = System.Windows.Forms.DialogResult.Retry
            Rt = New frmScanManifest With {.StartPosition = FormStartPosition.CenterParent}.ShowDialog
        End While

        LoadProcessingDII(ERP.DateOption.当日)

    End Sub
    ''' <summary>
    ''' Acts only on a record that logistics has not yet accepted and that belongs to a manifest
    ''' (f_DSIM_ID &gt; 0). It opens the scan dialog for that manifest and reloads today's list only
    ''' when the dialog returns OK.
    ''' </summary>
    Private Sub rbAcceptDIIOnWay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAcceptDIIOnWay.Click
        Dim DII_ID As Long = CCommon.Get_Current_Row_ID(fgII, "DII_ID")
        Dim DII As New ERP.t_DS_Item_Income(DII_ID)

        If Not DII.f_DII_Logis_Accept AndAlso DII.f_DSIM_ID > 0 Then
            Dim Rt As DialogResult
            Rt = New frmScanManifest(DII.f_DSIM_ID) With {.StartPosition = FormStartPosition.CenterParent}.ShowDialog
            If Rt = Windows.Forms.DialogResult.OK Then
                LoadProcessingDII(ERP.DateOption.当日)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Opens the intake dialog in the logistics role. After OK it reloads today's list first and
    ''' then moves the cursor to the record the dialog produced. Locating must come after the
    ''' reload, because the new row is only in fgII once the data has been reloaded.
    ''' </summary>
    Private Sub rbAcceptSupplierIncomeAndLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAcceptSupplierIncomeAndLabel.Click
        Dim FrmII As New frmItemIncomingV2(ERP.t_DS_Item_Income.Logis_Role.物流)

        Dim Rt As DialogResult
        Rt = FrmII.ShowDialog
        If Rt = Windows.Forms.DialogResult.OK Then


            LoadProcessingDII(ERP.DateOption.当日)

            Dim DII As ERP.t_DS_Item_Income

            DII = FrmII.Get_DII
            If DII IsNot Nothing Then
                TryLocateDII(DII)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Moves the fgII cursor to the row whose DII_ID matches. One overload takes the record and the
    ''' other takes the ID.
    ''' </summary>
    Private Sub TryLocateDII(ByVal DII As ERP.t_DS_Item_Income)

        CCommon.cfg_Locate_Row(fgII, "DII_ID", DII.IDValue)

    End Sub

    Private Sub TryLocateDII(ByVal DII_ID As Long)

        CCommon.cfg_Locate_Row(fgII, "DII_ID", DII_ID)

    End Sub
    ''' <summary>
    ''' Reloads today's records, narrowed by the trimmed filter text. An empty filter passes "", the
    ''' same as the optional default.
    ''' </summary>
    Private Sub rbDII_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDII_Refresh.Click
        Dim QKeys As String
        QKeys = txtQueryFilter.Text.Trim
        LoadProcessingDII(ERP.DateOption.当日, QKeys)

    End Sub

    ''' <summary>
    ''' Builds the list of intake cases used to filter every list load. When no source toggle is
    ''' pressed, the result is the three supplier cases, so an empty selection behaves like
    ''' rbSupplier alone. Otherwise the cases of each pressed toggle are appended. For example,
    ''' rbInner plus rbManu gives three cases: 物品内部调拨_发起车间, 发出自制配件到加工暂存 and 装配线返回未用完数量.
    ''' </summary>
    Public Function Get_WSS() As List(Of ERP.t_DS_Item_Income_Case.enWSS_Case)
        Dim theWSS As New List(Of ERP.t_DS_Item_Income_Case.enWSS_Case)
        If Not rbSupplier.Pressed And Not rbInner.Pressed And Not rbManu.Pressed And Not rbOther.Pressed Then

            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.外部物品进货到库)
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.供应商直接送货到车间配件站)
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.外部返修物品出厂维修)
            Return theWSS

        End If

        If rbSupplier.Pressed Then
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.外部物品进货到库)
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.供应商直接送货到车间配件站)
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.外部返修物品出厂维修)

        End If

        If rbInner.Pressed Then
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.物品内部调拨_发起车间)
        End If

        If rbManu.Pressed Then
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.发出自制配件到加工暂存)
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.装配线返回未用完数量)

        End If

        If rbOther.Pressed Then
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.物流其他来料)
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.辅料返回数量)

            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.物品内部调拨到货)
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.员工工装物品)
            theWSS.Add(ERP.t_DS_Item_Income_Case.enWSS_Case.领料仓库发起)

        End If

        Return theWSS

    End Function
    ''' <summary>
    ''' Loads records for the date option and keys, filtered by the current Get_WSS cases and by
    ''' MyRole, then reapplies the column layout. Formatting must follow the binding because setting
    ''' DataSource rebuilds the columns.
    ''' </summary>
    Private Sub LoadProcessingDII(ByVal D As ERP.DateOption, Optional ByVal Keys As String = "")
        Dim theWSS As List(Of ERP.t_DS_Item_Income_Case.enWSS_Case) = Get_WSS()

        fgII.DataSource = ERP.t_DS_Item_Income.dtLoadProcessingDII_ArriveDate(theWSS, MyRole, D, Keys)

        Format_fgII()

    End Sub
    ''' <summary>
    ''' Loads only the single record with the given ID, as used after a barcode scan, and ignores
    ''' the toggles and date range.
    ''' </summary>
    Private Sub LoadProcessingDII(ByVal DII_ID As Long)
        fgII.DataSource = ERP.t_DS_Item_Income.dtGetProcessingDII(DII_ID)

        Format_fgII()


    End Sub
    ''' <summary>
    ''' Loads by status within the date option. Unlike the date-range load, no MyRole argument is
    ''' passed here.
    ''' </summary>
    Private Sub LoadProcessingDII_State(ByVal State As ERP.t_DS_Item_Income_Status.enDII_Status, ByVal D As ERP.DateOption, Optional ByVal Keys As String = "")

        Dim theWSS As List(Of ERP.t_DS_Item_Income_Case.enWSS_Case) = Get_WSS()

        fgII.DataSource = ERP.t_DS_Item_Income.dtLoadProcessingDII_State(theWSS, State, D, Keys)

        Format_fgII()

    End Sub
    ''' <summary>
    ''' Reapplies column sizing, number format and hidden columns after each rebind of fgII.
    ''' Quantities use a pattern that groups thousands and shows up to four decimals only when they
    ''' are present.
    ''' </summary>
    Private Sub Format_fgII()
        CCommon.cfg_AutoSize_Columns(fgII, "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账,过程状态,来源,发出日期,接收日期,条码检验", 0)

        CCommon.cfg_Format_Columns(fgII, "数量,包装数量", "###,###,###,###,###,##0.####")
        CCommon.cfg_AutoSize_Columns(fgII, "数量,包装数量,批次,录入", 0)
        CCommon.cfg_Hide_Columns(fgII, "包装数量,仓库位置", False)
        CCommon.cfg_AutoSize_Columns(fgII, "临时存放,备注", 0)

    End Sub


    Private Sub rbQueryWeek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryWeek.Click
        Dim Keys As String
        Keys = txtQueryFilter.Text.Trim

        LoadProcessingDII(ERP.DateOption.本周, Keys)
    End Sub

    Private Sub rbQueryMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryMonth.Click
        Dim Keys As String
        Keys = txtQueryFilter.Text.Trim

        LoadProcessingDII(ERP.DateOption.本月, Keys)
    End Sub

    ''' <summary>
    ''' With filter text, searches over the default period (按缺省期限). With an empty filter, it loads
    ''' the last three months (最近三月) with no keys instead.
    ''' </summary>
    Private Sub rbQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQuery.Click
        Dim Keys As String
        Keys = txtQueryFilter.Text.Trim
        If Keys <> "" Then
            LoadProcessingDII(ERP.DateOption.按缺省期限, Keys)
        Else
            LoadProcessingDII(ERP.DateOption.最近三月)
        End If
    End Sub

    Private Sub rbQueryMonthPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryMonthPre.Click
        Dim Keys As String
        Keys = txtQueryFilter.Text.Trim
        LoadProcessingDII(ERP.DateOption.上月, Keys)
    End Sub

    Private Sub rbQueryMonthRecentThree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryMonthRecentThree.Click
        Dim Keys As String
        Keys = txtQueryFilter.Text.Trim
        LoadProcessingDII(ERP.DateOption.最近三月, Keys)
    End Sub

    Private Sub rbDII_Query_OnWay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDII_Query_OnWay.Click

        Query_OnWay(fgOnWay)

    End Sub
    ''' <summary>
    ''' Shows the overdue table only when it has rows for the given number of days. In that case it
    ''' warns the user and disables the rtDII and rtItemIncome ribbon tabs. When there are no rows,
    ''' the grid and the tabs are left untouched.
    ''' </summary>
    Private Sub Query_OnWay_Expire(ByVal fgTarget As C1FlexGrid, ByVal Days As Integer)
        Dim DTExpire As DataTable = ERP.t_DS_Item_Income.dtGetProcessingDII_SupplierOnWay_Expire(Days)
        If DTExpire.Rows.Count <> 0 Then
            MsgBox("存在超过接收日期" & Days & "天的来料，请通知相关方面先行处理。")
            rtDII.Enabled = False
            rtItemIncome.Enabled = False
            ' The binding is cleared before the new table is attached so that the grid rebuilds
            ' its columns from the new table.
            fgTarget.DataSource = Nothing
            fgTarget.DataSource = DTExpire
            fgTarget.MergedRanges.Clear()
            ' Custom merging combined with clearing MergedRanges means only the ranges added by
            ' the MergeCol calls below are merged.
            fgTarget.AllowMerging = AllowMergingEnum.Custom

            CCommon.MergeCol(fgTarget, 1, "公司")
            CCommon.MergeCol(fgTarget, 1, "车间")
            ' The supplier, shipping and logistics columns are merged with DSIM_ID as the
            ' reference column, while 公司 and 车间 above are merged without one.
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "供应商")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "供方联系人")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "供方联系电话")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "发货单号")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "发货时间")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "需用时")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "已用时")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "剩余时")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "物流公司")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "物流号")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "物流联系人")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "物流联系电话")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "接收联系人")
            CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "接收联系人电话")


            CCommon.cfg_Hide_Columns(fgTarget, "DSIM_ID,Company_ID,Supplier_ID,DII_ID", False)

            CCommon.cfg_Format_Columns(fgTarget, "发货时间", "yyyy/MM/dd HH:mm")
            CCommon.cfg_Format_Columns(fgTarget, "数量,散件", "###,###,###,###,###,##0.####")
            CCommon.cfg_AutoSize_Columns(fgTarget, "Item_ID,数量,件数,散件,版本,规格", 0)
            CCommon.cfg_AutoSize_Columns(fgTarget, "需用时,已用时,剩余时", 0)

            CCommon.cfg_Set_Width(fgTarget, "公司,车间,供方联系人,供方联系电话,物流公司,物流号,物流联系人,物流联系电话,接收联系人,接收联系人电话", 54)
            CCommon.cfg_Hide_Columns(fgTarget, "发货单号,供方联系人,供方联系电话,物流公司,物流号,物流联系人,物流联系电话,接收联系人,接收联系人电话", False)

            ' Makes row 0 taller than the data rows.
            fgTarget.Rows(0).Height = 40

        End If

    End Sub
    ''' <summary>
    ''' Loads every supplier shipment still on the way into fgTarget and lays it out the same way as
    ''' Query_OnWay_Expire, but without any warning and without disabling any tab. Contact and
    ''' logistics columns are given a fixed width of 54, and several of them are then passed to
    ''' cfg_Hide_Columns.
    ''' </summary>
    Private Sub Query_OnWay(ByVal fgTarget As C1FlexGrid)
        Dim DTOnway As DataTable = ERP.t_DS_Item_Income.dtGetProcessingDII_SupplierOnWay()

        fgTarget.DataSource = Nothing

        fgTarget.DataSource = DTOnway

        fgTarget.MergedRanges.Clear()
        fgTarget.AllowMerging = AllowMergingEnum.Custom

        CCommon.MergeCol(fgTarget, 1, "公司")
        CCommon.MergeCol(fgTarget, 1, "车间")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "供应商")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "供方联系人")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "供方联系电话")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "发货单号")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "发货时间")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "需用时")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "已用时")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "剩余时")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "物流公司")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "物流号")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "物流联系人")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "物流联系电话")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "接收联系人")
        CCommon.MergeCol(fgTarget, 1, "DSIM_ID", "接收联系人电话")


        CCommon.cfg_Hide_Columns(fgTarget, "DSIM_ID,Company_ID,Supplier_ID,DII_ID", False)

        CCommon.cfg_Format_Columns(fgTarget, "发货时间", "yyyy/MM/dd HH:mm")
        CCommon.cfg_Format_Columns(fgTarget, "数量,散件", "###,###,###,###,###,##0.####")
        CCommon.cfg_AutoSize_Columns(fgTarget, "Item_ID,数量,件数,散件,版本,规格", 0)
        CCommon.cfg_AutoSize_Columns(fgTarget, "需用时,已用时,剩余时", 0)

        CCommon.cfg_Set_Width(fgTarget, "公司,车间,供方联系人,供方联系电话,物流公司,物流号,物流联系人,物流联系电话,接收联系人,接收联系人电话", 54)
        CCommon.cfg_Hide_Columns(fgTarget, "发货单号,供方联系人,供方联系电话,物流公司,物流号,物流联系人,物流联系电话,接收联系人,接收联系人电话", False)

        fgTarget.Rows(0).Height = 40

    End Sub
    ''' <summary>
    ''' Prints labels only for a record that exists and has f_SML_ID &gt; 0. The dialog is modal, so
    ''' the current row is refreshed only after it closes, to pick up any changes the printing made.
    ''' </summary>
    Private Sub rbDII_Label_It_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDII_Label_It.Click
        Dim DII_ID As Long = CCommon.Get_Current_Row_ID(fgII, "DII_ID")

        Dim DII As New ERP.t_DS_Item_Income
        If DII.IDExistAndFill(DII_ID) Then
            If DII.f_SML_ID > 0 Then
                Dim FrmLabel As New Web_Supplier_Service.frmPrintLabelForSupplier(DII)
                FrmLabel.ShowDialog()
                Refresh_Current_Row_II()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Refreshes only the current fgII row instead of reloading the whole grid, so the cursor
    ''' position and the other rows stay as they are. It returns early when no row ID is present or
    ''' when the record is no longer returned by the query.
    ''' </summary>
    Public Sub Refresh_Current_Row_II()
        Dim DII_ID As Long = CCommon.Get_Current_Row_ID(fgII, "DII_ID")
        If DII_ID <= 0 Then Return


        ' The grid row's bound DataRow is taken here and later passed to DC.CopyRowMost together
        ' with the freshly queried row.
        Dim fgRow As DataRow = fgII.Rows(fgII.Row).DataSource.Row
        Dim DTII As DataTable = ERP.t_DS_Item_Income.dtGetProcessingDII(DII_ID)
        If DTII.Rows.Count = 0 Then Return

        DC.CopyRowMost(DTII.Rows(0), fgRow)

    End Sub
    ''' <summary>
    ''' Same as Refresh_Current_Row_II, but it finds the row by DII_ID. It does nothing when that ID
    ''' is not in the grid, for example after the list has been filtered again.
    ''' </summary>
    Public Sub Refresh_Row_II(ByVal DII_ID As Long)
        Dim fgRow As Row = CCommon.cfg_Get_Row(fgII, "DII_ID", DII_ID)
        If fgRow Is Nothing Then Return

        Dim DRRow As DataRow = fgRow.DataSource.Row
        Dim DTII As DataTable = ERP.t_DS_Item_Income.dtGetProcessingDII(DII_ID)
        If DTII.Rows.Count = 0 Then Return

        DC.CopyRowMost(DTII.Rows(0), DRRow)


    End Sub
    ''' <summary>
    ''' Reprinting opens the dialog modelessly with Show, so this handler returns immediately and
    ''' does not refresh the row.
    ''' </summary>
    Private Sub rbReprintLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReprintLabel.Click
        Dim DII_ID As Long = CCommon.Get_Current_Row_ID(fgII, "DII_ID")

        Dim DII As New ERP.t_DS_Item_Income
        If DII.IDExistAndFill(DII_ID) Then

            Dim FrmLabel As New Web_Supplier_Service.frmPrintLabelForSupplier_RePrint(DII)
            FrmLabel.Show()

        End If


    End Sub
    ''' <summary>
    ''' Commits all selected records to 待检验 in one call, then patches each affected row in place
    ''' instead of reloading the list.
    ''' </summary>
    Private Sub rbToBeCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbToBeCheck.Click
        Dim ListDII As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(fgII, "DII_ID")
        ERP.t_DS_Item_Income.op_Commit_To_Change_Next_ToDo(ListDII, ERP.t_DS_Item_Income_Status.enDII_Status.待检验)

        For I As Integer = 0 To ListDII.Count - 1
            Dim D As Long = ListDII(I)
            Refresh_Row_II(D)
        Next

    End Sub
    ''' <summary>
    ''' After committing the selected records to 外车间领料开始, the grid switches to the list of records
    ''' in that state, so the rows just changed appear there.
    ''' </summary>
    Private Sub rbDII_Out_Register_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDII_Out_Register.Click
        ERP.t_DS_Item_Income.op_Commit_To_Change_Next_ToDo(CCommon.cfg_Get_Selected_ID_List(fgII, "DII_ID"), ERP.t_DS_Item_Income_Status.enDII_Status.外车间领料开始)

        LoadProcessingDII_State(ERP.t_DS_Item_Income_Status.enDII_Status.外车间领料开始, ERP.DateOption.按缺省期限, "")

    End Sub

    Private Sub rbQueryDII_ToBe_Out_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryDII_ToBe_Out.Click
        LoadProcessingDII_State(ERP.t_DS_Item_Income_Status.enDII_Status.待发运完毕, ERP.DateOption.按缺省期限, "")

    End Sub

    Private Sub rbQueryDII_OutIng_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryDII_OutIng.Click
        LoadProcessingDII_State(ERP.t_DS_Item_Income_Status.enDII_Status.外车间领料开始, ERP.DateOption.按缺省期限, "")

    End Sub

    ''' <summary>
    ''' Sets f_Outer_Done and stamps it with database time on each selected record, saving it with
    ''' Update_DirtyCols. Only then are the records committed to 外车间领料完毕, and the grid is reloaded
    ''' to show that state.
    ''' </summary>
    Private Sub rbDII_Out_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDII_Out_Done.Click
        Dim SelectDIIs As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(fgII, "DII_ID")
        Dim DIIs As List(Of ERP.t_DS_Item_Income) = New ERP.t_DS_Item_Income().ListMe(SelectDIIs)

        For I As Integer = 0 To DIIs.Count - 1
            DIIs(I).f_Outer_Done = True
            DIIs(I).f_Outer_Done_Time = DC.Get_Db_Now_ByLocal()
            DIIs(I).Update_DirtyCols()

        Next


        ERP.t_DS_Item_Income.op_Commit_To_Change_Next_ToDo(SelectDIIs, ERP.t_DS_Item_Income_Status.enDII_Status.外车间领料完毕)
        LoadProcessingDII_State(ERP.t_DS_Item_Income_Status.enDII_Status.外车间领料完毕, ERP.DateOption.按缺省期限, "")

    End Sub

    Private Sub rbQueryDII_OutDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryDII_OutDone.Click
        LoadProcessingDII_State(ERP.t_DS_Item_Income_Status.enDII_Status.外车间领料完毕, ERP.DateOption.按缺省期限, "")

    End Sub

    ''' <summary>
    ''' Deletion requires, in this order, that the record was not committed by the supplier, that it
    ''' was committed by the current user's HR_ID, and that its inspection report is not committed.
    ''' Only records of the 外部返修物品出厂维修 case are deleted. Other cases pass the checks and nothing
    ''' happens.
    ''' </summary>
    Private Sub rbDeleteDII_ByLogis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeleteDII_ByLogis.Click
        Dim DII_ID As Long = CCommon.Get_Current_Row_ID(fgII, "DII_ID")

        If DII_ID > 0 Then

            Dim DII As New ERP.t_DS_Item_Income

            If DII.IDExistAndFill(DII_ID) Then
                If DII.f_DII_Commited_BySupplier Then
                    MsgBox("不可删除供应商提交的来料记录。")
                    Exit Sub
                End If


                If DII.f_DII_Commited_By_Who <> ERP.ERP_RALDATEC.theRole.HR_ID Then
                    MsgBox("只可删除本人提交的来料记录。")
                    Exit Sub
                End If

                If DII.f_Income_Check_Report_Commited Then
                    MsgBox("已经完成来料检验，不可删除。")
                    Exit Sub
                End If

                If DII.WSS_Case = ERP.t_DS_Item_Income_Case.enWSS_Case.外部返修物品出厂维修 Then
                    DII.op_DSII_Insert_Logis_Initiate_Delete()
                    ' The current row is removed from the grid directly, without reloading, to
                    ' stay consistent with the deletion.
                    fgII.Rows.Remove(fgII.Row)
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the user mark a record as accepted by logistics, but only when more than 7 days have
    ''' passed since f_DII_Date. For example, a record dated 8 days before the database time passes
    ''' the check, while one dated 7 days before is refused.
    ''' </summary>
    Private Sub rbSetItAccepted_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSetItAccepted.Click
        Dim DII_ID As Long = CCommon.Get_Current_Row_ID(fgII, "DII_ID")

        If DII_ID > 0 Then
            Dim DII As New ERP.t_DS_Item_Income

            If DII.IDExistAndFill(DII_ID) Then


                If Not DII.f_DII_Logis_Accept Then
                    If DateDiff(DateInterval.Day, DII.f_DII_Date, DC.Get_Db_Now_ByLocal) <= 7 Then
                        MsgBox("发出超过7天以上者才可手工算为已接收。", MsgBoxStyle.OkOnly, "物流系统")
                        Exit Sub
                    End If

                    If Not DII.f_DII_Logis_Accept Then
                        DII.f_DII_Logis_Accept = True
                        DII.f_DII_Logis_Accept_By_Who = ERP.ERP_RALDATEC.theRole.HR_ID
                        DII.f_DII_Logis_Accept_By_Who_Name = ERP.ERP_RALDATEC.theRole.HR_Name
                        ' The acceptance date uses the database's today value and the time uses
                        ' database time, not the client clock.
                        DII.f_DII_Logis_Accept_Date = DC.Get_Db_Today
                        DII.f_DII_Logis_Accept_Time = DC.Get_Db_Now_ByLocal
                        DII.Update_DirtyCols()
                    End If
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Marks each selected record as sent to the warehouse, stamped with the user and database
    ''' time. The loop stops without a message at the first ID that cannot be loaded or that is
    ''' already sent, so the selected records after it are not processed. It leaves the whole
    ''' handler at the first record that is 7 or fewer days old, and records processed before that
    ''' one stay saved.
    ''' </summary>
    Private Sub rbSettleInWarehouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSettleInWarehouse.Click
        Dim DII_ID As Long = CCommon.Get_Current_Row_ID(fgII, "DII_ID")

        If DII_ID > 0 Then
            Dim DIIs As List(Of Long) = CCommon.cfg_Get_Selected_ID_List(fgII, "DII_ID")

            For I As Integer = 0 To DIIs.Count - 1
                DII_ID = DIIs(I)

                Dim DII As New ERP.t_DS_Item_Income

                If Not DII.IDExistAndFill(DII_ID) Then Exit For

                If DII.f_Logis_Warehouse_All_Sent Then
                    Exit For
                End If

                If DateDiff(DateInterval.Day, DII.f_DII_Date, DC.Get_Db_Now_ByLocal) <= 7 Then
                    MsgBox("发出超过7天以上者才可手工算为已入库。", MsgBoxStyle.OkOnly, "物流系统")
                    Exit Sub
                End If

                If Not DII.f_Logis_Warehouse_All_Sent Then
                    DII.f_Logis_Warehouse_All_Sent = True
                    DII.f_Logis_Warehouse_Accept_Commited = True
                    DII.f_Logis_Warehouse_Accept_Commited_By_Who = ERP.ERP_RALDATEC.theRole.HR_ID
                    DII.f_Logis_Warehouse_Accept_Commited_By_Who_Name = ERP.ERP_RALDATEC.theRole.HR_Name
                    DII.f_Logis_Warehouse_Accept_Commited_Time = DC.Get_Db_Now_ByLocal
                    DII.Update_DirtyCols()
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' On Enter, the text is first tried as a barcode. A match loads just that record and clears
    ''' the box. Otherwise rbQuery_Click runs, so the same text is used as the search keys.
    ''' </summary>
    Private Sub txtQueryFilter_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtQueryFilter.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then

            Dim DII_ID As Long
            DII_ID = ERP.t_DS_Item_Income.Get_DII_From_Barcode(txtQueryFilter.Text)

            If DII_ID > 0 Then
                LoadProcessingDII(DII_ID)
                txtQueryFilter.Text = ""
            Else
                rbQuery_Click(Nothing, Nothing)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Pairs each manifest field of the current theM with its display control. It must run on every
    ''' new theM before Fill_Control_By_Object, because the pairs belong to that object.
    ''' </summary>
    Private Sub Bind_Control_DSIM()

        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.收货地址, txtDesAddress)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.Manifest编号, txtDSIM_No)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.物流公司, txtLogisCompany)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.物流人员, txtLogisContact)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.物流单号, txtLogisNo)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.物流小时数, txtLogisHours)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.Manifest备注, txtRemark)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.物流发出时间, dtpLogisSendTime)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.物流电话, txtLogisTel)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.神奇豹联系人, txtRALDATECContact)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.神奇豹联系电话, txtRALDATECContactTel)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.运送起始地址, txtSourceAddress)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.供应商联系人, txtSupplierContact)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.供应商华宝联系电话, txtSupplierContactTel)
        theM.Add_ControlPair(ERP.t_DS_Item_Income_Manifest.en_DS_Item_Income_Manifest.供应商, txtSupplierName)

    End Sub

    ''' <summary>
    ''' When the row has no manifest ID, it blanks the bound controls through the existing theM and
    ''' clears the package grid. Otherwise it replaces theM with the row's manifest, binds the
    ''' controls to the new object, shows the record's destination in txtCompany, fills the controls
    ''' and loads the record's details.
    ''' </summary>
    Private Sub fgOnWay_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgOnWay.EnterCell
        Dim DSIM_ID As Long = CCommon.Get_Current_Row_ID(fgOnWay, "DSIM_ID")
        Dim DII_ID As Long = CCommon.Get_Current_Row_ID(fgOnWay, "DII_ID")

        If DSIM_ID <= 0 Then
            theM.Fill_Control_By_EmptyObject()
            fgPackage.DataSource = Nothing
            Return
        End If

        theM = New ERP.t_DS_Item_Income_Manifest(DSIM_ID)

        Bind_Control_DSIM()

        Dim DII As New ERP.t_DS_Item_Income(DII_ID)

        txtCompany.Text = DII.Destination()

        theM.Fill_Control_By_Object()
        Load_DII(DII)

    End Sub

End Class
