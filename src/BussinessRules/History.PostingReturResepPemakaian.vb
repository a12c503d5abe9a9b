' Posts the Retur Resep, Retur Bebas and Pemakaian documents identified by _noTransaksi. Each
' posting routine first checks a precondition and throws before anything is written if it fails:
' an existence query for a posted source prescription, an open registration, or enough stock for
' each detail row. It then runs a posting-update stored procedure followed by a history-insert
' stored procedure on one connection inside one SqlTransaction, so both are committed or both are
' rolled back. The RD and Ri routines can also call writeToPnjRd_rd_retur or writeToPnjRi_ri_retur
' inside that same transaction. Failures are rolled back, published through ExceptionManager and
' rethrown.
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
Partial Public Class History
    Inherits BRInteractionBase

    ''' <summary>
    ''' Posts an RD return. It validates first, decides through read-only lookups whether the extra
    ''' writeToPnjRd_rd_retur step is needed, then runs the update, the history insert and the
    ''' optional write in one transaction.
    ''' </summary>
    Private Sub postingReturResepRD()
        Dim oConn As New SqlConnection(Common.HisConfiguration.ConnectionString)
        Dim oCmd As New SqlCommand
        Dim oSQLe, oSQLe1 As New StringBuilder
        Dim oParamCmd As New SqlCommand
        Dim sSQL = "Retur Resep tidak bisa di-posting; resep tidak ditemukan atau belum di posting atau status pasien sudah ditutup"
        ' The existence check opens and closes its own connection before this method opens oConn,
        ' so a failure here leaves the database unchanged.
        If Not Me.fResepRDExists Then Throw New Exception(sSQL)

        oSQLe.Append("spfm_History_UpdateReturRspRdPosting")
        oSQLe1.Append("spfm_History_ReturRspRd_InsertHistory")

        With oCmd
            .CommandText = oSQLe.ToString
            .CommandType = Data.CommandType.StoredProcedure
            .Connection = oConn
            ' Both procedures receive the same _noTransaksi value as a Char(15) @snobukti input,
            ' so they act on the same document.
            .Parameters.Add(New Data.SqlClient.SqlParameter("@snobukti", Data.SqlDbType.Char, 15, Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", Data.DataRowVersion.Proposed, Me._noTransaksi))
        End With
        With oParamCmd
            .CommandText = oSQLe1.ToString
            .CommandType = Data.CommandType.StoredProcedure
            .Connection = oConn
            .Parameters.Add(New Data.SqlClient.SqlParameter("@snobukti", Data.SqlDbType.Char, 15, Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", Data.DataRowVersion.Proposed, Me._noTransaksi))
        End With
        ' Holds a Boolean in an Object and is read later with CBool. It turns True only when the
        ' return header, its source prescription (found through BuktiRsp) and an empty bayar
        ' lookup by that prescription's Noreg are all found; any missing link leaves it False.
        Dim objsource As Object = False

        Dim objReturRspRd As New RawatDarurat.returResepHD
        With objReturRspRd
            .Nobukti = Me._noTransaksi
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Dim objresepRD As New RawatDarurat.resepHd
                With objresepRD
                    .Noresep = objReturRspRd.BuktiRsp
                    If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        Dim objbayar As New RawatDarurat.bayar
                        With objbayar
                            .NoReg = objresepRD.Noreg
                            ' When SelectByNoreg finds rows, nothing is done and objsource stays
                            ' False. Only an empty result triggers the extra write.
                            If .SelectByNoreg.Rows.Count > 0 Then

                            Else
                                objsource = True
                            End If
                        End With
                        objbayar.Dispose()
                        objbayar = Nothing
                    End If
                End With
                objresepRD.Dispose()
                objresepRD = Nothing
            End If
        End With
        objReturRspRd.Dispose()
        objReturRspRd = Nothing

        ' The lookups above run through their own objects, outside this connection and
        ' transaction. The transaction covers only the stored-procedure calls and the optional
        ' write.
        oConn.Open()
        Dim oTransaction As SqlClient.SqlTransaction = oConn.BeginTransaction

        oCmd.Transaction = oTransaction
        oParamCmd.Transaction = oTransaction
        Try
            ' The posting update runs before the history insert. Both share the transaction, so an
            ' error in either undoes the other.
            oCmd.ExecuteNonQuery()
            oParamCmd.ExecuteNonQuery()
            If CBool(objsource) Then
                ' Receives the open connection and transaction so its writes commit or roll back
                ' together with the two procedures.
                Call Me.writeToPnjRd_rd_retur(oConn, oTransaction)
            End If
            oTransaction.Commit()
        Catch ex As Exception
            ' Rollback runs before publishing. The exception is rethrown unchanged, so callers
            ' still see the failure.
            oTransaction.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            ' Runs on success and on failure, releasing the transaction and closing the connection
            ' the method opened.
            oTransaction.Dispose()
            oTransaction = Nothing
            oConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one fm_hdreseprd row with posting = 1 is linked, through
    ''' buktirsp, to a return header whose nobukti equals _noTransaksi. It returns False when there
    ''' is no such row.
    ''' </summary>
    Private Function fResepRDExists() As Boolean
        Dim sSQL As String = "Select a.noresep from fm_hdreseprd a Inner Join fm_hdreturrsprd b On a.noresep = b.buktirsp where a.posting = 1 and b.nobukti = @nobukti"
        Dim oConn As New SqlConnection(Common.HisConfiguration.ConnectionString)
        Dim oCmd As New SqlCommand(sSQL, oConn)
        fResepRDExists = False
        oConn.Open()
        oCmd.Parameters.Add("@nobukti", Me._noTransaksi.Value)
        ' With CloseConnection, closing the reader also closes oConn, so the method needs no
        ' separate Close call.
        Dim oReturn As SqlDataReader = oCmd.ExecuteReader(Data.CommandBehavior.CloseConnection)
        fResepRDExists = oReturn.Read
        oReturn.Close()
    End Function

    ''' <summary>
    ''' Posts an Ri return. Besides the posted-prescription check, it refuses to post when the
    ''' registration in _noReg is no longer open. The optional writeToPnjRi_ri_retur call depends on
    ''' a setting.
    ''' </summary>
    Private Sub postingReturResepRi()
        Dim oConn As New SqlConnection(Common.HisConfiguration.ConnectionString)
        Dim oCmd As New SqlCommand
        Dim oSQLe, oSQLe1 As New StringBuilder
        Dim oParamCmd As New SqlCommand
        Dim sSQL = "Retur Resep tidak bisa di-posting; resep tidak ditemukan atau belum di posting"
        If Not Me.fResepRiExists Then Throw New Exception(sSQL)

        ' _noReg is trimmed before the check and in the message, so trailing padding from a
        ' fixed-width value does not affect it.
        If Not Me.IsRegRIOpen(Me._noReg.Value.Trim) Then Throw New Exception("Nomor Registrasi: " + Trim(Me._noReg.Value) + " sudah keluar; data tidak bisa di posting")

        oSQLe.Append("spfm_History_UpdateReturRspRiPosting")
        oSQLe1.Append("spfm_History_ReturRspRi_InsertHistory")

        With oCmd
            .CommandText = oSQLe.ToString
            .CommandType = Data.CommandType.StoredProcedure
            .Connection = oConn
            .Parameters.Add(New Data.SqlClient.SqlParameter("@snobukti", Data.SqlDbType.Char, 15, Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", Data.DataRowVersion.Proposed, Me._noTransaksi))
        End With
        With oParamCmd
            .CommandText = oSQLe1.ToString
            .CommandType = Data.CommandType.StoredProcedure
            .Connection = oConn
            .Parameters.Add(New Data.SqlClient.SqlParameter("@snobukti", Data.SqlDbType.Char, 15, Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", Data.DataRowVersion.Proposed, Me._noTransaksi))
        End With

        oConn.Open()
        Dim oTransaction As SqlClient.SqlTransaction = oConn.BeginTransaction

        oCmd.Transaction = oTransaction
        oParamCmd.Transaction = oTransaction
        Try
            oCmd.ExecuteNonQuery()
            oParamCmd.ExecuteNonQuery()
            ' The call runs when _masukpembayaran.Value equals the result of testing the mskbyrri
            ' setting against "1". For example, value True with setting "1" gives True = True and
            ' runs it. Value False with setting "0" gives False = False and also runs it. Mixed
            ' cases skip it.
            If Me._masukpembayaran.Value = (Common.Methods.GetSettingParameter("mskbyrri", Common.HisConfiguration.AppId) = "1") Then
                Call Me.writeToPnjRi_ri_retur(oConn, oTransaction)
            End If
            oTransaction.Commit()
        Catch ex As Exception
            oTransaction.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            oTransaction.Dispose()
            oTransaction = Nothing
            oConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Same check as the RD version, but joins fm_hdresepri with fm_hdreturrspri. It returns True
    ''' on the first matching row.
    ''' </summary>
    Private Function fResepRiExists() As Boolean
        Dim sSQL As String = "Select a.noresep from fm_hdresepri a Inner Join fm_hdreturrspri b On a.noresep = b.buktirsp where a.posting = 1 and b.nobukti = @nobukti"
        Dim oConn As New SqlConnection(Common.HisConfiguration.ConnectionString)
        Dim oCmd As New SqlCommand(sSQL, oConn)
        fResepRiExists = False
        oConn.Open()
        oCmd.Parameters.Add("@nobukti", Me._noTransaksi.Value)
        Dim oReturn As SqlDataReader = oCmd.ExecuteReader(Data.CommandBehavior.CloseConnection)
        fResepRiExists = oReturn.Read
        oReturn.Close()
    End Function

    ''' <summary>
    ''' Posts an Odc return. It has the posted-prescription precondition and the update-then-history
    ''' pair in one transaction, with no extra write step.
    ''' </summary>
    Private Sub postingReturResepOdc()
        Dim oConn As New SqlConnection(Common.HisConfiguration.ConnectionString)
        Dim oCmd, oParamCmd As New SqlCommand
        Dim oSQLe, oSQLe1 As New StringBuilder
        Dim sSQL = "Retur Resep tidak bisa di-posting; resep tidak ditemukan atau belum di posting"
        If Not Me.fResepOdcExists Then Throw New Exception(sSQL)

        oSQLe.Append("spfm_History_UpdateReturRspOdcPosting")
        oSQLe1.Append("spfm_History_ReturRspOdc_InsertHistory")

        With oCmd
            .CommandText = oSQLe.ToString
            .CommandType = Data.CommandType.StoredProcedure
            .Connection = oConn
            .Parameters.Add(New Data.SqlClient.SqlParameter("@snobukti", Data.SqlDbType.Char, 15, Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", Data.DataRowVersion.Proposed, Me._noTransaksi))
        End With
        With oParamCmd
            .CommandText = oSQLe1.ToString
            .CommandType = Data.CommandType.StoredProcedure
            .Connection = oConn
            .Parameters.Add(New Data.SqlClient.SqlParameter("@snobukti", Data.SqlDbType.Char, 15, Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", Data.DataRowVersion.Proposed, Me._noTransaksi))
        End With

        oConn.Open()
        Dim oTransaction As SqlClient.SqlTransaction = oConn.BeginTransaction

        oCmd.Transaction = oTransaction
        oParamCmd.Transaction = oTransaction
        Try
            oCmd.ExecuteNonQuery()
            oParamCmd.ExecuteNonQuery()
            oTransaction.Commit()
        Catch ex As Exception
            oTransaction.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            oTransaction.Dispose()
            oTransaction = Nothing
            oConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a posted fm_hdresepodc prescription is linked through buktirsp to the
    ''' fm_hdreturrspodc header for _noTransaksi.
    ''' </summary>
    Private Function fResepOdcExists() As Boolean
        Dim sSQL As String = "Select a.noresep from fm_hdresepodc a Inner Join fm_hdreturrspodc b On a.noresep = b.buktirsp where a.posting = 1 and b.nobukti = @nobukti"
        Dim oConn As New SqlConnection(Common.HisConfiguration.ConnectionString)
        Dim oCmd As New SqlCommand(sSQL, oConn)
        fResepOdcExists = False
        oConn.Open()
        oCmd.Parameters.Add("@nobukti", Me._noTransaksi.Value)
        Dim oReturn As SqlDataReader = oCmd.ExecuteReader(Data.CommandBehavior.CloseConnection)
        fResepOdcExists = oReturn.Read
        oReturn.Close()
    End Function

    ''' <summary>
    ''' Posts a Retur Bebas document with the same validate, update and history sequence as the Odc
    ''' routine, using the Bebas procedures.
    ''' </summary>
    Private Sub postingReturBebas()
        Dim oConn As New SqlConnection(Common.HisConfiguration.ConnectionString)
        Dim oCmd, oParamCmd As New SqlCommand
        Dim oSQLe, oSQLe1 As New StringBuilder
        Dim sSQL = "Retur Resep tidak bisa di-posting; resep tidak ditemukan atau belum di posting"
        If Not Me.fBebasExists Then Throw New Exception(sSQL)

        oSQLe.Append("spfm_History_UpdateReturBebasPosting")
        oSQLe1.Append("spfm_History_ReturBebas_InsertHistory")

        With oCmd
            .CommandText = oSQLe.ToString
            .CommandType = Data.CommandType.StoredProcedure
            .Connection = oConn
            .Parameters.Add(New Data.SqlClient.SqlParameter("@snobukti", Data.SqlDbType.Char, 15, Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", Data.DataRowVersion.Proposed, Me._noTransaksi))
        End With
        With oParamCmd
            .CommandText = oSQLe1.ToString
            .CommandType = Data.CommandType.StoredProcedure
            .Connection = oConn
            .Parameters.Add(New Data.SqlClient.SqlParameter("@snobukti", Data.SqlDbType.Char, 15, Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", Data.DataRowVersion.Proposed, Me._noTransaksi))
        End With

        oConn.Open()
        Dim oTransaction As SqlClient.SqlTransaction = oConn.BeginTransaction

        oCmd.Transaction = oTransaction
        oParamCmd.Transaction = oTransaction
        Try
            oCmd.ExecuteNonQuery()
            oParamCmd.ExecuteNonQuery()
            oTransaction.Commit()
        Catch ex As Exception
            oTransaction.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            oTransaction.Dispose()
            oTransaction = Nothing
            oConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a posted fm_hdbebas row is linked through buktirsp to the fm_hdreturbebas
    ''' header for _noTransaksi.
    ''' </summary>
    Private Function fBebasExists() As Boolean
        Dim sSQL As String = "Select a.noresep from fm_hdbebas a Inner Join fm_hdreturbebas b On a.noresep = b.buktirsp where a.posting = 1 and b.nobukti = @nobukti"
        Dim oConn As New SqlConnection(Common.HisConfiguration.ConnectionString)
        Dim oCmd As New SqlCommand(sSQL, oConn)
        fBebasExists = False
        oConn.Open()
        oCmd.Parameters.Add("@nobukti", Me._noTransaksi.Value)
        Dim oReturn As SqlDataReader = oCmd.ExecuteReader(Data.CommandBehavior.CloseConnection)
        fBebasExists = oReturn.Read
        oReturn.Close()
    End Function

    ''' <summary>
    ''' Posts a Pemakaian document. Instead of an existence check, it reads the document's detail
    ''' rows and checks the stock balance of each one before the update and history procedures run
    ''' in a transaction.
    ''' </summary>
    Private Sub postingPemakaianBarang()
        Dim oTransaction As SqlClient.SqlTransaction
        Dim oConn As New SqlConnection(Common.HisConfiguration.ConnectionString)
        Dim oCmd, oCmdDt As New SqlCommand
        Dim oSQLe, oSQLe1 As New StringBuilder
        Dim oParamCmd As New SqlCommand
        oSQLe.Append("spfm_History_UpdatePemakaianPosting")
        oSQLe1.Append("spfm_History_Pemakaian_InsertHistory")

        With oCmd
            .CommandText = oSQLe.ToString
            .CommandType = Data.CommandType.StoredProcedure
            .Connection = oConn
            ' Unlike the return routines, these procedures take the key as @snopakai, still as
            ' Char(15) from _noTransaksi.
            .Parameters.Add(New Data.SqlClient.SqlParameter("@snopakai", Data.SqlDbType.Char, 15, Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", Data.DataRowVersion.Proposed, Me._noTransaksi))
        End With
        With oParamCmd
            .CommandText = oSQLe1.ToString
            .CommandType = Data.CommandType.StoredProcedure
            .Connection = oConn
            .Parameters.Add(New Data.SqlClient.SqlParameter("@snopakai", Data.SqlDbType.Char, 15, Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", Data.DataRowVersion.Proposed, Me._noTransaksi))
        End With

        With oCmdDt
            .CommandText = "spfm_History_SelectDtPemakaian"
            .CommandType = Data.CommandType.StoredProcedure
            .Connection = oConn
            .Parameters.Add(New SqlParameter("@snopakai", Data.SqlDbType.Char, 15, Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", Data.DataRowVersion.Proposed, Me._noTransaksi))
        End With

        oConn.Open()
        Dim oDtTableDtPakai As New DataTable("fm_dtpakai")
        Dim oDaDtPakai As New SqlDataAdapter(oCmdDt)
        ' The connection is already open, so Fill uses it and leaves it open for the balance
        ' checks and the later transaction.
        oDaDtPakai.Fill(oDtTableDtPakai)

        Dim oRowsDtPakai() As DataRow
        oRowsDtPakai = oDtTableDtPakai.Select()
        Dim nLocIdx As Integer

        If oRowsDtPakai.Length > 0 Then

            ' Counts from 1 to the row count and reads index nLocIdx - 1. It covers every detail
            ' row exactly once. With zero rows the checks are skipped and posting goes ahead
            ' directly.
            For nLocIdx = 1 To oRowsDtPakai.Length

                Dim oCmdCheckSaldoGudang As New SqlClient.SqlCommand
                Dim oDrPakai As DataRow = oRowsDtPakai(nLocIdx - 1)
                With oCmdCheckSaldoGudang
                    .CommandText = "spfm_SaldoInventoryByGdLokasi"
                    .CommandType = CommandType.StoredProcedure
                    .Connection = oConn

                    ' Item, warehouse and location codes come from the detail row as Char(10),
                    ' Char(5) and Char(5). ProcessNull.GetString converts database nulls before
                    ' they are wrapped in SqlString.
                    .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlTypes.SqlString(Common.ProcessNull.GetString(oDrPakai("kdBarang")))))
                    .Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlTypes.SqlString(Common.ProcessNull.GetString(oDrPakai("kdgudang")))))
                    .Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlTypes.SqlString(Common.ProcessNull.GetString(oDrPakai("kdlokasi")))))

                    ' oTransaction has not been started yet at this point, so the balance queries
                    ' run outside any transaction.
                    .Transaction = oTransaction
                    Dim oDaDtPakaiCheck As New SqlDataAdapter(oCmdCheckSaldoGudang)
                    Dim oDtTableDtPakaiCheck As New DataTable
                    oDaDtPakaiCheck.Fill(oDtTableDtPakaiCheck)

                    Dim nSaldo As Double = 0.0, nQtyPakai As Double = 0.0, nQtyRetur As Double = 0.0, nTotalRetur As Double = 0.0
                    ' Only the saldo column of the first returned row is used. With no row, the
                    ' balance stays 0, so any positive quantity fails the check below.
                    If oDtTableDtPakaiCheck.Rows.Count > 0 Then
                        nSaldo = Common.ProcessNull.GetDouble(oDtTableDtPakaiCheck.Rows(0)("saldo"))
                    End If

                    nQtyPakai = Common.ProcessNull.GetDouble(oDrPakai("qtypakai"))
                    Dim sDeskripsi As String = Common.ProcessNull.GetString(oDrPakai("nmdesc1"))
                    ' A strict comparison: saldo 5 with qtypakai 5 passes, while saldo 3 with
                    ' qtypakai 5 throws. Each row is compared with its balance on its own;
                    ' quantities from several rows for the same item and place are not added
                    ' together here.
                    If nSaldo < nQtyPakai Then
                        ' The connection is closed before throwing because the exception leaves
                        ' the method outside the Try/Finally that would otherwise close it.
                        oConn.Close()
                        Throw New Exception(sDeskripsi & " pada gudang dan lokasi ini hanya ada " & nSaldo & ", tidak mencukupi untuk transaksi ini")
                    End If

                End With
            Next
        End If

        ' The transaction starts only after every detail row has passed, so a stock shortage never
        ' reaches the update or history procedures.
        oTransaction = oConn.BeginTransaction

        oCmd.Transaction = oTransaction
        oParamCmd.Transaction = oTransaction
        Try
            ' Same order as the return routines: the posting update first, then the history
            ' insert, committed together or rolled back, published and rethrown.
            oCmd.ExecuteNonQuery()
            oParamCmd.ExecuteNonQuery()
            oTransaction.Commit()
        Catch ex As Exception
            oTransaction.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            oTransaction.Dispose()
            oTransaction = Nothing
            oConn.Close()
        End Try
    End Sub

End Class
End Namespace
