Imports Microsoft.VisualBasic.Compatibility.VB6.Support
Imports Teleservices
Imports Teleservices.interface_generale
Imports Teleservices.structures_publiques_generales
Imports TransCAM_Library
Imports TransCAM_Library.accesbd32
Imports TransCAM_Library.Declarat
Imports TransCAM_Library.interface_entree_generale_librairie
Imports TransCAM_Library.Strfse
Imports TransCAM_Library.structures_publiques_librairie
Imports TransCAM_Library.UpgradeSupport
Imports cps = Teleservices.structures_publiques_cps

Public Module patient_base
    ''' <summary>
    ''' Shared database handle set by open_base_patient. The patient, confrere, medtraitant,
    ''' periodecodecouv and consultation queries in this module go through it, so it must be open
    ''' before any other method here is called.
    ''' </summary>
    Public base_patient As DAO.Database
    ''' <summary>
    ''' Recordset for the patient currently being worked on. db_dyna_patient and the selection
    ''' methods replace it. Most methods treat EOF And BOF both True as "no patient selected" and
    ''' return early. The write methods assume it is positioned on the target row.
    ''' </summary>
    Public dyna_patient As DAO.Recordset

    ''' <summary>
    ''' Identifier of each line returned by getListePatients, in the same order. It is cleared at
    ''' the start of each call, so an index into the last returned list gives the matching
    ''' identifiant.
    ''' </summary>
    Public listeIdentifiantsPatients As New List(Of Integer)
    ''' <summary>
    ''' Identifier of each confrere line returned by getListeOriente, index-aligned with that list;
    ''' getInfosOriente reads it by position.
    ''' </summary>
    Public listeIdentifiantsOriente As New List(Of Integer)

    ''' <summary>
    ''' Opens the file named by accesbd32.basepatient through the shared DAO engine. On any
    ''' exception the message is shown and base_patient keeps its previous value, which is Nothing
    ''' if it was never opened.
    ''' </summary>
    Public Sub open_base_patient()
        Try
            base_patient = DAODBEngine_definst.OpenDatabase(accesbd32.basepatient)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Charge les données patient depuis la carte vitale
    ''' sur une base de recherche strictement localisée
    ''' </summary>
    ''' <param name="en_smg">Préciser s'il s'agit d'un SMG</param>
    Public Sub charger_vitale_manuel(en_smg As Boolean)
        ' Fills the card structures from the current row of dyna_patient, so that row must be
        ' positioned first. The accidenttravail and amofamille groups are emptied before the
        ' reset: Type 0, a one-element Fields array and FieldsCount 0, so nothing from a previous
        ' card survives in them.
        Teleservices.structures_publiques_cartevitale.VITALE.accidenttravail.Type = 0
        Teleservices.structures_publiques_cartevitale.VITALE.accidenttravail.Fields = New String(0) {}
        Teleservices.structures_publiques_cartevitale.VITALE.accidenttravail.FieldsCount = 0
        Teleservices.structures_publiques_cartevitale.VITALE.amofamille.Type = 0
        Teleservices.structures_publiques_cartevitale.VITALE.amofamille.Fields = New String(0) {}
        Teleservices.structures_publiques_cartevitale.VITALE.amofamille.FieldsCount = 0

        ' After Initialize, the five counters of cbenef(1) are zeroed so any loop over them sees
        ' no entries. cbenef uses the fixed index 1, while the benef entries below use benec.
        Teleservices.structures_publiques_cartevitale.VITALE.Initialize()
        Teleservices.structures_publiques_cartevitale.VITALE.cbenef(1).nbdonneescomp = 0
        Teleservices.structures_publiques_cartevitale.VITALE.cbenef(1).nbmutuelle = 0
        Teleservices.structures_publiques_cartevitale.VITALE.cbenef(1).nbpercc = 0
        Teleservices.structures_publiques_cartevitale.VITALE.cbenef(1).nbperdamo = 0
        Teleservices.structures_publiques_cartevitale.VITALE.cbenef(1).nbpermutuelle = 0
        ' Slot benec of benef gets a fresh 18-element Fields array (indices 0 to 17) with
        ' FieldsCount 18 and Type 104. assure below gets 15 elements (0 to 14) with Type 101.
        ' Every field index used afterwards must stay inside these bounds.
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields = New String(17) {}
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).FieldsCount = 18
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Type = 104
        Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields = New String(14) {}
        Teleservices.structures_publiques_cartevitale.VITALE.assure.Type = 101
        ' The immatriculation number, its key and the identification type are copied through
        ' videsinull without reformatting, so they keep whatever spacing and case the row holds.
        ' controle_patient_base later checks their length and content.
        Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_NUMERO_IMMAT
        ) = accesbd32.videsinull(dyna_patient.Fields("secuassu"))
        Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_CLE_MATRICULE
        ) = accesbd32.videsinull(dyna_patient.Fields("clesecuassu"))
        Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_TYPE_IDENTIFICATION
        ) = accesbd32.videsinull(dyna_patient.Fields("typeimmat"))
        ' The numeric codes are zero-padded by Format to fixed widths: regime to 2 digits, centre
        ' to 4, caisse to 3 and code gestion to 2. A stored centregest of 12 becomes "0012" and a
        ' regime of 1 becomes "01".
        Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_CODE_REGIME
        ) = Format(accesbd32.videsinull(dyna_patient.Fields("regime")), "00")
        Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_CENTRE_GESTIONNAIRE
        ) = Format(accesbd32.videsinull(dyna_patient.Fields("centregest")), "0000")
        Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_CAISSE_GESTIONNAIRE
        ) = Format(accesbd32.videsinull(dyna_patient.Fields("caissegest")), "000")
        Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_CODE_GESTION
        ) = Format(accesbd32.videsinull(dyna_patient.Fields("codegestion")), "00")
        ' Beneficiary fields 11, 13 and 14 are blanked by raw index rather than by named constant,
        ' so no value from a previous card remains in them.
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(11) = ""
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(13) = ""
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(14) = ""
        ' Name placement depends on nomjf. When nomjf is empty, nom (through ucasejc) goes to the
        ' patronymic slot and the usual-name slot is left empty. Otherwise nomjf, not passed
        ' through ucasejc, is the patronymic name and nom becomes the usual name. For nom "ABC"
        ' and nomjf "XYZ", the card gets patronymic "XYZ" and usual name ucasejc("ABC").
        If accesbd32.videsinull(dyna_patient.Fields("nomjf")).Length = 0 Then
            Teleservices.structures_publiques_cartevitale.VITALE.benef(
                Teleservices.structures_publiques_cartevitale.benec
                ).Fields(
                Teleservices.structures_publiques_cartevitale.VITALE_NOM_PATRO
                ) = ucasejc(accesbd32.videsinull(dyna_patient.Fields("nom")))
            Teleservices.structures_publiques_cartevitale.VITALE.benef(
                Teleservices.structures_publiques_cartevitale.benec
                ).Fields(
                Teleservices.structures_publiques_cartevitale.VITALE_NOM_USUEL
                ) = ""
        Else
            Teleservices.structures_publiques_cartevitale.VITALE.benef(
                Teleservices.structures_publiques_cartevitale.benec
                ).Fields(
                Teleservices.structures_publiques_cartevitale.VITALE_NOM_PATRO
                ) = accesbd32.videsinull(dyna_patient.Fields("nomjf"))
            Teleservices.structures_publiques_cartevitale.VITALE.benef(
                Teleservices.structures_publiques_cartevitale.benec
                ).Fields(
                Teleservices.structures_publiques_cartevitale.VITALE_NOM_USUEL
                ) = ucasejc(accesbd32.videsinull(dyna_patient.Fields("nom")))
        End If
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_PRENOM
            ) = ucasejc(accesbd32.videsinull(dyna_patient.Fields("prenom")))
        ' The card birth date is eight date digits followed by "0000". When datelunaire is Null,
        ' the date is rebuilt from dnaiss as four-digit year, two-digit month and two-digit day.
        ' dnaiss goes through zerosinull into FromOADate, so a zero value yields the OLE
        ' Automation base date rather than an empty field.
        If IsDBNull(dyna_patient.Fields("datelunaire").Value) Then
            Teleservices.structures_publiques_cartevitale.VITALE.benef(
                Teleservices.structures_publiques_cartevitale.benec
                ).Fields(
                Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE
                ) = Format(Year(Date.FromOADate(accesbd32.zerosinull(dyna_patient.Fields("dnaiss")))), "0000") &
                Format(Month(Date.FromOADate(accesbd32.zerosinull(dyna_patient.Fields("dnaiss")))), "00") &
                Format(Microsoft.VisualBasic.DateAndTime.Day(Date.FromOADate(accesbd32.zerosinull(dyna_patient.Fields("dnaiss")))), "00") &
                "0000"
        Else
            ' Otherwise datelunaire is taken as text and "0000" is appended, so "19850314" gives
            ' "198503140000". No check on its length or digits is made here.
            Teleservices.structures_publiques_cartevitale.VITALE.benef(
                Teleservices.structures_publiques_cartevitale.benec
                ).Fields(
                Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE
                ) = (dyna_patient.Fields("datelunaire").Value & "0000")
        End If
        ' The address is spread over the five address slots. Only ADRESSE2 carries the stored
        ' street line; ADRESSE, ADRESSE3 and ADRESSE4 are empty, and ADRESSE5 holds postcode and
        ' town.
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE
            ) = ""
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE2
            ) = ucasejc(accesbd32.videsinull(dyna_patient.Fields("adresse")))
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE3
            ) = ""
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE4
            ) = ""
        ' Postcode and town are joined with one space and cut to 32 characters, e.g. cp "12345"
        ' and ville "TOWN" give "12345 TOWN". mise_a_jour_champs_patient later splits this line on
        ' its first five characters, so the postcode has to come first.
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE5
            ) = Left(ucasejc(accesbd32.videsinull(dyna_patient.Fields("cp"))) & " " & ucasejc(accesbd32.videsinull(dyna_patient.Fields("ville"))), 32)
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_RANG_GEMELLAIRE
            ) = accesbd32.videsinull(dyna_patient.Fields("ranggem"))
        ' Quality is padded to two digits, so a stored 0 becomes "00", the form tested by the "00"
        ' comparisons in mise_a_jour_champs_patient.
        Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_QUALITE
            ) = Format(accesbd32.videsinull(dyna_patient.Fields("qualite")), "00")

        ' The patient array is addressed at the fixed index 1 here. Its nom and prenom come from
        ' the card fields just filled, so nom is the patronymic name (nomjf when that column is
        ' set). The assured names come straight from nomassu and prenomassu.
        Teleservices.structures_publiques_cartevitale.indpat = 1
        Teleservices.structures_publiques_cartevitale.patient(
            Teleservices.structures_publiques_cartevitale.indpat
            ).nom =
            Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_NOM_PATRO
            )
        Teleservices.structures_publiques_cartevitale.patient(
            Teleservices.structures_publiques_cartevitale.indpat
            ).prenom =
            Teleservices.structures_publiques_cartevitale.VITALE.benef(
            Teleservices.structures_publiques_cartevitale.benec
            ).Fields(
            Teleservices.structures_publiques_cartevitale.VITALE_PRENOM
            )
        Teleservices.structures_publiques_cartevitale.patient(
            Teleservices.structures_publiques_cartevitale.indpat
            ).nomass =
            ucasejc(accesbd32.videsinull(dyna_patient.Fields("nomassu")))
        Teleservices.structures_publiques_cartevitale.patient(
            Teleservices.structures_publiques_cartevitale.indpat
            ).prenomass =
            ucasejc(accesbd32.videsinull(dyna_patient.Fields("prenomassu")))
        ' datenais is built as dd/MM/yyyy. Unlike the card date above, the test here is IsNumeric
        ' rather than IsDBNull. A numeric datelunaire such as "19850314" is rearranged to
        ' "14/03/1985". Otherwise dnaiss is used when it is a date; when it is not, datenais keeps
        ' whatever it held before.
        If Not IsNumeric(dyna_patient.Fields("datelunaire").Value) Then
            If IsDate(dyna_patient.Fields("dnaiss").Value) Then
                Teleservices.structures_publiques_cartevitale.patient(
                    Teleservices.structures_publiques_cartevitale.indpat
                    ).datenais = Format(dyna_patient.Fields("dnaiss").Value, "dd/MM/yyyy")
            Else
            End If
        Else
            Teleservices.structures_publiques_cartevitale.patient(
                Teleservices.structures_publiques_cartevitale.indpat
                ).datenais =
                Microsoft.VisualBasic.Right(dyna_patient.Fields("datelunaire").Value, 2) & "/" &
                Mid(dyna_patient.Fields("datelunaire").Value, 5, 2) & "/" &
                Microsoft.VisualBasic.Left(dyna_patient.Fields("datelunaire").Value, 4)
        End If
        ' datefincentpcent and datefindroits become empty strings when Null and formatted text
        ' otherwise.
        If IsDBNull(dyna_patient.Fields("datefincentpcent").Value) Then
            Teleservices.structures_publiques_cartevitale.patient(
                Teleservices.structures_publiques_cartevitale.indpat
                ).datefincentpcent = ""
        Else
            Teleservices.structures_publiques_cartevitale.patient(
                Teleservices.structures_publiques_cartevitale.indpat
                ).datefincentpcent = Format(dyna_patient.Fields("datefincentpcent").Value, "dd/MM/yyyy")
        End If
        If IsDBNull(dyna_patient.Fields("datefindroits").Value) Then
            Teleservices.structures_publiques_cartevitale.patient(
                Teleservices.structures_publiques_cartevitale.indpat
                ).datefindroits = ""
        Else
            Teleservices.structures_publiques_cartevitale.patient(
                Teleservices.structures_publiques_cartevitale.indpat
                ).datefindroits = Format(dyna_patient.Fields("datefindroits").Value, "dd/mm/yyyy")
        End If
        ' A row that fails controle_patient_base leaves the structures filled but sets benec to 0.
        ' ok_dechargement_tla and getInfoRtfDeBasePatient treat benec 0 as no usable beneficiary.
        ' The check itself may show a message box.
        If controle_patient_base() < 0 Then
            Teleservices.structures_publiques_cartevitale.benec = 0
        End If
        ' charge_orgadest and initSTSfse are called last, after VITALE and patient(1) are filled,
        ' and they run whether or not benec was reset to 0.
        Interface_entree_librairie.charge_orgadest(en_smg)
        Interface_entree_librairie.initSTSfse()
    End Sub

    ''' <summary>
    ''' Contrôle préalable des informations destinées à futures recherches-patient
    ''' </summary>
    ''' <returns>0 si OK / -1 si Ko et création nécessaire du dossier</returns>
    Public Function controle_patient_base() As Short
        ' Checks run in a fixed order and the first failure returns -1; only the ranggem and
        ' typeimmat failures tell the user why. A row passes and returns 0 when it has: nomassu
        ' set, a birth date in dnaiss or datelunaire, a rang, a 13-character secuassu, a numeric
        ' qualite, a numeric key accepted by controlecleassure, and typeimmat A or B.
        If accesbd32.videsinull(dyna_patient.Fields("nomassu")) = "" Then Return -1
        If accesbd32.videsinull(dyna_patient.Fields("dnaiss")) = "" And
            accesbd32.videsinull(dyna_patient.Fields("datelunaire")) = "" Then Return -1
        If accesbd32.videsinull(dyna_patient.Fields("ranggem")) = "" Then
            MsgBox("Contrôle patient : rang gemmellaire non renseigné")
            Return -1
        End If
        ' The immatriculation must be exactly 13 characters after videsinull. A number with its
        ' key appended (15 characters) or a shorter one fails.
        If Len(accesbd32.videsinull(dyna_patient.Fields("secuassu"))) <> 13 Then Return -1
        If Not (IsNumeric(accesbd32.videsinull(dyna_patient.Fields("qualite")))) Then Return -1
        If Len(accesbd32.videsinull(dyna_patient.Fields("clesecuassu"))) < 1 Then Return -1
        If Not (IsNumeric(accesbd32.videsinull(dyna_patient.Fields("clesecuassu")))) Then
            Return -1
        Else
            ' Val turns the key text into a number, e.g. "07" into 7, before controlecleassure
            ' checks it against secuassu; a negative result from that check rejects the row.
            Dim clé As Short
            clé = Val(accesbd32.videsinull(dyna_patient.Fields("clesecuassu")))
            If gmanuelle.controlecleassure(accesbd32.videsinull(dyna_patient.Fields("secuassu")), clé) < 0 Then Return -1
        End If
        ' The comparison is exact and case-sensitive, so only "A" or "B" pass, while "a" or " A"
        ' fail.
        If accesbd32.videsinull(dyna_patient.Fields("typeimmat")) = "" Or
            (accesbd32.videsinull(dyna_patient.Fields("typeimmat")) <> "A" And accesbd32.videsinull(dyna_patient.Fields("typeimmat")) <> "B") Then
            MsgBox("Type immatriculation invalide")
            Return -1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Appends a new patient row built from the card structures. The identifier is one more than
    ''' the current maximum, or 1 for an empty table, and is also stored in noidpat and
    ''' identpatient. It is set on the new row before mise_a_jour_champs_patient runs, because that
    ''' method reads identifiant to rebuild the periodecodecouv rows.
    ''' </summary>
    Public Sub db_dyna_add_patient(indpati As Integer)
        Dim dbsqlstr As String = "select max (identifiant) as [maxid] from patient"
        snap_patient = base_patient.OpenRecordset(dbsqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' MAX over an empty table still returns one row holding Null, so the Null test, not EOF,
        ' decides the first identifier.
        If IsDBNull(snap_patient.Fields("maxid").Value) Then
            noidpat = 1
        Else
            snap_patient.MoveFirst()
            noidpat = snap_patient.Fields("maxid").Value + 1
        End If
        identpatient = noidpat
        ' The snapshot used for the maximum is closed and released before the insert, leaving
        ' dyna_patient as the only open patient recordset.
        snap_patient.Close()
        snap_patient = Nothing
        dyna_patient.AddNew()
        dyna_patient.Fields("identifiant").Value = noidpat
        ' Each fc field of a new row gets the same constant &H80000008. val_patient and
        ' ajout_patient_xml write the same value, but over a different field set: they include
        ' fcadresse, while this method includes fclnaiss.
        dyna_patient.Fields("fcdnaiss").Value = &H80000008
        dyna_patient.Fields("fcnom").Value = &H80000008
        dyna_patient.Fields("fcprenom").Value = &H80000008
        dyna_patient.Fields("fclnaiss").Value = &H80000008
        dyna_patient.Fields("fctel").Value = &H80000008
        dyna_patient.Fields("fctelp").Value = &H80000008
        dyna_patient.Fields("fcville").Value = &H80000008
        dyna_patient.Fields("fccp").Value = &H80000008
        dyna_patient.Fields("fcsecu").Value = &H80000008
        Call mise_a_jour_champs_patient(indpati)
        ' datecre is written as dd/MM/yyyy text after the card fields. Update(1, False) then saves
        ' with DAO's regular update type, and MoveFirst repositions the recordset for the next
        ' reader.
        dyna_patient.Fields("datecre").Value = Now().ToString("dd/MM/yyyy")
        dyna_patient.Update(1, False)
        dyna_patient.MoveFirst()
    End Sub

    ''' <summary>
    ''' Rewrites the first row of dyna_patient from the card structures. dyna_patient must hold at
    ''' least one row, since MoveFirst and Edit need a current record. indpati is an untyped ByRef
    ''' argument, converted to Integer when passed on.
    ''' </summary>
    Public Sub db_dyna_upd_patient(ByRef indpati)
        dyna_patient.MoveFirst()
        dyna_patient.Edit()
        Call mise_a_jour_champs_patient(indpati)
        dyna_patient.Update(1, False)
    End Sub


    ''' <summary>
    ''' Mise à jour des champs de la base patient
    ''' </summary>
    ''' <param name="indpati"></param>
    Public Sub mise_a_jour_champs_patient(indpati As Integer)
        ' Copies card data from VITALE.assure, VITALE.benef and Strfse.facfse into the current row
        ' of dyna_patient and refreshes patient(indpati). The caller must already have called
        ' AddNew or Edit, and must call Update afterwards. Most beneficiary values come from
        ' benef(indpati), but nomassu and prenomassu always come from benef(1).
        dyna_patient.Fields("secuassu").Value =
            Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_NUMERO_IMMAT
                    )
        ' serievitale takes the card series number; faitMiseAJourPatient compares the two to
        ' decide whether an update is needed.
        dyna_patient.Fields("serievitale").Value = Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_NUMERO_SERIE
                    )
        ' sEXE is only filled when Null, from the first character of the immatriculation. "1"
        ' gives "H"; any other first character, including an empty number, gives "F". An existing
        ' value is never overwritten.
        If IsDBNull(dyna_patient.Fields("sEXE").Value) Then
            If Microsoft.VisualBasic.Left(
                            Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
                                    Teleservices.structures_publiques_cartevitale.VITALE_NUMERO_IMMAT
                                    ), 1) = "1" Then
                dyna_patient.Fields("sEXE").Value = "H"
            Else
                dyna_patient.Fields("sEXE").Value = "F"
            End If
        End If
        ' The key goes through Val and Format "00", so "7" is stored as "07".
        dyna_patient.Fields("clesecuassu").Value = Format(Val(Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_CLE_MATRICULE
                    )), "00")
        dyna_patient.Fields("typeimmat").Value = Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_TYPE_IDENTIFICATION
                    )
        dyna_patient.Fields("regime").Value = Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_CODE_REGIME
                    )
        dyna_patient.Fields("centregest").Value = Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_CENTRE_GESTIONNAIRE
                    )
        dyna_patient.Fields("caissegest").Value = Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_CAISSE_GESTIONNAIRE
                    )
        dyna_patient.Fields("codegestion").Value = Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_CODE_GESTION
                    )
        ' nomassu always comes from benef(1), whatever indpati is.
        dyna_patient.Fields("nomassu").Value = Teleservices.structures_publiques_cartevitale.VITALE.benef(1).Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_NOM_PATRO
                    )
        ' prenomassu is rewritten only when it differs ignoring case, so a stored value that
        ' differs only in capitals is kept.
        If UCase(accesbd32.videsinull(dyna_patient.Fields("prenomassu"))) <> UCase(Teleservices.structures_publiques_cartevitale.VITALE.benef(
            1
            ).Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_PRENOM
                    )) Then
            dyna_patient.Fields("prenomassu").Value = Teleservices.structures_publiques_cartevitale.VITALE.benef(1).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_PRENOM
                        )
        End If
        ' codald is the result of voirald_maj for this beneficiary's ALD field, with
        ' date_de_reference_AMO passed as both date arguments.
        dyna_patient.Fields("codald").Value = Interface_entree_vitale.voirald_maj(
                    indpati,
                    Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                            Teleservices.structures_publiques_cartevitale.VITALE_ALD
                            ),
                    date_de_reference_AMO,
                    date_de_reference_AMO
                )
        dyna_patient.Fields("ranggem").Value = Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_RANG_GEMELLAIRE
                    )
        ' secu is set to the immatriculation followed by its key only for quality "00"; for other
        ' qualities the stored secu is left as it was. getListePatients matches search text
        ' against this column.
        If Teleservices.structures_publiques_cartevitale.VITALE.benef(
                        indpati).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_QUALITE
                        ) = "00" Then
            dyna_patient.Fields("secu").Value =
                        Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
                            Teleservices.structures_publiques_cartevitale.VITALE_NUMERO_IMMAT
                            ) &
                        Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(
                            Teleservices.structures_publiques_cartevitale.VITALE_CLE_MATRICULE
                            )
        End If
        dyna_patient.Fields("qualite").Value = Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_QUALITE
                    )
        ' situationfactu is the code getCodeSituation returns for this beneficiary's situation
        ' field.
        dyna_patient.Fields("situationfactu").Value = Interface_entree_vitale.getCodeSituation(
                    indpati,
                    Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                            Teleservices.structures_publiques_cartevitale.VITALE_SITUATION
                            )
                    )
        ' The four tla_ fields are written back through videsinull. This replaces Null with that
        ' function's result and keeps any other value unchanged.
        dyna_patient.Fields("tla_typecontexte").Value = accesbd32.videsinull(dyna_patient.Fields("tla_typecontexte"))
        dyna_patient.Fields("tla_accidentdc").Value = accesbd32.videsinull(dyna_patient.Fields("tla_accidentdc"))
        dyna_patient.Fields("tla_noacctrav").Value = accesbd32.videsinull(dyna_patient.Fields("tla_noacctrav"))
        dyna_patient.Fields("tla_zoneamc").Value = accesbd32.videsinull(dyna_patient.Fields("tla_zoneamc"))
        ' In TLA mode tla_recup is set True; otherwise it is set False, and ok_dechargement_tla
        ' then refuses TLA use unless a card is present.
        If Teleservices.structures_publiques_cartevitale.VITALE_MODE_TLA Then
            dyna_patient.Fields("tla_recup").Value = True
            ' For read type 2 with coverage periods on the card, this patient's periodecodecouv
            ' rows are deleted first and then rebuilt from percc(1) to percc(nbpercc). The table
            ' therefore mirrors the card instead of accumulating rows. The row's identifiant must
            ' already be set.
            If Teleservices.structures_publiques_cartevitale.VITALE_TYPE_LECTURE = 2 Then
                If Teleservices.structures_publiques_cartevitale.VITALE.cbenef(indpati).nbpercc > 0 Then
                    Dim strSelect As String = "select * from periodecodecouv where idpatient=" & Trim(dyna_patient.Fields("identifiant").Value)
                    Dim rs As DAO.Recordset = base_patient.OpenRecordset(strSelect, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    While Not rs.EOF
                        rs.Delete()
                        rs.MoveNext()
                    End While
                    For i As Integer = 1 To Teleservices.structures_publiques_cartevitale.VITALE.cbenef(indpati).nbpercc
                        rs.AddNew()
                        rs.Fields("idpatient").Value = dyna_patient.Fields("identifiant").Value
                        ' Each period takes its start and end from Fields(0) and Fields(1), stored
                        ' as Null when empty and converted by cvdatejjmmaaaa otherwise, followed
                        ' by the two codes from Fields(2) and Fields(3).
                        If Teleservices.structures_publiques_cartevitale.VITALE.cbenef(indpati).percc(i).Fields(0) = "" Then
                            rs.Fields("datedebut").Value = DBNull.Value
                        Else
                            rs.Fields("datedebut").Value = Interface_entree_vitale.cvdatejjmmaaaa(Teleservices.structures_publiques_cartevitale.VITALE.cbenef(indpati).percc(i).Fields(0))
                        End If
                        If Teleservices.structures_publiques_cartevitale.VITALE.cbenef(indpati).percc(i).Fields(1) = "" Then
                            rs.Fields("datefin").Value = DBNull.Value
                        Else
                            rs.Fields("datefin").Value = Interface_entree_vitale.cvdatejjmmaaaa(Teleservices.structures_publiques_cartevitale.VITALE.cbenef(indpati).percc(i).Fields(1))
                        End If
                        rs.Fields("codeald").Value = Teleservices.structures_publiques_cartevitale.VITALE.cbenef(indpati).percc(i).Fields(2)
                        rs.Fields("codesitu").Value = Teleservices.structures_publiques_cartevitale.VITALE.cbenef(indpati).percc(i).Fields(3)
                        rs.Update(1)
                    Next i
                End If
            End If
        Else
            dyna_patient.Fields("tla_recup").Value = False
        End If
        ' Complementary data come from two places. With read type 2 they are copied from
        ' Strfse.facfse.ident.cc, and noadhermut is written only when a contract is present and
        ' voirdroitscomp answers "O". With any other read type, identmutuelle, droits and
        ' garanties come from the card fields and voirdroitscomp.
        If Teleservices.structures_publiques_cartevitale.VITALE_TYPE_LECTURE = 2 Then
            If Strfse.facfse.ident.cc.contrat <> "" And Interface_entree_vitale.voirdroitscomp(indpati, date_de_reference_AMC, Strfse.facfse.ident.en_AME, Date.MinValue) = "O" Then
                dyna_patient.Fields("noadhermut").Value = Strfse.facfse.ident.cc.noadherent
            End If
            dyna_patient.Fields("identmutuelle").Value = Rtrim(Strfse.facfse.ident.cc.contrat)
            dyna_patient.Fields("hotegestionnaireAMC").Value = Strfse.facfse.ident.cc.hote
            dyna_patient.Fields("traitementAMC").Value = Strfse.facfse.ident.cc.indictrt
            dyna_patient.Fields("domaineAMC").Value = Trim(Strfse.facfse.ident.cc.domaine)
            dyna_patient.Fields("routagefluxAMC").Value = Strfse.facfse.ident.cc.Routage
            dyna_patient.Fields("aiguillageSTS").Value = Strfse.facfse.ident.cc.aiguillage
            dyna_patient.Fields("noamc").Value = Strfse.facfse.ident.cc.numeroAMC
            dyna_patient.Fields("noassureAMC").Value = Strfse.facfse.ident.cc.identifiantassureAMC
        Else
            dyna_patient.Fields("identmutuelle").Value = Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_COMPL_MUTUELLE
                        )
            ' droitsmutuelle stores the answer of voirdroitscomp, called with Date.MinValue as its
            ' last argument.
            dyna_patient.Fields("droitsmutuelle").Value = Interface_entree_vitale.voirdroitscomp(indpati, date_de_reference_AMC, Strfse.facfse.ident.en_AME, Date.MinValue)
            dyna_patient.Fields("garantiesmutuelle").Value = Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_COMPL_GARANTIES
                        )
            ' Outside TLA mode the adherent number from facfse is kept only when it is non-empty
            ' and voirdroitscomp answers "O"; in TLA mode noadhermut is left untouched on this
            ' path.
            If Not Teleservices.structures_publiques_cartevitale.VITALE_MODE_TLA Then
                If Strfse.facfse.ident.cc.noadherent <> "" And Interface_entree_vitale.voirdroitscomp(indpati, date_de_reference_AMC, Strfse.facfse.ident.en_AME, Date.MinValue) = "O" Then
                    dyna_patient.Fields("noadhermut").Value = Strfse.facfse.ident.cc.noadherent
                End If
            End If
            dyna_patient.Fields("garantiesmutuelle").Value = Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_COMPL_GARANTIES
                        )
        End If
        ' patient(indpati) is rebuilt from the card: first the names, then an address made of
        ' ADRESSE followed by each non-blank line from ADRESSE2 to ADRESSE4 on a new CRLF line.
        Teleservices.structures_publiques_cartevitale.patient(indpati).nom = Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_NOM_PATRO
                    )
        Teleservices.structures_publiques_cartevitale.patient(indpati).prenom = Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_PRENOM
                    )
        Teleservices.structures_publiques_cartevitale.patient(indpati).adresse = Teleservices.structures_publiques_cartevitale.VITALE.benef(
            indpati
            ).Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE
                    )
        If Trim(Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE2)) <> "" Then
            Teleservices.structures_publiques_cartevitale.patient(
                indpati
                ).adresse = Teleservices.structures_publiques_cartevitale.patient(
                    indpati
                    ).adresse & vbCrLf & Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE2
                    )
        End If
        If Trim(Teleservices.structures_publiques_cartevitale.VITALE.benef(
                    indpati).Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE3
                    )) <> "" Then
            Teleservices.structures_publiques_cartevitale.patient(
                    indpati
                    ).adresse = Teleservices.structures_publiques_cartevitale.patient(
                        indpati
                        ).adresse & vbCrLf & Teleservices.structures_publiques_cartevitale.VITALE.benef(
                        indpati
                        ).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE3)
        End If
        If Trim(Teleservices.structures_publiques_cartevitale.VITALE.benef(
                        indpati
                        ).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE4
                        )) <> "" Then
            Teleservices.structures_publiques_cartevitale.patient(
                    indpati
                    ).adresse = Teleservices.structures_publiques_cartevitale.patient(
                        indpati
                        ).adresse & vbCrLf & Teleservices.structures_publiques_cartevitale.VITALE.benef(
                        indpati
                    ).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE4
                    )
        End If
        ' The last address line is split when its first five characters are numeric and above
        ' 1000: "12345 TOWN" gives cp "12345" and ville " TOWN", leading space kept. A line such
        ' as "00999 X" (999) or one starting with letters is appended to the address instead. When
        ' ADRESSE5 is blank, cp and ville keep their earlier values.
        If Trim(Teleservices.structures_publiques_cartevitale.VITALE.benef(
                        indpati
                    ).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE5
                    )) <> "" Then
            If IsNumeric(
                    Left(
                        Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                            Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE5
                            ), 5)) Then
                If Left(
                        Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                            Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE5
                            ), 5) > 1000 Then
                    Teleservices.structures_publiques_cartevitale.patient(
                        indpati
                        ).cp = Left(Teleservices.structures_publiques_cartevitale.VITALE.benef(
                        indpati
                    ).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE5
                    ), 5)
                    Teleservices.structures_publiques_cartevitale.patient(
                        indpati
                        ).ville = Right(Teleservices.structures_publiques_cartevitale.VITALE.benef(
                        indpati
                    ).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE5
                    ), Len(Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE5
                    )) - 5)
                Else
                    Teleservices.structures_publiques_cartevitale.patient(
                    indpati
                ).adresse = Teleservices.structures_publiques_cartevitale.patient(
                    indpati
                ).adresse & vbCrLf & Teleservices.structures_publiques_cartevitale.VITALE.benef(
                    indpati
                ).Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE5
                )
                End If
            Else
                Teleservices.structures_publiques_cartevitale.patient(
                indpati
            ).adresse = Teleservices.structures_publiques_cartevitale.patient(
                indpati
            ).adresse & vbCrLf & Teleservices.structures_publiques_cartevitale.VITALE.benef(
                indpati
            ).Fields(
                Teleservices.structures_publiques_cartevitale.VITALE_ADRESSE5
            )
            End If
        End If
        ' datenais is rebuilt as dd/MM/yyyy from the card date: "198503140000" gives "14/03/1985",
        ' and an empty card date gives "//".
        Teleservices.structures_publiques_cartevitale.patient(
            indpati
        ).datenais =
            Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 7, 2) & "/" &
            Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 5, 2) & "/" &
            Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 4)
        ' The assured address is copied only when the quality held in patient(indpati), which this
        ' method does not set, is "00" and the rebuilt address is non-empty.
        If Teleservices.structures_publiques_cartevitale.patient(indpati).qualite = "00" Then
            If Teleservices.structures_publiques_cartevitale.patient(indpati).adresse <> "" Then
                dyna_patient.Fields("adresseassu").Value = Teleservices.structures_publiques_cartevitale.patient(indpati).adresse
                dyna_patient.Fields("cpassu").Value = Teleservices.structures_publiques_cartevitale.patient(indpati).cp
                dyna_patient.Fields("villeassu").Value = Teleservices.structures_publiques_cartevitale.patient(indpati).ville
            End If
        End If
        ' When facfse marks patientmedecinreferent, conventionreferent receives field 2 of the
        ' practitioner card block.
        If Strfse.facfse.ident.patientmedecinreferent Then
            dyna_patient.Fields("conventionreferent").Value = Teleservices.structures_publiques_cps.bloc1cps.Fields(2)
        End If
        ' nom and prenom are replaced only when they differ ignoring case. The new prenom is
        ' capitalised, first character upper and the rest lower, so "ANNE-MARIE" is stored as
        ' "Anne-marie".
        If UCase(accesbd32.videsinull(dyna_patient.Fields("nom"))) <> UCase(Teleservices.structures_publiques_cartevitale.patient(indpati).nom) Then
            dyna_patient.Fields("nom").Value = Teleservices.structures_publiques_cartevitale.patient(indpati).nom
        End If
        If UCase(accesbd32.videsinull(dyna_patient.Fields("prenom"))) <> UCase(Teleservices.structures_publiques_cartevitale.patient(indpati).prenom) Then
            dyna_patient.Fields("prenom").Value = Microsoft.VisualBasic.Left(Teleservices.structures_publiques_cartevitale.patient(indpati).prenom, 1).ToUpper() & Microsoft.VisualBasic.Right(Teleservices.structures_publiques_cartevitale.patient(indpati).prenom, Teleservices.structures_publiques_cartevitale.patient(indpati).prenom.Length - 1).ToLower()
        End If
        ' datelunaire gets the first eight characters of the card date when datenais is at least 8
        ' characters long. dnaiss is written only when datenais parses as a date, so a
        ' calendar-impossible date can still reach datelunaire.
        If Not Len(Teleservices.structures_publiques_cartevitale.patient(indpati).datenais) < 8 Then dyna_patient.Fields("datelunaire").Value = Microsoft.VisualBasic.Left(Teleservices.structures_publiques_cartevitale.VITALE.benef(indpati).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 8)
        If IsDate(Teleservices.structures_publiques_cartevitale.patient(indpati).datenais) Then dyna_patient.Fields("dnaiss").Value = Format(Teleservices.structures_publiques_cartevitale.patient(indpati).datenais, "dd/mm/yyyy")
        ' Address, postcode and town are filled only when the stored address is empty, so a
        ' hand-entered address is never replaced by the card. cp and ville are set only when a
        ' postcode was split out above.
        If accesbd32.videsinull(dyna_patient.Fields("adresse")) = "" Then
            If Teleservices.structures_publiques_cartevitale.patient(indpati).adresse <> "" Then
                dyna_patient.Fields("adresse").Value = Teleservices.structures_publiques_cartevitale.patient(indpati).adresse
                If Trim(Teleservices.structures_publiques_cartevitale.patient(indpati).cp) <> "" Then
                    dyna_patient.Fields("cp").Value = Teleservices.structures_publiques_cartevitale.patient(indpati).cp : dyna_patient.Fields("ville").Value = Teleservices.structures_publiques_cartevitale.patient(indpati).ville
                End If
            End If
        End If
        dyna_patient.Fields("datemaj").Value = Format(Now, "dd/MM/yyyy")
        ' lienassu is mapped from quality: "04" gives 2, "09" gives 3, "02", "03", "05" and "08"
        ' give 0, and "00" gives an empty value. Any other code leaves the field unchanged.
        Select Case Teleservices.structures_publiques_cartevitale.patient(indpati).qualite
            Case "04"
                dyna_patient.Fields("lienassu").Value = 2
            Case "02"
                dyna_patient.Fields("lienassu").Value = 0
            Case "03"
                dyna_patient.Fields("lienassu").Value = 0
            Case "05"
                dyna_patient.Fields("lienassu").Value = 0
            Case "08"
                dyna_patient.Fields("lienassu").Value = 0
            Case "00"
                dyna_patient.Fields("lienassu").Value = ""
            Case "09"
                dyna_patient.Fields("lienassu").Value = 3
        End Select
    End Sub

    ''' <summary>
    ''' Saves the patient through interface_librairie.maj_donnees_patient, choosing the path from
    ''' the gmanuelle flags. With modpatient set and a non-negative identifier, an existing row is
    ''' edited inside a transaction and the method returns. When that row is absent or modpatient is
    ''' 0, a set suppatient stops here. Otherwise noupatient creates a new row and leaves
    ''' dyna_patient on it.
    ''' </summary>
    Public Sub val_patient(identPatient As Integer)
        If identPatient > -1 Then
            If gmanuelle.modpatient <> 0 Then
                Dim identifPatient = identPatient
                Dim request = "select * from patient where identifiant=" & identifPatient
                ' db_dyna_patient replaces dyna_patient, so the previous selection is lost even
                ' when no row is found.
                db_dyna_patient(request)
                If Not (dyna_patient.EOF And dyna_patient.BOF) Then
                    dyna_patient.MoveFirst()
                    dyna_patient.Edit()
                    ' The transaction starts after Edit and is committed after Update, so the
                    ' values written by maj_donnees_patient are saved as one unit.
                    DAODBEngine_definst.BeginTrans()
                    interface_librairie.maj_donnees_patient()
                    dyna_patient.Update(1, False)
                    DAODBEngine_definst.CommitTrans()
                    Exit Sub
                End If
            End If
        End If
        ' A set suppatient flag ends the method with nothing saved.
        If gmanuelle.suppatient <> 0 Then Exit Sub
        If gmanuelle.noupatient <> 0 Then
            Dim requete As String, snap As DAO.Recordset
            ' The new identifier is the maximum plus one, or 0 when the table is empty;
            ' db_dyna_add_patient starts at 1 instead.
            requete = "select max (identifiant) as [maxid] from patient"
            snap = base_patient.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            Dim identifPatient
            If IsDBNull(snap.Fields("maxid").Value) Then
                identifPatient = 0
            Else
                snap.MoveFirst()
                identifPatient = snap.Fields("maxid").Value + 1
            End If
            ' Str puts a leading space before positive numbers, which Trim removes: Str(12) is "
            ' 12", giving the condition identifiant=12.
            requete = "select * from patient where identifiant=" & Trim(Str(identifPatient))
            db_dyna_patient(requete)
            ' The insert happens only when no row already has the computed identifier. Afterwards
            ' dyna_patient is reopened on the new row, so callers see it as current.
            If (dyna_patient.EOF And dyna_patient.BOF) Then
                DAODBEngine_definst.BeginTrans()
                dyna_patient.AddNew()
                dyna_patient.Fields("identifiant").Value = identifPatient
                dyna_patient.Fields("fcnom").Value = &H80000008
                dyna_patient.Fields("fcprenom").Value = &H80000008
                dyna_patient.Fields("fcadresse").Value = &H80000008
                dyna_patient.Fields("fccp").Value = &H80000008
                dyna_patient.Fields("fcville").Value = &H80000008
                dyna_patient.Fields("fctel").Value = &H80000008
                dyna_patient.Fields("fctelp").Value = &H80000008
                dyna_patient.Fields("fcsecu").Value = &H80000008
                dyna_patient.Fields("fcdnaiss").Value = &H80000008
                interface_librairie.maj_donnees_patient()
                dyna_patient.Update(1, False)
                DAODBEngine_definst.CommitTrans()
                requete = "select * from patient where identifiant=" & Trim(Str(identifPatient))
                db_dyna_patient(requete)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the complementary summary from the current row of dyna_patient, or returns Nothing
    ''' when it is empty. Debut comes from datedebutcomp and Fin from datefinmutuelle. Adherent
    ''' number, domain, routing and host are trimmed; the other values only pass through videsinull.
    ''' </summary>
    Public Function get_donnees_complementaire_base_patient() As Teleservices.structures_publiques_cartevitale.infosComplementairesBase
        If dyna_patient.EOF And dyna_patient.BOF Then Return Nothing
        Return New Teleservices.structures_publiques_cartevitale.infosComplementairesBase() With {
            .Num_OrganismeComplementaire = accesbd32.videsinull(dyna_patient.Fields("identmutuelle")),
            .Debut = accesbd32.videsinull(dyna_patient.Fields("datedebutcomp")),
            .Fin = accesbd32.videsinull(dyna_patient.Fields("datefinmutuelle")),
            .numAdherent = Trim(accesbd32.videsinull(dyna_patient.Fields("noadhermut"))),
            .domaineAMC = Trim(accesbd32.videsinull(dyna_patient.Fields("domaineAMC"))),
            .routageAMC = Trim(accesbd32.videsinull(dyna_patient.Fields("routagefluxAMC"))),
            .IndicateurDeTraitement = accesbd32.videsinull(dyna_patient.Fields("traitementAMC")),
            .AiguillageSTS = accesbd32.videsinull(dyna_patient.Fields("aiguillageSTS")),
            .hotegestionnaireAMC = Trim(accesbd32.videsinull(dyna_patient.Fields("hotegestionnaireAMC"))),
            .conventionreferent = accesbd32.videsinull(dyna_patient.Fields("conventionreferent"))
        }
    End Function

    ''' <summary>
    ''' Closes the previous recordset before opening the new one, so only one dyna_patient is open
    ''' at a time. No type argument is given, which leaves the choice of recordset type to DAO;
    ''' callers then use Edit and AddNew on the result.
    ''' </summary>
    Public Sub db_dyna_patient(ByRef dbsqlstr As String)
        If Not dyna_patient Is Nothing Then
            dyna_patient.Close()
            dyna_patient = Nothing
        End If
        dyna_patient = base_patient.OpenRecordset(dbsqlstr)
    End Sub

    ''' <summary>
    ''' Returns display lines for patients matching critereRecherche and refills
    ''' listeIdentifiantsPatients in the same order. An empty criterion lists every patient. The
    ''' search first runs a broad query and, when that returns nothing, runs a narrower one.
    ''' </summary>
    Public Function getListePatients(critereRecherche As String) As List(Of String)
        ' liste patient (nom, prénom, date naissance)
        Dim modesql As String = "", mp As String = "", np As String = ""
        Dim tbPatient As New List(Of String)
        listeIdentifiantsPatients.Clear()
        If critereRecherche = "" Then
            modesql = "select * from patient order by nom, prenom"
        Else
            ' Without a space, the text is a prefix of nom, nomjf or nomassu (the * is the Jet
            ' LIKE wildcard) or an exact secu.
            If InStrRev(critereRecherche, " ") = 0 Then
                modesql =
                    "select * from patient where nom like '" & accesbd32.trtaccentforlike(gmanuelle.epuresql(critereRecherche)) & "*' or nomjf like '" &
                    accesbd32.trtaccentforlike(gmanuelle.epuresql(critereRecherche)) & "*' or secu='" & gmanuelle.epuresql(critereRecherche) &
                    "' or nomassu like '" & accesbd32.trtaccentforlike(gmanuelle.epuresql(critereRecherche)) & "*' order by nom, prenom"
            Else
                ' With a space, the text is cut at the last space into np and mm: "ABC DEF GH"
                ' gives np "ABC DEF" and mm "GH". Beyond the whole-text prefix and exact secu
                ' tests, a row also matches when nom starts with np and prenom with mm, or when
                ' the assured names do.
                np = accesbd32.trtaccentforlike(Left(gmanuelle.epuresql(critereRecherche), InStrRev(critereRecherche, " ") - 1))
                Dim mm As String = accesbd32.trtaccentforlike(Right(gmanuelle.epuresql(critereRecherche), Len(gmanuelle.epuresql(critereRecherche)) - InStrRev(critereRecherche, " ")))
                modesql =
                    "select * from patient where nom like '" & accesbd32.trtaccentforlike(gmanuelle.epuresql(critereRecherche)) & "*' or secu='" &
                    gmanuelle.epuresql(critereRecherche) & "' or nomassu like '" &
                    accesbd32.trtaccentforlike(gmanuelle.epuresql(critereRecherche)) & "*' or (nom like '" &
                    np & "*' and prenom like '" & mm & "*') or (nomassu like '" & np &
                    "*' and prenomassu like '" & mm & "*') order by nom, prenom"
            End If
        End If
        db_dyna_patient(modesql)
        ' When the first query finds nothing, a criterion starting with a digit is treated as a
        ' secu prefix; anything else is treated as a nom or nomassu prefix. Results are sorted by
        ' nom only.
        If dyna_patient.EOF And dyna_patient.BOF Then
            ' pas trouvé
            ' cherche sur le n° sécu si critère numérique
            ' sinon cherche seulement sur le nom
            If IsNumeric(Microsoft.VisualBasic.Left(critereRecherche, 1)) Then
                modesql = "select * from patient where secu like'" & gmanuelle.epuresql(critereRecherche) & "*' order by nom"
            Else
                modesql = "select * from patient where nom like'" & accesbd32.trtaccentforlike(gmanuelle.epuresql(critereRecherche)) &
                    "*' or nomassu like '" & accesbd32.trtaccentforlike(gmanuelle.epuresql(critereRecherche)) & "*' order by nom"
            End If
            db_dyna_patient(modesql)
            If dyna_patient.EOF And dyna_patient.BOF Then
                Return tbPatient
            End If
            ' Rows from this fallback query format dnaiss directly, with no datelunaire fallback
            ' and no size limit.
            dyna_patient.MoveFirst()
            While Not dyna_patient.EOF
                ' Padding after the name depends on its length: 0 characters get 35 spaces, 1 to 8
                ' get 20, 9 to 15 get 5, longer names none; a tab then separates the first name.
                ' For a 6-letter name the line is date, four spaces, name, 20 spaces, tab, prenom.
                Select Case Len(dyna_patient.Fields("nom").Value)
                    Case 0
                        mp = Space(35)
                    Case 1 To 8
                        mp = Space(20)
                    Case 9 To 15
                        mp = Space(5)
                    Case Else
                        mp = ""
                End Select
                tbPatient.Add(Format(dyna_patient.Fields("dnaiss").Value, "dd/mm/yyyy") & Space(4) & dyna_patient.Fields("nom").Value & mp & Chr(9) & dyna_patient.Fields("prenom").Value)
                listeIdentifiantsPatients.Add(dyna_patient.Fields("identifiant").Value)
                dyna_patient.MoveNext()
            End While
            Return tbPatient
        End If
        dyna_patient.MoveFirst()
        While Not dyna_patient.EOF
            ' Same name padding as the fallback loop.
            Select Case Len(dyna_patient.Fields("nom").Value)
                Case 0
                    mp = Space(35)
                Case 1 To 8
                    mp = Space(20)
                Case 9 To 15
                    mp = Space(5)
                Case Else
                    mp = ""
            End Select
            ' Date column: dnaiss when it holds a valid date; otherwise an eight-character
            ' datelunaire rearranged to dd/MM/yyyy ("19850314" gives "14/03/1985"); otherwise
            ' "??/??/????".
            If Len(accesbd32.videsinull(dyna_patient.Fields("dnaiss"))) = 0 Or
                Not IsDate(accesbd32.videsinull(dyna_patient.Fields("dnaiss"))) Then
                If Len(accesbd32.videsinull(dyna_patient.Fields("datelunaire"))) = 8 Then
                    np = Mid(dyna_patient.Fields("datelunaire").Value, 7, 2) & "/" &
                        Mid(dyna_patient.Fields("datelunaire").Value, 5, 2) & "/" &
                        Microsoft.VisualBasic.Left(dyna_patient.Fields("datelunaire").Value, 4)
                Else
                    np = "??/??/????"
                End If
            Else
                np = Format(dyna_patient.Fields("dnaiss").Value, "dd/MM/yyyy")
            End If
            ' Once more than 32760 lines are collected, the cursor is reset, the user is warned
            ' and the loop stops. The check comes before both Add calls, so both lists keep the
            ' same length.
            If tbPatient.Count > 32760 Then
                Cursor.Current = declare32.vbnormal
                MsgBox("La liste a dépassé le maximum " & vbCrLf & "Elle n'est que partiellement chargée")
                Exit While
            End If
            tbPatient.Add(np & Space(4) & dyna_patient.Fields("nom").Value & mp & Chr(9) & dyna_patient.Fields("prenom").Value)
            listeIdentifiantsPatients.Add(dyna_patient.Fields("identifiant").Value)
            dyna_patient.MoveNext()
        End While
        Return tbPatient
    End Function

    ''' <summary>
    ''' Deletes a confrere and all its medtraitant links after the user confirms. The name is
    ''' matched upper-cased, and a trailing * is added only for names of 15 or more characters, so a
    ''' shorter name must match in full. With no first name given, only confreres whose prenom is
    ''' empty or Null match.
    ''' </summary>
    Public Function supprimerConfrere(nomOriente As String, prenomOriente As String) As Boolean
        Dim modesql As String
        If prenomOriente = "" Then
            modesql = "select * from confrere where nom like '" & gmanuelle.epuresql(UCase(nomOriente)) &
                IIf(Len(nomOriente) >= 15, "*", "") &
                "' and (prenom = '' or prenom is null)"
        Else
            modesql = "select * from confrere where nom like '" & gmanuelle.epuresql(UCase(nomOriente)) &
                IIf(Len(nomOriente) >= 15, "*", "") &
                "' and prenom like '" & gmanuelle.epuresql(UCase(prenomOriente)) &
                IIf(Len(prenomOriente) >= 15, "*", "") & "'"
        End If
        Dim rs As DAO.Recordset,
            rst As DAO.Recordset
        rs = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Returns False with a message when nothing matches. When several rows match, only the row
        ' the recordset is positioned on, the first, is used below.
        If rs.BOF And rs.EOF Then
            MsgBox("Confrère non trouvé !!")
            Return False
        End If
        Dim reponse As Integer
        reponse = MsgBox("Confirmez-vous la suppression du confrère " & nomOriente & " " & prenomOriente & vbCrLf &
                         "ATTENTION TOUTES LES ASSOCIATIONS AVEC LES PATIENTS SERONT PERDUES !!!", MsgBoxStyle.YesNo)
        ' Any answer other than Yes cancels and returns False.
        If reponse <> vbYes Then Return False
        ' Every medtraitant row pointing at this confrere is deleted before the confrere itself,
        ' so no link is left referring to a missing confrere.
        modesql = "select * from medtraitant where identconfrere=" & Trim(Str(rs.Fields("identconfrere").Value))
        rst = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rst.EOF And rst.BOF Then
            'ne fait rien
        Else
            While Not rst.EOF
                rst.Delete()
                rst.MoveNext()
            End While
        End If
        rs.Delete()
        nomOriente = ""
        prenomOriente = ""
        Return True
    End Function

    ''' <summary>
    ''' indexListe is a position in the list last returned by getListeOriente; a position outside
    ''' listeIdentifiantsOriente raises an exception. Returns Nothing when the confrere no longer
    ''' exists, otherwise its nom and prenom through videsinull.
    ''' </summary>
    Public Function getInfosOriente(indexListe As Integer) As infoOriente
        Dim modesql = "select * from confrere where identconfrere=" & Trim(Str(listeIdentifiantsOriente(indexListe)))
        Dim rs As DAO.Recordset = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF Then
            rs.Close()
            Return Nothing
        End If
        Dim info As New infoOriente() With {
            .nom = accesbd32.videsinull(rs.Fields("nom")),
            .prenom = accesbd32.videsinull(rs.Fields("prenom"))
        }
        rs.Close()
        Return info
    End Function

    ''' <summary>
    ''' Lists confreres whose nom starts with entree, ordered by nom, as "nom prenom" lines, and
    ''' refills listeIdentifiantsOriente in the same order. No match gives an empty list and an
    ''' empty identifier list.
    ''' </summary>
    Public Function getListeOriente(entree As String) As List(Of String)
        Dim modesql As String = "", rs As DAO.Recordset, mil As String
        Dim tbOriente As New List(Of String)
        mil = ""
        modesql = "select * from confrere where nom like '" & gmanuelle.epuresql(entree) & "*' order by nom"
        rs = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        listeIdentifiantsOriente.Clear()
        If rs.BOF And rs.EOF Then
        Else
            While Not rs.EOF
                listeIdentifiantsOriente.Add(rs.Fields("identconfrere").Value)
                tbOriente.Add((accesbd32.videsinull(rs.Fields("nom")) & " " & accesbd32.videsinull(rs.Fields("prenom"))))

                rs.MoveNext()
            End While
        End If
        rs.Close()
        rs = Nothing
        Return tbOriente
    End Function

    ''' <summary>
    ''' Stores the card label index on the current patient row. Nothing changes for a negative
    ''' index, a label whose getIdentLibelle is not positive, or no current row. When dateFin is a
    ''' date, it goes to datefincentpcent if the label text contains "100" and to datefindroits
    ''' otherwise. A non-date dateFin only updates the label index.
    ''' </summary>
    Sub majLibellePatientDegrade(indexLibelle As Integer, strLibelle As String, dateFin As String)
        If indexLibelle < 0 Then Exit Sub
        Dim identLibelle As Integer = interface_entree_vitale.getIdentLibelle(indexLibelle)
        If identLibelle > 0 Then
            If dyna_patient.EOF And dyna_patient.BOF Then Exit Sub
            dyna_patient.Edit()
            dyna_patient.Fields("libellecartevitale").Value = indexLibelle
            If IsDate(dateFin) Then
                If InStr(strLibelle, "100") <> 0 Then
                    dyna_patient.Fields("datefincentpcent").Value = CDate(dateFin)
                Else
                    dyna_patient.Fields("datefindroits").Value = CDate(dateFin)
                End If
            End If
            dyna_patient.Update(1, False)
        End If
    End Sub

    ''' <summary>
    ''' Records nomOriente prenomOriente as the patient's treating doctor, through a TRT row in
    ''' medtraitant. Option 1 links only an existing confrere. Option 2 creates the confrere when
    ''' needed. Option 3 asks before replacing a different doctor. Option 4 only shows a message,
    ''' and 0 or any other value does nothing.
    ''' </summary>
    Public Sub majautremt(nomOriente As String, prenomOriente As String)
        Dim modesql As String,
            rsAutre As DAO.Recordset,
            rs As DAO.Recordset,
            ymt As Integer

        If dyna_patient.EOF And dyna_patient.BOF Then Exit Sub
        ' GetPrivateProfileint reads an integer from key optionautmt of section general in the
        ' tcecini file and returns the default 3 when the key is missing.
        Select Case declare32.GetPrivateProfileint("general", "optionautmt", 3, tcecini)
            Case 0
                'ne fait rien
            Case 1
                ' Option 1: the confrere must match nom and prenom exactly after Trim, with quotes
                ' doubled. If it does and the patient has no TRT link yet, one is added. An
                ' existing TRT link is left as is, even when it points at another confrere.
                modesql = "select * from confrere where nom='" & Replace(Trim(nomOriente), "'", "''") & "' and prenom='" & Replace(Trim(prenomOriente), "'", "''") & "'"
                rs = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If rs.EOF And rs.BOF Then
                    'rien à faire
                Else
                    modesql = "select * from medtraitant where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and convention ='TRT'"
                    rsAutre = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If rsAutre.EOF And rsAutre.BOF Then
                        rsAutre.AddNew()
                        rsAutre.Fields("identgene").Value = dyna_patient.Fields("identifiant").Value
                        rsAutre.Fields("identconfrere").Value = rs.Fields("identconfrere").Value
                        rsAutre.Fields("convention").Value = "TRT"
                        rsAutre.Update(1, False)
                    Else
                        'il existe déja dans la base médicin traitant (la convention doit être forcement TRT)
                    End If
                    rsAutre.Close()
                    rsAutre = Nothing
                End If
                rs.Close()
                rs = Nothing
            Case 2
                ' Option 2: a missing confrere is added with trimmed names and the current time.
                ' Requery then refreshes the recordset so its identconfrere can be read for the
                ' link. The TRT link is added only when the patient has none.
                modesql = "select * from confrere where nom='" & Replace(Trim(nomOriente), "'", "''") & "' and prenom='" & Replace(Trim(prenomOriente), "'", "''") & "'"
                rs = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rs.EOF And rs.BOF Then
                    rs.AddNew()
                    rs.Fields("nom").Value = Trim(nomOriente)
                    rs.Fields("prenom").Value = Trim(prenomOriente)
                    rs.Fields("datemaj").Value = Now()
                    rs.Update(1, False)
                    rs.Requery()
                Else
                    'ne fait rien
                End If
                modesql = "select * from medtraitant where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and convention ='TRT'"
                rsAutre = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rsAutre.EOF And rsAutre.BOF Then
                    rsAutre.AddNew()
                    rsAutre.Fields("identgene").Value = dyna_patient.Fields("identifiant").Value
                    rsAutre.Fields("identconfrere").Value = rs.Fields("identconfrere").Value
                    rsAutre.Fields("convention").Value = "TRT"
                    rsAutre.Update(1, False)
                End If
                rs.Close()
                rs = Nothing
                rsAutre.Close()
                rsAutre = Nothing
            Case 3
                ' Option 3 looks for the patient's TRT link joined to its confrere. With no link
                ' and an empty convention column, creeautremt is called directly. When convention
                ' names someone else, in "NOM PRENOM" or "NOM/PRENOM" form after ucasejc, the user
                ' is asked first and the column is cleared before the link is created.
                modesql = "select * from medtraitant inner join confrere on medtraitant.identconfrere=confrere.identconfrere where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and convention ='TRT'"
                rsAutre = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rsAutre.EOF And rsAutre.BOF Then
                    If accesbd32.videsinull(dyna_patient.Fields("convention")) = "" Then
                        creeautremt(nomOriente, prenomOriente)
                    Else
                        If ucasejc(accesbd32.videsinull(dyna_patient.Fields("convention"))) <> ucasejc(Trim(nomOriente)) & " " & ucasejc(Trim(prenomOriente)) And
                            ucasejc(accesbd32.videsinull(dyna_patient.Fields("convention"))) <> ucasejc(Trim(nomOriente)) & "/" & ucasejc(Trim(prenomOriente)) Then
                            ymt = MsgBox("Confirmez-vous le remplacement de Médecin Traitant : " & accesbd32.videsinull(dyna_patient.Fields("convention")) & " par " & Trim(nomOriente) & " " & Trim(prenomOriente), MsgBoxStyle.YesNo)
                            If ymt = vbYes Then
                                dyna_patient.Edit()
                                dyna_patient.Fields("convention").Value = ""
                                dyna_patient.Update(1, False)
                                creeautremt(nomOriente, prenomOriente)
                            End If
                        End If
                    End If
                Else
                    ' With a link whose names differ (exact, case-sensitive comparison against the
                    ' trimmed arguments), the user is asked. On Yes, every TRT row in the join has
                    ' its convention cleared, then creeautremt adds or re-marks the new link.
                    If accesbd32.videsinull(rsAutre.Fields("nom")) = Trim(nomOriente) And accesbd32.videsinull(rsAutre.Fields("prenom")) = Trim(prenomOriente) Then
                        'rien à faire
                    Else
                        ymt = MsgBox("Confirmez-vous le remplacement de Médecin Traitant : " & accesbd32.videsinull(rsAutre.Fields("nom")) & " " & accesbd32.videsinull(rsAutre.Fields("prenom")) & " par " & Trim(nomOriente) & " " & Trim(prenomOriente), MsgBoxStyle.YesNo)
                        If ymt = vbYes Then
                            While Not rsAutre.EOF
                                If accesbd32.videsinull(rsAutre.Fields("convention")) = "TRT" Then
                                    rsAutre.Edit()
                                    rsAutre.Fields("convention").Value = ""
                                    rsAutre.Update(1, False)
                                End If
                                rsAutre.MoveNext()
                            End While
                            creeautremt(nomOriente, prenomOriente)
                        End If
                    End If
                End If
                rsAutre.Close()
                rsAutre = Nothing
            Case 4
                MsgBox(" a faire")
        End Select
    End Sub

    ''' <summary>
    ''' Ensures a confrere with these names (through ucasejc) exists and that the current patient
    ''' has a medtraitant row for it marked TRT. A missing confrere gets an identconfrere one above
    ''' the current maximum, or 1 for an empty table. Other TRT rows are not cleared here;
    ''' majautremt clears them first when replacing.
    ''' </summary>
    Public Sub creeautremt(nomOriente As String, prenomOriente As String)
        ' utiliser lorsque aucun autre médecin traitant a été fixé pour un même patient
        Dim psnom As DAO.Recordset, psmt As DAO.Recordset, psmax As DAO.Recordset,
            maxid As Integer, modesql As String
        modesql = "select * from confrere where nom='" & Replace(ucasejc(Trim(nomOriente)), "'", "''") & "' and prenom='" & Replace(ucasejc(Trim(prenomOriente)), "'", "''") & "'"
        psnom = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If psnom.EOF And psnom.BOF Then
            modesql = "select max(identconfrere) as [maxid] from confrere"
            psmax = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If psmax.EOF And psmax.BOF Then
                maxid = 1
            Else
                If IsDBNull(psmax.Fields("maxid").Value) Then
                    maxid = 1
                Else
                    maxid = psmax.Fields("maxid").Value + 1
                End If
            End If
            psmax.Close()
            psmax = Nothing
            psnom.AddNew()
            psnom.Fields("nom").Value = ucasejc(Trim(nomOriente))
            psnom.Fields("prenom").Value = ucasejc(Trim(prenomOriente))
            psnom.Fields("datemaj").Value = Now()
            psnom.Fields("identconfrere").Value = maxid
            psnom.Update(1, False)
            ' Requery re-runs the name query, so the recordset now stands on the row just added
            ' and its identconfrere can be read below.
            psnom.Requery()
        Else
            'ne fait rien
        End If
        modesql = "select * from medtraitant where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value)) & " and identconfrere=" & ucasejc(Trim(Str(psnom.Fields("identconfrere").Value)))
        psmt = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' A missing link for this patient and confrere is added with convention TRT; an existing
        ' link for the pair is re-marked TRT.
        If psmt.EOF And psmt.BOF Then
            psmt.AddNew()
            psmt.Fields("identgene").Value = dyna_patient.Fields("identifiant").Value
            psmt.Fields("identconfrere").Value = psnom.Fields("identconfrere").Value
            psmt.Fields("convention").Value = "TRT"
            psmt.Update(1, False)
        Else
            psmt.Edit()
            psmt.Fields("convention").Value = "TRT"
            psmt.Update(1, False)
        End If
        psnom.Close()
        psnom = Nothing
        psmt.Close()
        psmt = Nothing
    End Sub

    ''' <summary>
    ''' Records the card holder (fields 5 and 6 of cps.bloc1cps) as the patient's treating doctor in
    ''' the convention column, as "NOM/PRENOM" upper-cased. optionjemt selects the mode and defaults
    ''' to 2 when absent. Mode 1 fills an empty column silently. Mode 2 asks before adding or
    ''' replacing and also offers to clear TRT links to other doctors. 0 and other values do
    ''' nothing.
    ''' </summary>
    Public Sub majjesuismt()
        Dim rsmt As DAO.Recordset,
            rsAutre As DAO.Recordset,
            ymt As Integer,
            modesql As String
        If dyna_patient.EOF And dyna_patient.BOF Then Exit Sub
        Select Case declare32.GetPrivateProfileint("general", "optionjemt", 2, tcecini)
            Case 0
                'ne fait rien
            Case 1
                If accesbd32.videsinull(dyna_patient.Fields("convention")) = "" Then
                    dyna_patient.Edit()
                    dyna_patient.Fields("convention").Value = UCase(cps.bloc1cps.Fields(5)) & "/" & UCase(cps.bloc1cps.Fields(6))
                    dyna_patient.Update(1, False)
                End If
            Case 2
                ' Either "NOM/PRENOM" or "NOM PRENOM", compared without case, counts as already
                ' set, and then nothing is asked.
                If UCase(accesbd32.videsinull(dyna_patient.Fields("convention"))) = UCase(cps.bloc1cps.Fields(5)) & "/" & UCase(cps.bloc1cps.Fields(6)) Or
                    UCase(accesbd32.videsinull(dyna_patient.Fields("convention"))) = UCase(cps.bloc1cps.Fields(5)) & " " & UCase(cps.bloc1cps.Fields(6)) Then
                    'pas de problème
                Else
                    If accesbd32.videsinull(dyna_patient.Fields("convention")) = "" Then
                        ymt = MsgBox("Voulez-vous ajouter le médecin traitant " & UCase(cps.bloc1cps.Fields(5)) & " " & UCase(cps.bloc1cps.Fields(6)) & " ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
                    Else
                        ymt = MsgBox("Voulez-vous remplacer le médecin traitant " & accesbd32.videsinull(dyna_patient.Fields("convention")) & " par " & UCase(cps.bloc1cps.Fields(5) & " " & cps.bloc1cps.Fields(6)) & " ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
                    End If
                    ' Any answer other than No writes the value, always in the slash form.
                    If ymt <> vbNo Then
                        dyna_patient.Edit()
                        dyna_patient.Fields("convention").Value = UCase(cps.bloc1cps.Fields(5)) & "/" & UCase(cps.bloc1cps.Fields(6))
                        dyna_patient.Update(1, False)
                    End If
                End If
                ' Every medtraitant link of the patient is walked. A TRT link whose names,
                ' compared through ucasejc, differ from the card holder's can be cleared after
                ' confirmation. A matching link is skipped by setting ymt to No.
                modesql = "select * from medtraitant inner join confrere on medtraitant.identconfrere=confrere.identconfrere where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value))
                rsAutre = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rsAutre.EOF And rsAutre.BOF Then
                    'ne fait rien
                Else
                    While Not rsAutre.EOF
                        If Trim(accesbd32.videsinull(rsAutre.Fields("convention"))) = "TRT" Then
                            If ucasejc(accesbd32.videsinull(rsAutre.Fields("nom")) & " " & accesbd32.videsinull(rsAutre.Fields("prenom"))) <> ucasejc(cps.bloc1cps.Fields(5) & " " & cps.bloc1cps.Fields(6)) Then
                                ymt = MsgBox("Voulez-vous remplacer le médecin traitant " & accesbd32.videsinull(rsAutre.Fields("nom")) & " " & accesbd32.videsinull(rsAutre.Fields("prenom")) & " par " & ucasejc(cps.bloc1cps.Fields(5) & " " & cps.bloc1cps.Fields(6)) & " ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
                            Else
                                ymt = vbNo
                            End If
                            If ymt <> vbNo Then
                                rsAutre.Edit()
                                rsAutre.Fields("convention").Value = ""
                                rsAutre.Update(1, False)
                            End If
                        End If
                        rsAutre.MoveNext()
                    End While
                End If
                rsAutre.Close()
                rsAutre = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Allows TLA use only when there is a beneficiary index, a current patient row, and either
    ''' tla_recup True or a card present. The message explains the refusal in the last case.
    ''' </summary>
    Public Function ok_dechargement_tla() As Boolean
        If Teleservices.structures_publiques_cartevitale.benec = 0 Then Return False
        If dyna_patient.EOF And dyna_patient.BOF Then Return False
        Dim identifBase As Integer = dyna_patient.Fields("identifiant").Value
        If (Not dyna_patient.Fields("tla_recup").Value) And Not Teleservices.structures_publiques_cartevitale.vitale_presente Then
            MsgBox("Les données patient ont été modifiées depuis leur déchargement du TLA." & vbCrLf & "Il est impossible de les utiliser pour faire une facture TLA.",
                       MsgBoxStyle.Exclamation, "TransCAM")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' True when the Convention column equals the upper-cased card holder name in "NOM/PRENOM" or
    ''' "NOM PRENOM" form. The stored value itself is not upper-cased, so a lower-case entry does
    ''' not match. On an empty recordset, Exit Function returns the Boolean default False.
    ''' </summary>
    Public Function jesuismedecintraitantdanslabase() As Boolean
        Dim res As Boolean = False
        If dyna_patient.EOF And dyna_patient.BOF Then Exit Function
        If accesbd32.videsinull(dyna_patient.Fields("Convention")) = UCase(cps.bloc1cps.Fields(5) & "/" & cps.bloc1cps.Fields(6)) Or
            accesbd32.videsinull(dyna_patient.Fields("Convention")) = UCase(cps.bloc1cps.Fields(5) & " " & cps.bloc1cps.Fields(6)) Then
            res = True
        End If
        Return res
    End Function

    ''' <summary>
    ''' Reports any treating doctor recorded for the current patient and returns the names through
    ''' nom and prenom. A non-empty Convention column takes priority: "ABC/DEF" gives nom "ABC" and
    ''' prenom "DEF". A value without a slash goes whole into nom, and prenom is left untouched. The
    ''' answer is True even when that value names the card holder.
    ''' </summary>
    Public Function autremedecintraitant(ByRef nom, ByRef prenom) As Boolean
        Dim reponse As Boolean = False
        Dim rsAutreMt As DAO.Recordset

        If dyna_patient.EOF And dyna_patient.BOF Then GoTo Fin27
        If accesbd32.videsinull(dyna_patient.Fields("Convention")) <> "" Then
            reponse = True
            If IsDBNull(dyna_patient.Fields("Convention").Value) Then
                nom = ""
            Else
                If InStr(1, dyna_patient.Fields("Convention").Value, "/") <> 0 Then
                    nom = Left(dyna_patient.Fields("Convention").Value, InStr(1, dyna_patient.Fields("Convention").Value, "/") - 1)
                    prenom = Right(dyna_patient.Fields("Convention").Value, Len(dyna_patient.Fields("Convention").Value) - InStr(1, dyna_patient.Fields("Convention").Value, "/"))
                Else
                    nom = dyna_patient.Fields("Convention").Value
                End If
            End If
            GoTo Fin27
        End If
        ' Otherwise, medtraitant links joined to confrere are scanned. Each TRT row sets True and
        ' overwrites the names, so the last TRT row read wins.
        Dim requete As String = "select * from medtraitant inner join confrere on medtraitant.identconfrere=confrere.identconfrere where identgene=" & Trim(Str(dyna_patient.Fields("identifiant").Value))
        rsAutreMt = base_patient.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rsAutreMt.EOF And rsAutreMt.BOF Then
        Else
            Do While Not rsAutreMt.EOF
                If Trim(accesbd32.videsinull(rsAutreMt.Fields("convention"))) = "TRT" Then
                    reponse = True
                    nom = Trim(accesbd32.videsinull(rsAutreMt.Fields("nom")))
                    prenom = Trim(accesbd32.videsinull(rsAutreMt.Fields("prenom")))
                End If
                rsAutreMt.MoveNext()
            Loop
        End If
        rsAutreMt.Close()
        rsAutreMt = Nothing
Fin27:
        Return reponse
    End Function

    ''' <summary>
    ''' Copies confreres from the database at cheminBase into the local confrere table and returns
    ''' how many were added. Rows lacking nom or prenom are skipped, names pass through ucasejc, and
    ''' a row already present with the same names is not duplicated. New identifiers continue from
    ''' the local maximum, 0 for an empty table, so the first import gets 1.
    ''' </summary>
    Public Function importerConfreres(cheminBase As String) As Integer
        Dim compteur As Integer = 0
        Dim modesql = "select max(identconfrere) as [maxid] from confrere"
        Dim psmax = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Dim maxid As Integer
        If psmax.EOF And psmax.BOF Then
            maxid = 0
        Else
            If IsDBNull(psmax.Fields("maxid").Value) Then
                maxid = 0
            Else
                maxid = psmax.Fields("maxid").Value
            End If
        End If
        psmax.Close()
        ' The source database is opened neither exclusive nor read-only, and it is closed on both
        ' exit paths.
        Dim bdd As DAO.Database = DAODBEngine_definst.OpenDatabase(cheminBase, False, False)
        Dim rsConfrere = bdd.OpenRecordset("select * from confrere order by nom", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rsConfrere.EOF And rsConfrere.BOF Then
            rsConfrere.Close()
            bdd.Close()
            Return 0
        End If

        While Not rsConfrere.EOF
            If accesbd32.videsinull(rsConfrere.Fields("nom")) <> "" And
                accesbd32.videsinull(rsConfrere.Fields("prenom")) <> "" Then
                ' The duplicate check uses exact nom and prenom after ucasejc, with quotes
                ' doubled.
                modesql = "select * from confrere where nom='" & Replace(ucasejc(rsConfrere.Fields("nom")), "'", "''") & "' and prenom='" &
                    Replace(ucasejc(rsConfrere.Fields("prenom")), "'", "''") & "'"
                Dim rsConfreresSer As DAO.Recordset = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rsConfreresSer.EOF And rsConfreresSer.BOF Then
                    maxid += 1
                    rsConfreresSer.AddNew()
                    rsConfreresSer.Fields("identconfrere").Value = maxid
                    rsConfreresSer.Fields("nom").Value = ucasejc(rsConfrere.Fields("nom"))
                    rsConfreresSer.Fields("prenom").Value = ucasejc(rsConfrere.Fields("prenom"))
                    rsConfreresSer.Update(1, False)
                    compteur += 1
                End If
                rsConfreresSer.Close()
            End If
            rsConfrere.MoveNext()
        End While
        rsConfrere.Close()
        bdd.Close()
        Return compteur
    End Function


    ''' <summary>
    ''' True when a treating doctor is known. With statutAdr 6, only the ADR declaration flag
    ''' counts. With any other status, the local data are checked: the card holder in Convention, or
    ''' any other doctor that autremedecintraitant finds.
    ''' </summary>
    Public Function existenceMedecinTraitant() As Boolean
        ' vérifie existence d'une déclaration ou d'un médecin traitant.
        If Teleservices.Structures_publiques_services.statutAdr = 6 And Teleservices.structures_publiques_cartevitale.ADR_existenceDeclarationMedecinTraitant Then
            Return True
        End If

        ' statutAdr 6 without a declaration skips the local checks and ends in False.
        If Teleservices.Structures_publiques_services.statutAdr <> 6 Then
            'S'il n'y a pas déclaration, controle si je ne suis pas moi même médecin traitant
            If jesuismedecintraitantdanslabase() <> False Then
                Return True
            End If

            'Vérifie si medecin traitant différent
            Dim NomMt, PrenomMt As String
            NomMt = ""
            PrenomMt = ""
            If autremedecintraitant(NomMt, PrenomMt) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Only checks whether the patient may be deleted; nothing is removed here. Returns False with
    ''' a message when consultation rows exist in base_patient, or paiements rows exist in bdd, for
    ''' this identifier; otherwise True.
    ''' </summary>
    Public Function supprimerPatient(identPatient As Integer, nomPatient As String) As Boolean
        ' controle existence dans consultations
        Dim rs As DAO.Recordset
        Dim modesql As String = "select count (*) as [maxid] from consultation where identifiant=" & Trim(Str(identPatient)) & ";"
        rs = base_patient.OpenRecordset(modesql)
        If rs.EOF And rs.BOF Then
        Else
            If accesbd32.zerosinull(rs.Fields("maxid")) > 0 Then
                MsgBox("Impossible de supprimer un patient qui est lié à des consultations")
                Return False
            End If
        End If
        ' identpatient is compared as quoted text in paiements, while consultation compares a
        ' number.
        modesql = "select count (*) as [maxid] from paiements where identpatient='" & identPatient & "'"
        rs = bdd.OpenRecordset(modesql)
        If rs.EOF And rs.BOF Then
        Else
            If accesbd32.zerosinull(rs.Fields("maxid")) > 0 Then
                MsgBox("Impossible de supprimer un patient qui a été facturé")
                Return False
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' True when the card differs from the stored patient enough to need an update. Tests run in
    ''' order: series number, quality, code gestion, regime, caisse, centre and immatriculation.
    ''' Quality, caisse and centre compare numerically, and only when both sides are numeric, so
    ''' centre "0012" on the card equals a stored 12. The other fields compare as exact text.
    ''' </summary>
    Public Function faitMiseAJourPatient(ByVal index_beneficiaire As Int16) As Boolean
        dyna_patient.MoveFirst()
        ' With a RecordCount other than 1, none of the comparisons run and the answer is False.
        If dyna_patient.RecordCount = 1 Then
            If accesbd32.videsinull(dyna_patient.Fields("serievitale")) <> Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(Teleservices.structures_publiques_cartevitale.VITALE_NUMERO_SERIE) Then Return True
            If IsNumeric(Teleservices.structures_publiques_cartevitale.VITALE.benef(index_beneficiaire).Fields(Teleservices.structures_publiques_cartevitale.VITALE_QUALITE)) And IsNumeric(accesbd32.videsinull(dyna_patient.Fields("qualite"))) Then
                If Val(Teleservices.structures_publiques_cartevitale.VITALE.benef(index_beneficiaire).Fields(Teleservices.structures_publiques_cartevitale.VITALE_QUALITE)) = Val(accesbd32.videsinull(dyna_patient.Fields("qualite"))) Then
                Else
                    Return True
                End If
            End If
            If Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(Teleservices.structures_publiques_cartevitale.VITALE_CODE_GESTION) <> accesbd32.videsinull(dyna_patient.Fields("codegestion")) Then Return True
            If Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(Teleservices.structures_publiques_cartevitale.VITALE_CODE_REGIME) <> accesbd32.videsinull(dyna_patient.Fields("regime")) Then Return True
            If IsNumeric(accesbd32.videsinull(dyna_patient.Fields("caissegest"))) And IsNumeric(Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(Teleservices.structures_publiques_cartevitale.VITALE_CAISSE_GESTIONNAIRE)) Then
                If Val(Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(Teleservices.structures_publiques_cartevitale.VITALE_CAISSE_GESTIONNAIRE)) = Val(accesbd32.videsinull(dyna_patient.Fields("caissegest"))) Then
                Else
                    Return True
                End If
            End If
            If IsNumeric(accesbd32.videsinull(dyna_patient.Fields("centregest"))) And IsNumeric(Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(Teleservices.structures_publiques_cartevitale.VITALE_CENTRE_GESTIONNAIRE)) Then
                If Val(Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(Teleservices.structures_publiques_cartevitale.VITALE_CENTRE_GESTIONNAIRE)) = Val(accesbd32.videsinull(dyna_patient.Fields("centregest"))) Then
                Else
                    Return True
                End If
            End If
            If Teleservices.structures_publiques_cartevitale.VITALE.assure.Fields(Teleservices.structures_publiques_cartevitale.VITALE_NUMERO_IMMAT) <> accesbd32.videsinull(dyna_patient.Fields("secuassu")) Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Creates a patient row from patientnvxml inside a transaction and leaves dyna_patient on the
    ''' new row. The identifier is the maximum identifiant plus one, or 0 for an empty table. The
    ''' local noidpat hides the noidpat written by db_dyna_add_patient, so that variable and
    ''' identpatient are not changed.
    ''' </summary>
    Public Sub ajout_patient_xml(patientnvxml As Teleservices.structures_publiques_cartevitale.patientcreationxml)
        Dim noidpat As Integer
        'Trouve le nouveau identifiant
        Dim dbsqlstr As String = "select max (identifiant) as [maxid] from patient"
        Dim snapPatient As DAO.Recordset = base_patient.OpenRecordset(dbsqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If IsDBNull(snapPatient.Fields("maxid").Value) Then
            noidpat = 0
        Else
            snapPatient.MoveFirst()
            noidpat = snapPatient.Fields("maxid").Value + 1
        End If

        dbsqlstr = "select * from patient where identifiant=" & Trim(Str(noidpat))
        db_dyna_patient(dbsqlstr)
        ' The row is inserted only when no row already has that identifier; the fc constant and
        ' field layout match val_patient's creation path.
        If (dyna_patient.EOF And dyna_patient.BOF) Then
            DAODBEngine_definst.BeginTrans()
            dyna_patient.AddNew()
            dyna_patient.Fields("identifiant").Value = noidpat
            dyna_patient.Fields("fcnom").Value = &H80000008
            dyna_patient.Fields("fcprenom").Value = &H80000008
            dyna_patient.Fields("fcadresse").Value = &H80000008
            dyna_patient.Fields("fccp").Value = &H80000008
            dyna_patient.Fields("fcville").Value = &H80000008
            dyna_patient.Fields("fctel").Value = &H80000008
            dyna_patient.Fields("fctelp").Value = &H80000008
            dyna_patient.Fields("fcsecu").Value = &H80000008
            dyna_patient.Fields("fcdnaiss").Value = &H80000008
            maj_donnees_patient_xml(patientnvxml)
            dyna_patient.Update(1, False)
            DAODBEngine_definst.CommitTrans()
            dbsqlstr = "select * from patient where identifiant=" & Trim(Str(noidpat))
            db_dyna_patient(dbsqlstr)
        End If
    End Sub

    ''' <summary>
    ''' Sets the patient fields from patientnvxml on dyna_patient, which the caller has put in
    ''' AddNew or Edit mode. Mutuelle guarantees, rights and conventionreferent are cleared and
    ''' datefincentpcent is set to Null, so values from an earlier card do not remain.
    ''' </summary>
    Public Sub maj_donnees_patient_xml(patientnvxml As Teleservices.structures_publiques_cartevitale.patientcreationxml)
        dyna_patient.Fields("nom").Value = patientnvxml.beneficiairenom
        dyna_patient.Fields("prenom").Value = patientnvxml.beneficiaireprenom
        dyna_patient.Fields("adresse").Value = patientnvxml.beneficiaireadresse
        dyna_patient.Fields("cp").Value = patientnvxml.beneficiairecp
        dyna_patient.Fields("ville").Value = patientnvxml.beneficiaireville
        ' datelunaire is built by mef_date_lunaire. A date that is not 10 characters long is first
        ' normalised to dd/MM/yyyy, so "1/3/1985" becomes "01/03/1985". A non-date or a
        ' 10-character text is passed as given.
        If Not (IsDate(patientnvxml.beneficiairedatenaissance)) Or (Len(patientnvxml.beneficiairedatenaissance) = 10) Then
            dyna_patient.Fields("datelunaire").Value = gmanuelle.mef_date_lunaire(patientnvxml.beneficiairedatenaissance)
        Else
            dyna_patient.Fields("datelunaire").Value = gmanuelle.mef_date_lunaire(Format(CDate(patientnvxml.beneficiairedatenaissance), "dd/MM/yyyy"))
        End If
        ' dnaiss is written only when the text parses as a date; otherwise the previous value
        ' stays.
        If IsDate(patientnvxml.beneficiairedatenaissance) Then dyna_patient.Fields("dnaiss").Value = CDate(patientnvxml.beneficiairedatenaissance)
        dyna_patient.Fields("nomassu").Value = patientnvxml.assurenom
        dyna_patient.Fields("prenomassu").Value = patientnvxml.assureprenom
        dyna_patient.Fields("adresseassu").Value = patientnvxml.assureadresse
        dyna_patient.Fields("cpassu").Value = patientnvxml.assurecp
        dyna_patient.Fields("villeassu").Value = patientnvxml.assureville
        dyna_patient.Fields("secuassu").Value = patientnvxml.assuresecu
        dyna_patient.Fields("clesecuassu").Value = patientnvxml.assureclesecu
        dyna_patient.Fields("regime").Value = patientnvxml.assureregime
        dyna_patient.Fields("caissegest").Value = patientnvxml.assurecaisse
        ' centregest and qualite pass through Val, so "0012" is stored as 12 and "00" as 0;
        ' charger_vitale_manuel pads them back when reading.
        dyna_patient.Fields("centregest").Value = Val(patientnvxml.assurecentre)
        dyna_patient.Fields("codegestion").Value = patientnvxml.assuregestion
        dyna_patient.Fields("identmutuelle").Value = patientnvxml.assuremutuelle
        dyna_patient.Fields("garantiesmutuelle").Value = ""
        dyna_patient.Fields("noadhermut").Value = patientnvxml.assureadherent
        dyna_patient.Fields("droitsmutuelle").Value = ""
        dyna_patient.Fields("ranggem").Value = patientnvxml.beneficiaireranggem
        dyna_patient.Fields("typeimmat").Value = patientnvxml.beneficiairetypeimmat
        dyna_patient.Fields("qualite").Value = Val(patientnvxml.beneficiairequalite)
        ' An empty assurefindroits stores Null; any other text goes through CDate, which raises an
        ' exception when the text is not a date.
        If patientnvxml.assurefindroits = "" Then dyna_patient.Fields("datefindroits").Value = DBNull.Value Else dyna_patient.Fields("datefindroits").Value = CDate(patientnvxml.assurefindroits)

        dyna_patient.Fields("datefincentpcent").Value = DBNull.Value
        ' libellecartevitale keeps a numeric label and falls back to 0 otherwise.
        If IsNumeric(patientnvxml.beneficiairelibellevitale) Then
            dyna_patient.Fields("libellecartevitale").Value = Val(patientnvxml.beneficiairelibellevitale)
        Else
            dyna_patient.Fields("libellecartevitale").Value = 0
        End If
        dyna_patient.Fields("conventionreferent").Value = ""
    End Sub

    ''' <summary>
    ''' Builds a patient query from the XML fields that are present, joined by and. nom and prenom
    ''' use LIKE with accents handled by trtaccentforlike and no trailing wildcard; ranggem is
    ''' exact; dnaiss is a Jet date literal; datelunaire is a prefix. At least one field must be set
    ''' for the string to form a complete query.
    ''' </summary>
    Public Function getStrSelectionPatient(patientxml As structures_publiques_xml.patientcartexml) As String
        Dim modesql As String = "select * from patient where "
        Dim actionpresente As Boolean
        If normalizenomprenom(patientxml.nom) <> "" Then
            modesql = modesql & "nom like '" & trtaccentforlike(Replace(Trim(normalizenomprenom(patientxml.nom)), "'", "''")) & "'"
            actionpresente = True
        End If
        If normalizenomprenom(patientxml.prenom) <> "" Then
            If actionpresente Then modesql = modesql & " and "
            modesql = modesql & "prenom like '" & trtaccentforlike(Replace(Trim(normalizenomprenom(patientxml.prenom)), "'", "''")) & "'"
            actionpresente = True
        End If
        If patientxml.rg <> "" Then
            If actionpresente Then modesql = modesql & " and "
            modesql = modesql & "ranggem='" & Replace(Trim(normalizenomprenom(patientxml.rg)), "'", "''") & "'"
            actionpresente = True
        End If
        If IsDate(patientxml.datnais) Then
            If actionpresente Then modesql = modesql & " and "
            ' Jet date literals are read month-first, hence mm/dd/yyyy between # signs.
            modesql = modesql & "dnaiss=#" & Format(patientxml.datnais, "mm/dd/yyyy") & "#"
            actionpresente = True
        End If
        ' Only the first eight characters of a numeric datnaisc of at least 8 characters are used,
        ' with a trailing *, so "198503140000" gives datelunaire like '19850314*'.
        If IsNumeric(patientxml.datnaisc) And Len(patientxml.datnaisc) >= 8 Then
            If actionpresente Then modesql = modesql & " and "
            modesql = modesql & "datelunaire like '" & Microsoft.VisualBasic.Left(patientxml.datnaisc, 8) & "*'"
            actionpresente = True
        End If
        Return modesql
    End Function

    ''' <summary>
    ''' Loads the patient matching patientxml into dyna_patient and returns its identity for export.
    ''' No match returns chargementPatientOk False. With several matches, the last row is used only
    ''' when nomAssure is set and nomBeneficiaire equals that row's nom after Trim.
    ''' </summary>
    Public Function exportXmlPatient(patientxml As structures_publiques_xml.patientcartexml, nomAssure As String, nomBeneficiaire As String) As structures_publiques_xml.retourExportXMLStr
        Dim retranscam As New structures_publiques_xml.retourExportXMLStr
        Dim modesql = getStrSelectionPatient(patientxml)
        db_dyna_patient(modesql)
        If dyna_patient.EOF And dyna_patient.BOF Then retranscam.chargementPatientOk = False : GoTo fincrtxml
        ' MoveLast makes RecordCount the full number of matches, so the test below sees every row;
        ' the row read afterwards is the last one.
        dyna_patient.MoveLast(0)
        If dyna_patient.RecordCount = 1 Or (nomAssure <> "" And Trim(nomBeneficiaire) = Trim(dyna_patient.Fields("nom").Value)) Then
            retranscam.secuAssu = videsinull(dyna_patient.Fields("secuassu"))
            retranscam.clesecuassu = videsinull(dyna_patient.Fields("clesecuassu"))
            retranscam.nom = dyna_patient.Fields("nom").Value
            retranscam.prenom = dyna_patient.Fields("prenom").Value
            retranscam.nom2 = dyna_patient.Fields("nom").Value
            retranscam.prenom2 = dyna_patient.Fields("prenom").Value

            retranscam.chargementPatientOk = True
        End If
fincrtxml:
        Return retranscam
    End Function

    ''' <summary>
    ''' Selects into dyna_patient the patients matching card beneficiary indvitale and returns True
    ''' when at least one is found. Names are normalised, quotes doubled and accents handled by
    ''' trtaccentforlike. The birth-date condition depends on the form of the card date.
    ''' </summary>
    Public Function rechercher_patient_vitale(indvitale As Short) As Boolean
        Dim modesql As String
        ' When the first eight characters pass isdatelunaire, they are compared as text with
        ' datelunaire.
        If isdatelunaire(
            Mid(
                Teleservices.structures_publiques_cartevitale.VITALE.benef(indvitale).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 8
                )
            ) Then
            modesql = "select * from patient where nom like '" & trtaccentforlike(Replace(normalizenomprenom(Teleservices.structures_publiques_cartevitale.VITALE.benef(
                                    indvitale
                                    ).Fields(
                                Teleservices.structures_publiques_cartevitale.VITALE_NOM_PATRO
                                )), "'", "''")) & "' and prenom like '" & trtaccentforlike(Replace(normalizenomprenom(Teleservices.structures_publiques_cartevitale.VITALE.benef(
                                    indvitale
                                    ).Fields(
                                Teleservices.structures_publiques_cartevitale.VITALE_PRENOM
                                )), "'", "''")) & "' and datelunaire='" & Replace(Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(indvitale).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 8), "'", "''") & "'"
        Else
            ' Otherwise, if they form a real date read as day/month/year, dnaiss is compared with
            ' a month-first Jet literal: "19850314" gives #03/14/1985#. When they do not, only the
            ' names are used.
            If IsDate(
                    Mid(
                        Teleservices.structures_publiques_cartevitale.VITALE.benef(indvitale).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 7, 2
                        ) & "/" & Mid(
                                Teleservices.structures_publiques_cartevitale.VITALE.benef(
                                    indvitale
                                    ).Fields(
                                    Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE
                                    ), 5, 2
                                    ) & "/" & Mid(
                                            Teleservices.structures_publiques_cartevitale.VITALE.benef(
                                                indvitale
                                                ).Fields(
                                                Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE
                                                ), 1, 4)) Then
                modesql = "select * from patient where nom like '" & trtaccentforlike(Replace(normalizenomprenom(Teleservices.structures_publiques_cartevitale.VITALE.benef(
                                    indvitale
                                    ).Fields(
                                Teleservices.structures_publiques_cartevitale.VITALE_NOM_PATRO
                                )), "'", "''")) & "' and prenom like '" & trtaccentforlike(Replace(normalizenomprenom(Teleservices.structures_publiques_cartevitale.VITALE.benef(
                                    indvitale
                                    ).Fields(
                                Teleservices.structures_publiques_cartevitale.VITALE_PRENOM
                                )), "'", "''")) & "' and dnaiss=#" & Mid(
                                        Teleservices.structures_publiques_cartevitale.VITALE.benef(
                                            indvitale
                                            ).Fields(
                                            Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE
                                            ), 5, 2
                                            ) & "/" & Mid(
                                                    Teleservices.structures_publiques_cartevitale.VITALE.benef(
                                                        indvitale
                                                        ).Fields(
                                                        Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE
                                                        ), 7, 2
                                                        ) & "/" & Mid(
                                                            Teleservices.structures_publiques_cartevitale.VITALE.benef(
                                                                indvitale
                                                                ).Fields(
                                                                Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE
                                                                ), 1, 4) & "#"
            Else
                modesql = "select * from patient where nom like '" & trtaccentforlike(Replace(normalizenomprenom(Teleservices.structures_publiques_cartevitale.VITALE.benef(
                                    indvitale
                                    ).Fields(
                                Teleservices.structures_publiques_cartevitale.VITALE_NOM_PATRO
                                )), "'", "''")) & "' and prenom like '" & trtaccentforlike(Replace(normalizenomprenom(Teleservices.structures_publiques_cartevitale.VITALE.benef(
                                    indvitale
                                    ).Fields(
                                Teleservices.structures_publiques_cartevitale.VITALE_PRENOM
                                )), "'", "''")) & "'"
            End If
        End If
        ' The result replaces dyna_patient whether or not any row matches.
        db_dyna_patient(modesql)
        If dyna_patient.EOF And dyna_patient.BOF Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Stores complementary data from a TLA read for the current patient in one transaction.
    ''' tla_recup is set, the patient's periodecodecouv rows are deleted and rebuilt from the
    ''' blocks, and context fields are written. Blocks are read from index 1 to nbdonneesCompTLA and
    ''' chosen by Type: 41 and 106 add periods, 42 and 110 set context, and other types are ignored.
    ''' </summary>
    Public Sub TLA_MAJ_DonneesComp(donneesCompTLA As Teleservices.Structures_publiques_services.SSVBloc(),
                                   nbdonneesCompTLA As Short)
        Dim i As Short,
            ii As Short, j As Short
        Dim idpat As Integer
        ' dyna_patient must hold a row; its first row receives the update, and its identifiant
        ' keys the period rows.
        dyna_patient.MoveFirst()
        DAODBEngine_definst.BeginTrans()
        dyna_patient.Edit()
        dyna_patient.Fields("tla_recup").Value = True
        idpat = dyna_patient.Fields("identifiant").Value
        base_patient.Execute("delete from periodecodecouv where idpatient = " & idpat)
        ' Recordset opened with a filter on id = 0 and used only to append the new period rows.
        Dim rs As DAO.Recordset = base_patient.OpenRecordset("select * from periodecodecouv where id = 0")
        For i = 1 To nbdonneesCompTLA
            Select Case donneesCompTLA(i).Type
                ' Type 41 holds two counted lists of field pairs to skip, then a counted list of
                ' 4-field periods. Starting at index 9, Fields(9) = 2 moves the pointer to 13, so
                ' the next count sits at 14. With Fields(14) = 0 the pointer stays, and the third
                ' count is at 15. With Fields(15) = 1, one period is read from Fields(16) to
                ' Fields(19).
                Case 41
                    ii = 9
                    For j = 1 To CInt(donneesCompTLA(i).Fields(ii))
                        ii += 2
                    Next
                    ii += 1
                    For j = 1 To CInt(donneesCompTLA(i).Fields(ii))
                        ii += 2
                    Next
                    ii += 1
                    For j = 1 To CInt(donneesCompTLA(i).Fields(ii))
                        rs.AddNew()
                        rs.Fields("idpatient").Value = idpat
                        ii = ii + 1 : rs.Fields("datedebut").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(ii))
                        ii = ii + 1 : rs.Fields("datefin").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(ii))
                        ii = ii + 1 : rs.Fields("codeald").Value = donneesCompTLA(i).Fields(ii)
                        ii = ii + 1 : rs.Fields("codesitu").Value = donneesCompTLA(i).Fields(ii)
                        rs.Update(1)
                    Next
                ' Types 42 and 110 write the same context fields; 42 clears tla_zoneamc and 110
                ' takes it from Fields(7).
                Case 42
                    dyna_patient.Fields("tla_datelecture").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(0))
                    dyna_patient.Fields("tla_typecontexte").Value = donneesCompTLA(i).Fields(1)
                    dyna_patient.Fields("tla_accidentdc").Value = donneesCompTLA(i).Fields(2)
                    dyna_patient.Fields("tla_dateaccdc").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(3))
                    dyna_patient.Fields("tla_datemater").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(4))
                    dyna_patient.Fields("tla_dateacctrav").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(5))
                    dyna_patient.Fields("tla_noacctrav").Value = donneesCompTLA(i).Fields(6)
                    dyna_patient.Fields("tla_zoneamc").Value = ""
                Case 110
                    dyna_patient.Fields("tla_datelecture").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(0))
                    dyna_patient.Fields("tla_typecontexte").Value = donneesCompTLA(i).Fields(1)
                    dyna_patient.Fields("tla_accidentdc").Value = donneesCompTLA(i).Fields(2)
                    dyna_patient.Fields("tla_dateaccdc").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(3))
                    dyna_patient.Fields("tla_datemater").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(4))
                    dyna_patient.Fields("tla_dateacctrav").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(5))
                    dyna_patient.Fields("tla_noacctrav").Value = donneesCompTLA(i).Fields(6)
                    dyna_patient.Fields("tla_zoneamc").Value = donneesCompTLA(i).Fields(7)
                ' Type 106 carries one period in Fields(0) to Fields(3).
                Case 106
                    rs.AddNew()
                    rs.Fields("idpatient").Value = idpat
                    rs.Fields("datedebut").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(0))
                    rs.Fields("datefin").Value = accesbd32.DateSSV2Date(donneesCompTLA(i).Fields(1))
                    rs.Fields("codeald").Value = donneesCompTLA(i).Fields(2)
                    rs.Fields("codesitu").Value = donneesCompTLA(i).Fields(3)
                    rs.Update(1)
            End Select
        Next
        ' dyna_patient was put in Edit before the loop, so its update and the period inserts are
        ' committed together.
        dyna_patient.Update(1)
        DAODBEngine_definst.CommitTrans()
        rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Returns a stored address part for a placeholder name. For a known name it returns True, but
    ''' infoRetournee is set only when benec is above 0 and dyna_patient has a current row;
    ''' otherwise the caller's value is left unchanged. Unknown names return False.
    ''' </summary>
    Public Function getInfoRtfDeBasePatient(typeInfoAChercher As String, ByRef infoRetournee As String) As Boolean
        Select Case typeInfoAChercher
            Case "ADRESSEASSU"
                If Teleservices.structures_publiques_cartevitale.benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = accesbd32.videsinull(dyna_patient.Fields("adresseassu"))
                    End If
                End If
            Case "CPASSU"
                If Teleservices.structures_publiques_cartevitale.benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = accesbd32.videsinull(dyna_patient.Fields("cpassu"))
                    End If
                End If
            Case "VILLEASSU"
                If Teleservices.structures_publiques_cartevitale.benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = accesbd32.videsinull(dyna_patient.Fields("villeassu"))
                    End If
                End If
            Case "CPPATIENT", "CP"
                If Teleservices.structures_publiques_cartevitale.benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = accesbd32.videsinull(dyna_patient.Fields("cp"))
                    End If
                End If
            Case "VILLEPATIENT", "VILLE"
                If Teleservices.structures_publiques_cartevitale.benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = accesbd32.videsinull(dyna_patient.Fields("ville"))
                    End If
                End If
            Case "ADRESSEPATIENT", "ADRESSE"
                If Teleservices.structures_publiques_cartevitale.benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                        infoRetournee = accesbd32.videsinull(dyna_patient.Fields("adresse"))
                    End If
                End If
            ' LIBELLECV is recognised and returns True but sets nothing.
            Case "LIBELLECV"
                If Teleservices.structures_publiques_cartevitale.benec > 0 Then
                    If Not dyna_patient.EOF And Not dyna_patient.BOF Then
                    End If
                End If
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Makes the patient with identPatient current only if it exists. A snapshot probes for the
    ''' row; when found, dyna_patient is closed and reopened as a dynaset on it. When absent, the
    ''' previous selection stays in place. Format "#######0" writes the plain integer, 0 as "0".
    ''' </summary>
    Public Sub selectionnerPatientCourantBaseSiPresent(identPatient As Integer)
        Dim rs As DAO.Recordset,
            modesql = "select * from patient where identifiant=" & Format(identPatient, "#######0")
        rs = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF And rs.BOF Then
        Else
            If Not dyna_patient Is Nothing Then
                dyna_patient.Close()
                dyna_patient = Nothing
            End If
            dyna_patient = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If
        rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Opens dyna_patient on identPatient when the stored nom and prenom equal the trimmed
    ''' arguments exactly, and returns patientOk True with the trimmed assured names. Otherwise
    ''' dyna_patient is opened on identifiant 0, so the earlier selection is dropped in every case.
    ''' </summary>
    Public Function recupereInfosPatientImpression(identPatient As Integer, nomPatient As String, prenomPatient As String) As structures_publiques_librairie.tPatientInfos
        Dim tPatient As New structures_publiques_librairie.tPatientInfos()
        Dim rs As DAO.Recordset, modesql As String
        modesql = "select * from patient where identifiant=" & Format(identPatient, "#######0")
        rs = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF And rs.BOF Then
            dyna_patient = base_patient.OpenRecordset("select * from patient where identifiant=0", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Else
            If rs.Fields("nom").Value = Trim(nomPatient) And rs.Fields("prenom").Value = Trim(prenomPatient) Then
                dyna_patient = base_patient.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
                tPatient.patientOk = True
                tPatient.prenom_assure = Trim(accesbd32.videsinull(dyna_patient.Fields("prenomassu")))
                tPatient.nom_assure = Trim(accesbd32.videsinull(dyna_patient.Fields("nomassu")))
            Else
                dyna_patient = base_patient.OpenRecordset("select * from patient where identifiant=0", DAO.RecordsetTypeEnum.dbOpenDynaset)
            End If
        End If
        Return tPatient
    End Function

    ''' <summary>
    ''' Appends this session's acts and total to today's consultation row for the same patient in
    ''' another database. The path is read from key mdb of section path in the ini file named by
    ''' chefini in the praticien row for cps.identtableprat; any missing step exits quietly. The
    ''' patient there is identified by name and birth date, or by an identifier from that ini file,
    ''' and exactly one match is required.
    ''' </summary>
    Public Sub savprixixranix()
        Dim psprat As DAO.Recordset
        Dim dbprixfisi As DAO.Database
        Dim psprixfisi As DAO.Recordset
        Dim str As String
        Dim lgrt As Integer
        Dim identpati As Integer
        Dim ii As Integer
        Dim modesql As String
        ' The praticien row is read from bdd, not from base_patient.
        modesql = "select * from praticien where idps=" & Trim(CStr(cps.identtableprat))
        psprat = bdd.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If psprat.EOF And psprat.BOF Then psprat.Close() : Exit Sub
        psprat.MoveFirst()
        If accesbd32.videsinull(psprat.Fields("chefini")) = "" Then psprat.Close() : Exit Sub
        If Dir(accesbd32.videsinull(psprat.Fields("chefini"))) = "" Then psprat.Close() : Exit Sub
        str = Space(255)
        ' GetPrivateProfileString fills the 255-space buffer and returns the number of characters
        ' copied, so Left(str, lgrt) is the path. An empty result or a missing file stops here.
        lgrt = declare32.GetPrivateProfileString("path", "mdb", "", str, 255, accesbd32.videsinull(psprat.Fields("chefini")))
        If Left(str, lgrt) = "" Then psprat.Close() : Exit Sub
        If Dir(Left(str, lgrt)) = "" Then psprat.Close() : Exit Sub
        dbprixfisi = DAODBEngine_definst.OpenDatabase(Left(str, lgrt), False, False)
        ' verif patient
        modesql = ""
        ' With a valid card birth date, the other database must hold exactly one patient with the
        ' same name, first name and dnaiss, and that row's identifiant is used.
        If IsDate(Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 7, 2) & "/" &
                  Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 5, 2) &
                  "/" & Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 4)) Then


            modesql = "select count(*) as nomb from patient where nom like '" & accesbd32.trtaccentforlike(gmanuelle.epuresql(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_NOM_PATRO))) &
            "' and prenom like '" & accesbd32.trtaccentforlike(gmanuelle.epuresql(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_PRENOM))) &
            "' and dnaiss=#" & Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 5, 2) & "/" &
            Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 7, 2) & "/" &
            Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 4) & "#"
            If modesql = "" Then
                psprat.Close()
                psprat = Nothing
                dbprixfisi.Close()
                Exit Sub
            End If
            psprixfisi = dbprixfisi.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If psprixfisi.BOF Or psprixfisi.EOF Then
                psprat.Close()
                psprat = Nothing
                psprixfisi.Close()
                psprixfisi = Nothing
                dbprixfisi.Close()
                Exit Sub
            End If
            ' A count other than 1, meaning no match or several homonyms, stops without touching
            ' the other database.
            If psprixfisi.Fields("nomb").Value <> 1 Then
                psprat.Close()
                psprat = Nothing
                psprixfisi.Close()
                psprixfisi = Nothing
                dbprixfisi.Close()
                Exit Sub
            End If
            psprixfisi.Close()
            psprixfisi = Nothing
            modesql = "select identifiant from patient where nom like '" & accesbd32.trtaccentforlike(gmanuelle.epuresql(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_NOM_PATRO))) &
                    "' and prenom like '" & accesbd32.trtaccentforlike(gmanuelle.epuresql(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_PRENOM))) &
                    "' and dnaiss=#" & Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 5, 2) & "/" &
                    Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 7, 2) & "/" &
                    Mid(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 4) & "#"
            psprixfisi = dbprixfisi.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If psprixfisi.BOF Or psprixfisi.EOF Then
                psprat.Close()
                psprat = Nothing
                psprixfisi.Close()
                psprixfisi = Nothing
                dbprixfisi.Close()
                Exit Sub
            End If
            identpati = psprixfisi.Fields("identifiant").Value
            psprixfisi.Close()
            psprixfisi = Nothing
        Else
            ' contrôle numero identifiant
            identpati = declare32.GetPrivateProfileint("dossier", "patient", 0, accesbd32.videsinull(psprat.Fields("chefini")))

            ' Without a valid card date, identpati comes from key patient of section dossier in
            ' the same ini file (0 when missing). When it is positive, it must match exactly one
            ' row carrying the card's names.
            If identpati > 0 Then
                modesql = "select count(*) as nomb from patient where nom like '" & accesbd32.trtaccentforlike(gmanuelle.epuresql(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_NOM_PATRO))) &
                        "' and prenom like '" & accesbd32.trtaccentforlike(gmanuelle.epuresql(Teleservices.structures_publiques_cartevitale.VITALE.benef(Teleservices.structures_publiques_cartevitale.benec).Fields(Teleservices.structures_publiques_cartevitale.VITALE_PRENOM))) &
                        "' and identifiant=" & Format(identpati, "#######0")
                If modesql = "" Then
                    psprat.Close()
                    psprat = Nothing
                    dbprixfisi.Close()
                    Exit Sub
                End If
                psprixfisi = dbprixfisi.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If psprixfisi.EOF And psprixfisi.EOF Then
                    psprat.Close()
                    psprat = Nothing
                    psprixfisi.Close()
                    psprixfisi = Nothing
                    dbprixfisi.Close()
                    Exit Sub
                End If
                If psprixfisi.Fields("nomb").Value <> 1 Then
                    psprat.Close()
                    psprat = Nothing
                    psprixfisi.Close()
                    psprixfisi = Nothing
                    dbprixfisi.Close()
                    Exit Sub
                End If
                psprixfisi.Close()
                psprixfisi = Nothing

            End If
        End If
        psprat.Close()
        psprat = Nothing
        ' An identpati of 0 or less, from either path, ends without an update.
        If identpati <= 0 Then dbprixfisi.Close() : Exit Sub
        ' on peut faire la mise à jour
        modesql = "select * from consultation where identifiant=" & Format(identpati, "#######0") &
        " and cdate(date)=datevalue('" & Format(Now, "dd/MM/yyyy") & "')"
        psprixfisi = dbprixfisi.OpenRecordset(modesql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Only the first consultation row dated today for this patient is updated; when there is
        ' none, nothing changes.
        If psprixfisi.EOF And psprixfisi.BOF Then
            psprixfisi.Close()
            psprixfisi = Nothing
            dbprixfisi.Close()
            Exit Sub
        End If
        Dim sAct As String = ""
        Dim sPri As String = ""
        Try
            ' mise à jour action + prix
            If accesbd32.videsinull(psprixfisi.Fields("actes")) = "" Then GoTo suite
            ' Existing non-empty acts and price open the new texts: the existing acts followed by
            ' a space, the existing price followed by " / ".
            sAct = psprixfisi.Fields("actes").Value & " "
suite:
            If accesbd32.videsinull(psprixfisi.Fields("prix")) = "" Then GoTo suite2
            sPri = psprixfisi.Fields("prix").Value & " / "
suite2:
            ' Acts are gathered from saisiefse starting at index 0, each followed by a space. The
            ' loop stops at the first empty prestasaisie or once the index passes 201.
            ii = 0
            Do
                If saisiefse(ii).prestasaisie = "" Then
                    Exit Do
                End If
                sAct = sAct & saisiefse(ii).prestasaisie & " "
                ii = ii + 1
            Loop Until ii > 201
            ' The total is added with format #########.00, so 30 gives "30.00" and 0.5 gives
            ' ".50". A previous price "25.00" thus becomes "25.00 / 30.00". Both texts are then
            ' cut to 50 characters.
            sPri = sPri & Format(facfse.ident.mttotal, "#########.00")
            If Len(sAct) > 50 Then
                sAct = Mid(sAct, 1, 50)
            End If
            If Len(sPri) > 50 Then
                sPri = Mid(sPri, 1, 50)
            End If
            psprixfisi.Edit()
            psprixfisi.Fields("prix").Value = sPri
            psprixfisi.Fields("actes").Value = sAct
            psprixfisi.Update(1, False)
        Catch err As Exception
            ' Any error while building or saving the texts is shown to the user; the recordset and
            ' database are still closed after the Try block.
            MsgBox("Erreur lors de la mise à jour du prix de l'acte " & err.Message & vbCrLf &
                   "Valeurs : ")
        End Try
        psprixfisi.Close()
        psprixfisi = Nothing
        dbprixfisi.Close()
    End Sub

    Public Sub SetPeriodesMutuelleDeBasePatient(index_beneficiaire As Int32, contrat_vitale_sans_date_de_validite As Boolean)
        ' fin date validité contrat
        If Not IsDate(accesbd32.videsinull(dyna_patient.Fields("datefinmutuelle"))) Then
            ' Writes the start and end of mutuelle period nbpermutuelle of beneficiary
            ' index_beneficiaire from the stored row, as date digits followed by "0000". The end
            ' is the AMC reference date when datefinmutuelle is not a date; when it is a date, the
            ' branch below decides.
            Teleservices.structures_publiques_cartevitale.VITALE.cbenef(
                    index_beneficiaire
                    ).perdmut(
                        Teleservices.structures_publiques_cartevitale.VITALE.cbenef(index_beneficiaire).nbpermutuelle
                        ).Fields(
                    Teleservices.structures_publiques_cartevitale.VITALE_MUT_FINDROITS
                ) = Format(date_de_reference_AMC, "yyyyMMdd0000")
        Else
            ' DateDiff in days is negative when datefinmutuelle falls before
            ' date_de_reference_AMC: 10 days earlier gives -10. For a contract with validity dates
            ' the reference date then replaces it; otherwise the stored end is kept.
            If Not contrat_vitale_sans_date_de_validite And
                    (DateDiff(DateInterval.Day, date_de_reference_AMC, dyna_patient.Fields("datefinmutuelle").Value) < 0) Then
                Teleservices.structures_publiques_cartevitale.VITALE.cbenef(
                        index_beneficiaire
                        ).perdmut(
                            Teleservices.structures_publiques_cartevitale.VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_MUT_FINDROITS
                    ) = Format(date_de_reference_AMC, "yyyymmdd0000")
            Else
                Teleservices.structures_publiques_cartevitale.VITALE.cbenef(
                        index_beneficiaire
                        ).perdmut(
                            Teleservices.structures_publiques_cartevitale.VITALE.cbenef(index_beneficiaire).nbpermutuelle).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_MUT_FINDROITS
                        ) = Format(dyna_patient.Fields("datefinmutuelle").Value, "yyyyMMdd0000")
            End If
        End If
        ' A contract without validity dates starts at the reference date. Otherwise datedebutcomp
        ' is used when it is a date; when it is not, the start field keeps its previous content.
        If contrat_vitale_sans_date_de_validite Then
            Teleservices.structures_publiques_cartevitale.VITALE.cbenef(
                    index_beneficiaire
                    ).perdmut(
                        Teleservices.structures_publiques_cartevitale.VITALE.cbenef(index_beneficiaire).nbpermutuelle
                        ).Fields(
                        Teleservices.structures_publiques_cartevitale.VITALE_MUT_DEBUTDROITS
                        ) = Format(date_de_reference_AMC, "yyyymmdd0000")
        Else
            If Not IsDate(accesbd32.videsinull(dyna_patient.Fields("datedebutcomp"))) Then
            Else
                Teleservices.structures_publiques_cartevitale.VITALE.cbenef(
                        index_beneficiaire
                        ).perdmut(
                            Teleservices.structures_publiques_cartevitale.VITALE.cbenef(index_beneficiaire).nbpermutuelle
                            ).Fields(Teleservices.structures_publiques_cartevitale.VITALE_MUT_DEBUTDROITS
                                ) = Format(dyna_patient.Fields("datedebutcomp").Value, "yyyymmdd0000")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies identity fields from the current row of rs into a donnpatass, or returns Nothing when
    ''' rs is empty; tla_recup is copied raw and libellecartevitale through zerosinull.
    ''' </summary>
    Public Function getInfosPatientBase(ByRef rs As DAO.Recordset) As Teleservices.structures_publiques_cartevitale.donnpatass
        If rs.EOF And rs.BOF Then Return Nothing

        Return New Teleservices.structures_publiques_cartevitale.donnpatass() With {
            .identPatient = rs.Fields("identifiant").Value,
            .nom = accesbd32.videsinull(rs.Fields("nom")),
            .prenom = accesbd32.videsinull(rs.Fields("prenom")),
            .nomass = accesbd32.videsinull(rs.Fields("nomassu")),
            .prenomass = accesbd32.videsinull(rs.Fields("prenomassu")),
            .numeroimm = accesbd32.videsinull(rs.Fields("secuassu")),
            .regime = accesbd32.videsinull(rs.Fields("regime")),
            .medecinReferent = accesbd32.videsinull(rs.Fields("conventionreferent")),
            .patient_tla = rs.Fields("tla_recup").Value,
            .libellecv = accesbd32.zerosinull(rs.Fields("libellecartevitale"))
        }
    End Function


    ''' <summary>
    ''' Name pair returned by getInfosOriente.
    ''' </summary>
    Public Class infoOriente
        Public nom As String
        Public prenom As String
    End Class


End Module
