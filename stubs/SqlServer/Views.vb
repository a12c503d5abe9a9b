' Stand-in for Microsoft SQL Server and the DRAVANIX stored procedures: what the real procedures compute or
' join in their answers. A table may have computed columns (data file: compute), a view's rows are those of
' another table with columns of its own (view, filter); both are worked out, as System.Data.DataColumn
' expressions, over the tables held in memory and the relations the data file declares (relation). A view's
' compute and filter lines may also use DAYS(<expression>): the days from that date to today, as
' DATEDIFF(day, <expression>, GETDATE()) counts them (NULL when it is no date).
Imports System.Collections.Generic
Imports System.Data
Imports System.Text.RegularExpressions

Namespace SqlServerStandIn

    ''' <summary>A relation between tables: the rows of Child whose columns equal those of a row of Parent.</summary>
    Public Class Relation
        Public Name As String
        Public Parent As String, ParentColumns As String()
        Public Child As String, ChildColumns As String()
    End Class

    ''' <summary>A computed column: its value is Expression (DataColumn.Expression syntax) over its row.</summary>
    Public Class Computed
        Public Name As String
        Public Type As SqlType
        Public Expression As String
    End Class

    Public Module Views
        Public ReadOnly Relations As New List(Of Relation)
        ''' <summary>The computed columns of each table and of each view, in the order declared.</summary>
        Public ReadOnly ComputedColumns As New Dictionary(Of String, List(Of Computed))(StringComparer.OrdinalIgnoreCase)
        ''' <summary>The table whose rows each view shows.</summary>
        Public ReadOnly ViewBase As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>The condition (an expression over the base row) a row must meet to be in a view.</summary>
        Public ReadOnly Filters As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Declares a computed column of table (or view) t, returned after the columns declared before it.</summary>
        Public Sub AddComputed(ByVal t As Table, ByVal name As String, ByVal type As SqlType, ByVal expression As String)
            If Not ComputedColumns.ContainsKey(t.Name) Then ComputedColumns(t.Name) = New List(Of Computed)
            ComputedColumns(t.Name).Add(New Computed With {.Name = name, .Type = type, .Expression = expression})
            Dim c As Column = t.Columns.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            If c Is Nothing Then c = t.AddColumn(name)
            c.Type = type
        End Sub

        ''' <summary>Before a procedure works on table t: stores in its rows the current values of its computed
        ''' columns; a view gets the rows of its base table that meet its filter, with its own columns.</summary>
        Public Sub Refresh(ByVal t As Table)
            Dim baseName As String = Nothing
            Dim isView As Boolean = ViewBase.TryGetValue(t.Name, baseName)
            If Not isView AndAlso Not ComputedColumns.ContainsKey(t.Name) Then Return
            If Not isView Then baseName = t.Name
            Dim ds As DataSet = Build(baseName)
            Dim dt As DataTable = ds.Tables(baseName)
            Dim own As New List(Of Computed)
            If ComputedColumns.ContainsKey(t.Name) Then own = ComputedColumns(t.Name)
            Dim names As New List(Of String)
            If isView Then
                ' A view's columns are expressions over the base row, added under names of their own.
                For Each c As Computed In own
                    names.Add("view:" & c.Name)
                    dt.Columns.Add("view:" & c.Name, ClrType(c.Type), WithDays(dt, c.Expression))
                Next
                Dim filter As String = Nothing
                If Filters.TryGetValue(t.Name, filter) Then dt.Columns.Add("view:filter", GetType(Boolean), WithDays(dt, filter))
                t.Rows.Clear()
                For Each r As DataRow In dt.Rows
                    If filter IsNot Nothing AndAlso Not (TypeOf r("view:filter") Is Boolean AndAlso CBool(r("view:filter"))) Then Continue For
                    Dim row As New Dictionary(Of String, Cell)(StringComparer.OrdinalIgnoreCase)
                    For i As Integer = 0 To own.Count - 1
                        row(own(i).Name) = ValueCell(r(names(i)), own(i).Type)
                    Next
                    t.Rows.Add(row)
                Next
            Else
                For i As Integer = 0 To t.Rows.Count - 1
                    For Each c As Computed In own
                        t.Rows(i)(c.Name) = ValueCell(dt.Rows(i)(c.Name), c.Type)
                    Next
                Next
            End If
        End Sub

        ''' <summary>The expression with each DAYS(expression) in it replaced by a column of dt that holds those
        ''' days for each row.</summary>
        Private Function WithDays(ByVal dt As DataTable, ByVal expression As String) As String
            Return Regex.Replace(expression, "\bDAYS\(((?:[^()]|\([^()]*\))*)\)", Function(m As Match)
                Dim source As DataColumn = dt.Columns.Add("days:" & dt.Columns.Count, GetType(Object), m.Groups(1).Value)
                Dim days As DataColumn = dt.Columns.Add("days:" & dt.Columns.Count, GetType(Integer))
                For Each r As DataRow In dt.Rows
                    If TypeOf r(source) Is Date Then r(days) = CInt((Date.Today - CDate(r(source)).Date).TotalDays)
                Next
                Return "[" & days.ColumnName & "]"
            End Function, RegexOptions.IgnoreCase)
        End Function

        Private Function ValueCell(ByVal v As Object, ByVal type As SqlType) As Cell
            Return New Cell With {.Type = type, .Value = If(v Is DBNull.Value, Nothing, Engine.Convert(v, type))}
        End Function

        ''' <summary>A DataSet of table name and every table a relation joins to it (and to those, and so on),
        ''' each with its stored columns and rows and with its computed columns as expression columns.</summary>
        Private Function Build(ByVal name As String) As DataSet
            Dim names As New List(Of String) From {name}
            Dim i As Integer = 0
            While i < names.Count
                For Each r As Relation In Relations
                    Dim other As String = Nothing
                    If String.Equals(r.Parent, names(i), StringComparison.OrdinalIgnoreCase) Then other = r.Child
                    If String.Equals(r.Child, names(i), StringComparison.OrdinalIgnoreCase) Then other = r.Parent
                    If other IsNot Nothing AndAlso Not Has(names, other) Then names.Add(other)
                Next
                i += 1
            End While
            Dim keys As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each r As Relation In Relations
                If Has(names, r.Parent) Then
                    For Each c As String In r.ParentColumns : keys.Add(r.Parent & "." & c) : Next
                    For Each c As String In r.ChildColumns : keys.Add(r.Child & "." & c) : Next
                End If
            Next
            Dim ds As New DataSet With {.CaseSensitive = False}
            For Each n As String In names
                ds.Tables.Add(Load(n, keys))
            Next
            For Each r As Relation In Relations
                If Not Has(names, r.Parent) Then Continue For
                Dim p As DataTable = ds.Tables(r.Parent), c As DataTable = ds.Tables(r.Child)
                ds.Relations.Add(New DataRelation(r.Name, Array.ConvertAll(r.ParentColumns, Function(x) Needed(p, x)), Array.ConvertAll(r.ChildColumns, Function(x) Needed(c, x)), False))
            Next
            ' Computed columns may read each other (across relations too): all are added first, then given
            ' their expressions.
            For Each n As String In names
                If ComputedColumns.ContainsKey(n) AndAlso Not ViewBase.ContainsKey(n) Then
                    For Each c As Computed In ComputedColumns(n)
                        If Not ds.Tables(n).Columns.Contains(c.Name) Then ds.Tables(n).Columns.Add(c.Name, ClrType(c.Type))
                    Next
                End If
            Next
            For Each n As String In names
                If ComputedColumns.ContainsKey(n) AndAlso Not ViewBase.ContainsKey(n) Then
                    For Each c As Computed In ComputedColumns(n)
                        ds.Tables(n).Columns(c.Name).Expression = c.Expression
                    Next
                End If
            Next
            Return ds
        End Function

        Private Function Has(ByVal names As List(Of String), ByVal name As String) As Boolean
            Return names.Exists(Function(x) String.Equals(x, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The column of dt, added (empty) when the table has none of that name.</summary>
        Private Function Needed(ByVal dt As DataTable, ByVal column As String) As DataColumn
            If Not dt.Columns.Contains(column) Then dt.Columns.Add(column, GetType(String))
            Return dt.Columns(column)
        End Function

        ''' <summary>The stored columns and rows of table name as a DataTable. Columns that join tables (keys) are
        ''' text without trailing spaces, so that values stored in other types or with padding still meet.</summary>
        Private Function Load(ByVal name As String, ByVal keys As HashSet(Of String)) As DataTable
            Dim dt As New DataTable(name)
            Dim t As Table = Nothing
            If Not Engine.Tables.TryGetValue(name, t) Then Return dt
            Dim computed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            If ComputedColumns.ContainsKey(name) Then
                For Each c As Computed In ComputedColumns(name) : computed.Add(c.Name) : Next
            End If
            Dim columns As New List(Of Column)
            Dim types As New List(Of SqlType)
            For Each c As Column In t.Columns
                If computed.Contains(c.Name) OrElse dt.Columns.Contains(c.Name) Then Continue For
                Dim type As SqlType = If(c.Type, c.Seen)
                If type Is Nothing Then
                    Dim first As Dictionary(Of String, Cell) = t.Rows.Find(Function(r) r.ContainsKey(c.Name) AndAlso r(c.Name).Type IsNot Nothing)
                    type = If(first Is Nothing, New SqlType(SqlKind.NVarChar), first(c.Name).Type)
                End If
                If keys.Contains(name & "." & c.Name) Then type = New SqlType(SqlKind.NVarChar)
                dt.Columns.Add(c.Name, ClrType(type))
                columns.Add(c) : types.Add(type)
            Next
            For Each r As Dictionary(Of String, Cell) In t.Rows
                Dim values(columns.Count - 1) As Object
                For i As Integer = 0 To columns.Count - 1
                    Dim cell As Cell = Nothing
                    Dim v As Object = Nothing
                    If r.TryGetValue(columns(i).Name, cell) Then v = Engine.Convert(cell.Value, types(i))
                    If TypeOf v Is String Then v = CStr(v).TrimEnd()
                    values(i) = If(v, DBNull.Value)
                Next
                dt.Rows.Add(values)
            Next
            Return dt
        End Function

        Private Function ClrType(ByVal type As SqlType) As Type
            Select Case type.Kind
                Case SqlKind.TinyInt : Return GetType(Byte)
                Case SqlKind.SmallInt : Return GetType(Short)
                Case SqlKind.Int : Return GetType(Integer)
                Case SqlKind.BigInt : Return GetType(Long)
                Case SqlKind.Bit : Return GetType(Boolean)
                Case SqlKind.Real : Return GetType(Single)
                Case SqlKind.Float : Return GetType(Double)
                Case SqlKind.Decimal, SqlKind.Money, SqlKind.SmallMoney : Return GetType(Decimal)
                Case SqlKind.DateTime, SqlKind.SmallDateTime, SqlKind.Date, SqlKind.DateTime2 : Return GetType(DateTime)
                Case SqlKind.Guid : Return GetType(Guid)
                Case SqlKind.Binary, SqlKind.VarBinary, SqlKind.Image : Return GetType(Byte())
                Case Else : Return GetType(String)
            End Select
        End Function
    End Module
End Namespace
