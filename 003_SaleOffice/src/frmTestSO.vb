' Loads up to ten item rows into the grid, adds grand-total rows for columns 1 and 2, then appends
' a row holding ten times column 1 of the last row.
Imports SaleOffice.SODefine
Imports DataControl
Imports DBUtil
Imports CommonClass
Imports CommonForms
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Public Class frmTestSO

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.btnInv_Filter_Click(Nothing, Nothing)
    End Sub
    Private Sub btnInv_Filter_Click(sender As System.Object, e As System.EventArgs) Handles btnInv_Filter.Click


        Dim dt As DataTable = DC.GetTable("select top 10 item_ID,iv_ID from item  ", True)
        Me.fg.DataSource = dt
        Me.fg.SubtotalPosition = SubtotalPositionEnum.BelowData

        ' Group column -1 gives one grand total rather than per-group sums.
        Me.fg.Subtotal(AggregateEnum.Sum, -1, -1, 1)
        Me.fg.Subtotal(AggregateEnum.Sum, -1, -1, 2)
        Dim r1 As Row = fg.Rows(fg.Rows.Count - 1)

        Me.fg.Rows.Add()(1) = r1(1) * 10


    End Sub
End Class
