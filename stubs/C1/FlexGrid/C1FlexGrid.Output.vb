' Stand-in for the C1 FlexGrid control (C1.Win.C1FlexGrid.C1FlexGrid): printing, the grid as an
' image or XML, and sizing rows and columns to their contents.

Imports System.Drawing.Printing
Imports System.Xml

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGrid

        ''' <summary>An image of all visible rows and columns, unscrolled, without the selection.</summary>
        Public Function CreateImage() As Image
            EnsureLayout()
            Dim rowList As List(Of Integer) = Enumerable.Range(0, _rows.Count).Where(Function(r) _rowH(r) > 0).ToList()
            Dim colList As List(Of Integer) = Enumerable.Range(0, _cols.Count).Where(Function(c) _colW(c) > 0).ToList()
            Dim ys As New Dictionary(Of Integer, Integer)
            Dim xs As New Dictionary(Of Integer, Integer)
            Dim h As Integer = 0, w As Integer = 0
            For Each r As Integer In rowList
                ys(r) = h : h += _rowH(r)
            Next
            For Each c As Integer In colList
                xs(c) = w : w += _colW(c)
            Next
            Dim bmp As New Bitmap(Math.Max(1, w), Math.Max(1, h))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                Dim rectOf As Func(Of Integer, Integer, Rectangle) =
                    Function(r, c)
                        Dim yy As Integer = If(ys.ContainsKey(r), ys(r), NearestPos(ys, r))
                        Dim xx As Integer = If(xs.ContainsKey(c), xs(c), NearestPos(xs, c))
                        Return New Rectangle(xx, yy, _colW(c), _rowH(r))
                    End Function
                Dim drawn As New HashSet(Of Long)
                Dim all As New Rectangle(0, 0, bmp.Width, bmp.Height)
                g.SetClip(all)
                For Each r As Integer In rowList
                    For Each c As Integer In colList
                        Dim rg As CellRange = GetMergedRange(r, c)
                        If Not rg.IsSingleCell Then
                            Dim key As Long = CLng(rg.TopRow) * 100000L + rg.LeftCol
                            If drawn.Contains(key) Then Continue For
                            drawn.Add(key)
                            Dim ra As Rectangle = rectOf(rg.TopRow, rg.LeftCol)
                            Dim rb As Rectangle = rectOf(rg.BottomRow, rg.RightCol)
                            DrawCellOrOwner(g, rg.TopRow, rg.LeftCol, Rectangle.FromLTRB(ra.Left, ra.Top, Math.Max(ra.Left, rb.Right), Math.Max(ra.Top, rb.Bottom)), False)
                        Else
                            DrawCellOrOwner(g, r, c, rectOf(r, c), False)
                        End If
                    Next
                Next
            End Using
            Return bmp
        End Function

        Private Shared Function NearestPos(pos As Dictionary(Of Integer, Integer), index As Integer) As Integer
            Dim best As Integer = 0
            For Each kv As KeyValuePair(Of Integer, Integer) In pos
                If kv.Key <= index Then best = Math.Max(best, kv.Value)
            Next
            Return best
        End Function

        ''' <summary>
        ''' Prints the grid with PrintParameters.PrintDocument (title as the document name): through the
        ''' preview or print dialog when the flags ask, else straight to the printer.
        ''' </summary>
        Public Function PrintGrid(docName As String, flags As PrintGridFlags) As Boolean
            EndEditing(True)
            Dim doc As PrintDocument = _printer.PrintDocument
            doc.DocumentName = If(docName, "")
            _printer.Flags = flags
            If (flags And PrintGridFlags.ShowPreviewDialog) <> 0 Then
                Using dlg As New PrintPreviewDialog()
                    dlg.Document = doc
                    dlg.ShowDialog(FindForm())
                End Using
                Return True
            End If
            If (flags And PrintGridFlags.ShowPrintDialog) <> 0 Then
                Using dlg As New PrintDialog()
                    dlg.Document = doc
                    If dlg.ShowDialog(FindForm()) <> DialogResult.OK Then Return False
                End Using
            End If
            doc.Print()
            Return True
        End Function

        ''' <summary>Writes the grid (columns with name, caption and width; rows with their cell values) as XML.</summary>
        Public Sub WriteXml(fileName As String)
            ' The XML written here is this stub's own layout and holds only sizes, captions,
            ' visibility, cell text and merged ranges, unlike the library's WriteXml, which also
            ' saves the grid's styles and formats.
            Dim settings As New XmlWriterSettings() With {.Indent = True}
            Using w As XmlWriter = XmlWriter.Create(fileName, settings)
                w.WriteStartElement("Grid")
                w.WriteAttributeString("Rows", _rows.Count.ToString())
                w.WriteAttributeString("Cols", _cols.Count.ToString())
                w.WriteAttributeString("FixedRows", _rows.Fixed.ToString())
                w.WriteAttributeString("FixedCols", _cols.Fixed.ToString())
                w.WriteStartElement("Columns")
                For Each c As Column In _cols._list
                    w.WriteStartElement("Column")
                    w.WriteAttributeString("Index", c.Index.ToString())
                    w.WriteAttributeString("Name", c.Name)
                    w.WriteAttributeString("Caption", c.Caption)
                    w.WriteAttributeString("Width", c.Width.ToString())
                    w.WriteAttributeString("Visible", c.Visible.ToString())
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteStartElement("Cells")
                For r As Integer = 0 To _rows.Count - 1
                    w.WriteStartElement("Row")
                    w.WriteAttributeString("Index", r.ToString())
                    w.WriteAttributeString("Height", _rows(r).Height.ToString())
                    For c As Integer = 0 To _cols.Count - 1
                        Dim v As Object = GetData(r, c)
                        If v Is Nothing OrElse IsDBNull(v) Then Continue For
                        w.WriteStartElement("Cell")
                        w.WriteAttributeString("Col", c.ToString())
                        w.WriteString(v.ToString())
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteStartElement("MergedRanges")
                For Each mr As CellRange In _merged._list
                    w.WriteStartElement("Range")
                    w.WriteAttributeString("r1", mr.r1.ToString())
                    w.WriteAttributeString("c1", mr.c1.ToString())
                    w.WriteAttributeString("r2", mr.r2.ToString())
                    w.WriteAttributeString("c2", mr.c2.ToString())
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteEndElement()
            End Using
        End Sub

        Private Function MeasureCell(g As Graphics, r As Integer, c As Integer) As Size
            Dim text As String = GetDataDisplay(r, c)
            Dim back As Color, fore As Color, font As Font = Nothing
            ResolveStyle(r, c, back, fore, font)
            Dim sz As Size = If(text = "", Size.Empty, TextRenderer.MeasureText(g, text, font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPrefix))
            Dim ci As CellInfo = _rows._list(r).Cell(_cols._list(c), False)
            If ci IsNot Nothing AndAlso ci.Image IsNot Nothing Then sz.Width += ci.Image.Width + 2
            Return sz
        End Function

        ''' <summary>Widens or narrows every column to its widest cell.</summary>
        Public Sub AutoSizeCols()
            AutoSizeCols(0, 0, _rows.Count - 1, _cols.Count - 1, 0, AutoSizeFlags.None)
        End Sub

        ''' <summary>
        ''' Sizes columns col1..col2 to their widest cell in rows row1..row2 plus extraSpace pixels
        ''' (IgnoreHidden skips hidden rows and columns). Cells merged over several columns are not measured.
        ''' </summary>
        Public Sub AutoSizeCols(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer, extraSpace As Integer, flags As AutoSizeFlags)
            Dim ignoreHidden As Boolean = (flags And AutoSizeFlags.IgnoreHidden) <> 0
            Using g As Graphics = CreateGraphics()
                For c As Integer = Math.Max(0, col1) To Math.Min(col2, _cols.Count - 1)
                    Dim col As Column = _cols._list(c)
                    If ignoreHidden AndAlso Not col.Visible Then Continue For
                    Dim w As Integer = 0
                    For r As Integer = Math.Max(0, row1) To Math.Min(row2, _rows.Count - 1)
                        If ignoreHidden AndAlso Not _rows._list(r).Visible Then Continue For
                        Dim rg As CellRange = GetMergedRange(r, c)
                        If rg.LeftCol <> rg.RightCol Then Continue For
                        w = Math.Max(w, MeasureCell(g, r, c).Width)
                    Next
                    If w > 0 Then col.Width = w + 6 + extraSpace
                Next
            End Using
            LayoutChanged()
        End Sub

        ''' <summary>Sets the row's height to its tallest cell (several lines of text), no less than Rows.MinSize.</summary>
        Public Sub AutoSizeRow(row As Integer)
            Using g As Graphics = CreateGraphics()
                SizeRow(g, row)
            End Using
            LayoutChanged()
        End Sub

        Public Sub AutoSizeRows()
            Using g As Graphics = CreateGraphics()
                For r As Integer = 0 To _rows.Count - 1
                    SizeRow(g, r)
                Next
            End Using
            LayoutChanged()
        End Sub

        Private Sub SizeRow(g As Graphics, r As Integer)
            Dim h As Integer = 0
            For c As Integer = 0 To _cols.Count - 1
                If Not _cols._list(c).Visible Then Continue For
                h = Math.Max(h, MeasureCell(g, r, c).Height)
            Next
            _rows._list(r).Height = Math.Max(Math.Max(h + 4, _rows.MinSize), 1)
        End Sub

    End Class

End Namespace
