' Stand-in for the C1 split container (C1.Win.C1SplitContainer): a container that lays its
' panels out one after another with draggable splitters between them.

Namespace C1.Win.C1SplitContainer

    ''' <summary>Where a panel goes: on top of the rest (the default), at the left, or filling what remains.</summary>
    Public Enum PanelDockStyle
        Top = 0
        Left = 1
        Fill = 2
    End Enum

    ''' <summary>Tooltip backgrounds the designers name.</summary>
    Public Enum ToolTipGradient
        [System] = 0
        Blue = 1
        Silver = 2
        Glass = 3
        Office2007 = 4
        Office2010Blue = 5
        Sunken = 6
        Beveled = 7
        ShineFromBottom = 8
    End Enum

    ''' <summary>A panel of a split container, with an optional caption bar showing its Text.</summary>
    Public Class C1SplitterPanel
        Inherits Panel
        Private _dock As PanelDockStyle = PanelDockStyle.Top
        Private _sizeRatio As Double

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        ''' <summary>Where the panel goes in its container.</summary>
        Public Shadows Property Dock As PanelDockStyle
            Get
                Return _dock
            End Get
            Set(value As PanelDockStyle)
                _dock = value
                Parent?.PerformLayout()
            End Set
        End Property

        ''' <summary>Share (percent) of the container's width or height the panel takes; 0 uses Width/Height.</summary>
        Public Property SizeRatio As Double
            Get
                Return _sizeRatio
            End Get
            Set(value As Double)
                _sizeRatio = value
                Parent?.PerformLayout()
            End Set
        End Property

        Public Property MinWidth As Integer
        Public Property MinHeight As Integer
        ''' <summary>
        ''' KeepRelativeSize is stored but OnLayout never reads it. When the container is resized, a
        ''' panel here keeps its pixel Width or Height unless SizeRatio is set, unlike the C1 panel,
        ''' which keeps its share of the container when this is True.
        ''' </summary>
        Public Property KeepRelativeSize As Boolean
        ''' <summary>The splitter after this panel can be dragged.</summary>
        Public Property Resizable As Boolean = True
        Public Property BorderColor As Color = Color.Empty

        Friend ReadOnly Property CaptionHeight As Integer
            Get
                If String.IsNullOrEmpty(Text) Then Return 0
                Dim sc As C1SplitContainer = TryCast(Parent, C1SplitContainer)
                Return If(sc IsNot Nothing AndAlso sc.HeaderHeight > 0, sc.HeaderHeight, Font.Height + 6)
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Dim r As Rectangle = MyBase.DisplayRectangle
                Dim h As Integer = CaptionHeight
                Return New Rectangle(r.Left, r.Top + h, r.Width, Math.Max(0, r.Height - h))
            End Get
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            PerformLayout()
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim h As Integer = CaptionHeight
            If h > 0 Then
                Dim r As New Rectangle(0, 0, Width, h)
                e.Graphics.FillRectangle(SystemBrushes.ControlLight, r)
                TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(4, 0, Width - 4, h), SystemColors.ControlText, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.NoPrefix)
            End If
            If Not BorderColor.IsEmpty Then
                Using p As New Pen(BorderColor)
                    e.Graphics.DrawRectangle(p, 0, 0, Width - 1, Height - 1)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>The panels of a split container, in order.</summary>
    Public Class C1SplitterPanelCollection
        Implements IEnumerable
        Private ReadOnly _owner As C1SplitContainer

        Friend Sub New(owner As C1SplitContainer)
            _owner = owner
        End Sub

        Public Sub Add(panel As C1SplitterPanel)
            _owner.Controls.Add(panel)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _owner.Controls.OfType(Of C1SplitterPanel)().ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Lays its visible panels out in order: Top panels take their height (or SizeRatio percent) from the
    ''' top, Left panels their width from the left, a Fill panel (else the last one) takes what remains.
    ''' A splitter between panels can be dragged to resize the panel before it.
    ''' </summary>
    Public Class C1SplitContainer
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _panels As C1SplitterPanelCollection
        Private ReadOnly _splitters As New List(Of KeyValuePair(Of C1SplitterPanel, Rectangle))
        Private _drag As C1SplitterPanel
        Private _dragStart As Point
        Private _dragSize As Integer
        Private _initializing As Boolean

        Public Sub New()
            _panels = New C1SplitterPanelCollection(Me)
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        End Sub

        Public ReadOnly Property Panels As C1SplitterPanelCollection
            Get
                Return _panels
            End Get
        End Property

        Public Property AutoSizeElement As C1.Framework.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Public Property SplitterColor As Color = SystemColors.Control
        ''' <summary>
        ''' CollapsingAreaColor, CollapsingCueColor, FixedLineColor and FixedLineWidth are stored
        ''' but never read, because this stub draws no collapse buttons or fixed lines. OnPaint
        ''' fills only the splitter rectangles with SplitterColor, whereas the C1 container draws
        ''' its collapsing areas and cues in these colours.
        ''' </summary>
        Public Property CollapsingAreaColor As Color = SystemColors.Control
        Public Property CollapsingCueColor As Color = SystemColors.ControlDark
        Public Property FixedLineColor As Color = SystemColors.ControlDark
        Public Property FixedLineWidth As Integer = 1
        Public Property ToolTipGradient As ToolTipGradient = ToolTipGradient.System
        Public Property UseParentVisualStyle As Boolean
        Public Property UpdateNestedContainers As Boolean
        ''' <summary>Height of the panels' caption bars (0: from the font).</summary>
        Public Property HeaderHeight As Integer

        Private _splitterWidth As Integer = 4
        Public Property SplitterWidth As Integer
            Get
                Return _splitterWidth
            End Get
            Set(value As Integer)
                _splitterWidth = Math.Max(0, value)
                PerformLayout()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            PerformLayout()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is C1SplitterPanel Then
                AddHandler e.Control.VisibleChanged, AddressOf Panel_VisibleChanged
            End If
            PerformLayout()
        End Sub

        Private Sub Panel_VisibleChanged(sender As Object, e As EventArgs)
            PerformLayout()
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            If _initializing Then Return
            _splitters.Clear()
            Dim all As List(Of C1SplitterPanel) = Controls.OfType(Of C1SplitterPanel)().Where(Function(p) p.Visible OrElse Not IsHandleCreated).ToList()
            all = all.Where(Function(p) p.Visible).ToList()
            If all.Count = 0 Then Return
            Dim fill As C1SplitterPanel = all.FirstOrDefault(Function(p) p.Dock = PanelDockStyle.Fill)
            If fill Is Nothing Then fill = all(all.Count - 1)
            Dim rest As Rectangle = ClientRectangle
            Dim fullW As Integer = rest.Width, fullH As Integer = rest.Height
            For Each p As C1SplitterPanel In all
                If p Is fill Then Continue For
                If p.Dock = PanelDockStyle.Left Then
                    Dim w As Integer = If(p.SizeRatio > 0, CInt(fullW * p.SizeRatio / 100.0), p.Width)
                    w = Math.Max(p.MinWidth, Math.Min(w, Math.Max(0, rest.Width - _splitterWidth)))
                    p.SetBounds(rest.Left, rest.Top, w, rest.Height)
                    _splitters.Add(New KeyValuePair(Of C1SplitterPanel, Rectangle)(p, New Rectangle(rest.Left + w, rest.Top, _splitterWidth, rest.Height)))
                    rest = Rectangle.FromLTRB(Math.Min(rest.Right, rest.Left + w + _splitterWidth), rest.Top, rest.Right, rest.Bottom)
                Else
                    Dim h As Integer = If(p.SizeRatio > 0, CInt(fullH * p.SizeRatio / 100.0), p.Height)
                    h = Math.Max(p.MinHeight, Math.Min(h, Math.Max(0, rest.Height - _splitterWidth)))
                    p.SetBounds(rest.Left, rest.Top, rest.Width, h)
                    _splitters.Add(New KeyValuePair(Of C1SplitterPanel, Rectangle)(p, New Rectangle(rest.Left, rest.Top + h, rest.Width, _splitterWidth)))
                    rest = Rectangle.FromLTRB(rest.Left, Math.Min(rest.Bottom, rest.Top + h + _splitterWidth), rest.Right, rest.Bottom)
                End If
            Next
            fill.SetBounds(rest.Left, rest.Top, rest.Width, rest.Height)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using b As New SolidBrush(SplitterColor)
                For Each kv As KeyValuePair(Of C1SplitterPanel, Rectangle) In _splitters
                    e.Graphics.FillRectangle(b, kv.Value)
                Next
            End Using
        End Sub

        Private Function SplitterAt(pt As Point) As C1SplitterPanel
            For Each kv As KeyValuePair(Of C1SplitterPanel, Rectangle) In _splitters
                If kv.Value.Contains(pt) AndAlso kv.Key.Resizable Then Return kv.Key
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            _drag = SplitterAt(e.Location)
            If _drag IsNot Nothing Then
                _dragStart = e.Location
                _dragSize = If(_drag.Dock = PanelDockStyle.Left, _drag.Width, _drag.Height)
                Capture = True
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _drag IsNot Nothing Then
                If _drag.Dock = PanelDockStyle.Left Then
                    Dim w As Integer = Math.Max(_drag.MinWidth, _dragSize + e.X - _dragStart.X)
                    If _drag.SizeRatio > 0 AndAlso Width > 0 Then _drag.SizeRatio = w * 100.0 / Width Else _drag.Width = w
                Else
                    Dim h As Integer = Math.Max(_drag.MinHeight, _dragSize + e.Y - _dragStart.Y)
                    If _drag.SizeRatio > 0 AndAlso Height > 0 Then _drag.SizeRatio = h * 100.0 / Height Else _drag.Height = h
                End If
                PerformLayout()
                Return
            End If
            Dim p As C1SplitterPanel = SplitterAt(e.Location)
            Cursor = If(p Is Nothing, Cursors.Default, If(p.Dock = PanelDockStyle.Left, Cursors.VSplit, Cursors.HSplit))
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _drag = Nothing
            Capture = False
        End Sub
    End Class

End Namespace
