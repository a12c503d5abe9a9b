' Reverses the posting of purchase orders and pharmacy prescriptions ("resep"), working from a
' transaction number held in shared private fields. The caller fills the properties first; the
' private unposting routines read those fields, check that the record may be unposted, then run
' every database change inside one SQL transaction. For prescriptions that means clearing the
' posting flag, rewriting history rows through stored procedures, and deleting the matching
' billing detail and header rows. Checks are reported through ExceptionManager.Publish, and the
' existence test fPaymentExists opens its own short-lived connection.
Imports DRAVANIX.Common
Namespace BussinessRules
Partial Public Class History
    Inherits BRInteractionBase

#Region "Private Variables"
    Private _kdTransaksi As SqlTypes.SqlString
    ''' <summary>
    ''' Copied into resepHd.NobuktiRj before the record lookup in unpostingResep_pm, so that lookup
    ''' uses it together with the prescription number.
    ''' </summary>
    Private _NobuktiRJ As SqlTypes.SqlString
    ''' <summary>
    ''' Copied into RawatDarurat.resepHd.NoBuktiRd before the record lookup in unpostingResepRd_pm.
    ''' </summary>
    Private _NobuktiRd As SqlTypes.SqlString
    ''' <summary>
    ''' Key shared by every routine below: it is used as the purchase-order number in
    ''' unpostPurchaseOrder and as the prescription number (noresep) in all the resep routines and
    ''' their SQL parameters.
    ''' </summary>
    Private _noTransaksi As SqlTypes.SqlString
    Private _noReg As SqlTypes.SqlString
    Private _noBill As SqlTypes.SqlString
    Private _nobuktiri As SqlTypes.SqlString
    Private _nomorfm As SqlTypes.SqlString
    Private _updater As SqlTypes.SqlString
    Private _nobukti As SqlTypes.SqlString
    Private _tglTransaksi As SqlTypes.SqlDateTime
    Private _Page As SqlTypes.SqlInt16
    Private _kdGudang As SqlTypes.SqlString
    Private _kdLokasi As SqlTypes.SqlString
    Private _kdSupplier As SqlTypes.SqlString
    Private _noTerima As SqlTypes.SqlString
    Private _JamTransaksi As SqlTypes.SqlString
    ''' <summary>
    ''' Used only as a filter in fPaymentExists, where it is trimmed and matched against
    ''' rj_transdt.kddokter; if it is Null, reading .Value there throws before the query runs.
    ''' </summary>
    Private _kddokter As SqlTypes.SqlString
    Private _kdpoli As SqlTypes.SqlString
    Private _kdjmbayar As SqlTypes.SqlString
    Private _kdpenjualan As SqlTypes.SqlString
    Private _kdruang As SqlTypes.SqlString
    Private _kdkelas As SqlTypes.SqlString
    Private _kdcharge As SqlTypes.SqlString
    Private _masukpembayaran As SqlTypes.SqlBoolean
    Private _tambahan As SqlTypes.SqlBoolean
#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Every string property follows this pattern: the setter relies on the implicit
    ''' String-to-SqlString conversion, and the getter reads .Value, which throws
    ''' SqlNullValueException if the field was never assigned or holds Null.
    ''' </summary>
    Public Property nomorRegistrasi As String
        Get
            Return _noReg.Value
        End Get
        Set(ByVal value As String)
            _noReg = value
        End Set
    End Property

    Public Property nomorBill As String
        Get
            Return _noBill.Value
        End Get
        Set(ByVal value As String)
            _noBill = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by SqlDateTime, so a DateTime outside SqlDateTime's supported range makes the setter
    ''' throw, and reading it before it is set throws just as the string getters do.
    ''' </summary>
    Public Property tglTransaksi As DateTime
        Get
            Return _tglTransaksi.Value
        End Get
        Set(ByVal value As DateTime)
            _tglTransaksi = value
        End Set
    End Property

    Public Property JamTransaksi As String
        Get
            Return _JamTransaksi.Value
        End Get
        Set(ByVal value As String)
            _JamTransaksi = value
        End Set
    End Property


    Public Property kdruang() As String
        Get
            Return _kdruang.Value
        End Get
        Set(ByVal value As String)
            _kdruang = value
        End Set
    End Property

    Public Property kdkelas() As String
        Get
            Return _kdkelas.Value
        End Get
        Set(ByVal value As String)
            _kdkelas = value
        End Set
    End Property

    Public Property kdcharge() As String
        Get
            Return _kdcharge.Value
        End Get
        Set(ByVal value As String)
            _kdcharge = value
        End Set
    End Property

    Public Property updater As String
        Get
            Return _updater.Value
        End Get
        Set(ByVal value As String)
            _updater = value
        End Set
    End Property

    Public Property kdGudang As String
        Get
            Return _kdGudang.Value
        End Get
        Set(ByVal value As String)
            _kdGudang = value
        End Set
    End Property

    Public Property kdLokasi As String
        Get
            Return _kdLokasi.Value
        End Get
        Set(ByVal value As String)
            _kdLokasi = value
        End Set
    End Property

    Public Property KdDokter As String
        Get
            Return _kddokter.Value
        End Get
        Set(ByVal value As String)
            _kddokter = value
        End Set
    End Property

    Public Property KdPoli As String
        Get
            Return _kdpoli.Value
        End Get
        Set(ByVal value As String)
            _kdpoli = value
        End Set
    End Property

    'Jenis pembayaran
    Public Property KdJmBayar As String
        Get
            Return _kdjmbayar.Value
        End Get
        Set(ByVal value As String)
            _kdjmbayar = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only: callers cannot set it, and the getter throws on an unassigned field like the
    ''' others.
    ''' </summary>
    Public ReadOnly Property kdSupplier As String
        Get
            Return _kdSupplier.Value
        End Get

    End Property

    Public ReadOnly Property noTerima As String
        Get
            Return _noTerima.Value
        End Get
    End Property

    Public Property KdPenjualan As String
        Get
            Return _kdpenjualan.Value
        End Get
        Set(ByVal value As String)
            _kdpenjualan = value
        End Set
    End Property

    ''' <summary>
    ''' SqlBoolean.Value also throws on Null, so read this only after it has been set.
    ''' </summary>
    Public Property MasukPembayaran As Boolean
        Get
            Return _masukpembayaran.Value
        End Get
        Set(ByVal value As Boolean)
            _masukpembayaran = value
        End Set
    End Property

    Public Property noTransaksi As String
        Get
            Return _noTransaksi.Value
        End Get
        Set(ByVal value As String)
            _noTransaksi = value
        End Set
    End Property

    Public Property noBuktiRi As String
        Get
            Return _nobuktiri.Value
        End Get
        Set(ByVal value As String)
            _nobuktiri = value
        End Set
    End Property

    Public Property NomorFm As String
        Get
            Return _nomorfm.Value
        End Get
        Set(ByVal value As String)
            _nomorfm = value
        End Set
    End Property

    Public Property Tambahan As Boolean
        Get
            Return _tambahan.Value
        End Get
        Set(ByVal value As Boolean)
            _tambahan = value
        End Set
    End Property

    Public ReadOnly Property nobukti As String
        Get
            Return _nobukti.Value
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other properties, this one exposes the SqlInt16 itself, so callers can store and
    ''' read a Null page without an exception.
    ''' </summary>
    Public Property Page() As SqlTypes.SqlInt16
        Get
            Return _Page
        End Get
        Set(ByVal Value As SqlTypes.SqlInt16)
            _Page = Value
        End Set
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Leaves ConnectionString unset; the unposting routines below do not use it, since they open
    ''' connections from HisConfiguration.ConnectionString.
    ''' </summary>
    Public Sub New()
        'do nothing
    End Sub

    ''' <summary>
    ''' Stores the given string in the inherited ConnectionString property after base construction.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        ConnectionString = strConnectionString
    End Sub
#End Region

#Region "Query"

    'Unposting Purchase Order
    Private Sub unpostPurchaseOrder()
        ' The transaction number is used as the purchase-order number when looking up receipts
        ' (PenerimaanHD) recorded against it.
        Dim obj As New PenerimaanHD() : obj.NoPesan = _noTransaksi
        Dim dt As DataTable = obj.SelectByNoPO()
        ' Any receipt row blocks the unposting; the order can be unposted only when SelectByNoPO
        ' returns no rows.
        If dt.Rows.Count > 0 Then
            Dim str As New System.Text.StringBuilder
            ' Builds a comma-separated list of receipt numbers; e.g. rows "T01 " and "T02" give
            ' "T01, T02", because each value is trimmed and the separator is added only when
            ' another row follows.
            For i As Integer = 0 To dt.Rows.Count - 1
                str.Append(CStr(dt.Rows(i)("noterima")).Trim)
                If i + 1 < dt.Rows.Count Then
                    str.Append(", ")
                End If
            Next
            ' Thrown directly to the caller, with all blocking receipt numbers in the message.
            Throw New Exception("Transaksi tidak bisa di un-posting, sudah ada transaksi penerimaan No: " & str.ToString)
        Else
            ' With no receipts linked to the order, the work goes to postingPurchaseOrder with the
            ' argument False.
            postingPurchaseOrder(False)


        End If
    End Sub

    'Unposting Resep
    Private Sub unpostingResep()
        ' Loads the outpatient prescription header; after SelectOne, its Noreg and Posting
        ' properties hold the found record's values.
        Dim obj As New resepHd(HisConfiguration.ConnectionString)
        Dim errMessage As String = "Resep tidak bisa di-unposting; resep sudah ada pembayaran/retur atau resep belum di posting"

        obj.Noresep = _noTransaksi

        Dim noreg As String
        ' When no header matches the prescription number, the method does nothing and raises
        ' nothing.
        If obj.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
            noreg = obj.Noreg.Value
            ' OrElse short-circuits, so the payment and return lookups run only for a posted
            ' prescription; any failed condition is reported with the same combined message.
            If Not obj.Posting.Value OrElse fPaymentExists(noreg) OrElse fReturnResepExists(noreg) Then
                ExceptionManager.Publish(New Exception(errMessage))
            End If

            ' Created closed: the adapter Fill below opens and closes it on its own, and it is
            ' opened explicitly only for the transactional part.
            Dim dbConn As New SqlClient.SqlConnection(HisConfiguration.ConnectionString)

            Dim query As String

            query = "update fm_hdresep set posting = 0 where noresep = @noresep"
            Dim mycommandapres As New SqlClient.SqlCommand
            With mycommandapres
                .CommandText = query
                .CommandType = CommandType.Text
                .Connection = dbConn
                ' Parameter value is the SqlString field itself, passed as NVarChar(15).
                .Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            'masukkan data resep ke history
            Dim qHis As String
            ' Stored procedure that copies the prescription into history; it receives only the
            ' prescription number.
            qHis = "spfm_History_Unposting_InsertPenjualanResepRJ"
            Dim cmdHis As New SqlClient.SqlCommand
            With cmdHis
                .CommandText = qHis
                .CommandType = CommandType.StoredProcedure
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            'hapus history bedasarkan noregistrasi
            Dim qDelHis As String
            ' Second history procedure, also keyed by prescription number, with String.Empty for
            ' @nomorfm and the sales code for @kdresep.
            qDelHis = "spfm_History_DeleteHistoryResep"
            Dim cmdDelHis As New SqlClient.SqlCommand
            With cmdDelHis
                .CommandText = qDelHis
                .CommandType = CommandType.StoredProcedure
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Parameters.Add(New SqlClient.SqlParameter("@nomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, String.Empty))
                .Parameters.Add(New SqlClient.SqlParameter("@kdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpenjualan))
            End With
            
            'From SIMRS query get transaksi
            Dim eQuery As String
            ' Collects every billing header number (nobukti) tied to the prescription, so their
            ' detail rows can be deleted one header at a time.
            eQuery = "select nobukti from rj_transhd where noresep = @noresep"

            Dim dt As New DataTable("rj_transhd")
            Dim mycommand As New SqlClient.SqlCommand
            With mycommand
                .CommandText = eQuery
                .CommandType = CommandType.Text
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With
            ' Fill runs before the transaction starts, on the not-yet-open connection, so the list
            ' reflects the data as it was before any change here.
            Dim da As New SqlClient.SqlDataAdapter(mycommand)
            Dim dtt As New DataTable("rj_transhd")
            da.Fill(dtt)

            Dim k As Integer
            ' Number of billing headers found; zero skips the detail loop, but the header delete
            ' still runs and simply matches no rows.
            k = dtt.Rows.Count

            'delete rj_transhd and rj_transdt 
            Dim tr1 As SqlClient.SqlTransaction
            ' All later commands share this connection and must carry tr1, because SqlClient
            ' rejects a command on a connection that has a pending local transaction unless that
            ' command is enlisted in it.
            dbConn.Open()
            tr1 = dbConn.BeginTransaction()
            mycommandapres.Transaction = tr1
            cmdDelHis.Transaction = tr1
            cmdHis.Transaction = tr1

            'eksekusi ke DB
            Try
                ' Order inside the transaction: clear the posting flag, insert history, run the
                ' history delete procedure, delete details per header, then delete the headers;
                ' every step commits or rolls back together.
                mycommandapres.ExecuteNonQuery()
                cmdHis.ExecuteNonQuery()
                cmdDelHis.ExecuteNonQuery()
                Dim i As Integer
                ' One delete per billing header number; e.g. two headers found gives two delete
                ' commands, each limited to that nobukti, the prescription's registration number
                ' and the service code.
                For i = 0 To k - 1
                    Dim nob As String
                    nob = dtt.Rows(i)("nobukti")

                    Dim rr As String
                    rr = "delete rj_transdt where nobukti = @nobukti and noreg = @noreg and kdlayan = @kdlayan"
                    Dim mycommandhis As New SqlClient.SqlCommand
                    With mycommandhis
                        .CommandText = rr
                        .CommandType = CommandType.Text
                        .Connection = dbConn
                        .Transaction = tr1
                        .Parameters.AddWithValue("@nobukti", Trim(nob))
                        .Parameters.AddWithValue("@noreg", Trim(noreg))
                        ' Service code read from the application setting "kdlayanfm";
                        ' fPaymentExists uses the same value, so only the pharmacy service lines
                        ' are removed.
                        .Parameters.AddWithValue("@kdlayan", Common.Methods.GetSettingParameter("kdlayanfm", (HisConfiguration.AppId)))
                        .ExecuteNonQuery()
                    End With
                Next

                    Dim ql As String
                    ' Headers are removed after their detail rows, all selected by the
                    ' prescription number rather than by the nobukti list.
                    ql = "delete rj_transhd where noresep = @noresep"
                    Dim mycommandhisx As New SqlClient.SqlCommand
                    With mycommandhisx
                        .CommandText = ql
                        .CommandType = CommandType.Text
                        .Connection = dbConn
                        .Transaction = tr1
                        .Parameters.AddWithValue("@noresep", Trim(_noTransaksi.Value))
                        .ExecuteNonQuery()
                    End With

                    ' Reached only when every statement succeeded; nothing is visible to other
                    ' connections before this point.
                    tr1.Commit()
            Catch ex As Exception
                ' Any failing statement undoes all earlier ones, including the posting flag reset,
                ' and the error is then handed to ExceptionManager.Publish.
                tr1.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                ' Runs on success and on failure, closing the connection that the explicit Open
                ' above acquired.
                dbConn.Close()
                dbConn = Nothing
            End Try


        End If

           
    End Sub
    ''' <summary>
    ''' Variant of unpostingResep for the md_ billing tables. It checks the posting flag, payment
    ''' and return separately, each with its own message, and looks up payment by registration and
    ''' prescription number.
    ''' </summary>
    Private Sub unpostingResep_pm()
        Dim objResep As New resepHd(HisConfiguration.ConnectionString)
        Dim errMessage As String = "Resep tidak bisa di-unposting; resep belum di posting."
        Dim errMessage1 As String = "Resep tidak bisa di-unposting; resep sudah ada pembayaran."
        Dim errMessage2 As String = "Resep tidak bisa di-unposting; resep sudah ada retur."

        ' Both the prescription number and the RJ bukti number are set before SelectOne, so the
        ' lookup uses the pair.
        objResep.Noresep = _noTransaksi
        objResep.NobuktiRj = _NobuktiRJ

        Dim noreg As String
        If objResep.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
            noreg = objResep.Noreg.Value
            ' The three checks run one after another, so more than one message can be published
            ' for the same prescription.
            If Not objResep.Posting.Value Then
                ExceptionManager.Publish(New Exception(errMessage))
            End If
            ' Payment test that receives the prescription number as well as the registration
            ' number.
            If fPaymentExists_pm(noreg, _noTransaksi.Value) Then
                ExceptionManager.Publish(New Exception(errMessage1))
            End If
            If fReturnResepExists(noreg) Then
                ExceptionManager.Publish(New Exception(errMessage2))
            End If

            Dim dbConn As New SqlClient.SqlConnection(HisConfiguration.ConnectionString)

            Dim query As String

            query = "update fm_hdresep set posting = 0 where noresep = @noresep"
            Dim mycommandapres As New SqlClient.SqlCommand
            With mycommandapres
                .CommandText = query
                .CommandType = CommandType.Text
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            'masukkan data resep ke history
            Dim qHis As String
            qHis = "spfm_History_Unposting_InsertPenjualanResepRJ"
            Dim cmdHis As New SqlClient.SqlCommand
            With cmdHis
                .CommandText = qHis
                .CommandType = CommandType.StoredProcedure
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            'hapus history bedasarkan noregistrasi
            Dim qDelHis As String
            qDelHis = "spfm_History_DeleteHistoryResep"
            Dim cmdDelHis As New SqlClient.SqlCommand
            With cmdDelHis
                .CommandText = qDelHis
                .CommandType = CommandType.StoredProcedure
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Parameters.Add(New SqlClient.SqlParameter("@nomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, String.Empty))
                .Parameters.Add(New SqlClient.SqlParameter("@kdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpenjualan))
            End With

            'From SIMRS query get transaksi
            Dim eQuery As String
            ' Billing headers here come from md_hdtransaksirj, linked by prescription number.
            eQuery = "select nobukti from md_hdtransaksirj where noresep = @noresep"

            Dim dt As New DataTable("md_hdtransaksirj")
            Dim mycommand As New SqlClient.SqlCommand
            With mycommand
                .CommandText = eQuery
                .CommandType = CommandType.Text
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With
            Dim da As New SqlClient.SqlDataAdapter(mycommand)
            Dim dtt As New DataTable("md_hdtransaksirj")
            da.Fill(dtt)

            Dim k As Integer
            k = dtt.Rows.Count

            Dim tr1 As SqlClient.SqlTransaction
            dbConn.Open()
            tr1 = dbConn.BeginTransaction()
            mycommandapres.Transaction = tr1
            cmdDelHis.Transaction = tr1
            cmdHis.Transaction = tr1

            'eksekusi ke DB
            Try
                mycommandapres.ExecuteNonQuery()
                cmdHis.ExecuteNonQuery()
                cmdDelHis.ExecuteNonQuery()
                Dim i As Integer
                For i = 0 To k - 1
                    Dim nob As String
                    nob = dtt.Rows(i)("nobukti")

                    Dim rr As String
                    ' Unlike the rj_transdt delete, this one filters only on nobukti and
                    ' registration number, with no service-code condition.
                    rr = "delete md_dttransaksirj where nobukti = @nobukti and noreg = @noreg"
                    Dim mycommandhis As New SqlClient.SqlCommand
                    With mycommandhis
                        .CommandText = rr
                        .CommandType = CommandType.Text
                        .Connection = dbConn
                        .Transaction = tr1
                        .Parameters.AddWithValue("@nobukti", Trim(nob))
                        .Parameters.AddWithValue("@noreg", Trim(noreg))
                        .ExecuteNonQuery()
                    End With
                Next

                Dim ql As String
                ' Headers are deleted after their detail rows, selected by prescription number.
                ql = "delete md_hdtransaksirj where noresep = @noresep"
                Dim mycommandhisx As New SqlClient.SqlCommand
                With mycommandhisx
                    .CommandText = ql
                    .CommandType = CommandType.Text
                    .Connection = dbConn
                    .Transaction = tr1
                    .Parameters.AddWithValue("@noresep", Trim(_noTransaksi.Value))
                    .ExecuteNonQuery()
                End With

                tr1.Commit()
            Catch ex As Exception
                tr1.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                dbConn.Close()
                dbConn = Nothing
            End Try


        End If

    End Sub
    ''' <summary>
    ''' Emergency-ward counterpart of unpostingResep_pm, using the RawatDarurat resep header, the
    ''' fm_hdreseprd posting flag and the RD history procedure. All three checks publish the same
    ''' combined message.
    ''' </summary>
    Private Sub unpostingResepRd_pm()
        Dim objResep As New RawatDarurat.resepHd(HisConfiguration.ConnectionString)
        Dim errMessage As String = "Resep tidak bisa di-unposting; resep sudah ada pembayaran/retur atau resep belum di posting"
        Dim errMessage1 As String = "Resep tidak bisa di-unposting; resep sudah ada pembayaran/retur atau resep belum di posting"
        Dim errMessage2 As String = "Resep tidak bisa di-unposting; resep sudah ada pembayaran/retur atau resep belum di posting"

        ' The prescription number and RD bukti number together identify the header to load.
        objResep.Noresep = _noTransaksi
        objResep.NoBuktiRd = _NobuktiRd

        Dim noreg As String
        If objResep.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
            noreg = objResep.Noreg.Value
            If Not objResep.Posting.Value Then
                ExceptionManager.Publish(New Exception(errMessage))
            End If
            If fPaymentExistsRd_pm(noreg, _noTransaksi.Value) Then
                ExceptionManager.Publish(New Exception(errMessage1))
            End If
            If fReturnResepRdExists(noreg) Then
                ExceptionManager.Publish(New Exception(errMessage2))
            End If

            Dim dbConn As New SqlClient.SqlConnection(HisConfiguration.ConnectionString)

            Dim query As String

            ' Clears the posting flag in the emergency-ward prescription table, not in fm_hdresep.
            query = "update fm_hdreseprd set posting = 0 where noresep = @noresep"
            Dim mycommandapres As New SqlClient.SqlCommand
            With mycommandapres
                .CommandText = query
                .CommandType = CommandType.Text
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            'masukkan data resep ke history
            Dim qHis As String
            qHis = "spfm_History_Unposting_InsertPenjualanResepRD"
            Dim cmdHis As New SqlClient.SqlCommand
            With cmdHis
                .CommandText = qHis
                .CommandType = CommandType.StoredProcedure
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            'hapus history bedasarkan noregistrasi
            Dim qDelHis As String
            qDelHis = "spfm_History_DeleteHistoryResep"
            Dim cmdDelHis As New SqlClient.SqlCommand
            With cmdDelHis
                .CommandText = qDelHis
                .CommandType = CommandType.StoredProcedure
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Parameters.Add(New SqlClient.SqlParameter("@nomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, String.Empty))
                .Parameters.Add(New SqlClient.SqlParameter("@kdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpenjualan))
            End With

            'From SIMRS query get transaksi
            Dim eQuery As String
            ' Here nobukti is read from the detail table md_dttransaksird, because the rows to
            ' delete are found by prescription number rather than through the header.
            eQuery = "select nobukti from md_dttransaksird where noresep = @noresep"

            Dim dt As New DataTable("md_hdtransaksird")
            Dim mycommand As New SqlClient.SqlCommand
            With mycommand
                .CommandText = eQuery
                .CommandType = CommandType.Text
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With
            Dim da As New SqlClient.SqlDataAdapter(mycommand)
            Dim dtt As New DataTable("md_hdtransaksird")
            da.Fill(dtt)

            Dim k As Integer
            k = dtt.Rows.Count

            Dim tr1 As SqlClient.SqlTransaction
            dbConn.Open()
            tr1 = dbConn.BeginTransaction()
            mycommandapres.Transaction = tr1
            cmdDelHis.Transaction = tr1
            cmdHis.Transaction = tr1

            'eksekusi ke DB
            Try
                mycommandapres.ExecuteNonQuery()
                cmdHis.ExecuteNonQuery()
                cmdDelHis.ExecuteNonQuery()
                ' Only the first row's nobukti is used, taken from the list filled before the
                ' transaction because the detail rows holding it are deleted next.
                Dim nob As String
                nob = dtt.Rows(0)("nobukti")

                Dim rr As String
                ' Removes all emergency-ward detail rows for the prescription in a single
                ' statement, with no loop.
                rr = "delete md_dttransaksird where noresep = @noresep"
                Dim mycommandhis As New SqlClient.SqlCommand
                With mycommandhis
                    .CommandText = rr
                    .CommandType = CommandType.Text
                    .Connection = dbConn
                    .Transaction = tr1
                    .Parameters.AddWithValue("@noresep", _noTransaksi.Value.Trim)
                    .ExecuteNonQuery()
                End With

                Dim ql As String
                ' The header is deleted by the single nobukti taken from the first detail row,
                ' after its details are gone.
                ql = "delete md_hdtransaksird where nobukti = @nobukti"
                Dim mycommandhisx As New SqlClient.SqlCommand
                With mycommandhisx
                    .CommandText = ql
                    .CommandType = CommandType.Text
                    .Connection = dbConn
                    .Transaction = tr1
                    .Parameters.AddWithValue("@nobukti", Trim(nob))
                    .ExecuteNonQuery()
                End With

                tr1.Commit()
            Catch ex As Exception
                tr1.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                dbConn.Close()
                dbConn = Nothing
            End Try


        End If

    End Sub
    'Unposting Resep dr Odc
    Private Sub unpostingResepOdc()
        ' Same checks and deletions as unpostingResep for a prescription from Odc, but history is
        ' cleaned by a direct delete and no history rows are inserted.
        Dim obj As New resepHd(HisConfiguration.ConnectionString)
        Dim errMessage As String = "Resep tidak bisa di-unposting; resep sudah ada pembayaran/retur atau resep belum di posting"

        obj.Noresep = _noTransaksi

        Dim noreg As String
        If obj.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
            noreg = obj.Noreg.Value
            If Not obj.Posting.Value OrElse fPaymentExists(noreg) OrElse fReturnResepExists(noreg) Then
                ExceptionManager.Publish(New Exception(errMessage))
            End If

            Dim dbConn As New SqlClient.SqlConnection(HisConfiguration.ConnectionString)

            Dim query As String

            query = "update fm_hdresep set posting = 0 where noresep = @noresep"
            Dim mycommandapres As New SqlClient.SqlCommand
            With mycommandapres
                .CommandText = query
                .CommandType = CommandType.Text
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            'hapus history bedasarkan noregistrasi
            Dim qDelHis As String
            ' Deletes history rows with kdtransaksi '1025' for this transaction number, as plain
            ' SQL instead of a stored procedure.
            qDelHis = "delete history where kdtransaksi='1025' and notransaksi=@notransaksi"
            Dim cmdDelHis As New SqlClient.SqlCommand
            With cmdDelHis
                .CommandText = qDelHis
                .CommandType = CommandType.Text
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@notransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            'From SIMRS query get transaksi
            Dim eQuery As String
            eQuery = "select nobukti from rj_transhd where noresep = @noresep"

            Dim dt As New DataTable("rj_transhd")
            Dim mycommand As New SqlClient.SqlCommand
            With mycommand
                .CommandText = eQuery
                .CommandType = CommandType.Text
                .Connection = dbConn
                .Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With
            Dim da As New SqlClient.SqlDataAdapter(mycommand)
            Dim dtt As New DataTable("rj_transhd")
            da.Fill(dtt)

            Dim k As Integer
            k = dtt.Rows.Count

            'delete rj_transhd and rj_transdt 
            Dim tr1 As SqlClient.SqlTransaction
            dbConn.Open()
            tr1 = dbConn.BeginTransaction()
            ' Only two commands are prepared before the loop, so only these two are enlisted here;
            ' the loop and header deletes set tr1 on their own commands.
            mycommandapres.Transaction = tr1
            cmdDelHis.Transaction = tr1

            'eksekusi ke DB
            Try
                mycommandapres.ExecuteNonQuery()
                ' Order: clear the posting flag, delete history, delete details per header, delete
                ' headers, then commit.
                cmdDelHis.ExecuteNonQuery()
                Dim i As Integer
                For i = 0 To k - 1
                    Dim nob As String
                    nob = dtt.Rows(i)("nobukti")

                    Dim rr As String
                    rr = "delete rj_transdt where nobukti = @nobukti and noreg = @noreg and kdlayan = @kdlayan"
                    Dim mycommandhis As New SqlClient.SqlCommand
                    With mycommandhis
                        .CommandText = rr
                        .CommandType = CommandType.Text
                        .Connection = dbConn
                        .Transaction = tr1
                        .Parameters.AddWithValue("@nobukti", Trim(nob))
                        .Parameters.AddWithValue("@noreg", Trim(noreg))
                        .Parameters.AddWithValue("@kdlayan", Common.Methods.GetSettingParameter("kdlayanfm", (HisConfiguration.AppId)))
                        .ExecuteNonQuery()
                    End With
                Next

                Dim ql As String
                ql = "delete rj_transhd where noresep = @noresep"
                Dim mycommandhisx As New SqlClient.SqlCommand
                With mycommandhisx
                    .CommandText = ql
                    .CommandType = CommandType.Text
                    .Connection = dbConn
                    .Transaction = tr1
                    .Parameters.AddWithValue("@noresep", Trim(_noTransaksi.Value))
                    .ExecuteNonQuery()
                End With

                tr1.Commit()
            Catch ex As Exception
                tr1.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                dbConn.Close()
                dbConn = Nothing
            End Try


        End If

    End Sub
#End Region

#Region "Boolean Function"
    ''' <summary>
    ''' True when rj_transdt holds at least one paid line (bayar = 1) for the registration number,
    ''' the doctor in _kddokter and the pharmacy service code.
    ''' </summary>
    Private Function fPaymentExists(ByVal noreg As String) As Boolean
        ' Only the presence of a row matters; the selected columns are never read.
        Dim sqlSelect As String = "select  nobukti, noreg, kddokter, kdlayan from rj_transdt " & _
            "where bayar = 1 and noreg = @noreg and kddokter = @kddokter and kdlayan = @kdlayan"

        Dim cn As New SqlClient.SqlConnection(HisConfiguration.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand(sqlSelect, cn)
        Dim fPayment As Boolean = False
        Dim rdr As SqlClient.SqlDataReader

        ' Opened outside the Try, so a failed open propagates without reaching the Catch.
        cn.Open()
        Try
            With cmd.Parameters
                .Add("@noreg", Trim(noreg))
                .Add("@kddokter", Trim(_kddokter.Value))
                .Add("@kdlayan", Common.Methods.GetSettingParameter("kdlayanfm", (HisConfiguration.AppId)))
                ' CommandBehavior.CloseConnection ties the connection to the reader, so closing
                ' the reader below also closes cn.
                rdr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            End With
        Catch
            ' On a parameter or execution error the connection is closed here, since no reader
            ' exists to close it, and the error is rethrown unchanged.
            cn.Close()
            Throw
        End Try
        ' Read returns True if the first row exists, so the result means "at least one paid line";
        ' an empty result gives False.
        fPayment = rdr.Read
        rdr.Close()

        Return fPayment
    End Function

#End Region

End Class
End Namespace
