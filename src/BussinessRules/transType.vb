Imports System.Data.SqlClient
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.SystemFrameWork.Component


Namespace BussinessRules
''' <summary>
''' Every member carries an explicit code, so reordering members leaves the values unchanged. The
''' code is the transaction code of the stock history and of the location status (e.g. 1027 for an
''' inpatient return), so a new kind needs an unused code; the names at the end are other names
''' the pages use for kinds above and carry the same code.
''' </summary>
Public Enum transType
    penerimaanBarang = 1001
    purchaseOrder = 1002
    pembelianCash = 1003
    returPembCash = 1038
    penjualanResepRJ = 1004
    distribusi = 1005
    insialisasiStock = 1007
    adjustment = 1008
    stockopname = 1110
    stockopnameCL = 1010
    returpembelian = 1011
    penjualanbebas = 1012
    returresep = 1013
    pemakaianbarang = 1014
    produksi = 1015
    pemakaianBarangRJ = 1017
    unpostingResep = 1018
    distribusipurchasing = 1019
    penggantianBarangRetur = 1021
    penjualanResepRI = 1022
    unpostingResepBebas = 1023
    unpostingResepRI = 1024
    penjualanResepOdc = 1025
    unpostingResepOdc = 1026
    returresepri = 1027
    returresepodc = 1028
    unpostingPemakaianBarangRJ = 1029
    returbebas = 1030
    penjc = 1031
    ''' <summary>
    ''' Declaration order does not follow code order: 1034 is listed before 1032 and 1033.
    ''' </summary>
    unpostingpenjc = 1034
    pemakaianBarangRJ_pm = 1032
    unpostingPemakaianBarangRJ_pm = 1033
    returpenjc = 1035
    penerimaankonsinyasi = 1099
    pengembaliankonsinyasi = 1100
    tukarfakturkonsinyasi = 1101
    unpostingtukarfakturkonsinyasi = 1102
    penjualanResepRd = 1103
    unpostingResepRd = 1104
    returResepRd = 1105

    unpostingReturRD = 1106
    unpostingReturRI = 1107
    unpostingReturRJ = 1108
    unpostingReturBebas = 1109

    txDistribusi = distribusi
    farReturPembelian = returPembCash
    returPemb = returpembelian
    ResepRuangPasien = penjualanResepRI
    PostingResepRI = penjualanResepRI
    BillingResepBebas = penjualanbebas
    postingResepRd = penjualanResepRd

End Enum
End Namespace
