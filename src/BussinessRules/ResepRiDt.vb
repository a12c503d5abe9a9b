Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.FrameWork

Namespace BussinessRules
    ''' <summary>
    ''' Holds one prescription item as SqlTypes fields and maps those fields onto stored procedures.
    ''' Insert, Update and the delete methods write rows, the Select methods read into DataTables,
    ''' and SelectOne, SelectOneByCounter and FillFromFirstLine copy values back into the fields. A
    ''' caller sets the key properties first and then calls a method, and the fields are the only
    ''' state carried between calls. Many methods open and close _mainConnection themselves, so
    ''' calls on one instance must run one at a time, because SqlConnection.Open throws on a
    ''' connection that is already open.
    ''' </summary>
    Public Class ResepRiDt
        Inherits BRInteractionBase

        ''' <summary>
        ''' Every field starts as its SqlTypes Null. Most setters below reject Null, but a field
        ''' that was never assigned is still sent to the procedures as NULL.
        ''' </summary>
        Dim _noresep As SqlTypes.SqlString
        Dim _noreg As SqlTypes.SqlString
        Dim _counter As SqlTypes.SqlGuid
        ''' <summary>
        ''' Filled from the first returned row by FillFromFirstLine, which SelectByNoResep,
        ''' SelectByNoResepNomorFM, SelectNomorfmUtama_ByNoResep and SelectOneByCounter all call.
        ''' Any of those lookups therefore overwrites a value a caller set before.
        ''' </summary>
        Dim _nomorfm As SqlTypes.SqlString
        Dim _nobuktiri As SqlTypes.SqlString
        Dim _ikutobat As SqlTypes.SqlGuid
        Dim _kdlokasi As SqlTypes.SqlString
        Dim _jenis As SqlTypes.SqlBoolean
        Dim _kdbarang As SqlTypes.SqlString
        Dim _tipe As SqlTypes.SqlDouble
        ''' <summary>
        ''' Held as text and sent as Char(10), unlike Qtyresep, which is a Double sent as Float. A
        ''' number stored here is passed as its characters, not as a numeric value.
        ''' </summary>
        Dim _qtysatuan As SqlTypes.SqlString
        Dim _satobat As SqlTypes.SqlString
        Dim _qtyresep As SqlTypes.SqlDouble
        Dim _satresep As SqlTypes.SqlString
        Dim _hasil As SqlTypes.SqlDouble
        Dim _diskonpc As SqlTypes.SqlDouble
        Dim _hargajual As SqlTypes.SqlDouble
        Dim _selisih As SqlTypes.SqlDouble
        ''' <summary>
        ''' The only date field whose setter has no Null check. SelectOne sets it only when the
        ''' "expired" column is not DBNull, so a load can leave an earlier value in place.
        ''' </summary>
        Dim _expired As SqlTypes.SqlDateTime
        Dim _aturan As SqlTypes.SqlString
        Dim _racikan As SqlTypes.SqlBoolean
        Dim _retur As SqlTypes.SqlDouble
        Dim _jamin As SqlTypes.SqlBoolean
        Dim _posting As SqlTypes.SqlBoolean
        Dim _embalace As SqlTypes.SqlDouble
        Dim _embalaceO As SqlTypes.SqlDouble
        Dim _batal As SqlTypes.SqlBoolean
        Dim _kemas As SqlTypes.SqlString
        Dim _kemasO As SqlTypes.SqlString
        Dim _qtykemasO As SqlTypes.SqlDouble
        Dim _qtyditagih As SqlTypes.SqlDouble
        Dim _lupdate As SqlTypes.SqlDateTime
        ''' <summary>
        ''' The four SqlMoney fields go out as Money parameters with precision 19 and scale 4,
        ''' matching the four decimal places SqlMoney holds. SelectOne converts the stored values
        ''' back with CDec.
        ''' </summary>
        Dim _hpr As SqlTypes.SqlMoney
        Dim _hargadsr As SqlTypes.SqlMoney
        Dim _markup As SqlTypes.SqlMoney
        Dim _coverage As SqlTypes.SqlMoney
        Dim _jumlah As SqlTypes.SqlDouble
        Dim _diskon As SqlTypes.SqlDouble
        ''' <summary>
        ''' Sent as Char(2), the shortest fixed-size parameter in this class.
        ''' </summary>
        Dim _kduangr As SqlTypes.SqlString
        Dim _uangr As SqlTypes.SqlDouble
        Dim _updater As SqlTypes.SqlString
        Dim _cito As SqlTypes.SqlBoolean
        Dim _obatjadi As SqlTypes.SqlBoolean
        Dim _tambahan As SqlTypes.SqlBoolean
        Dim _jnjual As SqlTypes.SqlString
        Dim _nmdesc1 As SqlTypes.SqlString
        Dim _nmbarang As SqlTypes.SqlString
        ''' <summary>
        ''' _kddokter, _kdkelas, _kdruang and _kdcharge are read only in UpdateRekal's fByrFm False
        ''' branch, where each must be non-Null. No select in this class fills them, so the caller
        ''' must set all four before that call.
        ''' </summary>
        Dim _kddokter As SqlTypes.SqlString
        Dim _kdkelas As SqlTypes.SqlString
        Dim _kdruang As SqlTypes.SqlString
        Dim _kdcharge As SqlTypes.SqlString
        Dim _byrfm As SqlTypes.SqlBoolean

        ''' <summary>
        ''' Insert and Update send both fields through the two-argument SqlParameter constructor.
        ''' SqlClient therefore infers NVarChar and Bit from the SqlTypes values instead of using
        ''' fixed sizes. SelectOne fills them from the "aturanPakaiLain" and "ObatDalam" columns.
        ''' </summary>
        Private _aturanPakaiLain As SqlTypes.SqlString
        Private _ObatDalam As SqlTypes.SqlBoolean

        ''' <summary>
        ''' Assigns nothing. Only the other constructor sets ConnectionString, which Update and
        ''' UpdateRekal use to build their own connection.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Update and UpdateRekal open their own connections from ConnectionString. The other
        ''' methods use _mainConnection.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub
        ''' <summary>
        ''' Runs on _mainConnection, which is opened and closed on every call. No counter is sent,
        ''' so Counter plays no part in an insert. Nobuktiri, Retur, Posting, Batal and JnJual are
        ''' not sent either. On failure the exception is published, not rethrown, and the function
        ''' returns False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            ' Created before the Try, so the Finally can always dispose it, even when adding a
            ' parameter throws.
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ResepRiDT_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' The connection is only attached here. It stays closed until every parameter is in
            ' place.
            cmdToExecute.Connection = _mainConnection

            'Add Parameter
            Try
                ' Char parameters have fixed sizes: 15 for noresep and nomorfm, 5 for lokasi and
                ' kemas, 10 for barang and the units, 30 for aturan, 2 for kduangr. SqlClient
                ' truncates longer input values to that size.
                cmdToExecute.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                cmdToExecute.Parameters.Add(New SqlParameter("@snomorfm", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nomorfm))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                ' Bit parameters use size 1 and precision 1. A Null SqlBoolean goes through as
                ' NULL, which the procedure sees differently from False.
                cmdToExecute.Parameters.Add(New SqlParameter("@bjenis", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _jenis))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                ' Float parameters use size 8, the width of a SQL float. SqlClient applies
                ' precision and scale only to decimal and numeric types, so the 38 and 0 given
                ' here do not change the value sent.
                cmdToExecute.Parameters.Add(New SqlParameter("@ftipe", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _tipe))
                cmdToExecute.Parameters.Add(New SqlParameter("@sqtysatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _qtysatuan))
                cmdToExecute.Parameters.Add(New SqlParameter("@ssatobat", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satobat))
                cmdToExecute.Parameters.Add(New SqlParameter("@fqtyresep", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyresep))
                cmdToExecute.Parameters.Add(New SqlParameter("@ssatresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satresep))
                cmdToExecute.Parameters.Add(New SqlParameter("@fhasil", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _hasil))
                cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
                cmdToExecute.Parameters.Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _hargajual))
                cmdToExecute.Parameters.Add(New SqlParameter("@fselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _selisih))
                ' Expired is the only parameter marked nullable, and its setter, unlike most,
                ' accepts Null.
                cmdToExecute.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _expired))
                cmdToExecute.Parameters.Add(New SqlParameter("@saturan", SqlDbType.Char, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _aturan))
                cmdToExecute.Parameters.Add(New SqlParameter("@bracikan", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _racikan))
                cmdToExecute.Parameters.Add(New SqlParameter("@bjamin", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _jamin))
                cmdToExecute.Parameters.Add(New SqlParameter("@fembalace", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalace))
                cmdToExecute.Parameters.Add(New SqlParameter("@fembalaceO", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
                cmdToExecute.Parameters.Add(New SqlParameter("@skemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemas))
                cmdToExecute.Parameters.Add(New SqlParameter("@fqtykemasO", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasO))
                cmdToExecute.Parameters.Add(New SqlParameter("@skemasO", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasO))
                cmdToExecute.Parameters.Add(New SqlParameter("@fqtyditagih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyditagih))
                ' Lupdate is sent exactly as the caller set it. Nothing here stamps the current
                ' time, so the caller must supply it.
                cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate))
                ' The IkutObat setter has no Null check, so an unset value goes to the procedure
                ' as NULL.
                cmdToExecute.Parameters.Add(New SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ikutobat))

                ' SqlMoney values match the Money type directly. For example, a caller's 1500.25
                ' is stored as 1500.2500.
                cmdToExecute.Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hpr))
                cmdToExecute.Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargadsr))
                cmdToExecute.Parameters.Add(New SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _markup))
                cmdToExecute.Parameters.Add(New SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _coverage))

                cmdToExecute.Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _jumlah))
                cmdToExecute.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskon))
                cmdToExecute.Parameters.Add(New SqlParameter("@skduangr", SqlDbType.Char, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangr))
                cmdToExecute.Parameters.Add(New SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangr))
                cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                cmdToExecute.Parameters.Add(New SqlParameter("@bcito", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _cito))
                cmdToExecute.Parameters.Add(New SqlParameter("@btambahan", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _tambahan))

                ' These two parameters take their type from the SqlTypes value. If never set, the
                ' fields stay Null and are sent as NULL.
                cmdToExecute.Parameters.Add(New SqlParameter("@aturanPakaiLain", _aturanPakaiLain))
                cmdToExecute.Parameters.Add(New SqlParameter("@ObatDalam", _ObatDalam))

                'Open connection.
                _mainConnection.Open()

                'Execute query.
                cmdToExecute.ExecuteNonQuery()

                ' Returns True as soon as ExecuteNonQuery completes. The count of affected rows is
                ' not checked, so a procedure that inserts nothing still reports success.
                Return True
            Catch ex As Exception
                ' The Catch has no Return, so after publishing, the function ends with the default
                ' Boolean, False.
                ExceptionManager.Publish(ex)
            Finally
                ' Runs on every path, including right after Return True, so the shared connection
                ' is closed before the caller continues.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Runs on its own connection built from ConnectionString, not on _mainConnection. Both
        ''' calls share one transaction, so the row update and the quantity update below either both
        ''' commit or both roll back. The connection is opened before the Try. After publishing an
        ''' exception the function returns False.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            ' Built before the connection opens. It gets its connection and transaction inside the
            ' Try.
            Dim cmdToExecute As SqlCommand = New SqlCommand
            ' A private connection, so this method never opens or closes _mainConnection. A caller
            ' can run it while another method of this instance holds the shared one.
            Dim myConnection As New SqlClient.SqlConnection(ConnectionString)

            ' Holds the quantity procedure's name, which the Jenis branch below uses as its
            ' CommandText.
            Dim sSPU_InsHistoryBerkasRi As New StringBuilder

            sSPU_InsHistoryBerkasRi.Append("spfm_ResepRIDT_UpdateQtyRObat")
            ' This first command object is replaced before use in the Jenis branch. When Jenis is
            ' not True it is never executed.
            Dim cmd As New SqlCommand
            Dim myTrans As SqlTransaction

            ' Open sits outside the Try, so a failure to connect is not published here. It reaches
            ' the caller as an exception rather than as a False result.
            myConnection.Open()
            Try
                ' Both commands below are bound to this transaction. SqlClient refuses to run a
                ' command on a connection with a pending local transaction unless the command
                ' carries that transaction.
                myTrans = myConnection.BeginTransaction()

                With cmdToExecute
                    .CommandText = "spfm_ResepRiDT_Update"
                    .CommandType = CommandType.StoredProcedure
                    .Connection = myConnection
                    .Transaction = myTrans
                End With
                'Add Parameter
                cmdToExecute.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                cmdToExecute.Parameters.Add(New SqlParameter("@snomorfm", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nomorfm))
                ' Unlike Insert, Update sends Counter. Counter must therefore already hold the id
                ' of an existing item, for example after SelectOne or SelectOneByCounter has
                ' loaded it.
                cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@bjenis", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _jenis))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                cmdToExecute.Parameters.Add(New SqlParameter("@ftipe", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _tipe))
                cmdToExecute.Parameters.Add(New SqlParameter("@sqtysatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _qtysatuan))
                cmdToExecute.Parameters.Add(New SqlParameter("@ssatobat", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satobat))
                cmdToExecute.Parameters.Add(New SqlParameter("@fqtyresep", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyresep))
                cmdToExecute.Parameters.Add(New SqlParameter("@ssatresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satresep))
                cmdToExecute.Parameters.Add(New SqlParameter("@fhasil", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _hasil))
                cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
                cmdToExecute.Parameters.Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _hargajual))
                cmdToExecute.Parameters.Add(New SqlParameter("@fselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _selisih))
                cmdToExecute.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _expired))
                cmdToExecute.Parameters.Add(New SqlParameter("@saturan", SqlDbType.Char, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _aturan))
                cmdToExecute.Parameters.Add(New SqlParameter("@bracikan", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _racikan))
                cmdToExecute.Parameters.Add(New SqlParameter("@bjamin", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _jamin))
                cmdToExecute.Parameters.Add(New SqlParameter("@fembalace", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalace))
                cmdToExecute.Parameters.Add(New SqlParameter("@fembalaceO", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
                cmdToExecute.Parameters.Add(New SqlParameter("@skemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemas))
                cmdToExecute.Parameters.Add(New SqlParameter("@fqtykemasO", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasO))
                cmdToExecute.Parameters.Add(New SqlParameter("@skemasO", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasO))
                cmdToExecute.Parameters.Add(New SqlParameter("@fqtyditagih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyditagih))
                cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate))
                cmdToExecute.Parameters.Add(New SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ikutobat))

                cmdToExecute.Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hpr))
                cmdToExecute.Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargadsr))
                cmdToExecute.Parameters.Add(New SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _markup))
                cmdToExecute.Parameters.Add(New SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _coverage))

                cmdToExecute.Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _jumlah))
                cmdToExecute.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskon))
                cmdToExecute.Parameters.Add(New SqlParameter("@skduangr", SqlDbType.Char, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangr))
                cmdToExecute.Parameters.Add(New SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangr))
                cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                cmdToExecute.Parameters.Add(New SqlParameter("@bcito", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _cito))
                cmdToExecute.Parameters.Add(New SqlParameter("@btambahan", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _tambahan))

                ' The same inferred-type pair as in Insert. Their types follow the SqlTypes
                ' values, not a declared size.
                cmdToExecute.Parameters.Add(New SqlParameter("@aturanPakaiLain", _aturanPakaiLain))
                cmdToExecute.Parameters.Add(New SqlParameter("@ObatDalam", _ObatDalam))

                'Execute query.
                cmdToExecute.ExecuteNonQuery()

                ' Runs only when Jenis is true. A Null Jenis is not true, so the quantity update
                ' is skipped.
                If _jenis = True Then
                    ' A fresh command replaces the one created at the top of the method, and this
                    ' one joins the same connection and transaction.
                    cmd = New SqlCommand
                    With cmd
                        ' This is the same procedure UpdateQtyRObat calls, but here @IDObat
                        ' receives Counter, while UpdateQtyRObat sends IkutObat under that name.
                        ' Only noresep, the id and qtyResep are passed; nomorfm is not.
                        .CommandText = sSPU_InsHistoryBerkasRi.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = myConnection
                        .Transaction = myTrans

                        With .Parameters
                            ' AddWithValue infers each type from the SqlTypes value: NVarChar for
                            ' the SqlString, UniqueIdentifier for the SqlGuid and Float for the
                            ' SqlDouble. A Null field goes out as NULL.
                            .AddWithValue("@noresep", _noresep)
                            .AddWithValue("@IDObat", _counter)
                            .AddWithValue("@qtyResep", _qtyresep)
                        End With

                        ' Runs inside the open transaction after the row update, so any read the
                        ' quantity procedure makes of this item sees the change just written.
                        .ExecuteNonQuery()

                    End With

                End If

                ' Commit happens only after both calls have succeeded. Any earlier exception goes
                ' to the Rollback in the Catch.
                myTrans.Commit()

                ' Reached only after Commit, so True means every call made in this method was
                ' committed.
                Return True
            Catch ex As Exception
                ' Undoes the row update and, when it ran, the quantity update. The exception is
                ' then published and the function returns False.
                myTrans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                ' Runs after Commit or Rollback, on every path that got past the Open above.
                myConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Sends only Noresep, Counter and IkutObat, on _mainConnection and outside any
        ''' transaction. Returns False after publishing a failure.
        ''' </summary>
        Public Function UpdateIkutObat() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ResepRiDT_UpdateIkutObat"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            'Add Parameter
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                ' Because the IkutObat setter allows Null, this call can send NULL as the new
                ' @gikutobat value.
                cmdToExecute.Parameters.Add(New SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ikutobat))

                'Open connection.
                _mainConnection.Open()

                'Execute query.
                cmdToExecute.ExecuteNonQuery()

                ' Returns True without checking how many rows changed, so a Noresep and Counter
                ' pair that matches nothing still reports success.
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        Public Function UpdateQtyRObat() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ResepRiDT_UpdateQtyRObat"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            'Add Parameter
            Try
                With cmdToExecute
                    ' AddWithValue takes each SqlTypes value as it is. A Null field goes out as
                    ' NULL, and the types are inferred rather than set to fixed-length Char as in
                    ' most other calls.
                    .Parameters.AddWithValue("@noresep", _noresep)
                    .Parameters.AddWithValue("@nomorfm", _nomorfm)
                    .Parameters.AddWithValue("@IDObat", _ikutobat)
                    .Parameters.AddWithValue("@qtyResep", _qtyresep)
                End With

                'Open connection.
                _mainConnection.Open()

                'Execute query.
                cmdToExecute.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Writes the recalculated price fields for each row of detilRow, then deletes the
        ''' transaction rows of the Noresep field, all in one transaction. Any failure rolls
        ''' everything back, publishes the exception and returns False. A Nothing or empty table
        ''' returns False before the connection is opened.
        ''' </summary>
        Public Function UpdateRekal(ByVal detilRow As DataTable, ByVal fByrFm As Boolean) As Boolean
            ' Sent in place of a DBNull counter, so every row still passes a UniqueIdentifier
            ' value rather than NULL.
            Dim emptyCounter As Guid
            ' Created before the argument checks, so on their early returns it is never opened.
            Dim myConnection As New SqlConnection(Me.ConnectionString)

            ' Both early returns come before the Try. The Finally does not run, so the caller's
            ' table is not disposed in these cases.
            If detilRow Is Nothing Then Return False
            If detilRow.Rows.Count = 0 Then Return False

            Dim sqlAdapterparam As SqlDataAdapter
            Dim strSPName As New StringBuilder
            ' The recalculation procedure, run once for each row of detilRow.
            strSPName.Append("spfm_ResepRiDT_UpdateRekal")
            Dim strSPNameDelTransaksi As New StringBuilder
            ' The delete that runs once, after all rows have been written.
            strSPNameDelTransaksi.Append("spmd_dttransaksi_DeleteByNoResep")
            Dim cmdDelTransaksi As SqlCommand
            Dim iLoop As Integer
            Dim cmd As SqlCommand
            Dim noResep As String
            Dim newResep As String
            Dim counter As Guid
            Dim diskonPC As Decimal
            Dim hargaJual As Decimal
            Dim markup As Decimal
            Dim selisih As Decimal
            Dim coverage As Decimal
            Dim jumlah As Decimal
            Dim diskon As Decimal

            ' Opened outside the Try. A connection failure reaches the caller as an exception, and
            ' the Finally does not dispose the table.
            myConnection.Open()
            Dim trans As SqlTransaction
            Try
                trans = myConnection.BeginTransaction()
                With detilRow
                    ' Rows are sent in table order, each with its own command on the shared
                    ' transaction. The first row that throws ends the loop.
                    For iLoop = 0 To .Rows.Count - 1
                        ' A new command for each row, so each execution carries exactly that row's
                        ' nine parameters.
                        cmd = New SqlCommand
                        With cmd
                            .CommandText = strSPName.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = myConnection
                            .Transaction = trans
                        End With

                        ' Each row must hold the columns noresep, counter, markup, harga, selisih,
                        ' coverage, diskonpc, diskon and jumlah. A missing column, or a DBNull
                        ' where a Decimal is assigned, throws and undoes every row already
                        ' written.
                        noResep = .Rows(iLoop).Item("noresep")
                        ' DataTable looks up column names without regard to case when no two
                        ' columns differ only by case. This line therefore reads the same column
                        ' as the line above.
                        newResep = .Rows(iLoop).Item("NoResep")
                        ' The row's own noresep and counter pick the item to update. The delete
                        ' after the loop uses the Noresep field instead, so the rows are expected
                        ' to belong to that prescription.
                        counter = If(IsDBNull(.Rows(iLoop).Item("counter")), emptyCounter, CType(.Rows(iLoop).Item("counter"), Guid))
                        ' Each assignment converts the column value to Decimal at run time. A text
                        ' value that is not a number throws InvalidCastException, and the rollback
                        ' then undoes the whole batch.
                        markup = .Rows(iLoop).Item("markup")
                        hargaJual = .Rows(iLoop).Item("harga")
                        selisih = .Rows(iLoop).Item("selisih")
                        coverage = .Rows(iLoop).Item("coverage")
                        diskonPC = .Rows(iLoop).Item("diskonpc")
                        diskon = .Rows(iLoop).Item("diskon")
                        jumlah = .Rows(iLoop).Item("jumlah")

                        With cmd.Parameters
                            .Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noResep))
                            .Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, counter))
                            ' Decimal values are converted to Double for the Float parameters.
                            ' Markup and coverage stay Decimal for the Money parameters.
                            .Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, CDbl(diskonPC)))
                            .Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, CDbl(hargaJual)))
                            .Add(New SqlParameter("@fselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, CDbl(selisih)))
                            .Add(New SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, markup))
                            .Add(New SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, coverage))
                            .Add(New SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, CDbl(jumlah)))
                            .Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, CDbl(diskon)))
                        End With

                        ' A failure here skips the remaining rows and the delete. The Rollback in
                        ' the Catch undoes the rows already written.
                        cmd.ExecuteNonQuery()

                    Next
                End With

                ' Runs only after every row update has succeeded, inside the same transaction.
                cmdDelTransaksi = New SqlCommand
                With cmdDelTransaksi
                    .CommandText = strSPNameDelTransaksi.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = myConnection
                    .Transaction = trans
                End With
                With cmdDelTransaksi.Parameters
                    ' The key comes from the Noresep field, not from any table row. If the field
                    ' was never set, NULL is sent.
                    .Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                End With
                ' The affected-row count is not checked. A prescription with no transaction rows
                ' deletes nothing, and the method goes on to the fByrFm check.
                cmdDelTransaksi.ExecuteNonQuery()


                ' When fByrFm is False, the .Value reads below throw on a Null field. So Noresep,
                ' Nomorfm, NoReg, Lupdate, Updater, kdRuang, kdKelas, kdDokter, kdCharge and
                ' Tambahan must all be set. An unset one rolls back the row updates and the
                ' delete, and the function returns False.
                If fByrFm = False Then

                    Dim his As New History
                    With his
                        .noTransaksi = _noresep.Value.Trim
                        .NomorFm = _nomorfm.Value.Trim
                        .nomorRegistrasi = _noreg.Value.Trim
                        .tglTransaksi = Lupdate.Value
                        ' The time is always 12:00, whatever time part Lupdate holds.
                        .JamTransaksi = "12:00"
                        .updater = Updater.Value.Trim
                        .kdruang = _kdruang.Value.Trim
                        .kdkelas = _kdkelas.Value.Trim
                        .KdDokter = _kddokter.Value.Trim
                        .kdcharge = _kdcharge.Value.Trim
                        .Tambahan = _tambahan.Value
                    End With
                    his.Dispose()
                    his = Nothing
                End If

                ' Commit is reached only after the row updates, the delete and the fByrFm branch
                ' have all finished without error.
                trans.Commit()
                ' Reached only after Commit, so True means the row updates and the delete were all
                ' committed together.
                Return True
            Catch ex As Exception
                ' Rolls back every row update and the delete together. The exception is then
                ' published, and the function returns False.
                trans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                ' The caller's table is disposed here whatever the outcome. Setting detilRow to
                ' Nothing clears only this ByVal parameter, not the caller's reference.
                If Not detilRow Is Nothing Then detilRow.Dispose()
                detilRow = Nothing

                If Not myConnection Is Nothing Then
                    ' Close is called only when the connection is still open, and Dispose follows.
                    ' This runs on both the success and the failure paths once the Try was
                    ' entered.
                    If myConnection.State = ConnectionState.Open Then
                        myConnection.Close()
                    End If
                End If
                myConnection.Dispose()
                myConnection = Nothing
            End Try
        End Function
        ''' <summary>
        ''' Deletes one item, keyed by Noresep plus Counter. Returns False after publishing a
        ''' failure.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ResepRiDT_Delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            'Add Parameter
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                ' The Counter setter allows Null, so this call can send NULL as @guidcounter. The
                ' procedure then receives no item id.
                cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))

                'Open connection.
                _mainConnection.Open()

                'Execute query.
                cmdToExecute.ExecuteNonQuery()

                ' Returns True without checking whether an item was deleted.
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Deletes every item of Noresep in one call. Returns False after publishing a failure.
        ''' </summary>
        Public Function DeleteByNoResep() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ResepRiDT_DeleteByNoResep"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            'Add Parameter
            Try
                ' Counter is ignored here. With no transaction, the delete is final as soon as the
                ' procedure ends.
                cmdToExecute.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))

                'Open connection.
                _mainConnection.Open()

                'Execute query.
                cmdToExecute.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Lists the items of one prescription for returns, filtered by Noresep and JnJual. On
        ''' failure the exception is published and the function returns Nothing, not an empty table.
        ''' </summary>
        Public Function SelectForReturRsp() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ReturResepRi_SelectResep"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' The table name is only a label on the returned DataTable. The columns come from
            ' whatever the procedure returns.
            Dim dt As New DataTable("fm_dtresepri")
            ' The adapter keeps a reference to the command, so the connection assigned on the next
            ' line is the one Fill uses.
            Dim da As New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = Me._mainConnection

            'Add Parameter
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                ' JnJual is sent as Char(10). An unset JnJual goes as NULL.
                cmdToExecute.Parameters.Add(New SqlParameter("@sjnjual", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jnjual))

                'Open connection.
                _mainConnection.Open()

                'Execute query.
                da.Fill(dt)

                'return to caller
                Return dt
            Catch ex As Exception
                ' The Catch has no Return, so the caller gets Nothing rather than the half-built
                ' dt and must check for it before reading rows.
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                ' The adapter is disposed, but the filled DataTable does not depend on it and
                ' stays usable by the caller.
                da.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Same listing as SelectForReturRsp, but for every prescription of the registration NoReg.
        ''' Returns Nothing on failure.
        ''' </summary>
        Public Function SelectForReturRspByNoReg() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ReturResepRi_SelectResepByNoReg"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_dtresepri")
            Dim da As New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = Me._mainConnection

            'Add Parameter
            Try
                ' The same Char(15) size as @snoresep. The NoReg field and JnJual are the only
                ' filters.
                cmdToExecute.Parameters.Add(New SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
                cmdToExecute.Parameters.Add(New SqlParameter("@sjnjual", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jnjual))

                'Open connection.
                _mainConnection.Open()

                'Execute query.
                da.Fill(dt)

                'return to caller
                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Adds the byrfm filter to the NoReg listing. If byrfm was never set, it goes as NULL,
        ''' because the setter's Null check only applies to assignments. Returns Nothing on failure.
        ''' </summary>
        Public Function SelectForReturRspByNoRegByrfm() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ReturResepRi_SelectResepByNoRegByrfm"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_dtresepri")
            Dim da As New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = Me._mainConnection

            'Add Parameter
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
                cmdToExecute.Parameters.Add(New SqlParameter("@sjnjual", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jnjual))
                ' A Bit filter, so True or False is sent as 1 or 0.
                cmdToExecute.Parameters.Add(New SqlParameter("@byrfm", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _byrfm))


                'Open connection.
                _mainConnection.Open()

                'Execute query.
                da.Fill(dt)

                'return to caller
                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Returns every item, with no filter, or Nothing on failure.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ResepRiDT_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' Named fm_dtresep, not fm_dtresepri as in the returns listings. Callers that look
            ' tables up by name see this difference.
            Dim dt As New DataTable("fm_dtresep")
            Dim da As New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = Me._mainConnection

            ' No parameters are sent, so every row the procedure returns is loaded into memory at
            ' once.
            Try
                'Open connection.
                _mainConnection.Open()

                'Execute query.
                da.Fill(dt)

                'return to caller
                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current Noresep and Counter into the fields. Returns the table,
        ''' empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Both keys go out as fixed-size parameters, so Noresep and Counter must be set before
            ' the call.
            Dim table As DataTable = ExecuteTable("spfm_ResepRiDT_SelectOne", _
                New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep), _
                New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            ' When no row matches, or the table is Nothing, every field stays exactly as it was.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Each column is copied only when it is not DBNull, so a DBNull column leaves
                    ' the field's earlier value instead of clearing it. DataRow.Item throws
                    ' ArgumentException for a column the result lacks, and nothing here catches
                    ' it.
                    If Not IsDBNull(.Item("noresep")) Then _noresep = CStr(.Item("noresep"))
                    If Not IsDBNull(.Item("nomorfm")) Then _nomorfm = CStr(.Item("nomorfm"))
                    If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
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
                    ' CDate gives a DateTime, which widens to SqlDateTime on assignment.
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
                    ' CType gives a Guid, which widens to SqlGuid on assignment.
                    If Not IsDBNull(.Item("ikutobat")) Then _ikutobat = CType(.Item("ikutobat"), Guid)
                    ' CDec gives a Decimal, which widens to SqlMoney on assignment, so a stored
                    ' money value keeps its four decimals.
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
                    If Not IsDBNull(.Item("tambahan")) Then _tambahan = CBool(.Item("tambahan"))
                    If Not IsDBNull(.Item("aturanPakaiLain")) Then _aturanPakaiLain = CStr(.Item("aturanPakaiLain"))
                    If Not IsDBNull(.Item("ObatDalam")) Then _ObatDalam = CBool(.Item("ObatDalam"))
                    ' Counter is overwritten with the stored value, the same one that selected the
                    ' row.
                    If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
                    If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                End With
            End If
            ' NoReg, Nobuktiri, Retur, Batal, JnJual, the two name fields and the history codes
            ' are not read from the row, so those fields keep their prior values.
            Return table
        End Function

        ''' <summary>
        ''' Returns the rows the ddlRacikan procedure gives for Noresep, or Nothing on failure.
        ''' </summary>
        Public Function SelectddlResep() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ResepRiDt_ddlRacikan"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_dtresep")
            Dim da As New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = Me._mainConnection

            'Add Parameter
            Try
                ' Only Noresep is sent. Fill runs on the shared connection, which is closed again
                ' in the Finally.
                cmdToExecute.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                'Open connection.
                _mainConnection.Open()

                'Execute query.
                da.Fill(dt)

                'return to caller
                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Sends the kdgudang and kdlokasi arguments. The Kdlokasi field is not used here. The
        ''' SqlTypes fields go through AddWithValue, so their types are inferred. Returns Nothing on
        ''' failure.
        ''' </summary>
        Public Function CheckStockForDetailObatR(ByVal kdgudang As String, ByVal kdlokasi As String) As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_checkStockDetailObatRI"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_dtresep")
            Dim da As New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = Me._mainConnection


            'Add Parameter
            Try
                With cmdToExecute
                    ' AddWithValue infers each type from the value: NVarChar for the SqlString
                    ' fields and the String arguments, UniqueIdentifier for IkutObat, and Float
                    ' for Qtyresep.
                    .Parameters.AddWithValue("@NoResep", _noresep)
                    .Parameters.AddWithValue("@nomorFm", _nomorfm)
                    .Parameters.AddWithValue("@idObat", _ikutobat)
                    .Parameters.AddWithValue("@qtyResep", _qtyresep)
                    ' A Nothing argument leaves the parameter's Value null. SqlClient treats that
                    ' as not supplied, so the procedure then needs its own default for the
                    ' parameter.
                    .Parameters.AddWithValue("@kdGudang", kdgudang)
                    .Parameters.AddWithValue("@kdLokasi", kdlokasi)
                End With
                'Open connection.
                _mainConnection.Open()

                'Execute query.
                da.Fill(dt)

                'return to caller
                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try
        End Function
#Region "Lookups used by the pages"
        ''' <summary>
        ''' The lines of prescription Noresep; the first line fills Nomorfm and Posting.
        ''' </summary>
        Public Function SelectByNoResep(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' The two-argument SqlParameter infers NVarChar from the SqlString. The table then
            ' passes through FillFromFirstLine before it is returned.
            Return FillFromFirstLine(ExecuteTable("spfm_ResepRiDT_SelectByNoResep", New SqlClient.SqlParameter("@snoresep", _noresep)))
        End Function

        ''' <summary>
        ''' The lines of prescription Noresep under FM slip Nomorfm; the first line fills Nomorfm and
        ''' Posting.
        ''' </summary>
        Public Function SelectByNoResepNomorFM() As DataTable
            ' Both keys are inferred as NVarChar. Nomorfm is used as a filter and then, through
            ' FillFromFirstLine, overwritten from the first row.
            Return FillFromFirstLine(ExecuteTable("spfm_ResepRiDT_SelectByNoResepNomorFM", New SqlClient.SqlParameter("@snoresep", _noresep), New SqlClient.SqlParameter("@snomorfm", _nomorfm)))
        End Function

        ''' <summary>
        ''' The main (first) FM slip of prescription Noresep; its line fills Nomorfm.
        ''' </summary>
        Public Function SelectNomorfmUtama_ByNoResep() As DataTable
            ' Goes through FillFromFirstLine, which also writes Posting and Tambahan. The result
            ' must therefore include those two columns, or the lookup throws.
            Return FillFromFirstLine(ExecuteTable("spfm_ResepRiDT_SelectNomorfmUtama_ByNoResep", New SqlClient.SqlParameter("@snoresep", _noresep)))
        End Function

        ''' <summary>
        ''' The lines of prescription Noresep as the payment receipt prints them.
        ''' </summary>
        Public Function SelectByNoResep_ForStruk(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' The table is returned unchanged, and no field is written.
            Return ExecuteTable("spfm_ResepRiDT_SelectByNoResep_ForStruk", New SqlClient.SqlParameter("@snoresep", _noresep))
        End Function

        ''' <summary>
        ''' The lines of item Kdbarang in prescription Noresep.
        ''' </summary>
        Public Function SelectByNoResepKdBarang() As DataTable
            ' The table is returned unchanged. Noresep and Kdbarang are only read.
            Return ExecuteTable("spfm_ResepRiDT_SelectByNoResepKdBarang", New SqlClient.SqlParameter("@snoresep", _noresep), New SqlClient.SqlParameter("@skdbarang", _kdbarang))
        End Function

        ''' <summary>
        ''' The line Counter; it fills Noresep, Kdbarang, QtyDitagih, Nomorfm and Posting.
        ''' </summary>
        Public Function SelectOneByCounter() As DataTable
            ' FillFromFirstLine runs first, and then the same first row sets three more fields.
            ' This one lookup updates six fields in all: Nomorfm, Posting, Tambahan, Noresep,
            ' Kdbarang and QtyDitagih.
            Dim table As DataTable = FillFromFirstLine(ExecuteTable("spfm_ResepRiDT_SelectOneByCounter", New SqlClient.SqlParameter("@guidcounter", _counter)))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    _noresep = ProcessNull.GetString(.Item("noresep"))
                    _kdbarang = ProcessNull.GetString(.Item("kdbarang"))
                    _qtyditagih = ProcessNull.GetDouble(.Item("qtyditagih"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' Reads only row 0, however many rows came back, and returns the same table object so
        ''' callers can return it directly. A Nothing or empty table leaves the three fields
        ''' untouched. A result without any of the three columns makes Item throw, and nothing here
        ''' catches it.
        ''' </summary>
        Private Function FillFromFirstLine(ByVal table As DataTable) As DataTable
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    _nomorfm = ProcessNull.GetString(.Item("nomorfm"))
                    _posting = ProcessNull.GetBoolean(.Item("posting"))
                    _tambahan = ProcessNull.GetBoolean(.Item("tambahan"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' The next FM slip number for tglTrans and prefix, the same as Me(tglTrans, prefix).
        ''' </summary>
        Public Function GetNomorFM(ByVal tglTrans As DateTime, ByVal prefix As String) As SqlTypes.SqlString
            Return NewTransactionNumber(tglTrans, prefix)
        End Function

        ''' <summary>
        ''' The next FM slip number for tglTrans and prefix, the same as Me(tglTrans, prefix).
        ''' </summary>
        Public Function GetIncrement(ByVal tglTrans As DateTime, ByVal prefix As String) As SqlTypes.SqlString
            Return NewTransactionNumber(tglTrans, prefix)
        End Function
#End Region

        ''' <summary>
        ''' Default parameterised property that builds the next prescription number from the largest
        ''' number the procedure returns for tglTrans. The year written into the result, and the
        ''' year used to decide whether the sequence restarts, both come from the clock and not from
        ''' tglTrans, which only feeds the lookup. If the procedure returns no rows, or any step
        ''' throws (the exception is published, not rethrown), the getter falls through and returns
        ''' the default SqlString.
        ''' </summary>
        Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime, ByVal prefix As String) As SqlTypes.SqlString
            Get
                ' Built before the Try, so the Finally can dispose it.
                Dim cmd As SqlCommand = New SqlCommand
                Dim sReturn As String
                Dim sSQL As New StringBuilder

                cmd.CommandText = "spfm_ResepRiDt_GetMaxNoResep"
                cmd.CommandType = CommandType.StoredProcedure
                ' This getter opens _mainConnection, so merely reading the property makes a
                ' database call.
                Dim dt As New DataTable("fm_dtresepri")
                Dim da As New SqlDataAdapter(cmd)
                cmd.Connection = Me._mainConnection


                'Add Parameter
                Try
                    ' Only tglTrans is sent. The prefix plays no part in the lookup and only
                    ' shapes the result.
                    cmd.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))

                    'Open connection.
                    _mainConnection.Open()

                    'Execute query.
                    da.Fill(dt)

                    'return to caller
                    If dt.Rows.Count > 0 Then
                        ' The max column is cast to String. A DBNull value makes CType throw, so
                        ' the getter publishes the exception and returns the default SqlString
                        ' instead of a first number.
                        Dim sTransNum As String = (CType(dt.Rows(0)("noResepMax"), String)).Trim()
                        ' The prefix is trimmed and upper-cased before the comparison, so " yy"
                        ' and "YY" both take this branch. The result is always 12 characters: a
                        ' four-digit year followed by an 8-digit sequence.
                        If prefix.Trim.ToUpper = "YY" Then
                            If Len(Trim(sTransNum)) > 0 Then
                                ' Example: if the max is the current yyyy followed by 00000041,
                                ' the result is the same yyyy followed by 00000042. A max that
                                ' starts with any other year restarts the sequence at 00000001.
                                If Left(sTransNum.Trim, 4) = Format(Date.Now, "yyyy") Then
                                    ' The sequence is read from the last 8 characters of the max,
                                    ' and CInt throws on non-digits. The "0#######" format pads to
                                    ' 8 digits. Past 99999999 the format gives 9 digits, so the
                                    ' number becomes one character longer.
                                    sReturn = Format(Date.Now, "yyyy") & Format(CInt(Right(sTransNum.Trim, 8)) + 1, "0#######")
                                Else
                                    sReturn = Format(Date.Now, "yyyy") & Format(1, "0#######")
                                End If
                            Else
                                ' An empty or blank max also starts the sequence at 00000001.
                                sReturn = Format(Date.Now, "yyyy") & Format(1, "0#######")
                            End If
                        Else
                            ' For any other prefix the result is the trimmed upper-cased prefix,
                            ' then a two-digit year, then an 8-digit sequence. Example: with
                            ' prefix "ab" and a max of "AB", the current yy and 00000123, the
                            ' result is "AB", the same yy and 00000124.
                            If Len(Trim(sTransNum)) > 0 Then
                                ' The year check reads characters 3 and 4 of the max, so it lines
                                ' up with the year only when the stored prefix is two characters
                                ' long. A trimmed max shorter than 4 characters makes Substring
                                ' throw, and the getter then returns the default SqlString.
                                If sTransNum.Trim.Substring(2, 2) = Format(Date.Now, "yy") Then
                                    ' The sequence is read from the last 8 characters, whatever
                                    ' the length of the stored prefix. The new number starts with
                                    ' the current prefix argument, not the stored one.
                                    sReturn = prefix.Trim.ToUpper & Format(Date.Now, "yy") & Format(CInt(Right(sTransNum.Trim, 8)) + 1, "0#######")
                                Else
                                    sReturn = prefix.Trim.ToUpper & Format(Date.Now, "yy") & Format(1, "0#######")
                                End If
                            Else
                                sReturn = prefix.Trim.ToUpper & Format(Date.Now, "yy") & Format(1, "0#######")
                            End If
                        End If

                        Return New SqlTypes.SqlString(sReturn)
                    End If
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    ' The return value is already built when this runs, so the connection is
                    ' closed before the caller sees the number.
                    _mainConnection.Close()
                    cmd.Dispose()
                    da.Dispose()
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Builds the next lab transaction number: "LI", then the yyMMdd of tglTrans, then a
        ''' 4-digit sequence. Unlike NewTransactionNumber, the date part comes from tglTrans. No
        ''' date is compared here.
        ''' </summary>
        Public ReadOnly Property NewTransactionNumber1(ByVal tglTrans As DateTime) As SqlTypes.SqlString
            Get
                ' Built before the Try, so the Finally can dispose it.
                Dim cmd As SqlCommand = New SqlCommand
                Dim sReturn As String
                Dim sSQL As New StringBuilder

                ' A different procedure and table label from NewTransactionNumber. Only the date
                ' is sent.
                cmd.CommandText = "splb_TransaksiHDRi_GetMaxNoTransaksi"
                cmd.CommandType = CommandType.StoredProcedure
                Dim dt As New DataTable("lb_trnshd")
                Dim da As New SqlDataAdapter(cmd)
                cmd.Connection = Me._mainConnection


                'Add Parameter
                Try
                    cmd.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))

                    'Open connection.
                    _mainConnection.Open()

                    'Execute query.
                    da.Fill(dt)

                    'return to caller
                    If dt.Rows.Count > 0 Then
                        ' CType on a DBNull max throws. The exception is caught and published, and
                        ' the getter returns the default SqlString.
                        Dim sTransNum As String = Trim(CType(dt.Rows(0)("noTransaksiMax"), String)).Trim

                        ' The sequence always continues from the last 4 characters of whatever max
                        ' the procedure returns. Example: a max ending in 0009 gives a number
                        ' ending in 0010, and an empty max gives 0001. After 9999 the sequence
                        ' gets a fifth digit, and CInt throws on non-digits.
                        If Len(Trim(sTransNum)) > 0 Then
                            ' The result has 12 characters: 2 for "LI", 6 for the date and 4 for
                            ' the sequence, as long as the sequence stays below 10000.
                            sReturn = "LI" & Format(tglTrans, "yyMMdd") & Format(CInt(Right(sTransNum, 4)) + 1, "0###")
                        Else
                            sReturn = "LI" & Format(tglTrans, "yyMMdd") & Format(1, "0###")
                        End If
                        ' If there are no rows, or on an exception, the getter returns the default
                        ' SqlString.
                        Return New SqlTypes.SqlString(sReturn)
                    End If
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    cmd.Dispose()
                    da.Dispose()
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Like most properties here, the setter throws ArgumentOutOfRangeException for Null.
        ''' Counter, IkutObat, Expired, Retur, Posting, Batal, Cito and Tambahan accept Null.
        ''' </summary>
        Public Property Noresep() As SqlTypes.SqlString
            Get
                Return _noresep
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                ' Only Null is rejected. An empty or all-space string passes, and so does one
                ' longer than the 15-character @snoresep parameter.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noresep", "Noresep can't be NULL")
                Else
                    _noresep = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Must be set before the NoReg listings, and before UpdateRekal when fByrFm is False.
        ''' </summary>
        Public Property NoReg() As SqlTypes.SqlString
            Get
                Return _noreg
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoReg", "NoReg can't be NULL")
                Else
                    _noreg = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' No Null check, so clearing Counter with SqlGuid.Null is allowed. Update, Delete and
        ''' SelectOne then send NULL as the key.
        ''' </summary>
        Public Property Counter() As SqlTypes.SqlGuid
            Get
                Return _counter
            End Get
            Set(ByVal Value As SqlTypes.SqlGuid)
                _counter = Value
            End Set
        End Property
        ''' <summary>
        ''' The FillFromFirstLine lookups overwrite this field. A caller who needs a specific slip
        ''' should set it after those calls.
        ''' </summary>
        Public Property Nomorfm() As SqlTypes.SqlString
            Get
                Return _nomorfm
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nomorfm", "Nomorfm can't be NULL")
                Else
                    _nomorfm = Value
                End If
            End Set
        End Property
        Public Property Nobuktiri() As SqlTypes.SqlString
            Get
                Return _nobuktiri
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nobuktiri", "Nobuktiri can't be NULL")
                Else
                    _nobuktiri = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Accepts Null like Counter. SelectOne overwrites it only when the column holds a value.
        ''' </summary>
        Public Property IkutObat() As SqlTypes.SqlGuid
            Get
                Return _ikutobat
            End Get
            Set(ByVal Value As SqlTypes.SqlGuid)
                _ikutobat = Value
            End Set
        End Property
        Public Property Kdlokasi() As SqlTypes.SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdlokasi", "Kdlokasi can't be NULL")
                Else
                    _kdlokasi = Value
                End If
            End Set
        End Property
        Public Property Jenis() As SqlTypes.SqlBoolean
            Get
                Return _jenis
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jenis", "Jenis can't be NULL")
                Else
                    _jenis = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Sent as Char(10) and used as the filter of SelectByNoResepKdBarang. SelectOneByCounter
        ''' also sets it.
        ''' </summary>
        Public Property Kdbarang() As SqlTypes.SqlString
            Get
                Return _kdbarang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
                Else
                    _kdbarang = Value
                End If
            End Set
        End Property
        Public Property Tipe() As SqlTypes.SqlDouble
            Get
                Return _tipe
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tipe", "Tipe can't be NULL")
                Else
                    _tipe = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Checked only for Null, so any text is accepted, numeric or not.
        ''' </summary>
        Public Property Qtysatuan() As SqlTypes.SqlString
            Get
                Return _qtysatuan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Qtysatuan", "Qtysatuan can't be NULL")
                Else
                    _qtysatuan = Value
                End If
            End Set
        End Property
        Public Property Satobat() As SqlTypes.SqlString
            Get
                Return _satobat
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Satobat", "Satobat can't be NULL")
                Else
                    _satobat = Value
                End If
            End Set
        End Property
        Public Property Qtyresep() As SqlTypes.SqlDouble
            Get
                Return _qtyresep
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Qtyresep", "Qtyresep can't be NULL")
                Else
                    _qtyresep = Value
                End If
            End Set
        End Property
        Public Property Satresep() As SqlTypes.SqlString
            Get
                Return _satresep
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Satresep", "Satresep can't be NULL")
                Else
                    _satresep = Value
                End If
            End Set
        End Property
        Public Property Hasil() As SqlTypes.SqlDouble
            Get
                Return _hasil
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Hasil", "Hasil can't be NULL")
                Else
                    _hasil = Value
                End If
            End Set
        End Property

        Public Property DiskonPc() As SqlTypes.SqlDouble
            Get
                Return _diskonpc
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("DiskonPc", "DiskonPc can't be NULL")
                Else
                    _diskonpc = Value
                End If
            End Set
        End Property
        Public Property Hargajual() As SqlTypes.SqlDouble
            Get
                Return _hargajual
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Hargajual", "Hargajual can't be NULL")
                Else
                    _hargajual = Value
                End If
            End Set
        End Property
        Public Property Selisih() As SqlTypes.SqlDouble
            Get
                Return _selisih
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Selisih", "Selisih can't be NULL")
                Else
                    _selisih = Value
                End If
            End Set
        End Property
        Public Property Expired() As SqlTypes.SqlDateTime
            Get
                Return _expired
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                _expired = Value
            End Set
        End Property
        Public Property Aturan() As SqlTypes.SqlString
            Get
                Return _aturan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Aturan", "Aturan can't be NULL")
                Else
                    _aturan = Value
                End If
            End Set
        End Property
        Public Property Racikan() As SqlTypes.SqlBoolean
            Get
                Return _racikan
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Racikan", "Racikan can't be NULL")
                Else
                    _racikan = Value
                End If
            End Set
        End Property
        Public Property Retur() As SqlTypes.SqlDouble
            Get
                Return _retur
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                _retur = Value
            End Set
        End Property
        Public Property Jamin() As SqlTypes.SqlBoolean
            Get
                Return _jamin
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("jamin", "jamin can't be NULL")
                Else
                    _jamin = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Accepts Null. SelectOne and every FillFromFirstLine lookup overwrite it from the loaded
        ''' row.
        ''' </summary>
        Public Property Posting() As SqlTypes.SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _posting = Value
            End Set
        End Property
        Public Property Embalace() As SqlTypes.SqlDouble
            Get
                Return _embalace
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Embalace", "Embalace can't be NULL")
                Else
                    _embalace = Value
                End If
            End Set
        End Property
        Public Property EmbalaceO() As SqlTypes.SqlDouble
            Get
                Return _embalaceO
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("EmbalaceO", "EmbalaceO can't be NULL")
                Else
                    _embalaceO = Value
                End If
            End Set
        End Property
        Public Property Batal() As SqlTypes.SqlBoolean
            Get
                Return _batal
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _batal = Value
            End Set
        End Property
        Public Property Kemas() As SqlTypes.SqlString
            Get
                Return _kemas
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kemas", "Kemas can't be NULL")
                Else
                    _kemas = Value
                End If
            End Set
        End Property
        Public Property QtyKemasO() As SqlTypes.SqlDouble
            Get
                Return _qtykemasO
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("QtyKemasO", "QtyKemasO can't be NULL")
                Else
                    _qtykemasO = Value
                End If
            End Set
        End Property
        Public Property KemasO() As SqlTypes.SqlString
            Get
                Return _kemasO
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KemasO", "KemasO can't be NULL")
                Else
                    _kemasO = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Set by SelectOneByCounter as well as by SelectOne.
        ''' </summary>
        Public Property QtyDitagih() As SqlTypes.SqlDouble
            Get
                Return _qtyditagih
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("QtyDitagih", "QtyDitagih can't be NULL")
                Else
                    _qtyditagih = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' UpdateRekal reads this property, not the field, for the history date, so an unset value
        ''' throws there.
        ''' </summary>
        Public Property Lupdate() As SqlTypes.SqlDateTime
            Get
                Return _lupdate
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Lupdate", "Lupdate can't be NULL")
                Else
                    _lupdate = Value
                End If
            End Set
        End Property
        Public Property Hpr() As SqlTypes.SqlMoney
            Get
                Return _hpr
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Hpr", "Hpr can't be NULL")
                Else
                    _hpr = Value
                End If
            End Set
        End Property
        Public Property HargaDsr() As SqlTypes.SqlMoney
            Get
                Return _hargadsr
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("HargaDsr", "HargaDsr can't be NULL")
                Else
                    _hargadsr = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' UpdateRekal also sends markup, but it takes the value from each table row, not from this
        ''' field.
        ''' </summary>
        Public Property MarkUp() As SqlTypes.SqlMoney
            Get
                Return _markup
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("MarkUp", "MarkUp can't be NULL")
                Else
                    _markup = Value
                End If
            End Set
        End Property
        Public Property Coverage() As SqlTypes.SqlMoney
            Get
                Return _coverage
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Coverage", "Coverage can't be NULL")
                Else
                    _coverage = Value
                End If
            End Set
        End Property
        Public Property Jumlah() As SqlTypes.SqlDouble
            Get
                Return _jumlah
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
                Else
                    _jumlah = Value
                End If
            End Set
        End Property
        Public Property Diskon() As SqlTypes.SqlDouble
            Get
                Return _diskon
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Diskon", "Diskon can't be NULL")
                Else
                    _diskon = Value
                End If
            End Set
        End Property
        Public Property KdUangR() As SqlTypes.SqlString
            Get
                Return _kduangr
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdUangR", "KdUangR can't be NULL")
                Else
                    _kduangr = Value
                End If
            End Set
        End Property
        Public Property UangR() As SqlTypes.SqlDouble
            Get
                Return _uangr
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("UangR", "UangR can't be NULL")
                Else
                    _uangr = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' UpdateRekal reads this through the property and trims it, so an unset Updater throws
        ''' there.
        ''' </summary>
        Public Property Updater() As SqlTypes.SqlString
            Get
                Return _updater
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
                Else
                    _updater = Value
                End If
            End Set
        End Property
        Public Property Cito() As SqlTypes.SqlBoolean
            Get
                Return _cito
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _cito = Value
            End Set
        End Property
        ''' <summary>
        ''' Tambahan accepts Null, but UpdateRekal reads its .Value when fByrFm is False, so a Null
        ''' Tambahan there throws and rolls back.
        ''' </summary>
        Public Property Tambahan() As SqlTypes.SqlBoolean
            Get
                Return _tambahan
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _tambahan = Value
            End Set
        End Property
        ''' <summary>
        ''' Checked for Null only. The three returns listings send it as Char(10).
        ''' </summary>
        Public Property JnJual() As SqlTypes.SqlString
            Get
                Return _jnjual
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("JnJual", "JnJual can't be NULL")
                Else
                    _jnjual = Value
                End If
            End Set
        End Property
        Public Property NmDesc1() As SqlTypes.SqlString
            Get
                Return _nmdesc1
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("nmDesc1", "nmDesc1 can't be NULL")
                Else
                    _nmdesc1 = Value
                End If
            End Set
        End Property
        Public Property nmbarang() As SqlTypes.SqlString
            Get
                Return _nmbarang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("nmbarang", "nmbarang can't be NULL")
                Else
                    _nmbarang = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Read, trimmed, only by UpdateRekal's history branch.
        ''' </summary>
        Public Property kdDokter() As SqlTypes.SqlString
            Get
                Return _kddokter
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdDokter", "kdDokter can't be NULL")
                Else
                    _kddokter = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Read, trimmed, only by UpdateRekal's history branch, together with kdKelas, kdDokter and
        ''' kdCharge.
        ''' </summary>
        Public Property kdRuang() As SqlTypes.SqlString
            Get
                Return _kdruang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdRuang", "kdRuang can't be NULL")
                Else
                    _kdruang = Value
                End If
            End Set
        End Property
        Public Property kdKelas() As SqlTypes.SqlString
            Get
                Return _kdkelas
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdKelas", "kdKelas can't be NULL")
                Else
                    _kdkelas = Value
                End If
            End Set
        End Property
        Public Property kdCharge() As SqlTypes.SqlString
            Get
                Return _kdcharge
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdCharge", "kdCharge can't be NULL")
                Else
                    _kdcharge = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' The Bit filter that sets SelectForReturRspByNoRegByrfm apart from the plain NoReg
        ''' listing.
        ''' </summary>
        Public Property byrfm() As SqlTypes.SqlBoolean
            Get
                Return _byrfm
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("byrfm", "byrfm can't be NULL")
                Else
                    _byrfm = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent with an inferred type and no fixed size. Unlike the Char parameters, its length is
        ''' not cut to a set width by the parameter.
        ''' </summary>
        Public Property AturanPakaiLain() As SqlTypes.SqlString
            Get
                Return _aturanPakaiLain
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("aturanPakaiLain", "Aturan Pakai Lain can't be NULL")
                Else
                    _aturanPakaiLain = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as an inferred Bit by Insert and Update. SelectOne fills it from "ObatDalam" with
        ''' CBool.
        ''' </summary>
        Public Property ObatDalam() As SqlTypes.SqlBoolean
            Get
                Return _ObatDalam
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("ObatDalam", "Obat Dalam can't be NULL")
                Else
                    _ObatDalam = Value
                End If
            End Set
        End Property
    End Class
End Namespace
