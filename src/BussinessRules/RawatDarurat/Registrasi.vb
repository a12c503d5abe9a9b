Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules.RawatDarurat
    ''' <summary>
    ''' Registration of an emergency (RD) visit: the sibling of the outpatient Registrasi and of
    ''' RawatInap.Registrasi. The lookups by registration number fill the properties from the first
    ''' row; the lookups by arrival date return the list of visits of that day.
    ''' </summary>
    Public Class Registrasi
        Inherits BRInteractionBase

        ''' <summary>
        ''' These fields are filled only by SelectByNoReg, from the first row it gets. Of the other
        ''' lookups, SelectForValidationBayar reads only _noreg and the three by-date lookups read
        ''' only _tgldatang, so set those through their properties before calling them.
        ''' </summary>
        Private _noreg, _norm, _jamdatang, _kddokter, _kdjmbayar, _kdperusahaan, _nomember, _kdpengirim, _nopengirim, _triage As SqlString
        ''' <summary>
        ''' This field is the key of the three by-date lookups, and SelectByNoReg also overwrites
        ''' it. So SelectOne followed by SelectByTglDatang lists the visits on the arrival date of
        ''' the registration just found.
        ''' </summary>
        Private _tgldatang As SqlDateTime
        Private _kunjunganbaru As SqlBoolean

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal strConnectionString As String)
            MyBase.New()
            ' This is assigned after MyBase.New, so the given string replaces anything the base
            ' constructor set.
            Me.ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' The registration NoReg; its fields are filled when a row is found.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' recStatus is not used. Both SelectOne and SelectForInfoReg go through SelectByNoReg,
            ' so each call overwrites the properties. The procedure must return all eleven columns
            ' read there, otherwise the DataRow indexer throws ArgumentException.
            Return SelectByNoReg("sprd_Registrasi_SelectOne")
        End Function

        ''' <summary>
        ''' The registration NoReg with its patient and payer details, as the sale pages show it.
        ''' </summary>
        Public Function SelectForInfoReg(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Calling this also refills every property from the first row, just as SelectOne does.
            Return SelectByNoReg("sprd_Registrasi_SelectForInfoReg")
        End Function

        ''' <summary>
        ''' A row when registration NoReg is still open for posting (neither void nor paid).
        ''' </summary>
        Public Function SelectForValidationBayar() As DataTable
            ' No field is filled from this result, so callers judge the registration by the row
            ' count: one or more rows means it is still open.
            Return ExecuteTable("sprd_Registrasi_SelectForValidationBayar", New SqlParameter("@noreg", _noreg))
        End Function

        Public Function SelectByTglDatang() As DataTable
            ' The table is returned unchanged, and the properties keep whatever they held before
            ' the call.
            Return ExecuteTable("sprd_Registrasi_SelectByTglDatang", New SqlParameter("@tgldatang", _tgldatang))
        End Function

        ''' <summary>
        ''' The visits of the day that have a job order, listed by receipt number.
        ''' </summary>
        Public Function SelectByTglDatangJo() As DataTable
            ' This is keyed only by _tgldatang, like SelectByTglDatang, and leaves the fields
            ' untouched.
            Return ExecuteTable("sprd_Registrasi_SelectByTglDatangJo", New SqlParameter("@tgldatang", _tgldatang))
        End Function

        Public Function SelectByTglDatangForSelReg() As DataTable
            ' This is another by-date list that is keyed by _tgldatang and does not fill the
            ' properties.
            Return ExecuteTable("sprd_Registrasi_SelectByTglDatangForSelReg", New SqlParameter("@tgldatang", _tgldatang))
        End Function

        ''' <summary>
        ''' True when prescription <paramref name="noResep"/> of registration
        ''' <paramref name="noReg"/> has a paid line in the emergency billing.
        ''' </summary>
        Public Function IsBayarPosting(ByVal noResep As String, ByVal noReg As String) As Boolean
            ' Unlike the other lookups, the keys arrive as arguments, so NoReg does not need to be
            ' set and is not changed. @bbayar is always True, so only paid lines count.
            Dim table As DataTable = ExecuteTable("spmd_dttransaksird_SelectBayar", New SqlParameter("@noresep", noResep), New SqlParameter("@noreg", noReg), New SqlParameter("@bbayar", True))
            ' A table of Nothing and an empty table both give False, meaning the prescription is
            ' not paid.
            Return table IsNot Nothing AndAlso table.Rows.Count > 0
        End Function

        Private Function SelectByNoReg(ByVal procName As String) As DataTable
            Dim table As DataTable = ExecuteTable(procName, New SqlParameter("@noreg", _noreg))
            ' When no row comes back the fields keep their earlier values and are not cleared.
            ' Test the returned row count, not the properties.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                Dim row As DataRow = table.Rows(0)
                _norm = ProcessNull.GetString(row("norm"))
                ' A DBNull arrival date becomes SqlDateTime.Null; any other value is converted
                ' with CDate. For example, a row holding a date gives a non-null SqlDateTime with
                ' that date, and a NULL column gives IsNull = True.
                _tgldatang = If(IsDBNull(row("tgldatang")), SqlDateTime.Null, New SqlDateTime(CDate(row("tgldatang"))))
                _jamdatang = ProcessNull.GetString(row("jamdatang"))
                _kddokter = ProcessNull.GetString(row("kddokter"))
                _kdjmbayar = ProcessNull.GetString(row("kdjmbayar"))
                _kdperusahaan = ProcessNull.GetString(row("kdperusahaan"))
                _nomember = ProcessNull.GetString(row("nomember"))
                _kdpengirim = ProcessNull.GetString(row("kdpengirim"))
                _nopengirim = ProcessNull.GetString(row("nopengirim"))
                ' This value is converted to SqlBoolean on assignment.
                _kunjunganbaru = ProcessNull.GetBoolean(row("kunjunganbaru"))
                _triage = ProcessNull.GetString(row("triage"))
            End If
            Return table
        End Function

        ''' <summary>
        ''' NoReg is the key sent by SelectOne, SelectForInfoReg and SelectForValidationBayar;
        ''' SelectByNoReg reads it but never writes it.
        ''' </summary>
        Public Property NoReg() As SqlString
            Get
                Return _noreg
            End Get
            Set(ByVal Value As SqlString)
                _noreg = Value
            End Set
        End Property

        Public Property NoRM() As SqlString
            Get
                Return _norm
            End Get
            Set(ByVal Value As SqlString)
                _norm = Value
            End Set
        End Property

        ''' <summary>
        ''' This is the input of the three by-date lookups, and SelectOne and SelectForInfoReg
        ''' overwrite it with the found row's date.
        ''' </summary>
        Public Property tgldatang() As SqlDateTime
            Get
                Return _tgldatang
            End Get
            Set(ByVal Value As SqlDateTime)
                _tgldatang = Value
            End Set
        End Property

        Public Property jamdatang() As SqlString
            Get
                Return _jamdatang
            End Get
            Set(ByVal Value As SqlString)
                _jamdatang = Value
            End Set
        End Property

        Public Property kddokter() As SqlString
            Get
                Return _kddokter
            End Get
            Set(ByVal Value As SqlString)
                _kddokter = Value
            End Set
        End Property

        Public Property kdjmbayar() As SqlString
            Get
                Return _kdjmbayar
            End Get
            Set(ByVal Value As SqlString)
                _kdjmbayar = Value
            End Set
        End Property

        Public Property kdperusahaan() As SqlString
            Get
                Return _kdperusahaan
            End Get
            Set(ByVal Value As SqlString)
                _kdperusahaan = Value
            End Set
        End Property

        Public Property nomember() As SqlString
            Get
                Return _nomember
            End Get
            Set(ByVal Value As SqlString)
                _nomember = Value
            End Set
        End Property

        Public Property kdpengirim() As SqlString
            Get
                Return _kdpengirim
            End Get
            Set(ByVal Value As SqlString)
                _kdpengirim = Value
            End Set
        End Property

        Public Property nopengirim() As SqlString
            Get
                Return _nopengirim
            End Get
            Set(ByVal Value As SqlString)
                _nopengirim = Value
            End Set
        End Property

        Public Property KunjunganBaru() As SqlBoolean
            Get
                Return _kunjunganbaru
            End Get
            Set(ByVal Value As SqlBoolean)
                _kunjunganbaru = Value
            End Set
        End Property

        ''' <summary>
        ''' triage is read back from its own column in SelectByNoReg and is never sent by any lookup
        ''' here.
        ''' </summary>
        Public Property triage() As SqlString
            Get
                Return _triage
            End Get
            Set(ByVal Value As SqlString)
                _triage = Value
            End Set
        End Property
    End Class
End Namespace
