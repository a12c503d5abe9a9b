' Reads one doctor record by code through sprs_Dokter_SelectOne and keeps its code, name, active
' flag and DokKdSMF value in fields exposed as properties. Set Kode first, then call SelectOne;
' the base ExecuteTable runs the procedure and the fields are refreshed from the first row.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Namespace BussinessRules
Public Class Dokter
    Inherits BRInteractionBase

#Region " Member Variables "
    Private _kode As SqlString
    Private _nama As SqlString
    ''' <summary>
    ''' A plain Boolean rather than SqlBoolean, so it reads False until it is loaded or set and
    ''' cannot hold Null.
    ''' </summary>
    Private _aktif As Boolean
    ''' <summary>
    ''' A plain String that stays Nothing until a non-DBNull column or the setter supplies it.
    ''' </summary>
    Private _DokKdSMF As String
#End Region

#Region " Constructor / Destructor "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        ConnectionString = strConnectionString
    End Sub

#End Region

    ''' <summary>
    ''' Loads the row of the current Kode into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Kode is the only input and is sent as Char(10).
        Dim table As DataTable = ExecuteTable("sprs_Dokter_SelectOne", New SqlParameter("@kode", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kode))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each column is copied only when not DBNull, so a Null column keeps the field's
                ' earlier value.
                If Not IsDBNull(.Item("kode")) Then _kode = CStr(.Item("kode"))
                If Not IsDBNull(.Item("nama")) Then _nama = CStr(.Item("nama"))
                If Not IsDBNull(.Item("aktif")) Then _aktif = CBool(.Item("aktif"))
                If Not IsDBNull(.Item("DokKdSMF")) Then _DokKdSMF = CStr(.Item("DokKdSMF"))
            End With
        End If
        Return table
    End Function

    Public Property Kode() As SqlString
        Get
            Return _kode
        End Get
        Set(ByVal Value As SqlString)
            ' Kode and Nama reject Null with ArgumentOutOfRangeException, while Aktif and DokKdSMF
            ' accept any value.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kode", "Kode Dokter can't be NULL")
            Else
                _kode = Value
            End If
        End Set
    End Property

    Public Property Nama() As SqlString
        Get
            Return _nama
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nama", "Nama can't be NULL")
            Else
                _nama = Value
            End If
        End Set
    End Property
    Public Property Aktif() As Boolean
        Get
            Return _aktif
        End Get
        Set(ByVal Value As Boolean)
            _aktif = Value
        End Set
    End Property
    Public Property DokKdSMF() As String
        Get
            Return _DokKdSMF
        End Get
        Set(ByVal Value As String)
            _DokKdSMF = Value
        End Set
    End Property

End Class

End Namespace
