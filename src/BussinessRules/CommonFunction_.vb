' Prices inventory items for billing and returns them as Price objects, for inpatient, outpatient
' and emergency visits, for over-the-counter sales, and through a generic ItemPrice lookup. Each
' visit-based entry loads the registration and the item master. It then prices the item either as
' a self-paying patient, with optional member discounts, or, for an institution payer, after
' checking the institution's blacklist and contract dates, splitting the price among komptr1,
' komptr1sl and komptr1bb by the institution's category and coverage lists. The private Pribadi
' helpers return the plain selling price; it is used for self-payers and as the fallback when an
' institution does not cover an item. GetMarkUpObat turns a markup code and a price into a
' percentage from a range table. Settings come from SetVar.GetValue with a prefix such as "FM_" or
' "RS_", and data objects are disposed after their values have been copied out.
#Region "Imports Namespace"

Imports System.Data
Imports System.Data.SqlClient

Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports DRAVANIX.Common.ProcessDB

#End Region

Namespace BussinessRules

    ''' <summary>
    ''' Every member is Shared. The private constructor below stops callers from creating instances
    ''' and NotInheritable stops subclassing, so the class is only reached through calls such as
    ''' CommonFunction_.GetPriceObatRInap.
    ''' </summary>
    Public NotInheritable Class CommonFunction_

        #Region "Constructor"

        ''' <summary>
        ''' Empty and private, so no instance can be created; each call keeps all of its state in
        ''' locals and the data objects it creates.
        ''' </summary>
        Private Sub New()

        End Sub

        #End Region

        #Region "Shared Method"

        ''' <summary>
        ''' Inpatient price for one item on one registration. An unknown registration or item
        ''' returns the freshly built Price without an exception. An institution payer with no
        ''' PenjaminBayar row throws Exception, and an institution missing from the master or
        ''' blacklisted throws ArgumentOutOfRangeException. When given, kdCharge replaces the
        ''' registration's class code; that code only feeds the class markup step in
        ''' GetPriceObatRInapPribadi and in the contract path.
        ''' </summary>
        Public Shared Function GetPriceObatRInap(ByVal noReg As String, ByVal kdBarang As String, Optional ByVal kdCharge As String = Nothing) As Price
            ' Fields that the chosen path never assigns keep whatever the Price constructor gives
            ' them, and the two early returns below hand back exactly this untouched object.
            Dim MyPrice As Price = New Price
            ' The brackets are needed because MyClass is a Visual Basic keyword. This inpatient
            ' registration object supplies the class code, payer type and member number read after
            ' SelectOne.
            Dim [MyClass] As RawatInap.Registrasi = New RawatInap.Registrasi
            Dim MyClass1 As DRAVANIX.Common.SetVar = New DRAVANIX.Common.SetVar
            Dim MyClass2 As inventoryItem = New inventoryItem
            Dim dsReg As DataTable
            Dim dsItem As DataTable
            Dim kdKelas As String
            Dim kdJmBayar As String
            ' markup is the only value copied into MyPrice.markup at the end. It stays 0 on the
            ' self-pay and non-contract paths and takes nilaiMarkup only inside the
            ' active-contract path.
            Dim markup As Decimal = 0
            Dim diskonObat As Decimal
            Dim diskonObatMbr As Decimal
            Dim diskonPbd As Decimal
            Dim diskon As Decimal
            ' isRSBersalin is set from SelectIsInstansiRS. It only matters inside the
            ' active-contract path, where it can zero every amount at the end.
            Dim isRSBersalin = False
            Dim kdInstansi As String
            Dim kdKelasPenjamin As String
            Dim kdJnTarif As String
            Dim kdMarkup As String
            Dim tipeTr As String
            Dim discObat As Double
            Dim markupInstansi As Double
            Dim nilaiMarkupInst As Double
            Dim tglMulai As Date
            Dim tglAkhir As Date
            Dim aktif As Boolean
            Dim blacklist As Boolean
            Dim jminObat As Boolean
            Dim kontrak As Boolean
            Dim isMarkupInst As Boolean
            Dim kontrakAktif As Boolean
            Dim nilaiMarkup As Decimal
            Dim nilaiMarkupUntukBill As Decimal
            ' The registration is looked up before the item, and the properties read later
            ' (Kdcharge, Kdjmbayar, Nomember) come from this same object once SelectOne has run.
            With [MyClass]
                .Noreg = noReg.Trim
                dsReg = .SelectOne()
                ' A missing registration ends the call before the item master is read, so the
                ' caller gets an empty result rather than an error.
                If dsReg.Rows.Count <= 0 Then
                    Return MyPrice
                End If
            End With ' Dengan MyClass
            ' Every later item value (Hargadsr, Hrgjual, Markup, Kdmarkup, Het, DiscPasien) is
            ' read from this object after its SelectOne.
            With MyClass2
                .KdBarang = kdBarang.Trim
                dsItem = .SelectOne()
                If dsItem.Rows.Count <= 0 Then
                    Return MyPrice
                End If
            End With ' Dengan MyClass2
            ' When kdCharge is Nothing the registration's own class code is used; otherwise the
            ' caller's code is trimmed and used, which lets a caller price the item for a
            ' different class on the same stay.
            If IsNothing(kdCharge) = True Then
                kdKelas = [MyClass].Kdcharge.Value.Trim
            Else
                kdKelas = kdCharge.Trim
            End If
            ' kdJmBayar picks the main branch below: a value equal to the "kdjmbayarpbd" setting
            ' means self-pay, and any other value means an institution pays.
            kdJmBayar = [MyClass].Kdjmbayar.Value.Trim

            ' The inpatient default percentage comes from "diskonobatpbdri"; CDec throws
            ' InvalidCastException when the setting text is not numeric.
            diskonPbd = CDec(MyClass1.GetValue("diskonobatpbdri", "FM_"))
            diskonObat = MyClass2.DiscPasien.Value
            diskonObatMbr = 0

            ' The item's own DiscPasien wins when it is positive; otherwise the setting applies.
            ' Example: DiscPasien 0 with a setting of 5 gives diskon 5, and DiscPasien 3 gives 3
            ' whatever the setting is. diskon is later used as a percentage.
            If diskonObat > 0 Then
                diskon = diskonObat
            Else
                diskon = diskonPbd
            End If

            'Bukan Asuransi / Pribadi
            If kdJmBayar = MyClass1.GetValue("kdjmbayarpbd", "RS_").Trim Then
                ' On the self-pay path the whole Pribadi selling price sits in komptr1 and
                ' dkomptr1 gets the same amount, while komptr1sl is held at zero.
                MyPrice.komptr1 = GetPriceObatRInapPribadi(kdBarang, kdKelas.Trim)

                ' Provisional discount amount. Example: komptr1 13,000 with diskon 5 gives
                ' komptr1bb 650. The member checks below may zero or replace it.
                MyPrice.komptr1bb = MyPrice.komptr1 * diskon / 100
                MyPrice.dkomptr1 = MyPrice.komptr1

                MyPrice.komptr1sl = 0
                MyPrice.pdiskon = diskon

                Dim noMember As String = [MyClass].Nomember.Value.Trim
                ' With no member number the discount amount is dropped to 0, but pdiskon keeps
                ' diskon, so the caller sees a percentage with a zero amount.
                If noMember.Length = 0 Then
                    'No member tidak ada, tidak ada diskon
                    MyPrice.komptr1bb = 0
                Else
                    ' The member percentage setting is only read when the registration carries a
                    ' member number.
                    diskonObatMbr = CDec(MyClass1.GetValue("diskonobatmbr", "FM_"))

                    Dim myMember As Member = New Member
                    With myMember
                        .NoMember = noMember.Trim
                        Dim dsMember As DataTable = .SelectOne
                        ' A member number that is not in the Member master leaves komptr1bb and
                        ' pdiskon at the standard diskon values set above.
                        If dsMember.Rows.Count > 0 Then
                            ' The "jnmember" setting under "RI_" is compared untrimmed. When it
                            ' equals "01", one flat member percentage applies to every item. Any
                            ' other value switches to a coverage lookup by the member's package
                            ' and this item.
                            If MyClass1.GetValue("jnmember", "RI_") = "01" Then
                                MyPrice.komptr1bb = MyPrice.komptr1 * (diskonObatMbr / 100)
                                MyPrice.pdiskon = diskonObatMbr
                            Else
                                Dim MyClass4 As CoverageMember = New CoverageMember
                                With MyClass4
                                    .KdPaket = myMember.KdPaketMember.Value.Trim
                                    .KdItem = kdBarang
                                    .App = "FM_"

                                    ' With no coverage row for this package and item, the standard
                                    ' diskon values from above stay in place.
                                    If .SelectByKdPaketKdItem().Rows.Count > 0 Then
                                        ' FPersen selects a percentage of komptr1. Otherwise a
                                        ' fixed amount is used, capped at komptr1. Example with
                                        ' komptr1 13,000: a fixed 1,000 gives komptr1bb 1,000, and
                                        ' a fixed 20,000 gives 13,000. A komptr1 of 0 keeps
                                        ' komptr1bb at 0 from the earlier line, and pdiskon is
                                        ' cleared for the fixed case.
                                        If .FPersen.Value Then
                                            MyPrice.komptr1bb = MyPrice.komptr1 * (.DiskonPersen.Value / 100)
                                            MyPrice.pdiskon = .DiskonPersen.Value
                                        Else
                                            If MyPrice.komptr1 <> 0 Then
                                                If MyPrice.komptr1 > .DiskonNilai.Value Then
                                                    MyPrice.komptr1bb = .DiskonNilai.Value
                                                Else
                                                    MyPrice.komptr1bb = MyPrice.komptr1
                                                End If
                                            End If
                                            MyPrice.pdiskon = 0
                                        End If
                                    End If
                                End With ' Dengan MyClass4
                                MyClass4.Dispose()
                                MyClass4 = Nothing
                            End If
                        End If
                    End With
                    myMember.Dispose()
                    myMember = Nothing
                End If

            Else 'Bukan Pribadi / Asuransi

                ' For inpatients the paying institution and its class come from the PenjaminBayar
                ' record of the registration. If there is no row, the transaction is stopped with
                ' a plain Exception before any institution data is read.
                Dim MyClass3 As RawatInap.PenjaminBayar = New RawatInap.PenjaminBayar
                With MyClass3
                    .Noreg = noReg.Trim
                    If .SelectByNoReg().Rows.Count > 0 Then
                        kdInstansi = .Kdinstansi.Value.Trim
                        ' kdKelasPenjamin is only used in the discount category, for the class
                        ' markup step of the second reference price komptr1dtd.
                        kdKelasPenjamin = .Kdkelas.Value.Trim
                    Else
                        Throw New Exception("Maaf, pasien dengan penjamin bayar Instansi tetapi data instansi belum diisi, transaksi tidak bisa dilanjutkan.")
                    End If
                End With ' Dengan MyClass3
                MyClass3.Dispose()
                MyClass3 = Nothing

                ' The Instansi master supplies the inpatient-specific contract, markup and
                ' discount fields (KontrakRI, IsMarkupInstRI, MarkupInstRI, Markupri, KdMarkUpRI,
                ' Jmdiscobat), together with the blacklist, active flag, category, coverage flag
                ' and contract dates.
                Dim mInstansi As Instansi = New Instansi
                With mInstansi
                    .Kdinstansi = kdInstansi.Trim
                    Dim dsInstansi As DataTable = .SelectOne
                    If dsInstansi.Rows.Count > 0 Then
                        blacklist = .Blacklist.Value
                        aktif = .Aktif.Value
                        kontrak = .KontrakRI.Value
                        isMarkupInst = .IsMarkupInstRI.Value
                        nilaiMarkupInst = .MarkupInstRI.Value
                        jminObat = .Jaminobat.Value
                        tipeTr = .Tipetr.Value.Trim
                        kdJnTarif = .Kdjntarif.Value.Trim
                        tglMulai = .Tglmulai.Value
                        tglAkhir = .Tglakhir.Value
                        markupInstansi = .Markupri.Value
                        kdMarkup = .KdMarkUpRI.Value.Trim
                        discObat = .Jmdiscobat.Value
                    Else
                        ' An institution code with no master row throws
                        ' ArgumentOutOfRangeException with parameter name "Instansi" and a message
                        ' that puts the upper-cased code in bold tags.
                        Throw New ArgumentOutOfRangeException("Instansi", "Instansi: <B>" & UCase(kdInstansi.Trim) & "</B> tidak ada di master, transaksi tidak bisa dilanjutkan.")
                    End If

                    ' This check runs on the same Instansi object right after the master lookup.
                    ' Any returned row marks the institution for the zeroing step at the end of
                    ' the contract path.
                    If .SelectIsInstansiRS().Rows.Count > 0 Then
                        isRSBersalin = True
                    Else
                        isRSBersalin = False
                    End If
                End With ' Dengan mInstansi
                mInstansi.Dispose()
                mInstansi = Nothing

                ' The blacklist is checked before the contract, so a blacklisted institution
                ' throws even when its contract is active and its dates are current.
                If blacklist Then
                    Throw New ArgumentOutOfRangeException("Instansi", "Status black-list instansi: <B>" & UCase(kdInstansi.Trim) & "</B> aktif, transaksi tidak bisa dilanjutkan.")
                Else
                    ' All four conditions must hold. The start is compared against the current
                    ' instant and the end against today's date, so an end date stored at
                    ' midnight still matches for that whole day.
                    If aktif = True _
                    And Date.Now >= tglMulai _
                    And Date.Today <= tglAkhir _
                    And kontrak = True Then
                        kontrakAktif = True
                    Else
                        kontrakAktif = False
                    End If
                End If

                ' Active contract: build dkomptr1 from the item master plus markups, cap it at
                ' Het, copy it into komptr1, then split it by the institution's category. Without
                ' an active contract the final Else falls back to the Pribadi selling price.
                If kontrakAktif Then

                    nilaiMarkup = 0
                    nilaiMarkupUntukBill = 0

                    ' The starting point is Hargadsr plus the "ppn" percentage. Example: Hargadsr
                    ' 1,000 with ppn 10 gives 1,100. Here the setting text is divided directly and
                    ' relies on Visual Basic's implicit string-to-number conversion.
                    MyPrice.dkomptr1 = MyClass2.Hargadsr.Value * (1 + (MyClass1.GetValue("ppn", "FM_") / 100))             'Harga beli + PPN

                    'Jika harga jual tidak 0, maka nilai markup diambil dari selisih harga jual dengan harga beli.
                    If MyClass2.Hrgjual.Value > 0 Then
                        ' A positive Hrgjual replaces the computed base outright and leaves
                        ' nilaiMarkup at 0, so no item or class markup is added. The institution
                        ' markup and the Het ceiling below still apply.
                        MyPrice.dkomptr1 = MyClass2.Hrgjual.Value
                    Else
                        ' Markup priority, first match wins: an institution code equal to the
                        ' "INSTANSIRS" setting (compared upper-cased) gets 0. After that come the
                        ' institution's own percentage, the institution's markup table, the item's
                        ' percentage, the item's markup table, the class markup, and finally the
                        ' "markupri" setting.
                        If kdInstansi.Trim.ToUpper = MyClass1.GetValue("INSTANSIRS", "RS_").Trim.ToUpper Then
                            nilaiMarkup = 0
                        Else
                            'Nilai markup obat dari master instansi menggunakan persentase
                            If markupInstansi > 0 Then
                                nilaiMarkup = markupInstansi
                            Else
                                If kdMarkup.Trim.Length > 0 Then
                                    ' The table lookup is keyed on the base including PPN (1,100
                                    ' in the example), not on Hargadsr alone. If no range matches,
                                    ' the result is 0 and this branch tries no further fallback.
                                    nilaiMarkup = GetMarkUpObat(kdMarkup.Trim, MyPrice.dkomptr1)
                                Else
                                    If MyClass2.Markup.Value > 0 Then
                                        nilaiMarkup = MyClass2.Markup.Value
                                    ElseIf MyClass2.Kdmarkup.Value.Trim.Length > 0 Then
                                        nilaiMarkup = GetMarkUpObat(MyClass2.Kdmarkup.Value.Trim, MyPrice.dkomptr1)
                                    Else
                                        ' The class lookup uses kdKelas, which is the
                                        ' registration's class or the caller's kdCharge. Only a
                                        ' positive class markup is taken; a missing class or a
                                        ' non-positive value leaves 0 and falls through to
                                        ' "markupri".
                                        Dim MyClassKelas As Kelas = New Kelas
                                        With MyClassKelas
                                            .KdKelas = kdKelas.Trim
                                            If .SelectOne().Rows.Count > 0 Then
                                                If .MarkUp.Value > 0 Then
                                                    nilaiMarkup = .MarkUp.Value
                                                End If
                                            End If
                                        End With ' Dengan MyClassKelas
                                        MyClassKelas.Dispose()
                                        MyClassKelas = Nothing
                                        If nilaiMarkup = 0 Then
                                            nilaiMarkup = CDec(MyClass1.GetValue("markupri", "FM_"))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' markup records this first derivation. The recomputation in the discount
                    ' category further down does not update it.
                    markup = nilaiMarkup

                    'Markup ditambahlan dari master instansi menggunakan persentase
                    'tetapi hanya diberlakukan pada item yang tidak diberi markup pada master item
                    If isMarkupInst = True Then
                        ' With IsMarkupInstRI set, a second percentage compounds on top of the
                        ' item markup. Example: base 1,100, nilaiMarkup 20 and MarkupInstRI 5 give
                        ' 1,100 × 1.2 × 1.05 = 1,386. It applies even when Hrgjual set the base
                        ' and nilaiMarkup is 0.
                        If nilaiMarkupInst > 0 Then
                            MyPrice.dkomptr1 = (MyPrice.dkomptr1 * (1 + (nilaiMarkup / 100))) * (1 + (nilaiMarkupInst / 100))
                        Else
                            ' When the institution-wide percentage is zero, a per-item
                            ' MarkupInstansi row is looked up instead. FPersen compounds
                            ' MarkupPersen the same way; otherwise MarkupNilai1 is added after the
                            ' item markup (1,320 + 50 = 1,370). With no row, only the item markup
                            ' is applied.
                            Dim MyMarkup As MarkupInstansi = New MarkupInstansi
                            With MyMarkup

                                .KdInstansi = kdInstansi.Trim
                                .KdItem = kdBarang.Trim
                                .App = "FM_"

                                If .SelectByKdInstansiKdItem().Rows.Count > 0 Then
                                    If .FPersen.Value Then
                                        MyPrice.dkomptr1 = (MyPrice.dkomptr1 * (1 + (nilaiMarkup / 100))) * (1 + (.MarkupPersen.Value / 100))
                                    Else
                                        MyPrice.dkomptr1 = (MyPrice.dkomptr1 * (1 + (nilaiMarkup / 100))) + .MarkupNilai1.Value
                                    End If
                                Else
                                    MyPrice.dkomptr1 *= (1 + (nilaiMarkup / 100))
                                End If

                            End With ' Dengan MyMarkup
                            MyMarkup.Dispose()
                            MyMarkup = Nothing
                        End If
                    Else
                        ' Without institution markup, only nilaiMarkup is applied: 1,100 × 1.2 =
                        ' 1,320.
                        MyPrice.dkomptr1 *= (1 + (nilaiMarkup / 100))
                    End If

                    'Harga dari master barang masih bisa lebih besar dari HET
                    'Apabila harga dari master barang lebih besar dari HET maka harganya disamakan dengan HET
                    If MyPrice.dkomptr1 > MyClass2.Het.Value And MyClass2.Het.Value > 0 Then
                        ' Het acts as a ceiling only when it is positive. Example: 1,386 with Het
                        ' 1,300 becomes 1,300, and a Het of 0 leaves the price uncapped.
                        MyPrice.dkomptr1 = MyClass2.Het.Value
                    End If

                    ' komptr1 starts as the full contract price; the category branches below then
                    ' move parts of it to komptr1sl or derive komptr1bb from it.
                    MyPrice.komptr1 = MyPrice.dkomptr1

                    ' tipeTr is tested against the "COSHARING" setting first and the "PLAFON"
                    ' setting second, with GetValue called as each Case is evaluated. Any other
                    ' value falls into the discount category under Case Else.
                    Select Case tipeTr
                        'Jika kategori cosharing
                        Case Is = MyClass1.GetValue("COSHARING", "RS_").Trim

                            ' Cosharing with Jaminobat: discObat percent of dkomptr1 goes to
                            ' komptr1 and the rest to komptr1sl. Example: 1,300 at 80 gives 1,040
                            ' and 260, and the two always add up to dkomptr1.
                            If jminObat Then
                                MyPrice.komptr1 = MyPrice.dkomptr1 * (discObat / 100)
                                MyPrice.komptr1sl = MyPrice.dkomptr1 * ((100 - discObat) / 100)
                            Else
                                Dim mCoverageInst As CoverageInstansi = New CoverageInstansi
                                ' isiCov defaults to True, so when GetStatusCoverage returns no
                                ' row the coverage list is read as an include list.
                                Dim isiCov As Boolean = True
                                With mCoverageInst
                                    .KdInstansi = kdInstansi.Trim
                                    .KdItem = kdBarang.Trim
                                    .App = "FM_"

                                    ' The Include flag of the status row sets what a coverage row
                                    ' means. For an include list, a listed item is covered by its
                                    ' own rule and an unlisted item is not covered. For an exclude
                                    ' list, a listed item is not covered and an unlisted item is
                                    ' split by discObat.
                                    If .GetStatusCoverage().Rows.Count > 0 Then
                                        isiCov = .Include.Value
                                    End If

                                    If isiCov = True Then
                                        If .SelectOne().Rows.Count > 0 Then
                                            If .FPersen.Value Then
                                                ' A percentage rule splits dkomptr1 like discObat
                                                ' does. A fixed rule puts min(dkomptr1, NilaiRp1) in
                                                ' komptr1 and the remainder in komptr1sl. Example:
                                                ' 1,300 with NilaiRp1 1,000 gives 1,000 and 300;
                                                ' with NilaiRp1 2,000 it gives 1,300 and 0.
                                                MyPrice.komptr1 = MyPrice.dkomptr1 * (.NilaiPc.Value / 100)
                                                MyPrice.komptr1sl = MyPrice.dkomptr1 * ((100 - .NilaiPc.Value) / 100)
                                            Else
                                                If MyPrice.dkomptr1 > .NilaiRp1.Value Then
                                                    MyPrice.komptr1 = .NilaiRp1.Value
                                                    MyPrice.komptr1sl = MyPrice.dkomptr1 - .NilaiRp1.Value
                                                Else
                                                    MyPrice.komptr1 = MyPrice.dkomptr1
                                                    MyPrice.komptr1sl = 0
                                                End If
                                            End If
                                        Else
                                            ' An uncovered item puts zero in komptr1 and the full
                                            ' Pribadi selling price, not the contract dkomptr1, in
                                            ' komptr1sl. The komptr1bb set here is overwritten by
                                            ' the reset after the coverage block.
                                            MyPrice.komptr1 = 0
                                            MyPrice.komptr1sl = GetPriceObatRInapPribadi(kdBarang, kdKelas.Trim)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                        End If
                                    Else
                                        If .SelectOne().Rows.Count = 0 Then
                                            MyPrice.komptr1 = MyPrice.dkomptr1 * (discObat / 100)
                                            ' An exclude list where this item is unlisted: split
                                            ' dkomptr1 by discObat exactly as in the Jaminobat
                                            ' branch.
                                            MyPrice.komptr1sl = MyPrice.dkomptr1 * ((100 - discObat) / 100)
                                        Else
                                            MyPrice.komptr1 = 0
                                            ' An exclude list that names this item treats it as
                                            ' uncovered, the same as an unlisted item on an
                                            ' include list.
                                            MyPrice.komptr1sl = GetPriceObatRInapPribadi(kdBarang, kdKelas.Trim)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                        End If
                                    End If

                                End With
                                mCoverageInst.Dispose()
                                mCoverageInst = Nothing
                            End If

                            ' After every cosharing branch the discount amount and percentage are
                            ' forced to 0, including the uncovered branches that computed a
                            ' komptr1bb.
                            MyPrice.komptr1bb = 0
                            MyPrice.pdiskon = 0

                            'Jika kategori plafond
                        Case Is = MyClass1.GetValue("PLAFON", "RS_").Trim
                            ' The plafon category keeps komptr1 equal to dkomptr1 with no split.
                            ' Only pdiskon is cleared, and komptr1bb and komptr1sl receive no
                            ' assignment in this branch.
                            MyPrice.pdiskon = 0

                            'Kategori discount
                        Case Else
                            ' The discount category builds a second reference price, komptr1dtd,
                            ' from the same item using the same markup chain. It differs in two
                            ' ways: the class step uses kdKelasPenjamin, and the institution
                            ' markup (IsMarkupInstRI) is not applied.
                            MyPrice.komptr1dtd = MyClass2.Hargadsr.Value * (1 + (MyClass1.GetValue("ppn", "FM_") / 100))             'Harga beli + PPN

                            'Jika harga jual tidak 0, maka nilai markup diambil dari selisih harga jual dengan harga beli.
                            If MyClass2.Hrgjual.Value > 0 Then
                                MyPrice.komptr1dtd = MyClass2.Hrgjual.Value
                            Else

                                ' nilaiMarkup is not reset before this second derivation, and the
                                ' class step only assigns a positive penjamin-class markup.
                                ' Otherwise the value from the first derivation (the registration
                                ' class markup or "markupri") carries over. When Hrgjual is
                                ' positive, nilaiMarkup is still 0 from the first pass.
                                If kdInstansi.Trim.ToUpper = MyClass1.GetValue("INSTANSIRS", "RS_").Trim.ToUpper Then
                                    nilaiMarkup = 0
                                Else
                                    'Nilai markup obat dari master instansi menggunakan persentase
                                    If markupInstansi > 0 Then
                                        nilaiMarkup = markupInstansi
                                    Else
                                        If kdMarkup.Trim.Length > 0 Then
                                            nilaiMarkup = GetMarkUpObat(kdMarkup.Trim, MyPrice.komptr1dtd)
                                        Else
                                            If MyClass2.Markup.Value > 0 Then
                                                nilaiMarkup = MyClass2.Markup.Value
                                            ElseIf MyClass2.Kdmarkup.Value.Trim.Length > 0 Then
                                                nilaiMarkup = GetMarkUpObat(MyClass2.Kdmarkup.Value.Trim, MyPrice.komptr1dtd)
                                            Else
                                                Dim MyClassKelas As Kelas = New Kelas
                                                With MyClassKelas
                                                    .KdKelas = kdKelasPenjamin.Trim
                                                    If .SelectOne().Rows.Count > 0 Then
                                                        If .MarkUp.Value > 0 Then
                                                            nilaiMarkup = .MarkUp.Value
                                                        End If
                                                    End If
                                                End With ' Dengan MyClassKelas
                                                MyClassKelas.Dispose()
                                                MyClassKelas = Nothing
                                                If nilaiMarkup = 0 Then
                                                    nilaiMarkup = CDec(MyClass1.GetValue("markupri", "FM_"))
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' The same markup step and Het ceiling as for dkomptr1, so komptr1dtd
                            ' is the contract price without the institution's extra markup.
                            MyPrice.komptr1dtd *= (1 + (nilaiMarkup / 100))
                            If MyPrice.komptr1dtd > MyClass2.Het.Value And _
                                MyClass2.Het.Value > 0 Then
                                MyPrice.komptr1dtd = MyClass2.Het.Value
                            End If
                            ' When komptr1 exceeds komptr1dtd, the excess moves to komptr1sl and
                            ' komptr1 is cut down to komptr1dtd. Example: 1,386 against 1,320
                            ' gives komptr1sl 66 and komptr1 1,320. Otherwise komptr1sl is not
                            ' touched here.
                            If MyPrice.komptr1 > MyPrice.komptr1dtd Then
                                MyPrice.komptr1sl = MyPrice.komptr1 - MyPrice.komptr1dtd
                                MyPrice.komptr1 = MyPrice.komptr1dtd
                            End If

                            'Jika Obat di Jamin RS
                            If jminObat Then
                                ' Jaminobat in the discount category: the discount is discObat
                                ' percent of the possibly reduced komptr1. Example: 1,320 at 10
                                ' gives 132, and pdiskon becomes 10.
                                MyPrice.komptr1bb = MyPrice.komptr1 * discObat / 100
                                MyPrice.pdiskon = discObat
                            Else
                                ' Here the coverage rules set the discount, not a split. A
                                ' percentage rule gives NilaiPc percent of komptr1, and a fixed
                                ' rule gives min(komptr1, NilaiRp1). Uncovered items move the
                                ' Pribadi price into komptr1sl with the standard diskon.
                                Dim mCoverageInst As CoverageInstansi = New CoverageInstansi
                                Dim isiCov As Boolean = True
                                With mCoverageInst
                                    .KdInstansi = kdInstansi.Trim
                                    .KdItem = kdBarang.Trim
                                    .App = "FM_"

                                    If .GetStatusCoverage().Rows.Count > 0 Then
                                        isiCov = .Include.Value
                                    End If

                                    If isiCov = True Then
                                        If .SelectOne().Rows.Count > 0 Then
                                            If .FPersen.Value Then
                                                MyPrice.komptr1bb = MyPrice.komptr1 * (.NilaiPc.Value / 100)
                                                MyPrice.pdiskon = .NilaiPc.Value
                                            Else
                                                If MyPrice.komptr1 > .NilaiRp1.Value Then
                                                    MyPrice.komptr1bb = .NilaiRp1.Value
                                                Else
                                                    MyPrice.komptr1bb = MyPrice.komptr1
                                                End If
                                                MyPrice.pdiskon = 0
                                            End If
                                        Else
                                            MyPrice.komptr1 = 0
                                            MyPrice.komptr1sl = GetPriceObatRInapPribadi(kdBarang, kdKelas.Trim)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                            MyPrice.pdiskon = diskon
                                        End If
                                    Else
                                        If .SelectOne().Rows.Count = 0 Then
                                            With MyPrice
                                                ' An exclude list where this item is unlisted:
                                                ' discObat percent of komptr1 becomes the discount,
                                                ' as in the Jaminobat case.
                                                .komptr1bb = .komptr1 * discObat / 100
                                                .pdiskon = discObat
                                            End With
                                        Else
                                            MyPrice.komptr1 = 0
                                            MyPrice.komptr1sl = GetPriceObatRInapPribadi(kdBarang, kdKelas.Trim)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                            MyPrice.pdiskon = diskon
                                        End If
                                    End If

                                End With
                                mCoverageInst.Dispose()
                                mCoverageInst = Nothing
                            End If ' If jminObat Then
                    End Select

                    ' For a hospital-marked institution, every amount except dkomptr1 is zeroed
                    ' unless the "IsTanggunganRSDiakuiPendapatan" setting converts to True. CBool
                    ' throws InvalidCastException for text that is neither a Boolean nor a number.
                    ' The check runs only on the active-contract path.
                    If isRSBersalin Then
                        If Not CBool(MyClass1.GetValue("IsTanggunganRSDiakuiPendapatan", "RS_").Trim) Then
                            MyPrice.komptr1 = 0
                            MyPrice.komptr1sl = 0
                            MyPrice.komptr1bb = 0
                            MyPrice.pdiskon = 0
                        End If
                    End If
                Else
                    'Jika kontrak tidak aktif /status pasien non-kontrak
                    'maka harga obat dianggap kategori 'plafon'
                    If tipeTr.Trim = MyClass1.GetValue("PLAFON", "RS_").Trim Then

                        'Harga obat
                        MyPrice.komptr1 = GetPriceObatRInapPribadi(kdBarang, kdKelas.Trim)
                        ' Without an active contract, a plafon institution gets the whole Pribadi
                        ' price in komptr1 with the standard discount. Example: 13,000 with diskon
                        ' 5 gives komptr1bb 650 and komptr1sl 0.
                        MyPrice.komptr1sl = 0
                        MyPrice.komptr1bb = MyPrice.komptr1 * diskon / 100
                        MyPrice.pdiskon = diskon
                    Else
                        'Harga obat
                        MyPrice.komptr1 = 0
                        ' Any other category without an active contract moves the whole Pribadi
                        ' price into komptr1sl and computes the discount on it. dkomptr1 is not
                        ' assigned on this non-contract path.
                        MyPrice.komptr1sl = GetPriceObatRInapPribadi(kdBarang, kdKelas.Trim)
                        MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                        MyPrice.pdiskon = diskon
                    End If
                End If ' If kontrakAktif Then

            End If

            ' The result's markup is the first-pass nilaiMarkup, or 0 on the self-pay and
            ' non-contract paths, and is set before the data objects are released.
            MyPrice.markup = markup
            [MyClass].Dispose()
            [MyClass] = Nothing
            MyClass2.Dispose()
            MyClass2 = Nothing

            Return MyPrice

        End Function

        ''' <summary>
        ''' Self-pay inpatient selling price. A positive Hrgjual is used as is. Otherwise the base
        ''' plus PPN is raised by the first positive source among the item percentage, the item
        ''' markup table, the class markup for KdCharge and the "markupri" setting. A positive Het
        ''' caps the result in both cases.
        ''' </summary>
        Private Shared Function GetPriceObatRInapPribadi(ByVal KdBarang As String, ByVal KdCharge As String) As Decimal

            Dim MyClass1 As DRAVANIX.Common.SetVar = New DRAVANIX.Common.SetVar
            Dim MyClass2 As inventoryItem = New inventoryItem
            Dim hasil As Decimal
            Dim markup As Decimal

            With MyClass2
                .KdBarang = KdBarang.Trim
                ' The row count of this SelectOne is not checked; the values below are read from
                ' this object, which is separate from the caller's item object.
                .SelectOne()
                If .Hrgjual.Value > 0 Then
                    hasil = .Hrgjual.Value
                Else
                    ' Here the PPN setting goes through CDec, so non-numeric text throws
                    ' InvalidCastException. Example: Hargadsr 1,000 with ppn 10 gives 1,100.
                    hasil = .Hargadsr.Value * (1 + (CDec(MyClass1.GetValue("ppn", "FM_")) / 100))             'Harga beli + PPN
                    If .Markup.Value > 0 Then
                        markup = .Markup.Value
                    Else
                        If Len(.Kdmarkup.Value.Trim) > 0 Then
                            ' The table lookup uses the price including PPN. If no range matches
                            ' it returns 0, and then no markup is added, because this branch has
                            ' no further fallback.
                            markup = GetMarkUpObat(.Kdmarkup.Value.Trim, hasil)
                        Else
                            Dim MyClassKelas As Kelas = New Kelas
                            With MyClassKelas
                                ' Both a missing class row and a non-positive class markup fall
                                ' back to the "markupri" setting, so this branch always ends with
                                ' a markup value.
                                .KdKelas = KdCharge.Trim
                                If .SelectOne().Rows.Count > 0 Then
                                    If .MarkUp.Value > 0 Then
                                        markup = .MarkUp.Value
                                    Else
                                        markup = CDec(MyClass1.GetValue("markupri", "FM_"))
                                    End If
                                Else
                                    markup = CDec(MyClass1.GetValue("markupri", "FM_"))
                                End If
                            End With ' Dengan MyClassKelas
                            MyClassKelas.Dispose()
                            MyClassKelas = Nothing
                        End If
                    End If
                    ' Example: 1,100 with markup 25 gives 1,375.
                    hasil *= (1 + (markup / 100))
                End If

                ' The ceiling also applies to a positive Hrgjual, so a selling price above a
                ' positive Het is reduced to Het.
                If hasil > .Het.Value And .Het.Value > 0 Then
                    hasil = .Het.Value
                End If
            End With
            MyClass2.Dispose()
            MyClass2 = Nothing

            Return hasil

        End Function

        ''' <summary>
        ''' Outpatient price, built like the inpatient version with these differences. The class
        ''' comes from the "kdkelasrj" setting, the institution from the registration's KdPerusahaan
        ''' with no PenjaminBayar step, and the outpatient (RJ) institution fields are used. The
        ''' member type is read under "RJ_", the markup fallback is "markuprj" with no class step,
        ''' and the discount category has no second reference price.
        ''' </summary>
        Public Shared Function GetPriceObatRJalan(ByVal noReg As String, ByVal kdBarang As String) As Price
            Dim MyPrice As Price = New Price
            Dim MyClass1 As DRAVANIX.Common.SetVar = New DRAVANIX.Common.SetVar
            ' This Registrasi is the unqualified type, unlike the RawatInap and RawatDarurat
            ' registrations used by the other visit functions.
            Dim [MyClass] As Registrasi = New Registrasi
            Dim MyClass2 As inventoryItem = New inventoryItem
            Dim dsReg As DataTable
            Dim dsItem As DataTable
            Dim kdKelas As String
            Dim kdJmBayar As String
            Dim markup As Decimal = 0
            Dim diskonObat As Decimal
            Dim diskonObatMbr As Decimal
            Dim diskonPbd As Decimal
            Dim diskon As Decimal
            Dim isRSBersalin As Boolean
            Dim kdInstansi As String
            Dim kdJnTarif As String
            Dim kdMarkup As String
            Dim tipeTr As String
            Dim discObat As Double
            Dim markupInstansi As Double
            Dim nilaiMarkupInst As Double
            Dim tglMulai As Date
            Dim tglAkhir As Date
            Dim aktif As Boolean
            Dim blacklist As Boolean
            Dim jminObat As Boolean
            Dim kontrak As Boolean
            Dim isMarkupInst As Boolean
            Dim kontrakAktif As Boolean
            Dim nilaiMarkup As Decimal
            Dim nilaiMarkupUntukBill As Decimal
            With [MyClass]
                .noreg = noReg.Trim
                dsReg = .SelectOne()
                ' A missing registration returns the freshly built Price before the item master is
                ' read.
                If dsReg.Rows.Count <= 0 Then
                    Return MyPrice
                End If
            End With ' Dengan MyClass
            With MyClass2
                .KdBarang = kdBarang.Trim
                dsItem = .SelectOne()
                If dsItem.Rows.Count <= 0 Then
                    Return MyPrice
                End If
            End With ' Dengan MyClass2

            kdKelas = MyClass1.GetValue("kdkelasrj", "RS_").Trim
            kdJmBayar = [MyClass].KdJmBayar.Value.Trim

            ' Outpatients use "diskonobatpbd", which emergency visits and over-the-counter sales
            ' also use.
            diskonPbd = CDec(MyClass1.GetValue("diskonobatpbd", "FM_"))
            diskonObat = MyClass2.DiscPasien.Value
            diskonObatMbr = 0

            If diskonObat > 0 Then
                diskon = diskonObat
            Else
                diskon = diskonPbd
            End If

            'Bukan Asuransi / Pribadi
            If kdJmBayar = MyClass1.GetValue("kdjmbayarpbd", "RS_").Trim Then
                ' Self-pay outpatients are priced with GetPriceObatRJalanPribadi, which has no
                ' class markup step; the discount example from the inpatient path applies
                ' unchanged.
                MyPrice.komptr1 = GetPriceObatRJalanPribadi(kdBarang)
                MyPrice.komptr1bb = MyPrice.komptr1 * diskon / 100
                MyPrice.dkomptr1 = MyPrice.komptr1

                MyPrice.komptr1sl = 0
                MyPrice.pdiskon = diskon

                Dim noMember As String = [MyClass].nomember.Value.Trim
                If noMember.Length = 0 Then
                    'No member tidak ada, tidak ada diskon
                    MyPrice.komptr1bb = 0
                Else
                    diskonObatMbr = CDec(MyClass1.GetValue("diskonobatmbr", "FM_"))

                    Dim myMember As Member = New Member
                    With myMember
                        .NoMember = noMember.Trim
                        Dim dsMember As DataTable = .SelectOne
                        If dsMember.Rows.Count > 0 Then
                            ' The member type setting is read under the "RJ_" prefix; "01" selects
                            ' the flat member percentage, and any other value selects the package
                            ' coverage.
                            If MyClass1.GetValue("jnmember", "RJ_") = "01" Then
                                MyPrice.komptr1bb = MyPrice.komptr1 * (diskonObatMbr / 100)
                                MyPrice.pdiskon = diskonObatMbr
                            Else
                                Dim MyClass4 As CoverageMember = New CoverageMember
                                With MyClass4
                                    .KdPaket = myMember.KdPaketMember.Value.Trim
                                    .KdItem = kdBarang
                                    .App = "FM_"

                                    If .SelectByKdPaketKdItem().Rows.Count > 0 Then
                                        If .FPersen.Value Then
                                            ' The same percentage or capped fixed-amount member
                                            ' rule as for inpatients, keyed by the member's
                                            ' package and this item.
                                            MyPrice.komptr1bb = MyPrice.komptr1 * (.DiskonPersen.Value / 100)
                                            MyPrice.pdiskon = .DiskonPersen.Value
                                        Else
                                            If MyPrice.komptr1 <> 0 Then
                                                If MyPrice.komptr1 > .DiskonNilai.Value Then
                                                    MyPrice.komptr1bb = .DiskonNilai.Value
                                                Else
                                                    MyPrice.komptr1bb = MyPrice.komptr1
                                                End If
                                            End If
                                            MyPrice.pdiskon = 0
                                        End If
                                    End If
                                End With ' Dengan MyClass4
                                MyClass4.Dispose()
                                MyClass4 = Nothing
                            End If
                        End If
                    End With
                    myMember.Dispose()
                    myMember = Nothing
                End If

            Else 'Bukan Pribadi / Asuransi

                ' The institution comes straight from the registration's KdPerusahaan. A code with
                ' no Instansi master row throws ArgumentOutOfRangeException at the lookup below.
                kdInstansi = [MyClass].KdPerusahaan.Value.Trim
                Dim mInstansi As Instansi = New Instansi
                With mInstansi
                    .Kdinstansi = kdInstansi.Trim
                    Dim dsInstansi As DataTable = .SelectOne
                    If dsInstansi.Rows.Count > 0 Then
                        blacklist = .Blacklist.Value
                        aktif = .Aktif.Value
                        ' The outpatient-specific fields are KontrakRJ, IsMarkupInstRJ,
                        ' MarkupInstRJ, Markuprj, KdMarkUpRJ and Jmdiscobatrj. The blacklist,
                        ' active flag, category, Jaminobat and dates are the same fields the other
                        ' visit types read.
                        kontrak = .KontrakRJ.Value
                        isMarkupInst = .IsMarkupInstRJ.Value
                        nilaiMarkupInst = .MarkupInstRJ.Value
                        jminObat = .Jaminobat.Value
                        tipeTr = .Tipetr.Value.Trim
                        kdJnTarif = .Kdjntarif.Value.Trim
                        tglMulai = .Tglmulai.Value
                        tglAkhir = .Tglakhir.Value
                        markupInstansi = .Markuprj.Value
                        kdMarkup = .KdMarkUpRJ.Value.Trim
                        discObat = .Jmdiscobatrj.Value
                    Else
                        Throw New ArgumentOutOfRangeException("Instansi", "Instansi: <B>" & UCase(kdInstansi.Trim) & "</B> tidak ada di master, transaksi tidak bisa dilanjutkan.")
                    End If

                    ' Any row from SelectIsInstansiRS marks the institution for the zeroing step
                    ' after the category split.
                    If .SelectIsInstansiRS().Rows.Count > 0 Then
                        isRSBersalin = True
                    Else
                        isRSBersalin = False
                    End If
                End With ' Dengan mInstansi
                mInstansi.Dispose()
                mInstansi = Nothing

                If blacklist Then
                    ' A blacklisted institution throws before the contract is examined.
                    Throw New ArgumentOutOfRangeException("Instansi", "Status black-list instansi: <B>" & UCase(kdInstansi.Trim) & "</B> aktif, transaksi tidak bisa dilanjutkan.")
                Else
                    ' The same validity rule as for inpatients: active flag, contract flag, start
                    ' not after now and end not before today.
                    If aktif = True _
                    And Date.Now >= tglMulai _
                    And Date.Today <= tglAkhir _
                    And kontrak = True Then
                        kontrakAktif = True
                    Else
                        kontrakAktif = False
                    End If
                End If

                If kontrakAktif Then

                    nilaiMarkup = 0
                    nilaiMarkupUntukBill = 0

                    ' Base price plus PPN, e.g. 1,000 at 10 percent gives 1,100; a positive
                    ' Hrgjual replaces it and leaves nilaiMarkup at 0.
                    MyPrice.dkomptr1 = MyClass2.Hargadsr.Value * (1 + (MyClass1.GetValue("ppn", "FM_") / 100))             'Harga beli + PPN

                    'Jika harga jual tidak 0, maka nilai markup diambil dari selisih harga jual dengan harga beli.
                    If MyClass2.Hrgjual.Value > 0 Then
                        MyPrice.dkomptr1 = MyClass2.Hrgjual.Value
                    Else

                        ' The same priority as for inpatients up to the item markup table; after
                        ' that it goes straight to the "markuprj" setting with no class lookup.
                        If kdInstansi.Trim.ToUpper = MyClass1.GetValue("INSTANSIRS", "RS_").Trim.ToUpper Then
                            nilaiMarkup = 0
                        Else
                            'Nilai markup obat dari master instansi menggunakan persentase
                            If markupInstansi > 0 Then
                                nilaiMarkup = markupInstansi
                            Else
                                If kdMarkup.Trim.Length > 0 Then
                                    ' The range lookup runs on the base including PPN; a price
                                    ' outside every range yields 0 with no fallback.
                                    nilaiMarkup = GetMarkUpObat(kdMarkup.Trim, MyPrice.dkomptr1)
                                Else
                                    If MyClass2.Markup.Value > 0 Then
                                        nilaiMarkup = MyClass2.Markup.Value
                                    Else
                                        If MyClass2.Kdmarkup.Value.Trim.Length > 0 Then
                                            nilaiMarkup = GetMarkUpObat(MyClass2.Kdmarkup.Value.Trim, MyPrice.dkomptr1)
                                        Else
                                            ' The last resort for outpatients. A non-numeric
                                            ' setting makes CDec throw InvalidCastException.
                                            nilaiMarkup = CDec(MyClass1.GetValue("markuprj", "FM_"))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Only this first derivation reaches MyPrice.markup.
                    markup = nilaiMarkup

                    'Markup ditambahlan dari master instansi menggunakan persentase
                    'tetapi hanya diberlakukan pada item yang tidak diberi markup pada master item
                    If isMarkupInst = True Then

                        If nilaiMarkupInst > 0 Then
                            ' Compounding example: 1,100 × 1.2 × 1.05 = 1,386 when nilaiMarkup is
                            ' 20 and MarkupInstRJ is 5.
                            MyPrice.dkomptr1 = (MyPrice.dkomptr1 * (1 + (nilaiMarkup / 100))) * (1 + (nilaiMarkupInst / 100))
                        Else
                            Dim MyMarkup As MarkupInstansi = New MarkupInstansi
                            With MyMarkup

                                .KdInstansi = kdInstansi.Trim
                                .KdItem = kdBarang.Trim
                                .App = "FM_"

                                ' With no institution-wide percentage, a per-item MarkupInstansi
                                ' row adds either a compounded percentage or a fixed MarkupNilai1;
                                ' with no row, only nilaiMarkup applies.
                                If .SelectByKdInstansiKdItem().Rows.Count > 0 Then
                                    If .FPersen.Value Then
                                        MyPrice.dkomptr1 = (MyPrice.dkomptr1 * (1 + (nilaiMarkup / 100))) * (1 + (.MarkupPersen.Value / 100))
                                    Else
                                        MyPrice.dkomptr1 = (MyPrice.dkomptr1 * (1 + (nilaiMarkup / 100))) + .MarkupNilai1.Value
                                    End If
                                Else
                                    MyPrice.dkomptr1 *= (1 + (nilaiMarkup / 100))
                                End If

                            End With ' Dengan MyMarkup
                            MyMarkup.Dispose()
                            MyMarkup = Nothing
                        End If
                    Else
                        MyPrice.dkomptr1 *= (1 + (nilaiMarkup / 100))
                    End If

                    'Harga dari master barang masih bisa lebih besar dari HET
                    If MyPrice.dkomptr1 > MyClass2.Het.Value And MyClass2.Het.Value > 0 Then
                        ' The cap only applies when Het is positive; a Het of 0 leaves dkomptr1 as
                        ' computed.
                        MyPrice.dkomptr1 = MyClass2.Het.Value
                    End If

                    ' komptr1 starts as the full contract price before the category split.
                    MyPrice.komptr1 = MyPrice.dkomptr1
                    Select Case tipeTr
                        'Jika kategori cosharing
                        Case Is = MyClass1.GetValue("COSHARING", "RS_").Trim
                            ' Cosharing with Jaminobat splits dkomptr1 by Jmdiscobatrj and, unlike
                            ' the inpatient branch, clears pdiskon right here.
                            If jminObat Then
                                MyPrice.komptr1 = MyPrice.dkomptr1 * (discObat / 100)
                                MyPrice.komptr1sl = MyPrice.dkomptr1 * ((100 - discObat) / 100)
                                MyPrice.pdiskon = 0
                            Else

                                Dim isiCov As Boolean = True
                                Dim mCoverageInst As CoverageInstansi = New CoverageInstansi
                                With mCoverageInst

                                    .KdInstansi = kdInstansi.Trim
                                    .KdItem = kdBarang.Trim
                                    .App = "FM_"

                                    ' The coverage semantics are the same as for inpatients:
                                    ' isiCov defaults to an include list when there is no status
                                    ' row, and the Include flag reverses what a listed item means.
                                    If .GetStatusCoverage().Rows.Count > 0 Then
                                        isiCov = .Include.Value
                                    End If

                                    If isiCov = True Then

                                        If .SelectOne().Rows.Count > 0 Then
                                            If .FPersen.Value Then
                                                ' Covered items split dkomptr1 by NilaiPc percent,
                                                ' or by min(dkomptr1, NilaiRp1) plus remainder for a
                                                ' fixed rule, with pdiskon cleared.
                                                MyPrice.komptr1 = MyPrice.dkomptr1 * (.NilaiPc.Value / 100)
                                                MyPrice.komptr1sl = MyPrice.dkomptr1 * ((100 - .NilaiPc.Value) / 100)
                                            Else
                                                If MyPrice.dkomptr1 > .NilaiRp1.Value Then
                                                    MyPrice.komptr1 = .NilaiRp1.Value
                                                    MyPrice.komptr1sl = MyPrice.dkomptr1 - .NilaiRp1.Value
                                                Else
                                                    MyPrice.komptr1 = MyPrice.dkomptr1
                                                    MyPrice.komptr1sl = 0
                                                End If
                                            End If
                                            MyPrice.pdiskon = 0
                                        Else
                                            ' An uncovered item bills the Pribadi price in
                                            ' komptr1sl. komptr1bb is later reset to 0, but
                                            ' pdiskon keeps diskon, unlike the inpatient cosharing
                                            ' branch which clears it.
                                            MyPrice.komptr1 = 0
                                            MyPrice.komptr1sl = GetPriceObatRJalanPribadi(kdBarang)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                            MyPrice.pdiskon = diskon
                                        End If

                                    Else
                                        If .SelectOne().Rows.Count = 0 Then
                                            ' An exclude list where this item is unlisted splits
                                            ' dkomptr1 by Jmdiscobatrj, as in the Jaminobat case.
                                            MyPrice.komptr1 = MyPrice.dkomptr1 * (discObat / 100)
                                            MyPrice.komptr1sl = MyPrice.dkomptr1 * ((100 - discObat) / 100)
                                            MyPrice.pdiskon = 0
                                        Else
                                            MyPrice.komptr1 = 0
                                            MyPrice.komptr1sl = GetPriceObatRJalanPribadi(kdBarang)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                            MyPrice.pdiskon = diskon
                                        End If
                                    End If

                                End With
                                mCoverageInst.Dispose()
                                mCoverageInst = Nothing
                            End If

                            ' Only the discount amount is reset after cosharing; pdiskon keeps
                            ' whatever the branch above assigned.
                            MyPrice.komptr1bb = 0

                            'Jika kategori plafond
                        Case Is = MyClass1.GetValue("PLAFON", "RS_").Trim
                            ' Outpatient plafon keeps komptr1 equal to dkomptr1 but sets pdiskon
                            ' to diskon without assigning a matching komptr1bb.
                            MyPrice.pdiskon = diskon

                        Case Else
                            'Jika Obat di Jamin RS
                            If jminObat Then
                                ' Outpatient discount category: there is no komptr1dtd comparison,
                                ' and no branch of this Case assigns pdiskon. With Jaminobat the
                                ' discount is Jmdiscobatrj percent of komptr1, e.g. 1,300 at 10
                                ' gives 130.
                                MyPrice.komptr1bb = MyPrice.komptr1 * discObat / 100
                            Else

                                Dim isiCov As Boolean = True
                                Dim mCoverageInst As CoverageInstansi = New CoverageInstansi
                                With mCoverageInst

                                    .KdInstansi = kdInstansi.Trim
                                    .KdItem = kdBarang.Trim
                                    .App = "FM_"

                                    ' The Include flag decides whether a coverage row means
                                    ' covered or excluded, and isiCov stays True when there is no
                                    ' status row.
                                    If .GetStatusCoverage().Rows.Count > 0 Then
                                        isiCov = .Include.Value
                                    End If

                                    If isiCov = True Then
                                        If .SelectOne().Rows.Count > 0 Then
                                            If .FPersen.Value Then
                                                ' A percentage rule takes NilaiPc percent of
                                                ' komptr1; a fixed rule takes NilaiRp1, capped at
                                                ' komptr1.
                                                MyPrice.komptr1bb = MyPrice.komptr1 * (.NilaiPc.Value / 100)
                                            Else
                                                If MyPrice.komptr1 > .NilaiRp1.Value Then
                                                    MyPrice.komptr1bb = .NilaiRp1.Value
                                                Else
                                                    MyPrice.komptr1bb = MyPrice.komptr1
                                                End If
                                            End If
                                        Else
                                            ' Uncovered items move the outpatient Pribadi price
                                            ' into komptr1sl and take the standard diskon on it.
                                            MyPrice.komptr1 = 0
                                            MyPrice.komptr1sl = GetPriceObatRJalanPribadi(kdBarang)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                        End If
                                    Else
                                        If .SelectOne().Rows.Count = 0 Then
                                            ' An exclude list where this item is unlisted uses
                                            ' Jmdiscobatrj percent of komptr1 as the discount.
                                            MyPrice.komptr1bb = MyPrice.komptr1 * discObat / 100
                                        Else
                                            MyPrice.komptr1 = 0
                                            MyPrice.komptr1sl = GetPriceObatRJalanPribadi(kdBarang)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                        End If
                                    End If

                                End With ' Dengan mCoverageInst
                                mCoverageInst.Dispose()
                                mCoverageInst = Nothing
                            End If ' If jminObat Then
                    End Select

                    If isRSBersalin Then
                        ' The same zeroing of komptr1, komptr1sl, komptr1bb and pdiskon for
                        ' hospital-marked institutions, with dkomptr1 kept and the setting
                        ' converted by CBool.
                        If Not CBool(MyClass1.GetValue("IsTanggunganRSDiakuiPendapatan", "RS_").Trim) Then
                            MyPrice.komptr1 = 0
                            MyPrice.komptr1sl = 0
                            MyPrice.komptr1bb = 0
                            MyPrice.pdiskon = 0
                        End If
                    End If
                Else
                    If tipeTr.Trim = MyClass1.GetValue("PLAFON", "RS_").Trim Then
                        ' Non-contract plafon: Pribadi price in komptr1 with the standard
                        ' discount. This path assigns no pdiskon.
                        MyPrice.komptr1 = GetPriceObatRJalanPribadi(kdBarang)
                        MyPrice.komptr1sl = 0
                        MyPrice.komptr1bb = MyPrice.komptr1 * diskon / 100
                    Else

                        MyPrice.komptr1 = 0
                        ' Non-contract, any other category: the Pribadi price moves to komptr1sl
                        ' and the discount is computed on it. dkomptr1 and pdiskon are not
                        ' assigned.
                        MyPrice.komptr1sl = GetPriceObatRJalanPribadi(kdBarang)
                        MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                    End If
                End If

            End If

            [MyClass].Dispose()
            [MyClass] = Nothing
            MyClass2.Dispose()
            MyClass2 = Nothing
            ' markup is copied after disposal; it holds the first-pass contract markup, or 0 on
            ' every other path.
            MyPrice.markup = markup

            Return MyPrice

        End Function

        ''' <summary>
        ''' Self-pay outpatient selling price: a positive Hrgjual as is; otherwise the base plus PPN
        ''' raised by the item percentage, the item markup table or the "markuprj" setting, with no
        ''' class step. A positive Het caps the result.
        ''' </summary>
        Private Shared Function GetPriceObatRJalanPribadi(ByVal kdBarang As String) As Decimal

            Dim MyClass1 As DRAVANIX.Common.SetVar = New DRAVANIX.Common.SetVar
            ' This item object is built with HisConfiguration.ConnectionString, unlike the
            ' parameterless construction in the inpatient helper.
            Dim MyClass2 As inventoryItem = New inventoryItem(HisConfiguration.ConnectionString)
            Dim hasil As Decimal
            Dim markup As Decimal

            With MyClass2
                .KdBarang = kdBarang.Trim
                .SelectOne()
                If .Hrgjual.Value > 0 Then
                    hasil = .Hrgjual.Value
                Else
                    hasil = .Hargadsr.Value * (1 + (CDec(MyClass1.GetValue("ppn", "FM_")) / 100))             'Harga beli + PPN
                    If .Markup.Value > 0 Then
                        markup = .Markup.Value
                    Else
                        If Len(.Kdmarkup.Value.Trim) > 0 Then
                            ' The range lookup on the price including PPN; 0 when nothing matches,
                            ' which leaves the price at base plus PPN.
                            markup = GetMarkUpObat(.Kdmarkup.Value.Trim, hasil)
                        Else
                            markup = CDec(MyClass1.GetValue("markuprj", "FM_"))
                        End If
                    End If
                    ' Example: 1,100 with a markuprj of 30 gives 1,430, before the Het ceiling.
                    hasil *= (1 + (markup / 100))
                End If

                ' A positive Het also caps a positive Hrgjual.
                If hasil > .Het.Value And .Het.Value > 0 Then
                    hasil = .Het.Value
                End If

            End With
            MyClass2.Dispose()
            MyClass2 = Nothing

            Return hasil

        End Function

        ''' <summary>
        ''' Emergency price, identical in structure to the outpatient function. It uses the
        ''' RawatDarurat registration, the "kdkelasrd" setting, the emergency (RD) institution
        ''' fields, member type under "RD_", and the "markuprd" setting as the last markup fallback.
        ''' Plafon sets pdiskon to diskon, and the discount category assigns pdiskon on every
        ''' branch.
        ''' </summary>
        Public Shared Function GetPriceObatRDarurat(ByVal noReg As String, ByVal kdBarang As String) As Price
            Dim MyPrice As Price = New Price
            Dim MyClass1 As DRAVANIX.Common.SetVar = New DRAVANIX.Common.SetVar
            Dim [MyClass] As RawatDarurat.Registrasi = New RawatDarurat.Registrasi
            Dim MyClass2 As inventoryItem = New inventoryItem
            Dim dsReg As DataTable
            Dim dsItem As DataTable
            Dim kdKelas As String
            Dim kdJmBayar As String
            Dim markup As Decimal = 0
            Dim diskonObat As Decimal
            Dim diskonObatMbr As Decimal
            Dim diskonPbd As Decimal
            Dim diskon As Decimal
            Dim isRSBersalin As Boolean
            Dim kdInstansi As String
            Dim kdJnTarif As String
            Dim kdMarkup As String
            Dim tipeTr As String
            Dim discObat As Double
            Dim markupInstansi As Double
            Dim nilaiMarkupInst As Double
            Dim tglMulai As Date
            Dim tglAkhir As Date
            Dim aktif As Boolean
            Dim blacklist As Boolean
            Dim jminObat As Boolean
            Dim kontrak As Boolean
            Dim isMarkupInst As Boolean
            Dim kontrakAktif As Boolean
            Dim nilaiMarkup As Decimal
            Dim nilaiMarkupUntukBill As Decimal
            With [MyClass]
                .NoReg = noReg.Trim
                dsReg = .SelectOne()
                ' A missing emergency registration returns the freshly built Price.
                If dsReg.Rows.Count <= 0 Then
                    Return MyPrice
                End If
            End With ' Dengan MyClass
            With MyClass2
                .KdBarang = kdBarang.Trim
                dsItem = .SelectOne()
                If dsItem.Rows.Count <= 0 Then
                    Return MyPrice
                End If
            End With ' Dengan MyClass2
            ' The class code comes from the "kdkelasrd" setting, not from the registration.
            kdKelas = MyClass1.GetValue("kdkelasrd", "RS_").Trim
            kdJmBayar = [MyClass].kdjmbayar.Value.Trim

            diskonPbd = CDec(MyClass1.GetValue("diskonobatpbd", "FM_"))
            diskonObat = MyClass2.DiscPasien.Value
            diskonObatMbr = 0

            If diskonObat > 0 Then
                diskon = diskonObat
            Else
                diskon = diskonPbd
            End If

            'Bukan Asuransi / Pribadi
            If kdJmBayar = MyClass1.GetValue("kdjmbayarpbd", "RS_").Trim Then
                ' Self-pay emergency patients get the RDarurat Pribadi price, e.g. 13,000 with
                ' diskon 5 gives komptr1bb 650 before the member checks.
                MyPrice.komptr1 = GetPriceObatRDaruratPribadi(kdBarang)
                MyPrice.komptr1bb = MyPrice.komptr1 * diskon / 100
                MyPrice.dkomptr1 = MyPrice.komptr1

                MyPrice.komptr1sl = 0
                MyPrice.pdiskon = diskon

                Dim noMember As String = [MyClass].nomember.Value.Trim
                If noMember.Length = 0 Then
                    'No member tidak ada, tidak ada diskon
                    MyPrice.komptr1bb = 0
                Else
                    diskonObatMbr = CDec(MyClass1.GetValue("diskonobatmbr", "FM_"))

                    Dim myMember As Member = New Member
                    With myMember
                        .NoMember = noMember.Trim
                        Dim dsMember As DataTable = .SelectOne
                        If dsMember.Rows.Count > 0 Then
                            ' The member type is read under "RD_"; "01" selects the flat member
                            ' percentage and any other value selects the package coverage rule.
                            If MyClass1.GetValue("jnmember", "RD_") = "01" Then
                                MyPrice.komptr1bb = MyPrice.komptr1 * (diskonObatMbr / 100)
                                MyPrice.pdiskon = diskonObatMbr
                            Else
                                Dim MyClass4 As CoverageMember = New CoverageMember
                                With MyClass4
                                    .KdPaket = myMember.KdPaketMember.Value.Trim
                                    .KdItem = kdBarang
                                    .App = "FM_"

                                    If .SelectByKdPaketKdItem().Rows.Count > 0 Then
                                        If .FPersen.Value Then
                                            MyPrice.komptr1bb = MyPrice.komptr1 * (.DiskonPersen.Value / 100)
                                            MyPrice.pdiskon = .DiskonPersen.Value
                                        Else
                                            If MyPrice.komptr1 <> 0 Then
                                                If MyPrice.komptr1 > .DiskonNilai.Value Then
                                                    MyPrice.komptr1bb = .DiskonNilai.Value
                                                Else
                                                    MyPrice.komptr1bb = MyPrice.komptr1
                                                End If
                                            End If
                                            MyPrice.pdiskon = 0
                                        End If
                                    End If
                                End With ' Dengan MyClass4
                                MyClass4.Dispose()
                                MyClass4 = Nothing
                            End If
                        End If
                    End With
                    myMember.Dispose()
                    myMember = Nothing
                End If

            Else 'Bukan Pribadi / Asuransi

                ' The institution comes from the registration's kdperusahaan, with no separate
                ' payer record.
                kdInstansi = [MyClass].kdperusahaan.Value.Trim
                Dim mInstansi As Instansi = New Instansi
                With mInstansi
                    .Kdinstansi = kdInstansi.Trim
                    Dim dsInstansi As DataTable = .SelectOne
                    If dsInstansi.Rows.Count > 0 Then
                        blacklist = .Blacklist.Value
                        aktif = .Aktif.Value
                        ' The emergency fields are KontrakRD, IsMarkupInstRD, MarkupInstRD,
                        ' Markuprd, KdMarkUpRD and Jmdiscobatrd.
                        kontrak = .KontrakRD.Value
                        isMarkupInst = .IsMarkupInstRD.Value
                        nilaiMarkupInst = .MarkupInstRD.Value
                        jminObat = .Jaminobat.Value
                        tipeTr = .Tipetr.Value.Trim
                        kdJnTarif = .Kdjntarif.Value.Trim
                        tglMulai = .Tglmulai.Value
                        tglAkhir = .Tglakhir.Value
                        markupInstansi = .Markuprd.Value
                        kdMarkup = .KdMarkUpRD.Value.Trim
                        discObat = .Jmdiscobatrd.Value
                    Else
                        Throw New ArgumentOutOfRangeException("Instansi", "Instansi: <B>" & UCase(kdInstansi.Trim) & "</B> tidak ada di master, transaksi tidak bisa dilanjutkan.")
                    End If

                    If .SelectIsInstansiRS().Rows.Count > 0 Then
                        isRSBersalin = True
                    Else
                        isRSBersalin = False
                    End If
                End With ' Dengan mInstansi
                mInstansi.Dispose()
                mInstansi = Nothing

                If blacklist Then
                    ' A blacklisted institution throws here, before the contract dates are
                    ' evaluated.
                    Throw New ArgumentOutOfRangeException("Instansi", "Status black-list instansi: <B>" & UCase(kdInstansi.Trim) & "</B> aktif, transaksi tidak bisa dilanjutkan.")
                Else
                    ' The same contract rule as the other visit types; any failed condition sends
                    ' pricing to the non-contract fallback.
                    If aktif = True _
                    And Date.Now >= tglMulai _
                    And Date.Today <= tglAkhir _
                    And kontrak = True Then
                        kontrakAktif = True
                    Else
                        kontrakAktif = False
                    End If
                End If

                If kontrakAktif Then

                    nilaiMarkup = 0
                    nilaiMarkupUntukBill = 0

                    MyPrice.dkomptr1 = MyClass2.Hargadsr.Value * (1 + (MyClass1.GetValue("ppn", "FM_") / 100))             'Harga beli + PPN

                    'Jika harga jual tidak 0, maka nilai markup diambil dari selisih harga jual dengan harga beli.
                    If MyClass2.Hrgjual.Value > 0 Then
                        MyPrice.dkomptr1 = MyClass2.Hrgjual.Value
                    Else

                        ' The same priority chain; when the institution, item and table sources
                        ' all yield nothing, the "markuprd" setting applies.
                        If kdInstansi.Trim.ToUpper = MyClass1.GetValue("INSTANSIRS", "RS_").Trim.ToUpper Then
                            nilaiMarkup = 0
                        Else
                            'Nilai markup obat dari master instansi menggunakan persentase
                            If markupInstansi > 0 Then
                                nilaiMarkup = markupInstansi
                            Else
                                If kdMarkup.Trim.Length > 0 Then
                                    nilaiMarkup = GetMarkUpObat(kdMarkup.Trim, MyPrice.dkomptr1)
                                Else
                                    If MyClass2.Markup.Value > 0 Then
                                        nilaiMarkup = MyClass2.Markup.Value
                                    Else
                                        If MyClass2.Kdmarkup.Value.Trim.Length > 0 Then
                                            nilaiMarkup = GetMarkUpObat(MyClass2.Kdmarkup.Value.Trim, MyPrice.dkomptr1)
                                        Else
                                            nilaiMarkup = CDec(MyClass1.GetValue("markuprd", "FM_"))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' First-pass markup recorded for MyPrice.markup.
                    markup = nilaiMarkup

                    'Markup ditambahlan dari master instansi menggunakan persentase
                    'tetapi hanya diberlakukan pada item yang tidak diberi markup pada master item
                    If isMarkupInst = True Then

                        If nilaiMarkupInst > 0 Then
                            ' The institution percentage compounds on the item markup, e.g. 1,100
                            ' × 1.2 × 1.05 = 1,386.
                            MyPrice.dkomptr1 = (MyPrice.dkomptr1 * (1 + (nilaiMarkup / 100))) * (1 + (nilaiMarkupInst / 100))
                        Else
                            Dim MyMarkup As MarkupInstansi = New MarkupInstansi
                            With MyMarkup

                                .KdInstansi = kdInstansi.Trim
                                .KdItem = kdBarang.Trim
                                .App = "FM_"

                                ' A per-item institution markup applies only when the
                                ' institution-wide percentage is not positive.
                                If .SelectByKdInstansiKdItem().Rows.Count > 0 Then
                                    If .FPersen.Value Then
                                        MyPrice.dkomptr1 = (MyPrice.dkomptr1 * (1 + (nilaiMarkup / 100))) * (1 + (.MarkupPersen.Value / 100))
                                    Else
                                        MyPrice.dkomptr1 = (MyPrice.dkomptr1 * (1 + (nilaiMarkup / 100))) + .MarkupNilai1.Value
                                    End If
                                Else
                                    MyPrice.dkomptr1 *= (1 + (nilaiMarkup / 100))
                                End If

                            End With ' Dengan MyMarkup
                            MyMarkup.Dispose()
                            MyMarkup = Nothing
                        End If
                    Else
                        MyPrice.dkomptr1 *= (1 + (nilaiMarkup / 100))
                    End If

                    'Harga dari master barang masih bisa lebih besar dari HET
                    If MyPrice.dkomptr1 > MyClass2.Het.Value And MyClass2.Het.Value > 0 Then
                        ' The Het ceiling applies only when Het is positive.
                        MyPrice.dkomptr1 = MyClass2.Het.Value
                    End If

                    MyPrice.komptr1 = MyPrice.dkomptr1

                    Select Case tipeTr
                        'Jika kategori cosharing
                        Case Is = MyClass1.GetValue("COSHARING", "RS_").Trim
                            ' Cosharing with Jaminobat splits by Jmdiscobatrj, e.g. 1,300 at 80
                            ' gives 1,040 and 260, and clears pdiskon.
                            If jminObat Then
                                MyPrice.komptr1 = MyPrice.dkomptr1 * (discObat / 100)
                                MyPrice.komptr1sl = MyPrice.dkomptr1 * ((100 - discObat) / 100)
                                MyPrice.pdiskon = 0
                            Else

                                Dim isiCov As Boolean = True
                                Dim mCoverageInst As CoverageInstansi = New CoverageInstansi
                                With mCoverageInst

                                    .KdInstansi = kdInstansi.Trim
                                    .KdItem = kdBarang.Trim
                                    .App = "FM_"

                                    ' isiCov keeps its True default unless a status row supplies
                                    ' the Include flag.
                                    If .GetStatusCoverage().Rows.Count > 0 Then
                                        isiCov = .Include.Value
                                    End If

                                    If isiCov = True Then

                                        If .SelectOne().Rows.Count > 0 Then
                                            If .FPersen.Value Then
                                                MyPrice.komptr1 = MyPrice.dkomptr1 * (.NilaiPc.Value / 100)
                                                MyPrice.komptr1sl = MyPrice.dkomptr1 * ((100 - .NilaiPc.Value) / 100)
                                            Else
                                                If MyPrice.dkomptr1 > .NilaiRp1.Value Then
                                                    MyPrice.komptr1 = .NilaiRp1.Value
                                                    MyPrice.komptr1sl = MyPrice.dkomptr1 - .NilaiRp1.Value
                                                Else
                                                    MyPrice.komptr1 = MyPrice.dkomptr1
                                                    MyPrice.komptr1sl = 0
                                                End If
                                            End If
                                            MyPrice.pdiskon = 0
                                        Else
                                            ' An uncovered item bills the Pribadi price in
                                            ' komptr1sl; komptr1bb is reset after the block, but
                                            ' pdiskon stays diskon.
                                            MyPrice.komptr1 = 0
                                            MyPrice.komptr1sl = GetPriceObatRDaruratPribadi(kdBarang)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                            MyPrice.pdiskon = diskon
                                        End If

                                    Else
                                        If .SelectOne().Rows.Count = 0 Then
                                            MyPrice.komptr1 = MyPrice.dkomptr1 * (discObat / 100)
                                            MyPrice.komptr1sl = MyPrice.dkomptr1 * ((100 - discObat) / 100)
                                            MyPrice.pdiskon = 0
                                        Else
                                            MyPrice.komptr1 = 0
                                            MyPrice.komptr1sl = GetPriceObatRDaruratPribadi(kdBarang)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                            MyPrice.pdiskon = diskon
                                        End If
                                    End If

                                End With
                                mCoverageInst.Dispose()
                                mCoverageInst = Nothing
                            End If

                            ' Only komptr1bb is cleared after cosharing, matching the outpatient
                            ' function.
                            MyPrice.komptr1bb = 0

                            'Jika kategori plafond
                        Case Is = MyClass1.GetValue("PLAFON", "RS_").Trim
                            ' Plafon keeps the full contract price in komptr1 and reports diskon
                            ' as pdiskon without a discount amount.
                            MyPrice.pdiskon = diskon

                        Case Else

                            'Jika Obat di Jamin RS
                            If jminObat Then
                                ' Discount category with Jaminobat: Jmdiscobatrj percent of
                                ' komptr1 with a matching pdiskon. No komptr1dtd comparison is
                                ' made for emergency visits.
                                MyPrice.komptr1bb = MyPrice.komptr1 * discObat / 100
                                MyPrice.pdiskon = discObat
                            Else

                                Dim isiCov As Boolean = True
                                Dim mCoverageInst As CoverageInstansi = New CoverageInstansi
                                With mCoverageInst
                                    .KdInstansi = kdInstansi.Trim
                                    .KdItem = kdBarang.Trim
                                    .App = "FM_"

                                    If .GetStatusCoverage().Rows.Count > 0 Then
                                        isiCov = .Include.Value
                                    End If

                                    If isiCov = True Then

                                        If .SelectOne().Rows.Count > 0 Then
                                            If .FPersen.Value Then
                                                ' A percentage rule gives NilaiPc percent of
                                                ' komptr1, and a fixed rule gives NilaiRp1 capped at
                                                ' komptr1 with pdiskon 0.
                                                MyPrice.komptr1bb = MyPrice.komptr1 * (.NilaiPc.Value / 100)
                                                MyPrice.pdiskon = .NilaiPc.Value
                                            Else
                                                If MyPrice.komptr1 > .NilaiRp1.Value Then
                                                    MyPrice.komptr1bb = .NilaiRp1.Value
                                                Else
                                                    MyPrice.komptr1bb = MyPrice.komptr1
                                                End If
                                                MyPrice.pdiskon = 0
                                            End If
                                        Else
                                            ' Uncovered items: komptr1 zero, the Pribadi price in
                                            ' komptr1sl, and the standard diskon amount and
                                            ' percentage.
                                            MyPrice.komptr1 = 0
                                            MyPrice.komptr1sl = GetPriceObatRDaruratPribadi(kdBarang)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                            MyPrice.pdiskon = diskon
                                        End If
                                    Else
                                        If .SelectOne().Rows.Count = 0 Then
                                            ' An exclude list where this item is unlisted takes
                                            ' Jmdiscobatrj as the discount percentage.
                                            MyPrice.komptr1bb = MyPrice.komptr1 * discObat / 100
                                            MyPrice.pdiskon = discObat
                                        Else
                                            MyPrice.komptr1 = 0
                                            MyPrice.komptr1sl = GetPriceObatRDaruratPribadi(kdBarang)
                                            MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                                            MyPrice.pdiskon = diskon
                                        End If
                                    End If

                                End With ' Dengan mCoverageInst
                                mCoverageInst.Dispose()
                                mCoverageInst = Nothing
                            End If ' If jminObat Then
                    End Select

                    If isRSBersalin Then
                        ' Hospital-marked institutions have their billed amounts zeroed unless the
                        ' setting converts to True; dkomptr1 stays.
                        If Not CBool(MyClass1.GetValue("IsTanggunganRSDiakuiPendapatan", "RS_").Trim) Then
                            MyPrice.komptr1 = 0
                            MyPrice.komptr1sl = 0
                            MyPrice.komptr1bb = 0
                            MyPrice.pdiskon = 0
                        End If
                    End If
                Else
                    ' The non-contract fallback sets pdiskon to diskon in both branches, unlike
                    ' the outpatient version.
                    If tipeTr.Trim = MyClass1.GetValue("PLAFON", "RS_").Trim Then
                        MyPrice.komptr1 = GetPriceObatRDaruratPribadi(kdBarang)
                        MyPrice.komptr1sl = 0
                        MyPrice.komptr1bb = MyPrice.komptr1 * diskon / 100
                        MyPrice.pdiskon = diskon
                    Else
                        MyPrice.komptr1 = 0
                        MyPrice.komptr1sl = GetPriceObatRDaruratPribadi(kdBarang)
                        MyPrice.komptr1bb = MyPrice.komptr1sl * diskon / 100
                        MyPrice.pdiskon = diskon
                    End If
                End If
            End If
            [MyClass].Dispose()
            [MyClass] = Nothing
            MyClass2.Dispose()
            MyClass2 = Nothing
            ' markup is 0 except after an active-contract derivation.
            MyPrice.markup = markup

            Return MyPrice

        End Function

        ''' <summary>
        ''' Self-pay emergency selling price, the same as the outpatient helper except that the last
        ''' fallback is the "markuprd" setting.
        ''' </summary>
        Private Shared Function GetPriceObatRDaruratPribadi(ByVal kdBarang As String) As Decimal

            Dim MyClass1 As DRAVANIX.Common.SetVar = New DRAVANIX.Common.SetVar
            Dim MyClass2 As inventoryItem = New inventoryItem(HisConfiguration.ConnectionString)
            Dim hasil As Decimal
            Dim markup As Decimal

            With MyClass2
                .KdBarang = kdBarang.Trim
                .SelectOne()
                If .Hrgjual.Value > 0 Then
                    hasil = .Hrgjual.Value
                Else
                    hasil = .Hargadsr.Value * (1 + (CDec(MyClass1.GetValue("ppn", "FM_")) / 100))             'Harga beli + PPN
                    If .Markup.Value > 0 Then
                        markup = .Markup.Value
                    Else
                        If Len(.Kdmarkup.Value.Trim) > 0 Then
                            ' The range lookup on the price including PPN; returns 0 when no range
                            ' contains it.
                            markup = GetMarkUpObat(.Kdmarkup.Value.Trim, hasil)
                        Else
                            markup = CDec(MyClass1.GetValue("markuprd", "FM_"))
                        End If
                    End If
                    ' Example: 1,100 with markup 20 gives 1,320.
                    hasil *= (1 + (markup / 100))
                End If

                ' A positive Het caps both the marked-up price and a positive Hrgjual.
                If hasil > .Het.Value And .Het.Value > 0 Then
                    hasil = .Het.Value
                End If

            End With
            MyClass2.Dispose()
            MyClass2 = Nothing

            Return hasil

        End Function

        ''' <summary>
        ''' Over-the-counter price with no registration, member or contract logic. KdInstansi only
        ''' feeds the hospital check; the item always gets the Bebas Pribadi price with the standard
        ''' discount, and MyPrice.markup stays 0.
        ''' </summary>
        Public Shared Function GetPriceObatBebas(ByVal KdInstansi As String, ByVal KdBarang As String) As Price
            Dim MyPrice As Price = New Price
            Dim MyClass1 As DRAVANIX.Common.SetVar = New DRAVANIX.Common.SetVar
            Dim MyClass2 As inventoryItem = New inventoryItem(HisConfiguration.ConnectionString)
            Dim markup As Decimal = 0
            Dim mInstansi As Instansi = New Instansi
            Dim isRSBersalin As Boolean
            Dim diskonObat As Decimal
            Dim diskonObatMbr As Decimal
            Dim diskonPbd As Decimal
            Dim diskon As Decimal

            With MyClass2
                .KdBarang = KdBarang.Trim
                ' An unknown item returns the freshly built Price before any setting is read.
                If .SelectOne().Rows.Count <= 0 Then
                    Return MyPrice
                End If
            End With ' Dengan MyClass2

            ' The same default percentage setting as outpatient and emergency self-payers,
            ' overridden by a positive item DiscPasien.
            diskonPbd = CDec(MyClass1.GetValue("diskonobatpbd", "FM_"))
            diskonObat = MyClass2.DiscPasien.Value
            diskonObatMbr = 0

            If diskonObat > 0 Then
                diskon = diskonObat
            Else
                diskon = diskonPbd
            End If

            ' The institution is not loaded or checked for a blacklist; only SelectIsInstansiRS
            ' runs for the given code.
            With mInstansi
                .Kdinstansi = KdInstansi.Trim
                If .SelectIsInstansiRS().Rows.Count > 0 Then
                    isRSBersalin = True
                Else
                    isRSBersalin = False
                End If
            End With ' Dengan mInstansi

            ' Example: a selling price of 13,000 with diskon 5 gives komptr1 and dkomptr1 of
            ' 13,000, komptr1bb 650 and komptr1sl 0.
            MyPrice.komptr1 = GetPriceObatBebasPribadi(KdBarang.Trim)
            MyPrice.komptr1sl = 0
            MyPrice.komptr1bb = MyPrice.komptr1 * (diskon / 100)
            MyPrice.dkomptr1 = MyPrice.komptr1
            MyPrice.pdiskon = diskon

            ' Unlike the visit functions, the zeroing here also clears dkomptr1. A setting that
            ' CBool cannot convert throws InvalidCastException.
            If isRSBersalin Then
                If Not CBool(MyClass1.GetValue("IsTanggunganRSDiakuiPendapatan", "RS_").Trim) Then
                    MyPrice.komptr1 = 0
                    MyPrice.komptr1sl = 0
                    MyPrice.komptr1bb = 0
                    MyPrice.dkomptr1 = 0
                    MyPrice.pdiskon = 0
                End If
            End If

            MyPrice.markup = markup
            MyClass2.Dispose()
            MyClass2 = Nothing
            mInstansi.Dispose()
            mInstansi = Nothing

            Return MyPrice

        End Function

        ''' <summary>
        ''' Over-the-counter selling price: a positive Hrgjual as is; otherwise the base plus PPN
        ''' raised by the item percentage, the item markup table or the "markupbbs" setting. A
        ''' positive Het caps the result.
        ''' </summary>
        Private Shared Function GetPriceObatBebasPribadi(ByVal kdBarang As String) As Decimal

            Dim MyClass1 As DRAVANIX.Common.SetVar = New DRAVANIX.Common.SetVar
            Dim MyClass2 As inventoryItem = New inventoryItem(HisConfiguration.ConnectionString)
            Dim hasil As Decimal
            Dim markup As Decimal

            With MyClass2
                .KdBarang = kdBarang.Trim
                .SelectOne()
                If .Hrgjual.Value > 0 Then
                    hasil = .Hrgjual.Value
                Else
                    hasil = .Hargadsr.Value * (1 + (CDec(MyClass1.GetValue("ppn", "FM_")) / 100))             'Harga beli + PPN
                    If .Markup.Value > 0 Then
                        markup = .Markup.Value
                    Else
                        If Len(.Kdmarkup.Value.Trim) > 0 Then
                            ' Uses the same range table as the other helpers, looked up on the
                            ' price including PPN.
                            markup = GetMarkUpObat(.Kdmarkup.Value.Trim, hasil)
                        Else
                            markup = CDec(MyClass1.GetValue("markupbbs", "FM_"))
                        End If
                    End If
                    ' Example: 1,100 with markupbbs 15 gives 1,265.
                    hasil *= (1 + (markup / 100))
                End If

                If hasil > .Het.Value And .Het.Value > 0 Then
                    hasil = .Het.Value
                End If

            End With
            MyClass2.Dispose()
            MyClass2 = Nothing

            Return hasil

        End Function

        ''' <summary>
        ''' Resolves a markup percentage from the range rows stored under kdMarkUp by finding the
        ''' row whose _Min to _Max range holds HrgObat. Example rows: 0 to 10,000 at 30 and 10,000
        ''' to 50,000 at 20. A price of 11,000 gives 20, and a price of exactly 10,000 matches both
        ''' rows and gets 20 from the later one.
        ''' </summary>
        Private Shared Function GetMarkUpObat(ByVal kdMarkUp As String, ByVal HrgObat As Decimal) As Decimal

            Dim [MyClass] As markupDt = New markupDt
            Dim dsMarkup As DataTable
            Dim _max As Decimal
            Dim _min As Decimal
            Dim hasil As Decimal

            [MyClass].Kdmarkup = kdMarkUp
            dsMarkup = [MyClass].SelectByKdMarkUp()
            If dsMarkup.Rows.Count > 0 Then
                Dim i As Integer
                ' The loop does not stop at the first match, so with overlapping ranges the last
                ' matching row in returned order wins.
                For i = 0 To dsMarkup.Rows.Count - 1
                    _min = ProcessNull.GetDecimal(dsMarkup.Rows(i).Item("_Min"))
                    _max = ProcessNull.GetDecimal(dsMarkup.Rows(i).Item("_Max"))
                    ' Both bounds are inclusive, and each value is read through
                    ' ProcessNull.GetDecimal.
                    If HrgObat >= _min And HrgObat <= _max Then
                        hasil = ProcessNull.GetDecimal(dsMarkup.Rows(i).Item("markup"))
                    End If
                Next
            End If

            ' hasil keeps its default of 0 when the code has no rows or no range contains the
            ' price; callers treat 0 as no markup.
            Return hasil

        End Function

        ' Untuk Hitung Versi Lama Dengan Kejelasan
        Public Shared Function GetItemPrice1(ByVal _registrationNo As String, _
                                             ByVal _appID As String, _
                                             ByVal _itemID As String, _
                                             ByVal _unitGroupID As String, _
                                             ByVal _unitID As String, _
                                             ByVal _classID As String, _
                                             ByVal _businessPartnerID As String, _
                                             ByVal _transactionDate As Date) As Price
            ' Reads a stored price from ItemPrice instead of computing one here, and maps the
            ' first returned row onto a Price.
            Dim MyPrice As Price = New Price
            Dim MyClass1 As DRAVANIX.Common.SetVar = New DRAVANIX.Common.SetVar
            Dim MyClass2 As ItemPrice = New ItemPrice
            Dim dr As DataRow = Nothing
            ' Arguments are trimmed and passed in the order item, unit group, unit, business
            ' partner, class, date and application, which differs from this function's parameter
            ' order.
            Dim dt As DataTable = MyClass2.GetItemPrice(_itemID.Trim, _unitGroupID.Trim, _unitID.Trim, _businessPartnerID.Trim, _classID.Trim, _transactionDate, _appID.Trim)
            ' Only the first row is used. An empty table leaves dr as Nothing, and the caller then
            ' gets the freshly built Price.
            If dt.Rows.Count > 0 Then dr = dt.Rows(0)

            If (Not dr Is Nothing) Then
                ' The columns BasePrice, Price, DeductiblePrice and Discount fill dkomptr1,
                ' komptr1, komptr1sl and komptr1bb; pdiskon and markup are not assigned on this
                ' path.
                MyPrice.dkomptr1 = dr("BasePrice")
                MyPrice.komptr1 = dr("Price")
                MyPrice.komptr1sl = dr("DeductiblePrice")
                MyPrice.komptr1bb = dr("Discount")
            End If

            MyClass2.Dispose()
            MyClass2 = Nothing

            Return MyPrice

        End Function

        #End Region

    End Class

End Namespace
