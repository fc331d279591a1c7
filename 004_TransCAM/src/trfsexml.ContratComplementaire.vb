' Copies the complementary-insurance contract from the XML invoice data in facxml.ident into two
' shared structures: the beneficiary's card data in VITALE and the invoice's complementary section
' Strfse.facfse.ident.cc. forcecontratcompxml rewrites one beneficiary's card blocks so that later
' code sees the XML contract as if it had been read from the card. It writes either a type 109
' complementary-data block, or a type 107 mutual block paired with a type 108 rights-period block.
' chargecontratcompxml fills cc from the XML fields, and when recherche_OC succeeds it refines cc
' from the matching mutuelles4 row and sets the CMU choice flags. It also stores cc.modegestion,
' which forcecontratcompxml tests, and Option Compare Text makes every string equality here
' case-insensitive, so "ro" matches "RO".
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.IO.Directory
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Math
Partial Module trfsexml

    ''' <summary>
    ''' Picks the card representation from cc.modegestion and the contract length. Mode 2, or a
    ''' contract longer than eight characters, goes to donneescomp; anything else goes to the
    ''' mutuelle/perdmut pair. The two paths exclude each other, so each one clears the other's
    ''' arrays first. dateavoir is used only by the period search in the second path.
    ''' </summary>
    Public Sub forcecontratcompxml(ByVal indicebenef As Short, ByVal nocontrat As String, ByVal dateavoir As Date)
        Dim datestring As String
        Dim perddebdroits As Date
        Dim perdfindroits As Date
        Dim datemutrect As Date
        Dim modegestion As Integer
        Dim datefseretour As Date
        Dim j As Integer
        Dim widentct As Integer
        Dim l As Integer
        Dim inddroits As Short
        Dim lkm As Integer
        Dim ListeBenef() As String
        If Strfse.facfse.ident.cc.modegestion = 2 Or Len(facxml.ident.contratcomp) > 8 Then
            If VITALE_TYPE_LECTURE = 1 Then
                '.mettre ici le renseignement des infos c2c pour reconnaitre le contrat comp dans le rang2
                'standard rouen
            End If
            ' Drops any mutual blocks so the beneficiary carries only the complementary-data form.
            ' The counters go to zero and the arrays shrink to slot 0, which stays unused because
            ' data lives at index 1 and above.
            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Or VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                VITALE.cbenef(indicebenef).nbpermutuelle = 0
                ReDim VITALE.cbenef(indicebenef).mutuelle(0)
                ReDim VITALE.cbenef(indicebenef).perdmut(0)
                VITALE.cbenef(indicebenef).nbmutuelle = 0
            End If
            inddroits = inddroitscomp140(indicebenef, VITALE.benef(indicebenef).Fields(VITALE_COMPL_OUVERTURE_DROITS), ssvfse.date_de_reference_AMC)

            ' inddroits selects the existing block to overwrite. When it is 0 but blocks exist,
            ' block 1 is reused; for example nbdonneescomp = 2 and inddroits = 0 gives l = 1.
            l = inddroits
            If l = 0 And VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then l = 1
            ' With no block yet, this appends block 1 with 12 fields (indexes 0 to 11) and type
            ' 109, and points l at it, so the assignments below have a target.
            If VITALE.cbenef(indicebenef).nbdonneescomp = 0 Then
                VITALE.cbenef(indicebenef).nbdonneescomp = VITALE.cbenef(indicebenef).nbdonneescomp + 1
                ReDim Preserve VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp)
                ReDim Preserve VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp).Fields(11)
                VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp).FieldsCount = 12
                l = VITALE.cbenef(indicebenef).nbdonneescomp
                VITALE.cbenef(indicebenef).donneescomp(l).Type = 109
            Else
            End If
            ' The validity dates are formatted with a yyyymmdd pattern. The period search in the
            ' other path expects year, month and day in characters 1 to 8 of such fields.
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_DEBUTVALID) = VB6.Format(facxml.ident.debvalidcomp, "yyyymmdd0000")
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_FINVALID) = VB6.Format(facxml.ident.finvalidcomp, "yyyymmdd0000")
            ' Only the contract id is right-trimmed. The adherent, routing and domain are
            ' upper-cased as given.
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_COMPB2) = UCase(RTrim(facxml.ident.contratcomp))
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_ADHERENT) = UCase(facxml.ident.adhcomp)
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_ROUTAGE) = UCase(facxml.ident.routagecomp)
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_DOMAINE) = UCase(facxml.ident.domainecomp)
            ' An empty treatment indicator is replaced by "00" inside facxml itself, so the
            ' default also reaches later code that reads facxml.ident.traitementcomp, such as
            ' chargecontratcompxml.
            If facxml.ident.traitementcomp = "" Then facxml.ident.traitementcomp = "00"
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_INDICTRT) = VB6.Format(facxml.ident.traitementcomp, "00")
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_IDENTHOTE) = facxml.ident.hotecomp
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_AIGUILLAGESTS) = facxml.ident.codests
            ' The STS service type, the STS services and the EDI contract are always blanked in
            ' this path.
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_TYPSERVSTS) = ""
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_SERVICESSTS) = ""
            VITALE.cbenef(indicebenef).donneescomp(l).Fields(VITALE_COMPL_COMPEDI) = ""
        Else
            ' Else path: removes any complementary-data blocks so that only the mutual form
            ' remains.
            If VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then
                VITALE.cbenef(indicebenef).nbdonneescomp = 0
                ReDim VITALE.cbenef(indicebenef).donneescomp(0)
            End If
            'ajout extraction des pertinences et verification automatique de la validité de la donnée. et sélection de l'identifiant
            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 And VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                ' When periods and mutual blocks both exist, the card data is kept. Only the
                ' contract id of the mutual block whose period covers dateavoir is replaced.
                ' perdmut(lkm) and mutuelle(lkm) are treated as a pair sharing one index.
                For lkm = 1 To VITALE.cbenef(indicebenef).nbpermutuelle
                    Dim Datecompl As String
                    ' Rebuilds the stored yyyymmdd prefix as dd/mm/yyyy, so 20240315 gives
                    ' 15/03/2024, which IsDate and CDate then parse with the current culture.
                    Datecompl = Mid(VITALE.cbenef(indicebenef).perdmut(lkm).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) + "/" + Mid(VITALE.cbenef(indicebenef).perdmut(lkm).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) + "/" + Mid(VITALE.cbenef(indicebenef).perdmut(lkm).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                    ' A start or end that does not parse ends the whole procedure, so later
                    ' periods are never examined and no mutual block is renamed.
                    If Not IsDate(Datecompl) Then Exit Sub
                    Dim datdeb As Date
                    datdeb = CDate(Datecompl)
                    Datecompl = Mid(VITALE.cbenef(indicebenef).perdmut(lkm).Fields(VITALE_MUT_FINDROITS), 7, 2) + "/" + Mid(VITALE.cbenef(indicebenef).perdmut(lkm).Fields(VITALE_MUT_FINDROITS), 5, 2) + "/" + Mid(VITALE.cbenef(indicebenef).perdmut(lkm).Fields(VITALE_MUT_FINDROITS), 1, 4)
                    If Not IsDate(Datecompl) Then Exit Sub
                    Dim datfin As Date
                    datfin = CDate(Datecompl)
                    ' Both bounds are inclusive: datdeb <= dateavoir <= datfin. For the period
                    ' 01/01/2024 to 31/12/2024 and dateavoir 31/12/2024, the differences are -365
                    ' and 0, so it matches. If no period matches, the loop ends with nothing
                    ' changed.
                    If DateDiff(DateInterval.Day, dateavoir, datdeb) <= 0 And DateDiff(DateInterval.Day, dateavoir, datfin) >= 0 Then
                        ' The XML contract id is stored here as it is, unlike the zero-padded form
                        ' used when a block is created below.
                        VITALE.cbenef(indicebenef).mutuelle(lkm).Fields(VITALE_MUT_IDENT) = facxml.ident.contratcomp
                        Exit Sub
                    End If
                Next lkm
            Else
                ' When either array is empty, both are rebuilt from scratch, ending with exactly
                ' one mutual block and one period, each at index 1.
                If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then
                    VITALE.cbenef(indicebenef).nbpermutuelle = 0
                    ReDim VITALE.cbenef(indicebenef).perdmut(0)
                End If
                If VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                    VITALE.cbenef(indicebenef).nbmutuelle = 0
                    ReDim VITALE.cbenef(indicebenef).mutuelle(0)
                End If
                VITALE.cbenef(indicebenef).nbmutuelle = VITALE.cbenef(indicebenef).nbmutuelle + 1
                'en général il ne peut y avoir qu'une mutuelle renvoyée
                'si on utilise un produit n9, il n'y a aucune donnée dans vitalecaisse
                ReDim Preserve VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle)
                ' The block is taken from InterfaceSSV.SSVBuffer2Bloc(tbv) and then resized to six
                ' fields (0 to 5) with Preserve, before its type and fields are set.
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                ReDim Preserve VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(5)
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).FieldsCount = 6

                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Type = 107
                ' The contract id is upper-cased and passed through the "00000000" format, and the
                ' guarantees field gets a fixed string of eight letters O.
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_IDENT) = VB6.Format(UCase(facxml.ident.contratcomp), "00000000")
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_INDICTRT) = VB6.Format(facxml.ident.traitementcomp, "00")
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_TYPSERVSTS) = ""
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS) = ""
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_AIGUILLAGESTS) = facxml.ident.codests
                ' The matching rights period is built the same way with two fields, start and end,
                ' taken from the XML validity dates. This is the pairing the covered-period search
                ' above relies on.
                VITALE.cbenef(indicebenef).nbpermutuelle = VITALE.cbenef(indicebenef).nbpermutuelle + 1
                ReDim Preserve VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle)
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                ReDim Preserve VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Fields(1)
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).FieldsCount = 2
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Type = 108
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS) = VB6.Format(facxml.ident.debvalidcomp, "yyyymmdd0000")
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Fields(VITALE_MUT_FINDROITS) = VB6.Format(facxml.ident.finvalidcomp, "yyyymmdd0000")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds cc in three passes. First it copies the XML complementary fields straight across and
    ''' blanks everything else. When recherche_OC succeeds with a positive widentct, it then applies
    ''' refinements from the database row, and finally sets the CMU flags and the last indicator and
    ''' convention values. rstemutuelle stays Nothing unless the lookup succeeds.
    ''' </summary>
    Public Sub chargecontratcompxml()
        Dim datemutrect As Date
        Dim perddebdroits As Date
        Dim perdfindroits As Date
        Dim datestring As String = ""
        Dim modegestion As Short
        Dim datefseretour As Date
        Dim lkm As Integer
        Dim ListeBenef() As String
        Dim choix As String = ""
        Dim typecmu As String = ""
        Dim rstemutuelle As DAO.Recordset = Nothing
        Strfse.facfse.ident.cc.aiguillage = facxml.ident.codests
        Strfse.facfse.ident.cc.contrat = facxml.ident.contratcomp
        Strfse.facfse.ident.cc.contratEDI = ""
        Strfse.facfse.ident.cc.criteresecondaire = ""
        Strfse.facfse.ident.cc.desactivationSTS = False
        Strfse.facfse.ident.cc.domaine = facxml.ident.domainecomp
        Strfse.facfse.ident.cc.hote = ""
        Strfse.facfse.ident.cc.identifiantassureAMC = ""
        Strfse.facfse.ident.cc.indictrt = facxml.ident.traitementcomp
        Strfse.facfse.ident.cc.noadherent = facxml.ident.adhcomp
        ' entdefcomp maps to "D" and otherwise to a single space. referencejustif is set to
        ' sixteen spaces rather than left empty.
        If facxml.ident.entdefcomp Then Strfse.facfse.ident.cc.nonaccordAMO = "D" Else Strfse.facfse.ident.cc.nonaccordAMO = " "
        Strfse.facfse.ident.cc.normeretour = ""
        Strfse.facfse.ident.cc.operateurreglement = ""
        Strfse.facfse.ident.cc.piecejustif = ""
        Strfse.facfse.ident.cc.referencejustif = Space(16)
        Strfse.facfse.ident.cc.Routage = facxml.ident.routagecomp
        Strfse.facfse.ident.cc.service = ""
        Strfse.facfse.ident.cc.typecontrat = ""
        Strfse.facfse.ident.cc.typeservice = ""
        ' widentct is reset before the lookup, so a value left over from an earlier call cannot
        ' select a mutuelles4 row. The refinement block runs only when widentct is positive after
        ' the call.
        widentct = 0
        ' recherche_OC receives the XML contract, the insured's regime, fund and centre, and the
        ' XML routing. The code after it reads the widentct and modegestion variables passed in.
        If Not recherche_OC(benec, _
                        datemutrect, _
                        RTrim(facxml.ident.contratcomp), _
                        VITALE.assure.Fields(VITALE_CODE_REGIME), _
                        VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), _
                        VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), _
                        facxml.ident.routagecomp, _
                        datestring, _
                        typecmu, _
                        choix, _
                        widentct, _
                        modegestion) Then
            'normalement le recherche oc vérifie déjà que le contrat qu'il cherche a étér retourne par le fse
        Else
            'etape 1 charger le bon contrat complementaire existant dans la table mutuelles.dns_oc
            '        attention, cette table n'est initialisee qu'a partir de la lecture d'une carte vitale

            'la table des mutuelle est charger avec le contrat avec tous sesdans la procédure d'initialisation des mutuelles à partir du crypté
            'revoir pourquoi la cmu n'est pas chargée mais sera toujours envoyée directement.... a voir si besoin de cette restriction 
            sqlstr = "select * from mutuelles4 where numero=" + Trim(Str(widentct)) + ""
            ' The row is found by numero equal to widentct. For 42 the query is "select * from
            ' mutuelles4 where numero=42", because Trim removes the leading space that Str adds to
            ' positive numbers. The snapshot is read-only.
            rstemutuelle = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If rstemutuelle.EOF And rstemutuelle.BOF Then
            End If
        End If

        '5 ajout d'informations pour limiter les traiteindictrt
        If widentct > 0 Then

            ' EOF and BOF are both true only for an empty result, so this guards every field read.
            If Not (rstemutuelle.EOF And rstemutuelle.BOF) Then
                ' videsinull and zerosinull turn database nulls into usable values, and
                ' typecontrat is formatted to two digits, so 3 gives "03". A convention of two
                ' spaces under RO routing becomes "RO".
                Strfse.facfse.ident.cc.typeconvention = videsinull(rstemutuelle.Fields("typeconvention"))
                Strfse.facfse.ident.cc.typecontrat = VB6.Format(zerosinull(rstemutuelle.Fields("typecontrat")), "00")
                If Strfse.facfse.ident.cc.typeconvention = "  " Then
                    If Strfse.facfse.ident.cc.Routage = "RO" Then
                        Strfse.facfse.ident.cc.typeconvention = "RO"
                    End If
                End If
            End If
            '15 19
            If (rstemutuelle.EOF And rstemutuelle.BOF) Then
            Else
                ' The paper-attestation flag is tested first, so "0" gives "00" whatever
                ' typeaccord holds. Otherwise H gives "12", T gives "22" and anything else gives
                ' "32". RO routing skips this choice.
                If Strfse.facfse.ident.cc.Routage <> "RO" Then
                    If videsinull(rstemutuelle.Fields("attestationpapier")) = "0" Then
                        Strfse.facfse.ident.cc.indictrt = "00"
                    ElseIf videsinull(rstemutuelle.Fields("typeaccord")) = "H" Then
                        Strfse.facfse.ident.cc.indictrt = "12"
                    ElseIf videsinull(rstemutuelle.Fields("typeaccord")) = "T" Then
                        Strfse.facfse.ident.cc.indictrt = "22"
                    Else
                        Strfse.facfse.ident.cc.indictrt = "32"
                    End If
                End If
                ' A non-empty STS routing from the database replaces the XML code. The database
                ' routing, upper-cased, is used only when the XML routing is empty.
                If videsinull(rstemutuelle.Fields("aiguillageSTS")) <> "" Then Strfse.facfse.ident.cc.aiguillage = videsinull(rstemutuelle.Fields("aiguillageSTS"))
                If videsinull(rstemutuelle.Fields("Routage")) <> "" Then
                    If Strfse.facfse.ident.cc.Routage = "" Then Strfse.facfse.ident.cc.Routage = UCase(rstemutuelle.Fields("Routage").Value)
                End If
                'note 20 09 2012 pour que les attestation papier soit en télétransmission 
                If facxml.ident.attestationcomp Then
                    ' hote is computed before domaine because traitedomaine receives the new hote.
                    ' The last argument is 1 when the XML invoice carries an attestation, and 0
                    ' otherwise.
                    Strfse.facfse.ident.cc.hote = traitehote(rstemutuelle, Strfse.facfse.ident.cc.Routage, Strfse.facfse.ident.cc.hote, Strfse.facfse.ident.cc.domaine, 1)
                    Strfse.facfse.ident.cc.domaine = traitedomaine(rstemutuelle, Strfse.facfse.ident.cc.Routage, Strfse.facfse.ident.cc.hote, Strfse.facfse.ident.cc.domaine, 1)
                Else

                    Strfse.facfse.ident.cc.hote = traitehote(rstemutuelle, Strfse.facfse.ident.cc.Routage, Strfse.facfse.ident.cc.hote, Strfse.facfse.ident.cc.domaine, 0)
                    Strfse.facfse.ident.cc.domaine = traitedomaine(rstemutuelle, Strfse.facfse.ident.cc.Routage, Strfse.facfse.ident.cc.hote, Strfse.facfse.ident.cc.domaine, 0)
                End If
                ' The modegestion from recherche_OC is stored here, before traiteindictrt reads it
                ' below. It is also the value forcecontratcompxml tests for mode 2.
                Strfse.facfse.ident.cc.modegestion = modegestion

            End If
            'derniere verif
            If widentct > 0 Then
                ' With a CMU attestation, the contract id sets exactly one flag: 99999997 for the
                ' fund, 88888888 for the referenced organisation, and anything else for the other
                ' case. This code only sets these flags and never clears them.
                If facxml.ident.attcmu Then
                    If facxml.ident.contratcomp = "99999997" Then
                        choixcmucaisse = True
                    ElseIf facxml.ident.contratcomp = "88888888" Then
                        choixcmureferencee = True
                        ' In the referenced case the XML contract becomes seven spaces followed by
                        ' R, and direct sending is flagged. cc.contrat keeps the earlier value,
                        ' because it was copied at the start.
                        facxml.ident.contratcomp = "       R"
                        cmuenvoidirect = True
                    Else
                        choixcmuautre = True
                    End If
                Else
                End If
                If Not (rstemutuelle.EOF And rstemutuelle.BOF) Then
                ' The treatment indicator is finally computed by traiteindictrt from the stored
                ' modegestion, the XML indicator and the raw attestationpapier and typeaccord
                ' fields.
                Strfse.facfse.ident.cc.indictrt = traiteindictrt(Strfse.facfse.ident.cc.modegestion, _
                                                               False, _
                                                               benec, _
                                                               -1, _
                                                               facxml.ident.traitementcomp, _
                                                               rstemutuelle.Fields("attestationpapier"), _
                                                               rstemutuelle.Fields("typeaccord"))
                ' criteresecondaire comes only from the database row. Without a row it stays
                ' empty, as blanked at the start.
                Strfse.facfse.ident.cc.criteresecondaire = videsinull(rstemutuelle.Fields("criteresecondaire"))
                ' The convention is read again from the database here, and the RO rule is applied again.
                Strfse.facfse.ident.cc.typeconvention = videsinull(rstemutuelle.Fields("typeconvention"))
                If Strfse.facfse.ident.cc.typeconvention = "  " And Strfse.facfse.ident.cc.Routage = "RO" Then Strfse.facfse.ident.cc.typeconvention = "RO"
                End If
            End If

        End If
        ' The recordset is closed only when the lookup opened one. When recherche_OC fails,
        ' rstemutuelle is still Nothing.
        If rstemutuelle IsNot Nothing Then rstemutuelle.Close()

    End Sub

End Module
