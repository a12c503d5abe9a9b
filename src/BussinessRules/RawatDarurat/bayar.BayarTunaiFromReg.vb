' Records one or more emergency-care payments and marks the billed transaction detail rows as
' paid, all inside one SQL transaction. InsertBayarTunai_FromReg first builds a single payment
' number from the prefix and the class's default indexer. It then calls the insert stored
' procedure once per payment row and the detail-update procedure once per detail row, passing that
' same number to both. Both loops share one connection and one transaction, so the inserts and
' updates commit together or are rolled back together. Once the Try block is entered, both input
' tables and the connection are disposed whatever the outcome.
Imports DRAVANIX.Medinfras.Common
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common

Namespace BussinessRules.RawatDarurat
    Partial Public Class bayar
        Inherits BRInteractionBase


        ''' <summary>
        ''' Returns True only after both loops have run and the transaction has committed. It
        ''' returns False for a missing or empty payment table and for any exception raised inside
        ''' the Try block. Column values are read from each row by implicit conversion, so a DBNull
        ''' or incompatible value in any read column throws, is caught, and rolls back everything
        ''' written so far in this call.
        ''' </summary>
        Public Function InsertBayarTunai_FromReg(ByVal bayarRow As DataTable, ByVal rjdetilRow As DataTable, ByVal prefix As String) As Boolean
            ' These guards return before any connection is created, so nothing needs cleaning up
            ' on these two paths.
            If bayarRow Is Nothing Then Return False
            If bayarRow.Rows.Count = 0 Then Return False

            ' Starts as False and is set only after the commit, so every caught failure falls
            ' through to return False.
            Dim returnValue As Boolean
            Dim trans As SqlTransaction
            Dim ocon As SqlConnection = New SqlConnection(ConnectionString)

            'Get New Number
            Dim prm As String = Me(prefix)
            ' The payment number is the prefix followed by whatever the default indexer returns
            ' for it: with prefix "RD" and an indexer result of "000123" it becomes "RD000123". It
            ' is computed once, outside the transaction, and reused for every payment row and
            ' every detail update. It is sent through 15-character parameters, so the combined
            ' length has to fit in 15 characters.
            Dim NewNumber As String = String.Concat(prefix, prm)

            ' Holds only the procedure name, because the command runs as
            ' CommandType.StoredProcedure and CommandText must then be just that name.
            Dim strParam As StringBuilder = New StringBuilder
            With strParam
                .Append("sprd_Bayar_Insert")
            End With

            ' Name of the procedure the second loop calls to flag each detail row as paid.
            Dim strParamUp As StringBuilder = New StringBuilder
            With strParamUp
                .Append("sprd_Transaksi_Detil_UpdateBayar")
            End With


            ' Open sits outside the Try, so a connection failure propagates to the caller instead
            ' of returning False, and the Finally cleanup does not run in that case.
            ocon.Open()
            Dim adapter As SqlDataAdapter
            Try


                ' Every command below is bound to this transaction. SqlClient requires a command
                ' on a connection with a pending local transaction to carry that transaction,
                ' otherwise ExecuteNonQuery throws.
                trans = ocon.BeginTransaction()

                Dim i As Integer = 0
                Dim cmd As SqlCommand


                With bayarRow
                    ' Runs one insert per payment row. Each row gets a fresh command so parameters
                    ' from the previous row are not carried over, and all rows share NewNumber.
                    For i = 0 To .Rows.Count - 1

                        cmd = New SqlCommand()
                        With cmd
                            .CommandText = strParam.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = ocon
                            .Transaction = trans
                        End With

                        ' The "noreg" column feeds @noReg despite the local name. Every column
                        ' read below must exist in the table and hold a convertible value, because
                        ' a missing column or a DBNull aborts and rolls back the whole batch.
                        Dim namapasien As String = .Rows(i).Item("noreg")
                        Dim tglbayar As Date = .Rows(i).Item("tglbayar")
                        Dim jambayar As String = .Rows(i).Item("jambayar")
                        Dim shift As String = .Rows(i).Item("shift")
                        Dim kdstatusbayar As String = .Rows(i).Item("kdstatusbayar")
                        Dim totaltagihan As Decimal = .Rows(i).Item("totaltagihan")
                        Dim totaltagihan2 As Decimal = .Rows(i).Item("totaltagihan2")
                        Dim bayar1 As Decimal = .Rows(i).Item("bayar1")
                        Dim kartu1 As String = .Rows(i).Item("kartu1")
                        Dim bank1 As String = .Rows(i).Item("bank1")
                        Dim nokartu1 As String = .Rows(i).Item("nokartu1")
                        Dim tglkartu1 As Date = .Rows(i).Item("tglkartu1")
                        Dim feekartu1 As Decimal = .Rows(i).Item("feekartu1")
                        Dim bayar2 As Decimal = .Rows(i).Item("bayar2")
                        Dim kartu2 As String = .Rows(i).Item("kartu2")
                        Dim bank2 As String = .Rows(i).Item("bank2")
                        Dim nokartu2 As String = .Rows(i).Item("nokartu2")
                        Dim tglkartu2 As Date = .Rows(i).Item("tglkartu2")
                        Dim feekartu2 As Decimal = .Rows(i).Item("feekartu2")
                        Dim bayar3 As Decimal = .Rows(i).Item("bayar3")
                        Dim kartu3 As String = .Rows(i).Item("kartu3")
                        Dim bank3 As String = .Rows(i).Item("bank3")
                        Dim nokartu3 As String = .Rows(i).Item("nokartu3")
                        Dim tglkartu3 As Date = .Rows(i).Item("tglkartu3")
                        Dim feekartu3 As Decimal = .Rows(i).Item("feekartu3")
                        Dim bayar4 As Decimal = .Rows(i).Item("bayar4")
                        Dim kartu4 As String = .Rows(i).Item("kartu4")
                        Dim bank4 As String = .Rows(i).Item("bank4")
                        Dim nokartu4 As String = .Rows(i).Item("nokartu4")
                        Dim feekartu4 As Decimal = .Rows(i).Item("feekartu4")
                        Dim bayar5 As Decimal = .Rows(i).Item("bayar5")
                        Dim disc As Decimal = .Rows(i).Item("disc")
                        Dim kdtpdiskon As String = .Rows(i).Item("kdtpdiskon")
                        Dim ket As String = .Rows(i).Item("keterangan")
                        Dim editor As String = .Rows(i).Item("pengedit")
                        Dim isBatal As Boolean = .Rows(i).Item("batal")
                        Dim namapembayar As String = .Rows(i).Item("pembayar")
                        Dim jkwaktu As Decimal = .Rows(i).Item("jkwaktu")
                        Dim isOtomatis As Boolean = .Rows(i).Item("otomatis")
                        Dim selisih As Decimal = .Rows(i).Item("selisih")
                        With cmd.Parameters
                            ' The arguments are name, type, size, direction, nullable flag,
                            ' precision, scale, source column, row version and value. Source
                            ' column and row version matter only to a data adapter, so here type,
                            ' size, precision, scale and value are what take effect.
                            .Add(New SqlParameter("@noBayar", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, NewNumber))
                            .Add(New SqlParameter("@noReg", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, namapasien))
                            .Add(New SqlParameter("@tglBayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, tglbayar))
                            .Add(New SqlParameter("@jamBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, jambayar))
                            .Add(New SqlParameter("@shift", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, shift))
                            .Add(New SqlParameter("@kdStatusBayar", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, kdstatusbayar))
                            ' Money parameters carry precision 19 and scale 4, matching SQL
                            ' Server's money layout.
                            .Add(New SqlParameter("@totalTagihan", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, totaltagihan))
                            .Add(New SqlParameter("@totalTagihan2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, totaltagihan2))

                            .Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, bayar1))
                            .Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, kartu1))
                            .Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, bank1))
                            .Add(New SqlParameter("@noKartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, nokartu1))
                            .Add(New SqlParameter("@tglKartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, tglkartu1))

                            .Add(New SqlParameter("@bayar2", SqlDbType.Money, 10, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, bayar2))
                            .Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, kartu2))
                            .Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, bank2))
                            .Add(New SqlParameter("@noKartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, nokartu2))
                            .Add(New SqlParameter("@tglKartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, tglkartu2))

                            .Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, bayar3))
                            .Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, kartu3))
                            .Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, bank3))
                            .Add(New SqlParameter("@noKartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, nokartu3))
                            .Add(New SqlParameter("@tglKartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, tglkartu3))

                            .Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, bayar4))
                            .Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, kartu4))
                            .Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, bank4))
                            .Add(New SqlParameter("@noKartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, nokartu4))

                            .Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, bayar5))
                            .Add(New SqlParameter("@disc", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, disc))
                            .Add(New SqlParameter("@kdtpdiskon", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, kdtpdiskon))
                            ' The Bit parameters take the Booleans read from the "batal" and
                            ' "otomatis" columns directly.
                            .Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, isBatal))
                            .Add(New SqlParameter("@pembayar", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, namapembayar))
                            .Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, selisih))
                            .Add(New SqlParameter("@otomatis", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, isOtomatis))
                            .Add(New SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, ket))
                            .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, editor))
                            ' The four card-holder parameters are always sent as empty strings,
                            ' and no column of the payment row feeds them.
                            .Add(New SqlParameter("@pemegangkartu", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, String.Empty))
                            .Add(New SqlParameter("@pemegangkartu2", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, String.Empty))
                            .Add(New SqlParameter("@pemegangkartu3", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, String.Empty))
                            .Add(New SqlParameter("@pemegangkartu4", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, String.Empty))
                            ' This Add overload infers the SQL type from the value, so the Decimal
                            ' literal 0D makes both deposit parameters decimal zeros on every row.
                            .Add("@depositin", 0D)
                            .Add("@depositout", 0D)

                        End With
                        ' Any exception from the procedure jumps to the Catch, where the rollback
                        ' discards this call's earlier inserts as well.
                        cmd.ExecuteNonQuery()
                    Next
                End With


                ' This loop runs only after every payment row has been inserted. An empty detail
                ' table skips it, and the payments still commit.
                With rjdetilRow

                    For i = 0 To .Rows.Count - 1

                        cmd = New SqlCommand()
                        With cmd
                            .CommandText = strParamUp.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = ocon
                            .Transaction = trans
                        End With

                        ' "counter" selects the detail row to update, and "updater" is sent as
                        ' @usrupdate.
                        Dim counter As Decimal = .Rows(i).Item("counter")
                        Dim updater As String = .Rows(i).Item("updater")
                        With cmd.Parameters
                            .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, String.Empty, DataRowVersion.Proposed, counter))
                            ' @bayar is always True and @nobayar is always the new payment number,
                            ' which links each listed detail row to the payment just inserted.
                            .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, True))
                            .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, NewNumber))
                            .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, updater))
                        End With
                        cmd.ExecuteNonQuery()
                    Next
                End With


                ' The commit follows both loops so that the payments and the paid flags become
                ' visible together.
                trans.Commit()

                returnValue = True

            Catch ex As Exception
                ' Undoes every insert and update made on this transaction. The exception is then
                ' published and not rethrown, so the caller only sees False.
                trans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                ' The caller's DataTables are disposed on every path through the Try. Setting the
                ' parameters to Nothing affects only the local references, since they were passed
                ' ByVal.
                If Not bayarRow Is Nothing Then bayarRow.Dispose()
                bayarRow = Nothing

                If Not rjdetilRow Is Nothing Then rjdetilRow.Dispose()
                rjdetilRow = Nothing

                ' Close is skipped if the connection is no longer open, and Dispose then releases
                ' it either way.
                If Not ocon Is Nothing Then
                    If ocon.State = ConnectionState.Open Then
                        ocon.Close()
                    End If
                End If
                ocon.Dispose()

                ocon = Nothing

            End Try

            ' True only when the commit succeeded; False for every caught failure.
            Return returnValue

        End Function

    End Class

End Namespace
