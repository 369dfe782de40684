''' <summary>
''' Prints the stock label of a lot in a storage place, for stock without package labels: the user
''' scans or types an item version (IV_ID), the window lists its good stock by place and lot
''' (t_Account_Storage_Part2_Definition.dtGet_Item_Storage_Sub_Inv_ByIV), and the chosen row's
''' label is printed through frmPrintLotLabel.
''' </summary>
Public Partial Class frmPrintItemInvTopLabel
    Inherits Form

    Private ReadOnly S2 As t_Account_Storage_Part2_Definition
    Private ReadOnly txtScan As New TextBox
    Private ReadOnly fgInv As New C1.Win.C1FlexGrid.C1FlexGrid
    Private ReadOnly btnPrint As New Button
    Private ReadOnly lblResult As New Label

    ''' <summary>The window for the stock of unit Bu_ID.</summary>
    Friend Sub New(ByVal Bu_ID As Integer)
        S2 = New t_Account_Storage_Part2_Definition(CLng(Bu_ID))
        Text = "打印库存标签"
        Size = New Size(1000, 600)
        Dim Top As New Panel With {.Dock = DockStyle.Top, .Height = 48}
        Dim lbl As New Label With {.Text = "IV_ID:", .AutoSize = True, .Location = New Point(10, 16)}
        txtScan.SetBounds(70, 10, 200, 28)
        btnPrint.SetBounds(280, 8, 140, 32)
        btnPrint.Text = "打印标签"
        lblResult.SetBounds(430, 14, 540, 28)
        Top.Controls.AddRange(New Control() {lbl, txtScan, btnPrint, lblResult})
        fgInv.Dock = DockStyle.Fill
        fgInv.AllowEditing = False
        Controls.Add(fgInv)
        Controls.Add(Top)
        AddHandler txtScan.KeyPress, AddressOf txtScan_KeyPress
        AddHandler btnPrint.Click, AddressOf btnPrint_Click
    End Sub

    ''' <summary>Enter: lists the good stock of the item version typed or scanned (a number, or a package label).</summary>
    Private Sub txtScan_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If e.KeyChar <> ChrW(Keys.Enter) Then Exit Sub
        e.Handled = True
        Dim X As String = txtScan.Text.Trim
        Dim IV_ID As Integer = 0
        Dim Li = RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        If Li IsNot Nothing AndAlso Li.IDExistAndFill(Li.f_SMLI_ID) Then
            IV_ID = Li.f_IV_ID
        ElseIf IsNumeric(X) Then
            IV_ID = CInt(X)
        End If
        If IV_ID <= 0 OrElse DC.NotNull(S2.f_Table_Storage_Inv) = "" Then
            lblResult.Text = t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.无有效标签)
            Exit Sub
        End If
        fgInv.DataSource = S2.dtGet_Item_Storage_Sub_Inv_ByIV(IV_ID, New LotStatus() {LotStatus.正常使用})
        For Each C In New String() {"Ist_ID", "Sub_Ist_ID", "LotID", "IV_ID", "LotStatus_ID"}
            If fgInv.Cols(C) IsNot Nothing Then fgInv.Cols(C).Visible = False
        Next
        lblResult.Text = ""
    End Sub

    ''' <summary>Opens the label of the current row (place, lot and its stock quantity).</summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs)
        If fgInv.DataSource Is Nothing OrElse fgInv.Row < fgInv.Rows.Fixed Then Exit Sub
        Dim V = fgInv.Rows(fgInv.Row).DataSource
        If Not TypeOf V Is DataRowView Then Exit Sub
        Dim R As DataRow = DirectCast(V, DataRowView).Row
        Using F As New frmPrintLotLabel(CInt(R("Ist_ID")), CInt(R("Sub_Ist_ID")), CInt(R("IV_ID")), CLng(R("LotID")), CDec(R("库存")))
            F.ShowDialog(Me)
        End Using
    End Sub
End Class
