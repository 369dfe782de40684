' Stand-in for the C1 FlexGrid control (C1.Win.C1FlexGrid.C1FlexGrid): layout, scrolling,
' drawing, mouse, keyboard and in-place editing.

Namespace C1.Win.C1FlexGrid

    ''' <summary>An editor control that takes and gives the cell value itself rather than its text.</summary>
    Friend Interface IGridCellEditor
        Sub SetEditValue(value As Object)
        Function GetEditValue() As Object
        ''' <summary>True while the editor has a window of its own open (leaving for it does not end the edit).</summary>
        ReadOnly Property KeepsEditing As Boolean
    End Interface

    Partial Public Class C1FlexGrid

        Private WithEvents _vbar As VScrollBar
        Private WithEvents _hbar As HScrollBar
        Private _scrollX As Integer
        Private _scrollY As Integer
        Private _layoutValid As Boolean
        Private _scrollDirty As Boolean = True
        Private _rowTop() As Integer
        Private _rowH() As Integer
        Private _colLeft() As Integer
        Private _colW() As Integer
        Private _fixedH As Integer
        Private _staticW As Integer
        Private _scrollH As Integer
        Private _scrollW As Integer
        Private _mouseRow As Integer = -1
        Private _mouseCol As Integer = -1
        Private _dragSelecting As Boolean
        Private _resizeCol As Integer = -1
        Private _resizeStartX As Integer
        Private _resizeStartW As Integer
        Private _headerDownCol As Integer = -1
        Private _sortCol As Integer = -1
        Private _sortDescending As Boolean
        Private _editor As Control
        Private _editRow As Integer
        Private _editCol As Integer
        Private _ending As Boolean
        Private _textEditor As TextBox
        Private _comboEditor As ComboBox
        Private _searchText As String = ""
        Private _searchTime As Date

        Private Sub InitView()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            ForeColor = SystemColors.WindowText
            _vbar = New VScrollBar() With {.Visible = False, .TabStop = False}
            _hbar = New HScrollBar() With {.Visible = False, .TabStop = False}
            Controls.Add(_vbar)
            Controls.Add(_hbar)
        End Sub

#Region "Layout"

        Private ReadOnly Property Inset As Integer
            Get
                Return If(_borderStyle = Util.BaseControls.BorderStyleEnum.None, 0, 1)
            End Get
        End Property

        ''' <summary>The area the cells are drawn in (inside the border, beside the scroll bars).</summary>
        Private ReadOnly Property CellArea As Rectangle
            Get
                Dim i As Integer = Inset
                Dim w As Integer = ClientSize.Width - 2 * i - If(_vbar.Visible, _vbar.Width, 0)
                Dim h As Integer = ClientSize.Height - 2 * i - If(_hbar.Visible, _hbar.Height, 0)
                Return New Rectangle(i, i, Math.Max(0, w), Math.Max(0, h))
            End Get
        End Property

        Private ReadOnly Property StaticCols As Integer
            Get
                Return Math.Min(_cols.Count, _cols.Fixed + _cols.Frozen)
            End Get
        End Property

        ''' <summary>Works out row tops and column lefts (hidden ones get no size), once after each change.</summary>
        Private Sub EnsureLayout()
            If _layoutValid AndAlso _rowTop IsNot Nothing AndAlso _rowTop.Length = _rows.Count AndAlso _colLeft.Length = _cols.Count Then Return
            Dim n As Integer = _rows.Count
            ReDim _rowTop(n - 1)
            ReDim _rowH(n - 1)
            Dim y As Integer = 0
            _fixedH = 0
            For i As Integer = 0 To n - 1
                If i = _rows.Fixed Then _fixedH = y : y = 0
                Dim r As Row = _rows._list(i)
                _rowTop(i) = y
                _rowH(i) = If(r.Visible, r.HeightDisplay, 0)
                y += _rowH(i)
            Next
            If n <= _rows.Fixed Then _fixedH = y : y = 0
            _scrollH = y
            Dim m As Integer = _cols.Count
            ReDim _colLeft(m - 1)
            ReDim _colW(m - 1)
            Dim x As Integer = 0
            Dim st As Integer = StaticCols
            _staticW = 0
            Dim lastVisible As Integer = -1
            For j As Integer = 0 To m - 1
                If j = st Then _staticW = x : x = 0
                Dim c As Column = _cols._list(j)
                _colLeft(j) = x
                _colW(j) = If(c.Visible, c.Width, 0)
                If c.Visible Then lastVisible = j
                x += _colW(j)
            Next
            If m <= st Then _staticW = x : x = 0
            _scrollW = x
            If _extendLastCol AndAlso lastVisible >= 0 Then
                Dim avail As Integer = ClientSize.Width - 2 * Inset - If(_vbar.Visible, _vbar.Width, 0) - _staticW - _scrollW
                If avail > 0 Then
                    _colW(lastVisible) += avail
                    If lastVisible < st Then _staticW += avail Else _scrollW += avail
                End If
            End If
            _layoutValid = True
        End Sub

        Private Sub UpdateScrollBars()
            _layoutValid = False
            If _vbar Is Nothing OrElse _initializing Then Return
            _scrollDirty = False
            EnsureLayout()
            Dim i As Integer = Inset
            Dim always As Boolean = (ScrollOptions And ScrollFlags.AlwaysVisible) <> 0
            Dim w As Integer = ClientSize.Width - 2 * i
            Dim h As Integer = ClientSize.Height - 2 * i
            Dim needV As Boolean = always OrElse _fixedH + _scrollH > h
            Dim needH As Boolean = always OrElse _staticW + _scrollW > w - If(needV, _vbar.Width, 0)
            If needH AndAlso Not needV Then needV = _fixedH + _scrollH > h - _hbar.Height
            Dim viewH As Integer = Math.Max(1, h - If(needH, _hbar.Height, 0) - _fixedH)
            Dim viewW As Integer = Math.Max(1, w - If(needV, _vbar.Width, 0) - _staticW)
            _scrollY = Math.Max(0, Math.Min(_scrollY, _scrollH - viewH))
            _scrollX = Math.Max(0, Math.Min(_scrollX, _scrollW - viewW))
            _vbar.SetBounds(ClientSize.Width - i - _vbar.Width, i, _vbar.Width, Math.Max(0, h - If(needH, _hbar.Height, 0)))
            _hbar.SetBounds(i, ClientSize.Height - i - _hbar.Height, Math.Max(0, w - If(needV, _vbar.Width, 0)), _hbar.Height)
            _vbar.Minimum = 0
            _vbar.Maximum = Math.Max(0, _scrollH - 1)
            _vbar.LargeChange = viewH
            _vbar.SmallChange = Math.Max(1, _rows.DefaultSize)
            _vbar.Value = Math.Min(_scrollY, Math.Max(0, _vbar.Maximum))
            _vbar.Enabled = _scrollH > viewH
            _hbar.Minimum = 0
            _hbar.Maximum = Math.Max(0, _scrollW - 1)
            _hbar.LargeChange = viewW
            _hbar.SmallChange = Math.Max(1, _cols.DefaultSize \ 2)
            _hbar.Value = Math.Min(_scrollX, Math.Max(0, _hbar.Maximum))
            _hbar.Enabled = _scrollW > viewW
            _vbar.Visible = needV
            _hbar.Visible = needH
            _layoutValid = False
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            UpdateScrollBars()
            Invalidate()
        End Sub

        Private Sub Bar_Scroll(sender As Object, e As ScrollEventArgs) Handles _vbar.Scroll, _hbar.Scroll
            If sender Is _vbar Then _scrollY = e.NewValue Else _scrollX = e.NewValue
            If _editor IsNot Nothing Then EndEditing(True)
            Invalidate()
        End Sub

        ''' <summary>Screen rectangle of one cell (empty for a hidden one).</summary>
        Public Function GetCellRect(row As Integer, col As Integer) As Rectangle
            If _scrollDirty Then UpdateScrollBars()
            EnsureLayout()
            If row < 0 OrElse col < 0 OrElse row >= _rows.Count OrElse col >= _cols.Count Then Return Rectangle.Empty
            Dim a As Rectangle = CellArea
            Dim y As Integer = If(row < _rows.Fixed, a.Top + _rowTop(row), a.Top + _fixedH + _rowTop(row) - _scrollY)
            Dim x As Integer = If(col < StaticCols, a.Left + _colLeft(col), a.Left + _staticW + _colLeft(col) - _scrollX)
            Return New Rectangle(x, y, _colW(col), _rowH(row))
        End Function

        Private Function RangeRect(rg As CellRange) As Rectangle
            Dim a As Rectangle = GetCellRect(rg.TopRow, rg.LeftCol)
            Dim b As Rectangle = GetCellRect(rg.BottomRow, rg.RightCol)
            Return Rectangle.FromLTRB(a.Left, a.Top, Math.Max(a.Left, b.Right), Math.Max(a.Top, b.Bottom))
        End Function

        ''' <summary>Row and column under a point (-1 where none).</summary>
        Private Sub HitTest(pt As Point, ByRef row As Integer, ByRef col As Integer)
            If _scrollDirty Then UpdateScrollBars()
            EnsureLayout()
            row = -1 : col = -1
            Dim a As Rectangle = CellArea
            If Not a.Contains(pt) Then Return
            Dim y As Integer = pt.Y - a.Top
            If y < _fixedH Then
                row = FindIndex(_rowTop, _rowH, 0, Math.Min(_rows.Fixed, _rows.Count) - 1, y)
            Else
                row = FindIndex(_rowTop, _rowH, _rows.Fixed, _rows.Count - 1, y - _fixedH + _scrollY)
            End If
            Dim x As Integer = pt.X - a.Left
            If x < _staticW Then
                col = FindIndex(_colLeft, _colW, 0, StaticCols - 1, x)
            Else
                col = FindIndex(_colLeft, _colW, StaticCols, _cols.Count - 1, x - _staticW + _scrollX)
            End If
        End Sub

        Private Shared Function FindIndex(pos() As Integer, size() As Integer, lo As Integer, hi As Integer, v As Integer) As Integer
            Dim first As Integer = -1
            Dim l As Integer = lo, h As Integer = hi
            While l <= h
                Dim m As Integer = (l + h) \ 2
                If pos(m) + size(m) <= v Then
                    l = m + 1
                Else
                    first = m
                    h = m - 1
                End If
            End While
            If first < 0 OrElse pos(first) > v Then Return -1
            While first <= hi AndAlso size(first) = 0
                first += 1
            End While
            Return If(first <= hi, first, -1)
        End Function

        ''' <summary>Scrolls so that the cell is in view.</summary>
        Private Sub EnsureVisible(row As Integer, col As Integer)
            EnsureLayout()
            Dim a As Rectangle = CellArea
            Dim viewH As Integer = Math.Max(1, a.Height - _fixedH)
            Dim viewW As Integer = Math.Max(1, a.Width - _staticW)
            If row >= _rows.Fixed AndAlso row < _rows.Count Then
                If _rowTop(row) < _scrollY Then _scrollY = _rowTop(row)
                If _rowTop(row) + _rowH(row) > _scrollY + viewH Then _scrollY = Math.Max(0, _rowTop(row) + _rowH(row) - viewH)
            End If
            If col >= StaticCols AndAlso col < _cols.Count Then
                If _colLeft(col) < _scrollX Then _scrollX = _colLeft(col)
                If _colLeft(col) + _colW(col) > _scrollX + viewW Then _scrollX = Math.Max(0, _colLeft(col) + _colW(col) - viewW)
            End If
            UpdateScrollBars()
        End Sub

        ''' <summary>Row under the mouse (-1 when none).</summary>
        Public ReadOnly Property MouseRow As Integer
            Get
                Return _mouseRow
            End Get
        End Property

        ''' <summary>Column under the mouse (-1 when none).</summary>
        Public ReadOnly Property MouseCol As Integer
            Get
                Return _mouseCol
            End Get
        End Property

        ''' <summary>Redraws one cell.</summary>
        Public Overloads Sub Invalidate(row As Integer, col As Integer)
            If row >= 0 AndAlso col >= 0 AndAlso row < _rows.Count AndAlso col < _cols.Count Then
                Invalidate(GetCellRect(row, col))
            Else
                Invalidate()
            End If
        End Sub

#End Region

#Region "Merging"

        ''' <summary>
        ''' The block a cell is drawn as: a custom merged range holding it, or (Free, RestrictRows/Cols,
        ''' FixedOnly for the fixed cells) the run of equal non-empty neighbours down a column whose
        ''' AllowMerging is set, else across a row whose AllowMerging is set. Restrict* also needs the merging
        ''' columns to the left (rows above) to be equal. Merges do not cross from fixed into scrolling cells.
        ''' </summary>
        Public Function GetMergedRange(row As Integer, col As Integer) As CellRange
            Dim one As New CellRange(Me, row, col, row, col)
            Dim fixedCell As Boolean = row < _rows.Fixed OrElse col < _cols.Fixed
            Dim mode As AllowMergingEnum = If(fixedCell, AllowMergingFixed, _allowMerging)
            If mode = AllowMergingEnum.None Then Return one
            Dim rLo As Integer = If(row < _rows.Fixed, 0, _rows.Fixed)
            Dim rHi As Integer = If(row < _rows.Fixed, _rows.Fixed - 1, _rows.Count - 1)
            Dim st As Integer = StaticCols
            Dim cLo As Integer = If(col < st, 0, st)
            Dim cHi As Integer = If(col < st, st - 1, _cols.Count - 1)
            For Each mr As CellRange In _merged._list
                If mr.Contains(row, col) Then
                    Return New CellRange(Me, Math.Max(mr.TopRow, rLo), Math.Max(mr.LeftCol, cLo), Math.Min(mr.BottomRow, rHi), Math.Min(mr.RightCol, cHi))
                End If
            Next
            ' Spill always gives a single cell in this stub, unlike the library, where Spill lets
            ' long text overflow into the empty cells beside it.
            If mode = AllowMergingEnum.Custom OrElse mode = AllowMergingEnum.Spill Then Return one
            If mode = AllowMergingEnum.FixedOnly AndAlso Not fixedCell Then Return one
            Dim text As String = GetDataDisplay(row, col)
            If text = "" Then Return one
            Dim restrictCols As Boolean = mode = AllowMergingEnum.RestrictCols
            Dim restrictRows As Boolean = mode = AllowMergingEnum.RestrictRows
            If _cols._list(col).AllowMerging Then
                Dim r1 As Integer = row, r2 As Integer = row
                While r1 - 1 >= rLo AndAlso SameDown(r1 - 1, r1, col, text, restrictCols, cLo)
                    r1 -= 1
                End While
                While r2 + 1 <= rHi AndAlso SameDown(r2 + 1, r2, col, text, restrictCols, cLo)
                    r2 += 1
                End While
                If r1 <> r2 Then Return New CellRange(Me, r1, col, r2, col)
            End If
            If _rows._list(row).AllowMerging Then
                Dim c1 As Integer = col, c2 As Integer = col
                While c1 - 1 >= cLo AndAlso SameAcross(row, c1 - 1, c1, text, restrictRows, rLo)
                    c1 -= 1
                End While
                While c2 + 1 <= cHi AndAlso SameAcross(row, c2 + 1, c2, text, restrictRows, rLo)
                    c2 += 1
                End While
                If c1 <> c2 Then Return New CellRange(Me, row, c1, row, c2)
            End If
            Return one
        End Function

        Private Function SameDown(other As Integer, known As Integer, col As Integer, text As String, restrict As Boolean, cLo As Integer) As Boolean
            If _rows._list(other)._isNode <> _rows._list(known)._isNode Then Return False
            If GetDataDisplay(other, col) <> text Then Return False
            If restrict Then
                For k As Integer = cLo To col - 1
                    If _cols._list(k).AllowMerging AndAlso GetDataDisplay(other, k) <> GetDataDisplay(known, k) Then Return False
                Next
            End If
            Return True
        End Function

        Private Function SameAcross(row As Integer, other As Integer, known As Integer, text As String, restrict As Boolean, rLo As Integer) As Boolean
            If GetDataDisplay(row, other) <> text Then Return False
            If restrict Then
                For k As Integer = rLo To row - 1
                    If _rows._list(k).AllowMerging AndAlso GetDataDisplay(k, other) <> GetDataDisplay(k, known) Then Return False
                Next
            End If
            Return True
        End Function

#End Region

#Region "Drawing"

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If _scrollDirty Then UpdateScrollBars()
            EnsureLayout()
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim a As Rectangle = CellArea
            Dim rowsFixed As Integer = Math.Min(_rows.Fixed, _rows.Count)
            Dim st As Integer = StaticCols
            Dim viewRows As List(Of Integer) = VisibleIndexes(_rowTop, _rowH, rowsFixed, _rows.Count - 1, _scrollY, a.Height - _fixedH)
            Dim viewCols As List(Of Integer) = VisibleIndexes(_colLeft, _colW, st, _cols.Count - 1, _scrollX, a.Width - _staticW)
            Dim fixedRows As List(Of Integer) = Enumerable.Range(0, rowsFixed).ToList()
            Dim staticList As List(Of Integer) = Enumerable.Range(0, st).ToList()
            Dim drawn As New HashSet(Of Long)
            PaintRegion(g, viewRows, viewCols, Rectangle.FromLTRB(a.Left + _staticW, a.Top + _fixedH, a.Right, a.Bottom), drawn, AddressOf GetCellRect)
            PaintRegion(g, viewRows, staticList, Rectangle.FromLTRB(a.Left, a.Top + _fixedH, a.Left + _staticW, a.Bottom), drawn, AddressOf GetCellRect)
            PaintRegion(g, fixedRows, viewCols, Rectangle.FromLTRB(a.Left + _staticW, a.Top, a.Right, a.Top + _fixedH), drawn, AddressOf GetCellRect)
            PaintRegion(g, fixedRows, staticList, Rectangle.FromLTRB(a.Left, a.Top, a.Left + _staticW, a.Top + _fixedH), drawn, AddressOf GetCellRect)
            g.ResetClip()
            If _borderStyle <> Util.BaseControls.BorderStyleEnum.None Then
                ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            End If
            MyBase.OnPaint(e)
        End Sub

        Private Shared Function VisibleIndexes(pos() As Integer, size() As Integer, lo As Integer, hi As Integer, offset As Integer, extent As Integer) As List(Of Integer)
            Dim list As New List(Of Integer)
            If lo > hi Then Return list
            Dim first As Integer = FindIndex(pos, size, lo, hi, offset)
            If first < 0 Then Return list
            For i As Integer = first To hi
                If pos(i) >= offset + extent Then Exit For
                If size(i) > 0 Then list.Add(i)
            Next
            Return list
        End Function

        ''' <summary>Draws the cells of one region (fixed/scrolling rows by static/scrolling columns), each merged block once.</summary>
        Private Sub PaintRegion(g As Graphics, rowList As List(Of Integer), colList As List(Of Integer), clip As Rectangle,
                                drawn As HashSet(Of Long), rectOf As Func(Of Integer, Integer, Rectangle))
            If clip.Width <= 0 OrElse clip.Height <= 0 Then Return
            g.SetClip(clip)
            For Each r As Integer In rowList
                For Each c As Integer In colList
                    Dim rg As CellRange = GetMergedRange(r, c)
                    If Not rg.IsSingleCell Then
                        Dim key As Long = CLng(rg.TopRow) * 100000L + rg.LeftCol
                        If drawn.Contains(key) Then Continue For
                        drawn.Add(key)
                        Dim ra As Rectangle = rectOf(rg.TopRow, rg.LeftCol)
                        Dim rb As Rectangle = rectOf(rg.BottomRow, rg.RightCol)
                        DrawCellOrOwner(g, rg.TopRow, rg.LeftCol, Rectangle.FromLTRB(ra.Left, ra.Top, Math.Max(ra.Left, rb.Right), Math.Max(ra.Top, rb.Bottom)), True)
                    Else
                        DrawCellOrOwner(g, r, c, rectOf(r, c), True)
                    End If
                Next
            Next
        End Sub

        Private Sub DrawCellOrOwner(g As Graphics, r As Integer, c As Integer, rect As Rectangle, showSelection As Boolean)
            If rect.Width <= 0 OrElse rect.Height <= 0 Then Return
            If _drawMode = DrawModeEnum.OwnerDraw Then
                Dim e As New OwnerDrawCellEventArgs(g, r, c, rect, Sub() DrawCell(g, r, c, rect, showSelection))
                RaiseEvent OwnerDrawCell(Me, e)
                If e.Handled Then Return
            End If
            DrawCell(g, r, c, rect, showSelection)
        End Sub

        ''' <summary>The colours and font a cell is drawn with, from Normal up to the cell's own style.</summary>
        Private Sub ResolveStyle(r As Integer, c As Integer, ByRef back As Color, ByRef fore As Color, ByRef font As Font)
            back = BackColor : fore = ForeColor : font = Me.Font
            Dim fixedCell As Boolean = r < _rows.Fixed OrElse c < _cols.Fixed
            Dim row As Row = _rows._list(r)
            Dim col As Column = _cols._list(c)
            Dim chain As New List(Of CellStyle) From {_styles.Normal}
            If fixedCell Then
                chain.Add(_styles("Fixed"))
            Else
                If (r - _rows.Fixed) Mod 2 = 1 Then chain.Add(_styles("Alternate"))
                If row._isNode Then chain.Add(_styles("Subtotal"))
                chain.Add(col.Style)
            End If
            chain.Add(row.Style)
            Dim ci As CellInfo = row.Cell(col, False)
            If ci IsNot Nothing Then chain.Add(ci.Style)
            ' Only the back colour, fore colour and font are taken from the styles here, unlike
            ' the library, where a CellStyle also gives alignment, borders, margins, format and
            ' word wrap.
            For Each s As CellStyle In chain
                If s Is Nothing Then Continue For
                If Not s.BackColor.IsEmpty Then back = s.BackColor
                If Not s.ForeColor.IsEmpty Then fore = s.ForeColor
                If s.OwnFont IsNot Nothing Then font = s.OwnFont
            Next
        End Sub

        Private Function IsSelected(r As Integer, c As Integer) As Boolean
            If _curRow < 0 OrElse r < _rows.Fixed OrElse c < _cols.Fixed Then Return False
            Dim s As CellRange = Selection
            Return s.Contains(r, c) AndAlso Not (r = _curRow AndAlso c = _curCol AndAlso _selectionMode <> SelectionModeEnum.Row)
        End Function

        Private Sub DrawCell(g As Graphics, r As Integer, c As Integer, rect As Rectangle, showSelection As Boolean)
            Dim back As Color, fore As Color, font As Font = Nothing
            ResolveStyle(r, c, back, fore, font)
            Dim fixedCell As Boolean = r < _rows.Fixed OrElse c < _cols.Fixed
            If showSelection AndAlso IsSelected(r, c) Then
                Dim h As CellStyle = _styles("Highlight")
                If Not h.BackColor.IsEmpty Then back = h.BackColor
                If Not h.ForeColor.IsEmpty Then fore = h.ForeColor
            End If
            Using b As New SolidBrush(back)
                g.FillRectangle(b, rect)
            End Using
            Dim inner As Rectangle = Rectangle.FromLTRB(rect.Left + 2, rect.Top + 1, rect.Right - 3, rect.Bottom - 1)
            Dim ci As CellInfo = _rows._list(r).Cell(_cols._list(c), False)
            If ci IsNot Nothing AndAlso ci.Image IsNot Nothing Then
                Dim img As Image = ci.Image
                Dim ih As Integer = Math.Min(img.Height, inner.Height)
                Dim iw As Integer = If(img.Height > 0, img.Width * ih \ img.Height, 0)
                g.DrawImage(img, New Rectangle(inner.Left, inner.Top + (inner.Height - ih) \ 2, iw, ih))
                inner = Rectangle.FromLTRB(inner.Left + iw + 2, inner.Top, inner.Right, inner.Bottom)
            End If
            If IsCheckCell(r, c) Then
                Dim v As Object = GetData(r, c)
                Dim sz As Integer = Math.Min(13, Math.Min(rect.Width, rect.Height) - 2)
                If sz > 4 Then
                    Dim box As New Rectangle(rect.Left + (rect.Width - sz) \ 2, rect.Top + (rect.Height - sz) \ 2, sz, sz)
                    ControlPaint.DrawCheckBox(g, box, If(TypeOf v Is Boolean AndAlso CBool(v), ButtonState.Checked Or ButtonState.Flat, ButtonState.Flat))
                End If
            Else
                Dim text As String = GetDataDisplay(r, c)
                If text <> "" Then
                    Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis
                    If text.Contains(vbLf) Then flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak
                    Select Case AlignmentOf(r, c, fixedCell)
                        Case TextAlignEnum.CenterCenter : flags = flags Or TextFormatFlags.HorizontalCenter
                        Case Else
                            Dim v As Object = GetData(r, c)
                            If Not fixedCell AndAlso IsNumericValue(v) Then flags = flags Or TextFormatFlags.Right
                    End Select
                    TextRenderer.DrawText(g, text, font, inner, fore, flags)
                End If
            End If
            Using p As New Pen(If(fixedCell, SystemColors.ControlDark, Color.FromArgb(218, 220, 221)))
                g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
                g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
            End Using
            If showSelection AndAlso r = _curRow AndAlso c = _curCol AndAlso Focused AndAlso Not fixedCell Then
                ControlPaint.DrawFocusRectangle(g, Rectangle.FromLTRB(rect.Left, rect.Top, rect.Right - 1, rect.Bottom - 1))
            End If
        End Sub

        Private Function AlignmentOf(r As Integer, c As Integer, fixedCell As Boolean) As TextAlignEnum
            Dim row As Row = _rows._list(r)
            Dim col As Column = _cols._list(c)
            If fixedCell Then
                If row.TextAlignFixed <> TextAlignEnum.GeneralCenter Then Return row.TextAlignFixed
                If col.TextAlignFixed <> TextAlignEnum.GeneralCenter Then Return col.TextAlignFixed
            End If
            If row.TextAlign <> TextAlignEnum.GeneralCenter Then Return row.TextAlign
            Return col.TextAlign
        End Function

        ''' <summary>A data cell of a Boolean column (or holding a Boolean) shows and toggles a check box.</summary>
        Friend Function IsCheckCell(r As Integer, c As Integer) As Boolean
            If r < _rows.Fixed OrElse c < _cols.Fixed Then Return False
            If _rows._list(r)._isNode Then Return False
            Dim col As Column = _cols._list(c)
            If col.DataType Is GetType(Boolean) Then Return True
            Return col.DataType Is Nothing AndAlso TypeOf GetData(r, c) Is Boolean
        End Function

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

#End Region

#Region "Mouse"

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If _editor IsNot Nothing AndAlso Not EndEditing(True) Then Return
            If CanFocus Then Focus()
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then
                Dim rr As Integer, cc As Integer
                HitTest(e.Location, rr, cc)
                If rr >= _rows.Fixed AndAlso cc >= _cols.Fixed AndAlso Not Selection.Contains(rr, cc) Then MoveCursor(rr, cc, False)
                Return
            End If
            Dim rc As Integer = ResizeColAt(e.Location)
            If rc >= 0 Then
                _resizeCol = rc
                _resizeStartX = e.X
                _resizeStartW = _cols(rc).Width
                Return
            End If
            Dim r As Integer, c As Integer
            HitTest(e.Location, r, c)
            If r < 0 OrElse c < 0 Then Return
            If r < _rows.Fixed Then
                _headerDownCol = If(c >= _cols.Fixed, c, -1)
                Return
            End If
            If c < _cols.Fixed Then
                MoveCursor(r, Math.Max(_cols.Fixed, Math.Max(_curCol, 0)), (ModifierKeys And Keys.Shift) <> 0)
                Return
            End If
            MoveCursor(r, c, (ModifierKeys And Keys.Shift) <> 0)
            If _curRow = r AndAlso _curCol = c AndAlso IsCheckCell(r, c) Then
                Dim rect As Rectangle = GetCellRect(r, c)
                Dim sz As Integer = Math.Min(13, Math.Min(rect.Width, rect.Height) - 2)
                Dim box As New Rectangle(rect.Left + (rect.Width - sz) \ 2, rect.Top + (rect.Height - sz) \ 2, sz, sz)
                If box.Contains(e.Location) Then ToggleCheck(r, c) : Return
            End If
            _dragSelecting = True
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim r As Integer, c As Integer
            HitTest(e.Location, r, c)
            _mouseRow = r : _mouseCol = c
            If _resizeCol >= 0 Then
                _cols(_resizeCol).Width = Math.Max(1, _resizeStartW + e.X - _resizeStartX)
                Return
            End If
            Cursor = If(ResizeColAt(e.Location) >= 0, Cursors.VSplit, Cursors.Default)
            If _dragSelecting AndAlso r >= _rows.Fixed AndAlso c >= _cols.Fixed Then
                If r <> _curRow OrElse c <> _curCol Then MoveCursor(r, c, True)
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _mouseRow = -1 : _mouseCol = -1
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _dragSelecting = False
            If _resizeCol >= 0 Then
                Dim c As Integer = _resizeCol
                _resizeCol = -1
                RaiseEvent AfterResizeColumn(Me, New RowColEventArgs(-1, c))
                Return
            End If
            If _headerDownCol >= 0 Then
                Dim r As Integer, c As Integer
                HitTest(e.Location, r, c)
                Dim down As Integer = _headerDownCol
                _headerDownCol = -1
                If c = down AndAlso r >= 0 AndAlso r < _rows.Fixed AndAlso AllowSorting <> AllowSortingEnum.None AndAlso _cols(c).AllowSorting Then
                    _sortDescending = (_sortCol = c AndAlso Not _sortDescending)
                    _sortCol = c
                    SortOn(c, _sortDescending)
                End If
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim r As Integer, c As Integer
            HitTest(e.Location, r, c)
            If r = _curRow AndAlso c = _curCol AndAlso r >= _rows.Fixed AndAlso c >= _cols.Fixed AndAlso Not IsCheckCell(r, c) Then
                BeginEdit(r, c, Nothing)
            End If
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If _editor IsNot Nothing Then EndEditing(True)
            _scrollY -= Math.Sign(e.Delta) * 3 * _rows.DefaultSize
            UpdateScrollBars()
            Invalidate()
        End Sub

        ''' <summary>Column whose right edge in a fixed row is under the point, when resizing is allowed.</summary>
        Private Function ResizeColAt(pt As Point) As Integer
            ' Any AllowResizing other than None lets column edges be dragged in this stub, and row
            ' edges are never dragged, unlike the library, where Rows or Both lets row edges in
            ' the fixed columns be dragged.
            If AllowResizing = AllowResizingEnum.None Then Return -1
            EnsureLayout()
            Dim a As Rectangle = CellArea
            If pt.Y < a.Top OrElse pt.Y >= a.Top + _fixedH Then Return -1
            For c As Integer = 0 To _cols.Count - 1
                If _colW(c) = 0 Then Continue For
                Dim rect As Rectangle = GetCellRect(0, c)
                If Math.Abs(pt.X - rect.Right) <= 3 Then Return c
            Next
            Return -1
        End Function

#End Region

#Region "Keyboard"

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End, Keys.Enter
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim extend As Boolean = e.Shift
            Dim r As Integer = _curRow, c As Integer = _curCol
            Dim page As Integer = Math.Max(1, (CellArea.Height - _fixedH) \ Math.Max(1, _rows.DefaultSize))
            Select Case e.KeyCode
                Case Keys.Up : r = NextVisibleRow(r, -1)
                Case Keys.Down : r = NextVisibleRow(r, 1)
                Case Keys.Left : c = NextVisibleCol(c, -1)
                Case Keys.Right : c = NextVisibleCol(c, 1)
                Case Keys.PageUp : r = NextVisibleRow(r, -page)
                Case Keys.PageDown : r = NextVisibleRow(r, page)
                Case Keys.Home : If e.Control Then r = NextVisibleRow(_rows.Fixed - 1, 1) Else c = NextVisibleCol(_cols.Fixed - 1, 1)
                Case Keys.End : If e.Control Then r = NextVisibleRow(_rows.Count, -1) Else c = NextVisibleCol(_cols.Count, -1)
                Case Keys.F2
                    If r >= 0 AndAlso c >= 0 Then BeginEdit(r, c, Nothing)
                    e.Handled = True : Return
                Case Keys.Enter
                    r = NextVisibleRow(r, 1)
                Case Keys.C
                    If e.Control AndAlso AutoClipboard Then CopySelection()
                    Return
                Case Else
                    Return
            End Select
            e.Handled = True
            If r >= _rows.Fixed AndAlso c >= _cols.Fixed Then MoveCursor(r, c, extend)
        End Sub

        Private Function NextVisibleRow(r As Integer, delta As Integer) As Integer
            If _rows.Count <= _rows.Fixed Then Return -1
            Dim stepDir As Integer = Math.Sign(delta)
            Dim target As Integer = Math.Max(_rows.Fixed, Math.Min(_rows.Count - 1, r + delta))
            Dim i As Integer = target
            While i >= _rows.Fixed AndAlso i < _rows.Count AndAlso Not _rows._list(i).Visible
                i += stepDir
            End While
            If i < _rows.Fixed OrElse i >= _rows.Count Then Return If(r >= _rows.Fixed AndAlso r < _rows.Count, r, -1)
            Return i
        End Function

        Private Function NextVisibleCol(c As Integer, delta As Integer) As Integer
            Dim i As Integer = c + delta
            While i >= _cols.Fixed AndAlso i < _cols.Count AndAlso Not _cols._list(i).Visible
                i += Math.Sign(delta)
            End While
            If i < _cols.Fixed OrElse i >= _cols.Count Then Return c
            Return i
        End Function

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse _curRow < _rows.Fixed OrElse _curCol < _cols.Fixed Then Return
            If e.KeyChar = " "c AndAlso IsCheckCell(_curRow, _curCol) Then
                ToggleCheck(_curRow, _curCol)
                e.Handled = True
                Return
            End If
            If Char.IsControl(e.KeyChar) Then Return
            If CanEdit(_curRow, _curCol) AndAlso Not IsCheckCell(_curRow, _curCol) Then
                BeginEdit(_curRow, _curCol, e.KeyChar)
                e.Handled = True
            ElseIf AutoSearch <> AutoSearchEnum.None Then
                If (Date.Now - _searchTime).TotalSeconds > 1 Then _searchText = ""
                _searchTime = Date.Now
                _searchText &= e.KeyChar
                Dim start As Integer = If(AutoSearch = AutoSearchEnum.FromTop, _rows.Fixed, _curRow)
                For r As Integer = start To _rows.Count - 1
                    If GetDataDisplay(r, _curCol).StartsWith(_searchText, StringComparison.CurrentCultureIgnoreCase) Then
                        MoveCursor(r, _curCol, False)
                        Exit For
                    End If
                Next
                e.Handled = True
            End If
        End Sub

        ''' <summary>Puts the selected cells on the clipboard as tab-separated text, with headers as ClipboardCopyMode says.</summary>
        Private Sub CopySelection()
            If _curRow < 0 OrElse _curCol < 0 Then Return
            Dim s As CellRange = Selection
            Dim sb As New System.Text.StringBuilder()
            Dim cols As New List(Of Integer)
            If ClipboardCopyMode = ClipboardCopyModeEnum.DataAndAllHeaders Then cols.AddRange(Enumerable.Range(0, _cols.Fixed))
            For c As Integer = s.LeftCol To s.RightCol
                If _cols._list(c).Visible Then cols.Add(c)
            Next
            Dim rows As New List(Of Integer)
            If ClipboardCopyMode <> ClipboardCopyModeEnum.DataOnly Then rows.AddRange(Enumerable.Range(0, _rows.Fixed))
            For r As Integer = s.TopRow To s.BottomRow
                If _rows._list(r).Visible Then rows.Add(r)
            Next
            For Each r As Integer In rows
                sb.AppendLine(String.Join(vbTab, cols.Select(Function(c) GetDataDisplay(r, c))))
            Next
            Try
                Clipboard.SetText(sb.ToString())
            Catch ex As Exception
                ' no clipboard to be had (no display owner); nothing copied
            End Try
        End Sub

#End Region

#Region "Editing"

        Private Function CanEdit(r As Integer, c As Integer) As Boolean
            If Not AllowEditing OrElse r < _rows.Fixed OrElse c < _cols.Fixed OrElse r >= _rows.Count OrElse c >= _cols.Count Then Return False
            Dim row As Row = _rows._list(r)
            Dim col As Column = _cols._list(c)
            Return col.AllowEditing AndAlso row.AllowEditing AndAlso Not row._isNode AndAlso col.Visible
        End Function

        ''' <summary>Toggles a check-box cell: BeforeEdit, ValidateEdit, the write, CellChecked and AfterEdit.</summary>
        Private Sub ToggleCheck(r As Integer, c As Integer)
            If Not CanEdit(r, c) Then Return
            Dim be As New RowColEventArgs(r, c)
            RaiseEvent BeforeEdit(Me, be)
            If be.Cancel Then Return
            Dim v As Object = GetData(r, c)
            Dim ve As New ValidateEditEventArgs(r, c)
            RaiseEvent ValidateEdit(Me, ve)
            If ve.Cancel Then Return
            SetData(r, c, Not (TypeOf v Is Boolean AndAlso CBool(v)))
            RaiseEvent CellChecked(Me, New RowColEventArgs(r, c))
            RaiseEvent AfterEdit(Me, New RowColEventArgs(r, c))
        End Sub

        ''' <summary>
        ''' Opens the editor on a cell (BeforeEdit and StartEdit may cancel): the column's Editor control, a
        ''' list for a ComboList, else a text box; firstChar starts the text with a typed character.
        ''' </summary>
        Private Function BeginEdit(r As Integer, c As Integer, firstChar As Char?) As Boolean
            If _editor IsNot Nothing Then Return False
            If Not CanEdit(r, c) Then Return False
            If IsCheckCell(r, c) Then ToggleCheck(r, c) : Return False
            Dim be As New RowColEventArgs(r, c)
            RaiseEvent BeforeEdit(Me, be)
            If be.Cancel Then Return False
            Dim col As Column = _cols._list(c)
            Dim ed As Control
            Dim value As Object = GetData(r, c)
            Dim text As String = If(value Is Nothing OrElse IsDBNull(value), "", If(TypeOf value Is Date, GetDataDisplay(r, c), value.ToString()))
            If col.Editor IsNot Nothing Then
                ed = col.Editor
                If TypeOf ed Is IGridCellEditor Then
                    DirectCast(ed, IGridCellEditor).SetEditValue(value)
                Else
                    ed.Text = text
                End If
            ElseIf col.ComboList <> "" Then
                If _comboEditor Is Nothing Then
                    _comboEditor = New ComboBox()
                    AddHandler _comboEditor.KeyDown, AddressOf Editor_KeyDown
                End If
                ' Each non-empty piece between pipes becomes a plain list item in this stub, so
                ' "..." is just one item, unlike the library, where a ComboList of "..." shows an
                ' ellipsis button that raises CellButtonClick.
                Dim list As String = col.ComboList
                _comboEditor.DropDownStyle = If(list.StartsWith("|"), ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
                _comboEditor.Items.Clear()
                For Each item As String In list.Split("|"c)
                    If item <> "" Then _comboEditor.Items.Add(item)
                Next
                If _comboEditor.DropDownStyle = ComboBoxStyle.DropDown Then
                    _comboEditor.Text = text
                Else
                    _comboEditor.SelectedIndex = _comboEditor.Items.IndexOf(text)
                End If
                ed = _comboEditor
            Else
                If _textEditor Is Nothing Then
                    _textEditor = New TextBox() With {.BorderStyle = System.Windows.Forms.BorderStyle.None}
                    AddHandler _textEditor.KeyDown, AddressOf Editor_KeyDown
                End If
                _textEditor.Multiline = text.Contains(vbLf)
                _textEditor.Text = If(firstChar.HasValue, firstChar.Value.ToString(), text)
                ed = _textEditor
            End If
            Dim se As New RowColEventArgs(r, c)
            RaiseEvent StartEdit(Me, se)
            If se.Cancel Then Return False
            _editor = ed
            _editRow = r
            _editCol = c
            EnsureVisible(r, c)
            If ed.Parent IsNot Me Then
                If ed.Parent IsNot Nothing Then ed.Parent.Controls.Remove(ed)
                Controls.Add(ed)
            End If
            Dim rect As Rectangle = RangeRect(GetMergedRange(r, c))
            ed.Bounds = Rectangle.Intersect(rect, CellArea)
            ed.Visible = True
            ed.BringToFront()
            AddHandler ed.Leave, AddressOf Editor_Leave
            If col.Editor IsNot Nothing Then AddHandler ed.KeyDown, AddressOf Editor_KeyDown
            ed.Focus()
            If ed Is _textEditor Then
                If firstChar.HasValue Then _textEditor.SelectionStart = _textEditor.TextLength Else _textEditor.SelectAll()
            End If
            Return True
        End Function

        Private Sub Editor_KeyDown(sender As Object, e As KeyEventArgs)
            Select Case e.KeyCode
                Case Keys.Escape
                    EndEditing(False)
                    e.Handled = True
                Case Keys.Enter
                    If sender Is _textEditor AndAlso _textEditor.Multiline AndAlso e.Shift Then Return
                    If EndEditing(True) Then MoveCursor(NextVisibleRow(_curRow, 1), _curCol, False)
                    e.Handled = True
                    e.SuppressKeyPress = True
                Case Keys.Tab
                    If EndEditing(True) Then MoveCursor(_curRow, NextVisibleCol(_curCol, If(e.Shift, -1, 1)), False)
                    e.Handled = True
                    e.SuppressKeyPress = True
                Case Keys.Up, Keys.Down
                    If sender Is _textEditor AndAlso Not _textEditor.Multiline Then
                        If EndEditing(True) Then MoveCursor(NextVisibleRow(_curRow, If(e.KeyCode = Keys.Up, -1, 1)), _curCol, False)
                        e.Handled = True
                    End If
            End Select
        End Sub

        Private Sub Editor_Leave(sender As Object, e As EventArgs)
            If _editor Is sender AndAlso Not _ending Then
                If TypeOf sender Is IGridCellEditor AndAlso DirectCast(sender, IGridCellEditor).KeepsEditing Then Return
                EndEditing(True)
            End If
        End Sub

        ''' <summary>Called by a column Editor control to commit (True) or drop (False) its value.</summary>
        Friend Sub EditorFinished(commit As Boolean)
            If EndEditing(commit) Then Focus()
        End Sub

        ''' <summary>
        ''' Closes the editor. To commit, ValidateEdit may cancel (the editor stays open and False is
        ''' returned); then the value is written (a new-row template adds an item to the bound list) and
        ''' AfterEdit is raised. A value that does not convert to the column's type is dropped.
        ''' </summary>
        Friend Function EndEditing(commit As Boolean) As Boolean
            If _editor Is Nothing OrElse _ending Then Return True
            _ending = True
            Try
                Dim ed As Control = _editor
                Dim r As Integer = _editRow, c As Integer = _editCol
                Dim committed As Boolean = False
                If commit Then
                    Dim ve As New ValidateEditEventArgs(r, c)
                    RaiseEvent ValidateEdit(Me, ve)
                    If ve.Cancel Then Return False
                    Dim value As Object
                    If TypeOf ed Is IGridCellEditor Then
                        value = DirectCast(ed, IGridCellEditor).GetEditValue()
                    Else
                        value = ed.Text
                    End If
                    Try
                        WriteEdited(r, c, value)
                        committed = True
                    Catch ex As Exception
                        committed = False
                    End Try
                End If
                RemoveHandler ed.Leave, AddressOf Editor_Leave
                If ed IsNot _textEditor AndAlso ed IsNot _comboEditor Then RemoveHandler ed.KeyDown, AddressOf Editor_KeyDown
                _editor = Nothing
                ed.Visible = False
                If ed.ContainsFocus Then Focus()
                If committed Then
                    RaiseEvent AfterEdit(Me, New RowColEventArgs(r, c))
                ElseIf r < _rows.Count AndAlso _rows._list(r)._isNew Then
                    RaiseEvent CancelAddRow(Me, New RowColEventArgs(r, c))
                End If
                Invalidate()
                Return True
            Finally
                _ending = False
            End Try
        End Function

        Private Sub WriteEdited(r As Integer, c As Integer, value As Object)
            Dim row As Row = _rows._list(r)
            Dim col As Column = _cols._list(c)
            If row._isNew AndAlso _bindingList IsNot Nothing Then
                If value Is Nothing OrElse value.ToString() = "" Then Throw New InvalidOperationException("nothing typed in the new row")
                Dim item As Object = _bindingList.AddNew()
                If col.BoundProp IsNot Nothing Then
                    Dim drv As DataRowView = TryCast(item, DataRowView)
                    If drv IsNot Nothing Then
                        drv(col.BoundProp.Name) = ConvertValue(value, col.BoundProp.PropertyType, DBNull.Value)
                    Else
                        col.BoundProp.SetValue(item, ConvertValue(value, col.BoundProp.PropertyType, Nothing))
                    End If
                End If
                If TypeOf item Is IEditableObject Then DirectCast(item, IEditableObject).EndEdit()
                RaiseEvent CellChanged(Me, New RowColEventArgs(r, c))
                Return
            End If
            SetData(r, c, value)
        End Sub

#End Region

    End Class

End Namespace
