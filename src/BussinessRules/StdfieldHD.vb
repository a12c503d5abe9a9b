' Maps the header record of a standard field, keyed by its field code, onto stored procedures that
' insert, update, delete and read all rows. Callers set KdField, NmField, TglCreate and Aktif,
' then call one method. That method builds typed parameters from the fields, opens the base class
' connection, runs the procedure and closes the connection in Finally. Errors go to
' ExceptionManager.Publish; if that returns, the method ends without reaching its Return, so
' Insert, Update and Delete yield False and SelectAll yields Nothing. Here, unlike in the detail
' class, each parameter carries an explicit SQL type and size.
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
    Public Class StdfieldHD
        Inherits BRInteractionBase


#Region " Class Member Declarations "
        ''' <summary>
        ''' The setters keep Null out of these two fields, while TglCreate and Aktif accept Null.
        ''' </summary>
        Private _kdfield, _nmfield As SqlString
        Private _tglcreate As SqlDateTime
        Private _aktif As SqlBoolean

#End Region
        Public Sub New()

        End Sub

        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "sprs_StdField_Header_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' Make use of base class' Connection object
            cmdToExecute.Connection = _mainConnection

            Try
                ' Uses the full SqlParameter constructor: type Char, size 10, input direction and
                ' the value last; the source column and DataRowVersion arguments matter only when
                ' an adapter maps a DataRow, so here only the value is used.
                cmdToExecute.Parameters.Add(New SqlParameter("@kdfield", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdfield))
                ' Declared as a char of length 30, so the server treats the name as fixed width
                ' and pads shorter values with spaces.
                cmdToExecute.Parameters.Add(New SqlParameter("@nmfield", SqlDbType.Char, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmfield))
                ' Precision 23 and scale 3 match the SQL Server datetime type; since the TglCreate
                ' setter allows Null, a Null date is sent as a database NULL.
                cmdToExecute.Parameters.Add(New SqlParameter("@tglcreate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglcreate))
                cmdToExecute.Parameters.Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _aktif))

                ' Opened inside Try, so a failed Open is published and yields False just like a
                ' failed procedure call.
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
        ''' Sends the same four typed parameters as Insert, to the update procedure.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "sprs_StdField_Header_Update"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' Make use of base class' Connection object
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@kdfield", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdfield))
                cmdToExecute.Parameters.Add(New SqlParameter("@nmfield", SqlDbType.Char, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmfield))
                cmdToExecute.Parameters.Add(New SqlParameter("@tglcreate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglcreate))
                cmdToExecute.Parameters.Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _aktif))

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
        ''' Only the field code is sent, so the other properties need not be set before deleting.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "sprs_StdField_Header_Delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' Make use of base class' Connection object
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@kdfield", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdfield))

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
            cmdToExecute.CommandText = "sprs_StdField_Header_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' The returned table carries the name bank, which is what any lookup by TableName will
            ' see.
            Dim result As DataTable = New DataTable("bank")
            ' Created before the connection is assigned; it shares the same command object, so the
            ' later assignment still applies to Fill.
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' Make use of base class' Connection object
            cmdToExecute.Connection = _mainConnection

            Try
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
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdField", "KdField can't be NULL")
                Else
                    Me._kdfield = Value
                End If
            End Set
        End Property

        Public Property [NmField]() As SqlString
            Get
                Return Me._nmfield
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmField", "NmField can't be NULL")
                Else
                    Me._nmfield = Value
                End If
            End Set
        End Property

        Public Property [TglCreate]() As SqlDateTime
            Get
                Return Me._tglcreate
            End Get
            Set(ByVal Value As SqlDateTime)
                Me._tglcreate = Value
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
