' Stand-in for the C1 FlexGrid control (C1.Win.C1FlexGrid.C1FlexGrid): the data side of the grid
' (binding, cells, rows and columns, styles, merging, subtotals, cursor and selection). Drawing, mouse,
' keyboard and editing are in C1FlexGrid.View.vb; printing, images and sizing in C1FlexGrid.Output.vb.

Namespace C1.Win.C1FlexGrid

    ''' <summary>
    ''' A grid that shows a bound list (a DataTable, DataView or any IList) under its fixed header rows and
    ''' row-header column, or cells filled by code, and lets them be read, written, edited, merged and
    ''' subtotalled.
    ''' </summary>
    Partial Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _rows As RowCollection
        Private ReadOnly _cols As ColumnCollection
        Private ReadOnly _styles As CellStyleCollection
        Private ReadOnly _merged As CellRangeCollection
        Private ReadOnly _tree As GridTree
        Private ReadOnly _printer As GridPrinter
        Private _dataSource As Object
        Private _list As IList
        Private _bindingList As IBindingList
        Private _curRow As Integer = -1
        Private _curCol As Integer = -1
        Private _selRow As Integer = -1
        Private _selCol As Integer = -1
        Private _initializing As Boolean
        Private _columnInfo As String = ""
        Private _styleInfo As String = ""
        Private _allowMerging As AllowMergingEnum = AllowMergingEnum.None
        Private _allowMergingFixed As AllowMergingEnum = AllowMergingEnum.None
        Private _allowMergingFixedSet As Boolean
        Private _allowAddNew As Boolean

        ''' <summary>Raised when the cursor comes to a cell.</summary>
        Public Event EnterCell As EventHandler
        ''' <summary>Raised when the cursor leaves a cell.</summary>
        Public Event LeaveCell As EventHandler
        ''' <summary>Raised when the selection has changed.</summary>
        Public Event SelChange As EventHandler
        Public Event AfterSelChange As RangeEventHandler
        Public Event AfterRowColChange As RangeEventHandler
        ''' <summary>Raised before a cell is edited (also before a check box is toggled); Cancel stops it.</summary>
        Public Event BeforeEdit As RowColEventHandler
        ''' <summary>Raised when the editor is about to open; Cancel stops it.</summary>
        Public Event StartEdit As RowColEventHandler
        ''' <summary>Raised before an edited value is written; Cancel keeps the editor open.</summary>
        Public Event ValidateEdit As ValidateEditEventHandler
        ''' <summary>Raised after an edited value is written.</summary>
        Public Event AfterEdit As RowColEventHandler
        ''' <summary>Raised whenever a cell value is written.</summary>
        Public Event CellChanged As RowColEventHandler
        ''' <summary>Raised after the user toggles a check-box cell.</summary>
        Public Event CellChecked As RowColEventHandler
        Public Event AfterSort As SortColEventHandler
        Public Event AfterResizeColumn As RowColEventHandler
        Public Event AfterResizeRow As RowColEventHandler
        ''' <summary>Raised when an edit of the new-row template is abandoned.</summary>
        Public Event CancelAddRow As RowColEventHandler
        ''' <summary>Raised for every cell drawn when DrawMode is OwnerDraw.</summary>
        Public Event OwnerDrawCell As OwnerDrawCellEventHandler

        Public Sub New()
            _rows = New RowCollection(Me)
            _cols = New ColumnCollection(Me)
            _styles = New CellStyleCollection(Me)
            _merged = New CellRangeCollection(Me)
            _tree = New GridTree(Me)
            _printer = New GridPrinter(Me)
            InitView()
            _initializing = True
            _rows.Count = 50
            _cols.Count = 10
            _initializing = False
        End Sub

#Region "Collections and settings"

        Public ReadOnly Property Rows As RowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return _cols
            End Get
        End Property

        Public ReadOnly Property Styles As CellStyleCollection
            Get
                Return _styles
            End Get
        End Property

        ''' <summary>Ranges merged by code (used when AllowMerging is Custom).</summary>
        Public ReadOnly Property MergedRanges As CellRangeCollection
            Get
                Return _merged
            End Get
        End Property

        Public ReadOnly Property Tree As GridTree
            Get
                Return _tree
            End Get
        End Property

        Public ReadOnly Property PrintParameters As GridPrinter
            Get
                Return _printer
            End Get
        End Property

        Public Property AllowEditing As Boolean = True
        Public Property AllowAddNew As Boolean
            Get
                Return _allowAddNew
            End Get
            Set(value As Boolean)
                If _allowAddNew = value Then Return
                _allowAddNew = value
                If _list IsNot Nothing Then RebuildRows()
            End Set
        End Property

        ''' <summary>How cells with equal contents merge (Custom: only MergedRanges).</summary>
        Public Property AllowMerging As AllowMergingEnum
            Get
                Return _allowMerging
            End Get
            Set(value As AllowMergingEnum)
                _allowMerging = value
                LayoutChanged()
            End Set
        End Property

        ''' <summary>How the fixed cells merge; they follow AllowMerging until this is set.</summary>
        Public Property AllowMergingFixed As AllowMergingEnum
            Get
                Return If(_allowMergingFixedSet, _allowMergingFixed, _allowMerging)
            End Get
            Set(value As AllowMergingEnum)
                _allowMergingFixed = value
                _allowMergingFixedSet = True
                LayoutChanged()
            End Set
        End Property

        Public Property AllowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
        Public Property AllowResizing As AllowResizingEnum = AllowResizingEnum.Both
        Public Property AllowDragging As AllowDraggingEnum = AllowDraggingEnum.None
        Public Property AllowFiltering As Boolean
        Public Property AllowFreezing As AllowFreezingEnum = AllowFreezingEnum.None
        ''' <summary>Ctrl+C copies the selection (as ClipboardCopyMode says).</summary>
        Public Property AutoClipboard As Boolean
        Public Property ClipboardCopyMode As ClipboardCopyModeEnum = ClipboardCopyModeEnum.DataOnly
        Public Property AutoResize As Boolean
        ''' <summary>Typing a letter on a read-only column moves to the next cell starting with it.</summary>
        Public Property AutoSearch As AutoSearchEnum = AutoSearchEnum.None
        Public Property ScrollOptions As ScrollFlags = ScrollFlags.None
        Public Property ShowCellLabels As Boolean
        Public Property ShowThemedHeaders As ShowThemedHeadersEnum = ShowThemedHeadersEnum.Both
        Public Property VisualStyle As VisualStyle = VisualStyle.Custom
        Public Property SubtotalPosition As SubtotalPositionEnum = SubtotalPositionEnum.AboveData

        Private _extendLastCol As Boolean
        ''' <summary>The last visible column widens to fill the control.</summary>
        Public Property ExtendLastCol As Boolean
            Get
                Return _extendLastCol
            End Get
            Set(value As Boolean)
                _extendLastCol = value
                LayoutChanged()
            End Set
        End Property

        Private _selectionMode As SelectionModeEnum = SelectionModeEnum.Default
        ''' <summary>Row: a click selects whole rows.</summary>
        Public Property SelectionMode As SelectionModeEnum
            Get
                Return _selectionMode
            End Get
            Set(value As SelectionModeEnum)
                _selectionMode = value
                Invalidate()
            End Set
        End Property

        Private _drawMode As DrawModeEnum = DrawModeEnum.Normal
        ''' <summary>OwnerDraw raises OwnerDrawCell for each cell drawn.</summary>
        Public Property DrawMode As DrawModeEnum
            Get
                Return _drawMode
            End Get
            Set(value As DrawModeEnum)
                _drawMode = value
                Invalidate()
            End Set
        End Property

        Private _borderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.Fixed3D
        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum
            Get
                Return _borderStyle
            End Get
            Set(value As Util.BaseControls.BorderStyleEnum)
                _borderStyle = value
                LayoutChanged()
            End Set
        End Property

        ''' <summary>
        ''' Designer layout of the columns: "count,fixed,...,Columns:" then per column "index{Key:Value;...}"
        ''' separated by tabs (Width, Visible, Name, Caption, AllowEditing are applied).
        ''' </summary>
        Public Property ColumnInfo As String
            Get
                Return _columnInfo
            End Get
            Set(value As String)
                _columnInfo = If(value, "")
                ApplyColumnInfo(_columnInfo)
            End Set
        End Property

        ''' <summary>Designer styles: "Name{BackColor:...;ForeColor:...;}" separated by tabs.</summary>
        Public Property StyleInfo As String
            Get
                Return _styleInfo
            End Get
            Set(value As String)
                _styleInfo = If(value, "")
                ApplyStyleInfo(_styleInfo)
            End Set
        End Property

        Private Sub ApplyColumnInfo(info As String)
            Dim k As Integer = info.IndexOf("Columns:", StringComparison.Ordinal)
            Dim head As String = If(k >= 0, info.Substring(0, k), info)
            Dim parts() As String = head.Split(","c)
            Dim n As Integer
            If parts.Length > 0 AndAlso Integer.TryParse(parts(0), n) Then _cols.Count = n
            If parts.Length > 1 AndAlso Integer.TryParse(parts(1), n) Then _cols.Fixed = n
            If k < 0 Then Return
            For Each item As String In info.Substring(k + 8).Split(ControlChars.Tab)
                Dim b As Integer = item.IndexOf("{"c)
                Dim e As Integer = item.LastIndexOf("}"c)
                Dim idx As Integer
                If b < 0 OrElse e < b OrElse Not Integer.TryParse(item.Substring(0, b), idx) Then Continue For
                If idx < 0 OrElse idx >= _cols.Count Then Continue For
                Dim col As Column = _cols(idx)
                For Each kv As String In item.Substring(b + 1, e - b - 1).Split(";"c)
                    Dim p As Integer = kv.IndexOf(":"c)
                    If p < 0 Then Continue For
                    Dim key As String = kv.Substring(0, p).Trim()
                    Dim v As String = kv.Substring(p + 1)
                    Select Case key.ToLowerInvariant()
                        Case "width" : If Integer.TryParse(v, n) Then col.Width = n
                        Case "visible" : col.Visible = Not String.Equals(v, "False", StringComparison.OrdinalIgnoreCase)
                        Case "name" : col.Name = v
                        Case "caption" : col.Caption = v
                        Case "allowediting" : col.AllowEditing = Not String.Equals(v, "False", StringComparison.OrdinalIgnoreCase)
                    End Select
                Next
            Next
        End Sub

        Private Sub ApplyStyleInfo(info As String)
            For Each item As String In info.Split(ControlChars.Tab, ControlChars.Cr, ControlChars.Lf)
                Dim b As Integer = item.IndexOf("{"c)
                Dim e As Integer = item.LastIndexOf("}"c)
                If b <= 0 OrElse e < b Then Continue For
                Dim st As CellStyle = _styles(item.Substring(0, b).Trim())
                For Each kv As String In item.Substring(b + 1, e - b - 1).Split(";"c)
                    Dim p As Integer = kv.IndexOf(":"c)
                    If p < 0 Then Continue For
                    Dim key As String = kv.Substring(0, p).Trim().ToLowerInvariant()
                    Dim v As String = kv.Substring(p + 1).Trim()
                    Try
                        Select Case key
                            Case "backcolor" : st.BackColor = ColorTranslator.FromHtml(v)
                            Case "forecolor" : st.ForeColor = ColorTranslator.FromHtml(v)
                        End Select
                    Catch ex As Exception
                        ' a colour this parser does not read leaves the style as it is
                    End Try
                Next
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            LayoutChanged()
        End Sub

        ''' <summary>Rows were added, removed or moved: keeps the cursor on a row and redraws.</summary>
        Friend Sub RowsChanged()
            If _curRow >= _rows.Count Then
                _curRow = If(_rows.Count > _rows.Fixed, _rows.Count - 1, -1)
                _selRow = _curRow
            End If
            If _selRow >= _rows.Count Then _selRow = _curRow
            LayoutChanged()
        End Sub

        ''' <summary>Sizes, visibility or contents changed: updates the scroll bars and redraws.</summary>
        Friend Sub LayoutChanged()
            If _initializing Then Return
            If _curCol >= _cols.Count Then _curCol = _cols.Count - 1 : _selCol = _curCol
            _layoutValid = False
            _scrollDirty = True
            Invalidate()
        End Sub

#End Region

#Region "Binding"

        ''' <summary>
        ''' The bound data: a DataTable, DataView, DataSet (its first table) or IList. Binding makes one column
        ''' per data field (named after it) after the fixed columns and one row per item after the fixed rows;
        ''' Nothing leaves the fixed rows only.
        ''' </summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                Bind(value)
            End Set
        End Property

        Private Sub Bind(value As Object)
            EndEditing(False)
            If _bindingList IsNot Nothing Then RemoveHandler _bindingList.ListChanged, AddressOf List_ListChanged
            _dataSource = value
            _list = Nothing
            _bindingList = Nothing
            If TypeOf value Is DataSet Then
                Dim ds As DataSet = DirectCast(value, DataSet)
                If ds.Tables.Count > 0 Then _list = ds.Tables(0).DefaultView
            ElseIf value IsNot Nothing Then
                _list = TryCast(ListBindingHelper.GetList(value), IList)
            End If
            _bindingList = TryCast(_list, IBindingList)
            If _bindingList IsNot Nothing Then AddHandler _bindingList.ListChanged, AddressOf List_ListChanged
            _merged._list.Clear()
            If _rows._list.Count > _rows.Fixed Then _rows._list.RemoveRange(_rows.Fixed, _rows._list.Count - _rows.Fixed)
            RebuildColumns()
            RebuildRows()
            Dim r As Integer = If(_rows.Count > _rows.Fixed, _rows.Fixed, -1)
            Dim c As Integer = If(_curCol >= _cols.Fixed AndAlso _curCol < _cols.Count, _curCol, If(_cols.Count > _cols.Fixed, _cols.Fixed, -1))
            _curRow = -1 : _curCol = -1 : _selRow = -1 : _selCol = -1
            If r >= 0 Then MoveCursor(r, c, False)
            LayoutChanged()
        End Sub

        Private Sub RebuildColumns()
            Dim keep As List(Of Column) = _cols._list.Take(_cols.Fixed).ToList()
            For Each c As Column In _cols._list.Skip(_cols.Fixed)
                For Each r As Row In _rows._list
                    r._cells.Remove(c)
                Next
            Next
            For Each c As Column In keep
                c.BoundProp = Nothing
            Next
            _cols._list.Clear()
            _cols._list.AddRange(keep)
            If _list IsNot Nothing Then
                Dim table As DataTable = If(TypeOf _list Is DataView, DirectCast(_list, DataView).Table, Nothing)
                For Each p As PropertyDescriptor In ListBindingHelper.GetListItemProperties(_list)
                    If GetType(IList).IsAssignableFrom(p.PropertyType) Then Continue For
                    Dim col As New Column(Me)
                    col.Name = p.Name
                    col.BoundProp = p
                    col.Caption = If(table IsNot Nothing AndAlso table.Columns.Contains(p.Name), table.Columns(p.Name).Caption, p.DisplayName)
                    col.DataType = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                    col.AllowEditing = Not p.IsReadOnly
                    _cols._list.Add(col)
                Next
            End If
            _cols.Reindex()
        End Sub

        ''' <summary>
        ''' Makes one row per item of the bound list after the fixed rows (subtotal and added rows go); an
        ''' item that already had a row keeps it, with its styles and settings.
        ''' </summary>
        Private Sub RebuildRows()
            Dim keep As List(Of Row) = _rows._list.Take(_rows.Fixed).ToList()
            Dim old As New Dictionary(Of Object, Row)
            For Each r As Row In _rows._list.Skip(_rows.Fixed)
                If r._dataSource IsNot Nothing AndAlso Not old.ContainsKey(r._dataSource) Then old(r._dataSource) = r
            Next
            _rows._list.Clear()
            _rows._list.AddRange(keep)
            If _list IsNot Nothing Then
                For Each item As Object In _list
                    Dim drv As DataRowView = TryCast(item, DataRowView)
                    If drv IsNot Nothing AndAlso drv.IsNew Then Continue For
                    Dim r As Row = Nothing
                    If Not old.TryGetValue(item, r) Then
                        r = New Row(Me)
                        r._dataSource = item
                    End If
                    _rows._list.Add(r)
                Next
                If _allowAddNew AndAlso _bindingList IsNot Nothing AndAlso _bindingList.AllowNew Then
                    Dim nr As New Row(Me)
                    nr._isNew = True
                    _rows._list.Add(nr)
                End If
            End If
            _rows.Reindex()
            RowsChanged()
        End Sub

        Private _inOwnWrite As Boolean

        Private Sub List_ListChanged(sender As Object, e As ListChangedEventArgs)
            Select Case e.ListChangedType
                Case ListChangedType.ItemChanged
                    Invalidate()
                Case ListChangedType.PropertyDescriptorAdded, ListChangedType.PropertyDescriptorChanged, ListChangedType.PropertyDescriptorDeleted
                    RebuildColumns()
                    RebuildRows()
                Case Else
                    If _inOwnWrite AndAlso e.ListChangedType = ListChangedType.ItemAdded Then Return
                    Dim oldRow As Integer = _curRow
                    RebuildRows()
                    If oldRow >= _rows.Count Then
                        MoveCursor(If(_rows.Count > _rows.Fixed, _rows.Count - 1, -1), _curCol, False)
                    End If
            End Select
        End Sub

#End Region

#Region "Cells"

        ''' <summary>Cell value by row and column index or column name.</summary>
        Default Public Property Item(row As Integer, col As Integer) As Object
            Get
                Return GetData(row, col)
            End Get
            Set(value As Object)
                SetData(row, col, value)
            End Set
        End Property

        Default Public Property Item(row As Integer, colName As String) As Object
            Get
                Return GetData(row, colName)
            End Get
            Set(value As Object)
                SetData(row, colName, value)
            End Set
        End Property

        ''' <summary>
        ''' The value of a cell: the column caption for the first fixed row, the bound field for a bound row
        ''' and column, else the value written to the cell (Nothing when none).
        ''' </summary>
        Public Function GetData(row As Integer, col As Integer) As Object
            Dim r As Row = _rows(row)
            Dim c As Column = _cols(col)
            If row = 0 AndAlso _rows.Fixed > 0 Then Return c.Caption
            If r._dataSource IsNot Nothing AndAlso c.BoundProp IsNot Nothing Then Return c.BoundProp.GetValue(r._dataSource)
            Dim ci As CellInfo = r.Cell(c, False)
            Return If(ci Is Nothing, Nothing, ci.Data)
        End Function

        Public Function GetData(row As Integer, colName As String) As Object
            Return GetData(row, ColIndex(colName))
        End Function

        ''' <summary>
        ''' Writes a cell: the caption in the first fixed row, the bound field (converted to its type, empty
        ''' text and Nothing as DBNull) for a bound row and column, else the cell's own value (converted to the
        ''' column's DataType when it has one). Raises CellChanged.
        ''' </summary>
        Public Sub SetData(row As Integer, col As Integer, value As Object)
            Dim r As Row = _rows(row)
            Dim c As Column = _cols(col)
            If row = 0 AndAlso _rows.Fixed > 0 Then
                c.Caption = If(value Is Nothing OrElse IsDBNull(value), "", value.ToString())
            ElseIf r._dataSource IsNot Nothing AndAlso c.BoundProp IsNot Nothing Then
                Dim drv As DataRowView = TryCast(r._dataSource, DataRowView)
                If drv IsNot Nothing Then
                    Dim v As Object = ConvertValue(value, c.BoundProp.PropertyType, DBNull.Value)
                    _inOwnWrite = True
                    Try
                        drv.Row(c.BoundProp.Name) = v
                    Finally
                        _inOwnWrite = False
                    End Try
                Else
                    c.BoundProp.SetValue(r._dataSource, ConvertValue(value, c.BoundProp.PropertyType, Nothing))
                End If
            Else
                Dim v As Object = value
                If c.DataType IsNot Nothing Then
                    Try
                        v = ConvertValue(value, c.DataType, value)
                    Catch ex As Exception
                        v = value
                    End Try
                End If
                r.Cell(c, True).Data = v
            End If
            RaiseEvent CellChanged(Me, New RowColEventArgs(row, col))
            Invalidate()
        End Sub

        Public Sub SetData(row As Integer, colName As String, value As Object)
            SetData(row, ColIndex(colName), value)
        End Sub

        ''' <summary>Converts a value to a type the VB way; Nothing, DBNull and empty text give empty.</summary>
        Friend Shared Function ConvertValue(value As Object, type As Type, empty As Object) As Object
            Dim t As Type = If(Nullable.GetUnderlyingType(type), type)
            If value Is Nothing OrElse IsDBNull(value) Then Return empty
            If t Is GetType(Object) OrElse t.IsInstanceOfType(value) Then Return value
            If TypeOf value Is String AndAlso CStr(value).Trim() = "" Then
                Return If(t Is GetType(String), value, empty)
            End If
            Return CTypeDynamic(value, t)
        End Function

        Private Function ColIndex(colName As String) As Integer
            Dim i As Integer = _cols.IndexOf(colName)
            If i < 0 Then Throw New ArgumentException("The grid has no column named '" & colName & "'.", "colName")
            Return i
        End Function

        ''' <summary>Text shown for a cell: formatted with the column's Format; Boolean cells show a check box.</summary>
        Public Function GetDataDisplay(row As Integer, col As Integer) As String
            Dim v As Object = GetData(row, col)
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            Dim fmt As String = _cols(col).Format
            If fmt <> "" AndAlso TypeOf v Is IFormattable AndAlso row >= _rows.Fixed Then
                Try
                    Return DirectCast(v, IFormattable).ToString(fmt, Globalization.CultureInfo.CurrentCulture)
                Catch ex As FormatException
                    Return v.ToString()
                End Try
            End If
            If TypeOf v Is Date Then
                Dim d As Date = CDate(v)
                Return If(d.TimeOfDay = TimeSpan.Zero, d.ToShortDateString(), d.ToString())
            End If
            Return v.ToString()
        End Function

        Public Sub SetCellStyle(row As Integer, col As Integer, style As CellStyle)
            Dim r As Row = _rows(row)
            Dim c As Column = _cols(col)
            If style Is Nothing Then
                Dim ci As CellInfo = r.Cell(c, False)
                If ci IsNot Nothing Then ci.Style = Nothing
            Else
                r.Cell(c, True).Style = style
            End If
            Invalidate()
        End Sub

        Public Sub SetCellStyle(row As Integer, col As Integer, styleName As String)
            SetCellStyle(row, col, If(String.IsNullOrEmpty(styleName), Nothing, _styles(styleName)))
        End Sub

        Public Sub SetCellStyle(row As Integer, colName As String, style As CellStyle)
            SetCellStyle(row, ColIndex(colName), style)
        End Sub

        ''' <summary>The style set on the cell itself, or Nothing.</summary>
        Public Function GetCellStyle(row As Integer, col As Integer) As CellStyle
            Dim ci As CellInfo = _rows(row).Cell(_cols(col), False)
            Return If(ci Is Nothing, Nothing, ci.Style)
        End Function

        ''' <summary>Shows an image at the left of the cell (Nothing removes it).</summary>
        Public Sub SetCellImage(row As Integer, col As Integer, image As Image)
            _rows(row).Cell(_cols(col), True).Image = image
            Invalidate()
        End Sub

        Public Sub SetUserData(row As Integer, col As Integer, data As Object)
            _rows(row).Cell(_cols(col), True).UserData = data
        End Sub

        Public Sub SetUserData(row As Integer, colName As String, data As Object)
            SetUserData(row, ColIndex(colName), data)
        End Sub

        Public Function GetUserData(row As Integer, col As Integer) As Object
            Dim ci As CellInfo = _rows(row).Cell(_cols(col), False)
            Return If(ci Is Nothing, Nothing, ci.UserData)
        End Function

        Public Function GetCellRange(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer) As CellRange
            Return New CellRange(Me, row1, col1, row2, col2)
        End Function

        ''' <summary>Clears the contents, styles, images and user data of all cells and the captions.</summary>
        Public Sub Clear()
            EndEditing(False)
            For Each r As Row In _rows._list
                r._cells.Clear()
            Next
            For Each c As Column In _cols._list
                c.Caption = ""
            Next
            Invalidate()
        End Sub

        ''' <summary>Removes the row at that index.</summary>
        Public Sub RemoveItem(index As Integer)
            EndEditing(False)
            _rows.Remove(index)
        End Sub

        ''' <summary>
        ''' First row from rowStart whose cell in col has the value's text (whole text; case as asked),
        ''' or -1.
        ''' </summary>
        Public Function FindRow(value As Object, rowStart As Integer, col As Integer, caseSensitive As Boolean) As Integer
            Dim s As String = If(value Is Nothing, "", value.ToString())
            Dim cmp As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            For r As Integer = Math.Max(0, rowStart) To _rows.Count - 1
                Dim v As Object = GetData(r, col)
                If v Is Nothing OrElse IsDBNull(v) Then Continue For
                If String.Equals(v.ToString(), s, cmp) Then Return r
            Next
            Return -1
        End Function

#End Region

#Region "Cursor and selection"

        ''' <summary>Row of the cursor (-1 when none); setting it moves the cursor.</summary>
        Public Property Row As Integer
            Get
                Return _curRow
            End Get
            Set(value As Integer)
                MoveCursor(value, If(_curCol < 0 AndAlso value >= 0, Math.Min(_cols.Fixed, _cols.Count - 1), _curCol), False)
            End Set
        End Property

        ''' <summary>Column of the cursor (-1 when none); setting it moves the cursor.</summary>
        Public Property Col As Integer
            Get
                Return _curCol
            End Get
            Set(value As Integer)
                MoveCursor(_curRow, value, False)
            End Set
        End Property

        ''' <summary>The selected block, from its top-left to its bottom-right cell (whole rows in Row mode).</summary>
        Public ReadOnly Property Selection As CellRange
            Get
                If _selectionMode = SelectionModeEnum.Row AndAlso _curRow >= 0 Then
                    Return New CellRange(Me, Math.Min(_curRow, _selRow), _cols.Fixed, Math.Max(_curRow, _selRow), _cols.Count - 1)
                End If
                Return New CellRange(Me, Math.Min(_curRow, _selRow), Math.Min(_curCol, _selCol), Math.Max(_curRow, _selRow), Math.Max(_curCol, _selCol))
            End Get
        End Property

        ''' <summary>The cell of the cursor.</summary>
        Public ReadOnly Property CursorCell As CellRange
            Get
                Return New CellRange(Me, _curRow, _curCol, _curRow, _curCol)
            End Get
        End Property

        ''' <summary>Moves the cursor to the cell and selects it alone.</summary>
        Public Overloads Sub [Select](row As Integer, col As Integer)
            MoveCursor(row, col, False)
        End Sub

        ''' <summary>
        ''' Moves the cursor (extend keeps the other corner of the selection), scrolls it into view and raises
        ''' LeaveCell, AfterRowColChange, EnterCell, SelChange and AfterSelChange as things change.
        ''' </summary>
        Friend Sub MoveCursor(row As Integer, col As Integer, extend As Boolean)
            If row >= _rows.Count Then row = _rows.Count - 1
            If col >= _cols.Count Then col = _cols.Count - 1
            If row < -1 Then row = -1
            If col < -1 Then col = -1
            Dim oldSel As CellRange = Selection
            Dim oldCur As CellRange = CursorCell
            Dim cursorMoves As Boolean = row <> _curRow OrElse col <> _curCol
            If cursorMoves Then
                If Not EndEditing(True) Then Return
                If _curRow >= 0 AndAlso _curCol >= 0 Then RaiseEvent LeaveCell(Me, EventArgs.Empty)
            End If
            _curRow = row
            _curCol = col
            If Not extend Then
                _selRow = row
                _selCol = col
            End If
            If cursorMoves Then
                EnsureVisible(row, col)
                RaiseEvent AfterRowColChange(Me, New RangeEventArgs(oldCur, CursorCell))
                If row >= 0 AndAlso col >= 0 Then RaiseEvent EnterCell(Me, EventArgs.Empty)
            End If
            Dim newSel As CellRange = Selection
            If newSel.r1 <> oldSel.r1 OrElse newSel.r2 <> oldSel.r2 OrElse newSel.c1 <> oldSel.c1 OrElse newSel.c2 <> oldSel.c2 Then
                RaiseEvent SelChange(Me, EventArgs.Empty)
                RaiseEvent AfterSelChange(Me, New RangeEventArgs(oldSel, newSel))
            End If
            Invalidate()
        End Sub

#End Region

#Region "Sorting"

        ''' <summary>
        ''' Sorts the data rows on a column: a bound list that can sort sorts itself (and the rows are rebuilt);
        ''' unbound rows are reordered. Raises AfterSort.
        ''' </summary>
        Friend Sub SortOn(col As Integer, descending As Boolean)
            EndEditing(False)
            Dim c As Column = _cols(col)
            If _bindingList IsNot Nothing AndAlso _bindingList.SupportsSorting AndAlso c.BoundProp IsNot Nothing Then
                _bindingList.ApplySort(c.BoundProp, If(descending, ListSortDirection.Descending, ListSortDirection.Ascending))
            Else
                Dim data As List(Of Row) = _rows._list.Skip(_rows.Fixed).Where(Function(r) Not r._isNew).ToList()
                Dim keyed = data.Select(Function(r, i) New With {.Row = r, .Key = GetData(r._index, col), .Pos = i}).ToList()
                keyed.Sort(Function(a, b)
                               Dim d As Integer = CompareValues(a.Key, b.Key)
                               If descending Then d = -d
                               Return If(d <> 0, d, a.Pos.CompareTo(b.Pos))
                           End Function)
                Dim tail As List(Of Row) = _rows._list.Skip(_rows.Fixed).Where(Function(r) r._isNew).ToList()
                _rows._list.RemoveRange(_rows.Fixed, _rows._list.Count - _rows.Fixed)
                _rows._list.AddRange(keyed.Select(Function(x) x.Row))
                _rows._list.AddRange(tail)
                _rows.Reindex()
                RowsChanged()
            End If
            RaiseEvent AfterSort(Me, New SortColEventArgs(col, descending))
        End Sub

        ''' <summary>Orders empty values first, numbers and dates by value, anything else by its text.</summary>
        Friend Shared Function CompareValues(a As Object, b As Object) As Integer
            Dim aEmpty As Boolean = a Is Nothing OrElse IsDBNull(a)
            Dim bEmpty As Boolean = b Is Nothing OrElse IsDBNull(b)
            If aEmpty OrElse bEmpty Then Return If(aEmpty, 0, 1) - If(bEmpty, 0, 1)
            If IsNumericValue(a) AndAlso IsNumericValue(b) Then Return CDec(a).CompareTo(CDec(b))
            If TypeOf a Is Date AndAlso TypeOf b Is Date Then Return CDate(a).CompareTo(CDate(b))
            Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)
        End Function

        Friend Shared Function IsNumericValue(v As Object) As Boolean
            Return TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse
                   TypeOf v Is Decimal OrElse TypeOf v Is Double OrElse TypeOf v Is Single OrElse
                   TypeOf v Is UInteger OrElse TypeOf v Is ULong OrElse TypeOf v Is UShort OrElse TypeOf v Is SByte
        End Function

#End Region

#Region "Subtotals"

        ''' <summary>Subtotal(AggregateEnum.Clear) removes every subtotal row.</summary>
        Public Sub Subtotal(aggType As AggregateEnum)
            If aggType = AggregateEnum.Clear Then
                _rows._list.RemoveAll(Function(r) r._isNode)
                _rows.Reindex()
                RowsChanged()
            Else
                DoSubtotal(aggType, -1, -1, -1, Nothing)
            End If
        End Sub

        Public Sub Subtotal(aggType As AggregateEnum, level As Integer, groupOn As Integer, totalOn As Integer)
            DoSubtotal(aggType, level, groupOn, totalOn, Nothing)
        End Sub

        Public Sub Subtotal(aggType As AggregateEnum, level As Integer, groupOn As Integer, totalOn As Integer, caption As String)
            DoSubtotal(aggType, level, groupOn, totalOn, caption)
        End Sub

        Public Sub Subtotal(aggType As AggregateEnum, level As Integer, groupOn As String, totalOn As String)
            DoSubtotal(aggType, level, ColIndex(groupOn), ColIndex(totalOn), Nothing)
        End Sub

        Public Sub Subtotal(aggType As AggregateEnum, level As Integer, groupOn As String, totalOn As String, caption As String)
            DoSubtotal(aggType, level, ColIndex(groupOn), ColIndex(totalOn), caption)
        End Sub

        ''' <summary>
        ''' Groups the data rows (a group ends where the groupOn value changes or at a subtotal row of an outer
        ''' level; groupOn -1 makes one group of all rows) and gives each group a subtotal row of this level,
        ''' above or below it as SubtotalPosition says, made on the first call and reused by later calls for
        ''' the same level and groups. Sum and Min write the total of totalOn into it; None writes the caption
        ''' there. The caption ("{0}" is the group's value) goes to Tree.Column, else the groupOn column.
        ''' </summary>
        Private Sub DoSubtotal(aggType As AggregateEnum, level As Integer, groupOn As Integer, totalOn As Integer, caption As String)
            EndEditing(False)
            Dim groups As New List(Of List(Of Row))
            Dim current As List(Of Row) = Nothing
            Dim lastKey As Object = Nothing
            Dim outerNodeSince As Boolean = False
            For i As Integer = _rows.Fixed To _rows.Count - 1
                Dim r As Row = _rows._list(i)
                If r._isNew Then Continue For
                If r._isNode Then
                    If r._level < level Then outerNodeSince = True
                    Continue For
                End If
                Dim key As Object = If(groupOn >= 0, GetData(i, groupOn), Nothing)
                If current Is Nothing OrElse outerNodeSince OrElse (groupOn >= 0 AndAlso Not Object.Equals(NormalKey(key), NormalKey(lastKey))) Then
                    current = New List(Of Row)
                    groups.Add(current)
                End If
                current.Add(r)
                lastKey = key
                outerNodeSince = False
            Next

            Dim captionCol As Integer = If(_tree.Column >= 0 AndAlso _tree.Column < _cols.Count, _tree.Column,
                                           If(groupOn >= 0, groupOn, Math.Min(_cols.Fixed, _cols.Count - 1)))
            For Each g As List(Of Row) In groups
                Dim first As Row = g(0)
                Dim node As Row = _rows._list.FirstOrDefault(Function(r) r._isNode AndAlso r._level = level AndAlso r._groupOn = groupOn AndAlso r._groupKey Is first)
                Dim isNewNode As Boolean = node Is Nothing
                If isNewNode Then
                    node = New Row(Me)
                    node._isNode = True
                    node._level = level
                    node._groupOn = groupOn
                    node._groupKey = first
                    Dim pos As Integer
                    If SubtotalPosition = SubtotalPositionEnum.BelowData Then
                        pos = g(g.Count - 1)._index + 1
                        While pos < _rows._list.Count AndAlso _rows._list(pos)._isNode AndAlso _rows._list(pos)._level > level
                            pos += 1
                        End While
                    Else
                        pos = first._index
                        While pos > _rows.Fixed AndAlso _rows._list(pos - 1)._isNode AndAlso _rows._list(pos - 1)._level > level
                            pos -= 1
                        End While
                    End If
                    _rows._list.Insert(pos, node)
                    _rows.Reindex()
                End If
                Dim text As String = caption
                If text Is Nothing AndAlso isNewNode Then text = If(groupOn >= 0, "{0} Total", "Grand Total")
                If text IsNot Nothing AndAlso groupOn >= 0 Then
                    Dim gv As Object = GetData(first._index, groupOn)
                    text = text.Replace("{0}", If(gv Is Nothing OrElse IsDBNull(gv), "", gv.ToString()))
                End If
                Dim cell As Column
                Select Case aggType
                    Case AggregateEnum.None
                        If text IsNot Nothing AndAlso totalOn >= 0 Then node.Cell(_cols(totalOn), True).Data = text
                        Continue For
                    Case AggregateEnum.Sum
                        Dim sum As Decimal = 0D
                        Dim asDouble As Boolean = False
                        For Each r As Row In g
                            Dim v As Object = GetData(r._index, totalOn)
                            If TypeOf v Is Double OrElse TypeOf v Is Single Then asDouble = True
                            If IsNumericValue(v) Then
                                sum += CDec(v)
                            ElseIf TypeOf v Is String AndAlso IsNumeric(v) Then
                                sum += CDec(v)
                            End If
                        Next
                        cell = _cols(totalOn)
                        node.Cell(cell, True).Data = If(asDouble, CObj(CDbl(sum)), CObj(sum))
                    Case AggregateEnum.Min
                        Dim best As Object = Nothing
                        For Each r As Row In g
                            Dim v As Object = GetData(r._index, totalOn)
                            If v Is Nothing OrElse IsDBNull(v) Then Continue For
                            If best Is Nothing OrElse CompareValues(v, best) < 0 Then best = v
                        Next
                        node.Cell(_cols(totalOn), True).Data = best
                End Select
                If text IsNot Nothing AndAlso captionCol >= 0 AndAlso captionCol <> totalOn Then
                    node.Cell(_cols(captionCol), True).Data = text
                End If
            Next
            RowsChanged()
        End Sub

        Private Shared Function NormalKey(v As Object) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return Nothing
            Return v
        End Function

#End Region

    End Class

End Namespace
