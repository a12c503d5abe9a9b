' Saves, deletes, lists and numbers production records through SQL Server stored procedures. A
' caller first sets the properties, which hold the record's number, date, item, warehouse and
' location codes, quantity, price, cost, posting flag and last-update stamp. It then calls Insert,
' Update or Delete, each of which passes those fields as parameters over the inherited
' _mainConnection. Every database method opens that connection inside its Try block and closes it
' in Finally. Errors are published through ExceptionManager and not rethrown, so callers see
' False, Nothing or a Null SqlString instead of an exception.
Option Strict Off
Option Explicit On

Imports DRAVANIX.Common
Imports System.Data.SqlTypes
Imports System.Text
Imports System.Data.SqlClient
Imports DRAVANIX.Medinfras.Common


Namespace BussinessRules

    ''' <summary>
    ''' Holds one production record in SqlTypes fields; _mainConnection and ConnectionString are not
    ''' declared here and come from BRInteractionBase.
    ''' </summary>
    Public Class ProduksiHd
        Inherits BRInteractionBase

        ''' <summary>
        ''' Key of the record and the only value Delete sends; its setter refuses Null.
        ''' </summary>
        Private _noproduksi As SqlString
        Private _kdbarang As SqlString
        Private _kdgudang As SqlString
        Private _kdlokasi As SqlString
        Private _updater As SqlString
        Private _tgproduksi As SqlDateTime
        Private _lupdate1 As SqlDateTime
        Private _expired As SqlDateTime
        ''' <summary>
        ''' Unlike most fields, this one and the two update-stamp fields below have no Null check in
        ''' their setters; a field never assigned keeps its default SqlTypes value, which is Null.
        ''' </summary>
        Private _posting As SqlBoolean
        'Detail
        Private _qty As SqlDouble
        Private _harga As SqlDouble
        Private _fcost As SqlDouble

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Stores the connection string through the inherited ConnectionString property.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Returns True only when ExecuteNonQuery finishes without an exception; otherwise the
        ''' exception is published and the function ends without a Return, so it yields False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim oSQLCommand As New SqlCommand

            oSQLCommand.CommandText = "spfm_produksihd_Insert"
            oSQLCommand.CommandType = CommandType.StoredProcedure
            oSQLCommand.Connection = _mainConnection

            Try
                ' Each parameter is an input with fixed type and size: Char 10 for the number,
                ' item and updater, Char 5 for warehouse and location, Float for the three
                ' amounts. The source column and DataRowVersion arguments only matter to a data
                ' adapter, so here only the value counts.
                oSQLCommand.Parameters.Add(New SqlParameter("@snoproduksi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _noproduksi))
                oSQLCommand.Parameters.Add(New SqlParameter("@dtgproduksi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _tgproduksi))
                oSQLCommand.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdbarang))
                oSQLCommand.Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _qty))
                oSQLCommand.Parameters.Add(New SqlParameter("@fharga", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _harga))
                oSQLCommand.Parameters.Add(New SqlParameter("@ffcost", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _fcost))
                oSQLCommand.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdgudang))
                oSQLCommand.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdlokasi))
                oSQLCommand.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _posting))
                oSQLCommand.Parameters.Add(New SqlParameter("@dlupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _lupdate1))
                oSQLCommand.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _updater))
                ' The connection must be closed on entry, because opening an already open
                ' SqlConnection throws; that error is caught and published, and Insert then
                ' returns False.
                _mainConnection.Open()
                oSQLCommand.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Closing runs on success and failure alike, so the connection is never left open
                ' by this method.
                _mainConnection.Close()
                oSQLCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sends the same eleven parameters in the same order as Insert, so a change to one
        ''' parameter list usually has to be made in both.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim oSQLCommand As New SqlCommand

            oSQLCommand.CommandText = "spfm_produksihd_update"
            oSQLCommand.CommandType = CommandType.StoredProcedure
            oSQLCommand.Connection = _mainConnection

            Try
                oSQLCommand.Parameters.Add(New SqlParameter("@snoproduksi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _noproduksi))
                oSQLCommand.Parameters.Add(New SqlParameter("@dtgproduksi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _tgproduksi))
                oSQLCommand.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdbarang))
                oSQLCommand.Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _qty))
                oSQLCommand.Parameters.Add(New SqlParameter("@fharga", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _harga))
                oSQLCommand.Parameters.Add(New SqlParameter("@ffcost", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _fcost))
                oSQLCommand.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdgudang))
                oSQLCommand.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdlokasi))
                oSQLCommand.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _posting))
                oSQLCommand.Parameters.Add(New SqlParameter("@dlupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _lupdate1))
                oSQLCommand.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _updater))
                _mainConnection.Open()
                oSQLCommand.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Needs only _noproduksi; the other fields may be unset. It returns True when the command
        ''' ran without error, whether or not a row matched.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim oSQLCommand As New SqlCommand

            oSQLCommand.CommandText = "spfm_produksihd_Delete"
            oSQLCommand.CommandType = CommandType.StoredProcedure
            oSQLCommand.Connection = _mainConnection

            Try
                oSQLCommand.Parameters.Add(New SqlParameter("@snoproduksi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _noproduksi))

                ' Opens the connection only after the parameter is built, so the Finally block
                ' closes it on every path.
                _mainConnection.Open()
                oSQLCommand.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns every row the procedure yields in a table named fm_hdproduksi. On error it
        ''' publishes the exception and returns Nothing, so callers must check for Nothing before
        ''' reading rows.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim oSQLCommand As New SqlCommand()

            oSQLCommand.CommandText = "spfm_produksihd_SelectAll"
            oSQLCommand.CommandType = CommandType.StoredProcedure
            Dim oTable As New DataTable("fm_hdproduksi")

            ' The adapter keeps a reference to oSQLCommand, so assigning the connection on the
            ' next line, before Fill, is enough.
            Dim sqlDataAdapter As New SqlDataAdapter(oSQLCommand)
            oSQLCommand.Connection = _mainConnection

            Try
                _mainConnection.Open()
                ' Fill would open a closed connection by itself, but the explicit Open above keeps
                ' it open until the Close in Finally.
                sqlDataAdapter.Fill(oTable)
                Return oTable
            Catch errExecute As Exception
                ExceptionManager.Publish(errExecute)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
                ' Disposes both the command and the adapter, because each was created here.
                sqlDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Builds the next production number for tglTrans. The procedure receives the date and
        ''' returns the current highest number in column noProduksiMax; the result is "PR", the
        ''' two-digit year of tglTrans and a six-digit counter one higher than that maximum.
        ''' </summary>
        Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlString
            Get
                Dim cmd As New SqlCommand
                Dim oda As SqlDataAdapter
                Dim oTable As DataTable
                Dim strMaxNumber As String
                Dim strResult As String
                Dim strBuilder As New StringBuilder

                cmd.CommandText = "spfm_produksihd_GetMaxNoProduksi"
                cmd.CommandType = CommandType.StoredProcedure

                oTable = New DataTable("fm_hdproduksi")
                oda = New SqlDataAdapter(cmd)
                cmd.Connection = _mainConnection
                Try
                    cmd.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, _
                            "", DataRowVersion.Proposed, tglTrans))
                    _mainConnection.Open()
                    ' If the procedure returns no row, the getter ends without a Return and yields
                    ' a Null SqlString.
                    oda.Fill(oTable)
                    If oTable.Rows.Count > 0 Then
                        ' CStr of a database NULL throws InvalidCastException; that is caught
                        ' below and the result is a Null SqlString.
                        strMaxNumber = CStr(oTable.Rows(0).Item("noProduksiMax"))
                        ' A blank maximum means no earlier number was found, so the counter starts
                        ' at 1, giving "PR" plus the year digits plus "000001".
                        If Len(Trim(strMaxNumber)) > 0 Then
                            ' Only the last six characters of the trimmed maximum are parsed, so
                            ' the prefix and year are ignored. For example, a maximum ending in
                            ' "000041" gives 41 + 1 = 42, formatted as "000042". After 999999 the
                            ' format gives seven digits ("1000000"). A non-numeric tail makes CInt
                            ' throw, which also ends in a Null SqlString.
                            strResult = "PR" & Format(tglTrans, "yy") & Format(CInt(Right(strMaxNumber.Trim, 6)) + 1, "0#####")
                        Else
                            strResult = "PR" & Format(tglTrans, "yy") & Format(1, "0#####")
                        End If
                        Return New SqlString(strResult)
                    End If
                Catch ex As Exception
                    ' Publishing the error replaces throwing it; the caller only sees a Null
                    ' result.
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    cmd.Dispose()
                    oda.Dispose()
                End Try
            End Get
        End Property

        ''' <summary>
        ''' This setter and the other guarded setters below throw ArgumentOutOfRangeException for a
        ''' Null value instead of storing it, so callers can only clear these fields by creating a
        ''' new object.
        ''' </summary>
        Public Property noproduksi() As SqlString
            Get
                Return _noproduksi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("noproduksi", "noproduksi can't be NULL")
                Else
                    _noproduksi = Value
                End If
            End Set
        End Property

        Public Property tgproduksi() As SqlDateTime
            Get
                Return _tgproduksi
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("tgproduksi", "tgproduksi can't be NULL")
                Else
                    _tgproduksi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as a Char 5 parameter.
        ''' </summary>
        Public Property kdgudang() As SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdgudang", "gudang can't be NULL")
                Else
                    _kdgudang = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as a Char 5 parameter, like kdgudang.
        ''' </summary>
        Public Property kdlokasi() As SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdlokasi", "lokasi can't be NULL")
                Else
                    _kdlokasi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as a Char 10 parameter.
        ''' </summary>
        Public Property kdbarang() As SqlString
            Get
                Return _kdbarang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdbarang", "kdbarang can't be NULL")
                Else
                    _kdbarang = Value
                End If
            End Set
        End Property


        Public Property qty() As SqlDouble
            Get
                Return _qty
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("qty", "qty can't be NULL")
                Else
                    _qty = Value
                End If
            End Set
        End Property

        Public Property Harga() As SqlDouble
            Get
                Return _harga
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("harga", "harga can't be NULL")
                Else
                    _harga = Value
                End If
            End Set
        End Property

        Public Property FCost() As SqlDouble
            Get
                Return _fcost
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("fcost", "fcost can't be NULL")
                Else
                    _fcost = Value
                End If
            End Set
        End Property

        Public Property Posting() As SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlBoolean)
                _posting = Value
            End Set
        End Property


        ''' <summary>
        ''' Accepts Null and is sent as a Char 10 parameter.
        ''' </summary>
        Public Property updater() As SqlString
            Get
                Return _updater
            End Get
            Set(ByVal Value As SqlString)
                _updater = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts Null; nothing in this class fills it, so the caller must set it before Insert or
        ''' Update if the procedures need a value.
        ''' </summary>
        Public Property lupdate1() As SqlDateTime
            Get
                Return _lupdate1
            End Get
            Set(ByVal Value As SqlDateTime)
                _lupdate1 = Value
            End Set
        End Property

    End Class

End Namespace
