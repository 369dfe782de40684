''' <summary>
''' Collects one quantity per unit: Ini_Dgv binds a grid of N numbered rows with an editable Single
''' column, Ini_By_List can prefill it from each tuple's Item2, and OK closes the dialog only when
''' every row holds a number.
''' </summary>
Public Class frmInputEachUnit

    Sub New()
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Replaces any bound table; an N of zero or less yields an empty grid.
    ''' </summary>
    Sub Ini_Dgv(N As Integer)
        Dim dt As New DataTable
        Dim c1 As New DataColumn("No", Type.GetType("System.Int32"))
        dt.Columns.Add(c1) : c1.ReadOnly = True
        c1 = New DataColumn("数量", Type.GetType("System.Single"))
        dt.Columns.Add(c1)

        Dim dr As DataRow
        For i As Integer = 0 To N - 1
            dr = dt.NewRow

            dr("No") = i + 1
            dt.Rows.Add(dr)
        Next

        dgvEach.DataSource = dt
       
        dgvEach.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        dgvEach.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        dgvEach.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
      
    End Sub
    Sub Ini_By_List(List As List(Of Tuple(Of Integer, Decimal)))
        ' A grid already bound keeps its row count; otherwise it is sized to the list.
        If dgvEach.DataSource Is Nothing AndAlso List IsNot Nothing Then Ini_Dgv(List.Count)
        If List Is Nothing OrElse List.Count = 0 Then Exit Sub
        Dim dt As DataTable = dgvEach.DataSource
        ' Copies only as many values as both sides have, e.g. 5 items into 3 rows fills rows 1 to
        ' 3.
        For lop As Integer = 0 To Math.Min(List.Count - 1, dt.Rows.Count - 1)
            dt.Rows(lop).Item("数量") = List(lop).Item2
        Next

    End Sub
    '确定
    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        ' With no rows DialogResult stays unset, so the dialog remains open.
        If dgvEach.RowCount > 0 Then
            For I As Integer = 0 To dgvEach.RowCount - 1
                If IsDBNull(dgvEach.Rows(I).Cells("数量").Value) OrElse Not IsNumeric(dgvEach.Rows(I).Cells("数量").Value) Then
                    MsgBox("输入数量不完整或者有误。", , "登记发货")
                    Exit Sub
                End If
            Next
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub
    '避免数据类型错误时出现提示。
    Private Sub dgvEach_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvEach.DataError

    End Sub
 
End Class
