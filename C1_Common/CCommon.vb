Imports C1.Win.C1FlexGrid

''' <summary>
''' Helpers for the C1FlexGrid report and list grids: columns named in comma lists are hidden,
''' formatted, sized, locked or styled; runs of equal cells are merged; the current and selected
''' rows are read; the grid is saved to an Excel workbook.
''' A Module, so that files importing C1_Common call its members unqualified.
''' </summary>
Public Module CCommon

#Region " Column lists "

    ''' <summary>
    ''' The column names of a comma list ("A,B,C"), trimmed, empty entries left out.
    ''' </summary>
    Private Function SplitCols(ByVal Cols As String) As List(Of String)
        Dim L As New List(Of String)
        If String.IsNullOrEmpty(Cols) Then Return L
        For Each s As String In Cols.Split(","c)
            s = s.Trim
            If s <> "" Then L.Add(s)
        Next
        Return L
    End Function

    ''' <summary>
    ''' The columns of the list that the grid has; names it does not have are skipped.
    ''' </summary>
    Private Function GridCols(ByVal fg As C1FlexGrid, ByVal Cols As String) As List(Of Column)
        Dim L As New List(Of Column)
        For Each s As String In SplitCols(Cols)
            If fg.Cols.Contains(s) Then L.Add(fg.Cols(s))
        Next
        Return L
    End Function

    ''' <summary>
    ''' Hides (Visible = False, the default) or shows (Visible = True) the listed columns.
    ''' </summary>
    Public Sub cfg_Hide_Columns(ByVal fg As C1FlexGrid, ByVal Cols As String, Optional ByVal Visible As Boolean = False)
        For Each C As Column In GridCols(fg, Cols)
            C.Visible = Visible
        Next
    End Sub

    ''' <summary>
    ''' Hides each listed column whose data cells are all empty, and shows it otherwise.
    ''' </summary>
    Public Sub cfg_Hide_Columns_Empty(ByVal fg As C1FlexGrid, ByVal Cols As String)
        For Each C As Column In GridCols(fg, Cols)
            Dim AllEmpty As Boolean = True
            For R As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                If Not IsEmptyValue(fg(R, C.Index)) Then
                    AllEmpty = False
                    Exit For
                End If
            Next
            C.Visible = Not AllEmpty
        Next
    End Sub

    ''' <summary>
    ''' Sets the display format ("N0", "###,##0.##", "yyyy/MM/dd HH:mm", ...) of the listed columns.
    ''' </summary>
    Public Sub cfg_Format_Columns(ByVal fg As C1FlexGrid, ByVal Cols As String, ByVal Format As String)
        For Each C As Column In GridCols(fg, Cols)
            C.Format = Format
        Next
    End Sub

    ''' <summary>
    ''' Sizes the listed columns to their contents, plus Extra pixels.
    ''' </summary>
    Public Sub cfg_AutoSize_Columns(ByVal fg As C1FlexGrid, ByVal Cols As String, Optional ByVal Extra As Integer = 0)
        For Each C As Column In GridCols(fg, Cols)
            fg.AutoSizeCols(0, C.Index, fg.Rows.Count - 1, C.Index, Extra, AutoSizeFlags.None)
        Next
    End Sub

    ''' <summary>
    ''' Sets the width of the listed columns.
    ''' </summary>
    Public Sub cfg_Set_Width(ByVal fg As C1FlexGrid, ByVal Cols As String, ByVal Width As Integer)
        For Each C As Column In GridCols(fg, Cols)
            C.Width = Width
        Next
    End Sub

    ''' <summary>
    ''' Sets AllowEditing of the listed columns: False (the default) makes them read-only, True
    ''' editable again.
    ''' </summary>
    Public Sub cfg_ReadOnly_Columns(ByVal fg As C1FlexGrid, ByVal Cols As String, Optional ByVal AllowEditing As Boolean = False)
        For Each C As Column In GridCols(fg, Cols)
            C.AllowEditing = AllowEditing
        Next
    End Sub

    ''' <summary>
    ''' Only the listed columns can be edited; every other column becomes read-only.
    ''' </summary>
    Public Sub cfg_WriteOnly_Columns(ByVal fg As C1FlexGrid, ByVal Cols As String)
        Dim Names As List(Of String) = SplitCols(Cols)
        fg.AllowEditing = True
        For I As Integer = fg.Cols.Fixed To fg.Cols.Count - 1
            Dim C As Column = fg.Cols(I)
            C.AllowEditing = Names.Exists(Function(n) String.Equals(n, C.Name, StringComparison.OrdinalIgnoreCase))
        Next
    End Sub

    ''' <summary>
    ''' Sets AllowMerging of the listed columns (True by default), for the grid's free merging.
    ''' </summary>
    Public Sub cfg_Set_Col_Merging(ByVal fg As C1FlexGrid, ByVal Cols As String, Optional ByVal AllowMerging As Boolean = True)
        For Each C As Column In GridCols(fg, Cols)
            C.AllowMerging = AllowMerging
        Next
    End Sub

    ''' <summary>
    ''' Gives the listed columns the named style of the grid. Cols is a comma list or an array of
    ''' names. A style the grid does not have changes nothing.
    ''' </summary>
    Public Sub cfg_Set_Cols_Style(ByVal fg As C1FlexGrid, ByVal Cols As Object, ByVal StyleName As String)
        If Not fg.Styles.Contains(StyleName) Then Return
        Dim St As CellStyle = fg.Styles(StyleName)
        For Each C As Column In GridCols(fg, JoinNames(Cols))
            C.Style = St
        Next
    End Sub

    ''' <summary>
    ''' Gives the cells of one row in the named columns the named style of the grid. The columns
    ''' come as separate names, as comma lists or as one String().
    ''' </summary>
    Public Sub cfg_Set_Cells_Style(ByVal fg As C1FlexGrid, ByVal Row As Integer, ByVal StyleName As String, ByVal ParamArray Cols() As String)
        If Row < 0 OrElse Row >= fg.Rows.Count Then Return
        If Not fg.Styles.Contains(StyleName) Then Return
        Dim St As CellStyle = fg.Styles(StyleName)
        For Each C As Column In GridCols(fg, JoinNames(Cols))
            fg.SetCellStyle(Row, C.Index, St)
        Next
    End Sub

    ''' <summary>
    ''' A comma list from a comma list, or from an array or list of names.
    ''' </summary>
    Private Function JoinNames(ByVal Cols As Object) As String
        If Cols Is Nothing Then Return ""
        If TypeOf Cols Is String Then Return CStr(Cols)
        Dim L As New List(Of String)
        For Each o As Object In CType(Cols, IEnumerable)
            If o IsNot Nothing Then L.Add(CStr(o))
        Next
        Return String.Join(",", L)
    End Function

    ''' <summary>
    ''' Adds an unbound column at the right end, named and captioned Name, of the type named by
    ''' TypeName ("System.String"), Width pixels wide.
    ''' </summary>
    Public Sub cfg_Add_Column(ByVal fg As C1FlexGrid, ByVal Name As String, ByVal TypeName As String, ByVal Width As Integer)
        fg.Cols.Count = fg.Cols.Count + 1
        Dim C As Column = fg.Cols(fg.Cols.Count - 1)
        C.Name = Name
        C.Caption = Name
        Dim T As Type = Type.GetType(TypeName, False, True)
        If T IsNot Nothing Then C.DataType = T
        C.Width = Width
    End Sub

    ''' <summary>
    ''' Sizes each listed column, whose cells are merged over several rows, just wide enough that
    ''' its text, measured with Style's font and wrapped over the rows of its merged range, fits.
    ''' A cell outside any merged range keeps its text on one line.
    ''' </summary>
    Public Sub SetSuggestMergeRowWidth(ByVal fg As C1FlexGrid, ByVal Style As CellStyle, ByVal Cols As String)
        Dim F As Font = If(Style IsNot Nothing AndAlso Style.Font IsNot Nothing, Style.Font, fg.Font)
        Const Padding As Integer = 8
        For Each C As Column In GridCols(fg, Cols)
            Dim W As Integer = TextRenderer.MeasureText(If(C.Caption, ""), F).Width + Padding
            Dim R As Integer = fg.Rows.Fixed
            Do While R < fg.Rows.Count
                Dim Span As Integer = 1
                For Each MR As CellRange In fg.MergedRanges
                    If MR.TopRow = R AndAlso MR.LeftCol <= C.Index AndAlso MR.RightCol >= C.Index Then
                        Span = Math.Max(Span, MR.BottomRow - MR.TopRow + 1)
                    End If
                Next
                Dim Txt As String = CellText(fg, R, C.Index)
                If Txt <> "" Then
                    Dim TW As Integer = TextRenderer.MeasureText(Txt, F).Width
                    Dim LongestChar As Integer = TextRenderer.MeasureText("国", F).Width
                    W = Math.Max(W, Math.Max(LongestChar, CInt(Math.Ceiling(TW / Span))) + Padding)
                End If
                R += Span
            Loop
            C.Width = W
        Next
    End Sub

#End Region

#Region " Merging "

    ''' <summary>
    ''' Adds merged ranges to fg.MergedRanges (the caller sets AllowMerging = Custom). From row
    ''' FirstRow down, each run of consecutive rows with equal, non-empty values in the KeyCol
    ''' column(s) becomes one merged range in each TargetCol column; subtotal rows end a run. Without TargetCol the listed
    ''' key columns merge themselves, each one within the runs of the columns listed before it
    ''' ("事业部,客户" merges 客户 only inside one 事业部).
    ''' </summary>
    Public Sub MergeCol(ByVal fg As C1FlexGrid, ByVal FirstRow As Integer, ByVal KeyCol As String, Optional ByVal TargetCol As String = Nothing)
        Dim Keys As List(Of String) = SplitCols(KeyCol)
        If Keys.Count = 0 Then Return
        If String.IsNullOrEmpty(TargetCol) Then
            For K As Integer = 0 To Keys.Count - 1
                Merge_Runs(fg, FirstRow, Keys.GetRange(0, K + 1), Keys(K))
            Next
        Else
            For Each T As String In SplitCols(TargetCol)
                Merge_Runs(fg, FirstRow, Keys, T)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Like MergeCol, but a run goes on only while every one of KeyCols stays equal.
    ''' </summary>
    Public Sub MergeCol_ByManyCols(ByVal fg As C1FlexGrid, ByVal FirstRow As Integer, ByVal KeyCols As List(Of String), ByVal TargetCol As String)
        If KeyCols Is Nothing OrElse KeyCols.Count = 0 Then Return
        For Each T As String In SplitCols(TargetCol)
            Merge_Runs(fg, FirstRow, KeyCols, T)
        Next
    End Sub

    Private Sub Merge_Runs(ByVal fg As C1FlexGrid, ByVal FirstRow As Integer, ByVal Keys As List(Of String), ByVal Target As String)
        If Not fg.Cols.Contains(Target) Then Return
        Dim KeyIdx As New List(Of Integer)
        For Each K As String In Keys
            If Not fg.Cols.Contains(K) Then Return
            KeyIdx.Add(fg.Cols(K).Index)
        Next
        Dim TC As Integer = fg.Cols(Target).Index
        Dim Start As Integer = Math.Max(FirstRow, 0)
        Dim R As Integer = Start
        Do While R < fg.Rows.Count
            Dim R2 As Integer = R
            If Not fg.Rows(R).IsNode AndAlso Not KeyIdx.Exists(Function(c) IsEmptyValue(fg(R, c))) Then
                Do While R2 + 1 < fg.Rows.Count AndAlso Not fg.Rows(R2 + 1).IsNode AndAlso SameKeys(fg, R, R2 + 1, KeyIdx)
                    R2 += 1
                Loop
            End If
            If R2 > R Then fg.MergedRanges.Add(fg.GetCellRange(R, TC, R2, TC))
            R = R2 + 1
        Loop
    End Sub

    Private Function SameKeys(ByVal fg As C1FlexGrid, ByVal R1 As Integer, ByVal R2 As Integer, ByVal KeyIdx As List(Of Integer)) As Boolean
        For Each C As Integer In KeyIdx
            If Not SameValue(fg(R1, C), fg(R2, C)) Then Return False
        Next
        Return True
    End Function

#End Region

#Region " Rows "

    ''' <summary>
    ''' True when the grid's current row is one of its data rows.
    ''' </summary>
    Private Function HasCurrentRow(ByVal fg As C1FlexGrid) As Boolean
        Return fg IsNot Nothing AndAlso fg.Row >= fg.Rows.Fixed AndAlso fg.Row < fg.Rows.Count
    End Function

    ''' <summary>
    ''' The current data row, or Nothing when no data row is current.
    ''' </summary>
    Public Function Get_Current_Row(ByVal fg As C1FlexGrid) As Row
        If Not HasCurrentRow(fg) Then Return Nothing
        Return fg.Rows(fg.Row)
    End Function

    ''' <summary>
    ''' The ID in column Col of the current row; 0 when no data row is current, the column is
    ''' missing or the cell holds no number.
    ''' </summary>
    Public Function Get_Current_Row_ID(ByVal fg As C1FlexGrid, ByVal Col As String) As Long
        If Not HasCurrentRow(fg) OrElse Not fg.Cols.Contains(Col) Then Return 0
        Dim V As Object = fg(fg.Row, Col)
        If IsEmptyValue(V) OrElse Not IsNumeric(V) Then Return 0
        Return CLng(V)
    End Function

    ''' <summary>
    ''' The data rows between the top and bottom of the selection.
    ''' </summary>
    Private Function Selected_Row_Indexes(ByVal fg As C1FlexGrid) As List(Of Integer)
        Dim L As New List(Of Integer)
        Dim Sel As CellRange = fg.Selection
        If Sel Is Nothing Then Return L
        For R As Integer = Math.Max(Sel.TopRow, fg.Rows.Fixed) To Math.Min(Sel.BottomRow, fg.Rows.Count - 1)
            L.Add(R)
        Next
        Return L
    End Function

    ''' <summary>
    ''' The distinct IDs in column Col of the selected rows, in row order. Rows without a number
    ''' there (subtotal rows, empty cells) are skipped.
    ''' </summary>
    Public Function cfg_Get_Selected_ID_List(ByVal fg As C1FlexGrid, ByVal Col As String) As List(Of Long)
        Dim L As New List(Of Long)
        If fg Is Nothing OrElse Not fg.Cols.Contains(Col) Then Return L
        Dim C As Integer = fg.Cols(Col).Index
        For Each R As Integer In Selected_Row_Indexes(fg)
            Dim V As Object = fg(R, C)
            If Not IsEmptyValue(V) AndAlso IsNumeric(V) Then
                Dim ID As Long = CLng(V)
                If Not L.Contains(ID) Then L.Add(ID)
            End If
        Next
        Return L
    End Function

    ''' <summary>
    ''' The selected data rows.
    ''' </summary>
    Public Function cfg_Get_Selected_Rows(ByVal fg As C1FlexGrid) As List(Of Row)
        Dim L As New List(Of Row)
        For Each R As Integer In Selected_Row_Indexes(fg)
            L.Add(fg.Rows(R))
        Next
        Return L
    End Function

    ''' <summary>
    ''' The indexes of the data rows whose column Col equals Value.
    ''' </summary>
    Public Function cfg_Get_RowIndex(ByVal fg As C1FlexGrid, ByVal Col As String, ByVal Value As Object) As List(Of Integer)
        Dim L As New List(Of Integer)
        If fg Is Nothing OrElse Not fg.Cols.Contains(Col) Then Return L
        Dim C As Integer = fg.Cols(Col).Index
        For R As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            If SameValue(fg(R, C), Value) Then L.Add(R)
        Next
        Return L
    End Function

    ''' <summary>
    ''' The data rows whose column Col equals Value.
    ''' </summary>
    Public Function cfg_Get_Rows(ByVal fg As C1FlexGrid, ByVal Col As String, ByVal Value As Object) As List(Of Row)
        Dim L As New List(Of Row)
        For Each R As Integer In cfg_Get_RowIndex(fg, Col, Value)
            L.Add(fg.Rows(R))
        Next
        Return L
    End Function

    ''' <summary>
    ''' The first data row whose column Col equals Value, or Nothing.
    ''' </summary>
    Public Function cfg_Get_Row(ByVal fg As C1FlexGrid, ByVal Col As String, ByVal Value As Object) As Row
        Dim L As List(Of Integer) = cfg_Get_RowIndex(fg, Col, Value)
        If L.Count = 0 Then Return Nothing
        Return fg.Rows(L(0))
    End Function

    ''' <summary>
    ''' Selects the first data row whose column Col equals Value (and Col2 equals Value2, when
    ''' given), which scrolls it into view. Returns whether such a row was found.
    ''' </summary>
    Public Function cfg_Locate_Row(ByVal fg As C1FlexGrid, ByVal Col As String, ByVal Value As Object, Optional ByVal Col2 As String = Nothing, Optional ByVal Value2 As Object = Nothing) As Boolean
        If fg Is Nothing OrElse Not fg.Cols.Contains(Col) Then Return False
        Dim C1 As Integer = fg.Cols(Col).Index
        Dim C2 As Integer = -1
        If Not String.IsNullOrEmpty(Col2) Then
            If Not fg.Cols.Contains(Col2) Then Return False
            C2 = fg.Cols(Col2).Index
        End If
        For R As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            If SameValue(fg(R, C1), Value) AndAlso (C2 < 0 OrElse SameValue(fg(R, C2), Value2)) Then
                Dim C As Integer = If(fg.Col >= fg.Cols.Fixed, fg.Col, C1)
                fg.Select(R, C)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Selects the next cell after the current one whose text contains Text (case ignored),
    ''' going along the rows and then down, and starting again at the top after the last row.
    ''' Hidden rows and columns are skipped. Nothing changes when no cell contains it.
    ''' </summary>
    Public Sub cfg_Search(ByVal fg As C1FlexGrid, ByVal Text As String)
        If fg Is Nothing OrElse String.IsNullOrEmpty(Text) Then Return
        Dim FR As Integer = fg.Rows.Fixed, FC As Integer = fg.Cols.Fixed
        Dim NR As Integer = fg.Rows.Count - FR, NC As Integer = fg.Cols.Count - FC
        If NR <= 0 OrElse NC <= 0 Then Return
        Dim StartPos As Integer = -1
        If fg.Row >= FR AndAlso fg.Col >= FC Then StartPos = (fg.Row - FR) * NC + (fg.Col - FC)
        Dim Total As Integer = NR * NC
        For K As Integer = 1 To Total
            Dim P As Integer = (StartPos + K) Mod Total
            If P < 0 Then P += Total
            Dim R As Integer = FR + P \ NC, C As Integer = FC + P Mod NC
            If fg.Rows(R).Visible AndAlso fg.Cols(C).Visible Then
                If CellText(fg, R, C).IndexOf(Text, StringComparison.OrdinalIgnoreCase) >= 0 Then
                    fg.Select(R, C)
                    Return
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the row numbers 1, 2, 3... of the data rows into the first fixed column.
    ''' </summary>
    Public Sub cfg_Mark_Row_No(ByVal fg As C1FlexGrid)
        If fg.Cols.Fixed < 1 Then Return
        Dim N As Integer = 0
        For R As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            N += 1
            fg(R, 0) = N
        Next
    End Sub

    ''' <summary>
    ''' The text for the status bar about the selected cells (or the given CellRange): how many
    ''' of them hold numbers, and their sum (as AA.DV_SelectedCell_Sum_String for a DataGridView).
    ''' </summary>
    Public Function CFG_SelectedCell_Sum_String(ByVal fg As C1FlexGrid, Optional ByVal Range As Object = Nothing) As String
        Dim Sel As CellRange = If(Range IsNot Nothing, CType(Range, CellRange), fg.Selection)
        If Sel Is Nothing Then Return ""
        Dim Nums As Integer = 0
        Dim Sum As Decimal = 0
        For R As Integer = Math.Max(Sel.TopRow, fg.Rows.Fixed) To Math.Min(Sel.BottomRow, fg.Rows.Count - 1)
            If Not fg.Rows(R).Visible Then Continue For
            For C As Integer = Math.Max(Sel.LeftCol, fg.Cols.Fixed) To Math.Min(Sel.RightCol, fg.Cols.Count - 1)
                If Not fg.Cols(C).Visible Then Continue For
                Dim V As Object = fg(R, C)
                If IsNumber(V) Then
                    Nums += 1
                    Sum += CDec(V)
                End If
            Next
        Next
        Return "计数:" & Nums & "  求和:" & Sum.ToString("###,###,###,###,##0.####")
    End Function

    ''' <summary>
    ''' Brings the bound rows up to date from NewData, matched on KeyCol, instead of binding the
    ''' grid again, so the current row stays where it is. With Cols, only those columns of the
    ''' matched rows are copied. Without Cols, every column both tables have is copied, rows no
    ''' longer in NewData are removed and new ones added. An unbound grid simply gets NewData.
    ''' </summary>
    Public Sub Refresh_Cfg_By_New_DataTable(ByVal fg As C1FlexGrid, ByVal NewData As DataTable, ByVal KeyCol As String, Optional ByVal Cols As String = Nothing)
        If NewData Is Nothing Then Return
        Dim DT As DataTable = Nothing
        If TypeOf fg.DataSource Is DataTable Then
            DT = DirectCast(fg.DataSource, DataTable)
        ElseIf TypeOf fg.DataSource Is DataView Then
            DT = DirectCast(fg.DataSource, DataView).Table
        End If
        If DT Is Nothing OrElse Not DT.Columns.Contains(KeyCol) OrElse Not NewData.Columns.Contains(KeyCol) Then
            fg.DataSource = NewData
            Return
        End If

        Dim CurKey As Object = Nothing
        If HasCurrentRow(fg) AndAlso fg.Cols.Contains(KeyCol) Then CurKey = fg(fg.Row, KeyCol)

        Dim CopyCols As New List(Of String)
        If String.IsNullOrEmpty(Cols) Then
            For Each C As DataColumn In NewData.Columns
                If DT.Columns.Contains(C.ColumnName) Then CopyCols.Add(C.ColumnName)
            Next
        Else
            For Each S As String In SplitCols(Cols)
                If DT.Columns.Contains(S) AndAlso NewData.Columns.Contains(S) Then CopyCols.Add(S)
            Next
        End If

        Dim NewRows As New Dictionary(Of String, DataRow)
        For Each NR As DataRow In NewData.Rows
            Dim K As String = KeyText(NR(KeyCol))
            If Not NewRows.ContainsKey(K) Then NewRows.Add(K, NR)
        Next

        Dim Seen As New HashSet(Of String)
        For I As Integer = DT.Rows.Count - 1 To 0 Step -1
            Dim OR1 As DataRow = DT.Rows(I)
            If OR1.RowState = DataRowState.Deleted Then Continue For
            Dim K As String = KeyText(OR1(KeyCol))
            Dim NR As DataRow = Nothing
            If NewRows.TryGetValue(K, NR) Then
                Seen.Add(K)
                For Each C As String In CopyCols
                    If Not Object.Equals(OR1(C), NR(C)) AndAlso Not DT.Columns(C).ReadOnly Then OR1(C) = NR(C)
                Next
            ElseIf String.IsNullOrEmpty(Cols) Then
                DT.Rows.Remove(OR1)
            End If
        Next
        If String.IsNullOrEmpty(Cols) Then
            For Each NR As DataRow In NewData.Rows
                Dim K As String = KeyText(NR(KeyCol))
                If Seen.Contains(K) Then Continue For
                Seen.Add(K)
                Dim AR As DataRow = DT.NewRow()
                For Each C As String In CopyCols
                    AR(C) = NR(C)
                Next
                DT.Rows.Add(AR)
            Next
        End If

        If CurKey IsNot Nothing AndAlso fg.Cols.Contains(KeyCol) Then
            Dim L As List(Of Integer) = cfg_Get_RowIndex(fg, KeyCol, CurKey)
            If L.Count > 0 Then fg.Row = L(0)
        End If
    End Sub

    Private Function KeyText(ByVal V As Object) As String
        If IsEmptyValue(V) Then Return ""
        If IsNumber(V) Then Return CDec(V).ToString(Globalization.CultureInfo.InvariantCulture)
        Return CStr(V)
    End Function

    ''' <summary>
    ''' Adds a grand-total row below the data with the sum of each listed column, captioned 合计.
    ''' With Clear_Before the grid's earlier total rows are removed first.
    ''' </summary>
    Public Sub Basic_SubTotalSum(ByVal fg As C1FlexGrid, ByVal Cols As String, ByVal Clear_Before As Boolean)
        If Clear_Before Then fg.Subtotal(AggregateEnum.Clear)
        For Each C As Column In GridCols(fg, Cols)
            fg.Subtotal(AggregateEnum.Sum, -1, -1, C.Index, "合计")
        Next
    End Sub

#End Region

#Region " Values "

    Private Function IsEmptyValue(ByVal V As Object) As Boolean
        If V Is Nothing OrElse IsDBNull(V) Then Return True
        If TypeOf V Is String AndAlso CStr(V).Trim = "" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' True for a value of a numeric type, or text that reads as a number.
    ''' </summary>
    Private Function IsNumber(ByVal V As Object) As Boolean
        If IsEmptyValue(V) Then Return False
        If TypeOf V Is Boolean OrElse TypeOf V Is Date OrElse TypeOf V Is Char Then Return False
        If TypeOf V Is String Then
            Dim D As Decimal
            Return Decimal.TryParse(CStr(V), Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, D)
        End If
        Return IsNumeric(V)
    End Function

    ''' <summary>
    ''' Equal non-empty values: numbers by value (an Integer equals the same Long or Decimal),
    ''' anything else by its text, case ignored.
    ''' </summary>
    Private Function SameValue(ByVal A As Object, ByVal B As Object) As Boolean
        If IsEmptyValue(A) OrElse IsEmptyValue(B) Then Return False
        If IsNumber(A) AndAlso IsNumber(B) AndAlso Not (TypeOf A Is String AndAlso TypeOf B Is String) Then
            Return CDec(A) = CDec(B)
        End If
        If TypeOf A Is Date AndAlso TypeOf B Is Date Then Return CDate(A) = CDate(B)
        Return String.Equals(CStr(A), CStr(B), StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The cell's text as the grid shows it.
    ''' </summary>
    Private Function CellText(ByVal fg As C1FlexGrid, ByVal R As Integer, ByVal C As Integer) As String
        Return fg.GetDataDisplay(R, C)
    End Function

#End Region

#Region " Excel "

    ''' <summary>
    ''' Asks where to save, then saves the grid there as an Excel workbook (see SaveExcel), with
    ''' SheetName as the sheet and the proposed file name.
    ''' </summary>
    Public Sub ExportExcel(ByVal fg As C1FlexGrid, ByVal SheetName As String, ByVal Flags As FileFlags)
        Using D As New SaveFileDialog
            D.Filter = "Excel文件|*.xls"
            D.FileName = SheetName & ".xls"
            If D.ShowDialog() <> DialogResult.OK Then Return
            SaveExcel(fg, D.FileName, SheetName, Flags)
        End Using
    End Sub

    ''' <summary>
    ''' Saves the grid as sheet SheetName of the Excel workbook FileName (.xls). When the file is
    ''' already a workbook, the sheet is added to it, or replaces the sheet of that name, so that
    ''' several grids can be saved into one file. Flags: IncludeFixedCells writes the fixed rows
    ''' and columns too (else the data rows only); IncludeColumnHeaders writes the column
    ''' captions when the fixed rows are left out; VisibleOnly skips hidden rows and columns;
    ''' ExcludeEmptyRows skips rows with no value; AsDisplayed writes the cells as the grid shows
    ''' them (through the column Format) instead of their values; IncludeMergedRanges,
    ''' SaveMergedRanges and LoadMergedRanges keep the grid's merged ranges.
    ''' </summary>
    Public Sub SaveExcel(ByVal fg As C1FlexGrid, ByVal FileName As String, ByVal SheetName As String, ByVal Flags As FileFlags)
        GridExcel.Save(fg, FileName, SheetName, Flags)
    End Sub

#End Region

End Module
