Imports System.Data.SqlClient
Imports DataControl

''' <summary>
''' Parameterised queries for the organisation and sign-in classes: each value is passed as
''' @p0, @p1, ... in the order given, on a connection of its own to the main database.
''' </summary>
Friend Module ERP_Sql

    Private Function NewCommand(ByVal Cn As SqlConnection, ByVal Sql As String, ByVal Values() As Object) As SqlCommand
        Dim cmd As New SqlCommand(Sql, Cn)
        For i As Integer = 0 To Values.Length - 1
            Dim V As Object = Values(i)
            Dim p As New SqlParameter("@p" & i, If(V Is Nothing, DBNull.Value, V))
            If V IsNot Nothing AndAlso V.GetType.IsEnum Then p.Value = Convert.ToInt64(V)
            If TypeOf V Is String Then
                p.SqlDbType = SqlDbType.NVarChar
                p.Size = Math.Max(1, CStr(V).Length)
            End If
            If TypeOf V Is Date Then p.SqlDbType = SqlDbType.DateTime
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Runs Sql with its values and returns the result set (an empty table when there is none).
    ''' </summary>
    Public Function PTable(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Using Cn As New SqlConnection(DC.Get_Connection_DB_String(""))
            Cn.Open()
            Using cmd As SqlCommand = NewCommand(Cn, Sql, Values)
                Dim dt As New DataTable
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                Return dt
            End Using
        End Using
    End Function

    ''' <summary>
    ''' First row of the result, or Nothing when there is none.
    ''' </summary>
    Public Function PRow(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataRow
        Dim dt As DataTable = PTable(Sql, Values)
        If dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)
    End Function

    ''' <summary>
    ''' The same inside the caller's transaction T (on its connection); without T as PRow above.
    ''' </summary>
    Public Function PRow(ByVal T As SqlTransaction, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataRow
        Dim dt As DataTable = PTable(T, Sql, Values)
        If dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)
    End Function

    ''' <summary>
    ''' The result set of Sql inside the caller's transaction T (on its connection); without T as PTable above.
    ''' </summary>
    Public Function PTable(ByVal T As SqlTransaction, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        If T Is Nothing Then Return PTable(Sql, Values)
        Using cmd As SqlCommand = NewCommand(T.Connection, Sql, Values)
            cmd.Transaction = T
            Dim dt As New DataTable
            Using da As New SqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Runs a statement with its values and returns the number of rows it touched.
    ''' </summary>
    Public Function PExec(ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
        Using Cn As New SqlConnection(DC.Get_Connection_DB_String(""))
            Cn.Open()
            Using cmd As SqlCommand = NewCommand(Cn, Sql, Values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function
End Module
