Imports ERP

''' <summary>
''' Reprints the labels of packages in stock: each scanned package label (lot package, middle box
''' or pallet) is added to the list once, and 打印标签 prints the labels of the list
''' (Web_Supplier_Service.frmPrintExistBoxLabelList, as the put-away windows reprint theirs).
''' </summary>
Public Class frmPrintInvBox

    ''' <summary>The packages to print, in the order scanned.</summary>
    Private Boxes As New List(Of DataControl.BaseTable)

    Public Sub New()
        InitializeComponent()
        ' Building the list here gives the grid its columns and disables printing while nothing is
        ' scanned.
        Show_List()
    End Sub

    Private Sub txtScan_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtScan.KeyPress
        If e.KeyChar <> ControlChars.Cr Then Exit Sub
        e.Handled = True
        Dim Code As String = txtScan.Text.Trim()
        txtScan.Text = ""
        If Code = "" Then Exit Sub

        ' The decoders are tried in order (lot package, middle box, pallet), and the first one
        ' that returns a record wins.
        Dim B As DataControl.BaseTable = RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(Code)
        If B Is Nothing Then B = RaldatecBarcode.DeCode_Supplier_Manu_Middle_Box(Code)
        If B Is Nothing Then B = RaldatecBarcode.DeCode_Supplier_Manu_Top_Box(Code)
        ' A label that decodes is still rejected unless its ID exists, which IDExistAndFill checks
        ' while loading the record.
        If B Is Nothing OrElse Not B.IDExistAndFill(B.IDValue) Then
            MsgBox("不是有效的包装标签：" & Code, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        For Each X As DataControl.BaseTable In Boxes
            ' Duplicates must match on both type and ID, so a lot package and a pallet with the
            ' same ID both stay; a repeat scan is ignored without a message.
            If X.GetType() Is B.GetType() AndAlso X.IDValue = B.IDValue Then Exit Sub
        Next
        Boxes.Add(B)
        Show_List()
    End Sub

    Private Sub Show_List()
        Dim dt As New DataTable
        dt.Columns.Add("No", GetType(Integer))
        dt.Columns.Add("包装", GetType(String))
        dt.Columns.Add("ID", GetType(Long))
        For i As Integer = 0 To Boxes.Count - 1
            ' No is the 1-based list position, and btnRemove_Click maps it back to an index.
            dt.Rows.Add(i + 1, Boxes(i).Table, Boxes(i).IDValue)
        Next
        fgBox.DataSource = dt
        btnPrint.Enabled = Boxes.Count > 0
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim Nos As List(Of Long) = C1_Common.CCommon.cfg_Get_Selected_ID_List(fgBox, "No")
        ' Removing from the highest number down keeps the lower indexes valid; for example, Nos 2
        ' and 4 remove index 3, then index 1.
        Nos.Sort()
        Nos.Reverse()
        For Each N As Long In Nos
            If N >= 1 AndAlso N <= Boxes.Count Then Boxes.RemoveAt(CInt(N) - 1)
        Next
        Show_List()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        If Boxes.Count = 0 Then Exit Sub
        Dim f As New Web_Supplier_Service.frmPrintExistBoxLabelList(Boxes)
        f.StartPosition = FormStartPosition.CenterParent
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The list is cleared only on OK, so a cancelled print keeps the scans.
            Boxes = New List(Of DataControl.BaseTable)
            Show_List()
        End If
    End Sub

End Class
