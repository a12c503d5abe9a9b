Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' Each lookup reads its filters from fields set through the properties below, so set those
    ''' before calling. A field that was never set is sent to the procedure as database NULL. All
    ''' methods use the one connection from the base class, so calls on the same instance must not
    ''' overlap.
    ''' </summary>
    Public Class Registrasi
        Inherits BRInteractionBase

        ''' <summary>
        ''' Each field holds a System.Data.SqlTypes value, whose default is the NULL state, so
        ''' IsNull is true until a setter or one of the load methods stores a value. Only noreg,
        ''' tglReg, tglTransaksi, kddokter, kdpoli and the two print counters are ever sent to a
        ''' procedure. Every other field is only filled from result rows and read back through its
        ''' property.
        ''' </summary>
        Private _noreg As SqlTypes.SqlString
        Private _kdtipevisit As SqlTypes.SqlString
        Private _norm As SqlTypes.SqlString
        Private _nama As SqlTypes.SqlString
        Private _marga As SqlTypes.SqlString
        Private _kdseks As SqlTypes.SqlString
        Private _nminstansi As SqlTypes.SqlString
        Private _alamat As SqlTypes.SqlString
        Private _notelepon As SqlTypes.SqlString
        Private _tipekunjungan As SqlTypes.SqlString
        Private _kdperusahaan As SqlTypes.SqlString
        Private _kddokter As SqlTypes.SqlString
        Private _kdpoli As SqlTypes.SqlString
        Private _nmdokter As SqlTypes.SqlString
        Private _kdjmbayar As SqlTypes.SqlString
        Private _nmjmbayar As SqlTypes.SqlString
        ''' <summary>
        ''' tglReg and tglTransaksi are filters that the caller sets. The loads can also overwrite
        ''' them: SelectOne writes both, and SelectForInfoReg and SelectForCetakKartuObatRI write
        ''' tglReg.
        ''' </summary>
        Private _tgllahir As SqlTypes.SqlDateTime
        Private _tglReg As SqlTypes.SqlDateTime
        Private _tglTransaksi As SqlTypes.SqlDateTime
        ''' <summary>
        ''' The two print counters are the only numeric state. UpdateCetakKartuObatRI sends them,
        ''' and SelectOne and SelectForCetakKartuObatRI fill them.
        ''' </summary>
        Private _brscetakan As SqlTypes.SqlInt16
        Private _halcetakan As SqlTypes.SqlInt16
        Private _nomember As SqlTypes.SqlString
        Private _StatusPasien As SqlTypes.SqlString
        Private _Alergi As SqlTypes.SqlString
        ''' <summary>
        ''' jamReg is kept as text, not as a date, because SelectOne copies the column with CStr. It
        ''' is filled only there, and no method sends it.
        ''' </summary>
        Private _jamReg As SqlTypes.SqlString
        ''' <summary>
        ''' Like jamReg, kdPengirim and noPengirim are filled only by SelectOne and are read back
        ''' through properties whose setters accept NULL.
        ''' </summary>
        Private _kdPengirim As SqlTypes.SqlString
        Private _noPengirim As SqlTypes.SqlString

        ''' <summary>
        ''' Nothing is set here, so every field starts NULL and ConnectionString must be assigned
        ''' before any database call.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' This sets the connection string on the base class. The parameterless constructor leaves
        ''' it for the caller to set.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Loads the row of the current noreg into the fields. Returns the table, empty when no row
        ''' matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' noreg goes as a Char of size 15, so a longer value is cut to that width. The empty
            ' source column and the Proposed version only matter when an adapter maps DataTable
            ' rows during an update, so they have no effect on this call.
            Dim table As DataTable = ExecuteTable("sprj_Registrasi_SelectOne", New SqlClient.SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
            ' Only the first row is copied into the fields, and any further rows stay in the
            ' returned table untouched. A Nothing or empty table leaves every field as it was.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Each column is copied only when it holds a value, so a NULL column leaves
                    ' the field with whatever it held before. For example, an Alergi set earlier
                    ' survives a row whose Alergi is NULL. The assignments write the fields
                    ' directly, bypassing the setters' NULL checks, and the String from CStr
                    ' widens implicitly into SqlString. Every named column must exist in the row:
                    ' a missing one makes Item throw ArgumentException, which this method does not
                    ' catch.
                    If Not IsDBNull(.Item("noreg")) Then _noreg = CStr(.Item("noreg"))
                    If Not IsDBNull(.Item("kdtipevisit")) Then _kdtipevisit = CStr(.Item("kdtipevisit"))
                    If Not IsDBNull(.Item("norm")) Then _norm = CStr(.Item("norm"))
                    If Not IsDBNull(.Item("nama")) Then _nama = CStr(.Item("nama"))
                    If Not IsDBNull(.Item("marga")) Then _marga = CStr(.Item("marga"))
                    If Not IsDBNull(.Item("kdseks")) Then _kdseks = CStr(.Item("kdseks"))
                    If Not IsDBNull(.Item("nminstansi")) Then _nminstansi = CStr(.Item("nminstansi"))
                    If Not IsDBNull(.Item("alamat")) Then _alamat = CStr(.Item("alamat"))
                    If Not IsDBNull(.Item("notelepon")) Then _notelepon = CStr(.Item("notelepon"))
                    If Not IsDBNull(.Item("tipekunjungan")) Then _tipekunjungan = CStr(.Item("tipekunjungan"))
                    If Not IsDBNull(.Item("kdperusahaan")) Then _kdperusahaan = CStr(.Item("kdperusahaan"))
                    If Not IsDBNull(.Item("kddokter")) Then _kddokter = CStr(.Item("kddokter"))
                    If Not IsDBNull(.Item("kdpoli")) Then _kdpoli = CStr(.Item("kdpoli"))
                    If Not IsDBNull(.Item("nmdokter")) Then _nmdokter = CStr(.Item("nmdokter"))
                    If Not IsDBNull(.Item("kdjmbayar")) Then _kdjmbayar = CStr(.Item("kdjmbayar"))
                    If Not IsDBNull(.Item("nmjmbayar")) Then _nmjmbayar = CStr(.Item("nmjmbayar"))
                    ' The Date from CDate converts implicitly into SqlDateTime, which only holds
                    ' 1753-01-01 through 9999-12-31. A value outside that range throws
                    ' SqlTypeException here.
                    If Not IsDBNull(.Item("tgllahir")) Then _tgllahir = CDate(.Item("tgllahir"))
                    If Not IsDBNull(.Item("tglReg")) Then _tglReg = CDate(.Item("tglReg"))
                    If Not IsDBNull(.Item("tglTransaksi")) Then _tglTransaksi = CDate(.Item("tglTransaksi"))
                    ' CShort throws OverflowException for a value outside -32768 to 32767, such as
                    ' 40000, and that exception leaves this method uncaught.
                    If Not IsDBNull(.Item("brscetakan")) Then _brscetakan = CShort(.Item("brscetakan"))
                    If Not IsDBNull(.Item("halcetakan")) Then _halcetakan = CShort(.Item("halcetakan"))
                    If Not IsDBNull(.Item("nomember")) Then _nomember = CStr(.Item("nomember"))
                    If Not IsDBNull(.Item("StatusPasien")) Then _StatusPasien = CStr(.Item("StatusPasien"))
                    If Not IsDBNull(.Item("Alergi")) Then _Alergi = CStr(.Item("Alergi"))
                    ' The registration time is read as text with CStr, not as a date.
                    If Not IsDBNull(.Item("jamReg")) Then _jamReg = CStr(.Item("jamReg"))
                    If Not IsDBNull(.Item("kdPengirim")) Then _kdPengirim = CStr(.Item("kdPengirim"))
                    If Not IsDBNull(.Item("noPengirim")) Then _noPengirim = CStr(.Item("noPengirim"))
                End With
            End If
            ' The table is returned even when it has several rows, so a caller can see rows beyond
            ' the first that were not loaded into fields.
            Return table
        End Function

        ''' <summary>
        ''' On any failure this returns Nothing, not an empty table. The error goes to
        ''' ExceptionManager and is not rethrown, so callers must check for Nothing. Every lookup
        ''' below follows the same pattern.
        ''' </summary>
        Function SelectRegistrasiNotClose() As DataTable
            ' Each lookup builds its own command, table and adapter. Only the connection is
            ' shared, through the base class field.
            Dim mySqlCommand As New SqlClient.SqlCommand
            Dim myDataTable As New DataTable("registrasi")
            ' The adapter keeps a reference to this command, so the text, type and connection set
            ' on the command below still take effect when Fill runs.
            Dim myDataAdapter As New SqlClient.SqlDataAdapter(mySqlCommand)

            ' No parameter is added, so this lookup depends on no field of the instance.
            mySqlCommand.CommandText = "sprj_Registrasi_SelectPasienNotClose"
            mySqlCommand.CommandType = CommandType.StoredProcedure
            mySqlCommand.Connection = _mainConnection

            Try
                ' Open throws if the connection is already open, for example from an overlapping
                ' call. That lands in the Catch, so the call returns Nothing.
                _mainConnection.Open()
                ' Fill runs the procedure through the adapter's select command and appends every
                ' returned row to the table. It leaves a connection that was already open still
                ' open, which is why the explicit Close below is needed.
                myDataAdapter.Fill(myDataTable)
                ' The Finally block runs after this Return has taken the table. The filled table
                ' keeps no link to the connection, so it stays usable after the close and dispose
                ' below.
                Return myDataTable
            Catch ex As Exception
                ' The Catch has no Return, so after publishing, control falls out of the function
                ' and Visual Basic returns the default value Nothing.
                ExceptionManager.Publish(ex)
            Finally
                ' Close runs on both the success path and the failure path, so the next method
                ' finds the connection closed.
                _mainConnection.Close()
                ' Only the command and the adapter are disposed here. The returned table belongs
                ' to the caller.
                mySqlCommand.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Set TglReg and KdDokter before calling.
        ''' </summary>
        Function SelectRegistrasiByDokterAndTanggal() As DataTable
            ' This follows the same open, fill and close steps as SelectRegistrasiNotClose, with
            ' two filter parameters added before the connection opens.
            Dim mySqlCommand As New SqlClient.SqlCommand
            Dim myDataTable As New DataTable("registrasi")
            Dim myDataAdapter As New SqlClient.SqlDataAdapter(mySqlCommand)

            mySqlCommand.CommandText = "sprj_Registrasi_SelectByTglDr"
            mySqlCommand.CommandType = CommandType.StoredProcedure
            mySqlCommand.Connection = _mainConnection

            Try
                ' Size 8, precision 23 and scale 3 match SQL Server datetime. SqlDateTime keeps
                ' time in 1/300-second ticks, so milliseconds are rounded: .004 becomes .003.
                mySqlCommand.Parameters.Add(New SqlClient.SqlParameter("@tglregistrasi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglReg))
                ' The declared size caps the doctor code at 10 characters.
                mySqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kddokter", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kddokter))

                ' The parameters are added inside the Try, so any exception while building them is
                ' also published, and the method returns Nothing.
                _mainConnection.Open()
                myDataAdapter.Fill(myDataTable)
                ' When the procedure returns no rows, Fill leaves the table empty and it is still
                ' returned. Callers must therefore tell an empty table apart from the Nothing of a
                ' failure.
                Return myDataTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                mySqlCommand.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' This filters on the transaction date, not the registration date. Set TglTransaksi and
        ''' KdDokter before calling.
        ''' </summary>
        Function SelectRegistrasiByTransaksi() As DataTable
            Dim mySqlCommand As New SqlClient.SqlCommand
            Dim myDataTable As New DataTable("registrasi")
            Dim myDataAdapter As New SqlClient.SqlDataAdapter(mySqlCommand)

            mySqlCommand.CommandText = "sprj_Registrasi_SelectByTransaksi"
            mySqlCommand.CommandType = CommandType.StoredProcedure
            mySqlCommand.Connection = _mainConnection

            Try
                ' Whatever time of day is stored in TglTransaksi is sent with it, subject to the
                ' datetime rounding described in SelectRegistrasiByDokterAndTanggal.
                mySqlCommand.Parameters.Add(New SqlClient.SqlParameter("@tgltransaksi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglTransaksi))
                ' The doctor code is declared exactly as in the registration-date lookup, so both
                ' methods send KdDokter the same way.
                mySqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kddokter", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kddokter))

                _mainConnection.Open()
                myDataAdapter.Fill(myDataTable)
                Return myDataTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                mySqlCommand.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Same inputs as SelectRegistrasiByTransaksi, but filtered by clinic instead of doctor.
        ''' Set TglTransaksi and KdPoli first.
        ''' </summary>
        Function SelectRegistrasiByTransaksiPoliklinik() As DataTable
            Dim mySqlCommand As New SqlClient.SqlCommand
            Dim myDataTable As New DataTable("registrasi")
            Dim myDataAdapter As New SqlClient.SqlDataAdapter(mySqlCommand)

            mySqlCommand.CommandText = "sprj_Registrasi_SelectByTransaksiPoli"
            mySqlCommand.CommandType = CommandType.StoredProcedure
            mySqlCommand.Connection = _mainConnection

            Try
                mySqlCommand.Parameters.Add(New SqlClient.SqlParameter("@tgltransaksi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglTransaksi))
                ' The clinic code is declared as a Char of size 10, the same width as the doctor
                ' code.
                mySqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdpoli", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpoli))

                _mainConnection.Open()
                myDataAdapter.Fill(myDataTable)
                Return myDataTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                mySqlCommand.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' This takes the same inputs as SelectRegistrasiByTransaksiPoliklinik but calls a
        ''' different procedure.
        ''' </summary>
        Function SelectRegistrasiJO() As DataTable
            Dim mySqlCommand As New SqlClient.SqlCommand
            Dim myDataTable As New DataTable("registrasi")
            Dim myDataAdapter As New SqlClient.SqlDataAdapter(mySqlCommand)

            mySqlCommand.CommandText = "sprj_Registrasi_SelectByJo"
            mySqlCommand.CommandType = CommandType.StoredProcedure
            mySqlCommand.Connection = _mainConnection

            Try
                ' This Add overload takes the value as Object, so the parameter type is inferred
                ' from the SqlTypes value instead of being declared. An unset field still goes as
                ' NULL.
                mySqlCommand.Parameters.Add("@tgltransaksi", _tglTransaksi)
                ' For a SqlString value, the inferred type is NVarChar with a size taken from the
                ' value. So here the clinic code is not held to the 10-character Char used by
                ' SelectRegistrasiByTransaksiPoliklinik. A SqlDateTime value is inferred as
                ' DateTime.
                mySqlCommand.Parameters.Add("@kdpoli", _kdpoli)

                _mainConnection.Open()
                myDataAdapter.Fill(myDataTable)
                Return myDataTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                mySqlCommand.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' This records the printing position of the inpatient drug card for one registration. Set
        ''' noreg, BrsCetakan and HalCetakan first. Fill returns whatever rows the procedure sends
        ''' back, and an empty table if it sends none. On failure it returns Nothing, and the update
        ''' may not have happened.
        ''' </summary>
        Function UpdateCetakKartuObatRI() As DataTable
            Dim mySqlCommand As New SqlClient.SqlCommand
            Dim myDataTable As New DataTable("registrasi")
            Dim myDataAdapter As New SqlClient.SqlDataAdapter(mySqlCommand)

            mySqlCommand.CommandText = "spri_registrasi_updateCetakKartuObat"
            mySqlCommand.CommandType = CommandType.StoredProcedure
            mySqlCommand.Connection = _mainConnection

            Try
                ' The registration is identified by noreg as a Char of size 15, as in SelectOne.
                mySqlCommand.Parameters.Add(New SqlClient.SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
                ' SmallInt holds -32768 to 32767, the same range as SqlInt16, so no value the
                ' property can hold overflows it.
                mySqlCommand.Parameters.Add(New SqlClient.SqlParameter("@brscetakan", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, 5, 0, "", DataRowVersion.Proposed, _brscetakan))
                ' The page counter is declared like the row counter, with size 2, precision 5 and
                ' scale 0.
                mySqlCommand.Parameters.Add(New SqlClient.SqlParameter("@halcetakan", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, 5, 0, "", DataRowVersion.Proposed, _halcetakan))
                _mainConnection.Open()
                ' Fill is what executes the procedure. The update and the reading of any returned
                ' rows both happen in this single call; there is no separate ExecuteNonQuery.
                myDataAdapter.Fill(myDataTable)
                Return myDataTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                mySqlCommand.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Only the transaction date filters this lookup.
        ''' </summary>
        Function SelectRegistrasiAll() As DataTable
            Dim mySqlCommand As New SqlClient.SqlCommand
            Dim myDataTable As New DataTable("registrasi")
            Dim myDataAdapter As New SqlClient.SqlDataAdapter(mySqlCommand)

            mySqlCommand.CommandText = "sprj_Registrasi_SelectAll"
            mySqlCommand.CommandType = CommandType.StoredProcedure
            mySqlCommand.Connection = _mainConnection

            Try
                ' The date is the only parameter, and its type is inferred from the SqlDateTime
                ' value, as in SelectRegistrasiJO.
                mySqlCommand.Parameters.Add("@tgltransaksi", _tglTransaksi)

                _mainConnection.Open()
                myDataAdapter.Fill(myDataTable)
                Return myDataTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                mySqlCommand.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' The registration noreg with its patient, doctor and payer details; the first row fills the
        ''' properties. Returns Nothing on failure.
        ''' </summary>
        Public Function SelectForInfoReg(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' The two-argument SqlParameter constructor infers the type from the SqlString value.
            ' So here noreg goes as NVarChar sized to its value, not as the Char of size 15 used
            ' by SelectOne.
            Dim myDataTable As DataTable = ExecuteTable("sprj_Registrasi_SelectForInfoReg", New SqlClient.SqlParameter("@noreg", _noreg))
            If myDataTable IsNot Nothing AndAlso myDataTable.Rows.Count > 0 Then
                Dim row As DataRow = myDataTable.Rows(0)
                ' Unlike SelectOne, each field listed here is overwritten unconditionally with
                ' what ProcessNull.GetString returns for its column, so an earlier value does not
                ' survive a NULL column. The writes go to the fields directly, so the setters'
                ' NULL checks do not apply.
                _norm = ProcessNull.GetString(row("norm"))
                _nama = ProcessNull.GetString(row("nama"))
                _marga = ProcessNull.GetString(row("marga"))
                _kdseks = ProcessNull.GetString(row("kdseks"))
                ' A NULL tgllahir column sets the field to SqlDateTime.Null, even though the
                ' TglLahir setter refuses NULL. Copying TglLahir from one instance to another
                ' through the property would then throw ArgumentOutOfRangeException.
                _tgllahir = If(IsDBNull(row("tgllahir")), SqlTypes.SqlDateTime.Null, New SqlTypes.SqlDateTime(CDate(row("tgllahir"))))
                _alamat = ProcessNull.GetString(row("alamat"))
                _notelepon = ProcessNull.GetString(row("notelepon"))
                ' The column is looked up as tglreg here but as tglReg in SelectOne. Both resolve,
                ' because DataTable column lookup falls back to a case-insensitive match when
                ' there is no exact match.
                _tglReg = If(IsDBNull(row("tglreg")), SqlTypes.SqlDateTime.Null, New SqlTypes.SqlDateTime(CDate(row("tglreg"))))
                _kdtipevisit = ProcessNull.GetString(row("kdtipevisit"))
                _tipekunjungan = ProcessNull.GetString(row("tipekunjungan"))
                _kdpoli = ProcessNull.GetString(row("kdpoli"))
                _kddokter = ProcessNull.GetString(row("kddokter"))
                _nmdokter = ProcessNull.GetString(row("nmdokter"))
                _kdjmbayar = ProcessNull.GetString(row("kdjmbayar"))
                _nmjmbayar = ProcessNull.GetString(row("nmjmbayar"))
                _kdperusahaan = ProcessNull.GetString(row("kdperusahaan"))
                _nminstansi = ProcessNull.GetString(row("nminstansi"))
                _nomember = ProcessNull.GetString(row("nomember"))
                _StatusPasien = ProcessNull.GetString(row("StatusPasien"))
                ' noreg, tglTransaksi, the two print counters, jamReg, kdPengirim and noPengirim
                ' are not touched here, so they keep whatever they held before this call.
                _Alergi = ProcessNull.GetString(row("Alergi"))
            End If
            Return myDataTable
        End Function

        ''' <summary>
        ''' A row when registration noreg is still open for posting (neither void nor paid).
        ''' </summary>
        Public Function SelectForValidationBayar() As DataTable
            ' No field is filled here. The caller reads the outcome from the returned table, and a
            ' Nothing from ExecuteTable on failure is passed straight through.
            Return ExecuteTable("sprj_Registrasi_SelectForValidationBayar", New SqlClient.SqlParameter("@noreg", _noreg))
        End Function

        ''' <summary>
        ''' The printing position of the inpatient drug card of registration noreg (the counterpart of
        ''' UpdateCetakKartuObatRI): fills BrsCetakan, HalCetakan and TglReg from the first row.
        ''' </summary>
        Public Function SelectForCetakKartuObatRI() As DataTable
            ' noreg is sent with an inferred NVarChar type, as in SelectForInfoReg.
            Dim myDataTable As DataTable = ExecuteTable("spri_registrasi_SelectCetakKartuObat", New SqlClient.SqlParameter("@noreg", _noreg))
            If myDataTable IsNot Nothing AndAlso myDataTable.Rows.Count > 0 Then
                Dim row As DataRow = myDataTable.Rows(0)
                ' Wrapping the Short from ProcessNull.GetInt16 in New SqlInt16 always gives a
                ' non-NULL value. So once a row loads, BrsCetakan and HalCetakan hold numbers even
                ' when the columns were NULL.
                _brscetakan = New SqlTypes.SqlInt16(ProcessNull.GetInt16(row("brscetakan")))
                _halcetakan = New SqlTypes.SqlInt16(ProcessNull.GetInt16(row("halcetakan")))
                ' The tglreg date, by contrast, becomes SqlDateTime.Null when the column is NULL,
                ' a value the TglReg setter would refuse.
                _tglReg = If(IsDBNull(row("tglreg")), SqlTypes.SqlDateTime.Null, New SqlTypes.SqlDateTime(CDate(row("tglreg"))))
            End If
            Return myDataTable
        End Function

        ''' <summary>
        ''' Unlike most properties here, this one accepts NULL. So do Alergi, JamReg, KdPengirim and
        ''' NoPengirim.
        ''' </summary>
        Public Property StatusPasien() As SqlTypes.SqlString
            Get
                Return Me._StatusPasien
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                Me._StatusPasien = Value
            End Set
        End Property

        ''' <summary>
        ''' SelectOne and SelectForInfoReg fill this field, and no method here sends it to a
        ''' procedure.
        ''' </summary>
        Public Property Alergi() As SqlTypes.SqlString
            Get
                Return Me._Alergi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                Me._Alergi = Value
            End Set
        End Property

        ''' <summary>
        ''' noreg is the input sent by every single-registration method: SelectOne,
        ''' UpdateCetakKartuObatRI, SelectForInfoReg, SelectForValidationBayar and
        ''' SelectForCetakKartuObatRI. Of the loads, only SelectOne writes it back, copying the
        ''' noreg from the row.
        ''' </summary>
        Public Property noreg() As SqlTypes.SqlString
            Get
                Return Me._noreg
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                ' Rejecting NULL means a field, once set, can never go back to NULL. The other
                ' checked setters follow the same rule. A field whose setter never ran still holds
                ' NULL.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noreg", "No. Reg can't be NULL")
                Else
                    Me._noreg = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only SelectRegistrasiByDokterAndTanggal sends this value. SelectOne, SelectForInfoReg
        ''' and SelectForCetakKartuObatRI overwrite it from their rows, so a load that runs between
        ''' setting it and the lookup changes the filter.
        ''' </summary>
        Public Property TglReg() As SqlTypes.SqlDateTime
            Get
                Return Me._tglReg
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("TglReg", "TglReg can't be NULL")
                Else
                    Me._tglReg = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SelectRegistrasiByTransaksi, SelectRegistrasiByTransaksiPoliklinik, SelectRegistrasiJO
        ''' and SelectRegistrasiAll send this value. Among the loads, only SelectOne writes it, and
        ''' only when the column is not NULL.
        ''' </summary>
        Public Property TglTransaksi() As SqlTypes.SqlDateTime
            Get
                Return Me._tglTransaksi
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("TglTransaksi", "TglTransaksi can't be NULL")
                Else
                    Me._tglTransaksi = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Norm is written by SelectOne and SelectForInfoReg but sent by no method, so setting it
        ''' has no effect on any lookup here.
        ''' </summary>
        Public Property Norm() As SqlTypes.SqlString
            Get
                Return Me._norm
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("norm", "No. RM can't be NULL")
                Else
                    Me._norm = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nama, Marga and kdseks follow the same pattern: a setter that refuses NULL, a field
        ''' filled by both registration loads, and a value never sent.
        ''' </summary>
        Public Property Nama() As SqlTypes.SqlString
            Get
                Return Me._nama
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nama", "Nama can't be NULL")
                Else
                    Me._nama = Value
                End If
            End Set
        End Property

        Public Property Marga() As SqlTypes.SqlString
            Get
                Return Me._marga
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Marga", "Marga can't be NULL")
                Else
                    Me._marga = Value
                End If
            End Set
        End Property

        Public Property kdseks() As SqlTypes.SqlString
            Get
                Return Me._kdseks
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdseks", "Kdseks can't be NULL")
                Else
                    Me._kdseks = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' After SelectForInfoReg the getter can return NULL, even though this setter refuses it.
        ''' Check IsNull before reading Value, which throws SqlNullValueException on a NULL
        ''' SqlDateTime.
        ''' </summary>
        Public Property TglLahir() As SqlTypes.SqlDateTime
            Get
                Return Me._tgllahir
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("TglLahir", "TglLahir can't be NULL")
                Else
                    Me._tgllahir = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SelectRegistrasiByDokterAndTanggal and SelectRegistrasiByTransaksi send this value. Both
        ''' registration loads rewrite it, so set it after any load that comes before the lookup.
        ''' </summary>
        Public Property KdDokter() As SqlTypes.SqlString
            Get
                Return Me._kddokter
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdDokter", "KdDokter can't be NULL")
                Else
                    Me._kddokter = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The two clinic lookups send this value, one as a Char of size 10 and one with an
        ''' inferred type. Both registration loads rewrite it.
        ''' </summary>
        Public Property KdPoli() As SqlTypes.SqlString
            Get
                Return Me._kdpoli
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdPoli", "KdPoli can't be NULL")
                Else
                    Me._kdpoli = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Both registration loads fill this field, and no method sends it.
        ''' </summary>
        Public Property Alamat() As SqlTypes.SqlString
            Get
                Return Me._alamat
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Alamat", "Alamat can't be NULL")
                Else
                    Me._alamat = Value
                End If
            End Set
        End Property

        Public Property NoTelepon() As SqlTypes.SqlString
            Get
                Return Me._notelepon
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Notelepon", "Notelepon can't be NULL")
                Else
                    Me._notelepon = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' kdtipevisit and TipeKunjungan are filled by both registration loads from separate
        ''' columns. Nothing here keeps the two consistent with each other.
        ''' </summary>
        Public Property kdtipevisit() As SqlTypes.SqlString
            Get
                Return Me._kdtipevisit
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdtipevisit", "kdtipevisit can't be NULL")
                Else
                    Me._kdtipevisit = Value
                End If
            End Set
        End Property

        Public Property NmDokter() As SqlTypes.SqlString
            Get
                Return Me._nmdokter
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmDokter", "NmDokter can't be NULL")
                Else
                    Me._nmdokter = Value
                End If
            End Set
        End Property

        Public Property TipeKunjungan() As SqlTypes.SqlString
            Get
                Return Me._tipekunjungan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("TipeKunjungan", "TipeKunjungan can't be NULL")
                Else
                    Me._tipekunjungan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The payer code and NmJmBayar come from separate columns and are not checked against each
        ''' other. Neither is sent by any method.
        ''' </summary>
        Public Property KdJmBayar() As SqlTypes.SqlString
            Get
                Return Me._kdjmbayar
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdJmBayar", "KdJmBayar can't be NULL")
                Else
                    Me._kdjmbayar = Value
                End If
            End Set
        End Property

        Public Property NmJmBayar() As SqlTypes.SqlString
            Get
                Return Me._nmjmbayar
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmJmBayar", "NmJmBayar can't be NULL")
                Else
                    Me._nmjmbayar = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' KdPerusahaan and NmInstansi are filled by both registration loads and are never sent.
        ''' </summary>
        Public Property KdPerusahaan() As SqlTypes.SqlString
            Get
                Return Me._kdperusahaan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdPerusahaan", "KdPerusahaan can't be NULL")
                Else
                    Me._kdperusahaan = Value
                End If
            End Set
        End Property

        Public Property NmInstansi() As SqlTypes.SqlString
            Get
                Return Me._nminstansi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmInstansi", "NmInstansi can't be NULL")
                Else
                    Me._nminstansi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only NULL is rejected here. Zero and negative values pass through to the procedure
        ''' unchanged. HalCetakan behaves the same way.
        ''' </summary>
        Public Property BrsCetakan() As SqlTypes.SqlInt16
            Get
                Return Me._brscetakan
            End Get
            Set(ByVal Value As SqlTypes.SqlInt16)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("BrsCetakan", "BrsCetakan can't be NULL")
                Else
                    Me._brscetakan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' UpdateCetakKartuObatRI sends this paired with BrsCetakan. SelectForCetakKartuObatRI
        ''' fills both from one row, so after loading, changing only one counter sends the other at
        ''' its loaded value.
        ''' </summary>
        Public Property HalCetakan() As SqlTypes.SqlInt16
            Get
                Return Me._halcetakan
            End Get
            Set(ByVal Value As SqlTypes.SqlInt16)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("HalCetakan", "HalCetakan can't be NULL")
                Else
                    Me._halcetakan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter refuses NULL, but SelectForInfoReg writes this field directly, so its value
        ''' after that load depends on ProcessNull.GetString. The field is never sent.
        ''' </summary>
        Public Property nomember() As SqlTypes.SqlString
            Get
                Return Me._nomember
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("nomember", "nomember can't be NULL")
                Else
                    Me._nomember = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter stores any value, NULL included. Only SelectOne fills this field.
        ''' </summary>
        Public Property JamReg() As SqlTypes.SqlString
            Get
                Return Me._jamReg
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                Me._jamReg = Value
            End Set
        End Property

        ''' <summary>
        ''' This setter also accepts NULL. The field is filled only by SelectOne and sent by no
        ''' method here.
        ''' </summary>
        Public Property KdPengirim() As SqlTypes.SqlString
            Get
                Return Me._kdPengirim
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                Me._kdPengirim = Value
            End Set
        End Property

        ''' <summary>
        ''' NoPengirim behaves like KdPengirim: it is filled only by SelectOne and never sent.
        ''' </summary>
        Public Property NoPengirim() As SqlTypes.SqlString
            Get
                Return Me._noPengirim
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                Me._noPengirim = Value
            End Set
        End Property

    End Class

End Namespace
