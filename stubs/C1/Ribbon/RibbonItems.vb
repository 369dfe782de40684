' Stand-in for the C1 Ribbon items (C1.Win.C1Ribbon): buttons, toggle buttons, labels, separators,
' text boxes, date pickers, combo boxes and check boxes. Each item keeps its state and shows it in one or
' more ToolStrip items (its views) wherever it is placed.

Namespace C1.Win.C1Ribbon

    ''' <summary>What every ribbon item has: name, text, images, enabled/visible state, tag and tooltip.</summary>
    Public MustInherit Class RibbonItem
        Inherits Component
        Private _text As String = ""
        Private _enabled As Boolean = True
        Private _visible As Boolean = True
        Private _toolTip As String = ""
        Private _smallImage As Image
        Private _largeImage As Image
        Friend ReadOnly _views As New List(Of ToolStripItem)

        Public Property Name As String = ""
        Public Property Tag As Object

        Public Overridable Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                RefreshViews()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                RefreshViews()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                RefreshViews()
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = If(value, "")
                RefreshViews()
            End Set
        End Property

        Public Property SmallImage As Image
            Get
                Return _smallImage
            End Get
            Set(value As Image)
                _smallImage = value
                RefreshViews()
            End Set
        End Property

        Public Property LargeImage As Image
            Get
                Return _largeImage
            End Get
            Set(value As Image)
                _largeImage = value
                RefreshViews()
            End Set
        End Property

        ''' <summary>Makes the ToolStrip item that shows this item.</summary>
        Friend MustOverride Function MakeView() As ToolStripItem

        Friend Function CreateView() As ToolStripItem
            Dim v As ToolStripItem = MakeView()
            _views.Add(v)
            ApplyView(v)
            Return v
        End Function

        ''' <summary>Shows the item's state in one view.</summary>
        Friend Overridable Sub ApplyView(v As ToolStripItem)
            v.Enabled = _enabled
            v.Available = _visible
            v.ToolTipText = _toolTip
        End Sub

        Protected Overridable Sub RefreshViews()
            For Each v As ToolStripItem In _views.ToList()
                ApplyView(v)
            Next
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                For Each v As ToolStripItem In _views.ToList()
                    v.Dispose()
                Next
                _views.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A button that raises Click; a large image shows above the text, a small one before it.</summary>
    Public Class RibbonButton
        Inherits RibbonItem

        Public Event Click As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Friend Overrides Function MakeView() As ToolStripItem
            Dim b As New ToolStripButton()
            AddHandler b.Click, Sub(s, e) PerformClick()
            Return b
        End Function

        Friend Overrides Sub ApplyView(v As ToolStripItem)
            MyBase.ApplyView(v)
            v.Text = Text
            v.ImageScaling = ToolStripItemImageScaling.None
            If LargeImage IsNot Nothing Then
                v.Image = LargeImage
                v.TextImageRelation = TextImageRelation.ImageAboveText
            Else
                v.Image = SmallImage
                v.TextImageRelation = TextImageRelation.ImageBeforeText
            End If
        End Sub

        ''' <summary>Raises Click as a user's click does.</summary>
        Public Overridable Sub PerformClick()
            OnClick()
        End Sub

        Protected Sub OnClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A button that stays pressed or not; a click flips Pressed and raises Click.</summary>
    Public Class RibbonToggleButton
        Inherits RibbonButton
        Private _pressed As Boolean

        Public Property Pressed As Boolean
            Get
                Return _pressed
            End Get
            Set(value As Boolean)
                _pressed = value
                RefreshViews()
            End Set
        End Property

        Public Overrides Sub PerformClick()
            Pressed = Not _pressed
            OnClick()
        End Sub

        Friend Overrides Sub ApplyView(v As ToolStripItem)
            MyBase.ApplyView(v)
            Dim b As ToolStripButton = TryCast(v, ToolStripButton)
            If b IsNot Nothing Then b.Checked = _pressed
        End Sub
    End Class

    ''' <summary>A line of text (with an optional small image).</summary>
    Public Class RibbonLabel
        Inherits RibbonItem

        Friend Overrides Function MakeView() As ToolStripItem
            Return New ToolStripLabel()
        End Function

        Friend Overrides Sub ApplyView(v As ToolStripItem)
            MyBase.ApplyView(v)
            v.Text = Text
            v.Image = SmallImage
        End Sub
    End Class

    ''' <summary>A divider between items.</summary>
    Public Class RibbonSeparator
        Inherits RibbonItem

        Friend Overrides Function MakeView() As ToolStripItem
            Return New ToolStripSeparator()
        End Function
    End Class

    ''' <summary>
    ''' An item shown as a caption (Label) and a control TextAreaWidth pixels wide, hosted in the strip.
    ''' </summary>
    Public MustInherit Class RibbonHostedItem
        Inherits RibbonItem
        Private _label As String = ""
        Private _textAreaWidth As Integer = 100

        Public Property Label As String
            Get
                Return _label
            End Get
            Set(value As String)
                _label = If(value, "")
                RefreshViews()
            End Set
        End Property

        Public Property TextAreaWidth As Integer
            Get
                Return _textAreaWidth
            End Get
            Set(value As Integer)
                _textAreaWidth = value
                RefreshViews()
            End Set
        End Property

        Friend MustOverride Function MakeEditor() As Control
        Friend MustOverride Sub ApplyEditor(c As Control)

        Friend Overrides Function MakeView() As ToolStripItem
            Dim p As New FlowLayoutPanel() With {.AutoSize = True, .WrapContents = False, .BackColor = Color.Transparent, .Margin = Padding.Empty, .Padding = Padding.Empty}
            Dim l As New System.Windows.Forms.Label() With {.AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(0, 4, 2, 0)}
            p.Controls.Add(l)
            p.Controls.Add(MakeEditor())
            Return New ToolStripControlHost(p)
        End Function

        Friend Function EditorOf(v As ToolStripItem) As Control
            Dim h As ToolStripControlHost = TryCast(v, ToolStripControlHost)
            If h Is Nothing OrElse h.Control.Controls.Count < 2 Then Return Nothing
            Return h.Control.Controls(1)
        End Function

        Friend Overrides Sub ApplyView(v As ToolStripItem)
            MyBase.ApplyView(v)
            Dim h As ToolStripControlHost = TryCast(v, ToolStripControlHost)
            If h Is Nothing Then Return
            Dim l As Control = h.Control.Controls(0)
            l.Text = _label
            l.Visible = _label <> ""
            Dim ed As Control = h.Control.Controls(1)
            ed.Width = _textAreaWidth
            ApplyEditor(ed)
        End Sub

        ''' <summary>The first shown editor control, or Nothing when the item is not shown.</summary>
        Friend Function FirstEditor() As Control
            For Each v As ToolStripItem In _views
                Dim c As Control = EditorOf(v)
                If c IsNot Nothing Then Return c
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>A text box with a caption; KeyPress is raised for keys typed in it.</summary>
    Public Class RibbonTextBox
        Inherits RibbonHostedItem
        Private _cueBanner As String = ""
        Private _syncing As Boolean

        Public Event KeyPress As KeyPressEventHandler

        ''' <summary>Grey hint shown while the box is empty.</summary>
        Public Property CueBanner As String
            Get
                Return _cueBanner
            End Get
            Set(value As String)
                _cueBanner = If(value, "")
                RefreshViews()
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
            End Set
        End Property

        Friend Overrides Function MakeEditor() As Control
            Dim t As New TextBox()
            AddHandler t.TextChanged, Sub(s, e)
                                          If _syncing Then Return
                                          _syncing = True
                                          Try
                                              MyBase.Text = t.Text
                                          Finally
                                              _syncing = False
                                          End Try
                                      End Sub
            AddHandler t.KeyPress, Sub(s, e) RaiseEvent KeyPress(Me, e)
            Return t
        End Function

        Friend Overrides Sub ApplyEditor(c As Control)
            If c.Text <> Text Then
                Dim was As Boolean = _syncing
                _syncing = True
                Try
                    c.Text = Text
                Finally
                    _syncing = was
                End Try
            End If
            If TypeOf c.Parent Is FlowLayoutPanel AndAlso Label = "" AndAlso _cueBanner <> "" Then
                ' no caption: the hint stands where the caption would be
                c.Parent.Controls(0).Text = _cueBanner
                c.Parent.Controls(0).Visible = c.Text = ""
            End If
        End Sub
    End Class

    ''' <summary>A date box with a caption that may be empty (ValueIsNull); ValueChanged on every change.</summary>
    Public Class RibbonDatePicker
        Inherits RibbonHostedItem
        Private _value As Object
        Private _format As String = ""
        Private _syncing As Boolean

        Public Event ValueChanged As EventHandler

        ''' <summary>The date, or Nothing while empty.</summary>
        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                Dim v As Object = If(value Is Nothing OrElse IsDBNull(value), Nothing, CObj(CDate(value)))
                If Object.Equals(v, _value) Then Return
                _value = v
                RefreshViews()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property ValueIsNull As Boolean
            Get
                Return _value Is Nothing
            End Get
        End Property

        ''' <summary>Custom date format (as DateTimePicker.CustomFormat).</summary>
        Public Property Format As String
            Get
                Return _format
            End Get
            Set(value As String)
                _format = If(value, "")
                RefreshViews()
            End Set
        End Property

        Friend Overrides Function MakeEditor() As Control
            Dim d As New DateTimePicker() With {.Format = DateTimePickerFormat.Custom, .ShowCheckBox = True}
            AddHandler d.ValueChanged, Sub(s, e)
                                           If _syncing Then Return
                                           Value = If(d.Checked, CObj(d.Value.Date), Nothing)
                                       End Sub
            Return d
        End Function

        Friend Overrides Sub ApplyEditor(c As Control)
            Dim d As DateTimePicker = DirectCast(c, DateTimePicker)
            _syncing = True
            Try
                If _value Is Nothing Then
                    d.Checked = False
                    d.CustomFormat = " "
                Else
                    d.Value = CDate(_value)
                    d.Checked = True
                    d.CustomFormat = If(_format <> "", _format, Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
                End If
            Finally
                _syncing = False
            End Try
        End Sub
    End Class

    ''' <summary>Whether a ribbon combo box takes typed text.</summary>
    Public Enum RibbonComboBoxStyle
        DropDown = 0
        DropDownList = 1
    End Enum

    ''' <summary>
    ''' A combo box with a caption. Items are items (usually buttons) chosen by SelectedIndex; picking one
    ''' selects it, raises SelectedIndexChanged (with the picked item as sender) and the item's Click.
    ''' MenuItems are extra buttons listed below them; picking one raises its Click only.
    ''' </summary>
    Public Class RibbonComboBox
        Inherits RibbonHostedItem
        Private ReadOnly _items As RibbonItemCollection
        Private ReadOnly _menuItems As RibbonItemCollection
        Private _selectedIndex As Integer = -1
        Private _style As RibbonComboBoxStyle = RibbonComboBoxStyle.DropDown
        Private _readOnly As Boolean
        Private _syncing As Boolean

        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            _items = New RibbonItemCollection(AddressOf ListChanged)
            _menuItems = New RibbonItemCollection(AddressOf ListChanged)
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _items
            End Get
        End Property

        Public ReadOnly Property MenuItems As RibbonItemCollection
            Get
                Return _menuItems
            End Get
        End Property

        Public Property DropDownStyle As RibbonComboBoxStyle
            Get
                Return _style
            End Get
            Set(value As RibbonComboBoxStyle)
                _style = value
                RefreshViews()
            End Set
        End Property

        ''' <summary>The text cannot be typed, only picked.</summary>
        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value
                RefreshViews()
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get
            Set(value As Integer)
                If value < -1 OrElse value >= _items.Count Then value = -1
                If value = _selectedIndex Then Return
                _selectedIndex = value
                If value >= 0 Then MyBase.Text = _items(value).Text
                RefreshViews()
                RaiseEvent SelectedIndexChanged(If(value >= 0, CObj(_items(value)), Me), EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property SelectedItem As RibbonItem
            Get
                Return If(_selectedIndex >= 0 AndAlso _selectedIndex < _items.Count, _items(_selectedIndex), Nothing)
            End Get
        End Property

        Public Property DroppedDown As Boolean
            Get
                Dim c As ComboBox = TryCast(FirstEditor(), ComboBox)
                Return c IsNot Nothing AndAlso c.DroppedDown
            End Get
            Set(value As Boolean)
                For Each v As ToolStripItem In _views
                    Dim c As ComboBox = TryCast(EditorOf(v), ComboBox)
                    If c IsNot Nothing AndAlso c.IsHandleCreated AndAlso c.Visible Then c.DroppedDown = value
                Next
            End Set
        End Property

        Private Sub ListChanged()
            If _selectedIndex >= _items.Count Then _selectedIndex = -1
            RefreshViews()
        End Sub

        Friend Overrides Function MakeEditor() As Control
            Dim c As New ComboBox()
            AddHandler c.KeyPress, Sub(s, e)
                                       If _readOnly OrElse _style = RibbonComboBoxStyle.DropDownList Then e.Handled = True
                                   End Sub
            AddHandler c.SelectionChangeCommitted, Sub(s, e)
                                                       Dim i As Integer = c.SelectedIndex
                                                       If i < 0 Then Return
                                                       If i < _items.Count Then
                                                           Dim it As RibbonItem = _items(i)
                                                           SelectedIndex = i
                                                           If TypeOf it Is RibbonButton Then DirectCast(it, RibbonButton).PerformClick()
                                                       Else
                                                           Dim it As RibbonItem = _menuItems(i - _items.Count)
                                                           If TypeOf it Is RibbonButton Then DirectCast(it, RibbonButton).PerformClick()
                                                           c.BeginInvoke(New Action(Sub() RefreshViews()))
                                                       End If
                                                   End Sub
            AddHandler c.TextChanged, Sub(s, e)
                                          If _syncing OrElse c.DropDownStyle = ComboBoxStyle.DropDownList Then Return
                                          _syncing = True
                                          Try
                                              MyBase.Text = c.Text
                                          Finally
                                              _syncing = False
                                          End Try
                                      End Sub
            Return c
        End Function

        Friend Overrides Sub ApplyEditor(ed As Control)
            Dim c As ComboBox = DirectCast(ed, ComboBox)
            Dim was As Boolean = _syncing
            _syncing = True
            Try
                c.DropDownStyle = ComboBoxStyle.DropDown
                ' The drop-down lists each item's text only, with no image, unlike the C1 combo
                ' box, which can draw its items with their images.
                c.Items.Clear()
                For Each it As RibbonItem In _items
                    c.Items.Add(it.Text)
                Next
                For Each it As RibbonItem In _menuItems
                    c.Items.Add(it.Text)
                Next
                c.Text = Text
                c.Enabled = Enabled AndAlso Not (_readOnly AndAlso c.Items.Count = 0)
            Finally
                _syncing = was
            End Try
        End Sub
    End Class

    ''' <summary>A check box with text; CheckedChanged when it changes.</summary>
    Public Class RibbonCheckBox
        Inherits RibbonItem
        Private _checked As Boolean
        Private _syncing As Boolean

        Public Event CheckedChanged As EventHandler

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                RefreshViews()
                RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Overrides Function MakeView() As ToolStripItem
            Dim cb As New CheckBox() With {.AutoSize = True, .BackColor = Color.Transparent}
            AddHandler cb.CheckedChanged, Sub(s, e)
                                              If Not _syncing Then Checked = cb.Checked
                                          End Sub
            Return New ToolStripControlHost(cb)
        End Function

        Friend Overrides Sub ApplyView(v As ToolStripItem)
            MyBase.ApplyView(v)
            Dim cb As CheckBox = DirectCast(DirectCast(v, ToolStripControlHost).Control, CheckBox)
            _syncing = True
            Try
                cb.Text = Text
                cb.Checked = _checked
            Finally
                _syncing = False
            End Try
        End Sub
    End Class

    ''' <summary>A list of ribbon items; whoever shows them is told of every change.</summary>
    Public Class RibbonItemCollection
        Implements IEnumerable
        ''' <summary>
        ''' The collection offers only Add, Clear, ClearAndDisposeItems, Count, the indexer and
        ''' enumeration, unlike the C1 collection, which also has the list's insert and remove
        ''' members.
        ''' </summary>
        Private ReadOnly _list As New List(Of RibbonItem)
        Private ReadOnly _changed As Action

        Friend Sub New(changed As Action)
            _changed = changed
        End Sub

        Public Function Add(item As RibbonItem) As Integer
            _list.Add(item)
            _changed?.Invoke()
            Return _list.Count - 1
        End Function

        Public Sub Clear()
            _list.Clear()
            _changed?.Invoke()
        End Sub

        ''' <summary>Removes all items and disposes them.</summary>
        Public Sub ClearAndDisposeItems()
            Dim old As List(Of RibbonItem) = _list.ToList()
            _list.Clear()
            _changed?.Invoke()
            For Each it As RibbonItem In old
                it.Dispose()
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As RibbonItem
            Get
                Return _list(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

End Namespace
