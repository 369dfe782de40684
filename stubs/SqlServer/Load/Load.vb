' Part of the stand-in for Microsoft SQL Server: sends the schema scripts (db/*.sql, SQL Server's dialect) to
' the stand-in the way the programs talk to it, System.Data.SqlClient, one batch per GO.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Load "connection string" file.sql ...: runs each file's batches in order; a failed batch is reported and
''' the rest still run.
''' </summary>
Module Load
    Function Main(args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: Load.exe ""connection string"" file.sql ...")
            Return 2
        End If
        Dim batches = 0
        Dim failed = 0
        Using cn As New SqlConnection(args(0))
            cn.Open()
            For i = 1 To args.Length - 1
                Dim text = File.ReadAllText(args(i))
                Dim parts = Regex.Split(text, "^\s*GO\s*;?\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                For Each part In parts
                    If part.Trim().Length = 0 Then Continue For
                    batches += 1
                    Try
                        Using cmd As New SqlCommand(part, cn)
                            cmd.CommandTimeout = 300
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As SqlException
                        failed += 1
                        Console.Error.WriteLine(Path.GetFileName(args(i)) & ": " & ex.Errors(0).Message & vbLf & "  in: " & Left(part.Trim(), 300))
                    End Try
                Next
            Next
        End Using
        Console.WriteLine("db: " & batches & " batches loaded, " & failed & " failed")
        Return 0
    End Function
End Module
