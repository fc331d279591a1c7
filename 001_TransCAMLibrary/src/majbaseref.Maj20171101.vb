' Creates or updates prestation reference rows and their per-specialty prices and act-entry rows,
' in two fixed batches (one effective 01/11/2017, one 01/01/2018). The helpers take a specialty
' string, turn it into items with getListeSpecialites, and call the single-specialty routine
' majbase_majprixprest, majbase_majsaisieactes or majbase_majprestaass once per item with the same
' arguments. Each batch handles a prestation code as a block: for existing codes,
' nettoyerPrixprestation is called before new prices are written; new codes get majprestation,
' majprestaqual and majprestadiv first, then prices, then associations. Option Compare Text makes
' the string comparisons here case-insensitive.
Option Compare Text

Partial Module majbaseref
    ''' <summary>
    ''' Every specialty returned by getListeSpecialites gets the same prices, zone, convention and
    ''' validity dates. Each item must convert to an Int32, or Convert.ToInt32 throws and the items
    ''' after it are not written.
    ''' </summary>
    Public Sub majbase_majprixprestListeSpecialites(prestation As String, sup As Boolean, specialites As String, _
                                           zonetarif As Integer, prixconv As Double, _
                                           prixauto As Double, convention As Integer, _
                                           majornuit As Double, majordjf As Double, _
                                           debutvalid As Date, finvalid As Date)
        Dim salistespecialites As List(Of String)
        salistespecialites = getListeSpecialites(specialites)
        For rech = 0 To salistespecialites.Count - 1
            majbase_majprixprest(prestation, sup, Convert.ToInt32(salistespecialites.Item(rech)), zonetarif, prixconv, prixauto, convention, majornuit, majordjf, debutvalid, finvalid)
        Next
    End Sub
    ''' <summary>
    ''' Passes debutvalid and justePrix through unchanged. When debutvalid is omitted, it holds
    ''' Nothing, which for a VB Date is Date.MinValue.
    ''' </summary>
    Public Sub majbase_majSaisieActesListeSpecialites(acte As String, sup As Boolean, acte_saisi As String, _
                specialites As String, acte_equiv As String, prix_acte As Double, _
                coef_autorise As Boolean, Optional debutvalid As Date = Nothing, Optional justePrix As Boolean = True)
        Dim salistespecialites As List(Of String)
        salistespecialites = getListeSpecialites(specialites)
        For rech = 0 To salistespecialites.Count - 1
            majbase_majsaisieactes(acte, sup, acte_saisi, Convert.ToInt32(salistespecialites.Item(rech)), acte_equiv, prix_acte, coef_autorise, debutvalid, justePrix)
        Next
    End Sub

    ''' <summary>
    ''' Writes one act-entry row and one price row per specialty. The prestation code is used as the
    ''' act, the entered act and the equivalent act, and prix_acte is used both as the entry price
    ''' and as the convention price. prixauto is always 0 and justePrix keeps its default.
    ''' </summary>
    Public Sub majbase_majPrixActeListeSpecialites(prestation As String, sup As Boolean, specialites As String, _
                                       zonetarif As Integer, prix_acte As Double, coef_autorise As Boolean, convention As Integer, _
                                       majornuit As Double, majordjf As Double, _
                                       debutvalid As Date, finvalid As Date)
        Dim salistespecialites As List(Of String)
        Dim SpecialiteUnique As Boolean = False
        ' The string "0" is the only value treated as "all specialties". It is compared exactly,
        ' so " 0" or "00" falls through to the normal path.
        If specialites = "0" Then
            SpecialiteUnique = True
            specialites = "1-80"
        End If
        salistespecialites = getListeSpecialites(specialites)
        For rech = 0 To salistespecialites.Count - 1
            ' The act-entry row is always written per real specialty, including when the input was
            ' "0".
            majbase_majsaisieactes(prestation, sup, prestation, Convert.ToInt32(salistespecialites.Item(rech)), prestation, prix_acte, coef_autorise, debutvalid)
            ' With "0", the price row is keyed on specialty 0 rather than on each item. The same
            ' specialty-0 row is therefore written once per item of the "1-80" list, all with
            ' identical values. For example, MAF writes act-entry rows for each specialty in
            ' "1-80" but only a specialty-0 price at 20.
            If SpecialiteUnique Then
                majbase_majprixprest(prestation, sup, 0, zonetarif, prix_acte, 0, convention, majornuit, majordjf, debutvalid, finvalid)
            Else
                majbase_majprixprest(prestation, sup, Convert.ToInt32(salistespecialites.Item(rech)), zonetarif, prix_acte, 0, convention, majornuit, majordjf, debutvalid, finvalid)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Splits on commas and keeps each piece as it is, so "C, CNP" gives "C" and " CNP" with its
    ''' leading space. An empty string gives a list with one empty item.
    ''' </summary>
    Public Function getListeAssocies(specialites As String) As List(Of String)
        Dim salistespecialites As String()
        Dim salistrech As List(Of String)
        salistrech = New List(Of String)
        salistespecialites = specialites.Split(",")
        For rech = 0 To salistespecialites.Count - 1
            salistrech.Add(salistespecialites(rech))
        Next
        Return salistrech
    End Function
    ''' <summary>
    ''' prestaSecondaire is the code being linked, and prestaSupport is a comma list of codes it
    ''' attaches to. Support codes are split without trimming.
    ''' </summary>
    Public Sub majbase_majprestaassListe(prestaSecondaire As String, sup As Boolean, prestaSupport As String, specialites As String)
        Dim salistePrestaAss As String()
        Dim salistespecialites As List(Of String)
        salistePrestaAss = prestaSupport.Split(",")
        salistespecialites = getListeSpecialites(specialites)
        ' Every specialty is paired with every support code, so N specialties and M codes give N×M
        ' calls. The specialty stays a string here and is not converted to Int32.
        For rech = 0 To salistespecialites.Count - 1
            For rechass = 0 To salistePrestaAss.Count - 1
                majbase_majprestaass(prestaSecondaire, sup, salistePrestaAss(rechass), salistespecialites.Item(rech))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Each block increments nbactes once, whatever number of price or association calls it makes.
    ''' This batch therefore reports 13.
    ''' </summary>
    Public Sub majbase_maj20171101()

        Dim nbactes As Integer = 0

        ' **********************************
        ' Consultation obligatoire post natale
        nettoyerPrixprestation("COE", CDate("01/11/2017"))

        ' COE is the only existing code in this batch with non-zero majornuit (35) and majordjf
        ' (19.06). The others pass 0 for both.
        majbase_majPrixActeListeSpecialites("COE", False, "1,12,22,23", 0, 46, True, 9, 35, 19.06, CDate("01/11/2017"), CDate("31/12/3999"))
        nbactes = nbactes + 1
        ' **********************************
        ' TENUE CABINET
        nettoyerPrixprestation("MAF", CDate("01/11/2017"))

        ' Uses the "0" all-specialties path, so the price is stored once under specialty 0 at 20.
        majbase_majPrixActeListeSpecialites("MAF", False, "0", 0, 20, True, 9, 0, 0, CDate("01/11/2017"), CDate("31/12/3999"))
        nbactes = nbactes + 1
        ' **********************************
        nettoyerPrixprestation("MCE", CDate("01/11/2017"))

        majbase_majPrixActeListeSpecialites("MCE", False, "42", 0, 16, True, 9, 0, 0, CDate("01/11/2017"), CDate("31/12/3999"))
        nbactes = nbactes + 1
        ' **********************************

        nettoyerPrixprestation("MPF", CDate("01/11/2017"))

        majbase_majPrixActeListeSpecialites("MPF", False, "17,32,33,75", 0, 20, True, 9, 0, 0, CDate("01/11/2017"), CDate("31/12/3999"))
        nbactes = nbactes + 1
        ' **********************************
        ' Majoration technique particuliere	
        nettoyerPrixprestation("MTA", CDate("01/11/2017"))

        majbase_majPrixActeListeSpecialites("MTA", False, "31", 0, 23, True, 9, 0, 0, CDate("01/11/2017"), CDate("31/12/3999"))
        nbactes = nbactes + 1
        ' **********************************

        ' visite à domicile
        nettoyerPrixprestation("VL", CDate("01/11/2017"))

        majbase_majPrixActeListeSpecialites("VL", False, "0", 0, 60, True, 9, 0, 0, CDate("01/11/2017"), CDate("31/12/3999"))
        nbactes = nbactes + 1
        ' ****************************************************

        majbase_majprestation("CCP", False, "Consultation de Contraception et Prévention", "", False, "A", "NGAP", "", "", False)
        ' The qualifier row is written before any price, in the same order used for every new code
        ' below.
        majbase_majprestaqual("CCP", False, True, True, True, True, True, True, True, False, True, False, True, True, True, True, False, False, False, "", "15", "", "18")
        majbase_majprestadiv("CCP", False, "O", "N", "N", "N", "O", -1, -1, "N", "N", 100, 100, 100, 100, False, False)
        majbase_majPrixActeListeSpecialites("CCP", False, "1,7,12,22,23,70,79", 0, 46, True, 9, 0, 0, CDate("01/11/2017"), CDate("31/12/3999"))
        nbactes = nbactes + 1

        '     *************************
        '     Téléexpertise de dossier partagé avec le médecin traitant
        majbase_majprestation("TDT", False, "Télé expertise Dossier Traitant", "", False, "A", "NGAP", "", "", False)
        majbase_majprestaqual("TDT", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        majbase_majprestadiv("TDT", False, "O", "N", "N", "N", "N", -1, -1, "N", "N", 100, 100, 100, 100, False, True)
        ' TDT and TTE start on 29/10/2017, not 01/11/2017 like the rest of the batch. CDate reads
        ' these strings with the current culture's date order.
        majbase_majPrixActeListeSpecialites("TDT", False, "1-18,20,22,23,31-35,37,38,41-49,69-80", 0, 15, True, 9, 0, 0, CDate("29/10/2017"), CDate("31/12/3999"))
        nbactes = nbactes + 1

        '     *************************
        '     Téléconsultation avec le médecin traitant
        majbase_majprestation("TTE", False, "Téléconsultation médecin Traitant avec EHPAD", "", False, "A", "NGAP", "", "", False)
        majbase_majprestaqual("TTE", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        majbase_majprestadiv("TTE", False, "O", "N", "N", "N", "N", -1, -1, "N", "O", 100, 100, 100, 100, False, True)
        ' TTE is priced in two calls over separate specialty lists: 25 with majornuit and majordjf
        ' set, and 41.7 for 17, 32, 33 and 75 with both majorations at 0. Both calls share the
        ' same dates and count as one block.
        majbase_majPrixActeListeSpecialites("TTE", False, "1-16,18,20,22,23,31,34,35,37,38,41-49,69-74,76-80", 0, 25, True, 9, 35, 19.06, CDate("29/10/2017"), CDate("31/12/3999"))
        majbase_majPrixActeListeSpecialites("TTE", False, "17,32,33,75", 0, 41.7, True, 9, 0, 0, CDate("29/10/2017"), CDate("31/12/3999"))
        ' In these direct calls, the first argument is the linked code and TTE is the support
        ' code. This matches majbase_majprestaassListe, where the list supplies the support codes.
        ' The integer 0 is passed where a specialty string is expected.
        majbase_majprestaass("CRD", False, "TTE", 0)
        majbase_majprestaass("CRM", False, "TTE", 0)
        majbase_majprestaass("CRN", False, "TTE", 0)
        majbase_majprestaass("CRS", False, "TTE", 0)
        majbase_majprestaass("MM", False, "TTE", 0)
        nbactes = nbactes + 1

        ' Consultation d'un enfant de moins de 6 ans nécessitant examen et traitement
        majbase_majprestation("CCE", False, "Consultation Complexe Enfant", "", False, "A", "NGAP", "", "", False)
        majbase_majprestaqual("CCE", False, True, True, True, True, True, True, True, False, True, False, True, True, True, True, False, False, False, "", "", "", "")
        majbase_majprestadiv("CCE", False, "O", "O", "O", "N", "N", -1, -1, "O", "N", 70, 70, 70, 85, False, True)
        majbase_majPrixActeListeSpecialites("CCE", False, "12", 0, 60, True, 9, 0, 0, CDate("01/11/2017"), CDate("31/12/3999"))
        majbase_majprestaass("MD", False, "CCE", 0)
        nbactes = nbactes + 1

        majbase_majprestation("MTX", False, "Majoration pour Consultation très Complexe", "", False, "S", "NGAP", "", "", False)
        majbase_majprestaqual("MTX", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        majbase_majprestadiv("MTX", False, "O", "O", "O", "N", "N", -1, -1, "N", "N", 70, 70, 70, 85, False, True)
        ' This specialty list contains spaces, including inside ranges such as "31 - 35". How the
        ' items come out depends on getListeSpecialites, and each item must still convert to an
        ' Int32 in majbase_majsaisieactes' caller.
        majbase_majPrixActeListeSpecialites("MTX", False, "1-18, 20, 22, 23, 31 - 35, 37, 38, 41 - 49, 69 - 80", 0, 30, True, 9, 0, 0, CDate("01/11/2017"), CDate("31/12/3999"))
        ' Links MTX to each of the ten support codes. Every code after the first keeps a leading
        ' space from the split.
        majbase_majprestaassListe("MTX", False, "C, CNP, CS, G, GS, V, VG, VGS, VNP, VS", 0)
        nbactes = nbactes + 1

        ' Consultation très complexe enfant 
        majbase_majprestation("CCX", False, "Consultation très Complexe Enfants", "", False, "A", "NGAP", "", "", False)
        majbase_majprestaqual("CCX", False, True, True, True, True, True, True, True, False, True, False, True, True, True, True, False, False, False, "", "", "", "13")
        majbase_majprestadiv("CCX", False, "O", "O", "N", "N", "N", -1, -1, "O", "N", 70, 70, 70, 85, False, True)
        majbase_majPrixActeListeSpecialites("CCX", False, "1-18, 20, 22, 23, 31 - 35, 37, 38, 41 - 49, 69 - 80", 0, 46, True, 9, 0, 0, CDate("01/11/2017"), CDate("31/12/3999"))
        majbase_majprestaass("MD", False, "CCX", 0)
        nbactes = nbactes + 1

        majbase_majprestation("MCX", False, "Majoration pour Consultation Complexe", "", False, "S", "NGAP", "", "", False)
        majbase_majprestaqual("MCX", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        majbase_majprestadiv("MCX", False, "O", "O", "O", "N", "N", -1, -1, "N", "N", 70, 70, 70, 85, False, True)
        majbase_majPrixActeListeSpecialites("MCX", False, "1-18, 20, 22, 23, 31 - 35, 37, 38, 41 - 49, 69 - 80", 0, 16, True, 9, 0, 0, CDate("01/11/2017"), CDate("31/12/3999"))
        majbase_majprestaassListe("MCX", False, "C, CNP, CS, G, GS, V, VG, VGS, VNP, VS", 0)
        nbactes = nbactes + 1


        ' The count shown is the number of code blocks processed, not the number of rows written.
        MsgBox("Mise à jour terminée" & vbNewLine & _
               "Nombre d'actes traités : " & nbactes)

    End Sub
    ''' <summary>
    ''' Uses the same per-block pattern as the 2017 batch, but without nettoyerPrixprestation. All
    ''' three codes start on 01/01/2018 and are priced under the same convention value of 9.
    ''' </summary>
    Public Sub majbase_maj20180101()

        Dim nbactes As Integer = 0

        ' majoration médecin correspondant dans l'urgence
        majbase_majprestation("MCU", False, "Majoration correspondant urgence", "", False, "S", "NGAP", "", "", False)
        majbase_majprestaqual("MCU", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        majbase_majprestadiv("MCU", False, "O", "O", "O", "N", "N", -1, -1, "N", "N", 70, 70, 70, 85, False, True)
        ' This list leaves out 17, 32, 33 and 75, while MRT and MUT below use the full list that
        ' includes them.
        majbase_majPrixActeListeSpecialites("MCU", False, "1-16,18,20,22,23,31,34,35,37,38,41-49,69-74,76-80", 0, 15, True, 9, 0, 0, CDate("01/01/2018"), CDate("31/12/3999"))
        ' The support codes are given in two calls, and the second adds CCE and CCX. The result is
        ' the same as one call with the lists joined.
        majbase_majprestaassListe("MCU", False, "APC,APU,APV,APY,AVY,C,CDE,CS,CSC,G,GS,V,VG,VGS,VL,VS", 0)
        majbase_majprestaassListe("MCU", False, "CCE,CCX", 0)
        nbactes = nbactes + 1

        ' Majoration médecins effecteurs régulation 
        majbase_majprestation("MRT", False, "Majoration médecin traitant régulation", "", False, "S", "NGAP", "", "", False)
        majbase_majprestaqual("MRT", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        majbase_majprestadiv("MRT", False, "O", "O", "O", "N", "N", -1, -1, "N", "N", 70, 70, 70, 85, False, True)
        majbase_majPrixActeListeSpecialites("MRT", False, "1-18,20,22,23,31-35,37,38,41-49,69-80", 0, 15, True, 9, 0, 0, CDate("01/01/2018"), CDate("31/12/3999"))
        majbase_majprestaassListe("MRT", False, "C,CNP,CS,G,GS,V,VG,VGS,VNP,VS", 0)
        nbactes = nbactes + 1

        '	Majoration médecin traitant dans l'urgence
        majbase_majprestation("MUT", False, "Majoration d’urgence du médecin traitant", "", False, "S", "NGAP", "", "", False)
        majbase_majprestaqual("MUT", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        majbase_majprestadiv("MUT", False, "O", "O", "O", "N", "N", -1, -1, "N", "N", 70, 70, 70, 85, False, True)
        majbase_majPrixActeListeSpecialites("MUT", False, "1-18,20,22,23,31-35,37,38,41-49,69-80", 0, 5, True, 9, 0, 0, CDate("01/01/2018"), CDate("31/12/3999"))
        majbase_majprestaassListe("MUT", False, "C,CDE,CNP,CS,CSC,G,GS,V,VG,VGS,VL,VNP,VS", 0)
        majbase_majprestaassListe("MUT", False, "CCE,CCX", 0)
        nbactes = nbactes + 1

        ' Reports 3, one for each of MCU, MRT and MUT.
        MsgBox("Mise à jour terminée" & vbNewLine & _
               "Nombre d'actes traités : " & nbactes)
    End Sub

End Module
