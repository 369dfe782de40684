' Part of the stand-in for Microsoft SQL Server (stubs/SqlServer): this class stands in for the
' server's own understanding of T-SQL. It turns each batch the programs send into PostgreSQL,
' covering the dialect that the project's SQL uses (see Translator.Prelude.vb for the functions,
' operator and casts that the translated SQL relies on in the PostgreSQL database).
'
' How SQL Server's rules are kept:
' - Names are case-insensitive: every table, column and alias is sent to PostgreSQL in lower case
'   (quoted where PostgreSQL needs it), so [Company_ID], company_id and COMPANY_ID all meet.
'   The select list of a batch's own SELECT is named in the case the query wrote it (the session
'   gives the case of CREATE TABLE to the columns of SELECT *).
' - Text is compared case-insensitively: nvarchar, varchar, char and ntext columns are citext.
' - #temp tables are PostgreSQL temporary tables named "#name"; IF OBJECT_ID('tempdb..#x') and
'   OBJECT_ID('T') look the table up in PostgreSQL's catalogue; another database's Db.dbo.T is the schema "db" (USE [Db]
'   sets the search path to it); hierarchyid is ltree.
' - Batch variables (DECLARE @v / SELECT @v = ...) that are not parameters are replaced by their
'   value where they are used; @name parameters stay @name for Npgsql.

Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Public Class Translator

    Private ReadOnly Tokens As IList(Of TSqlParserToken)
    Private ReadOnly Starts As New Dictionary(Of Integer, List(Of TSqlFragment))
    Private ReadOnly Order As New Dictionary(Of TSqlFragment, Integer)
    Private ReadOnly TopLevel As New HashSet(Of QuerySpecification)
    Private ReadOnly Variables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' The names (lower case) of the hierarchyid columns of the databases: a value written into one
    ''' ('/1/3/' as text or a parameter) is parsed into the path. Learnt from CREATE TABLE and, at
    ''' the server's start, from the columns PostgreSQL holds (LearnHierarchyColumns).
    ''' </summary>
    Private Shared ReadOnly HierarchyColumns As New Concurrent.ConcurrentDictionary(Of String, Boolean)

    ''' <summary>Records hierarchyid columns that exist already (their names, any case).</summary>
    Public Shared Sub LearnHierarchyColumns(ColumnNames As IEnumerable(Of String))
        For Each N As String In ColumnNames
            HierarchyColumns(N.ToLowerInvariant()) = True
        Next
    End Sub

    ''' <summary>A value written into a hierarchyid column: text such as '/1/3/' made a path.</summary>
    Private Shared Function HierarchyValue(ColumnName As String, Value As String) As String
        If Not HierarchyColumns.ContainsKey(Unbracket(ColumnName).ToLowerInvariant()) Then Return Value
        Return "hid_parse(CAST(" & Value & " AS text))"
    End Function

    ''' <summary>The query of a SELECT ... INTO (not a UNION), whose bare NULL columns get a type.</summary>
    Private IntoSpec As QuerySpecification

    ''' <summary>The primary key columns of a table (as PostgreSQL names it), in key order; none or Nothing where it has none.</summary>
    Private KeyOf As Func(Of String, String())

    ''' <summary>The output names of the query being rendered, for its ORDER BY.</summary>
    Private OutputNames As Dictionary(Of String, String)

    ''' <summary>
    ''' Translates one T-SQL batch (or the statement of an sp_executesql call) into PostgreSQL.
    ''' Statements are separated by semicolons; a statement that has no PostgreSQL counterpart and
    ''' no effect here (SET NOCOUNT, SET IDENTITY_INSERT, PRINT) is left out.
    ''' </summary>
    Public Shared Function Translate(tsql As String) As String
        Return Translate(tsql, Nothing)
    End Function

    ''' <summary>
    ''' Translates a batch and adds to Written the result column names its own SELECTs write (alias or
    ''' column), in the case they are written, so that the session names those columns so. KeyOf gives the
    ''' primary key of a table, by which a plain read of it is ordered.
    ''' </summary>
    Public Shared Function Translate(tsql As String, Written As HashSet(Of String), Optional KeyOf As Func(Of String, String()) = Nothing) As String
        If String.IsNullOrWhiteSpace(tsql) Then Return ""
        Dim Parser As New TSql160Parser(True)
        Dim Errors As IList(Of ParseError) = Nothing
        Dim Script As TSqlFragment = Parser.Parse(New IO.StringReader(tsql), Errors)
        If Script Is Nothing OrElse (Errors IsNot Nothing AndAlso Errors.Count > 0) Then
            ' Not T-SQL that the parser knows: translate it word by word and let PostgreSQL judge.
            Dim TokenErrors As IList(Of ParseError) = Nothing
            Dim Fallback As New Translator(Parser.GetTokenStream(New IO.StringReader(tsql), TokenErrors))
            Return Fallback.RenderTokens(0, Fallback.Tokens.Count - 1)
        End If
        Dim T As New Translator(Script.ScriptTokenStream) With {.KeyOf = KeyOf}
        T.Index(Script)
        Dim Out As New List(Of String)
        For Each Batch As TSqlBatch In CType(Script, TSqlScript).Batches
            For Each Statement As TSqlStatement In Batch.Statements
                Dim S As String = T.Statement(Statement).Trim()
                If S <> "" Then Out.Add(S)
            Next
        Next
        If Written IsNot Nothing Then
            For Each Q As QuerySpecification In T.TopLevel
                For Each N As String In T.OutputNamesOf(Q).Values
                    Written.Add(N)
                Next
            Next
        End If
        Return String.Join(";" & vbLf, Out)
    End Function

    Private Sub New(TokenStream As IList(Of TSqlParserToken))
        Tokens = TokenStream
    End Sub

    ''' <summary>Records every fragment by the token it starts at, in the order of a walk from the top.</summary>
    Private Sub Index(Script As TSqlFragment)
        Script.Accept(New Indexer(Me))
    End Sub

    Private Class Indexer
        Inherits TSqlFragmentVisitor
        Private ReadOnly Owner As Translator
        Public Sub New(Owner As Translator)
            Me.Owner = Owner
        End Sub
        Public Overrides Sub Visit(node As TSqlFragment)
            If node.FirstTokenIndex < 0 Then Return
            Owner.Order(node) = Owner.Order.Count
            Dim L As List(Of TSqlFragment) = Nothing
            If Not Owner.Starts.TryGetValue(node.FirstTokenIndex, L) Then
                L = New List(Of TSqlFragment)
                Owner.Starts(node.FirstTokenIndex) = L
            End If
            L.Add(node)
        End Sub
    End Class

#Region "Rendering"

    ''' <summary>Renders a fragment: by its own rule if it has one, else token by token.</summary>
    Private Function Render(F As TSqlFragment) As String
        If F Is Nothing Then Return ""
        Dim S As String = Special(F)
        If S IsNot Nothing Then Return S
        Return RenderRange(F.FirstTokenIndex, F.LastTokenIndex, F)
    End Function

    ''' <summary>
    ''' Renders a condition taken out of its statement (the EXISTS keyword lies outside the range
    ''' of an EXISTS predicate, so it is put back here).
    ''' </summary>
    Private Function Condition(B As BooleanExpression) As String
        If TypeOf B Is ExistsPredicate Then Return "EXISTS " & Render(B)
        Return Render(B)
    End Function

    ''' <summary>
    ''' Renders the tokens from First to Last; where a fragment with a rule of its own starts, that
    ''' fragment is rendered by its rule instead (the outermost one below Self).
    ''' </summary>
    Private Function RenderRange(First As Integer, Last As Integer, Self As TSqlFragment) As String
        Dim Sb As New StringBuilder
        Dim SelfOrder As Integer = -1
        If Self IsNot Nothing AndAlso Order.ContainsKey(Self) Then SelfOrder = Order(Self)
        Dim i As Integer = First
        While i <= Last
            Dim Chosen As TSqlFragment = Nothing
            Dim L As List(Of TSqlFragment) = Nothing
            If Starts.TryGetValue(i, L) Then
                For Each F In L
                    If F Is Self OrElse F.LastTokenIndex > Last OrElse Order(F) <= SelfOrder Then Continue For
                    If Not HasRule(F) Then Continue For
                    If Chosen Is Nothing OrElse F.LastTokenIndex > Chosen.LastTokenIndex OrElse
                       (F.LastTokenIndex = Chosen.LastTokenIndex AndAlso Order(F) < Order(Chosen)) Then Chosen = F
                Next
            End If
            If Chosen IsNot Nothing Then
                Sb.Append(Render(Chosen))
                i = Chosen.LastTokenIndex + 1
            Else
                Sb.Append(TokenText(i))
                i += 1
            End If
        End While
        Return Sb.ToString()
    End Function

    ''' <summary>Renders tokens alone, for SQL the parser could not read.</summary>
    Private Function RenderTokens(First As Integer, Last As Integer) As String
        Dim Sb As New StringBuilder
        For i As Integer = First To Last
            Sb.Append(TokenText(i))
        Next
        Return Sb.ToString()
    End Function

    ''' <summary>The PostgreSQL text of one token.</summary>
    Private Function TokenText(i As Integer) As String
        Dim T As TSqlParserToken = Tokens(i)
        Select Case T.TokenType
            Case TSqlTokenType.EndOfFile
                Return ""
            Case TSqlTokenType.QuotedIdentifier
                Return Quote(Unbracket(T.Text).ToLowerInvariant())
            Case TSqlTokenType.Identifier
                Return Name(T.Text)
            Case TSqlTokenType.UnicodeStringLiteral
                Return T.Text.Substring(1)
            Case TSqlTokenType.SingleLineComment
                Return "/*" & T.Text.Substring(2).Replace("*/", "* /").TrimEnd(ChrW(13), ChrW(10)) & "*/" & vbLf
            Case TSqlTokenType.Variable
                Return VariableText(T.Text)
            Case TSqlTokenType.Plus
                Return "+"
            Case TSqlTokenType.Semicolon
                Return ";"
            Case Else
                Return T.Text
        End Select
    End Function

    Private Function VariableText(V As String) As String
        If Procedural Then Return BodyVariable(V)
        Dim Value As String = Nothing
        If Variables.TryGetValue(V, Value) Then Return "(" & Value & ")"
        Return V
    End Function

    ''' <summary>True for the fragment types that have a rendering rule of their own.</summary>
    Private Shared Function HasRule(F As TSqlFragment) As Boolean
        Return TypeOf F Is QueryExpression OrElse TypeOf F Is SelectScalarExpression OrElse
               TypeOf F Is NamedTableReference OrElse TypeOf F Is SchemaObjectFunctionTableReference OrElse
               TypeOf F Is FunctionCall OrElse TypeOf F Is ConvertCall OrElse TypeOf F Is CastCall OrElse
               TypeOf F Is TryConvertCall OrElse TypeOf F Is ScalarSubquery OrElse TypeOf F Is IIfCall OrElse
               TypeOf F Is DataTypeReference OrElse TypeOf F Is GlobalVariableExpression OrElse
               TypeOf F Is BinaryLiteral OrElse TypeOf F Is SchemaObjectName OrElse
               TypeOf F Is LeftFunctionCall OrElse TypeOf F Is RightFunctionCall OrElse
               TypeOf F Is ColumnReferenceExpression OrElse TypeOf F Is QueryDerivedTable OrElse
               TypeOf F Is LikePredicate OrElse TypeOf F Is BooleanComparisonExpression OrElse
               TypeOf F Is FullTextPredicate
    End Function

    ''' <summary>The rendering rule of a fragment, or Nothing to render it token by token.</summary>
    Private Function Special(F As TSqlFragment) As String
        If TypeOf F Is QuerySpecification Then Return QuerySpec(CType(F, QuerySpecification), False)
        If TypeOf F Is BinaryQueryExpression Then Return BinaryQuery(CType(F, BinaryQueryExpression))
        If TypeOf F Is QueryParenthesisExpression Then
            Dim P As QueryParenthesisExpression = F
            Return "(" & Render(P.QueryExpression) & ")" & OrderAndLimit(P.OrderByClause, Nothing)
        End If
        If TypeOf F Is SelectScalarExpression Then Return SelectElement(CType(F, SelectScalarExpression), False)
        If TypeOf F Is NamedTableReference Then Return TableReference(CType(F, NamedTableReference))
        If TypeOf F Is SchemaObjectFunctionTableReference Then
            Dim T As SchemaObjectFunctionTableReference = F
            Return ObjectName(T.SchemaObject) & "(" & String.Join(", ", T.Parameters.Select(Function(p) Render(p))) & ")" &
                   If(T.Alias Is Nothing, "", " AS " & Name(T.Alias.Value))
        End If
        If TypeOf F Is QueryDerivedTable Then
            Dim D As QueryDerivedTable = F
            Return "(" & Render(D.QueryExpression) & ")" & If(D.Alias Is Nothing, " AS " & Quote("q" & Order(F)), " AS " & Name(D.Alias.Value))
        End If
        If TypeOf F Is SchemaObjectName Then Return ObjectName(CType(F, SchemaObjectName))
        If TypeOf F Is ColumnReferenceExpression Then Return ColumnReference(CType(F, ColumnReferenceExpression))
        If TypeOf F Is FunctionCall Then Return FunctionCallText(CType(F, FunctionCall))
        If TypeOf F Is LeftFunctionCall Then
            Dim L As LeftFunctionCall = F
            Return "left(" & String.Join(", ", L.Parameters.Select(Function(p) Render(p))) & ")"
        End If
        If TypeOf F Is RightFunctionCall Then
            Dim R As RightFunctionCall = F
            Return "right(" & String.Join(", ", R.Parameters.Select(Function(p) Render(p))) & ")"
        End If
        If TypeOf F Is ConvertCall Then
            Dim C As ConvertCall = F
            Return Convert(C.DataType, C.Parameter, C.Style)
        End If
        If TypeOf F Is TryConvertCall Then
            Dim C As TryConvertCall = F
            Return Convert(C.DataType, C.Parameter, C.Style)
        End If
        If TypeOf F Is CastCall Then
            Dim C As CastCall = F
            Return Convert(C.DataType, C.Parameter, Nothing)
        End If
        If TypeOf F Is IIfCall Then
            Dim I As IIfCall = F
            Return "CASE WHEN " & Render(I.Predicate) & " THEN " & Render(I.ThenExpression) & " ELSE " & Render(I.ElseExpression) & " END"
        End If
        If TypeOf F Is ScalarSubquery Then Return Subquery(CType(F, ScalarSubquery))
        If TypeOf F Is LikePredicate Then Return LikeText(CType(F, LikePredicate))
        If TypeOf F Is FullTextPredicate Then
            ' No full-text index here: CONTAINS(column, 'term') finds the term as text within the column.
            Dim P As FullTextPredicate = F
            If P.FullTextFunctionType <> FullTextFunctionType.Contains OrElse P.Columns.Count <> 1 Then Return Nothing
            Return "(strpos(lower(" & Render(P.Columns(0)) & "::text), lower(" & Render(P.Value) & ")) > 0)"
        End If
        If TypeOf F Is BooleanComparisonExpression Then
            ' T-SQL takes "> =" (a space inside the operator) and !< / !>; PostgreSQL needs >=, <=.
            Dim B As BooleanComparisonExpression = F
            Dim Op As String = Nothing
            Select Case B.ComparisonType
                Case BooleanComparisonType.Equals : Op = "="
                Case BooleanComparisonType.GreaterThan : Op = ">"
                Case BooleanComparisonType.LessThan : Op = "<"
                Case BooleanComparisonType.GreaterThanOrEqualTo, BooleanComparisonType.NotLessThan : Op = ">="
                Case BooleanComparisonType.LessThanOrEqualTo, BooleanComparisonType.NotGreaterThan : Op = "<="
                Case BooleanComparisonType.NotEqualToBrackets, BooleanComparisonType.NotEqualToExclamation : Op = "<>"
            End Select
            If Op Is Nothing Then Return Nothing
            Return Render(B.FirstExpression) & " " & Op & " " & Render(B.SecondExpression)
        End If
        If TypeOf F Is DataTypeReference Then Return CastType(CType(F, DataTypeReference))
        If TypeOf F Is GlobalVariableExpression Then
            Select Case CType(F, GlobalVariableExpression).Name.ToUpperInvariant()
                Case "@@IDENTITY" : Return "CAST(tsql_identity() AS numeric(38,0))"
                Case "@@ROWCOUNT" : Return If(Procedural, "tsql_rowcount", Nothing)
                Case "@@FETCH_STATUS" : Return If(Procedural, "tsql_fetch", Nothing)
                Case Else : Return Nothing
            End Select
        End If
        If TypeOf F Is BinaryLiteral Then
            Dim V As String = CType(F, BinaryLiteral).Value
            Return "'\x" & V.Substring(2) & "'::bytea"
        End If
        Return Nothing
    End Function

#End Region

#Region "Names"

    Private Shared ReadOnly Reserved As New HashSet(Of String)(
        ("all analyse analyze and any array as asc asymmetric authorization binary both case cast check collate collation " &
         "column concurrently constraint create cross current_catalog current_date current_role current_schema current_time " &
         "current_timestamp current_user default deferrable desc distinct do else end except false fetch for foreign freeze " &
         "from full grant group having ilike in initially inner intersect into is isnull join lateral leading left like limit " &
         "localtime localtimestamp natural not notnull null offset on only or order outer overlaps placing primary references " &
         "returning right select session_user similar some symmetric table tablesample then to trailing true union unique user " &
         "using variadic verbose when where window with").Split(" "c))

    Private Shared Function Unbracket(S As String) As String
        If S.StartsWith("[") AndAlso S.EndsWith("]") Then Return S.Substring(1, S.Length - 2).Replace("]]", "]")
        If S.StartsWith("""") AndAlso S.EndsWith("""") Then Return S.Substring(1, S.Length - 2).Replace("""""", """")
        Return S
    End Function

    ''' <summary>A double-quoted PostgreSQL identifier.</summary>
    Private Shared Function Quote(S As String) As String
        Return """" & S.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' A name as PostgreSQL must get it: lower case, quoted when it is not a plain word or is a
    ''' word PostgreSQL reserves.
    ''' </summary>
    Private Shared Function Name(S As String) As String
        Dim L As String = Unbracket(S).ToLowerInvariant()
        If L = "" Then Return """"""
        Dim Plain As Boolean = (Char.IsLetter(L(0)) AndAlso AscW(L(0)) < 128) OrElse L(0) = "_"c
        For Each C As Char In L
            If Not ((AscW(C) < 128 AndAlso Char.IsLetterOrDigit(C)) OrElse C = "_"c) Then Plain = False
        Next
        If Plain AndAlso Not Reserved.Contains(L) Then Return L
        Return Quote(L)
    End Function

    ''' <summary>
    ''' A table or function name: dbo. is dropped, Db.dbo.T becomes the schema "db", #t stays a
    ''' temporary table "#t".
    ''' </summary>
    Private Function ObjectName(N As SchemaObjectName) As String
        Dim Base As String = Name(N.BaseIdentifier.Value)
        If N.DatabaseIdentifier IsNot Nothing AndAlso N.DatabaseIdentifier.Value <> "" Then
            Return Name(N.DatabaseIdentifier.Value) & "." & Base
        End If
        If N.SchemaIdentifier IsNot Nothing AndAlso Not N.SchemaIdentifier.Value.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then
            Return Name(N.SchemaIdentifier.Value) & "." & Base
        End If
        Return Base
    End Function

    Private Function TableReference(T As NamedTableReference) As String
        ' Table hints such as WITH (NOLOCK) have no counterpart: PostgreSQL readers never block.
        Return ObjectName(T.SchemaObject) & If(T.Alias Is Nothing, "", " AS " & Name(T.Alias.Value))
    End Function

    Private Function ColumnReference(C As ColumnReferenceExpression) As String
        If C.ColumnType = ColumnType.Wildcard AndAlso C.MultiPartIdentifier Is Nothing Then Return "*"
        Dim Parts As New List(Of String)
        If C.MultiPartIdentifier IsNot Nothing Then
            For Each I As Identifier In C.MultiPartIdentifier.Identifiers
                Parts.Add(I.Value)
            Next
        End If
        ' dbo.Table.Column: the schema part goes.
        If Parts.Count >= 3 AndAlso Parts(Parts.Count - 3).Equals("dbo", StringComparison.OrdinalIgnoreCase) Then Parts.RemoveAt(Parts.Count - 3)
        If Parts.Count = 1 AndAlso OutputNames IsNot Nothing AndAlso OutputNames.ContainsKey(Parts(0)) Then
            Return Quote(OutputNames(Parts(0)))
        End If
        Dim S As String = String.Join(".", Parts.Select(Function(p) Name(p)))
        If C.ColumnType = ColumnType.Wildcard Then S &= ".*"
        Return S
    End Function

#End Region

End Class
