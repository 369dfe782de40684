''' <summary>
''' Shows and prints the stock label of a lot in a storage place: the item, version, lot, place
''' and quantity, with a QR code (RaldatecBarcode.Code_Old_Inv_VC) that the issue and count
''' screens read back as that stock line. The label goes to the printer, or to a file where the
''' machine has none (frmItemBarCodePrinter.Print_Label).
''' </summary>
Public Class frmPrintLotLabel
    Inherits Form

    Private ReadOnly picLabel As New PictureBox
    Private ReadOnly nudCopies As New NumericUpDown
    Private ReadOnly btnPrint As New Button
    Private ReadOnly btnClose As New Button
    Private ReadOnly lblResult As New Label
    Private ReadOnly mLabels As New List(Of Bitmap)
    Private ReadOnly mNames As New List(Of String)

    ''' <summary>The label of Qty of lot LotID of item version IV_ID in area Ist_ID, unit Sub_Ist_ID.</summary>
    Public Sub New(ByVal Ist_ID As Integer, ByVal Sub_Ist_ID As Integer, ByVal IV_ID As Integer, ByVal LotID As Long, ByVal Qty As Decimal)
        Add_Label(Ist_ID, Sub_Ist_ID, IV_ID, LotID, Qty)
        Build_Form()
    End Sub

    ''' <summary>
    ''' The labels of the lot rows of a unit's stock list (Bu.Get_Part_Inv_IV_ID: Ist_ID, Sub_Ist_ID, IV_ID, LotID,
    ''' 新包装库存, 旧包装库存), one a row whose old-package stock (旧包装库存) is above 0 and that has no new-package
    ''' stock (新包装库存), for its old-package quantity; the first is shown, all are printed.
    ''' </summary>
    Public Sub New(ByVal dt As DataTable)
        If dt IsNot Nothing Then
            For Each dr As DataRow In dt.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                Dim Qty As Decimal = CDec(DC.Isnull(dr("旧包装库存"), 0))
                If Qty <= 0D OrElse CDec(DC.Isnull(dr("新包装库存"), 0)) > 0D Then Continue For
                Add_Label(CInt(DC.Isnull(dr("Ist_ID"), 0)), CInt(DC.Isnull(dr("Sub_Ist_ID"), 0)), CInt(DC.Isnull(dr("IV_ID"), 0)),
                          CLng(DC.Isnull(dr("LotID"), 0)), Qty)
            Next
        End If
        Build_Form()
    End Sub

    Private Sub Add_Label(ByVal Ist_ID As Integer, ByVal Sub_Ist_ID As Integer, ByVal IV_ID As Integer, ByVal LotID As Long, ByVal Qty As Decimal)
        Dim IV As New t_Item_Version(CLng(IV_ID))
        Dim I As New t_Item(CLng(IV.f_Item_ID))
        Dim L As New t_Lot(LotID)
        Dim Place As String = ""
        If Sub_Ist_ID > 0 Then
            Place = New t_Item_Storage_Sub(CLng(Sub_Ist_ID)).Get_Full_Name
        ElseIf Ist_ID > 0 Then
            Place = New t_Item_Storage(CLng(Ist_ID)).Get_Full_Name
        End If
        mLabels.Add(frmItemBarCodePrinter.Draw_Tag("库存批次标签", RaldatecBarcode.Code_Old_Inv_VC(Ist_ID, Sub_Ist_ID, IV_ID, LotID, Qty), New String() {
            DC.NotNull(I.f_Item) & "  " & DC.NotNull(I.f_Item_Name),
            "规格: " & DC.NotNull(I.f_Item_Spec2) & "  版本: " & DC.NotNull(IV.f_Item_Version),
            "批次: " & DC.NotNull(L.f_LotNo) & "  " & If(L.IDValue > 0, Format(L.f_LotDate, "yyyy-MM-dd"), ""),
            "库位: " & Place,
            "数量: " & DC.FormatDot4(Qty) & " " & DC.NotNull(I.f_Item_Unit)}))
        mNames.Add("Lot_" & LotID)
    End Sub

    Private Sub Build_Form()
        Text = "打印批次标签"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(frmItemBarCodePrinter.Label_Width + 20, frmItemBarCodePrinter.Label_Height + 80)

        picLabel.SetBounds(10, 10, frmItemBarCodePrinter.Label_Width, frmItemBarCodePrinter.Label_Height)
        If mLabels.Count > 0 Then picLabel.Image = mLabels(0)
        nudCopies.SetBounds(10, frmItemBarCodePrinter.Label_Height + 24, 60, 24)
        nudCopies.Minimum = 1
        nudCopies.Maximum = 99
        nudCopies.Value = 1
        btnPrint.SetBounds(80, frmItemBarCodePrinter.Label_Height + 22, 90, 28)
        btnPrint.Text = "打印"
        btnPrint.Enabled = mLabels.Count > 0
        btnClose.SetBounds(180, frmItemBarCodePrinter.Label_Height + 22, 90, 28)
        btnClose.Text = "关闭"
        btnClose.DialogResult = DialogResult.Cancel
        lblResult.SetBounds(280, frmItemBarCodePrinter.Label_Height + 26, frmItemBarCodePrinter.Label_Width - 270, 40)
        If mLabels.Count <> 1 Then lblResult.Text = "共 " & mLabels.Count & " 张标签。"
        Controls.AddRange(New Control() {picLabel, nudCopies, btnPrint, btnClose, lblResult})
        CancelButton = btnClose
        AddHandler btnPrint.Click, AddressOf btnPrint_Click
    End Sub

    ''' <summary>Prints the chosen number of copies of each label; without a printer says where the files went.</summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using P As New frmItemBarCodePrinter
            For k As Integer = 0 To mLabels.Count - 1
                For n As Integer = 1 To CInt(nudCopies.Value)
                    P.Print_Label(mLabels(k), mNames(k))
                Next
            Next
            lblResult.Text = If(P.Last_File = "", "已送打印机。", "没有打印机，标签已存为: " & P.Last_File)
        End Using
    End Sub
End Class
