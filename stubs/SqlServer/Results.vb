' Stand-in for Microsoft SQL Server: a PostgreSQL result set written back as SQL Server's COLMETADATA and ROW
' tokens, with the TDS types that System.Data.SqlClient reads back as SQL Server's own.
Imports System.Data.SqlTypes
Imports System.Numerics
Imports Microsoft.SqlServer.Types
Imports Npgsql

''' <summary>The TDS type a result column goes out as.</summary>
Public Enum ColumnKind
    Int2
    Int4
    Int8
    Bit
    Real
    Float
    [Decimal]
    DateTime
    Time
    Guid
    Text
    Binary
    Hierarchy
End Enum

''' <summary>
''' One column of a result set: its name, its kind and, worked out from the rows, its length or scale.
''' </summary>
Public Class ResultColumn
    Public Name As String
    Public Kind As ColumnKind
    Public Precision As Integer = 38
    Public Scale As Integer = -1
    ''' <summary>True for nvarchar(max)/varbinary(max): a value longer than 8000 bytes (sent as PLP).</summary>
    Public IsMax As Boolean

    Private Shared ReadOnly Base1900 As New Date(1900, 1, 1)

    Public Sub New(name As String, pgType As String)
        Me.Name = name
        Dim t = pgType
        Dim facets = ""
        Dim p = t.IndexOf("("c)
        If p >= 0 Then
            facets = t.Substring(p + 1).TrimEnd(")"c)
            t = t.Substring(0, p).Trim()
        End If
        ' Types of extensions (ltree, citext) come with their schema: public.ltree.
        If t.Contains("."c) Then t = t.Substring(t.LastIndexOf("."c) + 1)
        If t.EndsWith("[]") Then
            Kind = ColumnKind.Text
            Return
        End If
        Select Case t
            Case "smallint" : Kind = ColumnKind.Int2
            Case "integer" : Kind = ColumnKind.Int4
            Case "bigint", "oid", "xid" : Kind = ColumnKind.Int8
            Case "boolean" : Kind = ColumnKind.Bit
            Case "real" : Kind = ColumnKind.Real
            Case "double precision" : Kind = ColumnKind.Float
            Case "numeric", "money"
                Kind = ColumnKind.Decimal
                If t = "money" Then Precision = 19 : Scale = 4
                If facets <> "" Then
                    Dim parts = facets.Split(","c)
                    Precision = Math.Max(1, Math.Min(38, CInt(parts(0))))
                    Scale = If(parts.Length > 1, Math.Min(Precision, CInt(parts(1))), 0)
                End If
            Case "timestamp without time zone", "timestamp with time zone", "date", "timestamp", "timestamptz"
                Kind = ColumnKind.DateTime
            Case "time without time zone", "time" : Kind = ColumnKind.Time
            Case "uuid" : Kind = ColumnKind.Guid
            Case "bytea" : Kind = ColumnKind.Binary
            Case "ltree" : Kind = ColumnKind.Hierarchy
            Case Else : Kind = ColumnKind.Text
        End Select
    End Sub

    ''' <summary>Reads the value of this column in the current row (DBNull as Nothing).</summary>
    Public Function Fetch(rdr As NpgsqlDataReader, i As Integer) As Object
        If rdr.IsDBNull(i) Then Return Nothing
        Select Case Kind
            Case ColumnKind.Int2, ColumnKind.Int4, ColumnKind.Int8
                Return Convert.ToInt64(rdr.GetValue(i))
            Case ColumnKind.Bit
                Return rdr.GetBoolean(i)
            Case ColumnKind.Real, ColumnKind.Float
                Return Convert.ToDouble(rdr.GetValue(i))
            Case ColumnKind.Decimal
                Return rdr.GetDecimal(i)
            Case ColumnKind.DateTime
                Dim v = rdr.GetValue(i)
                If TypeOf v Is DateOnly Then Return CType(v, DateOnly).ToDateTime(TimeOnly.MinValue)
                If TypeOf v Is DateTimeOffset Then Return CType(v, DateTimeOffset).LocalDateTime
                Dim d = CDate(v)
                If d.Kind = DateTimeKind.Utc Then d = d.ToLocalTime()
                Return d
            Case ColumnKind.Time
                Dim v = rdr.GetValue(i)
                If TypeOf v Is TimeOnly Then Return CType(v, TimeOnly).ToTimeSpan()
                Return CType(v, TimeSpan)
            Case ColumnKind.Guid
                Return rdr.GetGuid(i)
            Case ColumnKind.Binary
                Return CType(rdr.GetValue(i), Byte())
            Case ColumnKind.Hierarchy
                Return HierarchyBytes(rdr.GetFieldValue(Of String)(i))
            Case Else
                Dim v As Object
                Try
                    v = rdr.GetValue(i)
                Catch ex As Exception
                    v = rdr.GetFieldValue(Of String)(i)
                End Try
                If TypeOf v Is String Then Return v
                If TypeOf v Is Char Then Return v.ToString()
                If TypeOf v Is Array Then Return "{" & String.Join(",", CType(v, Array).Cast(Of Object)().Select(Function(x) Convert.ToString(x, Globalization.CultureInfo.InvariantCulture))) & "}"
                Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
        End Select
    End Function

    ''' <summary>A path in ltree form (1.3) as hierarchyid /1/3/ in SqlHierarchyId's binary form.</summary>
    Public Shared Function HierarchyBytes(path As String) As Byte()
        Dim text = If(path = "", "/", "/" & path.Replace("."c, "/"c) & "/")
        Dim h = SqlHierarchyId.Parse(New SqlString(text))
        Using ms As New MemoryStream
            Using bw As New BinaryWriter(ms)
                h.Write(bw)
            End Using
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>Works out what only the rows tell: the length form of text and bytes, the scale of a bare numeric.</summary>
    Public Sub Settle(rows As List(Of Object()), i As Integer)
        Select Case Kind
            Case ColumnKind.Text
                ' The nvarchar length comes from the rows that were read, not from the column's
                ' declared type. The column is sent as nvarchar(4000), or as nvarchar(max) once
                ' any value is longer than 4000 characters. SQL Server reports the declared length
                ' instead.
                IsMax = rows.Any(Function(r) r(i) IsNot Nothing AndAlso CStr(r(i)).Length > 4000)
            Case ColumnKind.Binary, ColumnKind.Hierarchy
                ' Binary and hierarchy columns also go out as varbinary(8000) or varbinary(max),
                ' depending on the longest value read. A hierarchy column is therefore sent as
                ' varbinary, not as SQL Server's hierarchyid UDT.
                IsMax = rows.Any(Function(r) r(i) IsNot Nothing AndAlso CType(r(i), Byte()).Length > 8000)
            Case ColumnKind.Decimal
                ' A numeric without a declared scale is announced as decimal(38, s). Here s is the
                ' largest scale among the values read, and 0 when no row has a value, so the
                ' declared type can change from one result to the next. SQL Server takes it from
                ' the column definition.
                If Scale < 0 Then
                    Scale = 0
                    For Each r In rows
                        If r(i) IsNot Nothing Then Scale = Math.Max(Scale, (Decimal.GetBits(CDec(r(i)))(3) >> 16) And &HFF)
                    Next
                    Precision = 38
                End If
        End Select
    End Sub

    Private ReadOnly Property DecimalSize As Integer
        Get
            If Precision <= 9 Then Return 5
            If Precision <= 19 Then Return 9
            If Precision <= 28 Then Return 13
            Return 17
        End Get
    End Property

    ''' <summary>TYPE_INFO of the column in COLMETADATA.</summary>
    Public Sub WriteTypeInfo(w As TokenWriter)
        Select Case Kind
            Case ColumnKind.Int2 : w.WriteByte(&H26) : w.WriteByte(2)
            Case ColumnKind.Int4 : w.WriteByte(&H26) : w.WriteByte(4)
            Case ColumnKind.Int8 : w.WriteByte(&H26) : w.WriteByte(8)
            Case ColumnKind.Bit : w.WriteByte(&H68) : w.WriteByte(1)
            Case ColumnKind.Real : w.WriteByte(&H6D) : w.WriteByte(4)
            Case ColumnKind.Float : w.WriteByte(&H6D) : w.WriteByte(8)
            Case ColumnKind.Decimal
                w.WriteByte(&H6A) : w.WriteByte(DecimalSize) : w.WriteByte(Precision) : w.WriteByte(Scale)
            Case ColumnKind.DateTime : w.WriteByte(&H6F) : w.WriteByte(8)
            Case ColumnKind.Time : w.WriteByte(&H29) : w.WriteByte(7)
            Case ColumnKind.Guid : w.WriteByte(&H24) : w.WriteByte(16)
            Case ColumnKind.Text
                w.WriteByte(&HE7) : w.WriteUShort(If(IsMax, &HFFFF, 8000)) : w.WriteBytes(Collation)
            Case ColumnKind.Binary, ColumnKind.Hierarchy
                w.WriteByte(&HA5) : w.WriteUShort(If(IsMax, &HFFFF, 8000))
        End Select
    End Sub

    ''' <summary>The value of the column in a ROW token.</summary>
    Public Sub WriteValue(w As TokenWriter, v As Object)
        Select Case Kind
            Case ColumnKind.Text, ColumnKind.Binary, ColumnKind.Hierarchy
                Dim b As Byte() = Nothing
                If v IsNot Nothing Then b = If(Kind = ColumnKind.Text, Encoding.Unicode.GetBytes(CStr(v)), CType(v, Byte()))
                If IsMax Then
                    If b Is Nothing Then
                        w.WriteLong(-1)
                    Else
                        w.WriteLong(b.Length)
                        If b.Length > 0 Then
                            w.WriteInt(b.Length)
                            w.WriteBytes(b)
                        End If
                        w.WriteInt(0)
                    End If
                ElseIf b Is Nothing Then
                    w.WriteUShort(&HFFFF)
                Else
                    w.WriteUShort(b.Length)
                    w.WriteBytes(b)
                End If
                Return
        End Select
        If v Is Nothing Then
            w.WriteByte(0)
            Return
        End If
        Select Case Kind
            Case ColumnKind.Int2, ColumnKind.Int4, ColumnKind.Int8
                Dim size = If(Kind = ColumnKind.Int2, 2, If(Kind = ColumnKind.Int4, 4, 8))
                Dim bytes = BitConverter.GetBytes(CLng(v))
                w.WriteByte(size)
                For k = 0 To size - 1
                    w.WriteByte(bytes(k))
                Next
            Case ColumnKind.Bit
                w.WriteByte(1) : w.WriteByte(If(CBool(v), 1, 0))
            Case ColumnKind.Real
                w.WriteByte(4) : w.WriteBytes(BitConverter.GetBytes(CSng(v)))
            Case ColumnKind.Float
                w.WriteByte(8) : w.WriteBytes(BitConverter.GetBytes(CDbl(v)))
            Case ColumnKind.Decimal
                WriteDecimal(w, CDec(v))
            Case ColumnKind.DateTime
                Dim d = CDate(v)
                ' No range check is made here. A date before 1753, which SQL Server's datetime
                ' cannot hold, still goes out, as a negative day count.
                Dim days = CInt((d.Date - Base1900).TotalDays)
                Dim ticks = CLng(Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                If ticks >= 300L * 86400 Then
                    days += 1
                    ticks = 0
                End If
                w.WriteByte(8) : w.WriteInt(days) : w.WriteUInt(CUInt(ticks))
            Case ColumnKind.Time
                Dim units = BitConverter.GetBytes(CType(v, TimeSpan).Ticks)
                w.WriteByte(5)
                For k = 0 To 4
                    w.WriteByte(units(k))
                Next
            Case ColumnKind.Guid
                w.WriteByte(16) : w.WriteBytes(CType(v, Guid).ToByteArray())
        End Select
    End Sub

    Private Sub WriteDecimal(w As TokenWriter, d As Decimal)
        Dim bits = Decimal.GetBits(d)
        Dim valueScale = (bits(3) >> 16) And &HFF
        Dim negative = (bits(3) And &H80000000) <> 0
        Dim mag = (New BigInteger(bits(2) And &HFFFFFFFFL) << 64) Or (New BigInteger(bits(1) And &HFFFFFFFFL) << 32) Or New BigInteger(bits(0) And &HFFFFFFFFL)
        If valueScale < Scale Then
            mag *= BigInteger.Pow(10, Scale - valueScale)
        ElseIf valueScale > Scale Then
            Dim div = BigInteger.Pow(10, valueScale - Scale)
            Dim remainder As BigInteger
            mag = BigInteger.DivRem(mag, div, remainder)
            If remainder * 2 >= div Then mag += 1
        End If
        Dim size = DecimalSize
        Dim raw = mag.ToByteArray()
        w.WriteByte(size)
        w.WriteByte(If(negative AndAlso Not mag.IsZero, 0, 1))
        For k = 0 To size - 2
            w.WriteByte(If(k < raw.Length, raw(k), CByte(0)))
        Next
    End Sub
End Class

''' <summary>
''' A result set read whole from PostgreSQL, so that lengths and scales are known before COLMETADATA goes out.
''' </summary>
Public Class ResultSet
    Public Columns As New List(Of ResultColumn)
    Public Rows As New List(Of Object())

    Public Shared Function Read(rdr As NpgsqlDataReader, words As Dictionary(Of String, String)) As ResultSet
        Dim rs As New ResultSet
        Dim n = rdr.FieldCount
        For i = 0 To n - 1
            rs.Columns.Add(New ResultColumn(Names.Restore(rdr.GetName(i), words), rdr.GetDataTypeName(i)))
        Next
        While rdr.Read()
            Dim values(n - 1) As Object
            For i = 0 To n - 1
                values(i) = rs.Columns(i).Fetch(rdr, i)
            Next
            rs.Rows.Add(values)
        End While
        For i = 0 To n - 1
            rs.Columns(i).Settle(rs.Rows, i)
        Next
        Return rs
    End Function

    ''' <summary>COLMETADATA and one ROW token per row.</summary>
    Public Sub Write(w As TokenWriter)
        w.WriteByte(TK_COLMETADATA)
        w.WriteUShort(Columns.Count)
        For Each c In Columns
            ' Every column is sent with user type 0 and the same fixed flag word. Nullability and
            ' identity are therefore not reported per column, as SQL Server reports them.
            w.WriteUInt(0)
            w.WriteUShort(&H9)
            c.WriteTypeInfo(w)
            w.WriteBVarchar(If(c.Name.Length > 128, c.Name.Substring(0, 128), c.Name))
        Next
        For Each r In Rows
            w.WriteByte(TK_ROW)
            For i = 0 To Columns.Count - 1
                Columns(i).WriteValue(w, r(i))
            Next
        Next
    End Sub
End Class
