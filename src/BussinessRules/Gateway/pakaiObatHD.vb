Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common

Namespace BussinessRules.Gateway
#Region "pakaiObatHD"
    ''' <summary>
    ''' Gateway for one drug-usage header row. Each public call opens _mainConnection, runs one
    ''' stored procedure and closes the connection again in Finally, so no connection stays open
    ''' between calls.
    ''' </summary>
    Public Class pakaiObatHD
        Inherits BRInteractionBase

#Region " Class Member Declarations "
        ''' <summary>
        ''' Until a setter runs, each of these fields holds its type's default, which is Null, and
        ''' Update and the selects send whatever the fields hold at the time of the call.
        ''' </summary>
        Private _isPaket As SqlBoolean
        ''' <summary>
        ''' Each string is sent as a fixed-length Char parameter: Noreg, NoTransaksiFm, KdLayan and
        ''' KdPaket at 15, KdPoli at 10, and KdGudang and KdLokasi at 5.
        ''' </summary>
        Private _noTransaksiFm, _kdLayan, _kdPaket, _kdLokasi, _noreg, _kdPoli, _kdGudang As SqlString
        Private _iD As SqlDecimal
#End Region

#Region " Property Declarations "
        Public Property ID() As SqlDecimal
            Get
                Return _iD
            End Get
            Set(ByVal Value As SqlDecimal)
                ' A Null is rejected with ArgumentOutOfRangeException, so once assigned, this
                ' field cannot be cleared back to Null through the property.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("ID", "ID can't be NULL")
                Else
                    _iD = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like ID, this setter and every other setter except KdPaket's throw on Null, so a Null
        ''' can reach the database only from a field that was never assigned.
        ''' </summary>
        Public Property Noreg() As SqlString
            Get
                Return _noreg
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noreg", "Noreg can't be NULL")
                Else
                    _noreg = Value
                End If
            End Set
        End Property
        Public Property KdPoli() As SqlString
            Get
                Return _kdPoli
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdPoli", "KdPoli can't be NULL")
                Else
                    _kdPoli = Value
                End If
            End Set
        End Property

        Public Property KdGudang() As SqlString
            Get
                Return _kdGudang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
                Else
                    _kdGudang = Value
                End If
            End Set
        End Property

        Public Property KdLokasi() As SqlString
            Get
                Return _kdLokasi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi can't be NULL")
                Else
                    _kdLokasi = Value
                End If
            End Set
        End Property

        Public Property NoTransaksiFm() As SqlString
            Get
                Return _noTransaksiFm
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoTransaksiFm", "NoTransaksiFm can't be NULL")
                Else
                    _noTransaksiFm = Value
                End If
            End Set
        End Property
        Public Property KdLayan() As SqlString
            Get
                Return _kdLayan
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLayan", "KdLayan can't be NULL")
                Else
                    _kdLayan = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' KdPaket is the only property that accepts Null, which matches its parameter in Update
        ''' being the only one declared nullable.
        ''' </summary>
        Public Property KdPaket() As SqlString
            Get
                Return _kdPaket
            End Get
            Set(ByVal Value As SqlString)
                _kdPaket = Value
            End Set
        End Property

        ''' <summary>
        ''' IsPaket is sent as a Bit in Update, where SqlBoolean True and False map to 1 and 0.
        ''' </summary>
        Public Property IsPaket() As SqlBoolean
            Get
                Return _isPaket
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("IsPaket", "IsPaket can't be NULL")
                Else
                    _isPaket = Value
                End If
            End Set
        End Property

#End Region

#Region "Non-CRUD Method Declarations"
#End Region

#Region " Class Method Declarations "
        ''' <summary>
        ''' This constructor does not set ConnectionString, so the inherited connection has to be
        ''' configured another way before any database call.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Only the inherited ConnectionString is set here; every call below works through
        ''' _mainConnection, which comes from the base.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            MyBase.New()
            Me.ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Writes every field over the row identified by ID. Returns True only when the procedure
        ''' ran without an exception. Any failure, including a failed Open, is published, and the
        ''' caller gets False instead of the exception.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            ' A Boolean starts as False, so the method returns True only if execution reaches the
            ' assignment after ExecuteNonQuery.
            Dim oReturnValue As Boolean
            Dim oCommand As New SqlClient.SqlCommand()
            oCommand.CommandText = "sprj_pakaiObatHD_Update"
            oCommand.CommandType = CommandType.StoredProcedure
            ' The command is bound to the shared _mainConnection, so two calls on the same
            ' instance at once would contend for one connection.
            oCommand.Connection = Me._mainConnection

            ' The parameters are built inside the Try, so an error while adding them is published
            ' and returns False like any other failure.
            Try
                ' Precision 18 and scale 0 send the ID as a whole-number decimal.
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@dcID", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _iD))
                ' The SqlString value is passed as the parameter value with a fixed Char size of
                ' 15, so Noreg travels as char(15).
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@sNoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@skdPoli", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdPoli))
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@snoTransaksiFm", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksiFm))
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@skdLayan", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLayan))
                ' The fifth argument is True only here, marking @skdPaket as nullable to match the
                ' KdPaket setter.
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@skdPaket", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kdPaket))
                ' A precision of 1 with scale 0 suits a single bit flag.
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@bisPaket", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _isPaket))

                ' Open is inside the Try, so a connection failure is also caught. Closing a
                ' SqlConnection that never opened does nothing, so the Finally is still sound in
                ' that case.
                Me._mainConnection.Open()
                ' The affected-row count from ExecuteNonQuery is discarded, so an ID that matches
                ' no row still gives True.
                oCommand.ExecuteNonQuery()
                oReturnValue = True
            Catch ex As Exception
                ' The exception is published and then swallowed, and nothing is rethrown, so the
                ' Boolean result is the caller's only signal.
                ExceptionManager.Publish(ex)
            Finally
                ' Close comes before Dispose, so the connection is released even though only the
                ' command is disposed; _mainConnection itself stays usable for later calls.
                Me._mainConnection.Close()
                oCommand.Dispose()
            End Try

            ' The result is False when any step inside the Try threw, and True otherwise.
            Return oReturnValue
        End Function

        ''' <summary>
        ''' Deletes by ID only and ignores the other fields. It follows the same False-on-failure
        ''' rule as Update.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim oReturnValue As Boolean
            Dim oCommand As New SqlClient.SqlCommand()
            oCommand.CommandText = "sprj_pakaiObatHD_Delete"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.Connection = Me._mainConnection

            Try
                ' This is the same decimal(18,0) ID parameter as in Update; no other field is
                ' read.
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@dcID", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _iD))

                Me._mainConnection.Open()
                ' As in Update, the row count is ignored, so deleting an ID that does not exist
                ' still returns True.
                oCommand.ExecuteNonQuery()
                oReturnValue = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' The connection is closed on every path, so the instance can be reused for
                ' another call straight away.
                Me._mainConnection.Close()
                oCommand.Dispose()
            End Try

            Return oReturnValue
        End Function

        ''' <summary>
        ''' Returns Nothing, not an empty table, when the query fails. oReturnValue is only assigned
        ''' after Fill succeeds, so callers must check for Nothing.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            ' The variable starts as Nothing and is assigned only after Fill succeeds, which is
            ' how a failure turns into a Nothing result.
            Dim oReturnValue As DataTable
            Dim oCommand As New SqlClient.SqlCommand()
            oCommand.CommandText = "sprj_pakaiObatHD_SelectAll"
            oCommand.CommandType = CommandType.StoredProcedure
            ' The table is named rj_pakaiObatHD before filling, so the columns come from the
            ' procedure's result set and the name comes from here.
            Dim oReturnDT As New DataTable("rj_pakaiObatHD")
            ' The adapter wraps the same command object, so the connection assigned on the next
            ' line is the one the adapter uses.
            Dim oAdapter As New SqlClient.SqlDataAdapter(oCommand)
            oCommand.Connection = Me._mainConnection

            Try
                ' The connection is opened before Fill; Fill leaves a connection it did not open
                ' still open, so the Close in Finally is what releases it.
                Me._mainConnection.Open()
                oAdapter.Fill(oReturnDT)
                ' A query that returns no rows still reaches this line and yields an empty table,
                ' which is different from the Nothing returned on failure.
                oReturnValue = oReturnDT
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                Me._mainConnection.Close()
                oCommand.Dispose()
                ' The adapter is disposed after the command; the filled DataTable does not depend
                ' on either, so it stays usable.
                oAdapter.Dispose()
            End Try
            Return oReturnValue
        End Function

        ''' <summary>
        ''' Lists headers filtered by Noreg and NoTransaksiFm, so set both before calling. On
        ''' failure it returns Nothing, as SelectAll does.
        ''' </summary>
        Public Function SelectByNoregNotransaksi() As DataTable
            ' The result stays Nothing unless Fill completes.
            Dim oReturnValue As DataTable
            Dim oCommand As New SqlClient.SqlCommand()
            oCommand.CommandText = "sprj_pakaiObatHD_SelectByNoregNotransaksi"
            oCommand.CommandType = CommandType.StoredProcedure
            Dim oReturnDT As New DataTable("rj_pakaiObatHD")
            Dim oAdapter As New SqlClient.SqlDataAdapter(oCommand)
            oCommand.Connection = Me._mainConnection

            Try
                ' Both filters are Char(15); if Noreg or NoTransaksiFm was never set, its default
                ' Null value is sent.
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@sNoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
                ' The procedure names this parameter @sNotran, but it carries the NoTransaksiFm
                ' field.
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@sNotran", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksiFm))
                Me._mainConnection.Open()
                ' Fill runs with both parameters already attached, and the schema comes from
                ' whatever the procedure returns.
                oAdapter.Fill(oReturnDT)
                oReturnValue = oReturnDT
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' The Finally block mirrors SelectAll, closing the connection and disposing both
                ' the command and the adapter whether or not Fill threw.
                Me._mainConnection.Close()
                oCommand.Dispose()
                oAdapter.Dispose()
            End Try
            ' The caller receives either the filled table, which may have zero rows, or Nothing
            ' after a published failure.
            Return oReturnValue
        End Function
#End Region

    End Class
#End Region
End Namespace
