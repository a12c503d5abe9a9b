' Web page class whose Load handler is empty, so no server-side work runs when it loads.
Partial Public Class KonfirmasiVoid
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
