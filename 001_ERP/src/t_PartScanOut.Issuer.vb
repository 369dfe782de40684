''' <summary>
''' The rest of t_PartScanOut: the signed-in user (ERP_RALDATEC.theRole) who issues.
''' </summary>
Partial Public Class t_PartScanOut
    Private Sub Get_Issuer(ByRef HR_ID As Integer, ByRef HR_Name As String)
        If ERP_RALDATEC.theRole Is Nothing Then Exit Sub
        HR_ID = ERP_RALDATEC.theRole.HR_ID
        HR_Name = ERP_RALDATEC.theRole.HR_Name
    End Sub
End Class
