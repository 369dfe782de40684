' Stand-in for the C1 tile control (C1.Win.C1Tile): named groups of big clickable tiles. The
' designers' templates and elements are kept as set; a tile is drawn as its colour, image and texts.

Namespace C1.Win.C1Tile

    Public Enum LayoutOrientation
        Horizontal = 0
        Vertical = 1
    End Enum

    Public Enum BackImageLayout
        [Default] = 0
        Normal = 1
        Tiled = 2
        Stretch = 3
        Fit = 4
    End Enum

    Public Enum ForeImageLayout
        [Default] = 0
        Tiled = 1
    End Enum

    ''' <summary>Which of a tile's images an image element shows.</summary>
    Public Enum ImageSelector
        Auto = 0
        Image = 1
        Image1 = 2
        ActiveImage = 3
        Separated = 4
    End Enum

    ''' <summary>Which of a tile's texts a text element shows.</summary>
    Public Enum TextSelector
        Text = 0
        Text2 = 2
        Text3 = 3
        Text4 = 4
        Text5 = 5
        Attribute2 = 12
        Attribute3 = 13
        Attribute4 = 14
        Attribute5 = 15
    End Enum

    Public Enum TextTrimming
        None = 0
    End Enum

    Public Enum SymbolSize
        Standard = 0
        Medium = 1
        Large = 2
    End Enum

    ''' <summary>Icons a tile can name (kept on the tile; not drawn here).</summary>
    Public Enum TileSymbol
        None = 0
        Accept
        Account
        Block
        Case_1
        Checkbox3
        Checkmark
        Cube_2
        Cube_5
        DefinitionUpdate
        DeliveryToCustomer
        Dot3Horizontal
        Email
        Home
        Image
        Leaf
        Minus
        MoveWithArrow
        OfficeOrgChart
        OfficePeople
        Partition
        PayrollTax
        Print
        ProgressBar
        Quantity
        RecurringTransactionsList
        Rotate
        Safety
        Save
        Send
        Slideshow
        Subscribe
        TabKey
        VectorSymbol
    End Enum

    ''' <summary>A part of a template's layout.</summary>
    Public MustInherit Class Element
        Public Property AlignmentOfContents As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property FixedHeight As Integer
        Public Property FixedWidth As Integer
    End Class

    Public Class PanelElement
        Inherits Element
        Private ReadOnly _children As New ElementCollection()
        Public ReadOnly Property Children As ElementCollection
            Get
                Return _children
            End Get
        End Property
        Public Property Dock As DockStyle = DockStyle.None
        Public Property Margin As Padding
        Public Property Alignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property Orientation As LayoutOrientation = LayoutOrientation.Horizontal
    End Class

    Public Class TextElement
        Inherits Element
        Public Property TextSelector As TextSelector = TextSelector.Text
        Public Property TextTrimming As TextTrimming = TextTrimming.None
    End Class

    Public Class ImageElement
        Inherits Element
        Public Property ImageSelector As ImageSelector = ImageSelector.Auto
        Public Property SymbolSize As SymbolSize = SymbolSize.Standard
        Public Property ImageLayout As ForeImageLayout = ForeImageLayout.Default
    End Class

    Public Class ElementCollection
        Implements IEnumerable
        Private ReadOnly _list As New List(Of Element)
        Public Sub Add(element As Element)
            _list.Add(element)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>A named tile layout (its background colour is used for tiles that have none).</summary>
    Public Class Template
        Inherits Component
        Private ReadOnly _elements As New ElementCollection()
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property BackColor As Color = Color.Empty
        Public ReadOnly Property Elements As ElementCollection
            Get
                Return _elements
            End Get
        End Property
    End Class

    Public Class TemplateCollection
        Implements IEnumerable
        Private ReadOnly _list As New List(Of Template)
        Public Sub Add(template As Template)
            _list.Add(template)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>A clickable tile: colour, image and up to five lines of text; Click has the tile as sender.</summary>
    Public Class Tile
        Inherits Component
        Friend _owner As Group
        Private _text As String = ""
        Private _visible As Boolean = True

        Public Event Click As EventHandler

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property ToolTipText As String = ""
        Public Property Template As Template
        Public Property Symbol As TileSymbol

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                Changed()
            End Set
        End Property

        Private _text1 As String = "", _text2 As String = "", _text3 As String = "", _text4 As String = ""
        Public Property Text1 As String
            Get
                Return _text1
            End Get
            Set(value As String)
                _text1 = If(value, "") : Changed()
            End Set
        End Property
        Public Property Text2 As String
            Get
                Return _text2
            End Get
            Set(value As String)
                _text2 = If(value, "") : Changed()
            End Set
        End Property
        Public Property Text3 As String
            Get
                Return _text3
            End Get
            Set(value As String)
                _text3 = If(value, "") : Changed()
            End Set
        End Property
        Public Property Text4 As String
            Get
                Return _text4
            End Get
            Set(value As String)
                _text4 = If(value, "") : Changed()
            End Set
        End Property

        Private _image As Image
        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value : Changed()
            End Set
        End Property

        Private _backColor As Color = Color.Empty
        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value : Changed()
            End Set
        End Property

        Private _hSize As Integer = 1, _vSize As Integer = 1
        ''' <summary>Width in cells.</summary>
        Public Property HorizontalSize As Integer
            Get
                Return _hSize
            End Get
            Set(value As Integer)
                _hSize = Math.Max(1, value) : Changed()
            End Set
        End Property
        ''' <summary>Height in cells.</summary>
        Public Property VerticalSize As Integer
            Get
                Return _vSize
            End Get
            Set(value As Integer)
                _vSize = Math.Max(1, value) : Changed()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value : Changed()
            End Set
        End Property

        Private Sub Changed()
            _owner?.Changed()
        End Sub

        ''' <summary>Raises Click as a tap on the tile does.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class TileCollection
        Implements IEnumerable
        Private ReadOnly _owner As Group
        Private ReadOnly _list As New List(Of Tile)

        Friend Sub New(owner As Group)
            _owner = owner
        End Sub

        Public Sub Add(tile As Tile)
            tile._owner = _owner
            _list.Add(tile)
            _owner.Changed()
        End Sub

        Public Sub Clear()
            For Each t As Tile In _list
                t._owner = Nothing
            Next
            _list.Clear()
            _owner.Changed()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>A captioned group of tiles.</summary>
    Public Class Group
        Inherits Component
        Friend _control As C1TileControl
        Private ReadOnly _tiles As TileCollection
        Private _text As String = ""
        Private _visible As Boolean = True

        Public Sub New()
            _tiles = New TileCollection(Me)
        End Sub

        Public Property Name As String = ""

        Public ReadOnly Property Tiles As TileCollection
            Get
                Return _tiles
            End Get
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "") : Changed()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value : Changed()
            End Set
        End Property

        Friend Sub Changed()
            _control?.TilesChanged()
        End Sub
    End Class

    Public Class GroupCollection
        Implements IEnumerable
        Private ReadOnly _owner As C1TileControl
        Private ReadOnly _list As New List(Of Group)

        Friend Sub New(owner As C1TileControl)
            _owner = owner
        End Sub

        Public Sub Add(group As Group)
            group._control = _owner
            _list.Add(group)
            _owner.TilesChanged()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' The tiles, group after group from the top: each visible group's caption, then its visible tiles in
    ''' rows that wrap at the control's width. A tile is CellWidth x CellHeight times its sizes; a click on
    ''' a tile raises its Click.
    ''' </summary>
    Public Class C1TileControl
        Inherits ScrollableControl

        Private ReadOnly _groups As GroupCollection
        Private ReadOnly _templates As New TemplateCollection()
        Private ReadOnly _defaultTemplate As New Template()
        Private ReadOnly _tileRects As New List(Of KeyValuePair(Of Tile, Rectangle))
        Private ReadOnly _tip As New ToolTip()
        Private _hover As Tile

        Public Sub New()
            _groups = New GroupCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            AutoScroll = True
            BackColor = Color.FromArgb(240, 240, 240)
        End Sub

        Public ReadOnly Property Groups As GroupCollection
            Get
                Return _groups
            End Get
        End Property

        Public ReadOnly Property Templates As TemplateCollection
            Get
                Return _templates
            End Get
        End Property

        Public ReadOnly Property DefaultTemplate As Template
            Get
                Return _defaultTemplate
            End Get
        End Property

        Public Property AllowChecking As Boolean
        Public Property AllowPanningFeedback As Boolean
        Public Property BackImageLayout As BackImageLayout = BackImageLayout.Default
        ''' <summary>
        ''' Orientation is stored but ArrangeTiles ignores it. Groups are always stacked from the
        ''' top and tiles always fill rows that wrap at the client width, whereas in C1TileControl
        ''' the orientation sets the direction the layout runs.
        ''' </summary>
        Public Property Orientation As LayoutOrientation = LayoutOrientation.Horizontal

        Private _cellWidth As Integer = 100, _cellHeight As Integer = 100
        Public Property CellWidth As Integer
            Get
                Return _cellWidth
            End Get
            Set(value As Integer)
                _cellWidth = Math.Max(10, value) : TilesChanged()
            End Set
        End Property
        Public Property CellHeight As Integer
            Get
                Return _cellHeight
            End Get
            Set(value As Integer)
                _cellHeight = Math.Max(10, value) : TilesChanged()
            End Set
        End Property

        Private _textSize As Double = 12
        ''' <summary>Point size of a tile's main text.</summary>
        Public Property TextSize As Double
            Get
                Return _textSize
            End Get
            Set(value As Double)
                _textSize = If(value > 0, value, 12) : TilesChanged()
            End Set
        End Property

        Friend Sub TilesChanged()
            ArrangeTiles()
            Invalidate()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            ArrangeTiles()
            Invalidate()
        End Sub

        Private ReadOnly Property CaptionHeight As Integer
            Get
                Return Font.Height + 8
            End Get
        End Property

        ''' <summary>Works out where each tile goes (in unscrolled coordinates).</summary>
        Private Sub ArrangeTiles()
            _tileRects.Clear()
            Const gap As Integer = 6
            Dim pad As Padding = Padding
            Dim y As Integer = pad.Top + gap
            Dim maxX As Integer = Math.Max(_cellWidth + 2 * gap, ClientSize.Width - pad.Right)
            Dim widest As Integer = 0
            For Each g As Group In _groups
                If Not g.Visible Then Continue For
                If g.Text <> "" Then y += CaptionHeight
                Dim x As Integer = pad.Left + gap
                Dim rowH As Integer = 0
                For Each t As Tile In g.Tiles
                    If Not t.Visible Then Continue For
                    Dim w As Integer = _cellWidth * t.HorizontalSize + gap * (t.HorizontalSize - 1)
                    Dim h As Integer = _cellHeight * t.VerticalSize + gap * (t.VerticalSize - 1)
                    If x > pad.Left + gap AndAlso x + w > maxX Then
                        x = pad.Left + gap
                        y += rowH + gap
                        rowH = 0
                    End If
                    _tileRects.Add(New KeyValuePair(Of Tile, Rectangle)(t, New Rectangle(x, y, w, h)))
                    x += w + gap
                    rowH = Math.Max(rowH, h)
                    widest = Math.Max(widest, x)
                Next
                y += rowH + gap * 2
            Next
            AutoScrollMinSize = New Size(widest, y)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim off As Point = AutoScrollPosition
            Dim y As Integer = Padding.Top + 6
            For Each grp As Group In _groups
                If Not grp.Visible OrElse grp.Text = "" Then Continue For
                Dim first As KeyValuePair(Of Tile, Rectangle) = _tileRects.FirstOrDefault(Function(kv) kv.Key._owner Is grp)
                If first.Key Is Nothing Then Continue For
                Dim capTop As Integer = first.Value.Top - CaptionHeight
                TextRenderer.DrawText(g, grp.Text, New Font(Font.FontFamily, Font.Size + 2), New Point(first.Value.Left + off.X, capTop + off.Y), ForeColor)
            Next
            Using bigFont As New Font(Font.FontFamily, CSng(_textSize), FontStyle.Bold)
                For Each kv As KeyValuePair(Of Tile, Rectangle) In _tileRects
                    Dim t As Tile = kv.Key
                    Dim r As Rectangle = kv.Value
                    r.Offset(off)
                    If Not r.IntersectsWith(e.ClipRectangle) Then Continue For
                    ' Only a template's BackColor is read here, and DefaultTemplate is never
                    ' consulted. A tile with no colour of its own and no Template gets a fixed
                    ' SteelBlue, while C1TileControl lays out a tile that has no Template by its
                    ' DefaultTemplate.
                    Dim back As Color = If(Not t.BackColor.IsEmpty, t.BackColor,
                                          If(t.Template IsNot Nothing AndAlso Not t.Template.BackColor.IsEmpty, t.Template.BackColor, Color.SteelBlue))
                    Using b As New SolidBrush(back)
                        g.FillRectangle(b, r)
                    End Using
                    If t Is _hover Then
                        Using p As New Pen(Color.White, 2)
                            g.DrawRectangle(p, r.Left + 1, r.Top + 1, r.Width - 3, r.Height - 3)
                        End Using
                    End If
                    Dim fore As Color = If(back.GetBrightness() > 0.6, Color.Black, Color.White)
                    Dim textTop As Integer = r.Top + 4
                    If t.Image IsNot Nothing Then
                        Dim ih As Integer = Math.Min(t.Image.Height, r.Height \ 2)
                        Dim iw As Integer = If(t.Image.Height > 0, t.Image.Width * ih \ t.Image.Height, 0)
                        g.DrawImage(t.Image, New Rectangle(r.Left + (r.Width - iw) \ 2, r.Top + 6, iw, ih))
                        textTop = r.Top + 8 + ih
                    End If
                    Dim small As String = String.Join(vbLf, {t.Text1, t.Text2, t.Text3, t.Text4}.Where(Function(s) s <> ""))
                    Dim smallH As Integer = If(small = "", 0, TextRenderer.MeasureText(small, Font).Height)
                    Dim mainRect As Rectangle = Rectangle.FromLTRB(r.Left + 4, textTop, r.Right - 4, r.Bottom - 4 - smallH)
                    ' Template elements play no part in drawing. The image always goes top-centre,
                    ' Text is centred in bold at TextSize, and Text1 to Text4 are joined in the
                    ' bottom-left corner. C1TileControl instead places each part where the
                    ' template's PanelElement, TextElement and ImageElement entries put it.
                    TextRenderer.DrawText(g, t.Text, bigFont, mainRect, fore, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak Or TextFormatFlags.NoPrefix)
                    If small <> "" Then
                        TextRenderer.DrawText(g, small, Font, Rectangle.FromLTRB(r.Left + 4, r.Bottom - 4 - smallH, r.Right - 4, r.Bottom - 2), fore, TextFormatFlags.Left Or TextFormatFlags.NoPrefix)
                    End If
                Next
            End Using
        End Sub

        Private Function TileAt(pt As Point) As Tile
            Dim p As Point = New Point(pt.X - AutoScrollPosition.X, pt.Y - AutoScrollPosition.Y)
            For Each kv As KeyValuePair(Of Tile, Rectangle) In _tileRects
                If kv.Value.Contains(p) Then Return kv.Key
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim t As Tile = TileAt(e.Location)
            If t IsNot _hover Then
                _hover = t
                _tip.SetToolTip(Me, If(t Is Nothing, "", t.ToolTipText))
                Cursor = If(t Is Nothing, Cursors.Default, Cursors.Hand)
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            If _hover IsNot Nothing Then _hover = Nothing : Invalidate()
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim t As Tile = TileAt(e.Location)
            If t IsNot Nothing Then t.PerformClick()
        End Sub
    End Class

End Namespace
