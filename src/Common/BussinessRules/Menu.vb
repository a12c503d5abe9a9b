Imports System.Data.SqlClient

Namespace Common.BussinessRules
    ''' <summary>
    ''' The menu of a user group: the menu rows it has rights on, with MenuID, ParentMenuID,
    ''' Caption, Url, ImageUrl, HeaderDetail, Line and counter.
    ''' </summary>
    Public Class Menu
        Inherits Global.DRAVANIX.BussinessRules.BRInteractionBase

        Public Function SelectMenuAuthorizationByUserGroupID(ByVal userGroupID As String, ByVal appID As String) As DataTable
            Return ExecuteTable("sprs_UserGroupMenu_SelectMenuAuthorizationByUserGroupID", _
                New SqlParameter("@UserGroupID", userGroupID), New SqlParameter("@AppID", appID))
        End Function
    End Class
End Namespace
