''' <summary>
''' A value written into DC.Insert / DC.Update as raw SQL instead of a parameter, e.g.
''' New Exp("Getdate()") for the server's clock.
''' </summary>
Public Class Exp
    ''' <summary>The SQL expression.</summary>
    Public ReadOnly Property Sql As String

    Public Sub New(Sql As String)
        Me.Sql = Sql
    End Sub
End Class
