' Holds one detail record: KdKemas, KdInstansi, the JumMin and JumMax range, Harga and the Satuan
' and Komulatif flags. It reads and writes the record through the spfm_UangRDT stored procedures.
' Insert receives a Counter value back from its procedure, and Counter is the only value Update
' and Delete send to name the row. A record must therefore be inserted, or have Counter set,
' before it can be updated or deleted. SelectByKdKemasNKdInstansi and CekRange look rows up by
' KdKemas and copy values from the first returned row into the fields. Each method opens the
' inherited connection, runs one procedure and closes it; failures are published and become False
' or Nothing.
#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web
Imports DRAVANIX.Common
Imports DRAVANIX.Common.ErrorHandler


#End Region

Namespace BussinessRules
    Public Class UangRDt
        Inherits BRInteractionBase

#Region " Class Member Declarations "
        ''' <summary>
        ''' As in UangR, any field not yet assigned holds SQL null and is passed to the procedures
        ''' that way.
        ''' </summary>
        Private _kdbarang, _kdinstansi, _kode, _kdkemas, _nmkemas As SqlTypes.SqlString
        Private _counter, _jummin, _jummax As SqlTypes.SqlDecimal
        Private _harga As SqlTypes.SqlMoney
        Private _racikan, _obatJadi, _komulatif, _satuan, _capsule As SqlTypes.SqlBoolean
        Private _nilai As SqlTypes.SqlDouble

#End Region

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Passes the string to the inherited ConnectionString property; the parameterless overload
        ''' leaves it unset.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

#Region " Class Property Declarations "

        ''' <summary>
        ''' KdKemasan and KdKemas both read and write _kdkemas, so setting either one changes the
        ''' code that every method here sends.
        ''' </summary>
        Public Property KdKemasan() As SqlTypes.SqlString
            Get
                Return _kdkemas
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdKemasan", "KdKemasan can't be NULL")
                Else
                    _kdkemas = Value
                End If
            End Set
        End Property

        Public Property KdInstansi() As SqlTypes.SqlString
            Get
                Return _kdinstansi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdInstansi", "KdInstansi can't be NULL")
                Else
                    _kdinstansi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Counter is filled by Insert from the procedure's output parameter, and it is the only
        ''' key Update and Delete send.
        ''' </summary>
        Public Property Counter() As SqlTypes.SqlDecimal
            Get
                Return _counter
            End Get
            Set(ByVal Value As SqlTypes.SqlDecimal)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Counter", "Counter can't be NULL")
                Else
                    _counter = Value
                End If
            End Set
        End Property

        Public Property Satuan() As SqlTypes.SqlBoolean
            Get
                Return _satuan
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
                Else
                    _satuan = Value
                End If
            End Set
        End Property

        Public Property Harga() As SqlTypes.SqlMoney
            Get
                Return _harga
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
                Else
                    _harga = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setters check only for null; nothing here compares JumMin with JumMax, so both reach
        ''' the procedures exactly as given.
        ''' </summary>
        Public Property JumMin() As SqlTypes.SqlDecimal
            Get
                Return _jummin
            End Get
            Set(ByVal Value As SqlTypes.SqlDecimal)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("JumMin", "Jumlah Minimum can't be NULL")
                Else
                    _jummin = Value
                End If
            End Set
        End Property

        Public Property JumMax() As SqlTypes.SqlDecimal
            Get
                Return _jummax
            End Get
            Set(ByVal Value As SqlTypes.SqlDecimal)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("JumMax", "Jumlah Maximum can't be NULL")
                Else
                    _jummax = Value
                End If
            End Set
        End Property

        Public Property Komulatif() As SqlTypes.SqlBoolean
            Get
                Return _komulatif
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Komulatif", "Komulatif can't be NULL")
                Else
                    _komulatif = Value
                End If
            End Set
        End Property

        Public Property KdKemas() As SqlTypes.SqlString
            Get
                Return _kdkemas
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdKemas", "KdKemas can't be NULL")
                Else
                    _kdkemas = Value
                End If
            End Set
        End Property

        Public Property NmKemas() As SqlTypes.SqlString
            Get
                Return _nmkemas
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmKemas", "NmKemas can't be NULL")
                Else
                    _nmkemas = Value
                End If
            End Set
        End Property

        Public Property Nilai() As SqlTypes.SqlDouble
            Get
                Return _nilai
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nilai", "Nilai can't be NULL")
                Else
                    _nilai = Value
                End If
            End Set
        End Property


#End Region

        ''' <summary>
        ''' The fee rows of packaging KdKemasan for institution KdInstansi; the first row fills
        ''' Komulatif, Satuan and Harga.
        ''' </summary>
        Public Function SelectByKdKemasNKdInstansi() As DataTable
            ' These parameters are built from name and value alone, so SqlClient infers type and
            ' size from the SqlString values. The other methods instead declare fixed Char(5) and
            ' Char(10).
            Dim table As DataTable = ExecuteTable("spfm_UangRDT_SelectByKdKemasNKdInstansi", New SqlClient.SqlParameter("@skdkemas", _kdkemas), New SqlClient.SqlParameter("@skdinstansi", _kdinstansi))
            ' With no rows, Komulatif, Satuan and Harga stay as they were. Only these three fields
            ' are loaded; Counter, JumMin and JumMax are not.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    _komulatif = ProcessNull.GetBoolean(.Item("komulatif"))
                    _satuan = ProcessNull.GetBoolean(.Item("satuan"))
                    _harga = ProcessNull.GetDecimal(.Item("harga"))
                End With
            End If
            Return table
        End Function

#Region " Interaction Methods and Overrides "


        ''' <summary>
        ''' Sends the codes, flags, range and price to spfm_UangRDT_Insert, then reads back the new
        ''' Counter. Returns True on success and False when an exception is published.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim oSQLCommand As New SqlClient.SqlCommand
            With oSQLCommand
                .CommandText = "spfm_UangRDT_Insert"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try
                ' @counter is an Output parameter, so the procedure supplies its value and the
                ' current _counter does not act as input.
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Output, False, 18, 0, "", DataRowVersion.Proposed, _counter))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemas))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@jummin", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _jummin))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@jummax", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _jummax))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@sharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _harga))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skomulatif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _komulatif))

                _mainConnection.Open()
                oSQLCommand.ExecuteNonQuery()
                ' The output value is available only after ExecuteNonQuery, so this read must
                ' follow it. It bypasses the Counter property's null check, so a null output
                ' leaves Counter null. If execution throws, _counter keeps its old value.
                _counter = CType(oSQLCommand.Parameters("@counter").SqlValue, SqlDecimal)
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sends Counter with Satuan, Harga, JumMin, JumMax and Komulatif. KdKemas and KdInstansi
        ''' are not passed, so this call has no way to change a row's codes.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim oSQLCommand As New SqlClient.SqlCommand

            With oSQLCommand
                .CommandText = "spfm_UangRDT_Update"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try

                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _counter))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@sharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _harga))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@jummin", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _jummin))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@jummax", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _jummax))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skomulatif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _komulatif))

                _mainConnection.Open()
                oSQLCommand.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Only Counter is sent, so it must hold the row's key, normally taken from Insert; if it
        ''' is unset, null goes to the procedure.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim oSQLCommand As New SqlClient.SqlCommand

            With oSQLCommand
                .CommandText = "spfm_UangRDT_Delete"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With
            Try
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _counter))

                _mainConnection.Open()
                oSQLCommand.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Passes only KdKemas, with neither KdInstansi nor Counter, so the procedure decides which
        ''' rows to remove from that code alone.
        ''' </summary>
        Public Function DeleteByKdKemas() As Boolean
            Dim oSQLCommand As New SqlClient.SqlCommand

            With oSQLCommand
                .CommandText = "spfm_UangRDT_DeleteByKdKemas"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With
            Try
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemas))

                _mainConnection.Open()
                oSQLCommand.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Fills a new table named fm_uangrdt with every returned row and leaves the fields
        ''' untouched. Returns Nothing when an error is published.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim oSQLCommand As New SqlClient.SqlCommand

            With oSQLCommand
                .CommandText = "spfm_UangRDT_SelectAll"
                .CommandType = CommandType.StoredProcedure
            End With

            Dim oDataTable As New DataTable("fm_uangrdt")
            Dim oSQLDataAdapter As New SqlClient.SqlDataAdapter(oSQLCommand)

            oSQLCommand.Connection = _mainConnection
            Try
                _mainConnection.Open()
                oSQLDataAdapter.Fill(oDataTable)
                Return oDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
                oSQLDataAdapter.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Sends KdKemas and Nilai to spfm_UangRDT_CekRangeMarkUp and returns the rows in a table
        ''' named fm_kemasanDT. When at least one row comes back, its first row's harga becomes
        ''' Harga. For example, with KdKemas set and Nilai at 12.5, a first row whose harga is 1500
        ''' leaves Harga at 1500. With no rows, Harga keeps its previous value and the empty table
        ''' is returned.
        ''' </summary>
        Public Function CekRange() As DataTable
            Dim oSQLCommand As New SqlClient.SqlCommand

            With oSQLCommand
                .CommandText = "spfm_UangRDT_CekRangeMarkUp"
                .CommandType = CommandType.StoredProcedure
            End With

            Dim oDataTable As New DataTable("fm_kemasanDT")
            Dim oSQLDataAdapter As New SqlClient.SqlDataAdapter(oSQLCommand)

            ' The adapter holds this command, so the connection and the parameters added below are
            ' all in place by the time Fill runs.
            oSQLCommand.Connection = _mainConnection
            Try

                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skdKemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemas))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@snilai", SqlDbType.Float, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _nilai))


                _mainConnection.Open()
                oSQLDataAdapter.Fill(oDataTable)
                If oDataTable.Rows.Count > 0 Then
                    ' Harga is assigned through the property, not the field. A DBNull harga makes
                    ' CDec throw before the setter runs; that exception is published, and the
                    ' method then returns Nothing even though rows were found.
                    Me.Harga = CDec(oDataTable.Rows(0)("harga"))
                End If

                Return oDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Fill leaves the connection open because it was opened above, so it is closed
                ' here on every path, and the command and adapter are disposed.
                _mainConnection.Close()
                oSQLCommand.Dispose()
                oSQLDataAdapter.Dispose()
            End Try
        End Function

#End Region

    End Class
End Namespace
