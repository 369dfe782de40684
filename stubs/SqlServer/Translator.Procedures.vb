' Part of the stand-in for Microsoft SQL Server (stubs/SqlServer): CREATE FUNCTION and CREATE
' TRIGGER of T-SQL as PostgreSQL functions (SQL or PL/pgSQL) and triggers.
'
' Inside a body every @variable and @parameter is the PL/pgSQL variable v_<name> (lower case),
' @@ROWCOUNT is the row count of the statement before, @@FETCH_STATUS that of the last FETCH.
' A trigger is a statement-level trigger that sees the rows of the statement as the tables
' inserted and deleted, as in SQL Server.

Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Partial Public Class Translator

    ''' <summary>True while a function or trigger body is being rendered.</summary>
    Private Procedural As Boolean
    ''' <summary>The DECLARE section of the body being rendered.</summary>
    Private ReadOnly Declarations As New List(Of String)
    ''' <summary>The query of each cursor of the body, by cursor name.</summary>
    Private ReadOnly Cursors As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' In a multi-statement table-valued function: the table variable of RETURNS @t TABLE (...) and
    ''' the types of its columns; Nothing elsewhere.
    ''' </summary>
    Private ReturnTable As String
    Private ReadOnly ReturnTypes As New List(Of String)
    ''' <summary>In a trigger body: the setting that marks the trigger as running; Nothing elsewhere.</summary>
    Private TriggerGuard As String

    Private Shared Function BodyVariable(V As String) As String
        Return "v_" & V.TrimStart("@"c).ToLowerInvariant()
    End Function

    ''' <summary>
    ''' CREATE (or ALTER) FUNCTION. An inline table-valued function (RETURNS TABLE AS RETURN (SELECT ...))
    ''' becomes a SQL function returning the rows of a view of the same SELECT (which gives the
    ''' column types); a scalar function a PL/pgSQL function; a multi-statement table-valued function
    ''' (RETURNS @t TABLE (...)) a PL/pgSQL function returning a table, whose INSERT INTO @t gives rows.
    ''' </summary>
    Private Function CreateFunction(F As FunctionStatementBody) As String
        Dim FName As String = ObjectName(F.Name)
        Dim Params As New List(Of String)
        Dim ParamTypes As New List(Of String)
        For Each P As ProcedureParameter In F.Parameters
            Dim T As String = ParameterType(P.DataType)
            Params.Add(BodyVariable(P.VariableName.Value) & " " & T)
            ParamTypes.Add(T)
        Next
        Dim Signature As String = FName & "(" & String.Join(", ", Params) & ")"
        Dim Sb As New StringBuilder

        Dim Inline As SelectFunctionReturnType = TryCast(F.ReturnType, SelectFunctionReturnType)
        If Inline IsNot Nothing Then
            ' The view holds the shape of the rows: the SELECT with every parameter NULL.
            Dim Shape As String = Name(F.Name.BaseIdentifier.Value & "$shape")
            Dim i As Integer = 0
            For Each P As ProcedureParameter In F.Parameters
                Variables(P.VariableName.Value) = "CAST(NULL AS " & ParamTypes(i) & ")"
                i += 1
            Next
            Dim ShapeQuery As String = Render(Inline.SelectStatement.QueryExpression)
            Variables.Clear()
            Procedural = True
            Dim Body As String = Render(Inline.SelectStatement.QueryExpression)
            Procedural = False
            Sb.Append("DROP FUNCTION IF EXISTS ").Append(FName).Append(" CASCADE;" & vbLf)
            Sb.Append("DROP VIEW IF EXISTS ").Append(Shape).Append(" CASCADE;" & vbLf)
            Sb.Append("CREATE VIEW ").Append(Shape).Append(" AS ").Append(ShapeQuery).Append(";" & vbLf)
            Sb.Append("CREATE FUNCTION ").Append(Signature).Append(" RETURNS SETOF ").Append(Shape)
            Sb.Append(" LANGUAGE sql STABLE AS $tsql$ ").Append(Body).Append(" $tsql$")
            Return Sb.ToString()
        End If

        Dim Multi As TableValuedFunctionReturnType = TryCast(F.ReturnType, TableValuedFunctionReturnType)
        If Multi IsNot Nothing Then
            Dim Columns As New List(Of String)
            ReturnTypes.Clear()
            For Each Col As ColumnDefinition In Multi.DeclareTableVariableBody.Definition.ColumnDefinitions
                Dim T As String = MapType(Col.DataType, False)
                If T = "text" OrElse T.StartsWith("varchar") Then T = "citext"
                Columns.Add(Name(Col.ColumnIdentifier.Value) & " " & T)
                ReturnTypes.Add(T)
            Next
            ReturnTable = Multi.DeclareTableVariableBody.VariableName.Value
            Dim Rows As String
            Try
                Rows = ProcedureBody(F.StatementList)
            Finally
                ReturnTable = Nothing
            End Try
            Sb.Append("DROP FUNCTION IF EXISTS ").Append(FName).Append(" CASCADE;" & vbLf)
            Sb.Append("CREATE FUNCTION ").Append(Signature).Append(" RETURNS TABLE (").Append(String.Join(", ", Columns)).Append(")")
            ' The result columns are variables of the body too: a name in a query means the column.
            Sb.Append(" LANGUAGE plpgsql STABLE AS $tsql$" & vbLf & "#variable_conflict use_column" & vbLf).Append(DeclareSection()).Append("BEGIN" & vbLf)
            Sb.Append(Rows).Append("RETURN;" & vbLf & "END $tsql$")
            Return Sb.ToString()
        End If

        Dim Scalar As ScalarFunctionReturnType = TryCast(F.ReturnType, ScalarFunctionReturnType)
        If Scalar Is Nothing Then Return Render(F)
        Dim Statements As String = ProcedureBody(F.StatementList)
        Sb.Append("DROP FUNCTION IF EXISTS ").Append(FName).Append(" CASCADE;" & vbLf)
        Sb.Append("CREATE FUNCTION ").Append(Signature).Append(" RETURNS ").Append(ParameterType(Scalar.DataType))
        Sb.Append(" LANGUAGE plpgsql STABLE AS $tsql$" & vbLf).Append(DeclareSection()).Append("BEGIN" & vbLf)
        Sb.Append(Statements).Append("RETURN NULL;" & vbLf & "END $tsql$")
        Return Sb.ToString()
    End Function

    ''' <summary>
    ''' The type of a parameter or result: text rather than citext and bigint for every integer
    ''' type, so that any text or whole number fits, as T-SQL converts arguments silently.
    ''' </summary>
    Private Shared Function ParameterType(D As DataTypeReference) As String
        Dim T As String = MapType(D, True)
        If T = "citext" Then Return "text"
        If T = "integer" OrElse T = "smallint" Then Return "bigint"
        Return T
    End Function

    ''' <summary>
    ''' CREATE TRIGGER ... ON t FOR INSERT/UPDATE/DELETE AS body: a PL/pgSQL function and one
    ''' statement-level AFTER trigger per event, with the statement's rows as inserted/deleted.
    ''' As in SQL Server (recursive triggers off), a trigger does not fire again from its own body: a
    ''' transaction-local setting marks it as running (PostgreSQL fires statement triggers even for
    ''' no rows, so a trigger that changes its own table would never end).
    ''' </summary>
    Private Function CreateTrigger(T As CreateTriggerStatement) As String
        Dim TName As String = Name(T.Name.BaseIdentifier.Value)
        Dim Table As String = ObjectName(T.TriggerObject.Name)
        Dim Guard As String = "tsql.trigger_" & Text.RegularExpressions.Regex.Replace(T.Name.BaseIdentifier.Value.ToLowerInvariant(), "[^a-z0-9_]", "_")
        TriggerGuard = Guard
        Dim Statements As String
        Try
            Statements = ProcedureBody(T.StatementList)
        Finally
            TriggerGuard = Nothing
        End Try
        Dim Sb As New StringBuilder
        Sb.Append("CREATE OR REPLACE FUNCTION ").Append(TName).Append("() RETURNS trigger LANGUAGE plpgsql AS $tsql$" & vbLf)
        Sb.Append(DeclareSection()).Append("BEGIN" & vbLf)
        Sb.Append("IF current_setting('").Append(Guard).Append("', true) = 'on' THEN RETURN NULL; END IF;" & vbLf)
        Sb.Append("PERFORM set_config('").Append(Guard).Append("', 'on', true);" & vbLf)
        Sb.Append(Statements)
        Sb.Append("PERFORM set_config('").Append(Guard).Append("', 'off', true);" & vbLf)
        Sb.Append("RETURN NULL;" & vbLf & "END $tsql$")
        For Each A As TriggerAction In T.TriggerActions
            Dim Ev As String = Nothing
            Dim Refs As String = Nothing
            Select Case A.TriggerActionType
                Case TriggerActionType.Insert : Ev = "INSERT" : Refs = "NEW TABLE AS inserted"
                Case TriggerActionType.Update : Ev = "UPDATE" : Refs = "OLD TABLE AS deleted NEW TABLE AS inserted"
                Case TriggerActionType.Delete : Ev = "DELETE" : Refs = "OLD TABLE AS deleted"
            End Select
            If Ev Is Nothing Then Continue For
            Dim Trig As String = Name(T.Name.BaseIdentifier.Value & If(T.TriggerActions.Count > 1, "_" & Ev.ToLowerInvariant(), ""))
            Sb.Append(";" & vbLf & "DROP TRIGGER IF EXISTS ").Append(Trig).Append(" ON ").Append(Table)
            Sb.Append(";" & vbLf & "CREATE TRIGGER ").Append(Trig).Append(" AFTER ").Append(Ev).Append(" ON ").Append(Table)
            Sb.Append(" REFERENCING ").Append(Refs).Append(" FOR EACH STATEMENT EXECUTE FUNCTION ").Append(TName).Append("()")
        Next
        Return Sb.ToString()
    End Function

    ''' <summary>Renders the statements of a body, collecting its declarations.</summary>
    Private Function ProcedureBody(L As StatementList) As String
        Procedural = True
        Declarations.Clear()
        Cursors.Clear()
        Declarations.Add("tsql_rowcount bigint := 0;")
        Declarations.Add("tsql_fetch integer := -1;")
        Dim Sb As New StringBuilder
        For Each S As TSqlStatement In L.Statements
            Sb.Append(ProcStatement(S))
        Next
        Procedural = False
        Return Sb.ToString()
    End Function

    Private Function DeclareSection() As String
        Return "DECLARE" & vbLf & String.Join(vbLf, Declarations) & vbLf
    End Function

    ''' <summary>One statement of a body as PL/pgSQL (ending in a semicolon and a new line).</summary>
    Private Function ProcStatement(S As TSqlStatement) As String
        Const RowCount As String = "GET DIAGNOSTICS tsql_rowcount = ROW_COUNT;" & vbLf
        If TypeOf S Is DeclareVariableStatement Then
            Dim Sb As New StringBuilder
            For Each D As DeclareVariableElement In CType(S, DeclareVariableStatement).Declarations
                Declarations.Add(BodyVariable(D.VariableName.Value) & " " & CastType(D.DataType) & ";")
                If D.Value IsNot Nothing Then Sb.Append(BodyVariable(D.VariableName.Value)).Append(" := ").Append(Render(D.Value)).Append(";" & vbLf)
            Next
            Return Sb.ToString()
        End If
        If TypeOf S Is SetVariableStatement Then
            Dim V As SetVariableStatement = S
            Return BodyVariable(V.Variable.Name) & " := " & Render(V.Expression) & ";" & vbLf
        End If
        If TypeOf S Is DeclareCursorStatement Then
            Dim C As DeclareCursorStatement = S
            Declarations.Add(Name(C.Name.Value) & " refcursor;")
            Cursors(C.Name.Value) = Render(C.CursorDefinition.Select.QueryExpression)
            Return ""
        End If
        If TypeOf S Is OpenCursorStatement Then
            Dim C As String = CType(S, OpenCursorStatement).Cursor.Name.Value
            Return "OPEN " & Name(C) & " FOR " & Cursors(C) & ";" & vbLf
        End If
        If TypeOf S Is FetchCursorStatement Then
            Dim F As FetchCursorStatement = S
            Return "FETCH " & Name(F.Cursor.Name.Value) & " INTO " & String.Join(", ", F.IntoVariables.Select(Function(v) BodyVariable(v.Name))) & ";" & vbLf &
                   "tsql_fetch := CASE WHEN FOUND THEN 0 ELSE -1 END;" & vbLf
        End If
        If TypeOf S Is CloseCursorStatement Then Return "CLOSE " & Name(CType(S, CloseCursorStatement).Cursor.Name.Value) & ";" & vbLf
        If TypeOf S Is DeallocateCursorStatement Then Return ""
        If TypeOf S Is WhileStatement Then
            Dim W As WhileStatement = S
            Return "WHILE " & Condition(W.Predicate) & " LOOP" & vbLf & ProcStatement(W.Statement) & "END LOOP;" & vbLf
        End If
        If TypeOf S Is IfStatement Then
            Dim I As IfStatement = S
            Dim Sb As New StringBuilder("IF " & Condition(I.Predicate) & " THEN" & vbLf & ProcStatement(I.ThenStatement))
            If I.ElseStatement IsNot Nothing Then Sb.Append("ELSE" & vbLf).Append(ProcStatement(I.ElseStatement))
            Return Sb.Append("END IF;" & vbLf).ToString()
        End If
        If TypeOf S Is BeginEndBlockStatement Then
            Dim Sb As New StringBuilder
            For Each X As TSqlStatement In CType(S, BeginEndBlockStatement).StatementList.Statements
                Sb.Append(ProcStatement(X))
            Next
            Return Sb.ToString()
        End If
        If TypeOf S Is InsertStatement AndAlso ReturnTable IsNot Nothing Then
            ' INSERT INTO @t SELECT/VALUES in a table-valued function: the rows are the function's result.
            Dim I As InsertSpecification = CType(S, InsertStatement).InsertSpecification
            Dim V As VariableTableReference = TryCast(I.Target, VariableTableReference)
            If V IsNot Nothing AndAlso V.Variable.Name.Equals(ReturnTable, StringComparison.OrdinalIgnoreCase) Then
                Dim Source As String
                Dim Sel As SelectInsertSource = TryCast(I.InsertSource, SelectInsertSource)
                If Sel IsNot Nothing Then Source = Render(Sel.Select) Else Source = Render(I.InsertSource)
                Dim Cols As New List(Of String)
                Dim Casts As New List(Of String)
                For k As Integer = 0 To ReturnTypes.Count - 1
                    Cols.Add("c" & k)
                    Casts.Add("CAST(q.c" & k & " AS " & ReturnTypes(k) & ")")
                Next
                Return "RETURN QUERY SELECT " & String.Join(", ", Casts) & " FROM (" & Source & ") AS q(" & String.Join(", ", Cols) & ");" & vbLf
            End If
        End If
        If TypeOf S Is ReturnStatement Then
            Dim R As ReturnStatement = S
            If R.Expression Is Nothing AndAlso ReturnTable IsNot Nothing Then Return "RETURN;" & vbLf
            If TriggerGuard IsNot Nothing Then Return "PERFORM set_config('" & TriggerGuard & "', 'off', true);" & vbLf & "RETURN NULL;" & vbLf
            If R.Expression Is Nothing Then Return "RETURN NULL;" & vbLf
            Return "RETURN " & Render(R.Expression) & ";" & vbLf
        End If
        If TypeOf S Is SelectStatement Then
            Dim Sel As SelectStatement = S
            Dim Q As QuerySpecification = TryCast(Sel.QueryExpression, QuerySpecification)
            If Q IsNot Nothing AndAlso Q.SelectElements.Count > 0 AndAlso TypeOf Q.SelectElements(0) Is SelectSetVariable Then
                ' SELECT @a = x, @b = y FROM ...: SELECT x, y INTO v_a, v_b FROM ...
                Dim Vars As New List(Of String)
                Dim Exprs As New List(Of String)
                For Each E As SelectSetVariable In Q.SelectElements.OfType(Of SelectSetVariable)()
                    Vars.Add(BodyVariable(E.Variable.Name))
                    Exprs.Add(Render(E.Expression))
                Next
                Dim Sb As New StringBuilder("SELECT " & String.Join(", ", Exprs) & " INTO " & String.Join(", ", Vars))
                If Q.FromClause IsNot Nothing Then Sb.Append(" ").Append(Render(Q.FromClause))
                If Q.WhereClause IsNot Nothing Then Sb.Append(" ").Append(Render(Q.WhereClause))
                If Q.GroupByClause IsNot Nothing Then Sb.Append(" ").Append(Render(Q.GroupByClause))
                If Q.HavingClause IsNot Nothing Then Sb.Append(" ").Append(Render(Q.HavingClause))
                Sb.Append(OrderAndLimit(Q.OrderByClause, Q.TopRowFilter))
                Return Sb.Append(";" & vbLf).Append(RowCount).ToString()
            End If
            If Sel.Into IsNot Nothing Then
                ' A temporary table made in a body lives as long as the body in SQL Server.
                Return "DROP TABLE IF EXISTS " & ObjectName(Sel.Into) & ";" & vbLf & Statement(S) & ";" & vbLf & RowCount
            End If
            ' A SELECT of a body only counts its rows here (for @@ROWCOUNT).
            Dim Text As String = Statement(S)
            Return "PERFORM 1 FROM (" & Text & ") AS tsql_rows;" & vbLf & RowCount
        End If
        If TypeOf S Is PredicateSetStatement OrElse TypeOf S Is PrintStatement Then Return ""
        Dim Other As String = Statement(S)
        If Other = "" Then Return ""
        Return Other & ";" & vbLf & RowCount
    End Function

End Class
