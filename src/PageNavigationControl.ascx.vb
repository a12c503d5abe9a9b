Partial Public Class PageNavigationControl
    Inherits System.Web.UI.Page

End Class
