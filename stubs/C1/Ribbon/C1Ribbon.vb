' Stand-in for the C1 Ribbon (C1.Win.C1Ribbon): the ribbon form, the ribbon with its tabs and
' groups, the status bar and the toolbar holders the designers assign.

Namespace C1.Win.C1Ribbon

    ''' <summary>Colour schemes the designers name.</summary>
    Public Enum VisualStyle
        Custom = 0
        ''' <summary>
        ''' Only two colour schemes are defined here; the C1 enum names more.
        ''' </summary>
        Office2010Black = 6
    End Enum

    ''' <summary>A form that carries a ribbon.</summary>
    Public Class C1RibbonForm
        Inherits Form

        ''' <summary>
        ''' Stored only: nothing in this stub form reads it, so the frame keeps the plain Windows
        ''' look, unlike the C1 ribbon form, which draws its frame in a ribbon colour scheme.
        ''' </summary>
        Public Property VisualStyleHolder As VisualStyle = VisualStyle.Custom
    End Class

    ''' <summary>The item a ribbon event is about.</summary>
    Public Class RibbonEventArgs
        Inherits EventArgs
        Public Sub New(item As RibbonItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As RibbonItem
    End Class

    Public Delegate Sub RibbonEventHandler(sender As Object, e As RibbonEventArgs)

    ''' <summary>Whether the items show their tooltips.</summary>
    Public Class ToolTipSettings
        Private ReadOnly _changed As Action
        Private _active As Boolean = True
        Friend Sub New(changed As Action)
            _changed = changed
        End Sub
        Public Property Active As Boolean
            Get
                Return _active
            End Get
            Set(value As Boolean)
                _active = value
                _changed()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A group of items on a tab, with a caption below them. Placed among items (a quick-access link) it
    ''' shows as a drop-down button listing its items.
    ''' </summary>
    Public Class RibbonGroup
        Inherits RibbonItem
        Private ReadOnly _items As RibbonItemCollection
        Private ReadOnly _shownIn As New List(Of KeyValuePair(Of RibbonItem, ToolStripItem))
        Friend _changed As Action

        ''' <summary>Raised by the small button at the corner of the caption.</summary>
        Public Event DialogLauncherClick As EventHandler

        Public Sub New()
            _items = New RibbonItemCollection(Sub() RefreshViews())
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        Public Property Image As Image
            Get
                Return SmallImage
            End Get
            Set(value As Image)
                SmallImage = value
            End Set
        End Property

        Protected Overrides Sub RefreshViews()
            MyBase.RefreshViews()
            _changed?.Invoke()
        End Sub

        Friend Overrides Function MakeView() As ToolStripItem
            Return New ToolStripDropDownButton()
        End Function

        Friend Overrides Sub ApplyView(v As ToolStripItem)
            MyBase.ApplyView(v)
            v.Text = Text
            v.Image = SmallImage
            Dim dd As ToolStripDropDownButton = TryCast(v, ToolStripDropDownButton)
            If dd Is Nothing Then Return
            For Each old As ToolStripItem In dd.DropDownItems.Cast(Of ToolStripItem)().ToList()
                For Each kv As KeyValuePair(Of RibbonItem, ToolStripItem) In _shownIn.Where(Function(x) x.Value Is old).ToList()
                    kv.Key._views.Remove(old)
                    _shownIn.Remove(kv)
                Next
                old.Dispose()
            Next
            dd.DropDownItems.Clear()
            For Each it As RibbonItem In _items
                If TypeOf it Is RibbonHostedItem Then Continue For
                Dim iv As ToolStripItem = it.CreateView()
                _shownIn.Add(New KeyValuePair(Of RibbonItem, ToolStripItem)(it, iv))
                dd.DropDownItems.Add(iv)
            Next
        End Sub

        Friend Sub RaiseDialogLauncherClick()
            RaiseEvent DialogLauncherClick(Me, EventArgs.Empty)
        End Sub

        Friend ReadOnly Property HasDialogLauncher As Boolean
            Get
                Return DialogLauncherClickEvent IsNot Nothing
            End Get
        End Property
    End Class

    Public Class RibbonGroupCollection
        Implements IEnumerable
        Private ReadOnly _list As New List(Of RibbonGroup)
        Private ReadOnly _owner As RibbonTab

        Friend Sub New(owner As RibbonTab)
            _owner = owner
        End Sub

        Public Function Add(group As RibbonGroup) As Integer
            _list.Add(group)
            group._changed = Sub() _owner.Changed()
            _owner.Changed()
            Return _list.Count - 1
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>A page of the ribbon holding groups.</summary>
    Public Class RibbonTab
        Inherits Component
        Private ReadOnly _groups As RibbonGroupCollection
        Private _text As String = ""
        Private _enabled As Boolean = True
        Friend _ribbon As C1Ribbon

        Public Sub New()
            _groups = New RibbonGroupCollection(Me)
        End Sub

        Public Property Name As String = ""
        Public Property Image As Image

        Public ReadOnly Property Groups As RibbonGroupCollection
            Get
                Return _groups
            End Get
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                _ribbon?.TabsChanged()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                _ribbon?.TabsChanged()
            End Set
        End Property

        Friend Sub Changed()
            If _ribbon IsNot Nothing AndAlso _ribbon.SelectedTab Is Me Then _ribbon.BodyChanged()
        End Sub
    End Class

    Public Class RibbonTabCollection
        Implements IEnumerable
        Private ReadOnly _list As New List(Of RibbonTab)
        Private ReadOnly _ribbon As C1Ribbon

        Friend Sub New(ribbon As C1Ribbon)
            _ribbon = ribbon
        End Sub

        Public Function Add(tab As RibbonTab) As Integer
            _list.Add(tab)
            tab._ribbon = _ribbon
            _ribbon.TabAdded(tab)
            Return _list.Count - 1
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As RibbonTab
            Get
                Return _list(index)
            End Get
        End Property

        Public Function IndexOf(tab As RibbonTab) As Integer
            Return _list.IndexOf(tab)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>The application menu button's holder (name and images only).</summary>
    Public Class RibbonApplicationMenu
        Inherits Component
        ''' <summary>
        ''' Holds no menu items, and the ribbon in this stub never shows an application button,
        ''' unlike C1, where this holder carries the menu's contents and the ribbon shows its
        ''' button.
        ''' </summary>
        Public Property Name As String = ""
        Public Property LargeImage As Image
        Public Property SmallImage As Image
    End Class

    ''' <summary>The quick-access toolbar: links to items, shown at the right of the tab row.</summary>
    Public Class RibbonQat
        Inherits Component
        Private ReadOnly _links As RibbonItemCollection
        Friend _changed As Action

        Public Sub New()
            _links = New RibbonItemCollection(Sub() _changed?.Invoke())
        End Sub

        Public Property Name As String = ""
        ''' <summary>
        ''' Stored only: the links always show at the right of the tab row here, whereas C1 moves
        ''' the quick-access toolbar below the ribbon when this is set.
        ''' </summary>
        Public Property BelowRibbon As Boolean

        Public ReadOnly Property ItemLinks As RibbonItemCollection
            Get
                Return _links
            End Get
        End Property
    End Class

    ''' <summary>Holder of the ribbon's configuration toolbar.</summary>
    Public Class RibbonConfigToolBar
        Inherits Component
        ''' <summary>
        ''' Stored only: the ribbon in this stub never shows the configuration, top or bottom
        ''' toolbars that these holders stand for, unlike the C1 ribbon, which does.
        ''' </summary>
        Public Property Name As String = ""
        Public Property Visible As Boolean = True
    End Class

    ''' <summary>Holder of the ribbon's top toolbar.</summary>
    Public Class RibbonTopToolBar
        Inherits Component
        Public Property Name As String = ""
    End Class

    ''' <summary>Holder of the ribbon's bottom toolbar.</summary>
    Public Class RibbonBottomToolBar
        Inherits Component
        Public Property Name As String = ""
    End Class

    ''' <summary>
    ''' The ribbon: a row of tab headers (with the quick-access links at the right) over the groups of the
    ''' selected tab, each group a strip of its items with its caption below. Docked at the top.
    ''' </summary>
    Public Class C1Ribbon
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _tabs As RibbonTabCollection
        Private ReadOnly _tabStrip As ToolStrip
        Private ReadOnly _body As FlowLayoutPanel
        Private ReadOnly _toolTips As ToolTipSettings
        Private _selected As RibbonTab
        Private _qat As RibbonQat
        Private _initializing As Boolean
        Private _bodyDirty As Boolean = True
        Private ReadOnly _shownViews As New List(Of KeyValuePair(Of RibbonItem, ToolStripItem))

        Public Event SelectedTabChanged As EventHandler
        ''' <summary>Raised after any item shown on the ribbon is clicked.</summary>
        Public Event RibbonEvent As RibbonEventHandler

        Public Sub New()
            _tabs = New RibbonTabCollection(Me)
            _toolTips = New ToolTipSettings(Sub() TabsChanged())
            _tabStrip = New ToolStrip() With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden, .RenderMode = ToolStripRenderMode.System}
            ' With wrapping and scrolling off, groups past the right edge are cut off; they never
            ' collapse into drop-down buttons when space runs short, as groups do on the C1
            ' ribbon.
            _body = New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .WrapContents = False, .AutoScroll = False, .BackColor = SystemColors.Control}
            Controls.Add(_body)
            Controls.Add(_tabStrip)
            Dock = DockStyle.Top
            Height = 130
        End Sub

        Public ReadOnly Property Tabs As RibbonTabCollection
            Get
                Return _tabs
            End Get
        End Property

        Public ReadOnly Property ToolTipSettings As ToolTipSettings
            Get
                Return _toolTips
            End Get
        End Property

        Public Property ApplicationMenuHolder As RibbonApplicationMenu
        Public Property ConfigToolBarHolder As RibbonConfigToolBar
        Public Property TopToolBarHolder As RibbonTopToolBar
        Public Property BottomToolBarHolder As RibbonBottomToolBar
        ''' <summary>
        ''' AutoSizeElement, AllowMinimize and VisualStyle are only stored: this stub never sizes,
        ''' minimizes or restyles the ribbon from them, though the C1 ribbon acts on each.
        ''' </summary>
        Public Property AutoSizeElement As C1.Framework.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Public Property AllowMinimize As Boolean = True
        Public Property VisualStyle As VisualStyle = VisualStyle.Custom

        Public Property QatHolder As RibbonQat
            Get
                Return _qat
            End Get
            Set(value As RibbonQat)
                _qat = value
                If value IsNot Nothing Then value._changed = Sub() TabsChanged()
                TabsChanged()
            End Set
        End Property

        ''' <summary>The tab whose groups are shown; setting another raises SelectedTabChanged.</summary>
        Public Property SelectedTab As RibbonTab
            Get
                Return _selected
            End Get
            Set(value As RibbonTab)
                If value Is _selected Then Return
                _selected = value
                TabsChanged()
                BodyChanged()
                RaiseEvent SelectedTabChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return _tabs.IndexOf(_selected)
            End Get
            Set(value As Integer)
                SelectedTab = If(value >= 0 AndAlso value < _tabs.Count, _tabs(value), Nothing)
            End Set
        End Property

        Friend Sub TabAdded(tab As RibbonTab)
            If _selected Is Nothing Then
                _selected = tab
                BodyChanged()
            End If
            TabsChanged()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            TabsChanged()
            BodyChanged()
        End Sub

        ''' <summary>Rebuilds the row of tab headers and quick-access links.</summary>
        Friend Sub TabsChanged()
            If _initializing Then Return
            For Each it As ToolStripItem In _tabStrip.Items.Cast(Of ToolStripItem)().ToList()
                DropShown(it)
                it.Dispose()
            Next
            _tabStrip.Items.Clear()
            _tabStrip.ShowItemToolTips = _toolTips.Active
            For Each t As RibbonTab In _tabs
                Dim tab As RibbonTab = t
                Dim b As New ToolStripButton(t.Text) With {.Checked = t Is _selected, .Enabled = t.Enabled, .Image = t.Image}
                AddHandler b.Click, Sub(s, e) SelectedTab = tab
                _tabStrip.Items.Add(b)
            Next
            If _qat IsNot Nothing Then
                For Each it As RibbonItem In _qat.ItemLinks
                    Dim v As ToolStripItem = ShowItem(it)
                    v.Alignment = ToolStripItemAlignment.Right
                    _tabStrip.Items.Add(v)
                Next
            End If
        End Sub

        ''' <summary>The groups of the selected tab changed: rebuilt now, or when the ribbon is next laid out.</summary>
        Friend Sub BodyChanged()
            _bodyDirty = True
            If _initializing Then Return
            If IsHandleCreated Then
                RebuildBody()
            End If
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If _bodyDirty Then RebuildBody()
        End Sub

        Private Function ShowItem(it As RibbonItem) As ToolStripItem
            Dim v As ToolStripItem = it.CreateView()
            _shownViews.Add(New KeyValuePair(Of RibbonItem, ToolStripItem)(it, v))
            Dim item As RibbonItem = it
            AddHandler v.Click, Sub(s, e) RaiseEvent RibbonEvent(Me, New RibbonEventArgs(item))
            Return v
        End Function

        Private Sub DropShown(v As ToolStripItem)
            Dim i As Integer = _shownViews.FindIndex(Function(kv) kv.Value Is v)
            If i >= 0 Then
                _shownViews(i).Key._views.Remove(v)
                _shownViews.RemoveAt(i)
            End If
        End Sub

        ''' <summary>Shows the groups of the selected tab, each as a strip of its items over its caption.</summary>
        Private Sub RebuildBody()
            _bodyDirty = False
            _body.SuspendLayout()
            For Each c As Control In _body.Controls.Cast(Of Control)().ToList()
                Dim strip As ToolStrip = TryCast(c.Controls.OfType(Of ToolStrip)().FirstOrDefault(), ToolStrip)
                If strip IsNot Nothing Then
                    For Each it As ToolStripItem In strip.Items.Cast(Of ToolStripItem)().ToList()
                        DropShown(it)
                    Next
                End If
                c.Dispose()
            Next
            _body.Controls.Clear()
            If _selected IsNot Nothing Then
                For Each g As RibbonGroup In _selected.Groups
                    If Not g.Visible Then Continue For
                    Dim grp As RibbonGroup = g
                    Dim panel As New Panel() With {.Height = Math.Max(60, _body.Height - 6), .Margin = New Padding(2, 2, 2, 2)}
                    Dim caption As New System.Windows.Forms.Label() With {.Text = g.Text, .Dock = DockStyle.Bottom, .TextAlign = ContentAlignment.MiddleCenter, .Height = 16, .ForeColor = SystemColors.GrayText}
                    ' Here the launcher is a mark added to the caption text, shown only while
                    ' DialogLauncherClick has a handler, and the whole caption takes the click,
                    ' unlike C1, which draws a small button at the caption's corner.
                    If g.HasDialogLauncher Then
                        caption.Text &= "  ↘"
                        caption.Cursor = Cursors.Hand
                        AddHandler caption.Click, Sub(s, e) grp.RaiseDialogLauncherClick()
                    End If
                    Dim strip As New ToolStrip() With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden, .LayoutStyle = ToolStripLayoutStyle.Flow,
                                                      .RenderMode = ToolStripRenderMode.System, .ShowItemToolTips = _toolTips.Active, .CanOverflow = False}
                    For Each it As RibbonItem In g.Items
                        strip.Items.Add(ShowItem(it))
                    Next
                    panel.Controls.Add(strip)
                    panel.Controls.Add(caption)
                    Dim w As Integer = 0
                    For Each it As ToolStripItem In strip.Items
                        w += it.GetPreferredSize(Size.Empty).Width + it.Margin.Horizontal
                    Next
                    Dim capW As Integer = TextRenderer.MeasureText(caption.Text, caption.Font).Width + 8
                    panel.Width = Math.Max(Math.Max(w + 8, capW), 40)
                    _body.Controls.Add(panel)
                Next
            End If
            _body.ResumeLayout()
        End Sub
    End Class

    ''' <summary>A status bar with items at the left and at the right.</summary>
    Public Class C1StatusBar
        Inherits StatusStrip
        Implements ISupportInitialize

        Private ReadOnly _left As RibbonItemCollection
        Private ReadOnly _right As RibbonItemCollection
        Private _initializing As Boolean

        Public Sub New()
            _left = New RibbonItemCollection(Sub() Rebuild())
            _right = New RibbonItemCollection(Sub() Rebuild())
        End Sub

        Public ReadOnly Property LeftPaneItems As RibbonItemCollection
            Get
                Return _left
            End Get
        End Property

        Public ReadOnly Property RightPaneItems As RibbonItemCollection
            Get
                Return _right
            End Get
        End Property

        Public Property AutoSizeElement As C1.Framework.AutoSizeElement = C1.Framework.AutoSizeElement.Width

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Rebuild()
        End Sub

        Private Sub Rebuild()
            If _initializing Then Return
            For Each kv As KeyValuePair(Of RibbonItem, ToolStripItem) In _shown
                kv.Key._views.Remove(kv.Value)
            Next
            _shown.Clear()
            For Each v As ToolStripItem In Items.Cast(Of ToolStripItem)().ToList()
                v.Dispose()
            Next
            Items.Clear()
            For Each it As RibbonItem In _left
                Items.Add(Show(it))
            Next
            Items.Add(New ToolStripStatusLabel() With {.Spring = True})
            For Each it As RibbonItem In _right
                Items.Add(Show(it))
            Next
        End Sub

        Private ReadOnly _shown As New List(Of KeyValuePair(Of RibbonItem, ToolStripItem))

        Private Function Show(it As RibbonItem) As ToolStripItem
            Dim v As ToolStripItem = it.CreateView()
            _shown.Add(New KeyValuePair(Of RibbonItem, ToolStripItem)(it, v))
            Return v
        End Function


    End Class

End Namespace
