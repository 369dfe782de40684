' Stand-in for the C1 2D chart (C1.Win.C1Chart.C1Chart): plots its series as lines over custom
' X-axis labels, with a Y-axis title and a legend.

Namespace C1.Win.C1Chart

    ''' <summary>How an axis labels its ticks.</summary>
    Public Enum AnnotationMethodEnum
        Values = 0
        ValueLabels = 1
    End Enum

    ''' <summary>The points of a series.</summary>
    Public Class ChartDataArray
        Private ReadOnly _owner As C1Chart
        Friend Points As PointF() = New PointF() {}

        Friend Sub New(owner As C1Chart)
            _owner = owner
        End Sub

        ''' <summary>Replaces the points with a copy of the array.</summary>
        Public Sub CopyDataIn(data As PointF())
            Points = If(data Is Nothing, New PointF() {}, DirectCast(data.Clone(), PointF()))
            _owner.Invalidate()
        End Sub
    End Class

    Public Class ChartDataSeries
        Private ReadOnly _owner As C1Chart
        Private ReadOnly _data As ChartDataArray
        Private _label As String = ""

        Friend Sub New(owner As C1Chart)
            _owner = owner
            _data = New ChartDataArray(owner)
        End Sub

        Public ReadOnly Property PointData As ChartDataArray
            Get
                Return _data
            End Get
        End Property

        ''' <summary>Name shown in the legend.</summary>
        Public Property Label As String
            Get
                Return _label
            End Get
            Set(value As String)
                _label = If(value, "")
                _owner.Invalidate()
            End Set
        End Property
    End Class

    Public Class ChartDataSeriesCollection
        Implements IEnumerable
        Private ReadOnly _owner As C1Chart
        Private ReadOnly _list As New List(Of ChartDataSeries)

        Friend Sub New(owner As C1Chart)
            _owner = owner
        End Sub

        Public Function AddNewSeries() As ChartDataSeries
            Dim s As New ChartDataSeries(_owner)
            _list.Add(s)
            _owner.Invalidate()
            Return s
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ChartDataSeries
            Get
                Return _list(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class ChartData
        Private ReadOnly _series As ChartDataSeriesCollection
        Friend Sub New(owner As C1Chart)
            _series = New ChartDataSeriesCollection(owner)
        End Sub
        Public ReadOnly Property SeriesList As ChartDataSeriesCollection
            Get
                Return _series
            End Get
        End Property
    End Class

    Public Class ChartGroup
        Private ReadOnly _data As ChartData
        Friend Sub New(owner As C1Chart)
            _data = New ChartData(owner)
        End Sub
        Public ReadOnly Property ChartData As ChartData
            Get
                Return _data
            End Get
        End Property
    End Class

    ''' <summary>The chart's groups of series (one group here).</summary>
    Public Class ChartGroups
        Private ReadOnly _groups As New List(Of ChartGroup)
        Friend Sub New(owner As C1Chart)
            ' Only one group is created here, so ChartGroups(1) throws an out-of-range exception;
            ' the real C1Chart has a second chart group that plots against the Y2 axis.
            _groups.Add(New ChartGroup(owner))
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As ChartGroup
            Get
                Return _groups(index)
            End Get
        End Property
    End Class

    ''' <summary>Text labels placed at given X values.</summary>
    Public Class ValueLabelsCollection
        Private ReadOnly _owner As C1Chart
        Friend ReadOnly Labels As New SortedDictionary(Of Double, String)
        Friend Sub New(owner As C1Chart)
            _owner = owner
        End Sub
        Public Sub Add(value As Double, text As String)
            Labels(value) = text
            _owner.Invalidate()
        End Sub
        Public Sub Clear()
            Labels.Clear()
            _owner.Invalidate()
        End Sub
    End Class

    Public Class Axis
        Private ReadOnly _owner As C1Chart
        Private ReadOnly _labels As ValueLabelsCollection
        Private _text As String = ""
        Private _anno As AnnotationMethodEnum = AnnotationMethodEnum.Values

        Friend Sub New(owner As C1Chart)
            _owner = owner
            _labels = New ValueLabelsCollection(owner)
        End Sub

        Public ReadOnly Property ValueLabels As ValueLabelsCollection
            Get
                Return _labels
            End Get
        End Property

        Public Property AnnoMethod As AnnotationMethodEnum
            Get
                Return _anno
            End Get
            Set(value As AnnotationMethodEnum)
                _anno = value
                _owner.Invalidate()
            End Set
        End Property

        ''' <summary>Axis title.</summary>
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                _owner.Invalidate()
            End Set
        End Property
    End Class

    Public Class Area
        Private ReadOnly _x As Axis
        Private ReadOnly _y As Axis
        Friend Sub New(owner As C1Chart)
            _x = New Axis(owner)
            _y = New Axis(owner)
        End Sub
        Public ReadOnly Property AxisX As Axis
            Get
                Return _x
            End Get
        End Property
        Public ReadOnly Property AxisY As Axis
            Get
                Return _y
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A line chart: every series of ChartGroups(0) drawn as a coloured line (NaN leaves a gap), X labels
    ''' from AxisX.ValueLabels (or the X values), the Y scale from the data, AxisY.Text as its title, and a
    ''' legend of the series labels. PropBag (the designer's saved look) is kept but not read.
    ''' </summary>
    Public Class C1Chart
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _groups As ChartGroups
        Private ReadOnly _area As Area
        Private Shared ReadOnly Palette As Color() = {Color.RoyalBlue, Color.OrangeRed, Color.SeaGreen, Color.DarkOrchid, Color.Goldenrod, Color.Teal, Color.Crimson, Color.SlateGray}

        Public Sub New()
            _groups = New ChartGroups(Me)
            _area = New Area(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        Public ReadOnly Property ChartGroups As ChartGroups
            Get
                Return _groups
            End Get
        End Property

        Public ReadOnly Property ChartArea As Area
            Get
                Return _area
            End Get
        End Property

        Public Property PropBag As String = ""

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim series As List(Of ChartDataSeries) = _groups(0).ChartData.SeriesList.Cast(Of ChartDataSeries)().ToList()
            Dim pts As List(Of PointF) = series.SelectMany(Function(s) s.PointData.Points).Where(Function(p) Not Single.IsNaN(p.Y) AndAlso Not Single.IsNaN(p.X)).ToList()
            Dim lineH As Integer = Font.Height
            Dim legendW As Integer = 0
            For Each s As ChartDataSeries In series
                legendW = Math.Max(legendW, TextRenderer.MeasureText(s.Label, Font).Width + 24)
            Next
            Dim plot As Rectangle = Rectangle.FromLTRB(60 + If(_area.AxisY.Text <> "", lineH + 4, 0), 10, Width - 10 - legendW, Height - 2 * lineH - 12)
            If plot.Width < 10 OrElse plot.Height < 10 Then Return
            g.DrawRectangle(Pens.Gray, plot)
            If _area.AxisY.Text <> "" Then
                Dim st As Drawing2D.GraphicsState = g.Save()
                g.TranslateTransform(4, plot.Top + plot.Height / 2.0F)
                g.RotateTransform(-90)
                Dim sz As SizeF = g.MeasureString(_area.AxisY.Text, Font)
                g.DrawString(_area.AxisY.Text, Font, Brushes.Black, -sz.Width / 2, 0)
                g.Restore(st)
            End If
            If pts.Count = 0 Then Return
            Dim minX As Single = pts.Min(Function(p) p.X), maxX As Single = pts.Max(Function(p) p.X)
            Dim minY As Single = Math.Min(0, pts.Min(Function(p) p.Y)), maxY As Single = pts.Max(Function(p) p.Y)
            If maxX = minX Then maxX = minX + 1
            If maxY = minY Then maxY = minY + 1
            Dim mapX As Func(Of Single, Single) = Function(x) plot.Left + (x - minX) / (maxX - minX) * plot.Width
            Dim mapY As Func(Of Single, Single) = Function(y) plot.Bottom - (y - minY) / (maxY - minY) * plot.Height
            For i As Integer = 0 To 4
                Dim v As Single = minY + (maxY - minY) * i / 4
                Dim yy As Single = mapY(v)
                g.DrawLine(Pens.Gainsboro, plot.Left, yy, plot.Right, yy)
                Dim txt As String = v.ToString("G6")
                Dim sz As Size = TextRenderer.MeasureText(txt, Font)
                TextRenderer.DrawText(g, txt, Font, New Point(plot.Left - sz.Width - 2, CInt(yy) - sz.Height \ 2), Color.Black)
            Next
            If _area.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels AndAlso _area.AxisX.ValueLabels.Labels.Count > 0 Then
                For Each kv As KeyValuePair(Of Double, String) In _area.AxisX.ValueLabels.Labels
                    Dim xx As Single = mapX(CSng(kv.Key))
                    Dim sz As Size = TextRenderer.MeasureText(kv.Value, Font)
                    TextRenderer.DrawText(g, kv.Value, Font, New Point(CInt(xx) - sz.Width \ 2, plot.Bottom + 4), Color.Black)
                Next
            Else
                For i As Integer = 0 To 4
                    Dim v As Single = minX + (maxX - minX) * i / 4
                    Dim txt As String = v.ToString("G6")
                    Dim sz As Size = TextRenderer.MeasureText(txt, Font)
                    TextRenderer.DrawText(g, txt, Font, New Point(CInt(mapX(v)) - sz.Width \ 2, plot.Bottom + 4), Color.Black)
                Next
            End If
            For si As Integer = 0 To series.Count - 1
                Dim s As ChartDataSeries = series(si)
                Using pen As New Pen(Palette(si Mod Palette.Length), 2)
                    Dim prev As PointF? = Nothing
                    For Each p As PointF In s.PointData.Points
                        If Single.IsNaN(p.Y) OrElse Single.IsNaN(p.X) Then prev = Nothing : Continue For
                        Dim q As New PointF(mapX(p.X), mapY(p.Y))
                        If prev.HasValue Then g.DrawLine(pen, prev.Value, q)
                        g.FillEllipse(New SolidBrush(pen.Color), q.X - 2.5F, q.Y - 2.5F, 5, 5)
                        prev = q
                    Next
                End Using
                Dim ly As Integer = plot.Top + si * (lineH + 4)
                Using b As New SolidBrush(Palette(si Mod Palette.Length))
                    g.FillRectangle(b, plot.Right + 8, ly + lineH \ 3, 12, lineH \ 3)
                End Using
                TextRenderer.DrawText(g, s.Label, Font, New Point(plot.Right + 24, ly), Color.Black)
            Next
        End Sub
    End Class

End Namespace
