Partial Class frmSO
    Inherits System.Windows.Forms.Form

End Class
