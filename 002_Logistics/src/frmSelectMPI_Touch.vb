' Shows a touch-screen dialog that walks the user through nested tile pages to pick a work-center
' production plan row: work-center list, then work center, then date, then plan entry. The header
' tiles TileSelect_WC_List, TileSelect_WC and TileSelectDate keep the current choice in their Tag,
' and later steps read it back from there. Each loader clears its target group, shows only that
' group, and attaches click handlers that load the next page. Choosing a plan tile stores its
' record in theMPI and closes the dialog with OK, so the caller reads theMPI afterwards.
Imports ERP
Imports DataControl
Imports C1.Win.C1Tile

Public Class frmSelectMPI_Touch
    ''' <summary>
    ''' Set only when a plan tile is clicked, so it stays Nothing if the dialog closes any other
    ''' way.
    ''' </summary>
    Private _theMPI As t_MPI_WC

    Public Property theMPI() As t_MPI_WC
        Get
            Return _theMPI
        End Get
        Set(ByVal value As t_MPI_WC)
            _theMPI = value
        End Set
    End Property

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.TileSelectDate.Text = DC.Get_Db_Today.ToShortDateString
        ' The Tag holds the Date value itself; the Text is only for display.
        Me.TileSelectDate.Tag = DC.Get_Db_Today
        Load_WC_Groups()
    End Sub
    ''' <summary>
    ''' First page. All four groups are cleared, so coming back here discards any work-center, date
    ''' and plan tiles built earlier.
    ''' </summary>
    Private Sub Load_WC_Groups()
        Me.gpWC_Group.Tiles.Clear()
        Me.gpWC.Tiles.Clear()
        Me.gpMPI.Tiles.Clear()
        Me.gpDate.Tiles.Clear()

        Me.gpWC_Group.Visible = True
        Me.gpWC.Visible = False
        Me.gpDate.Visible = False
        Me.gpMPI.Visible = False

        ' The computed type label is used both as a display column and as the sort key, so tiles
        ' come out grouped by type. Rows whose Ac_Type is neither 1 nor 2 get an empty label.
        Dim tb As DataTable = DC.GetTable("Select " _
                                          & " Case" _
                                          & " When Ac_Type=1 Then '部件'" _
                                          & " When Ac_Type=2 Then '成品'" _
                                          & " Else ''" _
                                          & " End As 类型, " _
                                          & " WC_List.* " _
                                          & " From WC_List" _
                                          & " Where Bu_ID=" & CStr(ERP_RALDATEC.theBu.ID) _
                                          & " Order By (Case" _
                                          & " When Ac_Type=1 Then '部件'" _
                                          & " When Ac_Type=2 Then '成品'" _
                                          & " Else ''" _
                                          & " End) ", True)

        For ir As Integer = 0 To tb.Rows.Count - 1
            Dim Ac_Type_Name As String = CType(tb.Rows(ir).Item("类型"), String)
            Dim WCL As New ERP.t_WC_List(tb.Rows(ir))

            Dim t As New C1.Win.C1Tile.Tile
            t.Template = Me.tempRole
            t.Text = Ac_Type_Name & vbCrLf & WCL.f_ListName
            t.HorizontalSize = 1
            t.Symbol = 260
            ' The whole list object rides in the Tag and is read back by Tile_WC_Group_Click.
            t.Tag = WCL
            Me.gpWC_Group.Tiles.Add(t)

            AddHandler t.Click, AddressOf Tile_WC_Group_Click
        Next
    End Sub
    Private Sub Tile_WC_Group_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim t As C1.Win.C1Tile.Tile = sender
        Dim WCL As ERP.t_WC_List = t.Tag

        Me.TileSelect_WC_List.Tag = WCL
        Me.TileSelect_WC_List.Text = t.Text
        ' Clearing the chosen work center makes TileSelectDate_Click ignore clicks until a work
        ' center in the new list is picked.
        Me.TileSelect_WC.Tag = Nothing

        Load_WC_List(WCL)
    End Sub
    ''' <summary>
    ''' Called both from a group tile and from the TileSelect_WC header tile, so it rebuilds the
    ''' work-center page from a list object alone.
    ''' </summary>
    Private Sub Load_WC_List(ByVal WCL As ERP.t_WC_List)
        Me.gpWC.Tiles.Clear()
        Me.gpMPI.Tiles.Clear()

        Me.gpWC_Group.Visible = False
        Me.gpWC.Visible = True
        Me.gpDate.Visible = False
        Me.gpMPI.Visible = False

        ' Each joined row carries both the list-item columns and the work-center columns, so one
        ' DataRow feeds two objects below. Order follows List_No.
        Dim tb As DataTable = DC.GetTable("Select Wi.*, C.*" _
                                          & " From WC_List_Item As Wi " _
                                          & " Inner Join P_WC As C On Wi.Wc_ID=C.WC_ID " _
                                          & " Where Wi.LID=" & WCL.f_LID _
                                          & " Order By Wi.List_No ", True)

        For ir As Integer = 0 To tb.Rows.Count - 1
            Dim DR As System.Data.DataRow = tb.Rows(ir)
            Dim WCLI As New t_WC_List_Item(DR)
            Dim WC As New t_P_WC(DR)

            Dim t As New C1.Win.C1Tile.Tile
            t.Template = Me.tempRole
            t.Text = WC.f_WC_Name
            t.HorizontalSize = 1
            t.Symbol = 224
            ' The Tag stores the list item, not the work center; LoadMPIWC_Plan later reads
            ' f_WC_ID from it.
            t.Tag = WCLI
            Me.gpWC.Tiles.Add(t)

            AddHandler t.Click, AddressOf Tile_WC_Click
        Next
    End Sub
    Private Sub Tile_WC_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim t As C1.Win.C1Tile.Tile = CType(sender, C1.Win.C1Tile.Tile)
        Dim WCLI As t_WC_List_Item = t.Tag

        Me.TileSelect_WC.Text = t.Text
        Me.TileSelect_WC.Tag = WCLI

        Me.gpMPI.Tiles.Clear()

        ' With the today box checked, the date page is skipped and the plans load straight away
        ' for the database's current day.
        If cbToday.Checked Then
            Me.TileSelectDate.Text = DC.Db_Today.ToShortDateString
            Me.TileSelectDate.Tag = DC.Db_Today
            LoadMPIWC_Plan(DC.Db_Today)
        Else
            Load_Dates()
        End If
    End Sub
    Private Sub TileSelect_WC_List_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileSelect_WC_List.Click
        Me.Load_WC_Groups()
    End Sub
    ''' <summary>
    ''' Builds nine tiles, from four days before the database's today through four days after. For
    ''' id = 0 the date equals today and gets the marked label.
    ''' </summary>
    Private Sub Load_Dates()
        Me.gpDate.Tiles.Clear()

        Me.gpWC.Visible = False
        Me.gpWC_Group.Visible = False
        Me.gpMPI.Visible = False
        Me.gpDate.Visible = True

        Dim D_Today As DateTime = DC.Get_Db_Today

        For id As Integer = -4 To 4
            Dim D1 As Date = DateAdd(DateInterval.Day, id, D_Today)

            Dim t As New C1.Win.C1Tile.Tile
            t.Template = Me.tempRole
            t.Text = D1.ToShortDateString
            If D1 = D_Today Then t.Text = D1.ToShortDateString & " (今天）"
            t.HorizontalSize = 1
            t.Symbol = 126
            t.Tag = D1
            Me.gpDate.Tiles.Add(t)

            AddHandler t.Click, AddressOf Tile_Date_Click
        Next
    End Sub
    ''' <summary>
    ''' The Tag holds a boxed Date set in Load_Dates and is unboxed here.
    ''' </summary>
    Private Sub Tile_Date_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim t As C1.Win.C1Tile.Tile = CType(sender, C1.Win.C1Tile.Tile)
        Dim D1 As Date = t.Tag

        ' The header shows the tile's text, including the today marker when that tile is picked.
        Me.TileSelectDate.Text = t.Text
        Me.TileSelectDate.Tag = t.Tag

        Me.gpDate.Visible = False
        Me.gpMPI.Visible = True

        LoadMPIWC_Plan(D1)
    End Sub
    ''' <summary>
    ''' Needs both header Tags set. The list's Tag decides which query runs, and the work center's
    ''' Tag supplies WC_ID. Both callers reach this only after a work center tile has set them.
    ''' </summary>
    Private Sub LoadMPIWC_Plan(ByVal PlanDate As Date)
        Me.gpWC.Visible = False
        Me.gpDate.Visible = False
        Me.gpMPI.Visible = True

        Dim WCL As ERP.t_WC_List = Me.TileSelect_WC_List.Tag
        Dim WC_ID As Integer = CType(TileSelect_WC.Tag, t_WC_List_Item).f_WC_ID

        ' The two account types use separate queries and tile templates. A list of any other type
        ' runs neither query and leaves the plan page empty.
        If WCL.f_Ac_Type = Ac_Book_Type.零部件帐 Then
            ' Only rows that are not deleted and that match the date, the current business unit
            ' and the chosen work center are returned. The date is written into the SQL as a
            ' quoted string by DC.Date_To_SQL_String.
            Dim tb1 As DataTable = DC.GetTable("Select M.*, M.MPI_Date As 日期, PShift.Shift_Name As 班次, M.Shift_No As No, " _
                                               & " M.Item_ID, Item.Item As 物料编码, Item.Item_Name As 名称, Item.Item_Spec2 As 规格, Item_Version.Item_Version As 版本, " _
                                               & " M.MPI_Quantity As 计划数, M.MPI_Remark As 备注 " _
                                               & " From MPI_WC As M " _
                                               & DC.Join("M", "P_WC", "WC_ID") _
                                               & DC.Join("M", "Item", "Item_ID") _
                                               & DC.Join("M", "Item_Version", "IV_ID") _
                                               & DC.Join("M", "PShift", "PShift_ID") _
                                               & " Where M.Deleted=0 And M.MPI_Date='" & DC.Date_To_SQL_String(PlanDate) & "'" _
                                               & " And M.Bu_ID=" & CStr(ERP_RALDATEC.theBu.ID) _
                                               & " And M.WC_ID=" & WC_ID, True)

            For ir As Integer = 0 To tb1.Rows.Count - 1
                Dim DR As DataRow = tb1.Rows(ir)
                Dim T1 As New t_MPI_WC(DR)

                Dim t As New C1.Win.C1Tile.Tile
                t.Template = tempPart
                ' The title is the shift name and the shift number, joined by a dash.
                t.Text = DR.Item("班次") & " - " & DR.Item("No")
                t.Text1 = "Item_ID = " & DR.Item("Item_ID")
                t.Text2 = DR.Item("名称") & " " & DR.Item("规格")
                t.Text3 = DR.Item("物料编码") & " " & DR.Item("版本")
                t.Text4 = "计划数 = " & DR.Item("计划数")
                t.HorizontalSize = 2
                t.Symbol = 215
                Me.gpMPI.Tiles.Add(t)
                ' The Tag is set after the tile is added, but before any click can read it in
                ' Tile_MPIWC_Click.
                t.Tag = T1

                AddHandler t.Click, AddressOf Tile_MPIWC_Click
            Next
        End If

        If WCL.f_Ac_Type = Ac_Book_Type.成品帐 Then
            ' Same filters as the part query, but it joins product and product-version data
            ' instead of item data.
            Dim tb2 As DataTable = DC.GetTable("Select M.*, M.MPI_Date As 日期, PShift.Shift_Name As 班次, M.Shift_No As No, " _
                                              & " M.PS_ID, Product.Product_Chinese_Name As 名称, Product.Abb as 通称, Product.Product_PartNo As 客户零件号, Product.Product_DrawNo As 图号, PS_Version.PS_Version As 版本, " _
                                              & " M.MPI_Quantity As 计划数, M.MPI_Remark As 备注" _
                                              & " From MPI_WC As M " _
                                              & DC.Join("M", "P_WC", "WC_ID") _
                                              & DC.Join("M", "Product", "Product_ID") _
                                              & DC.Join("M", "PS_Version", "PS_ID") _
                                              & DC.Join("M", "PShift", "PShift_ID") _
                                              & " Where M.Deleted=0 And M.MPI_Date='" & DC.Date_To_SQL_String(PlanDate) & "'" _
                                              & " And M.Bu_ID=" & CStr(ERP_RALDATEC.theBu.ID) _
                                              & " And M.WC_ID=" & WC_ID, True)

            ' Read once per load, because it is a per-business-unit setting that chooses which
            ' product identifier goes on Text3.
            Dim Bu_Select_PS_Name As ERP.t_MPI_WC_Option.enSelect_PS_Name = ERP.t_MPI_WC_Option.Get_Bu_Select_PS_Name(ERP_RALDATEC.theBu.ID)

            For ir As Integer = 0 To tb2.Rows.Count - 1
                Dim DR As DataRow = tb2.Rows(ir)
                Dim T1 As New t_MPI_WC(DR)

                Dim t As New C1.Win.C1Tile.Tile
                t.Template = tempProduct
                t.Text = DR.Item("班次") & " - " & DR.Item("No")
                t.Text1 = "PS_ID = " & DR.Item("PS_ID")
                t.Text2 = DR.Item("名称") & " " & DR.Item("通称")
                ' If the setting matches none of the three cases, Text3 is left unset.
                Select Case Bu_Select_PS_Name
                    Case ERP.t_MPI_WC_Option.enSelect_PS_Name.Abb_customer_part_no
                        t.Text3 = DR.Item("通称") & " " & DR.Item("版本")
                    Case ERP.t_MPI_WC_Option.enSelect_PS_Name.Ver_Drawing_No
                        t.Text3 = DR.Item("图号") & " " & DR.Item("版本")
                    Case ERP.t_MPI_WC_Option.enSelect_PS_Name.Version_PartNo
                        t.Text3 = DR.Item("客户零件号") & " " & DR.Item("版本")
                End Select
                t.Text4 = "计划数 = " & DR.Item("计划数")
                t.HorizontalSize = 2
                t.Symbol = 215
                Me.gpMPI.Tiles.Add(t)
                t.Tag = T1

                AddHandler t.Click, AddressOf Tile_MPIWC_Click
            Next
        End If
    End Sub
    ''' <summary>
    ''' Takes the user back to the work-center page of the list already chosen. Before any list has
    ''' been chosen it does nothing.
    ''' </summary>
    Private Sub TileSelect_WC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TileSelect_WC.Click
        If Me.TileSelect_WC_List.Tag IsNot Nothing Then
            Dim WCL As ERP.t_WC_List = TileSelect_WC_List.Tag
            Load_WC_List(WCL)
        End If
    End Sub
    ''' <summary>
    ''' Opens the date page only when both a list and a work center are chosen. After a new group is
    ''' picked, TileSelect_WC.Tag is cleared and this stays inactive.
    ''' </summary>
    Private Sub TileSelectDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TileSelectDate.Click
        If Me.TileSelect_WC_List.Tag IsNot Nothing AndAlso Me.TileSelect_WC.Tag IsNot Nothing Then
            Load_Dates()
        End If
    End Sub
    ''' <summary>
    ''' Setting DialogResult on a form shown modally closes it. The caller then gets OK and can read
    ''' the picked t_MPI_WC through theMPI.
    ''' </summary>
    Private Sub Tile_MPIWC_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim t As C1.Win.C1Tile.Tile = CType(sender, C1.Win.C1Tile.Tile)
        theMPI = t.Tag
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
