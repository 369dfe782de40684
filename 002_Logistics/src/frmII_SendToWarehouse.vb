' Records warehouse acceptance for one item income record. The constructor loads the record into
' UcII and prefills the fields, with the saved acceptance values if it was already committed, or
' with its quantity and warehouse manager if not. OK validates the receiver names and the
' quantity, and stamps the commit flag, current user and database time on the record. It then
' copies the form fields into the record, calls Update_DirtyCols and closes with OK.
Option Strict Off
Imports ERP_RALDATEC
Imports DataControl
Imports ERP
Imports ERP.ERP_RALDATEC

Imports C1.Win.C1FlexGrid

Public Class frmII_SendToWarehouse
    Private theII As t_DS_Item_Income
    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    Public Sub New(ByVal II As t_DS_Item_Income)
        Me.New()
        theII = II
        UcII.II = II
        UcII.Ini()

        ' Defaults to the database time; a committed record overwrites it below.
        dtpAcceptTime.Value = DC.Get_Db_Now_ByLocal()
        txtDSII.Enabled = False
        If II.f_Logis_Warehouse_Accept_Commited Then
            txtLogisQty.Text = theII.f_Logis_Warehouse_Accept_Qty
            txtWarehosueAcceptMan.Text = theII.f_Logis_Warehouse_Accept_W_Man_HR_Name
            dtpAcceptTime.Value = theII.f_Logis_Warehouse_Accept_Time
            cbAllSent.Checked = theII.f_Logis_Warehouse_All_Sent
            txtRemark.Text = theII.f_Logis_Warehouse_Accept_Remark
        Else
            txtLogisQty.Text = theII.f_DII_Qty
            txtWarehosueAcceptMan.Text = theII.f_DII_Warehouse_Manager
        End If
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The parameterless constructor leaves theII unset, so OK does nothing then.
        If theII Is Nothing Then Return
        If Check_Input() Then
            theII.f_Logis_Warehouse_Accept_Commited = True
            theII.f_Logis_Warehouse_Accept_Commited_By_Who = theRole.HR_ID
            theII.f_Logis_Warehouse_Accept_Commited_By_Who_Name = theRole.HR_Name
            theII.f_Logis_Warehouse_Accept_Commited_Time = DC.Get_Db_Now_ByLocal
            Update_Logis_Sent_To_Warehouse(theII)
            ' Called last, after every field, including the commit stamp, has been assigned.
            theII.Update_DirtyCols()
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Function Check_Input() As Boolean
        Check_Input = False
        If theII Is Nothing Then
            Return False
        End If

        Dim lst_info As List(Of t_HR) = t_HR.Convert_Names_To_HR_List(txtWarehosueAcceptMan.Text, "仓库接收人员", True, True)
        ' A missing or empty list rejects the input without showing a message here.
        If lst_info Is Nothing OrElse lst_info.Count = 0 Then
            Return False
        End If
        ' IsNumeric accepts text such as "12.5", which CSng then converts to 12.5.
        If Not IsNumeric(txtLogisQty.Text) Then
            MsgBox("数量无效")
            Return False
        End If
        Return True
    End Function
    Private Sub Update_Logis_Sent_To_Warehouse(ByVal DSSII As t_DS_Item_Income)
        ' CSng throws on empty or non-numeric quantity text; Check_Input checks the receiver
        ' name and that the quantity is numeric.
        DSSII.f_Logis_Warehouse_Accept_Qty = CSng(txtLogisQty.Text)
        DSSII.f_Logis_Warehouse_Accept_Remark = txtRemark.Text
        ' The time is stored as text in the picker's CustomFormat, so changing that property
        ' changes the stored format.
        DSSII.f_Logis_Warehouse_Accept_Time = Format(dtpAcceptTime.Value, dtpAcceptTime.CustomFormat)
        DSSII.f_Logis_Warehouse_Accept_W_Man_HR_Name = txtWarehosueAcceptMan.Text
        ' The ID is looked up from the same name text that Check_Input checked.
        DSSII.f_Logis_Warehouse_Accept_W_Man_HR_ID = AA.HR_Convert_Name_To_ID(txtWarehosueAcceptMan.Text, False)
        DSSII.f_Logis_Warehouse_All_Sent = cbAllSent.Checked
    End Sub
End Class
