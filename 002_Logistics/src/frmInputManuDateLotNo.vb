' Dialog for editing a grid of production lot numbers and production dates. Ini binds a two-column
' DataTable to fg, filled from the given list or with one default row for today. The remove button
' deletes the selected bound row, and OK checks every row before closing with DialogResult OK.
Imports DataControl

Public Class frmInputManuDateLotNo

    Private Title As String '公用信息标题

    Public Sub New()
        InitializeComponent()
        ' Read after InitializeComponent so message boxes use the form's designed caption.
        Title = Me.Text
    End Sub

    ''' <summary>
    ''' 初始化内容
    ''' </summary>
    Public Sub Ini(ByVal theL As List(Of Tuple(Of String, Date)))
        Dim theDt As New DataTable

        Dim theDc1 As New DataColumn("生产批次", System.Type.GetType("System.String"))
        theDt.Columns.Add(theDc1)

        Dim theDc2 As New DataColumn("生产日期", System.Type.GetType("System.DateTime"))
        theDt.Columns.Add(theDc2)

        If theL Is Nothing OrElse theL.Count = 0 Then
            Dim theDr As DataRow = theDt.NewRow
            ' Month and day are zero-padded, so month 3, day 5 give the year followed by "0305".
            theDr("生产批次") = Year(Today) & Today.Month.ToString.PadLeft(2, "0") & Today.Day.ToString.PadLeft(2, "0")
            theDr("生产日期") = Today
            theDt.Rows.Add(theDr)
        Else
            For i = 0 To theL.Count - 1
                Dim theDr As DataRow = theDt.NewRow
                theDr("生产批次") = theL(i).Item1
                theDr("生产日期") = theL(i).Item2
                theDt.Rows.Add(theDr)
            Next
        End If
        fg.DataSource = theDt

    End Sub

    Private Sub btnRemoveLot_Click(sender As Object, e As EventArgs) Handles btnRemoveLot.Click
        If fg.DataSource Is Nothing Then Exit Sub
        ' The grid's uncommitted new row is skipped rather than removed.
        If fg.Rows(fg.Row).IsNew = True Then Exit Sub

        Try
            Dim datT As DataTable = fg.DataSource
            Dim dr As DataRow = fg.Rows(fg.Row).DataSource.Row
            datT.Rows.Remove(dr)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        Dim datT As DataTable = fg.DataSource

        ' Checking stops at the first failing row and the dialog stays open.
        If datT.Rows.Count = 0 Then
            MsgBox("输入不可为空，请填写生产批次。", , Title)
            Exit Sub
        End If

        For i = 0 To datT.Rows.Count - 1
            Dim dr As DataRow = datT.Rows(i)
            If DC.Isnull(dr("生产批次"), "") = "" Then
                MsgBox("请输入完整。", , Title)
                Exit Sub
            End If
            If Len(dr("生产批次")) > 30 Then
                MsgBox("生产批次号过长。", , Title)
                Exit Sub
            End If

            If IsDBNull(dr("生产日期")) Then
                MsgBox("请输入完整。", , Title)
                Exit Sub
            End If
        Next

        ' Reached only when every row has a non-empty lot of at most 30 characters and a date.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub frmInputManuDateLotNo_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Me.fg.Cols(1).Width = 150
        Catch ex As Exception

        End Try
    End Sub
End Class
