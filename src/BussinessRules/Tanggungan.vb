' Holds the fields of one row keyed by an employee number and reads the matching rows from the
' database. Each field is a SqlTypes value exposed through a property whose setter rejects Null,
' so a field can be Null only until it is first set. SelectbyNopeg takes NoPegawai as its only
' input and returns the rows the stored procedure gives for it, using the connection inherited
' from BRInteractionBase. Set NoPegawai before calling it; none of the other properties are sent
' to the database by this class.
Imports System
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports System.Data.SqlTypes
Imports DRAVANIX.DataConfig
Namespace BussinessRules
Public Class Tanggungan
    Inherits BRInteractionBase
    ''' <summary>
    ''' Every field starts as its type's Null value, because a default SqlTypes structure reports
    ''' IsNull; the setters below only stop a field from being set back to Null.
    ''' </summary>
    Private _Counter As SqlTypes.SqlDecimal
    Private _counterpic As SqlTypes.SqlDecimal
    Private _NoPegawai As SqlTypes.SqlString
    Private _KdHubKlg As SqlTypes.SqlString
    Private _Nama As SqlTypes.SqlString
    Private _TmpLahir As SqlTypes.SqlString
    Private _KdSeks As SqlTypes.SqlString
    Private _KdPendidikan As SqlTypes.SqlString
    Private _Photo As SqlTypes.SqlString
    Private _TanggungGaji As SqlTypes.SqlBoolean
    Private _TanggungObat As SqlTypes.SqlBoolean
    Private _TglLahir As SqlTypes.SqlDateTime

    ''' <summary>
    ''' Runs the stored procedure with NoPegawai and returns its rows in a table named
    ''' pg_keluargapegawai. An employee number with no rows gives an empty table. If anything in the
    ''' Try fails, the exception is published and the function ends without a Return, so the caller
    ''' gets Nothing rather than an empty table.
    ''' </summary>
    Public Function SelectbyNopeg() As System.Data.DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "sppg_keluargapegawai_selectbynopeg"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim result As New DataTable("pg_keluargapegawai")
        Dim adapter As New SqlDataAdapter(cmdToExecute)

        cmdToExecute.Connection = _mainConnection

        Try
            ' The parameter is declared as fixed-length Char of size 15 and takes its value from
            ' _NoPegawai at this moment, so the property must be set first; if it never was, the
            ' field's default Null is sent.
            cmdToExecute.Parameters.Add(New SqlParameter("@nopegawai", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoPegawai))
            ' The connection is opened here and closed in Finally, so it is closed again on
            ' success, on failure and after the Return.
            _mainConnection.Open()
            adapter.Fill(result)
            Return result
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Closing in Finally also runs when Open itself failed; the command and adapter are
            ' disposed here too, after Fill has already copied the rows into result.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    Public Property Counter() As SqlDecimal
        Get
            Return _Counter
        End Get
        Set(ByVal Value As SqlDecimal)
            ' Rejecting Null keeps every value set through a property non-null; each setter in
            ' this class repeats this check and throws ArgumentOutOfRangeException naming its own
            ' property.
            If Value.IsNull Then
                ' Counter can't be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("Counter", "Counter can't be NULL")
            End If

            _Counter = Value
        End Set
    End Property

    Public Property NoPegawai() As SqlString
        Get
            Return _NoPegawai
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                ' NoPegawai can't be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("NoPegawai", "NoPegawai Can't be Null")
            End If

            _NoPegawai = Value
        End Set
    End Property

    Public Property KdHubKlg() As SqlString
        Get
            Return _KdHubKlg
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                ' KdHubKlg can't be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("KdHubKlg", "KdHubKlg Can't be Null")
            End If

            _KdHubKlg = Value
        End Set
    End Property

    Public Property Nama() As SqlString
        Get
            Return _Nama
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                ' Nama can not be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("Nama", "Nama Can't be Null")
            End If

            _Nama = Value
        End Set
    End Property

    Public Property TmpLahir() As SqlString
        Get
            Return _TmpLahir
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                ' TmpLahir can not be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("TmpLahir", "TmpLahir Can't be Null")
            End If

            _TmpLahir = Value
        End Set
    End Property

    Public Property TglLahir() As SqlDateTime
        Get
            Return _TglLahir
        End Get

        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                ' TglLahir can't be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("TglLahir", "Tanggal Lahir Cuti Can't be Null")
            End If
            _TglLahir = Value
        End Set
    End Property

    Public Property KdSeks() As SqlString
        Get
            Return _KdSeks
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                ' KdSeks can't be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("KdSeks", "KdSeks Can't be Null")
            End If

            _KdSeks = Value
        End Set
    End Property

    Public Property KdPendidikan() As SqlString
        Get
            Return _KdPendidikan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                ' KdPendidikan can't be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("KdPendidikan", "KdPendidikan Can't be Null")
            End If

            _KdPendidikan = Value
        End Set
    End Property

    ''' <summary>
    ''' TanggungGaji and TanggungObat are SqlBoolean, so once set they hold only True or False; Null
    ''' is refused just as for the string fields.
    ''' </summary>
    Public Property TanggungGaji() As SqlBoolean
        Get
            Return _TanggungGaji
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                ' TanggungGaji can't be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("TanggungGaji", "Tanggung Gaji Can't be Null")
            End If

            _TanggungGaji = Value
        End Set
    End Property

    Public Property TanggungObat() As SqlBoolean
        Get
            Return _TanggungObat
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                ' TanggungObat can't be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("TanggungObat", "Tanggung Obat Can't be Null")
            End If

            _TanggungObat = Value
        End Set
    End Property

    Public Property Photo() As SqlString
        Get
            Return _Photo
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                ' Photo can't be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("Photo", "Photo Can't be Null")
            End If

            _Photo = Value
        End Set
    End Property

    ''' <summary>
    ''' Counterpic is kept apart from Counter, and nothing in this class derives one from the other.
    ''' </summary>
    Public Property Counterpic() As SqlDecimal
        Get
            Return _counterpic
        End Get
        Set(ByVal Value As SqlDecimal)
            If Value.IsNull Then
                ' Counterpic can't be a null value, throw an exception here.
                Throw New ArgumentOutOfRangeException("Counterpic", "Counterpic can't be NULL")
            End If

            _counterpic = Value
        End Set
    End Property

End Class
End Namespace
