' Records a pharmacy charge for an inpatient registration inside the caller's open SQL
' transaction. It writes one header row and one summed detail row through stored procedures.
' writeToPnjMedisRI takes one of two paths on _tambahan: when it is False the voucher number comes
' from Me("RI_"), otherwise a new date-prefixed number is built from the highest existing one for
' the transaction date. Both paths then insert the header, load the prescription lines matching
' _noTransaksi and _nomorfm, fold them into dblBruto and dblNetto1, and split the amount between
' patient and institution from the patient's payment setup. They finish by inserting a single
' quantity-one detail row carrying those figures. Every command shares cn and trans, so nothing
' persists until the caller commits, and a thrown exception leaves the rollback decision to the
' caller.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.Web

Namespace BussinessRules
    Partial Public Class History
        Inherits BRInteractionBase

        ''' <summary>
        ''' Must be called with cn already open and trans begun on it, because every command below
        ''' is bound to both. The fields _tambahan, _noReg, _tglTransaksi, _kddokter, _updater,
        ''' _noTransaksi and _nomorfm must be set beforehand, since they feed the parameters
        ''' directly. Nothing is returned: the effect is the rows written, and any SQL error or the
        ''' missing-detail exception propagates out of this method unhandled.
        ''' </summary>
        Private Sub writeToPnjMedisRI(ByVal cn As SqlConnection, ByVal trans As SqlTransaction)
            ' False keeps the voucher number already held in Me("RI_"). True falls to the Else
            ' branch, which numbers a fresh voucher and also uses a different rule for splitting
            ' the amount between patient and institution.
            If _tambahan.Value = False Then
                Dim sqlDA As SqlDataAdapter
                ' The value is trimmed before use, and this one number goes to both the header
                ' insert and the detail insert, which is what ties the two rows together.
                Dim _nobukti As String = Me("RI_").Value.Trim
                Dim _kdRuang As String
                Dim _kdKelas As String
                ' The same configured code is sent as the header's @md_kdpmedis and later as the
                ' detail row's @kdruanglayan, so both rows carry the same value.
                Dim _md_kdpmedis As New SqlString(HisConfiguration.SetVar_kdpmedisFarmasi)

                Dim _nobukti_detail As New StringBuilder

                With _nobukti_detail
                    .Append("spfm_History_InsertRiTransHD_pm")
                End With
                Dim cmdToExecute As SqlCommand = New SqlCommand
                ' The StringBuilder holds nothing but the stored procedure name.
                ' CommandType.StoredProcedure makes SqlClient call that procedure by name with the
                ' parameters attached, rather than running text.
                cmdToExecute.CommandText = _nobukti_detail.ToString
                cmdToExecute.CommandType = CommandType.StoredProcedure

                cmdToExecute.Connection = cn
                With cmdToExecute.Parameters
                    ' The overload used throughout is name, type, size, direction, nullable flag,
                    ' precision, scale, source column, row version and value. Source column and
                    ' row version only matter when a DataAdapter updates rows, so with
                    ' ExecuteNonQuery only the type, size and value reach the server.
                    .Add(New SqlParameter("@md_nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(_nobukti)))
                    .Add(New SqlParameter("@md_kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _md_kdpmedis))
                    .Add(New SqlParameter("@md_noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    ' The header takes the transaction date as SqlDbType.Date, which carries no
                    ' time of day; the clock time travels separately in @md_jamtrans.
                    .Add(New SqlParameter("@md_tgltrans", SqlDbType.Date, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglTransaksi.Value))
                    ' Format(Now, "HH:mm") gives a 24-hour, five-character time such as 14:05,
                    ' matching the Char(5) size. It comes from the machine running this code at
                    ' the moment of the call, not from _tglTransaksi.
                    .Add(New SqlParameter("@md_jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Format(Now, "HH:mm"))))
                    ' The nullable flag on the doctor and user parameters is metadata only; the
                    ' value actually sent is whatever the fields hold at call time.
                    .Add(New SqlParameter("@md_kddokter", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kddokter.Value))
                    .Add(New SqlParameter("@md_userupdate", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                    .Add(New SqlParameter("@md_userinsert", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                End With
                ' Assigning trans is required, because SqlClient refuses to execute a command on a
                ' connection with a pending local transaction unless the command is enlisted in
                ' it. It also keeps this insert inside the caller's unit of work.
                cmdToExecute.Transaction = trans
                ' The header goes in before the detail lines are read. If anything later throws,
                ' this row is undone only if the caller rolls trans back.
                cmdToExecute.ExecuteNonQuery()
                cmdToExecute = Nothing

                ''hitung total biaya agar jumlah bayar pasien dan asuransi tidak over
                Dim _nobukti_dtl As New StringBuilder

                ' Two procedure names are prepared here: _nobukti_dtl reads the prescription lines
                ' now, and sSQL_InsertDT writes the summed detail row at the end.
                Dim sSQL_InsertDT As New StringBuilder
                With _nobukti_dtl
                    .Append("spfm_History_SelectRiTransDT_pm")
                End With
                With sSQL_InsertDT
                    .Append("spfm_History_InsertRiTransDT_pm")
                End With

                Dim cmd As SqlCommand = New SqlCommand
                With cmd
                    .CommandText = _nobukti_dtl.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    .Transaction = trans
                    ' The lines are selected by _noTransaksi and _nomorfm. The command runs inside
                    ' the same transaction, so rows already written on trans are visible to it.
                    .Parameters.Add(New SqlParameter("@mdd_noresep", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@mdd_nomorfm", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _nomorfm))
                End With
                Dim dtdetail As New DataTable("md_dttransaksi")
                sqlDA = New SqlDataAdapter(cmd)
                ' Fill leaves cn open afterwards, because the connection was already open when
                ' Fill was called; the later commands depend on that.
                sqlDA.Fill(dtdetail)

                Dim dblQty As Double = 0
                Dim dblHarga As Double = 0
                Dim dblSelisih As Double = 0
                Dim dblDiskon As Double = 0
                Dim dblSelisihDiskon As Double
                Dim dblDiskonPC As Double = 0
                Dim embuangr As Double = 0
                Dim dblTOTAL As Decimal
                Dim dblNetto As Double

                ' These are running sums over all lines. dblHARGA_Grid gathers qty × harga and
                ' dblNetto_Grid gathers qty × selisih, each reduced by the line's percentage
                ' discount. Each line amount passes through CommonFunction.pbulat with 50 before
                ' it is added.
                Dim dblHARGA_Grid As Double = 0
                Dim dblNetto_Grid As Double = 0
                ' An empty result is treated as an error, so a detail row is never written for a
                ' prescription without lines.
                If dtdetail.Rows.Count > 0 Then
                    ' The counter runs from 1 to Count and rows are read at i - 1, so each row is
                    ' visited once, starting at index 0.
                    For i As Integer = 1 To dtdetail.Rows.Count
                        dblQty = ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("qty"))
                        dblHarga = ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("harga"))
                        dblSelisih = ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("selisih"))
                        ' diskonpc is read as a percentage. A value of 10 becomes the factor 1 -
                        ' 10/100 = 0.9, applied to both products below.
                        dblDiskonPC = ProcessNull.GetDouble(dtdetail.Rows(i - 1)("diskonpc"))
                        embuangr = ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("embuangr"))
                        ' The line's embuangr is added to exactly one sum: to dblHARGA_Grid when
                        ' harga is positive, otherwise to dblNetto_Grid. Example: qty 2, harga
                        ' 10000, selisih 0, diskonpc 10 and embuangr 500 add pbulat(18000, 50) +
                        ' 500 to dblHARGA_Grid and pbulat(0, 50) to dblNetto_Grid.
                        If dblHarga > 0 Then
                            dblHARGA_Grid = dblHARGA_Grid + CommonFunction.pbulat(CDbl((dblQty * dblHarga) * (1 - (dblDiskonPC / 100))), 50) + embuangr
                            dblNetto_Grid = dblNetto_Grid + CommonFunction.pbulat(CDbl((dblQty * dblSelisih) * (1 - (dblDiskonPC / 100))), 50)
                        Else
                            ' With harga at 0 the first product is 0 × qty × factor = 0. Such a
                            ' line therefore contributes through selisih and its embuangr, both of
                            ' which land in dblNetto_Grid.
                            dblHARGA_Grid = dblHARGA_Grid + CommonFunction.pbulat(CDbl((dblQty * dblHarga) * (1 - (dblDiskonPC / 100))), 50)
                            dblNetto_Grid = dblNetto_Grid + CommonFunction.pbulat(CDbl((dblQty * dblSelisih) * (1 - (dblDiskonPC / 100))), 50) + embuangr
                        End If
                        dblDiskon = dblDiskon + ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("diskon"))
                        embuangr = embuangr + ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("embuangr"))
                    Next
                Else
                    ' This is thrown after the header insert, inside the caller's transaction. The
                    ' message reports that the prescription detail was not found.
                    Throw New Exception("Maaf, Transaksi Resep Detail tidak ditemukan")
                End If

                ' dblDiskons starts at 0 and is not changed later in this branch. Every "minus
                ' dblDiskons" below therefore leaves its amount as it is, and @komptr1bb is sent
                ' as 0.
                Dim dblBruto As Double = dblHARGA_Grid
                Dim dblDiskons As Double = 0
                Dim dblNetto1 As Double = dblNetto_Grid
                Dim dblTotBayar As Decimal
                ' The service code for the detail row comes from the application setting lynrspri
                ' for HisConfiguration.AppId. The Else branch reads kdlayanfmtbh instead.
                Dim strNOLYN As String = Methods.GetSettingParameter("lynrspri", HisConfiguration.AppId)

                Dim IsLakaLantas As Boolean = False

                ' These lookup objects are created here and disposed right after the split. In
                ' this branch the Instansi object is never queried.
                Dim varSetV As New SetVar
                Dim mapPasien As New ResepRI
                Dim mapInstansi As New Instansi

                ' The registration is looked up by the trimmed _noReg. KdJmBayar, KdRuang and
                ' KdKelas are read only when that lookup returned at least one row.
                If mapPasien.GetPatientRIDataByNoregAll(_noReg.Value.Trim).Rows.Count > 0 Then
                    ' When the patient's payment type equals the configured kdjmbayarpbd value,
                    ' the patient is charged the whole of dblBruto and the institution nothing.
                    If mapPasien.KdJmBayar.Value.Trim = varSetV.GetValue("kdjmbayarpbd", "RS_") Then
                        dblTOTAL = CDec(dblBruto - dblDiskons)
                        dblTotBayar = 0
                    Else
                        ' Otherwise the split depends on which sums are positive. If only dblBruto
                        ' is positive, the patient gets dblNetto1 (0) and the institution gets
                        ' dblBruto. If only dblNetto1 is positive, the patient gets dblNetto1 and
                        ' the institution dblBruto (0). If no case matches, for example both sums
                        ' are 0, dblTOTAL and dblTotBayar keep their default of 0.
                        If dblBruto > 0 And dblNetto1 = 0 Then
                            dblTOTAL = CDec(dblNetto1)
                            dblTotBayar = CDec(dblBruto - dblDiskons)
                        ElseIf dblBruto = 0 And dblNetto1 > 0 Then
                            dblTOTAL = CDec(dblNetto1 - dblDiskons)
                            dblTotBayar = CDec(dblBruto)
                        ElseIf dblBruto > 0 And dblNetto1 > 0 Then
                            ' When both sums are positive, dblDiskons is divided between them in
                            ' proportion, and dblTotalBB cannot be 0 here. Example: dblBruto
                            ' 30000, dblNetto1 10000 and dblDiskons 4000 give kalibruto 3000 and
                            ' kalinetto 1000, so the patient pays 9000 and the institution 27000.
                            ' With dblDiskons at 0 both shares are 0.
                            Dim dblTotalBB As Decimal = CDec(dblBruto + dblNetto1)
                            Dim kalibruto As Decimal = 0
                            Dim kalinetto As Decimal = 0

                            kalibruto = CDec((dblBruto / CDbl(dblTotalBB)) * dblDiskons)
                            kalinetto = CDec((dblNetto1 / CDbl(dblTotalBB)) * dblDiskons)

                            dblTOTAL = CDec(dblNetto1 - kalinetto)
                            dblTotBayar = CDec(dblBruto - kalibruto)
                        End If
                    End If

                    ' Room and class are copied into locals before mapPasien is disposed, because
                    ' the detail insert still needs them afterwards.
                    _kdRuang = mapPasien.KdRuang.Value.Trim
                    _kdKelas = mapPasien.KdKelas.Value.Trim
                Else
                    ' When the registration is not found, both amounts are 0 and room and class
                    ' are sent as empty strings, but the detail row is still inserted.
                    dblTOTAL = 0
                    dblTotBayar = 0
                    _kdRuang = String.Empty
                    _kdKelas = String.Empty
                End If

                ' Disposal happens only after every needed property has been copied out of
                ' mapPasien.
                mapPasien.Dispose()
                mapPasien = Nothing

                mapInstansi.Dispose()
                mapInstansi = Nothing

                varSetV = Nothing

                ' This writes the single summed detail row. @qty is fixed at 1, so the money
                ' parameters carry the whole amount.
                Dim cmd2 As SqlCommand = New SqlCommand
                With cmd2
                    .CommandText = sSQL_InsertDT.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    .Transaction = trans
                    ' The voucher number matches the header's, which links the detail row to it.
                    .Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(_nobukti)))
                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    ' Here the transaction date goes out as DateTime (precision 23, scale 3), not
                    ' as Date as in the header, so any time part the value holds is kept.
                    .Parameters.Add(New SqlParameter("@tgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(CType(_tglTransaksi, Date))))
                    .Parameters.Add(New SqlParameter("@jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Format(Now, "HH:mm"))))
                    ' This is the same configured code that was sent as @md_kdpmedis in the
                    ' header.
                    .Parameters.Add(New SqlParameter("@kdruanglayan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _md_kdpmedis))
                    ' Room and class come from the patient lookup, or are empty strings when the
                    ' registration was not found.
                    .Parameters.Add(New SqlParameter("@kdruangrawat", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdRuang))
                    .Parameters.Add(New SqlParameter("@kddokter", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kddokter))
                    ' strNOLYN, the lynrspri setting read earlier, is the service code for this
                    ' branch.
                    .Parameters.Add(New SqlParameter("@kdlayan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(strNOLYN)))
                    .Parameters.Add(New SqlParameter("@kdkelas", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(_kdKelas)))
                    .Parameters.Add(New SqlParameter("@qty", SqlDbType.Decimal, 5, ParameterDirection.Input, False, 5, 0, "", DataRowVersion.Proposed, New SqlDecimal(1D)))
                    ' Only the first component of each group carries a value: komptr1 gets
                    ' dblBruto, komptr1sl gets dblNetto1 and komptr1bb gets dblDiskons. The other
                    ' components, the dkomptr group and the cito and penyulit amounts are all sent
                    ' as 0.
                    .Parameters.Add(New SqlParameter("@komptr1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(dblBruto)))
                    .Parameters.Add(New SqlParameter("@komptr2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr1sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(dblNetto1)))
                    .Parameters.Add(New SqlParameter("@komptr2sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr3sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr4sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@dkomptr1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@dkomptr2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@dkomptr3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@dkomptr4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr1bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(dblDiskons)))
                    .Parameters.Add(New SqlParameter("@komptr2bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr3bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr4bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtcito", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtcitosl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtcitobb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtpenyulit", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtpenyulitsl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtpenyulitbb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    ' Of all the bit flags on this row, only @layanvar is True; every other flag
                    ' is False.
                    .Parameters.Add(New SqlParameter("@cito", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@penyulit", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@adm", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@costshr", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@layanvar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(True)))
                    .Parameters.Add(New SqlParameter("@nonaskes", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@nonastek", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@notagih", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString("")))
                    ' @tgltagih is the current clock time, not _tglTransaksi, and @notagih above
                    ' is sent as an empty string.
                    .Parameters.Add(New SqlParameter("@tgltagih", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(Date.Now)))
                    .Parameters.Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                    .Parameters.Add(New SqlParameter("@piutinst", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@kdcharge", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString("")))
                    ' @tpasien takes dblTOTAL and @tinstansi takes dblTotBayar, the two sides of
                    ' the split worked out above.
                    .Parameters.Add(New SqlParameter("@tpasien", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(dblTOTAL)))
                    .Parameters.Add(New SqlParameter("@tinstansi", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(dblTotBayar)))
                    .Parameters.Add(New SqlParameter("@hasil", SqlDbType.Text, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString("")))
                    .Parameters.Add(New SqlParameter("@nofoto", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString("")))
                    ' The detail row records the prescription number and nomorfm, the same keys
                    ' that selected the lines summed into it.
                    .Parameters.Add(New SqlParameter("@nobuktipnj", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@nomorfm", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _nomorfm))
                    .ExecuteNonQuery()

                End With
                cmd2 = Nothing

            Else
                ' Finds the highest existing voucher number for the transaction date so the daily
                ' sequence can continue from it.
                Dim no_bukti_dtl As New StringBuilder

                With no_bukti_dtl
                    .Append("spfm_History_SelectMaxNobuktimd_hdtransaksiri")
                End With
                Dim cmd As SqlCommand = New SqlCommand
                With cmd
                    .CommandText = no_bukti_dtl.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    .Transaction = trans
                    ' Only the date is passed. The query runs inside trans, so a voucher already
                    ' inserted on this transaction counts toward the maximum.
                    .Parameters.Add(New SqlParameter("@tgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglTransaksi))
                End With
                Dim dtResult1 As New DataTable("md_hdtransaksi")
                Dim sqlDA1 As SqlDataAdapter
                sqlDA1 = New SqlDataAdapter(cmd)
                sqlDA1.Fill(dtResult1)
                Dim iRow As Integer = dtResult1.Rows.Count
                Dim _nobukti As String
                ' Voucher numbers are yyMMdd of _tglTransaksi followed by a four-digit counter.
                ' Example: a stored maximum whose first six characters match the date and that
                ' ends in 0041 yields the same prefix followed by 0042. The "0###" format pads the
                ' counter, so 1 becomes 0001.
                If dtResult1.Rows.Count > 0 Then
                    Dim strNoBukti As String = ProcessNull.GetString(dtResult1.Rows(0)("nobukti")).Trim
                    ' The counter restarts at 0001 when no row comes back, when the value is empty
                    ' after trimming, or when the maximum belongs to a different day.
                    If Len(strNoBukti) > 0 Then
                        If Left(strNoBukti, 6) = Format(_tglTransaksi.Value, "yyMMdd") Then
                            ' CInt throws if the last four characters are not numeric. At 9999 the
                            ' next value formats as 10000, which makes an eleven-character number
                            ' that still fits the Char(15) parameters.
                            _nobukti = Format(_tglTransaksi.Value, "yyMMdd") & Format(CInt(Right(strNoBukti, 4)) + 1, "0###")
                        Else
                            _nobukti = Format(_tglTransaksi.Value, "yyMMdd") & Format(1, "0###")
                        End If
                    Else
                        _nobukti = Format(_tglTransaksi.Value, "yyMMdd") & Format(1, "0###")
                    End If
                Else
                    _nobukti = Format(_tglTransaksi.Value, "yyMMdd") & Format(1, "0###")
                End If

                ' From here the header insert is built exactly as in the first branch, but with
                ' the generated number.
                Dim _md_kdpmedis As New SqlString(HisConfiguration.SetVar_kdpmedisFarmasi)
                Dim _kdRuang As String
                Dim _kdKelas As String

                Dim _nobukti_detail As New StringBuilder

                With _nobukti_detail
                    .Append("spfm_History_InsertRiTransHD_pm")
                End With
                Dim cmdToExecute As SqlCommand = New SqlCommand
                cmdToExecute.CommandText = _nobukti_detail.ToString
                cmdToExecute.CommandType = CommandType.StoredProcedure

                cmdToExecute.Connection = cn
                With cmdToExecute.Parameters
                    ' The generated number is used for both the header row and the detail row,
                    ' which links them.
                    .Add(New SqlParameter("@md_nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(_nobukti)))
                    .Add(New SqlParameter("@md_kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _md_kdpmedis))
                    .Add(New SqlParameter("@md_noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    .Add(New SqlParameter("@md_tgltrans", SqlDbType.Date, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglTransaksi))
                    .Add(New SqlParameter("@md_jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Format(Now, "HH:mm"))))
                    .Add(New SqlParameter("@md_kddokter", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kddokter.Value))
                    .Add(New SqlParameter("@md_userupdate", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                    .Add(New SqlParameter("@md_userinsert", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                End With
                cmdToExecute.Transaction = trans
                ' As in the first branch, the header is written before the lines are read and
                ' stays inside trans until the caller commits or rolls back.
                cmdToExecute.ExecuteNonQuery()
                cmdToExecute = Nothing

                ''hitung total biaya agar jumlah bayar pasien dan asuransi tidak over
                Dim sSQL_InsertDT As New StringBuilder
                ' sSQLTotalBayar names the procedure that reads the lines, and sSQL_InsertDT names
                ' the one that writes the summed row at the end.
                Dim sSQLTotalBayar As New StringBuilder
                With sSQLTotalBayar
                    .Append("spfm_History_SelectRiTransDT_pm")
                End With
                With sSQL_InsertDT
                    .Append("spfm_History_InsertRiTransDT_pm")
                End With
                Dim cmdDetail As SqlCommand = New SqlCommand
                With cmdDetail
                    .CommandText = sSQLTotalBayar.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    .Transaction = trans
                    ' The lines are selected by the same keys, _noTransaksi and _nomorfm, as in
                    ' the first branch.
                    .Parameters.Add(New SqlParameter("@mdd_noresep", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@mdd_nomorfm", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _nomorfm))
                End With
                Dim dtdetail As New DataTable("md_dttransaksi")
                Dim sqlDA As SqlDataAdapter
                sqlDA = New SqlDataAdapter(cmdDetail)
                sqlDA.Fill(dtdetail)


                Dim dblQty As Double = 0
                Dim dblHarga As Double = 0
                Dim dblSelisih As Double = 0
                Dim dblDiskon As Double = 0
                Dim dblSelisihDiskon As Double
                Dim dblDiskonPC As Double = 0
                Dim embuangr As Double = 0
                Dim dblTOTAL As Decimal
                Dim dblNetto As Double

                Dim dblHARGA_Grid As Double = 0
                Dim dblNetto_Grid As Double = 0
                ' This summing loop matches the first branch line for line, so any change to the
                ' line formula has to be made in both places.
                If dtdetail.Rows.Count > 0 Then
                    For i As Integer = 1 To dtdetail.Rows.Count
                        dblQty = ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("qty"))
                        dblHarga = ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("harga"))
                        dblSelisih = ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("selisih"))
                        dblDiskonPC = ProcessNull.GetDouble(dtdetail.Rows(i - 1)("diskonpc"))
                        embuangr = ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("embuangr"))
                        If dblHarga > 0 Then
                            dblHARGA_Grid = dblHARGA_Grid + CommonFunction.pbulat(CDbl((dblQty * dblHarga) * (1 - (dblDiskonPC / 100))), 50) + embuangr
                            dblNetto_Grid = dblNetto_Grid + CommonFunction.pbulat(CDbl((dblQty * dblSelisih) * (1 - (dblDiskonPC / 100))), 50)
                        Else
                            dblHARGA_Grid = dblHARGA_Grid + CommonFunction.pbulat(CDbl((dblQty * dblHarga) * (1 - (dblDiskonPC / 100))), 50)
                            dblNetto_Grid = dblNetto_Grid + CommonFunction.pbulat(CDbl((dblQty * dblSelisih) * (1 - (dblDiskonPC / 100))), 50) + embuangr
                        End If
                        dblDiskon = dblDiskon + ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("diskon"))
                        embuangr = embuangr + ProcessNull.GetDecimal(dtdetail.Rows(i - 1)("embuangr"))
                    Next
                Else
                    ' This is thrown after the header insert, inside the caller's transaction.
                    Throw New Exception("Maaf, Transaksi Resep Detail tidak ditemukan")
                End If

                ' dblDiskons is again 0, so subtracting it leaves dblBruto unchanged.
                Dim dblBruto As Double = dblHARGA_Grid
                Dim dblDiskons As Double = 0
                Dim dblNetto1 As Double = dblNetto_Grid
                Dim dblTotBayar As Decimal
                ' The service code for this branch comes from the kdlayanfmtbh setting, not from
                ' lynrspri.
                Dim strLANTAS As String = Methods.GetSettingParameter("kdlayanfmtbh", HisConfiguration.AppId)
                Dim IsLakaLantas As Boolean = False

                Dim varSetV As New SetVar
                Dim mapPasien As New ResepRI
                Dim mapInstansi As New Instansi

                If mapPasien.GetPatientRIDataByNoregAll(_noReg.Value.Trim).Rows.Count > 0 Then
                    ' The kdjmbayarpbd payment type again puts the whole of dblBruto on the
                    ' patient and nothing on the institution.
                    If mapPasien.KdJmBayar.Value.Trim = varSetV.GetValue("kdjmbayarpbd", "RS_") Then
                        dblTOTAL = CDec(dblBruto - dblDiskons)
                        dblTotBayar = 0
                    Else
                        ' Any other payment type looks up the patient's company by using
                        ' KdPerusahaan as the Instansi key.
                        mapInstansi.Kdinstansi = mapPasien.KdPerusahaan.Value.Trim
                        ' If no current institution record is found, the patient is charged
                        ' dblBruto in full and the institution nothing.
                        If mapInstansi.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            ' When the institution type equals the plafon setting, the patient
                            ' pays dblBruto and the institution 0. Any other type sends dblNetto1
                            ' to the patient and dblBruto to the institution, whatever the sizes
                            ' of the two sums; the positive-sum cases of the first branch are not
                            ' used here.
                            If mapInstansi.Tipetr.Value.Trim = varSetV.GetValue("plafon", "RS_").Trim Then
                                dblTOTAL = CDec(dblBruto - dblDiskons)
                                dblTotBayar = 0
                            Else
                                dblTOTAL = CDec(dblNetto1)
                                dblTotBayar = CDec(dblBruto - dblDiskons)
                            End If
                        Else
                            'plafon (flat / rate / pasien)
                            dblTOTAL = CDec(dblBruto - dblDiskons)
                            dblTotBayar = 0
                        End If
                    End If

                    ' Room and class are copied out before the lookup objects are disposed.
                    _kdRuang = mapPasien.KdRuang.Value.Trim
                    _kdKelas = mapPasien.KdKelas.Value.Trim
                Else
                    ' When the registration is not found, both amounts are 0 and room and class
                    ' are empty, but the detail row is still written.
                    dblTOTAL = 0
                    dblTotBayar = 0
                    _kdRuang = String.Empty
                    _kdKelas = String.Empty
                End If

                mapPasien.Dispose()
                mapPasien = Nothing

                mapInstansi.Dispose()
                mapInstansi = Nothing

                varSetV = Nothing

                ' This detail insert has the same shape as the first branch's. Only @nobukti, the
                ' generated number, and @kdlayan, strLANTAS, come from different sources.
                Dim cmd2 As SqlCommand = New SqlCommand
                With cmd2
                    .CommandText = sSQL_InsertDT.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    .Transaction = trans
                    .Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(_nobukti)))
                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    .Parameters.Add(New SqlParameter("@tgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(CType(_tglTransaksi, Date))))
                    .Parameters.Add(New SqlParameter("@jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Format(Now, "HH:mm"))))
                    .Parameters.Add(New SqlParameter("@kdruanglayan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _md_kdpmedis))
                    .Parameters.Add(New SqlParameter("@kdruangrawat", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdRuang))
                    .Parameters.Add(New SqlParameter("@kddokter", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kddokter))
                    ' strLANTAS carries the kdlayanfmtbh setting read earlier.
                    .Parameters.Add(New SqlParameter("@kdlayan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(strLANTAS)))
                    .Parameters.Add(New SqlParameter("@kdkelas", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(_kdKelas)))
                    .Parameters.Add(New SqlParameter("@qty", SqlDbType.Decimal, 5, ParameterDirection.Input, False, 5, 0, "", DataRowVersion.Proposed, New SqlDecimal(1D)))
                    ' As before, only komptr1, komptr1sl and komptr1bb carry values; the other
                    ' components are 0.
                    .Parameters.Add(New SqlParameter("@komptr1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(dblBruto)))
                    .Parameters.Add(New SqlParameter("@komptr2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr1sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(dblNetto1)))
                    .Parameters.Add(New SqlParameter("@komptr2sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr3sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr4sl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@dkomptr1", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@dkomptr2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@dkomptr3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@dkomptr4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr1bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(dblDiskons)))
                    .Parameters.Add(New SqlParameter("@komptr2bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr3bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@komptr4bb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtcito", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtcitosl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtcitobb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtpenyulit", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtpenyulitsl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@amtpenyulitbb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(0D)))
                    .Parameters.Add(New SqlParameter("@cito", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@penyulit", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@adm", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@costshr", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@layanvar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(True)))
                    .Parameters.Add(New SqlParameter("@nonaskes", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@nonastek", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@notagih", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString("")))
                    ' @tgltagih is the current time, independent of the transaction date.
                    .Parameters.Add(New SqlParameter("@tgltagih", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(Date.Now)))
                    .Parameters.Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                    .Parameters.Add(New SqlParameter("@piutinst", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@kdcharge", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString("")))
                    ' The patient and institution amounts come from the institution-type split
                    ' above.
                    .Parameters.Add(New SqlParameter("@tpasien", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(dblTOTAL)))
                    .Parameters.Add(New SqlParameter("@tinstansi", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(dblTotBayar)))
                    .Parameters.Add(New SqlParameter("@hasil", SqlDbType.Text, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString("")))
                    .Parameters.Add(New SqlParameter("@nofoto", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString("")))
                    .Parameters.Add(New SqlParameter("@nobuktipnj", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@nomorfm", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _nomorfm))
                    ' This is the branch's last write; trans is left open for the caller to commit
                    ' or roll back.
                    .ExecuteNonQuery()
                End With
                cmd2 = Nothing
            End If
        End Sub


    End Class
End Namespace
