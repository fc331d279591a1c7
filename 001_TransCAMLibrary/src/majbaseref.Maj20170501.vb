' Option Compare Text makes String comparisons written in this file case-insensitive. The two
' public subs each load a fixed batch of act codes by calling shared majbase_ routines with
' literal arguments only, so they read no input and return nothing. Inside a block, majprestation
' is called first with the code and its label, and then majprestaqual, majprestadiv,
' majsaisieactes, majprestaass and a price routine are passed the same code. Each sub keeps its
' own local counter t and shows it in a modal MsgBox at the end, so the sub blocks until the user
' closes that box.
Option Compare Text
Partial Module majbaseref
    ''' <summary>
    ''' Runs eleven full blocks (MEG, MEP, NFE, NFP, COE, G, GS, VG, VGS, TCP, TEP) and two
    ''' majprestadiv-only calls (FHV, FMV). Because t is bumped once for each of these, the closing
    ''' message reports 13.
    ''' </summary>
    Public Sub majbase_maj20170501()
        ' i is only the For loop variable in the TCP and TEP blocks, where its highest value is
        ' 80, well inside the Int16 range. t starts at 0 by default in VB.
        Dim i As Int16, t As Integer
        ' MEG block: majprestation comes first, and the calls after it pass the same code string,
        ' so any new block should keep this order.
        majbase_majprestation("MEG", False, "Majoration Enfant Généraliste", "", False, "S", "NGAP", "", "", False)
        t = t + 1
        ' These are positional flags with no names at the call site. MEG, MEP and NFP differ from
        ' each other only in the trailing strings, so copy an existing row when adding an act.
        majbase_majprestaqual("MEG", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "6")
        majbase_majprestadiv("MEG", False, "O", "O", "N", "N", "O", -1, -1, "N", "N", 70, 70, 70, 85, False, True)
        ' The number after the second "MEG" (5) is repeated as the fifth argument of the matching
        ' majprixprest call below, and each number 1, 22 and 23 gets both a majsaisieactes call
        ' and a majprixprest call. Change them in pairs, or one of these settings will stop
        ' matching the other for that number.
        majbase_majsaisieactes("MEG", False, "MEG", 1, "MEG", 5, True, #12:00:00 AM#)
        majbase_majsaisieactes("MEG", False, "MEG", 22, "MEG", 5, True, #12:00:00 AM#)
        majbase_majsaisieactes("MEG", False, "MEG", 23, "MEG", 5, True, #12:00:00 AM#)
        ' In this block the act being set up is passed first and the other code third. The G, GS,
        ' VG and VGS blocks use the opposite order, with the new act passed third.
        majbase_majprestaass("MEG", False, "C", 0)
        majbase_majprestaass("MEG", False, "CS", 0)
        majbase_majprestaass("MEG", False, "G", 0)
        majbase_majprestaass("MEG", False, "GS", 0)
        majbase_majprestaass("MEG", False, "V", 0)
        majbase_majprestaass("MEG", False, "VG", 0)
        majbase_majprestaass("MEG", False, "VGS", 0)
        majbase_majprestaass("MEG", False, "VS", 0)
        ' One price row is written for each number used in majsaisieactes above. All three rows
        ' pass the same two date strings.
        majbase_majprixprest("MEG", False, 1, 0, 5, 0, 9, 0, 0, "01/05/2017", "31/12/3999")
        majbase_majprixprest("MEG", False, 22, 0, 5, 0, 9, 0, 0, "01/05/2017", "31/12/3999")
        majbase_majprixprest("MEG", False, 23, 0, 5, 0, 9, 0, 0, "01/05/2017", "31/12/3999")

        ' Same as MEG, but only the number 12 is used, and the value 4 appears in both the
        ' majsaisieactes and majprixprest calls.
        majbase_majprestation("MEP", False, "Majoration Enfant Pédiatre", "", False, "S", "NGAP", "", "", False)
        t = t + 1
        majbase_majprestaqual("MEP", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "6")
        majbase_majprestadiv("MEP", False, "O", "O", "N", "N", "O", -1, -1, "N", "N", 70, 70, 70, 85, False, True)
        majbase_majsaisieactes("MEP", False, "MEP", 12, "MEP", 4, True, #12:00:00 AM#)
        majbase_majprestaass("MEP", False, "C", 0)
        majbase_majprestaass("MEP", False, "CS", 0)
        majbase_majprestaass("MEP", False, "V", 0)
        majbase_majprestaass("MEP", False, "VS", 0)
        majbase_majprixprest("MEP", False, 12, 0, 4, 0, 9, 0, 0, "01/05/2017", "31/12/3999")

        ' NFE differs from NFP in the third majprestadiv flag ("O" instead of "N") and in the
        ' trailing majprestaqual strings ("2" and "16" against "2").
        majbase_majprestation("NFE", False, "Nouveau Forfait Enfant", "", False, "S", "NGAP", "", "", False)
        t = t + 1
        majbase_majprestaqual("NFE", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "2", "", "16")
        majbase_majprestadiv("NFE", False, "O", "O", "O", "N", "O", -1, -1, "N", "N", 70, 70, 70, 85, False, True)
        majbase_majsaisieactes("NFE", False, "NFE", 12, "NFE", 5, True, #12:00:00 AM#)
        majbase_majprestaass("NFE", False, "C", 0)
        majbase_majprestaass("NFE", False, "CS", 0)
        majbase_majprestaass("NFE", False, "V", 0)
        majbase_majprestaass("NFE", False, "VS", 0)
        majbase_majprixprest("NFE", False, 12, 0, 5, 0, 9, 0, 0, "01/05/2017", "31/12/3999")

        majbase_majprestation("NFP", False, "Nouveau Forfait Pédiatrique", "", False, "S", "NGAP", "", "", False)
        t = t + 1
        majbase_majprestaqual("NFP", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "2")
        majbase_majprestadiv("NFP", False, "O", "O", "N", "N", "O", -1, -1, "N", "N", 70, 70, 70, 85, False, True)
        majbase_majsaisieactes("NFP", False, "NFP", 12, "NFP", 5, True, #12:00:00 AM#)
        majbase_majprestaass("NFP", False, "C", 0)
        majbase_majprestaass("NFP", False, "CS", 0)
        majbase_majprestaass("NFP", False, "V", 0)
        majbase_majprestaass("NFP", False, "VS", 0)
        majbase_majprixprest("NFP", False, 12, 0, 5, 0, 9, 0, 0, "01/05/2017", "31/12/3999")

        ' In the majprestadiv call of this block, the fifth flag is "N" and the four numeric slots
        ' are 100. The shared value is 39, and it is used for the four numbers 1, 12, 22 and 23.
        majbase_majprestation("COE", False, "Consultation Obligatoire Enfant", "", False, "A", "NGAP", "", "", False)
        t = t + 1
        majbase_majprestaqual("COE", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "25", "")
        majbase_majprestadiv("COE", False, "O", "O", "N", "N", "N", -1, -1, "N", "N", 100, 100, 100, 100, False, True)
        majbase_majsaisieactes("COE", False, "COE", 1, "COE", 39, True, #12:00:00 AM#)
        majbase_majsaisieactes("COE", False, "COE", 12, "COE", 39, True, #12:00:00 AM#)
        majbase_majsaisieactes("COE", False, "COE", 22, "COE", 39, True, #12:00:00 AM#)
        majbase_majsaisieactes("COE", False, "COE", 23, "COE", 39, True, #12:00:00 AM#)
        ' Here COE is passed third and MD, MDD and MPP first, the same order as in the G block and
        ' not the order used for MEG.
        majbase_majprestaass("MD", False, "COE", 0)
        majbase_majprestaass("MDD", False, "COE", 0)
        majbase_majprestaass("MPP", False, "COE", 0)
        ' COE, G and GS are the only majprixprest calls in this file that pass 35 and 19.06 in the
        ' two slots before the dates; every other call passes 0 and 0 there.
        majbase_majprixprest("COE", False, 1, 0, 39, 0, 9, 35, 19.06, "01/05/2017", "31/12/3999")
        majbase_majprixprest("COE", False, 12, 0, 39, 0, 9, 35, 19.06, "01/05/2017", "31/12/3999")
        majbase_majprixprest("COE", False, 22, 0, 39, 0, 9, 35, 19.06, "01/05/2017", "31/12/3999")
        majbase_majprixprest("COE", False, 23, 0, 39, 0, 9, 35, 19.06, "01/05/2017", "31/12/3999")

        ' G uses the number 1 only. GS below repeats the same settings for 1, 22 and 23.
        majbase_majprestation("G", False, "Consultation Médecine Générale", "", False, "A", "NGAP", "", "", False)
        t = t + 1
        majbase_majprestaqual("G", False, True, True, True, True, True, True, True, False, True, False, True, True, True, True, False, False, False, "", "", "", "")
        majbase_majprestadiv("G", False, "O", "O", "O", "N", "N", -1, -1, "N", "O", 70, 70, 70, 85, False, True)
        majbase_majsaisieactes("G", False, "G", 1, "G", 25, True, #12:00:00 AM#)
        ' Each of these twelve codes is passed first, with G third. GS gets the same list of
        ' twelve.
        majbase_majprestaass("CRD", False, "G", 0)
        majbase_majprestaass("CRM", False, "G", 0)
        majbase_majprestaass("CRN", False, "G", 0)
        majbase_majprestaass("CRS", False, "G", 0)
        majbase_majprestaass("FPE", False, "G", 0)
        majbase_majprestaass("MEG", False, "G", 0)
        majbase_majprestaass("MGE", False, "G", 0)
        majbase_majprestaass("MIC", False, "G", 0)
        majbase_majprestaass("MM", False, "G", 0)
        majbase_majprestaass("MNO", False, "G", 0)
        majbase_majprestaass("MSH", False, "G", 0)
        majbase_majprestaass("MCG", False, "G", 0)
        majbase_majprixprest("G", False, 1, 0, 25, 0, 9, 35, 19.06, "01/05/2017", "31/12/3999")

        majbase_majprestation("GS", False, "Consultation Spécialiste Médecine Générale", "", False, "A", "NGAP", "", "", False)
        t = t + 1
        majbase_majprestaqual("GS", False, True, True, True, True, True, True, True, False, True, False, True, True, True, True, False, False, False, "", "", "", "")
        majbase_majprestadiv("GS", False, "O", "O", "O", "N", "N", -1, -1, "N", "O", 70, 70, 70, 85, False, True)
        majbase_majsaisieactes("GS", False, "GS", 1, "GS", 25, True, #12:00:00 AM#)
        majbase_majsaisieactes("GS", False, "GS", 22, "GS", 25, True, #12:00:00 AM#)
        majbase_majsaisieactes("GS", False, "GS", 23, "GS", 25, True, #12:00:00 AM#)
        majbase_majprestaass("CRD", False, "GS", 0)
        majbase_majprestaass("CRM", False, "GS", 0)
        majbase_majprestaass("CRN", False, "GS", 0)
        majbase_majprestaass("CRS", False, "GS", 0)
        majbase_majprestaass("FPE", False, "GS", 0)
        majbase_majprestaass("MEG", False, "GS", 0)
        majbase_majprestaass("MGE", False, "GS", 0)
        majbase_majprestaass("MIC", False, "GS", 0)
        majbase_majprestaass("MM", False, "GS", 0)
        majbase_majprestaass("MNO", False, "GS", 0)
        majbase_majprestaass("MSH", False, "GS", 0)
        majbase_majprestaass("MCG", False, "GS", 0)
        majbase_majprixprest("GS", False, 1, 0, 25, 0, 9, 35, 19.06, "01/05/2017", "31/12/3999")
        majbase_majprixprest("GS", False, 22, 0, 25, 0, 9, 35, 19.06, "01/05/2017", "31/12/3999")
        majbase_majprixprest("GS", False, 23, 0, 25, 0, 9, 35, 19.06, "01/05/2017", "31/12/3999")

        ' VG has one majsaisieactes row (number 1), while VGS below has three (1, 22, 23). Its
        ' association list adds MD, MDD, MU and the VR* codes. It also keeps CRS, which VGS's list
        ' leaves out.
        majbase_majprestation("VG", False, "Visite Médecine Générale", "", False, "A", "NGAP", "", "", False)
        t = t + 1
        majbase_majprestaqual("VG", False, True, True, True, True, True, True, True, False, True, False, True, True, True, False, False, False, False, "", "", "", "")
        ' VG is the only act in this sub with "O" in the eighth string slot of majprestadiv; VGS
        ' passes "N" there.
        majbase_majprestadiv("VG", False, "O", "O", "O", "N", "N", -1, -1, "O", "O", 70, 70, 70, 85, False, True)
        majbase_majsaisieactes("VG", False, "VG", 1, "VG", 25, True, #12:00:00 AM#)
        majbase_majprestaass("VRD", False, "VG", 0)
        majbase_majprestaass("VRM", False, "VG", 0)
        majbase_majprestaass("VRN", False, "VG", 0)
        majbase_majprestaass("VRS", False, "VG", 0)
        majbase_majprestaass("MD", False, "VG", 0)
        majbase_majprestaass("MDD", False, "VG", 0)
        majbase_majprestaass("MU", False, "VG", 0)
        majbase_majprestaass("CRS", False, "VG", 0)
        majbase_majprestaass("FPE", False, "VG", 0)
        majbase_majprestaass("MEG", False, "VG", 0)
        majbase_majprestaass("MGE", False, "VG", 0)
        majbase_majprestaass("MIC", False, "VG", 0)
        majbase_majprestaass("MM", False, "VG", 0)
        majbase_majprestaass("MNO", False, "VG", 0)
        majbase_majprestaass("MSH", False, "VG", 0)
        majbase_majprixprest("VG", False, 1, 0, 25, 0, 9, 0, 0, "01/05/2017", "31/12/3999")

        majbase_majprestation("VGS", False, "Visite Spécialiste Médecine Générale", "", False, "A", "NGAP", "", "", False)
        t = t + 1
        majbase_majprestaqual("VGS", False, True, True, True, True, True, True, True, False, True, False, True, True, True, True, False, False, False, "", "", "", "")
        majbase_majprestadiv("VGS", False, "O", "O", "O", "N", "N", -1, -1, "N", "O", 70, 70, 70, 85, False, True)
        majbase_majsaisieactes("VGS", False, "VGS", 1, "VGS", 25, True, #12:00:00 AM#)
        majbase_majsaisieactes("VGS", False, "VGS", 22, "VGS", 25, True, #12:00:00 AM#)
        majbase_majsaisieactes("VGS", False, "VGS", 23, "VGS", 25, True, #12:00:00 AM#)
        majbase_majprestaass("VRD", False, "VGS", 0)
        majbase_majprestaass("VRM", False, "VGS", 0)
        majbase_majprestaass("VRN", False, "VGS", 0)
        majbase_majprestaass("VRS", False, "VGS", 0)
        majbase_majprestaass("MD", False, "VGS", 0)
        majbase_majprestaass("MDD", False, "VGS", 0)
        majbase_majprestaass("MU", False, "VGS", 0)
        majbase_majprestaass("FPE", False, "VGS", 0)
        majbase_majprestaass("MEG", False, "VGS", 0)
        majbase_majprestaass("MGE", False, "VGS", 0)
        majbase_majprestaass("MIC", False, "VGS", 0)
        majbase_majprestaass("MM", False, "VGS", 0)
        majbase_majprestaass("MNO", False, "VGS", 0)
        majbase_majprestaass("MSH", False, "VGS", 0)
        majbase_majprixprest("VGS", False, 1, 0, 25, 0, 9, 0, 0, "01/05/2017", "31/12/3999")
        majbase_majprixprest("VGS", False, 22, 0, 25, 0, 9, 0, 0, "01/05/2017", "31/12/3999")
        majbase_majprixprest("VGS", False, 23, 0, 25, 0, 9, 0, 0, "01/05/2017", "31/12/3999")

        ' TCP and TEP share the same layout. Their majprestadiv call passes "O" and then four "N"
        ' flags, with 100 in each numeric slot, and each gets many majsaisieactes rows, produced
        ' by loops and single calls.
        majbase_majprestation("TCP", False, "Acte de téléconsultation", "", False, "A", "NGAP", "", "", False)
        t = t + 1
        majbase_majprestaqual("TCP", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        majbase_majprestadiv("TCP", False, "O", "N", "N", "N", "N", -1, -1, "N", "N", 100, 100, 100, 100, False, True)
        ' Together with the single calls and loops below, the numbers covered are 1-18, 20, 22,
        ' 23, 31-35, 37, 38, 41-49 and 70-80, which makes 48 calls for TCP.
        For i = 1 To 18
            majbase_majsaisieactes("TCP", False, "TCP", i, "TCP", 28, True, #12:00:00 AM#)
        Next
        majbase_majsaisieactes("TCP", False, "TCP", 20, "TCP", 28, True, #12:00:00 AM#)
        majbase_majsaisieactes("TCP", False, "TCP", 22, "TCP", 28, True, #12:00:00 AM#)
        majbase_majsaisieactes("TCP", False, "TCP", 23, "TCP", 28, True, #12:00:00 AM#)
        For i = 31 To 35
            majbase_majsaisieactes("TCP", False, "TCP", i, "TCP", 28, True, #12:00:00 AM#)
        Next
        majbase_majsaisieactes("TCP", False, "TCP", 37, "TCP", 28, True, #12:00:00 AM#)
        majbase_majsaisieactes("TCP", False, "TCP", 38, "TCP", 28, True, #12:00:00 AM#)
        For i = 41 To 49
            majbase_majsaisieactes("TCP", False, "TCP", i, "TCP", 28, True, #12:00:00 AM#)
        Next
        For i = 70 To 80
            majbase_majsaisieactes("TCP", False, "TCP", i, "TCP", 28, True, #12:00:00 AM#)
        Next
        ' Only one price row is written here, with 0 where the other blocks pass a number that
        ' matches a majsaisieactes row. Its first date string is also different from the one the
        ' other blocks pass.
        majbase_majprixprest("TCP", False, 0, 0, 28, 0, 9, 0, 0, "15/02/2015", "31/12/3999")

        ' TEP repeats the TCP number set and loops exactly, passing 14 where TCP passes 28.
        majbase_majprestation("TEP", False, "Acte de télé-expertise", "", False, "A", "NGAP", "", "", False)
        t = t + 1
        majbase_majprestaqual("TEP", False, True, True, True, True, True, True, True, False, False, False, True, True, True, False, False, False, False, "", "", "", "")
        majbase_majprestadiv("TEP", False, "O", "N", "N", "N", "N", -1, -1, "N", "N", 100, 100, 100, 100, False, True)
        For i = 1 To 18
            majbase_majsaisieactes("TEP", False, "TEP", i, "TEP", 14, True, #12:00:00 AM#)
        Next
        majbase_majsaisieactes("TEP", False, "TEP", 20, "TEP", 14, True, #12:00:00 AM#)
        majbase_majsaisieactes("TEP", False, "TEP", 22, "TEP", 14, True, #12:00:00 AM#)
        majbase_majsaisieactes("TEP", False, "TEP", 23, "TEP", 14, True, #12:00:00 AM#)
        For i = 31 To 35
            majbase_majsaisieactes("TEP", False, "TEP", i, "TEP", 14, True, #12:00:00 AM#)
        Next
        majbase_majsaisieactes("TEP", False, "TEP", 37, "TEP", 14, True, #12:00:00 AM#)
        majbase_majsaisieactes("TEP", False, "TEP", 38, "TEP", 14, True, #12:00:00 AM#)
        For i = 41 To 49
            majbase_majsaisieactes("TEP", False, "TEP", i, "TEP", 14, True, #12:00:00 AM#)
        Next
        For i = 70 To 80
            majbase_majsaisieactes("TEP", False, "TEP", i, "TEP", 14, True, #12:00:00 AM#)
        Next
        ' Like TCP, TEP gets a single price row with 0 in the number slot and the same first date
        ' string as TCP.
        majbase_majprixprest("TEP", False, 0, 0, 14, 0, 9, 0, 0, "15/02/2015", "31/12/3999")

        ' FHV and FMV only get majprestadiv, and it is the only call in this file whose final
        ' argument is False. They still count toward t.
        t = t + 1
        majbase_majprestadiv("FHV", False, "O", "N", "N", "N", "N", -1, -1, "N", "N", 100, 100, 100, 100, False, False)
        t = t + 1
        majbase_majprestadiv("FMV", False, "O", "N", "N", "N", "N", -1, -1, "N", "N", 100, 100, 100, 100, False, False)
        ' The message shows t (13 here), which is a count of blocks run and not a count of
        ' database rows written.
        MsgBox("Mise à jour terminée" & vbCrLf & "Nombre d'actes traités : " & t)
    End Sub
    'Ajout des actes : APC,APV,APY,AVY,APU
    Public Sub majbase_maj20171001()
        ' t is the only local here. All number sets are passed as range strings, so this sub needs
        ' no loop variable.
        Dim t As Integer

        ' No majsaisieactes or majprixprest calls appear in this sub. For each act,
        ' majPrixActeListeSpecialites takes the place of both and receives the whole number set in
        ' one call.
        majbase_majprestation("APC", False, "Avis Ponctuel de Consultant du Medecin", "", False, "A", "NGAP", "", "", False)
        majbase_majprestaqual("APC", False, True, True, True, True, True, True, True, False, True, False, True, True, True, True, False, False, False, "", "", "", "")
        ' The five acts in this sub all pass 70, 70, 50, 85 in the numeric slots, where the first
        ' sub passes 70, 70, 70, 85.
        majbase_majprestadiv("APC", False, "O", "O", "O", "N", "N", -1, -1, "N", "N", 70, 70, 50, 85, False, True)
        ' The list is written as comma-separated values and hyphenated ranges. For example,
        ' "41-49" stands for nine numbers, the same ones the For loops in the TCP block call one
        ' at a time. The value 48 and the 9, 35, 19.06 slots are shared by APC and APV.
        majbase_majPrixActeListeSpecialites("APC", False, "1-16,18,20,22,23,31,34,35,37,38,41-49,69-74,76-80", 0, 48, True, 9, 35, 19.06, "01/10/2017", "31/12/3999")

        ' Each increment comes before the act it precedes, and one more comes after APU. The APC
        ' block itself adds nothing, so the final count is still 5, one for each act.
        t = t + 1
        majbase_majprestation("APV", False, "Avis Ponctuel de Consultant du Medecin en Visite", "", False, "A", "NGAP", "", "", False)
        majbase_majprestaqual("APV", False, True, True, True, True, True, True, True, False, True, False, True, True, True, True, False, False, False, "", "", "", "")
        majbase_majprestadiv("APV", False, "O", "O", "O", "N", "N", -1, -1, "O", "N", 70, 70, 50, 85, False, True)
        ' Only the two visit acts, APV and AVY, get an association, both with MD passed first.
        ' They also have "O" in the eighth majprestadiv slot.
        majbase_majprestaass("MD", False, "APV", 0)
        ' This list is APC's list without 78, because APC's "76-80" becomes "76,77,79,80" here.
        majbase_majPrixActeListeSpecialites("APV", False, "1-16,18,20,22,23,31,34,35,37,38,41-49,69-74,76,77,79,80", 0, 48, True, 9, 35, 19.06, "01/10/2017", "31/12/3999")

        t = t + 1
        majbase_majprestation("APY", False, "Avis Ponctuel de Consultant Réalisé par un Psychiatre, Neuropsychiatre ou Neurologue", "", False, "A", "NGAP", "", "", False)
        majbase_majprestaqual("APY", False, True, True, True, True, True, True, True, False, True, False, True, True, True, True, False, False, False, "", "", "", "")
        majbase_majprestadiv("APY", False, "O", "O", "O", "N", "N", -1, -1, "N", "N", 70, 70, 50, 85, False, True)
        ' APY and AVY use a separate short list (17, 32, 33, 75) and pass 60 instead of 48. These
        ' four numbers are all absent from the APC list.
        majbase_majPrixActeListeSpecialites("APY", False, "17,32,33,75", 0, 60, True, 9, 35, 19.06, "01/10/2017", "31/12/3999")

        t = t + 1
        majbase_majprestation("AVY", False, "Avis Ponctuel de Consultant Réalisé par un Psychiatre, Neuropsychiatre ou Neurologue en Visite", "", False, "A", "NGAP", "", "", False)
        majbase_majprestaqual("AVY", False, True, True, True, True, True, True, True, False, True, False, True, True, True, True, False, False, False, "", "", "", "")
        majbase_majprestadiv("AVY", False, "O", "O", "O", "N", "N", -1, -1, "O", "N", 70, 70, 50, 85, False, True)
        majbase_majprestaass("MD", False, "AVY", 0)
        majbase_majPrixActeListeSpecialites("AVY", False, "17,32,33,75", 0, 60, True, 9, 35, 19.06, "01/10/2017", "31/12/3999")

        t = t + 1
        majbase_majprestation("APU", False, "Avis Ponctuel de Consultant Réalisé par les Professeurs des Universités-Praticiens Hospitaliers", "", False, "A", "NGAP", "", "", False)
        majbase_majprestaqual("APU", False, True, True, True, True, True, True, True, False, True, False, True, True, True, True, False, False, False, "", "", "", "")
        majbase_majprestadiv("APU", False, "O", "O", "O", "N", "N", -1, -1, "N", "N", 70, 70, 50, 85, False, True)
        ' APU's list is a superset of the others: "1-18", "31-35" and "69-80" also cover 17, 32,
        ' 33, 75 and 78. It passes 69.
        majbase_majPrixActeListeSpecialites("APU", False, "1-18,20,22,23,31-35,37,38,41-49,69-80", 0, 69, True, 9, 35, 19.06, "01/10/2017", "31/12/3999")

        t = t + 1
        ' Reports 5, one for each act added in this sub.
        MsgBox("Mise à jour terminée" & vbCrLf & "Nombre d'actes traités : " & t)
    End Sub
End Module
