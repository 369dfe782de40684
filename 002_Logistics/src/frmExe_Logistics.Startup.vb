' Startup half of the form: the constructor checks the module version, binds controls, loads this
' month's processing list, then fills fgOnWay through the on-way expiry query.
#Region "Import"
Imports ERP
#End Region

Partial Public Class frmExe_Logistics
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Khai báo"
    Private MyRole As t_DS_Item_Income.Logis_Role = t_DS_Item_Income.Logis_Role.SHBWH
    Private theM As New t_DS_Item_Income_Manifest
#End Region

    Friend WithEvents txtSHBContactTel As System.Windows.Forms.TextBox
    Friend WithEvents txtSHBContact As System.Windows.Forms.TextBox

    Sub New()
        InitializeComponent()
        With Me
            t_ERP_Module.Check_Ver(.EM_ID, .EMV_ID)
            Bind_Control_DSIM()
            LoadProcessingDII(ERP.DateOption.This_Month, "")
            ' 60 is the day threshold handed to Query_OnWay_Expire.
            Check_OnWay_Expire(60)
        End With
    End Sub
    ' kiểm tra DSIM On Way quá M_days chưa nhận
    Public Sub Check_OnWay_Expire(ByVal Days As Integer)
        Query_OnWay_Expire(fgOnWay, Days)
    End Sub
    Public Sub Ini_Out()
        ' Opens the form on the rtOuterWork tab instead of the default tab.
        cbbItemIncome.SelectedTab = rtOuterWork
    End Sub

End Class
