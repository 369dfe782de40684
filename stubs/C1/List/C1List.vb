' Stand-in for the C1 list (C1.Win.C1List.C1List): a captioned pick list filled with AddItem.

Imports System.Drawing.Printing

Namespace C1.Win.C1List

    Public Enum DataModeEnum
        Normal = 0
        AddItem = 1
    End Enum

    Public Enum FlatModeEnum
        [System] = 0
    End Enum

    Public Enum LineStyleEnum
        None = 0
    End Enum

    Public Enum VisualStyle
        Custom = 0
        Office2010Blue = 1
    End Enum

    ''' <summary>A column of the list; its Caption is the header text.</summary>
    Public Class C1DataColumn
        Private ReadOnly _owner As C1List
        Private _caption As String = ""
        Friend Sub New(owner As C1List)
            _owner = owner
        End Sub
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                _owner.HeaderChanged()
            End Set
        End Property
    End Class

    Public Class C1DataColumnCollection
        Private ReadOnly _list As New List(Of C1DataColumn)
        ''' <summary>
        ''' This stub always holds exactly one column, so Columns(0) is the only valid index.
        ''' </summary>
        Friend Sub New(owner As C1List)
            _list.Add(New C1DataColumn(owner))
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As C1DataColumn
            Get
                Return _list(index)
            End Get
        End Property
    End Class

    Public Class PrintPreviewWinSettings
        Public Property Location As Point
        Public Property Size As Size
        Public Property ZoomFactor As Double = 1.0
    End Class

    Public Class PrintInfo
        Public Property PageSettings As PageSettings
    End Class

    Public Class GridLines
        Public Property Style As LineStyleEnum = LineStyleEnum.None
    End Class

    Public Class C1PropImagesCollection
        Private ReadOnly _list As New List(Of Image)
        Public Sub Add(image As Image)
            _list.Add(image)
        End Sub
    End Class

    ''' <summary>
    ''' A list with a header: AddItem adds a row (its text split at AddItemSeparator into columns, the
    ''' first shown), ClearItems empties it, SelectedText is the first column of the selected row, and a
    ''' click on a row raises Click.
    ''' </summary>
    Public Class C1List
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _header As System.Windows.Forms.Label
        Private ReadOnly _box As ListBox
        Private ReadOnly _columns As C1DataColumnCollection
        Private ReadOnly _rows As New List(Of String())
        Private _caption As String = ""

        Public Sub New()
            _columns = New C1DataColumnCollection(Me)
            _header = New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Height = 20, .TextAlign = ContentAlignment.MiddleLeft, .BackColor = SystemColors.Control, .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
            _box = New ListBox() With {.Dock = DockStyle.Fill, .IntegralHeight = False}
            AddHandler _box.Click, Sub(s, e) OnClick(e)
            Controls.Add(_box)
            Controls.Add(_header)
        End Sub

        Public ReadOnly Property Columns As C1DataColumnCollection
            Get
                Return _columns
            End Get
        End Property

        Public Property AddItemSeparator As Char = ";"c
        Public Property DataMode As DataModeEnum = DataModeEnum.Normal
        ''' <summary>
        ''' This setting and the ones below are only stored, and nothing in this stub reads them, so
        ''' unlike the C1 list they do not change how the list looks or behaves.
        ''' </summary>
        Public Property ColumnWidth As Integer
        Public Property DeadAreaBackColor As Color = SystemColors.Window
        Public Property ExtendRightColumn As Boolean
        Public Property FlatStyle As FlatModeEnum = FlatModeEnum.System
        Public Property MatchEntryTimeout As Long
        Public Property PropBag As String = ""
        Public Property RowSubDividerColor As Color = Color.Empty
        Public Property ShowHeaderCheckBox As Boolean
        Public Property VisualStyle As VisualStyle = VisualStyle.Custom
        Public ReadOnly Property Images As New C1PropImagesCollection()
        Public ReadOnly Property PrintInfo As New PrintInfo()
        Public ReadOnly Property PreviewInfo As New PrintPreviewWinSettings()
        Public ReadOnly Property RowDivider As New GridLines()

        ''' <summary>Caption above the header (shown when no column caption is set).</summary>
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                HeaderChanged()
            End Set
        End Property

        Friend Sub HeaderChanged()
            Dim t As String = _columns(0).Caption
            _header.Text = If(t <> "", t, _caption)
        End Sub

        ''' <summary>
        ''' Each item is split into cells, but this stub shows only the first cell in its list box,
        ''' whereas the C1 list shows each separated cell in its own column.
        ''' </summary>
        Public Sub AddItem(item As Object)
            Dim s As String = If(item Is Nothing OrElse IsDBNull(item), "", item.ToString())
            Dim cells() As String = s.Split(AddItemSeparator)
            _rows.Add(cells)
            _box.Items.Add(cells(0))
        End Sub

        Public Sub ClearItems()
            _rows.Clear()
            _box.Items.Clear()
        End Sub

        Public ReadOnly Property SelectedText As String
            Get
                Dim i As Integer = _box.SelectedIndex
                Return If(i >= 0 AndAlso i < _rows.Count, _rows(i)(0), "")
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
