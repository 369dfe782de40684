' Stand-in for the message model of RALDATEC_Communication (Msg, t_MsgReader, CC). The group's
' message server can't be had: a message is stored in the program's own database (tables Msg and
' MsgReader), where its readers find it; sending it asks nothing more of a server.
Imports DataControl

''' <summary>
''' Message type codes.
''' </summary>
Public Class CC
    ''' <summary>A report or suggestion about the ERP sent to its keepers (error reports too).</summary>
    Public Const ERP_Suggestion As Integer = 1
End Class

''' <summary>
''' One reader of a message (table MsgReader).
''' </summary>
Public Class t_MsgReader
    ''' <summary>HR_ID of the reader.</summary>
    Public Property f_Receiver As Long
    ''' <summary>Name of the reader.</summary>
    Public Property f_ReceiverName As String
End Class

''' <summary>
''' A message from one person to its readers (table Msg).
''' </summary>
Public Class Msg
    Private ReadOnly mType As Integer
    Private ReadOnly mSender As Long
    Private ReadOnly mSenderIP As String
    Private ReadOnly mSenderName As String
    Private ReadOnly mReaders As List(Of t_MsgReader)
    Private ReadOnly mTitle As String
    Private ReadOnly mImportant As Boolean
    Private ReadOnly mReceipt As Boolean
    Private ReadOnly mAttachment As Object
    Private mMsg_ID As Long

    ''' <summary>
    ''' A message of type MsgType (a CC code) from Sender (HR_ID, at SenderIP, named SenderName)
    ''' to Readers, with a title, whether it is important, whether a read receipt is asked, and
    ''' an attachment (Nothing for none).
    ''' </summary>
    Public Sub New(ByVal MsgType As Integer, ByVal Sender As Long, ByVal SenderIP As String, ByVal SenderName As String,
                   ByVal Readers As List(Of t_MsgReader), ByVal Title As String, ByVal Important As Boolean,
                   ByVal Receipt As Boolean, ByVal Attachment As Object)
        mType = MsgType
        mSender = Sender
        mSenderIP = SenderIP
        mSenderName = SenderName
        mReaders = If(Readers, New List(Of t_MsgReader))
        mTitle = If(Title, "")
        mImportant = Important
        mReceipt = Receipt
        mAttachment = Attachment
    End Sub

    ''' <summary>The message as plain text.</summary>
    Public Property Msg_Text As String
    ''' <summary>The message as RTF.</summary>
    Public Property Msg As String
    ''' <summary>Whether Compress_Msg holds the compressed RTF.</summary>
    Public Property Compressed As Boolean
    ''' <summary>The compressed RTF (DC.GetBinaryFormatData_And_Compress).</summary>
    Public Property Compress_Msg As Byte()

    ''' <summary>
    ''' Stores the message and one MsgReader row per reader in one operation. Returns the
    ''' committed Op, whose OP_Result is the new Msg_ID, or Nothing when storing failed.
    ''' </summary>
    Public Function OP_Save() As Op
        Dim mop As Op = Nothing
        Try
            mop = New Op(mType, "保存消息", True, True, "")
            ' Compressed messages keep only the compressed RTF, as the flag says.
            Dim RTF As Object = If(Compressed, DBNull.Value, CObj(If(Msg, "")))
            Dim Packed As Object = If(Compressed AndAlso Compress_Msg IsNot Nothing, CObj(Compress_Msg), DBNull.Value)
            mMsg_ID = mop.Insert("Msg", "Msg_Type,Sender,Sender_IP,Sender_Name,Title,Important,Receipt,Msg_Text,Msg,Compressed,Compress_Msg,Send_Time",
                                 New Object() {mType, mSender, If(mSenderIP, ""), If(mSenderName, ""), mTitle, mImportant, mReceipt,
                                               If(Msg_Text, ""), RTF, Compressed, Packed, Now}, "Msg_ID")
            For Each R As t_MsgReader In mReaders
                mop.Insert("MsgReader", "Msg_ID,Receiver,ReceiverName", New Object() {mMsg_ID, R.f_Receiver, If(R.f_ReceiverName, "")}, "MR_ID")
            Next
            mop.OP_Result = mMsg_ID
            mop.Commit()
            Return mop
        Catch ex As Exception
            Op.AfterFail(mop)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Hands the stored message to its readers. Without the message server the stored rows are
    ''' how it reaches them, so a message must have been stored by OP_Save first.
    ''' </summary>
    Public Sub Send()
        If mMsg_ID <= 0 Then Throw New InvalidOperationException("The message must be stored (OP_Save) before it is sent.")
    End Sub

    ''' <summary>
    ''' Opens a window to write a message to Receiver (HR_ID), starting with Text. Sending it
    ''' stores it as an ERP_Suggestion from this PC's user.
    ''' </summary>
    Public Shared Sub ComposeMsg(ByVal Receiver As Long, ByVal Text As String)
        Using F As New Form, T As New RichTextBox, B As New Button
            F.Text = "发送消息 → " & Receiver
            F.ClientSize = New Size(420, 300)
            F.StartPosition = FormStartPosition.CenterScreen
            T.Text = If(Text, "")
            T.Dock = DockStyle.Fill
            B.Text = "发送"
            B.Dock = DockStyle.Bottom
            B.DialogResult = DialogResult.OK
            F.Controls.Add(T)
            F.Controls.Add(B)
            If F.ShowDialog() <> DialogResult.OK Then Return
            Dim Reader As New t_MsgReader With {.f_Receiver = Receiver}
            Dim M As New Msg(CC.ERP_Suggestion, 0, Raldatec_Serv.MyIP.ToString, Environment.UserName,
                             New List(Of t_MsgReader) From {Reader}, "", False, False, Nothing)
            M.Msg_Text = T.Text
            M.Msg = T.Rtf
            If M.OP_Save() Is Nothing Then
                MsgBox("消息未能保存。")
            Else
                M.Send()
            End If
        End Using
    End Sub
End Class
