' Records a prescription in the outpatient transaction tables, inside the caller's open connection
' and transaction. It first finds the outpatient header for the registration and the unit code
' from HisConfiguration.SetVar_kdpmedisFarmasi. If that header exists it updates it, and if not it
' inserts one. It then reads the prescription's detail lines and folds them into two totals: a
' price total and a selisih total. These totals are split into a patient share and a payer share
' according to the registration's payment type. Last, it inserts one detail row that carries both
' totals and both shares. The header step must come first, because its bukti number is the key the
' detail row is written under.
#Region " Imports "

Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Web
Imports System.Text

#End Region

Namespace BussinessRules
    Partial Public Class History
        Inherits BRInteractionBase


        ''' <summary>
        ''' Needs cn to be open and trans to be active on it. It reads the fields _noReg,
        ''' _noTransaksi, _tglTransaksi, _kddokter and _updater, which must be set before the call.
        ''' It commits nothing itself, and it throws when the prescription has no detail lines.
        ''' </summary>
        Private Sub writeTopmedisrj(ByVal cn As SqlConnection, ByVal trans As SqlTransaction)
            ' This bukti number is only the fallback for a new header. When a header already
            ' exists, its buktihd replaces this value. Either way, the final value is what the
            ' detail insert at the end is keyed by.
            Dim noBuktiHD As String = Me("RJ_").Value.Trim
            'dibuat konstan selama bisa menggunakan cara seperti ini. berbeda 
            'dengan di pasient yang berbeda untuk ruangan lain seperti VK
            Dim kdPmedisfarmasi As SqlString = HisConfiguration.SetVar_kdpmedisFarmasi
            ' This derived code is sent later as @kdpoli. The raw _noReg is what goes out as the
            ' registration number.
            Dim noReg As SqlString = strPoliReg(_noReg.Value)

            '---------------------------------- Write md_hdtransaksirj DT --------------------------------
            Dim cmdSelectRjHD As New SqlClient.SqlCommand

            Dim sqlText As New System.Text.StringBuilder
            sqlText.Append("spfm_History_SelectForTransDtNull_pm")

            With cmdSelectRjHD
                .CommandText = sqlText.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                ' A command on a connection with a pending local transaction must carry that
                ' transaction, or SqlClient throws an InvalidOperationException. So every command
                ' here is given trans.
                .Transaction = trans
                .Parameters.Add(New SqlParameter("@md_noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                .Parameters.Add(New SqlParameter("@md_kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, kdPmedisfarmasi))
            End With

            Dim adapterSelectRjHD As New SqlClient.SqlDataAdapter(cmdSelectRjHD)
            Dim dtSelectRjHD As New DataTable("md_hdtransaksirj")
            adapterSelectRjHD.Fill(dtSelectRjHD)

            ' A matching row means the header already exists, so it is reused and only stamped
            ' with the prescription number. If several rows match, only the first one is read.
            If dtSelectRjHD.Rows.Count > 0 Then
                noBuktiHD = ProcessNull.GetString(dtSelectRjHD.Rows(0)("buktihd"))
                Dim cmdUpdateRjTransHD As SqlClient.SqlCommand

                sqlText = New System.Text.StringBuilder
                sqlText.Append("spfm_History_UpdateRjTransHDNoResep_pm")

                cmdUpdateRjTransHD = New SqlClient.SqlCommand
                With cmdUpdateRjTransHD
                    .CommandText = sqlText.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    .Parameters.Add(New SqlParameter("@md_noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    ' The update targets the existing header by registration and the bukti number
                    ' just read back. It writes _noTransaksi into it as @md_noresep.
                    .Parameters.Add(New SqlParameter("@md_nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noBuktiHD))
                    .Parameters.Add(New SqlParameter("@md_noresep", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@md_kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, kdPmedisfarmasi))
                    ' Here the transaction is set after the parameters but before ExecuteNonQuery.
                    ' It must still be set before executing, for the same reason as in the select.
                    .Transaction = trans
                    .ExecuteNonQuery()
                End With
            Else
                Dim cmdInsertRjTransHD As SqlClient.SqlCommand

                sqlText = New System.Text.StringBuilder
                sqlText.Append("spfm_History_InsertRjTransHD_pm")

                cmdInsertRjTransHD = New SqlClient.SqlCommand
                With cmdInsertRjTransHD
                    .CommandText = sqlText.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    ' A new header takes the fallback bukti number read from Me("RJ_") at the
                    ' start of the method.
                    .Parameters.Add(New SqlParameter("@md_nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noBuktiHD))
                    .Parameters.Add(New SqlParameter("@md_kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdPmedisfarmasi))
                    .Parameters.Add(New SqlParameter("@md_noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    ' The header date comes from _tglTransaksi and is sent as a SQL date, so any
                    ' time part is dropped. The time is the clock at the moment of writing,
                    ' formatted as HH:mm.
                    .Parameters.Add(New SqlParameter("@md_tgltrans", SqlDbType.Date, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglTransaksi.Value))
                    .Parameters.Add(New SqlParameter("@md_jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Format(Now, "HH:mm")))
                    .Parameters.Add(New SqlParameter("@md_kddokter", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kddokter.Value))
                    ' _updater is recorded as both the inserting user and the updating user.
                    .Parameters.Add(New SqlParameter("@md_userupdate", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                    .Parameters.Add(New SqlParameter("@md_userinsert", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                    .Parameters.Add(New SqlParameter("@md_noresep", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Transaction = trans
                    .ExecuteNonQuery()
                End With

            End If

            '-------------------------------------- Write md_dttransaksirj DT ----------------------------
            Dim cmdSelectRjDT As New SqlClient.SqlCommand
            Dim cmdInsertRjDT As SqlClient.SqlCommand
            Dim komptr1, komptr1Sl As Double
            Dim KomptrSl As Double

            Dim sqlTextSelRjDT As New StringBuilder
            Dim sqlTextInsRjDT As New StringBuilder

            sqlTextSelRjDT.Append("spfm_History_SelectRjTransDT_pm")

            sqlTextInsRjDT.Append("spfm_History_InsertRjTransDT_pm")

            With cmdSelectRjDT
                .CommandText = sqlTextSelRjDT.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                .Transaction = trans
                ' Detail lines are selected by prescription number alone, not by registration or
                ' bukti number.
                .Parameters.Add(New SqlParameter("@mdd_noresep", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            Dim adapterSelectRjDT As New SqlClient.SqlDataAdapter(cmdSelectRjDT)
            Dim dtSelectRjDT As New DataTable("md_dttransaksirj")
            adapterSelectRjDT.Fill(dtSelectRjDT)

            ' These locals start at zero. dbulatHrg and dbulatSelisih grow across the loop into
            ' the two totals used for the shares.
            Dim qty As Double = 0
            Dim harga As Double = 0
            Dim selisih As Double = 0
            Dim diskon As Double = 0
            Dim diskonPc As Double = 0
            Dim embuangr As Double = 0
            Dim dbulatHrg As Double = 0
            Dim dbulatSelisih As Double = 0

            If dtSelectRjDT.Rows.Count > 0 Then

                ' The loop counts from 1 to the row count and indexes with i - 1, so each row is
                ' visited exactly once.
                For i As Integer = 1 To dtSelectRjDT.Rows.Count

                    qty = ProcessNull.GetDecimal(dtSelectRjDT.Rows(i - 1)("qty"))
                    harga = ProcessNull.GetDecimal(dtSelectRjDT.Rows(i - 1)("harga"))
                    selisih = ProcessNull.GetDecimal(dtSelectRjDT.Rows(i - 1)("selisih"))
                    diskonPc = ProcessNull.GetDouble(dtSelectRjDT.Rows(i - 1)("diskonpc"))
                    embuangr = ProcessNull.GetDecimal(dtSelectRjDT.Rows(i - 1)("embuangr"))

                    ' The sign of harga decides which total absorbs the row's embuangr. Example:
                    ' qty 2, harga 10000, selisih 1500, diskonPc 10 gives a discount factor of
                    ' 0.9. That sends 18000 to pbulat with 50 for the price total and 2700 for the
                    ' selisih total, and embuangr is added to the price total. When harga is 0,
                    ' the price term's argument is 0 and embuangr goes to the selisih total
                    ' instead.
                    If harga > 0 Then
                        ' The factor (1 - diskonPc / 100) is 1 at 0 percent and 0 at 100 percent.
                        ' It becomes negative above 100 percent, which would reduce the totals.
                        dbulatHrg = dbulatHrg + pbulat(qty * harga * (1 - (diskonPc / 100)), 50) + embuangr
                        dbulatSelisih = dbulatSelisih + pbulat(qty * selisih * (1 - (diskonPc / 100)), 50)
                    Else
                        dbulatHrg = dbulatHrg + pbulat(qty * harga * (1 - (diskonPc / 100)), 50)
                        dbulatSelisih = dbulatSelisih + pbulat(qty * selisih * (1 - (diskonPc / 100)), 50) + embuangr
                    End If

                    diskon = diskon + ProcessNull.GetDecimal(dtSelectRjDT.Rows(i - 1)("diskon"))
                    embuangr = embuangr + ProcessNull.GetDecimal(dtSelectRjDT.Rows(i - 1)("embuangr"))

                Next
            Else
                ' With no detail lines the method stops here, before any detail row is written.
                ' The header update or insert has already run on trans, so whether it stays
                ' depends on how the caller handles trans.
                Throw New Exception("Maaf, Transaksi Resep Detail tidak ditemukan")
            End If
            'Variabel komptr1Sl semua dihilangkan. Awalnya buat nyimpan insentif selisih harga obat yang tidak dicover.
            komptr1 = dbulatHrg
            ' Because this is fixed at zero, every later subtraction of komptr1Sl and every
            ' proportional term built from it comes out as zero.
            komptr1Sl = 0
            KomptrSl = dbulatSelisih

            Dim sV As New SetVar
            ' The service code sent as @kdlayan is read from the SetVar key lynrsprj in group FM_.
            Dim lynRsp As String = sV.GetValue("lynrsprj", "FM_")

            Dim tInstansi As Decimal
            Dim svRs As New SetVar
            ' Both shares are Decimal locals, so they start at 0. The Double totals are converted
            ' to Decimal when assigned. Any path below that assigns nothing, such as both totals
            ' being zero or negative, leaves both shares at 0.
            Dim costShare As Decimal

            Dim disCito As Boolean = False
            Dim reg As New Registrasi
            Dim ins As New Instansi
            With reg
                .noreg = _noReg.Value.Trim

                ' The registration is looked up by the trimmed _noReg. If no row is found, both
                ' shares stay 0, but the detail row is still inserted with the full totals.
                If .SelectForInfoReg(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    ' When the payment type equals the configured kdjmbayarpbd value, the whole
                    ' price total becomes the patient share and the payer gets 0. In this branch
                    ' the selisih total is counted in neither share.
                    If .KdJmBayar.Value.Trim = svRs.GetValue("kdjmbayarpbd", "RS_") Then
                        costShare = komptr1 - komptr1Sl
                        tInstansi = 0
                    Else
                        ' For other payment types, the price total goes to the payer share and the
                        ' selisih total goes to the patient share. Each branch below covers one
                        ' sign combination of the two totals.
                        If (komptr1 > 0 And KomptrSl = 0) Then
                            costShare = KomptrSl
                            tInstansi = komptr1 - komptr1Sl
                        ElseIf komptr1 = 0 And KomptrSl > 0 Then
                            costShare = KomptrSl - komptr1Sl
                            tInstansi = komptr1
                        ElseIf komptr1 > 0 And KomptrSl > 0 Then
                            Dim hasil As Decimal = 0
                            Dim ods As Decimal = 0
                            Dim mds As Decimal = 0
                            hasil = komptr1 + KomptrSl
                            ods = (komptr1 / hasil) * komptr1Sl
                            mds = (KomptrSl / hasil) * komptr1Sl
                            costShare = KomptrSl - mds
                            tInstansi = komptr1 - ods
                        End If
                    End If

                Else
                    costShare = 0
                    tInstansi = 0
                End If
                ' These objects are released inside the With block. The block keeps its own
                ' reference to reg, so clearing the variable does not affect statements that still
                ' use the block.
                .Dispose()
                reg = Nothing
                ins.Dispose()
                ins = Nothing
                svRs = Nothing
            End With

            '----------------------------------- Write DT -----------------------
            cmdInsertRjDT = New SqlClient.SqlCommand
            ' The whole prescription is written as one detail row with qty 1. It carries the
            ' summed totals rather than one row per drug line.
            With cmdInsertRjDT
                .CommandText = sqlTextInsRjDT.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                .Transaction = trans
                ' Using the same bukti number as the header ties this detail row to the header
                ' found or inserted above.
                .Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noBuktiHD))
                .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                ' The detail date is the current clock, not _tglTransaksi, so it can differ from
                ' the header date written earlier.
                .Parameters.Add(New SqlParameter("@tgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, DateTime.Now))
                .Parameters.Add(New SqlParameter("@jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Format(Now, "HH:mm")))
                ' The configured unit code from the start of the method is reused here as the
                ' serving room.
                .Parameters.Add(New SqlParameter("@kdruanglayan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdPmedisfarmasi))
                .Parameters.Add(New SqlParameter("@kdpoli", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noReg))
                .Parameters.Add(New SqlParameter("@kddokter", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kddokter))
                .Parameters.Add(New SqlParameter("@kdlayan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, lynRsp))
                .Parameters.Add(New SqlParameter("@qty", SqlDbType.Decimal, 5, ParameterDirection.Input, False, 5, 0, "", DataRowVersion.Proposed, 1))
                ' The price total goes in komptr1 and the selisih total in komptr1sl, while
                ' komptr1bb receives komptr1Sl, which is zero. Every other component, discount,
                ' cito and penyulit amount is sent as 0.
                .Parameters.Add(New SqlParameter("@komptr1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, komptr1))
                .Parameters.Add(New SqlParameter("@komptr2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@komptr3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@komptr4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@komptr1sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, KomptrSl))
                .Parameters.Add(New SqlParameter("@komptr2sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@komptr3sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@komptr4sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@dkomptr1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@dkomptr2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@dkomptr3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@dkomptr4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@komptr1bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, komptr1Sl))
                .Parameters.Add(New SqlParameter("@komptr2bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@komptr3bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@komptr4bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@amtcito", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@amtcitosl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@amtcitobb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@amtpenyulit", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@amtpenyulitsl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                .Parameters.Add(New SqlParameter("@amtpenyulitbb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, 0))
                ' All flags are sent as False except layanvar, which is True.
                .Parameters.Add(New SqlParameter("@cito", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, False))
                .Parameters.Add(New SqlParameter("@penyulit", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, False))
                .Parameters.Add(New SqlParameter("@adm", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, False))
                .Parameters.Add(New SqlParameter("@costshr", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, False))
                .Parameters.Add(New SqlParameter("@layanvar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, True))
                .Parameters.Add(New SqlParameter("@nonaskes", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, False))
                .Parameters.Add(New SqlParameter("@nonastek", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, False))
                .Parameters.Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, False))
                .Parameters.Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, False))
                ' The billing number is left empty, while the billing date is set to the current
                ' clock.
                .Parameters.Add(New SqlParameter("@notagih", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ""))
                .Parameters.Add(New SqlParameter("@tgltagih", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, DateTime.Now))
                .Parameters.Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                .Parameters.Add(New SqlParameter("@piutinst", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, False))
                .Parameters.Add(New SqlParameter("@kdcharge", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ""))
                ' costShare is sent as the patient share and tInstansi as the payer share.
                .Parameters.Add(New SqlParameter("@tpasien", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, costShare))
                .Parameters.Add(New SqlParameter("@tinstansi", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, tInstansi))
                ' The result text and photo number are sent as empty strings.
                .Parameters.Add(New SqlParameter("@hasil", SqlDbType.Text, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ""))
                .Parameters.Add(New SqlParameter("@nofoto", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ""))
                .ExecuteNonQuery()
            End With
            '---------- write DT ----------
        End Sub

    End Class
End Namespace
