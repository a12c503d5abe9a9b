Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common


Namespace BussinessRules.RawatDarurat
    ''' <summary>
    ''' Data access for the medicine lines of an emergency-room prescription. Every method catches
    ''' its own exceptions and publishes them. Write methods report failure as False, and select
    ''' methods report it as Nothing, never by throwing. The exceptions are the connection opens in
    ''' Update and UpdateRekal.
    ''' </summary>
    Public Class resepDt
        Inherits BRInteractionBase
#Region " Class Member Declarations "
        ''' <summary>
        ''' Most setters reject Null with ArgumentOutOfRangeException. Counter, IkutObat, Expired,
        ''' Retur, Posting, Batal and Cito accept Null. Fields never set keep their Null default and
        ''' are sent to the database as NULL.
        ''' </summary>
        Private _jenis, _posting, _batal, _jamin, _racikan, _cito As SqlBoolean
        ''' <summary>
        ''' Text values of the line. Insert and Update send each of these except _noresep's partner
        ''' key fields as string parameters, SelectOne refills them with CStr, and Noresep is the
        ''' key read by almost every method below.
        ''' </summary>
        Private _kemas, _kemasO, _kduangr, _satresep, _aturan, _kdlokasi, _kdbarang, _noresep, _updater As SqlString
        Private _qtysatuan, _satobat, _jnjual As SqlString
        Private _lupdate, _expired As SqlDateTime
        ''' <summary>
        ''' Each SqlDouble field is sent as a float parameter by Insert and Update, and SelectOne
        ''' refills it through CDbl from the matching column.
        ''' </summary>
        Private _embalace, _embalaceO, _uangr, _qtykemasO, _hasil, _qtyresep, _tipe As SqlDouble
        ''' <summary>
        ''' Selisih, Hargajual, Jumlah, Diskon and DiskonPc are sent by Insert and Update from these
        ''' fields. UpdateRekal ignores these fields and takes the same values from each row of its
        ''' table instead.
        ''' </summary>
        Private _retur, _selisih, _hargajual, _qtyditagih, _jumlah, _diskon, _diskonpc As SqlDouble
        Private _counter, _ikutobat As SqlGuid
        ''' <summary>
        ''' Money values. Insert and Update send them from these fields, and SelectOne refills them
        ''' through CDec, which converts implicitly to SqlMoney.
        ''' </summary>
        Private _hpr, _hargadsr, _markup, _coverage As SqlMoney
        Private _noreg, _kddokter, _aturanPakaiLain As SqlString
        Private _ObatDalam As SqlBoolean
#End Region

#Region " Class Property Declarations "

        ''' <summary>
        ''' Key for almost every command here. It is declared as char(15) wherever the parameter
        ''' type is explicit, and as a string inferred from the value in the AddWithValue calls.
        ''' </summary>
        Public Property Noresep() As SqlString
            Get
                Return _noresep
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noresep", "Noresep can't be NULL")
                Else
                    _noresep = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' With Noresep, selects the single line for Update, UpdateIkutObat, Delete and SelectOne.
        ''' Insert does not read it, so after an insert this stays whatever it was until SelectOne
        ''' loads a row.
        ''' </summary>
        Public Property Counter() As SqlGuid
            Get
                Return _counter
            End Get
            Set(ByVal Value As SqlGuid)
                _counter = Value
            End Set
        End Property

        ''' <summary>
        ''' Read by UpdateIkutObat as the new value. UpdateQtyRObat and CheckStockForDetailObatR
        ''' read it as the medicine id, where Update uses Counter instead.
        ''' </summary>
        Public Property IkutObat() As SqlGuid
            Get
                Return _ikutobat
            End Get
            Set(ByVal Value As SqlGuid)
                _ikutobat = Value
            End Set
        End Property

        Public Property Kdlokasi() As SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdlokasi", "Kdlokasi can't be NULL")
                Else
                    _kdlokasi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Besides being stored, this flag decides whether Update runs the second quantity
        ''' procedure in the same transaction.
        ''' </summary>
        Public Property Jenis() As SqlBoolean
            Get
                Return _jenis
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jenis", "Jenis can't be NULL")
                Else
                    _jenis = Value
                End If
            End Set
        End Property

        Public Property Kdbarang() As SqlString
            Get
                Return _kdbarang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
                Else
                    _kdbarang = Value
                End If
            End Set
        End Property

        Public Property Tipe() As SqlDouble
            Get
                Return _tipe
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tipe", "Tipe can't be NULL")
                Else
                    _tipe = Value
                End If
            End Set
        End Property

        Public Property Qtysatuan() As SqlString
            Get
                Return _qtysatuan
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Qtysatuan", "Qtysatuan can't be NULL")
                Else
                    _qtysatuan = Value
                End If
            End Set
        End Property

        Public Property Satobat() As SqlString
            Get
                Return _satobat
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Satobat", "Satobat can't be NULL")
                Else
                    _satobat = Value
                End If
            End Set
        End Property
        Public Property Qtyresep() As SqlDouble
            Get
                Return _qtyresep
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Qtyresep", "Qtyresep can't be NULL")
                Else
                    _qtyresep = Value
                End If
            End Set
        End Property

        Public Property Satresep() As SqlString
            Get
                Return _satresep
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Satresep", "Satresep can't be NULL")
                Else
                    _satresep = Value
                End If
            End Set
        End Property

        Public Property Hasil() As SqlDouble
            Get
                Return _hasil
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Hasil", "Hasil can't be NULL")
                Else
                    _hasil = Value
                End If
            End Set
        End Property
        Public Property DiskonPc() As SqlDouble
            Get
                Return _diskonpc
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("DiskonPc", "DiskonPc can't be NULL")
                Else
                    _diskonpc = Value
                End If
            End Set
        End Property
        Public Property Hargajual() As SqlDouble
            Get
                Return _hargajual
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Hargajual", "Hargajual can't be NULL")
                Else
                    _hargajual = Value
                End If
            End Set
        End Property

        Public Property Selisih() As SqlDouble
            Get
                Return _selisih
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Selisih", "Selisih can't be NULL")
                Else
                    _selisih = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null is allowed and goes as NULL. SelectOne overwrites it only when the expired column
        ''' is not DBNull.
        ''' </summary>
        Public Property Expired() As SqlDateTime
            Get
                Return _expired
            End Get
            Set(ByVal Value As SqlDateTime)
                _expired = Value
            End Set
        End Property

        Public Property Aturan() As SqlString
            Get
                Return _aturan
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Aturan", "Aturan can't be NULL")
                Else
                    _aturan = Value
                End If
            End Set
        End Property

        Public Property Racikan() As SqlBoolean
            Get
                Return _racikan
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Racikan", "Racikan can't be NULL")
                Else
                    _racikan = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Null is accepted here, unlike the other SqlDouble properties.
        ''' </summary>
        Public Property Retur() As SqlDouble
            Get
                Return _retur
            End Get
            Set(ByVal Value As SqlDouble)
                _retur = Value
            End Set
        End Property
        Public Property Jamin() As SqlBoolean
            Get
                Return _jamin
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("jamin", "jamin can't be NULL")
                Else
                    _jamin = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null is accepted. SelectOne fills this field from the posting column.
        ''' </summary>
        Public Property Posting() As SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlBoolean)
                _posting = Value
            End Set
        End Property

        Public Property Embalace() As SqlDouble
            Get
                Return _embalace
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Embalace", "Embalace can't be NULL")
                Else
                    _embalace = Value
                End If
            End Set
        End Property

        Public Property EmbalaceO() As SqlDouble
            Get
                Return _embalaceO
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("EmbalaceO", "EmbalaceO can't be NULL")
                Else
                    _embalaceO = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null is accepted.
        ''' </summary>
        Public Property Batal() As SqlBoolean
            Get
                Return _batal
            End Get
            Set(ByVal Value As SqlBoolean)
                _batal = Value
            End Set
        End Property

        Public Property Kemas() As SqlString
            Get
                Return _kemas
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kemas", "Kemas can't be NULL")
                Else
                    _kemas = Value
                End If
            End Set
        End Property

        Public Property QtyKemasO() As SqlDouble
            Get
                Return _qtykemasO
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("QtyKemasO", "QtyKemasO can't be NULL")
                Else
                    _qtykemasO = Value
                End If
            End Set
        End Property

        Public Property KemasO() As SqlString
            Get
                Return _kemasO
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KemasO", "KemasO can't be NULL")
                Else
                    _kemasO = Value
                End If
            End Set
        End Property

        Public Property QtyDitagih() As SqlDouble
            Get
                Return _qtyditagih
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("QtyDitagih", "QtyDitagih can't be NULL")
                Else
                    _qtyditagih = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Doubles as the line's update stamp in Insert and Update and as the history date in
        ''' UpdateRekal, where only its date value is taken and the time is replaced by a fixed
        ''' string.
        ''' </summary>
        Public Property Lupdate() As SqlDateTime
            Get
                Return _lupdate
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Lupdate", "Lupdate can't be NULL")
                Else
                    _lupdate = Value
                End If
            End Set
        End Property
        Public Property Hpr() As SqlMoney
            Get
                Return _hpr
            End Get
            Set(ByVal Value As SqlMoney)

                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Hpr", "Hpr can't be NULL")
                Else
                    _hpr = Value
                End If

            End Set
        End Property

        Public Property HargaDsr() As SqlMoney
            Get
                Return _hargadsr
            End Get
            Set(ByVal Value As SqlMoney)

                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("HargaDsr", "HargaDsr can't be NULL")
                Else
                    _hargadsr = Value
                End If

            End Set
        End Property

        Public Property MarkUp() As SqlMoney
            Get
                Return _markup
            End Get
            Set(ByVal Value As SqlMoney)

                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("MarkUp", "MarkUp can't be NULL")
                Else
                    _markup = Value
                End If

            End Set
        End Property

        Public Property Coverage() As SqlMoney
            Get
                Return _coverage
            End Get
            Set(ByVal Value As SqlMoney)

                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Coverage", "Coverage can't be NULL")
                Else
                    _coverage = Value
                End If

            End Set
        End Property
        Public Property Jumlah() As SqlDouble
            Get
                Return _jumlah
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
                Else
                    _jumlah = Value
                End If
            End Set
        End Property
        Public Property Diskon() As SqlDouble
            Get
                Return _diskon
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Diskon", "Diskon can't be NULL")
                Else
                    _diskon = Value
                End If
            End Set
        End Property
        Public Property KdUangR() As SqlString
            Get
                Return _kduangr
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdUangR", "KdUangR can't be NULL")
                Else
                    _kduangr = Value
                End If
            End Set
        End Property
        Public Property UangR() As SqlDouble
            Get
                Return _uangr
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("UangR", "UangR can't be NULL")
                Else
                    _uangr = Value
                End If
            End Set
        End Property

        Public Property Updater() As SqlString
            Get
                Return _updater
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
                Else
                    _updater = Value
                End If
            End Set
        End Property
        Public Property Cito() As SqlBoolean
            Get
                Return _cito
            End Get
            Set(ByVal Value As SqlBoolean)
                _cito = Value
            End Set
        End Property
        ''' <summary>
        ''' Read only by SelectForReturRsp, which sends it as char(10).
        ''' </summary>
        Public Property JnJual() As SqlString
            Get
                Return _jnjual
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("JnJual", "JnJual can't be NULL")
                Else
                    _jnjual = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Read only by UpdateRekal, which trims it into the history's registration number. Insert
        ''' and Update do not send it.
        ''' </summary>
        Public Property noReg() As SqlString
            Get
                Return _noreg
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("noReg", "noReg can't be NULL")
                Else
                    _noreg = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read only by UpdateRekal for the history entry's doctor code.
        ''' </summary>
        Public Property kdDokter() As SqlString
            Get
                Return _kddokter
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdDokter", "kdDokter can't be NULL")
                Else
                    _kddokter = Value
                End If
            End Set
        End Property
        Public Property AturanPakaiLain() As SqlString
            Get
                Return _aturanPakaiLain
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("aturanPakaiLain", "Aturan Pakai Lain can't be NULL")
                Else
                    _aturanPakaiLain = Value
                End If
            End Set
        End Property

        Public Property ObatDalam() As SqlBoolean
            Get
                Return _ObatDalam
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("ObatDalam", "Obat Dalam can't be NULL")
                Else
                    _ObatDalam = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Without a connection string, Update and UpdateRekal cannot open their private
        ''' connection. Use the other constructor for those methods.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Update and UpdateRekal build their own SqlConnection from this string so that one
        ''' transaction can span several commands. The other methods use the shared _mainConnection.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ' Stored on the base class. Update and UpdateRekal read it back each time they build a
            ' new SqlConnection.
            Me.ConnectionString = strConnectionString
        End Sub

#End Region

#Region "Main Method"

        ''' <summary>
        ''' Inserts one line from the current property values. Counter is not sent, so the line's
        ''' key does not come from this object.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            ' Becomes True only when ExecuteNonQuery returns without an exception. The affected
            ' row count is not checked, so a procedure that inserts nothing still yields True.
            Dim IsSuccess As Boolean = False

            ' A new command per call, disposed in the Finally, so parameters never carry over
            ' between calls.
            Dim cmd As SqlCommand = New SqlCommand

            cmd.CommandText = "spfm_ResepRdDT_Insert"
            cmd.CommandType = CommandType.StoredProcedure
            ' The shared base connection. It is opened and closed within this method, so Insert
            ' cannot join a transaction started elsewhere.
            cmd.Connection = _mainConnection

            Try
                ' Add(name, value) takes the SQL type from each Sql* value. Null values such as an
                ' unset Expired, IkutObat or Cito go as database NULL.
                cmd.Parameters.Add("@snoresep", _noresep)
                ' The parameter order and names match Update's list, except that Update also sends
                ' @guidcounter as the key.
                cmd.Parameters.Add("@skdlokasi", _kdlokasi)
                cmd.Parameters.Add("@bjenis", _jenis)
                cmd.Parameters.Add("@skdbarang", _kdbarang)
                cmd.Parameters.Add("@ftipe", _tipe)
                cmd.Parameters.Add("@sqtysatuan", _qtysatuan)
                cmd.Parameters.Add("@ssatobat", _satobat)
                cmd.Parameters.Add("@fqtyresep", _qtyresep)
                cmd.Parameters.Add("@ssatresep", _satresep)
                cmd.Parameters.Add("@fhasil", _hasil)
                cmd.Parameters.Add("@fdiskonpc", _diskonpc)
                cmd.Parameters.Add("@fhargajual", _hargajual)
                cmd.Parameters.Add("@fselisih", _selisih)
                cmd.Parameters.Add("@daexpired", _expired)
                cmd.Parameters.Add("@saturan", _aturan)
                cmd.Parameters.Add("@bracikan", _racikan)
                cmd.Parameters.Add("@bjamin", _jamin)
                cmd.Parameters.Add("@fembalace", _embalace)
                cmd.Parameters.Add("@fembalaceO", _embalaceO)
                cmd.Parameters.Add("@skemas", _kemas)
                cmd.Parameters.Add("@fqtykemasO", _qtykemasO)
                cmd.Parameters.Add("@skemasO", _kemasO)
                cmd.Parameters.Add("@fqtyditagih", _qtyditagih)
                cmd.Parameters.Add("@dalupdate", _lupdate)
                cmd.Parameters.Add("@gikutobat", _ikutobat)
                cmd.Parameters.Add("@curhpr", _hpr)
                cmd.Parameters.Add("@curhargadsr", _hargadsr)
                cmd.Parameters.Add("@curmarkup", _markup)
                cmd.Parameters.Add("@curcoverage", _coverage)
                cmd.Parameters.Add("@fjumlah", _jumlah)
                cmd.Parameters.Add("@fdiskon", _diskon)
                cmd.Parameters.Add("@skduangr", _kduangr)
                cmd.Parameters.Add("@fuangr", _uangr)
                cmd.Parameters.Add("@supdater", _updater)
                cmd.Parameters.Add("@bcito", _cito)
                cmd.Parameters.Add("@aturanPakaiLain", _aturanPakaiLain)
                cmd.Parameters.Add("@ObatDalam", _ObatDalam)

                ' The connection is opened only after all parameters are added, and the Finally
                ' closes it even when the open or the command fails.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                ' Reached only if ExecuteNonQuery did not throw. Any exception skips it and leaves
                ' the result False.
                IsSuccess = True
            Catch ex As Exception
                ' The exception is published and swallowed, so callers see only the False result.
                ExceptionManager.Publish(ex)
            Finally
                ' Closing here returns the shared connection to its closed state, which the next
                ' method's Open expects.
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return IsSuccess
        End Function

        ''' <summary>
        ''' Updates one line, identified by Noresep and Counter. When Jenis is true, it also runs
        ''' the mixed quantity procedure. Both commands run on a private connection and one
        ''' transaction, so either both changes persist or neither does.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            ' True only after the commit succeeds. Any failure inside the Try leaves it False.
            Dim IsSuccess As Boolean = False

            ' A private connection is needed because the transaction below must cover two
            ' commands. The shared connection is opened and closed per call and cannot hold it.
            Dim cn As SqlConnection = New SqlConnection(Me.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand


            ' Holds the quantity procedure's name for the optional second command.
            Dim sbQty As System.Text.StringBuilder = New System.Text.StringBuilder
            sbQty.Append("spfm_ResepRDDT_UpdateQtyRObat")
            ' Opened outside the Try, so an open failure propagates to the caller instead of
            ' returning False.
            cn.Open()
            Dim trans As SqlTransaction
            Try
                ' Every command run on cn after this line must carry this transaction, or ADO.NET
                ' refuses to execute it.
                trans = cn.BeginTransaction
                With cmd
                    .CommandText = "spfm_ResepRdDT_Update"
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    ' Without this assignment ExecuteNonQuery would throw
                    ' InvalidOperationException, because cn has a pending local transaction.
                    .Transaction = trans
                End With

                ' Noresep and Counter together select the line that the procedure changes. The
                ' rest of the list mirrors Insert.
                cmd.Parameters.Add("@snoresep", _noresep)
                cmd.Parameters.Add("@guidcounter", _counter)
                cmd.Parameters.Add("@skdlokasi", _kdlokasi)
                cmd.Parameters.Add("@bjenis", _jenis)
                cmd.Parameters.Add("@skdbarang", _kdbarang)
                cmd.Parameters.Add("@ftipe", _tipe)
                cmd.Parameters.Add("@sqtysatuan", _qtysatuan)
                cmd.Parameters.Add("@ssatobat", _satobat)
                cmd.Parameters.Add("@fqtyresep", _qtyresep)
                cmd.Parameters.Add("@ssatresep", _satresep)
                cmd.Parameters.Add("@fhasil", _hasil)
                cmd.Parameters.Add("@fdiskonpc", _diskonpc)
                cmd.Parameters.Add("@fhargajual", _hargajual)
                cmd.Parameters.Add("@fselisih", _selisih)
                cmd.Parameters.Add("@daexpired", _expired)
                cmd.Parameters.Add("@saturan", _aturan)
                cmd.Parameters.Add("@bracikan", _racikan)
                cmd.Parameters.Add("@bjamin", _jamin)
                cmd.Parameters.Add("@fembalace", _embalace)
                cmd.Parameters.Add("@fembalaceO", _embalaceO)
                cmd.Parameters.Add("@skemas", _kemas)
                cmd.Parameters.Add("@fqtykemasO", _qtykemasO)
                cmd.Parameters.Add("@skemasO", _kemasO)
                cmd.Parameters.Add("@fqtyditagih", _qtyditagih)
                cmd.Parameters.Add("@dalupdate", _lupdate)
                cmd.Parameters.Add("@gikutobat", _ikutobat)
                cmd.Parameters.Add("@curhpr", _hpr)
                cmd.Parameters.Add("@curhargadsr", _hargadsr)
                cmd.Parameters.Add("@curmarkup", _markup)
                cmd.Parameters.Add("@curcoverage", _coverage)
                cmd.Parameters.Add("@fjumlah", _jumlah)
                cmd.Parameters.Add("@fdiskon", _diskon)
                cmd.Parameters.Add("@skduangr", _kduangr)
                cmd.Parameters.Add("@fuangr", _uangr)
                cmd.Parameters.Add("@supdater", _updater)
                cmd.Parameters.Add("@bcito", _cito)
                cmd.Parameters.Add("@aturanPakaiLain", _aturanPakaiLain)
                cmd.Parameters.Add("@ObatDalam", _ObatDalam)

                ' The line update runs first, so the quantity procedure sees the changed row
                ' within the same transaction.
                cmd.ExecuteNonQuery()

                ' Comparing a SqlBoolean yields a SqlBoolean, and If treats Null as false. An
                ' unset Jenis therefore skips the quantity step.
                If _jenis = True Then
                    ' Created only when Jenis is true, and bound to the same connection and
                    ' transaction as the line update.
                    Dim cmdR As SqlCommand = New SqlCommand
                    With cmdR
                        .CommandText = sbQty.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = cn
                        .Transaction = trans

                        With .Parameters
                            ' AddWithValue takes the SQL type from each Sql* value, so a Null
                            ' field goes as database NULL.
                            .AddWithValue("@noresep", _noresep)
                            ' In this call, @IDObat receives Counter. UpdateQtyRObat sends
                            ' IkutObat to the same procedure.
                            .AddWithValue("@IDObat", _counter)
                            ' The same Qtyresep just written to the line is passed on to the
                            ' quantity procedure.
                            .AddWithValue("@qtyResep", _qtyresep)
                        End With

                        ' If this throws, control jumps to the Catch before Commit, and the line
                        ' update is rolled back too.
                        cmdR.ExecuteNonQuery()
                    End With
                End If

                ' Commit happens only after both commands succeed. A failure in the quantity step
                ' also undoes the line update.
                trans.Commit()
                ' Set only after Commit returns, so True means both changes are stored.
                IsSuccess = True
            Catch ex As Exception
                trans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                ' Closing cn after a commit or rollback ends the private connection for this call.
                ' A new one is built on the next Update.
                cn.Close()
                cmd.Dispose()
            End Try

            Return IsSuccess
        End Function
        ''' <summary>
        ''' Changes only the IkutObat of the line given by Noresep and Counter. An unset IkutObat is
        ''' sent as NULL.
        ''' </summary>
        Public Function UpdateIkutObat() As Boolean
            ' True only if the single command returns without an exception. The affected row count
            ' is not checked.
            Dim IsSuccess As Boolean = False

            Dim cmd As SqlCommand = New SqlCommand

            ' A narrower update than Update. Only the two key parameters and the new IkutObat are
            ' sent, so other columns of the line are not in the parameter list.
            cmd.CommandText = "spfm_ResepRdDT_UpdateIkutObat"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                ' Declared as char(15) to match the prescription number parameter of the
                ' procedure.
                cmd.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                ' A uniqueidentifier is 16 bytes. An unset Counter goes as NULL.
                cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
                cmd.Parameters.Add(New SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ikutobat))

                ' The shared connection is opened only after the parameters are built, and the
                ' Finally closes it.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                IsSuccess = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return IsSuccess
        End Function
        ''' <summary>
        ''' Recalculates the prices of several lines and rewrites the prescription's billing history
        ''' in one transaction. Returns False without touching the database when the table is
        ''' Nothing or has no rows. The passed table is always disposed in the Finally block,
        ''' whatever the outcome, so callers must not use it after this call.
        ''' </summary>
        Function UpdateRekal(ByVal detilRow As DataTable) As Boolean
            ' True only after the commit. Early exits and failures both return False.
            Dim IsSuccess As Boolean = False
            ' Built before the guards, but opened only after both guards pass, so an empty table
            ' never opens a connection.
            Dim cn As SqlConnection = New SqlConnection(Me.ConnectionString)

            ' With Nothing or zero rows, the method returns at once without opening a connection
            ' or starting a transaction.
            If detilRow Is Nothing Then Return False
            If detilRow.Rows.Count = 0 Then Return False
            ' These locals are reused and overwritten for every row in the loop below.
            Dim noResepDetil As String
            Dim idDetailObat As Guid
            Dim trans As SqlTransaction

            Dim harga, coverageDetil, markupDetil, selisihDetil As Decimal
            Dim diskonPcDetil, diskonDetil, jumlahDetil As Decimal

            Dim sbUpdate As System.Text.StringBuilder = New Text.StringBuilder
            ' Per-row update procedure. A fresh command is built for each row from this name.
            sbUpdate.Append("spfm_ResepRdDT_UpdateRekal")

            Dim sbHapusHisto As System.Text.StringBuilder = New Text.StringBuilder
            ' Procedure that clears the prescription's history before it is written again.
            sbHapusHisto.Append("sprd_DtTransaksi_DeleteByNoResep")

            ' The connection is opened outside the Try, so a failure to open reaches the caller as
            ' an exception instead of a False result.
            cn.Open()
            Try
                ' One transaction covers every row update, the history delete and the history
                ' write.
                trans = cn.BeginTransaction

                ' Every row needs the columns noresep, counter, markup, harga, selisih, coverage,
                ' diskonpc, diskon and jumlah. A missing column, or a DBNull that cannot be
                ' converted to Decimal or Guid, throws here, and the whole transaction is rolled
                ' back.
                For i As Integer = 0 To detilRow.Rows.Count - 1
                    ' A new command per row, so each row gets its own parameter set. Reusing one
                    ' command would pile up duplicate parameter names.
                    Dim cmdDetil As SqlCommand = New SqlCommand

                    With cmdDetil
                        .CommandText = sbUpdate.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = cn
                        .Transaction = trans

                    End With
                    ' The row's own noresep selects the line to change. The implicit conversion
                    ' from Object needs the column to hold text or something convertible to it.
                    noResepDetil = detilRow.Rows(i)("noresep")
                    ' The counter column must hold a Guid. Any other value, DBNull included,
                    ' throws here and the whole transaction rolls back.
                    idDetailObat = detilRow.Rows(i)("counter")
                    ' Each money or numeric column is converted implicitly to Decimal. For
                    ' example, a Double 12.5 in the column becomes 12.5D.
                    markupDetil = detilRow.Rows(i)("markup")
                    ' The harga column feeds the @fhargajual parameter, so the table uses a
                    ' different name than the stored column.
                    harga = detilRow.Rows(i)("harga")
                    selisihDetil = detilRow.Rows(i)("selisih")
                    coverageDetil = detilRow.Rows(i)("coverage")
                    diskonPcDetil = detilRow.Rows(i)("diskonpc")
                    diskonDetil = detilRow.Rows(i)("diskon")
                    jumlahDetil = detilRow.Rows(i)("jumlah")


                    With cmdDetil.Parameters
                        ' Unlike the history step, this uses the row's noresep, so each row can
                        ' name its own prescription here.
                        .Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noResepDetil))
                        ' With the row's noresep, this Guid picks the single line to recalculate.
                        .Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, idDetailObat))


                        ' Decimal values are converted to Double for the float parameters. Exact
                        ' values such as 12.5 stay exact, but a value like 0.1 is stored as the
                        ' nearest double, not as an exact 0.1.
                        .Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Convert.ToDouble(diskonPcDetil)))
                        ' Converted to Double because the parameter is declared as Float.
                        .Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Convert.ToDouble(harga)))
                        .Add(New SqlParameter("@fselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Convert.ToDouble(selisihDetil)))
                        ' Markup and coverage go as money, scale 4, so they keep the Decimal value
                        ' without the Double step.
                        .Add(New SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, markupDetil))
                        .Add(New SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, coverageDetil))
                        ' Jumlah and Diskon follow the same Decimal-to-Double path as the other
                        ' float parameters.
                        .Add(New SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Convert.ToDouble(jumlahDetil)))
                        .Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Convert.ToDouble(diskonDetil)))
                    End With
                    ' Runs inside the transaction. A failure in any row stops the loop and rolls
                    ' back the rows already updated.
                    cmdDetil.ExecuteNonQuery()
                Next

                ' This step must follow the line updates and come before the history is written.
                ' The old history rows for the prescription are removed, then rebuilt from the
                ' recalculated lines, all inside the same transaction.
                Dim cmdHapus As SqlCommand = New SqlCommand
                ' The delete command is bound to the same connection and transaction as the row
                ' updates.
                With cmdHapus
                    .CommandText = sbHapusHisto.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    .Transaction = trans

                End With

                With cmdHapus.Parameters
                    ' The history is deleted and rewritten for this object's Noresep, not for the
                    ' noresep of each row. Every row in the table should therefore belong to the
                    ' prescription set on this object.
                    .Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                End With
                ' Rows deleted here are not gone for good until the commit below. A later failure
                ' restores them.
                cmdHapus.ExecuteNonQuery()

                ' Noresep, noReg, kdDokter, Updater and Lupdate must be set before the call.
                ' Reading .Value on a null Sql value throws, which rolls back every line update
                ' made above.
                Dim cmdHisto As History = New History
                With cmdHisto
                    ' Value on a Null SqlString throws, so Noresep must be set. Trim removes the
                    ' padding that a char(15) value can carry.
                    .noTransaksi = Me._noresep.Value.Trim
                    .nomorRegistrasi = Me._noreg.Value.Trim
                    ' Only the date part matters here, since the time is given separately below.
                    .tglTransaksi = Me.Lupdate.Value
                    ' The history entry always gets the fixed time "12:00", whatever the time of
                    ' Lupdate.
                    .JamTransaksi = "12:00"
                    ' Read through the property, which still yields a Null value if the field was
                    ' never set, so .Value throws in that case.
                    .updater = Me.Updater.Value.Trim
                    .KdDokter = Me._kddokter.Value.Trim
                    ' The history object is handed the open connection and the transaction, so its
                    ' work runs on the same connection as the updates above.
                    .writeTopmedisrd_Rekal(cn, trans)
                    ' Disposed immediately after the write, inside the Try, so a failing Dispose
                    ' would also roll back the transaction.
                    .Dispose()
                End With
                cmdHisto = Nothing

                ' The single commit point for every line update, the history delete and the
                ' history write.
                trans.Commit()
                IsSuccess = True
            Catch ex As Exception
                ' Any failure after BeginTransaction undoes both the line updates and the history
                ' changes, so the lines and the history never disagree.
                trans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                ' The caller's table is disposed here on every path, including success. Setting
                ' the parameter to Nothing changes only the local reference, not the caller's
                ' variable.
                If Not detilRow Is Nothing Then detilRow.Dispose()
                detilRow = Nothing
                If Not cn Is Nothing Then
                    ' cn may already be closed if opening failed earlier, so Close is called only
                    ' when it is open, and Dispose follows in either case.
                    If cn.State = ConnectionState.Open Then cn.Close()
                    cn.Dispose()
                    cn = Nothing
                End If
            End Try

            Return IsSuccess
        End Function
        ''' <summary>
        ''' Deletes the single line identified by Noresep together with Counter.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            ' True when the delete command runs without an exception, even if no row matched.
            Dim IsSuccess As Boolean = False

            Dim cmd As SqlCommand = New SqlCommand

            cmd.CommandText = "spfm_ResepRdDT_Delete"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                ' Noresep and Counter together select one line. An unset Counter goes as NULL.
                cmd.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))

                ' Opened only after the parameters are built, and closed again in the Finally.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                IsSuccess = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return IsSuccess
        End Function
        ''' <summary>
        ''' Only Noresep is sent, so the procedure works on the prescription as a whole rather than
        ''' on one line.
        ''' </summary>
        Function DeleteByNoResep() As Boolean
            ' True when the command runs without an exception. The number of rows removed is not
            ' reported.
            Dim IsSuccess As Boolean = False

            Dim cmd As SqlCommand = New SqlCommand

            cmd.CommandText = "spfm_ResepRdDT_DeleteByNoResep"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                ' Only the prescription number is sent, as char(15).
                cmd.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                IsSuccess = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return IsSuccess
        End Function
        ''' <summary>
        ''' Returns the lines of the prescription in Noresep, or Nothing when the call fails.
        ''' </summary>
        Public Overloads Function SelectByNoResep() As DataTable
            ' Left as Nothing unless Fill succeeds, which is how failure reaches the caller.
            Dim dt As DataTable
            Dim cmd As SqlCommand = New SqlCommand
            cmd.CommandText = "spfm_resepRddt_SelectByNoResep"
            cmd.CommandType = CommandType.StoredProcedure
            ' Every row of the result lands in a table named fm_dtreseprd, which callers can use
            ' to find it by name.
            Dim dtResult As DataTable = New DataTable("fm_dtreseprd")
            ' The adapter holds cmd as its select command, so the connection set on the next line
            ' still reaches Fill.
            Dim DataAdapter As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))

                ' Opened explicitly, so Fill leaves the connection open and the Finally closes it.
                _mainConnection.Open()
                ' A prescription with no lines gives a table with its columns and zero rows, not
                ' Nothing.
                DataAdapter.Fill(dtResult)

                dt = dtResult
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                DataAdapter.Dispose()
            End Try

            Return dt
        End Function

        ''' <summary>
        ''' Lists lines of the prescription for returns, filtered by JnJual as char(10). Both
        ''' Noresep and JnJual must be set. Returns Nothing on failure.
        ''' </summary>
        Public Overloads Function SelectForReturRsp() As DataTable
            ' Stays Nothing when any step fails.
            Dim dt As DataTable
            Dim cmd As SqlCommand = New SqlCommand
            cmd.CommandText = "spfm_ReturResepRd_SelectResep"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dtResult As DataTable = New DataTable("fm_dtreseprd")
            Dim DataAdapter As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                ' Both filters are char parameters. A Null Noresep or JnJual goes as NULL.
                cmd.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                cmd.Parameters.Add(New SqlParameter("@sjnjual", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jnjual))

                _mainConnection.Open()
                ' No rows still yields an empty table rather than Nothing.
                DataAdapter.Fill(dtResult)

                dt = dtResult
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                DataAdapter.Dispose()
            End Try

            Return dt
        End Function
        Public Overloads Function SelectForReturRspOdc() As DataTable
            Dim dt As DataTable


            Return dt
        End Function

        ''' <summary>
        ''' Returns every line, with no filter. Returns Nothing on failure.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            ' Stays Nothing on failure. An empty result gives an empty table.
            Dim dt As DataTable
            Dim cmd As SqlCommand = New SqlCommand
            ' No parameters are sent, so every line the procedure returns is loaded into memory at
            ' once.
            cmd.CommandText = "spfm_ResepRdDT_SelectAll"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dtResult As DataTable = New DataTable("fm_dtreseprd")
            Dim DataAdapter As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                ' Opened here so that Fill does not manage the connection itself. The Finally
                ' closes it.
                _mainConnection.Open()
                DataAdapter.Fill(dtResult)

                dt = dtResult
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                DataAdapter.Dispose()
            End Try

            Return dt
        End Function

        ''' <summary>
        ''' Loads the row of the current Noresep and Counter into the fields. Returns the table,
        ''' empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Only the key fields go out. The row that comes back then overwrites the fields
            ' below.
            Dim table As DataTable = ExecuteTable("spfm_ResepRdDT_SelectOne", _
                New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep), _
                New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
            ' An empty table or Nothing leaves every field unchanged, so the caller must check the
            ' result before trusting the properties.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                ' Only the first row is read, even if the procedure returns more.
                With table.Rows(0)
                    ' Fields are set directly, not through the property setters. A DBNull column
                    ' leaves the old value in place, so a reused object can keep data from an
                    ' earlier line.
                    If Not IsDBNull(.Item("noresep")) Then _noresep = CStr(.Item("noresep"))
                    If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                    ' CBool gives a Boolean that widens implicitly to SqlBoolean.
                    If Not IsDBNull(.Item("jenis")) Then _jenis = CBool(.Item("jenis"))
                    If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                    If Not IsDBNull(.Item("tipe")) Then _tipe = CDbl(.Item("tipe"))
                    If Not IsDBNull(.Item("qtysatuan")) Then _qtysatuan = CStr(.Item("qtysatuan"))
                    If Not IsDBNull(.Item("satobat")) Then _satobat = CStr(.Item("satobat"))
                    If Not IsDBNull(.Item("qtyresep")) Then _qtyresep = CDbl(.Item("qtyresep"))
                    If Not IsDBNull(.Item("satresep")) Then _satresep = CStr(.Item("satresep"))
                    If Not IsDBNull(.Item("hasil")) Then _hasil = CDbl(.Item("hasil"))
                    If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
                    If Not IsDBNull(.Item("hargajual")) Then _hargajual = CDbl(.Item("hargajual"))
                    If Not IsDBNull(.Item("selisih")) Then _selisih = CDbl(.Item("selisih"))
                    ' CDate yields a Date that converts to SqlDateTime. That type's range starts
                    ' in the year 1753, so an earlier date would throw here.
                    If Not IsDBNull(.Item("expired")) Then _expired = CDate(.Item("expired"))
                    If Not IsDBNull(.Item("aturan")) Then _aturan = CStr(.Item("aturan"))
                    If Not IsDBNull(.Item("racikan")) Then _racikan = CBool(.Item("racikan"))
                    If Not IsDBNull(.Item("jamin")) Then _jamin = CBool(.Item("jamin"))
                    If Not IsDBNull(.Item("embalace")) Then _embalace = CDbl(.Item("embalace"))
                    If Not IsDBNull(.Item("embalaceO")) Then _embalaceO = CDbl(.Item("embalaceO"))
                    If Not IsDBNull(.Item("kemas")) Then _kemas = CStr(.Item("kemas"))
                    If Not IsDBNull(.Item("qtykemasO")) Then _qtykemasO = CDbl(.Item("qtykemasO"))
                    If Not IsDBNull(.Item("kemasO")) Then _kemasO = CStr(.Item("kemasO"))
                    If Not IsDBNull(.Item("qtyditagih")) Then _qtyditagih = CDbl(.Item("qtyditagih"))
                    If Not IsDBNull(.Item("lupdate")) Then _lupdate = CDate(.Item("lupdate"))
                    ' The column must hold a Guid. CType does not convert text here, so a string
                    ' value would throw.
                    If Not IsDBNull(.Item("ikutobat")) Then _ikutobat = CType(.Item("ikutobat"), Guid)
                    ' CDec gives a Decimal that converts implicitly to SqlMoney.
                    If Not IsDBNull(.Item("hpr")) Then _hpr = CDec(.Item("hpr"))
                    If Not IsDBNull(.Item("hargadsr")) Then _hargadsr = CDec(.Item("hargadsr"))
                    If Not IsDBNull(.Item("markup")) Then _markup = CDec(.Item("markup"))
                    If Not IsDBNull(.Item("coverage")) Then _coverage = CDec(.Item("coverage"))
                    If Not IsDBNull(.Item("jumlah")) Then _jumlah = CDbl(.Item("jumlah"))
                    If Not IsDBNull(.Item("diskon")) Then _diskon = CDbl(.Item("diskon"))
                    If Not IsDBNull(.Item("kduangr")) Then _kduangr = CStr(.Item("kduangr"))
                    If Not IsDBNull(.Item("uangr")) Then _uangr = CDbl(.Item("uangr"))
                    If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                    If Not IsDBNull(.Item("cito")) Then _cito = CBool(.Item("cito"))
                    If Not IsDBNull(.Item("aturanPakaiLain")) Then _aturanPakaiLain = CStr(.Item("aturanPakaiLain"))
                    If Not IsDBNull(.Item("ObatDalam")) Then _ObatDalam = CBool(.Item("ObatDalam"))
                    ' The row's own counter is written back, replacing the value that was used as
                    ' the lookup key.
                    If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
                    If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' Fills a selection list for the prescription in Noresep. Returns Nothing on failure.
        ''' </summary>
        Public Function SelectddlResep() As DataTable
            ' Nothing on failure, and an empty table when the prescription has no matching rows.
            Dim dt As DataTable
            Dim cmd As SqlCommand = New SqlCommand
            ' Filtered only by Noresep, as char(15).
            cmd.CommandText = "spfm_ResepRd_ddlRacikan"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dtResult As DataTable = New DataTable("fm_dtreseprd")
            Dim DataAdapter As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                _mainConnection.Open()
                ' The connection was opened just before, so Fill leaves it open and the Finally
                ' closes it.
                DataAdapter.Fill(dtResult)

                dt = dtResult
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                DataAdapter.Dispose()
            End Try

            Return dt
        End Function

        ''' <summary>
        ''' Runs the mixed quantity procedure alone, on the shared connection and without a
        ''' transaction. Noresep, IkutObat and Qtyresep must be set first.
        ''' </summary>
        Public Function UpdateQtyRObat() As Boolean
            ' True when the procedure returns without an exception. No transaction covers this
            ' call.
            Dim IsSuccess As Boolean = False

            Dim cmd As SqlCommand = New SqlCommand
            cmd.CommandText = "spfm_ResepRDDT_UpdateQtyRObat"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                With cmd
                    ' AddWithValue infers each type from the Sql* value, so Null fields are sent
                    ' as NULL.
                    .Parameters.AddWithValue("@noresep", _noresep)
                    ' @IDObat receives IkutObat here, not Counter as in Update.
                    .Parameters.AddWithValue("@IDObat", _ikutobat)
                    ' Qtyresep must hold the quantity to apply before this call. Update sends the
                    ' same value in its own transaction.
                    .Parameters.AddWithValue("@qtyResep", _qtyresep)
                End With
                ' Opened after the parameters are built, and closed in the Finally even when the
                ' call fails.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                IsSuccess = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
            Return IsSuccess
        End Function

        ''' <summary>
        ''' Returns the stock check for the line given by Noresep, IkutObat and Qtyresep, in the
        ''' given store and location. Returns Nothing when the call fails, so callers must tell
        ''' Nothing apart from an empty table.
        ''' </summary>
        Function CheckStockForDetailObatR(ByVal kdgudang As String, ByVal kdlokasi As String) As DataTable
            ' Nothing unless Fill completes.
            Dim dt As DataTable
            Dim cmd As SqlCommand = New SqlCommand
            cmd.CommandText = "spfm_checkStockDetailObatRD"
            cmd.CommandType = CommandType.StoredProcedure
            ' This result table is named fm_dtresep, unlike the fm_dtreseprd of the other selects.
            ' Code that looks the table up by name must use this name.
            Dim dtResult As DataTable = New DataTable("fm_dtresep")
            Dim DataAdapter As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                With cmd
                    ' Noresep, IkutObat and Qtyresep come from the object's fields, so they must
                    ' be set before the call. Only the store and location come from the arguments.
                    .Parameters.AddWithValue("@NoResep", _noresep)
                    .Parameters.AddWithValue("@idObat", _ikutobat)
                    .Parameters.AddWithValue("@qtyResep", _qtyresep)
                    ' AddWithValue with a Nothing string leaves the parameter without a value.
                    ' Pass DBNull.Value to send NULL.
                    .Parameters.AddWithValue("@kdGudang", kdgudang)
                    ' The kdlokasi argument is sent, not the Kdlokasi property, so the two can
                    ' differ.
                    .Parameters.AddWithValue("@kdLokasi", kdlokasi)
                End With

                _mainConnection.Open()
                ' The stock result is returned as filled. This method does not read it.
                DataAdapter.Fill(dtResult)

                dt = dtResult
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                DataAdapter.Dispose()
            End Try
            Return dt
        End Function



#End Region

    End Class

End Namespace
