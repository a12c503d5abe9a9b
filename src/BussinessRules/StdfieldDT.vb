' Maps detail rows of a standard field, each identified by a field code plus a user code, onto
' stored procedures that insert, update, delete and read them. Callers set the properties first
' and then call one method. That method reads the private fields, builds a SqlCommand on the base
' class connection, opens the connection, runs the procedure and closes it again in Finally.
' SelectOne works the other way, copying the first returned row back into the same fields. Caught
' errors go to ExceptionManager.Publish; if that returns, the method ends without reaching its
' Return, so a Boolean method yields False and a table method yields Nothing.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Windows.Forms

Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.BizRuleInteraction

Namespace BussinessRules
    Public Class StdfieldDT
        Inherits BRInteractionBase


#Region " Class Member Declarations "

        ''' <summary>
        ''' These hold the values that the command methods send as parameters; they change only
        ''' through the property setters and SelectOne.
        ''' </summary>
        Private _kdfield, _kduser, _nmkduser, _keterangan As SqlString
        Private _aktif As SqlBoolean


#End Region
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets the base class connection string; the parameterless constructor leaves it to be set
        ''' later.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Sends all five fields to the insert procedure and returns True once ExecuteNonQuery
        ''' finishes; the affected row count is ignored, so True only means nothing threw.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "sprs_StdField_Detil_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' Make use of base class' Connection object
            cmdToExecute.Connection = _mainConnection

            Try
                ' Values go through the name-and-value overload with no explicit SQL type or size,
                ' so each parameter's type is inferred from its SqlString or SqlBoolean value.
                cmdToExecute.Parameters.Add("@kdfield", _kdfield)
                cmdToExecute.Parameters.Add("@kduser", _kduser)
                cmdToExecute.Parameters.Add("@nmkduser", _nmkduser)
                cmdToExecute.Parameters.Add("@keterangan", _keterangan)
                cmdToExecute.Parameters.Add("@aktif", _aktif)

                ' Open sits inside Try, so an already open connection or an unreachable server
                ' makes it throw, the error is published and the method yields False.
                _mainConnection.Open()

                cmdToExecute.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Runs after Return True as well as after a failure, so the shared connection is
                ' left closed for the next call; closing a connection that never opened does
                ' nothing.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sends the same parameter set as Insert, to the update procedure.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "sprs_StdField_Detil_Update"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' Make use of base class' Connection object
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add("@kdfield", _kdfield)
                cmdToExecute.Parameters.Add("@kduser", _kduser)
                cmdToExecute.Parameters.Add("@nmkduser", _nmkduser)
                cmdToExecute.Parameters.Add("@keterangan", _keterangan)
                cmdToExecute.Parameters.Add("@aktif", _aktif)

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
        ''' Only the two key fields are sent, so NmKdUser, Keterangan and Aktif need not be set
        ''' before deleting.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "sprs_StdField_Detil_Delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' Make use of base class' Connection object
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add("@kdfield", _kdfield)
                cmdToExecute.Parameters.Add("@kduser", _kduser)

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

        Public Function DeleteByKdField() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "sprs_StdField_Detil_DeleteByKdField"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' Make use of base class' Connection object
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add("@kdfield", _kdfield)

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

        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprs_StdField_Detil_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim result As DataTable = New DataTable("stdfielddt")
            ' The adapter keeps a reference to cmdToExecute, so the connection assigned to the
            ' command afterwards is still used by Fill.
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' Make use of base class' Connection object
            cmdToExecute.Connection = _mainConnection

            Try
                ' The connection is opened before Fill, so Fill leaves it open as it found it, and
                ' Finally closes it.
                _mainConnection.Open()

                adapter.Fill(result)

                Return result
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                ' Disposing the adapter does not affect the returned table, which already holds
                ' the filled rows.
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current KdField and KdUser into the fields. Returns the table,
        ''' empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim table As DataTable = ExecuteTable("sprs_StdField_Detil_SelectOne", _
                New SqlParameter("@kdfield", _kdfield), _
                New SqlParameter("@kduser", _kduser))
            ' Fields are overwritten only for non-null columns, so if keterangan is DBNull while
            ' the field still holds text from an earlier call, that text stays; a Nothing or empty
            ' table changes no field.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Assigns straight to the fields through CStr and CBool, so the Null checks in
                    ' the property setters are not involved.
                    If Not IsDBNull(.Item("kdfield")) Then _kdfield = CStr(.Item("kdfield"))
                    If Not IsDBNull(.Item("kduser")) Then _kduser = CStr(.Item("kduser"))
                    If Not IsDBNull(.Item("nmkduser")) Then _nmkduser = CStr(.Item("nmkduser"))
                    If Not IsDBNull(.Item("keterangan")) Then _keterangan = CStr(.Item("keterangan"))
                    If Not IsDBNull(.Item("aktif")) Then _aktif = CBool(.Item("aktif"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' Reads by field code only; the parameter is added inside Try, so any failure there is
        ''' published like the rest.
        ''' </summary>
        Public Function SelectByKdField() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprs_StdField_Detil_SelectByKdfield"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim result As DataTable = New DataTable("stdfielddt")
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' Make use of base class' Connection object
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add("@kdfield", _kdfield)

                _mainConnection.Open()

                adapter.Fill(result)

                Return result
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Identical to SelectByKdField except for the procedure it calls.
        ''' </summary>
        Public Function SelectByKdFieldByNmKdUser() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprs_StdField_Detil_SelectByKdfield_OrderByNmKdUser"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim result As DataTable = New DataTable("stdfielddt")
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' Make use of base class' Connection object
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add("@kdfield", _kdfield)

                _mainConnection.Open()

                adapter.Fill(result)

                Return result
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function


#Region "Class Property Declarations"
        Public Property [KdField]() As SqlString
            Get
                Return Me._kdfield
            End Get
            Set(ByVal Value As SqlString)
                ' Null is rejected here, so KdField can only be Null if it was never set and
                ' SelectOne never loaded it.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdField", "KdField can't be NULL")
                Else
                    Me._kdfield = Value
                End If
            End Set
        End Property

        Public Property [KdUser]() As SqlString
            Get
                Return Me._kduser
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdUser", "KdUser can't be NULL")
                Else
                    Me._kduser = Value
                End If
            End Set
        End Property

        Public Property [NmKdUser]() As SqlString
            Get
                Return Me._nmkduser
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmKdUser", "NmKdUser can't be NULL")
                Else
                    Me._nmkduser = Value
                End If
            End Set
        End Property

        Public Property [Keterangan]() As SqlString
            Get
                Return Me._keterangan
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
                Else
                    Me._keterangan = Value
                End If
            End Set
        End Property

        Public Property [Aktif]() As SqlBoolean
            Get
                Return Me._aktif
            End Get
            Set(ByVal Value As SqlBoolean)
                Me._aktif = Value
            End Set
        End Property


#End Region

    End Class
End Namespace
