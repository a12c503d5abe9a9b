' Holds one Tarif_Pelayanan record: a kdlayan key, its nmlayan, a kdgroup code and three boolean
' flags. SelectOne sends the current Kdlayan to sprj_Tarif_Pelayanan_SelectOne through
' ExecuteTable and copies the first returned row into the fields, which the properties then
' expose. Kdlayan must be set before SelectOne is called.
Imports System
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace BussinessRules
Public Class Tarif_Pelayanan
    Inherits BRInteractionBase

#Region "Private Variables"
    Private _pILIH As SqlTypes.SqlBoolean
    Private _gD As SqlTypes.SqlBoolean
    Private _pAKET As SqlTypes.SqlBoolean
    Private _kdgroup As SqlTypes.SqlString
    ''' <summary>
    ''' Set and read only through its property; SelectOne never fills it.
    ''' </summary>
    Private _kdgroupOld As SqlTypes.SqlString
    Private _kdlayan As SqlTypes.SqlString
    Private _nmlayan As SqlTypes.SqlString
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub
#End Region

    ''' <summary>
    ''' Loads the row of the current Kdlayan into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' @kdlayan is Char 15, the same width Tarif_Obat uses for its kdLayan, so a longer key is
        ' cut when sent.
        Dim table As DataTable = ExecuteTable("sprj_Tarif_Pelayanan_SelectOne", New SqlParameter("@kdlayan", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlayan))
        ' Only the first row is used; a Nothing or empty table leaves every field as it was.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' DBNull columns are skipped, so their fields keep earlier values; CStr and CBool
                ' results widen to SqlString and SqlBoolean. For example, with _pAKET True and
                ' pAKET returned as DBNull, PAKET stays True.
                If Not IsDBNull(.Item("kdgroup")) Then _kdgroup = CStr(.Item("kdgroup"))
                If Not IsDBNull(.Item("kdlayan")) Then _kdlayan = CStr(.Item("kdlayan"))
                If Not IsDBNull(.Item("nmlayan")) Then _nmlayan = CStr(.Item("nmlayan"))
                If Not IsDBNull(.Item("pILIH")) Then _pILIH = CBool(.Item("pILIH"))
                If Not IsDBNull(.Item("gD")) Then _gD = CBool(.Item("gD"))
                If Not IsDBNull(.Item("pAKET")) Then _pAKET = CBool(.Item("pAKET"))
            End With
        End If
        Return table
    End Function


#Region "Property"

    ''' <summary>
    ''' Kdgroup, KdgroupOld and Kdlayan reject null in their setters, while Nmlayan, PILIH, GD and
    ''' PAKET accept null values.
    ''' </summary>
    Public Property Kdgroup() As SqlTypes.SqlString
        Get
            Return _kdgroup
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("Kdgroup", "Kdgroup can't be NULL")
            _kdgroup = Value
        End Set
    End Property

    Public Property KdgroupOld() As SqlTypes.SqlString
        Get
            Return _kdgroupOld
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("KdgroupOld", "KdgroupOld can't be NULL")
            _kdgroupOld = Value
        End Set
    End Property
    
    Public Property Kdlayan() As SqlTypes.SqlString
        Get
            Return _kdlayan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("Kdlayan", "Kdlayan can't be NULL")
            _kdlayan = Value
        End Set
    End Property    

    Public Property Nmlayan() As SqlTypes.SqlString
        Get
            Return _nmlayan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _nmlayan = Value
        End Set
    End Property

    Public Property PILIH() As SqlTypes.SqlBoolean
        Get
            Return _pILIH
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _pILIH = Value
        End Set
    End Property

    Public Property GD() As SqlTypes.SqlBoolean
        Get
            Return _gD
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _gD = Value
        End Set
    End Property

    Public Property PAKET() As SqlTypes.SqlBoolean
        Get
            Return _pAKET
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _pAKET = Value
        End Set
    End Property

#End Region


End Class
End Namespace
