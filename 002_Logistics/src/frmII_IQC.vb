' Records the incoming-inspection result for one item-income record and writes it back to that
' same record. The constructor fills the embedded control and the form fields, either with the
' current user and database time or with a report that was committed earlier. btnOk_Click checks
' the sample quantity and stamps the commit details only on the first submission. It sets the
' disposition from the pass/fail choice, and Update_Income_Check_Info copies the inspector,
' remark, time and verdict before Update_DirtyCols saves. The CheckedChanged handlers only
' recolour the panel to match the verdict.
Imports System.Data.SqlClient
Imports DataControl.DC
Imports DataControl.Pub
Imports DataControl.AA

Public Class frmII_IQC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used, and in that case OK does nothing.
    ''' </summary>
    Dim theII As ERP.t_DS_Item_Income

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal II As ERP.t_DS_Item_Income)
        Me.New()
        Me.theII = II
        UcII.II = II
        UcII.Ini()
        '加载默认数据
        txtCheckMan.Text = ERP.ERP_RALDATEC.theRole.HR_Name
        dtpCheckDoneTime.Value = Get_Db_Now_ByLocal()

        txtDSII.Enabled = False

        ' Shows the saved inspector, time, remark and verdict. The sample quantity is not
        ' reloaded.
        If II.f_Income_Check_Report_Commited Then
            txtCheckMan.Text = II.f_Income_Check_Man_HR_Name
            dtpCheckDoneTime.Value = II.f_Income_Check_Report_Done_Time
            txtRemark.Text = II.f_Income_Check_Report_Commited_Remark
            ' When the saved result is not good, Fail is selected, so a reopened report always
            ' shows one of the two verdicts.
            If II.f_Income_Check_Result_Good Then
                rbPass.Checked = II.f_Income_Check_Result_Good
            Else
                rbFail.Checked = True
            End If
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim DS_Income As ERP.t_DS_Item_Income

        DS_Income = Me.theII

        If DS_Income IsNot Nothing Then
            '验证输入
            If txtSampleQty.Text.Trim = "" OrElse IsNumeric(txtSampleQty.Text) = False Then
                MsgBox("请输入抽样数量", MsgBoxStyle.Information, "来料检验")
                Return
            End If

            Dim QtySample As Decimal = CDec(txtSampleQty.Text)
            ' Commit author and commit time are set only on the first submission; resubmitting
            ' keeps the original committer.
            If Not DS_Income.f_Income_Check_Report_Commited Then
                DS_Income.f_Income_Check_Report_Commited = 1
                DS_Income.f_Income_Check_Report_Commited_By_Who = ERP.ERP_RALDATEC.theRole.HR_ID
                DS_Income.f_Income_Check_Report_Commited_By_Who_Name = ERP.ERP_RALDATEC.theRole.HR_Name
                DS_Income.f_Income_Check_Report_Commited_Time = Get_Db_Now()
                '设置抽样数量
                DS_Income.f_Income_Check_Report_Sample_Qty = QtySample

                ' If neither option is checked, f_DIS_ID keeps its previous value.
                If rbPass.Checked Then DS_Income.f_DIS_ID = ERP.enuDegree.Standard
                If rbFail.Checked Then DS_Income.f_DIS_ID = ERP.enuDegree.Unacceptable_NG_Outside_Order


                Call Update_Income_Check_Info(DS_Income)
                DS_Income.Update_DirtyCols()
                ' Setting DialogResult closes the modal form; after a validation failure the form
                ' stays open.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                '设置抽样数量
                DS_Income.f_Income_Check_Report_Sample_Qty = QtySample

                Call Update_Income_Check_Info(DS_Income)

                If rbPass.Checked Then DS_Income.f_DIS_ID = ERP.enuDegree.Standard
                If rbFail.Checked Then DS_Income.f_DIS_ID = ERP.enuDegree.Unacceptable_NG_Outside_Order

                DS_Income.Update_DirtyCols()
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub

    Private Sub Update_Income_Check_Info(ByVal DSSII As ERP.t_DS_Item_Income)
        Dim Who_name As String = txtCheckMan.Text.Trim
        ' The ID is looked up from whatever name is typed, so editing the name changes both stored
        ' fields.
        DSSII.f_Income_Check_Man_HR_ID = HR_Convert_Name_To_ID(Who_name, False)
        DSSII.f_Income_Check_Man_HR_Name = Who_name
        DSSII.f_Income_Check_Report_Commited_Remark = txtRemark.Text
        ' Stored as text in the picker's custom format, not as a DateTime.
        DSSII.f_Income_Check_Report_Done_Time = Format(dtpCheckDoneTime.Value, dtpCheckDoneTime.CustomFormat)
        DSSII.f_Income_Check_Result_Good = DSSII.Get_Check_Result_Good(rbPass.Checked, rbFail.Checked)
        DSSII.f_Income_Check_Result_Good_Description = DSSII.Get_Check_Result_Good_Description(rbPass.Checked, rbFail.Checked)
        ' 检验不过立即生产异常，需要评审
        DSSII.f_Tech_NGReview_Need = rbFail.Checked
    End Sub

    Private Sub rbPass_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPass.CheckedChanged
        ' CheckedChanged also fires when a button is cleared; only the button that becomes checked
        ' recolours, so the pair never overwrite each other.
        If rbPass.Checked Then
            lbl_Op.BackColor = Color.DarkGreen
            picScanner.BackColor = Color.DarkGreen
            SplitContainer2.Panel2.BackColor = Color.DarkGreen
        End If
    End Sub

    Private Sub rbFail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFail.CheckedChanged
        If rbFail.Checked Then
            lbl_Op.BackColor = Color.DarkRed
            picScanner.BackColor = Color.DarkRed
            SplitContainer2.Panel2.BackColor = Color.DarkRed
        End If
    End Sub
End Class
