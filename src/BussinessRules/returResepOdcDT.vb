' Maps one detail row onto stored procedures named spfm_ReturResepOdcDt_*: callers fill the
' properties, then call Insert, Update, Delete, DeleteByNoBukti or SelectAll. The private fields
' are the shared state, and each write method copies them into a fresh SqlCommand as input
' parameters at the moment of the call. Every method opens the inherited _mainConnection itself
' and closes it in Finally, so no connection stays open between calls. Exceptions are published
' through ExceptionManager and not rethrown, so the Boolean or DataTable result is the caller's
' only sign of failure.
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
''' <summary>
''' One instance carries one row at a time. Set every needed property before calling a write method,
''' because the method sends whatever the fields hold at that moment, including values left from an
''' earlier call.
''' </summary>
Public Class returResepOdcDT
    Inherits BRInteractionBase


    ''' <summary>
    ''' Document number sent as Char(10). Together with _counter it picks the single row for Update
    ''' and Delete; on its own it is the only key DeleteByNoBukti sends.
    ''' </summary>
    Private _nobukti As SqlString

    ''' <summary>
    ''' Sent as UniqueIdentifier by Update and Delete only; Insert does not pass it. Its setter is
    ''' one of the few that accept SqlGuid.Null.
    ''' </summary>
    Private _counter As SqlGuid

    Private _kdbarang As SqlString

    Private _qtysatuan As SqlDouble

    Private _satuan As SqlString

    Private _hargajual As SqlMoney

    Private _selisih As SqlMoney

    Private _diskonpc As SqlDouble

    Private _diskonrp As SqlDouble

    ''' <summary>
    ''' The only date field. Its setter accepts SqlDateTime.Null, unlike most other properties.
    ''' </summary>
    Private _expired As SqlDateTime

    Private _buktirsp As SqlString

    Private _posting As SqlBoolean

    Private _qtykemasR As SqlDouble

    Private _embalaceR As SqlDouble

    Private _kemasR As SqlString

    Private _qtykemasO As SqlDouble

    Private _embalaceO As SqlDouble

    Private _kemasO As SqlString

    Private _uangR As SqlDouble

    Private _kduangR As SqlString

    Private _jumlah As SqlMoney

    Private _Ex As Exception

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Hands the connection string to the base class. Every method here runs against the inherited
    ''' _mainConnection, not a connection made in this class.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        MyBase.ConnectionString = strConnectionString
    End Sub

#Region "Method"

    Public Overrides Function Insert() As Boolean
        Dim oReturn As Boolean
        Dim oCommand As New SqlClient.SqlCommand

        oCommand.CommandText = "spfm_ReturResepOdcDt_Insert"
        oCommand.CommandType = CommandType.StoredProcedure
        oCommand.Connection = _mainConnection

        Try
            ' Arguments are name, type, size, direction, nullable flag, precision, scale, source
            ' column, row version and value. Source column and row version play no part here,
            ' because the value is given directly rather than read from a DataRow.
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._nobukti))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._kdbarang))
            ' Float parameters use size 8 and precision 38, the figures for SQL float.
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fqtysatuan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._qtysatuan))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._satuan))
            ' Money parameters use precision 19 and scale 4, matching SQL money. The SqlMoney
            ' fields therefore pass without rescaling.
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@curhargajual", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, Me._hargajual))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@curselisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, Me._selisih))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._diskonpc))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fdiskonrp", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._diskonrp))
            ' DateTime uses precision 23 and scale 3, the layout of SQL datetime.
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, Me._expired))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@sbuktirsp", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._buktirsp))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, Me._posting))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fqtykemasr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._qtykemasR))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fembalacer", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._embalaceR))
            ' The kemas and kduang codes are declared as Char(5), half the width of the Char(10)
            ' keys and unit.
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@skemasr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._kemasR))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fqtykemaso", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._qtykemasO))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fembalaceo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._embalaceO))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@skemaso", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._kemasO))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._uangR))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@skduangr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._kduangR))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, Me._jumlah))
            ' The connection opens only after all parameters are built. A failure while adding
            ' parameters therefore never leaves it open.
            Me._mainConnection.Open()
            oCommand.ExecuteNonQuery()
            ' A Return inside Try still runs Finally. The connection is closed and the command
            ' disposed before the caller sees True.
            Return True

        Catch ex As Exception
            ' The exception is published and swallowed here. Control falls out of the function,
            ' and the caller sees False.
            ExceptionManager.Publish(ex)
        Finally
            ' This runs even when Open itself failed. Closing an already closed SqlConnection does
            ' nothing, so Finally cannot throw for that reason.
            Me._mainConnection.Close()
            oCommand.Dispose()
        End Try
    End Function

    Public Overrides Function Update() As Boolean
        Dim oReturn As Boolean
        Dim oCommand As New SqlClient.SqlCommand

        oCommand.CommandText = "spfm_ReturResepOdcDt_Update"
        oCommand.CommandType = CommandType.StoredProcedure
        oCommand.Connection = _mainConnection

        Try
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._nobukti))
            ' Parameters are bound by name for a stored procedure, not by position. The names must
            ' match the procedure's, but their order here does not matter.
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._counter))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._kdbarang))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fqtysatuan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._qtysatuan))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._satuan))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@curhargajual", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, Me._hargajual))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@curselisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, Me._selisih))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._diskonpc))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fdiskonrp", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._diskonrp))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, Me._expired))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@sbuktirsp", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._buktirsp))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, Me._posting))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fqtykemasr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._qtykemasR))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fembalacer", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._embalaceR))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@skemasr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._kemasR))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fqtykemaso", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._qtykemasO))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fembalaceo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._embalaceO))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@skemaso", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._kemasO))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, Me._uangR))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@skduangr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._kduangR))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, Me._jumlah))
            Me._mainConnection.Open()
            ' The row count returned here is ignored. Success only means the procedure ran without
            ' an exception.
            oCommand.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            Me._mainConnection.Close()
            oCommand.Dispose()
        End Try
    End Function

    Public Overrides Function Delete() As Boolean
        Dim oReturn As Boolean
        Dim oCommand As New SqlClient.SqlCommand

        oCommand.CommandText = "spfm_ReturResepOdcDt_Delete"
        oCommand.CommandType = CommandType.StoredProcedure
        oCommand.Connection = _mainConnection

        Try
            ' Only the two key fields are added, so the other properties may hold anything when
            ' Delete is called.
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._nobukti))
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._counter))
            Me._mainConnection.Open()
            oCommand.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            Me._mainConnection.Close()
            oCommand.Dispose()
        End Try
    End Function

    Public Function DeleteByNoBukti() As Boolean
        Dim oReturn As Boolean
        Dim oCommand As New SqlClient.SqlCommand

        oCommand.CommandText = "spfm_ReturResepOdcDt_DeleteByNoBukti"
        oCommand.CommandType = CommandType.StoredProcedure
        oCommand.Connection = _mainConnection

        Try
            ' The single parameter uses the same name and Char(10) type as in the other methods,
            ' so one _nobukti value serves every call.
            oCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._nobukti))
            Me._mainConnection.Open()
            oCommand.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            Me._mainConnection.Close()
            oCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads no field as a filter and fills a DataTable named fm_dtreturrspodc from
    ''' spfm_ReturResepOdcDt_SelectAll. If anything throws, oReturn is never assigned and the method
    ''' returns Nothing rather than an empty table, so callers must check for Nothing before using
    ''' the result.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim oReturn As DataTable
        Dim oCommand As New SqlClient.SqlCommand

        oCommand.CommandText = "spfm_ReturResepOdcDt_SelectAll"
        oCommand.CommandType = CommandType.StoredProcedure

        Dim odt As New DataTable("fm_dtreturrspodc")
        ' The adapter is built around oCommand before the connection is assigned. This works
        ' because Fill reads the command's connection only when it runs.
        Dim oda As New SqlClient.SqlDataAdapter(oCommand)

        oCommand.Connection = _mainConnection

        Try
            ' The connection is opened explicitly. Fill leaves a connection it found open still
            ' open, so the Close in Finally is what releases it.
            _mainConnection.Open()
            oda.Fill(odt)
            ' The table is assigned only after Fill returns. A failure partway through therefore
            ' never hands back a half-filled table.
            oReturn = odt
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            oCommand.Dispose()
            ' Only the command and adapter are disposed here. The DataTable goes to the caller,
            ' who then owns it.
            oda.Dispose()
        End Try

        Return oReturn
    End Function

#End Region

#Region " Class Property Declarations "
    ''' <summary>
    ''' The setter checks only IsNull; the length and content of the value are not checked. The
    ''' getter can still return SqlString.Null if the setter was never called, because a fresh
    ''' SqlString field starts as Null.
    ''' </summary>
    Public Property Nobukti() As SqlString
        Get
            Return (Me._nobukti)
        End Get
        Set(ByVal Value As SqlString)
            ' Throws ArgumentOutOfRangeException, not ArgumentNullException, for a null value.
            ' Callers that catch by type must use this one.
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
            End If
            Me._nobukti = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike Nobukti, no null check is made here, so a Null counter can reach Update and Delete.
    ''' </summary>
    Public Property Counter() As SqlGuid
        Get
            Return (Me._counter)
        End Get
        Set(ByVal Value As SqlGuid)
            Me._counter = Value
        End Set
    End Property

    Public Property Kdbarang() As SqlString
        Get
            Return (Me._kdbarang)
        End Get
        Set(ByVal Value As SqlString)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
            End If
            Me._kdbarang = Value
        End Set
    End Property

    Public Property Satuan() As SqlString
        Get
            Return (Me._satuan)
        End Get
        Set(ByVal Value As SqlString)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
            End If
            Me._satuan = Value
        End Set
    End Property

    ''' <summary>
    ''' Only null is rejected. Zero and negative quantities pass through unchanged to the
    ''' procedures.
    ''' </summary>
    Public Property QtySatuan() As SqlDouble
        Get
            Return (Me._qtysatuan)
        End Get
        Set(ByVal Value As SqlDouble)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("QtySatuan", "QtySatuan can't be NULL")
            End If
            Me._qtysatuan = Value
        End Set
    End Property

    Public Property HargaJual() As SqlMoney
        Get
            Return (Me._hargajual)
        End Get
        Set(ByVal Value As SqlMoney)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("HargaJual", "HargaJual can't be NULL")
            End If
            Me._hargajual = Value
        End Set
    End Property

    Public Property Selisih() As SqlMoney
        Get
            Return (Me._selisih)
        End Get
        Set(ByVal Value As SqlMoney)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("Selisih", "Selisih can't be NULL")
            End If
            Me._selisih = Value
        End Set
    End Property

    ''' <summary>
    ''' No range check is made here, and nothing ties this value to DiskonRp; both are sent as
    ''' given.
    ''' </summary>
    Public Property DiskonPc() As SqlDouble
        Get
            Return (Me._diskonpc)
        End Get
        Set(ByVal Value As SqlDouble)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("DiskonPc", "DiskonPc can't be NULL")
            End If
            Me._diskonpc = Value
        End Set
    End Property

    Public Property DiskonRp() As SqlDouble
        Get
            Return (Me._diskonrp)
        End Get
        Set(ByVal Value As SqlDouble)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("DiskonRp", "DiskonRp can't be NULL")
            End If
            Me._diskonrp = Value
        End Set
    End Property

    Public Property Expired() As SqlDateTime
        Get
            Return (Me._expired)
        End Get
        Set(ByVal Value As SqlDateTime)
            Me._expired = Value
        End Set
    End Property

    ''' <summary>
    ''' The same null rule as Nobukti applies: an unassigned field is still Null and is sent that
    ''' way.
    ''' </summary>
    Public Property BuktiRsp() As SqlString
        Get
            Return (Me._buktirsp)
        End Get
        Set(ByVal Value As SqlString)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("BuktiRsp", "BuktiRsp can't be NULL")
            End If
            Me._buktirsp = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts SqlBoolean.Null as well as True and False, so three states are possible.
    ''' </summary>
    Public Property Posting() As SqlBoolean
        Get
            Return (Me._posting)
        End Get
        Set(ByVal Value As SqlBoolean)
            Me._posting = Value
        End Set
    End Property

    Public Property QtyKemasR() As SqlDouble
        Get
            Return (Me._qtykemasR)
        End Get
        Set(ByVal Value As SqlDouble)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("QtyKemasR", "QtyKemasR can't be NULL")
            End If
            Me._qtykemasR = Value
        End Set
    End Property

    Public Property EmbalaceR() As SqlDouble
        Get
            Return (Me._embalaceR)
        End Get
        Set(ByVal Value As SqlDouble)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("EmbalaceR", "EmbalaceR can't be NULL")
            End If
            Me._embalaceR = Value
        End Set
    End Property

    Public Property KemasR() As SqlString
        Get
            Return (Me._kemasR)
        End Get
        Set(ByVal Value As SqlString)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("KemasR", "KemasR can't be NULL")
            End If
            Me._kemasR = Value
        End Set
    End Property

    Public Property QtyKemasO() As SqlDouble
        Get
            Return (Me._qtykemasO)
        End Get
        Set(ByVal Value As SqlDouble)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("QtyKemasO", "QtyKemasO can't be NULL")
            End If
            Me._qtykemasO = Value
        End Set
    End Property

    Public Property EmbalaceO() As SqlDouble
        Get
            Return (Me._embalaceO)
        End Get
        Set(ByVal Value As SqlDouble)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("EmbalaceO", "EmbalaceO can't be NULL")
            End If
            Me._embalaceO = Value
        End Set
    End Property

    Public Property KemasO() As SqlString
        Get
            Return (Me._kemasO)
        End Get
        Set(ByVal Value As SqlString)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("KemasO", "KemasO can't be NULL")
            End If
            Me._kemasO = Value
        End Set
    End Property

    ''' <summary>
    ''' Held as SqlDouble and sent as Float, while Jumlah, HargaJual and Selisih use SqlMoney.
    ''' </summary>
    Public Property UangR() As SqlDouble
        Get
            Return (Me._uangR)
        End Get
        Set(ByVal Value As SqlDouble)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("UangR", "UangR can't be NULL")
            End If
            Me._uangR = Value
        End Set
    End Property

    Public Property KdUangR() As SqlString
        Get
            Return (Me._kduangR)
        End Get
        Set(ByVal Value As SqlString)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("KdUangR", "KdUangR can't be NULL")
            End If
            Me._kduangR = Value
        End Set
    End Property

    ''' <summary>
    ''' Only null is rejected. No check ties Jumlah to QtySatuan, HargaJual or the discounts, so any
    ''' consistency between them depends on the caller.
    ''' </summary>
    Public Property Jumlah() As SqlMoney
        Get
            Return (Me._jumlah)
        End Get
        Set(ByVal Value As SqlMoney)
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
            End If
            Me._jumlah = Value
        End Set
    End Property

#End Region

End Class
End Namespace
