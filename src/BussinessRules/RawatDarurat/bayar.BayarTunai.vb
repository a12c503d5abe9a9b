' Records a payment for one registration in a single SQL Server transaction. It builds a payment
' number, inserts one payment header per row of bayarRow through sprd_bayar_Insert, and adds a
' deposit record whenever a row carries deposit money in or out. It then stamps that payment
' number onto the charge rows listed in six further tables through their UpdateNoBayar stored
' procedures. Every command shares one connection and one transaction, so the headers, deposits
' and stamped rows commit together or not at all. True is returned only after the commit, and all
' seven tables are disposed whatever the outcome.
Imports System.Text
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules.RawatDarurat
    Partial Public Class bayar
        Inherits BRInteractionBase

        ''' <summary>
        ''' bayarRow must hold at least one row, and each of its columns read below must hold a
        ''' non-null value of the cast type. The six other tables must not be Nothing, but may be
        ''' empty, and each must expose counter and updater columns. Returns True after a commit;
        ''' any exception inside the Try gives a rollback and a False result.
        ''' </summary>
        Public Function InsertBayarTunai(ByVal bayarRow As DataTable, ByVal rddetilRow As DataTable, ByVal rdobatRow As DataTable _
                                    , ByVal mddetilRow As DataTable _
                                        , ByVal mdobatRow As DataTable _
                                        , ByVal rdlogistikRow As DataTable _
                                        , ByVal mdlogistikRow As DataTable _
                                        ) As Boolean

            ' Both guards return before the connection is even created, so nothing is written and
            ' no table is disposed on these paths.
            If bayarRow Is Nothing Then Return False
            If bayarRow.Rows.Count = 0 Then Return False

            Dim _NoBayar As String
            ' Joins the trimmed Prefix value with the trimmed value that the class's default
            ' indexer returns for that same key; for example "AB" and "123 " give "AB123". The
            ' number is built once, so every header row and every stamped detail row in this call
            ' gets the same value.
            _NoBayar = Prefix.Value.Trim + Me(Prefix.Value.Trim).Trim
            ' The NoBayar member is set before any database work starts, so it holds this number
            ' even when the insert later fails and rolls back.
            NoBayar = New SqlTypes.SqlString(_NoBayar.Trim)

            ' Despite the str prefix this holds a Decimal: the counter of the current detail row.
            ' It is reused across all six update loops.
            Dim strNoTransaksi As Decimal 'var Tampung counter transaksi
            ' Holds the current detail row's updater value, passed as @updater. Like the counter,
            ' it is overwritten on each iteration.
            Dim strNoChargesStatus As String 'var Tampung updater

            Dim r_NoReg As String

            ' One connection serves every command below, which is what lets them all share the
            ' transaction begun on it.
            Dim objConnection As SqlConnection = New SqlConnection(ConnectionString)
            Dim objCmdAdapt As SqlDataAdapter
            Dim SQLStatement As StringBuilder
            Dim obatSQLStatement As StringBuilder
            Dim rdObatRDSQLStatement As StringBuilder
            Dim mdObatRDSQLStatement As StringBuilder
            Dim rdObatMDSQLStatement As StringBuilder
            Dim rdLogistikSQLStatement As StringBuilder
            Dim mdLogistikSQLStatement As StringBuilder

            Dim objTrans As SqlTransaction
            Dim intI As Integer

            Dim _tglbayar As DateTime
            Dim _jambayar As String
            Dim _shift As String
            Dim _kdstatusbayar As String

            Dim _totaltagihan As Decimal
            Dim _totaltagihan2 As Decimal

            Dim _bayar1 As Decimal
            Dim _kartu1 As String
            Dim _bank1 As String
            Dim _nokartu1 As String
            Dim _tglkartu1 As DateTime

            Dim _bayar2 As Decimal
            Dim _kartu2 As String
            Dim _bank2 As String
            Dim _nokartu2 As String
            Dim _tglkartu2 As DateTime

            Dim _bayar3 As Decimal
            Dim _kartu3 As String
            Dim _bank3 As String
            Dim _nokartu3 As String
            Dim _tglkartu3 As DateTime

            Dim _bayar4 As Decimal
            Dim _kartu4 As String
            Dim _bank4 As String
            Dim _nokartu4 As String

            Dim _bayar5 As Decimal
            Dim _disc As Decimal
            Dim _kdtpdiskon As String

            Dim _batal As Boolean

            Dim _pembayar As String
            Dim _selisih As Decimal
            Dim _otomatis As Boolean
            Dim _keterangan As String

            Dim _usrinsert As String

            Dim _pemegangkartu As String
            Dim _pemegangkartu2 As String
            Dim _pemegangkartu3 As String
            Dim _pemegangkartu4 As String

            Dim _depositin As Decimal
            Dim _depositout As Decimal
            Dim _voucher As Decimal
            Dim _gratisvoucher As Decimal

            Dim _pembulatan As Decimal

            'Tambahan Deposit
            Dim cmdDepositInsert As SqlCommand

            ' ****************  RAWATDARURAT   ****************
            SQLStatement = New StringBuilder
            ' CommandType is set to StoredProcedure on each command, so the builder text is only
            ' the procedure name.
            SQLStatement.Append("sprd_bayar_Insert")

            'TDeposit
            Dim strSQL_DepositInsert As StringBuilder = New StringBuilder
            ' This procedure is called once per header row, and only when that row has deposit
            ' money in or out.
            strSQL_DepositInsert.Append("sprd_Deposit_Insert")

            'RD    ---- Rawat Darurat ----

            'prilaku baru rd dengan masuk md otomaris 

            obatSQLStatement = New StringBuilder
            ' Used for every row of rddetilRow.
            obatSQLStatement.Append("sprd_Transaksi_Detil_UpdateNoBayar")

            rdObatMDSQLStatement = New StringBuilder
            ' Despite the builder's name, this procedure is used for the rows of rdobatRow.
            rdObatMDSQLStatement.Append("sprd_Transaksi_Obat_UpdateNoBayar")

            rdObatRDSQLStatement = New StringBuilder
            ' Despite the builder's name, this procedure is used for the rows of mddetilRow.
            rdObatRDSQLStatement.Append("spmd_dttransaksiRD_UpdateNoBayar")

            mdObatRDSQLStatement = New StringBuilder
            ' Used for every row of mdobatRow.
            mdObatRDSQLStatement.Append("spmd_dttrobatRD_UpdateNoBayar")

            'logistik

            rdLogistikSQLStatement = New StringBuilder
            ' Used for every row of rdlogistikRow.
            rdLogistikSQLStatement.Append("sprd_Transaksi_Logistik_UpdateNoBayar")

            mdLogistikSQLStatement = New StringBuilder
            ' Used for every row of mdlogistikRow.
            mdLogistikSQLStatement.Append("spmd_dttrlogistikRD_UpdateNoBayar")


            ' The connection is opened before the Try, so an exception from Open is not caught
            ' here: it reaches the caller, and neither the Catch nor the Finally runs for it.
            objConnection.Open()

            Try
                ' Every command below is bound to this transaction. SqlClient requires a command
                ' on a connection with an open local transaction to carry it.
                objTrans = objConnection.BeginTransaction

                With bayarRow
                    ' A fresh SqlCommand is built for each header row, so parameters never pile up
                    ' from one row to the next.
                    For intI = 0 To bayarRow.Rows.Count - 1
                        Dim objCommand As New SqlCommand
                        With objCommand
                            .CommandText = SQLStatement.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = objConnection
                            .Transaction = objTrans

                        End With

                        ' Each cast reads a column by name. A missing column raises
                        ' ArgumentException, and a DBNull value raises InvalidCastException;
                        ' either one ends up in the Catch, which rolls back and returns False.
                        r_NoReg = CType(bayarRow.Rows(intI)("noreg"), String)
                        _tglbayar = CType(bayarRow.Rows(intI)("tglbayar"), DateTime)
                        _jambayar = CType(bayarRow.Rows(intI)("jambayar"), String)
                        _shift = CType(bayarRow.Rows(intI)("shift"), String)
                        _kdstatusbayar = CType(bayarRow.Rows(intI)("kdstatusbayar"), String)

                        _totaltagihan = CType(bayarRow.Rows(intI)("totaltagihan"), Decimal)
                        _totaltagihan2 = CType(bayarRow.Rows(intI)("totaltagihan2"), Decimal)

                        _bayar1 = CType(bayarRow.Rows(intI)("bayar1"), Decimal)
                        _kartu1 = CType(bayarRow.Rows(intI)("kartu1"), String)
                        _bank1 = CType(bayarRow.Rows(intI)("bank1"), String)
                        _nokartu1 = CType(bayarRow.Rows(intI)("nokartu1"), String)
                        ' tglkartu1 to tglkartu3 must hold a date even when the matching bayar
                        ' amount is zero, because DBNull cannot be cast to DateTime.
                        _tglkartu1 = CType(bayarRow.Rows(intI)("tglkartu1"), DateTime)

                        _bayar2 = CType(bayarRow.Rows(intI)("bayar2"), Decimal)
                        _kartu2 = CType(bayarRow.Rows(intI)("kartu2"), String)
                        _bank2 = CType(bayarRow.Rows(intI)("bank2"), String)
                        _nokartu2 = CType(bayarRow.Rows(intI)("nokartu2"), String)
                        _tglkartu2 = CType(bayarRow.Rows(intI)("tglkartu2"), DateTime)

                        _bayar3 = CType(bayarRow.Rows(intI)("bayar3"), Decimal)
                        _kartu3 = CType(bayarRow.Rows(intI)("kartu3"), String)
                        _bank3 = CType(bayarRow.Rows(intI)("bank3"), String)
                        _nokartu3 = CType(bayarRow.Rows(intI)("nokartu3"), String)
                        _tglkartu3 = CType(bayarRow.Rows(intI)("tglkartu3"), DateTime)

                        _bayar4 = CType(bayarRow.Rows(intI)("bayar4"), Decimal)
                        _kartu4 = CType(bayarRow.Rows(intI)("kartu4"), String)
                        _bank4 = CType(bayarRow.Rows(intI)("bank4"), String)
                        _nokartu4 = CType(bayarRow.Rows(intI)("nokartu4"), String)

                        _bayar5 = CType(bayarRow.Rows(intI)("bayar5"), Decimal)
                        _disc = CType(bayarRow.Rows(intI)("disc"), Decimal)
                        _kdtpdiskon = CType(bayarRow.Rows(intI)("kdtpdiskon"), String)

                        _batal = CType(bayarRow.Rows(intI)("batal"), Boolean)

                        _pembayar = CType(bayarRow.Rows(intI)("pembayar"), String)
                        _selisih = CType(bayarRow.Rows(intI)("selisih"), Decimal)
                        _otomatis = CType(bayarRow.Rows(intI)("otomatis"), Boolean)
                        _keterangan = CType(bayarRow.Rows(intI)("keterangan"), String)

                        _usrinsert = CType(bayarRow.Rows(intI)("usrinsert"), String)

                        _pemegangkartu = CType(bayarRow.Rows(intI)("pemegangkartu"), String)
                        _pemegangkartu2 = CType(bayarRow.Rows(intI)("pemegangkartu2"), String)
                        _pemegangkartu3 = CType(bayarRow.Rows(intI)("pemegangkartu3"), String)
                        _pemegangkartu4 = CType(bayarRow.Rows(intI)("pemegangkartu4"), String)

                        _depositin = CType(bayarRow.Rows(intI)("depositin"), Decimal)
                        _depositout = CType(bayarRow.Rows(intI)("depositout"), Decimal)
                        _voucher = CType(bayarRow.Rows(intI)("voucher"), Decimal)
                        _gratisvoucher = CType(bayarRow.Rows(intI)("gratisvoucher"), Decimal)

                        _pembulatan = CType(bayarRow.Rows(intI)("pembulatan"), Decimal)

                        With objCommand.Parameters
                            ' In this constructor the arguments are size, direction, isNullable,
                            ' precision, scale, source column, row version and value. No data
                            ' adapter is involved, so only the last argument, the value, is sent
                            ' to the procedure.
                            .Add(New SqlParameter("@noBayar", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoBayar))
                            .Add(New SqlParameter("@noReg", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, r_NoReg))
                            .Add(New SqlParameter("@tglBayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglbayar))
                            .Add(New SqlParameter("@jamBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jambayar))
                            .Add(New SqlParameter("@shift", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _shift))
                            .Add(New SqlParameter("@kdStatusBayar", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdstatusbayar))
                            ' The Money parameters use precision 19 and scale 4, the fixed shape
                            ' of the SQL money type, so amounts keep four decimal places.
                            .Add(New SqlParameter("@totalTagihan", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _totaltagihan))
                            .Add(New SqlParameter("@totalTagihan2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _totaltagihan2))

                            .Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _bayar1))
                            .Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kartu1))
                            .Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bank1))
                            .Add(New SqlParameter("@noKartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokartu1))
                            .Add(New SqlParameter("@tglKartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglkartu1))

                            .Add(New SqlParameter("@bayar2", SqlDbType.Money, 10, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _bayar2))
                            .Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kartu2))
                            .Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bank2))
                            .Add(New SqlParameter("@noKartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokartu2))
                            .Add(New SqlParameter("@tglKartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglkartu2))

                            .Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _bayar3))
                            .Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kartu3))
                            .Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bank3))
                            .Add(New SqlParameter("@noKartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokartu3))
                            .Add(New SqlParameter("@tglKartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglkartu3))

                            .Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _bayar4))
                            .Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kartu4))
                            .Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bank4))
                            .Add(New SqlParameter("@noKartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokartu4))

                            .Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _bayar5))

                            .Add(New SqlParameter("@disc", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _disc))
                            .Add(New SqlParameter("@kdtpdiskon", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdtpdiskon))

                            ' Bit parameters take the Boolean casts directly; True is sent as 1
                            ' and False as 0.
                            .Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _batal))

                            .Add(New SqlParameter("@pembayar", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _pembayar))
                            .Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _selisih))
                            .Add(New SqlParameter("@otomatis", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _otomatis))
                            .Add(New SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))

                            .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrinsert))

                            .Add(New SqlParameter("@pemegangkartu", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _pemegangkartu))
                            .Add(New SqlParameter("@pemegangkartu2", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _pemegangkartu2))
                            .Add(New SqlParameter("@pemegangkartu3", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _pemegangkartu3))
                            .Add(New SqlParameter("@pemegangkartu4", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _pemegangkartu4))

                            ' These overloads take no explicit type, so SqlClient infers one from
                            ' each value; a Decimal becomes SqlDbType.Decimal here rather than
                            ' Money. Stored procedure parameters are matched by name, so each name
                            ' must match the one sprd_bayar_Insert declares.
                            .Add("@depositin", _depositin)
                            .Add("@depositout", _depositout)
                            .Add(New SqlParameter("@Voucher", _voucher))
                            .Add(New SqlParameter("@gratisvoucher", _gratisvoucher))

                            .Add(New SqlParameter("@pembulatan", _pembulatan))

                        End With
                        ' The header insert runs before its deposit record. An exception here
                        ' skips the deposit, every remaining row and every update loop, and goes
                        ' straight to the rollback.
                        objCommand.ExecuteNonQuery()

                        'Insert  Deposit
                        If _depositin > 0 Or _depositout > 0 Then
                            ' The deposit insert only runs when at least one deposit amount is
                            ' positive. For example, depositin 0 and depositout 25000 call it,
                            ' while two zeros, or only negative values, skip it.
                            cmdDepositInsert = New SqlCommand
                            With cmdDepositInsert
                                .CommandText = strSQL_DepositInsert.ToString
                                .CommandType = CommandType.StoredProcedure
                                .Connection = objConnection
                                .Transaction = objTrans

                                ' AddWithValue infers each type from the value. @nobayar carries
                                ' the same payment number as the header, and @tgl reuses the
                                ' header's payment date.
                                .Parameters.AddWithValue("@noreg", r_NoReg)
                                .Parameters.AddWithValue("@tgl", _tglbayar)
                                .Parameters.AddWithValue("@nobayar", _NoBayar)
                                .Parameters.AddWithValue("@depositin", _depositin)
                                .Parameters.AddWithValue("@depositout", _depositout)
                                .Parameters.AddWithValue("@usrinsert", _usrinsert)
                                .ExecuteNonQuery()
                            End With
                        End If

                    Next

                End With

                'UpdateNoBayar
                With rddetilRow
                    ' An empty table skips its loop, but a table that is Nothing throws
                    ' NullReferenceException at .Rows, which rolls back the whole payment.
                    For intI = 0 To (rddetilRow.Rows.Count - 1)
                        Dim objUpddtlCommand As New SqlCommand
                        With objUpddtlCommand
                            .CommandText = obatSQLStatement.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = objConnection
                            .Transaction = objTrans
                        End With

                        ' counter picks out the detail row to stamp, and updater is passed through
                        ' unchanged as @updater. Both must be non-null, or the cast throws.
                        strNoTransaksi = CType(rddetilRow.Rows(intI)("counter"), Decimal)
                        strNoChargesStatus = CType(rddetilRow.Rows(intI)("updater"), String)

                        With objUpddtlCommand.Parameters
                            .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, strNoTransaksi))
                            ' @bayar is always True, so this method only ever marks rows as paid
                            ' and never clears that mark.
                            .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, True))
                            .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoBayar))
                            .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strNoChargesStatus))
                        End With
                        ' Each stamp runs in the same transaction as the header insert, so a
                        ' failure on any detail row also undoes the header and the deposit already
                        ' written.
                        objUpddtlCommand.ExecuteNonQuery()
                    Next
                End With

                With rdobatRow
                    For intI = 0 To (rdobatRow.Rows.Count - 1)
                        Dim objUpddtlCommand As New SqlCommand
                        With objUpddtlCommand
                            ' rdobatRow rows go to sprd_Transaksi_Obat_UpdateNoBayar, through the
                            ' builder named rdObatMDSQLStatement.
                            .CommandText = rdObatMDSQLStatement.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = objConnection
                            .Transaction = objTrans
                        End With

                        strNoTransaksi = CType(rdobatRow.Rows(intI)("counter"), Decimal)
                        strNoChargesStatus = CType(rdobatRow.Rows(intI)("updater"), String)

                        With objUpddtlCommand.Parameters
                            .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, strNoTransaksi))
                            .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, True))
                            .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoBayar))
                            .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strNoChargesStatus))
                        End With
                        objUpddtlCommand.ExecuteNonQuery()
                    Next
                End With

                With mddetilRow
                    For intI = 0 To (mddetilRow.Rows.Count - 1)
                        Dim objUpddtlCommand As New SqlCommand
                        With objUpddtlCommand
                            ' mddetilRow rows go to spmd_dttransaksiRD_UpdateNoBayar, through the
                            ' builder named rdObatRDSQLStatement.
                            .CommandText = rdObatRDSQLStatement.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = objConnection
                            .Transaction = objTrans
                        End With

                        strNoTransaksi = CType(mddetilRow.Rows(intI)("counter"), Decimal)
                        strNoChargesStatus = CType(mddetilRow.Rows(intI)("updater"), String)

                        With objUpddtlCommand.Parameters
                            .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, strNoTransaksi))
                            .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, True))
                            .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoBayar))
                            .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strNoChargesStatus))
                        End With
                        objUpddtlCommand.ExecuteNonQuery()
                    Next
                End With

                With mdobatRow
                    For intI = 0 To (mdobatRow.Rows.Count - 1)
                        Dim objUpddtlCommand As New SqlCommand
                        With objUpddtlCommand
                            ' mdobatRow rows go to spmd_dttrobatRD_UpdateNoBayar with the same
                            ' four parameters as the other loops.
                            .CommandText = mdObatRDSQLStatement.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = objConnection
                            .Transaction = objTrans
                        End With

                        strNoTransaksi = CType(mdobatRow.Rows(intI)("counter"), Decimal)
                        strNoChargesStatus = CType(mdobatRow.Rows(intI)("updater"), String)

                        With objUpddtlCommand.Parameters
                            .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, strNoTransaksi))
                            .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, True))
                            .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoBayar))
                            .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strNoChargesStatus))
                        End With
                        objUpddtlCommand.ExecuteNonQuery()
                    Next
                End With

                With rdlogistikRow
                    For intI = 0 To (rdlogistikRow.Rows.Count - 1)
                        Dim objUpddtlCommand As New SqlCommand
                        With objUpddtlCommand
                            ' rdlogistikRow rows go to sprd_Transaksi_Logistik_UpdateNoBayar.
                            .CommandText = rdLogistikSQLStatement.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = objConnection
                            .Transaction = objTrans
                        End With

                        strNoTransaksi = CType(rdlogistikRow.Rows(intI)("counter"), Decimal)
                        strNoChargesStatus = CType(rdlogistikRow.Rows(intI)("updater"), String)

                        With objUpddtlCommand.Parameters
                            .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, strNoTransaksi))
                            .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, True))
                            .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoBayar))
                            .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strNoChargesStatus))
                        End With
                        objUpddtlCommand.ExecuteNonQuery()
                    Next
                End With

                With mdlogistikRow
                    For intI = 0 To mdlogistikRow.Rows.Count - 1
                        Dim objUpddtlCommand As New SqlCommand
                        With objUpddtlCommand
                            ' mdlogistikRow rows go to spmd_dttrlogistikRD_UpdateNoBayar; this is
                            ' the last group stamped before the commit.
                            .CommandText = mdLogistikSQLStatement.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = objConnection
                            .Transaction = objTrans
                        End With

                        strNoTransaksi = CType(mdlogistikRow.Rows(intI)("counter"), Decimal)
                        strNoChargesStatus = CType(mdlogistikRow.Rows(intI)("updater"), String)

                        With objUpddtlCommand.Parameters
                            .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, strNoTransaksi))
                            .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, True))
                            .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoBayar))
                            .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strNoChargesStatus))
                        End With
                        objUpddtlCommand.ExecuteNonQuery()
                    Next
                End With

                ' The commit is reached only when the header rows, their deposits and all six
                ' update groups have succeeded, in that order.
                objTrans.Commit()
                ' The Finally block still runs after this Return, so the tables and the connection
                ' are released on success as well.
                Return True

            Catch ex As Exception
                ' The rollback undoes every header, deposit and stamp written in this call. The
                ' exception is then published rather than rethrown, and control falls out of the
                ' function, so the Boolean result keeps its default of False.
                objTrans.Rollback()
                Common.ExceptionManager.Publish(ex)
            Finally
                ' Dispose is called on every caller-supplied table, on success and failure alike.
                ' The parameters are ByVal, so setting them to Nothing clears only the local
                ' references, not the caller's variables.
                If Not (bayarRow Is Nothing) Then bayarRow.Dispose()
                bayarRow = Nothing

                If Not (rddetilRow Is Nothing) Then rddetilRow.Dispose()
                rddetilRow = Nothing


                If Not (rdobatRow Is Nothing) Then rdobatRow.Dispose()
                rdobatRow = Nothing

                If Not (mddetilRow Is Nothing) Then mddetilRow.Dispose()
                mddetilRow = Nothing


                If Not (mdobatRow Is Nothing) Then mdobatRow.Dispose()
                mdobatRow = Nothing

                If Not (rdlogistikRow Is Nothing) Then rdlogistikRow.Dispose()
                rdlogistikRow = Nothing

                If Not (mdlogistikRow Is Nothing) Then mdlogistikRow.Dispose()
                mdlogistikRow = Nothing

                ' The connection is closed only while it is still open, then disposed, whether the
                ' transaction committed or rolled back.
                If Not (objConnection Is Nothing) Then
                    If objConnection.State = ConnectionState.Open Then
                        objConnection.Close()
                    End If
                    objConnection.Dispose()
                    objConnection = Nothing
                End If
            End Try
        End Function
    End Class
End Namespace
