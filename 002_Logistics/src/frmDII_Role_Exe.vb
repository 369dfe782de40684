' A tile menu that opens Logistics screens. Each wired tile handler builds a new form, maximizes
' it and shows it modelessly, so several screens can be open at once. Both IQC tiles open the same
' IQC form and differ only in the case value they pass. The manifest-scan tile instead runs a
' modal dialog and reopens it for as long as the dialog returns Retry.
Imports ERP
Public Class frmDII_Role_Exe
    Private Sub Tile_Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_Accept.Click
        Dim frm = New Logistics.frmExe_Logistics
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
    End Sub

    Private Sub Tile_IQC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_IQC_Supplier.Click
        ' The case value decides which income source the IQC form works with; Tile_IQC_Inner opens
        ' the same form with 自制车间 instead of 供应商.
        Dim frm = New Logistics.frmExe_IQC(t_DS_Item_Income_Case.enWSS_Case.供应商)
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
    End Sub

    Private Sub Tile_IQC_Inner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_IQC_Inner.Click
        Dim frm = New Logistics.frmExe_IQC(t_DS_Item_Income_Case.enWSS_Case.自制车间)
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
    End Sub

    Private Sub Tile_Manu_QC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_Manu_QC.Click
    End Sub

    Private Sub Tile_Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_Audit.Click
        Dim frm = New Logistics.frmExe_Audit_NG
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
    End Sub

    Private Sub Tile_Warehouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm = New Logistics.frmExe_Warehouse_Income
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
    End Sub

    Private Sub Tile_Rework_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_Rework.Click
        Dim frm = New Logistics.frmExe_Rework
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
    End Sub

    Private Sub Tile_DII_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_DII.Click
        Dim frm = New Logistics.frmLogisIncomeManage
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
    End Sub

    Private Sub Tile_Warehouse_Out_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm = New Logistics.frmMPI_Issuance_Scan
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
    End Sub

    Private Sub Tile_Out_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_Out.Click
        Dim frm = New Logistics.frmExe_Logistics
        frm.WindowState = FormWindowState.Maximized
        ' Ini_Out runs before Show, so this tile opens the same form that Tile_Accept opens, but
        ' set up through that call.
        frm.Ini_Out()
        frm.Show()
    End Sub

    Private Sub Tile_Scan_DS_OnWay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_Scan_DS_OnWay.Click
        Dim frm = New Logistics.frmScanManifest
        frm.StartPosition = FormStartPosition.CenterParent
        ' ShowDialog blocks until the scan dialog closes, and the dialog is then disposed
        ' explicitly because a modal form is not disposed when it closes.
        Dim Result = frm.ShowDialog()
        frm.Dispose()
        ' Each Retry result opens a fresh dialog; the loop ends on the first result that is not
        ' Retry.
        While Result = Windows.Forms.DialogResult.Retry
            frm = New Logistics.frmScanManifest
            frm.StartPosition = FormStartPosition.CenterParent
            Result = frm.ShowDialog()
            frm.Dispose()
        End While

    End Sub
End Class
