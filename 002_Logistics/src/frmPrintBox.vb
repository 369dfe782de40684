Public Class frmPrintBox
    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
    ''' <summary>
    ''' DL reaches ucPrint.Ini only after InitializeComponent has created ucPrint.
    ''' </summary>
    Public Sub New(ByVal DL As List(Of Long))
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        ucPrint.Ini(DL)
    End Sub
End Class
