' Reads and writes rows of one master table through the spfm_MasterZatAktif_* stored procedures.
' The private fields serve both as the parameter values sent and as the values loaded back. A
' caller sets kdZatAktif and the other properties, then calls Insert, Update or Delete. SelectOne
' fills the fields from the row of the current kdZatAktif, and NewZatAktifNumber proposes the next
' code from the last one stored. Insert, Update, Delete, SelectAll and NewZatAktifNumber each open
' the inherited _mainConnection, run one command and close it in Finally, so they run one at a
' time and do not leave it open. Their failures are published through ExceptionManager rather than
' thrown to the caller.
Namespace BussinessRules
Public Class masterzataktif
    Inherits BRInteractionBase


#Region " Class Member Declarations "
    ''' <summary>
    ''' These fields hold the state that Insert and Update send and that SelectOne overwrites. The
    ''' kdZatAktif and nmZatAktif setters refuse Null, while the updater setter accepts it.
    ''' </summary>
    Private _kdZatAktif, _nmZatAktif, _updater As SqlTypes.SqlString
    Private _lupdate As SqlTypes.SqlDateTime
    Private _aktif As SqlTypes.SqlBoolean
#End Region
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        Me.ConnectionString = strConnectionString
    End Sub


#Region " Insert, Update, Delete, and Select Methods "

    ''' <summary>
    ''' Sends all five fields to the insert procedure. The code and name go as non-nullable Char(10)
    ''' and NVarChar(50), while lupdate and updater are declared nullable. Returns True once the
    ''' command runs. If anything throws, the exception is published and the function ends without a
    ''' Return, so the caller gets False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean

        Dim sqlCommand As New SqlClient.SqlCommand
        sqlCommand.CommandText = "spfm_MasterZatAktif_Insert"
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlCommand.Connection = _mainConnection

        Try
            With sqlCommand.Parameters
                ' The value argument carries the field directly, so the empty source column and
                ' the Proposed row version play no part in what is sent.
                .Add(New SqlClient.SqlParameter("@kdZatAktif", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdZatAktif))
                .Add(New SqlClient.SqlParameter("@nmZatAktif", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmZatAktif))
                .Add(New SqlClient.SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _aktif))
                .Add(New SqlClient.SqlParameter("@lupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 0, "", DataRowVersion.Proposed, _lupdate))
                .Add(New SqlClient.SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))

            End With

            ' The connection is opened only after the parameters are built, so a failure while
            ' building them happens before any connection is used, and Finally closes it either
            ' way.
            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            DRAVANIX.Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Sends the same five parameters with the same types and sizes as Insert, so a change to a
    ''' column's type has to be made in both lists. The result follows the same True/False rule.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim sqlCommand As New SqlClient.SqlCommand
        sqlCommand.CommandText = "spfm_MasterZatAktif_Update"

        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlCommand.Connection = _mainConnection


        Try

            With sqlCommand.Parameters
                .Add(New SqlClient.SqlParameter("@kdZatAktif", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdZatAktif))
                .Add(New SqlClient.SqlParameter("@nmZatAktif", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmZatAktif))
                .Add(New SqlClient.SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _aktif))
                .Add(New SqlClient.SqlParameter("@lupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 0, "", DataRowVersion.Proposed, _lupdate))
                .Add(New SqlClient.SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))

            End With


            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            DRAVANIX.Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Only the code is sent, so the row is chosen by kdZatAktif alone and the other fields are
    ''' ignored. The method returns False after publishing any error.
    ''' </summary>
    Public Overrides Function Delete() As Boolean

        Dim sqlCommand As New SqlClient.SqlCommand
        sqlCommand.CommandText = "spfm_MasterZatAktif_Delete"
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlCommand.Connection = _mainConnection


        Try
            sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdZatAktif", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdZatAktif))
            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            DRAVANIX.Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Fills a table named fm_ItemZatAktif with every row the procedure returns. On error the
    ''' exception is published and the function ends without a Return, so callers get Nothing
    ''' instead of an empty table and must check for it.
    ''' </summary>
    Public Overrides Function SelectAll() As System.Data.DataTable
        Dim sqlCommand As New SqlClient.SqlCommand
        sqlCommand.CommandText = "spfm_MasterZatAktif_SelectAll"
        sqlCommand.CommandType = CommandType.StoredProcedure

        Dim _dt As New DataTable("fm_ItemZatAktif")
        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCommand)

        sqlCommand.Connection = _mainConnection
        Try
            _mainConnection.Open()
            sqlDA.Fill(_dt)

            ' Finally still runs after this Return and closes the connection. The filled DataTable
            ' stays usable because it does not depend on the open connection.
            Return _dt

        Catch ex As Exception
            DRAVANIX.Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
            sqlDA.Dispose()
        End Try


    End Function

    ''' <summary>
    ''' Loads the row of the current kdZatAktif into the fields. Returns the table, empty when no
    ''' row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim table As DataTable = ExecuteTable("spfm_MasterZatAktif_SelectOne", New SqlClient.SqlParameter("@kdZatAktif", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdZatAktif))
        ' Each column is copied into its field only when it is not DBNull. A DBNull column leaves
        ' that field with whatever it held before, such as a value the caller set or one from an
        ' earlier load. CStr, CBool and CDate results are converted implicitly to the Sql types of
        ' the fields.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                If Not IsDBNull(.Item("kdZatAktif")) Then _kdZatAktif = CStr(.Item("kdZatAktif"))
                If Not IsDBNull(.Item("nmZatAktif")) Then _nmZatAktif = CStr(.Item("nmZatAktif"))
                If Not IsDBNull(.Item("aktif")) Then _aktif = CBool(.Item("aktif"))
                If Not IsDBNull(.Item("lupdate")) Then _lupdate = CDate(.Item("lupdate"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Reads the stored last number and returns it plus one, padded to five digits by the format
    ''' 0####. For example, a LastNumber of "00041" trims and converts to 41, then becomes 42,
    ''' giving "00042". A blank LastNumber gives "00001", and a result above 99999, such as 100000,
    ''' prints all its digits.
    ''' </summary>
    Public ReadOnly Property NewZatAktifNumber(ByVal nmZatAktif As String) As SqlTypes.SqlString
        Get
            Dim sqlCommand As New SqlClient.SqlCommand
            Dim strLastNumber, strNewNumber As String
            Dim strTemp As New System.Text.StringBuilder

            sqlCommand.CommandText = "spfm_MasterZatAktif_GetLastNumber"

            sqlCommand.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_ItemZatAktif")
            Dim adapter As New SqlClient.SqlDataAdapter(sqlCommand)

            sqlCommand.Connection = _mainConnection
            Try
                _mainConnection.Open()
                adapter.Fill(dt)

                ' When the procedure returns no row, or when an error is published, the getter
                ' ends without a Return and yields the default SqlString value rather than a new
                ' number.
                If dt.Rows.Count > 0 Then
                    ' LastNumber must hold only digits after trimming, because CInt throws on
                    ' anything else. That exception is published like any other failure.
                    strLastNumber = CType(dt.Rows(0)("LastNumber"), String)
                    If Len(Trim(strLastNumber)) > 0 Then
                        strNewNumber = Format(CInt(strLastNumber.Trim) + 1, "0####")
                    Else
                        strNewNumber = Format(1, "0####")
                    End If

                    Return New SqlTypes.SqlString(strNewNumber)
                End If
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                sqlCommand.Dispose()
                adapter.Dispose()
            End Try
        End Get
    End Property
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' The code, name and Aktif setters throw on Null, so Null can't be stored in those fields
    ''' through the properties. This matches the parameters that Insert and Update declare
    ''' non-nullable.
    ''' </summary>
    Public Property kdZatAktif() As SqlTypes.SqlString
        Get
            Return _kdZatAktif
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdZatAktif", "Active substance code can't be NULL")
            Else
                _kdZatAktif = Value
            End If
        End Set
    End Property
    Public Property nmZatAktif() As SqlTypes.SqlString
        Get
            Return _nmZatAktif
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmZatAktif", "Active substance name can't be NULL")
            Else
                _nmZatAktif = Value
            End If
        End Set
    End Property

    Public Property Aktif() As SqlTypes.SqlBoolean
        Get
            Return _aktif
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Aktif", "Aktif can't be NULL")
            Else
                _aktif = Value
            End If
        End Set
    End Property

    Public Property lupdate() As SqlTypes.SqlDateTime
        Get
            Return _lupdate
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            _lupdate = Value
        End Set
    End Property

    Public Property updater() As SqlTypes.SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _updater = Value
        End Set
    End Property

#End Region

End Class
End Namespace
