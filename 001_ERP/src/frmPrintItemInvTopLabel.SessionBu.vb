''' <summary>
''' The rest of frmPrintItemInvTopLabel: opening it for the signed-in business unit (ERP_RALDATEC.theBu).
''' </summary>
Partial Public Class frmPrintItemInvTopLabel
    ''' <summary>The window for the stock of the signed-in business unit.</summary>
    Public Sub New()
        Me.New(ERP_RALDATEC.theBu.ID)
    End Sub
End Class
