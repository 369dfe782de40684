' Part of the stand-in for Microsoft SQL Server (stubs/SqlServer): the SELECT side of the T-SQL
' translation (TOP, select lists, FOR XML PATH string aggregation) and the functions and types of
' T-SQL expressions.

Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Partial Public Class Translator

#Region "Queries"

    ''' <summary>
    ''' SELECT [DISTINCT] list FROM ... WHERE ... GROUP BY ... HAVING ... ORDER BY ... LIMIT n.
    ''' INTO is left to the statement; TOP n becomes LIMIT n.
    ''' </summary>
    Private Function QuerySpec(Q As QuerySpecification, InSet As Boolean) As String
        Dim Sb As New StringBuilder("SELECT ")
        Dim NullGroup As String = If(InSet, NullGroupBy(Q), Nothing)
        If Q.UniqueRowFilter = UniqueRowFilter.Distinct AndAlso NullGroup Is Nothing Then Sb.Append("DISTINCT ")
        Dim Top As Boolean = TopLevel.Contains(Q)
        Dim Elements As New List(Of String)
        For Each E As SelectElement In Q.SelectElements
            Dim SE As SelectScalarExpression = TryCast(E, SelectScalarExpression)
            If SE IsNot Nothing AndAlso Q Is IntoSpec AndAlso TypeOf SE.Expression Is NullLiteral AndAlso SE.ColumnName IsNot Nothing Then
                ' SELECT NULL AS x INTO #t makes an int column in SQL Server.
                Elements.Add("CAST(NULL AS integer) AS " & Name(SE.ColumnName.Value))
            ElseIf SE IsNot Nothing Then
                Elements.Add(SelectElement(SE, Top))
            Else
                Elements.Add(Render(E))
            End If
        Next
        Sb.Append(String.Join(", ", Elements))
        If Q.FromClause IsNot Nothing Then Sb.Append(" ").Append(Render(Q.FromClause))
        If Q.WhereClause IsNot Nothing Then Sb.Append(" ").Append(Render(Q.WhereClause))
        If Q.GroupByClause IsNot Nothing Then Sb.Append(" ").Append(Render(Q.GroupByClause))
        If NullGroup IsNot Nothing Then Sb.Append(NullGroup)
        If Q.HavingClause IsNot Nothing Then Sb.Append(" ").Append(Render(Q.HavingClause))
        Dim Names As Dictionary(Of String, String) = If(Top, OutputNamesOf(Q), Nothing)
        If Top AndAlso Not InSet Then Sb.Append(KeyOrder(Q))
        Sb.Append(OrderAndLimit(Q.OrderByClause, Q.TopRowFilter, Names))
        If Q.TopRowFilter IsNot Nothing AndAlso InSet Then Return "(" & Sb.ToString() & ")"
        Return Sb.ToString()
    End Function

    ''' <summary>
    ''' SQL Server reads a plain single table (columns only, no ORDER BY, GROUP BY or DISTINCT) in the order
    ''' of its clustered key, the primary key; PostgreSQL in no set order: such a read is ordered by the key.
    ''' </summary>
    Private Function KeyOrder(Q As QuerySpecification) As String
        If KeyOf Is Nothing OrElse Q.OrderByClause IsNot Nothing OrElse Q.GroupByClause IsNot Nothing OrElse Q.HavingClause IsNot Nothing OrElse
           Q.UniqueRowFilter = UniqueRowFilter.Distinct OrElse Q.FromClause Is Nothing OrElse Q.FromClause.TableReferences.Count <> 1 Then Return ""
        Dim T As NamedTableReference = TryCast(Q.FromClause.TableReferences(0), NamedTableReference)
        If T Is Nothing OrElse T.SchemaObject.BaseIdentifier.Value.StartsWith("#") Then Return ""
        If Not Q.SelectElements.All(Function(e) TypeOf e Is SelectStarExpression OrElse
               (TypeOf e Is SelectScalarExpression AndAlso TypeOf CType(e, SelectScalarExpression).Expression Is ColumnReferenceExpression)) Then Return ""
        Dim Keys As String() = KeyOf(ObjectName(T.SchemaObject))
        If Keys Is Nothing OrElse Keys.Length = 0 Then Return ""
        Dim Exposed As String = Name(If(T.Alias Is Nothing, T.SchemaObject.BaseIdentifier.Value, T.Alias.Value))
        Return " ORDER BY " & String.Join(", ", Keys.Select(Function(k) Exposed & "." & k))
    End Function

    ''' <summary>
    ''' ORDER BY and TOP. SQL Server sorts NULL below every value (first ascending, last descending), PostgreSQL
    ''' above: each key says where its NULLs go.
    ''' </summary>
    Private Function OrderAndLimit(O As OrderByClause, Top As TopRowFilter, Optional Names As Dictionary(Of String, String) = Nothing) As String
        Dim S As String = ""
        If O IsNot Nothing Then
            Dim Saved As Dictionary(Of String, String) = OutputNames
            OutputNames = Names
            S &= " ORDER BY " & String.Join(", ", O.OrderByElements.Select(
                Function(e) Render(e.Expression) & If(e.SortOrder = SortOrder.Descending, " DESC NULLS LAST", If(e.SortOrder = SortOrder.Ascending, " ASC", "") & " NULLS FIRST")))
            OutputNames = Saved
        End If
        If Top IsNot Nothing Then
            If Top.Percent Then
                ' No query of the project uses TOP n PERCENT; it is kept as a plain limit.
                S &= " LIMIT " & Render(Top.Expression)
            Else
                S &= " LIMIT " & Render(Top.Expression)
            End If
        End If
        Return S
    End Function

    ''' <summary>UNION [ALL] / EXCEPT / INTERSECT; a side with TOP is put in brackets.</summary>
    Private Function BinaryQuery(B As BinaryQueryExpression) As String
        Dim Op As String = "UNION"
        If B.BinaryQueryExpressionType = BinaryQueryExpressionType.Except Then Op = "EXCEPT"
        If B.BinaryQueryExpressionType = BinaryQueryExpressionType.Intersect Then Op = "INTERSECT"
        If B.All Then Op &= " ALL"
        Dim Names As Dictionary(Of String, String) = Nothing
        Dim First As QueryExpression = B.FirstQueryExpression
        While TypeOf First Is BinaryQueryExpression
            First = CType(First, BinaryQueryExpression).FirstQueryExpression
        End While
        If TypeOf First Is QuerySpecification AndAlso TopLevel.Contains(CType(First, QuerySpecification)) Then Names = OutputNamesOf(CType(First, QuerySpecification))
        Return SetSide(B.FirstQueryExpression) & " " & Op & " " & SetSide(B.SecondQueryExpression) &
               OrderAndLimit(B.OrderByClause, Nothing, Names)
    End Function

    Private Function SetSide(Q As QueryExpression) As String
        If TypeOf Q Is QuerySpecification Then Return QuerySpec(CType(Q, QuerySpecification), True)
        Return Render(Q)
    End Function

    ''' <summary>
    ''' PostgreSQL types a bare NULL of a DISTINCT select as text before a UNION meets the other side
    ''' (SQL Server gives it the other side's type). Such a side groups by its other columns instead:
    ''' the same rows, and the NULL stays untyped. Nothing where this does not apply.
    ''' </summary>
    Private Function NullGroupBy(Q As QuerySpecification) As String
        If Q.UniqueRowFilter <> UniqueRowFilter.Distinct OrElse Q.GroupByClause IsNot Nothing OrElse Q Is IntoSpec Then Return Nothing
        If Not Q.SelectElements.All(Function(e) TypeOf e Is SelectScalarExpression) Then Return Nothing
        Dim Cols As List(Of Integer) = Enumerable.Range(1, Q.SelectElements.Count).Where(
            Function(i) Not TypeOf CType(Q.SelectElements(i - 1), SelectScalarExpression).Expression Is NullLiteral).ToList()
        If Cols.Count = 0 OrElse Cols.Count = Q.SelectElements.Count Then Return Nothing
        Return " GROUP BY " & String.Join(", ", Cols)
    End Function

    ''' <summary>
    ''' The output names of a batch's own SELECT, by their lower-case form, in the case the query
    ''' wrote them (alias, or the column's own name).
    ''' </summary>
    Private Function OutputNamesOf(Q As QuerySpecification) As Dictionary(Of String, String)
        Dim D As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each E As SelectElement In Q.SelectElements
            Dim N As String = OutputName(TryCast(E, SelectScalarExpression))
            If N IsNot Nothing AndAlso Not D.ContainsKey(N) Then D(N) = N
        Next
        Return D
    End Function

    Private Shared Function OutputName(E As SelectScalarExpression) As String
        If E Is Nothing Then Return Nothing
        If E.ColumnName IsNot Nothing Then Return E.ColumnName.Value
        Dim C As ColumnReferenceExpression = TryCast(E.Expression, ColumnReferenceExpression)
        If C IsNot Nothing AndAlso C.ColumnType = ColumnType.Regular AndAlso C.MultiPartIdentifier IsNot Nothing Then
            Return C.MultiPartIdentifier.Identifiers(C.MultiPartIdentifier.Count - 1).Value
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' expr AS alias (T-SQL's alias = expr too). In a batch's own SELECT the output name keeps
    ''' the case the query wrote; elsewhere names are lower case so that outer queries find them.
    ''' </summary>
    Private Function SelectElement(E As SelectScalarExpression, Top As Boolean) As String
        Dim Expr As String = Render(E.Expression)
        Dim N As String = OutputName(E)
        If N Is Nothing Then Return Expr
        If Top Then Return Expr & " AS " & Quote(N)
        If E.ColumnName Is Nothing Then Return Expr
        Return Expr & " AS " & Name(N)
    End Function

    ''' <summary>
    ''' A scalar subquery; (SELECT ',' + x FROM ... FOR XML PATH('')) becomes a string_agg of the
    ''' rows, in the order the subquery gives.
    ''' </summary>
    Private Function Subquery(S As ScalarSubquery) As String
        Dim Q As QuerySpecification = TryCast(S.QueryExpression, QuerySpecification)
        If Q Is Nothing OrElse Q.ForClause Is Nothing OrElse Not TypeOf Q.ForClause Is XmlForClause Then
            Return "(" & Render(S.QueryExpression) & ")"
        End If
        Dim Inner As New StringBuilder("SELECT ")
        If Q.UniqueRowFilter = UniqueRowFilter.Distinct Then Inner.Append("DISTINCT ")
        Dim Parts As New List(Of String)
        For Each E As SelectElement In Q.SelectElements
            Parts.Add("COALESCE(CAST(" & Render(CType(E, SelectScalarExpression).Expression) & " AS text), '')")
        Next
        Inner.Append(String.Join(" || ", Parts)).Append(" AS v")
        If Q.FromClause IsNot Nothing Then Inner.Append(" ").Append(Render(Q.FromClause))
        If Q.WhereClause IsNot Nothing Then Inner.Append(" ").Append(Render(Q.WhereClause))
        If Q.GroupByClause IsNot Nothing Then Inner.Append(" ").Append(Render(Q.GroupByClause))
        If Q.HavingClause IsNot Nothing Then Inner.Append(" ").Append(Render(Q.HavingClause))
        Inner.Append(OrderAndLimit(Q.OrderByClause, Q.TopRowFilter))
        Return "(SELECT string_agg(x.v, '') FROM (" & Inner.ToString() & ") AS x)"
    End Function

#End Region

#Region "Functions and types"

    ''' <summary>The name of a DATEPART/DATEDIFF/DATEADD part, as the prelude's functions take it.</summary>
    Private Shared Function DatePartName(P As String) As String
        Select Case Unbracket(P).ToLowerInvariant()
            Case "yyyy", "yy", "year" : Return "'year'"
            Case "qq", "q", "quarter" : Return "'quarter'"
            Case "mm", "m", "month" : Return "'month'"
            Case "dy", "y", "dayofyear" : Return "'dayofyear'"
            Case "dd", "d", "day" : Return "'day'"
            Case "wk", "ww", "week" : Return "'week'"
            Case "dw", "w", "weekday" : Return "'weekday'"
            Case "hh", "hour" : Return "'hour'"
            Case "mi", "n", "minute" : Return "'minute'"
            Case "ss", "s", "second" : Return "'second'"
            Case "ms", "millisecond" : Return "'millisecond'"
            Case Else : Return "'" & P.ToLowerInvariant() & "'"
        End Select
    End Function

    Private Function PartText(E As ScalarExpression) As String
        Dim C As ColumnReferenceExpression = TryCast(E, ColumnReferenceExpression)
        If C IsNot Nothing Then Return DatePartName(C.MultiPartIdentifier.Identifiers(0).Value)
        Dim L As Literal = TryCast(E, Literal)
        If L IsNot Nothing Then Return DatePartName(L.Value)
        Return Render(E)
    End Function

    Private Function FunctionCallText(F As FunctionCall) As String
        Dim FName As String = F.FunctionName.Value.ToLowerInvariant()
        Dim Args As List(Of String) = F.Parameters.Select(Function(p) Render(p)).ToList()

        ' Methods of hierarchyid values: Node.GetLevel(), @N.GetAncestor(n), Node.IsDescendantOf(x).
        If F.CallTarget IsNot Nothing Then
            Dim Target As String
            Dim MT As MultiPartIdentifierCallTarget = TryCast(F.CallTarget, MultiPartIdentifierCallTarget)
            Select Case FName
                Case "getlevel", "getancestor", "isdescendantof", "tostring", "getreparentedvalue"
                    If MT IsNot Nothing Then
                        Target = String.Join(".", MT.MultiPartIdentifier.Identifiers.Select(Function(i) Name(i.Value)))
                    Else
                        Target = Render(CType(F.CallTarget, ExpressionCallTarget).Expression)
                    End If
                    Args.Insert(0, Target)
                    Return "hid_" & FName & "(" & String.Join(", ", Args) & ")"
            End Select
            ' dbo.Function(...) or Db.dbo.Function(...): a function of the database (or of the schema
            ' standing in for the other database).
            If MT IsNot Nothing Then
                Dim Ids As IList(Of Identifier) = MT.MultiPartIdentifier.Identifiers
                Dim Schema As String = ""
                If Ids.Count >= 2 Then
                    Schema = Name(Ids(0).Value) & "."
                ElseIf Not Ids(0).Value.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then
                    Schema = Name(Ids(0).Value) & "."
                End If
                Return Schema & Name(FName) & "(" & String.Join(", ", Args) & ")"
            End If
        End If

        Select Case FName
            Case "isnull"
                ' A number as the fallback goes as an untyped literal, so that it takes the type of
                ' the first value, as in T-SQL (ISNULL(bit, 0) is false, ISNULL(decimal, 0) is 0.00).
                If Args.Count = 2 AndAlso IsNumberLiteral(F.Parameters(1)) Then Args(1) = "'" & Args(1).Replace(" ", "") & "'"
                ' Text as the fallback of a column or expression is converted to its type (a literal or
                ' a parameter has no type of its own here).
                If Args.Count = 2 AndAlso TypeOf F.Parameters(1) Is StringLiteral AndAlso
                   Not TypeOf F.Parameters(0) Is Literal AndAlso Not TypeOf F.Parameters(0) Is VariableReference Then
                    Return "tsql_isnull(" & Args(0) & ", " & Args(1) & ")"
                End If
                Return "COALESCE(" & String.Join(", ", Args) & ")"
            Case "getdate", "sysdatetime", "current_timestamp"
                Return "CAST(clock_timestamp() AS timestamp(3))"
            Case "datepart"
                Return "tsql_datepart(" & PartText(F.Parameters(0)) & ", " & Args(1) & ")"
            Case "datediff"
                Return "tsql_datediff(" & PartText(F.Parameters(0)) & ", " & Args(1) & ", " & Args(2) & ")"
            Case "dateadd"
                Return "tsql_dateadd(" & PartText(F.Parameters(0)) & ", " & Args(1) & ", " & Args(2) & ")"
            Case "year", "month", "day"
                Return "tsql_datepart('" & FName & "', " & Args(0) & ")"
            Case "len"
                Return "length(rtrim(CAST(" & Args(0) & " AS text)))"
            Case "datalength"
                Return "octet_length(" & Args(0) & ")"
            Case "charindex"
                If Args.Count = 3 Then Return "tsql_charindex(" & String.Join(", ", Args) & ")"
                Return "strpos(CAST(" & Args(1) & " AS text), CAST(" & Args(0) & " AS text))"
            Case "stuff"
                Return "overlay(CAST(" & Args(0) & " AS text) placing CAST(" & Args(3) & " AS text) from " & Args(1) & " for " & Args(2) & ")"
            Case "substring"
                Return "substr(CAST(" & Args(0) & " AS text), " & Args(1) & ", " & Args(2) & ")"
            Case "newid"
                Return "gen_random_uuid()"
            Case "scope_identity", "ident_current"
                ' numeric(38,0) in T-SQL.
                Return "CAST(tsql_scope_identity() AS numeric(38,0))"
            Case "object_id"
                Return "tsql_object_id(" & String.Join(", ", Args) & ")"
            Case "isnumeric"
                Return "tsql_isnumeric(CAST(" & Args(0) & " AS text))"
            Case "isdate"
                Return "tsql_isdate(CAST(" & Args(0) & " AS text))"
            Case "replicate"
                Return "repeat(CAST(" & Args(0) & " AS text), " & Args(1) & ")"
            Case "space"
                Return "repeat(' ', " & Args(0) & ")"
            Case "ceiling"
                Return "ceil(" & Args(0) & ")"
            Case "square"
                Return "power(" & Args(0) & ", 2)"
            Case "round"
                If Args.Count = 2 Then Return "round(CAST(" & Args(0) & " AS numeric), " & Args(1) & ")"
            Case "str"
                Return "lpad(CAST(round(CAST(" & Args(0) & " AS numeric), " & If(Args.Count >= 3, Args(2), "0") & ") AS text), " & If(Args.Count >= 2, Args(1), "10") & ")"
        End Select
        ' COUNT is int in T-SQL (bigint in PostgreSQL).
        If FName = "count" Then Return "CAST(" & RenderRange(F.FirstTokenIndex, F.LastTokenIndex, F) & " AS integer)"
        ' SUM of int is int in T-SQL (the prelude's tsql_sum keeps the types).
        If FName = "sum" Then Return "tsql_sum" & RenderRange(F.FunctionName.LastTokenIndex + 1, F.LastTokenIndex, F)
        ' Any other function keeps its name and gets its arguments translated (aggregates, OVER,
        ' DISTINCT inside COUNT are rendered token by token).
        Return RenderRange(F.FirstTokenIndex, F.LastTokenIndex, F)
    End Function

    ''' <summary>
    ''' LIKE: a one-character class of T-SQL's patterns ([%], [_], [[]) becomes that character
    ''' escaped; a backslash, plain in T-SQL, is escaped for PostgreSQL.
    ''' </summary>
    Private Function LikeText(L As LikePredicate) As String
        Dim Pattern As String = Render(L.SecondExpression)
        Dim P As StringLiteral = TryCast(L.SecondExpression, StringLiteral)
        If P IsNot Nothing AndAlso L.EscapeExpression Is Nothing Then
            Dim V As String = P.Value
            Dim Sb As New StringBuilder
            Dim i As Integer = 0
            While i < V.Length
                If V(i) = "["c AndAlso i + 2 < V.Length AndAlso V(i + 2) = "]"c Then
                    Dim C As Char = V(i + 1)
                    Sb.Append(If(C = "%"c OrElse C = "_"c OrElse C = "\"c, "\" & C, CStr(C)))
                    i += 3
                Else
                    Sb.Append(If(V(i) = "\"c, "\\", CStr(V(i))))
                    i += 1
                End If
            End While
            Pattern = "'" & Sb.ToString().Replace("'", "''") & "'"
        End If
        ' SQL Server converts the operand to text (Item_ID LIKE '%12%' on an int column): citext keeps text case-insensitive.
        Dim S As String = "CAST(" & Render(L.FirstExpression) & " AS citext)" & If(L.NotDefined, " NOT LIKE ", " LIKE ") & Pattern
        If L.EscapeExpression IsNot Nothing Then S &= " ESCAPE " & Render(L.EscapeExpression)
        Return S
    End Function

    Private Shared Function IsNumberLiteral(E As ScalarExpression) As Boolean
        Dim U As UnaryExpression = TryCast(E, UnaryExpression)
        If U IsNot Nothing AndAlso U.UnaryExpressionType = UnaryExpressionType.Negative Then E = U.Expression
        Return TypeOf E Is IntegerLiteral OrElse TypeOf E Is NumericLiteral
    End Function

    ''' <summary>
    ''' CONVERT(type, x[, style]) and CAST(x AS type). Date styles 111 (yyyy/mm/dd), 102
    ''' (yyyy.mm.dd) and the other common ones format with to_char.
    ''' </summary>
    Private Function Convert(DataType As DataTypeReference, Value As ScalarExpression, Style As ScalarExpression) As String
        Dim V As String = Render(Value)
        Dim T As String = CastType(DataType)
        If T = "ltree" Then Return "hid_parse(CAST(" & V & " AS text))"
        If Style IsNot Nothing AndAlso (T.StartsWith("varchar") OrElse T = "text") Then
            Dim Format As String = Nothing
            Dim StyleLiteral As IntegerLiteral = TryCast(Style, IntegerLiteral)
            If StyleLiteral IsNot Nothing Then
                Select Case StyleLiteral.Value
                    Case "111" : Format = "YYYY/MM/DD"
                    Case "102" : Format = "YYYY.MM.DD"
                    Case "112" : Format = "YYYYMMDD"
                    Case "23" : Format = "YYYY-MM-DD"
                    Case "120", "20" : Format = "YYYY-MM-DD HH24:MI:SS"
                    Case "121", "21" : Format = "YYYY-MM-DD HH24:MI:SS.MS"
                    Case "101" : Format = "MM/DD/YYYY"
                    Case "108", "8" : Format = "HH24:MI:SS"
                    Case "110" : Format = "MM-DD-YYYY"
                End Select
            End If
            If Format IsNot Nothing Then Return "CAST(to_char(CAST(" & V & " AS timestamp), '" & Format & "') AS " & T & ")"
        End If
        If T = "boolean" Then Return "tsql_bit(" & V & ")"
        Return "CAST(" & V & " AS " & T & ")"
    End Function

    ''' <summary>The PostgreSQL type of a T-SQL type in a CAST/CONVERT or DECLARE.</summary>
    Private Function CastType(D As DataTypeReference) As String
        Return MapType(D, False)
    End Function

    ''' <summary>
    ''' Maps a T-SQL type. Column types of text are citext (case-insensitive, as the server's
    ''' collation is); in a CAST they keep their length so that CONVERT(nvarchar(4), ...) cuts.
    ''' </summary>
    Private Shared Function MapType(D As DataTypeReference, ForColumn As Boolean) As String
        Dim TName As String = D.Name.BaseIdentifier.Value.ToLowerInvariant()
        Dim P As New List(Of String)
        Dim IsMax As Boolean = False
        Dim PD As ParameterizedDataTypeReference = TryCast(D, ParameterizedDataTypeReference)
        If PD IsNot Nothing Then
            For Each L As Literal In PD.Parameters
                If TypeOf L Is MaxLiteral Then IsMax = True Else P.Add(L.Value)
            Next
        End If
        Select Case TName
            Case "nvarchar", "varchar", "nchar", "char", "sysname"
                If ForColumn Then Return "citext"
                If IsMax Then Return "text"
                If P.Count = 0 Then Return "varchar(30)"
                Return "varchar(" & P(0) & ")"
            Case "ntext", "text", "xml", "sql_variant" : Return If(ForColumn, "citext", "text")
            Case "int", "integer" : Return "integer"
            Case "bigint" : Return "bigint"
            Case "smallint", "tinyint" : Return "smallint"
            Case "bit" : Return "boolean"
            Case "decimal", "numeric"
                If P.Count = 0 Then Return "numeric(18,0)"
                Return "numeric(" & String.Join(",", P) & ")"
            Case "money" : Return "numeric(19,4)"
            Case "smallmoney" : Return "numeric(10,4)"
            Case "float"
                If P.Count > 0 AndAlso CInt(P(0)) <= 24 Then Return "real"
                Return "double precision"
            Case "real" : Return "real"
            Case "datetime", "datetime2", "datetimeoffset" : Return "timestamp(3)"
            Case "smalldatetime" : Return "timestamp(0)"
            Case "date" : Return "date"
            Case "time" : Return "time"
            Case "image", "varbinary", "binary", "timestamp", "rowversion" : Return "bytea"
            Case "uniqueidentifier" : Return "uuid"
            Case "hierarchyid" : Return "ltree"
            Case Else : Return TName
        End Select
    End Function

#End Region

End Class
