' Holds the shared state and check routines used while entering an electronic care sheet (FSE).
' chargeprestadivqual reads one prestation's rules from the prestations, prestadiv and prestaqual
' tables into the shared prescont record. controlebenefprest, controlenatureassurance and
' OKlimiteagepresta then check that record against the patient and the invoice, so it must be
' loaded for the same prestation first; when prescont.presta_Renamed is empty they skip their
' check. controle_entente_prealable looks up prior-agreement rules and remembers hits in
' prestaentente. controleparcours asks about care-pathway problems in OK/Cancel dialogs. The
' checks return 0 when nothing is wrong and a negative code otherwise.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports VB = Microsoft.VisualBasic
Imports System.DirectoryServices.Protocols
Imports DAO
Imports Outils
Imports structures_publiques_cartevitale
Imports System.ServiceModel
Imports TransCAM_Library.ssvfse
Imports TransCAM_Library.remboursecamcs
Imports System.Net.Mail
Imports TransCAM_Library.dossierpatient
Imports TransCAM_Library.accesbd32
Partial Public Module ssvfse
    '=====================================================================================================
    '******************************* touteprest.bas modules SAISIE FSE ******************************************************************************
    Public questionpav As Boolean
    Public niveaupav As Short
    Public montantPAV As Double
    Public forcagemontantaindiquer As Boolean
    Public repcomplementaireseparee As Integer
    Public dernieremiseenforme As Boolean
    '==FAUX PIEGES DES CPAM MAIS AVIS DU CPS OK
    Public specialwarning140 As Boolean
    '==LIEN CNAM TS=============================================================================================
    Public questionentente_Renamed As Short
    Public questionARMATEUR As Short
    Public questionTPAMO As Short
    Public questionTPAMOFINDROITS As Short
    Public questionserieSMG As Short
    Public questionDA As Short
    Public questionDM As Short
    Public domainedefaut As String
    '=============================================================================================================
    'Si soit de la radio, soit du chir dentaire vus dans la même feuille de soins
    Public indfse As Short
    Public trindfse1 As Short
    Public trindfse2 As Short
    Public montantf1910 As Double
    Public montantr1910 As Double
    Public montanta1910 As Double
    Public montantc1910 As Double
    Public montanttf1910 As Double
    Public deplafse2 As Short
    ''' <summary>
    ''' Recordset used only by controle_entente_prealable. Every exit path of that function that
    ''' opens it also closes it and sets it to Nothing, so nothing stays open between calls.
    ''' </summary>
    Private snapcont As Recordset
    Public controleprov As Boolean
    Public controledef As Boolean
    Public nbgroup18xx As Integer
    Public nb17101720 As Short
    Public nbgroup17101720 As Short
    Public nbgroup1610 As Short
    Public nbgroup16201630 As Short
    Public nbgroup2100 As Short
    Public wdenombrement As Short
    Public wnombrez080 As Short
    Public wforfaitdentaire As Double
    Public cumulforfaitdentaire As Double
    Public wmontZ1Z2 As Double
    Public wmontZ080 As Double
    Public wcoefz1z2 As Short
    Public wqteZ080 As Short
    Public dejaferie As Boolean
    Public nombrefse As Short
    Public indicefse As Short
    Public validpasprescrippoursf As Short 'si <>0 moment où on peut sup de la glist
    Public contratcarte As String 'code contrat
    Public routagecarte As String 'nom du fichier des règles de routage
    Public fseEnrichie As Boolean 'la dernière carte vitale lue était enrichie
    Public convention_trouvee As Boolean 'dispositif  médical : la convention a été trouvée lors de la lecture de la carte vitale
    Private forfaitat As Single
    'Soumission groupement kds
    Public prestaentente() As questionentente
    ''' <summary>
    ''' Bounds are 0..2 by 0..201, the same 0..201 range that the FSE loops in this module walk.
    ''' </summary>
    Public corr_prest(2, 201) As Short

    '----- Cette proc avait pour binut de charger le datacontrol sac dans la video_prestadiv
    Public Sub chargeprestadivqual(ByRef indice1 As Short, ByRef indice2 As Short)
        ' Fills prescont with the rules of the prestation at entry indice1, line indice2, so the
        ' later check functions can read them without querying the database. The parameters are
        ' only read, never changed.
        Dim snaprequest As Recordset
        Dim requetstr As String
        Dim codepresta As String
        ' CCAM acts are looked up by their grouping code rather than by the act code itself, so
        ' every act of one grouping shares one set of rules.
        If Strfse.facfse.prest(Strfse.saisiefse(indice1).prestfac(indice2)).prestaCCAM = True Then
            codepresta = Strfse.facfse.prest(Strfse.saisiefse(indice1).prestfac(indice2)).regroupementCCAM
        Else
            codepresta = Strfse.facfse.prest(Strfse.saisiefse(indice1).prestfac(indice2)).presta_Renamed
        End If
        ' prescont already holds this code, so a repeated call for the same prestation skips all
        ' three queries. Codes that were cleared below because a table row was missing do not
        ' match, so they are queried again on each call.
        If codepresta = prescont.presta_Renamed Then
            Exit Sub
        End If
        ' Doubling single quotes keeps a code that contains an apostrophe inside the SQL literal.
        requetstr = "select * from prestations where code='" & Replace(codepresta, "'", "''") & "'"
        snaprequest = bdd.OpenRecordset(requetstr, RecordsetTypeEnum.dbOpenSnapshot)
        ' EOF and BOF together mean the query returned no row, so the nomenclature fields are
        ' reset rather than left from the previous prestation.
        If snaprequest.EOF And snaprequest.BOF Then
            prescont.typenomenclature = ""
            prescont.groupefonctgeneral = ""
            prescont.groupefonctdetail = ""
            prescont.codageaffine = False
        Else
            'TCAM01062010
            prescont.typenomenclature = videsinull(snaprequest.Fields("typenomenclature"))
            prescont.groupefonctgeneral = videsinull(snaprequest.Fields("groupefonctgeneral"))
            prescont.groupefonctdetail = videsinull(snaprequest.Fields("groupefonctdetail"))
            prescont.codageaffine = CBool(snaprequest.Fields("codageaffine").Value)
        End If
        snaprequest.Close()
        snaprequest = Nothing
        '=== REQUETE SUR LA TABLE DES PRESTAS DIVERSES
        requetstr = "select * from prestadiv where codeprestation='" & Replace(codepresta, "'", "''") & "'"
        snaprequest = bdd.OpenRecordset(requetstr, RecordsetTypeEnum.dbOpenSnapshot)
        If snaprequest.EOF And snaprequest.BOF Then
            ' An empty presta_Renamed marks the prestation as unknown; controlebenefprest,
            ' controlenatureassurance and OKlimiteagepresta then return their "no problem" value.
            prescont.presta_Renamed = ""
        Else
            prescont.presta_Renamed = codepresta

            'On teste le démarrage par un "N" => l'acte n'est pas soumis à a.s.
            If Left(videsinull(snaprequest.Fields("actnatass")), 1) <> "N" Then
                prescont.actnatass = True
            Else
                prescont.actnatass = False
            End If
            If Left(videsinull(snaprequest.Fields("actnatasm")), 1) <> "N" Then
                prescont.actnatasm = True
            Else
                prescont.actnatasm = False
            End If
            If Left(videsinull(snaprequest.Fields("prescription")), 1) <> "N" Then
                prescont.prescription = True
            Else
                prescont.prescription = False
            End If
            If Left(videsinull(snaprequest.Fields("coefficient")), 1) <> "N" Then
                prescont.coefficient = True
            Else
                prescont.coefficient = False
            End If
            If Left(videsinull(snaprequest.Fields("inddepl")), 1) <> "N" Then
                prescont.inddepl = True
            Else
                prescont.inddepl = False
            End If
            If Left(videsinull(snaprequest.Fields("majnuit")), 1) <> "N" Then
                prescont.majnuit = True
            Else
                prescont.majnuit = False
            End If
            If Left(videsinull(snaprequest.Fields("actnatasat")), 1) <> "N" Then
                prescont.actnatasat = True
            Else
                prescont.actnatasat = False
            End If
            prescont.coefmin = zerorsinull(snaprequest.Fields("coefmin"))
            prescont.coefmax = zerorsinull(snaprequest.Fields("coefmax"))
            'TCAM10022011
            prescont.actnatassmg = CBool(snaprequest.Fields("actnatassmg").Value)
            prescont.SDSMG = CBool(snaprequest.Fields("SDSMG").Value)
        End If
        snaprequest.Close()
        snaprequest = Nothing
        '=== REQUETE SUR LA TABLE DES PRESTAS QUALIF
        requetstr = "select * from prestaqual where codeprestation='" & Replace(codepresta, "'", "''") & "'"
        snaprequest = bdd.OpenRecordset(requetstr, RecordsetTypeEnum.dbOpenSnapshot)
        If snaprequest.EOF And snaprequest.BOF Then
            prescont.presta_Renamed = ""
        Else
            prescont.assure = CBool(snaprequest.Fields("assure").Value)
            prescont.collateral = CBool(snaprequest.Fields("collateral").Value)
            prescont.conjoint = CBool(snaprequest.Fields("Conjoint").Value)
            prescont.conjointdivorce = CBool(snaprequest.Fields("conjointdivorce").Value)
            prescont.concubin = CBool(snaprequest.Fields("concubin").Value)
            prescont.conjointsepare = CBool(snaprequest.Fields("conjointsepare").Value)
            prescont.enfant = CBool(snaprequest.Fields("enfant").Value)
            prescont.conjointveuf = CBool(snaprequest.Fields("conjointveuf").Value)
            prescont.autreayantdroit = CBool(snaprequest.Fields("autreayantdroit").Value)
            prescont.deplanp = CBool(snaprequest.Fields("deplanp").Value)
            prescont.exigence = CBool(snaprequest.Fields("exigence").Value)
            prescont.actegratuit = CBool(snaprequest.Fields("actegratuit").Value)
            prescont.entente = CBool(snaprequest.Fields("entente").Value)
            prescont.nonremb = CBool(snaprequest.Fields("nonremb").Value)
            prescont.ageminm = zerorsinull(snaprequest.Fields("ageminm"))
            prescont.agemaxm = zerorsinull(snaprequest.Fields("agemaxm"))
            prescont.agemina = zerorsinull(snaprequest.Fields("agemina"))
            prescont.agemaxa = zerorsinull(snaprequest.Fields("agemaxa"))
            ' These numeric columns become booleans, so any non-zero value counts as True.
            prescont.da = zerorsinull(snaprequest.Fields("da")) <> 0
            prescont.dm = zerorsinull(snaprequest.Fields("dm")) <> 0
            prescont.daed = zerorsinull(snaprequest.Fields("daed")) <> 0
            prescont.dmde = zerorsinull(snaprequest.Fields("dmde")) <> 0
            prescont.T2Bis_NC_BS_CMU_ACS = zerorsinull(snaprequest.Fields("T2Bis_NC_BS_CMU_ACS"))
            prescont.T2Bis_NC_BS_Autres = zerorsinull(snaprequest.Fields("T2Bis_NC_BS_Autres"))
            prescont.T2Bis_S1_Contrat_Optam = zerorsinull(snaprequest.Fields("T2Bis_S1_Contrat_Optam"))
            prescont.T2Bis_S1_Contrat_Aucun = zerorsinull(snaprequest.Fields("T2Bis_S1_Contrat_Aucun"))
            prescont.T2Bis_S2_Contrat_Optam = zerorsinull(snaprequest.Fields("T2Bis_S2_Contrat_Optam"))
            prescont.T2Bis_S2_Contrat_Aucun_BS_CMU_ACS = zerorsinull(snaprequest.Fields("T2Bis_S2_Contrat_Aucun_BS_CMU_ACS"))
            prescont.T2Bis_S2_Contrat_Aucun_BS_Autres = zerorsinull(snaprequest.Fields("T2Bis_S2_Contrat_Aucun_BS_Autres"))
        End If
        snaprequest.Close()
        snaprequest = Nothing
    End Sub


    Public Function controle_entente_prealable(ByRef eppresta As Object, ByRef epspecia As Object, ByRef epcoef As Object) As Short
        ' Returns -1 when an entente row has exactly this coefficient and -2 when a row has
        ' coefficient -1, which stands for any coefficient. It returns 0 when no row applies or
        ' when the pair is already in the cache. Each hit is appended to prestaentente.
        Dim upperboundep, compteurep As Short
        Dim resultfonc As Short
        ' On the first call the array does not exist yet. ReDim (0) creates the unused slot 0, so
        ' UBound is 0 and the cache scan below does nothing.
        If prestaentente Is Nothing Then
            ReDim prestaentente(0)
        End If
        upperboundep = UBound(prestaentente)
        compteurep = 1
        ' Cache scan from index 1. A pair seen before returns 0, so the agreement requirement is
        ' reported only on the first call for that act and coefficient.
        While compteurep <= upperboundep
            If eppresta = prestaentente(compteurep).acte And epcoef = prestaentente(compteurep).coefficient Then
                resultfonc = 0
                GoTo lit6
            End If
            compteurep = compteurep + 1
        End While
        ' Str puts a leading space before a positive number, which SQL accepts after the equals
        ' sign.
        majcsv.sqlstr = "select * from entente where codeprestation='" + Replace(Trim(eppresta), "'", "''") + "' " _
        + "and specialite=" + Str(epspecia)
        snapcont = bdd.OpenRecordset(majcsv.sqlstr, RecordsetTypeEnum.dbOpenSnapshot)
        If snapcont.EOF And snapcont.BOF Then
            resultfonc = 0
            snapcont.Close()
            snapcont = Nothing
            GoTo lit6
        Else
            snapcont.MoveFirst()
            While Not snapcont.EOF
                'TCAM01072010 
                If snapcont.Fields("coefficient").Value = epcoef Then
                    resultfonc = -1
                    ' After the scan compteurep equals the old UBound plus 1, which is the new
                    ' UBound once the array grows by one. Writing at compteurep therefore appends
                    ' the entry.
                    ReDim Preserve prestaentente(UBound(prestaentente) + 1)
                    prestaentente(compteurep).acte = eppresta   'actepayant
                    prestaentente(compteurep).coefficient = epcoef
                    snapcont.Close()
                    snapcont = Nothing
                    GoTo lit6
                End If
                If snapcont.Fields("coefficient").Value = -1 Then
                    resultfonc = -2
                    ReDim Preserve prestaentente(UBound(prestaentente) + 1)
                    prestaentente(UBound(prestaentente)).acte = eppresta   'actepayant
                    prestaentente(UBound(prestaentente)).coefficient = epcoef
                    snapcont.Close()
                    snapcont = Nothing
                    GoTo lit6
                End If
                snapcont.MoveNext()
            End While
            snapcont.Close()
            snapcont = Nothing
            resultfonc = 0
        End If
lit6:
        controle_entente_prealable = resultfonc
    End Function
    '===============================================================================================================
    'TCAM13072010 contrôle si le type de bénéficiaire est compatible avec la prestation
    Public Function controlebenefprest(ByRef indice1 As Object, ByRef indice2 As Object) As Short
        ' Checks the quality code of the current Vitale beneficiary (benec) against the prescont
        ' flag for that quality. It returns -1 when that flag is False and 0 otherwise. indice1
        ' and indice2 are not used, so prescont must already hold the prestation being checked.
        Dim resultfon As Short
        Dim keybenef As Double
        resultfon = 0
        If prescont.presta_Renamed = "" Then
            GoTo lab8
        End If
        ' A quality that is not numeric cannot be matched to a flag, so the check passes with 0.
        If IsNumeric(VITALE.benef(benec).Fields(VITALE_QUALITE)) = False Then
            GoTo lab8
        End If
        keybenef = Val(VITALE.benef(benec).Fields(VITALE_QUALITE))
        ' Example: quality "6" with prescont.enfant False stops at the enfant test below and
        ' returns -1.
        If keybenef = 0 And prescont.assure = False Then
            resultfon = -1
            GoTo lab8
        End If
        If keybenef = 1 And prescont.collateral = False Then
            resultfon = -1
            GoTo lab8
        End If
        If keybenef = 2 And prescont.conjoint = False Then
            resultfon = -1
            GoTo lab8
        End If
        If keybenef = 3 And prescont.conjointdivorce = False Then
            resultfon = -1
            GoTo lab8
        End If
        If keybenef = 4 And prescont.concubin = False Then
            resultfon = -1
            GoTo lab8
        End If
        If keybenef = 5 And prescont.conjointsepare = False Then
            resultfon = -1
            GoTo lab8
        End If
        If keybenef = 6 And prescont.enfant = False Then
            resultfon = -1
            GoTo lab8
        End If
        If keybenef = 8 And prescont.conjointveuf = False Then
            resultfon = -1
            GoTo lab8
        End If
        ' Quality 7 and any value above 9 have no test and return 0.
        If keybenef = 9 And prescont.autreayantdroit = False Then
            resultfon = -1
            GoTo lab8
        End If
lab8:
        controlebenefprest = resultfon
    End Function

    'TCAM13072010 contrôle si l'acte est bien remboursable dans chaque discipline
    Public Function controlenatureassurance(ByRef indice1 As Object, ByRef indice2 As Object) As Short
        ' Returns -1 when prescont does not allow the act under the invoice's insurance nature.
        ' Only the first nature flagged "O" is checked, in this order: SMG, maternity, work
        ' accident, then ordinary illness. For example, an invoice with both matfse and acctfse
        ' set to "O" is checked only against actnatasm.
        Dim resultfonc As Short
        resultfonc = 0
        If prescont.presta_Renamed = "" Then
            GoTo lab9
        End If
        'TCAM1598_20111012 La prestataion ATL ou ATD ne peut être facturée en médecine de ville
        '           donc on s'arrête le controle de la nature d'assurance
        '           et on laisse poursuivre le controle sur le type de nomenclature
        'TCAN_20120509 (anomalie 1597) les verifications concernant la nature d assurance n'ont pas lieu d'etre
        If facfse.ident.victimeAttentat = True And (prescont.presta_Renamed = "ATL" Or prescont.presta_Renamed = "ATD") Then
            GoTo lab9
        End If
        If facfse.ident.SMGfse = "O" Then
            If prescont.actnatassmg = False Then
                resultfonc = -1
                GoTo lab9
            End If
        ElseIf facfse.ident.matfse = "O" Then
            If prescont.actnatasm = False Then
                resultfonc = -1
                GoTo lab9
            End If
        ElseIf facfse.ident.acctfse = "O" Then
            If prescont.actnatasat = False Then
                resultfonc = -1
                GoTo lab9
            End If
        ElseIf Not (facfse.ident.victimeAttentat = True And (prescont.presta_Renamed = "ATL" Or prescont.presta_Renamed = "ATD")) Then
            If prescont.actnatass = False Then
                resultfonc = -1
                GoTo lab9
            End If
        End If
lab9:
        controlenatureassurance = resultfonc
    End Function


    Public Sub forcernonrembourse()
        ' Sets qualifdep to "N" on every entered prestation whose code is known, across all 202 by
        ' 202 entry slots. A prestfac value of 0 marks an empty slot and is skipped. indfse1 and
        ' indfse2 are shared counters and end at 202.
        indfse1 = 0
        Do
            indfse2 = 0
            Do
                If Strfse.saisiefse(indfse1).prestfac(indfse2) > 0 Then
                    If facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> "" Then 'n'existe pas dans la bdd des prestas
                        '               TAG PRESTATION NON REMBOURSABLE
                        facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).qualifdep = "N"
                    End If
                End If
                indfse2 = indfse2 + 1
            Loop Until indfse2 > 201
            indfse1 = indfse1 + 1
        Loop Until indfse1 > 201
    End Sub

    ''' <summary>
    ''' The birth date arrives as text. When it parses as a date the limits are added to it;
    ''' otherwise it is compared, through datenaissancelunaire, as a formatted string.
    ''' </summary>
    Public Function OKlimiteagepresta(ByVal presta As String, ByVal datepresta As Date, ByVal Datenaissance As String, datenaissancelunaire As String) As Boolean
        'TCAM20111218 idcontrol et OKlimiteagepresta
        'OKlimiteagepresta = True si contrôle non pertinent (prestation vide ou différente de celle du dict composant
        'OKlimiteagepresta = True si contrôle pertinent et patient dans les limites d'age de la prestation
        'OKlimiteagepresta = False si contrôle pertinent et patient hors limites d'age de la prestation
        OKlimiteagepresta = True
        '==================================================================
        'TCAM20111218 filtre sur la prestation du dict composant
        If prescont.presta_Renamed <> presta Then
            If prescont.presta_Renamed <> "" Then
                MsgBox("MX oklimiteagepresta prestas différentes")
            End If

            Exit Function
        End If
        '==================================================================
        'petit modif avec une conversion explicite des textes intervenant dans le dateadd
        If IsDate(Datenaissance) = True Then 'on fait la conversion 
            '        On crée la date limite pour un mois à partir de la date de naissance
            If prescont.agemaxm > 0 Then
                ' Example: with agemaxm 3, a service more than three months after the birth date
                ' fails. A service exactly on the limit passes, because the test is strictly
                ' greater.
                If datepresta > DateAdd(DateInterval.Month, CDbl(prescont.agemaxm), CDate(Datenaissance)) Then
                    OKlimiteagepresta = False
                End If
            End If
            ' On crée la date limite pour un an à partir de la date de naissance
            If prescont.agemaxa > 0 Then
                If datepresta > DateAdd(DateInterval.Year, CDbl(prescont.agemaxa), CDate(Datenaissance)) Then
                    OKlimiteagepresta = False
                End If
            End If
            If prescont.ageminm > 0 Then
                If datepresta < DateAdd(DateInterval.Month, CDbl(prescont.ageminm), CDate(Datenaissance)) Then
                    OKlimiteagepresta = False
                End If
            End If
            If prescont.agemina > 0 Then
                If datepresta < DateAdd(DateInterval.Year, CDbl(prescont.agemina), CDate(Datenaissance)) Then
                    OKlimiteagepresta = False
                End If
            End If
        Else 'les dates du fse sont au format lunaire
            ' Here the limit is subtracted from the service date instead, and both sides are
            ' compared as fixed-width digit strings, which sort in date order.
            ' datenaissancelunaire must use the same twelve-character yyyyMMdd plus four
            ' characters layout, or the comparison is meaningless.
            If prescont.agemaxm > 0 Then
                If Format(DateAdd(DateInterval.Month, -1 * CDbl(prescont.agemaxm), datepresta), "yyyyMMdd0000") > datenaissancelunaire Then
                    OKlimiteagepresta = False
                End If
            End If
            If prescont.agemaxa > 0 Then
                ' Example: with agemaxa 16, the service date moved back 16 years sorts after the
                ' birth string only when the patient was born earlier than that point, meaning
                ' over the maximum, so the result is False.
                If Format(DateAdd(DateInterval.Year, -1 * CDbl(prescont.agemaxa), datepresta), "yyyyMMdd0000") > datenaissancelunaire Then
                    OKlimiteagepresta = False
                End If
            End If
            If prescont.ageminm > 0 Then
                ' For the minimum bounds the test is reversed: a back-shifted date sorting before
                ' the birth string means the patient has not yet reached the minimum age.
                If Format(DateAdd(DateInterval.Month, -1 * CDbl(prescont.ageminm), datepresta), "yyyyMMdd0000") < datenaissancelunaire Then
                    OKlimiteagepresta = False
                End If
            End If
            If prescont.agemina > 0 Then
                If Format(DateAdd(DateInterval.Year, -1 * CDbl(prescont.agemina), datepresta), "yyyyMMdd0000") < datenaissancelunaire Then
                    OKlimiteagepresta = False
                End If
            End If
        End If


    End Function
    'TCAM5027
    Public Function moinsde16ans(ByRef datepresta As Date, ByRef Datenaissance As Date) As Boolean
        ' True only strictly before the 16th birthday; a service dated on the birthday itself
        ' gives False. Neither ByRef argument is changed.
        moinsde16ans = False
        If datepresta < DateAdd(DateInterval.Year, 16, Datenaissance) Then
            moinsde16ans = True
        End If


    End Function
    Public Function controleparcours() As Integer
        'TCAM1226_20111223 pb pour le contrôle parcours alors que l'IPP appelle le médecin traitant
        'revoir les tests relatifs au médecin traitant avec ceux qui n'imposent pas le parcours de soins pour le dict composant
        'TCAM1315_20120820 Augmentation du nombre de prestations par FSE
        Dim np As Integer
        ' Returns 0 when no warning was raised, -2 when at least one warning was shown and the
        ' user answered OK, and -1 as soon as a warning gets a Cancel answer. Each warning sets -2
        ' and lets the later checks run. Nothing is checked unless psconcerneparcours is set.
        controleparcours = 0
        '-ajout d'un contrôle qui est toujours juste
        Dim titreMsg As String
        Dim Msg As String
        Dim options As MsgBoxStyle
        If psconcerneparcours Then
            ' A pathway value of 0 means none was chosen in the list.
            If facfse.ident.parcours_de_soins = 0 Then
                controleparcours = -2
                titreMsg = "Dispositif médecin traitant : choisissez le parcours dans la liste"
                options = MsgBoxStyle.OkCancel
                If msgboxe(titreMsg, options) = MsgBoxResult.Cancel Then
                    controleparcours = -1
                    Exit Function
                End If
            End If

            If facfse.ident.parcours_de_soins = ParcoursDeSoin.nouveautraitant Then
                If Not facfse.ident.jeSuisMedecinTraitant Then
                    controleparcours = -2
                    Msg = "Nouveau médecin traitant implique que vous soyez le médecin traitant"
                    options = MsgBoxStyle.OkCancel
                    If msgboxe(Msg, options) = MsgBoxResult.Cancel Then
                        controleparcours = -1
                        Exit Function
                    End If
                End If
            End If

            If facfse.ident.parcours_de_soins = ParcoursDeSoin.orienteparmt Then
                If Not facfse.ident.autreMedecinTraitant Then
                    controleparcours = -2
                    '-pas de déclaration de MT
                    titreMsg = "Patient orienté et pas de déclaration de médecin traitant"
                    options = MsgBoxStyle.OkCancel
                    If msgboxe(titreMsg, options) = MsgBoxResult.Cancel Then
                        controleparcours = -1
                        Exit Function
                    End If
                End If
            End If
            ' An orientation by an armed-forces doctor (IPS "M") without a declared treating
            ' doctor still needs the name and first name of the orienting doctor.
            If facfse.ident.IPS = "M" And Not facfse.ident.autreMedecinTraitant Then
                If Trim(facfse.ident.nomOriente) = "" Or Trim(facfse.ident.prenomOriente) = "" Then
                    controleparcours = -2
                    Msg = "Orientation par médecin des armées : indiquez les nom et prénom"
                    options = MsgBoxStyle.OkCancel
                    If msgboxe(Msg, options) = MsgBoxResult.Cancel Then
                        controleparcours = -1
                        Exit Function
                    End If
                End If
            End If
            If facfse.ident.autreMedecinTraitant And (facfse.ident.IPS = "O" Or facfse.ident.IPS = "M") Then
                If Trim(facfse.ident.nomOriente) = "" Or Trim(facfse.ident.prenomOriente) = "" Then
                    controleparcours = -2
                    titreMsg = "Déclaration de médecin traitant : indiquez les nom et prénom"
                    options = MsgBoxStyle.OkCancel
                    If msgboxe(titreMsg, options) = MsgBoxResult.Cancel Then
                        controleparcours = -1
                        Exit Function
                    End If
                End If
            End If
        End If
        '----------------------------
        If psconcerneparcours Then
            ' For the "not concerned" choice, each entered line is checked until the first line
            ' with an empty prestasaisie. Reaching that line ends the function with the result
            ' gathered so far.
            If facfse.ident.parcours_de_soins = ParcoursDeSoin.choixnonconcerne Then
                For np = 0 To 201
                    If saisiefse(np).prestasaisie = "" Then
                        Exit Function
                    End If
                    ' A warning is raised when patientconcerne answers False with empty dates but
                    ' True for a line's own service date. Such a sheet then mixes dates with and
                    ' without the pathway.
                    If Not patientconcerne(facfse.ident.en_AME, "", "") Then
                        If patientconcerne(facfse.ident.en_AME, saisiefse(np).datesaisie, saisiefse(np).datesaisie) Then
                            controleparcours = -2
                            Msg = "Parcours de soin : le patient est concerné à certaines dates" + vbCrLf + "Vous devez faire deux feuilles de soins"
                            options = MsgBoxStyle.OkCancel
                            ' OK returns -2 at once, so only the first such line warns. Cancel
                            ' leaves the loop and the function ends with -1.
                            If msgboxe(Msg, options) = MsgBoxResult.Cancel Then
                                controleparcours = -1
                                Exit For
                            Else
                                Exit Function
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Function


End Module
