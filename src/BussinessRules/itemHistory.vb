' Writes one record through the spfm_ItemHistory_Insert stored procedure. Callers first fill the
' fields through the properties, each of which rejects a SQL null with an
' ArgumentOutOfRangeException. They then call Insert, which maps each sent field to a typed
' parameter and runs the procedure on the connection held by the base class. Every value field
' except the updater has a counterpart whose name ends in "baru", and both are sent side by side.
' Insert reports a failure by publishing the exception and returning False.
#Region "System Reference"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
#End Region
Namespace BussinessRules
''' <summary>
''' Holds one record's values between property assignment and Insert. Nothing here resets the fields
''' after Insert, so a second Insert resends the same values unless the properties are set again.
''' </summary>
Public Class itemHistory
    Inherits BRInteractionBase

#Region " Class Member Declarations "
    ''' <summary>
    ''' Code fields are sent as fixed-length Char parameters: _kdbarang as 10 characters, and
    ''' _kdmarkup and _kdmarkupbaru as 5 characters each.
    ''' </summary>
    Private _kdbarang, _kdmarkup,_kdmarkupbaru As SqlTypes.SqlString
    Private _updater As SqlTypes.SqlString
    ''' <summary>
    ''' Money fields map to Money parameters with precision 19 and scale 4. A field that is never
    ''' assigned keeps the structure's default, which is SQL null, so the procedure receives NULL
    ''' for it.
    ''' </summary>
    Private _hargadsrkc, _hargadsrkcbaru As SqlTypes.SqlMoney
    Private _hargadsrbs, _hargadsrbsbaru As SqlTypes.SqlMoney
    Private _hargajual, _hargajualbaru As SqlTypes.SqlMoney
    ''' <summary>
    ''' The markup pair is SqlDouble and maps to Float parameters, so its values are not held to
    ''' four decimal places as the money fields are.
    ''' </summary>
    Private _hargastock,_hargastockbaru As SqlTypes.SqlMoney, _markup, _markupbaru As SqlTypes.SqlDouble
    Private _lupdate As SqlTypes.SqlDateTime

#End Region

#Region " Class Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Sets the connection string on the base class. The parameterless constructor above leaves it
    ''' to be set later through ConnectionString.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        Me.ConnectionString = strConnectionString
    End Sub
#End Region

#Region " Class Method "

    ''' <summary>Fungsi Insert Item History</summary>
    Overrides Function Insert() As Boolean
        'Set default to false
        Insert = False

        'Setup Command Object
        Dim cmdToExecute As SqlCommand
        cmdToExecute = New SqlCommand
        Dim strBuilderCommand As New System.Text.StringBuilder

        'Setup StoredProcedure Name
        cmdToExecute.CommandText = "spfm_ItemHistory_Insert"

        'Setup CommandType to StoredProcedure.
        cmdToExecute.CommandType = System.Data.CommandType.StoredProcedure

        'Assign Connection from Base Class.
        cmdToExecute.Connection = _mainConnection

        ' The parameters are built inside the Try, so a failure while creating them is published
        ' like a database error and Insert returns False.
        Try
            'Setup Parameter For StoredProcedure.
            cmdToExecute.Parameters.Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            ' Values are supplied directly, so the empty source column and DataRowVersion.Proposed
            ' play no part when the command is executed. Size 8 with precision 19 and scale 4
            ' describes SQL Server's money type.
            cmdToExecute.Parameters.Add(New SqlParameter("@hargadsrkc", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargadsrkc))
            cmdToExecute.Parameters.Add(New SqlParameter("@hargadsrkcbaru", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargadsrkcbaru))
            cmdToExecute.Parameters.Add(New SqlParameter("@hargadsrbs", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargadsrbs))
            cmdToExecute.Parameters.Add(New SqlParameter("@hargadsrbsbaru", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargadsrbsbaru))
            cmdToExecute.Parameters.Add(New SqlParameter("@hargajual", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargajual))
            cmdToExecute.Parameters.Add(New SqlParameter("@hargajualbaru", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargajualbaru))
            cmdToExecute.Parameters.Add(New SqlParameter("@hargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargastock))
            cmdToExecute.Parameters.Add(New SqlParameter("@hargastockbaru", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargastockbaru))
            ' Float is SQL Server's 8-byte floating type, which matches the SqlDouble fields it
            ' carries.
            cmdToExecute.Parameters.Add(New SqlParameter("@markup", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _markup))
            cmdToExecute.Parameters.Add(New SqlParameter("@markupbaru", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _markupbaru))
            ' Both markup codes go out as Char(5) and are paired the same way as the money fields,
            ' the current code and the one ending in "baru".
            cmdToExecute.Parameters.Add(New SqlParameter("@kdmarkup", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkup))
            cmdToExecute.Parameters.Add(New SqlParameter("@kdmarkupbaru", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkupbaru))
            ' If Updater was never set, the field is still at its null default and @updater is
            ' sent as NULL.
            cmdToExecute.Parameters.Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            'Open connection.
            _mainConnection.Open()

            'Execute query.
            cmdToExecute.ExecuteNonQuery()

            ' Returning inside the Try still runs the Finally block, so the connection is closed
            ' and the command disposed before True reaches the caller.
            Return True
        Catch ex As Exception
            'Manage Exception.
            ExceptionManager.Publish(ex)
        Finally
            'Close connection.
            _mainConnection.Close()
            ' Disposal sits in Finally, so the command is released on both the success path and
            ' the failure path. The connection is only closed, not disposed, because it is the
            ' base class's field.
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Every property below follows the same pattern. The getter returns the field as it is, and
    ''' the setter throws an ArgumentOutOfRangeException naming the property when given a SQL null,
    ''' leaving the field unchanged. A property therefore never stores NULL, but a field still holds
    ''' null if its property was never set.
    ''' </summary>
    Public Property KdBarang() As SqlTypes.SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdBarang", _
                                                      "KdBarang can't be NULL")
            Else
                _kdbarang = Value
            End If
        End Set
    End Property

    Public Property KdMarkUp() As SqlTypes.SqlString
        Get
            Return _kdmarkup
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdMarkUp", _
                                                      "KdMarkUp can't be NULL")
            Else
                _kdmarkup = Value
            End If
        End Set
    End Property

    Public Property KdMarkUpBaru() As SqlTypes.SqlString
        Get
            Return _kdmarkupbaru
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdMarkUpBaru", _
                                                      "KdMarkUpBaru can't be NULL")
            Else
                _kdmarkupbaru = Value
            End If
        End Set
    End Property

    Public Property Updater() As SqlTypes.SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Updater", _
                                                      "Updater can't be NULL")
            Else
                _updater = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' For example, setting HargaDsrKc to SqlMoney.Null throws before _hargadsrkc changes, so a
    ''' later Insert still sends the amount set before.
    ''' </summary>
    Public Property HargaDsrKc() As SqlTypes.SqlMoney
        Get
            Return _hargadsrkc
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaDsrKc", _
                                                      "HargaDsrKc can't be NULL")
            Else
                _hargadsrkc = Value
            End If
        End Set
    End Property

    Public Property HargaDsrKcBaru() As SqlTypes.SqlMoney
        Get
            Return _hargadsrkcbaru
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaDsrKcBaru", _
                                                      "HargaDsrKcBaru can't be NULL")
            Else
                _hargadsrkcbaru = Value
            End If
        End Set
    End Property

    Public Property HargaDsrBs() As SqlTypes.SqlMoney
        Get
            Return _hargadsrbs
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaDsrBs", _
                                                      "HargaDsrBs can't be NULL")
            Else
                _hargadsrbs = Value
            End If
        End Set
    End Property

    Public Property HargaDsrBsBaru() As SqlTypes.SqlMoney
        Get
            Return _hargadsrbsbaru
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaDsrBsBaru", _
                                                      "HargaDsrBsBaru can't be NULL")
            Else
                _hargadsrbsbaru = Value
            End If
        End Set
    End Property

    Public Property HargaJual() As SqlTypes.SqlMoney
        Get
            Return _hargajual
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaJual", _
                                                      "HargaJual can't be NULL")
            Else
                _hargajual = Value
            End If
        End Set
    End Property

    Public Property HargaJualBaru() As SqlTypes.SqlMoney
        Get
            Return _hargajualbaru
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaJualBaru", _
                                                      "HargaJualBaru can't be NULL")
            Else
                _hargajualbaru = Value
            End If
        End Set
    End Property

    Public Property HargaStock() As SqlTypes.SqlMoney
        Get
            Return _hargastock
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaStock", _
                                                      "HargaStock can't be NULL")
            Else
                _hargastock = Value
            End If
        End Set
    End Property

    Public Property HargaStockBaru() As SqlTypes.SqlMoney
        Get
            Return _hargastockbaru
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaStockBaru", _
                                                      "HargaStockBaru can't be NULL")
            Else
                _hargastockbaru = Value
            End If
        End Set
    End Property

    Public Property MarkUp() As SqlTypes.SqlDouble
        Get
            Return _markup
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("MarkUp", _
                                                      "MarkUp can't be NULL")
            Else
                _markup = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Insert reads every field only when it is called, so the properties may be set in any order
    ''' before the call.
    ''' </summary>
    Public Property MarkUpBaru() As SqlTypes.SqlDouble
        Get
            Return _markupbaru
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("MarkUpBaru", _
                                                      "MarkUpBaru can't be NULL")
            Else
                _markupbaru = Value
            End If
        End Set
    End Property
#End Region
End Class
End Namespace
