' Stand-in for Microsoft SQL Server and the DRAVANIX stored procedures: the tables held in memory and
' what a stored procedure does to them (the rules are described at the top of Program.vb).
Imports System.Collections.Generic
Imports System.Data.SqlTypes
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace SqlServerStandIn

    Public Enum SqlKind
        [Char]
        VarChar
        NChar
        NVarChar
        Text
        NText
        TinyInt
        SmallInt
        Int
        BigInt
        Bit
        Real
        Float
        [Decimal]
        Money
        SmallMoney
        DateTime
        SmallDateTime
        [Date]
        DateTime2
        Guid
        Binary
        VarBinary
        Image
    End Enum

    ''' <summary>A SQL type: Length is the size in bytes of a string or binary type (-1 = max, 0 = not given).</summary>
    Public Class SqlType
        Public Kind As SqlKind
        Public Length As Integer
        Public Precision As Byte = 18
        Public Scale As Byte

        Public Sub New(ByVal kind As SqlKind, Optional ByVal length As Integer = 0, Optional ByVal precision As Byte = 18, Optional ByVal scale As Byte = 0)
            Me.Kind = kind : Me.Length = length : Me.Precision = precision : Me.Scale = scale
        End Sub

        Public Function Copy() As SqlType
            Return New SqlType(Kind, Length, Precision, Scale)
        End Function

        Public ReadOnly Property IsString() As Boolean
            Get
                Return Kind <= SqlKind.NText
            End Get
        End Property

        Public ReadOnly Property IsUnicode() As Boolean
            Get
                Return Kind = SqlKind.NChar OrElse Kind = SqlKind.NVarChar OrElse Kind = SqlKind.NText
            End Get
        End Property

        Public ReadOnly Property IsInteger() As Boolean
            Get
                Return Kind >= SqlKind.TinyInt AndAlso Kind <= SqlKind.BigInt
            End Get
        End Property

        Public ReadOnly Property IsNumber() As Boolean
            Get
                Return Kind >= SqlKind.TinyInt AndAlso Kind <= SqlKind.SmallMoney
            End Get
        End Property

        Public ReadOnly Property IsDate() As Boolean
            Get
                Return Kind >= SqlKind.DateTime AndAlso Kind <= SqlKind.DateTime2
            End Get
        End Property
    End Class

    ''' <summary>A stored value with the type it came with. Value Nothing is NULL.</summary>
    Public Class Cell
        Public Type As SqlType
        Public Value As Object
    End Class

    Public Class Column
        Public Name As String
        Public Type As SqlType          ' Nothing when the column was made by a parameter
        Public Seen As SqlType          ' the type of the first value stored in it
        Public Identity As Boolean
        Public DefaultValue As String   ' what an Insert stores when no parameter gives a value (Nothing: NULL)
    End Class

    Public Class Table
        Public Name As String
        Public Key As New List(Of String)
        Public Columns As New List(Of Column)
        Public Rows As New List(Of Dictionary(Of String, Cell))

        Public Function AddColumn(ByVal name As String) As Column
            Dim c As New Column With {.Name = name}
            Columns.Add(c)
            Return c
        End Function
    End Class

    Public Class Param
        Public Name As String           ' as the client sent it, with "@"
        Public Output As Boolean
        Public Type As SqlType
        Public Value As Object
    End Class

    Public Class ResultSet
        Public Names As New List(Of String)
        Public Types As New List(Of SqlType)
        Public Rows As New List(Of Object())
    End Class

    Public Class Outcome
        Public Sets As New List(Of ResultSet)
        Public RowsAffected As Long = -1
        Public Note As String = ""
    End Class

    Public Class Transaction
        Public Id As Long
        Public Undo As New List(Of Action)
    End Class

    Public Enum Operation
        None
        Insert
        Update
        Delete
        SelectAll
        [Select]
        Search
        Max
        Sql
    End Enum

    Public Class Route
        Public Op As Operation
        Public Table As String
        Public Params As New List(Of KeyValuePair(Of String, Integer))   ' for the syscolumns query
        Public Column As String, ResultName As String                      ' max: the column and its result name
        Public Renames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)  ' param @p as <column>: @p -> column ("-": dropped)
        Public Sets As New List(Of Param)                                  ' given: parameters the procedure gets besides its own
        Public By As New List(Of String)                                   ' by: the columns that pick the rows
        Public Text As String                                              ' sql: the statement the procedure runs
        Public Results As New List(Of KeyValuePair(Of String, String()))  ' select: extra result columns, each the sum of columns
        Public Where As New List(Of KeyValuePair(Of String, String))      ' where: select/search/max take only rows with these values
        Public SetColumns As List(Of KeyValuePair(Of String, String))     ' set: the columns an insert/update writes (value Nothing: its parameter)
    End Class

    ''' <summary>An error the server reports with an ERROR token (number as SQL Server gives it).</summary>
    Public Class SqlFault
        Inherits Exception
        Public ReadOnly Number As Integer

        Public Sub New(ByVal number As Integer, ByVal message As String)
            MyBase.New(message)
            Me.Number = number
        End Sub
    End Class

    Public Module Engine
        Public ReadOnly Gate As New Object
        Public ReadOnly Tables As New Dictionary(Of String, Table)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Routes As New Dictionary(Of String, Route)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Aliases As New Dictionary(Of String, Table)(StringComparer.OrdinalIgnoreCase)     ' also: names text SQL uses
        ' Type prefixes, written in lowercase, longest first. AliasPrefixes are those the code's parameters
        ' use; str, int, mny, bln and dt begin only field names (@dtgldistribusi is d + tgldistribusi).
        Public ReadOnly Prefixes As String() = {"guid", "cur", "str", "int", "mny", "bln", "da", "dc", "dt", "s", "f", "b", "d", "g", "i"}
        Public ReadOnly AliasPrefixes As String() = {"guid", "cur", "da", "dc", "s", "f", "b", "d", "g", "i"}
        Private ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture

        Public Function GetTable(ByVal name As String) As Table
            Dim t As Table = FindTable(name)
            If t Is Nothing Then
                t = New Table With {.Name = name}
                Tables(name) = t
            End If
            Return t
        End Function

        ''' <summary>The table of that name or alias; Nothing when there is none.</summary>
        Public Function FindTable(ByVal name As String) As Table
            Dim t As Table = Nothing
            If Tables.TryGetValue(name, t) OrElse Aliases.TryGetValue(name, t) Then Return t
            Return Nothing
        End Function

        ''' <summary>Another name of a table (the physical name the SQL text uses).</summary>
        Public Sub AddAlias(ByVal name As String, ByVal t As Table)
            Dim other As Table = FindTable(name)
            If other IsNot Nothing AndAlso other IsNot t Then Throw New FormatException("'" & name & "' already names table " & other.Name)
            If other Is Nothing Then Aliases(name) = t
        End Sub

        ''' <summary>"dbo.[x]", "[dbo].[x]" and "x" all give "x".</summary>
        Public Function PlainName(ByVal name As String) As String
            name = name.Replace("[", "").Replace("]", "").Trim()
            Return name.Substring(name.LastIndexOf("."c) + 1).Trim()
        End Function

        ''' <summary>The operation and table of a procedure: its route in the data file, else sp(module)_(Entity)_(Operation).</summary>
        Public Function Resolve(ByVal proc As String, ByRef table As String) As Operation
            Dim r As Route = Nothing
            If Routes.TryGetValue(proc, r) AndAlso r.Table IsNot Nothing Then
                table = r.Table
                Return r.Op
            End If
            Dim m As Match = Regex.Match(proc, "^sp[a-z]+_(.+?)_((?:insert|update|delete|select|get).*)$", RegexOptions.IgnoreCase)
            If Not m.Success Then Return Operation.None
            table = m.Groups(1).Value
            Dim op As String = m.Groups(2).Value.ToLowerInvariant()
            If op.StartsWith("insert") Then Return Operation.Insert
            If op.StartsWith("update") Then Return Operation.Update
            If op.StartsWith("delete") Then Return Operation.Delete
            If op = "selectall" Then Return Operation.SelectAll
            If op.StartsWith("select") OrElse op.StartsWith("get") Then Return Operation.Select
            Return Operation.None
        End Function

        ''' <summary>The name without each known prefix (in lowercase) it starts with, longest prefix first.</summary>
        Public Function Stripped(ByVal name As String, Optional ByVal list As String() = Nothing) As List(Of String)
            Dim result As New List(Of String)
            For Each p As String In If(list, Prefixes)
                If name.Length > p.Length AndAlso name.StartsWith(p, StringComparison.Ordinal) Then result.Add(name.Substring(p.Length))
            Next
            Return result
        End Function

        ''' <summary>The name a column made by a parameter is also returned under: without its longest
        ''' parameter prefix; Nothing when it has none.</summary>
        Private Function AliasOf(ByVal name As String) As String
            Dim s As List(Of String) = Stripped(name, AliasPrefixes)
            Return If(s.Count > 0, s(0), Nothing)
        End Function

        ''' <summary>0: same name, 1: the parameter without its prefix is the column, 2: the column without its
        ''' prefix is the parameter, 3: both without their prefixes are equal, -1: no match.</summary>
        Public Function MatchLevel(ByVal param As String, ByVal column As String) As Integer
            If Same(param, column) Then Return 0
            Dim ps As List(Of String) = Stripped(param)
            Dim cs As List(Of String) = Stripped(column)
            If ps.Exists(Function(s) Same(s, column)) Then Return 1
            If cs.Exists(Function(s) Same(s, param)) Then Return 2
            If ps.Exists(Function(s) cs.Exists(Function(c) Same(s, c))) Then Return 3
            Return -1
        End Function

        Private Function Same(ByVal a As String, ByVal b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function FindColumn(ByVal t As Table, ByVal paramName As String, Optional ByVal taken As HashSet(Of Column) = Nothing) As Column
            Dim name As String = paramName.TrimStart("@"c)
            Dim best As Column = Nothing
            Dim bestLevel As Integer = 4
            For Each c As Column In t.Columns
                If taken IsNot Nothing AndAlso taken.Contains(c) Then Continue For
                Dim level As Integer = MatchLevel(name, c.Name)
                If level >= 0 AndAlso level < bestLevel Then best = c : bestLevel = level
            Next
            Return best
        End Function

        ''' <summary>A new column for a parameter that names none: called as the declared key column the
        ''' parameter names (key kdbarang, @skdBarang: kdbarang), else as the parameter without "@".</summary>
        Private Function NewColumn(ByVal t As Table, ByVal paramName As String) As Column
            Dim name As String = paramName.TrimStart("@"c)
            Dim k As String = t.Key.Find(Function(x) MatchLevel(name, x) >= 0)
            Return t.AddColumn(If(k, name))
        End Function

        ''' <summary>The columns that a parameter of the request names exactly: no other parameter of it is
        ''' stored there (@bppn and @fppn are two columns, not one).</summary>
        Private Function ColumnsNamedExactly(ByVal t As Table, ByVal params As List(Of Param)) As HashSet(Of Column)
            Dim taken As New HashSet(Of Column)
            For Each p As Param In params
                Dim c As Column = t.Columns.Find(Function(x) Same(x.Name, p.Name.TrimStart("@"c)))
                If c IsNot Nothing Then taken.Add(c)
            Next
            Return taken
        End Function

        Private Function FindParam(ByVal params As List(Of Param), ByVal column As String) As Param
            Dim best As Param = Nothing
            Dim bestLevel As Integer = 4
            For Each p As Param In params
                Dim level As Integer = MatchLevel(p.Name.TrimStart("@"c), column)
                If level >= 0 AndAlso level < bestLevel Then best = p : bestLevel = level
            Next
            Return best
        End Function

        ''' <summary>Runs a stored procedure called as RPC.</summary>
        Public Function Execute(ByVal procName As String, ByVal params As List(Of Param), ByVal tx As Transaction) As Outcome
            Dim proc As String = PlainName(procName)
            Dim tableName As String = Nothing
            Dim op As Operation = Resolve(proc, tableName)
            Dim o As New Outcome
            If op = Operation.None Then
                o.Note = "no table operation, empty answer"
                Return o
            End If
            Dim route As Route = Nothing
            Routes.TryGetValue(proc, route)
            Dim proxies As New Dictionary(Of Param, Param)
            Dim sent As List(Of Param) = If(route Is Nothing, params, RouteParams(route, params, proxies))
            Dim inputs As List(Of Param) = sent.FindAll(Function(p) Not p.Output)
            If op = Operation.Sql Then
                o = SqlText.Run(route.Text, inputs, tx)
                o.Note = "sql: " & o.Note
                Return o
            End If
            SyncLock Gate
                Dim t As Table = Nothing
                If op = Operation.Insert Then t = GetTable(tableName) Else t = FindTable(tableName)
                If t Is Nothing AndAlso op = Operation.Max Then
                    AddMax(o, Nothing, route, New List(Of Dictionary(Of String, Cell)))
                    o.Note = "max " & tableName & ": no such table, empty maximum"
                    Return o
                End If
                If t Is Nothing Then
                    o.Note = op.ToString().ToLowerInvariant() & " " & tableName & ": no such table, empty answer"
                    If op = Operation.Update OrElse op = Operation.Delete Then o.RowsAffected = 0
                    SetRecCount(params, 0)
                    Return o
                End If
                Dim by As List(Of String) = If(route Is Nothing, Nothing, route.By)
                Views.Refresh(t)
                Select Case op
                    Case Operation.Insert
                        o.RowsAffected = Insert(t, sent, tx, route)
                        For Each kv As KeyValuePair(Of Param, Param) In proxies
                            If kv.Key.Output Then kv.Key.Value = kv.Value.Value
                        Next
                    Case Operation.Update
                        o.RowsAffected = Update(t, inputs, tx, by, route)
                    Case Operation.Delete
                        o.RowsAffected = Delete(t, inputs, tx, by)
                    Case Operation.SelectAll
                        AddSet(o, t, t.Rows)
                    Case Operation.Select
                        AddSet(o, t, t.Rows.FindAll(Function(r) Matches(t, r, inputs, False) AndAlso Fixed(t, r, route)))
                        AddResults(o, proc)
                    Case Operation.Search
                        Dim rows As List(Of Dictionary(Of String, Cell)) = t.Rows.FindAll(Function(r) Matches(t, r, inputs, True) AndAlso Fixed(t, r, route))
                        AddSet(o, t, rows)
                        AddResults(o, proc)
                        SetRecCount(params, rows.Count)
                    Case Operation.Max
                        AddMax(o, t, route, t.Rows.FindAll(Function(r) Matches(t, r, inputs, False) AndAlso Fixed(t, r, route)))
                End Select
                o.Note = op.ToString().ToLowerInvariant() & " " & t.Name & ": " & If(o.Sets.Count > 0, o.Sets(0).Rows.Count, o.RowsAffected).ToString() & " row(s)"
            End SyncLock
            Return o
        End Function

        ''' <summary>The parameters as the route's map and set statements make them: a mapped parameter under
        ''' its column's name (or left out), then the route's own values. proxies: each mapped parameter -> its copy.</summary>
        Private Function RouteParams(ByVal route As Route, ByVal params As List(Of Param), ByVal proxies As Dictionary(Of Param, Param)) As List(Of Param)
            Dim result As New List(Of Param)
            For Each p As Param In params
                Dim column As String = Nothing
                If Not route.Renames.TryGetValue(p.Name, column) Then
                    result.Add(p)
                ElseIf column <> "-" Then
                    Dim copy As New Param With {.Name = "@" & column, .Output = p.Output, .Type = p.Type, .Value = p.Value}
                    proxies(p) = copy
                    result.Add(copy)
                End If
            Next
            For Each s As Param In route.Sets
                result.RemoveAll(Function(p) Same(p.Name, s.Name))
                result.Add(New Param With {.Name = s.Name, .Type = s.Type, .Value = s.Value})
            Next
            Return result
        End Function

        Private Sub SetRecCount(ByVal params As List(Of Param), ByVal count As Integer)
            For Each p As Param In params
                If p.Output AndAlso Same(p.Name, "@recCount") Then p.Value = Convert(count, p.Type)
            Next
        End Sub

        Friend Function Insert(ByVal t As Table, ByVal params As List(Of Param), ByVal tx As Transaction, Optional ByVal route As Route = Nothing) As Long
            Dim row As New Dictionary(Of String, Cell)(StringComparer.OrdinalIgnoreCase)
            Dim taken As HashSet(Of Column) = ColumnsNamedExactly(t, params)
            For Each p As Param In params
                Dim c As Column = t.Columns.Find(Function(x) Same(x.Name, p.Name.TrimStart("@"c)))
                If c Is Nothing Then c = FindColumn(t, p.Name, taken)
                If c Is Nothing Then c = NewColumn(t, p.Name)
                taken.Add(c)
                If p.Output Then p.Value = Convert(NewValue(t, c.Name, p.Type), p.Type)
                row(c.Name) = New Cell With {.Type = p.Type, .Value = p.Value}
                If c.Seen Is Nothing Then c.Seen = p.Type
            Next
            If route IsNot Nothing AndAlso route.SetColumns IsNot Nothing Then SetListed(t, row, params, route.SetColumns)
            FillIdentities(t, row)
            For Each c As Column In t.Columns
                If c.DefaultValue IsNot Nothing AndAlso (Not row.ContainsKey(c.Name) OrElse row(c.Name).Value Is Nothing) Then
                    Dim value As Object = If(Same(c.DefaultValue, "getdate()"), CObj(Date.Now), c.DefaultValue)
                    row(c.Name) = New Cell With {.Type = c.Type, .Value = Convert(value, c.Type)}
                End If
            Next
            If t.Key.Count > 0 AndAlso t.Key.TrueForAll(Function(k) row.ContainsKey(k) AndAlso row(k).Value IsNot Nothing) Then
                For Each r As Dictionary(Of String, Cell) In t.Rows
                    If t.Key.TrueForAll(Function(k) r.ContainsKey(k) AndAlso SameValue(r(k).Value, row(k).Value)) Then
                        Throw New SqlFault(2627, "Violation of PRIMARY KEY constraint 'PK_" & t.Name & "'. Cannot insert duplicate key in object 'dbo." & t.Name & "'.")
                    End If
                Next
            End If
            t.Rows.Add(row)
            If tx IsNot Nothing Then tx.Undo.Add(Sub() t.Rows.Remove(row))
            Return 1
        End Function

        ''' <summary>Gives each identity column of the row that has no value a new one.</summary>
        Public Sub FillIdentities(ByVal t As Table, ByVal row As Dictionary(Of String, Cell))
            For Each c As Column In t.Columns
                If c.Identity AndAlso (Not row.ContainsKey(c.Name) OrElse row(c.Name).Value Is Nothing) Then
                    row(c.Name) = New Cell With {.Type = c.Type, .Value = Convert(NewValue(t, c.Name, c.Type), c.Type)}
                End If
            Next
        End Sub

        ''' <summary>A new GUID for a uniqueidentifier, the current time for a datetime (a column with default getdate()), else one more than the largest number in the column.</summary>
        Private Function NewValue(ByVal t As Table, ByVal column As String, ByVal type As SqlType) As Object
            If type IsNot Nothing AndAlso type.Kind = SqlKind.Guid Then Return System.Guid.NewGuid()
            If type IsNot Nothing AndAlso type.Kind = SqlKind.DateTime Then Return DateTime.Now
            Dim max As Decimal = 0
            For Each r As Dictionary(Of String, Cell) In t.Rows
                Dim c As Cell = Nothing
                If r.TryGetValue(column, c) AndAlso c.Value IsNot Nothing Then
                    Dim d As Object = Convert(c.Value, New SqlType(SqlKind.Decimal))
                    If d IsNot Nothing AndAlso CDec(d) > max Then max = CDec(d)
                End If
            Next
            Return Decimal.Floor(max) + 1
        End Function

        ''' <summary>The parameters that pick the rows of an Update or Delete: those of the route's "by" columns
        ''' when it has them; else the declared key columns that are given; else, for Delete, every parameter that
        ''' names a column and, for Update, the first parameter.</summary>
        Private Function KeyParams(ByVal t As Table, ByVal params As List(Of Param), ByVal forDelete As Boolean, ByVal by As List(Of String)) As Dictionary(Of Param, Column)
            Dim keys As New Dictionary(Of Param, Column)
            If by IsNot Nothing AndAlso by.Count > 0 Then
                For Each k As String In by
                    Dim p As Param = FindParam(params, k)
                    If p IsNot Nothing Then keys(p) = FindColumn(t, k)
                Next
                Return keys
            End If
            For Each k As String In t.Key
                Dim p As Param = FindParam(params, k)
                If p IsNot Nothing Then keys(p) = t.Columns.Find(Function(c) Same(c.Name, k))
            Next
            If keys.Count = 0 Then
                For Each p As Param In params
                    Dim c As Column = FindColumn(t, p.Name)
                    If c IsNot Nothing Then keys(p) = c
                    If Not forDelete Then Exit For
                Next
            End If
            Return keys
        End Function

        Private Function KeyMatches(ByVal row As Dictionary(Of String, Cell), ByVal keys As Dictionary(Of Param, Column)) As Boolean
            For Each kv As KeyValuePair(Of Param, Column) In keys
                Dim c As Cell = Nothing
                If kv.Value Is Nothing OrElse Not row.TryGetValue(kv.Value.Name, c) OrElse Not SameValue(c.Value, kv.Key.Value) Then Return False
            Next
            Return True
        End Function

        Private Function Update(ByVal t As Table, ByVal params As List(Of Param), ByVal tx As Transaction, ByVal by As List(Of String), Optional ByVal route As Route = Nothing) As Long
            Dim keys As Dictionary(Of Param, Column) = KeyParams(t, params, False, by)
            If keys.Count = 0 Then Return 0
            Dim count As Long = 0
            For Each row As Dictionary(Of String, Cell) In t.Rows
                If Not KeyMatches(row, keys) Then Continue For
                Dim old As New Dictionary(Of String, Cell)(row, StringComparer.OrdinalIgnoreCase)
                If tx IsNot Nothing Then
                    Dim target As Dictionary(Of String, Cell) = row
                    tx.Undo.Add(Sub()
                                    target.Clear()
                                    For Each kv As KeyValuePair(Of String, Cell) In old
                                        target(kv.Key) = kv.Value
                                    Next
                                End Sub)
                End If
                If route IsNot Nothing AndAlso route.SetColumns IsNot Nothing Then
                    SetListed(t, row, params, route.SetColumns)
                    count += 1
                    Continue For
                End If
                Dim taken As HashSet(Of Column) = ColumnsNamedExactly(t, params)
                For Each p As Param In params
                    If keys.ContainsKey(p) Then Continue For
                    Dim c As Column = t.Columns.Find(Function(x) Same(x.Name, p.Name.TrimStart("@"c)))
                    If c Is Nothing Then c = FindColumn(t, p.Name, taken)
                    If c Is Nothing Then c = NewColumn(t, p.Name)
                    taken.Add(c)
                    row(c.Name) = New Cell With {.Type = p.Type, .Value = p.Value}
                    If c.Seen Is Nothing Then c.Seen = p.Type
                Next
                count += 1
            Next
            Return count
        End Function

        Private Function Delete(ByVal t As Table, ByVal params As List(Of Param), ByVal tx As Transaction, ByVal by As List(Of String)) As Long
            Dim keys As Dictionary(Of Param, Column) = KeyParams(t, params, True, by)
            If keys.Count = 0 AndAlso params.Count > 0 Then Return 0
            Dim count As Long = 0
            For i As Integer = t.Rows.Count - 1 To 0 Step -1
                Dim row As Dictionary(Of String, Cell) = t.Rows(i)
                If Not KeyMatches(row, keys) Then Continue For
                t.Rows.RemoveAt(i)
                Dim index As Integer = i
                If tx IsNot Nothing Then tx.Undo.Add(Sub() t.Rows.Insert(Math.Min(index, t.Rows.Count), row))
                count += 1
            Next
            Return count
        End Function

        ''' <summary>Select: every non-NULL parameter that names a column must equal it. Search: string
        ''' parameters match as a prefix, with * and % as wildcards (empty matches all).</summary>
        Private Function Matches(ByVal t As Table, ByVal row As Dictionary(Of String, Cell), ByVal params As List(Of Param), ByVal search As Boolean) As Boolean
            For Each p As Param In params
                If p.Value Is Nothing Then Continue For
                Dim c As Column = FindColumn(t, p.Name)
                If c Is Nothing Then Continue For
                Dim cell As Cell = Nothing
                Dim value As Object = If(row.TryGetValue(c.Name, cell), cell.Value, Nothing)
                If search AndAlso p.Type.IsString Then
                    Dim pattern As String = CStr(p.Value).Replace("*", "%").TrimEnd()
                    If pattern.Length = 0 Then Continue For
                    If value Is Nothing Then Return False
                    Dim rx As String = "^" & Regex.Escape(pattern).Replace("%", ".*").Replace("_", ".") & ".*$"
                    If Not Regex.IsMatch(Text(value).TrimEnd(), rx, RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then Return False
                ElseIf Not SameValue(value, p.Value) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>SQL equality: NULL equals nothing; strings ignore case and trailing spaces.</summary>
        Public Function SameValue(ByVal a As Object, ByVal b As Object) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return False
            If IsNumber(a) AndAlso IsNumber(b) Then
                If TypeOf a Is Double OrElse TypeOf a Is Single OrElse TypeOf b Is Double OrElse TypeOf b Is Single Then
                    Return System.Convert.ToDouble(a) = System.Convert.ToDouble(b)
                End If
                Return System.Convert.ToDecimal(a) = System.Convert.ToDecimal(b)
            End If
            If TypeOf a Is Date OrElse TypeOf b Is Date Then
                Dim da As Object = Convert(a, New SqlType(SqlKind.DateTime))
                Dim db As Object = Convert(b, New SqlType(SqlKind.DateTime))
                Return da IsNot Nothing AndAlso db IsNot Nothing AndAlso CDate(da) = CDate(db)
            End If
            Return String.Equals(Text(a).TrimEnd(" "c), Text(b).TrimEnd(" "c), StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function IsNumber(ByVal v As Object) As Boolean
            Return TypeOf v Is Byte OrElse TypeOf v Is Short OrElse TypeOf v Is Integer OrElse TypeOf v Is Long OrElse
                TypeOf v Is Decimal OrElse TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Boolean
        End Function

        Public Function Text(ByVal v As Object) As String
            If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
            If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", Invariant)
            If TypeOf v Is Byte() Then Return BitConverter.ToString(CType(v, Byte())).Replace("-", "")
            Return System.Convert.ToString(v, Invariant)
        End Function

        ''' <summary>The value in the .NET type that goes with the SQL type; Nothing when it does not convert.</summary>
        Public Function Convert(ByVal v As Object, ByVal type As SqlType) As Object
            If v Is Nothing Then Return Nothing
            Try
                Dim s As String = TryCast(v, String)
                Select Case type.Kind
                    Case SqlKind.Char, SqlKind.VarChar, SqlKind.NChar, SqlKind.NVarChar, SqlKind.Text, SqlKind.NText
                        Return Text(v)
                    Case SqlKind.TinyInt, SqlKind.SmallInt, SqlKind.Int, SqlKind.BigInt
                        Dim n As Long = If(s IsNot Nothing, Long.Parse(s.Trim(), NumberStyles.Any, Invariant), System.Convert.ToInt64(v))
                        If type.Kind = SqlKind.TinyInt Then Return CByte(n)
                        If type.Kind = SqlKind.SmallInt Then Return CShort(n)
                        If type.Kind = SqlKind.Int Then Return CInt(n)
                        Return n
                    Case SqlKind.Bit
                        If s IsNot Nothing Then
                            s = s.Trim().ToLowerInvariant()
                            Return s = "1" OrElse s = "true"
                        End If
                        Return System.Convert.ToBoolean(v)
                    Case SqlKind.Real
                        Return If(s IsNot Nothing, Single.Parse(s.Trim(), NumberStyles.Any, Invariant), System.Convert.ToSingle(v))
                    Case SqlKind.Float
                        Return If(s IsNot Nothing, Double.Parse(s.Trim(), NumberStyles.Any, Invariant), System.Convert.ToDouble(v))
                    Case SqlKind.Decimal, SqlKind.Money, SqlKind.SmallMoney
                        Return If(s IsNot Nothing, Decimal.Parse(s.Trim(), NumberStyles.Any, Invariant), System.Convert.ToDecimal(v))
                    Case SqlKind.DateTime, SqlKind.SmallDateTime, SqlKind.Date, SqlKind.DateTime2
                        If s IsNot Nothing Then Return Date.Parse(s.Trim(), Invariant)
                        Return CDate(v)
                    Case SqlKind.Guid
                        If TypeOf v Is Guid Then Return v
                        Return New Guid(Text(v).Trim())
                    Case Else
                        If TypeOf v Is Byte() Then Return v
                        If s IsNot Nothing Then Return System.Text.Encoding.Unicode.GetBytes(s)
                        Return Nothing
                End Select
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>The type a column is returned in: the declared one, else one that holds the types of its values.</summary>
        Public Function ColumnType(ByVal t As Table, ByVal c As Column, ByVal rows As List(Of Dictionary(Of String, Cell))) As SqlType
            If c.Type IsNot Nothing Then Return c.Type.Copy()
            Dim types As New List(Of SqlType)
            For Each source As List(Of Dictionary(Of String, Cell)) In {rows, t.Rows}
                For Each r As Dictionary(Of String, Cell) In source
                    Dim cell As Cell = Nothing
                    If r.TryGetValue(c.Name, cell) AndAlso cell.Type IsNot Nothing Then types.Add(cell.Type)
                Next
                If types.Count > 0 Then Exit For
            Next
            If types.Count = 0 Then Return If(c.Seen, New SqlType(SqlKind.NVarChar)).Copy()
            Dim first As SqlType = types(0)
            If types.TrueForAll(Function(x) x.Kind = first.Kind) Then
                Dim result As SqlType = first.Copy()
                If result.Kind = SqlKind.Decimal Then result.Precision = 38 : result.Scale = CByte(types.Max(Function(x) CInt(x.Scale)))
                Return result
            End If
            If types.TrueForAll(Function(x) x.IsString) Then
                If types.Exists(Function(x) x.IsUnicode) Then Return New SqlType(SqlKind.NVarChar)
                Return New SqlType(SqlKind.VarChar)
            End If
            If types.TrueForAll(Function(x) x.IsInteger) Then Return New SqlType(types.Max(Function(x) x.Kind))
            If types.TrueForAll(Function(x) x.IsNumber) Then
                If types.Exists(Function(x) x.Kind = SqlKind.Real OrElse x.Kind = SqlKind.Float) Then Return New SqlType(SqlKind.Float)
                If types.Exists(Function(x) x.Kind = SqlKind.Decimal) Then
                    Return New SqlType(SqlKind.Decimal, 0, 38, CByte(Math.Max(4, types.Max(Function(x) CInt(x.Scale)))))
                End If
                If types.Exists(Function(x) x.Kind = SqlKind.Money OrElse x.Kind = SqlKind.SmallMoney) Then Return New SqlType(SqlKind.Money)
                Return New SqlType(SqlKind.BigInt)
            End If
            If types.TrueForAll(Function(x) x.IsDate) Then Return New SqlType(SqlKind.DateTime)
            Return New SqlType(SqlKind.NVarChar)
        End Function

        ''' <summary>max route: one row, one column (the route's result name) with the largest value of the
        ''' route's column among the rows (an empty string when there is none: the number generators then begin
        ''' at 1).</summary>
        Private Sub AddMax(ByVal o As Outcome, ByVal t As Table, ByVal route As Route, ByVal rows As List(Of Dictionary(Of String, Cell)))
            Dim best As Cell = Nothing
            Dim column As Column = If(t Is Nothing, Nothing, FindColumn(t, route.Column))
            For Each r As Dictionary(Of String, Cell) In rows
                Dim c As Cell = Nothing
                If column IsNot Nothing AndAlso r.TryGetValue(column.Name, c) AndAlso c.Value IsNot Nothing AndAlso (best Is Nothing OrElse Compare(c.Value, best.Value) > 0) Then best = c
            Next
            Dim rs As New ResultSet
            rs.Names.Add(route.ResultName)
            rs.Types.Add(If(best Is Nothing, New SqlType(SqlKind.NVarChar, 50), best.Type))
            rs.Rows.Add(New Object() {If(best Is Nothing, "", best.Value)})
            o.Sets.Add(rs)
        End Sub

        ''' <summary>The order of two values that are not NULL: numbers (and bits) by value, dates by time, else
        ''' as text without regard to case and trailing spaces.</summary>
        Public Function Compare(ByVal a As Object, ByVal b As Object) As Integer
            If IsNumber(a) AndAlso IsNumber(b) Then Return System.Convert.ToDecimal(a).CompareTo(System.Convert.ToDecimal(b))
            If TypeOf a Is DateTime AndAlso TypeOf b Is DateTime Then Return CDate(a).CompareTo(CDate(b))
            Return String.Compare(Text(a).TrimEnd(), Text(b).TrimEnd(), StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>A result set of the rows: every column under its name, then each column that a parameter
        ''' made also under its name without a known prefix, where that name is taken by no other column.</summary>
        Private Sub AddSet(ByVal o As Outcome, ByVal t As Table, ByVal rows As List(Of Dictionary(Of String, Cell)))
            If t.Columns.Count = 0 Then Return
            Dim rs As New ResultSet
            Dim sources As List(Of Column) = ResultColumns(t, rows, rs)
            For Each r As Dictionary(Of String, Cell) In rows
                Dim values(sources.Count - 1) As Object
                For i As Integer = 0 To sources.Count - 1
                    Dim cell As Cell = Nothing
                    If r.TryGetValue(sources(i).Name, cell) Then values(i) = Convert(cell.Value, rs.Types(i))
                Next
                rs.Rows.Add(values)
            Next
            o.Sets.Add(rs)
        End Sub

        ''' <summary>The columns of a result set of the table's rows (see AddSet): their names and types are added
        ''' to rs; the column each comes from is returned.</summary>
        Public Function ResultColumns(ByVal t As Table, ByVal rows As List(Of Dictionary(Of String, Cell)), ByVal rs As ResultSet) As List(Of Column)
            Dim sources As New List(Of Column)
            Dim taken As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim first As Integer = rs.Names.Count
            For Each c As Column In t.Columns
                rs.Names.Add(c.Name) : rs.Types.Add(ColumnType(t, c, rows)) : sources.Add(c)
                taken.Add(c.Name)
            Next
            For i As Integer = 0 To t.Columns.Count - 1
                Dim s As String = AliasOf(t.Columns(i).Name)
                If t.Columns(i).Type Is Nothing AndAlso s IsNot Nothing AndAlso Not taken.Contains(s) Then
                    rs.Names.Add(s) : rs.Types.Add(rs.Types(first + i).Copy()) : sources.Add(t.Columns(i))
                    taken.Add(s)
                End If
            Next
            Return sources
        End Function

        ''' <summary>Appends the route's result columns to the answer of a select, per row: one column copies that
        ''' column; several (a+b) hold their sum (a column the answer lacks, or NULL, counts 0); Table.column with a
        ''' key column k (or k=kt) takes that column of the first row of Table whose k (kt) has this row's k; without
        ''' a key, that column of the first row of Table (datars.nmrs).</summary>
        Private Sub AddResults(ByVal o As Outcome, ByVal proc As String)
            Dim r As Route = Nothing
            If o.Sets.Count = 0 OrElse Not Routes.TryGetValue(proc, r) OrElse r.Results.Count = 0 Then Return
            Dim rs As ResultSet = o.Sets(0)
            Dim number As New SqlType(SqlKind.Float)
            For Each result As KeyValuePair(Of String, String()) In r.Results
                Dim spec As String() = result.Value
                Dim firstRow As Boolean = spec.Length = 1 AndAlso spec(0).Contains(".")
                Dim sources As New List(Of Integer)
                Dim keyHere As String = If(spec.Length = 2, spec(1).Split("="c)(0), Nothing)
                Dim keyThere As String = If(spec.Length = 2, spec(1).Split("="c).Last(), Nothing)
                For Each name As String In If(spec.Length = 2, New String() {keyHere}, spec(0).Split("+"c))
                    sources.Add(rs.Names.FindIndex(Function(x) Same(x, name)))
                Next
                Dim other As Table = Nothing
                Dim otherColumn As String = Nothing
                Dim type As SqlType = number
                If spec.Length = 2 OrElse firstRow Then
                    Dim dot As Integer = spec(0).IndexOf("."c)
                    Tables.TryGetValue(spec(0).Substring(0, dot), other)
                    otherColumn = spec(0).Substring(dot + 1)
                    Dim declared As Column = If(other Is Nothing, Nothing, other.Columns.Find(Function(c) Same(c.Name, otherColumn)))
                    type = If(declared IsNot Nothing AndAlso declared.Type IsNot Nothing, declared.Type, New SqlType(SqlKind.NVarChar, 4000))
                ElseIf sources.Count = 1 AndAlso sources(0) >= 0 Then
                    type = rs.Types(sources(0))
                End If
                rs.Names.Add(result.Key) : rs.Types.Add(type)
                For i As Integer = 0 To rs.Rows.Count - 1
                    Dim value As Object = Nothing
                    If firstRow Then
                        If other IsNot Nothing AndAlso other.Rows.Count > 0 AndAlso other.Rows(0).ContainsKey(otherColumn) Then value = Convert(other.Rows(0)(otherColumn).Value, type)
                    ElseIf spec.Length = 2 Then
                        Dim key As Object = If(sources(0) >= 0, rs.Rows(i)(sources(0)), Nothing)
                        If other IsNot Nothing AndAlso key IsNot Nothing Then
                            Dim match As Dictionary(Of String, Cell) = other.Rows.Find(Function(x) x.ContainsKey(keyThere) AndAlso SameValue(x(keyThere).Value, key))
                            If match IsNot Nothing AndAlso match.ContainsKey(otherColumn) Then value = Convert(match(otherColumn).Value, type)
                        End If
                    ElseIf sources.Count = 1 Then
                        If sources(0) >= 0 Then value = rs.Rows(i)(sources(0))
                    Else
                        Dim sum As Double = 0
                        For Each j As Integer In sources
                            If j >= 0 AndAlso rs.Rows(i)(j) IsNot Nothing Then sum += CDbl(Convert(rs.Rows(i)(j), number))
                        Next
                        value = sum
                    End If
                    Dim values As Object() = rs.Rows(i)
                    ReDim Preserve values(values.Length)
                    values(values.Length - 1) = value
                    rs.Rows(i) = values
                Next
            Next
        End Sub

        ''' <summary>A text command (SQL batch or sp_executesql): the syscolumns query of SearchEngine, else one
        ''' statement that SqlText interprets; any other text gets no rows and 0 rows affected.</summary>
        Public Function RunText(ByVal sql As String, ByVal params As List(Of Param), ByVal tx As Transaction) As Outcome
            Dim m As Match = Regex.Match(sql, "from\s+syscolumns\s.*object_id\s*\(\s*(@\w+)\s*\)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Return SqlText.Run(sql, params, tx)
            Dim o As New Outcome
            Dim p As Param = params.Find(Function(x) Same(x.Name, m.Groups(1).Value))
            Dim rs As New ResultSet
            rs.Names.AddRange({"name", "type", "length"})
            rs.Types.AddRange({New SqlType(SqlKind.NVarChar, 256), New SqlType(SqlKind.TinyInt), New SqlType(SqlKind.SmallInt)})
            Dim r As Route = Nothing
            SyncLock Gate
                If p IsNot Nothing AndAlso p.Value IsNot Nothing AndAlso Routes.TryGetValue(PlainName(Text(p.Value)), r) Then
                    For Each kv As KeyValuePair(Of String, Integer) In r.Params
                        rs.Rows.Add(New Object() {kv.Key, CByte(39), CShort(kv.Value)})
                    Next
                End If
            End SyncLock
            o.Sets.Add(rs)
            o.RowsAffected = -1
            o.Note = "syscolumns: " & rs.Rows.Count & " parameter(s)"
            Return o
        End Function

        ''' <summary>The fixed column values of a route (where): a row must have each of them.</summary>
        Private Function Fixed(ByVal t As Table, ByVal row As Dictionary(Of String, Cell), ByVal route As Route) As Boolean
            If route Is Nothing Then Return True
            For Each w As KeyValuePair(Of String, String) In route.Where
                Dim c As Column = t.Columns.Find(Function(x) Same(x.Name, w.Key))
                Dim cell As Cell = Nothing
                If c Is Nothing OrElse Not row.TryGetValue(c.Name, cell) Then Return False
                If Not SameValue(cell.Value, If(c.Type IsNot Nothing, Convert(w.Value, c.Type), w.Value)) Then Return False
            Next
            Return True
        End Function

        ''' <summary>A route's set list: each listed column gets its value, the value of the parameter @name
        ''' given, or else the value of the parameter that names it (a column no parameter names keeps its value).</summary>
        Private Sub SetListed(ByVal t As Table, ByVal row As Dictionary(Of String, Cell), ByVal params As List(Of Param), ByVal columns As List(Of KeyValuePair(Of String, String)))
            For Each kv As KeyValuePair(Of String, String) In columns
                Dim c As Column = t.Columns.Find(Function(x) Same(x.Name, kv.Key))
                If c Is Nothing Then c = t.AddColumn(kv.Key)
                If kv.Value IsNot Nothing AndAlso Not kv.Value.StartsWith("@") Then
                    Dim type As SqlType = If(c.Type, New SqlType(SqlKind.NVarChar))
                    row(c.Name) = New Cell With {.Type = type, .Value = Convert(kv.Value, type)}
                Else
                    Dim p As Param = If(kv.Value Is Nothing, FindParam(params, c.Name), params.Find(Function(x) Same(x.Name, kv.Value)))
                    If p IsNot Nothing Then
                        row(c.Name) = New Cell With {.Type = p.Type, .Value = p.Value}
                        If c.Seen Is Nothing Then c.Seen = p.Type
                    End If
                End If
            Next
        End Sub

        Public Sub Rollback(ByVal tx As Transaction)
            SyncLock Gate
                For i As Integer = tx.Undo.Count - 1 To 0 Step -1
                    tx.Undo(i)()
                Next
                tx.Undo.Clear()
            End SyncLock
        End Sub
    End Module
End Namespace
