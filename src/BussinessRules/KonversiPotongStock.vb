' Wraps one row of the fm_KonversiPotongStock data: each public method runs a stored procedure on
' the shared connection, either sending the fields as parameters or copying result columns back
' into them. A caller sets the properties, then calls Insert, Update or Delete. SelectOne reads by
' Counter and SelectOne_Value reads by Param, and both load the first returned row into the
' fields, so a later Update or Delete acts on that row's counter. Errors go to
' ExceptionManager.Publish instead of being thrown, so a failure shows only as False or Nothing.
#Region "Namespaces"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
#End Region

Namespace BussinessRules
Public Class KonversiPotongStock
    Inherits BRInteractionBase

#Region "Class Member Declarations"
    ''' <summary>
    ''' Update, Delete and SelectOne identify the row by the counter. Both select-one methods
    ''' overwrite all six of these fields from the first result row.
    ''' </summary>
    Private _counter, _batasawal, _batasakhir, _potong As Decimal
    Private _usrinsert, _usrupdate As String
    Private _param As Decimal
#End Region

    Sub New()
    End Sub

    ''' <summary>
    ''' Connectionstring belongs to BRInteractionBase. The parameterless constructor leaves it
    ''' unset.
    ''' </summary>
    Sub New(ByVal strConnectionString As String)
        Connectionstring = strConnectionString
    End Sub

    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_KonversiPotongStock_Insert"

        ' JENIS COMMAND
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' MASUKIN KONEKSI
        cmdToExecute.Connection = _mainConnection

        Try
            ' Add(name, value) infers the SQL type from each value, so the Decimal fields go as
            ' decimal and the strings as nvarchar.
            cmdToExecute.Parameters.Add("@batasawal", _batasawal)
            cmdToExecute.Parameters.Add("@batasakhir", _batasakhir)
            cmdToExecute.Parameters.Add("@potong", _potong)
            cmdToExecute.Parameters.Add("@usrinsert", _usrinsert)
            cmdToExecute.Parameters.Add("@usrupdate", _usrupdate)

            ' Open throws if the shared connection is already open, so calls on one instance must
            ' not overlap. Finally closes the connection even after the Return below.
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ' The exception is not rethrown, so the function ends without a Return and yields
            ' False.
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_KonversiPotongStock_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add("@counter", _counter)
            cmdToExecute.Parameters.Add("@batasawal", _batasawal)
            cmdToExecute.Parameters.Add("@batasakhir", _batasakhir)
            cmdToExecute.Parameters.Add("@potong", _potong)
            cmdToExecute.Parameters.Add("@usrupdate", _usrupdate)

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
    ''' Deletes by the counter alone. A counter of zero, the field default when nothing was set or
    ''' loaded, is still sent as is.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_KonversiPotongStock_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add("@counter", _counter)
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
    ''' Fetches by the counter and returns the whole table. Only row 0 is copied into the fields, so
    ''' any extra rows appear only in the returned table.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_KonversiPotongStock_SelectOne"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim objResult As New DataTable("fm_KonversiPotongStock")
        Dim da As New SqlDataAdapter(cmdToExecute)

        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add("@counter", _counter)

            _mainConnection.Open()
            da.Fill(objResult)

            ' With no rows, the fields keep their previous values and an empty table is returned.
            ' Each CType throws InvalidCastException on a DBNull column; the catch then returns
            ' Nothing, and fields copied before that column stay overwritten.
            If objResult.Rows.Count > 0 Then
                _counter = CType(objResult.Rows(0).Item("counter"), Decimal)
                _batasawal = CType(objResult.Rows(0).Item("batasawal"), Decimal)
                _batasakhir = CType(objResult.Rows(0).Item("batasakhir"), Decimal)
                _potong = CType(objResult.Rows(0).Item("potong"), Decimal)
                _usrinsert = CType(objResult.Rows(0).Item("usrinsert"), String)
                _usrupdate = CType(objResult.Rows(0).Item("usrupdate"), String)
            End If

            Return objResult
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns every row the procedure yields and leaves the fields untouched. On error the result
    ''' is Nothing rather than an empty table.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_KonversiPotongStock_SelectAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim objResult As New DataTable("fm_KonversiPotongStock")
        Dim da As New SqlDataAdapter(cmdToExecute)

        cmdToExecute.Connection = _mainConnection

        Try
            _mainConnection.Open()
            da.Fill(objResult)

            Return objResult
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Finds a row by Param and copies row 0 into the fields, including the counter. Example: set
    ''' Param to 12 and call this, then set Potong to 3 and call Update; Update sends the found
    ''' counter with a cut of 3.
    ''' </summary>
    Public Function SelectOne_Value() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_KonversiPotongStock_SelectOne_Value"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim objResult As New DataTable("fm_KonversiPotongStock")
        Dim da As New SqlDataAdapter(cmdToExecute)

        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add("@value", _param)

            _mainConnection.Open()
            da.Fill(objResult)

            If objResult.Rows.Count > 0 Then
                _counter = CType(objResult.Rows(0).Item("counter"), Decimal)
                _batasawal = CType(objResult.Rows(0).Item("batasawal"), Decimal)
                _batasakhir = CType(objResult.Rows(0).Item("batasakhir"), Decimal)
                _potong = CType(objResult.Rows(0).Item("potong"), Decimal)
                _usrinsert = CType(objResult.Rows(0).Item("usrinsert"), String)
                _usrupdate = CType(objResult.Rows(0).Item("usrupdate"), String)
            End If

            Return objResult
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            da.Dispose()
        End Try
    End Function

#Region "Class Property Declarations"
    ''' <summary>
    ''' The accessors do no validation, so any Decimal or string is stored exactly as given.
    ''' </summary>
    Public Property Counter() As Decimal
        Get
            Return (_counter)
        End Get
        Set(ByVal Value As Decimal)
            _counter = Value
        End Set
    End Property
    Public Property BatasAwal() As Decimal
        Get
            Return (_batasawal)
        End Get
        Set(ByVal Value As Decimal)
            _batasawal = Value
        End Set
    End Property
    Public Property BatasAkhir() As Decimal
        Get
            Return (_batasakhir)
        End Get
        Set(ByVal Value As Decimal)
            _batasakhir = Value
        End Set
    End Property
    Public Property Potong() As Decimal
        Get
            Return (_potong)
        End Get
        Set(ByVal Value As Decimal)
            _potong = Value
        End Set
    End Property
    Public Property UsrInsert() As String
        Get
            Return (_usrinsert)
        End Get
        Set(ByVal Value As String)
            _usrinsert = Value
        End Set
    End Property
    Public Property UsrUpdate() As String
        Get
            Return (_usrupdate)
        End Get
        Set(ByVal Value As String)
            _usrupdate = Value
        End Set
    End Property
    Public Property Param() As Decimal
        Get
            Return (_param)
        End Get
        Set(ByVal Value As Decimal)
            _param = Value
        End Set
    End Property
#End Region

End Class
End Namespace
