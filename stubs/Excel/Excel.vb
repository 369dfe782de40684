' Stand-in for Microsoft.Office.Interop.Excel (Excel can't run here). Only the Application,
' Workbooks, Workbook, Sheets, Worksheet and Range members that the sale report export
' (frmSO's Export_Sale_Report_Excel and the sheet writers it calls) calls. A workbook is opened
' from its template with NPOI, the cells, merges, wrap and number formats are written into it,
' and it is written out as a real .xls file when the application is made visible (where Excel
' would show it to the user).
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' The Excel application. CreateObject("Excel.Application") finds it by its ProgId.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        Private ReadOnly mWorkbooks As Workbooks
        Private mVisible As Boolean
        Private mSelection As Object

        Public Sub New()
            mWorkbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return mWorkbooks
            End Get
        End Property

        ''' <summary>
        ''' Whether Excel would ask before merging cells that hold values; nothing is asked here.
        ''' </summary>
        Public Property DisplayAlerts As Boolean = True

        ''' <summary>
        ''' The range last selected with Range.Select.
        ''' </summary>
        Public ReadOnly Property Selection As Object
            Get
                Return mSelection
            End Get
        End Property

        Friend Sub SetSelection(r As Range)
            mSelection = r
        End Sub

        ''' <summary>
        ''' Making the application visible hands the open workbooks to the user: each one is
        ''' written to its file (Workbook.FullName).
        ''' </summary>
        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(value As Boolean)
                mVisible = value
                If value Then
                    For Each wb As Workbook In mWorkbooks.Items
                        wb.WriteFile()
                    Next
                End If
            End Set
        End Property
        ''' <summary>
        ''' Quitting closes the open workbooks without writing them.
        ''' </summary>
        Public Sub Quit()
            mWorkbooks.Items.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' The open workbooks of an application.
    ''' </summary>
    Public Class Workbooks
        Private ReadOnly mApp As Application
        Friend ReadOnly Items As New List(Of Workbook)

        Friend Sub New(app As Application)
            mApp = app
        End Sub

        ''' <summary>
        ''' Opens a new workbook from the template file, or an empty one with Sheet1 when no
        ''' template is given. The template itself is left unchanged.
        ''' </summary>
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            Dim book As IWorkbook
            Dim baseName As String = "Book"
            If Template Is Nothing OrElse TypeOf Template Is System.Reflection.Missing Then
                book = New HSSFWorkbook()
                book.CreateSheet("Sheet1")
            Else
                Dim path As String = LocalPath(CStr(Template))
                Using fs As New FileStream(path, FileMode.Open, FileAccess.Read)
                    book = New HSSFWorkbook(fs)
                End Using
                baseName = System.IO.Path.GetFileNameWithoutExtension(path)
            End If
            Dim wb As New Workbook(mApp, book, NewFileName(baseName))
            Items.Add(wb)
            Return wb
        End Function

        ''' <summary>
        ''' The path as given, or with its backslashes turned into this system's separator when
        ''' the given one does not exist.
        ''' </summary>
        Private Shared Function LocalPath(p As String) As String
            If File.Exists(p) Then Return p
            Dim q As String = p.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
            If File.Exists(q) Then Return q
            Throw New FileNotFoundException("Template not found", p)
        End Function

        ''' <summary>
        ''' Like Excel, a workbook made from template "X" is named X1, X2, ...; it is written to
        ''' the temporary folder.
        ''' </summary>
        Private Shared Function NewFileName(baseName As String) As String
            Dim n As Integer = 1
            Do
                Dim f As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), baseName & n & ".xls")
                If Not File.Exists(f) Then Return f
                n += 1
            Loop
        End Function
    End Class

    ''' <summary>
    ''' A workbook held in memory until it is written to FullName.
    ''' </summary>
    Public Class Workbook
        Private ReadOnly mApp As Application
        Friend ReadOnly Book As IWorkbook
        Private ReadOnly mSheets As Sheets
        Private ReadOnly mStyles As New Dictionary(Of String, ICellStyle)

        Friend Sub New(app As Application, book As IWorkbook, fileName As String)
            mApp = app
            Me.Book = book
            FullName = fileName
            mSheets = New Sheets(Me)
        End Sub

        Friend ReadOnly Property Application As Application
            Get
                Return mApp
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return mSheets
            End Get
        End Property

        ''' <summary>
        ''' The file the workbook is written to (see Workbooks.Add).
        ''' </summary>
        Friend ReadOnly Property FullName As String

        Friend Sub WriteFile()
            Using fs As New FileStream(FullName, FileMode.Create, FileAccess.Write)
                Book.Write(fs)
            End Using
        End Sub

        ''' <summary>
        ''' A cell style like the given one with wrap text and/or a number format changed; equal
        ''' requests share one style, since a workbook holds a limited number of them.
        ''' </summary>
        Friend Function DerivedStyle(baseStyle As ICellStyle, wrap As Boolean?, format As String) As ICellStyle
            Dim key As String = baseStyle.Index & "|" & If(wrap.HasValue, wrap.Value.ToString, "") & "|" & format
            Dim st As ICellStyle = Nothing
            If mStyles.TryGetValue(key, st) Then Return st
            st = Book.CreateCellStyle()
            st.CloneStyleFrom(baseStyle)
            If wrap.HasValue Then st.WrapText = wrap.Value
            If format IsNot Nothing Then st.DataFormat = Book.CreateDataFormat().GetFormat(format)
            mStyles.Add(key, st)
            Return st
        End Function
    End Class

    ''' <summary>
    ''' The sheets of a workbook, by name or by 1-based position.
    ''' </summary>
    Public Class Sheets
        Private ReadOnly mBook As Workbook

        Friend Sub New(book As Workbook)
            mBook = book
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Dim s As ISheet
                If TypeOf Index Is String Then
                    s = mBook.Book.GetSheet(CStr(Index))
                Else
                    s = mBook.Book.GetSheetAt(CInt(Index) - 1)
                End If
                If s Is Nothing Then Throw New ArgumentException("No sheet " & CStr(Index))
                Return New Worksheet(mBook, s)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A sheet of a workbook.
    ''' </summary>
    Public Class Worksheet
        Friend ReadOnly Book As Workbook
        Friend ReadOnly Sheet As ISheet

        Friend Sub New(book As Workbook, sheet As ISheet)
            Me.Book = book
            Me.Sheet = sheet
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Book.Application
            End Get
        End Property

        ''' <summary>
        ''' All the cells of the sheet; Cells(row, col) is one cell (1-based).
        ''' </summary>
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 0, 0, 65535, 255)
            End Get
        End Property

        ''' <summary>
        ''' The range given in A1 notation ("A5:C14", "B2").
        ''' </summary>
        Public ReadOnly Property Range(Cell1 As String) As Range
            Get
                Return Parse(Cell1)
            End Get
        End Property

        Private Function Parse(address As String) As Range
            Dim parts() As String = address.Replace("$", "").Split(":"c)
            Dim c1 As New CellReference(parts(0).Trim)
            Dim c2 As CellReference = If(parts.Length > 1, New CellReference(parts(1).Trim), c1)
            Return New Range(Me, Math.Min(c1.Row, c2.Row), Math.Min(c1.Col, c2.Col), Math.Max(c1.Row, c2.Row), Math.Max(c1.Col, c2.Col))
        End Function
    End Class

    ''' <summary>
    ''' A rectangle of cells of a sheet (0-based bounds kept inside).
    ''' </summary>
    Public Class Range
        Private ReadOnly mSheet As Worksheet
        Friend ReadOnly R1 As Integer, C1 As Integer, R2 As Integer, C2 As Integer

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            mSheet = sheet
            Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2
        End Sub

        ''' <summary>
        ''' The cell at (RowIndex, ColumnIndex), 1-based from the range's top-left cell. Setting
        ''' it writes that cell's value.
        ''' </summary>
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Return CellAt(RowIndex, ColumnIndex)
            End Get
            Set(value As Object)
                Dim r As Range = CellAt(RowIndex, ColumnIndex)
                WriteCell(r.R1, r.C1, value)
            End Set
        End Property

        Private Function CellAt(RowIndex As Object, ColumnIndex As Object) As Range
            Dim ri As Integer = CInt(RowIndex) - 1
            Dim ci As Integer = If(ColumnIndex Is Nothing OrElse TypeOf ColumnIndex Is System.Reflection.Missing, 0, CInt(ColumnIndex) - 1)
            Return New Range(mSheet, R1 + ri, C1 + ci, R1 + ri, C1 + ci)
        End Function

        ''' <summary>
        ''' Writes the range's cells: a 2-D array fills the range from its top-left cell, one
        ''' value fills every cell.
        ''' </summary>
        Public WriteOnly Property Value2 As Object
            Set(value As Object)
                If TypeOf value Is Array AndAlso DirectCast(value, Array).Rank = 2 Then
                    Dim a As Array = DirectCast(value, Array)
                    Dim lr As Integer = a.GetLowerBound(0), lc As Integer = a.GetLowerBound(1)
                    For i As Integer = 0 To Math.Min(a.GetLength(0), R2 - R1 + 1) - 1
                        For j As Integer = 0 To Math.Min(a.GetLength(1), C2 - C1 + 1) - 1
                            WriteCell(R1 + i, C1 + j, a.GetValue(lr + i, lc + j))
                        Next
                    Next
                Else
                    For i As Integer = R1 To R2
                        For j As Integer = C1 To C2
                            WriteCell(i, j, value)
                        Next
                    Next
                End If
            End Set
        End Property

        ''' <summary>
        ''' Makes this range the application's Selection.
        ''' </summary>
        Public Function [Select]() As Object
            mSheet.Application.SetSelection(Me)
            Return True
        End Function

        ''' <summary>
        ''' Merges the range into one cell. As in Excel, only the top-left value is kept.
        ''' </summary>
        Public Sub Merge()
            If R1 = R2 AndAlso C1 = C2 Then Return
            For i As Integer = R1 To R2
                For j As Integer = C1 To C2
                    If i <> R1 OrElse j <> C1 Then
                        Dim c As ICell = mSheet.Sheet.GetRow(i)?.GetCell(j)
                        If c IsNot Nothing Then c.SetBlank()
                    End If
                Next
            Next
            mSheet.Sheet.AddMergedRegion(New CellRangeAddress(R1, R2, C1, C2))
        End Sub

        Public WriteOnly Property WrapText As Object
            Set(value As Object)
                Dim w As Boolean = CBool(value)
                ForEachCell(Sub(c) c.CellStyle = mSheet.Book.DerivedStyle(c.CellStyle, w, Nothing))
            End Set
        End Property

        ''' <summary>
        ''' The number format of the range's cells, as written in the user's language.
        ''' </summary>
        Public WriteOnly Property NumberFormatLocal As Object
            Set(value As Object)
                Dim f As String = CStr(value)
                ForEachCell(Sub(c) c.CellStyle = mSheet.Book.DerivedStyle(c.CellStyle, Nothing, f))
            End Set
        End Property

        Private Sub ForEachCell(act As Action(Of ICell))
            For i As Integer = R1 To R2
                For j As Integer = C1 To C2
                    act(GetCell(i, j))
                Next
            Next
        End Sub

        Private Function GetCell(r As Integer, c As Integer) As ICell
            Dim row As IRow = mSheet.Sheet.GetRow(r)
            If row Is Nothing Then row = mSheet.Sheet.CreateRow(r)
            Dim cell As ICell = row.GetCell(c)
            If cell Is Nothing Then cell = row.CreateCell(c)
            Return cell
        End Function

        ''' <summary>
        ''' Numbers and dates are written as numbers, Booleans as Booleans, Nothing/DBNull leave
        ''' the cell empty, the rest as text.
        ''' </summary>
        Private Sub WriteCell(r As Integer, c As Integer, value As Object)
            Dim cell As ICell = GetCell(r, c)
            If value Is Nothing OrElse IsDBNull(value) Then
                cell.SetBlank()
            ElseIf TypeOf value Is Boolean Then
                cell.SetCellValue(CBool(value))
            ElseIf TypeOf value Is Date Then
                cell.SetCellValue(CDate(value))
                cell.CellStyle = mSheet.Book.DerivedStyle(cell.CellStyle, Nothing, "yyyy/m/d")
            ElseIf TypeOf value Is Byte OrElse TypeOf value Is Short OrElse TypeOf value Is Integer OrElse
                   TypeOf value Is Long OrElse TypeOf value Is Single OrElse TypeOf value Is Double OrElse
                   TypeOf value Is Decimal Then
                cell.SetCellValue(CDbl(value))
            Else
                cell.SetCellValue(CStr(value))
            End If
        End Sub
    End Class
End Namespace
