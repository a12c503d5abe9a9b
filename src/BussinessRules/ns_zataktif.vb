' Two classes wrap SQL Server stored procedures: one for a master list of active substances, and
' one for links between an item and an active substance that can also carry drug-interaction,
' side-effect and measure codes. A caller sets the properties first and then calls a method. Each
' method builds a StoredProcedure command, binds the current field values as input parameters,
' opens the inherited _mainConnection, runs the command and closes the connection in Finally.
' Failures go to ExceptionManager.Publish, and control then reaches the end of the function with
' no Return, so Boolean methods give False and table methods give Nothing. Field values persist
' between calls, so on a zataktifDEM instance the usual order is: set kdItem and kdZatAktif, call
' SelectOne to load the row, change the fields, then call Update or UpdateDEM.
Imports DRAVANIX.Common
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace BussinessRules

    ''' <summary>
    ''' Holds one active-substance master record in four fields and sends them to the
    ''' spfm_MasterZatAktif procedures. The code and name setters refuse Null, but both fields start
    ''' as Null SqlString values and stay Null until they are first assigned.
    ''' </summary>
    Public Class zataktif
        Inherits BRInteractionBase

#Region "Constructor"

        ''' <summary>
        ''' Leaves the connection string to whatever the base class supplies, so it must be set
        ''' before any method here runs against _mainConnection.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal strConnectionString As String)
            ' Stored through the base ConnectionString property. Every method below uses the
            ' inherited _mainConnection rather than building its own connection.
            MyBase.ConnectionString = strConnectionString
        End Sub

#End Region

#Region "Methods: Save tb_Medication"

        ''' <summary>
        ''' Returns True as soon as ExecuteNonQuery completes without throwing. The count of
        ''' affected rows is not checked, so True does not prove that a row was written. On any
        ''' exception the error is published and the function returns False by falling off its end.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_MasterZatAktif_Insert"

            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                With cmdToExecute.Parameters
                    ' The sizes bound what is sent: a longer input value is cut to 5, 35 or 15
                    ' characters. A field that was never assigned is still a Null SqlString or
                    ' SqlDateTime, and the procedure receives it as NULL.
                    .Add(New SqlParameter("@kdZatAktif", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdZatAktif))
                    .Add(New SqlParameter("@nmZatAktif", SqlDbType.VarChar, 35, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _nmZatAktif))
                    .Add(New SqlParameter("@lupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _lupdate))
                    .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _updater))
                End With

                ' The Open call sits inside the Try, so an unreachable server is published and
                ' turned into False instead of escaping to the caller. Finally closes the
                ' connection on every path, which leaves the shared connection closed for the next
                ' method call.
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
        ''' Sends exactly the same four parameters as Insert; only the procedure name differs. Which
        ''' row changes is therefore decided inside the procedure, and kdZatAktif is the only
        ''' key-like value passed.
        ''' </summary>
        Public Overrides Function Update() As Boolean

            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_MasterZatAktif_Update"

            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@kdZatAktif", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdZatAktif))
                    .Add(New SqlParameter("@nmZatAktif", SqlDbType.VarChar, 35, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _nmZatAktif))
                    .Add(New SqlParameter("@lupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _lupdate))
                    .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _updater))
                End With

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
        ''' Sends only kdZatAktif. The function returns True whenever the procedure runs without
        ''' error, including when no row matched the code.
        ''' </summary>
        Public Function DeleteBykdBarang() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_MasterZatAktif_DeleteByKdZatAktif"

            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@kdZatAktif", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdZatAktif))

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
        ''' Takes no parameters and ignores the fields. It returns the filled table, or Nothing
        ''' after a failure has been published.
        ''' </summary>
        Public Overrides Function SelectAll() As System.Data.DataTable

            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_MasterZatAktif_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' The name only labels the returned DataTable. Fill creates the columns from whatever
            ' result set the procedure returns.
            Dim toReturn As DataTable = New DataTable("fm_ItemZatAktif")
            Dim sqlDa As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            cmdToExecute.Connection = _mainConnection

            Try
                _mainConnection.Open()
                ' Fill leaves an already-open connection open, so the explicit Close in Finally is
                ' still needed. The Return inside Try still runs Finally, and disposing the
                ' adapter and command afterwards does not empty the table, which holds its own
                ' rows.
                sqlDa.Fill(toReturn)
                Return toReturn

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                sqlDa.Dispose()

            End Try

        End Function

#End Region

#Region "Properties"

        ''' <summary>
        ''' The default SqlString value is Null, so this field is sent as NULL until the setter has
        ''' been called.
        ''' </summary>
        Private _kdZatAktif As SqlString
        Public Property kdZatAktif() As SqlString
            Get
                Return _kdZatAktif
            End Get
            Set(ByVal Value As SqlString)
                ' For example, assigning SqlString.Null throws ArgumentOutOfRangeException and
                ' leaves the previous value in place. Any non-null string is accepted without a
                ' length check here.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdZatAktif", "Active substance code can't be NULL")
                End If
                _kdZatAktif = Value
            End Set
        End Property

        Private _nmZatAktif As SqlString
        Public Property nmZatAktif() As SqlString
            Get
                Return _nmZatAktif
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("nmZatAktif", "Active Substance name can't be NULL")
                End If
                _nmZatAktif = Value
            End Set
        End Property


        Private _lupdate As SqlDateTime
        Public Property lupdate() As SqlDateTime
            Get
                Return _lupdate
            End Get
            Set(ByVal Value As SqlDateTime)
                _lupdate = Value
            End Set
        End Property


        Private _updater As SqlString
        Public Property updater() As SqlString
            Get
                Return _updater
            End Get
            Set(ByVal Value As SqlString)

                _updater = Value
            End Set
        End Property
#End Region


    End Class

    ''' <summary>
    ''' Represents one link between an item (kdItem, Char 10) and an active substance (kdZatAktif,
    ''' Char 5), with optional interaction, side-effect and measure codes. The kdItem and kdZatAktif
    ''' pair is sent by every write method and by SelectOne.
    ''' </summary>
    Public Class zataktifDEM
        Inherits BRInteractionBase

#Region "Constructor"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets the base ConnectionString that the inherited _mainConnection is used with in every
        ''' method below.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            MyBase.ConnectionString = strConnectionString
        End Sub

#End Region

#Region "Methods: Save tb_Medication"

        ''' <summary>
        ''' Sends only the pair and the two audit fields and leaves out the three codes. InsertDEM
        ''' is the variant that also sends them.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_ItemZatAktifDEM_Insert"

            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))
                    .Add(New SqlParameter("@kdZatAktif", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdZatAktif))
                    .Add(New SqlParameter("@lupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _lupdate))
                    .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _updater))
                End With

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

        Public Function InsertDEM() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_ItemZatAktifDEM_InsertDEM"

            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))
                    .Add(New SqlParameter("@kdZatAktif", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdZatAktif))
                    ' Each of the three codes is Char 10, and their setters accept Null. Any code
                    ' left unset therefore reaches the procedure as NULL rather than being
                    ' rejected on the client.
                    .Add(New SqlParameter("@DrugInt", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdDrugInteraction))
                    .Add(New SqlParameter("@SideEff", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdSideEffect))
                    .Add(New SqlParameter("@Measure", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdMeasureToTake))
                    .Add(New SqlParameter("@lupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _lupdate))
                    .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _updater))
                End With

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
        ''' Sends the item and substance pair with the change time and user; the pair identifies the
        ''' row. Returns False after publishing any failure.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ItemZatAktifDEM_Update"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))
                    .Add(New SqlParameter("@kdZatAktif", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdZatAktif))
                    .Add(New SqlParameter("@lupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _lupdate))
                    .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _updater))
                End With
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
        ''' Mirrors InsertDEM's seven parameters, so the pair plus the three codes reach the update
        ''' procedure together. The plain Update sends the pair and audit fields only.
        ''' </summary>
        Public Function UpdateDEM() As Boolean

            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_ItemZatAktifDEM_UpdateDEM"

            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))
                    .Add(New SqlParameter("@kdZatAktif", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdZatAktif))
                    .Add(New SqlParameter("@DrugInt", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdDrugInteraction))
                    .Add(New SqlParameter("@SideEff", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdSideEffect))
                    .Add(New SqlParameter("@Measure", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdMeasureToTake))
                    .Add(New SqlParameter("@lupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _lupdate))
                    .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _updater))
                End With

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
        ''' The procedure receives both kdItem and kdZatAktif, so deletion is scoped by the item as
        ''' well as by the substance code. The function returns True even if nothing matched.
        ''' </summary>
        Public Function DeleteBykdZatAktif() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_ItemZatAktifDEM_DeleteByKdZatAktif"

            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))
                    .Add(New SqlParameter("@kdZatAktif", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdZatAktif))
                End With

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
        ''' Sends the pair plus the interaction code, so the procedure can narrow the delete to one
        ''' interaction within that item and substance.
        ''' </summary>
        Public Function DeleteByDrugInt() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_ItemZatAktifDEM_DeleteByDrugInt"

            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))
                    .Add(New SqlParameter("@kdZatAktif", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdZatAktif))
                    .Add(New SqlParameter("@DrugInt", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdDrugInteraction))
                End With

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
        ''' Filters by kdItem only, so the result can hold one row for each substance linked to that
        ''' item. It returns Nothing after a published failure.
        ''' </summary>
        Public Function SelectBykdItem() As System.Data.DataTable

            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ItemZatAktifDEM_SelectByKdItem"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim toReturn As DataTable = New DataTable("fm_ItemZatAktifDEM")
            Dim sqlDa As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            cmdToExecute.Connection = _mainConnection

            Try
                ' The parameter is added after the adapter was built, which still works because
                ' the adapter holds this same command object and sends its parameters at Fill.
                cmdToExecute.Parameters.Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem))

                _mainConnection.Open()
                sqlDa.Fill(toReturn)
                Return toReturn

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                sqlDa.Dispose()

            End Try

        End Function

        ''' <summary>
        ''' Ignores every field and passes no parameters. Like SelectBykdItem, it returns Nothing on
        ''' failure.
        ''' </summary>
        Public Overrides Function SelectAll() As System.Data.DataTable

            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ItemZatAktif_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim toReturn As DataTable = New DataTable("fm_ItemZatAktifDEM")
            Dim sqlDa As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            cmdToExecute.Connection = _mainConnection

            Try
                _mainConnection.Open()
                sqlDa.Fill(toReturn)
                Return toReturn

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                sqlDa.Dispose()

            End Try

        End Function

        ''' <summary>
        ''' Loads the row of the current kdItem and kdZatAktif into the fields. Returns the table,
        ''' empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim table As DataTable = ExecuteTable("spfm_ItemZatAktifDEM_SelectOne", _
                New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdItem), _
                New SqlParameter("@kdZatAktif", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _kdZatAktif))
            ' Guards both a failed call (Nothing) and an empty result. Only the first row is read,
            ' and only four columns are copied; the three codes and the name fields keep whatever
            ' values they already had.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' CStr gives a String, which converts implicitly to SqlString. Assigning the
                    ' field directly skips the setter's Null check, which the IsDBNull test
                    ' already covers. A NULL column leaves the old field value in place rather
                    ' than clearing it.
                    If Not IsDBNull(.Item("kdItem")) Then _kdItem = CStr(.Item("kdItem"))
                    If Not IsDBNull(.Item("kdZatAktif")) Then _kdZatAktif = CStr(.Item("kdZatAktif"))
                    ' CDate gives a Date, which converts implicitly to SqlDateTime. A NULL column
                    ' again keeps the earlier value.
                    If Not IsDBNull(.Item("lupdate")) Then _lupdate = CDate(.Item("lupdate"))
                    If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                End With
            End If
            Return table
        End Function

#End Region

#Region "Properties"

        ''' <summary>
        ''' Null until first set. Because the setter rejects Null, a Null here can only mean the
        ''' property has never been assigned.
        ''' </summary>
        Private _kdItem As SqlString
        Public Property kdItem() As SqlString
            Get
                Return _kdItem
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdItem", "Item code can't be NULL")
                End If
                _kdItem = Value
            End Set
        End Property

        ''' <summary>
        ''' Rejects Null the same way as kdItem.
        ''' </summary>
        Private _nmItem As SqlString
        Public Property nmItem() As SqlString
            Get
                Return _nmItem
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("nmItem", "Item name can't be NULL")
                End If
                _nmItem = Value
            End Set
        End Property

        Private _kdZatAktif As SqlString
        Public Property kdZatAktif() As SqlString
            Get
                Return _kdZatAktif
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdZatAktif", "Active substance code can't be NULL")
                End If
                _kdZatAktif = Value
            End Set
        End Property

        ''' <summary>
        ''' Rejects Null like the other name and code properties.
        ''' </summary>
        Private _nmZatAktif As SqlString
        Public Property nmZatAktif() As SqlString
            Get
                Return _nmZatAktif
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("nmZatAktif", "Active substance name code can't be NULL")
                End If
                _nmZatAktif = Value
            End Set
        End Property

        Private _kdDrugInteraction As SqlString
        Public Property kdDrugInteraction() As SqlString
            Get
                Return _kdDrugInteraction
            End Get
            Set(ByVal Value As SqlString)
                _kdDrugInteraction = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts any value including Null.
        ''' </summary>
        Private _DrugInteraction As SqlString
        Public Property DrugInteraction() As SqlString
            Get
                Return _DrugInteraction
            End Get
            Set(ByVal Value As SqlString)
                _DrugInteraction = Value
            End Set
        End Property

        Private _kdSideEffect As SqlString
        Public Property kdSideEffect() As SqlString
            Get
                Return _kdSideEffect
            End Get
            Set(ByVal Value As SqlString)
                _kdSideEffect = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts any value including Null.
        ''' </summary>
        Private _SideEffect As SqlString
        Public Property SideEffect() As SqlString
            Get
                Return _SideEffect
            End Get
            Set(ByVal Value As SqlString)
                _SideEffect = Value
            End Set
        End Property

        Private _kdMeasureToTake As SqlString
        Public Property kdMeasureToTake() As SqlString
            Get
                Return _kdMeasureToTake
            End Get
            Set(ByVal Value As SqlString)
                _kdMeasureToTake = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts any value including Null.
        ''' </summary>
        Private _MeasureToTake As SqlString
        Public Property MeasureToTake() As SqlString
            Get
                Return _MeasureToTake
            End Get
            Set(ByVal Value As SqlString)
                _MeasureToTake = Value
            End Set
        End Property

        ''' <summary>
        ''' Has no Null check. It is sent by Insert, InsertDEM, Update and UpdateDEM, and SelectOne
        ''' overwrites it when the loaded row has a non-null lupdate.
        ''' </summary>
        Private _lupdate As SqlDateTime
        Public Property lupdate() As SqlDateTime
            Get
                Return _lupdate
            End Get
            Set(ByVal Value As SqlDateTime)
                _lupdate = Value
            End Set
        End Property


        Private _updater As SqlString
        Public Property updater() As SqlString
            Get
                Return _updater
            End Get
            Set(ByVal Value As SqlString)

                _updater = Value
            End Set
        End Property
#End Region

    End Class

End Namespace
