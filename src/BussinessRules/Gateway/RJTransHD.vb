' Wraps one record of the rj_transhd stored procedures in typed SqlTypes fields and runs queries
' and one batch insert against it. Nobukti and Noreg act as the key: SelectOne and
' CreatePemakaianBarang send both as 15-character parameters, and SelectAllBynoreg sends only
' Noreg, so they must be set before those calls. SelectOne copies the first matching row back into
' the fields. CreatePemakaianBarang reads rows for the current key and, for each one, inserts a
' header, takes the @dcID it returns and creates detail lines, all in a single transaction, with
' Updater and TglUpdate as audit values. SelectAll and SelectAllBynoreg publish errors and return
' Nothing instead of throwing.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common

Namespace BussinessRules.Gateway
#Region "RJTransHD"
    Public Class RJTransHD
        Inherits BRInteractionBase

#Region " Class Member Declarations "
        ''' <summary>
        ''' Filled by SelectOne through CBool; unlike the key fields, it may hold Null.
        ''' </summary>
        Private _posting As SqlBoolean
        Private _nobill, _noresep, _kdpoli, _kdpoliOld, _nobukti, _noreg, _tgltrans, _updater As SqlString
        Private _tglUpdate As SqlDateTime
#End Region

#Region " Property Declarations "

        Public Property Nobukti() As SqlString
            Get
                Return _nobukti
            End Get
            Set(ByVal Value As SqlString)
                ' Null is rejected, so the key can't be cleared through the property. The field
                ' itself starts as Null until a value is set or SelectOne loads one.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
                Else
                    _nobukti = Value
                End If
            End Set
        End Property
        Public Property Noreg() As SqlString
            Get
                Return _noreg
            End Get
            Set(ByVal Value As SqlString)
                ' Same null rule as Nobukti. Both keys must hold values for SelectOne and
                ' CreatePemakaianBarang to address the intended transaction.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noreg", "Noreg can't be NULL")
                Else
                    _noreg = Value
                End If
            End Set
        End Property

        Public Property Tgltrans() As SqlString
            Get
                Return _tgltrans
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tgltrans", "Tgltrans can't be NULL")
                Else
                    _tgltrans = Value
                End If
            End Set
        End Property
        Public Property Kdpoli() As SqlString
            Get
                Return _kdpoli
            End Get
            Set(ByVal Value As SqlString)
                ' Kdpoli, KdpoliOld and Tgltrans follow the same rule: assigning Null throws, and
                ' assigning any other value is stored as given.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdpoli", "Kdpoli can't be NULL")
                Else
                    _kdpoli = Value
                End If
            End Set
        End Property
        Public Property KdpoliOld() As SqlString
            Get
                Return _kdpoliOld
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdpoliOld", "KdpoliOld can't be NULL")
                Else
                    _kdpoliOld = Value
                End If
            End Set
        End Property

        Public Property Posting() As SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlBoolean)
                ' Posting, Nobill, Noresep, Updater and TglUpdate accept Null without any check.
                _posting = Value
            End Set
        End Property
        Public Property Nobill() As SqlString
            Get
                Return _nobill
            End Get
            Set(ByVal Value As SqlString)
                _nobill = Value
            End Set
        End Property
        Public Property Noresep() As SqlString
            Get
                Return _noresep
            End Get
            Set(ByVal Value As SqlString)
                _noresep = Value
            End Set
        End Property
        Public Property Updater() As SqlString
            Get
                Return _updater
            End Get
            Set(ByVal Value As SqlString)
                _updater = Value
            End Set
        End Property

        Public Property TglUpdate() As SqlDateTime
            Get
                Return _tglUpdate
            End Get
            Set(ByVal Value As SqlDateTime)
                _tglUpdate = Value
            End Set
        End Property
#End Region

#Region "Non-CRUD Method Declarations"
#End Region

#Region " Class Method Declarations "
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal strConnectionString As String)
            MyBase.New()
            ' The connection string is assigned after the base constructor runs; the parameterless
            ' overload doesn't set one here.
            Me.ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Fills a table named rj_transhd from sprj_transhd_SelectAll. The shared connection is
        ''' opened only for the fill and closed in Finally, whether the fill succeeds or not.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim oReturnValue As DataTable
            Dim oCommand As New SqlClient.SqlCommand()
            oCommand.CommandText = "sprj_transhd_SelectAll"
            oCommand.CommandType = CommandType.StoredProcedure
            Dim oReturnDT As New DataTable("rj_transhd")
            Dim oAdapter As New SqlClient.SqlDataAdapter(oCommand)
            oCommand.Connection = Me._mainConnection

            Try
                Me._mainConnection.Open()
                oAdapter.Fill(oReturnDT)
                oReturnValue = oReturnDT
            Catch ex As Exception
                ' The exception is published and swallowed. oReturnValue is never assigned on this
                ' path, so the caller gets Nothing.
                ExceptionManager.Publish(ex)
            Finally
                Me._mainConnection.Close()
                oCommand.Dispose()
                oAdapter.Dispose()
            End Try
            Return oReturnValue
        End Function

        ''' <summary>
        ''' Loads the row of the current Nobukti and Noreg into the fields. Returns the table, empty
        ''' when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' The parameters read the fields directly, so an unset key is sent as a Null SqlString
            ' instead of raising an error.
            Dim table As DataTable = ExecuteTable("sprj_transhd_SelectOne", _
                New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti), _
                New SqlClient.SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Each column is copied only when it isn't DBNull, so a null column leaves the
                    ' field with whatever value it held before the call. For example, a NULL
                    ' tglUpdate keeps a TglUpdate assigned earlier.
                    If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
                    If Not IsDBNull(.Item("noreg")) Then _noreg = CStr(.Item("noreg"))
                    If Not IsDBNull(.Item("tgltrans")) Then _tgltrans = CStr(.Item("tgltrans"))
                    If Not IsDBNull(.Item("kdpoli")) Then _kdpoli = CStr(.Item("kdpoli"))
                    If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                    If Not IsDBNull(.Item("nobill")) Then _nobill = CStr(.Item("nobill"))
                    If Not IsDBNull(.Item("noresep")) Then _noresep = CStr(.Item("noresep"))
                    If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                    ' CDate produces a Date, which is implicitly widened to SqlDateTime on
                    ' assignment.
                    If Not IsDBNull(.Item("tglUpdate")) Then _tglUpdate = CDate(.Item("tglUpdate"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' Lists every header row for the current Noreg, using the same open, fill and close
        ''' pattern as SelectAll and also returning Nothing on error; Nobukti plays no part.
        ''' </summary>
        Public Function SelectAllBynoreg() As DataTable
            Dim oReturnValue As DataTable
            Dim oCommand As New SqlClient.SqlCommand()
            oCommand.CommandText = "sprj_transhd_SelectAllBynoreg"
            oCommand.CommandType = CommandType.StoredProcedure
            Dim oReturnDT As New DataTable("rj_transhd")
            Dim oAdapter As New SqlClient.SqlDataAdapter(oCommand)
            oCommand.Connection = Me._mainConnection

            Try
                ' The parameter is added inside the Try, so a failure while building it is
                ' published like a failure in the fill.
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
                Me._mainConnection.Open()
                oAdapter.Fill(oReturnDT)
                oReturnValue = oReturnDT
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                Me._mainConnection.Close()
                oCommand.Dispose()
                oAdapter.Dispose()
            End Try
            Return oReturnValue
        End Function

        ''' <summary>
        ''' Returns True after commit, including when the source query returns no rows. Returns
        ''' False when any step in the Try fails, after rolling back every header and detail written
        ''' so far.
        ''' </summary>
        Public Function CreatePemakaianBarang() As Boolean
            Dim oReturnValue As Boolean
            ' Uses its own connection built from HisConfiguration.ConnectionString rather than
            ' _mainConnection; this connection is closed in Finally.
            Dim _ObjectConnection As New SqlClient.SqlConnection(Common.HisConfiguration.ConnectionString)
            Dim oCommand As New SqlClient.SqlCommand()
            oCommand.CommandText = "sprj_pakaiObat_selectRJTrans"
            oCommand.CommandType = CommandType.StoredProcedure

            'connect to the db and BEGIN THE TRANSACTION
            _ObjectConnection.Open()
            ' Open and BeginTransaction run before the Try, so a failure in either reaches the
            ' caller as an exception; it isn't published and nothing is rolled back.
            Dim transaction As SqlClient.SqlTransaction
            transaction = _ObjectConnection.BeginTransaction
            ' Every command in this method carries both this connection and this transaction,
            ' because SqlClient refuses to run a command on a connection with a pending local
            ' transaction unless the command is enlisted in it.
            oCommand.Connection = _ObjectConnection
            oCommand.Transaction = transaction

            Try
                Dim oAdapter As New SqlClient.SqlDataAdapter(oCommand)
                Dim oEntityDT As New DataTable("rj_transhd")

                oCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                oCommand.Parameters.Add(New SqlClient.SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
                oAdapter.Fill(oEntityDT)
                Dim oRow As DataRow
                Dim i As Integer

                'Loop each row in the datatable 
                Dim oRows() As DataRow = oEntityDT.Select()

                Dim id As SqlDecimal

                If oRows.Length > 0 Then
                    ' The loop runs from 1 to Length and indexes with i - 1, so three rows are
                    ' visited at 0, 1 and 2.
                    For i = 1 To oRows.Length
                        oRow = oRows((i - 1))
                        Dim oCommand1 As New SqlClient.SqlCommand
                        With oCommand1
                            .CommandText = "sprj_pakaiObatHD_Insert"
                            .CommandType = CommandType.StoredProcedure
                            .Transaction = transaction
                            .Connection = _ObjectConnection
                            ' CStr on a DBNull column throws InvalidCastException, which rolls
                            ' back the whole batch. @skdPaket is declared nullable but still
                            ' passes through CStr.
                            .Parameters.Add(New SqlClient.SqlParameter("@sNoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(oRow("Noreg")))))
                            .Parameters.Add(New SqlClient.SqlParameter("@skdPoli", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(oRow("kdPoli")))))
                            .Parameters.Add(New SqlClient.SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(oRow("kdGudang")))))
                            .Parameters.Add(New SqlClient.SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(oRow("kdLokasi")))))
                            .Parameters.Add(New SqlClient.SqlParameter("@snoTransaksiFm", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(oRow("nobukti")))))
                            .Parameters.Add(New SqlClient.SqlParameter("@skdLayan", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(oRow("kdlayan")))))
                            .Parameters.Add(New SqlClient.SqlParameter("@skdPaket", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(oRow("kdPaket")))))
                            ' Every header inserted here gets @bisPaket set to False.
                            .Parameters.Add(New SqlClient.SqlParameter("@bisPaket", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                            ' Declared as Output, so after ExecuteNonQuery the procedure's @dcID
                            ' value can be read back and passed to the detail call for the same
                            ' row.
                            .Parameters.Add(New SqlClient.SqlParameter("@dcID", SqlDbType.Decimal, 9, ParameterDirection.Output, True, 18, 0, "", DataRowVersion.Proposed, id))
                            .Parameters.Add(New SqlClient.SqlParameter("@sUpdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                            .Parameters.Add(New SqlClient.SqlParameter("@dTglUpdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglUpdate))

                            .ExecuteNonQuery()
                            ' CDec throws if the procedure leaves @dcID as DBNull, and that also
                            ' rolls back the batch. The value is wrapped as SqlDecimal for the
                            ' detail command.
                            id = New SqlDecimal(CDec(.Parameters("@dcID").Value))
                            .Dispose()
                        End With

                        Dim oCommand2 As New SqlClient.SqlCommand
                        With oCommand2
                            .CommandText = "sprj_pakaiObat_CreateDT"
                            .CommandType = CommandType.StoredProcedure
                            .Transaction = transaction
                            .Connection = _ObjectConnection

                            ' Passes the @dcID just read together with the same row's kdlayan,
                            ' which ties each detail call to the header inserted in this pass.
                            .Parameters.Add(New SqlClient.SqlParameter("@dcID", SqlDbType.Decimal, 9, ParameterDirection.Input, True, 18, 0, "", DataRowVersion.Proposed, id))
                            .Parameters.Add(New SqlClient.SqlParameter("@skdLayan", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(oRow("kdlayan")))))

                            .ExecuteNonQuery()
                            .Dispose()
                        End With

                    Next i
                End If
                ' The commit runs only after every row is processed, so a failure on the last row
                ' also undoes the rows before it.
                transaction.Commit()
                oReturnValue = True

            Catch ex As Exception
                ' The rollback runs before publishing, and oReturnValue keeps its default of
                ' False.
                transaction.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                ' Runs on both paths and releases the transaction and the connection opened by
                ' this method.
                transaction.Dispose()
                _ObjectConnection.Close()
                oCommand.Dispose()
            End Try
            Return oReturnValue
        End Function
#End Region

    End Class
#End Region
End Namespace
