' Reacts to an edit of the substitute-item box on the new-row line of a free prescription sale.
' When the item-code box is not empty, the trimmed substitute code is looked up through _OpenItem.
' Otherwise every field of the entry line is reset to its default.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common.DirectPrinting
Imports DRAVANIX.Common

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObat
    Partial Public Class resepBebas
        Inherits PageBase

        Private Sub AddNewRow_txtSubsBarang_TextChanged(sender As Object, e As EventArgs) Handles AddNewRow_txtSubsBarang.TextChanged
            If Len(AddNewRow_txtKodeBarang.Text) > 0 Then
                ' Passes the trimmed substitute code, the selected sale-type value and the state
                ' of the cito checkbox to _OpenItem.
                _OpenItem(DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtSubsBarang.Text.Trim, ddlJenisPenjualan.SelectedItem.Value, True, AddNewRow_chkCito.Checked, True)
                ' Locks the sale-type list at the value that was just passed to _OpenItem.
                ddlJenisPenjualan.Enabled = False
            Else
                ' Reset branch: monetary and quantity boxes go back to "0.00", and kadar and
                ' potong go back to "0". The unit option is set to Satuan, with both options and
                ' the JumlahR box left editable.
                AddNewRow_lblNamaBarang.Text = String.Empty
                lblKadar.Text = "0"
                lblKdSatuan.Text = String.Empty
                lblSatuanKc.Text = String.Empty
                lblPotong.Text = "0"
                AddNewRow_rbtnSatuan.Enabled = True
                AddNewRow_rbtnKadar.Enabled = True
                AddNewRow_rbtnSatuan.Checked = True
                AddNewRow_rbtnKadar.Checked = False
                AddNewRow_txtJumlahObat.Text = "0.00"
                AddNewRow_txtJumlahR.Enabled = True
                AddNewRow_txtJumlahR.Text = "0.00"
                AddNewRow_Satuan.Text = String.Empty
                AddNewRow_Satuan_code.Text = String.Empty
                AddNewRow_txtDiskon.Text = "0.00"
                AddNewRow_txtHarga.Text = "0.00"
                AddNewRow_txtSelisih.Text = "0.00"
                AddNewRow_txtJumlahR.Text = "0.00"
                AddNewRow_Hasil.Text = "0.00"
                AddNewRow_txtTotal.Text = "0.00"
                AddNewRow_txtHpr.Text = "0.00"
                AddNewRow_txtHargaDsr.Text = "0.00"
                AddNewRow_txtMarkUp.Text = "0.00"
                AddNewRow_txtCoverage.Text = "0.00"
            End If
        End Sub


    End Class
End Namespace
