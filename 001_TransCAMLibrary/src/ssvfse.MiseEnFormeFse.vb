' Turns the entered care sheet data (facfse, saisiefse) into one list of typed blocks per sheet,
' checks that list through the FISISV_SRT entry zone and stores it under the sheet number.
' mise_en_forme_fse drives the work: it checks the fields, applies the forcing parameters and
' computes the bases and the sheet count. Then, for each sheet, it rebuilds the shared fsessv
' array and its index indfsessv through the header and line builders, runs the control and stores
' the result. The mef_11xx functions each append one header block through ajouteindfsessv, reading
' module-wide state (situcps(situec), bloc1cps, VITALE, indicefse), so that state must be set
' before they run.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Win32
Imports System.Windows.Forms
Partial Public Module ssvfse


    '**************************************************************************************************
    Function mise_en_forme_fse() As Short


        'limite pour la ccam une ligne par acte
        Dim R As Short
        Dim retour As String
        Dim smge As Boolean
        Dim index As Integer

        '--------------------------------------------------------------------------
        'Mise en forme des informations pour le passage de la fse en dre
        '--------------------------------------------------------------------------


        nbgroup18xx = 0
        ' The group counters are summed against the 500 limit after each sheet; nb17101720 is set
        ' to zero only here in this function, so the rounding inside the line loop uses its
        ' running value.
        nbgroup17101720 = 0
        nbgroup1610 = 0
        nbgroup16201630 = 0
        nbgroup2100 = 0
        nb17101720 = 0
        controleprov = False
        controledef = True


        Dim svboiteinfo As Boolean
        ' Information messages are switched off during the field check and restored afterwards
        ' whatever its result, so controlechampsfse runs without message boxes.
        svboiteinfo = STSaffichageInformation
        STSaffichageInformation = False
        R = controlechampsfse()
        STSaffichageInformation = svboiteinfo
        ' A negative check result stops the function before any forcing, calculation or storage is
        ' done.
        If R < 0 Then
            mise_en_forme_fse = -1
            Exit Function
        End If


        'on va regarder s'il fait un forcage
        'on regarde le forcage du param FORCAGE
        If interface_entree_generale_librairie.LireParametre(bdd, "FORCAGET", "") = "1" Then
            'on renseigne le cumul
            If encoursagrement = 1 Then
                MsgBox("Forcage facture T")
            End If

            ' Each forcing parameter set to "1" adds its letter through ajouteforcageAMO. The six
            ' checks are independent, so several letters can be added, in the order T, N, A, U, W,
            ' Z. The message only appears when encoursagrement is 1.
            ajouteforcageAMO("T")
        End If

        If interface_entree_generale_librairie.LireParametre(bdd, "FORCAGEN", "") = "1" Then
            'on renseigne le cumul
            If encoursagrement = 1 Then
                MsgBox("Forcage facture N")
            End If

            ajouteforcageAMO("N")

        End If
        If interface_entree_generale_librairie.LireParametre(bdd, "FORCAGEA", "") = "1" Then
            'on renseigne le cumul
            If encoursagrement = 1 Then
                MsgBox("Forcage facture A")
            End If

            ajouteforcageAMO("A")

        End If
        If interface_entree_generale_librairie.LireParametre(bdd, "FORCAGEU", "") = "1" Then
            'on renseigne le cumul
            If encoursagrement = 1 Then
                MsgBox("Forcage facture U")
            End If

            ajouteforcageAMO("U")

        End If
        If interface_entree_generale_librairie.LireParametre(bdd, "FORCAGEW", "") = "1" Then
            'on renseigne le cumul
            If encoursagrement = 1 Then
                MsgBox("Forcage facture W")
            End If

            ajouteforcageAMO("W")

        End If
        If interface_entree_generale_librairie.LireParametre(bdd, "FORCAGEZ", "") = "1" Then
            'on renseigne le cumul
            If encoursagrement = 1 Then
                MsgBox("Forcage facture Z")
            End If

            ajouteforcageAMO("Z")

        End If


        'Calcul de la Base de Remboursement Hors Dépassement et du Montant par Taux de remboursement

        Call calculbasetauxremb()

        'calcul du nombre de feuilles
        Call calcul_nombre_fse(True)
		dernieremiseenforme = True

		' One pass per sheet counted by calcul_nombre_fse; indicefse selects both the coverage in
		' facfse.ident.couvfse and the storage key in nofse.
		For indicefse = 1 To nombrefse
			creation_stockage_fse()
			' The handler is armed only after the storage record exists, so the error path can
			' delete that record; an error raised before the first pass reaches this line is not
			' caught here.
			On Error GoTo erreurstockagefse

			'on commence par créer l'indicefsessv car il a besoin d'avoir une valeur
			indfsessv = -1

			' The block list and its index are reset for each sheet, so no block from a previous
			' sheet is sent or stored again.
			ReDim fsessv(0)

			R = mise_en_forme_debut_fse(False)
			If R < 0 Then
				mise_en_forme_fse = R
				Exit Function
			End If

			'on vérifie si l'on a un acte de smg
			If facfse.ident.SMGfse = "O" Or (facfse.ident.acctfse = "O" And facfse.ident.regime_accident_de_travail = "08") Then
				'on verifie ici epour le smg s'il faut l'envoyer au regime de base ou altern

				R = calcul_montants_smg(True)

			End If

			' Totals and group counters are reset per sheet, because mef_1910 and the 500-group
			' limit work on a single sheet.
			noprest = 0
			montantf1910 = 0
			montantr1910 = 0
			montanta1910 = 0
			montantc1910 = 0
			montanttf1910 = 0
			cumulforfaitdentaire = 0
			nbgroup1610 = 0
			nbgroup18xx = 0
			nbgroup16201630 = 0
			nbgroup17101720 = 0
			nbgroup2100 = 0
			' Scans the 202 entry lines; only lines whose ALD flag and situation equal the current
			' sheet's coverage are formatted into this sheet.
			For indfse1 = 0 To 201

				If saisiefse(indfse1).couvertureligne.ald = facfse.ident.couvfse(indicefse).ald And saisiefse(indfse1).couvertureligne.situation = facfse.ident.couvfse(indicefse).situation Then
					wdenombrement = 0
					wnombrez080 = 0
					wmontZ1Z2 = 0
					wcoefz1z2 = 0
					wqteZ080 = 0
					wmontZ080 = 0

					' prestfac holds indices into facfse.prest; the walk stops at the first empty
					' prestation or after index 201.
					If saisiefse(indfse1).prestasaisie <> "" Then
						indfse2 = 0
						While facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> ""

							If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> "" Then

								'idoc 275127
								'lors de la mise en forme controler si c'est un codage CCAM faire une condition si codage CCAM différent de "2"
								smge = False
								' For CCAM acts, the local CCAM-9 table is queried with a 3100
								' criterion. A 3118 answer whose first field is "2" marks the act
								' as SMG, which lets it through the parcours test below even when
								' its parcours status differs from the sheet's.
								If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then
									Dim critereCCAM As New GroupeSV
									Dim typce As New GroupeSV
									critereCCAM.TypeDeGroupe = 3100
									critereCCAM.NombreDeChamps = 1
									critereCCAM(0) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed
									typce = RechercherValeurCCAMLocal("CCAM-9", "Type d'acte", False, critereCCAM)


									If typce IsNot Nothing AndAlso typce.TypeDeGroupe = 3118 AndAlso typce(0) = "2" Then
										smge = True
										'cet acte va partir dans les actes smg
									End If

								End If
								' An act goes to this sheet when its parcours status matches (or
								' it is SMG) and its coverage matches. prestaCCAM chooses between
								' CCAM and NGAP formatting, and IDIK formatting follows in both
								' cases; any negative result aborts with that same code.
								If (actepatientsoumisparcours(indfse1, indfse2) = facfse.ident.couvfse(indicefse).soumisparcours Or smge) And saisiefse(indfse1).couvertureligne.ald = facfse.ident.couvfse(indicefse).ald And saisiefse(indfse1).couvertureligne.situation = facfse.ident.couvfse(indicefse).situation Then
									'on verifie si l'on traite un acte CCAM
									If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then
										R = mise_en_forme_ligne_fse_CCAM(False)
										If R < 0 Then
											mise_en_forme_fse = R
											Exit Function
										End If
									Else
										R = mise_en_forme_ligne_fse_NGAP(False)
										If R < 0 Then
											mise_en_forme_fse = R
											Exit Function
										End If
									End If

									R = mise_en_forme_ligne_fse_IDIK(False)
									If R < 0 Then
										mise_en_forme_fse = R
										Exit Function
									End If

								End If
							End If
							indfse2 = indfse2 + 1
							If indfse2 > 201 Then
								Exit While
							End If
						End While


						' Rounds up to groups of five: 7 gives Int(11 / 5) = 2 groups, 5 gives 1
						' and 0 gives 0.
						nbgroup17101720 = nbgroup17101720 + Int((nb17101720 + 4) / 5)
					End If


				End If


			Next indfse1

			'tres important les actes SMG viennent en premiere ligne
			'ATTENTION ce n'est plus forcément en première ligne des actes Smg avant non valable suivant les évolutions
			'on met d'abord les smg à charge rp

			If facfse.ident.SMGfse = "O" Then

				'on vérifie si on est en présence d'un acte de S.M.G
				If facfse.ident.SMGSDR And facfse.prestSMGR.presta_Renamed <> "" Then

					' When SMGfse is "O", the reimbursed SMG line (SMGSDR) and then the
					' non-reimbursed one (SMGSDNR) are each added if flagged and their prestation
					' is filled.
					R = mise_en_forme_ligne_fse_SMG(False, facfse.ident.SMGDATR, facfse.prestSMGR)
					If R < 0 Then
						mise_en_forme_fse = R
						Exit Function
					End If
				End If


				If facfse.ident.SMGSDNR And facfse.prestSMGNR.presta_Renamed <> "" Then

					R = mise_en_forme_ligne_fse_SMG(False, facfse.ident.SMGDATNR, facfse.prestSMGNR)
					If R < 0 Then
						mise_en_forme_fse = R
						Exit Function
					End If
				End If


			End If
			' A work accident under regime 08 without SMGfse adds only the reimbursed SMG line.
			If facfse.ident.SMGfse <> "O" And (facfse.ident.acctfse = "O" And facfse.ident.regime_accident_de_travail = "08") Then

				'on vérifie si on est en présence d'un acte de S.M.G
				If facfse.ident.SMGSDR And facfse.prestSMGR.presta_Renamed <> "" Then

					R = mise_en_forme_ligne_fse_SMG(False, facfse.ident.SMGDATR, facfse.prestSMGR)
					If R < 0 Then
						mise_en_forme_fse = R
						Exit Function
					End If
				End If


			End If


			'on commence par ajouter la ligne de facturation
			montanttf1910 = totalcompfac

			' mef_1910 builds the billing line from the accumulated totals, which is why
			' montanttf1910 is set to totalcompfac just before.
			R = mef_1910()

			If R < 0 Then
				mise_en_forme_fse = R
				Exit Function
			End If

			' The five group counters together may not exceed 500 for one sheet; above that the
			' sheet is refused with -1.
			If nbgroup1610 + nbgroup18xx + nbgroup16201630 + nbgroup17101720 + nbgroup2100 > 500 Then
				Dim lg As String
				lg = " Trop de données dans la FSE"
				interface_entree_generale_librairie.Log(lg)
				MsgBox(" Trop de données dans la FSE")
				mise_en_forme_fse = -1
				Exit Function
			End If

			'controle de la feuille de soins
			ret = FISISV_SRT_CommencerZoneEntree()
			' Every block built so far is serialized by SSVBloc2Buffer and fed, in list order,
			' into a freshly opened entry zone.
			For index = 0 To indfsessv
				If fsessv(index).FieldsCount <> 16 Then
					retour = SSVBloc2Buffer(fsessv(index))
					ret = FISISV_SRT_CompleterZoneEntree(retour, Len(SSVBloc2Buffer(fsessv(index))))
				Else
					retour = SSVBloc2Buffer(fsessv(index))
					ret = FISISV_SRT_CompleterZoneEntree(retour, Len(SSVBloc2Buffer(fsessv(index))))
				End If
			Next index
			'ajout de la ligne de facturation si le smg est facturé
			'ajouter 3500
			Dim bloc3500 As SSVBloc
			' A one-field 3500 block carries the executing fund padded to three digits (1 becomes
			' "001") and closes the zone. It is not added to fsessv, so it is not part of the
			' stored list.
			ReDim bloc3500.Fields(0)
			bloc3500.FieldsCount = 1
			bloc3500.Type = 3500
			bloc3500.Fields(0) = VB6.Format(CAISSEEXECUTANT, "000")
			retour = SSVBloc2Buffer(bloc3500)
			ret = FISISV_SRT_CompleterZoneEntree(retour, Len(SSVBloc2Buffer(bloc3500)))


			'FON 5027
			ret = FISISV_SRT_ControleComplet()

			' Any nonzero result from the complete control is logged, passed to TrapSSVError and
			' aborts with -1 before the sheet is stored.
			If ret <> 0 Then
				Dim LIGNE As String
				LIGNE = "Erreur controle complet FSE CCAM " & VB6.Format(ret, "#######0")
				interface_entree_generale_librairie.Log(LIGNE)
				TrapSSVError(ret, -1, "")
				mise_en_forme_fse = -1
				Exit Function
			End If


			' For SMG sheets, the zone is filled again after the control with the same blocks and
			' the 3500 block.
			If facfse.ident.SMGfse = "O" Then


				ret = FISISV_SRT_CommencerZoneEntree()
				For index = 0 To indfsessv
					retour = SSVBloc2Buffer(fsessv(index))
					ret = FISISV_SRT_CompleterZoneEntree(retour, Len(SSVBloc2Buffer(fsessv(index))))
				Next index
				'ajout de la ligne de facturation si le smg a été facturé
				'ajouter 3500
				ReDim bloc3500.Fields(0)
				bloc3500.FieldsCount = 1
				bloc3500.Type = 3500
				bloc3500.Fields(0) = VB6.Format(CAISSEEXECUTANT, "000")
				retour = SSVBloc2Buffer(bloc3500)
				ret = FISISV_SRT_CompleterZoneEntree(retour, Len(SSVBloc2Buffer(bloc3500)))

			End If

			' An empty type 0 block with no fields is appended after the last real block, then the
			' whole list is stored under the current sheet number.
			indfsessv = ajouteindfsessv(indfsessv)
			fsessv(indfsessv).Fields = New String(0) {}
			fsessv(indfsessv).FieldsCount = 0
			fsessv(indfsessv).Type = 0


			' On a storage failure, the cursor is reset, the error is logged and shown, and the
			' function returns -1.
			If Not Stocker(bdd, "stockage", facfse.ident.nofse(indicefse), fsessv) Then
				Cursor.Current = Cursors.Default
				Call interface_entree_generale_librairie.Log("Erreur stockage")
				MsgBox("Erreur stockage")
				mise_en_forme_fse = -1
				Exit Function
			End If


		Next indicefse

		' Reached only when every sheet has been formatted, controlled and stored.
		mise_en_forme_fse = 1
		On Error GoTo 0
		Exit Function

' A runtime error raised after the handler was armed lands here. The current sheet's stored record
' is deleted and -1 is returned; sheets stored in earlier passes are kept.
erreurstockagefse:

		Dim lignelog As String
		lignelog = "Erreur lors de la mise en forme de la feuille de soins." & Chr(10) & Chr(13) & "Le nombre d'actes est peut-être trop important !"
		Call interface_entree_generale_librairie.Log(lignelog)
		MsgBox(lignelog)
		SupprimerStockage(bdd, "stockage", facfse.ident.nofse(indicefse))

		mise_en_forme_fse = -1
	End Function


	''' <summary>
	''' Appends the six-field 1110 block and returns 1. It holds the sheet number padded to nine
	''' digits (1234 becomes "000001234"), natop, the sheet date, and the first character of the
	''' current situation's first field. That field must not be empty, since Asc raises an error on
	''' an empty string.
	''' </summary>
	Function mef_1110()

		'ligne 1110
		'FSE
		indfsessv = ajouteindfsessv(indfsessv)
		fsessv(indfsessv).Fields = New String(5) {}
		fsessv(indfsessv).FieldsCount = 6
		fsessv(indfsessv).Type = 1110
		fsessv(indfsessv).Fields(0) = VB6.Format(facfse.ident.nofse(indicefse), "000000000")
		fsessv(indfsessv).Fields(1) = facfse.ident.natop
		fsessv(indfsessv).Fields(2) = VB6.Format(facfse.ident.datfse, "yyyymmdd0000")

		fsessv(indfsessv).Fields(3) = Chr(Asc(situcps(situec).Fields(0)))
		fsessv(indfsessv).Fields(4) = ""
		fsessv(indfsessv).Fields(5) = ""
		mef_1110 = CShort(1)

	End Function


	''' <summary>
	''' Appends the 1120 block with FieldsCount 14, so only indices 0 to 13 are filled and sent;
	''' returns 1.
	''' </summary>
	Function mef_1120()

		'ligne 1120

		indfsessv = ajouteindfsessv(indfsessv)
		fsessv(indfsessv).Fields = New String(14) {}
		fsessv(indfsessv).FieldsCount = 14
		fsessv(indfsessv).Type = 1120
		' In replacement mode, the first four fields carry the replacement's identity. Otherwise
		' they come from situation fields 8 and 9 and the upper-cased name fields of bloc1cps.
		If moderemplacement = 1 Then
			fsessv(indfsessv).Fields(0) = identremplace
			fsessv(indfsessv).Fields(1) = cleidentremplace
			fsessv(indfsessv).Fields(2) = nomremplace
			fsessv(indfsessv).Fields(3) = prenomremplace
		Else
			fsessv(indfsessv).Fields(0) = situcps(situec).Fields(8)
			fsessv(indfsessv).Fields(1) = situcps(situec).Fields(9)
			fsessv(indfsessv).Fields(2) = interface_entree_generale_librairie.ucasejc(bloc1cps.Fields(5))
			fsessv(indfsessv).Fields(3) = interface_entree_generale_librairie.ucasejc(bloc1cps.Fields(6))
		End If
		fsessv(indfsessv).Fields(4) = situcps(situec).Fields(12)
		' Padded to two digits: "3" becomes "03".
		fsessv(indfsessv).Fields(5) = VB6.Format(situcps(situec).Fields(13), "00")
		fsessv(indfsessv).Fields(6) = situcps(situec).Fields(14)
		fsessv(indfsessv).Fields(7) = situcps(situec).Fields(15)
		fsessv(indfsessv).Fields(8) = situcps(situec).Fields(16)
		fsessv(indfsessv).Fields(9) = situcps(situec).Fields(17)
		fsessv(indfsessv).Fields(10) = situcps(situec).Fields(18)
		' Field 11 is "S" only when situation field 1 is "01" or "1"; any other value, empty
		' included, gives "L".
		If situcps(situec).Fields(1) = "01" Or situcps(situec).Fields(1) = "1" Then
			fsessv(indfsessv).Fields(11) = "S"
		Else
			fsessv(indfsessv).Fields(11) = "L"
		End If
		' Fields 12 and 13 are filled only when bloc1cps field 1 is "6" or "8": the first ten
		' characters of field 2 and the first character of field 3. Otherwise both are empty.
		If bloc1cps.Fields(1) = "6" Or bloc1cps.Fields(1) = "8" Then
			fsessv(indfsessv).Fields(12) = Left(bloc1cps.Fields(2), 10)
			fsessv(indfsessv).Fields(13) = Mid(bloc1cps.Fields(3), 1, 1)
		Else
			fsessv(indfsessv).Fields(12) = ""
			fsessv(indfsessv).Fields(13) = ""
		End If


		mef_1120 = CShort(1)
	End Function


	Function mef_1130()

		'ligne 1130

		indfsessv = ajouteindfsessv(indfsessv)
		fsessv(indfsessv).Fields = New String(8) {}
		fsessv(indfsessv).FieldsCount = 9
		fsessv(indfsessv).Type = 1130
		fsessv(indfsessv).Fields(0) = VITALE.assure.Fields(VITALE_TYPE_IDENTIFICATION)
		fsessv(indfsessv).Fields(1) = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
		' Val accepts an empty or non-numeric key and gives "00"; "7" becomes "07".
		fsessv(indfsessv).Fields(2) = VB6.Format(Val(VITALE.assure.Fields(VITALE_CLE_MATRICULE)), "00")
		'selection de l'ayant droit
		fsessv(indfsessv).Fields(3) = VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)
		fsessv(indfsessv).Fields(4) = VITALE.benef(benec).Fields(VITALE_RANG_GEMELLAIRE)
		fsessv(indfsessv).Fields(5) = VITALE.benef(benec).Fields(VITALE_QUALITE)
		'idoc 583686
		If facfse.ident.codeCouvertureRenseigne = True And facfse.ident.fseTLA = False Or (facfse.ident.avecAdr) Then
			fsessv(indfsessv).Fields(6) = facfse.ident.couvfse(indicefse).ald
			'idoc 583686
			fsessv(indfsessv).Fields(7) = VB6.Format(facfse.ident.couvfse(indicefse).situation, "0000")
		ElseIf facfse.ident.fsesansvitale = True Or facfse.ident.fseTLA = True Or facfse.ident.mode_desynchro Then
			fsessv(indfsessv).Fields(6) = facfse.ident.couvfse(indicefse).ald
			'idoc 583686
			fsessv(indfsessv).Fields(7) = VB6.Format(facfse.ident.couvfse(indicefse).situation, "0000")
		Else
			fsessv(indfsessv).Fields(6) = ""
			fsessv(indfsessv).Fields(7) = ""
		End If


		' carnetm is copied only when it is "O"; any other value is sent empty.
		If facfse.ident.carnetm = "O" Then
			fsessv(indfsessv).Fields(8) = facfse.ident.carnetm
		Else
			fsessv(indfsessv).Fields(8) = ""
		End If
		mef_1130 = CShort(1)
	End Function


	Function mef_1140()
		'ligne 1140
		If situcps(situec).Fields(5) <> "" And situcps(situec).Fields(7) <> "" Then

			indfsessv = ajouteindfsessv(indfsessv)
			fsessv(indfsessv).Fields = New String(2) {}
			fsessv(indfsessv).FieldsCount = 3
			fsessv(indfsessv).Type = 1140
			fsessv(indfsessv).Fields(0) = situcps(situec).Fields(4)
			fsessv(indfsessv).Fields(1) = situcps(situec).Fields(5)
			fsessv(indfsessv).Fields(2) = interface_entree_generale_librairie.ucasejc(situcps(situec).Fields(7))
		End If
		mef_1140 = CShort(1)
	End Function



End Module
