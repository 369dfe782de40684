' Declares class frmSOSheet_Out with no members, importing the C1FlexGrid namespace.
Imports C1.Win.C1FlexGrid
Public Class frmSOSheet_Out

End Class
