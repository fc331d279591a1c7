' Compares the card data of the current beneficiary against values saved at the last ADR update,
' and builds readable texts of both the current data and the changes found.
' informationsMiseAJourAdr drives the check. It clears the module-level difference flags, calls
' differencesGénérales and differencesDeComplementaireSante, then checks AMO rights and
' ALD/situation, storing each result text in module-level strings. Most of the compared data sits
' in module-level ADR_ fields that initializeADRStructuresFromVitale and
' initializeADRMutuelleFromVitale fill from VITALE for currentAdrBeneficiaire; with useADR False
' they fill the parallel ADR_VITALE_ fields instead. lireLesAnciennesValeurs reads from VITALE the
' AMO period index and the ALD/situation values in force today.
Imports System.Runtime.CompilerServices
Imports FSESV
Imports Microsoft.VisualBasic.Compatibility

Partial Module vbcartevitale


    ''' <summary>
    ''' Returns True as soon as any compared field differs, but always walks every field, so donnees
    ''' ends up as the full description. differencesText holds only the changed fields, each shown
    ''' as stored value -&gt; current value. Both ByRef outputs are overwritten, not appended to, so
    ''' the caller's previous contents are lost. Reads ADR_beneficiaire, ADR_assure, ADR_perdAmo,
    ''' ADR_percc and ADR_accidentTravail, which initializeADRStructuresFromVitale(True) fills.
    ''' </summary>
    Private Function differencesGénérales(ByRef differencesText As String, ByRef donnees As String, ByRef valeursAComparer As structures_publiques_cartevitale.parametresDifferencesADRStructure) As Boolean
        Dim returnValue As Boolean = False
        'retourne VRAI si la MAJ de l'ADR est pertinent avec les différences constatées
        differencesText = ""
        donnees = "nom de famille : " & ADR_infos.nomFamille
        ' The test uses the raw card field, while the displayed "after" value comes from
        ' ADR_infos.
        If ADR_beneficiaire.Fields(VITALE_NOM_PATRO) <> valeursAComparer.nomDeFamille Then
            returnValue = True
            differencesText &= "nom de famille : " & valeursAComparer.nomDeFamille & " -> " & ADR_infos.nomFamille
        End If
        donnees &= vbNewLine & "nom usuel : " & ADR_infos.nomUsuel
        If ADR_beneficiaire.Fields(VITALE_NOM_USUEL) <> valeursAComparer.nomUsuel Then
            ' returnValue doubles as "something already written", so vbNewLine goes only between
            ' entries and never before the first one.
            If (returnValue = True) Then
                differencesText &= vbNewLine
            End If
            returnValue = True
            differencesText &= "nom usuel : " & valeursAComparer.nomUsuel & " -> " & ADR_infos.nomUsuel
        End If
        donnees &= vbNewLine & "prénom : " & ADR_infos.prenom
        If ADR_beneficiaire.Fields(VITALE_PRENOM) <> valeursAComparer.prenom Then
            If (returnValue = True) Then
                differencesText &= vbNewLine
            End If
            differencesText &= "prénom : " & valeursAComparer.prenom & " -> " & ADR_infos.prenom
            returnValue = True
        End If
        donnees &= vbNewLine & "qualite : " & ADR_infos.qualite
        ' Padding to two digits lets a one-digit card value such as 1 match a stored "01".
        If Format(ADR_beneficiaire.Fields(VITALE_QUALITE), "00") <> valeursAComparer.qualite Then
            If (returnValue = True) Then
                differencesText &= vbNewLine
            End If
            differencesText &= "qualite : " & valeursAComparer.qualite & " -> " & ADR_infos.qualite
            returnValue = True
        End If
        donnees &= vbNewLine & "date de naissance : " & cvdatejjmmaaaa(ADR_infos.dateDeNaissance)
        donnees &= vbNewLine & "rang de naissance : " & ADR_infos.rang
        donnees &= vbNewLine & "nir beneficiaire: " & ADR_beneficiaire.Fields(VITALE_NIR_CERTIFIE) & " cle : " & ADR_beneficiaire.Fields(VITALE_CLE_NIR_CERTIFIE)
        donnees &= vbNewLine & "nir assure: " & ADR_assure.Fields(VITALE_NUMERO_IMMAT) & " cle : " & ADR_assure.Fields(VITALE_CLE_MATRICULE)
        Dim medecinTraitantAutorise As Boolean = True

        ' The doctor flag is False when the RUF AMO field is empty or starts with "1", and True
        ' otherwise. It is then compared as a Boolean against the stored ancienMedecinTraitant.
        If ((ADR_beneficiaire.Fields(VITALE_RUF_AMO).Length = 0) Or (Left(ADR_beneficiaire.Fields(VITALE_RUF_AMO), 1) = "1")) Then
            medecinTraitantAutorise = False
        End If
        If medecinTraitantAutorise Then
            donnees &= vbNewLine & "signé une déclaration de medecin traitant"
        Else
            donnees &= vbNewLine & "pas de medecin traitant"
        End If

        ' In this case the change text shows only the new state, not the stored -> current arrow
        ' used by the other fields.
        If valeursAComparer.ancienMedecinTraitant <> medecinTraitantAutorise Then
            If (returnValue = True) Then
                differencesText &= vbNewLine
            End If
            If medecinTraitantAutorise Then
                differencesText &= "signé une déclaration de medecin traitant"
            Else
                differencesText &= "plus de medecin traitant"
            End If
            returnValue = True
        End If
        donnees &= vbNewLine & "regime : " & ADR_infos.regime
        If ADR_assure.Fields(VITALE_CODE_REGIME) <> valeursAComparer.regime Then
            If (returnValue = True) Then
                differencesText &= vbNewLine
            End If
            differencesText &= "regime : " & valeursAComparer.regime & " -> " & ADR_infos.regime
            returnValue = True
        End If
        donnees &= vbNewLine & "caisse gestionnaire : " & ADR_infos.caisse
        If ADR_assure.Fields(VITALE_CAISSE_GESTIONNAIRE) <> valeursAComparer.caisse Then
            If (returnValue = True) Then
                differencesText &= vbNewLine
            End If
            differencesText &= "caisse gestionnaire : " & valeursAComparer.caisse & " -> " & ADR_infos.caisse
            returnValue = True
        End If
        donnees &= vbNewLine & "centre gestionnaire : " & ADR_infos.centre
        If ADR_assure.Fields(VITALE_CENTRE_GESTIONNAIRE) <> valeursAComparer.centre Then
            If (returnValue = True) Then
                differencesText &= vbNewLine
            End If
            differencesText &= "centre gestionnaire : " & valeursAComparer.centre & " -> " & ADR_infos.centre
            returnValue = True
        End If
        donnees &= vbNewLine & "code gestion : " & ADR_infos.code_gestion
        If ADR_assure.Fields(VITALE_CODE_GESTION) <> valeursAComparer.codeGestion Then
            If (returnValue = True) Then
                differencesText &= vbNewLine
            End If
            differencesText &= "code gestion : " & valeursAComparer.codeGestion & " -> " & ADR_infos.code_gestion
            returnValue = True
        End If
        donnees &= vbNewLine & "situation particulière : " & getSituationParticuliereText(ADR_infos.codeSituationParticuliere)
        ' The raw codes are compared, but both sides are shown through
        ' getSituationParticuliereText.
        If ADR_beneficiaire.Fields(VITALE_SERVICE_AMO) <> valeursAComparer.situationParticuliere Then
            If (returnValue = True) Then
                differencesText &= vbNewLine
            End If
            differencesText &= "situation particulière : " & getSituationParticuliereText(valeursAComparer.situationParticuliere) & " -> " & getSituationParticuliereText(ADR_infos.codeSituationParticuliere)
            returnValue = True
        End If
        ' état des droits
        Dim chaineDateDeb As String
        Dim chaineDateFin As String

        ' Periods are 1-based up to ADR_nbPerAmo. The bounds 01/01/1800 and 31/12/3999 act as "no
        ' start" and "no end", so an open side is left out of the wording.
        For n = 1 To ADR_nbPerAmo
            chaineDateDeb = cvdatejjmmaaaa(ADR_perdAmo(n).Fields(0))
            chaineDateFin = cvdatejjmmaaaa(ADR_perdAmo(n).Fields(1))
            If chaineDateDeb = "01/01/1800" Then
                donnees &= vbNewLine & "droits jusqu'au " & chaineDateFin
            Else
                If chaineDateFin = "31/12/3999" Then
                    donnees &= vbNewLine & "droits à partir du " & chaineDateDeb
                Else
                    donnees &= vbNewLine & "droits du " & chaineDateDeb & " au " & chaineDateFin
                End If
            End If
        Next
        ' état des couvertures
        donnees &= vbNewLine & "couverture : "
        For n = 1 To ADR_nbPerCc
            chaineDateDeb = cvdatejjmmaaaa(ADR_percc(n).Fields(0))
            chaineDateFin = cvdatejjmmaaaa(ADR_percc(n).Fields(1))
            ' A coverage date line is written only when at least one bound is real. The
            ' tab-indented ALD/situation line is written for every period, so an unbounded period
            ' shows just that line under "couverture : ".
            If chaineDateDeb <> "01/01/1800" Or chaineDateFin <> "31/12/3999" Then
                If chaineDateDeb = "01/01/1800" Then
                    donnees &= vbNewLine & "jusqu'au " & chaineDateFin & ":"
                Else
                    If chaineDateFin = "31/12/3999" Then
                        donnees &= vbNewLine & "partir du " & chaineDateDeb & ":"
                    Else
                        donnees &= vbNewLine & "du " & chaineDateDeb & " au " & chaineDateFin & ":"
                    End If
                End If
            End If
            donnees &= vbNewLine & vbTab & "ald : " & ADR_percc(n).Fields(2) & " situation : " & ADR_percc(n).Fields(3)
        Next
        ' The AT organisation is listed only when it is set, while each AT from 1 to ADR_nbAt is
        ' formatted by getDonnesAt.
        If ADR_organismeAT.Length > 0 Then
            donnees &= vbNewLine & "organisme AT : " & ADR_organismeAT
        End If
        For n = 1 To ADR_nbAt
            Dim donnéesAt As String = getDonnesAt(ADR_accidentTravail, n)
            donnees &= vbNewLine & "AT : " & donnéesAt
        Next
        Return returnValue
    End Function

    ''' <summary>
    ''' Each AT takes three consecutive fields starting at id_at*3: a first field, a type-like field
    ''' and a numeric value. For example, id_at 2 reads fields 6, 7 and 8. Returns "first type du
    ''' date", or "first type n° number du date" when the value is not read as a date.
    ''' </summary>
    Public Function getDonnesAt(ByRef accidentTravail As SSVBloc, ByVal id_at As Integer) As String
        'retourne le texte des informations de l'AT N° id_at
        Dim returnValue As String


        ' Reads the value as yyyymmdd digits and reorders them to dd/mm/yyyy: chars 7-8 are the
        ' day, 5-6 the month and 1-4 the year. The "000000" format only left-pads short values.
        Dim chaineDateAt As String = VB6.Format(Mid(VB6.Format(accidentTravail.Fields((id_at * 3) + 2), "000000"), 7, 2) _
            & "/" & Mid(VB6.Format(accidentTravail.Fields((id_at * 3) + 2), "000000"), 5, 2) _
            & "/" & Left(VB6.Format(accidentTravail.Fields((id_at * 3) + 2), "000000"), 4), "dd/mm/yyyy")
        ' When the second field is "01", or the reordered text is not a valid date, the value is
        ' treated as a 9-digit number instead.
        If (accidentTravail.Fields((id_at * 3) + 1) = "01" Or Not IsDate(chaineDateAt)) Then
            'pas de date d'ouverture (certification seulement)
            'forcer un vrai at pour récupérer les bonnes données
            Dim MM As String = Mid(VB6.Format(accidentTravail.Fields((id_at * 3) + 2), "000000000"), 5, 2)
            Dim AA As String = Mid(VB6.Format(accidentTravail.Fields((id_at * 3) + 2), "000000000"), 3, 2)
            ' AA is reduced by 20 when above 20. For example, digits 3-4 of "25" give AA = 5.
            If (AA > 20) Then AA = AA - 20
            Dim CZ As String = Left(VB6.Format(accidentTravail.Fields((id_at * 3) + 2), "000000000"), 2)
            returnValue = accidentTravail.Fields((id_at * 3)) & " " & accidentTravail.Fields((id_at * 3) + 1) & " n° " & VB6.Format(accidentTravail.Fields((id_at * 3) + 2), "000000000") & " du " & VB6.Format(MM & "/" & AA & "/" & CZ, "dd/mm/yyyy")
        Else
            returnValue = accidentTravail.Fields((id_at * 3)) & " " & accidentTravail.Fields((id_at * 3) + 1) & " du " & chaineDateAt
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' The result is set by assigning the function name, and donneesAMC is always set. The result
    ''' is False when there is no organisation at all, or when the current identifier equals the
    ''' stored one. It is True for a newly declared organisation or a changed one. The two
    ''' identifiers checked literally get an "(AME)" or "(AME complémentaire)" suffix in both texts.
    ''' </summary>
    Public Function differencesDeComplementaireSante(ByRef differenceText As String, ByRef donneesAMC As String, ByRef valeursAComparer As structures_publiques_cartevitale.parametresDifferencesADRStructure) As Boolean
        'retourne VRAI si la MAJ de l'ADR est pertinent avec les différences constatées
        differenceText = ""
        If (ADR_infosComplementaires.Num_OrganismeComplementaire.Length = 0) Then
            donneesAMC = "Pas d'organisme complementaire"
        Else
            donneesAMC = "organisme complementaire : identifiant = " & ADR_infosComplementaires.Num_OrganismeComplementaire
            If ADR_infosComplementaires.Num_OrganismeComplementaire = "75500025" Then donneesAMC &= "(AME)"
            If ADR_infosComplementaires.Num_OrganismeComplementaire = "75500017" Then donneesAMC &= "(AME complémentaire)"
        End If

        ' An empty stored identifier means no organisation was known at the last update. Only a
        ' non-empty current identifier then counts as a difference.
        If valeursAComparer.identAncienneMut.Length = 0 Then
            'organisme nouveau
            If (ADR_infosComplementaires.Num_OrganismeComplementaire.Length = 0) Then
                'pas de nouveau organisme et aucun connu
                differencesDeComplementaireSante = False
            Else
                'nouveau organisme
                differenceText = "organisme complementaire déclaré : identifiant = " & ADR_infosComplementaires.Num_OrganismeComplementaire
                If ADR_infosComplementaires.Num_OrganismeComplementaire = "75500025" Then differenceText &= "(AME)"
                If ADR_infosComplementaires.Num_OrganismeComplementaire = "75500017" Then differenceText &= "(AME complémentaire)"

                differencesDeComplementaireSante = True
            End If
        ElseIf ADR_infosComplementaires.Num_OrganismeComplementaire <> valeursAComparer.identAncienneMut Then
            'changement d'organisme complementaire
            differenceText = "organisme complementaire : " & valeursAComparer.identAncienneMut
            ' The old identifier is tagged too. Each identifier matches at most one test, so the
            ' order of the two checks does not change the text.
            If valeursAComparer.identAncienneMut = "75500017" Then differenceText &= "(AME complémentaire)"
            If valeursAComparer.identAncienneMut = "75500025" Then differenceText &= "(AME)"
            differenceText &= " -> " & ADR_infosComplementaires.Num_OrganismeComplementaire
            If ADR_infosComplementaires.Num_OrganismeComplementaire = "75500025" Then differenceText &= "(AME)"
            If ADR_infosComplementaires.Num_OrganismeComplementaire = "75500017" Then differenceText &= "(AME complémentaire)"
            differencesDeComplementaireSante = True
        Else
            'pas de differences
            differencesDeComplementaireSante = False
        End If
    End Function


    ''' <summary>
    ''' Returns True when any of the general, complementary, AMO-rights or ALD/situation checks
    ''' finds a change. The difference flags and texts are module-level, and flags are reset at the
    ''' start of each call. The texts are overwritten only when their check fires, so a text from an
    ''' earlier call can remain while its flag is False.
    ''' </summary>
    Public Function informationsMiseAJourAdr(ByRef valeursAComparer As structures_publiques_cartevitale.parametresDifferencesADRStructure) As Boolean


        Dim aMettreAJourAdr As Boolean = False


        differencesGenerales = False
        differencesMutuelle = False
        differencesAssuranceMaladie = False
        differencesCouverture = False
        differencesAt = False
        differencesCritiques = False


        'verifie les differences entre la dernière MAJ avec la situation de la carte vitale

        Dim donnees As String = ""
        Dim differencesText As String = ""
        ' differencesText is shared between the two calls. Each callee clears it first, so the
        ' complementary check never inherits general differences.
        If (differencesGénérales(differencesText, donnees, valeursAComparer)) Then
            differencesGenerales = True
            differencesGeneralesText = differencesText
            aMettreAJourAdr = True
        End If
        ' The data texts are stored whether or not a difference was found, so callers can always
        ' show the current situation.
        donneesADRAMOText = donnees

        donnees = ""
        If (differencesDeComplementaireSante(differencesText, donnees, valeursAComparer)) Then
            differencesMutuelle = True
            differencesMutuelleText = differencesText
            aMettreAJourAdr = True
        End If
        donneesADRAMCText = donnees

        ' This fires when the rights state flipped. A negative ancienIndexAmo means no AMO period
        ' covered the reference date at the last update; it is then compared with the current
        ' ADR_infos.DroitsAMO.
        If (valeursAComparer.ancienIndexAmo < 0 And ADR_infos.DroitsAMO) Or (valeursAComparer.ancienIndexAmo >= 0 And Not ADR_infos.DroitsAMO) Then
            'pas de droits AMO à la dernière MAJ de l'ADR
            differencesAssuranceMaladie = True
            If (valeursAComparer.ancienIndexAmo < 0 And ADR_infos.DroitsAMO) Then
                differencesAssuranceMaladieText = "Droits AMO à la Date de Référence"
            Else
                differencesAssuranceMaladieText = "Pas de Droits AMO à la Date de Référence!"
            End If
            aMettreAJourAdr = True
        End If
        ' Missing AMO rights are flagged as critical whether or not they changed. This flag alone
        ' does not make the function return True.
        If Not ADR_infos.DroitsAMO Then
            differencesCritiques = True
            differencesCritiquesText = "Pas de droits AMO!"
        End If
        ' Either a changed ALD code or a changed situation triggers an update. When both change,
        ' the text gets two lines.
        If valeursAComparer.ancienAld <> ADR_infos.codeAld Or valeursAComparer.ancienneSituation <> ADR_infos.codeSituation Then
            'differences au niveau des ALD du regime
            Dim differencesCouvText As String = ""
            If valeursAComparer.ancienAld <> ADR_infos.codeAld Then differencesCouvText = "droits ALD"
            If valeursAComparer.ancienneSituation <> ADR_infos.codeSituation Then
                If differencesCouvText <> "" Then differencesCouvText &= vbNewLine
                differencesCouvText &= "difference de situation"
            End If
            differencesCouverture = True
            differencesCouvertureText = differencesCouvText
            aMettreAJourAdr = True
        End If
        Return aMettreAJourAdr

    End Function

    ''' <summary>
    ''' Finds, as of DateTime.Now, the AMO period and the coverage period that are in force for
    ''' currentAdrBeneficiaire in VITALE. Each loop keeps the last matching period. If none matches,
    ''' the ByRef argument keeps whatever value the caller passed in.
    ''' </summary>
    Private Sub lireLesAnciennesValeurs(ByRef ancienIndexAmo As Integer, _
                                        ByRef ancienAld As String, _
                                        ByRef ancienneSituation As String)

        Dim maintenant As DateTime = DateTime.Now

        ' dateFin starts at the far bound because a period whose end field is Nothing keeps the
        ' previous value.
        Dim dateDeb As Date = CDate("01/01/1800")
        Dim dateFin As Date = CDate("31/12/3999")
        ' calculer l'index des droits AMO à la date actuelle
        For i = 1 To VITALE.cbenef(currentAdrBeneficiaire).nbperdamo
            With VITALE.cbenef(currentAdrBeneficiaire).perdamo(i)
                ' A Nothing start field resets to the 1800 bound, like an empty string. A Nothing
                ' end field keeps the date from the previous period rather than the default, while
                ' an empty string resets to the 3999 bound. These two cases are not equivalent.
                If .Fields(0) Is Nothing Then
                    'pas de date de début
                    dateDeb = CDate("01/01/1800")
                Else
                    If .Fields(0).Length() > 0 Then
                        dateDeb = CDate(cvdatejjmmaaaa(.Fields(0)))
                    Else
                        dateDeb = CDate("01/01/1800")
                    End If
                End If
                If .Fields(1) Is Nothing Then
                    'pas de date de fin à l'ouverture
                Else
                    If .Fields(1).Length() > 0 Then
                        dateFin = CDate(cvdatejjmmaaaa(.Fields(1)))
                    Else
                        dateFin = CDate("31/12/3999")
                    End If
                End If
                ' Both bounds are inclusive by day: the start must be today or earlier and the end
                ' today or later.
                If (DateDiff(DateInterval.Day, maintenant, dateDeb) <= 0) AndAlso (DateDiff(DateInterval.Day, maintenant, dateFin) >= 0) Then
                    ancienIndexAmo = i
                End If
            End With
        Next i
        ' calcul des infirmations d'ald
        Dim dateDebut As Date = CDate("01/01/1800")
        Dim dateFinCouverture As Date = CDate("31/12/3999")
        For i = 1 To VITALE.cbenef(currentAdrBeneficiaire).nbpercc
            With VITALE.cbenef(currentAdrBeneficiaire).percc(i)
                If .Fields(0) Is Nothing Then
                    'pas de date de début
                    dateDebut = CDate("01/01/1800")
                Else
                    If .Fields(0).Length() > 0 Then
                        dateDebut = CDate(cvdatejjmmaaaa(.Fields(0)))
                    Else
                        dateDebut = CDate("01/01/1800")
                    End If
                End If
                ' Unlike the AMO loop, a Nothing end field here always resets to the far bound, so
                ' coverage periods never inherit an end date.
                If .Fields(1) Is Nothing Then
                    'pas de date de fin à l'ouverture
                    dateFinCouverture = CDate("31/12/3999")
                Else
                    If .Fields(1).Length() > 0 Then
                        dateFinCouverture = CDate(cvdatejjmmaaaa(.Fields(1)))
                    Else
                        dateFinCouverture = CDate("31/12/3999")
                    End If
                End If
                If (DateDiff(DateInterval.Day, maintenant, dateDebut) <= 0) AndAlso (DateDiff(DateInterval.Day, maintenant, dateFinCouverture) >= 0) Then
                    ' Fields 2 and 3 of the matching coverage period hold the ALD code and
                    ' situation that informationsMiseAJourAdr later compares with
                    ' ADR_infos.codeAld and codeSituation.
                    ancienAld = .Fields(2)
                    ancienneSituation = .Fields(3)
                End If
            End With
        Next i
        For i = 1 To VITALE.cbenef(currentAdrBeneficiaire).nbdonneescomp
            With VITALE.cbenef(currentAdrBeneficiaire).donneescomp(i)
            End With
        Next i
    End Sub

    ''' <summary>
    ''' With useADR True, this fills the ADR complementary-cover fields from the current beneficiary
    ''' in VITALE. Otherwise it fills the ADR_VITALE_ set and also records the supporting-document
    ''' value from facfse.
    ''' </summary>
    Public Sub initializeADRMutuelleFromVitale(ByVal useADR As Boolean)
        If useADR Then

            ADR_infosComplementaires.nbPerMutuelle = VITALE.cbenef(currentAdrBeneficiaire).nbPerMutuelle
            ADR_infosComplementaires.mutuelles = VITALE.cbenef(currentAdrBeneficiaire).mutuelle
            ADR_infosComplementaires.permuts = VITALE.cbenef(currentAdrBeneficiaire).perdmut

            ADR_nbrufcomp = VITALE.cbenef(currentAdrBeneficiaire).nbrufcomp
            ADR_rufcomp = VITALE.cbenef(currentAdrBeneficiaire).rufcomp

        Else
            ADR_VITALE_nbPerMutuelle = VITALE.cbenef(currentAdrBeneficiaire).nbPerMutuelle
            ADR_VITALE_mutuelles = VITALE.cbenef(currentAdrBeneficiaire).mutuelle
            ADR_VITALE_permuts = VITALE.cbenef(currentAdrBeneficiaire).perdmut

            ADR_VITALE_nbrufcomp = VITALE.cbenef(currentAdrBeneficiaire).nbrufcomp
            ADR_VITALE_rufcomp = VITALE.cbenef(currentAdrBeneficiaire).rufcomp

            ADR_VITALE_pieceJustifAMC = facfse.ident.cc.piecejustif
        End If
    End Sub
    ''' <summary>
    ''' With useADR True, this loads the beneficiary, insured person, AMO family, AMO and coverage
    ''' periods and work-accident block that differencesGénérales reads. It must therefore run
    ''' before informationsMiseAJourAdr. With False, the same data goes to the ADR_VITALE_ fields
    ''' and the ADR_ set is left untouched.
    ''' </summary>
    Public Sub initializeADRStructuresFromVitale(ByVal useADR As Boolean)
        If useADR Then
            ' currentAdrBeneficiaire selects both the benef entry and the matching cbenef entry,
            ' so it must already point at the intended beneficiary.
            ADR_beneficiaire = VITALE.benef(currentAdrBeneficiaire)
            ADR_assure = VITALE.assure
            ADR_amoFamille = VITALE.amofamille
            ADR_nbPerAmo = VITALE.cbenef(currentAdrBeneficiaire).nbperdamo
            ADR_perdAmo = VITALE.cbenef(currentAdrBeneficiaire).perdamo

            ADR_accidentTravail = VITALE.accidenttravail

            ADR_nbPerCc = VITALE.cbenef(currentAdrBeneficiaire).nbpercc
            ADR_percc = VITALE.cbenef(currentAdrBeneficiaire).percc
        Else
            ADR_VITALE_beneficiaire = VITALE.benef(currentAdrBeneficiaire)
            ADR_VITALE_assure = VITALE.assure
            ADR_VITALE_amoFamille = VITALE.amofamille
            ADR_VITALE_nbPerAmo = VITALE.cbenef(currentAdrBeneficiaire).nbperdamo
            ADR_VITALE_perdAmo = VITALE.cbenef(currentAdrBeneficiaire).perdamo

            ADR_VITALE_accidentTravail = VITALE.accidenttravail

            ADR_VITALE_nbPerCc = VITALE.cbenef(currentAdrBeneficiaire).nbpercc
            ADR_VITALE_percc = VITALE.cbenef(currentAdrBeneficiaire).percc
        End If
    End Sub


End Module
