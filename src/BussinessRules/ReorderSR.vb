' Reads reorder suggestions for a warehouse and location from stored procedures and saves the
' results in one of two ways: as a store request with a header and one detail per row, or as a
' replacement set of rows in a temporary reorder table. The read methods take their filters from
' the Kdgudang, Kdlokasi and YearMonth properties, so those must be set before calling them. They
' use the shared connection from the base class and open and close it on each call. The two write
' methods open their own connection from ConnectionString and wrap all their commands in one
' transaction. Write failures are kept in the Exception property, while read failures are
' published and give Nothing.
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class ReorderSR
    Inherits BRInteractionBase

    Private _kdGudang As SqlTypes.SqlString
    Private _yearmonth As SqlTypes.SqlString
    Private _kdLokasi As SqlTypes.SqlString
    ''' <summary>
    ''' Holds the last error caught by Insert or Update_tblTempROP, and a later success does not
    ''' clear it, so the Boolean result is the thing to check first.
    ''' </summary>
    Private _Ex As Exception
    ''' <summary>
    ''' Set by Insert before any command runs, so it keeps the generated number even when the
    ''' transaction is rolled back afterwards.
    ''' </summary>
    Private _NewRequestNumber As String
    Private _daylength As Integer

    Sub New()

    End Sub

    ''' <summary>
    ''' Insert and Update_tblTempROP build their own connection from this string, while the read
    ''' methods use the base class connection instead.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Saves one store request: a header through spfm_PermintaanBarangHD_Insert, then one detail
    ''' per table row, all under one transaction so either everything is saved or nothing is.
    ''' Returns True only after the commit. A missing or empty table gives False without touching
    ''' the database, and any failure rolls back, stores the error in Exception and gives False.
    ''' </summary>
    Public Function Insert(ByVal detilRow As DataTable, ByVal tglTrans As DateTime, ByVal updater As String, _
                            ByVal gudangId As String, ByVal lokasiId As String, _
                            ByVal pemakaiId As String, ByVal deskripsiId As String) As Boolean
        If detilRow Is Nothing Then Return False
        If detilRow.Rows.Count = 0 Then Return False
        Dim strSQL As StringBuilder = New StringBuilder
        strSQL.Append("spfm_PermintaanBarangHD_Insert")
        Dim strSQLDT As StringBuilder = New StringBuilder
        strSQLDT.Append("spfm_PermintaanBarangDT_Insert")

        Dim SQLConn As SqlConnection = New SqlConnection(Me.ConnectionString)
        ' The connection is opened before the Try, so a failure to connect reaches the caller
        ' directly instead of being stored in Exception.
        SQLConn.Open()
        Dim sqlTranss As SqlTransaction

        Dim nomorStore As SqlTypes.SqlString
        Dim kdGudang, kdLokasi, kdPemakai, kdDeskripsi, ket As SqlTypes.SqlString
        Dim tglStore As SqlTypes.SqlDateTime
        Dim updateBy As SqlTypes.SqlString
        Try
            sqlTranss = SQLConn.BeginTransaction

            Dim SQLCmdHD As SqlCommand = New SqlCommand
            With SQLCmdHD
                nomorStore = (New PermintaanBarangHD())(DateTime.Now)
                ket = String.Empty
                kdGudang = gudangId
                kdLokasi = lokasiId
                kdPemakai = pemakaiId
                kdDeskripsi = deskripsiId
                updateBy = updater
                tglStore = tglTrans

                ' The request number is taken from the transaction date, and every detail insert
                ' below reuses this same value to tie it to the header.
                nomorStore = (New PermintaanBarangHD())(tglTrans)
                _NewRequestNumber = nomorStore.Value

                .CommandText = strSQL.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = SQLConn
                .Transaction = sqlTranss
                With .Parameters
                    .Add("@nominta", nomorStore)
                    .Add("@tglminta", tglStore)
                    .Add("@kdgudang", kdGudang)
                    .Add("@kdlokasi", kdLokasi)
                    .Add("@kdpemakai", kdPemakai)
                    .Add("@kddeskripsi", kdDeskripsi)
                    ' The header remarks are always sent empty.
                    .Add("@keterangan", ket)
                    .Add("@user", updateBy)
                End With
            End With
            SQLCmdHD.ExecuteNonQuery()
            Dim noUrutStore As Integer
            With detilRow
                For noUrutStore = 0 To detilRow.Rows.Count - 1
                    Dim SQLCmd As SqlCommand = New SqlCommand()
                    With SQLCmd
                        .CommandText = strSQLDT.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = SQLConn
                        .Transaction = sqlTranss

                        Dim kdBarang, rack, satuan As SqlTypes.SqlString
                        Dim qty As SqlTypes.SqlDouble
                        Dim faktor As SqlTypes.SqlDouble

                        ' The table must have kodeBrg, satuankc, faktor and qtyPesan columns. A
                        ' missing column or a DBNull value makes the conversion throw, which rolls
                        ' back the header and any details already inserted.
                        kdBarang = CStr(detilRow.Rows(noUrutStore)("kodeBrg"))
                        satuan = CStr(detilRow.Rows(noUrutStore)("satuankc"))
                        faktor = CDbl(detilRow.Rows(noUrutStore)("faktor"))
                        qty = CDbl(detilRow.Rows(noUrutStore)("qtyPesan"))

                        With .Parameters
                            .Add("@nominta", nomorStore)
                            .Add("@kdline", String.Empty)
                            .Add("@kdbarang", kdBarang)
                            .Add("@qty", qty)
                            .Add("@satuan", satuan)
                            .Add("@faktor", faktor)
                            .Add("@user", updateBy)
                        End With
                        .ExecuteNonQuery()
                    End With
                Next
            End With

            ' The commit comes only after every detail insert has succeeded, so the header is not
            ' kept with only part of its lines.
            sqlTranss.Commit()
            Return True

        Catch ex As Exception
            sqlTranss.Rollback()
            _Ex = ex
        Finally
            ' The caller's DataTable is disposed on every path past the early checks, so it should
            ' not be used after this call.
            If Not detilRow Is Nothing Then detilRow.Dispose()
            detilRow = Nothing
            If Not SQLConn Is Nothing Then
                If SQLConn.State = ConnectionState.Open Then SQLConn.Close()
                SQLConn.Dispose()
                SQLConn = Nothing
            End If
        End Try

    End Function


    ''' <summary>
    ''' Returns reorder rows from spfm_ReOrderSR filtered by the Kdgudang and Kdlokasi properties.
    ''' On error the exception is published and the function returns Nothing, so callers must check
    ''' for that.
    ''' </summary>
    Public Function SelectByKdGudangKdLokasi() As DataTable

        Dim SQLCmd As New SqlCommand
        Dim strSQL As String = "spfm_ReOrderSR"
        SQLCmd.CommandText = strSQL

        SQLCmd.CommandType = CommandType.StoredProcedure

        Dim dtb As DataTable = New DataTable("fm_ReOrderSR")
        Dim DTA As SqlDataAdapter
        DTA = New SqlDataAdapter(SQLCmd)
        SQLCmd.Connection = _mainConnection
        Try
            SQLCmd.Parameters.Add("@kdgudang", _kdGudang)
            SQLCmd.Parameters.Add("@kdlokasi", _kdLokasi)
            _mainConnection.Open()
            DTA.Fill(dtb)
            Return dtb
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Closing in Finally puts the shared connection back in its closed state, so the next
            ' method on this object can open it again without an already-open error.
            _mainConnection.Close()
            SQLCmd.Dispose()
            DTA.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Works like SelectByKdGudangKdLokasi but calls spfm_ReOrderSR_MaxMin, and it also needs the
    ''' YearMonth property set. The result table carries the same name, fm_ReOrderSR.
    ''' </summary>
    Public Function SelectByKdGudangKdLokasiMaxMin() As DataTable

        Dim SQLCmd As New SqlCommand
        Dim strSQL As String = "spfm_ReOrderSR_MaxMin"
        SQLCmd.CommandText = strSQL

        SQLCmd.CommandType = CommandType.StoredProcedure

        Dim dtb As DataTable = New DataTable("fm_ReOrderSR")
        Dim DTA As SqlDataAdapter
        DTA = New SqlDataAdapter(SQLCmd)
        SQLCmd.Connection = _mainConnection
        Try
            SQLCmd.Parameters.Add("@kdgudang", _kdGudang)
            SQLCmd.Parameters.Add("@kdlokasi", _kdLokasi)
            SQLCmd.Parameters.Add("@yearmonth", _yearmonth)
            _mainConnection.Open()
            DTA.Fill(dtb)
            Return dtb
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            SQLCmd.Dispose()
            DTA.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the contents of the temporary reorder table: spfm_tblTempROD_Delete runs first with
    ''' no parameters, then spfm_tblTempROD_Insert runs once per row. Both steps share one
    ''' transaction, so if any insert fails the delete is rolled back too. Returns False for a
    ''' missing or empty table, and on failure stores the error in Exception and returns False.
    ''' </summary>
    Public Function Update_tblTempROP(ByVal detilRow As DataTable, ByVal gudangId As String, ByVal lokasiId As String) As Boolean
        If detilRow Is Nothing Then Return False
        If detilRow.Rows.Count = 0 Then Return False
        Dim strSQL As StringBuilder = New StringBuilder
        strSQL.Append("spfm_tblTempROD_Delete")
        Dim strSQLDT As StringBuilder = New StringBuilder
        strSQLDT.Append("spfm_tblTempROD_Insert")

        Dim SQLConn As SqlConnection = New SqlConnection(Me.ConnectionString)
        SQLConn.Open()
        Dim sqlTranss As SqlTransaction

        Try
            sqlTranss = SQLConn.BeginTransaction

            Dim SQLCmd As SqlCommand = New SqlCommand
            With SQLCmd
                .CommandText = strSQL.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = SQLConn
                .Transaction = sqlTranss
            End With
            SQLCmd.ExecuteNonQuery()

            Dim noUrutStore As Integer
            With detilRow
                For noUrutStore = 0 To detilRow.Rows.Count - 1
                    Dim SQLCmdDT As SqlCommand = New SqlCommand
                    With SQLCmdDT
                        .CommandText = strSQLDT.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = SQLConn
                        .Transaction = sqlTranss

                        Dim kdBarang As SqlTypes.SqlString
                        Dim rodmin As SqlDouble
                        Dim nmBarang As SqlTypes.SqlString
                        Dim satuan As SqlTypes.SqlString
                        Dim rodmax As SqlDouble
                        Dim rata2 As SqlDouble
                        Dim stokNow As SqlDouble
                        Dim rod As SqlDouble
                        Dim pesan As SqlDouble

                        ' Columns are read by name. Any missing column or DBNull value throws and
                        ' rolls back the whole batch, including the delete.
                        kdBarang = CStr(detilRow.Rows(noUrutStore)("kdbarang"))
                        nmBarang = CStr(detilRow.Rows(noUrutStore)("nmbarang"))
                        satuan = CStr(detilRow.Rows(noUrutStore)("satuan"))
                        rodmin = CDbl(detilRow.Rows(noUrutStore)("rodmin"))
                        rodmax = CDbl(detilRow.Rows(noUrutStore)("rodmax"))
                        rata2 = CDbl(detilRow.Rows(noUrutStore)("rata2"))
                        stokNow = CDbl(detilRow.Rows(noUrutStore)("stoknow"))
                        rod = CDbl(detilRow.Rows(noUrutStore)("rod"))
                        pesan = CDbl(detilRow.Rows(noUrutStore)("pesan"))

                        With .Parameters
                            ' Unlike Insert, these parameters are typed explicitly: codes as Char
                            ' of length 5 or 10, the item name as NVarChar 101 and the quantities
                            ' as Float. The warehouse and location passed to the method are
                            ' repeated on every row.
                            .Add(New SqlParameter("@kdgudangasal", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, gudangId))
                            .Add(New SqlParameter("@kdlokasiasal", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, lokasiId))
                            .Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdBarang))
                            .Add(New SqlParameter("@nmbarang", SqlDbType.NVarChar, 101, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, nmBarang))
                            .Add(New SqlParameter("@satuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, satuan))
                            .Add(New SqlParameter("@rodmin", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, rodmin))
                            .Add(New SqlParameter("@rodmax", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, rodmax))
                            .Add(New SqlParameter("@rata2", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, rata2))
                            .Add(New SqlParameter("@stoknow", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, stokNow))
                            .Add(New SqlParameter("@rod", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, rod))
                            .Add(New SqlParameter("@pesan", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, pesan))

                        End With
                        .ExecuteNonQuery()
                    End With
                Next
            End With

            sqlTranss.Commit()
            Return True

        Catch ex As Exception
            sqlTranss.Rollback()
            _Ex = ex
        Finally
            If Not detilRow Is Nothing Then detilRow.Dispose()
            detilRow = Nothing
            If Not SQLConn Is Nothing Then If SQLConn.State = ConnectionState.Open Then SQLConn.Close()
            SQLConn.Dispose()
            SQLConn = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Picks the reorder-point procedure from the trimmed mode text: "Statis" calls
    ''' spfm_ROPSR_Statis and "Dinamis" calls spfm_ROPSR_Dinamis. Any other text leaves the command
    ''' text empty, so the fill fails; as with other errors here, the exception is published and
    ''' Nothing is returned. A Nothing mode throws at Trim, before the Try, and reaches the caller.
    ''' </summary>
    Public Function GetReorderStoreRequest(ByVal _strProsesROP As String, _
                                            Optional ByVal _strKdGudangAsal As String = "", _
                                            Optional ByVal _strKdLokasiAsal As String = "") As DataTable
        Dim SQLCmd As New SqlCommand
        Dim strSQL As String = String.Empty
        Select Case _strProsesROP.Trim
            Case "Statis"
                strSQL = "spfm_ROPSR_Statis"
            Case "Dinamis"
                strSQL = "spfm_ROPSR_Dinamis"
        End Select

        SQLCmd.CommandText = strSQL

        SQLCmd.CommandType = CommandType.StoredProcedure

        Dim dtb As DataTable = New DataTable("ROP")
        Dim DTA As SqlDataAdapter
        DTA = New SqlDataAdapter(SQLCmd)
        SQLCmd.Connection = _mainConnection
        Try
            ' The target location and warehouse come from the properties, while the origin codes
            ' come from the optional arguments, which are sent as empty strings when omitted.
            SQLCmd.Parameters.AddWithValue("@kdlokasi", _kdLokasi)
            SQLCmd.Parameters.AddWithValue("@kdGudang", _kdGudang)
            SQLCmd.Parameters.AddWithValue("@kdlokasiAsal", _strKdLokasiAsal)
            SQLCmd.Parameters.AddWithValue("@kdGudangAsal", _strKdGudangAsal)

            _mainConnection.Open()
            DTA.Fill(dtb)
            Return dtb
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            SQLCmd.Dispose()
            DTA.Dispose()
        End Try
    End Function

    Public ReadOnly Property NewRequestNumber() As String
        Get
            Return _NewRequestNumber
        End Get
    End Property

    ''' <summary>
    ''' Only the two write methods fill this; the read methods publish their errors instead.
    ''' </summary>
    Public ReadOnly Property Exception() As Exception
        Get
            Return _Ex
        End Get
    End Property

    Public Property Kdgudang() As SqlTypes.SqlString
        Get
            Return _kdGudang
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _kdGudang = value
        End Set
    End Property

    Public Property Kdlokasi() As SqlTypes.SqlString
        Get
            Return _kdLokasi
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _kdLokasi = value
        End Set
    End Property

    ''' <summary>
    ''' Read only by SelectByKdGudangKdLokasiMaxMin.
    ''' </summary>
    Public Property YearMonth() As SqlTypes.SqlString
        Get
            Return _yearmonth
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _yearmonth = value
        End Set
    End Property

    Public Property DayLength() As Integer
        Get
            Return _daylength
        End Get
        Set(ByVal value As Integer)
            _daylength = value
        End Set
    End Property

End Class
End Namespace
