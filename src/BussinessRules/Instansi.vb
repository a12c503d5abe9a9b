#Region ".Net base class namespace importing"

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

#End Region

#Region "DRAVANIX namespace importing"

Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork


#End Region


Namespace BussinessRules
	''' <summary>
	''' One instance holds one partner institution record. Properties fill the fields, Insert,
	''' Update and Delete send them through the sprs_instansi procedures, and the Select methods
	''' return DataTables. No method lets an exception escape: each publishes it and returns False
	''' or Nothing. All methods share _mainConnection, and a second Open on an already open
	''' connection throws, so one instance must not run two of these methods at once.
	''' </summary>
	Public Class Instansi    
        Inherits BRInteractionBase

#Region " Class Member Declarations "

        ''' <summary>
        ''' Fields start at their Null default, not as empty strings, False or zero. The checked
        ''' setters refuse Null, but a field that is never assigned still goes to the procedures as
        ''' SQL NULL. Insert and Update send every one of them, so the caller must set each value
        ''' the procedure needs before calling.
        ''' </summary>
        Private _kdinstansi, _nminstansi, _kdtipe, _kdofficer, _contactperson, _nohpcperson, _almtinstansi, _notelp, _nofax As SqlTypes.SqlString
        Private _jatahkls As SqlTypes.SqlBoolean
        ''' <summary>
        ''' These two dates have two roles. For Insert, Update and SelectOne they are the record's
        ''' own start and end. For SelectForGridHI and SelectForGridListHI they are the report
        ''' period, so a value loaded by SelectOne also becomes the period for those reports unless
        ''' the caller sets it again.
        ''' </summary>
        Private _tglmulai, _tglakhir As SqlTypes.SqlDateTime
        ''' <summary>
        ''' The four strings have different send limits. _keterangan goes as VarChar 50, _kdaccount
        ''' as VarChar 20, _ringkasan as Char 300 and _nokontrak as Char 20. A longer value stays
        ''' whole in memory and is cut only when a command is built.
        ''' </summary>
        Private _keterangan, _kdaccount, _ringkasan, _nokontrak As SqlTypes.SqlString
        ''' <summary>
        ''' Each of the three admin flags is set and sent on its own. Setting one changes neither of
        ''' the other two, nor the admin amounts declared just below.
        ''' </summary>
        Private _isBiayaAdm, _isAdmGlobal, _isAdmPersen As SqlTypes.SqlBoolean
        ''' <summary>
        ''' SqlDouble has no room for NaN or infinity, so this field only ever holds a finite number
        ''' or Null.
        ''' </summary>
        Private _persenadm As SqlTypes.SqlDouble
        ''' <summary>
        ''' SqlMoney keeps four decimal places and the same range as SQL Server money, which makes
        ''' it match the Money parameter that Insert and Update declare for it.
        ''' </summary>
        Private _amountadm As SqlTypes.SqlMoney
        Private _aktif As SqlTypes.SqlBoolean
        ''' <summary>
        ''' The four markup values are stored and sent exactly as assigned. No code here scales them
        ''' or checks their range.
        ''' </summary>
        Private _markuprj, _markupri, _markuprd, _markupbbs As SqlTypes.SqlDouble
        ''' <summary>
        ''' _kdpos goes out as Char 10. _kelurahan and _kecamatan go out as Char 30, and so does
        ''' _dati2 on the next line. A longer value is cut to that size only when sent.
        ''' </summary>
        Private _kdpos, _kelurahan, _kecamatan As SqlTypes.SqlString
        Private _dati2 As SqlTypes.SqlString
        Private _afterDisc, _jaminobat, _jaminselisih As SqlTypes.SqlBoolean
        ''' <summary>
        ''' The discount amount and the discount percentage on the next line are kept apart. No code
        ''' in this class clears one when the other is set.
        ''' </summary>
        Private _amountdisc As SqlTypes.SqlMoney
        Private _persendisc As SqlTypes.SqlDouble
        ''' <summary>
        ''' The second contact and address travel as Char 30 and Char 50. The second address is
        ''' therefore much shorter than the VarChar 255 allowed for the first.
        ''' </summary>
        Private _contactperson2, _almtinstansi2 As SqlTypes.SqlString
        Private _discall As SqlTypes.SqlBoolean
        Private _jmdiscobat As SqlTypes.SqlDouble
        Private _tipetr As SqlTypes.SqlString
        Private _kontrakRI, _blacklist, _jaminobatrj, _jaminobatrd As SqlTypes.SqlBoolean
        Private _jmdiscobatrj, _jmdiscobatrd As SqlTypes.SqlDouble
        ''' <summary>
        ''' Together with _kontrakRI on the line above, these make six contract flags. Each is sent
        ''' as its own Bit parameter.
        ''' </summary>
        Private _kontrakRJ, _kontrakRD, _kontrakMCU, _kontrakBersalin, _kontrakGigi As SqlTypes.SqlBoolean
        Private _kdjntarif As SqlTypes.SqlString
        ''' <summary>
        ''' SelectOne loads the update time and user from the row. After a load, they hold the
        ''' stored values until the caller replaces them.
        ''' </summary>
        Private _tglupdate As SqlTypes.SqlDateTime
        Private _usrupdate As SqlTypes.SqlString
        ''' <summary>
        ''' The three minimum-bill amounts are independent Money values. Each one is Null until it
        ''' is assigned or loaded.
        ''' </summary>
        Private _tagihanminrj, _tagihanminri, _tagihanminrd As SqlTypes.SqlMoney
        Private _jaminRI, _jaminRJ, _jaminRd As SqlTypes.SqlBoolean
        ''' <summary>
        ''' The three markup codes are sent as VarChar 15. A code longer than 15 characters is held
        ''' whole here and cut when sent.
        ''' </summary>
        Private _kdmarkupRI, _kdmarkupRJ, _kdmarkupRD As SqlTypes.SqlString
        ''#instansi for markup
        Private _isMarkupInstRI As SqlTypes.SqlBoolean
        Private _isMarkupInstRJ As SqlTypes.SqlBoolean
        Private _isMarkupInstRD As SqlTypes.SqlBoolean
        Private _isMarkupInstMD As SqlTypes.SqlBoolean
        Private _isMarkupInstMCU As SqlTypes.SqlBoolean
        Private _isMarkupInstFM As SqlTypes.SqlBoolean
        Private _isMarkupInstLG As SqlTypes.SqlBoolean
        ''value markup Instansi
        Private _MarkupInstRI As SqlTypes.SqlDouble
        Private _MarkupInstRJ As SqlTypes.SqlDouble
        Private _MarkupInstRD As SqlTypes.SqlDouble
        Private _MarkupInstMD As SqlTypes.SqlDouble
        Private _MarkupInstMCU As SqlTypes.SqlDouble
        Private _MarkupInstFM As SqlTypes.SqlDouble
        Private _MarkupInstLG As SqlTypes.SqlDouble
        Private _kdsupplier As SqlTypes.SqlString
#End Region

#Region " Class Constructor "

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Only this constructor sets ConnectionString here. The parameterless one leaves it to
        ''' BRInteractionBase.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            MyBase.New()
            ' ConnectionString is assigned after MyBase.New has run, so this value replaces any
            ' value left during base construction.
            ConnectionString = strConnectionString
        End Sub

#End Region

#Region " Class Method Declarations "

        ''' <summary>
        ''' Sends the whole record to sprs_instansi_Insert as one parameter per field. Insert and
        ''' Update build the same list, so a column added to one must be added to the other with the
        ''' same name, type and size.
        ''' </summary>
        Public Overrides Function Insert() As Boolean

            ' Each call builds a fresh command, so parameters never pile up from an earlier call.
            ' The shared connection is the only state carried between calls.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            'Call SP yang telah dibuat 
            cmdToExecute.CommandText = "dbo.[sprs_instansi_Insert]"

            'Set tipe commandnya, stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            'Set koneksi yang digunakan
            cmdToExecute.Connection = _mainConnection

            ' The Try already covers the parameter-building steps. If building a parameter throws,
            ' that exception is published as well, Insert returns False, and the Finally still
            ' closes the connection and disposes the command.
            Try
                With cmdToExecute.Parameters

                    ' The ten-argument constructor takes name, type, size, direction, nullable
                    ' flag, precision, scale, source column, row version and value. Source column
                    ' and row version only matter when a DataAdapter builds commands from a
                    ' DataTable, so here only name, type, size and value count. The False nullable
                    ' flag does not stop a Null value from being sent. With a stored procedure the
                    ' parameters are matched by name, so each name must match the procedure's own
                    ' and the order of the Add calls does not matter.
                    .Add(New SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdinstansi))
                    ' @snminstansi is VarChar 255, so a 300-character name reaches the procedure
                    ' as its first 255 characters.
                    .Add(New SqlParameter("@snminstansi", SqlDbType.VarChar, 255, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nminstansi))
                    ' @skdtipe and @skdofficer below are both Char 10. A 12-character code reaches
                    ' the procedure as its first 10 characters.
                    .Add(New SqlParameter("@skdtipe", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdtipe))
                    .Add(New SqlParameter("@skdofficer", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdofficer))
                    ' For string types the size is the most characters sent, and a longer value is
                    ' cut to that length. For example, a 35-character contact name reaches the
                    ' procedure as its first 30.
                    .Add(New SqlParameter("@scontactperson", SqlDbType.VarChar, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _contactperson))
                    ' @snohpcperson is Char 15, so a 16-character number loses its last character
                    ' before the procedure sees it.
                    .Add(New SqlParameter("@snohpcperson", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nohpcperson))
                    ' The main address can take up to 255 characters, while the second address
                    ' sent as @salmtinstansi2 stops at 50. For example, the same 60-character text
                    ' would be kept whole here but cut to 50 there.
                    .Add(New SqlParameter("@salmtinstansi", SqlDbType.VarChar, 255, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _almtinstansi))
                    .Add(New SqlParameter("@snotelp", SqlDbType.VarChar, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _notelp))
                    .Add(New SqlParameter("@snofax", SqlDbType.VarChar, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nofax))
                    ' A Bit parameter takes the SqlBoolean as it is, so a Null one goes as NULL,
                    ' not as 0.
                    .Add(New SqlParameter("@bjatahkls", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jatahkls))
                    ' Precision 23 and scale 3 describe SQL Server datetime, which keeps time in
                    ' steps of about 3.33 ms. For example, a time ending in .001 seconds is stored
                    ' as .000.
                    .Add(New SqlParameter("@datglmulai", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglmulai))
                    ' No code here checks that @datglakhir is later than @datglmulai. The two
                    ' dates are passed to the procedure in whatever order the caller set them.
                    .Add(New SqlParameter("@datglakhir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglakhir))
                    ' @sketerangan is VarChar 50, so a 60-character note arrives as its first 50
                    ' characters.
                    .Add(New SqlParameter("@sketerangan", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _keterangan))
                    ' @skdaccount is VarChar 20 and @snokontrak below is Char 20, so both cut
                    ' anything past 20 characters. For example, a 25-character contract number
                    ' arrives as its first 20.
                    .Add(New SqlParameter("@skdaccount", SqlDbType.VarChar, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdaccount))
                    ' At Char 300, @sringkasan is the largest string parameter in this list. A
                    ' 350-character summary arrives as its first 300 characters.
                    .Add(New SqlParameter("@sringkasan", SqlDbType.Char, 300, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ringkasan))
                    .Add(New SqlParameter("@snokontrak", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokontrak))
                    ' No code checks these three flags against each other or against @fpersenadm
                    ' and @curamountadm. Whatever combination the caller set is sent as it stands.
                    .Add(New SqlParameter("@bIsBiayaAdm", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _isBiayaAdm))
                    .Add(New SqlParameter("@bIsAdmGlobal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _isAdmGlobal))
                    .Add(New SqlParameter("@bIsAdmPersen", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _isAdmPersen))
                    ' Precision and scale carry no meaning for Float. The value is sent as an
                    ' 8-byte double whatever 38 and 0 say.
                    .Add(New SqlParameter("@fpersenadm", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _persenadm))
                    ' Money with scale 4 keeps four decimal places. For example, 12500.5 is sent
                    ' as 12500.5000.
                    .Add(New SqlParameter("@curamountadm", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _amountadm))
                    .Add(New SqlParameter("@baktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _aktif))
                    ' No range check is applied to the markup values. A negative or very large
                    ' markup reaches the procedure exactly as the caller set it.
                    .Add(New SqlParameter("@fmarkuprj", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _markuprj))
                    .Add(New SqlParameter("@fmarkupri", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _markupri))
                    .Add(New SqlParameter("@fmarkuprd", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _markuprd))
                    .Add(New SqlParameter("@fmarkupBbs", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _markupbbs))
                    .Add(New SqlParameter("@skdpos", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdpos))
                    ' Each region name is Char 30, so a 32-character name arrives as its first 30
                    ' characters.
                    .Add(New SqlParameter("@skelurahan", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kelurahan))
                    .Add(New SqlParameter("@skecamatan", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kecamatan))
                    .Add(New SqlParameter("@sdati2", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _dati2))
                    .Add(New SqlParameter("@bAfterDisc", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _afterDisc))
                    .Add(New SqlParameter("@bjaminobat", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminobat))
                    .Add(New SqlParameter("@bjaminselisih", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminselisih))
                    ' The discount amount and percentage are sent side by side. The code does not
                    ' require either one to be Null or zero when the other has a value.
                    .Add(New SqlParameter("@curamountdisc", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _amountdisc))
                    .Add(New SqlParameter("@fpersendisc", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _persendisc))
                    ' @scontactperson is VarChar 30 and @scontactperson2 is Char 30. Both keep at
                    ' most 30 characters.
                    .Add(New SqlParameter("@scontactperson2", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _contactperson2))
                    .Add(New SqlParameter("@salmtinstansi2", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _almtinstansi2))

                    .Add(New SqlParameter("@bdiscall", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _discall))
                    ' @fjmdiscobat and its RJ and RD counterparts further down are three separate
                    ' Float values. Setting one of them leaves the other two as they were.
                    .Add(New SqlParameter("@fjmdiscobat", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jmdiscobat))

                    ' Tipetr is sent as Char 5, so a longer code is cut to its first 5 characters.
                    .Add(New SqlParameter("@stipetr", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tipetr))
                    ' @bkontrakRI is one of six contract flags. The others, for RJ, RD, MCU,
                    ' Bersalin and Gigi, are added further down.
                    .Add(New SqlParameter("@bkontrakRI", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakRI))
                    ' @bblacklist is sent like any other flag. No code in this class reads it to
                    ' refuse or change the call.
                    .Add(New SqlParameter("@bblacklist", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _blacklist))
                    .Add(New SqlParameter("@bjaminobatrj", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminobatrj))
                    ' Visual Basic names are not case-sensitive, so _jaminobatRd here is the
                    ' _jaminobatrd field declared above.
                    .Add(New SqlParameter("@bjaminobatrd", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminobatRd))

                    .Add(New SqlParameter("@fjmdiscobatrj", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jmdiscobatrj))
                    .Add(New SqlParameter("@fjmdiscobatrd", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jmdiscobatrd))
                    .Add(New SqlParameter("@bkontrakRJ", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakRJ))
                    .Add(New SqlParameter("@bkontrakRD", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakRD))
                    .Add(New SqlParameter("@bkontrakMCU", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakMCU))
                    .Add(New SqlParameter("@bkontrakBersalin", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakBersalin))

                    ' @skdjntarif is Char 10, so a Kdjntarif value longer than 10 characters keeps
                    ' only its first 10.
                    .Add(New SqlParameter("@skdjntarif", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdjntarif))
                    ' The update time and user go in as the caller set them. This class never
                    ' fills them itself.
                    .Add(New SqlParameter("@datglupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglupdate))
                    ' @susrupdate is VarChar 15, so a 20-character user name reaches the procedure
                    ' as its first 15 characters.
                    .Add(New SqlParameter("@susrupdate", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _usrupdate))
                    ' The three minimum-bill amounts are independent Money values. The code does
                    ' not relate them to @curamountadm or @curamountdisc, and an unset one goes as
                    ' NULL even when the other two are set.
                    .Add(New SqlParameter("@curtagihanminrj", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _tagihanminrj))
                    .Add(New SqlParameter("@curtagihanminri", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _tagihanminri))
                    .Add(New SqlParameter("@curtagihanminrd", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _tagihanminrd))
                    .Add(New SqlParameter("@bkontrakGigi", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakGigi))

                    .Add(New SqlParameter("@bJaminRI", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminRI))
                    .Add(New SqlParameter("@bJaminRJ", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminRJ))
                    ' _jaminRd is the field declared as _jaminRd. The JaminRD property reads and
                    ' writes the same field.
                    .Add(New SqlParameter("@bJaminRD", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminRd))
                    ' The three markup codes go as VarChar 15, so a 16-character code loses its
                    ' last character.
                    .Add(New SqlParameter("@skdmarkupRI", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdmarkupRI))
                    .Add(New SqlParameter("@skdmarkupRJ", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdmarkupRJ))
                    .Add(New SqlParameter("@skdmarkupRD", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdmarkupRD))
                End With

                ' Opening after the parameter list is built keeps the connection open only for the
                ' call itself.
                _mainConnection.Open()
                ' ExecuteNonQuery waits until the procedure finishes or the command timeout runs
                ' out. A timeout, or an error raised inside the procedure, arrives as an exception
                ' and ends in the Catch below.
                cmdToExecute.ExecuteNonQuery()
                ' Insert stays False unless this line is reached. The exception is published and
                ' not rethrown, so False is the only sign of failure a caller gets. The row count
                ' from ExecuteNonQuery is dropped, so True only means the procedure raised no
                ' error, not that a row was written.
                Insert = True
            Catch ex As Exception
                'bila ada eror, dikirim ke ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                'tutup koneksi
                _mainConnection.Close()
                ' The Close above also runs when Open failed. Closing a connection that is not
                ' open raises no error, so this path ends without a second exception.
                cmdToExecute.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Sends the same parameter set as Insert, to sprs_instansi_Update. A field left unset goes
        ''' as NULL here too, so an Update from a fresh instance that only has Kdinstansi set sends
        ''' NULL for every other column.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            ' The command is set up exactly as in Insert; only the procedure name differs. Keep
            ' the two parameter lists matched one for one.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            'Call SP yang telah dibuat 
            cmdToExecute.CommandText = "dbo.[sprs_instansi_Update]"

            'Set tipe commandnya, stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            'Set koneksi yang digunakan
            cmdToExecute.Connection = _mainConnection

            Try
                With cmdToExecute.Parameters

                    ' @skdinstansi uses the same Char 10 definition as in Delete and SelectOne. A
                    ' code loaded by SelectOne is therefore sent back in the same form it was read
                    ' with.
                    .Add(New SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdinstansi))
                    .Add(New SqlParameter("@snminstansi", SqlDbType.VarChar, 255, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nminstansi))
                    .Add(New SqlParameter("@skdtipe", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdtipe))
                    .Add(New SqlParameter("@skdofficer", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdofficer))
                    .Add(New SqlParameter("@scontactperson", SqlDbType.VarChar, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _contactperson))
                    .Add(New SqlParameter("@snohpcperson", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nohpcperson))
                    .Add(New SqlParameter("@salmtinstansi", SqlDbType.VarChar, 255, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _almtinstansi))
                    .Add(New SqlParameter("@snotelp", SqlDbType.VarChar, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _notelp))
                    .Add(New SqlParameter("@snofax", SqlDbType.VarChar, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nofax))
                    .Add(New SqlParameter("@bjatahkls", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jatahkls))
                    ' After SelectOne, both dates hold the stored values. An Update that leaves
                    ' Tglmulai and Tglakhir alone sends them back unchanged, while on a fresh
                    ' instance they go as NULL.
                    .Add(New SqlParameter("@datglmulai", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglmulai))
                    .Add(New SqlParameter("@datglakhir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglakhir))
                    .Add(New SqlParameter("@sketerangan", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _keterangan))
                    .Add(New SqlParameter("@skdaccount", SqlDbType.VarChar, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdaccount))
                    .Add(New SqlParameter("@sringkasan", SqlDbType.Char, 300, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ringkasan))
                    .Add(New SqlParameter("@snokontrak", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokontrak))
                    .Add(New SqlParameter("@bIsBiayaAdm", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _isBiayaAdm))
                    .Add(New SqlParameter("@bIsAdmGlobal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _isAdmGlobal))
                    .Add(New SqlParameter("@bIsAdmPersen", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _isAdmPersen))
                    .Add(New SqlParameter("@fpersenadm", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _persenadm))
                    .Add(New SqlParameter("@curamountadm", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _amountadm))
                    .Add(New SqlParameter("@baktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _aktif))
                    .Add(New SqlParameter("@fmarkuprj", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _markuprj))
                    .Add(New SqlParameter("@fmarkupri", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _markupri))
                    .Add(New SqlParameter("@fmarkuprd", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _markuprd))
                    .Add(New SqlParameter("@fmarkupBbs", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _markupbbs))
                    .Add(New SqlParameter("@skdpos", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdpos))
                    .Add(New SqlParameter("@skelurahan", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kelurahan))
                    .Add(New SqlParameter("@skecamatan", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kecamatan))
                    .Add(New SqlParameter("@sdati2", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _dati2))
                    .Add(New SqlParameter("@bAfterDisc", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _afterDisc))
                    .Add(New SqlParameter("@bjaminobat", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminobat))
                    .Add(New SqlParameter("@bjaminselisih", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminselisih))
                    .Add(New SqlParameter("@curamountdisc", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _amountdisc))
                    .Add(New SqlParameter("@fpersendisc", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _persendisc))
                    .Add(New SqlParameter("@scontactperson2", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _contactperson2))
                    ' The second address is cut to 50 characters here as in Insert. Loading a
                    ' longer value and updating without change therefore sends only its first 50
                    ' characters.
                    .Add(New SqlParameter("@salmtinstansi2", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _almtinstansi2))

                    .Add(New SqlParameter("@bdiscall", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _discall))
                    .Add(New SqlParameter("@fjmdiscobat", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jmdiscobat))

                    .Add(New SqlParameter("@stipetr", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tipetr))
                    .Add(New SqlParameter("@bkontrakRI", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakRI))
                    .Add(New SqlParameter("@bblacklist", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _blacklist))
                    .Add(New SqlParameter("@bjaminobatrj", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminobatrj))
                    .Add(New SqlParameter("@bjaminobatrd", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminobatRd))
                    .Add(New SqlParameter("@fjmdiscobatrj", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jmdiscobatrj))
                    .Add(New SqlParameter("@fjmdiscobatrd", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jmdiscobatrd))
                    .Add(New SqlParameter("@bkontrakRJ", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakRJ))
                    .Add(New SqlParameter("@bkontrakRD", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakRD))
                    .Add(New SqlParameter("@bkontrakMCU", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakMCU))
                    .Add(New SqlParameter("@bkontrakBersalin", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakBersalin))
                    .Add(New SqlParameter("@skdjntarif", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdjntarif))
                    ' SelectOne loads tglupdate and usrupdate from the row. An Update that skips
                    ' setting them sends back the previous time and user, so set both before
                    ' calling if the row should record this change.
                    .Add(New SqlParameter("@datglupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglupdate))
                    .Add(New SqlParameter("@susrupdate", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _usrupdate))
                    .Add(New SqlParameter("@curtagihanminrj", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _tagihanminrj))
                    .Add(New SqlParameter("@curtagihanminri", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _tagihanminri))
                    .Add(New SqlParameter("@curtagihanminrd", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _tagihanminrd))
                    .Add(New SqlParameter("@bkontrakGigi", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kontrakGigi))

                    .Add(New SqlParameter("@bJaminRI", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminRI))
                    .Add(New SqlParameter("@bJaminRJ", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminRJ))
                    .Add(New SqlParameter("@bJaminRD", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jaminRd))
                    .Add(New SqlParameter("@skdmarkupRI", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdmarkupRI))
                    .Add(New SqlParameter("@skdmarkupRJ", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdmarkupRJ))
                    .Add(New SqlParameter("@skdmarkupRD", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdmarkupRD))
                End With

                ' Open can fail, for example when the shared connection is already open from
                ' another call on this instance. In that case the Catch publishes the error,
                ' Update returns False, and the Finally closes the connection anyway.
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                ' Update stays False unless this line is reached, and the exception is swallowed
                ' after publishing. The affected-row count is dropped, so True is returned even
                ' when the procedure matched no row.
                Update = True
            Catch ex As Exception
                'bila ada eror, dikirim ke ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                'tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Only Kdinstansi is read. Every other field may stay unset.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            ' The command is built fresh, as in Insert and Update, but only one parameter is
            ' added, so a Delete needs nothing but the code.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            'Call SP yang telah dibuat 
            cmdToExecute.CommandText = "dbo.[sprs_instansi_Delete]"

            'Set tipe commandnya, stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            'Set koneksi yang digunakan
            cmdToExecute.Connection = _mainConnection

            Try
                ' The code is sent as Char 10, the same definition Insert and Update use, so the
                ' same value matches in all three.
                cmdToExecute.Parameters.Add(New SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdinstansi))

                _mainConnection.Open()
                ' With Kdinstansi never set, @skdinstansi goes as NULL. The result still depends
                ' only on whether the procedure raises an error: True when it does not, False when
                ' it does.
                cmdToExecute.ExecuteNonQuery()
                ' Delete stays False only when an error was raised. The row count is not checked,
                ' so a code with no matching row still returns True.
                Delete = True
            Catch ex As Exception
                'bila ada eror, dikirim ke ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                'tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing when the call fails and an empty table when the procedure returns no
        ''' rows. Callers must tell these apart.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            ' The adapter built below keeps a reference to this command object. Setting Connection
            ' after the adapter exists therefore still applies when Fill runs, and Fill(DataTable)
            ' reads only the first result set the procedure returns.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            'Call SP yang telah dibuat 
            cmdToExecute.CommandText = "dbo.[sprs_instansi_SelectAll]"

            'Set tipe commandnya, stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            'Buat Dataset kosong
            Dim dtbResult As DataTable = New DataTable("instansi")

            'Buat SQLDataAdapter, isi dengan SqlCommand diatas
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            'Set koneksi yang digunakan
            cmdToExecute.Connection = _mainConnection

            ' Fill leaves an already open connection open, so the explicit Open pairs with the
            ' Close in the Finally block.
            Try
                'Buka Koneksi
                _mainConnection.Open()

                'Isi dataset
                adapter.Fill(dtbResult)

                'Tampung dataset tadi pada fungsi
                SelectAll = dtbResult
            Catch ex As Exception
                'bila ada eror, dikirim ke ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                'tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
                ' Disposing the adapter does not touch the table it filled, so the returned
                ' DataTable stays usable.
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current Kdinstansi into the fields. Returns the table, empty when
        ''' no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Only the procedure name and a single Char 10 parameter are passed to ExecuteTable,
            ' so this method opens no connection of its own. Everything below depends on the table
            ' it returns, or on Nothing.
            Dim table As DataTable = ExecuteTable("dbo.[sprs_instansi_SelectOne]", New SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdinstansi))
            ' AndAlso skips Rows.Count when table is Nothing. After a failed call every field
            ' keeps its previous value and Nothing is returned.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                ' Only the first row is copied. If the procedure returns several rows for one
                ' code, the rest stay in the returned table but never reach the fields.
                With table.Rows(0)
                    ' A NULL column is skipped rather than copied as Null, so the field keeps its
                    ' earlier value. For example, if one code was loaded with a name and then a
                    ' second code with a NULL name is loaded, the first name stays in _nminstansi.
                    ' Each name read here must be a result column, because DataRow.Item throws
                    ' ArgumentException for a name it cannot find.
                    If Not IsDBNull(.Item("kdinstansi")) Then _kdinstansi = CStr(.Item("kdinstansi"))
                    If Not IsDBNull(.Item("nminstansi")) Then _nminstansi = CStr(.Item("nminstansi"))
                    If Not IsDBNull(.Item("kdtipe")) Then _kdtipe = CStr(.Item("kdtipe"))
                    If Not IsDBNull(.Item("kdofficer")) Then _kdofficer = CStr(.Item("kdofficer"))
                    If Not IsDBNull(.Item("contactperson")) Then _contactperson = CStr(.Item("contactperson"))
                    If Not IsDBNull(.Item("nohpcperson")) Then _nohpcperson = CStr(.Item("nohpcperson"))
                    If Not IsDBNull(.Item("almtinstansi")) Then _almtinstansi = CStr(.Item("almtinstansi"))
                    If Not IsDBNull(.Item("notelp")) Then _notelp = CStr(.Item("notelp"))
                    If Not IsDBNull(.Item("nofax")) Then _nofax = CStr(.Item("nofax"))
                    ' CBool turns the bit value into a Boolean, which then widens to SqlBoolean on
                    ' assignment. These assignments go straight to the fields and skip the
                    ' property setters.
                    If Not IsDBNull(.Item("jatahkls")) Then _jatahkls = CBool(.Item("jatahkls"))
                    ' CDate gives a Date, which widens to SqlDateTime. A value that came from a
                    ' SQL Server datetime column fits SqlDateTime's range, so the conversion does
                    ' not overflow.
                    If Not IsDBNull(.Item("tglmulai")) Then _tglmulai = CDate(.Item("tglmulai"))
                    If Not IsDBNull(.Item("tglakhir")) Then _tglakhir = CDate(.Item("tglakhir"))
                    If Not IsDBNull(.Item("keterangan")) Then _keterangan = CStr(.Item("keterangan"))
                    If Not IsDBNull(.Item("kdaccount")) Then _kdaccount = CStr(.Item("kdaccount"))
                    If Not IsDBNull(.Item("ringkasan")) Then _ringkasan = CStr(.Item("ringkasan"))
                    If Not IsDBNull(.Item("nokontrak")) Then _nokontrak = CStr(.Item("nokontrak"))
                    If Not IsDBNull(.Item("IsBiayaAdm")) Then _isBiayaAdm = CBool(.Item("IsBiayaAdm"))
                    If Not IsDBNull(.Item("IsAdmGlobal")) Then _isAdmGlobal = CBool(.Item("IsAdmGlobal"))
                    If Not IsDBNull(.Item("IsAdmPersen")) Then _isAdmPersen = CBool(.Item("IsAdmPersen"))
                    ' CDbl accepts any numeric column type, and the resulting Double widens to
                    ' SqlDouble.
                    If Not IsDBNull(.Item("persenadm")) Then _persenadm = CDbl(.Item("persenadm"))
                    ' The Decimal from CDec widens to SqlMoney, whose range matches SQL Server
                    ' money, so a money column converts without overflow.
                    If Not IsDBNull(.Item("amountadm")) Then _amountadm = CDec(.Item("amountadm"))
                    If Not IsDBNull(.Item("aktif")) Then _aktif = CBool(.Item("aktif"))
                    If Not IsDBNull(.Item("markuprj")) Then _markuprj = CDbl(.Item("markuprj"))
                    If Not IsDBNull(.Item("markupri")) Then _markupri = CDbl(.Item("markupri"))
                    If Not IsDBNull(.Item("markuprd")) Then _markuprd = CDbl(.Item("markuprd"))
                    ' The column is looked up as markupBbs. If the result names it with different
                    ' casing, DataRow lookup falls back to a case-insensitive match, as long as no
                    ' two columns differ only by case.
                    If Not IsDBNull(.Item("markupBbs")) Then _markupbbs = CDbl(.Item("markupBbs"))
                    If Not IsDBNull(.Item("kdpos")) Then _kdpos = CStr(.Item("kdpos"))
                    If Not IsDBNull(.Item("kelurahan")) Then _kelurahan = CStr(.Item("kelurahan"))
                    If Not IsDBNull(.Item("kecamatan")) Then _kecamatan = CStr(.Item("kecamatan"))
                    If Not IsDBNull(.Item("dati2")) Then _dati2 = CStr(.Item("dati2"))
                    If Not IsDBNull(.Item("AfterDisc")) Then _afterDisc = CBool(.Item("AfterDisc"))
                    If Not IsDBNull(.Item("jaminobat")) Then _jaminobat = CBool(.Item("jaminobat"))
                    If Not IsDBNull(.Item("jaminselisih")) Then _jaminselisih = CBool(.Item("jaminselisih"))
                    If Not IsDBNull(.Item("amountdisc")) Then _amountdisc = CDec(.Item("amountdisc"))
                    If Not IsDBNull(.Item("persendisc")) Then _persendisc = CDbl(.Item("persendisc"))
                    If Not IsDBNull(.Item("contactperson2")) Then _contactperson2 = CStr(.Item("contactperson2"))
                    If Not IsDBNull(.Item("almtinstansi2")) Then _almtinstansi2 = CStr(.Item("almtinstansi2"))
                    If Not IsDBNull(.Item("discall")) Then _discall = CBool(.Item("discall"))
                    If Not IsDBNull(.Item("jmdiscobat")) Then _jmdiscobat = CDbl(.Item("jmdiscobat"))
                    ' The stored value is copied whole. If it is longer than 5 characters, a later
                    ' Insert or Update sends only the first 5.
                    If Not IsDBNull(.Item("tipetr")) Then _tipetr = CStr(.Item("tipetr"))
                    If Not IsDBNull(.Item("kontrakRI")) Then _kontrakRI = CBool(.Item("kontrakRI"))
                    If Not IsDBNull(.Item("blacklist")) Then _blacklist = CBool(.Item("blacklist"))
                    If Not IsDBNull(.Item("jaminobatrj")) Then _jaminobatrj = CBool(.Item("jaminobatrj"))
                    If Not IsDBNull(.Item("jaminobatrd")) Then _jaminobatrd = CBool(.Item("jaminobatrd"))
                    If Not IsDBNull(.Item("jmdiscobatrj")) Then _jmdiscobatrj = CDbl(.Item("jmdiscobatrj"))
                    If Not IsDBNull(.Item("jmdiscobatrd")) Then _jmdiscobatrd = CDbl(.Item("jmdiscobatrd"))
                    If Not IsDBNull(.Item("kontrakRJ")) Then _kontrakRJ = CBool(.Item("kontrakRJ"))
                    If Not IsDBNull(.Item("kontrakRD")) Then _kontrakRD = CBool(.Item("kontrakRD"))
                    If Not IsDBNull(.Item("kontrakMCU")) Then _kontrakMCU = CBool(.Item("kontrakMCU"))
                    If Not IsDBNull(.Item("kontrakBersalin")) Then _kontrakBersalin = CBool(.Item("kontrakBersalin"))
                    If Not IsDBNull(.Item("kdjntarif")) Then _kdjntarif = CStr(.Item("kdjntarif"))
                    If Not IsDBNull(.Item("tglupdate")) Then _tglupdate = CDate(.Item("tglupdate"))
                    If Not IsDBNull(.Item("usrupdate")) Then _usrupdate = CStr(.Item("usrupdate"))
                    If Not IsDBNull(.Item("tagihanminrj")) Then _tagihanminrj = CDec(.Item("tagihanminrj"))
                    If Not IsDBNull(.Item("tagihanminri")) Then _tagihanminri = CDec(.Item("tagihanminri"))
                    If Not IsDBNull(.Item("tagihanminrd")) Then _tagihanminrd = CDec(.Item("tagihanminrd"))
                    If Not IsDBNull(.Item("kontrakGigi")) Then _kontrakGigi = CBool(.Item("kontrakGigi"))
                    If Not IsDBNull(.Item("JaminRI")) Then _jaminRI = CBool(.Item("JaminRI"))
                    If Not IsDBNull(.Item("JaminRJ")) Then _jaminRJ = CBool(.Item("JaminRJ"))
                    If Not IsDBNull(.Item("JaminRD")) Then _jaminRd = CBool(.Item("JaminRD"))
                    If Not IsDBNull(.Item("kdmarkupRI")) Then _kdmarkupRI = CStr(.Item("kdmarkupRI"))
                    If Not IsDBNull(.Item("kdmarkupRJ")) Then _kdmarkupRJ = CStr(.Item("kdmarkupRJ"))
                    ' This is the last column read. The markup-institution fields and _kdsupplier
                    ' are not assigned here, so they keep whatever they held before the load.
                    If Not IsDBNull(.Item("kdmarkupRD")) Then _kdmarkupRD = CStr(.Item("kdmarkupRD"))
                End With
            End If
            ' The returned table is the same one the fields were copied from. Callers can read
            ' columns these fields do not cover directly from it.
            Return table
        End Function

        ''' <summary>
        ''' Lists debt totals through spfm_Instansi_HutangTotal for the period Tglmulai to Tglakhir.
        ''' Both must be set first, or NULL is sent for the missing bound. Returns Nothing on
        ''' failure.
        ''' </summary>
        Public Function SelectForGridHI() As DataTable
            ' Tglmulai and Tglakhir serve as both the record's dates and this report's period.
            ' After a SelectOne they hold the loaded record dates until the caller sets the
            ' period.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            'Call SP yang telah dibuat 
            cmdToExecute.CommandText = "spfm_Instansi_HutangTotal"

            'Set tipe commandnya, stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            'Buat Dataset kosong
            Dim dtbResult As DataTable = New DataTable("instansi")

            'Buat SQLDataAdapter, isi dengan SqlCommand diatas
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            'Set koneksi yang digunakan
            cmdToExecute.Connection = _mainConnection

            Try

                With cmdToExecute.Parameters
                    ' Precision and scale 0 here, against 23 and 3 in Insert, make no difference
                    ' for a DateTime value.
                    .Add(New SqlParameter("@tgawal", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tglmulai))
                    ' No code checks that @tgawal comes before @tgakhir. A reversed period is
                    ' passed as it is, and what it returns depends on the procedure.
                    .Add(New SqlParameter("@tgakhir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tglakhir))
                End With

                'Buka Koneksi
                _mainConnection.Open()

                'Isi dataset
                adapter.Fill(dtbResult)

                'Tampung dataset tadi pada fungsi
                SelectForGridHI = dtbResult
            Catch ex As Exception
                'bila ada eror, dikirim ke ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                'tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Lists debt details through spfm_Instansi_ListDtHutang for the period Tglmulai to
        ''' Tglakhir and the code in KdSupplier. Any of the three left unset goes as NULL. Returns
        ''' Nothing on failure.
        ''' </summary>
        Public Function SelectForGridListHI() As DataTable
            ' This method reads the same two period fields as SelectForGridHI. Called one after
            ' the other without changing Tglmulai or Tglakhir, both reports cover the same period.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            'Call SP yang telah dibuat 
            cmdToExecute.CommandText = "spfm_Instansi_ListDtHutang"

            'Set tipe commandnya, stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            'Buat Dataset kosong
            Dim dtbResult As DataTable = New DataTable("instansi")

            'Buat SQLDataAdapter, isi dengan SqlCommand diatas
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            'Set koneksi yang digunakan
            cmdToExecute.Connection = _mainConnection

            Try

                With cmdToExecute.Parameters
                    ' Here the names are @tgawal and @tgakhir, not the @datglmulai and @datglakhir
                    ' used by Insert. Each name must match this procedure's own parameter.
                    .Add(New SqlParameter("@tgawal", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tglmulai))
                    .Add(New SqlParameter("@tgakhir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _tglakhir))
                    ' KdSupplier is read only by this method. Insert and Update do not send it.
                    .Add(New SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdsupplier))
                End With


                'Buka Koneksi
                _mainConnection.Open()

                'Isi dataset
                adapter.Fill(dtbResult)

                'Tampung dataset tadi pada fungsi
                SelectForGridListHI = dtbResult
            Catch ex As Exception
                'bila ada eror, dikirim ke ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                'tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Looks institutions up through spfm_Instansi_SelectforInstansi by the value in
        ''' Nminstansi. Returns Nothing on failure.
        ''' </summary>
        Public Function SelectForInstansi() As DataTable
            ' Only _nminstansi is read here, and SelectOne also overwrites that field. A search
            ' run after a SelectOne uses the loaded name unless Nminstansi is set again.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            'Call SP yang telah dibuat 
            cmdToExecute.CommandText = "spfm_Instansi_SelectforInstansi"

            'Set tipe commandnya, stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            'Buat Dataset kosong
            Dim dtbResult As DataTable = New DataTable("instansi")

            'Buat SQLDataAdapter, isi dengan SqlCommand diatas
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            'Set koneksi yang digunakan
            cmdToExecute.Connection = _mainConnection

            Try

                With cmdToExecute.Parameters
                    ' The name is sent as Char 40, while Insert and Update send it as VarChar 255.
                    ' A name longer than 40 characters is cut to its first 40 before the procedure
                    ' sees it.
                    .Add(New SqlParameter("@nminstansi", SqlDbType.Char, 40, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nminstansi))
                End With


                'Buka Koneksi
                _mainConnection.Open()

                'Isi dataset
                adapter.Fill(dtbResult)

                'Tampung dataset tadi pada fungsi
                SelectForInstansi = dtbResult
            Catch ex As Exception
                'bila ada eror, dikirim ke ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                'tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Takes no parameters, so the result does not depend on any field of this instance.
        ''' Returns Nothing on failure.
        ''' </summary>
        Public Function SelectForSearchList() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand

            'Call SP yang telah dibuat 
            cmdToExecute.CommandText = "spfm_Instansi_SelectForSearchList"

            'Set tipe commandnya, stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            'Buat Dataset kosong
            Dim dtbResult As DataTable = New DataTable("instansi")

            'Buat SQLDataAdapter, isi dengan SqlCommand diatas
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            'Set koneksi yang digunakan
            cmdToExecute.Connection = _mainConnection

            ' There are no parameters to build, so the Try begins directly with Open.
            Try
                'Buka Koneksi
                _mainConnection.Open()

                'Isi dataset
                adapter.Fill(dtbResult)

                'Tampung dataset tadi pada fungsi
                SelectForSearchList = dtbResult
            Catch ex As Exception
                'bila ada eror, dikirim ke ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                'tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Runs sprs_stdreportdt_SelectIsInstansiRS for the code in Kdinstansi. The returned table
        ''' is named after the procedure, not "instansi" as in the other Select methods.
        ''' </summary>
        Public Function SelectIsInstansiRS() As DataTable
            ' Unlike SelectOne, this method copies nothing into the fields; it only returns the
            ' result. The parameter is named @KdInstansi, which must match this procedure's own
            ' parameter, not the @skdinstansi used elsewhere.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            'Call SP yang telah dibuat 
            cmdToExecute.CommandText = "sprs_stdreportdt_SelectIsInstansiRS"

            'Set tipe commandnya, stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            'Buat Dataset kosong
            Dim dtbResult As DataTable = New DataTable("sprs_stdreportdt_SelectIsInstansiRS")

            'Buat SQLDataAdapter, isi dengan SqlCommand diatas
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            'Set koneksi yang digunakan
            cmdToExecute.Connection = _mainConnection

            ' The parameter added below declares no type or size. SqlClient infers them from the
            ' boxed SqlString, unlike the Char 10 used for this code elsewhere. The cast to Object
            ' binds the call to the Add overload that takes a value.
            Try
                'Add parameter
                cmdToExecute.Parameters.Add("@KdInstansi", CType(_kdinstansi, Object))

                'Buka Koneksi
                _mainConnection.Open()

                'Isi dataset
                adapter.Fill(dtbResult)

                'Tampung dataset tadi pada fungsi
                SelectIsInstansiRS = dtbResult
            Catch ex As Exception
                'bila ada eror, dikirim ke ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                'tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function
#End Region

#Region "Property Declarations"
        ''' <summary>
        ''' Each checked setter throws ArgumentOutOfRangeException on Null and leaves the field as
        ''' it was. Once a field has a value, it cannot be put back to Null through its property.
        ''' </summary>
        Public Property Kdinstansi() As SqlTypes.SqlString
            Get
                ' The getter returns the field as it is, Null included. A caller that reads .Value
                ' on an unset code gets SqlNullValueException.
                Return Me._kdinstansi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdinstansi", "Kdinstansi can't be NULL")
                Else
                    Me._kdinstansi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nminstansi is also the search key for SelectForInstansi, where only its first 40
        ''' characters are sent.
        ''' </summary>
        Public Property Nminstansi() As SqlTypes.SqlString
            Get
                Return Me._nminstansi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nminstansi", "Nminstansi can't be NULL")
                Else
                    Me._nminstansi = Value
                End If
            End Set
        End Property

        Public Property Kdtipe() As SqlTypes.SqlString
            Get
                Return Me._kdtipe
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdtipe", "Kdtipe can't be NULL")
                Else
                    Me._kdtipe = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter does not check length. A Kdofficer of 12 characters is stored whole and
        ''' reaches the procedures as its first 10.
        ''' </summary>
        Public Property Kdofficer() As SqlTypes.SqlString
            Get
                Return Me._kdofficer
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdofficer", "Kdofficer can't be NULL")
                Else
                    Me._kdofficer = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' A contact name longer than 30 characters is accepted here and is cut only when Insert or
        ''' Update sends it.
        ''' </summary>
        Public Property Contactperson() As SqlTypes.SqlString
            Get
                Return Me._contactperson
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Contactperson", "Contactperson can't be NULL")
                Else
                    Me._contactperson = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter checks neither format nor length. A 20-character value is stored whole and
        ''' cut to 15 only when sent.
        ''' </summary>
        Public Property Nohpcperson() As SqlTypes.SqlString
            Get
                Return Me._nohpcperson
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nohpcperson", "Nohpcperson can't be NULL")
                Else
                    Me._nohpcperson = Value
                End If
            End Set
        End Property

        Public Property Almtinstansi() As SqlTypes.SqlString
            Get
                Return Me._almtinstansi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Almtinstansi", "Almtinstansi can't be NULL")
                Else
                    Me._almtinstansi = Value
                End If
            End Set
        End Property

        Public Property Notelp() As SqlTypes.SqlString
            Get
                Return Me._notelp
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Notelp", "Notelp can't be NULL")
                Else
                    Me._notelp = Value
                End If
            End Set
        End Property

        Public Property Nofax() As SqlTypes.SqlString
            Get
                Return Me._nofax
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nofax", "Nofax can't be NULL")
                Else
                    Me._nofax = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' While the field is still Null, reading .Value on the returned SqlBoolean throws
        ''' SqlNullValueException, and IsTrue and IsFalse both return False.
        ''' </summary>
        Public Property Jatahkls() As SqlTypes.SqlBoolean
            Get
                Return Me._jatahkls
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jatahkls", "Jatahkls can't be NULL")
                Else
                    Me._jatahkls = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' A Date below SqlDateTime's minimum, such as Date.MinValue, fails during the implicit
        ''' conversion to SqlDateTime, before this setter is even reached.
        ''' </summary>
        Public Property Tglmulai() As SqlTypes.SqlDateTime
            Get
                Return Me._tglmulai
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglmulai", "Tglmulai can't be NULL")
                Else
                    Me._tglmulai = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' No code compares this value with Tglmulai, so an end earlier than the start is accepted
        ''' and sent.
        ''' </summary>
        Public Property Tglakhir() As SqlTypes.SqlDateTime
            Get
                Return Me._tglakhir
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglakhir", "Tglakhir can't be NULL")
                Else
                    Me._tglakhir = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' A note over 50 characters is accepted here and is cut to 50 only when Insert or Update
        ''' sends it.
        ''' </summary>
        Public Property Keterangan() As SqlTypes.SqlString
            Get
                Return Me._keterangan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
                Else
                    Me._keterangan = Value
                End If
            End Set
        End Property

        Public Property Kdaccount() As SqlTypes.SqlString
            Get
                Return Me._kdaccount
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdaccount", "Kdaccount can't be NULL")
                Else
                    Me._kdaccount = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The summary can be longer than 300 characters in memory. Only the first 300 are sent.
        ''' </summary>
        Public Property Ringkasan() As SqlTypes.SqlString
            Get
                Return Me._ringkasan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Ringkasan", "Ringkasan can't be NULL")
                Else
                    Me._ringkasan = Value
                End If
            End Set
        End Property
        Public Property Nokontrak() As SqlTypes.SqlString
            Get
                Return Me._nokontrak
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nokontrak", "Nokontrak can't be NULL")
                Else
                    Me._nokontrak = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Each of the three admin flags has its own setter, and none of them changes another flag
        ''' or the admin amounts.
        ''' </summary>
        Public Property IsBiayaAdm() As SqlTypes.SqlBoolean
            Get
                Return Me._isBiayaAdm
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("IsBiayaAdm", "IsBiayaAdm can't be NULL")
                Else
                    Me._isBiayaAdm = Value
                End If
            End Set
        End Property

        Public Property IsAdmGlobal() As SqlTypes.SqlBoolean
            Get
                Return Me._isAdmGlobal
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("IsAdmGlobal", "IsAdmGlobal can't be NULL")
                Else
                    Me._isAdmGlobal = Value
                End If
            End Set
        End Property

        Public Property IsAdmPersen() As SqlTypes.SqlBoolean
            Get
                Return Me._isAdmPersen
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("IsAdmPersen", "IsAdmPersen can't be NULL")
                Else
                    Me._isAdmPersen = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SqlDouble cannot hold NaN or infinity. Converting Double.NaN to SqlDouble throws
        ''' OverflowException before this setter is reached.
        ''' </summary>
        Public Property Persenadm() As SqlTypes.SqlDouble
            Get
                Return Me._persenadm
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Persenadm", "Persenadm can't be NULL")
                Else
                    Me._persenadm = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' A Decimal outside SqlMoney's range throws OverflowException during conversion, before
        ''' this setter runs.
        ''' </summary>
        Public Property Amountadm() As SqlTypes.SqlMoney
            Get
                Return Me._amountadm
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Amountadm", "Amountadm can't be NULL")
                Else
                    Me._amountadm = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Aktif and Blacklist are separate flags, and setting one does not change the other, so
        ''' any combination of the two can be sent.
        ''' </summary>
        Public Property Aktif() As SqlTypes.SqlBoolean
            Get
                Return Me._aktif
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Aktif", "Aktif can't be NULL")
                Else
                    Me._aktif = Value
                End If
            End Set
        End Property

        Public Property Markuprj() As SqlTypes.SqlDouble
            Get
                Return Me._markuprj
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Markuprj", "Markuprj can't be NULL")
                Else
                    Me._markuprj = Value
                End If
            End Set
        End Property
        Public Property Markupri() As SqlTypes.SqlDouble
            Get
                Return Me._markupri
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Markupri", "Markupri can't be NULL")
                Else
                    Me._markupri = Value
                End If
            End Set
        End Property
        Public Property Markuprd() As SqlTypes.SqlDouble
            Get
                Return Me._markuprd
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Markuprd", "Markuprd can't be NULL")
                Else
                    Me._markuprd = Value
                End If
            End Set
        End Property

        Public Property MarkupBbs() As SqlTypes.SqlDouble
            Get
                Return Me._markupbbs
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("MarkupBbs", "MarkupBbs can't be NULL")
                Else
                    Me._markupbbs = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter does not check length. A Kdpos value longer than 10 characters keeps only its
        ''' first 10 when sent.
        ''' </summary>
        Public Property Kdpos() As SqlTypes.SqlString
            Get
                Return Me._kdpos
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdpos", "Kdpos can't be NULL")
                Else
                    Me._kdpos = Value
                End If
            End Set
        End Property

        Public Property Kelurahan() As SqlTypes.SqlString
            Get
                Return Me._kelurahan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kelurahan", "Kelurahan can't be NULL")
                Else
                    Me._kelurahan = Value
                End If
            End Set
        End Property

        Public Property Kecamatan() As SqlTypes.SqlString
            Get
                Return Me._kecamatan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kecamatan", "Kecamatan can't be NULL")
                Else
                    Me._kecamatan = Value
                End If
            End Set
        End Property

        Public Property Dati2() As SqlTypes.SqlString
            Get
                Return Me._dati2
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Dati2", "Dati2 can't be NULL")
                Else
                    Me._dati2 = Value
                End If
            End Set
        End Property


        Public Property AfterDisc() As SqlTypes.SqlBoolean
            Get
                Return Me._afterDisc
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("AfterDisc", "AfterDisc can't be NULL")
                Else
                    Me._afterDisc = Value
                End If
            End Set
        End Property
        Public Property Jaminobat() As SqlTypes.SqlBoolean
            Get
                Return Me._jaminobat
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jaminobat", "Jaminobat can't be NULL")
                Else
                    Me._jaminobat = Value
                End If
            End Set
        End Property
        Public Property Jaminselisih() As SqlTypes.SqlBoolean
            Get
                Return Me._jaminselisih
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jaminselisih", "Jaminselisih can't be NULL")
                Else
                    Me._jaminselisih = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Amountdisc and Persendisc below are assigned on their own. Neither setter clears or
        ''' checks the other.
        ''' </summary>
        Public Property Amountdisc() As SqlTypes.SqlMoney
            Get
                Return Me._amountdisc
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Amountdisc", "Amountdisc can't be NULL")
                Else
                    Me._amountdisc = Value
                End If
            End Set
        End Property

        Public Property Persendisc() As SqlTypes.SqlDouble
            Get
                Return Me._persendisc
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Persendisc", "Persendisc can't be NULL")
                Else
                    Me._persendisc = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Contactperson2 is sent as Char 30, the same 30-character limit as Contactperson, and
        ''' SelectOne loads it from contactperson2.
        ''' </summary>
        Public Property Contactperson2() As SqlTypes.SqlString
            Get
                Return Me._contactperson2
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Contactperson2", "Contactperson2 can't be NULL")
                Else
                    Me._contactperson2 = Value
                End If
            End Set
        End Property

        Public Property Almtinstansi2() As SqlTypes.SqlString
            Get
                Return Me._almtinstansi2
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Almtinstansi2", "Almtinstansi2 can't be NULL")
                Else
                    Me._almtinstansi2 = Value
                End If
            End Set
        End Property

        Public Property Discall() As SqlTypes.SqlBoolean
            Get
                Return Me._discall
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Discall", "Discall can't be NULL")
                Else
                    Me._discall = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Jmdiscobat, Jmdiscobatrj and Jmdiscobatrd are three separate fields. Assigning one
        ''' leaves the other two unchanged.
        ''' </summary>
        Public Property Jmdiscobat() As SqlTypes.SqlDouble
            Get
                Return Me._jmdiscobat
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jmdiscobat", "Jmdiscobat can't be NULL")
                Else
                    Me._jmdiscobat = Value
                End If
            End Set
        End Property

        Public Property Tipetr() As SqlTypes.SqlString
            Get
                Return Me._tipetr
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tipetr", "Tipetr can't be NULL")
                Else
                    Me._tipetr = Value
                End If
            End Set
        End Property

        Public Property KontrakRI() As SqlTypes.SqlBoolean
            Get
                Return Me._kontrakRI
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KontrakRI", "KontrakRI can't be NULL")
                Else
                    Me._kontrakRI = Value
                End If
            End Set
        End Property
        Public Property KontrakRD() As SqlTypes.SqlBoolean
            Get
                Return Me._kontrakRD
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KontrakRd", "KontrakRd can't be NULL")
                Else
                    Me._kontrakRD = Value
                End If
            End Set
        End Property

        Public Property KontrakGigi() As SqlTypes.SqlBoolean
            Get
                Return Me._kontrakGigi
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KontrakGigi", "KontrakGigi can't be NULL")
                Else
                    Me._kontrakGigi = Value
                End If
            End Set
        End Property

        Public Property Blacklist() As SqlTypes.SqlBoolean
            Get
                Return Me._blacklist
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Blacklist", "Blacklist can't be NULL")
                Else
                    Me._blacklist = Value
                End If
            End Set
        End Property
        Public Property Jaminobatrj() As SqlTypes.SqlBoolean
            Get
                Return Me._jaminobatrj
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jaminobatrj", "Jaminobatrj can't be NULL")
                Else
                    Me._jaminobatrj = Value
                End If
            End Set
        End Property
        Public Property Jmdiscobatrj() As SqlTypes.SqlDouble
            Get
                Return Me._jmdiscobatrj
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jmdiscobatrj", "Jmdiscobatrj can't be NULL")
                Else
                    Me._jmdiscobatrj = Value
                End If
            End Set
        End Property

        Public Property Jaminobatrd() As SqlTypes.SqlBoolean
            Get
                Return Me._jaminobatRd
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jaminobatrd", "Jaminobatrd can't be NULL")
                Else
                    Me._jaminobatRd = Value
                End If
            End Set
        End Property

        Public Property Jmdiscobatrd() As SqlTypes.SqlDouble
            Get
                Return Me._jmdiscobatrd
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jmdiscobatrd", "Jmdiscobatrd can't be NULL")
                Else
                    Me._jmdiscobatrd = Value
                End If
            End Set
        End Property

        Public Property KontrakRJ() As SqlTypes.SqlBoolean
            Get
                Return Me._kontrakRJ
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KontrakRJ", "KontrakRJ can't be NULL")
                Else
                    Me._kontrakRJ = Value
                End If
            End Set
        End Property

        Public Property KontrakMCU() As SqlTypes.SqlBoolean
            Get
                Return Me._kontrakMCU
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KontrakMCU", "KontrakMCU can't be NULL")
                Else
                    Me._kontrakMCU = Value
                End If
            End Set
        End Property

        Public Property KontrakBersalin() As SqlTypes.SqlBoolean
            Get
                Return Me._kontrakBersalin
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KontrakBersalin", "KontrakBersalin can't be NULL")
                Else
                    Me._kontrakBersalin = Value
                End If
            End Set
        End Property
        Public Property Kdjntarif() As SqlTypes.SqlString
            Get
                Return Me._kdjntarif
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdjntarif", "Kdjntarif can't be NULL")
                Else
                    Me._kdjntarif = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' The property name starts in lower case. Visual Basic callers may use any casing, but
        ''' callers written in a case-sensitive language must use tglupdate exactly.
        ''' </summary>
        Public Property tglupdate() As SqlTypes.SqlDateTime
            Get
                Return Me._tglupdate
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("tglupdate", "tglupdate can't be NULL")
                Else
                    Me._tglupdate = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' A user name longer than 15 characters is accepted here and cut to 15 when Insert or
        ''' Update sends it.
        ''' </summary>
        Public Property UsrUpdate() As SqlTypes.SqlString
            Get
                Return Me._usrupdate
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("UsrUpdate", "UsrUpdate can't be NULL")
                Else
                    Me._usrupdate = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The name tagihanminRJ starts in lower case, like tagihanminRI and tagihanminRD below.
        ''' Case-sensitive callers must match that casing.
        ''' </summary>
        Public Property tagihanminRJ() As SqlTypes.SqlMoney
            Get
                Return Me._tagihanminrj
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("tagihanminRJ", "tagihanminRJ can't be NULL")
                Else
                    Me._tagihanminrj = Value
                End If
            End Set
        End Property
        Public Property tagihanminRI() As SqlTypes.SqlMoney
            Get
                Return Me._tagihanminri
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("tagihanminRI", "tagihanminRI can't be NULL")
                Else
                    Me._tagihanminri = Value
                End If
            End Set
        End Property
        Public Property tagihanminRD() As SqlTypes.SqlMoney
            Get
                Return Me._tagihanminrd
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("tagihanminRD", "tagihanminRD can't be NULL")
                Else
                    Me._tagihanminrd = Value
                End If
            End Set
        End Property

        Public Property JaminRI() As SqlTypes.SqlBoolean
            Get
                Return Me._jaminRI
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("JaminRI", "JaminRI can't be NULL")
                Else
                    Me._jaminRI = Value
                End If
            End Set
        End Property
        Public Property JaminRJ() As SqlTypes.SqlBoolean
            Get
                Return Me._jaminRJ
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("JaminRJ", "JaminRJ can't be NULL")
                Else
                    Me._jaminRJ = Value
                End If
            End Set
        End Property
        Public Property JaminRD() As SqlTypes.SqlBoolean
            Get
                Return Me._jaminRd
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("JaminRd", "JaminRd can't be NULL")
                Else
                    Me._jaminRd = Value
                End If
            End Set
        End Property
        Public Property KdMarkUpRI() As SqlTypes.SqlString
            Get
                Return Me._kdmarkupRI
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdMarkUpRI", "KdMarkUpRI can't be NULL")
                Else
                    Me._kdmarkupRI = Value
                End If
            End Set
        End Property
        Public Property KdMarkUpRJ() As SqlTypes.SqlString
            Get
                Return Me._kdmarkupRJ
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdMarkUpRJ", "KdMarkUpRj can't be NULL")
                Else
                    Me._kdmarkupRJ = Value
                End If
            End Set
        End Property
        Public Property KdMarkUpRD() As SqlTypes.SqlString
            Get
                Return Me._kdmarkupRD
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdMarkUpRd", "KdMarkUpRd can't be NULL")
                Else
                    Me._kdmarkupRD = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Only SelectForGridListHI sends this value, as Char 10.
        ''' </summary>
        Public Property KdSupplier() As SqlTypes.SqlString
            Get
                Return Me._kdsupplier
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdSupplier", "KdSupplier can't be NULL")
                Else
                    Me._kdsupplier = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' From here on, the setters take Null without a check, unlike the properties above.
        ''' </summary>
        Public Property IsMarkupInstRI() As SqlTypes.SqlBoolean
            Get
                ' This setter takes Null, so assigning SqlBoolean.Null puts the flag back in its
                ' unset state, which none of the checked properties above allow.
                Return Me._isMarkupInstRI
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                Me._isMarkupInstRI = Value
            End Set
        End Property
        Public Property IsMarkupInstRJ() As SqlTypes.SqlBoolean
            Get
                Return Me._isMarkupInstRJ
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                Me._isMarkupInstRJ = Value
            End Set
        End Property
        Public Property IsMarkupInstRD() As SqlTypes.SqlBoolean
            Get
                Return Me._isMarkupInstRD
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                Me._isMarkupInstRD = Value
            End Set
        End Property
        Public Property IsMarkupInstMD() As SqlTypes.SqlBoolean
            Get
                Return Me._isMarkupInstMD
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                Me._isMarkupInstMD = Value
            End Set
        End Property
        Public Property IsMarkupInstMCU() As SqlTypes.SqlBoolean
            Get
                Return Me._isMarkupInstMCU
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                Me._isMarkupInstMCU = Value
            End Set
        End Property
        Public Property IsMarkupInstFM() As SqlTypes.SqlBoolean
            Get
                Return Me._isMarkupInstFM
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                Me._isMarkupInstFM = Value
            End Set
        End Property
        Public Property IsMarkupInstLG() As SqlTypes.SqlBoolean
            Get
                Return Me._isMarkupInstLG
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                Me._isMarkupInstLG = Value
            End Set
        End Property
        ''' <summary>
        ''' SqlDouble.Null can be assigned here. After that, reading .Value on the result throws
        ''' SqlNullValueException, while IsNull returns True.
        ''' </summary>
        Public Property MarkupInstRI() As SqlTypes.SqlDouble
            Get
                Return Me._MarkupInstRI
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                Me._MarkupInstRI = Value
            End Set
        End Property
        Public Property MarkupInstRJ() As SqlTypes.SqlDouble
            Get
                Return Me._MarkupInstRJ
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                Me._MarkupInstRJ = Value
            End Set
        End Property
        Public Property MarkupInstRD() As SqlTypes.SqlDouble
            Get
                Return Me._MarkupInstRD
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                Me._MarkupInstRD = Value
            End Set
        End Property
        Public Property MarkupInstMD() As SqlTypes.SqlDouble
            Get
                Return Me._MarkupInstMD
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                Me._MarkupInstMD = Value
            End Set
        End Property
        Public Property MarkupInstMCU() As SqlTypes.SqlDouble
            Get
                Return Me._MarkupInstMCU
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                Me._MarkupInstMCU = Value
            End Set
        End Property
        Public Property MarkupInstFM() As SqlTypes.SqlDouble
            Get
                Return Me._MarkupInstFM
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                Me._MarkupInstFM = Value
            End Set
        End Property
        Public Property MarkupInstLG() As SqlTypes.SqlDouble
            Get
                Return Me._MarkupInstLG
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                Me._MarkupInstLG = Value
            End Set
        End Property
#End Region
    End Class
End Namespace
