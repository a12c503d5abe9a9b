' Stand-in for Microsoft SQL Server and the DRAVANIX stored procedures: the small interpreter of the SQL
' text that the program sends (CommandType.Text) and of the data file's sql routes. It runs one SELECT,
' UPDATE, DELETE or INSERT ... SELECT statement on the tables held in memory; the forms it takes are
' described at the top of Program.vb.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace SqlServerStandIn

    Public Module SqlText

        ''' <summary>Text that the interpreter does not take: it gets the empty answer.</summary>
        Private Class NotInterpreted
            Inherits Exception

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
        End Class

        ''' <summary>A table of the statement: its table (Nothing when there is none: no rows), its names, the
        ''' condition of its join and whether it is a LEFT JOIN.</summary>
        Private Class Source
            Public Written As String
            Public [Alias] As String
            Public Table As Table
            Public [On] As Expr
            Public Outer As Boolean
        End Class

        ''' <summary>An operand (column, parameter, literal, GETDATE(), ISNULL, CONVERT, + - * /, ABS, CEILING,
        ''' SUM/MIN/MAX/COUNT) or a condition (comparison, LIKE, IS [NOT] NULL, AND, OR).</summary>
        Private Class Expr
            Public Kind As String
            Public Qualifier As String, Name As String
            Public Value As Object, Type As SqlType
            Public Op As String
            Public A As Expr, B As Expr
            Public Index As Integer = -1      ' column: the source it is read from
            Public Column As Column           ' column: Nothing when the table has no such column (NULL)
        End Class

        Private Class SelectItem
            Public Star As Boolean
            Public Qualifier As String
            Public E As Expr
            Public Name As String
        End Class

        Private ReadOnly Keywords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "select", "from", "where", "join", "inner", "left", "right", "full", "outer", "cross", "on", "and", "or",
            "order", "group", "by", "having", "union", "set", "values", "as", "is", "not", "null", "with"}

        Private _tokens As List(Of String)
        Private _pos As Integer
        Private _params As List(Of Param)
        Private _group As List(Of Dictionary(Of String, Cell)())   ' the rows an aggregate of a grouped SELECT adds up

        ''' <summary>Runs the text: one statement, optionally followed by ";". Any other text gets no rows and
        ''' 0 rows affected, and the note says why.</summary>
        Public Function Run(ByVal sql As String, ByVal params As List(Of Param), ByVal tx As Transaction) As Outcome
            SyncLock Gate
                Try
                    _tokens = Tokens(sql)
                    _pos = 0
                    _params = params
                    Dim o As Outcome
                    If AcceptWord("select") Then
                        o = RunSelect()
                    ElseIf AcceptWord("update") Then
                        o = RunUpdate(tx)
                    ElseIf AcceptWord("delete") Then
                        o = RunDelete(tx)
                    ElseIf AcceptWord("insert") Then
                        o = RunInsert(tx)
                    Else
                        Throw New NotInterpreted("no SELECT, UPDATE, DELETE or INSERT")
                    End If
                    Return o
                Catch ex As NotInterpreted
                    ' Text the interpreter does not take gets an empty answer with 0 rows affected
                    ' and no error. That includes valid SQL such as several statements, DECLARE or
                    ' INSERT ... VALUES, and also text with a real syntax error. SQL Server would
                    ' run the valid text and raise a syntax error for the rest.
                    Return New Outcome With {.RowsAffected = 0, .Note = "text not interpreted (" & ex.Message & "), empty answer"}
                End Try
            End SyncLock
        End Function

        ' ---- statements ----

        Private Function RunSelect() As Outcome
            Dim items As New List(Of SelectItem)
            Do
                Dim item As New SelectItem
                If Accept("*") Then
                    item.Star = True
                ElseIf PeekAt(1) = "." AndAlso PeekAt(2) = "*" Then
                    item.Star = True : item.Qualifier = Word() : Expect(".") : Expect("*")
                Else
                    item.E = Operand()
                    If AcceptWord("as") Then
                        item.Name = Name()
                    ElseIf IsName(Peek()) Then
                        item.Name = Name()
                    ElseIf item.E.Kind = "column" Then
                        item.Name = item.E.Name
                    Else
                        item.Name = ""
                    End If
                End If
                items.Add(item)
            Loop While Accept(",")
            ExpectWord("from")
            Dim sources As List(Of Source) = FromClause()
            Dim where As Expr = If(AcceptWord("where"), Condition(), Nothing)
            Dim groupBy As New List(Of Expr)
            If AcceptWord("group") Then
                ExpectWord("by")
                Do
                    groupBy.Add(Operand())
                Loop While Accept(",")
            End If
            Dim having As Expr = If(AcceptWord("having"), Condition(), Nothing)
            ' UNION ALL SELECT ...: the rows of the next SELECT follow this one's, by position, in its columns.
            Dim unionAll As Outcome = Nothing
            If AcceptWord("union") Then
                ' A plain UNION without ALL fails ExpectWord, so the whole statement gets the
                ' empty answer, where SQL Server returns the rows of both SELECTs without
                ' duplicates.
                ExpectWord("all") : ExpectWord("select")
                unionAll = RunSelect()
            Else
                ' An ORDER BY, or anything else left after the statement, makes End throw, so the
                ' whole SELECT gets the empty answer, where SQL Server would return the rows
                ' sorted.
                [End]()
            End If

            ' Computed columns and views hold what they show now, as a procedure reads them.
            For Each s As Source In sources
                If s.Table IsNot Nothing Then Views.Refresh(s.Table)
            Next
            If where IsNot Nothing Then Bind(where, sources, sources.Count - 1)
            For Each g As Expr In groupBy
                Bind(g, sources, sources.Count - 1)
            Next
            Bind(having, sources, sources.Count - 1)
            For Each item As SelectItem In items
                If item.E IsNot Nothing Then Bind(item.E, sources, sources.Count - 1)
            Next

            Dim combos As List(Of Dictionary(Of String, Cell)()) = JoinedRows(sources)
            If where IsNot Nothing Then combos = combos.FindAll(Function(c) IsTrue(where, c))

            ' The result set: the columns named, or every column of the tables (of one table for "a.*").
            Dim rs As New ResultSet
            Dim getters As New List(Of Func(Of Dictionary(Of String, Cell)(), Object))
            For Each item As SelectItem In items
                If item.Star Then
                    For i As Integer = 0 To sources.Count - 1
                        Dim s As Source = sources(i)
                        If item.Qualifier IsNot Nothing AndAlso Not Names(s, item.Qualifier) Then Continue For
                        If s.Table Is Nothing Then Continue For
                        Dim index As Integer = i
                        Dim first As Integer = rs.Names.Count
                        Dim columns As List(Of Column) = ResultColumns(s.Table, s.Table.Rows, rs)
                        For k As Integer = 0 To columns.Count - 1
                            Dim column As Column = columns(k)
                            Dim type As SqlType = rs.Types(first + k)
                            getters.Add(Function(c) CellValue(c(index), column, type))
                        Next
                    Next
                Else
                    Dim e As Expr = item.E
                    Dim type As SqlType = TypeOf_(e)
                    rs.Names.Add(item.Name) : rs.Types.Add(type)
                    getters.Add(Function(c) Engine.Convert(Evaluate(e, c), type))
                End If
            Next
            Dim o As New Outcome With {.Note = "select " & sources(0).Written & ": " & combos.Count & " row(s)"}
            If rs.Names.Count = 0 Then
                o.RowsAffected = 0
                Return o
            End If
            ' GROUP BY (or an aggregate without it): one row per group, its other items as of the group's first row.
            Dim groups As New List(Of List(Of Dictionary(Of String, Cell)()))
            If groupBy.Count > 0 OrElse having IsNot Nothing OrElse items.Exists(Function(x) HasAggregate(x.E)) Then
                Dim byKey As New Dictionary(Of String, List(Of Dictionary(Of String, Cell)()))(StringComparer.OrdinalIgnoreCase)
                If groupBy.Count = 0 Then groups.Add(New List(Of Dictionary(Of String, Cell)()))
                For Each combo As Dictionary(Of String, Cell)() In combos
                    Dim key As New System.Text.StringBuilder
                    For Each g As Expr In groupBy
                        Dim v As Object = Evaluate(g, combo)
                        key.Append(If(v Is Nothing, ChrW(0), Engine.Text(v).TrimEnd())).Append(ChrW(1))
                    Next
                    Dim group As List(Of Dictionary(Of String, Cell)()) = Nothing
                    If groupBy.Count = 0 Then
                        group = groups(0)
                    ElseIf Not byKey.TryGetValue(key.ToString(), group) Then
                        group = New List(Of Dictionary(Of String, Cell)())
                        byKey(key.ToString()) = group
                        groups.Add(group)
                    End If
                    group.Add(combo)
                Next
            Else
                For Each combo As Dictionary(Of String, Cell)() In combos
                    groups.Add(New List(Of Dictionary(Of String, Cell)()) From {combo})
                Next
            End If
            Dim none(sources.Count - 1) As Dictionary(Of String, Cell)
            For Each group As List(Of Dictionary(Of String, Cell)()) In groups
                _group = group
                If having IsNot Nothing AndAlso Not IsTrue(having, If(group.Count > 0, group(0), none)) Then Continue For
                Dim values(getters.Count - 1) As Object
                For k As Integer = 0 To getters.Count - 1
                    ' A select item that is neither grouped nor aggregated takes its value from
                    ' the group's first row, where SQL Server refuses such a query with error
                    ' 8120.
                    values(k) = getters(k)(If(group.Count > 0, group(0), none))
                Next
                rs.Rows.Add(values)
            Next
            _group = Nothing
            If unionAll IsNot Nothing AndAlso unionAll.Sets.Count > 0 Then
                If unionAll.Sets(0).Names.Count <> rs.Names.Count Then Throw New NotInterpreted("UNION ALL of " & rs.Names.Count & " and " & unionAll.Sets(0).Names.Count & " columns")
                ' The UNION ALL rows are converted to the first SELECT's column types, where SQL
                ' Server chooses each column's type by type precedence over both SELECTs.
                rs.Rows.AddRange(unionAll.Sets(0).Rows.Select(Function(r) r.Select(Function(v, k) Engine.Convert(v, rs.Types(k))).ToArray()))
                o.Note &= ", " & unionAll.Note
            End If
            o.Sets.Add(rs)
            Return o
        End Function

        ''' <summary>INSERT [INTO] table [(column, ...)] SELECT ...: each row of the SELECT becomes a row of the
        ''' table, its values going to the columns listed (else to the columns the SELECT names), as an Insert
        ''' procedure stores its parameters.</summary>
        Private Function RunInsert(ByVal tx As Transaction) As Outcome
            AcceptWord("into")
            Dim written As String = Name()
            While Accept(".")
                written = Name()
            End While
            Dim columns As New List(Of String)
            If Accept("(") Then
                Do
                    columns.Add(Name())
                Loop While Accept(",")
                Expect(")")
            End If
            ExpectWord("select")
            Dim selected As Outcome = RunSelect()
            Dim o As New Outcome With {.RowsAffected = 0}
            If selected.Sets.Count = 0 Then Return o
            Dim rs As ResultSet = selected.Sets(0)
            If columns.Count > 0 AndAlso columns.Count <> rs.Names.Count Then Throw New NotInterpreted(columns.Count & " columns for " & rs.Names.Count & " values")
            Dim t As Table = GetTable(written)
            For Each values As Object() In rs.Rows
                Dim params As New List(Of Param)
                For k As Integer = 0 To values.Length - 1
                    params.Add(New Param With {.Name = "@" & If(columns.Count > 0, columns(k), rs.Names(k)), .Type = rs.Types(k), .Value = values(k)})
                Next
                o.RowsAffected += Engine.Insert(t, params, tx)
            Next
            o.Note = "insert " & written & " (" & t.Name & "): " & o.RowsAffected & " row(s)"
            Return o
        End Function

        ''' <summary>The tables after FROM: the first, then each [INNER | LEFT [OUTER]] JOIN with its ON condition.</summary>
        Private Function FromClause() As List(Of Source)
            Dim sources As New List(Of Source)
            sources.Add(TableRef())
            Do
                Dim outer As Boolean = False
                If AcceptWord("left") Then
                    AcceptWord("outer") : outer = True
                Else
                    AcceptWord("inner")
                End If
                If Not AcceptWord("join") Then Exit Do
                Dim s As Source = TableRef()
                s.Outer = outer
                sources.Add(s)
                ExpectWord("on")
                s.On = Condition()
            Loop
            Return sources
        End Function

        ''' <summary>The rows: each row of the first table, joined with the matching rows of each next table.</summary>
        Private Function JoinedRows(ByVal sources As List(Of Source)) As List(Of Dictionary(Of String, Cell)())
            For i As Integer = 1 To sources.Count - 1
                Bind(sources(i).On, sources, i)
            Next
            Dim combos As New List(Of Dictionary(Of String, Cell)())
            If sources(0).Table IsNot Nothing Then
                For Each r As Dictionary(Of String, Cell) In sources(0).Table.Rows
                    Dim combo(sources.Count - 1) As Dictionary(Of String, Cell)
                    combo(0) = r
                    combos.Add(combo)
                Next
            End If
            For i As Integer = 1 To sources.Count - 1
                Dim joined As New List(Of Dictionary(Of String, Cell)())
                Dim rows As List(Of Dictionary(Of String, Cell)) = If(sources(i).Table Is Nothing, New List(Of Dictionary(Of String, Cell)), sources(i).Table.Rows)
                For Each combo As Dictionary(Of String, Cell)() In combos
                    Dim matched As Boolean = False
                    For Each r As Dictionary(Of String, Cell) In rows
                        Dim c As Dictionary(Of String, Cell)() = CType(combo.Clone(), Dictionary(Of String, Cell)())
                        c(i) = r
                        If IsTrue(sources(i).On, c) Then joined.Add(c) : matched = True
                    Next
                    If Not matched AndAlso sources(i).Outer Then joined.Add(combo)
                Next
                combos = joined
            Next
            Return combos
        End Function

        Private Function HasAggregate(ByVal e As Expr) As Boolean
            If e Is Nothing Then Return False
            Return e.Kind = "agg" OrElse HasAggregate(e.A) OrElse HasAggregate(e.B)
        End Function

        Private Function RunUpdate(ByVal tx As Transaction) As Outcome
            Dim s As Source = TableRef()
            ExpectWord("set")
            Dim targets As New List(Of KeyValuePair(Of String, Expr))
            Do
                Dim column As String = Name()
                If Accept(".") Then column = Name()
                Expect("=")
                targets.Add(New KeyValuePair(Of String, Expr)(column, Operand()))
            Loop While Accept(",")
            ' UPDATE a SET ... FROM <table> a JOIN ...: the rows of the table that UPDATE names (by its alias), each
            ' with the rows it joins, as a SELECT joins them.
            Dim sources As New List(Of Source) From {s}
            If AcceptWord("from") Then sources = FromClause()
            Dim at As Integer = Math.Max(0, sources.FindIndex(Function(x) Names(x, s.Written)))
            Dim where As Expr = If(AcceptWord("where"), Condition(), Nothing)
            [End]()
            For i As Integer = 0 To sources.Count - 1
                If i <> at AndAlso sources(i).Table IsNot Nothing Then Views.Refresh(sources(i).Table)
            Next
            If where IsNot Nothing Then Bind(where, sources, sources.Count - 1)
            For Each kv As KeyValuePair(Of String, Expr) In targets
                Bind(kv.Value, sources, sources.Count - 1)
            Next
            Dim o As New Outcome With {.RowsAffected = 0}
            If sources(at).Table Is Nothing Then
                o.Note = "update " & s.Written & ": no such table, 0 row(s)"
                Return o
            End If
            Dim t As Table = sources(at).Table
            For Each combo As Dictionary(Of String, Cell)() In JoinedRows(sources)
                Dim row As Dictionary(Of String, Cell) = combo(at)
                If row Is Nothing Then Continue For
                If where IsNot Nothing AndAlso Not IsTrue(where, combo) Then Continue For
                ' Every new value is worked out from the row as it was, then stored.
                Dim values As New List(Of Object)
                For Each kv As KeyValuePair(Of String, Expr) In targets
                    values.Add(Evaluate(kv.Value, combo))
                Next
                ' Under the one global lock, the changes of an open transaction are seen at once
                ' by every other connection. Under its default READ COMMITTED level, SQL Server
                ' does not show them to other connections.
                If tx IsNot Nothing Then
                    Dim old As New Dictionary(Of String, Cell)(row, StringComparer.OrdinalIgnoreCase)
                    tx.Undo.Add(Sub()
                                    row.Clear()
                                    For Each kv As KeyValuePair(Of String, Cell) In old
                                        row(kv.Key) = kv.Value
                                    Next
                                End Sub)
                End If
                For k As Integer = 0 To targets.Count - 1
                    Dim name As String = targets(k).Key
                    Dim c As Column = t.Columns.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                    If c Is Nothing Then c = FindColumn(t, name)
                    ' SET on a column the table lacks adds that column here, where SQL Server
                    ' raises error 207 (invalid column name).
                    If c Is Nothing Then c = t.AddColumn(name)
                    row(c.Name) = Stored(c, values(k), TypeOf_(targets(k).Value))
                Next
                ' With FROM, a target row that joins several rows is written once per joined
                ' combination and counted each time, so the last combination's values stay. SQL
                ' Server updates such a row once and counts it once.
                o.RowsAffected += 1
            Next
            o.Note = "update " & s.Written & " (" & t.Name & "): " & o.RowsAffected & " row(s)"
            Return o
        End Function

        Private Function RunDelete(ByVal tx As Transaction) As Outcome
            AcceptWord("from")
            Dim s As Source = TableRef()
            Dim where As Expr = If(AcceptWord("where"), Condition(), Nothing)
            [End]()
            If where IsNot Nothing Then Bind(where, New List(Of Source) From {s}, 0)
            Dim o As New Outcome With {.RowsAffected = 0}
            If s.Table Is Nothing Then
                o.Note = "delete " & s.Written & ": no such table, 0 row(s)"
                Return o
            End If
            Dim t As Table = s.Table
            For i As Integer = t.Rows.Count - 1 To 0 Step -1
                Dim row As Dictionary(Of String, Cell) = t.Rows(i)
                If where IsNot Nothing AndAlso Not IsTrue(where, {row}) Then Continue For
                t.Rows.RemoveAt(i)
                Dim index As Integer = i
                If tx IsNot Nothing Then tx.Undo.Add(Sub() t.Rows.Insert(Math.Min(index, t.Rows.Count), row))
                o.RowsAffected += 1
            Next
            o.Note = "delete " & s.Written & " (" & t.Name & "): " & o.RowsAffected & " row(s)"
            Return o
        End Function

        ' ---- values ----

        ''' <summary>A value as a column stores it: in the column's declared type, else in the type of its
        ''' values so far, when it converts; else as it came.</summary>
        Private Function Stored(ByVal c As Column, ByVal value As Object, ByVal type As SqlType) As Cell
            Dim target As SqlType = If(c.Type, c.Seen)
            If c.Seen Is Nothing Then c.Seen = type
            If target IsNot Nothing AndAlso value IsNot Nothing Then
                Dim converted As Object = Engine.Convert(value, target)
                If converted IsNot Nothing Then Return New Cell With {.Type = target, .Value = converted}
            End If
            ' A value that does not convert to the column's type is stored as it came, where SQL
            ' Server would convert it or raise a conversion error.
            Return New Cell With {.Type = type, .Value = value}
        End Function

        Private Function CellValue(ByVal row As Dictionary(Of String, Cell), ByVal column As Column, ByVal type As SqlType) As Object
            Dim cell As Cell = Nothing
            If row Is Nothing OrElse column Is Nothing OrElse Not row.TryGetValue(column.Name, cell) Then Return Nothing
            Return Engine.Convert(cell.Value, type)
        End Function

        Private Function Evaluate(ByVal e As Expr, ByVal combo As Dictionary(Of String, Cell)()) As Object
            Select Case e.Kind
                Case "column"
                    Dim cell As Cell = Nothing
                    Dim row As Dictionary(Of String, Cell) = combo(e.Index)
                    If row Is Nothing OrElse e.Column Is Nothing OrElse Not row.TryGetValue(e.Column.Name, cell) Then Return Nothing
                    Return cell.Value
                Case "isnull"
                    Dim v As Object = Evaluate(e.A, combo)
                    Return If(v, Evaluate(e.B, combo))
                Case "+", "-", "*", "/"
                    Dim a As Object = Evaluate(e.A, combo), b As Object = Evaluate(e.B, combo)
                    If a Is Nothing OrElse b Is Nothing Then Return Nothing
                    If e.Kind = "+" AndAlso TypeOf a Is String AndAlso TypeOf b Is String Then Return CStr(a) & CStr(b)
                    ' Number arithmetic is always done in Double, so 7 / 2 gives 3.5 and int
                    ' operands give a float. SQL Server keeps the operands' type by precedence, so
                    ' 7 / 2 gives 3.
                    Dim x As Double = CDbl(Engine.Convert(a, New SqlType(SqlKind.Float))), y As Double = CDbl(Engine.Convert(b, New SqlType(SqlKind.Float)))
                    Select Case e.Kind
                        Case "+" : Return x + y
                        Case "-" : Return x - y
                        Case "*" : Return x * y
                        ' Division by zero gives NULL here, where SQL Server under its default
                        ' settings raises error 8134.
                        Case Else : Return If(y = 0, Nothing, CObj(x / y))
                    End Select
                Case "fn"
                    ' ABS, CEILING of a number
                    Dim v As Object = Evaluate(e.A, combo)
                    If v Is Nothing Then Return Nothing
                    Dim x As Double = CDbl(Engine.Convert(v, New SqlType(SqlKind.Float)))
                    Return If(CStr(e.Value) = "abs", Math.Abs(x), Math.Ceiling(x))
                Case "agg"
                    ' SUM, MIN, MAX, COUNT of the operand over the rows of the group (NULLs left out)
                    Dim found As New List(Of Object)
                    If _group IsNot Nothing Then
                        For Each c As Dictionary(Of String, Cell)() In _group
                            Dim v As Object = Evaluate(e.A, c)
                            If v IsNot Nothing Then found.Add(v)
                        Next
                    End If
                    If CStr(e.Value) = "count" Then Return found.Count
                    If found.Count = 0 Then Return Nothing
                    ' SUM always returns a float here, where SQL Server returns int for int
                    ' operands and decimal for decimal operands.
                    If CStr(e.Value) = "sum" Then Return found.Sum(Function(v) CDbl(Engine.Convert(v, New SqlType(SqlKind.Float))))
                    Dim best As Object = found(0)
                    For Each v As Object In found
                        Dim order As Integer = Engine.Compare(v, best)
                        If If(CStr(e.Value) = "min", order < 0, order > 0) Then best = v
                    Next
                    Return best
                Case "now"
                    Return Date.Now
                Case "convert"
                    Dim v As Object = Evaluate(e.A, combo)
                    If v Is Nothing Then Return Nothing
                    ' Only style 112 on a date is honored; any other style or target type gives
                    ' the value's text. SQL Server formats by the style and converts to the named
                    ' type, giving an int for CONVERT(int, ...).
                    If TypeOf v Is Date AndAlso CInt(e.Value) = 112 Then Return CDate(v).ToString("yyyyMMdd", CultureInfo.InvariantCulture)
                    Return Engine.Text(v)
                Case Else
                    Return e.Value
            End Select
        End Function

        Private Function IsTrue(ByVal e As Expr, ByVal combo As Dictionary(Of String, Cell)()) As Boolean
            Select Case e.Kind
                Case "and" : Return IsTrue(e.A, combo) AndAlso IsTrue(e.B, combo)
                Case "or" : Return IsTrue(e.A, combo) OrElse IsTrue(e.B, combo)
                Case "is null" : Return Evaluate(e.A, combo) Is Nothing
                Case "is not null" : Return Evaluate(e.A, combo) IsNot Nothing
            End Select
            Dim a As Object = Evaluate(e.A, combo), b As Object = Evaluate(e.B, combo)
            If a Is Nothing OrElse b Is Nothing Then Return False
            Select Case e.Op
                Case "=" : Return SameValue(a, b)
                Case "<>", "!=" : Return Not SameValue(a, b)
                ' Only % and _ act as wildcards here: Regex.Escape makes a bracket literal, so
                ' [abc] matches those five characters. In SQL Server, [abc] matches one of a, b or
                ' c.
                Case "like" : Return Regex.IsMatch(Engine.Text(a).TrimEnd(), "^" & Regex.Escape(Engine.Text(b).TrimEnd()).Replace("%", ".*").Replace("_", ".") & "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Case "<" : Return Engine.Compare(a, b) < 0
                Case ">" : Return Engine.Compare(a, b) > 0
                Case "<=" : Return Engine.Compare(a, b) <= 0
                Case Else : Return Engine.Compare(a, b) >= 0
            End Select
        End Function

        ''' <summary>The type an operand is returned in.</summary>
        Private Function TypeOf_(ByVal e As Expr) As SqlType
            Select Case e.Kind
                Case "column"
                    If e.Column Is Nothing Then Return New SqlType(SqlKind.NVarChar)
                    Return e.Type
                Case "isnull"
                    If e.A.Kind = "column" AndAlso e.A.Column Is Nothing Then Return TypeOf_(e.B)
                    Return TypeOf_(e.A)
                Case "now"
                    Return New SqlType(SqlKind.DateTime)
                Case "convert"
                    Return New SqlType(SqlKind.NVarChar)
                Case "+", "-", "*", "/"
                    If e.Kind = "+" AndAlso TypeOf_(e.A).IsString AndAlso TypeOf_(e.B).IsString Then Return New SqlType(SqlKind.NVarChar)
                    Return New SqlType(SqlKind.Float)
                Case "fn"
                    Return New SqlType(SqlKind.Float)
                Case "agg"
                    If CStr(e.Value) = "count" Then Return New SqlType(SqlKind.Int)
                    If CStr(e.Value) = "sum" Then Return New SqlType(SqlKind.Float)
                    Return TypeOf_(e.A)
                Case Else
                    Return e.Type
            End Select
        End Function

        ''' <summary>Finds the table and column of each column operand (among the sources up to last) and the
        ''' value of each parameter.</summary>
        Private Sub Bind(ByVal e As Expr, ByVal sources As List(Of Source), ByVal last As Integer)
            If e Is Nothing Then Return
            Bind(e.A, sources, last) : Bind(e.B, sources, last)
            If e.Kind = "parameter" Then
                Dim p As Param = _params.Find(Function(x) String.Equals(x.Name, e.Name, StringComparison.OrdinalIgnoreCase))
                If p Is Nothing Then Throw New SqlFault(137, "Must declare the scalar variable """ & e.Name & """.")
                e.Value = p.Value : e.Type = p.Type
            End If
            If e.Kind <> "column" Then Return
            For i As Integer = 0 To last
                Dim s As Source = sources(i)
                If e.Qualifier IsNot Nothing Then
                    If Not Names(s, e.Qualifier) Then Continue For
                ElseIf s.Table Is Nothing OrElse FindColumn(s.Table, e.Name) Is Nothing Then
                    Continue For
                End If
                e.Index = i
                Exit For
            Next
            If e.Index < 0 AndAlso e.Qualifier IsNot Nothing Then Throw New NotInterpreted("no table " & e.Qualifier)
            ' An unqualified column that no table has is read from the first table, where it is
            ' missing and reads NULL. SQL Server raises error 207 (invalid column name).
            If e.Index < 0 Then e.Index = 0
            Dim t As Table = sources(e.Index).Table
            If t Is Nothing Then Return
            e.Column = t.Columns.Find(Function(x) String.Equals(x.Name, e.Name, StringComparison.OrdinalIgnoreCase))
            If e.Column Is Nothing Then e.Column = FindColumn(t, e.Name)
            If e.Column IsNot Nothing Then e.Type = ColumnType(t, e.Column, t.Rows)
        End Sub

        Private Function Names(ByVal s As Source, ByVal qualifier As String) As Boolean
            Return String.Equals(qualifier, If(s.Alias, s.Written), StringComparison.OrdinalIgnoreCase)
        End Function

        ' ---- parsing ----

        ''' <summary>The words, @parameters, numbers, 'strings' (kept with their quotes) and signs of the text.</summary>
        Private Function Tokens(ByVal sql As String) As List(Of String)
            Dim result As New List(Of String)
            Dim rx As String = "\s+|--[^\n]*|(N?'(?:[^']|'')*'|\[[^\]]*\]|@@?\w+|\d+(?:\.\d+)?|[A-Za-z_#][\w$#]*|<>|!=|<=|>=|[=<>(),.*;+/\-])|(.)"
            For Each m As Match In Regex.Matches(sql, rx, RegexOptions.Singleline)
                If m.Groups(2).Success Then Throw New NotInterpreted("'" & m.Value & "'")
                If m.Groups(1).Success Then result.Add(m.Groups(1).Value)
            Next
            Return result
        End Function

        Private Function Peek() As String
            Return PeekAt(0)
        End Function

        Private Function PeekAt(ByVal offset As Integer) As String
            Return If(_pos + offset < _tokens.Count, _tokens(_pos + offset), "")
        End Function

        Private Function Accept(ByVal token As String) As Boolean
            If Peek() <> token Then Return False
            _pos += 1
            Return True
        End Function

        Private Sub Expect(ByVal token As String)
            If Not Accept(token) Then Throw New NotInterpreted("'" & token & "' expected at '" & Peek() & "'")
        End Sub

        Private Function AcceptWord(ByVal word As String) As Boolean
            If Not String.Equals(Peek(), word, StringComparison.OrdinalIgnoreCase) Then Return False
            _pos += 1
            Return True
        End Function

        Private Sub ExpectWord(ByVal word As String)
            If Not AcceptWord(word) Then Throw New NotInterpreted(word.ToUpperInvariant() & " expected at '" & Peek() & "'")
        End Sub

        ''' <summary>The end of the statement: nothing, or ";" and nothing.</summary>
        Private Sub [End]()
            Accept(";")
            If _pos < _tokens.Count Then Throw New NotInterpreted("more after the statement: '" & Peek() & "'")
        End Sub

        Private Function IsName(ByVal token As String) As Boolean
            Return (Regex.IsMatch(token, "^[A-Za-z_#]") AndAlso Not Keywords.Contains(token)) OrElse token.StartsWith("[")
        End Function

        ''' <summary>A name (brackets dropped).</summary>
        Private Function Name() As String
            Dim token As String = Peek()
            If Not IsName(token) Then Throw New NotInterpreted("name expected at '" & token & "'")
            _pos += 1
            Return token.Trim("["c, "]"c)
        End Function

        Private Function Word() As String
            Dim token As String = Peek()
            _pos += 1
            Return token.Trim("["c, "]"c)
        End Function

        ''' <summary>table [AS] [alias]; the table's name may have a schema (dbo.x).</summary>
        Private Function TableRef() As Source
            Dim s As New Source With {.Written = Name()}
            While Accept(".")
                s.Written = Name()
            End While
            If AcceptWord("as") Then
                s.Alias = Name()
            ElseIf IsName(Peek()) Then
                s.Alias = Name()
            End If
            ' A table that does not exist leaves Table as Nothing and gives no rows, where SQL
            ' Server raises error 208 (invalid object name).
            s.Table = FindTable(s.Written)
            Return s
        End Function

        Private Function Condition() As Expr
            Dim e As Expr = Conjunction()
            While AcceptWord("or")
                e = New Expr With {.Kind = "or", .A = e, .B = Conjunction()}
            End While
            Return e
        End Function

        Private Function Conjunction() As Expr
            Dim e As Expr = Comparison()
            While AcceptWord("and")
                e = New Expr With {.Kind = "and", .A = e, .B = Comparison()}
            End While
            Return e
        End Function

        Private Function Comparison() As Expr
            If Accept("(") Then
                Dim inner As Expr = Condition()
                Expect(")")
                Return inner
            End If
            Dim a As Expr = Operand()
            If AcceptWord("is") Then
                Dim negated As Boolean = AcceptWord("not")
                ExpectWord("null")
                Return New Expr With {.Kind = If(negated, "is not null", "is null"), .A = a}
            End If
            Dim op As String = Peek().ToLowerInvariant()
            If Array.IndexOf({"=", "<>", "!=", "<", ">", "<=", ">=", "like"}, op) < 0 Then Throw New NotInterpreted("comparison expected at '" & op & "'")
            _pos += 1
            Return New Expr With {.Kind = "compare", .Op = op, .A = a, .B = Operand()}
        End Function

        ''' <summary>Terms joined by + and -, each factors joined by * and /.</summary>
        Private Function Operand() As Expr
            Dim e As Expr = Term()
            While Peek() = "+" OrElse Peek() = "-"
                Dim op As String = Peek()
                _pos += 1
                e = New Expr With {.Kind = op, .A = e, .B = Term()}
            End While
            Return e
        End Function

        Private Function Term() As Expr
            Dim e As Expr = Factor()
            While Peek() = "*" OrElse Peek() = "/"
                Dim op As String = Peek()
                _pos += 1
                e = New Expr With {.Kind = op, .A = e, .B = Factor()}
            End While
            Return e
        End Function

        ''' <summary>column, table.column, @parameter, 'string', number, NULL, GETDATE(), ISNULL(a, b), CONVERT(type, a[, style]),
        ''' SUM/MIN/MAX/COUNT(a), ABS(a), CEILING(a), (a).</summary>
        Private Function Factor() As Expr
            Dim token As String = Peek()
            If token = "(" Then
                _pos += 1
                Dim inner As Expr = Operand()
                Expect(")")
                Return inner
            End If
            Dim fnName As String = token.ToLowerInvariant()
            Dim fnKind As String = If(Array.IndexOf({"sum", "min", "max", "count"}, fnName) >= 0, "agg", If(Array.IndexOf({"abs", "ceiling"}, fnName) >= 0, "fn", Nothing))
            If fnKind IsNot Nothing AndAlso PeekAt(1) = "(" Then
                _pos += 2
                ' COUNT(*) is not taken because Operand cannot read "*", so the statement gets the
                ' empty answer, where SQL Server counts every row.
                Dim fn As New Expr With {.Kind = fnKind, .Value = fnName, .A = Operand()}
                Expect(")")
                Return fn
            End If
            If token.StartsWith("@") Then
                _pos += 1
                Return New Expr With {.Kind = "parameter", .Name = token}
            End If
            If token.StartsWith("'") OrElse token.StartsWith("N'") Then
                _pos += 1
                Dim unicode As Boolean = token.StartsWith("N")
                Dim text As String = token.Substring(If(unicode, 2, 1), token.Length - If(unicode, 3, 2)).Replace("''", "'")
                Return New Expr With {.Kind = "literal", .Value = text, .Type = New SqlType(If(unicode, SqlKind.NVarChar, SqlKind.VarChar))}
            End If
            Dim negative As Boolean = token = "-" AndAlso Regex.IsMatch(PeekAt(1), "^\d")
            If negative Then _pos += 1 : token = Peek()
            If Regex.IsMatch(token, "^\d") Then
                _pos += 1
                Dim n As Decimal = Decimal.Parse(token, CultureInfo.InvariantCulture) * If(negative, -1, 1)
                If token.Contains(".") Then Return New Expr With {.Kind = "literal", .Value = n, .Type = New SqlType(SqlKind.Decimal, 0, 18, CByte(token.Length - token.IndexOf("."c) - 1))}
                If n >= Integer.MinValue AndAlso n <= Integer.MaxValue Then Return New Expr With {.Kind = "literal", .Value = CInt(n), .Type = New SqlType(SqlKind.Int)}
                ' An integer literal beyond the int range becomes bigint here, where SQL Server
                ' types it as numeric.
                Return New Expr With {.Kind = "literal", .Value = CLng(n), .Type = New SqlType(SqlKind.BigInt)}
            End If
            If AcceptWord("null") Then Return New Expr With {.Kind = "literal", .Type = New SqlType(SqlKind.Int)}
            If String.Equals(token, "getdate", StringComparison.OrdinalIgnoreCase) AndAlso PeekAt(1) = "(" Then
                _pos += 1 : Expect("(") : Expect(")")
                Return New Expr With {.Kind = "now"}
            End If
            If String.Equals(token, "convert", StringComparison.OrdinalIgnoreCase) AndAlso PeekAt(1) = "(" Then
                ' CONVERT(<char type>[(n)], operand[, style]): the operand as text (style 112: a date as yyyymmdd)
                _pos += 1 : Expect("(") : Name()
                ' The target type of CONVERT and its length are skipped, so the text is never cut
                ' to n characters as SQL Server would cut it.
                If Accept("(") Then _pos += 1 : Expect(")")
                Expect(",")
                Dim c As New Expr With {.Kind = "convert", .A = Operand(), .Value = 0}
                If Accept(",") Then c.Value = CInt(Peek()) : _pos += 1
                Expect(")")
                Return c
            End If
            If String.Equals(token, "isnull", StringComparison.OrdinalIgnoreCase) AndAlso PeekAt(1) = "(" Then
                _pos += 1 : Expect("(")
                Dim e As New Expr With {.Kind = "isnull", .A = Operand()}
                Expect(",")
                e.B = Operand()
                Expect(")")
                Return e
            End If
            Dim column As New Expr With {.Kind = "column", .Name = Name()}
            If Accept(".") Then column.Qualifier = column.Name : column.Name = Name()
            Return column
        End Function
    End Module
End Namespace
