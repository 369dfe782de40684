''' <summary>
''' Shows a table in a grid (Flex), filling the window; the caller sets Flex.DataSource.
''' </summary>
Public Class frmShowFlex
    Inherits Form

    Public ReadOnly Flex As C1.Win.C1FlexGrid.C1FlexGrid

    Public Sub New()
        Flex = New C1.Win.C1FlexGrid.C1FlexGrid
        Flex.Dock = DockStyle.Fill
        Controls.Add(Flex)
        Size = New Size(900, 500)
        StartPosition = FormStartPosition.CenterParent
    End Sub
End Class
