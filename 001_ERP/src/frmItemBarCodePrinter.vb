Imports System.Drawing.Printing

''' <summary>
''' Prints labels: the stock-count tags of item versions and product versions (a QR code of the
''' IV_ID or PS_ID that the count screen reads back, and the item's code, name, specification and
''' version), and any label drawn by another form (Print_Label). A label goes to the default
''' printer; on a machine without a printer it is written as a PNG file into the folder Labels of
''' the user's documents, and the window shows the last one.
''' </summary>
Public Class frmItemBarCodePrinter
    Inherits Form

    ''' <summary>Label size in pixels at 150 dpi (100 x 60 mm).</summary>
    Public Const Label_Width As Integer = 590
    Public Const Label_Height As Integer = 354

    Private ReadOnly picLabel As New PictureBox
    ''' <summary>The file of the last label written when there is no printer ("" after printing).</summary>
    Public Property Last_File As String = ""

    Public Sub New()
        Text = "标签打印"
        ClientSize = New Size(Label_Width + 20, Label_Height + 20)
        StartPosition = FormStartPosition.CenterParent
        picLabel.Dock = DockStyle.Fill
        picLabel.SizeMode = PictureBoxSizeMode.CenterImage
        Controls.Add(picLabel)
    End Sub

    ''' <summary>Prints the stock-count tag of item version IV_ID (nothing when there is no such version).</summary>
    Public Sub Print_Check_Tag_Part(ByVal IV_ID As Integer)
        Dim IV As New t_Item_Version(CLng(IV_ID))
        If IV.IDValue <= 0 Then Exit Sub
        Dim I As New t_Item(CLng(IV.f_Item_ID))
        Print_Label(Draw_Tag("盘点标签 物料", IV_ID.ToString, New String() {
            "编码: " & DC.NotNull(I.f_Item),
            "名称: " & DC.NotNull(I.f_Item_Name),
            "规格: " & DC.NotNull(I.f_Item_Spec2),
            "图号: " & DC.NotNull(I.f_Item_DrawNo) & "   版本: " & DC.NotNull(IV.f_Item_Version),
            "IV_ID: " & IV_ID & "   单位: " & DC.NotNull(I.f_Item_Unit)}), "IV_" & IV_ID)
    End Sub

    ''' <summary>Prints the stock-count tag of product version PS_ID (nothing when there is no such version).</summary>
    Public Sub Print_Check_Tag_Pro(ByVal PS_ID As Integer)
        Dim PS As New t_Ps_Version(CLng(PS_ID))
        If PS.IDValue <= 0 Then Exit Sub
        Dim P As New t_Product(CLng(PS.f_Product_ID))
        Print_Label(Draw_Tag("盘点标签 成品", PS_ID.ToString, New String() {
            "名称: " & DC.NotNull(P.f_Product_Chinese_Name),
            "零件号: " & DC.NotNull(P.f_Product_PartNo),
            "客户图号: " & DC.NotNull(P.f_Product_Customer_DrawNo),
            "版本: " & DC.NotNull(PS.f_PS_Version),
            "PS_ID: " & PS_ID}), "PS_" & PS_ID)
    End Sub

    ''' <summary>
    ''' A label: Title on top, the QR code of Code on the left and the lines on the right.
    ''' </summary>
    Public Shared Function Draw_Tag(ByVal Title As String, ByVal Code As String, ByVal Lines() As String) As Bitmap
        Dim bmp As New Bitmap(Label_Width, Label_Height)
        bmp.SetResolution(150, 150)
        Using g As Graphics = Graphics.FromImage(bmp),
              fTitle As New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold),
              fText As New Font(FontFamily.GenericSansSerif, 8),
              QR As New C1.Win.C1BarCode.C1QRCode
            g.Clear(Color.White)
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            g.DrawRectangle(Pens.Black, 2, 2, Label_Width - 5, Label_Height - 5)
            g.DrawString(Title, fTitle, Brushes.Black, 12, 10)
            QR.SymbolSize = 5
            QR.Text = Code
            Dim Side As Integer = Label_Height - 80
            If QR.Image IsNot Nothing Then g.DrawImage(QR.Image, 12, 60, Side, Side)
            Dim y As Single = 62
            For Each L In Lines
                g.DrawString(L, fText, Brushes.Black, New RectangleF(Side + 24, y, Label_Width - Side - 36, 50))
                y += 50
            Next
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Prints Label on the default printer; without a printer writes it as Labels\Name_time.png in
    ''' the user's documents (Last_File). The window shows it either way.
    ''' </summary>
    Public Sub Print_Label(ByVal Label As Bitmap, ByVal Name As String)
        picLabel.Image = Label
        If PrinterSettings.InstalledPrinters.Count > 0 Then
            Using Doc As New PrintDocument
                AddHandler Doc.PrintPage, Sub(s, e)
                                              e.Graphics.DrawImage(Label, e.MarginBounds.Location)
                                              e.HasMorePages = False
                                          End Sub
                Doc.Print()
            End Using
            Last_File = ""
        Else
            Dim Folder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Labels")
            IO.Directory.CreateDirectory(Folder)
            Last_File = IO.Path.Combine(Folder, Name & "_" & Now.ToString("yyyyMMddHHmmssfff") & ".png")
            Label.Save(Last_File, Imaging.ImageFormat.Png)
        End If
    End Sub
End Class
