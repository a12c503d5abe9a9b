' Reads markup settings from SQL Server through stored procedures, filtered by values the caller
' places in the fields first. SelectByKdInstansi needs App and KdInstansi, and
' SelectOneRJMarkupByID needs KodePaket. SelectByKdInstansiKdItem needs KdInstansi, KdItem and
' App, and it is the only method that writes results back into fields. No method here changes data
' in the database. The three adapter-based queries each open the shared base connection and close
' it in Finally; on a caught exception they publish it and return Nothing.
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Common.Classes.Math
Namespace BussinessRules
''' <summary>
''' Declares no constructor, so instances come only from the implicit parameterless one. Unlike
''' MarkUpKelas and markupHD, there is no overload that takes a connection string.
''' </summary>
Public Class MarkupInstansi
    Inherits BRInteractionBase

    ''' <summary>
    ''' Every field starts as SQL Null and every setter rejects Null. A Null query parameter can
    ''' therefore come only from a field that was never set.
    ''' </summary>
    Private _kdinstansi As SqlTypes.SqlString
    Private _nminstansi As SqlTypes.SqlString

    Private _kditem As SqlTypes.SqlString
    Private _nmitem As SqlTypes.SqlString
    Private _app As SqlTypes.SqlString
    Private _usrupdate As SqlTypes.SqlString
    Private _kodepaket As SqlTypes.SqlString
    Private _Markupnilai1 As SqlTypes.SqlMoney
    Private _Markupnilai2 As SqlTypes.SqlMoney
    Private _Markupnilai3 As SqlTypes.SqlMoney
    Private _Markupnilai4 As SqlTypes.SqlMoney
    Private _Markuppersen As SqlTypes.SqlDecimal
    Private _counter As SqlTypes.SqlDecimal
    Private _fpersen As SqlTypes.SqlBoolean


#Region "Overrides Functions"

    ''' <summary>
    ''' Takes no parameters and ignores the fields. It returns the rows of
    ''' sprs_CovergeInstansi_SelectAll in a table named MarkupInstansi. The connection is opened
    ''' before Fill, so Fill leaves it open and Finally closes it.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim datAdapter As SqlClient.SqlDataAdapter
        Dim ds As DataTable
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "dbo.[sprs_CovergeInstansi_SelectAll]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ds = New DataTable("MarkupInstansi")
        datAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            _mainConnection.Open()
            datAdapter.Fill(ds)
            Return ds
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            datAdapter.Dispose()
        End Try
    End Function

    Public Function SelectOneRJMarkupByID() As DataTable
        Dim datAdapter As SqlClient.SqlDataAdapter
        Dim ds As DataTable
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.CommandText = "dbo.[sprs_MarkupInstansi_Byid]"
        cmdToExecute.Connection = _mainConnection
        datAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)
        ds = New DataTable("MarkupInstansi")

        Try

            ' The adapter was built around cmdToExecute before this parameter was added, so it
            ' still sees the parameter when Fill runs.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kodepaket", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kodepaket))

            _mainConnection.Open()
            datAdapter.Fill(ds)
            Return ds
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            datAdapter.Dispose()

        End Try


    End Function

    ''' <summary>
    ''' Sends App and KdInstansi as Char(10). SqlClient binds stored-procedure parameters by name,
    ''' so their order here does not matter. The result is returned without touching the fields.
    ''' </summary>
    Public Function SelectByKdInstansi() As DataTable
        Dim datAdapter As SqlClient.SqlDataAdapter
        Dim ds As DataTable
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "dbo.[sprs_MarkupInstansi_SelectByKdInstansi]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ds = New DataTable("MarkupInstansi")
        datAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@App", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _app))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))
            _mainConnection.Open()
            datAdapter.Fill(ds)
            Return ds
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            datAdapter.Dispose()
        End Try
    End Function

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' The markup of item KdItem for institution KdInstansi and App; the first row fills Counter,
    ''' FPersen, MarkupPersen and MarkupNilai1 to MarkupNilai4.
    ''' </summary>
    Public Function SelectByKdInstansiKdItem() As DataTable
        ' Unlike the other queries, these parameters are built from name and value only. SqlClient
        ' therefore infers their types from the field types, sending SqlString as NVarChar rather
        ' than the fixed Char(10) used elsewhere.
        Dim table As DataTable = ExecuteTable("sprs_MarkupInstansi_SelectByKdInstansiKdItem", New SqlClient.SqlParameter("@kdinstansi", _kdinstansi), New SqlClient.SqlParameter("@kditem", _kditem), New SqlClient.SqlParameter("@App", _app))
        ' When the table is Nothing or has no rows, every field keeps its previous value. Rows
        ' after the first stay only in the returned table.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each listed field is assigned without an IsDBNull check, so when a row exists
                ' all seven are overwritten. This differs from the conditional copies in the
                ' SelectOne methods of the other classes.
                _counter = ProcessNull.GetDecimal(.Item("counter"))
                _fpersen = ProcessNull.GetBoolean(.Item("fpersen"))
                _Markuppersen = ProcessNull.GetDecimal(.Item("markuppersen"))
                _Markupnilai1 = ProcessNull.GetDecimal(.Item("markupnilai1"))
                _Markupnilai2 = ProcessNull.GetDecimal(.Item("markupnilai2"))
                _Markupnilai3 = ProcessNull.GetDecimal(.Item("markupnilai3"))
                _Markupnilai4 = ProcessNull.GetDecimal(.Item("markupnilai4"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Filled by SelectByKdInstansiKdItem; no query in this class sends it as a parameter.
    ''' </summary>
    Public Property Counter() As SqlTypes.SqlDecimal
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlTypes.SqlDecimal)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("counter", "counter can't be NULL")
            Else
                _counter = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both SelectByKdInstansi and SelectByKdInstansiKdItem filter by App, so it must be set before
    ''' either of them runs.
    ''' </summary>
    Public Property App() As SqlTypes.SqlString
        Get
            Return _app
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("App", "App can't be NULL")
            Else
                _app = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both SelectByKdInstansi and SelectByKdInstansiKdItem filter by KdInstansi as well, so it
    ''' must also be set before either runs.
    ''' </summary>
    Public Property KdInstansi() As SqlTypes.SqlString
        Get
            Return _kdinstansi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdInstansi", "KdInstansi can't be NULL")
            Else
                _kdinstansi = Value
            End If
        End Set
    End Property

    Public Property NmInstansi() As SqlTypes.SqlString
        Get
            Return _nminstansi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdInstansi", "KdInstansi can't be NULL")
            Else
                _nminstansi = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' SelectByKdInstansiKdItem is the only method that uses KdItem as a filter.
    ''' </summary>
    Public Property KdItem() As SqlTypes.SqlString
        Get
            Return _kditem
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdItem", "KdItem can't be NULL")
            Else
                _kditem = Value
            End If
        End Set
    End Property

    Public Property NmItem() As SqlTypes.SqlString
        Get
            Return _nmitem
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NmItem", "NmItem can't be NULL")
            Else
                _nmitem = Value
            End If
        End Set
    End Property

    Public Property UsrUpdate() As SqlTypes.SqlString
        Get
            Return _usrupdate
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("UsrUpdate", "UsrUpdate can't be NULL")
            Else
                _usrupdate = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loaded from the fpersen column. Because this setter refuses Null, a caller can never reset
    ''' FPersen to Null after a load.
    ''' </summary>
    Public Property FPersen() As SqlTypes.SqlBoolean
        Get
            Return _fpersen
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("FPersen", "fpersen can't be NULL")
            Else
                _fpersen = Value
            End If
        End Set
    End Property

    Public Property MarkupPersen() As SqlTypes.SqlDecimal
        Get
            Return _Markuppersen
        End Get
        Set(ByVal Value As SqlTypes.SqlDecimal)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("MarkupPersen", "MarkupPersen can't be NULL")
            Else
                _Markuppersen = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' MarkupNilai1 to MarkupNilai4 share one pattern: SqlMoney values that refuse Null and are
    ''' loaded only from the markupnilai1 to markupnilai4 columns.
    ''' </summary>
    Public Property MarkupNilai1() As SqlTypes.SqlMoney
        Get
            Return _Markupnilai1
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Markupnilai1", "MarkupNilai1 can't be NULL")
            Else
                _Markupnilai1 = Value
            End If
        End Set
    End Property

    Public Property MarkupNilai2() As SqlTypes.SqlMoney
        Get
            Return _Markupnilai2
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Markupnilai2", "MarkupNilai2 can't be NULL")
            Else
                _Markupnilai2 = Value
            End If
        End Set
    End Property

    Public Property MarkupNilai3() As SqlTypes.SqlMoney
        Get
            Return _Markupnilai3
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Markupnilai3", "MarkupNilai3 can't be NULL")
            Else
                _Markupnilai3 = Value
            End If
        End Set
    End Property

    Public Property MarkupNilai4() As SqlTypes.SqlMoney
        Get
            Return _Markupnilai4
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Markupnilai4", "MarkupNilai4 can't be NULL")
            Else
                _Markupnilai4 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The only filter of SelectOneRJMarkupByID.
    ''' </summary>
    Public Property KodePaket() As SqlTypes.SqlString
        Get
            Return _kodepaket
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KodePaket", "App can't be NULL")
            Else
                _kodepaket = Value
            End If
        End Set
    End Property
#End Region

End Class
End Namespace
