' Keeps one prescription header in memory and moves it to and from the database through stored
' procedures and three inline UPDATE statements. Callers set the fields through the properties,
' then call Insert, Update or Delete. SelectOne and the SelectOneBy lookups go the other way and
' copy a result row back into the same fields. Insert and Delete also run
' spri_dttransaksijo_UpdateValidasi when NoBuktiRI holds non-blank text. Each method opens the
' shared _mainConnection itself and closes it in a Finally block, so none may be called while that
' connection is already open. Most methods publish errors through ExceptionManager and report them
' by returning False or Nothing instead of throwing.
Option Strict Off
Option Explicit On

Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports System.Data.SqlClient 
Imports System.Data.SqlTypes

Namespace BussinessRules
''' <summary>
''' ConnectionString, _mainConnection and ExecuteTable are used here but not declared in this class.
''' Every command below runs on that one _mainConnection.
''' </summary>
Public Class ResepRiHd
    Inherits BRInteractionBase
#Region " Class Member Declarations "
    ''' <summary>
    ''' Posting and Batal are filled by SelectOne but are not part of the Insert or Update parameter
    ''' lists.
    ''' </summary>
    Private _posting, _batal As SqlBoolean
    Private _ppn As SqlBoolean
    Private _updater As SqlString
    ''' <summary>
    ''' SqlString fields start as SqlString.Null. The setters that reject Null stop a caller from
    ''' putting Null back, but a field never assigned still goes to the database as NULL.
    ''' </summary>
    Private _noresep, _nobuktiri, _noresepo, _kdruang, _kdkelas, _nott As SqlString
    Private _kdgudang As SqlString
    Private _tipe As SqlString
    Private _noreg As SqlString
    Private _shift As SqlString
    Private _jamresep As SqlString
    Private _dokter, _jnjual, _tipepasien, _TipePenjualanResep As SqlString
    Private _tglresep As SqlDateTime
    Private _lupdate1 As SqlDateTime
    ''' <summary>
    ''' Sent as Float with precision 38. It can only be Null if it was never set, because the FPPn
    ''' setter rejects Null.
    ''' </summary>
    Private _fppn As SqlDouble
    Private _nmruang, _nmkelas, _kdinstansi, _nminstansi As SqlString
    Private _kdjmbayar, _nmjmbayar, _kdjtkelas, _nocm As SqlString
    Private _nomorfm, _nama As SqlString
    Private _amount As SqlMoney
    Private _tglawal, _tglakhir As SqlDateTime
    Private _byrfm As SqlBoolean
    Private _catatanklinis, _NoJO As SqlString
    Private _NoBuktiMD, _KdPMedis As SqlString
    ''' <summary>
    ''' A plain Boolean, so it is False until set and is never sent as NULL.
    ''' </summary>
    Private _isreseptunai As Boolean
    ''' <summary>
    ''' Plain String and DateTime, not SqlTypes. SelectOne never fills these four. The three
    ''' Update...DateTimeRI methods write the matching columns on the server without touching them.
    ''' </summary>
    Private _kdstatus As String
    Private _processDateTime, _completedDateTime, _takeDateTime As DateTime
#End Region


    ''' <summary>
    ''' Leaves ConnectionString unset; the caller must assign it before any database method runs.
    ''' </summary>
    Public sub New()

    End Sub
    ''' <summary>
    ''' Stores the connection string in the inherited ConnectionString property.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub
    Public Overrides Function Insert() As Boolean
        Dim cmdTemp As SqlCommand = New SqlCommand
        Dim cmdUpdate As SqlCommand = New SqlCommand
        cmdTemp.CommandText = "spfm_ResepRiHD_Insert"
        cmdTemp.CommandType = CommandType.StoredProcedure

        cmdUpdate.CommandText = "spri_dttransaksijo_UpdateValidasi"
        cmdUpdate.CommandType = CommandType.StoredProcedure

        cmdTemp.Connection = _mainConnection
        cmdUpdate.Connection = _mainConnection

        Try

            ' In this SqlParameter overload, the nullable flag, precision, scale, source column
            ' and row version are metadata for DataAdapter use. For a direct ExecuteNonQuery, only
            ' name, type, size, direction and value take effect.
            cmdTemp.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, _
                    ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _noresep))

            cmdTemp.Parameters.Add(New SqlParameter("@datglresep", SqlDbType.DateTime, 8, _
                    ParameterDirection.Input, False, 23, 3, _
                    "", DataRowVersion.Proposed, _tglresep))

            cmdTemp.Parameters.Add(New SqlParameter("@sjamresep", SqlDbType.Char, 4, _
                    ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _jamresep))

            cmdTemp.Parameters.Add(New SqlParameter("@snobuktiri", SqlDbType.Char, 15, _
                    ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _nobuktiri))

            cmdTemp.Parameters.Add(New SqlParameter("@snoresepo", SqlDbType.Char, 15, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _noresepo))

            cmdTemp.Parameters.Add(New SqlParameter("@sshift", SqlDbType.Char, 1, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _shift))

            cmdTemp.Parameters.Add(New SqlParameter("@snoreg", SqlDbType.Char, 15, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _noreg))

            ' Added through Add(name, value), so the SQL type is inferred from the SqlString value
            ' and no size is fixed, unlike the typed parameters around them.
            cmdTemp.Parameters.Add("@skdruang", _kdruang)
            cmdTemp.Parameters.Add("@skdkelas", _kdkelas)
            cmdTemp.Parameters.Add("@snott", _nott)

            cmdTemp.Parameters.Add(New SqlParameter("@sdokter", SqlDbType.Char, 10, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _dokter))
            cmdTemp.Parameters.Add("@skdgudang", _kdgudang)

            cmdTemp.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, _
                ParameterDirection.Input, False, 1, 0, _
                 "", DataRowVersion.Proposed, _ppn))

            cmdTemp.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, _
                ParameterDirection.Input, False, 38, 0, _
                 "", DataRowVersion.Proposed, _fppn))

            cmdTemp.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _tipe))

            cmdTemp.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, _
                ParameterDirection.Input, False, 23, 3, _
                "", DataRowVersion.Proposed, _lupdate1))

            cmdTemp.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _updater))

            cmdTemp.Parameters.Add(New SqlParameter("@sjnjual", SqlDbType.Char, 10, _
                ParameterDirection.Input, False, 0, 0, _
                "", DataRowVersion.Proposed, _jnjual))

            ' Declared nullable, like @stipepenjualanresep. The Tipepasien and TipePenjualanResep
            ' setters also accept Null, so NULL can reach the procedure here even after a caller
            ' has set them.
            cmdTemp.Parameters.Add(New SqlParameter("@stipepasien", SqlDbType.Char, 10, _
                ParameterDirection.Input, True, 0, 0, _
                "", DataRowVersion.Proposed, _tipepasien))

            cmdTemp.Parameters.Add(New SqlParameter("@byrfm", SqlDbType.Bit, 1, _
                          ParameterDirection.Input, False, 1, 0, _
                          "", DataRowVersion.Proposed, _byrfm))

            cmdTemp.Parameters.Add(New SqlParameter("@kdjmbayar", SqlDbType.Char, 3, _
                          ParameterDirection.Input, False, 0, 0, _
                          "", DataRowVersion.Proposed, _kdjmbayar))

            cmdTemp.Parameters.Add(New SqlParameter("@kdinstansi", SqlDbType.Char, 10, _
                         ParameterDirection.Input, False, 0, 0, _
                         "", DataRowVersion.Proposed, _kdinstansi))

            cmdTemp.Parameters.Add(New SqlParameter("@kdjtkelas", SqlDbType.Char, 3, _
                         ParameterDirection.Input, False, 0, 0, _
                         "", DataRowVersion.Proposed, _kdjtkelas))

            cmdTemp.Parameters.Add(New SqlParameter("@nocm", SqlDbType.Char, 15, _
                         ParameterDirection.Input, False, 0, 0, _
                         "", DataRowVersion.Proposed, _nocm))

            cmdTemp.Parameters.Add(New SqlParameter("@stipepenjualanresep", SqlDbType.VarChar, 20, _
                         ParameterDirection.Input, True, 0, 0, _
                         "", DataRowVersion.Proposed, _TipePenjualanResep))
            ' Both NoBuktiMD and KdPMedis accept Null through their setters. Their SQL types are
            ' inferred from the SqlString values.
            cmdTemp.Parameters.Add("@NoBuktiMD", _NoBuktiMD)
            cmdTemp.Parameters.Add("@KdPMedis", _KdPMedis)
            ' Always True or False, never NULL, because the field is a plain Boolean.
            cmdTemp.Parameters.Add("@isreseptunai", _isreseptunai)

            ' Parameters for the validation procedure. @usrupdate reuses Updater, and @validasi is
            ' False in every call this class makes.
            cmdUpdate.Parameters.Add("@nobukti", _nobuktiri)
            cmdUpdate.Parameters.Add("@notransaksi", _noresep)
            cmdUpdate.Parameters.Add("@validasi", False)
            cmdUpdate.Parameters.Add("@usrupdate", _updater)

            ' Open throws if the connection is already open. That exception is caught, and the
            ' Finally block then closes the connection the earlier caller had opened.
            _mainConnection.Open()
            cmdTemp.ExecuteNonQuery()
            ' Reading .Value of a Null SqlString throws, so NoBuktiRI must have been set, even to
            ' an empty string, before Insert. Otherwise the exception lands in the Catch after the
            ' header insert has already run. Trim makes an all-space value, such as fifteen
            ' blanks, count as length 0, so the validation call is skipped.
            If Len(_nobuktiri.Value.Trim) > 0 Then
                cmdUpdate.ExecuteNonQuery()
            End If
            Return True
        Catch ex As Exception
            ' After publishing, control falls through to End Function, which returns False, the
            ' default for Boolean.
            ExceptionManager.Publish(ex)
        Finally
            ' Runs on success and failure alike. SqlConnection.Close on a closed connection does
            ' nothing, so this is harmless when Open itself failed.
            _mainConnection.Close()
            cmdTemp.Dispose()
            cmdUpdate.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Sends the same field set as Insert to spfm_ResepRiHD_Update, but never runs the validation
    ''' procedure. Changing NoBuktiRI through Update therefore does not call
    ''' spri_dttransaksijo_UpdateValidasi for the new or the old voucher. It returns True whenever
    ''' the procedure runs without an exception.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdTemp As SqlCommand = New SqlCommand

        cmdTemp.CommandText = "spfm_ResepRiHD_Update"
        cmdTemp.CommandType = CommandType.StoredProcedure

        cmdTemp.Connection = _mainConnection
        Try


            ' These parameters use the same names, types, sizes and order as the list in Insert.
            cmdTemp.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, _
                    ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _noresep))

            cmdTemp.Parameters.Add(New SqlParameter("@datglresep", SqlDbType.DateTime, 8, _
                    ParameterDirection.Input, False, 23, 3, _
                    "", DataRowVersion.Proposed, _tglresep))

            cmdTemp.Parameters.Add(New SqlParameter("@sjamresep", SqlDbType.Char, 4, _
                    ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _jamresep))

            cmdTemp.Parameters.Add(New SqlParameter("@snobuktiri", SqlDbType.Char, 15, _
                    ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _nobuktiri))

            cmdTemp.Parameters.Add(New SqlParameter("@snoresepo", SqlDbType.Char, 15, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _noresepo))

            cmdTemp.Parameters.Add(New SqlParameter("@sshift", SqlDbType.Char, 1, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _shift))

            cmdTemp.Parameters.Add(New SqlParameter("@snoreg", SqlDbType.Char, 15, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _noreg))

            cmdTemp.Parameters.Add("@skdruang", _kdruang)
            cmdTemp.Parameters.Add("@skdkelas", _kdkelas)
            cmdTemp.Parameters.Add("@snott", _nott)

            cmdTemp.Parameters.Add(New SqlParameter("@sdokter", SqlDbType.Char, 10, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _dokter))
            cmdTemp.Parameters.Add("@skdgudang", _kdgudang)

            cmdTemp.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, _
                ParameterDirection.Input, False, 1, 0, _
                 "", DataRowVersion.Proposed, _ppn))

            cmdTemp.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, _
                ParameterDirection.Input, False, 38, 0, _
                 "", DataRowVersion.Proposed, _fppn))

            cmdTemp.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _tipe))

            cmdTemp.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, _
                ParameterDirection.Input, False, 23, 3, _
                "", DataRowVersion.Proposed, _lupdate1))

            cmdTemp.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, _
                ParameterDirection.Input, False, 0, 0, _
                 "", DataRowVersion.Proposed, _updater))

            cmdTemp.Parameters.Add(New SqlParameter("@sjnjual", SqlDbType.Char, 10, _
                ParameterDirection.Input, False, 0, 0, _
                "", DataRowVersion.Proposed, _jnjual))

            cmdTemp.Parameters.Add(New SqlParameter("@stipepasien", SqlDbType.Char, 10, _
                ParameterDirection.Input, True, 0, 0, _
                "", DataRowVersion.Proposed, _tipepasien))

            cmdTemp.Parameters.Add(New SqlParameter("@byrfm", SqlDbType.Bit, 1, _
                          ParameterDirection.Input, False, 1, 0, _
                          "", DataRowVersion.Proposed, _byrfm))

            cmdTemp.Parameters.Add(New SqlParameter("@kdjmbayar", SqlDbType.Char, 3, _
                          ParameterDirection.Input, False, 0, 0, _
                          "", DataRowVersion.Proposed, _kdjmbayar))

            cmdTemp.Parameters.Add(New SqlParameter("@kdinstansi", SqlDbType.Char, 10, _
                         ParameterDirection.Input, False, 0, 0, _
                         "", DataRowVersion.Proposed, _kdinstansi))

            cmdTemp.Parameters.Add(New SqlParameter("@kdjtkelas", SqlDbType.Char, 3, _
                         ParameterDirection.Input, False, 0, 0, _
                         "", DataRowVersion.Proposed, _kdjtkelas))

            cmdTemp.Parameters.Add(New SqlParameter("@nocm", SqlDbType.Char, 15, _
                         ParameterDirection.Input, False, 0, 0, _
                         "", DataRowVersion.Proposed, _nocm))

            cmdTemp.Parameters.Add(New SqlParameter("@stipepenjualanresep", SqlDbType.VarChar, 20, _
                         ParameterDirection.Input, True, 0, 0, _
                         "", DataRowVersion.Proposed, _TipePenjualanResep))
            cmdTemp.Parameters.Add("@NoBuktiMD", _NoBuktiMD)
            cmdTemp.Parameters.Add("@KdPMedis", _KdPMedis)
            cmdTemp.Parameters.Add("@isreseptunai", _isreseptunai)
            ' Only one command exists here, so only cmdTemp is disposed in the Finally block.
            _mainConnection.Open()
            cmdTemp.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdTemp.Dispose()
        End Try
    End Function
    Public Overrides Function Delete() As Boolean
        Dim cmdTemp As SqlCommand = New SqlCommand()
        Dim cmdUpdate As SqlCommand = New SqlCommand
        cmdTemp.CommandText = "spfm_ResepRiHD_Delete"
        cmdTemp.CommandType = CommandType.StoredProcedure

        cmdUpdate.CommandText = "spri_dttransaksijo_UpdateValidasi"
        cmdUpdate.CommandType = CommandType.StoredProcedure

        cmdTemp.Connection = _mainConnection
        cmdUpdate.Connection = _mainConnection

        Try

            cmdTemp.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, _
                    ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _noresep))

            ' NoBuktiRI is taken from the field, not from the database row being deleted. It must
            ' already be loaded, for example by SelectOne, for the validation call to target the
            ' right voucher.
            cmdUpdate.Parameters.Add("@nobukti", _nobuktiri)
            cmdUpdate.Parameters.Add("@notransaksi", String.Empty)
            cmdUpdate.Parameters.Add("@validasi", False)
            cmdUpdate.Parameters.Add("@usrupdate", _updater)

            _mainConnection.Open()
            cmdTemp.ExecuteNonQuery()
            ' The same Null rule as in Insert applies, but here the delete has already run when
            ' .Value is read.
            If Len(_nobuktiri.Value.Trim) > 0 Then
                cmdUpdate.ExecuteNonQuery()
            End If
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdTemp.Dispose()
            cmdUpdate.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns every row spfm_ResepRiHD_SelectAll yields, in a table named fm_hdresepri. On error
    ''' it returns Nothing, because the function ends without a Return.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdTemp As SqlCommand = New SqlCommand
        cmdTemp.CommandText = "spfm_ResepRiHD_SelectAll"
        cmdTemp.CommandType = CommandType.StoredProcedure
        Dim dtb As DataTable = New DataTable("fm_hdresepri")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
        cmdTemp.Connection = _mainConnection
        Try
            _mainConnection.Open()
            ' Fill leaves an already-open connection open, so the Close in the Finally block is
            ' what releases it.
            da.Fill(dtb)
            Return dtb
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdTemp.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current Noresep into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Goes through ExecuteTable, so connection handling for this read lies there rather than
        ' in the Open/Close pattern of the other methods. The key is the current Noresep field.
        Dim table As DataTable = ExecuteTable("spfm_ResepRiHD_SelectOne", New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
        ' Only the first row is used. A DBNull column keeps the field's previous value instead of
        ' setting Null. For example, loading prescription B after A into the same object, with B's
        ' dokter column NULL, leaves Dokter holding A's doctor.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Every column named below must exist in the result. A missing one makes Item
                ' throw, and SelectOne has no handler, so the exception reaches the caller.
                If Not IsDBNull(.Item("noresep")) Then _noresep = CStr(.Item("noresep"))
                If Not IsDBNull(.Item("tglresep")) Then _tglresep = CDate(.Item("tglresep"))
                If Not IsDBNull(.Item("jamresep")) Then _jamresep = CStr(.Item("jamresep"))
                If Not IsDBNull(.Item("nobuktiri")) Then _nobuktiri = CStr(.Item("nobuktiri"))
                If Not IsDBNull(.Item("noresepo")) Then _noresepo = CStr(.Item("noresepo"))
                If Not IsDBNull(.Item("shift")) Then _shift = CStr(.Item("shift"))
                If Not IsDBNull(.Item("noreg")) Then _noreg = CStr(.Item("noreg"))
                If Not IsDBNull(.Item("kdruang")) Then _kdruang = CStr(.Item("kdruang"))
                If Not IsDBNull(.Item("kdkelas")) Then _kdkelas = CStr(.Item("kdkelas"))
                If Not IsDBNull(.Item("nott")) Then _nott = CStr(.Item("nott"))
                If Not IsDBNull(.Item("dokter")) Then _dokter = CStr(.Item("dokter"))
                If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                If Not IsDBNull(.Item("tipe")) Then _tipe = CStr(.Item("tipe"))
                If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("jnjual")) Then _jnjual = CStr(.Item("jnjual"))
                If Not IsDBNull(.Item("tipepasien")) Then _tipepasien = CStr(.Item("tipepasien"))
                If Not IsDBNull(.Item("byrfm")) Then _byrfm = CBool(.Item("byrfm"))
                If Not IsDBNull(.Item("kdjmbayar")) Then _kdjmbayar = CStr(.Item("kdjmbayar"))
                If Not IsDBNull(.Item("kdinstansi")) Then _kdinstansi = CStr(.Item("kdinstansi"))
                If Not IsDBNull(.Item("kdjtkelas")) Then _kdjtkelas = CStr(.Item("kdjtkelas"))
                If Not IsDBNull(.Item("nocm")) Then _nocm = CStr(.Item("nocm"))
                If Not IsDBNull(.Item("tipepenjualanresep")) Then _TipePenjualanResep = CStr(.Item("tipepenjualanresep"))
                If Not IsDBNull(.Item("NoBuktiMD")) Then _NoBuktiMD = CStr(.Item("NoBuktiMD"))
                If Not IsDBNull(.Item("KdPMedis")) Then _KdPMedis = CStr(.Item("KdPMedis"))
                If Not IsDBNull(.Item("isreseptunai")) Then _isreseptunai = CBool(.Item("isreseptunai"))
                ' Posting, nminstansi, Batal, CatatanKlinis and NoJO are read back here even
                ' though Insert and Update never send them.
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                If Not IsDBNull(.Item("nminstansi")) Then _nminstansi = CStr(.Item("nminstansi"))
                If Not IsDBNull(.Item("batal")) Then _batal = CBool(.Item("batal"))
                If Not IsDBNull(.Item("catatanklinis")) Then _catatanklinis = CStr(.Item("catatanklinis"))
                If Not IsDBNull(.Item("NoJO")) Then _NoJO = CStr(.Item("NoJO"))
            End With
        End If
        ' The table is returned even when it has no rows; in that case no field has changed.
        Return table
    End Function

    ''' <summary>
    ''' Lists headers for the registration held in the Noreg field, so Noreg must be set first. It
    ''' returns Nothing on error.
    ''' </summary>
    Public Function SelectAll_byNoreg() As DataTable
        Dim cmdTemp As SqlCommand = New SqlCommand
        cmdTemp.CommandText = "spfm_ResepRiHD_SelectAll_byNoreg"
        cmdTemp.CommandType = CommandType.StoredProcedure
        Dim dtb As DataTable = New DataTable("fm_hdresepri")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
        cmdTemp.Connection = _mainConnection
        Try
            cmdTemp.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, _
                                  ParameterDirection.Input, False, 0, 0, _
                                  "", DataRowVersion.Proposed, _noreg))
            _mainConnection.Open()
            da.Fill(dtb)
            Return dtb
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdTemp.Dispose()
            da.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Takes the registration number as an argument instead of reading the Noreg field. It returns
    ''' the procedure's rows unchanged, leaving their meaning to the caller, and returns Nothing on
    ''' error.
    ''' </summary>
    Public Function IsFinallBill(noreg As String) As DataTable
        Dim cmdTemp As SqlCommand = New SqlCommand
        cmdTemp.CommandText = "spfm_isRI_FinalBill"
        cmdTemp.CommandType = CommandType.StoredProcedure
        Dim dtb As DataTable = New DataTable("fm_dtresepri")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
        cmdTemp.Connection = _mainConnection
        Try
            cmdTemp.Parameters.Add("@NoReg", noreg)
            _mainConnection.Open()
            da.Fill(dtb)
            Return dtb
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdTemp.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the posting column of the first row that ispostingresepri gives for Noresep. No row
    ''' gives False. A DBNull posting makes CBool throw, which is published and also yields False,
    ''' as does any other error.
    ''' </summary>
    Public Function Isterimapostingresepri(ByVal Noresep As String) As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "ispostingresepri"
        cmd.CommandType = CommandType.StoredProcedure
        Dim dtb As DataTable = New DataTable("fm_hdresepri")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection
        ' Starts as False and changes only when a row exists.
        Dim tampungan As Boolean
        Try
            cmd.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, _
                   ParameterDirection.Input, False, 0, 0, _
                   "", DataRowVersion.Proposed, Noresep))
            _mainConnection.Open()
            da.Fill(dtb)
            If dtb.Rows.Count > 0 Then
                tampungan = CBool(dtb.Rows(0)("posting"))

            End If
            Return tampungan
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Picks one of three procedures by jn and filters them with the tglawal and tglakhir fields,
    ''' which must be set first.
    ''' </summary>
    Public Function SelectAll_byPeriode(jn As String) As DataTable
        Dim cmdTemp As SqlCommand = New SqlCommand
        ' A Nothing jn throws on Trim before the Try and reaches the caller. The value is trimmed,
        ' so " 1 " selects the second procedure. Any value other than "0", "1" or "2" leaves
        ' CommandText empty, so Fill throws inside the Try and the method returns Nothing.
        Select Case jn.Trim
            Case "0"
                cmdTemp.CommandText = "spfm_ResepRiHD_SelectAll_byPeriode_BelumVerifikasi"
            Case "1"
                cmdTemp.CommandText = "spfm_ResepRiHD_SelectAll_byPeriode_SudahVerifikasi"
            Case "2"
                 cmdTemp.CommandText = "spfm_ResepRiHD_SelectAll_byPeriode"
        End Select
       
        cmdTemp.CommandType = CommandType.StoredProcedure
        Dim dtb As DataTable = New DataTable("fm_hdresepri")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
        cmdTemp.Connection = _mainConnection
        Try
            cmdTemp.Parameters.Add(New SqlParameter("@tglawal", SqlDbType.DateTime, 8, _
                    ParameterDirection.Input, False, 23, 3, _
                    "", DataRowVersion.Proposed, _tglawal))
            cmdTemp.Parameters.Add(New SqlParameter("@tglakhir", SqlDbType.DateTime, 8, _
                   ParameterDirection.Input, False, 23, 3, _
                    "", DataRowVersion.Proposed, _tglakhir))
            _mainConnection.Open()
            da.Fill(dtb)
            Return dtb
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdTemp.Dispose()
            da.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns the rows spfm_SelectForCetakEtiketRI gives for the current Noresep, in a table named
    ''' after the procedure. It returns Nothing on error.
    ''' </summary>
    Public Function SelectForCetakEtiketRI() As DataTable
        Dim cmdTemp As SqlCommand = New SqlCommand
        cmdTemp.CommandText = "spfm_SelectForCetakEtiketRI"
        cmdTemp.CommandType = CommandType.StoredProcedure
        Dim dtb As DataTable = New DataTable("spfm_SelectForCetakEtiketRI")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
        cmdTemp.Connection = _mainConnection
        Try
            cmdTemp.Parameters.Add("@noresep", _noresep)
            _mainConnection.Open()
            da.Fill(dtb)
            Return dtb
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdTemp.Dispose()
            da.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Declared Default, so obj(tglTrans, prefix) calls it. It returns what
    ''' Helper.GenerateTransactionNo yields for the code "704" and tglTrans.
    ''' </summary>
    Default Overloads ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date, ByVal prefix As String) As SqlString
        Get
            Dim lastNumber As String = ""
            Try
                lastNumber = Helper.GenerateTransactionNo(_mainConnection, "704", tglTrans)
            Catch ex As Exception
                ' On error the initial lastNumber is returned. It converts to a non-null
                ' SqlString, so IsNull cannot tell a failure apart from success.
                ExceptionManager.Publish(ex)
            End Try
            Return lastNumber
        End Get
    End Property

    Public Function SelectNomorResepTambahan() As DataTable
        Dim cmdTemp As SqlCommand = New SqlCommand
        cmdTemp.CommandText = "spfm_ResepRIDT_SelectTambahan"
        cmdTemp.CommandType = CommandType.StoredProcedure
        Dim dtb As DataTable = New DataTable("fm_dtresepri")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
        cmdTemp.Connection = _mainConnection
        Try
            cmdTemp.Parameters.Add("@tgl", _tglresep)
            _mainConnection.Open()
            da.Fill(dtb)
            Return dtb
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdTemp.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Stamps ProcessDateTime and lupdate1 with the server's GETDATE and sets kdstatus to '0002'
    ''' for the current Noresep. It returns True even when no row matches, because the affected
    ''' count is not checked. The KdStatus and ProcessDateTime properties are left as they were, and
    ''' SelectOne does not read these columns back.
    ''' </summary>
    Public Function UpdateProcessDateTimeRI() As Boolean
        Dim cmdTemp As SqlCommand = New SqlCommand
        cmdTemp.CommandText = "UPDATE fm_hdresepri SET ProcessDateTime = GETDATE(), kdstatus = '0002',lupdate1 = GETDATE() WHERE noresep = @noresep"
        cmdTemp.CommandType = CommandType.Text
        cmdTemp.Connection = _mainConnection
        Try
            cmdTemp.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, _
               ParameterDirection.Input, False, 0, 0, _
               "", DataRowVersion.Proposed, _noresep))
            _mainConnection.Open()
            cmdTemp.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdTemp.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Like UpdateProcessDateTimeRI, but stamps CompletedDateTime with status '0003'. Nothing here
    ''' enforces the order of the three stamps. Each one overwrites kdstatus, so the column holds
    ''' whichever call ran last.
    ''' </summary>
    Public Function UpdateCompletedDateTimeRI() As Boolean
        Dim cmdTemp As SqlCommand = New SqlCommand
        cmdTemp.CommandText = "UPDATE fm_hdresepri SET CompletedDateTime = GETDATE(), kdstatus = '0003', lupdate1 = GETDATE() WHERE noresep = @noresep"
        cmdTemp.CommandType = CommandType.Text
        cmdTemp.Connection = _mainConnection
        Try
            cmdTemp.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, _
               ParameterDirection.Input, False, 0, 0, _
               "", DataRowVersion.Proposed, _noresep))
            _mainConnection.Open()
            cmdTemp.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdTemp.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Like the two methods above, but stamps TakenDateTime with status '0004'. It returns True
    ''' even when the UPDATE matched no row.
    ''' </summary>
    Public Function UpdateTakenDateTimeRI() As Boolean
        Dim cmdTemp As SqlCommand = New SqlCommand
        cmdTemp.CommandText = "UPDATE fm_hdresepri SET TakenDateTime = GETDATE(), kdstatus = '0004', lupdate1 = GETDATE() WHERE noresep = @noresep"
        cmdTemp.CommandType = CommandType.Text
        cmdTemp.Connection = _mainConnection
        Try
            cmdTemp.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, _
               ParameterDirection.Input, False, 0, 0, _
               "", DataRowVersion.Proposed, _noresep))
            _mainConnection.Open()
            cmdTemp.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdTemp.Dispose()
        End Try
    End Function

#Region " Lookups used by the pages "
    ''' <summary>
    ''' The prescription of inpatient voucher NoBuktiRI, read into the fields by SelectOne.
    ''' </summary>
    Public Function SelectOne_ByNobuktiRi() As DataTable
        ' Uses the NoBuktiRI field as the key. When several rows match, SelectOneByKey takes the
        ' first.
        Return SelectOneByKey("spfm_ResepRiHD_SelectOneByNobuktiRI", New SqlParameter("@snobuktiri", _nobuktiri))
    End Function

    ''' <summary>
    ''' The same lookup as SelectOne_ByNobuktiRi.
    ''' </summary>
    Public Function SelectOneByNobuktiRI() As DataTable
        Return SelectOne_ByNobuktiRi()
    End Function

    ''' <summary>
    ''' The prescription of support-service voucher NoBuktiMD, read into the fields by SelectOne.
    ''' </summary>
    Public Function SelectOneByNobuktiMD() As DataTable
        ' Uses the NoBuktiMD field as the key. Its setter allows Null, which is then sent as the
        ' lookup value.
        Return SelectOneByKey("spfm_ResepRiHD_SelectOneByNobuktiMD", New SqlParameter("@snobuktimd", _NoBuktiMD))
    End Function

    ''' <summary>
    ''' The prescription Noresep of registration Noreg (its caller sets both), read into the fields
    ''' by SelectOne.
    ''' </summary>
    Public Function SelectOneByNoreg(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Both keys go to the lookup procedure. The Noresep sent is then replaced by the one the
        ' lookup returns.
        Return SelectOneByKey("spfm_ResepRiHD_SelectOneByNoreg", New SqlParameter("@snoreg", _noreg), New SqlParameter("@snoresep", _noresep))
    End Function

    ''' <summary>
    ''' Finds the prescription number through another key and then reads that prescription with
    ''' SelectOne; no row leaves the fields as they were.
    ''' </summary>
    Private Function SelectOneByKey(ByVal procName As String, ByVal ParamArray keys() As SqlParameter) As DataTable
        Dim table As DataTable = ExecuteTable(procName, keys)
        ' An empty or missing lookup result is returned as is. On success the caller instead gets
        ' SelectOne's table, so the two cases hand back tables from different procedures.
        If table Is Nothing OrElse table.Rows.Count = 0 Then Return table
        ' Only _noresep changes before SelectOne. If SelectOne then finds no row, every other
        ' field keeps its old value while Noresep already points at the new prescription.
        _noresep = ProcessNull.GetString(table.Rows(0)("noresep"))
        Return SelectOne(DRAVANIXRecStatus.CurrentRecord)
    End Function

    ''' <summary>
    ''' The next prescription number for tglTrans and prefix, the same as Me(tglTrans, prefix).
    ''' </summary>
    Public Function GetNoResepRI(ByVal tglTrans As Date, ByVal prefix As String) As SqlString
        Return NewTransactionNumber(tglTrans, prefix)
    End Function

    ''' <summary>
    ''' The next prescription number for tglTrans and prefix, the same as Me(tglTrans, prefix).
    ''' </summary>
    Public Function GetIncrement(ByVal tglTrans As Date, ByVal prefix As String) As SqlString
        Return NewTransactionNumber(tglTrans, prefix)
    End Function
#End Region

#Region " Class Property Declarations "

    ''' <summary>
    ''' The key for SelectOne, Update, Delete, SelectForCetakEtiketRI and the three status updates.
    ''' The setter rejects Null but not length; the parameters declare Char 15.
    ''' </summary>
    Public Property Noresep() As SqlString
        Get
            Return (_noresep)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Noresep", "Noresep can't be NULL")
            Else
                _noresep = Value
            End If
        End Set
    End Property
    Public Property Tglresep() As SqlDateTime
        Get
            Return (_tglresep)
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tglresep", "Tglresep can't be NULL")
            Else
                _tglresep = Value
            End If
        End Set
    End Property

    Public Property Jamresep() As SqlString
        Get
            Return (_jamresep)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jamresep", "Jamresep can't be NULL")
            Else
                _jamresep = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Insert and Delete read .Value of this field, so it must be set before either is called.
    ''' Assigning an empty string skips the validation call.
    ''' </summary>
    Public Property NoBuktiRI() As SqlString
        Get
            Return (_nobuktiri)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoBuktiRI", "NoBuktiRI can't be NULL")
            Else
                _nobuktiri = Value
            End If
        End Set
    End Property
    Public Property NoResepO() As SqlString
        Get
            Return (_noresepo)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoResepO", "NoResepO can't be NULL")
            Else
                _noresepo = Value
            End If
        End Set
    End Property

    Public Property Shift() As SqlString
        Get
            Return (_shift)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Shift", "Shift can't be NULL")
            Else
                _shift = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read by SelectAll_byNoreg and sent by Insert and Update. SelectOneByNoreg also uses it as a
    ''' lookup key.
    ''' </summary>
    Public Property Noreg() As SqlString
        Get
            Return (_noreg)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Noreg", "Noreg can't be NULL")
            Else
                _noreg = Value
            End If
        End Set
    End Property

    Public Property KdRuang() As SqlString
        Get
            Return (_kdruang)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdRuang", "KdRuang can't be NULL")
            Else
                _kdruang = Value
            End If
        End Set
    End Property
    Public Property KdKelas() As SqlString
        Get
            Return (_kdkelas)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdKelas", "KdKelas can't be NULL")
            Else
                _kdkelas = Value
            End If
        End Set
    End Property

    Public Property NoTT() As SqlString
        Get
            Return (_nott)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoTT", "NoTT can't be NULL")
            Else
                _nott = Value
            End If
        End Set
    End Property

    Public Property Dokter() As SqlString
        Get
            Return (_dokter)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Dokter", "Dokter can't be NULL")
            Else
                _dokter = Value
            End If
        End Set
    End Property
    Public Property Kdgudang() As SqlString
        Get
            Return (_kdgudang)
        End Get
        Set(ByVal Value As SqlString)

            _kdgudang = Value

        End Set
    End Property
    Public Property PPn() As SqlBoolean
        Get
            Return (_ppn)
        End Get
        Set(ByVal Value As SqlBoolean)
            _ppn = Value
        End Set
    End Property
    ''' <summary>
    ''' The PPn flag and this value are sent side by side, and neither depends on the other anywhere
    ''' in this class.
    ''' </summary>
    Public Property FPPn() As SqlDouble
        Get
            Return (_fppn)
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("FPPn", "FPPn cant be NULL")
            Else
                _fppn = Value
            End If
        End Set
    End Property
    Public Property Tipe() As SqlString
        Get
            Return (_tipe)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tipe", "Tipe can't be NULL")
            Else
                _tipe = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Filled by SelectOne only. Insert and Update do not send it, so setting it here does not save
    ''' it.
    ''' </summary>
    Public Property Posting() As SqlBoolean
        Get
            Return (_posting)
        End Get
        Set(ByVal Value As SqlBoolean)
            _posting = Value
        End Set
    End Property

    Public Property Batal() As SqlBoolean
        Get
            Return (_batal)
        End Get
        Set(ByVal Value As SqlBoolean)
            _batal = Value
        End Set
    End Property

    Public Property Lupdate1() As SqlDateTime
        Get
            Return (_lupdate1)
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
            Else
                _lupdate1 = Value
            End If
        End Set
    End Property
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
    Public Property JnJual() As SqlString
        Get
            Return (_jnjual)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("JnJual", "JnJual can't be NULL")
            Else
                _jnjual = Value
            End If
        End Set
    End Property
    Public Property Tipepasien() As SqlString
        Get
            Return (_tipepasien)
        End Get
        Set(ByVal Value As SqlString)
            _tipepasien = Value
        End Set
    End Property
    Public Property byrfm() As SqlBoolean
        Get
            Return (_byrfm)
        End Get
        Set(ByVal Value As SqlBoolean)
            _byrfm = Value
        End Set
    End Property

    Public Property kdjmbayar() As SqlString
        Get
            Return (_kdjmbayar)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdjmbayar", "kdjmbayar can't be NULL")
            Else
                _kdjmbayar = Value
            End If
        End Set
    End Property
    Public Property kdinstansi() As SqlString
        Get
            Return (_kdinstansi)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdinstansi", "kdinstansi can't be NULL")
            Else
                _kdinstansi = Value
            End If
        End Set
    End Property
    Public Property kdjtkelas() As SqlString
        Get
            Return (_kdjtkelas)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdjtkelas", "kdjtkelas can't be NULL")
            Else
                _kdjtkelas = Value
            End If
        End Set
    End Property
    Public Property nocm() As SqlString
        Get
            Return (_nocm)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nocm", "nocm can't be NULL")
            Else
                _nocm = Value
            End If
        End Set
    End Property

    Public Property Nomorfm() As SqlString
        Get
            Return (_nomorfm)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nomorfm", "nomorfm can't be NULL")
            Else
                _nomorfm = Value
            End If
        End Set
    End Property

    Public Property nmkelas() As SqlString
        Get
            Return (_nmkelas)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmkelas", "nmkelas can't be NULL")
            Else
                _nmkelas = Value
            End If
        End Set
    End Property
    Public Property nminstansi() As SqlString
        Get
            Return (_nminstansi)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nminstansi", "nminstansi can't be NULL")
            Else
                _nminstansi = Value
            End If
        End Set
    End Property

    Public Property nmruang() As SqlString
        Get
            Return (_nmruang)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmruang", "nmruang can't be NULL")
            Else
                _nmruang = Value
            End If
        End Set
    End Property

    Public Property nmjmbayar() As SqlString
        Get
            Return (_nmjmbayar)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmjmbayar", "nmjmbayar can't be NULL")
            Else
                _nmjmbayar = Value
            End If
        End Set
    End Property
    Public Property nama() As SqlString
        Get
            Return (_nama)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nama", "nama can't be NULL")
            Else
                _nama = Value
            End If
        End Set
    End Property
    Public Property amount() As SqlMoney
        Get
            Return (_amount)
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("amount", "amount can't be NULL")
            Else
                _amount = Value
            End If
        End Set
    End Property
    Public Property tglawal() As SqlDateTime
        Get
            Return (_tglawal)
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("tglawal", "tglawal can't be NULL")
            Else
                _tglawal = Value
            End If
        End Set
    End Property
    Public Property tglakhir() As SqlDateTime
        Get
            Return (_tglakhir)
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("tglakhir", "tglakhir can't be NULL")
            Else
                _tglakhir = Value
            End If
        End Set
    End Property

    Public Property TipePenjualanResep() As SqlString
        Get
            Return (_TipePenjualanResep)
        End Get
        Set(ByVal Value As SqlString)
            _TipePenjualanResep = Value
        End Set
    End Property

    Public Property CatatanKlinis() As SqlString
        Get
            Return (_catatanklinis)
        End Get
        Set(ByVal Value As SqlString)
            _catatanklinis = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent on save and used as the key of SelectOneByNobuktiMD. SelectOne refreshes it only when
    ''' the column is not DBNull.
    ''' </summary>
    Public Property NoBuktiMD() As SqlString
        Get
            Return (_NoBuktiMD)
        End Get
        Set(ByVal Value As SqlString)
            _NoBuktiMD = Value
        End Set
    End Property

    Public Property KdPMedis() As SqlString
        Get
            Return (_KdPMedis)
        End Get
        Set(ByVal Value As SqlString)
            _KdPMedis = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled by SelectOne but never sent by Insert or Update.
    ''' </summary>
    Public Property NoJO() As SqlString
        Get
            Return (_NoJO)
        End Get
        Set(ByVal Value As SqlString)
            _NoJO = Value
        End Set
    End Property

    Public Property IsResepTunai() As Boolean
        Get
            Return _isreseptunai
        End Get
        Set(ByVal value As Boolean)
            _isreseptunai = value
        End Set
    End Property

    ''' <summary>
    ''' SelectOne does not load this property, and the status updates do not change it, so it holds
    ''' only what a caller assigned.
    ''' </summary>
    Public Property KdStatus As String
        Get
            Return _kdstatus
        End Get
        Set(value As String)
            _kdstatus = value
        End Set
    End Property

    ''' <summary>
    ''' A plain DateTime, DateTime.MinValue until assigned. UpdateProcessDateTimeRI writes the
    ''' column on the server but does not set this property.
    ''' </summary>
    Public Property ProcessDateTime() As DateTime
        Get
            Return _processDateTime
        End Get
        Set(value As DateTime)
            _processDateTime = value
        End Set
    End Property

    Public Property CompletedDateTime() As DateTime
        Get
            Return _completedDateTime
        End Get
        Set(value As DateTime)
            _completedDateTime = value
        End Set
    End Property

    Public Property TakenDateTime() As DateTime
        Get
            Return _takeDateTime
        End Get
        Set(value As DateTime)
            _takeDateTime = value
        End Set
    End Property

#End Region


End Class
End Namespace
