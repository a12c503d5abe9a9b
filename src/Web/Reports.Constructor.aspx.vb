' Part of a PageBase-derived page class; it adds two private string fields and a constructor with
' no body of its own.
Imports System.Data.SqlClient
Imports Telerik.Web.UI
Imports System.Web.UI.WebControls

Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Medinfras.Common

Namespace Web
Partial Public Class Reports
    Inherits PageBase
    ''' <summary>
    ''' Both fields start as an empty string rather than Nothing.
    ''' </summary>
    Private _kdgudang As String = String.Empty
    Private _kdlokasi As String = String.Empty

    Public Sub New()
    End Sub
End Class
End Namespace
