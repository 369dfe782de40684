' A touch-screen dialog that lets the user pick an item version by tapping a tile. It is built
' with a selection mode and numeric parameters. In the work-center return mode, it joins item and
' version details onto item/version pairs found in two tables for that work center within the last
' 30 days, and shows one tile per pair. Clicking a tile builds Selected_IV from the tile's Tag and
' closes the dialog with OK, so callers read Selected_IV after it returns.
Imports C1.Win.C1Tile
Imports ERP
Imports DataControl

Public Class frmTouchSelectItem
    '创建的窗体时，获取的 物料版次  ID
    Private _Selected_IV As t_Item_Version
    Public Property Selected_IV() As t_Item_Version
        Get
            Return _Selected_IV
        End Get
        Set(ByVal value As t_Item_Version)
            _Selected_IV = value
        End Set
    End Property

    Private SelectCase As enTouchSelectItem
    ''' <summary>
    ''' In work-center return mode, element 0 is read as the work center ID, so callers must pass at
    ''' least one value.
    ''' </summary>
    Private SelectPara() As Long

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal TSI As enTouchSelectItem, ByVal ParamArray _SelectPara As Long())
        Me.New()
        Me.SelectCase = TSI
        Me.SelectPara = _SelectPara
        ' Only this mode loads tiles in the constructor.
        If TSI = enTouchSelectItem.ETS_WC_Return Then
            Me.Ini_Select_Item_WC_Return()
        End If
    End Sub

    Public Sub Ini_Select_Item_WC_Return()
        '不显示第一个选项
        Me.C1SplitterPanel1.Visible = False
        '最后N天内工作中心的前进料物料
        Dim _WC_ID As Integer = CInt(SelectPara(0))
        Dim DateN As Integer = 30
        ' With DateN = 30, a row qualifies when its Iss_Moment is at most 30 whole days before
        ' today.
        Dim sqlIt1 As String = "Select Distinct Item_ID, IV_ID From Mpiwc_iss Where WC_ID=" & _WC_ID & " And Datediff(day,Iss_Moment,getdate())<= " & DateN
        Dim sqlIt2 As String = "Select Distinct Item_ID, IV_ID  From PartScanOut  Where Ac_Title_ID =" & 54 & " And Entity_ID=" & _WC_ID & " And datediff(day, Iss_Moment, Getdate())<= " & DateN
        ' Union drops duplicates, so a pair found in both tables yields one tile.
        Dim sqlIt As String = sqlIt1 & " Union " & sqlIt2
        Dim dtItemIV As DataTable = DC.GetTable("Select IV.IV_ID,Item.Item_ID, Item.Item_Name, Item.Item, Item.Item_DrawNo, Item.Item_Spec2, IV.Item_Version" _
                                                & " From Item  Inner Join (" & sqlIt & ") As X" _
                                                & " On X.Item_ID=Item.Item_ID" _
                                                & "  Inner Join Item_Version As IV On IV.IV_ID=X.IV_ID" _
                                                & "  Order By Item.Item_ID ", True)
        ' Clearing first keeps repeated calls from stacking duplicate tiles.
        gpItems.Tiles.Clear()
        For I As Integer = 0 To dtItemIV.Rows.Count - 1
            With dtItemIV.Rows(I)
                Dim _IV_ID As Integer = .Item("IV_ID")
                Dim T1 As New Tile
                T1.Text1 = "Item_ID=" & .Item("Item_ID")
                T1.Text2 = .Item("Item")
                T1.Text3 = .Item("Item_Name") & " " & .Item("Item_Spec2")
                T1.Text4 = .Item("Item_DrawNo") & " " & .Item("Item_Version")
                T1.Symbol = CType(56, TileSymbol)
                ' The click handler turns this Tag back into the version it selects.
                T1.Tag = _IV_ID
                T1.Template = Me.tempItem
                T1.HorizontalSize = 2
                AddHandler T1.Click, AddressOf Tile_Item_Click
                Me.gpItems.Tiles.Add(T1)
            End With
        Next
    End Sub

    Private Sub Tile_Item_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim IV_ID As Integer = CType(sender, Tile).Tag
        Me.Selected_IV = New t_Item_Version(IV_ID)
        ' Setting DialogResult closes the dialog when it was shown modally.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
