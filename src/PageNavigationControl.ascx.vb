Partial Public Class PageNavigationControl
    Inherits System.Web.UI.UserControl

End Class
