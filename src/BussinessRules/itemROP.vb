#Region "System Reference"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
#End Region
Namespace BussinessRules
''' <summary>
''' Keeps the minimum and maximum stock of one item in one warehouse and location. Item, warehouse
''' and location codes together pick the row. Each method sends only the codes it lists, so only
''' those properties need to be set for it.
''' </summary>
Public Class itemROP
    Inherits BRInteractionBase

#Region " Class Member Declarations "
    ''' <summary>
    ''' As in the setters below, NULL cannot be assigned. A field that is never set stays at its
    ''' default, Null, and is sent that way.
    ''' </summary>
    Private _kdLokasi, _kdGudang, _kdBarang As SqlTypes.SqlString
    ''' <summary>
    ''' Stock levels are decimal and are sent as decimal(18,0).
    ''' </summary>
    Private _stokmax, _stokmin As SqlTypes.SqlDecimal
    Private _Ex As SqlException
#End Region

#Region " Class Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        Me.ConnectionString = strConnectionString
    End Sub
#End Region

#Region " Class Method "
    ''' <summary>Fungsi Insert Item ROP</summary>
    Overrides Function Insert() As Boolean
        'Set default to false
        Insert = False

        'Setup Command Object
        Dim cmdToExecute As SqlCommand
        cmdToExecute = New SqlCommand

        'Setup StoredProcedure Name
        cmdToExecute.CommandText = "spfm_ItemROP_Insert"

        'Setup CommandType to StoredProcedure.
        cmdToExecute.CommandType = System.Data.CommandType.StoredProcedure

        'Assign Connection from Base Class.
        cmdToExecute.Connection = _mainConnection

        Try
            'Setup Parameter For StoredProcedure.
            cmdToExecute.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))

            ' Size 9 with precision 18 and scale 0 is the storage of decimal(18,0), which holds
            ' whole quantities of up to 18 digits.
            cmdToExecute.Parameters.Add(New SqlParameter("@dcstokmin", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _stokmin))
            cmdToExecute.Parameters.Add(New SqlParameter("@dcstokmax", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _stokmax))


            'Open connection.
            _mainConnection.Open()

            'Execute query.
            cmdToExecute.ExecuteNonQuery()

            ' Returns True only when ExecuteNonQuery did not throw. Any failure is published and
            ' the function returns False.
            Return True
        Catch ex As Exception
            'Manage Exception.
            ExceptionManager.Publish(ex)
        Finally
            'Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>Fungsi Update Item ROP</summary>
    Overrides Function Update() As Boolean
        'Set default to false
        Update = False

        'Setup Command Object
        Dim cmdToExecute As SqlCommand
        cmdToExecute = New SqlCommand

        'Setup StoredProcedure Name
        cmdToExecute.CommandText = "spfm_ItemROP_Update"

        'Setup CommandType to StoredProcedure.
        cmdToExecute.CommandType = System.Data.CommandType.StoredProcedure

        'Assign Connection from Base Class.
        cmdToExecute.Connection = _mainConnection

        ' The three codes are sent next to the new minimum and maximum, and no earlier code is
        ' passed. So this call can change the stock levels but not the codes of a row.
        Try
            'Setup Parameter For StoredProcedure.
            cmdToExecute.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))

            cmdToExecute.Parameters.Add(New SqlParameter("@dcstokmin", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _stokmin))
            cmdToExecute.Parameters.Add(New SqlParameter("@dcstokmax", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _stokmax))

            'Open connection.
            _mainConnection.Open()

            'Execute query.
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            'Manage Exception.
            ExceptionManager.Publish(ex)
        Finally
            'Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>Fungsi Delete Item ROP</summary>
    Overrides Function Delete() As Boolean
        'Set default to false
        Delete = False

        'Setup Command Object
        Dim cmdToExecute As SqlCommand
        cmdToExecute = New SqlCommand

        'Setup StoredProcedure Name
        cmdToExecute.CommandText = "spfm_ItemROP_Delete"

        'Setup CommandType to StoredProcedure.
        cmdToExecute.CommandType = System.Data.CommandType.StoredProcedure

        'Assign Connection from Base Class.
        cmdToExecute.Connection = _mainConnection

        ' Delete needs all three codes. The stock levels are not sent.
        Try
            'Setup Parameter For StoredProcedure.
            cmdToExecute.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))

            'Open connection.
            _mainConnection.Open()

            'Execute query.
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            'Manage Exception.
            ExceptionManager.Publish(ex)
        Finally
            'Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>Fungsi Delete Item ROP By KdBarang</summary>
    Function DeleteBykdBarang() As Boolean
        'Set default to false
        DeleteBykdBarang = False

        'Setup Command Object
        Dim cmdToExecute As SqlCommand
        cmdToExecute = New SqlCommand

        'Setup StoredProcedure Name
        cmdToExecute.CommandText = "spfm_ItemROP_DeleteByKdBarang"

        'Setup CommandType to StoredProcedure.
        cmdToExecute.CommandType = System.Data.CommandType.StoredProcedure

        'Assign Connection from Base Class.
        cmdToExecute.Connection = _mainConnection

        ' Only the item code is sent, so KdGudang and KdLokasi need not be set for this call.
        Try
            'Setup Parameter For StoredProcedure.
            cmdToExecute.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))

            'Open connection.
            _mainConnection.Open()

            'Execute query.
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            'Manage Exception.
            ExceptionManager.Publish(ex)
        Finally
            'Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>Fungsi Delete Item ROP By KdGudang</summary>
    Function DeleteBykdGudang() As Boolean
        'Set default to false
        DeleteBykdGudang = False

        'Setup Command Object
        Dim cmdToExecute As SqlCommand
        cmdToExecute = New SqlCommand

        'Setup StoredProcedure Name
        cmdToExecute.CommandText = "spfm_ItemROP_DeleteByKdGudang"

        'Setup CommandType to StoredProcedure.
        cmdToExecute.CommandType = System.Data.CommandType.StoredProcedure

        'Assign Connection from Base Class.
        cmdToExecute.Connection = _mainConnection

        ' Only the warehouse code is sent, so KdBarang and KdLokasi need not be set for this call.
        Try
            'Setup Parameter For StoredProcedure.
            cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))

            'Open connection.
            _mainConnection.Open()

            'Execute query.
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            'Manage Exception.
            ExceptionManager.Publish(ex)
        Finally
            'Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>Fungsi SelectBykdGdkdLok ItemROP</summary>
    Function SelectByKdGdKdLok() As DataTable
        Dim data As DataTable
        Dim Sqldata As SqlDataAdapter

        'Setup Command Object
        Dim cmdToExecute As SqlCommand
        cmdToExecute = New SqlCommand

        'Setup StoredProcedure Name
        cmdToExecute.CommandText = "spfm_ItemROP_SelectByKdGdKdLok"

        'Setup CommandType to StoredProcedure.
        cmdToExecute.CommandType = System.Data.CommandType.StoredProcedure

        'Setup Table Name.
        data = New DataTable("fm_itemrop")

        'Setup SqlDataAdapter.
        Sqldata = New SqlDataAdapter(cmdToExecute)

        'Assign Connection from Base Class.
        cmdToExecute.Connection = _mainConnection
        ' The adapter was built on cmdToExecute itself, so the connection and parameters attached
        ' afterwards still reach it.
        Try

            'Setup Parameter For StoredProcedure.
            cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))

            'Open connection.
            _mainConnection.Open()

            'Execute query.
            Sqldata.Fill(data)

            ' On an exception nothing is returned, so the function yields Nothing. Callers must
            ' test for Nothing as well as for an empty fm_itemrop table.
            Return data
        Catch ex As Exception
            'Manage Exception.
            ExceptionManager.Publish(ex)
        Finally
            'Close connection.
            _mainConnection.Close()
            ' Fill leaves a connection open if it was already open when called, so it must be
            ' closed here.
            cmdToExecute.Dispose()
            Sqldata.Dispose()
        End Try
    End Function

    ''' <summary>Fungsi SelectAll ItemROP</summary>
    Overrides Function SelectAll() As DataTable
        Dim data As DataTable
        Dim Sqldata As SqlDataAdapter

        'Setup Command Object
        Dim cmdToExecute As SqlCommand
        cmdToExecute = New SqlCommand

        'Setup StoredProcedure Name
        cmdToExecute.CommandText = "spfm_ItemROP_SelectAll"

        'Setup CommandType to StoredProcedure.
        cmdToExecute.CommandType = System.Data.CommandType.StoredProcedure

        'Setup Table Name.
        data = New DataTable("fm_itemrop")

        'Setup SqlDataAdapter.
        Sqldata = New SqlDataAdapter(cmdToExecute)

        'Assign Connection from Base Class.
        cmdToExecute.Connection = _mainConnection

        ' No parameters are sent, so property values have no effect on SelectAll.
        Try
            'Open connection.
            _mainConnection.Open()

            'Execute query.
            Sqldata.Fill(data)

            Return data
        Catch ex As Exception
            'Manage Exception.
            ExceptionManager.Publish(ex)
        Finally
            'Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            Sqldata.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current KdBarang, KdGudang and KdLokasi into the fields. Returns the
    ''' table, empty when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim table As DataTable = ExecuteTable("spfm_ItemROP_SelectOne", _
            New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang), _
            New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang), _
            New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                If Not IsDBNull(.Item("kdBarang")) Then _kdBarang = CStr(.Item("kdBarang"))
                If Not IsDBNull(.Item("kdGudang")) Then _kdGudang = CStr(.Item("kdGudang"))
                If Not IsDBNull(.Item("kdLokasi")) Then _kdLokasi = CStr(.Item("kdLokasi"))
                If Not IsDBNull(.Item("stokmin")) Then _stokmin = CDec(.Item("stokmin"))
                If Not IsDBNull(.Item("stokmax")) Then _stokmax = CDec(.Item("stokmax"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' All five properties refuse NULL with ArgumentOutOfRangeException and keep their previous
    ''' value.
    ''' </summary>
    Public Property KdBarang() As SqlTypes.SqlString
        Get
            Return _kdBarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdBarang", _
                                                      "KdBarang can't be NULL")
            Else
                _kdBarang = Value
            End If
        End Set
    End Property

    Public Property KdGudang() As SqlTypes.SqlString
        Get
            Return _kdGudang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdGudang", _
                                                      "KdGudang can't be NULL")
            Else
                _kdGudang = Value
            End If
        End Set
    End Property

    Public Property KdLokasi() As SqlTypes.SqlString
        Get
            Return _kdLokasi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdLokasi", _
                                                      "KdLokasi can't be NULL")
            Else
                _kdLokasi = Value
            End If
        End Set
    End Property

    Public Property Stokmin() As SqlTypes.SqlDecimal
        Get
            Return _stokmin
        End Get
        Set(ByVal Value As SqlTypes.SqlDecimal)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Stokmin", _
                                                      "Stokmin can't be NULL")
            Else
                _stokmin = Value
            End If
        End Set
    End Property

    Public Property Stokmax() As SqlTypes.SqlDecimal
        Get
            Return _stokmax
        End Get
        Set(ByVal Value As SqlTypes.SqlDecimal)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Stokmax", _
                                                      "Stokmax can't be NULL")
            Else
                _stokmax = Value
            End If
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Saves the reorder-point rows in <paramref name="rows"/>, all in one transaction.
    ''' </summary>
    Public Function InsertCheckRop(ByVal rows As DataTable) As Boolean
        Return ExecuteEachRow("spfm_ItemROP_InsertCheckRop", rows)
    End Function

End Class
End Namespace
