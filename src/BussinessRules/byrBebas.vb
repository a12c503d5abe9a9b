Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Medinfras
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Common.BusinessRule
Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' Business object for a pharmacy payment receipt. Callers fill the properties, then call one
    ''' method that sends those values to a stored procedure. Methods that read .Value require the
    ''' fields they use to be assigned first.
    ''' </summary>
    Public Class byrBebas
        Inherits BRInteractionBase
        ''' <summary>
        ''' Unassigned SqlTypes fields hold Null. Most setters below reject Null, so a field becomes
        ''' non-Null only through its property.
        ''' </summary>
        Private _nobayar As SqlString
        ''' <summary>
        ''' Only the KdGudang property writes this field, and none of the procedure calls in this
        ''' class send it.
        ''' </summary>
        Private _kdgudang As SqlString
        Private _kdresep As SqlString
        Private _noresep As SqlString
        ''' <summary>
        ''' Keterangan is a free-text note. Insert and Bayar send it as a 50-character Char, and
        ''' SelectOne loads it back.
        ''' </summary>
        Private _keterangan As SqlString
        Private _updater As SqlString
        ''' <summary>
        ''' Update and BatalKwintasi send the payer name together with the keys, Lupdate, Updater
        ''' and Batal.
        ''' </summary>
        Private _pembayar As SqlString
        ''' <summary>
        ''' SelectOne and SelectOne_ForBayarBebas load this field, but no write method in this class
        ''' sends it.
        ''' </summary>
        Private _tipepasien As SqlString
        ''' <summary>
        ''' Only KodeInstansi writes this field. The institution code that the procedures receive
        ''' comes from _kdperusahaan instead.
        ''' </summary>
        Private _kdinstansi As SqlString
        ''' <summary>
        ''' Only NoPiutang writes this field. The receivable methods number their rows with the
        ''' trimmed _nobayar instead.
        ''' </summary>
        Private _nopiutang As SqlString
        Private _app As SqlString
        ''' <summary>
        ''' Only NoInvoice writes this field, and no procedure call in this class sends it.
        ''' </summary>
        Private _noinvoice As SqlString
        Private _norm As SqlString
        ''' <summary>
        ''' Only WriteOff writes this field, and no procedure call in this class sends it.
        ''' </summary>
        Private _writeoff As SqlBoolean
        ''' <summary>
        ''' Card slots 1 to 4 each have a kartu, bank, nokartu and fee value, sent next to the
        ''' matching bayar amount. Slot 5 has an amount only.
        ''' </summary>
        Private _kartu1 As SqlString
        Private _kartu2 As SqlString
        Private _kartu3 As SqlString
        Private _kartu4 As SqlString
        ''' <summary>
        ''' The card numbers are sent as 50-character Char values. Kartu and bank codes are sent as
        ''' 10 characters.
        ''' </summary>
        Private _nokartu1 As SqlString
        Private _nokartu2 As SqlString
        Private _nokartu3 As SqlString
        Private _nokartu4 As SqlString
        Private _bank1 As SqlString
        Private _bank2 As SqlString
        Private _bank3 As SqlString
        Private _bank4 As SqlString
        ''' <summary>
        ''' Kdtrans is declared as a one-character Char in both payment inserts.
        ''' </summary>
        Private _kdtrans As SqlString
        Private _kdperusahaan As SqlString
        ''' <summary>
        ''' Only SelectNotVoid and SelectOne_ForBayarBebas fill this field, and no write method
        ''' sends it.
        ''' </summary>
        Private _nmperusahaan As SqlString
        ''' <summary>
        ''' Tglbayar is also the only date passed to Helper.GenerateTransactionNo by the three
        ''' number properties, so it has to be set before any of them is read.
        ''' </summary>
        Private _tglbayar As SqlDateTime
        ''' <summary>
        ''' Only three card dates exist. Card slot 4 has no date field or parameter.
        ''' </summary>
        Private _tglkartu1 As SqlDateTime
        Private _tglkartu2 As SqlDateTime
        Private _tglkartu3 As SqlDateTime
        Private _lupdate As SqlDateTime
        ''' <summary>
        ''' These are the five payment amounts. Insert and Bayar pass them as SqlMoney, so an unset
        ''' amount goes as NULL. The receivable inserts add all five through Value, so each must be
        ''' set before those calls.
        ''' </summary>
        Private _bayar1 As SqlMoney
        Private _bayar2 As SqlMoney
        Private _bayar3 As SqlMoney
        Private _bayar4 As SqlMoney
        Private _bayar5 As SqlMoney
        ''' <summary>
        ''' Diskon is sent with the payment row but is left out of the receivable totals.
        ''' </summary>
        Private _diskon As SqlMoney
        ''' <summary>
        ''' Insert and Bayar send Selisih as money. Update and BatalKwintasi do not send it.
        ''' </summary>
        Private _selisih As SqlMoney
        Private _FeeKartu1 As SqlMoney
        Private _FeeKartu2 As SqlMoney
        Private _FeeKartu3 As SqlMoney
        Private _FeeKartu4 As SqlMoney
        ''' <summary>
        ''' Batal is sent as a Bit by every payment write. Its setter accepts Null, so an unset
        ''' Batal goes as NULL.
        ''' </summary>
        Private _batal As SqlBoolean
        ''' <summary>
        ''' This field is assigned only in the Catch blocks of Bayar and BatalKwintasi and is never
        ''' reset. After a successful call it can still hold the exception from an earlier failure.
        ''' </summary>
        Private _Ex As SqlException
        ''' <summary>
        ''' The fields from _nama through _pembayaranInstansi are filled by SelectOne_ForBayarBebas
        ''' from the bill row. No payment write sends them.
        ''' </summary>
        Private _nama As SqlString
        Private _jnresep As SqlString
        Private _amount As SqlMoney
        Private _amountInstansi As SqlMoney
        Private _pembayaranPasien As SqlMoney
        Private _pembayaranInstansi As SqlMoney
        ''' <summary>
        ''' Insert and Bayar send Voucher through the type-inferring SqlParameter constructor.
        ''' SelectOne loads it only when the column is not DBNull.
        ''' </summary>
        Private _voucher As SqlMoney
        Private _gratisvoucher As SqlMoney
        ''' <summary>
        ''' The Pembulatan setter rejects Null, but until it is called the field is Null, and Insert
        ''' and Bayar then send NULL.
        ''' </summary>
        Private _pembulatan As SqlMoney

        ''' <summary>
        ''' Plain Strings, so Nothing is possible here and is passed as is.
        ''' </summary>
        Private _shift As String
        ''' <summary>
        ''' SelectOne sets Jam to an empty String when the result has no jam column.
        ''' </summary>
        Private _jam As String

        ''' <summary>
        ''' ConnectionString is left as the base constructor sets it. Bayar and BatalKwintasi build
        ''' their private connections from it, and UpdateShift and UpdateGratisVoucher copy it onto
        ''' _mainConnection.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Visual Basic still runs the parameterless base constructor before this body. The string
        ''' given here is what Bayar and BatalKwintasi later open their own connections with.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Writes the payment row alone. The prescription history flag is not touched; Bayar does
        ''' both together. Returns True only when the procedure ran. Otherwise the error is
        ''' published and the function falls through to False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            ' Each call creates a fresh command, and Finally disposes it whether the call succeeds
            ' or not.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_BayarBebas_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' Most methods here share _mainConnection and open and close it inside each call, so
            ' it must be closed when Insert starts. Opening an already open SqlConnection throws;
            ' here that is caught, published and ends as False.
            cmdToExecute.Connection = _mainConnection


            Try


                ' Each field goes in as its SqlTypes value, so a field never set through its
                ' property is Null and reaches the procedure as a database NULL rather than
                ' throwing. For example, if only Bayar1 = 50,000 is set, @bayar2 to @bayar5 are
                ' sent as NULL, not as 0.
                cmdToExecute.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobayar))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdresep))
                cmdToExecute.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                ' The precision and scale pairs, 23 and 3 for datetime and 19 and 4 for money,
                ' match the fixed formats of those SQL Server types.
                cmdToExecute.Parameters.Add(New SqlParameter("@tglbayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglbayar))
                cmdToExecute.Parameters.Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar1))
                cmdToExecute.Parameters.Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu1))
                cmdToExecute.Parameters.Add(New SqlParameter("@feekartu1", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _FeeKartu1))
                cmdToExecute.Parameters.Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank1))
                cmdToExecute.Parameters.Add(New SqlParameter("@nokartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu1))
                cmdToExecute.Parameters.Add(New SqlParameter("@tglkartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu1))
                cmdToExecute.Parameters.Add(New SqlParameter("@bayar2", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar2))
                cmdToExecute.Parameters.Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu2))
                cmdToExecute.Parameters.Add(New SqlParameter("@feekartu2", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _FeeKartu2))
                cmdToExecute.Parameters.Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank2))
                cmdToExecute.Parameters.Add(New SqlParameter("@nokartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu2))
                cmdToExecute.Parameters.Add(New SqlParameter("@tglkartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu2))
                cmdToExecute.Parameters.Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar3))
                cmdToExecute.Parameters.Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu3))
                cmdToExecute.Parameters.Add(New SqlParameter("@feekartu3", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _FeeKartu3))
                cmdToExecute.Parameters.Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank3))
                cmdToExecute.Parameters.Add(New SqlParameter("@nokartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu3))
                cmdToExecute.Parameters.Add(New SqlParameter("@tglkartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu3))
                cmdToExecute.Parameters.Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar4))
                cmdToExecute.Parameters.Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu4))
                cmdToExecute.Parameters.Add(New SqlParameter("@feekartu4", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _FeeKartu4))
                cmdToExecute.Parameters.Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank4))
                cmdToExecute.Parameters.Add(New SqlParameter("@nokartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu4))
                cmdToExecute.Parameters.Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar5))
                cmdToExecute.Parameters.Add(New SqlParameter("@diskon", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _diskon))
                cmdToExecute.Parameters.Add(New SqlParameter("@keterangan", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _keterangan))
                cmdToExecute.Parameters.Add(New SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate))
                cmdToExecute.Parameters.Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                ' Batal has no Null check, so an object whose Batal was never assigned sends NULL
                ' here.
                cmdToExecute.Parameters.Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal))
                cmdToExecute.Parameters.Add(New SqlParameter("@pembayar", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pembayar))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdtrans", SqlDbType.Char, 1, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdtrans))
                ' The institution code sent to the procedure comes from kdperusahaan, not from
                ' KodeInstansi.
                cmdToExecute.Parameters.Add(New SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdperusahaan))
                cmdToExecute.Parameters.Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _selisih))
                ' These three parameters take their type from the SqlMoney value. A Null value is
                ' sent as a database NULL, and Voucher and gratisvoucher accept Null and start as
                ' Null.
                cmdToExecute.Parameters.Add(New SqlParameter("@voucher", _voucher))
                cmdToExecute.Parameters.Add(New SqlParameter("@gratisvoucher", _gratisvoucher))
                cmdToExecute.Parameters.Add(New SqlParameter("@pembulatan", _pembulatan))


                _mainConnection.Open()
                ' No transaction is used here, so the payment row stands alone and the
                ' prescription history flag keeps its old value. The affected row count is
                ' ignored, so True only means that no exception was raised.
                cmdToExecute.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ' The error is published instead of rethrown. This path has no Return, so the
                ' Boolean result is the default False.
                ExceptionManager.Publish(ex)
            Finally
                ' Finally also runs after Return True, so the shared connection is always closed
                ' when the method returns.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Books the institution's receivable for this payment, numbered with the trimmed NoBayar.
        ''' DeletePiutang removes it by that same number. The insert runs in its own transaction on
        ''' _mainConnection, separate from any payment transaction.
        ''' </summary>
        Public Function InsertPiutang() As Boolean
            ' This method uses _mainConnection like Insert does, so the same rule applies: the
            ' connection must be closed on entry.
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprs_PiutangInstansi_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            ' Trans stays Nothing until BeginTransaction succeeds, and the rollback guard in the
            ' Catch block relies on that.
            Dim Trans As SqlTransaction

            Try
                With cmdToExecute.Parameters
                    ' Every .Value read here throws on a Null field. NoBayar, Tglbayar,
                    ' kdperusahaan, Bayar1 to Bayar5 and Updater must all be assigned before the
                    ' call. Trim removes trailing padding such as "ABC   " becoming "ABC".
                    .Add(New SqlParameter("@nopiutang", SqlDbType.VarChar, 18, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, _nobayar.Value.Trim))
                    ' @tglpiutang takes the payment date unchanged, so the receivable carries the
                    ' same date as the receipt.
                    .Add(New SqlParameter("@tglpiutang", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, _tglbayar.Value))
                    .Add(New SqlParameter("@kdinstansi", SqlDbType.VarChar, 10, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, _kdperusahaan.Value.Trim))
                    ' The receivable total is the sum of the five payment amounts only. Diskon,
                    ' card fees, Voucher and Pembulatan are not part of it. Example: 100,000 +
                    ' 50,000 + 0 + 0 + 25,000 gives 175,000.
                    .Add(New SqlParameter("@totpiutang", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, Nothing, DataRowVersion.Proposed, _bayar1.Value + _bayar2.Value + _bayar3.Value + _bayar4.Value + _bayar5.Value))
                    ' The receivable is written with tempo 0, an empty registration number and the
                    ' fixed app code "FM_".
                    .Add(New SqlParameter("@tempo", SqlDbType.Int, 4, ParameterDirection.Input, False, 4, 0, Nothing, DataRowVersion.Proposed, 0))
                    .Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, String.Empty))
                    ' @usrinsert is the trimmed Updater, so Updater must be set as well.
                    .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, _updater.Value.Trim))
                    .Add(New SqlParameter("@app", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, "FM_"))
                End With

                ' The connection opens only after all parameters are built, so a Null field fails
                ' before any connection or transaction exists.
                _mainConnection.Open()
                ' The transaction wraps a single statement. Commit runs only after the procedure
                ' returns without error.
                Trans = _mainConnection.BeginTransaction
                cmdToExecute.Transaction = Trans
                cmdToExecute.ExecuteNonQuery()
                Trans.Commit()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
                ' If the failure came from a Null field, from Open or from BeginTransaction, Trans
                ' is still Nothing and no rollback is tried. If ExecuteNonQuery failed, the open
                ' transaction is rolled back. The result then defaults to False.
                If Not Trans Is Nothing Then Trans.Rollback()
            Finally
                ' This Close also runs after Return True, so the connection is closed whether the
                ' receivable was committed or rolled back.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Removes the institutional receivable numbered with the trimmed NoBayar, the same number
        ''' InsertPiutang used. NoBayar must be assigned first.
        ''' </summary>
        Public Function DeletePiutang() As Boolean
            ' This mirrors InsertPiutang with a single parameter and follows the same transaction,
            ' error and closing pattern.
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_PiutangInstansi_Delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Dim Trans As SqlTransaction

            Try
                With cmdToExecute.Parameters
                    ' Trimming keeps the number identical to the one InsertPiutang wrote. For
                    ' example, a NoBayar of "X1   " is sent as "X1" by both methods.
                    .Add(New SqlParameter("@nopiutang", SqlDbType.VarChar, 18, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, _nobayar.Value.Trim))
                End With

                _mainConnection.Open()
                Trans = _mainConnection.BeginTransaction
                cmdToExecute.Transaction = Trans
                ' The row count is not checked, so deleting a number that has no receivable still
                ' returns True.
                cmdToExecute.ExecuteNonQuery()
                Trans.Commit()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
                ' As in InsertPiutang, only a transaction that was actually started is rolled
                ' back. A Null NoBayar fails before the connection opens.
                If Not Trans Is Nothing Then Trans.Rollback()
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Books the patient's own receivable for this payment. The number and the total follow the
        ''' same rules as InsertPiutang, except that NoRM is sent instead of an institution code.
        ''' </summary>
        Public Function InsertPiutangPribadi() As Boolean
            ' This method runs on _mainConnection in its own single-statement transaction,
            ' separate from Bayar's private connection.
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprs_PiutangPribadi_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Dim Trans As SqlTransaction

            Try
                With cmdToExecute.Parameters
                    ' NoBayar, Tglbayar, Bayar1 to Bayar5, Updater and NoRM must all be set. Each
                    ' is read through Value in this block, and a Null one throws before the
                    ' connection opens.
                    .Add(New SqlParameter("@nopiutang", SqlDbType.VarChar, 18, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, _nobayar.Value.Trim))
                    .Add(New SqlParameter("@tglpiutang", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, _tglbayar.Value))
                    ' Same five-amount sum as in InsertPiutang. Example: 60,000 + 0 + 40,000 + 0 +
                    ' 0 gives 100,000.
                    .Add(New SqlParameter("@totpiutang", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, Nothing, DataRowVersion.Proposed, _bayar1.Value + _bayar2.Value + _bayar3.Value + _bayar4.Value + _bayar5.Value))
                    ' As in InsertPiutang, the receivable is written with tempo 0, an empty
                    ' registration number and app "FM_".
                    .Add(New SqlParameter("@tempo", SqlDbType.Int, 4, ParameterDirection.Input, False, 4, 0, Nothing, DataRowVersion.Proposed, 0))
                    .Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, String.Empty))
                    .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, _updater.Value.Trim))
                    .Add(New SqlParameter("@app", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, "FM_"))
                    ' NoRM must be assigned, or reading .Value throws.
                    .Add(New SqlParameter("@norm", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, _norm.Value.Trim))
                End With

                _mainConnection.Open()
                Trans = _mainConnection.BeginTransaction
                cmdToExecute.Transaction = Trans
                ' The affected row count is ignored. Commit follows only if the procedure raised
                ' no error.
                cmdToExecute.ExecuteNonQuery()
                Trans.Commit()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
                ' The rollback runs only when BeginTransaction had already succeeded.
                If Not Trans Is Nothing Then Trans.Rollback()
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Removes the patient receivable numbered with the trimmed NoBayar, matching what
        ''' InsertPiutangPribadi wrote.
        ''' </summary>
        Public Function DeletePiutangPribadi() As Boolean
            ' This works like DeletePiutang but calls the patient receivable procedure. Each
            ' delete matches its own insert, so the two are not interchangeable.
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_PiutangPribadi_Delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Dim Trans As SqlTransaction

            Try
                With cmdToExecute.Parameters
                    ' The trimmed NoBayar here matches the number InsertPiutangPribadi wrote.
                    .Add(New SqlParameter("@nopiutang", SqlDbType.VarChar, 18, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Proposed, _nobayar.Value.Trim))
                End With

                _mainConnection.Open()
                Trans = _mainConnection.BeginTransaction
                cmdToExecute.Transaction = Trans
                ' As in the other deletes, a number with no matching row still ends in Commit and
                ' True.
                cmdToExecute.ExecuteNonQuery()
                Trans.Commit()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
                If Not Trans Is Nothing Then Trans.Rollback()
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Writes the payment row and marks the prescription history as paid in one transaction on
        ''' a private connection. When this method finishes, either both changes are in place or
        ''' neither is.
        ''' </summary>
        Public Function Bayar() As Boolean  'method special untuk rapel
            ' A private connection built from ConnectionString keeps this transaction apart from
            ' _mainConnection, so Bayar does not need _mainConnection to be closed. The connection
            ' is disposed in Finally.
            Dim mcn As New SqlConnection(ConnectionString)
            Dim Trans As SqlTransaction
            ' This flag is set to True only after Commit returns, and it is the only value the
            ' method returns.
            Dim issucces As Boolean = False
            ' True is sent as @bbayar, so the history row is flagged as paid.
            Dim bBayar As Boolean = True

            Dim cmdInsert As SqlCommand
            ' The history command is built first but runs second, after the payment row.
            Dim cmdUpdate As SqlCommand = New SqlCommand

            With cmdUpdate
                .CommandText = "spfm_HistoryResep_UpdateBayar"
                .CommandType = CommandType.StoredProcedure
                ' KdResep and Noresep identify the history row. The SqlString fields are passed as
                ' is, so unset ones go as NULL.
                .Parameters.Add(New SqlParameter("@skdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdresep))
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                .Parameters.Add(New SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlBoolean(bBayar)))

                ' The history row gets the same Lupdate and Updater as the payment row.
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                .Connection = mcn
            End With


            ' The payment parameters match Insert, but the procedure runs inside the shared
            ' transaction below.
            cmdInsert = New SqlCommand

            ' This command uses the same procedure and the same parameter values as Insert. Only
            ' the connection and the transaction differ.
            cmdInsert.CommandText = "spfm_BayarBebas_Insert"
            cmdInsert.CommandType = CommandType.StoredProcedure

            cmdInsert.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobayar))
            cmdInsert.Parameters.Add(New SqlParameter("@kdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdresep))
            cmdInsert.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
            cmdInsert.Parameters.Add(New SqlParameter("@tglbayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglbayar))
            cmdInsert.Parameters.Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar1))
            cmdInsert.Parameters.Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu1))
            cmdInsert.Parameters.Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank1))
            cmdInsert.Parameters.Add(New SqlParameter("@feekartu1", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _FeeKartu1))
            cmdInsert.Parameters.Add(New SqlParameter("@nokartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu1))
            cmdInsert.Parameters.Add(New SqlParameter("@tglkartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu1))
            cmdInsert.Parameters.Add(New SqlParameter("@bayar2", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar2))
            cmdInsert.Parameters.Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu2))
            cmdInsert.Parameters.Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank2))
            cmdInsert.Parameters.Add(New SqlParameter("@feekartu2", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _FeeKartu2))
            cmdInsert.Parameters.Add(New SqlParameter("@nokartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu2))
            cmdInsert.Parameters.Add(New SqlParameter("@tglkartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu2))
            cmdInsert.Parameters.Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar3))
            cmdInsert.Parameters.Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu3))
            cmdInsert.Parameters.Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank3))
            cmdInsert.Parameters.Add(New SqlParameter("@feekartu3", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _FeeKartu3))
            cmdInsert.Parameters.Add(New SqlParameter("@nokartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu3))
            cmdInsert.Parameters.Add(New SqlParameter("@tglkartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu3))
            cmdInsert.Parameters.Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar4))
            cmdInsert.Parameters.Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu4))
            cmdInsert.Parameters.Add(New SqlParameter("@feekartu4", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _FeeKartu4))
            cmdInsert.Parameters.Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank4))
            cmdInsert.Parameters.Add(New SqlParameter("@nokartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu4))
            cmdInsert.Parameters.Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar5))
            cmdInsert.Parameters.Add(New SqlParameter("@diskon", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _diskon))
            cmdInsert.Parameters.Add(New SqlParameter("@keterangan", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _keterangan))
            cmdInsert.Parameters.Add(New SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate))
            cmdInsert.Parameters.Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            cmdInsert.Parameters.Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal))
            cmdInsert.Parameters.Add(New SqlParameter("@pembayar", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pembayar))
            cmdInsert.Parameters.Add(New SqlParameter("@kdtrans", SqlDbType.Char, 1, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdtrans))
            cmdInsert.Parameters.Add(New SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdperusahaan))
            cmdInsert.Parameters.Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _selisih))
            cmdInsert.Parameters.Add(New SqlParameter("@voucher", _voucher))
            cmdInsert.Parameters.Add(New SqlParameter("@gratisvoucher", _gratisvoucher))
            cmdInsert.Parameters.Add(New SqlParameter("@pembulatan", _pembulatan))
            ' Both commands must use mcn so that they can join the one transaction begun below.
            cmdInsert.Connection = mcn

            ' The connection is opened outside the Try. An open failure surfaces as an exception,
            ' not as a False return.
            mcn.Open()

            Try

                ' Order inside the transaction: the payment row is written first, then the history
                ' flag. A failure in either rolls both back.
                Trans = mcn.BeginTransaction

                cmdInsert.Transaction = Trans
                ' The payment row is written first. If it throws, the history update never runs
                ' and control goes straight to the rollback.
                cmdInsert.ExecuteNonQuery()

                cmdUpdate.Transaction = Trans
                ' The paid flag is set only after the payment row exists in the same transaction.
                cmdUpdate.ExecuteNonQuery()

                ' Commit is reached only when both statements succeeded. Until then, neither
                ' change is visible to other connections.
                Trans.Commit()
                issucces = True

            Catch ex As System.Exception
                Trans.Rollback()
                ' Errors are stored in _Ex and not published. The method then returns False.
                _Ex = ex
            Finally
                If Not mcn Is Nothing Then
                    If mcn.State = ConnectionState.Open Then
                        mcn.Close()
                    End If
                End If
                ' The private connection is disposed after every attempt, whether it committed or
                ' rolled back.
                mcn.Dispose()
                mcn = Nothing
            End Try

            ' False here means the transaction was rolled back and the exception is in _Ex. A
            ' failed Open never reaches this line, because it throws before the Try.
            Return issucces
        End Function

        ''' <summary>
        ''' Only the keys, Lupdate, Updater, Batal and Pembayar are passed. The amounts and card
        ''' fields are not sent by this call. Errors are published and the function returns False.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            ' Update runs on _mainConnection with no transaction, so the connection must be closed
            ' when it starts.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_BayarBebas_Update"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection


            Try


                ' Only these seven values are sent, so amounts or card data set before Update do
                ' not change the stored receipt through this call.
                cmdToExecute.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobayar))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdresep))
                cmdToExecute.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                cmdToExecute.Parameters.Add(New SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate))
                cmdToExecute.Parameters.Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                cmdToExecute.Parameters.Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal))
                cmdToExecute.Parameters.Add(New SqlParameter("@pembayar", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pembayar))

                _mainConnection.Open()
                ' The row count is ignored, so an update whose keys match no row still returns
                ' True.
                cmdToExecute.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ' This path has no Return, so the result is the default False.
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Voids a receipt. First, outside any transaction, it checks whether a posted return
        ''' exists for the prescription, and stops with an exception if one does. Only then does it
        ''' update the receipt and clear the history paid flag together. It returns True after the
        ''' commit and False after a rollback, with the error kept in _Ex.
        ''' </summary>
        Public Function BatalKwintasi() As Boolean
            ' This method uses its own connection built from ConnectionString, not
            ' _mainConnection. The return checks above run on HisConfiguration.ConnectionString,
            ' outside this transaction.
            Dim mcn As New SqlConnection(ConnectionString)
            Dim Trans As SqlTransaction
            Dim issucces As Boolean = False
            ' bBayar stays False here, so @bbayar clears the paid flag on the prescription
            ' history as part of the void.
            Dim bBayar As Boolean = False
            ' Each return check reads Noresep through Value. Noresep must therefore be set
            ' whenever KdResep matches one of the configured codes.
            Dim returExists As Boolean = False

            Dim cmdInsert As SqlCommand
            Dim cmdUpdate As SqlCommand = New SqlCommand

            ' Reading _kdresep.Value throws if KdResep was never assigned, because an unset
            ' SqlString field is Null. This happens before any connection is opened and before
            ' anything is written.
            Select Case _kdresep.Value
                ' The sale-type codes come from application settings, so each Case is compared
                ' with the configured value at run time. Cases are tried in order and the first
                ' match wins. A KdResep that matches none of them leaves returExists False, so the
                ' return check is skipped and the void goes ahead.
                Case DRAVANIX.Common.Methods.GetSettingParameter("jnjualrj", HisConfiguration.AppId)
                    ' Each checker opens its own connection and has no Catch. A failed query
                    ' therefore propagates from here to the caller of BatalKwintasi before
                    ' anything is written.
                    returExists = fReturnResepExists()
                Case DRAVANIX.Common.Methods.GetSettingParameter("jnjualri", HisConfiguration.AppId)
                    returExists = fReturnResepRIExists()
                ' Either of these two configured codes selects the same return table.
                Case DRAVANIX.Common.Methods.GetSettingParameter("jnjualbbs", HisConfiguration.AppId), DRAVANIX.Common.Methods.GetSettingParameter("jnjualobb", HisConfiguration.AppId)
                    returExists = fReturnResepBBSExists()
            End Select

            ' A posted return for this prescription blocks the void with an exception rather than
            ' a False result. Nothing has been written yet, so there is nothing to roll back.
            ' Callers must catch this separately from the False that a failed transaction returns.
            If returExists Then
                Throw New Exception("Maaf, Kwitansi ini tidak bisa dibatalkan karena sudah ada Retur")
            End If

            cmdInsert = New SqlCommand

            With cmdUpdate
                .CommandText = "spfm_HistoryResep_UpdateBayar"
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add(New SqlParameter("@skdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdresep))
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                .Parameters.Add(New SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlBoolean(bBayar)))

                ' The history row records the same Lupdate and Updater as the receipt update.
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                .Connection = mcn
            End With

            ' Here cmdInsert runs the update procedure, not the insert one. Only the keys,
            ' Lupdate, Updater, Batal and Pembayar are passed, and Batal goes through exactly as
            ' the caller set it.
            With cmdInsert
                .CommandText = "spfm_BayarBebas_Update"
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobayar))
                .Parameters.Add(New SqlParameter("@kdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdresep))
                .Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                .Parameters.Add(New SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate))
                .Parameters.Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                .Parameters.Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal))
                .Parameters.Add(New SqlParameter("@pembayar", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pembayar))
                ' Both commands use mcn so that they can share the single transaction begun below.
                .Connection = mcn
            End With

            ' The connection is opened outside the Try. A connection failure reaches the caller as
            ' an exception instead of a False return, and no transaction exists yet.
            mcn.Open()

            Try

                ' The receipt update and the history flag share one transaction. If either
                ' statement throws, both are rolled back, so the receipt and the history flag are
                ' never left out of step.
                Trans = mcn.BeginTransaction

                cmdInsert.Transaction = Trans
                ' The receipt update runs first. If it throws, the history update never runs and
                ' the rollback undoes the receipt change.
                cmdInsert.ExecuteNonQuery()

                cmdUpdate.Transaction = Trans
                ' The paid flag is cleared only after the receipt update succeeded in the same
                ' transaction.
                cmdUpdate.ExecuteNonQuery()

                Trans.Commit()
                issucces = True

            Catch ex As System.Exception
                ' The exception is kept in _Ex instead of being published. The caller only sees
                ' False.
                Trans.Rollback()
                _Ex = ex
            Finally
                If Not mcn Is Nothing Then
                    If mcn.State = ConnectionState.Open Then
                        mcn.Close()
                    End If
                End If
                ' The private connection is released after every attempt, so the caller has
                ' nothing to clean up.
                mcn.Dispose()
                mcn = Nothing
            End Try

            ' True here means both statements were committed. Every earlier failure either threw
            ' or left this flag False.
            Return issucces
        End Function


        ''' <summary>
        ''' Returns True when at least one posted return header (posting = 1) refers to Noresep
        ''' through buktirsp. Only whether a first row can be read matters. With
        ''' CommandBehavior.CloseConnection, oData.Close also closes uConnection.
        ''' </summary>
        Private Function fReturnResepExists() As Boolean
            ' The prescription number reaches this query as a parameter and is not joined into the
            ' SQL text.
            Dim sSQL As String = "select nobukti from fm_hdreturrsp where posting = 1 and buktirsp = @noresep"
            Dim oData As SqlDataReader
            ' This uses a separate connection on HisConfiguration.ConnectionString, not
            ' ConnectionString or _mainConnection, so the check never joins the void's
            ' transaction.
            Dim uConnection As New SqlConnection(HisConfiguration.ConnectionString)
            Dim uCommand As New SqlCommand(sSQL, uConnection)
            Dim result As Boolean = False
            ' There is no Catch here. Failures, including a Null Noresep, reach BatalKwintasi's
            ' caller after Finally disposes the connection.
            Try
                uConnection.Open()
                ' The Add(String, Object) overload takes the parameter type from the String value.
                ' Reading Value throws when Noresep was never set.
                uCommand.Parameters.Add("@noresep", _noresep.Value)
                oData = uCommand.ExecuteReader(CommandBehavior.CloseConnection)
                ' Read returns True when a first row exists, and the row's content is never looked
                ' at. For example, one posted return or three give the same True.
                result = oData.Read
                oData.Close()
            Finally
                ' Dispose also runs when ExecuteReader throws and the reader is never closed.
                ' Disposing a connection the reader already closed does no harm.
                uConnection.Dispose()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' For this sale type the receipt reference sits on the return detail rows, so the header
        ''' is joined to its details. Any posted header with one matching detail line counts as a
        ''' return.
        ''' </summary>
        Private Function fReturnResepRIExists() As Boolean
            ' With the inner join, a header without detail rows never counts. A header with
            ' several matching detail lines still gives just one True.
            Dim sSQL As String = "select h.nobukti from fm_hdreturrspri h Inner Join fm_dtreturrspri d On h.nobukti = d.nobukti where h.posting = 1 and d.buktirsp = @noresep"
            Dim oData As SqlDataReader
            ' Like the other checks, this one runs on its own HisConfiguration connection, outside
            ' the void transaction.
            Dim uConnection As New SqlConnection(HisConfiguration.ConnectionString)
            Dim uCommand As New SqlCommand(sSQL, uConnection)
            Dim result As Boolean = False
            Try
                uConnection.Open()
                ' Noresep must be set here too, or reading Value throws and the exception reaches
                ' BatalKwintasi's caller.
                uCommand.Parameters.Add("@noresep", _noresep.Value)
                oData = uCommand.ExecuteReader(CommandBehavior.CloseConnection)
                ' Only the existence of a first joined row matters.
                result = oData.Read
                oData.Close()
            Finally
                uConnection.Dispose()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Same check as fReturnResepExists, against the return table used for both configured
        ''' over-the-counter sale types.
        ''' </summary>
        Private Function fReturnResepBBSExists() As Boolean
            ' This query has the same shape as the first check and is used when KdResep matches
            ' either configured over-the-counter code.
            Dim sSQL As String = "select nobukti from fm_hdreturbebas where posting = 1 and buktirsp = @noresep"
            Dim oData As SqlDataReader
            Dim uConnection As New SqlConnection(HisConfiguration.ConnectionString)
            Dim uCommand As New SqlCommand(sSQL, uConnection)
            Dim result As Boolean = False
            Try
                uConnection.Open()
                ' The parameter is typed from the String value, as in the other two checks.
                uCommand.Parameters.Add("@noresep", _noresep.Value)
                oData = uCommand.ExecuteReader(CommandBehavior.CloseConnection)
                ' True when at least one posted header in this table refers to Noresep.
                result = oData.Read
                oData.Close()
            Finally
                uConnection.Dispose()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns Nothing after a published error, since the function then ends without a Return.
        ''' Callers must check for Nothing before using the table.
        ''' </summary>
        Public Overrides Function SelectAll() As System.Data.DataTable
            ' SelectAll runs on the shared _mainConnection, which must be closed when it starts.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_BayarBebas_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' The result table is named fm_byrbebas, the same name that SelectByNoResep and
            ' SelectByNoResepNotVoid give their tables.
            Dim cmdSqlDt As DataTable = New DataTable("fm_byrbebas")


            Dim sqlDa As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' The connection is assigned after the adapter wraps the command. The adapter holds
            ' that same command object, so it still sees the connection.
            cmdToExecute.Connection = _mainConnection

            Try
                ' Because the connection is already open, Fill leaves it open, and Finally closes
                ' it.
                _mainConnection.Open()

                sqlDa.Fill(cmdSqlDt)
                ' Finally runs before the caller receives the table, but it disposes only the
                ' command and the adapter, so the filled DataTable stays usable.
                Return cmdSqlDt

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                sqlDa.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current NoBayar into the fields. Returns the table, empty when no
        ''' row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' ExecuteTable from the base class runs the procedure with the current NoBayar. A Null
            ' NoBayar is sent as NULL.
            Dim table As DataTable = ExecuteTable("spfm_BayarBebas_SelectOne", New SqlParameter("@nobayar", SqlDbType.Char, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobayar))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                ' Only the first row is read, even if the procedure returns more.
                With table.Rows(0)
                    ' A DBNull column leaves its field with the value it already held, so loading
                    ' a second receipt into the same object can keep values from the first. Every
                    ' column named here must be in the result, because Item throws for an unknown
                    ' name. Only shift and jam are checked first.
                    If Not IsDBNull(.Item("nobayar")) Then _nobayar = CStr(.Item("nobayar"))
                    If Not IsDBNull(.Item("kdresep")) Then _kdresep = CStr(.Item("kdresep"))
                    If Not IsDBNull(.Item("noresep")) Then _noresep = CStr(.Item("noresep"))
                    If Not IsDBNull(.Item("tglbayar")) Then _tglbayar = CDate(.Item("tglbayar"))
                    ' CDec yields a Decimal, which converts implicitly to SqlMoney. CStr and CDate
                    ' convert the same way to SqlString and SqlDateTime. Writing the fields
                    ' directly skips the property setters.
                    If Not IsDBNull(.Item("bayar1")) Then _bayar1 = CDec(.Item("bayar1"))
                    If Not IsDBNull(.Item("kartu1")) Then _kartu1 = CStr(.Item("kartu1"))
                    If Not IsDBNull(.Item("feekartu1")) Then _FeeKartu1 = CDec(.Item("feekartu1"))
                    If Not IsDBNull(.Item("bank1")) Then _bank1 = CStr(.Item("bank1"))
                    If Not IsDBNull(.Item("nokartu1")) Then _nokartu1 = CStr(.Item("nokartu1"))
                    If Not IsDBNull(.Item("tglkartu1")) Then _tglkartu1 = CDate(.Item("tglkartu1"))
                    If Not IsDBNull(.Item("bayar2")) Then _bayar2 = CDec(.Item("bayar2"))
                    If Not IsDBNull(.Item("kartu2")) Then _kartu2 = CStr(.Item("kartu2"))
                    If Not IsDBNull(.Item("feekartu2")) Then _FeeKartu2 = CDec(.Item("feekartu2"))
                    If Not IsDBNull(.Item("bank2")) Then _bank2 = CStr(.Item("bank2"))
                    If Not IsDBNull(.Item("nokartu2")) Then _nokartu2 = CStr(.Item("nokartu2"))
                    If Not IsDBNull(.Item("tglkartu2")) Then _tglkartu2 = CDate(.Item("tglkartu2"))
                    If Not IsDBNull(.Item("bayar3")) Then _bayar3 = CDec(.Item("bayar3"))
                    If Not IsDBNull(.Item("kartu3")) Then _kartu3 = CStr(.Item("kartu3"))
                    If Not IsDBNull(.Item("feekartu3")) Then _FeeKartu3 = CDec(.Item("feekartu3"))
                    If Not IsDBNull(.Item("bank3")) Then _bank3 = CStr(.Item("bank3"))
                    If Not IsDBNull(.Item("nokartu3")) Then _nokartu3 = CStr(.Item("nokartu3"))
                    If Not IsDBNull(.Item("tglkartu3")) Then _tglkartu3 = CDate(.Item("tglkartu3"))
                    If Not IsDBNull(.Item("bayar4")) Then _bayar4 = CDec(.Item("bayar4"))
                    If Not IsDBNull(.Item("kartu4")) Then _kartu4 = CStr(.Item("kartu4"))
                    If Not IsDBNull(.Item("feekartu4")) Then _FeeKartu4 = CDec(.Item("feekartu4"))
                    If Not IsDBNull(.Item("bank4")) Then _bank4 = CStr(.Item("bank4"))
                    If Not IsDBNull(.Item("nokartu4")) Then _nokartu4 = CStr(.Item("nokartu4"))
                    If Not IsDBNull(.Item("bayar5")) Then _bayar5 = CDec(.Item("bayar5"))
                    If Not IsDBNull(.Item("diskon")) Then _diskon = CDec(.Item("diskon"))
                    If Not IsDBNull(.Item("keterangan")) Then _keterangan = CStr(.Item("keterangan"))
                    If Not IsDBNull(.Item("lupdate1")) Then _lupdate = CDate(.Item("lupdate1"))
                    If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                    If Not IsDBNull(.Item("batal")) Then _batal = CBool(.Item("batal"))
                    If Not IsDBNull(.Item("pembayar")) Then _pembayar = CStr(.Item("pembayar"))
                    If Not IsDBNull(.Item("kdtrans")) Then _kdtrans = CStr(.Item("kdtrans"))
                    ' The stored kdinstansi column comes back into _kdperusahaan, the field Insert
                    ' and Bayar send as @kdinstansi. Reloading and saving again therefore keeps
                    ' the same code.
                    If Not IsDBNull(.Item("kdinstansi")) Then _kdperusahaan = CStr(.Item("kdinstansi"))
                    If Not IsDBNull(.Item("selisih")) Then _selisih = CDec(.Item("selisih"))
                    If Not IsDBNull(.Item("voucher")) Then _voucher = CDec(.Item("voucher"))
                    If Not IsDBNull(.Item("gratisvoucher")) Then _gratisvoucher = CDec(.Item("gratisvoucher"))
                    If Not IsDBNull(.Item("pembulatan")) Then _pembulatan = CDec(.Item("pembulatan"))
                    If Not IsDBNull(.Item("tipepasien")) Then _tipepasien = CStr(.Item("tipepasien"))
                    ' Shift and time of the payment (written by UpdateShift after the insert).
                    _shift = If(table.Columns.Contains("shift"), ProcessNull.GetString(.Item("shift")), String.Empty)
                    _jam = If(table.Columns.Contains("jam"), ProcessNull.GetString(.Item("jam")), String.Empty)
                End With
            End If
            ' The table is returned whether or not any field was loaded, so callers can tell an
            ' empty result from Nothing.
            Return table
        End Function

        ''' <summary>
        ''' Filters by Noresep. Like SelectAll, it returns Nothing when the query fails.
        ''' </summary>
        Public Function SelectByNoResep() As DataTable
            ' This follows the same pattern as SelectAll, with one parameter added.
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_BayarBebas_SelectByNoresep"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim cmdSqlDt As DataTable = New DataTable("fm_byrbebas")
            Dim sqlDa As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                ' The parameter is added inside the Try, so a failure here is also published. A
                ' Null Noresep goes as NULL.
                cmdToExecute.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                _mainConnection.Open()
                sqlDa.Fill(cmdSqlDt)
                Return cmdSqlDt
            Catch ex As System.Exception
                ' This path has no Return, so the caller gets Nothing.
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                sqlDa.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Same shape as SelectByNoResep but calls the NotVoid procedure. It also returns Nothing
        ''' on failure.
        ''' </summary>
        Public Function SelectByNoResepNotVoid() As DataTable
            ' The pattern is the same as SelectByNoResep. Only the procedure name differs.
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_BayarBebas_SelectByNoresepNotVoid"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim cmdSqlDt As DataTable = New DataTable("fm_byrbebas")
            Dim sqlDa As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                ' Noresep is sent as a 15-character Char. A Null value goes as NULL.
                cmdToExecute.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                _mainConnection.Open()
                sqlDa.Fill(cmdSqlDt)
                Return cmdSqlDt
            Catch ex As System.Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                sqlDa.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' True only when a posted, not-voided header exists for noresep. After a published
        ''' database error the function returns False, so False does not prove that no such header
        ''' exists. A Nothing argument throws at Trim before the Try.
        ''' </summary>
        Public Function IsFMBebasPosting(ByVal noresep As String) As Boolean
            ' IsFMBebasPosting runs on _mainConnection, which must be closed when it is called.
            Dim SQLquery As SqlCommand = New SqlCommand
            Dim cmdSqlDt As New DataTable("IsPosting")

            SQLquery.CommandType = CommandType.Text

            ' The query reads the posting column only so that rows can be counted. Any matching
            ' header gives True.
            SQLquery.CommandText = "Select posting from fm_hdbebas where posting = 1 and " & _
                                   "batal = 0 and noresep = @noresep"
            ' AddWithValue types the parameter from the trimmed String. For example, "  R123 " is
            ' sent as "R123".
            SQLquery.Parameters.AddWithValue("@noresep", noresep.Trim)

            SQLquery.Connection = _mainConnection
            Try
                _mainConnection.Open()
                ' Fill runs on the connection that is already open and leaves it open for Finally
                ' to close.
                Dim da As New SqlDataAdapter(SQLquery)
                da.Fill(cmdSqlDt)

                ' One matching header is enough. Two give the same True.
                If cmdSqlDt.Rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As System.Exception
                ' After publishing, this path has no Return, so the method returns False.
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                SQLquery.Dispose()
                ' Disposing the table is harmless because only its row count leaves the method.
                cmdSqlDt.Dispose()
                _mainConnection.Close()
            End Try
        End Function

        ''' <summary>
        ''' Same rule as IsFMBebasPosting, checked against the inpatient prescription header table.
        ''' </summary>
        Public Function IsFMRIPosting(ByVal noresep As String) As Boolean
            ' The connection and error handling are the same as in IsFMBebasPosting.
            Dim SQLquery As SqlCommand = New SqlCommand
            Dim cmdSqlDt As New DataTable("IsPosting")

            SQLquery.CommandType = CommandType.Text

            ' The query uses the same posted and not-voided conditions, against fm_hdresepri.
            SQLquery.CommandText = "Select posting from fm_hdresepri where posting = 1 and " & _
                                   "batal = 0 and noresep = @noresep"
            ' The argument is trimmed the same way, and a Nothing argument throws at Trim before
            ' the Try.
            SQLquery.Parameters.AddWithValue("@noresep", noresep.Trim)

            SQLquery.Connection = _mainConnection
            Try
                _mainConnection.Open()
                Dim da As New SqlDataAdapter(SQLquery)
                da.Fill(cmdSqlDt)

                ' Any row at all means the prescription has a posted header that is not voided.
                If cmdSqlDt.Rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As System.Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                SQLquery.Dispose()
                cmdSqlDt.Dispose()
                _mainConnection.Close()
            End Try
        End Function

        ''' <summary>
        ''' Declared without a return type, so it returns Object: True on success, or Nothing after
        ''' a published error.
        ''' </summary>
        Public Function Update_IsCetak()
            ' This method also uses _mainConnection, so the connection must be closed on entry.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            ' The schema-qualified, bracketed procedure name is passed as is.
            cmdToExecute.CommandText = "dbo.[spfmUpdate_IsCetak]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                With cmdToExecute
                    ' The parameter takes its type from the SqlString value, and a Null NoBayar is
                    ' sent as NULL.
                    .Parameters.Add(New SqlParameter("@nobayar", _nobayar))
                End With
                _mainConnection.Open()
                ' The row count is ignored, so a NoBayar with no matching receipt still gives
                ' True.
                cmdToExecute.ExecuteNonQuery()

                Return True
            Catch ex As Exception

                ' After publishing, the Object result stays Nothing.
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Writes Shift and Jam onto the receipt identified by NoBayar. Returns True on success;
        ''' errors are published and the function returns False.
        ''' </summary>
        Public Function UpdateShift() As Boolean
            ' Because the connection string is reset below, the new value on _mainConnection also
            ' applies to every later call that uses that connection.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[spfm_Bayar_UpdateShift]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            ' SqlConnection only allows its ConnectionString to change while the connection is
            ' closed. This method must not run while _mainConnection is open.
            cmdToExecute.Connection.ConnectionString = ConnectionString

            Try
                With cmdToExecute
                    ' NoBayar is sent with its type inferred from the SqlString value. A Null
                    ' NoBayar goes as NULL.
                    .Parameters.Add(New SqlParameter("@nobayar", _nobayar))
                    ' Shift and Jam are plain Strings with no Null check in their setters.
                    .Parameters.Add(New SqlParameter("@shift", _shift))
                    .Parameters.Add(New SqlParameter("@jam", _jam))
                End With
                _mainConnection.Open()
                ' The row count is ignored, so True only means the procedure raised no error.
                cmdToExecute.ExecuteNonQuery()

                Return True
            Catch ex As Exception

                ' This path has no Return, so the result is False.
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Writes gratisvoucher onto the receipt identified by NoBayar. As in UpdateShift, the
        ''' connection string is reset, so _mainConnection must be closed when this is called.
        ''' </summary>
        Public Function UpdateGratisVoucher() As Boolean
            ' This runs on _mainConnection, which must be closed on entry.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[spfm_Bayar_UpdateGratisVoucher]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            ' Copying ConnectionString throws if _mainConnection is open. That happens before the
            ' Try, so such a failure reaches the caller instead of being published.
            cmdToExecute.Connection.ConnectionString = ConnectionString

            Try
                With cmdToExecute
                    ' The Add(String, Object) overload takes the parameter type from the SqlString
                    ' value.
                    .Parameters.Add("@nobayar", _nobayar)
                    ' A Null gratisvoucher is sent as a database NULL, because the property
                    ' accepts Null.
                    .Parameters.Add("@GratisVoucher", _gratisvoucher)
                End With
                _mainConnection.Open()
                ' The row count is ignored.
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
        ''' Works only from its argument; none of the payment fields are read. Returns Nothing after
        ''' a published error.
        ''' </summary>
        Public Function SelectAllByNoTransaksi(ByVal Notransaksi As String) As DataTable
            ' This runs on _mainConnection, which must be closed on entry.
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprs_ProsesTreasuryDT_SelectAllByNoTransaksi"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim cmdSqlDt As DataTable = New DataTable("rs_ProsesTreasuryDT")
            Dim sqlDa As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                ' The parameter type comes from the String argument.
                cmdToExecute.Parameters.Add("@NoTransaksi", Notransaksi)
                _mainConnection.Open()
                sqlDa.Fill(cmdSqlDt)
                ' Finally disposes only the command and the adapter, so the returned table stays
                ' usable.
                Return cmdSqlDt
            Catch ex As System.Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                sqlDa.Dispose()
            End Try

        End Function


        ''' <summary>
        ''' The payment of prescription Noresep that is not void, read into the fields by SelectOne;
        ''' no row when it has none.
        ''' </summary>
        Public Function SelectNotVoid() As DataTable
            ' Noresep is sent with its type inferred from the SqlString value.
            Dim table As DataTable = ExecuteTable("spfm_BayarBebas_SelectNotVoid", New SqlParameter("@noresep", _noresep))
            ' Nothing and an empty table are returned unchanged, and no field is touched in either
            ' case.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return table
            ' _nobayar must be assigned before SelectOne, which uses it as its key. It is written
            ' directly, bypassing the NoBayar setter, and only the first row is used.
            _nobayar = ProcessNull.GetString(table.Rows(0)("nobayar"))
            ' SelectOne does not read or write NmPerusahaan, so this value survives the reload.
            _nmperusahaan = ProcessNull.GetString(table.Rows(0)("nmperusahaan"))
            ' SelectOne's table is discarded. Here it only loads the remaining receipt fields.
            SelectOne(DRAVANIXRecStatus.CurrentRecord)
            ' The caller gets the NotVoid table, not the one SelectOne produced.
            Return table
        End Function

        ''' <summary>
        ''' The bill of prescription Noresep to be paid: the first row fills nama, jnresep,
        ''' TipePasien, kdperusahaan, NmPerusahaan, amount, AmountInstansi, PembayaranPasien and
        ''' PembayaranInstansi.
        ''' </summary>
        Public Function SelectOne_ForBayarBebas() As DataTable
            ' Noresep is the only input and is sent with its type inferred from the SqlString
            ' value.
            Dim table As DataTable = ExecuteTable("spfm_BayarBebas_SelectOne_ForBayarBebas", New SqlParameter("@noresep", _noresep))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                ' Only the first row is read. Fields keep their old values when the table is
                ' Nothing or empty.
                With table.Rows(0)
                    _nama = ProcessNull.GetString(.Item("nama"))
                    _jnresep = ProcessNull.GetString(.Item("jnresep"))
                    _tipepasien = ProcessNull.GetString(.Item("tipepasien"))
                    ' This fills kdperusahaan, which Insert and Bayar later send as @kdinstansi
                    ' and InsertPiutang sends as the institution code.
                    _kdperusahaan = ProcessNull.GetString(.Item("kdperusahaan"))
                    _nmperusahaan = ProcessNull.GetString(.Item("nmperusahaan"))
                    ' The four amounts are loaded for the caller. None of them is sent by the
                    ' payment writes.
                    _amount = ProcessNull.GetDecimal(.Item("amount"))
                    _amountInstansi = ProcessNull.GetDecimal(.Item("amountinstansi"))
                    _pembayaranPasien = ProcessNull.GetDecimal(.Item("pembayaranpasien"))
                    _pembayaranInstansi = ProcessNull.GetDecimal(.Item("pembayaraninstansi"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' The free voucher amount that prescription Noresep earns; 0 when it earns none.
        ''' </summary>
        Public Function GetVoucher() As SqlMoney
            ' GetVoucher changes no field. It only reads the voucher column of the first row.
            Dim table As DataTable = ExecuteTable("spfm_BayarBebas_GetVoucher", New SqlParameter("@noresep", _noresep))
            ' When ExecuteTable gives Nothing or an empty table, the result is SqlMoney 0, never
            ' Null.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return New SqlMoney(0)
            Return New SqlMoney(ProcessNull.GetDecimal(table.Rows(0)("voucher")))
        End Function

#Region "Autonumber"
        ''' <summary>
        ''' As the Default property, it can be read as obj(a, b, c). The number is generated from
        ''' series code "709" and Tglbayar, so Tglbayar must be set first. If generation fails, the
        ''' error is published and an empty, non-Null SqlString is returned.
        ''' </summary>
        Default Public ReadOnly Property NewTransactionNumber(ByVal _initial As String, ByVal kdgudang As String, ByVal tglTrans As Date) As SqlString
            Get
                ' This empty default is what the property returns when the generator throws.
                Dim szText As String = ""
                Try
                    ' The generator receives the shared connection and the payment date. The
                    ' series code chooses the numbering sequence.
                    szText = Helper.GenerateTransactionNo(_mainConnection, "709", _tglbayar)
                Catch ex As Exception
                    ' Every exception is caught here, so a caller can only spot a failure by the
                    ' empty result.
                    ExceptionManager.Publish(ex)
                End Try
                ' Wrapping a String gives a non-Null SqlString, so setting NoBayar from this value
                ' never trips the NoBayar setter.
                Return New SqlString(szText)
            End Get
        End Property

        ''' <summary>
        ''' Same generator as NewTransactionNumber with series code "710", driven by Tglbayar. On
        ''' failure it returns an empty string.
        ''' </summary>
        Public ReadOnly Property NewTransactionNumberPiutangPribadi() As SqlString
            Get
                Dim szText As String = ""
                Try
                    ' The number comes from the same generator and connection but from series code
                    ' "710".
                    szText = Helper.GenerateTransactionNo(_mainConnection, "710", _tglbayar)
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                End Try
                Return New SqlString(szText)
            End Get
        End Property

        ''' <summary>
        ''' Same generator with series code "711", driven by Tglbayar. On failure it returns an
        ''' empty string.
        ''' </summary>
        Public ReadOnly Property NewTransactionNumberPiutangInstansi() As SqlString
            Get
                Dim szText As String = ""
                Try
                    ' The number comes from the same generator and connection but from series code
                    ' "711".
                    szText = Helper.GenerateTransactionNo(_mainConnection, "711", _tglbayar)
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                End Try
                Return New SqlString(szText)
            End Get
        End Property

#End Region


#Region "Property Definitions"

        ''' <summary>
        ''' NoBayar identifies the receipt and is also used as the receivable number by
        ''' InsertPiutang, InsertPiutangPribadi and both delete methods.
        ''' </summary>
        Public Property NoBayar() As SqlString
            Get
                Return _nobayar
            End Get

            Set(ByVal Value As SqlString)
                ' Every Null-checking setter in this region works the same way. A Null value
                ' throws ArgumentOutOfRangeException and leaves the field unchanged. Any other
                ' value, including an empty string or 0, is stored.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoBayar", "NoBayar can't be NULL")
                Else
                    _nobayar = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' KdGudang only stores its value. No procedure call in this class reads it.
        ''' </summary>
        Public Property KdGudang() As SqlString
            Get
                Return _kdgudang
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
                Else
                    _kdgudang = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' KdResep has to be set before BatalKwintasi, which reads its Value to choose the return
        ''' check.
        ''' </summary>
        Public Property KdResep() As SqlString
            Get
                Return _kdresep
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdResep", "KdResep can't be NULL")
                Else
                    _kdresep = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Noresep is the key for every prescription-based lookup and for the return checks.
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
        ''' Tglbayar is the payment date, the receivable date, and the date passed to every
        ''' transaction-number generator.
        ''' </summary>
        Public Property Tglbayar() As SqlDateTime
            Get
                Return _tglbayar
            End Get

            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglbayar", "Tglresep can't be NULL")
                Else
                    _tglbayar = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Bayar1 to Bayar5 are each non-Null once set. All five are summed into the receivable
        ''' total.
        ''' </summary>
        Public Property Bayar1() As SqlMoney
            Get
                Return _bayar1
            End Get

            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bayar1", "Bayar1 can't be NULL")
                Else
                    _bayar1 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kartu1, Bank1 and Nokartu1 describe card slot 1 and are sent next to Bayar1 and
        ''' FeeKartu1.
        ''' </summary>
        Public Property Kartu1() As SqlString
            Get
                Return _kartu1
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kartu1", "Kartu1 can't be NULL")
                Else
                    _kartu1 = Value
                End If
            End Set
        End Property

        Public Property Bank1() As SqlString
            Get
                Return _bank1
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bank1", "Bank1 can't be NULL")
                Else
                    _bank1 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The card number is sent as a 50-character Char.
        ''' </summary>
        Public Property Nokartu1() As SqlString
            Get
                Return _nokartu1
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nokartu1", "Nokartu1 can't be NULL")
                Else
                    _nokartu1 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Card slots 1 to 3 have a date, and slot 4 does not.
        ''' </summary>
        Public Property Tglkartu1() As SqlDateTime
            Get
                Return _tglkartu1
            End Get

            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglkartu1", "Tglkartu1 can't be NULL")
                Else
                    _tglkartu1 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Bayar2 is the second of the five amounts that the receivable inserts add together.
        ''' </summary>
        Public Property Bayar2() As SqlMoney
            Get
                Return _bayar2
            End Get

            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bayar2", "Bayar2 can't be NULL")
                Else
                    _bayar2 = Value
                End If
            End Set
        End Property

        Public Property Kartu2() As SqlString
            Get
                Return _kartu2
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kartu2", "Kartu2 can't be NULL")
                Else
                    _kartu2 = Value
                End If
            End Set
        End Property

        Public Property Bank2() As SqlString
            Get
                Return _bank2
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bank2", "Bank2 can't be NULL")
                Else
                    _bank2 = Value
                End If
            End Set
        End Property

        Public Property Nokartu2() As SqlString
            Get
                Return _nokartu2
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nokartu2", "Nokartu2 can't be NULL")
                Else
                    _nokartu2 = Value
                End If
            End Set
        End Property

        Public Property Tglkartu2() As SqlDateTime
            Get
                Return _tglkartu2
            End Get

            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglkartu2", "Tglkartu2 can't be NULL")
                Else
                    _tglkartu2 = Value
                End If
            End Set
        End Property

        Public Property Bayar3() As SqlMoney
            Get
                Return _bayar3
            End Get

            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bayar3", "Bayar3 can't be NULL")
                Else
                    _bayar3 = Value
                End If
            End Set
        End Property

        Public Property Kartu3() As SqlString
            Get
                Return _kartu3
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kartu3", "Kartu3 can't be NULL")
                Else
                    _kartu3 = Value
                End If
            End Set
        End Property

        Public Property Bank3() As SqlString
            Get
                Return _bank3
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bank3", "Bank3 can't be NULL")
                Else
                    _bank3 = Value
                End If
            End Set
        End Property

        Public Property Nokartu3() As SqlString
            Get
                Return _nokartu3
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nokartu3", "Nokartu3 can't be NULL")
                Else
                    _nokartu3 = Value
                End If
            End Set
        End Property

        Public Property Tglkartu3() As SqlDateTime
            Get
                Return _tglkartu3
            End Get

            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglkartu3", "Tglkartu3 can't be NULL")
                Else
                    _tglkartu3 = Value
                End If
            End Set
        End Property

        Public Property Bayar4() As SqlMoney
            Get
                Return _bayar4
            End Get

            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bayar4", "Bayar4 can't be NULL")
                Else
                    _bayar4 = Value
                End If
            End Set
        End Property

        Public Property Kartu4() As SqlString
            Get
                Return _kartu4
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kartu4", "Kartu4 can't be NULL")
                Else
                    _kartu4 = Value
                End If
            End Set
        End Property

        Public Property Bank4() As SqlString
            Get
                Return _bank4
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bank4", "Bank4 can't be NULL")
                Else
                    _bank4 = Value
                End If
            End Set
        End Property

        Public Property Nokartu4() As SqlString
            Get
                Return _nokartu4
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nokartu4", "Nokartu4 can't be NULL")
                Else
                    _nokartu4 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The fifth amount has no card fields.
        ''' </summary>
        Public Property Bayar5() As SqlMoney
            Get
                Return _bayar5
            End Get

            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bayar5", "Bayar5 can't be NULL")
                Else
                    _bayar5 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike most properties, Voucher accepts Null. A Null value is sent to the procedures as
        ''' a database NULL.
        ''' </summary>
        Public Property Voucher() As SqlMoney
            Get
                Return _voucher
            End Get

            Set(ByVal Value As SqlMoney)
                ' Null is stored as given, with no check.
                _voucher = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts Null like Voucher. UpdateGratisVoucher sends it on its own to an existing
        ''' receipt.
        ''' </summary>
        Public Property gratisvoucher() As SqlMoney
            Get
                Return _gratisvoucher
            End Get

            Set(ByVal Value As SqlMoney)
                _gratisvoucher = Value
            End Set
        End Property

        ''' <summary>
        ''' Diskon is sent with the payment but is not part of any receivable total.
        ''' </summary>
        Public Property Diskon() As SqlMoney
            Get
                Return _diskon
            End Get

            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Diskon", "Diskon can't be NULL")
                Else
                    _diskon = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Keterangan is sent as a 50-character Char by Insert and Bayar.
        ''' </summary>
        Public Property Keterangan() As SqlString
            Get
                Return _keterangan
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
                Else
                    _keterangan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lupdate is sent by every payment write and by both history updates.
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

        ''' <summary>
        ''' No Null check here. The value is written as is by Insert, Bayar, Update and
        ''' BatalKwintasi.
        ''' </summary>
        Public Property Batal() As SqlBoolean
            Get
                Return _batal
            End Get

            Set(ByVal Value As SqlBoolean)
                ' Any value, including Null, is stored.
                _batal = Value
            End Set
        End Property

        ''' <summary>
        ''' Pembayar is sent as a 50-character Char, and also by Update and BatalKwintasi.
        ''' </summary>
        Public Property Pembayar() As SqlString
            Get
                Return _pembayar
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Pembayar", "Pembayar can't be NULL")
                Else
                    _pembayar = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kdtrans is sent as a one-character Char.
        ''' </summary>
        Public Property Kdtrans() As SqlString
            Get
                Return _kdtrans
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdtrans", "Kdtrans can't be NULL")
                Else
                    _kdtrans = Value
                End If
            End Set
        End Property

        Public Property kdperusahaan() As SqlString
            Get
                Return _kdperusahaan
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdperusahaan", "kdperusahaan can't be NULL")
                Else
                    _kdperusahaan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' NmPerusahaan is filled by SelectNotVoid and SelectOne_ForBayarBebas and is not sent by
        ''' any write.
        ''' </summary>
        Public Property NmPerusahaan() As SqlString
            Get
                Return _nmperusahaan
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmPerusahaan", "NmPerusahaan can't be NULL")
                Else
                    _nmperusahaan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Selisih is sent by Insert and Bayar only.
        ''' </summary>
        Public Property Selisih() As SqlMoney
            Get
                Return _selisih
            End Get

            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Selisih", "Selisih can't be NULL")
                Else
                    _selisih = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' FeeKartu1 to FeeKartu4 are sent with the payment but are left out of the receivable
        ''' totals.
        ''' </summary>
        Public Property FeeKartu1() As SqlMoney
            Get
                Return _FeeKartu1
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("FeeKartu1", "FeeKartu1 can't be NULL")
                Else
                    _FeeKartu1 = Value
                End If
            End Set
        End Property

        Public Property FeeKartu2() As SqlMoney
            Get
                Return _FeeKartu2
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("FeeKartu2", "FeeKartu2 can't be NULL")
                Else
                    _FeeKartu2 = Value
                End If
            End Set
        End Property

        Public Property FeeKartu3() As SqlMoney
            Get
                Return _FeeKartu3
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("FeeKartu3", "FeeKartu3 can't be NULL")
                Else
                    _FeeKartu3 = Value
                End If
            End Set
        End Property

        Public Property FeeKartu4() As SqlMoney
            Get
                Return _FeeKartu4
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("FeeKartu4", "FeeKartu4 can't be NULL")
                Else
                    _FeeKartu4 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SelectOne_ForBayarBebas fills the nama field. No write sends it.
        ''' </summary>
        Public Property nama() As SqlString
            Get
                Return _nama
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("nama", "nama can't be NULL")
                Else
                    _nama = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SelectOne_ForBayarBebas fills the amount field. No write sends it.
        ''' </summary>
        Public Property amount() As SqlMoney
            Get
                Return _amount
            End Get

            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("amount", "amount can't be NULL")
                Else
                    _amount = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SelectOne_ForBayarBebas fills this field from the amountinstansi column.
        ''' </summary>
        Public Property AmountInstansi() As SqlMoney
            Get
                Return _amountInstansi
            End Get

            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("amount Instansi", "instance amount can't be NULL")
                Else
                    _amountInstansi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SelectOne_ForBayarBebas fills this field from the pembayaranpasien column.
        ''' </summary>
        Public Property PembayaranPasien() As SqlMoney
            Get
                Return _pembayaranPasien
            End Get

            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("pembayaran pasien", "can't be NULL")
                Else
                    _pembayaranPasien = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SelectOne_ForBayarBebas fills this field from the pembayaraninstansi column.
        ''' </summary>
        Public Property PembayaranInstansi() As SqlMoney
            Get
                Return _pembayaranInstansi
            End Get

            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("pembayaran Instansi", "can't be NULL")
                Else
                    _pembayaranInstansi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SelectOne_ForBayarBebas fills jnresep. BatalKwintasi chooses its return check from
        ''' KdResep, not from this value.
        ''' </summary>
        Public Property jnresep() As SqlString
            Get
                Return _jnresep
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("jnresep", "jnresep can't be NULL")
                Else
                    _jnresep = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter rejects Null, but a field that was never set is still Null and goes to the
        ''' procedures as NULL.
        ''' </summary>
        Public Property Pembulatan() As SqlMoney
            Get
                Return _pembulatan
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("pembulatan", "pembulatan can't be NULL")
                Else
                    _pembulatan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Both select methods load TipePasien, and no write sends it.
        ''' </summary>
        Public Property TipePasien() As SqlString
            Get
                Return _tipepasien
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("pembulatan", "pembulatan can't be NULL")
                Else
                    _tipepasien = Value
                End If
            End Set
        End Property

        Public Property KodeInstansi() As SqlString
            Get
                Return _kdinstansi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("pembulatan", "pembulatan can't be NULL")
                Else
                    _kdinstansi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The receivable methods number their rows with NoBayar, so this value does not reach
        ''' them.
        ''' </summary>
        Public Property NoPiutang() As SqlString
            Get
                Return _nopiutang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("pembulatan", "pembulatan can't be NULL")
                Else
                    _nopiutang = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The receivable inserts send the fixed "FM_" rather than this value.
        ''' </summary>
        Public Property App() As SqlString
            Get
                Return _app
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("pembulatan", "pembulatan can't be NULL")
                Else
                    _app = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' NoInvoice only stores its value. No procedure call in this class reads it.
        ''' </summary>
        Public Property NoInvoice() As SqlString
            Get
                Return _noinvoice
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("pembulatan", "pembulatan can't be NULL")
                Else
                    _noinvoice = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' WriteOff rejects Null like the other checked setters. No procedure call in this class
        ''' reads it.
        ''' </summary>
        Public Property WriteOff() As SqlBoolean
            Get
                Return _writeoff
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("pembulatan", "pembulatan can't be NULL")
                Else
                    _writeoff = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required by InsertPiutangPribadi, which reads NoRM.Value.
        ''' </summary>
        Public Property NoRM() As SqlString
            Get
                Return _norm
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("pembulatan", "pembulatan can't be NULL")
                Else
                    _norm = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent by UpdateShift together with Jam. Neither property checks for Nothing.
        ''' </summary>
        Public Property Shift() As String
            Get
                Return _shift
            End Get
            Set(ByVal Value As String)
                ' Nothing and empty strings are both stored.
                _shift = Value
            End Set
        End Property

        ''' <summary>
        ''' SelectOne fills Jam from the jam column when that column is present, and UpdateShift
        ''' sends it with Shift.
        ''' </summary>
        Public Property Jam() As String
            Get
                Return _jam
            End Get
            Set(ByVal Value As String)
                _jam = Value
            End Set
        End Property
#End Region
    End Class
End Namespace
