' Maintains the discount rows of an institution, keyed by KdInstansi and KdBarang, through stored
' procedures on the inherited _mainConnection. A row carries DiskonPersen as a double,
' DiskonAmount as money and the two flags PersenDisc and AmountDisc, and Insert and Update send
' all of them together. Delete removes one institution-item pair, DeleteAll works on the
' institution alone, SelectByInstansi lists its rows, and SelectOne copies one row back into the
' fields. Callers fill the properties first; each method opens the connection, runs one command
' and closes it in Finally.
Option Strict Off
Imports System.Data
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports System.Data.SqlClient

Namespace BussinessRules
Public Class CoverageObat
    Inherits BRInteractionBase

#Region " Member Variables "
    Private _kdinstansi As SqlString
    Private _kdbarang As SqlString
    Private _diskonPersen As SqlDouble
    Private _diskonAmount As SqlMoney
    ''' <summary>
    ''' The two flags are independent fields, each sent as its own Bit parameter.
    ''' </summary>
    Private _AmountDisc, _PersenDisc As SqlBoolean
    Private _Ex As SqlException
#End Region

#Region " Constructors "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets the inherited ConnectionString so that this instance reaches the given database; the
    ''' parameterless constructor leaves it untouched.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

#End Region

#Region " Class Method "

    ''' <summary>
    ''' Adds a row from all six fields. It returns True when the procedure ran, or False after
    ''' publishing an error, since the Catch leaves the function without a Return.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_CoverageObat_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            ' Both keys go out as Char(10), a fixed-length type that pads shorter values with
            ' spaces, so a code 'A1' becomes 'A1' plus eight spaces.
            cmdToExecute.Parameters.Add(New SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdinstansi))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdbarang))
            ' DiskonPersen travels as @fdiskon of type Float and DiskonAmount as @ddiskon of type
            ' Money; because these names differ from the properties, any rename must follow the
            ' procedure's parameter names.
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _diskonPersen))
            cmdToExecute.Parameters.Add(New SqlParameter("@ddiskon", SqlDbType.Money, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _diskonAmount))
            ' Each flag is sent exactly as held; one that was never assigned goes out as a
            ' database null.
            cmdToExecute.Parameters.Add(New SqlParameter("@persendisc", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _PersenDisc))
            cmdToExecute.Parameters.Add(New SqlParameter("@amountdisc", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _AmountDisc))
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends the same six parameters as Insert to a different procedure; the keys choose the row,
    ''' so changing KdInstansi or KdBarang before calling Update targets another row rather than
    ''' renaming one.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_CoverageObat_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdinstansi))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdbarang))
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _diskonPersen))
            cmdToExecute.Parameters.Add(New SqlParameter("@ddiskon", SqlDbType.Money, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _diskonAmount))
            cmdToExecute.Parameters.Add(New SqlParameter("@persendisc", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _PersenDisc))
            cmdToExecute.Parameters.Add(New SqlParameter("@amountdisc", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _AmountDisc))
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The procedure receives only KdInstansi, so KdBarang plays no part in what is removed.
    ''' </summary>
    Public Function DeleteAll() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_CoverageObat_DeleteAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdinstansi))
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends both keys, unlike DeleteAll, so the removal is limited to one institution-item pair.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_CoverageObat_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdinstansi))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdbarang))
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current KdInstansi and KdBarang into the fields. Returns the table,
    ''' empty when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The same two Char(10) keys as Delete, passed through the inherited ExecuteTable instead
        ' of a local command.
        Dim table As DataTable = ExecuteTable("spfm_CoverageObat_SelectOne", _
            New SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdinstansi), _
            New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdbarang))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each column is copied only when it is not DBNull, so a null column leaves the
                ' field as it was before the call.
                If Not IsDBNull(.Item("kdinstansi")) Then _kdinstansi = CStr(.Item("kdinstansi"))
                If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                ' DiskonPersen is filled from the diskon column; CDbl yields a Double that
                ' converts implicitly to SqlDouble.
                If Not IsDBNull(.Item("diskon")) Then _diskonPersen = CDbl(.Item("diskon"))
                ' ddiskon passes through CDec and the implicit Decimal-to-SqlMoney conversion;
                ' SqlMoney keeps four decimal places, so 12.345 is held as 12.3450.
                If Not IsDBNull(.Item("ddiskon")) Then _diskonAmount = CDec(.Item("ddiskon"))
                If Not IsDBNull(.Item("persendisc")) Then _PersenDisc = CBool(.Item("persendisc"))
                If Not IsDBNull(.Item("amountdisc")) Then _AmountDisc = CBool(.Item("amountdisc"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Lists rows for KdInstansi in a table named fm_diskonobat, copies nothing into the fields,
    ''' and returns Nothing after publishing an error.
    ''' </summary>
    Public Function SelectByInstansi() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_CoverageObat_SelectByInstansi"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim retValue As DataTable = New DataTable("fm_diskonobat")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdinstansi))
            _mainConnection.Open()
            adapter.Fill(retValue)
            Return retValue
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

#End Region

#Region " Class Property "

    ''' <summary>
    ''' The two key setters reject null so that, once a key is set, Delete, SelectOne and the writes
    ''' receive a value for it; an empty string is still accepted.
    ''' </summary>
    Public Property KdInstansi() As SqlString
        Get
            Return _kdinstansi
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdinstansi", "kdinstansi can't be NULL")
            Else
                _kdinstansi = Value
            End If
        End Set
    End Property

    Public Property KdBarang() As SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdbarang", "kdbarang can't be NULL")
            Else
                _kdbarang = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only null is rejected; negative or very large values are accepted and sent unchanged.
    ''' </summary>
    Public Property DiskonPersen() As SqlDouble
        Get
            Return _diskonPersen
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskon Persen", "Diskon Persen can't be NULL")
            Else
                _diskonPersen = Value
            End If
        End Set
    End Property

    Public Property DiskonAmount() As SqlMoney
        Get
            Return _diskonAmount
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskon Money", "Diskon Money can't be NULL")
            Else
                _diskonAmount = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting AmountDisc leaves PersenDisc untouched; each flag keeps its own value.
    ''' </summary>
    Public Property AmountDisc() As SqlBoolean
        Get
            Return _AmountDisc
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Amount Disc", "Amount Disc can't be NULL")
            Else
                _AmountDisc = Value
            End If
        End Set
    End Property

    Public Property PersenDisc() As SqlBoolean
        Get
            Return _PersenDisc
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Persen Disc", "Persen Disc can't be NULL")
            Else
                _PersenDisc = Value
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
