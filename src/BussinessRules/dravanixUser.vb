Imports System.Data.SqlClient

Namespace BussinessRules
    ''' <summary>
    ''' A user of the program: user ID, name, user group and default warehouse and location.
    ''' </summary>
    Public Class dravanixUser
        Inherits BRInteractionBase

        Private _userID As String

        Public Property UserID() As String
            Get
                Return _userID
            End Get
            Set(ByVal value As String)
                _userID = value
            End Set
        End Property

        ''' <summary>
        ''' The row of UserID (UserID, UserName, UserGroupID, KdGudang, KdLokasi, App); no row when
        ''' there is no such user.
        ''' </summary>
        Public Function SelectOneByUserID() As DataTable
            Return ExecuteTable("sprs_User_SelectOneByUserID", New SqlParameter("@UserID", _userID))
        End Function
    End Class
End Namespace
