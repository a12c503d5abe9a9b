Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
Partial Public Class History
    Inherits BRInteractionBase

#Region "Posting entry points"
    ''' <summary>
    ''' Posts transaction <paramref name="noTransaksi"/> of the given type to the stock history:
    ''' each type runs its own posting routine with the properties set before the call. Returns
    ''' False when the type has no posting routine or the routine throws; a routine that publishes
    ''' its own error and returns still counts as run.
    ''' </summary>
    Public Function DoPosting(ByVal type As transType, ByVal noTransaksi As String) As Boolean
        _noTransaksi = noTransaksi
        Try
            Select Case type
                Case transType.penerimaanBarang : postingPenerimaan()
                Case transType.purchaseOrder : postingPurchaseOrder(True)
                Case transType.pembelianCash : postingPembCash()
                Case transType.returPembCash : postingReturPembCash()
                Case transType.penjualanResepRJ : postingPenjualanRJ()
                Case transType.distribusi : postingDistribusi()
                Case transType.insialisasiStock : postingInisialisasi()
                Case transType.adjustment : postingAdjustment()
                Case transType.stockopname : postingStockOpname()
                Case transType.stockopnameCL : postingStockOpnameCL()
                Case transType.returpembelian : postingReturPembelian()
                Case transType.penjualanbebas : postingPenjualanBebas()
                Case transType.returresep : postingReturResep()
                Case transType.pemakaianbarang : postingPemakaianBarang()
                Case transType.produksi : postingProduksi()
                Case transType.pemakaianBarangRJ : postingPemakaianBarangRJ()
                Case transType.distribusipurchasing : postingDsPurchase()
                Case transType.penggantianBarangRetur : PostingGantiRetur()
                Case transType.penjualanResepRI : postingPenjualanRI()
                Case transType.penjualanResepOdc : postingPenjualanOdc()
                Case transType.returresepri : postingReturResepRi()
                Case transType.returresepodc : postingReturResepOdc()
                Case transType.returbebas : postingReturBebas()
                Case transType.penjc : postingPenjualanC()
                Case transType.returpenjc : postingReturPenjC()
                Case transType.penerimaankonsinyasi : postingPenerimaanKonsinyasi()
                Case transType.pengembaliankonsinyasi : postingPengembalianKonsinyasi()
                Case transType.tukarfakturkonsinyasi : postingTukarFakturKonsinyasi()
                Case transType.penjualanResepRd : postingPenjualanRD()
                Case transType.returResepRd : postingReturResepRD()
                Case Else : Return False
            End Select
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Takes posted transaction <paramref name="noTransaksi"/> of the given type back out of the
    ''' stock history, as DoPosting does the other way. The prescription types undo the md_ billing
    ''' that their posting wrote, so NobuktiRj / NobuktiRd are the ones the pages set.
    ''' </summary>
    Public Function DoUnposting(ByVal type As transType, ByVal noTransaksi As String) As Boolean
        _noTransaksi = noTransaksi
        Try
            Select Case type
                Case transType.purchaseOrder : unpostPurchaseOrder()
                Case transType.unpostingResep : unpostingResep_pm()
                Case transType.unpostingResepRd : unpostingResepRd_pm()
                Case transType.unpostingResepOdc : unpostingResepOdc()
                Case transType.unpostingResepRI : unpostingResepRI()
                Case transType.unpostingResepBebas : unpostingResepBebas()
                Case transType.unpostingtukarfakturkonsinyasi : unpostingTukarFakturKonsinyasi()
                Case transType.unpostingpenjc : unpostingpenjc()
                Case transType.unpostingReturBebas : unpostingReturResepBebas()
                Case transType.unpostingReturRD : unpostingReturResepRD()
                Case transType.unpostingReturRI : unpostingReturResepRI()
                Case transType.unpostingReturRJ : unpostingReturResepRJ()
                Case Else : Return False
            End Select
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Return False
        End Try
    End Function
#End Region

#Region "Posting routines"
    ''' <summary>
    ''' Posts the stock initialisation of warehouse kdGudang, location kdLokasi: the posting flag
    ''' of its rows and their history entries, in one transaction.
    ''' </summary>
    Private Sub postingInisialisasi()
        Dim cn As New SqlConnection(HisConfiguration.ConnectionString)
        cn.Open()
        Dim trans As SqlTransaction = cn.BeginTransaction
        Try
            For Each procName As String In New String() {"spfm_History_UpdateInisialisasiPosting", "spfm_History_Inisialisasi_InsertHistory"}
                Dim cmd As New SqlCommand(procName, cn, trans)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
                cmd.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
                cmd.ExecuteNonQuery()
            Next
            trans.Commit()
        Catch ex As Exception
            trans.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            trans.Dispose()
            cn.Close()
        End Try
    End Sub
#End Region

#Region "Billing writers"
    ''' <summary>
    ''' Writes prescription _noTransaksi of unit <paramref name="app"/> (e.g. "ODC") into the
    ''' outpatient billing of registration _noReg: a header in rj_transhd that carries the
    ''' prescription number, and one line under the pharmacy service (setting kdlayanfm) with the
    ''' prescription total, on the caller's connection and transaction. unpostingResepOdc removes
    ''' both.
    ''' </summary>
    Private Sub writeToRJ(ByVal cn As SqlConnection, ByVal trans As SqlTransaction, ByVal app As String)
        Dim noBukti As String = Me("RJ_").Value.Trim
        Dim cmd As New SqlCommand("sprj_transhd_Insert", cn, trans)
        cmd.CommandType = CommandType.StoredProcedure
        With cmd.Parameters
            .AddWithValue("@nobukti", noBukti)
            .AddWithValue("@noreg", _noReg)
            .AddWithValue("@tgltrans", _tglTransaksi)
            .AddWithValue("@kdpoli", strPoliReg(_noReg.Value) & "")
            .AddWithValue("@noresep", _noTransaksi)
            .AddWithValue("@updater", _updater)
            .AddWithValue("@tglupdate", Date.Now)
        End With
        cmd.ExecuteNonQuery()

        ' The total follows writeTopmedisrj: each line is rounded with pbulat before its packing
        ' charge (embuangr) is added.
        Dim lines As New DataTable("rj_transdt")
        cmd = New SqlCommand("spfm_History_Select" & app & "TransDT", cn, trans)
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.AddWithValue("@mdd_noresep", _noTransaksi)
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(lines)
        If lines.Rows.Count = 0 Then Throw New Exception("Maaf, Transaksi Resep Detail tidak ditemukan")
        Dim total As Double = 0
        For Each row As DataRow In lines.Rows
            total += pbulat(ProcessNull.GetDouble(row("qty")) * ProcessNull.GetDouble(row("harga")) * (1 - ProcessNull.GetDouble(row("diskonpc")) / 100), 50) + ProcessNull.GetDouble(row("embuangr"))
        Next

        cmd = New SqlCommand("sprj_transdt_Insert", cn, trans)
        cmd.CommandType = CommandType.StoredProcedure
        With cmd.Parameters
            .AddWithValue("@nobukti", noBukti)
            .AddWithValue("@noreg", _noReg)
            .AddWithValue("@tgltrans", _tglTransaksi)
            .AddWithValue("@kddokter", _kddokter)
            .AddWithValue("@kdlayan", Methods.GetSettingParameter("kdlayanfm", HisConfiguration.AppId))
            .AddWithValue("@qty", 1)
            .AddWithValue("@komptr1", New SqlMoney(total))
            .AddWithValue("@bayar", False)
            .AddWithValue("@usrinsert", _updater)
        End With
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes an emergency prescription return into the md_ emergency billing, as
    ''' writeTopmedisrj_retur does for outpatients: a new header, and one negative line that carries
    ''' the return number as noresep under the service of setting lynrtrrd, the line
    ''' unpostingReturResepRD removes. Runs on the caller's connection and transaction.
    ''' </summary>
    Private Sub writeToPnjRd_rd_retur(ByVal cn As SqlConnection, ByVal trans As SqlTransaction)
        writeReturToMedis(cn, trans, "Rd", Me("RD_").Value.Trim, GetSettingParameter("lynrtrrd", "FM_") & "")
    End Sub

    ''' <summary>
    ''' Writes an inpatient prescription return into the md_ inpatient billing: a new header, and
    ''' one negative line whose nobuktipnj is the return number, which unpostingReturResepRI looks
    ''' for. The service is setting lynreturfm, as for outpatient returns.
    ''' </summary>
    Private Sub writeToPnjRi_ri_retur(ByVal cn As SqlConnection, ByVal trans As SqlTransaction)
        writeReturToMedis(cn, trans, "Ri", Me("RI_").Value.Trim, Methods.GetSettingParameter("lynreturfm", HisConfiguration.AppId))
    End Sub

    ''' <summary>
    ''' The common part of the return writers: header spfm_History_Insert{unit}TransHD_pm, the
    ''' returned lines from spfm_History_Select{unit}TransDTRetur_pm (column jumlah) and one
    ''' detail line spfm_History_Insert{unit}TransDT_pm of quantity 1 with the negated total.
    ''' </summary>
    Private Sub writeReturToMedis(ByVal cn As SqlConnection, ByVal trans As SqlTransaction, ByVal unit As String, ByVal noBukti As String, ByVal kdLayan As String)
        Dim kdPmedis As New SqlString(HisConfiguration.SetVar_kdpmedisFarmasi)
        Dim cmd As New SqlCommand("spfm_History_Insert" & unit & "TransHD_pm", cn, trans)
        cmd.CommandType = CommandType.StoredProcedure
        With cmd.Parameters
            .AddWithValue("@md_nobukti", noBukti)
            .AddWithValue("@md_kdpmedis", kdPmedis)
            .AddWithValue("@md_noreg", _noReg)
            .AddWithValue("@md_tgltrans", _tglTransaksi)
            .AddWithValue("@md_jamtrans", Format(Now, "HH:mm"))
            .AddWithValue("@md_kddokter", _kddokter)
            .AddWithValue("@md_userupdate", _updater)
            .AddWithValue("@md_userinsert", _updater)
        End With
        cmd.ExecuteNonQuery()

        Dim lines As New DataTable("md_dttransaksi" & unit)
        cmd = New SqlCommand("spfm_History_Select" & unit & "TransDTRetur_pm", cn, trans)
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.AddWithValue("@mdd_nobukti", _noTransaksi)
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(lines)
        If lines.Rows.Count = 0 Then Throw New Exception("Maaf, Transaksi Retur Resep Detail tidak ditemukan")
        Dim sum As Double = 0
        For Each row As DataRow In lines.Rows
            sum += ProcessNull.GetDouble(row("jumlah"))
        Next

        cmd = New SqlCommand("spfm_History_Insert" & unit & "TransDT_pm", cn, trans)
        cmd.CommandType = CommandType.StoredProcedure
        With cmd.Parameters
            .AddWithValue("@nobukti", noBukti)
            .AddWithValue("@noreg", _noReg)
            .AddWithValue("@tgltrans", Date.Now)
            .AddWithValue("@jamtrans", Format(Now, "HH:mm"))
            .AddWithValue("@kdruanglayan", kdPmedis)
            .AddWithValue("@kddokter", _kddokter)
            .AddWithValue("@kdlayan", kdLayan)
            .AddWithValue("@qty", 1)
            .AddWithValue("@komptr1", New SqlMoney(sum * -1))
            .AddWithValue("@layanvar", True)
            .AddWithValue("@usrinsert", _updater)
            If unit = "Ri" Then
                .AddWithValue("@kdruangrawat", _kdruang)
                .AddWithValue("@kdkelas", _kdkelas)
                .AddWithValue("@kdcharge", _kdcharge)
                .AddWithValue("@nobuktipnj", _noTransaksi)
            Else
                .AddWithValue("@noresep", _noTransaksi)
            End If
        End With
        cmd.ExecuteNonQuery()
    End Sub
#End Region

End Class
End Namespace
