' Maps packaging header rows through stored procedures on the base class's _mainConnection. Each
' row holds a code, name, initials, item code, price type, unit price and a bit flag. Properties
' fill the private fields. Insert and Update send all seven fields, Delete sends only the code,
' and SelectOne copies a fetched row back into the fields. The code travels as @skdkemas (Char 5)
' against column kdkemas, the same parameter and column kemasanDt uses for its price bands. Each
' write publishes any exception and returns False instead of throwing.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class kemasanHd
  Inherits BRInteractionBase

#Region " Private Variables "
      Private _klip As SqlTypes.SqlBoolean
      ''' <summary>
      ''' Identifies the row in every call here, and it is the only value that Delete and SelectOne
      ''' send.
      ''' </summary>
      Private _kdkemasan As SqlTypes.SqlString
      Private _nmkemasan As SqlTypes.SqlString
      Private _kdbarang As SqlTypes.SqlString
      ''' <summary>
      ''' Sent as NVarChar(3), the only Unicode parameter here; the other text values go as Char.
      ''' </summary>
      Private _inisial As SqlTypes.SqlString
      Private _jenisharga As SqlTypes.SqlString
      Private _kdinstansi As SqlTypes.SqlString
      Private _hargasatuan As SqlTypes.SqlMoney
#End Region

#Region " Class Constructor "
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Stores the connection string on the base class before any data call is made.
  ''' </summary>
  Public Sub New(ByVal strConnectionString As String)
    MyBase.New()
    ConnectionString = strConnectionString
  End Sub
#End Region

#Region " InsertKemasanHd "
  ''' <summary>
  '''  This method used to Insert KemasanHd data 
  ''' </summary>
  Public Overrides Function Insert() As Boolean

    ' All seven fields are sent, so each one should be assigned before calling. On failure the
    ' error is published and the function returns False.
    Dim cmdToExecute As SqlCommand = New SqlCommand

    cmdToExecute.CommandText = "spfm_KemasanHD_Insert"
    ' mark the command as stored procedure
    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' use base class' connection object
    cmdToExecute.Connection = _mainConnection

    Try
        'Insert
        cmdToExecute.Parameters.Add(New SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemasan))
        cmdToExecute.Parameters.Add(New SqlParameter("@snmkemas", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmkemasan))
        cmdToExecute.Parameters.Add(New SqlParameter("@sinisial", SqlDbType.NVarChar, 3, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _inisial))
        cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
        cmdToExecute.Parameters.Add(New SqlParameter("@sjenisharga", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jenisharga))
        ' Money is declared with precision 19 and scale 4, matching SQL Server's money type.
        cmdToExecute.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargasatuan))
        cmdToExecute.Parameters.Add(New SqlParameter("@bklip", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _klip))

        ' The connection is opened inside Try, so a failed open is published too, and Finally
        ' still closes the connection and disposes the command.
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

#Region " UpdateKemasanHd "
  ''' <summary>
  '''  This method used to Update KemasanHd data 
  ''' </summary>
  Public Overrides Function Update() As Boolean

    ' Sends the same seven values as Insert, so load the row with SelectOne first to keep the
    ' columns the caller does not change.
    Dim cmdToExecute As SqlCommand = New SqlCommand

    cmdToExecute.CommandText = "spfm_KemasanHD_Update"
    ' mark the command as stored procedure
    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' use base class' connection object
    cmdToExecute.Connection = _mainConnection

    Try
        'Update
        cmdToExecute.Parameters.Add(New SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemasan))
        cmdToExecute.Parameters.Add(New SqlParameter("@snmkemas", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmkemasan))
        cmdToExecute.Parameters.Add(New SqlParameter("@sinisial", SqlDbType.NVarChar, 3, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _inisial))
        cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
        cmdToExecute.Parameters.Add(New SqlParameter("@sjenisharga", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jenisharga))
        cmdToExecute.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargasatuan))
        cmdToExecute.Parameters.Add(New SqlParameter("@bklip", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _klip))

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

#Region " DeleteKemasanHd "
  ''' <summary>
  '''  This method used to Delete KemasanHd data
  ''' </summary>
  Public Overrides Function Delete() As Boolean

    ' Only the code identifies the row here, so the other fields need not be loaded before
    ' calling.
    Dim cmdToExecute As SqlCommand = New SqlCommand

    cmdToExecute.CommandText = "spfm_KemasanHD_Delete"
    ' mark the command as stored procedure
    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' use base class' connection object
    cmdToExecute.Connection = _mainConnection

    Try

      cmdToExecute.Parameters.Add(New SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemasan))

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

#Region " SelectAll "
  ''' <summary>
  '''  This method used to get all record of KemasanHd
  ''' </summary>
  Public Overrides Function SelectAll() As DataTable
    ' toReturn is assigned only after Fill succeeds, so the method returns Nothing after a
    ' published error.
    Dim cmdToExecute As SqlCommand = New SqlCommand
    Dim toReturn As DataTable

    cmdToExecute.CommandText = "spfm_KemasanHD_SelectAll"
    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' create here a DataTable that will contain the data
    Dim dtb As DataTable = New DataTable("fm_kemasanhd")

    Dim sqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

    ' The adapter wraps this same command, so setting its connection here still reaches the
    ' adapter's Fill.
    cmdToExecute.Connection = _mainConnection

    Try
      _mainConnection.Open()
      ' The connection is already open, so Fill leaves it open, and the Finally block closes it.
      sqlDataAdapter.Fill(dtb)
      toReturn = dtb
    Catch ex As Exception
      ExceptionManager.Publish(ex)
    Finally
      _mainConnection.Close()
      cmdToExecute.Dispose()
      sqlDataAdapter.Dispose()
    End Try

    Return toReturn
  End Function

  ''' <summary>
  ''' Loads the row of the current KdKemasan into the fields. Returns the table, empty when no row
  ''' matches, or Nothing when an error was published.
  ''' </summary>
  Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
    ' Only the first returned row is copied. A DBNull column leaves that field's previous value in
    ' place.
    Dim table As DataTable = ExecuteTable("spfm_KemasanHD_SelectOne", New SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemasan))
    If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
      With table.Rows(0)
        ' Column names differ from property names: kdkemas feeds KdKemasan, nmkemas feeds
        ' NmKemasan, and harga feeds HargaSatuan.
        If Not IsDBNull(.Item("kdkemas")) Then _kdkemasan = CStr(.Item("kdkemas"))
        If Not IsDBNull(.Item("nmkemas")) Then _nmkemasan = CStr(.Item("nmkemas"))
        If Not IsDBNull(.Item("inisial")) Then _inisial = CStr(.Item("inisial"))
        If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
        If Not IsDBNull(.Item("jenisharga")) Then _jenisharga = CStr(.Item("jenisharga"))
        If Not IsDBNull(.Item("harga")) Then _hargasatuan = CDec(.Item("harga"))
        If Not IsDBNull(.Item("klip")) Then _klip = CBool(.Item("klip"))
      End With
    End If
    Return table
  End Function

#End Region

#Region " Property "
      ''' <summary>
      ''' Every setter in this region throws ArgumentOutOfRangeException on a null SQL value, so
      ''' Null can never be assigned through a property.
      ''' </summary>
      Public Property KdKemasan As SqlTypes.SqlString
        Get
          Return _kdkemasan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
          If Value.IsNull Then
            Throw New ArgumentOutOfRangeException("KdKemasan", "KdKemasan can't be NULL")
          End If
          _kdkemasan = Value
        End Set
      End Property

      Public Property NmKemasan As SqlTypes.SqlString
        Get
          Return _nmkemasan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
          If Value.IsNull Then
            Throw New ArgumentOutOfRangeException("NmKemasan", "NmKemasan can't be NULL")
          End If
          _nmkemasan = Value
        End Set
      End Property

      Public Property Inisial As SqlTypes.SqlString
        Get
          Return _inisial
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
          If Value.IsNull Then
            Throw New ArgumentOutOfRangeException("Inisial", "Inisial can't be NULL")
          End If
          _inisial = Value
        End Set
      End Property

      Public Property KdBarang As SqlTypes.SqlString
        Get
          Return _kdbarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
          If Value.IsNull Then
            Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
          End If
          _kdbarang = Value
        End Set
      End Property

      Public Property JenisHarga As SqlTypes.SqlString
        Get
          Return _jenisharga
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
          If Value.IsNull Then
            Throw New ArgumentOutOfRangeException("JenisHarga", "JenisHarga can't be NULL")
          End If
          _jenisharga = Value
        End Set
      End Property

      Public Property HargaSatuan As SqlTypes.SqlMoney
          Get
            Return _hargasatuan
          End Get
          Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
              Throw New ArgumentOutOfRangeException("HargaSatuan", "HargaSatuan can't be NULL")
            End If
            _hargasatuan = Value
          End Set
      End Property

      ''' <summary>
      ''' SqlBoolean has a Null state besides True and False, and this setter rejects that Null
      ''' state like the other setters do.
      ''' </summary>
      Public Property Klip As SqlTypes.SqlBoolean
          Get
            Return _klip
          End Get
          Set(ByVal Value As SqlTypes.SqlBoolean)
            If Value.IsNull Then
              Throw New ArgumentOutOfRangeException("Klip", "Klip can't be NULL")
            End If
            _klip = Value
          End Set
      End Property

#End Region

End Class
End Namespace
