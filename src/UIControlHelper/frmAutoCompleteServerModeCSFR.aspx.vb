' On load, finds the control txtSearchView and, when its runtime type is
' Telerik.Web.UI.RadComboBox, assigns it to a RadComboBox local, which Option Strict Off allows
' without an explicit cast.
Option Strict Off

Imports DRAVANIX
Imports Telerik.Web.UI

Namespace Global.UIControlHelper
Partial Class frmAutoCompleteServerModeCSFR
    Inherits System.Web.UI.Page
    Public index As Integer = 1

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim combo As System.Web.UI.Control = Page.FindControl("txtSearchView")
        If (combo IsNot Nothing) Then
            If (combo.GetType().ToString() = "Telerik.Web.UI.RadComboBox") Then
                Dim rad As Telerik.Web.UI.RadComboBox = combo
            End If
        End If
    End Sub

End Class
End Namespace
