' Reads and writes payment rows through stored procedures, holding one payment's values in
' Sql-typed fields so any of them can be Null when sent. Update is the one method that writes more
' than one table. It saves the payment and, when the status code matches one of two configured
' receivable codes, also saves a receivable row, all in one transaction on the shared
' _mainConnection. Every method opens that connection itself and closes it in Finally, so calls on
' one instance must not overlap. Failures go to ExceptionManager.Publish and are not rethrown, so
' callers get False or Nothing instead of an exception.
Imports DRAVANIX.Common
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace BussinessRules.RawatDarurat
    Partial Public Class bayar
        Inherits BRInteractionBase

#Region "Class Member Declarations"
        ''' <summary>
        ''' Text fields as Update sends them. _noBayar, _noReg, _noinvoice and _norm go out as
        ''' Char(15); card numbers as Char(50); card, bank, status, _kdinstansi and _usrupdate codes
        ''' as Char(10); _pembayar as NVarChar(50). A value must fit those sizes to be stored whole.
        ''' </summary>
        Private _noBayar, _noReg, _kdStatusBayar, _keterangan, _noKartu1, _kartu1, _bank1,
                _noKartu2, _kartu2, _bank2, _noKartu3, _kartu3, _bank3, _noKartu4, _kartu4, _bank4,
                _usrupdate, _usrinsert, _usrbatal, _pembayar, _nobayar1, _nokwitansi, _nobayar2, _app, _shift, _kdtpdiskon, _noinvoice, _norm, _kdinstansi, _pemegangkartu, _pemegangkartu2, _pemegangkartu3, _pemegangkartu4 As SqlString
        ''' <summary>
        ''' Sent as Char(5), so whatever is kept here must fit five characters; the payment date
        ''' itself travels separately in _tglBayar.
        ''' </summary>
        Private _jamBayar As SqlString
        ''' <summary>
        ''' Kept as SqlDateTime so an unset card or write-off date goes to the database as NULL
        ''' rather than as a default DateTime. Update sends _tglBayar, the first three card dates
        ''' and _tglwriteoff; card 4 has no date parameter.
        ''' </summary>
        Private _tglBayar, _tglKartu1, _tglKartu2, _tglKartu3, _tglupdate, _tglinsert, _tglbatal, _tglwriteoff As SqlDateTime
        ''' <summary>
        ''' In Update, the payment procedure gets the total, the five payment slots, the discount
        ''' and the difference, while _jmlwriteoff goes only to a receivable procedure.
        ''' </summary>
        Private _totalTagihan, _bayar1, _bayar2, _bayar3, _bayar4, _bayar5, _disc, _selisih, _totalTagihan2, _jmlwriteoff As SqlMoney
        ''' <summary>
        ''' Sent as Int to whichever receivable procedure runs, together with _totpiutang.
        ''' </summary>
        Private _tempo As SqlInt32
        Private _totpiutang As SqlMoney
        ''' <summary>
        ''' _batal and _otomatis go to the payment procedure as Bit; _writeoff goes only to the
        ''' receivable procedures, where its parameter is marked nullable.
        ''' </summary>
        Private _batal, _otomatis, _writeoff, _blacklist As SqlBoolean
        Private _prefix, _prefixPP, _prefixPI As SqlString
        Private _depositin, _depositout As SqlDecimal
        Private _gratisvoucher As SqlMoney
        ''' <summary>
        ''' The only value passed with the two-argument SqlParameter constructor, so its database
        ''' type is inferred from the SqlMoney value instead of being declared.
        ''' </summary>
        Private _voucher As SqlMoney

        Private _FlagGL As SqlBoolean
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Sets no connection string itself; one must be in place before any method below opens
        ''' _mainConnection.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Visual Basic still runs the base class's parameterless constructor before this
        ''' assignment, as New() does.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub
#End Region

        ''' <summary>
        ''' Returns True only after the payment save, any receivable save and CommitTrans have all
        ''' succeeded. On any exception the error is published and control falls out of the Function
        ''' with the Boolean default, False.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim objUpdateCommand As New SqlCommand
            Dim objInsPiutang As New SqlCommand, objInsiatPiutang As New SqlCommand
            Dim objSetVar As New SetVar
            Dim strKdLunas, strKdPiutPbd, strKdPiutIns As String
            strKdLunas = objSetVar.GetValue("KdLunas", "RD_")
            ' strKdPiutPbd and strKdPiutIns, read with the "RD_" prefix, decide below which
            ' receivable command, if any, gets parameters.
            strKdPiutPbd = objSetVar.GetValue("PiutPbd", "RD_")
            strKdPiutIns = objSetVar.GetValue("PiutIns", "RD_")
            objSetVar = Nothing
            ' All three commands use the same _mainConnection, which is what lets them share one
            ' transaction later.
            With objUpdateCommand
                .CommandText = "dbo.[sprd_bayar_Update]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            With objInsiatPiutang
                .CommandText = "dbo.[sprd_piutanginst_update]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            With objInsPiutang
                .CommandText = "dbo.[sprd_piutangpbd_update]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With
            Try
            ' The connection is opened before the parameters are built, so an error while building
            ' them, such as a Null status code, still reaches Finally and closes it.
            _mainConnection.Open()

            ' Names, types and sizes here must match what sprd_bayar_Update expects; each
            ' parameter takes its value straight from the matching field, so a Null field is sent
            ' as a database NULL.
            objUpdateCommand.Parameters.Add(New SqlParameter("@noBayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
            objUpdateCommand.Parameters.Add(New SqlParameter("@noReg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
            objUpdateCommand.Parameters.Add(New SqlParameter("@tglBayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglBayar))
            objUpdateCommand.Parameters.Add(New SqlParameter("@jamBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jamBayar))
            objUpdateCommand.Parameters.Add(New SqlParameter("@kdStatusBayar", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatusBayar))
            objUpdateCommand.Parameters.Add(New SqlParameter("@totalTagihan", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _totalTagihan))
            objUpdateCommand.Parameters.Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _bayar1))
            objUpdateCommand.Parameters.Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kartu1))
            objUpdateCommand.Parameters.Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bank1))
            objUpdateCommand.Parameters.Add(New SqlParameter("@noKartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noKartu1))
            objUpdateCommand.Parameters.Add(New SqlParameter("@tglKartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglKartu1))
            objUpdateCommand.Parameters.Add(New SqlParameter("@bayar2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _bayar2))
            objUpdateCommand.Parameters.Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kartu2))
            objUpdateCommand.Parameters.Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bank2))
            objUpdateCommand.Parameters.Add(New SqlParameter("@noKartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noKartu2))
            objUpdateCommand.Parameters.Add(New SqlParameter("@tglKartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglKartu2))
            objUpdateCommand.Parameters.Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _bayar3))
            objUpdateCommand.Parameters.Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kartu3))
            objUpdateCommand.Parameters.Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bank3))
            objUpdateCommand.Parameters.Add(New SqlParameter("@noKartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noKartu3))
            objUpdateCommand.Parameters.Add(New SqlParameter("@tglKartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglKartu3))
            objUpdateCommand.Parameters.Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _bayar4))
            objUpdateCommand.Parameters.Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kartu4))
            objUpdateCommand.Parameters.Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bank4))
            objUpdateCommand.Parameters.Add(New SqlParameter("@noKartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noKartu4))
            objUpdateCommand.Parameters.Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _bayar5))
            objUpdateCommand.Parameters.Add(New SqlParameter("@disc", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _disc))
            objUpdateCommand.Parameters.Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _batal))
            objUpdateCommand.Parameters.Add(New SqlParameter("@pembayar", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _pembayar))
            objUpdateCommand.Parameters.Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _selisih))
            objUpdateCommand.Parameters.Add(New SqlParameter("@otomatis", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _otomatis))
            objUpdateCommand.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
            objUpdateCommand.Parameters.Add(New SqlParameter("@Voucher", _voucher))
            ' _kdStatusBayar must be set before this call, because reading Value on a Null
            ' SqlString throws and the save then fails. Both sides are trimmed because
            ' Char values come back padded with spaces.
            If _kdStatusBayar.Value.Trim = strKdPiutPbd.Trim Then
                ' Example: if the trimmed status equals the PiutPbd code, this command gets 11
                ' parameters keyed by _noReg while the institution command stays empty. The
                ' receivable number and date reuse _noBayar and _tglBayar, so the receivable row
                ' carries the payment's own number.
                objInsPiutang.Parameters.Add(New SqlParameter("@nopiutang", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                objInsPiutang.Parameters.Add(New SqlParameter("@tglpiutang", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglBayar))
                objInsPiutang.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                objInsPiutang.Parameters.Add(New SqlParameter("@totpiutang", SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 2, "", DataRowVersion.Proposed, _totpiutang))
                objInsPiutang.Parameters.Add(New SqlParameter("@tempo", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, _tempo))
                objInsPiutang.Parameters.Add(New SqlParameter("@noInvoice", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noinvoice))
                objInsPiutang.Parameters.Add(New SqlParameter("@writeoff", SqlDbType.Bit, 1, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _writeoff))
                objInsPiutang.Parameters.Add(New SqlParameter("@tglwriteoff", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglwriteoff))
                objInsPiutang.Parameters.Add(New SqlParameter("@jmlwriteoff", SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 2, "", DataRowVersion.Proposed, _jmlwriteoff))
                objInsPiutang.Parameters.Add(New SqlParameter("@norm", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _norm))
                objInsPiutang.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
            End If
            ' Same shape as the branch above, but @kdinstansi takes the place of @noreg. The two
            ' Ifs are independent, so if both setting codes trim to the same text, both commands
            ' get parameters and both procedures run.
            If _kdStatusBayar.Value.Trim = strKdPiutIns.Trim Then
                objInsiatPiutang.Parameters.Add(New SqlParameter("@nopiutang", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                objInsiatPiutang.Parameters.Add(New SqlParameter("@tglpiutang", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglBayar))
                objInsiatPiutang.Parameters.Add(New SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))
                objInsiatPiutang.Parameters.Add(New SqlParameter("@totpiutang", SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 2, "", DataRowVersion.Proposed, _totpiutang))
                objInsiatPiutang.Parameters.Add(New SqlParameter("@tempo", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, _tempo))
                objInsiatPiutang.Parameters.Add(New SqlParameter("@noInvoice", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noinvoice))
                objInsiatPiutang.Parameters.Add(New SqlParameter("@writeoff", SqlDbType.Bit, 1, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _writeoff))
                objInsiatPiutang.Parameters.Add(New SqlParameter("@tglwriteoff", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglwriteoff))
                objInsiatPiutang.Parameters.Add(New SqlParameter("@jmlwriteoff", SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 2, "", DataRowVersion.Proposed, _jmlwriteoff))
                objInsiatPiutang.Parameters.Add(New SqlParameter("@norm", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _norm))
                objInsiatPiutang.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
            End If
            ' The transaction starts only once every parameter is built, and each command is given
            ' _transaction explicitly. SqlClient will not execute a command on a connection with a
            ' pending local transaction unless that command's Transaction is set, so this applies
            ' even to the commands that end up skipped.
            Begintrans()
            objUpdateCommand.Transaction = _transaction
            objInsPiutang.Transaction = _transaction
            objInsiatPiutang.Transaction = _transaction

                ' The payment row is written first, then the patient or the institution
                ' receivable, whichever the status code gave parameters.
                objUpdateCommand.ExecuteNonQuery()
                ' The parameter count marks which branch ran. A status matching neither receivable
                ' code leaves both counts at 0, and only the payment row is written.
                If objInsPiutang.Parameters.Count > 0 Then objInsPiutang.ExecuteNonQuery()
                If objInsiatPiutang.Parameters.Count > 0 Then objInsiatPiutang.ExecuteNonQuery()

                ' Reached only if every ExecuteNonQuery succeeded. If any of them throws, control
                ' jumps to Catch and CommitTrans is never called.
                CommitTrans()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Runs on success and failure alike, closing the connection and disposing all
                ' three commands, including any that never executed.
                _mainConnection.Close()
                objUpdateCommand.Dispose()
                objInsPiutang.Dispose()
                objInsiatPiutang.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Removes by _noBayar alone. Returns True once the procedure runs without error, even if
        ''' no row matched, and False through the Boolean default when it throws.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim objCommand As New SqlCommand

            With objCommand
                .CommandText = "dbo.[sprd_bayar_Delete]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try
                objCommand.Parameters.Add(New SqlParameter("@noBayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                _mainConnection.Open()

                objCommand.ExecuteNonQuery()

                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objCommand.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Loads rows for the value in _noReg, so that field must be set first. The table is named
        ''' rd_bayar; on failure the error is published and the Function returns Nothing.
        ''' </summary>
        Public Function SelectByNoreg() As DataTable
            Dim objCommand As New SqlCommand
            Dim objDataTable As New DataTable("rd_bayar")
            Dim objDataAdapter As New SqlDataAdapter(objCommand)

            With objCommand
                .CommandText = "dbo.[sprd_bayar_SelectByNoreg]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try
                objCommand.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                _mainConnection.Open()

                ' Fill uses the connection that is already open and leaves it open, which is why
                ' Finally closes it.
                objDataAdapter.Fill(objDataTable)

                Return objDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objCommand.Dispose()
                objDataAdapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Takes no parameter and returns every row the procedure yields, with the same open, close
        ''' and Nothing-on-failure pattern as the other readers.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim objCommand As New SqlCommand
            Dim objDataTable As New DataTable("rd_bayar")
            Dim objDataAdapter As New SqlDataAdapter(objCommand)

            With objCommand
                .CommandText = "dbo.[sprd_bayar_SelectAll]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try

                _mainConnection.Open()

                objDataAdapter.Fill(objDataTable)

                Return objDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objCommand.Dispose()
                objDataAdapter.Dispose()
            End Try

        End Function


        ''' <summary>
        ''' Returns whatever sprd_Bayar_SisaTagihanPribadi yields for _noReg; the shape of the table
        ''' comes entirely from that procedure.
        ''' </summary>
        Public Function GetSisaTagihanPribadi() As DataTable
            Dim objCommand As New SqlCommand
            Dim objDataTable As New DataTable("rd_bayar")
            Dim objDataAdapter As New SqlDataAdapter(objCommand)

            With objCommand
                .CommandText = "dbo.[sprd_Bayar_SisaTagihanPribadi]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try
                objCommand.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                _mainConnection.Open()

                objDataAdapter.Fill(objDataTable)

                Return objDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objCommand.Dispose()
                objDataAdapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Same pattern as GetSisaTagihanPribadi, calling sprd_Bayar_SisaTagihanSelisihNotPlafon
        ''' with _noReg.
        ''' </summary>
        Public Function GetSisaTagihanSelisihNonPlafon() As DataTable
            Dim objCommand As New SqlCommand
            Dim objDataTable As New DataTable("rd_bayar")
            Dim objDataAdapter As New SqlDataAdapter(objCommand)

            With objCommand
                .CommandText = "dbo.[sprd_Bayar_SisaTagihanSelisihNotPlafon]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try
                objCommand.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                _mainConnection.Open()

                objDataAdapter.Fill(objDataTable)

                Return objDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objCommand.Dispose()
                objDataAdapter.Dispose()
            End Try

        End Function
        ''' <summary>
        ''' Same pattern again, calling sprd_Bayar_SisaTagihanInstansiNotPlafon with _noReg; callers
        ''' get Nothing when it fails.
        ''' </summary>
        Public Function GetSisaTagihanInstansiNotPlafon() As DataTable
            Dim objCommand As New SqlCommand
            Dim objDataTable As New DataTable("rd_bayar")
            Dim objDataAdapter As New SqlDataAdapter(objCommand)

            With objCommand
                .CommandText = "dbo.[sprd_Bayar_SisaTagihanInstansiNotPlafon]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try
                objCommand.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                _mainConnection.Open()

                objDataAdapter.Fill(objDataTable)

                Return objDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objCommand.Dispose()
                objDataAdapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Unlike the other methods, this one takes noReg and noByr as arguments and reads no
        ''' fields. It runs through Fill rather than ExecuteNonQuery, so the caller gets whatever
        ''' result set the procedure returns. No transaction is opened here.
        ''' </summary>
        Public Function VoidTransPembayaran(ByVal noReg As String, ByVal noByr As String) As DataTable
            Dim objCommand As New SqlCommand
            Dim objDataTable As New DataTable("rd_bayar")
            Dim objDataAdapter As New SqlDataAdapter(objCommand)

            With objCommand
                .CommandText = "dbo.[sprd_Bayar_VoidTransPembayaran]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try
                ' Both values go out as Char(15), the same size Update uses for the payment number
                ' and _noReg.
                objCommand.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noReg))
                objCommand.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noByr))
                _mainConnection.Open()

                objDataAdapter.Fill(objDataTable)

                Return objDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objCommand.Dispose()
                objDataAdapter.Dispose()
            End Try

        End Function

    End Class

End Namespace
