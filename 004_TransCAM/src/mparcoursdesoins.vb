' Works out which care-pathway situation applies to the invoice being entered, offers it as
' choices in Formsoin.listmt, and turns the chosen entry into the codes and flags stored on
' facfse.ident. gereaffichageparcours rebuilds the candidate captions from patientconcerne,
' acteconcerne, conditionurgence and condaccesdirect. listemtancienne and remettreliste then
' reload the list only when it changed and reselect the earlier choice. geretopparcours maps the
' selection to topMT, IPS and the majoration, dépassement and modulation flags; controleparcours
' and positionneparcourslignes then check that choice and spread it to each prestation. Lookup
' tables in bdd decide eligibility and amounts, treating-doctor links in base_patient are kept in
' step, and all of it works on shared globals such as facfse, saisiefse, VITALE, benec and situec,
' which must already be loaded.
Option Compare Text
Option Strict Off
Option Explicit On

Imports system.math
Module mparcoursdesoins
    ''' <summary>
    ''' Snapshot of the list before a rebuild, 1-based: slot 0 is unused and nbancienneliste holds
    ''' the item count; gereaffichageparcours fills it and listemtancienne compares it with
    ''' nouvelleliste.
    ''' </summary>
    Dim nbancienneliste As Integer
    Dim ancienneliste() As String
    ''' <summary>
    ''' Candidate list for the rebuild, also 1-based with nbnouvelleliste items; rechargelistemt
    ''' copies slots 1..nbnouvelleliste into the control.
    ''' </summary>
    Dim nbnouvelleliste As Integer
    Dim nouvelleliste() As String
    ''' <summary>
    ''' List captions. The predicate functions below compare the selected item's text with these
    ''' constants, so each caption is both what the user sees and what is detected; under Option
    ''' Compare Text that comparison ignores case. Most captions end in the IPS letter
    ''' geretopparcours stores for them (T, N, U, S, H, M, R, D, O, J, B); PCS_ACHOISIR is a
    ''' placeholder that leaves the fields unset.
    ''' </summary>
    Public Const PCS_ACHOISIR As String = "Indiquez la situation du patient"
    Public Const PCS_TRAITANT As String = "Médecin traitant - T"
    Public Const PCS_NON_CONCERNE As String = "...(non concerné)"
    Public Const PCS_URGENCE As String = "Urgence - U"
    Public Const PCS_HORS_PARCOURS As String = "Hors parcours - S"
    Public Const PCS_NOUVEAU = "Nouveau Médecin traitant - N"
    Public Const PCS_HORS_ACCES As String = "Hors Accès direct spécifique - S"
    Public Const PCS_ACCES_DIRECT As String = "Accès direct spécifique - D"
    Public Const PCS_ARMEE As String = "Orienté par médecin des armées - M"
    Public Const PCS_HORS_RESIDENCE As String = "Hors résidence - H"
    Public Const PCS_REMPLACE As String = "Médecin traitant remplacé - R"
    Public Const PCS_SOUS_MEDICALISEE As String = "Installé en zone sous-médicalisée - B"
    Public Const PCS_ORIENTE_MT As String = "Orienté par médecin traitant - O"
    Public Const PCS_GENE_NOUVEAU As String = "Généraliste récemment installé - J"
    Public Const PCS_ORIENTE_AUTRE As String = "Orienté par autre médecin que traitant - M"
    ''' <summary>
    ''' Set True by remettreliste while it changes the selection and set back to False when it
    ''' finishes.
    ''' </summary>
    Public encoursgp As Boolean
    Public encoursmt As Boolean
    ''' <summary>
    ''' Returns True when table A0T2 has a row for this convention, coordination option, specialty,
    ''' qd code, CMU flag, IPS and declaration flag. For the prestation held in prescont, the
    ''' permission flag for the qd code must also be set.
    ''' </summary>
    Public Function okdepassementDADM(ByRef qd As Object, ByRef specia As Object, ByRef conv As Object, ByVal optcoord As String, ByRef encmu As Object, ByRef declamt As Object, ByRef IPS As Object, ByRef presta As String) As Boolean
        Dim rs As DAO.Recordset
        Dim sqlstr As String
        Dim conven As Short
        Dim coord, ips1, qd1 As String
        Dim specia1 As String
        Dim traite As Boolean

        'attention prendre en compte non specialite
        If optcoord <> "O" And optcoord <> "C" Then
            ' Any option other than O or C becomes N, and C becomes O in the Else branch, so the
            ' A0T2 query only sees coord O or N.
            optcoord = "N"
        Else
            optcoord = "O"
        End If

        ' Copies the Object parameters into typed locals; under Option Strict Off they convert
        ' implicitly, e.g. a conv of "2" becomes the Short 2.
        specia1 = specia
        conven = conv
        coord = optcoord
        ips1 = IPS

        ' Specialties 22 and 23 are looked up as specialty 01 in A0T2.
        If specia1 = "22" Or specia1 = "23" Then
            specia1 = "01"
        End If


        ' specialite matches the wildcard 0 or the practitioner's code, and nonspecialite is
        ' compared with the code as a number. For specia1 "01", CDbl gives 1 and Trim(Str(1))
        ' gives "1", so the clause reads nonspecialite<>1. truec and truecsiun turn encmu and
        ' declamt into the Jet literals True or false.
        sqlstr = "select * from A0T2 where convention=" & Trim(Str(conven)) & _
           " and coord='" & coord & "' AND (specialite=0 OR specialite=" & Trim(specia1) & ")" & _
           " and nonspecialite<>" & Trim(Str(CDbl(specia1))) & " and qd='" & qd & "' and cmuc=" & truec((encmu)) & " and ips='" & ips1 & "' and declamt=" & truecsiun(declamt)

        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' No matching row means the dépassement is refused; the sortie label closes the recordset.
        If rs.EOF And rs.BOF Then
            okdepassementDADM = False
            GoTo sortie

        End If

        ' A matching row exists, so the result is True unless the prescont checks below veto it.
        okdepassementDADM = True
        'controle de la transmissibilité de la DM pour ce dépassement non soumis à entente directe presta_renamed

        If prescont.presta_Renamed = presta Then
            ' Each qd code needs its own prescont flag: A needs da, B needs daed, M needs dm, C
            ' needs dmde. For example, qd M with prescont.dm False returns False. Any other qd
            ' code keeps True.
            Select Case qd
                Case "A"
                    If prescont.da = False Then
                        okdepassementDADM = False
                        rs.Close()
                        rs = Nothing
                        Exit Function
                    End If
                Case "B"
                    If prescont.daed = False Then
                        okdepassementDADM = False
                        rs.Close()
                        rs = Nothing
                        Exit Function
                    End If
                Case "M"
                    If prescont.dm = False Then
                        okdepassementDADM = False
                        rs.Close()
                        rs = Nothing
                        Exit Function
                    End If
                Case "C"
                    If prescont.dmde = False Then
                        okdepassementDADM = False
                        rs.Close()
                        rs = Nothing
                        Exit Function
                    End If
            End Select
        End If

' Shared exit for the no-row path and the allowed path, closing the recordset in both cases.
sortie:
        rs.Close()
        rs = Nothing

    End Function
    ''' <summary>
    ''' Decides from T17BIS whether the coordination majoration may be applied to act presta.
    ''' Returns True when no row matches. Returns False when the first matching row lacks the flag
    ''' for the patient's CMU side, or when its parcours list contains the patient's parcours
    ''' letter. Returns True otherwise, with exceptions for MCC, MCG and MCS when the parcours is
    ''' blank.
    ''' </summary>
    Public Function okmajorationcoord(ByVal convention As String, ByVal optioncoord As String, ByVal topcmu As Boolean, ByVal utilise_acs As Boolean, ByVal parcours As String, ByVal presta As String) As Boolean
        'renvoit FALSE si la balise COORD dont identifiée
        Dim sqlstr As String
        Dim conven As Short
        Dim champ As String
        Dim tabok() As String
        Dim b As Short
        Dim k As Short
        Dim rs As DAO.Recordset

        ' Options O and C select the coordinated rows and anything else the non-coordinated ones.
        ' Val drops leading zeros and trailing text, so "03" becomes 3.
        If optioncoord = "O" Or optioncoord = "C" Then
            sqlstr = "select * from T17BIS where convention=" & Trim(CStr(Val(convention))) & " and coord=true and acte='" & presta & "'"
        Else
            sqlstr = "select * from T17BIS where convention=" & Trim(CStr(Val(convention))) & " and coord=false and acte='" & presta & "'"
        End If

        ' The CMU side applies when topcmu or utilise_acs is set, or when parcours is S with
        ' tpcomp O and one specific contract number in facfse.ident.cc. Otherwise rows flagged
        ' horscmu are wanted. The same test is repeated below and the two must stay identical.
        If topcmu Or utilise_acs Or ((parcours = "S") And (facfse.ident.tpcomp = "O") And (Trim(facfse.ident.cc.contrat) = "75500017")) Then

            sqlstr = sqlstr & " and encmu=true"
        Else
            sqlstr = sqlstr & " and horscmu=true"
        End If

        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' No rule for this act and situation: the majoration is allowed.
        If rs.EOF And rs.BOF Then
            okmajorationcoord = True
            rs.Close()
            rs = Nothing
        Else
            ' Same CMU test as above, now used to check the matching flag on the first row
            ' returned.
            If topcmu Or utilise_acs Or ((parcours = "S") And (facfse.ident.tpcomp = "O") And (Trim(facfse.ident.cc.contrat) = "75500017")) Then
                If rs.Fields("encmu").Value Then
                Else
                    okmajorationcoord = False
                    rs.Close()
                    rs = Nothing
                    Exit Function
                End If
            Else
                If rs.Fields("horscmu").Value Then
                Else
                    okmajorationcoord = False
                    rs.Close()
                    rs = Nothing
                    Exit Function
                End If
            End If

            '14/09/2015
            'cas particulier MCC chez un +6 h
            If parcours = " " Or parcours = "" Then
                ' With a blank parcours, MCC is accepted when the beneficiary is under 16, meaning
                ' date_de_reference_AMO is earlier than the birth date plus 16 years. Both the
                ' birth date and the invoice date must be readable for this exception to apply.
                If Trim(presta) = "MCC" Then
                    If IsDate(cvdatejjmmaaaa(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE))) Then
                        If IsDate(facfse.ident.datfse) Then
                            ' on part du principe que meme quand on est ALD / ACCT, ce n'est pas ALD enfant sinon on somettra la MCD
                            ' on est tjs dans CMU
                            If date_de_reference_AMO < (DateAdd(DateInterval.Year, 16, cvdatejjmmaaaa(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)))) Then
                                okmajorationcoord = True
                                rs.Close()
                                rs = Nothing
                                Exit Function
                            End If
                        End If

                    End If
                End If

                ' With a blank parcours, MCG and MCS are accepted without reading the row's
                ' parcours list.
                If Trim(presta) = "MCG" Or Trim(presta) = "MCS" Then
                    okmajorationcoord = True
                    rs.Close()
                    rs = Nothing
                    Exit Function

                End If
            End If



            ' The parcours column holds one-letter codes side by side. It is copied before the
            ' recordset is closed because the loop below runs after closing.
            champ = videsinull(rs.Fields("parcours"))


            rs.Close()
            rs = Nothing

            'return false si le parcours du patient ne fait pas partie de ceux concernés

            For k = 1 To Len(champ)

                ' Refuses when the patient's letter occurs in the list. With champ "SH" and
                ' parcours "H", k=2 matches and False is returned; parcours "T" matches no
                ' position and reaches True. An empty champ skips the loop.
                If parcours = Mid(champ, k, 1) Then
                    okmajorationcoord = False
                    Exit Function
                End If

            Next

            okmajorationcoord = True
        End If
    End Function
    ''' <summary>
    ''' Fills frmdetailCCAM.List3 with the qualifier choices, one code letter and label per item;
    ''' the A, M, B and C entries are added only when typps is R.
    ''' </summary>
    Public Sub remplirlisteqd()

        Dim x As ListBox

        x = frmdetailCCAM.List3
        x.Items.Clear()
        x.Items.Add("D - Entente directe")
        x.Items.Add("E - Exigence particulière")
        x.Items.Add("F - Déplacement non prescrit")
        x.Items.Add("G - Acte gratuit")
        x.Items.Add("N - Non remboursable")

        If typps = "R" Then
            x.Items.Add("A - Dépassement autorisé")
            x.Items.Add("M - Dépassement maîtrisé")
            x.Items.Add("B - Dépassement autorisé et entente directe")
            x.Items.Add("C - Dépassement maîtrisé et exigence particulière")
            x.Width = Compatibility.VB6.Support.TwipsToPixelsX(3600)
        End If


        x.Items.Add("L - Prestation soumise à un accord de prise en charge SMG")
        ' This runs after the typps branch, so the final width is 4300 twips whatever typps is.
        x.Width = Compatibility.VB6.Support.TwipsToPixelsX(4300)
        ' Allows 200 twips per item plus 20. Six items without typps R give 1220 twips and ten
        ' items with it give 2020 twips, converted to pixels for the control.
        x.Height = Compatibility.VB6.Support.TwipsToPixelsY(x.Items.Count * 200 + 20)

        x = Nothing
    End Sub
    ''' <summary>
    ''' True when the patient's Convention text equals bloc1cps fields 5 and 6, each passed through
    ''' ucasejc and joined by "/", or field 5 alone; the joined form is what majjesuismt writes.
    ''' </summary>
    Public Function jesuismedecintraitantdanslabase() As Boolean
        jesuismedecintraitantdanslabase = False
        If dyna_patient.BOF And dyna_patient.BOF Then Exit Function

        ' The form with field 5 alone matches a Convention holding a name without a slash, which
        ' autremedecintraitant also reads as a name only.
        If videsinull(dyna_patient.Fields("Convention")) = ucasejc(bloc1cps.Fields(5)) & "/" & ucasejc(bloc1cps.Fields(6)) Or videsinull(dyna_patient.Fields("Convention")) = ucasejc(bloc1cps.Fields(5)) Then
            jesuismedecintraitantdanslabase = True
        End If

    End Function

    ''' <summary>
    ''' Records the card holder as the patient's treating doctor. The optionjemt key in the general
    ''' section of tcecini picks the behaviour: 0 changes nothing, 1 fills an empty Convention
    ''' without asking, 2 asks before adding or replacing and then reviews the TRT links in
    ''' medtraitant.
    ''' </summary>
    Public Sub majjesuismt()
        Dim resp As Integer
        Dim rs As DAO.Recordset

        If dyna_patient.BOF And dyna_patient.BOF Then Exit Sub

        ' GetPrivateProfileint returns the default 2 when the key is absent.
        Select Case GetPrivateProfileint("general", "optionjemt", 2, tcecini)

            Case 0 'aucune opérationon reste en l'état med traitant =je suis médecin traitant
            Case 1 'annonce que le médecin traitant est maj med traitant si vide

                ' Mode 1 writes only into an empty Convention; an existing different doctor is
                ' kept.
                If videsinull(dyna_patient.Fields("convention")) = "" Then
                    dyna_patient.Edit()
                    ' Stored as "field5/field6" so jesuismedecintraitantdanslabase and
                    ' autremedecintraitant can split it on the slash.
                    dyna_patient.Fields("convention").Value = ucasejc(bloc1cps.Fields(5)) & "/" & ucasejc(bloc1cps.Fields(6))
                    dyna_patient.Update(, 0)
                End If
            Case 2 'message avec confirmation et maj automatique

                ' Already recorded as this doctor: no prompt, but the medtraitant pass below still
                ' runs.
                If videsinull(dyna_patient.Fields("convention")) = ucasejc(bloc1cps.Fields(5)) & "/" & ucasejc(bloc1cps.Fields(6)) Then
                    'tout va bien

                Else
                    If videsinull(dyna_patient.Fields("convention")) = "" Then
                        resp = MsgBox("Voulez-vous ajouter le médecin traitant " & ucasejc(bloc1cps.Fields(5)) & " " & ucasejc(bloc1cps.Fields(6)) & " ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                    Else
                        resp = MsgBox("Voulez-vous remplacer le médecin traitant " & videsinull(dyna_patient.Fields("convention")) & " par " & ucasejc(bloc1cps.Fields(5) & " " & bloc1cps.Fields(6)) & " ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                    End If


                    ' 7 is the No answer of MsgBox; the Yes answer writes the card holder into
                    ' Convention.
                    If resp <> 7 Then
                        dyna_patient.Edit()
                        dyna_patient.Fields("convention").Value = ucasejc(bloc1cps.Fields(5)) & "/" & ucasejc(bloc1cps.Fields(6))
                        dyna_patient.Update(, 0)
                    End If
                End If

                ' TRAITEMENT DANS LA TABLE MEDECIN TRAITANT DE PATIENT
                '**********************************************************

                sqlstr = "select * from medtraitant inner join confrere on medtraitant.identconfrere=confrere.identconfrere where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value))
                ' A dynaset is opened so the joined medtraitant rows can be edited in place.
                rs = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rs.EOF And rs.BOF Then

                Else
                    Do Until rs.EOF
                        ' Only links marked TRT are reviewed; other links are left unchanged.
                        If Trim(videsinull(rs.Fields("convention"))) = "TRT" Then
                            If (videsinull(rs.Fields("nom")) & " " & videsinull(rs.Fields("prenom"))) <> ucasejc(bloc1cps.Fields(5) & " " & bloc1cps.Fields(6)) Then
                                resp = MsgBox("Voulez-vous remplacer le médecin traitant " & videsinull(rs.Fields("nom")) & " " & videsinull(rs.Fields("prenom")) & " par " & ucasejc(bloc1cps.Fields(5) & " " & bloc1cps.Fields(6)) & " ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                            Else
                                ' resp is set to 6, the Yes value, without a prompt, so the test
                                ' below also clears a TRT link whose name equals the card
                                ' holder's.
                                resp = 6 ' on ne remplace pas par lui méme
                            End If

                            ' Clearing convention removes the TRT mark but keeps the link row
                            ' itself.
                            If resp <> 7 Then
                                rs.Edit()
                                rs.Fields("convention").Value = ""
                                rs.Update(, 0)

                            End If
                        End If

                        rs.MoveNext()
                    Loop
                End If

                rs.Close()
                rs = Nothing
        End Select

    End Sub
    ''' <summary>
    ''' Records the oriented doctor typed in Formsoin.nomoriente and prenomoriente as the patient's
    ''' treating doctor in base_patient. The optionautmt key (default 3) picks the mode: 0 does
    ''' nothing, 1 links an existing confrere, 2 creates the confrere if needed and links it, 3 asks
    ''' before replacing and delegates to creeautremt, 4 shows a message.
    ''' </summary>
    Public Sub majautremt()
        Dim resp As Integer
        Dim rs, rs1 As DAO.Recordset

        If dyna_patient.EOF And dyna_patient.BOF Then Exit Sub
        Select Case GetPrivateProfileint("general", "optionautmt", 3, tcecini)

            Case 0 'rien on reste en l'état
            Case 1 'creer automatiquement le médecin orienté

                ' Single quotes in the typed names are doubled so they stay inside the SQL string
                ' literals; O'Neil becomes O''Neil.
                sqlstr = "select * from confrere where nom='" & Replace(Trim(Formsoin.nomoriente.Text), "'", "''") & "' and prenom='" & Replace(Trim(Formsoin.prenomoriente.Text), "'", "''") & "'"
                rs1 = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                ' In mode 1 an unknown confrere leads to no change; mode 1 does not create one.
                If rs1.EOF And rs1.BOF Then

                Else

                    sqlstr = "select * from medtraitant where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and convention ='TRT'"
                    rs = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    ' A link is added only when the patient has no TRT link yet; an existing TRT
                    ' doctor is kept even if it is someone else.
                    If rs.EOF And rs.BOF Then
                        rs.AddNew()
                        rs.Fields("identgene").Value = dyna_patient.Fields("identifiant").Value
                        rs.Fields("identconfrere").Value = rs1.Fields("identconfrere").Value
                        rs.Fields("convention").Value = "TRT"
                        rs.Update(, 0)

                    End If
                    rs.Close()
                    rs = Nothing
                End If
                rs1.Close()
                rs1 = Nothing



            Case 2 'vérif la présence du médecin orienté - création si pas présent
                ' creer automatiquement le médecin orienté

                sqlstr = "select * from confrere where nom='" & Replace(Trim(Formsoin.nomoriente.Text), "'", "''") & "' and prenom='" & Replace(Trim(Formsoin.prenomoriente.Text), "'", "''") & "'"
                rs1 = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rs1.EOF And rs1.BOF Then
                    rs1.AddNew()
                    rs1.Fields("nom").Value = Trim(Formsoin.nomoriente.Text)
                    rs1.Fields("prenom").Value = Trim(Formsoin.prenomoriente.Text)
                    rs1.Fields("datemaj").Value = Now
                    rs1.Update(, 0)
                    ' Requery reruns the name query so rs1 points at the saved row and its
                    ' identconfrere can be copied into the link below.
                    rs1.Requery()
                End If

                sqlstr = "select * from medtraitant where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and convention ='TRT'"
                rs = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                ' Same rule as mode 1: an existing TRT link is left in place.
                If rs.EOF And rs.BOF Then
                    rs.AddNew()
                    rs.Fields("identgene").Value = dyna_patient.Fields("identifiant").Value
                    rs.Fields("identconfrere").Value = rs1.Fields("identconfrere").Value
                    rs.Fields("convention").Value = "TRT"
                    rs.Update(, 0)

                End If
                rs1.Close()
                rs1 = Nothing

                rs.Close()
                rs = Nothing

            Case 3 'message et demande de confirmation de substitution

                ' Reads the patient's TRT link joined to its confrere, so the names can be
                ' compared before replacing.
                sqlstr = "select * from medtraitant inner join confrere on medtraitant.identconfrere=confrere.identconfrere where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and convention ='TRT'"
                rs = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rs.EOF And rs.BOF Then

                    ' With no TRT link and no Convention text, creeautremt adds the oriented
                    ' doctor without asking.
                    If videsinull(dyna_patient.Fields("convention")) = "" Then
                        creeautremt()
                    Else
                        ' A Convention already naming the oriented doctor, as "name firstname" or
                        ' "name/firstname", needs no change; any other text triggers the
                        ' confirmation.
                        If videsinull(dyna_patient.Fields("convention")) <> Trim(Formsoin.nomoriente.Text) & " " & Trim(Formsoin.prenomoriente.Text) And videsinull(dyna_patient.Fields("convention")) <> Trim(Formsoin.nomoriente.Text) & "/" & Trim(Formsoin.prenomoriente.Text) Then
                            resp = MsgBox("Confirmez-vous le remplacement de Médecin Traitant : " & videsinull(dyna_patient.Fields("convention")) & " par " & Trim(Formsoin.nomoriente.Text) & " " & Trim(Formsoin.prenomoriente.Text), MsgBoxStyle.YesNo)
                            ' 6 is the Yes answer. Convention is cleared before creeautremt, so
                            ' the doctor is then kept only as a medtraitant link.
                            If resp = 6 Then
                                dyna_patient.Edit()
                                dyna_patient.Fields("convention").Value = ""
                                dyna_patient.Update(, 0)
                                creeautremt()
                            End If
                        End If
                    End If

                Else
                    ' The same doctor is already linked as TRT, so nothing is done.
                    If videsinull(rs.Fields("nom")) = Trim(Formsoin.nomoriente.Text) And videsinull(rs.Fields("prenom")) = Trim(Formsoin.prenomoriente.Text) Then


                    Else

                        resp = MsgBox("Confirmez-vous le remplacement de Médecin Traitant : " & videsinull(rs.Fields("nom")) & " " & videsinull(rs.Fields("prenom")) & " par " & Trim(Formsoin.nomoriente.Text) & " " & Trim(Formsoin.prenomoriente.Text), MsgBoxStyle.YesNo)

                        If resp = 6 Then
                            ' Every TRT row returned loses its mark before creeautremt marks the
                            ' new doctor.
                            Do Until rs.EOF
                                If videsinull(rs.Fields("convention")) = "TRT" Then
                                    rs.Edit()
                                    rs.Fields("convention").Value = ""
                                    rs.Update(, 0)

                                End If
                                rs.MoveNext()
                            Loop

                            creeautremt()

                        End If

                    End If
                End If
                rs.Close()
                rs = Nothing
            Case 4
                MsgBox(" a faire")
        End Select
    End Sub
    ''' <summary>
    ''' Ensures a confrere row exists for the oriented doctor's names, after ucasejc, and marks that
    ''' confrere's link to the current patient as TRT, adding the link row if it is missing.
    ''' majautremt clears any earlier TRT mark or Convention text before calling it.
    ''' </summary>
    Public Sub creeautremt()
        Dim rs, rs1 As DAO.Recordset
        Dim id As Integer

        sqlstr = "select * from confrere where nom='" & Replace(ucasejc(Trim(Formsoin.nomoriente.Text)), "'", "''") & "' and prenom='" & Replace(ucasejc(Trim(Formsoin.prenomoriente.Text)), "'", "''") & "'"
        rs1 = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs1.EOF And rs1.BOF Then

            ' recherche le max dans liste des medecins
            sqlstr = "select max(identconfrere) as [maxid] from confrere"

            ' identconfrere is assigned here as the current maximum plus one: a maximum of 41
            ' gives 42, and a Null maximum from an empty table gives 1.
            rs = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

            If rs.EOF And rs.BOF Then
                id = 1
            Else
                If IsDBNull(rs.Fields("maxid").Value) Then
                    id = 1
                Else
                    id = rs.Fields("maxid").Value + 1
                End If
            End If

            rs.Close()
            rs = Nothing

            rs1.AddNew()
            rs1.Fields("nom").Value = ucasejc(Trim(Formsoin.nomoriente.Text))
            rs1.Fields("prenom").Value = ucasejc(Trim(Formsoin.prenomoriente.Text))
            rs1.Fields("datemaj").Value = Now
            rs1.Fields("identconfrere").Value = id

            rs1.Update(, 0)
            ' Requery reruns the name query so rs1 points at the saved row, whose identconfrere
            ' the link query below reads.
            rs1.Requery()
        End If


        ' Looks for any link between the patient and this confrere, whatever its convention, so a
        ' link cleared earlier is reused rather than added twice.
        sqlstr = "select * from medtraitant where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and identconfrere=" & ucasejc(Trim(Str(rs1.Fields("identconfrere").Value)))

        rs = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs.EOF And rs.BOF Then
            rs.AddNew()
            rs.Fields("identgene").Value = dyna_patient.Fields("identifiant").Value
            rs.Fields("identconfrere").Value = rs1.Fields("identconfrere").Value
            rs.Fields("convention").Value = "TRT"
            rs.Update(, 0)

        Else
            ' An existing link, possibly cleared earlier, gets the TRT mark again.
            rs.Edit()
            rs.Fields("convention").Value = "TRT"
            rs.Update(, 0)
        End If

        rs1.Close()
        rs1 = Nothing


        rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Returns True and fills nom and prenom with the patient's treating doctor. The source is the
    ''' Convention text on dyna_patient when it is not empty, otherwise the TRT medtraitant links in
    ''' base_patient. Returns False, leaving nom and prenom untouched, when neither source has one
    ''' or no patient record is current.
    ''' </summary>
    Public Function autremedecintraitant(ByRef nom As Object, ByRef prenom As Object) As Boolean
        Dim rs As DAO.Recordset

        autremedecintraitant = False

        If dyna_patient.EOF And dyna_patient.BOF Then Exit Function

        ' A non-empty Convention takes priority, and medtraitant is not read.
        If VideSinull(dyna_patient.Fields("Convention")) <> "" Then
            autremedecintraitant = True
            If IsDBNull(dyna_patient.Fields("Convention").Value) Then

                nom = ""
                Exit Function
            End If


            ' Splits at the first slash. For "NOM/PRENOM" the slash is at 4, so Left takes 3
            ' characters (NOM) and Right takes 10-4=6 (PRENOM). Without a slash the whole text
            ' goes to nom and prenom keeps its previous value.
            If InStr(1, dyna_patient.Fields("Convention").Value, "/") <> 0 Then
                nom = Left(dyna_patient.Fields("convention").Value, InStr(1, dyna_patient.Fields("convention").Value, "/") - 1)
                prenom = Right(dyna_patient.Fields("convention").Value, Len(dyna_patient.Fields("convention").Value) - InStr(1, dyna_patient.Fields("convention").Value, "/"))

            Else
                ' 1 seul champ nom

                nom = dyna_patient.Fields("convention").Value
            End If
            Exit Function
        End If

        sqlstr = "select * from medtraitant inner join confrere on medtraitant.identconfrere=confrere.identconfrere where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value))

        rs = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF And rs.BOF Then
        Else
            ' Every row is scanned, so with several TRT links the last one returned wins.
            Do Until rs.EOF
                If Trim(videsinull(rs.Fields("convention"))) = "TRT" Then
                    autremedecintraitant = True
                    nom = Trim(videsinull(rs.Fields("nom")))
                    prenom = Trim(videsinull(rs.Fields("prenom")))
                End If


                rs.MoveNext()
            Loop
        End If

        rs.Close()
        rs = Nothing


    End Function
    ''' <summary>
    ''' Clears both treating-doctor check boxes and the oriented doctor's names on Formsoin; the
    ''' result is -1 on every call.
    ''' </summary>
    Public Function reinitparcours() As Integer

        reinitparcours = -1

        Formsoin.Checkjemt.CheckState = 0
        Formsoin.Checkdeclmt.CheckState = 0

        Formsoin.nomoriente.Text = ""
        Formsoin.prenomoriente.Text = ""

    End Function
    ''' <summary>
    ''' True when the prestations table has the code and its nonsoumisemtm flag is off; an unknown
    ''' code gives False.
    ''' </summary>
    Public Function prestationsoumisemtm(ByRef acte As Object) As Boolean

        Dim rs As DAO.Recordset
        Dim sqlstr As String

        sqlstr = "select * from prestations where code='" & Trim(acte) & "'"
        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If rs.EOF And rs.BOF Then
            prestationsoumisemtm = False
        Else
            prestationsoumisemtm = Not (rs.Fields("nonsoumisemtm").Value)
        End If

        rs.Close()
        rs = Nothing

    End Function
    ''' <summary>
    ''' Computes the mtm amount of the prestation at saisiefse(ind1).prestfac(ind2) as a percentage
    ''' of its baseremb, using T14 rows and a cap. The amount is written to facfse.prest rather than
    ''' returned.
    ''' </summary>
    Public Function calculmtmhorsparcours(ByRef ind1 As Integer, ByRef ind2 As Integer) As Integer
        Dim rs As DAO.Recordset
        Dim sqlstr As String
        Dim mtmmt, mtmaf As String
        Dim k As Integer
        Dim okmtm As Boolean
        ' The selected caption is matched against T14.parcours; with no selection the text NON
        ' DETERMINE is used instead.
        If Formsoin.listmt.SelectedIndex > -1 Then
            mtmmt = Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex)
        Else
            mtmmt = "NON DETERMINE"
        End If

        ' A blank topMT is compared as N.
        If Trim(facfse.ident.topMT) = "" Then
            mtmaf = "N"
        Else
            mtmaf = facfse.ident.topMT
        End If

        ' mtm is reset first, so each exit below that computes nothing leaves 0 on the prestation.
        facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = 0
        ' Maternity, an ALD line, work accident, or ACS with tpamo O skip the calculation.
        If facfse.ident.matfse = "O" Then GoTo sortie ' mater l prise en charge par patient
        If saisiefse(ind1).ald = "O" Then GoTo sortie
        If facfse.ident.acctfse = "O" Then GoTo sortie ' MTM prise en charge patietn, accident de travail si pas majoration deja prise suite a accident de travail
        If facfse.ident.ACS And facfse.ident.tpamo = "O" Then GoTo sortie 'mtm n est pas payée par un attestaire dont le risque amo est couvert par le reelsSS
        ' voir aussi la prise en charge dans le parametrage des complementaires

        If DateDiff(DateInterval.Day, CDate(saisiefse(ind1).datesaisie), CDate("01/01/2006")) <= 0 Then


            ' Runs only when rate modulation is on, which geretopparcours sets in some
            ' hors-parcours and hors-accès branches. The entry date must also be on or after a
            ' fixed cutoff, meaning DateDiff from the entry to the cutoff is zero or negative.
            If facfse.ident.modulationtaux Then
                sqlstr = "select * from T14"
                rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                ' Each matching T14 row overwrites mtm, so the last match in table order decides.
                Do Until rs.EOF

                    ' natureassu is paired with the insurance case: T with work accident, A with
                    ' maternity, M when neither applies.
                    If (((facfse.ident.acctfse = "O") And rs.Fields("natureassu").Value = "T") Or ((facfse.ident.matfse = "O") And rs.Fields("natureassu").Value = "A")) _
                       Or ((facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O") And rs.Fields("natureassu").Value = "M") Then

                        ' regime and caisse set to 0 are wildcards; otherwise they must equal the
                        ' values on the Vitale card.
                        If rs.Fields("regime").Value = 0 Or rs.Fields("regime").Value = Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) Then
                            If rs.Fields("caisse").Value = 0 Or rs.Fields("caisse").Value = Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) Then
                                'test sur prestas
                                If (videsinull(rs.Fields("Prestation")) = "" Or videsinull(rs.Fields("Prestation")) = "T141" And (facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaCCAM Or prestationsoumisemtm(facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_renamed)) Or videsinull(rs.Fields("Prestation")) = facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_renamed) Then
                                    ' In the prestation test above, And binds tighter than Or. It
                                    ' therefore passes for a blank Prestation, for T141 when the
                                    ' act is CCAM or prestationsoumisemtm is True, or for an exact
                                    ' code match. justifexo must be blank or equal to codjustif.
                                    If videsinull(rs.Fields("justifexo")) = "" Or videsinull(rs.Fields("justifexo")) = CStr(facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustif) Then
                                        'test sur parcours
                                        If videsinull(rs.Fields("parcours")) = "" Or (videsinull(rs.Fields("parcours")) = mtmmt) Then
                                            ' topMT must be blank or equal to mtmaf, as the
                                            ' parcours column must be blank or equal to the
                                            ' selected caption.
                                            If videsinull(rs.Fields("topMT")) = "" Or (videsinull(rs.Fields("topMT")) = mtmaf) Then
                                                ' A prestation with a zero reimbursement rate gets
                                                ' no amount.
                                                If facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb > 0 Then

                                                    ' Entries before a second cutoff use a fixed rule of
                                                    ' 20 percent of baseremb, capped at 5. With baseremb
                                                    ' 23, 4.6 is under 5 so mtm is 4.6; with 30, 6 is
                                                    ' not under 5 so mtm is 5.
                                                    If DateDiff(DateInterval.Day, CDate(saisiefse(ind1).datesaisie), CDate("31/01/2009")) > 0 Then
                                                        If 5 > arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * 20 / 100) Then
                                                            ' Regime 3 rows for a regime 3 card on one specific
                                                            ' entry date use 25 percent instead.
                                                            If rs.Fields("regime").Value = 3 And Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 3 And saisiefse(ind1).datesaisie = "16/01/2008" Then
                                                                facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * 25 / 100
                                                            Else
                                                                facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * 20 / 100
                                                            End If
                                                        Else
                                                            facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = 5
                                                        End If
                                                    Else
                                                        ' Later entries use the row's tauxhorsparcours,
                                                        ' capped at plafondmtm from determineplafondmtm.
                                                        ' With baseremb 25 and a rate of 40 the amount is
                                                        ' 10, so a plafondmtm of 8 gives mtm 8. The cap test
                                                        ' uses arrondi1-rounded figures.
                                                        If plafondmtm > arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * zerorsinull(rs.Fields("tauxhorsparcours")) / 100) Then
                                                            facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * zerorsinull(rs.Fields("tauxhorsparcours")) / 100
                                                        Else
                                                            facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = plafondmtm
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End If

                    End If
                    rs.MoveNext()
                Loop
                rs.Close()
                rs = Nothing
            End If
        End If
sortie:
    End Function
    ''' <summary>
    ''' Reloads Formsoin.listmt from nouvelleliste only when it differs from the ancienneliste
    ''' snapshot, in count or in any item. It then reselects anciennevaleur through remettreliste,
    ''' or selects the first item when that value is empty. An identical list is left as it is, with
    ''' its current selection.
    ''' </summary>
    Public Sub listemtancienne(ByRef anciennevaleur As Object, ByRef reinit As Object)
        Dim i As Integer
        Dim okmodif As Boolean
        Dim indice As Integer
        If nbancienneliste <> nbnouvelleliste Then
            rechargelistemt()


            ' A new list with no items leaves the control cleared and nothing selected.
            If Formsoin.listmt.Items.Count > 0 Then

                If anciennevaleur = "" Then
                    Formsoin.listmt.SelectedIndex = 0
                Else
                    remettreliste(anciennevaleur, reinit)
                End If

            End If

        Else
            ' With equal counts, items are compared from index 1, and the first difference
            ' triggers the reload.
            For i = 1 To nbancienneliste
                If ancienneliste(i) <> nouvelleliste(i) Then
                    rechargelistemt()
                    If anciennevaleur = "" Then
                        Formsoin.listmt.SelectedIndex = 0
                    Else
                        remettreliste(anciennevaleur, reinit)
                    End If
                    Exit Sub
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies nouvelleliste slots 1..nbnouvelleliste into Formsoin.listmt. The control is hidden
    ''' while it is refilled, and Clear drops the selection, so callers reselect afterwards.
    ''' </summary>
    Public Sub rechargelistemt()
        'on commence par décharger le control
        Dim i As Integer
        Formsoin.listmt.Visible = False
        Formsoin.listmt.Items.Clear()

        For i = 1 To nbnouvelleliste
            Formsoin.listmt.Items.Add(nouvelleliste(i))
        Next
        Formsoin.listmt.Visible = True

    End Sub
    ''' <summary>
    ''' Rebuilds the choices offered in Formsoin.listmt for the current invoice; the first test that
    ''' applies decides the list. The order is: feature off, no beneficiary, no billed line, then
    ''' patient, act or practitioner not concerned, then emergency conditions, then the
    ''' treating-doctor box, then the age band from condaccesdirect combined with the declaration
    ''' box. Returns -1 when the gestionparcours key is 0; reinit is passed on to remettreliste.
    ''' </summary>
    Public Function gereaffichageparcours(ByRef reinit As Integer) As Integer
        Dim i As Integer
        Dim nombre As Short
        Dim anciennevaleur As Object
        Dim reinit1 As Object
        Dim recharge As Object


        ' The gestionparcours key in the general section of tcecini defaults to 1, which keeps the
        ' feature on.
        If GetPrivateProfileint("general", "gestionparcours", 1, tcecini) = 0 Then
            gereaffichageparcours = -1
            Exit Function
        End If

        ' valactuelle keeps the caption selected before the rebuild so it can be reselected if it
        ' is still offered.
        If Formsoin.listmt.SelectedIndex > -1 Then
            valactuelle = Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex)
        End If

        ' Items 0..Count-1 go to slots 1..Count of the snapshot, leaving slot 0 unused.
        ReDim ancienneliste(Formsoin.listmt.Items.Count)
        nbancienneliste = Formsoin.listmt.Items.Count
        For i = 0 To Formsoin.listmt.Items.Count - 1
            ancienneliste(i + 1) = Compatibility.VB6.Support.GetItemString(Formsoin.listmt, i)
        Next

        ' The candidate list starts empty for this rebuild.
        nbnouvelleliste = 0
        ReDim nouvelleliste(0)

        ' Without a beneficiary the control is cleared directly and no comparison is made.
        If benec = 0 Then
            Formsoin.listmt.Items.Clear()
            Exit Function

        End If

        ' Searches the 202 entry slots for one with prestation text and a billed prestation index;
        ' i reaches 202 only when none qualifies.
        For i = 0 To 201
            If saisiefse(i).prestasaisie <> "" Then
                If saisiefse(i).prestfac(0) <> 0 Then Exit For
            End If
        Next

        ' No billed line yet: comparing an empty candidate list clears the control if it had
        ' items.
        If i = 202 Then
            listemtancienne("", reinit)
            Exit Function
        End If
        ' The three not-concerned cases offer only the not-concerned caption and pass an empty
        ' previous value, so the first item ends up selected.
        If patientconcerne() = False Then

            ajoutedanslalistemt(PCS_NON_CONCERNE)
            listemtancienne("", reinit)
            Exit Function
        End If
        If acteconcerne() = False Then
            ajoutedanslalistemt(PCS_NON_CONCERNE)
            listemtancienne("", reinit)
            Exit Function
        End If


        If psconcerneparcours = False Then
            ajoutedanslalistemt(PCS_NON_CONCERNE)
            listemtancienne("", reinit)
            Exit Function
        End If


        ' Emergency conditions in the entered acts offer only Urgence and Hors parcours.
        If conditionurgence() = True Then
            ajoutedanslalistemt(PCS_URGENCE)
            ajoutedanslalistemt(PCS_HORS_PARCOURS)
            listemtancienne("", reinit)
            Exit Function
        End If

        ' With the treating-doctor box ticked, only Traitant, Nouveau and Urgence are offered.
        If Formsoin.Checkjemt.Checked Then
            ajoutedanslalistemt(PCS_TRAITANT)
            ajoutedanslalistemt(PCS_NOUVEAU)
            ajoutedanslalistemt(PCS_URGENCE)

            listemtancienne(valactuelle, reinit)
            Exit Function
        End If
        ' condaccesdirect gives 0, 1 or 2 from the patient's age against the specialty's two age
        ' bands. Result 2 offers no Accès direct entry; result 1 offers it only with a declared
        ' treating doctor.
        nombre = condaccesdirect()

        If nombre > 0 Then

            If nombre = 2 Then

                ajoutedanslalistemt(PCS_ACHOISIR)
                If Formsoin.Checkdeclmt.CheckState = 1 Then
                    ajoutedanslalistemt(PCS_ORIENTE_MT)
                    ajoutedanslalistemt(PCS_HORS_RESIDENCE)
                    ajoutedanslalistemt(PCS_ARMEE)
                End If
                ajoutedanslalistemt(PCS_HORS_ACCES)
                ajoutedanslalistemt(PCS_URGENCE)
                ajoutedanslalistemt(PCS_HORS_PARCOURS)
                listemtancienne(valactuelle, reinit)
            Else
                If Formsoin.Checkdeclmt.CheckState = 1 Then
                    ajoutedanslalistemt(PCS_ACHOISIR)
                    ajoutedanslalistemt(PCS_ACCES_DIRECT)
                    ajoutedanslalistemt(PCS_HORS_ACCES)
                    ajoutedanslalistemt(PCS_ORIENTE_MT)
                    ajoutedanslalistemt(PCS_HORS_PARCOURS)
                    ajoutedanslalistemt(PCS_HORS_RESIDENCE)
                    ajoutedanslalistemt(PCS_URGENCE)
                    ajoutedanslalistemt(PCS_ARMEE)
                    listemtancienne(valactuelle, reinit)
                Else

                    ajoutedanslalistemt(PCS_ACHOISIR)
                    ajoutedanslalistemt(PCS_HORS_ACCES)
                    ajoutedanslalistemt(PCS_HORS_PARCOURS)
                    ajoutedanslalistemt(PCS_HORS_RESIDENCE)
                    ajoutedanslalistemt(PCS_URGENCE)
                    ajoutedanslalistemt(PCS_ARMEE)
                    listemtancienne(valactuelle, reinit)

                End If
            End If


        Else

            ' Outside both age bands, the recently-installed and under-medicalised captions are
            ' added first, before the placeholder, when their checks pass.
            If Formsoin.Checkdeclmt.CheckState = 1 Then
                If recemmentinstalle() Then
                    ajoutedanslalistemt(PCS_GENE_NOUVEAU)
                End If
                If sousmedicalisee() Then
                    ajoutedanslalistemt(PCS_SOUS_MEDICALISEE)
                End If

                ajoutedanslalistemt(PCS_ACHOISIR)
                ajoutedanslalistemt(PCS_ORIENTE_MT)
                ajoutedanslalistemt(PCS_ORIENTE_AUTRE)
                ajoutedanslalistemt(PCS_HORS_PARCOURS)
                ajoutedanslalistemt(PCS_HORS_RESIDENCE)
                ajoutedanslalistemt(PCS_URGENCE)
                ajoutedanslalistemt(PCS_REMPLACE)
                ajoutedanslalistemt(PCS_ARMEE)


                listemtancienne(valactuelle, reinit)


            Else

                ' Without a declared treating doctor, only the placeholder and situations that
                ' need no declaration are offered.
                ajoutedanslalistemt(PCS_ACHOISIR)
                ajoutedanslalistemt(PCS_HORS_PARCOURS)
                ajoutedanslalistemt(PCS_HORS_RESIDENCE)
                ajoutedanslalistemt(PCS_ARMEE)
                ajoutedanslalistemt(PCS_URGENCE)
                listemtancienne(valactuelle, reinit)
            End If
        End If

    End Function
    ''' <summary>
    ''' Reselects valactuelle in Formsoin.listmt after a reload. It selects index 0 when reinit is 1
    ''' or valactuelle is empty, otherwise the item with that caption, falling back to index 0 when
    ''' none matches.
    ''' </summary>
    Public Sub remettreliste(ByRef valactuelle As Object, ByRef reinit As Object)
        encoursgp = True

        ' Clearing the selection first lets the test after the loop detect that no caption
        ' matched.
        Formsoin.listmt.SelectedIndex = -1
        If reinit = 1 Or valactuelle = "" Then
            Formsoin.listmt.SelectedIndex = 0
        Else
            Dim ind As Integer
            ' The loop does not stop at a match, so with duplicate captions the last one is
            ' selected.
            For ind = 0 To Formsoin.listmt.Items.Count - 1
                ' Lets the form process pending messages on each item.
                System.Windows.Forms.Application.DoEvents()
                If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, ind) = valactuelle Then
                    Formsoin.listmt.SelectedIndex = ind
                End If
            Next

            If Formsoin.listmt.SelectedIndex = -1 Then
                If Formsoin.listmt.Items.Count > 0 Then
                    Formsoin.listmt.SelectedIndex = 0
                End If
            End If

        End If

        encoursgp = False


    End Sub
    ''' <summary>
    ''' Turns the selected pathway into facfse.ident.topMT, IPS, majorationok, depassementok and
    ''' modulationtaux. Tests run in a fixed order, and the first that applies sets the values and
    ''' returns. Emergency and not-concerned cases therefore take precedence over the list choice,
    ''' and the treating-doctor box takes precedence over hors parcours. Unmatched selections end
    ''' with topMT O and a blank IPS; the placeholder or an empty list leave the fields unchanged.
    ''' </summary>
    Public Function geretopparcours() As Integer

        ' Emergency conditions in the acts plus the Urgence choice give a blank topMT and IPS U,
        ' with modulation off.
        If conditionurgence() And choixurgence() Then


            facfse.ident.topMT = " "
            facfse.ident.IPS = "U"

            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

            Exit Function
        End If


        ' An emergency choice without emergency conditions sets topMT and IPS, and sets the three
        ' flags as the emergency case does.
        If choixurgence() Then
            If Formsoin.Checkjemt.CheckState = 1 Then
                facfse.ident.topMT = "O"

            Else
                facfse.ident.topMT = " "

            End If
            facfse.ident.IPS = "U"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If


        ' Patient, act or practitioner outside the scheme: topMT and IPS are blank and modulation
        ' is off.
        If patientconcerne() = False Then

            facfse.ident.topMT = " "
            facfse.ident.IPS = " "
            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If

        If acteconcerne() = False Then
            facfse.ident.topMT = " "
            facfse.ident.IPS = " "
            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If

        If psconcerneparcours = False Then

            facfse.ident.topMT = " "
            facfse.ident.IPS = " "
            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

            Exit Function
        End If

        ' Hors résidence gives IPS H, with topMT O for a declared treating doctor and N otherwise;
        ' the armées case below uses the same rule with IPS M.
        If horsresidence() Then
            facfse.ident.IPS = "H"
            If Formsoin.Checkdeclmt.CheckState = 1 Then
                facfse.ident.topMT = "O"
            Else
                facfse.ident.topMT = "N"
            End If
            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If

        If medecindesarmees() Then
            facfse.ident.IPS = "M"
            If Formsoin.Checkdeclmt.CheckState = 1 Then
                facfse.ident.topMT = "O"
            Else
                facfse.ident.topMT = "N"
            End If
            facfse.ident.majorationok = determinemajorationok()

            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            ' The armées case enables the oriented-doctor name fields, which controleparcours
            ' requires when no treating doctor is declared.
            formsoin.nomoriente.Enabled = True
            formsoin.prenomoriente.Enabled = True
            Exit Function
        End If

        ' With the treating-doctor box ticked, IPS is N when Nouveau is selected and T otherwise,
        ' and the majoration, dépassement and modulation flags are all off.
        If Formsoin.Checkjemt.CheckState = 1 Then

            facfse.ident.topMT = "O"

            If nouveautraitant() Then
                facfse.ident.IPS = "N"
            Else
                facfse.ident.IPS = "T"
            End If
            facfse.ident.majorationok = False
            facfse.ident.depassementok = False
            facfse.ident.modulationtaux = False
            Exit Function

        End If

        ' Hors parcours and Hors accès both give IPS S with dépassement allowed. Modulation
        ' applies in every case except Hors accès with a declared treating doctor.
        If horsparcours() Or horsaccesdirect() Then
            facfse.ident.IPS = "S"
            If horsaccesdirect() Then
                If Formsoin.Checkdeclmt.CheckState = 1 Then
                    facfse.ident.topMT = "O"
                    facfse.ident.majorationok = determinemajorationok()
                    facfse.ident.depassementok = True
                    facfse.ident.modulationtaux = False
                Else
                    facfse.ident.majorationok = determinemajorationok()
                    facfse.ident.topMT = "N"
                    facfse.ident.depassementok = True
                    facfse.ident.modulationtaux = True
                End If


            Else
                If Formsoin.Checkdeclmt.CheckState = 1 Then
                    facfse.ident.topMT = "O"
                Else
                    ' Hors parcours without a declaration gives topMT N when Checkpasmt is ticked,
                    ' blank otherwise.
                    If Formsoin.Checkpasmt.CheckState = 1 Then
                        facfse.ident.topMT = "N"
                    Else
                        facfse.ident.topMT = " "
                    End If
                End If
                facfse.ident.majorationok = determinemajorationok()
                facfse.ident.depassementok = True
                facfse.ident.modulationtaux = True
            End If

            Exit Function
        End If

        ' Remplacé gives topMT O and IPS R with all three flags off.
        If medecintraitantsubstitution() Then
            facfse.ident.topMT = "O"
            facfse.ident.IPS = "R"
            facfse.ident.majorationok = False
            facfse.ident.depassementok = False
            facfse.ident.modulationtaux = False
            Exit Function
        End If

        ' Accès direct (D), orienté par médecin traitant (O) and orienté par autre médecin (M) all
        ' set topMT O and turn modulation off.
        If accesdirect() Then
            facfse.ident.topMT = "O"
            facfse.ident.IPS = "D"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function

        End If

        If orienteparmt() Then

            facfse.ident.topMT = "O"
            facfse.ident.IPS = "O"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function

        End If

        If orienteautre() Then

            facfse.ident.topMT = "O"
            facfse.ident.IPS = "M"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function

        End If

        ' J and B each need both their eligibility check and the matching selected caption.
        If recemmentinstalle() And Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_GENE_NOUVEAU Then
            facfse.ident.topMT = "O"
            facfse.ident.IPS = "J"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If

        If sousmedicalisee() And Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_SOUS_MEDICALISEE Then
            facfse.ident.topMT = "O"
            facfse.ident.IPS = "B"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False
            Exit Function
        End If


        ' The placeholder leaves every field as it was; controleparcours is where that choice is
        ' reported.
        If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_ACHOISIR Then
            Exit Function
        End If

        If Formsoin.listmt.Items.Count = 0 Then Exit Function

        Dim keynom As String
        Dim controleerreur As Integer
        keynom = "general"
        Dim keyval As String = "afficheerreurparcours"
        ' The afficheerreurparcours key, default 0, enables a message for selections no branch
        ' above handles, such as Nouveau without the treating-doctor box.
        controleerreur = GetPrivateProfileint(keynom, keyval, 0, tcecini)
        If controleerreur <> 0 Then
            MsgBox("Cas d'erreur de gestion du parcours de soins")
        End If

        ' Fallback for any other selection: topMT O with a blank IPS.
        facfse.ident.topMT = "O"
        facfse.ident.IPS = " "
        Exit Function

    End Function
    ''' <summary>
    ''' This function and the one-line predicates below compare the selected caption with a single
    ''' PCS_ constant and return False when nothing is selected.
    ''' </summary>
    Public Function medecintraitantsubstitution() As Boolean
        medecintraitantsubstitution = False

        If Formsoin.listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_REMPLACE Then
                medecintraitantsubstitution = True
            End If
        End If

    End Function
    ''' <summary>
    ''' True when a treating doctor is declared and the first installation date is less than durval
    ''' months before the feuille de soins date. durval comes from the T18 row with contexte 1 for
    ''' the practitioner's specialty or the wildcard 0.
    ''' </summary>
    Public Function recemmentinstalle() As Boolean
        Dim rs As DAO.Recordset
        Dim sqlstr As String
        recemmentinstalle = False

        ' Ordering by specialite descending puts a specialty-specific row before the wildcard 0
        ' row, and only the first row is read.
        sqlstr = "select * from t18 where contexte=1 and (specialite=0 or specialite=" & Compatibility.VB6.Support.Format(situcps(situec).Fields(13), "00") & ") order by specialite desc"
        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If rs.EOF And rs.BOF Then
        Else
            If Formsoin.Checkdeclmt.CheckState = 1 Then
                If IsDate(vbcartecps.datepreminstall.Value) Then

                    If IsDate(Formsoin.datefds.Text) Then

                        ' A month counts as 30.45 days. durval 24 gives a limit of 730.8 days, so
                        ' 730 days since installation still qualify.
                        If DateDiff(DateInterval.Day, CDate(vbcartecps.datepreminstall.Value), CDate(Formsoin.datefds.Text)) < 30.45 * zerorsinull(rs.Fields("durval")) Then
                            recemmentinstalle = True
                        End If
                    End If
                End If
            End If
        End If

        rs.Close()
        rs = Nothing

    End Function
    ''' <summary>
    ''' Same rule as recemmentinstalle, using T18 contexte 2 and the under-medicalised zone
    ''' installation date.
    ''' </summary>
    Public Function sousmedicalisee() As Boolean
        Dim rs As DAO.Recordset
        Dim sqlstr As String
        sousmedicalisee = False


        sqlstr = "select * from t18 where contexte=2 and (specialite=0 or specialite=" & Compatibility.VB6.Support.Format(situcps(situec).Fields(13), "00") & ") order by specialite desc"
        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If rs.EOF And rs.BOF Then
        Else
            If Formsoin.Checkdeclmt.CheckState = 1 Then
                If IsDate(vbcartecps.dateinstallsm.Value) Then

                    If IsDate(Formsoin.datefds.Text) Then

                        If DateDiff(DateInterval.Day, CDate(vbcartecps.dateinstallsm.Value), CDate(Formsoin.datefds.Text)) < 30.45 * zerorsinull(rs.Fields("durval")) Then
                            sousmedicalisee = True
                        End If
                    End If
                End If
            End If
        End If

        rs.Close()
        rs = Nothing


    End Function
    Public Function orienteparmt() As Boolean
        orienteparmt = False
        If Formsoin.listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_ORIENTE_MT Then
                orienteparmt = True
            End If
        End If
    End Function

    Public Function choixnonconcerne() As Boolean
        choixnonconcerne = False
        If Formsoin.listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_NON_CONCERNE Then
                choixnonconcerne = True
            End If
        End If
    End Function
    Public Function orienteautre() As Boolean
        orienteautre = False
        If Formsoin.listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_ORIENTE_AUTRE Then
                orienteautre = True
            End If
        End If
    End Function
    Public Function accesdirect() As Boolean
        accesdirect = False
        If Formsoin.listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_ACCES_DIRECT Then
                accesdirect = True
            End If
        End If
    End Function
    'renvoie un code sur la tranche d'âge atteinte par le patient dans sa spécialité
    '0 : aucune tranche atteinte
    '1 : tranche abasée
    '2 : tranche hbasée
    Public Function condaccesdirect() As Short
        Dim sqlstr As String
        Dim rs As DAO.Recordset
        Dim age As Integer
        Dim dateaxaa As String
        Dim okneuf As Boolean

        ' Reads the age bands of the practitioner's specialty. An unknown specialty, or one with
        ' all four bounds at 0, gives 0.
        condaccesdirect = 0
        sqlstr = "select * from specialites where code=" & vbcartecps.situcps(situec).Fields(13)
        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If rs.EOF And rs.BOF Then
        Else

            If zerosinull(rs.Fields("adsagemin")) = 0 And zerosinull(rs.Fields("adsagemax")) = 0 And zerosinull(rs.Fields("hadsagemin")) = 0 And zerosinull(rs.Fields("hadsagemax")) = 0 Then
                rs.Close()
                rs = Nothing
                Exit Function
            End If
            ' With a readable birth date, DateDiff in years counts calendar-year changes, not
            ' completed years: born late in one year and billed early in the next counts as 1.
            If IsDate(cvdatejjmmaaaa(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE))) Then
                If IsDate(facfse.ident.datfse) Then

                    age = DateDiff(DateInterval.Year, cvdatejjmmaaaa(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)), facfse.ident.datfse)
                    ' The first band is tested first, so an age inside both bands gives 1. A Null
                    ' upper bound reads as 999 through neufsinull, leaving the band open.
                    If (age >= zerosinull(rs.Fields("adsagemin"))) And (age <= neufsinull(rs.Fields("adsagemax"))) Then
                        condaccesdirect = 1
                    ElseIf (age >= zerosinull(rs.Fields("hadsagemin"))) And (age <= neufsinull(rs.Fields("hadsagemax"))) Then
                        condaccesdirect = 2
                    End If
                Else
                    condaccesdirect = 0

                End If
            Else
                ' Without a readable birth date, a band from 0 to more than 200 covers any age, so
                ' it applies anyway.
                If zerosinull(rs.Fields("adsagemin")) = 0 And zerosinull(rs.Fields("adsagemax")) > 200 Then
                    condaccesdirect = 1
                ElseIf zerosinull(rs.Fields("hadsagemin")) = 0 And zerosinull(rs.Fields("hadsagemax")) > 200 Then
                    condaccesdirect = 2
                Else
                    ' Otherwise the age is taken from the year in the first four characters of the
                    ' stored birth date, as if born at the start of that year.
                    dateaxaa = Left(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 4) & "01010000"
                    If IsDate(cvdatejjmmaaaa(dateaxaa)) Then
                        If IsDate(facfse.ident.datfse) Then
                            age = DateDiff(DateInterval.Year, cvdatejjmmaaaa(dateaxaa), facfse.ident.datfse)
                            If (age >= zerosinull(rs.Fields("adsagemin"))) And (age <= neufsinull(rs.Fields("adsagemax"))) Then
                                condaccesdirect = 1
                            ElseIf (age >= zerosinull(rs.Fields("hadsagemin"))) And (age <= neufsinull(rs.Fields("hadsagemax"))) Then
                                condaccesdirect = 2
                            End If
                        Else
                            condaccesdirect = 0
                        End If
                    Else
                        condaccesdirect = 0
                    End If
                End If
            End If
        End If

        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Null becomes 999 so an absent maximum age sets no limit; any other value is returned as a
    ''' Short.
    ''' </summary>
    Public Function neufsinull(ByVal entree As Object) As Short
        If IsDBNull(entree.value) Then
            neufsinull = 999
        Else
            neufsinull = entree.Value

        End If

    End Function



    Public Function horsaccesdirect() As Boolean
        horsaccesdirect = False
        If Formsoin.listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_HORS_ACCES Then
                horsaccesdirect = True
            End If
        End If
    End Function
    'Si un parcours est choisi, renvoie vrai - 
    'Sinon Renvoie faux
    Public Function choixparcoursfait() As Boolean
        Dim indice As Integer

        choixparcoursfait = False
        ' A choice counts as made when the treating-doctor box is ticked, or when an item other
        ' than the placeholder or the not-concerned caption is selected. AndAlso keeps
        ' GetItemString from being called with index -1.
        indice = Formsoin.listmt.SelectedIndex
        If Formsoin.Checkjemt.Checked Or (indice > -1 AndAlso Compatibility.VB6.Support.GetItemString(Formsoin.listmt, indice) <> PCS_ACHOISIR AndAlso Compatibility.VB6.Support.GetItemString(Formsoin.listmt, indice) <> PCS_NON_CONCERNE) Then
            choixparcoursfait = True
        End If

    End Function
    Public Function horsparcours() As Boolean
        horsparcours = False
        If Formsoin.listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_HORS_PARCOURS Then
                horsparcours = True
            End If
        End If
    End Function
    Public Function nouveautraitant() As Boolean
        nouveautraitant = False
        If Formsoin.listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_NOUVEAU Then
                nouveautraitant = True
            End If
        End If
    End Function
    Public Function medecindesarmees() As Boolean
        medecindesarmees = False
        If Formsoin.listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_ARMEE Then
                medecindesarmees = True
            End If
        End If
    End Function
    Public Function horsresidence() As Boolean
        horsresidence = False
        If Formsoin.listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_HORS_RESIDENCE Then
                horsresidence = True
            End If
        End If
    End Function
    ''' <summary>
    ''' True unless a T152 row matches the patient, or the invoice is SMG, CASAME is ticked, no
    ''' beneficiary is selected, or the birth date is missing, not a string or shorter than 8
    ''' characters; T152 rows thus describe excluded patients. date0 and datderprest default to the
    ''' first entry line's date and date_de_reference_AMO. controleparcours and
    ''' positionneparcourslignes pass one line's date for both.
    ''' </summary>
    Public Function patientconcerne(Optional ByVal date0 As String = "", Optional ByVal datderprest As String = "") As Boolean
        Dim nir, nmcomplet As String
        Dim rs As DAO.Recordset
        Dim sqlstr As String
        Dim i As Integer
        Dim datenaissance As Date
        Dim agemin, agemax As Double

        Try
            ' Filling in the defaults has its own Try block, so any failure reading saisiefse or
            ' the reference date returns False.
            If date0 = "" Then date0 = saisiefse(0).datesaisie
            If datderprest = "" Then datderprest = CStr(date_de_reference_AMO)
        Catch ex As Exception
            patientconcerne = False
            Exit Function
        End Try

        Try

            ' T152 is read whole and each row is filtered in code below.
            sqlstr = "select * from t152"
            ' Starts as True; only the checks and a matching T152 row below set it to False.
            patientconcerne = True
            '30/03/2009
            'si SMG alors patient non concerne par MCS
            If facfse.ident.SMGfse = "O" Then
                patientconcerne = False
                Exit Function
            End If

            If Formsoin.CASAME.CheckState = 1 Then
                patientconcerne = False
                Exit Function
            End If

            If benec = 0 Then
                patientconcerne = False
                Exit Function
            End If

        Catch ex As Exception
            Log("Patient concerné erreur sur tests préliminaires de date de naissance " & i)
            patientconcerne = False
            Exit Function
        End Try
        Try
            ' i records how far the checks got, and the Catch blocks write it to the log.
            i = -2

            If VITALE.benef Is Nothing Then
                patientconcerne = False
                Exit Function
            End If
            i = -1
            If UBound(VITALE.benef) < 1 Then
                patientconcerne = False
                Exit Function
            End If

            i = 0
            If VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE) Is Nothing Then
                patientconcerne = False
                Exit Function
            End If
            i = 1
            If Not TypeOf VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE) Is String Then
                patientconcerne = False
                Exit Function
            End If
            i = 2
            If Len(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)) < 8 Then
                patientconcerne = False
                Exit Function
            End If

            i = 3
            If Not IsDate(cvdatejjmmaaaa(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE))) Then
                ' An unreadable full date falls back to 1 January of its year when the year lies
                ' between 1900 and the current year.
                If Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4) > 1899 And Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4) <= Year(Now) Then
                    datenaissance = CDate("01/01/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4))
                Else
                    ' A year outside that range returns with the True set above, without reading
                    ' T152.
                    Exit Function
                End If
            Else

                datenaissance = cvdatejjmmaaaa(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE))
            End If
            'aprés la date de naissance de l'enfant mais avant la date de derniere période de prise en charge
        Catch ex As Exception
            Log("Erreur sur tests de date de naissance " & i)
            patientconcerne = False
            Exit Function
        End Try
        i = -3

        Try
            '3eme test : age dans les limites

            i = -2
            rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

            Try
                i = -1

                If rs.EOF And rs.BOF Then
                Else
                    Do Until rs.EOF
                        i = 0
                        agemin = zerorsinull(rs.Fields("agemina"))
                        agemax = zerorsinull(rs.Fields("agemaxa"))
                        ' An agemaxa of 0 means there is no upper age limit.
                        If agemax = 0 Then agemax = 999
                        i = i + 1
                        ' regime, caisse and centre set to 0 are wildcards; otherwise each must
                        ' equal the insured person's Vitale value.
                        If (zerosinull(rs.Fields("regime")) = 0 Or zerosinull(rs.Fields("regime")) = Val(VITALE.assure.Fields(VITALE_CODE_REGIME))) Then
                            i = i + 1
                            If zerosinull(rs.Fields("caisse")) = 0 Or zerosinull(rs.Fields("caisse")) = Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) Then
                                i = i + 1
                                If (zerosinull(rs.Fields("centre")) = 0 Or zerosinull(rs.Fields("centre")) = Val(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE))) Then
                                    i = i + 1
                                    ' T152 rows are tested only when the full birth date is
                                    ' readable.
                                    If IsDate(cvdatejjmmaaaa(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE))) Then
                                        i = i + 1
                                        If IsDate(datderprest) And IsDate(date0) Then

                                            i = i + 1
                                            'la date de reference dans la feuille de soin doit etre > date de naissance majorée de agemin tandis que la date tres reference doit etre < date de naissance majorée de agemax
                                            If date0 > DateAdd(DateInterval.Year, agemin, datenaissance) Then


                                                i = i + 1

                                                ' A row matches when date0 is later than birth plus
                                                ' agemina years and datderprest is earlier than
                                                ' birth plus agemaxa years. With agemina 0 and
                                                ' agemaxa 16, a 10-year-old matches and is excluded,
                                                ' while a 17-year-old does not match.
                                                If datderprest < DateAdd(DateInterval.Year, agemax, datenaissance) Then
                                                    i = i + 1
                                                    ' Blank NIR and mutuelle columns match anyone;
                                                    ' otherwise compinterro compares them with the
                                                    ' insured person's number and the complementary
                                                    ' contract.
                                                    If videsinull(rs.Fields("NIR")) = "" Or compinterro(VITALE.assure.Fields(VITALE_NUMERO_IMMAT), videsinull(rs.Fields("NIR"))) Then
                                                        i = i + 1
                                                        If videsinull(rs.Fields("mutuelle")) = "" Or compinterro(Trim(facfse.ident.cc.contrat), videsinull(rs.Fields("mutuelle"))) Then
                                                            i = i + 1
                                                            patientconcerne = False
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                End If

                            End If
                        End If
                        ' The first matching row ends the search with False.
                        If patientconcerne = False Then
                            rs.Close()
                            rs = Nothing
                            Exit Function
                        End If
                        rs.MoveNext()
                    Loop
                End If
            Catch ex As Exception
                ' Any failure while scanning T152 is shown, logged with the step counter, and
                ' returns False.
                MsgBox("Erreur lors de la recherche en table T152 " & Str(i))
                Log("Erreur lors de la recherche en table T152 " & Str(i))
                patientconcerne = False
                rs.Close()
                rs = Nothing
                Exit Function
            End Try
        Catch ex As Exception
            MsgBox("Erreur lors de la recherche en table T152 " & Str(i))
            Log("Erreur lors de la recherche en table T152 " & Str(i))
            patientconcerne = False
            If rs IsNot Nothing Then rs.Close()
            rs = Nothing
            Exit Function
        End Try
        rs.Close()
        rs = Nothing
    End Function
    Public Function determinemajorationok() As Boolean

    End Function
    Public Function determinedepassementok() As Boolean

    End Function

    ''' <summary>
    ''' True as soon as prestaconcernee accepts one prestation on any entry line; False when none
    ''' does or when no beneficiary and situation are selected.
    ''' </summary>
    Public Function acteconcerne() As Boolean
        acteconcerne = False
        Dim i, j As Integer
        Dim okpresta As Boolean

        If benec > 0 And situec > 0 Then
            For i = 0 To 201
                ' A line with neither prestation text nor a date ends the entry list.
                If saisiefse(i).prestasaisie = "" And saisiefse(i).datesaisie = "" Then Exit For

                For j = 0 To 201
                    ' A prestfac index of 0 ends the line's prestations.
                    If saisiefse(i).prestfac(j) = 0 Then Exit For
                    okpresta = prestaconcernee(i, j)
                    If okpresta Then
                        acteconcerne = True
                        Exit Function
                    End If
                Next


            Next
        End If
    End Function
    ''' <summary>
    ''' Decides whether one prestation falls under the pathway. An unreadable date or one before a
    ''' start cutoff gives False. A non-CCAM prestation whose prestations type is not A reuses the
    ''' flag already on the line's first prestation. Otherwise the prestation is concerned when no
    ''' T153 row matches it.
    ''' </summary>
    Public Function prestaconcernee(ByVal ind1 As Integer, ByVal ind2 As Integer) As Boolean


        Dim rs As DAO.Recordset
        Dim sqlstr As String
        Dim codeacte5157, champ As String
        Dim j As Integer

        prestaconcernee = False
        If Not IsDate(saisiefse(ind1).datesaisie) Then Exit Function

        ' DateDiff from the entry date to the cutoff is positive when the entry is earlier, which
        ' excludes it.
        If DateDiff(DateInterval.Day, CDate(saisiefse(ind1).datesaisie), CDate("01/07/2005")) > 0 Then Exit Function

        ' CCAM acts skip the prestations lookup and go straight to T153.
        If facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaCCAM Then GoTo suite1
        sqlstr = "select * from prestations where code='" & Trim(facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_renamed) & "'"
        'modif 10/03/2008

        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' An unknown code does not end the test here; execution falls through to T153, which sets
        ' the result.
        If rs.EOF And rs.BOF Then
            prestaconcernee = False
        Else
            If rs.Fields("Type").Value <> "A" Then
                ' The flag is read from prestfac(0), which is why positionneparcourslignes sets
                ' the first prestation before the others.
                prestaconcernee = facfse.prest(saisiefse(ind1).prestfac(0)).soumisparcours
                rs.Close()
                rs = Nothing
                Exit Function
            End If
        End If

        rs.Close()
        rs = Nothing

suite1:
        ' Null or empty T153 columns act as wildcards. CCAM rows match on regroupement, act code
        ' and CCAM justification; other prestations need a Null acteccam and match on prestation
        ' and justification.
        If facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaCCAM Then
            sqlstr = "select * from T153 where " & " (prestation is null or prestation='' or prestation='" & Trim(facfse.prest(saisiefse(ind1).prestfac(ind2)).regroupementCCAM) & "')" & _
                                              " and (acteccam is null or acteccam='' or acteccam='" & facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_renamed & "')" & _
                                              " and (justifexo is null or justifexo='' or justifexo='" & facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustifCCAM & "')"
        Else
            sqlstr = "select * from T153 where " & "(prestation is null or prestation='" & facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_renamed & "')" & _
                     " and (acteccam is null) and " & "(justifexo is null or justifexo='' or justifexo='" & facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustif & "')"

        End If


        ' Maternity is tested before work accident, so a maternity invoice uses natureassu R even
        ' if acctfse is also O; ordinary invoices use M.
        If facfse.ident.matfse = "O" Then
            sqlstr = sqlstr & " and (natureassu is null or natureassu='' or natureassu='R')"
        Else

            If facfse.ident.acctfse = "O" Then
                sqlstr = sqlstr & " and (natureassu is null or natureassu='' or natureassu='A')"
            Else
                sqlstr = sqlstr & " and (natureassu is null or natureassu='' or natureassu='M')"
            End If

        End If


        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' Any matching T153 row excludes the prestation; only an empty result makes it concerned.
        If rs.EOF And rs.BOF Then
            prestaconcernee = True
        End If

        rs.Close()
        rs = Nothing

    End Function
    Public Function choixurgence() As Boolean
        choixurgence = False
        If Formsoin.listmt.SelectedIndex > -1 Then
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_URGENCE Then
                choixurgence = True
            End If
        End If

    End Function
    ''' <summary>
    ''' True when any prestation on any entry line matches a T05BIS row. The loops keep going after
    ''' a match, so every line is queried.
    ''' </summary>
    Public Function conditionurgence() As Boolean
        Dim schema, complementp As String
        Dim sqlstr As String
        Dim indice1, indice2, indmod As Integer
        Dim rs As DAO.Recordset
        conditionurgence = False

        For indice1 = 0 To 201
            If saisiefse(indice1).prestasaisie = "" And saisiefse(indice1).datesaisie = "" Then Exit For

            If saisiefse(indice1).prestasaisie <> "" Then

                For indice2 = 0 To 201
                    ' Without a beneficiary and a situation, no query is run and the result stays
                    ' False.
                    If (benec > 0) And (situec > 0) Then
                        If saisiefse(indice1).prestfac(indice2) = 0 Then Exit For
                        ' A CCAM act is tested once for each AMO modifier slot 1 to 4, with the
                        ' modifier in modccam and a Null complement. Other prestations are tested
                        ' on their complement, with Null ccam and modccam.
                        If facfse.prest(saisiefse(indice1).prestfac(indice2)).prestaCCAM Then

                            For indmod = 1 To 4
                                schema = facfse.prest(saisiefse(indice1).prestfac(indice2)).modCCAM.modAMO(indmod)
                                sqlstr = "select * from T05BIS where " & _
                                    "(ccam is null or ccam='" & facfse.prest(saisiefse(indice1).prestfac(indice2)).presta_renamed & "')" & _
                                    " and (prestation is null or prestation='" & facfse.prest(saisiefse(indice1).prestfac(indice2)).regroupementCCAM & "')" & _
                                    " and (modccam is null or modccam='" & schema & " ')" & _
                                    " and complement is null"
                                rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                                If rs.EOF And rs.BOF Then
                                Else
                                    conditionurgence = True
                                End If
                                rs.Close()
                                rs = Nothing
                            Next

                        Else
                            complementp = facfse.prest(saisiefse(indice1).prestfac(indice2)).complementp
                            sqlstr = "select * from T05BIS where " & _
                                "(prestation is null or prestation='" & facfse.prest(saisiefse(indice1).prestfac(indice2)).presta_renamed & "')" & _
                                " and (complement is null or complement='" & complementp & " ')" & _
                                " and ccam is null" & _
                                " and modccam is null"
                            rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                            If rs.EOF And rs.BOF Then
                            Else
                                conditionurgence = True

                            End If
                            rs.Close()
                            rs = Nothing
                        End If
                    End If
                Next
            End If
        Next
    End Function
    ''' <summary>
    ''' Checks the pathway choice and warns the user through ssvfse.msgboxe. Returns 0 when nothing
    ''' is reported and -2 when a warning was answered OK; later checks still run after an OK.
    ''' Returns -1 on Cancel, which stops at that warning.
    ''' </summary>
    Public Function controleparcours() As Integer
        Dim resp As Integer


        ' The checks run only when psconcerneparcours is True.
        If psconcerneparcours Then

            'passage à l'examen des cas particuliers
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_ACHOISIR Then
                controleparcours = -2
                resp = ssvfse.msgboxe("Dispositif médecin traitant : choisissez le parcours dans la liste", MsgBoxStyle.OkCancel)
                If resp = MsgBoxResult.Cancel Then
                    controleparcours = -1
                    Exit Function

                End If
            End If

            'vérifier que si nouveau traitant --> je suis médecin traitant

            If nouveautraitant() Then

                ' Nouveau médecin traitant requires the treating-doctor box to be ticked.
                If Formsoin.Checkjemt.CheckState = 0 Then
                    controleparcours = -2
                    resp = ssvfse.msgboxe("Nouveau médecin traitant implique que vous soyez le médecin traitant", MsgBoxStyle.OkCancel)
                    If resp = MsgBoxResult.Cancel Then
                        controleparcours = -1
                        Exit Function
                    End If
                End If

            End If


            ' Orienté par médecin traitant requires a declared treating doctor.
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) = PCS_ORIENTE_MT Then
                If Formsoin.Checkdeclmt.CheckState = 0 Then
                    controleparcours = -2
                    resp = ssvfse.msgboxe("Patient orienté et pas de déclaration de médecin traitant", MsgBoxStyle.OkCancel)
                    If resp = MsgBoxResult.Cancel Then
                        controleparcours = -1
                        Exit Function
                    End If

                End If
            End If


            ' 07/05/2012
            If facfse.ident.IPS = "M" And Formsoin.Checkdeclmt.CheckState = 0 Then
                ' facfse.ident.IPS is read here, so geretopparcours must already have run for the
                ' current selection. IPS M without a declaration needs both oriented names, and
                ' the block below asks the same of IPS O or M with a declaration.
                If Trim(Formsoin.nomoriente.Text) = "" Or Trim(Formsoin.prenomoriente.Text) = "" Then
                    controleparcours = -2
                    resp = ssvfse.msgboxe("Orientation par médecin des armées : indiquez les nom et prénom", MsgBoxStyle.OkCancel)
                    If resp = MsgBoxResult.Cancel Then
                        controleparcours = -1
                        Exit Function
                    End If

                End If
            End If

            If Formsoin.Checkdeclmt.CheckState = 1 Then
                If facfse.ident.IPS = "O" Or facfse.ident.IPS = "M" Then
                    If Trim(Formsoin.nomoriente.Text) = "" Or Trim(Formsoin.prenomoriente.Text) = "" Then
                        controleparcours = -2
                        resp = ssvfse.msgboxe("Déclaration de médecin traitant : indiquez les nom et prénom", MsgBoxStyle.OkCancel)
                        If resp = MsgBoxResult.Cancel Then
                            controleparcours = -1
                            Exit Function
                        End If

                    End If
                End If
            End If
        End If

        If psconcerneparcours Then

            ' The date-by-date check below runs only when Non concerné is selected; any other
            ' selection returns here.
            If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) <> PCS_NON_CONCERNE Then
                Exit Function
            End If

            Dim i As Integer
            For i = 0 To 201
                If saisiefse(i).prestasaisie = "" Then Exit For
                ' If the patient is not concerned at the invoice's default dates but is concerned
                ' at one line's date, the lines need two feuilles de soins. The first such line
                ' ends the scan, and Cancel turns the result into -1.
                If Not patientconcerne() Then
                    If patientconcerne(saisiefse(i).datesaisie, saisiefse(i).datesaisie) Then
                        controleparcours = -2
                        resp = ssvfse.msgboxe("Parcours de soin : le patient est concerné à certaines dates" _
                                              & vbCrLf & "Vous devez faire deux feuilles de soins", MsgBoxStyle.OkCancel)

                        If resp = MsgBoxResult.Cancel Then controleparcours = -1
                        Exit For
                    End If
                End If
            Next i
        End If
    End Function
    ''' <summary>
    ''' Sets soumisparcours on each prestation of each entry line, unless Non concerné is selected.
    ''' The first prestation is turned off when the executing practitioner's specialty is excluded.
    ''' If it stays on, the whole line is cleared when the patient is not concerned at that line's
    ''' date; otherwise each prestation takes the result of prestaconcernee.
    ''' </summary>
    Public Sub positionneparcourslignes()
        Dim i, j As Integer
        If Compatibility.VB6.Support.GetItemString(Formsoin.listmt, Formsoin.listmt.SelectedIndex) <> PCS_NON_CONCERNE Then

            i = 0
            Do While i <= 201
                If saisiefse(i).prestasaisie = "" Then Exit Do

                j = 0
                ' Set True before prestaconcernee runs, because prestaconcernee copies
                ' prestfac(0)'s flag for non-A prestations. For j=0 it reads this True, and for
                ' later j it reads the value just computed for j=0.
                facfse.prest(saisiefse(i).prestfac(j)).soumisparcours = True
                ' A blank executing specialty keeps the line under the pathway.
                If Trim(saisiefse(i).executantligne.specia) <> "" Then
                    If Not specialiteconcerneeparcours(saisiefse(i).executantligne.specia) Then facfse.prest(saisiefse(i).prestfac(j)).soumisparcours = False
                End If
                If facfse.prest(saisiefse(i).prestfac(j)).soumisparcours Then
                    If Not patientconcerne(saisiefse(i).datesaisie, saisiefse(i).datesaisie) Then

                        j = 0

                        ' s'applique à toutes les prestations de la ligne
                        Do While j <= 201
                            ' An empty prestation code ends the line's prestations.
                            If facfse.prest(saisiefse(i).prestfac(j)).presta_renamed = "" Then Exit Do

                            facfse.prest(saisiefse(i).prestfac(j)).soumisparcours = False
                            j = j + 1
                        Loop
                    Else

                        j = 0
                        Do While j <= 201
                            If facfse.prest(saisiefse(i).prestfac(j)).presta_renamed = "" Then Exit Do
                            facfse.prest(saisiefse(i).prestfac(j)).soumisparcours = prestaconcernee(i, j)
                            j = j + 1
                        Loop
                    End If
                End If

                i = i + 1
            Loop
        End If


    End Sub

    ''' <summary>
    ''' Sets plafondmtm, the cap used by calculmtmhorsparcours, from the acts listed in ACTE_HP and
    ''' the rate TAUX_UNCAM: the cap is the sum of the act prices times the rate, divided by 10000.
    ''' </summary>
    Public Sub determineplafondmtm()
        Dim ht_tot As Double
        Dim sqlstr As String
        Dim acte As String
        Dim pointeur, ind As Integer
        Dim tx_uncam As Double
        Dim rs As DAO.Recordset
        pointeur = 1
        ind = 1
        plafondmtm = 5

        ' sqlstr holds a '+'-separated list of act codes here, not SQL.
        sqlstr = LireParametre(bdd, "ACTE_HP", "CS+MPC")
        tx_uncam = LireParametre(bdd, "TAUX_UNCAM", CStr(1000))
        If InStr(1, sqlstr, "+", vbTextCompare) > 0 Then
            ' Splits on '+'. For "CS+MPC" the first '+' is at 3, so CS is Mid(1, 2); pointeur
            ' moves to 4, no further '+' is found, the loop ends, and MPC is Mid(4, 3).
            ind = InStr(ind, sqlstr, "+", vbTextCompare)
            Do
                acte = Mid(sqlstr, pointeur, ind - pointeur)
                ht_tot = ht_tot + mtmprixacte(acte)
                pointeur = ind + 1
                ind = InStr(pointeur, sqlstr, "+", vbTextCompare)
            Loop Until ind = 0
            acte = Mid(sqlstr, pointeur, Len(sqlstr) - pointeur + 1)
        Else
            ' A single code with no '+' is priced once below.
            acte = sqlstr
        End If
        ht_tot = ht_tot + mtmprixacte(acte)
        ' With acts priced 25 and 2 and a rate of 1000, the cap is 27 × 1000 / 100 / 100 = 2.7;
        ' the initial 5 is replaced on every call.
        plafondmtm = ht_tot * tx_uncam / 100 / 100
    End Sub
    ''' <summary>
    ''' Returns prixconv from the prixprest table (its name suffixed by posteuro) for the act. It
    ''' prefers a still-valid convention 1 price and falls back to a specia 0 price, giving 0 when
    ''' neither exists.
    ''' </summary>
    Function mtmprixacte(ByVal acte As String) As Double
        'df : determination du prix de l'acte
        'renvoie 0 si l'acte n'est pas tarifé ou si la modulation du taux de remboursement ne le permet pas
        Dim rs As DAO.Recordset
        Dim sqlstr As String

        mtmprixacte = 0
        ' finvalid >= today keeps prices still in force; the date is written month first inside #
        ' delimiters, as Jet SQL date literals expect.
        sqlstr = "select * from prixprest" & posteuro & " where convention=1 and prestation='" & ucasejc(acte) & "' and finvalid>=#" & Compatibility.VB6.Support.Format(Now, "mm/dd/yyyy") & "#"
        rs = bdd.OpenRecordset(sqlstr)
        If rs.EOF And rs.BOF Then
            rs.Close()
            rs = Nothing
            sqlstr = "select * from prixprest" & posteuro & " where specia=0 and prestation='" & ucasejc(acte) & "' and finvalid>=#" & Compatibility.VB6.Support.Format(Now, "mm/dd/yyyy") & "#"
            rs = bdd.OpenRecordset(sqlstr)

        End If
        ' Only the first returned row's prixconv is used.
        If Not rs.EOF Then mtmprixacte = zerorsinull(rs.Fields("prixconv"))
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Turns a true value into the Jet literal True and anything else into false, for building SQL
    ''' conditions.
    ''' </summary>
    Public Function truec(ByVal entree As Object) As String
        If entree Then
            truec = "True"
        Else
            truec = "false"
        End If
    End Function
    ''' <summary>
    ''' Only a value equal to 1 gives True; every other value gives false.
    ''' </summary>
    Public Function truecsiun(ByVal entree As Object) As String
        If entree = 1 Then
            truecsiun = "True"
        Else
            truecsiun = "false"
        End If
    End Function
    ''' <summary>
    ''' True when the specialty exists in specialites and its excluparc flag is off. An unknown code
    ''' gives False, so positionneparcourslignes takes that line's prestations off the pathway.
    ''' </summary>
    Public Function specialiteconcerneeparcours(ByVal specia As Object) As Boolean

        Dim sqlstr As String
        Dim rs As DAO.Recordset
        ' Str puts a leading space before positive numbers and Trim removes it, so 1 becomes "1".
        sqlstr = "select " & " excluparc from specialites where code=" & Trim(Str(specia)) & ""

        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If rs.EOF And rs.BOF Then
            specialiteconcerneeparcours = False
        Else
            specialiteconcerneeparcours = Not (rs.Fields("excluparc").Value)
        End If

        rs.Close()
        rs = Nothing

    End Function

End Module
