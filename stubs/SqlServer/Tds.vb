' Stand-in for Microsoft SQL Server and the DRAVANIX stored procedures: the TDS 7.4 protocol as
' System.Data.SqlClient speaks it (PRELOGIN without encryption, LOGIN7, SQL batch, RPC, transaction
' manager requests, attention), one thread per connection.
Imports System.Collections.Generic
Imports System.Data.SqlTypes
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Namespace SqlServerStandIn

    ''' <summary>Reads the little-endian fields of a client message.</summary>
    Public Class TdsReader
        Public ReadOnly Data As Byte()
        Public Pos As Integer

        Public Sub New(ByVal data As Byte())
            Me.Data = data
        End Sub

        Public ReadOnly Property AtEnd() As Boolean
            Get
                Return Pos >= Data.Length
            End Get
        End Property

        Public Function Bytes(ByVal n As Integer) As Byte()
            If n < 0 OrElse Pos + n > Data.Length Then Throw New SqlFault(4002, "The incoming tabular data stream (TDS) protocol stream is incorrect.")
            Dim b(n - 1) As Byte
            Array.Copy(Data, Pos, b, 0, n)
            Pos += n
            Return b
        End Function

        Public Function U8() As Byte
            Return Bytes(1)(0)
        End Function

        Public Function U16() As Integer
            Return BitConverter.ToUInt16(Bytes(2), 0)
        End Function

        Public Function I32() As Integer
            Return BitConverter.ToInt32(Bytes(4), 0)
        End Function

        Public Function I64() As Long
            Return BitConverter.ToInt64(Bytes(8), 0)
        End Function

        Public Function Ucs2(ByVal chars As Integer) As String
            Return Encoding.Unicode.GetString(Bytes(chars * 2))
        End Function

        ''' <summary>Skips ALL_HEADERS (its first DWORD is its whole length); the transaction descriptor in it
        ''' is not needed, as a connection has at most one transaction.</summary>
        Public Sub SkipAllHeaders()
            Dim start As Integer = Pos
            Dim total As Integer = I32()
            Pos = start + total
        End Sub
    End Class

    ''' <summary>Builds a server message out of tokens.</summary>
    Public Class TdsWriter
        Public ReadOnly Buffer As New MemoryStream
        Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}   ' SQL_Latin1_General_CP1_CI_AS
        Public Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)

        Public Sub U8(ByVal v As Integer)
            Buffer.WriteByte(CByte(v And &HFF))
        End Sub

        Public Sub Raw(ByVal b As Byte())
            Buffer.Write(b, 0, b.Length)
        End Sub

        Public Sub U16(ByVal v As Integer)
            Raw(BitConverter.GetBytes(CUShort(v And &HFFFF)))
        End Sub

        Public Sub I32(ByVal v As Integer)
            Raw(BitConverter.GetBytes(v))
        End Sub

        Public Sub I64(ByVal v As Long)
            Raw(BitConverter.GetBytes(v))
        End Sub

        Public Sub BVarChar(ByVal s As String)
            U8(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
        End Sub

        Public Sub UsVarChar(ByVal s As String)
            U16(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
        End Sub

        Public Function ToArray() As Byte()
            Return Buffer.ToArray()
        End Function

        Public Sub EnvChange(ByVal type As Integer, ByVal newValue As Byte(), ByVal oldValue As Byte())
            U8(&HE3) : U16(3 + newValue.Length + oldValue.Length)
            U8(type)
            U8(newValue.Length) : Raw(newValue)
            U8(oldValue.Length) : Raw(oldValue)
        End Sub

        Public Sub EnvChange(ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
            U8(&HE3) : U16(3 + 2 * (newValue.Length + oldValue.Length))
            U8(type) : BVarChar(newValue) : BVarChar(oldValue)
        End Sub

        ''' <summary>DONE (FD), DONEPROC (FE) or DONEINPROC (FF). Status: 1 more, 2 error, 0x10 count, 0x20 attention.</summary>
        Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal count As Long)
            U8(token) : U16(status) : U16(0) : I64(Math.Max(count, 0))
        End Sub

        Public Sub [Error](ByVal number As Integer, ByVal message As String, ByVal proc As String)
            Dim body As New TdsWriter
            body.I32(number) : body.U8(1) : body.U8(16)
            body.UsVarChar(message) : body.BVarChar("DRAVANIX") : body.BVarChar(Left(proc, 128)) : body.I32(1)
            U8(&HAA) : U16(CInt(body.Buffer.Length)) : Raw(body.ToArray())
        End Sub

        ''' <summary>TYPE_INFO of a SQL type.</summary>
        Public Sub TypeInfo(ByVal t As SqlType)
            Select Case t.Kind
                Case SqlKind.TinyInt : U8(&H26) : U8(1)
                Case SqlKind.SmallInt : U8(&H26) : U8(2)
                Case SqlKind.Int : U8(&H26) : U8(4)
                Case SqlKind.BigInt : U8(&H26) : U8(8)
                Case SqlKind.Bit : U8(&H68) : U8(1)
                Case SqlKind.Real : U8(&H6D) : U8(4)
                Case SqlKind.Float : U8(&H6D) : U8(8)
                Case SqlKind.Money : U8(&H6E) : U8(8)
                Case SqlKind.SmallMoney : U8(&H6E) : U8(4)
                Case SqlKind.DateTime : U8(&H6F) : U8(8)
                Case SqlKind.SmallDateTime : U8(&H6F) : U8(4)
                Case SqlKind.Decimal : U8(&H6A) : U8(17) : U8(t.Precision) : U8(t.Scale)
                Case SqlKind.Date : U8(&H28)
                Case SqlKind.DateTime2 : U8(&H2A) : U8(t.Scale)
                Case SqlKind.Guid : U8(&H24) : U8(16)
                Case SqlKind.Char, SqlKind.NChar, SqlKind.VarChar, SqlKind.NVarChar, SqlKind.Text, SqlKind.NText
                    Dim plp As Boolean = t.Length < 0 OrElse t.Length > 8000
                    If t.Kind = SqlKind.Char AndAlso Not plp Then
                        U8(&HAF)
                    ElseIf t.Kind = SqlKind.NChar AndAlso Not plp Then
                        U8(&HEF)
                    Else
                        U8(If(t.IsUnicode, &HE7, &HA7))
                    End If
                    U16(If(plp, &HFFFF, Math.Max(t.Length, If(t.IsUnicode, 2, 1)))) : Raw(Collation)
                Case Else
                    Dim plp As Boolean = t.Length < 0 OrElse t.Length > 8000
                    U8(If(t.Kind = SqlKind.Binary AndAlso Not plp, &HAD, &HA5))
                    U16(If(plp, &HFFFF, Math.Max(t.Length, 1)))
            End Select
        End Sub

        ''' <summary>A value in the layout its TYPE_INFO announces (v already in the .NET type of the kind).</summary>
        Public Sub Value(ByVal t As SqlType, ByVal v As Object)
            Dim plp As Boolean = t.Length < 0 OrElse t.Length > 8000
            Select Case t.Kind
                Case SqlKind.Char, SqlKind.NChar, SqlKind.VarChar, SqlKind.NVarChar, SqlKind.Text, SqlKind.NText,
                     SqlKind.Binary, SqlKind.VarBinary, SqlKind.Image
                    Dim b As Byte() = Nothing
                    If v IsNot Nothing Then b = If(TypeOf v Is Byte(), CType(v, Byte()), If(t.IsUnicode, Encoding.Unicode, Ansi).GetBytes(CStr(v)))
                    If plp Then
                        If b Is Nothing Then I64(-1) : Return
                        I64(b.Length)
                        If b.Length > 0 Then I32(b.Length) : Raw(b)
                        I32(0)
                    Else
                        If b Is Nothing Then U16(&HFFFF) : Return
                        U16(b.Length) : Raw(b)
                    End If
                    Return
            End Select
            If v Is Nothing Then U8(0) : Return
            Select Case t.Kind
                Case SqlKind.TinyInt : U8(1) : U8(CByte(v))
                Case SqlKind.SmallInt : U8(2) : Raw(BitConverter.GetBytes(CShort(v)))
                Case SqlKind.Int : U8(4) : I32(CInt(v))
                Case SqlKind.BigInt : U8(8) : I64(CLng(v))
                Case SqlKind.Bit : U8(1) : U8(If(CBool(v), 1, 0))
                Case SqlKind.Real : U8(4) : Raw(BitConverter.GetBytes(CSng(v)))
                Case SqlKind.Float : U8(8) : Raw(BitConverter.GetBytes(CDbl(v)))
                Case SqlKind.Money, SqlKind.SmallMoney
                    Dim units As Long = CLng(Decimal.Round(CDec(v) * 10000D))
                    If t.Kind = SqlKind.SmallMoney Then
                        U8(4) : I32(CInt(units))
                    Else
                        U8(8) : I32(CInt(units >> 32)) : Raw(BitConverter.GetBytes(CUInt(units And &HFFFFFFFFL)))
                    End If
                Case SqlKind.DateTime, SqlKind.SmallDateTime
                    Dim d As Date = CDate(v)
                    Dim days As Integer = (d.Date - New Date(1900, 1, 1)).Days
                    If t.Kind = SqlKind.SmallDateTime Then
                        U8(4) : U16(days) : U16(CInt(Math.Round(d.TimeOfDay.TotalMinutes)))
                    Else
                        Dim ticks As Long = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                        If ticks >= 25920000L Then days += 1 : ticks = 0
                        U8(8) : I32(days) : I32(CInt(ticks))
                    End If
                Case SqlKind.Date
                    U8(3) : Raw(DateBytes(CDate(v)))
                Case SqlKind.DateTime2
                    Dim d As Date = CDate(v)
                    Dim n As Integer = If(t.Scale <= 2, 3, If(t.Scale <= 4, 4, 5))
                    Dim units As Long = d.TimeOfDay.Ticks \ CLng(Math.Pow(10, 7 - t.Scale))
                    U8(n + 3)
                    Dim timeBytes As Byte() = BitConverter.GetBytes(units)
                    Buffer.Write(timeBytes, 0, n)
                    Raw(DateBytes(d))
                Case SqlKind.Decimal
                    Dim d As SqlDecimal = SqlDecimal.ConvertToPrecScale(New SqlDecimal(CDec(v)), t.Precision, t.Scale)
                    U8(17) : U8(If(d.IsPositive, 1, 0))
                    For Each part As Integer In d.Data
                        I32(part)
                    Next
                Case SqlKind.Guid
                    U8(16) : Raw(CType(v, Guid).ToByteArray())
            End Select
        End Sub

        Private Shared Function DateBytes(ByVal d As Date) As Byte()
            Dim days As Integer = (d.Date - Date.MinValue).Days
            Return New Byte() {CByte(days And &HFF), CByte((days >> 8) And &HFF), CByte((days >> 16) And &HFF)}
        End Function

        ''' <summary>COLMETADATA and ROW tokens of a result set.</summary>
        Public Sub ResultSet(ByVal rs As ResultSet)
            ' The column metadata sent here does not match what SQL Server would send. Each string
            ' or binary column's declared length is widened to its longest value in the rows.
            ' Text, ntext and image columns go out as varchar(max), nvarchar(max) and
            ' varbinary(max). SQL Server keeps the declared types and lengths.
            For i As Integer = 0 To rs.Types.Count - 1
                Dim t As SqlType = rs.Types(i)
                If t.IsString OrElse t.Kind >= SqlKind.Binary Then
                    Dim longest As Integer = 0
                    For Each row As Object() In rs.Rows
                        If row(i) Is Nothing Then Continue For
                        longest = Math.Max(longest, If(TypeOf row(i) Is Byte(), CType(row(i), Byte()).Length, CStr(row(i)).Length * If(t.IsUnicode, 2, 1)))
                    Next
                    If t.Length >= 0 Then t.Length = Math.Max(t.Length, longest)
                    If t.Length > 8000 OrElse t.Kind = SqlKind.Text OrElse t.Kind = SqlKind.NText OrElse t.Kind = SqlKind.Image Then
                        If t.Length > 8000 Then t.Length = -1
                        t.Kind = If(t.IsUnicode, SqlKind.NVarChar, If(t.IsString, SqlKind.VarChar, SqlKind.VarBinary))
                    End If
                End If
            Next
            U8(&H81) : U16(rs.Names.Count)
            For i As Integer = 0 To rs.Names.Count - 1
                I32(0) : U16(&H9)
                TypeInfo(rs.Types(i))
                BVarChar(rs.Names(i))
            Next
            For Each row As Object() In rs.Rows
                U8(&HD1)
                For i As Integer = 0 To row.Length - 1
                    Value(rs.Types(i), row(i))
                Next
            Next
        End Sub
    End Class

    ''' <summary>One client connection: reads requests and answers them until the client goes.</summary>
    Public Class TdsSession
        Private Shared _lastSpid As Integer = 50
        Private Shared _lastTransaction As Long = 0
        Private ReadOnly _client As TcpClient
        Private ReadOnly _stream As NetworkStream
        Private ReadOnly _spid As Integer
        Private _packetSize As Integer = 4096
        Private _nextPacketSize As Integer
        Private _tx As Transaction

        Public Sub New(ByVal client As TcpClient)
            _client = client
            _stream = client.GetStream()
            _spid = System.Threading.Interlocked.Increment(_lastSpid)
        End Sub

        Public Sub Run()
            Try
                Do
                    Dim type As Byte, status As Byte
                    Dim message As Byte() = ReadMessage(type, status)
                    If message Is Nothing Then Exit Do
                    Dim w As New TdsWriter
                    Try
                        Handle(type, status, message, w)
                    Catch ex As Exception
                        Dim fault As SqlFault = TryCast(ex, SqlFault)
                        Log("error: " & ex.Message)
                        w = New TdsWriter
                        ' Any failure that is not a SqlFault is reported as error 50000 with the
                        ' exception's message.
                        w.Error(If(fault Is Nothing, 50000, fault.Number), ex.Message, "")
                        w.Done(&HFD, &H2, 0)
                    End Try
                    Send(w.ToArray())
                    If _nextPacketSize > 0 Then _packetSize = _nextPacketSize : _nextPacketSize = 0
                Loop
            Catch ex As IOException
            Catch ex As SocketException
            Catch ex As ObjectDisposedException
            Finally
                If _tx IsNot Nothing Then Engine.Rollback(_tx)
                _client.Close()
            End Try
        End Sub

        Private Sub Log(ByVal text As String)
            Console.WriteLine("[" & _spid & "] " & text)
        End Sub

        Private Function ReadFully(ByVal n As Integer) As Byte()
            Dim b(n - 1) As Byte
            Dim got As Integer = 0
            While got < n
                Dim k As Integer = _stream.Read(b, got, n - got)
                If k <= 0 Then Return Nothing
                got += k
            End While
            Return b
        End Function

        ''' <summary>The packets of one message up to the one marked end-of-message; Nothing when the client closed.</summary>
        Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
            Dim body As New MemoryStream
            Dim first As Boolean = True
            Do
                Dim header As Byte() = ReadFully(8)
                If header Is Nothing Then Return Nothing
                Dim length As Integer = header(2) * 256 + header(3)
                If first Then type = header(0) : status = header(1) : first = False
                If length > 8 Then
                    Dim data As Byte() = ReadFully(length - 8)
                    If data Is Nothing Then Return Nothing
                    body.Write(data, 0, data.Length)
                End If
                If (header(1) And 1) <> 0 Then Return body.ToArray()
            Loop
        End Function

        Private Sub Send(ByVal payload As Byte())
            Dim room As Integer = _packetSize - 8
            Dim offset As Integer = 0
            Dim id As Integer = 1
            Do
                Dim n As Integer = Math.Min(room, payload.Length - offset)
                Dim last As Boolean = offset + n >= payload.Length
                Dim header As Byte() = {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), CByte(_spid >> 8), CByte(_spid And &HFF), CByte(id And &HFF), 0}
                _stream.Write(header, 0, 8)
                _stream.Write(payload, offset, n)
                offset += n : id += 1
                If last Then Exit Do
            Loop
            _stream.Flush()
        End Sub

        Private Sub Handle(ByVal type As Byte, ByVal status As Byte, ByVal message As Byte(), ByVal w As TdsWriter)
            If (status And &H18) <> 0 Then
                ' RESETCONNECTION (8) rolls back what the pooled connection left open; 0x10 keeps the transaction.
                If (status And &H8) <> 0 AndAlso _tx IsNot Nothing Then Engine.Rollback(_tx) : _tx = Nothing
                ' Only the transaction is touched on a reset. SQL Server's RESETCONNECTION also
                ' restores SET options, drops temporary tables and clears other session state.
                w.EnvChange(18, New Byte() {}, New Byte() {})
            End If
            Dim r As New TdsReader(message)
            Select Case type
                Case &H12 : PreLogin(w)
                Case &H10 : Login(r, w)
                Case &H1
                    r.SkipAllHeaders()
                    Dim sql As String = Encoding.Unicode.GetString(message, r.Pos, message.Length - r.Pos)
                    Dim o As Outcome = Engine.RunText(sql, New List(Of Param), _tx)
                    Log("batch " & Shorten(sql) & " -> " & o.Note)
                    For Each rs As ResultSet In o.Sets
                        w.ResultSet(rs) : w.Done(&HFD, &H11, rs.Rows.Count)
                    Next
                    w.Done(&HFD, If(o.RowsAffected >= 0, &H10, 0), o.RowsAffected)
                Case &H3 : Rpc(r, w)
                Case &HE : TransactionRequest(r, w)
                ' An attention message only gets a DONE with the attention bit and cancels
                ' nothing. Each request has already been answered in full before the next message
                ' is read, whereas SQL Server stops the running request.
                Case &H6 : w.Done(&HFD, &H20, 0)
                Case Else : Throw New SqlFault(4002, "Unsupported TDS message type " & type & ".")
            End Select
        End Sub

        Private Shared Function Shorten(ByVal s As String) As String
            s = System.Text.RegularExpressions.Regex.Replace(s, "\s+", " ").Trim()
            Return If(s.Length > 80, s.Substring(0, 77) & "...", s)
        End Function

        Private Sub PreLogin(ByVal w As TdsWriter)
            ' VERSION 11.0.0.0, ENCRYPTION = 2 (not supported), INSTOPT = 0, THREADID (none), MARS = 0.
            Dim options As Integer()() = {New Integer() {0, 6}, New Integer() {1, 1}, New Integer() {2, 1}, New Integer() {3, 0}, New Integer() {4, 1}}
            Dim offset As Integer = options.Length * 5 + 1
            For Each o As Integer() In options
                w.U8(o(0)) : w.U8(offset >> 8) : w.U8(offset And &HFF) : w.U8(0) : w.U8(o(1))
                offset += o(1)
            Next
            w.U8(&HFF)
            w.Raw(New Byte() {11, 0, 0, 0, 0, 0, 2, 0, 0})
        End Sub

        Private Sub Login(ByVal r As TdsReader, ByVal w As TdsWriter)
            ' Only the requested packet size and the database name are read from LOGIN7. User name
            ' and password are never checked and any database name is accepted, where SQL Server
            ' rejects a bad login or an unknown database.
            r.Pos = 8
            Dim requested As Integer = r.I32()
            r.Pos = 68
            Dim dbOffset As Integer = r.U16(), dbLength As Integer = r.U16()
            Dim database As String = "DRAVANIX"
            If dbLength > 0 Then r.Pos = dbOffset : database = r.Ucs2(dbLength)
            Dim size As Integer = If(requested >= 512 AndAlso requested <= 32767, requested, 4096)
            w.EnvChange(1, database, "master")
            w.EnvChange(7, TdsWriter.Collation, New Byte() {})
            Dim ack As New TdsWriter
            ' The LOGINACK always claims TDS 7.4 and server version 11.0, whatever TDS version the
            ' client sent. SQL Server answers with the version it negotiates and its own build.
            ack.U8(1) : ack.Raw(New Byte() {&H74, 0, 0, 4}) : ack.BVarChar("Microsoft SQL Server") : ack.Raw(New Byte() {11, 0, 0, 0})
            w.U8(&HAD) : w.U16(CInt(ack.Buffer.Length)) : w.Raw(ack.ToArray())
            w.EnvChange(4, size.ToString(), _packetSize.ToString())
            w.Done(&HFD, 0, 0)
            Log("login to " & database & ", packet size " & size)
            _nextPacketSize = size
        End Sub

        Private Sub TransactionRequest(ByVal r As TdsReader, ByVal w As TdsWriter)
            r.SkipAllHeaders()
            Dim request As Integer = r.U16()
            Select Case request
                Case 5 ' begin
                    BeginTransaction(w)
                Case 7, 8 ' commit, rollback
                    Dim name As String = r.Ucs2(r.U8())
                    ' A named commit or rollback is refused with 6401. Together with the refused
                    ' save request below, savepoints are unavailable here, although SQL Server
                    ' supports them.
                    If name.Length > 0 Then Throw New SqlFault(6401, "The stand-in keeps no savepoints (" & name & ").")
                    If _tx IsNot Nothing Then
                        If request = 8 Then Engine.Rollback(_tx)
                        w.EnvChange(If(request = 7, 9, 10), New Byte() {}, BitConverter.GetBytes(_tx.Id))
                        Log(If(request = 7, "commit", "rollback") & " transaction " & _tx.Id)
                        _tx = Nothing
                    End If
                    If Not r.AtEnd AndAlso (r.U8() And 1) <> 0 Then BeginTransaction(w)
                Case 9 ' save
                    Throw New SqlFault(6401, "The stand-in keeps no savepoints.")
                Case Else
                    Throw New SqlFault(4002, "Unsupported transaction manager request " & request & ".")
            End Select
            w.Done(&HFD, 0, 0)
        End Sub

        Private Sub BeginTransaction(ByVal w As TdsWriter)
            ' A begin while a transaction is open reuses it, so there is no nesting count as in
            ' SQL Server. One rollback or commit ends it.
            If _tx Is Nothing Then
                _tx = New Transaction With {.Id = System.Threading.Interlocked.Increment(_lastTransaction)}
                Log("begin transaction " & _tx.Id)
            End If
            w.EnvChange(8, BitConverter.GetBytes(_tx.Id), New Byte() {})
        End Sub

        Private Sub Rpc(ByVal r As TdsReader, ByVal w As TdsWriter)
            r.SkipAllHeaders()
            Do
                Dim nameLength As Integer = r.U16()
                Dim name As String
                If nameLength = &HFFFF Then
                    Dim id As Integer = r.U16()
                    name = If(id = 10, "sp_executesql", "procid " & id)
                Else
                    name = r.Ucs2(nameLength)
                End If
                r.U16() ' option flags
                Dim params As New List(Of Param)
                While Not r.AtEnd AndAlso r.Data(r.Pos) <> &HFF AndAlso r.Data(r.Pos) <> &H80
                    params.Add(ReadParam(r))
                End While
                Dim more As Boolean = Not r.AtEnd
                If more Then r.Pos += 1
                Dim o As Outcome
                If name = "sp_executesql" Then
                    Dim sql As String = If(params.Count > 0, CStr(params(0).Value), "")
                    o = Engine.RunText(sql, params.GetRange(Math.Min(2, params.Count), Math.Max(0, params.Count - 2)), _tx)
                    Log("sp_executesql " & Shorten(sql) & " -> " & o.Note)
                Else
                    o = Engine.Execute(name, params, _tx)
                    Log("rpc " & name & " -> " & o.Note)
                End If
                For Each rs As ResultSet In o.Sets
                    w.ResultSet(rs) : w.Done(&HFF, &H11, rs.Rows.Count)
                Next
                If o.RowsAffected >= 0 Then w.Done(&HFF, &H11, o.RowsAffected)
                w.U8(&H79) : w.I32(0)
                For i As Integer = 0 To params.Count - 1
                    Dim p As Param = params(i)
                    If Not p.Output Then Continue For
                    w.U8(&HAC) : w.U16(i) : w.BVarChar(p.Name) : w.U8(1) : w.I32(0) : w.U16(1)
                    w.TypeInfo(p.Type) : w.Value(p.Type, Engine.Convert(p.Value, p.Type))
                Next
                w.Done(&HFE, If(more, 1, 0), 0)
                If Not more Then Exit Do
            Loop
        End Sub

        ''' <summary>One RPC parameter: name, status (1 = output), TYPE_INFO and value.</summary>
        Private Function ReadParam(ByVal r As TdsReader) As Param
            Dim p As New Param
            p.Name = r.Ucs2(r.U8())
            p.Output = (r.U8() And 1) <> 0
            Dim tds As Integer = r.U8()
            Dim len As Integer = 0
            Dim t As SqlType
            Select Case tds
                Case &H30, &H32, &H34, &H38, &H7F, &H3B, &H3E, &H3C, &H7A, &H3D, &H3A  ' fixed length, never NULL
                    Dim fixedKinds As New Dictionary(Of Integer, SqlKind) From {{&H30, SqlKind.TinyInt}, {&H32, SqlKind.Bit}, {&H34, SqlKind.SmallInt},
                        {&H38, SqlKind.Int}, {&H7F, SqlKind.BigInt}, {&H3B, SqlKind.Real}, {&H3E, SqlKind.Float}, {&H3C, SqlKind.Money},
                        {&H7A, SqlKind.SmallMoney}, {&H3D, SqlKind.DateTime}, {&H3A, SqlKind.SmallDateTime}}
                    t = New SqlType(fixedKinds(tds))
                    p.Type = t
                    p.Value = Decode(t, r.Bytes(FixedSize(t.Kind)))
                    Return p
                Case &H26 : len = r.U8() : t = New SqlType(If(len = 1, SqlKind.TinyInt, If(len = 2, SqlKind.SmallInt, If(len = 4, SqlKind.Int, SqlKind.BigInt))))
                Case &H68 : r.U8() : t = New SqlType(SqlKind.Bit)
                Case &H6D : len = r.U8() : t = New SqlType(If(len = 4, SqlKind.Real, SqlKind.Float))
                Case &H6E : len = r.U8() : t = New SqlType(If(len = 4, SqlKind.SmallMoney, SqlKind.Money))
                Case &H6F : len = r.U8() : t = New SqlType(If(len = 4, SqlKind.SmallDateTime, SqlKind.DateTime))
                Case &H24 : r.U8() : t = New SqlType(SqlKind.Guid)
                Case &H6A, &H6C : r.U8() : t = New SqlType(SqlKind.Decimal) : t.Precision = r.U8() : t.Scale = r.U8()
                Case &H28 : t = New SqlType(SqlKind.Date)
                Case &H2A : t = New SqlType(SqlKind.DateTime2) : t.Scale = r.U8()
                Case &HA7, &HAF, &HE7, &HEF
                    Dim kinds As New Dictionary(Of Integer, SqlKind) From {{&HA7, SqlKind.VarChar}, {&HAF, SqlKind.Char}, {&HE7, SqlKind.NVarChar}, {&HEF, SqlKind.NChar}}
                    len = r.U16() : r.Bytes(5)
                    t = New SqlType(kinds(tds), If(len = &HFFFF, -1, len))
                    p.Type = t : p.Value = ReadVarLen(r, t)
                    Return p
                Case &HA5, &HAD
                    len = r.U16()
                    t = New SqlType(If(tds = &HA5, SqlKind.VarBinary, SqlKind.Binary), If(len = &HFFFF, -1, len))
                    p.Type = t : p.Value = ReadVarLen(r, t)
                    Return p
                Case &H23, &H63, &H22
                    len = r.I32()
                    t = New SqlType(If(tds = &H23, SqlKind.Text, If(tds = &H63, SqlKind.NText, SqlKind.Image)), len)
                    If tds <> &H22 Then r.Bytes(5)
                    Dim n As Integer = r.I32()
                    p.Type = t
                    p.Value = If(n = -1, Nothing, Decode(t, r.Bytes(n)))
                    Return p
                Case Else
                    ' Parameter types not listed here are refused with 8016, although SQL Server
                    ' takes them. These include time, datetimeoffset, xml, sql_variant and
                    ' table-valued parameters.
                    Throw New SqlFault(8016, "The stand-in does not take parameter " & p.Name & " of TDS type 0x" & tds.ToString("X2") & ".")
            End Select
            p.Type = t
            Dim valueLength As Integer = r.U8()
            p.Value = If(valueLength = 0, Nothing, Decode(t, r.Bytes(valueLength)))
            Return p
        End Function

        Private Shared Function FixedSize(ByVal kind As SqlKind) As Integer
            Select Case kind
                Case SqlKind.TinyInt, SqlKind.Bit : Return 1
                Case SqlKind.SmallInt : Return 2
                Case SqlKind.Int, SqlKind.Real, SqlKind.SmallMoney, SqlKind.SmallDateTime : Return 4
                Case Else : Return 8
            End Select
        End Function

        Private Function ReadVarLen(ByVal r As TdsReader, ByVal t As SqlType) As Object
            If t.Length = -1 Then
                Dim total As Long = r.I64()
                If total = -1 Then Return Nothing
                Dim ms As New MemoryStream
                Do
                    Dim chunk As Integer = r.I32()
                    If chunk = 0 Then Exit Do
                    Dim b As Byte() = r.Bytes(chunk)
                    ms.Write(b, 0, b.Length)
                Loop
                Return Decode(t, ms.ToArray())
            End If
            Dim n As Integer = r.U16()
            If n = &HFFFF Then Return Nothing
            Return Decode(t, r.Bytes(n))
        End Function

        ''' <summary>The .NET value of the bytes of a parameter value.</summary>
        Private Shared Function Decode(ByVal t As SqlType, ByVal b As Byte()) As Object
            Select Case t.Kind
                Case SqlKind.Char, SqlKind.VarChar, SqlKind.Text : Return TdsWriter.Ansi.GetString(b)
                Case SqlKind.NChar, SqlKind.NVarChar, SqlKind.NText : Return Encoding.Unicode.GetString(b)
                Case SqlKind.TinyInt : Return b(0)
                Case SqlKind.SmallInt : Return BitConverter.ToInt16(b, 0)
                Case SqlKind.Int : Return BitConverter.ToInt32(b, 0)
                Case SqlKind.BigInt : Return BitConverter.ToInt64(b, 0)
                Case SqlKind.Bit : Return b(0) <> 0
                Case SqlKind.Real : Return BitConverter.ToSingle(b, 0)
                Case SqlKind.Float : Return BitConverter.ToDouble(b, 0)
                Case SqlKind.SmallMoney : Return BitConverter.ToInt32(b, 0) / 10000D
                Case SqlKind.Money : Return ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D
                Case SqlKind.SmallDateTime : Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                Case SqlKind.DateTime
                    Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
                Case SqlKind.Date : Return Date.MinValue.AddDays(b(0) + b(1) * 256 + b(2) * 65536)
                Case SqlKind.DateTime2
                    Dim n As Integer = b.Length - 3
                    Dim units As Long = 0
                    For i As Integer = n - 1 To 0 Step -1
                        units = units * 256 + b(i)
                    Next
                    Return Date.MinValue.AddDays(b(n) + b(n + 1) * 256 + b(n + 2) * 65536).AddTicks(units * CLng(Math.Pow(10, 7 - t.Scale)))
                Case SqlKind.Decimal
                    Dim parts(3) As Integer
                    For i As Integer = 0 To Math.Min(3, (b.Length - 1) \ 4 - 1)
                        parts(i) = BitConverter.ToInt32(b, 1 + 4 * i)
                    Next
                    Return New SqlDecimal(t.Precision, t.Scale, b(0) = 1, parts(0), parts(1), parts(2), parts(3)).Value
                Case SqlKind.Guid : Return New Guid(b)
                Case Else : Return b
            End Select
        End Function
    End Class
End Namespace
