' Computes the base reimbursement rate and justification code for a CCAM act. tauxrembCCAM returns
' 1 or a negative error code and passes the rate back through taux and codjustifCCAM. It first
' validates the inputs, then gets a reference date from rech_date_AMO. It then checks several rate
' sources in a fixed order and stops at the first decisive one; if none decides, it keeps the
' highest candidate, breaking ties with flags in Strfse.facfse.ident. The module also writes the
' shared variables res, wregimpat and wcodcouv, while ajoutetauxCRPCEN and enlevetauxCRPCEN add
' and remove a 70-point supplement and traitt162 derives a rate from a five-digit coverage code.
Option Strict Off
Option Explicit On

Imports LordeRia
Imports Fisigrille


Partial Module Tauremb

    ''' <summary>
    ''' Results go out through the ByRef taux and codjustifCCAM. Returns -4 for a bad regime, -2 for
    ''' a bad typresc and -6 for a bad specia; other negative codes come straight from the helpers.
    ''' </summary>
    Public Function tauxrembCCAM(ByRef regimepatient As Short, ByRef typresc As String, ByRef specia As String, ByRef remcc As String, ByVal remald As String, ByVal remacc As String, ByRef remdatexec As Object, ByRef remdatnai As String, ByRef remdatpresc As Object, ByRef datfac As Object, ByRef remdatderprest As Object, ByRef acteisole As Object, ByRef prestaremb As String, ByRef prestaCCAM As Boolean, ByRef baseremb_CCAM As Double, ByRef baserembhorsforfait_CCAM As Double, ByRef baserembthAMO_CCAM As Double, ByRef remcoeffk As Object, ByRef rembudget As Object, ByRef remactexo As Object, ByRef remtraitexo As Object, ByRef remtrentej As Object, ByRef taux As Short, ByRef tauxcom As Object, ByRef codjustifCCAM As Object, ByRef rangacte As Object, ByRef ligneacte As Object, ByRef codeJustifModifie As Boolean, ByRef regroupementCCAM As String, ByRef baserembforcee As Object) As Short
        Dim taux1, tauxTC1, tauxTC2TC3, codjustifindividuel, codjustifBenefAM, codjustifhonoraire, codjustif1 As Short
        Dim aux As Date
        Dim tauxindividuel, tauxhonoraire, tauxBenefAM As Short
        Dim codjustifTC1 As String = ""
        Dim codjustifTC2TC3 As String = ""
        Dim codjustifsaisi As Short

        ' Path for an edited justification code. Without a forced base, a nonzero code keeps the
        ' caller's rate and returns 1. Code "0" takes the rate from the regroupement and returns
        ' 1, or 0 when the regroupement is not recognised.
        If prestaCCAM = True Then
            ' The edited-code path runs only when the act exists at the execution date; otherwise
            ' the full calculation below runs.
            If codeJustifModifie = True And CCAMmod.CCAM_ActeExiste(CDate(remdatexec), prestaremb) = True Then
                If codjustifCCAM <> "0" Then
                    ' A truthy forced base sends an edited nonzero code through the full
                    ' recalculation instead of keeping the caller's rate.
                    If baserembforcee Then
                        GoTo traitement0
                    Else
                        tauxrembCCAM = 1
                        Exit Function
                    End If
                End If
                res = traitt7(regimepatient, typresc, remdatexec, regroupementCCAM, taux1, codjustif1)
                If res = -8 Then
                    MsgBox("Le code regroupement CCAM ne permet pas de déterminer le taux de remboursement de base")
                    ' On -8 the rate falls back to 70 but the function returns 0, and the regime
                    ' 10 supplement is not applied.
                    taux = 70
                Else
                    taux = taux1
                    If regimepatient = 10 Then
                        taux = ajoutetauxCRPCEN(taux, Trim(regroupementCCAM))
                    End If
                End If
                If res = -8 Then tauxrembCCAM = 0 Else tauxrembCCAM = 1
                Exit Function

            End If
        End If

traitement0:

        ' These shared copies are the values handed to tauxassurance, tauxprescrip and
        ' tauxauxphar.
        wregimpat = regimepatient
        wcodcouv = remcc
        ' Empty ALD and accident flags default to "N"; both are ByVal, so the caller's values stay
        ' unchanged.
        If remald = "" Then remald = "N"
        If remacc = "" Then remacc = "N"
        If Not IsNumeric(wregimpat) Then
            tauxrembCCAM = -4
            Exit Function
        End If
        ' Only regimes 1 to 99 are accepted; for example 0 or 120 returns -4.
        If wregimpat = 0 Or wregimpat > 99 Then
            tauxrembCCAM = -4
            Exit Function
        End If
        ' D and B pass this check, but the later Select handles only R, A and H, so they return -2
        ' unless an earlier step returns first.
        If typresc <> "A" And typresc <> "R" And typresc <> "H" And typresc <> "D" And typresc <> "B" Then
            tauxrembCCAM = -2
            Exit Function
        End If
        If Not IsNumeric(specia) Then
            tauxrembCCAM = -6
            Exit Function
        Else
            ' A numeric but zero specialty such as "00" is rejected like a non-numeric one.
            If CDbl(specia) = 0 Then
                tauxrembCCAM = -6
                Exit Function
            End If
        End If

        ' Outputs are cleared so that any early error exit leaves a zero rate.
        taux = 0
        tauxindividuel = 0
        tauxhonoraire = 0
        tauxBenefAM = 0
        taux1 = 0
        tauxrembCCAM = 0

        ' aux receives the reference date that every later rate lookup uses.
        res = rech_date_AMO(remdatexec, remdatpresc, datfac, typresc, specia, acteisole, remdatderprest, aux, regimepatient)
        If res < 0 Then
            tauxrembCCAM = res
            Exit Function
        End If

        ' tauxassurance receives an empty coverage code here, while tauxindiv below gets remcc
        ' directly.
        wcodcouv = ""
        res = tauxassurance(wregimpat, typresc, wcodcouv, remald, remacc, aux, remdatnai, remtrentej, prestaremb, remcoeffk, rembudget, remactexo, remtraitexo, tauxBenefAM, tauxhonoraire, taux1, codjustifBenefAM, codjustifhonoraire, codjustif1)
        If res < 0 Then
            tauxrembCCAM = res
            Exit Function
        End If

        ' A beneficiary rate of 100 ends the calculation at once with that rate's code.
        If tauxBenefAM = 100 Then
            taux = tauxBenefAM
            codjustifCCAM = codjustifBenefAM
            tauxrembCCAM = 1
            Exit Function
        End If

        ' When TC1 applies, its rate and code win before any individual or prescriber rule is
        ' checked.
        If mControlesCCAM.TC1(remdatexec, prestaremb, tauxTC1, codjustifTC1) Then
            taux = tauxTC1
            codjustifCCAM = codjustifTC1
            tauxrembCCAM = 1
            Exit Function
        End If

        ' An entered "R" is reset to 0, so it is not kept as the entered code captured later.
        If codjustifCCAM = "R" Then codjustifCCAM = 0

        res = tauxindiv(regimepatient, typresc, remcc, remald, remacc, aux, Trim(regroupementCCAM), specia, tauxindividuel, tauxcom, codjustifindividuel)
        If res < 0 Then
            tauxrembCCAM = res
            Exit Function
        End If

        ' An individual rate of -1 means a zero rate carrying the individual justification.
        If tauxindividuel = -1 Then
            taux = 0
            codjustifCCAM = codjustifindividuel
            tauxrembCCAM = 1
            Exit Function
        End If

        ' An individual 100 wins at once unless matfse or acctfse is "O"; in that case it goes on
        ' to the comparison below.
        If tauxindividuel = 100 And Strfse.facfse.ident.matfse <> "O" And Strfse.facfse.ident.acctfse <> "O" Then
            taux = tauxindividuel
            codjustifCCAM = codjustifindividuel
            tauxrembCCAM = 1
            Exit Function
        End If

        ' TC2TC3 receives the act rank and field 12 of the current situation record along with the
        ' three base amounts.
        If mControlesCCAM.TC2TC3(rangacte, structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(12), remdatexec, prestaremb, prestaCCAM, baseremb_CCAM, baserembhorsforfait_CCAM, baserembthAMO_CCAM, tauxTC2TC3, codjustifTC2TC3) Then
            taux = tauxTC2TC3
            codjustifCCAM = codjustifTC2TC3
            tauxrembCCAM = 1
            Exit Function
        End If

        Select Case typresc
            Case "R"
                res = tauxprescrip(wregimpat, typresc, wcodcouv, remald, remacc, aux, remdatnai, remtrentej, Trim(regroupementCCAM), remcoeffk, rembudget, remactexo, remtraitexo, tauxBenefAM, tauxhonoraire, taux1, codjustifBenefAM, codjustifhonoraire, codjustif1)
                ' For prescribed acts, -8 is not treated as an error; it becomes rate 70 with code
                ' 0.
                If res = -8 Then
                    res = 0
                    taux1 = 70
                    codjustif1 = 0
                End If
                If res < 0 Then
                    tauxrembCCAM = res
                    Exit Function
                End If
            Case "A", "H"
                Select Case specia
                    ' Only these specialties are accepted for A and H; specia is compared as a
                    ' number, so "24" matches 24.
                    Case 24, 26, 27, 28, 29, 50
                        res = tauxauxphar(wregimpat, typresc, wcodcouv, remacc, aux, remdatnai,
                                prestaremb, rembudget, remactexo, remtraitexo, remtrentej, tauxBenefAM, tauxhonoraire, taux1,
                                codjustifBenefAM, codjustifhonoraire, codjustif1)
                        If res < 0 Then
                            tauxrembCCAM = res
                            Exit Function
                        End If
                    Case Else
                        tauxrembCCAM = -6
                        Exit Function
                End Select
            Case Else
                tauxrembCCAM = -2
                Exit Function
        End Select

        If codjustifCCAM = "R" Or codjustifCCAM = "C" Then
            taux = 100
        Else
            ' The entered code is saved before codjustifCCAM is overwritten; Val turns a
            ' non-numeric entry into 0.
            codjustifsaisi = CShort(Val(codjustifCCAM))
            taux = tauxindividuel
            codjustifCCAM = codjustifindividuel
            ' And binds tighter than Or, so the beneficiary rate wins when strictly higher, or
            ' when equal and matfse or acctfse is "O".
            If tauxBenefAM > taux Or tauxBenefAM = taux And (Strfse.facfse.ident.matfse = "O" Or Strfse.facfse.ident.acctfse = "O") Then
                taux = tauxBenefAM
                codjustifCCAM = codjustifBenefAM
            End If
            If tauxhonoraire > taux Then
                taux = tauxhonoraire
                codjustifCCAM = codjustifhonoraire
            End If
            ' taux1 wins when strictly higher, or on a tie when the invoice is not validated and
            ' fsesansvitale is false.
            If taux1 > taux Or taux1 = taux And Strfse.facfse.ident.fsevalid <> "O" And Not Strfse.facfse.ident.fsesansvitale Then
                taux = taux1
                If Strfse.facfse.ident.fsevalid <> "O" Then
                    If Not Strfse.facfse.ident.fsesansvitale Then
                        ' When taux1 carries code 0, an entered code of 1, 3, 4, 5, 6, 7 or 9 is
                        ' kept; for example taux1 70 with entered 4 gives rate 100 and code 4, and
                        ' entered 9 gives 80.
                        If codjustif1 = 0 And (codjustifsaisi = 1 Or codjustifsaisi = 3 Or codjustifsaisi = 4 Or codjustifsaisi = 5 Or codjustifsaisi = 6 Or codjustifsaisi = 7 Or codjustifsaisi = 9) Then
                            codjustifCCAM = codjustifsaisi
                            If codjustifCCAM = 4 Or codjustifCCAM = 3 Or codjustifCCAM = 1 Or codjustifCCAM = 5 Or codjustifsaisi = 6 Or codjustifCCAM = 7 Then
                                taux = 100
                            End If
                            If codjustifCCAM = 9 Then
                                taux = 80
                            End If
                        Else
                            codjustifCCAM = codjustif1
                        End If
                    End If
                Else
                    codjustifCCAM = codjustif1
                End If
            End If
        End If

        ' For regime 10 the supplement can push the rate above 100; for example 70 with ADP
        ' becomes 140.
        If regimepatient = 10 Then taux = ajoutetauxCRPCEN(taux, Trim(regroupementCCAM))

        tauxrembCCAM = 1

    End Function

    ''' <summary>
    ''' Adds 70 only for the five listed regroupement codes and leaves every other code unchanged;
    ''' the arithmetic is late-bound on Object.
    ''' </summary>
    Public Function ajoutetauxCRPCEN(ByRef tauxorigine As Object, ByRef regroup As Object) As Short

        Select Case regroup

            Case "ADP", "PFM", "PFE", "PDA", "TOR"

                ajoutetauxCRPCEN = tauxorigine + 70

            Case Else

                ajoutetauxCRPCEN = tauxorigine

        End Select


    End Function

    ''' <summary>
    ''' Removes the supplement only when the rate is above 100; for example ADP at 140 gives 70,
    ''' while ADP at 80 stays 80.
    ''' </summary>
    Public Function enlevetauxCRPCEN(ByRef tauxorigine As Object, ByRef regroup As Object) As Short


        If tauxorigine > 100 Then

            Select Case regroup

                Case "ADP", "PFM", "PFE", "PDA", "TOR"

                    enlevetauxCRPCEN = tauxorigine - 70

                Case Else

                    enlevetauxCRPCEN = tauxorigine

            End Select
        Else


            enlevetauxCRPCEN = tauxorigine

        End If

    End Function

    ''' <summary>
    ''' Returns 1 with a rate, 0 when the ALD answer is missing (after a prompt), -12 for an invalid
    ''' ALD answer and -7 for an unknown first digit or suffix.
    ''' </summary>
    Public Function traitt162(ByRef t162regimpat As Object, ByRef t162typs As Object, ByRef t162cc As Object, ByRef t162ald As Object, ByRef t162acc As Object, ByRef t162date As Object, ByRef t162presta As Object, ByRef t162specia As Object, ByRef tauxt162 As Object, ByRef justt162 As Object) As Short

        Dim s1t162 As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(1)
        Dim s2t162 As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(4)

        traitt162 = 0
        ' The zero-padded code is split into its first digit and last four digits; for example
        ' 1600 becomes "01600", giving "0" and "1600", which yields rate 70 with code 0.
        s1t162.Value = Left(CStr(Microsoft.VisualBasic.Compatibility.VB6.Support.Format(t162cc, "00000")), 1)
        s2t162.Value = Right(CStr(Microsoft.VisualBasic.Compatibility.VB6.Support.Format(t162cc, "00000")), 4)

        Select Case s1t162.Value

            Case "0"

            ' For first digits 1 to 3, an ALD answer of "O" gives 100 with code 4 before the
            ' suffix is read, and "N" falls through to the suffix rules.
            Case "1", "2", "3"
                If t162ald = "" Then
                    MsgBox("Les Soins sont-ils en rapport avec l'ALD ?")
                    traitt162 = 0
                    Exit Function
                Else
                    Select Case t162ald
                        Case "O"
                            tauxt162 = 100
                            justt162 = CShort(4)
                            traitt162 = 1
                            Exit Function
                        Case "N"
                        Case Else
                            tauxt162 = 0
                            justt162 = 0
                            traitt162 = -12
                            Exit Function
                    End Select
                End If

            Case Else
                tauxt162 = 0
                justt162 = 0
                traitt162 = -7
                Exit Function
        End Select

        Select Case s2t162.Value

            Case "1600"
                tauxt162 = 70
                justt162 = CShort(0)
                traitt162 = 1
                Exit Function

            ' For example 21602 with ALD "N" gives rate 100 with code 5.
            Case "1601", "1602", "1603"
                tauxt162 = 100
                justt162 = CShort(5)
                traitt162 = 1

            Case Else
                tauxt162 = 0
                justt162 = 0
                traitt162 = -7
        End Select
    End Function

End Module
