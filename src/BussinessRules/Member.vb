' Keeps one member record in SqlTypes fields and moves it to and from the database through stored
' procedures. Every database method builds its own SqlCommand on _mainConnection, fills the
' parameters from the fields, opens the connection, runs the procedure and closes the connection
' in Finally. Because the parameters come from the fields, a caller sets NoMember, and any values
' to write, before calling. SelectOne loads a row into the same fields that Update sends back, so
' one instance can load, edit and save. Errors go to ExceptionManager.Publish rather than to the
' caller, and the method then ends with its default result.
Option Strict Off
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules

    ''' <summary>
    ''' Overrides SelectAll, SelectOne, Update and Delete of BRInteractionBase, and keeps the
    ''' member's column values in the private fields below between calls.
    ''' </summary>
    Public Class Member
        Inherits BRInteractionBase

        ' Table Member  
        Private _strNoMember As SqlString
        ''' <summary>
        ''' A field that is never assigned holds its SqlTypes default, which is the null value, so a
        ''' parameter built from it sends NULL to the procedure.
        ''' </summary>
        Private _strNmMember As SqlString
        Private _strMargaMember As SqlString
        Private _strNorm As SqlString
        Private _strTmpLahir As SqlString
        Private _dtTglLahir As SqlDateTime
        Private _strKdSeks As SqlString
        ''' <summary>
        ''' Set only through NamaSeks: SelectOne does not load it and Update does not send it. The
        ''' same holds for the other Nama fields.
        ''' </summary>
        Private _strNamaSeks As SqlString
        Private _strJalan As SqlString
        Private _strGang As SqlString
        Private _strRt As SqlString
        Private _strRw As SqlString
        Private _strNoTelepon As SqlString
        Private _strNoHP As SqlString
        Private _strKdPos As SqlString
        Private _strNamaKodePos As SqlString
        Private _strKdAgama As SqlString
        Private _strNamaAgama As SqlString
        Private _strKetMember As SqlString
        Private _strKdTipeMember As SqlString
        Private _strNamaTipeMember As SqlString
        Private _strKdPaketMember As SqlString
        Private _strNamaPaketMember As SqlString
        Private _dtTglMulai As SqlDateTime
        Private _dtTglExpired As SqlDateTime
        Private _blnAktif As SqlBoolean
        ''' <summary>
        ''' Written on its own by UpdateJmlRekapByNoMember, and as part of the full row by Update.
        ''' </summary>
        Private _mnyRekapAmountSdSkg As SqlMoney
        ''' <summary>
        ''' UpdateJmlReg sends this value as a SmallInt parameter, while Update sends it as Int.
        ''' </summary>
        Private _intJmlDatang As SqlInt32
        Private _blnBlacklist As SqlBoolean
        Private _blnEvacuate As SqlBoolean

        ' Table Member2 
        Private _strnmMember2 As SqlString
        Private _dttgllahir2 As SqlDateTime
        Private _strkdseks2 As SqlString
        Private _strnorm2 As SqlString
        Private _strtpmember2 As SqlString
        Private _blnaktif2 As SqlBoolean


        ' Table Seks
        Private _strnmseks2 As SqlString

        'Table Tipe Member
        Private _strnmtpmember2 As SqlString

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Assigns ConnectionString here; the parameterless constructor above leaves it to be set
        ''' afterwards.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)

            ConnectionString = strConnectionString

        End Sub

        ''' <summary>
        ''' Computes the next member number from the NomemberMax value that sprs_member_maxnomember
        ''' returns in its first row. The connection is opened by hand and closed in Finally, so the
        ''' getter leaves _mainConnection closed whether it returns a value or publishes an error.
        ''' </summary>
        Public ReadOnly Property NewNoMember() As SqlString
            Get
                Dim cmdToExecute As SqlCommand = New SqlCommand
                cmdToExecute.CommandText = "sprs_member_maxnomember"
                cmdToExecute.CommandType = CommandType.StoredProcedure

                Dim _strTemp As String
                Dim _strTempMaxNomember As String

                Dim adapter As SqlDataAdapter

                Dim dtbData As DataTable = New DataTable("MaxNomember")
                adapter = New SqlDataAdapter(cmdToExecute)
                cmdToExecute.Connection = _mainConnection

                Try
                    ' Opened explicitly so the Finally block has a connection to close; Fill opens
                    ' and closes a closed connection by itself otherwise.
                    _mainConnection.Open()
                    adapter.Fill(dtbData)

                    ' With no rows the getter skips the Return and ends with the default
                    ' SqlString, which is null.
                    If dtbData.Rows.Count > 0 Then
                        _strTemp = ProcessNull.GetString(dtbData.Rows(0)("NomemberMax"))

                        If Len(Trim(_strTemp)) > 0 Then
                            ' CInt parses the stored text, Right keeps at most its last eight
                            ' digits, one is added, and Format pads the result back to eight
                            ' digits. For example, NomemberMax "00000123" gives 123, then 124,
                            ' then "00000124". Text that CInt cannot parse throws and goes to the
                            ' Catch.
                            _strTempMaxNomember = Format(CDbl(Right(CInt(_strTemp), 8)) + 1, "0000000#")
                        End If

                        Return New SqlString(_strTempMaxNomember)
                    End If
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    ' Runs even after the Return above, before the value reaches the caller.
                    _mainConnection.Close()
                    cmdToExecute.Dispose()
                    adapter.Dispose()
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Writes JmlDatang for the member NoMember through sprs_Member_Update_JmlReg. Returns True
        ''' once ExecuteNonQuery finishes. When anything throws, the error is published and the
        ''' function falls off its end, which returns False.
        ''' </summary>
        Public Function UpdateJmlReg() As Boolean

            Dim cmdToExecute As SqlCommand = New SqlCommand

            With cmdToExecute
                .CommandType = CommandType.StoredProcedure
                .CommandText = "dbo.[sprs_Member_Update_JmlReg]"
                .Connection = _mainConnection

                Try
                    ' Both parameters take the field values directly, so NoMember and JmlDatang
                    ' must be set first. The source column and DataRowVersion arguments matter
                    ' only to a DataAdapter; a command run on its own just sends Value.
                    .Parameters.Add(New SqlParameter("@NoMember", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Current, Me._strNoMember))
                    .Parameters.Add(New SqlParameter("@JmlDatang", SqlDbType.SmallInt, 2, ParameterDirection.Input, True, 0, 0, Nothing, DataRowVersion.Current, Me._intJmlDatang))

                    _mainConnection.Open()

                    .ExecuteNonQuery()
                    ' True means only that the procedure ran without error. The affected row count
                    ' is not checked, so a NoMember with no matching row still returns True.
                    Return True
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    cmdToExecute.Dispose()
                    _mainConnection.Close()
                End Try

            End With
        End Function

        ''' <summary>
        ''' Writes RekapAmountSdSkg for NoMember through sprs_Member_Update_JmlRekap. No As clause
        ''' is given, so under Option Strict Off the result type is Object; nothing is assigned to
        ''' it, so every call returns Nothing. A failure shows only through what
        ''' ExceptionManager.Publish records.
        ''' </summary>
        Public Overloads Function UpdateJmlRekapByNoMember()
            Dim cmdToExecute As SqlCommand = New SqlCommand

            With cmdToExecute
                .CommandType = CommandType.StoredProcedure
                .CommandText = "dbo.[sprs_Member_Update_JmlRekap]"
                .Connection = _mainConnection

                Try
                    .Parameters.Add(New SqlParameter("@NoMember", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Current, _strNoMember))
                    ' Reads the RekapAmountSdSkg property, whose getter returns
                    ' _mnyRekapAmountSdSkg unchanged.
                    .Parameters.Add(New SqlParameter("@RekapAmountSdSkg", SqlDbType.Money, 8, ParameterDirection.Input, True, 0, 0, Nothing, DataRowVersion.Current, RekapAmountSdSkg))

                    _mainConnection.Open()

                    .ExecuteNonQuery()
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    cmdToExecute.Dispose()
                    _mainConnection.Close()
                End Try

            End With
        End Function

        ''' <summary>
        ''' Fills a DataTable named AllMember from sprs_Member_SelectAll and returns it. On error
        ''' the exception is published and the function returns Nothing.
        ''' </summary>
        Public Overloads Overrides Function SelectAll() As DataTable

            Dim cmdToExecute As SqlCommand = New SqlCommand
            Dim adapter As SqlDataAdapter
            Dim _dtbTransDetail As DataTable = New DataTable("AllMember")

            adapter = New SqlDataAdapter(cmdToExecute)

            With cmdToExecute
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
                .CommandText = "dbo.[sprs_Member_SelectAll]"

                Try
                    ' The procedure is given the current NoMember, so the result depends on that
                    ' field being set before the call.
                    .Parameters.Add(New SqlParameter("@NoMember", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Current, _strNoMember))

                    _mainConnection.Open()

                    ' Fill uses the connection opened above and leaves it open; the Finally block
                    ' is what closes it.
                    adapter.Fill(_dtbTransDetail)

                    Return _dtbTransDetail
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    cmdToExecute.Dispose()
                    _dtbTransDetail.Dispose()
                    _mainConnection.Close()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Loads the row of the current NoMember into the fields that Update sends. Returns the
        ''' table, empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Only the procedure name and the NoMember parameter are supplied here; the returned
            ' table, if there is one, drives the field copy below.
            Dim table As DataTable = ExecuteTable("dbo.[sprs_Member_SelectOne]", New SqlParameter("@NoMember", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Current, _strNoMember))
            ' A Nothing table or an empty result leaves every field exactly as it was.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' A column is copied only when it is not DBNull. A null column therefore keeps
                    ' whatever the field held before, whether from an earlier load or a property
                    ' set, and a reused instance can carry that value into Update.
                    If Not IsDBNull(.Item("nomember")) Then _strNoMember = CStr(.Item("nomember"))
                    If Not IsDBNull(.Item("nmmember")) Then _strNmMember = CStr(.Item("nmmember"))
                    If Not IsDBNull(.Item("margamember")) Then _strMargaMember = CStr(.Item("margamember"))
                    If Not IsDBNull(.Item("norm")) Then _strNorm = CStr(.Item("norm"))
                    If Not IsDBNull(.Item("tmplahir")) Then _strTmpLahir = CStr(.Item("tmplahir"))
                    ' With Option Strict Off, the Date from CDate converts implicitly to
                    ' SqlDateTime. The String, Boolean, Decimal and Integer results below convert
                    ' the same way to their SqlTypes fields.
                    If Not IsDBNull(.Item("tgllahir")) Then _dtTglLahir = CDate(.Item("tgllahir"))
                    If Not IsDBNull(.Item("kdseks")) Then _strKdSeks = CStr(.Item("kdseks"))
                    If Not IsDBNull(.Item("jalan")) Then _strJalan = CStr(.Item("jalan"))
                    If Not IsDBNull(.Item("gang")) Then _strGang = CStr(.Item("gang"))
                    If Not IsDBNull(.Item("rt")) Then _strRt = CStr(.Item("rt"))
                    If Not IsDBNull(.Item("rw")) Then _strRw = CStr(.Item("rw"))
                    If Not IsDBNull(.Item("notelepon")) Then _strNoTelepon = CStr(.Item("notelepon"))
                    If Not IsDBNull(.Item("nohp")) Then _strNoHP = CStr(.Item("nohp"))
                    If Not IsDBNull(.Item("kdpos")) Then _strKdPos = CStr(.Item("kdpos"))
                    If Not IsDBNull(.Item("kdagama")) Then _strKdAgama = CStr(.Item("kdagama"))
                    If Not IsDBNull(.Item("ketmember")) Then _strKetMember = CStr(.Item("ketmember"))
                    If Not IsDBNull(.Item("kdtipemember")) Then _strKdTipeMember = CStr(.Item("kdtipemember"))
                    If Not IsDBNull(.Item("kdpaketmember")) Then _strKdPaketMember = CStr(.Item("kdpaketmember"))
                    If Not IsDBNull(.Item("tglmulai")) Then _dtTglMulai = CDate(.Item("tglmulai"))
                    If Not IsDBNull(.Item("tglexpired")) Then _dtTglExpired = CDate(.Item("tglexpired"))
                    If Not IsDBNull(.Item("aktif")) Then _blnAktif = CBool(.Item("aktif"))
                    If Not IsDBNull(.Item("rekapamountsdskg")) Then _mnyRekapAmountSdSkg = CDec(.Item("rekapamountsdskg"))
                    ' SelectOne has no Try, so a conversion that fails here, such as a count
                    ' outside the Int32 range, reaches the caller instead of ExceptionManager.
                    If Not IsDBNull(.Item("jmldatang")) Then _intJmlDatang = CInt(.Item("jmldatang"))
                    If Not IsDBNull(.Item("blacklist")) Then _blnBlacklist = CBool(.Item("blacklist"))
                    If Not IsDBNull(.Item("evacuate")) Then _blnEvacuate = CBool(.Item("evacuate"))
                End With
            End If
            ' Returns the same table whether or not any fields were copied, so callers check
            ' Rows.Count to learn whether the member exists.
            Return table
        End Function

        ''' <summary>
        ''' Writes the whole row for NoMember through sprs_Member_Update. It sends the 25 fields
        ''' that SelectOne loads, under the same column names and in the same order. Returns True
        ''' after ExecuteNonQuery, and False when an error was published.
        ''' </summary>
        Public Overloads Overrides Function Update() As Boolean

            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[sprs_Member_Update]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' assign connection to command object
            cmdToExecute.Connection = _mainConnection

            With cmdToExecute
                Try

                    ' The size, precision, scale, source column and row version arguments only
                    ' describe the parameter. Because the command runs directly rather than
                    ' through a DataAdapter, each parameter sends its Value, which is the field as
                    ' it stands.
                    .Parameters.Add(New SqlParameter("@nomember", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _strNoMember))
                    .Parameters.Add(New SqlParameter("@nmmember", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _strNmMember))
                    .Parameters.Add(New SqlParameter("@margamember", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _strMargaMember))
                    .Parameters.Add(New SqlParameter("@norm", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strNorm))
                    .Parameters.Add(New SqlParameter("@tmplahir", SqlDbType.Char, 25, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strTmpLahir))
                    ' A null field sends NULL. A non-null SqlDateTime always fits the SQL Server
                    ' datetime range, because SqlDateTime is limited to that same range.
                    .Parameters.Add(New SqlParameter("@tgllahir", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _dtTglLahir))
                    .Parameters.Add(New SqlParameter("@kdseks", SqlDbType.Char, 1, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strKdSeks))
                    .Parameters.Add(New SqlParameter("@jalan", SqlDbType.Char, 30, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strJalan))
                    .Parameters.Add(New SqlParameter("@gang", SqlDbType.Char, 30, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strGang))
                    .Parameters.Add(New SqlParameter("@rt", SqlDbType.Char, 5, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strRt))
                    .Parameters.Add(New SqlParameter("@rw", SqlDbType.Char, 5, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strRw))
                    .Parameters.Add(New SqlParameter("@notelepon", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strNoTelepon))
                    .Parameters.Add(New SqlParameter("@nohp", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strNoHP))
                    .Parameters.Add(New SqlParameter("@kdpos", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strKdPos))
                    .Parameters.Add(New SqlParameter("@kdagama", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strKdAgama))
                    .Parameters.Add(New SqlParameter("@ketmember", SqlDbType.Char, 30, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strKetMember))
                    .Parameters.Add(New SqlParameter("@kdtipemember", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strKdTipeMember))
                    .Parameters.Add(New SqlParameter("@kdpaketmember", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _strKdPaketMember))
                    .Parameters.Add(New SqlParameter("@tglmulai", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _dtTglMulai))
                    .Parameters.Add(New SqlParameter("@tglexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _dtTglExpired))
                    ' Only @nomember, @nmmember, @margamember and @aktif are declared not
                    ' nullable. The flag is descriptive and does not stop a null field from being
                    ' sent.
                    .Parameters.Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _blnAktif))
                    .Parameters.Add(New SqlParameter("@rekapamountsdskg", SqlDbType.Money, 8, ParameterDirection.Input, True, 19, 4, "", DataRowVersion.Proposed, _mnyRekapAmountSdSkg))
                    .Parameters.Add(New SqlParameter("@jmldatang", SqlDbType.Int, 2, ParameterDirection.Input, True, 5, 0, "", DataRowVersion.Proposed, _intJmlDatang))
                    .Parameters.Add(New SqlParameter("@blacklist", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, _blnBlacklist))
                    .Parameters.Add(New SqlParameter("@evacuate", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, _blnEvacuate))

                    ' All parameters are added before the connection opens, so a failure while
                    ' building them is published without the connection ever being opened.
                    _mainConnection.Open()
                    .ExecuteNonQuery()

                    Return True
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    cmdToExecute.Dispose()
                End Try
            End With

        End Function

        ''' <summary>
        ''' Removes the member NoMember through sprs_Member_Delete. Returns True once the procedure
        ''' runs, and False after a published error; the deleted row count is not checked.
        ''' </summary>
        Public Overrides Function Delete() As Boolean

            Dim cmdToExecute As SqlCommand = New SqlCommand

            With cmdToExecute
                .CommandType = CommandType.StoredProcedure
                .CommandText = "dbo.[sprs_Member_Delete]"
                .Connection = _mainConnection

                Try
                    ' Uses the NoMember property, whose getter returns _strNoMember, so this is
                    ' the same value the other methods send.
                    .Parameters.Add(New SqlParameter("@NoMember", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Current, NoMember))

                    _mainConnection.Open()
                    .ExecuteNonQuery()
                    Return True

                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    cmdToExecute.Dispose()
                    _mainConnection.Close()
                End Try
            End With
        End Function

        '   Member 
        Public Property NoMember() As SqlString
            Get
                Return _strNoMember
            End Get
            Set(ByVal Value As SqlString)
                ' Every setter rejects null with this exception. The single-string constructor of
                ' ArgumentOutOfRangeException takes a parameter name, so this text appears as
                ' ParamName. A field can still be null because it starts that way or because
                ' SelectOne skipped it.
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("NoMember Can't be Null")

                _strNoMember = Value
            End Set
        End Property

        Public Property NmMember() As SqlString
            Get
                Return _strNmMember
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("Nama Member Can't be Null")

                _strNmMember = Value
            End Set
        End Property

        Public Property MargaMember() As SqlString
            Get
                Return _strMargaMember
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("Marga Member Can't be Null")

                _strMargaMember = Value
            End Set
        End Property

        Public Property Norm() As SqlString
            Get
                Return _strNorm
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("Norm can't be Null")

                _strNorm = Value
            End Set
        End Property

        Public Property TmpLahir() As SqlString
            Get
                Return _strTmpLahir
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("TmpLahir Can't be Null")

                _strTmpLahir = Value
            End Set
        End Property

        ''' <summary>
        ''' No check relates TglLahir, TglMulai and TglExpired to one another; any non-null
        ''' SqlDateTime is stored as given.
        ''' </summary>
        Public Property TglLahir() As SqlDateTime
            Get
                Return _dtTglLahir
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("TglLahir can't be Null")

                _dtTglLahir = Value
            End Set
        End Property

        Public Property KdSeks() As SqlString
            Get
                Return _strKdSeks
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("KdSeks Can't be Null")

                _strKdSeks = Value
            End Set
        End Property

        Public Property NamaSeks() As SqlString
            Get
                Return _strNamaSeks
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("NamaSeks Can't be Null")

                _strNamaSeks = Value
            End Set
        End Property

        Public Property Jalan() As SqlString
            Get
                Return _strJalan
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("Jalan Can't be Null")
                _strJalan = Value
            End Set
        End Property

        Public Property Gang() As SqlString
            Get
                Return _strGang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("Gang Can't be Null")

                _strGang = Value
            End Set
        End Property

        Public Property Rt() As SqlString
            Get
                Return _strRt
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("rt Can't be Null")

                _strRt = Value
            End Set
        End Property

        Public Property Rw() As SqlString
            Get
                Return _strRw
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("NamaSeks Can't be Null")

                _strRw = Value
            End Set
        End Property

        Public Property NoTelepon() As SqlString
            Get
                Return _strNoTelepon
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("NoTelepon Can't be Null")

                _strNoTelepon = Value
            End Set
        End Property

        Public Property NoHP() As SqlString
            Get
                Return _strNoHP
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("NoHp Can't be Null")

                _strNoHP = Value
            End Set
        End Property

        ''' <summary>
        ''' Update sends KdPos, but it never sends the paired NamaKodePos.
        ''' </summary>
        Public Property KdPos() As SqlString
            Get
                Return _strKdPos
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("KdPos Can't be Null")

                _strKdPos = Value
            End Set
        End Property

        Public Property NamaKodePos() As SqlString
            Get
                Return _strNamaKodePos
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("NamaKodePos Can't be Null")

                _strNamaKodePos = Value
            End Set
        End Property

        Public Property KdAgama() As SqlString
            Get
                Return _strKdAgama
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("KdAgama Can't be Null")

                _strKdAgama = Value
            End Set
        End Property

        Public Property NamaAgama() As SqlString
            Get
                Return _strNamaAgama
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("NamaAgama Can't be Null")

                _strNamaAgama = Value
            End Set
        End Property

        Public Property KetMember() As SqlString
            Get
                Return _strKetMember
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("KetMember Can't be Null")

                _strKetMember = Value
            End Set
        End Property

        ''' <summary>
        ''' Update sends this code but not NamaTipeMember, so only the code reaches the database
        ''' through this class.
        ''' </summary>
        Public Property KdTipeMember() As SqlString
            Get
                Return _strKdTipeMember
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("KdTipeMember Can't be Null")

                _strKdTipeMember = Value
            End Set
        End Property

        Public Property NamaTipeMember() As SqlString
            Get
                Return _strNamaTipeMember
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("NamaTipeMember Can't be Null")

                _strNamaTipeMember = Value
            End Set
        End Property

        Public Property KdPaketMember() As SqlString
            Get
                Return _strKdPaketMember
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("KdPaketMember Can't be Null")

                _strKdPaketMember = Value
            End Set
        End Property

        Public Property NamaPaketMember() As SqlString
            Get
                Return _strNamaPaketMember
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("NamaPaketMember Can't be Null")

                _strNamaPaketMember = Value
            End Set
        End Property

        Public Property TglMulai() As SqlDateTime
            Get
                Return _dtTglMulai
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("TglMulai Can't be Null")

                _dtTglMulai = Value
            End Set
        End Property

        ''' <summary>
        ''' Nothing here compares TglExpired with TglMulai or with the current date, and Aktif is
        ''' held separately rather than derived from these dates.
        ''' </summary>
        Public Property TglExpired() As SqlDateTime
            Get
                Return _dtTglExpired
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("tglexpired Can't be Null")

                _dtTglExpired = Value
            End Set
        End Property

        Public Property Aktif() As SqlBoolean
            Get
                Return _blnAktif
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("aktif Can't be Null")

                _blnAktif = Value
            End Set
        End Property

        Public Property RekapAmountSdSkg() As SqlMoney
            Get
                Return _mnyRekapAmountSdSkg
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("RekapAmountSkSkg Can't be Null")

                _mnyRekapAmountSdSkg = Value
            End Set
        End Property

        ''' <summary>
        ''' UpdateJmlReg sends this value, so set it together with NoMember before that call.
        ''' </summary>
        Public Property JmlDatang() As SqlInt32
            Get
                Return _intJmlDatang
            End Get
            Set(ByVal Value As SqlInt32)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("jmldatang Can't be Null")

                _intJmlDatang = Value
            End Set
        End Property

        ''' <summary>
        ''' Blacklist and Evacuate are loaded by SelectOne and sent by Update like the other flags,
        ''' and no rule here links them to Aktif.
        ''' </summary>
        Public Property Blacklist() As SqlBoolean
            Get
                Return _blnBlacklist
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("blacklist Can't be Null")

                _blnBlacklist = Value
            End Set
        End Property

        Public Property Evacuate() As SqlBoolean
            Get
                Return _blnEvacuate
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("evacuate Can't be Null")

                _blnEvacuate = Value
            End Set
        End Property

        ''' <summary>
        ''' The properties from here on use their own fields, separate from NmMember, TglLahir,
        ''' KdSeks, Norm and Aktif, so setting one does not change the other.
        ''' </summary>
        Public Property NmMember2() As SqlString
            Get
                Return _strnmMember2
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("strnmMember2 Can't be Null")

                _strnmMember2 = Value
            End Set
        End Property

        Public Property Tgllahir2() As SqlDateTime
            Get
                Return _dttgllahir2
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("tgllahir2 Can't be Null")

                _dttgllahir2 = Value
            End Set
        End Property

        Public Property Kdseks2() As SqlString
            Get
                Return _strkdseks2
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("kdseks2 Can't be Null")

                _strkdseks2 = Value
            End Set
        End Property

        Public Property Norm2() As SqlString
            Get
                Return _strnorm2
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("norm2 Can't be Null")

                _strnorm2 = Value
            End Set
        End Property

        Public Property TpMember2() As SqlString
            Get
                Return _strtpmember2
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("TpMember2 Can't be Null")

                _strtpmember2 = Value
            End Set
        End Property

        Public Property NmSeks2() As SqlString
            Get
                Return _strnmseks2
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("nmseks2 Can't be Null")

                _strnmseks2 = Value
            End Set
        End Property

        Public Property NmTpMember2() As SqlString
            Get
                Return _strnmtpmember2
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("tpMember2 Can't be Null")

                _strnmtpmember2 = Value
            End Set
        End Property

        ''' <summary>
        ''' Carries the same null guard as the other setters, and Aktif2 stays independent of Aktif.
        ''' </summary>
        Public Property Aktif2() As SqlBoolean
            Get
                Return _blnaktif2
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then Throw New ArgumentOutOfRangeException("Aktif2 Can't be Null")

                _blnaktif2 = Value
            End Set
        End Property

    End Class
End Namespace
