''' <summary>
''' Reprints the labels of lot packages in a unit's stock: the user scans a package label or types
''' an item version (IV_ID), the window lists that version's packages still in stock
''' (t_Bu_Part_Box_Definition.dtLoad_Inv_IV), and prints the labels of the chosen rows (the
''' package's QR code with the item, lot, place and what is left), on the printer or, without
''' one, into files (frmItemBarCodePrinter).
''' </summary>
Public Partial Class frmPrintInvBox
    Inherits Form

    Private ReadOnly Def As t_Bu_Part_Box_Definition
    Private ReadOnly txtScan As New TextBox
    Private ReadOnly fgBox As New C1.Win.C1FlexGrid.C1FlexGrid
    Private ReadOnly btnPrint As New Button
    Private ReadOnly lblResult As New Label

    ''' <summary>The window for the stock of unit Bu_ID.</summary>
    Friend Sub New(ByVal Bu_ID As Integer)
        Def = New t_Bu_Part_Box_Definition(CLng(Bu_ID))
        Text = "补打库存包装标签"
        Size = New Size(1000, 600)
        Dim Top As New Panel With {.Dock = DockStyle.Top, .Height = 48}
        Dim lbl As New Label With {.Text = "扫描标签 / IV_ID:", .AutoSize = True, .Location = New Point(10, 16)}
        txtScan.SetBounds(130, 10, 260, 28)
        btnPrint.SetBounds(400, 8, 140, 32)
        btnPrint.Text = "打印选中标签"
        lblResult.SetBounds(550, 14, 430, 28)
        Top.Controls.AddRange(New Control() {lbl, txtScan, btnPrint, lblResult})
        fgBox.Dock = DockStyle.Fill
        fgBox.AllowEditing = False
        fgBox.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Controls.Add(fgBox)
        Controls.Add(Top)
        AddHandler txtScan.KeyPress, AddressOf txtScan_KeyPress
        AddHandler btnPrint.Click, AddressOf btnPrint_Click
    End Sub

    ''' <summary>Enter: a package label or a number (IV_ID) lists that item version's packages in stock.</summary>
    Private Sub txtScan_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If e.KeyChar <> ChrW(Keys.Enter) Then Exit Sub
        e.Handled = True
        Dim X As String = txtScan.Text.Trim
        txtScan.Text = ""
        Dim IV_ID As Integer = 0
        Dim Li = RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        If Li IsNot Nothing AndAlso Li.IDExistAndFill(Li.f_SMLI_ID) Then
            IV_ID = Li.f_IV_ID
        ElseIf IsNumeric(X) Then
            IV_ID = CInt(X)
        End If
        If IV_ID <= 0 OrElse Def.f_Bu_ID <= 0 Then
            lblResult.Text = t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.无有效标签)
            Exit Sub
        End If
        fgBox.DataSource = Def.dtLoad_Inv_IV(IV_ID)
        For Each C In New String() {"SMLI_ID", "SMM_ID", "SMT_ID", "LotID", "Item_ID", "IV_ID"}
            If fgBox.Cols(C) IsNot Nothing Then fgBox.Cols(C).Visible = False
        Next
        lblResult.Text = ""
    End Sub

    ''' <summary>Prints the label of each selected package (the rows of the selection).</summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs)
        If fgBox.DataSource Is Nothing Then Exit Sub
        Dim n As Integer = 0
        Using P As New frmItemBarCodePrinter
            Dim Sel As C1.Win.C1FlexGrid.CellRange = fgBox.Selection
            For r As Integer = Math.Max(Sel.r1, fgBox.Rows.Fixed) To Math.Min(Sel.r2, fgBox.Rows.Count - 1)
                Dim V = fgBox.Rows(r).DataSource
                If Not TypeOf V Is DataRowView Then Continue For
                Dim R0 As DataRow = DirectCast(V, DataRowView).Row
                Dim Li As New t_Supplier_Manu_Lot_Item With {.f_SMLI_ID = CLng(R0("SMLI_ID"))}
                Dim I As New t_Item(CLng(R0("Item_ID")))
                Dim L As New t_Lot(CLng(R0("LotID")))
                P.Print_Label(frmItemBarCodePrinter.Draw_Tag("库存包装标签", RaldatecBarcode.Code_Supplier_Manu_Lot_Package(Li), New String() {
                    DC.NotNull(I.f_Item) & "  " & DC.NotNull(I.f_Item_Name),
                    "规格: " & DC.NotNull(I.f_Item_Spec2),
                    "批次: " & DC.NotNull(L.f_LotNo) & "  生产批号: " & DC.NotNull(R0("生产批号")),
                    "库位: " & (DC.NotNull(R0("区域")) & "." & DC.NotNull(R0("单元"))).Trim("."c),
                    "No." & DC.NotNull(R0("序号")) & "  剩余: " & DC.FormatDot4(R0("剩余数")) & " " & DC.NotNull(I.f_Item_Unit)}), "SMLI_" & Li.f_SMLI_ID)
                n += 1
            Next
            lblResult.Text = If(n = 0, "没有选中的包装。", If(P.Last_File = "", "已打印 " & n & " 张。", "没有打印机，已存为文件: " & IO.Path.GetDirectoryName(P.Last_File)))
        End Using
    End Sub
End Class
