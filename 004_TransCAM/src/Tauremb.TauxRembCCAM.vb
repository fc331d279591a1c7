Option Compare Text
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module Tauremb
	
	'TauxRemb- Version: 187 date: 18/01/2016
	'27/06/03 version 52 modifs apportées :
	'    - aucune pour la date paiem
	'11/12/03 version 52 modifs SCF theraflu et articles L115
	'16/12/03 - modif taux transat hors oo
	'17/12/03 - modif taux transat
	'11/03/04 - modif TauxInd - tauxt03, tauxSCFCpl, TauxSCF
	'11/03/04 - modif taux regimepatient<>1 et provision de Tx tauxfse1058
	'11/03/04 - modif nature d'assurance forcee MOnoPartiteHosp
	'10/05/04 v73 modif refus CMU
	'    - creation tauxFse1059  pour regime patient 55 et refu CMU sur honoraires
	'22/07/04 v74 All
	'modif FSE1049 se rapporte à des indemnites de chômage -> taux=0 + just fct de saisie reg-gestion + format de °la variable regimepatient longint) + taux FSE 1018 29/09/04 V 79 modif FSE 1082 mono + TR & appel NC modif taux FSE 1021 pour exo=N et absence date de remboursement lunetterie
	'30/12/04 V80 modif taux et codes just FSE 1056 et 157 transat + retour nc par defaut au regroupement  DE si cc et ald + taux établis par FSE 1041 pour al + 1029 pour forfait grossesse
	'09/03/2005V81 modif taux 1075 hono affilé sal et verif cc d'exo avant ouverture en 1100 gest
	'15/03/2005 v82 Forfait hospitalier à 32 dans FSE 1041 tauxsp
	'30/03/05 v83 correction tauxremb C5 en C5x - correction taux pour 1047 et autre verif cmu
	'Février 2006- V 86 modif SCF theraflu sur fse1046 et FSE 1049
	'30/06/2006 - V87 debut gestion CCAM -
	'29/08/06 : V88 - debut gestion de la tablette CCAM-
	'04/04/2008 - V 91 modifs calcul taux - fse1056 et 1057 -fse 1020 -fse 1072
	'06/08/2008V92 correction FSE 1031
	'8/12/2008 V93 correction 1020 pour C3C/C3X /C2C/c2x /C3X2 et verif Nat ass manquante
	'07/01/2009 avenant 19 Assurance maternité
	'15/02/09 - V94 Assurance maternité, et droit correction n° 298 optique et options suivantes
	'04/02/2011 - V99 remise en place gestion code 50 avec atdeter zoomé avt édit - modif code 17 FSE 1045
	'17/03/2011 - V99C modif regles pour provision en 1044
	'01/04/2011 - V99E modif regles pour provision en 1044 et utilisation provision en 1045
	'01/07/2011 - V99G correction utilisation provision et mettre fse 1056=zoom=F57 sinon 1044=zoom
	'15/09/2011 - V99I tauxt 02 -> régime 02: 100% AT / régime06 :80% / codeF13=6 (ajouter)
	'25/11/2011 v99K -> tauxt 03 plus de 100% COLOP toujours à -4 / ajout des verif date autorisé
	'25/11/2011 v99L -> modif prise de 50 donc ajouter les date depuis 2010 de generation de tx à 50 sur vbcartecps
	'12/05/2012 v99m -> correction agent/justicatif - 1058/1017 et F13=4 par defaut et implant v009
	'16/03/2013 - V2.0 - gestion cs c3c cmu c2c  sans en comparaison passé
	'10/06/2013 - V2.2 - correction cas c3t et c couv<>cs   modif 50 et 51 + retour code sp policea + codeF13=8 auto hors zoom F12=ASS (tc1)
	'07/10/2013 - V2.2d - prise en compte du mode saisie depuis le jumelage (mode=2)
	'03/07/2014 - V2.5D Integration tiers payants
	'08/08/2014 - V2.8 code aux phar / resc +> SMUH6 / gestion tiers payant mono - ajout test specia 25
	'26/10/2014 - V2.8d Modif controle retour code tc1 car invalidité à 80 en tc1
	'04/02/2015 - V2.9a Modif d'un test concernant un accord de gestion, confirmé avec le gestionnaire
	'27/02/2015 - V2.9b Modif -1 cmu le 08/02 en fonction des accords du titulaire avec le gessionnaire au lieu de specialité=31 pour 3ème montant
	'04/08/2015 V2.9c Modif controle date de prestation
    '18/01/2016 V2.9d Modif Niveau/Couverture MaTernite (15 ou 24)
	
	'***Parametres : E=nc assurance ; S=NC Automate   Res=Retour Code
	'type de prestations bases remboursements   codes justification          tauxMaladieAt
	
	'RemCC & RemALD 'O'=Oui 'N'=Non  RemACC (accord) 'N' (pas d'accord) 'A'=accord de la cpam
	'typprest : codes prestations : A=actes de la NGAP , B=biologie,D=dentaire,H=honoraires,O=correct optique,P=medicaments,R=resultats optique
	' type de soins : 00 = pas de cote ; 01 = maladie ; 02 = at ; 03 = ass ; 04 = gratuit ; 05 = convalescent ; 05 = maternite ; 08 = cure ; 20 = frais funer
	'Codes erreurs : -100 RemRg not numeric or = 0 ; -200 RemTypResc non reconnu ; -300 RemSpecia Non numerique ou = 0 ;
	'codes just & taux : 0 ; /tableau de correspondance dans la doc : tauxremb.xls ; Year(RemDatExec) ; RemRg ; RemSpecia ; TauxSCF ; TauxSCFCpl ; TauxSCFCN

    ''' <summary>
    ''' Returns 1 when a rate is set. Returns -2 for an unknown prescription type, -4 for a regime
    ''' outside 1 to 99 and -6 for an unknown specialty. Any other negative comes from a helper. The
    ''' rate comes back in taux and the justification code in codjustifCCAM.
    ''' </summary>
    Public Function tauxrembCCAM(ByRef regimepatient As Short, ByRef typresc As String, ByRef specia As String, ByRef remcc As String, ByRef remald As String, ByRef remacc As String, ByRef remdatexec As Object, ByRef remdatnai As String, ByRef remdatpresc As Object, ByRef datfac As Object, ByRef remdatderprest As Object, ByRef acteisole As Object, ByRef prestaremb As String, ByRef prestaCCAM As Boolean, ByRef baseremb_CCAM As Double, ByRef baserembhorsforfait_CCAM As Double, ByRef baserembthAMO_CCAM As Double, ByRef remcoeffk As Object, ByRef rembudget As Object, ByRef remactexo As Object, ByRef remtraitexo As Object, ByRef remtrentej As Object, ByRef taux As Short, ByRef tauxcom As Object, ByRef codjustifCCAM As Object, ByRef rangacte As Object, ByRef ligneacte As Object, ByRef codeJustifModifie As Boolean, ByRef regroupementCCAM As String, ByRef baserembforcee As Object) As Short
		
        Dim justif_fse1043, justift02, justift03, code_justifprec As Short
        Dim i As Date
        Dim tauxt02, tauxTC2TC3, tauxt50 As Short
        Dim rcod_65 As String = ""
        Dim justificatif As String = ""
        Dim taux_fse1043, tauxt03, taux_Prestaprec, rangcodeF13 As Short

        If prestaCCAM Then
            ' Short path, taken only when the user changed the justification code and the act
            ' exists at the execution date.
            If codeJustifModifie And CCAM_ActeExiste(remdatexec, prestaremb) Then
                ' A non-"0" code keeps the rate the caller passed in, unless baserembforcee is
                ' set. In that case execution falls through to the full calculation below.
                If codjustifCCAM <> "0" Then
                    If baserembforcee Then
                    Else
                        tauxrembCCAM = 1 : GoTo sortie
                    End If
                Else
                    ' traitt7 fills tauxt02 and justift02. A result of -8 means the regroupement
                    ' code is not recognised.
                    res = traitt7(regimepatient, typresc, remdatexec, regroupementCCAM, tauxt02, justift02)
                    'Si code regroupement CCAM non reconnu
                    If res = -8 Then
                        MsgBox("Le code regroupement CCAM ne permet pas de déterminer le taux de remboursement de base")
                        ' Returns without setting tauxrembCCAM, so the caller gets 0 with taux at
                        ' 70.
                        taux = 70 : Exit Function
                    Else
                        taux = tauxt02
                    End If
                    ' This path exits before resultatCRPCEN, so the CRPCEN uplift has to be
                    ' applied here as well.
                    If regimepatient = 10 Then
                        taux = ajoutetauxCRPCEN(taux, Trim(regroupementCCAM))
                    End If
                    tauxrembCCAM = 1 : Exit Function
                End If
            End If
        End If

        ' Module-level copies, rewritten on every full calculation.
        wregimpat = regimepatient
        wcodcouv = remcc
        ' These parameters are ByRef, so an empty value is also replaced by "N" in the caller's
        ' variable.
        If remald = "" Then remald = "N"
        If remacc = "" Then remacc = "N"
        If Not IsNumeric(wregimpat) Then tauxrembCCAM = -4 : Exit Function
        '-400 Si le regimepatient n'est pas numeric ou = 0             1039
        If wregimpat = 0 Or wregimpat > 99 Then tauxrembCCAM = -4 : Exit Function

        ' D and B pass this check but have no case in the Select below. Unless an earlier rule
        ' ends the calculation, they return -2.
        If typresc <> "A" And typresc <> "R" And typresc <> "H" And typresc <> "D" And typresc <> "B" Then tauxrembCCAM = -2 : Exit Function
        '-200  Si le Code Nomenclature n'est Pas reconnu    1035
        If Not IsNumeric(specia) Then tauxrembCCAM = -6 : Exit Function
        ' Zero in any form, such as "0" or "00", counts as an unidentified specialty.
        If CDbl(specia) = 0 Then tauxrembCCAM = -6 : Exit Function   '-6 specialite non identifiée
        '-300 Si la specialité n'est pas un numeric ou = 0

        taux = 0 : tauxt03 = 0 : taux_Prestaprec = 0 : taux_fse1043 = 0 : tauxt02 = 0 : tauxrembCCAM = 0
        'Nature d'assurance maladie (en cas de possible codes J=ALD / V=BMI / 4 accident / 5 convalescent / 7 maternite non accident
        'on ventile alors sur le code prestation
        res = rech_date_AMO(remdatexec, remdatpresc, datfac, typresc, specia, acteisole, remdatderprest, i, regimepatient) : If res < 0 Then tauxrembCCAM = res : Exit Function 'rech date de remboussement par professionnel de sante
        'date de remboursement pour la recherche d'assurance - indifferente
        wcodcouv = ""
        'recherche de la nature d'assurance sécu
        res = tauxassurance(wregimpat, typresc, wcodcouv, remald, remacc, i, remdatnai, remtrentej, prestaremb, remcoeffk, rembudget, remactexo, remtraitexo, taux_fse1043, taux_Prestaprec, tauxt02, justif_fse1043, code_justifprec, justift02) : If res < 0 Then tauxrembCCAM = res : Exit Function

        ' Every GoTo sortie skips resultatCRPCEN, so rates ending here never receive the CRPCEN
        ' uplift.
        If taux_fse1043 = 100 Then 'remboursement à 100%
            taux = taux_fse1043 : codjustifCCAM = justif_fse1043 : tauxrembCCAM = 1 : GoTo sortie
        ElseIf mControlesCCAM.TC1(remdatexec, prestaremb, tauxt50, justificatif) Then
            taux = tauxt50 : codjustifCCAM = justificatif : tauxrembCCAM = 1 : GoTo sortie
        Else
            If codjustifCCAM = "R" Then codjustifCCAM = 0
            '**RECHERCHE DU AUX COMPL : PASSAGE ICI VU QU'IL HONORAIRES NON REMBOURSES PAR UNE MUTUELLE PEUVENT ETRE REMBOURSES PAR UNE CPAM
            res = tauxindiv(regimepatient, typresc, remcc, remald, remacc, i, Trim(regroupementCCAM), specia, tauxt03, tauxcom, justift03) : If res < 0 Then tauxrembCCAM = res : Exit Function
            'recherche du taux de prise en charge des frais medicaux apres qu'AMO ait réglé OU pour informer l'assure qu'au dela de sa part,
            'l'assurance complementaire executera la prise en charge...
            If tauxt03 = -1 Then
                ' A tauxt03 of -1 means no coverage: the rate becomes 0 but the justification from
                ' tauxindiv is kept.
                taux = 0 : codjustifCCAM = justift03 : tauxrembCCAM = 1 : GoTo sortie
            Else
                ' A 100% complementary rate is taken at once only outside maternity and accident.
                ' Otherwise the tie rule at the first comparison below can let the maternity or
                ' accident rate win.
                If tauxt03 = 100 And Strfse.facfse.ident.matfse <> "O" And Strfse.facfse.ident.acctfse <> "O" Then
                    taux = tauxt03 : codjustifCCAM = justift03 : tauxrembCCAM = 1 : GoTo sortie
                ElseIf mControlesCCAM.TC2TC3(rangacte, vbcartecps.situcps(vbcartecps.situec).Fields(12), remdatexec, prestaremb, prestaCCAM, baseremb_CCAM, baserembhorsforfait_CCAM, baserembthAMO_CCAM, tauxTC2TC3, rcod_65) Then
                    taux = tauxTC2TC3 : codjustifCCAM = rcod_65 : tauxrembCCAM = 1 : GoTo sortie
                Else
                    Select Case typresc
                        Case "R"
                            '*** RECHERCHE DE PRESTATION SURVENANT APRES LA PRESTATION PRINCIPALE : JUMELAGE SPECIFIQUE
                            res = tauxprescrip(wregimpat, typresc, wcodcouv, remald, remacc, i, remdatnai, remtrentej, Trim(regroupementCCAM), remcoeffk, rembudget, remactexo, remtraitexo, taux_fse1043, taux_Prestaprec, tauxt02, justif_fse1043, code_justifprec, justift02)
                            ' An unknown regroupement here is not an error. It defaults to 70%
                            ' with justification 0 and the calculation continues.
                            If res = -8 Then
                                res = 0 : tauxt02 = 70 : justift02 = 0
                            End If
                            If res < 0 Then tauxrembCCAM = res : GoTo sortie
                        Case "A", "H"
                            Select Case specia
                                ' specia is compared with numbers, so it is converted before
                                ' matching and "024" matches 24.
                                Case 24, 26, 27, 28, 29, 50
                                    '*** RECHERCHE DES AUX PHARMA
                                    res = tauxauxphar(wregimpat, typresc, wcodcouv, remacc, i, remdatnai, prestaremb, rembudget, remactexo, remtraitexo, remtrentej, taux_fse1043, taux_Prestaprec, tauxt02, justif_fse1043, code_justifprec, justift02)
                                    If res < 0 Then tauxrembCCAM = res : GoTo sortie
                                Case Else
                                    tauxrembCCAM = -6 : GoTo sortie
                            End Select
                        Case Else
                            tauxrembCCAM = -2 : GoTo sortie
                    End Select

                    ' An incoming "R" or "C" forces 100% and still goes through the CRPCEN uplift.
                    ' For example, ADP gives 170.
                    If codjustifCCAM = "R" Or codjustifCCAM = "C" Then
                        taux = 100 : GoTo resultatCRPCEN
                    End If
                    ' The code received from the caller is kept before it is overwritten, so the
                    ' tauxt02 branch can restore it.
                    rangcodeF13 = Val(codjustifCCAM)
                    taux = tauxt03 : codjustifCCAM = justift03

                    ' The highest rate wins. On a tie, taux_fse1043 wins only for maternity or
                    ' accident. taux_Prestaprec must be strictly higher. tauxt02 wins a tie only
                    ' when the FSE is neither validated nor without Vitale card.
                    If taux_fse1043 > taux Or (taux_fse1043 = taux And (Strfse.facfse.ident.matfse = "O" Or Strfse.facfse.ident.acctfse = "O")) Then
                        taux = taux_fse1043 : codjustifCCAM = justif_fse1043
                    End If
                    If taux_Prestaprec > taux Then
                        taux = taux_Prestaprec : codjustifCCAM = code_justifprec
                    End If
                    If tauxt02 > taux Or (tauxt02 = taux And Strfse.facfse.ident.fsevalid <> "O" And Strfse.facfse.ident.fsesansvitale = False) Then
                        taux = tauxt02
                        If Strfse.facfse.ident.fsevalid <> "O" Then 'renseigner le droit n'a pas été renseigné par l'agent
                            If Strfse.facfse.ident.fsesansvitale Then
                            Else
                                ' With no justification from tauxt02, an incoming code of 1, 3, 4,
                                ' 5, 6, 7 or 9 is kept. Codes 1, 3, 4, 5, 6 and 7 force 100% and
                                ' code 9 forces 80%. For example, tauxt02 = 70 with incoming code
                                ' 9 gives 80% and code 9.
                                If justift02 = 0 And (rangcodeF13 = 1 Or rangcodeF13 = 3 Or rangcodeF13 = 4 Or rangcodeF13 = 5 Or rangcodeF13 = 6 Or rangcodeF13 = 7 Or rangcodeF13 = 9) Then
                                    codjustifCCAM = rangcodeF13
                                    If codjustifCCAM = 4 Or codjustifCCAM = 3 Or codjustifCCAM = 1 Or codjustifCCAM = 5 Or rangcodeF13 = 6 Or codjustifCCAM = 7 Then taux = 100
                                    If codjustifCCAM = 9 Then taux = 80
                                Else
                                    codjustifCCAM = justift02
                                End If
                            End If
                        Else
                            codjustifCCAM = justift02
                        End If
                    End If
                End If
            End If
        End If

' Reached by falling through or from the "R"/"C" jump.
resultatCRPCEN:
        'on tient compte de la particularite des assures affilies à la CRPCEN
        'suite à la circulaire CRPCEN du 08/03/06
        If regimepatient = 10 Then
            taux = ajoutetauxCRPCEN(taux, Trim(regroupementCCAM))
        End If
        tauxrembCCAM = 1

sortie:

    End Function
    ''' <summary>
    ''' Adds 70 points for the five regroupements listed, so 70 becomes 140 and 100 becomes 170.
    ''' Option Compare Text makes the match case-insensitive.
    ''' </summary>
    Public Function ajoutetauxCRPCEN(ByRef tauxorigine As Object, ByRef regroup As Object) As Short
        'Gestion de la particularite CRPCEN aui font passer l'AMO à 150%
        Select Case regroup
            Case "ADP", "PFM", "PFE", "PDA", "TOR"
                Return tauxorigine + 70
            Case Else
                Return tauxorigine
        End Select
    End Function
	''' <summary>
	''' Reverses ajoutetauxCRPCEN only above 100. 170 becomes 100, while exactly 100 is left as it
	''' is even for a listed regroupement.
	''' </summary>
	Public Function enlevetauxCRPCEN(ByRef tauxorigine As Object, ByRef regroup As Object) As Short
		'Gestion de la particularite CRPCEN aui font passer l'AMO à 150%
		If tauxorigine > 100 Then
			Select Case regroup
				Case "ADP", "PFM", "PFE", "PDA", "TOR"
					enlevetauxCRPCEN = tauxorigine - 70
				Case Else
					enlevetauxCRPCEN = tauxorigine
			End Select
		Else
			enlevetauxCRPCEN = tauxorigine
		End If
	End Function
    ''' <summary>
    ''' The key code is padded to 5 digits. The first digit selects the ALD check and the last 4
    ''' digits are the eyewear code. For example, 21601 with ALD "O" gives 100% with justification
    ''' 4. With ALD "N" it gives 100% with justification 5. 1600 becomes "01600" and gives 70% with
    ''' justification 0.
    ''' </summary>
    Public Function traitt162(ByRef t162regimpat As Object, ByRef t162typs As Object, ByRef t162cc As Object, ByRef t162ald As Object, ByRef t162acc As Object, ByRef t162date As Object, ByRef t162presta As Object, ByRef t162specia As Object, ByRef tauxt162 As Object, ByRef justt162 As Object) As Short

        Dim codespecia3 As New VB6.FixedLengthString(1)
        Dim codeLunette As New VB6.FixedLengthString(4)

        codespecia3.Value = Microsoft.VisualBasic.Left(VB6.Format(t162cc, "00000"), 1)    'recuperation de la 1ere position du code cle
        codeLunette.Value = Microsoft.VisualBasic.Right(VB6.Format(t162cc, "00000"), 4)    'recuperation des 4 dernieres positions du code cle

        Select Case codespecia3.Value
            Case "1", "2", "3"
                ' Leaving the function here returns 0 with tauxt162 and justt162 unchanged.
                If t162ald = "" Then MsgBox("Les Soins sont-ils en rapport avec l'ALD ?") : Exit Function
                Select Case t162ald
                    Case "O"
                        tauxt162 = 100 : justt162 = 4S : traitt162 = 1 : Exit Function
                    Case "N"

                    Case Else
                        ' -12 means the ALD answer is neither "O" nor "N". -7 below means an
                        ' unknown first digit or eyewear code.
                        tauxt162 = 0 : justt162 = 0 : traitt162 = -12 : Exit Function
                End Select

            Case "0"

            Case Else
                tauxt162 = 0 : justt162 = 0 : traitt162 = -7 : Exit Function
        End Select

        Select Case codeLunette.Value
            Case "1600"
                tauxt162 = 70 : justt162 = 0S : traitt162 = 1 : Exit Function
            Case "1601", "1602", "1603"
                tauxt162 = 100 : justt162 = 5S : traitt162 = 1 : Exit Function
            Case Else
                tauxt162 = 0 : justt162 = 0 : traitt162 = -7
        End Select
    End Function
End Module
