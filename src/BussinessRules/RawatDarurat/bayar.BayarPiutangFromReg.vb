' Records a payment taken at registration in a single SQL Server transaction: a patient payment, a
' guarantor payment with its institutional receivable, or both. InsertBayarPiutang_FromReg builds
' two document numbers up front, one for the patient payment and one shared by the guarantor
' payment and the receivable. It then runs stored procedures in a fixed order: insert the payment
' rows, flag the billed detail rows with the payment number, insert the guarantor payment rows,
' insert the receivable rows, and flag the guarantor's detail rows with the receivable number.
' Everything commits together or is rolled back together. The caller gets back the number of
' whichever payment was written, or Nothing.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text

Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Medinfras.Common

Imports DRAVANIX.BussinessRules.RawatJalan
Imports DRAVANIX.BussinessRules.RawatDarurat
Imports DRAVANIX.BussinessRules.Billing
Imports DRAVANIX.BussinessRules.Finance


Namespace BussinessRules.RawatDarurat
    Partial Public Class bayar
        Inherits BRInteractionBase

        ''' <summary>
        ''' Each DataTable is read column by column, so its column names must match the ones read
        ''' below. Flow: bayarRow and rjdetilRow drive the patient part, while bayarpiRow, piRow and
        ''' rjdetilRow_ins drive the guarantor part. prefix and prefix_pi choose the two number
        ''' series. The return value is the trimmed patient payment number if bayarRow had rows,
        ''' otherwise the trimmed receivable number if bayarpiRow had rows, otherwise Nothing.
        ''' </summary>
        Public Function InsertBayarPiutang_FromReg(bayarRow As DataTable, bayarpiRow As DataTable, rjdetilRow As DataTable, rjdetilRow_ins As DataTable, piRow As DataTable, ByVal prefix As String, ByVal prefix_pi As String) As String
            Dim cmd As SqlCommand
            Dim cn As SqlConnection = New SqlConnection(Me.ConnectionString)

            ' The patient payment number is the prefix followed by whatever this object's default
            ' indexer returns for that prefix. For example, prefix "RD" with a returned value of
            ' "000123" gives "RD000123". It is built before the connection opens, so it exists
            ' even when bayarRow is empty and is never used.
            Dim counter As String = Me(prefix)
            Dim noBayar As String = prefix & counter

            ' The guarantor number comes from a second series and is used in three places: as
            ' @noBayar of the guarantor payment, as @nopiutang of the receivable, and as @nobayar
            ' when flagging rjdetilRow_ins. That shared value is what ties those three records to
            ' each other.
            Dim counter_pi As String = Me(prefix_pi)
            Dim nopiutang As String = prefix_pi & counter_pi

            Dim da As SqlDataAdapter
            ' The patient and guarantor payment inserts both call sprd_Bayar_Insert and differ
            ' only in the number and row data they pass. The two flag updates call different
            ' procedures.
            Dim stbSQL_bayar As New StringBuilder
            stbSQL_bayar.Append("sprd_Bayar_Insert")

            Dim stbSQL_bayar_pi As New StringBuilder
            stbSQL_bayar_pi.Append("sprd_Bayar_Insert")

            Dim stbSQL_piutang As New StringBuilder
            stbSQL_piutang.Append("sprs_PiutangInstansi_Insert")

            Dim stbSQL_TRX As New StringBuilder
            stbSQL_TRX.Append("sprd_Transaksi_Detil_UpdateBayar")

            Dim stbSQL_TRX_pi As New StringBuilder
            stbSQL_TRX_pi.Append("sprd_Transaksi_Detil_UpdateBayar_pi")

            ' The connection is opened before the transaction starts because BeginTransaction
            ' needs an open connection. Every command below is bound to this one connection and
            ' transaction.
            cn.Open()
            Dim trans As SqlTransaction

            Try
                ' From here on, any exception from any command or column read reaches the Catch
                ' and rolls back all work done so far in this call.
                trans = cn.BeginTransaction

                'INSERT BAYAR
                If bayarRow.Rows.Count > 0 Then
                    ' Every row of bayarRow is inserted under the same noBayar. More than one row
                    ' therefore means several payment rows sharing one number.
                    For i As Integer = 0 To bayarRow.Rows.Count - 1 Step +1
                        ' A fresh command is built for each row because its Parameters collection
                        ' is filled per row. Reusing one command would add duplicate parameter
                        ' names on the second pass.
                        Dim cmdBayar As New SqlCommand
                        With cmdBayar
                            .CommandText = stbSQL_bayar.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cn
                            .Transaction = trans
                        End With

                        With bayarRow
                            ' Each column is assigned straight to a typed variable. A DBNull value
                            ' cannot convert to String, Date or Decimal, and a missing column name
                            ' throws. Either case rolls back the whole transaction, so the caller
                            ' must fill every column read here, including the card fields of
                            ' unused payment slots.
                            Dim noReg As String = .Rows(i)("noreg")
                            Dim tglBayar As Date = .Rows(i)("tglbayar")
                            Dim jamBayar As String = .Rows(i)("jambayar")
                            Dim shift As String = .Rows(i)("shift")
                            Dim kdStatusBayar As String = .Rows(i)("kdstatusbayar")
                            ' There are two bill totals, five payment amounts and a discount, all
                            ' read as Decimal and later sent as SQL money with scale 4.
                            Dim totalTagihan As Decimal = .Rows(i)("totaltagihan")
                            Dim totalTagihan2 As Decimal = .Rows(i)("totaltagihan2")
                            Dim bayar1 As Decimal = .Rows(i)("bayar1")
                            Dim kartu1 As String = .Rows(i)("kartu1")
                            Dim bank1 As String = .Rows(i)("bank1")
                            Dim noKartu1 As String = .Rows(i)("nokartu1")
                            Dim tglKartu1 As Date = .Rows(i)("tglkartu1")
                            Dim feeKartu1 As Decimal = .Rows(i)("feekartu1")
                            Dim bayar2 As Decimal = .Rows(i)("bayar2")
                            Dim kartu2 As String = .Rows(i)("kartu2")
                            Dim bank2 As String = .Rows(i)("bank2")
                            Dim noKartu2 As String = .Rows(i)("nokartu2")
                            Dim tglKartu2 As Date = .Rows(i)("tglkartu2")
                            Dim feeKartu2 As Decimal = .Rows(i)("feekartu2")
                            Dim bayar3 As Decimal = .Rows(i)("bayar3")
                            Dim kartu3 As String = .Rows(i)("kartu3")
                            Dim bank3 As String = .Rows(i)("bank3")
                            Dim noKartu3 As String = .Rows(i)("nokartu3")
                            Dim tglKartu3 As Date = .Rows(i)("tglkartu3")
                            Dim feeKartu3 As Decimal = .Rows(i)("feekartu3")
                            Dim bayar4 As Decimal = .Rows(i)("bayar4")
                            Dim kartu4 As String = .Rows(i)("kartu4")
                            Dim bank4 As String = .Rows(i)("bank4")
                            Dim noKartu4 As String = .Rows(i)("nokartu4")
                            Dim feeKartu4 As Decimal = .Rows(i)("feekartu4")
                            Dim bayar5 As Decimal = .Rows(i)("bayar5")
                            Dim disc As Decimal = .Rows(i)("disc")
                            Dim keterangan As String = .Rows(i)("keterangan")
                            Dim usrinsert As String = .Rows(i)("pengedit")
                            Dim batal As Boolean = .Rows(i)("batal")
                            Dim pembayar As String = .Rows(i)("pembayar")
                            Dim jkwaktu As Decimal = .Rows(i)("jkwaktu")
                            Dim otomatis As Boolean = .Rows(i)("otomatis")
                            Dim selisih As Decimal = .Rows(i)("selisih")
                            Dim kdtpdiskon As String = .Rows(i)("kdtpdiskon")

                            With cmdBayar.Parameters
                                ' In this SqlParameter constructor the last argument is the value
                                ' actually sent. The source column and DataRowVersion only matter
                                ' when a DataAdapter drives the command, so they have no effect on
                                ' this direct ExecuteNonQuery.
                                .Add(New SqlParameter("@noBayar", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noBayar))
                                .Add(New SqlParameter("@noReg", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noReg))
                                .Add(New SqlParameter("@tglBayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglBayar))
                                ' Fixed-size Char parameters, such as jamBayar at 5 characters,
                                ' limit how much of each string value is transmitted.
                                .Add(New SqlParameter("@jamBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, jamBayar))
                                .Add(New SqlParameter("@shift", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, shift))
                                .Add(New SqlParameter("@kdStatusBayar", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdStatusBayar))
                                .Add(New SqlParameter("@totalTagihan", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, totalTagihan))
                                .Add(New SqlParameter("@totalTagihan2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, totalTagihan2))
                                .Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, bayar1))
                                .Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kartu1))
                                .Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, bank1))
                                .Add(New SqlParameter("@noKartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noKartu1))
                                .Add(New SqlParameter("@tglKartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglKartu1))
                                .Add(New SqlParameter("@bayar2", SqlDbType.Money, 10, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, bayar2))
                                .Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kartu2))
                                .Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, bank2))
                                .Add(New SqlParameter("@noKartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noKartu2))
                                .Add(New SqlParameter("@tglKartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglKartu2))
                                .Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, bayar3))
                                .Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kartu3))
                                .Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, bank3))
                                .Add(New SqlParameter("@noKartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noKartu3))
                                .Add(New SqlParameter("@tglKartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglKartu3))
                                .Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, bayar4))
                                .Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kartu4))
                                .Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, bank4))
                                .Add(New SqlParameter("@noKartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noKartu4))
                                .Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, bayar5))
                                .Add(New SqlParameter("@disc", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, disc))
                                .Add(New SqlParameter("@kdtpdiskon", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdtpdiskon))
                                ' batal and otomatis are Booleans sent as SQL bit, so True goes as
                                ' 1 and False as 0.
                                .Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, batal))
                                .Add(New SqlParameter("@pembayar", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, pembayar))
                                .Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, selisih))
                                .Add(New SqlParameter("@otomatis", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, otomatis))
                                .Add(New SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, keterangan))
                                .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, usrinsert))

                                ' The four card-holder name parameters are always sent as empty
                                ' strings on this path, whatever the input rows contain.
                                .Add(New SqlParameter("@pemegangkartu", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, String.Empty))
                                .Add(New SqlParameter("@pemegangkartu2", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, String.Empty))
                                .Add(New SqlParameter("@pemegangkartu3", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, String.Empty))
                                .Add(New SqlParameter("@pemegangkartu4", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, String.Empty))

                                ' Deposit in and out are both sent as zero on this registration
                                ' path.
                                .Add("@depositin", 0D)
                                .Add("@depositout", 0D)

                            End With
                            ' Each insert runs inside the transaction, so nothing is visible to
                            ' other connections until the Commit below.
                            cmdBayar.ExecuteNonQuery()
                        End With
                    Next

                    'UPDATE FLAGGING BILLING
                    For i As Integer = 0 To rjdetilRow.Rows.Count - 1 Step +1
                        ' This loop sits inside the bayarRow check, so the rows of rjdetilRow are
                        ' flagged only when a patient payment was inserted. If bayarRow is empty,
                        ' rjdetilRow is ignored even when it has rows.
                        Dim cmdTRX As New SqlCommand
                        With cmdTRX
                            .CommandText = stbSQL_TRX.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cn
                            .Transaction = trans
                        End With

                        With rjdetilRow
                            ' The detail row's counter is its key for the update. It is sent as
                            ' decimal(18,0), so a fractional value cannot identify a row.
                            Dim counterDetil As Decimal = .Rows(i)("counter")
                            Dim updater As String = .Rows(i)("updater")


                            With cmdTRX.Parameters
                                .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, counterDetil))
                                ' Each listed detail row is marked as paid (@bayar = 1) and
                                ' stamped with noBayar, which links the billing lines to the
                                ' payment just inserted.
                                .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, True))
                                .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noBayar))
                                ' The updater column of each detail row, not the payment's
                                ' pengedit, is recorded as the user doing the update.
                                .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, updater))
                            End With
                            ' Because this runs after the payment inserts, the payment number
                            ' already exists in the same transaction when the detail rows point to
                            ' it.
                            cmdTRX.ExecuteNonQuery()
                        End With
                    Next
                    'END UPDATE FLAGGING BILLING
                End If

                'INSERT BAYAR PENJAMIN
                If bayarpiRow.Rows.Count > 0 Then
                    ' The guarantor block is independent of the patient block: either, both or
                    ' neither may run, depending only on whether each table has rows.
                    For i As Integer = 0 To bayarpiRow.Rows.Count - 1 Step +1
                        ' As with the patient insert, one command is built per row. Every
                        ' guarantor row is inserted under the same nopiutang.
                        Dim cmdBayar_pi As New SqlCommand
                        With cmdBayar_pi
                            .CommandText = stbSQL_bayar_pi.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cn
                            .Transaction = trans
                        End With

                        With bayarpiRow
                            Dim noReg As String = .Rows(i)("noreg")
                            Dim tglBayar As Date = .Rows(i)("tglbayar")
                            Dim jamBayar As String = .Rows(i)("jambayar")
                            Dim shift As String = .Rows(i)("shift")
                            Dim kdStatusBayar As String = .Rows(i)("kdstatusbayar")
                            Dim totalTagihan As Decimal = .Rows(i)("totaltagihan")
                            Dim totalTagihan2 As Decimal = .Rows(i)("totaltagihan2")
                            Dim bayar1 As Decimal = .Rows(i)("bayar1")
                            Dim kartu1 As String = .Rows(i)("kartu1")
                            Dim bank1 As String = .Rows(i)("bank1")
                            Dim noKartu1 As String = .Rows(i)("nokartu1")
                            Dim tglKartu1 As Date = .Rows(i)("tglkartu1")
                            Dim feeKartu1 As Decimal = .Rows(i)("feekartu1")
                            Dim bayar2 As Decimal = .Rows(i)("bayar2")
                            Dim kartu2 As String = .Rows(i)("kartu2")
                            Dim bank2 As String = .Rows(i)("bank2")
                            Dim noKartu2 As String = .Rows(i)("nokartu2")
                            Dim tglKartu2 As Date = .Rows(i)("tglkartu2")
                            Dim feeKartu2 As Decimal = .Rows(i)("feekartu2")
                            Dim bayar3 As Decimal = .Rows(i)("bayar3")
                            Dim kartu3 As String = .Rows(i)("kartu3")
                            Dim bank3 As String = .Rows(i)("bank3")
                            Dim noKartu3 As String = .Rows(i)("nokartu3")
                            Dim tglKartu3 As Date = .Rows(i)("tglkartu3")
                            Dim feeKartu3 As Decimal = .Rows(i)("feekartu3")
                            Dim bayar4 As Decimal = .Rows(i)("bayar4")
                            Dim kartu4 As String = .Rows(i)("kartu4")
                            Dim bank4 As String = .Rows(i)("bank4")
                            Dim noKartu4 As String = .Rows(i)("nokartu4")
                            Dim feeKartu4 As Decimal = .Rows(i)("feekartu4")
                            Dim bayar5 As Decimal = .Rows(i)("bayar5")
                            Dim disc As Decimal = .Rows(i)("disc")
                            Dim kdtpdiskon As String = .Rows(i)("kdtpdiskon")
                            Dim keterangan As String = .Rows(i)("keterangan")
                            Dim usrinsert As String = .Rows(i)("pengedit")
                            Dim batal As Boolean = .Rows(i)("batal")
                            Dim pembayar As String = .Rows(i)("pembayar")
                            Dim jkwaktu As Decimal = .Rows(i)("jkwaktu")
                            Dim otomatis As Boolean = .Rows(i)("otomatis")
                            Dim selisih As Decimal = .Rows(i)("selisih")

                            With cmdBayar_pi.Parameters
                                ' The guarantor payment is stored under the receivable number
                                ' rather than noBayar, so the payment and the receivable created
                                ' below carry the same number.
                                .Add(New SqlParameter("@noBayar", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, nopiutang))
                                .Add(New SqlParameter("@noReg", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noReg))
                                .Add(New SqlParameter("@tglBayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglBayar))
                                .Add(New SqlParameter("@jamBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, jamBayar))
                                ' This parameter is sized 10, the same as for the patient payment,
                                ' so a guarantor row's shift is sent like a patient row's.
                                .Add(New SqlParameter("@shift", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, shift))
                                .Add(New SqlParameter("@kdStatusBayar", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdStatusBayar))
                                .Add(New SqlParameter("@totalTagihan", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, totalTagihan))
                                .Add(New SqlParameter("@totalTagihan2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, totalTagihan2))
                                .Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, bayar1))
                                .Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kartu1))
                                .Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, bank1))
                                .Add(New SqlParameter("@noKartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noKartu1))
                                .Add(New SqlParameter("@tglKartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglKartu1))
                                ' The column-to-parameter mapping matches the patient insert one
                                ' for one, so a change to the procedure's signature must be made
                                ' in both blocks.
                                .Add(New SqlParameter("@bayar2", SqlDbType.Money, 10, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, bayar2))
                                .Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kartu2))
                                .Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, bank2))
                                .Add(New SqlParameter("@noKartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noKartu2))
                                .Add(New SqlParameter("@tglKartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglKartu2))
                                .Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, bayar3))
                                .Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kartu3))
                                .Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, bank3))
                                .Add(New SqlParameter("@noKartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noKartu3))
                                .Add(New SqlParameter("@tglKartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglKartu3))
                                .Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, bayar4))
                                .Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kartu4))
                                .Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, bank4))
                                .Add(New SqlParameter("@noKartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noKartu4))
                                .Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, bayar5))
                                .Add(New SqlParameter("@disc", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, disc))
                                .Add(New SqlParameter("@kdtpdiskon", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdtpdiskon))
                                .Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, batal))
                                .Add(New SqlParameter("@pembayar", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, pembayar))
                                .Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, selisih))
                                .Add(New SqlParameter("@otomatis", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, otomatis))
                                .Add(New SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, keterangan))
                                .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, usrinsert))

                                ' The card-holder names are again sent empty, as in the patient
                                ' insert.
                                .Add(New SqlParameter("@pemegangkartu", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, String.Empty))
                                .Add(New SqlParameter("@pemegangkartu2", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, String.Empty))
                                .Add(New SqlParameter("@pemegangkartu3", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, String.Empty))
                                .Add(New SqlParameter("@pemegangkartu4", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, String.Empty))

                                ' AddWithValue infers the parameter type from the Decimal value.
                                ' The zero deposit values match the patient insert.
                                .AddWithValue("@depositin", 0D)
                                .AddWithValue("@depositout", 0D)
                            End With
                            ' The guarantor payment rows are written before the receivable rows
                            ' that share their number.
                            cmdBayar_pi.ExecuteNonQuery()
                        End With
                    Next

                    'INSERT PIUTANG 
                    For i As Integer = 0 To piRow.Rows.Count - 1 Step +1
                        ' Receivable rows are inserted only when bayarpiRow had rows, because this
                        ' loop is inside that check. piRow rows without a guarantor payment are
                        ' ignored.
                        Dim cmdPiutang As New SqlCommand
                        With cmdPiutang
                            .CommandText = stbSQL_piutang.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cn
                            .Transaction = trans
                        End With

                        With piRow
                            ' The receivable date is taken from the row's tglbayar column, so
                            ' piRow must carry that column name rather than one named for the
                            ' receivable.
                            Dim tglPiutang As Date = .Rows(i)("tglbayar")
                            Dim noreg As String = .Rows(i)("noreg")
                            Dim norm As String = .Rows(i)("norm")
                            ' totpiutang is the amount owed by the institution identified by
                            ' kdinstansi, sent as money with scale 4.
                            Dim totpiutang As Decimal = .Rows(i)("totpiutang")
                            Dim updater As String = .Rows(i)("updater")
                            Dim kdinstansi As String = .Rows(i)("kdinstansi")
                            Dim app As String = .Rows(i)("app")

                            With cmdPiutang.Parameters
                                .Add(New SqlParameter("@nopiutang", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, nopiutang))
                                .Add(New SqlParameter("@tglpiutang", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, tglPiutang))
                                .Add(New SqlParameter("@kdinstansi", SqlDbType.VarChar, 10, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, kdinstansi))
                                .Add(New SqlParameter("@totpiutang", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, Nothing, DataRowVersion.Proposed, totpiutang))
                                ' The term parameter is fixed at zero here, whatever the input
                                ' rows contain.
                                .Add(New SqlParameter("@tempo", SqlDbType.Int, 4, ParameterDirection.Input, False, 4, 0, Nothing, DataRowVersion.Proposed, 0))
                                .Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, noreg))
                                .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, updater))
                                ' app is read from each row and passed through unchanged as a
                                ' 10-character value.
                                .Add(New SqlParameter("@app", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, app))
                            End With
                            ' Each receivable row runs under the shared receivable number inside
                            ' the same transaction.
                            cmdPiutang.ExecuteNonQuery()
                        End With
                    Next

                    'UPDATE FLAGGING BILLING
                    For i As Integer = 0 To rjdetilRow_ins.Rows.Count - 1 Step +1
                        ' The guarantor's detail rows are flagged with a separate procedure from
                        ' the patient flagging. Like the receivable loop, it runs only when
                        ' bayarpiRow had rows.
                        Dim cmdTRX_pi As New SqlCommand
                        With cmdTRX_pi
                            .CommandText = stbSQL_TRX_pi.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cn
                            .Transaction = trans
                        End With

                        With rjdetilRow_ins
                            Dim counterDetil As Decimal = .Rows(i)("counter")
                            Dim updater As String = .Rows(i)("updater")
                            With cmdTRX_pi.Parameters
                                .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, counterDetil))
                                .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, True))
                                ' The detail rows are stamped with nopiutang, so billing lines
                                ' covered by the guarantor point to the receivable and guarantor
                                ' payment number instead of noBayar.
                                .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, nopiutang))
                                .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, updater))
                            End With
                            ' This is the last write; after it every patient and guarantor record
                            ' for this registration is in place.
                            cmdTRX_pi.ExecuteNonQuery()
                        End With
                    Next
                    'END UPDATE FLAGGING BILLING
                End If

                ' The commit happens only after all loops succeed, so partial payments,
                ' receivables or flags are never kept.
                trans.Commit()

                ' The patient number takes priority. For example, with one row in bayarRow and one
                ' in bayarpiRow the caller gets noBayar, and must keep nopiutang some other way if
                ' it needs it.
                If bayarRow.Rows.Count > 0 Then
                    Return noBayar.Trim
                ElseIf bayarpiRow.Rows.Count > 0 Then
                    ' This branch is reached only when bayarRow is empty. If bayarpiRow is empty
                    ' too, the function ends without a Return and yields Nothing even though the
                    ' commit succeeded.
                    Return nopiutang.Trim
                End If

            Catch ex As Exception
                ' The transaction is rolled back and the exception is handed to
                ' ExceptionManager.Publish without being rethrown. The caller therefore sees
                ' Nothing instead of an exception, which is indistinguishable from the case where
                ' there was nothing to insert.
                trans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                ' The Finally block calls Dispose on the caller's DataTables on every exit,
                ' whether the call succeeded or failed. Setting the parameters to Nothing only
                ' clears this method's ByVal copies of the references, not the caller's variables.
                If Not bayarRow Is Nothing Then bayarRow.Dispose()
                bayarRow = Nothing
                If Not bayarpiRow Is Nothing Then bayarpiRow.Dispose()
                bayarpiRow = Nothing
                If Not piRow Is Nothing Then piRow.Dispose()
                piRow = Nothing
                If Not rjdetilRow Is Nothing Then rjdetilRow.Dispose()
                rjdetilRow = Nothing
                If Not rjdetilRow_ins Is Nothing Then rjdetilRow_ins.Dispose()
                rjdetilRow_ins = Nothing

                ' The connection is closed only if it is still open, and disposing it afterwards
                ' releases it on every path, including after a rollback.
                If Not cn Is Nothing Then
                    If cn.State = ConnectionState.Open Then
                        cn.Close()
                    End If
                End If
                cn.Dispose()
                cn = Nothing
            End Try

        End Function


    End Class
End Namespace
