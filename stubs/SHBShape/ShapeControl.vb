' Stand-in for SHBShape.ShapeControl (the company's shape control, not available here): a control
' that paints a rectangle, a cylinder or a right arrow with its border, fill and centred text.
' The animation and button settings are kept but have no effect.
Namespace SHBShape.ShapeControl

    ''' <summary>
    ''' The shapes the process diagram draws. Retangle keeps the caller's spelling.
    ''' </summary>
    Public Enum ShapeType
        Retangle
        Cylinder
        Arrow_Right
    End Enum

    ''' <summary>
    ''' A control that paints its Shape with BorderColor/BorderWidth/BorderStyle, fills it with
    ''' CenterColor (or a gradient from SurroundColor to CenterColor when UseGradient_Inside is
    ''' set) and writes its Text in the centre.
    ''' </summary>
    Public Class ShapeControl
        Inherits Control

        Private mShape As ShapeType = ShapeType.Retangle
        Private mBorderColor As Color = Color.Black
        Private mBorderWidth As Integer = 1
        Private mBorderStyle As DashStyle = DashStyle.Solid
        Private mCenterColor As Color = Color.White
        Private mSurroundColor As Color = Color.White
        Private mGradientMode As LinearGradientMode = LinearGradientMode.Vertical
        Private mUseGradient_Inside As Boolean = False
        Private mUseGradient_Outside As Boolean = False
        Private mRatio As Integer = 3

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or
                     ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Shape As ShapeType
            Get
                Return mShape
            End Get
            Set(value As ShapeType)
                mShape = value
                Invalidate()
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return mBorderColor
            End Get
            Set(value As Color)
                mBorderColor = value
                Invalidate()
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return mBorderWidth
            End Get
            Set(value As Integer)
                mBorderWidth = Math.Max(0, value)
                Invalidate()
            End Set
        End Property

        Public Property BorderStyle As DashStyle
            Get
                Return mBorderStyle
            End Get
            Set(value As DashStyle)
                mBorderStyle = value
                Invalidate()
            End Set
        End Property

        Public Property CenterColor As Color
            Get
                Return mCenterColor
            End Get
            Set(value As Color)
                mCenterColor = value
                Invalidate()
            End Set
        End Property

        Public Property SurroundColor As Color
            Get
                Return mSurroundColor
            End Get
            Set(value As Color)
                mSurroundColor = value
                Invalidate()
            End Set
        End Property

        Public Property LinearGradientMode As LinearGradientMode
            Get
                Return mGradientMode
            End Get
            Set(value As LinearGradientMode)
                mGradientMode = value
                Invalidate()
            End Set
        End Property

        Public Property UseGradient_Inside As Boolean
            Get
                Return mUseGradient_Inside
            End Get
            Set(value As Boolean)
                mUseGradient_Inside = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' When set, the area outside the shape is filled with SurroundColor.
        ''' </summary>
        Public Property UseGradient_Outside As Boolean
            Get
                Return mUseGradient_Outside
            End Get
            Set(value As Boolean)
                mUseGradient_Outside = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Proportion of the shape given to its curved ends (cylinder) or its head (arrow): the
        ''' height, or width, is divided by Ratio.
        ''' </summary>
        Public Property Ratio As Integer
            Get
                Return mRatio
            End Get
            Set(value As Integer)
                mRatio = If(value < 1, 1, value)
                Invalidate()
            End Set
        End Property

        Public Property Region_BorderWidth As Integer
        Public Property Animate_Enabled As Boolean
        Public Property TimerInterval As Integer
        Public Property TimeIndexMax As Integer
        Public Property Show_new_plan_button As Boolean
        Public Property Show_view_button As Boolean
        Public Property Show_warning_button As Boolean
        Public Property Text_Edit_Enabled As Boolean

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        ''' <summary>
        ''' The outline of the shape inside the given rectangle.
        ''' </summary>
        Private Function ShapePath(r As RectangleF) As GraphicsPath
            Dim p As New GraphicsPath
            Select Case mShape
                Case ShapeType.Cylinder
                    Dim eh As Single = Math.Max(2.0F, r.Height / mRatio / 2)
                    p.AddArc(r.Left, r.Top, r.Width, eh, 180, 180)
                    p.AddLine(r.Right, r.Top + eh / 2, r.Right, r.Bottom - eh / 2)
                    p.AddArc(r.Left, r.Bottom - eh, r.Width, eh, 0, 180)
                    p.AddLine(r.Left, r.Bottom - eh / 2, r.Left, r.Top + eh / 2)
                    p.CloseFigure()
                Case ShapeType.Arrow_Right
                    Dim head As Single = Math.Max(2.0F, r.Width / mRatio)
                    Dim bodyTop As Single = r.Top + r.Height / 4
                    Dim bodyBottom As Single = r.Bottom - r.Height / 4
                    Dim midY As Single = r.Top + r.Height / 2
                    p.AddPolygon(New PointF() {
                        New PointF(r.Left, bodyTop), New PointF(r.Right - head, bodyTop),
                        New PointF(r.Right - head, r.Top), New PointF(r.Right, midY),
                        New PointF(r.Right - head, r.Bottom), New PointF(r.Right - head, bodyBottom),
                        New PointF(r.Left, bodyBottom)})
                Case Else
                    p.AddRectangle(r)
            End Select
            Return p
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            If mUseGradient_Outside Then
                Using b As New SolidBrush(mSurroundColor)
                    g.FillRectangle(b, ClientRectangle)
                End Using
            End If
            Dim half As Single = mBorderWidth / 2.0F
            Dim r As New RectangleF(half, half, Width - mBorderWidth - 1, Height - mBorderWidth - 1)
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            Using path As GraphicsPath = ShapePath(r)
                If mUseGradient_Inside Then
                    Using b As New LinearGradientBrush(r, mSurroundColor, mCenterColor, mGradientMode)
                        g.FillPath(b, path)
                    End Using
                Else
                    Using b As New SolidBrush(mCenterColor)
                        g.FillPath(b, path)
                    End Using
                End If
                If mBorderWidth > 0 Then
                    Using pen As New Pen(mBorderColor, mBorderWidth)
                        pen.DashStyle = mBorderStyle
                        g.DrawPath(pen, path)
                    End Using
                End If
            End Using
            If Not String.IsNullOrEmpty(Text) Then
                Using sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                    Using b As New SolidBrush(ForeColor)
                        g.DrawString(Text, Font, b, New RectangleF(0, 0, Width, Height), sf)
                    End Using
                End Using
            End If
        End Sub
    End Class
End Namespace
