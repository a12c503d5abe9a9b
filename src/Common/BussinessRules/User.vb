Namespace Common.BussinessRules
    ''' <summary>
    ''' A user with the warehouse and location that a transaction is checked against.
    ''' </summary>
    Public Class User
        Inherits Global.DRAVANIX.BussinessRules.BRInteractionBase

        ''' <summary>
        ''' One clause declares all four fields As String; they hold only what callers assign, since
        ''' the class has no method that loads or checks them.
        ''' </summary>
        Private _userID, _kdGudang, _kdLokasi, _app As String

        Public Property UserID() As String
            Get
                Return _userID
            End Get
            Set(ByVal value As String)
                _userID = value
            End Set
        End Property

        ''' <summary>
        ''' A warehouse code and a location code go together, as
        ''' Methods.OtorisasiUserGroupGudangLokasi takes both. Nothing here checks that KdLokasi
        ''' belongs to KdGudang.
        ''' </summary>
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
    End Class
End Namespace
