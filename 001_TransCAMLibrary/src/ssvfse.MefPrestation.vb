' Builds fixed-layout records of type 1610, one per billed service line. Each call appends a
' 16-field entry of text values to the shared fsessv array and counts it in nbgroup1610. mef_1610
' reads the current line from module state: saisiefse(indfse1), its billed line
' facfse.prest(saisiefse(indfse1).prestfac(indfse2)), the service number noprest, and running
' totals for "Z" lines and the dental flat fee, so callers must set these before each call. It
' also writes back into that billed line (prixunitaire, denombrement) and clears wforfaitdentaire.
' mef_1610_SMG fills the same layout from explicit arguments, and both write amounts in hundredths
' as whole numbers.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Module ssvfse


    ''' <summary>
    ''' Returns 1 once the record is added. The modeCalculSTS flag only changes how the service code
    ''' in field 3 is written.
    ''' </summary>
    Public Function mef_1610(ByVal modeCalculSTS As Boolean) As Object


        'GROUPE 3 : par prestation

        indfsessv = ajouteindfsessv(indfsessv)
        ' The new record's index comes from ajouteindfsessv, and every write below targets that
        ' slot of fsessv.
        nbgroup1610 = nbgroup1610 + 1
        ' Indices 0 to 15 give the 16 slots declared in FieldsCount, so the two values must change
        ' together if a field is added.
        ReDim fsessv(indfsessv).Fields(15)
        fsessv(indfsessv).FieldsCount = 16
        fsessv(indfsessv).Type = 1610
        'numero de prestation
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        'date actes patient
        fsessv(indfsessv).Fields(1) = VB6.Format(saisiefse(indfse1).datesaisie, "yyyymmddhhnn")
        'lieu d'execution
        fsessv(indfsessv).Fields(2) = saisiefse(indfse1).lieuexec
        'code prestation
        If modeCalculSTS = True Then
            ' In STS calculation mode the trimmed service code goes through getActeAnonymise
            ' instead of being written as it is.
            fsessv(indfsessv).Fields(3) = getActeAnonymise(Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed))
        Else
            fsessv(indfsessv).Fields(3) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed)
        End If
        'complement de prestation
        fsessv(indfsessv).Fields(4) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).complementp)

        'mef des Z1 et Z2 : montant en base 100 eventuellement redresse par le forfait dentaire
        'le nombre de Z1 et Z2 est alors ramene en base 100 pour permettre un seul calcul par param_tis
        'si nombre de Z080 est superieur a 0 alors mef des Z0.8 : on presente directement le nombre de lettres cles Z0.8 (nombre de patients x3), metttant a jour la tarification mono prestation du param_tis

        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "Z" And wdenombrement <> 0 And (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 1 Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 2) Then
            ' First "Z" case is coefficient 1 or 2 with a nonzero wdenombrement. The line is
            ' written from the running totals: amount and coefficient in hundredths, the count
            ' from wdenombrement and quantity fixed at 01. For example, wmontZ1Z2 = 12.5 and
            ' wcoefz1z2 = 3 give "1250" and "300".
            fsessv(indfsessv).Fields(5) = VB6.Format(wmontZ1Z2 * 100, "######0") 'montant facture
            fsessv(indfsessv).Fields(7) = VB6.Format(wcoefz1z2 * 100, "####00") 'coefficient
            fsessv(indfsessv).Fields(9) = VB6.Format(wdenombrement, "00") 'denombrement
            fsessv(indfsessv).Fields(8) = "01" 'quantite
        ElseIf facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "Z" And wnombrez080 <> 0 And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 0.8 Then
            ' Second "Z" case is coefficient 0.8 with a nonzero wnombrez080. The amount comes from
            ' wmontZ080, the count is fixed at 01 and the quantity comes from wqteZ080.
            fsessv(indfsessv).Fields(5) = VB6.Format(wmontZ080 * 100, "######0") 'montant facture
            fsessv(indfsessv).Fields(7) = VB6.Format(arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient) * 100, "####00") 'coefficient
            fsessv(indfsessv).Fields(9) = "01" 'denombrement
            fsessv(indfsessv).Fields(8) = VB6.Format(wqteZ080, "00") 'quantite
        Else

            'montant facture : precedent + forfait dentaire
            'controle du forfait dentaire
            If wforfaitdentaire = 0 Then
                ' With no pending dental flat fee, the billed amount depends on the line. A line
                ' flagged rsmg uses SMGRMT. Otherwise montantpaye is used, less forfaitat when
                ' that is nonzero: 25.00 paid with forfaitat 5.00 gives "2000".
                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg Then
                    fsessv(indfsessv).Fields(5) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).SMGRMT * 100, "######0")
                Else
                    If forfaitat = 0 Then
                        fsessv(indfsessv).Fields(5) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye * 100, "######0")
                    Else
                        fsessv(indfsessv).Fields(5) = VB6.Format((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye - forfaitat) * 100, "######0")
                    End If
                End If
            Else
                ' With a pending dental flat fee, both the rsmg and ordinary branches add it to
                ' montantpaye. The rsmg branch shows a message box first.
                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg Then
                    MsgBox("pas de forfait dentaire en SMG ???")
                    fsessv(indfsessv).Fields(5) = VB6.Format((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye + wforfaitdentaire) * 100, "######0")
                Else
                    fsessv(indfsessv).Fields(5) = VB6.Format((facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye + wforfaitdentaire) * 100, "######0")
                End If
                ' Clearing the fee here means it is added only to the first line formatted after
                ' it was set.
                wforfaitdentaire = 0
            End If
            ' The coefficient is coefficient divided by diviseur, rounded by arrondi1, in
            ' hundredths: 30 over 10 gives "300". The "####00" mask keeps at least two digits.
            fsessv(indfsessv).Fields(7) = VB6.Format(arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).diviseur) * 100, "####00") 'coefficient
            'calcul du prix unitaire
            'denombrement
            If typps = "B" Or situcps(situec).Fields(13) = "37" Then
                facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = wdenombrement
            End If
            ' A unit price still at zero is derived as montantpaye divided by the rounded
            ' coefficient quotient, then by quantite, and stored on the billed line. For example,
            ' 60.00 paid with coefficient 2, diviseur 1 and quantity 3 gives 10.00. This needs a
            ' nonzero quotient and quantity.
            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = 0 Then
                facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye / arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).diviseur) / facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite
            End If
            ' A count still at its default value is stored as 1 before being written with two
            ' digits.
            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = Nothing Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement = 1
            fsessv(indfsessv).Fields(9) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).denombrement, "00") 'denombrement

            fsessv(indfsessv).Fields(8) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite, "00") 'quantite

        End If

        ' The expense qualifier is written in all three cases, after the branch above.
        fsessv(indfsessv).Fields(6) = Trim(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).qualifdep) 'qualificatif dépense

        'Prix unitaire de la prestation avant application de la regle de convention / degressivite
        'Indicateur prix unitaire
        'Permettre au LPS de déterminer si l’acte a fait l’objet d’une prise en charge conventionnelle ou non (vraie tarification, forfait, acte hors nomenclature, attribution automatiquement valorisée, attribution avec reference valorise en montantt ...) ;
        'la prise en charge conventionnelle ou non sera déterminée par la présence ou non de la tarification unitaire
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "HN" Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye
        ' These per-code unit price overrides run after the derivation above, so they win. HN
        ' takes the paid amount (rule just above). ATD, ATL, PA, the LPP nomenclature and TSA,
        ' TSM, TTE take baseremb, and TSF takes six times baseremb. Since the value is stored on
        ' the billed line, later readers of prixunitaire also see it.
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "ATD" Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "ATL" Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "PA" Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb

        If typenomenclature(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed) = "LPP" Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "TSF" Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb * 6
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "TSA" Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "TSM" Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "TTE" Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb
        'prix unitaire
        fsessv(indfsessv).Fields(10) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire * 100, "######0")
        'base remboursement
        fsessv(indfsessv).Fields(11) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).baseremb * 100, "######0")
        'taux de remboursement
        fsessv(indfsessv).Fields(12) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).tauxremb, "##0")
        'montant aubligatoire
        fsessv(indfsessv).Fields(13) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembamo * 100, "######0")
        ' The two "Z" cases replace the base and compulsory amounts written just above with values
        ' recomputed from the unit price. For example, unit price 2.50, quantity 1 and wcoefz1z2 4
        ' give a base of 10.00. At tauxremb 70 the compulsory part is 7.00, written "1000" and
        ' "700".
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "Z" And wdenombrement <> 0 And (facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 1 Or facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 2) Then
            Dim montant As Double
            Dim montantremb As Double
            montant = arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire * facfse.prest(saisiefse(indfse1).prestfac(indfse2)).quantite * wcoefz1z2)
            montantremb = arrondi1(arrondi1(montant) * facfse.prest(saisiefse(indfse1).prestfac(indfse2)).tauxremb / 100)
            fsessv(indfsessv).Fields(11) = VB6.Format(montant * 100, "######0")
            fsessv(indfsessv).Fields(13) = VB6.Format(montantremb * 100, "######0") 'montant aubligatoire

        ElseIf facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "Z" And wnombrez080 <> 0 And facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient = 0.8 Then
            Dim montant As Double
            Dim montantremb As Double
            ' The 0.8 case uses wqteZ080 as the quantity together with the line's own coefficient.
            montant = arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire * wqteZ080 * facfse.prest(saisiefse(indfse1).prestfac(indfse2)).coefficient)
            montantremb = arrondi1(arrondi1(montant) * facfse.prest(saisiefse(indfse1).prestfac(indfse2)).tauxremb / 100)
            fsessv(indfsessv).Fields(11) = VB6.Format(montant * 100, "######0")
            fsessv(indfsessv).Fields(13) = VB6.Format(montantremb * 100, "######0") 'montant aubligatoire
        End If
        'montant complementaire
        If utilisationSTS And Not (dernieremiseenforme) Then
            ' The complementary amount is written only when tpcomp is "O" or one of the two DRE
            ' flags is set; otherwise the field is empty. In STS use before the final formatting
            ' pass, the "#######" mask turns a zero amount into an empty field, unless
            ' rembcompforce asks for an explicit "0".
            If facfse.ident.tpcomp = "O" Or facfse.ident.avec_DRE = True Or facfse.ident.en_dreSsFse = True Then
                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcompforce = True Then
                    fsessv(indfsessv).Fields(14) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp * 100, "######0") 'montant complementaire
                Else
                    fsessv(indfsessv).Fields(14) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp * 100, "#######") 'montant complementaire
                End If
            Else
                fsessv(indfsessv).Fields(14) = ""
            End If
        Else
            ' Outside that STS pass, the "######0" mask always writes a zero amount as "0".
            If facfse.ident.tpcomp = "O" Or facfse.ident.avec_DRE = True Or facfse.ident.en_dreSsFse = True Then
                fsessv(indfsessv).Fields(14) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp * 100, "######0") 'montant complementaire
            Else
                fsessv(indfsessv).Fields(14) = "" 'montant complementaire
            End If
        End If

        If benec > 0 Then
            If facfse.ident.tpamo = "O" And (facfse.ident.en_CMU Or VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU Or VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU_BIS) Then
            End If
        End If
        ' This is the ticket moderateur amount. Its all-"#" mask leaves the field empty when the
        ' amount is zero, e.g. 0 gives "" and 3.15 gives "315".
        fsessv(indfsessv).Fields(15) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).mtm * 100, "#######")
        mef_1610 = 1S
    End Function


    ''' <summary>
    ''' Writes one 1610 record from the given date, place and billed line instead of the module's
    ''' current entry. It still uses noprest and the shared fsessv array. Coefficient, quantity and
    ''' count are fixed at "100", "01" and "01", and field 14 is always empty. The compulsory amount
    ''' in field 13 is written from baseremb, so it always matches field 11.
    ''' </summary>
    Public Function mef_1610_SMG(ByRef datesaisie As Object, ByRef lieuexec As Object, ByRef lignefacture As prestation_facturee) As Object

        ' The index and counter are advanced as in mef_1610, so both builders append to the same
        ' sequence of records.
        indfsessv = ajouteindfsessv(indfsessv)
        nbgroup1610 = nbgroup1610 + 1
        ReDim fsessv(indfsessv).Fields(15)
        fsessv(indfsessv).FieldsCount = 16
        fsessv(indfsessv).Type = 1610
        'numero de prestation
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        'date actes patient
        fsessv(indfsessv).Fields(1) = VB6.Format(datesaisie, "yyyymmddhhnn")
        'lieu d'execution
        fsessv(indfsessv).Fields(2) = lieuexec
        'code prestation
        fsessv(indfsessv).Fields(3) = Trim(lignefacture.presta_Renamed)
        'complement de prestation
        fsessv(indfsessv).Fields(4) = Trim(lignefacture.complementp)
        'montant facture
        fsessv(indfsessv).Fields(5) = VB6.Format(lignefacture.montantpaye * 100, "######0")
        'qualif depense
        If Trim(lignefacture.presta_Renamed) = "DAT" Then
            ' Only the DAT code gets an empty expense qualifier; the comparison uses the trimmed
            ' code, and every other code gets "L".
            fsessv(indfsessv).Fields(6) = ""
        Else
            fsessv(indfsessv).Fields(6) = "L"
        End If
        'coefficient
        fsessv(indfsessv).Fields(7) = "100"
        'quantite
        fsessv(indfsessv).Fields(8) = "01"
        'denombrement
        fsessv(indfsessv).Fields(9) = "01"
        'PU
        fsessv(indfsessv).Fields(10) = VB6.Format(lignefacture.prixunitaire * 100, "######0")
        'base remboursement
        fsessv(indfsessv).Fields(11) = VB6.Format(lignefacture.baseremb * 100, "######0")
        'taux de remboursement
        fsessv(indfsessv).Fields(12) = VB6.Format(lignefacture.tauxremb, "##0")
        'montant obligatoire
        fsessv(indfsessv).Fields(13) = VB6.Format(lignefacture.baseremb * 100, "######0")
        'montant complementaire
        fsessv(indfsessv).Fields(14) = ""
        'montant ticket moderateur
        fsessv(indfsessv).Fields(15) = VB6.Format(lignefacture.mtm * 100, "#######")
        mef_1610_SMG = 1S
    End Function

End Module
