' Drives the logistics form's in-transit and incoming-goods tabs. It loads the packaging breakdown
' of a delivery into fgPackage, opens reprint and manifest-scan forms for the delivery chosen in
' fgOnWay, and refreshes four process-stage grids for either supplier deliveries or self-made
' parts. The supplier and self-made query sets write into the same four grids, so whichever ribbon
' button ran last decides what they show. Other handlers change delivery records directly: one
' marks older deliveries as received into the warehouse, and one renames the supplier on a
' delivery and on the lot records reached through its items.
Imports System
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports Web_Supplier_Service
Partial Public Class frmExe_Logistics
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "DII OnWay"

    ''' <summary>
    ''' Builds one grid of a delivery's packaging, one row per bottom-level lot. It joins the
    ''' delivery's items to lots through four packaging paths and stacks them with UNION ALL.
    ''' </summary>
    Private Sub Load_DII(ByVal DII As ERP.t_DS_Item_Income)
        Dim sSQL As String = ""
        ' Path one: the item points to a top box whose lots sit directly under it (the lot's
        ' smm_ID is null). The middle-box columns are NULL so that every branch returns the same
        ' twelve columns in the same order, which UNION ALL requires.
        sSQL = "Select i.DIII_ID, i.Box_Name As 发货包装, i.No, i.Box_Qty As 数量, null As SMM_ID, null As 中层包装, null As 中层No, null As 中层包装数量, " & _
                "l.Box_name As 底层包装, l.ManuLot As 生产批次, l.No As 底层No, l.iQty as 底层包装数量 " & _
                "From DS_Item_Income_Item As i  " & _
                "Inner Join Supplier_Manu_Top_Box As T On i.SMT_ID=T.SMT_ID  " & _
                "Inner Join Supplier_Manu_Lot_Item as l on l.SMT_ID=t.SMT_ID And l.smm_ID is null  " & _
                "Where i.DII_ID=" & DII.f_DII_ID

        Dim sSQL1 As String = ""
        ' Path two: the item points to a top box that holds middle boxes, each with its own lots,
        ' so one item yields a row for every lot in every middle box.
        sSQL1 = "Select i.DIII_ID, i.Box_Name As 发货包装, i.No, i.Box_Qty As 数量," & _
                "m.SMM_ID, m.Box_Name As 中层包装, m.No As 中层No, m.iQty As 中层包装数量, " & _
                "l.Box_name As 底层包装, l.ManuLot As 生产批次, " & _
                " L.No As 底层No, l.iQty as 底层包装数量 " & _
                "From DS_Item_Income_Item As i  " & _
                "Inner Join Supplier_Manu_Top_Box As T On i.SMT_ID=T.SMT_ID  " & _
                "Inner join Supplier_Manu_Middle_Box As m On m.smt_ID=t.SMT_ID  " & _
                "Inner Join Supplier_Manu_Lot_Item as l on l.smm_ID=m.smm_ID  " & _
                "Where i.DII_ID=" & DII.f_DII_ID

        Dim sSQL2 As String = ""
        ' Path three: the item points straight to a middle box, and its lots are joined through
        ' that box.
        sSQL2 = "Select i.DIII_ID, i.Box_Name As 发货包装, i.No, i.Box_Qty As 数量," & _
                "M.SMM_ID As SMM_ID, M.Box_name As 中层包装, M.No As 中层No, M.iQty As 中层包装数量, " & _
                "l.Box_name As 底层包装, l.ManuLot As 生产批次, " & _
                " l.No As 底层No, l.iQty as 底层包装数量 " & _
                "From DS_Item_Income_Item As i  " & _
                "Inner Join Supplier_Manu_Middle_Box As m On i.SMM_ID=M.SMM_ID  " & _
                "Inner Join Supplier_Manu_Lot_Item As L On M.SMM_ID=L.SMM_ID  " & _
                "Where i.DII_ID=" & DII.f_DII_ID


        Dim sSQL3 As String = ""
        ' Path four: the item points straight to a single lot item, so the middle-box columns are
        ' NULL again.
        sSQL3 = "Select i.DIII_ID, i.Box_Name As 发货包装, i.No, i.Box_Qty As 数量," & _
                "null As smM_ID, null As 中层包装, null As 中层No, null As 中层包装数量, " & _
                "l.Box_name As 底层包装, " & _
                " l.ManuLot As 生产批次, l.No As 底层No, l.iQty as 底层包装数量 " & _
                "From DS_Item_Income_Item As i  " & _
                "Inner Join Supplier_Manu_Lot_Item As L On i.SMLI_ID=L.SMLi_ID  " & _
                "Where i.DII_ID=" & DII.f_DII_ID

        Dim dt As DataTable
        ' The result's column names come from the first branch's aliases, and the merge, hide and
        ' format calls below look the columns up by those names.
        dt = DataControl.DC.GetTable(sSQL & " Union All " & sSQL1 & " Union All " & sSQL2 & " Union All " & sSQL3, True)
        ' With no rows the grid is unbound, and none of the merge or format steps run.
        If dt.Rows.Count = 0 Then
            fgPackage.DataSource = Nothing
            Return
        End If
        fgPackage.DataSource = dt
        ' bAllLot stays True only when no row has a positive middle-box quantity. For example,
        ' rows whose 中层包装数量 values are NULL and NULL give True, and the middle columns are hidden
        ' below; a single row with 10 gives False, and they stay visible.
        Dim bAllLot As Boolean = True
        For i As Integer = 0 To dt.Rows.Count - 1
            If DataControl.DC.Isnull(dt.Rows(i).Item("中层包装数量"), 0) > 0 Then
                bAllLot = False
                Exit For
            End If
        Next
        ' Old merged ranges are cleared before custom merging, so ranges from a previously shown
        ' delivery do not carry over.
        fgPackage.MergedRanges.Clear()
        fgPackage.AllowMerging = AllowMergingEnum.Custom
        C1_Common.CCommon.cfg_Hide_Columns(fgPackage, "DIII_ID,SMM_ID", False)
        ' The shipping-package columns are grouped by DIII_ID so one shipped box spans all its lot
        ' rows, and the middle-box columns below are grouped the same way by SMM_ID.
        C1_Common.CCommon.MergeCol(fgPackage, 1, "DIII_ID", "发货包装")
        C1_Common.CCommon.MergeCol(fgPackage, 1, "DIII_ID", "No")
        C1_Common.CCommon.MergeCol(fgPackage, 1, "DIII_ID", "数量")

        C1_Common.CCommon.MergeCol(fgPackage, 1, "SMM_ID", "中层包装")
        C1_Common.CCommon.MergeCol(fgPackage, 1, "SMM_ID", "中层No")
        C1_Common.CCommon.MergeCol(fgPackage, 1, "SMM_ID", "中层包装数量")


        ' This format string gives thousands separators and up to four decimals, so 12345.5 shows
        ' as 12,345.5.
        C1_Common.CCommon.cfg_Format_Columns(fgPackage, "数量,中层包装数量,底层包装数量", "###,###,###,###,###,##0.####")
        If bAllLot Then
            C1_Common.CCommon.cfg_Hide_Columns(fgPackage, "中层包装,中层No,中层包装数量", False)
        End If

        C1_Common.CCommon.cfg_AutoSize_Columns(fgPackage, "No,数量,生产批次,中层No,底层No,发货包装,中层包装,底层包装", 0)


    End Sub

    ''' <summary>
    ''' Reprints labels for the delivery selected in fgOnWay. The reprint form opens modeless, and
    ''' only when the ID loads a record.
    ''' </summary>
    Private Sub rbReprintLabel1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbReprintLabelDIIOnWay.Click
        Dim DII_ID As Long = C1_Common.CCommon.Get_Current_Row_ID(fgOnWay, "DII_ID")
        Dim DII As New ERP.t_DS_Item_Income
        If DII.IDExistAndFill(DII_ID) Then
            Dim f As New frmPrintLabelForSupplier_RePrint(DII)
            f.Show()
        End If

    End Sub

    ''' <summary>
    ''' Acceptance goes through scanning the delivery's manifest. It is offered only while logistics
    ''' has not yet accepted the delivery and the delivery has a manifest ID, and the on-way list is
    ''' requeried only when the scan dialog returns OK.
    ''' </summary>
    Private Sub rbAcceptDIIOnWay1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbAcceptDIIOnWay1.Click
        Dim DII_ID As Long = C1_Common.CCommon.Get_Current_Row_ID(fgOnWay, "DII_ID")
        If DII_ID > 0 Then
            Dim DII As New ERP.t_DS_Item_Income(DII_ID)
            If Not DII.f_DII_Logis_Accept AndAlso DII.f_DSIM_ID > 0 Then
                Dim f As New frmScanManifest(DII.f_DSIM_ID)
                f.StartPosition = FormStartPosition.CenterParent
                If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Query_OnWay(fgOnWay)
                End If
            End If
        End If

    End Sub


#End Region

#Region "供应商"
    Private Sub rbQueryProcess_Supplier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbQueryProcess_Supplier.Click
        Query_Process_Supplier()
    End Sub

    ''' <summary>
    ''' Shared layout for the four stage grids. It auto-sizes the listed columns, formats the
    ''' quantities like fgPackage, and hides 包装数量 and 仓库位置.
    ''' </summary>
    Private Sub Format_fg(ByVal fg As C1FlexGrid)
        C1_Common.CCommon.cfg_AutoSize_Columns(fg, "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账,过程状态,来源,发出日期,接收日期,条码检验", 0)
        C1_Common.CCommon.cfg_Format_Columns(fg, "数量,包装数量", "###,###,###,###,###,##0.####")
        C1_Common.CCommon.cfg_AutoSize_Columns(fg, "数量,包装数量,批次,录入", 0)
        C1_Common.CCommon.cfg_Hide_Columns(fg, "包装数量,仓库位置", False)
        C1_Common.CCommon.cfg_AutoSize_Columns(fg, "临时存放,备注", 0)
    End Sub


    ''' <summary>
    ''' Refreshes, in order, the four stage grids for supplier deliveries: before IQC, IQC, review,
    ''' and sending to the warehouse.
    ''' </summary>
    Public Sub Query_Process_Supplier()
        Query_Process_Supplier_BeforeIQC()
        Query_Process_Supplier_IQC()
        Query_Process_Supplier_Audit()
        Query_Process_Supplier_Sent()
    End Sub

    Public Sub Query_Process_Supplier_BeforeIQC()
        fgDII_Step1.DataSource = ERP.t_DS_Item_Income.dtGetProcessingDII_BeforeIQC_Supplier(0, "")
        Format_fg(fgDII_Step1)
    End Sub

    Public Sub Query_Process_Supplier_IQC()
        fgDII_ToBeIQC.DataSource = ERP.t_DS_Item_Income.dtGetProcessingDII_IQC_Supplier(0, "")
        Format_fg(fgDII_ToBeIQC)
    End Sub

    Public Sub Query_Process_Supplier_Audit()
        fgDII_ToBeAudit.DataSource = ERP.t_DS_Item_Income.dtGetProcessingDII_Review_Supplier("")
        Format_fg(fgDII_ToBeAudit)
    End Sub

    Public Sub Query_Process_Supplier_Sent()
        fgDII_ToBeSent.DataSource = ERP.t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_Supplier()
        Format_fg(fgDII_ToBeSent)
    End Sub
#End Region

#Region "自制件"

    Private Sub rbQueryProcess_Inner_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbQueryProcess_Inner.Click
        Query_Process_Inner()

    End Sub

    ''' <summary>
    ''' Self-made parts fill the same four grids, but no query is run for the first stage, so that
    ''' grid is left unbound.
    ''' </summary>
    Public Sub Query_Process_Inner()
        Query_Process_Inner_BeforeIQC()
        Query_Process_Inner_IQC()
        Query_Process_Inner_Audit()
        Query_Process_Inner_Sent()
    End Sub
    Public Sub Query_Process_Inner_BeforeIQC()
        fgDII_Step1.DataSource = Nothing
    End Sub

    Public Sub Query_Process_Inner_IQC()
        fgDII_ToBeIQC.DataSource = ERP.t_DS_Item_Income.dtGetProcessingDII_IQC_Inner(0, "")
        Format_fg(fgDII_ToBeIQC)
    End Sub

    Public Sub Query_Process_Inner_Audit()
        fgDII_ToBeAudit.DataSource = ERP.t_DS_Item_Income.dtGetProcessingDII_Review_Inner("")
        Format_fg(fgDII_ToBeAudit)
    End Sub

    Public Sub Query_Process_Inner_Sent()
        fgDII_ToBeSent.DataSource = ERP.t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_Inner()
        Format_fg(fgDII_ToBeSent)
    End Sub



#End Region


    ''' <summary>
    ''' Marks every selected fgOnWay delivery as fully received into the warehouse, recording the
    ''' current user and the database time as the commit. It runs only for the user whose HR_Name
    ''' equals the fixed name checked on the next line.
    ''' </summary>
    Private Sub rbSettleInWarehouse_DII_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbSettleInWarehouse_DII.Click
        If Not ERP.ERP_RALDATEC.theRole.HR_Name = "王明" Then Exit Sub
        ' The current-row check only gates the action; the deliveries actually processed are the
        ' DII_IDs of all selected rows.
        Dim DII_ID As Long = C1_Common.CCommon.Get_Current_Row_ID(fgOnWay, "DII_ID")
        If DII_ID > 0 Then
            Dim L As List(Of Long) = C1_Common.CCommon.cfg_Get_Selected_ID_List(fgOnWay, "DII_ID")
            For i As Integer = 0 To L.Count - 1
                DII_ID = L(i)
                Dim DII As New ERP.t_DS_Item_Income
                ' A missing or already-sent delivery is skipped, and the selected rows after it
                ' are still processed.
                If Not DII.IDExistAndFill(DII_ID) Then Continue For
                If DII.f_Logis_Warehouse_All_Sent Then Continue For
                ' A delivery sent 7 or fewer days ago stops the whole run, not just that row. With
                ' a send date 5 days back, DateDiff gives 5, the message is shown, and later
                ' selected rows stay unchanged.
                If DateDiff(DateInterval.Day, DII.f_DII_Date, DataControl.DC.Get_Db_Now_ByLocal) <= 7 Then
                    MsgBox("发出超过7天以上者才可手工算为已入库。", MsgBoxStyle.OkOnly, "物流系统")
                    Exit Sub
                End If
                If Not DII.f_Logis_Warehouse_All_Sent Then
                    DII.f_Logis_Warehouse_All_Sent = True
                    DII.f_Logis_Warehouse_Accept_Commited = True
                    DII.f_Logis_Warehouse_Accept_Commited_By_Who = ERP.ERP_RALDATEC.theRole.HR_ID
                    DII.f_Logis_Warehouse_Accept_Commited_By_Who_Name = ERP.ERP_RALDATEC.theRole.HR_Name
                    DII.f_Logis_Warehouse_Accept_Commited_Time = DataControl.DC.Get_Db_Now_ByLocal
                    ' Each delivery is saved as soon as it is changed, so a stop partway leaves
                    ' the earlier deliveries committed.
                    DII.Update_DirtyCols()
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Opens frmDII_POI modally for the delivery selected in fgII. Without a positive ID nothing
    ''' happens.
    ''' </summary>
    Private Sub rbClearPOI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbClearPOI.Click
        Dim DII_ID As Long = C1_Common.CCommon.Get_Current_Row_ID(fgII, "DII_ID")
        If DII_ID > 0 Then
            Dim f As New frmDII_POI(DII_ID)
            f.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Renames the supplier on the delivery selected in fgII and on the supplier lots its items
    ''' reach. It acts only when the delivery's Item_ID equals the fixed value checked below, and an
    ''' empty or cancelled input leaves everything unchanged.
    ''' </summary>
    Private Sub rbReNameSupplier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbReNameSupplier.Click
        Dim DII_ID As Long = C1_Common.CCommon.Get_Current_Row_ID(fgII, "DII_ID")
        Dim DII As New ERP.t_DS_Item_Income
        If DII.IDExistAndFill(DII_ID) Then
            If DII.f_Item_ID <> 29488 Then Exit Sub
            Dim sNew As String = InputBox("请输入供应商名称:", "更名", "示例商行")
            If sNew <> "" Then
                DII.f_Supplier_Name = sNew
                DII.Update_DirtyCols()
            Else
                Exit Sub
            End If
            Dim dt As DataTable
            ' Each distinct item leads, through its top box or its lot item, to a supplier lot
            ' (SML_ID), and that lot's supplier name is overwritten with the same new name.
            dt = DataControl.DC.GetTable("Select Distinct SMT_ID, SMLI_ID From DS_Item_Income_Item Where DII_ID=" & DII_ID, True)
            ' SML_ID is declared outside the loop, so a row with neither a top box nor a lot item
            ' reuses the previous row's SML_ID. A row with both ends with the lot item's SML_ID,
            ' because that lookup runs second.
            Dim iSMT_ID As Long, SML_ID As Long
            For i As Integer = 0 To dt.Rows.Count - 1
                With dt.Rows(i)
                    If DataControl.DC.Isnull(.Item("SMT_ID"), 0) > 0 Then
                        iSMT_ID = CLng(.Item("SMT_ID"))
                        SML_ID = (New ERP.t_Supplier_Manu_Top_Box(iSMT_ID)).f_SML_ID
                    End If
                    If DataControl.DC.Isnull(.Item("SMLI_ID"), 0) > 0 Then
                        Dim smli_ID As Long = CLng(.Item("SMLI_ID"))
                        SML_ID = (New ERP.t_Supplier_Manu_Lot_Item(smli_ID)).f_SML_ID
                    End If
                    If SML_ID > 0 Then
                        Dim SML As New ERP.t_Supplier_Manu_Lot(SML_ID)
                        SML.f_Supplier_Name = sNew
                        SML.Update_DirtyCols()
                    End If
                End With
            Next
        End If
    End Sub


End Class
