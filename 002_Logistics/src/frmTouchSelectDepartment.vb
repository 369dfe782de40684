''' <summary>
''' A touch dialog that picks a department by tapping tiles. The user first taps a company, then its
''' root org nodes, then deeper levels, until a leaf node or a node's own tile is chosen. Company
''' tiles carry an ERP.Company in Tag. Drill-down tiles carry a t_Org, and the one tile that picks
''' the current node carries a t_Department; Tile_Department_Click branches on that Tag type.
''' Setting DialogResult to OK closes the dialog with Selected_Department filled, and tapping
''' TileSelect_Company returns to the company list.
''' </summary>
Public Class frmTouchSelectDepartment
    ''' <summary>
    ''' Set only just before DialogResult becomes OK; otherwise it stays Nothing.
    ''' </summary>
    Public Property Selected_Department As ERP.t_Department
    Public Sub New()
        InitializeComponent()
        LoadCompanys()
    End Sub
    Private Sub LoadCompanys()
        gpCompanys.Visible = True
        gpDepartments.Visible = False

        gpCompanys.Tiles.Clear()
        ' Companys is 1-based; disabled companies get no tile.
        For i As Integer = 1 To ERP.ERP_SHB.SHBGroup.Companys.Count
            Dim Company As ERP.Company = ERP.ERP_SHB.SHBGroup.Companys(i)
            If Company.Company_Enabled = False Then Continue For
            Dim Tile As New C1.Win.C1Tile.Tile
            Tile.Text = Company.ChineseName
            Tile.Tag = Company
            gpCompanys.Tiles.Add(Tile)
            Tile.HorizontalSize = 2
            Tile.Template = tempCompany
            Tile.Symbol = C1.Win.C1Tile.TileSymbol.OfficeOrgChart
            ' The tiles were cleared above, so each reload builds a new set with fresh handlers.
            AddHandler Tile.Click, AddressOf Tile_Company_Click
        Next
    End Sub
    Private Sub Tile_Company_Click(sender As Object, e As EventArgs)
        Dim Tile As C1.Win.C1Tile.Tile = sender
        Dim Company As ERP.Company = Tile.Tag
        ' TileSelect_Company remembers the choice, and tapping it goes back to the company list.
        TileSelect_Company.Tag = Tile.Tag
        TileSelect_Company.Text = Tile.Text
        ' Changing the shared current company is a side effect of tapping, and happens before the
        ' query runs.
        ERP.ERP_SHB.SHB = Company

        ' PID=0 picks the root nodes of this company's org tree. The join puts org and department
        ' columns in one row, so both t_Org and t_Department are built from it.
        Dim dt As DataTable = DataControl.DC.GetTable("Select * From Org  Inner Join Department On Department.Department_ID=CID Where PID=0 And Org.Company_ID=" & Company.ID & " Order By OrderID ", True)
        gpDepartments.Tiles.Clear()
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim r As DataRow = dt.Rows(i)
            Dim t As New ERP.t_Org(r)
            Dim tt As New ERP.t_Department(r)
            Dim tileDept As New C1.Win.C1Tile.Tile
            tileDept.Tag = t
            tileDept.Text = tt.f_Department_Name
            tileDept.Symbol = C1.Win.C1Tile.TileSymbol.OfficePeople
            tileDept.Template = tempDepartment
            gpDepartments.Tiles.Add(tileDept)
            AddHandler tileDept.Click, AddressOf Tile_Department_Click
        Next
        gpCompanys.Visible = False
        gpDepartments.Visible = True
    End Sub
    Private Sub Tile_Department_Click(sender As Object, e As EventArgs)
        Dim tile As C1.Win.C1Tile.Tile = sender
        ' For an org tile, its visible children (Hide=0) are queried. With no children the node is
        ' a leaf, and its CID department is returned at once.
        If TypeOf tile.Tag Is ERP.t_Org Then
            Dim C As ERP.t_Org = tile.Tag
            Dim dt As DataTable = DataControl.DC.GetTable("Select * From Org  Inner Join Department On Department.Department_ID=CID  Where PID=" & C.f_CID & " And Org.Company_ID=" & C.f_Company_ID & " And Hide=0 Order By OrderID ", True)
            If dt.Rows.Count = 0 Then
                Dim CC As New ERP.t_Department(C.f_CID)
                Me.Selected_Department = CC
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                Load_Org(C, dt)
            End If
        End If
        ' Only the header tile from Load_Org carries a t_Department, so the user picks the current
        ' node itself instead of drilling further.
        If TypeOf tile.Tag Is ERP.t_Department Then
            Dim Company As ERP.Company = TileSelect_Company.Tag
            Dim D As ERP.t_Department = tile.Tag
            Me.Selected_Department = D
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub Load_Org(C As ERP.t_Org, dt As DataTable)
        Dim Company As ERP.Company = TileSelect_Company.Tag
        gpDepartments.Tiles.Clear()
        ' A double-size tile for the current node is added only when its CID is positive. For
        ' example, a node with CID 12 and three visible children shows four tiles: department 12,
        ' then three child tiles.
        If C.f_CID > 0 Then
            Dim D As New ERP.t_Department(C.f_CID)
            Dim tile As New C1.Win.C1Tile.Tile
            tile.Tag = D
            tile.Text = D.f_Department_Name
            tile.HorizontalSize = 2
            tile.VerticalSize = 2
            tile.Template = tempDepartment
            tile.Symbol = C1.Win.C1Tile.TileSymbol.OfficePeople
            gpDepartments.Tiles.Add(tile)
            AddHandler tile.Click, AddressOf Tile_Department_Click

        End If
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim r As DataRow = dt.Rows(i)
            Dim t As New ERP.t_Org(r)
            Dim tt As New ERP.t_Department(r)
            Dim tile As New C1.Win.C1Tile.Tile
            tile.Tag = t
            tile.Text = tt.f_Department_Name
            tile.Symbol = C1.Win.C1Tile.TileSymbol.OfficePeople
            gpDepartments.Tiles.Add(tile)
            tile.Template = tempDepartment
            AddHandler tile.Click, AddressOf Tile_Department_Click
        Next
        gpCompanys.Visible = False
        gpDepartments.Visible = True
    End Sub
    Private Sub TileSelect_Company_Click(sender As Object, e As EventArgs) Handles TileSelect_Company.Click
        LoadCompanys()
    End Sub
End Class
