' Runs four stored procedures over the base class's _mainConnection, using values set beforehand
' through the properties. The two selects send only _tglresep and return rows in a DataTable named
' fm_hdresep. The two updates send _tglresep and _noresep and return a Boolean. A caller therefore
' assigns Tglresep, plus noresep for the updates, before calling. Each method opens the connection
' itself and closes it in Finally, and exceptions raised inside the Try go to
' ExceptionManager.Publish instead of reaching the caller.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules

    Public Class AntrianResepAll
        Inherits BRInteractionBase

        Private _AsalPasien As SqlString

        Private _noreg As SqlString

        Private _noresep As SqlString

        Private _norm As SqlString
        Private _nmPasien As SqlString
        Private _nmDokter As SqlString
        ''' <summary>
        ''' Shared filter for all four procedures. Until Tglresep is assigned it holds the default
        ''' SqlDateTime, which is null, so the procedures receive NULL.
        ''' </summary>
        Private _tglresep As SqlDateTime

        Public Sub New()
        End Sub

        Public Sub New(ByVal strConnectionString As String)
            MyBase.connectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Returns True once spfm_AntrianResepAll_Update runs. After a published exception the
        ''' function ends with no Return, so VB yields the Boolean default False.
        ''' </summary>
        Public Overrides Function Update() As Boolean

            Dim objcmd As New SqlCommand
            objcmd.CommandText = "spfm_AntrianResepAll_Update"
            objcmd.CommandType = CommandType.StoredProcedure
            objcmd.Connection = _mainConnection

            Try
                'Set as Input Parameter from Class Property
                objcmd.Parameters.Add(New SqlParameter("@tglresep", _tglresep))
                ' @noresep is a fixed-length Char of 35 taken from _noresep, and it is sent as
                ' NULL if noresep was never assigned.
                objcmd.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 35, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))

                'Execute query
                _mainConnection.Open()
                objcmd.ExecuteNonQuery()

                Return True

            Catch ex As Exception
                'manage exception
                ExceptionManager.Publish(ex)
            Finally
                ' Runs on success and failure alike, so a failed procedure does not leave the
                ' connection open.
                _mainConnection.Close()
                objcmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Takes the same inputs and gives the same True/False result as Update, but calls
        ''' spfm_AntrianResepAll_Update_Matriks.
        ''' </summary>
        Public Function UpdateMatriks() As Boolean

            Dim objcmd As New SqlCommand
            objcmd.CommandText = "spfm_AntrianResepAll_Update_Matriks"
            objcmd.CommandType = CommandType.StoredProcedure
            objcmd.Connection = _mainConnection

            Try
                'Set as Input Parameter from Class Property
                objcmd.Parameters.Add(New SqlParameter("@tglresep", _tglresep))
                objcmd.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 35, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))

                'Execute query
                _mainConnection.Open()
                objcmd.ExecuteNonQuery()

                Return True

            Catch ex As Exception
                'manage exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objcmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Returns the rows for _tglresep, or an empty table when none match. After a published
        ''' failure it returns Nothing, since the Catch has no Return.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable

            Dim objcmd As New SqlCommand
            objcmd.CommandText = "spfm_AntrianResepAll_SelectAll"
            objcmd.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_hdresep")
            ' The adapter holds objcmd itself, so the connection set on the next line still
            ' applies to its select command.
            Dim objadapt As New SqlDataAdapter(objcmd)
            objcmd.Connection = _mainConnection

            Try
                objcmd.Parameters.Add(New SqlParameter("@tglresep", _tglresep))

                _mainConnection.Open()
                ' The connection is already open, so Fill leaves it open and the Finally is what
                ' closes it.
                objadapt.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objcmd.Dispose()
                objadapt.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Works like SelectAll but against spfm_AntrianResepAll_SelectAll_matriks, with the result
        ''' table also named fm_hdresep.
        ''' </summary>
        Public Function SelectAllMatriks() As DataTable

            Dim objcmd As New SqlCommand
            objcmd.CommandText = "spfm_AntrianResepAll_SelectAll_matriks"
            objcmd.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_hdresep")
            Dim objadapt As New SqlDataAdapter(objcmd)
            objcmd.Connection = _mainConnection

            Try
                objcmd.Parameters.Add(New SqlParameter("@tglresep", _tglresep))

                _mainConnection.Open()
                objadapt.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objcmd.Dispose()
                objadapt.Dispose()
            End Try

        End Function

        Public Property noreg() As SqlString
            Get
                Return _noreg
            End Get
            Set(ByVal Value As SqlString)
                ' Null is refused here, yet the field still starts null until this setter first
                ' runs.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("noreg", "Registration No can't be NULL")
                End If
                _noreg = Value
            End Set
        End Property

        Public Property noresep() As SqlString
            Get
                Return _noresep
            End Get
            Set(ByVal Value As SqlString)
                ' Guards the value the updates send as @noresep.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("noresep", "No Resep can't be NULL")
                End If
                _noresep = Value
            End Set
        End Property

        ''' <summary>
        ''' Unlike noreg, noresep and Tglresep, this setter takes null without a check.
        ''' </summary>
        Public Property norm() As SqlString
            Get
                Return _norm
            End Get
            Set(ByVal Value As SqlString)
                _norm = Value
            End Set
        End Property

        Public Property Tglresep() As SqlDateTime
            Get
                Return _tglresep
            End Get
            Set(ByVal Value As SqlDateTime)
                ' Because null is refused here, NULL can reach @tglresep only when this property
                ' was never assigned.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglresep", "Tglresep can't be NULL")
                End If
                _tglresep = Value
            End Set
        End Property

        Public Property nmPasien() As SqlString
            Get
                Return _nmPasien
            End Get
            Set(ByVal Value As SqlString)
                _nmPasien = Value
            End Set
        End Property

        Public Property nmDokter() As SqlString
            Get
                Return _nmDokter
            End Get
            Set(ByVal Value As SqlString)
                _nmDokter = Value
            End Set
        End Property

        Public Property AsalPasien() As SqlString
            Get
                Return _AsalPasien
            End Get
            Set(ByVal Value As SqlString)
                _AsalPasien = Value
            End Set
        End Property
    End Class
End Namespace
