' Runs stored procedures for one table of payment-detail rows: an update, a delete, a select of
' all rows and three filtered selects. Callers set the Counter, Notrans, Nobukti and Jumlah
' properties first, and each method reads those fields as its parameters. Each method builds a
' fresh command on the inherited _mainConnection, opens it, runs the procedure, then closes the
' connection and disposes the command in Finally. Exceptions are published through
' ExceptionManager and not rethrown, so a failed call returns False from Update or Delete and
' Nothing from a select.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork

Namespace BussinessRules
Public Class ByrPiutangCDT
    Inherits BRInteractionBase

#Region " Class Member Declarations "
    ''' <summary>
    ''' Both keys go to the server as Char parameters of size 10, so a longer value is cut to its
    ''' first 10 characters.
    ''' </summary>
    Private _nobukti, _notrans As SqlString
    ''' <summary>
    ''' Amount written by Update only; no select method reads it.
    ''' </summary>
    Private _jumlah As SqlMoney
    ''' <summary>
    ''' Row key used by Update and Delete, sent as a decimal with precision 18 and scale 0.
    ''' </summary>
    Private _counter As SqlDecimal
#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores the connection string in the base class, which owns _mainConnection.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Returns True once ExecuteNonQuery finishes without an exception; the affected-row count is
    ''' ignored, so a Counter that matches no row still returns True.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "dbo.[spfm_DtByrPiutangC_Update]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            With cmdToExecute
                ' The source column and DataRowVersion arguments only matter when a data adapter
                ' fills parameters from a row; here only the value argument is used.
                .Parameters.Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _counter))
                .Parameters.Add(New SqlParameter("@notrans", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _notrans))
                .Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                ' Money has scale 4, so an amount of 1250.5 is sent as 1250.5000.
                .Parameters.Add(New SqlParameter("@Jumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))

                ' Open sits inside Try, so a failure to connect is published like any other error,
                ' and Finally still closes the connection.
                _mainConnection.Open()
                .ExecuteNonQuery()
                Update = True
            End With
        Catch ex As Exception
            'Manage Exception with ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends only _counter, so Counter must be set before the call; the other fields are not read.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "dbo.[spfm_DtByrPiutangC_Delete]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            With cmdToExecute
                .Parameters.Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _counter))
                _mainConnection.Open()
                .ExecuteNonQuery()
                ' As in Update, True means only that no exception was raised, not that a row was
                ' removed.
                Delete = True
            End With
        Catch ex As Exception
            'Manage Exception with ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Takes no parameters and returns every row the procedure yields in a table named
    ''' fm_DtByrPiutangC.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "dbo.[spfm_DtByrPiutangC_SelectAll]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim resultTable As DataTable = New DataTable("fm_DtByrPiutangC")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            ' Opening before Fill makes the adapter leave the connection open, so the Close in
            ' Finally is what releases it.
            _mainConnection.Open()
            da.Fill(resultTable)
            SelectAll = resultTable
        Catch ex As Exception
            'Manage Exception with ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Filters by _nobukti, so Nobukti must be set first; an empty result gives an empty table, not
    ''' Nothing.
    ''' </summary>
    Public Function SelectByNoBukti() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "dbo.[spfm_dtByrPiutangC_SelectByNoBukti]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim resultTable As DataTable = New DataTable("fm_dtByrPiutangC")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))

            _mainConnection.Open()
            da.Fill(resultTable)
            SelectByNoBukti = resultTable
        Catch ex As Exception
            'Manage Exception with ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            da.Dispose()
        End Try
    End Function

    Public Function SelectByNoBayar_Nobukti() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "dbo.[spfm_dtByrPiutangC_SelectByNoBayar_Nobukti]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim resultTable As DataTable = New DataTable("fm_dtByrPiutangC")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))

            _mainConnection.Open()
            da.Fill(resultTable)
            SelectByNoBayar_Nobukti = resultTable
        Catch ex As Exception
            'Manage Exception with ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Filters by _notrans, so Notrans must be set before the call.
    ''' </summary>
    Public Function SelectByNoTrans() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "dbo.[spfm_dtByrPiutangC_SelectByNoTrans]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim resultTable As DataTable = New DataTable("fm_dtByrPiutangC")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@notrans", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _notrans))

            _mainConnection.Open()
            da.Fill(resultTable)
            SelectByNoTrans = resultTable
        Catch ex As Exception
            'Manage Exception with ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            da.Dispose()
        End Try
    End Function

#Region " Class Property Declarations "

    ''' <summary>
    ''' Each setter below rejects a null value with ArgumentOutOfRangeException, so a property, once
    ''' set, never holds null.
    ''' </summary>
    Public Property [Counter]() As SqlDecimal
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlDecimal)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Counter", "Counter can't be NULL")
            Else
                _counter = Value
            End If
        End Set
    End Property

    Public Property [Notrans]() As SqlString
        Get
            Return _notrans
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Notrans", "Notrans can't be NULL")
            Else
                _notrans = Value
            End If
        End Set
    End Property

    Public Property [Nobukti]() As SqlString
        Get
            Return _nobukti
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
            Else
                _nobukti = Value
            End If
        End Set
    End Property

    Public Property [Jumlah]() As SqlMoney
        Get
            Return _jumlah
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
            Else
                _jumlah = Value
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
