' Stand-in for System.Windows.Forms.DataVisualization (the chart control of .NET Framework; Mono's copy
' throws NotImplementedException from Chart.BeginInit). Only the members the programs call: a Chart with
' its ChartAreas, Legends and Series; each series' points are drawn as a line per series over the X values.
Imports System.Drawing
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    ''' <summary>How a series is drawn. Every kind is drawn as a line here.</summary>
    Public Enum SeriesChartType
        Point = 0
        Line = 3
        Spline = 4
        Column = 10
    End Enum

    ''' <summary>Marker at each point of a series.</summary>
    Public Enum MarkerStyle
        None = 0
        Square = 1
        Circle = 2
        Diamond = 3
    End Enum

    ''' <summary>A plotting area, known by its name.</summary>
    Public Class ChartArea
        Public Property Name As String = ""
    End Class

    ''' <summary>A legend, known by its name.</summary>
    Public Class Legend
        Public Property Name As String = ""
    End Class

    ''' <summary>One point: its X value (text or number) and its Y value.</summary>
    Public Class DataPoint
        Public Property XValue As Object
        Public Property YValue As Double
    End Class

    ''' <summary>The points of a series.</summary>
    Public Class DataPointCollection
        Inherits Global.System.Collections.Generic.List(Of DataPoint)
        Friend Owner As Chart
        ''' <summary>Adds a point; a null Y counts as 0.</summary>
        Public Function AddXY(ByVal X As Object, ByVal Y As Object) As Integer
            Dim V As Double = 0
            If Y IsNot Nothing AndAlso Not TypeOf Y Is DBNull Then V = Convert.ToDouble(Y)
            Add(New DataPoint With {.XValue = X, .YValue = V})
            If Owner IsNot Nothing Then Owner.Invalidate()
            Return Count - 1
        End Function
    End Class

    ''' <summary>A named series of points.</summary>
    Public Class Series
        Public Property Name As String = ""
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.None
        Public Property MarkerSize As Integer = 5
        Public Property BorderWidth As Integer = 1
        ''' <summary>Text of the series shown beside the chart; the name when empty.</summary>
        Public Property Label As String = ""
        Public ReadOnly Property Points As New DataPointCollection
        Public Sub New()
        End Sub
        Public Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub
    End Class

    ''' <summary>The series of a chart; Add(name) makes one.</summary>
    Public Class SeriesCollection
        Inherits Global.System.Collections.Generic.List(Of Series)
        Friend Owner As Chart
        Public Overloads Function Add(ByVal Name As String) As Series
            Dim S As New Series(Name)
            Add(S)
            Return S
        End Function
        Public Overloads Sub Add(ByVal S As Series)
            S.Points.Owner = Owner
            MyBase.Add(S)
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub
        Public Overloads Sub Clear()
            MyBase.Clear()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub
    End Class

    ''' <summary>
    ''' The chart control: draws every series as a polyline over the X values of the first series, with the
    ''' series names as legend.
    ''' </summary>
    Public Class Chart
        Inherits Control
        Implements Global.System.ComponentModel.ISupportInitialize

        Public ReadOnly Property ChartAreas As New Global.System.Collections.Generic.List(Of ChartArea)
        Public ReadOnly Property Legends As New Global.System.Collections.Generic.List(Of Legend)
        Public ReadOnly Property Series As New SeriesCollection

        Public Sub New()
            Series.Owner = Me
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements Global.System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements Global.System.ComponentModel.ISupportInitialize.EndInit
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim G As Graphics = e.Graphics
            Dim Area As New Rectangle(40, 10, Math.Max(10, Width - 180), Math.Max(10, Height - 40))
            G.DrawRectangle(Pens.Gray, Area)
            Dim MaxY As Double = 0, N As Integer = 0
            For Each S As Series In Series
                N = Math.Max(N, S.Points.Count)
                For Each P As DataPoint In S.Points
                    MaxY = Math.Max(MaxY, P.YValue)
                Next
            Next
            If N = 0 Then Exit Sub
            If MaxY <= 0 Then MaxY = 1
            Dim Colors() As Color = {Color.SteelBlue, Color.OrangeRed, Color.SeaGreen, Color.Purple, Color.Goldenrod, Color.Teal}
            Dim k As Integer = 0
            For Each S As Series In Series
                Dim Pen As New Pen(Colors(k Mod Colors.Length), Math.Max(1, S.BorderWidth))
                Dim Pts As New Global.System.Collections.Generic.List(Of PointF)
                For i As Integer = 0 To S.Points.Count - 1
                    Dim X As Single = Area.Left + CSng(If(N = 1, 0, i * Area.Width / (N - 1)))
                    Dim Y As Single = Area.Bottom - CSng(S.Points(i).YValue / MaxY * Area.Height)
                    Pts.Add(New PointF(X, Y))
                Next
                If Pts.Count > 1 Then G.DrawLines(Pen, Pts.ToArray)
                If S.MarkerStyle <> MarkerStyle.None Then
                    Dim M As Single = S.MarkerSize / 2.0F
                    For Each P As PointF In Pts
                        G.FillEllipse(Pen.Brush, P.X - M, P.Y - M, 2 * M, 2 * M)
                    Next
                End If
                G.DrawString(If(S.Label <> "", S.Label, S.Name), Font, Pen.Brush, Area.Right + 8, Area.Top + k * (Font.Height + 2))
                Pen.Dispose()
                k += 1
            Next
        End Sub
    End Class

End Namespace
