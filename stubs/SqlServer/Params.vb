' Stand-in for Microsoft SQL Server: the parameters of an RPC request (sp_executesql), read from their TDS
' types and handed to Npgsql.
Imports System.Numerics
Imports Npgsql
Imports NpgsqlTypes

''' <summary>
''' One RPC parameter: its name, its value (Nothing for NULL) and the PostgreSQL type it goes as.
''' Strings go as "unknown", so that PostgreSQL gives them the type of what they meet, as it does a literal.
''' </summary>
Public Class RpcParam
    Public Name As String
    Public Value As Object
    Public DbType As NpgsqlDbType = NpgsqlDbType.Unknown

    Private Shared ReadOnly Base1900 As New Date(1900, 1, 1)

    Public Function ToNpgsql() As NpgsqlParameter
        Dim p As New NpgsqlParameter(Name.TrimStart("@"c), DbType)
        p.Value = If(Value, DBNull.Value)
        Return p
    End Function

    ''' <summary>Reads name, status, TYPE_INFO and value.</summary>
    Public Shared Function Read(r As PayloadReader) As RpcParam
        Dim p As New RpcParam
        p.Name = r.ReadBVarchar()
        ' The status byte is read and dropped, so a parameter flagged as output is kept as input
        ' only. SQL Server returns output parameters to the caller.
        r.ReadByte()
        Dim type = r.ReadByte()
        Dim data As Byte() = Nothing
        Dim scale = 0
        Select Case type
            Case &H1F
                data = Nothing
            Case &H30, &H32
                data = r.ReadBytes(1)
            Case &H34
                data = r.ReadBytes(2)
            Case &H38, &H3B, &H3A, &H7A
                data = r.ReadBytes(4)
            Case &H7F, &H3E, &H3D, &H3C
                data = r.ReadBytes(8)
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24
                r.ReadByte()
                data = ReadByteLen(r)
            Case &H6A, &H6C, &H37, &H3F
                r.ReadByte()
                r.ReadByte()
                scale = r.ReadByte()
                data = ReadByteLen(r)
            Case &H28
                data = ReadByteLen(r)
            Case &H29, &H2A, &H2B
                scale = r.ReadByte()
                data = ReadByteLen(r)
            Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF
                Dim maxLen = r.ReadUShort()
                If type = &HA7 OrElse type = &HAF OrElse type = &HE7 OrElse type = &HEF Then r.ReadBytes(5)
                If maxLen = &HFFFF Then
                    data = r.ReadPlp()
                Else
                    Dim len = r.ReadUShort()
                    If len <> &HFFFF Then data = r.ReadBytes(len)
                End If
            Case &H22, &H23, &H63
                r.ReadInt()
                If type <> &H22 Then r.ReadBytes(5)
                Dim len = r.ReadInt()
                If len <> -1 Then data = r.ReadBytes(len)
            Case &HF1
                If r.ReadByte() <> 0 Then
                    r.ReadBVarchar()
                    r.ReadBVarchar()
                    r.ReadUnicode(r.ReadUShort())
                End If
                data = r.ReadPlp()
            Case Else
                Throw New InvalidDataException("TDS type 0x" & type.ToString("X2") & " of parameter " & p.Name & " is not taken")
        End Select
        p.SetValue(type, data, scale)
        Return p
    End Function

    Private Shared Function ReadByteLen(r As PayloadReader) As Byte()
        Dim len = r.ReadByte()
        If len = 0 Then Return Nothing
        Return r.ReadBytes(len)
    End Function

    Private Sub SetValue(type As Integer, d As Byte(), scale As Integer)
        Select Case type
            Case &H30, &H34, &H38, &H7F, &H26
                If d IsNot Nothing Then
                    Select Case d.Length
                        Case 1 : Value = CShort(d(0))
                        Case 2 : Value = BitConverter.ToInt16(d, 0)
                        Case 4 : Value = BitConverter.ToInt32(d, 0)
                        Case Else : Value = BitConverter.ToInt64(d, 0)
                    End Select
                End If
                ' When the value is NULL, the parameter goes as Integer whatever size its type
                ' info declared, because the length byte read before it is dropped. SQL Server
                ' keeps the declared integer size.
                DbType = If(d Is Nothing OrElse d.Length = 4, NpgsqlDbType.Integer, If(d.Length = 8, NpgsqlDbType.Bigint, NpgsqlDbType.Smallint))
            Case &H32, &H68
                If d IsNot Nothing Then Value = (d(0) <> 0)
                DbType = NpgsqlDbType.Boolean
            Case &H3B, &H3E, &H6D
                If d IsNot Nothing Then Value = If(d.Length = 4, CDbl(BitConverter.ToSingle(d, 0)), BitConverter.ToDouble(d, 0))
                DbType = NpgsqlDbType.Double
            Case &H3D, &H3A, &H6F
                If d IsNot Nothing Then
                    If d.Length = 4 Then
                        Value = Base1900.AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2))
                    Else
                        Value = Base1900.AddDays(BitConverter.ToInt32(d, 0)).AddTicks(CLng(Math.Round(BitConverter.ToUInt32(d, 4) * TimeSpan.TicksPerSecond / 300.0)))
                    End If
                End If
                DbType = NpgsqlDbType.Timestamp
            Case &H3C, &H7A, &H6E
                If d IsNot Nothing Then
                    If d.Length = 4 Then
                        Value = BitConverter.ToInt32(d, 0) / 10000D
                    Else
                        Dim raw = (CLng(BitConverter.ToInt32(d, 0)) << 32) Or CLng(BitConverter.ToUInt32(d, 4))
                        Value = raw / 10000D
                    End If
                End If
                DbType = NpgsqlDbType.Numeric
            Case &H6A, &H6C, &H37, &H3F
                If d IsNot Nothing Then
                    Dim magBytes(d.Length - 1) As Byte
                    Buffer.BlockCopy(d, 1, magBytes, 0, d.Length - 1)
                    Dim mag As New BigInteger(magBytes)
                    Dim v = CDec(mag) / CDec(BigInteger.Pow(10, scale))
                    Value = If(d(0) = 0, -v, v)
                End If
                DbType = NpgsqlDbType.Numeric
            Case &H28
                If d IsNot Nothing Then Value = New Date(1, 1, 1).AddDays(d(0) Or (CInt(d(1)) << 8) Or (CInt(d(2)) << 16))
                DbType = NpgsqlDbType.Timestamp
            Case &H29
                If d IsNot Nothing Then Value = New TimeSpan(TimeUnits(d, 0, d.Length, scale))
                DbType = NpgsqlDbType.Time
            Case &H2A, &H2B
                If d IsNot Nothing Then
                    Dim timeLen = If(type = &H2A, d.Length - 3, d.Length - 5)
                    Dim days = d(timeLen) Or (CInt(d(timeLen + 1)) << 8) Or (CInt(d(timeLen + 2)) << 16)
                    Dim t = New Date(1, 1, 1).AddDays(days).AddTicks(TimeUnits(d, 0, timeLen, scale))
                    If type = &H2B Then
                        ' datetimeoffset carries UTC; the offset is given in minutes after it.
                        Value = DateTime.SpecifyKind(t, DateTimeKind.Utc)
                    Else
                        Value = t
                    End If
                End If
                DbType = If(type = &H2B, NpgsqlDbType.TimestampTz, NpgsqlDbType.Timestamp)
            Case &H24
                If d IsNot Nothing Then Value = New Guid(d)
                DbType = NpgsqlDbType.Uuid
            Case &HA5, &HAD, &H22
                Value = d
                DbType = NpgsqlDbType.Bytea
            Case &HA7, &HAF, &H23
                ' Non-Unicode strings are always decoded as Latin-1 here, and the collation bytes
                ' skipped earlier are not used. SQL Server decodes them by the code page of the
                ' parameter's collation.
                If d IsNot Nothing Then Value = Encoding.Latin1.GetString(d)
                DbType = NpgsqlDbType.Unknown
            Case &HE7, &HEF, &H63, &HF1
                If d IsNot Nothing Then Value = Encoding.Unicode.GetString(d)
                DbType = NpgsqlDbType.Unknown
            Case &H1F
                DbType = NpgsqlDbType.Unknown
        End Select
    End Sub

    ''' <summary>A time of day in units of 10^-scale seconds, as 100-nanosecond ticks.</summary>
    Private Shared Function TimeUnits(d As Byte(), start As Integer, count As Integer, scale As Integer) As Long
        Dim units As Long = 0
        For k = count - 1 To 0 Step -1
            units = (units << 8) Or d(start + k)
        Next
        For k = scale To 6
            units *= 10
        Next
        Return units
    End Function
End Class
