' Touch dialog for choosing a work center in two steps. Load_WC_Groups shows one tile per
' work-center list of the current business unit. Clicking a list tile calls Load_WC_List, which
' swaps the view to that list's work centers. Clicking a work-center tile sets Selected_WC and
' ends the dialog with OK. TileSelect_WC_List returns to the list view.
Imports ERP
Imports ERP.ERP_RALDATEC

Public Class frmTouchSelectWC

    Public Sub New()
        InitializeComponent()
        Load_WC_Groups()
    End Sub

    Private _Selected_WC As t_P_WC
    Public Property Selected_WC() As t_P_WC
        Get
            Return _Selected_WC
        End Get
        Set(ByVal value As t_P_WC)
            _Selected_WC = value
        End Set
    End Property


    Private Sub Load_WC_Groups()
        ' Both panels are cleared and the list panel is shown first, so a reload from
        ' TileSelect_WC_List starts from a clean list view.
        Me.gpWC_Group.Tiles.Clear()
        Me.gpWC.Tiles.Clear()
        Me.gpWC_Group.Visible = True
        Me.gpWC.Visible = False
        ' Ac_Type 1 or 2 maps to a label and any other value gives an empty label; ordering by
        ' that label keeps tiles of the same type together.
        Dim sql As String = "Select  Case When Ac_Type=1 Then '部件' When Ac_Type=2 Then '成品' Else '' End As 类型,  WC_List.*  From WC_List Where Bu_ID=" & theBu.ID & " Order By (Case When Ac_Type=1 Then '部件' When Ac_Type=2 Then '成品' Else '' End) "
        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim s1 As String = CStr(dt.Rows(i)("类型"))
            Dim L As New t_WC_List(dt.Rows(i))
            Dim tile As New C1.Win.C1Tile.Tile
            tile.Template = tempRole
            tile.Text = s1 & vbCrLf & L.f_ListName
            tile.HorizontalSize = 1
            tile.Symbol = C1.Win.C1Tile.TileSymbol.Dot3Horizontal
            ' The tile's Tag carries the list object to Tile_WC_Group_Click.
            tile.Tag = L
            Me.gpWC_Group.Tiles.Add(tile)
            AddHandler tile.Click, AddressOf Tile_WC_Group_Click
        Next

    End Sub

    Private Sub Tile_WC_Group_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tile As C1.Win.C1Tile.Tile = sender
        Dim WL As t_WC_List = tile.Tag
        ' The selector tile keeps the chosen list and its caption while the work centers are
        ' shown.
        Me.TileSelect_WC_List.Tag = WL
        Me.TileSelect_WC_List.Text = tile.Text
        Load_WC_List(WL)
    End Sub

    Private Sub Load_WC_List(ByVal WCL As t_WC_List)
        Me.gpWC.Tiles.Clear()
        Me.gpWC_Group.Visible = False
        Me.gpWC.Visible = True
        ' The join puts item and work-center columns in one row, so both objects are built from
        ' the same DataRow, ordered by List_No.
        Dim sql As String = "Select Wi.*, C.* From WC_List_Item As Wi " & _
                            " Inner Join P_WC As C On Wi.Wc_ID=C.WC_ID " & _
                             " Where Wi.LID=" & WCL.f_LID & " Order By Wi.List_No "
        Dim dt As DataTable = DataControl.DC.GetTable(sql, True)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(i)
            Dim Li As New t_WC_List_Item(dr)
            Dim WC As New t_P_WC(dr)
            Dim tile As New C1.Win.C1Tile.Tile
            tile.Template = tempRole
            tile.Text = WC.f_WC_Name
            tile.HorizontalSize = 1
            tile.Symbol = C1.Win.C1Tile.TileSymbol.Accept
            tile.Tag = Li
            Me.gpWC.Tiles.Add(tile)
            AddHandler tile.Click, AddressOf Tile_WC_Click
        Next
    End Sub


    Private Sub Tile_WC_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tile As C1.Win.C1Tile.Tile = sender
        Dim LI As t_WC_List_Item = tile.Tag
        ' The Tag holds only the list item, so a new t_P_WC is built from its WC_ID.
        Me.Selected_WC = New t_P_WC(CLng(LI.f_WC_ID))
        ' Setting DialogResult closes the form when it is shown modally.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub TileSelect_WC_List_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileSelect_WC_List.Click
        Load_WC_Groups()
    End Sub
End Class
