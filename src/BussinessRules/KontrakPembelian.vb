' Stores one row of a purchase-contract table (supplier code, item code, start and end date,
' contract value, cash discount) and moves it to and from SQL Server through the
' spfm_KontrakPembelian_* stored procedures. Insert, Update, Delete and the select methods each
' build a SqlCommand from the private fields and open the inherited _mainConnection. Each
' publishes any exception and closes the connection in Finally. SelectOne also copies the first
' returned row back into the fields, so a caller can set ID, load the row, change properties and
' then call Update.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common

Namespace BussinessRules
''' <summary>
''' Unlike KonsinyasiHd, it keeps plain CLR types, so an unset field holds 0, Nothing or Date's
''' default rather than a SQL Null, and the setters accept any value.
''' </summary>
Public Class KontrakPembelian
    Inherits BRInteractionBase

    ''' <summary>
    ''' ID identifies the row for Update, Delete and SelectOne; Insert does not send it or read it
    ''' back.
    ''' </summary>
    Private _ID As Integer
    Private _appID As String
    Private _kdSupplier As String
    ''' <summary>
    ''' Filled only by SelectOne, from the NmSupplier column; no property exposes it.
    ''' </summary>
    Private _nmSupplier As String
    Private _kdBarang As String
    Private _nmBarang As String
    Private _tglMulai As Date
    Private _tglAkhir As Date
    Private _nilaiKontrak As Decimal
    Private _diskonTunai As Decimal
    Sub New()
    End Sub

    ''' <summary>
    ''' Only stores the connection string on the base class; the data methods use the inherited
    ''' _mainConnection.
    ''' </summary>
    Sub New(ByVal strConnectionString As String)
        Me.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Sends the contract fields without ID, and the new row's ID is not read back. A Date field
    ''' that was never set holds Date's default, which lies before the earliest value SQL datetime
    ''' accepts, so execution throws, the error is published and the function returns False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        ' Create Instance of Connection and Command Object
        Dim CmdToExecute As SqlCommand = New SqlCommand

        ' Setup Command object Properti 
        With CmdToExecute
            .CommandText = "spfm_KontrakPembelian_Insert"
            .CommandType = CommandType.StoredProcedure

            ' Add Parameters to SPROC
            .Parameters.Add(New SqlParameter("@tglMulai", _tglMulai))
            ' SqlParameter(name, value) infers each SQL type from the field's CLR type: Date
            ' becomes DateTime, String becomes NVarChar and Decimal becomes Decimal.
            .Parameters.Add(New SqlParameter("@tglAkhir", _tglAkhir))
            .Parameters.Add(New SqlParameter("@kdBarang", _kdBarang))
            .Parameters.Add(New SqlParameter("@kdSupplier", _kdSupplier))
            .Parameters.Add(New SqlParameter("@nilaiKontrak", _nilaiKontrak))
            .Parameters.Add(New SqlParameter("@diskonTunai", _diskonTunai))
            .Connection = _mainConnection

            ' Execute the command & return success status
            Try
                _mainConnection.Open()
                CmdToExecute.ExecuteNonQuery()
                ' The result is set by assigning to the function name, so a throwing
                ' ExecuteNonQuery leaves it at the default, False.
                Insert = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                CmdToExecute.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Identifies the row by _ID, which must come from the ID property or a prior SelectOne, and
    ''' overwrites the other contract columns with the current field values.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        ' Create Instance of Connection and Command Object
        Dim CmdToExecute As SqlCommand = New SqlCommand

        ' Setup Command object Properti 
        With CmdToExecute
            .CommandText = "spfm_KontrakPembelian_Update"
            .CommandType = CommandType.StoredProcedure

            ' Add Parameters to SPROC
            .Parameters.Add(New SqlParameter("@ID", _ID))
            .Parameters.Add(New SqlParameter("@tglMulai", _tglMulai))
            .Parameters.Add(New SqlParameter("@tglAkhir", _tglAkhir))
            .Parameters.Add(New SqlParameter("@kdBarang", _kdBarang))
            .Parameters.Add(New SqlParameter("@kdSupplier", _kdSupplier))
            .Parameters.Add(New SqlParameter("@nilaiKontrak", _nilaiKontrak))
            .Parameters.Add(New SqlParameter("@diskonTunai", _diskonTunai))
            .Connection = _mainConnection

            ' Execute the command & return success status
            Try
                _mainConnection.Open()
                CmdToExecute.ExecuteNonQuery()
                Update = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                CmdToExecute.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Only _ID is sent, so the other fields do not matter for deletion.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        ' Create Instance of Connection and Command Object
        Dim CmdToExecute As SqlCommand = New SqlCommand

        ' Setup Command object Properti 
        With CmdToExecute
            .CommandText = "spfm_KontrakPembelian_Delete"
            .CommandType = CommandType.StoredProcedure

            ' Add Parameters to SPROC
            .Parameters.Add(New SqlParameter("@ID", _ID))
            .Connection = _mainConnection

            ' Execute the command & return success status
            Try
                _mainConnection.Open()
                CmdToExecute.ExecuteNonQuery()
                Delete = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                CmdToExecute.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Loads the row whose ID equals _ID and copies its first row into the fields. If no row
    ''' matches, the fields are left unchanged and an empty table is returned. The columns
    ''' NilaiKontrakPembelian and DiskonTunaiPembelian map to _nilaiKontrak and _diskonTunai.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim CmdToExecute As SqlCommand = New SqlCommand
        Dim strError As String

        ' Setup Command object Properti 
        With CmdToExecute
            .CommandText = "spfm_KontrakPembelian_SelectOne"
            .CommandType = CommandType.StoredProcedure

            ' Add Parameters to SPROC
            .Parameters.Add(New SqlParameter("@ID", _ID))

            ' Execute the command & return DataTable
            Dim dt As DataTable = New DataTable("fm_kontrakPembelian")
            Dim da As SqlDataAdapter = New SqlDataAdapter(CmdToExecute)
            .Connection = _mainConnection

            Try
                _mainConnection.Open()
                da.Fill(dt)

                ' The assignments below rely on implicit conversion from Object. A DBNull column
                ' makes the conversion throw partway through, leaving earlier fields updated; the
                ' exception is published and the function returns Nothing.
                If dt.Rows.Count > 0 Then
                    _ID = dt.Rows(0)("ID")
                    _appID = dt.Rows(0)("AppID")
                    _tglMulai = dt.Rows(0)("TglMulai")
                    _tglAkhir = dt.Rows(0)("TglAkhir")
                    _kdBarang = dt.Rows(0)("KdBarang")
                    _nmBarang = dt.Rows(0)("NmBarang")
                    _kdSupplier = dt.Rows(0)("KdSupplier")
                    _nmSupplier = dt.Rows(0)("NmSupplier")
                    _nilaiKontrak = dt.Rows(0)("NilaiKontrakPembelian")
                    _diskonTunai = dt.Rows(0)("DiskonTunaiPembelian")
                End If

                ' Returns the whole table, so a caller can also read columns that are not copied
                ' into fields.
                Return dt

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                CmdToExecute.Dispose()
                da.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Returns all rows the procedure yields, or Nothing after a published exception.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim CmdToExecute As SqlCommand = New SqlCommand

        ' Setup Command object Properti 
        With CmdToExecute
            .CommandText = "spfm_KontrakPembelian_SelectAll"
            .CommandType = CommandType.StoredProcedure

            ' Execute the command & return DataTable
            Dim dt As DataTable = New DataTable("fm_kontrakPembelian")
            Dim da As SqlDataAdapter = New SqlDataAdapter(CmdToExecute)
            .Connection = _mainConnection

            Try
                _mainConnection.Open()
                da.Fill(dt)
                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                CmdToExecute.Dispose()
                da.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Filters by the current _kdBarang, so KdBarang must be set before this call. It returns
    ''' Nothing on failure, just as SelectAll does.
    ''' </summary>
    Public Function SelectAllByKodeBarang() As DataTable
        Dim CmdToExecute As SqlCommand = New SqlCommand

        ' Setup Command object Properti 
        With CmdToExecute
            .CommandText = "spfm_KontrakPembelian_SelectAll_ByKodeBarang"
            .CommandType = CommandType.StoredProcedure
            .Parameters.Add(New SqlParameter("@kdBarang", _kdBarang))

            ' Execute the command & return DataTable
            Dim dt As DataTable = New DataTable("fm_kontrakPembelian")
            Dim da As SqlDataAdapter = New SqlDataAdapter(CmdToExecute)
            .Connection = _mainConnection

            Try
                _mainConnection.Open()
                da.Fill(dt)
                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                CmdToExecute.Dispose()
                da.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Set this before Update, Delete or SelectOne; SelectOne also overwrites it with the value
    ''' read from the row.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigned by SelectOne from the AppID column but never sent by Insert or Update.
    ''' </summary>
    Public Property AppID() As String
        Get
            Return _appID
        End Get
        Set(ByVal Value As String)
            _appID = Value
        End Set
    End Property

    ''' <summary>
    ''' TglMulai and TglAkhir are sent as given; nothing here checks that the start comes before the
    ''' end.
    ''' </summary>
    Public Property TglMulai() As Date
        Get
            Return _tglMulai
        End Get
        Set(ByVal Value As Date)
            _tglMulai = Value
        End Set
    End Property

    Public Property TglAkhir() As Date
        Get
            Return _tglAkhir
        End Get
        Set(ByVal Value As Date)
            _tglAkhir = Value
        End Set
    End Property

    Public Property KdBarang() As String
        Get
            Return _kdBarang
        End Get
        Set(ByVal Value As String)
            _kdBarang = Value
        End Set
    End Property

    Public Property KdSupplier() As String
        Get
            Return _kdSupplier
        End Get
        Set(ByVal Value As String)
            _kdSupplier = Value
        End Set
    End Property

    ''' <summary>
    ''' NilaiKontrak and DiskonTunai are sent as Decimal, with the SQL precision inferred by
    ''' SqlParameter from the value.
    ''' </summary>
    Public Property NilaiKontrak() As Decimal
        Get
            Return _nilaiKontrak
        End Get
        Set(ByVal Value As Decimal)
            _nilaiKontrak = Value
        End Set
    End Property

    Public Property DiskonTunai() As Decimal
        Get
            Return _diskonTunai
        End Get
        Set(ByVal Value As Decimal)
            _diskonTunai = Value
        End Set
    End Property

End Class

End Namespace
