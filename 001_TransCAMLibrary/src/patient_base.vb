' Moves patient data between a DAO patient database and the in-memory card structures (VITALE and
' the patient array), and keeps the related confrere, medtraitant and periodecodecouv tables in
' step. The shared dyna_patient recordset is the hub: search routines such as getListePatients,
' rechercher_patient_vitale and exportXmlPatient reopen it through db_dyna_patient, and most other
' routines then read or edit whatever record it holds, so a patient must be opened before they
' run. Writes follow a fixed order: AddNew or Edit, then a filler such as
' mise_a_jour_champs_patient, maj_donnees_patient or maj_donnees_patient_xml, then Update,
' sometimes inside a DBEngine transaction. charger_vitale_manuel goes the other way and rebuilds a
' card image from the stored record, while the médecin traitant routines keep the free-text
' convention field and the TRT links of medtraitant consistent, asking the user before replacing
' one.
Option Compare Text
Imports DAO
Imports Microsoft.VisualBasic.DateAndTime
Imports Teleservices
''' <summary>
''' Option Compare Text applies to the whole file, so every = and &lt;&gt; between strings below
''' ignores case. A stored typeimmat of "a", or a convention text written in other capitals,
''' therefore compares equal to its upper-case form. All members are module-level and shared, so the
''' lists and recordsets below keep their state from one call to the next.
''' </summary>
Public Module patient_base
    ''' <summary>
    ''' Shared DAO database that almost every query here goes through, including the Execute in
    ''' TLA_MAJ_DonneesComp. It must be opened before any routine of this module runs. Only
    ''' importerConfreres, savprixixranix and the invoice check of supprimerPatient also open or use
    ''' another database.
    ''' </summary>
    Public base_patient As Database
#Region "Ajout modif patients"

    ''' <summary>
    ''' Parallel to the strings returned by getListePatients: entry i holds the identifiant of
    ''' display line i. It is cleared at the start of each search and filled in the same loop
    ''' iteration as the display list, so the two indexes stay aligned even when the list is cut
    ''' short.
    ''' </summary>
    Public listeIdentifiantsPatients As New List(Of Integer)
    ''' <summary>
    ''' Parallel to the strings returned by getListeOriente, holding identconfrere values in display
    ''' order. getInfosOriente indexes it directly, so it must be called with an index taken from
    ''' the latest getListeOriente result.
    ''' </summary>
    Public listeIdentifiantsOriente As New List(Of Integer)

    '========================================
    Public Sub charger_vitale_manuel(en_smg As Boolean)
        '========================================
        ' Chargement d'informations depuis la base de données
        VITALE.accidenttravail.Type = 0
        ' Builds a card-like VITALE image from the current dyna_patient record when no card data
        ' is used. The accident and AMO family blocks are emptied, the beneficiary counters of
        ' cbenef(1) are zeroed, the insured block is given type 101 and beneficiary benec type
        ' 104, and names and dates are then mirrored into patient(1). The record must already be
        ' current, and benec must be a valid beneficiary index.
        ReDim VITALE.accidenttravail.Fields(0)
        VITALE.accidenttravail.FieldsCount = 0
        VITALE.amofamille.Type = 0
        ReDim VITALE.amofamille.Fields(0)
        VITALE.amofamille.FieldsCount = 0
        VITALE.Initialize()
        ' Zeroing these counters means later readers, such as the periodecodecouv loop of
        ' mise_a_jour_champs_patient (nbpercc) and SetPeriodesMutuelleDeBasePatient
        ' (nbpermutuelle), find no periods left over from an earlier card. Note that the fixed
        ' index 1 is used here, while the benef fields below use benec.
        VITALE.cbenef(1).nbdonneescomp = 0
        VITALE.cbenef(1).nbmutuelle = 0
        VITALE.cbenef(1).nbpercc = 0
        VITALE.cbenef(1).nbperdamo = 0
        VITALE.cbenef(1).nbpermutuelle = 0
        ' The beneficiary gets 18 slots (0 to 17) and the insured block 15 slots (0 to 14), so
        ' every VITALE_* index written below must fall inside these bounds or the assignment
        ' fails.
        ReDim VITALE.benef(benec).Fields(17)
        VITALE.benef(benec).FieldsCount = 18
        VITALE.benef(benec).Type = 104
        ReDim VITALE.assure.Fields(14)
        VITALE.assure.Type = 101
        ' Number and key are copied as stored. Régime, centre, caisse and code gestion are
        ' left-padded with zeros to 2, 4, 3 and 2 characters, so a régime of "1" becomes "01" and
        ' a centre of "12" becomes "0012". PadLeft never shortens a value that is already longer.
        VITALE.assure.Fields(VITALE_NUMERO_IMMAT) = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("secuassu"))
        VITALE.assure.Fields(VITALE_CLE_MATRICULE) = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("clesecuassu"))

        VITALE.assure.Fields(VITALE_TYPE_IDENTIFICATION) = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("typeimmat"))
        VITALE.assure.Fields(VITALE_CODE_REGIME) = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("regime")).PadLeft(2, "0"c)
        VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("centregest")).PadLeft(4, "0"c)
        VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("caissegest")).PadLeft(3, "0"c)
        VITALE.assure.Fields(VITALE_CODE_GESTION) = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("codegestion")).PadLeft(2, "0"c)

        ' Beneficiary fields 11, 13 and 14 are blanked by raw index rather than by named constant.
        VITALE.benef(benec).Fields(11) = ""
        VITALE.benef(benec).Fields(13) = ""
        VITALE.benef(benec).Fields(14) = ""
        ' When nomjf is empty, the current nom becomes the patronymic field and the usual-name
        ' field stays empty. Otherwise nomjf is the patronymic and nom the usual name. Only nom
        ' goes through ucasejc here; nomjf is copied as stored. mise_a_jour_champs_patient stores
        ' patient.nomNaissance into nomjf, so the two routines round-trip the same pair.
        If videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("nomjf")).Length = 0 Then
            VITALE.benef(benec).Fields(VITALE_NOM_PATRO) = ucasejc(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("nom")))
            VITALE.benef(benec).Fields(VITALE_NOM_USUEL) = ""
        Else
            VITALE.benef(benec).Fields(VITALE_NOM_PATRO) = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("nomjf"))
            VITALE.benef(benec).Fields(VITALE_NOM_USUEL) = ucasejc(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("nom")))
        End If
        ' Only the prénom is upper-cased through ucasejc; rank, quality and address parts follow
        ' their own rules below.
        VITALE.benef(benec).Fields(VITALE_PRENOM) = ucasejc(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("prenom")))
        If IsDBNull(Teleservices.Vitale_declaration.dyna_patient.Fields("datelunaire").Value) Then
            ' With no datelunaire, the stored dnaiss value is turned into a Date through
            ' Zerosinull and FromOADate, and its year, month and day are zero-padded to 4, 2 and 2
            ' digits. The result is yyyyMMdd followed by "0000", the 12-character layout the card
            ' date field uses everywhere else in this module.
            VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE) = CStr(Year(Date.FromOADate(Zerosinull(Teleservices.Vitale_declaration.dyna_patient.Fields("dnaiss"))))).PadLeft(4, "0"c) & CStr(Month(Date.FromOADate(Zerosinull(Teleservices.Vitale_declaration.dyna_patient.Fields("dnaiss"))))).PadLeft(2, "0"c) & CStr(Day(Date.FromOADate(Zerosinull(Teleservices.Vitale_declaration.dyna_patient.Fields("dnaiss"))))).PadLeft(2, "0"c) & "0000"
        Else
            ' A stored datelunaire is used as is, with "0000" appended. mise_a_jour_champs_patient
            ' stores the first 8 characters of the card date there, so the value normally already
            ' has the yyyyMMdd shape and the result is again 12 characters.
            VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE) = Teleservices.Vitale_declaration.dyna_patient.Fields("datelunaire").Value & "0000"
        End If
        ' Only ADRESSE2 receives the street. ADRESSE5 receives postal code and town joined by one
        ' space and cut to 32 characters, which is the shape mise_a_jour_champs_patient later
        ' splits back into cp and ville when its first five characters are numeric.
        VITALE.benef(benec).Fields(VITALE_ADRESSE) = ""
        VITALE.benef(benec).Fields(VITALE_ADRESSE2) = ucasejc(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("adresse")))
        VITALE.benef(benec).Fields(VITALE_ADRESSE3) = ""
        VITALE.benef(benec).Fields(VITALE_ADRESSE4) = ""
        VITALE.benef(benec).Fields(VITALE_ADRESSE5) = Microsoft.VisualBasic.Left((ucasejc(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("cp"))) & " " & ucasejc(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("ville")))), 32)
        ' The twin rank is copied as stored; the quality is left-padded to two digits, so "0"
        ' becomes "00", the value that other routines here test for the insured person.
        VITALE.benef(benec).Fields(VITALE_RANG_GEMELLAIRE) = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("ranggem"))
        VITALE.benef(benec).Fields(VITALE_QUALITE) = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("qualite")).PadLeft(2, "0"c)

        '--------------------------------------
        ' Mise à jour de la variable patient
        '--------------------------------------
        indpat = 1
        ' patient(1) is filled whatever benec is. Because nom takes the patronymic field, it ends
        ' up holding nomjf whenever one is stored.
        patient(indpat).nom = VITALE.benef(benec).Fields(VITALE_NOM_PATRO)
        patient(indpat).prenom = VITALE.benef(benec).Fields(VITALE_PRENOM)

        patient(indpat).nomass = ucasejc(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("nomassu")))
        patient(indpat).prenomass = ucasejc(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("prenomassu")))

        ' A datelunaire that is not numeric, null included, makes the routine fall back on dnaiss,
        ' which is only used when IsDate accepts it; otherwise datenais keeps its previous value.
        ' A numeric datelunaire laid out yyyyMMdd is rearranged by position: the last two
        ' characters become the day, characters 5 and 6 the month and the first four the year,
        ' giving dd/MM/yyyy.
        If Not IsNumeric(Teleservices.Vitale_declaration.dyna_patient.Fields("datelunaire").Value) Then
            If IsDate(Teleservices.Vitale_declaration.dyna_patient.Fields("dnaiss").Value) Then
                patient(indpat).datenais = CDate(Teleservices.Vitale_declaration.dyna_patient.Fields("dnaiss").Value).ToString("dd/MM/yyyy")
            End If

        Else
            patient(indpat).datenais = Microsoft.VisualBasic.Right(Teleservices.Vitale_declaration.dyna_patient.Fields("datelunaire").Value, 2) & "/" & Mid(Teleservices.Vitale_declaration.dyna_patient.Fields("datelunaire").Value, 5, 2) & "/" & Microsoft.VisualBasic.Left(Teleservices.Vitale_declaration.dyna_patient.Fields("datelunaire").Value, 4)
        End If
        ' Mise à jour de la date de fin 100%
        If IsDBNull(Teleservices.Vitale_declaration.dyna_patient.Fields("datefincentpcent").Value) Then
            ' A null end date becomes an empty string, never a default date; otherwise it is
            ' formatted as dd/MM/yyyy. The same rule is applied to the rights end date below.
            patient(indpat).datefincentpcent = ""
        Else
            patient(indpat).datefincentpcent = CDate(Teleservices.Vitale_declaration.dyna_patient.Fields("datefincentpcent").Value).ToString("dd/MM/yyyy")
        End If


        ' Mise à jour de la date de fin de droits
        If IsDBNull(Teleservices.Vitale_declaration.dyna_patient.Fields("datefindroits").Value) Then
            patient(indpat).datefindroits = ""
        Else
            patient(indpat).datefindroits = CDate(Teleservices.Vitale_declaration.dyna_patient.Fields("datefindroits").Value).ToString("dd/MM/yyyy")
        End If
        ' Validation runs only after everything has been copied. A failure does not undo the
        ' copies; it sets benec to 0, which ok_dechargement_tla and getInfoRtfDeBasePatient then
        ' treat as no beneficiary.
        If controle_patient_base() < 0 Then
            benec = 0
        End If
        '----------------------------------------
        ' Chargement service adresse
        '----------------------------------------
        Call Interface_entree_librairie.charge_orgadest(en_smg)
        ' charge_orgadest (passed en_smg) and initSTSfse run in every case, including when
        ' validation has just set benec to 0.
        Call Interface_entree_librairie.initSTSfse()
    End Sub
    '========================================
    Public Function controle_patient_base() As Short
        '========================================
        ' Controle patient vitale
        ' identique à gmanuelle.controle_patient
        ' mais avec base de données de dyna_patient
        Dim cleassu As Short
        ' Returns 0 only if every check passes and -1 at the first failure. Only the twin-rank and
        ' identification-type failures show a message, so the order of the checks decides which
        ' message, if any, the user sees.
        If videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("nomassu")) = "" Then
            Return (-1)
        End If
        ' Either a dnaiss or a datelunaire is enough; the patient is rejected only when both are
        ' empty.
        If videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("dnaiss")) = "" And (videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("datelunaire")) = "") Then
            Return (-1)
        End If
        If videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("ranggem")) = "" Then
            MsgBox("Contrôle patient : rang gemmellaire non renseigné")
            Return (-1)
        End If
        ' The insured number must be exactly 13 characters long, and the key must be non-empty and
        ' numeric before controlecleassure checks it against that number.
        If Len(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("secuassu"))) <> 13 Then
            Return (-1)
        End If
        If Not IsNumeric(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("qualite"))) Then
            Return (-1)
        End If
        If Len(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("clesecuassu"))) < 1 Then

            Return (-1)
        End If
        If Not IsNumeric(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("clesecuassu"))) Then
            Return (-1)
        End If

        ' Val turns the key text into a number before it is stored in a Short, so "07" gives 7;
        ' the key has already been proved numeric above.
        cleassu = Val(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("clesecuassu")))
        If controlecleassure(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("secuassu")), cleassu) < 0 Then
            Return (-1)
        End If


        ' The identification type must be "A" or "B". Under Option Compare Text, "a" and "b" pass
        ' as well.
        If (videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("typeimmat")) = "") Or (
                                                                                         (videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("typeimmat")) <> "A") And (videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("typeimmat")) <> "B")) Then
            MsgBox("Type immatriculation invalide")
            Return (-1)
        End If

        Return (0)


    End Function
    '=================================================================
    Public Sub db_dyna_add_patient(indpati As Integer)
        '=================================================================
        ' Création du patient
        ' Sortie: noidpat
        Dim dbsql1 As String = "select max (identifiant) as [maxid] from patient"
        ' Creates a patient record. The new key is max(identifiant) + 1, so a table whose highest
        ' key is 41 yields 42, and an empty table, where max is Null, yields 1. val_patient and
        ' ajout_patient_xml start an empty table at 0 instead. The key is kept in both noidpat and
        ' identpatient for later callers, and dyna_patient must already be an updatable recordset
        ' on the patient table.
        Teleservices.Vitale_declaration.snap_patient = base_patient.OpenRecordset(dbsql1, RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        If IsDBNull(Teleservices.Vitale_declaration.snap_patient.Fields("maxid").Value) Then
            'le 1 est suppose reserve
            Teleservices.Vitale_declaration.noidpat = 1
        Else
            Teleservices.Vitale_declaration.snap_patient.MoveFirst()
            Teleservices.Vitale_declaration.noidpat = Teleservices.Vitale_declaration.snap_patient.Fields("maxid").Value + 1
        End If
        Teleservices.Vitale_declaration.identpatient = Teleservices.Vitale_declaration.noidpat
        ' The snapshot used to read the maximum is released before AddNew starts on dyna_patient.
        Teleservices.Vitale_declaration.snap_patient.Close()
        Teleservices.Vitale_declaration.snap_patient = Nothing
        '-----------------------------------------------------------------------------
        ' Ajout des informations a partir du volet vitale
        Teleservices.Vitale_declaration.dyna_patient.AddNew()
        ' The key is written explicitly from noidpat, and before the filler runs, because
        ' mise_a_jour_champs_patient reads identifiant back to select and rebuild this patient's
        ' periodecodecouv rows.
        Teleservices.Vitale_declaration.dyna_patient.Fields("identifiant").Value = Teleservices.Vitale_declaration.noidpat
        'Toutes les informations sont annulées
        Teleservices.Vitale_declaration.dyna_patient.Fields("fcdnaiss").Value = -2147483640
        ' Each fc flag receives the same constant. val_patient and ajout_patient_xml write the
        ' same value and also set fcadresse, which this path leaves untouched.
        Teleservices.Vitale_declaration.dyna_patient.Fields("fcnom").Value = -2147483640
        Teleservices.Vitale_declaration.dyna_patient.Fields("fcprenom").Value = -2147483640
        Teleservices.Vitale_declaration.dyna_patient.Fields("fclnaiss").Value = -2147483640
        Teleservices.Vitale_declaration.dyna_patient.Fields("fctel").Value = -2147483640
        Teleservices.Vitale_declaration.dyna_patient.Fields("fctelp").Value = -2147483640
        Teleservices.Vitale_declaration.dyna_patient.Fields("fcville").Value = -2147483640
        Teleservices.Vitale_declaration.dyna_patient.Fields("fccp").Value = -2147483640
        Teleservices.Vitale_declaration.dyna_patient.Fields("fcsecu").Value = -2147483640
        ' The filler runs between AddNew and Update, so every field it writes belongs to the new
        ' record and is saved by the single Update below.
        Call mise_a_jour_champs_patient(indpati)
        'renseignement de la date de creation avec la date du jour

        Teleservices.Vitale_declaration.dyna_patient.Fields("datecre").Value = Now.ToString("dd/MM/yyyy")
        ' Update saves the new record. MoveFirst then puts the cursor on the first record of the
        ' recordset, instead of leaving it wherever it was before AddNew.
        Teleservices.Vitale_declaration.dyna_patient.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
        Teleservices.Vitale_declaration.dyna_patient.MoveFirst()

    End Sub
    '=====================================================================
    Public Sub db_dyna_upd_patient(ByRef indpati As Object)
        '=========================================================================
        Teleservices.Vitale_declaration.dyna_patient.MoveFirst()
        ' Edits the first record of dyna_patient, so the recordset must hold only the patient to
        ' change, for example after rechercher_patient_vitale found a single match. The filler
        ' then writes the fields and Update saves them.
        Teleservices.Vitale_declaration.dyna_patient.Edit()
        Call mise_a_jour_champs_patient(indpati)
        '-----------------------------------------------------------------------------
        ' Mise a jour effective pour la base de données de patient
        Teleservices.Vitale_declaration.dyna_patient.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
    End Sub
    '=====================================================================
    Public Sub mise_a_jour_champs_patient(ByVal indpati As Integer)
        '=====================================================================
        ' Mise a jour de la base de données à partir d'un patient vitale
        ' assuré
        '-------------------------------------------------------
        Teleservices.Vitale_declaration.dyna_patient.Fields("secuassu").Value = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        ' Copies the insured block and beneficiary indpati of VITALE into the current dyna_patient
        ' record, which must be in AddNew or Edit mode; the caller performs the Update. It also
        ' rebuilds patient(indpati) and may rewrite the periodecodecouv rows, which it saves
        ' itself one row at a time.
        Teleservices.Vitale_declaration.dyna_patient.Fields("serievitale").Value = VITALE.assure.Fields(VITALE_NUMERO_SERIE)
        ' Sex is filled only while still Null and for the insured (qualité "00"), from the first
        ' character of the insured's number: "1" gives H, anything else gives F. A stored sex is
        ' never changed here.
        If IsDBNull(Teleservices.Vitale_declaration.dyna_patient.Fields("sEXE").Value) And VITALE.benef(indpati).Fields(VITALE_QUALITE) = "00" Then
            If Left(VITALE.assure.Fields(VITALE_NUMERO_IMMAT), 1) = "1" Then
                Teleservices.Vitale_declaration.dyna_patient.Fields("sEXE").Value = "H"
            Else
                Teleservices.Vitale_declaration.dyna_patient.Fields("sEXE").Value = "F"
            End If
        End If
        ' The key is padded to two digits, so "7" is stored as "07".
        Teleservices.Vitale_declaration.dyna_patient.Fields("clesecuassu").Value = VITALE.assure.Fields(VITALE_CLE_MATRICULE).PadLeft(2, "0"c)
        Teleservices.Vitale_declaration.dyna_patient.Fields("typeimmat").Value = VITALE.assure.Fields(VITALE_TYPE_IDENTIFICATION)
        Teleservices.Vitale_declaration.dyna_patient.Fields("regime").Value = VITALE.assure.Fields(VITALE_CODE_REGIME)
        Teleservices.Vitale_declaration.dyna_patient.Fields("centregest").Value = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
        Teleservices.Vitale_declaration.dyna_patient.Fields("caissegest").Value = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
        Teleservices.Vitale_declaration.dyna_patient.Fields("codegestion").Value = VITALE.assure.Fields(VITALE_CODE_GESTION)

        'anomalie 689
        '###################################
        Teleservices.Vitale_declaration.dyna_patient.Fields("nomassu").Value = VITALE.benef(1).Fields(VITALE_NOM_PATRO)

        ' The prénom of the insured is only rewritten when it differs ignoring case, so a stored
        ' value that differs from the card only in case keeps its stored form.
        If (UCase(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("prenomassu"))) <> UCase(VITALE.benef(1).Fields(VITALE_PRENOM))) Then
            Teleservices.Vitale_declaration.dyna_patient.Fields("prenomassu").Value = VITALE.benef(1).Fields(VITALE_PRENOM)
        End If
        '###################################

        Teleservices.Vitale_declaration.dyna_patient.Fields("codald").Value = VoirALD_maj(indpati, _
                                                                                VITALE.benef(indpati).Fields(VITALE_ALD), _
                                                                                date_de_reference_AMO, _
                                                                                date_de_reference_AMO)


        ' The twin rank is copied as read from the card.
        Teleservices.Vitale_declaration.dyna_patient.Fields("ranggem").Value = VITALE.benef(indpati).Fields(VITALE_RANG_GEMELLAIRE)
        ' The beneficiary's own number is written only for quality "00", as the 13-character
        ' insured number followed by its key. For any other quality the stored secu is kept.
        If VITALE.benef(indpati).Fields(VITALE_QUALITE) = "00" Then
            Teleservices.Vitale_declaration.dyna_patient.Fields("secu").Value = VITALE.assure.Fields(VITALE_NUMERO_IMMAT) & _
            VITALE.assure.Fields(VITALE_CLE_MATRICULE)
        End If
        Teleservices.Vitale_declaration.dyna_patient.Fields("qualite").Value = VITALE.benef(indpati).Fields(VITALE_QUALITE)
        ' The billing situation comes from getCodeSituation, with indpati narrowed to Short.
        Teleservices.Vitale_declaration.dyna_patient.Fields("situationfactu").Value = getCodeSituation(CShort(indpati), VITALE.benef(indpati).Fields(VITALE_SITUATION))
        'situation pour la facturation TLA
        Teleservices.Vitale_declaration.dyna_patient.Fields("tla_typecontexte").Value = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("tla_typecontexte"))
        Teleservices.Vitale_declaration.dyna_patient.Fields("tla_accidentdc").Value = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("tla_accidentdc"))
        Teleservices.Vitale_declaration.dyna_patient.Fields("tla_noacctrav").Value = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("tla_noacctrav"))
        Teleservices.Vitale_declaration.dyna_patient.Fields("tla_zoneamc").Value = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("tla_zoneamc"))

        'recuperation des informations de la Carte Vitale*******************
        If VITALE_MODE_TLA Then
            ' tla_recup records whether this save came from a read in VITALE_MODE_TLA.
            ' ok_dechargement_tla refuses a TLA invoice when it is False and no card is present.
            Teleservices.Vitale_declaration.dyna_patient.Fields("tla_recup").Value = True
            If VITALE_TYPE_LECTURE = 2 Then
                ' Only with reading type 2 and at least one period are this patient's
                ' periodecodecouv rows deleted and rebuilt from percc(1) to percc(nbpercc). With
                ' zero periods the old rows stay untouched.
                If VITALE.cbenef(indpati).nbpercc > 0 Then
                    ' nettoyage de la table periodecodecouv
                    Dim dbsql4 As String
                    ' The rows are selected by identifiant, which is why db_dyna_add_patient sets
                    ' the key before calling this routine.
                    dbsql4 = "select * from periodecodecouv where idpatient=" & Trim(Teleservices.Vitale_declaration.dyna_patient.Fields("identifiant").Value)
                    Dim snap_perioc As Recordset
                    ' The same dynaset serves to delete the old rows and to add the new ones.
                    ' After the delete loop it sits at EOF, which does not stop AddNew.
                    snap_perioc = base_patient.OpenRecordset(dbsql4, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                    While Not snap_perioc.EOF
                        snap_perioc.Delete()
                        snap_perioc.MoveNext()
                    End While
                    Dim compteur As Integer
                    For compteur = 1 To VITALE.cbenef(indpati).nbpercc
                        snap_perioc.AddNew()
                        snap_perioc.Fields("idpatient").Value = Teleservices.Vitale_declaration.dyna_patient.Fields("identifiant").Value
                        ' Each period holds start, end, ALD code and situation code in fields 0 to
                        ' 3. An empty start or end date is stored as Null, and any other value
                        ' goes through cvdatejjmmaaaa.
                        If VITALE.cbenef(indpati).percc(compteur).Fields(0) = "" Then
                            snap_perioc.Fields("datedebut").Value = System.DBNull.Value
                        Else
                            snap_perioc.Fields("datedebut").Value = cvdatejjmmaaaa(VITALE.cbenef(indpati).percc(compteur).Fields(0))
                        End If
                        If VITALE.cbenef(indpati).percc(compteur).Fields(1) = "" Then
                            snap_perioc.Fields("datefin").Value = System.DBNull.Value
                        Else
                            snap_perioc.Fields("datefin").Value = cvdatejjmmaaaa(VITALE.cbenef(indpati).percc(compteur).Fields(1))
                        End If

                        snap_perioc.Fields("codeald").Value = VITALE.cbenef(indpati).percc(compteur).Fields(2)
                        snap_perioc.Fields("codesitu").Value = VITALE.cbenef(indpati).percc(compteur).Fields(3)
                        snap_perioc.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
                    Next
                    snap_perioc.Close()
                End If
            End If

        Else
            Teleservices.Vitale_declaration.dyna_patient.Fields("tla_recup").Value = False
        End If


        ' With reading type 2, the complementary data comes from Strfse.facfse.ident.cc. The
        ' member number is written only when a contract is present and voirdroitscomp answers "O".
        ' The other eight fields are always overwritten: the contract is right-trimmed and the
        ' domain fully trimmed.
        If VITALE_TYPE_LECTURE = 2 Then

            If Strfse.facfse.ident.cc.contrat <> "" And
                vbcartevitale.voirdroitscomp(indpati, date_de_reference_AMC, Strfse.facfse.ident.en_AME, Date.MinValue) = "O" Then
                Teleservices.Vitale_declaration.dyna_patient.Fields("noadhermut").Value = Strfse.facfse.ident.cc.noadherent
            End If
            Teleservices.Vitale_declaration.dyna_patient.Fields("identmutuelle").Value = Microsoft.VisualBasic.RTrim(Strfse.facfse.ident.cc.contrat)
            Teleservices.Vitale_declaration.dyna_patient.Fields("hotegestionnaireAMC").Value = Strfse.facfse.ident.cc.hote
            Teleservices.Vitale_declaration.dyna_patient.Fields("traitementAMC").Value = Strfse.facfse.ident.cc.indictrt
            Teleservices.Vitale_declaration.dyna_patient.Fields("domaineAMC").Value = Trim(Strfse.facfse.ident.cc.domaine)
            Teleservices.Vitale_declaration.dyna_patient.Fields("routagefluxAMC").Value = Strfse.facfse.ident.cc.Routage
            Teleservices.Vitale_declaration.dyna_patient.Fields("aiguillageSTS").Value = Strfse.facfse.ident.cc.aiguillage
            Teleservices.Vitale_declaration.dyna_patient.Fields("noamc").Value = Strfse.facfse.ident.cc.numeroAMC
            Teleservices.Vitale_declaration.dyna_patient.Fields("noassureAMC").Value = Strfse.facfse.ident.cc.identifiantassureAMC
        Else
            ' For other reading types, the mutual fields come from the card and the rights answer
            ' comes from voirdroitscomp. The member number is copied only outside TLA mode, when
            ' it is non-empty and the rights answer is "O"; otherwise the stored number is kept.
            Teleservices.Vitale_declaration.dyna_patient.Fields("identmutuelle").Value = VITALE.benef(indpati).Fields(VITALE_COMPL_MUTUELLE)
            Teleservices.Vitale_declaration.dyna_patient.Fields("droitsmutuelle").Value = vbcartevitale.voirdroitscomp(indpati, date_de_reference_AMC, Strfse.facfse.ident.en_AME, Date.MinValue)
            Teleservices.Vitale_declaration.dyna_patient.Fields("garantiesmutuelle").Value = VITALE.benef(indpati).Fields(VITALE_COMPL_GARANTIES)
            If Not VITALE_MODE_TLA Then
                If Strfse.facfse.ident.cc.noadherent <> "" And
                    vbcartevitale.voirdroitscomp(indpati, date_de_reference_AMC, Strfse.facfse.ident.en_AME, Date.MinValue) = "O" Then

                    Teleservices.Vitale_declaration.dyna_patient.Fields("noadhermut").Value = Strfse.facfse.ident.cc.noadherent
                End If

            End If

            Teleservices.Vitale_declaration.dyna_patient.Fields("garantiesmutuelle").Value = VITALE.benef(indpati).Fields(VITALE_COMPL_GARANTIES)

        End If

        ' patient(indpati) is rebuilt from the card. nomNaissance takes the patronymic, and nom
        ' takes the usual name, or the patronymic when no usual name is given.
        patient(indpati).nomNaissance = VITALE.benef(indpati).Fields(VITALE_NOM_PATRO)
        patient(indpati).prenom = VITALE.benef(indpati).Fields(VITALE_PRENOM)
        patient(indpati).nom = VITALE.benef(indpati).Fields(VITALE_NOM_USUEL)
        If patient(indpati).nom.Length = 0 Then patient(indpati).nom = patient(indpati).nomNaissance
        ' The address is ADRESSE followed by ADRESSE2, ADRESSE3 and ADRESSE4, each added on a new
        ' CRLF line only when it is not blank.
        patient(indpati).adresse = VITALE.benef(indpati).Fields(VITALE_ADRESSE)
        If Trim(VITALE.benef(indpati).Fields(VITALE_ADRESSE2)) <> "" Then patient(indpati).adresse = patient(indpati).adresse & vbCrLf & VITALE.benef(indpati).Fields(VITALE_ADRESSE2)
        If Trim(VITALE.benef(indpati).Fields(VITALE_ADRESSE3)) <> "" Then patient(indpati).adresse = patient(indpati).adresse & vbCrLf & VITALE.benef(indpati).Fields(VITALE_ADRESSE3)
        If Trim(VITALE.benef(indpati).Fields(VITALE_ADRESSE4)) <> "" Then patient(indpati).adresse = patient(indpati).adresse & vbCrLf & VITALE.benef(indpati).Fields(VITALE_ADRESSE4)
        If Trim(VITALE.benef(indpati).Fields(VITALE_ADRESSE5)) <> "" Then
            ' ADRESSE5 is taken as "cp town" when its first five characters are numeric and
            ' greater than 1000. "31000 TOULOUSE" gives cp "31000" and ville " TOULOUSE", keeping
            ' the leading space. Any other shape, such as "00999 X" or a line of text, is appended
            ' as one more address line, and cp and ville then keep their earlier values.
            If IsNumeric(Left(VITALE.benef(indpati).Fields(VITALE_ADRESSE5), 5)) Then
                If Left(VITALE.benef(indpati).Fields(VITALE_ADRESSE5), 5) > 1000 Then
                    patient(indpati).cp = Left(VITALE.benef(indpati).Fields(VITALE_ADRESSE5), 5)
                    patient(indpati).ville = Right(VITALE.benef(indpati).Fields(VITALE_ADRESSE5), Len(VITALE.benef(indpati).Fields(VITALE_ADRESSE5)) - 5)

                Else
                    patient(indpati).adresse = patient(indpati).adresse & vbCrLf & VITALE.benef(indpati).Fields(VITALE_ADRESSE5)
                End If
            Else
                patient(indpati).adresse = patient(indpati).adresse & vbCrLf & VITALE.benef(indpati).Fields(VITALE_ADRESSE5)
            End If
        End If
        ' The 12-character card date yyyyMMdd0000 is rearranged by position (characters 7-8 day,
        ' 5-6 month, 1-4 year) into dd/MM/yyyy.
        patient(indpati).datenais = Mid(VITALE.benef(indpati).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(indpati).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(indpati).Fields(VITALE_DATE_NAISSANCE), 1, 4)

        ' The insured person's address is copied only when patient(indpati).qualite is "00" and an
        ' address exists. That quality is read from the patient array, which this routine does not
        ' set, so the caller must have filled it.
        If patient(indpati).qualite = "00" Then
            If patient(indpati).adresse <> "" Then
                Teleservices.Vitale_declaration.dyna_patient.Fields("adresseassu").Value = patient(indpati).adresse
                Teleservices.Vitale_declaration.dyna_patient.Fields("cpassu").Value = patient(indpati).cp
                Teleservices.Vitale_declaration.dyna_patient.Fields("villeassu").Value = patient(indpati).ville
            End If
        End If

        '-----------------------------------------------------------------------------
        ' Recuperation d'informations patient
        'fiche 1204
        If Strfse.facfse.ident.patientmedecinreferent Then
            ' With the referring-doctor flag set, conventionreferent takes the third field of
            ' bloc1cps.
            Teleservices.Vitale_declaration.dyna_patient.Fields("conventionreferent").Value = bloc1cps.Fields(2)
        End If

        ' nom, nomjf and prénom are written only when they differ ignoring case, so stored
        ' capitalisation survives a card that differs only in case. A new prénom is stored
        ' capitalised: "JEAN-PAUL" becomes "Jean-paul".
        If UCase(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("nom"))) <> UCase(patient(indpati).nom) Then
            Teleservices.Vitale_declaration.dyna_patient.Fields("nom").Value = patient(indpati).nom
        End If
        If UCase(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("nomjf"))) <> UCase(patient(indpati).nomNaissance) Then
            Teleservices.Vitale_declaration.dyna_patient.Fields("nomjf").Value = patient(indpati).nomNaissance
        End If
        If UCase(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("prenom"))) <> UCase(patient(indpati).prenom) Then
            Teleservices.Vitale_declaration.dyna_patient.Fields("prenom").Value = Left(patient(indpati).prenom, 1).ToUpper & Right(patient(indpati).prenom, patient(indpati).prenom.Length - 1).ToLower
        End If
        ' datenais built above is 10 characters whenever the card date has at least 8, so
        ' datelunaire then receives the first 8 characters of the card date.
        If Microsoft.VisualBasic.Len(patient(indpati).datenais) >= 8 Then
            Teleservices.Vitale_declaration.dyna_patient.Fields("datelunaire").Value = Left(VITALE.benef(indpati).Fields(VITALE_DATE_NAISSANCE), 8)
        End If
        '******************validation xp. correction de bug 11/08/09*******************
        If IsDate(patient(indpati).datenais) Then
            Teleservices.Vitale_declaration.dyna_patient.Fields("dnaiss").Value = CDate(patient(indpati).datenais).ToString("dd/MM/yyyy")
        End If

        '******************************************************************************
        If videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("adresse")) = "" Then
            If patient(indpati).adresse <> "" Then
                Teleservices.Vitale_declaration.dyna_patient.Fields("adresse").Value = patient(indpati).adresse
                If Trim(patient(indpati).cp) <> "" Then
                    Teleservices.Vitale_declaration.dyna_patient.Fields("cp").Value = patient(indpati).cp
                    Teleservices.Vitale_declaration.dyna_patient.Fields("ville").Value = patient(indpati).ville
                End If
            End If
        End If

        ' datemaj is stamped on every call, even if no other field changed.
        Teleservices.Vitale_declaration.dyna_patient.Fields("datemaj").Value = Now.ToString("dd/MM/yyyy")
        '10/09/2002
        Select Case patient(indpati).qualite
            Case "04"
                Teleservices.Vitale_declaration.dyna_patient.Fields("lienassu").Value = 2
            Case "02"
                Teleservices.Vitale_declaration.dyna_patient.Fields("lienassu").Value = 0
            Case "03"
                Teleservices.Vitale_declaration.dyna_patient.Fields("lienassu").Value = 0
            Case "05"
                Teleservices.Vitale_declaration.dyna_patient.Fields("lienassu").Value = 0
            Case "08"
                Teleservices.Vitale_declaration.dyna_patient.Fields("lienassu").Value = 0
            Case "00"
                Teleservices.Vitale_declaration.dyna_patient.Fields("lienassu").Value = ""
            Case "09"
                Teleservices.Vitale_declaration.dyna_patient.Fields("lienassu").Value = 3

        End Select
        'fin 10/09/2002

    End Sub

    '=================================================================
    Public Sub val_patient(ByVal identPatient As Integer)
        '=================================================================
        Dim idpat As Integer
        ' Saves the patient being edited or creates a new one. With an identifier of 0 or more and
        ' modpatient set, that record is edited inside a DBEngine transaction, filled by
        ' maj_donnees_patient, saved, and the routine returns. When that record is missing or
        ' modpatient is 0, control falls through to creation, which runs only when suppatient is 0
        ' and noupatient is set.
        Dim dbsql As String

        If identPatient > -1 Then
            If modpatient <> 0 Then
                dbsql = "select * from patient where identifiant=" & CStr(identPatient)
                db_dyna_patient(dbsql)
                ' EOF and BOF together mean the query found nothing, so an unknown identifier
                ' skips the edit and falls through to the creation path.
                If Not (dyna_patient.EOF And dyna_patient.BOF) Then
                    dyna_patient.MoveFirst()
                    dyna_patient.Edit()
                    DAODBEngine_definst.BeginTrans()


                    interface_librairie.maj_donnees_patient()
                    dyna_patient.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
                    DAODBEngine_definst.CommitTrans()
                    Exit Sub
                End If
            End If
        End If
        '-----------------------------------------------------------------------------
        ' Initialisation de nouveaux patients
        If suppatient = 0 And noupatient <> 0 Then
            ' The new key is max(identifiant) + 1, or 0 when the table is empty, so the first
            ' patient created here gets 0, unlike db_dyna_add_patient.
            Dim dbsql1 As String = "select max (identifiant) as [maxid] from patient"
            Dim sc_patient As Recordset
            sc_patient = base_patient.OpenRecordset(dbsql1, RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
            If IsDBNull(sc_patient.Fields("maxid").Value) Then
                idpat = 0
            Else
                sc_patient.MoveFirst()
                idpat = sc_patient.Fields("maxid").Value + 1
            End If
            sc_patient.Close()
            sc_patient = Nothing
            dbsql1 = "select * from patient where identifiant=" & Microsoft.VisualBasic.Trim(Str(idpat))
            db_dyna_patient(dbsql1)
            ' The record is created only if no row already has the new key. Afterwards
            ' dyna_patient is reopened on it, so callers find the new patient current.
            If dyna_patient.EOF And dyna_patient.BOF Then
                ' The transaction is skipped when the clinadent key in section General of the
                ' tcecini file reads 1; any other value, or an absent key (default 0), wraps the
                ' insert in BeginTrans and CommitTrans.
                If (1 <> GetPrivateProfileInt("General", "clinadent", 0, tcecini)) Then
                    DAODBEngine_definst.BeginTrans()
                End If
                dyna_patient.AddNew()
                dyna_patient.Fields("identifiant").Value = idpat
                dyna_patient.Fields("fcnom").Value = -2147483640
                dyna_patient.Fields("fcprenom").Value = -2147483640
                ' This path also flags fcadresse, which db_dyna_add_patient does not set.
                dyna_patient.Fields("fcadresse").Value = -2147483640
                dyna_patient.Fields("fccp").Value = -2147483640
                dyna_patient.Fields("fcville").Value = -2147483640
                dyna_patient.Fields("fctel").Value = -2147483640
                dyna_patient.Fields("fctelp").Value = -2147483640
                dyna_patient.Fields("fcsecu").Value = -2147483640
                dyna_patient.Fields("fcdnaiss").Value = -2147483640
                ' maj_donnees_patient fills the new record between AddNew and Update, so its
                ' values are saved together with the key and flags.
                interface_librairie.maj_donnees_patient()
                dyna_patient.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
                If (1 <> GetPrivateProfileInt("General", "clinadent", 0, tcecini)) Then
                    DAODBEngine_definst.CommitTrans()
                End If
                dbsql1 = "select * from patient where identifiant=" & Microsoft.VisualBasic.Trim(Str(idpat))
                Call db_dyna_patient(dbsql1)
            End If
        End If
    End Sub

    Public Function get_donnees_complementaire_base_patient() As infosComplementairesBase

        ' Returns Nothing when dyna_patient is empty; otherwise it reads the current record
        ' without moving it. Member number, domain, routing and host are trimmed, and the other
        ' fields pass through videsinull.
        If dyna_patient.EOF And dyna_patient.BOF Then
            Return Nothing
        End If
        Dim infosBase As infosComplementairesBase
        infosBase = New infosComplementairesBase
        infosBase.Num_OrganismeComplementaire = videsinull(dyna_patient.Fields("identmutuelle"))
        infosBase.Debut = videsinull(dyna_patient.Fields("datedebutcomp"))
        infosBase.Fin = videsinull(dyna_patient.Fields("datefinmutuelle"))
        infosBase.numAdherent = Trim(videsinull(dyna_patient.Fields("noadhermut")))
        infosBase.domaineAMC = Trim(videsinull(dyna_patient.Fields("domaineAMC")))
        infosBase.routageAMC = Trim(videsinull(dyna_patient.Fields("routagefluxAMC")))
        infosBase.IndicateurDeTraitement = videsinull(dyna_patient.Fields("traitementAMC"))
        infosBase.AiguillageSTS = videsinull(dyna_patient.Fields("aiguillageSTS"))
        infosBase.hotegestionnaireAMC = Trim(videsinull(dyna_patient.Fields("hotegestionnaireAMC")))
        infosBase.conventionreferent = videsinull(dyna_patient.Fields("conventionreferent"))
        Return infosBase
    End Function
    '=================================================================
    Public Sub db_dyna_patient(ByRef dbsqlstr As String)
        '=================================================================
        ' Ouverture du snaphot patient
        If Not (dyna_patient Is Nothing) Then
            ' Only one patient recordset is kept open: the previous one is closed before the new
            ' query replaces it. The query is opened as a dynaset so that callers can Edit or
            ' AddNew on the result.
            dyna_patient.Close()
            dyna_patient = Nothing
        End If
        Teleservices.Vitale_declaration.dyna_patient = base_patient.OpenRecordset(dbsqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
    End Sub
    ''' <summary>
    ''' The patient's birth date as the search lists show it. Without a usable dnaiss, an
    ''' eight-character datelunaire is shown as dd/MM/yyyy; anything else shows "??/??/????".
    ''' </summary>
    Private Function dateNaissanceAffichee() As String
        If Len(videsinull(dyna_patient.Fields("dnaiss"))) = 0 Or (Not IsDate(videsinull(dyna_patient.Fields("dnaiss")))) Then
            If Len(videsinull(dyna_patient.Fields("datelunaire"))) = 8 Then
                ' Characters 7-8 of datelunaire give the day, 5-6 the month and 1-4 the year,
                ' which turns the yyyyMMdd text into dd/MM/yyyy.
                Return Mid(dyna_patient.Fields("datelunaire").Value, 7, 2) & "/" & Mid(dyna_patient.Fields("datelunaire").Value, 5, 2) & "/" & Left(dyna_patient.Fields("datelunaire").Value, 4)
            Else
                Return "??/??/????"
            End If
        Else
            Return CDate(dyna_patient.Fields("dnaiss").Value).ToString("dd/MM/yyyy")
        End If
    End Function
    '=================================================================
    Public Function getListePatients(ByVal critereRecherche As String) As List(Of String)
        '=================================================================
        'Recupération de l'ensemble des patients de la base de données
        Dim retourListePatients As New List(Of String)
        '--------------------------------------
        ' Patient
        Dim dbsql1 As String
        '-----------------------------
        'Test s'il s'agit du nom de famille ou du nom et pnom

        listeIdentifiantsPatients.Clear()
        ' The SQL depends on the criterion. An empty criterion lists all patients. Text without a
        ' space matches as a prefix, with the * wildcard, on nom, nomjf or nomassu, or exactly on
        ' secu. Text with a space also tries a name and prénom pair, split at the last space.
        If critereRecherche = "" Then
            dbsql1 = "select * from patient order by nom, prenom"
        Else
            If InStrRev(critereRecherche, " ", -1, CompareMethod.Text) = 0 Then
                '-- modif 31/01/2011 ajout condition ou nomassurer
                dbsql1 = "select * from patient where nom like '" & trtaccentforlike(epuresql(critereRecherche)) & "*' or nomjf like '" & trtaccentforlike(epuresql(critereRecherche)) & "*' or secu='" & epuresql(critereRecherche) & "' or nomassu like '" & trtaccentforlike(epuresql(critereRecherche)) & "*' order by nom, prenom"
            Else
                ' The split uses the last space, so "DE LA TOUR MARIE" gives nom "DE LA TOUR" and
                ' prénom "MARIE", each matched as a prefix on the patient or on the insured.
                Dim nom As String = trtaccentforlike(Microsoft.VisualBasic.Left(epuresql(critereRecherche), InStrRev(critereRecherche, " ", -1, CompareMethod.Text) - 1))
                Dim prenom As String = trtaccentforlike(Microsoft.VisualBasic.Right(epuresql(critereRecherche), Len(epuresql(critereRecherche)) - InStrRev(critereRecherche, " ", -1, CompareMethod.Text)))
                dbsql1 = "select * from patient where nom like '" & trtaccentforlike(epuresql(critereRecherche)) & "*' or secu='" & epuresql(critereRecherche) & "' or nomassu like '" & trtaccentforlike(epuresql(critereRecherche)) & "*' or (nom like '" & nom & "*' and prenom like '" & prenom & "*') or (nomassu like '" & nom & "*' and prenomassu like '" & prenom & "*') order by nom, prenom"
            End If

        End If
        ' This replaces the shared dyna_patient, so after a search the current patient is
        ' whichever record the loop last reached. Code that relies on a selected patient must open
        ' it again, for example with selectionnerPatientCourantBaseSiPresent.
        db_dyna_patient(dbsql1)
        If Not (dyna_patient.EOF And dyna_patient.BOF) Then
            Dim longnom As Integer
            Dim epanom As String
            Dim datestr As String
            dyna_patient.MoveFirst()
            While Not dyna_patient.EOF
                ' Padding after the name depends on its length: none for an empty name gives 35
                ' spaces, up to 8 characters gives 20, up to 15 gives 5, and longer names get
                ' none. "MARTIN" (6) is therefore followed by 20 spaces, then a tab and the
                ' prénom, after the date and four spaces.
                longnom = Len(dyna_patient.Fields("nom").Value)
                If longnom = 0 Then
                    epanom = Space(35)
                ElseIf longnom <= 8 Then
                    epanom = Space(20)
                ElseIf longnom <= 15 Then
                    epanom = Space(5)
                Else
                    epanom = ""
                End If
                datestr = dateNaissanceAffichee()
                ' The check runs before each add, so the list stops at 32761 lines with a message.
                ' The identifier list is filled in the same iteration and stays the same length.
                If retourListePatients.Count > 32760 Then
                    Cursor.Current = Cursors.Default
                    MsgBox("La liste a dépassé le maximum " & vbCrLf & "Elle n'est que partiellement chargée")
                    Exit While
                End If
                retourListePatients.Add(datestr & Space(4) & dyna_patient.Fields("nom").Value & epanom & Chr(9) & dyna_patient.Fields("prenom").Value)
                listeIdentifiantsPatients.Add(CInt(dyna_patient.Fields("identifiant").Value))
                dyna_patient.MoveNext()
            End While

            Return (retourListePatients)

        Else
            ' Runs only when the first query returned nothing. A criterion starting with a digit
            ' becomes a prefix search on secu, and anything else a prefix search on nom or nomassu
            ' alone.
            If Microsoft.VisualBasic.IsNumeric(Microsoft.VisualBasic.Left(critereRecherche, 1)) Then
                dbsql1 = "select * from patient where secu like'" & epuresql(critereRecherche) & "*' order by nom"
            Else
                dbsql1 = "select * from patient where nom like'" & trtaccentforlike(epuresql(critereRecherche)) & "*' or nomassu like '" & trtaccentforlike(epuresql(critereRecherche)) & "*' order by nom"
            End If
            db_dyna_patient(dbsql1)
            If Not (dyna_patient.EOF And dyna_patient.BOF) Then
                Dim longnom As Integer
                Dim epanom As String
                Dim datestr As String
                dyna_patient.MoveFirst()
                While Not dyna_patient.EOF
                    longnom = Len(dyna_patient.Fields("nom").Value)
                    If longnom = 0 Then
                        epanom = Space(35)
                    ElseIf longnom <= 8 Then
                        epanom = Space(20)
                    ElseIf longnom <= 15 Then
                        epanom = Space(5)
                    Else
                        epanom = ""
                    End If
                    datestr = dateNaissanceAffichee()

                    retourListePatients.Add(datestr & Space(4) & dyna_patient.Fields("nom").Value & epanom & Chr(9) & dyna_patient.Fields("prenom").Value)
                    listeIdentifiantsPatients.Add(CInt(dyna_patient.Fields("identifiant").Value))
                    dyna_patient.MoveNext()
                End While
                Return (retourListePatients)
            End If
        End If
        ' Reached with an empty list when both queries found nothing.
        Return (retourListePatients)
    End Function

    Public Function supprimerConfrere(ByVal nomOriente As String, ByVal prenomOriente As String) As Boolean
        Dim dbsql As String
        ' The name is upper-cased. With 15 or more characters a trailing * turns the match into a
        ' prefix match, and shorter names must match exactly; the prénom follows the same rule. An
        ' empty prénom matches only rows whose prénom is empty or Null.
        If prenomOriente = "" Then
            dbsql = "select * from confrere where nom like '" & epuresql(UCase(nomOriente)) & IIf(Len(nomOriente) >= 15, "*", "") & "' and (prenom = '' or prenom is null)"
        Else
            dbsql = "select * from confrere where nom like '" & epuresql(UCase(nomOriente)) & IIf(Len(nomOriente) >= 15, "*", "") & "' and prenom like '" & epuresql(UCase(prenomOriente)) & IIf(Len(prenomOriente) >= 15, "*", "") & "'"
        End If

        Dim sn_confrere As Recordset
        sn_confrere = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        ' Returns False with a message when no confrère matches, and also False when the user
        ' declines. True is returned only after the deletion.
        If sn_confrere.BOF And sn_confrere.EOF Then
            MsgBox("Confrère non trouvé !!")
            sn_confrere.Close()
            sn_confrere = Nothing
            Return False
        Else
            If MsgBox("Confirmez-vous la suppression du confrère " & nomOriente & " " & prenomOriente & vbCrLf & "ATTENTION TOUTES LES ASSOCIATIONS AVEC LES PATIENTS SERONT PERDUES !!!", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Every medtraitant link to the first matching confrère is deleted before that
                ' confrère row, so no link is left pointing to a removed confrère. Only the
                ' current row, the first match, is deleted.
                dbsql = "select * from medtraitant where identconfrere=" & Trim(Str(sn_confrere.Fields("identconfrere").Value))
                Dim snap_medtraitant As Recordset
                snap_medtraitant = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                If Not (snap_medtraitant.EOF And snap_medtraitant.BOF) Then
                    While Not (snap_medtraitant.EOF)
                        snap_medtraitant.Delete()
                        snap_medtraitant.MoveNext()
                    End While
                End If
                snap_medtraitant.Close()
                snap_medtraitant = Nothing
                sn_confrere.Delete()
                sn_confrere.Close()
                sn_confrere = Nothing
                nomOriente = ""
                prenomOriente = ""
                Return True
            End If
        End If
        sn_confrere.Close()
        sn_confrere = Nothing
        Return False

    End Function

    ''' <summary>
    ''' Name pair returned by getInfosOriente. That routine returns Nothing, not an empty instance,
    ''' when the confrère row is missing.
    ''' </summary>
    Public Class infoOriente
        Public nom As String
        Public prenom As String
    End Class

    '=================================================================
    Public Function getInfosOriente(ByVal indexListe As Integer) As infoOriente
        '=================================================================

        '---------------------------
        Dim dbsql1 As String
        Dim snapconfrere As Recordset
        '-----------------------------
        dbsql1 = "select * from confrere where identconfrere=" & Trim(Str(listeIdentifiantsOriente(indexListe)))
        snapconfrere = base_patient.OpenRecordset(dbsql1, RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        If snapconfrere.EOF = True Then
            snapconfrere.Close()
            snapconfrere = Nothing
            Return Nothing
        End If
        Dim enregOriente As infoOriente
        enregOriente = New infoOriente
        enregOriente.nom = videsinull(snapconfrere.Fields("nom"))
        enregOriente.prenom = videsinull(snapconfrere.Fields("prenom"))
        snapconfrere.Close()
        snapconfrere = Nothing
        Return enregOriente
    End Function
    '=================================================================
    Public Function getListeOriente(ByVal entree As String) As List(Of String)
        '=================================================================
        '---------------------------
        ' Patient
        Dim dbsql1 As String
        Dim snapconfrere As Recordset
        Dim retourListeOriente As New List(Of String)
        '-----------------------------
        dbsql1 = "select * from confrere where nom like '" & epuresql(entree) & "*' order by nom"
        snapconfrere = base_patient.OpenRecordset(dbsql1, RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        listeIdentifiantsOriente.Clear()
        If Not (snapconfrere.BOF And snapconfrere.EOF) Then
            While Not snapconfrere.EOF
                listeIdentifiantsOriente.Add(CInt(snapconfrere.Fields("identconfrere").Value))
                retourListeOriente.Add(videsinull(snapconfrere.Fields("nom")) & " " & videsinull(snapconfrere.Fields("prenom")))
                snapconfrere.MoveNext()
            End While
        End If
        snapconfrere.Close()
        snapconfrere = Nothing
        Return retourListeOriente
    End Function
    '=================================================================
    Public Sub majLibellePatientDegrade(ByVal indexLibelle As Integer, ByVal strLibelle As String, ByVal dateFin As String)
        '=================================================================
        ' Recherche si la libellé n'est pas degradé par la lecture TLA
        If indexLibelle <= -1 Then Exit Sub
        ' Exits without change on a negative index, when getIdentLibelle returns 0 or less, or
        ' when dyna_patient is empty. Otherwise the current record gets the label index, and a
        ' valid end date goes to datefincentpcent when the label contains "100" and to
        ' datefindroits otherwise.
        If getIdentLibelle(indexLibelle) <= 0 Then Exit Sub
        If dyna_patient.EOF And dyna_patient.BOF Then Exit Sub
        dyna_patient.Edit()
        dyna_patient.Fields("libellecartevitale").Value = indexLibelle
        If IsDate(dateFin) Then
            If InStr(strLibelle, "100", CompareMethod.Text) <> 0 Then
                dyna_patient.Fields("datefincentpcent").Value = CDate(dateFin)
            Else
                dyna_patient.Fields("datefindroits").Value = CDate(dateFin)
            End If
        End If
        dyna_patient.Update()
    End Sub
    ''' <summary>
    ''' The behaviour comes from the optionautmt key in section general of tcecini, default 3.
    ''' Option 1 links an existing confrère, option 2 creates the confrère if missing and links it,
    ''' option 3 compares with the current médecin traitant and asks before replacing, and option 4
    ''' only shows a message. Nothing happens when dyna_patient is empty.
    ''' </summary>
    Public Sub majautremt(ByVal nomOriente As String, ByVal prenomOriente As String)
        If Not (dyna_patient.EOF And dyna_patient.BOF) Then
            Select Case GetPrivateProfileInt("general", "optionautmt", 3, tcecini)
                Case 1
                    ' on recherche si le confrère existe
                    Dim dbsql As String
                    ' Exact match on the trimmed names, with single quotes doubled so that names
                    ' such as D'ARC stay inside the SQL string.
                    dbsql = "select * from confrere where nom='" & Replace(Trim(nomOriente), "'", "''") & "' and prenom='" & Replace(Trim(prenomOriente), "'", "''") & "'"
                    Dim sn_confrere As Recordset
                    sn_confrere = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
                    If Not (sn_confrere.EOF And sn_confrere.BOF) Then
                        ' on controle s'il y a déjà une association
                        dbsql = "select * from medtraitant where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and convention ='TRT'"
                        Dim sn_medtraitant As Recordset
                        sn_medtraitant = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                        ' Any existing TRT link for the patient, even one to a different confrère,
                        ' prevents a new link in options 1 and 2.
                        If sn_medtraitant.EOF And sn_medtraitant.BOF Then
                            sn_medtraitant.AddNew()
                            sn_medtraitant.Fields("identgene").Value = dyna_patient.Fields("identifiant").Value
                            sn_medtraitant.Fields("identconfrere").Value = sn_confrere.Fields("identconfrere").Value
                            sn_medtraitant.Fields("convention").Value = "TRT"
                            sn_medtraitant.Update()
                        End If
                        sn_medtraitant.Close()
                        sn_medtraitant = Nothing
                    End If
                    sn_confrere.Close()
                    sn_confrere = Nothing
                Case 2

                    Dim dbsql As String
                    dbsql = "select * from confrere where nom='" & Replace(Trim(nomOriente), "'", "''") & "' and prenom='" & Replace(Trim(prenomOriente), "'", "''") & "'"
                    Dim sn_confrere As Recordset
                    sn_confrere = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                    If sn_confrere.EOF And sn_confrere.BOF Then
                        ' A missing confrère is added by name, without an explicit key. Requery
                        ' runs the name query again, so the stored row becomes current and the
                        ' link below can read its identconfrere.
                        sn_confrere.AddNew()
                        sn_confrere.Fields("nom").Value = Trim(nomOriente)
                        sn_confrere.Fields("prenom").Value = Trim(prenomOriente)
                        sn_confrere.Fields("datemaj").Value = Now
                        sn_confrere.Update()
                        sn_confrere.Requery()
                    End If
                    ' on controle s'il y a déjà une association
                    dbsql = "select * from medtraitant where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and convention ='TRT'"
                    Dim sn_medtraitant As Recordset
                    sn_medtraitant = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                    If sn_medtraitant.EOF And sn_medtraitant.BOF Then
                        sn_medtraitant.AddNew()
                        sn_medtraitant.Fields("identgene").Value = dyna_patient.Fields("identifiant").Value
                        sn_medtraitant.Fields("identconfrere").Value = sn_confrere.Fields("identconfrere").Value
                        sn_medtraitant.Fields("convention").Value = "TRT"
                        sn_medtraitant.Update()
                    End If
                    sn_confrere.Close()
                    sn_confrere = Nothing
                    sn_medtraitant.Close()
                    sn_medtraitant = Nothing
                Case 3
                    Dim dbsql As String
                    ' Option 3 joins medtraitant to confrere to find the patient's current TRT
                    ' link together with its names.
                    dbsql = "select * from medtraitant inner join confrere on medtraitant.identconfrere=confrere.identconfrere where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and convention ='TRT'"
                    Dim sn_medtraitant As Recordset
                    ' on controle s'il y a déjà une association
                    sn_medtraitant = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

                    If sn_medtraitant.EOF And sn_medtraitant.BOF Then
                        'S'il n'y a pas de MT ancienne trouvé on verifie si dans la base il n'y a aucun MT
                        If videsinull(dyna_patient.Fields("convention")) = "" Then
                            'il n'y aucun médecin traitant de ce nom-> On peut le créer
                            creeautremt(nomOriente, prenomOriente)
                        Else
                            'Dans le cas où il n'y aucun MT dans la table médtraitant mais que celui-ci est present dans la base patient
                            ' La requête n'inclut donc pas ce MT
                            'La requête n'ayant pas trouvé le MT problement homonyme, il faut verifier qu'il y en n'en a pas dans la base
                            If (ucasejc(videsinull(dyna_patient.Fields("convention"))) = (ucasejc(Trim(nomOriente)) & " " & ucasejc(Trim(prenomOriente)))) _
                                Or (ucasejc(videsinull(dyna_patient.Fields("convention"))) = (ucasejc(Trim(nomOriente)) & "/" & ucasejc(Trim(prenomOriente)))) Then
                                'Cas de deux homonomes -> Pas de confirmation
                            Else
                                If MsgBox("Confirmez-vous le remplacement de Médecin Traitant : " & videsinull(dyna_patient.Fields("convention")) & " par " & Trim(nomOriente) & " " & Trim(prenomOriente), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    dyna_patient.Edit()
                                    dyna_patient.Fields("convention").Value = ""
                                    dyna_patient.Update()
                                    creeautremt(nomOriente, prenomOriente)
                                End If
                            End If
                        End If

                    Else
                        ' If the linked confrère already has the given trimmed names, nothing
                        ' changes. Otherwise, after confirmation, every TRT row of the join is
                        ' cleared, starting from the first row, before creeautremt adds or flags
                        ' the new link.
                        If videsinull(sn_medtraitant.Fields("nom")) = Trim(nomOriente) And videsinull(sn_medtraitant.Fields("prenom")) = Trim(prenomOriente) Then
                            ' on vérifie si c'est les mêmes confrères
                        Else
                            If MsgBox("Confirmez-vous le remplacement de Médecin Traitant : " & videsinull(sn_medtraitant.Fields("nom")) & " " & videsinull(sn_medtraitant.Fields("prenom")) & " par " & Trim(nomOriente) & " " & Trim(prenomOriente), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                While Not sn_medtraitant.EOF
                                    If videsinull(sn_medtraitant.Fields("convention")) = "TRT" Then
                                        sn_medtraitant.Edit()
                                        sn_medtraitant.Fields("convention").Value = ""
                                        sn_medtraitant.Update()
                                    End If
                                    sn_medtraitant.MoveNext()
                                End While
                                creeautremt(nomOriente, prenomOriente)
                            End If
                        End If
                    End If
                    sn_medtraitant.Close()
                    sn_medtraitant = Nothing

                Case 4
                    MsgBox(" a faire")
            End Select
        End If

    End Sub


    Public Sub creeautremt(ByVal nomOriente As String, ByVal prenomOriente As String)
        Dim dbsql As String
        ' Looks up the confrère by upper-cased, trimmed names. A missing one is created with key
        ' max(identconfrere) + 1, so 12 becomes 13, or 1 when the table is empty. Requery then
        ' makes the new row current so its key can be used for the link.
        dbsql = "select * from confrere where nom='" & Replace(ucasejc(Trim(nomOriente)), "'", "''") & "' and prenom='" & Replace(ucasejc(Trim(prenomOriente)), "'", "''") & "'"
        Dim sn_confrere As Recordset
        sn_confrere = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If sn_confrere.EOF And sn_confrere.BOF Then
            dbsql = "select max(identconfrere) as [maxid] from confrere"
            Dim sn_ident As Recordset
            Dim idMaxPatient As Integer
            sn_ident = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
            If sn_ident.EOF And sn_ident.BOF Then
                idMaxPatient = 1
            ElseIf IsDBNull(sn_ident.Fields("maxid").Value) Then
                idMaxPatient = 1
            Else
                idMaxPatient = sn_ident.Fields("maxid").Value + 1
            End If
            sn_ident.Close()
            sn_ident = Nothing
            sn_confrere.AddNew()
            sn_confrere.Fields("nom").Value = ucasejc(Trim(nomOriente))
            sn_confrere.Fields("prenom").Value = ucasejc(Trim(prenomOriente))
            sn_confrere.Fields("datemaj").Value = Now
            sn_confrere.Fields("identconfrere").Value = idMaxPatient
            sn_confrere.Update()
            sn_confrere.Requery()
        End If
        Dim sn_medtraitant As Recordset
        ' The patient must be current in dyna_patient. An existing link to this confrère is
        ' re-flagged TRT; otherwise a new TRT link is added. Links to other confrères are not
        ' touched here.
        dbsql = "select * from medtraitant where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and identconfrere=" & ucasejc(Trim(Str(sn_confrere.Fields("identconfrere").Value)))
        sn_medtraitant = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If sn_medtraitant.EOF And sn_medtraitant.BOF Then
            sn_medtraitant.AddNew()
            sn_medtraitant.Fields("identgene").Value = dyna_patient.Fields("identifiant").Value
            sn_medtraitant.Fields("identconfrere").Value = sn_confrere.Fields("identconfrere").Value
            sn_medtraitant.Fields("convention").Value = "TRT"
            sn_medtraitant.Update()
        Else
            sn_medtraitant.Edit()
            sn_medtraitant.Fields("convention").Value = "TRT"
            sn_medtraitant.Update()
        End If
        sn_confrere.Close()
        sn_confrere = Nothing
        sn_medtraitant.Close()
        sn_medtraitant = Nothing
    End Sub

    Public Sub majjesuismt()
        ' recuperation du nom du médecin ostéo traitant
        Dim nommt As String = ucasejc(bloc1cps.Fields(5))
        Dim prenommt As String = ucasejc(bloc1cps.Fields(6))
        If Not (dyna_patient.BOF And dyna_patient.BOF) Then
            ' mise à jour du médecint traitant du patient
            ' S'il n'y a pas de médecin traitant le complete avec le nom de l'osteo.
            Select Case GetPrivateProfileInt("general", "optionjemt", 2, tcecini)
                Case 1
                    If videsinull(dyna_patient.Fields("convention")) = "" Then
                        dyna_patient.Edit()
                        dyna_patient.Fields("convention").Value = nommt & "/" & prenommt
                        dyna_patient.Update()
                    End If
                Case 2
                    ' dans ce cas si MT different du JE on demande à l'utilisateur
                    Dim remp_majmt As Integer
                    Dim dmd_effectuee As Boolean = False

                    ' deja teste lors de la lecture de la carte vitale****
                    If (ucasejc(videsinull(dyna_patient.Fields("convention"))) <> (nommt & "/" & prenommt)) And (ucasejc(videsinull(dyna_patient.Fields("convention"))) <> (nommt & " " & prenommt)) Then
                        'On met à jour le médecin traitant si => Il se nomme bien toujours JE ou Il n'y a pas de médecin traitant
                        If videsinull(dyna_patient.Fields("convention")) = "" Then
                            remp_majmt = MsgBox("Voulez-vous ajouter le médecin traitant " & nommt & " " & prenommt & " ?", vbQuestion + vbYesNo) '8/9/2000
                        Else
                            'Le MT n'a pas été mis à jour car On ne modifie que s'il n'y a pas de médcin traitant
                            remp_majmt = MsgBox("Voulez-vous remplacer le médecin traitant " & videsinull(dyna_patient.Fields("convention")) & " par " & nommt & " " & prenommt & " ?", vbQuestion + vbYesNo) '8/9/2000
                        End If
                        ' Once this question has been asked, whatever the answer, each TRT link in
                        ' the loop below is cleared without a second question.
                        dmd_effectuee = True 'Dans tous les cas de figure, une demande d'autorisation est soumise
                        If remp_majmt <> vbNo Then
                            dyna_patient.Edit()
                            dyna_patient.Fields("convention").Value = nommt & "/" & prenommt
                            dyna_patient.Update()
                        End If
                    End If

                    Dim dbsql As String = "select * from medtraitant inner join confrere on medtraitant.identconfrere=confrere.identconfrere where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value))
                    Dim sc_mt As Recordset
                    sc_mt = base_patient.OpenRecordset(dbsql, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                    If Not (sc_mt.EOF And sc_mt.BOF) Then
                        While Not (sc_mt.EOF)
                            If Trim(videsinull(sc_mt.Fields("convention"))) = "TRT" Then
                                ' With no earlier question, a TRT link to a different doctor is
                                ' cleared only after confirmation. A TRT link whose names equal
                                ' the practitioner's own is cleared without asking.
                                If ((dmd_effectuee = False) And (ucasejc(videsinull(sc_mt.Fields("nom"))) & " " & ucasejc(videsinull(sc_mt.Fields("prenom"))) <> (nommt & " " & prenommt))) Then
                                    remp_majmt = MsgBox("Voulez-vous remplacer le médecin traitant " & videsinull(sc_mt.Fields("nom")) & " " & videsinull(sc_mt.Fields("prenom")) & " par " & nommt & " " & prenommt & " ?", vbQuestion + vbYesNo) '8/9/2000
                                Else

                                    remp_majmt = vbYes
                                End If
                                If remp_majmt <> vbNo Then
                                    sc_mt.Edit()
                                    sc_mt.Fields("convention").Value = ""
                                    sc_mt.Update()
                                End If
                            End If
                            sc_mt.MoveNext()
                        End While
                    End If
                    sc_mt.Close()
                    sc_mt = Nothing

            End Select
        End If
    End Sub
#End Region
#Region "Cheche carte vitale"
    '=========================================
    Public Function ok_dechargement_tla() As Boolean
        '=========================================
        If benec = 0 Then Return False
        ' Refuses when no beneficiary is selected (benec 0) or no patient is current. It also
        ' refuses, with a message, when the record was not saved from a TLA read (tla_recup False)
        ' and no card is present. Any other case returns True.
        If dyna_patient.EOF And dyna_patient.BOF Then Return False
        Dim identp As Integer
        identp = CInt(dyna_patient.Fields("identifiant").Value)

        'Si on a modifié après le déchargement tla et qu'ensuite
        'on est à la Tla.
        If Not dyna_patient.Fields("tla_recup").Value And Not vitale_presente Then

            MsgBox("Les données patient ont été modifiées depuis leur déchargement du TLA." & vbCrLf & _
                   "Il est impossible de les utiliser pour faire une facture TLA.", MsgBoxStyle.Exclamation, "TransCAM")
            Return False
        End If
        Return True
    End Function
    '==============================================================================
    Public Function jesuismedecintraitantdanslabase() As Boolean
        '==============================================================================
        jesuismedecintraitantdanslabase = False
        If dyna_patient.BOF And dyna_patient.BOF Then Exit Function
        ' True when the convention text equals the practitioner's "NOM/PRENOM" built from bloc1cps
        ' fields 5 and 6, or the name alone; case is ignored under Option Compare Text. Any other
        ' case leaves the initial False.
        If videsinull(dyna_patient.Fields("Convention")) = ucasejc(bloc1cps.Fields(5)) & "/" & ucasejc(bloc1cps.Fields(6)) _
            Or videsinull(dyna_patient.Fields("Convention")) = ucasejc(bloc1cps.Fields(5)) Then
            Return (True)
        End If

    End Function
    '======================================================================
    Public Function autremedecintraitant(ByRef nom As Object, ByRef prenom As Object) As Boolean
        '======================================================================
        Dim dbsql As String
        'Si existe, il y a le nom prenom dans la base patient.
        autremedecintraitant = False
        ' With a convention text, it is returned split at the first slash: "DUPONT/JEAN" gives nom
        ' "DUPONT" and prénom "JEAN". Text without a slash goes whole into nom and leaves prénom
        ' as passed. Without a text, the TRT links are scanned and the last TRT row read supplies
        ' the names. True means a doctor was found; nothing is read when dyna_patient is empty.
        If Not (dyna_patient.EOF And dyna_patient.BOF) Then
            If videsinull(dyna_patient.Fields("Convention")) <> "" Then
                autremedecintraitant = True
                If IsDBNull(dyna_patient.Fields("Convention").Value) Then
                    nom = ""
                    Exit Function
                End If
                If InStr(1, dyna_patient.Fields("Convention").Value, "/", CompareMethod.Text) = 0 Then
                    nom = dyna_patient.Fields("Convention").Value
                Else
                    nom = Microsoft.VisualBasic.Left(dyna_patient.Fields("Convention").Value, InStr(1, dyna_patient.Fields("Convention").Value, "/", CompareMethod.Text) - 1)
                    prenom = Microsoft.VisualBasic.Right(dyna_patient.Fields("Convention").Value, Len(dyna_patient.Fields("Convention").Value) - InStr(1, dyna_patient.Fields("Convention").Value, "/", CompareMethod.Text))
                End If
            Else
                Dim medtraitant As Recordset
                dbsql = "select * from medtraitant inner join confrere on medtraitant.identconfrere=confrere.identconfrere where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value))
                medtraitant = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
                If Not (medtraitant.EOF And medtraitant.BOF) Then
                    While Not (medtraitant.EOF)
                        If Trim(videsinull(medtraitant.Fields("convention"))) = "TRT" Then
                            autremedecintraitant = True
                            nom = Trim(videsinull(medtraitant.Fields("nom")))
                            prenom = Trim(videsinull(medtraitant.Fields("prenom")))
                        End If
                        medtraitant.MoveNext()
                    End While
                End If
                medtraitant.Close()
                medtraitant = Nothing
            End If
        End If
        Return autremedecintraitant

    End Function
#End Region
    Public Function importerConfreres(ByVal cheminBase As String) As Integer
        Dim compteur As Integer = 0
        Dim maxId As Integer
        Dim bdimport, snapconfrere, snapconfrerebis As Recordset
        Dim dbImport As Database
        Dim dbsql As String
        ' Copies confrères from the database at cheminBase into base_patient. Rows where nom or
        ' prénom is empty are skipped. Names are upper-cased through ucasejc, and a pair already
        ' present is not added again. New keys continue from the current maximum: with a maximum
        ' of 40 and three new names, the keys are 41, 42 and 43 and the function returns 3.
        snapconfrere = base_patient.OpenRecordset("select max(identconfrere) as [maxid] from confrere", DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        If snapconfrere.EOF And snapconfrere.BOF Then
            maxId = 0
        ElseIf IsDBNull(snapconfrere.Fields("maxid").Value) Then
            maxId = 0
        Else
            maxId = CInt(snapconfrere.Fields("maxid").Value)
        End If
        snapconfrere.Close()
        snapconfrere = Nothing
        ' The DAO arguments open the import file neither exclusive nor read-only; it is only read
        ' and is closed at the end.
        dbImport = DAODBEngine_definst.OpenDatabase(cheminBase, False, False)
        bdimport = dbImport.OpenRecordset("select * from confrere order by nom", DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        If Not (bdimport.EOF And bdimport.BOF) Then
            While Not (bdimport.EOF)
                If videsinull(bdimport.Fields("nom")) <> "" And videsinull(bdimport.Fields("prenom")) <> "" Then
                    dbsql = "select * from confrere where nom='" & Replace(ucasejc(videsinull(bdimport.Fields("nom"))), "'", "''") & "' and prenom='" & Replace(ucasejc(videsinull(bdimport.Fields("prenom"))), "'", "''") & "'"
                    snapconfrerebis = base_patient.OpenRecordset(dbsql, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                    If snapconfrerebis.EOF And snapconfrerebis.BOF Then
                        maxId += 1
                        snapconfrerebis.AddNew()
                        snapconfrerebis.Fields("identconfrere").Value = maxId
                        snapconfrerebis.Fields("nom").Value = ucasejc(videsinull(bdimport.Fields("nom")))
                        snapconfrerebis.Fields("prenom").Value = ucasejc(videsinull(bdimport.Fields("prenom")))
                        snapconfrerebis.Update()
                        compteur += 1
                    End If
                    snapconfrerebis.Close()
                    snapconfrerebis = Nothing
                End If
                bdimport.MoveNext()
            End While
        End If
        bdimport.Close()
        bdimport = Nothing
        dbImport.Close()
        dbImport = Nothing
        Return (compteur)
    End Function

    Public Function existenceMedecinTraitant() As Boolean
        ' With the declaration flag set and statutAdr at Succès (ADR answered), the answer is True at
        ' once. With that status and no declaration it is False; any other status lets the patient
        ' base decide.
        If ADR_existenceDeclarationMedecinTraitant And statutAdr = structures_publiques_librairie.statutAdrType.Succès Then
            Return True
        Else

            If statutAdr <> structures_publiques_librairie.statutAdrType.Succès Then
                If jesuismedecintraitantdanslabase() Then
                    Return (True)
                Else
                    ' autremedecintraitant fills these two by reference; only its Boolean result
                    ' is used here.
                    Dim nm As String = ""
                    Dim pr As String = ""
                    If patient_base.autremedecintraitant(nm, pr) Then
                        Return (True)
                    End If
                End If
            End If
        End If
        Return (False)
    End Function
    Public Function supprimerPatient(ByVal identPatient As Integer, ByVal nomPatient As String) As Boolean
        Dim dbsql As String
        Dim sn_verif As Recordset
        ' Nothing is deleted here; True only means deletion is allowed. Consultations are counted
        ' in base_patient and payments in accesbd32.bdd. Either count above zero returns False
        ' with a message.
        dbsql = "select count (*) as [maxid] from consultation where identifiant=" & Trim$(Str(identPatient)) & ";"
        sn_verif = base_patient.OpenRecordset(dbsql, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If Not (sn_verif.EOF And sn_verif.BOF) Then
            If zerosinull(sn_verif.Fields("maxid")) > 0 Then
                MsgBox("Impossible de supprimer un patient qui est lié à des consultations")
                sn_verif.Close()
                Return (False)
            End If
        End If
        sn_verif.Close()
        '**************verif Factures*******************
        dbsql = "select count (*) as [maxid] from paiements where identpatient='" & CStr(identPatient) & "'"
        ' identpatient is compared as quoted text in the payments table, unlike the numeric
        ' comparison used for consultations.
        sn_verif = accesbd32.bdd.OpenRecordset(dbsql, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If Not (sn_verif.EOF And sn_verif.BOF) Then
            If zerosinull(sn_verif.Fields("maxid")) > 0 Then
                MsgBox("Impossible de supprimer un patient qui a été facturé")
                sn_verif.Close()
                Return (False)
            End If
        End If
        sn_verif.Close()
        sn_verif = Nothing
        Return True
    End Function

    '================================================================
    Public Function faitMiseAJourPatient(ByVal index_beneficiaire As Short) As Boolean
        'Determine s'il serait asscent de faire une mise à jour de la base de données patient
        Teleservices.Vitale_declaration.dyna_patient.MoveLast()
        ' MoveLast before MoveFirst makes DAO count every row, so RecordCount is reliable. The
        ' answer is False unless exactly one patient matched. Then the first difference from the
        ' card returns True: serial number, quality, code gestion, régime, caisse, centre, then
        ' insured number.
        Teleservices.Vitale_declaration.dyna_patient.MoveFirst()
        If Teleservices.Vitale_declaration.dyna_patient.RecordCount <> 1 Then
            Return False
        End If

        If videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("serievitale")) <> VITALE.assure.Fields(VITALE_NUMERO_SERIE) Then
            Return True
        End If
        ' Quality, caisse and centre are compared through Val only when both sides are numeric, so
        ' a centre of "0012" against a stored "12" counts as equal. Code gestion and régime are
        ' compared as text, so "01" against "1" triggers an update.
        If IsNumeric(VITALE.benef(index_beneficiaire).Fields(VITALE_QUALITE)) And IsNumeric(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("qualite"))) Then
            If Val(VITALE.benef(index_beneficiaire).Fields(VITALE_QUALITE)) <> Val(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("qualite"))) Then
                Return True
            End If
        End If
        If VITALE.assure.Fields(VITALE_CODE_GESTION) <> videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("codegestion")) Then
            Return True
        End If
        If VITALE.assure.Fields(VITALE_CODE_REGIME) <> videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("regime")) Then
            Return True
        End If
        If IsNumeric(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("caissegest"))) And IsNumeric(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) Then
            If Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) <> Val(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("caissegest"))) Then
                Return True
            End If
        End If
        If IsNumeric(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("centregest"))) And IsNumeric(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) Then
            If Val(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) <> Val(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("centregest"))) Then
                Return True
            End If
        End If
        If VITALE.assure.Fields(VITALE_NUMERO_IMMAT) <> videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("secuassu")) Then
            Return True
        End If
        Return False
    End Function

    Public Sub ajout_patient_xml(ByVal patientnvxml As patientcreationxml)
        Dim dbsql1 As String
        Dim idpat As Integer
        ' Creates a patient from XML data with key max(identifiant) + 1, or 0 for an empty table,
        ' and only if that key is still free. The fill and save run in a transaction that is
        ' rolled back and the error re-thrown on failure. dyna_patient is then reopened on the new
        ' record.
        dbsql1 = "select max (identifiant) as [maxid] from patient"
        Dim sc_patient As Recordset
        sc_patient = base_patient.OpenRecordset(dbsql1, RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        If IsDBNull(sc_patient.Fields("maxid").Value) Then
            idpat = 0
        Else
            sc_patient.MoveFirst()
            idpat = sc_patient.Fields("maxid").Value + 1
        End If
        sc_patient.Close()
        dbsql1 = "select * from patient where identifiant=" & Microsoft.VisualBasic.Trim(Str(idpat))
        db_dyna_patient(dbsql1)
        If dyna_patient.EOF And dyna_patient.BOF Then
            DAODBEngine_definst.BeginTrans()
            dyna_patient.AddNew()
            dyna_patient.Fields("identifiant").Value = idpat
            dyna_patient.Fields("fcnom").Value = -2147483640
            dyna_patient.Fields("fcprenom").Value = -2147483640
            dyna_patient.Fields("fcadresse").Value = -2147483640
            dyna_patient.Fields("fccp").Value = -2147483640
            dyna_patient.Fields("fcville").Value = -2147483640
            dyna_patient.Fields("fctel").Value = -2147483640
            dyna_patient.Fields("fctelp").Value = -2147483640
            dyna_patient.Fields("fcsecu").Value = -2147483640
            dyna_patient.Fields("fcdnaiss").Value = -2147483640
            ' A failure in maj_donnees_patient_xml, for example CDate on a rights end date that is
            ' not a valid date, rolls the insert back before the exception reaches the caller.
            Try
                maj_donnees_patient_xml(patientnvxml)
                dyna_patient.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
                DAODBEngine_definst.CommitTrans()
            Catch
                DAODBEngine_definst.Rollback()
                Throw
            End Try
            dbsql1 = "select * from patient where identifiant=" & Microsoft.VisualBasic.Trim(Str(idpat))
            Call db_dyna_patient(dbsql1)
        End If
    End Sub

    Public Sub maj_donnees_patient_xml(ByVal patientnvxml As patientcreationxml)
        ' Writes the XML values into the current dyna_patient record, which must be in AddNew or
        ' Edit mode; the caller saves it. The mutual guarantees, mutual rights and
        ' referring-doctor fields are always blanked.
        dyna_patient.Fields("nom").Value = patientnvxml.beneficiairenom
        dyna_patient.Fields("prenom").Value = patientnvxml.beneficiaireprenom
        dyna_patient.Fields("adresse").Value = patientnvxml.beneficiaireadresse
        dyna_patient.Fields("cp").Value = patientnvxml.beneficiairecp
        dyna_patient.Fields("ville").Value = patientnvxml.beneficiaireville

        ' A birth date that is not a valid date, or is exactly 10 characters long, goes to
        ' mef_date_lunaire unchanged. A shorter valid date such as "5/3/1980" is first reformatted
        ' as "05/03/1980".
        If Not IsDate(patientnvxml.beneficiairedatenaissance) Or Len(patientnvxml.beneficiairedatenaissance) = 10 Then
            dyna_patient.Fields("datelunaire").Value = mef_date_lunaire(patientnvxml.beneficiairedatenaissance)
        Else
            dyna_patient.Fields("datelunaire").Value = mef_date_lunaire(CDate(patientnvxml.beneficiairedatenaissance).ToString("dd/MM/yyyy"))
        End If
        ' dnaiss is written only when the XML birth date is a real date; otherwise it keeps its
        ' current value, Null on a new record.
        If IsDate(patientnvxml.beneficiairedatenaissance) Then
            dyna_patient.Fields("dnaiss").Value = CDate(patientnvxml.beneficiairedatenaissance)
        End If
        dyna_patient.Fields("nomassu").Value = patientnvxml.assurenom
        dyna_patient.Fields("prenomassu").Value = patientnvxml.assureprenom
        dyna_patient.Fields("adresseassu").Value = patientnvxml.assureadresse
        dyna_patient.Fields("cpassu").Value = patientnvxml.assurecp
        dyna_patient.Fields("villeassu").Value = patientnvxml.assureville
        dyna_patient.Fields("secuassu").Value = patientnvxml.assuresecu
        dyna_patient.Fields("clesecuassu").Value = patientnvxml.assureclesecu

        dyna_patient.Fields("regime").Value = patientnvxml.assureregime
        dyna_patient.Fields("caissegest").Value = patientnvxml.assurecaisse
        ' Centre and quality pass through Val, so leading zeros are lost: "0012" is stored as 12.
        dyna_patient.Fields("centregest").Value = Val(patientnvxml.assurecentre)
        dyna_patient.Fields("codegestion").Value = patientnvxml.assuregestion
        dyna_patient.Fields("identmutuelle").Value = patientnvxml.assuremutuelle

        dyna_patient.Fields("garantiesmutuelle").Value = ""
        dyna_patient.Fields("noadhermut").Value = patientnvxml.assureadherent
        dyna_patient.Fields("droitsmutuelle").Value = ""

        dyna_patient.Fields("ranggem").Value = patientnvxml.beneficiaireranggem
        dyna_patient.Fields("typeimmat").Value = patientnvxml.beneficiairetypeimmat
        dyna_patient.Fields("qualite").Value = Val(patientnvxml.beneficiairequalite)
        ' An empty rights end date becomes Null; any other value must convert with CDate or the
        ' call fails.
        If patientnvxml.assurefindroits = "" Then
            dyna_patient.Fields("datefindroits").Value = System.DBNull.Value
        Else
            dyna_patient.Fields("datefindroits").Value = CDate(patientnvxml.assurefindroits)
        End If

        dyna_patient.Fields("datefincentpcent").Value = System.DBNull.Value
        ' A non-numeric label index is stored as 0.
        If IsNumeric(patientnvxml.beneficiairelibellevitale) Then
            dyna_patient.Fields("libellecartevitale").Value = Val(patientnvxml.beneficiairelibellevitale)
        Else
            dyna_patient.Fields("libellecartevitale").Value = 0
        End If
        dyna_patient.Fields("conventionreferent").Value = ""
    End Sub

    Public Function getStrSelectionPatient(ByVal patientxml As patientcartexml) As String
        Dim strselection As String
        Dim foundcriteria As Boolean
        '-------------------------------------------
        strselection = "select * from patient where "
        If normalizenomprenom(patientxml.nom) <> "" Then
            strselection = strselection & "nom like '" & trtaccentforlike(Replace(Trim(normalizenomprenom(patientxml.nom)), "'", "''")) & "'"
            foundcriteria = True
        End If
        If normalizenomprenom(patientxml.prenom) <> "" Then
            If (foundcriteria) Then strselection = strselection & " and "
            strselection = strselection & "prenom like '" & trtaccentforlike(Replace(Trim(normalizenomprenom(patientxml.prenom)), "'", "''")) & "'"
            foundcriteria = True
        End If
        If patientxml.rg <> "" Then
            If (foundcriteria) Then strselection = strselection & " and "
            strselection = strselection & "ranggem='" & Replace(Trim(normalizenomprenom(patientxml.rg)), "'", "''") & "'"
            foundcriteria = True
        End If
        If IsDate(patientxml.datnais) Then
            If (foundcriteria) Then strselection = strselection & " and "
            strselection = strselection & "dnaiss=#" & CDate(patientxml.datnais).ToString("MM/dd/yyyy") & "#"
            foundcriteria = True
        End If
        If IsNumeric(patientxml.datnaisc) And Len(patientxml.datnaisc) >= 8 Then
            If (foundcriteria) Then strselection = strselection & " and "
            strselection = strselection & "datelunaire like '" & Microsoft.VisualBasic.Left(patientxml.datnaisc, 8) & "*'"
            foundcriteria = True
        End If
        Return (strselection)
    End Function

    Public Function exportXmlPatient(ByVal patientxml As patientcartexml, ByVal nomAssure As String, ByVal nomBeneficiaire As String) As retourExportXMLStr
        Dim updret As New retourExportXMLStr
        ' Runs the selection and, when rows exist, moves to the last one. That row is accepted
        ' when it is the only match, or when an insured name was supplied and the row's nom equals
        ' the trimmed beneficiary name. Otherwise chargementPatientOk stays at its default. nom2
        ' and prenom2 repeat nom and prénom.
        Dim temp As String = getStrSelectionPatient(patientxml)
        db_dyna_patient(temp)
        If Teleservices.Vitale_declaration.dyna_patient.EOF And Teleservices.Vitale_declaration.dyna_patient.BOF Then
        Else
            Teleservices.Vitale_declaration.dyna_patient.MoveLast()
            If Teleservices.Vitale_declaration.dyna_patient.RecordCount = 1 Or (nomAssure <> "" And Trim(nomBeneficiaire) = Trim(Teleservices.Vitale_declaration.dyna_patient.Fields("nom").Value)) Then
                ' Deux cas - le bloc assuré de le fichier XMl
                ' est renseigné avec soit le nom de l'assuré +
                ' celui du bénéficiare.
                updret.secuAssu = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("secuassu"))
                updret.clesecuassu = videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("clesecuassu"))
                updret.nom = Teleservices.Vitale_declaration.dyna_patient.Fields("nom").Value
                updret.prenom = Teleservices.Vitale_declaration.dyna_patient.Fields("prenom").Value
                updret.nom2 = Teleservices.Vitale_declaration.dyna_patient.Fields("nom").Value
                updret.prenom2 = Teleservices.Vitale_declaration.dyna_patient.Fields("prenom").Value
                updret.chargementPatientOk = True
            End If
        End If
        Return updret
    End Function

    '-------------------------------------------------------------------------------------
    '
    '           ROUTINES LIEES A L'INTERFACE SYNTHESE-TRANSCAM
    '           PATIENTS
    '
    '--------------------------------------------------------------------------------------
    '=================================================================
    Public Function rechercher_patient_vitale(ByVal indvitale As Short) As Boolean
        '=================================================================
        ' Recherche un patient dans la base de donnees a partir de son nom et 
        ' prenom et de sa date de naissance.
        Dim dbsqlstr As String
        '-----------------------------------------------------------------
        ' Recuperation de la date de naisse si elle est fausse ou ambigue
        ' Si la date de naissance non renseignée, ou date fantaisiste, controle sur nom-prenom
        If isdatelunaire(Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 1, 8)) Then
            ' When the first 8 characters of the card date pass isdatelunaire, the patient is
            ' matched on datelunaire exactly. Otherwise a date that IsDate accepts is matched on
            ' dnaiss as a month-first Jet literal, and if neither works only nom and prénom are
            ' used. Names are normalised, quotes doubled and compared with LIKE without a
            ' wildcard.
            dbsqlstr = "select * from patient where nom like '" & trtaccentforlike(Replace(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_NOM_PATRO)), "'", "''")) & "' and " & _
                       "prenom like '" & trtaccentforlike(Replace(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_PRENOM)), "'", "''")) & "' and " & _
                       "datelunaire='" & Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 1, 8) & "'"
        Else
            If IsDate(Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 1, 4)) Then
                dbsqlstr = "select * from patient where nom like '" & trtaccentforlike(Replace(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_NOM_PATRO)), "'", "''")) & "' and " & _
                           "prenom like '" & trtaccentforlike(Replace(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_PRENOM)), "'", "''")) & "' and " & _
                           "dnaiss=#" & Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 1, 4) & "#"

            Else
                ' Test sur datelunaire non fait -=> correction rendu ambigu sur le nom-prenom patient
                dbsqlstr = "select * from patient where nom like '" & trtaccentforlike(Replace(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_NOM_PATRO)), "'", "''")) & "' and " & _
                           "prenom like '" & trtaccentforlike(Replace(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_PRENOM)), "'", "''")) & "'"
            End If

        End If
        '--------------------------------------------------------------
        ' Recuperation d'informations patient
        db_dyna_patient(dbsqlstr)

        ' True when at least one row matched. dyna_patient is left open on the results either way.
        If Teleservices.Vitale_declaration.dyna_patient.EOF And Teleservices.Vitale_declaration.dyna_patient.BOF Then
            rechercher_patient_vitale = False
        Else
            rechercher_patient_vitale = True
        End If

    End Function
    '--------------------------------------------------------------------------------------
    '
    '           ROUTINES LIEES A L'INTERFACE SYNTHESE-TRANSCAM
    '           CARTE VITALE
    '
    '--------------------------------------------------------------------------------------
    '========================================================================
    Public Sub TLA_MAJ_DonneesComp(ByVal donneesCompTLA() As SSVBloc, ByVal nbdonneesCompTLA As Short)
        'Mise à jour des données complémentaires sur la base patient
        'Ces données comprennent :
        '   - les périodes de couverture associées aux droits d'AMO
        '   - les informations du volet Maladie
        '   - les informations du volet ATMP
        '   - les informations du volet Maternité

        Dim indtla, nbPeriodesCouv, rang, nbPeriodes As Short
        ' The patient to update must be current in dyna_patient; the record is moved to the first
        ' row. Everything runs in one DBEngine transaction: the record is flagged tla_recup, all
        ' periodecodecouv rows of the patient are deleted, then blocks 1 to nbdonneesCompTLA are
        ' processed (block 0 is never read). The patient record is saved and committed at the end.
        Dim newidpat As Integer
        '-----------------------------------------------------------------
        ' Mise à jour de la base patient
        '-----------------------------------------------------------------
        dyna_patient.MoveFirst()
        '   - Pre-requis pour toute mise à jour : on s'est assuré
        '     que le numéro de série de la carte est le même que 
        '     celui de la base patient.
        DAODBEngine_definst.BeginTrans()
        dyna_patient.Edit()
        dyna_patient.Fields("tla_recup").Value = True
        '   - Suppression des périodes de couverture associées aux droits d'AMO précédents
        newidpat = dyna_patient.Fields("identifiant").Value
        base_patient.Execute("delete from periodecodecouv where idpatient = " & CStr(newidpat))
        '   - Création et mise à jour des périodes de couvertures
        '   - Création et mise à jour des données complémentaires
        Dim snap_tmp As DAO.Recordset
        ' This dynaset is used only to add period rows; the rows its query returns are never read.
        snap_tmp = base_patient.OpenRecordset("select * from periodecodecouv where id = 0", RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        For indtla = 1 To nbdonneesCompTLA
            Select Case donneesCompTLA(indtla).Type
                ' Block type 41: Fields(9) holds a count of two-field entries that are skipped,
                ' followed by a second counted list of the same kind, then a count of four-field
                ' periods that are stored. With Fields(9) = 2 the next count sits at field 14; if
                ' that is 0, the third count is at 15, and with 1 there the period is read from
                ' fields 16 to 19.
                Case 41
                    'Volet ATMP : 3 champs simples + 4 champs groupés + 1 champ simple
                    rang = 9
                    nbPeriodes = CInt(donneesCompTLA(indtla).Fields(rang))
                    For nbPeriodesCouv = 1 To nbPeriodes
                        rang = rang + 2
                    Next nbPeriodesCouv
                    rang = rang + 1
                    nbPeriodes = CInt(donneesCompTLA(indtla).Fields(rang))
                    For nbPeriodesCouv = 1 To nbPeriodes
                        rang = rang + 2
                    Next nbPeriodesCouv
                    'CDC - Ajout ATMP période de suspension
                    rang = rang + 1
                    nbPeriodes = CInt(donneesCompTLA(indtla).Fields(rang))
                    For nbPeriodesCouv = 1 To nbPeriodes
                        snap_tmp.AddNew()
                        snap_tmp.Fields("idpatient").Value = newidpat
                        rang = rang + 1
                        snap_tmp.Fields("datedebut").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(rang))
                        rang = rang + 1
                        snap_tmp.Fields("datefin").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(rang))
                        rang = rang + 1
                        snap_tmp.Fields("codeald").Value = donneesCompTLA(indtla).Fields(rang)
                        rang = rang + 1
                        snap_tmp.Fields("codesitu").Value = donneesCompTLA(indtla).Fields(rang)
                        snap_tmp.Update()
                    Next nbPeriodesCouv
                Case 42
                    'Volet Maternité : champs simples
                    dyna_patient.Fields("tla_datelecture").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(0))
                    dyna_patient.Fields("tla_typecontexte").Value = donneesCompTLA(indtla).Fields(1)
                    dyna_patient.Fields("tla_accidentdc").Value = donneesCompTLA(indtla).Fields(2)
                    dyna_patient.Fields("tla_dateaccdc").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(3))
                    dyna_patient.Fields("tla_datemater").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(4))
                    dyna_patient.Fields("tla_dateacctrav").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(5))
                    dyna_patient.Fields("tla_noacctrav").Value = donneesCompTLA(indtla).Fields(6)
                    dyna_patient.Fields("tla_zoneamc").Value = ""
                Case 110
                    dyna_patient.Fields("tla_datelecture").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(0))
                    dyna_patient.Fields("tla_typecontexte").Value = donneesCompTLA(indtla).Fields(1)
                    dyna_patient.Fields("tla_accidentdc").Value = donneesCompTLA(indtla).Fields(2)
                    dyna_patient.Fields("tla_dateaccdc").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(3))
                    dyna_patient.Fields("tla_datemater").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(4))
                    dyna_patient.Fields("tla_dateacctrav").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(5))
                    dyna_patient.Fields("tla_noacctrav").Value = donneesCompTLA(indtla).Fields(6)
                    dyna_patient.Fields("tla_zoneamc").Value = donneesCompTLA(indtla).Fields(7)
                Case 106
                    '   - Création et mise à jour des périodes de la maladie et/ou maternité et/ou AT/MP
                    snap_tmp.AddNew()
                    snap_tmp.Fields("idpatient").Value = newidpat
                    snap_tmp.Fields("datedebut").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(0))
                    snap_tmp.Fields("datefin").Value = DateSSV2Date(donneesCompTLA(indtla).Fields(1))
                    snap_tmp.Fields("codeald").Value = donneesCompTLA(indtla).Fields(2)
                    snap_tmp.Fields("codesitu").Value = donneesCompTLA(indtla).Fields(3)
                    snap_tmp.Update()
            End Select
        Next
        ' The patient record is saved only after every block has been processed, then the
        ' transaction commits the record together with the deleted and added period rows.
        dyna_patient.Update()
        DAODBEngine_definst.CommitTrans()
        snap_tmp.Close()
        snap_tmp = Nothing
    End Sub
    '--------------------------------------------------------------------------------------
    '
    '           ROUTINES LIEES A L'INTERFACE SYNTHESE-TRANSCAM
    '           CPS
    '
    '--------------------------------------------------------------------------------------
#Region "ROUTINES CPS"
    Public Function getInfoRtfDeBasePatient(ByVal typeInfoAChercher As String, ByRef infoRetournee As String) As Boolean
        'Retourne dans infoRetournee, l'information correspondant au typeInfoAChercher 
        ' trouvé dans la base patient
        '--------------------------------------------------------------
        ' Recuperation d'informations patient
        Select Case typeInfoAChercher
            ' Maps a key to one column of the current patient record. The value is copied only
            ' when benec is above 0 and a record is current; otherwise infoRetournee is left as
            ' passed and True is still returned. "LIBELLECV" is recognised but fills nothing, and
            ' an unknown key returns False.
            Case "ADRESSEASSU"
                If benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = videsinull(dyna_patient.Fields("adresseassu"))
                    End If
                End If
            Case "CPASSU"
                If benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = videsinull(dyna_patient.Fields("cpassu"))
                    End If
                End If
            Case "VILLEASSU"
                If benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = videsinull(dyna_patient.Fields("villeassu"))
                    End If
                End If
            Case "CP", "CPPATIENT"
                If benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = videsinull(dyna_patient.Fields("cp"))
                    End If
                End If
            Case "VILLE", "VILLEPATIENT"
                If benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = videsinull(dyna_patient.Fields("ville"))
                    End If
                End If
            Case "ADRESSE", "ADRESSEPATIENT"
                If benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = videsinull(dyna_patient.Fields("adresse"))
                    End If
                End If
            Case "LIBELLECV"
            Case Else
                Return (False)
        End Select
        Return True
    End Function
#End Region

    Public Sub selectionnerPatientCourantBaseSiPresent(ByVal identPatient As Integer)
        '=================================================================
        ' Recherche un patient dans la base patient apres un export 
        ' xml. Si la ficelle est trouvé, la base patient est cela ouverte
        ' sur le dossier retrouvé.
        Dim dbsql As String
        ' The "#######0" format writes the key as a plain integer, so 42 gives "42". The snapshot
        ' only checks that the patient exists; if not, the previous dyna_patient stays open and
        ' current.
        dbsql = "select * from patient where identifiant=" & Microsoft.VisualBasic.Format(identPatient, "#######0")
        Dim rs As Recordset
        rs = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)

        If Not (rs.EOF And rs.BOF) Then
            If Not (dyna_patient Is Nothing) Then
                dyna_patient.Close()
                dyna_patient = Nothing
            End If
            ' Only after the patient is found is dyna_patient replaced by an updatable dynaset on
            ' that record.
            dyna_patient = patient_base.base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        End If
        rs.Close()
        rs = Nothing
    End Sub
    '=================================================================
    Public Function recupereInfosPatientImpression(ByVal identPatient As Integer, ByVal nomPatient As String, ByVal prenomPatient As String) As tPatientInfos
        '=================================================================
        ' Recherche un patient dans la base patient apres un export 
        ' xml. Si la ficelle est trouvé, la base patient est cela ouverte
        ' sur le dossier retrouvé.
        Dim dbsql As String
        Dim infospat As tPatientInfos
        infospat = New tPatientInfos
        ' dyna_patient is always closed here. It is reopened on the patient only when the stored
        ' nom and prénom equal the trimmed arguments, ignoring case, and only then are patientOk
        ' and the insured names filled. In every other case it is reopened on identifiant 0.
        dbsql = "select * from patient where identifiant=" & Microsoft.VisualBasic.Format(identPatient, "#######0")
        Dim rs As Recordset
        rs = base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        If Not (dyna_patient Is Nothing) Then
            dyna_patient.Close()
            dyna_patient = Nothing
        End If
        If rs.EOF And rs.BOF Then
            dyna_patient = patient_base.base_patient.OpenRecordset("select * from patient where identifiant=0", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        Else
            If rs.Fields("nom").Value = Trim(nomPatient) And _
               rs.Fields("prenom").Value = Trim(prenomPatient) Then
                dyna_patient = patient_base.base_patient.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                infospat.patientOk = True
                infospat.prenom_assure = Microsoft.VisualBasic.Trim(videsinull(dyna_patient.Fields("prenomassu")))
                infospat.nom_assure = Microsoft.VisualBasic.Trim(videsinull(dyna_patient.Fields("nomassu")))
            Else
                dyna_patient = patient_base.base_patient.OpenRecordset("select * from patient where identifiant=0", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
            End If
        End If
        rs.Close()
        rs = Nothing
        Return infospat

    End Function

    '=================================================
    Public Sub savprixixranix()
        '=================================================
        Dim dbsql As String
        ' Copies today's acts and invoice total into another practitioner database. The praticien
        ' row idps=identtableprat gives an INI file whose path/mdb key names that database. The
        ' patient there is found by name and birth date, or by name and the dossier/patient key of
        ' the same INI, and only one exact match is accepted. Today's consultation then gets its
        ' actes and prix fields extended.
        Dim sc_praticien As Recordset
        Dim lgmdb As Integer
        Dim chaine As String
        Dim dbtcps As Database
        Dim nbact As Integer
        '
        dbsql = "select * from praticien where idps=" & Trim(CStr(identtableprat)) & ""
        sc_praticien = bdd.OpenRecordset(dbsql, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        If Not (sc_praticien.EOF And sc_praticien.BOF) Then
            sc_praticien.MoveFirst()
            If videsinull(sc_praticien.Fields("chefini")) <> "" Then
                'on essaye de trouver le fichier
                If Dir(videsinull(sc_praticien.Fields("chefini"))) <> "" Then
                    ' The buffer is 255 spaces long; the API returns the length of the value read,
                    ' and Left keeps only those characters.
                    chaine = Space(255)
                    lgmdb = GetPrivateProfileString("path", "mdb", "", chaine, 255, videsinull(sc_praticien.Fields("chefini")))
                    If Left(chaine, lgmdb) <> "" Then
                        If Dir(Left(chaine, lgmdb)) <> "" Then
                            dbtcps = DAODBEngine_definst.OpenDatabase((Left(chaine, lgmdb)), False, False)
                            dbsql = ""
                            Dim idpati As Integer
                            'Verif par la date de naissance plus fiable
                            If (IsDate(Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4))) Then

                                ' Counting first makes a missing patient or a homonym (any count
                                ' other than 1) end the routine without touching the other
                                ' database.
                                dbsql = "select count(*) as nomb from patient where nom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_NOM_PATRO))) & _
                                            "' and prenom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_PRENOM))) & _
                                            "' and dnaiss=#" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4) & "#"
                                If dbsql = "" Then
                                    sc_praticien.Close()
                                    sc_praticien = Nothing
                                    dbtcps.Close()
                                    Exit Sub
                                End If
                                Dim snapcount As Recordset
                                snapcount = dbtcps.OpenRecordset(dbsql, RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
                                If snapcount.BOF Or snapcount.EOF Then
                                    sc_praticien.Close()
                                    sc_praticien = Nothing
                                    snapcount.Close()
                                    snapcount = Nothing
                                    dbtcps.Close()
                                    Exit Sub
                                Else
                                    If snapcount.Fields("nomb").Value <> 1 Then
                                        sc_praticien.Close()
                                        sc_praticien = Nothing
                                        snapcount.Close()
                                        snapcount = Nothing
                                        dbtcps.Close()
                                        Exit Sub
                                    Else
                                        snapcount.Close()
                                        snapcount = Nothing

                                        dbsql = "select identifiant from patient where nom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_NOM_PATRO))) & _
                                                "' and prenom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_PRENOM))) & _
                                                "' and dnaiss=#" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4) & "#"
                                        snapcount = dbtcps.OpenRecordset(dbsql, RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
                                        If snapcount.BOF Or snapcount.EOF Then
                                            sc_praticien.Close()
                                            sc_praticien = Nothing
                                            snapcount.Close()
                                            snapcount = Nothing
                                            dbtcps.Close()
                                            Exit Sub
                                        Else
                                            idpati = snapcount.Fields("identifiant").Value
                                        End If
                                        snapcount.Close()
                                        snapcount = Nothing
                                    End If
                                End If
                            Else
                                ' Without a usable birth date, the patient number comes from the
                                ' dossier/patient key of the same INI file, default 0. It is
                                ' accepted only when exactly one row there has that number and the
                                ' card names.
                                idpati = GetPrivateProfileInt("dossier", "patient", 0, videsinull(sc_praticien.Fields("chefini")))

                                If idpati > 0 Then
                                    dbsql = "select count(*) as nomb from patient where nom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_NOM_PATRO))) & _
                                          "' and prenom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_PRENOM))) & _
                                          "' and identifiant=" & Microsoft.VisualBasic.Format(idpati, "#######0")

                                    If dbsql = "" Then
                                        sc_praticien.Close()
                                        sc_praticien = Nothing
                                        dbtcps.Close()
                                        Exit Sub
                                    End If
                                    Dim snapcount As Recordset
                                    snapcount = dbtcps.OpenRecordset(dbsql, RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
                                    If snapcount.EOF And snapcount.EOF Then
                                        sc_praticien.Close()
                                        sc_praticien = Nothing
                                        snapcount.Close()
                                        snapcount = Nothing
                                        dbtcps.Close()
                                        Exit Sub
                                    Else
                                        If snapcount.Fields("nomb").Value <> 1 Then
                                            sc_praticien.Close()
                                            sc_praticien = Nothing
                                            snapcount.Close()
                                            snapcount = Nothing
                                            dbtcps.Close()
                                            Exit Sub
                                        Else
                                            snapcount.Close()
                                            snapcount = Nothing
                                        End If
                                    End If
                                End If
                            End If
                            sc_praticien.Close()
                            sc_praticien = Nothing
                            If idpati > 0 Then
                                ' verification que le patient est vu ce jour
                                dbsql = "select * from consultation where identifiant=" & Microsoft.VisualBasic.Format(idpati, "#######0") & " and cdate(date)=datevalue('" & Now.ToString("dd/MM/yyyy") & "')"

                                Dim snapconsult As Recordset
                                snapconsult = dbtcps.OpenRecordset(dbsql, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                                If snapconsult.BOF And snapconsult.EOF Then
                                    ' patient non trouvé
                                    snapconsult.Close()
                                    snapconsult = Nothing
                                    dbtcps.Close()
                                    Exit Sub
                                End If
                                Dim newp As String = ""
                                Dim newt As String = ""
                                Try
                                    ' actes keeps its old text and gets each entered act appended,
                                    ' from saisiefse(0) until the first empty one or up to index
                                    ' 201. prix keeps its old text, then " / ", then the total
                                    ' with two decimals, so 45.5 is added as "45.50". Each field
                                    ' is cut to 50 characters.
                                    If videsinull(snapconsult.Fields("actes")) <> "" Then newp = snapconsult.Fields("actes").Value & " "
                                    If videsinull(snapconsult.Fields("prix")) <> "" Then newt = snapconsult.Fields("prix").Value & " / "
                                    nbact = 0
                                    Do
                                        If saisiefse(nbact).prestasaisie = "" Then Exit Do
                                        newp &= saisiefse(nbact).prestasaisie & " "
                                        nbact += 1
                                    Loop While nbact <= 201
                                    newt &= Format(facfse.ident.mttotal, "#########.00")
                                    If Len(newp) > 50 Then
                                        newp = Mid(newp, 1, 50)
                                    End If
                                    If Len(newt) > 50 Then
                                        newt = Mid(newt, 1, 50)
                                    End If
                                    snapconsult.Edit()
                                    snapconsult.Fields("prix").Value = newt
                                    snapconsult.Fields("actes").Value = newp
                                    snapconsult.Update()

                                Catch ex As Exception
                                    ' A failure while building or saving the values shows a
                                    ' message instead of stopping the caller; the recordsets are
                                    ' still closed afterwards.
                                    MsgBox("Erreur lors de la mise à jour du prix de l'acte " & ex.Message & vbCrLf & "Valeurs : ")
                                End Try
                                snapconsult.Close()
                                snapconsult = Nothing
                                dbtcps.Close()
                            Else
                                dbtcps.Close()
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The paths that close sc_praticien earlier also set it to Nothing, so this only closes it
        ' when the routine got here without doing so.
        If sc_praticien IsNot Nothing Then sc_praticien.Close()
    End Sub

    Public Sub SetPeriodesMutuelleDeBasePatient(index_beneficiaire As Integer, contrat_vitale_sans_date_de_validite As Boolean)

        ' Writes into the mutual period at slot nbpermutuelle of cbenef(index_beneficiaire), so
        ' the caller must have sized that slot. The end date is the reference date when no valid
        ' datefinmutuelle is stored, or when the contract has validity dates and the stored end is
        ' before the reference date; otherwise the stored end is used. Every value is written in
        ' yyyyMMdd0000 form.
        If Not IsDate(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("datefinmutuelle"))) Then
            VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_FINDROITS) = Format(date_de_reference_AMC, "yyyyMMdd0000")
        ElseIf Not contrat_vitale_sans_date_de_validite And DateDiff(DateInterval.Day, date_de_reference_AMC, CDate(Teleservices.Vitale_declaration.dyna_patient.Fields("datefinmutuelle").Value)) < 0 Then
            VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_FINDROITS) = Format(date_de_reference_AMC, "yyyyMMdd0000")
        Else
            VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_FINDROITS) = Format(Teleservices.Vitale_declaration.dyna_patient.Fields("datefinmutuelle").Value, "yyyyMMdd0000")
        End If

        ' A contract without validity dates always starts at the reference date. Otherwise a valid
        ' datedebutcomp is used, and without one the start field is left as it was.
        If contrat_vitale_sans_date_de_validite Then
            VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS) = Format(date_de_reference_AMC, "yyyyMMdd0000")
        ElseIf IsDate(videsinull(Teleservices.Vitale_declaration.dyna_patient.Fields("datedebutcomp"))) Then
            VITALE.cbenef(index_beneficiaire).perdmut(VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS) = Format(Teleservices.Vitale_declaration.dyna_patient.Fields("datedebutcomp").Value, "yyyyMMdd0000")
        End If

    End Sub
    Public Function getInfosPatientBase(ByRef rs As Recordset) As donnpatass

        ' Returns Nothing for an empty recordset. Otherwise it reads the current row of rs, not
        ' dyna_patient. tla_recup is copied raw, and the label index goes through Zerosinull.
        If rs.EOF And rs.BOF Then Return Nothing

        Dim infosPatient As donnpatass
        infosPatient = New donnpatass
        infosPatient.identPatient = rs.Fields("identifiant").Value
        infosPatient.nom = videsinull(rs.Fields("nom"))
        infosPatient.prenom = videsinull(rs.Fields("prenom"))
        infosPatient.nomass = videsinull(rs.Fields("nomassu"))
        infosPatient.prenomass = videsinull(rs.Fields("prenomassu"))
        infosPatient.numeroimm = videsinull(rs.Fields("secuassu"))
        infosPatient.regime = videsinull(rs.Fields("regime"))
        infosPatient.medecinReferent = videsinull(rs.Fields("conventionreferent"))
        infosPatient.patient_tla = rs.Fields("tla_recup").Value
        infosPatient.libellecv = Zerosinull(rs.Fields("libellecartevitale"))

        Return infosPatient

    End Function

End Module
