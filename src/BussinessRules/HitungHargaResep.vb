' Computes pharmacy prescription sell prices from a base price that already includes tax. A markup
' source is chosen in a fixed priority: a fixed sell price, then a per-unit percentage, then a
' range table keyed by markup code, then fallbacks from the institution, class, room, patient type
' and configuration settings. Public methods store their results in instance fields (sell price,
' markup amount, Selisih, coverage flags) and do not return them, so callers read the properties
' right after each call. Fields are not cleared between calls. Private helpers pass results back
' through the scratch fields _RetValSellPrice and _RetValMarkUp. The three ReCalculatePrice
' functions reprice every line of the prescription named by NoResep inside one database
' transaction.
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.Web

Namespace BussinessRules
    ''' <summary>
    ''' Holds one pricing session. For a single item, call one Get* method and then read
    ''' SellPriceValue, MarkUpValue, Selisih, FoundInstansi or the coverage properties. For a whole
    ''' prescription, set NoResep, Updater and Lupdate1 first and then call a ReCalculatePrice
    ''' function. That function calls the matching Get* method once per line and reads
    ''' SellPriceValue and MarkUpValue back.
    ''' </summary>
    Public Class HitungHargaResep
        Inherits BRInteractionBase

#Region "Member Variable Declaration"

        ''' <summary>
        ''' Main output price of the Get* pricing methods. It is a Decimal, so the Double
        ''' expressions assigned to it are converted on assignment. It is never cleared at the start
        ''' of a call, so a path that assigns nothing, such as a range lookup with no matching row,
        ''' leaves the previous call's result.
        ''' </summary>
        Private _SellPriceValue As Decimal
        ''' <summary>
        ''' Markup amount, not a percentage, that goes with _SellPriceValue. For example, a base of
        ''' 10000 at 20% gives 2000. A fixed sell price below the base makes it negative.
        ''' </summary>
        Private _MarkUpValue As Decimal
        Private _SellPrice As Decimal
        ''' <summary>
        ''' Coverage flag written by GetCoverageByCompany, GetCoverageRIByCompany and the per-item
        ''' lookup. The first two write nothing when the institution record is missing, so the flag
        ''' keeps its earlier value.
        ''' </summary>
        Private _Coverage As Boolean
        ''' <summary>
        ''' Covered amount, computed as the price times a percentage. For example, 12000 at 10%
        ''' gives 1200. The per-item lookup sets it to 0 when no row exists.
        ''' </summary>
        Private _CoverageAmount As Double
        ''' <summary>
        ''' Outpatient coverage flag. GetMarkUpRJByCompanyLORVOVAN fills it from the institution's
        ''' Jaminobat column. GetMarkUpRJByCompany and GetMarkUpBbsStandardByCompany fill it from a
        ''' separate coverage lookup.
        ''' </summary>
        Private _JaminObatRJ As Boolean
        ''' <summary>
        ''' Inpatient coverage flag, read from the institution's Jaminobat column or taken from
        ''' GetCoverageRIByCompany. It decides between the covered and uncovered branches of the RI
        ''' methods.
        ''' </summary>
        Private _JaminObatRI As Boolean
        ''' <summary>
        ''' Outpatient discount. It is the institution's Jmdiscobat value in the LORVOVAN method, or
        ''' the covered amount from GetCoverageByCompany. In the latter case it is subtracted from
        ''' the sell price.
        ''' </summary>
        Private _JmDiscObatRJ As Double
        ''' <summary>
        ''' Inpatient discount, filled from Jmdiscobat or from GetCoverageRIByCompany.
        ''' GetMarkUpRIStandardByCompany subtracts it from the price when the item is covered.
        ''' </summary>
        Private _JmDiscObatRI As Double
        ''' <summary>
        ''' Institution inpatient markup percentage from the Markupri column. A value of 0 sends the
        ''' RI institution methods into their fallback cascades.
        ''' </summary>
        Private _MarkUpRI As Double
        ''' <summary>
        ''' Outpatient markup percentage. GetMarkUpRJByCompanyLORVOVAN also reads it from the
        ''' institution's Markupri column, not Markuprj.
        ''' </summary>
        Private _MarkUpRJ As Double

        ''' <summary>
        ''' Second output price. Uncovered paths put the whole computed price here, and some of them
        ''' also zero _SellPriceValue. Some covered paths store the gap between two candidate prices
        ''' here. Other covered paths set it to 0.
        ''' </summary>
        Private _Selisih As Double
        ''' <summary>
        ''' Set True when the LORVOVAN, DORRITIA or GetMarkUpRIByCompany methods find the
        ''' institution record. Set False when they fall back to class-based pricing.
        ''' </summary>
        Private _FoundInstansi As Boolean

        ''' <summary>
        ''' Scratch outputs of the private helpers. Each helper zeroes them first, so a caller must
        ''' copy them out before the next helper call overwrites them; the two-candidate comparisons
        ''' rely on this.
        ''' </summary>
        Private _RetValSellPrice As Decimal
        ''' <summary>
        ''' Markup amount that pairs with _RetValSellPrice. It is 0 when a helper found no
        ''' percentage, and several callers test that 0 to trigger the LokByr fallback.
        ''' </summary>
        Private _RetValMarkUp As Decimal

#End Region

#Region "Public Method Commands"

        ''' <summary>
        ''' Outpatient pricing. It uses the first source available among a nonzero hargajual, a
        ''' nonzero markupsatuan, a non-blank kdmarkup range code, and a markup code found for
        ''' patient type jnpasien. For the company-payer patient type with such a code, a positive
        ''' institution Markupri wins over that code. With no patient-type code, the range code
        ''' stored in setting "kdmktunai" decides. ReCalculatePriceRJ calls this method for each
        ''' line.
        ''' </summary>
        Public Sub GetHargaPlusMarkUp(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal jnjual As String, ByVal jnpasien As String, ByVal kdinstansi As String)
            ' A nonzero hargajual bypasses all markup logic. Only an exact 0 continues into the
            ' cascade.
            If hargajual = 0 Then
                ' Next source is the per-unit percentage. Only an exact 0 moves on to the markup
                ' codes.
                If markupsatuan = 0 Then
                    ' A blank range code sends the price through the patient-type lookup.
                    ' GetKdMarkUpFromJnPasien returns Nothing when no row exists, and VB's Trim
                    ' and Len treat Nothing as an empty string, so that case also counts as blank
                    ' below.
                    If Len(Trim(kdmarkup)) = 0 Then
                        ''get markup from kompensasi
                        Dim kdmkurs As String = GetKdMarkUpFromJnPasien(Trim(jnpasien))
                        '' kalo ada markup kompensasi
                        If Len(Trim(kdmkurs)) = 0 Then
                            ' No patient-type code, so the range table for the code in setting
                            ' "kdmktunai" decides. If no row's range contains the base, both
                            ' outputs keep their earlier values.
                            Me.GetMarkUpFromMasterMarkUpBatasanHarga(Methods.GetSettingParameter("kdmktunai", HisConfiguration.AppId), hargadsrppn)
                        Else
                            ' Only the configured company-payer patient type consults the
                            ' institution markup. Here jnpasien is compared without trimming,
                            ' while the configured code is trimmed.
                            If jnpasien = (Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan)) Then
                                ' Reads the institution's Markupri column even in this outpatient
                                ' method. It returns 0 both for an unknown institution and for a
                                ' stored 0.
                                Dim MarkUp As Double = GetMarkUpRIByCompanySimple(kdinstansi)
                                If MarkUp > 0 Then
                                    ' Worked example: a base of 10000 with MarkUp 15 gives a sell
                                    ' price of 10000 * 1.15 = 11500 and a markup of 1500.
                                    Me._SellPriceValue = hargadsrppn * (1 + (MarkUp / 100))
                                    Me._MarkUpValue = (hargadsrppn * (MarkUp / 100))
                                Else
                                    ' A zero or missing institution markup falls back to the range
                                    ' table of the patient-type code.
                                    GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmkurs), hargadsrppn)
                                End If
                            Else
                                ' Any other patient type with its own markup code is priced from
                                ' that code's range table.
                                GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmkurs), hargadsrppn)
                            End If
                        End If
                    Else
                        ' An explicit range code from the caller overrides the patient-type and
                        ' setting lookups.
                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                    End If
                Else
                    ' Per-unit percentage. For example, 8000 at markupsatuan 25 gives 10000 and
                    ' 2000. A negative percentage lowers the price below the base.
                    Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                End If
            Else
                ' The fixed sell price is kept as is. The markup is its gap to the base, for
                ' example 9500 - 8000 = 1500, and is negative when hargajual is below the base.
                Me._SellPriceValue = hargajual
                Me._MarkUpValue = hargajual - hargadsrppn
            End If
        End Sub
        ''' <summary>
        ''' Outpatient variant whose last fallback is the SetVar value "mkTunai" in group "FM_".
        ''' When that value is 0, the whole-number percentage from setting "mkrsprj" is used
        ''' instead. The first three sources (hargajual, markupsatuan, kdmarkup) work as in
        ''' GetHargaPlusMarkUp.
        ''' </summary>
        Public Sub GetHargaPlusMarkUpRJ(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String)
            If hargajual = 0 Then
                If markupsatuan = 0 Then
                    If Len(Trim(kdmarkup)) = 0 Then
                        Dim DesStr As String = "mkTunai"
                        Dim CodeStr As String = "FM_"
                        Dim mkTunai As New SetVar
                        ' The stored text is read after this call from the shared member
                        ' SetVar.nilai, not from this call's return value, so the read has to
                        ' follow it.
                        mkTunai.GetValue(DesStr, CodeStr)
                        Dim nilai = SetVar.nilai
                        ' Implicit String-to-Double conversion: the trimmed text must be numeric
                        ' or the assignment throws.
                        Dim mkTunaiValue As Double = nilai.Value.Trim
                        ' Convert.ToInt16 needs whole-number text within Int16 range. "12" works,
                        ' while "12.5" or a blank value throws.
                        Dim int As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrsprj", HisConfiguration.AppId))
                        ' With 0 stored, the "mkrsprj" percentage applies. VB's / operator is
                        ' floating-point, so 12 / 100 is 0.12 and a base of 10000 becomes 11200
                        ' with a markup of 1200.
                        If mkTunaiValue = 0 Then
                            Me._SellPriceValue = hargadsrppn * (1 + (int / 100))
                            Me._MarkUpValue = (hargadsrppn * (int / 100))
                        Else
                            ' A nonzero stored value is used as the percentage. The helper's
                            ' scratch results are copied out immediately.
                            AdditionalFunctionForCountMarkUp(hargadsrppn, mkTunaiValue)
                            Me._SellPriceValue = _RetValSellPrice
                            Me._MarkUpValue = _RetValMarkUp
                        End If
                    Else
                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                    End If
                Else
                    Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                End If
            Else
                Me._SellPriceValue = hargajual
                Me._MarkUpValue = hargajual - hargadsrppn
            End If
        End Sub
        ''' <summary>
        ''' Standard cascade: hargajual, then markupsatuan, then the kdmarkup range table, then the
        ''' percentage in setting "mkrspbbs". No institution or patient-type lookup is involved.
        ''' </summary>
        Public Sub GetHargaPlusMarkUpBbsStandard(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String)
            If hargajual = 0 Then
                If markupsatuan = 0 Then
                    If Len(Trim(kdmarkup)) = 0 Then
                        ' The setting must hold whole-number text that fits Int16. A value of 10
                        ' turns a base of 5000 into 5500 with a markup of 500.
                        Dim intObatbbs As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspbbs", HisConfiguration.AppId))
                        Me._SellPriceValue = hargadsrppn * (1 + (intObatbbs / 100))
                        Me._MarkUpValue = (hargadsrppn * (intObatbbs / 100))
                    Else
                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                    End If
                Else
                    Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                End If
            Else
                Me._SellPriceValue = hargajual
                Me._MarkUpValue = hargajual - hargadsrppn
            End If
        End Sub
        ''' <summary>
        ''' Same cascade as GetHargaPlusMarkUpBbsStandard, except that the final percentage comes
        ''' from setting "mkrspri".
        ''' </summary>
        Public Sub GetHargaPlusMarkUpRIStandard(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String)
            If hargajual = 0 Then
                If markupsatuan = 0 Then
                    If Len(Trim(kdmarkup)) = 0 Then
                        ' Whole-number percentage, for example 15 on a base of 20000 gives 23000
                        ' and 3000.
                        Dim intRIbbs As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                        Me._SellPriceValue = hargadsrppn * (1 + (intRIbbs / 100))
                        Me._MarkUpValue = (hargadsrppn * (intRIbbs / 100))
                    Else
                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                    End If
                Else
                    Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                End If
            Else
                Me._SellPriceValue = hargajual
                Me._MarkUpValue = hargajual - hargadsrppn
            End If
        End Sub

        ''' <summary>
        ''' Same cascade as GetHargaPlusMarkUp, plus a payment switch. When cash is False, the range
        ''' code in setting "kdmkhutang" replaces all patient-type and company logic.
        ''' ReCalculatePriceBBS calls this method for each line and passes the row's byrfm as cash.
        ''' </summary>
        Public Sub GetHargaPlusMarkUpBbs(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal jnjual As String, ByVal jnpasien As String, ByVal cash As Boolean, ByVal kdinstansi As String)
            If hargajual = 0 Then
                If markupsatuan = 0 Then
                    If Len(Trim(kdmarkup)) = 0 Then
                        ' The cash path reproduces the patient-type and company-payer chain of
                        ' GetHargaPlusMarkUp.
                        If cash = True Then
                            ''get markup from kompensasi
                            Dim kdmkurs As String = GetKdMarkUpFromJnPasien(Trim(jnpasien))
                            '' kalo ada markup kompensasi
                            If Len(Trim(kdmkurs)) = 0 Then
                                Me.GetMarkUpFromMasterMarkUpBatasanHarga(Methods.GetSettingParameter("kdmktunai", HisConfiguration.AppId), hargadsrppn)
                            Else
                                If jnpasien = (Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan)) Then
                                    Dim MarkUp As Double = GetMarkUpRIByCompanySimple(kdinstansi)
                                    If MarkUp > 0 Then
                                        Me._SellPriceValue = hargadsrppn * (1 + (MarkUp / 100))
                                        Me._MarkUpValue = (hargadsrppn * (MarkUp / 100))
                                    Else
                                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmkurs), hargadsrppn)
                                    End If
                                Else
                                    GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmkurs), hargadsrppn)
                                End If
                            End If
                        Else
                            ' Non-cash sale: the range table for the code in "kdmkhutang" sets the
                            ' price. If no row matches, both outputs stay as they were.
                            GetMarkUpFromMasterMarkUpBatasanHarga(Methods.GetSettingParameter("kdmkhutang", HisConfiguration.AppId), hargadsrppn)
                        End If
                    Else
                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                    End If
                Else
                    Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                End If
            Else
                Me._SellPriceValue = hargajual
                Me._MarkUpValue = hargajual - hargadsrppn
            End If
        End Sub

        ''' <summary>
        ''' Checks the patient-type markup code before anything else. When such a code exists, its
        ''' range table prices the item, and hargajual, markupsatuan and kdmarkup are not consulted
        ''' at all. Otherwise the usual cascade runs, with setting "mkobatbbs" as the last
        ''' percentage.
        ''' </summary>
        Public Sub GetHargaPlusMarkUpObatBbs(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal jnpasien As String)
            ''GET MARKUP FROM MARKUP KOMPENSASI--
            Dim kdmkurs As String = GetKdMarkUpFromJnPasien(jnpasien)
            ' GetKdMarkUpFromJnPasien trims jnpasien itself, so passing it untrimmed here gives
            ' the same lookup.
            If Len(Trim(kdmkurs)) = 0 Then
                If hargajual = 0 Then
                    If markupsatuan = 0 Then
                        If Len(Trim(kdmarkup)) = 0 Then
                            ' Inferred as Short from Convert.ToInt16. The markup (base * pct) /
                            ' 100 equals base * (pct / 100); for example, 10000 * 8 / 100 = 800
                            ' and the sell price is 10800.
                            Dim mkobatbbs = Convert.ToInt16(Methods.GetSettingParameter("mkobatbbs", HisConfiguration.AppId))
                            Me._SellPriceValue = hargadsrppn * (1 + (mkobatbbs / 100))
                            Me._MarkUpValue = (hargadsrppn * mkobatbbs) / 100
                        Else
                            GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                        End If
                    Else
                        Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                        Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                    End If
                Else
                    Me._SellPriceValue = hargajual
                    Me._MarkUpValue = hargajual - hargadsrppn
                End If
            Else
                ' The patient-type code wins outright, even over a fixed hargajual. If no range
                ' row contains the base, both outputs stay unchanged.
                GetMarkUpFromMasterMarkUpBatasanHarga(kdmkurs, hargadsrppn)
            End If
        End Sub
        ''' <summary>
        ''' Inpatient pricing used by ReCalculatePriceRI. Cash sales follow the patient-type and
        ''' company-payer chain of GetHargaPlusMarkUp. Non-cash sales use the markup of room
        ''' kdruang. The range code from setting "kdmkhutang" is used only when that room markup is
        ''' 0 or the room is not found.
        ''' </summary>
        Public Sub GetHargaPlusMarkUpRIRSMH(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdruang As String, ByVal jnpasien As String, ByVal jnjual As String, ByVal cash As Boolean, ByVal kdinstansi As String)
            If hargajual = 0 Then
                If markupsatuan = 0 Then
                    If Len(Trim(kdmarkup)) = 0 Then
                        ' The cash flag splits the cascade only after hargajual, markupsatuan and
                        ' kdmarkup have all been found empty.
                        If cash = True Then
                            ''get markup from kompensasi
                            Dim kdmkurs As String = GetKdMarkUpFromJnPasien(Trim(jnpasien))
                            '' kalo ada markup kompensasi
                            If Len(Trim(kdmkurs)) = 0 Then
                                Me.GetMarkUpFromMasterMarkUpBatasanHarga(Methods.GetSettingParameter("kdmktunai", HisConfiguration.AppId), hargadsrppn)
                            Else
                                If jnpasien = (Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan)) Then
                                    Dim MarkUp As Double = GetMarkUpRIByCompanySimple(kdinstansi)
                                    If MarkUp > 0 Then
                                        Me._SellPriceValue = hargadsrppn * (1 + (MarkUp / 100))
                                        Me._MarkUpValue = (hargadsrppn * (MarkUp / 100))
                                    Else
                                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmkurs), hargadsrppn)
                                    End If
                                Else
                                    GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmkurs), hargadsrppn)
                                End If
                            End If
                        Else
                            ' Room markup percentage, 0 for an unknown room. For example, 20 on a
                            ' base of 10000 gives 12000 and 2000.
                            Dim MarkUp As Double = GetMarkUpByRIRuang(Trim(kdruang))
                            If MarkUp > 0 Then
                                Me._SellPriceValue = hargadsrppn * (1 + (MarkUp / 100))
                                Me._MarkUpValue = (hargadsrppn * (MarkUp / 100))
                            Else
                                ' Zero room markup falls back to the "kdmkhutang" range table,
                                ' which leaves the outputs unchanged if no row matches.
                                GetMarkUpFromMasterMarkUpBatasanHarga(Methods.GetSettingParameter("kdmkhutang", HisConfiguration.AppId), hargadsrppn)
                            End If
                        End If
                    Else
                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                    End If
                Else
                    Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                End If
            Else
                Me._SellPriceValue = hargajual
                Me._MarkUpValue = hargajual - hargadsrppn
            End If
        End Sub
        ''' <summary>
        ''' Class-based inpatient price with a range override. When neither hargajual nor
        ''' markupsatuan is given, the class markup of kdkelas is applied first. The range table for
        ''' kdmarkup then replaces it, but only when one of its rows encloses the base price.
        ''' </summary>
        Public Sub GetHargaPlusMarkUpRI(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdkelas As String, ByVal LokByr As String)
            If hargajual = 0 Then
                If markupsatuan = 0 Then
                    ' Returns 0 for an unknown class, which leaves the base price unchanged before
                    ' the range step.
                    Dim MarkUp As Double = GetMarkUpByRIKelas(Trim(kdkelas))
                    Me._SellPriceValue = hargadsrppn * (1 + (MarkUp / 100))
                    Me._MarkUpValue = (hargadsrppn * (MarkUp / 100))
                    ' Overwrites the class-based result only on a range match. For example, class
                    ' 10% gives 11000 on a base of 10000, and a matching 15% row turns it into
                    ' 11500.
                    GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                Else
                    Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                End If
            Else
                Me._SellPriceValue = hargajual
                Me._MarkUpValue = hargajual - hargadsrppn
            End If
        End Sub
        ''' <summary>
        ''' Chooses the fallback percentage by LokByr: "0" reads SetVar "mkKredit" and "1" reads
        ''' "mkTunai", both in group "FM_". A stored 0 switches to setting "mkrspri". kdkelas and
        ''' kdmarkup do not affect the result.
        ''' </summary>
        Public Sub GetHargaPlusMarkUpRI_v2(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdkelas As String, ByVal LokByr As String)
            If hargajual = 0 Then
                If markupsatuan = 0 Then
                    ' VB converts a String compared with a number into a number, so LokByr must be
                    ' numeric text. Values other than 0 and 1 match neither branch and leave both
                    ' outputs unchanged.
                    If LokByr = 0 Then
                        Dim DesStr As String = "mkKredit"
                        Dim CodeStr As String = "FM_"
                        Dim mkKredit As New SetVar
                        mkKredit.GetValue(DesStr, CodeStr)
                        Dim nilai = SetVar.nilai
                        Dim mkKreditValue As Double = nilai.Value.Trim
                        If mkKreditValue = 0 Then
                            ' Reached only when "mkKredit" holds 0. For example, setting 10 on a
                            ' base of 10000 gives 11000.
                            Dim int As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                            Me._SellPriceValue = hargadsrppn * (1 + (int / 100))
                            Me._MarkUpValue = (hargadsrppn * (int / 100))
                        Else
                            ' A nonzero SetVar value is the percentage. For example, 12.5 on 10000
                            ' gives 11250 and 1250.
                            AdditionalFunctionForCountMarkUp(hargadsrppn, mkKreditValue)
                            Me._SellPriceValue = _RetValSellPrice
                            Me._MarkUpValue = _RetValMarkUp
                        End If
                    ElseIf LokByr = 1 Then
                        Dim DesStr As String = "mkTunai"
                        Dim CodeStr As String = "FM_"
                        Dim mkTunai As New SetVar
                        mkTunai.GetValue(DesStr, CodeStr)
                        Dim nilai = SetVar.nilai
                        Dim mkTunaiValue As Double = nilai.Value.Trim
                        If mkTunaiValue = 0 Then
                            ' Same default as the credit branch: the "mkrspri" percentage replaces
                            ' a stored 0.
                            Dim int As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                            Me._SellPriceValue = hargadsrppn * (1 + (int / 100))
                            Me._MarkUpValue = (hargadsrppn * (int / 100))
                        Else
                            AdditionalFunctionForCountMarkUp(hargadsrppn, mkTunaiValue)
                            Me._SellPriceValue = _RetValSellPrice
                            Me._MarkUpValue = _RetValMarkUp

                        End If
                    End If
                Else
                    Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                End If
            Else
                Me._SellPriceValue = hargajual
                Me._MarkUpValue = hargajual - hargadsrppn
            End If
        End Sub

        ''' <summary>
        ''' Computes an outpatient price and then splits it by coverage. lnPct, or setting "mkrsprj"
        ''' when lnPct is 0 or negative, is the last-resort percentage, used only when SetVar
        ''' "mkKredit" holds 0. If tpIns equals setting "plafon", the full price is kept and Selisih
        ''' is 0. Otherwise the coverage data decides between a discounted price and moving
        ''' everything to Selisih.
        ''' </summary>
        Public Sub GetMarkUpRJByCompany(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdinstansi As String, ByVal tpIns As String, ByVal lnPct As Double, ByVal cekjamin As Boolean)
            If lnPct > 0 Then Else lnPct = Convert.ToDouble(Methods.GetSettingParameter("mkrsprj", HisConfiguration.AppId))
            ' Same hargajual, markupsatuan, kdmarkup order as the other methods. The SetVar value
            ' replaces lnPct whenever it is nonzero.
            If hargajual = 0 Then
                If markupsatuan = 0 Then
                    If Len(Trim(kdmarkup)) = 0 Then
                        Dim DesStr As String = "mkKredit"
                        Dim CodeStr As String = "FM_"
                        Dim mkKredit As New SetVar
                        mkKredit.GetValue(DesStr, CodeStr)
                        Dim nilai = SetVar.nilai
                        Dim mkKreditValue As Double = nilai.Value.Trim
                        If mkKreditValue = 0 Then
                            ' For example, lnPct 12 on a base of 10000 gives 11200 and 1200.
                            Me._SellPriceValue = hargadsrppn * (1 + (lnPct / 100))
                            Me._MarkUpValue = (hargadsrppn * (lnPct / 100))
                        Else
                            AdditionalFunctionForCountMarkUp(hargadsrppn, mkKreditValue)
                            Me._SellPriceValue = _RetValSellPrice
                            Me._MarkUpValue = _RetValMarkUp

                        End If
                    Else
                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                    End If
                Else
                    Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                End If
            Else
                Me._SellPriceValue = hargajual
                Me._MarkUpValue = hargajual - hargadsrppn
            End If

            ' Checked after pricing, so every price source above goes through the same split.
            If tpIns = Methods.GetSettingParameter("plafon", HisConfiguration.AppId) Then
                Me._SellPriceValue = Me._SellPriceValue
                Me._Selisih = 0
            Else
                If cekjamin Then

                    ' A separate instance does the coverage lookup, so this object's Coverage and
                    ' CoverageAmount are not written. If the institution is missing, that instance
                    ' keeps its defaults (False, 0) and the uncovered branch runs.
                    Dim hitunhr As New HitungHargaResep
                    With hitunhr
                        .GetCoverageByCompany(Trim(kdinstansi), Trim(kdbarang), Convert.ToDouble(_SellPriceValue))
                        Me._JmDiscObatRJ = .CoverageAmount
                        Me._JaminObatRJ = .Coverage
                    End With

                    ' Covered: for example, a price of 12000 with a 10% discount gives
                    ' CoverageAmount 1200, leaving SellPriceValue at 10800 and Selisih at 0.
                    If _JaminObatRJ Then
                        Me._SellPriceValue = _SellPriceValue - _JmDiscObatRJ
                        Me._Selisih = 0
                    Else
                        ' Uncovered: the full price moves to Selisih and SellPriceValue becomes 0.
                        ' These two lines must stay in this order, or Selisih would receive 0.
                        Me._Selisih = _SellPriceValue
                        Me._SellPriceValue = 0
                    End If

                Else
                    ' cekjamin False skips the lookup and treats the item as uncovered.
                    Me._Selisih = _SellPriceValue
                    Me._SellPriceValue = 0
                End If
            End If
        End Sub

        ''' <summary>
        ''' Outpatient institution pricing. It fills JaminObatRJ, JmDiscObatRJ and MarkUpRJ from the
        ''' institution's Jaminobat, Jmdiscobat and Markupri columns. A non-blank KdMarkUpRJ
        ''' replaces the caller's kdmarkup. Covered items get their price in SellPriceValue; for the
        ''' institution in setting "instkry", a gap may also go to Selisih. Uncovered items and
        ''' unknown institutions get their price in Selisih.
        ''' </summary>
        Public Sub GetMarkUpRJByCompanyLORVOVAN(ByVal kdinstansi As String, ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdkelas As String, ByVal kdjtkelas As String, ByVal cekJamin As Boolean, ByVal LokByr As String)

            Dim instansi As New Instansi

            ' Candidate prices and markup amounts for the two classes compared in the "instkry"
            ' branch.
            Dim _selisihInstansi1, _selisihInstansi2 As Double
            Dim _selisihGlobal1, _selisihGlobal2 As Double

            With instansi
                .Kdinstansi = kdinstansi.Trim

                ' A record for the trimmed code is loaded into the object's columns, which the
                ' branches below read inside this With block.
                If (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then

                    Me._JaminObatRJ = .Jaminobat.Value
                    Me._JmDiscObatRJ = .Jmdiscobat.Value
                    Me._MarkUpRJ = .Markupri.Value

                    ' The institution's code overrides the parameter only when it is present and
                    ' non-blank. Otherwise the caller's kdmarkup stays.
                    If (.KdMarkUpRJ.IsNull = False AndAlso .KdMarkUpRJ.Value.Trim.Length > 0) Then
                        kdmarkup = .KdMarkUpRJ.Value
                    Else
                        kdmarkup = kdmarkup
                    End If

                    Me._FoundInstansi = True

                    If cekJamin Then
                        If (_JaminObatRJ) Then

                            ' The fixed price is kept. MarkUpValue is not assigned on this path,
                            ' so it keeps its previous value.
                            If hargajual > 0 Then
                                Me._SellPriceValue = hargajual
                            Else
                                ' Institution markup comes first: a base of 10000 with MarkUpRJ 12
                                ' gives 11200 and 1200.
                                If Me._MarkUpRJ > 0 Then
                                    Me._RetValSellPrice = hargadsrppn * (1 + (Me.MarkUpRJ / 100))
                                    Me._RetValMarkUp = hargadsrppn * (Me.MarkUpRJ / 100)
                                    Me._SellPriceValue = _RetValSellPrice
                                    Me._MarkUpValue = _RetValMarkUp
                                Else
                                    ' kdmarkup now holds the institution's code. The range lookup
                                    ' uses its percentage, or falls back to markupsatuan when no
                                    ' row matches; if markupsatuan is 0 too, the result is 0 and
                                    ' 0.
                                    If (.KdMarkUpRJ.IsNull = False AndAlso .KdMarkUpRJ.Value <> String.Empty) Then
                                        AdditionalFunctionForCheckRange(markupsatuan, kdmarkup, hargadsrppn, hargajual)
                                        Me._SellPriceValue = _RetValSellPrice
                                        Me._MarkUpValue = _RetValMarkUp
                                    Else
                                        ' Per-unit percentage, used only when the institution has
                                        ' neither a markup nor a code.
                                        If markupsatuan > 0 Then
                                            Me._RetValSellPrice = hargadsrppn * (1 + (markupsatuan / 100))
                                            Me._RetValMarkUp = hargadsrppn * (markupsatuan / 100)
                                            Me._SellPriceValue = _RetValSellPrice
                                            Me._MarkUpValue = _RetValMarkUp
                                        Else
                                            ' kdmarkup is compared with 0 numerically, so only a
                                            ' code whose text is a positive number takes the range
                                            ' branch here.
                                            If kdmarkup > 0 Then
                                                AdditionalFunctionForCheckRange(markupsatuan, kdmarkup, hargadsrppn, hargajual)
                                                Me._SellPriceValue = _RetValSellPrice
                                                Me._MarkUpValue = _RetValMarkUp
                                            Else

                                                Dim instkry As String = Trim(kdinstansi)
                                                ' For the institution named in setting "instkry",
                                                ' prices for class kdjtkelas and class kdkelas are
                                                ' both computed and then compared.
                                                If instkry = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then

                                                    _selisihInstansi1 = Decimal.Zero
                                                    _selisihGlobal1 = Decimal.Zero

                                                    _selisihInstansi2 = Decimal.Zero
                                                    _selisihGlobal2 = Decimal.Zero

                                                    ' First candidate from class kdjtkelas. It is copied
                                                    ' out before the second helper call reuses the
                                                    ' scratch fields.
                                                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdjtkelas)
                                                    _selisihInstansi1 = Me._RetValSellPrice
                                                    _selisihGlobal1 = Me._RetValMarkUp

                                                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                                                    _selisihInstansi2 = Me._RetValSellPrice
                                                    _selisihGlobal2 = Me._RetValMarkUp

                                                    ' Equal prices: the first is kept with no gap. First
                                                    ' higher: the cheaper second price is sold. First
                                                    ' lower: the first price is sold and the gap goes to
                                                    ' Selisih, for example 11000 vs 12000 gives Selisih
                                                    ' 1000, with the second markup.
                                                    Select Case _selisihInstansi1
                                                        Case _selisihInstansi2
                                                            Me._SellPriceValue = _selisihInstansi1
                                                            Me._Selisih = Decimal.Zero
                                                            Me._MarkUpValue = _selisihGlobal1
                                                        Case Is > _selisihInstansi2
                                                            Me._SellPriceValue = _selisihInstansi2
                                                            Me._Selisih = Decimal.Zero
                                                            Me._MarkUpValue = _selisihGlobal2
                                                        Case Is < _selisihInstansi2
                                                            Me._SellPriceValue = _selisihInstansi1
                                                            Me._Selisih = _selisihInstansi2 - _selisihInstansi1
                                                            Me._MarkUpValue = _selisihGlobal2
                                                    End Select

                                                Else
                                                    ' Other institutions: the LokByr-selected SetVar
                                                    ' percentage prices the item into Selisih.
                                                    ' SellPriceValue is not assigned on this path.
                                                    Select Case LokByr
                                                        Case Is = "0"
                                                            Dim DesStr As String = "mkKredit"
                                                            Dim CodeStr As String = "FM_"
                                                            Dim mkKredit As New SetVar
                                                            mkKredit.GetValue(DesStr, CodeStr)
                                                            Dim nilai = SetVar.nilai
                                                            Dim mkKreditValue As Double = nilai.Value.Trim
                                                            ' With a stored 0, the helper returns the base
                                                            ' unchanged, so for example 10000 goes into Selisih.
                                                            AdditionalFunctionForCountMarkUp(hargadsrppn, mkKreditValue)
                                                            Me._Selisih = _RetValSellPrice
                                                            ' IIf evaluates both arguments, so the "mkrsprj"
                                                            ' setting is read on every pass. With a stored 0,
                                                            ' MarkUpValue takes that setting's number itself;
                                                            ' otherwise it takes the computed markup amount.
                                                            Me._MarkUpValue = IIf(mkKreditValue = 0, Convert.ToDouble(Methods.GetSettingParameter("mkrsprj", HisConfiguration.AppId)), _RetValMarkUp)
                                                        Case Is = "1"
                                                            Dim DesStr As String = "mkTunai"
                                                            Dim CodeStr As String = "FM_"
                                                            Dim mkTunai As New SetVar
                                                            mkTunai.GetValue(DesStr, CodeStr)
                                                            Dim nilai = SetVar.nilai
                                                            Dim mkTunaiValue As Double = nilai.Value.Trim
                                                            AdditionalFunctionForCountMarkUp(hargadsrppn, mkTunaiValue)
                                                            Me._Selisih = _RetValSellPrice
                                                            Me._MarkUpValue = IIf(mkTunaiValue = 0, Convert.ToDouble(Methods.GetSettingParameter("mkrsprj", HisConfiguration.AppId)), _RetValMarkUp)
                                                    End Select

                                                End If

                                            End If
                                        End If
                                    End If
                                End If

                            End If

                        Else
                            ' The covered check was requested but the institution does not cover
                            ' the item, so the price goes to Selisih.
                            If (_MarkUpRJ = Decimal.Zero) Then
                                Dim instkry As String = Trim(kdinstansi)
                                ' For "instkry", the uncovered price is hargajual if set,
                                ' otherwise the bare base with no markup.
                                If instkry = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                                    Me._SellPriceValue = Decimal.Zero
                                    If hargajual > 0 Then
                                        Me._Selisih = hargajual
                                        Me._MarkUpValue = hargajual - hargadsrppn
                                    Else
                                        Me._Selisih = hargadsrppn
                                        Me._MarkUpValue = Decimal.Zero
                                    End If
                                Else
                                    ' Class-based fallback for other institutions whose Markupri
                                    ' is 0.
                                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                                    Me._Selisih = _RetValSellPrice
                                    Me._MarkUpValue = _RetValMarkUp
                                End If
                            Else
                                ' Institution percentage applied straight into Selisih: for
                                ' example, 10000 at 10 gives 11000 and 1000.
                                If hargajual = 0 Then
                                    Me._Selisih = hargadsrppn * (1 + (_MarkUpRJ / 100))
                                    Me._MarkUpValue = (hargadsrppn * (_MarkUpRJ / 100))
                                Else
                                    Me._Selisih = hargajual
                                    Me._MarkUpValue = hargajual - hargadsrppn
                                End If
                            End If
                        End If
                    Else
                        ' cekJamin False: same split as the uncovered branch above. For "instkry",
                        ' SellPriceValue and MarkUpValue are zeroed first.
                        If _MarkUpRJ = Decimal.Zero Then
                            Dim instkry As String = Trim(kdinstansi)
                            If instkry = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                                Me._SellPriceValue = Decimal.Zero
                                Me._MarkUpValue = Decimal.Zero
                                If hargajual > 0 Then
                                    Me._Selisih = hargajual
                                    Me._MarkUpValue = hargajual - hargadsrppn
                                Else
                                    Me._Selisih = hargadsrppn
                                    Me._MarkUpValue = Decimal.Zero
                                End If
                            Else
                                AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                                Me._Selisih = _RetValSellPrice
                                Me._MarkUpValue = _RetValMarkUp
                            End If
                        Else
                            If hargajual = 0 Then
                                Me._Selisih = hargadsrppn * (1 + (_MarkUpRJ / 100))
                                Me._MarkUpValue = (hargadsrppn * (_MarkUpRJ / 100))
                            Else
                                Me._Selisih = hargajual
                                Me._MarkUpValue = hargajual - hargadsrppn
                            End If
                        End If
                    End If
                Else
                    ' Unknown institution: class kdkelas pricing goes into Selisih, and the RJ
                    ' coverage fields keep their earlier values.
                    Me._FoundInstansi = False
                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                    Me._Selisih = _RetValSellPrice
                    Me._MarkUpValue = _RetValMarkUp
                End If


            End With

            ' The record object is disposed only after the With block has finished reading its
            ' columns.
            instansi.Dispose()
            instansi = Nothing
        End Sub
        ''' <summary>
        ''' Like GetMarkUpRJByCompany, but the pricing step is the plain cascade with lnPct (or
        ''' setting "mkrspbbs") as the last percentage, with no SetVar lookup. The coverage split
        ''' afterwards is the same and uses the outpatient coverage lookup.
        ''' </summary>
        Public Sub GetMarkUpBbsStandardByCompany(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdinstansi As String, ByVal tpIns As String, ByVal lnPct As Double, ByVal cekjamin As Boolean)
            If lnPct > 0 Then Else lnPct = Convert.ToDouble(Methods.GetSettingParameter("mkrspbbs", HisConfiguration.AppId))
            If hargajual = 0 Then
                If markupsatuan = 0 Then
                    If Len(Trim(kdmarkup)) = 0 Then
                        ' For example, lnPct 5 on a base of 20000 gives 21000 and 1000.
                        Me._SellPriceValue = hargadsrppn * (1 + (lnPct / 100))
                        Me._MarkUpValue = (hargadsrppn * (lnPct / 100))
                    Else
                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                    End If
                Else
                    Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                End If
            Else
                Me._SellPriceValue = hargajual
                Me._MarkUpValue = hargajual - hargadsrppn
            End If

            ' "plafon" insurance types keep the full computed price with no split.
            If tpIns = Methods.GetSettingParameter("plafon", HisConfiguration.AppId) Then
                Me._SellPriceValue = Me._SellPriceValue
                Me._Selisih = 0
            Else
                If cekjamin Then

                    ' A fresh instance keeps the coverage lookup from writing this object's
                    ' Coverage fields. Its defaults (False, 0) send an unknown institution to the
                    ' uncovered branch.
                    Dim hitunhr As New HitungHargaResep

                    With hitunhr
                        .GetCoverageByCompany(Trim(kdinstansi), Trim(kdbarang), Convert.ToDouble(_SellPriceValue))
                        Me._JmDiscObatRJ = .CoverageAmount
                        Me._JaminObatRJ = .Coverage
                    End With

                    If _JaminObatRJ Then
                        ' For example, a price of 21000 with CoverageAmount 2100 (10%) leaves
                        ' 18900.
                        Me._SellPriceValue = _SellPriceValue - _JmDiscObatRJ
                        Me._Selisih = 0
                    Else
                        ' The price must be copied into Selisih before SellPriceValue is zeroed.
                        Me._Selisih = _SellPriceValue
                        Me._SellPriceValue = 0
                    End If

                Else
                    Me._Selisih = _SellPriceValue
                    Me._SellPriceValue = 0
                End If
            End If

        End Sub
        ''' <summary>
        ''' Same as GetMarkUpBbsStandardByCompany, but it defaults to setting "mkrspri" and asks
        ''' GetCoverageRIByCompany. Coverage therefore comes from Jaminobat and Jmdiscobat, and the
        ''' results go to the RI coverage fields.
        ''' </summary>
        Public Sub GetMarkUpRIStandardByCompany(ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdinstansi As String, ByVal tpIns As String, ByVal lnPct As Double, ByVal cekjamin As Boolean)
            If lnPct > 0 Then Else lnPct = Convert.ToDouble(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
            If hargajual = 0 Then
                If markupsatuan = 0 Then
                    If Len(Trim(kdmarkup)) = 0 Then
                        Me._SellPriceValue = hargadsrppn * (1 + (lnPct / 100))
                        Me._MarkUpValue = (hargadsrppn * (lnPct / 100))
                    Else
                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                    End If
                Else
                    Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                End If
            Else
                Me._SellPriceValue = hargajual
                Me._MarkUpValue = hargajual - hargadsrppn
            End If

            If tpIns = Methods.GetSettingParameter("plafon", HisConfiguration.AppId) Then
                Me._SellPriceValue = Me._SellPriceValue
                Me._Selisih = 0
            Else
                If cekjamin Then

                    Dim hitunhr As New HitungHargaResep

                    With hitunhr
                        ' The inpatient coverage lookup uses the institution's Jaminobat and
                        ' Jmdiscobat columns, falling back to the per-item table.
                        .GetCoverageRIByCompany(Trim(kdinstansi), Trim(kdbarang), Convert.ToDouble(_SellPriceValue))
                        Me._JmDiscObatRI = .CoverageAmount
                        Me._JaminObatRI = .Coverage
                    End With

                    If _JaminObatRI Then
                        ' For example, 15000 with a 20% covered amount of 3000 leaves 12000 and
                        ' Selisih 0.
                        Me._SellPriceValue = _SellPriceValue - _JmDiscObatRI
                        Me._Selisih = 0
                    Else
                        ' Uncovered: the whole price moves to Selisih, and the order of these two
                        ' lines matters.
                        Me._Selisih = _SellPriceValue
                        Me._SellPriceValue = 0
                    End If

                Else
                    Me._Selisih = _SellPriceValue
                    Me._SellPriceValue = 0
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the institution's Markupri percentage, or 0 when no record exists. Callers treat
        ''' 0 as "no institution markup".
        ''' </summary>
        Public Function GetMarkUpRIByCompanySimple(ByVal kdinstansi As String) As Double
            Dim instansi As New Instansi
            Dim toReturn As Double = 0
            With instansi
                .Kdinstansi = Trim(kdinstansi)
                ' Rows.Count > 0 confirms the record was found before its column is read.
                If (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                    toReturn = .Markupri.Value
                End If
            End With
            instansi.Dispose()
            instansi = Nothing
            Return toReturn
        End Function
        ''' <summary>
        ''' Same lookup, returning the Markuprj column.
        ''' </summary>
        Public Function GetMarkUpRJByCompanySimple(ByVal kdinstansi As String) As Double
            Dim instansi As New Instansi
            Dim toReturn As Double = 0
            With instansi
                .Kdinstansi = Trim(kdinstansi)
                If (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                    toReturn = .Markuprj.Value
                End If
            End With
            instansi.Dispose()
            instansi = Nothing
            Return toReturn
        End Function
        ''' <summary>
        ''' Inpatient institution pricing that fills the RI coverage fields. It prices with the
        ''' institution's Markupri, or, when that is 0, with hargajual, markupsatuan, the kdmarkup
        ''' range table or no markup at all. Covered items get the price in SellPriceValue;
        ''' uncovered items and cekJamin False get it in Selisih. Unknown institutions use class
        ''' kdkelas pricing into Selisih.
        ''' </summary>
        Public Sub GetMarkUpRIByCompanyDORRITIA(ByVal kdinstansi As String, ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdkelas As String, ByVal kdjtkelas As String, ByVal cekJamin As Boolean, ByVal jnpasien As String)
            Dim instansi As New Instansi
            With instansi
                .Kdinstansi = Trim(kdinstansi)
                If (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then

                    Me._JaminObatRI = .Jaminobat.Value
                    Me._JmDiscObatRI = .Jmdiscobat.Value
                    Me._MarkUpRI = .Markupri.Value

                    Me._FoundInstansi = True
                    If cekJamin Then
                        If _JaminObatRI = True Then

                            ' With Markupri 0, the caller's sources are tried in the usual order.
                            If _MarkUpRI = 0 Then
                                If hargajual = 0 Then
                                    If markupsatuan = 0 Then
                                        If Len(Trim(kdmarkup)) = 0 Then
                                            ' Reached only with _MarkUpRI = 0, so this gives the
                                            ' base price unchanged and a markup of 0.
                                            Me._SellPriceValue = hargadsrppn * (1 + (_MarkUpRI / 100))
                                            Me._MarkUpValue = (hargadsrppn * (_MarkUpRI / 100))
                                        Else
                                            GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                                        End If
                                    Else
                                        Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                                        Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                                    End If
                                Else
                                    Me._SellPriceValue = hargajual
                                    Me._MarkUpValue = hargajual - hargadsrppn
                                End If
                            Else
                                ' A positive Markupri outranks hargajual and markupsatuan on this
                                ' path. For example, 10000 at 8 gives 10800.
                                Me._SellPriceValue = hargadsrppn * (1 + (_MarkUpRI / 100))
                                Me._MarkUpValue = (hargadsrppn * (_MarkUpRI / 100))
                            End If

                        Else
                            If _MarkUpRI = 0 Then
                                If hargajual = 0 Then
                                    If markupsatuan = 0 Then
                                        If Len(Trim(kdmarkup)) = 0 Then
                                            ' Again _MarkUpRI is 0 here, so Selisih equals the
                                            ' base, for example 10000, with markup 0.
                                            Me._Selisih = hargadsrppn * (1 + (_MarkUpRI / 100))
                                            Me._MarkUpValue = (hargadsrppn * (_MarkUpRI / 100))
                                        Else
                                            ' The range helper writes SellPriceValue, so its
                                            ' result is moved to Selisih and SellPriceValue is
                                            ' zeroed. If no range row matches, it is the earlier
                                            ' SellPriceValue that moves.
                                            GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                                            Me._Selisih = _SellPriceValue
                                            Me._SellPriceValue = 0
                                        End If
                                    Else
                                        ' Per-unit percentage into Selisih: for example, 10000 at
                                        ' 25 gives 12500 and 2500.
                                        Me._Selisih = hargadsrppn * (1 + (markupsatuan / 100))
                                        Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                                    End If
                                Else
                                    Me._Selisih = hargajual
                                    Me._MarkUpValue = hargajual - hargadsrppn
                                End If
                            Else
                                ' Positive Markupri goes straight into Selisih, ignoring hargajual
                                ' and markupsatuan.
                                Me._Selisih = hargadsrppn * (1 + (_MarkUpRI / 100))
                                Me._MarkUpValue = (hargadsrppn * (_MarkUpRI / 100))
                            End If
                        End If
                    Else
                        ' cekJamin False repeats the uncovered branch exactly.
                        If _MarkUpRI = 0 Then
                            If hargajual = 0 Then
                                If markupsatuan = 0 Then
                                    If Len(Trim(kdmarkup)) = 0 Then
                                        Me._Selisih = hargadsrppn * (1 + (_MarkUpRI / 100))
                                        Me._MarkUpValue = (hargadsrppn * (_MarkUpRI / 100))
                                    Else
                                        GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                                        Me._Selisih = _SellPriceValue
                                        Me._SellPriceValue = 0
                                    End If
                                Else
                                    Me._Selisih = hargadsrppn * (1 + (markupsatuan / 100))
                                    Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                                End If
                            Else
                                Me._Selisih = hargajual
                                Me._MarkUpValue = hargajual - hargadsrppn
                            End If
                        Else
                            Me._Selisih = hargadsrppn * (1 + (_MarkUpRI / 100))
                            Me._MarkUpValue = (hargadsrppn * (_MarkUpRI / 100))
                        End If
                    End If
                Else
                    Me._FoundInstansi = False
                    ' Unknown institution: the class kdkelas helper result goes to Selisih.
                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                    Me._Selisih = _RetValSellPrice
                    Me._MarkUpValue = _RetValMarkUp
                End If
            End With
            instansi.Dispose()
            instansi = Nothing
        End Sub
        ''' <summary>
        ''' Inpatient institution pricing with a LokByr fallback. Covered items go through
        ''' hargajual, Markupri, the institution's range code, markupsatuan and the caller's range
        ''' code. If all are absent, the method either sells the bare base ("instkry") or compares
        ''' class kdjtkelas with class kdkelas. Uncovered items, cekJamin False and unknown
        ''' institutions put the price in Selisih. On those paths, a 0 markup amount triggers the
        ''' SetVar "mkKredit" or "mkTunai" percentage chosen by LokByr.
        ''' </summary>
        Public Sub GetMarkUpRIByCompanyLORVOVAN(ByVal kdinstansi As String, ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdkelas As String, ByVal kdjtkelas As String, ByVal cekJamin As Boolean, ByVal LokByr As String)
            Dim instansi As New Instansi
            Dim _selisihInstansi1 As Double
            Dim _selisihInstansi2 As Double
            Dim _selisihGlobal1 As Double
            Dim _selisihGlobal2 As Double

            With instansi
                .Kdinstansi = kdinstansi.Trim
                If (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then

                    Me._JaminObatRI = .Jaminobat.Value
                    Me._JmDiscObatRI = .Jmdiscobat.Value
                    Me._MarkUpRI = .Markupri.Value

                    ' Any non-null KdMarkUpRI replaces kdmarkup, even when it is blank after
                    ' trimming. So the later kdmarkup check sees the caller's code only when
                    ' KdMarkUpRI is null.
                    If (.KdMarkUpRI.IsNull = False) Then
                        kdmarkup = .KdMarkUpRI.Value.Trim
                    Else
                        kdmarkup = kdmarkup
                    End If

                    Me._FoundInstansi = True
                    If cekJamin Then
                        If _JaminObatRI Then
                            ' Fixed price kept. MarkUpValue is left as it was on this path.
                            If hargajual > 0 Then
                                Me._SellPriceValue = hargajual
                            Else
                                ' For example, MarkUpRI 15 on a base of 10000 gives 11500 and
                                ' 1500.
                                If Me._MarkUpRI > 0 Then
                                    Me._RetValSellPrice = hargadsrppn * (1 + (Me.MarkUpRI / 100))
                                    Me._RetValMarkUp = hargadsrppn * (Me.MarkUpRI / 100)
                                    Me._SellPriceValue = _RetValSellPrice
                                    Me._MarkUpValue = _RetValMarkUp
                                Else

                                    ' The institution's own non-blank code goes through the range
                                    ' check. markupsatuan is used if no row matches, and 0 and 0
                                    ' result if that is also 0.
                                    If (.KdMarkUpRI.IsNull = False AndAlso .KdMarkUpRI.Value.Trim.Length > 0) Then
                                        AdditionalFunctionForCheckRange(markupsatuan, kdmarkup, hargadsrppn, hargajual)
                                        Me._SellPriceValue = _RetValSellPrice
                                        Me._MarkUpValue = _RetValMarkUp
                                    Else
                                        If markupsatuan > 0 Then
                                            Me._RetValSellPrice = hargadsrppn * (1 + (markupsatuan / 100))
                                            Me._RetValMarkUp = hargadsrppn * (markupsatuan / 100)
                                            Me._SellPriceValue = _RetValSellPrice
                                            Me._MarkUpValue = _RetValMarkUp
                                        Else
                                            ' kdmarkup can be non-blank here only when KdMarkUpRI
                                            ' is null and the caller passed a code.
                                            If kdmarkup.Trim.Length > 0 Then
                                                AdditionalFunctionForCheckRange(markupsatuan, kdmarkup, hargadsrppn, hargajual)
                                                Me._SellPriceValue = _RetValSellPrice
                                                Me._MarkUpValue = _RetValMarkUp
                                            Else

                                                Dim instkry As String = Trim(kdinstansi)
                                                ' For "instkry", the LORVOVAN helper gives hargajual
                                                ' or the bare base with no markup. That price is
                                                ' sold in full with Selisih 0.
                                                If instkry = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                                                    _selisihInstansi1 = Decimal.Zero
                                                    _selisihGlobal1 = Decimal.Zero

                                                    _selisihInstansi2 = Decimal.Zero
                                                    _selisihGlobal2 = Decimal.Zero

                                                    AdditionalFunctionForLORVOVAN(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdjtkelas)
                                                    _selisihInstansi1 = Me._RetValSellPrice
                                                    _selisihGlobal1 = Me._RetValMarkUp

                                                    Me._SellPriceValue = _selisihInstansi1
                                                    Me._Selisih = Decimal.Zero
                                                    Me._MarkUpValue = _selisihGlobal1

                                                Else

                                                    _selisihInstansi1 = Decimal.Zero
                                                    _selisihGlobal1 = Decimal.Zero

                                                    _selisihInstansi2 = Decimal.Zero
                                                    _selisihGlobal2 = Decimal.Zero


                                                    ' First candidate, for class kdjtkelas.
                                                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdjtkelas)
                                                    _selisihInstansi1 = Me._RetValSellPrice
                                                    _selisihGlobal1 = Me._RetValMarkUp

                                                    ' A 0 markup amount (for example, no class markup
                                                    ' and no range match) triggers the LokByr fallback.
                                                    ' "0" reads SetVar "mkKredit", "1" reads "mkTunai",
                                                    ' and a stored 0 falls back to setting "mkrspri".
                                                    ' Other LokByr values change nothing.
                                                    If (_selisihGlobal1 = 0) Then
                                                        Select Case LokByr
                                                            Case Is = "0"
                                                                Dim DesStr As String = "mkKredit"
                                                                Dim CodeStr As String = "FM_"
                                                                Dim mkKredit As New SetVar
                                                                mkKredit.GetValue(DesStr, CodeStr)
                                                                Dim nilai = SetVar.nilai
                                                                Dim mkKreditValue As Double = nilai.Value.Trim
                                                                If (mkKreditValue = 0) Then
                                                                    Dim lnmkrspri As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                                                    ' For example, "mkrspri" 10 on a base of 10000 makes
                                                                    ' the first candidate 11000 with a markup of 1000.
                                                                    _selisihInstansi1 = hargadsrppn * (1 + (lnmkrspri / 100))
                                                                    _selisihGlobal1 = hargadsrppn * (lnmkrspri / 100)
                                                                Else
                                                                    AdditionalFunctionForCountMarkUp(hargadsrppn, mkKreditValue)
                                                                    _selisihInstansi1 = Me._RetValSellPrice
                                                                    _selisihGlobal1 = Me._RetValMarkUp
                                                                End If


                                                            Case Is = "1"
                                                                Dim DesStr As String = "mkTunai"
                                                                Dim CodeStr As String = "FM_"
                                                                Dim mkTunai As New SetVar
                                                                mkTunai.GetValue(DesStr, CodeStr)
                                                                Dim nilai = SetVar.nilai
                                                                Dim mkTunaiValue As Double = nilai.Value.Trim
                                                                If (mkTunaiValue = 0) Then
                                                                    Dim lnmkrspri As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                                                    _selisihInstansi1 = hargadsrppn * (1 + (lnmkrspri / 100))
                                                                    _selisihGlobal1 = hargadsrppn * (lnmkrspri / 100)
                                                                Else
                                                                    AdditionalFunctionForCountMarkUp(hargadsrppn, mkTunaiValue)
                                                                    _selisihInstansi1 = Me._RetValSellPrice
                                                                    _selisihGlobal1 = Me._RetValMarkUp
                                                                End If
                                                        End Select
                                                    End If

                                                    ' Second candidate, for class kdkelas, computed
                                                    ' after the first candidate has been copied out.
                                                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                                                    _selisihInstansi2 = Me._RetValSellPrice
                                                    _selisihGlobal2 = Me._RetValMarkUp

                                                    ' This check uses _selisihGlobal1, not
                                                    ' _selisihGlobal2. The second candidate is replaced
                                                    ' by the fallback only while the first candidate's
                                                    ' markup is still 0 after the block above.
                                                    If (_selisihGlobal1 = 0) Then
                                                        Select Case LokByr
                                                            Case Is = "0"
                                                                Dim DesStr As String = "mkKredit"
                                                                Dim CodeStr As String = "FM_"
                                                                Dim mkKredit As New SetVar
                                                                mkKredit.GetValue(DesStr, CodeStr)
                                                                Dim nilai = SetVar.nilai
                                                                Dim mkKreditValue As Double = nilai.Value.Trim
                                                                If (mkKreditValue = 0) Then
                                                                    Dim lnmkrspri As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                                                    _selisihInstansi2 = hargadsrppn * (1 + (lnmkrspri / 100))
                                                                    _selisihGlobal2 = hargadsrppn * (lnmkrspri / 100)
                                                                Else
                                                                    AdditionalFunctionForCountMarkUp(hargadsrppn, mkKreditValue)
                                                                    _selisihInstansi2 = Me._RetValSellPrice
                                                                    _selisihGlobal2 = Me._RetValMarkUp
                                                                End If


                                                            Case Is = "1"
                                                                Dim DesStr As String = "mkTunai"
                                                                Dim CodeStr As String = "FM_"
                                                                Dim mkTunai As New SetVar
                                                                mkTunai.GetValue(DesStr, CodeStr)
                                                                Dim nilai = SetVar.nilai
                                                                Dim mkTunaiValue As Double = nilai.Value.Trim
                                                                If (mkTunaiValue = 0) Then
                                                                    Dim lnmkrspri As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                                                    _selisihInstansi2 = hargadsrppn * (1 + (lnmkrspri / 100))
                                                                    _selisihGlobal2 = hargadsrppn * (lnmkrspri / 100)
                                                                Else
                                                                    AdditionalFunctionForCountMarkUp(hargadsrppn, mkTunaiValue)
                                                                    _selisihInstansi2 = Me._RetValSellPrice
                                                                    _selisihGlobal2 = Me._RetValMarkUp
                                                                End If
                                                        End Select

                                                    End If

                                                    ' SellPriceValue always takes the first candidate. A
                                                    ' higher second candidate adds the gap to Selisih;
                                                    ' for example, 11000 vs 12500 gives 1500. Any result
                                                    ' other than equality uses the second markup.
                                                    Select Case _selisihInstansi1
                                                        Case _selisihInstansi2
                                                            Me._SellPriceValue = _selisihInstansi1
                                                            Me._Selisih = Decimal.Zero
                                                            Me._MarkUpValue = _selisihGlobal1
                                                        Case Is > _selisihInstansi2
                                                            Me._SellPriceValue = _selisihInstansi1
                                                            Me._Selisih = Decimal.Zero
                                                            Me._MarkUpValue = _selisihGlobal2
                                                        Case Is < _selisihInstansi2
                                                            Me._SellPriceValue = _selisihInstansi1
                                                            Me._Selisih = _selisihInstansi2 - _selisihInstansi1
                                                            Me._MarkUpValue = _selisihGlobal2
                                                    End Select

                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            End If

                        Else

                            ' Uncovered with Markupri 0: "instkry" gets the bare price in Selisih,
                            ' and other institutions get class pricing.
                            If (_MarkUpRI = Decimal.Zero) Then
                                Dim instkry As String = Trim(kdinstansi)
                                If instkry = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                                    Me._SellPriceValue = Decimal.Zero
                                    If hargajual > 0 Then
                                        Me._Selisih = hargajual
                                        Me._MarkUpValue = hargajual - hargadsrppn
                                    Else
                                        Me._Selisih = hargadsrppn
                                        Me._MarkUpValue = Decimal.Zero
                                    End If
                                Else
                                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                                    Me._Selisih = _RetValSellPrice
                                    Me._MarkUpValue = _RetValMarkUp
                                    ' A 0 markup amount from the class and range lookups switches
                                    ' to the LokByr fallback, which overwrites both Selisih and
                                    ' MarkUpValue.
                                    If (_MarkUpValue = 0) Then
                                        Select Case LokByr
                                            Case Is = "0"
                                                Dim DesStr As String = "mkKredit"
                                                Dim CodeStr As String = "FM_"
                                                Dim mkKredit As New SetVar
                                                mkKredit.GetValue(DesStr, CodeStr)
                                                Dim nilai = SetVar.nilai
                                                Dim mkKreditValue As Double = nilai.Value.Trim
                                                If mkKreditValue = 0 Then
                                                    Dim int As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                                    Me._Selisih = hargadsrppn * (1 + (int / 100))
                                                    Me._MarkUpValue = (hargadsrppn * (int / 100))
                                                Else
                                                    AdditionalFunctionForCountMarkUp(hargadsrppn, mkKreditValue)
                                                    Me._Selisih = _RetValSellPrice
                                                    Me._MarkUpValue = _RetValMarkUp
                                                End If

                                            Case Is = "1"
                                                Dim DesStr As String = "mkTunai"
                                                Dim CodeStr As String = "FM_"
                                                Dim mkTunai As New SetVar
                                                mkTunai.GetValue(DesStr, CodeStr)
                                                Dim nilai = SetVar.nilai
                                                Dim mkTunaiValue As Double = nilai.Value.Trim
                                                If mkTunaiValue = 0 Then
                                                    Dim int As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                                    Me._Selisih = hargadsrppn * (1 + (int / 100))
                                                    Me._MarkUpValue = (hargadsrppn * (int / 100))
                                                Else
                                                    AdditionalFunctionForCountMarkUp(hargadsrppn, mkTunaiValue)
                                                    Me._Selisih = _RetValSellPrice
                                                    Me._MarkUpValue = _RetValMarkUp
                                                End If
                                        End Select
                                    End If
                                End If
                            Else
                                ' Positive Markupri: applied to the base unless a fixed hargajual
                                ' exists.
                                If hargajual = 0 Then
                                    Me._Selisih = hargadsrppn * (1 + (_MarkUpRI / 100))
                                    Me._MarkUpValue = (hargadsrppn * (_MarkUpRI / 100))
                                    ' With _MarkUpRI above 0, this markup is 0 only when the base
                                    ' price itself is 0.
                                    If (_MarkUpValue = 0) Then
                                        Select Case LokByr
                                            Case Is = "0"
                                                Dim DesStr As String = "mkKredit"
                                                Dim CodeStr As String = "FM_"
                                                Dim mkKredit As New SetVar
                                                mkKredit.GetValue(DesStr, CodeStr)
                                                Dim nilai = SetVar.nilai
                                                Dim mkKreditValue As Double = nilai.Value.Trim
                                                If mkKreditValue = 0 Then
                                                    Dim int As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                                    Me._Selisih = hargadsrppn * (1 + (int / 100))
                                                    Me._MarkUpValue = (hargadsrppn * (int / 100))
                                                Else
                                                    AdditionalFunctionForCountMarkUp(hargadsrppn, mkKreditValue)
                                                    Me._Selisih = _RetValSellPrice
                                                    Me._MarkUpValue = _RetValMarkUp
                                                End If

                                            Case Is = "1"
                                                Dim DesStr As String = "mkTunai"
                                                Dim CodeStr As String = "FM_"
                                                Dim mkTunai As New SetVar
                                                mkTunai.GetValue(DesStr, CodeStr)
                                                Dim nilai = SetVar.nilai
                                                Dim mkTunaiValue As Double = nilai.Value.Trim
                                                If mkTunaiValue = 0 Then
                                                    Dim int As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                                    Me._Selisih = hargadsrppn * (1 + (int / 100))
                                                    Me._MarkUpValue = (hargadsrppn * (int / 100))
                                                Else
                                                    AdditionalFunctionForCountMarkUp(hargadsrppn, mkTunaiValue)
                                                    Me._Selisih = _RetValSellPrice
                                                    Me._MarkUpValue = _RetValMarkUp
                                                End If
                                        End Select
                                    End If
                                Else
                                    ' A fixed price into Selisih with its gap as the markup. The
                                    ' fallback does not run on this path.
                                    Me._Selisih = hargajual
                                    Me._MarkUpValue = hargajual - hargadsrppn
                                End If
                            End If

                        End If
                    Else
                        ' cekJamin False: the price goes to Selisih, and the shared fallback below
                        ' runs afterwards.
                        If _MarkUpRI = Decimal.Zero Then
                            Dim instkry As String = Trim(kdinstansi)
                            If instkry = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                                Me._SellPriceValue = 0
                                Me._MarkUpValue = 0
                                If hargajual > 0 Then
                                    Me._Selisih = hargajual
                                    Me._MarkUpValue = hargajual - hargadsrppn
                                Else
                                    Me._Selisih = hargadsrppn
                                    Me._MarkUpValue = Decimal.Zero
                                End If
                            Else
                                AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                                Me._Selisih = _RetValSellPrice
                                Me._MarkUpValue = _RetValMarkUp
                            End If
                        Else
                            If hargajual = Decimal.Zero Then
                                Me._Selisih = hargadsrppn * (1 + (_MarkUpRI / 100))
                                Me._MarkUpValue = (hargadsrppn * (_MarkUpRI / 100))
                            Else
                                Me._Selisih = hargajual
                                Me._MarkUpValue = hargajual - hargadsrppn
                            End If
                        End If

                        ' This runs after every branch above, including "instkry". There, with
                        ' hargajual 0, the markup is 0, so Selisih = base is replaced by the
                        ' fallback price. A hargajual equal to the base does the same.
                        If (_MarkUpValue = 0) Then

                            Select Case LokByr
                                Case Is = "0"
                                    Dim DesStr As String = "mkKredit"
                                    Dim CodeStr As String = "FM_"
                                    Dim mkKredit As New SetVar
                                    mkKredit.GetValue(DesStr, CodeStr)
                                    Dim nilai = SetVar.nilai
                                    Dim mkKreditValue As Double = nilai.Value.Trim
                                    If (mkKreditValue = 0) Then
                                        Dim lnmkrspri As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                        Me._Selisih = hargadsrppn * (1 + (lnmkrspri / 100))
                                        Me._MarkUpValue = (hargadsrppn * (lnmkrspri / 100))
                                    Else
                                        AdditionalFunctionForCountMarkUp(hargadsrppn, mkKreditValue)
                                        Me._Selisih = _RetValSellPrice
                                        Me._MarkUpValue = _RetValMarkUp
                                    End If

                                Case Is = "1"
                                    Dim DesStr As String = "mkTunai"
                                    Dim CodeStr As String = "FM_"
                                    Dim mkTunai As New SetVar
                                    mkTunai.GetValue(DesStr, CodeStr)
                                    Dim nilai = SetVar.nilai
                                    Dim mkTunaiValue As Double = nilai.Value.Trim
                                    If (mkTunaiValue = 0) Then
                                        Dim lnmkrspri As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                        Me._Selisih = hargadsrppn * (1 + (lnmkrspri / 100))
                                        Me._MarkUpValue = (hargadsrppn * (lnmkrspri / 100))
                                    Else
                                        AdditionalFunctionForCountMarkUp(hargadsrppn, mkTunaiValue)
                                        Me._Selisih = _RetValSellPrice
                                        Me._MarkUpValue = _RetValMarkUp
                                    End If

                            End Select
                        End If
                    End If
                Else
                    ' Unknown institution: class kdkelas pricing into Selisih, followed by the
                    ' same LokByr fallback when its markup is 0.
                    Me._FoundInstansi = False
                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                    Me._Selisih = _RetValSellPrice
                    Me._MarkUpValue = _RetValMarkUp

                    If (_MarkUpValue = 0) Then

                        Select Case LokByr
                            Case Is = "0"
                                Dim DesStr As String = "mkKredit"
                                Dim CodeStr As String = "FM_"
                                Dim mkKredit As New SetVar
                                mkKredit.GetValue(DesStr, CodeStr)
                                Dim nilai = SetVar.nilai
                                Dim mkKreditValue As Double = nilai.Value.Trim
                                If (mkKreditValue = 0) Then
                                    Dim lnmkrspri As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                    Me._Selisih = hargadsrppn * (1 + (lnmkrspri / 100))
                                    Me._MarkUpValue = (hargadsrppn * (lnmkrspri / 100))
                                Else
                                    AdditionalFunctionForCountMarkUp(hargadsrppn, mkKreditValue)
                                    Me._Selisih = _RetValSellPrice
                                    Me._MarkUpValue = _RetValMarkUp
                                End If

                            Case Is = "1"
                                Dim DesStr As String = "mkTunai"
                                Dim CodeStr As String = "FM_"
                                Dim mkTunai As New SetVar
                                mkTunai.GetValue(DesStr, CodeStr)
                                Dim nilai = SetVar.nilai
                                Dim mkTunaiValue As Double = nilai.Value.Trim
                                If (mkTunaiValue = 0) Then
                                    Dim lnmkrspri As Integer = Convert.ToInt16(Methods.GetSettingParameter("mkrspri", HisConfiguration.AppId))
                                    Me._Selisih = hargadsrppn * (1 + (lnmkrspri / 100))
                                    Me._MarkUpValue = (hargadsrppn * (lnmkrspri / 100))
                                Else
                                    AdditionalFunctionForCountMarkUp(hargadsrppn, mkTunaiValue)
                                    Me._Selisih = _RetValSellPrice
                                    Me._MarkUpValue = _RetValMarkUp
                                End If

                        End Select
                    End If
                End If
            End With
            instansi.Dispose()
            instansi = Nothing
        End Sub

        ''' <summary>
        ''' Inpatient institution pricing without the LokByr fallback. Covered items with Markupri 0
        ''' either get the bare price ("instkry") or the cheaper of the kdjtkelas and kdkelas class
        ''' prices, with any gap in Selisih. A positive Markupri enters the usual cascade. Uncovered
        ''' items, cekJamin False and unknown institutions get the price in Selisih.
        ''' </summary>
        Public Sub GetMarkUpRIByCompany(ByVal kdinstansi As String, ByVal kdbarang As String, ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdkelas As String, ByVal kdjtkelas As String, ByVal cekJamin As Boolean)
            Dim instansi As New Instansi
            Dim _selisihInstansi1 As Double
            Dim _selisihInstansi2 As Double
            Dim _selisihGlobal1 As Double
            Dim _selisihGlobal2 As Double

            With instansi
                .Kdinstansi = Trim(kdinstansi)
                If (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then

                    Me._JaminObatRI = .Jaminobat.Value
                    Me._JmDiscObatRI = .Jmdiscobat.Value
                    Me._MarkUpRI = .Markupri.Value

                    Me._FoundInstansi = True
                    If cekJamin Then
                        If _JaminObatRI = True Then

                            'jika markup instansi yang cover nilainya 0, maka kita liat mark global-nya .. 
                            If _MarkUpRI = 0 Then
                                ' "instkry": the covered price is hargajual or the bare base, with
                                ' no markup, and Selisih is left untouched.
                                Dim instkry As String = Trim(kdinstansi)
                                If instkry = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                                    Me._SellPriceValue = 0
                                    Me._MarkUpValue = 0
                                    If hargajual > 0 Then
                                        Me._SellPriceValue = hargajual
                                    Else
                                        Me._SellPriceValue = hargadsrppn
                                    End If
                                Else

                                    _selisihInstansi1 = Decimal.Zero
                                    _selisihGlobal1 = Decimal.Zero

                                    _selisihInstansi2 = Decimal.Zero
                                    _selisihGlobal2 = Decimal.Zero

                                    ' First candidate, for class kdjtkelas, copied out before the
                                    ' scratch fields are reused.
                                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdjtkelas)
                                    _selisihInstansi1 = Me._RetValSellPrice
                                    _selisihGlobal1 = Me._RetValMarkUp

                                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                                    _selisihInstansi2 = Me._RetValSellPrice
                                    _selisihGlobal2 = Me._RetValMarkUp

                                    ' Equal: the first is kept. First higher: the second, cheaper
                                    ' price is sold. First lower: the first is sold and the gap
                                    ' goes to Selisih; for example, 9800 vs 10500 gives 700, with
                                    ' the second markup.
                                    Select Case _selisihInstansi1
                                        Case _selisihInstansi2
                                            Me._SellPriceValue = _selisihInstansi1
                                            Me._Selisih = Decimal.Zero
                                            Me._MarkUpValue = _selisihGlobal1
                                        Case Is > _selisihInstansi2
                                            Me._SellPriceValue = _selisihInstansi2
                                            Me._Selisih = Decimal.Zero
                                            Me._MarkUpValue = _selisihGlobal2
                                        Case Is < _selisihInstansi2
                                            Me._SellPriceValue = _selisihInstansi1
                                            Me._Selisih = _selisihInstansi2 - _selisihInstansi1
                                            Me._MarkUpValue = _selisihGlobal2
                                    End Select

                                End If
                            Else

                                ' Positive Markupri: hargajual and markupsatuan still take
                                ' precedence. Markupri supplies the percentage only when kdmarkup
                                ' is blank.
                                If hargajual = 0 Then
                                    If markupsatuan = 0 Then
                                        If Len(Trim(kdmarkup)) = 0 Then
                                            Me._SellPriceValue = hargadsrppn * (1 + (_MarkUpRI / 100))
                                            Me._MarkUpValue = (hargadsrppn * (_MarkUpRI / 100))
                                        Else
                                            GetMarkUpFromMasterMarkUpBatasanHarga(Trim(kdmarkup), hargadsrppn)
                                        End If
                                    Else
                                        Me._SellPriceValue = hargadsrppn * (1 + (markupsatuan / 100))
                                        Me._MarkUpValue = (hargadsrppn * (markupsatuan / 100))
                                    End If
                                Else
                                    Me._SellPriceValue = hargajual
                                    Me._MarkUpValue = hargajual - hargadsrppn
                                End If

                            End If

                        Else

                            ' Not covered: Markupri 0 uses the "instkry" bare price or class
                            ' pricing, both into Selisih.
                            If _MarkUpRI = 0 Then
                                Dim instkry As String = Trim(kdinstansi)
                                If instkry = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                                    Me._SellPriceValue = 0
                                    If hargajual > 0 Then
                                        Me._Selisih = hargajual
                                        Me._MarkUpValue = hargajual - hargadsrppn
                                    Else
                                        Me._Selisih = hargadsrppn
                                        Me._MarkUpValue = Decimal.Zero
                                    End If
                                Else
                                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                                    Me._Selisih = _RetValSellPrice
                                    Me._MarkUpValue = _RetValMarkUp
                                End If
                            Else
                                ' A positive Markupri into Selisih, for example 10000 at 12 gives
                                ' 11200. A fixed hargajual is kept instead when present.
                                If hargajual = 0 Then
                                    Me._Selisih = hargadsrppn * (1 + (_MarkUpRI / 100))
                                    Me._MarkUpValue = (hargadsrppn * (_MarkUpRI / 100))
                                Else
                                    Me._Selisih = hargajual
                                    Me._MarkUpValue = hargajual - hargadsrppn
                                End If
                            End If

                        End If
                    Else
                        ' cekJamin False repeats the uncovered rules, zeroing SellPriceValue and
                        ' MarkUpValue first for "instkry".
                        If _MarkUpRI = 0 Then
                            Dim instkry As String = Trim(kdinstansi)
                            If instkry = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                                Me._SellPriceValue = 0
                                Me._MarkUpValue = 0
                                If hargajual > 0 Then
                                    Me._Selisih = hargajual
                                    Me._MarkUpValue = hargajual - hargadsrppn
                                Else
                                    Me._Selisih = hargadsrppn
                                    Me._MarkUpValue = Decimal.Zero
                                End If
                            Else
                                AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                                Me._Selisih = _RetValSellPrice
                                Me._MarkUpValue = _RetValMarkUp
                            End If
                        Else
                            If hargajual = 0 Then
                                Me._Selisih = hargadsrppn * (1 + (_MarkUpRI / 100))
                                Me._MarkUpValue = (hargadsrppn * (_MarkUpRI / 100))
                            Else
                                Me._Selisih = hargajual
                                Me._MarkUpValue = hargajual - hargadsrppn
                            End If
                        End If
                    End If
                Else
                    ' Unknown institution: class kdkelas pricing into Selisih.
                    Me._FoundInstansi = False
                    AdditionalFunctionForRI(hargadsrppn, hargajual, markupsatuan, kdmarkup, kdkelas)
                    Me._Selisih = _RetValSellPrice
                    Me._MarkUpValue = _RetValMarkUp
                End If
            End With
            instansi.Dispose()
            instansi = Nothing
        End Sub
        ''' <summary>
        ''' Sets Coverage and CoverageAmount for outpatient use. When the institution's Jaminobatrj
        ''' flag is set, its Jmdiscobatrj percentage applies to every item. Otherwise the per-item
        ''' coverage table decides. Nothing is written when the institution record is missing.
        ''' </summary>
        Public Sub GetCoverageByCompany(ByVal kdinstansi As String, ByVal kdbarang As String, ByVal PriceAftPPnMarkup As Double)
            Dim SetVarResep As New SetVar
            Dim instansi As New Instansi
            With instansi
                .Kdinstansi = Trim(kdinstansi)
                If (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                    Dim tipetr As String = .Tipetr.Value.Trim
                    If tipetr = SetVarResep.GetValue("coverage", "RS_") Then

                    ElseIf tipetr = SetVarResep.GetValue("cosharing", "RS_") Then

                    End If

                    If (.Tipetr.Value.Trim = SetVarResep.GetValue("coverage", "RS_")) Then

                    End If
                    ' A blanket institution flag wins over any per-item row.
                    If .Jaminobatrj.Value = True Then
                        ' For example, a price of 12000 with Jmdiscobatrj 10 gives CoverageAmount
                        ' 1200.
                        Me._CoverageAmount = PriceAftPPnMarkup * (.Jmdiscobatrj.Value / 100)
                        Me._Coverage = True
                    Else
                        GetCoverageByCompanyPerItem(kdinstansi, kdbarang, PriceAftPPnMarkup)
                    End If
                End If
            End With
            instansi.Dispose()
            instansi = Nothing
        End Sub
        ''' <summary>
        ''' Inpatient counterpart reading Jaminobat and Jmdiscobat. It also writes nothing when the
        ''' institution is missing.
        ''' </summary>
        Public Sub GetCoverageRIByCompany(ByVal kdinstansi As String, ByVal kdbarang As String, ByVal PriceAftPPnMarkup As Double)
            Dim instansi As New Instansi
            With instansi
                .Kdinstansi = Trim(kdinstansi)
                If (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                    If .Jaminobat.Value = True Then
                        ' For example, 20000 at Jmdiscobat 25 gives 5000.
                        Me._CoverageAmount = PriceAftPPnMarkup * (.Jmdiscobat.Value / 100)
                        Me._Coverage = True
                    Else
                        GetCoverageByCompanyPerItem(kdinstansi, kdbarang, PriceAftPPnMarkup)
                    End If
                End If
            End With
            instansi.Dispose()
            instansi = Nothing
        End Sub
        ''' <summary>
        ''' Per-item coverage keyed by institution and item code. It sets both outputs in every
        ''' case, to 0 and False when no row exists.
        ''' </summary>
        Private Sub GetCoverageByCompanyPerItem(ByVal kdinstansi As String, ByVal kdbarang As String, ByVal PriceAftPPnMarkup As Double)
            Dim coverageobat As New CoverageObat
            With coverageobat
                .KdInstansi = Trim(kdinstansi)
                .KdBarang = Trim(kdbarang)
                If (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                    ' For example, 12000 with DiskonPersen 5 gives 600.
                    Me._CoverageAmount = PriceAftPPnMarkup * (.DiskonPersen.Value / 100)
                    Me._Coverage = True
                Else
                    Me._CoverageAmount = 0
                    Me._Coverage = False
                End If
            End With
            coverageobat.Dispose()
            coverageobat = Nothing
        End Sub
        ''' <summary>
        ''' Applies a range-table markup. Every row for kdmarkup is checked, and a row whose min_
        ''' and max_ strictly enclose the base price sets both outputs. Later matching rows
        ''' overwrite earlier ones. With no rows or no match, the outputs keep their previous
        ''' values.
        ''' </summary>
        Private Sub GetMarkUpFromMasterMarkUpBatasanHarga(ByVal kdmarkup As String, ByVal hargadsrppn As Double)
            Dim markup As New markupDt
            With markup
                .Kdmarkup = Trim(kdmarkup)

                Dim dt As DataTable = .SelectByKdMarkUp
                ' Select() with no filter returns all rows of the table.
                Dim dr() As DataRow = dt.Select()

                If dr.Length > 0 Then
                    Dim counter As Integer = 1
                    Dim minS As Double = 0
                    Dim maxS As Double = 0
                    ' counter is 1-based, so each row is read at counter - 1.
                    While counter <= dr.Length
                        minS = CType(dr(counter - 1).Item("min_"), Double)
                        maxS = CType(dr(counter - 1).Item("max_"), Double)

                        ' Strict bounds: with rows 0-10000 and 10000-50000, a base of exactly
                        ' 10000 matches neither row. For example, a base of 15000 in a 10000-50000
                        ' row at 20% gives 18000 and 3000.
                        If hargadsrppn > minS And hargadsrppn < maxS Then
                            Me._SellPriceValue = hargadsrppn * (1 + (CType(dr(counter - 1).Item("markup"), Double) / 100))
                            Me._MarkUpValue = hargadsrppn * (CType(dr(counter - 1).Item("markup"), Double) / 100)
                        End If

                        counter += 1
                    End While
                End If
            End With
            markup.Dispose()
            markup = Nothing
        End Sub
        ''' <summary>
        ''' Returns the percentage of the first row whose range strictly encloses the base, or 0
        ''' when the code has no rows. When rows exist but none matches, the function ends without a
        ''' Return statement and therefore gives the default 0.
        ''' </summary>
        Private Function GetPctMarkUpFromMasterMarkUpBatasanHarga(ByVal kdmarkup As String, ByVal hargadsrppn As Double) As Double
            Dim markup As New markupDt
            Dim toReturn As Double = 0
            With markup
                .Kdmarkup = Trim(kdmarkup)

                Dim dt As DataTable = .SelectByKdMarkUp
                Dim dr() As DataRow = dt.Select()

                If dr.Length > 0 Then
                    Dim counter As Integer = 1
                    Dim minS As Double = 0
                    Dim maxS As Double = 0
                    While counter <= dr.Length
                        minS = CType(dr(counter - 1).Item("min_"), Double)
                        maxS = CType(dr(counter - 1).Item("max_"), Double)
                        ' Read before the range test so the matching row's value can be returned
                        ' directly.
                        toReturn = CType(dr(counter - 1).Item("markup"), Double)
                        If hargadsrppn > minS And hargadsrppn < maxS Then
                            Return toReturn
                        End If
                        counter += 1
                    End While
                Else
                    Return 0
                End If

            End With
            markup.Dispose()
            markup = Nothing
        End Function
        ''' <summary>
        ''' Class markup percentage from MarkUpKelas, or 0 for an unknown class.
        ''' </summary>
        Private Function GetMarkUpByRIKelas(ByVal kdkelas As String) As Double

            Dim markupkelas As New MarkUpKelas
            With markupkelas
                .KdKelas = Trim(kdkelas)

                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Return CType(.MarkUp.Value, Double)
                Else
                    Return 0
                End If

            End With

        End Function

        ''' <summary>
        ''' Room markup percentage from the ruang record, or 0 for an unknown room.
        ''' </summary>
        Private Function GetMarkUpByRIRuang(ByVal kdruang As String) As Double

            Dim ruangs As New ruang
            With ruangs
                .kdruang = Trim(kdruang)

                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Return CType(.MarkUp.Value, Double)
                Else
                    Return 0
                End If

            End With

        End Function

        ''' <summary>
        ''' Scratch-field helper. hargajual comes first, then markupsatuan, then the class
        ''' percentage of kdkelas. A positive range percentage for kdmarkup replaces the class
        ''' percentage.
        ''' </summary>
        Private Sub AdditionalFunctionForRI(ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdkelas As String)
            Me._RetValSellPrice = Decimal.Zero
            Me._RetValMarkUp = Decimal.Zero

            If hargajual = Decimal.Zero Then
                If markupsatuan = Decimal.Zero Then

                    Dim MarkUpRuang As Double = GetMarkUpByRIKelas(Trim(kdkelas))

                    ' For example, class 15% and a range row at 20% use 20%, so a base of 10000
                    ' gives 12000 and 2000. A 0 range result keeps the class percentage.
                    Dim MarkUpObats As Double = GetPctMarkUpFromMasterMarkUpBatasanHarga(kdmarkup, hargadsrppn)
                    If MarkUpObats > 0 Then
                        MarkUpRuang = MarkUpObats
                    End If
                    ' With neither a class nor a range markup, the result is the base with a
                    ' markup of 0, which callers test to trigger their LokByr fallbacks.
                    Me._RetValSellPrice = hargadsrppn * (1 + (MarkUpRuang / 100))
                    Me._RetValMarkUp = hargadsrppn * (MarkUpRuang / 100)
                Else
                    Me._RetValSellPrice = hargadsrppn * (1 + (markupsatuan / 100))
                    Me._RetValMarkUp = hargadsrppn * (markupsatuan / 100)
                End If
            Else
                ' A fixed price with its gap to the base. For example, hargajual 11000 on a base
                ' of 10000 gives a markup of 1000.
                Me._RetValSellPrice = hargajual
                Me._RetValMarkUp = hargajual - hargadsrppn
            End If
        End Sub

        ''' <summary>
        ''' Only hargajual and hargadsrppn affect the result. It gives either the fixed price with
        ''' its gap to the base, or the bare base with a markup of 0.
        ''' </summary>
        Private Sub AdditionalFunctionForLORVOVAN(ByVal hargadsrppn As Double, ByVal hargajual As Double, ByVal markupsatuan As Double, ByVal kdmarkup As String, ByVal kdkelas As String)
            Me._RetValSellPrice = Decimal.Zero
            Me._RetValMarkUp = Decimal.Zero

            If hargajual = Decimal.Zero Then
                Me._RetValSellPrice = hargadsrppn
                Me._RetValMarkUp = Decimal.Zero
            Else
                Me._RetValSellPrice = hargajual
                Me._RetValMarkUp = hargajual - hargadsrppn
            End If
        End Sub

        ''' <summary>
        ''' markupsatuan is a String parameter, so a number passed in is converted to text and
        ''' compared with 0 numerically below. A range row found by CekRange for kdmarkup and the
        ''' base value (set on Nilai) replaces it with the object's Markup value.
        ''' </summary>
        Private Sub AdditionalFunctionForCheckRange(ByVal markupsatuan As String, ByVal kdmarkup As String, ByVal hargadsrppn As Double, ByVal hargajual As Double)
            Dim markup As New markupDt

            ''Run Markup
            With markup
                .Kdmarkup = kdmarkup.Trim
                .Nilai = hargadsrppn
                Dim dt As DataTable = .CekRange()
                If dt.Rows.Count > 0 Then
                    ' Read from the markupDt object's Markup property, not from the returned
                    ' table.
                    markupsatuan = .Markup.Value
                End If

            End With

            Me._RetValSellPrice = Decimal.Zero
            Me._RetValMarkUp = Decimal.Zero

            ' A zero or negative percentage gives 0 and 0, not the base price. For example, 10 on
            ' a base of 8000 gives 8800 and 800.
            If markupsatuan > 0 Then
                Me._RetValSellPrice = hargadsrppn * (1 + (markupsatuan / 100))
                Me._RetValMarkUp = hargadsrppn * (markupsatuan / 100)
            End If

        End Sub

        ''' <summary>
        ''' Plain percentage helper. For example, 10000 at 7.5 gives 10750 and 750; a value of 0
        ''' returns the base with a markup of 0.
        ''' </summary>
        Private Sub AdditionalFunctionForCountMarkUp(ByVal hargadsrppn As Double, ByVal nilaimarkup As Double)
            Me._RetValSellPrice = Decimal.Zero
            Me._RetValMarkUp = Decimal.Zero
            Me._RetValSellPrice = hargadsrppn * (1 + (nilaimarkup / 100))
            Me._RetValMarkUp = hargadsrppn * (nilaimarkup / 100)
        End Sub

        ''' <summary>
        ''' Looks up the markup code for a patient type in StdfieldDT. The field code comes from
        ''' setting "fldjnpsnrs", jnpasien is the user code, and the answer is in Keterangan. It
        ''' returns Nothing when no row exists, which callers' Len(Trim(...)) = 0 checks treat as
        ''' empty.
        ''' </summary>
        Private Function GetKdMarkUpFromJnPasien(ByVal jnpasien As String) As String
            Dim stdfield As New StdfieldDT
            Dim toReturn As String = Nothing
            With stdfield
                .KdField = Methods.GetSettingParameter("fldjnpsnrs", HisConfiguration.AppId)
                .KdUser = Trim(jnpasien)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    toReturn = Trim(.Keterangan.Value)
                End If
            End With
            stdfield.Dispose()
            stdfield = Nothing
            Return toReturn
        End Function

        ''' <summary>
        ''' Same lookup for a sale type under setting "fldjnjual". With no row, the function ends
        ''' without Return and gives Nothing.
        ''' </summary>
        Private Function GetKdMarkUpFromJnJual(ByVal jnjual As String) As String
            Dim stdfield As New StdfieldDT
            With stdfield
                .KdField = Methods.GetSettingParameter("fldjnjual", HisConfiguration.AppId)
                .KdUser = Trim(jnjual)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Return Trim(.Keterangan.Value)
                End If
            End With
            stdfield.Dispose()
            stdfield = Nothing
        End Function

        ''' <summary>
        ''' Reprices every line of prescription NoResep. The base price gets tax from setting
        ''' "ppnjual", then GetHargaPlusMarkUpBbs sets the markup, and the discount and line total
        ''' are recomputed. Each line is written back through a stored procedure on one transaction.
        ''' Returns True only when all lines commit; returns False after a rollback.
        ''' </summary>
        Public Function ReCalculatePriceBBS() As Boolean
            Dim response As Boolean
            Dim connection As New SqlConnection(HisConfiguration.ConnectionString)
            Dim command As New SqlCommand
            Dim adapter As SqlClient.SqlDataAdapter
            Dim cnt As Integer = 1
            With command
                .CommandText = "spfm_ReCalculate_SelectResepBBS"
                .CommandType = CommandType.StoredProcedure
                ' NoResep is bound as Char(10). The RI variant uses Char(15).
                .Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _NoResep))
                .Connection = connection

            End With
            Dim dt As New DataTable
            adapter = New SqlClient.SqlDataAdapter(command)
            ' The connection is opened before Fill so the adapter leaves it open, which
            ' BeginTransaction needs. Failures up to BeginTransaction happen outside the Try block
            ' and reach the caller as exceptions.
            connection.Open()
            adapter.Fill(dt)
            ' All updates below join this transaction, so a failure on any line undoes every
            ' earlier line.
            Dim trans As SqlTransaction = connection.BeginTransaction
            Dim counter As Guid
            Dim totalrow As Integer
            Dim byrfm As Boolean
            Dim nomer, kdbarang, tipejual, tipe, kdinstansi, kdmarkup As String
            ' diskon first holds the row's percentage and is then overwritten with the discount
            ' amount.
            Dim jumlah, diskon, embc, embo, r, jj, hargads, hpp, res, resppn, markup, hrgstock As Double
            Dim dr As DataRow
            Try
                totalrow = dt.Rows.Count
                If totalrow > 0 Then
                    While cnt <= totalrow
                        ' cnt runs from 1 to the row count, so rows are read at cnt - 1. An empty
                        ' result just commits an empty transaction and returns True.
                        dr = dt.Rows.Item(cnt - 1)
                        nomer = dr("noresep")
                        tipe = dr("tipepasien")
                        tipejual = dr("jnjual")
                        kdinstansi = dr("kdinstansi")
                        kdbarang = dr("kdbarang")
                        ' byrfm becomes the cash flag of GetHargaPlusMarkUpBbs, choosing between
                        ' the patient-type chain and the "kdmkhutang" range table.
                        byrfm = dr("byrfm")
                        counter = dr("counter")
                        jumlah = dr("hasil")
                        diskon = dr("diskonpc")
                        embc = dr("embalace")
                        embo = dr("embalaceo")
                        r = dr("uangr")
                        jj = dr("hrgjual")
                        markup = dr("markup")
                        kdmarkup = dr("kdmarkup")
                        hargads = dr("hargadsr")
                        hrgstock = dr("hargastock")
                        hpp = dr("hprppn")
                        ' The tax percentage is re-read for each row. For example, ppnjual 10
                        ' turns a hargadsr of 10000 into 11000 before markup.
                        Dim ppn As Double = Convert.ToDouble(Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId))
                        res = hargads * (1 + (ppn / 100))
                        ' The row's stored hrgjual and markup are fed back as hargajual and
                        ' markupsatuan. A line with a fixed price or a stored percentage keeps
                        ' that source; only lines with both at 0 go through the code cascade.
                        GetHargaPlusMarkUpBbs(Trim(kdbarang), res, jj, markup, kdmarkup, Trim(tipejual), Trim(tipe), byrfm, Trim(kdinstansi))
                        resppn = Me._SellPriceValue
                        ' markup now holds the new markup amount, which replaces the row's stored
                        ' value in the update.
                        markup = Me._MarkUpValue
                        Dim jd As Double
                        jd = jumlah
                        ' For example, 3 units at 12000 with a 5% discount give (36000) * 5 / 100
                        ' = 1800.
                        diskon = (jd * resppn) * diskon / 100

                        ' The line total is passed through CommonFunction.pbulat with 50. For
                        ' example, 36000 - 1800 + embalace 500 + embalaceo 0 + uangr 1000 = 35700
                        ' before that call.
                        Dim totalharga As Double = CommonFunction.pbulat((jd * resppn) - diskon + embc + embo + r, 50)
                        Dim xcommand As New SqlCommand
                        With xcommand
                            .CommandText = "spfm_ReCalculate_UpdateResepBBS"
                            .CommandType = CommandType.StoredProcedure
                            .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, Trim(nomer)))
                            ' The row's GUID counter identifies which prescription line is
                            ' updated.
                            .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, counter))
                            .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, Trim(kdbarang)))
                            .Parameters.Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, resppn))
                            .Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _Lupdate1))
                            ' Stock price, tax-inclusive cost and base price are written back
                            ' unchanged from the row.
                            .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, hrgstock))
                            .Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, hpp))
                            .Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, hargads))
                            .Parameters.Add(New SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, markup))
                            ' Coverage is always written as 0 by this recalculation.
                            .Parameters.Add(New SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, 0))
                            .Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, totalharga))
                            .Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, diskon))
                            .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _Updater))
                            .Connection = connection
                            ' Bound to the shared transaction so a failure on any line rolls back
                            ' every line.
                            .Transaction = trans
                            .ExecuteNonQuery()
                        End With

                        cnt += 1
                    End While

                End If

                ' Commit happens only after every line has been updated.
                trans.Commit()
                response = True
            Catch ex As Exception
                ' Any exception rolls back all lines and is published, and response stays False.
                trans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                trans.Dispose()
                trans = Nothing
                ' Disposing the connection closes it after the transaction has been committed or
                ' rolled back.
                connection.Dispose()
            End Try

            Return response
        End Function

        ''' <summary>
        ''' Inpatient recalculation. It follows the same steps as ReCalculatePriceBBS, but also
        ''' reads kdruang and prices each line with GetHargaPlusMarkUpRIRSMH. Non-cash lines
        ''' therefore use the room markup before the "kdmkhutang" range table.
        ''' </summary>
        Public Function ReCalculatePriceRI() As Boolean
            Dim response As Boolean
            Dim connection As New SqlConnection(HisConfiguration.ConnectionString)
            Dim command As New SqlCommand
            Dim adapter As SqlClient.SqlDataAdapter
            Dim cnt As Integer = 1
            With command
                .CommandText = "spfm_ReCalculate_SelectResepRI"
                .CommandType = CommandType.StoredProcedure
                ' NoResep is bound as Char(15) for the inpatient procedures.
                .Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _NoResep))
                .Connection = connection

            End With

            Dim dt As New DataTable
            adapter = New SqlClient.SqlDataAdapter(command)
            connection.Open()
            ' Fill runs on the already open connection, which stays open for the transaction that
            ' follows.
            adapter.Fill(dt)
            Dim trans As SqlTransaction = connection.BeginTransaction
            Dim counter As Guid
            Dim totalrow As Integer
            Dim byrfm As Boolean
            Dim nomer, kdbarang, tipejual, tipe, kdinstansi, kdmarkup, kdruang As String
            Dim jumlah, diskon, embc, embo, r, jj, hargads, hpp, res, resppn, markup, hrgstock As Double
            Dim dr As DataRow
            Try
                totalrow = dt.Rows.Count
                If totalrow > 0 Then
                    While cnt <= totalrow
                        dr = dt.Rows.Item(cnt - 1)
                        nomer = dr("noresep")
                        ' Room code used when the line is non-cash.
                        kdruang = dr("kdruang")
                        tipe = dr("tipepasien")
                        tipejual = dr("jnjual")
                        kdinstansi = dr("kdinstansi")
                        kdbarang = dr("kdbarang")
                        byrfm = dr("byrfm")
                        counter = dr("counter")
                        jumlah = dr("hasil")
                        diskon = dr("diskonpc")
                        embc = dr("embalace")
                        embo = dr("embalaceo")
                        r = dr("uangr")
                        jj = dr("hrgjual")
                        markup = dr("markup")
                        kdmarkup = dr("kdmarkup")
                        hargads = dr("hargadsr")
                        hrgstock = dr("hargastock")
                        hpp = dr("hprppn")
                        Dim ppn As Double = Convert.ToDouble(Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId))
                        res = hargads * (1 + (ppn / 100))
                        ' kdruang is passed untrimmed; the room lookup inside trims it.
                        GetHargaPlusMarkUpRIRSMH(Trim(kdbarang), res, jj, markup, kdmarkup, kdruang, Trim(tipe), Trim(tipejual), byrfm, Trim(kdinstansi))
                        resppn = Me._SellPriceValue
                        markup = Me._MarkUpValue
                        Dim jd As Double
                        jd = jumlah
                        diskon = (jd * resppn) * diskon / 100

                        ' Same total formula as the other recalculations, passed through pbulat
                        ' with 50.
                        Dim totalharga As Double = CommonFunction.pbulat((jd * resppn) - diskon + embc + embo + r, 50)
                        Dim xcommand As New SqlCommand
                        With xcommand
                            .CommandText = "spfm_ReCalculate_UpdateResepRI"
                            .CommandType = CommandType.StoredProcedure
                            .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, Trim(nomer)))
                            .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, counter))
                            .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, Trim(kdbarang)))
                            .Parameters.Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, resppn))
                            .Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _Lupdate1))
                            .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, hrgstock))
                            .Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, hpp))
                            .Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, hargads))
                            .Parameters.Add(New SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, markup))
                            .Parameters.Add(New SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, 0))
                            .Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, totalharga))
                            .Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, diskon))
                            .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _Updater))
                            .Connection = connection
                            ' Every line's update joins the single transaction.
                            .Transaction = trans
                            .ExecuteNonQuery()
                        End With

                        cnt += 1
                    End While

                End If

                trans.Commit()
                response = True
            Catch ex As Exception
                ' A failed line rolls back all lines of the prescription and leaves response
                ' False.
                trans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                trans.Dispose()
                trans = Nothing
                connection.Dispose()
            End Try

            Return response
        End Function

        ''' <summary>
        ''' Outpatient recalculation. It follows the same steps as ReCalculatePriceBBS but prices
        ''' each line with GetHargaPlusMarkUp, so there is no cash flag. The patient-type and
        ''' company-payer chain or setting "kdmktunai" supplies the fallback markup.
        ''' </summary>
        Public Function ReCalculatePriceRJ() As Boolean
            Dim response As Boolean
            Dim connection As New SqlConnection(HisConfiguration.ConnectionString)
            Dim command As New SqlCommand
            Dim adapter As SqlClient.SqlDataAdapter
            Dim cnt As Integer = 1
            With command
                .CommandText = "spfm_ReCalculate_SelectResepRJ"
                .CommandType = CommandType.StoredProcedure
                ' Outpatient prescription numbers are bound as Char(10).
                .Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _NoResep))
                .Connection = connection

            End With
            Dim dt As New DataTable
            adapter = New SqlClient.SqlDataAdapter(command)
            connection.Open()
            adapter.Fill(dt)
            ' BeginTransaction requires the connection already opened for Fill.
            Dim trans As SqlTransaction = connection.BeginTransaction
            Dim counter As Guid
            Dim totalrow As Integer
            Dim nomer, kdbarang, tipejual, tipe, kdinstansi, kdmarkup As String
            Dim jumlah, diskon, embc, embo, r, jj, hargads, hpp, res, resppn, markup, hrgstock As Double
            Dim dr As DataRow
            Try
                totalrow = dt.Rows.Count
                If totalrow > 0 Then
                    While cnt <= totalrow
                        dr = dt.Rows.Item(cnt - 1)
                        nomer = dr("noresep")
                        tipe = dr("tipepasien")
                        tipejual = dr("jnjual")
                        kdinstansi = dr("kdinstansi")
                        kdbarang = dr("kdbarang")
                        counter = dr("counter")
                        jumlah = dr("hasil")
                        diskon = dr("diskonpc")
                        embc = dr("embalace")
                        embo = dr("embalaceo")
                        r = dr("uangr")
                        jj = dr("hrgjual")
                        markup = dr("markup")
                        kdmarkup = dr("kdmarkup")
                        hargads = dr("hargadsr")
                        hrgstock = dr("hargastock")
                        hpp = dr("hprppn")
                        Dim ppn As Double = Convert.ToDouble(Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId))
                        res = hargads * (1 + (ppn / 100))
                        ' The row's hrgjual and markup again take priority over any markup code.
                        GetHargaPlusMarkUp(Trim(kdbarang), res, jj, markup, kdmarkup, Trim(tipejual), Trim(tipe), Trim(kdinstansi))
                        resppn = Me._SellPriceValue
                        markup = Me._MarkUpValue
                        Dim jd As Double
                        jd = jumlah
                        diskon = (jd * resppn) * diskon / 100

                        ' For example, 2 units at 5500 with no discount plus embalace 300 give
                        ' 11300 before pbulat.
                        Dim totalharga As Double = CommonFunction.pbulat((jd * resppn) - diskon + embc + embo + r, 50)
                        Dim xcommand As New SqlCommand
                        With xcommand
                            .CommandText = "spfm_ReCalculate_UpdateResepRJ"
                            .CommandType = CommandType.StoredProcedure
                            .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, Trim(nomer)))
                            .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, counter))
                            .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, Trim(kdbarang)))
                            .Parameters.Add(New SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, resppn))
                            .Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _Lupdate1))
                            .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, hrgstock))
                            .Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, hpp))
                            .Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, hargads))
                            .Parameters.Add(New SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, markup))
                            .Parameters.Add(New SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, 0))
                            .Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, totalharga))
                            .Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, diskon))
                            .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _Updater))
                            .Connection = connection
                            .Transaction = trans
                            ' Executed inside the transaction, so nothing is visible until the
                            ' commit.
                            .ExecuteNonQuery()
                        End With

                        cnt += 1
                    End While

                End If

                trans.Commit()
                response = True
            Catch ex As Exception
                ' Rollback undoes all earlier line updates of this call.
                trans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                trans.Dispose()
                trans = Nothing
                connection.Dispose()
            End Try

            Return response
        End Function

#End Region

#Region "Public Properties"

        ''' <summary>
        ''' Separate from SellPriceValue; the pricing methods write only SellPriceValue.
        ''' </summary>
        Public Property SellPrice() As Decimal
            Get
                Return _SellPrice
            End Get
            Set(ByVal value As Decimal)
                _SellPrice = value
            End Set
        End Property

        ''' <summary>
        ''' Result read by callers, and by the ReCalculatePrice functions, right after a Get* call.
        ''' </summary>
        Public Property SellPriceValue() As Decimal
            Get
                Return _SellPriceValue
            End Get
            Set(ByVal value As Decimal)
                _SellPriceValue = value
            End Set
        End Property

        ''' <summary>
        ''' Markup amount matching SellPriceValue, in currency units, not percent.
        ''' </summary>
        Public Property MarkUpValue() As Decimal
            Get
                Return _MarkUpValue
            End Get
            Set(ByVal value As Decimal)
                _MarkUpValue = value
            End Set
        End Property

        ''' <summary>
        ''' Written by the coverage lookups. GetMarkUpRJByCompany reads it from a separate instance.
        ''' </summary>
        Public Property CoverageAmount() As Double
            Get
                Return _CoverageAmount
            End Get
            Set(ByVal value As Double)
                _CoverageAmount = value
            End Set
        End Property

        ''' <summary>
        ''' True once a blanket institution flag or a per-item coverage row applies.
        ''' </summary>
        Public Property Coverage() As Boolean
            Get
                Return _Coverage
            End Get
            Set(ByVal value As Boolean)
                _Coverage = value
            End Set
        End Property

        Public Property JaminObatRJ() As Boolean
            Get
                Return _JaminObatRJ
            End Get
            Set(ByVal value As Boolean)
                _JaminObatRJ = value
            End Set
        End Property

        Public Property JaminObatRI() As Boolean
            Get
                Return _JaminObatRI
            End Get
            Set(ByVal value As Boolean)
                _JaminObatRI = value
            End Set
        End Property

        Public Property JmDiscObatRJ() As Double
            Get
                Return _JmDiscObatRJ
            End Get
            Set(ByVal value As Double)
                _JmDiscObatRJ = value
            End Set
        End Property

        Public Property JmDiscObatRI() As Double
            Get
                Return _JmDiscObatRI
            End Get
            Set(ByVal value As Double)
                _JmDiscObatRI = value
            End Set
        End Property

        Public Property MarkUpRI() As Double
            Get
                Return _MarkUpRI
            End Get
            Set(ByVal value As Double)
                _MarkUpRI = value
            End Set
        End Property

        Public Property MarkUpRJ() As Double
            Get
                Return _MarkUpRJ
            End Get
            Set(ByVal value As Double)
                _MarkUpRJ = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the price or price gap placed outside SellPriceValue by the institution and
        ''' coverage methods.
        ''' </summary>
        Public Property Selisih() As Double
            Get
                Return _Selisih
            End Get
            Set(ByVal value As Double)
                _Selisih = value
            End Set
        End Property

        ''' <summary>
        ''' Tells callers whether the institution-based methods found the institution or used class
        ''' pricing.
        ''' </summary>
        Public Property FoundInstansi() As Boolean
            Get
                Return _FoundInstansi
            End Get
            Set(ByVal value As Boolean)
                _FoundInstansi = value
            End Set
        End Property

        Private _NoResep As System.Data.SqlTypes.SqlString
        Public Property NoResep() As System.Data.SqlTypes.SqlString
            Get
                Return _NoResep
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                _NoResep = Value
            End Set
        End Property

        Private _Updater As System.Data.SqlTypes.SqlString
        Public Property Updater() As System.Data.SqlTypes.SqlString
            Get
                Return _Updater
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                _Updater = Value
            End Set
        End Property

        Private _Lupdate1 As System.Data.SqlTypes.SqlDateTime
        Public Property Lupdate1() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _Lupdate1
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                _Lupdate1 = Value
            End Set
        End Property

#End Region

    End Class
End Namespace
