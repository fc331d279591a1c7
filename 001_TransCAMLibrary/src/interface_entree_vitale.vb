' Connects the card-reading and billing screens to the shared card data. Many members simply
' forward to vbcartevitale, moduleValidationParametres and other modules. The rest read and write
' the global VITALE structure (assure, benef, cbenef), the invoice identity in
' Strfse.facfse.ident, and module-wide values such as contratcarte, routagecarte, widentct and the
' choixcmu flags. After lectureCarteVitale has filled VITALE, getDateDeReferenceAMO and
' miseAJourEcranPourBeneficiaireVitale prepare the screen, and getContratComplementaireCarte
' classifies the complementary coverage. For ADR, initialiser_ADR resets the state,
' gererLeRetourAdr judges the answer, and the miseAJour subs swap parts of VITALE for
' currentAdrBeneficiaire between the ADR_ copies and the ADR_VITALE_ copies; setTypeCMU_ACS must
' record the CMU choice before forcerCMU or getTypeCMU read it.
Imports TransCAM_Library
Imports System.IO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module interface_entree_vitale

  ''' <summary>
  ''' Module-level buffer used by lectureCarteVitale. It first receives the last virtual card name
  ''' read from tcsoin.ini, then the user's new entry, and it keeps that value between calls.
  ''' </summary>
  Private ab As String

  ''' <summary>
  ''' Turns a card date such as "202403150000" into "15/03/2024" by reordering characters. Input
  ''' that is not numeric or is shorter than eight characters, such as an already formatted
  ''' "15/03/2024", comes back unchanged, so callers can pass either form.
  ''' </summary>
  Public Function cvdatejjmmaaaa(dateentree As String) As String

        If IsNumeric(dateentree) And Len(dateentree) >= 8 Then
            ' Characters 1-4 are the year, 5-6 the month and 7-8 the day; anything after the
            ' eighth character, such as a trailing time, is dropped.
            cvdatejjmmaaaa = Mid$(dateentree, 7, 2) & "/" & Mid$(dateentree, 5, 2) & "/" & Mid$(dateentree, 1, 4)
        Else
            cvdatejjmmaaaa = dateentree
        End If
    End Function


    ''' <summary>
    ''' Works in the reverse direction of cvdatejjmmaaaa: it splits a slash-separated day/month/year
    ''' and returns yyyymmdd followed by "0000". Example "5/3/2024": the first slash is at 2, so the
    ''' day is "05"; the second slash is at 4, so the month is "03"; the year gives "2024", and the
    ''' result is "202403050000".
    ''' </summary>
    Public Function code_date_ssv(Sdate As String) As String

        Dim varjour As String
        Dim varmois As String
        Dim varan As String
        Dim jour As Short, position As Short

        varjour = ""
        varmois = ""
        varan = ""

        ' A runtime error in any later step is skipped, so a failing assignment leaves its part
        ' empty and the result is built from whatever parts were obtained.
        On Error Resume Next

        ' The fully unknown date keeps its question marks and is padded with "0000" to the same
        ' twelve-character shape. An empty Sdate matches no branch, so nothing is assigned and the
        ' function returns Nothing.
        If Sdate = "??/??/????" Then
            code_date_ssv = "????????" & "0000"

        ElseIf Sdate <> "" Then
            jour = 0
            position = InStr(jour + 1, Sdate, "/")

            ' position > 1 requires at least one character before the slash, so a leading slash
            ' leaves the day empty. Day and month are left-padded to two digits by Right("00" &
            ' part, 2).
            If position > 1 Then varjour = Right("00" & Mid$(Sdate, 1, position - 1), 2)
            jour = position
            position = InStr(jour + 1, Sdate, "/")

            If position > 1 Then varmois = Right("00" & Mid$(Sdate, jour + 1, position - jour - 1), 2)

            If position > 1 Then
                ' The year is everything after the second slash. It passes through a date, so
                ' VB6.Format with "yyyy" gives a four-digit year.
                varan = VB6.Format("01/01/" & Mid$(Sdate, position + 1), "yyyy")
            End If

            ' When no part was found and the string is already twelve characters long, it is taken
            ' to be in the target form and returned unchanged. Any other input without slashes,
            ' for example "20240315", ends up as just "0000".
            If varan = "" And varmois = "" And varjour = "" And Len(Sdate) = 12 Then
                code_date_ssv = Sdate
            Else : code_date_ssv = varan & varmois & varjour & "0000"
            End If
        End If
    End Function


    Public Function valider_parametres_vitale(ByVal index_beneficiaire As Short, ByRef parametresVitale As structures_publiques_cartevitale.parametresVitaleStructure,
                                         ByRef parametresComplementaire As structures_publiques_cartevitale.parametresComplementaireStructure,
                                         ByRef medecin_sncf As Boolean, cmuAbandon As Boolean) As Boolean
        valider_parametres_vitale = moduleValidationParametres.valider_parametres_vitale(index_beneficiaire, parametresVitale, parametresComplementaire, medecin_sncf, cmuAbandon)
    End Function

  Public Function validerAccident(ByVal parametresVitale As structures_publiques_cartevitale.parametresVitaleStructure) As Boolean
    validerAccident = moduleValidationParametres.validerAccident(parametresVitale)
  End Function

  Public Function validerAld(ByVal parametresVitale As structures_publiques_cartevitale.parametresVitaleStructure) As Boolean
    validerAld = moduleValidationParametres.validerAld(parametresVitale)
  End Function

  Public Function valider_parametres_obligatoires(index_beneficiaire As Short, ByRef parametresVitale As structures_publiques_cartevitale.parametresVitaleStructure) As Boolean
    valider_parametres_obligatoires = moduleValidationParametres.valider_parametres_obligatoires(index_beneficiaire, parametresVitale)
  End Function

  Public Sub chargerconstcommedroitsvitaleunquarante()
    vbcartevitale.chargerconstcommedroitsvitaleunquarante()
  End Sub

  Public Sub chargerconstcommelirevitale()
    vbcartevitale.chargerconstcommelirevitale()
  End Sub

  Public Function valider_parametres_degrade(parametresDegrade As structures_publiques_generalesVB.parametresDegradeStructure) As Boolean
    valider_parametres_degrade = moduleValidationParametres.valider_parametres_degrade(parametresDegrade)
  End Function

  Public Sub lancer_calcul_insc(ByVal index_beneficiaire As Short)
    lance_calcul_insc(index_beneficiaire)
  End Sub


  Public Sub affiche_infos_complementaire(ByVal index_beneficiaire As Short)
    vbcartevitale.affiche_infos_complementaire(index_beneficiaire)
  End Sub

  Public Sub ForcageModificationSiecleDeNaissance(ByVal index_beneficiaire As Short, utiliseADR As Boolean)
    ForcageModificationSiecleNaissance(index_beneficiaire, utiliseADR)
  End Sub

  Public Function ForcageMaternite(ByVal index_beneficiaire As Short) As Boolean
    ForcageMaternite = vbcartevitale.ForcageMaternite(index_beneficiaire)
  End Function

  Public Function ForcageAld(ByVal index_beneficiaire As Short, acte_en_serie As Boolean) As Boolean
    ForcageAld = vbcartevitale.ForcageAld(index_beneficiaire, acte_en_serie)
  End Function

  Sub Prolonger_la_Validite_des_droits_complementaires(index_beneficiaire As Short, ByRef droitsMutuelleSansDateDeValidite As Boolean, num_contrat As String, utiliseAdrPourMutuelle As Boolean)
    vbcartevitale.Prolonger_la_Validite_des_droits_complementaires(index_beneficiaire, droitsMutuelleSansDateDeValidite, num_contrat, utiliseAdrPourMutuelle)
  End Sub

  Public Function estEnSMG() As Boolean
    estEnSMG = miseAJourSMGDeStructureVitale()
  End Function

  Public Function getDateDebutGrossesse() As String
    getDateDebutGrossesse = vbcartevitale.getDateDebutGrossesse()
  End Function


  Public Function estEnMaternite(ByRef DateMaternite As String) As Boolean
    estEnMaternite = miseAJourMaterniteDeStructureVitale(DateMaternite)
  End Function

  Public Sub miseAJourBeneficiaireLibrairieFin(ByVal index_beneficiaire As Short)
    vbcartevitale.miseAJourBeneficiaireLibrairieFin(index_beneficiaire)
  End Sub

  Public Function getIdentLibelle(ByVal indexLibelle As Integer) As Integer
    getIdentLibelle = vbcartevitale.listeIdentifiantsLibelleVitale(indexLibelle)
  End Function

  Public Function getListeLibelleVitale(regime As String) As List(Of String)
    getListeLibelleVitale = vbcartevitale.getListeLibelleVitale(regime)
  End Function

  ''' <summary>
  ''' Sets the five-character coverage code situationsansvitale. A non-empty forcageCode is stored
  ''' verbatim and flagged as entered. Otherwise the code is built from the couvertequiv column of
  ''' the libellevitale row chosen through indexLibelle. The function returns False only when that
  ''' row does not exist, and on that path nothing in Strfse is changed.
  ''' </summary>
  Public Function updateCodeCouvertureSituation(forcageCode As String, indexLibelle As Integer, fseSansVitale As Boolean) As Boolean

    Dim recinter As DAO.Recordset

    If forcageCode.Length > 0 Then
      Strfse.facfse.ident.situationsansvitale = forcageCode
      Strfse.facfse.ident.codeCouvertureRenseigne = True

      Return True
    End If

    ' listeIdentifiantsLibelleVitale maps the list position to the table identifier. Str puts a
    ' leading space before a positive number, and Trim removes it before the value is appended to
    ' the query.
    sqlstr = "select * from libellevitale where ident=" & Trim(Str(vbcartevitale.listeIdentifiantsLibelleVitale(indexLibelle)))

    recinter = bdd.OpenRecordset(sqlstr)

    ' EOF and BOF both True means the query returned no row.
    If recinter.EOF = True And recinter.BOF = True Then
      recinter.Close()
      Return False
    End If

    ' Unlike the forced path above, a code derived from the table leaves codeCouvertureRenseigne
    ' False.
    Strfse.facfse.ident.codeCouvertureRenseigne = False

    'Formation du code de couverture complémentaire (S/CCCC) 
    If videsinull(recinter.Fields("couvertequiv")) = "" Then
      ' An empty couvertequiv gives the fixed code "00100".
      Strfse.facfse.ident.situationsansvitale = "00100"
    Else
      ' The code is the first digit of couvertequiv padded to five digits, then a two-digit
      ' regime, then the last two digits of couvertequiv. Example: couvertequiv 10023 with regime
      ' "01" gives "1" & "01" & "23" = "10123". For regime "05" with a card present, "01" takes
      ' the place of the regime.
      If VB6.Format(VITALE.assure.Fields(VITALE_CODE_REGIME), "00") = "05" And fseSansVitale = False Then
        Strfse.facfse.ident.situationsansvitale = Left(VB6.Format(recinter.Fields("couvertequiv").Value, "00000"), 1) & "01" & Right(VB6.Format(recinter.Fields("couvertequiv").Value, "00000"), 2)
      Else
        Strfse.facfse.ident.situationsansvitale = Left(VB6.Format(recinter.Fields("couvertequiv").Value, "00000"), 1) & VB6.Format(VITALE.assure.Fields(VITALE_CODE_REGIME), "00") & Right(VB6.Format(recinter.Fields("couvertequiv").Value, "00000"), 2)
      End If
    End If

    recinter.Close()
    recinter = Nothing

    ' Without a card, the code is also written back into the current beneficiary benec. Its first
    ' character goes into the ALD field and its last four into the situation field, so "10123"
    ' gives "1" and "0123".
    If fseSansVitale Then
      VITALE.benef(benec).Fields(VITALE_ALD) = Left(Strfse.facfse.ident.situationsansvitale, 1)
      VITALE.benef(benec).Fields(VITALE_SITUATION) = Right(Strfse.facfse.ident.situationsansvitale, 4)
    End If

    Return True
  End Function

  Public Function informationsMiseAJourAdr(ByRef valeursAComparer As structures_publiques_cartevitale.parametresDifferencesADRStructure) As Boolean
    informationsMiseAJourAdr = vbcartevitale.informationsMiseAJourAdr(valeursAComparer)
  End Function

  ''' <summary>
  ''' The four parameters have no type, so they are Object, and they are passed by reference to
  ''' tla_ajout_per_cc.
  ''' </summary>
  Public Sub ajout_per_cc(ByRef datdeb, ByRef datfin, ByRef ald, ByRef couv)
    tla_ajout_per_cc(datdeb, datfin, ald, couv)
  End Sub

  ''' <summary>
  ''' An omitted dateReferenceAMC arrives as the default Date value (Nothing). It is replaced by the
  ''' global date_de_reference_AMC as it stands at call time. An explicit 01/01/0001 is treated the
  ''' same way.
  ''' </summary>
  Public Function voirdroitscomp(ByVal indicebenef As Integer, ByVal date_reference_AMO As Date, ByVal en_AME As Boolean, Optional ByVal dateReferenceAMC As Date = Nothing) As String
    If dateReferenceAMC = Nothing Then
      dateReferenceAMC = date_de_reference_AMC
    End If
    Return vbcartevitale.voirdroitscomp(indicebenef, date_reference_AMO, en_AME, dateReferenceAMC)
  End Function

  Public Function voirald_maj(ByVal indicebenef As Integer, ByRef ancienald As String, ByVal dernieredate As Date, ByVal dateexecution As Date) As String
    ' The ALD value handed on is always read from the beneficiary's VITALE_ALD field at the moment
    ' of the call.
    voirald_maj = vbcartevitale.voirald(indicebenef, VITALE.benef(indicebenef).Fields(VITALE_ALD), dernieredate, dateexecution)
  End Function

  Public Function voirald(ByVal indicebenef As Integer, ByVal dernieredate As Date, ByVal dateexecution As Date) As String
    ' voirald goes through voirald_maj and passes the same beneficiary's stored VITALE_ALD field.
    voirald = voirald_maj(indicebenef, VITALE.benef(indicebenef).Fields(VITALE_ALD), dernieredate, dateexecution)
  End Function

  Public Function inddroitscomp140(ByVal indicebenef As Integer, ByVal dateavoir As Date) As Short
    inddroitscomp140 = vbcartevitale.inddroitscomp140(indicebenef, dateavoir)
  End Function

  Public Function getIndexCouvertureADate(ByVal indicebenef As Integer, ByVal dernieredate As Object, ByVal forcagesiserie As Short, datexec As Date) As Integer
    getIndexCouvertureADate = vbcartevitale.getIndexSituAld140(indicebenef, dernieredate, forcagesiserie, datexec)
  End Function

  Public Function getCodeSituationActuelle() As String
    ' Uses the current beneficiary benec and its stored situation, with date_de_reference_AMO for
    ' both dates. The result is padded to four digits, so 10 becomes "0010".
    getCodeSituationActuelle = VB6.Format(vbcartevitale.voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, date_de_reference_AMO), "0000")
  End Function

  Public Function getCodeSituation(index_beneficiaire As Short, ByVal ancienSitu As String) As String
    ' Works like getCodeSituationActuelle, but for any beneficiary and with a supplied previous
    ' situation code.
    getCodeSituation = VB6.Format(vbcartevitale.voirsitu(index_beneficiaire, ancienSitu, date_de_reference_AMO, date_de_reference_AMO), "0000")
  End Function

  Public Function nocontratcomp(ByVal indicebenef As Short, ByVal dateavoir As Date, ByVal en_AME As Boolean) As String
    Return vbcartevitale.nocontratcomp(indicebenef, dateavoir, en_AME)
  End Function

  '0= Aucun, 1=Couverture CMU caisse, 2=Couverture CMU cmplementaire sortant, 3=Couverture CMU complémentaire ou autre
  Public Function contratCMU140(ByVal ind As Short, ByRef typedecmu As Integer, ByRef modegest As Short, ByRef datedebut As String, ByRef datefin As String, ByVal DateReference As Date, ByVal contratforce As String) As Boolean
    contratCMU140 = vbcartevitale.contratCMU140(ind, typedecmu, modegest, datedebut, datefin, DateReference, contratforce)
  End Function

  ''' <summary>
  ''' Display copy of one card beneficiary, filled by getListBeneficiairesVitale. Its birth date is
  ''' already converted to dd/mm/yyyy text.
  ''' </summary>
  Structure infosGeneralesBeneficiaire
    Public nom As String
    Public prenom As String
    Public dateNaissance As String
    Public nomUsuel As String
  End Structure

  Function getListBeneficiairesVitale() As List(Of infosGeneralesBeneficiaire)
    Dim beneficiaire As infosGeneralesBeneficiaire

    getListBeneficiairesVitale = New List(Of infosGeneralesBeneficiaire)

    ' Beneficiaries are read from index 1 up to indbvit - 1, so indbvit is treated as one past the
    ' last filled entry. With indbvit = 1 the list is empty.
    For j = 1 To indbvit - 1
      beneficiaire = New infosGeneralesBeneficiaire

      beneficiaire.nom = VITALE.benef(j).Fields(VITALE_NOM_PATRO)
      beneficiaire.prenom = VITALE.benef(j).Fields(VITALE_PRENOM)
      ' Uses the same character reordering as cvdatejjmmaaaa (7-8 day, 5-6 month, 1-4 year),
      ' applied here without its numeric and length check.
      beneficiaire.dateNaissance = Mid$(VITALE.benef(j).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid$(VITALE.benef(j).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Left$(VITALE.benef(j).Fields(VITALE_DATE_NAISSANCE), 4)
      beneficiaire.nomUsuel = VITALE.benef(j).Fields(VITALE_NOM_USUEL)

      getListBeneficiairesVitale.Add(beneficiaire)
    Next
  End Function

  ''' <summary>
  ''' Starts a card read through lire_carte_vitale. A manual read runs checks first: a reader must
  ''' be installed, a virtual card file may be chosen, and an act in a series needs a valid
  ''' prescription date. Any of these checks can end the call with False. Otherwise the function
  ''' returns True once lire_carte_vitale has been called, and it does not report that call's
  ''' outcome.
  ''' </summary>
  Function lectureCarteVitale(ByRef timerVitale As System.Windows.Forms.Timer, ByVal dateFds As String, acte_en_serie As Boolean, mode_desynchro As Boolean, lecture_manuelle As Boolean) As Boolean
    '--------------------------------------------------------------------------------
    'mode_desynchro : sert a provoquer, en cas d'echec de la copie des informations du
    'parametres_dep1.ini du repertoire cartevitale vers tcsoin.ini l'absence de
    'generation du fichier TCE et donc l'absence de resultat dans la zone
    'de saisie des resultats.
    '
    'Le prgramme parametres_dep1.exe copie dans les deux sens la lecture du connecteur
    'et le parametrage de la facturation :
    '
    'a -Chaque fois que le SESAM VITALE, l'administrateur met a jour
    ' les informations de lectctures par les connecteurs, ceux-ci
    'sont copies dans parametres_dep1
    '
    ' Il en est de meme pour Admin2.exe qui modifie le parametrage :
    'ces informations sont copiees dans parametres_dep1
    '
    'Qlquefois si le lecteur est installe sur une autre machine, alors
    'ces informations sont copiees dans parametres_dep1.ini, mais ces donnees
    'restent sur cette autre machine
    '
    'Raisons du passage par ini2 sont les suivantes :
    ' - la lecture depuis une disquette est interdite (sauf autorisation donnee par les distributeurs)
    ' - les droits sur les lecteurs reseaux empechent la remise a jour de
    '   facon continue du lecteur sur le poste de travail
    '
    ' Ceci explique le passage du programme Parametres_dep1.exe qui s'execute
    ' au demarrage de windows ou bien a chaque appel (si le programme Admin2.exe)
    ' a modifie le parametrage.
    '
    ' Une option du fichier _SOIN.ini appeler Mode_Desynchro permet de lancer le
    ' programme Parametres_dep1.exe avant la lecture de la carte vitale.
    '
    ' Dans ce cas, le programme Parametre_dep1.exe commence par copie les informations
    ' de parametre_dep1.ini vers tcsoin.ini.
    '
    ' Mais si la copie echoue pour une cause quelconque, alors Parametre_dep1.exe supprime
    ' le fichier appe MODE_DESYNCHRO.csv.
    '
    ' Si ce fichier n'existe pas, alors on sait que la copie n'a pas pu se faire et donc
    ' que les informations de connecteurs ne seront pas presentes lors de la lecture
    ' de la carte vitale : dans ce cas il n'y a pas de fichier TCE genere et donc pas
    ' de resultat dans la zone resultat.
    ' Si option desativee (par defaut) la lecture s'effectue avec les informations
    ' presentes dans Tcsoin.ini, donc si ces informations sont diffrentes de la configuration
    ' du connecteur, alors cela entranera une erreur en s'affichant dans la zone de resultat.
    '--------------------------------------------------------------------------------

    If lecture_manuelle Then
      ' identvit is set to 99999 for every manual read, before any check can return.
      identvit = 99999

      ' A non-zero pasdelecteur means this workstation has no reader, and the read is refused with
      ' a message.
      If pasdelecteur <> 0 Then
        MsgBox("Mais il n'y a pas de lecteur installé sur ce poste !")
        Return False
      End If

      Dim fichiertestlu As String, ta As Integer
      ' The virtual card prompt appears only when the cartevirtuelle option in tcecini equals 1.
      If GetPrivateProfileint("options", "cartevirtuelle", 0, tcecini) = 1 Then
        ' GetPrivateProfileString needs a pre-filled buffer. It returns the number of characters
        ' copied, and ab is cut to that length. When the key is missing, the default "0102" is
        ' used.
        ab = New String(CChar(" "), 100)
        ta = GetPrivateProfileString("options", "dernierecartevirtuelle", "0102", ab, 100, "tcsoin.ini")
        ab = Microsoft.VisualBasic.Left(ab, ta)
        ' The previous choice is offered as the default. InputBox returns an empty string both on
        ' Cancel and on an empty entry.
        fichiertestlu = InputBox("Fichier de carte virtuelle à utiliser ?" & Chr(13) & Chr(10) & "[0 pour lire la carte VITALE qui se trouve dans le lecteur]" & Chr(13) & Chr(10) & "[Annuler pour utiliser les valeurs actuelles du fichier sesam.ini]", "Lecture d'un fichier de carte VITALE virtuelle", ab)

        ' There are three outcomes. An empty answer stops with False. "9" keeps the current
        ' sesam.ini settings. Any other entry, e.g. "0102", becomes "0102.IN" and is written as
        ' all five test file names, with file number 1 selected.
        If Len(fichiertestlu) > 0 And fichiertestlu <> "9" Then
          ab = fichiertestlu
          fichiertestlu = fichiertestlu & ".IN"

          ta = WritePrivateProfileString("testssv", "numerofichiervitale", "1", sesamini)
          ta = WritePrivateProfileString("testssv", "nomfichiervitale1", fichiertestlu, sesamini)
          ta = WritePrivateProfileString("testssv", "nomfichiervitale2", fichiertestlu, sesamini)
          ta = WritePrivateProfileString("testssv", "nomfichiervitale3", fichiertestlu, sesamini)
          ta = WritePrivateProfileString("testssv", "nomfichiervitale4", fichiertestlu, sesamini)
          ta = WritePrivateProfileString("testssv", "nomfichiervitale5", fichiertestlu, sesamini)

          ' sesamini2 is written only when it is a different path, so the same file is not written
          ' twice.
          If sesamini2 <> sesamini Then
            ta = WritePrivateProfileString("testssv", "numerofichiervitale", "1", sesamini2)
            ta = WritePrivateProfileString("testssv", "nomfichiervitale1", fichiertestlu, sesamini2)
            ta = WritePrivateProfileString("testssv", "nomfichiervitale2", fichiertestlu, sesamini2)
            ta = WritePrivateProfileString("testssv", "nomfichiervitale3", fichiertestlu, sesamini2)
            ta = WritePrivateProfileString("testssv", "nomfichiervitale4", fichiertestlu, sesamini2)
            ta = WritePrivateProfileString("testssv", "nomfichiervitale5", fichiertestlu, sesamini2)
          End If

          ' The entry is stored without the ".IN" suffix so the next prompt offers it as the
          ' default.
          ta = WritePrivateProfileString("options", "dernierecartevirtuelle", ab, "tcsoin.ini")
        ElseIf Len(fichiertestlu) = 0 Then
          Return False
        End If
      End If

      ' AndAlso skips the date test unless the act is part of a series.
      If acte_en_serie AndAlso Not IsDate(Strfse.facfse.ident.datpres) Then
        MsgBox("Acte en série et Date de prescription ou de début des soins non valide. La date de prescription ou de début des soins doit être renseignée")
        Return False
      End If

      ' lecturemanuellevitale is True only while lire_carte_vitale runs on the manual path, and it
      ' is reset right after.
      lecturemanuellevitale = True

      lire_carte_vitale(timerVitale, dateFds, mode_desynchro)

      lecturemanuellevitale = False
    Else
      ' The automatic path skips the reader, virtual card and prescription date checks.
      lire_carte_vitale(timerVitale, dateFds, mode_desynchro)
    End If

    Return True
  End Function

  Public Function garantiesComplementaireEnCours() As String
    garantiesComplementaireEnCours = vbcartevitale.garantiesComplementaireEnCours()
  End Function

  ''' <summary>
  ''' Resets the ADR state every time it is called. It returns True only when
  ''' LordeRia.dll sits next to the executable and activer_Adr, which defaults to 1,
  ''' equals 1.
  ''' </summary>
  Public Function initialiser_ADR() As Boolean
    ' Besides the ADR status and flags, the coverage code is marked as entered.
    ' currentAdrBeneficiaire goes back to 0, which is the index the miseAJour subs act on until it
    ' is set again.
    Strfse.facfse.ident.codeCouvertureRenseigne = True
    statutAdr = statutAdrType.NonLancé
    Strfse.facfse.ident.avecAdr = False
    Strfse.facfse.ident.avecAdrMutuelle = False
    currentAdrBeneficiaire = 0
    Dim iActAdr As Integer = GetPrivateProfileint("general", "activer_Adr", 1, tcecini)

    If File.Exists(My.Application.Info.DirectoryPath + "\LordeRia.dll") And iActAdr = 1 Then
      Return True
    Else
      Return False
    End If
  End Function

  Public Sub initialiser_ADR_Infos_Patient_Degrade(parametresAdr As structures_publiques_cartevitale.parametresADRStructure)
    chargerconstcommedroitsvitaleunquarante()

    initializeADRFromInfosPatient(parametresAdr)
  End Sub

  ''' <summary>
  ''' Returns True when the caller still has to act: either the ADR answer did not end in Succès, or
  ''' it differs from the reference data and the comparison was not forced, in which case the status
  ''' becomes EnChoixUtilisateur. It returns False only after setting Succès. The two branches
  ''' differ in where regime and caisse come from: the card's insured record, or the supplied
  ''' comparison data.
  ''' </summary>
  Public Function gererLeRetourAdr(donneesDeComparaison As structures_publiques_cartevitale.parametresDifferencesADRStructure) As Boolean
    If donneesDeComparaison.recupereDonnnesDeCarteVitale Then
      handleAdrReponse(VITALE.assure.Fields(VITALE_CODE_REGIME), VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE))

      If statutAdr <> statutAdrType.Succès Then
        Return True
      End If

      ' And does not short-circuit, so the comparison with the card data runs even when
      ' forcerComparaisonOk is set. The forced flag then only decides the outcome.
      If informationsMiseAJourAdrParRapportAVitale() And Not donneesDeComparaison.forcerComparaisonOk Then
        statutAdr = statutAdrType.EnChoixUtilisateur
        Return True
      Else
        statutAdr = statutAdrType.Succès
        Return False
      End If

    Else
      ' Without card data, regime and caisse come from the comparison structure, and
      ' informationsMiseAJourAdr computes the differences against that same structure.
      handleAdrReponse(donneesDeComparaison.regime, donneesDeComparaison.caisse)
      If statutAdr <> statutAdrType.Succès Then
        Return True
      Else
        If informationsMiseAJourAdr(donneesDeComparaison) And Not donneesDeComparaison.forcerComparaisonOk Then
          statutAdr = statutAdrType.EnChoixUtilisateur
          Return True
        Else
          statutAdr = statutAdrType.Succès
          Return False
        End If
      End If
    End If

  End Function

  Public Function getDateLectureVitale(ByRef libelle As String) As Date
    'Vous devez appeler cette fonction apres avoir effectue une lecture de CPS afin que votre situation soit positionnee
    getDateLectureVitale = vbcartevitale.determinedatelecturevitale(typps, situcps(situec).Fields(13), date_de_reference_AMO, Strfse.facfse.ident.datpres, saisiefse(0).datesaisie, libelle)
  End Function

  ''' <summary>
  ''' rech_date_AMO returns 1 when it found a date and wrote it into date_amo through its ByRef
  ''' argument. Any other result falls back to the global date_de_reference_AMO. The flag passed to
  ''' it is the negation of acteEnSerie.
  ''' </summary>
  Public Function getDateDeReferenceAMO(acteEnSerie As Boolean) As Date
    Dim date_amo As Date

    If rech_date_AMO(date_de_reference_AMO, Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, typps, situcps(situec).Fields(13), Not acteEnSerie, date_de_reference_AMO, date_amo, VITALE.assure.Fields(VITALE_CODE_REGIME)) <> 1 Then
      date_amo = date_de_reference_AMO
    End If

    Return date_amo
  End Function

  ''' <summary>
  ''' Prepares the screen data for one card beneficiary. It clears the ACS and complementary
  ''' contract fields, resets forcings and complementary requests, and flags non-NIR numbers and
  ''' children. It then computes the AMO reference date, checks AMO rights periods for some regimes
  ''' and detects demo and test cards. Last, it asks getContratComplementaireCarte for the
  ''' complementary coverage and returns everything in one structure.
  ''' </summary>
  Public Function miseAJourEcranPourBeneficiaireVitale(paramsMiseAJourBeneficiaire As structures_publiques_cartevitale.parametresMiseAJourBeneficiaire) As structures_publiques_cartevitale.retourMiseAJourBeneficiaireStr
    Dim infosComplementaire As structures_publiques_cartevitale.infosComplementaireStr
    Dim ancienTypeComplementaire As Boolean
    Dim dateDeReferenceAMO As Date
    Dim coberdamo2 As Boolean
    Dim datedebutdamo2 As String
    Dim datefindamo2 As String
    Dim finDeperiodeAMO As Date
    Dim debutDePeriodeAMO As Date
    Dim retourMiseAJourBeneficiaire As structures_publiques_cartevitale.retourMiseAJourBeneficiaireStr

    Strfse.facfse.ident.ACS = False
    Strfse.facfse.ident.ACScontratTPI = ""

    Strfse.facfse.ident.cc.numeroAMC = ""
    Strfse.facfse.ident.cc.typecontrat = ""

    'le pb est de savoir si on reinit toutes les charges.
    ' Si on les reinit, c'est un cas plus preventif et vieux situation
    'dont est conscient l'utilisateur. Mais etant dans un Read CPS qui plus est Read BEm, on vient ici
    ' dans le but de calculer les droits aux PLP et on se retrouve a devoir retaper les codes situations pour
    'toutes les lignes deja traitees  ...
    'Alors il faut bien trancher, et je choisis de conserver les charges, car meme si une pb peut apparaitre
    'on saura trop tard l erreur.
    'On est dans le cadre inverse, le FSE un par un et de facon plus reflechie et dans la continuite.
    If paramsMiseAJourBeneficiaire.forcageFinMut = False Then
      ' When forcageFinMut is False, existing AMO or AMC forcings are wiped with a warning; when
      ' it is True they are kept.
      If Strfse.facfse.ident.nbforcageFACAMO > 0 Or Strfse.facfse.ident.nbforcageFACAMC > 0 Then
        MsgBox("Attention les forçages de droits AMO et AMC sont réinitialisés  ")
        RAZforcageAMO()
        RAZforcageAMC()
      End If
    End If

    ' widentct starts at 0. cetaitunecmu and cetaitcmusortant are set again only by
    ' getContratComplementaireCarte, for what it detects.
    widentct = 0
    cetaitunecmu = False
    cetaitcmusortant = False

    retourMiseAJourBeneficiaire = New structures_publiques_cartevitale.retourMiseAJourBeneficiaireStr()

    ' Only the negative case is written: an immatriculation number not starting with "1" or "2"
    ' sets immatriculationNIR to False. Otherwise the field keeps the value of the new structure.
    If Microsoft.VisualBasic.Left(VITALE.assure.Fields(VITALE_NUMERO_IMMAT), 1) <> "1" And Microsoft.VisualBasic.Left(VITALE.assure.Fields(VITALE_NUMERO_IMMAT), 1) <> "2" Then
      retourMiseAJourBeneficiaire.immatriculationNIR = False 'FSD1012
    End If

    ' The quality is formatted to two digits first, so a stored "6" also matches "06".
    If VB6.Format(VITALE.benef(paramsMiseAJourBeneficiaire.index_beneficiaire).Fields(VITALE_QUALITE), "00") = "06" Then
      retourMiseAJourBeneficiaire.enfant = True
    End If

    Dim msgaffich = ""

    ' The messages are collected into one box. One line is added when ADR data was in use. Another
    ' is added when AMC third-party payment or DRE was requested, and in that case the STS data
    ' and the complementary contract are also reset.
    If Strfse.facfse.ident.avecAdr Then
      msgaffich = "La prise en compte des données ADR est réinitialisée"
    End If

    If paramsMiseAJourBeneficiaire.tpAmc Or paramsMiseAJourBeneficiaire.DRE Then
      If msgaffich.Length > 0 Then
        msgaffich = msgaffich & vbCrLf
      End If
      msgaffich = msgaffich & "Les demandes de tiers payant complémentaire sont réinitialisées"
      initSTSfds()
      razcontratcomp()
    End If

    If msgaffich.Length > 0 Then
      MsgBox(msgaffich)
    End If

    ' contratcarte is cleared because getContratComplementaireCarte sets it only on some paths; on
    ' the others it stays empty.
    contratcarte = ""
    ' The date is computed once and used both in the AMO period test below and in the
    ' complementary lookup.
    dateDeReferenceAMO = getDateDeReferenceAMO(paramsMiseAJourBeneficiaire.acte_en_serie)
    retourMiseAJourBeneficiaire.dateDeReferenceAMO = dateDeReferenceAMO 'FSD0812

    ' With ADR in opposition, the AMO rights check and the demo or test card detection are
    ' skipped, and those result fields keep their defaults.
    If statutAdr <> statutAdrType.EnOpposition Then

      ' Rights periods are checked only for regime "01" with management code "70", or for regime
      ' "17". For every other regime, referencehorsdroitsAMO is set False.
      If (VITALE.assure.Fields(VITALE_CODE_REGIME) = "01" And VITALE.assure.Fields(VITALE_CODE_GESTION) = "70") Or VITALE.assure.Fields(VITALE_CODE_REGIME) = "17" Then
        coberdamo2 = False

        datedebutdamo2 = ""
        datefindamo2 = ""

        '*****   BEGIN/ FSD0409

        If Not VITALE.cbenef(paramsMiseAJourBeneficiaire.index_beneficiaire).presencegroupe105 And vitale_presente Then
          retourMiseAJourBeneficiaire.referencehorsdroitsAMO = True
        Else
          If VITALE.cbenef(paramsMiseAJourBeneficiaire.index_beneficiaire).nbperdamo = 0 Then
            retourMiseAJourBeneficiaire.referencehorsdroitsAMO = False
          Else 'FSD0412
            For indperamo2 As Integer = 1 To VITALE.cbenef(paramsMiseAJourBeneficiaire.index_beneficiaire).nbperdamo

              ' A period with both bounds empty clears the flag outright.
              If VITALE.cbenef(paramsMiseAJourBeneficiaire.index_beneficiaire).perdamo(indperamo2).Fields(0) <> "" Or VITALE.cbenef(paramsMiseAJourBeneficiaire.index_beneficiaire).perdamo(indperamo2).Fields(1) <> "" Then

                datedebutdamo2 = cvdatejjmmaaaa(Trim$(VITALE.cbenef(paramsMiseAJourBeneficiaire.index_beneficiaire).perdamo(indperamo2).Fields(0)))
                datefindamo2 = cvdatejjmmaaaa(Trim$(VITALE.cbenef(paramsMiseAJourBeneficiaire.index_beneficiaire).perdamo(indperamo2).Fields(1)))
                ' Each bound is converted from the card form and then rewritten as the culture's
                ' short date text. coberdamo2 records that at least one valid bound was seen.
                If IsDate(datedebutdamo2) Then
                  coberdamo2 = True
                  debutDePeriodeAMO = cvdatejjmmaaaa(VITALE.cbenef(paramsMiseAJourBeneficiaire.index_beneficiaire).perdamo(indperamo2).Fields(0))
                  datedebutdamo2 = debutDePeriodeAMO.ToShortDateString
                End If

                If IsDate(datefindamo2) Then
                  coberdamo2 = True
                  finDeperiodeAMO = cvdatejjmmaaaa(VITALE.cbenef(paramsMiseAJourBeneficiaire.index_beneficiaire).perdamo(indperamo2).Fields(1))
                  datefindamo2 = finDeperiodeAMO.ToShortDateString
                End If

                ' A missing bound counts as open. Example: reference 15/03/2024 with the period
                ' 20240101 to 20241231 gives day differences of -74 and 291, so the reference lies
                ' inside and the flag is cleared.
                If (DateDiff(DateInterval.Day, dateDeReferenceAMO, debutDePeriodeAMO) <= 0 Or Not IsDate(datedebutdamo2)) AndAlso (DateDiff(DateInterval.Day, dateDeReferenceAMO, finDeperiodeAMO) >= 0 Or Not IsDate(datefindamo2)) Then
                  retourMiseAJourBeneficiaire.referencehorsdroitsAMO = False
                End If

              Else
                retourMiseAJourBeneficiaire.referencehorsdroitsAMO = False
              End If

            Next indperamo2
          End If
        End If

        ' The loop goes through every period without stopping, so the dates returned are those of
        ' the last period holding data, not necessarily the one that matched.
        If coberdamo2 = True Then 'FSD0412
          retourMiseAJourBeneficiaire.dateDebutDroits = datedebutdamo2
          retourMiseAJourBeneficiaire.dateFinDroits = datefindamo2
        End If

      Else
        retourMiseAJourBeneficiaire.referencehorsdroitsAMO = False
      End If

      ' Regime "01" with caisse "999" and centre "9999" marks a demo card.
      If VITALE.assure.Fields(VITALE_CODE_REGIME) = "01" And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "999" And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "9999" Then
        retourMiseAJourBeneficiaire.typeCarteVitale = structures_publiques_cartevitale.typeCarteVitaleEnum.typeCarteVitale_Demo
      End If

      ' Caisse "349" or centre "0349" marks a test card. Because this check comes second, it wins
      ' when both conditions hold.
      If VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "349" Or VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0349" Then
        retourMiseAJourBeneficiaire.typeCarteVitale = structures_publiques_cartevitale.typeCarteVitaleEnum.typeCarteVitale_Test
      End If
    End If

    ancienTypeComplementaire = False
    ' ancienTypeComplementaire receives the estContratCMU_140 result through the ByRef argument.
    infosComplementaire = getContratComplementaireCarte(dateDeReferenceAMO, paramsMiseAJourBeneficiaire.index_beneficiaire, paramsMiseAJourBeneficiaire.AME, ancienTypeComplementaire)
    retourMiseAJourBeneficiaire.infosComplementaire = infosComplementaire
    retourMiseAJourBeneficiaire.estContratCMU_140 = ancienTypeComplementaire

    Return retourMiseAJourBeneficiaire
  End Function

  ''' <summary>
  ''' True for exactly five types: CMU_Caisse, CMU_Complementaire, SortantDeCMU,
  ''' CMU_Complementaire_Autre and CMU_Complementaire_TiersPayantCoordonne. CMU_Non140, the ACS
  ''' types and AME give False.
  ''' </summary>
  Public Function est_contrat_CMU_140(typeComplementaire As structures_publiques_cartevitale.typeComplementaireEnum) As Boolean
    est_contrat_CMU_140 = typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Caisse Or typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire Or typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.SortantDeCMU Or typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire_Autre Or typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire_TiersPayantCoordonne
  End Function

  ''' <summary>
  ''' Only the three ACS letters count. BeneficiaireACS, which getContratComplementaireCarte assigns
  ''' from the AMO service code, gives False.
  ''' </summary>
  Public Function estContratACS(typeComplementaire As structures_publiques_cartevitale.typeComplementaireEnum) As Boolean
    estContratACS = typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.ACS_A Or typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.ACS_B Or typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.ACS_C
  End Function

  ''' <summary>
  ''' Classifies a beneficiary's complementary coverage and fills its contract parameters. It first
  ''' gets the contract number at the AMC date and the CMU status from contratCMU140. With neither
  ''' of these but with complementary data on the card, both are fetched again at the end date of
  ''' the last period, and the coverage is treated as a near state; otherwise voirdroitscomp says
  ''' whether rights are open. Open or near coverage is typed from the contract number, the CMU
  ''' index or the ACS letter; closed coverage is typed only from the CMU index or ACS. AMO service
  ''' "11" and the AME contract override the type at the end.
  ''' </summary>
  Public Function getContratComplementaireCarte(wdref_AMO As Date, index_beneficiaire As Short, en_AME As Boolean, ByRef estContratCMU_140 As Boolean) As structures_publiques_cartevitale.infosComplementaireStr
    Dim indicenumerofse140 As Integer
    Dim dateDeDernierChange As String = ""
    Dim dateDeFinDeValidite As String = ""
    ' The reference starts at the global AMC date and is moved to a period end date on the
    ' near-state path below.
    Dim dateDeReference As Date = date_de_reference_AMC

    Dim infosComplementaire As structures_publiques_cartevitale.infosComplementaireStr = New structures_publiques_cartevitale.infosComplementaireStr()
    Dim definitionParametresInfosComplementaire = New structures_publiques_cartevitale.parametresComplementaireStructure
    Dim nocontratcompcmu As String
    Dim contratcompavecdroits As String
    Dim couvertureAdrEtatProche As Boolean = False
    infosComplementaire.parametres = definitionParametresInfosComplementaire

    nocontratcompcmu = nocontratcomp(index_beneficiaire, dateDeReference, en_AME)
    ' The CMU check uses the AMO date wdref_AMO, while the contract number uses the AMC date. The
    ' ByRef arguments receive the CMU index, the management mode (written straight into Strfse)
    ' and the period dates.
    estContratCMU_140 = contratCMU140(index_beneficiaire, indicenumerofse140, Strfse.facfse.ident.cc.modegestion, dateDeDernierChange, dateDeFinDeValidite, wdref_AMO, "")


    ' "N" is the default, so the near-state path, which skips voirdroitscomp, counts as open only
    ' through couvertureAdrEtatProche.
    contratcompavecdroits = "N"
    If nocontratcompcmu = "" And Not estContratCMU_140 And (VITALE.cbenef(index_beneficiaire).nbdonneescomp > 0 Or VITALE.cbenef(index_beneficiaire).nbpermutuelle > 0) Then
      If VITALE.cbenef(index_beneficiaire).nbpermutuelle > 0 Then
        Dim finDuDernierChange As String
        ' The last mutual period, at index nbpermutuelle, supplies the new reference: an end value
        ' of "202312310000" becomes 31/12/2023. A value that does not convert to a date falls back
        ' to the invoice date datfse.
        finDuDernierChange = VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_FINDROITS)
        If IsDate(cvdatejjmmaaaa(finDuDernierChange)) Then
          dateDeReference = cvdatejjmmaaaa(finDuDernierChange)
        Else
          dateDeReference = Strfse.facfse.ident.datfse
        End If

        nocontratcompcmu = nocontratcomp(index_beneficiaire, dateDeReference, en_AME)
        estContratCMU_140 = contratCMU140(index_beneficiaire, indicenumerofse140, Strfse.facfse.ident.cc.modegestion, dateDeDernierChange, dateDeFinDeValidite, wdref_AMO, "")
        couvertureAdrEtatProche = True
      Else
        ' Does the same recomputation from the last complementary data entry, used only when no
        ' mutual period exists.
        If VITALE.cbenef(index_beneficiaire).nbdonneescomp > 0 Then
          Dim finDuDernierChange As String
          finDuDernierChange = VITALE.cbenef(index_beneficiaire).donneescomp(VITALE.cbenef(index_beneficiaire).nbdonneescomp).Fields(VITALE_COMPL_FINVALID)
          If IsDate(cvdatejjmmaaaa(finDuDernierChange)) Then
            dateDeReference = cvdatejjmmaaaa(finDuDernierChange)
          Else
            dateDeReference = Strfse.facfse.ident.datfse
          End If
          nocontratcompcmu = nocontratcomp(index_beneficiaire, dateDeReference, en_AME)
          estContratCMU_140 = contratCMU140(index_beneficiaire, indicenumerofse140, Strfse.facfse.ident.cc.modegestion, dateDeDernierChange, dateDeFinDeValidite, wdref_AMO, "")
          couvertureAdrEtatProche = True
        End If

      End If
    Else
      ' The AMC date is passed both as the AMO reference and as the optional AMC date, so
      ' voirdroitscomp judges rights at that single date.
      contratcompavecdroits = voirdroitscomp(index_beneficiaire, dateDeReference, en_AME, dateDeReference)
    End If

    If contratcompavecdroits = "O" Or couvertureAdrEtatProche Then
      ' The flag is True only when voirdroitscomp reported open rights, and False on the
      ' near-state path.
      infosComplementaire.possedeDesDroitsComplementairesADateRefAMCb = Not couvertureAdrEtatProche
      Strfse.facfse.ident.mutuelleforcee = False

      ' The checks run in this order: the two fixed CMU contract numbers first, then the CMU
      ' index, then the ACS letter. A CMU contract number without a positive contratCMU140 result
      ' is typed CMU_Non140.
      If nocontratcompcmu = NO_CONTRAT_CMU Then
        If estContratCMU_140 Then
          infosComplementaire.parametres.debutValidite = dateDeDernierChange
          infosComplementaire.parametres.finValidite = dateDeFinDeValidite
          infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Caisse
          cetaitunecmu = True
        Else
          infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Non140
        End If
      ElseIf nocontratcompcmu = NO_CONTRAT_CMU_BIS Then
        If estContratCMU_140 Then
          infosComplementaire.parametres.debutValidite = dateDeDernierChange
          infosComplementaire.parametres.finValidite = dateDeFinDeValidite
          infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire
          cetaitunecmu = True
        Else
          infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Non140
        End If
      ElseIf estContratCMU_140 Then

        infosComplementaire.parametres.debutValidite = dateDeDernierChange
        infosComplementaire.parametres.finValidite = dateDeFinDeValidite

        ' Indexes 10, 11 and 30 mean an outgoing CMU here, as in the closed-rights branch below.
        ' Every other index is typed CMU_Complementaire_Autre.
        If indicenumerofse140 = 10 Or indicenumerofse140 = 11 Or indicenumerofse140 = 30 Then
          cetaitcmusortant = True
          infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.SortantDeCMU

        Else
          infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire_Autre
          cetaitunecmu = True
        End If
      ElseIf estcontratcompACS(index_beneficiaire, en_AME) <> "" Then
        ' estcontratcompACS is called again to pick the letter. A value other than "A", "B" or "C"
        ' leaves the type at the structure default.
        Select Case estcontratcompACS(index_beneficiaire, en_AME)
          Case "A"
            infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.ACS_A
          Case "B"
            infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.ACS_B
          Case "C"
            infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.ACS_C
        End Select

      Else
        infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.Aucune
      End If

      ' Read type 2 takes the first mutual entry when there is one, and otherwise the
      ' complementary data entries. Any other read type only copies the contract number from
      ' nocontratcomp.
      If VITALE_TYPE_LECTURE = 2 Then
        If VITALE.cbenef(index_beneficiaire).nbmutuelle > 0 Then
          contratcarte = Trim$(VITALE.cbenef(index_beneficiaire).mutuelle(1).Fields(VITALE_MUT_IDENT))
          infosComplementaire.parametres.contrat = Trim$(VITALE.cbenef(index_beneficiaire).mutuelle(1).Fields(VITALE_MUT_IDENT))
          routagecarte = "RO"
          infosComplementaire.parametres.routage = "RO"
          infosComplementaire.parametres.indicateurDeTraitement = Trim$(VITALE.cbenef(index_beneficiaire).mutuelle(1).Fields(VITALE_MUT_INDICTRT))

          ' Without mutual periods, the validity runs from 01/01/2000 to the AMO reference date.
          ' VB6.Format reads "mm" between day and year as the month.
          If VITALE.cbenef(index_beneficiaire).nbpermutuelle = 0 Then
            infosComplementaire.parametres.debutValidite = "01/01/2000"
            infosComplementaire.parametres.finValidite = VB6.Format(date_de_reference_AMO, "dd/mm/yyyy")
          Else
            ' windcomp, a module-wide index, selects the period valid at the reference date. Only
            ' indexes below the collection's Count are read; otherwise the validity is left blank.
            windcomp = inddroitscomp140(index_beneficiaire, dateDeReference)
            If windcomp < VITALE.cbenef(index_beneficiaire).perdmut.Count Then
              If VITALE.cbenef(index_beneficiaire).perdmut(windcomp).Fields Is Nothing Then
                infosComplementaire.parametres.debutValidite = ""
                infosComplementaire.parametres.finValidite = ""
              Else
                Dim debutDuDernierChange As String
                debutDuDernierChange = VITALE.cbenef(index_beneficiaire).perdmut(windcomp).Fields(VITALE_MUT_DEBUTDROITS)

                ' A value that already reads as a date is kept as is. Otherwise cvdatejjmmaaaa
                ' reorders a card value such as "202401010000" into "01/01/2024".
                If IsDate(debutDuDernierChange) Then
                  infosComplementaire.parametres.debutValidite = debutDuDernierChange
                Else
                  infosComplementaire.parametres.debutValidite = cvdatejjmmaaaa(debutDuDernierChange)
                End If


                Dim finDuDernierChange As String
                finDuDernierChange = VITALE.cbenef(index_beneficiaire).perdmut(windcomp).Fields(VITALE_MUT_FINDROITS)

                If IsDate(finDuDernierChange) Then
                  infosComplementaire.parametres.finValidite = finDuDernierChange
                Else
                  infosComplementaire.parametres.finValidite = cvdatejjmmaaaa(finDuDernierChange)
                End If

              End If
            Else
              infosComplementaire.parametres.debutValidite = ""
              infosComplementaire.parametres.finValidite = ""
            End If
          End If

          infosComplementaire.parametres.codeSTS = Trim$(VITALE.cbenef(index_beneficiaire).mutuelle(1).Fields(VITALE_MUT_AIGUILLAGESTS))
          infosComplementaire.parametres.numeroAMC = Trim$(VITALE.cbenef(index_beneficiaire).mutuelle(1).Fields(VITALE_MUT_SERVICESSTS))

        Else

          If VITALE.cbenef(index_beneficiaire).nbdonneescomp > 0 Then

            ' The same index lookup selects the complementary data entry whose fields are copied.
            ' An entry without fields leaves the parameters untouched.
            windcomp = inddroitscomp140(index_beneficiaire, dateDeReference)

            If Not VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields Is Nothing Then
              contratcarte = Trim$(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPB2))
              routagecarte = Trim$(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_ROUTAGE))

              infosComplementaire.parametres.contrat = Trim$(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_COMPB2))
              infosComplementaire.parametres.routage = Trim$(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_ROUTAGE))
              infosComplementaire.parametres.noAdherent = Trim$(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_ADHERENT))
              infosComplementaire.parametres.domaine = Trim$(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_DOMAINE))
              infosComplementaire.parametres.indicateurDeTraitement = Trim$(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_INDICTRT))
              infosComplementaire.parametres.hote = Trim$(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_IDENTHOTE))
              infosComplementaire.parametres.debutValidite = affichedatesv(Trim$(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_DEBUTVALID)))
              infosComplementaire.parametres.finValidite = affichedatesv(Trim$(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_FINVALID)))
              infosComplementaire.parametres.codeSTS = Trim$(VITALE.cbenef(index_beneficiaire).donneescomp(windcomp).Fields(VITALE_COMPL_AIGUILLAGESTS))
            End If
          Else
            ' Without any complementary data, only the routing "RO" is recorded.
            routagecarte = "RO"
            infosComplementaire.parametres.routage = "RO"
          End If
        End If
      Else
        ' nocontratcomp is called twice with the same arguments, once for the shared contratcarte
        ' and once for the returned parameters.
        contratcarte = nocontratcomp(index_beneficiaire, dateDeReference, en_AME)
        infosComplementaire.parametres.contrat = nocontratcomp(index_beneficiaire, dateDeReference, en_AME)
      End If


    Else


      ' Without open rights, the CMU index decides the fixed contract. 1 gives NO_CONTRAT_CMU; 2,
      ' 3 and 23 give NO_CONTRAT_CMU_BIS; 31 gives "         M" with routing "RO"; 10, 11 and 30
      ' give an outgoing CMU with an empty contract. Any other index only copies the validity
      ' dates and leaves the type at its default. Read type 1 gets routing "RO" beforehand in
      ' every case.
      If estContratCMU_140 Then
        infosComplementaire.parametres.debutValidite = dateDeDernierChange
        infosComplementaire.parametres.finValidite = dateDeFinDeValidite
        If VITALE_TYPE_LECTURE = 1 Then
          infosComplementaire.parametres.routage = "RO"
        End If
        Select Case indicenumerofse140
          '<-- contrat CMU Caisse'
          Case 1
            cetaitunecmu = True
            infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Caisse
            Strfse.facfse.ident.mutuelleforcee = False
            contratcarte = NO_CONTRAT_CMU
            infosComplementaire.parametres.contrat = contratcarte

            '<-- contrat CMU complémentaire ou autre (diffrent caisse = ?)'
          Case 2, 3, 23
            cetaitunecmu = True
            infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire
            contratcarte = NO_CONTRAT_CMU_BIS
            infosComplementaire.parametres.contrat = contratcarte
            Strfse.facfse.ident.mutuelleforcee = False

          Case 31
            cetaitunecmu = True
            infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire_TiersPayantCoordonne
            Strfse.facfse.ident.mutuelleforcee = False
            contratcarte = "         M"
            infosComplementaire.parametres.contrat = contratcarte
            infosComplementaire.parametres.routage = "RO"
          Case 10, 11, 30
            cetaitcmusortant = True
            infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.SortantDeCMU
            Strfse.facfse.ident.mutuelleforcee = False
            contratcarte = ""
        End Select

      ElseIf estcontratcompACS(index_beneficiaire, en_AME) <> "" Then

        Dim typeACS As String = estcontratcompACS(index_beneficiaire, en_AME)

        ' With optionTPACS 0, the validity comes from the beneficiary's AMO service dates and the
        ' fixed ACS contract for the letter is set. With any other value, only the type is
        ' recorded.
        If optionTPACS = 0 Then
          infosComplementaire.parametres.debutValidite = cvdatejjmmaaaa(VITALE.benef(index_beneficiaire).Fields(VITALE_DEBUT_SERVICE_AMO))
          infosComplementaire.parametres.finValidite = cvdatejjmmaaaa(VITALE.benef(index_beneficiaire).Fields(VITALE_FIN_SERVICE_AMO))
          Strfse.facfse.ident.mutuelleforcee = False
        End If

        Select Case typeACS
          Case "A"
            infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.ACS_A
            If optionTPACS = 0 Then
              contratcarte = NO_CONTRAT_ACS_A
              infosComplementaire.parametres.contrat = contratcarte
            End If
          Case "B"
            infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.ACS_B
            If optionTPACS = 0 Then
              contratcarte = NO_CONTRAT_ACS_B
              infosComplementaire.parametres.contrat = contratcarte
            End If
          Case "C"
            infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.ACS_C
            If optionTPACS = 0 Then
              contratcarte = NO_CONTRAT_ACS_C
              infosComplementaire.parametres.contrat = contratcarte
            End If
        End Select
        ' In this branch a contract is set only when optionTPACS is 0, and it then comes with STS
        ' code "U" and routing "RO".
        If Len(infosComplementaire.parametres.contrat) > 0 Then
          infosComplementaire.parametres.codeSTS = "U"
          infosComplementaire.parametres.routage = "RO"
        End If
      Else
        infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.Aucune
      End If
    End If

    ' These two overrides come last, so AMO service code "11" beats any type found above, and the
    ' AME contract number beats even that.
    If VITALE.benef(index_beneficiaire).Fields(VITALE_SERVICE_AMO) = "11" Then
      infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.BeneficiaireACS
    End If

    If nocontratcompcmu = NO_CONTRAT_AME Then
      infosComplementaire.typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.AME
    End If

    infosComplementaire.parametres.tagDonneesFiches = False

    Return infosComplementaire
  End Function

  ''' <summary>
  ''' Switches the beneficiary at currentAdrBeneficiaire and the insured record between the ADR
  ''' copies and the copies taken from the card. For ADR situation codes "12", "13" and "14", the
  ''' ADR mutual flag follows useADR; other codes leave it unchanged.
  ''' </summary>
  Public Sub miseAJourGeneraleAvecAdr(useADR As Boolean)

    If ADR_infos IsNot Nothing Then
      If ADR_infos.codeSituationParticuliere = "12" Or ADR_infos.codeSituationParticuliere = "13" Or ADR_infos.codeSituationParticuliere = "14" Then
        Strfse.facfse.ident.avecAdrMutuelle = useADR
      End If
    End If

    If useADR Then
      VITALE.benef(currentAdrBeneficiaire) = ADR_beneficiaire
      VITALE.assure = ADR_assure
    Else
      VITALE.benef(currentAdrBeneficiaire) = ADR_VITALE_beneficiaire
      VITALE.assure = ADR_VITALE_assure
    End If

  End Sub

  ''' <summary>
  ''' Swaps the family AMO data and the beneficiary's AMO periods. It then recomputes
  ''' presencegroupe105 from the period count, so the group check in
  ''' miseAJourEcranPourBeneficiaireVitale follows the chosen source.
  ''' </summary>
  Public Sub miseAJourPeriodesAMO(useADR As Boolean)
    If useADR Then
      VITALE.amofamille = ADR_amoFamille
      VITALE.cbenef(currentAdrBeneficiaire).nbperdamo = ADR_nbPerAmo
      VITALE.cbenef(currentAdrBeneficiaire).perdamo = ADR_perdAmo
    Else
      VITALE.amofamille = ADR_VITALE_amoFamille
      VITALE.cbenef(currentAdrBeneficiaire).nbperdamo = ADR_VITALE_nbPerAmo
      VITALE.cbenef(currentAdrBeneficiaire).perdamo = ADR_VITALE_perdAmo
    End If

    If VITALE.cbenef(currentAdrBeneficiaire).nbperdamo > 0 Then
      VITALE.cbenef(currentAdrBeneficiaire).presencegroupe105 = True
    Else
      VITALE.cbenef(currentAdrBeneficiaire).presencegroupe105 = False
    End If
  End Sub

  ''' <summary>
  ''' getOrganismesAt reads whichever accident record this sub leaves in place.
  ''' </summary>
  Public Sub miseAJourAT(useADR As Boolean)
    If useADR Then
      VITALE.accidenttravail = ADR_accidentTravail
    Else
      VITALE.accidenttravail = ADR_VITALE_accidentTravail
    End If
  End Sub


  ''' <summary>
  ''' Swaps mutual entries, mutual periods and the rufcomp data. In both branches, the mutual entry
  ''' count is taken from the period count. On the ADR side, the ADR mutual flag and the
  ''' justification piece are set only when ADR has periods or an ACS contract applies. The card
  ''' side always clears the flag and restores the card's justification piece.
  ''' </summary>
  Public Sub miseAJourComplementaireSante(useADR As Boolean)
    If useADR Then
      VITALE.cbenef(currentAdrBeneficiaire).nbmutuelle = ADR_infosComplementaires.nbPerMutuelle

      VITALE.cbenef(currentAdrBeneficiaire).mutuelle = ADR_infosComplementaires.mutuelles
      VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle = ADR_infosComplementaires.nbPerMutuelle
      VITALE.cbenef(currentAdrBeneficiaire).perdmut = ADR_infosComplementaires.permuts
      VITALE.cbenef(currentAdrBeneficiaire).nbrufcomp = ADR_nbrufcomp
      VITALE.cbenef(currentAdrBeneficiaire).rufcomp = ADR_rufcomp

      If ADR_infosComplementaires.nbPerMutuelle > 0 Or estcontratcompACS(currentAdrBeneficiaire, Strfse.facfse.ident.en_AME) <> "" Then
        Strfse.facfse.ident.avecAdrMutuelle = True
        Strfse.facfse.ident.cc.piecejustif = ADR_infosComplementaires.PieceJustificative
      End If

    Else
      VITALE.cbenef(currentAdrBeneficiaire).nbmutuelle = ADR_VITALE_nbPerMutuelle

      VITALE.cbenef(currentAdrBeneficiaire).mutuelle = ADR_VITALE_mutuelles
      VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle = ADR_VITALE_nbPerMutuelle
      VITALE.cbenef(currentAdrBeneficiaire).perdmut = ADR_VITALE_permuts
      VITALE.cbenef(currentAdrBeneficiaire).nbrufcomp = ADR_VITALE_nbrufcomp
      VITALE.cbenef(currentAdrBeneficiaire).rufcomp = ADR_VITALE_rufcomp
      Strfse.facfse.ident.avecAdrMutuelle = False
      Strfse.facfse.ident.cc.piecejustif = ADR_VITALE_pieceJustifAMC

    End If
  End Sub

  ''' <summary>
  ''' Swaps the coverage code periods the same way as the other miseAJour subs.
  ''' </summary>
  Public Sub miseAJourCodeCouverture(useADR As Boolean)
    If useADR Then
      VITALE.cbenef(currentAdrBeneficiaire).nbpercc = ADR_nbPerCc
      VITALE.cbenef(currentAdrBeneficiaire).percc = ADR_percc

    Else
      VITALE.cbenef(currentAdrBeneficiaire).nbpercc = ADR_VITALE_nbPerCc
      VITALE.cbenef(currentAdrBeneficiaire).percc = ADR_VITALE_percc
    End If

  End Sub

  ''' <summary>
  ''' Compares the first seven characters, and characters 11 to 13, with fixed values. A shorter
  ''' string yields shorter substrings and so gives False.
  ''' </summary>
  Public Function estNirFictif(nir As String) As Boolean
    estNirFictif = Mid$(nir, 1, 7) = "2555555" And Mid$(nir, 11, 3) = "042"
  End Function

  Public Sub positionnement_tiers_payant(paramsTiersPayant As structures_publiques_generalesVB.parametresPositionnementTiersPayant, ByRef tpAMO As Boolean, ByRef tpAMC As Boolean, ByRef DRE As Boolean)
    moduleValidationParametres.positionnement_tiers_payant(paramsTiersPayant, tpAMO, tpAMC, DRE)
  End Sub

  ''' <summary>
  ''' Changes the family AMO service only when that group has fields. The double negation keeps the
  ''' truth value: with a Boolean result, the sub proceeds exactly when verifierDonneesCodeService
  ''' returns True.
  ''' </summary>
  Public Sub ForcageServicesAMOFamille(codeService As Integer, dateDebut As Date, dateFin As Date)
    If VITALE.amofamille.FieldsCount > 0 Then
      If Not CBool(Not vbcartevitale.verifierDonneesCodeService(codeService, dateDebut, dateFin)) Then
        ' Each comparison reads as (a = b) = False, so the three fields are overwritten when any
        ' of the code, the start or the end differs from what is stored. One forcing is then
        ' counted, not three.
        If VB6.Format(codeService, "00") = VITALE.amofamille.Fields(0) = False Or dateDebut.ToString("yyyyMMdd0000") = VITALE.amofamille.Fields(1) = False Or dateFin.ToString("yyyyMMdd0000") = VITALE.amofamille.Fields(2) = False Then
          ' Dates are stored as yyyyMMdd followed by four zeros, so 15/03/2024 becomes
          ' "202403150000", and code 5 becomes "05". The zeros are copied literally because "0" is
          ' not a date format specifier.
          VITALE.amofamille.Fields(0) = VB6.Format(codeService, "00")
          VITALE.amofamille.Fields(1) = dateDebut.ToString("yyyyMMdd0000")
          VITALE.amofamille.Fields(2) = dateFin.ToString("yyyyMMdd0000")
          vbcartevitale.ajouteforcageAMO("S")
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Uses the same validation as the family version. Here, though, the three fields are written and
  ''' a forcing is counted every time validation passes, even when nothing changes.
  ''' </summary>
  Public Sub ForcageServicesAMOBeneficiaire(index_beneficiaire As Short, codeService As Integer, dateDebut As Date, dateFin As Date)
    If Not CBool(Not vbcartevitale.verifierDonneesCodeService(codeService, dateDebut, dateFin)) Then

      VITALE.benef(index_beneficiaire).Fields(VITALE_SERVICE_AMO) = VB6.Format(codeService, "00")
      VITALE.benef(index_beneficiaire).Fields(VITALE_DEBUT_SERVICE_AMO) = dateDebut.ToString("yyyyMMdd0000")
      VITALE.benef(index_beneficiaire).Fields(VITALE_FIN_SERVICE_AMO) = dateFin.ToString("yyyyMMdd0000")

      vbcartevitale.ajouteforcageAMO("S")

    End If
  End Sub

  Public Sub mettreAJourAvecAdr(useADR As Boolean)
    vbcartevitale.mettreAJourAvecAdr(useADR)
  End Sub

  Public Function onestenfindematernite(benef As Integer, refDate As Date) As Boolean
    onestenfindematernite = vbcartevitale.onestenfindematernite(benef, refDate)
  End Function

  ''' <summary>
  ''' Switches the invoice to AME. It refuses when CMU is already set, and asks for confirmation
  ''' unless ADR_AME_CHECKING is set. It then looks up the AME contract in mutuelles4, among rows
  ''' with a null presta. On success, widentct takes the row's numero, STS is disabled, the
  ''' complementary fields receive fixed values and forcernonrembourse runs.
  ''' </summary>
  Public Function selectionne_AME() As Boolean

    If Strfse.facfse.ident.topcmu Then
      MsgBox("Patient entrant déjà dans le cadre CMU : vous devez choisir soit CMU soit AME !")
      Return False
    End If

    If Not ADR_AME_CHECKING Then
      If MsgBox("Confirmez-vous que le patient entre dans le cadre de l'aide médicale d'état de base ?" & Chr(13) & Chr(10) & "ATTENTION !!" & Chr(13) & Chr(10) & "Pour les bénéficiaires de la seule AME complémentaire, indiquez simplement Tiers Payant complémentaire avec contrat 75500017", MsgBoxStyle.YesNo, "Gestion AME") = vbNo Then
        Return False
      End If
    End If


    Dim num_contrat_AME As String, rech_mut As Object
    num_contrat_AME = NO_CONTRAT_AME


    sqlstr = "select * from mutuelles4 where numcontrat=" & "'" & num_contrat_AME & "'" & " and presta is null"

    ' rech_mut is declared Object, so its Fields and Close members are bound at run time.
    rech_mut = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

    If rech_mut.EOF And rech_mut.BOF Then
      rech_mut.Close()
      MsgBox("AME : " & "Le numéro de contrat AME n'est pas connu : " & num_contrat_AME)
      Return False
    Else

      widentct = rech_mut.fields("numero").value
      rech_mut.Close()
      utilisationSTS = False

      Strfse.facfse.ident.cc.contrat = num_contrat_AME
      Strfse.facfse.ident.cc.aiguillage = " "
      Strfse.facfse.ident.cc.contratEDI = ""
      Strfse.facfse.ident.cc.domaine = ""
      Strfse.facfse.ident.cc.hote = ""
      Strfse.facfse.ident.cc.indictrt = "01"
      Strfse.facfse.ident.cc.noadherent = ""
      Strfse.facfse.ident.cc.Routage = ""
      Strfse.facfse.ident.cc.service = ""
      Strfse.facfse.ident.cc.typeservice = ""
      Strfse.facfse.ident.cc.piecejustif = "2"
      Strfse.facfse.ident.cc.identifiantassureAMC = ""
      Strfse.facfse.ident.cc.modegestion = 1
      Strfse.facfse.ident.cc.typecontrat = "00"
      Strfse.facfse.ident.cc.desactivationSTS = False
      enrmut.nocontrat = NO_CONTRAT_AME
      forcernonrembourse()
      Return True

    End If

  End Function

  ''' <summary>
  ''' Re-checks the complementary organisation when contratCMU140 finds a CMU contract and the
  ''' entered contract or routing differs from what the card gave. Only when the first recherche_OC
  ''' search fails does it retry without routing. It then reads the matching mutuelles4 row to
  ''' adjust routing, processing indicator, host and domain, and, when the contract was modified,
  ''' the STS switch.
  ''' </summary>
  Public Sub verification_contrat_complementaire(index_beneficiaire As Integer, ByRef parametresComplementaire As structures_publiques_cartevitale.parametresComplementaireStructure)
    Dim dateDeReference As String
    Dim dateDeDernierChange As String = ""
    Dim datedefincompc As String = ""
    Dim routagecarteSetCpgEnCours As String = ""
    Dim indicenumerofse140 As Short = 0
    Dim deuxiemepassage As Boolean
    Dim recmut As DAO.Recordset
    Dim nocontratcompcmu As String
    Dim nocontratcompCaisseCmu As String
    Dim windcodeaiguillagests As Short

    ' dateDeReference is a String here, so the date written back by rech_date_AMO, or the fallback
    ' global, is stored as text. The flag passed is False.
    If rech_date_AMO(date_de_reference_AMO, Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, typps, situcps(situec).Fields(13), False, date_de_reference_AMO, dateDeReference, VITALE.assure.Fields(VITALE_CODE_REGIME)) <> 1 Then
      dateDeReference = date_de_reference_AMO
    End If

    ' The two string variables passed in the date slots of contratCMU140 receive its start and end
    ' dates.
    If contratCMU140(index_beneficiaire, indicenumerofse140, Strfse.facfse.ident.cc.modegestion, nocontratcompcmu, nocontratcompCaisseCmu, dateDeReference, "") Then
      If Not (parametresComplementaire.contrat = ssvfse.contratcarte And parametresComplementaire.routage = ssvfse.routagecarte) Then
        If Not recherche_OC(index_beneficiaire, dateDeReference, RTrim(parametresComplementaire.contrat), VITALE.assure.Fields(VITALE_CODE_REGIME), VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, dateDeDernierChange, datedefincompc, routagecarteSetCpgEnCours, widentct, indicenumerofse140) Then
          If Not deuxiemepassage Then
            widentct = 0
            ' A second search without routing runs only when routing was given. If it also fails
            ' and the routing was "RO", widentct is forced to 0 so that no row is read.
            If parametresComplementaire.routage <> "" Then
              'Au cas ou l'information de routage serait absente du cartouche vitale on recherche sans routage
              If Not recherche_OC(index_beneficiaire, dateDeReference, RTrim(parametresComplementaire.contrat), VITALE.assure.Fields(VITALE_CODE_REGIME), VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "", dateDeDernierChange, datedefincompc, routagecarteSetCpgEnCours, widentct, indicenumerofse140) Then
                'La recherche n'a pas abouti, on est sur un RO pur 
                If parametresComplementaire.routage = "RO" Then
                  widentct = 0
                End If
              End If
            End If
          End If
          ' At this point widentct holds what the retry left, or 0.
          If widentct <> 0 Then
            sqlstr = "select * from mutuelles4 where numero=" & Trim$(Str(widentct))
            recmut = bdd.OpenRecordset(sqlstr)
            If Not (recmut.EOF = True And recmut.BOF = True) Then

              'FSD0412'
              If (videsinull(recmut.Fields("attestationpapier")) = "1" And videsinull(recmut.Fields("Routage")) <> "") Then

                ' A row flagged "1" for attestationpapier that has a routing of its own imposes
                ' that routing on the parameters.
                parametresComplementaire.routage = videsinull(recmut.Fields("Routage"))
              End If

              ' Outside "RO", an indicator other than empty, "00" or "01" is kept. Otherwise, when
              ' the row is flagged "0" for attestationpapier and tagDonneesFiches is False, the
              ' indicator becomes "00".
              If parametresComplementaire.routage <> "RO" Then

                'FSD0512/ BEGIN
                If parametresComplementaire.indicateurDeTraitement <> "" And parametresComplementaire.indicateurDeTraitement <> "00" And parametresComplementaire.indicateurDeTraitement <> "01" Then
                  parametresComplementaire.indicateurDeTraitement = parametresComplementaire.indicateurDeTraitement
                ElseIf videsinull(recmut.Fields("attestationpapier")) = "0" Then
                  If Not parametresComplementaire.tagDonneesFiches Then
                    parametresComplementaire.indicateurDeTraitement = "00"
                  End If
                End If
                'FSD0512/ END
              End If

              ' traitehote runs before traitedomaine, and its result is already in the parameters
              ' when traitedomaine receives them.
              parametresComplementaire.hote = traitehote(recmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)
              parametresComplementaire.domaine = traitedomaine(recmut, parametresComplementaire.routage, parametresComplementaire.hote, parametresComplementaire.domaine, parametresComplementaire.attestationPresentee)

              ' The STS switch is recomputed only when cbvcontratmodifie is set. It passes the
              ' first complementary data entry's STS code when the card has one, and an empty
              ' string otherwise.
              If cbvcontratmodifie Then
                If VITALE.cbenef(index_beneficiaire).nbdonneescomp > 0 Then
                  windcodeaiguillagests = traiteaiguillagests(1, False, parametresComplementaire.attestationPresentee, widentct, VITALE.cbenef(index_beneficiaire).donneescomp(1).Fields(VITALE_COMPL_AIGUILLAGESTS), parametresComplementaire.codeSTS, videsinull(recmut.Fields("aiguillageSTS")), zerosinull(recmut.Fields("attestationpapier")), parametresComplementaire.codeSTS, recmut)
                Else
                  windcodeaiguillagests = traiteaiguillagests(1, False, parametresComplementaire.attestationPresentee, widentct, "", parametresComplementaire.codeSTS, videsinull(recmut.Fields("aiguillageSTS")), zerosinull(recmut.Fields("attestationpapier")), parametresComplementaire.codeSTS, recmut)
                End If
              End If
            End If
            recmut.Close()
            recmut = Nothing
          End If
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Completes the complementary parameters from the mutuelles4 row for the entered contract,
  ''' unless the entry is to be kept as is. For rows with attestationpapier 1, an empty domain,
  ''' routing, host or STS code is filled from the row, and a domain equal to the default domain is
  ''' replaced too. Whatever happens, the contract is finally set to wcontratcompm.
  ''' </summary>
  Public Sub verification_contrat_complementaire_chargement(conserversaisie As Boolean, acteEnSerie As Boolean, ByRef parametresComplementaire As structures_publiques_cartevitale.parametresComplementaireStructure)

    Dim indicenumerofse140 As Short = 0
    Dim recmut As DAO.Recordset


    Dim dateDeDernierChange As String = ""
    Dim dateDeFinDeValidite As String = ""
    Dim routagecarteSetCpgEnCours As String = ""

    Dim widcode As Integer = 0

    Dim date_amo As Date

    ' Applies the same AMO date rule as getDateDeReferenceAMO.
    If rech_date_AMO(date_de_reference_AMO, Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, typps, situcps(situec).Fields(13), Not acteEnSerie, date_de_reference_AMO, date_amo, VITALE.assure.Fields(VITALE_CODE_REGIME)) <> 1 Then
      date_amo = date_de_reference_AMO
    End If

    If Not conserversaisie Then
      If parametresComplementaire.contrat <> "" Then
        ' The search uses the current beneficiary benec rather than a parameter. widcode sits
        ' where other callers pass widentct, and its value picks the row read below.
        If recherche_OC(benec, date_amo, RTrim(parametresComplementaire.contrat), VITALE.assure.Fields(VITALE_CODE_REGIME), VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), parametresComplementaire.routage, dateDeDernierChange, dateDeFinDeValidite, routagecarteSetCpgEnCours, widcode, indicenumerofse140) Then
          sqlstr = "select * from mutuelles4 where numero=" & Trim$(Str(widcode))
          recmut = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
          If Not (recmut.EOF = True And recmut.BOF = True) Then
            If Not IsDBNull(recmut.Fields("attestationpapier").Value) Then
              If recmut.Fields("attestationpapier").Value = 1 Then
                If videsinull(recmut.Fields("domaine")) <> "" Then
                  ' The entered domain is trimmed but not upper-cased before it is compared with
                  ' the upper-cased default.
                  If parametresComplementaire.domaine = "" Or Trim$(parametresComplementaire.domaine) = Trim(UCase$(domainedefaut)) Then
                    parametresComplementaire.domaine = Trim$(UCase(recmut.Fields("domaine").Value))
                  End If
                End If
                If videsinull(recmut.Fields("Routage")) <> "" Then
                  If parametresComplementaire.routage = "" Then
                    parametresComplementaire.routage = Trim$(UCase(recmut.Fields("Routage").Value))
                  End If
                End If
                If videsinull(recmut.Fields("hote")) <> "" Then
                  If parametresComplementaire.hote = "" Then
                    parametresComplementaire.hote = Trim$(UCase(recmut.Fields("hote").Value))
                  End If
                End If
                If videsinull(recmut.Fields("aiguillageSTS")) <> "" Then
                  If parametresComplementaire.codeSTS = "" Then
                    parametresComplementaire.codeSTS = Trim$(UCase(recmut.Fields("aiguillageSTS").Value))
                  End If
                End If
              End If
            End If


          End If
          recmut.Close()
          recmut = Nothing
        End If
      End If
    End If

    ' This runs on every path, including when conserversaisie is True or the search failed.
    parametresComplementaire.contrat = wcontratcompm

  End Sub


  ''' <summary>
  ''' Returns a label for the complementary rights at the AMC date and sets enrmut.nocontrat to
  ''' match. For benec 0, the label is empty and the contract is cleared. "O" takes the contract at
  ''' that date, or the forced CMU contract. "N" keeps a forced mutual, or uses CMU or the top
  ''' mutualist mode. "S" takes the contract from one year earlier. Any other answer is undetermined
  ''' and clears the contract only when neither mode applies and no mutual is forced.
  ''' </summary>
  Public Function rechargeContratComplementaire(ByVal en_AME As Boolean, ByVal enTopM As Boolean, ByVal enCMU As Boolean) As String
    '.........................................................................
    'Pour les ouvertures de droits vitale,
    'recherche des droits complementaires a la date amc
    '.........................................................................
    Dim contratAMC As String
    contratAMC = ""
    If benec > 0 Then
      Dim droitComplementaire As String
      ' The optional AMC date is left out, so voirdroitscomp uses date_de_reference_AMC for it as
      ' well.
      droitComplementaire = voirdroitscomp(benec, date_de_reference_AMC, en_AME)
      Select Case droitComplementaire
        Case "O"
          '.........................................................................
          'droits complementaires ouverts
          '.........................................................................
          If Not enCMU Then
            contratAMC = "DROITS OUVERTS"
            enrmut.nocontrat = nocontratcomp(benec, date_de_reference_AMC, en_AME)
          Else
            contratAMC = "CMU"
            enrmut.nocontrat = contrat_cmu_forcee
          End If

          ' liremutuelle is then called with enrmut carrying the contract just set.
          Call liremutuelle(enrmut)
        Case "N"
          '.........................................................................
          'pas de droits complementaires,
          'en fonction du contexte (top mutualiste ou CMU)
          '.........................................................................
          If Not enTopM Then
            If Not enCMU Then
              ' A forced mutual keeps its contract, and the label then stays empty.
              If Not Strfse.facfse.ident.mutuelleforcee Then
                contratAMC = "DROITS NON OUVERTS"
                enrmut.nocontrat = ""
              End If
            Else
              contratAMC = "CMU"
              enrmut.nocontrat = contrat_cmu_forcee
            End If
          Else
            contratAMC = "TOP MUTUALISTE"
            ' The top mutualist path calls liremutuelle with the contract already held in enrmut.
            Call liremutuelle(enrmut)
          End If
        Case "S"
          '.........................................................................
          'droits a la date de fin de garantie
          '.........................................................................
          If Not enCMU Then
            contratAMC = "DROITS OUVERTS"
            ' Example: with an AMC date of 15/03/2024, the contract is looked up at 15/03/2023.
            enrmut.nocontrat = nocontratcomp(benec, DateAdd(DateInterval.Year, -1, date_de_reference_AMC), en_AME)
          Else
            contratAMC = "SORTANT CMU"
            enrmut.nocontrat = contrat_cmu_forcee
          End If
          Call liremutuelle(enrmut)
        Case Else
          contratAMC = "DROITS INDETERMINES"
          If Not enTopM And Not enCMU Then
            If Not Strfse.facfse.ident.mutuelleforcee Then
              enrmut.nocontrat = ""
            End If
          End If
      End Select
    Else
      enrmut.nocontrat = ""
    End If
    Return contratAMC
  End Function

  ''' <summary>
  ''' Sets the complementary parameters for the CMU type recorded by setTypeCMU_ACS, so that call
  ''' has to come first. Every field is cleared first, with indicator "01". CMU caisse gets a fixed
  ''' contract with STS "U", routing "RO" and indicator "62". The referenced type gets one of two
  ''' fixed contracts, depending on cmuenvoidirect. Outgoing CMU gets a fixed contract and contract
  ''' type "01". Any other choice, including the coordinated third party, takes nocmuautre.
  ''' </summary>
  Public Sub forcerCMU(ByRef parametresComplementaire As structures_publiques_cartevitale.parametresComplementaireStructure)

    '.................................................
    'Validation du choix CMU
    '.................................................
    If choixcmusortant = False Then
      ' For an outgoing CMU, this sub sets neither cbvforcagecmu nor topcmu; every other choice
      ' sets both.
      cbvforcagecmu = True
    End If

    parametresComplementaire.contrat = ""
    parametresComplementaire.noAdherent = ""
    parametresComplementaire.routage = ""
    parametresComplementaire.domaine = ""
    parametresComplementaire.indicateurDeTraitement = "01"
    parametresComplementaire.hote = ""

    If choixcmucaisse Then
      parametresComplementaire.contrat = "99999997"

      If choixcmucaisse Then
        parametresComplementaire.codeSTS = "U"
        parametresComplementaire.routage = "RO"
        parametresComplementaire.indicateurDeTraitement = "62" ' FSD0712'
      Else
        parametresComplementaire.codeSTS = ""
      End If
    Else

      If choixcmureferencee Then
        'Gestion du CMU complémentaire Autre'
        parametresComplementaire.codeSTS = ""

        If cmuenvoidirect Then
          parametresComplementaire.contrat = "       R"
          parametresComplementaire.routage = "RO"
        Else
          parametresComplementaire.contrat = "88888888"
          parametresComplementaire.routage = "RO"
        End If
      Else
        If choixcmusortant Then
          parametresComplementaire.contrat = "55555551"
          Strfse.facfse.ident.cc.typecontrat = "01"
          parametresComplementaire.routage = "RO"
        Else
          parametresComplementaire.contrat = nocmuautre
        End If
      End If
    End If

    If choixcmusortant = False Then
      Strfse.facfse.ident.topcmu = True
    End If

    ' The domain always ends as the trimmed, upper-cased default, whatever branch ran.
    parametresComplementaire.domaine = Trim$(UCase$(domainedefaut))
  End Sub

  ''' <summary>
  ''' When vbcartevitale.setCMU returns False and acsTopM is True after that call, the STS data is
  ''' reset.
  ''' </summary>
  Public Function setCMU(enCMU As Boolean, ByRef acsTopM As Boolean) As Boolean
    setCMU = vbcartevitale.setCMU(enCMU, acsTopM)
    If setCMU = False And acsTopM = True Then
      initSTSfds()
    End If
  End Function

  ''' <summary>
  ''' Records the CMU or ACS choice that forcerCMU and getTypeCMU read later. All flags are cleared
  ''' first, then at most one CMU flag is set. Plain CMU_Complementaire sets none, so getTypeCMU
  ''' returns Aucune for it. topcmu becomes True for every type except SortantDeCMU, including
  ''' Aucune and the ACS types.
  ''' </summary>
  Public Sub setTypeCMU_ACS(typeComplementaire As structures_publiques_cartevitale.typeComplementaireEnum, acsTopM As Boolean, envoiDirect As Boolean)
    choixACS = False
    choixcmucaisse = False
    choixcmureferencee = False
    choixcmuautre = False
    choixcmusortant = False

    cmuenvoidirect = envoiDirect

    If estContratACS(typeComplementaire) Then
      choixACS = True
    Else
      choixACS = False
    End If

    If typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Caisse Then
      choixcmucaisse = True
    ElseIf typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire_Autre Then
      choixcmureferencee = True
    ElseIf typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire_TiersPayantCoordonne Then
      choixcmuautre = True
    ElseIf typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.SortantDeCMU Then
      choixcmusortant = True
    End If

    If typeComplementaire = structures_publiques_cartevitale.typeComplementaireEnum.SortantDeCMU Then
      Strfse.facfse.ident.topcmu = False
    Else
      Strfse.facfse.ident.topcmu = True
    End If

  End Sub

  ''' <summary>
  ''' Reads the flags in a fixed order, so it gives back the type setTypeCMU_ACS recorded for the
  ''' four CMU types that set a flag.
  ''' </summary>
  Public Function getTypeCMU() As structures_publiques_cartevitale.typeComplementaireEnum
    If choixcmucaisse Then
      getTypeCMU = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Caisse
    ElseIf choixcmureferencee Then
      getTypeCMU = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire_Autre
    ElseIf choixcmuautre Then
      getTypeCMU = structures_publiques_cartevitale.typeComplementaireEnum.CMU_Complementaire_TiersPayantCoordonne
    ElseIf choixcmusortant Then
      getTypeCMU = structures_publiques_cartevitale.typeComplementaireEnum.SortantDeCMU
    Else
      getTypeCMU = structures_publiques_cartevitale.typeComplementaireEnum.Aucune
    End If
  End Function

  ''' <summary>
  ''' Enabling SMG needs a current beneficiary. One fixed combination of regime, caisse and centre
  ''' is accepted without a prompt; any other asks for confirmation, and a refusal returns False
  ''' without touching SMGfse. Disabling sets "N", resets the SMG prestations and returns True.
  ''' </summary>
  Public Function setSMG(enSMG As Boolean) As Boolean
    If enSMG Then
      'FSD1110 - BEGIN
      If benec = 0 Then
        Return False
      End If

      If VITALE.assure.Fields(VITALE_CODE_REGIME) = "08" And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "835" And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0300" Then
        Strfse.facfse.ident.SMGfse = "O"

        Return True
      End If

      If MsgBox("Confirmez-vous que le patient entre dans le cadre des soins médicaux gratuits ?" & Chr(13) & Chr(10) & "ATTENTION !!" & Chr(13) & Chr(10) &
               "Pour un acte gratuit, indiquez simplement QD=G" & Chr(13) & Chr(10) &
               "ATTENTION !!" & Chr(13) & Chr(10) &
               "N'oubliez pas la mention Soins Médicaux Gratuits sur l'ordonnance", MsgBoxStyle.YesNo, "Gestion SMG") = MsgBoxResult.Yes Then
        Strfse.facfse.ident.SMGfse = "O"

        Return True
      Else
        Return False
      End If
      'FSD1010 - END

    Else
      Strfse.facfse.ident.SMGfse = "N"
      initprestaSMG()
    End If
    Return True
  End Function

  ''' <summary>
  ''' A non-numeric amount, including an empty one, sets the total to 0 and resets the SMG
  ''' prestations. A numeric amount is converted with CDbl under the current culture.
  ''' </summary>
  Public Sub setMontantSMG(montant As String)
    If Not IsNumeric(montant) Then
      Strfse.facfse.ident.mttotsmg = 0
      initprestaSMG()
    Else
      Strfse.facfse.ident.mttotsmg = CDbl(montant)
    End If
  End Sub

  Public Sub setTopM()

  End Sub

  Public Function DETCCAM_AjouterPrestationManuel(ByRef ligne As Integer, datePrestation As String, en_AME As Boolean, auCabinet As Boolean, ByRef pActe As String, ByRef montant As Decimal, ByRef activite As String, ByRef phase As String, ByRef acteInconnu As Boolean) As Boolean
    Return mdetailCCAM.DETCCAM_AjouterPrestationManuel(ligne, datePrestation, en_AME, auCabinet, pActe, montant, activite, phase, acteInconnu)
  End Function


  Public Sub DET_ChargementTravail(ByRef selCCAM As String, posErreurDebut As Short, posErreurFin As Short)
    mControlesCCAM.DET_ChargementTravail(selCCAM, posErreurDebut, posErreurFin)
  End Sub

  ''' <summary>
  ''' Opens SP_Rs on the table named SAISIE_ACTES followed by posteuro, keeping rows for the
  ''' speciality taken from situation field 13 or marked 'ALL'. Val drops leading zeros, so "07" is
  ''' matched as '7'. Only errors raised after the handler is installed, such as the EOF read, reach
  ''' E0, which calls this function again, reopens the recordset and resumes.
  ''' </summary>
  Public Function initialiserListeSaisieActes() As Boolean
    SP_Rs = bdd.OpenRecordset("SELECT * FROM SAISIE_ACTES" & posteuro & " WHERE SPECIALITE = '" & Val(situcps(situec).Fields(13)) & "' OR SPECIALITE = 'ALL'")
On Error GoTo E0
    Dim rienouvert As Short = SP_Rs.EOF
    Return True
E0:
    initialiserListeSaisieActes()
    SP_Rs = bdd.OpenRecordset("SELECT * FROM SAISIE_ACTES" & posteuro & " WHERE SPECIALITE = '" & Val(situcps(situec).Fields(13)) & "' OR SPECIALITE = 'ALL'")
    Resume Next

  End Function

  ''' <summary>
  ''' Resets per-read flags. cbvcontratmodifie gates the STS recomputation in
  ''' verification_contrat_complementaire, and cbvforcagecmu is set by forcerCMU.
  ''' </summary>
  Public Sub initialiserLectureCarteVitale()

    Strfse.facfse.ident.dateDeReferencePartComplementaire = identfse.typeDateReferenceComplementaire.standard
    ssvfse.repcomplementaireseparee = 0 '-- FSD3129

    cbvcontratmodifie = False
    cbvforcagecmu = False

  End Sub


  Public Sub killAdrProcess()
    accesAdr.killAdrProcess()
  End Sub

  ''' <summary>
  ''' Only "O" and "N" map to a defined state; any other value, including an empty one, gives
  ''' Non_defini.
  ''' </summary>
  Function getEtatAccident() As structures_publiques_cartevitale.etatAccident
    If Strfse.facfse.ident.accfse = "O" Then
      Return structures_publiques_cartevitale.etatAccident.En_accident
    ElseIf Strfse.facfse.ident.accfse = "N" Then
      Return structures_publiques_cartevitale.etatAccident.Non_accident
    Else
      Return structures_publiques_cartevitale.etatAccident.Non_defini
    End If
  End Function

  ''' <summary>
  ''' Applies the same "O", "N" and otherwise-undefined mapping to the ALD flag.
  ''' </summary>
  Function getEtatAld() As structures_publiques_cartevitale.etatAld
    If Strfse.facfse.ident.aldfse = "O" Then
      Return structures_publiques_cartevitale.etatAld.En_ald
    ElseIf Strfse.facfse.ident.aldfse = "N" Then
      Return structures_publiques_cartevitale.etatAld.Non_ald
    Else
      Return structures_publiques_cartevitale.etatAld.Non_defini
    End If
  End Function


  ''' <summary>
  ''' Builds a date from a string laid out as year, month, day: characters 1-2 are the year, 3-4 the
  ''' month and 5-6 the day. The month string is compared and reduced numerically, so "242315123"
  ''' gives year "24", month 3 and day 15. The two-digit year is expanded by the date conversion
  ''' behind VB6.Format.
  ''' </summary>
  Private Function getDateTheoriqueAtMethod2(fld As String) As String
    Dim jour As String
    Dim mois As String
    Dim annee As String

    jour = Mid$(fld, 5, 2)
    mois = Mid$(fld, 3, 2)

    If mois > 20 Then
      mois = mois - 20
    End If


    annee = Left$(fld, 2)

    getDateTheoriqueAtMethod2 = VB6.Format(jour & "/" & mois & "/" & annee, "dd/mm/yyyy")

  End Function

    ''' <summary>
    ''' Builds up to two accident entries from the card's accident record, using fields 3 to 5 for
    ''' the first organisation and 6 to 8 for the second. An entry is added when its key is present,
    ''' or when its organisation and number are both present; the second entry also excludes the
    ''' number "0". The list is empty when the record has no fields.
    ''' </summary>
    Function getOrganismesAt() As List(Of structures_publiques_cartevitale.organismeAt)
        Dim dateAt As String
        Dim dateAtOrganisme2 As String
        Dim organismeAt As structures_publiques_cartevitale.organismeAt
        Dim organismesAt = New List(Of structures_publiques_cartevitale.organismeAt)

        If VITALE.accidenttravail.FieldsCount > 0 Then
            '1.40 FRM-80_8-AB
            If VITALE.accidenttravail.Fields(4) <> "" Or (VITALE.accidenttravail.Fields(3) <> "" And VITALE.accidenttravail.Fields(5) <> "") Then
                ' The number is padded to at least six digits and then read as yyyymmdd, so
                ' "20240315" gives 15/03/2024.
                dateAt = VB6.Format(Mid$(VB6.Format(VITALE.accidenttravail.Fields(5), "000000"), 7, 2) & "/" & Mid$(VB6.Format(VITALE.accidenttravail.Fields(5), "000000"), 5, 2) & "/" & Left$(VB6.Format(VITALE.accidenttravail.Fields(5), "000000"), 4), "dd/mm/yyyy")


                ' Key "01", or a number that does not read as a date, switches to
                ' getDateTheoriqueAtMethod2 on the number padded to nine digits.
                If VITALE.accidenttravail.Fields(4) = "01" Or Not IsDate(dateAt) Then
                    dateAt = getDateTheoriqueAtMethod2(VB6.Format(VITALE.accidenttravail.Fields(5), "000000000"))
                End If

                organismeAt = New structures_publiques_cartevitale.organismeAt
                organismeAt.numeroOrganisme = VITALE.accidenttravail.Fields(3)
                organismeAt.numeroAt = VITALE.accidenttravail.Fields(5)
                organismeAt.cleNumeroOrganisme = VITALE.accidenttravail.Fields(4)
                organismeAt.dateAt = dateAt

                organismesAt.Add(organismeAt)
            End If

            If VITALE.accidenttravail.Fields(7) <> "" Or (VITALE.accidenttravail.Fields(6) <> "" And VITALE.accidenttravail.Fields(8) <> "" And VITALE.accidenttravail.Fields(8) <> "0") Then
                ' Applies the same date rule, with the same fallback, to the second organisation.
                dateAtOrganisme2 = VB6.Format(Mid$(VB6.Format(VITALE.accidenttravail.Fields(8), "000000"), 7, 2) & "/" & Mid$(VB6.Format(VITALE.accidenttravail.Fields(8), "000000"), 5, 2) & "/" & Left$(VB6.Format(VITALE.accidenttravail.Fields(8), "000000"), 4), "dd/mm/yyyy")

                If VITALE.accidenttravail.Fields(7) = "01" Or Not IsDate(dateAtOrganisme2) Then
                    dateAtOrganisme2 = getDateTheoriqueAtMethod2(VB6.Format(VITALE.accidenttravail.Fields(8), "000000000"))
                End If

                organismeAt = New structures_publiques_cartevitale.organismeAt
                organismeAt.numeroOrganisme = VITALE.accidenttravail.Fields(6)
                organismeAt.numeroAt = VITALE.accidenttravail.Fields(8)
                organismeAt.cleNumeroOrganisme = VITALE.accidenttravail.Fields(7)
                organismeAt.dateAt = dateAtOrganisme2

                organismesAt.Add(organismeAt)
            End If
        End If

        Return organismesAt
    End Function

End Module
