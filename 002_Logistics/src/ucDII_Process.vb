''' <summary>
''' The stage shapes, arrows and labels are all set in InitializeComponent.
''' </summary>
Public Class ucDII_Process

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
