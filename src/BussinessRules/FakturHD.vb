' Holds a single invoice-exchange header record in SqlTypes fields and moves it to and from SQL
' Server through stored procedures. Callers set the properties and then call a write method
' (Insert, Update, UpdatePosting, Delete) or a read method. Each method builds its own command on
' the inherited _mainConnection, opens the connection, runs the command and closes it in Finally.
' A failure is passed to ExceptionManager.Publish and is not rethrown, so the caller gets the
' default result: False from Boolean methods and Nothing from table or number methods.
' NewTransactionNumber makes the next voucher number from the highest one stored for a given date.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Imports System.Text

Namespace BussinessRules
''' <summary>
''' Only one record is held at a time, in private fields. Every command reads those fields when it
''' runs, so the properties must be set before the call that uses them.
''' </summary>
Public Class FakturHD
    Inherits BRInteractionBase

#Region "Member Variables"
    ''' <summary>
    ''' These start as SqlString.Null, because that is the default value of the structure. A field
    ''' that is never set goes to the stored procedure as a database NULL.
    ''' </summary>
    Private _novoucher, _kdsupplier, _carabyr, _catatan, _nobayar, _updater, _nofaktur As SqlString
    ''' <summary>
    ''' Like the other SqlTypes fields, these are Null until assigned. The setters below refuse
    ''' Null, so an unassigned field is the only way to send NULL here.
    ''' </summary>
    Private _tglvoucher, _duedate, _tglbayar, _lupdate As SqlDateTime
    ''' <summary>
    ''' These three flags have setters that accept Null, so a caller can clear them on purpose.
    ''' </summary>
    Private _bayar, _posting, _konsinyasi As SqlBoolean
    ''' <summary>
    ''' The SqlDouble values are sent as SQL Float parameters, and the SqlMoney values on the next
    ''' line are sent as Money.
    ''' </summary>
    Private _meterai, _cn, _dn As SqlDouble
    Private _ongkos, _uangmuka As SqlMoney
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Leaves ConnectionString as the base class sets it. Callers must supply a connection some
    ''' other way before any command runs.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' ConnectionString is inherited from BRInteractionBase, and _mainConnection is used by every
    ''' command in this class.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub
#End Region
    
#Region "Insert, Update, Delete Methods"
    ''' <summary>
    ''' Sends all nineteen fields to the insert procedure. It returns True only when ExecuteNonQuery
    ''' finishes without an exception, and it never looks at the number of affected rows.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_TukarFakturHD_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' Every command in the class shares this one inherited connection, so two calls on the
        ' same instance must not overlap.
        cmdToExecute.Connection = _mainConnection

        'Parameters
        Try
            ' Each parameter is added and then looked up again by name to set its value. The name
            ' must match the procedure's parameter exactly, or the call fails and is published.
            cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@snovoucher").Value = _novoucher

            cmdToExecute.Parameters.Add(New SqlParameter("@datglvoucher", SqlDbType.DateTime, 8))
            cmdToExecute.Parameters("@datglvoucher").Value = _tglvoucher

            cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@skdsupplier").Value = _kdsupplier

            cmdToExecute.Parameters.Add(New SqlParameter("@daduedate", SqlDbType.DateTime, 8))
            cmdToExecute.Parameters("@daduedate").Value = _duedate

            cmdToExecute.Parameters.Add(New SqlParameter("@scarabyr", SqlDbType.Char, 5))
            cmdToExecute.Parameters("@scarabyr").Value = _carabyr

            cmdToExecute.Parameters.Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 100))
            cmdToExecute.Parameters("@scatatan").Value = _catatan

            cmdToExecute.Parameters.Add(New SqlParameter("@bbayar", SqlDbType.Bit,1))
            cmdToExecute.Parameters("@bbayar").Value = _bayar

            cmdToExecute.Parameters.Add(New SqlParameter("@snobayar", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@snobayar").Value = _nobayar

            cmdToExecute.Parameters.Add(New SqlParameter("@datglbayar", SqlDbType.DateTime, 8))
            cmdToExecute.Parameters("@datglbayar").Value = _tglbayar

            cmdToExecute.Parameters.Add(New SqlParameter("@ongkos", SqlDbType.Money, 8))
            cmdToExecute.Parameters("@ongkos").Value = _ongkos

            cmdToExecute.Parameters.Add(New SqlParameter("@fmeterai", SqlDbType.Float, 8))
            cmdToExecute.Parameters("@fmeterai").Value = _meterai

            cmdToExecute.Parameters.Add(New SqlParameter("@fcn", SqlDbType.Float, 8))
            cmdToExecute.Parameters("@fcn").Value = _cn

            cmdToExecute.Parameters.Add(New SqlParameter("@fdn", SqlDbType.Float, 8))
            cmdToExecute.Parameters("@fdn").Value = _dn

            cmdToExecute.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit,1))
            cmdToExecute.Parameters("@bposting").Value = _posting

            cmdToExecute.Parameters.Add(New SqlParameter("@bkonsinyasi", SqlDbType.Bit, 1))
            cmdToExecute.Parameters("@bkonsinyasi").Value = _konsinyasi

            cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8))
            cmdToExecute.Parameters("@dalupdate").Value = _lupdate

            cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@supdater").Value = _updater

            cmdToExecute.Parameters.Add(New SqlParameter("@uangmuka", SqlDbType.Money, 8))
            cmdToExecute.Parameters("@uangmuka").Value = _uangmuka

            cmdToExecute.Parameters.Add(New SqlParameter("@nofaktur", SqlDbType.VarChar, 20))
            cmdToExecute.Parameters("@nofaktur").Value = _nofaktur

            ' The connection is opened only after every parameter is built, so an error while
            ' building parameters never leaves a connection open.
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            ' Finally still runs before this value reaches the caller, so the connection is closed
            ' and the command disposed on success too.
            Return True

        Catch ex As Exception
            ' The exception is swallowed here. Execution falls out of the function and the Boolean
            ' default, False, is returned.
            ExceptionManager.Publish(ex)
        Finally
            ' Closing a connection that never opened does nothing, so this is harmless when Open
            ' itself threw.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends the same nineteen parameters, in the same order, as Insert; only the procedure name
    ''' differs. Any field left unset goes as NULL and may overwrite stored data.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_TukarFakturHD_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        'Parameters
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@snovoucher").Value = _novoucher

            cmdToExecute.Parameters.Add(New SqlParameter("@datglvoucher", SqlDbType.DateTime, 8))
            cmdToExecute.Parameters("@datglvoucher").Value = _tglvoucher

            cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@skdsupplier").Value = _kdsupplier

            cmdToExecute.Parameters.Add(New SqlParameter("@daduedate", SqlDbType.DateTime, 8))
            cmdToExecute.Parameters("@daduedate").Value = _duedate

            cmdToExecute.Parameters.Add(New SqlParameter("@scarabyr", SqlDbType.Char, 5))
            cmdToExecute.Parameters("@scarabyr").Value = _carabyr

            cmdToExecute.Parameters.Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 100))
            cmdToExecute.Parameters("@scatatan").Value = _catatan

            cmdToExecute.Parameters.Add(New SqlParameter("@bbayar", SqlDbType.Bit, 1))
            cmdToExecute.Parameters("@bbayar").Value = _bayar

            cmdToExecute.Parameters.Add(New SqlParameter("@snobayar", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@snobayar").Value = _nobayar

            cmdToExecute.Parameters.Add(New SqlParameter("@datglbayar", SqlDbType.DateTime, 8))
            cmdToExecute.Parameters("@datglbayar").Value = _tglbayar

            cmdToExecute.Parameters.Add(New SqlParameter("@ongkos", SqlDbType.Money, 8))
            cmdToExecute.Parameters("@ongkos").Value = _ongkos

            cmdToExecute.Parameters.Add(New SqlParameter("@fmeterai", SqlDbType.Float, 8))
            cmdToExecute.Parameters("@fmeterai").Value = _meterai

            cmdToExecute.Parameters.Add(New SqlParameter("@fcn", SqlDbType.Float, 8))
            cmdToExecute.Parameters("@fcn").Value = _cn

            cmdToExecute.Parameters.Add(New SqlParameter("@fdn", SqlDbType.Float, 8))
            cmdToExecute.Parameters("@fdn").Value = _dn

            cmdToExecute.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1))
            cmdToExecute.Parameters("@bposting").Value = _posting

            cmdToExecute.Parameters.Add(New SqlParameter("@bkonsinyasi", SqlDbType.Bit, 1))
            cmdToExecute.Parameters("@bkonsinyasi").Value = _konsinyasi

            cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8))
            cmdToExecute.Parameters("@dalupdate").Value = _lupdate

            cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@supdater").Value = _updater

            cmdToExecute.Parameters.Add(New SqlParameter("@uangmuka", SqlDbType.Money, 8))
            cmdToExecute.Parameters("@uangmuka").Value = _uangmuka

            cmdToExecute.Parameters.Add(New SqlParameter("@nofaktur", SqlDbType.VarChar, 20))
            cmdToExecute.Parameters("@nofaktur").Value = _nofaktur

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
    ''' A narrower write that needs only NoVoucher and Posting to be set. It leaves the other fields
    ''' out, so unset fields are not sent as NULL the way Update sends them.
    ''' </summary>
    Public Function UpdatePosting() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_TukarFakturHD_UpdatePosting"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        'Parameters
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@snovoucher").Value = _novoucher

            cmdToExecute.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1))
            cmdToExecute.Parameters("@bposting").Value = _posting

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
    ''' Only NoVoucher needs to be set. Like the other writes, it reports True even when no row
    ''' matched.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_TukarFakturHD_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        'Parameters
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@snovoucher").Value = _novoucher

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

#End Region

#Region "Select Method"
    ''' <summary>
    ''' Returns every row the procedure yields, in a table named fm_hdfaktur. On failure the result
    ''' is Nothing, not an empty table, so callers must check for Nothing.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_TukarFakturHD_SelectAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim toReturn As DataTable = New DataTable("fm_hdfaktur")
        ' The adapter keeps a reference to this same command object, so giving the command its
        ' connection on the next line still reaches the adapter.
        Dim dapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            _mainConnection.Open()
            ' Fill is given an already open connection, so it leaves it open, and Finally closes
            ' it.
            dapter.Fill(toReturn)

            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            dapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Uses the NoVoucher field as the key, so set NoVoucher first. If no row matches, the table
    ''' comes back empty with zero rows.
    ''' </summary>
    Public Function SelectByNoVoucher() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_TukarFakturHD_SelectByNoVoucher"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim toReturn As DataTable = New DataTable("fm_hdfaktur")
        Dim dapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@snovoucher").Value = _novoucher

            _mainConnection.Open()
            dapter.Fill(toReturn)

            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            dapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Filters on the KdSupplier field, which must be set first. The table is named fm_dtfaktur,
    ''' unlike the header tables above.
    ''' </summary>
    Public Function SelectForSalinFaktur() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_TukarFaktur_SalinFaktur"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim toReturn As DataTable = New DataTable("fm_dtfaktur")
        Dim dapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10))
            cmdToExecute.Parameters("@skdsupplier").Value = _kdsupplier

            _mainConnection.Open()
            dapter.Fill(toReturn)

            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            dapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Takes no parameters, so the result does not depend on any field of this instance.
    ''' </summary>
    Public Function SelectForKontraBon() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_TukarFaktur_KontraBon"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim toReturn As DataTable = New DataTable("fm_dtfaktur")
        Dim dapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            _mainConnection.Open()
            dapter.Fill(toReturn)

            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            dapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Because this is the Default property, obj(someDate) calls it. It returns Nothing when the
    ''' procedure gives no rows or when any step throws.
    ''' </summary>
    Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlString
        Get
            Dim cmdToExecute As SqlCommand = New SqlCommand
            Dim strNo As String
            Dim SQLformat As New StringBuilder
            ' The procedure is expected to return a column named noVoucherMax. Only the first row
            ' is read.
            cmdToExecute.CommandText = "spfm_TukarFakturHD_GetMaxNoVoucher"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim toReturn As DataTable = New DataTable("fm_hdfaktur")
            Dim dapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8))
                cmdToExecute.Parameters("@datgltrans").Value = tglTrans

                _mainConnection.Open()
                dapter.Fill(toReturn)
                If toReturn.Rows.Count > 0 Then
                    ' If this column holds DBNull, the conversion throws and the Catch turns the
                    ' result into Nothing.
                    strNo = CType(toReturn.Rows(0).Item("noVoucherMax"), String)

                    ' A blank or all-space maximum is treated as no earlier voucher, and numbering
                    ' starts at 1.
                    If Len(Trim(strNo)) > 0 Then
                        ' Takes the last six characters of the trimmed maximum as a number and
                        ' adds one. The result is prefixed with "IV" and the two-digit year of
                        ' tglTrans. Example: a maximum ending in 000123 gives 124, formatted as
                        ' 000124. If the sequence passes 999999, the number grows to seven digits,
                        ' and a non-numeric tail throws.
                        strNo = "IV" & Format(tglTrans, "yy") & Format(CType(Microsoft.VisualBasic.Right(strNo.Trim, 6), Integer) + 1, "0#####")
                    Else
                        ' The format string gives six digits here, so the first number of a year
                        ' ends in 000001.
                        strNo = "IV" & Format(tglTrans, "yy") & Format(1, "0#####")
                    End If

                    ' Because this Return is inside the row check, an empty result falls through
                    ' past End Try and yields Nothing.
                    Return New SqlString(strNo)
                End If
            Catch ex As Exception
                ' The value is published and swallowed like everywhere else. The caller sees only
                ' Nothing and gets no message.
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                dapter.Dispose()
            End Try
        End Get
    End Property

#End Region

#Region "Property"
    ''' <summary>
    ''' Like most setters in this class, it throws ArgumentOutOfRangeException on a Null value,
    ''' leaving the field unchanged.
    ''' </summary>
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

    Public Property TglVoucher() As SqlDateTime
        Get
            Return _tglvoucher
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("TglVoucher", "TglVoucher can't be NULL")
            Else
                _tglvoucher = Value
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

    Public Property DueDate() As SqlDateTime
        Get
            Return _duedate
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DueDate", "DueDate can't be NULL")
            Else
                _duedate = Value
            End If
        End Set
    End Property
    Public Property CaraByr() As SqlString
        Get
            Return _carabyr
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("CaraByr", "CaraByr can't be NULL")
            Else
                _carabyr = Value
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
    ''' Accepts Null without checking, unlike the string, date and number properties.
    ''' </summary>
    Public Property Bayar() As SqlBoolean
        Get
            Return _bayar
        End Get
        Set(ByVal Value As SqlBoolean)
            _bayar = Value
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

    Public Property Meterai() As SqlDouble
        Get
            Return _meterai
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Meterai", "Meterai can't be NULL")
            Else
                _meterai = Value
            End If
        End Set
    End Property

    Public Property CN() As SqlDouble
        Get
            Return _cn
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("CN", "CN can't be NULL")
            Else
                _cn = Value
            End If
        End Set
    End Property

    Public Property DN() As SqlDouble
        Get
            Return _dn
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DN", "DN can't be NULL")
            Else
                _dn = Value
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
    ''' Accepts Null, which is sent to the insert and update procedures as a NULL bit.
    ''' </summary>
    Public Property Konsinyasi() As SqlBoolean
        Get
            Return _konsinyasi
        End Get
        Set(ByVal Value As SqlBoolean)
            _konsinyasi = Value
        End Set
    End Property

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
    ''' The lowercase name is part of the public interface, so callers must use it as written.
    ''' </summary>
    Public Property ongkos() As SqlMoney
        Get
            Return _ongkos
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("ongkos", "ongkos can't be NULL")
            Else
                _ongkos = Value
            End If
        End Set
    End Property

    Public Property uangmuka() As SqlMoney
        Get
            Return _uangmuka
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("uangmuka", "uangmuka can't be NULL")
            Else
                _uangmuka = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts Null without checking. Unlike the other strings it is sent as VarChar(20), not Char.
    ''' </summary>
    Public Property noFaktur() As SqlString
        Get
            Return _nofaktur
        End Get
        Set(ByVal Value As SqlString)
            _nofaktur = Value
        End Set
    End Property

#End Region
End Class
End Namespace
