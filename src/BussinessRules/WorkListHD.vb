' Provides two business-rule classes that map job-order work-list detail and header records to SQL
' Server stored procedures and parameterised statements. Each instance keeps one record's column
' values in private fields. Callers set the key and other properties, then call an Insert, Update
' or Select method, which reads those fields into SqlCommand parameters. The SelectOne methods
' work the other way, copying the first returned row back into the fields. Every data method opens
' the inherited _mainConnection, closes it in Finally, and publishes any exception through
' ExceptionManager instead of rethrowing it.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' Detail line of a job order, keyed by NoJO together with KdLayan; SelectOne sends both values
    ''' and UpdateStatus uses both to identify the row.
    ''' </summary>
    Public Class WorkListDT
        Inherits BRInteractionBase

#Region " Class Member Declarations "
        ''' <summary>
        ''' These fields are shared state: the property setters fill them, Insert and UpdateStatus
        ''' read them into parameters, and SelectOne overwrites them from the fetched row.
        ''' </summary>
        Private _NoJO, _KdLayan, _Resep, _KdStatus, _UsrInsert, _UsrUpdate As String
        Private _TglRealisasi, _TglInsert, _Tglupdate As DateTime
        ''' <summary>
        ''' Stored as a Boolean but exposed as a String, so the value is converted on every get and
        ''' set.
        ''' </summary>
        Private _AutoBayar As Boolean
#End Region

#Region " Class Property Declarations "
        Public Property NoJO() As String
            Get
                Return _NoJO
            End Get
            Set(ByVal Value As String)
                _NoJO = Value
            End Set
        End Property

        Public Property KdLayan() As String
            Get
                Return _KdLayan
            End Get
            Set(ByVal Value As String)
                _KdLayan = Value
            End Set
        End Property

        Public Property Resep() As String
            Get
                Return _Resep
            End Get
            Set(ByVal Value As String)
                _Resep = Value
            End Set
        End Property

        Public Property KdStatus() As String
            Get
                Return _KdStatus
            End Get
            Set(ByVal Value As String)
                _KdStatus = Value
            End Set
        End Property

        Public Property UsrInsert() As String
            Get
                Return _UsrInsert
            End Get
            Set(ByVal Value As String)
                _UsrInsert = Value
            End Set
        End Property

        Public Property UsrUpdate() As String
            Get
                Return _UsrUpdate
            End Get
            Set(ByVal Value As String)
                _UsrUpdate = Value
            End Set
        End Property

        Public Property TglRealisasi() As DateTime
            Get
                Return _TglRealisasi
            End Get
            Set(ByVal Value As DateTime)
                _TglRealisasi = Value
            End Set
        End Property

        Public Property TglInsert() As DateTime
            Get
                Return _TglInsert
            End Get
            Set(ByVal Value As DateTime)
                _TglInsert = Value
            End Set
        End Property

        Public Property TglUpdate() As DateTime
            Get
                Return _Tglupdate
            End Get
            Set(ByVal Value As DateTime)
                _Tglupdate = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter yields "True" or "False" through CStr. The setter parses with CBool, so
        ''' "True" round-trips, and a string CBool cannot read raises InvalidCastException at the
        ''' assignment.
        ''' </summary>
        Public Property AutoBayar() As String
            Get
                Return CStr(_AutoBayar)
            End Get
            Set(ByVal Value As String)
                _AutoBayar = CBool(Value)
            End Set
        End Property

#End Region

#Region " Class Method Declarations "

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Only assigns the connection string to the inherited ConnectionString property; callers
        ''' who use the parameterless constructor must set it themselves before any data call.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Inserts the current field values as a new detail row. The result is True only when
        ''' ExecuteNonQuery returns without throwing. On failure the exception is published and the
        ''' function returns its default False, so callers must check the result rather than catch.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmd As SqlCommand = New SqlCommand
            cmd.CommandText = "spmd_WorkListDT_Insert"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@KdLayan", _KdLayan)
                cmd.Parameters.Add("@Resep", _Resep)
                cmd.Parameters.Add("@KdStatus", _KdStatus)
                ' TglInsert and TglUpdate are not sent; only the realisation date travels with the
                ' insert.
                cmd.Parameters.Add("@TglRealisasi", _TglRealisasi)
                cmd.Parameters.Add("@UsrInsert", _UsrInsert)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)
                cmd.Parameters.Add("@AutoBayar", _AutoBayar)

                ' The connection is opened only after all parameters are built, so a failure while
                ' adding parameters never leaves it open; Finally closes it on both paths.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()

                Insert = True
            Catch exp As Exception
                ExceptionManager.Publish(exp)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Changes the status of the detail row identified by NoJO and KdLayan. IsDelete picks
        ''' between two stored procedures, and the two take different parameter lists. For example,
        ''' IsDelete=False calls UpdateStatus with five parameters including TglRealisasi, while
        ''' IsDelete=True calls UpdateStatusDelete with four.
        ''' </summary>
        Public Function UpdateStatus(ByVal IsDelete As Boolean) As Boolean
            Dim cmd As SqlCommand = New SqlCommand
            If Not IsDelete Then
                cmd.CommandText = "spmd_WorkListDT_UpdateStatus"
            Else
                cmd.CommandText = "spmd_WorkListDT_UpdateStatusDelete"
            End If
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@KdLayan", _KdLayan)
                cmd.Parameters.Add("@KdStatus", _KdStatus)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)
                ' The realisation date is added only on the non-delete path, because the delete
                ' procedure receives exactly four parameters.
                If Not IsDelete Then
                    cmd.Parameters.Add("@TglRealisasi", _TglRealisasi)
                End If

                _mainConnection.Open()
                cmd.ExecuteNonQuery()

                ' Reached only if ExecuteNonQuery did not throw. The number of affected rows is
                ' not checked, so a key that matches no row still returns True.
                UpdateStatus = True
            Catch exp As Exception
                ExceptionManager.Publish(exp)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        Public Overrides Function Delete() As Boolean

        End Function

        Public Overrides Function SelectAll() As DataTable

        End Function

        ''' <summary>
        ''' Loads one detail row by NoJO and KdLayan and copies it into the fields. It also returns
        ''' the filled table, so callers can use either the properties or the rows.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim cmd As SqlCommand = New SqlCommand

            ' All three record-status values map to the same procedure with the same parameters,
            ' so NextRecord and PreviousRecord fetch the same row as CurrentRecord.
            Select Case recStatus
                Case DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord
                    cmd.CommandText = "spmd_WorkListDT_SelectOne"
                Case DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord
                    cmd.CommandText = "spmd_WorkListDT_SelectOne"
                Case DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord
                    cmd.CommandText = "spmd_WorkListDT_SelectOne"
            End Select
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As DataTable = New DataTable("md_WorkList")
            ' The adapter opens from the same command object, so the Connection and Parameters set
            ' afterwards are still used by Fill.
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@KdLayan", _KdLayan)
                _mainConnection.Open()
                adapter.Fill(dt)

                ' When no row matches, the fields keep their earlier values and an empty table is
                ' returned. Callers should test Rows.Count rather than trust the properties.
                If dt.Rows.Count > 0 Then
                    _NoJO = CStr(dt.Rows(0).Item("NoJO"))
                    _KdLayan = CStr(dt.Rows(0).Item("kdlayan"))
                    _Resep = CStr(dt.Rows(0).Item("resep"))
                    _KdStatus = CStr(dt.Rows(0).Item("kdstatus"))
                    ' The three date columns go through ProcessNull.GetDateTime, while the string
                    ' and Boolean columns are converted directly with CStr and CBool.
                    _TglRealisasi = ProcessNull.GetDateTime(dt.Rows(0).Item("tglrealisasi"))
                    _UsrInsert = CStr(dt.Rows(0).Item("usrinsert"))
                    _UsrUpdate = CStr(dt.Rows(0).Item("usrupdate"))
                    _TglInsert = ProcessNull.GetDateTime(dt.Rows(0).Item("tglinsert"))
                    _Tglupdate = ProcessNull.GetDateTime(dt.Rows(0).Item("tglupdate"))
                    _AutoBayar = CBool(dt.Rows(0).Item("AutoBayar"))
                End If

                ' Assigned only after every column converts. If a conversion throws, the exception
                ' is published and the function returns Nothing, and some fields may already hold
                ' values from the partly copied row.
                SelectOne = dt
            Catch exp As Exception
                ExceptionManager.Publish(exp)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Header of a job order, keyed by NoJO. It also carries prescription-confirmation values and
    ''' offers several work-list and registration queries that do not depend on the header fields.
    ''' </summary>
    Public Class WorkListHD
        Inherits BRInteractionBase

#Region " Class Member Declarations "
        ''' <summary>
        ''' _NoRM has no public property; it is filled only by SelectOne and sent back by Insert.
        ''' </summary>
        Private _NoJO, _NoBukti, _NoReg, _NoRM, _App, _KdUnit, _KdPMedis, _NoTransaksi As String
        Private _UsrInsert, _UsrUpdate As String
        Private _Validasi, _IsServiced As Boolean
        Private _TglOrder, _TglRencanaRealisasi As DateTime
        Private _TglInsert, _Tglupdate As DateTime
        ''' <summary>
        ''' Used only by UpdateResep, to identify and annotate a prescription item.
        ''' </summary>
        Private _NoResep, _KdBarang, _Keterangan As String
#End Region

#Region " Class Property Declarations "
        Public Property IsServiced() As Boolean
            Get
                Return _IsServiced
            End Get
            Set(ByVal Value As Boolean)
                _IsServiced = Value
            End Set
        End Property

        Public Property NoResep() As String
            Get
                Return _NoResep
            End Get
            Set(ByVal Value As String)
                _NoResep = Value
            End Set
        End Property

        Public Property KodeBarang() As String
            Get
                Return _KdBarang
            End Get
            Set(ByVal Value As String)
                _KdBarang = Value
            End Set
        End Property

        Public Property Keterangan() As String
            Get
                Return _Keterangan
            End Get
            Set(ByVal Value As String)
                _Keterangan = Value
            End Set
        End Property

        Public Property NoJO() As String
            Get
                Return _NoJO
            End Get
            Set(ByVal Value As String)
                _NoJO = Value
            End Set
        End Property

        Public Property NoBukti() As String
            Get
                Return _NoBukti
            End Get
            Set(ByVal Value As String)
                _NoBukti = Value
            End Set
        End Property

        Public Property NoReg() As String
            Get
                Return _NoReg
            End Get
            Set(ByVal Value As String)
                _NoReg = Value
            End Set
        End Property

        Public Property App() As String
            Get
                Return _App
            End Get
            Set(ByVal Value As String)
                _App = Value
            End Set
        End Property

        Public Property KdUnit() As String
            Get
                Return _KdUnit
            End Get
            Set(ByVal Value As String)
                _KdUnit = Value
            End Set
        End Property

        Public Property KdPMedis() As String
            Get
                Return _KdPMedis
            End Get
            Set(ByVal Value As String)
                _KdPMedis = Value
            End Set
        End Property

        Public Property NoTransaksi() As String
            Get
                Return _NoTransaksi
            End Get
            Set(ByVal Value As String)
                _NoTransaksi = Value
            End Set
        End Property

        Public Property UsrInsert() As String
            Get
                Return _UsrInsert
            End Get
            Set(ByVal Value As String)
                _UsrInsert = Value
            End Set
        End Property

        Public Property UsrUpdate() As String
            Get
                Return _UsrUpdate
            End Get
            Set(ByVal Value As String)
                _UsrUpdate = Value
            End Set
        End Property

        Public Property Validasi() As Boolean
            Get
                Return _Validasi
            End Get
            Set(ByVal Value As Boolean)
                _Validasi = Value
            End Set
        End Property

        Public Property TglOrder() As DateTime
            Get
                Return _TglOrder
            End Get
            Set(ByVal Value As DateTime)
                _TglOrder = Value
            End Set
        End Property

        Public Property TglRencanaRealisasi() As DateTime
            Get
                Return _TglRencanaRealisasi
            End Get
            Set(ByVal Value As DateTime)
                _TglRencanaRealisasi = Value
            End Set
        End Property

        Public Property TglInsert() As DateTime
            Get
                Return _TglInsert
            End Get
            Set(ByVal Value As DateTime)
                _TglInsert = Value
            End Set
        End Property

        Public Property TglUpdate() As DateTime
            Get
                Return _Tglupdate
            End Get
            Set(ByVal Value As DateTime)
                _Tglupdate = Value
            End Set
        End Property

#End Region

#Region " Class Method Declarations "

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Like the detail class, this only sets the inherited ConnectionString before any command
        ''' runs.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Writes a new header from the identifiers, Validasi and user fields. The order and
        ''' planned-realisation dates and IsServiced are not passed here, so they get whatever
        ''' values the procedure assigns.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmd As SqlCommand = New SqlCommand
            cmd.CommandText = "spmd_WorkListHD_Insert"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@NoBukti", _NoBukti)
                cmd.Parameters.Add("@NoReg", _NoReg)
                cmd.Parameters.Add("@NoRM", _NoRM)
                cmd.Parameters.Add("@App", _App)
                cmd.Parameters.Add("@KdUnit", _KdUnit)
                cmd.Parameters.Add("@KdPMedis", _KdPMedis)
                cmd.Parameters.Add("@NoTransaksi", _NoTransaksi)
                cmd.Parameters.Add("@Validasi", _Validasi)
                cmd.Parameters.Add("@UsrInsert", _UsrInsert)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)

                _mainConnection.Open()
                cmd.ExecuteNonQuery()

                Insert = True
            Catch exp As Exception
                ExceptionManager.Publish(exp)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sets NoTransaksi on the header named by NoJO. Only NoJO, NoTransaksi and UsrUpdate need
        ''' to be filled before the call.
        ''' </summary>
        Public Function UpdateNoTransaksi() As Boolean
            Dim cmd As SqlCommand = New SqlCommand
            cmd.CommandText = "spmd_WorkListHD_UpdateNoTransaksi"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@NoTransaksi", _NoTransaksi)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)

                _mainConnection.Open()
                cmd.ExecuteNonQuery()

                UpdateNoTransaksi = True
            Catch exp As Exception
                ExceptionManager.Publish(exp)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Marks a job as serviced or not, using the IsServiced property, through a parameterised
        ''' text command. The timestamp comes from the server's GETDATE(), not from TglUpdate.
        ''' </summary>
        Public Function UpdateisService(ByVal _Unit As String, ByVal _ServiceUnitID As String) As Boolean
            Dim cmd As SqlCommand = New SqlCommand
            ' The comparison is exact and case-sensitive. "MCU" targets mcu_dttransaksi, matching
            ' NoJO against nobukti and narrowing by service unit; any other value, for example
            ' "mcu" or "RJ", updates md_WorklistHd by nojo alone and ignores _ServiceUnitID.
            If _Unit = "MCU" Then
                cmd.CommandText = "UPDATE mcu_dttransaksi SET selesai=@isserviced, tglupdate=GETDATE(), usrupdate=@usrupdate WHERE nobukti=@NoJO AND KdRuangLayan=@ServiceUnitID"
            Else
                cmd.CommandText = "UPDATE md_WorklistHd SET isserviced=@isserviced, tglupdate=GETDATE(), usrupdate=@usrupdate WHERE nojo=@NoJO"
            End If
            cmd.CommandType = CommandType.Text
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@IsServiced", _IsServiced)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)
                ' @ServiceUnitID is added only when the MCU statement, which refers to it, was
                ' chosen.
                If _Unit = "MCU" Then
                    cmd.Parameters.Add("@ServiceUnitID", _ServiceUnitID)
                End If

                _mainConnection.Open()
                cmd.ExecuteNonQuery()

                UpdateisService = True
            Catch exp As Exception
                ExceptionManager.Publish(exp)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sends a prescription-item confirmation, using App, NoResep, KodeBarang, Keterangan and
        ''' UsrUpdate. It does not read NoJO or any other header field.
        ''' </summary>
        Public Function UpdateResep() As Boolean
            Dim cmd As SqlCommand = New SqlCommand
            cmd.CommandText = "spfm_UpdateKonfirmasiResep"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@app", _App)
                cmd.Parameters.Add("@noresep", _NoResep)
                cmd.Parameters.Add("@kdbarang", _KdBarang)
                cmd.Parameters.Add("@keterangan", _Keterangan)
                cmd.Parameters.Add("@usrupdate", _UsrUpdate)

                _mainConnection.Open()
                cmd.ExecuteNonQuery()

                UpdateResep = True
            Catch exp As Exception
                ExceptionManager.Publish(exp)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        Public Overrides Function Delete() As Boolean

        End Function

        Public Overrides Function SelectAll() As DataTable

        End Function

        ''' <summary>
        ''' Loads one header by NoJO into the fields and returns the table. As with the detail
        ''' class, every record-status value runs the same procedure.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim cmd As SqlCommand = New SqlCommand

            Select Case recStatus
                Case DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord
                    cmd.CommandText = "spmd_WorkListHD_SelectOne"
                Case DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord
                    cmd.CommandText = "spmd_WorkListHD_SelectOne"
                Case DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord
                    cmd.CommandText = "spmd_WorkListHD_SelectOne"
            End Select
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As DataTable = New DataTable("md_WorkListHD")
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                _mainConnection.Open()
                adapter.Fill(dt)

                ' With no matching row, the fields are left as they were. Validasi is converted
                ' with CBool, and the four dates are converted through ProcessNull.GetDateTime.
                If dt.Rows.Count > 0 Then
                    _NoJO = CStr(dt.Rows(0).Item("noJO"))
                    _NoBukti = CStr(dt.Rows(0).Item("nobukti"))
                    _NoReg = CStr(dt.Rows(0).Item("noreg"))
                    _NoRM = CStr(dt.Rows(0).Item("norm"))
                    _App = CStr(dt.Rows(0).Item("app"))
                    _KdUnit = CStr(dt.Rows(0).Item("kdunit"))
                    _KdPMedis = CStr(dt.Rows(0).Item("kdpmedis"))
                    _NoTransaksi = CStr(dt.Rows(0).Item("notransaksi"))
                    _Validasi = CBool(dt.Rows(0).Item("validasi"))
                    _UsrInsert = CStr(dt.Rows(0).Item("usrinsert"))
                    _UsrUpdate = CStr(dt.Rows(0).Item("usrupdate"))
                    _TglOrder = ProcessNull.GetDateTime(dt.Rows(0).Item("tglorder"))
                    _TglRencanaRealisasi = ProcessNull.GetDateTime(dt.Rows(0).Item("tglrencanarealisasi"))
                    _TglInsert = ProcessNull.GetDateTime(dt.Rows(0).Item("tglinsert"))
                    _Tglupdate = ProcessNull.GetDateTime(dt.Rows(0).Item("tglupdate"))
                End If

                ' Only set after the fields are copied; a conversion error makes the function
                ' return Nothing after the exception is published.
                SelectOne = dt
            Catch exp As Exception
                ExceptionManager.Publish(exp)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns the work list for the planned-realisation date held in TglRencanaRealisasi, so
        ''' that property must be set first. The field values are not changed.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiKdPMedisAndOrApp(ByVal AsalPasien As String) As DataTable
            Dim cmd As SqlCommand = New SqlCommand
            ' Both branches pick the same procedure; the patient-origin argument changes only the
            ' @App value.
            If Len(AsalPasien.Trim()) = 0 Then
                cmd.CommandText = "spfm_worklist"
            Else
                cmd.CommandText = "spfm_worklist"
            End If
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As DataTable = New DataTable("md_WorkList")
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                ' @App always gets a value: the trimmed origin, or an empty string. For example, "
                ' RI " is sent as "RI", and "   " is sent as "".
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)
                If Len(AsalPasien.Trim()) > 0 Then
                    cmd.Parameters.Add("@App", AsalPasien.Trim)
                Else
                    cmd.Parameters.Add("@App", "")
                End If

                _mainConnection.Open()
                adapter.Fill(dt)

                SelectByTglRencanaRealisasiKdPMedisAndOrApp = dt
            Catch exp As Exception
                ExceptionManager.Publish(exp)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Lists registrations for one patient origin, with the procedure and its parameter names
        ''' chosen by the code. Only "RJ", "RD", "RI" and "MD" (exact, case-sensitive) select a
        ''' procedure. ServiceUnit must not be Nothing on the RJ path, because it is trimmed there.
        ''' </summary>
        Public Function SelectByRegistrasi(ByVal AsalPasien As String, ByVal ServiceUnit As String, ByVal TglRegistrasi As DateTime) As DataTable
            Dim cmd As SqlCommand = New SqlCommand
            ' For RJ, a blank service unit selects the by-date-and-shift procedure, while a
            ' non-blank one selects the by-date-and-clinic variant.
            Select Case AsalPasien
                Case "RJ"
                    If ServiceUnit.Trim.Length = 0 Then
                        cmd.CommandText = "sprj_Registrasi_SelectByTglShift"
                    Else
                        cmd.CommandText = "sprj_Registrasi_SelectByTglPoliShift"
                    End If
                Case "RD"
                    cmd.CommandText = "sprd_registrasi_selectByTglDatang"
                Case "RI"
                    cmd.CommandText = "spri_registrasi_selectByKdRuangOpen"
                Case "MD"
                    cmd.CommandText = "spmd_reg_selectByTglKdPMedis"
            End Select
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As DataTable = New DataTable("allregistrasi")
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                ' Parameters must match the procedure chosen above. For example, AsalPasien="RJ"
                ' with ServiceUnit="  " sends only @tglregistrasi. "RI" sends only @kdruang and
                ' ignores the date, and "MD" sends the date as @TglTrans with the unit as
                ' @KdPenunjangMedis.
                Select Case AsalPasien
                    Case "RJ"
                        If ServiceUnit.Trim.Length = 0 Then
                            ' AddWithValue is used here, while the other methods in this document
                            ' call Parameters.Add with a name and a value.
                            cmd.Parameters.AddWithValue("@tglregistrasi", TglRegistrasi)
                        Else
                            cmd.Parameters.AddWithValue("@tglregistrasi", TglRegistrasi)
                            cmd.Parameters.AddWithValue("@kdpoli", ServiceUnit)
                        End If
                    Case "RD"
                        cmd.Parameters.AddWithValue("@tglDatang", TglRegistrasi)
                    Case "RI"
                        cmd.Parameters.AddWithValue("@kdruang", ServiceUnit)
                    Case "MD"
                        cmd.Parameters.AddWithValue("@TglTrans", TglRegistrasi)
                        cmd.Parameters.AddWithValue("@KdPenunjangMedis", ServiceUnit)
                End Select

                _mainConnection.Open()
                adapter.Fill(dt)

                SelectByRegistrasi = dt
            Catch exp As Exception
                ExceptionManager.Publish(exp)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns the pharmacy prescription-confirmation list for the date in TglRencanaRealisasi.
        ''' It does not read or change any other field.
        ''' </summary>
        Public Function SelectKonfirmasiResep() As DataTable
            Dim cmd As SqlCommand = New SqlCommand
            cmd.CommandText = "spfm_KonfirmasiResepFarmasi"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As DataTable = New DataTable("md_WorkList")
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                ' The date is read from the field, so callers must set TglRencanaRealisasi before
                ' calling. An unset value passes DateTime's default.
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)

                _mainConnection.Open()
                adapter.Fill(dt)

                SelectKonfirmasiResep = dt
            Catch exp As Exception
                ExceptionManager.Publish(exp)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try
        End Function

#End Region

    End Class
End Namespace
