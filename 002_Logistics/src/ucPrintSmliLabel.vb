' Builds one product label in a C1FlexGrid from an item version, a lot and a quantity, then
' previews or prints it on a chosen label printer. Genrate_Label records the lot's print in
' t_LotPrint and fills the grid. The preview and print paths hide the grid's fixed row and column,
' set margins that center the grid on the page, print, then show them again. Set IV, Lot and
' LabelQty before calling Genrate_Label, because Lot is read whenever IV is set.
Imports C1.Win.C1FlexGrid
Imports DataControl.DC
Imports ERP.ERP_SHB
Imports ERP

Imports C1_Common.CCommon

Public Class ucPrintSmliLabel
    Private Const Inch_cm As Decimal = 2.54D

    ''' <summary>
    ''' Subtracted from each computed centering offset; an offset at or below this value gives a
    ''' zero margin.
    ''' </summary>
    Private MaginsDefault As Integer = 1  '实际边距

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        LoadPrinters()
    End Sub

    Public Property IV As t_Item_Version

    Public Property Lot As t_Lot
    Public Property LabelQty As Decimal


    ''' <summary>
    ''' Fills the printer list from the installed printers and reselects the saved one. Any error is
    ''' swallowed, so a failure leaves the list partly filled or nothing selected.
    ''' </summary>
    Private Sub LoadPrinters()
        Try
            'List all printers
            Dim pr As New System.Drawing.Printing.PrintDocument
            For Each s As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                Me.tsbLabelPrinter.Items.Add(s)
            Next
            If My.Settings.Label_Printer <> "" Then
                Try
                    tsbLabelPrinter.SelectedItem = My.Settings.Label_Printer
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub Genrate_Label()
        If IV IsNot Nothing Then
            Dim lp As New t_LotPrint
            ' Only the first generation for a lot inserts a row; later calls find the existing row
            ' and leave it untouched, so the recorded time stays the first one.
            If Not lp.ExistAndFill(String.Format("LotID={0}", Lot.IDValue)) Then
                lp.f_LotID = Lot.IDValue
                lp.f_Printer_Name = theRole.HR_Name
                lp.f_PrintTime = Get_Db_Now_ByLocal()
                lp.Insert()
            End If

            Dim iItem As t_Item = IV.objItem_ID
            '============== 生成标签
            fgPrint.Cols.Count = 1
            fgPrint.Rows.Count = 1
            '标签格式
            'Barcode | Col
            'Barcode | Item
            '20151104   |  .....



            cfg_Add_Column(fgPrint, "Barcode", "System.String", 100)
            cfg_Add_Column(fgPrint, "Col", "System.String", 50)
            cfg_Add_Column(fgPrint, "Item", "System.String", 100)

            fgPrint.AllowMerging = AllowMergingEnum.Custom
            fgPrint.MergedRanges.Clear()

            '1寸 = 2.54 cm
            '1寸 = 72 pels
            '每行为22像素 = 0.7cm
            Dim cellHeight As Integer = 2.54 / 72 * 24 * 96
            fgPrint.Rows.Add.Height = cellHeight * 2
            fgPrint.Rows.Add.Height = cellHeight
            fgPrint.Rows.Add.Height = cellHeight
            fgPrint.Rows.Add.Height = cellHeight
            fgPrint.Rows.Add.Height = cellHeight
            fgPrint.Rows.Add.Height = cellHeight
            fgPrint.Rows.Add.Height = cellHeight
            fgPrint.Rows.Add.Height = cellHeight

            Dim cr As CellRange

            fgPrint(1, 1) = "合 格"
            fgPrint.SetCellStyle(1, 1, "Pass")
            ' Column 1 is merged over rows 2 to 7 so the QR image spans the date to batch rows;
            ' the quantity row is not merged.
            cr = fgPrint.GetCellRange(2, 1, 7, 1)
            fgPrint.MergedRanges.Add(cr)
            cr.Style = fgPrint.Styles("Noborder")
            fgPrint.SetCellImage(2, 1, cQR.Image)
            ' Captions go in column 2 and values in column 3; row 1 has a caption but no value.
            fgPrint(1, 2) = "库存"
            fgPrint(2, 2) = "日期"
            fgPrint(3, 2) = "Item_ID"
            fgPrint(4, 2) = "名称"
            fgPrint(5, 2) = "规格"
            fgPrint(6, 2) = "图号"
            fgPrint(7, 2) = "批次"
            fgPrint(8, 2) = "数量"
            fgPrint(2, 3) = Lot.f_LotDate.ToShortDateString
            fgPrint(3, 3) = iItem.f_Item_ID
            fgPrint(4, 3) = iItem.f_Item_Name
            fgPrint(5, 3) = iItem.f_Item_Spec2
            fgPrint(6, 3) = iItem.f_Item_DrawNo & " " & IV.f_Item_Version
            fgPrint(7, 3) = Lot.f_LotNo
            fgPrint(8, 3) = FormatDot10(LabelQty) & iItem.f_Item_Unit


            ' Fits columns to their text, widens column 1 slightly, then fixes the caption column
            ' at 50.
            fgPrint.AutoSizeCols()
            fgPrint.Cols(1).Width += 10
            fgPrint.Cols(2).Width = 50

        End If
    End Sub

    ''' <summary>
    ''' The fixed row and column are hidden only for the print and shown again afterward for
    ''' on-screen use.
    ''' </summary>
    Private Sub tsbPreview_Click(sender As Object, e As System.EventArgs) Handles tsbPreview.Click
        '标题
        fgPrint.Rows(0).Visible = False
        fgPrint.Cols(0).Visible = False
        SetUp_Print(fgPrint)
        fgPrint.PrintGrid("打印标签", PrintGridFlags.FitToPage Or PrintGridFlags.ShowPreviewDialog)
        '标题
        fgPrint.Rows(0).Visible = True
        fgPrint.Cols(0).Visible = True
    End Sub

    ''' <summary>
    ''' Assigns the selected printer, then uses a snapshot image of the grid to compute left and top
    ''' margins that center it on the paper.
    ''' </summary>
    Private Sub SetUp_Print(ByVal fg As C1FlexGrid)
        Dim pd As Printing.PrintDocument = fg.PrintParameters.PrintDocument
        If tsbLabelPrinter.SelectedItem IsNot Nothing Then
            Dim ps As New Printing.PrinterSettings
            ps.PrinterName = tsbLabelPrinter.SelectedItem
            pd.PrinterSettings = ps
        End If

        pd.DefaultPageSettings.Landscape = False
        ''设置为高分辨率
        pd.DefaultPageSettings.PrinterResolution.Kind = System.Drawing.Printing.PrinterResolutionKind.High


        '不要粘贴页眉和页脚
        fg.PrintParameters.Footer = ""
        fg.PrintParameters.Header = ""
        '取出表格 转化为 Image
        Dim theGridImage As Image = fg.CreateImage

        ' Both axes use one factor. Example: paper 400 x 300 with an image of 800 x 300 gives
        ' min(0.5, 1) = 0.5.
        Dim Scale As Single = 1
        '如果迭代的table大于纸张大小，则缩小
        If theGridImage.Width > pd.DefaultPageSettings.PaperSize.Width _
        Or theGridImage.Height > pd.DefaultPageSettings.PaperSize.Height Then
            '使得缩小比例一样，不然 单例版和 多列版的比例不一样  

            Scale = Math.Min(pd.DefaultPageSettings.PaperSize.Width / theGridImage.Width,   '待迭代的Grid的宽度压缩的比例   
                        pd.DefaultPageSettings.PaperSize.Height / theGridImage.Height)      '待迭代的Grid的高度压缩的比例   
        End If

        ' Example: paper width 400, image width 200 and scale 1 give Ox = 100 and a left margin of
        ' 99.
        Dim Ox As Long = (pd.PrinterSettings.DefaultPageSettings.PaperSize.Width - theGridImage.Width * Scale) / 2

        If Ox > MaginsDefault Then  '居中打印
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = Ox - MaginsDefault
        Else
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = 0
        End If

        fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Right = 0

        Dim Oy As Long = (pd.PrinterSettings.DefaultPageSettings.PaperSize.Height - theGridImage.Height * Scale) / 2
        If Oy > MaginsDefault Then
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = Oy - MaginsDefault
        Else
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = 0
        End If
        fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Bottom = 0
        ' The image is used only for measuring.
        theGridImage.Dispose()
    End Sub

    Private Sub tsbPrintAll_Click(sender As Object, e As System.EventArgs) Handles tsbPrintAll.Click
        Dim num As Integer = 1
        ' Non-numeric or non-positive input prints one copy; each copy is a separate print job.
        If IsNumeric(txtCopies.Text) AndAlso CInt(txtCopies.Text) > 0 Then num = CInt(txtCopies.Text)
        For i As Integer = 0 To num - 1
            Print_Label()

        Next
    End Sub
    ''' <summary>
    ''' Does the same as preview but without a dialog, so callers can print right after
    ''' Genrate_Label.
    ''' </summary>
    Public Sub Print_Label()
        '标题
        fgPrint.Rows(0).Visible = False
        fgPrint.Cols(0).Visible = False
        SetUp_Print(fgPrint)
        fgPrint.PrintGrid("打印标签", PrintGridFlags.FitToPage)
        '标题
        fgPrint.Rows(0).Visible = True
        fgPrint.Cols(0).Visible = True
    End Sub

    Private Sub tsbLabelPrinter_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles tsbLabelPrinter.SelectedIndexChanged
        Try
            ' Saved so that LoadPrinters reselects this printer next time; a failed save is
            ' ignored.
            My.Settings.Item("Label_Printer") = tsbLabelPrinter.SelectedItem
            My.Settings.Save()
        Catch ex As Exception

        End Try

    End Sub

End Class
