' Saves a request as one header row plus one detail row for each row of a DataTable, calling
' stored procedures on a fresh connection inside a single SQL transaction. Insert works out each
' line's price and discount from the item master, an optional supplier-item matrix, the tender
' setting or a supplier-item discount. InsertTemp writes to the temp procedures and takes the
' price straight from the incoming row. Both return a Boolean and leave the generated number in
' NewPONumber and any caught error in Exception, so callers read those properties after the call.
' SelectPermintaanDT and DeletePermintaanDTHD run parameterless procedures on _mainConnection and
' fill a DataTable.
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.SystemFrameWork

Namespace BussinessRules
''' <summary>
''' ConnectionString and _mainConnection are not declared in this class; Insert and InsertTemp use
''' ConnectionString, while the select and delete methods use _mainConnection.
''' </summary>
Public Class SuratPermintaan
    Inherits BRInteractionBase

    ''' <summary>
    ''' Backing field for Kdgudang only; neither insert method reads it.
    ''' </summary>
    Private _kdGudang As SqlTypes.SqlString
    ''' <summary>
    ''' Written only in the Catch blocks of Insert and InsertTemp and never cleared, so after a
    ''' successful call it can still hold an earlier failure; check the Boolean result before
    ''' reading Exception.
    ''' </summary>
    Private _Ex As Exception
    ''' <summary>
    ''' Set before the header procedure runs, so it holds the generated number even when the
    ''' transaction is later rolled back.
    ''' </summary>
    Private _NewPONumber As String

    Public Sub New()
        '
        'default constructor
        '
    End Sub

    ''' <summary>
    ''' Sets the ConnectionString from which Insert and InsertTemp open their own connection; with
    ''' the default constructor the caller must set it before inserting.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        '
        'set connection string
        '
        ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Returns False without touching the database when the table is Nothing or empty, and True
    ''' only after Commit. Every row is filed under one header whose supplier comes from row 0. On
    ''' any exception inside the Try, all writes are rolled back, the error goes to Exception and
    ''' False is returned. The Finally block disposes the caller's table in both cases, so the
    ''' caller must not reuse it afterwards.
    ''' </summary>
    Public Function Insert(ByVal detilRow As DataTable, ByVal tglTrans As DateTime, ByVal updater As String) As Boolean
        If (detilRow Is Nothing) Then Return False
        If (detilRow.Rows.Count = 0) Then Return False
        ' Defaults to False, so every path that does not reach the line after Commit returns
        ' False.
        Dim retVal As Boolean
        '
        'set baru db di parameter
        '
        Dim dbConnection As New SqlConnection(ConnectionString)
        Dim dbCommand As SqlCommand
        Dim adapter As SqlDataAdapter
        Dim pesananStmt2 As New StringBuilder
        Dim pesananStmt As New StringBuilder
        With pesananStmt
            .Append("spfm_RePermintaanPoHD_Insert")
        End With
        With pesananStmt2
            .Append("spfm_RePermintaanPoDT_Insert")
        End With
        '
        'open connection
        '
        Dim dbTransaction As SqlTransaction

        ' Open sits outside the Try, so a connection failure is thrown to the caller and is not
        ' stored in Exception.
        dbConnection.Open()
        Try
            dbTransaction = dbConnection.BeginTransaction
            '
            'insert kpes
            '
            dbCommand = New SqlCommand

            ' The header and every item line are keyed by snopesan, which is built from the
            ' current time. NewPONumber below takes the same value and is only exposed through
            ' the property.
            Dim snopesan As SqlTypes.SqlString = (New pesananHD)(DateTime.Now)
            ' The supplier comes from the "pbf" column of the first row only; a DBNull there makes
            ' CStr throw, which rolls the transaction back.
            Dim skdsupplier As SqlTypes.SqlString = CStr(detilRow.Rows(0)("pbf"))
            Dim skdpesan As SqlTypes.SqlString = Methods.GetSettingParameter("pemesan", HisConfiguration.AppId)
            Dim datglpesan As SqlTypes.SqlDateTime = tglTrans
            Dim scatatan As SqlTypes.SqlString = String.Empty
            Dim oSupplier As New supplier
            oSupplier.KdSupplier = skdsupplier
            Dim dtSupplier As DataTable = oSupplier.SelectOne(DRAVANIXRecStatus.CurrentRecord)
            Dim bppn As SqlTypes.SqlBoolean
            ' An empty supplier code forces the PPN flag off, whatever the supplier lookup
            ' returned; otherwise the flag is read from oSupplier.Ppn.
            If (skdsupplier.Value = String.Empty) Then
                bppn = False
            Else
                bppn = oSupplier.Ppn
            End If
            oSupplier.Dispose() : oSupplier = Nothing
            Dim bposting As SqlTypes.SqlBoolean = 0
            Dim dalupdate1 As SqlTypes.SqlDateTime = DateTime.Now
            Dim supdater As SqlTypes.SqlString = updater
            Dim NewPONumber As SqlTypes.SqlString = snopesan
            ' Stored before any write, so NewPONumber reflects this call even if it fails.
            _NewPONumber = NewPONumber.Value

            With dbCommand
                .CommandText = pesananStmt.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = dbConnection
                .Transaction = dbTransaction
            End With
            With dbCommand.Parameters
                .Add(New SqlParameter("@snopesan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, snopesan))
                .Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, skdsupplier))
                .Add(New SqlParameter("@datglpesan", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, datglpesan))
                .Add(New SqlParameter("@skdpesan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, skdpesan))
                .Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, scatatan))
                .Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, bppn))
                ' The PPN rate comes from HisConfiguration.SetVar_PPn, so every header written in
                ' a run uses the same rate.
                .Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(HisConfiguration.SetVar_PPn)))
                .Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, bposting))
                .Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, dalupdate1))
                .Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, supdater))

            End With
            ' The header goes in first, inside the same transaction, so that the detail rows
            ' written below under snopesan follow it.
            dbCommand.ExecuteNonQuery()
            ' This is the same DataTable object, not a copy, because assigning a reference type
            ' copies only the reference.
            Dim detilRowCopy As DataTable = detilRow
            For i As Integer = 0 To detilRowCopy.Rows.Count - 1
                ' A new command for each row keeps the parameter collection fresh; adding the same
                ' parameter names to one command would pile up duplicates.
                Dim dbCommand2 As New SqlCommand

                With dbCommand2
                    .CommandText = pesananStmt2.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = dbConnection
                    .Transaction = dbTransaction
                End With

                Dim nominta As SqlTypes.SqlString = CStr(detilRowCopy.Rows(i)("nominta"))
                Dim kdbarang As SqlTypes.SqlString = CStr(detilRowCopy.Rows(i)("kdbarang"))
                Dim ssatuan As SqlTypes.SqlString = CStr(detilRowCopy.Rows(i)("satuan"))
                Dim ffaktor As SqlDouble = CDbl(detilRowCopy.Rows(i)("faktor"))
                Dim obarang As New inventoryItem
                obarang.KdBarang = kdbarang
                Dim dtbarang As DataTable = obarang.SelectOne(DRAVANIXRecStatus.CurrentRecord)
                Dim curharga As SqlTypes.SqlMoney
                ' Price rule: if the row's unit, trimmed, matches the item's Satuankc regardless
                ' of case, the base price Hargadsr is used as is; otherwise it is multiplied by
                ' the row's faktor. For example, Hargadsr 1500 with a non-matching unit and faktor
                ' 10 gives curharga 15000.
                If LCase(ssatuan.Value.Trim) = LCase(obarang.Satuankc.Value) Then
                    curharga = obarang.Hargadsr
                Else
                    curharga = New SqlTypes.SqlMoney(obarang.Hargadsr.Value * CDbl(detilRowCopy.Rows(i)("faktor")))
                End If
                Dim fdiskonpc As SqlTypes.SqlDouble
                Dim fqtypesan As SqlTypes.SqlDouble = CDbl(detilRowCopy.Rows(i)("qtyproses"))
                Dim scatatan2 As SqlTypes.SqlString = String.Empty
                Dim setv As New Common.SetVar
                ' When the "IsHargaFromMatriks" setting under "FM_" is true, a matrix row keyed by
                ' item, unit and supplier supplies both price and discount, overriding the price
                ' worked out above.
                Dim valueMatriks As Boolean = setv.GetValue("IsHargaFromMatriks", "FM_")
                If valueMatriks Then
                    Dim omatriks As New MatriksSupplierItem
                    With omatriks
                        .KdBarang = kdbarang.Value.Trim
                        .SatuanAlt = ssatuan.Value.Trim
                        .KdSupplier = skdsupplier.Value.Trim
                        If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            curharga = omatriks.Harga
                            fdiskonpc = omatriks.Diskon
                        Else
                            ' With no matrix row, control jumps into the Else branch, so the
                            ' discount is chosen as if the matrix setting were off, and curharga
                            ' keeps the unit-based price.
                            GoTo NoMatriks
                        End If
                    End With
                Else
NoMatriks:
                    ' Discount order: an item whose tender value matches the "fldtender" setting
                    ' takes discTender; otherwise a supplier-item discount row wins; failing that,
                    ' the item's own Discount is used.
                    If Trim(obarang.tender.Value) = Methods.GetSettingParameter("fldtender", HisConfiguration.AppId) Then
                        fdiskonpc = obarang.discTender.Value
                    Else
                        Dim discSupp As New diskonSupplier
                        discSupp.KdSupplier = skdsupplier
                        discSupp.KdBarang = kdbarang
                        If discSupp.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            fdiskonpc = discSupp.Diskon.Value
                        Else
                            fdiskonpc = obarang.Discount.Value
                        End If
                    End If
                End If
                ' The item object is released only after both price and discount have been read
                ' from it.
                obarang.Dispose() : obarang = Nothing
                ' Every detail line is sent with the bonus flag off.
                Dim bbonus As SqlTypes.SqlBoolean = 0
                Dim isposting As SqlTypes.SqlBoolean = 0

                With dbCommand2.Parameters
                    .Add(New SqlParameter("@snopesan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, snopesan))
                    .Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdbarang))
                    .Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ssatuan))
                    .Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, ffaktor))
                    .Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curharga))
                    .Add(New SqlParameter("@fqtypesan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, fqtypesan))
                    .Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, scatatan2))
                    .Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, fdiskonpc))
                    ' Each detail line repeats the header's PPN flag rather than taking a value of
                    ' its own.
                    .Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, bppn))
                    .Add(New SqlParameter("@bbonus", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, bbonus))
                    .Add(New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, nominta))
                End With
                ' If any row's procedure fails, the Catch rolls back the header and every earlier
                ' row together.
                dbCommand2.ExecuteNonQuery()
            Next
            dbTransaction.Commit()
            retVal = True
        Catch ex As Exception
            ' The rollback undoes the header and any detail rows written before the failure.
            dbTransaction.Rollback()
            _Ex = ex
        Finally
            ' Runs on success and on failure alike, disposing the table that was passed in.
            If (detilRow Is Nothing = False) Then detilRow.Dispose()
            detilRow = Nothing

            If (dbConnection Is Nothing = False) Then
                If (dbConnection.State = ConnectionState.Open) Then dbConnection.Close()
                dbConnection.Dispose()
                dbConnection = Nothing
            End If
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Follows the same header-then-details flow, validation and transaction rules as Insert, but
    ''' calls the temp procedures. Each row supplies its own price in "harga", and there is no unit
    ''' conversion or matrix lookup.
    ''' </summary>
    Public Function InsertTemp(ByVal detilRow As DataTable, ByVal tglTrans As DateTime, ByVal updater As String) As Boolean
        If (detilRow Is Nothing) Then Return False
        If (detilRow.Rows.Count = 0) Then Return False
        Dim retVal As Boolean
        ' Declared outside the loop and reset at the start of each row, so one row's discount
        ' cannot carry over into the next.
        Dim fdiskonpc As SqlDouble
        '
        'set baru db di parameter
        '
        Dim dbConnection As New SqlConnection(ConnectionString)
        Dim dbCommand As SqlCommand
        Dim adapter As SqlDataAdapter
        Dim pesananStmt2 As New StringBuilder
        Dim pesananStmt As New StringBuilder
        With pesananStmt
            .Append("spfm_TempRePermintaanPoHD_Insert")
        End With
        With pesananStmt2
            .Append("spfm_TempRePermintaanPoDT_Insert")
        End With
        '
        'open connection
        '
        Dim dbTransaction As SqlTransaction

        dbConnection.Open()
        Try
            dbTransaction = dbConnection.BeginTransaction
            '
            'insert kpes
            '
            dbCommand = New SqlCommand

            Dim snopesan As SqlTypes.SqlString = (New pesananHD)(DateTime.Now)
            ' As in Insert, the supplier for the whole request comes from row 0's "pbf" column.
            Dim skdsupplier As SqlTypes.SqlString = CStr(detilRow.Rows(0)("pbf"))
            Dim skdpesan As SqlTypes.SqlString = Methods.GetSettingParameter("pemesan", HisConfiguration.AppId)
            Dim datglpesan As SqlTypes.SqlDateTime = tglTrans
            Dim scatatan As SqlTypes.SqlString = String.Empty
            Dim oSupplier As New supplier
            oSupplier.KdSupplier = skdsupplier
            Dim dtSupplier As DataTable = oSupplier.SelectOne(DRAVANIXRecStatus.CurrentRecord)
            Dim bppn As SqlTypes.SqlBoolean
            If (skdsupplier.Value = String.Empty) Then
                bppn = False
            Else
                bppn = oSupplier.Ppn
            End If
            oSupplier.Dispose() : oSupplier = Nothing
            Dim bposting As SqlTypes.SqlBoolean = 0
            Dim dalupdate1 As SqlTypes.SqlDateTime = DateTime.Now
            Dim supdater As SqlTypes.SqlString = updater
            Dim NewPONumber As SqlTypes.SqlString = snopesan
            ' Overwrites any number left by an earlier Insert or InsertTemp on this object.
            _NewPONumber = NewPONumber.Value

            With dbCommand
                .CommandText = pesananStmt.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = dbConnection
                .Transaction = dbTransaction
            End With
            With dbCommand.Parameters
                .Add(New SqlParameter("@snopesan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, snopesan))
                .Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, skdsupplier))
                .Add(New SqlParameter("@datglpesan", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, datglpesan))
                .Add(New SqlParameter("@skdpesan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, skdpesan))
                .Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, scatatan))
                .Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, bppn))
                .Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(HisConfiguration.SetVar_PPn)))
                .Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, bposting))
                .Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, dalupdate1))
                .Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, supdater))

            End With
            dbCommand.ExecuteNonQuery()
            Dim detilRowCopy As DataTable = detilRow
            For i As Integer = 0 To detilRowCopy.Rows.Count - 1
                Dim dbCommand2 As New SqlCommand

                With dbCommand2
                    .CommandText = pesananStmt2.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = dbConnection
                    .Transaction = dbTransaction
                End With

                Dim nominta As SqlTypes.SqlString = CStr(detilRowCopy.Rows(i)("nominta"))
                Dim kdbarang As SqlTypes.SqlString = CStr(detilRowCopy.Rows(i)("kdbarang"))
                Dim ssatuan As SqlTypes.SqlString = CStr(detilRowCopy.Rows(i)("satuan"))
                Dim ffaktor As SqlDouble = CDbl(detilRowCopy.Rows(i)("faktor"))
                ' The price is taken from the row as given; faktor is only passed through and does
                ' not scale it here.
                Dim curharga As New SqlTypes.SqlMoney(CDbl(detilRowCopy.Rows(i)("harga")))
                Dim fqtypesan As SqlTypes.SqlDouble = CDbl(detilRowCopy.Rows(i)("qtyproses"))
                Dim scatatan2 As SqlTypes.SqlString = String.Empty
                ' Stays SqlDouble.Null when the item is not found, so the procedure receives a
                ' database NULL discount for that line.
                fdiskonpc = SqlDouble.Null
                Dim obarang As New inventoryItem
                obarang.KdBarang = kdbarang
                ' Uses the same discount order as Insert's non-matrix path, but only when the item
                ' lookup returns a row.
                If obarang.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    If Trim(obarang.tender.Value) = Methods.GetSettingParameter("fldtender", HisConfiguration.AppId) Then
                        fdiskonpc = obarang.discTender.Value
                    Else
                        Dim discSupp As New diskonSupplier
                        discSupp.KdSupplier = skdsupplier
                        discSupp.KdBarang = kdbarang
                        If discSupp.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            fdiskonpc = discSupp.Diskon.Value
                        Else
                            fdiskonpc = obarang.Discount.Value
                        End If
                    End If
                End If
                Dim bbonus As SqlTypes.SqlBoolean = 0
                Dim isposting As SqlTypes.SqlBoolean = 0

                With dbCommand2.Parameters
                    .Add(New SqlParameter("@snopesan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, snopesan))
                    .Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdbarang))
                    .Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ssatuan))
                    .Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, ffaktor))
                    .Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curharga))
                    .Add(New SqlParameter("@fqtypesan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, fqtypesan))
                    .Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, scatatan2))
                    .Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, fdiskonpc))
                    .Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, bppn))
                    .Add(New SqlParameter("@bbonus", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, bbonus))
                    .Add(New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, nominta))
                End With
                dbCommand2.ExecuteNonQuery()
            Next
            ' Commit happens only after every detail row has been inserted; until then nothing is
            ' visible to other connections as committed.
            dbTransaction.Commit()
            retVal = True
        Catch ex As Exception
            dbTransaction.Rollback()
            _Ex = ex
        Finally
            If (detilRow Is Nothing = False) Then detilRow.Dispose()
            detilRow = Nothing

            If (dbConnection Is Nothing = False) Then
                If (dbConnection.State = ConnectionState.Open) Then dbConnection.Close()
                dbConnection.Dispose()
                dbConnection = Nothing
            End If
        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' Returns the filled table named "fm_hdpesanTemp". If opening or filling fails, the exception
    ''' is published and the function returns Nothing, because the result is assigned only after
    ''' Fill succeeds.
    ''' </summary>
    Public Function SelectPermintaanDT() As DataTable

        Dim dbCommand As New SqlCommand
        With dbCommand
            .CommandText = "spfm_selectPermintaanDT"
            .CommandType = CommandType.StoredProcedure
        End With

        Dim retval As New DataTable("fm_hdpesanTemp")

        Dim adapter As New SqlDataAdapter(dbCommand)
        dbCommand.Connection = _mainConnection

        Try
            ' The shared connection is opened and closed on each call, so it must be closed when
            ' this method starts, or Open will throw into the Catch.
            _mainConnection.Open()
            adapter.Fill(retval)
            SelectPermintaanDT = retval
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            dbCommand.Dispose()
            adapter.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Runs "spfm_DeletePermintaanDT" with no parameters and returns whatever rows it selects, in a
    ''' table also named "fm_hdpesanTemp". Failures are published and the function returns Nothing.
    ''' </summary>
    Public Function DeletePermintaanDTHD() As DataTable

        Dim dbCommand As New SqlCommand
        With dbCommand
            .CommandText = "spfm_DeletePermintaanDT"
            .CommandType = CommandType.StoredProcedure
        End With

        Dim retval As New DataTable("fm_hdpesanTemp")

        Dim adapter As New SqlDataAdapter(dbCommand)
        dbCommand.Connection = _mainConnection

        Try
            _mainConnection.Open()
            adapter.Fill(retval)
            DeletePermintaanDTHD = retval
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Closing in Finally returns the shared connection to its closed state for the next
            ' caller, even after a failure.
            _mainConnection.Close()
            dbCommand.Dispose()
            adapter.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Holds the number from the most recent Insert or InsertTemp that got past number generation,
    ''' even if that call later returned False; before any such call it is Nothing.
    ''' </summary>
    Public ReadOnly Property NewPONumber() As String
        Get
            Return _NewPONumber
        End Get
    End Property

    ''' <summary>
    ''' The last exception caught by an insert; pair it with a False return, since success does not
    ''' clear it.
    ''' </summary>
    Public ReadOnly Property Exception() As Exception
        Get
            Return _Ex
        End Get
    End Property

    ''' <summary>
    ''' A stored value with no effect on any method in this class.
    ''' </summary>
    Public Property Kdgudang() As SqlTypes.SqlString
        Get
            Return _kdGudang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdGudang = Value
        End Set
    End Property
End Class
End Namespace
