' Holds one sender record (code, number, name, address and active flag) in SqlTypes fields that
' callers fill through validating properties and that SelectOne refreshes from the database.
' SelectOne looks the row up by the pair kdPengirim and noPengirim, so both should be set before
' it is called. Every setter throws on a null value, so a setter never stores a null.
Imports System
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common


Namespace BussinessRules
   Public Class pengirim
      Inherits BRInteractionBase

      Private _kdpengirim As SqlString
      Private _nopengirim As SqlString
      Private _nmpengirim As SqlString
      Private _alamat As SqlString
      Private _aktif As SqlBoolean

      Public Sub New()
         MyBase.New()
      End Sub

      Public Sub New(ByVal strConnectionString As String)
         MyBase.New()
         ConnectionString = strConnectionString
      End Sub

      ''' <summary>
      ''' Loads the row of the current kdPengirim and noPengirim into the fields. Returns the table,
      ''' empty when no row matches, or Nothing when an error was published.
      ''' </summary>
      Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
         ' Both keys go out as Char parameters of size 10, so a longer key is cut to 10 characters
         ' when sent. The recStatus argument is not read in this method.
         Dim table As DataTable = ExecuteTable("sprs_Pengirim_SelectOne", _
            New SqlParameter("@kdpengirim", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpengirim), _
            New SqlParameter("@nopengirim", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopengirim))
         ' Only the first row is copied into the fields, and any further matching rows are
         ' ignored. A Nothing table or an empty table leaves every field unchanged.
         If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
               ' A DBNull column is skipped rather than copied, so that field keeps its earlier
               ' value. For example, if one sender with an address is loaded and then another
               ' whose alamat is NULL, alamat still holds the first sender's address.
               If Not IsDBNull(.Item("kdpengirim")) Then _kdpengirim = CStr(.Item("kdpengirim"))
               If Not IsDBNull(.Item("nopengirim")) Then _nopengirim = CStr(.Item("nopengirim"))
               If Not IsDBNull(.Item("nmpengirim")) Then _nmpengirim = CStr(.Item("nmpengirim"))
               If Not IsDBNull(.Item("alamat")) Then _alamat = CStr(.Item("alamat"))
               If Not IsDBNull(.Item("aktif")) Then _aktif = CBool(.Item("aktif"))
            End With
         End If
         Return table
      End Function

      Public Property kdPengirim() As SqlString
         Get
            Return _kdpengirim
         End Get
         Set(ByVal Value As SqlString)
            ' kdPengirim and noPengirim together form the lookup key for SelectOne. A null is
            ' refused with ArgumentOutOfRangeException rather than being stored.
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("kdPengirim", "Kode Pengirim can't be NULL")
            Else
               _kdpengirim = Value
            End If
         End Set
      End Property

      Public Property noPengirim() As SqlString
         Get
            Return _nopengirim
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("noPengirim", "Nomor Pengirim can't be NULL")
            Else
               _nopengirim = Value
            End If
         End Set
      End Property

      Public Property nmPengirim() As SqlString
         Get
            Return _nmpengirim
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("nmPengirim", "Nama Pengirim can't be NULL")
            Else
               _nmpengirim = Value
            End If
         End Set
      End Property

      Public Property alamat() As SqlString
         Get
            Return _alamat
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("alamat", "Alamat can't be NULL")
            Else
               _alamat = Value
            End If
         End Set
      End Property

      Public Property aktif() As SqlBoolean
         Get
            Return _aktif
         End Get
         Set(ByVal Value As SqlBoolean)
            ' SqlBoolean.Null is refused the same way, while SelectOne fills this field with CBool
            ' when the column is not DBNull.
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("aktif", "Aktif can't be NULL")
            Else
               _aktif = Value
            End If
         End Set
      End Property

   End Class
End Namespace
