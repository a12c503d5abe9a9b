Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules


''' <summary>
''' Unit conversion factors per item. A row is addressed by item code plus alternate unit, as the
''' Delete parameters show. Every method opens and closes the inherited _mainConnection itself.
''' </summary>
Public Class faktor
Inherits BRInteractionBase
 
	
    Private _satuanalt As SqlTypes.SqlString
    Private _kdBarang As SqlTypes.SqlString
    Private _kdProduksi As SqlTypes.SqlString
    Private _faktor As SqlTypes.SqlDouble
    Private _isActive As SqlTypes.SqlBoolean
	
    Public Sub New()
        'do nothing
    End Sub
	
    Public Sub New(ByVal strConnectionString as String)
								
        ConnectionString = strConnectionString
			
    End Sub
	
    ''' <summary>
    ''' Returns True when the procedure runs without error. On an exception it publishes the error
    ''' and returns False by default.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
		
	Dim cmdToExecute as SqlCommand = New SqlCommand
	cmdToExecute.CommandText = "spfm_Faktor_Insert"
	'set the command object so it knows to execute a stored procedure
	cmdToExecute.CommandType = CommandType.StoredProcedure

	cmdToExecute.Connection = _mainConnection
	
	Try
		cmdToExecute.Parameters.Add("@skdBarang", _kdBarang)
		cmdToExecute.Parameters.Add("@ssatuanalt", _satuanalt)
		cmdToExecute.Parameters.Add("@skdProduksi", _kdProduksi)
		cmdToExecute.Parameters.Add("@ffaktor", _faktor)
		' KdProduksi and isActive have no Null check in their setters, so they may reach the
		' procedure as SQL NULL.
		cmdToExecute.Parameters.Add("@isActive", _isActive)

		_mainConnection.Open
		cmdToExecute.ExecuteNonQuery
		Return True
	Catch ex as Exception
		ExceptionManager.Publish(ex)
	Finally
		_mainConnection.Close	
		cmdToExecute.Dispose			
	End Try
			
    End Function

    Public Overrides Function Update() As Boolean
		
	Dim cmdToExecute as SqlCommand = New SqlCommand
	cmdToExecute.CommandText = "spfm_Faktor_Update"
	'set the command object so it knows to execute a stored procedure
	cmdToExecute.CommandType = CommandType.StoredProcedure

	cmdToExecute.Connection = _mainConnection
	
	Try
		cmdToExecute.Parameters.Add("@skdBarang", _kdBarang)
		cmdToExecute.Parameters.Add("@ssatuanalt", _satuanalt)
		cmdToExecute.Parameters.Add("@skdProduksi", _kdProduksi)
		cmdToExecute.Parameters.Add("@ffaktor", _faktor)
		cmdToExecute.Parameters.Add("@isActive", _isActive)

		_mainConnection.Open
		cmdToExecute.ExecuteNonQuery
		Return True
	Catch ex as Exception
		ExceptionManager.Publish(ex)
	Finally
		_mainConnection.Close	
		cmdToExecute.Dispose			
	End Try
			
    End Function

    ''' <summary>
    ''' Only item code and alternate unit are sent. Both setters reject Null, but the fields may
    ''' still be unset if never assigned.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
	Dim cmdToExecute as SqlCommand = New SqlCommand
	cmdToExecute.CommandText = "spfm_Faktor_Delete"
	'set the command object so it knows to execute a stored procedure
	cmdToExecute.CommandType = CommandType.StoredProcedure

    cmdToExecute.Connection = _mainConnection
	
	Try
		cmdToExecute.Parameters.Add("@skdBarang", _kdBarang)
		cmdToExecute.Parameters.Add("@ssatuanalt", _satuanalt)

		_mainConnection.Open
		cmdToExecute.ExecuteNonQuery
		Return True
	Catch ex as Exception
		ExceptionManager.Publish(ex)
	Finally
		_mainConnection.Close	
		cmdToExecute.Dispose			
	End Try
			
    End Function

    Public Function DeleteBykdBarang() As Boolean
		Dim cmdToExecute as SqlCommand = New SqlCommand
		cmdToExecute.CommandText = "spfm_Faktor_DeleteByKdBarang"
		'set the command object so it knows to execute a stored procedure
		cmdToExecute.CommandType = CommandType.StoredProcedure

		cmdToExecute.Connection = _mainConnection
	
		Try
			cmdToExecute.Parameters.Add("@skdBarang", _kdBarang)

			_mainConnection.Open
			cmdToExecute.ExecuteNonQuery
			Return True
		Catch ex as Exception
			ExceptionManager.Publish(ex)
		Finally
			_mainConnection.Close	
			cmdToExecute.Dispose			
		End Try
			
    End Function


    Public Function DeleteBySatuanAlt() As Boolean
		Dim cmdToExecute as SqlCommand = New SqlCommand
		cmdToExecute.CommandText = "spfm_Faktor_DeleteBySatuanAlt"
		'set the command object so it knows to execute a stored procedure
		cmdToExecute.CommandType = CommandType.StoredProcedure

		cmdToExecute.Connection = _mainConnection
	
		Try
			cmdToExecute.Parameters.Add("@ssatuanalt", _satuanalt)

			_mainConnection.Open
			cmdToExecute.ExecuteNonQuery
			Return True
		Catch ex as Exception
			ExceptionManager.Publish(ex)
		Finally
			_mainConnection.Close	
			cmdToExecute.Dispose			
		End Try
			
    End Function

    ''' <summary>
    ''' The parameter is added inside Try, so any error from adding it is published too. Returns
    ''' Nothing on failure.
    ''' </summary>
    Public Function SelectBykdBarang() As DataTable

        ' Assume that the SPROC will return multiple resultsets
        ' DataSet is filled with datatables since the select could
        ' be returning multiple result sets

        ' This helps ensure that the connection stays open only for 
        ' the time required to return the data from the SPROC and that the 
        ' data retrieval "task" is encapsulated

		'create new instances of the command object in .NET
		Dim cmdToExecute As SqlCommand = New SqlCommand
		'Set the command object so it knows to execute a stored procedure
		cmdToExecute.CommandText = "spfm_Faktor_SelectByKdBarang"
		'set the command object so it knows to execute a stored procedure
		cmdToExecute.CommandType = CommandType.StoredProcedure
		
		'create the DataAdapter & DataSet
		Dim result As DataTable = New DataTable("fm_faktor")
		Dim resultAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
		cmdToExecute.Connection = _mainConnection

		Try
			 cmdToExecute.Parameters.Add("@skdBarang", _kdBarang)
			_mainConnection.Open
			resultAdapter.Fill(result)
			Return result
		Catch ex as Exception
			ExceptionManager.Publish(ex)
		Finally
			_mainConnection.Close
			cmdToExecute.Dispose
			resultAdapter.Dispose
		End Try

    End Function

    ''' <summary>
    ''' Filters by item code and factor together. Returns Nothing on failure.
    ''' </summary>
    Public Function SelectBykdBarangFaktor() As DataTable

        ' Assume that the SPROC will return multiple resultsets
        ' DataSet is filled with datatables since the select could
        ' be returning multiple result sets

        ' This helps ensure that the connection stays open only for 
        ' the time required to return the data from the SPROC and that the 
        ' data retrieval "task" is encapsulated

        'create new instances of the command object in .NET
        Dim cmdToExecute As SqlCommand = New SqlCommand
        'Set the command object so it knows to execute a stored procedure
        cmdToExecute.CommandText = "spfm_Faktor_SelectByKdBarangFaktor"
        'set the command object so it knows to execute a stored procedure
        cmdToExecute.CommandType = CommandType.StoredProcedure

        'create the DataAdapter & DataSet
        Dim result As DataTable = New DataTable("spfm_Faktor_SelectByKdBarangFaktor")
        Dim resultAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            ' These parameter names have no type prefix, unlike the other procedures here. They
            ' must match this procedure's own parameter names.
            cmdToExecute.Parameters.Add("@kdBarang", _kdBarang)
            cmdToExecute.Parameters.Add("@faktor", _faktor)
            _mainConnection.Open()
            resultAdapter.Fill(result)
            Return result
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            resultAdapter.Dispose()
        End Try

    End Function

    Public Overrides Function SelectAll() As DataTable

        ' Assume that the SPROC will return multiple resultsets
        ' DataSet is filled with datatables since the select could
        ' be returning multiple result sets

        ' This helps ensure that the connection stays open only for 
        ' the time required to return the data from the SPROC and that the 
        ' data retrieval "task" is encapsulated

		'create new instances of the command object in .NET
		Dim cmdToExecute As SqlCommand = New SqlCommand
		'Set the command object so it knows to execute a stored procedure
		cmdToExecute.CommandText = "spfm_Faktor_SelectAll"
		'set the command object so it knows to execute a stored procedure
		cmdToExecute.CommandType = CommandType.StoredProcedure
		
		'create the DataAdapter & DataSet
		Dim result As DataTable = New DataTable("fm_faktor")
		Dim resultAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
		cmdToExecute.Connection = _mainConnection

		Try
			_mainConnection.Open
			resultAdapter.Fill(result)
			Return result
		Catch ex as Exception
			ExceptionManager.Publish(ex)
		Finally
			_mainConnection.Close
			cmdToExecute.Dispose
			resultAdapter.Dispose
		End Try

    End Function

    ''' <summary>
    ''' Loads the row of the current KdBarang and Satuanalt into the fields. Returns the table,
    ''' empty when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim table As DataTable = ExecuteTable("spfm_Faktor_SelectOne", _
            New SqlParameter("@skdBarang", _kdBarang), _
            New SqlParameter("@ssatuanalt", _satuanalt))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                If Not IsDBNull(.Item("kdBarang")) Then _kdBarang = CStr(.Item("kdBarang"))
                If Not IsDBNull(.Item("satuanalt")) Then _satuanalt = CStr(.Item("satuanalt"))
                If Not IsDBNull(.Item("kdProduksi")) Then _kdProduksi = CStr(.Item("kdProduksi"))
                If Not IsDBNull(.Item("faktor")) Then _faktor = CDbl(.Item("faktor"))
                If Not IsDBNull(.Item("isActive")) Then _isActive = CBool(.Item("isActive"))
            End With
        End If
        Return table
    End Function


    ''' <summary>
    ''' Returns the first column of the first row the procedure gives for the user code. If there
    ''' are no rows it returns a single space. On any failure it publishes the error and returns
    ''' Nothing.
    ''' </summary>
    Public Function GetNameSatuan(ByVal nmkduser As String) As String

        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_GetKonversiSatuan "
        'set the command object so it knows to execute a stored procedure
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' The user code is added as a plain String before the Try, so an error here is not
        ' published.
        cmdToExecute.Parameters.Add("@nmkduser", nmkduser)
        cmdToExecute.Connection = _mainConnection

        Try

            Dim oReturnValue As String

            _mainConnection.Open()

            'create the DataAdapter & DataSet
            Dim resultAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            Dim result As DataTable = New DataTable("Faktor")

            'Fill the DataSet.
            resultAdapter.Fill(result)


            If result.Rows.Count > 0 Then
                ' CType throws if this cell is DBNull. That error lands in the Catch block, and
                ' the method then returns Nothing.
                oReturnValue = CType(result.Rows(0).Item(0), String)
            Else
                ' A single space, not an empty string. Callers that test for "no conversion" must
                ' compare against " " or trim the result.
                oReturnValue = " "
            End If

            Return oReturnValue

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

    End Function
	
    ''' <summary>
    ''' A Null item code is refused here with ArgumentOutOfRangeException. The field itself can
    ''' still be Null if it was never assigned.
    ''' </summary>
    Public Property KdBarang() As SqlTypes.SqlString
        Get
            Return _kdBarang
        End Get
        Set			
			If value.IsNull Then
				Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
			End If
			_kdBarang = value
        End Set
    End Property
						
    Public Property Satuanalt() As SqlTypes.SqlString
        Get
            Return _satuanalt
        End Get
        Set			
			If value.IsNull Then
				Throw New ArgumentOutOfRangeException("Satuanalt", "Satuanalt can't be NULL")
			End If
			_satuanalt = value
        End Set
    End Property
    ''' <summary>
    ''' Accepts Null, unlike KdBarang, Satuanalt and Faktor.
    ''' </summary>
    Public Property KdProduksi() As SqlTypes.SqlString
        Get
            Return _kdProduksi
        End Get
        Set
            _kdProduksi = value
        End Set
    End Property
    Public Property isActive() As SqlTypes.SqlBoolean
        Get
            Return _isActive
        End Get
        Set
            _isActive = value
        End Set
    End Property
    ''' <summary>
    ''' Null is refused, but zero and negative factors pass through unchecked to the procedures.
    ''' </summary>
    Public Property Faktor() As SqlTypes.SqlDouble
        Get
            Return _faktor
        End Get
        Set			
			If value.IsNull Then
				Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
			End If
			_faktor = value
        End Set
    End Property
				
End Class
End Namespace
