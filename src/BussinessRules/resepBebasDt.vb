' Maps one detail row, keyed by a 15-character noresep plus a GUID counter, between private
' Sql-typed fields and a set of stored procedures. Callers fill the fields through the properties,
' most of which reject Null, then call Insert, Update, Delete or one of the select methods. Each
' method reads the fields it needs at call time, builds a stored-procedure command and returns
' True or a DataTable, or False or Nothing after publishing the exception. Most methods open and
' close the inherited _mainConnection around a single command, so one call must finish before the
' next opens it. Update instead builds its own connection and runs two procedures in one
' transaction, while SelectOne copies a returned row back into the fields.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports System.Text
#End Region

Namespace BussinessRules
''' <summary>
''' The Overrides on Insert, Update, Delete, SelectAll and SelectOne replace base members, so code
''' that holds this object as a BRInteractionBase reaches these versions.
''' </summary>
Public Class resepBebasDt : Inherits BRInteractionBase

    ''' <summary>
    ''' Every field is a System.Data.SqlTypes structure. A field that is never assigned holds that
    ''' type's default, which is Null, and reaches a procedure as a database null. These values are
    ''' the only state the methods share, and each command reads them when it runs, not when the
    ''' property is set.
    ''' </summary>
    Private _jenis As SqlBoolean
    Private _posting As SqlBoolean
    ''' <summary>
    ''' _posting is filled by SelectOne, but neither _posting nor _batal is sent by any command in
    ''' this class.
    ''' </summary>
    Private _batal As SqlBoolean
    Private _jamin As SqlBoolean
    Private _racikan As SqlBoolean
    Private _cito As SqlBoolean
    Private _kemas As SqlString
    Private _kemasO As SqlString
    Private _kduangr As SqlString
    Private _satresep As SqlString
    Private _aturan As SqlString
    Private _kdlokasi As SqlString
    Private _kdbarang As SqlString
    ''' <summary>
    ''' _nmbarang is held only for callers: no command sends it, and SelectOne does not fill it.
    ''' </summary>
    Private _nmbarang As SqlString
    ''' <summary>
    ''' _noresep is sent by every command except SelectAll. Together with _counter it picks a single
    ''' row for Update, UpdateIkutObat, Delete and SelectOne. Alone, it is the only key for
    ''' DeleteByNoResep, SelectByNoResep, SelectForReturRsp and SelectddlResep.
    ''' </summary>
    Private _noresep As SqlString
    Private _updater As SqlString
    Private _qtysatuan As SqlString
    Private _satobat As SqlString
    Private _jnjual As SqlString
    Private _lupdate As SqlDateTime
    Private _expired As SqlDateTime
    Private _embalace As SqlDouble
    Private _embalaceO As SqlDouble
    Private _uangr As SqlDouble
    Private _qtykemasO As SqlDouble
    Private _hasil As SqlDouble
    Private _qtyresep As SqlDouble
    Private _tipe As SqlDouble
    ''' <summary>
    ''' _retur is stored and returned by the Retur property and is not part of any command here.
    ''' </summary>
    Private _retur As SqlDouble
    Private _selisih As SqlDouble
    Private _hargajual As SqlDouble
    Private _qtyditagih As SqlDouble
    Private _jumlah As SqlDouble
    Private _diskon As SqlDouble
    Private _diskonpc As SqlDouble
    ''' <summary>
    ''' Insert does not send _counter, but Update, UpdateIkutObat, Delete and SelectOne all need it
    ''' as part of the row key. It must therefore be set through Counter before those calls, or they
    ''' send a null key.
    ''' </summary>
    Private _counter As SqlGuid
    Private _ikutobat As SqlGuid
    ''' <summary>
    ''' SqlMoney keeps four decimal places, which matches the Money parameters' scale of 4 in Insert
    ''' and Update.
    ''' </summary>
    Private _hpr As SqlMoney
    Private _hargadsr As SqlMoney
    Private _markup As SqlMoney
    Private _coverage As SqlMoney
    ''' <summary>
    ''' _aturanPakaiLain and _ObatDalam are sent with the two-argument SqlParameter constructor, so
    ''' their SQL type is inferred from the SqlString and SqlBoolean values rather than set
    ''' explicitly. Both of their properties accept Null.
    ''' </summary>
    Private _aturanPakaiLain As SqlString
    Private _ObatDalam As SqlBoolean

    ''' <summary>
    ''' This constructor leaves ConnectionString unset. Update builds its SqlConnection from that
    ''' property, so it must be assigned before Update is called.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the string in the inherited ConnectionString, which Update later reads to open its
    ''' own SqlConnection.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        Me.ConnectionString = strConnectionString
    End Sub

#Region "General Functions"

    ''' <summary>
    ''' Sends every column field except _counter, _posting, _batal, _retur, _nmbarang and _jnjual to
    ''' spfm_ResepBebasDT_Insert over _mainConnection. It returns True once ExecuteNonQuery
    ''' completes. On any exception, including a failed Open, the error is published and the
    ''' function ends without a Return, so Visual Basic yields the Boolean default, False. The
    ''' Finally closes the connection and disposes the command on both paths.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        With cmdToExecute
            .CommandText = "spfm_ResepBebasDT_Insert"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try
                ' Each parameter uses the ten-argument constructor, whose arguments are name, SQL
                ' type, size, direction, isNullable, precision, scale, source column, row version
                ' and value. The Char sizes set the fixed length declared for each string, for
                ' example 15 for noresep and 5 for kdlokasi.
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdlokasi))
                .Parameters.Add(New SqlParameter("@bjenis", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jenis))
                .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
                .Parameters.Add(New SqlParameter("@ftipe", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tipe))
                .Parameters.Add(New SqlParameter("@sqtysatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtysatuan))
                .Parameters.Add(New SqlParameter("@ssatobat", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _satobat))
                .Parameters.Add(New SqlParameter("@fqtyresep", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtyresep))
                .Parameters.Add(New SqlParameter("@ssatresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _satresep))
                .Parameters.Add(New SqlParameter("@fhasil", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _hasil))
                .Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _diskonpc))
                .Parameters.Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _hargajual))
                .Parameters.Add(New SqlParameter("@fselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _selisih))
                ' @daexpired is the only parameter built with isNullable True, matching the
                ' Expired setter, which accepts Null. That flag is descriptive metadata, so a Null
                ' in any other field is still sent as a database null.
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
                ' IkutObat accepts Null, so this parameter can carry a database null when no value
                ' was set.
                .Parameters.Add(New SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ikutobat))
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
                ' With CommandType.StoredProcedure, SqlClient binds parameters by name, so adding
                ' these two last does not depend on their position in the procedure's signature.
                .Parameters.Add(New SqlParameter("@aturanPakaiLain", _aturanPakaiLain))
                .Parameters.Add(New SqlParameter("@ObatDalam", _ObatDalam))
                ' The connection is opened only after all parameters are built, so an error while
                ' building them reaches the Catch and Finally before anything has been opened.
                _mainConnection.Open()
                .ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ' The exception is published and not rethrown, so callers learn of a failure only
                ' through the False result.
                ExceptionManager.Publish(ex)
            Finally
                ' Close on a connection that never opened does not throw, so this Finally also
                ' completes when Open itself failed.
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Overwrites the row keyed by noresep and counter with the current fields. When Jenis is True,
    ''' it also runs spfm_ResepBebasDT_UpdateQtyRObat with the same noresep, counter and quantity.
    ''' Both commands share one new SqlConnection built from ConnectionString and one transaction,
    ''' so either both take effect or, after any exception, both are rolled back. It returns True
    ''' after Commit, or False after the error is published.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim myConn As New SqlConnection(ConnectionString)
        Dim strSQL As New StringBuilder

        ' The StringBuilder only holds the second procedure's name, which is read later as that
        ' command's CommandText.
        strSQL.Append("spfm_ResepBebasDT_UpdateQtyRObat")

        Dim cmdToExecute = New SqlCommand

        ' The connection is opened before the Try. If Open fails, the exception goes to the caller
        ' unpublished and the Finally below does not run.
        myConn.Open()
        Dim myTran As SqlTransaction
        Dim cmdToExecute2 As SqlCommand
        Try
            ' SqlClient requires every command on a connection with an open transaction to carry
            ' that transaction, which is why both commands assign .Transaction.
            myTran = myConn.BeginTransaction()

            With cmdToExecute
                .CommandText = "spfm_ResepBebasDT_Update"
                .CommandType = CommandType.StoredProcedure
                .Connection = myConn
                .Transaction = myTran
            End With

            ' This is the same parameter set as Insert plus @guidcounter, which together with
            ' @snoresep names the row to overwrite.
            cmdToExecute.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
            cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdlokasi))
            cmdToExecute.Parameters.Add(New SqlParameter("@bjenis", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jenis))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
            cmdToExecute.Parameters.Add(New SqlParameter("@ftipe", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tipe))
            cmdToExecute.Parameters.Add(New SqlParameter("@sqtysatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtysatuan))
            cmdToExecute.Parameters.Add(New SqlParameter("@ssatobat", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _satobat))
            cmdToExecute.Parameters.Add(New SqlParameter("@fqtyresep", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtyresep))
            cmdToExecute.Parameters.Add(New SqlParameter("@ssatresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _satresep))
            cmdToExecute.Parameters.Add(New SqlParameter("@fhasil", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _hasil))
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _diskonpc))
            cmdToExecute.Parameters.Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _hargajual))
            cmdToExecute.Parameters.Add(New SqlParameter("@fselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _selisih))
            cmdToExecute.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _expired))
            cmdToExecute.Parameters.Add(New SqlParameter("@saturan", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _aturan))
            cmdToExecute.Parameters.Add(New SqlParameter("@bracikan", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _racikan))
            cmdToExecute.Parameters.Add(New SqlParameter("@bjamin", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jamin))
            cmdToExecute.Parameters.Add(New SqlParameter("@fembalace", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _embalace))
            cmdToExecute.Parameters.Add(New SqlParameter("@fembalaceO", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _embalaceO))
            cmdToExecute.Parameters.Add(New SqlParameter("@skemas", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kemas))
            cmdToExecute.Parameters.Add(New SqlParameter("@fqtykemasO", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtykemasO))
            cmdToExecute.Parameters.Add(New SqlParameter("@skemasO", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kemasO))
            cmdToExecute.Parameters.Add(New SqlParameter("@fqtyditagih", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _qtyditagih))
            cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate))
            cmdToExecute.Parameters.Add(New SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ikutobat))
            cmdToExecute.Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _hpr))
            cmdToExecute.Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _hargadsr))
            cmdToExecute.Parameters.Add(New SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _markup))
            cmdToExecute.Parameters.Add(New SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _coverage))
            cmdToExecute.Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jumlah))
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _diskon))
            cmdToExecute.Parameters.Add(New SqlParameter("@skduangr", SqlDbType.Char, 2, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kduangr))
            cmdToExecute.Parameters.Add(New SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _uangr))
            cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            cmdToExecute.Parameters.Add(New SqlParameter("@bcito", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _cito))
            cmdToExecute.Parameters.Add(New SqlParameter("@aturanPakaiLain", _aturanPakaiLain))
            cmdToExecute.Parameters.Add(New SqlParameter("@ObatDalam", _ObatDalam))
            ' If this call throws, the second command never runs and the Catch rolls back the
            ' transaction.
            cmdToExecute.ExecuteNonQuery()

            ' _jenis is a SqlBoolean, so the comparison yields a SqlBoolean that If treats as true
            ' only when it is True. The Jenis setter rejects Null, but a field that was never set
            ' or loaded is still Null, and in that case this branch is skipped.
            If _jenis = True Then

                cmdToExecute2 = New SqlCommand

                With cmdToExecute2
                    .CommandText = strSQL.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = myConn
                    .Transaction = myTran
                End With

                With cmdToExecute2.Parameters
                    ' AddWithValue infers each SQL type from its Sql-typed value. Here @IDObat
                    ' receives _counter, the row's own key, while the standalone UpdateQtyRObat
                    ' sends _ikutobat for the same parameter. For example, with Counter g and
                    ' Qtyresep 3, this call passes g and 3.
                    .AddWithValue("@noresep", _noresep)
                    .AddWithValue("@IDObat", _counter)
                    .AddWithValue("@qtyResep", _qtyresep)
                End With
                cmdToExecute2.ExecuteNonQuery()
            End If

            ' Commit runs only after both commands succeed, and Return True follows it, so a True
            ' result means the transaction was committed.
            myTran.Commit()

            Return True
        Catch ex As Exception
            ' Rolling back undoes the first update as well when the second procedure fails, so the
            ' two changes are never left half applied.
            myTran.Rollback()
            ExceptionManager.Publish(ex)
        Finally
            ' The State check guards Close, and Dispose releases the connection this method
            ' created. Setting the local to Nothing has no effect outside the method.
            If Not myConn Is Nothing Then
                If myConn.State = ConnectionState.Open Then
                    myConn.Close()
                End If
                myConn.Dispose()
                myConn = Nothing
            End If

        End Try
    End Function
    ''' <summary>
    ''' Passes only noresep, counter and ikutobat to spfm_ResepBebasDT_UpdateIkutObat, so unlike
    ''' Update no other field is sent for the row named by noresep and counter. It uses
    ''' _mainConnection without a transaction and returns True, or False after publishing the error.
    ''' </summary>
    Public Function UpdateIkutObat() As Boolean
        Dim oCmd As New SqlCommand

        With oCmd
            .CommandText = "spfm_ResepBebasDT_UpdateIkutObat"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try

                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
                .Parameters.Add(New SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ikutobat))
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
    ''' Passes noresep and counter to spfm_ResepBebasDT_Delete to target one row, so both must be
    ''' set first. A Counter that was never set goes out as a database null. The method follows the
    ''' same open, execute, publish-and-return-False and close pattern as Insert.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim oCmd As New SqlCommand

        With oCmd
            .CommandText = "spfm_ResepBebasDT_Delete"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try

                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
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

    ''DeleteByNoResep
    Public Function DeleteByNoResep() As Boolean
        ' Sends noresep alone to spfm_ResepBebasDT_DeleteByNoResep. Unlike Delete, it cannot name
        ' a single row: only noresep decides what the procedure acts on.
        Dim oCmd As New SqlCommand

        With oCmd
            .CommandText = "spfm_ResepBebasDT_DeleteByNoResep"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try

                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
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

    ''SelectByNoResep
    Public Function SelectByNoResep() As DataTable
        ' Fills a table named fm_dtbebas from spfm_ResepBebasDT_SelectByNoResep for the current
        ' noresep. It returns the filled table, which may have zero rows, or Nothing after a
        ' published error, because Nothing is the DataTable default of a function that ends
        ' without a Return.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim strTableName As New DataTable("fm_dtbebas")
        Dim adapter As SqlDataAdapter

        With cmdToExecute
            .CommandText = "spfm_ResepBebasDT_SelectByNoResep"
            .CommandType = CommandType.StoredProcedure
            ' The adapter is built before Connection is assigned, but it holds this same command
            ' object, so the later connection and parameter still apply when Fill runs.
            adapter = New SqlDataAdapter(cmdToExecute)
            .Connection = _mainConnection
            Try
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                ' Fill leaves an already open connection open, so this explicit Open is matched by
                ' the Close in the Finally rather than by the adapter.
                _mainConnection.Open()
                adapter.Fill(strTableName)

                Return strTableName
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                adapter.Dispose()
            End Try
        End With
    End Function

    ''SelectForReturRsp
    Public Function SelectForReturRsp() As DataTable
        ' Calls spfm_ReturBebas_SelectResep with noresep and jnjual. JnJual must be set first, or
        ' a database null is sent for @sjnjual. It returns a table that may be empty, or Nothing
        ' after a published error.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim dtb As New DataTable("fm_dtbebas")
        Dim adapter As SqlDataAdapter

        With cmdToExecute
            .CommandText = "spfm_ReturBebas_SelectResep"
            .CommandType = CommandType.StoredProcedure
            adapter = New SqlDataAdapter(cmdToExecute)
            .Connection = _mainConnection
            Try
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                .Parameters.Add(New SqlParameter("@sjnjual", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jnjual))
                _mainConnection.Open()
                adapter.Fill(dtb)

                Return dtb
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                adapter.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Takes no parameters, so the result does not depend on any field. It returns the procedure's
    ''' rows in a table named fm_dtbebas, or Nothing after a published error.
    ''' </summary>
    Public Overloads Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim strTableName As New DataTable("fm_dtbebas")
        Dim adapter As SqlDataAdapter

        With cmdToExecute
            .CommandText = "spfm_ResepBebasDT_SelectAll"
            .CommandType = CommandType.StoredProcedure
            adapter = New SqlDataAdapter(cmdToExecute)
            .Connection = _mainConnection
            Try
                _mainConnection.Open()
                adapter.Fill(strTableName)

                Return strTableName
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                adapter.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Loads the row of the current Noresep and Counter into the fields. Returns the table, empty
    ''' when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Both key fields are read when this call is made, so Noresep and Counter must be set
        ' beforehand. A Null Counter sends a null key.
        Dim table As DataTable = ExecuteTable("spfm_ResepBebasDT_SelectOne", _
            New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep), _
            New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
        ' The table is checked both for Nothing and for having rows, so a missing row or a failed
        ' call leaves every field untouched.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each column is copied only when it is not DBNull. A DBNull column leaves the
                ' field holding its earlier value instead of making it Null, so an instance reused
                ' for another row can keep stale values. Each CStr, CDbl, CBool, CDate or CDec
                ' result converts implicitly to the field's Sql type.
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
                ' CType to Guid expects the column to hold a uniqueidentifier, and the resulting
                ' Guid then converts to SqlGuid.
                If Not IsDBNull(.Item("ikutobat")) Then _ikutobat = CType(.Item("ikutobat"), Guid)
                ' CDec yields a Decimal that becomes SqlMoney. For example, an hpr value of
                ' 12500.5 is stored as SqlMoney 12500.5000.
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
                ' counter and noresep are copied back as well, so after the call the key fields
                ' match what the loaded row holds.
                If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
            End With
        End If
        ' The table is returned unchanged, so callers can still read columns that are not mapped
        ' to any field.
        Return table
    End Function

    ''' <summary>
    ''' Runs spfm_ResepBebas_ddlRacikan with noresep and returns its rows in a table named
    ''' fm_dtbebas. It follows the same fill, publish and close pattern as SelectByNoResep.
    ''' </summary>
    Public Function SelectddlResep() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim strTableName As New DataTable("fm_dtbebas")
        Dim adapter As SqlDataAdapter

        With cmdToExecute
            .CommandText = "spfm_ResepBebas_ddlRacikan"
            .CommandType = CommandType.StoredProcedure
            adapter = New SqlDataAdapter(cmdToExecute)
            .Connection = _mainConnection
            Try
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
                _mainConnection.Open()
                adapter.Fill(strTableName)

                Return strTableName
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                adapter.Dispose()
            End Try
        End With
    End Function
    Public Function UpdateQtyRObat() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        With cmdToExecute
            .CommandText = "spfm_ResepBebasDT_UpdateQtyRObat"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try
                With .Parameters
                    .AddWithValue("@noresep", _noresep)
                    .AddWithValue("@IDObat", _ikutobat)
                    .AddWithValue("@qtyResep", _qtyresep)
                End With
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
    ''' Combines three fields (noresep, ikutobat and qtyresep) with the caller's kdgudang and
    ''' kdlokasi strings, and returns the rows of spfm_checkStockDetailObatBebas in a table named
    ''' fm_dtresep. The kdlokasi argument is sent instead of the _kdlokasi field, so the two can
    ''' differ. After a published error the result is Nothing.
    ''' </summary>
    Public Function CheckStockForDetailObatR(ByVal kdgudang As String, ByVal kdlokasi As String) As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim strTableName As New DataTable("fm_dtresep")
        Dim adapter As SqlDataAdapter

        With cmdToExecute
            .CommandText = "spfm_checkStockDetailObatBebas"
            .CommandType = CommandType.StoredProcedure
            adapter = New SqlDataAdapter(cmdToExecute)
            .Connection = _mainConnection
            Try
                With .Parameters
                    ' AddWithValue infers types from the values: the Sql-typed fields keep their
                    ' SQL types, while the two String arguments go out as NVarChar.
                    .AddWithValue("@NoResep", _noresep)
                    .AddWithValue("@idObat", _ikutobat)
                    .AddWithValue("@qtyResep", _qtyresep)
                    .AddWithValue("@kdGudang", kdgudang)
                    .AddWithValue("@kdLokasi", kdlokasi)
                End With
                _mainConnection.Open()
                adapter.Fill(strTableName)

                Return strTableName
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                adapter.Dispose()
            End Try
        End With
    End Function
#End Region

#Region "Field"

#End Region

#Region "Properties"
    ''' <summary>
    ''' Rejects Null with an ArgumentOutOfRangeException, as most setters in this class do. That
    ''' exception reaches the caller directly, unlike command errors, which are published.
    ''' </summary>
    Public Property Noresep() As SqlString
        Get
            Return _noresep
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Noresep", "Noresep can't be NULL")
            Else
                _noresep = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Counter and IkutObat accept Null, which lets a caller clear them. A Null Counter makes
    ''' Update, UpdateIkutObat, Delete and SelectOne send a null key.
    ''' </summary>
    Public Property Counter() As SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlGuid)
            _counter = Value
        End Set
    End Property
    Public Property IkutObat() As SqlGuid
        Get
            Return _ikutobat
        End Get
        Set(ByVal Value As SqlGuid)
            _ikutobat = Value
        End Set
    End Property
    Public Property Kdlokasi() As SqlString
        Get
            Return _kdlokasi
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdlokasi", "Kdlokasi can't be NULL")
            Else
                _kdlokasi = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting Jenis to True makes Update also run the quantity procedure inside the same
    ''' transaction, while False leaves Update with the single row update.
    ''' </summary>
    Public Property Jenis() As SqlBoolean
        Get
            Return _jenis
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jenis", "Jenis can't be NULL")
            Else
                _jenis = Value
            End If
        End Set
    End Property
    Public Property Kdbarang() As SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
            Else
                _kdbarang = Value
            End If
        End Set
    End Property
    Public Property Nmbarang() As SqlString
        Get
            Return _nmbarang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nmbarang", "Nmbarang can't be NULL")
            Else
                _nmbarang = Value
            End If
        End Set
    End Property
    Public Property Tipe() As SqlDouble
        Get
            Return _tipe
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tipe", "Tipe can't be NULL")
            Else
                _tipe = Value
            End If
        End Set
    End Property
    Public Property Qtysatuan() As SqlString
        Get
            Return _qtysatuan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Qtysatuan", "Qtysatuan can't be NULL")
            Else
                _qtysatuan = Value
            End If
        End Set
    End Property
    Public Property Satobat() As SqlString
        Get
            Return _satobat
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Satobat", "Satobat can't be NULL")
            Else
                _satobat = Value
            End If
        End Set
    End Property
    Public Property Qtyresep() As SqlDouble
        Get
            Return _qtyresep
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Qtyresep", "Qtyresep can't be NULL")
            Else
                _qtyresep = Value
            End If
        End Set
    End Property
    Public Property Satresep() As SqlString
        Get
            Return _satresep
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Satresep", "Satresep can't be NULL")
            Else
                _satresep = Value
            End If
        End Set
    End Property
    Public Property Hasil() As SqlDouble
        Get
            Return _hasil
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Hasil", "Hasil can't be NULL")
            Else
                _hasil = Value
            End If
        End Set
    End Property
    Public Property DiskonPc() As SqlDouble
        Get
            Return _diskonpc
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DiskonPc", "DiskonPc can't be NULL")
            Else
                _diskonpc = Value
            End If
        End Set
    End Property
    Public Property Hargajual() As SqlDouble
        Get
            Return _hargajual
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Hargajual", "Hargajual can't be NULL")
            Else
                _hargajual = Value
            End If
        End Set
    End Property
    Public Property Selisih() As SqlDouble
        Get
            Return _selisih
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Selisih", "Selisih can't be NULL")
            Else
                _selisih = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Expired is one of the setters without a Null check, so a caller can clear the expiry and
    ''' Insert or Update will then send a database null.
    ''' </summary>
    Public Property Expired() As SqlDateTime
        Get
            Return _expired
        End Get
        Set(ByVal Value As SqlDateTime)
            _expired = Value
        End Set
    End Property
    Public Property Aturan() As SqlString
        Get
            Return _aturan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Aturan", "Aturan can't be NULL")
            Else
                _aturan = Value
            End If
        End Set
    End Property
    Public Property Racikan() As SqlBoolean
        Get
            Return _racikan
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Racikan", "Racikan can't be NULL")
            Else
                _racikan = Value
            End If
        End Set
    End Property
    Public Property Retur() As SqlDouble
        Get
            Return _retur
        End Get
        Set(ByVal Value As SqlDouble)
            _retur = Value
        End Set
    End Property
    Public Property Jamin() As SqlBoolean
        Get
            Return _jamin
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("jamin", "jamin can't be NULL")
            Else
                _jamin = Value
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
    Public Property Embalace() As SqlDouble
        Get
            Return _embalace
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Embalace", "Embalace can't be NULL")
            Else
                _embalace = Value
            End If
        End Set
    End Property
    Public Property EmbalaceO() As SqlDouble
        Get
            Return _embalaceO
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("EmbalaceO", "EmbalaceO can't be NULL")
            Else
                _embalaceO = Value
            End If
        End Set
    End Property
    Public Property Batal() As SqlBoolean
        Get
            Return _batal
        End Get
        Set(ByVal Value As SqlBoolean)
            _batal = Value
        End Set
    End Property
    Public Property Kemas() As SqlString
        Get
            Return _kemas
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kemas", "Kemas can't be NULL")
            Else
                _kemas = Value
            End If
        End Set
    End Property
    Public Property QtyKemasO() As SqlDouble
        Get
            Return _qtykemasO
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtyKemasO", "QtyKemasO can't be NULL")
            Else
                _qtykemasO = Value
            End If
        End Set
    End Property
    Public Property KemasO() As SqlString
        Get
            Return _kemasO
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KemasO", "KemasO can't be NULL")
            Else
                _kemasO = Value
            End If
        End Set
    End Property
    Public Property QtyDitagih() As SqlDouble
        Get
            Return _qtyditagih
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtyDitagih", "QtyDitagih can't be NULL")
            Else
                _qtyditagih = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Lupdate rejects Null, but nothing in this class stamps the time. The caller must set it
    ''' before Insert or Update, or the never-set field goes out as a database null.
    ''' </summary>
    Public Property Lupdate() As SqlDateTime
        Get
            Return _lupdate
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Lupdate", "Lupdate can't be NULL")
            Else
                _lupdate = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The money properties take SqlMoney, so an assigned Decimal converts implicitly and keeps
    ''' four decimal places.
    ''' </summary>
    Public Property Hpr() As SqlMoney
        Get
            Return _hpr
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Hpr", "Hpr can't be NULL")
            Else
                _hpr = Value
            End If
        End Set
    End Property
    Public Property HargaDsr() As SqlMoney
        Get
            Return _hargadsr
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaDsr", "HargaDsr can't be NULL")
            Else
                _hargadsr = Value
            End If
        End Set
    End Property
    Public Property MarkUp() As SqlMoney
        Get
            Return _markup
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("MarkUp", "MarkUp can't be NULL")
            Else
                _markup = Value
            End If
        End Set
    End Property
    Public Property Coverage() As SqlMoney
        Get
            Return _coverage
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Coverage", "Coverage can't be NULL")
            Else
                _coverage = Value
            End If
        End Set
    End Property
    Public Property Jumlah() As SqlDouble
        Get
            Return _jumlah
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
            Else
                _jumlah = Value
            End If
        End Set
    End Property
    Public Property Diskon() As SqlDouble
        Get
            Return _diskon
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskon", "Diskon can't be NULL")
            Else
                _diskon = Value
            End If
        End Set
    End Property
    Public Property KdUangR() As SqlString
        Get
            Return _kduangr
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdUangR", "KdUangR can't be NULL")
            Else
                _kduangr = Value
            End If
        End Set
    End Property
    Public Property UangR() As SqlDouble
        Get
            Return _uangr
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("UangR", "UangR can't be NULL")
            Else
                _uangr = Value
            End If
        End Set
    End Property
    Public Property Updater() As SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
            Else
                _updater = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cito accepts Null, unlike the Jenis, Racikan and Jamin flags, which also go to Insert and
    ''' Update. ObatDalam is the only other flag sent by those commands without a Null check.
    ''' </summary>
    Public Property Cito() As SqlBoolean
        Get
            Return _cito
        End Get
        Set(ByVal Value As SqlBoolean)
            _cito = Value
        End Set
    End Property
    Public Property JnJual() As SqlString
        Get
            Return _jnjual
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("JnJual", "JnJual can't be NULL")
            Else
                _jnjual = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' AturanPakaiLain has no Null check, so a cleared value goes out as a database null through
    ''' its inferred-type parameter.
    ''' </summary>
    Public Property AturanPakaiLain() As SqlString
        Get
            Return _aturanPakaiLain
        End Get
        Set(ByVal Value As SqlString)
            _aturanPakaiLain = Value
        End Set
    End Property

    ''' <summary>
    ''' ObatDalam accepts Null. SelectOne fills it only when the row's column is not DBNull.
    ''' </summary>
    Public Property ObatDalam() As SqlBoolean
        Get
            Return _ObatDalam
        End Get
        Set(ByVal Value As SqlBoolean)
            _ObatDalam = Value
        End Set
    End Property
#End Region
End Class
End Namespace
