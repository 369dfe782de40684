' Stand-in for CellNotesVB (cell notes on a C1FlexGrid), written from its callers: a CellNote is
' kept as a cell's user data; a CellNoteManager marks those cells and shows their note on hover.
Imports C1.Win.C1FlexGrid

''' <summary>
''' A note on a grid cell: a small borderless window that shows the note's text.
''' </summary>
Public Class CellNote
    Inherits Form

    Private ReadOnly mLabel As Label

    Public Sub New(ByVal NoteText As String)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        TopMost = True
        BackColor = Color.FromArgb(255, 255, 225)
        Padding = New Padding(4)
        mLabel = New Label With {.AutoSize = True, .BackColor = BackColor, .Location = New Point(4, 4),
                                 .MaximumSize = New Size(400, 0)}
        Controls.Add(mLabel)
        Me.NoteText = NoteText
    End Sub

    ''' <summary>
    ''' The text of the note.
    ''' </summary>
    Public Property NoteText As String
        Get
            Return mLabel.Text
        End Get
        Set(value As String)
            mLabel.Text = If(value, "")
            Dim S As Size = mLabel.GetPreferredSize(New Size(400, 0))
            ClientSize = New Size(S.Width + 8, S.Height + 8)
        End Set
    End Property

    ''' <summary>
    ''' Shown without taking the focus from the grid.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawRectangle(Pens.Gray, 0, 0, Width - 1, Height - 1)
    End Sub
End Class

''' <summary>
''' Hooks a grid: cells whose user data is a CellNote get a red mark in their top-right corner,
''' and the note shows while the mouse is over the cell. With ShowOpMenu (the default) a right
''' click on a cell offers to add, edit or delete its note.
''' </summary>
Public Class CellNoteManager
    Private WithEvents mGrid As C1FlexGrid
    Private mShown As CellNote
    Private mShownRow As Integer = -1, mShownCol As Integer = -1
    Private mMenuRow As Integer = -1, mMenuCol As Integer = -1
    Private ReadOnly mMenu As ContextMenuStrip

    Public Sub New(ByVal Grid As C1FlexGrid)
        mGrid = Grid
        mGrid.DrawMode = DrawModeEnum.OwnerDraw
        mMenu = New ContextMenuStrip
        mMenu.Items.Add("插入批注", Nothing, AddressOf Menu_Edit)
        mMenu.Items.Add("编辑批注", Nothing, AddressOf Menu_Edit)
        mMenu.Items.Add("删除批注", Nothing, AddressOf Menu_Delete)
        mGrid.Invalidate()
    End Sub

    ''' <summary>
    ''' Whether a right click on a cell opens the add/edit/delete menu.
    ''' </summary>
    Public Property ShowOpMenu As Boolean = True

    ''' <summary>
    ''' Removes every note from the grid's cells.
    ''' </summary>
    Public Sub ClearNotes()
        HideNote()
        For R As Integer = 0 To mGrid.Rows.Count - 1
            For C As Integer = 0 To mGrid.Cols.Count - 1
                If TypeOf mGrid.GetUserData(R, C) Is CellNote Then
                    DirectCast(mGrid.GetUserData(R, C), CellNote).Dispose()
                    mGrid.SetUserData(R, C, Nothing)
                End If
            Next
        Next
        mGrid.Invalidate()
    End Sub

    Private Function NoteAt(ByVal R As Integer, ByVal C As Integer) As CellNote
        If R < 0 OrElse C < 0 OrElse R >= mGrid.Rows.Count OrElse C >= mGrid.Cols.Count Then Return Nothing
        Return TryCast(mGrid.GetUserData(R, C), CellNote)
    End Function

    Private Sub mGrid_OwnerDrawCell(sender As Object, e As OwnerDrawCellEventArgs) Handles mGrid.OwnerDrawCell
        If NoteAt(e.Row, e.Col) Is Nothing Then Return
        e.DrawCell()
        Dim B As Rectangle = e.Bounds
        Dim S As Integer = Math.Min(6, Math.Min(B.Width, B.Height) \ 2)
        If S <= 0 Then Return
        e.Graphics.FillPolygon(Brushes.Red, New Point() {
            New Point(B.Right - S - 1, B.Top), New Point(B.Right - 1, B.Top), New Point(B.Right - 1, B.Top + S)})
    End Sub

    Private Sub mGrid_MouseMove(sender As Object, e As MouseEventArgs) Handles mGrid.MouseMove
        Dim R As Integer = mGrid.MouseRow, C As Integer = mGrid.MouseCol
        If R = mShownRow AndAlso C = mShownCol Then Return
        HideNote()
        Dim N As CellNote = NoteAt(R, C)
        If N Is Nothing Then Return
        Dim Rect As Rectangle = mGrid.GetCellRect(R, C)
        N.Location = mGrid.PointToScreen(New Point(Rect.Right + 2, Rect.Top))
        N.Show()
        mShown = N
        mShownRow = R
        mShownCol = C
    End Sub

    Private Sub mGrid_MouseLeave(sender As Object, e As EventArgs) Handles mGrid.MouseLeave
        HideNote()
    End Sub

    Private Sub HideNote()
        If mShown IsNot Nothing AndAlso Not mShown.IsDisposed Then mShown.Hide()
        mShown = Nothing
        mShownRow = -1
        mShownCol = -1
    End Sub

    Private Sub mGrid_MouseUp(sender As Object, e As MouseEventArgs) Handles mGrid.MouseUp
        If e.Button <> MouseButtons.Right OrElse Not ShowOpMenu Then Return
        mMenuRow = mGrid.MouseRow
        mMenuCol = mGrid.MouseCol
        If mMenuRow < 0 OrElse mMenuCol < 0 Then Return
        Dim Has As Boolean = NoteAt(mMenuRow, mMenuCol) IsNot Nothing
        mMenu.Items(0).Visible = Not Has
        mMenu.Items(1).Visible = Has
        mMenu.Items(2).Visible = Has
        HideNote()
        mMenu.Show(mGrid, e.Location)
    End Sub

    Private Sub Menu_Edit(sender As Object, e As EventArgs)
        Dim N As CellNote = NoteAt(mMenuRow, mMenuCol)
        Dim T As String = InputBox("批注：", "批注", If(N Is Nothing, "", N.NoteText))
        If T = "" Then Return
        If N Is Nothing Then
            mGrid.SetUserData(mMenuRow, mMenuCol, New CellNote(T))
        Else
            N.NoteText = T
        End If
        mGrid.Invalidate()
    End Sub

    Private Sub Menu_Delete(sender As Object, e As EventArgs)
        Dim N As CellNote = NoteAt(mMenuRow, mMenuCol)
        If N Is Nothing Then Return
        N.Dispose()
        mGrid.SetUserData(mMenuRow, mMenuCol, Nothing)
        mGrid.Invalidate()
    End Sub
End Class
