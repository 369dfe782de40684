''' <summary>
''' Raised when a program module may not run (t_ERP_Module.Check_Ver refuses its version). The
''' user has been told already, so the sign-in form catches it without a further message.
''' </summary>
Public Class Module_Exception
    Inherits Exception
    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class
