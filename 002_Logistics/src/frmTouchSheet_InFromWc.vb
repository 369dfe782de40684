''' <summary>
''' Touch form where the chosen work centre is kept on its tile and in WC, and the print tile opens
''' a label-printing form.
''' </summary>
Public Class frmTouchSheet_InFromWc
    ''' <summary>
    ''' Stays Nothing until the work-centre dialog returns OK.
    ''' </summary>
    Private WC As ERP.t_P_WC

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Private Sub Tile_Select_WC_Click(sender As Object, e As EventArgs) Handles Tile_Select_WC.Click
        Using frm As New frmTouchSelectWC
        ' A cancelled dialog leaves the earlier selection, tile text and tag unchanged.
        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Tile_Select_WC.Tag = frm.Selected_WC
            Tile_Select_WC.Text = frm.Selected_WC.f_WC_Name
            WC = frm.Selected_WC
        End If
        End Using
    End Sub

    Private Sub Tile_Select_Item_Click(sender As Object, e As EventArgs) Handles Tile_Select_Item.Click

    End Sub

    Private Sub Tile_Print_Label_Click(sender As Object, e As EventArgs) Handles Tile_Print_Label.Click
        Dim frmPrintLabel As New frmInFromWc_PrintLabel
        ' Shown modelessly, so each click opens another instance.
        frmPrintLabel.Show()
    End Sub

    Private Sub Tile_Exe_Click(sender As Object, e As EventArgs) Handles Tile_Exe.Click

    End Sub
End Class
