' Runs a touch-screen flow for sending scanned parts out to a work centre. A work centre is picked
' first, and until then scans are ignored. Scanner keystrokes then build a barcode that PSO loads
' into the fgIss grid. Go locks the list, and later scans locate rows and confirm them against
' scanned work-centre barcodes. Exe submits the rows and closes the form only when every row is
' signed for.
Imports ERP
Imports ERP.Class_Query_For_C1_FlexGrid
Imports C1.Win.C1FlexGrid
Public Class frmTouchSheet_OutForWC
    Sub New()


        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Load_Iss()
        Tile_Exe.Visible = False
    End Sub
    ''' <summary>
    ''' Stays Nothing until a selection is confirmed in the picker dialog, so the key handler drops
    ''' all input before that.
    ''' </summary>
    Dim WC As t_P_WC
    Private Sub Tile_Select_WC_Click(sender As System.Object, e As System.EventArgs) Handles Tile_Select_WC.Click
        Dim Frm As New frmTouchSelectWC
        If Frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Tile_Select_WC.Tag = Frm.Selected_WC
            Tile_Select_WC.Text = Frm.Selected_WC.f_WC_Name
            WC = Frm.Selected_WC
        End If
    End Sub
    Dim PSO As New t_PartScanOut
    Private Sub Load_Iss()
        PSO.BindToFg(fgIss)
    End Sub
    ''' <summary>
    ''' False while parts are being loaded. Tile_Go sets it to True, which switches Enter from the
    ''' loading path to Process_Input_Unload, and nothing sets it back.
    ''' </summary>
    Dim AfterLoad As Boolean = False
    ''' <summary>
    ''' Keys are appended to Scan one at a time, and Chr(13), the Enter the scanner sends, ends a
    ''' barcode. The buffer is cleared after each barcode and echoed to lblScan.
    ''' </summary>
    Private Sub frmMPI_Issuance_Scan_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        If Not WC Is Nothing Then
            If AfterLoad = False Then
                If e.KeyChar = Chr(13) Then
                    PSO.Warehouse_Process_Input_Load(fgIss, WC.f_Bu_ID, WC.f_WC_ID, WC.f_WC_Name, Scan)
                    Scan = ""
                Else
                    Scan = Scan & e.KeyChar
                End If
            Else
                If e.KeyChar = Chr(13) Then
                    Dim X As String = Scan
                    Process_Input_Unload(Scan)
                    Scan = ""
                Else
                    Scan = Scan & e.KeyChar
                End If
            End If
            lblScan.Text = Scan
            Application.DoEvents()
        End If

    End Sub
    Dim Scan As String = ""
    Private Sub Tile_Change_Qty_Click(sender As Object, e As System.EventArgs) Handles Tile_Change_Qty.Click
        PSO.Change_Qty(fgIss)
    End Sub

    Private Sub Tile_Go_Click(sender As System.Object, e As System.EventArgs) Handles Tile_Go.Click
        ' A row count equal to Rows.Fixed means only header rows exist, so Go does nothing until
        ' at least one part is loaded.
        If Not fgIss.DataSource Is Nothing AndAlso fgIss.Rows.Count <> fgIss.Rows.Fixed Then
            Tile_Select_WC.Visible = False
            Tile_Change_Qty.Visible = False
            Tile_Delete.Visible = False
            Tile_Go.Visible = False
            Tile_Exe.Visible = True
            AfterLoad = True
        End If
    End Sub

    Private Sub Process_Input_Unload(ByVal X As String)
        PSO.Warehouse_Process_Input_Locate(fgIss, X)
        ' The same scan is also tried as a work-centre barcode, and only a successful decode
        ' confirms rows for that centre's ID.
        Dim W As t_P_WC = RaldatecBarcode.Decode_PWC(X)
        If Not W Is Nothing Then
            PSO.Process_Entity_Confirm(fgIss, W.f_WC_ID)
        End If
    End Sub

    Private Sub Tile_Close_Click(sender As System.Object, e As System.EventArgs) Handles Tile_Close.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Tile_Delete_Click(sender As System.Object, e As System.EventArgs) Handles Tile_Delete.Click
        Try
            ' Row 0 is treated as the header, so this also skips the case of no selected row.
            If Me.fgIss.Row > 0 Then
                Me.fgIss.Rows.Remove(Me.fgIss.Row)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Tile_Exe_Click(sender As System.Object, e As System.EventArgs) Handles Tile_Exe.Click
        Exe_WC_Out()
    End Sub
    Private Sub Exe_WC_Out()

        If Me.Check_To_Iss_OK() Then
            PSO.Exe_WC_Out(Me.fgIss)
            Dim dt As DataTable = Me.fgIss.DataSource
            Dim All_OK As Boolean = True
            ' For example, with three rows where one has 签收 False, All_OK ends False and the form
            ' stays open for more scans.
            For i As Integer = 0 To dt.Rows.Count - 1
                If dt.Rows(i).Item("签收") = False Then
                    All_OK = False
                End If
            Next
            If All_OK = True Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If

    End Sub

    Private Function Check_To_Iss_OK() As Boolean
        If Me.fgIss.DataSource Is Nothing Then
            Return False
        End If
        If Me.fgIss.Rows.Count = 0 Then
            Return False
        End If
        Return True
    End Function
    
End Class
