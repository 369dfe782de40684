''' <summary>
''' Handles a touch-screen form that issues scanned parts out to a chosen department. Choosing a
''' department stores it in Dep and binds fgIss through PSO. After that, keyboard input is buffered
''' until Enter and passed to PSO with the business unit and department, which loads it into the
''' grid. Other tiles change quantity or remove the current row. The execute tile hands the grid to
''' PSO and sets DialogResult to OK only when every row has 签收 true.
''' </summary>
Public Class frmTouchSheet_OutForDep
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Dim Dep As ERP.t_Department

    ''' <summary>
    ''' Created once per form, so every handler works through the same instance.
    ''' </summary>
    Dim PSO As New ERP.t_PartScanOut

    Dim AfterLoad As Boolean = False

    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    Private Sub Tile_Select_WC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_Select_Dep.Click
        Using T As New frmTouchSelectDepartment()

        If T.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Tile_Select_Dep.Tag = T.Selected_Department
            Tile_Select_Dep.Text = T.Selected_Department.f_Department_Name
            ' Until Dep is set here, the KeyPress handler ignores all input.
            Dep = T.Selected_Department

            Load_Iss()

        End If
        End Using
    End Sub

    Private Sub Load_Iss()
        PSO.BindToFg(fgIss)
    End Sub

    ''' <summary>
    ''' Holds characters typed since the last Enter and is cleared after each submission.
    ''' </summary>
    Dim Scan As String = ""

    Private Sub frmMPI_Issuance_Scan_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Dep Is Nothing Then Exit Sub

        ' Chr(13) ends one scan; for example, keys A, B, 1 then Enter submit "AB1", and the Enter
        ' itself is never buffered.
        If e.KeyChar = Chr(13) Then

            PSO.Warehouse_Process_Input_Load(fgIss, ERP.ERP_RALDATEC.theBu.ID, Dep.f_Department_ID, Dep.f_Department_Name, Scan)

            Scan = ""

            Exit Sub
        End If

        Scan = Scan & e.KeyChar

    End Sub

    Private Sub Tile_Change_Qty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_Change_Qty.Click
        PSO.Change_Qty(fgIss)
    End Sub
    Private Sub Tile_Go_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If fgIss.DataSource Is Nothing Then Exit Sub
        If fgIss.Rows.Count = fgIss.Rows.Fixed Then Exit Sub

        Tile_Select_Dep.Visible = False
        Tile_Change_Qty.Visible = False
        Tile_Delete.Visible = False
        Tile_Exe.Visible = True
        AfterLoad = True
    End Sub
    Private Sub Tile_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_Close.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Tile_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_Delete.Click
        Try
            ' A Row value of 0 or less is skipped, and any error from removal is swallowed.
            If fgIss.Row > 0 Then
                fgIss.Rows.Remove(fgIss.Row)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Tile_Exe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tile_Exe.Click
        Exe_Dep_Out()
    End Sub
    Private Sub Exe_Dep_Out()

        If Not Check_To_Iss_OK() Then Exit Sub

        ' The table is captured first, so 签收 is read back from rows PSO.Exe_Dep_Out has processed.
        Dim O_T As DataTable = fgIss.DataSource

        PSO.Exe_Dep_Out(fgIss)

        Dim All_OK As Boolean = True

        ' Any single row with 签收 false keeps the form open.
        For i As Integer = 0 To O_T.Rows.Count - 1
            If O_T.Rows(i).Item("签收") = False Then
                All_OK = False
            End If
        Next

        If All_OK Then
            Me.DialogResult = DialogResult.OK
        End If


    End Sub
    Private Function Check_To_Iss_OK() As Boolean
        If fgIss.DataSource Is Nothing Then Return False
        ' A grid holding only fixed rows has nothing to issue.
        If fgIss.Rows.Count = fgIss.Rows.Fixed Then Return False
        Return True
    End Function


End Class
