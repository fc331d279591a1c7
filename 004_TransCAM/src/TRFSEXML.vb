Option Compare Text

Imports Microsoft.VisualBasic.Compatibility

Partial Module trfsexml

 'Application des feuilles de soins électroniques
 'xml ( voir FSE_GALAXY )


    Public Const sectionxml As String = "trfse"
    Public Const sfichierxml As String = "fichierxml" 'nom du fichier commande xml'

    Public fichierxml As String 'Nom du fichier xml'
    Public fichierxmlg As String 'Nom du fichier xml global'
    Public encoursxml As Boolean 'booléen spécifiant qu'on traite xml'
    Public carxml As New VB6.FixedLengthString(1) 'caractère du fichier xml'
    Public deplaxml As Integer 'déplacement dans le fichier xml'
    ''' <summary>
    ''' Seven characters, the length of "&lt;TRFSE&gt;", so one FileGet at offset 1 reads the whole
    ''' opening tag.
    ''' </summary>
    Public balisedebutxml As New VB6.FixedLengthString(7) 'balise de début '
    Public dansbalise As String 'repère la balise dans laquelle on se trouve'
    Public nombalise As String 'début et nom de la balise'
    Public strxml As String 'suite de caracteres lus dans le fichier xml'
    Public bec As Boolean 'booléen spécifiant qu'on est dans la balise feuille de soins'
    Public balisefin As Boolean 'booléen spécifiant qu'on est sur la balise de fin de la feuille de soins'
    Public nblignesxml As Short 'nombre de lignes de soins de la feuille'
    Public nblignesdetailxml As Short 'nombre de lignes de détail de l'acte'
    Public nbprestxml As Short

    Public inddetailxml() As Short 'indicateur de ligne de détail'
    Public indprixxml() As Short 'indicateur de ligne avec prix'
    Public indqdxml() As Short 'indicateur de ligne avec quantité'
    Public indcpxml() As Short 'indicateur de ligne avec code prestation fse'

    Public indqtexml() As Short 'indicateur de ligne avec quantité exactes'
    Public indpuxml() As Short 'indicateur de ligne avec prix unitaire'
    Public indtauxrxml() As Short 'indicateur de ligne avec taux de remboursement'
    Public indjustxml() As Short 'indicateur de ligne avec dépassement'
    Public indrmoxml() As Short 'indicateur de ligne avec remboursement reconstitué'
    Public indepxml() As Short 'indicateur de ligne avec egspec'
    Public inddatepxml() As Short 'indicateur de ligne avec date particulière'
    Public indactexml() As Short 'indicateur de ligne avec actes specifique'


    Public indeccamxml() As Short 'indicateur de ligne avec relevé des actes'
    Public indactccamxml() As Short 'indicateur de ligne avec actes ccam'

    Public indptccamxml() As Short 'pt cc
    Public indassccamxml() As Short 'assoc
    Public indreccamxml() As Short 'records
    Public indscccamxml() As Short 'cacs
    Public indmodccamxml() As Short 'mod
    Public indformulexml() As Short 'indicateur de formule forfaitaire ccam

    Public Structure patientcartexml ' patient
        Dim beneficiairecarte As String 'N° d'identification' 
        Dim beneficiairenom As String  ' Nom du bénéficiaire, en majuscules' 
        Dim beneficiaireprenom As String  ' Prénom du bénéficiaire'
        Dim assuresecu As String  ' Numéro (de sécurité sociale) de l'assuré, de 13 caractères'
        Dim assurecarte As String   ' Numéro de carte (délivrée par la CPAM), de 9 caractères' 
        ''' <summary>
        ''' Dates in this structure are kept as yyyymmdd strings.
        ''' </summary>
        Dim assuredatedebdroits As String  ' Date (format YYYYMMDD) de début d'ouverture des droits '
        Dim assuredatefindroits As String  '  Date (format YYYYMMDD) de fin d'ouverture des droits '
        Dim assureregime As String  ' Le n°de régime '
        Dim assurecaisse As String  ' Le n°de caisse'
        Dim assurecentre As String  ' Le n°de centre'
        Dim assuregestion As String  ' Le n°de gestion'
        Dim assuremutuelle As String ' Identifiant mutuelle 
        Dim assureadherent As String   ' Le n° d'adhérent pour la mutuelle'
        ''' <summary>
        ''' 1 means opposition, 2 means vigilance.
        ''' </summary>
        Dim assureopposition As String  ' Indicateur d'opposition : 1 => opposition; 2 => vigilance'
        Dim assurecouvcmu As String
        Dim beneficiairecleassu As String
    End Structure
    Public patientxml As patientcartexml


    Public Structure patientcreationxml



        Dim beneficiairenom As String 'Nom du bénéficiaire, en majuscules'
        Dim beneficiaireprenom As String 'Prénom du bénéficiaire'
        Dim beneficiairedateLunaire As String 'date lunaire'
        ''' <summary>
        ''' Expected as dd/mm/yyyy. maj_donnees_patient_xml reformats shorter valid dates to that
        ''' form.
        ''' </summary>
        Dim beneficiairedatenaissance As String 'Date (format DD/MM/YYYY) de naissance du bénéficiaire '
        Dim assuresecu As String 'Numéro (de sécurité sociale) de l'assuré, de 13 caractères'
        Dim assureclesecu As String ' Cle du numéro de sécurité sociale'
        Dim assureregime As String 'Le n°de régime '
        Dim assurecaisse As String 'Le n°de caisse'
        Dim assurecentre As String 'Le n°de centre'
        Dim assuregestion As String 'Le n°de gestion'
        Dim assuremutuelle As String 'Identifiant mutuelle'
        Dim assureadherent As String 'Le n°  de 'adherent pour la mutuelle'
        'Liste des variables créées'
        Dim beneficiaireadresse As String
        Dim beneficiairecp As String
        Dim beneficiaireville As String
        Dim assurenom As String
        Dim assureprenom As String
        Dim assureadresse As String
        Dim assurecp As String
        Dim assureville As String
        Dim beneficiaireranggem As String
        Dim beneficiairequalite As String
        Dim beneficiaireviecouranteir As String
        Dim beneficiairelibellevitale As String
        Dim beneficiairetypeimmat As String
        Dim assurefindroits As String
        Dim tpscle As String
       End Structure
    Public patientnvxml As patientcreationxml

    Public Structure facturexml 'facture'
        Dim identfactursse As String  ' n° fact sécu
        Dim identfacturmut As String
        Dim identfacturprec As String
        Dim datefacture As String  ' Date (format YYYYMMDD) de la facture'
        Dim datdernpc As String ' date de la dernière prise en charge de l'assuré'
        Dim datedernpcclinique As String
        Dim datepremierjour As String
        Dim montantttc As String  ' Montant total facturé'
        Dim accident As Boolean  ' O ou N'
        Dim acctdate As String
        Dim acctlieu As String  'ou Libellé LIBRE s'il n'at pas de donnée externe'
        Dim acctase As String
        Dim organisme As String  ' organisme emetteur
        Dim adherent As String
        'liste des variables créées'
        '(source fichier xml. On conservera les infos de la fsexml dans le fichier et la struct fse)'
        Dim prescripteur As String 'identifiant du prescripteur'
        Dim ident As identification
    End Structure
    Public facxml As facturexml

    Public saisiexml() As lignexml

    Public Sub ajout_patient_xml()

        'Recherche d'un identifiant disponible du patient
        'Ajout du patient dans la base de données patient
        sqlstr = "select max (identifiant) as [maxid] from patient"
        Dim numpat As Integer
        Dim rs As DAO.Recordset
        rs = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' MAX over an empty table returns Null, so the first patient gets identifiant 0.
        If IsDBNull(rs.Fields("maxid").Value) Then
            numpat = 0
        Else
            rs.MoveFirst()
            numpat = rs.Fields("maxid").Value + 1
        End If
        rs.Close()
        'On ajoute un nouveau patient dans la base patient
        sqlstr = "select * from patient where identifiant=" & Trim(Str(numpat)) & ""
        db_dyna_patient(sqlstr)
        ' The row is added only when no patient already has this identifiant. Otherwise nothing is
        ' written and the dynaset stays on the existing row.
        If dyna_patient.EOF And dyna_patient.BOF Then
            DAODBEngine_definst.BeginTrans()
            dyna_patient.AddNew()

            dyna_patient.Fields("identifiant").Value = numpat
            ' All nine fc* fields get the same flag before the data fields are filled.
            dyna_patient.Fields("fcnom").Value = &H80000008 'champs crypté en modification'
            dyna_patient.Fields("fcprenom").Value = &H80000008
            dyna_patient.Fields("fcadresse").Value = &H80000008
            dyna_patient.Fields("fccp").Value = &H80000008
            dyna_patient.Fields("fcville").Value = &H80000008
            dyna_patient.Fields("fctel").Value = &H80000008
            dyna_patient.Fields("fctelp").Value = &H80000008
            dyna_patient.Fields("fcsecu").Value = &H80000008
            dyna_patient.Fields("fcdnaiss").Value = &H80000008

            'on met à jour les données avec les données du patient
            Try
                maj_donnees_patient_xml()

                ' 1 is DAO's regular, non-batch update.
                dyna_patient.Update(1)
                DAODBEngine_definst.CommitTrans()
            Catch
                DAODBEngine_definst.Rollback()
                Throw
            End Try

            'associer les données crées avec le patient dynaset
            sqlstr = "select * from patient where identifiant=" & Trim(Str(numpat)) & ""
            db_dyna_patient(sqlstr)

        End If
    End Sub

    Public Sub maj_donnees_patient_xml()
        'Mise à jour de la base de données du patient
        dyna_patient.Fields("nom").Value = patientnvxml.beneficiairenom
        dyna_patient.Fields("prenom").Value = patientnvxml.beneficiaireprenom
        dyna_patient.Fields("adresse").Value = patientnvxml.beneficiaireadresse
        dyna_patient.Fields("cp").Value = patientnvxml.beneficiairecp
        dyna_patient.Fields("ville").Value = patientnvxml.beneficiaireville
        'date de naissance'
        If Not IsDate(patientnvxml.beneficiairedatenaissance) Or Len(patientnvxml.beneficiairedatenaissance) = 10 Then
            dyna_patient.Fields("datelunaire").Value = mef_date_lunaire(patientnvxml.beneficiairedatenaissance)
        Else
            dyna_patient.Fields("datelunaire").Value = mef_date_lunaire(VB6.Format(CDate(patientnvxml.beneficiairedatenaissance), "dd/mm/yyyy"))
        End If
        ' dnaiss is set only for calendar dates. A lunar birth date leaves it unchanged.
        If IsDate(patientnvxml.beneficiairedatenaissance) Then dyna_patient.Fields("dnaiss").Value = CDate(patientnvxml.beneficiairedatenaissance)
        'assuré'
        dyna_patient.Fields("nomassu").Value = patientnvxml.assurenom
        dyna_patient.Fields("prenomassu").Value = patientnvxml.assureprenom
        dyna_patient.Fields("adresseassu").Value = patientnvxml.assureadresse
        dyna_patient.Fields("cpassu").Value = patientnvxml.assurecp
        dyna_patient.Fields("villeassu").Value = patientnvxml.assureville
        dyna_patient.Fields("secuassu").Value = patientnvxml.assuresecu
        dyna_patient.Fields("clesecuassu").Value = patientnvxml.assureclesecu
        dyna_patient.Fields("regime").Value = patientnvxml.assureregime
        dyna_patient.Fields("caissegest").Value = patientnvxml.assurecaisse
        ' Val turns a non-numeric centre into 0, as it does for qualite.
        dyna_patient.Fields("centregest").Value = Val(patientnvxml.assurecentre)
        dyna_patient.Fields("codegestion").Value = patientnvxml.assuregestion

        dyna_patient.Fields("identmutuelle").Value = patientnvxml.assuremutuelle
        dyna_patient.Fields("garantiesmutuelle").Value = ""
        dyna_patient.Fields("noadhermut").Value = patientnvxml.assureadherent
        dyna_patient.Fields("droitsmutuelle").Value = ""
        dyna_patient.Fields("ranggem").Value = patientnvxml.beneficiaireranggem

        dyna_patient.Fields("typeimmat").Value = patientnvxml.beneficiairetypeimmat
        dyna_patient.Fields("qualite").Value = Val(patientnvxml.beneficiairequalite)
        If patientnvxml.assurefindroits = "" Then
            dyna_patient.Fields("datefindroits").Value = System.DBNull.Value
        Else
            ' CDate throws on a non-date. controle_patient_xml rules that out for non-empty
            ' values.
            dyna_patient.Fields("datefindroits").Value = CDate(patientnvxml.assurefindroits)
        End If
        dyna_patient.Fields("datefincentpcent").Value = System.DBNull.Value
        If IsNumeric(patientnvxml.beneficiairelibellevitale) Then dyna_patient.Fields("libellecartevitale").Value = Val(patientnvxml.beneficiairelibellevitale) Else dyna_patient.Fields("libellecartevitale").Value = 0
        dyna_patient.Fields("conventionreferent").Value = ""

        Exit Sub

    End Sub
    ''' <summary>
    ''' Returns -1 at the first failing rule, after logging it, and 0 when all pass. Call it before
    ''' maj_donnees_patient_xml, which relies on these checks.
    ''' </summary>
    Public Function controle_patient_xml() As Short


        'Contrôle de la cohérence des données patients

        'Contrôle des données
        If Not IsNumeric(patientnvxml.assureregime) Then
            Log("Régime non numérique")
            Return -1
        End If
        If Val(patientnvxml.assureregime) = 3 Then
            ' This changes patientnvxml itself for regime 3, e.g. centre "123" becomes "1230". The
            ' change stays even if a later check fails, and it runs before maj_donnees_patient_xml
            ' stores the centre.
            If Len(patientnvxml.assurecentre) = 3 Then patientnvxml.assurecentre = patientnvxml.assurecentre & "0"
        End If

        '1 Nom du patient obligatoire
        If patientnvxml.beneficiairenom = "" Then
            Log("Nom du patient obligatoire")
            Return -1
        End If
        '2 date naissance
        If Not IsDate(patientnvxml.beneficiairedatenaissance) Then
            ' A birth date passes if it is either a calendar date or accepted by
            ' controle_date_lunaire.
            If Not controle_date_lunaire(patientnvxml.beneficiairedatenaissance) Then
                Log("Date de naissance invalide entrez une date sous la forme JJ/MM/AAAA")
                Return -1
            End If
        End If
        '3 Rang gemmellaire à valider
        If Not IsNumeric(patientnvxml.beneficiaireranggem) Then
            Log("Rang gemmellaire non numérique")
            Return -1
        End If
        '4 Controle numéro SS et clé SS
        If Not Len(patientnvxml.assuresecu) = 13 Then
            Log("Numéro SS invalide")
            Return -1
        End If
        If patientnvxml.assurefindroits <> "" Then
            If Not IsDate(patientnvxml.assurefindroits) Then
                Log("Date de fin droits mutuelle invalide")
                Return -1
            End If
        End If
        '5
        If Len(patientnvxml.assureclesecu) <> 2 Then
            Log("Clé Numéro SS invalide")
            Return -1
        End If
        If Not IsNumeric(patientnvxml.assureclesecu) Then
            Log("Clé Numéro SS non numérique")
            Return -1
        End If
        Dim cle As Short
        cle = Val(patientnvxml.assureclesecu)
        ' A negative result from controlecleassure means the 2-digit key does not match the
        ' 13-character number.
        If controlecleassure(patientnvxml.assuresecu, cle) < 0 Then
            Log("Clé Numéro SS non valide")
            Return -1
        End If
        '6 Controle type_immat
        If patientnvxml.beneficiairetypeimmat = "" Or (patientnvxml.beneficiairetypeimmat <> "A" And patientnvxml.beneficiairetypeimmat <> "B") Then
            Log("Type immatriculation invalide")
            Return -1
        End If
        '7 Controle qualité
        If patientnvxml.beneficiairequalite = "" Or Not IsNumeric(patientnvxml.beneficiairequalite) Then
            Log("Qualité du beneficiaire invalide")
            Return -1
        End If
        ' Val accepts decimals, so "1.5" passes this 0 to 9 range. maj_donnees_patient_xml stores
        ' it through Val as well.
        If Val(patientnvxml.beneficiairequalite) < 0 Or Val(patientnvxml.beneficiairequalite) > 9 Then
            Log("Qualité du beneficiaire invalide")
            Return -1
        End If
        Return 0

    End Function

    Public Sub lire_carte_vitale_xml(ByRef contrtim As Timer)

        facfse.ident.fsesansvitale = False
        ' Re-entry guard. enlecturevit must be reset to False on every exit after it is set below,
        ' as each early exit does.
        If enlecturevit = True Or enlecturecps Or pasdelecteur Then Exit Sub
        datelecturesiperime1 = Date.FromOADate(0)
        datelecturesiperime2 = Date.FromOADate(0)
        enlecturevit = True
        Cursor.Current = Cursors.WaitCursor
        Dim d As Date
        Dim datelecturevit As Date
        Dim retlec As Integer
        Dim i As Integer
        If encoursagrement AndAlso IsDate(Formsoin.datefds.Text) Then d = CDate(Formsoin.datefds.Text) Else d = Now
        ' The series checkbox comes from the XML invoice, so the next check follows facxml, not
        ' the user.
        If facxml.ident.actserie Then Formsoin.actserie.CheckState = CheckState.Checked Else Formsoin.actserie.CheckState = CheckState.Unchecked

        If Not IsDate(Formsoin.datefds.Text) Then
            MsgBox("Date de la feuille de soins non numérique")
            enlecturevit = False
            Exit Sub
        End If
        If Not (Formsoin.actserie.CheckState = CheckState.Unchecked) Then
            If Not IsDate(facxml.ident.datpres) Then
                MsgBox("Acte en série et Date de prescription non numérique")
                enlecturevit = False
                Exit Sub
            End If
        End If
        If Not IsDate(facxml.ident.datpres) Then
            datelecturevit = CDate(Formsoin.datefds.Text)
        Else
            datelecturevit = CDate(facxml.ident.datpres)
        End If
' Case 2 from controle_erreur_lecture_vitale jumps back here. The date and the reader call are
' repeated until another result comes back.
againe:
        enlecturevit = True
        Dim messa As String = ""
        ' This result replaces the date chosen just above. The call needs it in yyyymmdd form.
        datelecturevit = determinedatelecturevitale(typps, situcps(situec).Fields(13), date_de_reference_AMO, facfse.ident.datpres, saisiefse(0).datesaisie, messa)
        retlec = Fisisv32.FISISV_LireDroitsVitale(G_resCPS, G_resVitale, codepin, VB6.Format(datelecturevit, "yyyymmdd"))
        If lecteurunquarante Then
            chargerconstcommedroitsvitaleunquarante()
        Else
            chargerconstcommedroitsvitale()
            chargerconstcompunquarante()
        End If
        datelecturevitale = datelecturevit

        Cursor.Current = Cursors.Default
        TrapError(retlec)

        Select Case controle_erreur_lecture_vitale(retlec)
            Case 1
                enlecturevit = False
                oklirevitale = 0
                enleve_vitale()
                Exit Sub
            Case 2
                GoTo againe
            Case Else
        End Select

        If retlec = 0 Then
            Cursor.Current = Cursors.WaitCursor

            'Formattage carte vitale
            tbv = New String(" "c, 64000)
            ' Index 0 fetches the insured block into a 64000-character buffer. Returning
            ' VITALE_NO_BLOC_ASSURE is the expected outcome.
            ret = Fisisv32.FISISV_RecupStruct(0, tbv, 64000)
            Cursor.Current = Cursors.Default
            TrapError(ret)
            'Copie le buffer dans la structure VITALE.

            If ret = VITALE_NO_BLOC_ASSURE Then
                VITALE.assure = SSVBuffer2Bloc(tbv)
                ' Two fields or fewer is treated as an unusable card.
                If VITALE.assure.FieldsCount > 2 Then
                    ' On opposition, card polling stops (timervitale disabled) and oklirevitale is
                    ' -1.
                    If carte_en_opposition() Then
                        enlecturevit = False
                        oklirevitale = -1
                        enleve_vitale()
                        fMainForm.timervitale.Enabled = False
                        i = MsgBox(Chr(32) & Chr(32) & Chr(32) & "ATTENTION ! " & Chr(10) & Chr(13) _
                            & "Cette carte VITALE est déclarée en OPPOSITION !" & Chr(10) & Chr(13) _
                             & "Elle ne peut être utilisée !", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, "Lire carte VITALE")
                        Exit Sub
                    End If
                    ' A different card, or no card present before, triggers a full reload.
                    ' Otherwise only the selected beneficiary is refreshed.
                    If VITALE.assure.Fields(VITALE_NUMERO_IMMAT) <> identvit Or Not vitpresente Then
                        charger_carte_vitale_xml()
                        oklirevitale = 0
                    ElseIf benec > 0 Then

                        tbv = New String(" "c, 64000)
                        ' Fetches the block for beneficiary benec only.
                        ret = Fisisv32.FISISV_RecupStruct(benec, tbv, 64000)
                        TrapError(ret)
                        'Copie le buffer dans la structure VITALE.

                        If ret <> VITALE_NO_BLOC_BENEFICIAIRE Then
                            MsgBox("Erreur de lecture carte vitale")
                        Else
                            VITALE.benef(benec) = SSVBuffer2Bloc(tbv)
                            controle_donnees_vitale(benec)
                        End If
                        ' Called even when the block could not be read, so data from the earlier
                        ' read is loaded.
                        charger_donnees_vitale(benec)
                        oklirevitale = 0
                    Else
                        charger_carte_vitale()
                        oklirevitale = 0
                    End If
                Else
                    MsgBox("carte bizarre ")
                End If
            Else
                ' A short interval makes the timer poll the reader again sooner.
                contrtim.Interval = timercourtvit
            End If
        Else
            enleve_vitale()
            contrtim.Interval = timercourtvit
            ' -1 marks a failed read. Case 1 above also removes the card but leaves 0.
            oklirevitale = -1
        End If
        Cursor.Current = Cursors.Default
        enlecturevit = False
    End Sub

    Public Sub gficxml()
        'lecture du fichier xml.'
        Dim i, attent As Integer
        Dim j As String
        attent = GetPrivateProfileint("options", "attentexml", 300, TCECINI)
        ' The pause counts DoEvents calls, not time (default 300 from attentexml), so its length
        ' depends on machine speed and on pending messages.
        For i = 1 To attent
            System.Windows.Forms.Application.DoEvents()
        Next

        j = ""
        If InStrRev(fichierxmlg, "\") > 0 Then j = Left$(fichierxmlg, InStrRev(fichierxmlg, "\"))
        ' The directory part, backslash included, is kept and Dir resolves the name. With
        ' "dir\cmd*.xml" the first matching file in dir is used. If nothing matches, Dir returns
        ' "" and fichierxml is the bare directory.
        fichierxml = j & Dir(fichierxmlg)
        ' Logging is on unless logxml is set to 0 in the ini file.
        If GetPrivateProfileint("options", "logxml", 1, TCECINI) = 1 Then Log("Démarrage du traitement du fichier xml :" & fichierxml)
        FileOpen(1, fichierxml, OpenMode.Binary)
        deplaxml = 1
        FileGet(1, balisedebutxml.Value, deplaxml)
        ' The file must start with exactly these seven characters. A byte order mark, an XML
        ' declaration or leading spaces make it fail, and the file is then deleted unprocessed.
        If UCase$(balisedebutxml.Value) <> "<TRFSE>" Then
            MsgBox("Le Fichier " & fichierxml & " contient des données incorrectes ... " & Chr(10) & Chr(13) & "Revoyez votre paramétrage")
            FileClose(1)
            Kill(fichierxml)
            Exit Sub
        End If
        ' Offset 8 is the first byte after "<TRFSE>". File number 1 stays open while trtcontenuxml
        ' runs and is closed only after it returns.
        deplaxml = 8
        dansbalise = ""

        'Traitement'
        trtcontenuxml()

        FileClose(1)

        ' The command file is deleted once processed, so each file is handled only once.
        Kill(fichierxml)

        Return

    End Sub

End Module
