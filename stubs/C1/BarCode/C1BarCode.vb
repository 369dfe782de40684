' Stand-in for the C1 bar code controls (C1.Win.C1BarCode): a QR code and a Code 39 bar code
' made from Text with ZXing.Net, shown and given as Image.

Imports ZXing
Imports ZXing.Common
Imports ZXing.QrCode.Internal

Namespace C1.Win.C1BarCode

    ''' <summary>How the QR code encodes its text (Byte: the text's UTF-8 bytes).</summary>
    Public Enum Encoding
        [Byte] = 0
    End Enum

    ''' <summary>How much of the QR code may be damaged and still read (Quality and Quartile: about 25%).</summary>
    Public Enum ErrorCorrectionLevel
        Medium = 0
        Quality = 1
        Quartile = 2
    End Enum

    ''' <summary>Bar code symbologies (Ansi39x: Code 39 with the full ASCII set).</summary>
    Public Enum CodeTypeEnum
        Ansi39x = 0
    End Enum

    ''' <summary>Draws a module matrix as black squares of moduleSize pixels on white.</summary>
    Friend Module BarCodeImaging
        Friend Function Render(m As BitMatrix, moduleW As Integer, height As Integer) As Bitmap
            Dim bmp As New Bitmap(Math.Max(1, m.Width * moduleW), Math.Max(1, height))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                Dim rowH As Single = CSng(height) / m.Height
                For y As Integer = 0 To m.Height - 1
                    For x As Integer = 0 To m.Width - 1
                        If m(x, y) Then g.FillRectangle(Brushes.Black, x * moduleW, y * rowH, moduleW, rowH)
                    Next
                Next
            End Using
            Return bmp
        End Function
    End Module

    ''' <summary>A QR code of Text; SymbolSize is the pixels per module.</summary>
    Public Class C1QRCode
        Inherits PictureBox

        Private _symbolSize As Integer = 3
        Private _ecl As ErrorCorrectionLevel = ErrorCorrectionLevel.Medium

        Public Sub New()
            BackColor = Color.White
        End Sub

        ''' <summary>
        ''' Encoding is stored, but MakeImage never reads it and always encodes Text as UTF-8 bytes,
        ''' whereas the real C1QRCode uses this property to pick the QR encoding mode.
        ''' </summary>
        Public Property Encoding As Encoding = Encoding.Byte

        Public Property ErrorCorrectionLevel As ErrorCorrectionLevel
            Get
                Return _ecl
            End Get
            Set(value As ErrorCorrectionLevel)
                _ecl = value
                MakeImage()
            End Set
        End Property

        Public Property SymbolSize As Integer
            Get
                Return _symbolSize
            End Get
            Set(value As Integer)
                _symbolSize = Math.Max(1, value)
                MakeImage()
            End Set
        End Property

        <Browsable(True)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                MakeImage()
            End Set
        End Property

        Private Sub MakeImage()
            Dim old As Image = Image
            If String.IsNullOrEmpty(Text) Then
                Image = Nothing
            Else
                Dim hints As New Dictionary(Of EncodeHintType, Object) From {
                    {EncodeHintType.CHARACTER_SET, "UTF-8"},
                    {EncodeHintType.MARGIN, 1},
                    {EncodeHintType.ERROR_CORRECTION, If(_ecl = ErrorCorrectionLevel.Medium, ZXing.QrCode.Internal.ErrorCorrectionLevel.M, ZXing.QrCode.Internal.ErrorCorrectionLevel.Q)}}
                Dim m As BitMatrix = New ZXing.QrCode.QRCodeWriter().encode(Text, BarcodeFormat.QR_CODE, 0, 0, hints)
                Image = BarCodeImaging.Render(m, _symbolSize, m.Height * _symbolSize)
            End If
            If old IsNot Nothing AndAlso old IsNot Image Then old.Dispose()
        End Sub
    End Class

    ''' <summary>A Code 39 bar code of Text, filling the control's height, with the text under it when ShowText.</summary>
    Public Class C1BarCode
        Inherits PictureBox

        Private _showText As Boolean = True

        Public Sub New()
            BackColor = Color.White
        End Sub

        Public Property CodeType As CodeTypeEnum = CodeTypeEnum.Ansi39x

        Public Property ShowText As Boolean
            Get
                Return _showText
            End Get
            Set(value As Boolean)
                _showText = value
                MakeImage()
            End Set
        End Property

        <Browsable(True)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                MakeImage()
            End Set
        End Property

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            MakeImage()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            MakeImage()
        End Sub

        ''' <summary>Spells characters outside Code 39's own set as its full-ASCII pairs.</summary>
        Private Shared Function FullAscii(s As String) As String
            Const basic As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ-. $/+%"
            Dim sb As New System.Text.StringBuilder()
            For Each ch As Char In s
                Dim c As Integer = AscW(ch)
                If basic.IndexOf(ch) >= 0 AndAlso ch <> "$"c AndAlso ch <> "/"c AndAlso ch <> "+"c AndAlso ch <> "%"c Then
                    sb.Append(ch)
                ElseIf c = 0 Then
                    sb.Append("%U")
                ElseIf c >= 1 AndAlso c <= 26 Then
                    sb.Append("$"c).Append(ChrW(AscW("A"c) + c - 1))
                ElseIf c >= 27 AndAlso c <= 31 Then
                    sb.Append("%"c).Append(ChrW(AscW("A"c) + c - 27))
                ElseIf ch = "$"c OrElse ch = "%"c OrElse ch = "+"c OrElse ch = "/"c OrElse (c >= 33 AndAlso c <= 44) OrElse c = 47 OrElse c = 58 Then
                    sb.Append("/"c).Append(ChrW(AscW("A"c) + c - 33))
                ElseIf c >= 59 AndAlso c <= 63 Then
                    sb.Append("%"c).Append(ChrW(AscW("F"c) + c - 59))
                ElseIf c = 64 Then
                    sb.Append("%V")
                ElseIf c >= 91 AndAlso c <= 95 Then
                    sb.Append("%"c).Append(ChrW(AscW("K"c) + c - 91))
                ElseIf c = 96 Then
                    sb.Append("%W")
                ElseIf c >= 97 AndAlso c <= 122 Then
                    sb.Append("+"c).Append(ChrW(AscW("A"c) + c - 97))
                ElseIf c >= 123 AndAlso c <= 127 Then
                    sb.Append("%"c).Append(ChrW(AscW("P"c) + c - 123))
                Else
                    Throw New ArgumentException("Code 39 cannot hold the character '" & ch & "'.")
                End If
            Next
            Return sb.ToString()
        End Function

        Private Sub MakeImage()
            Dim old As Image = Image
            If String.IsNullOrEmpty(Text) OrElse Height < 4 Then
                Image = Nothing
            Else
                Dim code As String = FullAscii(Text)
                Dim hints As New Dictionary(Of EncodeHintType, Object) From {{EncodeHintType.MARGIN, 4}}
                Dim m As BitMatrix = New ZXing.OneD.Code39Writer().encode(code, BarcodeFormat.CODE_39, 0, 1, hints)
                Dim moduleW As Integer = Math.Max(1, Width \ Math.Max(1, m.Width))
                Dim textH As Integer = If(_showText, Font.Height + 2, 0)
                Dim barH As Integer = Math.Max(2, Height - textH)
                Dim bars As Bitmap = BarCodeImaging.Render(m, moduleW, barH)
                Dim bmp As New Bitmap(bars.Width, barH + textH)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    g.DrawImage(bars, 0, 0, bars.Width, barH)
                    If _showText Then
                        TextRenderer.DrawText(g, Text, Font, New Rectangle(0, barH, bmp.Width, textH), Color.Black, TextFormatFlags.HorizontalCenter Or TextFormatFlags.NoPrefix)
                    End If
                End Using
                bars.Dispose()
                Image = bmp
            End If
            If old IsNot Nothing AndAlso old IsNot Image Then old.Dispose()
        End Sub
    End Class

End Namespace
