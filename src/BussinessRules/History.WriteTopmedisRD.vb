' Writes a summarized RD transaction for the registration `_noReg` and the `_noTransaksi` resep,
' using the caller's connection and transaction. `writeTopmedisrd` first looks for an existing RD
' header for the registration and the pmedis code from `HisConfiguration.SetVar_kdpmedisFarmasi`.
' If it finds one, it reuses that header's `buktihd` number and links the resep to it; otherwise
' it inserts a new header numbered from the class's "RD_" value. It then totals the resep detail
' rows into two amounts, splits them by the registration's kdjmbayar, and inserts a single detail
' row. Every write is bound to `trans`, so all of them commit or roll back with the caller's work.
#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Text
Imports System.Transactions
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common.lib
Imports DRAVANIX.Web

#End Region

Namespace BussinessRules
Partial Public Class History
    Inherits BRInteractionBase


#Region " Private Methods "

    ''' <summary>
    ''' `cn` must be open and `trans` must belong to it. The fields `_noReg`, `_noTransaksi`,
    ''' `_tglTransaksi`, `_kddokter` and `_updater` are read as inputs, and nothing is returned.
    ''' </summary>
    Private Sub writeTopmedisrd(ByVal cn As SqlConnection, ByVal trans As SqlTransaction)
        'insert t opmedis rd
        Dim varnobuktitopmedisrd As SqlString = Me("RD_")
        ' `SqlString.Value` throws when the value is null, so "RD_" must hold a value even on the
        ' path that later replaces this number with an existing header's `buktihd`.
        Dim nobuktird As String = varnobuktitopmedisrd.Value.Trim
        Dim kdPmedisfarmasi As New SqlString(HisConfiguration.SetVar_kdpmedisFarmasi)

        Dim commandText As New Text.StringBuilder
        Dim cmd As SqlCommand
        Dim da As SqlDataAdapter
        Dim dt As DataTable

        commandText.Append("spfm_History_SelectForTransDtRdNull_pm")
        ' This command gets `trans` in its constructor. The update and header-insert commands
        ' below are built on `cn` alone, and their `Transaction` is set just before they run.
        cmd = New SqlCommand(commandText.ToString, cn, trans)
        cmd.CommandType = CommandType.StoredProcedure
        With cmd
            ' `_noReg` is passed as it stands, with no trimming. This lookup decides whether the
            ' block below reuses an existing header or creates a new one.
            .Parameters.Add(New SqlParameter("@md_noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
            .Parameters.Add(New SqlParameter("@md_kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, kdPmedisfarmasi)) 'kd pmedis untuk resep
        End With
        dt = New DataTable("md_hdtransaksird")
        da = New SqlDataAdapter(cmd)
        ' Only row 0 of this result is read. If several headers match, the first one returned
        ' becomes the target.
        da.Fill(dt)

        If dt.Rows.Count > 0 Then ' cek transaksi Rd sudah masuk atau belum
            'Ada 
            ' Update No Bukti RD pada History Top obat DT
            nobuktird = ProcessNull.GetString(dt.Rows(0).Item("buktihd"))

            Dim cmdText As New Text.StringBuilder
            Dim cmdUpd As SqlCommand

            cmdText.Append("spfm_History_UpdateRdTransDTNoResep_pm")

            cmdUpd = New SqlCommand(cmdText.ToString, cn)
            cmdUpd.CommandType = CommandType.StoredProcedure

            With cmdUpd
                .Parameters.Add(New SqlParameter("@md_noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                .Parameters.Add(New SqlParameter("@md_nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(nobuktird)))
                ' This links the `_noTransaksi` resep to the reused header number.
                .Parameters.Add(New SqlParameter("@md_noresep", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            ' The command was created without `trans`, so it must be attached here. A command on a
            ' connection with an open local transaction fails at execute time if its `Transaction`
            ' is not set.
            cmdUpd.Transaction = trans
            cmdUpd.ExecuteNonQuery()
            cmdUpd = Nothing

        Else
            ' Not Found, create hd transaksi
            Dim cmdTextHd As New Text.StringBuilder
            Dim cmdInsHd As SqlCommand

            ' This runs only when no header matched, and the new header takes the "RD_" number
            ' read at the top.
            cmdTextHd.Append("spfm_History_InsertRdTransHD_pm")

            cmdInsHd = New SqlCommand(cmdTextHd.ToString, cn)
            cmdInsHd.CommandType = CommandType.StoredProcedure

            With cmdInsHd
                .Parameters.Add(New SqlParameter("@md_nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(nobuktird)))
                .Parameters.Add(New SqlParameter("@md_kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdPmedisfarmasi))
                .Parameters.Add(New SqlParameter("@md_noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                ' The header date comes from `_tglTransaksi`. The detail row inserted later stamps
                ' `tgltrans` with the current time instead.
                .Parameters.Add(New SqlParameter("@md_tgltrans", SqlDbType.Date, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglTransaksi.Value))
                ' The current clock is formatted as "HH:mm", for example "14:05", which is exactly
                ' five characters for the Char(5) column.
                .Parameters.Add(New SqlParameter("@md_jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Format(Now, "HH:mm"))))
                .Parameters.Add(New SqlParameter("@md_kddokter", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kddokter.Value))
                .Parameters.Add(New SqlParameter("@md_userupdate", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                .Parameters.Add(New SqlParameter("@md_userinsert", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
            End With

            ' The command is attached to `trans` just before running, for the same reason as the
            ' update branch.
            cmdInsHd.Transaction = trans
            cmdInsHd.ExecuteNonQuery()
            cmdInsHd = Nothing
        End If


        Dim commandTextDt As New Text.StringBuilder
        Dim cmdDt As SqlCommand
        Dim daDt As SqlDataAdapter
        Dim dtDt As DataTable

        Dim selisihD As Double
        Dim hargaD As Double
        Dim qtyD As Double
        Dim tDiskonD As Double
        Dim diskonD As Double
        Dim bantuanD As Double
        Dim EmBuangRD As Double
        Dim TakeHomeRD As Double
        Dim TakeHomePS As Double


        ' The `StringBuilder` can be cleared and reused safely because the first command already
        ' copied its text when it was constructed.
        commandText.Clear()
        commandText.Append("spfm_History_SelectRdTransDT_pm")

        commandTextDt.Clear()
        ' This text is prepared now but only executed after the amounts and the payer split are
        ' computed.
        commandTextDt.Append("spfm_History_InsertRdTransDT_pm")

        cmdDt = New SqlCommand(commandText.ToString, cn, trans)
        cmdDt.CommandType = CommandType.StoredProcedure
        With cmdDt
            ' The detail rows are selected by resep number only, so every line of `_noTransaksi`
            ' contributes to the totals.
            .Parameters.Add(New SqlParameter("@mdd_noresep", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        dtDt = New DataTable("md_dttransaksird")
        daDt = New SqlDataAdapter(cmdDt)
        daDt.Fill(dtDt)

        ' These accumulators start at zero, and the loop only adds to them.
        qtyD = 0
        hargaD = 0
        selisihD = 0
        diskonD = 0
        tDiskonD = 0
        EmBuangRD = 0
        TakeHomePS = 0
        bantuanD = 0

        If dtDt.Rows.Count > 0 Then

            ' The loop counter is 1-based, so each row is read at index `x - 1`.
            For x = 1 To dtDt.Rows.Count
                qtyD = DRAVANIX.Common.ProcessNull.GetDecimal(dtDt.Rows(x - 1)("qty"))
                hargaD = DRAVANIX.Common.ProcessNull.GetDecimal(dtDt.Rows(x - 1)("harga"))
                selisihD = DRAVANIX.Common.ProcessNull.GetDecimal(dtDt.Rows(x - 1)("selisih"))
                ' `diskonpc` is a percentage. For example, 10 gives a factor of 1 - 10/100 = 0.9
                ' in both sums below.
                tDiskonD = DRAVANIX.Common.ProcessNull.GetDouble(dtDt.Rows(x - 1)("diskonpc"))
                EmBuangRD = DRAVANIX.Common.ProcessNull.GetDecimal(dtDt.Rows(x - 1)("embuangr"))

                ' A row with a positive `harga` adds its `embuangr` to the `TakeHomePS` total; any
                ' other row adds it to `bantuanD`. For example, with qty 2, harga 10000, selisih
                ' 3000, diskonpc 10 and embuangr 500, `TakeHomePS` gains `pbulat(18000, 50)` + 500
                ' and `bantuanD` gains `pbulat(5400, 50)`.
                If hargaD > 0 Then
                    ' Each product is passed through `CommonFunction.pbulat` with 50 per row,
                    ' before it is summed.
                    TakeHomePS += CommonFunction.pbulat(qtyD * hargaD * (1 - tDiskonD / 100), 50) + EmBuangRD
                    bantuanD += CommonFunction.pbulat(qtyD * selisihD * (1 - tDiskonD / 100), 50)
                Else
                    TakeHomePS += CommonFunction.pbulat(qtyD * hargaD * (1 - tDiskonD / 100), 50)
                    bantuanD += CommonFunction.pbulat(qtyD * selisihD * (1 - tDiskonD / 100), 50) + EmBuangRD
                End If

                diskonD = diskonD + DRAVANIX.Common.ProcessNull.GetDecimal(dtDt.Rows(x - 1)("diskon"))

                EmBuangRD = EmBuangRD + DRAVANIX.Common.ProcessNull.GetDecimal(dtDt.Rows(x - 1)("embuangr"))
            Next

        Else
            ' When the resep has no detail rows, the method stops here. The header update or
            ' insert above has already run inside `trans`, so only rolling `trans` back undoes it.
            Throw New Exception("Maaf, Transaksi Resep Detail tidak ditemukan")
        End If

        ' `TakeHomeRD` becomes the `komptr1` amount, and `takehomepbd` (the `bantuanD` total)
        ' becomes `komptr1sl` in the insert below.
        TakeHomeRD = TakeHomePS
        ' `TakehomePasien` stays 0 throughout this method. Every subtraction and proportional
        ' share based on it below therefore has no effect.
        Dim TakehomePasien As Double = 0
        Dim takehomepbd As Double = bantuanD
        Dim tTakeHomePBD, tBantuanPBD As Decimal

        Dim VarSetupLayanan As New SetVar

        ' This configured value is sent as the detail row's `kdlayan`.
        Dim VarKdKelompok As String = VarSetupLayanan.GetValue("lynrsprd", "FM_")

        Dim flagTakeHome As Boolean = False


        Dim VarSetVar As New DRAVANIX.Common.SetVar
        Dim objReg As New DRAVANIX.BussinessRules.RawatDarurat.Registrasi
        Dim objInstansi As New Instansi

        With objReg
            .NoReg = _noReg.Value.Trim

            ' `kdjmbayar` is consulted only when this lookup returns at least one row. If it
            ' returns none, both shares stay 0.
            If .SelectForInfoReg(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                ' The trimmed payer code is compared with the configured `kdjmbayarpbd` value. A
                ' match sends the whole `TakeHomeRD` total to `tpasien`, and `tinstansi` gets 0.
                Select Case objReg.kdjmbayar.Value.Trim
                    Case VarSetVar.GetValue("kdjmbayarpbd", "RS_")
                        'semua dikelola Instansi
                        tTakeHomePBD = TakeHomeRD - TakehomePasien
                        tBantuanPBD = 0

                    Case Else
                        ' `And` evaluates both sides here, with no short-circuiting. If neither
                        ' total is positive (for example both are 0), no branch runs, and both
                        ' shares keep their default of 0.
                        If TakeHomeRD > 0 And takehomepbd = 0 Then
                            'semua dikelola pasien
                            tTakeHomePBD = takehomepbd
                            ' With `takehomepbd` at 0, this branch gives `tpasien` 0 and
                            ' `tinstansi` the full `TakeHomeRD`.
                            tBantuanPBD = TakeHomeRD - TakehomePasien

                        ElseIf TakeHomeRD = 0 And takehomepbd > 0 Then
                            'semua dikelola PBD
                            tTakeHomePBD = takehomepbd - TakehomePasien
                            ' With `TakeHomeRD` at 0, `tpasien` gets the full `takehomepbd` and
                            ' `tinstansi` gets 0.
                            tBantuanPBD = TakeHomeRD

                        ElseIf TakeHomeRD > 0 And takehomepbd > 0 Then
                            'dikelola bersama pasien--PBD
                            Dim Persen, PersenPBD As Decimal
                            Dim ttakeHome As Decimal

                            ' For example, with `TakeHomeRD` 18000 and `takehomepbd` 5000,
                            ' `ttakeHome` is 23000. Both shares of `TakehomePasien` are then
                            ' (18000/23000)×0 and (5000/23000)×0, which are 0.
                            ttakeHome = TakeHomeRD + takehomepbd
                            Persen = 0
                            PersenPBD = 0
                            Persen = (TakeHomeRD / ttakeHome) * TakehomePasien
                            PersenPBD = (takehomepbd / ttakeHome) * TakehomePasien

                            ' Following that example, `tpasien` ends at 5000 and `tinstansi` at
                            ' 18000, so the two totals are carried over unchanged.
                            tTakeHomePBD = takehomepbd - PersenPBD
                            tBantuanPBD = TakeHomeRD - Persen
                        End If
                End Select
            Else
                tTakeHomePBD = 0
                tBantuanPBD = 0
            End If
        End With

        ' These objects are disposed only on the normal path. An exception from `SelectForInfoReg`
        ' leaves the method before this point.
        objReg.Dispose()
        objInstansi.Dispose()

        objReg = Nothing
        objInstansi = Nothing
        VarSetVar = Nothing

        Dim cmdInsertDt As SqlCommand

        ' The insert reuses the procedure name prepared earlier and runs inside `trans` like every
        ' other write here.
        cmdInsertDt = New SqlCommand(commandTextDt.ToString, cn, trans)
        cmdInsertDt.CommandType = CommandType.StoredProcedure


        With cmdInsertDt

            ' `nobuktird` is either the reused header's `buktihd` or the "RD_" number of the
            ' header just inserted. In both cases the detail row joins that header.
            .Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(nobuktird)))
            .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
            ' The detail date and time are the moment of posting, not `_tglTransaksi`.
            .Parameters.Add(New SqlParameter("@tgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(Date.Now))) 'tgltrans
            .Parameters.Add(New SqlParameter("@jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Format(Now, "HH:mm")))) 'jamtrans

            .Parameters.Add(New SqlParameter("@kddokter", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kddokter)) 'kddokter
            .Parameters.Add(New SqlParameter("@kdlayan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(VarKdKelompok)))
            ' The whole resep is posted as a single line with quantity 1, so the money columns
            ' carry totals rather than unit prices.
            .Parameters.Add(New SqlParameter("@qty", SqlDbType.Decimal, 5, ParameterDirection.Input, False, 5, 0, "", DataRowVersion.Proposed, New SqlDecimal(1D)))

            ' Only the first component of each amount group is filled: `komptr1` gets
            ' `TakeHomeRD`, `komptr1sl` gets `takehomepbd`, and `komptr1bb` gets `TakehomePasien`.
            ' All other components are 0.
            .Parameters.Add(New SqlParameter("@komptr1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(TakeHomeRD)))
            .Parameters.Add(New SqlParameter("@komptr2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@komptr3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@komptr4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))

            .Parameters.Add(New SqlParameter("@komptr1sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(takehomepbd)))
            .Parameters.Add(New SqlParameter("@komptr2sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@komptr3sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@komptr4sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))

            .Parameters.Add(New SqlParameter("@dkomptr1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@dkomptr2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@dkomptr3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@dkomptr4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))

            .Parameters.Add(New SqlParameter("@komptr1bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(TakehomePasien)))
            .Parameters.Add(New SqlParameter("@komptr2bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@komptr3bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@komptr4bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))

            .Parameters.Add(New SqlParameter("@amtcito", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@amtcitosl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@amtcitobb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))

            .Parameters.Add(New SqlParameter("@amtpenyulit", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@amtpenyulitsl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
            .Parameters.Add(New SqlParameter("@amtpenyulitbb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))

            .Parameters.Add(New SqlParameter("@cito", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
            .Parameters.Add(New SqlParameter("@penyulit", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
            .Parameters.Add(New SqlParameter("@adm", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
            .Parameters.Add(New SqlParameter("@costshr", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
            ' `layanvar` is the only flag sent as true. Every other bit parameter in this insert
            ' is false.
            .Parameters.Add(New SqlParameter("@layanvar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(True))) 'isnull(rv.layanan, 0) layanvar
            .Parameters.Add(New SqlParameter("@nonaskes", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
            .Parameters.Add(New SqlParameter("@nonastek", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
            .Parameters.Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
            .Parameters.Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))

            .Parameters.Add(New SqlParameter("@notagih", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString("")))
            ' `notagih` is empty, but `tgltagih` is still given the current time rather than a
            ' null.
            .Parameters.Add(New SqlParameter("@tgltagih", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(Date.Now)))
            .Parameters.Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
            .Parameters.Add(New SqlParameter("@piutinst", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
            ' These two parameters receive the split from the payer-code block. If the
            ' registration lookup found nothing, both are 0.
            .Parameters.Add(New SqlParameter("@tpasien", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(tTakeHomePBD)))
            .Parameters.Add(New SqlParameter("@tinstansi", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(tBantuanPBD)))

            .Parameters.Add(New SqlParameter("@hasil", SqlDbType.Text, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString("")))

            ' The `_noTransaksi` value is stored as `noresep` on the detail row, which ties the
            ' summarized line back to the resep whose rows were totalled.
            .Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            .Parameters.Add(New SqlParameter("@layandiskon", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))

            .ExecuteNonQuery()
        End With
        cmdInsertDt = Nothing

    End Sub

#End Region

End Class
End Namespace
