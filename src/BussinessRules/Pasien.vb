Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules


    ''' <summary>
    ''' Holds the details of one patient.
    ''' </summary>
    Public Class Pasien
        Inherits BRInteractionBase


        ''' <summary>
        ''' Every SqlString and SqlDateTime field starts as Null. Norm, Nama, Marga, kdseks,
        ''' TglLahir, notelepon, jalan and gang refuse an explicit Null but stay Null if never set.
        ''' StatusPasien, JenisKelamin and Alergi accept Null.
        ''' </summary>
        Private _norm As SqlString
        Private _nama As SqlString
        Private _marga As SqlString
        Private _kdseks As SqlString
        Private _notelepon As SqlString
        Private _jalan As SqlString
        Private _gang As SqlString

        Private _Alergi As SqlString
        Private _StatusPasien As SqlString
        Private _jeniskelamin As SqlString


        Private _tgllahir As SqlDateTime

        ''' <summary>
        ''' The age parts are separate plain Integers with a default of 0, so an unset age cannot be
        ''' told apart from zero. Nothing here derives them from TglLahir or checks that they agree.
        ''' </summary>
        Private _umurtahun As Integer
        Private _umurbulan As Integer
        Private _umurhari As Integer
        ''' <summary>
        ''' These plain String fields default to Nothing rather than a SqlString Null, so callers
        ''' test them against Nothing or with String.IsNullOrEmpty, not with IsNull.
        ''' </summary>
        Private _kddokter As String
        Private _catatan As String
        Private _nmfile As String
        Public Sub New()

        End Sub
        Public Sub New(ByVal strConnectionString As String)
            ' The connection string goes through the inherited ConnectionString property, because
            ' this class declares no field of its own for it. The parameterless constructor above
            ' sets nothing, so that property keeps whatever the base class gives it.
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Loads the row of the current Norm into the fields. Returns the table, empty when no row
        ''' matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' The key is sent as a fixed-length Char parameter of size 15, holding the current
            ' _norm. If Norm was never set, that value is still a SqlString Null. SourceColumn and
            ' DataRowVersion.Proposed only matter when a DataAdapter updates a table, so they have
            ' no effect on this query.
            Dim table As DataTable = ExecuteTable("sprs_Pasien_SelectOne", New SqlClient.SqlParameter("@norm", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _norm))
            ' When the table is Nothing or has no rows, every field keeps its earlier value. A
            ' failed or empty lookup therefore leaves the object holding whatever patient was
            ' there before.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Each column is copied only when it is not DBNull. A Null column leaves the
                    ' field as it was rather than clearing it. For example, after loading a
                    ' patient with Alergi set and then one whose Alergi is Null, _Alergi still
                    ' holds the first patient's value. The fields are written directly, so the
                    ' setters that refuse Null are bypassed.
                    If Not IsDBNull(.Item("norm")) Then _norm = CStr(.Item("norm"))
                    If Not IsDBNull(.Item("nama")) Then _nama = CStr(.Item("nama"))
                    If Not IsDBNull(.Item("marga")) Then _marga = CStr(.Item("marga"))
                    If Not IsDBNull(.Item("kdseks")) Then _kdseks = CStr(.Item("kdseks"))
                    If Not IsDBNull(.Item("notelepon")) Then _notelepon = CStr(.Item("notelepon"))
                    If Not IsDBNull(.Item("jalan")) Then _jalan = CStr(.Item("jalan"))
                    If Not IsDBNull(.Item("gang")) Then _gang = CStr(.Item("gang"))
                    If Not IsDBNull(.Item("Alergi")) Then _Alergi = CStr(.Item("Alergi"))
                    If Not IsDBNull(.Item("StatusPasien")) Then _StatusPasien = CStr(.Item("StatusPasien"))
                    If Not IsDBNull(.Item("jeniskelamin")) Then _jeniskelamin = CStr(.Item("jeniskelamin"))
                    ' CDate gives a Date, which is widened to SqlDateTime. A date earlier than 1
                    ' January 1753 is outside the SqlDateTime range and makes this conversion
                    ' throw.
                    If Not IsDBNull(.Item("tgllahir")) Then _tgllahir = CDate(.Item("tgllahir"))
                    ' CInt rounds a fractional value to the nearest Integer, with halves going to
                    ' the even number. For example, 2.5 becomes 2 and 3.5 becomes 4.
                    If Not IsDBNull(.Item("umurtahun")) Then _umurtahun = CInt(.Item("umurtahun"))
                    If Not IsDBNull(.Item("umurbulan")) Then _umurbulan = CInt(.Item("umurbulan"))
                    If Not IsDBNull(.Item("umurhari")) Then _umurhari = CInt(.Item("umurhari"))
                    If Not IsDBNull(.Item("kddokter")) Then _kddokter = CStr(.Item("kddokter"))
                    If Not IsDBNull(.Item("catatan")) Then _catatan = CStr(.Item("catatan"))
                    If Not IsDBNull(.Item("nmfile")) Then _nmfile = CStr(.Item("nmfile"))
                End With
            End If
            ' The same table is returned after the fields are filled, so callers can still read
            ' columns that have no property here.
            Return table
        End Function

        Public Property StatusPasien() As SqlString

            Get
                Return _StatusPasien
            End Get

            Set(ByVal Value As SqlString)
                _StatusPasien = Value
            End Set

        End Property
        Public Property JenisKelamin() As SqlString

            Get
                Return _jeniskelamin
            End Get

            Set(ByVal Value As SqlString)
                _jeniskelamin = Value
            End Set

        End Property
        Public Property Alergi() As SqlString

            Get
                Return _Alergi
            End Get

            Set(ByVal Value As SqlString)
                _Alergi = Value
            End Set

        End Property
        Public Property Norm() As SqlString

            Get
                Return _norm
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    ' The exception names the parameter "norm" in lower case, so code that matches
                    ' on ParamName must use that spelling.
                    Throw New ArgumentOutOfRangeException("norm", "No. RM can't be NULL")
                End If
                _norm = Value
            End Set

        End Property

        Public Property Nama() As SqlString

            Get
                Return _nama
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    ' This ParamName matches the property name exactly. Norm instead uses
                    ' lower-case "norm", so the spelling is not consistent across setters.
                    Throw New ArgumentOutOfRangeException("Nama", "Nama can't be NULL")
                End If
                _nama = Value
            End Set

        End Property
        Public Property Marga() As SqlString

            Get
                Return _marga
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Marga", "Marga can't be NULL")
                End If
                _marga = Value
            End Set

        End Property

        Public Property kdseks() As SqlString

            Get
                Return _kdseks
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    ' The ParamName "Kdseks" starts with a capital K, while the property is
                    ' spelled kdseks. A case-sensitive match on ParamName must use "Kdseks".
                    Throw New ArgumentOutOfRangeException("Kdseks", "Kdseks can't be NULL")
                End If
                _kdseks = Value
            End Set

        End Property
        Public Property TglLahir() As SqlDateTime

            Get
                Return _tgllahir
            End Get

            Set(ByVal Value As SqlDateTime)
                ' A non-Null SqlDateTime is already within the SQL Server date range by
                ' construction, so Null is the only case left to reject.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("TglLahir", "TglLahir can't be NULL")
                End If
                _tgllahir = Value
            End Set

        End Property
        Public Property notelepon() As SqlString

            Get
                Return _notelepon
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("notelepon", "notelepon can't be NULL")
                End If
                _notelepon = Value
            End Set

        End Property
        Public Property jalan() As SqlString

            Get
                Return _jalan
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("jalan", "jalan can't be NULL")
                End If
                _jalan = Value
            End Set

        End Property
        Public Property gang() As SqlString

            Get
                Return _gang
            End Get

            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("gang", "gang can't be NULL")
                End If
                _gang = Value
            End Set

        End Property
        Public Property UmurTahun() As Integer

            Get
                Return _umurtahun
            End Get

            Set(ByVal Value As Integer)
                ' Any Integer is accepted here, including negative values.
                _umurtahun = Value
            End Set

        End Property
        Public Property UmurBulan() As Integer

            Get
                Return _umurbulan
            End Get

            Set(ByVal Value As Integer)
                ' No check links the age parts together. For example, UmurBulan can be set to 15
                ' next to any UmurTahun, and nothing carries the months over into years.
                _umurbulan = Value
            End Set

        End Property
        Public Property UmurHari() As Integer

            Get
                Return _umurhari
            End Get

            Set(ByVal Value As Integer)
                _umurhari = Value
            End Set

        End Property
        ''' <summary>
        ''' Nothing and empty strings are both stored as given. SelectOneWithLastVisitToRJ
        ''' overwrites this field from its query.
        ''' </summary>
        Public Property KdDokter() As String
            Get
                Return _kddokter
            End Get
            Set(ByVal Value As String)
                _kddokter = Value
            End Set
        End Property
        Public Property Catatan() As String
            Get
                Return _catatan
            End Get
            Set(ByVal Value As String)
                _catatan = Value
            End Set
        End Property
        ''' <summary>
        ''' NmFile has no setter check. It is filled only by SelectOne, from the nmfile column.
        ''' </summary>
        Public Property NmFile() As String
            Get
                Return _nmfile
            End Get
            Set(ByVal Value As String)
                _nmfile = Value
            End Set
        End Property
        ''' <summary>
        ''' Patient Norm with the age and doctor of the last outpatient visit; the first row fills
        ''' the name, address, sex, birth date, UmurTahun, UmurBulan, UmurHari and KdDokter.
        ''' </summary>
        Public Function SelectOneWithLastVisitToRJ() As DataTable
            ' This parameter uses the name-and-value constructor, so its type is inferred from the
            ' SqlString value (NVarChar). SelectOne instead declares the same key as Char of size
            ' 15.
            Dim table As DataTable = ExecuteTable("sprs_Pasien_SelectOneWithLastVisitToRJ", New SqlClient.SqlParameter("@norm", _norm))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Here each listed column is assigned unconditionally through ProcessNull. The
                    ' field therefore takes whatever ProcessNull returns, even for a DBNull
                    ' column, whereas SelectOne keeps the old value in that case.
                    _nama = ProcessNull.GetString(.Item("nama"))
                    _marga = ProcessNull.GetString(.Item("marga"))
                    _jalan = ProcessNull.GetString(.Item("jalan"))
                    _kdseks = ProcessNull.GetString(.Item("kdseks"))
                    ' The birth date still uses the IsDBNull guard, so a Null tgllahir in this
                    ' result keeps the previously loaded date.
                    If Not IsDBNull(.Item("tgllahir")) Then _tgllahir = CDate(.Item("tgllahir"))
                    ' The age parts come from the last-visit query rather than from the birth
                    ' date, so they may not agree with TglLahir.
                    _umurtahun = ProcessNull.GetInt32(.Item("umurtahun"))
                    _umurbulan = ProcessNull.GetInt32(.Item("umurbulan"))
                    _umurhari = ProcessNull.GetInt32(.Item("umurhari"))
                    ' Fields this query does not list keep their earlier values: norm, notelepon,
                    ' gang, Alergi, StatusPasien, jeniskelamin, catatan and nmfile.
                    _kddokter = ProcessNull.GetString(.Item("kddokter"))
                End With
            End If
            ' As in SelectOne, a Nothing or empty table leaves every field unchanged and is
            ' returned as is.
            Return table
        End Function

    End Class
End Namespace
