Imports DataControl

''' <summary>
''' Picks a material version (and, with All_WithPro, a product version) of a Bu. The list is a
''' grid with a word filter; OK or a double-click returns the row through IV_ID and Get_PS_ID, and
''' dgvItem.CurrentRow stays on it. What is listed, and what Para holds, depends on the option
''' (see en_Bu_Select_Item_Option).
''' </summary>
Public Class frmSelectItem3
    Inherits System.Windows.Forms.Form

    Dim B As Bu, BSIO As en_Bu_Select_Item_Option, Para() As Long

    ''' <summary>
    ''' The option's list, queried as the derived table X. Its values are BaseValues, passed as @p0, @p1, ...
    ''' in that order (@p0 is always the company).
    ''' </summary>
    Dim BaseSQL As String
    Dim BaseValues As List(Of Object)
    Dim mIV_ID As Integer
    Dim mPS_ID As Integer
    Dim _ShowItemImage As Boolean = True

    ''' <summary>
    ''' The columns every list has, in this order. PS_ID is 0 on material rows.
    ''' </summary>
    Private Const ListCols As String = "PS_ID, Item_ID, IV_ID, 物料编码, 名称, 规格, 图号, 版本, 单位"
    Private Const ItemSelect As String = "Select 0 As PS_ID, Item.Item_ID, Item.IV_ID, Item.Item As 物料编码, Item.Item_Name As 名称," &
                                         " Item.Item_Spec2 As 规格, Item.Item_DrawNo As 图号, Item_Version.Item_Version As 版本, Item.Item_Unit As 单位" &
                                         " From Item Left Join Item_Version On Item_Version.IV_ID=Item.IV_ID" &
                                         " Where Item.Company_ID=@p0"

#Region "初始化"
    Public Sub New(ByVal xB As Bu, ByVal xBSIO As en_Bu_Select_Item_Option, ByVal ParamArray xPara() As Long)
        InitializeComponent()
        B = xB
        BSIO = xBSIO
        Para = xPara
        BaseValues = New List(Of Object) From {B.Company.ID}
        Select Case BSIO
            Case en_Bu_Select_Item_Option.All
                BaseSQL = ItemSelect
            Case en_Bu_Select_Item_Option.All_WithPro
                ' The current version of each product of the Bu (and of the Bu it shares with),
                ' followed by every material of the company.
                BaseSQL = "Select PS_Version.PS_ID, Product.Item_ID, PS_Version.IV_ID, Product.Product_PartNo As 物料编码, Product.Product_Chinese_Name As 名称," &
                          " Product.Abb As 规格, Product.Product_DrawNo As 图号, PS_Version.PS_Version As 版本, Item.Item_Unit As 单位" &
                          " From Product Inner Join PS_Version On Product.Current_PS=PS_Version.PS_ID" &
                          " Inner Join Program On Product.Program_ID=Program.Program_ID" &
                          " Left Join Item On Item.Item_ID=Product.Item_ID" &
                          " Where Program.Bu_ID=@p1 Or Program.Bu_ID=@p2" &
                          " Union All " & ItemSelect
                BaseValues.Add(B.ID)
                BaseValues.Add(B.Share_Bu_ID)
            Case en_Bu_Select_Item_Option.WMR_Edit_To_Add_Part
                ' Para(0) is the WR_ID of the warehouse month report being edited.
                BaseSQL = ItemSelect & " And Item.Item_ID Not In (Select Item_ID From WMR_Item Where WR_ID=@p1 And Not Item_ID Is Null)"
                BaseValues.Add(Para(0))
            Case en_Bu_Select_Item_Option.WMRi_Edit_To_Add_Part
                ' Para(0) is the MR_ID of the stock month report being edited.
                BaseSQL = ItemSelect & " And Item.Item_ID Not In (Select Item_ID From WMRi_Item Where MR_ID=@p1 And Not Item_ID Is Null)"
                BaseValues.Add(Para(0))
        End Select
        ShowTable("")
    End Sub
#End Region

#Region "属性"
    ''' <summary>IV_ID of the row confirmed with OK or a double-click; 0 before that.</summary>
    ReadOnly Property IV_ID As Integer
        Get
            Return mIV_ID
        End Get
    End Property

    ''' <summary>PS_ID of the confirmed row: a product version, or 0 for a material row.</summary>
    Public Function Get_PS_ID() As Integer
        Return mPS_ID
    End Function

    ''' <summary>Whether the item's pictures are shown beside the list.</summary>
    Property ShowItemImage As Boolean
        Get
            Return _ShowItemImage
        End Get
        Set(ByVal value As Boolean)
            _ShowItemImage = value
            scItem.Panel2Collapsed = Not value
        End Set
    End Property
#End Region

#Region "显示列表"
    ''' <summary>
    ''' Lists the option's rows whose code, name, spec, drawing number or version contain every word
    ''' of Filter (split on spaces), at most 500, ordered by code.
    ''' </summary>
    Private Sub ShowTable(ByVal Filter As String)
        Dim V As New List(Of Object)(BaseValues)
        Dim W As String = ""
        Dim Words() As String = Filter.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        For i As Integer = 0 To Words.Length - 1
            Dim pn As String = "@p" & V.Count
            W &= " And (X.物料编码 Like " & pn & " Or X.名称 Like " & pn & " Or X.规格 Like " & pn &
                 " Or X.图号 Like " & pn & " Or X.版本 Like " & pn & ")"
            V.Add("%" & Words(i) & "%")
        Next
        Dim dt As DataTable = Nothing
        Try
            dt = ERP_Sql.PTable("Select Top 500 " & ListCols & " From (" & BaseSQL & ") As X Where 1=1" & W & " Order By X.物料编码", V.ToArray())
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        dgvItem.DataSource = dt
        AA.DV_Hide_Columns(dgvItem, "PS_ID,IV_ID", False)
        AA.DV_Autosize_Columns(dgvItem, "Item_ID,版本,单位", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
        lblInfo.Text = "物料列表 (" & dgvItem.RowCount & ")"
    End Sub

    Private Sub txtFilter_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFilter.TextChanged
        ShowTable(txtFilter.Text.Trim)
    End Sub

    ''' <summary>
    ''' Shows the pictures of the row's item (Item_Image rows with Exist=1).
    ''' </summary>
    Private Sub dgvItem_RowEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvItem.RowEnter
        If Not ShowItemImage OrElse e.RowIndex < 0 Then Exit Sub
        Try
            Dim Item_ID As Integer = DC.Isnull(dgvItem.Rows(e.RowIndex).Cells("Item_ID").Value, 0)
            Dim dt As DataTable = Nothing
            If Item_ID > 0 Then
                dt = ERP_Sql.PTable("Select Img_ID As ID,Img_Name As Name,Img_Description As Description,[Image],'' As DML From Item_Image Where Exist=1 And Item_ID=@p0", Item_ID)
            End If
            uc.DataSource = dt
            uc.Editable = False
            uc.Reload()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the current row (the first one when none is current) as the choice.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If dgvItem.Rows.Count = 0 Then Exit Sub
        If dgvItem.CurrentRow Is Nothing Then dgvItem.CurrentCell = dgvItem.Rows(0).Cells("物料编码")
        Choose(dgvItem.CurrentRow)
    End Sub

    Private Sub dgvItem_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvItem.CellDoubleClick
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        dgvItem.CurrentCell = dgvItem.Rows(e.RowIndex).Cells(e.ColumnIndex)
        Choose(dgvItem.CurrentRow)
    End Sub

    Private Sub Choose(ByVal R As DataGridViewRow)
        mIV_ID = DC.Isnull(R.Cells("IV_ID").Value, 0)
        mPS_ID = DC.Isnull(R.Cells("PS_ID").Value, 0)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
#End Region

#Region "Windows 窗体设计器"
    Friend WithEvents scItem As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvItem As System.Windows.Forms.DataGridView
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents uc As ucPicView

    Private Sub InitializeComponent()
        Me.scItem = New System.Windows.Forms.SplitContainer()
        Me.dgvItem = New System.Windows.Forms.DataGridView()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.uc = New ERP.ucPicView()
        Me.SuspendLayout()

        Me.scItem.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.scItem.Location = New System.Drawing.Point(12, 12)
        Me.scItem.Size = New System.Drawing.Size(984, 509)
        Me.scItem.SplitterDistance = 660
        Me.scItem.Panel1.Controls.Add(Me.dgvItem)
        Me.scItem.Panel1.Controls.Add(Me.txtFilter)
        Me.scItem.Panel1.Controls.Add(Me.lblFilter)
        Me.scItem.Panel1.Controls.Add(Me.lblInfo)
        Me.scItem.Panel2.Controls.Add(Me.uc)

        Me.lblInfo.Location = New System.Drawing.Point(0, 0)
        Me.lblInfo.Size = New System.Drawing.Size(180, 24)
        Me.lblInfo.TextAlign = ContentAlignment.MiddleLeft
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(189, 4)
        Me.lblFilter.Text = "过滤条件"
        Me.txtFilter.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.txtFilter.Location = New System.Drawing.Point(248, 1)
        Me.txtFilter.Size = New System.Drawing.Size(410, 21)

        Me.dgvItem.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.dgvItem.Location = New System.Drawing.Point(0, 24)
        Me.dgvItem.Size = New System.Drawing.Size(659, 481)
        Me.dgvItem.AllowUserToAddRows = False
        Me.dgvItem.AllowUserToDeleteRows = False
        Me.dgvItem.ReadOnly = True
        Me.dgvItem.MultiSelect = False
        Me.dgvItem.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.dgvItem.RowHeadersWidth = 20

        Me.uc.Dock = DockStyle.Fill

        Me.btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btnOK.Location = New System.Drawing.Point(840, 527)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "确定"
        Me.btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btnCancel.Location = New System.Drawing.Point(921, 527)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "取消"

        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(1008, 562)
        Me.Controls.Add(Me.scItem)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "选择物料"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
