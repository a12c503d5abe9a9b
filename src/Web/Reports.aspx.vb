' Declares the server controls of the Reports page, a partial class derived from PageBase: panels,
' drop-down lists, text boxes paired with link buttons and required field validators, check boxes,
' radio button lists, a tree view, a toolbar and calendarModule2 controls. Every field is
' Protected and WithEvents. ASP.NET assigns each field the markup control whose ID matches its
' name, and WithEvents lets event handlers in the class attach through Handles clauses. The fields
' hold no logic of their own; the page's handlers read user input and choices from them.
Imports System
Imports Telerik.Web.UI
Imports Telerik.Web.UI.Calendar
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Component
Imports DRAVANIX.Medinfras.Web.Common.Data
Imports DRAVANIX.Medinfras.Web.Common.Function
Imports DRAVANIX.Medinfras.Web.Common.Program


Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared

Imports DRAVANIX.Medinfras.Data.Common
Imports System.Web.UI.DataVisualization.Charting

Namespace Web
    Partial Class Reports
        Inherits PageBase

#Region " Code From Designer "

        ''' <summary>
        ''' Field names must match the control IDs in the markup exactly. If an ID is renamed
        ''' without renaming the field, the field stays Nothing at run time, and the first access to
        ''' it throws a NullReferenceException.
        ''' </summary>
        Protected WithEvents CSSToolbar As CSSToolbar
        Protected WithEvents lblReportDesc As System.Web.UI.WebControls.Label
        Protected WithEvents trvReport As System.Web.UI.WebControls.TreeView
        ''' <summary>
        ''' Setting a Panel's Visible property to False stops the panel and all of its child
        ''' controls from rendering. Any RequiredFieldValidator inside a hidden panel reports itself
        ''' valid, so it does not block Page.IsValid.
        ''' </summary>
        Protected WithEvents pd1 As System.Web.UI.WebControls.Panel
        Protected WithEvents pd11 As System.Web.UI.WebControls.Panel
        Protected WithEvents pd2 As System.Web.UI.WebControls.Panel
        Protected WithEvents pd3 As System.Web.UI.WebControls.Panel
        ''' <summary>
        ''' On postback, ASP.NET restores these lists' items and selection from view state and the
        ''' posted form. If Items is refilled on every request before SelectedValue is read, the
        ''' user's choice is lost, so refilling belongs behind an IsPostBack check.
        ''' </summary>
        Protected WithEvents ddlGudangAwal As System.Web.UI.WebControls.DropDownList
        Protected WithEvents ddlGudangAkhir As System.Web.UI.WebControls.DropDownList
        Protected WithEvents ddlLokasiAwal As System.Web.UI.WebControls.DropDownList
        Protected WithEvents ddlLokasiAkhir As System.Web.UI.WebControls.DropDownList
        Protected WithEvents pd10 As System.Web.UI.WebControls.Panel
        Protected WithEvents pd8 As System.Web.UI.WebControls.Panel
        Protected WithEvents pd17 As System.Web.UI.WebControls.Panel
        ''' <summary>
        ''' The Global prefix makes the type name resolve from the root namespace. Without it,
        ''' DRAVANIX.Web inside namespace DRAVANIX.Web could be looked up relative to the current
        ''' namespace instead.
        ''' </summary>
        Protected WithEvents calStart As Global.DRAVANIX.Web.calendarModule2
        Protected WithEvents calEnd As Global.DRAVANIX.Web.calendarModule2
        Protected WithEvents calStart2 As Global.DRAVANIX.Web.calendarModule2
        Protected WithEvents calEnd2 As Global.DRAVANIX.Web.calendarModule2
        Protected WithEvents calDate As Global.DRAVANIX.Web.calendarModule2
        ''' <summary>
        ''' The fields from here on largely come in LinkButton, TextBox and RequiredFieldValidator
        ''' groups that share a name suffix. A RequiredFieldValidator fails when its validated
        ''' control is empty, holds only whitespace or still equals InitialValue. A LinkButton's
        ''' CausesValidation defaults to True, so clicking one runs the page validators unless that
        ''' property is turned off.
        ''' </summary>
        Protected WithEvents lbtnGudangAwal As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtGudangAwal As System.Web.UI.WebControls.TextBox
        Protected WithEvents rfldGudangAwal As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents lbtnGudangAkhir As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtGudangAkhir As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtUser As System.Web.UI.WebControls.TextBox
        Protected WithEvents rfldGudangAkhir As System.Web.UI.WebControls.RequiredFieldValidator
        ''' <summary>
        ''' A Button also runs validation by default. The preview click reaches its server handler
        ''' only after every validator in the same ValidationGroup passes, whether the check happens
        ''' in the browser or on the server.
        ''' </summary>
        Protected WithEvents btnPreview1 As System.Web.UI.WebControls.Button
        Protected WithEvents lbtnItemMulai As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtItemMulai As System.Web.UI.WebControls.TextBox
        Protected WithEvents rfldItemMulai As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents lbtnItemSampai As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtItemSampai As System.Web.UI.WebControls.TextBox
        Protected WithEvents rfldItemSampai As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents lbtnGudangAsal As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtGudangAsal As System.Web.UI.WebControls.TextBox
        Protected WithEvents rfldGudangAsal As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents lbtnGudangTujuan As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtGudangTujuan As System.Web.UI.WebControls.TextBox
        Protected WithEvents rfldGudangTujuan As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents lbtnGudangStart As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtGudangStart As System.Web.UI.WebControls.TextBox
        Protected WithEvents rfldGudangStart As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents lbtnGudangEnd As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtGudangEnd As System.Web.UI.WebControls.TextBox
        Protected WithEvents rfldGudangEnd As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents ddlJenisAdjust As System.Web.UI.WebControls.DropDownList
        Protected WithEvents ddlGrpStart As System.Web.UI.WebControls.DropDownList
        Protected WithEvents ddlGrpEnd As System.Web.UI.WebControls.DropDownList
        Protected WithEvents pd5 As System.Web.UI.WebControls.Panel
        Protected WithEvents pd9 As System.Web.UI.WebControls.Panel
        Protected WithEvents ddlJenisDistribusi As System.Web.UI.WebControls.DropDownList
        ''' <summary>
        ''' chkAllAdjust, chkAllDist and chkAllGrp share name suffixes with ddlJenisAdjust,
        ''' ddlJenisDistribusi and the ddlGrpStart and ddlGrpEnd pair. A CheckBox posts back by
        ''' itself only when AutoPostBack is set. Otherwise its Checked state reaches the server
        ''' with the next submit.
        ''' </summary>
        Protected WithEvents chkAllAdjust As System.Web.UI.WebControls.CheckBox
        Protected WithEvents chkAllDist As System.Web.UI.WebControls.CheckBox
        Protected WithEvents chkAllGrp As System.Web.UI.WebControls.CheckBox
        Protected WithEvents lbtnSuppStart As System.Web.UI.WebControls.LinkButton
        Protected WithEvents rfldSuppStart As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents lbtnSuppEnd As System.Web.UI.WebControls.LinkButton
        Protected WithEvents rfldSuppEnd As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents txtSuppStart As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtSuppEnd As System.Web.UI.WebControls.TextBox
        Protected WithEvents pd7 As System.Web.UI.WebControls.Panel

#End Region

        ''' <summary>
        ''' Fields declared after the designer region follow the same Protected WithEvents pattern
        ''' and the same rule that field names must match control IDs.
        ''' </summary>
        Protected WithEvents chkAllItemCR As System.Web.UI.WebControls.CheckBox
        Protected WithEvents pd35 As System.Web.UI.WebControls.Panel
        ''' <summary>
        ''' rbPasienType and rbPasienTypeCR are declared as DropDownList despite their prefix.
        ''' DropDownList and RadioButtonList both derive from ListControl, so SelectedValue and
        ''' SelectedIndex work on either. Code that casts these fields to RadioButtonList would
        ''' fail.
        ''' </summary>
        Protected WithEvents rbPasienType As System.Web.UI.WebControls.DropDownList
        ''' <summary>
        ''' Most fields ending in CR have a counterpart of the same type without the suffix, such as
        ''' pd35 and pd35CR or ddlPdLine and ddlPdLineCR. A change to one group's controls may
        ''' therefore need a matching change to the other. chkAllItemCR has no unsuffixed
        ''' counterpart.
        ''' </summary>
        Protected WithEvents pd35CR As System.Web.UI.WebControls.Panel
        Protected WithEvents rbPasienTypeCR As System.Web.UI.WebControls.DropDownList
        Protected WithEvents pd6 As System.Web.UI.WebControls.Panel
        ''' <summary>
        ''' A RadioButtonList reports a SelectedIndex of -1 when no item is selected. Code that
        ''' reads SelectedItem without checking the index first would dereference Nothing.
        ''' </summary>
        Protected WithEvents rbResepType As System.Web.UI.WebControls.RadioButtonList
        Protected WithEvents ddlResepShift As System.Web.UI.WebControls.DropDownList
        Protected WithEvents pd37 As System.Web.UI.WebControls.Panel
        Protected WithEvents pd36 As System.Web.UI.WebControls.Panel
        Protected WithEvents rbPembelian As System.Web.UI.WebControls.RadioButtonList
        Protected WithEvents lbtnInstansiAwal As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtInstansiAwal As System.Web.UI.WebControls.TextBox
        Protected WithEvents rfldInstansiAwal As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents lbtnInstansiAkhir As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtInstansiAkhir As System.Web.UI.WebControls.TextBox
        Protected WithEvents rfldInstansiAkhir As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents pd18 As System.Web.UI.WebControls.Panel
        Protected WithEvents ddlktrItem As System.Web.UI.WebControls.DropDownList
        Protected WithEvents pd50 As System.Web.UI.WebControls.Panel
        Protected WithEvents pd51 As System.Web.UI.WebControls.Panel
        Protected WithEvents ddljnsItem As System.Web.UI.WebControls.DropDownList
        Protected WithEvents chkAllJnsItem As System.Web.UI.WebControls.CheckBox
        ''' <summary>
        ''' pdSupplier groups a LinkButton, a TextBox, a RequiredFieldValidator and an all-items
        ''' CheckBox, and pdSupplierCR, pdDokter and the PdLine panels repeat similar groupings.
        ''' These fields use the lnk and rfl prefixes where earlier groups use lbtn and rfld.
        ''' </summary>
        Protected WithEvents pdSupplier As System.Web.UI.WebControls.Panel
        Protected WithEvents lnkSupplier As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtSupplier As System.Web.UI.WebControls.TextBox
        Protected WithEvents rflSupplier As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents chkAllSupplier As System.Web.UI.WebControls.CheckBox
        Protected WithEvents pdSupplierCR As System.Web.UI.WebControls.Panel
        Protected WithEvents lnkSupplierCR As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtSupplierCR As System.Web.UI.WebControls.TextBox
        Protected WithEvents rflSupplierCR As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents chkAllSupplierCR As System.Web.UI.WebControls.CheckBox
        Protected WithEvents pdPdLine As System.Web.UI.WebControls.Panel
        Protected WithEvents ddlPdLine As System.Web.UI.WebControls.DropDownList
        Protected WithEvents chkAllPdLine As System.Web.UI.WebControls.CheckBox
        Protected WithEvents pdPdLineCR As System.Web.UI.WebControls.Panel
        Protected WithEvents ddlPdLineCR As System.Web.UI.WebControls.DropDownList
        Protected WithEvents chkAllPdLineCR As System.Web.UI.WebControls.CheckBox
        Protected WithEvents pdBagian As System.Web.UI.WebControls.Panel
        Protected WithEvents ddlBagian As System.Web.UI.WebControls.DropDownList
        Protected WithEvents chkAllBagian As System.Web.UI.WebControls.CheckBox
        Protected WithEvents pdStatusPermintaan As System.Web.UI.WebControls.Panel
        ''' <summary>
        ''' rbStatusPermintaan, rbStatusApproval, rbStatusOutstanding and rbSelisih are each
        ''' declared next to their own panel, so each choice can be shown or hidden by its panel's
        ''' Visible property.
        ''' </summary>
        Protected WithEvents rbStatusPermintaan As System.Web.UI.WebControls.RadioButtonList
        Protected WithEvents pdStatusApproval As System.Web.UI.WebControls.Panel
        Protected WithEvents rbStatusApproval As System.Web.UI.WebControls.RadioButtonList
        Protected WithEvents pdStatusOutstanding As System.Web.UI.WebControls.Panel
        Protected WithEvents rbStatusOutstanding As System.Web.UI.WebControls.RadioButtonList
        Protected WithEvents pdSelisih As System.Web.UI.WebControls.Panel
        Protected WithEvents rbSelisih As System.Web.UI.WebControls.RadioButtonList
        Protected WithEvents pdTrans As System.Web.UI.WebControls.Panel
        Protected WithEvents ddlTrans As System.Web.UI.WebControls.DropDownList
        Protected WithEvents chkAllTrans As System.Web.UI.WebControls.CheckBox
        Protected WithEvents pdDokter As System.Web.UI.WebControls.Panel
        Protected WithEvents lnkDokter As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtDokter As System.Web.UI.WebControls.TextBox
        Protected WithEvents rflDokter As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents chkAllDokter As System.Web.UI.WebControls.CheckBox
        ''' <summary>
        ''' pdkontrak pairs lbtnKodeProdusen and lbtnNoKontrak with text boxes but declares no
        ''' RequiredFieldValidator fields for them. The required check used by the earlier groups
        ''' has no field here for code to reference.
        ''' </summary>
        Protected WithEvents pdkontrak As System.Web.UI.WebControls.Panel
        Protected WithEvents lbtnKodeProdusen As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtKodeProdusen As System.Web.UI.WebControls.TextBox
        Protected WithEvents lbtnNoKontrak As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtNoKontrak As System.Web.UI.WebControls.TextBox


    End Class
End Namespace
