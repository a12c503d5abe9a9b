' Stand-in for Microsoft SQL Server and the DRAVANIX stored procedures. No SQL Server can be had here, so
' this console program answers the program's own System.Data.SqlClient code over TDS 7.4 on 127.0.0.1.
'
'   mono stubs/SqlServer/bin/SqlServer.exe <port> [<datafile>]
'   (port 14330 when none is given; data file: data.txt beside the program or one folder up)
'
' Tables are held in memory, loaded at start from the data file (format at the top of data.txt).
'
' Tables. A table is found by its name or by another name the data file gives it ("also": the physical
' name that the program's SQL text uses, e.g. fm_hdbebas for ResepBebasHD), so procedures and text see
' the same rows.
'
' Procedures. A name is taken without schema and brackets (dbo.[x], [dbo].[x] -> x) and, like every
' table, column and string comparison, without regard to case; strings also compare without trailing
' spaces. The data file can route a procedure to a table and an operation; else a name
' sp<module>_<Entity>_<Operation> works on table <Entity>, where <Operation> is the first part (after the
' module) that begins with Insert, Update, Delete, Select or Get (sprj_Tarif_Obat_SelectOne: Tarif_Obat):
'   Insert...   adds a row of the parameters. An output parameter gets a new value that is stored in the
'               row and returned: a new GUID for uniqueidentifier, else one more than the largest number
'               in its column. A column declared "identity" that gets no value is filled the same way. A
'               column with a default (data file) that no parameter gives, or gives NULL, gets its
'               default. A table with a declared key refuses a second row with the same key (error 2627).
'   Update...   the rows to change are picked by the route's "by" columns, else by the declared key
'               columns that are given as parameters; when none is given (or no key is declared) by the
'               first parameter. Every other parameter is stored into those rows (NULL too).
'   Delete...   removes the rows picked by the route's "by" columns, else by the declared key columns that
'               are given; when none is given, by every parameter that names a column (when no parameter
'               names a column nothing is removed; a Delete without parameters removes every row).
'   SelectAll   returns every row.
'   Select... / Get...   returns the rows whose columns equal the parameters given; a parameter that names
'               no column, or is NULL, is ignored.
'   max (by route only)   one row with the largest value of the route's column among the rows that match
'               as a select does, under the route's result name (GetMaxNo... procedures); an empty
'               string when there is none (or no table), which the number generators take for "begin at 1".
'   search (by route only)   like Select, but string parameters match as a prefix with * and % as
'               wildcards (empty matches all); the output parameter @recCount gets the number of rows.
'   A route may add fixed column values to a select, search or max (where) and give an insert or update
'   the list of columns it writes (set), as the data file describes.
'   Anything else, an unknown procedure or a missing table answers with no result set and no error
'   (ExecuteScalar then gives Nothing). Key values that are NULL match no row. Output parameters that
'   nothing sets come back with the value they were sent with. Every procedure returns status 0.
'   sql (by route only)   runs the route's one SQL statement (as text below) with the call's parameters:
'               a procedure that reads several tables (the lines of a sale with their header and item).
'   A route can also rename the parameters (param @snotran as noresep: the procedure stores and compares
'   @snotran as column noresep; param @x as -: the procedure ignores @x) and give values the procedure
'   sets itself (given @posting bit 1: as if @posting = 1 had been sent).
'
' Text (SQL batches and sp_executesql; SqlText.vb). The query of Web/SearchEngine.vb "select name, type,
' length from syscolumns where id = object_id(@spName) ..." is answered with the parameters the data file
' declares for that procedure (type 39, their length). Other text is interpreted when it is one of these
' statements (words in any case, an optional ";" at the end):
'   SELECT <item>, ... FROM <table> [[AS] <alias>] {[INNER | LEFT [OUTER]] JOIN <table> [<alias>] ON <condition>}
'          [WHERE <condition>] [GROUP BY <operand>, ...] [HAVING <condition>] [UNION ALL SELECT ...]
'          item: * | <alias>.* | <operand> [[AS] <name>]; * gives the columns as a procedure's select does. With
'          GROUP BY, or an aggregate, one row per group (of all rows without GROUP BY): its aggregates over the
'          group's rows, its other items as of the group's first row. Computed columns and views are read as
'          a procedure reads them. UNION ALL: the next SELECT's rows follow, by position, in the first one's columns.
'   UPDATE <table> SET <column> = <operand>, ... [FROM <table> [<alias>] {... JOIN ...}] [WHERE <condition>]
'          (a column it does not have is added; with FROM, UPDATE names a table of the FROM, by its alias, and
'          its rows are updated with the rows they join, as a SELECT joins them)
'   DELETE [FROM] <table> [WHERE <condition>]
'   INSERT [INTO] <table> [(<column>, ...)] SELECT ...   (each row of the SELECT stored as an Insert procedure
'          stores its parameters: into the columns listed, else into those the SELECT names)
'   operand: <column> | <alias>.<column> | @<parameter> | 'text' | N'text' | number | NULL | GETDATE() |
'            ISNULL(<operand>, <operand>) | CONVERT(<type>, <operand>[, <style>]) (text; style 112: yyyymmdd) |
'            <operand> + - * / <operand> (numbers; + joins two texts) | (<operand>) |
'            SUM, MIN, MAX, COUNT(<operand>) (aggregates, NULLs left out) | ABS(<operand>) | CEILING(<operand>)
'   condition: comparisons <operand> =, <>, !=, <, >, <=, >=, LIKE (% and _) <operand> and <operand> IS [NOT]
'            NULL, joined by AND and OR, in parentheses as needed. A comparison with NULL is false.
' A column is found as a parameter finds it (so noresep also reads a column snoresep); an unqualified one in
' the first table that has it; one that the table lacks reads NULL. A table that does not exist has no
' rows. A value stored by UPDATE takes the column's declared type, else the type of its values so far.
' UPDATE and DELETE answer the rows affected. A parameter the text names that was not sent is error 137,
' as SQL Server gives it. Anything else (several statements, DECLARE, INSERT ... VALUES, other functions)
' is answered with no rows and 0 rows affected, and the log says it was not interpreted.
'
' Columns. A parameter names a column when both names are equal (case aside) once a known type prefix,
' written in lowercase, is removed from either or both: guid cur str int mny bln da dc dt s f b d g i (so
' @skdGudang, @kdGudang and kdGudang are one column, and @discpasien still finds discpasien). The closest
' match wins: same name, then parameter without prefix, then column without prefix, then both. An Insert
' or Update stores each parameter in a column of its own: a column that another of its parameters names
' exactly, or that an earlier one took, is not matched loosely (@bppn and @fppn stay two columns). A
' parameter that names no column makes a new column named as the declared key column it names, else as
' the parameter without "@".
' Values keep the type they came with (the parameter's TDS type); a column declared in the data file is
' returned in its declared type, any other in the type of its values (a mix becomes a wider type or
' nvarchar). Values are not padded to a char length. A row without a value for a column returns NULL.
' A result set has the table's columns in their order. After them, each column that a parameter made
' (not one the data file declares) comes once more under its name without the longest prefix that the
' code's parameters use (guid cur da dc s f b d g i; so skdGudang is read as kdGudang too, datglupdate as
' tglupdate, @dtgldistribusi as tgldistribusi), when no other column has that name or an earlier column
' took it (@bppn before @fppn: bppn is read as ppn too, fppn only as fppn). A column
' without such a prefix that starts with one of those letters gets a harmless extra name (discpasien
' also as iscpasien); declaring the table in the data file avoids both.
'
' Transactions (BeginTransaction/Commit/Rollback) work: a rollback undoes that transaction's inserts,
' updates and deletes, as does a connection that closes or is reset (pooling) with one still open. Each
' request runs under one global lock; other connections see uncommitted changes.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace SqlServerStandIn

    Public Module Program

        Public Function Main(ByVal args As String()) As Integer
            Dim port As Integer = 14330
            If args.Length > 0 AndAlso Not Integer.TryParse(args(0), port) Then
                Console.Error.WriteLine("usage: SqlServer.exe <port> [<datafile>]")
                Return 2
            End If
            Dim dataFile As String
            If args.Length > 1 Then
                dataFile = args(1)
            Else
                Dim here As String = AppDomain.CurrentDomain.BaseDirectory
                dataFile = Path.Combine(here, "data.txt")
                If Not File.Exists(dataFile) Then dataFile = Path.Combine(Path.GetDirectoryName(here.TrimEnd(Path.DirectorySeparatorChar)), "data.txt")
            End If
            Try
                SqlServerStandIn.DataFile.Load(dataFile)
            Catch ex As Exception
                Console.Error.WriteLine("SQL Server stand-in: " & ex.Message)
                Return 1
            End Try
            Dim listener As New TcpListener(IPAddress.Loopback, port)
            listener.Start()
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port & ", " & Engine.Tables.Count & " table(s) from " & dataFile)
            Do
                Dim client As TcpClient = listener.AcceptTcpClient()
                client.NoDelay = True
                Dim session As New TdsSession(client)
                Dim worker As New Thread(AddressOf session.Run)
                worker.IsBackground = True
                worker.Start()
            Loop
        End Function
    End Module
End Namespace
