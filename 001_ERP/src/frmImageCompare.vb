' Shows in dest the pixel difference between the form's own on-screen area at its top-left corner
' and what the src picture box shows on screen. btnCompare copies the form area into an offscreen
' bitmap, XORs the src box's screen pixels onto it with GDI BitBlt, and gives dest a copy. Both
' sources are read from screen device contexts, so only currently visible pixels are compared.
Imports System.Drawing
Imports System.Drawing.Imaging

Public Class frmImageCompare
    Public Declare Function BitBlt Lib "GDI32.dll" (ByVal hDestDC As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
    Public Declare Function CreateCompatibleDC Lib "gdi32" _
   (ByVal hdc As Long) As Long
    Public Declare Function selectobject Lib "gdi32" Alias _
    "selectobject" (ByVal hdc As Long, ByVal hobject As Long) As Long
    Public Declare Function deleteobject Lib "gdi32" Alias _
      "deleteobject" (ByVal hobject As Long) As Long
    Private Const Src_Copy = &HCC0020 '最终图像由图像1影响
    Private Const Src_Invert = &H660046 '最终图像由图像2影响
    Private Const Src_Paint = &HEE0086  ' Source Paint
    Private Const NOTSRCCOPY = &H330008
    Private Sub btnCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompare.Click
        Dim destRect As RectangleF, srcBmp As Image
        destRect = New RectangleF(0, 0, src.Width, src.Height)
        srcBmp = src.Image
        Dim destG As Graphics = Me.CreateGraphics()
        Dim bmpX As New Bitmap(src.Width, src.Height, destG)
        Dim bmpg As Graphics = Graphics.FromImage(bmpX)
        Dim destIntpr As IntPtr = IntPtr.Zero
        Dim tmpIntpr As IntPtr = IntPtr.Zero
        Dim srcG As Graphics = src.CreateGraphics()
        Dim srcIntpr As IntPtr = IntPtr.Zero
        Try
            destIntpr = destG.GetHdc()
            tmpIntpr = bmpg.GetHdc()
            srcIntpr = srcG.GetHdc()
            '将原图的一部分画到新的位图上。
            BitBlt(tmpIntpr, 0, 0, destRect.Width, destRect.Height, destIntpr, destRect.X, destRect.Y, Src_Copy)
            ' Src_Invert XORs each pixel, so identical pixels become black (0x808080 xor 0x808080
            ' = 0) and any difference leaves non-zero bits.
            BitBlt(tmpIntpr, 0, 0, destRect.Width, destRect.Height, srcIntpr, destRect.X, destRect.Y, Src_Invert)
            ' The bitmap's HDC is released before Clone so that GDI+ sees the drawn pixels, and
            ' zeroing the handle stops Finally from releasing it a second time.
            bmpg.ReleaseHdc(tmpIntpr)
            tmpIntpr = IntPtr.Zero
            Dim oldImage As Image = dest.Image
            ' dest gets a clone because bmpX is disposed in Finally, and the old image is disposed
            ' only after dest holds the new one.
            dest.Image = bmpX.Clone()
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Finally
            If destIntpr <> IntPtr.Zero Then destG.ReleaseHdc(destIntpr)
            If srcIntpr <> IntPtr.Zero Then srcG.ReleaseHdc(srcIntpr)
            If tmpIntpr <> IntPtr.Zero Then bmpg.ReleaseHdc(tmpIntpr)
            destG.Dispose()
            srcG.Dispose()
            bmpg.Dispose()
            bmpX.Dispose()
        End Try
    End Sub
End Class
