' Serves as a touch-screen launcher for warehouse work, where each tile click builds a new
' instance of one task form and opens it. Most tiles open their form maximized and modal with
' ShowDialog, so this menu waits until that task closes. The receipt, issuance and printing tiles
' use Show instead, which leaves the menu usable. No state passes between the menu and the forms
' it opens.
Imports C1.Win.C1Tile
Public Class frmTouchIO
    Dim Wa As ERP.WareHouse
    Dim Ac As ERP.Ac_Book_Type = ERP.Ac_Book_Type.Logistics
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Calls the parameterless constructor first, so the designer controls exist before the
    ''' warehouse is stored in Wa.
    ''' </summary>
    Public Sub New(Wh As ERP.WareHouse)
        MyClass.New()
        Wa = Wh
    End Sub

    Private Sub Tile_Accept_Click(sender As Object, e As EventArgs) Handles Tile_Accept.Click
        Dim nf As New frmExe_Warehouse_Income
        nf.WindowState = FormWindowState.Maximized
        ' Show returns at once, so tapping this tile again opens another independent instance
        ' beside the first.
        nf.Show()
    End Sub

    Private Sub Tile_Warehouse_IssOut_Click(sender As Object, e As EventArgs) Handles Tile_Warehouse_IssOut.Click
        Dim nf As New frmRealIssuanceV2
        nf.WindowState = FormWindowState.Maximized
        nf.Show()
    End Sub

    Private Sub Tile_Check_Inv_Click(sender As Object, e As EventArgs) Handles Tile_Check_Inv.Click
    End Sub

    Private Sub Tile_Warehous_In_Click(sender As Object, e As EventArgs) Handles Tile_Warehous_In.Click
        Dim nf As New frmTouchSheet_OutForWC_ByMPIWC
        nf.WindowState = FormWindowState.Maximized
        ' ShowDialog blocks this menu, so only one such task form can be open from here at a time.
        nf.ShowDialog()
    End Sub

    Private Sub Tile_Department_Out_Click(sender As Object, e As EventArgs) Handles Tile_Department_Out.Click
        Dim nf As Form
        nf = New frmTouchSheet_OutForDep
        nf.WindowState = FormWindowState.Maximized
        nf.ShowDialog()
    End Sub

    Private Sub Tile_Manu_In_Click(sender As Object, e As EventArgs) Handles Tile_Manu_In.Click
        Dim nf As Form
        nf = New frmExe_Warehouse_ManuIn
        nf.WindowState = FormWindowState.Maximized
        nf.ShowDialog()
    End Sub

    ''' <summary>
    ''' Despite its generic name, this handler serves Tile_WC_Return and opens the same return form
    ''' as Tile_Return_Click.
    ''' </summary>
    Private Sub Tile1_Click(sender As Object, e As EventArgs) Handles Tile_WC_Return.Click
        Dim nf As Form
        nf = New frmExe_Warehouse_ItemReturnFromWC
        nf.WindowState = FormWindowState.Maximized
        nf.ShowDialog()
    End Sub

    Private Sub Tile_Contain_Click(sender As Object, e As EventArgs) Handles Tile_Contain.Click
        Dim nf As New frmBox_Quality_Issue
        nf.WindowState = FormWindowState.Maximized
        nf.ShowDialog()
    End Sub

    Private Sub Tile_Contain_Not_Click(sender As Object, e As EventArgs) Handles Tile_Contain_Not.Click
        Dim nf As New frmBox_Quality_Issue_Undo
        nf.WindowState = FormWindowState.Maximized
        nf.ShowDialog()
    End Sub

    Private Sub Tile_ReworkIn_Click(sender As Object, e As EventArgs) Handles Tile_ReworkIn.Click
        Dim nf As Form
        nf = New frmExe_Warehouse_ReworkIn
        nf.WindowState = FormWindowState.Maximized
        nf.ShowDialog()
    End Sub

    Private Sub Tile_MOVE_Click(sender As Object, e As EventArgs) Handles Tile_MOVE.Click
        ' Reopens the move dialog for as long as it closes with Retry, each time as a fresh
        ' instance with its own starting state; any other result, such as OK or Cancel, ends the
        ' loop.
        Dim Rs As DialogResult = New frmMoveLocation().ShowDialog()
        Do While Rs = DialogResult.Retry
            Rs = New frmMoveLocation().ShowDialog()
        Loop
    End Sub

    Private Sub Tile_Verify_Code_Click(sender As Object, e As EventArgs) Handles Tile_Verify_Code.Click
        ' Opened modal at the form's own size, since no window state is set here.
        Dim frm As New Web_Supplier_Service.frmVerifyBarcode
        frm.ShowDialog()
    End Sub

    Private Sub Tile_IQC_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub TileOutRework_Click(sender As Object, e As EventArgs) Handles TileOutRework.Click

    End Sub

    Private Sub Tile_Print_Click(sender As Object, e As EventArgs) Handles Tile_Print.Click
        Dim nf As New frmPrintInvBox
        nf.WindowState = FormWindowState.Maximized
        nf.Show()
    End Sub

    Private Sub Tile_Return_Click(sender As Object, e As EventArgs) Handles Tile_Return.Click
        Dim nf As Form
        nf = New frmExe_Warehouse_ItemReturnFromWC
        nf.WindowState = FormWindowState.Maximized
        nf.ShowDialog()
    End Sub

    Private Sub Tile_Check_Label_Click(sender As Object, e As EventArgs) Handles Tile_Check_Label.Click
        Dim nf As New frmCheckLabel
        ' Opened modeless and at its designed size, unlike the maximized task forms above.
        nf.Show()
    End Sub

    Private Sub Tile_Print_Inv_Label_Click(sender As Object, e As EventArgs) Handles Tile_Print_Inv_Label.Click
        Dim nf As New frmPrintItemInvTopLabel
        nf.Show()
    End Sub
End Class
