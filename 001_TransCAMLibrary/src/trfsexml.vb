' Picks up an exchange file whose path comes from the INI file, checks that it opens with the
' <TRFSE> tag, hands its content to trtcontenuxml and then deletes it; it also reads the Vitale
' card and picks the beneficiary that matches the patient data held in the module. inixml stores
' the configured path and enables a timer. On each tick, gtimerxml runs gficxml only when no file
' and no card read are in progress. lire_carte_vitale_xml reads the card and calls
' charger_carte_vitale_xml, which uses ok_lire_vitale_xml to choose a beneficiary.
' controle_patient_xml separately validates the new-patient record held in patientnvxml.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.ServiceModel
Imports System.DirectoryServices.Protocols
Imports Fisigrille
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Xml

Partial Module trfsexml

    ''' <summary>
    ''' INI section and key that hold the path of the watched file; inixml reads them.
    ''' </summary>
    Public Const sectionxml As String = "trfse"
    Public Const sfichierxml As String = "fichierxml"
    ''' <summary>
    ''' fichierxmlg is the path as configured and may match through Dir, while fichierxml is the
    ''' concrete path built by gficxml from its folder plus the name Dir returned.
    ''' </summary>
    Public fichierxml As String
    Public fichierxmlg As String
    Public carxml As New VB6.FixedLengthString(1)
    ''' <summary>
    ''' Seven characters long, exactly the length of "&lt;TRFSE&gt;", so a single FileGet at
    ''' position 1 reads the whole opening tag.
    ''' </summary>
    Public balisedebutxml As New VB6.FixedLengthString(7)
    ''' <summary>
    ''' 1-based byte position in file number 1; gficxml sets it to 8, just past the opening tag,
    ''' before parsing starts.
    ''' </summary>
    Public deplaxml As Integer
    Public dansbalise, nombalise, strxml As String
    Public bec, balisefin As Boolean
    Public nblignesxml As Short, nblignesdetailxml As Short, nbprestxml As Short
    Public inddetailxml() As Short
    Public indprixxml() As Short, indqdxml() As Short, indcpxml() As Short, indqtexml() As Short, indpuxml() As Short, indtauxrxml() As Short
    Public indjustxml() As Short, indrmoxml() As Short, indepxml() As Short, inddatepxml() As Short, indactexml() As Short, indeccamxml() As Short, indactccamxml() As Short
    Public indptccamxml() As Short, indassccamxml() As Short, indreccamxml() As Short, indscccamxml() As Short, indmodccamxml() As Short, indformulexml() As Short
    ''' <summary>
    ''' Patient data compared against the card by ok_lire_vitale_xml and charger_carte_vitale_xml;
    ''' gficxml also copies its situationssvitale into facfse.
    ''' </summary>
    Private patientxml As structures_publiques_xml.patientcartexml
    Public patientnvxml As structures_publiques_cartevitale.patientcreationxml
    ''' <summary>
    ''' Invoice data from the file; its accident flag and the CMU and contract fields are copied
    ''' into facfse.
    ''' </summary>
    Private facxml As structures_publiques_xml.facturexml
    Public saisiexml() As lignexml
    Public MAX_NATURE_PJ As Short = 4


    ''' <summary>
    ''' Returns -1 at the first failing check, after logging why, and 0 when every check passes. The
    ''' checks run in a fixed order, and the record can be changed before a later check fails.
    ''' </summary>
    Public Function controle_patient_xml() As Short
        Dim i As Short
        If IsNumeric(patientnvxml.assureregime) = False Then
            Log("Régime non numérique")
            controle_patient_xml = -1
            Exit Function
        End If
        ' Side effect on the record: for regime 3, a three-character centre gets a trailing "0",
        ' so "123" becomes "1230". This runs only after the regime has proved numeric.
        If Val(patientnvxml.assureregime) = 3 And Len(patientnvxml.assurecentre) = 3 Then patientnvxml.assurecentre = patientnvxml.assurecentre & "0"
        If patientnvxml.beneficiairenom = "" Then
            Log("Nom du patient obligatoire")
            controle_patient_xml = -1
            Exit Function
        End If
        ' A birth date that IsDate rejects is still accepted if gmanuelle.controle_date_lunaire
        ' accepts it.
        If IsDate(patientnvxml.beneficiairedatenaissance) = False Then
            If gmanuelle.controle_date_lunaire(patientnvxml.beneficiairedatenaissance) = False Then
                Log("Date de naissance invalide entrez une date sous la forme JJ/MM/AAAA")
                controle_patient_xml = -1
                Exit Function
            End If
        End If
        ' An empty rank fails here, because IsNumeric("") is False.
        If IsNumeric(patientnvxml.beneficiaireranggem) = False Then
            Log("Rang gemmellaire non numérique")
            controle_patient_xml = -1
            Exit Function
        End If

        If Len(patientnvxml.assuresecu) <> 13 Then
            Log("Numéro SS invalide")
            controle_patient_xml = -1
            Exit Function
        End If

        ' The end-of-rights date is optional; only a non-empty value has to parse as a date.
        If patientnvxml.assurefindroits <> "" Then
            If IsDate(patientnvxml.assurefindroits) = False Then
                Log("Date de fin droits mutuelle invalide")
                controle_patient_xml = -1
                Exit Function
            End If
        End If
        If Len(patientnvxml.assureclesecu) <> 2 Then
            Log("Clé Numéro SS invalide")
            controle_patient_xml = -1
            Exit Function
        End If
        If IsNumeric(patientnvxml.assureclesecu) = False Then
            Log("Clé Numéro SS non numérique")
            controle_patient_xml = -1
            Exit Function
        End If
        ' The two-digit key is converted to a number and checked against the 13-character SS
        ' number; any negative result from controlecleassure rejects the record.
        i = Val(patientnvxml.assureclesecu)
        If gmanuelle.controlecleassure(patientnvxml.assuresecu, i) < 0 Then
            Log("Clé Numéro SS non valide")
            controle_patient_xml = -1
            Exit Function
        End If
        If patientnvxml.beneficiairetypeimmat = "" Or (patientnvxml.beneficiairetypeimmat <> "A" And patientnvxml.beneficiairetypeimmat <> "B") Then
            Log("Type immatriculation invalide")
            controle_patient_xml = -1
            Exit Function
        End If
        If patientnvxml.beneficiairequalite = "" Or IsNumeric(patientnvxml.beneficiairequalite) = False Then
            Log("Qualité du beneficiaire invalide")
            controle_patient_xml = -1
            Exit Function
        End If
        If Val(patientnvxml.beneficiairequalite) < 0 Or Val(patientnvxml.beneficiairequalite) > 9 Then
            Log("Qualité du beneficiaire invalide")
            controle_patient_xml = -1
            Exit Function
        End If
        controle_patient_xml = 0

    End Function

    ''' <summary>
    ''' The flags start from the caller's values and ok_lire_vitale_xml starts True, so an early
    ''' return after charger_carte_vitale_xml_lib fails still reports success. The branch depends on
    ''' indbvit: zero means only index 0 is tested, and a usable rangsv below indbvit means only
    ''' that rank is tested. Otherwise ranks 1 to indbvit-1 are scanned, and the first one that
    ''' ok_lire_vitale_xml accepts is loaded.
    ''' </summary>
    Public Function charger_carte_vitale_xml(tpAmo As Boolean, tpAmc As Boolean) As structures_publiques_xml.retourChargementCarteVitaleXMLStr
        Dim message, ident_FSE As String
        Dim vres As Short
        Dim i, ind As Short

        Dim retour_charger_carte_vitale_xml As New structures_publiques_xml.retourChargementCarteVitaleXMLStr()
        retour_charger_carte_vitale_xml.ok_lire_vitale_xml = True
        retour_charger_carte_vitale_xml.tpAmo = tpAmo
        retour_charger_carte_vitale_xml.tpAmc = tpAmc
        If charger_carte_vitale_xml_lib() = False Then
            Return retour_charger_carte_vitale_xml
        End If
        If indbvit = 0 Then
            If ok_lire_vitale_xml(0) = True Then
                vitale_presente = True
                benec = 1
                vbcartevitale.charger_donnees_vitale(benec)
            Else
                retour_charger_carte_vitale_xml.ok_lire_vitale_xml = False
            End If
        ElseIf patientxml.rangsv <> 0 And indbvit > patientxml.rangsv Then
            If ok_lire_vitale_xml(patientxml.rangsv) = True Then
                vitale_presente = True
                benec = patientxml.rangsv
                vbcartevitale.charger_donnees_vitale(patientxml.rangsv)
                interface_librairie.rechercher_patient_vitale(patientxml.rangsv)

                ' A mutual field equal to either CMU contract number forces both third-party flags
                ' True, whatever the caller passed.
                If VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = Declarat.NO_CONTRAT_CMU Or VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = Declarat.NO_CONTRAT_CMU_BIS Then
                    retour_charger_carte_vitale_xml.tpAmo = True
                    retour_charger_carte_vitale_xml.tpAmc = True
                End If

                ' Yields to the message loop 100 times after the beneficiary data is loaded.
                For i = 1 To 100
                    System.Windows.Forms.Application.DoEvents()
                Next i
            Else
                retour_charger_carte_vitale_xml.ok_lire_vitale_xml = False
            End If
        Else
            ' The first matching beneficiary wins and the function returns at once; if none
            ' matches, the loop ends and the result is marked as not read.
            For ind = 1 To indbvit - 1
                If ok_lire_vitale_xml(ind) = True Then
                    vitale_presente = True
                    benec = ind
                    vbcartevitale.charger_donnees_vitale(benec)
                    interface_librairie.rechercher_patient_vitale(benec)

                    ' The accident question is asked only when the file left the flag empty. An
                    ' existing value is copied into facfse instead, where anything other than "O"
                    ' counts as "N".
                    If facxml.ident.accfse = "" Then
                        ident_FSE = "Attention!"
                        message = "Feuille de soins pour le patient " & VITALE.benef(ind).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(ind).Fields(VITALE_PRENOM) & vbLf & vbCr & "S'agit-il d'un accident de droit commun causé par un tiers ?"
                        ' 32 + 3 + 512 is question icon, Yes/No/Cancel buttons and the third
                        ' button (Cancel) as the default.
                        vres = 32 + 3 + 512
                        Dim reponse5 = MsgBox(message, vres, ident_FSE)
                        Select Case reponse5

                            Case vbCancel
                                ' Cancel stops the whole load: the result is marked as not read
                                ' and no beneficiary check or CMU check follows.
                                retour_charger_carte_vitale_xml.ok_lire_vitale_xml = False
                                Return retour_charger_carte_vitale_xml
                            Case vbYes
                                facxml.ident.accfse = "O"
                                facfse.ident.accfse = "O"
                                retour_charger_carte_vitale_xml.maj_accident = True
                                retour_charger_carte_vitale_xml.en_accident = True

                            Case vbNo
                                facxml.ident.accfse = "N"
                                facfse.ident.accfse = "N"
                                retour_charger_carte_vitale_xml.maj_accident = True
                                retour_charger_carte_vitale_xml.en_accident = False

                        End Select
                    Else
                        If facxml.ident.accfse = "O" Then
                            facfse.ident.accfse = "O"
                            retour_charger_carte_vitale_xml.maj_accident = True
                            retour_charger_carte_vitale_xml.en_accident = True
                        Else
                            facfse.ident.accfse = "N"
                            retour_charger_carte_vitale_xml.maj_accident = True
                            retour_charger_carte_vitale_xml.en_accident = False
                        End If

                    End If

                    If VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = Declarat.NO_CONTRAT_CMU Or VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = Declarat.NO_CONTRAT_CMU_BIS Then
                        retour_charger_carte_vitale_xml.tpAmo = True
                        retour_charger_carte_vitale_xml.tpAmc = True
                    End If

                    For i = 1 To 100
                        System.Windows.Forms.Application.DoEvents()
                    Next i
                    Return retour_charger_carte_vitale_xml
                End If
            Next ind
            retour_charger_carte_vitale_xml.ok_lire_vitale_xml = False
        End If
        Return retour_charger_carte_vitale_xml

    End Function

    ''' <summary>
    ''' Every return path below sets enlecturevit back to False, because gtimerxml refuses to start
    ''' file processing while it is True. oklirevitale ends as 0 on a good read and -1 on a rejected
    ''' or missing card; the opposition, missing-card and bad-data paths also call enleve_vitale.
    ''' </summary>
    Public Function lire_carte_vitale_xml(parametresExportXML As structures_publiques_xml.parametresExportXMLStr) As structures_publiques_xml.retourChargementCarteVitaleXMLStr
        Dim retour_lire_carte_vitale_xml As New structures_publiques_xml.retourChargementCarteVitaleXMLStr()
        retour_lire_carte_vitale_xml.tpAmo = parametresExportXML.tpAmo
        retour_lire_carte_vitale_xml.tpAmc = parametresExportXML.tpAmc
        Dim i As Integer
        Dim retour As Integer
        Dim test As Date
        ' Both dates are reset to the zero OLE Automation date before each read.
        Declarat.datelecturesiperime1 = Date.FromOADate(0)
        Declarat.datelecturesiperime2 = Date.FromOADate(0)
        structures_publiques_cartevitale.enlecturevit = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If encoursagrement <> 0 AndAlso IsDate(parametresExportXML.datefds) Then
            test = parametresExportXML.datefds
        Else
            test = Now 'la date prise en compte pour la lecture
        End If

        ' The sheet date must parse even though the read date below comes from
        ' getDateLectureVitale.
        If IsDate(parametresExportXML.datefds) = False Then
            MsgBox("Date de la feuille de soins non numérique")
            structures_publiques_cartevitale.enlecturevit = False
            Return retour_lire_carte_vitale_xml
        End If

        If facxml.ident.actserie = True And IsDate(facxml.ident.datpres) = False Then
            MsgBox("Acte en série et Date de prescription non numérique")
            structures_publiques_cartevitale.enlecturevit = False
            Return retour_lire_carte_vitale_xml
        End If
        If IsDate(facxml.ident.datpres) = False Then
            test = parametresExportXML.datefds
        Else
            test = facxml.ident.datpres
        End If
relire:
        structures_publiques_cartevitale.enlecturevit = True

        ' Reached again through GoTo when the error check asks for a retry, so enlecturevit is set
        ' again on each pass.
        test = interface_entree_vitale.getDateLectureVitale("")
        ' The read date is passed as an eight-digit yyyymmdd string. The returned code i decides
        ' both the error handling below and whether the blocks are fetched.
        i = FISISV_LireDroitsVitale(Mmain.G_resCPS, Mmain.G_resVitale, Declarat.codepin, VB6.Format(test, "yyyymmdd"))
        ' Chooses which constant table matches the reader type before the data is interpreted.
        If lecteurunquarante = True Then
            vbcartevitale.chargerconstcommedroitsvitaleunquarante()
        Else
            vbcartevitale.chargerconstcommedroitsvitale()
            vbcartevitale.chargerconstcompunquarante()
        End If
        vbcartevitale.datelecturevitale = test
        System.Windows.Forms.Cursor.Current = vbnormal
        vbcartecps.TrapError(i)
        ' Result 1 aborts and removes the card, 2 restarts the read from relire, and any other
        ' value falls through to the check on i.
        retour = vbcartevitale.controle_erreur_lecture_vitale(i, parametresExportXML.mode_desynchro)
        If retour = 1 Then
            structures_publiques_cartevitale.enlecturevit = False
            oklirevitale = 0
            enleve_vitale()
            Return retour_lire_carte_vitale_xml
        ElseIf retour = 2 Then
            GoTo relire 'Si erreur reset donc on relit
        Else
            If i = 0 Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ' A 64000-space buffer is handed to FISISV_RecupStruct with that same length;
                ' block 0 is the insured block.
                tbv = StrDup(64000, " ")
                ret = FISISV_RecupStruct(0, tbv, 64000)
                System.Windows.Forms.Cursor.Current = vbnormal
                vbcartecps.TrapError(ret)
                ' The call is treated as having filled the insured block only when it returns
                ' VITALE_NO_BLOC_ASSURE; any other code shortens the timer interval so the read is
                ' tried again soon.
                If ret <> VITALE_NO_BLOC_ASSURE Then
                    parametresExportXML.timerVitale.Interval = timercourtvit
                Else
                    VITALE.assure = SSVBuffer2Bloc(tbv)
                    ' A block with two or fewer fields is only reported with a message; the read
                    ' is not aborted and oklirevitale keeps its value.
                    If VITALE.assure.FieldsCount > 2 Then
                        If vbcartevitale.carte_en_opposition() = True Then
                            structures_publiques_cartevitale.enlecturevit = False
                            oklirevitale = -1
                            enleve_vitale()
                            ' The timer is stopped before the message, so the card is not polled
                            ' again while the warning is open.
                            parametresExportXML.timerVitale.Enabled = False
                            MsgBox("   ATTENTION ! " & Chr(10) & Chr(13) & "Cette carte VITALE est déclarée en OPPOSITION !" & Chr(10) & Chr(13) & "Elle ne peut être utilisée !", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Lire carte VITALE")
                            Return retour_lire_carte_vitale_xml
                        End If
                        ' A different insured number, or no card loaded yet, means a new card: the
                        ' full beneficiary selection runs and its result becomes this function's
                        ' return value.
                        If VITALE.assure.Fields(VITALE_NUMERO_IMMAT) <> vbcartevitale.identvit Or vitale_presente = False Then
                            retour_lire_carte_vitale_xml = charger_carte_vitale_xml(parametresExportXML.tpAmo, parametresExportXML.tpAmc)
                            If retour_lire_carte_vitale_xml.ok_lire_vitale_xml = False Then
                                interface_librairie.afficheRelectureVitale()
                            End If
                            oklirevitale = 0
                        ElseIf benec > 0 Then
                            tbv = StrDup(64000, " ")

                            'Lecture Bloc Bénéficiaire

                            ret = FISISV_RecupStruct(benec, tbv, 64000)
                            vbcartecps.TrapError(ret)
                            ' As with the insured block, success is judged by the return code
                            ' equal to the beneficiary block identifier.
                            If ret <> VITALE_NO_BLOC_BENEFICIAIRE Then
                                MsgBox("Erreur de lecture carte vitale")
                                structures_publiques_cartevitale.enlecturevit = False
                                oklirevitale = -1
                                Return retour_lire_carte_vitale_xml
                            Else
                                VITALE.benef(benec) = SSVBuffer2Bloc(tbv)
                                If Not vbcartevitale.controle_donnees_vitale(benec) Then
                                    structures_publiques_cartevitale.enlecturevit = False
                                    oklirevitale = -1
                                    enleve_vitale()
                                    MsgBox("   ATTENTION ! " & Chr(10) & Chr(13) & "Cette carte VITALE comporte des données incorrectes, vous ne pouvez pas facturer avec !" & Chr(10) & Chr(13) & "Veuillez mettre à jour la carte !", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Lire carte VITALE")
                                    Return retour_lire_carte_vitale_xml
                                End If
                            End If
                            vbcartevitale.charger_donnees_vitale(benec)
                            oklirevitale = 0

                        Else
                            vbcartevitale.charger_carte_vitale()
                            oklirevitale = 0
                        End If
                    Else
                        MsgBox("carte bizarre ")
                    End If

                End If
            Else
                ' A non-zero read code with no retry requested removes the card and shortens the
                ' timer interval.
                enleve_vitale()
                parametresExportXML.timerVitale.Interval = timercourtvit
                oklirevitale = -1
            End If
        End If
        System.Windows.Forms.Cursor.Current = vbnormal
        structures_publiques_cartevitale.enlecturevit = False

        Return retour_lire_carte_vitale_xml
    End Function

    ''' <summary>
    ''' Expects fichierxmlg to name an existing file, as gtimerxml checks, and uses the fixed file
    ''' number 1 for the whole run. The file is deleted both when its tag is rejected and after a
    ''' successful parse.
    ''' </summary>
    Public Sub gficxml()
        Dim i, zx As Integer
        Dim nom As String
        Dim txt, txtlog As String

        ' Yields to the message loop as many times as the attentexml option says (default 300)
        ' before the file is opened.
        zx = GetPrivateProfileint("options", "attentexml", 300, tcecini)
        'boucle d'attente
        For i = 1 To zx
            System.Windows.Forms.Application.DoEvents()
        Next

        nom = ""
        ' Keeps the folder part up to the last backslash, because Dir returns only a file name;
        ' with no backslash the name from Dir is used alone.
        If InStrRev(fichierxmlg, "\") > 0 Then
            nom = Left(fichierxmlg, InStrRev(fichierxmlg, "\"))
        End If
        fichierxml = nom & Dir(fichierxmlg, FileAttribute.Normal)

        If GetPrivateProfileint("options", "logxml", 1, tcecini) = 1 Then
            txtlog = "Démarrage du traitement du fichier xml :" & fichierxml
            Log(txtlog)
        End If

        FileOpen(1, fichierxml, OpenMode.Binary)

        deplaxml = 1
        FileGet(1, balisedebutxml.Value, deplaxml)

        ' The case-insensitive comparison accepts "<trfse>" as well; any other start shows a
        ' message, closes the file and deletes it.
        If UCase(balisedebutxml.Value) <> "<TRFSE>" Then
            txt = "Le Fichier " & fichierxml & " contient des données incorrectes ... " & vbLf & vbCr & "Revoyez votre paramétrage"
            MsgBox(txt)
            FileClose(1)
            Kill(fichierxml)
            Exit Sub
        End If
        deplaxml = 8

        dansbalise = ""
        ' Starts right after the tag with file 1 still open and dansbalise cleared. The facfse
        ' copies below need the values it fills.
        trtcontenuxml()
        facfse.ident.attCmuXML = facxml.ident.attcmu
        facfse.ident.contratCompXML = facxml.ident.contratcomp
        facfse.ident.situationssvitaleXML = patientxml.situationssvitale
        FileClose(1)

        Kill(fichierxml)
    End Sub

    ''' <summary>
    ''' GetPrivateProfileString fills a 255-space buffer and falls back to the default path when the
    ''' key is absent. Trim strips the unused spaces, and the final character cut off by Left is the
    ''' terminating null the API writes. The timer is enabled only after the path is stored and
    ''' encoursxml is cleared.
    ''' </summary>
    Public Sub inixml(ByRef txml As System.Windows.Forms.Timer)
        Dim vres As String
        Dim tcode As String

        vres = Space(255)
        GetPrivateProfileString(sectionxml, sfichierxml, "c:\transCAM\trfse.xml", vres, 255, tcecini)
        tcode = Trim(vres)
        fichierxmlg = Left(tcode, Len(tcode) - 1)
        encoursxml = False
        txml.Enabled = True

    End Sub


    ''' <summary>
    ''' Returns -1 without doing anything while a card read is running, while a file is already
    ''' being handled, when no path is set or when Dir finds no matching file. Otherwise it returns
    ''' 0 after processing one file.
    ''' </summary>
    Public Function gtimerxml() As Short
        Dim nomdanslini As String

        If structures_publiques_cartevitale.enlecturevit = True Then
            gtimerxml = -1
            Exit Function
        End If
        If encoursxml = True Then
            gtimerxml = -1
            Exit Function

        End If
        If fichierxmlg = "" Then
            gtimerxml = -1
            Exit Function


        End If
        nomdanslini = Dir(fichierxmlg, FileAttribute.Normal)
        If nomdanslini = "" Then

            gtimerxml = -1
            Exit Function

        End If

        ' Set before gficxml runs and not cleared here, so later ticks keep returning -1 until
        ' encoursxml is reset to False.
        encoursxml = True
        gficxml()
        gtimerxml = 0
    End Function


    ''' <summary>
    ''' Each non-empty patient field must match the card, so empty fields impose no condition and an
    ''' all-empty record matches any beneficiary. Names are compared without regard to case.
    ''' </summary>
    Public Function ok_lire_vitale_xml(ByRef ind As Object) As Boolean
        Dim oki As Boolean
        oki = True
        If patientxml.nom <> "" Then
            If UCase(patientxml.nom) <> UCase(VITALE.benef(ind).Fields(VITALE_NOM_PATRO)) Then
                oki = False
            End If
        End If
        If patientxml.prenom <> "" Then
            If UCase(patientxml.prenom) <> UCase(VITALE.benef(ind).Fields(VITALE_PRENOM)) Then
                oki = False
            End If
        End If
        ' A parsable date is reformatted to yyyymmdd and compared with the first eight characters
        ' of the card field, while datnaisc below must equal the full field as it stands.
        If patientxml.datnais <> "" And IsDate(patientxml.datnais) Then
            If VB6.Format(CDate(patientxml.datnais), "yyyymmdd") <> Left(VITALE.benef(ind).Fields(VITALE_DATE_NAISSANCE), 8) Then
                oki = False
            End If
        End If
        If patientxml.datnaisc <> "" Then
            If patientxml.datnaisc <> VITALE.benef(ind).Fields(VITALE_DATE_NAISSANCE) Then
                oki = False
            End If
        End If
        If patientxml.rg <> "" Then
            ' The card rank is formatted with "0", so a rank of 1 must appear as "1" in the
            ' patient data.
            If patientxml.rg <> VB6.Format(VITALE.benef(ind).Fields(VITALE_RANG_GEMELLAIRE), "0") Then
                oki = False
            End If
        End If
        ' Compared with the insured block rather than the beneficiary block, so this check gives
        ' the same answer for every index.
        If patientxml.ssassure <> "" Then
            If patientxml.ssassure <> VITALE.assure.Fields(VITALE_NUMERO_IMMAT) Then
                oki = False
            End If
        End If

        ok_lire_vitale_xml = oki
    End Function

End Module
