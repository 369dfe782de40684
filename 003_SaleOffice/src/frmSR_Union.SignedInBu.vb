''' <summary>
''' Rest of frmSR_Union.
''' </summary>
Partial Public Class frmSR_Union

    ''' <summary>
    ''' The business unit signed in (ERP_RALDATEC.theBu). The report classes this form imports have
    ''' a theBu of their own, so the form names the signed-in one here.
    ''' </summary>
    Private ReadOnly Property theBu As ERP.Bu
        Get
            Return ERP.ERP_RALDATEC.theBu
        End Get
    End Property

End Class
