Imports C1.Win.C1FlexGrid
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

''' <summary>
''' Writes a C1FlexGrid into a sheet of an Excel (.xls) workbook, for CCommon.SaveExcel.
''' </summary>
Friend Module GridExcel

    Private Function Has(ByVal Flags As FileFlags, ByVal F As FileFlags) As Boolean
        Return (Flags And F) <> 0
    End Function

    Friend Sub Save(ByVal fg As C1FlexGrid, ByVal FileName As String, ByVal SheetName As String, ByVal Flags As FileFlags)
        Dim Book As IWorkbook = Nothing
        If IO.File.Exists(FileName) Then
            Try
                Using FS As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
                    Book = New HSSFWorkbook(FS)
                End Using
            Catch ex As Exception
                Book = Nothing
            End Try
        End If
        If Book Is Nothing Then Book = New HSSFWorkbook()

        Dim Name As String = WorkbookUtil.CreateSafeSheetName(If(String.IsNullOrEmpty(SheetName), "Sheet1", SheetName))
        Dim Old As Integer = Book.GetSheetIndex(Name)
        If Old >= 0 Then Book.RemoveSheetAt(Old)
        Dim Sheet As ISheet = Book.CreateSheet(Name)

        Dim WithFixed As Boolean = Has(Flags, FileFlags.IncludeFixedCells)
        Dim VisibleOnly As Boolean = Has(Flags, FileFlags.VisibleOnly)
        Dim AsDisplayed As Boolean = Has(Flags, FileFlags.AsDisplayed)

        ' Grid columns and rows that go to the sheet, with their sheet positions.
        Dim ColMap As New Dictionary(Of Integer, Integer)
        For C As Integer = If(WithFixed, 0, fg.Cols.Fixed) To fg.Cols.Count - 1
            If VisibleOnly AndAlso Not fg.Cols(C).Visible Then Continue For
            ColMap.Add(C, ColMap.Count)
        Next

        Dim HeaderStyle As ICellStyle = Book.CreateCellStyle()
        Dim HeaderFont As IFont = Book.CreateFont()
        HeaderFont.IsBold = True
        HeaderStyle.SetFont(HeaderFont)
        HeaderStyle.Alignment = HorizontalAlignment.Center
        HeaderStyle.VerticalAlignment = VerticalAlignment.Center
        HeaderStyle.WrapText = True
        Dim DateStyle As ICellStyle = Book.CreateCellStyle()
        DateStyle.DataFormat = Book.CreateDataFormat().GetFormat("yyyy/m/d h:mm")
        Dim CenterStyle As ICellStyle = Book.CreateCellStyle()
        CenterStyle.VerticalAlignment = VerticalAlignment.Center

        Dim SheetRow As Integer = 0
        If Not WithFixed AndAlso Has(Flags, FileFlags.IncludeColumnHeaders) Then
            Dim HR As IRow = Sheet.CreateRow(SheetRow)
            For Each KV In ColMap
                Dim Cell As ICell = HR.CreateCell(KV.Value)
                Cell.SetCellValue(If(fg.Cols(KV.Key).Caption, fg.Cols(KV.Key).Name))
                Cell.CellStyle = HeaderStyle
            Next
            SheetRow += 1
        End If

        Dim RowMap As New Dictionary(Of Integer, Integer)
        For R As Integer = If(WithFixed, 0, fg.Rows.Fixed) To fg.Rows.Count - 1
            If VisibleOnly AndAlso Not fg.Rows(R).Visible Then Continue For
            Dim IsFixed As Boolean = R < fg.Rows.Fixed
            Dim Values As New Dictionary(Of Integer, Object)
            Dim AnyValue As Boolean = False
            For Each KV In ColMap
                Dim V As Object = fg(R, KV.Key)
                ' In the top fixed row only, an empty header cell over a scrollable column falls
                ' back to that column's Caption, so written fixed rows still show the column
                ' titles.
                If IsFixed AndAlso R = 0 AndAlso KV.Key >= fg.Cols.Fixed AndAlso IsEmpty(V) Then V = fg.Cols(KV.Key).Caption
                Values.Add(KV.Value, V)
                ' AnyValue ignores fixed (row-header) columns, so a row whose only content is its
                ' row header still counts as empty for ExcludeEmptyRows.
                If Not IsEmpty(V) AndAlso Not (KV.Key < fg.Cols.Fixed) Then AnyValue = True
            Next
            ' Fixed rows are always written; only scrollable rows can be dropped as empty.
            If Not IsFixed AndAlso Not AnyValue AndAlso Has(Flags, FileFlags.ExcludeEmptyRows) Then Continue For

            Dim XR As IRow = Sheet.CreateRow(SheetRow)
            For Each KV In ColMap
                Dim V As Object = Values(KV.Value)
                ' Empty values get no ICell at all, so those sheet cells stay blank rather than
                ' holding an empty string.
                If IsEmpty(V) Then Continue For
                Dim Cell As ICell = XR.CreateCell(KV.Value)
                If IsFixed OrElse KV.Key < fg.Cols.Fixed Then
                    Cell.SetCellValue(CStr(V))
                    Cell.CellStyle = HeaderStyle
                ElseIf AsDisplayed Then
                    ' AsDisplayed writes the grid's formatted text, so numbers and dates land in
                    ' the sheet as strings.
                    Cell.SetCellValue(fg.GetDataDisplay(R, KV.Key))
                    Cell.CellStyle = CenterStyle
                Else
                    WriteValue(Cell, V, DateStyle, CenterStyle)
                End If
            Next
            ' RowMap records only rows actually written; skipped rows stay absent, which the merge
            ' step relies on to clip ranges.
            RowMap.Add(R, SheetRow)
            SheetRow += 1
        Next

        If Has(Flags, FileFlags.IncludeMergedRanges) OrElse Has(Flags, FileFlags.SaveMergedRanges) OrElse Has(Flags, FileFlags.LoadMergedRanges) Then
            For Each MR As CellRange In fg.MergedRanges
                ' Each merged range is clipped to the rows and columns that were written, in sheet
                ' positions. Example: grid rows 2 to 5 with row 3 skipped, written to sheet rows
                ' 1, 2 and 3, give R1 = 1 and R2 = 3.
                Dim R1 As Integer = Integer.MaxValue, R2 As Integer = -1, C1 As Integer = Integer.MaxValue, C2 As Integer = -1
                For R As Integer = MR.TopRow To MR.BottomRow
                    If RowMap.ContainsKey(R) Then R1 = Math.Min(R1, RowMap(R)) : R2 = Math.Max(R2, RowMap(R))
                Next
                For C As Integer = MR.LeftCol To MR.RightCol
                    If ColMap.ContainsKey(C) Then C1 = Math.Min(C1, ColMap(C)) : C2 = Math.Max(C2, ColMap(C))
                Next
                ' A range with no written row or column, or one shrunk to a single cell, is not
                ' merged.
                If R2 < 0 OrElse C2 < 0 OrElse (R1 = R2 AndAlso C1 = C2) Then Continue For
                Try
                    Sheet.AddMergedRegion(New CellRangeAddress(R1, R2, C1, C2))
                Catch ex As InvalidOperationException
                    ' A range overlapping one already written is left unmerged.
                End Try
            Next
        End If

        For Each KV In ColMap
            ' Grid widths are in pixels and the sheet takes 1/256 of a character, about 7 pixels
            ' each. Example: 70 px gives 70 * 256 \ 7 = 2560, ten characters, capped at 255
            ' characters.
            Dim W As Integer = fg.Cols(KV.Key).Width
            If W <= 0 Then W = fg.Cols.DefaultSize
            Sheet.SetColumnWidth(KV.Value, Math.Min(255 * 256, Math.Max(1, W) * 256 \ 7))
        Next

        ' FileMode.Create truncates the file and writes the whole workbook, so any other sheets
        ' read from the existing file are written back too.
        Using FS As New IO.FileStream(FileName, IO.FileMode.Create, IO.FileAccess.Write)
            Book.Write(FS)
        End Using
    End Sub

    Private Function IsEmpty(ByVal V As Object) As Boolean
        ' Only Nothing, DBNull and the empty string count as empty; whitespace or zero do not.
        Return V Is Nothing OrElse IsDBNull(V) OrElse (TypeOf V Is String AndAlso CStr(V) = "")
    End Function

    ''' <summary>
    ''' Numbers as numbers, dates as dates, Booleans as Booleans, the rest as text.
    ''' </summary>
    Private Sub WriteValue(ByVal Cell As ICell, ByVal V As Object, ByVal DateStyle As ICellStyle, ByVal Normal As ICellStyle)
        If TypeOf V Is Boolean Then
            Cell.SetCellValue(CBool(V))
        ElseIf TypeOf V Is Date Then
            ' Date cells get DateStyle and return early, so the closing line does not overwrite it
            ' with the normal style.
            Cell.SetCellValue(CDate(V))
            Cell.CellStyle = DateStyle
            Return
        ElseIf TypeOf V Is Byte OrElse TypeOf V Is Short OrElse TypeOf V Is Integer OrElse TypeOf V Is Long OrElse
               TypeOf V Is Single OrElse TypeOf V Is Double OrElse TypeOf V Is Decimal Then
            ' Every numeric type, Decimal included, is stored as a Double, the only number type an
            ' Excel cell holds.
            Cell.SetCellValue(CDbl(V))
        Else
            Cell.SetCellValue(CStr(V))
        End If
        Cell.CellStyle = Normal
    End Sub

End Module
