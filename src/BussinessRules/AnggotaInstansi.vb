' Keeps one institution-member record in ten fields and moves it to and from SQL Server through
' stored procedures. Callers set the key fields through the properties and then call a command.
' Insert and Update send every field, Delete and SelectOne send only the institution code and
' member number, and the other lookups send their own keys. The single-record selects copy the
' first returned row back into the fields through SetProperties, so the object then holds that
' record. Each command opens the inherited connection, runs, and closes it in Finally; on an
' exception the error is published and the method returns False or Nothing.
Imports System
Imports DRAVANIX.Common
Imports System.Text
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace BussinessRules


    Partial Public Class AnggotaInstansi
        Inherits BRInteractionBase

#Region "Private Instance Field Members"


        ''' <summary>
        ''' Every command reads these fields, and SetProperties overwrites all ten from a fetched
        ''' row. Fields that are never assigned hold the null value of their SqlTypes type, so the
        ''' parameters built from them carry SQL NULL.
        ''' </summary>
        Private _norm As SqlString
        Private _KdInstansi As SqlString
        Private _NoAnggotaInst As SqlString
        Private _ParentNoAnggota As SqlString
        Private _StatusHubungan As SqlString
        Private _Keterangan As SqlString
        Private _noMembership As SqlString
        Private _namaAnggota As SqlString
        Private _aktif As SqlBoolean
        Private _tglExpired As SqlDateTime

#End Region

#Region "Constructor"

        Public Sub New()

        End Sub

        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

#End Region

#Region "Public Instance Methods"

        ''' <summary>
        ''' True means the procedure ran without an exception. If anything in the Try block throws,
        ''' Catch publishes the error and the function ends without a Return, so Visual Basic gives
        ''' False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmd As New SqlCommand
            With cmd
                .CommandText = "dbo.[sprs_AnggotaInstansi_Insert]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@norm", _norm))
                    .Parameters.Add(New SqlParameter("@KdInstansi", _KdInstansi))
                    .Parameters.Add(New SqlParameter("@NoAnggotaInst", _NoAnggotaInst))
                    .Parameters.Add(New SqlParameter("@ParentNoAnggota", _ParentNoAnggota))
                    .Parameters.Add(New SqlParameter("@StatusHubungan", _StatusHubungan))
                    .Parameters.Add(New SqlParameter("@Keterangan", _Keterangan))
                    .Parameters.Add(New SqlParameter("@NoMembership", _noMembership))
                    .Parameters.Add(New SqlParameter("@NamaAnggota", _namaAnggota))
                    .Parameters.Add(New SqlParameter("@Aktif", _aktif))
                    .Parameters.Add(New SqlParameter("@TglExpired", _tglExpired))

                    ' The connection is opened only after all ten parameters are attached, and
                    ' inside the Try block, so a failure to open is published like any other
                    ' error. Finally closes the connection even after the Return on success.
                    _mainConnection.Open()
                    .ExecuteNonQuery()
                    Return True
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Sends the same ten parameters as Insert, so a field left unset is written as NULL rather
        ''' than kept. The stored procedure decides which row the values replace.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmd As New SqlCommand
            With cmd
                .CommandText = "dbo.[sprs_AnggotaInstansi_Update]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@norm", _norm))
                    .Parameters.Add(New SqlParameter("@KdInstansi", _KdInstansi))
                    .Parameters.Add(New SqlParameter("@NoAnggotaInst", _NoAnggotaInst))
                    .Parameters.Add(New SqlParameter("@ParentNoAnggota", _ParentNoAnggota))
                    .Parameters.Add(New SqlParameter("@StatusHubungan", _StatusHubungan))
                    .Parameters.Add(New SqlParameter("@Keterangan", _Keterangan))
                    .Parameters.Add(New SqlParameter("@NoMembership", _noMembership))
                    .Parameters.Add(New SqlParameter("@NamaAnggota", _namaAnggota))
                    .Parameters.Add(New SqlParameter("@Aktif", _aktif))
                    .Parameters.Add(New SqlParameter("@TglExpired", _tglExpired))

                    _mainConnection.Open()
                    .ExecuteNonQuery()
                    Return True
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Only KdInstansi and NoAnggotaInst are sent. The row count from ExecuteNonQuery is
        ''' ignored, so True also comes back when no row matched.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmd As New SqlCommand
            With cmd
                .CommandText = "dbo.[sprs_AnggotaInstansi_Delete]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@KdInstansi", _KdInstansi))
                    .Parameters.Add(New SqlParameter("@NoAnggotaInst", _NoAnggotaInst))
                    _mainConnection.Open()
                    .ExecuteNonQuery()
                    Return True
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' For NextRecord and PreviousRecord, SetProperties loads the returned row into the fields,
        ''' including KdInstansi and NoAnggotaInst. The next call therefore starts from that record,
        ''' and repeated NextRecord calls step through the rows one by one.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim cmd As New SqlCommand
            Select Case recStatus
                Case DRAVANIXRecStatus.CurrentRecord
                    cmd.CommandText = "dbo.[sprs_AnggotaInstansi_SelectOne]"
                Case DRAVANIXRecStatus.NextRecord
                    cmd.CommandText = "dbo.[sprs_AnggotaInstansi_SelectNext]"
                Case DRAVANIXRecStatus.PreviousRecord
                    cmd.CommandText = "dbo.[sprs_AnggotaInstansi_SelectPrev]"
            End Select

            cmd.CommandType = CommandType.StoredProcedure
            Dim table As New DataTable("bank")
            Dim adapter As New SqlDataAdapter(cmd)
            With cmd
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@KdInstansi", _KdInstansi))
                    .Parameters.Add(New SqlParameter("@NoAnggotaInst", _NoAnggotaInst))
                    _mainConnection.Open()
                    adapter.Fill(table)
                    ' The result of SetProperties is ignored. When no row comes back, the fields
                    ' keep their old values and the empty table is still returned.
                    SetProperties(table)
                    Return table
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    adapter.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Takes no parameters and does not call SetProperties, so the fields are left unchanged.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmd As New SqlCommand
            cmd.CommandText = "dbo.[sprs_AnggotaInstansi_SelectAll]"
            cmd.CommandType = CommandType.StoredProcedure
            Dim table As New DataTable("bank")
            Dim adapter As New SqlDataAdapter(cmd)
            With cmd
                .Connection = _mainConnection
                Try
                    _mainConnection.Open()
                    adapter.Fill(table)
                    Return table
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    adapter.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Builds the next member number for the institution in KdInstansi. It is six digits of
        ''' today's date as yyMMdd, then a counter: the characters after the six-digit date of the
        ''' highest stored number (at least its last four) plus one. For example, if the stored
        ''' maximum ends in 0041, the result is today's date followed by 0042. The counter does not
        ''' restart with a new day, because only the counter part of the previous number is read,
        ''' whatever its date part. Returns
        ''' Nothing when the procedure yields no row or when an error is published.
        ''' </summary>
        Public Function SelectNewNoAnggotaInst() As String
            Dim cmd As New SqlCommand
            cmd.CommandText = "sprs_AnggotaInstansi_SelectMaxNoAnggotaInst"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("AnggotaInstansi")
            Dim adapter As New SqlDataAdapter(cmd)
            Dim newContent As String
            Dim currContent As String
            Dim currTime As Date
            With cmd
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@KdInstansi", _KdInstansi))
                    _mainConnection.Open()
                    adapter.Fill(dt)
                    If dt.Rows.Count > 0 Then
                        currContent = ProcessNull.GetString((dt.Rows(0)("NoAnggotaInst")))
                        currTime = Date.Now

                        ' A whitespace-only or empty stored value counts as no previous number and
                        ' goes to the Else branch. Otherwise the counter length is the trimmed
                        ' length minus six, but never below four. A 10-character value gives its
                        ' last 4 characters, a 12-character value its last 6, and a 7-character
                        ' value still its last 4.
                        If Len(Trim(currContent)) > 0 Then
                            ' "0###" pads the counter to four digits, so 42 becomes 0042. Past
                            ' 9999 the counter takes five digits and the whole number becomes one
                            ' character longer. If the counter characters are not numeric, CInt
                            ' throws and the error is published.
                            newContent = Format(currTime, "yyMMdd") & Format((CInt(Right(currContent.Trim, Math.Max(4, Len(currContent.Trim) - 6))) + 1), "0###")
                        Else
                            ' With no usable previous number, the counter restarts at 0001, giving
                            ' the six date digits followed by 0001, ten characters in all.
                            newContent = Format(currTime, "yyMMdd") & Format(1, "0###")
                        End If
                        Return newContent
                    End If
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    adapter.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Looks the record up by _norm alone. The result is True only when a row came back and was
        ''' copied into the fields. It is False when nothing matched, and also when an exception is
        ''' published, because the function then ends without a Return.
        ''' </summary>
        Public Function SelectOnebyNorm() As Boolean
            Dim cmd As New SqlCommand
            cmd.CommandText = "sprs_AnggotaInstansi_SelectOneByNorm"
            cmd.CommandType = CommandType.StoredProcedure
            Dim msSQLFilter As String
            Dim table As New DataTable("AnggotaInstansi")
            Dim adapter As New SqlDataAdapter(cmd)
            With cmd
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@Norm", _norm))
                    _mainConnection.Open()
                    adapter.Fill(table)
                    Return SetProperties(table)
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    adapter.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Both KdInstansi and NoMembership must be set before the call, because the lookup is by
        ''' the pair. A match replaces every field, including the two keys, with the stored row.
        ''' </summary>
        Public Function SelectOnebyNoMembership() As Boolean
            Dim cmd As New SqlCommand
            cmd.CommandText = "sprs_AnggotaInstansi_SelectOneByNoMembership"
            cmd.CommandType = CommandType.StoredProcedure
            Dim msSQLFilter As String
            Dim table As New DataTable("AnggotaInstansi")
            Dim adapter As New SqlDataAdapter(cmd)
            With cmd
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@kdinstansi", _KdInstansi))
                    .Parameters.Add(New SqlParameter("@NoMembership", _noMembership))
                    _mainConnection.Open()
                    adapter.Fill(table)
                    Return SetProperties(table)
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    adapter.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Returns all matching rows for the KdInstansi and ParentNoAnggota pair as a table. The
        ''' fields are not changed, and Nothing is returned if an error is published.
        ''' </summary>
        Public Function SelectByParentNo() As DataTable
            Dim cmd As New SqlCommand
            cmd.CommandText = "sprs_AnggotaInstansi_SelectByParentNo"
            cmd.CommandType = CommandType.StoredProcedure
            Dim table As New DataTable("AnggotaInstansi")
            Dim adapter As New SqlDataAdapter(cmd)
            With cmd
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@kdinstansi", _KdInstansi))
                    .Parameters.Add(New SqlParameter("@ParentNoAnggota", _ParentNoAnggota))
                    _mainConnection.Open()
                    adapter.Fill(table)
                    Return table
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    adapter.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Returns the rows for the current KdInstansi without changing the fields; Nothing on a
        ''' published error.
        ''' </summary>
        Public Function SelectByInstansiNo() As DataTable
            Dim cmd As New SqlCommand
            cmd.CommandText = "sprs_AnggotaInstansi_SelectByInstansiNo"
            cmd.CommandType = CommandType.StoredProcedure
            Dim table As New DataTable("AnggotaInstansi")
            Dim adapter As New SqlDataAdapter(cmd)
            With cmd
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@kdinstansi", _KdInstansi))
                    _mainConnection.Open()
                    adapter.Fill(table)
                    Return table
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    adapter.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Copies the first row of a select into the fields; False when the table has no row.
        ''' </summary>
        Private Function SetProperties(ByVal table As DataTable) As Boolean
            ' This check is what makes SelectOnebyNorm and SelectOnebyNoMembership return False on
            ' no match, and it leaves the fields untouched in that case.
            If table.Rows.Count = 0 Then Return False
            Dim row As DataRow = table.Rows(0)
            _norm = New SqlString(ProcessNull.GetString(row("norm")))
            _KdInstansi = New SqlString(ProcessNull.GetString(row("KdInstansi")))
            _NoAnggotaInst = New SqlString(ProcessNull.GetString(row("NoAnggotaInst")))
            _ParentNoAnggota = New SqlString(ProcessNull.GetString(row("ParentNoAnggota")))
            _StatusHubungan = New SqlString(ProcessNull.GetString(row("StatusHubungan")))
            _Keterangan = New SqlString(ProcessNull.GetString(row("Keterangan")))
            _noMembership = New SqlString(ProcessNull.GetString(row("NoMembership")))
            _namaAnggota = New SqlString(ProcessNull.GetString(row("NamaAnggota")))
            _aktif = New SqlBoolean(ProcessNull.GetBoolean(row("Aktif")))
            ' A NULL expiry date is kept as SqlDateTime.Null instead of being converted. A record
            ' read and then passed to Update therefore writes NULL back, not some default date.
            _tglExpired = If(IsDBNull(row("TglExpired")), SqlDateTime.Null, New SqlDateTime(CDate(row("TglExpired"))))
            Return True
        End Function
#End Region

#Region "Public Instance Properties"

        ''' <summary>
        ''' The properties store values without any checks. Setting KdInstansi and NoAnggotaInst
        ''' before SelectOne or Delete chooses the target record.
        ''' </summary>
        Public Property Norm() As SqlString
            Get
                Return _norm
            End Get
            Set(ByVal Value As SqlString)
                _norm = Value
            End Set
        End Property

        Public Property KdInstansi() As SqlString
            Get
                Return _KdInstansi
            End Get
            Set(ByVal Value As SqlString)
                _KdInstansi = Value
            End Set
        End Property

        Public Property NoAnggotaInst() As SqlString
            Get
                Return _NoAnggotaInst
            End Get
            Set(ByVal Value As SqlString)
                _NoAnggotaInst = Value
            End Set
        End Property

        Public Property ParentNoAnggota() As SqlString
            Get
                Return _ParentNoAnggota
            End Get
            Set(ByVal Value As SqlString)
                _ParentNoAnggota = Value
            End Set
        End Property

        Public Property StatusHubungan() As SqlString
            Get
                Return _StatusHubungan
            End Get
            Set(ByVal Value As SqlString)
                _StatusHubungan = Value
            End Set
        End Property

        Public Property Keterangan() As SqlString
            Get
                Return _Keterangan
            End Get
            Set(ByVal Value As SqlString)
                _Keterangan = Value
            End Set
        End Property

        Public Property NoMembership() As SqlString
            Get
                Return _noMembership
            End Get
            Set(ByVal Value As SqlString)
                _noMembership = Value
            End Set
        End Property

        Public Property NamaAnggota() As SqlString
            Get
                Return _namaAnggota
            End Get
            Set(ByVal Value As SqlString)
                _namaAnggota = Value
            End Set
        End Property

        Public Property Aktif() As SqlBoolean
            Get
                Return _aktif
            End Get
            Set(ByVal Value As SqlBoolean)
                _aktif = Value
            End Set
        End Property

        Public Property TglExpired() As SqlDateTime
            Get
                Return _tglExpired
            End Get
            Set(ByVal Value As SqlDateTime)
                _tglExpired = Value
            End Set
        End Property

#End Region

    End Class
End Namespace
