' Wraps the spfm_TFKonsinyasiDT stored procedures. Callers set key fields through the properties
' and then call a method. The method builds a stored-procedure command from those fields, runs it
' on the inherited _mainConnection and returns a flag or a DataTable. Every working method opens
' that connection just before executing and closes it in Finally, so one instance can run only one
' call at a time. Failures are published through ExceptionManager instead of thrown, so callers
' see False or Nothing rather than an exception. Delete matches on noterima, counter and kdbarang
' together, while the reads filter by noterima or by kdsupplier.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class TFKonsinyasiDT
    Inherits BRInteractionBase

#Region " Private Variables "
    Private _noterima As SqlTypes.SqlString
    Private _kdbarang As SqlTypes.SqlString
    Private _kdsupplier As SqlTypes.SqlString
    Private _satuan As SqlTypes.SqlString
    Private _diskonpc As SqlTypes.SqlDouble
    Private _qtyTF As SqlTypes.SqlDouble
    Private _faktor As SqlTypes.SqlDouble
    Private _qtysisa As SqlTypes.SqlDouble
    Private _harga As SqlTypes.SqlMoney
    Private _diskonrp As SqlTypes.SqlMoney
    ''' <summary>
    ''' Together with _noterima and _kdbarang it picks the row Delete removes.
    ''' </summary>
    Private _counter As SqlTypes.SqlGuid
    Private _Ex As SqlException


#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Only stores the connection string on the base class; nothing is opened until a method calls
    ''' _mainConnection.Open.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub
#End Region

#Region " Methods "
    Public Overrides Function Insert() As Boolean
    End Function

    Public Overrides Function Update() As Boolean
    End Function

    Public Overrides Function Delete() As Boolean
        ' Set NoTerima, Counter and Kdbarang before calling, because each is sent exactly as it
        ' stands in its field.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_TFKonsinyasiDT_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            ' Char parameters with size 10: a longer value is cut to 10 characters when sent, so
            ' keys must fit that width.
            cmdToExecute.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            ' Opened only after the parameters are built, so a failure while adding them still
            ' reaches Finally, where Close on an unopened connection does nothing.
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            ' True only means the procedure ran without error; the affected-row count from
            ' ExecuteNonQuery is discarded, so a key that matches nothing still returns True.
            Return True
        Catch ex As Exception
            ' The error is published, not rethrown; this path has no Return, so the function
            ' yields its default value, False.
            ExceptionManager.Publish(ex)
        Finally
            ' Runs on every path, so the shared connection is closed before the next method opens
            ' it again.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    Public Function DeleteByNoPesan() As Boolean
    End Function

    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
    End Function

    Public Function SelectByKdBarang() As DataTable
    End Function

    Public Function SelectByNoTerima(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_TFKonsinyasiDT_SelectByNoTerima"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim dt As DataTable = New DataTable("fm_dttfkonsinyasi")
        ' The adapter wraps this same command object, so the connection and parameter set up below
        ' are what Fill uses.
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            ' Because the connection is opened here, Fill leaves it open afterwards; Finally is
            ' what closes it.
            _mainConnection.Open()
            ' A NoTerima with no matching rows gives an empty table, not Nothing.
            adapter.Fill(dt)

            ' Fill the dataset.
            Return dt
        Catch ex As Exception
            ' After publishing, the function returns Nothing, so callers must check for Nothing
            ' before reading rows.
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            ' The returned table doesn't depend on the command or adapter, so disposing both here
            ' leaves it usable.
            adapter.Dispose()
        End Try
    End Function

    Public Overrides Function SelectAll() As DataTable
    End Function

    ''' <summary>
    ''' Same open, fill and close pattern as SelectByNoTerima, but it filters on KdSupplier, which
    ''' must be set first.
    ''' </summary>
    Public Function SelectForSalinFakturKonsinyasi() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_TFKonsinyasiDT_SelectForSalinFakturKonsinyasi"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim dt As DataTable = New DataTable("fm_dttfkonsinyasi")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
            _mainConnection.Open()
            adapter.Fill(dt)

            ' Fill the dataset.
            Return dt
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Differs from SelectForSalinFakturKonsinyasi only in the procedure it calls; both send
    ''' KdSupplier and return Nothing after a published error.
    ''' </summary>
    Public Function SelectForPengembalianKonsinyasi() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_TFKonsinyasiDT_SelectForPengembalianKonsinyasi"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim dt As DataTable = New DataTable("fm_dttfkonsinyasi")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
            _mainConnection.Open()
            adapter.Fill(dt)

            ' Fill the dataset.
            Return dt
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function
#End Region

#Region " Properties "
    ''' <summary>
    ''' This setter, and every other setter in the class except Counter's, throws
    ''' ArgumentOutOfRangeException on a null value, so once set these fields can't be put back to
    ''' null through the properties.
    ''' </summary>
    Public Property NoTerima() As SqlTypes.SqlString
        Get
            Return _noterima
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("NoTerima", "NoTerima can't be NULL")
            _noterima = Value
        End Set
    End Property

    ''' <summary>
    ''' Counter is the one property here that accepts a null SqlGuid.
    ''' </summary>
    Public Property Counter() As SqlTypes.SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlTypes.SqlGuid)
            _counter = Value
        End Set
    End Property

    Public Property Kdbarang() As SqlTypes.SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
            _kdbarang = Value
        End Set
    End Property

    Public Property KdSupplier() As SqlTypes.SqlString
        Get
            Return _kdsupplier
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("KdSupplier", "KdSupplier can't be NULL")
            _kdsupplier = Value
        End Set
    End Property
    Public Property Satuan() As SqlTypes.SqlString
        Get
            Return _satuan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
            _satuan = Value
        End Set
    End Property
    Public Property Faktor() As SqlTypes.SqlDouble
        Get
            Return _faktor
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
            _faktor = Value
        End Set
    End Property
    Public Property Harga() As SqlTypes.SqlMoney
        Get
            Return _harga
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
            _harga = Value
        End Set
    End Property
    Public Property QtyTF() As SqlTypes.SqlDouble
        Get
            Return _qtyTF
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("QtyTF", "QtyTF can't be NULL")
            _qtyTF = Value
        End Set
    End Property
    Public Property Diskonpc() As SqlTypes.SqlDouble
        Get
            Return _diskonpc
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("Diskonpc", "Diskonpc can't be NULL")
            _diskonpc = Value
        End Set
    End Property
    Public Property Diskonrp() As SqlTypes.SqlMoney
        Get
            Return _diskonrp
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("DiskonRp", "DiskonRp can't be NULL")
            _diskonrp = Value
        End Set
    End Property
#End Region


End Class
End Namespace
