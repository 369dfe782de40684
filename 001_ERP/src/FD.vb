''' <summary>
''' Type of ERP_RALDATEC.PDT, made once when the class loads and kept for the session. No member of
''' it is read by the programs.
''' </summary>
Public Class FD
End Class
