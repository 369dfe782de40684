' Records a technical review decision for a nonconforming incoming item. The constructor loads the
' item into UcII and defaults the editor to the current role's name and the time to the database's
' local now. For an item already reviewed, it restores the saved decision instead. On OK, the
' chosen handling option sets f_DIS_ID and the review fields, then the changed columns are saved.
Imports DataControl

Public Class frmII_NG_Review
    Private theII As ERP.t_DS_Item_Income
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

    End Sub
    Public Sub New(ByVal II As ERP.t_DS_Item_Income)
        ' Chains to the parameterless constructor so the designer's controls exist before they are
        ' filled.
        Me.New()
        theII = II
        UcII.II = II
        UcII.Ini()
        txtEditor.Text = ERP.ERP_RALDATEC.theRole.HR_Name
        dtpDoneTime.Value = DC.Get_Db_Now_ByLocal

        txtDSII.Enabled = False
        ' Stored editor, time, remark and handling way replace the defaults, so the earlier
        ' decision is shown.
        If II.f_Tech_NGReview_Done Then
            txtEditor.Text = II.f_Tech_NGReview_Done_By_Who_Name
            dtpDoneTime.Value = II.f_Tech_NGReview_Done_OP_Time
            txtRemark.Text = II.f_Tech_NGReview_Remark
            Select Case II.f_Tech_NGReview_NG_Handle_Way
                Case ERP.t_DS_Sample_Item_Income.NG_Handle.Rework
                    rbRework.Checked = True
                Case ERP.t_DS_Sample_Item_Income.NG_Handle.Scrap
                    rbScrap.Checked = True
                Case ERP.t_DS_Sample_Item_Income.NG_Handle.NG_Accept
                    rbNGAccept.Checked = True
                Case ERP.t_DS_Sample_Item_Income.NG_Handle.[Return]
                    rbReturn.Checked = True
            End Select
        End If

    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' A form built with the parameterless constructor has no item, so OK does nothing and the
        ' dialog stays open.
        If theII Is Nothing Then Exit Sub
        ' If no option is selected, f_DIS_ID keeps its current value.
        If rbNGAccept.Checked Then
            theII.f_DIS_ID = 8
        End If
        If rbRework.Checked Then
            theII.f_DIS_ID = 4
            theII.f_DII_Rework_Require = True


        End If
        If rbReturn.Checked Or rbScrap.Checked Then
            theII.f_DIS_ID = 11
        End If

        ' The reviewer and operation time are stamped only on the first review; later saves keep
        ' that reviewer but rewrite the done time, remark and handling way.
        If theII.f_Tech_NGReview_Done = False Then
            theII.f_Tech_NGReview_Done = True
            theII.f_Tech_NGReview_Done_By_Who = ERP.ERP_RALDATEC.theRole.HR_ID
            theII.f_Tech_NGReview_Done_By_Who_Name = ERP.ERP_RALDATEC.theRole.HR_Name
            theII.f_Tech_NGReview_Done_OP_Time = DC.Get_Db_Now_ByLocal
            Update_Income_Check_Info(theII)
        Else
            Update_Income_Check_Info(theII)
        End If
        ' Runs only after every field above is assigned, then closes the dialog with OK.
        theII.Update_DirtyCols()
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Update_Income_Check_Info(ByVal DSSII As ERP.t_DS_Item_Income)
        ' The done time is stored as text in the picker's own custom display format.
        DSSII.f_Tech_NGReview_Done_Time = Format(dtpDoneTime.Value, dtpDoneTime.CustomFormat)
        DSSII.f_Tech_NGReview_Remark = txtRemark.Text
        DSSII.f_Tech_NGReview_NG_Handle_Way = DSSII.Get_NG_Handle_Way(rbNGAccept.Checked, rbRework.Checked, rbReturn.Checked, rbScrap.Checked)
        DSSII.f_Tech_NGReview_NG_Handle_Way_Description = DSSII.Get_NG_Handle_Way_Description(rbNGAccept.Checked, rbRework.Checked, rbReturn.Checked, rbScrap.Checked)

    End Sub

End Class
