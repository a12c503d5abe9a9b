' Stand-in for Microsoft SQL Server and the DRAVANIX stored procedures. No SQL Server can be had here, so
' this console program answers the program's own System.Data.SqlClient code over TDS 7.4 on 127.0.0.1.
'
'   mono stubs/SqlServer/bin/SqlServer.exe <port> [<datafile>]
'   (port 14330 when none is given; data file: data.txt beside the program or one folder up)
'
' Tables are held in memory, loaded at start from the data file (format at the top of data.txt).
'
' Procedures. A name is taken without schema and brackets (dbo.[x], [dbo].[x] -> x) and, like every
' table, column and string comparison, without regard to case; strings also compare without trailing
' spaces. The data file can route a procedure to a table and an operation; else a name
' sp<module>_<Entity>_<Operation> works on table <Entity>, where <Operation> is the first part (after the
' module) that begins with Insert, Update, Delete, Select or Get (sprj_Tarif_Obat_SelectOne: Tarif_Obat):
'   Insert...   adds a row of the parameters. An output parameter gets a new value that is stored in the
'               row and returned: a new GUID for uniqueidentifier, else one more than the largest number
'               in its column. A column declared "identity" that gets no value is filled the same way. A
'               table with a declared key refuses a second row with the same key (error 2627).
'   Update...   the rows to change are picked by the declared key columns that are given as parameters;
'               when none is given (or no key is declared) by the first parameter. Every other parameter
'               is stored into those rows (NULL too).
'   Delete...   removes the rows picked by the declared key columns that are given; when none is given,
'               by every parameter that names a column (when no parameter names a column nothing is
'               removed; a Delete without parameters removes every row).
'   SelectAll   returns every row.
'   Select... / Get...   returns the rows whose columns equal the parameters given; a parameter that names
'               no column, or is NULL, is ignored.
'   max (by route only)   one row with the largest value of the route's column among the rows that match
'               as a select does, under the route's result name (GetMaxNo... procedures).
'   search (by route only)   like Select, but string parameters match as a prefix with * and % as
'               wildcards (empty matches all); the output parameter @recCount gets the number of rows.
'   A route may add fixed column values to a select, search or max (where), give an insert or update the
'   list of columns it writes (set) and an update or delete the columns that pick its rows (key), as the
'   data file describes.
'   Anything else, an unknown procedure or a missing table answers with no result set and no error
'   (ExecuteScalar then gives Nothing). Key values that are NULL match no row. Output parameters that
'   nothing sets come back with the value they were sent with. Every procedure returns status 0.
' Text (SQL batches and sp_executesql) is answered with no rows and 0 rows affected, except the query of
' Web/SearchEngine.vb "select name, type, length from syscolumns where id = object_id(@spName) ...",
' answered with the parameters the data file declares for that procedure (type 39, their length).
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
