' Reads and writes order header rows through stored procedures, and also reads single order lines
' into a separate set of line fields. Callers set the header properties and then call Insert,
' Update or Delete, which send those fields as parameters; SelectOne and the other loading methods
' go the other way, copying the first returned row back into the fields. All methods share the
' inherited _mainConnection, each opening it and closing it in Finally. They report failure by
' publishing the exception and returning False, Nothing or Null instead of throwing.
' NewTransactionNumber builds the next order number from the highest number stored for a date.
Imports System
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports System.Data.SqlTypes
Imports System.Text
Namespace BussinessRules
Public Class pesananHD
    Inherits BRInteractionBase
    ''' <summary>
    ''' No setter in this class checks for Null, so any field may still hold its type's Null default
    ''' when Insert or Update sends it.
    ''' </summary>
    Private _posting As SqlTypes.SqlBoolean
	Private _postingtrm As SqlTypes.SqlBoolean
	Private _ppn As SqlTypes.SqlBoolean
	Private _updater As SqlTypes.SqlString
	Private _lupdate2 As SqlTypes.SqlString
	Private _tglpesan As SqlTypes.SqlDateTime
	Private _tglkirim As SqlTypes.SqlDateTime
	Private _tglExpired As SqlTypes.SqlDateTime
	Private _lupdate1 As SqlTypes.SqlDateTime
	Private _kdsupplier As SqlTypes.SqlString
	Private _nopesan As SqlTypes.SqlString
	Private _kdStatusPO As SqlTypes.SqlString
	Private _kdpesan As SqlTypes.SqlString
	Private _catatan As SqlTypes.SqlString
	Private _tofpay As SqlTypes.SqlString
	Private _namasupplier As SqlTypes.SqlString
	Private _kdbarang As SqlTypes.SqlString
	Private _nmdesc1 As SqlTypes.SqlString
	Private _fob As SqlTypes.SqlString
	''' <summary>
	''' The fields ending in dt, together with satuankc and satuanbs, describe one order line; only
	''' SelectByCounter fills them, and Insert and Update do not send them.
	''' </summary>
	Private _postingdt As SqlTypes.SqlBoolean
	Private _bonusdt As SqlTypes.SqlBoolean
	Private _ppndt As SqlTypes.SqlBoolean
	Private _deactivatedt As SqlTypes.SqlBoolean
	Private _nopesandt As SqlTypes.SqlString
	Private _kdbarangdt As SqlTypes.SqlString
	Private _satuandt As SqlTypes.SqlString
	Private _satuankc As SqlTypes.SqlString
	Private _satuanbs As SqlTypes.SqlString
    ''' <summary>
    ''' _novoucher is the only input of SelectByNoVoucher and SelectForSalinUangMuka, and no method
    ''' here loads it from a row, so the caller must set NoVoucher.
    ''' </summary>
    Private _novoucher as SqlTypes.SqlString
	Private _diskonpcdt As SqlTypes.SqlDouble
	Private _qtysisa As SqlTypes.SqlDouble
	Private _faktordt As SqlTypes.SqlDouble
	Private _fppn As SqlTypes.SqlDouble
	Private _diskonpc As SqlTypes.SqlDouble
	Private _hargadt As SqlTypes.SqlMoney
	Private _kurs As SqlTypes.SqlMoney
	Private _hargaawal As SqlTypes.SqlMoney
	Private _qtyawal As SqlTypes.SqlMoney
	Private _diskonpc1awal As SqlTypes.SqlMoney
	Private _diskonpc2awal As SqlTypes.SqlMoney
	Private _catatandt As SqlTypes.SqlString
	Private _counterdt As SqlTypes.SqlGuid
    Private _uangmuka As SqlTypes.SqlMoney
    Private _diskonrp As SqlTypes.SqlMoney
	Private _syaratbayar As SqlTypes.SqlString
	Private _matauang As SqlTypes.SqlString
	Private _Ex As Exception

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the given connection string through the inherited ConnectionString property before
    ''' any method of this object runs.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Adds the 23 header fields as parameters and runs the insert procedure. Returns True once
    ''' ExecuteNonQuery finishes, whatever row count it reports; on any exception the error is
    ''' published and the function ends without a Return, which for Boolean gives False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_PesananHD_Insert"

        ' mengeset SqlCommand yang akan dijalankan
        cmdToExecute.CommandType = CommandType.StoredProcedure


        ' Menjalankan query
        cmdToExecute.Connection = _mainConnection

        Try
            ' Parameters are added by name with Add(name, value), so each SQL type is inferred
            ' from its SqlTypes value; a field still at Null is sent as a database null.
            cmdToExecute.Parameters.Add("@snopesan", _nopesan)
            cmdToExecute.Parameters.Add("@skdsupplier", _kdsupplier)
            cmdToExecute.Parameters.Add("@datglpesan", _tglpesan)
            cmdToExecute.Parameters.Add("@datglkirim", _tglkirim)
            cmdToExecute.Parameters.Add("@datglexpired", _tglExpired)
            cmdToExecute.Parameters.Add("@kdStatusPO", _kdStatusPO)
            cmdToExecute.Parameters.Add("@skdpesan", _kdpesan)
            cmdToExecute.Parameters.Add("@stofpay", _tofpay)
            cmdToExecute.Parameters.Add("@scatatan", _catatan)
            cmdToExecute.Parameters.Add("@bppn", _ppn)
            cmdToExecute.Parameters.Add("@fppn", _fppn)
            cmdToExecute.Parameters.Add("@bposting", _posting)
            cmdToExecute.Parameters.Add("@bpostingtrm", _postingtrm)
            cmdToExecute.Parameters.Add("@fob", _fob)
            cmdToExecute.Parameters.Add("@dalupdate1", _lupdate1)
            cmdToExecute.Parameters.Add("@slupdate2", _lupdate2)
            cmdToExecute.Parameters.Add("@supdater", _updater)
            cmdToExecute.Parameters.Add("@uangmuka", _uangmuka)
            cmdToExecute.Parameters.Add("@diskonpc", _diskonpc)
            cmdToExecute.Parameters.Add("@diskonrp", _diskonrp)
            cmdToExecute.Parameters.Add("@syaratbayar", _syaratbayar)
            cmdToExecute.Parameters.Add("@matauang", _matauang)
            cmdToExecute.Parameters.Add("@kurs", _kurs)
            ' Open sits after the parameters and inside Try, so a failed Open is published and
            ' Finally still closes the connection.
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends exactly the same 23 parameters as Insert, so a new header field must be added to both
    ''' lists; the result follows the same True/False rule as Insert.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_PesananHD_Update"

        ' mengeset SqlCommand yang akan dijalankan
        cmdToExecute.CommandType = CommandType.StoredProcedure


        ' Menjalankan query
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add("@snopesan", _nopesan)
            cmdToExecute.Parameters.Add("@skdsupplier", _kdsupplier)
            cmdToExecute.Parameters.Add("@datglpesan", _tglpesan)
            cmdToExecute.Parameters.Add("@datglkirim", _tglkirim)
            cmdToExecute.Parameters.Add("@datglexpired", _tglExpired)
            cmdToExecute.Parameters.Add("@kdStatusPO", _kdStatusPO)
            cmdToExecute.Parameters.Add("@skdpesan", _kdpesan)
            cmdToExecute.Parameters.Add("@stofpay", _tofpay)
            cmdToExecute.Parameters.Add("@scatatan", _catatan)
            cmdToExecute.Parameters.Add("@bppn", _ppn)
            cmdToExecute.Parameters.Add("@fppn", _fppn)
            cmdToExecute.Parameters.Add("@bposting", _posting)
            cmdToExecute.Parameters.Add("@bpostingtrm", _postingtrm)
            cmdToExecute.Parameters.Add("@fob", _fob)
            cmdToExecute.Parameters.Add("@dalupdate1", _lupdate1)
            cmdToExecute.Parameters.Add("@slupdate2", _lupdate2)
            cmdToExecute.Parameters.Add("@supdater", _updater)
            cmdToExecute.Parameters.Add("@uangmuka", _uangmuka)
            cmdToExecute.Parameters.Add("@diskonpc", _diskonpc)
            cmdToExecute.Parameters.Add("@diskonrp", _diskonrp)
            cmdToExecute.Parameters.Add("@syaratbayar", _syaratbayar)
            cmdToExecute.Parameters.Add("@matauang", _matauang)
            cmdToExecute.Parameters.Add("@kurs", _kurs)
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends only Nopesan, so set that property before calling; it returns True or False as Insert
    ''' does.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_PesananHD_Delete"

        ' mengeset SqlCommand yang akan dijalankan
        cmdToExecute.CommandType = CommandType.StoredProcedure


        ' Menjalankan query
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add("@snopesan", _nopesan)
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns every row the procedure gives, in a table named fm_hdpesan, or Nothing when an
    ''' exception was published, since the Catch path has no Return.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        ' nama stored procedurenya
        cmdToExecute.CommandText = "spfm_PesananHD_SelectAll"

        ' mengeset SqlCommand yang akan dijalankan
        cmdToExecute.CommandType = CommandType.StoredProcedure


        ' membuat Sqladapter untuk menampung hasil dari stored procedure di atas
        Dim result As New DataTable("fm_hdpesan")
        Dim adapter As New SqlDataAdapter(cmdToExecute)

        ' Menjalankan query
        cmdToExecute.Connection = _mainConnection

        Try
            _mainConnection.Open()
            adapter.Fill(result)
            Return result
        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current Nopesan into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' ExecuteTable runs the procedure with a single @snopesan parameter taken from the current
        ' _nopesan.
        Dim table As DataTable = ExecuteTable("spfm_PesananHD_SelectOne", New SqlParameter("@snopesan", _nopesan))
        ' With no table or no rows the fields are left untouched, so values from an earlier load
        ' stay in place.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each column is copied only when it is not DBNull, so a null column leaves the
                ' field's previous value rather than setting it to Null. The CStr, CDate, CDbl,
                ' CBool and CDec results convert implicitly to the matching SqlTypes field.
                If Not IsDBNull(.Item("nopesan")) Then _nopesan = CStr(.Item("nopesan"))
                If Not IsDBNull(.Item("kdsupplier")) Then _kdsupplier = CStr(.Item("kdsupplier"))
                If Not IsDBNull(.Item("tglpesan")) Then _tglpesan = CDate(.Item("tglpesan"))
                If Not IsDBNull(.Item("tglkirim")) Then _tglkirim = CDate(.Item("tglkirim"))
                If Not IsDBNull(.Item("tglexpired")) Then _tglExpired = CDate(.Item("tglexpired"))
                If Not IsDBNull(.Item("kdStatusPO")) Then _kdStatusPO = CStr(.Item("kdStatusPO"))
                If Not IsDBNull(.Item("kdpesan")) Then _kdpesan = CStr(.Item("kdpesan"))
                If Not IsDBNull(.Item("tofpay")) Then _tofpay = CStr(.Item("tofpay"))
                If Not IsDBNull(.Item("catatan")) Then _catatan = CStr(.Item("catatan"))
                If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                If Not IsDBNull(.Item("postingtrm")) Then _postingtrm = CBool(.Item("postingtrm"))
                If Not IsDBNull(.Item("fob")) Then _fob = CStr(.Item("fob"))
                If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                If Not IsDBNull(.Item("lupdate2")) Then _lupdate2 = CStr(.Item("lupdate2"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("uangmuka")) Then _uangmuka = CDec(.Item("uangmuka"))
                If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
                If Not IsDBNull(.Item("diskonrp")) Then _diskonrp = CDec(.Item("diskonrp"))
                If Not IsDBNull(.Item("syaratbayar")) Then _syaratbayar = CStr(.Item("syaratbayar"))
                If Not IsDBNull(.Item("matauang")) Then _matauang = CStr(.Item("matauang"))
                If Not IsDBNull(.Item("kurs")) Then _kurs = CDec(.Item("kurs"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Queries by NoVoucher rather than Nopesan and only returns the rows; unlike SelectOne, it
    ''' copies nothing into the fields. Returns Nothing after a published error.
    ''' </summary>
    Public Overloads Function SelectByNoVoucher() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        ' nama stored procedurenya
        cmdToExecute.CommandText = "spfm_PesananHD_SelectByNoVoucher"

        ' mengeset SqlCommand yang akan dijalankan
        cmdToExecute.CommandType = CommandType.StoredProcedure


        ' membuat Sqladapter untuk menampung hasil dari stored procedure di atas
        Dim result As New DataTable("lg_hdpesan")
        Dim adapter As New SqlDataAdapter(cmdToExecute)

        ' Menjalankan query
        cmdToExecute.Connection = _mainConnection

        Try
            ' The parameter is named @novoucher here but @snovoucher in SelectForSalinUangMuka,
            ' though both read _novoucher.
            cmdToExecute.Parameters.Add("@novoucher", _novoucher)
            _mainConnection.Open()
            adapter.Fill(result)
            Return result
        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Runs a different procedure with the same NoVoucher input and returns its rows unchanged,
    ''' also in a table named lg_hdpesan; it returns Nothing after a published error.
    ''' </summary>
    Public Function SelectForSalinUangMuka() As  DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        ' nama stored procedurenya
        cmdToExecute.CommandText = "spfm_Faktur_SalinUangMuka"

        ' mengeset SqlCommand yang akan dijalankan
        cmdToExecute.CommandType = CommandType.StoredProcedure


        ' membuat Sqladapter untuk menampung hasil dari stored procedure di atas
        Dim result As New DataTable("lg_hdpesan")
        Dim adapter As New SqlDataAdapter(cmdToExecute)

        ' Menjalankan query
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add("@snovoucher", _novoucher)
            _mainConnection.Open()
            adapter.Fill(result)
            Return result
        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The next order number for tglTrans, the same as Me(tglTrans).
    ''' </summary>
    Public Function SNoPesan(ByVal tglTrans As DateTime) As SqlString
        ' Passes tglTrans straight through, so it returns Null in the same cases as the property.
        Return NewTransactionNumber(tglTrans)
    End Function

    ''' <summary>
    ''' Indexed default property, so obj(tglTrans) calls it. It reads the highest stored number for
    ''' the date and returns PS, then the two-digit year of tglTrans, then a six-digit sequence one
    ''' higher than the last six characters of that number.
    ''' </summary>
    Default Public Overloads ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlString
        Get
            Dim cmdToExecute As SqlCommand = New SqlCommand
            Dim nom As String
            Dim ResultNom As String
            Dim sb As StringBuilder = New StringBuilder

            cmdToExecute.CommandText = "spfm_PesananHD_GetMaxNoPesan"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim result As New DataTable("fm_hdpesan")
            Dim adapter As New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                ' Only the date is sent; the year prefix below comes from tglTrans, not from the
                ' stored number.
                cmdToExecute.Parameters.Add("@datgltrans", tglTrans)
                _mainConnection.Open()
                adapter.Fill(result)

                ' When the procedure returns no rows, or after a published error, execution falls
                ' out of the Get without a Return, so the property yields the default SqlString,
                ' which is Null.
                If result.Rows.Count > 0 Then
                    ' CStr throws on a DBNull noPesanMax, and the Catch then publishes it. The
                    ' empty-number branch below is reached only when the column holds a string,
                    ' even an empty one.
                    nom = CStr(result.Rows(0)("noPesanMax"))

                    If Len(Trim(nom)) > 0 Then
                        ' Example: a 2024 tglTrans and nom "PS24000123" give Right = "000123",
                        ' then 123 + 1 = 124, formatted "000124", so the result is "PS24000124".
                        ' CInt throws if those six characters are not a number, and a sequence
                        ' above 999999 prints seven digits, since the format only pads.
                        ResultNom = "PS" & Format(tglTrans, "yy") & Format(CInt(Microsoft.VisualBasic.Right(nom.Trim, 6)) + 1, "0#####")
                    Else
                        ' A blank maximum starts the sequence at 1, giving for example
                        ' "PS24000001" for a 2024 date.
                        ResultNom = "PS" & Format(tglTrans, "yy") & Format(1, "0#####")
                    End If

                    Return New SqlTypes.SqlString(ResultNom)
                End If
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Counterdt is the key SelectByCounter sends, so set it before that call.
    ''' </summary>
    Public Property Counterdt() As SqlGuid
        Get
            Return _counterdt
        End Get
        Set(ByVal Value As SqlGuid)
            _counterdt = Value
        End Set
    End Property

    Public Property Kdbarangdt() As SqlString
        Get
            Return _kdbarangdt
        End Get
        Set(ByVal Value As SqlString)
            _kdbarangdt = Value
        End Set
    End Property

	Public Property Satuandt() As SqlString
		Get
			Return _satuandt 
		End Get
		Set(ByVal Value As SqlString)
			_satuandt  = Value
		End Set
	End Property
	
	Public Property satuankc() As SqlString
		Get
			Return _satuankc 
		End Get
		Set(ByVal Value As SqlString)
			_satuankc  = Value
		End Set
	End Property
	
	Public Property satuanbs() As SqlString
		Get
			Return _satuanbs 
		End Get
		Set(ByVal Value As SqlString)
			_satuanbs  = Value
		End Set
	End Property
	
	Public Property Faktordt() As SqlDouble
    Get
        Return _faktordt 
    End Get
    Set(ByVal Value As SqlDouble)
        _faktordt  = Value
    End Set
    End Property
	
	Public Property Hargadt() As SqlMoney
		Get
			Return _hargadt 
		End Get
		Set(ByVal Value As SqlMoney)
			_hargadt  = Value
		End Set
	End Property
	
	Public Property Qtysisa() As SqlDouble
    Get
        Return _qtysisa 
    End Get
    Set(ByVal Value As SqlDouble)
        _qtysisa  = Value
    End Set
    End Property
	
	Public Property Catatandt() As SqlString
		Get
			Return _catatandt 
		End Get
		Set(ByVal Value As SqlString)
			_catatandt  = Value
		End Set
	End Property
	
	Public Property Diskonpcdt() As SqlDouble
    Get
        Return _diskonpcdt 
    End Get
    Set(ByVal Value As SqlDouble)
        _diskonpcdt  = Value
    End Set
    End Property
	
	Public Property Ppndt() As SqlBoolean
		Get
			Return _ppndt 
		End Get
		Set(ByVal Value As SqlBoolean)
			_ppndt  = Value
		End Set
	End Property
	
	Public Property Postingdt() As SqlBoolean
		Get
			Return _postingdt 
		End Get
		Set(ByVal Value As SqlBoolean)
			_postingdt  = Value
		End Set
	End Property
	
	Public Property Bonusdt() As SqlBoolean
		Get
			Return _bonusdt 
		End Get
		Set(ByVal Value As SqlBoolean)
			_bonusdt  = Value
		End Set
	End Property
	
	Public Property Deactivatedt() As SqlBoolean
		Get
			Return _deactivatedt 
		End Get
		Set(ByVal Value As SqlBoolean)
			_deactivatedt  = Value
		End Set
	End Property
	
	Public Property Nmdesc1() As SqlString
		Get
			Return _nmdesc1 
		End Get
		Set(ByVal Value As SqlString)
			_nmdesc1  = Value
		End Set
	End Property
	
    ''' <summary>
    ''' Nopesan is the key for SelectOne and Delete and is sent by Insert and Update; both SelectOne
    ''' and SelectByCounter overwrite it.
    ''' </summary>
    Public Property Nopesan() As SqlString
		Get
			Return _nopesan 
		End Get
		Set(ByVal Value As SqlString)
			_nopesan  = Value
		End Set
	End Property
	
	Public Property Kdsupplier() As SqlString
		Get
			Return _kdsupplier 
		End Get
		Set(ByVal Value As SqlString)
			_kdsupplier  = Value
		End Set
	End Property
	
	Public Property Namasupplier() As SqlString
		Get
			Return _namasupplier 
		End Get
		Set(ByVal Value As SqlString)
			_namasupplier  = Value
		End Set
	End Property
	
	Public Property Tglpesan() As SqlDateTime
		Get
			Return _tglpesan 
		End Get
		Set(ByVal Value As SqlDateTime)
			_tglpesan  = Value
		End Set
	End Property
	
	Public Property Tglkirim() As SqlDateTime
		Get
			Return _tglkirim 
		End Get
		Set(ByVal Value As SqlDateTime)
			_tglkirim  = Value
		End Set
	End Property
	
	Public Property TglExpired() As SqlDateTime
		Get
			Return _tglExpired 
		End Get
		Set(ByVal Value As SqlDateTime)
			_tglExpired  = Value
		End Set
	End Property
	
	Public Property kdStatusPO() As SqlString
		Get
			Return _kdStatusPO 
		End Get
		Set(ByVal Value As SqlString)
			_kdStatusPO  = Value
		End Set
	End Property
	
	Public Property Kdpesan() As SqlString
		Get
			Return _kdpesan 
		End Get
		Set(ByVal Value As SqlString)
			_kdpesan  = Value
		End Set
	End Property
	
	Public Property Tofpay() As SqlString
		Get
			Return _tofpay 
		End Get
		Set(ByVal Value As SqlString)
			_tofpay  = Value
		End Set
	End Property
	
	Public Property Catatan() As SqlString
		Get
			Return _catatan 
		End Get
		Set(ByVal Value As SqlString)
			_catatan  = Value
		End Set
	End Property
	
	Public Property Ppn() As SqlBoolean
		Get
			Return _ppn 
		End Get
		Set(ByVal Value As SqlBoolean)
			_ppn  = Value
		End Set
	End Property
	
	Public Property FPPn() As SqlDouble
    Get
        Return _fppn 
    End Get
    Set(ByVal Value As SqlDouble)
        _fppn  = Value
    End Set
    End Property

	Public Property Posting() As SqlBoolean
		Get
			Return _posting 
		End Get
		Set(ByVal Value As SqlBoolean)
			_posting  = Value
		End Set
	End Property

	Public Property Postingtrm() As SqlBoolean
		Get
			Return _postingtrm 
		End Get
		Set(ByVal Value As SqlBoolean)
			_postingtrm  = Value
		End Set
	End Property

	Public Property fob() As SqlString
		Get
            Return _fob 
		End Get
		Set(ByVal Value As SqlString)
            _fob = Value
		End Set
	End Property
	
	Public Property Lupdate1() As SqlDateTime
		Get
			Return _lupdate1 
		End Get
		Set(ByVal Value As SqlDateTime)
			_lupdate1  = Value
		End Set
	End Property
	
	Public Property Lupdate2() As SqlString
		Get
			Return _lupdate2 
		End Get
		Set(ByVal Value As SqlString)
			_lupdate2  = Value
		End Set
	End Property
	
	Public Property Updater() As SqlString
		Get
			Return _updater 
		End Get
		Set(ByVal Value As SqlString)
			_updater  = Value
		End Set
	End Property

    Public Property uangmuka() As SqlMoney
        Get
            Return _uangmuka
        End Get
        Set(ByVal Value As SqlMoney)
            _uangmuka = Value
        End Set
    End Property

    Public Property NoVoucher() As SqlString
        Get
            Return _novoucher
        End Get
        Set(ByVal Value As SqlString)
            _novoucher = Value
        End Set
    End Property

    Public Property DiskonPc() As SqlDouble
        Get
            Return _diskonpc
        End Get
        Set(ByVal Value As SqlDouble)
            _diskonpc = Value
        End Set
    End Property

    Public Property DiskonRp() As SqlMoney
        Get
            Return _diskonrp
        End Get
        Set(ByVal Value As SqlMoney)
            _diskonrp = Value
        End Set
    End Property

	Public Property SyaratBayar() As SqlString
        Get
            Return _syaratbayar
        End Get
        Set(ByVal Value As SqlString)
            _syaratbayar = Value
        End Set
	End Property

    Public Property mataUang() As SqlString
        Get
            Return _matauang
        End Get
        Set(ByVal Value As SqlString)
            _matauang = Value
        End Set
    End Property

    Public Property kurs() As SqlMoney
		Get
			Return _kurs
		End Get
		Set(ByVal Value As SqlMoney)
			_kurs = Value
		End Set
    End Property
    ''' <summary>
    ''' An order line: CurrentRecord reads line Counterdt, NextRecord and PreviousRecord the
    ''' neighbouring line. The first row fills Nopesan, Counterdt, Kdbarangdt, Nmdesc1, the units,
    ''' Faktordt, Hargadt, Qtysisa, Diskonpcdt and Bonusdt.
    ''' </summary>
    Public Function SelectByCounter(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The procedure is chosen from recStatus: NextRecord and PreviousRecord each pick their
        ' own procedure, and any other value, CurrentRecord included, uses the plain one. All
        ' three receive the current _counterdt.
        Dim table As DataTable = ExecuteTable(If(recStatus = DRAVANIXRecStatus.NextRecord, "spfm_PesananHD_SelectNextByCounter", If(recStatus = DRAVANIXRecStatus.PreviousRecord, "spfm_PesananHD_SelectPrevByCounter", "spfm_PesananHD_SelectByCounter")), New SqlParameter("@guidcounterdt", _counterdt))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Unlike SelectOne, these fields are assigned whatever ProcessNull returns, so a
                ' null column still replaces the old value.
                _nopesan = ProcessNull.GetString(.Item("nopesan"))
                ' _counterdt is overwritten with the returned line, so calling again with
                ' NextRecord moves one more line forward. It keeps its value when the column is
                ' DBNull, and CType needs the column to hold a Guid.
                If Not IsDBNull(.Item("counterdt")) Then _counterdt = New SqlGuid(CType(.Item("counterdt"), Guid))
                _kdbarangdt = ProcessNull.GetString(.Item("kdbarangdt"))
                _nmdesc1 = ProcessNull.GetString(.Item("nmdesc1"))
                _satuankc = ProcessNull.GetString(.Item("satuankc"))
                _satuanbs = ProcessNull.GetString(.Item("satuanbs"))
                _satuandt = ProcessNull.GetString(.Item("satuandt"))
                _faktordt = ProcessNull.GetDouble(.Item("faktordt"))
                _hargadt = ProcessNull.GetDecimal(.Item("hargadt"))
                _qtysisa = ProcessNull.GetDouble(.Item("qtysisa"))
                _diskonpcdt = ProcessNull.GetDouble(.Item("diskonpcdt"))
                _bonusdt = ProcessNull.GetBoolean(.Item("bonusdt"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' The orders of supplier Kdsupplier with receipt flag Postingtrm; the first fills
    ''' Namasupplier.
    ''' </summary>
    Public Function SelectByKdSupplier(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Both Kdsupplier and Postingtrm are sent, so both must be set. Namasupplier comes from
        ' the first row only, and with no rows it keeps its previous value.
        Dim table As DataTable = ExecuteTable("spfm_PesananHD_SelectByKdSupplier", New SqlParameter("@skdsupplier", _kdsupplier), New SqlParameter("@bpostingtrm", _postingtrm))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then _namasupplier = ProcessNull.GetString(table.Rows(0)("namasupplier"))
        Return table
    End Function

    ''' <summary>
    ''' Approves the order lines in <paramref name="rows"/>, all in one transaction.
    ''' </summary>
    Public Function UpdateApprovalPemesanan(ByVal rows As DataTable) As Boolean
        ' No field of this object is read here, so the outcome depends only on the contents of
        ' rows, not on Nopesan or any other property set beforehand.
        Return ExecuteEachRow("spfm_PesananHD_UpdateApprovalPemesanan", rows)
    End Function

End Class
End Namespace
