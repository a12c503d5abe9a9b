' Stand-in for Microsoft SQL Server and the DRAVANIX stored procedures: loads the starting tables, keys,
' rows and procedure routes from the data file (its format is described at the top of data.txt).
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Namespace SqlServerStandIn

    Public Module DataFile

        Public Sub Load(ByVal path As String)
            Dim table As Table = Nothing
            Dim route As Route = Nothing
            Dim sectionColumns As New List(Of Column)   ' the columns a row of this table section fills, in order
            Dim lineNo As Integer = 0
            For Each raw As String In File.ReadAllLines(path)
                lineNo += 1
                Dim line As String = raw.Trim()
                If line.Length = 0 OrElse line.StartsWith("#") Then Continue For
                Dim word As String = line.Split({" "c, ControlChars.Tab}, 2)(0)
                Dim rest As String = line.Substring(word.Length).Trim()
                Dim args As String() = rest.Split({" "c, ControlChars.Tab, ","c}, StringSplitOptions.RemoveEmptyEntries)
                Try
                    Select Case word.ToLowerInvariant()
                        Case "table"
                            If args.Length <> 1 Then Throw New FormatException("table takes one name")
                            table = Engine.GetTable(args(0))
                            sectionColumns = New List(Of Column)
                            route = Nothing
                        Case "key"
                            If table Is Nothing Then Throw New FormatException("key outside a table section")
                            table.Key.Clear()
                            table.Key.AddRange(args)
                        Case "column"
                            If table Is Nothing Then Throw New FormatException("column outside a table section")
                            Dim m As Match = Regex.Match(rest, "^(\S+)\s+(\S+?)(\s*\(\s*(max|\d+)\s*(,\s*(\d+)\s*)?\))?(\s+identity)?(\s+default\s+(.+))?$", RegexOptions.IgnoreCase)
                            If Not m.Success Then Throw New FormatException("column <name> <type>[(size)] [identity] [default <value>]")
                            Dim c As Column = table.Columns.Find(Function(x) String.Equals(x.Name, m.Groups(1).Value, StringComparison.OrdinalIgnoreCase))
                            If c Is Nothing Then c = table.AddColumn(m.Groups(1).Value)
                            If Not sectionColumns.Contains(c) Then sectionColumns.Add(c)
                            c.Type = ParseType(m.Groups(2).Value, m.Groups(4).Value, m.Groups(6).Value)
                            c.Identity = m.Groups(7).Success
                            c.DefaultValue = If(m.Groups(8).Success, SplitValues(m.Groups(9).Value)(0), Nothing)
                        Case "also"
                            If table Is Nothing OrElse args.Length = 0 Then Throw New FormatException("also <name> [<name> ...] (in a table section)")
                            For Each name As String In args
                                Engine.AddAlias(name, table)
                            Next
                        Case "row"
                            If table Is Nothing Then Throw New FormatException("row outside a table section")
                            Dim values As List(Of String) = SplitValues(rest)
                            Dim columns As List(Of Column) = If(sectionColumns.Count > 0, sectionColumns, table.Columns)
                            If values.Count > columns.Count Then Throw New FormatException("more values than the " & columns.Count & " columns declared")
                            Dim row As New Dictionary(Of String, Cell)(StringComparer.OrdinalIgnoreCase)
                            For i As Integer = 0 To values.Count - 1
                                Dim c As Column = columns(i)
                                Dim v As Object = If(values(i) Is Nothing, Nothing, Engine.Convert(values(i), c.Type))
                                If values(i) IsNot Nothing AndAlso v Is Nothing Then Throw New FormatException("'" & values(i) & "' is no " & c.Type.Kind.ToString() & " (column " & c.Name & ")")
                                row(c.Name) = New Cell With {.Type = c.Type, .Value = v}
                            Next
                            ' An identity column keeps any value the row gives it, and only an
                            ' empty one is filled with one more than the largest number in the
                            ' column. SQL Server works differently: it refuses explicit identity
                            ' values unless IDENTITY_INSERT is on, and counts from the identity
                            ' seed without reusing values freed by deletes.
                            Engine.FillIdentities(table, row)
                            ' The row is added without checking the declared key, so two rows with
                            ' the same key can both load. SQL Server rejects a duplicate primary
                            ' key with error 2627.
                            table.Rows.Add(row)
                        Case "proc"
                            Dim sql As Match = Regex.Match(rest, "^(\S+)\s+sql\s+(.+)$", RegexOptions.IgnoreCase)
                            If sql.Success Then args = {args(0), "sql", ""}
                            Dim isMax As Boolean = args.Length >= 2 AndAlso args(1).ToLowerInvariant() = "max"
                            Dim ok As Boolean = args.Length = 1 OrElse sql.Success OrElse (args.Length = 3 AndAlso Not isMax) OrElse (args.Length = 2 AndAlso args(1).ToLowerInvariant() = "none") OrElse (isMax AndAlso args.Length = 6 AndAlso args(4).ToLowerInvariant() = "as")
                            If Not ok Then Throw New FormatException("proc <name> [<operation> <table>] (none takes no table; max <table> <column> as <result>; sql <statement>)")
                            Dim name As String = Engine.PlainName(args(0))
                            If Not Engine.Routes.TryGetValue(name, route) Then
                                route = New Route
                                Engine.Routes(name) = route
                            End If
                            If args.Length > 1 Then
                                route.Op = CType([Enum].Parse(GetType(Operation), args(1), True), Operation)
                                route.Table = If(args.Length >= 3, args(2), "")
                                If isMax Then route.Column = args(3) : route.ResultName = args(5)
                                If sql.Success Then route.Text = sql.Groups(2).Value
                            End If
                            table = Nothing
                        Case "relation"
                            Dim m As Match = Regex.Match(rest, "^(\S+)\s+([^.\s]+)\.(\S+)\s+([^.\s]+)\.(\S+)$")
                            If Not m.Success Then Throw New FormatException("relation <name> <Parent>.<col>[+<col>...] <Child>.<col>[+<col>...]")
                            Views.Relations.Add(New Relation With {.Name = m.Groups(1).Value, .Parent = m.Groups(2).Value, .ParentColumns = m.Groups(3).Value.Split("+"c), .Child = m.Groups(4).Value, .ChildColumns = m.Groups(5).Value.Split("+"c)})
                        Case "view"
                            If args.Length <> 2 Then Throw New FormatException("view <name> <table>")
                            table = Engine.GetTable(args(0))
                            Views.ViewBase(args(0)) = args(1)
                            sectionColumns = New List(Of Column)
                            route = Nothing
                        Case "compute"
                            If table Is Nothing Then Throw New FormatException("compute outside a table or view section")
                            Dim m As Match = Regex.Match(rest, "^(\S+)\s+([a-z0-9]+?)(\s*\(\s*(max|\d+)\s*(,\s*(\d+)\s*)?\))?\s+(.+)$", RegexOptions.IgnoreCase)
                            If Not m.Success Then Throw New FormatException("compute <name> <type>[(size)] <expression>")
                            Views.AddComputed(table, m.Groups(1).Value, ParseType(m.Groups(2).Value, m.Groups(4).Value, m.Groups(6).Value), m.Groups(7).Value)
                        Case "given"
                            If route Is Nothing Then Throw New FormatException("given outside a proc section")
                            Dim m As Match = Regex.Match(rest, "^(@\S+)\s+([a-z0-9]+?)(\s*\(\s*(max|\d+)\s*(,\s*(\d+)\s*)?\))?\s+(.+)$", RegexOptions.IgnoreCase)
                            If Not m.Success Then Throw New FormatException("given @<name> <type>[(size)] <value>")
                            Dim type As SqlType = ParseType(m.Groups(2).Value, m.Groups(4).Value, m.Groups(6).Value)
                            Dim value As Object = Engine.Convert(m.Groups(7).Value, type)
                            If value Is Nothing Then Throw New FormatException("'" & m.Groups(7).Value & "' is no " & type.Kind.ToString())
                            route.Sets.Add(New Param With {.Name = m.Groups(1).Value, .Type = type, .Value = value})
                        Case "where", "set"
                            If route Is Nothing Then Throw New FormatException(word & " outside a proc section")
                            Dim isWhere As Boolean = word.ToLowerInvariant() = "where"
                            If args.Length < 1 OrElse args.Length > 2 OrElse (isWhere AndAlso args.Length <> 2) Then Throw New FormatException(If(isWhere, "where <column> <value>", "set <column> [<value>|@<parameter>]"))
                            Dim value As String = If(args.Length = 2, args(1), Nothing)
                            If isWhere Then
                                route.Where.Add(New KeyValuePair(Of String, String)(args(0), value))
                            Else
                                If route.SetColumns Is Nothing Then route.SetColumns = New List(Of KeyValuePair(Of String, String))
                                route.SetColumns.Add(New KeyValuePair(Of String, String)(args(0), value))
                            End If
                        Case "filter"
                            If table Is Nothing OrElse Not Views.ViewBase.ContainsKey(table.Name) Then Throw New FormatException("filter outside a view section")
                            Views.Filters(table.Name) = rest
                        Case "by"
                            If route Is Nothing Then Throw New FormatException("by outside a proc section")
                            If args.Length = 0 Then Throw New FormatException("by <column> [<column> ...]")
                            route.By.Clear()
                            route.By.AddRange(args)
                        Case "param"
                            If route Is Nothing Then Throw New FormatException("param outside a proc section")
                            If args.Length = 3 AndAlso args(0).StartsWith("@") AndAlso args(1).ToLowerInvariant() = "as" Then
                                route.Renames(args(0)) = args(2)
                            Else
                                If args.Length <> 2 OrElse Not args(0).StartsWith("@") Then Throw New FormatException("param @<name> <length> | param @<name> as <column>")
                                route.Params.Add(New KeyValuePair(Of String, Integer)(args(0), Integer.Parse(args(1), CultureInfo.InvariantCulture)))
                            End If
                        Case "result"
                            If route Is Nothing OrElse args.Length < 2 OrElse args.Length > 3 Then Throw New FormatException("result <name> <column>[+<column>...] | result <name> <Table>.<column> [<key column>[=<its column there>]] (in a proc section)")
                            route.Results.Add(New KeyValuePair(Of String, String())(args(0), If(args.Length = 3, New String() {args(1), args(2)}, New String() {args(1)})))
                        Case Else
                            Throw New FormatException("unknown statement '" & word & "'")
                    End Select
                Catch ex As Exception
                    Throw New FormatException(path & "(" & lineNo & "): " & ex.Message)
                End Try
            Next
        End Sub

        Private Function ParseType(ByVal name As String, ByVal size As String, ByVal scale As String) As SqlType
            Dim kind As SqlKind
            If name.ToLowerInvariant() = "numeric" Then
                kind = SqlKind.Decimal
            ElseIf name.ToLowerInvariant() = "uniqueidentifier" Then
                kind = SqlKind.Guid
            ElseIf Not [Enum].TryParse(name, True, kind) OrElse IsNumeric(name) Then
                Throw New FormatException("unknown type '" & name & "'")
            End If
            Dim t As New SqlType(kind)
            If size.ToLowerInvariant() = "max" Then
                t.Length = -1
            ElseIf size.Length > 0 AndAlso kind = SqlKind.Decimal Then
                t.Precision = CByte(size)
                If scale.Length > 0 Then t.Scale = CByte(scale)
            ElseIf size.Length > 0 Then
                t.Length = CInt(size) * If(t.IsUnicode, 2, 1)
            End If
            Return t
        End Function

        ''' <summary>Values between "|", trimmed. NULL is NULL; "..." keeps the text inside as it is ("" for a quote).</summary>
        Private Function SplitValues(ByVal text As String) As List(Of String)
            Dim values As New List(Of String)
            For Each m As Match In Regex.Matches("|" & text, "\|\s*(""(?<q>(?:[^""]|"""")*)""|(?<p>[^|]*))")
                If m.Groups("q").Success Then
                    values.Add(m.Groups("q").Value.Replace("""""", """"))
                Else
                    Dim v As String = m.Groups("p").Value.Trim()
                    values.Add(If(String.Equals(v, "NULL", StringComparison.OrdinalIgnoreCase), Nothing, v))
                End If
            Next
            Return values
        End Function
    End Module
End Namespace
