Imports System.Data.SqlClient
Imports DRAVANIX.BussinessRules

Namespace Common.BussinessRules
    ''' <summary>
    ''' A user with the warehouse and location that a transaction is checked against.
    ''' </summary>
    Public Class User
        Inherits Global.DRAVANIX.BussinessRules.BRInteractionBase

        Private _userID, _kdGudang, _kdLokasi, _app As String

        Public Property UserID() As String
            Get
                Return _userID
            End Get
            Set(ByVal value As String)
                _userID = value
            End Set
        End Property

        Public Property KdGudang() As String
            Get
                Return _kdGudang
            End Get
            Set(ByVal value As String)
                _kdGudang = value
            End Set
        End Property

        Public Property KdLokasi() As String
            Get
                Return _kdLokasi
            End Get
            Set(ByVal value As String)
                _kdLokasi = value
            End Set
        End Property

        Public Property App() As String
            Get
                Return _app
            End Get
            Set(ByVal value As String)
                _app = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the warehouse and location of UserID's row into KdGudang and KdLokasi and returns
        ''' the row; no row leaves them as they were.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim table As DataTable = ExecuteTable("sprs_User_SelectOneByUserID", New SqlParameter("@UserID", _userID))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                _kdGudang = ProcessNull.GetString(table.Rows(0).Item("KdGudang"))
                _kdLokasi = ProcessNull.GetString(table.Rows(0).Item("KdLokasi"))
            End If
            Return table
        End Function
    End Class
End Namespace
