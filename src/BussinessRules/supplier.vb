' Holds one supplier's columns in SqlTypes fields and runs stored procedures that read supplier
' rows into DataTables. SelectAll and SelectForMatriksItem build their own SqlCommand on the
' shared _mainConnection, fill a table, publish any exception and close the connection in Finally.
' SelectOne and the two item lookups go through ExecuteTable and copy the first result row back
' into the fields, so a later property read sees the loaded values. The queries take their keys
' from fields, not arguments (except SelectOneByItem): set KdSupplier before SelectOne, and
' kdBarang before either matrix query.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
	Public Class supplier
		Inherits BRInteractionBase

		
		#Region " Property Declarations "
		''' <summary>
		''' Every field is a SqlTypes structure whose default is Null, so until a setter or a load
		''' assigns it, its getter returns Null even though the setters refuse Null.
		''' </summary>
		Private _ppn As SqlBoolean
		Private _disctn As SqlBoolean
		Private _faximili As SqlString
		Private _kodepos As SqlString
		Private _telepon As SqlString
		Private _accap As SqlString
		Private _accbank As SqlString
		Private _kdBank As SqlString
		Private _type As SqlString
		Private _kdSupplier As SqlString
		Private _accname As SqlString
		Private _accno As SqlString
		Private _jenis As SqlDouble
		Private _term As SqlDouble
		Private _namaSupplier As SqlString
		Private _alamat As SqlString
		Private _kota As SqlString
		Private _direktur As SqlString
		Private _cperson As SqlString
		Private _npwp As SqlString
		Private _kdbarang As SqlString
		''' <summary>
		''' The only field whose property setter accepts Null, so it is the one value a caller can
		''' reset to Null.
		''' </summary>
		Private _minimumPemesanan As SqlDecimal
		#End Region


		#Region "Standard Constructor"
		Public Sub New()
			MyBase.New()
		End Sub
		#End Region

		#Region "Custom Constructor"
		''' <summary>
		''' The base parameterless constructor still runs implicitly before ConnectionString is
		''' assigned here.
		''' </summary>
		Public Sub New(ByVal strConnectionString As String)
			ConnectionString = strConnectionString
		End Sub
		#End Region

		Public Overrides Function Insert() As Boolean
		End Function

		Public Overrides Function Update() As Boolean
		End Function

		Public Overrides Function Delete() As Boolean
		End Function

		''' <summary>
		''' Returns the whole procedure result in a table named "rs_supplier"; if Open or Fill
		''' throws, dtbResult is never assigned and Nothing is returned after the exception is
		''' published.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable
			Dim dtbResult As DataTable
			Dim sqlComm As New SqlCommand

			sqlComm.CommandText = "sprs_Supplier_SelectAll"
			sqlComm.CommandType = CommandType.StoredProcedure

			Dim spName As String
			Dim sqlDtb As New DataTable("rs_supplier")
			Dim sqlDad As New SqlDataAdapter(sqlComm)
			' Assigning the connection after the adapter was built still works, because the
			' adapter keeps a reference to this same command object.
			sqlComm.Connection = _mainConnection
			Try
				' Fill leaves an already open connection open, so the explicit Open is matched by
				' the Close in Finally.
				_mainConnection.Open()
				sqlDad.Fill(sqlDtb)
				dtbResult = sqlDtb
			Catch exp As Exception
				ExceptionManager.Publish(exp)
			Finally
				' Runs even when Open failed; closing a SqlConnection that is already closed does
				' nothing, so this cannot mask the published exception.
				_mainConnection.Close()
				sqlComm.Dispose()
				sqlDad.Dispose()
			End Try
			Return dtbResult
		End Function

		''' <summary>
		''' Loads the row of the current KdSupplier into the fields. Returns the table, empty when
		''' no row matches, or Nothing when an error was published.
		''' </summary>
		Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
			' Sends _kdSupplier as a char(10) input; the source-column and row-version arguments
			' matter only to adapter updates and have no effect on this direct call. A Null
			' _kdSupplier is sent as SQL NULL.
			Dim table As DataTable = ExecuteTable("sprs_Supplier_SelectOne", New SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdSupplier))
			If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
				With table.Rows(0)
					' A column is copied only when it is not DBNull, so a null column keeps the
					' value from any earlier load: after loading a supplier with faximili "A",
					' loading one whose faximili is NULL leaves _faximili as "A".
					If Not IsDBNull(.Item("kdSupplier")) Then _kdSupplier = CStr(.Item("kdSupplier"))
					If Not IsDBNull(.Item("type")) Then _type = CStr(.Item("type"))
					' CDbl gives a Double that widens implicitly to SqlDouble; term below follows
					' the same path.
					If Not IsDBNull(.Item("jenis")) Then _jenis = CDbl(.Item("jenis"))
					If Not IsDBNull(.Item("namaSupplier")) Then _namaSupplier = CStr(.Item("namaSupplier"))
					If Not IsDBNull(.Item("direktur")) Then _direktur = CStr(.Item("direktur"))
					If Not IsDBNull(.Item("cperson")) Then _cperson = CStr(.Item("cperson"))
					If Not IsDBNull(.Item("alamat")) Then _alamat = CStr(.Item("alamat"))
					If Not IsDBNull(.Item("kota")) Then _kota = CStr(.Item("kota"))
					If Not IsDBNull(.Item("kodepos")) Then _kodepos = CStr(.Item("kodepos"))
					If Not IsDBNull(.Item("telepon")) Then _telepon = CStr(.Item("telepon"))
					If Not IsDBNull(.Item("faximili")) Then _faximili = CStr(.Item("faximili"))
					' The bit column converts through CBool, and the Boolean converts implicitly
					' to SqlBoolean; disctn works the same way.
					If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
					If Not IsDBNull(.Item("npwp")) Then _npwp = CStr(.Item("npwp"))
					If Not IsDBNull(.Item("kdBank")) Then _kdBank = CStr(.Item("kdBank"))
					If Not IsDBNull(.Item("accbank")) Then _accbank = CStr(.Item("accbank"))
					If Not IsDBNull(.Item("accap")) Then _accap = CStr(.Item("accap"))
					If Not IsDBNull(.Item("term")) Then _term = CDbl(.Item("term"))
					If Not IsDBNull(.Item("disctn")) Then _disctn = CBool(.Item("disctn"))
					If Not IsDBNull(.Item("accname")) Then _accname = CStr(.Item("accname"))
					If Not IsDBNull(.Item("accno")) Then _accno = CStr(.Item("accno"))
					' CDec turns the column into Decimal, which widens to SqlDecimal without loss.
					If Not IsDBNull(.Item("minimumPemesanan")) Then _minimumPemesanan = CDec(.Item("minimumPemesanan"))
				End With
			End If
			Return table
		End Function

		''' <summary>
		''' Lists matrix rows for the item held in _kdbarang, returned in a table named "Matriks",
		''' or Nothing if the query throws.
		''' </summary>
		Public Function SelectForMatriksItem() As DataTable
			Dim dtbResult As DataTable
			Dim sqlComm As New SqlCommand

			sqlComm.CommandText = "spfm_supplierSelectForMatriksItem"
			sqlComm.CommandType = CommandType.StoredProcedure

			Dim sqlDtb As New DataTable("Matriks")
			Dim sqlDad As New SqlDataAdapter(sqlComm)
			sqlComm.Connection = _mainConnection
			Try
				' Added inside Try, so an error while building the parameter is published like a
				' query error. Precision and scale of 0 are passed as Byte to match this
				' constructor overload.
				sqlComm.Parameters.Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
				_mainConnection.Open()
				sqlDad.Fill(sqlDtb)
				dtbResult = sqlDtb
			Catch exp As Exception
				ExceptionManager.Publish(exp)
			Finally
				_mainConnection.Close()
				sqlComm.Dispose()
				sqlDad.Dispose()
			End Try
			Return dtbResult
		End Function

		''' <summary>
		''' The supplier with the highest discount for item kdBarang in the supplier-item matrix;
		''' the first row fills KdSupplier and NamaSupplier.
		''' </summary>
		Public Function SelectForMatriksItemMaxDiskon() As DataTable
			' The name/value SqlParameter constructor infers the database type from the SqlString
			' value, not from a declared char(10).
			Return FillSupplier(ExecuteTable("spfm_supplier_SelectForMatriksItemMaxDiskon", New SqlParameter("@kdbarang", _kdbarang)))
		End Function

		''' <summary>
		''' A supplier of item <paramref name="kdBarang"/> from the item master; the first row fills
		''' KdSupplier and NamaSupplier.
		''' </summary>
		Public Function SelectOneByItem(ByVal kdBarang As String) As DataTable
			' Unlike the other lookups, the item code comes from the argument and _kdbarang is
			' neither read nor changed.
			Return FillSupplier(ExecuteTable("sprs_Supplier_SelectOneByItem", New SqlParameter("@kdbarang", kdBarang)))
		End Function

		''' <summary>
		''' Only row 0 is read and any further rows are ignored; with Nothing or an empty table both
		''' fields keep their previous values. DataRow lookup by name ignores case when no two
		''' columns differ only by case, so "kdsupplier" finds a kdSupplier column.
		''' </summary>
		Private Function FillSupplier(ByVal table As DataTable) As DataTable
			If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
				_kdSupplier = ProcessNull.GetString(table.Rows(0)("kdsupplier"))
				_namaSupplier = ProcessNull.GetString(table.Rows(0)("namasupplier"))
			End If
			Return table
		End Function

		#Region " Property Validations "

		''' <summary>
		''' Each property below follows the same pattern: the getter returns the field as is, Null
		''' included, and the setter throws ArgumentOutOfRangeException on Null before assigning, so
		''' a failed set leaves the old value.
		''' </summary>
		Public Property KdSupplier() As SqlString
			Get
				Return _kdSupplier
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("KdSupplier", "KdSupplier can't be NULL")
				End If
				_kdSupplier = Value
			End Set
		End Property
		
		Public Property Type() As SqlString
			Get
				Return _type
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Type", "Type can't be NULL")
				End If
				_type = Value
			End Set
		End Property
		
		Public Property Jenis() As SqlDouble
			Get
				Return _jenis
			End Get
			Set(ByVal Value As SqlDouble)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Jenis", "Jenis can't be NULL")
				End If
				_jenis = Value
			End Set
		End Property
		
		Public Property NamaSupplier() As SqlString
			Get
				Return _namaSupplier
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("NamaSupplier", "NamaSupplier can't be NULL")
				End If
				_namaSupplier = Value
			End Set
		End Property
		
		Public Property Direktur() As SqlString
			Get
				Return _direktur
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Direktur", "Direktur can't be NULL")
				End If
				_direktur = Value
			End Set
		End Property
		
		Public Property Cperson() As SqlString
			Get
				Return _cperson
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Cperson", "Cperson can't be NULL")
				End If
				_cperson = Value
			End Set
		End Property
		
		Public Property Alamat() As SqlString
			Get
				Return _alamat
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Alamat", "Alamat can't be NULL")
				End If
				_alamat = Value
			End Set
		End Property
		
		Public Property Kota() As SqlString
			Get
				Return _kota
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Kota", "Kota can't be NULL")
				End If
				_kota = Value
			End Set
		End Property
		
		Public Property Kodepos() As SqlString
			Get
				Return _kodepos
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Kodepos", "Kodepos can't be NULL")
				End If
				_kodepos = Value
			End Set
		End Property
		
		Public Property Telepon() As SqlString
			Get
				Return _telepon
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Telepon", "Telepon can't be NULL")
				End If
				_telepon = Value
			End Set
		End Property
		
		Public Property Faximili() As SqlString
			Get
				Return _faximili
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Faximili", "Faximili can't be NULL")
				End If
				_faximili = Value
			End Set
		End Property
		
		Public Property Ppn() As SqlBoolean
			Get
				Return _ppn
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Ppn", "Ppn can't be NULL")
				End If
				_ppn = Value
			End Set
		End Property
		
		Public Property NPWP() As SqlString
			Get
				Return _npwp
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("NPWP", "NPWP can't be NULL")
				End If
				_npwp = Value
			End Set
		End Property
		
		Public Property KdBank() As SqlString
			Get
				Return _kdBank
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("KdBank", "KdBank can't be NULL")
				End If
				_kdBank = Value
			End Set
		End Property
		
		Public Property Accbank() As SqlString
			Get
				Return _accbank
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Accbank", "Accbank can't be NULL")
				End If
				_accbank = Value
			End Set
		End Property
		
		Public Property Accap() As SqlString
			Get
				Return _accap
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Accap", "Accap can't be NULL")
				End If
				_accap = Value
			End Set
		End Property
		
		Public Property Term() As SqlDouble
			Get
				Return _term
			End Get
			Set(ByVal Value As SqlDouble)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Term", "Term can't be NULL")
				End If
				_term = Value
			End Set
		End Property
		
		Public Property Disctn() As SqlBoolean
			Get
				Return _disctn
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Disctn", "Disctn can't be NULL")
				End If
				_disctn = Value
			End Set
		End Property
		
		Public Property accname() As SqlString
			Get
				Return _accname
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("accname", "accname can't be NULL")
				End If
				_accname = Value
			End Set
		End Property
		
		Public Property accno() As SqlString
			Get
				Return _accno
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("accno", "accno can't be NULL")
				End If
				_accno = Value
			End Set
		End Property
		
		''' <summary>
		''' Changing this value changes what the two matrix queries return on their next call.
		''' </summary>
		Public Property kdBarang() As SqlString
			Get
				Return _kdbarang
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("kdbarang", "kdbarang can't be NULL")
				End If
				_kdbarang = Value
			End Set
		End Property
		
		''' <summary>
		''' The setter has no Null check, so Null is stored as given.
		''' </summary>
		Public Property minimumPemesanan() As SqlDecimal
			Get
				Return _minimumPemesanan
			End Get
			Set(ByVal Value As SqlDecimal)
				_minimumPemesanan = Value
			End Set
		End Property
		
		
		
		#End Region

	End Class
End Namespace
