''' <summary>
''' Scanning dialog: Enter passes the trimmed text to DeCode_MpiWc, and a non-Nothing result is
''' stored in MW and closes the form with OK.
''' </summary>
Public Class frmScanMPIWC
    Public MW As ERP.t_MPI_WC

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    ''' <summary>
    ''' Focus on show so scanned input lands in the box.
    ''' </summary>
    Private Sub frmScanMPIWC_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        txtScanMPIWC.Focus()
    End Sub

    Private Sub txtScanMPIWC_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtScanMPIWC.KeyPress
        If (e.KeyChar = Chr(13)) Then
            Dim X As String = txtScanMPIWC.Text.Trim()
            Process_Input(X)
        End If
    End Sub

    Public Sub Process_Input(ByVal X As String)
        Dim A As ERP.t_MPI_WC
        A = ERP.RaldatecBarcode.DeCode_MpiWc(X)
        ' A failed decode leaves the dialog open and MW unchanged.
        If A IsNot Nothing Then
            MW = A
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
