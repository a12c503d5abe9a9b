Namespace Web
    ''' <summary>
    ''' The start of the program: the user ID typed in is looked up, and a known user is kept in the
    ''' session as the logged-on user (with the user group that decides the menu) before the start
    ''' page opens.
    ''' </summary>
    Partial Public Class Login
        Inherits System.Web.UI.Page

        Protected WithEvents txtUserID As TextBox
        Protected WithEvents btnLogin As Button
        Protected WithEvents lblMessage As Label

        Private Sub btnLogin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLogin.Click
            Dim userID As String = txtUserID.Text.Trim
            If userID = String.Empty Then
                lblMessage.Text = "User ID harus diisi."
                Return
            End If
            Dim user As DataTable = CommonFunction.TableUserLogin(userID)
            If user Is Nothing OrElse user.Rows.Count = 0 Then
                lblMessage.Text = "User ID " & Server.HtmlEncode(userID) & " tidak dikenal."
                Return
            End If
            Session(CommonFunction.Key_CacheLoggedOnUser) = user.Rows(0)
            Response.Redirect(PageBase.UrlBase & "/Main.aspx")
        End Sub
    End Class
End Namespace
