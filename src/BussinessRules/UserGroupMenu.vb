Imports System.Data.SqlClient

Namespace BussinessRules
    ''' <summary>
    ''' The rights of a user group on one menu (page): IsAllowAdd, IsAllowEdit, IsAllowDelete,
    ''' IsAllowApprove, IsAllowVoid and IsAllowPrint.
    ''' </summary>
    Public Class UserGroupMenu
        Inherits BRInteractionBase

        ''' <summary>
        ''' Both keys are held as given and read only when SelectOtorisasiMenuByUserGroupIDMenuID
        ''' builds its parameters.
        ''' </summary>
        Private _userGroupID As String
        Private _menuID As String

        Public Property UserGroupID() As String
            Get
                Return _userGroupID
            End Get
            Set(ByVal value As String)
                _userGroupID = value
            End Set
        End Property

        Public Property MenuID() As String
            Get
                Return _menuID
            End Get
            Set(ByVal value As String)
                _menuID = value
            End Set
        End Property

        ''' <summary>
        ''' The rights row comes from passing the two fields, group then menu, to the stored
        ''' procedure through the inherited ExecuteTable, so set UserGroupID and MenuID before
        ''' calling, since the fields are read as they stand.
        ''' </summary>
        Public Function SelectOtorisasiMenuByUserGroupIDMenuID() As DataTable
            Return ExecuteTable("sprs_UserGroupMenu_SelectOtorisasiMenuByUserGroupIDMenuID", _
                New SqlParameter("@UserGroupID", _userGroupID), New SqlParameter("@MenuID", _menuID))
        End Function
    End Class
End Namespace
