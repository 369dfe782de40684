' Stand-in for the C1 FlexGrid object model (C1.Win.C1FlexGrid): rows, columns, cell ranges,
' styles and event arguments, with only the members the callers use.

Imports System.Drawing.Printing

Namespace C1.Win.C1FlexGrid

    ''' <summary>
    ''' What rows and columns share: position, visibility, merging, alignment, editing, style and user data.
    ''' </summary>
    Public MustInherit Class RowCol
        Friend _grid As C1FlexGrid
        Friend _index As Integer
        Private _visible As Boolean = True
        Private _allowMerging As Boolean
        Private _allowEditing As Boolean = True
        Private _textAlign As TextAlignEnum = TextAlignEnum.GeneralCenter
        Private _textAlignFixed As TextAlignEnum = TextAlignEnum.GeneralCenter
        Private _style As CellStyle
        Private _dataType As Type
        Private _format As String = ""

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
        End Sub

        ''' <summary>Position of the row or column in its collection.</summary>
        Public ReadOnly Property Index As Integer
            Get
                Return _index
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible <> value Then _visible = value : Changed()
            End Set
        End Property

        ''' <summary>Cells with equal contents merge along this row or column.</summary>
        Public Property AllowMerging As Boolean
            Get
                Return _allowMerging
            End Get
            Set(value As Boolean)
                _allowMerging = value : Changed()
            End Set
        End Property

        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(value As Boolean)
                _allowEditing = value
            End Set
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                Return _textAlign
            End Get
            Set(value As TextAlignEnum)
                _textAlign = value : Changed()
            End Set
        End Property

        ''' <summary>Alignment used in the fixed cells of this row or column.</summary>
        Public Property TextAlignFixed As TextAlignEnum
            Get
                Return _textAlignFixed
            End Get
            Set(value As TextAlignEnum)
                _textAlignFixed = value : Changed()
            End Set
        End Property

        Public Property Style As CellStyle
            Get
                Return _style
            End Get
            Set(value As CellStyle)
                _style = value : Changed()
            End Set
        End Property

        ''' <summary>Type that values written to the cells are converted to.</summary>
        Public Property DataType As Type
            Get
                Return _dataType
            End Get
            Set(value As Type)
                _dataType = value : Changed()
            End Set
        End Property

        ''' <summary>Format string used to show the values (as in ToString(format)).</summary>
        Public Property Format As String
            Get
                Return _format
            End Get
            Set(value As String)
                _format = If(value, "") : Changed()
            End Set
        End Property

        Public Property UserData As Object

        Friend Sub Changed()
            If _grid IsNot Nothing Then _grid.LayoutChanged()
        End Sub
    End Class

    ''' <summary>What a grid keeps for one cell besides a bound value.</summary>
    Friend Class CellInfo
        Public Data As Object
        Public Style As CellStyle
        Public Image As Image
        Public UserData As Object
    End Class

    ''' <summary>
    ''' A grid row. A bound row reads and writes the bound columns through its DataSource item; the fixed
    ''' columns, added columns and subtotal rows keep their own values.
    ''' </summary>
    Public Class Row
        Inherits RowCol
        Private _height As Integer = -1
        Friend _dataSource As Object
        Friend _isNew As Boolean
        Friend _isNode As Boolean
        Friend _level As Integer
        Friend _groupKey As Row
        Friend _groupOn As Integer
        Friend ReadOnly _cells As New Dictionary(Of Column, CellInfo)

        Friend Sub New(grid As C1FlexGrid)
            MyBase.New(grid)
        End Sub

        ''' <summary>Height in pixels; -1 when the row uses Rows.DefaultSize.</summary>
        Public Property Height As Integer
            Get
                Return _height
            End Get
            Set(value As Integer)
                _height = value : Changed()
            End Set
        End Property

        ''' <summary>The bound item (a DataRowView for a DataTable) or Nothing for an unbound row.</summary>
        Public ReadOnly Property DataSource As Object
            Get
                Return _dataSource
            End Get
        End Property

        ''' <summary>True for the template row that AllowAddNew shows below the data.</summary>
        Public ReadOnly Property IsNew As Boolean
            Get
                Return _isNew
            End Get
        End Property

        ''' <summary>True for a row that Subtotal inserted.</summary>
        Public ReadOnly Property IsNode As Boolean
            Get
                Return _isNode
            End Get
        End Property

        ''' <summary>Cell value by column index or name.</summary>
        Default Public Property Item(col As Integer) As Object
            Get
                Return _grid.GetData(_index, col)
            End Get
            Set(value As Object)
                _grid.SetData(_index, col, value)
            End Set
        End Property

        Default Public Property Item(colName As String) As Object
            Get
                Return _grid.GetData(_index, colName)
            End Get
            Set(value As Object)
                _grid.SetData(_index, colName, value)
            End Set
        End Property

        ''' <summary>Moves the row to another position.</summary>
        Public Sub Move(indexNew As Integer)
            _grid.Rows.MoveRow(Me, indexNew)
        End Sub

        ''' <summary>Bottom edge in grid coordinates (all rows laid out from the top, hidden ones taking none).</summary>
        Public ReadOnly Property Bottom As Integer
            Get
                Dim y As Integer = 0
                For i As Integer = 0 To _index
                    Dim r As Row = _grid.Rows(i)
                    If r.Visible Then y += r.HeightDisplay
                Next
                Return y
            End Get
        End Property

        Friend ReadOnly Property HeightDisplay As Integer
            Get
                Return If(_height < 0, _grid.Rows.DefaultSize, _height)
            End Get
        End Property

        Friend Function Cell(col As Column, create As Boolean) As CellInfo
            Dim ci As CellInfo = Nothing
            If Not _cells.TryGetValue(col, ci) AndAlso create Then
                ci = New CellInfo()
                _cells(col) = ci
            End If
            Return ci
        End Function
    End Class

    ''' <summary>A grid column; a bound column takes its name and type from the data source.</summary>
    Public Class Column
        Inherits RowCol
        Private _name As String = ""
        Private _caption As String = ""
        Private _width As Integer = -1
        Private _editor As Control
        Private _comboList As String = ""
        Private _allowSorting As Boolean = True
        Friend BoundProp As PropertyDescriptor

        Friend Sub New(grid As C1FlexGrid)
            MyBase.New(grid)
        End Sub

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = If(value, "")
            End Set
        End Property

        ''' <summary>Header text, shown in the first fixed row.</summary>
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "") : Changed()
            End Set
        End Property

        ''' <summary>Width in pixels (Cols.DefaultSize unless set).</summary>
        Public Property Width As Integer
            Get
                Return If(_width < 0, _grid.Cols.DefaultSize, _width)
            End Get
            Set(value As Integer)
                _width = value : Changed()
            End Set
        End Property

        ''' <summary>Right edge in grid coordinates (all columns laid out from the left, hidden ones taking none).</summary>
        Public ReadOnly Property Right As Integer
            Get
                Dim x As Integer = 0
                For i As Integer = 0 To _index
                    Dim c As Column = _grid.Cols(i)
                    If c.Visible Then x += c.Width
                Next
                Return x
            End Get
        End Property

        ''' <summary>Control used to edit the cells of this column instead of the grid's text box.</summary>
        Public Property Editor As Control
            Get
                Return _editor
            End Get
            Set(value As Control)
                _editor = value
            End Set
        End Property

        ''' <summary>Choices offered when a cell is edited, separated by "|"; a leading "|" lets any text be typed.</summary>
        Public Property ComboList As String
            Get
                Return _comboList
            End Get
            Set(value As String)
                _comboList = If(value, "")
            End Set
        End Property

        Public Property AllowSorting As Boolean
            Get
                Return _allowSorting
            End Get
            Set(value As Boolean)
                _allowSorting = value
            End Set
        End Property

    End Class

    ''' <summary>The grid's rows: count, fixed rows, default height, add, insert, remove.</summary>
    Public Class RowCollection
        Implements IEnumerable
        Private ReadOnly _grid As C1FlexGrid
        Friend ReadOnly _list As New List(Of Row)
        Private _fixed As Integer = 1
        Private _defaultSize As Integer = 20
        Private _minSize As Integer
        ''' <summary>The row that was first when the rows were last counted (its cells are the captions).</summary>
        Private _captionRow As Row

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return _list(index)
            End Get
        End Property

        ''' <summary>Number of rows, fixed ones included; setting it adds or removes rows at the end.</summary>
        Public Property Count As Integer
            Get
                Return _list.Count
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                While _list.Count > value
                    _list.RemoveAt(_list.Count - 1)
                End While
                While _list.Count < value
                    _list.Add(New Row(_grid))
                End While
                Reindex()
                _grid.RowsChanged()
            End Set
        End Property

        ''' <summary>
        ''' Number of header rows at the top. On a bound grid the data rows stay below them: header rows
        ''' are added or taken away above the first data row; unbound, the first rows become the headers.
        ''' </summary>
        Public Property Fixed As Integer
            Get
                Return _fixed
            End Get
            Set(value As Integer)
                value = Math.Max(0, value)
                If _grid.DataSource IsNot Nothing Then
                    While _fixed < value
                        _list.Insert(Math.Min(_fixed, _list.Count), New Row(_grid))
                        _fixed += 1
                    End While
                    While _fixed > value
                        If _fixed <= _list.Count Then _list.RemoveAt(_fixed - 1)
                        _fixed -= 1
                    End While
                    Reindex()
                End If
                _fixed = value
                If Count < _fixed Then Count = _fixed
                _grid.RowsChanged()
            End Set
        End Property

        ''' <summary>Height of rows whose Height is not set.</summary>
        Public Property DefaultSize As Integer
            Get
                Return _defaultSize
            End Get
            Set(value As Integer)
                _defaultSize = Math.Max(1, value)
                _grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>Smallest height AutoSizeRow gives a row.</summary>
        Public Property MinSize As Integer
            Get
                Return _minSize
            End Get
            Set(value As Integer)
                _minSize = value
            End Set
        End Property

        ''' <summary>Adds an unbound row at the end and returns it.</summary>
        Public Function Add() As Row
            Return Insert(_list.Count)
        End Function

        ''' <summary>Inserts an unbound row at the index and returns it.</summary>
        Public Function Insert(index As Integer) As Row
            Dim r As New Row(_grid)
            _list.Insert(index, r)
            Reindex()
            _grid.RowsChanged()
            Return r
        End Function

        Public Sub Remove(index As Integer)
            _list.RemoveAt(index)
            Reindex()
            _grid.RowsChanged()
        End Sub

        Public Sub Remove(row As Row)
            If _list.Remove(row) Then
                Reindex()
                _grid.RowsChanged()
            End If
        End Sub

        Friend Sub MoveRow(row As Row, indexNew As Integer)
            _list.Remove(row)
            indexNew = Math.Max(0, Math.Min(indexNew, _list.Count))
            _list.Insert(indexNew, row)
            Reindex()
            _grid.RowsChanged()
        End Sub

        Friend Sub Reindex()
            For i As Integer = 0 To _list.Count - 1
                _list(i)._index = i
            Next
            CaptionRowMoved()
        End Sub

        ''' <summary>
        ''' The captions are the cells of the first fixed row: when another unbound row comes first (the
        ''' caption row moved down, or a row put above it), the former first row keeps the captions as its
        ''' own cell values and the new first row's values become the captions.
        ''' </summary>
        Private Sub CaptionRowMoved()
            Dim first As Row = If(_fixed > 0 AndAlso _list.Count > 0, _list(0), Nothing)
            If first Is _captionRow Then Return
            If first IsNot Nothing AndAlso first._dataSource Is Nothing AndAlso _captionRow IsNot Nothing AndAlso _grid.Cols IsNot Nothing AndAlso _list.Contains(_captionRow) Then
                For Each c As Column In _grid.Cols
                    _captionRow.Cell(c, True).Data = c.Caption
                    Dim ci As CellInfo = first.Cell(c, False)
                    c.Caption = If(ci Is Nothing OrElse ci.Data Is Nothing OrElse IsDBNull(ci.Data), "", ci.Data.ToString())
                    If ci IsNot Nothing Then ci.Data = Nothing
                Next
            End If
            _captionRow = first
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>The grid's columns: count, fixed and frozen columns, lookup by index or name.</summary>
    Public Class ColumnCollection
        Implements IEnumerable
        Private ReadOnly _grid As C1FlexGrid
        Friend ReadOnly _list As New List(Of Column)
        Private _fixed As Integer = 1
        Private _frozen As Integer
        Private _defaultSize As Integer = 75

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return _list(index)
            End Get
        End Property

        ''' <summary>The column with that name (case ignored), or Nothing.</summary>
        Default Public ReadOnly Property Item(name As String) As Column
            Get
                Dim i As Integer = IndexOf(name)
                Return If(i < 0, Nothing, _list(i))
            End Get
        End Property

        Public Function Contains(name As String) As Boolean
            Return IndexOf(name) >= 0
        End Function

        ''' <summary>Index of the column with that name (case ignored), or -1.</summary>
        Public Function IndexOf(name As String) As Integer
            If name Is Nothing Then Return -1
            For i As Integer = 0 To _list.Count - 1
                If String.Equals(_list(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Property Count As Integer
            Get
                Return _list.Count
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                While _list.Count > value
                    RemoveCells(_list(_list.Count - 1))
                    _list.RemoveAt(_list.Count - 1)
                End While
                While _list.Count < value
                    _list.Add(New Column(_grid))
                End While
                Reindex()
                _grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>Number of header columns at the left.</summary>
        Public Property Fixed As Integer
            Get
                Return _fixed
            End Get
            Set(value As Integer)
                _fixed = Math.Max(0, value)
                If Count < _fixed Then Count = _fixed
                _grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>Number of scrollable columns that stay in view at the left.</summary>
        Public Property Frozen As Integer
            Get
                Return _frozen
            End Get
            Set(value As Integer)
                _frozen = Math.Max(0, value)
                _grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>Width of columns whose Width is not set.</summary>
        Public Property DefaultSize As Integer
            Get
                Return _defaultSize
            End Get
            Set(value As Integer)
                _defaultSize = Math.Max(1, value)
                _grid.LayoutChanged()
            End Set
        End Property

        Private Sub RemoveCells(c As Column)
            For Each r As Row In _grid.Rows._list
                r._cells.Remove(c)
            Next
        End Sub

        Friend Sub Reindex()
            For i As Integer = 0 To _list.Count - 1
                _list(i)._index = i
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A block of cells r1..r2 by c1..c2 of a grid. r1/c1 is where the range starts and r2/c2 where it ends;
    ''' TopRow/BottomRow/LeftCol/RightCol give the ordered bounds. Style, Data and UserData apply to every cell.
    ''' </summary>
    Public Class CellRange
        Friend _grid As C1FlexGrid
        Public r1 As Integer
        Public c1 As Integer
        Public r2 As Integer
        Public c2 As Integer

        Friend Sub New(grid As C1FlexGrid, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            _grid = grid
            r1 = row1 : c1 = col1 : r2 = row2 : c2 = col2
        End Sub

        Public ReadOnly Property TopRow As Integer
            Get
                Return Math.Min(r1, r2)
            End Get
        End Property

        Public ReadOnly Property BottomRow As Integer
            Get
                Return Math.Max(r1, r2)
            End Get
        End Property

        Public ReadOnly Property LeftCol As Integer
            Get
                Return Math.Min(c1, c2)
            End Get
        End Property

        Public ReadOnly Property RightCol As Integer
            Get
                Return Math.Max(c1, c2)
            End Get
        End Property

        Friend Function Contains(row As Integer, col As Integer) As Boolean
            Return row >= TopRow AndAlso row <= BottomRow AndAlso col >= LeftCol AndAlso col <= RightCol
        End Function

        Friend Function Intersects(other As CellRange) As Boolean
            Return Not (other.BottomRow < TopRow OrElse other.TopRow > BottomRow OrElse
                        other.RightCol < LeftCol OrElse other.LeftCol > RightCol)
        End Function

        Friend ReadOnly Property IsSingleCell As Boolean
            Get
                Return r1 = r2 AndAlso c1 = c2
            End Get
        End Property

        ''' <summary>Style of the first cell; setting it styles every cell of the range.</summary>
        Public Property Style As CellStyle
            Get
                Return _grid.GetCellStyle(TopRow, LeftCol)
            End Get
            Set(value As CellStyle)
                For r As Integer = TopRow To BottomRow
                    For c As Integer = LeftCol To RightCol
                        _grid.SetCellStyle(r, c, value)
                    Next
                Next
            End Set
        End Property

        ''' <summary>Value of the first cell; setting it writes every cell of the range.</summary>
        Public Property Data As Object
            Get
                Return _grid.GetData(TopRow, LeftCol)
            End Get
            Set(value As Object)
                For r As Integer = TopRow To BottomRow
                    For c As Integer = LeftCol To RightCol
                        _grid.SetData(r, c, value)
                    Next
                Next
            End Set
        End Property

    End Class

    ''' <summary>The custom merged ranges of a grid.</summary>
    Public Class CellRangeCollection
        Implements IEnumerable
        Private ReadOnly _grid As C1FlexGrid
        Friend ReadOnly _list As New List(Of CellRange)

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
        End Sub

        Public Function Add(range As CellRange) As Integer
            _list.Add(range)
            _grid.LayoutChanged()
            Return _list.Count - 1
        End Function

        ''' <summary>Adds the range; with removeOverlapping the ranges it overlaps are removed first.</summary>
        Public Function Add(range As CellRange, removeOverlapping As Boolean) As Integer
            If removeOverlapping Then _list.RemoveAll(Function(x) x.Intersects(range))
            Return Add(range)
        End Function

        Public Sub Clear()
            _list.Clear()
            _grid.LayoutChanged()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>A named set of cell colours and font; empty members take the Normal style's.</summary>
    Public Class CellStyle
        Friend _owner As C1FlexGrid
        Private _name As String
        Private _backColor As Color = Color.Empty
        Private _foreColor As Color = Color.Empty
        Private _font As Font

        Friend Sub New(owner As C1FlexGrid, name As String)
            _owner = owner
            _name = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value : Changed()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value : Changed()
            End Set
        End Property

        ''' <summary>The style's font; one not set reads as the grid's font.</summary>
        Public Property Font As Font
            Get
                Return If(_font, _owner?.Font)
            End Get
            Set(value As Font)
                _font = value : Changed()
            End Set
        End Property

        ''' <summary>The font set on this style itself, or Nothing.</summary>
        Friend ReadOnly Property OwnFont As Font
            Get
                Return _font
            End Get
        End Property

        Private Sub Changed()
            If _owner IsNot Nothing Then _owner.Invalidate()
        End Sub
    End Class

    ''' <summary>
    ''' The grid's named styles. Normal, Alternate, Fixed, Highlight and Subtotal are the grid's own; any
    ''' other name the code asks for is made on first use, empty (it shows as Normal until given colours).
    ''' </summary>
    Public Class CellStyleCollection
        Implements IEnumerable
        Private ReadOnly _grid As C1FlexGrid
        Private ReadOnly _list As New List(Of CellStyle)

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
            Add("Normal")
            Add("Alternate")
            Add("Fixed").BackColor = SystemColors.Control
            Dim h As CellStyle = Add("Highlight")
            h.BackColor = SystemColors.Highlight
            h.ForeColor = SystemColors.HighlightText
            Add("Subtotal").BackColor = Color.FromArgb(235, 235, 235)
        End Sub

        Default Public ReadOnly Property Item(name As String) As CellStyle
            Get
                For Each s As CellStyle In _list
                    If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
                Next
                Return Add(name)
            End Get
        End Property

        Public ReadOnly Property Normal As CellStyle
            Get
                Return Item("Normal")
            End Get
        End Property

        Public Function Contains(name As String) As Boolean
            Return _list.Exists(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Adds an empty style with that name and returns it.</summary>
        Public Function Add(name As String) As CellStyle
            Dim s As New CellStyle(_grid, name)
            _list.Add(s)
            Return s
        End Function

        ''' <summary>Adds a style with that name, taking the colours and font of basedOn.</summary>
        Public Function Add(name As String, basedOn As CellStyle) As CellStyle
            Dim s As CellStyle = Add(name)
            If basedOn IsNot Nothing Then
                s.BackColor = basedOn.BackColor
                s.ForeColor = basedOn.ForeColor
                If basedOn.OwnFont IsNot Nothing Then s.Font = basedOn.OwnFont
            End If
            Return s
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>Outline settings: the column where subtotal captions go, and the indent.</summary>
    Public Class GridTree
        Private ReadOnly _grid As C1FlexGrid
        Private _column As Integer = -1

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
        End Sub

        Public Property Column As Integer
            Get
                Return _column
            End Get
            Set(value As Integer)
                _column = value
            End Set
        End Property

        Public Property Indent As Integer
    End Class

    ''' <summary>What PrintGrid prints with: the document (page settings, printer), page header and footer.</summary>
    Public Class GridPrinter
        Private ReadOnly _grid As C1FlexGrid
        Private WithEvents _doc As New PrintDocument()
        Private _image As Image
        Private _pageTop As Integer
        Friend Flags As PrintGridFlags

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
        End Sub

        Public ReadOnly Property PrintDocument As PrintDocument
            Get
                Return _doc
            End Get
        End Property

        Public Property Header As String = ""
        Public Property Footer As String = ""

        Private Sub Doc_BeginPrint(sender As Object, e As PrintEventArgs) Handles _doc.BeginPrint
            If _image IsNot Nothing Then _image.Dispose()
            _image = _grid.CreateImage()
            _pageTop = 0
        End Sub

        Private Sub Doc_EndPrint(sender As Object, e As PrintEventArgs) Handles _doc.EndPrint
            If _image IsNot Nothing Then _image.Dispose()
            _image = Nothing
        End Sub

        ''' <summary>Prints the grid image, scaled to the page width or the whole page as the flags ask, a page at a time.</summary>
        Private Sub Doc_PrintPage(sender As Object, e As PrintPageEventArgs) Handles _doc.PrintPage
            Dim area As Rectangle = e.MarginBounds
            Dim f As Font = _grid.Font
            Dim lineH As Integer = CInt(Math.Ceiling(f.GetHeight(e.Graphics)))
            If Header <> "" Then
                e.Graphics.DrawString(Header, f, Brushes.Black, area.Left, area.Top)
                area = New Rectangle(area.Left, area.Top + lineH, area.Width, area.Height - lineH)
            End If
            If Footer <> "" Then
                e.Graphics.DrawString(Footer, f, Brushes.Black, area.Left, area.Bottom - lineH)
                area = New Rectangle(area.Left, area.Top, area.Width, area.Height - lineH)
            End If
            If _image Is Nothing OrElse _image.Width = 0 OrElse _image.Height = 0 Then e.HasMorePages = False : Return
            Dim scale As Single = 1.0F
            If (Flags And PrintGridFlags.FitToPage) <> 0 Then
                scale = Math.Min(area.Width / CSng(_image.Width), area.Height / CSng(_image.Height))
            ElseIf (Flags And PrintGridFlags.FitToPageWidth) <> 0 Then
                scale = area.Width / CSng(_image.Width)
            End If
            If scale > 1.0F AndAlso (Flags And (PrintGridFlags.FitToPage Or PrintGridFlags.FitToPageWidth)) = 0 Then scale = 1.0F
            Dim sliceH As Integer = Math.Min(_image.Height - _pageTop, CInt(Math.Floor(area.Height / scale)))
            Dim src As New Rectangle(0, _pageTop, _image.Width, sliceH)
            Dim dst As New RectangleF(area.Left, area.Top, _image.Width * scale, sliceH * scale)
            e.Graphics.DrawImage(_image, dst, src, GraphicsUnit.Pixel)
            _pageTop += sliceH
            e.HasMorePages = _pageTop < _image.Height AndAlso sliceH > 0
        End Sub
    End Class

    ''' <summary>Row and column of the cell an event is about; Cancel stops what is about to happen.</summary>
    Public Class RowColEventArgs
        Inherits EventArgs
        Public Sub New(row As Integer, col As Integer)
            Me.Row = row
            Me.Col = col
        End Sub
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer
        Public Property Cancel As Boolean
    End Class

    Public Delegate Sub RowColEventHandler(sender As Object, e As RowColEventArgs)

    ''' <summary>The range before and after a change of the cursor or the selection.</summary>
    Public Class RangeEventArgs
        Inherits EventArgs
        Public Sub New(oldRange As CellRange, newRange As CellRange)
            Me.OldRange = oldRange
            Me.NewRange = newRange
        End Sub
        Public ReadOnly Property OldRange As CellRange
        Public ReadOnly Property NewRange As CellRange
    End Class

    Public Delegate Sub RangeEventHandler(sender As Object, e As RangeEventArgs)

    ''' <summary>The column the grid was sorted on.</summary>
    Public Class SortColEventArgs
        Inherits EventArgs
        Public Sub New(col As Integer, descending As Boolean)
            Me.Col = col
            Me.Descending = descending
        End Sub
        Public ReadOnly Property Col As Integer
        Public ReadOnly Property Descending As Boolean
    End Class

    Public Delegate Sub SortColEventHandler(sender As Object, e As SortColEventArgs)

    ''' <summary>The cell whose edit is being committed; Cancel keeps the editor open and the value unchanged.</summary>
    Public Class ValidateEditEventArgs
        Inherits EventArgs
        Public Sub New(row As Integer, col As Integer)
            Me.Row = row
            Me.Col = col
        End Sub
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer
        Public Property Cancel As Boolean
    End Class

    Public Delegate Sub ValidateEditEventHandler(sender As Object, e As ValidateEditEventArgs)

    ''' <summary>
    ''' A cell about to be drawn in DrawModeEnum.OwnerDraw: the handler may draw it itself, call DrawCell for
    ''' the normal drawing first, and set Handled so the grid draws nothing more.
    ''' </summary>
    Public Class OwnerDrawCellEventArgs
        Inherits EventArgs
        Private ReadOnly _painter As Action
        Friend Sub New(g As Graphics, row As Integer, col As Integer, bounds As Rectangle, painter As Action)
            Graphics = g
            Me.Row = row
            Me.Col = col
            Me.Bounds = bounds
            _painter = painter
        End Sub
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer
        Public ReadOnly Property Bounds As Rectangle
        Public Property Handled As Boolean

        ''' <summary>Draws the cell the normal way now and marks the event handled.</summary>
        Public Sub DrawCell()
            _painter()
            Handled = True
        End Sub
    End Class

    Public Delegate Sub OwnerDrawCellEventHandler(sender As Object, e As OwnerDrawCellEventArgs)

End Namespace
