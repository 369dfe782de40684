''' <summary>
''' A touch-screen form where the user picks an MPI work center, scans parts into the fgIss grid,
''' then issues them out from that work center. Keystrokes build a scan buffer until Enter; in load
''' mode PSO adds the scanned part to the grid. After Go, the mode switches to unload, where each
''' scan locates a grid row and a work-center barcode confirms entities. Execute posts the issue
''' through PSO and closes the form once every row is signed.
''' </summary>
Public Class frmTouchSheet_OutForWC_ByMPIWC
    Dim WC As ERP.t_P_WC
    Dim MW As ERP.t_MPI_WC

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' The grid is bound to PSO before any scan, so load and locate calls have a target grid.
        Me.Load_Iss()
        ''确认
        Me.Tile_Exe.Visible = False
    End Sub

    Private Sub Tile_Select_WC_Click(sender As Object, e As EventArgs) Handles Tile_Select_WC.Click
        Dim X As New frmSelectMPI_Touch()
        X.WindowState = FormWindowState.Maximized
        If X.ShowDialog() = DialogResult.OK Then
            Me.MW = X.theMPI
            Me.Tile_Select_WC.Tag = X.theMPI
            Me.Tile_Select_WC.Text = X.theMPI.Get_Plan_Show_Name()
        End If
    End Sub
    Private Sub Load_Iss()
        Me.PSO.BindToFg(Me.fgIss)
    End Sub
    Private Sub frmMPI_Issuance_Scan_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Scans are ignored until a work center is chosen, and WC is re-read from MW on every key.
        If Me.MW Is Nothing Then Exit Sub
        Me.WC = Me.MW.objWC_ID
        If Me.AfterLoad = False Then '装载 
            ' Enter ends a scan and hands the whole buffer over; any other character is appended.
            If e.KeyChar = Chr(13) Then '按回车
                Me.PSO.Warehouse_Process_Input_Load(Me.fgIss, Me.WC.f_Bu_ID, Me.WC.f_WC_ID, Me.WC.f_WC_Name, Me.Scan)
                Me.Scan = ""
            Else
                Me.Scan = Me.Scan & e.KeyChar
            End If

        Else '装走
            If e.KeyChar = Chr(13) Then '按回车
                Dim X As String
                X = Me.Scan
                Me.Process_Input_Unload(Me.Scan)
                Me.Scan = ""
            Else
                Me.Scan = Me.Scan & e.KeyChar
            End If
        End If
        Me.lblScan.Text = Me.Scan
        Application.DoEvents()
    End Sub
    Dim PSO As New ERP.t_PartScanOut
    Dim AfterLoad As Boolean = False
    Dim Scan As String = ""
    Private Sub Tile_Change_Qty_Click(sender As Object, e As EventArgs) Handles Tile_Change_Qty.Click
        Me.PSO.Change_Qty(Me.fgIss)
    End Sub


    Private Sub Tile_Go_Click(sender As Object, e As EventArgs) Handles Tile_Go.Click
        If Me.fgIss.DataSource Is Nothing Then Exit Sub
        ' A grid holding only its fixed rows has nothing loaded, so the switch to unload mode is
        ' refused.
        If Me.fgIss.Rows.Count = Me.fgIss.Rows.Fixed Then Exit Sub

        Me.Tile_Select_WC.Visible = False
        Me.Tile_Change_Qty.Visible = False
        Me.Tile_Delete.Visible = False
        Me.Tile_Go.Visible = False
        Me.Tile_Exe.Visible = True
        Me.AfterLoad = True
    End Sub
    Private Sub Process_Input_Unload(ByVal X As String)
        PSO.Warehouse_Process_Input_Locate(Me.fgIss, X)

        '查看下是否有传票条码
        Dim y As ERP.t_P_WC = ERP.RaldatecBarcode.Decode_PWC(X)
        ' Decode_PWC yields Nothing for a scan that is not a work-center barcode, and then only
        ' the row-locate step applies.
        If y Is Nothing = False Then
            Me.PSO.Process_Entity_Confirm(Me.fgIss, y.f_WC_ID)
        End If
    End Sub
    Private Sub Tile_Close_Click(sender As Object, e As EventArgs) Handles Tile_Close.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Tile_Delete_Click(sender As Object, e As EventArgs) Handles Tile_Delete.Click
        Try
            ' Only rows below index 0 are removed, and any removal error is swallowed.
            If Me.fgIss.Row > 0 Then
                Me.fgIss.Rows.Remove(Me.fgIss.Row)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Tile_Exe_Click(sender As Object, e As EventArgs) Handles Tile_Exe.Click
        Me.Exe_WC_Out()
    End Sub
    Private Sub Exe_WC_Out()
        If Me.Check_To_Iss_OK() = False Then Exit Sub

        Me.PSO.Exe_WC_Out(Me.MW, Me.fgIss)
        Dim A As DataTable = Me.fgIss.DataSource
        Dim All_Finish As Boolean = True
        Dim i As Int32
        For i = 0 To A.Rows.Count - 1
            ' One unsigned row keeps the form open for more scans; with an empty table All_Finish
            ' stays True and the form closes.
            If A.Rows(i).Item("签收") = False Then
                All_Finish = False
            End If
        Next
        If All_Finish = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub
    Private Function Check_To_Iss_OK() As Boolean
        If Me.MW Is Nothing Then Return False
        If Me.fgIss.DataSource Is Nothing Then Return False
        If Me.fgIss.Rows.Count = 0 Then
            Return False
        End If
        Return True
    End Function
End Class
