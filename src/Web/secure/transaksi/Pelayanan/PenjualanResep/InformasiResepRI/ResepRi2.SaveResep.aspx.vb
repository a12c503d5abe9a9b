Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic.Strings
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Component
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.InformasiResepRI
Partial Class ResepRi2
    Inherits PageBase

#Region "routine Save"
    ''' <summary>
    ''' Saves the prescription header from the form, then reloads it: it stops silently on failed
    ''' page validation and with a message on failed authorization, inserts or updates ResepRiHd
    ''' depending on whether the number already exists, posts to patient history only when fPosting
    ''' is True, and finally reopens the record via _Open (passing bupdate), resets the toolbar and
    ''' refreshes the detail grid.
    ''' </summary>
    Private Sub _save(Optional ByVal fPosting As Boolean = False, Optional ByVal bbatal As Boolean = False, Optional ByVal bupdate As Boolean = False, Optional ByVal bppn As Boolean = False)

        Me.Page.Validate()
        If Not Page.IsValid Then Exit Sub

        ' The location-status check runs only when the "stlokasi" setting is exactly "1", and it
        ' is given the warehouse code, the selected location and the code "1022".
        If Methods.GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
            Dim i As String
            i = "1022"
            CommonFunction.cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(i))
        End If

        ' This authorization gate comes before any database write, so a user without rights to
        ' this warehouse and location changes nothing.
        If Not Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & lblNamaGudang.Text.Trim & " dan Lokasi " & ddlLokasi.SelectedItem.Text.Trim)
            Exit Sub
        End If

        Dim blnIsUpdate As Boolean = False
        Dim strNoResep As String = ""
        Dim NoBuktiResep As String = ""
        Dim Couner As Integer = 1
        Dim var As New SetVar
        Dim resepRi As New ResepRiHd()
        With resepRi
            blnIsUpdate = False
            .Noresep = Trim(txtNoResep.Text)
            ' Whether a current record already exists under the typed number decides, at the
            ' Insert/Update branch below, whether the header is updated or inserted.
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                blnIsUpdate = True
            End If
            ' With a blank receipt number, two new numbers are generated from the current time.
            ' The header number uses the "prefixRRI" setting and the proof number uses
            ' "prefixRFM". The proof number is written back to txtNoBuktiResep so that detail rows
            ' and posting use it. The new header number travels only through strNoResep into
            ' _Open.
            If Len(Trim(txtNoResep.Text)) = 0 Then
                Dim resepRi2 As New ResepRiHd()
                With resepRi2
                    strNoResep = .GetNoResepRI(DateTime.Now, var.GetValue("prefixRRI", "FM_"))
                End With
                .Noresep = Trim(strNoResep)
                Dim resepRi3 As New ResepRiDt()
                With resepRi3
                    NoBuktiResep = .GetNomorFM(DateTime.Now, var.GetValue("prefixRFM", "FM_"))
                End With
                txtNoBuktiResep.Text = Trim(NoBuktiResep)
            Else
                .Noresep = Trim(txtNoResep.Text)
            End If
            .Tglresep = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
            ' The stored time keeps the first two and last two characters of txtJam, so "08:30"
            ' becomes "0830". The history record below keeps the colon and gets "08:30".
            .Jamresep = String.Concat(Left(txtJam.Text, 2), Right(txtJam.Text, 2))
            .Shift = Trim(txtShift.Text)
            .NoBuktiRI = Trim(txtNoBuktiRi.Text)

            .Noreg = Trim(txtNoReg.Text)
            .NoResepO = String.Empty
            .KdRuang = Trim(lblKdRuang.Text)
            ' The header class code comes from lblKdCharge.
            .KdKelas = Trim(lblKdCharge.Text)

            .NoTT = Trim(lblNoTT.Text)
            .Tipe = Trim(lblKdTipeP.Text)
            .Dokter = Trim(txtKodeDokter.Text)
            .Posting = fPosting
            .Batal = bbatal
            .Lupdate1 = DateTime.Now
            .Updater = LoggedOnUserID
            .Kdgudang = Trim(txtKodeGudang.Text)
            .PPn = CType(chkPPn.Checked, SqlTypes.SqlBoolean)
            .FPPn = Convert.ToDouble(Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId))
            .JnJual = ddlJenisPenjualan.SelectedItem.Value
            .Tipepasien = ddlJenisPasien.SelectedItem.Value
            ' The payment-location value is parsed as an integer and then cast to Boolean, so "0"
            ' gives False and any other integer gives True.
            .byrfm = CType(CInt(ddlLokPemb.SelectedItem.Value), Boolean)
            .kdjmbayar = lblKdTipeP.Text
            .kdinstansi = lblKodePerusahaan.Text
            .kdjtkelas = lblKdJTKelas.Text
            .nocm = lblNoRm.Text


            If blnIsUpdate Then
                .Update()
            Else
                .Insert()
            End If

            ' Posting copies the visit data into a History object. Its class comes from lblKdKelas
            ' and its charge code from lblKdCharge. It then posts under
            ' transType.ResepRuangPasien, keyed by the header number assigned above.
            If fPosting = True Then
                Dim pasienHist As New History()
                pasienHist.nomorRegistrasi = Trim(txtNoReg.Text)
                pasienHist.JamTransaksi = String.Concat(Left(txtJam.Text, 2), ":", Right(txtJam.Text, 2))
                pasienHist.kdruang = Trim(lblKdRuang.Text)
                pasienHist.kdkelas = Trim(lblKdKelas.Text)
                pasienHist.KdDokter = Trim(txtKodeDokter.Text)
                pasienHist.kdcharge = Trim(lblKdCharge.Text)
                pasienHist.updater = LoggedOnUserID
                pasienHist.tglTransaksi = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                pasienHist.MasukPembayaran = CType(Trim(ddlLokPemb.SelectedItem.Value), Boolean)
                pasienHist.noBuktiRi = txtNoBuktiRi.Text.Trim
                pasienHist.NomorFm = txtNoBuktiResep.Text.Trim
                pasienHist.Tambahan = False
                pasienHist.DoPosting(DRAVANIX.BussinessRules.transType.ResepRuangPasien, Trim(.Noresep.Value))

            End If

        End With
        ' The header object is released before _Open reloads the form, so the reload reads the
        ' freshly written data.
        resepRi.Dispose()
        resepRi = Nothing
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, strNoResep, bupdate)
        _initToolbarAfterOpen()

        UpdateViewGridResep()
    End Sub
#End Region

#Region "routine AddNewResep"
    ''' <summary>
    ''' Adds or updates one detail line of the prescription. It first saves the header so a receipt
    ''' number and proof number exist, then fills a ResepRiDt from the add-row controls and writes
    ''' it.
    ''' </summary>
    Private Sub AddNewResep(Optional ByVal bposting As Boolean = False)
        Me.Page.Validate()
        If Not Page.IsValid Then Exit Sub

        ' A compound line (chkR checked) with a nonzero compound quantity and no packaging chosen
        ' is rejected only when the "embalaceracikan" setting is true. CType to Double throws if
        ' the quantity text is not numeric.
        If CType(AddNewRow_txtJumlahR.Text, Double) <> 0 And AddNewRow_ddlKodeKemasanR.SelectedItem.Value = " " And chkR.Checked = True Then
            If CBool(Methods.GetSettingParameter("embalaceracikan", "FM_")) = True Then
                CommonFunction.MsgBox(Me, "Embalace Racikan harus dipilih.")
                Exit Sub
            End If
        End If
        ' _save exits without any signal when authorization fails, so the same check is repeated
        ' here to keep the detail row from being written.
        _save(False, False, True, False)
        If Not Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            Exit Sub
        End If

        Dim resepRi As New ResepRiDt()
        With resepRi
            Dim id As Boolean = False
            Dim bExist As Boolean = False
            Dim iCode As String = ""
            .Noresep = Trim(txtNoResep.Text)

            ' A blank txtCounter means a new line. Otherwise the counter must parse as a GUID, and
            ' a lookup decides whether the line already exists.
            If Len(Trim(txtCounter.Text)) = 0 Then
                bExist = False
            Else
                .Noresep = Trim(txtNoResep.Text)
                .Counter = New SqlTypes.SqlGuid(Trim(txtCounter.Text))
                bExist = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
            End If

            .Noresep = Trim(txtNoResep.Text)
            If Len(txtCounter.Text.ToString.Trim) > 0 Then .Counter = New SqlTypes.SqlGuid(Trim(txtCounter.Text))
            .Nomorfm = Trim(txtNoBuktiResep.Text)
            .Kdlokasi = ddlLokasi.SelectedItem.Value
            .Jenis = chkR.Checked
            ' A non-compound line is attached to the compound chosen in ddlR, by storing that
            ' row's GUID as IkutObat.
            If chkR.Checked = False Then
                .IkutObat = New SqlTypes.SqlGuid(ddlR.SelectedItem.Value)
            End If
            ' Tipe is 1 when the unit radio button is checked and 2 otherwise.
            .Tipe = CDbl(IIf(AddNewRow_rbtnSatuan.Checked = True, 1, 2))
            .Kdbarang = Trim(AddNewRow_txtKodeBarang.Text)
            .Qtysatuan = Trim(AddNewRow_txtJumlahObat.Text)
            .Satobat = Trim(AddNewRow_Satuan.Text)
            ' A compound quantity of zero stores Qtyresep 0 and, further down, sets Racikan to
            ' False. Any other value stores the quantity and sets Racikan to True.
            If AddNewRow_txtJumlahR.Text = 0 Then
                .Qtyresep = 0
            Else
                .Qtyresep = Trim(AddNewRow_txtJumlahR.Text)
            End If

            .Hasil = Trim(AddNewRow_Hasil.Text)
            .DiskonPc = Trim(AddNewRow_txtDiskon.Text)
            .Expired = CommonFunction.CDate(AddNewRow_TglExpired.Text, "dd-MM-yyyy")
            .Hargajual = Trim(AddNewRow_txtHarga.Text)
            .Selisih = Trim(AddNewRow_txtSelisih.Text)
            .Embalace = AddNewRow_lblHargaKemasanR.Text
            .Kemas = Trim(AddNewRow_ddlKodeKemasanR.SelectedItem.Value)
            .EmbalaceO = (AddNewRow_lblHargaKemasanO.Text)
            .QtyKemasO = Trim(AddNewRow_txtJumlahO.Text)
            .KemasO = Trim(AddNewRow_ddlKodeKemasanO.SelectedItem.Value)
            .Aturan = Trim(AddNewRow_txtAturanPakai.Text)

            If AddNewRow_txtJumlahR.Text = 0 Then
                .Racikan = False
            Else
                .Racikan = True
            End If

            .Jamin = CType(chkJamin.Checked, Boolean)
            .Tambahan = False
            .QtyDitagih = Trim(AddNewRow_txtQtyDitagih.Text)
            .Posting = bposting
            If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                .KdUangR = String.Empty
            Else
                .KdUangR = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
            End If

            ' UangR is derived from the selected fee dropdown, the item code and the Hasil
            ' quantity.
            .UangR = CommonFunction.GetUangRWithVarX(AddNewRow_ddlUangR, Trim(AddNewRow_txtKodeBarang.Text), Trim(AddNewRow_Hasil.Text))
            .Updater = LoggedOnUserID
            .Lupdate = DateTime.Now
            .Hpr = Trim(AddNewRow_txtHpr.Text)
            .HargaDsr = Trim(AddNewRow_txtHargaDsr.Text)
            .MarkUp = AddNewRow_txtMarkUp.Text
            .Coverage = Trim(AddNewRow_txtCoverage.Text)
            .Jumlah = Trim(AddNewRow_txtTotal.Text)
            .Cito = CType(AddNewRow_chkCito.Checked, Boolean)
            ' Diskon = Hasil × (Hargajual + Selisih) × DiskonPc / 100. For example, Hasil 10,
            ' Hargajual 1000, Selisih 200 and DiskonPc 5 give 10 × 1200 × 5 / 100 = 600.
            .Diskon = (.Hasil.Value * (.Hargajual.Value + .Selisih.Value)) * .DiskonPc.Value / 100
            ' An existing line is updated and the edit panel is hidden. A new line is inserted. In
            ' both cases id holds the write result.
            If bExist = True Then
                .Counter = New SqlTypes.SqlGuid(txtCounter.Text)
                id = .Update()
                CommonFunction.ShowPanel(PanelROPAddNewRow, False)
            Else
                id = .Insert()
            End If
            ' For a line attached to a compound, the same object is re-pointed at the parent
            ' compound row (Counter = ddlR value) and UpdateIkutObat is run on it after the line
            ' itself is written.
            If Not chkR.Checked Then
                .Noresep = Trim(txtNoResep.Text)
                .Counter = New SqlTypes.SqlGuid(Trim(ddlR.SelectedItem.Value))
                .Nomorfm = Trim(txtNoBuktiResep.Text)
                .IkutObat = New SqlTypes.SqlGuid(ddlR.SelectedItem.Value)
                .UpdateIkutObat()
            End If
            ' The grid is refreshed and the entry row cleared only when the write reported
            ' success.
            If id Then
                UpdateViewGridResep()
                clearAddNewRow()
            End If

        End With
        resepRi.Dispose()
        resepRi = Nothing
    End Sub
#End Region

#Region "Routine delete Resep"
    ''' <summary>
    ''' Deletes the single detail line identified by txtNoResep and txtCounter. It does nothing
    ''' without a receipt number. txtCounter must hold a valid GUID, because an empty or malformed
    ''' value makes the SqlGuid constructor throw.
    ''' </summary>
    Private Sub _deleteResep(ByVal ItemID As String)
        If Len(Trim(txtNoResep.Text)) = 0 Then
            Exit Sub
        End If
        Dim resepRi As New ResepRiDt()
        With resepRi
            .Noresep = Trim(txtNoResep.Text)
            .Counter = New SqlTypes.SqlGuid(Trim(txtCounter.Text))
            .Delete()
        End With
        resepRi.Dispose()
        resepRi = Nothing
        clearAddNewRow()
        UpdateViewGridResep()
    End Sub
#End Region

#Region "routine delete allResep"
    ''' <summary>
    ''' Deletes every detail line of the current receipt. Unlike _deleteResep, it neither clears the
    ''' entry row nor refreshes the grid.
    ''' </summary>
    Private Sub _deleteAllResep()
        If Len(Trim(txtNoResep.Text)) = 0 Then
            Exit Sub
        End If
        Dim resepRi As New ResepRiDt()
        With resepRi
            .Noresep = Trim(txtNoResep.Text)
            .DeleteByNoResep()
        End With
        resepRi.Dispose()
        resepRi = Nothing
    End Sub
#End Region

#Region "routine Update view grid resep"
    ''' <summary>
    ''' Reloads the detail lines for the current receipt and proof number, adds a computed
    ''' "subtotal" column, and fills the two total labels. It then binds the grid and keeps the view
    ''' in session.
    ''' </summary>
    Private Sub UpdateViewGridResep()
        Dim resepRi As New ResepRiDt()
        Dim totalsub As Double = 0.0
        Dim totalsub2 As Double = 0.0
        Dim hasil As Double = 0.0
        Dim hargajual As Decimal = 0.0
        Dim selisih As Decimal = 0.0
        Dim diskon As Double = 0.0
        Dim [sub] As Double = 0.0
        Dim sub2 As Double = 0.0
        Dim embalace As Double = 0.0
        Dim embalaceO As Double = 0.0
        Dim uangR As Double = 0.0
        Dim i As Integer
        Dim dt As DataTable
        With resepRi
            .Noresep = Trim(txtNoResep.Text)
            .Nomorfm = txtNoBuktiResep.Text.Trim
            dt = .SelectByNoResepNomorFM()
        End With
        resepRi.Dispose()
        resepRi = Nothing
        Dim dr() As DataRow
        dt.Columns.Add("subtotal", GetType(Decimal))
        dr = dt.Select()
        lblTotal.Text = "0.00"
        lblTotalSelisih.Text = "0.00"

        ' A DBNull in any of the read columns would throw when assigned to the numeric locals.
        If dr.Length > 0 Then
            For i = 1 To dr.Length
                hasil = dr(i - 1).Item("hasil")
                hargajual = dr(i - 1).Item("hargajual")
                selisih = dr(i - 1).Item("selisih")
                diskon = dr(i - 1).Item("diskonpc")
                embalace = dr(i - 1).Item("embalace")
                embalaceO = dr(i - 1).Item("embalaceO")
                uangR = dr(i - 1).Item("uangr")
                ' The price part and the difference part are each rounded by pbulat with 50 as the
                ' second argument. Packaging and fee amounts are added only to the price part. For
                ' example, hasil 10, hargajual 1000 and diskon 5 give 9500 before rounding.
                [sub] = CommonFunction.pbulat(hasil * hargajual * (1.0 - diskon / 100), 50) + embalace + embalaceO + uangR
                sub2 = CommonFunction.pbulat(hasil * selisih * (1.0 - diskon / 100), 50)
                totalsub += [sub]
                totalsub2 += sub2
                ' Each row's subtotal is the sum of both parts. lblTotal sums only the price parts
                ' and lblTotalSelisih sums only the difference parts.
                dr(i - 1).Item("subtotal") = [sub] + sub2
            Next
        End If
        lblTotal.Text = Format((totalsub), "#,##0.00")
        lblTotalSelisih.Text = Format((totalsub2), "#,##0.00")
        gridResep.DataSource = dt.DefaultView
        gridResep.DataBind()
        ' The bound view is also stored in session under "DictatedDV".
        Session("DictatedDV") = dt.DefaultView
        txtRecCount.Text = "Jumlah Item : " & dt.Rows.Count
    End Sub
#End Region

#Region "Routine update Pilih Resep"
    ''' <summary>
    ''' Refills ddlR with the entries for the current receipt number, which are the choices used
    ''' when attaching a non-compound line.
    ''' </summary>
    Private Sub loadPilihResep()
        CommonFunction.SetDropDownLisToResepRI(ddlR, Trim(txtNoResep.Text), False)
    End Sub

#End Region

End Class
End Namespace
