' Builds records of type 1310, 1321 and 1322 in the shared fsessv list. Each function appends one
' entry through ajouteindfsessv, sizes its Fields array to match FieldsCount, and fills the fields
' as fixed-width text from the shared facfse.ident, VITALE and vbcartevitale state. mef_1310 may
' overwrite the regime, caisse and centre of VITALE.assure with the accident-de-travail values,
' call donfds.chorgadest, read the record, and then put the card values back. mef_1321 writes a
' default back into facfse.ident.cc.typecontrat and reads the transfertversoct option from the
' tcecini INI file. Each function leaves indfsessv pointing at the record it added.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Module ssvfse

    Public Function mef_1310()
        ' In VB.NET all three are String; they hold the card's original regime, caisse and centre
        ' so the values can be written back once the record is filled.
        Dim t1, t2, t3 As String
        Dim restoreFsv As Boolean
        t1 = "" : t2 = "" : t3 = ""
        ' Every later write goes through fsessv(indfsessv), so the new index must be taken before
        ' anything else.
        indfsessv = ajouteindfsessv(indfsessv)
        ' An upper bound of 4 gives five slots, matching FieldsCount.
        ReDim fsessv(indfsessv).Fields(4)
        fsessv(indfsessv).FieldsCount = 5
        fsessv(indfsessv).Type = 1310
        ' For SMG FSEs the five fields are constants and the card is never read, but the return
        ' still follows benec: -1 when it is 0, otherwise 1.
        If facfse.ident.en_SMG And facfse.ident.SMGfse = "O" Then
            fsessv(indfsessv).Fields(0) = "08"    'regime
            fsessv(indfsessv).Fields(1) = "835"    'caisse
            fsessv(indfsessv).Fields(2) = "0300"    'centre
            fsessv(indfsessv).Fields(3) = "835"    'organisme destinataire
            fsessv(indfsessv).Fields(4) = "000"    'centre informatique
            If benec = 0 Then
                mef_1310 = -1
                Exit Function
            Else
                mef_1310 = CShort(1)
                Exit Function
            End If
        End If
        'TMP-ACCIDENT_DE_TRAVAIL-TMP
        If facfse.ident.en_accident_de_travail And facfse.ident.fsevalid <> "O" And Not facfse.ident.fseTLA Then
            ' Both sides are formatted to the same width, so "1" and "01" compare equal. Only a
            ' real difference swaps in the accident values and calls chorgadest before orgadest
            ' and centreinfo are read below.
            If VB6.Format(facfse.ident.regime_accident_de_travail, "00") <> VB6.Format(VITALE.assure.Fields(VITALE_CODE_REGIME), "00") Or VB6.Format(facfse.ident.caisse_accident_de_travail, "000") <> VB6.Format(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), "000") Or VB6.Format(facfse.ident.centre_accident_de_travail, "0000") <> VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "0000") Then
                restoreFsv = True
                t1 = VITALE.assure.Fields(VITALE_CODE_REGIME)
                t2 = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
                t3 = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
                VITALE.assure.Fields(VITALE_CODE_REGIME) = VB6.Format(facfse.ident.regime_accident_de_travail, "00")
                VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = VB6.Format(facfse.ident.caisse_accident_de_travail, "000")
                VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = VB6.Format(facfse.ident.centre_accident_de_travail, "0000")
                Call donfds.chorgadest(facfse.ident.en_SMG)
            End If
        End If
        '------------------------------
        'TMP-FSE_TIERS_PAYANT_PRIORITAIRE-
        If facfse.ident.en_accident_de_travail And Not facfse.ident.fseTLA Then

            ' This block runs even when fsevalid is "O". If the block above already swapped the
            ' values, both sides now compare equal and this block is skipped, so t1 to t3 keep the
            ' card values rather than the substituted ones.
            If VB6.Format(facfse.ident.regime_accident_de_travail, "00") <> VB6.Format(VITALE.assure.Fields(VITALE_CODE_REGIME), "00") Or VB6.Format(facfse.ident.caisse_accident_de_travail, "000") <> VB6.Format(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), "000") Or VB6.Format(facfse.ident.centre_accident_de_travail, "0000") <> VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "0000") Then
                restoreFsv = True
                t1 = VITALE.assure.Fields(VITALE_CODE_REGIME)
                t2 = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
                t3 = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
                VITALE.assure.Fields(VITALE_CODE_REGIME) = VB6.Format(facfse.ident.regime_accident_de_travail, "00")
                VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = VB6.Format(facfse.ident.caisse_accident_de_travail, "000")
                VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = VB6.Format(facfse.ident.centre_accident_de_travail, "0000")
                ' chorgadest is skipped when the substituted regime is "00" or empty, or the
                ' caisse is "000" or empty. The substitution itself stays in place and is still
                ' restored at the end.
                If VITALE.assure.Fields(VITALE_CODE_REGIME) = "00" Or VITALE.assure.Fields(VITALE_CODE_REGIME) = "" Then
                ElseIf VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "000" Or VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "" Then
                Else
                    Call donfds.chorgadest(facfse.ident.en_SMG)
                End If
            End If
        End If
        '------------------------------
        fsessv(indfsessv).Fields(0) = VB6.Format(VITALE.assure.Fields(VITALE_CODE_REGIME), "00")
        fsessv(indfsessv).Fields(1) = VB6.Format(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), "000")
        ' The centre is always four characters. Above 999 it is zero-padded to four; otherwise
        ' regime 03 pads to three and appends 0, and other regimes prefix 0. For centre 45 that
        ' gives "0450" under regime 03 and "0045" otherwise. A non-numeric centre gives "0000".
        If IsNumeric(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) Then
            If Val(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) > 999 Then
                fsessv(indfsessv).Fields(2) = VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "0000")
            Else
                If VB6.Format(VITALE.assure.Fields(VITALE_CODE_REGIME), "00") = "03" Then
                    fsessv(indfsessv).Fields(2) = VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "000") & "0"
                Else
                    fsessv(indfsessv).Fields(2) = "0" & VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "000")
                End If
            End If
        Else
            fsessv(indfsessv).Fields(2) = "0000"
        End If
        fsessv(indfsessv).Fields(3) = VITALE.orgadest
        fsessv(indfsessv).Fields(4) = VITALE.centreinfo
        ' Only a swapped record restores the values, so VITALE.assure is left as it was found for
        ' code that runs afterwards.
        If restoreFsv Then
            VITALE.assure.Fields(VITALE_CODE_REGIME) = t1
            VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = t2
            VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = t3
        End If
        If benec = 0 Then
            mef_1310 = -1
        Else
            mef_1310 = CShort(1)
        End If
    End Function

    ''' <summary>
    ''' Every path returns 1.
    ''' </summary>
    Public Function mef_1321() As Short
        mef_1321 = 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(12)
        fsessv(indfsessv).FieldsCount = 13
        fsessv(indfsessv).Type = 1321
        '------------------------------
        If facfse.ident.topcmu Then
            If IsNumeric(facfse.ident.cc.typecontrat) Then
                If facfse.ident.cc.typecontrat = 0 Then
                    facfse.ident.cc.typecontrat = 89
                End If
            Else
                If Trim(facfse.ident.cc.typecontrat) = "" Then
                    facfse.ident.cc.typecontrat = 89
                End If
            End If
        End If
        '------------------------------
        fsessv(indfsessv).Fields(0) = VB6.Format(facfse.ident.cc.typecontrat, "00")

        ' Keeps field 0 at two characters if formatting yields a blank.
        If Trim(fsessv(indfsessv).Fields(0)) = "" Then fsessv(indfsessv).Fields(0) = "00"
        '------------------------------

        '-----------------------------------------------------------------
        '-Cette partie permet d'optimiser la L/VCAM en envoyant un blanc-
        '-dans le champ meme si la carte vitale est lisible             -
        '-----------------------------------------------------------------
        fsessv(indfsessv).Fields(2) = Left(UCase(facfse.ident.cc.noadherent) & Space(8), 8)
        'MODIF DU 07/04/2000
        If facfse.ident.STSidentModule = "4" Then
            ' Module "4" cuts the reference to its first 16 characters; other modules copy it
            ' whole.
            fsessv(indfsessv).Fields(3) = Left(facfse.ident.cc.referencejustif, 16)
        Else
            fsessv(indfsessv).Fields(3) = facfse.ident.cc.referencejustif
        End If
        ' With avecAdrMutuelle, the stored piece is replaced in facfse itself before being copied.
        If facfse.ident.avecAdrMutuelle Then facfse.ident.cc.piecejustif = ADR_infosComplementaires.PieceJustificative
        ' Field 4 is a concatenation: piece, nonaccordAMO, T or H, then 6 or 1. For example, piece
        ' "A", nonaccord "0", tpcomp "O" and no enrichment give "A0T1".
        fsessv(indfsessv).Fields(4) = facfse.ident.cc.piecejustif
        fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & facfse.ident.cc.nonaccordAMO
        '------------------------------
        If facfse.ident.tpcomp = "O" Then
            fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & "T"
        Else
            fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & "H"
        End If
        ' "6" is appended for an enriched FSE without tpAmo_b, or for en_dreSsFse. Every other
        ' case appends "1", whatever avec_DRE holds.
        If (fseEnrichie And Not facfse.ident.tpAmo_b) Or facfse.ident.en_dreSsFse Then
            fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & "6"
        Else
            If facfse.ident.avec_DRE Then
                fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & "1"
            Else
                fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & "1"
            End If
        End If
        'FIN MODIF DU 07/04/2000
        '------------------------------
        fsessv(indfsessv).Fields(1) = UCase(vbcartevitale.nocontratcomp(benec, date_de_reference_AMC, facfse.ident.en_AME))
        'Modif mis le 16/02/2011
        If (facfse.ident.topcmu And facfse.ident.cc.modegestion <> 2) Or (facfse.ident.cc.modegestion <> 2 And facfse.ident.patientmedecinreferent) Or facfse.ident.tpcoordonne Then
            ' Nine spaces then M replace the card contract number for CMU or a referent patient
            ' outside modegestion 2, or for tpcoordonne.
            fsessv(indfsessv).Fields(1) = "         M"
        End If
        If vbcartevitale.nocontratcomp(benec, date_de_reference_AMC, facfse.ident.en_AME) = NO_CONTRAT_AME And Not facfse.ident.en_AME And facfse.ident.cc.modegestion = 1 Then
        End If

        ' Overrides field 0 for CMU unless choixcmusortant is set. With modegestion 2 the value
        ' depends on enrichment and the INI option; otherwise 89 replaces every type except 92, 93
        ' and 94.
        If facfse.ident.topcmu And Not Mutuelles.choixcmusortant Then
            If facfse.ident.cc.modegestion = 2 Then
                ' The option reads as 0 when the key is absent, because 0 is the default passed.
                If fseEnrichie = False And GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 0 Then
                    fsessv(indfsessv).Fields(0) = "89"
                Else
                    fsessv(indfsessv).Fields(0) = "99"

                End If
            ElseIf facfse.ident.cc.typecontrat <> "92" And facfse.ident.cc.typecontrat <> "93" And facfse.ident.cc.typecontrat <> "94" Then
                fsessv(indfsessv).Fields(0) = "89"
            End If
        End If
        ' This runs after the CMU block, so for modegestion 2 an enriched FSE or option value 1
        ' always ends with 99. Other nonzero option values give 99 only through the CMU branch.
        If (fseEnrichie Or GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1) And facfse.ident.cc.modegestion = 2 Then
            fsessv(indfsessv).Fields(0) = "99"
        End If
        'NOUVELLE VERSION DU 19/11/2008
        If VITALE_TYPE_LECTURE = 2 Or VITALE_TYPE_LECTURE = 1 Then
            fsessv(indfsessv).Fields(5) = Trim(facfse.ident.cc.contratEDI)
            fsessv(indfsessv).Fields(6) = "99"
            ' Routing fields 7, 8 and 10 are blanked for modegestion 1, for a referent patient
            ' outside modegestion 2, and for tpcoordonne.
            If facfse.ident.cc.modegestion = 1 Or (facfse.ident.patientmedecinreferent And facfse.ident.cc.modegestion <> 2) Or facfse.ident.tpcoordonne Then
                fsessv(indfsessv).Fields(7) = ""
                fsessv(indfsessv).Fields(8) = ""
                fsessv(indfsessv).Fields(10) = ""
            Else
                fsessv(indfsessv).Fields(7) = facfse.ident.cc.Routage
                fsessv(indfsessv).Fields(8) = Trim(facfse.ident.cc.domaine)
                fsessv(indfsessv).Fields(10) = facfse.ident.cc.hote
            End If
            ' tpcoordonne forces field 9 to 62. Further down it also blanks fields 2 and 11,
            ' overriding what was set earlier.
            If facfse.ident.tpcoordonne Then
                fsessv(indfsessv).Fields(9) = "62"
            Else
                fsessv(indfsessv).Fields(9) = Trim(facfse.ident.cc.indictrt)
            End If

            ' An identifier that is blank or starts with a NUL character is treated as absent.
            If Trim(facfse.ident.cc.identifiantassureAMC) = "" Or Left(facfse.ident.cc.identifiantassureAMC, 1) = Chr(0) Then
                fsessv(indfsessv).Fields(11) = ""
            Else
                fsessv(indfsessv).Fields(11) = facfse.ident.cc.identifiantassureAMC
            End If
            If facfse.ident.tpcoordonne Then
                fsessv(indfsessv).Fields(2) = ""
                fsessv(indfsessv).Fields(11) = ""
            End If
            fsessv(indfsessv).Fields(12) = ""
        Else
            'B1/A2 par defaut
            If vitale_presente Then
                ' With a card present, the adherent number comes from numeroadherentmutuelle, and
                ' fields 3 and 4 built above are cleared.
                fsessv(indfsessv).Fields(2) = Left(UCase(facfse.ident.numeroadherentmutuelle) & Space(8), 8)
                fsessv(indfsessv).Fields(3) = ""
                fsessv(indfsessv).Fields(4) = ""
                fsessv(indfsessv).Fields(5) = ""
                fsessv(indfsessv).Fields(6) = "99"
                fsessv(indfsessv).Fields(7) = facfse.ident.cc.Routage
                fsessv(indfsessv).Fields(8) = Trim(facfse.ident.cc.domaine)
                fsessv(indfsessv).Fields(9) = Trim(facfse.ident.cc.indictrt)
                fsessv(indfsessv).Fields(10) = facfse.ident.cc.hote
                If Trim(facfse.ident.cc.identifiantassureAMC) = "" Or Left(facfse.ident.cc.identifiantassureAMC, 1) = Chr(0) Then
                    fsessv(indfsessv).Fields(11) = ""
                Else
                    ' Right-justified and zero-padded to 15: "12345" becomes "000000000012345". A
                    ' longer value keeps its last 15 characters.
                    fsessv(indfsessv).Fields(11) = Right("000000000000000" & Trim(facfse.ident.cc.identifiantassureAMC), 15)
                End If
                fsessv(indfsessv).Fields(12) = ""
            Else
                ' Without a card, fields 2 to 4 keep the values built above.
                fsessv(indfsessv).Fields(5) = ""
                'B2/A3 par defaut
                fsessv(indfsessv).Fields(6) = "99"
                fsessv(indfsessv).Fields(7) = facfse.ident.cc.Routage
                fsessv(indfsessv).Fields(8) = Trim(facfse.ident.cc.domaine)
                fsessv(indfsessv).Fields(9) = Trim(facfse.ident.cc.indictrt)
                'on ecrit l'hote obligatoirement
                fsessv(indfsessv).Fields(10) = Trim(facfse.ident.cc.hote)
                If Trim(facfse.ident.cc.identifiantassureAMC) = "" Or Left(facfse.ident.cc.identifiantassureAMC, 1) = Chr(0) Then
                    fsessv(indfsessv).Fields(11) = ""
                Else
                    ' Left-justified and space-padded to 15. A longer value keeps its first 15
                    ' characters.
                    fsessv(indfsessv).Fields(11) = Left(Trim(facfse.ident.cc.identifiantassureAMC) & "               ", 15)
                End If
                fsessv(indfsessv).Fields(12) = ""
            End If
            mef_1321 = 1
        End If
    End Function

    Public Function mef_1322()
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(0)
        fsessv(indfsessv).FieldsCount = 1
        fsessv(indfsessv).Type = 1322

        ' Only the exact value "TOPR" gives R; any other value, including empty, gives M.
        If facfse.ident.top_m = "TOPR" Then
            fsessv(indfsessv).Fields(0) = "R"
        Else
            fsessv(indfsessv).Fields(0) = "M"
        End If
        mef_1322 = CShort(1)
    End Function
End Module
