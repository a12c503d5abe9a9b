' Holds one line record as SqlString and SqlBoolean fields and moves it through stored procedures
' on the shared connection. Insert and Update send the code, name and active flag as explicitly
' typed parameters, Delete sends only the code, and SelectAll returns a table without loading any
' fields. The code, name and flag properties throw on SQL null, while the four account properties
' store any value. As in KonversiPotongStock, errors go to ExceptionManager.Publish and surface as
' False or Nothing.
#Region "Namespaces"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
#End Region

Namespace BussinessRules
Public Class line
    Inherits BRInteractionBase

#Region "Class Member Declarations"
    Private _accinv, _accscrap, _acchp, _accsales As SqlString
    Private _kdLine, _nmLine As SqlString

    ''' <summary>
    ''' SqlBoolean can represent null, but the Aktif setter refuses null. A value set through the
    ''' property is therefore always true or false.
    ''' </summary>
    Private _aktif As SqlBoolean
#End Region

    Sub New()
    End Sub

    Sub New(ByVal strConnectionString As String)
        Connectionstring = strConnectionString
    End Sub

    ''' <summary>
    ''' Returns True after ExecuteNonQuery. On an exception it publishes the error and falls out of
    ''' the function, so the result is False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_LineItem_Insert"

        ' 3 - Definitions of Stored Procedure
        cmdToExecute.CommandType = CommandType.StoredProcedure

        cmdToExecute.Connection = _mainConnection

        Try
            ' The ten-argument SqlParameter form fixes type and size: the code goes as Char(5) and
            ' the name as NVarChar(50). The DataRowVersion.Proposed argument matters only to a
            ' data adapter, not to ExecuteNonQuery.
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLine", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLine))
            cmdToExecute.Parameters.Add(New SqlParameter("@snmLine", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmLine))
            ' The flag is sent as Bit with precision 1, so true becomes 1 and false becomes 0.
            cmdToExecute.Parameters.Add(New SqlParameter("@baktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _aktif))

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
    ''' Sends the same three parameters as Insert, with the same types and sizes. The account fields
    ''' are not part of the call.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_LineItem_Update"

        ' 3 - Definitions of Stored Procedure
        cmdToExecute.CommandType = CommandType.StoredProcedure


        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLine", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLine))
            cmdToExecute.Parameters.Add(New SqlParameter("@snmLine", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmLine))
            cmdToExecute.Parameters.Add(New SqlParameter("@baktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _aktif))

            ' Open throws if the shared connection is already open. Finally always closes it, so
            ' sequential calls on one instance work.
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

    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_LineItem_Delete"

        ' JENIS COMMAND
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' MASUKIN KONEKSI
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLine", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLine))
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
    ''' Fills a table named fm_line and returns it; the fields are not read from it. On error the
    ''' result is Nothing rather than an empty table.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_LineItem_SelectAll"

        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim objResult As New DataTable("fm_line")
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

#Region "Class Property Declarations"
    Public Property KdLine() As SqlString
        Get
            Return (_kdLine)
        End Get
        Set(ByVal Value As SqlString)
            ' A null code is rejected at assignment, so the procedures never receive a null that
            ' came through this setter. The field itself is not checked again before sending.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdLine", "KdLine can't be NULL")
            Else
                _kdLine = Value
            End If
        End Set
    End Property

    Public Property NmLine() As SqlString
        Get
            Return (_nmLine)
        End Get
        Set(ByVal Value As SqlString)
            ' The same null check as KdLine, applied to the name sent as @snmLine.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NmLine", "NmLine can't be NULL")
            Else
                _nmLine = Value
            End If
        End Set
    End Property

    Public Property Aktif() As SqlBoolean
        Get
            Return (_aktif)
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Aktif", "Aktif can't be NULL")
            Else
                _aktif = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The account properties accept null and any text without checks.
    ''' </summary>
    Public Property Accinv() As SqlString
        Get
            Return (_accinv)
        End Get
        Set(ByVal Value As SqlString)
            _accinv = Value
        End Set
    End Property

    Public Property Accscrap() As SqlString
        Get
            Return (_accscrap)
        End Get
        Set(ByVal Value As SqlString)
            _accscrap = Value
        End Set
    End Property

    Public Property Acchp() As SqlString
        Get
            Return (_acchp)
        End Get
        Set(ByVal Value As SqlString)
            _acchp = Value
        End Set
    End Property

    Public Property Accsales() As SqlString
        Get
            Return (_accsales)
        End Get
        Set(ByVal Value As SqlString)
            _accsales = Value
        End Set
    End Property

#End Region

End Class
End Namespace
