' Shared string constants in the Web namespace: a set of query-string key names, a long list of
' short browse-type codes, and one further string in a separate class. Nothing here holds state or
' runs logic; every member is a compile-time Const, so Visual Basic copies each literal into the
' code that references it, and a changed value reaches another assembly only after that assembly
' is rebuilt. Each value in the browse-type list differs from every other one, so code that
' compares an incoming value against these constants can tell each entry apart. Keep that true
' when adding entries.
Namespace Web
''' <summary>
''' NotInheritable and made only of Public Const members, so callers read values through the class
''' name and no subclass can add or hide entries; the query-string keys come first, then the
''' browse-type codes.
''' </summary>
Public NotInheritable Class SearchData
    ''' <summary>
    ''' Named as query-string keys; each value is the literal key text the referencing code gets.
    ''' This first key is the only one of them with an uppercase letter, which matters wherever a
    ''' comparison is case-sensitive.
    ''' </summary>
    Public Const QUERYSTRING_RETURNURL As String = "returnUrl"
    Public Const QUERYSTRING_BROWSETYPE As String = "bt"
    Public Const QUERYSTRING_CTRLID As String = "ctrlid"
    Public Const QUERYSTRING_FIELDNAME As String = "fn"
    ''' <summary>
    ''' Differs from the previous key only by its trailing digit, so both can sit side by side in
    ''' one query string without colliding; the two search-result keys below follow the same
    ''' pattern.
    ''' </summary>
    Public Const QUERYSTRING_FIELDNAME1 As String = "fn1"
    Public Const QUERYSTRING_SEARCHVALUE As String = "sv"
    Public Const QUERYSTRING_SEARCHRESULT As String = "sr"
    Public Const QUERYSTRING_SEARCHRESULT2 As String = "sr2"
    ''' <summary>
    ''' The constant name and its value do not match: code using QUERYSTRING_ISOK gets the key text
    ''' "status", so searching for the literal will not turn up this name.
    ''' </summary>
    Public Const QUERYSTRING_ISOK As String = "status"

    ''' <summary>
    ''' These two entries use whole lowercase words as values, unlike the short letters-plus-digit
    ''' codes that follow; either style works as long as every value stays distinct from all others
    ''' in the class.
    ''' </summary>
    Public Const BROWSETYPE_RESEPRDBYNOBUKTI As String = "reseprdbynobukti"
    Public Const BROWSETYPE_RESEPRJ As String = "reseprj"
    Public Const BROWSETYPE_APPOINTMENT As String = "at1"
    Public Const BROWSETYPE_PENJAMINBAYAR As String = "pb1"
    Public Const BROWSETYPE_HUBUNGANPB As String = "hpb1"
    Public Const BROWSETYPE_HUBUNGANPJ As String = "hpj1"
    Public Const BROWSETYPE_JENISKUNJUNGAN As String = "jk1"
    Public Const BROWSETYPE_TIPECHARGE As String = "tc1"
    Public Const BROWSETYPE_REGISTRASI As String = "ri1"
    Public Const BROWSETYPE_REGISTRASIHARIAN As String = "ri2"
    Public Const BROWSETYPE_MEDIS As String = "ms1"
    Public Const BROWSETYPE_DOKTER As String = "dr1"
    Public Const BROWSETYPE_TARIFKONSUL As String = "tk1"
    Public Const BROWSETYPE_MEMBER As String = "mr1"
    Public Const BROWSETYPE_MEMBERID As String = "mr2"
    Public Const BROWSETYPE_INSTANSI As String = "ii1"
    ''' <summary>
    ''' Here the ID variant takes the 1 suffix and the plain one takes 2, as with the bank and SMF
    ''' pairs below, while the member pair above uses the opposite order; the digit alone does not
    ''' tell which variant a code is.
    ''' </summary>
    Public Const BROWSETYPE_KODEPOS As String = "kp2"
    Public Const BROWSETYPE_KODEPOSID As String = "kp1"
    Public Const BROWSETYPE_PENDIDIKANTERAKHIR As String = "pt1"
    Public Const BROWSETYPE_JENISMEDIS As String = "jm1"
    Public Const BROWSETYPE_AGAMA As String = "aa1"
    Public Const BROWSETYPE_BANKID As String = "bk1"
    Public Const BROWSETYPE_BANK As String = "bk2"
    Public Const BROWSETYPE_DIAGNOSA As String = "da1"
    Public Const BROWSETYPE_JENISDOKTER As String = "jd1"
    Public Const BROWSETYPE_SMF As String = "sf2"
    Public Const BROWSETYPE_SMFID As String = "sf1"
    Public Const BROWSETYPE_SEKS As String = "ss1"
    Public Const BROWSETYPE_DTD As String = "dd1"
    Public Const BROWSETYPE_POLIKLINIK As String = "pk1"
    Public Const BROWSETYPE_JENISPOLIKLINIK As String = "jp1"
    Public Const BROWSETYPE_LANTAI As String = "li1"
    Public Const BROWSETYPE_JENISINSTANSI As String = "ji1"
    Public Const BROWSETYPE_ACCOUNTOFFICER As String = "ao1"
    Public Const BROWSETYPE_TIPEMEMBER As String = "tm1"
    Public Const BROWSETYPE_PAKETMEMBER As String = "pm1"
    Public Const BROWSETYPE_NORM As String = "nm1"
    Public Const BROWSETYPE_PASIEN As String = "pn1"
    Public Const BROWSETYPE_KEWARGANEGARAAN As String = "wn1"
    Public Const BROWSETYPE_PEKERJAAN As String = "ka1"
    Public Const BROWSETYPE_PROPINSI As String = "pi1"
    Public Const BROWSETYPE_STATUSKAWIN As String = "sk1"
    Public Const BROWSETYPE_GROUPTARIF As String = "gt1"
    ''' <summary>
    ''' Shares its letters with PENDIDIKANTERAKHIR ("pt1") and differs only by digit, just as PASIEN
    ''' and PEMBAYARAN share "pn"; the letters alone do not identify an entry, so the full value has
    ''' to be matched.
    ''' </summary>
    Public Const BROWSETYPE_PAKETTARIF As String = "pt2"
    Public Const BROWSETYPE_HEADERTRANSAKSI As String = "ht1"
    Public Const BROWSETYPE_PELAYANAN As String = "ln1"
    Public Const BROWSETYPE_SISATAGIHAN As String = "st1"
    Public Const BROWSETYPE_STDFIELDHD As String = "stf1"
    Public Const BROWSETYPE_PEMBAYARAN As String = "pn2"
    Public Const BROWSETYPE_USERACCOUNTS As String = "uc1"
    Public Const BROWSETYPE_MODULE As String = "ml1"
    Public Const BROWSETYPE_MTXLAYANPOLI As String = "lp1"
    Public Const BROWSETYPE_PAKETCOVERAGE As String = "pc1"
    Public Const BROWSETYPE_MTXCOVERAGE As String = "cv1"
    Public Const BROWSETYPE_PROSESPIUTANGI As String = "pp1"
    Public Const BROWSETYPE_PROSESPIUTANGP As String = "pp2"
    Public Const BROWSETYPE_TRANSID As String = "std1"


    ''' <summary>
    ''' A second group of codes starts here. Most of its values begin with f, but not all (this
    ''' entry, ATURAN, the therapy entries and the registration entries below do not), so the first
    ''' letter does not mark which group a code belongs to.
    ''' </summary>
    Public Const BROWSETYPE_PRODUSEN As String = "produsen"
    Public Const BROWSETYPE_KONTRAKPRODUSEN As String = "kontrakprodusen"
    Public Const BROWSETYPE_ITEMPERSUBSTITUSI As String = "fisb"
    Public Const BROWSETYPE_STATUSLOKASI As String = "fsl1"
    Public Const BROWSETYPE_GUDANG As String = "fgd1"
    Public Const BROWSETYPE_GUDANGALL As String = "fgd2"
    Public Const BROWSETYPE_ITEM As String = "fim1"
    Public Const BROWSETYPE_ITEMALL As String = "fim2"
    Public Const BROWSETYPE_ITEMEMBALACE As String = "fim3"
    Public Const BROWSETYPE_LINEITEM As String = "flim1"
    Public Const BROWSETYPE_PEMESANAN As String = "fpm1"
    Public Const BROWSETYPE_SUPPLIER As String = "fsp1"
    Public Const BROWSETYPE_SUPPLIERSOME As String = "fsp2"
    Public Const BROWSETYPE_SUPPLIERSP As String = "fsp3"
    Public Const BROWSETYPE_SUPPLIERALL As String = "fsp4"
    Public Const BROWSETYPE_SUPPLIERPBF As String = "fsp5"
    Public Const BROWSETYPE_SUPPLIERPROD As String = "fsp6"
    Public Const BROWSETYPE_SUPPLIERCNOTE As String = "fsp7"
    Public Const BROWSETYPE_SUPPLIERRETURPEMB As String = "fsp8"
    Public Const BROWSETYPE_SATUAN As String = "fsn1"
    Public Const BROWSETYPE_PESANAN As String = "fpe1"
    Public Const BROWSETYPE_MARKUP As String = "fmkup"
    Public Const BROWSETYPE_PENERIMAAN As String = "ftrm1"
    Public Const BROWSETYPE_COUNTERPESANAN As String = "fctr1"
    Public Const BROWSETYPE_RESEP As String = "frsp1"
    Public Const BROWSETYPE_DISTRIBUSI As String = "fdistr"
    Public Const BROWSETYPE_DISTRIBUSIPURCHASING As String = "fdistr1"
    Public Const BROWSETYPE_RETURPEMB As String = "fretpemb"
    Public Const BROWSETYPE_COUNTERTERIMA As String = "fcnttrm"
    Public Const BROWSETYPE_PENERIMAANPOSTING As String = "ftrm2"
    Public Const BROWSETYPE_STOCKOPNAME As String = "fstop1"
    ''' <summary>
    ''' Sits beside the fstop1 entry as a separate constant with its own code rather than replacing
    ''' it, so code referring to either name keeps its own value.
    ''' </summary>
    Public Const BROWSETYPE_STOCKOPNAME_NEW As String = "fstop2"
    Public Const BROWSETYPE_PENYESUAIAN As String = "fpny1"
    Public Const BROWSETYPE_NOTACREDIT As String = "fnc1"
    Public Const BROWSETYPE_PRODUKSI As String = "fprod"
    Public Const BROWSETYPE_VOUCHERFAKTUR As String = "fvfak1"
    Public Const BROWSETYPE_ITEMPERGUDANGLOKASI As String = "figl1"
    Public Const BROWSETYPE_PEMBELIANCASH As String = "fpc1"
    Public Const BROWSETYPE_RETURRESEP As String = "frr1"
    Public Const BROWSETYPE_PEMBAYARANHUTANG As String = "fph1"
    Public Const BROWSETYPE_RETURPEMBBYSUP As String = "frps1"
    ''' <summary>
    ''' Its value is the previous entry's value with text appended, as "fdistr1" extends "fdistr"
    ''' and "reseprdbynobukti" extends "reseprd"; a match on a value's beginning would confuse such
    ''' pairs, whereas whole-string equality keeps them apart.
    ''' </summary>
    Public Const BROWSETYPE_RETURPEMBBYSUP_FORCN As String = "frps1forcn"
    Public Const BROWSETYPE_FORMULA As String = "ffor1"
    Public Const BROWSETYPE_EMBALACE As String = "fem1"
    Public Const BROWSETYPE_RESEPBEBAS As String = "frb1"
    Public Const BROWSETYPE_PEMAKAIAN As String = "fpk1"
    Public Const BROWSETYPE_PENJALANRS As String = "fpk2"
    Public Const BROWSETYPE_PEMBAYARANPENJALANRS As String = "fpk3"
    Public Const BROWSETYPE_PENJALANRSPERCUSTOMER As String = "fpk4"
    Public Const BROWSETYPE_GANTIRETUR As String = "fgr1"
    Public Const BROWSETYPE_ITEMRETURBYNORETUR As String = "firn1"
    Public Const BROWSETYPE_MARKUPKELAS As String = "fmk1"
    Public Const BROWSETYPE_MARKUPRUANG As String = "fmr1"
    Public Const BROWSETYPE_RESEPRI As String = "frri1"
    Public Const BROWSETYPE_RESEPFM As String = "frfm1"
    Public Const BROWSETYPE_RESEPODC As String = "frodc1"
    Public Const BROWSETYPE_RETURRESEPRI As String = "frrri1"
    Public Const BROWSETYPE_RETURRESEPODC As String = "frrodc1"
    Public Const BROWSETYPE_RESEPRI2 As String = "frri2"
    Public Const BROWSETYPE_TRKONSINYASI As String = "ftrkn1"
    ''' <summary>
    ''' Its value shares letters with VOUCHERFAKTUR ("fvfak1") rather than with the consignment
    ''' entries around it, so codes with similar letters need not belong to related names.
    ''' </summary>
    Public Const BROWSETYPE_TFKONSINYASI As String = "fvfak2"
    Public Const BROWSETYPE_KEMBALIKONSINYASI As String = "fkkon1"
    Public Const BROWSETYPE_RESEPBEBASUNPOST As String = "frb2"
    Public Const BROWSETYPE_BAYARBEBAS As String = "fbb1"
    Public Const BROWSETYPE_RETURBEBAS As String = "fretb1"
    Public Const BROWSETYPE_PENERIMAANUPDATE As String = "ftrm3"
    Public Const BROWSETYPE_RESEPBEBASRETUR As String = "frb3"
    Public Const BROWSETYPE_RESEPBEBASPOST As String = "frb4"
    Public Const BROWSETYPE_ATURAN As String = "atur"
    Public Const BROWSETYPE_PERMINTAANPERGUDANG As String = "fmtg1"
    Public Const BROWSETYPE_ITEMPERGUDANGLOKASIEXPIRED As String = "figl2"
    Public Const BROWSETYPE_THERAPI As String = "therapi"
    Public Const BROWSETYPE_THERAPIDETAIL As String = "therapidet"
    Public Const BROWSETYPE_KELOMPOKTHERAPI As String = "keltherapi"
    Public Const BROWSETYPE_ZATAKTIF As String = "fza"
    Public Const BROWSETYPE_DRUGINT As String = "drgint"
    Public Const BROWSETYPE_SIDEEFF As String = "sdeff"
    Public Const BROWSETYPE_MEASURE As String = "msr"
    Public Const BROWSETYPE_INDIKASI As String = "indikasi"
    Public Const BROWSETYPE_CUSTOMER As String = "fcustomer"
    Public Const BROWSETYPE_PERMINTAAN_PEMBELIAAN As String = "fpr"
    Public Const BROWSETYPE_SUPPLIERMATRIKITEM As String = "fsmst"
    Public Const BROWSETYPE_RETURPENJC As String = "fretpenjc"
    Public Const BROWSETYPE_CUSTOMERRETURPENJC As String = "fcustrpembc"
    Public Const BROWSETYPE_PENJCPOSTING As String = "fpenjcpost"
    Public Const BROWSETYPE_COUNTERPENJC As String = "fcntpenjc"
    Public Const BROWSETYPE_REGISTRASIRI As String = "rri1"
    Public Const BROWSETYPE_BAYARBEBAS2 As String = "byrbebas"
    Public Const BROWSETYPE_RESEPBAYARBEBAS As String = "rspbyrbebas"
    Public Const BROWSETYPE_REGISTRASIRAWATINAP As String = "regri"
    Public Const BROWSETYPE_REGISTRASIRAWATJALAN As String = "regrj"
    Public Const BROWSETYPE_REGISTRASIRAWATDARURAT As String = "regrd"
    Public Const BROWSETYPE_RESEPRD As String = "reseprd"
    Public Const BROWSETYPE_RETURRESEPRD As String = "returrd"
    Public Const BROWSETYPE_MINTABARANG As String = "mintabarang"
    Public Const BROWSETYPE_ITEMPERLINE As String = "itemperline"
    Public Const BROWSETYPE_RESEPRIFM As String = "reseprifm"
    ''' <summary>
    ''' Along with REKAMMEDIS, one of only two browse-type values with an underscore inside, so any
    ''' text split on underscores would break these two values apart.
    ''' </summary>
    Public Const BROWSETYPE_PEGAWAI As String = "pg_pg1"
    Public Const BROWSETYPE_UNITBAGIAN As String = "unitbagian"
    Public Const BROWSETYPE_GROUPITEM As String = "groupitem"
    Public Const BROWSETYPE_ITEMKOREKSIPERNOBUKTIPAGE As String = "fikor1"
    Public Const BROWSETYPE_RESEPRIPERTANGGAL As String = "resepritgl"
    Public Const BROWSETYPE_RESEPRIPERRESEP As String = "reseprirsp"
    Public Const BROWSETYPE_RESEPRIALL As String = "resepriall"
    Public Const BROWSETYPE_RESEPRIFMALL As String = "reseprifmall"
    Public Const BROWSETYPE_REKAMMEDIS As String = "ri_rm1"
    ''' <summary>
    ''' With the next entry, the only browse-type values containing uppercase letters; under Visual
    ''' Basic's default Option Compare Binary, the = operator matches them only with this exact
    ''' casing.
    ''' </summary>
    Public Const BROWSETYPE_RETURPEMBELIANCASH As String = "returPembCash"
    Public Const BROWSETYPE_SUPPLIERRPEMBCASH As String = "supplierRPembCash"
    Public Const BROWSETYPE_PEMBELIANCASHPOSTING As String = "belicashpost"
    Public Const BROWSETYPE_ANGGOTAINST As String = "anginst"
End Class

''' <summary>
''' Separate NotInheritable holder for a single constant that lives outside the browse-type list.
''' </summary>
Public NotInheritable Class App
    ''' <summary>
    ''' The value ends in an underscore, so joining it in front of another string gives, for
    ''' example, "FM_" &amp; "x" = "FM_x"; as a Const it is copied into each referencing assembly at
    ''' compile time.
    ''' </summary>
    Public Const App_Pharmacy As String = "FM_"
End Class
End Namespace
