' Declares the server controls and a module identifier for a partial Web Forms page class derived
' from PageBase, with an empty constructor and no logic of its own. Because each control field is
' WithEvents, a Handles clause in the class can bind to that control's events.
Option Explicit On

Imports System.Data.SqlClient
Imports DRAVANIX.Medinfras.Component.Pharmacy
Imports DRAVANIX.Common.Framework
Imports DRAVANIX.Common
Imports Telerik.Web.UI
Imports QTToIDR
Imports QTToEnglish
Imports DRAVANIX.Medinfras.Data.Common
Imports DRAVANIX.DataAccess.Base
Imports DRAVANIX.Medinfras.Data.Service

Namespace Web
Partial Public Class byrBebas2
    Inherits PageBase

    ''' <summary>
    ''' Fields are Protected so that ASP.NET can fill each one with the markup control whose ID
    ''' matches. A field with no matching control stays Nothing.
    ''' </summary>
    Protected WithEvents txtTPasienValue As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTInstansiValue As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSisaPasien As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSisaInstansi As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlData As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlKonfirmasiPiutang As System.Web.UI.WebControls.Panel
    Protected WithEvents panelPembayaranKartu As System.Web.UI.WebControls.Panel
    Protected WithEvents panelPembayaranKartu2 As System.Web.UI.WebControls.Panel
    Protected WithEvents ValidationSummary As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents creditCardDiv As System.Web.UI.WebControls.Panel
    Protected WithEvents debitCardDiv As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTunai As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlPiutang As System.Web.UI.WebControls.Panel
    Protected WithEvents panelPembayaranVoucher As System.Web.UI.WebControls.Panel
    Protected WithEvents Linkbutton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lBtnHitungPlafon As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Both lBtn fields here are typed as Button, not as LinkButton like the two fields above.
    ''' </summary>
    Protected WithEvents lBtnRePrintKwitansiDet As System.Web.UI.WebControls.Button
    Protected WithEvents lBtnRePrintKwitansiDetE As System.Web.UI.WebControls.Button
    Protected WithEvents PrintKwitansiDet As System.Web.UI.WebControls.Button
    Protected WithEvents PrintKwitansiDeteng As System.Web.UI.WebControls.Button
    Protected WithEvents txtPlafon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalBayarVoucher1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPiutangPasien As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPiutangInstansi As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnYesPiutang As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancelPiutang As System.Web.UI.WebControls.Button
    Protected WithEvents pnlVoid As System.Web.UI.WebControls.Panel
    Protected WithEvents txtVoid_nobayar As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVoid_nobayar1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVoid_nobayar2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnYesVoid As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancelVoid As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' This is a Private, per-instance string. Its initializer runs inside each constructor, after
    ''' the base call, so the value is already set when the constructor body starts.
    ''' </summary>
    Private MODULE_ID As String = "84006"
    Protected WithEvents btnRightPanelPrint As System.Web.UI.WebControls.ImageButton
    Protected WithEvents rdbCetakan As System.Web.UI.WebControls.RadioButtonList

#Region "Constructor"
    ''' <summary>
    ''' The body is empty, so construction does only two things: the implicit PageBase constructor
    ''' call, then the field initializers such as MODULE_ID.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

End Class
End Namespace
