Imports System
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common


Namespace BussinessRules
   ''' <summary>
   ''' Holds one delivery sender's code, number, name, address and active flag. Every setter refuses
   ''' Null with ArgumentOutOfRangeException, so an assigned value cannot be cleared back to Null. A
   ''' field that is never assigned stays Null.
   ''' </summary>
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

      Public Property kdPengirim() As SqlString
         Get
            Return _kdpengirim
         End Get
         Set(ByVal Value As SqlString)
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

      ''' <summary>
      ''' Once assigned, aktif is always True or False, never Null.
      ''' </summary>
      Public Property aktif() As SqlBoolean
         Get
            Return _aktif
         End Get
         Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("aktif", "Aktif can't be NULL")
            Else
               _aktif = Value
            End If
         End Set
      End Property

   End Class
End Namespace
