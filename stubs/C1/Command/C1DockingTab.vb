' Stand-in for the C1 docking tab control (C1.Win.C1Command.C1DockingTab, C1DockingTabPage): a
' tab control whose pages are panels, with hideable and closable tabs.

Namespace C1.Win.C1Command

    ''' <summary>What closing a page's tab does.</summary>
    Public Enum CloseTabBehavior
        ''' <summary>The tab cannot be closed.</summary>
        Disabled = 0
        ''' <summary>Closing hides the tab (TabVisible = False).</summary>
        HideCurrentTabOnly = 1
        ''' <summary>Closing asks first, then removes and disposes the page.</summary>
        ConfirmAndClose = 2
        ''' <summary>Closing removes and disposes the page.</summary>
        Destroy = 3
    End Enum

    ''' <summary>Tab shapes the designers name (all drawn the same way here).</summary>
    Public Enum TabStyleEnum
        Office2003 = 1
        Office2007 = 2
        Office2010 = 3
        PropertyPage = 4
        VS2005 = 5
    End Enum

    ''' <summary>Colour schemes the designers name.</summary>
    Public Enum VisualStyle
        Office2007Blue = 1
        Office2007Black = 2
        Office2010Blue = 4
        Office2010Black = 5
    End Enum

    ''' <summary>A page of a C1DockingTab: a panel with a tab caption.</summary>
    Public Class C1DockingTabPage
        Inherits Panel
        Private _tabVisible As Boolean = True
        Private _imageIndex As Integer = -1

        ''' <summary>Raised before the tab is closed by its close button; Cancel keeps it.</summary>
        Public Event Closing As CancelEventHandler
        ''' <summary>Raised after the tab was closed by its close button.</summary>
        Public Event Closed As EventHandler

        Public Property CaptionText As String = ""
        Public Property CloseTabBehavior As CloseTabBehavior = CloseTabBehavior.Destroy

        ''' <summary>False hides the page's tab (and the page, which can then not be selected).</summary>
        Public Property TabVisible As Boolean
            Get
                Return _tabVisible
            End Get
            Set(value As Boolean)
                _tabVisible = value
                Dim tab As C1DockingTab = TryCast(Parent, C1DockingTab)
                If tab IsNot Nothing Then tab.PagesChanged()
            End Set
        End Property

        ''' <summary>Image of the tab, from the tab control's ImageList.</summary>
        Public Property ImageIndex As Integer
            Get
                Return _imageIndex
            End Get
            Set(value As Integer)
                _imageIndex = value
                Parent?.Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Parent?.Invalidate()
        End Sub

        Friend Function RaiseClosing() As Boolean
            Dim e As New CancelEventArgs()
            RaiseEvent Closing(Me, e)
            Return Not e.Cancel
        End Function

        Friend Sub RaiseClosed()
            RaiseEvent Closed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The pages of a C1DockingTab, in order.</summary>
    Public Class C1DockingTabPageCollection
        Implements IEnumerable
        Private ReadOnly _owner As C1DockingTab

        Friend Sub New(owner As C1DockingTab)
            _owner = owner
        End Sub

        Private ReadOnly Property List As List(Of C1DockingTabPage)
            Get
                Return _owner.Controls.OfType(Of C1DockingTabPage)().ToList()
            End Get
        End Property

        Public Sub Add(page As C1DockingTabPage)
            _owner.Controls.Add(page)
        End Sub

        Public Sub Remove(page As C1DockingTabPage)
            _owner.Controls.Remove(page)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As C1DockingTabPage
            Get
                Return List(index)
            End Get
        End Property

        Public Function IndexOf(page As C1DockingTabPage) As Integer
            Return List.IndexOf(page)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A tab control: a row of tabs (one per page whose TabVisible is set; a close mark on each when
    ''' CanCloseTabs) above the selected page.
    ''' </summary>
    Public Class C1DockingTab
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _pages As C1DockingTabPageCollection
        Private _selected As C1DockingTabPage
        Private ReadOnly _tabRects As New List(Of KeyValuePair(Of C1DockingTabPage, Rectangle))

        Public Event SelectedTabChanged As EventHandler

        Public Sub New()
            _pages = New C1DockingTabPageCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property TabPages As C1DockingTabPageCollection
            Get
                Return _pages
            End Get
        End Property

        Public Property TabStyle As TabStyleEnum = TabStyleEnum.Office2007
        ''' <summary>
        ''' VisualStyle and VisualStyleBase are stored but never read, and OnPaint always uses
        ''' system colours; the real control recolours its tabs and borders to match the chosen
        ''' scheme.
        ''' </summary>
        Public Property VisualStyle As VisualStyle = VisualStyle.Office2010Blue
        Public Property VisualStyleBase As VisualStyle = VisualStyle.Office2010Blue
        Public Property TabsSpacing As Integer
        Public Property SelectedTabBold As Boolean
        ''' <summary>
        ''' MultiLine and ShowTabList are stored but never read, so OnPaint always lays the tabs out
        ''' in a single row with no list button. The real control wraps the tabs into several rows
        ''' when MultiLine is set, and shows a drop-down list of the tabs when ShowTabList is set.
        ''' </summary>
        Public Property MultiLine As Boolean
        Public Property ShowTabList As Boolean
        Public Property CanAutoHide As Boolean
        Public Property ImageList As ImageList

        Private _canCloseTabs As Boolean
        ''' <summary>Tabs show a close mark that closes the page as its CloseTabBehavior says.</summary>
        Public Property CanCloseTabs As Boolean
            Get
                Return _canCloseTabs
            End Get
            Set(value As Boolean)
                _canCloseTabs = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The page shown; setting another raises SelectedTabChanged.</summary>
        Public Property SelectedTab As C1DockingTabPage
            Get
                Return _selected
            End Get
            Set(value As C1DockingTabPage)
                If value Is _selected Then Return
                If value IsNot Nothing AndAlso value.Parent IsNot Me Then Return
                _selected = value
                PagesChanged()
                RaiseEvent SelectedTabChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return _pages.IndexOf(_selected)
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < _pages.Count Then SelectedTab = _pages(value)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            PagesChanged()
        End Sub

        Private ReadOnly Property HeaderHeight As Integer
            Get
                Return Font.Height + 10
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Return New Rectangle(1, HeaderHeight + 1, Math.Max(0, Width - 2), Math.Max(0, Height - HeaderHeight - 2))
            End Get
        End Property

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim p As C1DockingTabPage = TryCast(e.Control, C1DockingTabPage)
            If p Is Nothing Then Return
            p.Dock = DockStyle.None
            If _selected Is Nothing AndAlso p.TabVisible Then
                _selected = p
            End If
            PagesChanged()
        End Sub

        Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
            MyBase.OnControlRemoved(e)
            If e.Control Is _selected Then
                _selected = _pages.Cast(Of C1DockingTabPage)().FirstOrDefault(Function(p) p.TabVisible)
                PagesChanged()
                RaiseEvent SelectedTabChanged(Me, EventArgs.Empty)
            Else
                PagesChanged()
            End If
        End Sub

        ''' <summary>Shows the selected page over the page area and hides the others.</summary>
        Friend Sub PagesChanged()
            If _selected IsNot Nothing AndAlso Not _selected.TabVisible Then
                _selected = _pages.Cast(Of C1DockingTabPage)().FirstOrDefault(Function(p) p.TabVisible)
            End If
            Dim area As Rectangle = DisplayRectangle
            For Each p As C1DockingTabPage In _pages
                p.Bounds = area
                p.Visible = p Is _selected
            Next
            Invalidate()
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            Dim area As Rectangle = DisplayRectangle
            For Each p As C1DockingTabPage In _pages
                If p.Bounds <> area Then p.Bounds = area
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.Clear(SystemColors.Control)
            _tabRects.Clear()
            Dim x As Integer = 2
            Dim h As Integer = HeaderHeight
            For Each p As C1DockingTabPage In _pages
                If Not p.TabVisible Then Continue For
                Dim f As Font = If(p Is _selected AndAlso SelectedTabBold, New Font(Font, FontStyle.Bold), Font)
                Dim w As Integer = TextRenderer.MeasureText(p.Text, f).Width + 12
                Dim img As Image = Nothing
                If ImageList IsNot Nothing AndAlso p.ImageIndex >= 0 AndAlso p.ImageIndex < ImageList.Images.Count Then img = ImageList.Images(p.ImageIndex)
                If img IsNot Nothing Then w += img.Width + 2
                If _canCloseTabs AndAlso p.CloseTabBehavior <> CloseTabBehavior.Disabled Then w += 14
                Dim r As New Rectangle(x, 2, w, h - 2)
                _tabRects.Add(New KeyValuePair(Of C1DockingTabPage, Rectangle)(p, r))
                Using b As New SolidBrush(If(p Is _selected, SystemColors.Window, SystemColors.ControlLight))
                    g.FillRectangle(b, r)
                End Using
                g.DrawRectangle(SystemPens.ControlDark, r)
                Dim tx As Integer = r.Left + 6
                If img IsNot Nothing Then
                    g.DrawImage(img, tx, r.Top + (r.Height - img.Height) \ 2)
                    tx += img.Width + 2
                End If
                TextRenderer.DrawText(g, p.Text, f, New Rectangle(tx, r.Top, r.Right - tx, r.Height), SystemColors.ControlText, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.NoPrefix)
                If _canCloseTabs AndAlso p.CloseTabBehavior <> CloseTabBehavior.Disabled Then
                    TextRenderer.DrawText(g, "×", Font, CloseRect(r), SystemColors.ControlDarkDark, TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter)
                End If
                If f IsNot Font Then f.Dispose()
                x += w + Math.Max(0, TabsSpacing)
            Next
            g.DrawLine(SystemPens.ControlDark, 0, h, Width, h)
        End Sub

        Private Shared Function CloseRect(tab As Rectangle) As Rectangle
            Return New Rectangle(tab.Right - 16, tab.Top, 14, tab.Height)
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            For Each kv As KeyValuePair(Of C1DockingTabPage, Rectangle) In _tabRects.ToList()
                If Not kv.Value.Contains(e.Location) Then Continue For
                Dim p As C1DockingTabPage = kv.Key
                If _canCloseTabs AndAlso p.CloseTabBehavior <> CloseTabBehavior.Disabled AndAlso CloseRect(kv.Value).Contains(e.Location) Then
                    ClosePage(p)
                Else
                    SelectedTab = p
                End If
                Return
            Next
        End Sub

        ''' <summary>Closes a page by its tab: Closing may cancel; then hide or remove it, and raise Closed.</summary>
        Private Sub ClosePage(p As C1DockingTabPage)
            If Not p.RaiseClosing() Then Return
            Select Case p.CloseTabBehavior
                Case CloseTabBehavior.HideCurrentTabOnly
                    p.TabVisible = False
                    p.RaiseClosed()
                Case CloseTabBehavior.ConfirmAndClose, CloseTabBehavior.Destroy
                    If p.CloseTabBehavior = CloseTabBehavior.ConfirmAndClose AndAlso
                       MessageBox.Show(Me, p.Text, "Close", MessageBoxButtons.OKCancel) <> DialogResult.OK Then Return
                    Controls.Remove(p)
                    p.RaiseClosed()
                    p.Dispose()
            End Select
        End Sub
    End Class

End Namespace
