' Reads and writes consignment order detail lines, and looks up the prescription text of a
' transaction, through SQL Server stored procedures. A caller fills a DtPesanKonsinyasi through
' its properties, then calls Insert, Update, Delete or DeleteByNoPesan. Each of these copies the
' current fields into procedure parameters, opens the inherited _mainConnection, runs the
' procedure and closes the connection again. dttransaksiFM works the other way round: nobukti and
' noreg are set first, then one of its three SelectOne methods fetches a table and copies its
' resep column into Resep. No method keeps the connection open between calls, so the only ordering
' rule is that the fields a call sends must be set before it.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules

    ''' <summary>
    ''' One detail line of a consignment order. Update and Delete find the line by the order number
    ''' together with the Counter guid. All state lives in the private fields below, and the setters
    ''' store values as given without any checks.
    ''' </summary>
    Public Class DtPesanKonsinyasi
        Inherits BRInteractionBase


        Private _ppn As SqlTypes.SqlBoolean
        Private _nopesan As SqlTypes.SqlString
        Private _kdbarang As SqlTypes.SqlString
        Private _satuan As SqlTypes.SqlString
        Private _diskonpc As SqlTypes.SqlDouble
        Private _qtypesan As SqlTypes.SqlDouble
        Private _faktor As SqlTypes.SqlDouble
        Private _harga As SqlTypes.SqlMoney
        Private _catatan As SqlTypes.SqlString
        ''' <summary>
        ''' Row identity used by Update and Delete. Insert never sends it and never reads it back,
        ''' so after an Insert this field holds only what the caller set.
        ''' </summary>
        Private _counter As SqlTypes.SqlGuid
        Private _Spesifikasi As SqlTypes.SqlString

        Public Sub New()
            'do nothing
        End Sub

        ''' <summary>
        ''' Only stores the connection string in the inherited ConnectionString property.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)

            ConnectionString = strConnectionString

        End Sub

        ''' <summary>
        ''' Adds a new line from the current fields and returns True once the procedure has run. On
        ''' any exception the error is published, and because the Catch has no Return, the function
        ''' ends with the default value False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean

            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_PesanKonsinyasiDT_Insert"
            'set the command object so it knows to execute a stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                ' Step 2: Add the parameter to execute the stored procedure
                cmdToExecute.Parameters.Add("@snopesan", _nopesan)
                cmdToExecute.Parameters.Add("@skdbarang", _kdbarang)
                cmdToExecute.Parameters.Add("@ssatuan", _satuan)
                cmdToExecute.Parameters.Add("@ffaktor", _faktor)
                cmdToExecute.Parameters.Add("@curharga", _harga)
                cmdToExecute.Parameters.Add("@fqtypesan", _qtypesan)
                cmdToExecute.Parameters.Add("@scatatan", _catatan)
                cmdToExecute.Parameters.Add("@fdiskonpc", _diskonpc)
                cmdToExecute.Parameters.Add("@bppn", _ppn)
                cmdToExecute.Parameters.Add("@sspesifikasi", _Spesifikasi)

                ' The connection is opened last, so it is held only for the single
                ' ExecuteNonQuery. The Finally block still runs after the Return True, closing the
                ' connection and disposing the command on both the success and the error path.
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ' The exception is published instead of thrown, so callers only see False and
                ' cannot tell from the result why the call failed.
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Sends Counter together with every current field, so any field not loaded or set
        ''' beforehand goes out as whatever it currently holds. It returns False on a published
        ''' error, the same way Insert does.
        ''' </summary>
        Public Overrides Function Update() As Boolean

            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_PesanKonsinyasiDT_Update"
            'set the command object so it knows to execute a stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                ' Step 2: Add the parameter to execute the stored procedure
                cmdToExecute.Parameters.Add("@guidcounter", _counter)
                cmdToExecute.Parameters.Add("@snopesan", _nopesan)
                cmdToExecute.Parameters.Add("@skdbarang", _kdbarang)
                cmdToExecute.Parameters.Add("@ssatuan", _satuan)
                cmdToExecute.Parameters.Add("@ffaktor", _faktor)
                cmdToExecute.Parameters.Add("@curharga", _harga)
                cmdToExecute.Parameters.Add("@fqtypesan", _qtypesan)
                cmdToExecute.Parameters.Add("@scatatan", _catatan)
                cmdToExecute.Parameters.Add("@fdiskonpc", _diskonpc)
                cmdToExecute.Parameters.Add("@bppn", _ppn)
                cmdToExecute.Parameters.Add("@sspesifikasi", _Spesifikasi)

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
        ''' Removes one line, matched by Nopesan and Counter together. DeleteByNoPesan below is the
        ''' variant that passes only Nopesan.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_PesanKonsinyasiDT_Delete"
            'set the command object so it knows to execute a stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                ' Step 2: Add the parameter to execute the stored procedure
                cmdToExecute.Parameters.Add("@snopesan", _nopesan)
                cmdToExecute.Parameters.Add("@guidcounter", _counter)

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
        ''' Returns every row the procedure yields in one table named fm_dtPesanKonsinyasi. When an
        ''' error is published it returns Nothing, because the function then ends without a Return.
        ''' </summary>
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
            cmdToExecute.CommandText = "spfm_PesanKonsinyasiDT_SelectAll"
            'set the command object so it knows to execute a stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            'create the DataAdapter & DataSet
            Dim result As DataTable = New DataTable("fm_dtPesanKonsinyasi")
            ' The adapter wraps the command before the command gets its connection. This works
            ' because Fill only uses the command's connection at the moment it runs.
            Dim resultAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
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

        ''' <summary>
        ''' Sends only Nopesan, so every line the procedure matches for that order number is removed
        ''' in one call, whatever its Counter is.
        ''' </summary>
        Public Function DeleteByNoPesan() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_PesanKonsinyasiDT_DeleteByNoPesan"
            'set the command object so it knows to execute a stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                ' Step 2: Add the parameter to execute the stored procedure
                cmdToExecute.Parameters.Add("@snopesan", _nopesan)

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

        Public Property Nopesan() As SqlString
            Get
                Return _nopesan
            End Get
            Set(ByVal Value As SqlString)
                _nopesan = Value
            End Set
        End Property

        Public Property Counter() As SqlTypes.SqlGuid
            Get
                Return _counter
            End Get
            Set(ByVal Value As SqlTypes.SqlGuid)
                _counter = Value
            End Set
        End Property

        Public Property Kdbarang() As SqlString
            Get
                Return _kdbarang
            End Get
            Set(ByVal Value As SqlString)
                _kdbarang = Value
            End Set
        End Property

        Public Property Satuan() As SqlString
            Get
                Return _satuan
            End Get
            Set(ByVal Value As SqlString)
                _satuan = Value
            End Set
        End Property

        Public Property Faktor() As SqlDouble
            Get
                Return _faktor
            End Get
            Set(ByVal Value As SqlDouble)
                _faktor = Value
            End Set
        End Property

        Public Property Harga() As SqlMoney
            Get
                Return _harga
            End Get
            Set(ByVal Value As SqlMoney)
                _harga = Value
            End Set
        End Property

        Public Property Qtypesan() As SqlDouble
            Get
                Return _qtypesan
            End Get
            Set(ByVal Value As SqlDouble)
                _qtypesan = Value
            End Set
        End Property

        Public Property Catatan() As SqlString
            Get
                Return _catatan
            End Get
            Set(ByVal Value As SqlString)
                _catatan = Value
            End Set
        End Property
        Public Property Spesifikasi() As SqlString
            Get
                Return _Spesifikasi
            End Get
            Set(ByVal value As SqlString)
                _Spesifikasi = value
            End Set
        End Property
        Public Property Diskonpc() As SqlDouble
            Get
                Return _diskonpc
            End Get
            Set(ByVal Value As SqlDouble)
                _diskonpc = Value
            End Set
        End Property
        Public Property Ppn() As SqlBoolean
            Get
                Return _ppn
            End Get
            Set(ByVal Value As SqlBoolean)
                _ppn = Value
            End Set
        End Property
        
    End Class

    ''' <summary>
    ''' Looks up the prescription text of one transaction. nobukti and noreg are the inputs and must
    ''' be set before a Select call; Resep is the output that the call fills.
    ''' </summary>
    Public Class dttransaksiFM
        Inherits BRInteractionBase


        Private _nobukti As SqlTypes.SqlString
        Private _noreg As SqlTypes.SqlString
        Private _Resep As SqlTypes.SqlString

        Public Sub New()
            'do nothing
        End Sub

        Public Sub New(ByVal strConnectionString As String)

            ConnectionString = strConnectionString

        End Sub

        ''' <summary>
        ''' The written prescription (Resep) of outpatient transaction nobukti of registration noreg.
        ''' </summary>
        Public Function SelectOneRJ() As DataTable
            Return SelectResep("sprj_dttransaksiFM_SelectOne")
        End Function

        ''' <summary>
        ''' The written prescription (Resep) of emergency transaction nobukti of registration noreg.
        ''' </summary>
        Public Function SelectOneRD() As DataTable
            Return SelectResep("sprd_dttransaksiFM_SelectOne")
        End Function

        ''' <summary>
        ''' The written prescription (Resep) of inpatient transaction nobukti of registration noreg.
        ''' </summary>
        Public Function SelectOneRI() As DataTable
            Return SelectResep("spri_dttransaksiFM_SelectOne")
        End Function

        ''' <summary>
        ''' Shared body of the three SelectOne methods, which differ only in the procedure name they
        ''' pass. Resep is overwritten only when at least one row comes back. When the table is
        ''' empty or Nothing, Resep keeps the value from an earlier call, so check the returned
        ''' table rather than Resep alone.
        ''' </summary>
        Private Function SelectResep(ByVal procName As String) As DataTable
            Dim table As DataTable = ExecuteTable(procName, New SqlParameter("@nobukti", _nobukti), New SqlParameter("@noreg", _noreg))
            ' Only the first row's resep column is read, even if the procedure returns several
            ' rows.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then _Resep = ProcessNull.GetString(table.Rows(0)("resep"))
            Return table
        End Function

        ''' <summary>
        ''' Can also be set directly, but the next SelectResep call that returns rows replaces it.
        ''' </summary>
        Public Property Resep() As SqlString
            Get
                Return _Resep
            End Get
            Set(ByVal value As SqlString)
                _Resep = value
            End Set
        End Property
        Public Property nobukti() As SqlString
            Get
                Return _nobukti
            End Get
            Set(ByVal Value As SqlString)
                _nobukti = Value
            End Set
        End Property

        Public Property noreg() As SqlString
            Get
                Return _noreg
            End Get
            Set(ByVal Value As SqlString)
                _noreg = Value
            End Set
        End Property

    End Class


End Namespace
