' Shows grid rows from the raw-material-and-finished-goods account book, either for one incoming
' send record or for a list of issue IDs, then hides unlisted columns, formats the numbers and
' numbers the rows. Each constructor binds its DataTable before calling FormatAc, so the grid
' columns exist to be hidden and formatted.
Imports ERP, System.Data.SqlClient, C1.Win.C1FlexGrid, C1_Common

Public Class frmShowToWarehouseResult


    Sub New()

        ' 此调用是设计器中所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Sub New(ByVal Bu As ERP.Bu, ByVal Send As ERP.t_DS_Item_Income_Send)

        ' 此调用是设计器中所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Dim dt As DataTable = Bu.Get_The_Ac_Book_byType(Ac_Book_Type.原材料与成品).Get_Box_Send_In(Send)
        fgAc.DataSource = dt
        FormatAc(fgAc)
    End Sub

    Sub New(ByVal Bu As ERP.Bu, ByVal IssList As List(Of Long))

        ' 此调用是设计器中所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Dim dt As DataTable = Bu.Get_The_Ac_Book_byType(Ac_Book_Type.原材料与成品).Get_Box_Iss(IssList)
        fgAc.DataSource = dt

        FormatAc(fgAc)
        Mark_No(fgAc)
    End Sub

    Private Ac_Cols_Visible As New ArrayList(New String() {"区域", "日期", "出/入库", "类别", "发生方", "Item_ID", "PS_ID", "物料", "特定项目", "产品通称", "客户零件号", "物料编码", "名称", "规格", "版本", "入库", "出库", "单价", "金额", "异常", "结存", "单位", "批次", "单据号", "仓管员", "经手人"})
    Private Sub FormatAc(ByVal dgvAc As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim i As Integer
        ' Starting at 1 leaves column 0, where Mark_No writes row numbers, visible whatever the
        ' list holds.
        For i = 1 To dgvAc.Cols.Count - 1
            ' Matching is by exact column name, so any returned column whose name is absent from
            ' Ac_Cols_Visible gets hidden.
            If Ac_Cols_Visible.IndexOf(dgvAc.Cols(i).Name) = -1 Then
                dgvAc.Cols(i).Visible = False
            End If
        Next

        CCommon.cfg_Format_Columns(dgvAc, "出库,入库,数量,结存,金额,单价", "###,###,###,###,###,##0.####")
        CCommon.cfg_AutoSize_Columns(fgAc, "Ac_ID,物料,PS_ID,Item_ID,IV_ID,Ac_Entity,出/入库,日期,单位,入库,出库,规格,异常,单据号,结存,版本,产品通称", 0)

        Mark_No(fgAc)
    End Sub


    Sub Mark_No(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim j As Integer
        Dim n_Start As Integer = fg.Rows.Fixed
        Dim n_End As Integer = fg.Rows.Count - 1
        For j = n_Start To n_End
            ' With one fixed row, row 1 gets 1+1-1=1 and row 2 gets 2, so data rows count from 1.
            fg(j, 0) = fg.Rows.Fixed + j - 1
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Setting DialogResult closes a modally shown form and returns OK to the caller.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnErr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnErr.Click

    End Sub
End Class
