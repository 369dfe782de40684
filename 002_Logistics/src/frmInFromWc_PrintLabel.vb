' A touch-oriented form that records items returned from a production line and creates the lot and
' income-box records for their label. The user picks a work centre, then an item version offered
' for that work centre, then a lot; each choice is kept in a private field that later steps depend
' on. Generating first validates all three plus the quantity, inserts a supplier/manufacture lot
' holding one box, then inserts an income box linked to that lot's item row and writes the new
' income ID back onto the lot.
Imports DataControl
Imports ERP.ERP_RALDATEC

Public Class frmInFromWc_PrintLabel

    Private WC As ERP.t_P_WC

    Private IV As ERP.t_Item_Version

    Private LotX As ERP.t_Lot

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Private Sub btnSelectWC_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectWC.Click
        Dim Frm As New frmTouchSelectWC()

        If Frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            WC = Frm.Selected_WC
            txtWC.Text = WC.f_WC_Name
        End If
    End Sub

    Private Sub btnSelectItem_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectItem.Click
        If WC Is Nothing Then
            MsgBox("请选择生产线。", MsgBoxStyle.OkOnly, "生产线退回 - 标签制作")
            Return
        End If

        ' The item picker is opened in production-line-return mode and given only the chosen work
        ' centre's ID.
        Dim Frm As New frmTouchSelectItem(enTouchSelectItem.生产线退回, {WC.IDValue})
        If Frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            IV = Frm.Selected_IV
            txtItem_ID.Text = IV.f_Item_ID
            txtIV_ID.Text = IV.f_IV_ID
            txtItem_Name.Text = IV.objItem_ID.f_Item_Name
            txtItemSpec.Text = IV.objItem_ID.f_Item_Spec2
            txtDrawNo.Text = IV.objItem_ID.f_Item_DrawNo
            txtVer.Text = IV.f_Item_Version
        End If

    End Sub

    Private Sub SelectLotID_Click(sender As System.Object, e As System.EventArgs) Handles SelectLotID.Click
        ' The button silently does nothing until both a work centre and an item version are
        ' chosen.
        If WC Is Nothing Or IV Is Nothing Then Return

        Dim frm As New ERP.frmSelectAnything
        frm.Text = "选择批次号"

        ' Candidate lots are the latest 20 lot IDs issued to this line for this item, plus the
        ' latest 20 from return-from-line scans; Union drops duplicates, and the outer query keeps
        ' the 10 with the newest lot date.
        Dim Str1 = "Select LotID From (Select Top 20 LotID From Mpiwc_iss Where WC_ID=" & WC.f_WC_ID & " And IV_ID=" & IV.f_IV_ID & " Order By LotID Desc) As A1 "
        Dim Str2 = "Select LotID From (Select Top 20 LotID  From PartScanOut  Where Ac_Title_ID =" & enTitle.生产线返回 & " And Entity_ID=" & WC.f_WC_ID & " And IV_ID=" & IV.f_IV_ID & " Order By LotID Desc) As A2 "

        Dim STR As String = ""
        STR = "Select Top 10 Lot.LotID, Lot.LotNo As 批次号, Lot.LotDate As 批次日期 From Lot " & _
            " Inner Join (" & Str1 & " Union " & Str2 & ") As X On X.LotID=Lot.LotID " & _
            " Order By Lot.LotDate Desc, Lot.LotID "
        frm.Dgv.DataSource = DC.GetTable(STR, True)

        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The LotID column is read from the chosen row to load the full lot record.
            Dim LID As Long = CLng(frm.dgvItem.CurrentRow.Cells("LotID").Value)
            LotX = New ERP.t_Lot(LID)
            txtLotDate.Text = LotX.f_LotDate
            txtLotNO.Text = LotX.f_LotNo
        End If

    End Sub

    Private Sub btnGenerateSMLI_Click(sender As System.Object, e As System.EventArgs) Handles btnGenerateSMLI.Click
        If Check_Input() = False Then Return

        Dim WCCase As ERP.t_DS_Item_Income_Case.enWSS_Case = ERP.t_DS_Item_Income_Case.enWSS_Case.生产线退回
        Dim BoxStyle As ERP.t_Item_Box_Style.enBox_Style = ERP.t_Item_Box_Style.enBox_Style.标准箱
        Dim Qty As Decimal = CDec(txtQty.Text)

        ' One box is described: for a quantity of 12.5 the list becomes [(1, 12.5)].
        Dim N As Integer = 1
        Dim NQs As New List(Of Tuple(Of Integer, Decimal))
        Dim NQ1 As New Tuple(Of Integer, Decimal)(1, Qty)
        NQs.Add(NQ1)

        Dim Note As String = "生产线退回"

        ' A Nothing result means the insert failed, so the form stays open and nothing else is
        ' written.
        Dim P = ERP.t_Supplier_Manu_Lot.op_Insert_Supplier_Manu_Lot(WCCase, IV.f_Item_ID, IV.f_IV_ID, LotX.f_LotNo, DC.Get_Db_Today, BoxStyle, 0, 0, 0, 0, "无标准计量", Qty, N, NQs, Note, WC)
        If P IsNot Nothing Then
            Dim SML As ERP.t_Supplier_Manu_Lot = P.OP_Result_Object
            Dim DT1 As DataTable = DC.GetTable("Select SMLI_ID From Supplier_Manu_Lot_Item Where SML_ID=" & SML.f_SML_ID, True)
            Dim SMLIIDs As New List(Of Long)
            ' Only the first item row of the new lot is linked; with no rows the list stays empty.
            If DT1.Rows.Count Then SMLIIDs.Add(CLng(DT1.Rows(0)("SMLI_ID")))

            Dim DIID = ERP.t_DS_Item_Income.op_Insert_Supplier_Income_Box(RALDATEC.ID, theBu.ID, 0, IV.f_Item_ID, IV.f_IV_ID, DC.Get_Db_Today, LotX.f_LotNo, LotX.f_LotNo, "无标准计量", "", 1, Qty, SMLIIDs, New List(Of Long), New List(Of Long), Note, WCCase, Nothing, Nothing, Nothing, WC, LotX)
            SML.f_DII_ID = DIID
            SML.Update_DirtyCols() '更新DII_ID

            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Fails without any message; a quantity of "0" or "abc" is rejected as well as any missing
    ''' selection.
    ''' </summary>
    Private Function Check_Input() As Boolean

        If WC Is Nothing Then Return False
        If IV Is Nothing Then Return False
        If LotX Is Nothing Then Return False

        If Not IsNumeric(txtQty.Text) OrElse CDec(txtQty.Text) <= 0 Then Return False

        Return True

    End Function

End Class
