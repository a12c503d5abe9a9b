' Writes reorder distributions (one header plus detail lines) and reads reorder suggestions
' through stored procedures on SQL Server. The select methods take their filters from this class's
' properties, so callers set Kdgudang, Kdlokasi and, per method, kdGudangAsal, kdLokasiAsal,
' YearMonth or DayLength before calling; each select opens and closes the inherited
' _mainConnection itself. The write methods take a caller-built DataTable and open their own
' connection from ConnectionString. Each write runs all of its steps inside one SqlTransaction:
' either a header through spfm_ReorderDistribusiHD_Insert followed by one
' spfm_ReorderDistribusiDT_Insert per row, or a delete followed by per-row inserts into the temp
' ROD table. After a write, NewDistribusiNumber and Exception report the number used and the last
' captured failure.
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common.BusinessRuleLayer
Imports DRAVANIX.Common
Imports DRAVANIX.Common.Utils
Imports DRAVANIX.BussinessRules

Namespace BussinessRules
''' <summary>
''' Holds filter values for the reorder queries and the outcome of the last write. The filter fields
''' persist between calls, so a value set for one select method is still sent by any later method
''' that uses it.
''' </summary>
Public Class reorderDistribusi
    Inherits BRInteractionBase
    Private _kdGudang As SqlString
    Private _yearmonth As SqlString
    Private _kdLokasi As SqlString
    ''' <summary>
    ''' Last exception caught by Insert or Update_tblTempROD; nothing clears it on success, so it
    ''' can describe an earlier call.
    ''' </summary>
    Private _Ex As Exception
    ''' <summary>
    ''' Set by Insert and InsertFromKontrol before the header is executed, so it keeps the attempted
    ''' number even when the transaction later rolls back.
    ''' </summary>
    Private _NewDistribusiNumber As String
    ''' <summary>
    ''' Sent only by SelectByKdGudangKdLokasiDinamis; as an Integer it is 0 until set, never a
    ''' database null.
    ''' </summary>
    Private _daylength As Integer
    ''' <summary>
    ''' The Asal pair is used only by SelectByKdGudangKdLokasi2.
    ''' </summary>
    Private _kdGudangAsal As SqlString
    Private _kdLokasiAsal As SqlString

    ''' <summary>
    ''' Does not assign ConnectionString; the write methods build their connection from it, so it
    ''' must be set before they are called.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Stores the connection string that Insert, Update_tblTempROD and InsertFromKontrol open their
    ''' own connections with.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Writes one distribution header and one reorder line per row of detilRow in a single
    ''' transaction, and returns True only after the commit. On any exception inside the Try it
    ''' rolls back the header and every line, stores the error in _Ex and returns False. Each row
    ''' must carry kodeBrg, satuankc, faktor and qtyPesan. gudangId/lokasiId fill the header's first
    ''' pair and gudangId2/lokasiId2 fill its second pair.
    ''' </summary>
    Public Function Insert(ByVal detilRow As DataTable, ByVal tglTrans As DateTime, ByVal updater As String, ByVal gudangId As String, ByVal lokasiId As String, ByVal gudangId2 As String, ByVal lokasiId2 As String) As Boolean
        ' A null or empty table returns False before any connection opens, and in that case the
        ' table is not disposed.
        If detilRow Is Nothing Then
            Return False
        End If

        If detilRow.Rows.Count = 0 Then
            Return False
        End If

        Dim cmd As SqlCommand
        Dim MyCon As New SqlConnection(ConnectionString)
        Dim MyDa As SqlDataAdapter
        'strSQL meaning strSQLHead
        Dim strSQL As New StringBuilder
        strSQL.Append("" _
                    & "spfm_ReorderDistribusiHD_Insert" _
                    & "")

        'strSQLDt meaning strSQLDetail
        Dim strSQLDt As New StringBuilder
        strSQLDt.Append("" _
                       & "spfm_ReorderDistribusiDT_Insert" _
                       & "")

        ' Opened outside the Try, so a failure to connect propagates to the caller instead of
        ' producing a False return.
        MyCon.Open()
        Dim updateTransHD As SqlTransaction

        Try
            updateTransHD = MyCon.BeginTransaction
            cmd = New SqlCommand
            ' The number comes from DistribusiHd's default member, which is given the current
            ' clock time rather than tglTrans; InsertFromKontrol passes tglTrans instead.
            Dim nodistribusi As SqlString = (New DistribusiHd())(DateTime.Now)
            With cmd
                ' The header type comes from the tpdistrod setting of the current application; in
                ' InsertFromKontrol the caller supplies it.
                Dim tipe As New SqlString(DRAVANIX.Common.Methods.GetSettingParameter("tpdistrod", DRAVANIX.Common.HisConfiguration.AppId))
                Dim keterangan As New SqlString(String.Empty)
                Dim sqlGudangId As New SqlString(gudangId)
                Dim sqlLokasiId As New SqlString(lokasiId)
                Dim sqlGudangId2 As New SqlString(gudangId2)
                Dim sqlLokasiId2 As New SqlString(lokasiId2)
                Dim updater1 As New SqlString(updater)
                Dim tgldistribusi As New SqlDateTime(tglTrans)
                Dim lupdate1 As New SqlDateTime(DateTime.Now)
                Dim posting As New SqlBoolean(False)
                ' The PPN rate here is HisConfiguration.SetVar_PPn, whereas InsertFromKontrol
                ' reads the ppn setting; a non-numeric value makes CDbl throw before the header
                ' executes, so the rollback leaves nothing written.
                Dim ppn As New SqlDouble(CDbl(DRAVANIX.Common.HisConfiguration.SetVar_PPn))
                Dim newNumber As SqlString = nodistribusi
                ' The number the header and lines are saved under is what NewDistribusiNumber
                ' reports after the call.
                _NewDistribusiNumber = newNumber.Value

                .CommandText = strSQL.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = MyCon
                .Transaction = updateTransHD
                With .Parameters
                    ' The same nodistribusi value is reused unchanged by every detail line below,
                    ' which is what ties those lines to this header.
                    .Add(New SqlParameter("@nodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, nodistribusi))
                    .Add(New SqlParameter("@tgldistribusi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tgldistribusi))
                    .Add(New SqlParameter("@tipe", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, tipe))
                    .Add(New SqlParameter("@keterangan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, keterangan))
                    .Add(New SqlParameter("@gudangid", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, sqlGudangId))
                    .Add(New SqlParameter("@lokasiid", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, sqlLokasiId))
                    .Add(New SqlParameter("@gudangid2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, sqlGudangId2))
                    .Add(New SqlParameter("@lokasiid2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, sqlLokasiId2))
                    .Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, posting))
                    .Add(New SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, lupdate1))
                    .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, updater1))
                    .Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, ppn))
                End With
                ' The header is executed first; the detail procedure then runs with the same
                ' number on the same transaction.
                .ExecuteNonQuery()
            End With

            ' A fresh command is created for each row so that its parameter collection holds
            ' exactly one set of parameters.
            For i As Integer = 0 To detilRow.Rows.Count - 1
                Dim cmd2 As New SqlCommand
                With cmd2
                    .CommandText = strSQLDt.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = MyCon
                    .Transaction = updateTransHD
                    ' CType throws on a missing column, on DBNull or on non-numeric text; that
                    ' aborts the whole batch through the Catch and also rolls back the rows
                    ' already sent.
                    Dim kdbarang As New SqlString(CType(detilRow.Rows(i).Item("kodeBrg"), String))
                    Dim satuankc As New SqlString(CType(detilRow.Rows(i).Item("satuankc"), String))
                    Dim faktor As New SqlDouble(CType(detilRow.Rows(i).Item("faktor"), Double))
                    Dim Oitem As New inventoryItem()
                    Oitem.KdBarang = kdbarang
                    Dim dt As DataTable = Oitem.SelectOne(DRAVANIXRecStatus.CurrentRecord)
                    Oitem.Dispose()
                    Oitem = Nothing
                    ' @qty and @qtyminta are both filled from qtyPesan, so the two values are
                    ' always equal here; for example, qtyPesan 12 sends 12 to both.
                    Dim qty As New SqlDouble(CType(detilRow.Rows(i).Item("qtyPesan"), Double))
                    Dim qtyMinta As New SqlDouble(CType(detilRow.Rows(i).Item("qtyPesan"), Double))
                    Dim expired As New SqlString(String.Empty)
                    ' Sent as True here; InsertFromKontrol sends False for the same parameter.
                    Dim reOrder As New SqlBoolean(True)

                    With .Parameters
                        .Add(New SqlParameter("@nodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, nodistribusi))
                        .Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdbarang))
                        .Add(New SqlParameter("@qty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, qty))
                        .Add(New SqlParameter("@qtyminta", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, qtyMinta))
                        .Add(New SqlParameter("@faktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, faktor))
                        .Add(New SqlParameter("@satuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, satuankc))
                        .Add(New SqlParameter("@expired", SqlDbType.Char, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, expired))
                        .Add(New SqlParameter("@reorder", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, reOrder))
                    End With
                    .ExecuteNonQuery()
                End With
            Next i
            ' The commit happens only after every row succeeds. With 50 rows and a bad 30th row,
            ' neither the header nor any line survives.
            updateTransHD.Commit()
            Return True

        Catch ex As Exception
            updateTransHD.Rollback()
            ' Only the exception is kept; callers read it through the Exception property after a
            ' False return.
            _Ex = ex
            Return False
        Finally
            ' The caller's DataTable is disposed on both success and failure, so callers should
            ' treat it as consumed. Setting the parameter to Nothing clears only this method's
            ' ByVal copy of the reference.
            If Not detilRow Is Nothing Then
                detilRow.Dispose()
            End If
            detilRow = Nothing

            If Not MyCon Is Nothing Then
                If MyCon.State = ConnectionState.Open Then MyCon.Close()
            End If
            MyCon.Dispose()
            MyCon = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs spfm_reOrderDistribusi with the Kdgudang and Kdlokasi values and returns the result in
    ''' a table named fm_reorderDistribusi. On an exception the error is published and no Return is
    ''' reached, so the function returns Nothing, and callers must check for it. If _mainConnection
    ''' is already open, Open throws, the call returns Nothing, and Finally closes the connection
    ''' anyway.
    ''' </summary>
    Public Function SelectByKdGudangKdLokasi() As DataTable
        Dim MyComm As New SqlCommand()
        Dim SP As String = "spfm_reOrderDistribusi"
        MyComm.CommandText = SP
        MyComm.CommandType = CommandType.StoredProcedure
        Dim MyTable As DataTable = New DataTable("fm_reorderDistribusi")
        ' The adapter executes the command only when Fill runs, so the parameters added after this
        ' line still apply.
        Dim MyDA As New SqlDataAdapter(MyComm)
        MyComm.Connection = _mainConnection
        Try
            MyComm.Parameters.Add(New SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
            MyComm.Parameters.Add(New SqlParameter("@kdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
            _mainConnection.Open()
            MyDA.Fill(MyTable)
            Return MyTable
        Catch ex As Exception
            'Bila ada error, lempar pesan error
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            MyComm.Dispose()
            MyDA.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pattern as SelectByKdGudangKdLokasi, but calls spfm_ReOrderDistribusi2 and
    ''' sends the kdGudangAsal/kdLokasiAsal pair ahead of the Kdgudang/Kdlokasi pair. All four
    ''' properties should be set first.
    ''' </summary>
    Public Function SelectByKdGudangKdLokasi2() As DataTable
        Dim MyComm As New SqlCommand()
        Dim SP As String = "spfm_ReOrderDistribusi2"
        MyComm.CommandText = SP
        MyComm.CommandType = CommandType.StoredProcedure
        Dim MyTable As DataTable = New DataTable("fm_reorderDistribusi")
        Dim MyDA As New SqlDataAdapter(MyComm)
        MyComm.Connection = _mainConnection
        Try
            MyComm.Parameters.Add(New SqlParameter("@kdGudangAsal", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudangAsal))
            MyComm.Parameters.Add(New SqlParameter("@kdLokasiAsal", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasiAsal))
            MyComm.Parameters.Add(New SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
            MyComm.Parameters.Add(New SqlParameter("@kdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
            _mainConnection.Open()
            MyDA.Fill(MyTable)
            Return MyTable
        Catch ex As Exception
            'Bila ada error, lempar pesan error
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            MyComm.Dispose()
            MyDA.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Calls spfm_ReOrderDistribusi_Dinamis with Kdgudang, Kdlokasi, YearMonth and DayLength, all
    ''' taken from the current property values. DayLength goes out as 0 if it was never set. As in
    ''' the other selects, a failure is published and the function yields Nothing.
    ''' </summary>
    Public Function SelectByKdGudangKdLokasiDinamis() As DataTable
        Dim MyComm As New SqlCommand()
        Dim SP As String = "spfm_ReOrderDistribusi_Dinamis"
        MyComm.CommandText = SP
        MyComm.CommandType = CommandType.StoredProcedure
        Dim MyTable As DataTable = New DataTable("fm_reorderDistribusi")
        Dim MyDA As New SqlDataAdapter(MyComm)
        MyComm.Connection = _mainConnection
        Try
            MyComm.Parameters.Add(New SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
            MyComm.Parameters.Add(New SqlParameter("@kdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
            MyComm.Parameters.Add(New SqlParameter("@yearmonth", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _yearmonth))
            ' For SqlDbType.Int the size argument of 2 has no effect; the full 32-bit integer is
            ' sent.
            MyComm.Parameters.Add(New SqlParameter("@daylength", SqlDbType.Int, 2, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _daylength))
            _mainConnection.Open()
            MyDA.Fill(MyTable)
            Return MyTable
        Catch ex As Exception
            'Bila ada error, lempar pesan error
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            MyComm.Dispose()
            MyDA.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Calls spfm_ReOrderDistribusi_MaxMin with Kdgudang, Kdlokasi and YearMonth. DayLength is not
    ''' sent, so a value left over from a Dinamis call has no effect here.
    ''' </summary>
    Public Function SelectByKdGudangKdLokasiMaxMin() As DataTable
        Dim MyComm As New SqlCommand()
        Dim SP As String = "spfm_ReOrderDistribusi_MaxMin"
        MyComm.CommandText = SP
        MyComm.CommandType = CommandType.StoredProcedure
        Dim MyTable As DataTable = New DataTable("fm_reorderDistribusi")
        Dim MyDA As New SqlDataAdapter(MyComm)
        MyComm.Connection = _mainConnection
        Try
            MyComm.Parameters.Add(New SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
            MyComm.Parameters.Add(New SqlParameter("@kdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
            MyComm.Parameters.Add(New SqlParameter("@yearmonth", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _yearmonth))
            _mainConnection.Open()
            MyDA.Fill(MyTable)
            Return MyTable
        Catch ex As Exception
            'Bila ada error, lempar pesan error
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            MyComm.Dispose()
            MyDA.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Refreshes the temp ROD data in one transaction: it runs spfm_tblTempROD_Delete once, then
    ''' spfm_tblTempROD_Insert once per row. If any row fails, the delete is rolled back together
    ''' with the inserts. Each row must carry kdbarang, nmbarang, satuan, rodmin, rodmax, rata2,
    ''' stoknow, rod and pesan. The four gudang/lokasi arguments are repeated on every inserted row.
    ''' </summary>
    Public Function Update_tblTempROD(ByVal detilRow As DataTable, ByVal gudangId As String, ByVal lokasiId As String, ByVal gudangId2 As String, ByVal lokasiId2 As String) As Boolean
        If detilRow Is Nothing Then
            Return False
        End If

        If detilRow.Rows.Count = 0 Then
            Return False
        End If

        Dim MyCon As New SqlConnection(ConnectionString)
        Dim MyDa As SqlDataAdapter
        'strSQL meaning strSQLHead
        Dim strSQL As New StringBuilder
        strSQL.Append("" _
                    & "spfm_tblTempROD_Delete" _
                    & "")

        'strSQLDt meaning strSQLDetail
        Dim strSQLDt As New StringBuilder
        strSQLDt.Append("" _
                       & "spfm_tblTempROD_Insert" _
                       & "")

        MyCon.Open()
        Dim updateTransHD As SqlTransaction

        Try
            updateTransHD = MyCon.BeginTransaction
            Dim cmd1 As New SqlCommand
            With cmd1
                .CommandText = strSQL.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = MyCon
                .Transaction = updateTransHD
                ' The delete takes no parameters, so what it affects does not depend on the gudang
                ' or lokasi arguments passed in.
                .ExecuteNonQuery()
            End With

            For i As Integer = 0 To detilRow.Rows.Count - 1
                Dim cmd2 As New SqlCommand
                With cmd2
                    .CommandText = strSQLDt.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = MyCon
                    .Transaction = updateTransHD
                    ' A missing column or a DBNull value makes CType throw; that rolls back the
                    ' delete and any earlier inserts, stores the error in _Ex and returns False.
                    Dim kdBarang As New SqlString(CType(detilRow.Rows(i).Item("kdbarang"), String))
                    Dim nmBarang As New SqlString(CType(detilRow.Rows(i).Item("nmbarang"), String))
                    Dim satuan As New SqlString(CType(detilRow.Rows(i).Item("satuan"), String))
                    Dim rodMin As New SqlDouble(CType(detilRow.Rows(i).Item("rodmin"), Double))
                    Dim rodMax As New SqlDouble(CType(detilRow.Rows(i).Item("rodmax"), Double))
                    Dim rata As New SqlDouble(CType(detilRow.Rows(i).Item("rata2"), Double))
                    Dim stokNow As New SqlDouble(CType(detilRow.Rows(i).Item("stoknow"), Double))
                    Dim rod As New SqlDouble(CType(detilRow.Rows(i).Item("rod"), Double))
                    Dim pesan As New SqlDouble(CType(detilRow.Rows(i).Item("pesan"), Double))

                    With .Parameters
                        ' These four are passed as plain Strings rather than SqlString and carry
                        ' the same values on every row.
                        .Add(New SqlParameter("@kdgudangasal", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, gudangId))
                        .Add(New SqlParameter("@kdlokasiasal", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, lokasiId))
                        .Add(New SqlParameter("@kdgudangtujuan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, gudangId2))
                        .Add(New SqlParameter("@kdlokasitujuan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, lokasiId2))
                        .Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdBarang))
                        ' nmbarang goes out as NVarChar(101), the only Unicode parameter in this
                        ' command.
                        .Add(New SqlParameter("@nmbarang", SqlDbType.NVarChar, 101, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, nmBarang))
                        .Add(New SqlParameter("@satuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, satuan))
                        .Add(New SqlParameter("@rodmin", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, rodMin))
                        .Add(New SqlParameter("@rodmax", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, rodMax))
                        .Add(New SqlParameter("@rata2", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, rata))
                        .Add(New SqlParameter("@stoknow", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, stokNow))
                        .Add(New SqlParameter("@rod", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, rod))
                        .Add(New SqlParameter("@pesan", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, pesan))
                    End With
                    .ExecuteNonQuery()
                End With
            Next i
            updateTransHD.Commit()
            Return True

        Catch ex As Exception
            updateTransHD.Rollback()
            _Ex = ex
            Return False
        Finally
            If Not detilRow Is Nothing Then
                detilRow.Dispose()
            End If
            detilRow = Nothing

            If Not MyCon Is Nothing Then
                If MyCon.State = ConnectionState.Open Then MyCon.Close()
            End If
            MyCon.Dispose()
            MyCon = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Like Insert, writes one header and one line per row in a single transaction, with these
    ''' differences. The caller supplies the header type. The number source is given tglTrans. The
    ''' header's second gudang/lokasi pair is read from the first row. Each line's quantities come
    ''' from qtyMinta and qtyKirim. Failures are published through ExceptionManager and return False
    ''' without setting _Ex, so Exception may still show an earlier error.
    ''' </summary>
    Public Function InsertFromKontrol(ByVal detilRow As DataTable, ByVal tglTrans As DateTime, ByVal updater As String, ByVal gudangId As String, ByVal lokasiId As String, ByVal tipe As String) As Boolean
        If detilRow Is Nothing Then
            Return False
        End If

        If detilRow.Rows.Count = 0 Then
            Return False
        End If

        Dim cmd As SqlCommand
        Dim MyCon As New SqlConnection(ConnectionString)
        Dim MyDa As SqlDataAdapter
        'strSQL meaning strSQLHead
        Dim strSQL As New StringBuilder
        strSQL.Append("" _
                    & "spfm_ReorderDistribusiHD_Insert" _
                    & "")

        'strSQLDt meaning strSQLDetail
        Dim strSQLDt As New StringBuilder
        strSQLDt.Append("" _
                       & "spfm_ReorderDistribusiDT_Insert" _
                       & "")

        MyCon.Open()
        Dim updateTransHD As SqlTransaction

        Try
            updateTransHD = MyCon.BeginTransaction
            cmd = New SqlCommand
            ' Unlike Insert, the number source receives tglTrans rather than the current time.
            Dim nodistribusi As SqlString = (New DistribusiHd())(tglTrans)
            With cmd
                Dim tiperuang As New SqlString(tipe)
                Dim keterangan As New SqlString(String.Empty)
                Dim sqlGudangId As New SqlString(gudangId)
                Dim sqlLokasiId As New SqlString(lokasiId)
                ' Only row 0 supplies kdGudang and kdLokasi for the header; values on later rows
                ' are not read, so all rows are taken to share one pair.
                Dim sqlGudangId2 As New SqlString(CType(detilRow.Rows(0).Item("kdGudang"), String))
                Dim sqlLokasiId2 As New SqlString(CType(detilRow.Rows(0).Item("kdLokasi"), String))
                Dim updater1 As New SqlString(updater)
                Dim tgldistribusi As New SqlDateTime(tglTrans)
                Dim lupdate1 As New SqlDateTime(DateTime.Now)
                Dim posting As New SqlBoolean(False)
                Dim objSetVar As New SetVar()
                ' The PPN rate comes from the ppn setting; a non-numeric value makes CDbl throw
                ' inside the Try, so nothing is written.
                Dim ppn As New SqlDouble(CDbl(DRAVANIX.Common.Methods.GetSettingParameter("ppn", DRAVANIX.Common.HisConfiguration.AppId)))
                objSetVar = Nothing
                Dim newNumber As SqlString = nodistribusi
                ' Recorded before the header executes, as in Insert, so it survives a rollback.
                _NewDistribusiNumber = newNumber.Value

                .CommandText = strSQL.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = MyCon
                .Transaction = updateTransHD
                With .Parameters
                    .Add(New SqlParameter("@nodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, nodistribusi))
                    .Add(New SqlParameter("@tgldistribusi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tgldistribusi))
                    .Add(New SqlParameter("@tipe", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, tiperuang))
                    .Add(New SqlParameter("@keterangan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, keterangan))
                    .Add(New SqlParameter("@gudangid", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, sqlGudangId))
                    .Add(New SqlParameter("@lokasiid", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, sqlLokasiId))
                    .Add(New SqlParameter("@gudangid2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, sqlGudangId2))
                    .Add(New SqlParameter("@lokasiid2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, sqlLokasiId2))
                    .Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, posting))
                    .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, updater1))
                    .Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, ppn))
                    .Add(New SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, lupdate1))
                End With
                .ExecuteNonQuery()
            End With

            For i As Integer = 0 To detilRow.Rows.Count - 1
                Dim cmd2 As New SqlCommand
                With cmd2
                    .CommandText = strSQLDt.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = MyCon
                    .Transaction = updateTransHD
                    Dim kdbarang As New SqlString(CType(detilRow.Rows(i).Item("kodeBrg"), String))
                    Dim satuankc As New SqlString(CType(detilRow.Rows(i).Item("satuankc"), String))
                    Dim faktor As New SqlDouble(CType(detilRow.Rows(i).Item("faktor"), Double))
                    ' Here @qtyminta and @qty come from separate columns; for qtyMinta 10 and
                    ' qtyKirim 8, the line is sent with 10 and 8.
                    Dim qtyMinta As New SqlDouble(CType(detilRow.Rows(i).Item("qtyMinta"), Double))
                    Dim qtyKirim As New SqlDouble(CType(detilRow.Rows(i).Item("qtyKirim"), Double))
                    Dim expired As New SqlString(String.Empty)
                    ' harga, hargadsr, hargastock and nominta are converted for every row, so
                    ' those columns must exist and be convertible; otherwise the row throws and
                    ' the whole batch rolls back.
                    Dim harga As New SqlMoney(CType(detilRow.Rows(i).Item("harga"), Double))
                    Dim hargadsr As New SqlMoney(CType(detilRow.Rows(i).Item("hargadsr"), Double))
                    Dim hargastock As New SqlMoney(CType(detilRow.Rows(i).Item("hargastock"), Double))
                    Dim nominta As New SqlString(CType(detilRow.Rows(i).Item("nominta"), String))

                    With .Parameters
                        .Add(New SqlParameter("@nodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, nodistribusi))
                        .Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdbarang))
                        .Add(New SqlParameter("@qtyminta", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, qtyMinta))
                        .Add(New SqlParameter("@qty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, qtyKirim))
                        .Add(New SqlParameter("@faktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, faktor))
                        .Add(New SqlParameter("@satuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, satuankc))
                        .Add(New SqlParameter("@expired", SqlDbType.Char, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, expired))
                        ' Passed as a plain Boolean False, unlike Insert, which sends True.
                        .Add(New SqlParameter("@reorder", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, False))
                    End With
                    .ExecuteNonQuery()
                End With
            Next i
            updateTransHD.Commit()
            Return True

        Catch ex As Exception
            updateTransHD.Rollback()
            ' The error goes only to ExceptionManager; _Ex is left as it was.
            DRAVANIX.Common.ExceptionManager.Publish(ex)
            Return False
        Finally
            ' As in Insert, the caller's table is disposed whatever the result.
            If Not detilRow Is Nothing Then
                detilRow.Dispose()
            End If
            detilRow = Nothing

            If Not MyCon Is Nothing Then
                If MyCon.State = ConnectionState.Open Then MyCon.Close()
            End If
            MyCon.Dispose()
            MyCon = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the number from the most recent Insert or InsertFromKontrol call that got past
    ''' number generation, whether or not it committed; it is Nothing before any such call.
    ''' </summary>
    Public ReadOnly Property NewDistribusiNumber() As String
        Get
            Return _NewDistribusiNumber
        End Get
    End Property
    ''' <summary>
    ''' Set only when Insert or Update_tblTempROD fails, and never cleared.
    ''' </summary>
    Public ReadOnly Property Exception As Exception
        Get
            Return _Ex
        End Get
    End Property

    Public Property Kdgudang() As SqlString
        Set(ByVal Value As SqlString)
            _kdGudang = Value
        End Set
        Get
            Return _kdGudang
        End Get
    End Property

    Public Property Kdlokasi() As SqlString
        Set(ByVal Value As SqlString)
            _kdLokasi = Value
        End Set
        Get
            Return _kdLokasi
        End Get
    End Property

    ''' <summary>
    ''' Read only by the Dinamis and MaxMin selects, as a Char(6) parameter.
    ''' </summary>
    Public Property YearMonth() As SqlString
        Set(ByVal Value As SqlString)
            _yearmonth = Value
        End Set
        Get
            Return _yearmonth
        End Get
    End Property

    ''' <summary>
    ''' Read only by SelectByKdGudangKdLokasiDinamis.
    ''' </summary>
    Public Property DayLength() As Integer
        Set(ByVal Value As Integer)
            _daylength = Value
        End Set
        Get
            Return _daylength
        End Get
    End Property

    ''' <summary>
    ''' Read only by SelectByKdGudangKdLokasi2, together with kdLokasiAsal.
    ''' </summary>
    Public Property kdGudangAsal() As SqlString
        Set(ByVal Value As SqlString)
            _kdGudangAsal = Value
        End Set
        Get
            Return _kdGudangAsal
        End Get
    End Property

    Public Property kdLokasiAsal() As SqlString
        Set(ByVal Value As SqlString)
            _kdLokasiAsal = Value
        End Set
        Get
            Return _kdLokasiAsal
        End Get
    End Property

End Class
End Namespace
