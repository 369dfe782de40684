Imports ERP

''' <summary>
''' Prints the labels of an item's pallets in stock: the pallets (top boxes) of the signed-in
''' business unit holding some of the item (Left_Qty above 0, not empty) are listed, and the
''' selected ones are printed (Web_Supplier_Service.frmPrintExistBoxLabelList).
''' </summary>
Public Class frmPrintItemInvTopLabel

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub txtItem_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtItem.KeyPress
        If e.KeyChar <> ControlChars.Cr Then Exit Sub
        e.Handled = True
        Query_Top()
    End Sub

    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        Query_Top()
    End Sub

    ''' <summary>The unit's pallets in stock of the item whose Item_ID is typed.</summary>
    Private Sub Query_Top()
        fgTop.DataSource = Nothing
        If Not IsNumeric(txtItem.Text.Trim) Then Exit Sub
        Dim Def As t_Bu_Part_Box_Definition = ERP_RALDATEC.theBu.Part_Box_Definition
        If Def Is Nothing OrElse DataControl.DC.NotNull(Def.f_Bu_Part_Box_Top) = "" Then
            MsgBox("本车间没有托盘库存。", MsgBoxStyle.Information)
            Exit Sub
        End If
        Dim dt As DataTable = New t_Bu_Part_Box_Top(Def.f_Bu_Part_Box_Top, 0).SmartQuery("*", t_Bu_Part_Box_Top.c_Item_ID, CLng(txtItem.Text.Trim))
        For Each dr As DataRow In dt.Select()
            If CDec(DataControl.DC.Isnull(dr("Left_Qty"), 0)) <= 0 OrElse CBool(DataControl.DC.Isnull(dr("Empty"), False)) Then dr.Delete()
        Next
        dt.AcceptChanges()
        fgTop.DataSource = dt
        fgTop.AutoSizeCols()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim L As New List(Of DataControl.BaseTable)
        For Each ID As Long In C1_Common.CCommon.cfg_Get_Selected_ID_List(fgTop, "SMT_ID")
            L.Add(New t_Supplier_Manu_Top_Box(ID))
        Next
        If L.Count = 0 Then
            MsgBox("请选择托盘。", MsgBoxStyle.Information)
            Exit Sub
        End If
        Dim f As New Web_Supplier_Service.frmPrintExistBoxLabelList(L)
        f.StartPosition = FormStartPosition.CenterParent
        f.ShowDialog()
    End Sub

End Class
