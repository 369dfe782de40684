' Stand-in for Web_Supplier_Service, the supplier service of the group (its server can't be had):
' the five dialogs and ClsSupplier that 002_Logistics opens, as plain forms over the records they
' are given. A record (a BaseTable) is shown field by field; labels print one record per page.
Imports System.Drawing.Printing
Imports DataControl

''' <summary>
''' The state the supplier dialogs share: the supplier checked in, the case they run and whether
''' they may change anything.
''' </summary>
Public Class ClsSupplier
    ''' <summary>When set, the dialogs show the records without letting them be changed.</summary>
    Public Shared Property ViewOnly As Boolean
    ''' <summary>The case the dialogs run (a t_DS_Item_Income_Case.enWSS_Case value).</summary>
    Public Shared Property RunCase As [Enum]
    Friend Shared Supplier As BaseTable

    ''' <summary>
    ''' Checks a supplier in from inside the company, so that frmSupply works for it.
    ''' </summary>
    Public Shared Sub InnerCheckIn(ByVal Supplier As BaseTable)
        ClsSupplier.Supplier = Supplier
    End Sub
End Class

''' <summary>
''' Shows one record field by field, editable unless ClsSupplier.ViewOnly; 保存 writes the
''' changed fields back.
''' </summary>
Public Class frmSupply
    Inherits Form

    Private ReadOnly mRecord As BaseTable
    Private ReadOnly mGrid As New DataGridView
    Private ReadOnly mSave As New Button

    ''' <summary>The record of the supplier checked in with ClsSupplier.InnerCheckIn.</summary>
    Public Sub New()
        Me.New(ClsSupplier.RunCase, ClsSupplier.Supplier)
    End Sub

    ''' <summary>An incoming-item record (t_DS_Item_Income) for the given case.</summary>
    Public Sub New(ByVal RunCase As [Enum], ByVal DII As BaseTable)
        ClsSupplier.RunCase = RunCase
        mRecord = DII
        Text = "供应商服务" & If(RunCase Is Nothing, "", " - " & RunCase.ToString())
        ClientSize = New Size(480, 520)
        StartPosition = FormStartPosition.CenterParent
        mGrid.Dock = DockStyle.Fill
        mGrid.AllowUserToAddRows = False
        mGrid.AllowUserToDeleteRows = False
        mGrid.RowHeadersVisible = False
        mGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        mGrid.DataSource = RecordTable(mRecord)
        mGrid.ReadOnly = ClsSupplier.ViewOnly OrElse mRecord Is Nothing
        mSave.Text = "保存"
        mSave.Dock = DockStyle.Bottom
        mSave.Enabled = Not mGrid.ReadOnly
        AddHandler mSave.Click, AddressOf Save_Click
        Controls.Add(mGrid)
        Controls.Add(mSave)
        AddHandler Load, Sub() If mGrid.Columns.Contains("字段") Then mGrid.Columns("字段").ReadOnly = True
    End Sub

    Private Sub Save_Click(sender As Object, e As EventArgs)
        mGrid.EndEdit()
        Dim DT As DataTable = DirectCast(mGrid.DataSource, DataTable)
        Dim Changed As Boolean = False
        For Each R As DataRow In DT.Rows
            If R.RowState <> DataRowState.Modified Then Continue For
            Dim Col As String = CStr(R("字段"))
            If String.Equals(Col, mRecord.IDCol, StringComparison.OrdinalIgnoreCase) Then Continue For
            mRecord.SetValue_Dirty(Col, If(IsDBNull(R("值")) OrElse CStr(R("值")) = "", Nothing, R("值")))
            Changed = True
        Next
        If Changed Then mRecord.Update_DirtyCols()
        DT.AcceptChanges()
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' The record's fields (字段) and values (值) as rows; the ID column first.
    ''' </summary>
    Friend Shared Function RecordTable(ByVal Record As BaseTable) As DataTable
        Dim DT As New DataTable
        DT.Columns.Add("字段", GetType(String))
        DT.Columns.Add("值", GetType(String))
        If Record Is Nothing Then Return DT
        For Each C As String In Record.Cols
            Dim V As Object = Record.GetValue(C)
            DT.Rows.Add(C, If(V Is Nothing, "", CStr(V)))
        Next
        DT.AcceptChanges()
        Return DT
    End Function
End Class

''' <summary>
''' A list of records whose labels are printed, one record per page: its table, its ID and its
''' fields. 打印 asks for the printer.
''' </summary>
Public Class frmPrintExistBoxLabelList
    Inherits Form

    Private ReadOnly mItems As List(Of BaseTable)
    Private ReadOnly mList As New ListBox
    Private ReadOnly mPrint As New Button
    Private mNext As Integer

    Public Sub New(ByVal Items As List(Of BaseTable))
        mItems = If(Items, New List(Of BaseTable))
        Text = "打印标签"
        ClientSize = New Size(420, 320)
        mList.Dock = DockStyle.Fill
        For Each B As BaseTable In mItems
            mList.Items.Add(B.Table & "  " & B.IDValue)
        Next
        mPrint.Text = "打印"
        mPrint.Dock = DockStyle.Bottom
        mPrint.Enabled = mItems.Count > 0
        AddHandler mPrint.Click, AddressOf Print_Click
        Controls.Add(mList)
        Controls.Add(mPrint)
    End Sub

    Private Sub Print_Click(sender As Object, e As EventArgs)
        Using Doc As New PrintDocument, D As New PrintDialog
            D.Document = Doc
            If D.ShowDialog() <> DialogResult.OK Then Return
            mNext = 0
            AddHandler Doc.PrintPage, AddressOf PrintPage
            Doc.Print()
        End Using
        DialogResult = DialogResult.OK
    End Sub

    Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim B As BaseTable = mItems(mNext)
        Dim Y As Single = e.MarginBounds.Top
        Using TitleFont As New Font(Font.FontFamily, 14, FontStyle.Bold)
            e.Graphics.DrawString(B.Table & "  " & B.IDValue, TitleFont, Brushes.Black, e.MarginBounds.Left, Y)
            Y += TitleFont.GetHeight(e.Graphics) * 1.5F
        End Using
        For Each R As DataRow In frmSupply.RecordTable(B).Rows
            e.Graphics.DrawString(R("字段") & ": " & R("值"), Font, Brushes.Black, e.MarginBounds.Left, Y)
            Y += Font.GetHeight(e.Graphics)
            If Y > e.MarginBounds.Bottom Then Exit For
        Next
        mNext += 1
        e.HasMorePages = mNext < mItems.Count
    End Sub
End Class

''' <summary>
''' Prints the labels of one incoming-item record (t_DS_Item_Income).
''' </summary>
Public Class frmPrintLabelForSupplier
    Inherits frmPrintExistBoxLabelList

    Public Sub New(ByVal DII As BaseTable)
        MyBase.New(New List(Of BaseTable) From {DII})
        Text = "打印供应商标签"
    End Sub
End Class

''' <summary>
''' Prints the labels of an incoming-item record (t_DS_Item_Income) again.
''' </summary>
Public Class frmPrintLabelForSupplier_RePrint
    Inherits frmPrintExistBoxLabelList

    Public Sub New(ByVal DII As BaseTable)
        MyBase.New(New List(Of BaseTable) From {DII})
        Text = "补打供应商标签"
    End Sub
End Class

''' <summary>
''' Checks a scanned label against a scanned part: the two codes must be the same.
''' </summary>
Public Class frmVerifyBarcode
    Inherits Form

    Private ReadOnly mLabel As New TextBox
    Private ReadOnly mPart As New TextBox
    Private ReadOnly mResult As New Label

    Public Sub New()
        Text = "条码核对"
        ClientSize = New Size(360, 150)
        StartPosition = FormStartPosition.CenterParent
        Dim L1 As New Label With {.Text = "标签条码", .Location = New Point(10, 14), .AutoSize = True}
        Dim L2 As New Label With {.Text = "实物条码", .Location = New Point(10, 48), .AutoSize = True}
        mLabel.SetBounds(80, 10, 260, 24)
        mPart.SetBounds(80, 44, 260, 24)
        mResult.SetBounds(10, 84, 330, 50)
        mResult.Font = New Font(Font.FontFamily, 16, FontStyle.Bold)
        Controls.AddRange(New Control() {L1, L2, mLabel, mPart, mResult})
        ' A scanner ends each code with Enter: the first moves on to the part, the second checks.
        AddHandler mLabel.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then mPart.Focus() : mPart.SelectAll()
        AddHandler mPart.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then Check() : mLabel.Focus() : mLabel.SelectAll()
    End Sub

    Private Sub Check()
        Dim A As String = mLabel.Text.Trim, B As String = mPart.Text.Trim
        If A = "" OrElse B = "" Then
            mResult.Text = ""
        ElseIf String.Equals(A, B, StringComparison.OrdinalIgnoreCase) Then
            mResult.Text = "一致"
            mResult.ForeColor = Color.Green
        Else
            mResult.Text = "不一致"
            mResult.ForeColor = Color.Red
        End If
    End Sub
End Class
