' Maps one detail row of a sales return to SQL Server stored procedures. The row is keyed by a
' return number plus a GUID counter. Callers set the properties, most of which reject SQL nulls,
' then call Insert, Update, Delete or DeleteByNoRetur to run a procedure with those values, or
' SelectByNoRetur and SelectAll to read rows into a DataTable. Every method opens the inherited
' _mainConnection just before executing and closes it in Finally, so no call leaves it open for
' the next. Exceptions go to ExceptionManager.Publish rather than to the caller, so a False or
' Nothing result is the only failure signal.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common
#End Region

Namespace BussinessRules
Public Class returPenjCDT
    Inherits BRInteractionBase

#Region " Class Member Declarations "
    ''' <summary>
    ''' Each field backs one property and is sent as a stored-procedure parameter, the strings as
    ''' Char of size 10.
    ''' </summary>
    Private _noretur, _kdbarang, _satuan As SqlString
    ''' <summary>
    ''' Together with _noretur this identifies a single row for Update and Delete; unlike most
    ''' fields its setter accepts SqlGuid.Null.
    ''' </summary>
    Private _counter As SqlGuid
    Private _qty, _faktor, _diskon As SqlDouble
    ''' <summary>
    ''' Sent as Money with precision 19 and scale 4, so fractions below four decimal places do not
    ''' survive the round trip.
    ''' </summary>
    Private _harga, _hpr As SqlMoney
    ''' <summary>
    ''' kdStatus is the one string property whose setter does not refuse a null value.
    ''' </summary>
    Private _kdstatus As SqlString
#End Region

#Region "Constructor"

    Sub New()
    End Sub

    Sub New(ByVal strConnectionString As String)
        ' Stores the connection string through the inherited property.
        Me.ConnectionString = strConnectionString
    End Sub

#End Region

#Region "Function"

    ''' <summary>
    ''' The Boolean result starts as False and becomes True only once ExecuteNonQuery returns, so
    ''' any exception in building, opening or executing yields False after it is published.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim sqlCommand As New SqlClient.SqlCommand
        With sqlCommand
            .CommandText = "spfm_ReturPenjCDT_Insert"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection

            Try
                ' This SqlParameter overload takes size, direction, nullability, precision, scale,
                ' source column, row version and value; only the value and type matter here
                ' because no DataAdapter update uses the column mapping.
                .Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
                .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                .Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                .Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
                .Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
                .Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskon))
                .Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))
                .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hpr))
                .Parameters.Add(New SqlParameter("@kdstatus", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdstatus))

                ' Opening inside Try means a connection failure is published and reported as False
                ' like any other error; opening an already open connection would throw the same
                ' way.
                _mainConnection.Open()
                .ExecuteNonQuery()
                ' Assigning to the function name sets the return value without leaving the method,
                ' so Finally still runs.
                Insert = True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Close is harmless when Open never succeeded, and the connection object itself is
                ' kept for later calls while only the command is disposed.
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Sends the same ten parameters as Insert; the rows-affected count is ignored, so True means
    ''' no exception, not that a row matched.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim sqlCommand As New SqlClient.SqlCommand
        With sqlCommand
            .CommandText = "spfm_ReturPenjCDT_Update"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection

            Try
                .Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
                .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                .Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                .Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
                .Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
                .Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskon))
                .Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))
                .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hpr))
                .Parameters.Add(New SqlParameter("@kdstatus", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdstatus))

                _mainConnection.Open()
                .ExecuteNonQuery()
                Update = True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Passes only the two key values, so the other properties need not be set before deleting.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim sqlCommand As New SqlClient.SqlCommand
        With sqlCommand
            .CommandText = "spfm_ReturPenjCDT_Delete"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection

            Try
                .Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
                .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))

                _mainConnection.Open()
                .ExecuteNonQuery()
                Delete = True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Only the return number is sent, so Counter is not consulted and the procedure receives every
    ''' detail row's shared key.
    ''' </summary>
    Public Function DeleteByNoRetur() As Boolean
        Dim sqlCommand As New SqlClient.SqlCommand
        With sqlCommand
            .CommandText = "spfm_ReturPenjCDT_DeleteByNoRetur"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection

            Try
                .Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))

                _mainConnection.Open()
                .ExecuteNonQuery()
                DeleteByNoRetur = True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty table, when anything fails, so callers must check before using
    ''' the result.
    ''' </summary>
    Public Function SelectByNoRetur() As DataTable
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim myDataTable As New DataTable("fm_dtreturpenjC")
        ' The adapter holds a reference to the command, so the text, type, connection and
        ' parameter set afterwards still apply when Fill runs.
        Dim myDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

        With sqlCommand
            .CommandText = "spfm_ReturPenjCDT_SelectByNoRetur"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection

            Try
                .Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))


                _mainConnection.Open()
                ' Because the connection is already open, Fill leaves it open and the Finally
                ' block is what closes it.
                myDataAdapter.Fill(myDataTable)
                SelectByNoRetur = myDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                ' The filled DataTable holds its own copy of the rows, so disposing the command
                ' and adapter does not affect the returned result.
                .Dispose()
                myDataAdapter.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Same pattern as SelectByNoRetur but with no parameters, returning every row the procedure
    ''' yields, or Nothing on failure.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim myDataTable As New DataTable("fm_dtreturpenjC")
        Dim myDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

        With sqlCommand
            .CommandText = "spfm_ReturPenjCDT_SelectAll"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection

            Try

                _mainConnection.Open()
                myDataAdapter.Fill(myDataTable)
                SelectAll = myDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                myDataAdapter.Dispose()
            End Try
        End With
    End Function
#End Region

#Region " Class Property Declarations "

    Public Property NoRetur() As SqlString
        Get
            Return _noretur
        End Get
        Set(ByVal Value As SqlString)
            ' Null values raise ArgumentOutOfRangeException instead of being stored, so the field
            ' keeps its previous value.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoRetur", "NoRetur can't be NULL")
            Else
                _noretur = Value
            End If
        End Set
    End Property

    Public Property Counter() As SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlGuid)
            ' No null check here, so an unset or null counter reaches the procedures as sent.
            _counter = Value
        End Set
    End Property

    Public Property KdBarang() As SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
            Else
                _kdbarang = Value
            End If
        End Set
    End Property

    Public Property Satuan() As SqlString
        Get
            Return _satuan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
            Else
                _satuan = Value
            End If
        End Set
    End Property

    Public Property Qty() As SqlDouble
        Get
            Return _qty
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Qty", "Qty can't be NULL")
            Else
                _qty = Value
            End If
        End Set
    End Property


    Public Property Faktor() As SqlDouble
        Get
            Return _faktor
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
            Else
                _faktor = Value
            End If
        End Set
    End Property

    Public Property Diskon() As SqlDouble
        Get
            Return _diskon
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                ' The exception's parameter name is the lowercase "diskon", unlike the property
                ' name, which matters to code that inspects ParamName.
                Throw New ArgumentOutOfRangeException("diskon", "diskon can't be NULL")
            Else
                _diskon = Value
            End If
        End Set
    End Property

    Public Property Harga() As SqlMoney
        Get
            Return _harga
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
            Else
                _harga = Value
            End If
        End Set
    End Property

    Public Property Hpr() As SqlMoney
        Get
            Return _hpr
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Hpr", "Hpr can't be NULL")
            Else
                _hpr = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter stores any value, including SqlString.Null, which Insert and Update then pass on
    ''' as the status parameter.
    ''' </summary>
    Public Property kdStatus() As SqlString
        Get
            Return _kdstatus
        End Get
        Set(ByVal value As SqlString)
            _kdstatus = value
        End Set
    End Property
#End Region

End Class
End Namespace
