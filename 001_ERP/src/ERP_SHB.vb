''' <summary>
''' The session holder under the name most of the programs use: the same shared members as
''' ERP_RALDATEC (SHB is RALDATEC, SHBGroup is RALDATECGroup), so one holder serves every caller.
''' </summary>
Public Class ERP_SHB
    Inherits ERP_RALDATEC
End Class
