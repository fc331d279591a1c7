' Classifies the act codes of an invoice line and adjusts reimbursement amounts on the care sheet.
' Two Select Case checks match act codes against fixed lists, and two lookups read the Type column
' of the prestations table through a parameterised DAO query on the shared bdd database, where "A"
' or blank marks a main act. The other routines work on the shared entry grid saisiefse, whose
' prestfac values index facfse.prest, with a zero index ending a line's acts. They compute the AMO
' base, force the PAV-reduced AMO amount, reset complementary amounts and pick a T2Bis value from
' prescont, and grid loops stop at slot 201.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Math
Partial Public Module ssvfse
    '****************************************************************************************************
    '* Fonction:        indicateurdeparcours
    '* Description:     Test si l'acte fait partie de la liste des actes obligatoirement adressés à un dispensateur avec code PS médecin traitant
    '* Entrée:          acte = Lettre-Clé de l'acte
    '****************************************************************************************************
    Public Function indicateurdeparcours(ByRef acte As Object) As Boolean
        ' The whole code must match exactly, so a code with spaces around it returns False, unlike
        ' the table lookups below, which trim.
        Select Case acte
            Case "HCS", "MTN", "MTO", "MTU", "MTD", "MTR", "MTH"
                indicateurdeparcours = True
            Case Else
                indicateurdeparcours = False
        End Select
    End Function
    '****************************************************************************************************
    '* Fonction:        majorationpermanence
    '* Description:     Test si l'acte fait partie de la liste des majorations de permanence
    '* Entrée:          acte = Lettre-Clé de l'acte
    '****************************************************************************************************
    Public Function majorationpermanence(ByRef acte As Object) As Boolean
        Select Case acte
            Case "CRD", "CRM", "CRN", "VRD", "VRM", "VRN"
                majorationpermanence = True
            Case Else
                majorationpermanence = False
        End Select
    End Function
    '****************************************************************************************************
    '* Fonction:        controle_actes_secondaires
    '* Description:     Vérifie si les actes secondaires sont bien autorisés sur la même ligne
    '****************************************************************************************************
    Public Function controle_actes_secondaires(ByRef noligne As Short) As Boolean
        Dim rs As DAO.Recordset
        Dim i As Integer

        controle_actes_secondaires = False
        ' The scan ends at the first zero index or empty act code. The result stays False until a
        ' main act is found.
        For i = 0 To 201
            If saisiefse(noligne).prestfac(i) = 0 Then
                Exit For
            ElseIf facfse.prest(saisiefse(noligne).prestfac(i)).presta_Renamed = "" Then
                Exit For
            Else
                Dim requete As String
                Dim qdf As DAO.QueryDef

                ' The code is passed as a query parameter, not pasted into the SQL text, so quotes
                ' in a code cannot break the statement.
                requete = "PARAMETERS pcode Text ( 255 ); select * from prestations where code=[pcode]"
                qdf = bdd.CreateQueryDef("", requete)
                qdf.Parameters("pcode").Value = VB.Trim(facfse.prest(saisiefse(noligne).prestfac(i)).presta_Renamed)
                rs = qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
                ' EOF and BOF together mean no row matched. An act missing from the table counts
                ' as a main act, but the scan goes on to the next act.
                If rs.EOF And rs.BOF Then
                    controle_actes_secondaires = True
                Else
                    ' The first act of type "A" or blank ends the scan with True.
                    If videsinull(rs.Fields("Type")) = "A" Or Trim(videsinull(rs.Fields("Type"))) = "" Then
                        controle_actes_secondaires = True
                        rs.Close()
                        rs = Nothing
                        Exit For
                    ElseIf i = 0 And (videsinull(rs.Fields("Type")) = "S" Or videsinull(rs.Fields("Type")) = "S") Then
                        rs.Close()
                        rs = Nothing
                        Exit For
                    End If
                End If
            End If
            rs.Close()
            rs = Nothing
        Next
    End Function
    ''' <summary>
    ''' True when the act is one that joins the main act of its line (a supplement, a complement or
    ''' a travel allowance: any type in the prestations table other than "A" or blank); an act
    ''' missing from the table gives parDefaut.
    ''' </summary>
    Public Function estActeSecondaireOuComplementaire(ByVal code As String, ByVal parDefaut As Boolean) As Boolean
        Dim qdf As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pcode Text ( 255 ); select * from prestations where code=[pcode]")
        qdf.Parameters("pcode").Value = VB.Trim(code)
        Dim rs As DAO.Recordset = qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF And rs.BOF Then
            estActeSecondaireOuComplementaire = parDefaut
        Else
            ' Only the blank test trims the Type value, so " A" counts as secondary here, just as
            ' it fails the untrimmed "A" test in controle_actes_secondaires.
            estActeSecondaireOuComplementaire = Trim(videsinull(rs.Fields("Type"))) <> "" And videsinull(rs.Fields("Type")) <> "A"
        End If
        rs.Close()
    End Function
    Public Function calculbaserembthAMO_NGAP(convention As Object, baseremb As Double, acte As String, datact As Object) As Double
        ' For any convention other than "0", the caller's baseremb is returned unchanged.
        If convention = "0" Then
            Dim lettreacte As String
            Dim valcod2 As Double
            ' Only the first two letters are tested, so "IFD" gives "IF" and a base of 0.
            lettreacte = VB.Left(acte, 2)
            Select Case lettreacte
                Case "ID", "IK", "IF"
                    calculbaserembthAMO_NGAP = 0
                Case Else
                    ' The parentheses around datact pass a copy, so traitB2 cannot change the
                    ' caller's variable even through a ByRef parameter. The value returned is
                    ' valcod2 as it stands after the call, which is 0 unless traitB2 sets it.
                    traitB2((datact), situcps(situec).Fields(13), "1", acte, situcps(situec).Fields(14), valcod2)
                    calculbaserembthAMO_NGAP = valcod2
            End Select
        Else
            calculbaserembthAMO_NGAP = baseremb
        End If
    End Function
    '****************************************************************************************************
    '* Procedure: genereforcagePAV
    '* Creation: 02/02/2009
    '* Description: permet de forcer les actes tarifés en PAV pratiqués chez un assuré en ALD hospitalier
    '****************************************************************************************************
    Public Sub genereforcagePAV(ind1 As Integer, ind2 As Integer, acteCCAM As Boolean) 'ind1 =ligne ,ind2 =rang
        Dim ind5 As Integer
        Dim resultat As New VB6.FixedLengthString(1)
        ' The forced amount is arrondi1(arrondi1(baseremb) * tauxremb / 100) - arrondi1(mtm) -
        ' montantPAV. For example, with base 120, rate 100, mtm 0 and montantPAV 24 (values
        ' arrondi1 leaves as they are), it is 120 - 0 - 24 = 96. With base 25 and rate 70 it is
        ' 17.50 - 24, which is below zero, so nothing is forced. NGAP acts also need codjustif 0,
        ' 1 or 3.
        If arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm) - montantPAV >= 0 AndAlso (acteCCAM Or (Not acteCCAM And (facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustif = 1 Or facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustif = 0 Or facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustif = 3))) Then
            ' The situation is padded to four digits and only its last digit is kept, so 12
            ' becomes "0012" and then "2". Situations ending in 5, 6 or 8 are not forced.
            resultat.Value = Right(VB6.Format(vbcartevitale.voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, saisiefse(ind1).datesaisie), "0000"), 1)
            If resultat.Value <> "5" And resultat.Value <> "6" And resultat.Value <> "8" Then
                If acteCCAM Then
                    ' Flag 4 is set only once, so the CCAM message appears only on the first pass
                    ' for this act.
                    If Not facfse.prest(saisiefse(ind1).prestfac(ind2)).donneeforcee(4) Then
                        facfse.prest(saisiefse(ind1).prestfac(ind2)).donneeforcee(4) = True
                        If niveaupav < 4 Then
                            MsgBox("PAV : Acte " & facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed & " forcage du montant remboursable par l'assurance maladie obligatoire à : " & vbCrLf & VB6.Format(arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm), "######0.00") & " moins " & VB6.Format(montantPAV, "######0.00") & " égale " & VB6.Format(arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm) - montantPAV, "######0.00"))
                        End If
                    End If
                Else
                    ' The loop looks for an existing forcing code "5". If none is found, ind5 ends
                    ' at nbforcageacteNGAP + 1. With no forcings at all, ind5 stays 1, which is
                    ' above 0, so a forcing is added.
                    For ind5 = 1 To facfse.prest(saisiefse(ind1).prestfac(ind2)).nbforcageacteNGAP
                        If facfse.prest(saisiefse(ind1).prestfac(ind2)).forcageacteNGAP(ind5) = "5" Then
                            Exit For
                        End If
                    Next
                    If ind5 > facfse.prest(saisiefse(ind1).prestfac(ind2)).nbforcageacteNGAP Then
                        rmp5forcageacteNGAP(saisiefse(ind1).prestfac(ind2))
                        ' Messages appear only when niveaupav is below 4. The forcing itself
                        ' happens either way.
                        If niveaupav < 4 Then
                            MsgBox("PAV : Acte " & facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed & " forcage du montant remboursable par l'assurance maladie obligatoire à : " & vbCrLf & VB6.Format(arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm), "######0.00") & " moins " & VB6.Format(montantPAV, "######0.00") & " égale " & VB6.Format(arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm) - montantPAV, "######0.00"))
                        End If
                    End If

                End If
                ' The amount is rewritten even when the flag or NGAP forcing already existed, so a
                ' repeated call brings rembamo back to the formula's value.
                If facfse.prest(saisiefse(ind1).prestfac(ind2)).rembamo <> arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm) - montantPAV Then
                    facfse.prest(saisiefse(ind1).prestfac(ind2)).rembamo = arrondi1(arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm) - montantPAV
                    ' Above a 100 rate, the AMO amount is capped at the amount paid.
                    If facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb > 100 And facfse.prest(saisiefse(ind1).prestfac(ind2)).rembamo > facfse.prest(saisiefse(ind1).prestfac(ind2)).montantpaye Then
                        facfse.prest(saisiefse(ind1).prestfac(ind2)).rembamo = facfse.prest(saisiefse(ind1).prestfac(ind2)).montantpaye
                    End If
                End If
            End If
        End If
    End Sub


    '****************************************************************************************************
    '* Procedure:        reinitmontantscomp
    '* Creation:         28/03/2013
    '* Description:      réinitialise le montant des actes pour lesquels le montant de la part du patbne forcée a été saisi à zéro
    '****************************************************************************************************
    Public Sub reinitmontantscomp(complementaireChoisie As Boolean)

        ' Nothing is reset unless STS is in use and a complementary insurer was chosen.
        If Not utilisationSTS Then Exit Sub
        If complementaireChoisie = False Then Exit Sub
        ' indfse1 and indfse2 are module-level counters, so any value a caller kept in them is
        ' overwritten.
        indfse1 = 0
        Do
            ' A line is processed only if both its act code and its date are filled.
            If saisiefse(indfse1).prestasaisie <> "" And saisiefse(indfse1).datesaisie <> "" Then
                indfse2 = 0
                Do
                    If saisiefse(indfse1).prestfac(indfse2) = 0 Then Exit Do
                    ' A forced complementary amount is cleared only if the user answers Yes. An
                    ' amount that was not forced is cleared without asking.
                    If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcompforce Then
                        If MsgBox("Réinitialisation montant complémentaire forcé ? " & VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp, "#######0.00"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp = 0
                    Else
                        facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp = 0

                    End If
                    indfse2 = indfse2 + 1
                Loop While indfse2 <= 201
            End If
            indfse1 = indfse1 + 1
        Loop While indfse1 <= 201
    End Sub
    Public Function VerifierRegleT2Bis(codeConvention As Integer, contratTarifaire As Integer, typeBeneficiaireDeSoins As Integer) As Integer
        Dim val1, nature As Integer
        ' For convention 0 the contract is ignored, and beneficiary type 0 gives the CMU/ACS
        ' value.
        If codeConvention = 0 Then
            If typeBeneficiaireDeSoins = 0 Then
                val1 = prescont.T2Bis_NC_BS_CMU_ACS
            Else
                val1 = prescont.T2Bis_NC_BS_Autres
            End If
        Else
            If codeConvention = 1 Then
                ' For convention 1 the beneficiary type is ignored, and any contract other than 0
                ' gives the OPTAM value.
                If contratTarifaire = 0 Then
                    val1 = prescont.T2Bis_S1_Contrat_Aucun
                Else
                    val1 = prescont.T2Bis_S1_Contrat_Optam
                End If
            Else
                ' Every convention other than 0 or 1 lands here: contract 1 gives OPTAM. Otherwise
                ' beneficiary type 0 gives the CMU/ACS value, as for convention 0.
                If contratTarifaire = 1 Then
                    val1 = prescont.T2Bis_S2_Contrat_Optam
                Else
                    If typeBeneficiaireDeSoins = 0 Then
                        val1 = prescont.T2Bis_S2_Contrat_Aucun_BS_CMU_ACS
                    Else
                        val1 = prescont.T2Bis_S2_Contrat_Aucun_BS_Autres
                    End If
                End If
            End If
        End If
        nature = val1
        Return nature
    End Function
End Module
