' Wraps a set of SQL Server stored procedures that insert, update, delete and read rows keyed by a
' 10-character receipt number and a GUID counter. Callers first assign the properties a call
' needs, then invoke one method. That method copies the matching backing fields into typed
' parameters, opens the inherited shared connection, runs a single procedure and closes the
' connection again. No method throws on a database error: the exception is published, write
' methods return False and read methods return Nothing, so callers must check the return value.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Medinfras.Common.Data
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Common

Namespace BussinessRules
    
    ''' <summary>
    ''' Gets _mainConnection and ConnectionString from BRInteractionBase; every method here reuses
    ''' that one connection object, so two calls on the same instance must not overlap.
    ''' </summary>
    Public Class KonsinyasiDt
        Inherits BRInteractionBase


#Region "Constructors"

        ''' <summary>
        ''' Leaves all connection setup to the base class's parameterless constructor.
        ''' </summary>
        Public Sub New()
                MyBase.New()
        End Sub

        ''' <summary>
        ''' Visual Basic implicitly runs the base parameterless constructor before this line, so the
        ''' connection string assigned here replaces whatever that constructor set up.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
                ConnectionString = strConnectionString
        End Sub


#End Region

#Region "Methods"

        ''' <summary>
        ''' Writes one row from eleven fields: receipt number, counter, item code, unit, three
        ''' quantities/factors, price, expiry text and both discounts. KdSupplier and QtyBack are
        ''' not sent, so setting them has no effect on the inserted row.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            ' Starts as False and becomes True only after ExecuteNonQuery returns. Any failure in
            ' parameter setup, Open or execution therefore yields False.
            Dim result As Boolean

            Dim cmd As New SqlCommand()
            cmd.CommandText = "spfm_KonsinyasiDT_Insert"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                ' The long SqlParameter constructor also sets source column "" and
                ' DataRowVersion.Proposed, which matter only when a DataAdapter drives updates.
                ' For a direct ExecuteNonQuery, only type, size and value take effect.
                cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noterima))
                cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
                cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
                cmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _satuan))
                cmd.Parameters.Add(New SqlParameter("@fqtyterima", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtyterima))
                cmd.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _faktor))
                cmd.Parameters.Add(New SqlParameter("@fqtytf", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtytf))
                ' Money is declared with precision 19 and scale 4, so a Harga of 12500.12345
                ' reaches the procedure with at most four decimals.
                cmd.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _harga))
                ' Expiry is passed as fixed-width Char of 8, not as a date type. The format of the
                ' text is whatever the caller placed in Expired.
                cmd.Parameters.Add(New SqlParameter("@sexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _expired))
                cmd.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _diskonpc))
                cmd.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _diskonrp))
                
                ' The connection is opened only after all parameters are built, so it stays open
                ' just for the single call.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                result = True
            Catch ex As Exception
                ' The exception is published and swallowed here. The caller sees only the False
                ' result and never the error itself.
                ExceptionManager.Publish(ex)
            Finally
                ' Runs on success and failure alike. If Open itself failed, closing an
                ' already-closed SqlConnection raises no error, so this line cannot hide the
                ' original exception with a new one.
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Sends exactly the same eleven parameters as Insert. Which of them the procedure uses to
        ''' find the existing row, and which it overwrites, is decided inside
        ''' spfm_KonsinyasiDT_Update.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim result As Boolean

            Dim cmd As New SqlCommand()
            cmd.CommandText = "spfm_KonsinyasiDT_Update"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noterima))
                cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
                cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
                cmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _satuan))
                cmd.Parameters.Add(New SqlParameter("@fqtyterima", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtyterima))
                cmd.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _faktor))
                cmd.Parameters.Add(New SqlParameter("@fqtytf", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtytf))
                cmd.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _harga))
                cmd.Parameters.Add(New SqlParameter("@sexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _expired))
                cmd.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _diskonpc))
                cmd.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _diskonrp))

                ' Returns True even when the procedure matches no row, because the affected-row
                ' count from ExecuteNonQuery is discarded.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                result = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' A narrower update that sends only receipt number, counter, item code and QtyTF. Set
        ''' those four properties before calling, because the other fields are ignored.
        ''' </summary>
        Public Function UpdateQtyTF() As Boolean
            Dim result As Boolean

            Dim cmd As New SqlCommand()
            cmd.CommandText = "spfm_KonsinyasiDT_UpdateQty"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noterima))
                cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
                cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
                cmd.Parameters.Add(New SqlParameter("@fqtytf", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtytf))

                _mainConnection.Open()
                ' As in Update, the row count is not checked, so True means only that the
                ' procedure ran without raising an error.
                cmd.ExecuteNonQuery()
                result = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Targets one row by receipt number plus counter. The counter is the only value that
        ''' distinguishes lines sharing the same receipt number.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim result As Boolean

            Dim cmd As New SqlCommand()
            cmd.CommandText = "spfm_KonsinyasiDT_Delete"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noterima))
                cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                result = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Sends only the receipt number, so whatever the procedure deletes is selected by that
        ''' value alone and Counter plays no part.
        ''' </summary>
        Public Function DeleteBynoTerima() As Boolean
            Dim result As Boolean

            Dim cmd As New SqlCommand()
            cmd.CommandText = "spfm_KonsinyasiDT_DeleteByNoTerima"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noterima))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                result = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Reads the rows for the current Noterima into a table named fm_dtterima. The recStatus
        ''' argument does not reach the command.
        ''' </summary>
        Public Function SelectByNoTerima(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Stays Nothing if anything fails, so a Nothing result means an error, while an empty
            ' table means the query ran and found no rows.
            Dim result As DataTable = Nothing

            Dim cmd As New SqlCommand()
            cmd.CommandText = "spfm_KonsinyasiDT_SelectByNoTerima"
            cmd.CommandType = CommandType.StoredProcedure

            Dim returnTable As DataTable = New DataTable("fm_dtterima")
            ' The adapter is bound to the command object before the connection is assigned. That
            ' still works, because the adapter uses this same command when Fill runs.
            Dim adapter As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noterima))

                ' Fill opens and closes a closed connection on its own, but leaves an already-open
                ' one open. Because Open is called explicitly here, the Close in Finally is what
                ' actually releases the connection.
                _mainConnection.Open()
                adapter.Fill(returnTable)
                result = returnTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Sends both the receipt number and the item code, so Noterima and Kdbarang must both be
        ''' set.
        ''' </summary>
        Public Function SelectByKdBarang() As DataTable
            Dim result As DataTable = Nothing

            Dim cmd As New SqlCommand()
            cmd.CommandText = "spfm_KonsinyasiDT_SelectByKdBarang"
            cmd.CommandType = CommandType.StoredProcedure

            Dim returnTable As DataTable = New DataTable("fm_dtterima")
            Dim adapter As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                ' Even though the method name mentions only the item code, an unset Noterima still
                ' reaches this procedure as a parameter.
                cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noterima))
                cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))

                _mainConnection.Open()
                adapter.Fill(returnTable)
                result = returnTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Filters by supplier code and item code only; Noterima is not sent here. Set KdSupplier
        ''' and Kdbarang beforehand.
        ''' </summary>
        Public Function SelectBySuppBrg() As DataTable
            Dim result As DataTable = Nothing

            Dim cmd As New SqlCommand()
            cmd.CommandText = "spfm_KonsinyasiDT_SelectBySupp"
            cmd.CommandType = CommandType.StoredProcedure

            Dim returnTable As DataTable = New DataTable("fm_dtterima")
            Dim adapter As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdsupplier))
                cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))

                _mainConnection.Open()
                adapter.Fill(returnTable)
                result = returnTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Takes no input from the properties, so the result is the same regardless of which fields
        ''' are set.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim result As DataTable = Nothing

            Dim cmd As New SqlCommand()
            cmd.CommandText = "spfm_KonsinyasiDT_SelectAll"
            cmd.CommandType = CommandType.StoredProcedure

            Dim returnTable As DataTable = New DataTable("fm_dtterima")
            Dim adapter As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                _mainConnection.Open()
                adapter.Fill(returnTable)
                result = returnTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Reads by supplier code alone into a table named fm_dtPesanKonsinyasi. This is a
        ''' different table name from the other select methods, so code that reads the result by
        ''' table name must use this one.
        ''' </summary>
        Public Function SelectForSalinPesananBrg() As DataTable
            Dim result As DataTable = Nothing

            Dim cmd As New SqlCommand()
            cmd.CommandText = "spfm_KonsinyasiSelectBySupplier"
            cmd.CommandType = CommandType.StoredProcedure

            Dim returnTable As DataTable = New DataTable("fm_dtPesanKonsinyasi")
            Dim adapter As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                ' The two-argument constructor infers the SQL type and size from the SqlString
                ' value, instead of fixing Char(10) as the other methods do.
                cmd.Parameters.Add(New SqlParameter("@skdsupplier", _kdsupplier))

                _mainConnection.Open()
                adapter.Fill(returnTable)
                result = returnTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try

            Return result
        End Function

#End Region

#Region "Properties"


        ''' <summary>
        ''' The receipt number is sent by Insert, Update, UpdateQtyTF, Delete, DeleteBynoTerima,
        ''' SelectByNoTerima and SelectByKdBarang.
        ''' </summary>
        Private _noterima As SqlString
        Public Property Noterima() As SqlString
            Get
                Return _noterima
            End Get
            Set(ByVal Value As SqlString)
                ' Rejects SqlString.Null with ArgumentOutOfRangeException. The field can therefore
                ' hold Null only if the property was never assigned, since a SqlString structure
                ' defaults to Null.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noterima", "Noterima can't be NULL")
                End If
                _noterima = Value
            End Set
        End Property


        ''' <summary>
        ''' Unlike every other setter in this class, this one accepts SqlGuid.Null. An unassigned
        ''' Counter also holds Null, because that is the structure default. It is sent by Insert,
        ''' Update, UpdateQtyTF and Delete.
        ''' </summary>
        Private _counter As SqlGuid
        Public Property Counter() As SqlGuid
            Get
                Return _counter
            End Get
            Set(ByVal Value As SqlGuid)
                _counter = Value
            End Set
        End Property

        ''' <summary>
        ''' The item code is sent by Insert, Update, UpdateQtyTF, SelectByKdBarang and
        ''' SelectBySuppBrg, and is declared as Char(10) in each.
        ''' </summary>
        Private _kdbarang As SqlString
        Public Property Kdbarang() As SqlString
            Get
                Return _kdbarang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
                End If
                _kdbarang = Value
            End Set
        End Property

        ''' <summary>
        ''' The supplier code is read only by SelectBySuppBrg and SelectForSalinPesananBrg; none of
        ''' the write methods send it.
        ''' </summary>
        Private _kdsupplier As SqlString
        Public Property KdSupplier() As SqlString
            Get
                Return _kdsupplier
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdSupplier", "KdSupplier can't be NULL")
                End If
                _kdsupplier = Value
            End Set
        End Property


        ''' <summary>
        ''' The unit code is sent only by Insert and Update, as Char(10).
        ''' </summary>
        Private _satuan As SqlString
        Public Property Satuan() As SqlString
            Get
                Return _satuan
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
                End If
                _satuan = Value
            End Set
        End Property

        ''' <summary>
        ''' The received quantity is sent as Float by Insert and Update. Being SqlDouble, fractional
        ''' quantities such as 2.5 pass through unchanged.
        ''' </summary>
        Private _qtyterima As SqlDouble
        Public Property Qtyterima() As SqlDouble
            Get
                Return _qtyterima
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Qtyterima", "Qtyterima can't be NULL")
                End If
                _qtyterima = Value
            End Set
        End Property

        ''' <summary>
        ''' The factor is sent as Float by Insert and Update. How it relates to the other quantities
        ''' is decided by the procedures, not by this class.
        ''' </summary>
        Private _faktor As SqlDouble
        Public Property Faktor() As SqlDouble
            Get
                Return _faktor
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
                End If
                _faktor = Value
            End Set
        End Property

        ''' <summary>
        ''' Sent by Insert and Update, and on its own (with the row keys) by UpdateQtyTF.
        ''' </summary>
        Private _qtytf As SqlDouble
        Public Property QtyTF() As SqlDouble
            Get
                Return _qtytf
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("QtyTF", "QtyTF can't be NULL")
                End If
                _qtytf = Value
            End Set
        End Property

        Private _qtyBack As SqlDouble
        Public Property QtyBack() As SqlDouble
            Get
                Return _qtyBack
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("QtyBack", "QtyBack can't be NULL")
                End If
                _qtyBack = Value
            End Set
        End Property

        ''' <summary>
        ''' The price is held as SqlMoney and sent with scale 4. Like the other setters, this one
        ''' refuses Null, so use zero rather than Null for a missing price.
        ''' </summary>
        Private _harga As SqlMoney
        Public Property Harga() As SqlMoney
            Get
                Return _harga
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
                End If
                _harga = Value
            End Set
        End Property

        ''' <summary>
        ''' The expiry is kept as text, not a date, and is sent as Char(8) by Insert and Update.
        ''' </summary>
        Private _expired As SqlString
        Public Property Expired() As SqlString
            Get
                Return _expired
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Expired", "Expired can't be NULL")
                End If
                _expired = Value
            End Set
        End Property

        ''' <summary>
        ''' The percentage discount is a Float. It is sent alongside Diskonrp, and how the procedure
        ''' combines the two is not decided here.
        ''' </summary>
        Private _diskonpc As SqlDouble
        Public Property Diskonpc() As SqlDouble
            Get
                Return _diskonpc
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Diskonpc", "Diskonpc can't be NULL")
                End If
                _diskonpc = Value
            End Set
        End Property

        ''' <summary>
        ''' The amount discount is Money with scale 4, and is sent by Insert and Update next to
        ''' Diskonpc.
        ''' </summary>
        Private _diskonrp As SqlMoney
        Public Property Diskonrp() As SqlMoney
            Get
                Return _diskonrp
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Diskonrp", "Diskonrp can't be NULL")
                End If
                _diskonrp = Value
            End Set
        End Property

        Private _nobatch As SqlString

        Private _nopesan As SqlString

        Private _NewTRNumber As String

        Private _Ex As System.Exception

        Private _posting As Boolean

#End Region

    End Class
End Namespace
