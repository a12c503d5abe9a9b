' Data access for rounding rules, where each row has a counter key, an UpTo bound and a Nominal
' amount, all reached through stored procedures. Every method opens the inherited shared
' connection just before executing and closes it in Finally, so calls never overlap on it.
' SelectOne and SelectOneByValueToRound copy the first returned row into the fields through
' SetProperties. GetRoundValue builds on SelectOneByValueToRound to round a raw amount. On any
' exception the error is published and the method returns its type's default, False or Nothing.
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork

Namespace BussinessRules
Partial Public Class Pembulatan
    Inherits BRInteractionBase

    ''' <summary>
    ''' Sent by Insert and Update; refreshed from the UpTo column by SetProperties.
    ''' </summary>
    Private _upTo As SqlTypes.SqlMoney
    Private _nominal As SqlTypes.SqlMoney
    Private _usrInsert As SqlTypes.SqlString
    Private _usrUpdate As SqlTypes.SqlString
    Private _tglInsert As SqlTypes.SqlDateTime
    Private _tglUpdate As SqlTypes.SqlDateTime
    Private _counter As SqlTypes.SqlDecimal

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Only assigns the inherited ConnectionString property; nothing is opened here.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

    Public Overrides Function Insert() As Boolean
        Dim cmd As New SqlCommand
        cmd.CommandText = "sprs_pembulatan_insert"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        ' Parameters are added inside Try, so a failure while building them is also published and
        ' returns False.
        Try
            With cmd.Parameters
                .Add(New SqlParameter("@UpTo", _upTo))
                .Add(New SqlParameter("@Nominal", _nominal))
                ' Only the insert procedure gets the creating user; UsrUpdate is ignored here.
                .Add(New SqlParameter("@UsrInsert", _usrInsert))
            End With
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Runs on success and failure alike, so the connection is free for the next call even
            ' after an exception.
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function

    Public Overrides Function Update() As Boolean
        Dim cmd As New SqlCommand
        cmd.CommandText = "sprs_pembulatan_update"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Try
            With cmd.Parameters
                ' Counter picks the row; the other three values overwrite it.
                .Add(New SqlParameter("@counter", _counter))
                .Add(New SqlParameter("@UpTo", _upTo))
                .Add(New SqlParameter("@Nominal", _nominal))
                .Add(New SqlParameter("@UsrUpdate", _usrUpdate))
            End With
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function

    Public Overrides Function Delete() As Boolean
        Dim cmd As New SqlCommand
        cmd.CommandText = "sprs_pembulatan_delete"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Try
            With cmd.Parameters
                .Add(New SqlParameter("@counter", _counter))
            End With
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns every rule row in a table named "pembulatan" and leaves the fields unchanged.
    ''' </summary>
    Public Overrides Function SelectAll() As System.Data.DataTable
        Dim cmd As New SqlCommand
        cmd.CommandText = "sprs_pembulatan_selectall"
        cmd.CommandType = CommandType.StoredProcedure
        Dim myTable As New System.Data.DataTable("pembulatan")
        Dim da As New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection
        Try
            _mainConnection.Open()
            da.Fill(myTable)
            Return myTable
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Looks the row up by the current Counter only.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As System.Data.DataTable
        Dim cmd As New SqlCommand
        cmd.CommandText = "sprs_pembulatan_selectone"
        cmd.CommandType = CommandType.StoredProcedure
        Dim myTable As New System.Data.DataTable("pembulatan")
        Dim da As New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection
        Try
            cmd.Parameters.Add(New SqlParameter("@counter", _counter))
            _mainConnection.Open()
            da.Fill(myTable)
            ' Fields change only when a row came back; on an empty result they keep their earlier
            ' values, so check Rows.Count.
            If myTable.Rows.Count > 0 Then SetProperties(myTable)
            Return myTable
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Asks the procedure for the rule matching a value and loads its first row into the fields
    ''' like SelectOne does.
    ''' </summary>
    Public Function SelectOneByValueToRound(ByVal ValueToRound As Decimal) As System.Data.DataTable
        Dim cmd As New SqlCommand
        cmd.CommandText = "sprs_pembulatan_selectoneByValueToRound"
        cmd.CommandType = CommandType.StoredProcedure
        Dim myTable As New System.Data.DataTable("pembulatan")
        Dim da As New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection
        Try
            With cmd.Parameters
                ' The plain Decimal is wrapped as SqlDecimal for @Value.
                .Add(New SqlParameter("@Value", New SqlDecimal(ValueToRound)))
            End With
            _mainConnection.Open()
            da.Fill(myTable)
            If myTable.Rows.Count > 0 Then SetProperties(myTable)
            Return myTable
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Rounds up to the next step and adds the matched rule's Nominal; with no matching row the
    ''' input comes back unchanged.
    ''' </summary>
    Public Function GetRoundValue(ByVal ValueToRound As Decimal) As Decimal
        Dim objDt As System.Data.DataTable = SelectOneByValueToRound(ValueToRound)
        With objDt
            If .Rows.Count > 0 Then
                ' MaxUpTo is a column of the procedure's result, not the _upTo field; it must be
                ' non-zero or Mod throws DivideByZeroException.
                Dim maxUpTo As Decimal = CDec(.Rows(0).Item("MaxUpTo"))
                ' Cuts the value down to a whole multiple of MaxUpTo, then adds Nominal. Example:
                ' 1,234 with MaxUpTo 100 and Nominal 100 gives 1,234 - 34 + 100 = 1,300.
                Return ValueToRound - (ValueToRound Mod maxUpTo) + CDec(.Rows(0).Item("Nominal"))
            Else
                Return ValueToRound
            End If
        End With

    End Function

    ''' <summary>
    ''' Copies the first row of a select into the fields; False when the table has no row.
    ''' </summary>
    Private Function SetProperties(ByVal table As DataTable) As Boolean
        If table.Rows.Count = 0 Then Return False
        Dim row As DataRow = table.Rows(0)
        ' Each field is overwritten from the row, so a following Update sends these loaded values
        ' unless the caller changes them.
        _counter = New SqlDecimal(ProcessNull.GetDecimal(row("counter")))
        _upTo = New SqlMoney(ProcessNull.GetDecimal(row("UpTo")))
        _nominal = New SqlMoney(ProcessNull.GetDecimal(row("Nominal")))
        _usrInsert = New SqlString(ProcessNull.GetString(row("UsrInsert")))
        _usrUpdate = New SqlString(ProcessNull.GetString(row("UsrUpdate")))
        Return True
    End Function

    ''' <summary>
    ''' Key used by Update, Delete and SelectOne; loaded back by SetProperties.
    ''' </summary>
    Public Property Counter() As SqlTypes.SqlDecimal
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlTypes.SqlDecimal)
            _counter = Value
        End Set
    End Property

    Public Property UpTo() As SqlTypes.SqlMoney
        Get
            Return _upTo
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            _upTo = Value
        End Set
    End Property

    Public Property Nominal() As SqlTypes.SqlMoney
        Get
            Return _nominal
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            _nominal = Value
        End Set
    End Property

    Public Property UsrInsert() As SqlTypes.SqlString
        Get
            Return _usrInsert
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _usrInsert = Value
        End Set
    End Property

    Public Property UsrUpdate() As SqlTypes.SqlString
        Get
            Return _usrUpdate
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _usrUpdate = Value
        End Set
    End Property
End Class
End Namespace
