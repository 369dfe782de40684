' Stand-in for Microsoft SQL Server: the TDS 7.4 packet layer and the token writer of the loopback server.

''' <summary>
''' One client request: the packet type, the status of its first packet and the joined payload.
''' </summary>
Public Class TdsMessage
    Public Type As Byte
    Public Status As Byte
    Public Data As Byte()
End Class

''' <summary>
''' Packet types and tokens of TDS as the server uses them.
''' </summary>
Public Module TdsConst
    Public Const PT_SQLBATCH As Byte = &H1
    Public Const PT_RPC As Byte = &H3
    Public Const PT_REPLY As Byte = &H4
    Public Const PT_ATTENTION As Byte = &H6
    Public Const PT_TRANSACTION As Byte = &HE
    Public Const PT_LOGIN7 As Byte = &H10
    Public Const PT_PRELOGIN As Byte = &H12

    Public Const ST_EOM As Byte = &H1
    Public Const ST_RESET As Byte = &H8
    Public Const ST_RESET_SKIPTRAN As Byte = &H10

    Public Const TK_COLMETADATA As Byte = &H81
    Public Const TK_ERROR As Byte = &HAA
    Public Const TK_INFO As Byte = &HAB
    Public Const TK_LOGINACK As Byte = &HAD
    Public Const TK_ROW As Byte = &HD1
    Public Const TK_ENVCHANGE As Byte = &HE3
    Public Const TK_RETURNSTATUS As Byte = &H79
    Public Const TK_DONE As Byte = &HFD
    Public Const TK_DONEPROC As Byte = &HFE
    Public Const TK_DONEINPROC As Byte = &HFF

    Public Const DONE_FINAL As UShort = &H0
    Public Const DONE_MORE As UShort = &H1
    Public Const DONE_ERROR As UShort = &H2
    Public Const DONE_COUNT As UShort = &H10
    Public Const DONE_ATTN As UShort = &H20
    Public Const DONE_SRVERROR As UShort = &H100

    Public Const CMD_SELECT As UShort = &HC1
    Public Const CMD_INSERT As UShort = &HC3

    ''' <summary>SQL_Latin1_General_CP1_CI_AS, as a server of that default collation sends it.</summary>
    Public ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
End Module

''' <summary>
''' Reads whole messages from and writes packets to one client socket.
''' </summary>
Public Class TdsChannel
    Private ReadOnly mStream As Stream
    Private ReadOnly mWriteLock As New Object
    Private mPacketId As Byte = 1
    ''' <summary>The negotiated packet size (4096 until the login reply has gone out).</summary>
    Public PacketSize As Integer = 4096
    Public Spid As Integer

    Public Sub New(s As Stream, spid As Integer)
        mStream = s
        Me.Spid = spid
    End Sub

    Private Function ReadExactly(buf As Byte(), count As Integer) As Boolean
        Dim got = 0
        While got < count
            Dim n = mStream.Read(buf, got, count - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>
    ''' Reads the packets of one message up to the one marked end-of-message; Nothing when the socket closed.
    ''' </summary>
    Public Function ReadMessage() As TdsMessage
        Dim msg As TdsMessage = Nothing
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadExactly(header, 8) Then Return Nothing
            Dim length = (CInt(header(2)) << 8) Or header(3)
            If length < 8 Then Return Nothing
            Dim payload(length - 9) As Byte
            If length > 8 AndAlso Not ReadExactly(payload, length - 8) Then Return Nothing
            If msg Is Nothing Then msg = New TdsMessage With {.Type = header(0), .Status = header(1)}
            body.Write(payload, 0, length - 8)
            If (header(1) And ST_EOM) <> 0 Then Exit Do
        Loop
        msg.Data = body.ToArray()
        Return msg
    End Function

    ''' <summary>
    ''' Sends one reply message in packets no larger than the negotiated size.
    ''' </summary>
    Public Sub Send(data As Byte(), Optional type As Byte = PT_REPLY)
        SyncLock mWriteLock
            Dim room = PacketSize - 8
            Dim pos = 0
            Do
                Dim n = Math.Min(room, data.Length - pos)
                Dim last = (pos + n >= data.Length)
                Dim packet(n + 7) As Byte
                packet(0) = type
                packet(1) = If(last, ST_EOM, CByte(0))
                packet(2) = CByte(((n + 8) >> 8) And &HFF)
                packet(3) = CByte((n + 8) And &HFF)
                packet(4) = CByte((Spid >> 8) And &HFF)
                packet(5) = CByte(Spid And &HFF)
                packet(6) = mPacketId
                packet(7) = 0
                mPacketId = CByte((CInt(mPacketId) + 1) And &HFF)
                Buffer.BlockCopy(data, pos, packet, 8, n)
                mStream.Write(packet, 0, packet.Length)
                pos += n
                If last Then Exit Do
            Loop
            mStream.Flush()
        End SyncLock
    End Sub
End Class

''' <summary>
''' Builds the token stream of one reply (little-endian, UTF-16 strings).
''' </summary>
Public Class TokenWriter
    Private ReadOnly mBuf As New MemoryStream

    Public Sub WriteByte(b As Integer)
        mBuf.WriteByte(CByte(b And &HFF))
    End Sub

    Public Sub WriteUShort(v As Integer)
        WriteByte(v)
        WriteByte(v >> 8)
    End Sub

    Public Sub WriteInt(v As Integer)
        mBuf.Write(BitConverter.GetBytes(v), 0, 4)
    End Sub

    Public Sub WriteUInt(v As UInteger)
        mBuf.Write(BitConverter.GetBytes(v), 0, 4)
    End Sub

    Public Sub WriteLong(v As Long)
        mBuf.Write(BitConverter.GetBytes(v), 0, 8)
    End Sub

    Public Sub WriteBytes(b As Byte())
        mBuf.Write(b, 0, b.Length)
    End Sub

    ''' <summary>A string with a one-byte character count.</summary>
    Public Sub WriteBVarchar(s As String)
        If s Is Nothing Then s = ""
        If s.Length > 255 Then s = s.Substring(0, 255)
        WriteByte(s.Length)
        WriteBytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>A string with a two-byte character count.</summary>
    Public Sub WriteUsVarchar(s As String)
        If s Is Nothing Then s = ""
        WriteUShort(s.Length)
        WriteBytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public ReadOnly Property Length As Long
        Get
            Return mBuf.Length
        End Get
    End Property

    Public Function ToArray() As Byte()
        Return mBuf.ToArray()
    End Function

    ''' <summary>DONE, DONEPROC or DONEINPROC with an 8-byte row count.</summary>
    Public Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
        WriteByte(token)
        WriteUShort(status)
        WriteUShort(curCmd)
        WriteLong(count)
    End Sub

    ''' <summary>An ERROR (or INFO) token as SqlClient turns it into a SqlError.</summary>
    Public Sub [Error](number As Integer, state As Integer, cls As Integer, message As String, Optional line As Integer = 1, Optional token As Byte = TK_ERROR)
        If message Is Nothing Then message = ""
        If message.Length > 4000 Then message = message.Substring(0, 4000)
        Dim server = "SqlServer"
        Dim len = 4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4
        WriteByte(token)
        WriteUShort(len)
        WriteInt(number)
        WriteByte(state)
        WriteByte(cls)
        WriteUsVarchar(message)
        WriteBVarchar(server)
        WriteBVarchar("")
        WriteInt(line)
    End Sub

    ''' <summary>ENVCHANGE with two strings (database, packet size).</summary>
    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        Dim len = 1 + 1 + newValue.Length * 2 + 1 + oldValue.Length * 2
        WriteByte(TK_ENVCHANGE)
        WriteUShort(len)
        WriteByte(type)
        WriteBVarchar(newValue)
        WriteBVarchar(oldValue)
    End Sub

    ''' <summary>ENVCHANGE with two byte values (collation, transaction descriptors).</summary>
    Public Sub EnvChangeBytes(type As Integer, newValue As Byte(), oldValue As Byte())
        Dim len = 1 + 1 + newValue.Length + 1 + oldValue.Length
        WriteByte(TK_ENVCHANGE)
        WriteUShort(len)
        WriteByte(type)
        WriteByte(newValue.Length)
        WriteBytes(newValue)
        WriteByte(oldValue.Length)
        WriteBytes(oldValue)
    End Sub
End Class

''' <summary>
''' Reads the little-endian fields of a request payload.
''' </summary>
Public Class PayloadReader
    Private ReadOnly mData As Byte()
    Public Pos As Integer

    Public Sub New(data As Byte(), Optional start As Integer = 0)
        mData = data
        Pos = start
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= mData.Length
        End Get
    End Property

    Public Function ReadByte() As Integer
        Dim b = mData(Pos)
        Pos += 1
        Return b
    End Function

    Public Function ReadUShort() As Integer
        Dim v = BitConverter.ToUInt16(mData, Pos)
        Pos += 2
        Return v
    End Function

    Public Function ReadInt() As Integer
        Dim v = BitConverter.ToInt32(mData, Pos)
        Pos += 4
        Return v
    End Function

    Public Function ReadUInt() As UInteger
        Dim v = BitConverter.ToUInt32(mData, Pos)
        Pos += 4
        Return v
    End Function

    Public Function ReadLong() As Long
        Dim v = BitConverter.ToInt64(mData, Pos)
        Pos += 8
        Return v
    End Function

    Public Function ReadBytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Buffer.BlockCopy(mData, Pos, b, 0, n)
        Pos += n
        Return b
    End Function

    Public Function ReadUnicode(chars As Integer) As String
        Dim s = Encoding.Unicode.GetString(mData, Pos, chars * 2)
        Pos += chars * 2
        Return s
    End Function

    Public Function ReadBVarchar() As String
        Return ReadUnicode(ReadByte())
    End Function

    Public Function ReadRest() As Byte()
        Return ReadBytes(mData.Length - Pos)
    End Function

    ''' <summary>
    ''' Skips ALL_HEADERS and returns the transaction descriptor it carries (0 outside a transaction).
    ''' </summary>
    Public Function ReadAllHeaders() As Long
        Dim start = Pos
        Dim total = ReadInt()
        Dim descriptor As Long = 0
        While Pos < start + total
            Dim hStart = Pos
            Dim hLen = ReadInt()
            Dim hType = ReadUShort()
            If hType = 2 Then descriptor = ReadLong()
            Pos = hStart + hLen
        End While
        Pos = start + total
        Return descriptor
    End Function

    ''' <summary>A PLP value: 8-byte total (all ones = NULL), chunks with a 4-byte length, a zero chunk ends.</summary>
    Public Function ReadPlp() As Byte()
        Dim total = ReadLong()
        If total = -1 Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = ReadInt()
            If n = 0 Then Exit Do
            ms.Write(mData, Pos, n)
            Pos += n
        Loop
        Return ms.ToArray()
    End Function
End Class
