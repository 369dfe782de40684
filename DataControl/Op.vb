''' <summary>
''' One unit of work: a transaction on the shared DC.Connection, with the operation's code and
''' name. The owner commits it, or rolls it back (or calls Op.AfterFail) when anything throws;
''' functions hand the committed Op back to their callers and Nothing on failure.
''' </summary>
Public Class Op

    ''' <summary>Operation codes of the combined account sheet (insert, update, delete).</summary>
    Public Enum op_Account_Combine_Sheet
        Insert = 1
        Update = 2
        Delete = 3
    End Enum

    ''' <summary>The Op whose transaction is on the shared connection now.</summary>
    Private Shared mOnShared As Op

    Private mConnection As SqlConnection
    Private mTransaction As SqlTransaction
    Private mOwnConnection As Boolean
    Private mFinished As Boolean

    Private ReadOnly mOpID As Object
    Private ReadOnly mOpName As String
    Private ReadOnly mDbName As String

    ''' <summary>Scalar result of the operation (usually a new ID), read by the caller after success.</summary>
    Public Property OP_Result As Object
    ''' <summary>The main object the operation produced, read by the caller after success.</summary>
    Public Property OP_Result_Object As Object
    ''' <summary>Any other value the operation carries back to its caller.</summary>
    Public Property Tag As Object

    ''' <summary>
    ''' Begins the transaction. OpID is the operation code (a number or an enum value), OpName its
    ''' text. Flag1/Flag2 are passed as the callers pass them and change nothing; DbName "" means the
    ''' main database.
    ''' </summary>
    Public Sub New(OpID As Object, OpName As String, Flag1 As Boolean, Flag2 As Boolean, DbName As String)
        mOpID = OpID
        mOpName = OpName
        mDbName = If(DbName, "")
        Begin()
    End Sub

    ''' <summary>An operation of an account title: title code, book name, action name and mode.</summary>
    Public Sub New(TitleID As Object, BookName As String, ActName As String, Mode As OP_Mode)
        Me.New(TitleID, BookName & ":" & ActName & ":" & Mode.ToString(), True, True, "")
    End Sub

    Public Sub New(TitleID As Object, BookName As String, OpName As String, Mode As OP_Mode, Flag1 As Boolean, Flag2 As Boolean, DbName As String)
        Me.New(TitleID, BookName & ":" & OpName & ":" & Mode.ToString(), Flag1, Flag2, DbName)
    End Sub

    ''' <summary>
    ''' Opens the shared connection and begins the transaction on it. When another Op still holds a
    ''' transaction there, this one runs on a connection of its own.
    ''' </summary>
    Private Sub Begin()
        Dim cn As SqlConnection = DC.Connection
        If mOnShared IsNot Nothing AndAlso Not mOnShared.mFinished AndAlso cn.State <> ConnectionState.Closed Then
            mConnection = DC.NewConnection()
            mOwnConnection = True
        Else
            mConnection = cn
            mOwnConnection = False
        End If
        If mConnection.State <> ConnectionState.Open Then
            If mConnection.State <> ConnectionState.Closed Then mConnection.Close()
            mConnection.Open()
        End If
        mTransaction = mConnection.BeginTransaction()
        If Not mOwnConnection Then mOnShared = Me
    End Sub

    ''' <summary>True until the Op is committed or rolled back.</summary>
    Friend ReadOnly Property IsActive As Boolean
        Get
            Return Not mFinished
        End Get
    End Property

    ''' <summary>The transaction of this Op.</summary>
    Public ReadOnly Property Transaction As SqlTransaction
        Get
            If mFinished Then Throw New InvalidOperationException("Operation """ & mOpName & """ is already finished.")
            Return mTransaction
        End Get
    End Property

    ''' <summary>Commits the transaction and closes the connection.</summary>
    Public Sub Commit()
        Transaction.Commit()
        Finish()
    End Sub

    ''' <summary>Rolls the transaction back and closes the connection; safe to call again.</summary>
    Public Sub RollBack()
        If mFinished Then Return
        Try
            ' The transaction may already be gone (connection closed by the caller or by the server).
            If mTransaction IsNot Nothing AndAlso mTransaction.Connection IsNot Nothing Then mTransaction.Rollback()
        Catch ex As InvalidOperationException
        Catch ex As SqlException
        End Try
        Finish()
    End Sub

    Private Sub Finish()
        mFinished = True
        If mOnShared Is Me Then mOnShared = Nothing
        Try
            mConnection.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' After a failure: rolls mop back when there is one, closes the shared connection and sets the
    ''' caller's variable to Nothing (Nothing is how a failed operation is reported).
    ''' </summary>
    Public Shared Sub AfterFail(ByRef mop As Op)
        If mop IsNot Nothing Then mop.RollBack()
        DC.CloseConnection()
        mop = Nothing
    End Sub

    ''' <summary>The local machine's LAN IPv4 address (loopback when there is none); needs no database.</summary>
    Public Shared ReadOnly Property MyIP As System.Net.IPAddress
        Get
            Try
                For Each ni In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                    If ni.OperationalStatus <> System.Net.NetworkInformation.OperationalStatus.Up Then Continue For
                    If ni.NetworkInterfaceType = System.Net.NetworkInformation.NetworkInterfaceType.Loopback Then Continue For
                    For Each ua In ni.GetIPProperties().UnicastAddresses
                        If ua.Address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork AndAlso Not System.Net.IPAddress.IsLoopback(ua.Address) Then
                            Return ua.Address
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
            Return System.Net.IPAddress.Loopback
        End Get
    End Property

#Region "Reads and writes inside the transaction"

    ''' <summary>Sql run inside the transaction; the last result set.</summary>
    Public Function GetTable(Sql As String) As DataTable
        Return DC.RunTable(Sql, mConnection, Transaction)
    End Function

    ''' <summary>First row of Sql run inside the transaction, or Nothing.</summary>
    Public Function GetRow(Sql As String) As DataRow
        Dim dt = GetTable(Sql)
        If dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)
    End Function

    ''' <summary>Runs Sql inside the transaction.</summary>
    Public Sub ExecuteNonQuery(Sql As String)
        DC.RunNonQuery(Sql, mConnection, Transaction)
    End Sub

    ''' <summary>Runs parameterised SQL inside the transaction (used by BaseTable).</summary>
    Friend Function RunTable(Sql As String, P As List(Of SqlParameter)) As DataTable
        Return DC.RunTable(Sql, mConnection, Transaction, P)
    End Function

    ''' <summary>
    ''' Inserts Fields (a comma list or String()) with Values (Object()) and returns the new identity.
    ''' DbName "" means the main database, otherwise the table of that database.
    ''' </summary>
    Public Function Insert(Table As String, Fields As Object, Values As Object, IDCol As String, Optional DbName As String = "") As Long
        Dim FieldList As String = If(TypeOf Fields Is String(), String.Join(",", DirectCast(Fields, String())), CStr(Fields))
        Dim P As New List(Of SqlParameter)
        Dim Sql As String = DC.BuildInsert(DC.TableIn(Table, DbName), DC.SplitList(FieldList), DC.ValueArray(Values), P)
        Return DC.IdentityOf(RunTable(Sql, P))
    End Function

    ''' <summary>
    ''' Updates Fields (comma list) of the row KeyCol = KeyValue. Values is one value for one field or
    ''' an Object() paired with the fields; {Nothing} sets them to NULL.
    ''' </summary>
    Public Sub Update(Table As String, Fields As String, Values As Object, KeyCol As String, KeyValue As Object, Optional DbName As String = "")
        Dim P As New List(Of SqlParameter)
        Dim Sql As String = DC.BuildUpdate(DC.TableIn(Table, DbName), DC.SplitList(Fields), DC.ValueArray(Values), "", P)
        Sql &= DC.KeyWhere(KeyCol, KeyValue, P)
        RunTable(Sql, P)
    End Sub

    ''' <summary>Deletes the rows KeyCol = KeyValue.</summary>
    Public Sub Delete(Table As String, KeyCol As String, KeyValue As Object, Optional DbName As String = "")
        Dim P As New List(Of SqlParameter)
        Dim Sql As String = "Delete From " & DC.TableIn(Table, DbName) & " " & DC.KeyWhere(KeyCol, KeyValue, P)
        RunTable(Sql, P)
    End Sub

#End Region

End Class
