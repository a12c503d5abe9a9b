Imports System.Data.SqlClient
Imports System.Text

Namespace BussinessRules.RawatDarurat

  Partial Public Class bayar
    Inherits BRInteractionBase

#Region "Insert Bayar"
    ''' <summary>
    ''' Posts one payment in a single SqlTransaction and returns the payment number that was used,
    ''' or Nothing. bayarRow holds cash rows, bayarppRow personal-receivable payment rows,
    ''' bayarpiRow institutional payment rows, and ppRow and piRow the matching receivables. The
    ''' rd/md detail, drug and logistics tables list rows to mark as paid. The _ins tables are
    ''' marked with the institutional number only. Which tables are read depends on which payment
    ''' tables have rows. Every table passed in is disposed before return, so callers must not use
    ''' them afterwards.
    ''' </summary>
    Public Function InsertBayarPiutang(bayarRow As DataTable, _
                                       bayarppRow As DataTable, _
                                       bayarpiRow As DataTable, _
                                       rddetilRow As DataTable, _
                                       rddetilRow_ins As DataTable, _
                                       rdobatRow As DataTable, _
                                       rdobatRow_ins As DataTable, _
                                       mddetilRow As DataTable, _
                                       mddetilRow_ins As DataTable, _
                                       mdobatRow As DataTable, _
                                       mdobatRow_ins As DataTable, _
                                       rdlogistikRow As DataTable, _
                                       rdlogistikRow_ins As DataTable, _
                                       mdlogistikRow As DataTable, _
                                       mdlogistikRow_ins As DataTable, _
                                       ppRow As DataTable, _
                                       piRow As DataTable) As String
      ' Only the code after myTrans.Commit assigns a value to this variable. The Catch block
      ' leaves it untouched, so the Nothing set here is what a failed call returns once the
      ' Finally block has run.
      Dim oReturnValue As String = Nothing

      ' It is declared outside the Try so the Catch block can still reach it for Rollback. The
      ' first statement inside the Try assigns it, and every SqlCommand below attaches to this one
      ' transaction, so all inserts and updates commit or roll back together.
      Dim myTrans As SqlTransaction = Nothing
      ' There are three separate numbers, one for each kind of payment: cash, personal receivable
      ' and institutional receivable. Each is built as a trimmed prefix followed by a trimmed
      ' GetNomor result. All three are computed before the connection opens, whichever payment
      ' tables later turn out to have rows.
      Dim noBayarBaru, noBayarPI, noBayarPP As String
      ' This method owns the connection. It is created here, opened once before the Try, shared by
      ' every command through myTrans, and closed and disposed in the Finally block. No other
      ' method in this file receives it.
      Dim myConnection As SqlConnection = New SqlConnection(ConnectionString)
      ' This is the trimmed cash prefix. The next line trims the same prefix again before asking
      ' GetNomor for the number.
      Dim prefixBayar As String = (Me.Prefix.Value.Trim())

      'Mendapatkan Nomor Bayar
      noBayarBaru = prefixBayar & Me.GetNomor(Me.Prefix.Value.Trim()).Trim()
      ' The institutional number is built the same way as the cash number, from PrefixPI. Trim
      ' without parentheses is the same String.Trim call. For example, a trimmed prefix "AB" and a
      ' GetNomor result of " 0007 " give "AB0007". GetNomor is called here even when bayarpiRow is
      ' empty; in that case the number is built but nothing below sends it.
      noBayarPI = Me.PrefixPI.Value.Trim & Me.GetNomor(Me.PrefixPI.Value.Trim()).Trim()
      ' The personal number is built the same way, from PrefixPP. It is used three times below: as
      ' @noBayar for each personal payment insert, as @nopiutang for each personal receivable row,
      ' and as @nobayar1 when detail rows are marked, so all three records carry the same string.
      noBayarPP = Me.PrefixPP.Value.Trim & Me.GetNomor(Me.PrefixPP.Value.Trim()).Trim()
      ' Me.NoBayar is set to the cash number before any database work. It stays set when only
      ' personal or institutional rows are posted, and also when the transaction rolls back.
      Me.NoBayar = New SqlTypes.SqlString(noBayarBaru.Trim)

      ' These builders hold only procedure names. Builders 1, 3 and 4 all name sprd_Bayar_Insert.
      ' Builders 7 to 30 come in groups of four per target table: plain, both-numbers,
      ' personal-only and institutional-only variants.
      Dim sqlStoredProcedure As StringBuilder = New StringBuilder()
      ' Builder 1 names the cash payment insert. Both the combined path and the cash-only path use
      ' it. Each cash row gets its own SqlCommand whose CommandText is read from this builder.
      sqlStoredProcedure.Append("sprd_Bayar_Insert")

      Dim sqlStoredProcedure2 As StringBuilder = New StringBuilder()
      ' Builder 2 is run only from the two cash loops, and only for rows whose depositin or
      ' depositout is positive. Its parameters are typed by inference instead of being declared
      ' with explicit types and sizes.
      sqlStoredProcedure2.Append("sprd_Deposit_Insert")

      Dim sqlStoredProcedure3 As StringBuilder = New StringBuilder()
      ' Builder 3 names the same procedure as builder 1 but is used for personal payment rows.
      ' Those rows differ from cash rows only in the payment number and in the empty card-holder
      ' names they send.
      sqlStoredProcedure3.Append("sprd_Bayar_Insert")

      Dim sqlStoredProcedure4 As StringBuilder = New StringBuilder()
      ' Builder 4 names the same insert procedure a third time. It is used for institutional
      ' payment rows in the block that runs after the cash and personal branches.
      sqlStoredProcedure4.Append("sprd_Bayar_Insert")

      Dim sqlStoredProcedure5 As StringBuilder = New StringBuilder()
      ' Builder 5 inserts one personal receivable per ppRow row. It is used in the combined
      ' cash-and-personal path and in the personal-only path, and not in the cash-only path.
      sqlStoredProcedure5.Append("sprs_piutangPribadi_Insert")

      Dim sqlStoredProcedure6 As StringBuilder = New StringBuilder()
      ' Builder 6 inserts one institutional receivable per piRow row. It is used only inside the
      ' block guarded by bayarpiRow having rows.
      sqlStoredProcedure6.Append("sprs_PiutangInstansi_Insert")

      'UPDATE NOBAYAR
      Dim sqlStoredProcedure7 As StringBuilder = New StringBuilder()
      ' Builder 7 is the plain rd detail variant. It takes @nobayar only and is chosen when cash
      ' rows exist and personal rows do not.
      sqlStoredProcedure7.Append("sprd_Transaksi_Detil_UpdateNoBayar")

      Dim sqlStoredProcedure8 As StringBuilder = New StringBuilder()
      ' Builder 8 is the both-numbers rd detail variant. It takes @nobayar and @nobayar1 together
      ' and is chosen when cash and personal rows both exist.
      sqlStoredProcedure8.Append("sprd_Transaksi_Detil_UpdateNoBayarNoBayar1")

      Dim sqlStoredProcedure9 As StringBuilder = New StringBuilder()
      ' Builder 9 is the personal-only rd detail variant. It takes @nobayar1 with no cash number
      ' and is chosen when bayarRow is empty and bayarppRow has rows.
      sqlStoredProcedure9.Append("sprd_Transaksi_Detil_UpdateNoBayar1")

      Dim sqlStoredProcedure10 As StringBuilder = New StringBuilder()
      ' Builder 10 is the institutional rd detail variant. It takes @nobayar2 and is applied to
      ' rddetilRow_ins, not to rddetilRow.
      sqlStoredProcedure10.Append("sprd_Transaksi_Detil_UpdateNoBayar2")

      Dim sqlStoredProcedure11 As StringBuilder = New StringBuilder()
      ' The rd drug group follows the same order as builders 7 to 10. Builder 11 is plain, 12
      ' takes both numbers, 13 is personal only, and 14 is institutional and is applied to
      ' rdobatRow_ins.
      sqlStoredProcedure11.Append("sprd_Transaksi_Obat_UpdateNoBayar")

      Dim sqlStoredProcedure12 As StringBuilder = New StringBuilder()
      sqlStoredProcedure12.Append("sprd_Transaksi_Obat_UpdateNoBayarNoBayar1")

      Dim sqlStoredProcedure13 As StringBuilder = New StringBuilder()
      sqlStoredProcedure13.Append("sprd_Transaksi_Obat_UpdateNoBayar1")

      Dim sqlStoredProcedure14 As StringBuilder = New StringBuilder()
      sqlStoredProcedure14.Append("sprd_Transaksi_Obat_UpdateNoBayar2")

      Dim sqlStoredProcedure15 As StringBuilder = New StringBuilder()
      ' The md transaction group is builders 15 to 18. Builder 15 is plain, 16 takes both numbers
      ' and receives @usrupdate, 17 is personal only, and 18 is institutional and is applied to
      ' mddetilRow_ins.
      sqlStoredProcedure15.Append("spmd_dttransaksiRD_UpdateNoBayar")

      Dim sqlStoredProcedure16 As StringBuilder = New StringBuilder()
      sqlStoredProcedure16.Append("spmd_dttransaksiRD_UpdateNoBayarNoBayar1")

      Dim sqlStoredProcedure17 As StringBuilder = New StringBuilder()
      sqlStoredProcedure17.Append("spmd_dttransaksiRD_UpdateNoBayar1")

      Dim sqlStoredProcedure18 As StringBuilder = New StringBuilder()
      sqlStoredProcedure18.Append("spmd_dttransaksiRD_UpdateNoBayar2")

      Dim sqlStoredProcedure19 As StringBuilder = New StringBuilder()
      ' The md drug group is builders 19 to 22. Builder 19 is plain, 20 takes both numbers with
      ' @usrupdate, 21 is personal only, and 22 is institutional and is applied to mdobatRow_ins.
      sqlStoredProcedure19.Append("spmd_dttrobatRD_UpdateNoBayar")

      Dim sqlStoredProcedure20 As StringBuilder = New StringBuilder()
      sqlStoredProcedure20.Append("spmd_dttrobatRD_UpdateNoBayarNoBayar1")

      Dim sqlStoredProcedure21 As StringBuilder = New StringBuilder()
      sqlStoredProcedure21.Append("spmd_dttrobatRD_UpdateNoBayar1")

      Dim sqlStoredProcedure22 As StringBuilder = New StringBuilder()
      sqlStoredProcedure22.Append("spmd_dttrobatRD_UpdateNoBayar2")

      Dim sqlStoredProcedure23 As StringBuilder = New StringBuilder()
      ' The rd logistics group is builders 23 to 26. Builder 23 is plain, 24 takes both numbers
      ' but keeps @updater, 25 is personal only, and 26 is institutional and is applied to
      ' rdlogistikRow_ins.
      sqlStoredProcedure23.Append("sprd_Transaksi_Logistik_UpdateNoBayar")

      Dim sqlStoredProcedure24 As StringBuilder = New StringBuilder()
      sqlStoredProcedure24.Append("sprd_Transaksi_Logistik_UpdateNoBayarNoBayar1")

      Dim sqlStoredProcedure25 As StringBuilder = New StringBuilder()
      sqlStoredProcedure25.Append("sprd_Transaksi_Logistik_UpdateNoBayar1")

      Dim sqlStoredProcedure26 As StringBuilder = New StringBuilder()
      sqlStoredProcedure26.Append("sprd_Transaksi_Logistik_UpdateNoBayar2")

      Dim sqlStoredProcedure27 As StringBuilder = New StringBuilder()
      ' The md logistics group is builders 27 to 30. Builder 27 is plain, 28 takes both numbers
      ' with @usrupdate, 29 is personal only, and 30 is institutional and is applied to
      ' mdlogistikRow_ins.
      sqlStoredProcedure27.Append("spmd_dttrlogistikRD_UpdateNoBayar")

      Dim sqlStoredProcedure28 As StringBuilder = New StringBuilder()
      sqlStoredProcedure28.Append("spmd_dttrlogistikRD_UpdateNoBayarNoBayar1")

      Dim sqlStoredProcedure29 As StringBuilder = New StringBuilder()
      sqlStoredProcedure29.Append("spmd_dttrlogistikRD_UpdateNoBayar1")

      Dim sqlStoredProcedure30 As StringBuilder = New StringBuilder()
      sqlStoredProcedure30.Append("spmd_dttrlogistikRD_UpdateNoBayar2")

      ' The connection is opened before the Try. If connecting fails, the exception goes straight
      ' to the caller instead of being published, and the Finally block does not run.
      myConnection.Open()

      ' Everything from starting the transaction to choosing the return value sits inside this
      ' block. An exception from any row, in any of the three payment kinds or any detail table,
      ' therefore lands in the single Catch below and undoes the whole call.
      Try
        ' Every command below sets .Transaction to this object. SqlClient throws
        ' InvalidOperationException when a command on a connection with a pending local
        ' transaction runs without it.
        myTrans = myConnection.BeginTransaction

        ' Three mutually exclusive paths follow. If both cash and personal rows exist, both are
        ' inserted and the detail rows get both numbers through the ...NoBayarNoBayar1 procedures.
        ' If only cash rows exist, the ...UpdateNoBayar procedures receive only @nobayar. If only
        ' personal rows exist, the ...UpdateNoBayar1 procedures receive only @nobayar1. If both
        ' tables are empty, ppRow and the six non-_ins tables are never read. And is not
        ' short-circuiting, so both Rows.Count calls always run, and a Nothing table throws here
        ' inside the Try.
        If bayarRow.Rows.Count > 0 And bayarppRow.Rows.Count > 0 Then
          ' Loops over every cash row, writing one payment insert and an optional deposit insert
          ' per row.
          For i As Integer = 0 To bayarRow.Rows.Count - 1

            '-----------INSERT Bayar
            Dim sqlCmd As SqlCommand = New SqlCommand()
            ' A new command is built for each row so that Parameters.Add starts from an empty
            ' collection. Reusing one command inside the loop would add each parameter name a
            ' second time.
            With sqlCmd
              ' A fresh command is pointed at the shared connection and transaction before any
              ' parameter is added. The With block only configures it, and nothing reaches the
              ' server until ExecuteNonQuery runs after the parameters are filled.
              .CommandText = sqlStoredProcedure.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            ' Every column read here must exist and be non-null. CStr, CDec, CDate and CBool throw
            ' on DBNull, and a missing column throws ArgumentException. Either case aborts the
            ' whole payment and rolls it back.
            Dim _noreg1 As String = CStr(bayarRow.Rows(i)("noreg"))
            ' CDate passes a DateTime value through unchanged. It parses a string with the current
            ' culture's date rules, so a textual date column must use a format that culture
            ' accepts, or the payment rolls back.
            Dim _tglbayar1 As Date = CDate(bayarRow.Rows(i)("tglbayar"))
            Dim _jambayar1 As String = CStr(bayarRow.Rows(i)("jambayar"))
            ' shift, kdstatusbayar and the other code columns are converted with CStr and sent
            ' unchanged. No value is checked or looked up before the insert procedure receives it.
            Dim _shift1 As String = CStr((bayarRow.Rows(i)("shift")))
            Dim _kdstatusbayar1 As String = CStr(bayarRow.Rows(i)("kdstatusbayar"))
            ' Amount columns go through CDec. A numeric value, or a numeric string the current
            ' culture can parse, converts to Decimal, while DBNull throws and aborts the payment.
            Dim _totaltagihan1 As Decimal = CDec(bayarRow.Rows(i)("totaltagihan"))
            Dim _totaltagihan21 As Decimal = CDec(bayarRow.Rows(i)("totaltagihan2"))
            ' bayar1 to bayar4 each come with a card slot of kartuN, bankN and nokartuN. bayar5
            ' has no card fields, and card dates exist only for slots 1 to 3.
            Dim _bayar11 As Decimal = CDec(bayarRow.Rows(i)("bayar1"))
            Dim _kartu11 As String = CStr((bayarRow.Rows(i)("kartu1")))
            Dim _bank11 As String = CStr((bayarRow.Rows(i)("bank1")))
            Dim _nokartu11 As String = CStr((bayarRow.Rows(i)("nokartu1")))
            ' tglkartu1 to tglkartu3 must hold a valid date even when the matching card amount is
            ' zero, because CDate runs unconditionally.
            Dim _tglkartu11 As Date = CDate((bayarRow.Rows(i)("tglkartu1")))
            Dim _bayar21 As Decimal = CDec(bayarRow.Rows(i)("bayar2"))
            Dim _kartu21 As String = CStr((bayarRow.Rows(i)("kartu2")))
            Dim _bank21 As String = CStr((bayarRow.Rows(i)("bank2")))
            Dim _nokartu21 As String = CStr((bayarRow.Rows(i)("nokartu2")))
            Dim _tglkartu21 As Date = CDate((bayarRow.Rows(i)("tglkartu2")))
            Dim _bayar31 As Decimal = CDec(bayarRow.Rows(i)("bayar3"))
            Dim _kartu31 As String = CStr((bayarRow.Rows(i)("kartu3")))
            Dim _bank31 As String = CStr((bayarRow.Rows(i)("bank3")))
            Dim _nokartu31 As String = CStr((bayarRow.Rows(i)("nokartu3")))
            Dim _tglkartu31 As Date = CDate((bayarRow.Rows(i)("tglkartu3")))
            Dim _bayar41 As Decimal = CDec(bayarRow.Rows(i)("bayar4"))
            Dim _kartu41 As String = CStr((bayarRow.Rows(i)("kartu4")))
            Dim _bank41 As String = CStr((bayarRow.Rows(i)("bank4")))
            Dim _nokartu41 As String = CStr((bayarRow.Rows(i)("nokartu4")))
            Dim _bayar51 As Decimal = CDec(bayarRow.Rows(i)("bayar5"))
            ' No arithmetic is done on these amounts in this method. Totals, discount, difference
            ' and rounding are passed to the procedure exactly as the row holds them, so any
            ' balancing must already be done by the caller or by the procedure.
            Dim _disc1 As Decimal = CDec(bayarRow.Rows(i)("disc"))
            Dim _kdtpdiskon1 As String = CStr((bayarRow.Rows(i)("kdtpdiskon")))
            ' CBool turns any non-zero number into True and accepts the strings "True" and
            ' "False". DBNull throws, so batal and otomatis must be filled even for ordinary
            ' payments.
            Dim _batal1 As Boolean = CBool(bayarRow.Rows(i)("batal"))
            Dim _pembayar1 As String = CStr(bayarRow.Rows(i)("pembayar"))
            Dim _selisih1 As Decimal = CDec(bayarRow.Rows(i)("selisih"))
            Dim _otomatis1 As Boolean = CBool(bayarRow.Rows(i)("otomatis"))
            Dim _keterangan1 As String = CStr((bayarRow.Rows(i)("keterangan")))
            Dim _usrinsert1 As String = CStr((bayarRow.Rows(i)("usrinsert")))
            Dim _pemegangkartu1 As String = CStr((bayarRow.Rows(i)("pemegangkartu")))
            Dim _pemegangkartu21 As String = CStr((bayarRow.Rows(i)("pemegangkartu2")))
            Dim _pemegangkartu31 As String = CStr((bayarRow.Rows(i)("pemegangkartu3")))
            Dim _pemegangkartu41 As String = CStr((bayarRow.Rows(i)("pemegangkartu4")))
            ' The two deposit amounts are used twice: they are sent with the payment insert, and
            ' they decide whether the deposit insert below runs for this row.
            Dim _depositin1 As Decimal = CDec(bayarRow.Rows(i)("depositin"))
            Dim _depositout1 As Decimal = CDec(bayarRow.Rows(i)("depositout"))
            Dim _voucher1 As Decimal = CDec(bayarRow.Rows(i)("voucher"))
            Dim _gratisvoucher1 As Decimal = CDec(bayarRow.Rows(i)("gratisvoucher"))
            Dim _pembulatan1 As Decimal = CDec(bayarRow.Rows(i)("pembulatan"))

            With sqlCmd.Parameters
              ' Every cash row in this loop gets the same noBayarBaru. Several bayarRow rows
              ' therefore produce several inserts under one payment number. The VarChar size of 15
              ' limits what is sent, so prefix plus number must fit in 15 characters.
              .Add(New SqlParameter("@noBayar", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
              ' @noReg is declared VarChar with size 15. With an explicit Size, SqlClient sends at
              ' most that many characters of an input string, so a longer registration number
              ' arrives cut to fifteen characters.
              .Add(New SqlParameter("@noReg", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noreg1))
              ' The payment date, like each card date, goes as DateTime.
              .Add(New SqlParameter("@tglBayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglbayar1))
              ' @jamBayar is Char 5, so a time string such as "08:30" fills it exactly. A longer
              ' string is cut to five characters before it is sent.
              .Add(New SqlParameter("@jamBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jambayar1))
              ' Shift, status code, card type, bank and user fields are all Char 10. Char values
              ' shorter than the size are padded with spaces on the server side.
              .Add(New SqlParameter("@shift", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _shift1))
              .Add(New SqlParameter("@kdStatusBayar", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdstatusbayar1))
              ' Money parameters carry precision 19 and scale 4. The money type keeps four decimal
              ' places, so finer fractions in the DataTable do not survive the insert.
              .Add(New SqlParameter("@totalTagihan", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _totaltagihan1))
              .Add(New SqlParameter("@totalTagihan2", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _totaltagihan21))
              .Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar11))
              .Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu11))
              .Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank11))
              ' Card numbers are Char 50, wider than the other card fields, and are padded to
              ' fifty characters by the Char type.
              .Add(New SqlParameter("@noKartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu11))
              ' Each card date goes as DateTime with precision 23 and scale 3, the same shape as
              ' @tglBayar.
              .Add(New SqlParameter("@tglKartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu11))
              .Add(New SqlParameter("@bayar2", SqlDbType.Money, 10, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar21))
              .Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu21))
              .Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank21))
              .Add(New SqlParameter("@noKartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu21))
              .Add(New SqlParameter("@tglKartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu21))
              .Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar31))
              .Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu31))
              .Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank31))
              .Add(New SqlParameter("@noKartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu31))
              .Add(New SqlParameter("@tglKartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu31))
              .Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar41))
              .Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu41))
              .Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank41))
              ' Card slot 4 sends no date. Only slots 1 to 3 have a @tglKartuN parameter.
              .Add(New SqlParameter("@noKartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu41))
              .Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar51))
              .Add(New SqlParameter("@disc", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _disc1))
              .Add(New SqlParameter("@kdtpdiskon", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdtpdiskon1))
              ' Bit parameters receive the converted Boolean, so True is stored as 1 and False as
              ' 0.
              .Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal1))
              ' @pembayar and @keterangan are NVarChar 50, so they keep non-ASCII text. The card,
              ' bank and code fields are Char or VarChar and do not.
              .Add(New SqlParameter("@pembayar", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pembayar1))
              .Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _selisih1))
              .Add(New SqlParameter("@otomatis", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _otomatis1))
              .Add(New SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _keterangan1))
              ' @usrinsert comes from the row's own usrinsert column. This method does not fill it
              ' from any session or context, so the caller must set it on every row.
              .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _usrinsert1))
              ' The four card-holder names are the only fields the cash path reads that the
              ' personal and institutional paths replace with empty strings.
              .Add(New SqlParameter("@pemegangkartu", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu1))
              .Add(New SqlParameter("@pemegangkartu2", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu21))
              .Add(New SqlParameter("@pemegangkartu3", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu31))
              .Add(New SqlParameter("@pemegangkartu4", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu41))
              ' This Add(name, value) overload infers the type from the Decimal value. The two
              ' deposit amounts are therefore sent as decimal, not money like the other amounts.
              .Add("@depositin", _depositin1)
              .Add("@depositout", _depositout1)
              ' The SqlParameter(name, value) constructor infers the type as well, so voucher,
              ' gratisvoucher and pembulatan are sent as decimal, just like the two deposit
              ' amounts.
              .Add(New SqlParameter("@Voucher", _voucher1))
              .Add(New SqlParameter("@gratisvoucher", _gratisvoucher1))
              .Add(New SqlParameter("@pembulatan", _pembulatan1))
            End With
            ' Runs the cash insert inside myTrans. A procedure error raises SqlException, which
            ' skips every later statement in the Try and reaches the rollback.
            sqlCmd.ExecuteNonQuery()

            ' A deposit row is written only for cash payments with a positive deposit in or out.
            ' Zero or negative amounts skip it. Personal and institutional rows pass their deposit
            ' amounts to the payment insert but never create a deposit row.
            If _depositin1 > 0 Or _depositout1 > 0 Then
              '-----------INSERT DEPOSIT
              Dim sqlCmd2 As SqlCommand = New SqlCommand()
              ' The deposit command shares the payment's connection and transaction, so a deposit
              ' row is kept only when the payment that triggered it commits too.
              With sqlCmd2
                .CommandText = sqlStoredProcedure2.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = myConnection
                .Transaction = myTrans
                ' All deposit parameters are typed by inference: @tgl as DateTime, the amounts as
                ' Decimal, and the strings as NVarChar.
                .Parameters.Add("@noreg", _noreg1)
                ' The deposit is dated with the payment's tglbayar. The row offers no separate
                ' deposit date.
                .Parameters.Add("@tgl", _tglbayar1)
                ' Links the deposit to the cash number. With several cash rows, each qualifying
                ' row adds its own deposit under the same number, for example two rows with
                ' depositin 50000 and 25000 give two deposit inserts both carrying noBayarBaru.
                .Parameters.Add("@nobayar", noBayarBaru)
                .Parameters.Add("@depositin", _depositin1)
                .Parameters.Add("@depositout", _depositout1)
                ' The deposit's user is the same usrinsert value the cash payment row supplied.
                .Parameters.Add("@usrinsert", _usrinsert1)
                .ExecuteNonQuery()
              End With
            End If

          Next


          '-----------INSERT PIUTANG PRIBADI
          For i As Integer = 0 To bayarppRow.Rows.Count - 1

            '-----------INSERT PENUNJANG
            Dim sqlCmd3 As SqlCommand = New SqlCommand()

            ' Personal payments use the same sprd_Bayar_Insert procedure as cash payments. Only
            ' the number passed as @noBayar differs, which is noBayarPP.
            With sqlCmd3
              ' Each personal row gets a new command that uses builder 3, so the personal insert
              ' differs from the cash insert only in the values bound below.
              .CommandText = sqlStoredProcedure3.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            ' Personal rows are read only after the cash loop has finished. A bad personal row
            ' therefore also undoes the cash inserts and deposits already sent in this
            ' transaction.
            Dim _noreg2 As String = CStr(bayarppRow.Rows(i)("noreg"))
            Dim _tglbayar2 As Date = CDate(bayarppRow.Rows(i)("tglbayar"))
            ' The personal rows need the same columns as cash rows, except for the card-holder
            ' names.
            Dim _jambayar2 As String = CStr(bayarppRow.Rows(i)("jambayar"))
            Dim _shift2 As String = CStr((bayarppRow.Rows(i)("shift")))
            Dim _kdstatusbayar2 As String = CStr(bayarppRow.Rows(i)("kdstatusbayar"))
            Dim _totaltagihan2 As Decimal = CDec(bayarppRow.Rows(i)("totaltagihan"))
            Dim _totaltagihan22 As Decimal = CDec(bayarppRow.Rows(i)("totaltagihan2"))
            Dim _bayar12 As Decimal = CDec(bayarppRow.Rows(i)("bayar1"))
            Dim _kartu12 As String = CStr((bayarppRow.Rows(i)("kartu1")))
            Dim _bank12 As String = CStr((bayarppRow.Rows(i)("bank1")))
            Dim _nokartu12 As String = CStr((bayarppRow.Rows(i)("nokartu1")))
            ' Card dates are converted for personal rows as well, so tglkartu1 to tglkartu3 must
            ' hold valid dates here even when the card amounts are zero.
            Dim _tglkartu12 As Date = CDate((bayarppRow.Rows(i)("tglkartu1")))
            Dim _bayar22 As Decimal = CDec(bayarppRow.Rows(i)("bayar2"))
            Dim _kartu22 As String = CStr((bayarppRow.Rows(i)("kartu2")))
            Dim _bank22 As String = CStr((bayarppRow.Rows(i)("bank2")))
            Dim _nokartu22 As String = CStr((bayarppRow.Rows(i)("nokartu2")))
            Dim _tglkartu22 As Date = CDate((bayarppRow.Rows(i)("tglkartu2")))
            Dim _bayar32 As Decimal = CDec(bayarppRow.Rows(i)("bayar3"))
            Dim _kartu32 As String = CStr((bayarppRow.Rows(i)("kartu3")))
            Dim _bank32 As String = CStr((bayarppRow.Rows(i)("bank3")))
            Dim _nokartu32 As String = CStr((bayarppRow.Rows(i)("nokartu3")))
            Dim _tglkartu32 As Date = CDate((bayarppRow.Rows(i)("tglkartu3")))
            Dim _bayar42 As Decimal = CDec(bayarppRow.Rows(i)("bayar4"))
            Dim _kartu42 As String = CStr((bayarppRow.Rows(i)("kartu4")))
            Dim _bank42 As String = CStr((bayarppRow.Rows(i)("bank4")))
            Dim _nokartu42 As String = CStr((bayarppRow.Rows(i)("nokartu4")))
            Dim _bayar52 As Decimal = CDec(bayarppRow.Rows(i)("bayar5"))
            Dim _disc2 As Decimal = CDec(bayarppRow.Rows(i)("disc"))
            Dim _kdtpdiskon2 As String = CStr((bayarppRow.Rows(i)("kdtpdiskon")))
            Dim _batal2 As Boolean = CBool(bayarppRow.Rows(i)("batal"))
            Dim _pembayar2 As String = CStr(bayarppRow.Rows(i)("pembayar"))
            Dim _selisih2 As Decimal = CDec(bayarppRow.Rows(i)("selisih"))
            Dim _otomatis2 As Boolean = CBool(bayarppRow.Rows(i)("otomatis"))
            Dim _keterangan2 As String = CStr((bayarppRow.Rows(i)("keterangan")))
            Dim _usrinsert2 As String = CStr((bayarppRow.Rows(i)("usrinsert")))
            ' The personal and institutional paths always send empty card-holder names. Their
            ' tables need no pemegangkartu columns.
            Dim _pemegangkartu2 As String = String.Empty
            Dim _pemegangkartu22 As String = String.Empty
            Dim _pemegangkartu32 As String = String.Empty
            Dim _pemegangkartu42 As String = String.Empty
            Dim _depositin2 As Decimal = CDec(bayarppRow.Rows(i)("depositin"))
            Dim _depositout2 As Decimal = CDec(bayarppRow.Rows(i)("depositout"))
            Dim _voucher2 As Decimal = CDec(bayarppRow.Rows(i)("voucher"))
            Dim _gratisvoucher2 As Decimal = CDec(bayarppRow.Rows(i)("gratisvoucher"))
            Dim _pembulatan2 As Decimal = CDec(bayarppRow.Rows(i)("pembulatan"))

            With sqlCmd3.Parameters
              ' All personal payment rows share noBayarPP. The same value is later sent as
              ' @nopiutang for each personal receivable row and as @nobayar1 when marking detail
              ' rows.
              .Add(New SqlParameter("@noBayar", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
              ' @noReg comes from each personal row itself, so rows for different registrations
              ' can be inserted under the one personal number.
              .Add(New SqlParameter("@noReg", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noreg2))
              .Add(New SqlParameter("@tglBayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglbayar2))
              .Add(New SqlParameter("@jamBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jambayar2))
              .Add(New SqlParameter("@shift", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _shift2))
              .Add(New SqlParameter("@kdStatusBayar", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdstatusbayar2))
              .Add(New SqlParameter("@totalTagihan", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _totaltagihan2))
              .Add(New SqlParameter("@totalTagihan2", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _totaltagihan22))
              .Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar12))
              .Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu12))
              .Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank12))
              .Add(New SqlParameter("@noKartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu12))
              .Add(New SqlParameter("@tglKartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu12))
              .Add(New SqlParameter("@bayar2", SqlDbType.Money, 10, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar22))
              .Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu22))
              .Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank22))
              .Add(New SqlParameter("@noKartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu22))
              .Add(New SqlParameter("@tglKartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu22))
              .Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar32))
              .Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu32))
              .Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank32))
              .Add(New SqlParameter("@noKartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu32))
              .Add(New SqlParameter("@tglKartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu32))
              .Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar42))
              .Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu42))
              .Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank42))
              .Add(New SqlParameter("@noKartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu42))
              .Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar52))
              .Add(New SqlParameter("@disc", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _disc2))
              .Add(New SqlParameter("@kdtpdiskon", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdtpdiskon2))
              .Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal2))
              .Add(New SqlParameter("@pembayar", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pembayar2))
              .Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _selisih2))
              .Add(New SqlParameter("@otomatis", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _otomatis2))
              .Add(New SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _keterangan2))
              .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _usrinsert2))
              .Add(New SqlParameter("@pemegangkartu", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu2))
              .Add(New SqlParameter("@pemegangkartu2", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu22))
              .Add(New SqlParameter("@pemegangkartu3", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu32))
              .Add(New SqlParameter("@pemegangkartu4", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu42))
              ' AddWithValue infers Decimal from the value, just as Add(name, value) does in the
              ' cash loop.
              .AddWithValue("@depositin", _depositin2)
              .AddWithValue("@depositout", _depositout2)
              .Add(New SqlParameter("@Voucher", _voucher2))
              .Add(New SqlParameter("@gratisvoucher", _gratisvoucher2))
              .Add(New SqlParameter("@pembulatan", _pembulatan2))
            End With
            ' Sends the personal payment insert. In this path every personal insert follows every
            ' cash insert, so the statement order on the server is cash payments and deposits,
            ' then personal payments, then personal receivables, then detail updates.
            sqlCmd3.ExecuteNonQuery()
          Next

          ' ppRow is read only on the paths where bayarppRow has rows. Receivable rows without
          ' personal payment rows are not posted.
          For i As Integer = 0 To ppRow.Rows.Count - 1

            '-----------INSERT PIUTANG PRIBADI
            Dim sqlCmd4 As SqlCommand = New SqlCommand()

            ' Builder 5 is used once per ppRow row, after all personal payment rows have been
            ' inserted.
            With sqlCmd4
              .CommandText = sqlStoredProcedure5.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            ' kdinstansi, norm, updater and app must all be present and non-null here, because
            ' each one is converted even if it is not sent.
            Dim _tglpiutang As Date = CDate(ppRow.Rows(i)("tglpiutang"))
            ' The receivable's registration number and medical record number come from ppRow,
            ' independent of the values in the personal payment rows.
            Dim _noreg As String = CStr(ppRow.Rows(i)("noreg"))
            ' totpiutang is sent as money. The method does not compare it with the personal
            ' payment amounts.
            Dim _totpiutang As Decimal = CDec(ppRow.Rows(i)("totpiutang"))
            Dim _norm As String = CStr(ppRow.Rows(i)("norm"))
            Dim _updater As String = CStr(ppRow.Rows(i)("updater"))
            Dim _kdinstansi As String = CStr(ppRow.Rows(i)("kdinstansi"))
            Dim _app As String = CStr(ppRow.Rows(i)("app"))

            With sqlCmd4.Parameters
              ' The personal receivable number is the personal payment number itself. Every ppRow
              ' row is inserted under that one number.
              .Add(New SqlParameter("@nopiutang", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, noBayarPP))
              ' tglpiutang is sent as DateTime and, like tglbayar, must convert with CDate.
              .Add(New SqlParameter("@tglpiutang", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _tglpiutang))
              .Add(New SqlParameter("@noreg", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _noreg))
              .Add(New SqlParameter("@totpiutang", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), Nothing, DataRowVersion.Proposed, _totpiutang))
              ' The payment term is always sent as 0 for both personal and institutional
              ' receivables.
              .Add(New SqlParameter("@tempo", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(4, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, 0))
              ' @norm is Char 15, so a shorter medical record number is padded to fifteen
              ' characters.
              .Add(New SqlParameter("@norm", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _norm))
              ' The row's updater column is sent as the receivable's @usrinsert.
              .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _updater))
              ' app is passed as Char 10 from the row unchanged.
              .Add(New SqlParameter("@app", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _app))
            End With
            ' Each receivable insert runs inside the same transaction as the personal payments, so
            ' a personal receivable is kept only if its payments are kept.
            sqlCmd4.ExecuteNonQuery()
          Next

          ' In the combined cash-and-personal path, each detail row receives the cash number as
          ' @nobayar and the personal number as @nobayar1 in one call.
          For i As Integer = 0 To rddetilRow.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd5 As SqlCommand = New SqlCommand()

            ' Builder 8 selects the both-numbers procedure for rd detail rows, matching the five
            ' parameters added below.
            With sqlCmd5
              .CommandText = sqlStoredProcedure8.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            ' counter identifies the row to update and is sent as decimal(18,0). It must be
            ' non-null.
            Dim _counter2 As Decimal = CDec(rddetilRow.Rows(i)("counter"))
            ' The row's updater column is sent as @updater, so each detail row can name a
            ' different user.
            Dim _updater As String = CStr(rddetilRow.Rows(i)("updater"))

            With sqlCmd5.Parameters
              ' counter is sent as decimal with precision 18 and scale 0. For example, an integer
              ' counter of 1234 is converted to 1234D by CDec and sent as 1234.
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter2))
              ' @bayar is always True. These calls only ever mark rows as paid and never clear the
              ' flag.
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              ' @nobayar is Char 15 here, although the payment insert declared VarChar 15. Both
              ' carry the same trimmed cash number.
              .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
              ' @nobayar1 carries the personal number in the same call, so one update stamps the
              ' row with both numbers at once.
              .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
              .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            ' Each detail row is updated on its own. The affected-row count from ExecuteNonQuery
            ' is not read, so the loop continues whether or not a row matched the counter.
            sqlCmd5.ExecuteNonQuery()
          Next

          ' rd drug rows are marked the same way as rd detail rows, with builder 12 and the same
          ' five parameters.
          For i As Integer = 0 To rdobatRow.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd6 As SqlCommand = New SqlCommand()

            With sqlCmd6
              .CommandText = sqlStoredProcedure12.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            ' counter and updater follow the same rules as for rd detail rows: both must be
            ' present and non-null.
            Dim _counter2 As Decimal = CDec(rdobatRow.Rows(i)("counter"))
            Dim _updater As String = CStr(rdobatRow.Rows(i)("updater"))

            With sqlCmd6.Parameters
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter2))
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
              .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
              .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            sqlCmd6.ExecuteNonQuery()
          Next


          ' The md... NoBayarNoBayar1 procedures for transactions, drugs and logistics take
          ' @usrupdate instead of @updater. The parameter names must match each procedure's own
          ' declaration.
          For i As Integer = 0 To mddetilRow.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd7 As SqlCommand = New SqlCommand()

            With sqlCmd7
              ' Builder 16 is the both-numbers md transaction procedure, the first of the three in
              ' this path that receive @usrupdate.
              .CommandText = sqlStoredProcedure16.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            Dim _counter3 As Decimal = CDec(mddetilRow.Rows(i)("counter"))
            Dim _updater As String = CStr(mddetilRow.Rows(i)("updater"))

            With sqlCmd7.Parameters
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter3))
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
              .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
              ' This procedure uses @usrupdate, while the same procedure family on the other paths
              ' takes @updater.
              .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            sqlCmd7.ExecuteNonQuery()
          Next

          ' md drug rows use builder 20 with the same @usrupdate parameter as md transaction rows.
          For i As Integer = 0 To mdobatRow.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd8 As SqlCommand = New SqlCommand()

            With sqlCmd8
              .CommandText = sqlStoredProcedure20.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            Dim _counter3 As Decimal = CDec(mdobatRow.Rows(i)("counter"))
            Dim _updater As String = CStr(mdobatRow.Rows(i)("updater"))

            With sqlCmd8.Parameters
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter3))
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
              .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
              .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            sqlCmd8.ExecuteNonQuery()
          Next

          ' rd logistics rows use builder 24 and send both numbers with @updater.
          For i As Integer = 0 To rdlogistikRow.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd9 As SqlCommand = New SqlCommand()

            With sqlCmd9
              .CommandText = sqlStoredProcedure24.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            Dim _counter4 As Decimal = CDec(rdlogistikRow.Rows(i)("counter"))
            Dim _updater As String = CStr(rdlogistikRow.Rows(i)("updater"))

            ' The rd logistics procedure in this path uses @updater, unlike the md procedures next
            ' to it.
            With sqlCmd9.Parameters
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter4))
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
              .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
              .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            sqlCmd9.ExecuteNonQuery()
          Next

          ' md logistics rows finish the combined path. The institutional block below still runs
          ' afterwards if bayarpiRow has rows.
          For i As Integer = 0 To mdlogistikRow.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd10 As SqlCommand = New SqlCommand()

            With sqlCmd10
              .CommandText = sqlStoredProcedure28.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            Dim _counter5 As Decimal = CDec(mdlogistikRow.Rows(i)("counter"))
            Dim _updater As String = CStr(mdlogistikRow.Rows(i)("updater"))

            With sqlCmd10.Parameters
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter5))
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
              .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
              ' This procedure uses @usrupdate, matching the md transaction and drug calls in this
              ' path.
              .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            sqlCmd10.ExecuteNonQuery()
          Next
        Else
          ' Reached only when bayarppRow is empty, so ppRow is never read on this path. The same
          ' cash insert and deposit logic as above follows.
          If bayarRow.Rows.Count > 0 Then '-----Pasien ASKES Non PRB
            ' Cash-only loop. Each command is built the same way as in the combined path's cash
            ' loop, so any change to columns or parameters there must be repeated here.
            For i As Integer = 0 To bayarRow.Rows.Count - 1

              '-----------INSERT Bayar
              Dim sqlCmd As SqlCommand = New SqlCommand()
              With sqlCmd
                .CommandText = sqlStoredProcedure.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = myConnection
                .Transaction = myTrans
              End With

              ' The conversion rules match the combined path: every cash column must be present
              ' and non-null, including tglkartu1 to tglkartu3.
              Dim _noreg1 As String = CStr(bayarRow.Rows(i)("noreg"))
              Dim _tglbayar1 As Date = CDate(bayarRow.Rows(i)("tglbayar"))
              Dim _jambayar1 As String = CStr(bayarRow.Rows(i)("jambayar"))
              Dim _shift1 As String = CStr((bayarRow.Rows(i)("shift")))
              Dim _kdstatusbayar1 As String = CStr(bayarRow.Rows(i)("kdstatusbayar"))
              Dim _totaltagihan1 As Decimal = CDec(bayarRow.Rows(i)("totaltagihan"))
              Dim _totaltagihan21 As Decimal = CDec(bayarRow.Rows(i)("totaltagihan2"))
              Dim _bayar11 As Decimal = CDec(bayarRow.Rows(i)("bayar1"))
              Dim _kartu11 As String = CStr((bayarRow.Rows(i)("kartu1")))
              Dim _bank11 As String = CStr((bayarRow.Rows(i)("bank1")))
              Dim _nokartu11 As String = CStr((bayarRow.Rows(i)("nokartu1")))
              Dim _tglkartu11 As Date = CDate((bayarRow.Rows(i)("tglkartu1")))
              Dim _bayar21 As Decimal = CDec(bayarRow.Rows(i)("bayar2"))
              Dim _kartu21 As String = CStr((bayarRow.Rows(i)("kartu2")))
              Dim _bank21 As String = CStr((bayarRow.Rows(i)("bank2")))
              Dim _nokartu21 As String = CStr((bayarRow.Rows(i)("nokartu2")))
              Dim _tglkartu21 As Date = CDate((bayarRow.Rows(i)("tglkartu2")))
              Dim _bayar31 As Decimal = CDec(bayarRow.Rows(i)("bayar3"))
              Dim _kartu31 As String = CStr((bayarRow.Rows(i)("kartu3")))
              Dim _bank31 As String = CStr((bayarRow.Rows(i)("bank3")))
              Dim _nokartu31 As String = CStr((bayarRow.Rows(i)("nokartu3")))
              Dim _tglkartu31 As Date = CDate((bayarRow.Rows(i)("tglkartu3")))
              Dim _bayar41 As Decimal = CDec(bayarRow.Rows(i)("bayar4"))
              Dim _kartu41 As String = CStr((bayarRow.Rows(i)("kartu4")))
              Dim _bank41 As String = CStr((bayarRow.Rows(i)("bank4")))
              Dim _nokartu41 As String = CStr((bayarRow.Rows(i)("nokartu4")))
              Dim _bayar51 As Decimal = CDec(bayarRow.Rows(i)("bayar5"))
              Dim _disc1 As Decimal = CDec(bayarRow.Rows(i)("disc"))
              Dim _kdtpdiskon1 As String = CStr((bayarRow.Rows(i)("kdtpdiskon")))
              Dim _batal1 As Boolean = CBool(bayarRow.Rows(i)("batal"))
              Dim _pembayar1 As String = CStr(bayarRow.Rows(i)("pembayar"))
              Dim _selisih1 As Decimal = CDec(bayarRow.Rows(i)("selisih"))
              Dim _otomatis1 As Boolean = CBool(bayarRow.Rows(i)("otomatis"))
              Dim _keterangan1 As String = CStr((bayarRow.Rows(i)("keterangan")))
              Dim _usrinsert1 As String = CStr((bayarRow.Rows(i)("usrinsert")))
              Dim _pemegangkartu1 As String = CStr((bayarRow.Rows(i)("pemegangkartu")))
              Dim _pemegangkartu21 As String = CStr((bayarRow.Rows(i)("pemegangkartu2")))
              Dim _pemegangkartu31 As String = CStr((bayarRow.Rows(i)("pemegangkartu3")))
              Dim _pemegangkartu41 As String = CStr((bayarRow.Rows(i)("pemegangkartu4")))
              Dim _depositin1 As Decimal = CDec(bayarRow.Rows(i)("depositin"))
              Dim _depositout1 As Decimal = CDec(bayarRow.Rows(i)("depositout"))
              Dim _voucher1 As Decimal = CDec(bayarRow.Rows(i)("voucher"))
              Dim _gratisvoucher1 As Decimal = CDec(bayarRow.Rows(i)("gratisvoucher"))
              Dim _pembulatan1 As Decimal = CDec(bayarRow.Rows(i)("pembulatan"))

              With sqlCmd.Parameters
                ' Every cash row in this path also shares noBayarBaru.
                .Add(New SqlParameter("@noBayar", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
                .Add(New SqlParameter("@noReg", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noreg1))
                .Add(New SqlParameter("@tglBayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglbayar1))
                .Add(New SqlParameter("@jamBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jambayar1))
                .Add(New SqlParameter("@shift", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _shift1))
                .Add(New SqlParameter("@kdStatusBayar", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdstatusbayar1))
                .Add(New SqlParameter("@totalTagihan", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _totaltagihan1))
                .Add(New SqlParameter("@totalTagihan2", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _totaltagihan21))
                .Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar11))
                .Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu11))
                .Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank11))
                .Add(New SqlParameter("@noKartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu11))
                .Add(New SqlParameter("@tglKartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu11))
                .Add(New SqlParameter("@bayar2", SqlDbType.Money, 10, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar21))
                .Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu21))
                .Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank21))
                .Add(New SqlParameter("@noKartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu21))
                .Add(New SqlParameter("@tglKartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu21))
                .Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar31))
                .Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu31))
                .Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank31))
                .Add(New SqlParameter("@noKartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu31))
                .Add(New SqlParameter("@tglKartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu31))
                .Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar41))
                .Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu41))
                .Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank41))
                .Add(New SqlParameter("@noKartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu41))
                .Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar51))
                .Add(New SqlParameter("@disc", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _disc1))
                .Add(New SqlParameter("@kdtpdiskon", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdtpdiskon1))
                .Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal1))
                .Add(New SqlParameter("@pembayar", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pembayar1))
                .Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _selisih1))
                .Add(New SqlParameter("@otomatis", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _otomatis1))
                .Add(New SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _keterangan1))
                .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _usrinsert1))
                .Add(New SqlParameter("@pemegangkartu", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu1))
                .Add(New SqlParameter("@pemegangkartu2", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu21))
                .Add(New SqlParameter("@pemegangkartu3", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu31))
                .Add(New SqlParameter("@pemegangkartu4", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu41))
                ' Decimal inference applies here too, so the deposit amounts are sent as decimal
                ' and not as money.
                .Add("@depositin", _depositin1)
                .Add("@depositout", _depositout1)
                .Add(New SqlParameter("@Voucher", _voucher1))
                .Add(New SqlParameter("@gratisvoucher", _gratisvoucher1))
                .Add(New SqlParameter("@pembulatan", _pembulatan1))
              End With
              ' Runs the cash insert for this path. The deposit check for the same row follows
              ' immediately, so each row's payment and deposit go out one after the other.
              sqlCmd.ExecuteNonQuery()

              ' This is the same deposit rule as the combined path: a deposit row is written only
              ' when depositin or depositout is above zero.
              If _depositin1 > 0 Or _depositout1 > 0 Then
                '-----------INSERT DEPOSIT
                Dim sqlCmd2 As SqlCommand = New SqlCommand()
                ' This is the same deposit command as in the combined path, sharing myTrans.
                With sqlCmd2
                  .CommandText = sqlStoredProcedure2.ToString
                  .CommandType = CommandType.StoredProcedure
                  .Connection = myConnection
                  .Transaction = myTrans
                  .Parameters.Add("@noreg", _noreg1)
                  .Parameters.Add("@tgl", _tglbayar1)
                  ' Deposit rows are linked to noBayarBaru just as in the combined path.
                  .Parameters.Add("@nobayar", noBayarBaru)
                  .Parameters.Add("@depositin", _depositin1)
                  .Parameters.Add("@depositout", _depositout1)
                  .Parameters.Add("@usrinsert", _usrinsert1)
                  .ExecuteNonQuery()
                End With
              End If
            Next

            ' Only the cash number is written here. These procedures take no @nobayar1.
            For i As Integer = 0 To rddetilRow.Rows.Count - 1

              '-----------UPDATE NOBAYAR
              Dim sqlCmd5 As SqlCommand = New SqlCommand()

              With sqlCmd5
                ' This is procedure 7, the plain UpdateNoBayar variant for rd detail rows.
                .CommandText = sqlStoredProcedure7.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = myConnection
                .Transaction = myTrans
              End With

              ' The cash-only detail updates send four parameters, one fewer than the combined
              ' path, because the plain procedures take no @nobayar1.
              Dim _counter2 As Decimal = CDec(rddetilRow.Rows(i)("counter"))
              Dim _updater As String = CStr(rddetilRow.Rows(i)("updater"))

              With sqlCmd5.Parameters
                .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter2))
                .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                ' Only the cash number stamps the row. No personal number is created for use on
                ' this path.
                .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
                .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
              End With
              sqlCmd5.ExecuteNonQuery()
            Next

            ' rd drug rows in the cash-only path use builder 11.
            For i As Integer = 0 To rdobatRow.Rows.Count - 1

              '-----------UPDATE NOBAYAR
              Dim sqlCmd6 As SqlCommand = New SqlCommand()

              With sqlCmd6
                .CommandText = sqlStoredProcedure11.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = myConnection
                .Transaction = myTrans
              End With

              Dim _counter2 As Decimal = CDec(rdobatRow.Rows(i)("counter"))
              Dim _updater As String = CStr(rdobatRow.Rows(i)("updater"))

              With sqlCmd6.Parameters
                .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter2))
                .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
                .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
              End With
              sqlCmd6.ExecuteNonQuery()
            Next

            ' md transaction rows use builder 15, which takes @updater, unlike builder 16 in the
            ' combined path.
            For i As Integer = 0 To mddetilRow.Rows.Count - 1

              '-----------UPDATE NOBAYAR
              Dim sqlCmd7 As SqlCommand = New SqlCommand()

              With sqlCmd7
                .CommandText = sqlStoredProcedure15.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = myConnection
                .Transaction = myTrans
              End With

              Dim _counter3 As Decimal = CDec(mddetilRow.Rows(i)("counter"))
              Dim _updater As String = CStr(mddetilRow.Rows(i)("updater"))

              With sqlCmd7.Parameters
                .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter3))
                .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
                .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
              End With
              sqlCmd7.ExecuteNonQuery()
            Next

            ' md drug rows use builder 19, also with @updater.
            For i As Integer = 0 To mdobatRow.Rows.Count - 1

              '-----------UPDATE NOBAYAR
              Dim sqlCmd8 As SqlCommand = New SqlCommand()

              With sqlCmd8
                .CommandText = sqlStoredProcedure19.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = myConnection
                .Transaction = myTrans
              End With

              Dim _counter3 As Decimal = CDec(mdobatRow.Rows(i)("counter"))
              Dim _updater As String = CStr(mdobatRow.Rows(i)("updater"))

              With sqlCmd8.Parameters
                .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter3))
                .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
                .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
              End With
              sqlCmd8.ExecuteNonQuery()
            Next

            ' rd logistics rows use builder 23 with the cash number only.
            For i As Integer = 0 To rdlogistikRow.Rows.Count - 1

              '-----------UPDATE NOBAYAR
              Dim sqlCmd9 As SqlCommand = New SqlCommand()

              With sqlCmd9
                .CommandText = sqlStoredProcedure23.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = myConnection
                .Transaction = myTrans
              End With

              Dim _counter4 As Decimal = CDec(rdlogistikRow.Rows(i)("counter"))
              Dim _updater As String = CStr(rdlogistikRow.Rows(i)("updater"))

              With sqlCmd9.Parameters
                .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter4))
                .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
                .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
              End With
              sqlCmd9.ExecuteNonQuery()
            Next

            ' md logistics rows use builder 27 with @updater. This is the last cash-only step
            ' before the institutional block.
            For i As Integer = 0 To mdlogistikRow.Rows.Count - 1

              '-----------UPDATE NOBAYAR
              Dim sqlCmd10 As SqlCommand = New SqlCommand()

              With sqlCmd10
                .CommandText = sqlStoredProcedure27.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = myConnection
                .Transaction = myTrans
              End With

              Dim _counter5 As Decimal = CDec(mdlogistikRow.Rows(i)("counter"))
              Dim _updater As String = CStr(mdlogistikRow.Rows(i)("updater"))

              With sqlCmd10.Parameters
                .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter5))
                .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarBaru))
                .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
              End With
              sqlCmd10.ExecuteNonQuery()
            Next
          Else
            ' Reached only when bayarRow is empty. No cash payment or deposit is written, and the
            ' detail rows get only the personal number.
            If bayarppRow.Rows.Count > 0 Then '-----Pasien Personal
              '-----------INSERT PIUTANG PRIBADI
              For i As Integer = 0 To bayarppRow.Rows.Count - 1

                '-----------INSERT PENUNJANG
                Dim sqlCmd3 As SqlCommand = New SqlCommand()

                ' Personal-only path. No cash command is built, so the first statement sent is a
                ' personal payment insert.
                With sqlCmd3
                  .CommandText = sqlStoredProcedure3.ToString
                  .CommandType = CommandType.StoredProcedure
                  .Connection = myConnection
                  .Transaction = myTrans
                End With

                ' The conversions are the same as in the combined path's personal loop, so the two
                ' copies must be kept in step.
                Dim _noreg2 As String = CStr(bayarppRow.Rows(i)("noreg"))
                Dim _tglbayar2 As Date = CDate(bayarppRow.Rows(i)("tglbayar"))
                Dim _jambayar2 As String = CStr(bayarppRow.Rows(i)("jambayar"))
                Dim _shift2 As String = CStr((bayarppRow.Rows(i)("shift")))
                Dim _kdstatusbayar2 As String = CStr(bayarppRow.Rows(i)("kdstatusbayar"))
                Dim _totaltagihan2 As Decimal = CDec(bayarppRow.Rows(i)("totaltagihan"))
                Dim _totaltagihan22 As Decimal = CDec(bayarppRow.Rows(i)("totaltagihan2"))
                Dim _bayar12 As Decimal = CDec(bayarppRow.Rows(i)("bayar1"))
                Dim _kartu12 As String = CStr((bayarppRow.Rows(i)("kartu1")))
                Dim _bank12 As String = CStr((bayarppRow.Rows(i)("bank1")))
                Dim _nokartu12 As String = CStr((bayarppRow.Rows(i)("nokartu1")))
                Dim _tglkartu12 As Date = CDate((bayarppRow.Rows(i)("tglkartu1")))
                Dim _bayar22 As Decimal = CDec(bayarppRow.Rows(i)("bayar2"))
                Dim _kartu22 As String = CStr((bayarppRow.Rows(i)("kartu2")))
                Dim _bank22 As String = CStr((bayarppRow.Rows(i)("bank2")))
                Dim _nokartu22 As String = CStr((bayarppRow.Rows(i)("nokartu2")))
                Dim _tglkartu22 As Date = CDate((bayarppRow.Rows(i)("tglkartu2")))
                Dim _bayar32 As Decimal = CDec(bayarppRow.Rows(i)("bayar3"))
                Dim _kartu32 As String = CStr((bayarppRow.Rows(i)("kartu3")))
                Dim _bank32 As String = CStr((bayarppRow.Rows(i)("bank3")))
                Dim _nokartu32 As String = CStr((bayarppRow.Rows(i)("nokartu3")))
                Dim _tglkartu32 As Date = CDate((bayarppRow.Rows(i)("tglkartu3")))
                Dim _bayar42 As Decimal = CDec(bayarppRow.Rows(i)("bayar4"))
                Dim _kartu42 As String = CStr((bayarppRow.Rows(i)("kartu4")))
                Dim _bank42 As String = CStr((bayarppRow.Rows(i)("bank4")))
                Dim _nokartu42 As String = CStr((bayarppRow.Rows(i)("nokartu4")))
                Dim _bayar52 As Decimal = CDec(bayarppRow.Rows(i)("bayar5"))
                Dim _disc2 As Decimal = CDec(bayarppRow.Rows(i)("disc"))
                Dim _kdtpdiskon2 As String = CStr((bayarppRow.Rows(i)("kdtpdiskon")))
                Dim _batal2 As Boolean = CBool(bayarppRow.Rows(i)("batal"))
                Dim _pembayar2 As String = CStr(bayarppRow.Rows(i)("pembayar"))
                Dim _selisih2 As Decimal = CDec(bayarppRow.Rows(i)("selisih"))
                Dim _otomatis2 As Boolean = CBool(bayarppRow.Rows(i)("otomatis"))
                Dim _keterangan2 As String = CStr((bayarppRow.Rows(i)("keterangan")))
                Dim _usrinsert2 As String = CStr((bayarppRow.Rows(i)("usrinsert")))
                Dim _pemegangkartu2 As String = String.Empty
                Dim _pemegangkartu22 As String = String.Empty
                Dim _pemegangkartu32 As String = String.Empty
                Dim _pemegangkartu42 As String = String.Empty
                Dim _depositin2 As Decimal = CDec(bayarppRow.Rows(i)("depositin"))
                Dim _depositout2 As Decimal = CDec(bayarppRow.Rows(i)("depositout"))
                Dim _voucher2 As Decimal = CDec(bayarppRow.Rows(i)("voucher"))
                Dim _gratisvoucher2 As Decimal = CDec(bayarppRow.Rows(i)("gratisvoucher"))
                Dim _pembulatan2 As Decimal = CDec(bayarppRow.Rows(i)("pembulatan"))

                With sqlCmd3.Parameters
                  ' noBayarPP is the only payment number this path writes to the payment table.
                  .Add(New SqlParameter("@noBayar", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
                  .Add(New SqlParameter("@noReg", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noreg2))
                  .Add(New SqlParameter("@tglBayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglbayar2))
                  .Add(New SqlParameter("@jamBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jambayar2))
                  .Add(New SqlParameter("@shift", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _shift2))
                  .Add(New SqlParameter("@kdStatusBayar", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdstatusbayar2))
                  .Add(New SqlParameter("@totalTagihan", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _totaltagihan2))
                  .Add(New SqlParameter("@totalTagihan2", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _totaltagihan22))
                  .Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar12))
                  .Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu12))
                  .Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank12))
                  .Add(New SqlParameter("@noKartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu12))
                  .Add(New SqlParameter("@tglKartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu12))
                  .Add(New SqlParameter("@bayar2", SqlDbType.Money, 10, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar22))
                  .Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu22))
                  .Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank22))
                  .Add(New SqlParameter("@noKartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu22))
                  .Add(New SqlParameter("@tglKartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu22))
                  .Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar32))
                  .Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu32))
                  .Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank32))
                  .Add(New SqlParameter("@noKartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu32))
                  .Add(New SqlParameter("@tglKartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu32))
                  .Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar42))
                  .Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu42))
                  .Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank42))
                  .Add(New SqlParameter("@noKartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu42))
                  .Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar52))
                  .Add(New SqlParameter("@disc", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _disc2))
                  .Add(New SqlParameter("@kdtpdiskon", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdtpdiskon2))
                  .Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal2))
                  .Add(New SqlParameter("@pembayar", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pembayar2))
                  .Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _selisih2))
                  .Add(New SqlParameter("@otomatis", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _otomatis2))
                  .Add(New SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _keterangan2))
                  .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _usrinsert2))
                  .Add(New SqlParameter("@pemegangkartu", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu2))
                  .Add(New SqlParameter("@pemegangkartu2", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu22))
                  .Add(New SqlParameter("@pemegangkartu3", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu32))
                  .Add(New SqlParameter("@pemegangkartu4", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu42))
                  ' The deposit amounts are again typed by AddWithValue as decimal.
                  .AddWithValue("@depositin", _depositin2)
                  .AddWithValue("@depositout", _depositout2)
                  .Add(New SqlParameter("@Voucher", _voucher2))
                  .Add(New SqlParameter("@gratisvoucher", _gratisvoucher2))
                  .Add(New SqlParameter("@pembulatan", _pembulatan2))
                End With
                sqlCmd3.ExecuteNonQuery()
              Next

              ' The personal receivable numbering is the same as in the combined path: @nopiutang
              ' is noBayarPP.
              For i As Integer = 0 To ppRow.Rows.Count - 1

                '-----------INSERT PIUTANG PRIBADI
                Dim sqlCmd4 As SqlCommand = New SqlCommand()

                With sqlCmd4
                  ' Builder 5 is used again, once per ppRow row, after all personal payment rows.
                  .CommandText = sqlStoredProcedure5.ToString
                  .CommandType = CommandType.StoredProcedure
                  .Connection = myConnection
                  .Transaction = myTrans
                End With

                Dim _tglpiutang As Date = CDate(ppRow.Rows(i)("tglpiutang"))
                Dim _noreg As String = CStr(ppRow.Rows(i)("noreg"))
                Dim _totpiutang As Decimal = CDec(ppRow.Rows(i)("totpiutang"))
                Dim _norm As String = CStr(ppRow.Rows(i)("norm"))
                Dim _updater As String = CStr(ppRow.Rows(i)("updater"))
                Dim _kdinstansi As String = CStr(ppRow.Rows(i)("kdinstansi"))
                Dim _app As String = CStr(ppRow.Rows(i)("app"))

                With sqlCmd4.Parameters
                  .Add(New SqlParameter("@nopiutang", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, noBayarPP))
                  .Add(New SqlParameter("@tglpiutang", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _tglpiutang))
                  .Add(New SqlParameter("@noreg", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _noreg))
                  .Add(New SqlParameter("@totpiutang", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), Nothing, DataRowVersion.Proposed, _totpiutang))
                  .Add(New SqlParameter("@tempo", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(4, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, 0))
                  .Add(New SqlParameter("@norm", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _norm))
                  .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _updater))
                  .Add(New SqlParameter("@app", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _app))
                End With
                sqlCmd4.ExecuteNonQuery()
              Next

              ' Only @nobayar1 is sent here. These ...UpdateNoBayar1 procedures take no cash
              ' number.
              For i As Integer = 0 To rddetilRow.Rows.Count - 1

                '-----------UPDATE NOBAYAR
                Dim sqlCmd5 As SqlCommand = New SqlCommand()

                With sqlCmd5
                  ' Builder 9 is the personal-only rd detail procedure.
                  .CommandText = sqlStoredProcedure9.ToString
                  .CommandType = CommandType.StoredProcedure
                  .Connection = myConnection
                  .Transaction = myTrans
                End With

                Dim _counter2 As Decimal = CDec(rddetilRow.Rows(i)("counter"))
                Dim _updater As String = CStr(rddetilRow.Rows(i)("updater"))

                With sqlCmd5.Parameters
                  .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter2))
                  .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                  .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
                  .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                End With
                sqlCmd5.ExecuteNonQuery()
              Next

              For i As Integer = 0 To rdobatRow.Rows.Count - 1

                '-----------UPDATE NOBAYAR
                Dim sqlCmd6 As SqlCommand = New SqlCommand()

                With sqlCmd6
                  ' Builder 13 is used for rd drug rows in the personal-only path.
                  .CommandText = sqlStoredProcedure13.ToString
                  .CommandType = CommandType.StoredProcedure
                  .Connection = myConnection
                  .Transaction = myTrans
                End With

                Dim _counter2 As Decimal = CDec(rdobatRow.Rows(i)("counter"))
                Dim _updater As String = CStr(rdobatRow.Rows(i)("updater"))

                With sqlCmd6.Parameters
                  .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter2))
                  .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                  .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
                  .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                End With
                sqlCmd6.ExecuteNonQuery()
              Next

              For i As Integer = 0 To mddetilRow.Rows.Count - 1

                '-----------UPDATE NOBAYAR
                Dim sqlCmd7 As SqlCommand = New SqlCommand()

                With sqlCmd7
                  ' Builder 17 takes @updater in this path, whereas builder 16 in the combined
                  ' path takes @usrupdate. The name must match whichever procedure is called.
                  .CommandText = sqlStoredProcedure17.ToString
                  .CommandType = CommandType.StoredProcedure
                  .Connection = myConnection
                  .Transaction = myTrans
                End With

                Dim _counter3 As Decimal = CDec(mddetilRow.Rows(i)("counter"))
                Dim _updater As String = CStr(mddetilRow.Rows(i)("updater"))

                With sqlCmd7.Parameters
                  .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter3))
                  .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                  .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
                  .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                End With
                sqlCmd7.ExecuteNonQuery()
              Next

              For i As Integer = 0 To mdobatRow.Rows.Count - 1

                '-----------UPDATE NOBAYAR
                Dim sqlCmd8 As SqlCommand = New SqlCommand()

                With sqlCmd8
                  ' Builder 21 is used for md drug rows, also with @updater.
                  .CommandText = sqlStoredProcedure21.ToString
                  .CommandType = CommandType.StoredProcedure
                  .Connection = myConnection
                  .Transaction = myTrans
                End With

                Dim _counter3 As Decimal = CDec(mdobatRow.Rows(i)("counter"))
                Dim _updater As String = CStr(mdobatRow.Rows(i)("updater"))

                With sqlCmd8.Parameters
                  .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter3))
                  .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                  .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
                  .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                End With
                sqlCmd8.ExecuteNonQuery()
              Next

              For i As Integer = 0 To rdlogistikRow.Rows.Count - 1

                '-----------UPDATE NOBAYAR
                Dim sqlCmd9 As SqlCommand = New SqlCommand()

                With sqlCmd9
                  ' Builder 25 is used for rd logistics rows with the personal number only.
                  .CommandText = sqlStoredProcedure25.ToString
                  .CommandType = CommandType.StoredProcedure
                  .Connection = myConnection
                  .Transaction = myTrans
                End With

                Dim _counter4 As Decimal = CDec(rdlogistikRow.Rows(i)("counter"))
                Dim _updater As String = CStr(rdlogistikRow.Rows(i)("updater"))

                With sqlCmd9.Parameters
                  .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter4))
                  .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                  .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
                  .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                End With
                sqlCmd9.ExecuteNonQuery()
              Next

              For i As Integer = 0 To mdlogistikRow.Rows.Count - 1

                '-----------UPDATE NOBAYAR
                Dim sqlCmd10 As SqlCommand = New SqlCommand()

                With sqlCmd10
                  ' Builder 29 is used for md logistics rows with @updater, and ends the
                  ' personal-only path.
                  .CommandText = sqlStoredProcedure29.ToString
                  .CommandType = CommandType.StoredProcedure
                  .Connection = myConnection
                  .Transaction = myTrans
                End With

                Dim _counter5 As Decimal = CDec(mdlogistikRow.Rows(i)("counter"))
                Dim _updater As String = CStr(mdlogistikRow.Rows(i)("updater"))

                With sqlCmd10.Parameters
                  .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter5))
                  .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
                  .Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPP))
                  .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                End With
                sqlCmd10.ExecuteNonQuery()
              Next

            End If
          End If
        End If

        ' This part runs after and independently of the If/Else above. With cash, personal and
        ' institutional rows all present, all three numbers are written. piRow and the five _ins
        ' tables are read only when bayarpiRow has rows; otherwise they are ignored even if they
        ' contain rows.
        If bayarpiRow.Rows.Count > 0 Then
          ' One insert runs per institutional payment row, all under noBayarPI. This loop runs
          ' after whichever cash or personal branch was taken, provided no earlier statement
          ' threw.
          For i As Integer = 0 To bayarpiRow.Rows.Count - 1

            '-----------INSERT Bayar PIUTANG INSTANSI
            Dim sqlCmd11 As SqlCommand = New SqlCommand()

            With sqlCmd11
              ' Institutional payments also go through sprd_Bayar_Insert, under noBayarPI.
              .CommandText = sqlStoredProcedure4.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            ' The institutional rows need the same columns as personal rows, and none of them may
            ' be null.
            Dim _noreg3 As String = CStr(bayarpiRow.Rows(i)("noreg"))
            ' tglbayar and the card dates must convert with CDate here too, or the whole call
            ' rolls back, including cash and personal work.
            Dim _tglbayar3 As Date = CDate(bayarpiRow.Rows(i)("tglbayar"))
            Dim _jambayar3 As String = CStr(bayarpiRow.Rows(i)("jambayar"))
            Dim _shift3 As String = CStr((bayarpiRow.Rows(i)("shift")))
            Dim _kdstatusbayar3 As String = CStr(bayarpiRow.Rows(i)("kdstatusbayar"))
            Dim _totaltagihan3 As Decimal = CDec(bayarpiRow.Rows(i)("totaltagihan"))
            Dim _totaltagihan23 As Decimal = CDec(bayarpiRow.Rows(i)("totaltagihan2"))
            Dim _bayar13 As Decimal = CDec(bayarpiRow.Rows(i)("bayar1"))
            Dim _kartu13 As String = CStr((bayarpiRow.Rows(i)("kartu1")))
            Dim _bank13 As String = CStr((bayarpiRow.Rows(i)("bank1")))
            Dim _nokartu13 As String = CStr((bayarpiRow.Rows(i)("nokartu1")))
            Dim _tglkartu13 As Date = CDate((bayarpiRow.Rows(i)("tglkartu1")))
            Dim _bayar23 As Decimal = CDec(bayarpiRow.Rows(i)("bayar2"))
            Dim _kartu23 As String = CStr((bayarpiRow.Rows(i)("kartu2")))
            Dim _bank23 As String = CStr((bayarpiRow.Rows(i)("bank2")))
            Dim _nokartu23 As String = CStr((bayarpiRow.Rows(i)("nokartu2")))
            Dim _tglkartu23 As Date = CDate((bayarpiRow.Rows(i)("tglkartu2")))
            Dim _bayar33 As Decimal = CDec(bayarpiRow.Rows(i)("bayar3"))
            Dim _kartu33 As String = CStr((bayarpiRow.Rows(i)("kartu3")))
            Dim _bank33 As String = CStr((bayarpiRow.Rows(i)("bank3")))
            Dim _nokartu33 As String = CStr((bayarpiRow.Rows(i)("nokartu3")))
            Dim _tglkartu33 As Date = CDate((bayarpiRow.Rows(i)("tglkartu3")))
            Dim _bayar43 As Decimal = CDec(bayarpiRow.Rows(i)("bayar4"))
            Dim _kartu43 As String = CStr((bayarpiRow.Rows(i)("kartu4")))
            Dim _bank43 As String = CStr((bayarpiRow.Rows(i)("bank4")))
            Dim _nokartu43 As String = CStr((bayarpiRow.Rows(i)("nokartu4")))
            Dim _bayar53 As Decimal = CDec(bayarpiRow.Rows(i)("bayar5"))
            Dim _disc3 As Decimal = CDec(bayarpiRow.Rows(i)("disc"))
            Dim _kdtpdiskon3 As String = CStr((bayarpiRow.Rows(i)("kdtpdiskon")))
            Dim _batal3 As Boolean = CBool(bayarpiRow.Rows(i)("batal"))
            Dim _pembayar3 As String = CStr(bayarpiRow.Rows(i)("pembayar"))
            Dim _selisih3 As Decimal = CDec(bayarpiRow.Rows(i)("selisih"))
            Dim _otomatis3 As Boolean = CBool(bayarpiRow.Rows(i)("otomatis"))
            Dim _keterangan3 As String = CStr((bayarpiRow.Rows(i)("keterangan")))
            Dim _usrinsert3 As String = CStr((bayarpiRow.Rows(i)("usrinsert")))
            ' Card-holder names are always sent empty for institutional payments.
            Dim _pemegangkartu3 As String = String.Empty
            Dim _pemegangkartu23 As String = String.Empty
            Dim _pemegangkartu33 As String = String.Empty
            Dim _pemegangkartu43 As String = String.Empty
            Dim _depositin3 As Decimal = CDec(bayarpiRow.Rows(i)("depositin"))
            Dim _depositout3 As Decimal = CDec(bayarpiRow.Rows(i)("depositout"))
            Dim _voucher3 As Decimal = CDec(bayarpiRow.Rows(i)("voucher"))
            Dim _gratisvoucher3 As Decimal = CDec(bayarpiRow.Rows(i)("gratisvoucher"))
            Dim _pembulatan3 As Decimal = CDec(bayarpiRow.Rows(i)("pembulatan"))

            With sqlCmd11.Parameters
              ' All institutional payment rows share noBayarPI, which also becomes @nopiutang and,
              ' for the _ins tables, @nobayar2.
              .Add(New SqlParameter("@noBayar", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPI))
              ' @noReg is the institutional row's own registration number.
              .Add(New SqlParameter("@noReg", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noreg3))
              .Add(New SqlParameter("@tglBayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglbayar3))
              .Add(New SqlParameter("@jamBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _jambayar3))
              .Add(New SqlParameter("@shift", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _shift3))
              .Add(New SqlParameter("@kdStatusBayar", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdstatusbayar3))
              .Add(New SqlParameter("@totalTagihan", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _totaltagihan3))
              .Add(New SqlParameter("@totalTagihan2", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _totaltagihan23))
              .Add(New SqlParameter("@bayar1", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar13))
              .Add(New SqlParameter("@kartu1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu13))
              .Add(New SqlParameter("@bank1", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank13))
              .Add(New SqlParameter("@noKartu1", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu13))
              .Add(New SqlParameter("@tglKartu1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu13))
              .Add(New SqlParameter("@bayar2", SqlDbType.Money, 10, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar23))
              .Add(New SqlParameter("@kartu2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu23))
              .Add(New SqlParameter("@bank2", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank23))
              .Add(New SqlParameter("@noKartu2", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu23))
              .Add(New SqlParameter("@tglKartu2", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu23))
              .Add(New SqlParameter("@bayar3", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar33))
              .Add(New SqlParameter("@kartu3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu33))
              .Add(New SqlParameter("@bank3", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank33))
              .Add(New SqlParameter("@noKartu3", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu33))
              .Add(New SqlParameter("@tglKartu3", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglkartu33))
              .Add(New SqlParameter("@bayar4", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar43))
              .Add(New SqlParameter("@kartu4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kartu43))
              .Add(New SqlParameter("@bank4", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bank43))
              .Add(New SqlParameter("@noKartu4", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nokartu43))
              .Add(New SqlParameter("@bayar5", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _bayar53))
              .Add(New SqlParameter("@disc", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _disc3))
              .Add(New SqlParameter("@kdtpdiskon", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdtpdiskon3))
              .Add(New SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal3))
              .Add(New SqlParameter("@pembayar", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pembayar3))
              .Add(New SqlParameter("@selisih", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _selisih3))
              .Add(New SqlParameter("@otomatis", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _otomatis3))
              .Add(New SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _keterangan3))
              .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _usrinsert3))
              .Add(New SqlParameter("@pemegangkartu", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu3))
              .Add(New SqlParameter("@pemegangkartu2", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu23))
              .Add(New SqlParameter("@pemegangkartu3", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu33))
              .Add(New SqlParameter("@pemegangkartu4", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _pemegangkartu43))
              ' The deposit amounts are typed by inference as decimal, as in the other two payment
              ' loops.
              .AddWithValue("@depositin", _depositin3)
              .AddWithValue("@depositout", _depositout3)
              .Add(New SqlParameter("@Voucher", _voucher3))
              .Add(New SqlParameter("@gratisvoucher", _gratisvoucher3))
              .Add(New SqlParameter("@pembulatan", _pembulatan3))
            End With
            ' Sends the institutional insert. A failure here also rolls back any cash or personal
            ' work already done in this call.
            sqlCmd11.ExecuteNonQuery()
          Next

          ' piRow is posted only when bayarpiRow has rows. Each institutional receivable row gets
          ' noBayarPI as its number.
          For i As Integer = 0 To piRow.Rows.Count - 1

            '-----------INSERT PIUTANG INSTANSI
            Dim sqlCmd25 As SqlCommand = New SqlCommand()

            With sqlCmd25
              ' Builder 6 names the institutional receivable insert, run once per piRow row.
              .CommandText = sqlStoredProcedure6.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            ' Every column read from piRow must be present and non-null.
            Dim _tglpiutang As Date = CDate(piRow.Rows(i)("tglpiutang"))
            Dim _noreg As String = CStr(piRow.Rows(i)("noreg"))
            ' The institution code read here is passed on as @kdinstansi. The personal receivable
            ' insert has no parameter for it.
            Dim _kdinstansi As String = CStr(piRow.Rows(i)("kdinstansi"))
            Dim _totpiutang As Decimal = CDec(piRow.Rows(i)("totpiutang"))
            Dim _norm As String = CStr(piRow.Rows(i)("norm"))
            Dim _updater As String = CStr(piRow.Rows(i)("updater"))
            Dim _app As String = CStr(piRow.Rows(i)("app"))

            With sqlCmd25.Parameters
              .Add(New SqlParameter("@nopiutang", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, noBayarPI))
              .Add(New SqlParameter("@tglpiutang", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _tglpiutang))
              ' The institution code is sent as VarChar of at most 10 characters.
              .Add(New SqlParameter("@kdinstansi", SqlDbType.VarChar, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _kdinstansi))
              .Add(New SqlParameter("@totpiutang", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), Nothing, DataRowVersion.Proposed, _totpiutang))
              .Add(New SqlParameter("@tempo", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(4, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, 0))
              ' This procedure receives @noreg as Char, while the personal receivable receives it
              ' as VarChar.
              .Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _noreg))
              ' As with personal receivables, the row's updater column is sent as @usrinsert.
              .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _updater))
              .Add(New SqlParameter("@app", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Proposed, _app))
            End With
            ' Receivables follow every institutional payment insert, in the same order as on the
            ' personal side.
            sqlCmd25.ExecuteNonQuery()

          Next

          ' The _ins tables are marked only with the institutional number, through the
          ' ...UpdateNoBayar2 procedures, which take @nobayar2 and no cash or personal number.
          For i As Integer = 0 To rddetilRow_ins.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd_00 As SqlCommand = New SqlCommand()

            With sqlCmd_00
              ' Builder 10 marks rd detail rows listed in rddetilRow_ins.
              .CommandText = sqlStoredProcedure10.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            ' counter and updater must be present and non-null in every _ins table row.
            Dim _counter2 As Decimal = CDec(rddetilRow_ins.Rows(i)("counter"))
            Dim _updater As String = CStr(rddetilRow_ins.Rows(i)("updater"))

            With sqlCmd_00.Parameters
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter2))
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              ' Only the institutional number goes into these updates.
              .Add(New SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPI))
              .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            sqlCmd_00.ExecuteNonQuery()

          Next
          ' rd drug rows from rdobatRow_ins use builder 14.
          For i As Integer = 0 To rdobatRow_ins.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd_10 As SqlCommand = New SqlCommand()

            With sqlCmd_10
              .CommandText = sqlStoredProcedure14.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            Dim _counter2 As Decimal = CDec(rdobatRow_ins.Rows(i)("counter"))
            Dim _updater As String = CStr(rdobatRow_ins.Rows(i)("updater"))

            With sqlCmd_10.Parameters
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter2))
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              .Add(New SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPI))
              .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            sqlCmd_10.ExecuteNonQuery()

          Next

          ' md transaction rows from mddetilRow_ins use builder 18 with @updater.
          For i As Integer = 0 To mddetilRow_ins.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd_20 As SqlCommand = New SqlCommand()

            With sqlCmd_20
              .CommandText = sqlStoredProcedure18.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            Dim _counter3 As Decimal = CDec(mddetilRow_ins.Rows(i)("counter"))
            Dim _updater As String = CStr(mddetilRow_ins.Rows(i)("updater"))

            With sqlCmd_20.Parameters
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter3))
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              .Add(New SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPI))
              .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            sqlCmd_20.ExecuteNonQuery()

          Next

          ' md drug rows from mdobatRow_ins use builder 22.
          For i As Integer = 0 To mdobatRow_ins.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd_30 As SqlCommand = New SqlCommand()

            With sqlCmd_30
              .CommandText = sqlStoredProcedure22.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            Dim _counter3 As Decimal = CDec(mdobatRow_ins.Rows(i)("counter"))
            Dim _updater As String = CStr(mdobatRow_ins.Rows(i)("updater"))

            With sqlCmd_30.Parameters
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter3))
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              .Add(New SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPI))
              .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            sqlCmd_30.ExecuteNonQuery()

          Next

          ' rd logistics rows from rdlogistikRow_ins use builder 26.
          For i As Integer = 0 To rdlogistikRow_ins.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd_40 As SqlCommand = New SqlCommand()

            With sqlCmd_40
              .CommandText = sqlStoredProcedure26.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            Dim _counter4 As Decimal = CDec(rdlogistikRow_ins.Rows(i)("counter"))
            Dim _updater As String = CStr(rdlogistikRow_ins.Rows(i)("updater"))

            With sqlCmd_40.Parameters
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter4))
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              .Add(New SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPI))
              .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            sqlCmd_40.ExecuteNonQuery()

          Next

          ' md logistics rows from mdlogistikRow_ins use builder 30. This is the last database
          ' call before the commit.
          For i As Integer = 0 To mdlogistikRow_ins.Rows.Count - 1

            '-----------UPDATE NOBAYAR
            Dim sqlCmd_50 As SqlCommand = New SqlCommand()

            With sqlCmd_50
              .CommandText = sqlStoredProcedure30.ToString
              .CommandType = CommandType.StoredProcedure
              .Connection = myConnection
              .Transaction = myTrans
            End With

            Dim _counter5 As Decimal = CDec(mdlogistikRow_ins.Rows(i)("counter"))
            Dim _updater As String = CStr(mdlogistikRow_ins.Rows(i)("updater"))

            With sqlCmd_50.Parameters
              .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter5))
              .Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, True))
              .Add(New SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, noBayarPI))
              .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            End With
            sqlCmd_50.ExecuteNonQuery()

          Next
        End If

        ' Nothing is persisted until this point. A failure in any earlier loop leaves no payment,
        ' deposit, receivable or paid flag behind.
        myTrans.Commit()
        ' The return value gives priority to cash, then personal, then institutional. For example,
        ' with cash and institutional rows both posted, the caller gets noBayarBaru and has no way
        ' to get noBayarPI from this call. With all three payment tables empty, the transaction
        ' commits nothing and the function returns Nothing.
        If bayarRow.Rows.Count > 0 Then
          ' Both parts of noBayarBaru were trimmed when it was built, so this Trim returns the
          ' same value that was sent to the database.
          oReturnValue = noBayarBaru.Trim()
        Else
          If bayarppRow.Rows.Count > 0 Then
            ' This number is returned when no cash rows exist. The same string was used as the
            ' personal receivable number, so the caller can use it for both records.
            oReturnValue = noBayarPP.Trim()
          Else
            If bayarpiRow.Rows.Count > 0 Then
              ' This branch is reached only when both cash and personal tables are empty.
              oReturnValue = noBayarPI.Trim()
            End If
          End If
        End If

      Catch ex As Exception
        ' Any exception from a row read, conversion or stored procedure lands here. Everything
        ' done under myTrans is undone, including rows inserted by earlier loops.
        myTrans.Rollback()
        ' The exception is published and not rethrown. A caller sees failure only as a Nothing
        ' return, which is the same result as a call with no payment rows at all.
        Common.ExceptionManager.Publish(ex)
      Finally
        ' The caller's DataTables are disposed here on success and on failure alike. Setting the
        ' parameter to Nothing only clears this method's ByVal copy, so the caller's variable
        ' still refers to the disposed table.
        If Not bayarRow Is Nothing Then
          ' bayarRow is disposed only when it is not Nothing. A Nothing bayarRow would already
          ' have thrown at the first Rows.Count inside the Try, so this check matters only for
          ' reaching the other cleanup steps.
          bayarRow.Dispose()
          bayarRow = Nothing
        End If
        If Not bayarppRow Is Nothing Then
          bayarppRow.Dispose()
          bayarppRow = Nothing
        End If
        If Not bayarpiRow Is Nothing Then
          bayarpiRow.Dispose()
          bayarpiRow = Nothing
        End If
        ' The null checks matter for tables a path does not read. ppRow, piRow and the detail
        ' tables can be Nothing when their loops are skipped, and the cleanup still runs to the
        ' end.
        If Not ppRow Is Nothing Then
          ppRow.Dispose()
          ppRow = Nothing
        End If
        If Not piRow Is Nothing Then
          piRow.Dispose()
          piRow = Nothing
        End If
        If Not rddetilRow Is Nothing Then
          rddetilRow.Dispose()
          rddetilRow = Nothing
        End If
        If Not rddetilRow_ins Is Nothing Then
          rddetilRow_ins.Dispose()
          rddetilRow_ins = Nothing
        End If
        If Not rdobatRow Is Nothing Then
          rdobatRow.Dispose()
          rdobatRow = Nothing
        End If
        If Not rdobatRow_ins Is Nothing Then
          rdobatRow_ins.Dispose()
          rdobatRow_ins = Nothing
        End If
        If Not mddetilRow Is Nothing Then
          mddetilRow.Dispose()
          mddetilRow = Nothing
        End If
        If Not mddetilRow_ins Is Nothing Then
          mddetilRow_ins.Dispose()
          mddetilRow_ins = Nothing
        End If
        If Not mdobatRow Is Nothing Then
          mdobatRow.Dispose()
          mdobatRow = Nothing
        End If
        If Not mdobatRow_ins Is Nothing Then
          mdobatRow_ins.Dispose()
          mdobatRow_ins = Nothing
        End If
        If Not rdlogistikRow Is Nothing Then
          rdlogistikRow.Dispose()
          rdlogistikRow = Nothing
        End If
        If Not rdlogistikRow_ins Is Nothing Then
          rdlogistikRow_ins.Dispose()
          rdlogistikRow_ins = Nothing
        End If
        If Not mdlogistikRow Is Nothing Then
          mdlogistikRow.Dispose()
          mdlogistikRow = Nothing
        End If
        If Not mdlogistikRow_ins Is Nothing Then
          mdlogistikRow_ins.Dispose()
          mdlogistikRow_ins = Nothing
        End If
        ' The connection is closed and disposed whether the work committed or rolled back.
        If Not (myConnection Is Nothing) Then
          ' Close runs only on an open connection. Dispose follows in either case, and setting the
          ' variable to Nothing affects only this method's local.
          If myConnection.State = ConnectionState.Open Then
            myConnection.Close()
          End If
          myConnection.Dispose()
          myConnection = Nothing
        End If
      End Try
      ' Returns Nothing after a rollback or when no payment table had rows. Otherwise it returns
      ' the trimmed number chosen above.
      Return oReturnValue
    End Function
#End Region

  End Class

End Namespace
