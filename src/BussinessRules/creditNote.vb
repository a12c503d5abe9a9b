' Maps one credit-note record onto SQL Server stored procedures: SqlTypes fields hold the record's
' columns, the public properties fill them, and the command methods copy them into
' stored-procedure parameters on the inherited _mainConnection. Every call builds its own
' SqlCommand, opens the connection, runs once, then closes the connection and disposes the command
' in Finally, so no connection stays open between calls. Errors go to ExceptionManager.Publish and
' are not rethrown, so a failed call returns False, Nothing or a default SqlString. Set the
' properties a command reads before calling it; the indexed NewTransactionNumber property can
' supply the next NoBukti for a date.
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class creditNote
    Inherits BRInteractionBase

#Region "Text"

#Region "Member Variables"

    ''' <summary>
    ''' Each string field is sent as a fixed-length Char parameter, 10 characters long except
    ''' _catatan at 35 and _keterangan at 5.
    ''' </summary>
    Private _nobukti, _noretur, _kdsupplier, _catatan, _novoucher, _nobayar, _keterangan, _updater, _recstatus As SqlString
    ''' <summary>
    ''' Sent as a Float parameter to both Insert and Update; its setter refuses Null.
    ''' </summary>
    Private _fppn As SqlDouble
    ''' <summary>
    ''' Both amounts go out as Money parameters with precision 19 and scale 4.
    ''' </summary>
    Private _nilaicn, _jumlahppn As SqlMoney
    ''' <summary>
    ''' Each date is sent as a DateTime parameter with precision 23 and scale 3.
    ''' </summary>
    Private _tglcnote, _tglbayar, _lupdate1 As SqlDateTime
    ''' <summary>
    ''' Sent as Bit parameters; these three are the only properties whose setters accept a Null
    ''' value.
    ''' </summary>
    Private _posting, _pottghn, _ppn As SqlBoolean
    Private _Ex As SqlException


#End Region

#Region "Constructor"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Puts the connection string on the inherited ConnectionString property; with the
    ''' parameterless constructor it must be supplied some other way before a command runs.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        Me.ConnectionString = strConnectionString
    End Sub

#End Region

#Region "Behaviors"
    ''' <summary>
    ''' Sends all seventeen fields to spfm_cnote_Insert. It returns True once the procedure runs
    ''' without error. After an exception is published, the function reaches End Function with no
    ''' Return and so yields False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_cnote_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        ' Parameters are added inside the Try, so a failure while building them is also published
        ' and still reaches the Finally cleanup.
        Try
            ' ADO.NET binds stored-procedure parameters by name, so each name here must match the
            ' procedure's declared parameter; the SqlType field is passed as the value.
            cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            cmdToExecute.Parameters.Add(New SqlParameter("@datglcnote", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglcnote))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
            cmdToExecute.Parameters.Add(New SqlParameter("@fnilaicn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _nilaicn))
            cmdToExecute.Parameters.Add(New SqlParameter("@fjumlahppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlahppn))
            cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
            cmdToExecute.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
            cmdToExecute.Parameters.Add(New SqlParameter("@scatatan", SqlDbType.Char, 35, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
            cmdToExecute.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _novoucher))
            cmdToExecute.Parameters.Add(New SqlParameter("@snobayar", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar))
            cmdToExecute.Parameters.Add(New SqlParameter("@datglbayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglbayar))
            cmdToExecute.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
            cmdToExecute.Parameters.Add(New SqlParameter("@bpottghn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _pottghn))
            cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            ' The connection is opened only after the parameter list is complete, so it is held
            ' only for the execute itself.
            _mainConnection.Open()
            ' The affected-row count is discarded, so True means only that the procedure ran
            ' without error, not that a row was written.
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            ' The exception is consumed here rather than rethrown; callers learn of the failure
            ' only through the False result.
            ExceptionManager.Publish(ex)
        Finally
            ' Closing in Finally runs on success and on failure, including when Open itself threw;
            ' closing an already closed SqlConnection does nothing.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Sends the same seventeen parameters, in the same order as Insert, to spfm_cnote_Update, so a
    ''' column added to one method must be added to the other too. Which row changes is decided by
    ''' the procedure from these values.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_cnote_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            cmdToExecute.Parameters.Add(New SqlParameter("@datglcnote", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglcnote))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
            cmdToExecute.Parameters.Add(New SqlParameter("@fnilaicn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _nilaicn))
            cmdToExecute.Parameters.Add(New SqlParameter("@fjumlahppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlahppn))
            cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
            cmdToExecute.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
            cmdToExecute.Parameters.Add(New SqlParameter("@scatatan", SqlDbType.Char, 35, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
            cmdToExecute.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _novoucher))
            cmdToExecute.Parameters.Add(New SqlParameter("@snobayar", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar))
            cmdToExecute.Parameters.Add(New SqlParameter("@datglbayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglbayar))
            cmdToExecute.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
            cmdToExecute.Parameters.Add(New SqlParameter("@bpottghn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _pottghn))
            cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            ' True is returned even if the procedure matched no row, because the row count is not
            ' checked.
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Removes a record through spfm_cnote_Delete, using only _nobukti, so NoBukti must be set
    ''' first. It returns True when the procedure runs and False after a published exception.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_cnote_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))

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
    ''' Fills a DataTable named fm_cnote from spfm_cnote_SelectAll, which takes no parameters. On
    ''' error it publishes the exception and returns Nothing, not an empty table.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_cnote_SelectAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim toReturn As DataTable = New DataTable("fm_cnote")
        ' The adapter keeps a reference to the same command object, so setting Connection on the
        ' next line still reaches the adapter.
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            ' Fill would open and close a closed connection by itself; opening it here leaves the
            ' close to the Finally block.
            _mainConnection.Open()
            adapter.Fill(toReturn)
            Return toReturn

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Passes _noretur and _nobukti to spfm_cnote_UbahStatus and returns whatever rows that
    ''' procedure selects, in a table named fm_cnote, or Nothing after a published error.
    ''' </summary>
    Public Overloads Function SelectForUbahStatus() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_cnote_UbahStatus"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim toReturn As DataTable = New DataTable("fm_cnote")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try

            ' Both keys are sent, so NoRetur and NoBukti must both be set before the call.
            cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))

            _mainConnection.Open()
            adapter.Fill(toReturn)

            Return toReturn

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Returns the rows from spfm_TukarFaktur_SalinCN for the supplier in _kdsupplier, in a table
    ''' named fm_dtfaktur, or Nothing when an error was published.
    ''' </summary>
    Public Overloads Function SelectForSalinCN() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_TukarFaktur_SalinCN"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim toReturn As DataTable = New DataTable("fm_dtfaktur")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try

            cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))

            _mainConnection.Open()
            adapter.Fill(toReturn)

            Return toReturn

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Returns the credit notes that spfm_CNote_SelectByNoVoucher finds for _novoucher, in a table
    ''' named fm_cnote, or Nothing after a published error.
    ''' </summary>
    Public Overloads Function SelectByNoVoucher() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_CNote_SelectByNoVoucher"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim toReturn As DataTable = New DataTable("fm_cnote")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try

            cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _novoucher))

            _mainConnection.Open()
            adapter.Fill(toReturn)

            Return toReturn

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' As the class's Default property it can be read as instance(date). It asks
    ''' spfm_cnote_GetMaxNoBukti for the highest noBukti of that date and builds the next number as
    ''' "CN", the two-digit year of tglTrans, and a six-digit counter.
    ''' </summary>
    Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlString
        Get
            Dim cmdToExecute As SqlCommand = New SqlCommand
            Dim maxtransnumber As String
            Dim newtransnumber As String
            Dim mySb As StringBuilder = New StringBuilder

            cmdToExecute.CommandText = "spfm_cnote_GetMaxNoBukti"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' The table name is only a label on the returned DataTable; the adapter fills it from
            ' whatever columns the procedure selects.
            Dim toReturn As DataTable = New DataTable("fm_hdterima")
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))

                _mainConnection.Open()
                adapter.Fill(toReturn)

                ' When the procedure returns no row, control leaves the Try with no Return, so the
                ' getter yields a default SqlString.
                If toReturn.Rows.Count > 0 Then
                    ' A DBNull in noBuktiMax makes this conversion throw, and the exception is
                    ' published like any other failure.
                    maxtransnumber = CType(toReturn.Rows(0)("noBuktiMax"), String)
                    ' A blank or whitespace-only maximum starts the counter at 1.
                    If Len(Trim(maxtransnumber)) > 0 Then
                        ' Takes the last six characters of the trimmed maximum as the counter. For
                        ' example, "000123" gives 123, plus 1 is 124, which formats to "000124"
                        ' after "CN" and the year. Past 999999 the counter becomes seven digits,
                        ' and a non-numeric suffix makes CInt throw.
                        newtransnumber = "CN" + Format(tglTrans, "yy") + Format(CInt(Right(maxtransnumber.Trim, 6)) + 1, "0#####")
                    Else
                        ' Format(1, "0#####") produces "000001", so the first number of a year
                        ' ends in 000001.
                        newtransnumber = "CN" + Format(tglTrans, "yy") + Format(1, "0#####")
                    End If
                    Return New SqlString(newtransnumber)
                End If

            Catch ex As Exception
                ' After publishing, the getter falls through to End Get and yields a default
                ' SqlString, as it does when no row comes back.
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try

        End Get

    End Property

#End Region

#Region "Properties"

    ''' <summary>
    ''' Like most setters here, it refuses Null with ArgumentOutOfRangeException, so the field
    ''' changes only to a non-null value.
    ''' </summary>
    Public Property NoBukti() As SqlString
        Get
            Return _nobukti
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoBukti", "NoBukti can't be NULL")
            Else
                _nobukti = Value
            End If
        End Set
    End Property

    Public Property NoRetur() As SqlString
        Get
            Return _noretur
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoRetur", "NoRetur can't be NULL")
            Else
                _noretur = Value
            End If
        End Set
    End Property

    Public Property Tglcnote() As SqlDateTime
        Get
            Return _tglcnote
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tglcnote", "Tglcnote can't be NULL")
            Else
                _tglcnote = Value
            End If
        End Set
    End Property

    Public Property KdSupplier() As SqlString
        Get
            Return _kdsupplier
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdSupplier", "KdSupplier can't be NULL")
            Else
                _kdsupplier = Value
            End If
        End Set
    End Property

    Public Property NilaiCN() As SqlMoney
        Get
            Return _nilaicn
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nilaicn", "Nilaicn can't be NULL")
            Else
                _nilaicn = Value
            End If
        End Set
    End Property

    Public Property JumlahPPn() As SqlMoney
        Get
            Return _jumlahppn
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("JumlahPPn", "JumlahPPn can't be NULL")
            Else
                _jumlahppn = Value
            End If
        End Set
    End Property
    Public Property PPn() As SqlBoolean
        Get
            Return _ppn
        End Get
        Set(ByVal Value As SqlBoolean)
            _ppn = Value
        End Set
    End Property
    Public Property FPPn() As SqlDouble
        Get
            Return _fppn
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("FPPn", "FPPn can't be NULL")
            Else
                _fppn = Value
            End If
        End Set
    End Property
    Public Property Catatan() As SqlString
        Get
            Return _catatan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Catatan", "Catatan can't be NULL")
            Else
                _catatan = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stores Null without a check, like PPn and PotTghn.
    ''' </summary>
    Public Property Posting() As SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlBoolean)
            _posting = Value
        End Set
    End Property
    Public Property NoVoucher() As SqlString
        Get
            Return _novoucher
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoVoucher", "NoVoucher can't be NULL")
            Else
                _novoucher = Value
            End If
        End Set
    End Property
    Public Property NoBayar() As SqlString
        Get
            Return _nobayar
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoBayar", "NoBayar can't be NULL")
            Else
                _nobayar = Value
            End If
        End Set
    End Property
    Public Property TglBayar() As SqlDateTime
        Get
            Return _tglbayar
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("TglBayar", "TglBayar can't be NULL")
            Else
                _tglbayar = Value
            End If
        End Set
    End Property

    Public Property Keterangan() As SqlString
        Get
            Return _keterangan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
            Else
                _keterangan = Value
            End If
        End Set
    End Property

    Public Property PotTghn() As SqlBoolean
        Get
            Return _pottghn
        End Get
        Set(ByVal Value As SqlBoolean)
            _pottghn = Value
        End Set
    End Property
    Public Property Lupdate1() As SqlDateTime
        Get
            Return _lupdate1
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
            Else
                _lupdate1 = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The updater code goes out as a Char 10 parameter on Insert and Update.
    ''' </summary>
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
    ''' Refuses Null like the other string properties.
    ''' </summary>
    Public Property RecStatus() As SqlString
        Get
            Return _recstatus
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("RecStatus", "RecStatus can't be NULL")
            Else
                _recstatus = Value
            End If
        End Set
    End Property
    
#End Region

#End Region

End Class
End Namespace
