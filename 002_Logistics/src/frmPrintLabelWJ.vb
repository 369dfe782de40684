' Builds a one-column label grid for item records fetched by ID, lets the user step through the
' labels one at a time, and previews or prints them on a chosen printer. Ini loads the rows, then
' GenerateFirstTag shows the first label. The navigation buttons move the shared 1-based Index and
' call Generate_N, which redraws the grid through Generate_I. Before each PrintGrid call,
' SetUp_Print centres the grid's rendered image on the paper, and the fixed row and column are
' hidden only while printing.
Imports DataControl
Imports C1_Common
Imports C1.Win.C1FlexGrid
Imports ERP
Public Class frmPrintLabelWJ

    Const Inch_cm As Decimal = 2.54D


    ''' <summary>
    ''' Subtracted from each computed centring margin in SetUp_Print; a margin at or below this
    ''' value becomes zero.
    ''' </summary>
    Dim MaginsDefault As Integer = 1
    ''' <summary>
    ''' 1-based position of the shown label in ItemList. Navigation and the print loops share it,
    ''' and a print loop leaves it on the last label printed.
    ''' </summary>
    Dim Index As Integer
    ''' <summary>
    ''' After Ini, holds one ID per loaded row in query order, so its count matches ItemList.
    ''' </summary>
    Dim theList As List(Of Long)
    Dim ItemList As List(Of t_Item)

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

    End Sub

    Public Sub New(ByVal _theList As List(Of Long))

        ' 此调用是设计器所必需的。
        InitializeComponent()

        theList = _theList
        ' The parameterless constructor leaves ItemList Nothing, so every handler returns early
        ' until Ini has run.
        Ini(theList)
    End Sub

    Private Sub LoadPrinters()
        Try
            Dim prtDoc As New Printing.PrintDocument()
            ' Any exception while listing printers is caught and ignored, leaving whatever names
            ' were already added.
            For Each prtName As String In Printing.PrinterSettings.InstalledPrinters
                tsbLabelPrinter.Items.Add(prtName)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Ini(ByVal _Item_List As List(Of Long))
        theList = _Item_List
        ItemList = New List(Of t_Item)

        ' Printers are listed only on the first Ini, so later calls do not add duplicate entries.
        If tsbLabelPrinter.Items.Count = 0 Then LoadPrinters()
        Dim tb As DataTable = DC.GetTable("Select * From Item Where Item_ID In " & DC.SQL_Get_List_For_In(theList), True)

        ' Rebuilt from the returned rows, so requested IDs with no matching record drop out of the
        ' count shown in lblIndex.
        theList = New List(Of Long)
        For i As Integer = 0 To tb.Rows.Count - 1
            ItemList.Add(New t_Item(tb.Rows(i)))
            theList.Add(CLng(tb.Rows(i)("Item_ID")))
        Next
        GenerateFirstTag()
    End Sub
    Private Sub GenerateFirstTag()
        Index = 1
        lblIndex.Text = "1/" & theList.Count
        Generate_N(Index)
    End Sub
    Private Sub Generate_N(ByVal Index As Integer)
        ' Out-of-range positions are ignored. With no rows loaded, the label shows "1/0" and the
        ' grid keeps its previous content.
        If Index < 1 OrElse Index > ItemList.Count Then Return
        Dim D As t_Item = ItemList(Index - 1)
        Generate_I(D)
    End Sub

    Private Sub Generate_I(ByVal D As t_Item)
        ' Cutting the grid back to the fixed cell discards the previous label, so the cells
        ' written below always use column 1.
        fgPrint.Cols.Count = 1
        fgPrint.Rows.Count = 1
        CCommon.cfg_Add_Column(fgPrint, "Barcode", "System.String", 100)

        fgPrint.AllowMerging = AllowMergingEnum.Custom
        fgPrint.MergedRanges.Clear()


        Dim cellHeight As Integer = 22


        ' Rows 1 to 3 receive the ID, name and spec text, each at twice the base height.
        Dim r As Row = fgPrint.Rows.Add
        r.Height = cellHeight * 2
        r = fgPrint.Rows.Add
        r.Height = cellHeight * 2
        r = fgPrint.Rows.Add
        r.Height = cellHeight * 2

        ' With no size chosen, the font is 24pt bold; otherwise the selected item is converted
        ' with CInt.
        If tcboFontSize.SelectedItem Is Nothing Then
            fgPrint.Styles("Normal").Font = New System.Drawing.Font(fgPrint.Styles("Normal").Font.FontFamily, 24, System.Drawing.FontStyle.Bold)
        Else
            Dim fontsize As Integer = CInt(tcboFontSize.SelectedItem)
            fgPrint.Styles("Normal").Font = New System.Drawing.Font(fgPrint.Styles("Normal").Font.FontFamily, fontsize, System.Drawing.FontStyle.Bold)
        End If


        fgPrint.Item(1, 1) = "ID：" & D.f_Item_ID
        fgPrint.Item(2, 1) = D.f_Item_Name
        fgPrint.Item(3, 1) = D.f_Item_Spec2


        ' After autosizing, 20 pixels are added so the bold text is not clipped.
        fgPrint.AutoSizeCols()
        fgPrint.Cols(1).Width += 20
        Return



    End Sub

    Private Sub tsbFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbFirst.Click
        If ItemList Is Nothing Then Return
        Index = 1
        lblIndex.Text = Index & "/" & theList.Count
        Generate_N(Index)
    End Sub

    Private Sub tsbPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPre.Click
        If ItemList Is Nothing Then Return
        If Index <= 1 Then Return
        Index -= 1
        lblIndex.Text = Index & "/" & theList.Count
        Generate_N(Index)
    End Sub

    Private Sub tsbNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNext.Click
        If ItemList Is Nothing Then Return
        If Index >= theList.Count Then Return
        Index += 1
        lblIndex.Text = Index & "/" & theList.Count
        Generate_N(Index)
    End Sub

    Private Sub tsbLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbLast.Click
        If ItemList Is Nothing Then Return
        Index = theList.Count
        lblIndex.Text = Index & "/" & theList.Count
        Generate_N(Index)
    End Sub

    Private Sub tsbPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPreview.Click
        If ItemList Is Nothing Then Return
        ' Hiding the fixed row and column leaves only the three label cells on the page. Both are
        ' shown again after the preview closes.
        fgPrint.Rows(0).Visible = False
        fgPrint.Cols(0).Visible = False
        Me.SetUp_Print(fgPrint)
        fgPrint.PrintGrid("打印标签", PrintGridFlags.FitToPageWidth Or _
                                     PrintGridFlags.ShowPreviewDialog)
        fgPrint.Rows(0).Visible = True
        fgPrint.Cols(0).Visible = True
    End Sub

    Private Sub SetUp_Print(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim prtDoc As Printing.PrintDocument = fg.PrintParameters.PrintDocument

        If tsbLabelPrinter.SelectedItem IsNot Nothing Then
            Dim pSet As New Printing.PrinterSettings()
            pSet.PrinterName = CStr(tsbLabelPrinter.SelectedItem)
            prtDoc.PrinterSettings = pSet
        End If

        prtDoc.DefaultPageSettings.Landscape = False
        prtDoc.DefaultPageSettings.PrinterResolution.Kind = Printing.PrinterResolutionKind.High
        fg.PrintParameters.Footer = ""
        fg.PrintParameters.Header = ""

        ' The image is only used to measure the grid's rendered size. If it is larger than the
        ' paper, both sides are scaled by the smaller ratio; for example, on 400x300 paper an
        ' 800x300 image gives min(0.5, 1) = 0.5.
        Dim CreateImage As System.Drawing.Image = fg.CreateImage()
        Dim MinScale As Single = 1
        If (CreateImage.Width > prtDoc.DefaultPageSettings.PaperSize.Width) _
            Or (CreateImage.Height > prtDoc.DefaultPageSettings.PaperSize.Height) Then
            MinScale = CSng(Math.Min(prtDoc.DefaultPageSettings.PaperSize.Width / CreateImage.Width, prtDoc.DefaultPageSettings.PaperSize.Height / CreateImage.Height))
        End If

        ' Example: paper 400 wide, image 200 wide, scale 1 gives (400 - 200) / 2 = 100, so Left
        ' becomes 100 - 1 = 99.
        Dim LeftMargin As Long = CLng((prtDoc.PrinterSettings.DefaultPageSettings.PaperSize.Width - CreateImage.Width * MinScale) / 2)


        If LeftMargin > MaginsDefault Then
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = CType(LeftMargin - MaginsDefault, Integer)
        Else
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = 0
        End If
        fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Right = 0

        ' Same centring as the left margin, using heights; the right and bottom margins are forced
        ' to zero.
        Dim TopMargin As Long = CLng((prtDoc.PrinterSettings.DefaultPageSettings.PaperSize.Height - CreateImage.Height * MinScale) / 2)
        If TopMargin > MaginsDefault Then
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = CType(TopMargin - MaginsDefault, Integer)
        Else
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = 0
        End If
        fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Bottom = 0
        CreateImage.Dispose()

    End Sub

    Private Sub tsbPrintPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrintPage.Click
        If ItemList Is Nothing Then Return
        Dim pBegin As Integer = 1
        Dim pEnd As Integer = 1
        ' A non-numeric or below-1 From becomes 1, and a non-numeric To becomes 1. If From ends up
        ' above To, nothing prints.
        If Not IsNumeric(txtPrintFrom.Text) Then
            pBegin = 1
        Else
            pBegin = CInt(txtPrintFrom.Text)
        End If
        If pBegin < 1 Then
            pBegin = 1
        End If

        If Not IsNumeric(txtPrintTo.Text) Then
            pEnd = 1
        Else
            pEnd = CInt(txtPrintTo.Text)
        End If

        If pEnd > theList.Count Then
            pEnd = theList.Count
        End If

        ' Each pass redraws the grid for one item and sends it as a separate print job, and
        ' lblIndex follows the progress.
        For i As Integer = pBegin To pEnd
            Index = i
            lblIndex.Text = Index & "/" & theList.Count
            Generate_N(Index)
            Print_Label()
        Next
    End Sub

    ''' <summary>
    ''' Prints whatever label the grid currently holds, without a preview dialog.
    ''' </summary>
    Public Sub Print_Label()
        fgPrint.Rows(0).Visible = False
        fgPrint.Cols(0).Visible = False
        Me.SetUp_Print(fgPrint)
        fgPrint.PrintGrid("打印标签", PrintGridFlags.FitToPageWidth)
        fgPrint.Rows(0).Visible = True
        fgPrint.Cols(0).Visible = True
    End Sub

    Private Sub tsbPrintAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrintAll.Click
        If ItemList Is Nothing Then Return
        For i As Integer = 1 To theList.Count
            Index = i
            lblIndex.Text = Index & "/" & theList.Count

            Generate_N(Index)
            Print_Label()
        Next
    End Sub

    Private Sub tcboFontSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tcboFontSize.SelectedIndexChanged
        If ItemList Is Nothing Then Return
        ' A new font size redraws the grid and returns to the first label rather than the current
        ' one.
        GenerateFirstTag()
    End Sub

End Class
