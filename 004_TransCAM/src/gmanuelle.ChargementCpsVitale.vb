' Builds the in-memory practitioner card and patient card structures from database rows rather
' than from a card. charger_cps_manuelle copies the current row of the snappass recordset into
' vbcartecps and several module-level globals, then closes snappass. charger_vitale_manuel resets
' the VITALE structure and fills its assured and beneficiary blocks and patient(1) from the
' current dyna_patient row. Both routines share global state with the rest of the program, and the
' first one needs snappass open on a row before it is called. Option Compare Text makes string
' comparisons here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports Microsoft.VisualBasic.Compatibility
Partial Module gmanuelle
	
	''' <summary>
	''' indfsem picks which situcps entry receives the situation data; bloc1cps is shared by all
	''' situations and rebuilt on every call.
	''' </summary>
	Public Sub charger_cps_manuelle(ByRef indfsem As Integer)
		' New String(6) gives 7 slots (0 to 6) and New String(20) gives 21 slots (0 to 20),
		' matching the highest indices written below; any previous contents are discarded.
		vbcartecps.bloc1cps.Fields = New String(6) {}
		vbcartecps.situcps(indfsem).Fields = New String(20) {}
		
		' IdPS is read directly, without the videsinull wrapper used for the other text fields.
		vbcartecps.identtableprat = snappass.Fields("IdPS").Value
		vbcartecps.bloc1cps.Fields(5) = videsinull(snappass.Fields("nomps")) 'nomps
		vbcartecps.bloc1cps.Fields(4) = videsinull(snappass.Fields("codecivilite")) 'typecivilite
		vbcartecps.bloc1cps.Fields(2) = videsinull(snappass.Fields("noidentnat")) 'noidentnat
		vbcartecps.bloc1cps.Fields(1) = videsinull(snappass.Fields("typidentnat")) 'typidentnat
		vbcartecps.bloc1cps.Fields(6) = videsinull(snappass.Fields("prenomps")) 'prenomsup
		vbcartecps.bloc1cps.Fields(0) = videsinull(snappass.Fields("typcarteps")) 'typcarteps
		vbcartecps.bloc1cps.Fields(3) = videsinull(snappass.Fields("cleidentnat")) 'cleidentnat
		vbcartecps.situcps(indfsem).Fields(1) = videsinull(snappass.Fields("modeexercice")) 'modeexercice
		vbcartecps.situcps(indfsem).Fields(3) = videsinull(snappass.Fields("secteuractivite")) 'secteuractivite
		' The situation number is stored as the character whose code is that number, so 2 becomes
		' Chr(2); when NullDonneZero yields 0, situation 1 is used instead.
		If NullDonneZero(snappass.Fields("numerosituation")) <> 0 Then
			vbcartecps.situcps(indfsem).Fields(0) = VB.Chr(snappass.Fields("numerosituation").Value) 'numerosituation
		Else
			vbcartecps.situcps(indfsem).Fields(0) = Chr(1) 'numerosituation
		End If
		vbcartecps.situcps(indfsem).Fields(2) = videsinull(snappass.Fields("statutexercice")) 'statutexercice
		vbcartecps.situcps(indfsem).Fields(4) = videsinull(snappass.Fields("typidentstruc")) 'typidentstruc
		vbcartecps.situcps(indfsem).Fields(5) = videsinull(snappass.Fields("noidentstruc")) 'noidentstruc
		vbcartecps.situcps(indfsem).Fields(6) = videsinull(snappass.Fields("cleidentstruc")) 'cleidentstruc
		vbcartecps.situcps(indfsem).Fields(7) = videsinull(snappass.Fields("raisonsocstruc")) 'raisonsocstruc
		vbcartecps.situcps(indfsem).Fields(8) = videsinull(snappass.Fields("noidentfac")) 'noidentfac
		vbcartecps.situcps(indfsem).Fields(9) = videsinull(snappass.Fields("cleidentfac")) 'cleidentfac
		vbcartecps.situcps(indfsem).Fields(10) = videsinull(snappass.Fields("noidentremplace")) 'noidentremplace
		vbcartecps.situcps(indfsem).Fields(11) = videsinull(snappass.Fields("cleidentremplace")) 'cleidentremplace
		vbcartecps.situcps(indfsem).Fields(12) = videsinull(snappass.Fields("codconventionnel")) 'codconventionnel
		
		vbcartecps.situcps(indfsem).Fields(13) = videsinull(snappass.Fields("specialite")) 'specialite
		vbcartecps.situcps(indfsem).Fields(14) = videsinull(snappass.Fields("zonetarifaire")) 'zonetarifaire
		vbcartecps.situcps(indfsem).Fields(15) = videsinull(snappass.Fields("zoneik")) 'zoneik
		vbcartecps.situcps(indfsem).Fields(16) = videsinull(snappass.Fields("agrement1")) 'agrement1
		vbcartecps.situcps(indfsem).Fields(17) = videsinull(snappass.Fields("agrement2")) 'agrement2
		vbcartecps.situcps(indfsem).Fields(18) = videsinull(snappass.Fields("agrement3")) 'agrement3
		
		vbcartecps.situcps(indfsem).Fields(19) = videsinull(snappass.Fields("habfse")) 'habfse
		vbcartecps.situcps(indfsem).Fields(20) = videsinull(snappass.Fields("hablot")) 'hablot
		
		' The following values go to globals rather than to the card structure.
		varag2035b = videsinull(snappass.Fields("chelien"))
		varag2035c = videsinull(snappass.Fields("cherecettes"))
		varag2035n = videsinull(snappass.Fields("chenoemie"))
		
		ag_comptee2035 = videsinull(snappass.Fields("cpterecettese"))
		ag_tiers2035 = videsinull(snappass.Fields("cptetiersamo"))
		ag_mut2035 = videsinull(snappass.Fields("cptetiersmut"))
		
		ag_prf2035 = videsinull(snappass.Fields("prefixe"))
		
		ag_optccam2035 = zerosinull(snappass.Fields("agoptccam"))
		
		
		' depcmu and referent are also read without the videsinull wrapper.
		medecinavecdepassementpourCMU = snappass.Fields("depcmu").Value
		medecinreferent = snappass.Fields("referent").Value
		
		' Because of Option Compare Text, a stored "o" also selects "O"; any other value,
		' including empty, gives "N".
		If videsinull(snappass.Fields("optioncoordination")) = "O" Then
			optioncoordination.Value = "O" ' Option coordination des soins pour la carte électronique
		Else
			optioncoordination.Value = "N"
		End If
		
		' Closing must come after every field read above, since snappass is set to Nothing and
		' cannot be read again until reopened.
		snappass.Close()
		snappass = Nothing
		
        chargercombobanques()
        ' Index 13 holds the speciality loaded above for this situation.
        voirbaseselonspecialite(vbcartecps.situcps(indfsem).Fields(13))
    End Sub
	
	''' <summary>
	''' indch selects the beneficiary entry to fill; the whole VITALE structure is reset first, so
	''' earlier card data is lost.
	''' </summary>
	Public Sub charger_vitale_manuel(ByVal indch As Integer)
		
		' The work-accident and family blocks are emptied before Initialize, and the counters of
		' cbenef(1) are zeroed whatever indch is.
		VITALE.accidenttravail.Type = 0
		VITALE.accidenttravail.Fields = New String(0) {}
		VITALE.accidenttravail.FieldsCount = 0
		VITALE.amofamille.Type = 0
		VITALE.amofamille.Fields = New String(0) {}
		VITALE.amofamille.FieldsCount = 0
		VITALE.Initialize()
		VITALE.cbenef(1).nbdonneescomp = 0
		VITALE.cbenef(1).nbmutuelle = 0
		VITALE.cbenef(1).nbpercc = 0
		VITALE.cbenef(1).nbperdamo = 0
		VITALE.cbenef(1).nbpermutuelle = 0
		
		' 18 slots (0 to 17), matching FieldsCount; block types are 104 for the beneficiary and
		' 101 for the assured.
		VITALE.benef(indch).Fields = New String(17) {}
		VITALE.benef(indch).FieldsCount = 18
		VITALE.benef(indch).Type = 104
		
		VITALE.assure.Fields = New String(14) {}
		VITALE.assure.Type = 101
		VITALE.assure.Fields(VITALE_NUMERO_IMMAT) = videsinull(dyna_patient.Fields("secuassu")) ' codebeneficiaire
		VITALE.assure.Fields(VITALE_CLE_MATRICULE) = videsinull(dyna_patient.Fields("clesecuassu")) ' cle num immat
		VITALE.assure.Fields(VITALE_TYPE_IDENTIFICATION) = videsinull(dyna_patient.Fields("typeimmat")) ' type identification
		' Format pads numeric codes with leading zeros, for example a regime of 1 becomes "01" and
		' a centre of 12 becomes "0012".
		VITALE.assure.Fields(VITALE_CODE_REGIME) = VB6.Format(videsinull(dyna_patient.Fields("regime")), "00") ' code regime
		VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = VB6.Format(videsinull(dyna_patient.Fields("centregest")), "0000") ' centre gestionnaire
		VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = VB6.Format(videsinull(dyna_patient.Fields("caissegest")), "000") ' caisse gestionnaire
		VITALE.assure.Fields(VITALE_CODE_GESTION) = VB6.Format(videsinull(dyna_patient.Fields("codegestion")), "00") ' code gestion
		
		VITALE.benef(indch).Fields(11) = "" ' rang jumeaux
		VITALE.benef(indch).Fields(13) = "" ' code sexe
		VITALE.benef(indch).Fields(14) = "" ' regime conventionnel local
		VITALE.benef(indch).Fields(VITALE_NOM_PATRO) = ucasejc(videsinull(dyna_patient.Fields("nom")))
		VITALE.benef(indch).Fields(VITALE_NOM_USUEL) = videsinull(dyna_patient.Fields("nomjf"))
		VITALE.benef(indch).Fields(VITALE_PRENOM) = ucasejc(videsinull(dyna_patient.Fields("prenom")))
		If IsDBNull(dyna_patient.Fields("datelunaire").Value) Then
			' The date serial is turned into year, month and day, then "0000" is appended, so 15
			' March 1980 gives "198003150000".
			VITALE.benef(indch).Fields(VITALE_DATE_NAISSANCE) = VB6.Format(Year(Date.FromOADate(zerosinull(dyna_patient.Fields("dnaiss")))), "0000") & VB6.Format(Month(Date.FromOADate(zerosinull(dyna_patient.Fields("dnaiss")))), "00") & VB6.Format(Day(Date.FromOADate(zerosinull(dyna_patient.Fields("dnaiss")))), "00") & "0000" ' date de naissance
		Else
			VITALE.benef(indch).Fields(VITALE_DATE_NAISSANCE) = dyna_patient.Fields("datelunaire").Value & "0000" ' date de naissance
		End If
		VITALE.benef(indch).Fields(VITALE_ADRESSE) = ""
		VITALE.benef(indch).Fields(VITALE_ADRESSE2) = ucasejc(videsinull(dyna_patient.Fields("adresse"))) ' ligne1+2 adresse
		VITALE.benef(indch).Fields(VITALE_ADRESSE3) = ""
		VITALE.benef(indch).Fields(VITALE_ADRESSE4) = ""
		' Postcode and city are joined by a space and cut to 32 characters.
		VITALE.benef(indch).Fields(VITALE_ADRESSE5) = Left(ucasejc(videsinull(dyna_patient.Fields("cp"))) & " " & ucasejc(videsinull(dyna_patient.Fields("ville"))), 32)
		
		VITALE.benef(indch).Fields(VITALE_RANG_GEMELLAIRE) = videsinull(dyna_patient.Fields("ranggem"))
		VITALE.benef(indch).Fields(VITALE_QUALITE) = VB6.Format(videsinull(dyna_patient.Fields("qualite")), "00")
		
		' The display record always goes to patient(1), overwriting whatever it held.
		indpat = 1
		patient(indpat).nom = VITALE.benef(indch).Fields(VITALE_NOM_PATRO)
		patient(indpat).prenom = VITALE.benef(indch).Fields(VITALE_PRENOM)
		patient(indpat).nomass = ucasejc(videsinull(dyna_patient.Fields("nomassu")))
		patient(indpat).prenomass = ucasejc(videsinull(dyna_patient.Fields("prenomassu")))
		If Not IsNumeric(dyna_patient.Fields("datelunaire").Value) Then
			If IsDate(dyna_patient.Fields("dnaiss").Value) Then
				patient(indpat).datenais = VB6.Format(dyna_patient.Fields("dnaiss").Value, "dd/mm/yyyy")
			End If
		Else
			' Reorders YYYYMMDD to dd/mm/yyyy, for example "19800315" gives "15/03/1980".
			patient(indpat).datenais = Right(dyna_patient.Fields("datelunaire").Value, 2) & "/" & Mid(dyna_patient.Fields("datelunaire").Value, 5, 2) & "/" & Left(dyna_patient.Fields("datelunaire").Value, 4)
		End If
		
		
		' A null end date becomes an empty string rather than a formatted date.
		If IsDBNull(dyna_patient.Fields("datefincentpcent").Value) Then
			patient(indpat).datefincentpcent = ""
		Else
			patient(indpat).datefincentpcent = VB6.Format(dyna_patient.Fields("datefincentpcent").Value, "dd/mm/yyyy")
		End If
		If IsDBNull(dyna_patient.Fields("datefindroits").Value) Then
			patient(indpat).datefindroits = ""
		Else
			patient(indpat).datefindroits = VB6.Format(dyna_patient.Fields("datefindroits").Value, "dd/mm/yyyy")
		End If
		
		
		' A negative result from controle_patient_base resets benec to 0.
		If controle_patient_base() < 0 Then
			benec = 0
		End If
		
		
		chorgadest(True)
		initSTSfds()
	End Sub
End Module
