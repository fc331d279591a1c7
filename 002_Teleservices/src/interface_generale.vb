Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Public Module interface_generale

    ''' <summary>
    ''' Returns -1 rather than 1 because -1 is the VB value of True, so the Short converts back to
    ''' True. Any value other than 1 gives 0. Under Option Strict Off the comparison with the Object
    ''' is resolved at run time.
    ''' </summary>
    Public Function truesiun(ByRef valeur As Object) As Short
        If valeur = 1 Then
            truesiun = -1
        Else
            truesiun = 0
        End If
    End Function


    ''' <summary>
    ''' Returns True when an eight-character yyyymmdd string has a month above 12 or a day above
    ''' that month's maximum, e.g. "yyyy0431" for any year. February accepts 29 in every year, and a
    ''' month or day of "00" is not flagged. Any other length returns False. Non-numeric month or
    ''' day characters make CDbl throw.
    ''' </summary>
    Public Function isdatelunaire(ByVal dateaaaammjj As String) As Boolean
        Dim verifmois As String
        isdatelunaire = False
        If Len(dateaaaammjj) = 8 Then
            If CDbl(Mid(dateaaaammjj, 5, 2)) > 12 Then
                isdatelunaire = True
                Exit Function
            End If
            verifmois = Mid(dateaaaammjj, 5, 2)
            Select Case verifmois
                Case "01", "03", "05", "07", "08", "10", "12"
                    If CDbl(Mid(dateaaaammjj, 7, 2)) > 31 Then
                        isdatelunaire = True
                    End If
                Case "02"
                    If CDbl(Mid(dateaaaammjj, 7, 2)) > 29 Then
                        isdatelunaire = True
                    End If
                Case Else
                    If CDbl(Mid(dateaaaammjj, 7, 2)) > 30 Then
                        isdatelunaire = True
                    End If
            End Select
        End If
    End Function

    ''' <summary>
    ''' Strips spaces, upper-cases and regroups the characters as 1-2-2-2-3-3-2, e.g.
    ''' "123456789012345" becomes "1 23 45 67 890 123 45". Shorter input stops at the group it
    ''' reaches, so "1234" gives "1 23 4". Characters past the fifteenth are dropped, and "" returns
    ''' "". A Nothing argument fails on Replace.
    ''' </summary>
    Public Function trtNIRChange(ByVal nir As String) As String
        Dim txt As String
        txt = ""
        nir = nir.Replace(" ", "")
        nir = nir.ToUpper()
        txt = txt & Left(nir, 1)
        If nir.Length > 1 Then
            txt = txt & " " & Mid(nir, 2, 2)
        End If
        If nir.Length > 3 Then
            txt = txt & " " & Mid(nir, 4, 2)
        End If
        If nir.Length > 5 Then
            txt = txt & " " & Mid(nir, 6, 2)
        End If
        If nir.Length > 7 Then
            txt = txt & " " & Mid(nir, 8, 3)
        End If
        If nir.Length > 10 Then
            txt = txt & " " & Mid(nir, 11, 3)
        End If
        If nir.Length > 13 Then
            txt = txt & " " & Mid(nir, 14, 2)
        End If
        trtNIRChange = txt
    End Function
    ''' <summary>
    ''' textedate is late-bound and needs Text and ForeColor members. The text is returned as
    ''' dd/MM/yyyy when it was typed as eight digits ddMMyyyy or six digits ddMMyy; otherwise it is
    ''' returned unchanged. The returned string is not written back to the control.
    ''' </summary>
    Public Function trtdatechange(ByVal textedate) As String

        trtdatechange = textedate.text
        ' IsDate and CDate follow the current culture, so reading the first two digits as the day
        ' assumes a day-first locale.
        If Len(textedate.text) = 8 And IsNumeric(textedate.text) = True Then
            If InStr(1, textedate.text, "/", vbTextCompare) = 0 Then
                If IsDate(Mid(textedate.text, 1, 2) & "/" & Mid(textedate.text, 3, 2) & "/" & Mid(textedate.text, 5, 4)) Then
                    trtdatechange = (Mid(textedate.text, 1, 2) & "/" & Mid(textedate.text, 3, 2) & "/" & Mid(textedate.text, 5, 4))
                End If
            End If
        End If
        If Len(textedate.text) = 6 And IsNumeric(textedate.text) = True Then
            If InStr(1, textedate.text, "/", vbTextCompare) = 0 Then
                ' A six-digit entry is converted only when its first two digits are not 19 and its
                ' last two are not 20; either one leaves the text as typed.
                If (Val(Mid(textedate.text, 1, 2)) <> 19 And Val(Mid(textedate.text, 5, 2)) <> 20) Then
                    If IsDate(Mid(textedate.text, 1, 2) & "/" & Mid(textedate.text, 3, 2) & "/" & Mid(textedate.text, 5, 2)) Then
                        ' CDate expands the two-digit year using the current culture's
                        ' two-digit-year rule.
                        trtdatechange = Format(CDate(Mid(textedate.text, 1, 2) & "/" & Mid(textedate.text, 3, 2) & "/" & Mid(textedate.text, 5, 2)), "dd/MM/yyyy")
                    End If
                End If
            End If
        End If
        ' The colour reflects the control's current text, not the value returned. It is black only
        ' for a date strictly after the lower literal and up to and including the upper one, and
        ' red for anything else, including text that is not a date.
        If IsDate(textedate.Text) Then
            If CDate(textedate.Text) > #1/1/2001# And CDate(textedate.Text) <= #12/31/3999# Then
                textedate.ForeColor = Color.Black
            Else
                textedate.ForeColor = Color.Red
            End If
        Else
            textedate.ForeColor = Color.Red
        End If


    End Function


    ''' <summary>
    ''' Works on a copy, so s is left as passed despite ByRef. Only the fourteen lowercase letters
    ''' listed are mapped; others such as "ù" or "œ" stay. Because matching ignores case, uppercase
    ''' forms of these letters come out as lowercase base letters.
    ''' </summary>
    Public Function SupprimeTousLesAccents(ByRef s As String) As String
        ' Fonction remplaçant tous les accents des lettres par les lettres sans accent
        ' Utiliser pour simplifier les requetes de recherche
        ' Cette fonction necessite SupprimeAccent
        Dim ChaineRetour As String
        ChaineRetour = s
        SupprimeAccent(ChaineRetour, "à", "a")
        SupprimeAccent(ChaineRetour, "â", "a")
        SupprimeAccent(ChaineRetour, "ä", "a")
        SupprimeAccent(ChaineRetour, "é", "e")
        SupprimeAccent(ChaineRetour, "è", "e")
        SupprimeAccent(ChaineRetour, "ê", "e")
        SupprimeAccent(ChaineRetour, "ë", "e")
        SupprimeAccent(ChaineRetour, "î", "i")
        SupprimeAccent(ChaineRetour, "ï", "i")
        SupprimeAccent(ChaineRetour, "ô", "o")
        SupprimeAccent(ChaineRetour, "ö", "o")
        SupprimeAccent(ChaineRetour, "û", "u")
        SupprimeAccent(ChaineRetour, "ü", "u")
        SupprimeAccent(ChaineRetour, "ç", "c")
        SupprimeTousLesAccents = ChaineRetour
    End Function


    ''' <summary>
    ''' Only the two codes below are recognised, by exact match with no spaces allowed. Any other
    ''' value returns "" and leaves messageAAfficher as the caller passed it.
    ''' </summary>
    Public Function getSAMDeCIP(ByVal cip As String, ByRef messageAAfficher As String, ByRef pageALancer As String) As String

        getSAMDeCIP = ""

        If cip = "3400930187968" Then
            '	Epidyolex
            messageAAfficher = "Le dispositif d’administration est gradué en mL : veiller à indiquer sur l’ordonnance la dose à administrer au patient en mL."
            getSAMDeCIP = "EPIDYOLEX"
        ElseIf cip = "3400949147489" Then
            '	Tareg antihypertenseur ARA II
            messageAAfficher = "Le dispositif d’administration est gradué en mL : veiller à indiquer sur l’ordonnance la dose à administrer au patient en mL."
            getSAMDeCIP = "TAREG"
        End If


    End Function


    ''' <summary>
    ''' Overwrites the caller's strSAM with its normalised form. It is lower-cased, stripped of
    ''' accents and then upper-cased, because only lowercase accented letters are mapped and
    ''' String.Contains is case-sensitive. Returns True when any listed term appears anywhere in the
    ''' name. A Nothing strSAM fails on ToLower.
    ''' </summary>
    Public Function estOestrogenique(ByRef strSAM As String) As Boolean

        strSAM = SupprimeTousLesAccents(strSAM.ToLower()).ToUpper()

        If strSAM.Contains("EYHINYLESTRADIOL") Or
            strSAM.Contains("ESTRADIOL") Or
            (strSAM.Contains("VALERATE") And strSAM.Contains("ESTRADIOL")) Or
            strSAM.Contains("HEMILHYDRATE") Then

            estOestrogenique = True

        Else

            estOestrogenique = False

        End If


    End Function

    ''' <summary>
    ''' Same normalisation of strSAM and same side effect as estOestrogenique; returns True when the
    ''' name contains any listed term.
    ''' </summary>
    Public Function estProgestatif(ByRef strSAM As String) As Boolean

        strSAM = SupprimeTousLesAccents(strSAM.ToLower()).ToUpper()

        If strSAM.Contains("LEVONORGESTREL") Or
            strSAM.Contains("DESOGESTREL") Or
            strSAM.Contains("DROSPIRENONE") Or
            strSAM.Contains("GESTODENE") Or
            strSAM.Contains("DIENOGEST") Or
           strSAM.Contains("NOMEGESTROL") Then


            estProgestatif = True

        Else

            estProgestatif = False

        End If


    End Function

    ''' <summary>
    ''' Returns True only when one of the groups below matches and an alert text has been written to
    ''' messageAAfficher. strSAM is overwritten, first with its normalised form and then, on a
    ''' match, with the group key.
    ''' </summary>
    Public Function getSAMDeSubstance(ByRef strSAM As String, ByVal splSAM() As String, ByRef messageAAfficher As String, ByRef pageALancer As String) As Boolean

        ' En attendant la SNGT côté serveur MSSQL, les infos sont récupérées à partir du SAM de la SPL.

        strSAM = SupprimeTousLesAccents(strSAM.ToLower()).ToUpper()

        ' Exact, case-sensitive lookup of the normalised name in splSAM, made before any group
        ' mapping. A hit returns False and leaves messageAAfficher and pageALancer as they were.
        If splSAM.Contains(strSAM) Then

            getSAMDeSubstance = False

        Else

            ' Cleared so that text from a previous call never carries over into this one.
            messageAAfficher = ""
            pageALancer = ""

            ' Branches are tested in order and the first hit wins, so a name holding terms from
            ' two groups only gets the earlier alert. Matching is by substring; for example,
            ' "OFLOXACINE" below is also found inside "LEVOFLOXACINE" and "CIPROFLOXACINE".
            If strSAM.Contains("CAPECITABINE") Or
                strSAM.Contains("FLUOROURACILE") Then

                '1/ Prévoir une alerte (non bloquante) pour l'ensemble des prescriptions de FLUOROPYRIMIDINES(fluorouracile et capecitabine) pour demander de mentionner « Résultat uracilémie pris en compte » sur chaque prescription, même lors des renouvellements. Il peut s’agir d’une alerte non bloquante ; pour les spécialités injectables de fluorouracile, faire également une alerte non bloquante pour doser l’uracilémie avant la première prescription (avec l’actualisation au moins tous les 3 ans)

                messageAAfficher = "En raison d’un risque de toxicité sévère si le patient est porteur d’un déficit (asymptomatique) en dihydropyrimidine déshydrogénase (DPD), il est obligatoire de :"
                messageAAfficher = messageAAfficher & vbCrLf
                messageAAfficher = messageAAfficher & " - Doser l’uracilémie avant la première prescription." & vbCrLf
                messageAAfficher = messageAAfficher & " Mentionner « Résultat uracilémie pris en compte » sur chaque prescription (y compris lors des renouvellements). »"
                messageAAfficher = messageAAfficher & vbCrLf & "Source : https://www.has-sante.fr/jcms/c_2892234/fr/des-recommandations-pour-prevenir-certaines-toxicites-severes-des-chimiotherapies-par-fluoropyrimidines"

                ' The group key replaces the substance name in the caller's variable, so
                ' capecitabine and fluorouracil both report "FLUOROPYRIMIDINES".
                strSAM = "FLUOROPYRIMIDINES"

                getSAMDeSubstance = True

            ElseIf strSAM.Contains("OFLOXACINE") Or
                strSAM.Contains("NORFLOXACINE") Or
                strSAM.Contains("MOXIFLOXACINE") Or
                strSAM.Contains("LOMEFLOXACINE") Or
                strSAM.Contains("DELAFLOXACINE") Then

                '2/ Prévoir un pop-up pour afficher le message d’information sur toutes les spécialités à base de fluoroquinolones
                messageAAfficher = "Alerte ANSM sur les fluoroquinolones."
                '	Risques d’effets indésirables graves invalidants, durables et irréversibles : 
                '		troubles musculo-squelettiques, neuropathies périphériques, 
                '		anévrisme et dissection aortique, régurgitation/insuffisance des valves cardiaques.
                messageAAfficher = messageAAfficher & vbCrLf & "− Risques d’effets indésirables graves invalidants, durables et irréversibles : troubles musculo-squelettiques, neuropathies périphériques, anévrisme et dissection aortique, régurgitation/insuffisance des valves cardiaques."

                '	Ne pas utiliser pour des infections non sévères
                messageAAfficher = messageAAfficher & vbCrLf & "− Ne pas utiliser pour des infections non sévères."

                '	A éviter si antécédents d’effets indésirables graves avec les fluoroquinolones ou les quinolones
                messageAAfficher = messageAAfficher & vbCrLf & "− A éviter si antécédents d’effets indésirables graves avec les fluoroquinolones ou les quinolones."

                '	Prudence chez les sujets âgés, insuffisants rénaux, ou traités par corticoïdes
                messageAAfficher = messageAAfficher & vbCrLf & "− Prudence chez les sujets âgés, insuffisants rénaux, ou traités par corticoïdes."

                ' Indiquer au patient : 
                messageAAfficher = messageAAfficher & vbCrLf & "− Pour toute prescription, indiquer au patient :"

                '		de vous contacter rapidement ou de contacter rapidement son médecin traitant dès l'apparition de symptômes évocateurs d’effets indésirables, notamment douleurs tendineuses et musculaires.
                messageAAfficher = messageAAfficher & vbCrLf & ControlChars.Tab & "‒ de vous contacter rapidement ou de contacter rapidement son médecin traitant dès l'apparition de symptômes évocateurs d’effets indésirables, notamment douleurs tendineuses et musculaires."

                '		de contacter les services d’urgence en cas de douleurs abdominales, thoraciques ou dorsales soudaines et intenses.»
                messageAAfficher = messageAAfficher & vbCrLf & ControlChars.Tab & "‒ de contacter les services d’urgence en cas de douleurs abdominales, thoraciques ou dorsales soudaines et intenses.»"


                ' Source : https://ansm.sante.fr/dossiers-thematiques/les-antibiotiques/fluoroquinolones
                messageAAfficher = messageAAfficher & vbCrLf & "Source : https://ansm.sante.fr/dossiers-thematiques/les-antibiotiques/fluoroquinolones"

                strSAM = "FLUOROQUINOLONES"

                getSAMDeSubstance = True


            ElseIf strSAM.Contains("TOPIRAMATE") Then
                ' 3/ Prévoir un pop-up pour afficher le message d’information sur toutes les spécialités et génériques à base de topiramate

                ' Afin d’assurer l’information complète des patientes sur les risques liés à une exposition au topiramate in utero :
                messageAAfficher = "Afin d’assurer l’information complète des patientes sur les risques liés à une exposition au topiramate in utero :"

                ' 	la prescription initiale annuelle est réservée aux neurologues, pédiatres ou médecins compétents « douleur » ;
                messageAAfficher = messageAAfficher & vbCrLf & "- la prescription initiale annuelle est réservée aux neurologues, pédiatres ou médecins compétents « douleur » ;"

                '	-	le médecin autorisé et la patiente doivent co-signer une attestation annuelle d’information partagée ;
                messageAAfficher = messageAAfficher & vbCrLf & "- le médecin autorisé et la patiente doivent co-signer une attestation annuelle d’information partagée ;"

                '	-	une brochure d’information doit être remise à la patiente. »
                messageAAfficher = messageAAfficher & vbCrLf & "- une brochure d’information doit être remise à la patiente."

                'https://ansm.sante.fr/actualites/topiramate-epitomax-et-generiques-evolution-des-conditions-de-prescription-et-de-delivrance-pour-ameliorer-lacces-aux-soins-des-femmes-souffrant-de-migraine
                messageAAfficher = messageAAfficher & vbCrLf & "Source : https://ansm.sante.fr/actualites/topiramate-epitomax-et-generiques-evolution-des-conditions-de-prescription-et-de-delivrance-pour-ameliorer-lacces-aux-soins-des-femmes-souffrant-de-migraine"

                strSAM = "TOPIRAMATE"

                getSAMDeSubstance = True


            ElseIf strSAM.Contains("VALPROATE") Or
                strSAM.Contains("ACIDE VALPROIQUE") Or
                strSAM.Contains("DIVALPROATE") Or
                strSAM.Contains("VALPROMIDE") Then

                ' 4/ Prévoir un pop-up pour afficher le message d’information sur toutes les spécialités à base de valproate
                messageAAfficher = "En raison des risques associés au valproate lorsqu’il est administré pendant la grossesse, " &
                    "la prescription initiale chez les patientes doit obligatoirement s’accompagner de la signature d’une " &
                    "attestation annuelle d’information partagée "

                messageAAfficher = messageAAfficher & vbCrLf & "Source : https://ansm.sante.fr/tableau-marr/valproate-et-derives"

                strSAM = "VALPROATE"

                getSAMDeSubstance = True


            ElseIf strSAM.Contains("OMEPRAZOLE") Or
                strSAM.Contains("LANSOPRAZOLE") Or
                strSAM.Contains("PANTOPRAZOLE") Or
                strSAM.Contains("RABEPRAZOLE") Then

                ' 5/ Prévoir un pop-up pour rappeler la conduite à tenir sur toutes les spécialités à base d’inhibiteurs de la pompe à protons
                '   onduite à tenir devant un reflux gastro-œsophagien (RGO) du nourrisson
                '	Avant 1 an, les signes isolés de reflux de type régurgitations simples, pleurs ou irritabilité ne nécessitent pas d’IPP dès lors que la croissance est normale. La réassurance parentale et des mesures posturales et diététiques suffisent généralement.En cas de RGO pathologique, un arbre décisionnel est proposé dans la fiche pertinence.Source : https://www.has-sante.fr/upload/docs/application/pdf/2024-07/fiche_-_reflux_gastro-oesophagien_chez_lenfant_de_moins_dun_an.pdf
                messageAAfficher = "Avant 1 an, les signes isolés de reflux de type régurgitations simples," &
                    " pleurs ou irritabilité ne nécessitent pas d’IPP dès lors que la croissance est normale."

                messageAAfficher = messageAAfficher & vbCrLf & "La réassurance parentale et des mesures posturales et diététiques suffisent généralement."

                messageAAfficher = messageAAfficher & vbCrLf & "En cas de RGO pathologique, un arbre décisionnel est proposé dans la fiche pertinence."

                messageAAfficher = messageAAfficher & vbCrLf & "Source : https://www.has-sante.fr/upload/docs/application/pdf/2024-07/fiche_-_reflux_gastro-oesophagien_chez_lenfant_de_moins_dun_an.pdf"

                strSAM = "IPP"

                getSAMDeSubstance = True


            ElseIf strSAM.Contains("TRAMADOL") Then
                ' 6/
                'Tramadol et codéine devant obligatoirement être prescrits sur une ordonnance sécurisée dès le 1er mars 2025
                messageAAfficher = "Depuis le 1er mars 2025, pour réduire le risque de mésusage, d’addiction et de surdosage :"

                '	- Ordonnance sécurisée obligatoire pour toute prescription de tramadol (seul ou en association).
                messageAAfficher = messageAAfficher & vbCrLf & "- Ordonnance sécurisée obligatoire pour toute prescription de tramadol (seul ou en association)."
                '	-	Limitation de la durée de prescription à 3 mois.
                messageAAfficher = messageAAfficher & vbCrLf & "- Limitation de la durée de prescription à 3 mois."

                ' Pour rappel :
                messageAAfficher = messageAAfficher & vbCrLf & " Pour rappel :"

                '	-	Durée maximale de prescription limitée à 3 mois ;
                messageAAfficher = messageAAfficher & vbCrLf & "- Durée maximale de prescription limitée à 3 mois ;"
                '	-	Privilégier les traitements inférieurs à 7 jours pour les douleurs aiguës (petits conditionnements disponibles). »
                messageAAfficher = messageAAfficher & vbCrLf & "- Privilégier les traitements inférieurs à 7 jours pour les douleurs aiguës (petits conditionnements disponibles). »"

                messageAAfficher = messageAAfficher & vbCrLf & "Source : https://ansm.sante.fr/actualites/tramadol-et-codeine-devront-etre-prescrits-sur-une-ordonnance-securisee-des-le-1er-decembre"

                strSAM = "TRAMADOL"

                getSAMDeSubstance = True


            ElseIf strSAM.Contains("CODEINE") Then
                ' 7/
                ' Tramadol et codéine devant obligatoirement être prescrits sur une ordonnance sécurisée dès le 1er mars 2025
                messageAAfficher = "Depuis le 1er mars 2025, pour réduire le risque de mésusage, d’addiction et de surdosage de codéine :"

                '	- Ordonnance sécurisée obligatoire pour toute prescription (y compris les sirops pour la toux).
                messageAAfficher = messageAAfficher & vbCrLf & "- Ordonnance sécurisée obligatoire pour toute prescription (y compris les sirops pour la toux)."

                '	-	Limitation de la durée de prescription à 3 mois.
                messageAAfficher = messageAAfficher & vbCrLf & "- Limitation de la durée de prescription à 3 mois."

                '	Pour rappel : privilégier les traitements de courte durée.
                messageAAfficher = messageAAfficher & vbCrLf & "Pour rappel : privilégier les traitements de courte durée."

                ' Source : https://ansm.sante.fr/actualites/tramadol-et-codeine-devront-etre-prescrits-sur-une-ordonnance-securisee-des-le-1er-decembre
                messageAAfficher = messageAAfficher & vbCrLf & "Source : https://ansm.sante.fr/actualites/tramadol-et-codeine-devront-etre-prescrits-sur-une-ordonnance-securisee-des-le-1er-decembre"

                strSAM = "CODEINE"

                getSAMDeSubstance = True


            ElseIf strSAM.Contains("CARBAMAZEPINE") Then
                ' 8/
                ' Prévoir un pop-up pour patiente en âge de procréer : 
                '	En raison du risque malformatif élevé sous carbamazépine, la délivrance nécessite la présentation par la patiente d’une attestation annuelle d'information partagée par le prescripteur et la patiente. 
                messageAAfficher = "Pour les patientes, en raison du risque malformatif élevé sous carbamazépine, la dispensation nécessite la présentation par la patiente d’une attestation annuelle d'information partagée. "

                'Source : https://ansm.sante.fr/actualites/carbamazepine-et-grossesse-renforcement-de-linformation-des-femmes-pour-les-sensibiliser-aux-risques-encourus-par-les-enfants-a-naitre
                messageAAfficher = messageAAfficher & vbCrLf & "Source : https://ansm.sante.fr/actualites/carbamazepine-et-grossesse-renforcement-de-linformation-des-femmes-pour-les-sensibiliser-aux-risques-encourus-par-les-enfants-a-naitre"

                strSAM = "CARBAMAZEPINE"

                getSAMDeSubstance = True


            ElseIf strSAM.Contains("AMPHOTERICINE B") Then
                ' 9/ ALERTE ANSM - AMBISOME liposomal et FUNGIZONE injectables
                ' - NON INTERCHANGEABILITE et
                ' - risque d’erreur fatale si confusion. 
                ' - Prescrire et (dispenser) les médicaments sous leurs noms de marque en sus de la DCI

                messageAAfficher = "ALERTE ANSM - AMBISOME liposomal et FUNGIZONE injectables"
                messageAAfficher = messageAAfficher & vbCrLf & "- NON INTERCHANGEABILITE de ces médicaments à base d’amphotéricine B"
                messageAAfficher = messageAAfficher & vbCrLf & "- Risque d’erreur fatale si confusion"
                messageAAfficher = messageAAfficher & vbCrLf & "- Prescrire les médicaments sous leurs noms de marque en sus de la DCI"

                messageAAfficher = messageAAfficher & vbCrLf & "Source : https://ansm.sante.fr/informations-de-securite/ambi-some-liposomal-50-mg-et-fungizone-50-mg-injectable-attention-ces-deux-specialites-ne-sont-pas-interchan-geables"

                strSAM = "AMPHOTERICINEB"

                getSAMDeSubstance = True


            Else
                ' No group matched: both outputs stay empty and strSAM keeps its normalised form.
                getSAMDeSubstance = False
            End If

        End If

    End Function
    ''' <summary>
    ''' Replaces every occurrence of CaractereAccent in s, one per pass, rescanning from the start
    ''' each time until none is left. CaractereAccent must not be empty, and CaractereSansAccent
    ''' must not match it under text comparison, or the loop never ends. A Nothing or empty s leaves
    ''' the loop at once.
    ''' </summary>
    Public Sub SupprimeAccent(ByRef s As String, ByRef CaractereAccent As String, ByRef CaractereSansAccent As String)
        ' Procédure remplaçant un caractere accentué donné par un autre caractere sans accent
        ' Utiliser pour simplifier les requetes de recherche
        Dim l As Short
        Dim ChaineRetour As String
        ChaineRetour = ""
        Do While True
            ' Text comparison ignores case, so "É" is found when searching for "é" and is then
            ' replaced by the lowercase letter. l is a Short, so a match beyond position 32767
            ' raises an overflow.
            l = InStr(s, CaractereAccent, vbTextCompare)
            If l = 0 Then Exit Do
            If l > 1 Then ChaineRetour = Left(s, l - 1)
            ChaineRetour = ChaineRetour & CaractereSansAccent
            ' A match on the last character adds no tail.
            If l < Len(s) Then ChaineRetour = ChaineRetour & Mid(s, l + 1)
            s = ChaineRetour
        Loop
    End Sub


End Module
