' Holds one coverage entry tying an institution code, an app code and an item code to NilaiPc,
' four NilaiRp values and the Include and FPersen flags. Callers set KdInstansi, KdItem and App
' through the properties and then call SelectOne, which fills the remaining fields from the first
' returned row. Alternatively, they set KdInstansi and App and call GetStatusCoverage, which fills
' Include alone. Both reads go through the inherited ExecuteTable and write straight into the
' fields behind the properties, so a later property read shows whatever the last query left there.
Imports System.Data
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports System.Data.SqlClient
Imports eWorld.UI

Namespace BussinessRules
Public Class CoverageInstansi
    Inherits BRInteractionBase

#Region " Member Variables "
    ''' <summary>
    ''' Sql-typed fields start as SQL null until a setter or a load assigns them, and no setter in
    ''' this class rejects null, so a null key is passed on to the database as a null parameter.
    ''' </summary>
    Private _kdInstansi As SqlString
    Private _app As SqlString
    Private _kdItem As SqlString
    Private _usrInsert, _usrUpdate As SqlString
    Private _nilaiPc As SqlDecimal
    Private _nilaiRp1, _nilaiRp2, _nilaiRp3, _nilaiRp4 As SqlDecimal
    Private _include As SqlBoolean
    Private _fPersen As SqlBoolean
#End Region

    ''' <summary>
    ''' Whether the coverage list of institution KdInstansi for App includes or excludes its items:
    ''' the first row fills Include.
    ''' </summary>
    Public Function GetStatusCoverage() As DataTable
        ' The two-argument SqlParameter form lets the parameter type be inferred from the
        ' SqlString values, unlike SelectOne, which fixes Char lengths.
        Dim table As DataTable = ExecuteTable("sprs_CoverageInstansi_GetStatusCoverage", New SqlParameter("@kdinstansi", _kdInstansi), New SqlParameter("@App", _app))
        ' Only the first row counts; with no rows, or Nothing from ExecuteTable, Include keeps its
        ' earlier value, so the returned table, not Include, shows whether a row was found.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then _include = ProcessNull.GetBoolean(table.Rows(0)("include"))
        Return table
    End Function

#Region " Class Property Declarations "

    Public Property App() As SqlString
        Get
            Return _app
        End Get
        Set(ByVal Value As SqlString)
            _app = Value
        End Set
    End Property

    Public Property KdInstansi() As SqlString
        Get
            Return _kdInstansi
        End Get
        Set(ByVal Value As SqlString)
            _kdInstansi = Value
        End Set
    End Property

    Public Property KdItem() As SqlString
        Get
            Return _kdItem
        End Get
        Set(ByVal Value As SqlString)
            _kdItem = Value
        End Set
    End Property

    ''' <summary>
    ''' GetStatusCoverage and SelectOne both write this field, so whichever ran last decides what
    ''' Include returns.
    ''' </summary>
    Public Property Include() As SqlBoolean
        Get
            Return _include
        End Get
        Set(ByVal Value As SqlBoolean)
            _include = Value
        End Set
    End Property

    Public Property FPersen() As SqlBoolean
        Get
            Return _fPersen
        End Get
        Set(ByVal Value As SqlBoolean)
            _fPersen = Value
        End Set
    End Property

    Public Property NilaiPc() As SqlDecimal
        Get
            Return _nilaiPc
        End Get
        Set(ByVal Value As SqlDecimal)
            _nilaiPc = Value
        End Set
    End Property

    Public Property NilaiRp1() As SqlDecimal
        Get
            Return _nilaiRp1
        End Get
        Set(ByVal Value As SqlDecimal)
            _nilaiRp1 = Value
        End Set
    End Property

    Public Property NilaiRp2() As SqlDecimal
        Get
            Return _nilaiRp2
        End Get
        Set(ByVal Value As SqlDecimal)
            _nilaiRp2 = Value
        End Set
    End Property

    Public Property NilaiRp3() As SqlDecimal
        Get
            Return _nilaiRp3
        End Get
        Set(ByVal Value As SqlDecimal)
            _nilaiRp3 = Value
        End Set
    End Property

    Public Property NilaiRp4() As SqlDecimal
        Get
            Return _nilaiRp4
        End Get
        Set(ByVal Value As SqlDecimal)
            _nilaiRp4 = Value
        End Set
    End Property

    Public Property UsrInsert() As SqlString
        Get
            Return _usrInsert
        End Get
        Set(ByVal Value As SqlString)
            _usrInsert = Value
        End Set
    End Property

    Public Property UsrUpdate() As SqlString
        Get
            Return _usrUpdate
        End Get
        Set(ByVal Value As SqlString)
            _usrUpdate = Value
        End Set
    End Property

#End Region

#Region "Public Function Insert Query"

    Public Overrides Function Insert() As Boolean

    End Function

#End Region

#Region "Public Update Method "

    Public Overrides Function Update() As Boolean

    End Function

#End Region

#Region "Public Delete Method "

    Public Overrides Function Delete() As Boolean

    End Function

#End Region

#Region " Class Method Select "

    Public Overrides Function SelectAll() As DataTable

    End Function

    ''' <summary>
    ''' Loads the row of the current KdInstansi, KdItem and App into the fields. Returns the table,
    ''' empty when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Each key goes out as a fixed-length Char parameter, 10 for the institution and app codes
        ' and 15 for the item code, with the current field values, including any SQL null.
        Dim table As DataTable = ExecuteTable("sprs_CoverageInstansi_SelectOne", _
            New SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdInstansi), _
            New SqlParameter("@kditem", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem), _
            New SqlParameter("@App", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _app))
        ' Both Nothing and an empty table skip the copy, leaving every field as it was before the
        ' call.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each column is copied only when it is not DBNull, so a null column keeps the
                ' field's earlier value rather than clearing it; for example, a row with nilaiRp3
                ' null leaves NilaiRp3 as it was set before the call. CStr and CDec results
                ' convert implicitly to SqlString and SqlDecimal.
                If Not IsDBNull(.Item("kdInstansi")) Then _kdInstansi = CStr(.Item("kdInstansi"))
                If Not IsDBNull(.Item("app")) Then _app = CStr(.Item("app"))
                If Not IsDBNull(.Item("kdItem")) Then _kdItem = CStr(.Item("kdItem"))
                If Not IsDBNull(.Item("usrInsert")) Then _usrInsert = CStr(.Item("usrInsert"))
                If Not IsDBNull(.Item("usrUpdate")) Then _usrUpdate = CStr(.Item("usrUpdate"))
                If Not IsDBNull(.Item("nilaiPc")) Then _nilaiPc = CDec(.Item("nilaiPc"))
                If Not IsDBNull(.Item("nilaiRp1")) Then _nilaiRp1 = CDec(.Item("nilaiRp1"))
                If Not IsDBNull(.Item("nilaiRp2")) Then _nilaiRp2 = CDec(.Item("nilaiRp2"))
                If Not IsDBNull(.Item("nilaiRp3")) Then _nilaiRp3 = CDec(.Item("nilaiRp3"))
                If Not IsDBNull(.Item("nilaiRp4")) Then _nilaiRp4 = CDec(.Item("nilaiRp4"))
                ' This overwrites any Include value that GetStatusCoverage stored, because both
                ' write the same field.
                If Not IsDBNull(.Item("include")) Then _include = CBool(.Item("include"))
                If Not IsDBNull(.Item("fPersen")) Then _fPersen = CBool(.Item("fPersen"))
            End With
        End If
        ' The table is returned even after the copy, so callers can still read the row directly.
        Return table
    End Function

#End Region

End Class
End Namespace
