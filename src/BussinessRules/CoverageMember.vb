' Reads and writes item discount rows of a member package through stored procedures, creating one
' SqlCommand per call on the inherited _mainConnection. Update and Delete address a single row by
' Counter, DeleteByKdPaket and SelectByKdPaket work on a package within App, SelectAll takes no
' filter, and SelectByKdPaketKdItem loads one item's discount back into the fields. The properties
' are the only input: a caller sets the key fields, plus the discount fields and UsrUpdate for
' Update, before invoking a method. Each method opens the connection, runs, and closes it in
' Finally, so calls on one instance must not overlap.
Imports System.Data
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports System.Data.SqlClient
Imports eWorld.UI

Namespace BussinessRules
Public Class CoverageMember
    Inherits BRInteractionBase

#Region " Member Variables "
    ''' <summary>
    ''' Until first set or loaded, these strings hold SQL null; the property setters refuse null,
    ''' but they cannot prevent a field that was never assigned from staying null.
    ''' </summary>
    Private _kdpaket, _nmpaket, _kditem, _nmitem, _app, _usrupdate As SqlString
    ''' <summary>
    ''' The four money values travel as separate Money parameters in Update, and
    ''' SelectByKdPaketKdItem fills all four from one row.
    ''' </summary>
    Private _diskonnilai, _diskonnilai2, _diskonnilai3, _diskonnilai4 As SqlMoney
    ''' <summary>
    ''' _counter identifies a single row for Update and Delete, while _diskonpersen is sent to the
    ''' database as decimal(5,2).
    ''' </summary>
    Private _diskonpersen, _counter As SqlDecimal
    Private _fpersen As SqlBoolean
#End Region

#Region " Constructors "

    Public Sub New()
    End Sub

#End Region

#Region " Class Method "


    ''' <summary>
    ''' Writes all discount fields and UsrUpdate for the row chosen by Counter, App, KdItem and
    ''' KdPaket. It returns True once the procedure ran, or False after the exception is published,
    ''' because the Catch leaves the function without a Return.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "dbo.[sprs_CoverageMember_Update]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            ' The SqlParameter arguments run name, type, size, direction, nullable, precision,
            ' scale, source column, row version and value; precision 24 with scale 0 carries
            ' Counter as a whole number of up to 24 digits.
            cmdToExecute.Parameters.Add(New SqlParameter("@counter", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 24, 0, String.Empty, DataRowVersion.Proposed, _counter))
            cmdToExecute.Parameters.Add(New SqlParameter("@App", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _app))
            cmdToExecute.Parameters.Add(New SqlParameter("@kditem", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kditem))
            cmdToExecute.Parameters.Add(New SqlParameter("@kdpaket", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdpaket))
            cmdToExecute.Parameters.Add(New SqlParameter("@fpersen", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _fpersen))
            ' decimal(5,2) holds up to three digits before the point and two after, so a value
            ' such as 12.50 fits while 1000 exceeds the type.
            cmdToExecute.Parameters.Add(New SqlParameter("@diskonpersen", SqlDbType.Decimal, 5, ParameterDirection.Input, False, 5, 2, String.Empty, DataRowVersion.Proposed, _diskonpersen))
            ' Money with precision 19 and scale 4 matches SQL Server's money type; all four
            ' amounts are bound the same way and are sent whatever FPersen holds.
            cmdToExecute.Parameters.Add(New SqlParameter("@diskonnilai", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _diskonnilai))
            cmdToExecute.Parameters.Add(New SqlParameter("@diskonnilai2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _diskonnilai2))
            cmdToExecute.Parameters.Add(New SqlParameter("@diskonnilai3", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _diskonnilai3))
            cmdToExecute.Parameters.Add(New SqlParameter("@diskonnilai4", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _diskonnilai4))
            ' UsrUpdate goes out as Char(10); a field never set is still sent, as a database null.
            cmdToExecute.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _usrupdate))
            ' Opening inside Try means a failed Open is published like any other error, and
            ' Finally still calls Close, which does nothing on a closed SqlConnection.
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            ' Finally runs after this Return, so the connection closes and the command is disposed
            ' before True reaches the caller.
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Removes a row by Counter alone; App, KdItem and KdPaket are not sent, so Counter must
    ''' already identify the row, for example the value SelectByKdPaketKdItem loads.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "dbo.[sprs_CoverageMember_Delete]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@counter", SqlDbType.Decimal, 13, ParameterDirection.Input, False, 24, 0, String.Empty, DataRowVersion.Proposed, _counter))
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
    ''' The rows removed are chosen by KdPaket and App alone; no Counter or KdItem is sent. Returns
    ''' False after publishing any error.
    ''' </summary>
    Public Function DeleteByKdPaket() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "dbo.[sprs_CoverageMember_DeleteByKdPaket]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@kdpaket", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdpaket))
            cmdToExecute.Parameters.Add(New SqlParameter("@app", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _app))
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
    ''' Sends no parameters, so the result does not depend on any field; the DataTable is named
    ''' CoverageMember, as in SelectByKdPaket.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "dbo.[sprs_CovergeMember_SelectAll]"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim retValue As DataTable = New DataTable("CoverageMember")
        ' The adapter keeps a reference to the command, so setting the connection on the next line
        ' still takes effect when Fill runs.
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            _mainConnection.Open()
            ' Fill leaves the connection open because it was already open; Finally closes it. On
            ' error the function returns Nothing, not an empty table.
            adapter.Fill(retValue)
            Return retValue
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Lists rows for KdPaket within App; unlike SelectByKdPaketKdItem, it copies nothing into the
    ''' fields.
    ''' </summary>
    Public Function SelectByKdPaket() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "dbo.[sprs_CoverageMember_SelectByKdPaket]"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim retValue As DataTable = New DataTable("CoverageMember")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@App", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _app))
            cmdToExecute.Parameters.Add(New SqlParameter("@kdpaket", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdpaket))
            _mainConnection.Open()
            adapter.Fill(retValue)
            Return retValue
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function


#End Region

    ''' <summary>
    ''' The discount of item KdItem in member package KdPaket for App; the first row fills
    ''' Counter, FPersen, DiskonPersen and DiskonNilai to DiskonNilai4.
    ''' </summary>
    Public Function SelectByKdPaketKdItem() As DataTable
        ' No type or length is declared here, so the parameters take their type from the SqlString
        ' values rather than the Char(10) and Char(15) shapes Update uses.
        Dim table As DataTable = ExecuteTable("sprs_CoverageMember_SelectByKdPaketKdItem", New SqlParameter("@kdpaket", _kdpaket), New SqlParameter("@kditem", _kditem), New SqlParameter("@App", _app))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' These assignments write the fields directly, so the null checks in the setters
                ' below are not applied, and whatever ProcessNull returns for a DBNull column is
                ' stored as is. Fields not listed here, such as KdPaket and UsrUpdate, keep their
                ' values.
                _counter = ProcessNull.GetDecimal(.Item("counter"))
                _fpersen = ProcessNull.GetBoolean(.Item("fpersen"))
                _diskonpersen = ProcessNull.GetDecimal(.Item("diskonpersen"))
                ' The three ProcessNull.GetDecimal results for the money columns are converted to
                ' SqlMoney on assignment.
                _diskonnilai = ProcessNull.GetDecimal(.Item("diskonnilai"))
                _diskonnilai2 = ProcessNull.GetDecimal(.Item("diskonnilai2"))
                _diskonnilai3 = ProcessNull.GetDecimal(.Item("diskonnilai3"))
                _diskonnilai4 = ProcessNull.GetDecimal(.Item("diskonnilai4"))
            End With
        End If
        Return table
    End Function

#Region "Class Property Declarations"
    ''' <summary>
    ''' Every setter in this region throws ArgumentOutOfRangeException for a SQL null, so a caller
    ''' cannot clear a field through its property.
    ''' </summary>
    Public Property Counter() As SqlDecimal
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlDecimal)
            ' A null Counter must be kept out because Delete sends nothing else to pick its row.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("counter", "counter can't be NULL")
            Else
                _counter = Value
            End If
        End Set
    End Property
    Public Property App() As SqlString
        Get
            Return _app
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("App", "App can't be NULL")
            Else
                _app = Value
            End If
        End Set
    End Property
    Public Property KdPaket() As SqlString
        Get
            Return _kdpaket
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdPaket", "KdPaket can't be NULL")
            Else
                _kdpaket = Value
            End If
        End Set
    End Property
    Public Property NmPaket() As SqlString
        Get
            Return _nmpaket
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmpaket", "nmpaket can't be NULL")
            Else
                _nmpaket = Value
            End If
        End Set
    End Property
    Public Property KdItem() As SqlString
        Get
            Return _kditem
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdItem", "KdItem can't be NULL")
            Else
                _kditem = Value
            End If
        End Set
    End Property
    Public Property NmItem() As SqlString
        Get
            Return _nmitem
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NmItem", "NmItem can't be NULL")
            Else
                _nmitem = Value
            End If
        End Set
    End Property
    Public Property UsrUpdate() As SqlString
        Get
            Return _usrupdate
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("UsrUpdate", "UsrUpdate can't be NULL")
            Else
                _usrupdate = Value
            End If
        End Set
    End Property
    Public Property FPersen() As SqlBoolean
        Get
            Return _fpersen
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("FPersen", "fpersen can't be NULL")
            Else
                _fpersen = Value
            End If
        End Set
    End Property
    Public Property DiskonPersen() As SqlDecimal
        Get
            Return _diskonpersen
        End Get
        Set(ByVal Value As SqlDecimal)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DiskonPersen", "DiskonPersen can't be NULL")
            Else
                _diskonpersen = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Like the other setters, this one rejects only null; zero and negative amounts are accepted
    ''' and sent by Update unchanged.
    ''' </summary>
    Public Property DiskonNilai() As SqlMoney
        Get
            Return _diskonnilai
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("diskonnilai", "DiskonNilai can't be NULL")
            Else
                _diskonnilai = Value
            End If
        End Set
    End Property
    Public Property DiskonNilai2() As SqlMoney
        Get
            Return _diskonnilai2
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("diskonnilai2", "DiskonNilai2 can't be NULL")
            Else
                _diskonnilai2 = Value
            End If
        End Set
    End Property
    Public Property DiskonNilai3() As SqlMoney
        Get
            Return _diskonnilai3
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("diskonnilai3", "DiskonNilai3 can't be NULL")
            Else
                _diskonnilai3 = Value
            End If
        End Set
    End Property
    Public Property DiskonNilai4() As SqlMoney
        Get
            Return _diskonnilai4
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("diskonnilai4", "DiskonNilai4 can't be NULL")
            Else
                _diskonnilai4 = Value
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
