' Saves and reads rows made of KdGudang, KdLokasi, KdBarang, Expired, two quantities and two audit
' values, with one instance holding one row's values. Callers set the properties, then call
' Insert, Update or Delete, and each of these copies the fields into new parameters of a stored
' procedure command. SelectAll does not read the fields and returns every row the procedure
' yields. Each method opens the inherited _mainConnection, runs one command and closes the
' connection in Finally, so the connection is expected closed on entry and is left closed. Errors
' go to ExceptionManager.Publish instead of being thrown, so the caller sees False or Nothing.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' The private fields are the only state. Nothing tracks which properties changed, so Update
    ''' sends every field as it stands.
    ''' </summary>
    Public Class HistoryExpired
        Inherits BRInteractionBase

#Region " Private Variables "
        ''' <summary>
        ''' The properties for _KdGudang, _KdLokasi, _KdBarang and _Expired refuse Null. These four
        ''' are also the only values Delete sends.
        ''' </summary>
        Private _KdGudang As SqlString
        Private _KdLokasi As SqlString
        Private _KdBarang As SqlString
        Private _Expired As SqlString
        Private _Updater As SqlString
        ''' <summary>
        ''' Quantities are SqlDouble and map to SQL float. Their setters accept Null, which reaches
        ''' the procedure as a database NULL.
        ''' </summary>
        Private _QtyMasuk As SqlDouble
        Private _QtyKeluar As SqlDouble
        Private _Lupdate1 As SqlDateTime
#End Region

#Region " Class Menthods "
        ''' <summary>
        ''' Leaves ConnectionString unset, so it has to be assigned before any database method is
        ''' called.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Stores the connection string through the inherited ConnectionString property, which the
        ''' methods below use through _mainConnection.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Returns True as soon as ExecuteNonQuery finishes without an exception. The affected-row
        ''' count is not checked, so a call that writes no row still yields True.
        ''' </summary>
        Public Overrides Function Insert() As Boolean

            Dim oCommand As New SqlCommand
            With oCommand
                .CommandText = "spfm_HistoryExpired_Insert"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
                Try
                    ' The ten-argument SqlParameter constructor gives the name, type, size, Input
                    ' direction, not-nullable, precision 0, scale 0, an empty source column and a
                    ' row version that only a data adapter would use. The value itself comes
                    ' straight from the field.
                    .Parameters.Add(New SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdGudang))
                    .Parameters.Add(New SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdLokasi))
                    .Parameters.Add(New SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdBarang))
                    ' Expired is sent as 8-character Char text, not as a date type, so its format
                    ' is whatever the caller put into the property.
                    .Parameters.Add(New SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Expired))
                    .Parameters.Add(New SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _QtyMasuk))
                    .Parameters.Add(New SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _QtyKeluar))
                    ' _Lupdate1 is sent exactly as set, because nothing here stamps the current
                    ' time. Callers set it before each write.
                    .Parameters.Add(New SqlParameter("@Lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Lupdate1))
                    .Parameters.Add(New SqlParameter("@Updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Updater))

                    ' The connection is opened only inside Try. Finally closes it and disposes the
                    ' command on success and failure alike, and it runs even after Return True.
                    _mainConnection.Open()
                    .ExecuteNonQuery()
                    Return True
                Catch ex As Exception
                    ' After publishing, control leaves the Try without reaching a Return, so the
                    ' function returns Boolean's default, False.
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Uses the same eight parameters and the same True/False contract as Insert. Zero affected
        ''' rows still counts as success.
        ''' </summary>
        Public Overrides Function Update() As Boolean

            Dim oCommand As New SqlCommand
            With oCommand
                .CommandText = "spfm_HistoryExpired_Update"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdGudang))
                    .Parameters.Add(New SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdLokasi))
                    .Parameters.Add(New SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdBarang))
                    .Parameters.Add(New SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Expired))
                    .Parameters.Add(New SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _QtyMasuk))
                    .Parameters.Add(New SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _QtyKeluar))
                    .Parameters.Add(New SqlParameter("@Lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Lupdate1))
                    .Parameters.Add(New SqlParameter("@Updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Updater))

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
        ''' Only the four null-guarded values are sent. Quantities, Lupdate1 and Updater are
        ''' ignored, so they need not be set before deleting.
        ''' </summary>
        Public Overrides Function Delete() As Boolean

            Dim oCommand As New SqlCommand
            With oCommand
                .CommandText = "spfm_HistoryExpired_Delete"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
                Try
                    .Parameters.Add(New SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdGudang))
                    .Parameters.Add(New SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdLokasi))
                    .Parameters.Add(New SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdBarang))
                    .Parameters.Add(New SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Expired))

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
        ''' Returns a new DataTable named HistoryExpired. An empty result gives a table with no
        ''' rows, while any error gives Nothing, so callers test for Nothing first.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable

            Dim oCommand As New SqlCommand
            With oCommand
                .CommandText = "spfm_HistoryExpired_SelectAll"
                .CommandType = CommandType.StoredProcedure
                Dim myDT As New DataTable("HistoryExpired")
                ' The adapter wraps oCommand before its Connection is assigned, which works
                ' because the adapter uses the command's connection only when Fill runs.
                Dim myDA As New SqlDataAdapter(oCommand)
                .Connection = _mainConnection
                Try
                    ' Because the connection is already open, Fill leaves it open, and the Close
                    ' in Finally is what releases it.
                    _mainConnection.Open()
                    myDA.Fill(myDT)
                    Return myDT
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    ' The adapter is disposed after the command. Both happen whether Fill
                    ' succeeded or not.
                    myDA.Dispose()
                End Try
            End With
        End Function
#End Region

#Region " Class Property Declarations "



        ''' <summary>
        ''' The setter throws ArgumentOutOfRangeException on SqlString.Null but accepts an empty
        ''' string. A field that was never assigned is not checked before Insert or Delete.
        ''' </summary>
        Public Property KdGudang() As SqlString
            Get
                Return (_KdGudang)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
                Else
                    _KdGudang = Value
                End If
            End Set
        End Property


        Public Property KdLokasi() As SqlString
            Get
                Return (_KdLokasi)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi can't be NULL")
                Else
                    _KdLokasi = Value
                End If
            End Set
        End Property


        Public Property KdBarang() As SqlString
            Get
                Return (_KdBarang)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
                Else
                    _KdBarang = Value
                End If
            End Set
        End Property


        Public Property Expired() As SqlString
            Get
                Return (_Expired)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Expired", "Expired can't be NULL")
                Else
                    _Expired = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' There is no null guard here, so SqlDouble.Null is stored and passed on as NULL.
        ''' </summary>
        Public Property QtyMasuk() As SqlDouble
            Get
                Return (_QtyMasuk)
            End Get
            Set(ByVal Value As SqlDouble)
                _QtyMasuk = Value
            End Set
        End Property


        Public Property QtyKeluar() As SqlDouble
            Get
                Return (_QtyKeluar)
            End Get
            Set(ByVal Value As SqlDouble)
                _QtyKeluar = Value
            End Set
        End Property


        ''' <summary>
        ''' There is no guard. The value goes to Insert and Update unchanged.
        ''' </summary>
        Public Property Lupdate1() As SqlDateTime
            Get
                Return (_Lupdate1)
            End Get
            Set(ByVal Value As SqlDateTime)
                _Lupdate1 = Value
            End Set
        End Property


        ''' <summary>
        ''' Unlike the four key properties, Updater accepts Null here, while HistoryResep.Updater
        ''' rejects it.
        ''' </summary>
        Public Property Updater() As SqlString
            Get
                Return (_Updater)
            End Get
            Set(ByVal Value As SqlString)
                _Updater = Value
            End Set
        End Property


#End Region

    End Class
End Namespace
