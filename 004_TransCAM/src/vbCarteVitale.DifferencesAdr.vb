' Compares the beneficiary data last read from the card (VITALE) with the data held in accesAdr,
' and fills the fields of frmDifferencesAdr with both a full listing and the detected differences.
' The parameterless informationsMiseAJourAdr copies the old card values into a
' parametresDifferencesADRStructure, then passes it to the overload. The overload clears the form
' flags, calls differencesGénérales and differencesDeComplementaireSante, then checks AMO rights
' and the ALD and situation codes. Option Compare Text makes every = and <> between strings in
' this file ignore case, so a name that differs only in case is not reported.
Option Compare Text

Imports InterfaceSSV
Imports Microsoft.VisualBasic.Compatibility

Partial Module vbcartevitale

    ''' <summary>
    ''' Fills two ByRef strings: donnees lists every ADR value with one "label : value" line per
    ''' field, and differencesText keeps only the fields whose ADR bloc value differs from
    ''' valeursAComparer, written as "label : old -&gt; new". Comparisons use the raw bloc Fields,
    ''' while the text uses the accesAdr ADR_ properties. Returns True if at least one field
    ''' differs; donnees never affects the result.
    ''' </summary>
    Private Function differencesGénérales(ByRef differencesText As String, ByRef donnees As String, ByRef valeursAComparer As parametresDifferencesADRStructure) As Boolean
        Dim i As Integer
        Dim difference As Boolean
        difference = False
        differencesText = ""
        donnees = "nom de famille : " & accesAdr.ADR_nomFamille
        If accesAdr.ADR_beneficiaire.Fields(VITALE_NOM_PATRO) <> valeursAComparer.nomDeFamille Then
            difference = True
            differencesText = differencesText & "nom de famille : " & valeursAComparer.nomDeFamille & " -> " & accesAdr.ADR_nomFamille
        End If
        donnees = donnees & vbCrLf & "nom usuel : " & accesAdr.ADR_nomUsuel
        If accesAdr.ADR_beneficiaire.Fields(VITALE_NOM_USUEL) <> valeursAComparer.nomUsuel Then
            ' The separator is added only when an earlier field already differed, so
            ' differencesText never starts with a blank line. The same pattern repeats for every
            ' field below.
            If difference Then differencesText = differencesText & vbCrLf
            difference = True
            differencesText = differencesText & "nom usuel : " & valeursAComparer.nomUsuel & " -> " & accesAdr.ADR_nomUsuel
        End If
        donnees = donnees & vbCrLf & "prenom : " & accesAdr.ADR_prenom
        If accesAdr.ADR_beneficiaire.Fields(VITALE_PRENOM) <> valeursAComparer.prenom Then
            If difference Then differencesText = differencesText & vbCrLf
            differencesText = differencesText & "prenom : " & valeursAComparer.prenom & " -> " & accesAdr.ADR_prenom
            difference = True
        End If
        donnees = donnees & vbCrLf & "qualite : " & accesAdr.ADR_qualite
        ' Formatting with "00" turns a stored 1 into "01", which matches the way
        ' informationsMiseAJourAdr formats the old qualite value.
        If Format(accesAdr.ADR_beneficiaire.Fields(VITALE_QUALITE), "00") <> valeursAComparer.qualite Then
            If difference Then differencesText = differencesText & vbCrLf
            differencesText = differencesText & "qualite : " & valeursAComparer.qualite & " -> " & accesAdr.ADR_qualite
            difference = True
        End If
        donnees = donnees & vbCrLf & "date de naissance : " & cvdatejjmmaaaa(accesAdr.ADR_dateDeNaissance)
        donnees = donnees & vbCrLf & "rang de naissance : " & accesAdr.ADR_rang

        donnees = donnees & vbCrLf & "nir beneficiaire: " & accesAdr.ADR_beneficiaire.Fields(VITALE_NIR_CERTIFIE) & _
            " cle : " & accesAdr.ADR_beneficiaire.Fields(VITALE_CLE_NIR_CERTIFIE)
        donnees = donnees & vbCrLf & "nir assure: " & accesAdr.ADR_assure.Fields(VITALE_NUMERO_IMMAT) & _
            " cle : " & accesAdr.ADR_assure.Fields(VITALE_CLE_MATRICULE)

        ' pasDeClef starts True and becomes False when RUF_AMO is empty or starts with "1". For
        ' example, "" gives False and "2…" gives True. informationsMiseAJourAdr applies the same
        ' rule to the old value, so the comparison at the If below compares like with like.
        Dim pasDeClef As Boolean
        pasDeClef = True
        If accesAdr.ADR_beneficiaire.Fields(VITALE_RUF_AMO).Length = 0 Or _
            Left(accesAdr.ADR_beneficiaire.Fields(VITALE_RUF_AMO), 1) = "1" Then pasDeClef = False
        If pasDeClef Then
            donnees = donnees & vbCrLf & "signé une déclaration de medecin traitant"
        Else
            donnees = donnees & vbCrLf & "pas de medecin traitant"
        End If
        ' Only the new state is written here, not an "old -> new" pair.
        If valeursAComparer.ancienMedecinTraitant <> pasDeClef Then
            If difference Then differencesText = differencesText & vbCrLf
            If pasDeClef Then
                differencesText = differencesText & "signé une déclaration de medecin traitant"
            Else
                differencesText = differencesText & "plus de medecin traitant"
            End If
            difference = True
        End If

        donnees = donnees & vbCrLf & "regime : " & accesAdr.ADR_regime
        If accesAdr.ADR_assure.Fields(VITALE_CODE_REGIME) <> valeursAComparer.regime Then
            If difference Then differencesText = differencesText & vbCrLf
            differencesText = differencesText & "regime : " & valeursAComparer.regime & " -> " & accesAdr.ADR_regime
            difference = True
        End If
        donnees = donnees & vbCrLf & "caisse gestionnaire : " & accesAdr.ADR_caisse
        If accesAdr.ADR_assure.Fields(VITALE_CAISSE_GESTIONNAIRE) <> valeursAComparer.caisse Then
            If difference Then differencesText = differencesText & vbCrLf
            differencesText = differencesText & "caisse gestionnaire : " & valeursAComparer.caisse & " -> " & accesAdr.ADR_caisse
            difference = True
        End If
        donnees = donnees & vbCrLf & "centre gestionnaire : " & accesAdr.ADR_centre
        If accesAdr.ADR_assure.Fields(VITALE_CENTRE_GESTIONNAIRE) <> valeursAComparer.centre Then
            If difference Then differencesText = differencesText & vbCrLf
            differencesText = differencesText & "centre gestionnaire : " & valeursAComparer.centre & " -> " & accesAdr.ADR_centre
            difference = True
        End If
        donnees = donnees & vbCrLf & "code gestion : " & accesAdr.ADR_code_gestion
        If accesAdr.ADR_assure.Fields(VITALE_CODE_GESTION) <> valeursAComparer.codeGestion Then
            If difference Then differencesText = differencesText & vbCrLf
            differencesText = differencesText & "code gestion : " & valeursAComparer.codeGestion & " -> " & accesAdr.ADR_code_gestion
            difference = True
        End If

        donnees = donnees & vbCrLf & "situation particulière : " & accesAdr.getSituationParticuliereText(accesAdr.ADR_codeSituationParticuliere)
        ' The comparison uses the VITALE_SERVICE_AMO field, and both sides are turned into
        ' readable text through getSituationParticuliereText.
        If accesAdr.ADR_beneficiaire.Fields(VITALE_SERVICE_AMO) <> valeursAComparer.situationParticuliere Then
            If difference Then differencesText = differencesText & vbCrLf
            differencesText = differencesText & "situation particulière : " & accesAdr.getSituationParticuliereText(valeursAComparer.situationParticuliere) & " -> " & accesAdr.getSituationParticuliereText(accesAdr.ADR_codeSituationParticuliere)
            difference = True
        End If

        Dim debut As String
        Dim fin As String
        ' Periods are 1-based. A count of 0 adds no line. 01/01/1800 and 31/12/3999 act as open
        ' bounds, the same defaults informationsMiseAJourAdr uses for missing dates. The debut
        ' test comes first, so a period open at both ends prints "droits jusqu'au 31/12/3999".
        For i = 1 To accesAdr.ADR_nbPerAmo
            debut = cvdatejjmmaaaa(accesAdr.ADR_perdAmo(i).Fields(0))
            fin = cvdatejjmmaaaa(accesAdr.ADR_perdAmo(i).Fields(1))
            If debut = "01/01/1800" Then
                donnees = donnees & vbCrLf & "droits jusqu'au " & fin
            ElseIf fin = "31/12/3999" Then
                donnees = donnees & vbCrLf & "droits à partir du " & debut
            Else
                donnees = donnees & vbCrLf & "droits du " & debut & " au " & fin
            End If
        Next i
        donnees = donnees & vbCrLf & "couverture : "
        For i = 1 To accesAdr.ADR_nbPerCc
            debut = cvdatejjmmaaaa(accesAdr.ADR_percc(i).Fields(0))
            fin = cvdatejjmmaaaa(accesAdr.ADR_percc(i).Fields(1))

            ' A date header is written only when at least one bound is set. A fully open period
            ' lists its ald/situation line directly under "couverture : ".
            If debut <> "01/01/1800" Or fin <> "31/12/3999" Then
                If debut = "01/01/1800" Then
                    donnees = donnees & vbCrLf & "jusqu'au " & fin & ":"
                ElseIf fin = "31/12/3999" Then
                    donnees = donnees & vbCrLf & "partir du " & debut & ":"
                Else
                    donnees = donnees & vbCrLf & "du " & debut & " au " & fin & ":"
                End If
            End If
            donnees = donnees & vbCrLf & vbTab & "ald : " & accesAdr.ADR_percc(i).Fields(2) & " situation : " & accesAdr.ADR_percc(i).Fields(3)
        Next i

        If accesAdr.ADR_organismeAT.Length > 0 Then
            donnees = donnees & vbCrLf & "organisme AT : " & accesAdr.ADR_organismeAT
        End If
        Dim at As String
        ' Each accident entry is formatted by getDonnesAt with its 1-based index.
        For i = 1 To accesAdr.ADR_nbAt
            at = getDonnesAt(accesAdr.ADR_accidentTravail, i)
            donnees = donnees & vbCrLf & "AT : " & at

        Next i
        Return difference
    End Function

    ''' <summary>
    ''' The accident bloc holds three fields per entry, at id_at*3, id_at*3+1 and id_at*3+2. For
    ''' example, id_at 1 reads Fields 3, 4 and 5, and id_at 2 reads Fields 6, 7 and 8. Normally
    ''' returns "field0 field1 du jj/mm/aaaa".
    ''' </summary>
    Public Function getDonnesAt(ByRef accidentTravail As SSVBloc, ByVal id_at As Integer) As String
        Dim dateAt As String
        Dim annee As String
        Dim jour As String
        Dim mois As String
        ' The third field is padded to 6 digits, then rearranged. An 8-digit value AAAAMMJJ
        ' becomes "JJ/MM/AAAA". A value of 6 digits or fewer leaves the Mid(…,7,2) part empty, so
        ' IsDate fails and the first branch below is taken.
        dateAt = Mid(VB6.Format(accidentTravail.Fields(id_at * 3 + 2), "000000"), 7, 2) & "/" _
            & Mid(VB6.Format(accidentTravail.Fields(id_at * 3 + 2), "000000"), 5, 2) & "/" _
            & Left(VB6.Format(accidentTravail.Fields(id_at * 3 + 2), "000000"), 4)
        dateAt = VB6.Format(dateAt, "dd/mm/yyyy")
        ' The first branch is taken when the second field is "01" or the rebuilt date is not
        ' valid. The value is then padded to 9 digits: year is digits 1-2, month digits 3-4, day
        ' digits 5-6, and the whole 9-digit number is also shown after "n°".
        If accidentTravail.Fields(id_at * 3 + 1) = "01" Or Not IsDate(dateAt) Then
            jour = Mid(VB6.Format(accidentTravail.Fields(id_at * 3 + 2), "000000000"), 5, 2) 'attention: y'a des gars qui sont encore nés un 32
            mois = Mid(VB6.Format(accidentTravail.Fields(id_at * 3 + 2), "000000000"), 3, 2)
            ' A two-digit month above 20 is brought back by 20. For example, "23" becomes 3.
            If (mois > 20) Then
                mois = mois - 20
            End If
            annee = Left(VB6.Format(accidentTravail.Fields(id_at * 3 + 2), "000000000"), 2)
            Return accidentTravail.Fields(id_at * 3) & " " & accidentTravail.Fields(id_at * 3 + 1) & " n° " & VB6.Format(accidentTravail.Fields(id_at * 3 + 2), "000000000") & " du " & VB6.Format(jour & "/" & mois & "/" & annee, "dd/mm/yyyy")
        Else

            Return accidentTravail.Fields(id_at * 3) & " " & accidentTravail.Fields(id_at * 3 + 1) & " du " & dateAt
        End If
    End Function

    ''' <summary>
    ''' donneesAMC always describes the organisme currently in accesAdr. differenceText is cleared
    ''' first, so it is empty whenever False is returned. Cases: both identifiers empty returns
    ''' False. Old empty and new present returns True with a "déclaré" text. Old present and
    ''' different (including a new empty one) returns True with "old -&gt; new". Equal identifiers
    ''' return False.
    ''' </summary>
    Public Function differencesDeComplementaireSante(ByRef differenceText As String, ByRef donneesAMC As String, ByRef valeursAComparer As parametresDifferencesADRStructure) As Boolean
        differenceText = ""
        If accesAdr.ADR_AMC_OrganismeComplementaire.Length = 0 Then
            donneesAMC = "Pas d'organisme complementaire"
        Else
            donneesAMC = "organisme complementaire : identifiant = " & accesAdr.ADR_AMC_OrganismeComplementaire
            ' Only these two identifiers get a label suffix, "(AME)" or "(AME complémentaire)".
            ' The same suffixes are applied to both sides of the difference text below.
            If accesAdr.ADR_AMC_OrganismeComplementaire = "75500025" Then
                donneesAMC = donneesAMC & "(AME)"
            End If
            If accesAdr.ADR_AMC_OrganismeComplementaire = "75500017" Then
                donneesAMC = donneesAMC & "(AME complémentaire)"
            End If

        End If
        If valeursAComparer.identAncienneMut.Length = 0 Then

            If accesAdr.ADR_AMC_OrganismeComplementaire.Length = 0 Then
                'pas de difference
                Return False
            Else
                differenceText = "organisme complementaire déclaré : identifiant = " & accesAdr.ADR_AMC_OrganismeComplementaire
                If (accesAdr.ADR_AMC_OrganismeComplementaire = "75500025") Then
                    differenceText = differenceText & "(AME)"
                End If
                If (accesAdr.ADR_AMC_OrganismeComplementaire = "75500017") Then
                    differenceText = differenceText & "(AME complémentaire)"
                End If
                Return True
            End If
        Else
            If accesAdr.ADR_AMC_OrganismeComplementaire <> valeursAComparer.identAncienneMut Then
                differenceText = "organisme complementaire : " & valeursAComparer.identAncienneMut
                If valeursAComparer.identAncienneMut = "75500017" Then
                    differenceText = differenceText & "(AME complémentaire)"
                End If
                If valeursAComparer.identAncienneMut = "75500025" Then
                    differenceText = differenceText & "(AME)"
                End If
                differenceText = differenceText & " -> " & accesAdr.ADR_AMC_OrganismeComplementaire
                If (accesAdr.ADR_AMC_OrganismeComplementaire = "75500025") Then
                    differenceText = differenceText & "(AME)"
                End If
                If (accesAdr.ADR_AMC_OrganismeComplementaire = "75500017") Then
                    differenceText = differenceText & "(AME complémentaire)"
                End If
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Takes a snapshot of the stored card values for the beneficiary at currentAdrBeneficiaire,
    ''' then delegates to the overload that takes the structure.
    ''' </summary>
    Private Function informationsMiseAJourAdr() As Boolean

        Dim valeursAComparer As New parametresDifferencesADRStructure
        valeursAComparer.nomDeFamille = VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_NOM_PATRO)
        valeursAComparer.nomUsuel = VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_NOM_USUEL)
        valeursAComparer.prenom = VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_PRENOM)
        valeursAComparer.qualite = Format(VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_QUALITE), "00")
        Dim clefAbsente As Boolean
        clefAbsente = True
        Dim clef As String
        clef = VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_RUF_AMO)
        ' Same rule as in differencesGénérales: empty or starting with "1" gives False. This keeps
        ' ancienMedecinTraitant comparable with the new value.
        If clef.Length = 0 Or Left(clef, 1) = "1" Then clefAbsente = False
        valeursAComparer.ancienMedecinTraitant = clefAbsente
        ' Régime, caisse, centre and code gestion come from the assure bloc, not from the
        ' beneficiary, so they are shared by all beneficiaries.
        valeursAComparer.regime = VITALE.assure.Fields(VITALE_CODE_REGIME)
        valeursAComparer.caisse = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
        valeursAComparer.centre = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
        valeursAComparer.codeGestion = VITALE.assure.Fields(VITALE_CODE_GESTION)
        valeursAComparer.situationParticuliere = VITALE.benef(currentAdrBeneficiaire).Fields(VITALE_SERVICE_AMO)
        Dim maintenant As Date
        maintenant = Now
        Dim ancienIndexAmo As Integer
        ancienIndexAmo = -1
        Dim g As Integer
        Dim debut As Date
        Dim fin As Date
        Dim nbPerdAmoUtile As Integer
        nbPerdAmoUtile = VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle
        debut = "01/01/1800"
        fin = "31/12/3999"
        ' debut and fin are reset on each pass, so a missing date falls back to an open bound
        ' instead of carrying over the previous period's value.
        For g = 1 To VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle
            Dim perdMutu As SSVBloc
            Dim mut As SSVBloc
            perdMutu = VITALE.cbenef(currentAdrBeneficiaire).perdmut(g)
            mut = VITALE.cbenef(currentAdrBeneficiaire).mutuelle(g)
            debut = "01/01/1800"
            fin = "31/12/3999"
            ' The Nothing check must come before Length, because reading Length on Nothing would
            ' throw.
            If Not perdMutu.Fields(VITALE_MUT_DEBUTDROITS) Is Nothing Then
                If perdMutu.Fields(VITALE_MUT_DEBUTDROITS).Length > 0 Then
                    debut = cvdatejjmmaaaa(perdMutu.Fields(VITALE_MUT_DEBUTDROITS))
                Else
                    debut = "01/01/1800"
                End If
            End If
            If Not perdMutu.Fields(VITALE_MUT_FINDROITS) Is Nothing Then
                If perdMutu.Fields(VITALE_MUT_FINDROITS).Length > 0 Then
                    fin = cvdatejjmmaaaa(perdMutu.Fields(VITALE_MUT_FINDROITS))
                Else
                    fin = "31/12/3999"
                End If
            End If

            ' A difference of 0 or less means debut is today or earlier, and 0 or more on fin
            ' means fin is today or later. If several periods cover today, the last one wins
            ' because the loop keeps overwriting ancienIndexAmo.
            If DateDiff(DateInterval.Day, maintenant, debut) <= 0 Then
                If DateDiff(DateInterval.Day, maintenant, fin) >= 0 Then
                    ancienIndexAmo = g
                End If
            End If
        Next g


        Dim ancienneMutuelle As String
        ancienneMutuelle = ""
        ' When no period covers today, the index stays -1 and the identifier stays "".
        ' differencesDeComplementaireSante treats that as no previous organisme.
        If ancienIndexAmo >= 0 Then
            ancienneMutuelle = VITALE.cbenef(currentAdrBeneficiaire).mutuelle(ancienIndexAmo).Fields(VITALE_MUT_IDENT)
        End If
        valeursAComparer.identAncienneMut = ancienneMutuelle
        Dim ancienIndexAmo2 As Integer
        ancienIndexAmo2 = -1
        Dim ald As String
        ald = ""
        Dim situation As String
        situation = ""
        ' The variables are preset to -1, "" and "" before the call, and whatever they hold
        ' afterwards is stored. The structure's ancienIndexAmo therefore comes from this call, not
        ' from the mutuelle loop above.
        lireLesAnciennesValeurs(ancienIndexAmo2, ald, situation)
        valeursAComparer.ancienAld = ald
        valeursAComparer.ancienneSituation = situation
        valeursAComparer.ancienIndexAmo = ancienIndexAmo2


        Return informationsMiseAJourAdr(valeursAComparer)

    End Function

    ''' <summary>
    ''' Clears all six flags on frmDifferencesAdr, then each check sets its own flag and text.
    ''' Returns True if the general, mutuelle, AMO or couverture checks differ. differencesCritiques
    ''' is set without changing the result.
    ''' </summary>
    Public Function informationsMiseAJourAdr(ByRef valeursAComparer As parametresDifferencesADRStructure) As Boolean
        Dim difference As Boolean
        difference = False
        frmDifferencesAdr.differencesGenerales = False
        frmDifferencesAdr.differencesMutuelle = False
        frmDifferencesAdr.differencesAssuranceMaladie = False
        frmDifferencesAdr.differencesCouverture = False
        frmDifferencesAdr.differencesAt = False
        frmDifferencesAdr.differencesCritiques = False
        Dim differenceText As String
        Dim donnees As String
        Dim difference_aux As Boolean
        donnees = ""
        differenceText = ""
        difference_aux = differencesGénérales(differenceText, donnees, valeursAComparer)
        If difference_aux Then
            frmDifferencesAdr.differencesGenerales = True
            frmDifferencesAdr.differencesGeneralesText = differenceText
            difference = True
        End If
        ' The full listing is stored even when nothing differs.
        frmDifferencesAdr.donneesADRAMOText = donnees

        ' differenceText is not cleared here because differencesDeComplementaireSante clears it
        ' itself.
        donnees = ""
        difference_aux = differencesDeComplementaireSante(differenceText, donnees, valeursAComparer)
        If difference_aux Then
            frmDifferencesAdr.differencesMutuelle = True
            frmDifferencesAdr.differencesMutuelleText = differenceText
            difference = True
        End If
        frmDifferencesAdr.donneesADRAMCText = donnees

        ' Flags a change only when the old and new rights disagree. For example, an old index of
        ' -1 with ADR_DroitsAMO True gives "Droits AMO à la Date de Référence", while an index of
        ' 0 or more with False gives the "Pas de Droits" text.
        If (valeursAComparer.ancienIndexAmo < 0 And accesAdr.ADR_DroitsAMO) Or (valeursAComparer.ancienIndexAmo >= 0 And Not accesAdr.ADR_DroitsAMO) Then
            frmDifferencesAdr.differencesAssuranceMaladie = True
            If valeursAComparer.ancienIndexAmo < 0 And accesAdr.ADR_DroitsAMO Then
                frmDifferencesAdr.differencesAssuranceMaladieText = "Droits AMO à la Date de Référence"
            Else
                frmDifferencesAdr.differencesAssuranceMaladieText = "Pas de Droits AMO à la Date de Référence!"
            End If
            difference = True
        End If
        ' Set whenever the ADR shows no AMO rights, whatever the old values were.
        If Not accesAdr.ADR_DroitsAMO Then
            frmDifferencesAdr.differencesCritiques = True
            frmDifferencesAdr.differencesCritiquesText = "Pas de droits AMO!"
        End If
        ' When both codes differ, the two labels are joined by a line break, giving "droits ALD"
        ' followed by "difference de situation".
        If valeursAComparer.ancienAld <> accesAdr.ADR_codeAld Or valeursAComparer.ancienneSituation <> accesAdr.ADR_codeSituation Then
            differenceText = ""
            If valeursAComparer.ancienAld <> accesAdr.ADR_codeAld Then
                differenceText = "droits ALD"
            End If
            If valeursAComparer.ancienneSituation <> accesAdr.ADR_codeSituation Then
                If differenceText <> "" Then
                    differenceText = differenceText & vbCrLf
                End If
                differenceText = differenceText & "difference de situation"
            End If
            frmDifferencesAdr.differencesCouverture = True
            frmDifferencesAdr.differencesCouvertureText = differenceText
            difference = True
        End If
        Return difference
    End Function


End Module
