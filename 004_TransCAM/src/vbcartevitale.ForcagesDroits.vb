Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Module vbcartevitale

	'version prenant en compte les recommandations CPS V1.40 - avenant 2009-01

	' portage de l'accès à la carte vitale

	'03/08/2009 : suppression des tables codecouv et situatmt -> on met données dur dans interfacessv
	'07/12/2010 : vérification de la possibilité de forcer une situation AMO

	' code benef de la personne dans la carte vitale

	' index branche benef de la personne dans le source XML

	' indication de présence d'un code déjà connu par le patient

     ''' <summary>
     ''' Needs benec non-zero and a current patient row. The periods are appended to the beneficiary
     ''' slot through tla_ajout_per_cc.
     ''' </summary>
     Public Sub charger_donnees_patient_tla()
        Dim cleurg As Integer


        Dim periodes_tla As DAO.Recordset

        'effectuer l'analyse des données patient pour voir d'ou proviennent les codes
        'et verifier la cohence de la possibilité de recharger les données patient


        If benec = 0 Then Exit Sub
        If dyna_patient.EOF And dyna_patient.BOF Then Exit Sub

        cleurg = dyna_patient.Fields("identifiant").Value
        ' Refuses to build a TLA bill when the stored patient data is no longer the copy
        ' downloaded from the TLA, unless a card code is already known for the patient.
        If Not dyna_patient.Fields("tla_recup").Value And vitpresente = False Then
            MsgBox("Les données patient ont été modifiées depuis leur déchargement du TLA." & vbCrLf & "Il est impossible de les utiliser pour faire une facture TLA.", MsgBoxStyle.Exclamation, "TransCAM")
            Exit Sub
        End If


        ' The context code picks which single accident or maternity block is copied into the form.
        ' Any other code fills nothing.
        Select Case videsinull(dyna_patient.Fields("tla_typecontexte"))

            Case "ML"
                If videsinull(dyna_patient.Fields("tla_accidentdc")) = "O" Then
                    If IsDate(dyna_patient.Fields("tla_dateaccdc").Value) Then
                        'date AC/couplée à date AT !!!!, il faut compléter tous les champs avec les mêmes valeurs!
                        Formsoin.Check1(0).CheckState = CheckState.Checked
                        Formsoin.dateacc.Text = VB6.Format(dyna_patient.Fields("tla_dateaccdc").Value, "dd/mm/yyyy")
                    End If
                End If
            Case "MT"
                If IsDate(dyna_patient.Fields("tla_datemater").Value) Then
                    Formsoin.mater.CheckState = CheckState.Checked
                    Formsoin.datmat.Text = VB6.Format(dyna_patient.Fields("tla_datemater").Value, "dd/mm/yyyy")
                End If
            Case "AT"
                If IsDate(dyna_patient.Fields("tla_dateacctrav").Value) Then
                    Formsoin.Check1(1).CheckState = CheckState.Checked
                    Formsoin.dateacc.Text = VB6.Format(dyna_patient.Fields("tla_dateacctrav").Value, "dd/mm/yyyy")
                Else
                    If Not IsDBNull(dyna_patient.Fields("tla_noacctrav").Value) Then
                        Formsoin.Check1(1).CheckState = CheckState.Checked
                        ' The stored number ends with its key character. The rest is zero-padded
                        ' to eight digits, e.g. "12345" gives number "00001234" and key "5".
                        Formsoin.noacc.Text = VB6.Format(Val(Left(dyna_patient.Fields("tla_noacctrav").Value, Len(dyna_patient.Fields("tla_noacctrav").Value) - 1)), "00000000")
                        Formsoin.cleacc.Text = Right(dyna_patient.Fields("tla_noacctrav").Value, 1)
                    End If
                End If
        End Select

        ' effectuer la lecture des périodes de couverture à droits continus
        VITALE.cbenef(benec).nbpercc = 0

        ' Ordering by start date stores the periods chronologically. getIndexSituationActuelle
        ' returns the first period that matches, so this order decides which one wins.
        sqlstr = "select * from periodecodecouv where idpatient=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " order by datedebut"
        periodes_tla = base_patient.OpenRecordset(sqlstr)

        If periodes_tla.EOF And periodes_tla.EOF Then
            periodes_tla.Close()
            Exit Sub
        End If
        While Not periodes_tla.EOF
            tla_ajout_per_cc(periodes_tla.Fields("datedebut"), periodes_tla.Fields("datefin"), periodes_tla.Fields("codeald"), periodes_tla.Fields("codesitu"))
            periodes_tla.MoveNext()
        End While
        periodes_tla.Close()

    End Sub

     ''' <summary>
     ''' Appends one period to percc for beneficiary benec. The counter is incremented first, so
     ''' entries are 1-based and slot 0 is never filled here.
     ''' </summary>
     Public Sub tla_ajout_per_cc(ByRef datdeb As Object, ByRef datfin As Object, ByRef ald As Object, ByRef couv As Object)
        ' dates et couvertures de droits concernant l'actuelle

        ' incrémenter le compteur de périodes
        VITALE.cbenef(benec).nbpercc = VITALE.cbenef(benec).nbpercc + 1

        ' allouer mémoire pour les périodes suivantes
        ReDim Preserve VITALE.cbenef(benec).percc(VITALE.cbenef(benec).nbpercc)
        ' Four fields, 0 to 3: start, end, ALD code, coverage situation code.
        ReDim Preserve VITALE.cbenef(benec).percc(VITALE.cbenef(benec).nbpercc).Fields(3)
        VITALE.cbenef(benec).percc(VITALE.cbenef(benec).nbpercc).FieldsCount = 4
        Dim p1 As Integer
        p1 = VITALE.cbenef(benec).nbpercc

        VITALE.cbenef(benec).percc(VITALE.cbenef(benec).nbpercc).Type = 106
        If IsDBNull(datdeb) Then
            VITALE.cbenef(benec).percc(VITALE.cbenef(benec).nbpercc).Fields(0) = videsinull(datdeb)
        Else
            ' Dates are stored as yyyymmdd followed by "0000", e.g. 15/03/2010 becomes
            ' "201003150000".
            VITALE.cbenef(benec).percc(VITALE.cbenef(benec).nbpercc).Fields(0) = VB6.Format(datdeb, "yyyymmdd0000")
        End If
        If IsDBNull(datfin) Then
            VITALE.cbenef(benec).percc(VITALE.cbenef(benec).nbpercc).Fields(1) = videsinull(datfin)
        Else
            VITALE.cbenef(benec).percc(VITALE.cbenef(benec).nbpercc).Fields(1) = VB6.Format(datfin, "yyyymmdd0000")
        End If
        VITALE.cbenef(benec).percc(VITALE.cbenef(benec).nbpercc).Fields(2) = videsinull(ald)
        VITALE.cbenef(benec).percc(VITALE.cbenef(benec).nbpercc).Fields(3) = videsinull(couv)
    End Sub
    ''' <summary>
    ''' Adds a forced AMO situation type once. Duplicates are ignored and entries start at index 1.
    ''' </summary>
    Public Sub ajouteforcageAMO(ByVal typ As String)
        ' ajout d'un forçage de situation possibles pour AMO

        ' savoir si on n'a pas déjà ajouté cette situation d'accès possible

        Dim i As Short
        Dim trouve As Boolean
        For i = 1 To facfse.ident.nbforcageFACAMO
            If facfse.ident.forcageFACAMO(i) = typ Then
                trouve = True
            End If
        Next i

        If Not trouve Then
            ' on n'a pas le type dans le tableau ! On l'ajoute!

            ' rajouter la possibilité 1 élément au tableau
            facfse.ident.nbforcageFACAMO = facfse.ident.nbforcageFACAMO + 1
            If facfse.ident.nbforcageFACAMO = 1 Then
                ' première création du tableau

                ' lui réserver la place minimal pour 2 éléments
                ReDim facfse.ident.forcageFACAMO(facfse.ident.nbforcageFACAMO)
            Else
                ' ajout aux emplacements déjà crées

                ' réallouer le tableau pour stocker 1 élément de plus
                ReDim Preserve facfse.ident.forcageFACAMO(facfse.ident.nbforcageFACAMO)
            End If

            ' ajouter le type au tableau
            facfse.ident.forcageFACAMO(facfse.ident.nbforcageFACAMO) = typ
        End If
    End Sub
    Public Sub ajouteforcageAMC(ByVal typ As String)
        ' ajout d'un forçage de situation possibles pour AMC

        ' savoir si on n'a pas déjà ajouté cette situation d'accès possible

        Dim i As Short
        Dim trouve As Boolean
        For i = 1 To facfse.ident.nbforcageFACAMC
            If facfse.ident.forcageFACAMC(i) = typ Then
                trouve = True
            End If
        Next i

        If Not trouve Then
            ' on n'a pas le type dans le tableau ! On l'ajoute!

            ' rajouter la possibilité 1 élément au tableau
            facfse.ident.nbforcageFACAMC = facfse.ident.nbforcageFACAMC + 1

            If facfse.ident.nbforcageFACAMC = 1 Then
                ' première création du tableau

                ' lui réserver la place minimal pour 2 éléments
                ReDim facfse.ident.forcageFACAMC(facfse.ident.nbforcageFACAMC)
            Else
                ' ajout aux emplacements déjà crées

                ' réallouer le tableau pour stocker 1 élément de plus
                ReDim Preserve facfse.ident.forcageFACAMC(facfse.ident.nbforcageFACAMC)
            End If

            ' ajouter le type au tableau
            facfse.ident.forcageFACAMC(facfse.ident.nbforcageFACAMC) = typ
        End If

    End Sub
    ''' <summary>
    ''' Only the AMO list can be queried here. Matching uses Option Compare Text, so case is
    ''' ignored.
    ''' </summary>
    Public Function siforcageAMO(ByVal typ As String) As Boolean
        ' savoir si le forçage de situation AMO existe (par le type de numéro)

        Dim i As Short
        siforcageAMO = False

        For i = 1 To facfse.ident.nbforcageFACAMO
            If facfse.ident.forcageFACAMO(i) = typ Then
                siforcageAMO = True
                Exit Function
            End If
        Next i

    End Function
    Public Sub RAZforcageAMO()
        ' remettre à 0 la table de forçage de situation pour AMO
        facfse.ident.nbforcageFACAMO = 0
        ' Keeps a one-slot array rather than none, so later ReDim Preserve and loops find an
        ' allocated array.
        ReDim facfse.ident.forcageFACAMO(0)
    End Sub
    Public Sub RAZforcageAMC()
        ' remettre à 0 la table de forçage de situation pour AMC
        facfse.ident.nbforcageFACAMC = 0
        ReDim facfse.ident.forcageFACAMC(0)
    End Sub
    ''' <summary>
    ''' In read mode 2, copies the end date of the last period onto the one before it. The previous
    ''' end is kept in datefinmaterniteancienne. Needs at least two stored periods.
    ''' </summary>
    Public Sub forcedroitsmaternite(ByRef benef As Integer)
        Dim maxperiode As Short
        maxperiode = VITALE.cbenef(benef).nbpercc
        Select Case VITALE_TYPE_LECTURE
            Case 1

                ' st/dec/99 : elimine! (obsolete)

            Case 0
            Case 2
                datefinmaterniteancienne = VITALE.cbenef(benef).percc(maxperiode - 1).Fields(1)
                VITALE.cbenef(benef).percc(maxperiode - 1).Fields(1) = VITALE.cbenef(benef).percc(maxperiode).Fields(1)
        End Select

    End Sub

     Public Sub miseAJourSMGDeStructureVitale()

		Dim rep As MsgBoxResult



		' Free medical care applies only when regime, fund and centre all match these exact codes.
		' Cancel leaves the form untouched.
		If VITALE.assure.Fields((VITALE_CODE_REGIME)) = "08" Then
			If VITALE.assure.Fields((VITALE_CAISSE_GESTIONNAIRE)) = "835" Then
				If VITALE.assure.Fields((VITALE_CENTRE_GESTIONNAIRE)) = "0300" Then
					rep = MsgBox("Le patient entre dans le cadre des soins médicaux gratuits", MsgBoxStyle.OkCancel)
					If rep = MsgBoxResult.Cancel Then
						Exit Sub
					End If
					Formsoin.optfds.SelectedIndex = 0
					Formsoin.CheckSMG.CheckState = CheckState.Checked
				End If
			End If
		End If

	End Sub

    Public Sub miseAJourMaterniteDeStructureVitale()
        ' VERSION PATCHEE

        ' 01/06/98  : Version OK

        ' st/oct/98 : ajout d'un forçage des droits maternité avant un séjour à cheval
        '            entre une archive vitale héritée et un SSV.

        Dim a As Date
        Dim sit As String
        Dim dateFinMaternite As String
        Dim situationALaDateDeReference As Short

        ' identifier la période de couvertures valable à la date de référence
        If benec > 0 Then

            sit = voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), ssvfse.date_de_reference_AMO, ssvfse.date_de_reference_AMO)
            ' The situation is padded to four digits before matching, e.g. 103 becomes "0103".
            Select Case VB6.Format(sit, "0000")
                ' 0103, 0107, 0110 : différentes conjointe
                ' 0203, 0207 : ayant droit
                ' 0405 : ME suppr sal
                ' 1003, 9003 : assuré de + 16 ans sans activité  professionnelle et sans ressources; disparition 18 ans
                Case "0103", "0107", "0110", "0203", "0207", "0405", "1003", "9003"
                    ' Gives 0 when no period covers the reference date.
                    situationALaDateDeReference = getIndexSituationActuelle(benec, ssvfse.date_de_reference_AMO)

                    If situationALaDateDeReference > 0 AndAlso VITALE.cbenef(benec).percc(situationALaDateDeReference).Fields(0) <> "" Then

                        dateFinMaternite = VITALE.cbenef(benec).percc(situationALaDateDeReference).Fields(0)
                        dateFinMaternite = cvdatejjmmaaaa(dateFinMaternite)
                        If IsDate(dateFinMaternite) Then
                            a = dateFinMaternite
                            ' The maternity date shown is the covering period's start moved back
                            ' five months, e.g. 15/08/2010 gives 15/03/2010.
                            a = a.AddMonths(-5)
                            Formsoin.datmat.Text = a.ToShortDateString

                        End If

                    End If
                    ' Maternity is ticked for these situations even when no date could be derived.
                    Formsoin.optfds.SelectedIndex = 0
                    Formsoin.mater.CheckState = CheckState.Checked
                Case Else      'assuré ou conjoint (sans AT ou au delà de la date de maternité ou de la garantie)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Returns the first stored period whose range holds the date, both ends inclusive. An empty
    ''' start counts as 01/01/1800 and an empty end as 31/12/3999, so blank bounds are open. Returns
    ''' 0 when nothing matches.
    ''' </summary>
    Public Function getIndexSituationActuelle(ByVal benef As Short, ByVal dateDeReference As Date) As Short
        ' dates et couvertures de droits actuelle
        Dim i As Short
        Dim dd As Date
        Dim df As Date

        ' identifier la période de couvertures valable à la date de référence
        For i = 1 To VITALE.cbenef(benef).nbpercc

            ' vérifier cohérence des périodes!

            ' analyser la date de début
            If VITALE.cbenef(benef).percc(i).Fields(0) = "" Then
                dd = CDate("01/01/1800")
            Else
                dd = cvdatejjmmaaaa(VITALE.cbenef(benef).percc(i).Fields(0))
            End If
            'analyser la date de fin
            If VITALE.cbenef(benef).percc(i).Fields(1) = "" Then
                df = CDate("31/12/3999")
            Else
                df = cvdatejjmmaaaa(VITALE.cbenef(benef).percc(i).Fields(1))
            End If

            ' A zero or negative day difference means the start is on or before the reference
            ' date.
            If DateDiff(DateInterval.Day, dateDeReference, dd) <= 0 Then
                'la date de début est inférieure ou égale à la date de reférence
                If Not DateDiff(DateInterval.Day, dateDeReference, df) < 0 Then
                    'la date de fin est supérieure ou égale à la date de reférence
                    getIndexSituationActuelle = i
                    Exit Function
                End If
            End If

        Next i


    End Function

	''' <summary>
	''' In read mode 2, finds the first period whose coverage code ends in "03" and covers
	''' anciennedf. Its end date is replaced by datedefin. Other modes return False without
	''' searching.
	''' </summary>
	Public Function forcefindroitsmaternite(ByVal benef As Integer, ByVal datedefin As String, ByVal anciennedf As Date) As Boolean



		Dim i As Short
		Dim maxi As Short
		Dim dd As Date
		Dim df As Date
		Dim trouve As Boolean

		trouve = False
		maxi = VITALE.cbenef(benef).nbpercc

		Select Case VITALE_TYPE_LECTURE
			Case 1
				'st/dec/99 : elimine! (obsolete)
			Case 0
			Case 2
				' version 800x
				' identifier la période de couvertures valable à la date de référence
				For i = 1 To maxi

					' vérifier cohérence des périodes!

					' analyser la date de début
					If VITALE.cbenef(benef).percc(i).Fields(0) = "" Then
						dd = CDate("01/01/1800")
					Else
						dd = cvdatejjmmaaaa(VITALE.cbenef(benef).percc(i).Fields(0))
					End If

					If VITALE.cbenef(benef).percc(i).Fields(1) = "" Then
						df = CDate("31/12/3999")
					Else
						df = cvdatejjmmaaaa(VITALE.cbenef(benef).percc(i).Fields(1))
					End If

					' Field 3 is the coverage situation code.
					If Right(VITALE.cbenef(benef).percc(i).Fields(5 - 2), 2) = "03" Then
						If dd <= anciennedf And df >= anciennedf Then
							' forcer la date de fin
							trouve = True
							VITALE.cbenef(benef).percc(i).Fields(1) = VB6.Format(datedefin, "yyyymmdd0000")
							Exit For
						End If
					End If

				Next i
				If Not trouve Then
					MsgBox("On n'a jamais trouvé la situation correspondante")
				End If
		End Select

		forcefindroitsmaternite = trouve

	End Function
    ''' <summary>
    ''' Marks the ALD field on the period covering the given date. Returns whether any period was
    ''' marked.
    ''' </summary>
    Public Function forceunald(ByVal benef As Integer, ByVal datedefin As Date) As Boolean
        ' forçage des informations d'affichage de l'autorisation de biologie

        Dim i As Short
        Dim maxperiode As Short

        Dim j As Short
        Dim dd As Date
        Dim df As Date
        Dim trouve As Boolean

        trouve = False
        ' nbbk starts as the stored period count. Mode 1 overwrites it, while mode 2 relies on
        ' this value.
        Dim nbbk As Short = VITALE.cbenef(benef).nbpercc
        Dim nbs As Short
        Dim o As Boolean

        ' st/mai/99 : le mode de lecture fait maintenant varier le forçage!!!!
        Select Case VITALE_TYPE_LECTURE
            Case 1
                'version 1.40 (SSV)
                ' identifier la période de couvertures valable à la date de référence
                Dim t As Short
                Dim dftest As String
                Dim d2 As Date
                o = Not (Formsoin.actserie.CheckState = CheckState.Checked)
                dftest = CStr(datedefin)
                ' rech_date_AMO receives dftest by position, and whatever it leaves there becomes
                ' the new datedefin.
                t = rech_date_AMO(datedefin, Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, typps, situcps(situec).Fields(13), o, CStr(datedefin), dftest, VITALE.assure.Fields(VITALE_CODE_REGIME))
                datedefin = dftest
                If t <> 1 Then d2 = Today Else d2 = datedefin
                ' The benef fields are a flat list. Each group is a count followed by its entries:
                ' nbbk pairs, then nbs pairs, then maxperiode periods of four fields.
                nbbk = CShort(Val(VITALE.benef(benef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO)))
                nbs = CShort(Val(VITALE.benef(benef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * Val(CStr(nbbk)) + 1)))
                ' With base 10, nbbk 1 and nbs 2: nbs is read at 13, the period count at 18, and
                ' periods start at 19.
                j = VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * nbbk + 1 + 2 * nbs + 1
                maxperiode = CShort(Val(VITALE.benef(benef).Fields(j)))
                j = j + 1
                For i = 0 To maxperiode - 1

                    If VITALE.benef(benef).Fields(j + 4 * i) = "" Then
                        dd = CDate("01/01/1800")
                    Else
                        dd = cvdatejjmmaaaa(VITALE.benef(benef).Fields(j + 4 * i))
                    End If

                    If VITALE.benef(benef).Fields(j + 4 * i + 1) = "" Then
                        df = CDate("31/12/3999")
                    Else
                        df = cvdatejjmmaaaa(VITALE.benef(benef).Fields(j + 4 * i + 1))
                    End If

                    ' Periods are tested against d2, not datedefin. Every matching period is
                    ' flagged, because the loop does not stop at the first one.
                    If dd <= d2 And df >= d2 Then
                        VITALE.benef(benef).Fields(j + 4 * i + 2) = "1"
                        trouve = True
                    End If

                Next i
            Case 0
            Case 2

                ' With no stored periods, an open-ended period is added with ALD "1" and situation
                ' "0100", and the call counts as found.
                If nbbk = 0 Then
                    VITALE.cbenef(benef).nbpercc = VITALE.cbenef(benef).nbpercc + 1
                    ReDim Preserve VITALE.cbenef(benef).percc(VITALE.cbenef(benef).nbpercc)
                    ReDim VITALE.cbenef(benef).percc(VITALE.cbenef(benef).nbpercc).Fields(3)
                    VITALE.cbenef(benef).percc(VITALE.cbenef(benef).nbpercc).Fields(0) = ""
                    VITALE.cbenef(benef).percc(VITALE.cbenef(benef).nbpercc).Fields(1) = ""
                    VITALE.cbenef(benef).percc(VITALE.cbenef(benef).nbpercc).Fields(2) = "1"
                    VITALE.cbenef(benef).percc(VITALE.cbenef(benef).nbpercc).Fields(3) = "0100"
                    trouve = True
                Else

                    For i = 1 To nbbk
                        ' version 800x
                        ' identifier la période de couvertures valable à la date de référence

                        ' vérifier cohérence des périodes!

                        ' analyser la date de début
                        If VITALE.cbenef(benef).percc(i).Fields(0) = "" Then
                            dd = CDate("01/01/1800")
                        Else
                            dd = cvdatejjmmaaaa(VITALE.cbenef(benef).percc(i).Fields(0))
                        End If

                        If VITALE.cbenef(benef).percc(i).Fields(1) = "" Then
                            df = CDate("31/12/3999")
                        Else
                            df = cvdatejjmmaaaa(VITALE.cbenef(benef).percc(i).Fields(1))
                        End If

                        If dd <= datedefin And df >= datedefin Then
                            trouve = True
                            ' Only the first covering period gets the ALD flag.
                            VITALE.cbenef(benef).percc(i).Fields(2) = "1"
                            Exit For
                        End If

                    Next


                    If Not trouve Then
                        MsgBox("On n'a jamais trouvé la situation correspondante")
                    End If
                End If
        End Select
        forceunald = trouve

    End Function
End Module
