Imports ERP

''' <summary>
''' Registers by hand an incoming-goods record (DS_Item_Income) of one way of coming in (WSS_Case:
''' returned rework, outside goods, ...) for the signed-in user's business unit, or corrects one
''' such record. The record waits for the receiving point (waitIncomeN) and counts as entered by
''' the signed-in user; entered in the sender's or supplier's role it counts as sent by the
''' supplier. OK saves it.
''' </summary>
Public Class frmItemIncoming

    Protected DII As t_DS_Item_Income
    Private WSS_Case As t_DS_Item_Income_Case.enWSS_Case
    Private Role As t_DS_Item_Income.Logis_Role = t_DS_Item_Income.Logis_Role.Logistics

    ''' <summary>A new record of the way of coming in xCase, entered in the role xRole.</summary>
    Public Sub New(ByVal xRole As t_DS_Item_Income.Logis_Role, ByVal xCase As t_DS_Item_Income_Case.enWSS_Case)
        InitializeComponent()
        Role = xRole
        WSS_Case = xCase
        DII = New t_DS_Item_Income
        Me.Text = "登记来料 - " & [Enum].GetName(GetType(t_DS_Item_Income_Case.enWSS_Case), xCase)
        dtpDate.Value = Today
        txtPackageQty.Text = "1"
        If ERP_RALDATEC.theBu IsNot Nothing AndAlso ERP_RALDATEC.theBu.ID_Supplier > 0 Then
            txtSupplier.Text = ERP_RALDATEC.theBu.ID_Supplier
            Show_Supplier()
        End If
    End Sub

    ''' <summary>Corrects the record xDII, registered as way of coming in xCase.</summary>
    Public Sub New(ByVal xDII As t_DS_Item_Income, ByVal xCase As t_DS_Item_Income_Case.enWSS_Case)
        InitializeComponent()
        DII = xDII
        WSS_Case = xCase
        Me.Text = "修改来料 DII" & xDII.IDValue
        txtItem.Text = xDII.f_Item_ID
        Show_Item(xDII.f_IV_ID)
        txtSupplier.Text = xDII.f_Supplier_ID
        lblSupplierName.Text = xDII.f_Supplier_Name
        txtLotNo.Text = xDII.f_DII_LotNo
        txtQty.Text = DataControl.DC.FormatDot4(xDII.f_DII_Qty)
        txtUnit.Text = xDII.f_DII_Unit
        txtPackageQty.Text = DataControl.DC.FormatDot4(xDII.f_DII_Package_Qty)
        dtpDate.Value = If(xDII.f_DII_Date = Nothing, Today, xDII.f_DII_Date)
    End Sub

    Private Sub txtItem_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtItem.Leave
        Show_Item(0)
    End Sub

    Private Sub txtSupplier_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSupplier.Leave
        Show_Supplier()
    End Sub

    ''' <summary>
    ''' Shows the item named by its Item_ID and lists its versions (the latest first, or IV_ID
    ''' when it is one of them); the unit comes from the item when none is typed.
    ''' </summary>
    Private Sub Show_Item(ByVal IV_ID As Integer)
        lblItemName.Text = ""
        cbVersion.Items.Clear()
        If Not IsNumeric(txtItem.Text.Trim) Then Exit Sub
        Dim Item As New t_Item(CLng(txtItem.Text.Trim))
        If Item.IDValue <= 0 Then
            lblItemName.Text = "无此物料"
            Exit Sub
        End If
        lblItemName.Text = Item.f_Item & " " & Item.f_Item_Name
        If txtUnit.Text.Trim = "" Then txtUnit.Text = DataControl.DC.NotNull(Item.f_Item_Unit)
        Dim dt As DataTable = New t_Item_Version().SmartQuery("IV_ID,Item_Version", "Item_ID", Item.IDValue)
        Dim Rows = dt.Select("", "IV_ID Desc")
        For Each dr As DataRow In Rows
            cbVersion.Items.Add(New Version_Item(CInt(dr("IV_ID")), DataControl.DC.NotNull(dr("Item_Version"))))
        Next
        If cbVersion.Items.Count = 0 Then Exit Sub
        cbVersion.SelectedIndex = 0
        For i As Integer = 0 To cbVersion.Items.Count - 1
            If CType(cbVersion.Items(i), Version_Item).IV_ID = IV_ID Then cbVersion.SelectedIndex = i
        Next
    End Sub

    Private Sub Show_Supplier()
        lblSupplierName.Text = ""
        If Not IsNumeric(txtSupplier.Text.Trim) Then Exit Sub
        Dim S As New t_Supplier(CLng(txtSupplier.Text.Trim))
        lblSupplierName.Text = If(S.IDValue > 0, S.f_Name, "无此供应商")
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Show_Item(If(cbVersion.SelectedItem Is Nothing, 0, CType(cbVersion.SelectedItem, Version_Item).IV_ID))
        If cbVersion.SelectedItem Is Nothing Then
            MsgBox("请输入有效的物料（Item_ID）。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If Not IsNumeric(txtQty.Text) OrElse CDec(txtQty.Text) <= 0 Then
            MsgBox("请输入数量。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If Not IsNumeric(txtPackageQty.Text) OrElse CDec(txtPackageQty.Text) <= 0 Then
            MsgBox("请输入件数。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Show_Supplier()

        Dim Qty As Decimal = CDec(txtQty.Text)
        Dim Packages As Decimal = CDec(txtPackageQty.Text)
        DII.f_Item_ID = CInt(txtItem.Text.Trim)
        DII.f_IV_ID = CType(cbVersion.SelectedItem, Version_Item).IV_ID
        DII.f_Supplier_ID = If(IsNumeric(txtSupplier.Text.Trim), CInt(txtSupplier.Text.Trim), 0)
        DII.f_Supplier_Name = lblSupplierName.Text
        DII.f_DII_LotNo = txtLotNo.Text.Trim
        DII.f_DII_Qty = Qty
        DII.f_DII_Unit = txtUnit.Text.Trim
        DII.f_DII_Package_Qty = Packages
        DII.f_DII_SingleQty = Math.Ceiling(Qty / Packages)
        DII.f_DII_Date = dtpDate.Value.Date

        If DII.IDValue > 0 Then
            DII.Update()
        Else
            DII.f_Bu_ID = ERP_RALDATEC.theBu.ID
            DII.f_Company_ID = ERP_RALDATEC.theBu.Company.ID
            DII.WSS_Case = WSS_Case
            DII.DII_Status = t_DS_Item_Income_Status.enDII_Status.waitIncomeN
            DII.f_DII_Commited_By_Who = ERP_RALDATEC.theRole.HR_ID
            DII.f_DII_Commited_BySupplier = (Role = t_DS_Item_Income.Logis_Role.Sender OrElse Role = t_DS_Item_Income.Logis_Role.供应商)
            DII.f_Deleted = False
            DII.Insert()
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>A version in the list: shows its name, keeps its IV_ID.</summary>
    Private Class Version_Item
        Public ReadOnly IV_ID As Integer
        Private ReadOnly Name As String
        Public Sub New(ByVal xIV_ID As Integer, ByVal xName As String)
            IV_ID = xIV_ID
            Name = xName
        End Sub
        Public Overrides Function ToString() As String
            Return IV_ID & " " & Name
        End Function
    End Class

End Class
