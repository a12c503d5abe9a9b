Imports System.Web.UI

Namespace Web
    ''' <summary>
    ''' The base of the program's own user controls: the logged-on user that the login page keeps in
    ''' the session.
    ''' </summary>
    Public Class ModuleBase
        Inherits UserControl

        ''' <summary>
        ''' The row of the logged-on user, or Nothing when nobody is logged on.
        ''' </summary>
        Public ReadOnly Property MB_CacheLoggedOnUser() As DataRow
            Get
                Return CType(Session(CommonFunction.Key_CacheLoggedOnUser), DataRow)
            End Get
        End Property
    End Class
End Namespace
