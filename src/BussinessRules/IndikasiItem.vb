' Wraps the fm_IndikasiItem stored procedures, which link an item code to an indication code.
' Callers set kdItem, kdIndikasi and updater on an instance and then call a data method, which
' copies those fields into procedure parameters. All methods except SelectByKdIndikasi follow one
' pattern: build a command on the inherited _mainConnection, open it, run the procedure, and close
' it in Finally, so no connection stays open between calls. In those methods a failure is passed
' to ExceptionManager.Publish instead of being thrown, so writes return False and reads return
' Nothing.
#Region " ITEM-INDIKASI "

#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Imports DRAVANIX.Common

#End Region

Namespace BussinessRules
Public Class IndikasiItem : Inherits BRInteractionBase

#Region " Class Member Declarations "

    ''' <summary>
    ''' Each field keeps the default SqlString, which is Null, until its property is set. No method
    ''' in this class sends nmItem or nmIndikasi to a procedure.
    ''' </summary>
    Private _kdItem, _nmItem As SqlString
    Private _kdIndikasi, _nmIndikasi As SqlString
    ''' <summary>
    ''' Unlike the code and name fields, updater has no Null check in its setter.
    ''' </summary>
    Private _updater As SqlString
    Private _lupdate As SqlDateTime

#End Region

#Region " Methods "

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores the connection string on the base class before any data method runs.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        MyBase.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' The function name starts as False, so it becomes True only if ExecuteNonQuery returns
    ''' without throwing. The affected-row count is ignored, so True does not prove that a row was
    ''' inserted.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim oCmd As New SqlCommand

        With oCmd
            .CommandText = "spfm_IndikasiItem_Insert"
            .CommandType = CommandType.StoredProcedure

            .Connection = _mainConnection

            Try
                With .Parameters
                    ' The last constructor argument is the value actually sent. The empty source
                    ' column and DataRowVersion only matter when a data adapter drives the
                    ' command. The sizes Char 10, Char 6 and VarChar 15 are repeated in every
                    ' method that sends these codes, so change them together.
                    .Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))
                    .Add(New SqlParameter("@kdIndikasi", SqlDbType.Char, 6, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdIndikasi))
                    .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _updater))
                End With

                ' The connection opens only after the parameters are built. Finally closes it
                ' whether or not ExecuteNonQuery succeeds.
                _mainConnection.Open()
                .ExecuteNonQuery()
                Insert = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Close on a SqlConnection that is already closed does nothing, so this is
                ' harmless when Open itself failed.
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Sends the same three parameters as Insert. The procedure decides which row changes.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim oCmd As New SqlCommand

        With oCmd
            .CommandText = "spfm_IndikasiItem_Update"
            .CommandType = CommandType.StoredProcedure

            .Connection = _mainConnection

            Try
                With .Parameters
                    .Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))
                    .Add(New SqlParameter("@kdIndikasi", SqlDbType.Char, 6, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdIndikasi))
                    .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _updater))
                End With

                _mainConnection.Open()
                .ExecuteNonQuery()
                Update = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Sends both codes, so kdItem and kdIndikasi must both be set before the call. Delete, by
    ''' contrast, sends only kdItem.
    ''' </summary>
    Public Function DeleteBykdIndikasi() As Boolean
        Dim oCmd As New SqlCommand

        With oCmd
            .CommandText = "spfm_IndikasiItem_DeleteByKdIndikasi"
            .CommandType = CommandType.StoredProcedure

            .Connection = _mainConnection

            Try
                With .Parameters
                    .Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))
                    .Add(New SqlParameter("@kdIndikasi", SqlDbType.Char, 6, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdIndikasi))
                End With

                _mainConnection.Open()
                .ExecuteNonQuery()
                DeleteBykdIndikasi = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Only kdItem is passed, so whatever kdIndikasi holds has no effect on this call.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim oCmd As New SqlCommand

        With oCmd
            .CommandText = "spfm_IndikasiItem_Delete"
            .CommandType = CommandType.StoredProcedure

            .Connection = _mainConnection

            Try
                With .Parameters
                    .Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))
                End With

                _mainConnection.Open()
                .ExecuteNonQuery()
                Delete = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Returns a table named fm_IndikasiItem. It is empty when the procedure returns no rows, and
    ''' Nothing when an exception was published.
    ''' </summary>
    Public Function SelectBykdItem() As DataTable
        Dim oCmd As New SqlCommand
        Dim oTable As New DataTable("fm_IndikasiItem")
        Dim oAdapter As SqlDataAdapter

        With oCmd
            .CommandText = "spfm_IndikasiItem_SelectByKdItem"
            .CommandType = CommandType.StoredProcedure

            ' The adapter wraps this same command object, so the Connection and parameters set
            ' afterwards still apply when it fills.
            oAdapter = New SqlDataAdapter(oCmd)

            .Connection = _mainConnection

            Try
                .Parameters.Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))
                _mainConnection.Open()
                ' Fill leaves an already-open connection open, which is why Finally closes it
                ' explicitly.
                oAdapter.Fill(oTable)
                SelectBykdItem = oTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                ' The adapter is created before Try, so it is never Nothing here.
                oAdapter.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Takes no parameters, so no property needs to be set before the call. It has the same failure
    ''' result as SelectBykdItem.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim oCmd As New SqlCommand
        Dim oTable As New DataTable("fm_IndikasiItem")
        Dim oAdapter As SqlDataAdapter

        With oCmd
            .CommandText = "spfm_IndikasiItem_SelectAll"
            .CommandType = CommandType.StoredProcedure

            oAdapter = New SqlDataAdapter(oCmd)

            .Connection = _mainConnection

            Try
                _mainConnection.Open()
                oAdapter.Fill(oTable)
                SelectAll = oTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                oAdapter.Dispose()
            End Try
        End With
    End Function

#End Region

    ''' <summary>
    ''' The indication kdIndikasi of item kdItem; no row when the item does not have it.
    ''' </summary>
    Public Function SelectByKdIndikasi() As DataTable
        ' Unlike the other methods, this one goes through the inherited ExecuteTable and builds
        ' its parameters without an explicit type or size. Each parameter's type is inferred from
        ' the SqlString value.
        Return ExecuteTable("spfm_IndikasiItem_SelectByKdIndikasi", New SqlParameter("@kdItem", _kdItem), New SqlParameter("@kdIndikasi", _kdIndikasi))
    End Function

#Region " Class Property Declarations "

    Public Property kdItem() As SqlString
        Get
            Return _kdItem
        End Get
        Set(ByVal Value As SqlString)
            ' Every code and name setter rejects SqlString.Null with ArgumentOutOfRangeException
            ' and leaves the field unchanged. A field can still hold Null only if its property was
            ' never set.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdItem", "Item code can't be NULL")
            Else
                _kdItem = Value
            End If
        End Set
    End Property

    Public Property nmItem() As SqlString
        Get
            Return _nmItem
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmItem", "Item name can't be NULL")
            Else
                _nmItem = Value
            End If
        End Set
    End Property

    Public Property kdIndikasi() As SqlString
        Get
            Return _kdIndikasi
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdIndikasi", "Active substance code can't be NULL")
            Else
                _kdIndikasi = Value
            End If
        End Set
    End Property

    Public Property nmIndikasi() As SqlString
        Get
            Return _nmIndikasi
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmIndikasi", "Active substance name code can't be NULL")
            Else
                _nmIndikasi = Value
            End If
        End Set
    End Property

    Public Property updater() As SqlString
        Get
            Return _updater
        End Get
        Set(ByVal value As SqlString)
            ' Accepts any value, including Null. Insert and Update then pass that value as
            ' @updater.
            _updater = value
        End Set
    End Property

#End Region

End Class
End Namespace
#End Region
