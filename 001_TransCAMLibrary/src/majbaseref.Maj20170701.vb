' Rewrites the pricing reference data for a fixed list of prestation codes, all taking effect from
' 01/07/2017, by calling the module's majbase_* and nettoyerPrixprestation routines with literal
' arguments. Each block covers one code: nettoyerPrixprestation is called with that code and the
' start date, then act-entry rows (majbase_majsaisieactes) and price rows (majbase_majprixprest)
' are written for a list of numeric keys. The three codes DDT, DLT and DHT are also described in
' full first (label, qualification flags, miscellaneous settings and associated codes) before
' their keys are written. getListeSpecialites is a separate helper that expands a comma-separated
' list where "a-b" items stand for integer ranges. Option Compare Text makes string comparisons in
' this module case-insensitive.
Option Compare Text
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Compatibility
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports LordeRia.Assertion
Imports System.ServiceModel.Security
Imports System.Net.Security
Partial Module majbaseref
    ''' <summary>
    ''' Runs the whole update in one pass, with no parameters and no return value, and reports
    ''' through a message box when it ends; every value it writes is hard-coded in the calls below.
    ''' </summary>
    Public Sub majbase_maj20170701()
        ' Counts completed blocks, not individual rows: it starts at 0 and is incremented once per
        ' block, twelve times in all, so the final message always shows 12.
        Dim c As Integer
        'depassement
        Call nettoyerPrixprestation("MCS", "01/07/2017")

        'bilan avec indexation sur Cles
        For Cles As Short = 2 To 18
            ' Every key in each MCS range gets one act-entry row with amount 5 and two price rows
            ' that differ only in the seventh argument (1 then 2); the third argument of
            ' majbase_majprixprest carries the key.
            Call majbase_majsaisieactes("MCS", False, "MCS", Cles, "MCS", 5, True, "01/07/2017")
            ' The last two arguments are the validity bounds; the upper bound 31/12/3999 is the
            ' same on every price call in this routine.
            Call majbase_majprixprest("MCS", False, Cles, 0, 5, 0, 1, 0, 0, "01/07/2017", "31/12/3999")
            Call majbase_majprixprest("MCS", False, Cles, 0, 5, 0, 2, 0, 0, "01/07/2017", "31/12/3999")
        Next
        ' Key 20 is handled on its own because the ranges skip 19 and 21–30; the full MCS key set
        ' is 2–18, 20, 31–37, 41–49 and 70–80.
        Call majbase_majsaisieactes("MCS", False, "MCS", 20, "MCS", 5, True, "01/07/2017")
        Call majbase_majprixprest("MCS", False, 20, 0, 5, 0, 1, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("MCS", False, 20, 0, 5, 0, 2, 0, 0, "01/07/2017", "31/12/3999")
        ' Keys 31 to 37 inclusive, the same three calls as in the first loop.
        For Cles As Short = 31 To 37
            Call majbase_majsaisieactes("MCS", False, "MCS", Cles, "MCS", 5, True, "01/07/2017")
            Call majbase_majprixprest("MCS", False, Cles, 0, 5, 0, 1, 0, 0, "01/07/2017", "31/12/3999")
            Call majbase_majprixprest("MCS", False, Cles, 0, 5, 0, 2, 0, 0, "01/07/2017", "31/12/3999")
        Next
        ' Keys 41 to 49 inclusive.
        For Cles As Short = 41 To 49
            Call majbase_majsaisieactes("MCS", False, "MCS", Cles, "MCS", 5, True, "01/07/2017")
            Call majbase_majprixprest("MCS", False, Cles, 0, 5, 0, 1, 0, 0, "01/07/2017", "31/12/3999")
            Call majbase_majprixprest("MCS", False, Cles, 0, 5, 0, 2, 0, 0, "01/07/2017", "31/12/3999")
        Next
        ' Keys 70 to 80 inclusive, the last MCS range.
        For Cles As Short = 70 To 80
            Call majbase_majsaisieactes("MCS", False, "MCS", Cles, "MCS", 5, True, "01/07/2017")
            Call majbase_majprixprest("MCS", False, Cles, 0, 5, 0, 1, 0, 0, "01/07/2017", "31/12/3999")
            Call majbase_majprixprest("MCS", False, Cles, 0, 5, 0, 2, 0, 0, "01/07/2017", "31/12/3999")
        Next

        ' TNS
        Call majbase_majprixprest("MCS", False, 0, 0, 5, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        ' The MCS price rows for keys 0, 17, 32, 33 and 75 use 9 as the seventh argument instead
        ' of 1 or 2, and no act-entry row is written for them here; key 0 appears in no other MCS
        ' call.
        Call majbase_majprixprest("MCS", False, 17, 0, 5, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("MCS", False, 32, 0, 5, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("MCS", False, 33, 0, 5, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("MCS", False, 75, 0, 5, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        ' End of the MCS block.
        c += 1

        'consultations
        Call nettoyerPrixprestation("CNP", "01/07/2017")
        ' CNP act-entry rows pass False as the seventh argument, unlike the MCS, CSC, MCG, DDT,
        ' DLT, DHT and BDC/BR2/BR4 rows, which pass True; the amount is 39 for keys 10, 17, 32, 33
        ' and 75.
        Call majbase_majsaisieactes("CNP", False, "CNP", 10, "CNP", 39, False, "01/07/2017")
        Call majbase_majsaisieactes("CNP", False, "CNP", 17, "CNP", 39, False, "01/07/2017")
        Call majbase_majsaisieactes("CNP", False, "CNP", 32, "CNP", 39, False, "01/07/2017")
        Call majbase_majsaisieactes("CNP", False, "CNP", 33, "CNP", 39, False, "01/07/2017")
        Call majbase_majsaisieactes("CNP", False, "CNP", 75, "CNP", 39, False, "01/07/2017")
        'TNP
        Call majbase_majprixprest("CNP", False, 10, 0, 39, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        ' Price rows for the same five keys, each with seventh argument 9 and amount 39.
        Call majbase_majprixprest("CNP", False, 17, 0, 39, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("CNP", False, 32, 0, 39, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("CNP", False, 33, 0, 39, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("CNP", False, 75, 0, 39, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        c += 1

        ' VNP repeats the CNP block exactly with its own code: same keys, amount 39 and False
        ' flag.
        Call nettoyerPrixprestation("VNP", "01/07/2017")
        Call majbase_majsaisieactes("VNP", False, "VNP", 10, "VNP", 39, False, "01/07/2017")
        Call majbase_majsaisieactes("VNP", False, "VNP", 17, "VNP", 39, False, "01/07/2017")
        Call majbase_majsaisieactes("VNP", False, "VNP", 32, "VNP", 39, False, "01/07/2017")
        Call majbase_majsaisieactes("VNP", False, "VNP", 33, "VNP", 39, False, "01/07/2017")
        Call majbase_majsaisieactes("VNP", False, "VNP", 75, "VNP", 39, False, "01/07/2017")
        'TNP
        Call majbase_majprixprest("VNP", False, 10, 0, 39, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("VNP", False, 17, 0, 39, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("VNP", False, 32, 0, 39, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("VNP", False, 33, 0, 39, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("VNP", False, 75, 0, 39, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        c += 1


        'Consultation medecin spécialiste
        Call nettoyerPrixprestation("CSC", "01/07/2017")
        ' CSC uses amount 47.73 for keys 3 and 9, and each key gets one act-entry row and one
        ' price row with seventh argument 9.
        Call majbase_majsaisieactes("CSC", False, "CSC", 3, "CSC", 47.73, True, "01/07/2017")
        Call majbase_majsaisieactes("CSC", False, "CSC", 9, "CSC", 47.73, True, "01/07/2017")
        'TNS
        Call majbase_majprixprest("CSC", False, 3, 0, 47.73, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("CSC", False, 9, 0, 47.73, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        c += 1

        'Consultation visite generale
        Call nettoyerPrixprestation("MCG", "01/07/2017")
        ' MCG writes keys 1, 22 and 23 with amount 5, the same amount as MCS.
        Call majbase_majsaisieactes("MCG", False, "MCG", 1, "MCG", 5, True, "01/07/2017")
        Call majbase_majsaisieactes("MCG", False, "MCG", 22, "MCG", 5, True, "01/07/2017")
        Call majbase_majsaisieactes("MCG", False, "MCG", 23, "MCG", 5, True, "01/07/2017")
        'TNS
        Call majbase_majprixprest("MCG", False, 1, 0, 5, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("MCG", False, 22, 0, 5, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("MCG", False, 23, 0, 5, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        c += 1

        'DDT
        Call nettoyerPrixprestation("DDT", "01/07/2017")
        ' For DDT the prestation record itself is written before any rows that refer to the code.
        Call majbase_majprestation("DDT", False, "Dépassement dentaire en Tiers Payant", "", False, "S", "NGAP", "", "", False)
        ' The DDT, DLT and DHT qualification calls at 102, 137 and 174 pass the same boolean
        ' pattern, which is also reapplied to MCG, MCS and MPC further down.
        Call majbase_majprestaqual("DDT", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        ' The DDT and DLT settings are identical and pass 70, 70, 70, 85 with a final True; DHT
        ' differs only in passing 100 in those four places and False at the end.
        Call majbase_majprestadiv("DDT", False, "O", "O", "O", "N", "N", -1, -1, "N", "N", 70, 70, 70, 85, False, True)
        ' DDT keys 18, 19, 36 and 45 get amount 16.17, and the price rows at 128–131 repeat the
        ' same keys and amount.
        Call majbase_majsaisieactes("DDT", False, "DDT", 18, "DDT", 16.17, True, "01/07/2017")
        Call majbase_majsaisieactes("DDT", False, "DDT", 19, "DDT", 16.17, True, "01/07/2017")
        Call majbase_majsaisieactes("DDT", False, "DDT", 36, "DDT", 16.17, True, "01/07/2017")
        Call majbase_majsaisieactes("DDT", False, "DDT", 45, "DDT", 16.17, True, "01/07/2017")
        ' Each call links one code to DDT with 0 as the last argument; the DDT list has twenty
        ' codes in alphabetical order.
        Call majbase_majprestaass("DDT", False, "ATM", 0)
        Call majbase_majprestaass("DDT", False, "AXI", 0)
        Call majbase_majprestaass("DDT", False, "C", 0)
        Call majbase_majprestaass("DDT", False, "CS", 0)
        Call majbase_majprestaass("DDT", False, "D", 0)
        Call majbase_majprestaass("DDT", False, "DC", 0)
        Call majbase_majprestaass("DDT", False, "END", 0)
        Call majbase_majprestaass("DDT", False, "ICO", 0)
        Call majbase_majprestaass("DDT", False, "IMP", 0)
        Call majbase_majprestaass("DDT", False, "INO", 0)
        Call majbase_majprestaass("DDT", False, "ORT", 0)
        Call majbase_majprestaass("DDT", False, "PAM", 0)
        Call majbase_majprestaass("DDT", False, "PAR", 0)
        Call majbase_majprestaass("DDT", False, "PDT", 0)
        Call majbase_majprestaass("DDT", False, "PFC", 0)
        Call majbase_majprestaass("DDT", False, "PFM", 0)
        Call majbase_majprestaass("DDT", False, "RPN", 0)
        Call majbase_majprestaass("DDT", False, "SDE", 0)
        Call majbase_majprestaass("DDT", False, "TDS", 0)
        Call majbase_majprestaass("DDT", False, "TO", 0)
        Call majbase_majprixprest("DDT", False, 18, 0, 16.17, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("DDT", False, 19, 0, 16.17, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("DDT", False, 36, 0, 16.17, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("DDT", False, 45, 0, 16.17, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        c += 1

        'DLT
        Call nettoyerPrixprestation("DLT", "01/07/2017")
        ' DLT follows the same sequence as DDT (record, qualifications, settings, rows, then
        ' associations), but its associations are written after the key rows.
        Call majbase_majprestation("DLT", False, "Dépassement LPP en Tiers Payant", "", False, "S", "NGAP", "", "", False)
        Call majbase_majprestaqual("DLT", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        Call majbase_majprestadiv("DLT", False, "O", "O", "O", "N", "N", -1, -1, "N", "N", 70, 70, 70, 85, False, True)
        ' DLT uses amount 455 for keys 27, 50, 51 and the range 60–68, twelve keys in all.
        Call majbase_majsaisieactes("DLT", False, "DLT", 27, "DLT", 455, True, "01/07/2017")
        Call majbase_majsaisieactes("DLT", False, "DLT", 50, "DLT", 455, True, "01/07/2017")
        Call majbase_majsaisieactes("DLT", False, "DLT", 51, "DLT", 455, True, "01/07/2017")
        Call majbase_majprixprest("DLT", False, 27, 0, 455, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("DLT", False, 50, 0, 455, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Call majbase_majprixprest("DLT", False, 51, 0, 455, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        ' Keys 60 to 68 inclusive, each with one act-entry row and one price row.
        For Cles As Short = 60 To 68
            Call majbase_majsaisieactes("DLT", False, "DLT", Cles, "DLT", 455, True, "01/07/2017")
            Call majbase_majprixprest("DLT", False, Cles, 0, 455, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Next
        ' Twenty codes are linked to DLT, each with 0 as the last argument.
        Call majbase_majprestaass("DLT", False, "AAD", 0)
        Call majbase_majprestaass("DLT", False, "AAR", 0)
        Call majbase_majprestaass("DLT", False, "ARO", 0)
        Call majbase_majprestaass("DLT", False, "COR", 0)
        Call majbase_majprestaass("DLT", False, "DVO", 0)
        Call majbase_majprestaass("DLT", False, "LEN", 0)
        Call majbase_majprestaass("DLT", False, "LUN", 0)
        Call majbase_majprestaass("DLT", False, "MAC", 0)
        Call majbase_majprestaass("DLT", False, "MAD", 0)
        Call majbase_majprestaass("DLT", False, "OPC", 0)
        Call majbase_majprestaass("DLT", False, "OPT", 0)
        Call majbase_majprestaass("DLT", False, "ORP", 0)
        Call majbase_majprestaass("DLT", False, "PA", 0)
        Call majbase_majprestaass("DLT", False, "PAN", 0)
        Call majbase_majprestaass("DLT", False, "PAU", 0)
        Call majbase_majprestaass("DLT", False, "PEX", 0)
        Call majbase_majprestaass("DLT", False, "PII", 0)
        Call majbase_majprestaass("DLT", False, "POC", 0)
        Call majbase_majprestaass("DLT", False, "VER", 0)
        Call majbase_majprestaass("DLT", False, "VEH", 0)
        c += 1

        'DHT
        Call nettoyerPrixprestation("DHT", "01/07/2017")
        ' DHT is described like DDT and DLT, but its amounts are 0 on both act-entry and price
        ' rows.
        Call majbase_majprestation("DHT", False, "Dépassement d'Honoraires en Tiers Payant", "", False, "S", "NGAP", "", "", False)
        Call majbase_majprestaqual("DHT", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        Call majbase_majprestadiv("DHT", False, "O", "O", "O", "N", "N", -1, -1, "N", "N", 100, 100, 100, 100, False, False)
        ' The DHT key ranges 1–18, 20–35, 37–51 and 69–80 leave out 19, 36 and 52–68, so they give
        ' 18 + 16 + 15 + 12 = 61 keys.
        For Cles As Short = 1 To 18
            Call majbase_majsaisieactes("DHT", False, "DHT", Cles, "DHT", 0, True, "01/07/2017")
            Call majbase_majprixprest("DHT", False, Cles, 0, 0, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Next
        For Cles As Short = 20 To 35
            Call majbase_majsaisieactes("DHT", False, "DHT", Cles, "DHT", 0, True, "01/07/2017")
            Call majbase_majprixprest("DHT", False, Cles, 0, 0, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Next
        For Cles As Short = 37 To 51
            Call majbase_majsaisieactes("DHT", False, "DHT", Cles, "DHT", 0, True, "01/07/2017")
            Call majbase_majprixprest("DHT", False, Cles, 0, 0, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Next
        For Cles As Short = 69 To 80
            Call majbase_majsaisieactes("DHT", False, "DHT", Cles, "DHT", 0, True, "01/07/2017")
            Call majbase_majprixprest("DHT", False, Cles, 0, 0, 0, 9, 0, 0, "01/07/2017", "31/12/3999")
        Next
        ' Thirty-nine codes are linked to DHT, among them CSC, CNP and VNP, which are updated
        ' earlier in this routine.
        Call majbase_majprestaass("DHT", False, "ACO", 0)
        Call majbase_majprestaass("DHT", False, "ADA", 0)
        Call majbase_majprestaass("DHT", False, "ADC", 0)
        Call majbase_majprestaass("DHT", False, "ADE", 0)
        Call majbase_majprestaass("DHT", False, "ADI", 0)
        Call majbase_majprestaass("DHT", False, "AIS", 0)
        Call majbase_majprestaass("DHT", False, "AMI", 0)
        Call majbase_majprestaass("DHT", False, "AMC", 0)
        Call majbase_majprestaass("DHT", False, "AMK", 0)
        Call majbase_majprestaass("DHT", False, "AMO", 0)
        Call majbase_majprestaass("DHT", False, "AMP", 0)
        Call majbase_majprestaass("DHT", False, "AMS", 0)
        Call majbase_majprestaass("DHT", False, "AMY", 0)
        Call majbase_majprestaass("DHT", False, "ATM", 0)
        Call majbase_majprestaass("DHT", False, "B", 0)
        Call majbase_majprestaass("DHT", False, "C", 0)
        Call majbase_majprestaass("DHT", False, "CDE", 0)
        Call majbase_majprestaass("DHT", False, "CSC", 0)
        Call majbase_majprestaass("DHT", False, "CNP", 0)
        Call majbase_majprestaass("DHT", False, "CS", 0)
        Call majbase_majprestaass("DHT", False, "G", 0)
        Call majbase_majprestaass("DHT", False, "GS", 0)
        Call majbase_majprestaass("DHT", False, "K", 0)
        Call majbase_majprestaass("DHT", False, "KB", 0)
        Call majbase_majprestaass("DHT", False, "KC", 0)
        Call majbase_majprestaass("DHT", False, "KMB", 0)
        Call majbase_majprestaass("DHT", False, "KMO", 0)
        Call majbase_majprestaass("DHT", False, "PB", 0)
        Call majbase_majprestaass("DHT", False, "SES", 0)
        Call majbase_majprestaass("DHT", False, "SF", 0)
        Call majbase_majprestaass("DHT", False, "SFI", 0)
        Call majbase_majprestaass("DHT", False, "SP", 0)
        Call majbase_majprestaass("DHT", False, "TB", 0)
        Call majbase_majprestaass("DHT", False, "V", 0)
        Call majbase_majprestaass("DHT", False, "VG", 0)
        Call majbase_majprestaass("DHT", False, "VGS", 0)
        Call majbase_majprestaass("DHT", False, "VL", 0)
        Call majbase_majprestaass("DHT", False, "VNP", 0)
        Call majbase_majprestaass("DHT", False, "VS", 0)
        c += 1

        ' The same qualification flags as DDT, DLT and DHT are reapplied to MCG, MCS and MPC; MPC
        ' is not touched anywhere else in this routine.
        Call majbase_majprestaqual("MCG", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        Call majbase_majprestaqual("MCS", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        Call majbase_majprestaqual("MPC", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        c += 1

        'BDC
        Call majbase_majsaisieactes("BDC", False, "BDC", 45, "BDC", 25, True, "01/07/2017")
        ' The BDC, BR2 and BR4 blocks call neither nettoyerPrixprestation nor majbase_majprixprest
        ' and only write act-entry rows for keys 45, 53, 54 and 69.
        Call majbase_majsaisieactes("BDC", False, "BDC", 53, "BDC", 25, True, "01/07/2017")
        Call majbase_majsaisieactes("BDC", False, "BDC", 54, "BDC", 25, True, "01/07/2017")
        Call majbase_majsaisieactes("BDC", False, "BDC", 69, "BDC", 25, True, "01/07/2017")
        c += 1
        ' BR2 uses amount 36 for the same four keys.
        Call majbase_majsaisieactes("BR2", False, "BR2", 45, "BR2", 36, True, "01/07/2017")
        Call majbase_majsaisieactes("BR2", False, "BR2", 53, "BR2", 36, True, "01/07/2017")
        Call majbase_majsaisieactes("BR2", False, "BR2", 54, "BR2", 36, True, "01/07/2017")
        Call majbase_majsaisieactes("BR2", False, "BR2", 69, "BR2", 36, True, "01/07/2017")
        c += 1
        ' BR4 uses amount 47 for the same four keys.
        Call majbase_majsaisieactes("BR4", False, "BR4", 45, "BR4", 47, True, "01/07/2017")
        Call majbase_majsaisieactes("BR4", False, "BR4", 53, "BR4", 47, True, "01/07/2017")
        Call majbase_majsaisieactes("BR4", False, "BR4", 54, "BR4", 47, True, "01/07/2017")
        Call majbase_majsaisieactes("BR4", False, "BR4", 69, "BR4", 47, True, "01/07/2017")
        c += 1
        ' Chr(13) & Chr(10) puts the count on a second line of the message box; c is concatenated
        ' as text.
        MsgBox("Mise à jour terminée" & Chr(13) & Chr(10) & "Nombre d'actes traités : " & c)
    End Sub

    ''' <summary>
    ''' Expands a comma-separated list into individual entries: "1-3,7" gives "1", "2", "3", "7".
    ''' </summary>
    Public Function getListeSpecialites(specialites As String) As List(Of String)
        Dim resultat = New List(Of String)
        ' Only commas separate items, so any spaces around them stay in the pieces; an empty input
        ' yields one empty piece, and the result is then a single empty string.
        Dim t = specialites.Split(","c)
        For i = 0 To t.Count() - 1
            Dim a = t(i).Split("-"c)
            ' An item counts as a range only when it has exactly one dash; "1-2-3" has three parts
            ' and is added unchanged by the Else branch.
            If a.Count() = 2 Then
                ' Both bounds are converted from String to Integer, so a non-numeric bound such as
                ' "a-3" throws a conversion error; when the lower bound is larger, as in "5-2",
                ' the loop runs zero times and the item adds nothing.
                For j As Integer = a(0) To a(1)
                    ' Each integer is converted back to String when added, so range members come
                    ' out without leading zeros: "01-02" gives "1" and "2".
                    resultat.Add(j)
                Next
            Else
                ' Items without a dash are kept as given, including empty ones from ",," or a
                ' trailing comma.
                resultat.Add(t(i))
            End If
        Next
        Return resultat
    End Function

End Module
