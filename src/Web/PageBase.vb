Imports System.Web
Imports System.Web.UI

Namespace Web
    ''' <summary>
    ''' The base of the program's pages: the logged-on user kept by the login page in the session,
    ''' the site address of the pages, and the user group's rights on a page (its menu ID). A
    ''' visitor who is not logged on is sent to the login page.
    ''' </summary>
    Public Class PageBase
        Inherits Page

        ''' <summary>
        ''' The address of the folder of the pages (src/Web) on this site, e.g. "/Web".
        ''' </summary>
        Public Shared ReadOnly Property UrlBase() As String
            Get
                Return (HttpRuntime.AppDomainAppVirtualPath & "").TrimEnd("/"c) & "/Web"
            End Get
        End Property

        Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
            If PB_CacheLoggedOnUser Is Nothing Then
                Response.Redirect(UrlBase & "/Login.aspx", True)
            End If
            MyBase.OnPreInit(e)
        End Sub

        ''' <summary>
        ''' The row of the logged-on user (UserID, UserName, UserGroupID, KdGudang, KdLokasi), or
        ''' Nothing when nobody is logged on.
        ''' </summary>
        Public ReadOnly Property PB_CacheLoggedOnUser() As DataRow
            Get
                Return CType(Session(CommonFunction.Key_CacheLoggedOnUser), DataRow)
            End Get
        End Property

        Public ReadOnly Property LoggedOnUserID() As String
            Get
                Return CStr(PB_CacheLoggedOnUser("UserID"))
            End Get
        End Property

        Public ReadOnly Property LoggedOnUserGroupID() As String
            Get
                Return CStr(PB_CacheLoggedOnUser("UserGroupID"))
            End Get
        End Property

        ''' <summary>
        ''' The page access check: True when the logged-on user's group has the menu of
        ''' <paramref name="moduleId"/> among its rights.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal moduleId As String) As Boolean
            Get
                Return CommonFunction.TableMenuAuthorization(LoggedOnUserGroupID, HisConfiguration.AppId).Select("MenuID = '" & moduleId.Replace("'", "''") & "'").Length > 0
            End Get
        End Property

        Private Function MenuRight(ByVal moduleId As String, ByVal rightColumn As String) As Boolean
            Dim rights As New BussinessRules.UserGroupMenu
            rights.UserGroupID = LoggedOnUserGroupID
            rights.MenuID = moduleId
            Dim table As DataTable = rights.SelectOtorisasiMenuByUserGroupIDMenuID()
            rights.Dispose()
            Return table IsNot Nothing AndAlso table.Rows.Count > 0 AndAlso ProcessNull.GetBoolean(table.Rows(0)(rightColumn))
        End Function

        Public Function AllowEdit(ByVal moduleId As String) As Boolean
            Return MenuRight(moduleId, "IsAllowEdit")
        End Function

        Public Function AllowDelete(ByVal moduleId As String) As Boolean
            Return MenuRight(moduleId, "IsAllowDelete")
        End Function
    End Class
End Namespace
