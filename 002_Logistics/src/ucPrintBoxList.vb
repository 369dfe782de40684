' Builds and prints box labels for incoming item records. Ini loads the records for a list of
' DIII_ID values and fills the printer drop-down if it is empty. Generate_I draws the label for
' one record into fgPrint, and the navigation buttons move a shared 1-based Index over DList and
' redraw. The print buttons regenerate each label in turn and send it through SetUp_Print, which
' centres the grid image on the chosen printer's paper.
Imports DataControl
Imports C1_Common
Public Class ucPrintBoxList

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Any exception while listing printers is caught and ignored, so the drop-down keeps whatever
    ''' names were added before the failure.
    ''' </summary>
    Private Sub LoadPrinters()
        Try
            Dim prt As New Printing.PrintDocument
            For Each pkInstalledPrinters As String In Printing.PrinterSettings.InstalledPrinters
                tsbLabelPrinter.Items.Add(pkInstalledPrinters)
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' After Ini, theList holds the DIII_ID of each loaded row, in the same order as DList, so
    ''' theList.Count and DList.Count are equal.
    ''' </summary>
    Private theList As List(Of Long)
    Private DList As List(Of ERP.t_DS_Item_Income_Item)

    ''' <summary>
    ''' Must run before any button does anything, because every handler returns early while DList is
    ''' Nothing.
    ''' </summary>
    Public Sub Ini(ByVal _DIII_List As List(Of Long))
        theList = _DIII_List
        DList = New List(Of ERP.t_DS_Item_Income_Item)

        ' Printers are listed only when the drop-down is empty, so calling Ini again does not add
        ' the same names twice.
        If tsbLabelPrinter.Items.Count() = 0 Then LoadPrinters()

        Dim dt As DataTable = DC.GetTable("Select * From DS_Item_Income_Item Where DIII_ID In " & DC.SQL_Get_List_For_In(theList), True)
        ' theList is rebuilt from the rows the query returned. An ID that matched no row is
        ' dropped, an ID given twice appears once, and the order follows the query result.
        theList = New List(Of Long)
        For i As Integer = 0 To dt.Rows.Count - 1
            DList.Add(New ERP.t_DS_Item_Income_Item(dt.Rows(i)))
            theList.Add(CLng(dt.Rows(i)("DIII_ID")))
        Next

        GenerateFirstTag()
    End Sub


    Private IBS As ERP.t_Item_Box_Style
    Private Index As Integer

    ''' <summary>
    ''' With no rows the label reads "1/0", and Generate_N draws nothing because 1 exceeds
    ''' DList.Count.
    ''' </summary>
    Private Sub GenerateFirstTag()
        Index = 1
        lblIndex.Text = "1/" & theList.Count
        Generate_N(Index)
    End Sub
    ''' <summary>
    ''' The Index is 1-based. Values outside 1..DList.Count are ignored, which keeps the last drawn
    ''' label on screen.
    ''' </summary>
    Private Sub Generate_N(ByVal Index As Integer)
        If Index < 1 OrElse Index > DList.Count Then Return
        Dim D1 As ERP.t_DS_Item_Income_Item = DList(Index - 1)
        Generate_I(D1)
    End Sub
    Private Sub Generate_I(ByVal D As ERP.t_DS_Item_Income_Item)
        ' The grid is cut back to its fixed row 0 and column 0 before the three label columns (1
        ' to 3) and eight rows (1 to 8) are added again. This lets each call redraw from scratch.
        fgPrint.Cols.Count = 1
        fgPrint.Rows.Count = 1
        CCommon.cfg_Add_Column(fgPrint, "Barcode", "System.String", 100)
        CCommon.cfg_Add_Column(fgPrint, "Col", "System.String", 50)
        CCommon.cfg_Add_Column(fgPrint, "Item", "System.String", 100)
        fgPrint.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

        fgPrint.MergedRanges.Clear()
        Dim CR As C1.Win.C1FlexGrid.CellRange

        Dim rHeight As Integer = 18
        fgPrint.Rows.Add.Height = rHeight * 2
        fgPrint.Rows.Add.Height = rHeight
        fgPrint.Rows.Add.Height = rHeight
        fgPrint.Rows.Add.Height = rHeight
        fgPrint.Rows.Add.Height = rHeight
        fgPrint.Rows.Add.Height = rHeight
        fgPrint.Rows.Add.Height = rHeight
        fgPrint.Rows.Add.Height = rHeight


        '===================================================================================================================


        Dim objIV As ERP.t_Item_Version = D.objIV_ID
        Dim objItem As ERP.t_Item = D.objItem_ID

        '第1个列，我们就先画出合格证了
        fgPrint.Item(1, 1) = "合 格"
        fgPrint.SetCellStyle(1, 1, "Pass")

        ' Rows 2 to 7 of column 1 are merged into one borderless cell that holds the QR image
        ' built from the record's code.
        CR = fgPrint.GetCellRange(2, 1, 7, 1)

        fgPrint.MergedRanges.Add(CR)
        CR.Style = fgPrint.Styles("Noborder")

        '放入二维码
        cQR.Text = D.f_Code
        fgPrint.SetCellImage(2, 1, cQR.Image)

        fgPrint.Item(1, 2) = "供应商"
        fgPrint.Item(2, 2) = "日期"
        fgPrint.Item(3, 2) = "Item_ID"
        fgPrint.Item(4, 2) = "名称"
        fgPrint.Item(5, 2) = "图号"
        fgPrint.Item(6, 2) = "批次"
        fgPrint.Item(7, 2) = "数量"

        fgPrint.Item(1, 3) = D.f_Supplier_ID & " " & D.objSupplier_ID.f_Name
        fgPrint.Item(2, 3) = D.f_ManuDate.ToShortDateString
        fgPrint.Item(3, 3) = objItem.f_Item_ID
        fgPrint.Item(4, 3) = objItem.f_Item_Name & " " & objItem.f_Item_Spec2
        fgPrint.Item(5, 3) = objItem.f_Item_DrawNo & " " & objIV.f_Item_Version
        fgPrint.Item(6, 3) = D.f_ManuLot
        ' Joins the formatted box quantity, the item unit, " @", the box name, "No." and the box
        ' number into one cell.
        fgPrint.Item(7, 3) = DC.FormatDot10(D.f_Box_Qty) & objItem.f_Item_Unit & " @" & D.f_Box_Name & "No." & D.f_No

        fgPrint.Item(8, 1) = D.f_Box_Name
        fgPrint.SetCellStyle(8, 1, "TextCenter")
        ' The bottom row shows the box name in column 1, with columns 2 and 3 merged into one
        ' right-aligned cell.
        CR = fgPrint.GetCellRange(8, 2, 8, 3)
        CR.Style = fgPrint.Styles("RightAlignment")

        fgPrint.MergedRanges.Add(CR)

        fgPrint.AutoSizeCols()

        fgPrint.Cols(1).Width += 10
        fgPrint.Cols(2).Width = 50
    End Sub

    Private Sub tsbFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbFirst.Click
        If DList Is Nothing Then Return
        Index = 1
        lblIndex.Text = Index & "/" & theList.Count
        Generate_N(Index)
    End Sub

    Private Sub tsbPre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbPre.Click
        If DList Is Nothing Then Return
        If Index <= 1 Then Return
        Index -= 1
        lblIndex.Text = Index & "/" & theList.Count
        Generate_N(Index)
    End Sub

    Private Sub tsbNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbNext.Click
        If DList Is Nothing Then Return
        ' Stops at the last record. tsbPre likewise stops at 1.
        If Index >= theList.Count Then Return
        Index += 1
        lblIndex.Text = Index & "/" & theList.Count
        Generate_N(Index)
    End Sub

    Private Sub tsbLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbLast.Click
        If DList Is Nothing Then Return
        ' With an empty list Index becomes 0, and Generate_N then draws nothing.
        Index = theList.Count
        lblIndex.Text = Index & "/" & theList.Count
        Generate_N(Index)
    End Sub

    Private Sub tsbPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbPreview.Click
        If DList Is Nothing Then Return
        '===========================================================================================================
        fgPrint.Rows(0).Visible = False
        fgPrint.Cols(0).Visible = False
        SetUp_Print(fgPrint)
        fgPrint.PrintGrid("打印标签", C1.Win.C1FlexGrid.PrintGridFlags.FitToPage Or C1.Win.C1FlexGrid.PrintGridFlags.ShowPrintDialog)
        fgPrint.Rows(0).Visible = True
        fgPrint.Cols(0).Visible = True
    End Sub


    Private MaginsDefault As Integer = 1
    Const Inch_cm As Decimal = 2.54D

    ''' <summary>
    ''' Called before every print so that the margins match the grid as it is currently drawn.
    ''' </summary>
    Private Sub SetUp_Print(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim prt As Printing.PrintDocument = fg.PrintParameters.PrintDocument

        '指定打印机
        If tsbLabelPrinter.SelectedItem IsNot Nothing Then
            Dim pm As New Printing.PrinterSettings
            pm.PrinterName = tsbLabelPrinter.SelectedItem
            prt.PrinterSettings = pm
        End If

        prt.DefaultPageSettings.Landscape = False '纵向打印
        prt.DefaultPageSettings.PrinterResolution.Kind = Drawing.Printing.PrinterResolutionKind.High '打印质量，高
        fg.PrintParameters.Footer = ""
        fg.PrintParameters.Header = ""

        '获取表格图片信息
        Dim image1 As Image = fg.CreateImage()
        Dim ratio As Single = 1
        ' The paper size is in hundredths of an inch. If the grid image is wider or taller than
        ' the paper, ratio becomes the smaller of the two fits, so the scaled image fits both
        ' ways.
        If (image1.Width > prt.DefaultPageSettings.PaperSize.Width Or _
            image1.Height > prt.DefaultPageSettings.PaperSize.Height) Then
            ratio = CType(Math.Min(prt.DefaultPageSettings.PaperSize.Width / _
                image1.Width, prt.DefaultPageSettings.PaperSize.Height / image1.Height), Single)
        End If
        ' Half the spare width becomes the left margin, which centres the label. For example,
        ' paper 400 wide with an image 300 wide gives 50, and the margin is set to 49.
        Dim dWidth As Long = ((prt.PrinterSettings.DefaultPageSettings.PaperSize.Width - _
            (CType(image1.Width, Single) * ratio)) / 2)
        If dWidth > MaginsDefault Then
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = dWidth - MaginsDefault
        Else
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = 0
        End If
        fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Right = 0
        Dim dheight As Long = ((prt.PrinterSettings.DefaultPageSettings.PaperSize.Height - _
            (CType(image1.Height, Single) * ratio)) / 2)
        If dheight > MaginsDefault Then
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = dheight - MaginsDefault
        Else
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = 0
        End If
        fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Bottom = 0
        image1.Dispose()
    End Sub

    ''' <summary>
    ''' Empty or non-numeric boxes count as 1. From is raised to at least 1 and the upper bound is
    ''' capped at the record count. If From ends up greater than the upper bound, nothing prints.
    ''' </summary>
    Private Sub tsbPrintPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbPrintPage.Click
        If DList Is Nothing Then Return

        Dim From As Integer = 1
        Dim ToPrint As Integer = 1

        If Not IsNumeric(txtPrintFrom.Text) Then
            From = 1
        Else
            From = CInt(txtPrintFrom.Text)
        End If
        If Not IsNumeric(txtPrintTo.Text) Then
            ToPrint = 1
        Else
            ToPrint = CInt(txtPrintTo.Text)
        End If

        If From < 1 Then From = 1
        If ToPrint > theList.Count Then ToPrint = theList.Count

        ' Each label is redrawn before printing, so Index and the displayed label end on the last
        ' one printed.
        For i As Integer = From To ToPrint
            Index = i
            lblIndex.Text = Index & "/" & theList.Count
            Generate_N(Index)
            Print_Label()
        Next
    End Sub


    ''' <summary>
    ''' Prints whatever fgPrint currently shows, without the print dialog, scaled to the page.
    ''' </summary>
    Public Sub Print_Label()
        '===========================================================================================================
        fgPrint.Rows(0).Visible = False
        fgPrint.Cols(0).Visible = False
        SetUp_Print(fgPrint)
        fgPrint.PrintGrid("打印标签", C1.Win.C1FlexGrid.PrintGridFlags.FitToPage)
        fgPrint.Rows(0).Visible = True
        fgPrint.Cols(0).Visible = True
    End Sub

    Private Sub tsbPrintAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbPrintAll.Click
        If DList Is Nothing Then Return
        ' Walks every record from 1 to theList.Count, redrawing and printing each label without a
        ' dialog.
        For i As Integer = 1 To theList.Count
            Index = i
            lblIndex.Text = Index & "/" & theList.Count
            Generate_N(Index)
            Print_Label()
        Next
    End Sub


End Class
