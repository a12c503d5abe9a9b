' Records a return as a new transaction for the registration in _noReg. Every command runs on the
' caller's connection and transaction, so the caller can commit or roll back all of it. The method
' first reads the latest voucher number for the date in _tglTransaksi and derives the next one
' from it. It then inserts a header row under that number and reads the detail rows of the voucher
' in _noTransaksi, totalling their jumlah amounts. Finally it inserts one detail line that carries
' the negated total as a single charge. The class fields _tglTransaksi, _noReg, _noTransaksi,
' _kddokter and _updater must be set before the call.
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
    Partial Public Class History
        Inherits BRInteractionBase

        ''' <summary>
        ''' cn must already be open, because ExecuteNonQuery does not open a connection. trans must
        ''' be the active transaction on cn, since every command here is enlisted in it. The steps
        ''' run in a fixed order: number lookup, header insert, detail lookup, detail insert. The
        ''' header and detail rows share the number derived first.
        ''' </summary>
        Private Sub writeTopmedisrj_retur(ByVal cn As SqlClient.SqlConnection, ByVal trans As SqlClient.SqlTransaction)
            Dim strKdruanglayan, strKdPoli As SqlTypes.SqlString
            Dim strLayanvar As String
            Dim myDataTable, myDataTable2 As DataTable
            Dim cmd As System.Data.SqlClient.SqlCommand
            Dim sqlParamColl As System.Data.SqlClient.SqlParameterCollection

            Dim sqlCmd As SqlCommand
            Dim sqlStr As New System.Text.StringBuilder
            ' The procedure is given the transaction date and returns rows holding a nobukti
            ' column. Only the first row's value is read below, as the previous number to continue
            ' from.
            sqlStr.Append("spfm_History_SelectMaxNobuktimd_hdtransaksirj")
            sqlCmd = New System.Data.SqlClient.SqlCommand
            With sqlCmd
                .CommandText = sqlStr.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                .Transaction = trans

                ' The date parameter uses datetime precision 23 and scale 3. _tglTransaksi is also
                ' read with .Value in the Format calls below, so a null date makes those calls
                ' throw before any insert runs.
                .Parameters.Add(New System.Data.SqlClient.SqlParameter("@tgltrans", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", System.Data.DataRowVersion.Proposed, _tglTransaksi))
            End With
            myDataTable = New System.Data.DataTable("md_hdtransaksirj")
            Dim dataAdapter As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
            ' The adapter runs sqlCmd inside trans on the open connection and loads the result
            ' into myDataTable, which is read only at row 0.
            dataAdapter.Fill(myDataTable)

            '-- generate nomormedisfarmasi (md_hdtransaksirj)
            Dim RowCount As Integer
            Dim strNoMedisfarmasi As String
            Dim strLastTrans As String
            RowCount = myDataTable.Rows.Count()
            ' Builds an 11-character number made of the yyMMdd prefix of _tglTransaksi followed by
            ' a four-digit daily sequence. Three cases restart the sequence at 0001: no row
            ' returned, a blank previous number, or a previous number from another prefix.
            If myDataTable.Rows.Count > 0 Then
                strLastTrans = ProcessNull.GetString(myDataTable.Rows(0).Item("nobukti")).Trim
                If Len(strLastTrans) > 0 Then
                    ' The same-day test compares the first six characters with the current prefix.
                    ' For example, if the previous number ends in 0041, Right gives "0041", CInt
                    ' gives 41, adding 1 gives 42, and "0###" pads it to 0042. CInt throws if
                    ' those four characters are not numeric. A suffix of 9999 becomes 10000, which
                    ' makes the number one digit longer but still within the 15-character
                    ' parameter.
                    If Left(strLastTrans, 6) = Format(_tglTransaksi.Value, "yyMMdd") Then
                        strNoMedisfarmasi = Format(_tglTransaksi.Value, "yyMMdd") & Format(CInt(Right(strLastTrans, 4)) + 1, "0###")
                    Else
                        ' A different prefix means the previous number belongs to another day, so
                        ' the count starts again at 1, formatted as 0001.
                        strNoMedisfarmasi = Format(_tglTransaksi.Value, "yyMMdd") & Format(1, "0###")
                    End If
                Else
                    ' The previous number is empty after trimming, so nothing can be continued.
                    strNoMedisfarmasi = Format(_tglTransaksi.Value, "yyMMdd") & Format(1, "0###")
                End If
            Else
                ' No row was returned for the date, so this becomes the first number of the day.
                strNoMedisfarmasi = Format(_tglTransaksi.Value, "yyMMdd") & Format(1, "0###")
            End If

            ' Both codes are computed once and reused. strKdruanglayan goes to both inserts.
            ' strKdPoli, derived from the registration number, goes only to the detail insert.
            strKdruanglayan = New SqlTypes.SqlString(HisConfiguration.SetVar_kdpmedisFarmasi)
            strKdPoli = New SqlTypes.SqlString(strPoliReg(_noReg.Value))

            Dim sqlStrh As New System.Text.StringBuilder

            ' The header insert runs before the detail lookup. Its row therefore already exists in
            ' the transaction even if the later steps fail.
            sqlStrh.Append("spfm_History_InsertRjTransHD_pm")

            cmd = New SqlClient.SqlCommand
            With cmd
                .CommandText = sqlStrh.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                sqlParamColl = .Parameters
                ' The header takes the newly derived number. The detail insert reuses the same
                ' strNoMedisfarmasi, which is what ties the two rows together.
                sqlParamColl.Add(New SqlClient.SqlParameter("@md_nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(strNoMedisfarmasi)))
                sqlParamColl.Add(New System.Data.SqlClient.SqlParameter("@md_kdpmedis", System.Data.SqlDbType.Char, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, strKdruanglayan))
                sqlParamColl.Add(New System.Data.SqlClient.SqlParameter("@md_noreg", System.Data.SqlDbType.Char, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _noReg))
                ' The time of day comes from the clock at execution, not from _tglTransaksi. It is
                ' written as 24-hour HH:mm, exactly five characters, to match the Char(5) size.
                sqlParamColl.Add(New SqlClient.SqlParameter("@md_jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(Format(Now, ("HH:mm")))))
                ' The header's doctor code comes from the application setting dokterfm. The detail
                ' insert uses the _kddokter field instead, so the two rows can carry different
                ' doctor codes.
                sqlParamColl.Add(New SqlClient.SqlParameter("@md_kddokter", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Methods.GetSettingParameter("dokterfm", HisConfiguration.AppId)))
                sqlParamColl.Add(New SqlClient.SqlParameter("@md_userupdate", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                sqlParamColl.Add(New SqlClient.SqlParameter("@md_userinsert", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                ' _noTransaksi, the voucher being returned, is stored here as the reference
                ' number. It is also the key for the detail lookup that follows.
                sqlParamColl.Add(New SqlClient.SqlParameter("@md_noresep", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With
            ' The transaction is assigned outside the With block, but it must be set before
            ' ExecuteNonQuery. A command on a connection with a pending local transaction throws
            ' unless it is enlisted in that transaction.
            cmd.Transaction = trans
            cmd.ExecuteNonQuery()

            cmd = Nothing

            Dim sqlStrd As New System.Text.StringBuilder
            Dim sqlStrdd As New System.Text.StringBuilder

            ' Two procedure names are prepared: the first reads the return detail of the
            ' referenced voucher, and the second inserts the single new detail line.
            sqlStrd.Append("spfm_History_SelectRjTransDTRetur_pm")
            sqlStrdd.Append("spfm_History_InsertRjTransDT_pm")
            Dim cmdd As New System.Data.SqlClient.SqlCommand
            With cmdd
                .CommandText = sqlStrd.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                .Transaction = trans
                ' The lookup is keyed by _noTransaksi, not by the new number, because the amounts
                ' to reverse belong to the referenced voucher.
                .Parameters.Add(New System.Data.SqlClient.SqlParameter("@mdd_nobukti", System.Data.SqlDbType.Char, 15, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _noTransaksi))
            End With
            myDataTable2 = New System.Data.DataTable("md_dttransaksirj")
            Dim dataAdapter2 As New System.Data.SqlClient.SqlDataAdapter(cmdd)
            dataAdapter2.Fill(myDataTable2)
            Dim sum As Double = 0
            Dim row As Integer

            ' The loop counts from 1, so row - 1 converts the counter to the zero-based Rows
            ' index. For example, two rows with jumlah 12500 and 7500 give a sum of 20000. Each
            ' amount passes through ProcessNull.GetDecimal and then CDbl before it is added.
            If myDataTable2.Rows.Count > 0 Then
                For row = 1 To myDataTable2.Rows.Count
                    sum = sum + CDbl(ProcessNull.GetDecimal(myDataTable2.Rows(row - 1).Item("jumlah")))
                Next
            Else
                ' With no detail rows there is nothing to reverse, and the exception stops the
                ' method before the detail insert. The header row was already executed in trans,
                ' so the caller must roll back to discard it.
                Throw New Exception("Maaf, Transaksi Retur Resep Detail tidak ditemukan")
            End If
            Dim komp1, komp2, komp3 As Double
            ' Negating the total records the return as a credit. With a sum of 20000, komp1 is
            ' -20000 and is sent as @komptr1. komp2 and komp3 stay zero and are sent as @komptr1bb
            ' and @komptr1sl.
            komp1 = sum * -1
            komp2 = 0
            komp3 = 0

            ' The service code for the detail line comes from the setting lynreturfm and is sent
            ' as @kdlayan.
            strLayanvar = Methods.GetSettingParameter("lynreturfm", HisConfiguration.AppId)
            Dim var As New DRAVANIX.Common.SetVar

            Dim [boolean] As Boolean = False

            Dim cmdsd As New System.Data.SqlClient.SqlCommand
            cmdsd.CommandText = sqlStrdd.ToString

            cmdsd.CommandType = CommandType.StoredProcedure
            cmdsd.Connection = cn
            cmdsd.Transaction = trans

            ' The detail line uses the same number as the header inserted above, plus the
            ' registration, room and clinic codes computed earlier.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@nobukti", System.Data.SqlDbType.Char, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlString(strNoMedisfarmasi)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@noreg", System.Data.SqlDbType.Char, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _noReg))
            ' Unlike the number lookup, which used _tglTransaksi, the detail date is the current
            ' clock time. On a run whose clock date differs from _tglTransaksi, the number prefix
            ' and this date will not match.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@tgltrans", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlDateTime(DateTime.Now)))
            cmdsd.Parameters.Add(New SqlClient.SqlParameter("@jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(Format(Now, ("HH:mm")))))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@kdruanglayan", System.Data.SqlDbType.Char, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, strKdruanglayan))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@kdpoli", System.Data.SqlDbType.Char, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, strKdPoli))
            ' The detail doctor comes from the _kddokter field, not from the dokterfm setting used
            ' in the header.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@kddokter", System.Data.SqlDbType.Char, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _kddokter))

            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@kdlayan", System.Data.SqlDbType.Char, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlString(strLayanvar)))
            ' One line with quantity 1 carries the whole return total. The decimal parameter has
            ' precision 5 and scale 0, so the quantity is a whole number.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@qty", System.Data.SqlDbType.Decimal, 5, System.Data.ParameterDirection.Input, False, CType(5, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlDecimal(1D)))
            ' SqlMoney stores four decimal places, so the Double total is kept to that scale. A
            ' value outside the money range throws when the SqlMoney is built, before the command
            ' runs.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr1", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(komp1)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr2", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr3", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr4", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            ' komp3 is always zero here, so this component is sent as zero like the remaining sl
            ' amounts.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr1sl", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(komp3)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr2sl", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr3sl", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr4sl", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))

            ' Every dkomptr amount is sent as zero, so komp1 is the only nonzero money value in
            ' the line.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@dkomptr1", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@dkomptr2", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@dkomptr3", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@dkomptr4", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))

            ' komp2 is always zero here. Like every other bb amount, this one adds nothing to the
            ' line.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr1bb", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(komp2)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr2bb", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr3bb", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@komptr4bb", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))

            'cito , adm , biaya lain
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@amtcito", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            ' The amtcito and amtpenyulit amounts and their sl and bb variants are all zero. This
            ' matches the @cito and @penyulit flags, which are sent as False below.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@amtcitosl", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@amtcitobb", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@amtpenyulit", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@amtpenyulitsl", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@amtpenyulitbb", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))

            'cito , adm , biaya lain
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@cito", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlBoolean(False)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@penyulit", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlBoolean(False)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@adm", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlBoolean(False)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@costshr", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlBoolean(False)))
            ' @layanvar is the only bit flag sent as True. It marks the line as using the service
            ' code read from lynreturfm. The other flags, including @batal and @posting, are sent
            ' as False.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@layanvar", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlBoolean(True)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@nonaskes", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlBoolean(False)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@nonastek", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlBoolean(False)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@batal", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlBoolean(False)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@posting", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlBoolean(False)))

            ' The billing reference is sent as an empty string, while the billing date is the
            ' current time rather than a null.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@notagih", System.Data.SqlDbType.Char, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlString("")))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@tgltagih", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlDateTime(DateTime.Now)))
            ' The same _updater value is written as inserting user here and as both users on the
            ' header.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@usrinsert", System.Data.SqlDbType.Char, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _updater))

            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@piutinst", System.Data.SqlDbType.Bit, 1, System.Data.ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlBoolean(False)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@kdcharge", System.Data.SqlDbType.Char, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlString("")))
            ' Patient and institution shares are sent as zero; the negative amount is carried only
            ' in @komptr1.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@tpasien", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@tinstansi", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlMoney(0D)))
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@hasil", System.Data.SqlDbType.Text, 16, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlString("")))
            ' The free-text and photo fields are sent as empty strings.
            cmdsd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@nofoto", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, New SqlTypes.SqlString("")))

            ' This second insert completes the header-and-detail pair. If it throws, the header
            ' stays in the open transaction, and whether it persists depends on the caller's
            ' commit or rollback.
            cmdsd.ExecuteNonQuery()

            cmdsd = Nothing
        End Sub

    End Class
End Namespace
