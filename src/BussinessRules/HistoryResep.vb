' Holds one prescription history row in fields and moves it to and from the database through
' commands on the inherited _mainConnection. Insert and Update send all the payment and audit
' fields. UpdateBayar sends only the payment flag and audit values for the row picked by KdResep
' and NoResep, and Delete sends only Counter. SelectAll and SelectByKdResepNoResep return
' DataTables, the second through the inherited ExecuteTable. Each command method opens the
' connection, runs, and closes it in Finally. Exceptions are published, not thrown, so callers get
' False or Nothing.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' No state exists outside these fields. Callers set the properties the chosen method sends
    ''' before calling it.
    ''' </summary>
    Public Class HistoryResep
        Inherits BRInteractionBase

#Region " Private Variables "
        ''' <summary>
        ''' _counter is sent only by Update and Delete, where it is bound as BigInt. Insert leaves
        ''' it out.
        ''' </summary>
        Private _counter As SqlInt32
        ''' <summary>
        ''' _kdresep and _noresep together select the row for UpdateBayar and
        ''' SelectByKdResepNoResep.
        ''' </summary>
        Private _kdresep As SqlString
        Private _noresep As SqlString
        Private _kdgudang As SqlString
        Private _nmgudang As SqlString
        Private _updater As SqlString
        Private _tgresep As SqlDateTime
        Private _lupdate1 As SqlDateTime
        ''' <summary>
        ''' Money values go out as SQL money with precision 19 and scale 4, so an amount such as
        ''' 12500.1250 keeps its four decimals.
        ''' </summary>
        Private _total As SqlMoney
        Private _retur As SqlMoney
        ''' <summary>
        ''' _masukbayar is a flag separate from _bayar. Insert and Update send both, while
        ''' UpdateBayar sends only _bayar.
        ''' </summary>
        Private _masukbayar As SqlBoolean
        'untuk menentukan sudah bayar atau belum
        Private _bayar As SqlBoolean
#End Region


#Region " Class Menthods "
        ''' <summary>
        ''' Leaves ConnectionString unset. Assign it before calling any method that touches
        ''' _mainConnection.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Binds ten inputs from the fields and leaves out _counter and _nmgudang. True means
        ''' ExecuteNonQuery returned without an exception, whatever the affected-row count.
        ''' </summary>
        Public Overrides Function Insert() As Boolean

            Dim oCommand As New SqlCommand
            With oCommand
                .CommandText = ""
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@skdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdresep))
                    .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.NVarChar, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                    ' Precision 23 and scale 3 describe SQL datetime with milliseconds. The same
                    ' pair is used for @dalupdate1.
                    .Parameters.Add(New SqlParameter("@datgresep", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgresep))
                    .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                    .Parameters.Add(New SqlParameter("@curtotal", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _total))
                    .Parameters.Add(New SqlParameter("@curretur", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _retur))
                    ' Bit parameters carry SqlBoolean. The flag setters allow Null, which reaches
                    ' the procedure as NULL.
                    .Parameters.Add(New SqlParameter("@bmasukbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _masukbayar))
                    .Parameters.Add(New SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bayar))
                    .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                    .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

                    ' The connection is opened inside Try after all parameters are bound. Finally
                    ' closes it and disposes the command even after Return True.
                    _mainConnection.Open()
                    .ExecuteNonQuery()
                    Return True
                Catch ex As Exception
                    ' After publishing, no Return runs, so the function falls through to False.
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                End Try
            End With
        End Function

        Public Overrides Function Update() As Boolean

            Dim oCommand As New SqlCommand
            With oCommand
                .CommandText = ""
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
                Try
                    ' _counter is a 32-bit SqlInt32 bound as BigInt. The value widens without
                    ' loss.
                    .Parameters.Add(New SqlParameter("@icounter", SqlDbType.BigInt, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                    .Parameters.Add(New SqlParameter("@skdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdresep))
                    .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.NVarChar, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                    .Parameters.Add(New SqlParameter("@datgresep", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgresep))
                    .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                    .Parameters.Add(New SqlParameter("@curtotal", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _total))
                    .Parameters.Add(New SqlParameter("@curretur", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _retur))
                    .Parameters.Add(New SqlParameter("@bmasukbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _masukbayar))
                    .Parameters.Add(New SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bayar))
                    .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                    .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

                    _mainConnection.Open()
                    .ExecuteNonQuery()
                    Return True
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                End Try
            End With
        End Function
        ''' <summary>
        ''' Changes payment state only. The row is addressed by KdResep and NoResep rather than
        ''' Counter, and besides _bayar only Lupdate1 and Updater are sent, so Total, Retur and
        ''' MasukBayar need not be loaded. Set those five properties first.
        ''' </summary>
        Public Function UpdateBayar() As Boolean

            Dim oCommand As New SqlCommand
            With oCommand
                .CommandText = "spfm_HistoryResep_UpdateBayar"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@skdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdresep))
                    ' NoResep is sent as NVarChar 10, while KdResep goes as fixed-width Char 10.
                    ' The two identifying values therefore travel with different types.
                    .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.NVarChar, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                    .Parameters.Add(New SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bayar))
                    .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                    .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

                    ' Same open, execute and close-in-Finally pattern as Insert. Success means no
                    ' exception, not a confirmed row change.
                    _mainConnection.Open()
                    .ExecuteNonQuery()
                    Return True
                Catch ex As Exception
                    ' Publishing swallows the error, and the function returns False.
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Only Counter is sent. Every other field is ignored, so loading just Counter is enough
        ''' before deleting.
        ''' </summary>
        Public Overrides Function Delete() As Boolean

            Dim oCommand As New SqlCommand
            With oCommand
                .CommandText = ""
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@icounter", SqlDbType.BigInt, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))

                    _mainConnection.Open()
                    .ExecuteNonQuery()
                    Return True
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Fills a new DataTable with every row the procedure returns. An empty result gives zero
        ''' rows, and an error gives Nothing.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable

            Dim oCommand As New SqlCommand
            With oCommand
                .CommandText = "spfm_HistoryResep_SelectAll"
                .CommandType = CommandType.StoredProcedure
                Dim myDT As New DataTable("bank")
                Dim myDA As New SqlDataAdapter(oCommand)
                .Connection = _mainConnection
                Try
                    _mainConnection.Open()
                    ' The connection was opened explicitly, so Fill leaves it open until the Close
                    ' in Finally.
                    myDA.Fill(myDT)
                    Return myDT
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    myDA.Dispose()
                End Try
            End With
        End Function
#End Region

        ''' <summary>
        ''' The posted sale KdResep / NoResep in the prescription history; no row means it is not
        ''' posted yet.
        ''' </summary>
        Public Function SelectByKdResepNoResep() As DataTable
            ' These two SqlParameters infer their type from the SqlString values, which gives
            ' NVarChar, instead of declaring Char and NVarChar sizes as the other methods do.
            Return ExecuteTable("spfm_HistoryResep_SelectByKdResepNoResep", New SqlParameter("@skdresep", _kdresep), New SqlParameter("@snoresep", _noresep))
        End Function

#Region " Class Property Declarations "
        ''' <summary>
        ''' The setter rejects Null, but the value held before any assignment is not checked, so
        ''' Update and Delete send whatever _counter holds.
        ''' </summary>
        Public Property Counter() As SqlInt32
            Get
                Return (_counter)
            End Get
            Set(ByVal Value As SqlInt32)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("counter", "counter can't be NULL")
                Else
                    _counter = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Rejects Null and accepts empty text. This is one half of the pair that UpdateBayar and
        ''' SelectByKdResepNoResep match on.
        ''' </summary>
        Public Property KdResep() As SqlString
            Get
                Return (_kdresep)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdResep", "KdResep can't be NULL")
                Else
                    _kdresep = Value
                End If
            End Set
        End Property


        Public Property NoResep() As SqlString
            Get
                Return (_noresep)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoResep", "NoResep can't be NULL")
                Else
                    _noresep = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' There is no guard. Null is accepted and reaches Insert and Update as a database NULL.
        ''' </summary>
        Public Property TgResep() As SqlDateTime
            Get
                Return (_tgresep)
            End Get
            Set(ByVal Value As SqlDateTime)
                _tgresep = Value
            End Set
        End Property


        Public Property KdGudang() As SqlString
            Get
                Return (_kdgudang)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
                Else
                    _kdgudang = Value
                End If
            End Set
        End Property


        Public Property NmGudang() As SqlString
            Get
                Return (_nmgudang)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmGudang", "NmGudang can't be NULL")
                Else
                    _nmgudang = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' There is no guard, so Null or negative amounts pass through to Insert and Update
        ''' unchanged.
        ''' </summary>
        Public Property Total() As SqlMoney
            Get
                Return (_total)
            End Get
            Set(ByVal Value As SqlMoney)
                _total = Value
            End Set
        End Property


        Public Property Retur() As SqlMoney
            Get
                Return (_retur)
            End Get
            Set(ByVal Value As SqlMoney)
                _retur = Value
            End Set
        End Property


        ''' <summary>
        ''' Only Insert and Update send this flag. UpdateBayar leaves it as it is in the database.
        ''' </summary>
        Public Property MasukBayar() As SqlBoolean
            Get
                Return (_masukbayar)
            End Get
            Set(ByVal Value As SqlBoolean)
                _masukbayar = Value
            End Set
        End Property


        ''' <summary>
        ''' This is the one business value UpdateBayar sends, next to Lupdate1 and Updater.
        ''' </summary>
        Public Property Bayar() As SqlBoolean
            Get
                Return (_bayar)
            End Get
            Set(ByVal Value As SqlBoolean)
                _bayar = Value
            End Set
        End Property


        ''' <summary>
        ''' Nothing fills this automatically. Callers set it before Insert, Update or UpdateBayar.
        ''' </summary>
        Public Property Lupdate1() As SqlDateTime
            Get
                Return (_lupdate1)
            End Get
            Set(ByVal Value As SqlDateTime)
                _lupdate1 = Value
            End Set
        End Property


        ''' <summary>
        ''' Rejects Null, unlike Lupdate1, so a write can name its updater while its timestamp is
        ''' still Null.
        ''' </summary>
        Public Property Updater() As SqlString
            Get
                Return (_updater)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
                Else
                    _updater = Value
                End If
            End Set
        End Property

#End Region

    End Class
End Namespace
