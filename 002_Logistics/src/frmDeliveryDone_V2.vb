Imports ERP

''' <summary>
''' Marks one delivery (Account_Delivery) as arrived at the customer: its arrival date is saved and
''' it is marked fully arrived (Done). OK when saved.
''' </summary>
Public Class frmDeliveryDone_V2

    Private Delivery As t_Account_Delivery

    Public Sub New(ByVal Delivery_ID As Long)
        InitializeComponent()
        Delivery = New t_Account_Delivery(Delivery_ID)
        lblDelivery.Text = "发货 " & Delivery_ID & "：" & Delivery.f_TrackNo & vbCrLf &
            "发货日期：" & Delivery.f_Delivery_Date.ToShortDateString & vbCrLf & Delivery.f_CF_Address
        dtpArrive.Value = Today
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If Delivery.IDValue <= 0 Then
            MsgBox("发货记录不存在。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If dtpArrive.Value.Date < Delivery.f_Delivery_Date.Date Then
            MsgBox("到达日期不能早于发货日期。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Delivery.f_Arrive_Date = dtpArrive.Value.Date
        Delivery.Update(t_Account_Delivery.c_Arrive_Date)
        t_Account_Delivery.Ini_Delivery_Done(New List(Of Long) From {Delivery.IDValue})
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
