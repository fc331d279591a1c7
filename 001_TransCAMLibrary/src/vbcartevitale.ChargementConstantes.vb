' Sets the field positions used to read VITALE assure, beneficiary, mutual and complementary
' records, then uses them to pick a beneficiary's coverage period and to normalise the data that
' was read. Each chargerconst sub writes one layout into shared global index variables. Whichever
' sub ran last decides what every Fields(VITALE_...) lookup here reads, so one of them must run
' before the other routines. controle_donnees_vitale pads and defaults the assure and beneficiary
' fields in place; casspecialsansperiode tests those values, and inddroitscomp140 calls it before
' scanning dated periods.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module vbcartevitale

    ''' <summary>
    ''' Returns True only when every nested test passes: regime at or above 91, a non-zero mutuelle
    ''' count but no mutual period, the age test, and one of the listed regime/caisse/centre
    ''' combinations. Any failure leaves False. regime is an Object, so under Option Strict Off the
    ''' comparisons are late-bound, and a string such as "91" compares numerically with 91.
    ''' </summary>
    Function casspecialsansperiode(ByRef nbpermut As Short, ByRef nbmut As Short, ByRef regime As Object, ByVal indb As Integer) As Boolean

        Dim OK As Boolean

        OK = False

        If regime >= 91 Then
            If nbmut <> 0 Then
                If nbpermut <= 0 Then
                    ' OrElse short-circuits, so CDate runs only when the quality is "06" and the
                    ' birth date parses; without this order an unreadable date would throw. The
                    ' beneficiary passes if its two-digit quality (6 becomes "06") is not "06", if
                    ' its date cannot be read, or if it was born at most 5844 days before
                    ' date_de_reference_AMO.
                    If VB6.Format(VITALE.benef(indb).Fields(VITALE_QUALITE), "00") <> "06" OrElse IsDate(cvdatejjmmaaaa(VITALE.benef(indb).Fields(VITALE_DATE_NAISSANCE))) = False OrElse DateDiff(DateInterval.Day, CDate(cvdatejjmmaaaa(VITALE.benef(indb).Fields(VITALE_DATE_NAISSANCE))), date_de_reference_AMO) <= 5844 Then
                        Select Case regime
                            Case 91 To 96
                                OK = True
                            Case 99
                                ' Centre and caisse are compared with numbers, so zero-padded
                                ' values such as "0609" written by controle_donnees_vitale still
                                ' match 609. The three checks are independent, and any one match
                                ' sets OK.
                                If VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = 609 Then
                                    OK = True
                                End If
                                If VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = 281 And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = 613 Then
                                    OK = True
                                End If
                                If VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = 441 And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = 613 Then
                                    OK = True
                                End If
                        End Select
                    End If
                End If
            End If
        End If

        casspecialsansperiode = OK

    End Function

    ''' <summary>
    ''' Returns the 1-based index of the period covering dateavoir, or 1 for the special case above.
    ''' It returns 0 when nothing matches or a period date cannot be read. Mutual periods (perdmut)
    ''' are searched when any exist, otherwise complementary data entries; the two lists are never
    ''' both searched.
    ''' </summary>
    Function inddroitscomp140(indicebenef As Integer, dateavoir As Date) As Short

        Dim datedeb As Date, datefin As Date, stringdate As String
        Dim i As Short

        'rend indice des périodes de détail des droits à l'avoir
        inddroitscomp140 = 0

        With VITALE.assure

            ' In this case no period exists, so 1 is returned without reading any period dates.
            If casspecialsansperiode(VITALE.cbenef(indicebenef).nbpermutuelle, VITALE.cbenef(indicebenef).nbmutuelle, .Fields(VITALE_CODE_REGIME), indicebenef) = True Then
                inddroitscomp140 = 1
                'cas spécial : aucune période n'est fournie avec les informations attenantes
                'il faut arbitrer sur la période à traiter :
                'RAC et séjour le moins élevé
                Exit Function
            End If

        End With

        If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then

            For i = 1 To VITALE.cbenef(indicebenef).nbpermutuelle

                ' The fields hold yyyymmdd text; characters 7-8, 5-6 and 1-4 are rearranged into
                ' day/month/year before IsDate, and anything past the eighth character is ignored.
                stringdate = Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                If IsDate(stringdate) Then
                    datedeb = CDate(stringdate)
                Else
                    ' A bad start or end date ends the whole search with 0, so later periods are
                    ' not tried even if one of them would match.
                    Exit Function
                End If

                stringdate = Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 1, 4)
                If IsDate(stringdate) Then
                    datefin = CDate(stringdate)
                Else
                    Exit Function
                End If

                ' The first DateDiff is zero or negative when datedeb is on or before dateavoir,
                ' and the second is zero or positive when datefin is on or after it. Both bounds
                ' are therefore inclusive, and the first matching period wins.
                If DateDiff(DateInterval.Day, dateavoir, datedeb) <= 0 And DateDiff(DateInterval.Day, dateavoir, datefin) >= 0 Then
                    inddroitscomp140 = i
                    Exit Function
                End If

            Next

        Else
            If VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then

                For i = 1 To VITALE.cbenef(indicebenef).nbdonneescomp

                    stringdate = Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 1, 4)
                    If IsDate(stringdate) Then
                        datedeb = CDate(stringdate)
                    Else
                        ' Exit For has the same effect as Exit Function in the mutual branch:
                        ' nothing follows the loop, so the result stays 0.
                        Exit For
                    End If

                    stringdate = Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 1, 4)
                    If IsDate(stringdate) Then
                        datefin = CDate(stringdate)
                    Else
                        Exit For
                    End If

                    If DateDiff(DateInterval.Day, dateavoir, datedeb) <= 0 And DateDiff(DateInterval.Day, dateavoir, datefin) >= 0 Then
                        inddroitscomp140 = i
                        Exit For
                    End If

                Next

            End If

        End If

    End Function

    ''' <summary>
    ''' Loads the layout marked as read type 0: assure fields at 0-6, beneficiary fields at 0-12,
    ''' blocks 4 and 5. It assigns no VITALE_MUT_ or VITALE_COMPL_ period indexes, so those keep
    ''' whatever an earlier loader set.
    ''' </summary>
    Sub chargerconstcommelirevitale()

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

        VITALE_NO_BLOC_ASSURE = 4
        VITALE_NO_BLOC_BENEFICIAIRE = 5

        VITALE_TYPE_LECTURE = 0
    End Sub

    ''' <summary>
    ''' Layout for read type 1, with blocks 40 and 41. Card type and serial number come first,
    ''' shifting the assure fields two places (regime moves from 3 to 5), and the mutual and
    ''' complementary period indexes are set as well.
    ''' </summary>
    Sub chargerconstcommedroitsvitale()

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

        ' These four have no own position in this layout and are set to 0, the same index as
        ' VITALE_NOM_PATRO, so reading them returns the first beneficiary field.
        VITALE_OUVERTURE_DROITS = 0
        VITALE_ALD = 0
        VITALE_SITUATION = 0
        VITALE_COMPL_OUVERTURE_DROITS = 0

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
    ''' Layout for read type 2, with blocks 101 and 104. Six card fields precede the identity, which
    ''' puts regime at 9. The beneficiary record gains address lines, certified number fields and
    ''' service dates, which moves the birth date to 11 and quality to 13.
    ''' </summary>
    Sub chargerconstcommedroitsvitaleunquarante()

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
        ' Both indexes receive 999, outside every position assigned in this sub.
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
    ''' Reassigns only the mutual and complementary period indexes, with the same values as the two
    ''' loaders above, and leaves the assure and beneficiary positions untouched.
    ''' </summary>
    Sub chargerconstcompunquarante()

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
    ''' Normalises beneficiary contind in place. It returns False only when the twin rank is
    ''' non-numeric or not positive; other fields are defaulted silently. The assure fields are
    ''' reformatted only when contind is 1.
    ''' </summary>
    Function controle_donnees_vitale(ByRef contind As Short) As Boolean

        Dim OK As Boolean

        OK = True
        If contind = 1 Then

            ' Val followed by Format pads each field to a fixed width: regime "1" becomes "01",
            ' caisse "12" becomes "012" and centre "609" becomes "0609". A non-numeric value
            ' becomes all zeros of the same width.
            If IsNumeric(VITALE.assure.Fields(VITALE_CODE_REGIME)) = True Then VITALE.assure.Fields(VITALE_CODE_REGIME) = VB6.Format(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), "00") Else VITALE.assure.Fields(VITALE_CODE_REGIME) = "00"
            If IsNumeric(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) = True Then VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = VB6.Format(Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), "000") Else VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "000"
            If IsNumeric(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) = True Then VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = VB6.Format(Val(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)), "0000") Else VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0000"

        End If

        ' An eight-character birth date gets "0000" appended, giving twelve characters; dates of
        ' any other length are left as they are.
        If Len(VITALE.benef(contind).Fields(VITALE_DATE_NAISSANCE)) = 8 Then
            Dim ajustedatenaissance As String

            ajustedatenaissance = VITALE.benef(contind).Fields(VITALE_DATE_NAISSANCE) & "0000"
            VITALE.benef(contind).Fields(VITALE_DATE_NAISSANCE) = ajustedatenaissance
        End If

        ' RANG GEMELLAIRE 
        If IsNumeric(VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE)) = True Then

            ' In a single-line If, everything after Else up to the end of the line belongs to the
            ' Else branch, including OK = False, so a valid rank leaves OK unchanged. Format "0"
            ' drops leading zeros, so "02" becomes "2", while 12 stays "12".
            If Val(VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE)) > 0 Then VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE) = VB6.Format(Val(VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE)), "0") Else VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE) = "1" : OK = False

        Else
            VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE) = "1" : OK = False
        End If


        ' QUALITE 
        If IsNumeric(VITALE.benef(contind).Fields(VITALE_QUALITE)) = True Then

            ' Quality is padded to two digits, so "6" becomes "06", the form casspecialsansperiode
            ' compares against. A non-numeric value becomes "00" and does not change the result.
            VITALE.benef(contind).Fields(VITALE_QUALITE) = VB6.Format(Val(VITALE.benef(contind).Fields(VITALE_QUALITE)), "00")

        Else
            VITALE.benef(contind).Fields(VITALE_QUALITE) = "00"
        End If
        If Len(VITALE.benef(contind).Fields(VITALE_RUF_AMO)) > 0 Then
            If Left(VITALE.benef(contind).Fields(VITALE_RUF_AMO), 1) = "0" Then

            End If
        End If
        controle_donnees_vitale = OK

    End Function

End Module
