' Maps rows of a price-band table through stored procedures on the base class's _mainConnection.
' Each row holds a five-character packaging code, a quantity range (columns jumlah1 to jumlah2)
' and a price. Callers set the properties first and then call Insert, Update, Delete or a select.
' Every method builds its parameters from the private fields, and SelectOne and SelectForHarga
' write their results back into those fields. SelectForHarga builds on SelectByKdKemas: it keeps
' the bands whose range holds Jumlah and copies the first band's price into Harga.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class kemasanDt
  Inherits BRInteractionBase

#Region " Private Variables "
      Private _kdkemas As SqlTypes.SqlString
      Private _max As SqlTypes.SqlDouble
      Private _min As SqlTypes.SqlDouble
      ''' <summary>
      ''' Quantity to be priced; only SelectForHarga reads it, to find the band that contains it.
      ''' </summary>
      Private _jumlah As SqlTypes.SqlDouble
      Private _nilai As SqlTypes.SqlDouble
      Private _harga As SqlTypes.SqlMoney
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

#Region " InsertKemasanDt "
  ''' <summary>
  '''  This method used to Insert KemasanDt data 
  ''' </summary>
  Public Overrides Function Insert() As Boolean

    ' Sends the code, Min, Max and Harga. On any exception the error is published, and because no
    ' Return runs on that path, the function yields False instead of throwing.
    Dim cmdToExecute As SqlCommand = New SqlCommand

    cmdToExecute.CommandText = "spfm_KemasanDT_Insert"
    ' mark the command as stored procedure
    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' use base class' connection object
    cmdToExecute.Connection = _mainConnection

    Try
        'Insert
        cmdToExecute.Parameters.Add(New SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemas))
        cmdToExecute.Parameters.Add(New SqlParameter("@fjumlah1", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _min))
        cmdToExecute.Parameters.Add(New SqlParameter("@fjumlah2", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _max))
        cmdToExecute.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))

        ' The connection is opened inside Try, so a failed open is also published, and Finally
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

#Region " UpdateKemasanDt "
  ''' <summary>
  '''  This method used to Update KemasanDt data 
  ''' </summary>
  Public Overrides Function Update() As Boolean

    ' Sends the same four values as Insert, so all four fields should be loaded, for example by
    ' SelectOne, before calling. On failure it returns False after publishing.
    Dim cmdToExecute As SqlCommand = New SqlCommand

    cmdToExecute.CommandText = "spfm_KemasanDT_Update"
    ' mark the command as stored procedure
    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' use base class' connection object
    cmdToExecute.Connection = _mainConnection

    Try
        'Update
        cmdToExecute.Parameters.Add(New SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemas))
        cmdToExecute.Parameters.Add(New SqlParameter("@fjumlah1", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _min))
        cmdToExecute.Parameters.Add(New SqlParameter("@fjumlah2", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _max))
        cmdToExecute.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))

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

#Region " DeleteKemasanDt "
  ''' <summary>
  '''  This method used to Delete KemasanDt data
  ''' </summary>
  Public Overrides Function Delete() As Boolean

    ' Sends the code plus both range ends, so Min and Max must equal the stored values of the
    ' band; Harga is not sent.
    Dim cmdToExecute As SqlCommand = New SqlCommand

    cmdToExecute.CommandText = "spfm_KemasanDT_Delete"
    ' mark the command as stored procedure
    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' use base class' connection object
    cmdToExecute.Connection = _mainConnection

    Try

      cmdToExecute.Parameters.Add(New SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemas))
      cmdToExecute.Parameters.Add(New SqlParameter("@fjumlah1", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _min))
      cmdToExecute.Parameters.Add(New SqlParameter("@fjumlah2", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _max))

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

  ''' <summary>
  ''' Sends only the code, unlike Delete, which also narrows the call by Min and Max.
  ''' </summary>
  Public Function DeleteByKdKemas() As Boolean

    Dim cmdToExecute As SqlCommand = New SqlCommand

    cmdToExecute.CommandText = "spfm_KemasanDT_DeleteByKdKemas"
    ' mark the command as stored procedure
    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' use base class' connection object
    cmdToExecute.Connection = _mainConnection

    Try

      cmdToExecute.Parameters.Add(New SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemas))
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
  '''  This method used to get all record of KemasanDt
  ''' </summary>
  Public Overrides Function SelectAll() As DataTable
    ' toReturn is assigned only after Fill succeeds, so after a published error the caller gets
    ' Nothing rather than an empty table.
    Dim cmdToExecute As SqlCommand = New SqlCommand
    Dim toReturn As DataTable

    cmdToExecute.CommandText = "spfm_KemasanDT_SelectAll"
    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' create here a DataTable that will contain the data
    Dim dtb As DataTable = New DataTable("fm_kemasandt")

    Dim sqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

    ' The adapter wraps this same command object, so setting the connection after creating the
    ' adapter still takes effect.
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
  ''' Loads the row of the current KdKemas, Min and Max into the fields. Returns the table, empty
  ''' when no row matches, or Nothing when an error was published.
  ''' </summary>
  Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
    ' Sends all three key values, so Min and Max must be set along with KdKemas to locate a band.
    ' Only the first returned row is copied into the fields. A DBNull column leaves that field's
    ' previous value in place.
    Dim table As DataTable = ExecuteTable("spfm_KemasanDT_SelectOne", _
      New SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemas), _
      New SqlParameter("@fjumlah1", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _min), _
      New SqlParameter("@fjumlah2", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _max))
    If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
      With table.Rows(0)
        If Not IsDBNull(.Item("kdkemas")) Then _kdkemas = CStr(.Item("kdkemas"))
        If Not IsDBNull(.Item("jumlah1")) Then _min = CDbl(.Item("jumlah1"))
        If Not IsDBNull(.Item("jumlah2")) Then _max = CDbl(.Item("jumlah2"))
        If Not IsDBNull(.Item("harga")) Then _harga = CDec(.Item("harga"))
      End With
    End If
    Return table
  End Function

#End Region

#Region " Property "
      ''' <summary>
      ''' Every setter in this region rejects a null SQL value with ArgumentOutOfRangeException, so
      ''' once a field is set it cannot be reset to Null through its property.
      ''' </summary>
      Public Property KdKemas As SqlTypes.SqlString
        Get
          Return _kdkemas
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
          If Value.IsNull Then
            Throw New ArgumentOutOfRangeException("KdKemas", "KdKemas can't be NULL")
          End If
          _kdkemas = Value
        End Set
      End Property

      Public Property Min As SqlTypes.SqlDouble
        Get
          Return _min
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
          If Value.IsNull Then
            Throw New ArgumentOutOfRangeException("Min", "Min can't be NULL")
          End If
          _min = Value
        End Set
      End Property

      Public Property Max As SqlTypes.SqlDouble
        Get
          Return _max
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
          If Value.IsNull Then
            Throw New ArgumentOutOfRangeException("Max", "Max can't be NULL")
          End If
          _max = Value
        End Set
      End Property

      Public Property Harga As SqlTypes.SqlMoney
          Get
            Return _harga
          End Get
          Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
              Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
            End If
            _harga = Value
          End Set
      End Property

      ''' <summary>
      ''' Must hold a value before SelectForHarga runs, because that method reads Jumlah.Value.
      ''' </summary>
      Public Property Jumlah As SqlTypes.SqlDouble
          Get
            Return _jumlah
          End Get
          Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
              Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
            End If
            _jumlah = Value
          End Set
      End Property

      Public Property Nilai As SqlTypes.SqlDouble
          Get
            Return _nilai
          End Get
          Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
              Throw New ArgumentOutOfRangeException("Nilai", "Nilai can't be NULL")
            End If
            _nilai = Value
          End Set
      End Property

#End Region

  ''' <summary>
  ''' The price bands of packaging KdKemas.
  ''' </summary>
  Public Function SelectByKdKemas() As DataTable
    ' The two-argument SqlParameter lets the provider infer the type from the SqlString value,
    ' unlike the explicit Char(5) parameters used elsewhere.
    Return ExecuteTable("spfm_KemasanDT_SelectByKdKemas", New SqlParameter("@skdkemas", _kdkemas))
  End Function

  ''' <summary>
  ''' The price band of packaging KdKemas that holds Jumlah (between its min and max, both
  ''' inclusive; columns jumlah1 and jumlah2, as Insert writes Min and Max), read from SelectByKdKemas;
  ''' the first such band fills Harga.
  ''' </summary>
  Public Function SelectForHarga() As DataTable
    Dim bands As DataTable = SelectByKdKemas()
    ' A Nothing result from SelectByKdKemas passes straight through, and Harga is left unchanged.
    If bands Is Nothing Then Return Nothing
    ' Clone copies only the schema, so the result has the same columns but starts with no rows.
    Dim inBand As DataTable = bands.Clone()
    ' Both ends are inclusive. With Jumlah 10 and bands 1–10 and 10–20, both rows are kept, and
    ' the one that comes first in the procedure's order sets Harga. With Jumlah 25, neither row is
    ' kept.
    For Each row As DataRow In bands.Rows
      ' Reading Value on a Null SqlDouble throws SqlNullValueException, so this loop needs Jumlah
      ' to be assigned first.
      If _jumlah.Value >= ProcessNull.GetDouble(row("jumlah1")) AndAlso _jumlah.Value <= ProcessNull.GetDouble(row("jumlah2")) Then inBand.ImportRow(row)
    Next
    ' When no band matches, Harga keeps its previous value and the empty table is returned.
    If inBand.Rows.Count > 0 Then _harga = ProcessNull.GetDecimal(inBand.Rows(0)("harga"))
    Return inBand
  End Function

End Class
End Namespace
