' Reads customer records from SQL Server through stored procedures. SelectAll returns every row
' from sprs_customer_SelectAll, and SelectOne fetches the row for the current kdcustomer and
' copies its columns into the fields behind the public properties. Insert, Update and Delete
' return Nothing, which a Boolean function turns into False, so this class writes no customer
' data. The properties store any value, Null included, with no checks.
Imports DRAVANIX.Common
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace BussinessRules
Public Class customer
    Inherits BRInteractionBase

#Region "Text"

#Region "Member Variables"

    ''' <summary>
    ''' SelectOne fills these fields from result columns of the same names.
    ''' </summary>
    Private _kdcustomer, _nmcustomer, _type, _direktur, _cperson, _alamat, _kota, _kodepos, _telepon, _faximili As SqlString
    Private _kdmarkupfm, _kdmarkuplg As SqlString
    Private _disctn As SqlBoolean
    ''' <summary>
    ''' Filled from the markupfm and markuplg columns via CDbl.
    ''' </summary>
    Private _markupfm, _markuplg As SqlDouble

#End Region

#Region "Constructor"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Puts the connection string on the inherited ConnectionString property.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        Me.ConnectionString = strConnectionString
    End Sub

#End Region

#Region "Behaviors"
    ''' <summary>
    ''' Returning Nothing from a Boolean function gives False, so each of these three write methods
    ''' reports failure without touching the database.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Return Nothing
    End Function
    Public Overrides Function Update() As Boolean
        Return Nothing
    End Function
    Public Overrides Function Delete() As Boolean
        Return Nothing
    End Function
    ''' <summary>
    ''' Fills a DataTable named rs_customer from sprs_customer_SelectAll. On error it publishes the
    ''' exception and returns Nothing.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "sprs_customer_SelectAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim toReturn As DataTable = New DataTable("rs_customer")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            _mainConnection.Open()
            adapter.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' The Finally block closes the connection and disposes the command and adapter whether
            ' or not Fill succeeded.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current kdcustomer into the fields. Returns the table, empty when no
    ''' row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The current _kdcustomer is the only input, so kdcustomer must be set before the call.
        Dim table As DataTable = ExecuteTable("sprs_customer_SelectOne", New SqlParameter("@kdcustomer", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdcustomer))
        ' When the table is Nothing or empty, the fields keep their earlier values and the table
        ' is returned unchanged.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            ' Only the first row is read, even if the procedure returns more than one.
            With table.Rows(0)
                ' A DBNull column leaves its field as it was, not Null. The String from CStr
                ' converts implicitly to SqlString.
                If Not IsDBNull(.Item("kdcustomer")) Then _kdcustomer = CStr(.Item("kdcustomer"))
                If Not IsDBNull(.Item("nmcustomer")) Then _nmcustomer = CStr(.Item("nmcustomer"))
                If Not IsDBNull(.Item("type")) Then _type = CStr(.Item("type"))
                If Not IsDBNull(.Item("direktur")) Then _direktur = CStr(.Item("direktur"))
                If Not IsDBNull(.Item("cperson")) Then _cperson = CStr(.Item("cperson"))
                If Not IsDBNull(.Item("alamat")) Then _alamat = CStr(.Item("alamat"))
                If Not IsDBNull(.Item("kota")) Then _kota = CStr(.Item("kota"))
                If Not IsDBNull(.Item("kodepos")) Then _kodepos = CStr(.Item("kodepos"))
                If Not IsDBNull(.Item("telepon")) Then _telepon = CStr(.Item("telepon"))
                If Not IsDBNull(.Item("faximili")) Then _faximili = CStr(.Item("faximili"))
                If Not IsDBNull(.Item("kdmarkupfm")) Then _kdmarkupfm = CStr(.Item("kdmarkupfm"))
                ' CDbl's result converts implicitly to SqlDouble. No Try surrounds these copies,
                ' so a value that cannot be converted throws out of SelectOne.
                If Not IsDBNull(.Item("markupfm")) Then _markupfm = CDbl(.Item("markupfm"))
                If Not IsDBNull(.Item("kdmarkuplg")) Then _kdmarkuplg = CStr(.Item("kdmarkuplg"))
                If Not IsDBNull(.Item("markuplg")) Then _markuplg = CDbl(.Item("markuplg"))
                ' CBool converts the column's value to a Boolean, which is stored as SqlBoolean.
                If Not IsDBNull(.Item("disctn")) Then _disctn = CBool(.Item("disctn"))
            End With
        End If
        Return table
    End Function


#End Region

#Region "Properties"

    ''' <summary>
    ''' Unlike the credit-note properties, these setters accept Null and store it.
    ''' </summary>
    Public Property kdcustomer() As SqlString
        Get
            Return _kdcustomer
        End Get
        Set(ByVal Value As SqlString)
            _kdcustomer = Value
        End Set
    End Property
    Public Property type() As SqlString
        Get
            Return _type
        End Get
        Set(ByVal Value As SqlString)
            _type = Value
        End Set
    End Property
    Public Property nmcustomer() As SqlString
        Get
            Return _nmcustomer
        End Get
        Set(ByVal Value As SqlString)
            _nmcustomer = Value
        End Set
    End Property
    Public Property direktur() As SqlString
        Get
            Return _direktur
        End Get
        Set(ByVal Value As SqlString)
            _direktur = Value
        End Set
    End Property
    Public Property cperson() As SqlString
        Get
            Return _cperson
        End Get
        Set(ByVal Value As SqlString)
            _cperson = Value
        End Set
    End Property
    Public Property alamat() As SqlString
        Get
            Return _alamat
        End Get
        Set(ByVal Value As SqlString)
            _alamat = Value
        End Set
    End Property
    Public Property kota() As SqlString
        Get
            Return _kota
        End Get
        Set(ByVal Value As SqlString)
            _kota = Value
        End Set
    End Property
    Public Property kodepos() As SqlString
        Get
            Return _kodepos
        End Get
        Set(ByVal Value As SqlString)
            _kodepos = Value
        End Set
    End Property
    Public Property telepon() As SqlString
        Get
            Return _telepon
        End Get
        Set(ByVal Value As SqlString)
            _telepon = Value
        End Set
    End Property
    Public Property faximili() As SqlString
        Get
            Return _faximili
        End Get
        Set(ByVal Value As SqlString)
            _faximili = Value
        End Set
    End Property
    Public Property kdmarkupfm() As SqlString
        Get
            Return _kdmarkupfm
        End Get
        Set(ByVal Value As SqlString)
            _kdmarkupfm = Value
        End Set
    End Property
    ''' <summary>
    ''' A Null set here stays Null until SelectOne finds a non-null markupfm column.
    ''' </summary>
    Public Property markupfm() As SqlDouble
        Get
            Return _markupfm
        End Get
        Set(ByVal Value As SqlDouble)
            _markupfm = Value
        End Set
    End Property
    Public Property kdmarkuplg() As SqlString
        Get
            Return _kdmarkuplg
        End Get
        Set(ByVal Value As SqlString)
            _kdmarkuplg = Value
        End Set
    End Property
    Public Property markuplg() As SqlDouble
        Get
            Return _markuplg
        End Get
        Set(ByVal Value As SqlDouble)
            _markuplg = Value
        End Set
    End Property
    Public Property disctn() As SqlBoolean
        Get
            Return _disctn
        End Get
        Set(ByVal Value As SqlBoolean)
            _disctn = Value
        End Set
    End Property

#End Region

#End Region

End Class
End Namespace
