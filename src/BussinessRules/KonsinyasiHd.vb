' Stores one header record of the KonsinyasiHd table family and moves it to and from SQL Server
' through stored procedures named spfm_KonsinyasiHd_*. Callers fill the private fields through the
' properties, most of which refuse Null, then call Insert, Update or Delete. Each of those builds
' a SqlCommand from the fields, opens the inherited _mainConnection, runs the procedure and closes
' the connection in Finally. No database error reaches the caller: it is passed to
' ExceptionManager.Publish and the method returns False or Nothing instead. NewTransactionNumber
' derives the next TK-prefixed number from the highest one stored, which a caller can assign to
' Noterima before Insert.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common

Namespace BussinessRules
    ''' <summary>
    ''' Keeps each column in a System.Data.SqlTypes structure, so the values go into SqlParameter
    ''' unchanged and a field that was never assigned still holds that type's Null value.
    ''' </summary>
    Public Class KonsinyasiHd
        Inherits BRInteractionBase

#Region "Private Members"
        ''' <summary>
        ''' _posting, _bayar and _ppn are the only fields whose property setters accept Null; every
        ''' other setter throws on Null.
        ''' </summary>
        Private _posting As SqlTypes.SqlBoolean
        Private _bayar As SqlTypes.SqlBoolean
        Private _ppn As SqlTypes.SqlBoolean
        Private _kdgudang As SqlTypes.SqlString
        Private _kdlokasi As SqlTypes.SqlString
        Private _nokirim As SqlTypes.SqlString
        Private _kdsupplier As SqlTypes.SqlString
        Private _noterima As SqlTypes.SqlString
        Private _updater As SqlTypes.SqlString
        Private _tgterima As SqlTypes.SqlDateTime
        Private _lupdate1 As SqlTypes.SqlDateTime
        ''' <summary>
        ''' Sent as a SQL float, so a fractional value passes through without being rounded to an
        ''' integer.
        ''' </summary>
        Private _fppn As SqlTypes.SqlDouble
        Private _catatan As SqlTypes.SqlString
#End Region

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only stores the connection string on the base class; every data method below works
        ''' through the inherited _mainConnection.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

#Region "Public Method"
        ''' <summary>
        ''' Returns True only when ExecuteNonQuery completes without throwing; the number of
        ''' affected rows is not checked, so a procedure that changes nothing still yields True.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim CmdToExecute As SqlCommand = New SqlCommand

            With CmdToExecute
                .CommandText = "spfm_KonsinyasiHd_Insert"
                .CommandType = CommandType.StoredProcedure

                ' ===== Insert Command Paramaters =====
                .Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
                ' Every parameter uses the ten-argument SqlParameter constructor (name, type,
                ' size, direction, nullable, precision, scale, source column, row version, value).
                ' For a direct procedure call only the name, type, size and value take effect,
                ' because the source column and row version are used only by DataAdapter updates.
                .Parameters.Add(New SqlParameter("@snokirim", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokirim))
                .Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
                .Parameters.Add(New SqlParameter("@datgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgterima))
                .Parameters.Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
                .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                .Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                .Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                ' Posting is sent here but not by Update, so Insert is the only method in this
                ' class that passes a posting flag to the database.
                .Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
                .Parameters.Add(New SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bayar))
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                ' =====================================
                .Connection = _mainConnection

                Try
                    ' The connection is opened explicitly before execution. Because Finally runs
                    ' even after Return True, the connection is closed and the command disposed
                    ' before the caller receives the result.
                    _mainConnection.Open()
                    CmdToExecute.ExecuteNonQuery()

                    Return True
                Catch ex As Exception
                    ' After publishing, control leaves the function without a Return, so the
                    ' caller gets Boolean's default, False.
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    CmdToExecute.Dispose()
                End Try
            End With
        End Function

        Public Overrides Function Update() As Boolean
            Dim CmdToExecute As SqlCommand = New SqlCommand

            With CmdToExecute
                .CommandText = "spfm_KonsinyasiHd_Update"
                .CommandType = CommandType.StoredProcedure

                ' ===== Update Command Paramaters =====
                .Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
                .Parameters.Add(New SqlParameter("@snokirim", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokirim))
                .Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
                .Parameters.Add(New SqlParameter("@datgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgterima))
                .Parameters.Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
                .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                .Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                .Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                ' The parameter list continues here without @bposting, the one parameter Insert
                ' sends that Update does not.
                .Parameters.Add(New SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bayar))
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                ' =====================================
                .Connection = _mainConnection

                Try
                    _mainConnection.Open()
                    CmdToExecute.ExecuteNonQuery()

                    Return True
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    CmdToExecute.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Sends only Noterima, so that property must be set before this call; the other fields are
        ''' not used.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim CmdToExecute As SqlCommand = New SqlCommand

            With CmdToExecute
                .CommandText = "spfm_KonsinyasiHd_Delete"
                .CommandType = CommandType.StoredProcedure

                ' ===== Delete Command Paramaters =====
                .Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
                ' =====================================
                .Connection = _mainConnection

                Try
                    _mainConnection.Open()
                    CmdToExecute.ExecuteNonQuery()

                    Return True
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    CmdToExecute.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Returns every row the procedure yields in a DataTable named fm_hdterima. On any
        ''' exception it publishes the error and returns Nothing, so callers must test for Nothing
        ''' before reading Rows.
        ''' </summary>
        Public Overrides Function SelectAll() As System.Data.DataTable
            Dim CmdToExecute As SqlCommand = New SqlCommand

            With CmdToExecute
                .CommandText = "spfm_KonsinyasiHd_SelectAll"
                .CommandType = CommandType.StoredProcedure

                ' ===== Execute and Return DataTable  =====
                Dim DtaToGetList As DataTable = New DataTable("fm_hdterima")
                ' The adapter is created before .Connection is assigned, which still works because
                ' it holds a reference to this same command object.
                Dim DaToGetList As SqlDataAdapter = New SqlDataAdapter(CmdToExecute)
                ' =============================================
                .Connection = _mainConnection

                Try
                    _mainConnection.Open()
                    ' Fill leaves an already-open connection open, which is why the Finally block
                    ' closes it explicitly.
                    DaToGetList.Fill(DtaToGetList)

                    Return DtaToGetList
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    CmdToExecute.Dispose()
                    DaToGetList.Dispose()
                End Try
            End With
        End Function

        Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlTypes.SqlString
            Get
                Dim CmdToExecute As SqlCommand = New SqlCommand
                Dim tempNumber As String
                Dim newNumber As String
                Dim strBuilder As StringBuilder = New StringBuilder

                With CmdToExecute
                    .CommandText = "spfm_KonsinyasiHd_GetMaxNoTerima"
                    .CommandType = CommandType.StoredProcedure

                    ' ===== Select Command Paramaters =====
                    .Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))
                    ' =====================================

                    ' ===== Execute and Return DataTable  =====
                    Dim DtaToGetList As DataTable = New DataTable("fm_hdterima")
                    Dim DaToGetList As SqlDataAdapter = New SqlDataAdapter(CmdToExecute)
                    ' =============================================
                    .Connection = _mainConnection

                    Try
                        _mainConnection.Open()
                        ' The procedure receives only the date. Whatever range of rows it takes
                        ' the maximum over is decided inside the procedure, not here.
                        DaToGetList.Fill(DtaToGetList)

                        ' If the procedure returns no row, the property falls through the Try and
                        ' returns Nothing, the same result as on an exception.
                        If DtaToGetList.Rows.Count > 0 Then
                            tempNumber = DtaToGetList.Rows(0)("noTerimaMax")

                            ' A blank maximum starts the counter at 1, giving "TK", the year
                            ' digits and 000001.
                            If Len(Trim(tempNumber)) > 0 Then
                                ' Only the last six characters of the trimmed maximum are parsed,
                                ' so its own prefix and year are ignored and the year always comes
                                ' from tglTrans. Format "0#####" pads to six digits, but a counter
                                ' of 999999 plus one prints as 1000000, seven digits.
                                newNumber = "TK" & Format(tglTrans, "yy") & Format(CInt(Right(tempNumber.Trim, 6)) + 1, "0#####")
                            Else
                                newNumber = "TK" & Format(tglTrans, "yy") & Format(1, "0#####")
                            End If

                            Return New SqlTypes.SqlString(newNumber)
                        End If
                    Catch ex As Exception
                        ' A non-numeric suffix makes CInt throw, which lands here. The error is
                        ' published and the property returns Nothing.
                        ExceptionManager.Publish(ex)
                    Finally
                        _mainConnection.Close()
                        CmdToExecute.Dispose()
                        DaToGetList.Dispose()
                    End Try
                End With
            End Get
        End Property
#End Region

#Region "Public Property"
        ''' <summary>
        ''' This setter and the other Null-refusing setters throw ArgumentOutOfRangeException on
        ''' Null before the field changes, so the previous value is kept. No setter touches the
        ''' database; values are only sent by Insert, Update or Delete.
        ''' </summary>
        Public Property Noterima() As SqlTypes.SqlString
            Get
                Return _noterima
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noterima", "Noterima can't be NULL")
                Else
                    _noterima = Value
                End If
            End Set
        End Property

        Public Property Nokirim() As SqlTypes.SqlString
            Get
                Return _nokirim
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nokirim", "Nokirim can't be NULL")
                Else
                    _nokirim = Value
                End If
            End Set
        End Property

        Public Property Kdsupplier() As SqlTypes.SqlString
            Get
                Return _kdsupplier
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdsupplier", "Kdsupplier can't be NULL")
                Else
                    _kdsupplier = Value
                End If
            End Set
        End Property

        Public Property Tgterima() As SqlTypes.SqlDateTime
            Get
                Return _tgterima
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tgterima", "Tgterima can't be NULL")
                Else
                    _tgterima = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Catatan is sent as NVarChar(50), unlike the code fields, which are sent as fixed-length
        ''' Char.
        ''' </summary>
        Public Property Catatan() As SqlTypes.SqlString
            Get
                Return _catatan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Catatan", "Catatan can't be NULL")
                Else
                    _catatan = Value
                End If
            End Set
        End Property


        Public Property Kdgudang() As SqlTypes.SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdgudang", "Kdgudang can't be NULL")
                Else
                    _kdgudang = Value
                End If
            End Set
        End Property

        Public Property Kdlokasi() As SqlTypes.SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdlokasi", "Kdlokasi can't be NULL")
                Else
                    _kdlokasi = Value
                End If
            End Set
        End Property

        Public Property Ppn() As SqlTypes.SqlBoolean
            Get
                Return _ppn
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _ppn = Value
            End Set
        End Property

        Public Property Fppn() As SqlTypes.SqlDouble
            Get
                Return _fppn
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Fppn", "Fppn can't be NULL")
                Else
                    _fppn = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Accepts Null, and only Insert passes this value to the database.
        ''' </summary>
        Public Property Posting() As SqlTypes.SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _posting = Value
            End Set
        End Property

        Public Property Bayar() As SqlTypes.SqlBoolean
            Get
                Return _bayar
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _bayar = Value
            End Set
        End Property

        Public Property Lupdate1() As SqlTypes.SqlDateTime
            Get
                Return _lupdate1
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
                Else
                    _lupdate1 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as Char(10) on Insert and Update together with Lupdate1.
        ''' </summary>
        Public Property Updater() As SqlTypes.SqlString
            Get
                Return _updater
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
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
