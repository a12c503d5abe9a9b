' Declares the server controls and private fields of the reseprj page, a PageBase subclass split
' across partial files. Controls are WithEvents so handlers elsewhere in the class can bind
' through Handles clauses, and ASP.NET fills each one by matching its field name to a control ID
' in the markup.
Imports DRAVANIX.Web.Base

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ

Partial Public Class reseprj
    Inherits PageBase

#Region " Control Declaration "

    ''' <summary>
    ''' A field whose name matches no markup control ID stays Nothing at run time.
    ''' </summary>
    Protected WithEvents lbtnNoResep As System.Web.UI.WebControls.LinkButton
    Protected WithEvents rfvShift As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents rfvTanggal As System.Web.UI.WebControls.RequiredFieldValidator

    'Panel Resep

    'Panel Pilih Resep

    'Panel Obat

#End Region

    Private MODULE_ID As String = "84001"
    Protected WithEvents chkObatDalam As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnCetakNotaResep As System.Web.UI.WebControls.Button
    Protected WithEvents btnCetakSalinanResep As System.Web.UI.WebControls.Button
    Protected WithEvents btnCetakResepDokter As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' String fields start as String.Empty, not Nothing; every field is rebuilt per page instance,
    ''' so values do not survive postbacks on their own.
    ''' </summary>
    Private _noreg As String = String.Empty
    Private _noresep As String = String.Empty
    Private _tglReg As String = String.Empty
    Private _kddokter As String = String.Empty
    Private _kdpoli As String = String.Empty
    ''' <summary>
    ''' Numeric fields start at zero and the Boolean at False.
    ''' </summary>
    Private _SellPrice As Double
    Private _markup As Double
    Private _jaminobatrj As Boolean
    Private _jmdiscobatrj As Double
    Private _SellPriceFinal As Double
    Private _Selisih As Double
    Private _kdgudang As String = String.Empty
    Private _kdlokasi As String = String.Empty
    Private _nobukti As String = String.Empty
    Private _nojo As String = String.Empty
    Private _kdlayan As String = String.Empty
    Protected WithEvents btnObatDalam As System.Web.UI.WebControls.Button
    Protected WithEvents btnObatLuar As System.Web.UI.WebControls.Button
    Protected WithEvents btnObatDalamLuar As System.Web.UI.WebControls.Button
    Protected WithEvents btnRightPanelPrint As System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtJmlLabel As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnRightPanelPrintEtiket As System.Web.UI.WebControls.ImageButton
End Class
End Namespace
