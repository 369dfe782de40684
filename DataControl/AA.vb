Imports System.Globalization

''' <summary>
''' DataGridView helpers and small utilities. Column lists are comma lists; names a grid does not
''' have are skipped.
''' </summary>
Public Module AA

#Region "Columns"

    ''' <summary>The grid's columns named in the comma list Cols (missing names skipped).</summary>
    Private Function ListedColumns(dgv As DataGridView, Cols As Object) As List(Of DataGridViewColumn)
        Dim L As New List(Of DataGridViewColumn)
        If dgv Is Nothing OrElse Cols Is Nothing Then Return L
        For Each n In DC.SplitList(CStr(Cols))
            If dgv.Columns.Contains(n) Then L.Add(dgv.Columns(n))
        Next
        Return L
    End Function

    ''' <summary>Display format (and right alignment) of the listed columns.</summary>
    Public Sub DV_Format_Columns(dgv As DataGridView, Cols As Object, Optional Format As String = "###,###,###,###,###,##0.##")
        For Each c In ListedColumns(dgv, Cols)
            c.DefaultCellStyle.Format = Format
            c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
    End Sub

    ''' <summary>Visible = flag for the listed columns (False, the default, hides them).</summary>
    Public Sub DV_Hide_Columns(dgv As DataGridView, Cols As Object, Optional Visible As Boolean = False)
        For Each c In ListedColumns(dgv, Cols)
            c.Visible = Visible
        Next
    End Sub

    ''' <summary>Hides each listed column whose cells are all empty, shows it otherwise.</summary>
    Public Sub DV_Hide_Columns_Empty(dgv As DataGridView, Cols As Object)
        For Each c In ListedColumns(dgv, Cols)
            Dim Has As Boolean = False
            For Each r As DataGridViewRow In dgv.Rows
                If r.IsNewRow Then Continue For
                Dim v = r.Cells(c.Index).Value
                If v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso CStr(v).Trim() <> "" Then
                    Has = True
                    Exit For
                End If
            Next
            c.Visible = Has
        Next
    End Sub

    ''' <summary>AutoSizeMode of the listed columns.</summary>
    Public Sub DV_Autosize_Columns(dgv As DataGridView, Cols As Object, Mode As DataGridViewAutoSizeColumnMode)
        For Each c In ListedColumns(dgv, Cols)
            c.AutoSizeMode = Mode
        Next
    End Sub

    ''' <summary>Every column read-only except the listed ones (the grid itself made editable, since a
    ''' read-only grid keeps every cell read-only whatever its column says).</summary>
    Public Sub DV_WriteOnly_Columns(dgv As DataGridView, Cols As Object)
        Dim W = ListedColumns(dgv, Cols)
        If W.Count > 0 Then dgv.ReadOnly = False
        For Each c As DataGridViewColumn In dgv.Columns
            c.ReadOnly = Not W.Contains(c)
        Next
    End Sub

    ''' <summary>ReadOnly = flag for the listed columns (True, the default, makes them read-only).</summary>
    Public Sub DV_ReadOnly_Columns(dgv As DataGridView, Cols As Object, Optional [ReadOnly] As Boolean = True)
        For Each c In ListedColumns(dgv, Cols)
            c.ReadOnly = [ReadOnly]
        Next
    End Sub

    ''' <summary>Width of the listed columns.</summary>
    Public Sub DV_Set_Width(dgv As DataGridView, Cols As String, Width As Integer)
        For Each c In ListedColumns(dgv, Cols)
            c.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            c.Width = Width
        Next
    End Sub

    ''' <summary>The listed columns keep the row order (not sortable).</summary>
    Public Sub DV_Set_SortMode(dgv As DataGridView, Cols As String)
        For Each c In ListedColumns(dgv, Cols)
            c.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
    End Sub

    ''' <summary>Binds Source to dgv; then hides HideCols and formats FormatCols when given.</summary>
    Public Sub DV_Set_DataSource(dgv As DataGridView, Source As Object, Optional HideCols As String = "", Optional FormatCols As String = "")
        dgv.DataSource = Source
        If HideCols <> "" Then DV_Hide_Columns(dgv, HideCols)
        If FormatCols <> "" Then DV_Format_Columns(dgv, FormatCols)
    End Sub

    ''' <summary>Highlights rows whose 版本 (version) differs from 最新版本 (latest version).</summary>
    Public Sub DV_Mark_Version_Latest(dgv As DataGridView)
        If Not dgv.Columns.Contains("版本") OrElse Not dgv.Columns.Contains("最新版本") Then Return
        For Each r As DataGridViewRow In dgv.Rows
            If r.IsNewRow Then Continue For
            Dim v = DC.NotNull(r.Cells("版本").Value)
            Dim l = DC.NotNull(r.Cells("最新版本").Value)
            r.DefaultCellStyle.BackColor = If(v <> l, Color.LightPink, dgv.DefaultCellStyle.BackColor)
        Next
    End Sub

#End Region

#Region "Rows and cells"

    ''' <summary>Raises Handler for the current cell again, as if the row had been entered.</summary>
    Public Sub DV_ReEnterCurrentRow(dgv As DataGridView, Handler As DataGridViewCellEventHandler)
        If dgv.CurrentCell Is Nothing OrElse Handler Is Nothing Then Return
        Handler(dgv, New DataGridViewCellEventArgs(dgv.CurrentCell.ColumnIndex, dgv.CurrentCell.RowIndex))
    End Sub

    ''' <summary>Removes the bound row under the current row from its table.</summary>
    Public Sub dgv_Remove_CurrentRow(dgv As DataGridView)
        If dgv.CurrentRow Is Nothing OrElse dgv.CurrentRow.IsNewRow Then Return
        Dim drv = TryCast(dgv.CurrentRow.DataBoundItem, DataRowView)
        If drv IsNot Nothing Then
            Dim dr As DataRow = drv.Row
            dr.Table.Rows.Remove(dr)
        ElseIf dgv.DataSource Is Nothing Then
            dgv.Rows.Remove(dgv.CurrentRow)
        End If
    End Sub

    ''' <summary>Col of the current row as Long, or DefaultValue when there is none or it is null.</summary>
    Public Function dgv_CurrentRow_ID(dgv As DataGridView, Col As String, DefaultValue As Long) As Long
        If dgv Is Nothing OrElse dgv.CurrentRow Is Nothing OrElse Not dgv.Columns.Contains(Col) Then Return DefaultValue
        Dim v = dgv.CurrentRow.Cells(Col).Value
        If v Is Nothing OrElse IsDBNull(v) Then Return DefaultValue
        Return CLng(v)
    End Function

    ''' <summary>The rows holding a selected cell, in grid order.</summary>
    Private Function SelectedRows(dgv As DataGridView) As List(Of DataGridViewRow)
        Dim S As New HashSet(Of Integer)
        For Each c As DataGridViewCell In dgv.SelectedCells
            S.Add(c.RowIndex)
        Next
        For Each r As DataGridViewRow In dgv.SelectedRows
            S.Add(r.Index)
        Next
        Return S.OrderBy(Function(i) i).Select(Function(i) dgv.Rows(i)).Where(Function(r) Not r.IsNewRow).ToList()
    End Function

    ''' <summary>Distinct Col values (as Long) of the selected rows.</summary>
    Public Function dgv_Get_Selected_ID_List(dgv As DataGridView, Col As String) As List(Of Long)
        Dim L As New List(Of Long)
        If Not dgv.Columns.Contains(Col) Then Return L
        For Each r In SelectedRows(dgv)
            Dim v = r.Cells(Col).Value
            If v Is Nothing OrElse IsDBNull(v) Then Continue For
            Dim id As Long = CLng(v)
            If Not L.Contains(id) Then L.Add(id)
        Next
        Return L
    End Function

    ''' <summary>The bound DataRows of the selected rows.</summary>
    Public Function dgv_Get_Selected_DataRows_List(dgv As DataGridView) As List(Of DataRow)
        Dim L As New List(Of DataRow)
        For Each r In SelectedRows(dgv)
            Dim drv = TryCast(r.DataBoundItem, DataRowView)
            If drv IsNot Nothing Then L.Add(drv.Row)
        Next
        Return L
    End Function

    ''' <summary>Sum of the numeric selected cells.</summary>
    Public Function DV_SelectedCell_Sum(dgv As DataGridView) As Double
        Dim S As Double = 0
        For Each c As DataGridViewCell In dgv.SelectedCells
            Dim d As Double
            If CellNumber(c.Value, d) Then S += d
        Next
        Return S
    End Function

    ''' <summary>"Count: n  Sum: s" of the numeric selected cells.</summary>
    Public Function DV_SelectedCell_Sum_String(dgv As DataGridView) As String
        Dim n As Integer = 0
        Dim S As Decimal = 0
        For Each c As DataGridViewCell In dgv.SelectedCells
            Dim d As Double
            If CellNumber(c.Value, d) Then
                n += 1
                S += CDec(d)
            End If
        Next
        Return "计数:" & n & "  求和:" & S.ToString("###,###,###,###,##0.####")
    End Function

    Private Function CellNumber(V As Object, ByRef D As Double) As Boolean
        If V Is Nothing OrElse IsDBNull(V) OrElse TypeOf V Is Boolean OrElse TypeOf V Is Date Then Return False
        Return Double.TryParse(CStr(V), NumberStyles.Any, CultureInfo.CurrentCulture, D)
    End Function

#End Region

#Region "Painting"

    ''' <summary>Fills the cell area with its background before custom painting.</summary>
    Public Sub Paint_Wipe_Cell(e As DataGridViewCellPaintingEventArgs)
        Dim back As Color = e.CellStyle.BackColor
        If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then back = e.CellStyle.SelectionBackColor
        Using b As New SolidBrush(back)
            e.Graphics.FillRectangle(b, e.CellBounds)
        End Using
        e.Paint(e.CellBounds, DataGridViewPaintParts.Border)
    End Sub

    ''' <summary>Draws Text in the cell with the colour and alignment given.</summary>
    Public Sub Paint_DataGridView_Text(Text As Object, e As DataGridViewCellPaintingEventArgs, Color As Color, HAlign As StringAlignment, VAlign As StringAlignment)
        Using b As New SolidBrush(Color)
            Using sf As New StringFormat()
                sf.Alignment = HAlign
                sf.LineAlignment = VAlign
                e.Graphics.DrawString(DC.NotNull(Text), e.CellStyle.Font, b, e.CellBounds, sf)
            End Using
        End Using
    End Sub

#End Region

#Region "Other helpers"

    Private mLastShow As Date = Date.MinValue

    ''' <summary>Writes Tag with the time and the milliseconds since the previous call to the debug output.</summary>
    Public Sub Debug_ShowTime(Tag As Object)
        Dim n As Date = Now
        Dim ms As Double = If(mLastShow = Date.MinValue, 0, (n - mLastShow).TotalMilliseconds)
        mLastShow = n
        Debug.WriteLine(n.ToString("HH:mm:ss.fff") & " +" & ms.ToString("0") & "ms " & DC.NotNull(Tag))
    End Sub

    ''' <summary>Excel column letters of 1-based column N (1 = A, 27 = AA).</summary>
    Public Function Excel_Col_N_Char(N As Integer) As String
        Dim s As String = ""
        While N > 0
            Dim m As Integer = (N - 1) Mod 26
            s = ChrW(AscW("A"c) + m) & s
            N = (N - 1) \ 26
        End While
        Return s
    End Function

    ''' <summary>Compact date text used as a sheet record number (yyyyMMdd).</summary>
    Public Function DateToString(D As Date) As String
        Return D.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Image from a varbinary cell.</summary>
    Public Function ImageFromBytes(Data As Object) As Image
        Dim b As Byte() = DirectCast(Data, Byte())
        Using ms As New IO.MemoryStream(b)
            ' A copy, so the image does not depend on the stream after it is closed.
            Return New Bitmap(Image.FromStream(ms))
        End Using
    End Function

    ''' <summary>Colour of a stored name ("Red") or ARGB number.</summary>
    Public Function Color_From_Name(Name As Object) As Color
        Dim s As String = DC.NotNull(Name).Trim()
        Dim n As Integer
        If Integer.TryParse(s, n) Then Return Color.FromArgb(n)
        Return Color.FromName(s)
    End Function

    ''' <summary>HR_ID of the person with this name; 0 when there is none. Flag is accepted and changes nothing.</summary>
    Public Function HR_Convert_Name_To_ID(Name As String, Flag As Boolean) As Long
        Dim P As New List(Of SqlParameter) From {New SqlParameter("@Name", If(Name, ""))}
        Dim dt = DC.RunTableMain("Select Top 1 HR_ID From HR Where HR_Name=@Name Order By HR_ID", Nothing, P)
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return 0
        Return CLng(dt.Rows(0)(0))
    End Function

    ''' <summary>Name of the person with this HR_ID; "" when unknown.</summary>
    Public Function HR_Convert_ID_To_Name(ID As Object) As String
        If ID Is Nothing OrElse IsDBNull(ID) Then Return ""
        Dim P As New List(Of SqlParameter) From {New SqlParameter("@ID", CLng(ID))}
        Dim dt = DC.RunTableMain("Select HR_Name From HR Where HR_ID=@ID", Nothing, P)
        If dt.Rows.Count = 0 Then Return ""
        Return DC.NotNull(dt.Rows(0)(0))
    End Function

    ''' <summary>Size text in MB, e.g. "12.34MB".</summary>
    Public Function Get_MB(Bytes As Long) As String
        Return (Bytes / 1048576.0).ToString("0.00", CultureInfo.InvariantCulture) & "MB"
    End Function

#End Region

End Module
