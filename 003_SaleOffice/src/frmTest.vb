''' <summary>
''' Form holds only a C1SuperTooltip component and defines no handlers.
''' </summary>
Public Class frmTest


    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
End Class
