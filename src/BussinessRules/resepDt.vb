#Region "Imports"

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
#End Region


Namespace BussinessRules

''' <summary>
''' Holds one prescription line in SqlTypes fields; each method sends the current field values to a
''' stored procedure. Exceptions raised inside a method's Try block are published through
''' ExceptionManager and not rethrown. Write methods then return False and select methods return
''' Nothing.
''' </summary>
Public Class resepDt
    Inherits BRInteractionBase

#Region "Enum"

#End Region

#Region "Member Variables"
    ''' <summary>
    ''' Every field starts as its SqlTypes Null value. Setters reject Null for most fields, but a
    ''' property never set stays Null, and Insert and Update then send SQL NULL for it.
    ''' </summary>
    Private _noresep As SqlTypes.SqlString
    ''' <summary>
    ''' Together with Noresep, Counter picks one line for Update, UpdateIkutObat, Delete, SelectOne
    ''' and SelectForCekIkutObatExist. Insert neither sends nor fills it, so before those calls a
    ''' line's Counter has to come from the caller or from a row read back.
    ''' </summary>
    Private _counter As SqlTypes.SqlGuid
    Private _ikutobat As SqlTypes.SqlGuid
    Private _kdlokasi As SqlTypes.SqlString
    ''' <summary>
    ''' Jenis is the one field that changes the path through Update. When True, Update also runs the
    ''' stock procedure inside the same transaction; when False or Null it does not.
    ''' </summary>
    Private _jenis As SqlTypes.SqlBoolean
    Private _kdbarang As SqlTypes.SqlString
    Private _tipe As SqlTypes.SqlDouble
    ''' <summary>
    ''' Qtysatuan is held as text and sent as Char(10), unlike Qtyresep, which is a Double. A value
    ''' such as "2.5" therefore travels as a string, not as a number.
    ''' </summary>
    Private _qtysatuan As SqlTypes.SqlString
    Private _satobat As SqlTypes.SqlString
    Private _qtyresep As SqlTypes.SqlDouble
    Private _satresep As SqlTypes.SqlString
    Private _hasil As SqlTypes.SqlDouble
    Private _diskonpc As SqlTypes.SqlDouble
    Private _hargajual As SqlTypes.SqlDouble
    Private _selisih As SqlTypes.SqlDouble
    ''' <summary>
    ''' Expired is the only date field whose setter accepts Null. A Null expiry reaches the database
    ''' as SQL NULL on both Insert and Update.
    ''' </summary>
    Private _expired As SqlTypes.SqlDateTime
    Private _aturan As SqlTypes.SqlString
    Private _racikan As SqlTypes.SqlBoolean
    Private _retur As SqlTypes.SqlDouble
    Private _jamin As SqlTypes.SqlBoolean
    ''' <summary>
    ''' SelectOne fills Posting from the posting column and its property exposes it, but Insert and
    ''' Update do not send it.
    ''' </summary>
    Private _posting As SqlTypes.SqlBoolean
    Private _embalace As SqlTypes.SqlDouble
    Private _embalaceO As SqlTypes.SqlDouble
    Private _batal As SqlTypes.SqlBoolean
    Private _kemas As SqlTypes.SqlString
    Private _qtykemasO As SqlTypes.SqlDouble
    Private _kemasO As SqlTypes.SqlString
    Private _qtyditagih As SqlTypes.SqlDouble
    Private _lupdate As SqlTypes.SqlDateTime
    ''' <summary>
    ''' These four SqlMoney fields go to SQL money parameters, a fixed decimal with four places. The
    ''' other amounts here are SqlDouble and go as binary float, so the two kinds keep fractions
    ''' differently.
    ''' </summary>
    Private _hpr As SqlTypes.SqlMoney
    Private _hargadsr As SqlTypes.SqlMoney
    Private _markup As SqlTypes.SqlMoney
    Private _coverage As SqlTypes.SqlMoney
    Private _jumlah As SqlTypes.SqlDouble
    Private _diskon As SqlTypes.SqlDouble
    Private _kduangr As SqlTypes.SqlString
    Private _uangr As SqlTypes.SqlDouble
    Private _updater As SqlTypes.SqlString
    Private _cito As SqlTypes.SqlBoolean
    ''' <summary>
    ''' Only SelectForReturRsp uses JnJual, where it narrows the returned lines together with
    ''' Noresep.
    ''' </summary>
    Private _jnjual As SqlTypes.SqlString
    ''' <summary>
    ''' UpdateRekal is the only reader of noReg and kdDokter, which it copies into the history
    ''' entry. No procedure parameter in this class carries them, and SelectOne does not fill them.
    ''' </summary>
    Private _noreg As SqlTypes.SqlString
    Private _kddokter As SqlTypes.SqlString
    ''' <summary>
    ''' AturanPakaiLain and ObatDalam are added without an explicit SqlDbType or size. The string is
    ''' therefore not cut to a fixed length the way Aturan is cut to Char(30).
    ''' </summary>
    Private _aturanPakaiLain As SqlTypes.SqlString
    Private _ObatDalam As SqlTypes.SqlBoolean


#End Region

#Region "Construktor"
    ''' <summary>
    ''' Nothing is set here. Insert, Delete, UpdateIkutObat, UpdateQtyRObat and the select methods
    ''' work only through the inherited _mainConnection, while Update and UpdateRekal read
    ''' ConnectionString.
    ''' </summary>
    Public Sub New()
        ' let the base class create the connection.
    End Sub

    ''' <summary>
    ''' Update and UpdateRekal build separate SqlConnection objects from ConnectionString, so it
    ''' must be set for those two methods.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ' let the base class create the connection.
        ConnectionString = strConnectionString
    End Sub
#End Region

#Region "Method"
    ''' <summary>
    ''' Adds a new line and returns True once ExecuteNonQuery completes. Counter is neither sent nor
    ''' read back, so after Insert it keeps whatever value it had.
    ''' </summary>
    Public Overloads Overrides Function Insert() As Boolean

        ' A new command on each call keeps parameters added by an earlier call out of this one.
        Dim cmd As New SqlCommand
        Dim result As Boolean = False

        cmd.CommandText = "spfm_ResepDT_Insert"
        cmd.CommandType = CommandType.StoredProcedure
        ' Insert opens the shared _mainConnection itself and closes it in Finally.
        ' SqlConnection.Open throws on a connection that is already open, so Insert expects it
        ' closed on entry; that exception would be published and the method would return False.
        cmd.Connection = _mainConnection

        Try
            With cmd
                ' Char parameters have a fixed Size, and longer string values are cut to it. For
                ' example, a 17-character prescription number is sent as its first 15 characters.
                ' The same holds for every Char parameter below.
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdlokasi))
                ' @bjenis is stored with the line, but Insert runs no stock procedure whatever
                ' Jenis holds; only Update reacts to it.
                .Parameters.Add(New SqlParameter("@bjenis", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jenis))
                .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
                ' For float parameters the precision 38 and scale 0 given here do not round the
                ' value. A Double such as 2.75 reaches the server as 2.75.
                .Parameters.Add(New SqlParameter("@ftipe", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tipe))
                .Parameters.Add(New SqlParameter("@sqtysatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtysatuan))
                .Parameters.Add(New SqlParameter("@ssatobat", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _satobat))
                .Parameters.Add(New SqlParameter("@fqtyresep", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtyresep))
                .Parameters.Add(New SqlParameter("@ssatresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _satresep))
                .Parameters.Add(New SqlParameter("@fhasil", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _hasil))
                .Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _diskonpc))
                .Parameters.Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _hargajual))
                .Parameters.Add(New SqlParameter("@fselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _selisih))
                ' @daexpired is the only parameter marked nullable, matching the Expired setter,
                ' which accepts Null.
                .Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _expired))
                .Parameters.Add(New SqlParameter("@saturan", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _aturan))
                .Parameters.Add(New SqlParameter("@bracikan", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _racikan))
                .Parameters.Add(New SqlParameter("@bjamin", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jamin))
                .Parameters.Add(New SqlParameter("@fembalace", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _embalace))
                .Parameters.Add(New SqlParameter("@fembalaceO", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _embalaceO))
                .Parameters.Add(New SqlParameter("@skemas", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kemas))
                .Parameters.Add(New SqlParameter("@fqtykemasO", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtykemasO))
                .Parameters.Add(New SqlParameter("@skemasO", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kemasO))
                .Parameters.Add(New SqlParameter("@fqtyditagih", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtyditagih))
                .Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate))
                ' Most setters refuse Null, but IkutObat's setter accepts it, so @gikutobat may go
                ' as SQL NULL.
                .Parameters.Add(New SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ikutobat))
                ' Money parameters use precision 19 and scale 4, the shape of SQL Server money. A
                ' value such as 1500.25 therefore keeps its fraction exactly, unlike the float
                ' amounts above.
                .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _hpr))
                .Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _hargadsr))
                .Parameters.Add(New SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _markup))
                .Parameters.Add(New SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _coverage))
                .Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jumlah))
                .Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _diskon))
                .Parameters.Add(New SqlParameter("@skduangr", SqlDbType.Char, 2, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kduangr))
                .Parameters.Add(New SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _uangr))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                .Parameters.Add(New SqlParameter("@bcito", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _cito))
                ' These two parameters take their SQL type from the SqlString and SqlBoolean
                ' values rather than from an explicit SqlDbType.
                .Parameters.Add(New SqlParameter("@aturanPakaiLain", _aturanPakaiLain))
                .Parameters.Add(New SqlParameter("@ObatDalam", _ObatDalam))
                ' The connection is opened only after all parameters are built; the Finally block
                ' closes it on every path.
                _mainConnection.Open()
                ' The True set below means only that ExecuteNonQuery returned without an
                ' exception. The affected-row count is not checked, so a call that changes no row
                ' still returns True.
                .ExecuteNonQuery()
                result = True

            End With
        Catch ex As Exception
            ' After publishing, control reaches the final Return with result still False, so the
            ' caller sees a failure only as False.
            ExceptionManager.Publish(ex)
        Finally
            ' Closing a SqlConnection that never opened does not throw, so this line is harmless
            ' when Open itself failed.
            _mainConnection.Close()
            cmd.Dispose()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Runs the line update and, for lines with Jenis True, the reserved-stock adjustment in one
    ''' transaction, so both succeed or neither does. It uses its own SqlConnection built from
    ''' ConnectionString. An exception from conn.Open reaches the caller unpublished, since it
    ''' happens before the Try.
    ''' </summary>
    Public Overloads Overrides Function Update() As Boolean
        Dim cmd As SqlCommand
        Dim cmdUpdateQtyRObat As SqlCommand

        ' This connection is separate from _mainConnection and lives only for this call. The line
        ' update and the stock call both run on it so that they can share one transaction.
        Dim conn As New SqlConnection(ConnectionString)
        Dim dadapter As SqlDataAdapter
        Dim spName As New StringBuilder
        spName.Append("spfm_ResepRJDT_UpdateQtyRObat")

        Dim result As Boolean = False
        cmd = New SqlCommand
        conn.Open()

        cmd.CommandText = "spfm_ResepDT_Update"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Dim sqlTransact As SqlTransaction
        Try
            sqlTransact = conn.BeginTransaction
            ' SqlClient will not run a command on a connection with a pending local transaction
            ' unless the command's Transaction is that transaction. Both commands in this method
            ' therefore get conn and sqlTransact before they execute.
            With cmd
                .CommandText = "spfm_ResepDT_Update"
                .CommandType = CommandType.StoredProcedure
                .Connection = conn
                .Transaction = sqlTransact

            End With

            ' Noresep plus Counter choose the line. Every other field is sent with the object's
            ' current value, including NULL for any field never set or loaded, so loading the line
            ' with SelectOne before changing a few properties sends the rest back as they were
            ' read.
            cmd.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
            cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
            cmd.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdlokasi))
            cmd.Parameters.Add(New SqlParameter("@bjenis", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jenis))
            cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
            cmd.Parameters.Add(New SqlParameter("@ftipe", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tipe))
            cmd.Parameters.Add(New SqlParameter("@sqtysatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtysatuan))
            cmd.Parameters.Add(New SqlParameter("@ssatobat", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _satobat))
            cmd.Parameters.Add(New SqlParameter("@fqtyresep", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtyresep))
            cmd.Parameters.Add(New SqlParameter("@ssatresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _satresep))
            cmd.Parameters.Add(New SqlParameter("@fhasil", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _hasil))
            cmd.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _diskonpc))
            cmd.Parameters.Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _hargajual))
            cmd.Parameters.Add(New SqlParameter("@fselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _selisih))
            cmd.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _expired))
            cmd.Parameters.Add(New SqlParameter("@saturan", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _aturan))
            cmd.Parameters.Add(New SqlParameter("@bracikan", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _racikan))
            cmd.Parameters.Add(New SqlParameter("@bjamin", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jamin))
            cmd.Parameters.Add(New SqlParameter("@fembalace", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _embalace))
            cmd.Parameters.Add(New SqlParameter("@fembalaceO", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _embalaceO))
            cmd.Parameters.Add(New SqlParameter("@skemas", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kemas))
            cmd.Parameters.Add(New SqlParameter("@fqtykemasO", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtykemasO))
            cmd.Parameters.Add(New SqlParameter("@skemasO", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kemasO))
            cmd.Parameters.Add(New SqlParameter("@fqtyditagih", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtyditagih))
            cmd.Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate))
            cmd.Parameters.Add(New SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ikutobat))
            cmd.Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _hpr))
            cmd.Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _hargadsr))
            cmd.Parameters.Add(New SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _markup))
            cmd.Parameters.Add(New SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _coverage))
            cmd.Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jumlah))
            cmd.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _diskon))
            cmd.Parameters.Add(New SqlParameter("@skduangr", SqlDbType.Char, 2, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kduangr))
            cmd.Parameters.Add(New SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _uangr))
            cmd.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            cmd.Parameters.Add(New SqlParameter("@bcito", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _cito))
            cmd.Parameters.Add(New SqlParameter("@aturanPakaiLain", _aturanPakaiLain))
            cmd.Parameters.Add(New SqlParameter("@ObatDalam", _ObatDalam))
            ' The line update runs first and stays uncommitted until Commit below.
            cmd.ExecuteNonQuery()

            'Update Stock Resep
            If (_jenis = True) Then 'cek dulu obat maupun non obat ,jika obat maka update stock yg terkait
                ' Reached only when _jenis is True; a Null Jenis compares to SqlBoolean.Null,
                ' which If treats as not true, so the stock step is skipped. Here the line's own
                ' Counter is sent as @IDObat, whereas the standalone UpdateQtyRObat sends IkutObat
                ' under that name.
                cmdUpdateQtyRObat = New SqlCommand()
                With cmdUpdateQtyRObat
                    ' spName holds the stock procedure name built at the top of the method.
                    .CommandText = spName.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = sqlTransact

                End With
                With cmdUpdateQtyRObat.Parameters
                    ' AddWithValue infers each SQL type from the SqlTypes value: SqlString goes as
                    ' nvarchar, SqlGuid as uniqueidentifier and SqlDouble as float.
                    .AddWithValue("@noresep", _noresep)
                    .AddWithValue("@IDObat", _counter)
                    ' This is the Qtyresep value the line was just updated with in this same
                    ' transaction.
                    .AddWithValue("@qtyResep", _qtyresep)
                End With
                cmdUpdateQtyRObat.ExecuteNonQuery()
            End If
            ' Commit happens only after the line update and the stock call have both returned.
            sqlTransact.Commit()
            ' result becomes True only after Commit returns; a failure inside Commit itself goes
            ' to Catch instead.
            result = True
        Catch ex As Exception
            ' Undoes the line update as well when the stock call failed, so a line and its
            ' reserved stock change together.
            sqlTransact.Rollback()
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            ' By this point the transaction has been committed or rolled back, so closing conn
            ' leaves nothing pending, on success and on failure alike.
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Sends only Noresep, Counter and IkutObat; no other field of the line is written by this
    ''' call.
    ''' </summary>
    Public Function UpdateIkutObat() As Boolean
        ' This runs on _mainConnection without a transaction, so the change stands on its own once
        ' the procedure returns.
        Dim cmd As New SqlCommand
        Dim result As Boolean = False

        cmd.CommandText = "spfm_ResepDT_UpdateIkutObat"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            With cmd
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                ' Counter picks which line of Noresep gets the new IkutObat; a Null Counter is
                ' sent as SQL NULL.
                .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
                ' IkutObat's setter accepts Null, so assigning SqlGuid.Null before this call sends
                ' SQL NULL for @gikutobat.
                .Parameters.Add(New SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ikutobat))

                _mainConnection.Open()
                .ExecuteNonQuery()
                ' True means the call completed without an exception, even if the procedure
                ' matched no line.
                result = True

            End With
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Recalculates prices for every row in detilRow, then runs spmd_dttransaksirj_DeleteByNoResep,
    ''' then writes a history entry, all in one transaction, so either everything commits or nothing
    ''' does. Returns False for Nothing or an empty table before any connection is opened. Also
    ''' returns False after a rollback, where the exception is published, not rethrown.
    ''' </summary>
    Public Function UpdateRekal(ByVal detilRow As DataTable) As Boolean
        ' This connection is private to the call and built from ConnectionString. Every row
        ' update, the deletion and the history write share it and its single transaction.
        Dim conn As New SqlConnection(ConnectionString)

        If detilRow Is Nothing Then Return False
        If detilRow.Rows.Count = 0 Then Return False

        Dim dadapter As SqlDataAdapter
        Dim spName As New StringBuilder
        spName.Append("spfm_ResepDT_UpdateRekal")

        ' spGarbageCollector holds the name of the deletion procedure that runs once, after the
        ' row loop.
        Dim spGarbageCollector As New StringBuilder
        spGarbageCollector.Append("spmd_dttransaksirj_DeleteByNoResep")

        Dim result As Boolean = False
        Dim cmd As SqlCommand
        Dim sqlTransact As SqlTransaction

        ' These locals are overwritten for each row. Every column is read again per row, so no
        ' value carries over from one row to the next.
        Dim noresep As String
        Dim ikutobat As Guid
        Dim markup, harga, selisih, coverage As Decimal
        Dim diskonpc, diskon, jumlah As Decimal


        ' Opened before the Try, so a failure to connect reaches the caller without being
        ' published, and detilRow is not disposed in that case.
        conn.Open()
        Try

            ' One transaction covers all row updates, the deletion and the history write, and none
            ' of them is committed until Commit near the end.
            sqlTransact = conn.BeginTransaction


            ' i runs from 0 to Rows.Count - 1. With 3 rows, for example, the loop makes exactly
            ' three procedure calls, for rows 0, 1 and 2 in table order.
            Dim i As Int32
            ' Each row must carry the columns noresep, counter, markup, harga, selisih, coverage,
            ' diskonpc, diskon and jumlah. A missing column, or a DBNull in a Guid or Decimal
            ' column, throws and rolls back every row already updated.
            For i = 0 To detilRow.Rows.Count - 1
                ' A new command per row, because parameters are added per row; reusing one command
                ' would stack duplicate parameter names.
                cmd = New SqlCommand
                With cmd
                    .CommandText = spName.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    ' Each per-row command must carry sqlTransact, because conn has a pending
                    ' local transaction.
                    .Transaction = sqlTransact

                End With

                ' The implicit conversion from Object to String throws InvalidCastException on
                ' DBNull, so a row without noresep rolls back the whole batch.
                noresep = detilRow.Rows(i).Item("noresep")
                ' The local variable ikutobat holds the row's counter column and is sent as
                ' @guidcounter to pick the line.
                ikutobat = detilRow.Rows(i).Item("counter")
                ' A column of another numeric type is converted to Decimal here. A float column
                ' value of 12.5, for example, becomes 12.5D.
                markup = detilRow.Rows(i).Item("markup")
                ' The row's harga column is what reaches @fhargajual below; no column named
                ' hargajual is read.
                harga = detilRow.Rows(i).Item("harga")
                selisih = detilRow.Rows(i).Item("selisih")
                coverage = detilRow.Rows(i).Item("coverage")
                diskonpc = detilRow.Rows(i).Item("diskonpc")
                diskon = detilRow.Rows(i).Item("diskon")
                jumlah = detilRow.Rows(i).Item("jumlah")

                With cmd.Parameters
                    ' Each row supplies its own noresep here, while the deletion after the loop
                    ' uses the object's Noresep.
                    .Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noresep))
                    ' The counter value read into ikutobat selects the line within that row's
                    ' noresep.
                    .Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, ikutobat))
                    ' Decimal values go to float parameters through CDbl, and a Double keeps only
                    ' about 15 to 17 significant digits. For example, 0.1D arrives as the nearest
                    ' binary double, not exactly 0.1. markup and coverage go to money parameters
                    ' as Decimal, unchanged.
                    .Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CDbl(diskonpc)))
                    .Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CDbl(harga)))
                    .Add(New SqlParameter("@fselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CDbl(selisih)))
                    ' SQL Server money spans roughly plus or minus 922 trillion with 4 decimal
                    ' places; a markup or coverage outside that range fails the call and rolls
                    ' back the batch.
                    .Add(New SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, markup))
                    .Add(New SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, coverage))
                    .Add(New SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CDbl(jumlah)))
                    .Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CDbl(diskon)))
                End With
                ' The first row that fails stops the loop, so later rows are never sent and
                ' earlier ones are rolled back.
                cmd.ExecuteNonQuery()
            Next

            ' This deletion runs only after every row update succeeded, inside the same
            ' transaction. It takes the prescription number from this object's Noresep, not from
            ' the table rows, so Noresep must name the prescription the rows belong to.
            Dim cmdSpGarbageCollector As New SqlCommand()
            With cmdSpGarbageCollector
                .CommandText = spGarbageCollector.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = conn
                .Transaction = sqlTransact
            End With

            With cmdSpGarbageCollector.Parameters
                .Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
            End With
            ' Executes once per call, only after every row update has returned.
            cmdSpGarbageCollector.ExecuteNonQuery()

            ' The history entry is written on the same connection and transaction, so it commits
            ' or rolls back together with the row updates and the deletion above. Each .Value
            ' below throws SqlNullValueException when that property was never set. Noresep, noReg,
            ' kdDokter, Updater and Lupdate must therefore be set first, or the whole
            ' recalculation rolls back and the method returns False.
            Dim trxHistoriRJ As New History
            ' The History properties are filled from this object, and then writeTopmedisrj_Rekal
            ' is given conn and sqlTransact so that its work joins this transaction.
            With trxHistoriRJ
                ' Trim drops the trailing spaces that char columns pad values with. For example, a
                ' 12-character number read back from char(15) carries 3 spaces.
                .noTransaksi = _noresep.Value.Trim
                .nomorRegistrasi = _noreg.Value.Trim
                .tglTransaksi = Lupdate.Value
                ' The time is always the fixed text 12:00; only tglTransaksi takes its value from
                ' Lupdate.
                .JamTransaksi = "12:00"
                .updater = Updater.Value.Trim
                .KdDokter = _kddokter.Value.Trim
                .writeTopmedisrj_Rekal(conn, sqlTransact)
            End With
            ' Disposed before Commit; whatever it did ran on conn and sqlTransact, so the Commit
            ' below still covers it.
            trxHistoriRJ.Dispose()
            trxHistoriRJ = Nothing

            sqlTransact.Commit()
            ' True is set only after Commit has returned.
            result = True
        Catch ex As Exception
            ' Reached for any failure after BeginTransaction: a missing column, a failed row, the
            ' deletion, or the history write.
            sqlTransact.Rollback()
            ExceptionManager.Publish(ex)
        Finally
            ' The caller's DataTable is disposed here on success and on failure alike, so a caller
            ' must not rely on it after this call. Setting detilRow to Nothing clears only this
            ' method's ByVal copy of the reference.
            If detilRow IsNot Nothing Then detilRow.Dispose()
            detilRow = Nothing
            ' conn is closed only when it is still open; after Commit or Rollback no work is
            ' pending on it.
            If conn IsNot Nothing Then If conn.State = ConnectionState.Open Then conn.Close()
            conn.Dispose()
            conn = Nothing
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Removes one line, picked by Noresep and Counter. No stock procedure is called here.
    ''' </summary>
    Public Overloads Overrides Function Delete() As Boolean
        ' Delete uses _mainConnection without a transaction and calls only the delete procedure;
        ' Insert's and Update's stock handling has no counterpart here.
        Dim cmd As New SqlCommand
        Dim result As Boolean = False

        cmd.CommandText = "spfm_ResepDT_Delete"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            With cmd
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                ' Counter selects which line of Noresep is removed; a Null Counter is sent as SQL
                ' NULL.
                .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
                _mainConnection.Open()
                .ExecuteNonQuery()
                ' True once the call returns without error, even when no line matched.
                result = True

            End With
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Only Noresep is sent, so the procedure cannot tell the lines of that prescription apart.
    ''' </summary>
    Public Function DeleteByNoResep() As Boolean
        ' This runs on _mainConnection without a transaction, and no other procedure runs with it.
        Dim cmd As New SqlCommand
        Dim result As Boolean = False

        cmd.CommandText = "spfm_ResepDT_DeleteByNoResep"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            With cmd
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                _mainConnection.Open()
                .ExecuteNonQuery()
                ' True only means the procedure returned without an exception; the number of rows
                ' removed is not checked.
                result = True

            End With
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Returns the lines of Noresep in a table named fm_dtresep. On error it publishes the
    ''' exception and falls off the end of the function, which returns Nothing.
    ''' </summary>
    Public Overloads Function SelectByNoResep() As DataTable
        ' The adapter is built on cmd before cmd has a connection. The adapter uses the command
        ' only at Fill, so the connection set below is in place by then.
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_resepdt_SelectByNoResep"
        cmd.CommandType = CommandType.StoredProcedure

        ' fm_dtresep is only the DataTable's name; the column names come from the procedure's
        ' result.
        Dim dtb As New DataTable("fm_dtresep")
        Dim dataAdapter As New SqlDataAdapter(cmd)

        cmd.Connection = _mainConnection

        Try
            With cmd.Parameters
                .Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
            End With
            _mainConnection.Open()
            ' Fill loads the rows of the procedure's first result set into dtb.
            dataAdapter.Fill(dtb)

            ' Returning inside Try still runs the Finally block, so the connection is closed
            ' before the table reaches the caller.
            Return dtb

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            ' Disposing the adapter and command leaves dtb untouched; the caller owns the returned
            ' table.
            dataAdapter.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Filters by both Noresep and JnJual; a JnJual never set is sent as SQL NULL.
    ''' </summary>
    Public Function SelectForReturRsp() As DataTable
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_ReturResep_SelectResep"
        cmd.CommandType = CommandType.StoredProcedure

        Dim dtb As New DataTable("fm_dtresep")
        Dim dataAdapter As New SqlDataAdapter(cmd)

        cmd.Connection = _mainConnection

        Try
            With cmd.Parameters
                .Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                .Add(New SqlParameter("@sjnjual", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jnjual))
            End With
            _mainConnection.Open()
            ' The table is filled while _mainConnection is open; Finally closes the connection
            ' before dtb reaches the caller.
            dataAdapter.Fill(dtb)

            Return dtb

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            dataAdapter.Dispose()
        End Try
    End Function
    Public Function SelectForReturRspOdc() As DataTable

    End Function

    ''' <summary>
    ''' No parameters; returns every row the procedure yields.
    ''' </summary>
    Public Overloads Overrides Function SelectAll() As DataTable
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_ResepDT_SelectAll"
        cmd.CommandType = CommandType.StoredProcedure

        Dim dtb As New DataTable("fm_dtresep")
        Dim dataAdapter As New SqlDataAdapter(cmd)

        cmd.Connection = _mainConnection

        Try
            _mainConnection.Open()
            ' With no parameters, Fill loads into memory at once every row the procedure returns.
            dataAdapter.Fill(dtb)

            Return dtb

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            dataAdapter.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Loads the row of the current Noresep and Counter into the fields. Returns the table, empty
    ''' when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Noresep and Counter must be set before this call. A Null Counter is sent as SQL NULL,
        ' just as in Update and Delete.
        Dim table As DataTable = ExecuteTable("spfm_ResepDT_SelectOne", _
            New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep), _
            New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
        ' Fields are copied only when at least one row came back; if there are several rows, only
        ' the first is read.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' A column is copied only when it is not DBNull, so a DBNull column leaves the
                ' field holding its earlier value, which may come from an earlier SelectOne on
                ' this object. Assignments go straight to the fields and bypass the property
                ' setters.
                If Not IsDBNull(.Item("noresep")) Then _noresep = CStr(.Item("noresep"))
                If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                If Not IsDBNull(.Item("jenis")) Then _jenis = CBool(.Item("jenis"))
                If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                If Not IsDBNull(.Item("tipe")) Then _tipe = CDbl(.Item("tipe"))
                If Not IsDBNull(.Item("qtysatuan")) Then _qtysatuan = CStr(.Item("qtysatuan"))
                If Not IsDBNull(.Item("satobat")) Then _satobat = CStr(.Item("satobat"))
                If Not IsDBNull(.Item("qtyresep")) Then _qtyresep = CDbl(.Item("qtyresep"))
                If Not IsDBNull(.Item("satresep")) Then _satresep = CStr(.Item("satresep"))
                If Not IsDBNull(.Item("hasil")) Then _hasil = CDbl(.Item("hasil"))
                If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
                If Not IsDBNull(.Item("hargajual")) Then _hargajual = CDbl(.Item("hargajual"))
                If Not IsDBNull(.Item("selisih")) Then _selisih = CDbl(.Item("selisih"))
                ' CDate gives a Date, which converts implicitly to SqlDateTime; a Date before year
                ' 1753 would throw here.
                If Not IsDBNull(.Item("expired")) Then _expired = CDate(.Item("expired"))
                If Not IsDBNull(.Item("aturan")) Then _aturan = CStr(.Item("aturan"))
                If Not IsDBNull(.Item("racikan")) Then _racikan = CBool(.Item("racikan"))
                If Not IsDBNull(.Item("jamin")) Then _jamin = CBool(.Item("jamin"))
                If Not IsDBNull(.Item("embalace")) Then _embalace = CDbl(.Item("embalace"))
                If Not IsDBNull(.Item("embalaceO")) Then _embalaceO = CDbl(.Item("embalaceO"))
                If Not IsDBNull(.Item("kemas")) Then _kemas = CStr(.Item("kemas"))
                If Not IsDBNull(.Item("qtykemasO")) Then _qtykemasO = CDbl(.Item("qtykemasO"))
                If Not IsDBNull(.Item("kemasO")) Then _kemasO = CStr(.Item("kemasO"))
                If Not IsDBNull(.Item("qtyditagih")) Then _qtyditagih = CDbl(.Item("qtyditagih"))
                If Not IsDBNull(.Item("lupdate")) Then _lupdate = CDate(.Item("lupdate"))
                ' CType to Guid requires the column to hold a Guid; any other type throws here.
                If Not IsDBNull(.Item("ikutobat")) Then _ikutobat = CType(.Item("ikutobat"), Guid)
                ' CDec gives a Decimal, which converts implicitly to SqlMoney, matching the money
                ' parameters used by Insert and Update.
                If Not IsDBNull(.Item("hpr")) Then _hpr = CDec(.Item("hpr"))
                If Not IsDBNull(.Item("hargadsr")) Then _hargadsr = CDec(.Item("hargadsr"))
                If Not IsDBNull(.Item("markup")) Then _markup = CDec(.Item("markup"))
                If Not IsDBNull(.Item("coverage")) Then _coverage = CDec(.Item("coverage"))
                If Not IsDBNull(.Item("jumlah")) Then _jumlah = CDbl(.Item("jumlah"))
                If Not IsDBNull(.Item("diskon")) Then _diskon = CDbl(.Item("diskon"))
                If Not IsDBNull(.Item("kduangr")) Then _kduangr = CStr(.Item("kduangr"))
                If Not IsDBNull(.Item("uangr")) Then _uangr = CDbl(.Item("uangr"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("cito")) Then _cito = CBool(.Item("cito"))
                If Not IsDBNull(.Item("aturanPakaiLain")) Then _aturanPakaiLain = CStr(.Item("aturanPakaiLain"))
                If Not IsDBNull(.Item("ObatDalam")) Then _ObatDalam = CBool(.Item("ObatDalam"))
                ' Counter is overwritten with the row's own counter, so it equals the value just
                ' sent whenever that line came back.
                If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
            End With
        End If
        ' The same table goes back to the caller, empty when nothing matched. A caller should
        ' therefore check Rows.Count, not only whether the result is Nothing.
        Return table
    End Function

    ''' <summary>
    ''' Lists the rows of spfm_Resep_ddlRacikan for the current Noresep in a table named fm_dtresep.
    ''' After a published error it reaches End Function without Return and yields Nothing.
    ''' </summary>
    Public Function SelectddlResep() As DataTable
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_Resep_ddlRacikan"
        cmd.CommandType = CommandType.StoredProcedure

        Dim dtb As New DataTable("fm_dtresep")
        Dim dataAdapter As New SqlDataAdapter(cmd)

        cmd.Connection = _mainConnection

        Try
            With cmd.Parameters
                .Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))

            End With
            _mainConnection.Open()
            dataAdapter.Fill(dtb)

            Return dtb

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            dataAdapter.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Checks by Noresep and Counter. An empty table is a valid answer; Nothing comes back only on
    ''' error.
    ''' </summary>
    Public Function SelectForCekIkutObatExist() As DataTable
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_ResepDT_SelectForCekIkutObatExist"
        cmd.CommandType = CommandType.StoredProcedure

        Dim dtb As New DataTable("fm_dtresep")
        Dim dataAdapter As New SqlDataAdapter(cmd)

        cmd.Connection = _mainConnection

        Try
            With cmd.Parameters
                .Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                ' Counter is sent together with Noresep; a Null Counter goes as SQL NULL.
                .Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
            End With
            _mainConnection.Open()
            dataAdapter.Fill(dtb)

            Return dtb

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            dataAdapter.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Runs the stock procedure alone on _mainConnection, with no transaction, so a later failing
    ''' Insert or Update does not undo it. Update already runs this same procedure when Jenis is
    ''' True.
    ''' </summary>
    Public Function UpdateQtyRObat() As Boolean
        Dim cmdUpdateQtyRObat As New SqlCommand
        Dim result As Boolean = False

        cmdUpdateQtyRObat.CommandText = "spfm_ResepRJDT_UpdateQtyRObat"
        cmdUpdateQtyRObat.CommandType = CommandType.StoredProcedure
        cmdUpdateQtyRObat.Connection = _mainConnection

        Try

            With cmdUpdateQtyRObat
                ' AddWithValue takes each parameter's SQL type from the SqlTypes value; a Null
                ' field is sent as SQL NULL.
                .Parameters.AddWithValue("@noresep", _noresep)
                .Parameters.AddWithValue("@IDObat", _ikutobat)
                .Parameters.AddWithValue("@qtyResep", _qtyresep)
            End With
            _mainConnection.Open()
            cmdUpdateQtyRObat.ExecuteNonQuery()
            ' True means only that the procedure returned without an exception.
            result = True

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdUpdateQtyRObat.Dispose()
        End Try

        Return result
    End Function


    ''' <summary>
    ''' A stock check for Noresep, IkutObat and Qtyresep against the given warehouse and location
    ''' codes. Returns Nothing on error.
    ''' </summary>
    Public Function CheckStockForDetailObatR(ByVal kdgudang As String, ByVal kdlokasi As String) As DataTable
        Dim cmdCheckStockForDetailObatR As New SqlCommand
        cmdCheckStockForDetailObatR.CommandText = "spfm_checkStockDetailObatRJ"
        cmdCheckStockForDetailObatR.CommandType = CommandType.StoredProcedure

        Dim dtb As New DataTable("fm_dtresep")
        Dim dataAdapter As New SqlDataAdapter(cmdCheckStockForDetailObatR)

        cmdCheckStockForDetailObatR.Connection = _mainConnection

        Try
            With cmdCheckStockForDetailObatR
                ' The three SqlTypes fields infer their SQL types: Noresep goes as nvarchar,
                ' IkutObat as uniqueidentifier and Qtyresep as float.
                .Parameters.AddWithValue("@NoResep", _noresep)
                .Parameters.AddWithValue("@idObat", _ikutobat)
                .Parameters.AddWithValue("@qtyResep", _qtyresep)
                ' Plain String arguments go in as nvarchar of their own length. A Nothing argument
                ' leaves the parameter without a value, which ADO.NET treats as not supplied.
                .Parameters.AddWithValue("@kdGudang", kdgudang)
                .Parameters.AddWithValue("@kdLokasi", kdlokasi)
                ' The connection is opened only after all five parameters are in place.
                _mainConnection.Open()
                dataAdapter.Fill(dtb)
                ' Returning from inside With and Try still runs Finally, which closes the
                ' connection before the caller gets dtb.
                Return dtb
            End With
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdCheckStockForDetailObatR.Dispose()
            dataAdapter.Dispose()
        End Try

    End Function

#End Region

#Region "Property"

    ''' <summary>
    ''' Setters like this one throw ArgumentOutOfRangeException on Null, so Null is never assigned
    ''' through them, though the field is Null until first set.
    ''' </summary>
    Public Property Noresep() As SqlTypes.SqlString
        Get
            Return _noresep
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Noresep", "Noresep can't be NULL")
            Else

                _noresep = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the Noresep setter, this one accepts Null, so a Null Counter can be set and is then
    ''' sent as SQL NULL by Update, Delete and the lookups.
    ''' </summary>
    Public Property Counter() As SqlTypes.SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlTypes.SqlGuid)
            _counter = Value
        End Set
    End Property

    Public Property IkutObat() As SqlTypes.SqlGuid
        Get
            Return _ikutobat
        End Get
        Set(ByVal Value As SqlTypes.SqlGuid)
            _ikutobat = Value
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

    ''' <summary>
    ''' A value set here decides, at the next Update, whether the stock procedure runs in the same
    ''' transaction.
    ''' </summary>
    Public Property Jenis() As SqlTypes.SqlBoolean
        Get
            Return _jenis
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jenis", "Jenis can't be NULL")
            Else
                _jenis = Value
            End If
        End Set
    End Property

    Public Property Kdbarang() As SqlTypes.SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
            Else
                _kdbarang = Value
            End If
        End Set
    End Property

    Public Property Tipe() As SqlTypes.SqlDouble
        Get
            Return _tipe
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tipe", "Tipe can't be NULL")
            Else
                _tipe = Value
            End If
        End Set
    End Property

    Public Property Qtysatuan() As SqlTypes.SqlString
        Get
            Return _qtysatuan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Qtysatuan", "Qtysatuan can't be NULL")
            Else
                _qtysatuan = Value
            End If
        End Set
    End Property

    Public Property Satobat() As SqlTypes.SqlString
        Get
            Return _satobat
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Satobat", "Satobat can't be NULL")
            Else
                _satobat = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Null is refused here, but a Qtyresep that was never set still reaches the stock procedures
    ''' as SQL NULL.
    ''' </summary>
    Public Property Qtyresep() As SqlTypes.SqlDouble
        Get
            Return _qtyresep
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Qtyresep", "Qtyresep can't be NULL")
            Else
                _qtyresep = Value
            End If
        End Set
    End Property

    Public Property Satresep() As SqlTypes.SqlString
        Get
            Return _satresep
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Satresep", "Satresep can't be NULL")
            Else
                _satresep = Value
            End If
        End Set
    End Property

    Public Property Hasil() As SqlTypes.SqlDouble
        Get
            Return _hasil
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Hasil", "Hasil can't be NULL")
            Else
                _hasil = Value
            End If
        End Set
    End Property

    Public Property DiskonPc() As SqlTypes.SqlDouble
        Get
            Return _diskonpc
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DiskonPc", "DiskonPc can't be NULL")
            Else
                _diskonpc = Value
            End If
        End Set
    End Property

    Public Property Hargajual() As SqlTypes.SqlDouble
        Get
            Return _hargajual
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Hargajual", "Hargajual can't be NULL")
            Else
                _hargajual = Value
            End If
        End Set
    End Property

    Public Property Selisih() As SqlTypes.SqlDouble
        Get
            Return _selisih
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Selisih", "Selisih can't be NULL")
            Else
                _selisih = Value
            End If
        End Set
    End Property

    Public Property Expired() As SqlTypes.SqlDateTime
        Get
            Return _expired
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)

            _expired = Value

        End Set
    End Property

    Public Property Aturan() As SqlTypes.SqlString
        Get
            Return _aturan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Aturan", "Aturan can't be NULL")
            Else
                _aturan = Value
            End If
        End Set
    End Property

    Public Property Racikan() As SqlTypes.SqlBoolean
        Get
            Return _racikan
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Racikan", "Racikan can't be NULL")
            Else
                _racikan = Value
            End If
        End Set
    End Property


    Public Property Retur() As SqlTypes.SqlDouble
        Get
            Return _retur
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            _retur = Value


        End Set
    End Property

    Public Property Jamin() As SqlTypes.SqlBoolean
        Get
            Return _jamin
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("jamin", "jamin can't be NULL")
            Else

                _jamin = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts any value, Null included. Only SelectOne and this setter change the field.
    ''' </summary>
    Public Property Posting() As SqlTypes.SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _posting = Value
        End Set
    End Property

    Public Property Embalace() As SqlTypes.SqlDouble
        Get
            Return _embalace
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)

            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Embalace", "Embalace can't be NULL")
            Else
                _embalace = Value
            End If
        End Set
    End Property

    Public Property EmbalaceO() As SqlTypes.SqlDouble
        Get
            Return _embalaceO
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("EmbalaceO", "EmbalaceO can't be NULL")
            Else
                _embalaceO = Value
            End If
        End Set
    End Property

    Public Property Batal() As SqlTypes.SqlBoolean
        Get
            Return _batal
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _batal = Value
        End Set
    End Property

    Public Property Kemas() As SqlTypes.SqlString
        Get
            Return _kemas
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kemas", "Kemas can't be NULL")
            Else
                _kemas = Value
            End If
        End Set
    End Property

    Public Property QtyKemasO() As SqlTypes.SqlDouble
        Get
            Return _qtykemasO
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtyKemasO", "QtyKemasO can't be NULL")
            Else
                _qtykemasO = Value
            End If
        End Set
    End Property

    Public Property KemasO() As SqlTypes.SqlString
        Get
            Return _kemasO
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KemasO", "KemasO can't be NULL")
            Else
                _kemasO = Value
            End If
        End Set
    End Property

    Public Property QtyDitagih() As SqlTypes.SqlDouble
        Get
            Return _qtyditagih
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtyDitagih", "QtyDitagih can't be NULL")
            Else
                _qtyditagih = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Besides Insert and Update, UpdateRekal reads Lupdate.Value for the history date, so it must
    ''' be set before that call.
    ''' </summary>
    Public Property Lupdate() As SqlTypes.SqlDateTime
        Get
            Return _lupdate
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Lupdate", "Lupdate can't be NULL")
            Else
                _lupdate = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' SqlMoney keeps four decimal places; a value set here is sent as money by Insert and Update.
    ''' </summary>
    Public Property Hpr() As SqlTypes.SqlMoney
        Get
            Return _hpr
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Hpr", "Hpr can't be NULL")
            Else
                _hpr = Value
            End If
        End Set
    End Property

    Public Property HargaDsr() As SqlTypes.SqlMoney
        Get
            Return _hargadsr
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaDsr", "HargaDsr can't be NULL")
            Else
                _hargadsr = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Insert and Update send this value. UpdateRekal ignores it and takes markup from each table
    ''' row instead.
    ''' </summary>
    Public Property MarkUp() As SqlTypes.SqlMoney
        Get
            Return _markup
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("MarkUp", "MarkUp can't be NULL")
            Else
                _markup = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like MarkUp, this is sent by Insert and Update, while UpdateRekal reads coverage from each
    ''' row of its table.
    ''' </summary>
    Public Property Coverage() As SqlTypes.SqlMoney
        Get
            Return _coverage
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Coverage", "Coverage can't be NULL")
            Else
                _coverage = Value
            End If
        End Set
    End Property

    Public Property Jumlah() As SqlTypes.SqlDouble
        Get
            Return _jumlah
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
            Else
                _jumlah = Value
            End If
        End Set
    End Property

    Public Property Diskon() As SqlTypes.SqlDouble
        Get
            Return _diskon
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskon", "Diskon can't be NULL")
            Else
                _diskon = Value
            End If
        End Set
    End Property

    Public Property KdUangR() As SqlTypes.SqlString
        Get
            Return _kduangr
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdUangR", "KdUangR can't be NULL")
            Else
                _kduangr = Value
            End If
        End Set
    End Property

    Public Property UangR() As SqlTypes.SqlDouble
        Get
            Return _uangr
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("UangR", "UangR can't be NULL")
            Else
                _uangr = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Must be set before UpdateRekal, which trims its Value into the history entry; a value never
    ''' set makes that recalculation roll back.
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

    Public Property Cito() As SqlTypes.SqlBoolean
        Get
            Return _cito
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _cito = Value
        End Set
    End Property

    Public Property JnJual() As SqlTypes.SqlString
        Get
            Return _jnjual
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("JnJual", "JnJual can't be NULL")
            Else
                _jnjual = Value
            End If
        End Set
    End Property
    Public Property noReg() As SqlTypes.SqlString
        Get
            Return _noreg
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("noReg", "noReg can't be NULL")
            Else
                _noreg = Value
            End If
        End Set
    End Property

    Public Property kdDokter() As SqlTypes.SqlString
        Get
            Return _kddokter
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdDokter", "kdDokter can't be NULL")
            Else
                _kddokter = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Null is refused here, yet a value never set still goes to Insert and Update as SQL NULL
    ''' through the inferred parameter; the same holds for ObatDalam below.
    ''' </summary>
    Public Property AturanPakaiLain() As SqlTypes.SqlString
        Get
            Return _aturanPakaiLain
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("aturanPakaiLain", "Aturan Pakai Lain can't be NULL")
            Else
                _aturanPakaiLain = Value
            End If
        End Set
    End Property
    Public Property ObatDalam() As SqlTypes.SqlBoolean
        Get
            Return _ObatDalam
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("ObatDalam", "Obat Dalam can't be NULL")
            Else
                _ObatDalam = Value
            End If
        End Set
    End Property
#End Region



End Class

End Namespace
