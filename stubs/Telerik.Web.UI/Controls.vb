' Stands in for the Telerik.Web.UI assembly (Telerik RadControls for ASP.NET AJAX), which no
' registry serves. Only the control types the program declares are here, each one the plain
' ASP.NET control it is closest to; the program calls none of their own members.
Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    ''' <summary>Stands in for Telerik's RadComboBox: a drop-down list.</summary>
    Public Class RadComboBox
        Inherits DropDownList
    End Class

    ''' <summary>Stands in for Telerik's RadEditor (rich text editor): a text box.</summary>
    Public Class RadEditor
        Inherits TextBox
    End Class

    ''' <summary>Stands in for Telerik's RadMenu: the ASP.NET menu.</summary>
    Public Class RadMenu
        Inherits Menu
    End Class

End Namespace
