' Shows the order lines linked to one incoming-item record in a grid, and on OK deletes the
' selected links, but only when that record's warehouse check passes.
Imports ERP
Imports DataControl.DC
Imports DataControl.AA

Public Class frmDII_POI
    Private DII As Long

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Public Sub New(DII_ID As Long)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        DII = DII_ID
        ' The Chinese aliases become the grid column headers. DIP_ID is kept so the OK handler can
        ' read the IDs of the selected rows.
        Dim sqlstr As String = "Select DP.DIP_ID, POI_Due_Date As 订单要求日期, POI_Qty As 订单数量, " & _
                               "DII_Date As 交付日期, DII_Qty As 来料数, Link_Qty As 关联订单完成数 " & _
                               "From DS_Item_Income_POI As DP  Where DP.DII_ID=" & DII_ID
        dgvPOI.DataSource = GetTable(sqlstr, True)
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        '删除
        Dim DS_Item As New t_DS_Item_Income(DII)
        ' If this check fails, nothing is deleted and a message is shown.
        If DS_Item.f_Logis_Warehouse_All_Sent Then
            Dim l_Some_DIP_Deleted As List(Of Long) = dgv_Get_Selected_ID_List(dgvPOI, "DIP_ID")
            For i As Integer = 0 To l_Some_DIP_Deleted.Count - 1
                Dim DIP_ID As Long = l_Some_DIP_Deleted(i)
                Dim DIP As New t_DS_Item_Income_POI(DIP_ID)
                DIP.Delete()
            Next
        Else
            MsgBox("周转过程中，尚未入库，无法删除。")
        End If
        ' The dialog returns OK in both branches, even when nothing was deleted.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
