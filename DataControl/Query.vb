''' <summary>
''' A Select over a main table and the tables joined to it. Joins are not written out: each joined
''' table is joined on its own ID column to the first earlier table whose columns hold it. Bare field
''' names are qualified with the first table (main, then joined) that has them; expressions and
''' qualified names stay as written.
''' </summary>
Public Class Query

    Private ReadOnly mMain As BaseTable
    Private ReadOnly mSelect As New List(Of KeyValuePair(Of String, String))
    Private ReadOnly mWhere As New List(Of Tuple(Of String, Object, String))

    ''' <summary>Tables to inner-join to the main table.</summary>
    Public Property JoinTable As BaseTable()
    ''' <summary>Comma list of select fields or expressions.</summary>
    Public Property s_SelectFields As String = ""
    ''' <summary>Comma list of aliases paired with s_SelectFields.</summary>
    Public Property s_SelectFieldAlias As String = ""
    ''' <summary>Comma list of where fields, paired with WhereFieldValue and s_WhereFieldOP.</summary>
    Public Property s_WhereField As String = ""
    ''' <summary>Values of s_WhereField, by position.</summary>
    Public Property WhereFieldValue As Object()
    ''' <summary>Comma list of operators of s_WhereField ("=" when empty; one operator serves all).</summary>
    Public Property s_WhereFieldOP As String = ""
    ''' <summary>Raw SQL appended after the conditions (begins with " And ").</summary>
    Public Property s_WhereOther As String = ""
    ''' <summary>Order By list.</summary>
    Public Property s_OrderBy As String = ""

    Public Sub New(Main As BaseTable)
        mMain = Main
    End Sub

    ''' <summary>Adds a select item; Alias "" means none.</summary>
    Public Sub AppendSelectField(Field As String, [Alias] As String)
        mSelect.Add(New KeyValuePair(Of String, String)(Field, [Alias]))
    End Sub

    ''' <summary>Adds the condition Field Op Value (ANDed with the others).</summary>
    Public Sub AppendWhere(Field As String, Value As Object, Op As String)
        mWhere.Add(Tuple.Create(Field, Value, Op))
    End Sub

    ''' <summary>The Select statement, values written as literals.</summary>
    Public ReadOnly Property ToSQL As String
        Get
            Return Build(Nothing)
        End Get
    End Property

    ''' <summary>Runs the query (values as parameters) and returns its rows.</summary>
    Public ReadOnly Property To_DataTable As DataTable
        Get
            Dim P As New List(Of SqlParameter)
            Dim Sql As String = Build(P)
            Return DC.RunTableMain(Sql, Nothing, P)
        End Get
    End Property

    ''' <summary>Main table first, then the joined tables in the order they can be joined.</summary>
    Private Function JoinOrder(ByRef Joins As List(Of String)) As List(Of BaseTable)
        Dim Done As New List(Of BaseTable) From {mMain}
        Joins = New List(Of String)
        Dim Pending As New List(Of BaseTable)
        If JoinTable IsNot Nothing Then Pending.AddRange(JoinTable.Where(Function(x) x IsNot Nothing))
        While Pending.Count > 0
            Dim found As Boolean = False
            For Each J In Pending
                ' Its ID column in an earlier table's columns.
                Dim Left = Done.FirstOrDefault(Function(d) HasCol(d, J.IDCol))
                If Left IsNot Nothing Then
                    Joins.Add(DC.Join(Left.Table, J.Table, J.IDCol))
                Else
                    ' Or an earlier table's ID column in its columns.
                    Left = Done.FirstOrDefault(Function(d) HasCol(J, d.IDCol))
                    If Left Is Nothing Then Continue For
                    Joins.Add(DC.Join(Left.Table, J.Table, Left.IDCol))
                End If
                Done.Add(J)
                Pending.Remove(J)
                found = True
                Exit For
            Next
            If Not found Then
                Throw New InvalidOperationException("Query on " & mMain.Table & ": no table to join " & Pending(0).Table & " on " & Pending(0).IDCol & ".")
            End If
        End While
        Return Done
    End Function

    Private Shared Function HasCol(T As BaseTable, Col As String) As Boolean
        Dim L = T.Cols
        If L Is Nothing OrElse Col Is Nothing Then Return False
        Return L.Any(Function(c) String.Equals(c, Col, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>A bare field qualified with the first table that has it; anything else unchanged.</summary>
    Private Shared Function Qualify(Field As String, Tables As List(Of BaseTable)) As String
        Dim f As String = Field.Trim()
        If Not Text.RegularExpressions.Regex.IsMatch(f, "^\[?\w+\]?$") Then Return f
        Dim bare As String = f.Trim("["c, "]"c)
        For Each T In Tables
            If HasCol(T, bare) Then Return T.Table & "." & f
        Next
        Return f
    End Function

    Private Function Build(P As List(Of SqlParameter)) As String
        Dim Joins As List(Of String) = Nothing
        Dim Tables = JoinOrder(Joins)

        Dim Items As New List(Of String)
        Dim F = DC.SplitList(s_SelectFields)
        Dim A = DC.SplitList(s_SelectFieldAlias)
        For i = 0 To F.Count - 1
            Dim al As String = If(i < A.Count, A(i), "")
            Items.Add(SelectItem(F(i), al, Tables))
        Next
        For Each kv In mSelect
            Items.Add(SelectItem(kv.Key, kv.Value, Tables))
        Next
        If Items.Count = 0 Then Items.Add("*")

        Dim Sql As String = "Select " & String.Join(",", Items) & " From " & mMain.Table & String.Join("", Joins)

        Dim Conds As New List(Of String)
        Dim WF = DC.SplitList(s_WhereField)
        Dim WO = DC.SplitList(s_WhereFieldOP)
        For i = 0 To WF.Count - 1
            Dim op As String = If(i < WO.Count, WO(i), If(WO.Count > 0, WO(WO.Count - 1), "="))
            Dim v As Object = If(WhereFieldValue IsNot Nothing AndAlso i < WhereFieldValue.Length, WhereFieldValue(i), Nothing)
            Conds.Add(Condition(Qualify(WF(i), Tables), op, v, P))
        Next
        For Each w In mWhere
            Conds.Add(Condition(Qualify(w.Item1, Tables), If(w.Item3 = "", "=", w.Item3), w.Item2, P))
        Next
        If Conds.Count > 0 OrElse (s_WhereOther IsNot Nothing AndAlso s_WhereOther.Trim() <> "") Then
            Sql &= " Where " & If(Conds.Count > 0, String.Join(" And ", Conds), "1=1") & " " & s_WhereOther
        End If

        If s_OrderBy IsNot Nothing AndAlso s_OrderBy.Trim() <> "" Then
            Sql &= " Order By " & String.Join(",", DC.SplitList(s_OrderBy).Select(Function(o) OrderItem(o, Tables)))
        End If
        Return Sql
    End Function

    Private Shared Function SelectItem(Field As String, [Alias] As String, Tables As List(Of BaseTable)) As String
        Dim s As String = Qualify(Field, Tables)
        If [Alias] IsNot Nothing AndAlso [Alias].Trim() <> "" Then s &= " As [" & [Alias].Trim() & "]"
        Return s
    End Function

    ''' <summary>"Field [Asc|Desc]" with the field qualified.</summary>
    Private Shared Function OrderItem(Item As String, Tables As List(Of BaseTable)) As String
        Dim m = Text.RegularExpressions.Regex.Match(Item.Trim(), "^(.*?)(\s+(asc|desc))?$", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Return Qualify(m.Groups(1).Value, Tables) & m.Groups(2).Value
    End Function

    ''' <summary>Field Op Value; the value as a parameter when P is given, else as a literal.</summary>
    Private Shared Function Condition(Field As String, Op As String, V As Object, P As List(Of SqlParameter)) As String
        If V Is Nothing OrElse IsDBNull(V) Then
            Return Field & If(Op.Trim() = "<>", " Is Not Null", " Is Null")
        End If
        If P IsNot Nothing Then Return Field & " " & Op & " " & DC.ValueSql(V, P)
        Return Field & " " & Op & " " & Literal(V)
    End Function

    Private Shared Function Literal(V As Object) As String
        If V.GetType().IsEnum Then V = Convert.ToInt64(V)
        If TypeOf V Is Boolean Then Return If(CBool(V), "1", "0")
        If TypeOf V Is Date Then Return DC.Date_Y(CDate(V))
        Select Case Type.GetTypeCode(V.GetType())
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                 TypeCode.Int64, TypeCode.UInt64, TypeCode.Decimal, TypeCode.Double, TypeCode.Single
                Return Convert.ToDecimal(V).ToString(Globalization.CultureInfo.InvariantCulture)
        End Select
        Return "N'" & DC.Y(V) & "'"
    End Function

End Class
