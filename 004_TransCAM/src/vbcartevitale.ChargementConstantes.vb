' Sets the module-wide field indexes that decide which position in a card record's Fields each
' item is read from, and uses those indexes to find a beneficiary's complementary-rights period
' and to normalise read data. Each chargerconst routine reassigns the same shared variables for
' one record layout, so the routine called last decides how every later Fields access is
' interpreted. inddroitscomp140 and controle_donnees_vitale index Fields through these variables,
' so a loader must run before them. Option Compare Text makes the module's string comparisons
' case-insensitive.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module vbcartevitale
    ''' <summary>
    ''' Returns the 1-based index of the first period whose start and end dates bracket dateavoir,
    ''' searching the beneficiary's mutuelle periods if there are any, otherwise its complementary
    ''' data entries. Returns 0 when nothing matches.
    ''' </summary>
    Public Function inddroitscomp140(ByVal indicebenef As Integer, ByRef anciensdroits As Object, ByVal dateavoir As Date) As Short
        Dim i As Short
        Dim datetrav As String
        Dim datedebut As Date
        Dim datefin As Date
        With VITALE.cbenef(indicebenef)
            ' 0 is the "no period found" result, kept unless a branch below overrides it.
            inddroitscomp140 = 0
            ' When casspecialsansperiode accepts the beneficiary, the result is 1 without any date
            ' being examined.
            If casspecialsansperiode(.nbpermutuelle, .nbmutuelle, VITALE.assure.Fields(VITALE_CODE_REGIME), indicebenef) Then
                inddroitscomp140 = 1
            ElseIf VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then
                ' The mutuelle periods take priority: donneescomp is only searched when the
                ' beneficiary has no mutuelle period at all.
                For i = 1 To VITALE.cbenef(indicebenef).nbpermutuelle
                    ' Stored dates are YYYYMMDD strings rebuilt as DD/MM/YYYY for IsDate and
                    ' CDate, e.g. "20240315" becomes "15/03/2024".
                    datetrav = Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                    ' An unreadable date ends the whole search rather than skipping this period,
                    ' so later periods are never tried and the result stays 0.
                    If Not IsDate(datetrav) Then
                        Exit For
                    End If
                    datedebut = CDate(datetrav)
                    datetrav = Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 1, 4)
                    If Not IsDate(datetrav) Then
                        Exit For
                    End If
                    datefin = CDate(datetrav)
                    ' Both bounds are inclusive. With dateavoir 15/03/2024 and a period of
                    ' 01/01/2024 to 31/12/2024, the differences are -74 and 291, so the period
                    ' matches. A period ending exactly on dateavoir gives 0 and also matches.
                    If DateDiff(DateInterval.Day, dateavoir, datedebut) <= 0 And DateDiff(DateInterval.Day, dateavoir, datefin) >= 0 Then
                        ' The first matching period wins even if later ones overlap it.
                        inddroitscomp140 = i
                        Exit For
                    End If
                Next
            ElseIf VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then
                ' Same search over the complementary data entries, using their validity start and
                ' end fields instead of the mutuelle rights dates.
                For i = 1 To VITALE.cbenef(indicebenef).nbdonneescomp
                    datetrav = Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 1, 4)
                    If Not IsDate(datetrav) Then
                        Exit For
                    End If
                    datedebut = CDate(datetrav)
                    datetrav = Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 1, 4)
                    If Not IsDate(datetrav) Then
                        Exit For
                    End If
                    datefin = CDate(datetrav)
                    If DateDiff(DateInterval.Day, dateavoir, datedebut) <= 0 And DateDiff(DateInterval.Day, dateavoir, datefin) >= 0 Then
                        inddroitscomp140 = i
                        Exit For
                    End If
                Next
            End If
        End With
    End Function
    ''' <summary>
    ''' Layout with reading type 0: insured fields at 0–6 and beneficiary fields at 0–12. The
    ''' mutuelle and complementary indexes are not touched, so they keep whatever an earlier loader
    ''' set.
    ''' </summary>
    Public Sub chargerconstcommelirevitale()
        VITALE_TYPE_IDENTIFICATION = 0
        VITALE_NUMERO_IMMAT = 1
        VITALE_CLE_MATRICULE = 2
        VITALE_CODE_REGIME = 3
        VITALE_CAISSE_GESTIONNAIRE = 4
        VITALE_CENTRE_GESTIONNAIRE = 5
        VITALE_CODE_GESTION = 6
        VITALE_NOM_PATRO = 0
        VITALE_NOM_USUEL = 1
        VITALE_PRENOM = 2
        VITALE_ADRESSE = 3
        VITALE_DATE_NAISSANCE = 4
        VITALE_RANG_GEMELLAIRE = 5
        VITALE_QUALITE = 6
        VITALE_OUVERTURE_DROITS = 7
        VITALE_ALD = 8
        VITALE_SITUATION = 9
        VITALE_COMPL_MUTUELLE = 10
        VITALE_COMPL_OUVERTURE_DROITS = 11
        VITALE_COMPL_GARANTIES = 12
        ' Block numbers for the insured and beneficiary records in this layout.
        VITALE_NO_BLOC_ASSURE = 4
        VITALE_NO_BLOC_BENEFICIAIRE = 5
        VITALE_TYPE_LECTURE = 0
    End Sub
    ''' <summary>
    ''' Layout with reading type 1. Card type and serial number take insured positions 0 and 1,
    ''' shifting the identification fields up by two compared with reading type 0. The mutuelle and
    ''' complementary indexes are set here as well.
    ''' </summary>
    Public Sub chargerconstcommedroitsvitale()
        VITALE_TYPE_CARTE = 0
        VITALE_NUMERO_SERIE = 1
        VITALE_TYPE_IDENTIFICATION = 2
        VITALE_NUMERO_IMMAT = 3
        VITALE_CLE_MATRICULE = 4
        VITALE_CODE_REGIME = 5
        VITALE_CAISSE_GESTIONNAIRE = 6
        VITALE_CENTRE_GESTIONNAIRE = 7
        VITALE_CODE_GESTION = 8
        VITALE_NOM_PATRO = 0
        VITALE_NOM_USUEL = 1
        VITALE_PRENOM = 2
        VITALE_ADRESSE = 3
        VITALE_DATE_NAISSANCE = 4
        VITALE_RANG_GEMELLAIRE = 5
        VITALE_QUALITE = 6
        VITALE_COMPL_MUTUELLE = 7
        VITALE_COMPL_GARANTIES = 8
        VITALE_NOMBRE_PERIODES_DROITS_AMO = 9
        ' These four beneficiary indexes are all set to 0 in this layout.
        VITALE_OUVERTURE_DROITS = 0
        VITALE_ALD = 0
        VITALE_SITUATION = 0
        VITALE_COMPL_OUVERTURE_DROITS = 0
        ' This layout uses blocks 40 and 41 instead of 4 and 5.
        VITALE_NO_BLOC_ASSURE = 40
        VITALE_NO_BLOC_BENEFICIAIRE = 41
        VITALE_TYPE_LECTURE = 1
        VITALE_MUT_IDENT = 0
        VITALE_MUT_GARANTIES = 1
        VITALE_MUT_INDICTRT = 2
        VITALE_MUT_TYPSERVSTS = 3
        VITALE_MUT_SERVICESSTS = 4
        VITALE_MUT_AIGUILLAGESTS = 5
        VITALE_MUT_DEBUTDROITS = 0
        VITALE_MUT_FINDROITS = 1
        VITALE_COMPL_COMPB2 = 0
        VITALE_COMPL_COMPEDI = 1
        VITALE_COMPL_ADHERENT = 2
        VITALE_COMPL_INDICTRT = 3
        VITALE_COMPL_DEBUTVALID = 4
        VITALE_COMPL_FINVALID = 5
        VITALE_COMPL_ROUTAGE = 6
        VITALE_COMPL_IDENTHOTE = 7
        VITALE_COMPL_DOMAINE = 8
        VITALE_COMPL_AIGUILLAGESTS = 9
        VITALE_COMPL_TYPSERVSTS = 10
        VITALE_COMPL_SERVICESSTS = 11
    End Sub
    ''' <summary>
    ''' Layout with reading type 2 and blocks 101 and 104. The insured record grows to positions
    ''' 0–13 and the beneficiary record to 0–17, adding extra address lines, certified NIR data and
    ''' AMO service data. VITALE_RUF_AMO, which controle_donnees_vitale reads, is given a position
    ''' only here.
    ''' </summary>
    Public Sub chargerconstcommedroitsvitaleunquarante()
        VITALE_TYPE_CARTE = 0
        VITALE_NUMERO_SERIE = 1
        VITALE_DATE_FIN_VALIDITE = 2
        VITALE_DONNEES_RUF1 = 3
        VITALE_DONNEES_RUF2 = 4
        VITALE_DONNEES_RUF = 5
        VITALE_TYPE_IDENTIFICATION = 6
        VITALE_NUMERO_IMMAT = 7
        VITALE_CLE_MATRICULE = 8
        VITALE_CODE_REGIME = 9
        VITALE_CAISSE_GESTIONNAIRE = 10
        VITALE_CENTRE_GESTIONNAIRE = 11
        VITALE_CODE_GESTION = 12
        VITALE_RUF_FAMILLE = 13
        VITALE_NOM_PATRO = 0
        VITALE_NOM_USUEL = 1
        VITALE_PRENOM = 2
        VITALE_ADRESSE = 3
        VITALE_ADRESSE2 = 4
        VITALE_ADRESSE3 = 5
        VITALE_ADRESSE4 = 6
        VITALE_ADRESSE5 = 7
        VITALE_NIR_CERTIFIE = 8
        VITALE_CLE_NIR_CERTIFIE = 9
        VITALE_DATE_NIR_CERTIFIE = 10
        VITALE_DATE_NAISSANCE = 11
        VITALE_RANG_GEMELLAIRE = 12
        VITALE_QUALITE = 13
        VITALE_SERVICE_AMO = 14
        VITALE_DEBUT_SERVICE_AMO = 15
        VITALE_FIN_SERVICE_AMO = 16
        VITALE_RUF_AMO = 17
        VITALE_COMPL_GARANTIES = 0
        VITALE_NOMBRE_PERIODES_DROITS_AMO = 999
        VITALE_OUVERTURE_DROITS = 999
        VITALE_ALD = 0
        VITALE_SITUATION = 0
        VITALE_COMPL_OUVERTURE_DROITS = 0
        VITALE_NO_BLOC_ASSURE = 101
        VITALE_NO_BLOC_BENEFICIAIRE = 104
        VITALE_TYPE_LECTURE = 2
        VITALE_MUT_IDENT = 0
        VITALE_MUT_GARANTIES = 1
        VITALE_MUT_INDICTRT = 2
        VITALE_MUT_TYPSERVSTS = 3
        VITALE_MUT_SERVICESSTS = 4
        VITALE_MUT_AIGUILLAGESTS = 5
        VITALE_MUT_DEBUTDROITS = 0
        VITALE_MUT_FINDROITS = 1
        VITALE_COMPL_COMPB2 = 0
        VITALE_COMPL_COMPEDI = 1
        VITALE_COMPL_ADHERENT = 2
        VITALE_COMPL_INDICTRT = 3
        VITALE_COMPL_DEBUTVALID = 4
        VITALE_COMPL_FINVALID = 5
        VITALE_COMPL_ROUTAGE = 6
        VITALE_COMPL_IDENTHOTE = 7
        VITALE_COMPL_DOMAINE = 8
        VITALE_COMPL_AIGUILLAGESTS = 9
        VITALE_COMPL_TYPSERVSTS = 10
        VITALE_COMPL_SERVICESSTS = 11
        VITALE_RUF_DONNEESBENEF = 0
    End Sub
    ''' <summary>
    ''' Resets only the mutuelle and complementary indexes, with the same values as the two previous
    ''' loaders, leaving the insured and beneficiary layout unchanged.
    ''' </summary>
    Public Sub chargerconstcompunquarante()
        VITALE_MUT_IDENT = 0
        VITALE_MUT_GARANTIES = 1
        VITALE_MUT_INDICTRT = 2
        VITALE_MUT_TYPSERVSTS = 3
        VITALE_MUT_SERVICESSTS = 4
        VITALE_MUT_AIGUILLAGESTS = 5
        VITALE_MUT_DEBUTDROITS = 0
        VITALE_MUT_FINDROITS = 1
        VITALE_COMPL_COMPB2 = 0
        VITALE_COMPL_COMPEDI = 1
        VITALE_COMPL_ADHERENT = 2
        VITALE_COMPL_INDICTRT = 3
        VITALE_COMPL_DEBUTVALID = 4
        VITALE_COMPL_FINVALID = 5
        VITALE_COMPL_ROUTAGE = 6
        VITALE_COMPL_IDENTHOTE = 7
        VITALE_COMPL_DOMAINE = 8
        VITALE_COMPL_AIGUILLAGESTS = 9
        VITALE_COMPL_TYPSERVSTS = 10
        VITALE_COMPL_SERVICESSTS = 11
    End Sub
    ''' <summary>
    ''' Normalises the read fields in place for beneficiary contind. It uses the indexes of the
    ''' current layout, so the loader matching the card read must have run first.
    ''' </summary>
    Public Sub controle_donnees_vitale(ByRef contind As Object)
        Dim blinclurefamillebenef As Boolean
        Dim lachaine As String

        ' The insured record's management codes are normalised only when the first beneficiary is
        ' processed.
        If contind = 1 Then

            If IsNumeric(VITALE.assure.Fields(VITALE_CODE_REGIME)) Then
                ' Numeric codes are zero-padded to a fixed width: "1" becomes "01", and a caisse
                ' "12" becomes "012" with the "000" mask. Non-numeric content is replaced by all
                ' zeros. A value longer than the mask is not truncated.
                VITALE.assure.Fields(VITALE_CODE_REGIME) = VB6.Format(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), "00")
            Else
                VITALE.assure.Fields(VITALE_CODE_REGIME) = "00"
            End If
            If IsNumeric(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) Then
                VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = VB6.Format(Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), "000")
            Else
                VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "000"
            End If
            If IsNumeric(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) Then
                VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = VB6.Format(Val(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)), "0000")
            Else
                VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0000"
            End If

        End If


        ' An 8-character birth date is extended to 12 characters by appending "0000". Any other
        ' length is left as read.
        If Len(VITALE.benef(contind).Fields(VITALE_DATE_NAISSANCE)) = 8 Then
            lachaine = VITALE.benef(contind).Fields(VITALE_DATE_NAISSANCE) & "0000"
            VITALE.benef(contind).Fields(VITALE_DATE_NAISSANCE) = lachaine
        End If
        ' The twin rank is reduced to one digit via Val, and defaults to "1" when it is not
        ' numeric.
        If IsNumeric(VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE)) Then
            VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE) = VB6.Format(Val(VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE)), "0")
        Else
            VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE) = "1"
        End If
        ' Quality becomes two digits, e.g. "2" becomes "02", and is "00" when not numeric.
        If IsNumeric(VITALE.benef(contind).Fields(VITALE_QUALITE)) Then
            VITALE.benef(contind).Fields(VITALE_QUALITE) = VB6.Format(Val(VITALE.benef(contind).Fields(VITALE_QUALITE)), "00")
        Else
            VITALE.benef(contind).Fields(VITALE_QUALITE) = "00"
        End If
        If Len(VITALE.benef(contind).Fields(VITALE_RUF_AMO)) > 0 Then
            If Left(VITALE.benef(contind).Fields(VITALE_RUF_AMO), 1) = "0" Then
                blinclurefamillebenef = True
            Else
                blinclurefamillebenef = False
            End If
        End If
    End Sub
End Module
