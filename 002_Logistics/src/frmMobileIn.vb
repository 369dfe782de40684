''' <summary>
''' Declares frmMobileIn with no members or behaviour of its own.
''' </summary>
Public Class frmMobileIn

End Class
