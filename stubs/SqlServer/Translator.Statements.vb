' Part of the stand-in for Microsoft SQL Server (stubs/SqlServer): the statements of a T-SQL batch
' (SELECT [INTO], INSERT, UPDATE ... FROM, DELETE, CREATE/ALTER/DROP TABLE, CREATE INDEX, IF,
' DECLARE, USE) translated one by one.

Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Partial Public Class Translator

    ''' <summary>Translates one statement; "" for a statement with nothing to do here.</summary>
    Private Function Statement(S As TSqlStatement) As String
        If TypeOf S Is SelectStatement Then Return SelectStatementText(CType(S, SelectStatement))
        If TypeOf S Is InsertStatement Then Return Insert(CType(S, InsertStatement).InsertSpecification)
        If TypeOf S Is UpdateStatement Then Return Update(CType(S, UpdateStatement).UpdateSpecification)
        If TypeOf S Is DeleteStatement Then Return Delete(CType(S, DeleteStatement).DeleteSpecification)
        If TypeOf S Is CreateTableStatement Then Return CreateTable(CType(S, CreateTableStatement), False)
        If TypeOf S Is AlterTableAddTableElementStatement Then Return AlterTableAdd(CType(S, AlterTableAddTableElementStatement))
        If TypeOf S Is AlterTableAlterColumnStatement Then
            Dim A As AlterTableAlterColumnStatement = S
            Dim Col As String = Name(A.ColumnIdentifier.Value)
            Dim T As String = "ALTER TABLE " & ObjectName(A.SchemaObjectName) & " ALTER COLUMN " & Col & " TYPE " & MapType(A.DataType, True) &
                              " USING " & Col & "::" & MapType(A.DataType, True)
            If A.AlterTableAlterColumnOption = AlterTableAlterColumnOption.Null Then T &= ", ALTER COLUMN " & Col & " DROP NOT NULL"
            If A.AlterTableAlterColumnOption = AlterTableAlterColumnOption.NotNull Then T &= ", ALTER COLUMN " & Col & " SET NOT NULL"
            Return T
        End If
        If TypeOf S Is AlterTableDropTableElementStatement Then
            Dim A As AlterTableDropTableElementStatement = S
            Return "ALTER TABLE " & ObjectName(A.SchemaObjectName) & " " & String.Join(", ", A.AlterTableDropTableElements.Select(
                Function(e) If(e.TableElementType = TableElementType.Column, "DROP COLUMN ", "DROP CONSTRAINT ") & Name(e.Name.Value)))
        End If
        If TypeOf S Is DropTableStatement Then Return DropTable(CType(S, DropTableStatement), False)
        If TypeOf S Is CreateIndexStatement Then Return CreateIndex(CType(S, CreateIndexStatement))
        If TypeOf S Is TruncateTableStatement Then Return "TRUNCATE TABLE " & ObjectName(CType(S, TruncateTableStatement).TableName)
        If TypeOf S Is IfStatement Then Return IfText(CType(S, IfStatement))
        If TypeOf S Is BeginEndBlockStatement Then
            Return String.Join(";" & vbLf, CType(S, BeginEndBlockStatement).StatementList.Statements.Select(Function(x) Statement(x)).Where(Function(x) x <> ""))
        End If
        If TypeOf S Is DeclareVariableStatement Then
            For Each D As DeclareVariableElement In CType(S, DeclareVariableStatement).Declarations
                Dim Value As String = If(D.Value Is Nothing, "NULL", Render(D.Value))
                Variables(D.VariableName.Value) = "CAST(" & Value & " AS " & CastType(D.DataType) & ")"
            Next
            Return ""
        End If
        If TypeOf S Is SetVariableStatement Then
            Dim V As SetVariableStatement = S
            Variables(V.Variable.Name) = Render(V.Expression)
            Return ""
        End If
        If TypeOf S Is UseStatement Then
            ' SQL Server's USE switches to another database. Here it only puts a schema of that
            ' name on the search path, ahead of public.
            Return "SET search_path TO " & Name(CType(S, UseStatement).DatabaseName.Value) & ", public"
        End If
        If TypeOf S Is CreateDatabaseStatement Then
            ' SQL Server's CREATE DATABASE makes a database and fails if one of that name exists.
            ' Here it makes a schema, and IF NOT EXISTS lets it pass silently when the schema is
            ' already there.
            Return "CREATE SCHEMA IF NOT EXISTS " & Name(CType(S, CreateDatabaseStatement).DatabaseName.Value)
        End If
        If TypeOf S Is BeginTransactionStatement Then Return "BEGIN"
        If TypeOf S Is CommitTransactionStatement Then Return "COMMIT"
        If TypeOf S Is RollbackTransactionStatement Then Return "ROLLBACK"
        ' These statements give "" and so have no effect here. In SQL Server, PRINT sends a
        ' message, SET ROWCOUNT stops a statement after that many rows, and SET IDENTITY_INSERT
        ' governs explicit identity values.
        If TypeOf S Is PredicateSetStatement OrElse TypeOf S Is SetIdentityInsertStatement OrElse
           TypeOf S Is PrintStatement OrElse TypeOf S Is SetRowCountStatement Then Return ""
        If TypeOf S Is CreateFunctionStatement OrElse TypeOf S Is AlterFunctionStatement OrElse TypeOf S Is CreateOrAlterFunctionStatement Then
            Return CreateFunction(CType(S, FunctionStatementBody))
        End If
        If TypeOf S Is CreateTriggerStatement Then Return CreateTrigger(CType(S, CreateTriggerStatement))
        If TypeOf S Is DropTriggerStatement Then
            ' DROP TRIGGER drops a function of the trigger's name, with CASCADE, rather than a
            ' trigger.
            Return String.Join(";" & vbLf, CType(S, DropTriggerStatement).Objects.Select(Function(o) "DROP FUNCTION IF EXISTS " & ObjectName(o) & "() CASCADE"))
        End If
        If TypeOf S Is DropFunctionStatement Then
            Return String.Join(";" & vbLf, CType(S, DropFunctionStatement).Objects.Select(Function(o) "DROP FUNCTION IF EXISTS " & ObjectName(o)))
        End If
        If TypeOf S Is CreateViewStatement Then
            Dim V As CreateViewStatement = S
            ' OR REPLACE lets this replace an existing view, where SQL Server's CREATE VIEW fails
            ' if the view exists.
            Return "CREATE OR REPLACE VIEW " & ObjectName(V.SchemaObjectName) & " AS " & Render(V.SelectStatement.QueryExpression)
        End If
        Return Render(S)
    End Function

    ''' <summary>
    ''' A SELECT: with INTO it makes the table (CREATE [TEMP] TABLE ... AS); with @v = expr and no
    ''' table it sets batch variables; otherwise its result set keeps the names as written.
    ''' </summary>
    Private Function SelectStatementText(S As SelectStatement) As String
        Dim Q As QueryExpression = S.QueryExpression
        Dim Spec As QuerySpecification = TryCast(Q, QuerySpecification)
        If Spec IsNot Nothing AndAlso Spec.SelectElements.Count > 0 AndAlso TypeOf Spec.SelectElements(0) Is SelectSetVariable Then
            For Each E As SelectSetVariable In Spec.SelectElements.OfType(Of SelectSetVariable)()
                Dim Value As String = Render(E.Expression)
                If Spec.FromClause IsNot Nothing Then
                    ' LIMIT 1 keeps a single row. SQL Server assigns the variable once for each
                    ' row, so there it ends up holding the value from the last row processed.
                    Value = "SELECT " & Value & " " & Render(Spec.FromClause) &
                            If(Spec.WhereClause Is Nothing, "", " " & Render(Spec.WhereClause)) & " LIMIT 1"
                End If
                Variables(E.Variable.Name) = Value
            Next
            Return ""
        End If
        If S.Into IsNot Nothing Then
            Dim Target As String = ObjectName(S.Into)
            Dim Temp As Boolean = S.Into.BaseIdentifier.Value.StartsWith("#")
            IntoSpec = TryCast(Q, QuerySpecification)
            Return "CREATE " & If(Temp, "TEMP ", "") & "TABLE " & Target & " AS " & Render(Q)
        End If
        Dim Top As QuerySpecification = FirstSpec(Q)
        If Top IsNot Nothing Then TopLevel.Add(Top)
        Return Render(Q)
    End Function

    Private Shared Function FirstSpec(Q As QueryExpression) As QuerySpecification
        While True
            If TypeOf Q Is QuerySpecification Then Return CType(Q, QuerySpecification)
            If TypeOf Q Is BinaryQueryExpression Then
                Q = CType(Q, BinaryQueryExpression).FirstQueryExpression
            ElseIf TypeOf Q Is QueryParenthesisExpression Then
                Q = CType(Q, QueryParenthesisExpression).QueryExpression
            Else
                Return Nothing
            End If
        End While
        Return Nothing
    End Function

    Private Function TargetName(T As TableReference) As String
        Dim N As NamedTableReference = TryCast(T, NamedTableReference)
        If N IsNot Nothing Then Return ObjectName(N.SchemaObject)
        Return Render(T)
    End Function

    Private Function Insert(I As InsertSpecification) As String
        Dim Sb As New StringBuilder("INSERT INTO ")
        Sb.Append(TargetName(I.Target))
        If I.Columns.Count > 0 Then
            Sb.Append(" (").Append(String.Join(", ", I.Columns.Select(
                Function(c) Name(c.MultiPartIdentifier.Identifiers(c.MultiPartIdentifier.Count - 1).Value)))).Append(")")
        End If
        Dim Source As SelectInsertSource = TryCast(I.InsertSource, SelectInsertSource)
        Dim Rows As ValuesInsertSource = TryCast(I.InsertSource, ValuesInsertSource)
        If Source IsNot Nothing Then
            Sb.Append(" ").Append(Render(Source.Select))
        ElseIf Rows IsNot Nothing AndAlso I.Columns.Count > 0 AndAlso Not Rows.IsDefaultValues Then
            ' VALUES row by row, so that a value for a hierarchyid column is parsed.
            Dim Cols As List(Of String) = I.Columns.Select(Function(c) c.MultiPartIdentifier.Identifiers(c.MultiPartIdentifier.Count - 1).Value).ToList()
            Sb.Append(" VALUES ").Append(String.Join(", ", Rows.RowValues.Select(
                Function(r) "(" & String.Join(", ", r.ColumnValues.Select(
                    Function(v, k) If(k < Cols.Count, HierarchyValue(Cols(k), Render(v)), Render(v)))) & ")")))
        Else
            Sb.Append(" ").Append(Render(I.InsertSource))
        End If
        Sb.Append(Returning(I.OutputClause))
        Return Sb.ToString()
    End Function

    ''' <summary>OUTPUT INSERTED.x / DELETED.x becomes RETURNING x.</summary>
    Private Function Returning(O As OutputClause) As String
        If O Is Nothing Then Return ""
        Dim Cols As New List(Of String)
        For Each E As SelectElement In O.SelectColumns
            Dim SE As SelectScalarExpression = TryCast(E, SelectScalarExpression)
            Dim C As ColumnReferenceExpression = If(SE Is Nothing, Nothing, TryCast(SE.Expression, ColumnReferenceExpression))
            If C IsNot Nothing AndAlso C.MultiPartIdentifier IsNot Nothing Then
                Dim Col As String = C.MultiPartIdentifier.Identifiers(C.MultiPartIdentifier.Count - 1).Value
                Cols.Add(Name(Col) & " AS " & Quote(If(SE.ColumnName IsNot Nothing, SE.ColumnName.Value, Col)))
            ElseIf SE IsNot Nothing Then
                Cols.Add(Render(SE.Expression))
            Else
                Cols.Add("*")
            End If
        Next
        Return " RETURNING " & String.Join(", ", Cols)
    End Function

    ''' <summary>
    ''' Finds, in a FROM clause, the table that an UPDATE or DELETE target names (by alias or by
    ''' table name).
    ''' </summary>
    Private Shared Function FindTarget(T As TableReference, Target As String) As NamedTableReference
        Dim N As NamedTableReference = TryCast(T, NamedTableReference)
        If N IsNot Nothing Then
            If N.Alias IsNot Nothing Then
                If N.Alias.Value.Equals(Target, StringComparison.OrdinalIgnoreCase) Then Return N
                Return Nothing
            End If
            If N.SchemaObject.BaseIdentifier.Value.Equals(Target, StringComparison.OrdinalIgnoreCase) Then Return N
            Return Nothing
        End If
        Dim J As JoinTableReference = TryCast(T, JoinTableReference)
        If J IsNot Nothing Then
            Return If(FindTarget(J.FirstTableReference, Target), FindTarget(J.SecondTableReference, Target))
        End If
        Dim P As JoinParenthesisTableReference = TryCast(T, JoinParenthesisTableReference)
        If P IsNot Nothing Then Return FindTarget(P.Join, Target)
        Return Nothing
    End Function

    ''' <summary>
    ''' UPDATE. T-SQL's UPDATE t SET ... FROM t JOIN ... names the target again inside FROM, where
    ''' PostgreSQL's FROM may not: there the FROM, WHERE and the new values are worked out in a
    ''' subquery over the whole T-SQL FROM clause, whose rows are tied to the target's by ctid.
    ''' </summary>
    Private Function Update(U As UpdateSpecification) As String
        Dim TargetRef As NamedTableReference = TryCast(U.Target, NamedTableReference)
        Dim Where As String = If(U.WhereClause Is Nothing, "", Condition(U.WhereClause.SearchCondition))
        Dim InFrom As NamedTableReference = Nothing
        If U.FromClause IsNot Nothing AndAlso TargetRef IsNot Nothing Then
            For Each T As TableReference In U.FromClause.TableReferences
                If InFrom Is Nothing Then InFrom = FindTarget(T, TargetRef.SchemaObject.BaseIdentifier.Value)
            Next
        End If
        Dim Joined As Boolean = InFrom IsNot Nothing AndAlso Not (U.FromClause.TableReferences.Count = 1 AndAlso U.FromClause.TableReferences(0) Is InFrom)
        Dim Sets As New List(Of String)
        Dim SourceValues As New List(Of String)
        For Each C As SetClause In U.SetClauses
            Dim A As AssignmentSetClause = TryCast(C, AssignmentSetClause)
            If A Is Nothing OrElse A.Column Is Nothing Then Continue For
            Dim Col As String = ColumnName(A.Column)
            Dim Value As String = Render(A.NewValue)
            Select Case A.AssignmentKind
                Case AssignmentKind.AddEquals : Value = Col & " + " & Value
                Case AssignmentKind.SubtractEquals : Value = Col & " - " & Value
            End Select
            Value = HierarchyValue(A.Column.MultiPartIdentifier.Identifiers(A.Column.MultiPartIdentifier.Count - 1).Value, Value)
            If Joined AndAlso ReadsColumns(A.NewValue) Then
                SourceValues.Add(Value & " AS ""v" & SourceValues.Count & """")
                Value = """upd_source"".""v" & (SourceValues.Count - 1) & """"
            End If
            Sets.Add(Col & " = " & Value)
        Next
        Dim Sb As New StringBuilder("UPDATE ")
        If InFrom Is Nothing Then
            ' UPDATE t SET ... [FROM other tables] WHERE ...: the same in PostgreSQL.
            Sb.Append(TargetName(U.Target)).Append(" SET ").Append(String.Join(", ", Sets))
            If U.FromClause IsNot Nothing Then Sb.Append(" ").Append(Render(U.FromClause))
            If Where <> "" Then Sb.Append(" WHERE ").Append(Where)
            Return Sb.ToString() & Returning(U.OutputClause)
        End If
        If Not Joined Then
            ' UPDATE t SET ... FROM t [AS a] WHERE ...: the FROM only names the target again.
            Sb.Append(TableReference(InFrom)).Append(" SET ").Append(String.Join(", ", Sets))
            If Where <> "" Then Sb.Append(" WHERE ").Append(Where)
            Return Sb.ToString() & Returning(U.OutputClause)
        End If
        Dim Ref As String = If(InFrom.Alias IsNot Nothing, Name(InFrom.Alias.Value), ObjectName(InFrom.SchemaObject))
        SourceValues.Insert(0, Ref & ".ctid AS ""upd_ctid""")
        Sb.Append(ObjectName(InFrom.SchemaObject)).Append(" AS ""upd_target""")
        Sb.Append(" SET ").Append(String.Join(", ", Sets))
        Sb.Append(" FROM (SELECT ").Append(String.Join(", ", SourceValues)).Append(" ").Append(Render(U.FromClause))
        If Where <> "" Then Sb.Append(" WHERE ").Append(Where)
        Sb.Append(") AS ""upd_source"" WHERE ""upd_target"".ctid = ""upd_source"".""upd_ctid""")
        Return Sb.ToString() & Returning(U.OutputClause)
    End Function

    ''' <summary>True when an expression reads a column (so that it must be worked out in the FROM).</summary>
    Private Function ReadsColumns(E As TSqlFragment) As Boolean
        For i As Integer = E.FirstTokenIndex To E.LastTokenIndex
            Dim L As List(Of TSqlFragment) = Nothing
            If Starts.TryGetValue(i, L) AndAlso L.Any(Function(f) TypeOf f Is ColumnReferenceExpression AndAlso f.LastTokenIndex <= E.LastTokenIndex) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' DELETE [FROM] t WHERE ...; DELETE t FROM t JOIN ... picks the rows by ctid from a subquery
    ''' over the T-SQL FROM clause, as UPDATE does.
    ''' </summary>
    Private Function Delete(D As DeleteSpecification) As String
        Dim TargetRef As NamedTableReference = TryCast(D.Target, NamedTableReference)
        Dim Where As String = If(D.WhereClause Is Nothing, "", Condition(D.WhereClause.SearchCondition))
        Dim Sb As New StringBuilder("DELETE FROM ")
        Dim InFrom As NamedTableReference = Nothing
        If D.FromClause IsNot Nothing AndAlso TargetRef IsNot Nothing Then
            For Each T As TableReference In D.FromClause.TableReferences
                If InFrom Is Nothing Then InFrom = FindTarget(T, TargetRef.SchemaObject.BaseIdentifier.Value)
            Next
        End If
        If D.FromClause Is Nothing Then
            Sb.Append(TargetName(D.Target))
            If Where <> "" Then Sb.Append(" WHERE ").Append(Where)
            Return Sb.ToString() & Returning(D.OutputClause)
        End If
        ' Neither this USING form nor the ctid form below appends Returning, so an OUTPUT clause
        ' on a DELETE with a FROM clause yields no rows here. SQL Server returns them.
        If InFrom Is Nothing Then
            Sb.Append(TargetName(D.Target)).Append(" USING ").Append(String.Join(", ", D.FromClause.TableReferences.Select(Function(t) Render(t))))
            If Where <> "" Then Sb.Append(" WHERE ").Append(Where)
            Return Sb.ToString()
        End If
        Dim Ref As String = If(InFrom.Alias IsNot Nothing, Name(InFrom.Alias.Value), ObjectName(InFrom.SchemaObject))
        Sb.Append(ObjectName(InFrom.SchemaObject)).Append(" AS ""del_target"" WHERE ""del_target"".ctid IN (SELECT ").Append(Ref).Append(".ctid ")
        Sb.Append(Render(D.FromClause))
        If Where <> "" Then Sb.Append(" WHERE ").Append(Where)
        Return Sb.ToString() & ")"
    End Function

#Region "Tables"

    ''' <summary>
    ''' CREATE TABLE in SQL Server's form: IDENTITY becomes an identity column (kept in step with
    ''' explicitly inserted keys by the prelude's trigger), bit becomes boolean, text types citext;
    ''' filegroups, COLLATE, CLUSTERED and index options have no counterpart and go.
    ''' </summary>
    Private Function CreateTable(C As CreateTableStatement, IfNotExists As Boolean) As String
        Dim TableName As String = ObjectName(C.SchemaObjectName)
        Dim Temp As Boolean = C.SchemaObjectName.BaseIdentifier.Value.StartsWith("#")
        Dim Items As New List(Of String)
        Dim Identity As New List(Of String)
        For Each Col As ColumnDefinition In C.Definition.ColumnDefinitions
            Items.Add(ColumnText(Col, Identity))
        Next
        For Each K As ConstraintDefinition In C.Definition.TableConstraints
            Dim S As String = ConstraintText(K)
            If S <> "" Then Items.Add(S)
        Next
        Dim Sb As New StringBuilder("CREATE ")
        If Temp Then Sb.Append("TEMP ")
        Sb.Append("TABLE ")
        If IfNotExists Then Sb.Append("IF NOT EXISTS ")
        Sb.Append(TableName).Append(" (").Append(String.Join(", ", Items)).Append(")")
        For Each I As String In Identity
            Sb.Append(";" & vbLf & "CREATE OR REPLACE TRIGGER ").Append(Quote("identity_" & I)).Append(" BEFORE INSERT ON ").Append(TableName)
            Sb.Append(" FOR EACH ROW EXECUTE FUNCTION tsql_identity_sync('").Append(I).Append("')")
        Next
        For Each Col As ColumnDefinition In C.Definition.ColumnDefinitions
            If Col.Index IsNot Nothing Then
                Sb.Append(";" & vbLf & "CREATE INDEX ON ").Append(TableName).Append(" (").Append(Name(Col.ColumnIdentifier.Value)).Append(")")
            End If
        Next
        For Each Ix As IndexDefinition In C.Definition.Indexes
            Sb.Append(";" & vbLf & "CREATE ").Append(If(Ix.Unique, "UNIQUE ", "")).Append("INDEX ON ").Append(TableName).Append(" (")
            Sb.Append(String.Join(", ", Ix.Columns.Select(Function(x) ColumnName(x.Column)))).Append(")")
        Next
        Return Sb.ToString()
    End Function

    Private Shared Function ColumnName(C As ColumnReferenceExpression) As String
        Return Name(C.MultiPartIdentifier.Identifiers(C.MultiPartIdentifier.Count - 1).Value)
    End Function

    Private Function ColumnText(Col As ColumnDefinition, Identity As List(Of String)) As String
        Dim N As String = Name(Col.ColumnIdentifier.Value)
        ' The column is always typed numeric here, whatever its expression. SQL Server takes a
        ' computed column's type from the expression.
        If Col.ComputedColumnExpression IsNot Nothing Then
            ' A computed column is worked out when read in SQL Server; stored here.
            Return N & " " & "numeric GENERATED ALWAYS AS (" & Render(Col.ComputedColumnExpression) & ") STORED"
        End If
        Dim Sb As New StringBuilder(N & " " & MapType(Col.DataType, True))
        If MapType(Col.DataType, True) = "ltree" Then HierarchyColumns(Col.ColumnIdentifier.Value.ToLowerInvariant()) = True
        If Col.IdentityOptions IsNot Nothing Then
            Dim Seed As String = If(Col.IdentityOptions.IdentitySeed Is Nothing, "1", Render(Col.IdentityOptions.IdentitySeed))
            Dim Inc As String = If(Col.IdentityOptions.IdentityIncrement Is Nothing, "1", Render(Col.IdentityOptions.IdentityIncrement))
            Sb.Append(" GENERATED BY DEFAULT AS IDENTITY (START WITH " & Seed & " INCREMENT BY " & Inc & ")")
            Identity.Add(N.Trim(""""c))
        End If
        If Col.DefaultConstraint IsNot Nothing Then Sb.Append(" DEFAULT ").Append(Render(Col.DefaultConstraint.Expression))
        For Each K As ConstraintDefinition In Col.Constraints
            Dim NC As NullableConstraintDefinition = TryCast(K, NullableConstraintDefinition)
            If NC IsNot Nothing Then
                Sb.Append(If(NC.Nullable, " NULL", " NOT NULL"))
                Continue For
            End If
            Dim U As UniqueConstraintDefinition = TryCast(K, UniqueConstraintDefinition)
            If U IsNot Nothing Then
                Sb.Append(If(U.IsPrimaryKey, " PRIMARY KEY", " UNIQUE"))
                Continue For
            End If
            Dim CK As CheckConstraintDefinition = TryCast(K, CheckConstraintDefinition)
            If CK IsNot Nothing Then Sb.Append(" CHECK (").Append(Condition(CK.CheckCondition)).Append(")")
            Dim D As DefaultConstraintDefinition = TryCast(K, DefaultConstraintDefinition)
            If D IsNot Nothing Then Sb.Append(" DEFAULT ").Append(Render(D.Expression))
        Next
        Return Sb.ToString()
    End Function

    ''' <summary>A table constraint. Key names are left to PostgreSQL (index names are per schema there).</summary>
    Private Function ConstraintText(K As ConstraintDefinition) As String
        Dim U As UniqueConstraintDefinition = TryCast(K, UniqueConstraintDefinition)
        If U IsNot Nothing Then
            Return If(U.IsPrimaryKey, "PRIMARY KEY (", "UNIQUE (") & String.Join(", ", U.Columns.Select(Function(c) ColumnName(c.Column))) & ")"
        End If
        Dim CK As CheckConstraintDefinition = TryCast(K, CheckConstraintDefinition)
        If CK IsNot Nothing Then Return "CHECK (" & Condition(CK.CheckCondition) & ")"
        Dim FK As ForeignKeyConstraintDefinition = TryCast(K, ForeignKeyConstraintDefinition)
        If FK IsNot Nothing Then
            Return "FOREIGN KEY (" & String.Join(", ", FK.Columns.Select(Function(c) Name(c.Value))) & ") REFERENCES " &
                   ObjectName(FK.ReferenceTableName) & " (" & String.Join(", ", FK.ReferencedTableColumns.Select(Function(c) Name(c.Value))) & ")"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' ALTER TABLE t ADD columns / constraints; a DEFAULT ... FOR col constraint sets the
    ''' column's default.
    ''' </summary>
    Private Function AlterTableAdd(A As AlterTableAddTableElementStatement) As String
        Dim TableName As String = ObjectName(A.SchemaObjectName)
        Dim Actions As New List(Of String)
        Dim Identity As New List(Of String)
        For Each Col As ColumnDefinition In A.Definition.ColumnDefinitions
            Actions.Add("ADD COLUMN " & ColumnText(Col, Identity))
        Next
        For Each K As ConstraintDefinition In A.Definition.TableConstraints
            Dim D As DefaultConstraintDefinition = TryCast(K, DefaultConstraintDefinition)
            If D IsNot Nothing Then
                Actions.Add("ALTER COLUMN " & Name(D.Column.Value) & " SET DEFAULT " & Render(D.Expression))
            Else
                Dim S As String = ConstraintText(K)
                If S <> "" Then Actions.Add("ADD " & S)
            End If
        Next
        Dim Result As String = "ALTER TABLE " & TableName & " " & String.Join(", ", Actions)
        For Each I As String In Identity
            Result &= ";" & vbLf & "CREATE OR REPLACE TRIGGER " & Quote("identity_" & I) & " BEFORE INSERT ON " & TableName &
                      " FOR EACH ROW EXECUTE FUNCTION tsql_identity_sync('" & I & "')"
        Next
        Return Result
    End Function

    Private Function DropTable(D As DropTableStatement, IfExists As Boolean) As String
        Return "DROP TABLE " & If(IfExists OrElse D.IsIfExists, "IF EXISTS ", "") & String.Join(", ", D.Objects.Select(Function(o) ObjectName(o)))
    End Function

    Private Function CreateIndex(C As CreateIndexStatement) As String
        ' The index name and any INCLUDE or WITH options are not passed on; the generated
        ' statement leaves the name to PostgreSQL. In SQL Server the index keeps the name given.
        Return "CREATE " & If(C.Unique, "UNIQUE ", "") & "INDEX ON " & ObjectName(C.OnName) & " (" &
               String.Join(", ", C.Columns.Select(Function(x) ColumnName(x.Column) & If(x.SortOrder = SortOrder.Descending, " DESC", ""))) & ")"
    End Function

#End Region

#Region "IF"

    ''' <summary>
    ''' IF OBJECT_ID('x') IS NOT NULL DROP TABLE x becomes DROP TABLE IF EXISTS; IF OBJECT_ID('x')
    ''' IS NULL CREATE TABLE x becomes CREATE TABLE IF NOT EXISTS. Any other IF runs as a DO block.
    ''' </summary>
    Private Function IfText(I As IfStatement) As String
        Dim P As BooleanIsNullExpression = TryCast(StripParentheses(I.Predicate), BooleanIsNullExpression)
        Dim ObjectCall As FunctionCall = If(P Is Nothing, Nothing, TryCast(P.Expression, FunctionCall))
        ' Only the shape of the test is checked. The table named inside OBJECT_ID is never
        ' compared with the one in the DROP or CREATE, and the IF NOT EXISTS forms test the
        ' statement's own table. SQL Server evaluates OBJECT_ID on the name it is given.
        If ObjectCall IsNot Nothing AndAlso ObjectCall.FunctionName.Value.Equals("object_id", StringComparison.OrdinalIgnoreCase) AndAlso I.ElseStatement Is Nothing Then
            Dim Inner As TSqlStatement = I.ThenStatement
            Dim Block As BeginEndBlockStatement = TryCast(Inner, BeginEndBlockStatement)
            If Block IsNot Nothing AndAlso Block.StatementList.Statements.Count = 1 Then Inner = Block.StatementList.Statements(0)
            If P.IsNot AndAlso TypeOf Inner Is DropTableStatement Then Return DropTable(CType(Inner, DropTableStatement), True)
            If P.IsNot AndAlso TypeOf Inner Is DropTriggerStatement Then Return Statement(Inner)
            If Not P.IsNot AndAlso TypeOf Inner Is CreateTableStatement Then Return CreateTable(CType(Inner, CreateTableStatement), True)
        End If
        Dim Sb As New StringBuilder("DO $tsql$ BEGIN IF ")
        Sb.Append(Condition(I.Predicate)).Append(" THEN ").Append(Statement(I.ThenStatement)).Append(";")
        If I.ElseStatement IsNot Nothing Then Sb.Append(" ELSE ").Append(Statement(I.ElseStatement)).Append(";")
        Sb.Append(" END IF; END $tsql$")
        Return Sb.ToString()
    End Function

    Private Shared Function StripParentheses(B As BooleanExpression) As BooleanExpression
        While TypeOf B Is BooleanParenthesisExpression
            B = CType(B, BooleanParenthesisExpression).Expression
        End While
        Return B
    End Function

#End Region

End Class
