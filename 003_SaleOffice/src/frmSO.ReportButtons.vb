Imports C1.Win.C1Ribbon

''' <summary>
''' The two monthly-report buttons of the 销售报表 › 报表 group: 生成外库月报 opens frmGenerateSOMR
''' (btnGenerateReport_Click) and 加载外库月报 shows the latest saved report in fgMR
''' (btnLoad_InvMR_Click).
''' </summary>
Partial Public Class frmSO

    Friend WithEvents rbGenerateSOMR As RibbonButton
    Friend WithEvents rbLoad_InvMR As RibbonButton

    ''' <summary>
    ''' Puts the buttons at the end of the 报表 group when the window loads.
    ''' </summary>
    Private Sub Add_MR_Buttons(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        rbGenerateSOMR = New RibbonButton With {.Name = "rbGenerateSOMR", .Text = "生成外库月报"}
        rbLoad_InvMR = New RibbonButton With {.Name = "rbLoad_InvMR", .Text = "加载外库月报"}
        RibbonGroup9.Items.Add(New RibbonSeparator)
        RibbonGroup9.Items.Add(rbGenerateSOMR)
        RibbonGroup9.Items.Add(rbLoad_InvMR)
    End Sub

End Class
