' Holds one prescription header row of fm_hdresep in typed fields and moves it to and from SQL
' Server, mostly through stored procedures and a few inline statements. Callers set the
' properties, Noresep first, and then call Insert, Update or Delete. To load a row, they set a key
' (Noresep, NobuktiRj, NobuktiMD or Noreg) and call one of the select methods, which fill the
' fields or return a DataTable. Each data method opens the shared _mainConnection, runs one
' command, and closes the connection in Finally. On an exception it publishes the exception
' through ExceptionManager and returns the function's default value (False, Nothing or an empty
' string) instead of throwing. The three status methods stamp stage times with the server clock
' directly on the stored row.
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Common
Imports DRAVANIX.Common.Helper
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.SystemFrameWork.BusinessRules
Namespace BussinessRules
''' <summary>
''' One instance is reused between calls, so the fields written by one method, such as _noresep set
''' by SelectOneByKey or every column loaded by SelectOne, become the input of the next call.
''' </summary>
Public Class resepHd
    Inherits BRInteractionBase

#Region " Class Member Declarations "
    ''' <summary>
    ''' SqlBoolean flags can hold SQL NULL as well as True and False. _posting is filled only by
    ''' SelectOne; Insert and Update send no posting parameter.
    ''' </summary>
    Private _posting, _batal, _ppn As SqlBoolean
    ''' <summary>
    ''' Most of these strings pass through setters that reject SqlString.Null; _kdgudang and
    ''' _kdpmedis accept null, so it reaches the database as NULL.
    ''' </summary>
    Private  _updater, _noresep, _kdpoli,_kdpmedis, _kdgudang, _tiperesep As SqlString
    ''' <summary>
    ''' NobuktiRj and NobuktiMD are the voucher keys that SelectOneByNobukti and
    ''' SelectOneByNobuktiMD look up.
    ''' </summary>
    Private _NoBuktiRJ As SqlString
    Private _NoBuktiMD As SqlString
    Private _noreg As SqlString
    Private _shift As SqlString
    Private _jamresep As SqlString
    Private _dokter As SqlString
    Private _tipepasien As SqlString
    Private _jnjual As SqlString
    Private _TipePenjualanResep As SqlString 
    ''' <summary>
    ''' SqlDateTime fields are sent as DateTime parameters; _tglresep also drives GetNewNoResep and
    ''' the status list filter.
    ''' </summary>
    Private _tglresep, _tglreg, _lupdate1 As SqlDateTime
    Private _fppn As SqlDouble
    Private _nocm, _kdjmbayar, _kdinstansi, _StatusCode As SqlString
    Private _nmInstansi, _nmjmbayar As SqlString
    Private _selesai As SqlBoolean
    Private _catatanKlinis As SqlString
    Private _NoJO As SqlString
    ''' <summary>
    ''' _kdstatus is a plain String that no data method here reads or writes; the status methods set
    ''' the kdstatus column on the server instead.
    ''' </summary>
    Private _kdstatus As String
    ''' <summary>
    ''' _resepfilter is read only by SelectListResepByKodeStatus.
    ''' </summary>
    Private _resepfilter As String 

    ''' <summary>
    ''' Plain DateTime values stay at DateTime.MinValue until assigned. SelectOne does not load
    ''' them, and the stamp methods use GETDATE() instead of these fields.
    ''' </summary>
    Dim _processDateTime As DateTime
    Dim _completedDateTime As DateTime
    Dim _takeDateTime As DateTime
#End Region

#Region " Class Property Declarations "
    ''' <summary>
    ''' Noresep is the key for SelectOne, Update, Delete, SelectForCetakEtiketRJ and the three stamp
    ''' methods. A SqlString.Null value throws ArgumentOutOfRangeException, and the same guard
    ''' repeats on most properties below. SelectOne and SelectOneByKey write the field directly and
    ''' skip this check.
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

    ''' <summary>
    ''' Set Tglresep before GetNewNoResep, because the generated number is computed from this date.
    ''' </summary>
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

    ''' <summary>
    ''' Sent as Char(4), so the stored time text holds at most four characters.
    ''' </summary>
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
    ''' Sent as Char(1): one character.
    ''' </summary>
    Public Property Shift() As SqlString
        Get
            Return (_shift)
        End Get
        Set(Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Shift", "Shift can't be NULL")
            Else
                _shift = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' No null guard here: a null NobuktiRj is sent to the database as NULL by Insert and Update.
    ''' </summary>
    Public Property NobuktiRj() As SqlString
        Get
            Return (_NoBuktiRJ)
        End Get
        Set(Value As SqlString)
            _NoBuktiRJ = Value
        End Set
    End Property

    ''' <summary>
    ''' Noreg is both a stored column and the filter of SelectAll_byNoreg.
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

    Public Property TglReg() As SqlDateTime
        Get
            Return (_tglreg)
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("TglReg", "TglReg can't be NULL")
            Else
                _tglreg = Value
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

    ''' <summary>
    ''' Changing Posting here has no effect on the database through this class, because no write
    ''' method sends it.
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

    ''' <summary>
    ''' Lupdate1 must be set before Insert or Update. The stamp methods overwrite the stored column
    ''' with server time but leave this field unchanged.
    ''' </summary>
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

    Public Property Kdpoli() As SqlString
        Get
            Return (_kdpoli)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdpoli", "Kdpoli can't be NULL")
            Else
                _kdpoli = Value
            End If
        End Set
    End Property

    Public Property Tiperesep() As SqlString
        Get
            Return (_tiperesep)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tiperesep", "Tiperesep can't be NULL")
            Else
                _tiperesep = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' PPn is sent as a bit; FPPn carries the accompanying number.
    ''' </summary>
    Public Property PPn() As SqlBoolean
        Get
            Return (_ppn)
        End Get
        Set(ByVal Value As SqlBoolean)
            _ppn = Value
        End Set
    End Property
    ''' <summary>
    ''' FPPn rejects null, so a value has to be assigned explicitly; SelectOne fills it only when
    ''' the column is not NULL.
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
    ''' <summary>
    ''' Kdgudang accepts null, and its parameter is declared nullable as Char(5).
    ''' </summary>
    Public Property Kdgudang() As SqlString
        Get
            Return (_kdgudang)
        End Get
        Set(ByVal Value As SqlString)
            _kdgudang = Value
        End Set
    End Property

    Public Property Tipepasien() As SqlString
        Get
            Return (_tipepasien)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tipepasien", "Tiperesep can't be NULL")
            Else
                _tipepasien = Value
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

    Public Property nminstansi() As SqlString
        Get
            Return (_nmInstansi)
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nminstansi", "nminstansi can't be NULL")
            Else
                _nmInstansi = Value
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
    ''' <summary>
    ''' TipePenjualanResep accepts null and is sent as VarChar(20) with a nullable parameter.
    ''' </summary>
    Public Property TipePenjualanResep() As SqlString
        Get
            Return (_TipePenjualanResep)
        End Get
        Set(ByVal Value As SqlString)
            _TipePenjualanResep = Value
        End Set
    End Property

    Public Property selesai() As SqlBoolean
        Get
            Return (_selesai)
        End Get
        Set(ByVal Value As SqlBoolean)
            _selesai = Value
        End Set
    End Property

    ''' <summary>
    ''' SelectOne loads CatatanKlinis, but neither Insert nor Update sends it, so setting it does
    ''' not persist anything.
    ''' </summary>
    Public Property CatatanKlinis() As SqlString
        Get
            Return (_catatanKlinis)
        End Get
        Set(ByVal Value As SqlString)
            _catatanKlinis = Value
        End Set
    End Property

    ''' <summary>
    ''' NobuktiMD has no null guard; it is the lookup key of SelectOneByNobuktiMD and is also sent
    ''' by Insert and Update.
    ''' </summary>
    Public Property NobuktiMD() As SqlString
        Get
            Return (_NoBuktiMD)
        End Get
        Set(Value As SqlString)
            _NoBuktiMD = Value
        End Set
    End Property
    ''' <summary>
    ''' KdPMedis is sent by value only, so its SQL type is inferred from the SqlString.
    ''' </summary>
    Public Property KdPMedis() As SqlString
        Get
            Return (_kdpmedis)
        End Get
        Set(Value As SqlString)
            _kdpmedis = Value
        End Set
    End Property

    ''' <summary>
    ''' NoJO is read-only in practice: SelectOne loads it, and no write method sends it.
    ''' </summary>
    Public Property NoJO() As SqlString
        Get
            Return (_NoJO)
        End Get
        Set(Value As SqlString)
            _NoJO = Value
        End Set
    End Property

    Public Property StatusCode() As SqlString
        Get
            Return (_StatusCode)
        End Get
        Set(Value As SqlString)
            _StatusCode = Value
        End Set
    End Property

    Public Property KdStatus() As String
        Get
            Return (_kdstatus)
        End Get
        Set(Value As String)
            _kdstatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Set Resepfilter before SelectListResepByKodeStatus. A Nothing value makes SqlClient treat
    ''' that parameter as not supplied.
    ''' </summary>
    Public Property Resepfilter() As String
        Get
            Return (_resepfilter)
        End Get
        Set(Value As String)
            _resepfilter = Value
        End Set
    End Property
    ''' <summary>
    ''' These three timestamps are plain properties. The stamp methods below neither read them nor
    ''' refresh them.
    ''' </summary>
    Public Property ProcessDateTime() As DateTime
        Get
            Return _processDateTime
        End Get
        Set(ByVal value As DateTime)
            _processDateTime = value
        End Set
    End Property

    Public Property CompletedDateTime() As DateTime
        Get
            Return _completedDateTime
        End Get
        Set(ByVal value As DateTime)
            _completedDateTime = value
        End Set
    End Property

    Public Property TakenDateTime() As DateTime
        Get
            Return _takeDateTime
        End Get
        Set(ByVal value As DateTime)
            _takeDateTime = value
        End Set
    End Property
#End Region

#Region " Class Method Declarations "
    ''' <summary>
    ''' No connection string is assigned here, so the caller sets ConnectionString before any data
    ''' method runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores the string through the inherited ConnectionString property.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        Me.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Writes every header field except batal, posting, CatatanKlinis and NoJO through
    ''' spfm_ResepHD_Insert. Noresep is sent exactly as set and is not generated here. The method
    ''' returns True once ExecuteNonQuery completes, whatever the row count. On an exception it
    ''' publishes it and returns False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim CmdHdResep As New SqlCommand

        CmdHdResep.CommandText = "spfm_ResepHD_Insert"
        CmdHdResep.CommandType = CommandType.StoredProcedure
        CmdHdResep.Connection = _mainConnection

        Try
            'isi parameter-parameternya dari property-property yg ada
            CmdHdResep.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
            ' The DateTime parameters declare precision 23 and scale 3 as metadata; the value is
            ' the SqlDateTime field.
            CmdHdResep.Parameters.Add(New SqlParameter("@datglresep", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglresep))
            CmdHdResep.Parameters.Add(New SqlParameter("@sjamresep", SqlDbType.Char, 4, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jamresep))
            CmdHdResep.Parameters.Add(New SqlParameter("@sshift", SqlDbType.Char, 1, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _shift))
            ' A parameter built from a name and value alone infers its type from the SqlString
            ' (NVarChar). A null field is sent as NULL.
            CmdHdResep.Parameters.Add(New SqlParameter("@NobuktiRj", _NoBuktiRJ))
            CmdHdResep.Parameters.Add(New SqlParameter("@NobuktiMD", _NoBuktiMD))
            CmdHdResep.Parameters.Add(New SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noreg))
            CmdHdResep.Parameters.Add(New SqlParameter("@datglreg", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglreg))
            CmdHdResep.Parameters.Add(New SqlParameter("@sdokter", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _dokter))
            CmdHdResep.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate1))
            CmdHdResep.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            CmdHdResep.Parameters.Add(New SqlParameter("@skdpoli", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdpoli))
            CmdHdResep.Parameters.Add(New SqlParameter("@skdpmedis", _kdpmedis))
            CmdHdResep.Parameters.Add(New SqlParameter("@stiperesep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tiperesep))
            CmdHdResep.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ppn))
            CmdHdResep.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _fppn))
            ' Here the isNullable argument is True, unlike most neighbours. The same holds for
            ' @stipepasien and @stipepenjualanresep.
            CmdHdResep.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdgudang))
            CmdHdResep.Parameters.Add(New SqlParameter("@stipepasien", SqlDbType.Char, 10, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tipepasien))
            CmdHdResep.Parameters.Add(New SqlParameter("@sjnjual", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jnjual))
            CmdHdResep.Parameters.Add(New SqlParameter("@nocm", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nocm))
            CmdHdResep.Parameters.Add(New SqlParameter("@kdjmbayar", SqlDbType.Char, 3, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdjmbayar))
            CmdHdResep.Parameters.Add(New SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdinstansi))

            CmdHdResep.Parameters.Add(New SqlParameter("@stipepenjualanresep", SqlDbType.VarChar, 20, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _TipePenjualanResep))
            ' @selesai appears only in Insert.
            CmdHdResep.Parameters.Add(New SqlParameter("@selesai", _selesai))



            ' The connection opens only after every parameter is built. An error while building
            ' parameters therefore still reaches the Catch, and Finally closes the connection.
            _mainConnection.Open()
            CmdHdResep.ExecuteNonQuery()

            ' Finally still runs after this Return, so the connection is closed and the command
            ' disposed before the caller sees True.
            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            CmdHdResep.Dispose()
        End Try
    End Function

    Public Overrides Function Update() As Boolean
        Dim CmdHdResep As New SqlCommand

        CmdHdResep.CommandText = "spfm_ResepHD_Update"
        CmdHdResep.CommandType = CommandType.StoredProcedure
        CmdHdResep.Connection = _mainConnection

        Try
            'isi parameter-parameternya dari property-property yg ada
            CmdHdResep.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
            CmdHdResep.Parameters.Add(New SqlParameter("@datglresep", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglresep))
            CmdHdResep.Parameters.Add(New SqlParameter("@sjamresep", SqlDbType.Char, 4, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jamresep))
            CmdHdResep.Parameters.Add(New SqlParameter("@sshift", SqlDbType.Char, 1, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _shift))
            CmdHdResep.Parameters.Add(New SqlParameter("@NobuktiRj", _NoBuktiRJ))
            CmdHdResep.Parameters.Add(New SqlParameter("@NobuktiMD", _NoBuktiMD))
            CmdHdResep.Parameters.Add(New SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noreg))
            CmdHdResep.Parameters.Add(New SqlParameter("@datglreg", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglreg))
            CmdHdResep.Parameters.Add(New SqlParameter("@sdokter", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _dokter))
            CmdHdResep.Parameters.Add(New SqlParameter("@bbatal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal))
            CmdHdResep.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate1))
            CmdHdResep.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            CmdHdResep.Parameters.Add(New SqlParameter("@skdpoli", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdpoli))
            CmdHdResep.Parameters.Add(New SqlParameter("@skdpmedis", _kdpmedis))
            CmdHdResep.Parameters.Add(New SqlParameter("@stiperesep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tiperesep))
            CmdHdResep.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ppn))
            CmdHdResep.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _fppn))
            CmdHdResep.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdgudang))
            CmdHdResep.Parameters.Add(New SqlParameter("@stipepasien", SqlDbType.Char, 10, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tipepasien))
            CmdHdResep.Parameters.Add(New SqlParameter("@sjnjual", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jnjual))
            CmdHdResep.Parameters.Add(New SqlParameter("@nocm", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nocm))
            CmdHdResep.Parameters.Add(New SqlParameter("@kdjmbayar", SqlDbType.Char, 3, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdjmbayar))
            CmdHdResep.Parameters.Add(New SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdinstansi))
            CmdHdResep.Parameters.Add(New SqlParameter("@stipepenjualanresep", SqlDbType.VarChar, 20, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _TipePenjualanResep))

            _mainConnection.Open()
            CmdHdResep.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            CmdHdResep.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Deletion is keyed on _noresep alone. A Noresep that matches nothing still returns True.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim CmdHdResep As New SqlCommand

        CmdHdResep.CommandText = "spfm_ResepHD_Delete"
        CmdHdResep.CommandType = CommandType.StoredProcedure
        CmdHdResep.Connection = _mainConnection

        Try
            'isi parameter-parameternya dari property-property yg ada
            CmdHdResep.Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
            _mainConnection.Open()
            CmdHdResep.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            CmdHdResep.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The Noresep argument, not the field, selects the row. The local _posting hides the class
    ''' field, so the field stays untouched. For example, a result row with posting 1 gives True; no
    ''' row gives False. A NULL posting makes CBool throw, so the exception is published and the
    ''' method returns False.
    ''' </summary>
    Public Function Isterimapostingresep(Noresep As String) As Boolean
        Dim CmdHdResep As New SqlCommand
        Dim nTable As New DataTable("fm_hdresep")
        Dim nAdapter As SqlDataAdapter
        Dim _posting As Boolean
        CmdHdResep.CommandText = "ispostingreseprj"
        CmdHdResep.CommandType = CommandType.StoredProcedure

        ' The adapter wraps the same command object, so attaching the connection afterwards still
        ' applies to Fill.
        nAdapter = New SqlDataAdapter(CmdHdResep)
        CmdHdResep.Connection = _mainConnection

        Try
            CmdHdResep.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, Noresep))
            _mainConnection.Open()
            nAdapter.Fill(nTable)
            If nTable.Rows.Count > 0 Then
                _posting = CBool(nTable.Rows(0).Item("posting"))
            End If
            ' The local _posting starts at False, which is what an empty result returns.
            Return _posting    
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            CmdHdResep.Dispose()
            nAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Asks the helper for a new number using _mainConnection, a fixed code and _tglresep. The
    ''' result is returned only: _noresep is not assigned, so the caller must put it into Noresep
    ''' before Insert. If the helper throws, the empty string set first is returned.
    ''' </summary>
    Public Function GetNewNoResep() As String
        GetNewNoResep = ""
        Try
            GetNewNoResep = DRAVANIX.Medinfras.Common.Helper.GenerateTransactionNo(_mainConnection, "703", _tglresep)

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns every row that spfm_ResepHD_SelectAll yields, or Nothing after a published error; no
    ''' fields are changed.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim CmdHdResep As New SqlCommand
        Dim tableResepHD As New DataTable("fm_hdresep")
        Dim AdapterResepHd As SqlDataAdapter

        CmdHdResep.CommandText = "spfm_ResepHD_SelectAll"
        CmdHdResep.CommandType = CommandType.StoredProcedure

        AdapterResepHd = New SqlDataAdapter(CmdHdResep)
        CmdHdResep.Connection = _mainConnection

        Try
            _mainConnection.Open()
            AdapterResepHd.Fill(tableResepHD)

            Return tableResepHd

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            CmdHdResep.Dispose()
            AdapterResepHd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current Noresep into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The lookup uses whatever _noresep currently holds, so set Noresep, or let SelectOneByKey
        ' set it, before calling.
        Dim table As DataTable = ExecuteTable("spfm_ResepHD_SelectOne", New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each column is copied only when it is not DBNull, so a NULL column keeps the
                ' field's earlier value. For example, loading a prescription with NoJO "A" and
                ' then one whose NoJO is NULL leaves NoJO as "A". These assignments bypass the
                ' property setters and their null guards.
                If Not IsDBNull(.Item("noresep")) Then _noresep = CStr(.Item("noresep"))
                If Not IsDBNull(.Item("tglresep")) Then _tglresep = CDate(.Item("tglresep"))
                If Not IsDBNull(.Item("jamresep")) Then _jamresep = CStr(.Item("jamresep"))
                If Not IsDBNull(.Item("shift")) Then _shift = CStr(.Item("shift"))
                If Not IsDBNull(.Item("NobuktiRj")) Then _NoBuktiRJ = CStr(.Item("NobuktiRj"))
                If Not IsDBNull(.Item("NobuktiMD")) Then _NoBuktiMD = CStr(.Item("NobuktiMD"))
                If Not IsDBNull(.Item("noreg")) Then _noreg = CStr(.Item("noreg"))
                If Not IsDBNull(.Item("tglreg")) Then _tglreg = CDate(.Item("tglreg"))
                If Not IsDBNull(.Item("dokter")) Then _dokter = CStr(.Item("dokter"))
                If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("kdpoli")) Then _kdpoli = CStr(.Item("kdpoli"))
                If Not IsDBNull(.Item("kdpmedis")) Then _kdpmedis = CStr(.Item("kdpmedis"))
                If Not IsDBNull(.Item("tiperesep")) Then _tiperesep = CStr(.Item("tiperesep"))
                ' CBool turns the bit column into Boolean, which widens to SqlBoolean; CDbl below
                ' does the same for fppn into SqlDouble.
                If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                If Not IsDBNull(.Item("tipepasien")) Then _tipepasien = CStr(.Item("tipepasien"))
                If Not IsDBNull(.Item("jnjual")) Then _jnjual = CStr(.Item("jnjual"))
                If Not IsDBNull(.Item("nocm")) Then _nocm = CStr(.Item("nocm"))
                If Not IsDBNull(.Item("kdjmbayar")) Then _kdjmbayar = CStr(.Item("kdjmbayar"))
                If Not IsDBNull(.Item("kdinstansi")) Then _kdinstansi = CStr(.Item("kdinstansi"))
                If Not IsDBNull(.Item("tipepenjualanresep")) Then _TipePenjualanResep = CStr(.Item("tipepenjualanresep"))
                If Not IsDBNull(.Item("selesai")) Then _selesai = CBool(.Item("selesai"))
                If Not IsDBNull(.Item("batal")) Then _batal = CBool(.Item("batal"))
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                If Not IsDBNull(.Item("catatanKlinis")) Then _catatanKlinis = CStr(.Item("catatanKlinis"))
                If Not IsDBNull(.Item("NoJO")) Then _NoJO = CStr(.Item("NoJO"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Filters by _noreg, so set Noreg first. The table is Nothing after a published error.
    ''' </summary>
    Public Function SelectAll_byNoreg() As DataTable
        Dim CmdHdResep As New SqlCommand
        Dim tableResepHD As New DataTable("fm_hdresep")
        Dim AdapterResepHd As SqlDataAdapter

        CmdHdResep.CommandText = "spfm_ResepHD_SelectAll_byNoreg"
        CmdHdResep.CommandType = CommandType.StoredProcedure

        AdapterResepHd = New SqlDataAdapter(CmdHdResep)
        CmdHdResep.Connection = _mainConnection

        Try
            CmdHdResep.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noreg))
            _mainConnection.Open()
            AdapterResepHd.Fill(tableResepHD)

            Return tableResepHd

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            CmdHdResep.Dispose()
            AdapterResepHd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Rows for label printing of the current Noresep. Parameters.Add(name, value) infers the SQL
    ''' type from the SqlString.
    ''' </summary>
    Public Function SelectForCetakEtiketRJ() As DataTable
        Dim cmd As New SqlCommand
        Dim tbl As New DataTable("spfm_SelectForCetakEtiketRJ")
        Dim adapt As SqlDataAdapter

        cmd.CommandText = "spfm_SelectForCetakEtiketRJ"
        cmd.CommandType = CommandType.StoredProcedure

        adapt = New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add("@noresep", _noresep)
            _mainConnection.Open()
            adapt.Fill(tbl)

            Return tbl
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            adapt.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Filters by the current Tglresep, StatusCode and Resepfilter, all read from fields at call
    ''' time. A null SqlString is sent as NULL, while an unset Resepfilter (Nothing) is not sent at
    ''' all.
    ''' </summary>
    Public Function SelectListResepByKodeStatus() As DataTable
        Dim cmd As New SqlCommand
        Dim tbl As New DataTable("spfm_UbahStatusResep")
        Dim adapt As SqlDataAdapter

        cmd.CommandText = "spfm_UbahStatusResep"
        cmd.CommandType = CommandType.StoredProcedure

        adapt = New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add("@tglresep", _tglresep)
            cmd.Parameters.Add("@StatusCode", _StatusCode)
            cmd.Parameters.Add("@resepfilter", _resepfilter)


            _mainConnection.Open()
            adapt.Fill(tbl)

            Return tbl
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            adapt.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The prescription of outpatient voucher NobuktiRj, read into the fields by SelectOne.
    ''' </summary>
    Public Function SelectOneByNobukti() As DataTable
        Return SelectOneByKey("spfm_ResepHD_SelectOneByNobukti", New SqlParameter("@snobuktirj", _NoBuktiRJ))
    End Function

    ''' <summary>
    ''' The prescription of support-service voucher NobuktiMD, read into the fields by SelectOne.
    ''' </summary>
    Public Function SelectOneByNobuktiMD() As DataTable
        Return SelectOneByKey("spfm_ResepHD_SelectOneByNobuktiMD", New SqlParameter("@snobuktimd", _NoBuktiMD))
    End Function

    ''' <summary>
    ''' Finds the prescription number through a voucher and then reads that prescription with
    ''' SelectOne; no row leaves the fields as they were.
    ''' </summary>
    Private Function SelectOneByKey(ByVal procName As String, ByVal key As SqlParameter) As DataTable
        ' ExecuteTable here runs the voucher lookup, whose first row must carry a noresep column.
        Dim table As DataTable = ExecuteTable(procName, key)
        If table Is Nothing OrElse table.Rows.Count = 0 Then Return table
        ' _noresep is overwritten before SelectOne runs. If SelectOne then finds no row or fails,
        ' Noresep still holds the number found through the voucher.
        _noresep = ProcessNull.GetString(table.Rows(0)("noresep"))
        ' The caller gets SelectOne's table for the prescription, not the voucher lookup table.
        Return SelectOne(DRAVANIXRecStatus.CurrentRecord)
    End Function

    ''' <summary>
    ''' True as soon as spfm_CheckIsRJBayar returns at least one row, whatever the row contains.
    ''' Zero rows give False, and a published exception also leaves False.
    ''' </summary>
    Public Function IsBayar(ByVal noresep As String) As Boolean
        Dim cmd As New SqlCommand
        Dim tbl As New DataTable("IsBayar")
        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "spfm_CheckIsRJBayar"
        cmd.Parameters.Add("@noresep", noresep)

        Try
            ' The connection is opened before being attached to the command; both happen before
            ' Fill, which is all the order requires.
            _mainConnection.Open()
            cmd.Connection = _mainConnection

            Dim adapt As New SqlDataAdapter(cmd)
            adapt.Fill(tbl)
            If tbl.Rows.Count > 0 Then
                IsBayar = True
            Else
                IsBayar = False
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads posting directly with parameterised SQL. It returns True only when a row exists and
    ''' its posting value converts to 0. For example, posting 0 gives True, posting 1 gives False,
    ''' and no row gives False. A NULL posting makes CDec throw, so the exception is published and
    ''' the method returns False.
    ''' </summary>
    Public Function getIsNotPosted(ByVal noresep As String) As Boolean
        Dim cmd As New SqlCommand
        Dim tbl As New DataTable("Resep")
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "select posting from fm_hdresep where noresep=@noresep"
        ' If(noresep, "") turns Nothing into an empty string, so the parameter always carries a
        ' value; AddWithValue infers NVarChar.
        cmd.Parameters.AddWithValue("@noresep", If(noresep, ""))
        cmd.Connection = _mainConnection

        Try
            _mainConnection.Open()
            Dim adhasil As New SqlDataAdapter(cmd)
            adhasil.Fill(tbl)
            If tbl.Rows.Count > 0 Then
                If CDec(tbl.Rows(0).Item(0)) = 0 Then
                    getIsNotPosted = True
                Else
                    getIsNotPosted = False
                End If
            Else
                getIsNotPosted = False
            End If
        Catch ex As Exception
            DRAVANIX.Common.ExceptionManager.Publish(ex)
        Finally
            cmd.Dispose()
            _mainConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Stamps ProcessDateTime and lupdate1 with the server clock and sets kdstatus to '0002' for
    ''' _noresep in one statement. True is returned even when no row matches. Local fields,
    ''' including Lupdate1 and ProcessDateTime, are not refreshed.
    ''' </summary>
    Public Function UpdateProcessDateTimeRJ() As Boolean
        Dim cmd As New SqlCommand

        cmd.CommandText = "UPDATE fm_hdresep SET ProcessDateTime = GETDATE(), kdstatus = '0002', lupdate1 = GETDATE() WHERE noresep = @noresep"
        cmd.CommandType = CommandType.Text
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))

            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same shape as UpdateProcessDateTimeRJ, but it sets CompletedDateTime and kdstatus '0003'.
    ''' Nothing here checks that the earlier stamp was made first.
    ''' </summary>
    Public Function UpdateCompletedDateTimeRJ() As Boolean
        Dim cmd As New SqlCommand

        cmd.CommandText = "UPDATE fm_hdresep SET CompletedDateTime = GETDATE(), kdstatus = '0003', lupdate1 = GETDATE() WHERE noresep = @noresep"
        cmd.CommandType = CommandType.Text
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))

            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sets TakenDateTime and kdstatus '0004' the same way. Like the other two stamps, it can run
    ''' in any order and any number of times, and each call overwrites the previous server time.
    ''' </summary>
    Public Function UpdateTakenDateTimeRJ() As Boolean
        Dim cmd As New SqlCommand

        cmd.CommandText = "UPDATE fm_hdresep SET TakenDateTime = GETDATE(), kdstatus = '0004', lupdate1 = GETDATE() WHERE noresep = @noresep"
        cmd.CommandType = CommandType.Text
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))

            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function

#End Region
End Class
End Namespace
