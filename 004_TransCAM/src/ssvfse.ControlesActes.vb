' Checks and derives values for entering invoice acts. It validates the paid amount typed on
' Formsoin and enables either the partial-payment or the full-payment buttons, grows the fsessv
' array, and turns the forcing codes held in facfse.ident into single indicator letters. It also
' screens the acts of one saisiefse entry against association, non-cumulation and secondary-act
' rules read from the bdd tables prestaass and prestations. Those act checks walk
' saisiefse(ind).prestfac, a list of indexes into facfse.prest that ends at the first zero or
' after index 201. Option Compare Text makes every string comparison here ignore case, Select Case
' included.
Option Compare Text

Partial Module ssvfse

    ''' <summary>
    ''' Normalises the typed amount and colours the field red (OLE &amp;HFF) when it stays
    ''' non-numeric, or in the system window-text colour otherwise. A numeric amount is then
    ''' compared with what remains due, and the result decides which save buttons are enabled.
    ''' </summary>
    Public Sub voirenregpartiel()
        Dim secret As Short
        Dim entree As String
        If (IsNumeric(Formsoin.Montantregle.Text) = True) Then
            entree = Formsoin.Montantregle.Text
        Else
            ' Used only when the raw text is not numeric: the first '.' becomes ','. For example
            ' "12.50" has secret 3 and becomes "12" & "," & "50", while ".5" has secret 1 and
            ' becomes "0,5".
            secret = InStr(1, Formsoin.Montantregle.Text, ".", CompareMethod.Text)

            If (secret <> 0) Then
                If secret > 1 Then
                    entree = Trim(Left(Formsoin.Montantregle.Text, secret - 1) & "," & Right(Formsoin.Montantregle.Text, Len(Formsoin.Montantregle.Text) - secret))
                Else
                    entree = Trim("0" & "," & Right(Formsoin.Montantregle.Text, Len(Formsoin.Montantregle.Text) - secret))
                End If
            Else
                entree = Formsoin.Montantregle.Text
            End If
        End If
        If IsNumeric(entree) = False Then
            Formsoin.Montantregle.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
        Else
            Formsoin.Montantregle.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            ' CheckState 1 is Checked. When tpamo or tpcomp is ticked the target is mtdu,
            ' otherwise mttotal. Only a sum of the entry and the converted (montanttotalregle -
            ' target) within ±0.009 enables the full saves. For example, entry 30 with a converted
            ' difference of -30 gives 0, so enregreg and enregregseul are enabled and regpar is
            ' disabled.
            If Formsoin.tpamo.CheckState = 1 Or Formsoin.tpcomp.CheckState = 1 Then
                If CDbl(entree) + conversiondevisepaiement(montanttotalregle - facfse.ident.mtdu) > 0.009 Or CDbl(entree) + conversiondevisepaiement(montanttotalregle - facfse.ident.mtdu) < -0.009 Then
                    Formsoin.regpar.Enabled = True
                    Formsoin.enregreg.Enabled = False
                    fMainForm.enregregseul.Enabled = False
                Else
                    Formsoin.regpar.Enabled = False
                    Formsoin.enregreg.Enabled = True
                    fMainForm.enregregseul.Enabled = True
                End If
            Else
                If CDbl(entree) + conversiondevisepaiement(montanttotalregle - facfse.ident.mttotal) > 0.009 Or CDbl(entree) + conversiondevisepaiement(montanttotalregle - facfse.ident.mttotal) < -0.009 Then
                    Formsoin.regpar.Enabled = True
                    Formsoin.enregreg.Enabled = False
                    fMainForm.enregregseul.Enabled = False
                Else
                    Formsoin.regpar.Enabled = False
                    Formsoin.enregreg.Enabled = True
                    fMainForm.enregregseul.Enabled = True
                End If
            End If
        End If
    End Sub

#Region "Facture souple version France"

    ''' <summary>
    ''' Returns indice + 1 and grows fsessv up to that bound while keeping its items. For example,
    ''' indice 3 returns 4, and fsessv then spans 0 to 4 with elements 0 to 3 kept.
    ''' </summary>
    Public Function ajouteindfsessv(ByRef indice As Object) As Short
        ajouteindfsessv = indice + 1
        ReDim Preserve fsessv(0 To indice + 1)
    End Function

    ''' <summary>
    ''' Reduces forcageFACAMO(1..nbforcageFACAMO) to one letter. It gives a blank when there are no
    ''' codes, the code itself when there is exactly one, and otherwise a combination chosen by
    ''' priority below.
    ''' </summary>
    Public Function determineindicateur14401() As String
        Dim toto As Short, bAmbu As Boolean, bMatHospi As Boolean
        Dim bMed As Boolean, bHospi As Boolean, bMed_Prime As Boolean, bSSR As Boolean, bAmbu_Prime As Boolean
        Dim veriftyp As String
        Dim bDialyse As Boolean
        Dim bForceSSR As Boolean

        If facfse.ident.nbforcageFACAMO = 0 Then
            determineindicateur14401 = " "
            Exit Function
        End If

        If facfse.ident.nbforcageFACAMO = 1 Then
            determineindicateur14401 = facfse.ident.forcageFACAMO(1)
            Exit Function
        End If
        ' Only the letters tested set a flag, so any other code adds nothing to the combination,
        ' and Z counts exactly like Y.
        For toto = 1 To facfse.ident.nbforcageFACAMO
            veriftyp = facfse.ident.forcageFACAMO(toto)
            If veriftyp = "M" Then 'médecine
                bMed = True
            ElseIf veriftyp = "A" Then 'Ambulatoire 
                bAmbu = True
            ElseIf veriftyp = "N" Then 'nomade
                bMatHospi = True
            ElseIf veriftyp = "S" Then 'chirurgicaux
                bHospi = True
            ElseIf veriftyp = "D" Then 'prestation  due
                bMed_Prime = True
            ElseIf veriftyp = "T" Then ' SSR
                bSSR = True
            ElseIf veriftyp = "W" Then 'dialyse actes traceur 
                bDialyse = True
            ElseIf veriftyp = "Y" Then ' forfait interurbain 
                bAmbu_Prime = True
            ElseIf veriftyp = "Z" Then 'traité comme le type Y
                bAmbu_Prime = True
            End If
        Next toto

        ' Y outranks everything. After it, M, S and A each pair first with D (giving O, G or I)
        ' and then with N (giving P, H or J). M with S alone gives R. For example, codes S, D and
        ' N give G, and codes M and N give P.
        If bAmbu_Prime Then
            determineindicateur14401 = "Y"
            Exit Function
        End If
        If bMed Then
            If bMed_Prime Then
                determineindicateur14401 = "O"
            Else
                If bMatHospi Then
                    determineindicateur14401 = "P"
                ElseIf bHospi Then
                    determineindicateur14401 = "R"
                Else
                    determineindicateur14401 = "M"
                End If
            End If
            Exit Function
        End If
        If bHospi Then
            If bMed_Prime Then
                determineindicateur14401 = "G"
            Else
                If bMatHospi Then
                    determineindicateur14401 = "H"
                Else
                    determineindicateur14401 = "S"
                End If
            End If
            Exit Function
        End If
        If bAmbu Then
            If bMed_Prime Then
                determineindicateur14401 = "I"
            Else
                If bMatHospi Then
                    determineindicateur14401 = "J"
                Else
                    determineindicateur14401 = "A"
                End If
            End If
            Exit Function
        End If

        ' Reached with none of Y, M, S or A present. N wins, then D, and T is returned only when W
        ' is also present. T alone, W alone or unknown codes all give N.
        If bMatHospi Then
            determineindicateur14401 = "N"
        ElseIf bMed_Prime Then
            determineindicateur14401 = "D"
        ElseIf bSSR Then
            If bDialyse Then
                determineindicateur14401 = "T"
            Else
                determineindicateur14401 = "N"
            End If
        Else
            determineindicateur14401 = "N"
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string when there is no code, and otherwise the first code. More than one
    ''' code shows a message box, and still only the first code is used.
    ''' </summary>
    Public Function determineindicateur14402() As String

        determineindicateur14402 = ""
        If facfse.ident.nbforcageFACAMC <= 0 Then Exit Function

        If facfse.ident.nbforcageFACAMC > 1 Then
            MsgBox("Plusieurs forcages 1440 zone 2 ... non prévus")
            determineindicateur14402 = facfse.ident.forcageFACAMC(1)
        Else
            determineindicateur14402 = facfse.ident.forcageFACAMC(1)
        End If
    End Function

    ''' <summary>
    ''' Returns -1 when some act of the line lacks a required partner act, 0 otherwise. spec goes
    ''' through CLng to keep the prestaass rows whose specialty is 0 or spec. The flag absent turns
    ''' True when a partner is found.
    ''' </summary>
    Public Function controle_actes_obligatoirement_associes(ByRef ind As Short, ByRef spec As Object) As Integer
        Dim absent As Boolean
        Dim rec As DAO.Recordset
        Dim cmde As String
        Dim j, l As Integer
        controle_actes_obligatoirement_associes = 0
        l = 0
        Do
            If saisiefse(ind).prestfac(l) = 0 Then Exit Do
            ' A pathway act other than HCS fails the line at once if any other act is non-CCAM
            ' with a code starting with L. CCAM acts fall into the empty branch and are skipped.
            If indicateurdeparcours(facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed) = True And facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed <> "HCS" Then
                j = 0
                Do
                    If saisiefse(ind).prestfac(j) = 0 Then Exit Do
                    If j <> l Then
                        If facfse.prest(saisiefse(ind).prestfac(j)).prestaCCAM Then
                        ElseIf Left(facfse.prest(saisiefse(ind).prestfac(j)).presta_Renamed, 1) = "L" Then
                            absent = True
                            Exit Do
                        End If
                    End If
                    j = j + 1
                Loop While j <= 201
                If absent Then
                    controle_actes_obligatoirement_associes = -1
                    Exit Function
                End If
            End If
            If facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed <> "HCS" Then
                ' Quotes in the act code are doubled for the SQL literal. Each matching prestaass
                ' row names one acceptable partner in associe.
                cmde = "select * from prestaass where presta='" & Replace(facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed, "'", "''") & "' AND (specia=0 or specia=" & CLng(spec) & ")"
                rec = bdd.OpenRecordset(cmde, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                ' No row means the act needs no partner and passes.
                If rec.EOF = True And rec.BOF = True Then
                Else
                    ' Rows are scanned until one partner is found. A CCAM act matches by
                    ' regroupementCCAM (exact or through compinterro), by its code, by the
                    ' TOUTCCAM row, or in any case when the current act is a pathway act. A
                    ' non-CCAM act matches by code or through compinterroacte.
                    Do While rec.EOF = False And absent = False
                        If videsinull(rec.Fields("associe")) <> "" Then
                            j = 0
                            Do
                                If saisiefse(ind).prestfac(j) = 0 Then Exit Do
                                If j <> l Then
                                    If facfse.prest(saisiefse(ind).prestfac(j)).prestaCCAM Then
                                        If Trim(facfse.prest(saisiefse(ind).prestfac(j)).regroupementCCAM) = Trim(rec.Fields("associe").Value) Or compinterro(Trim(facfse.prest(saisiefse(ind).prestfac(j)).regroupementCCAM), Trim(rec.Fields("associe").Value)) Then
                                            absent = True
                                            Exit Do
                                        ElseIf Trim(facfse.prest(saisiefse(ind).prestfac(j)).presta_Renamed) = Trim(rec.Fields("associe").Value) Then
                                            absent = True
                                            Exit Do
                                        ElseIf Trim(rec.Fields("associe").Value) = "TOUTCCAM" Then
                                            absent = True
                                            Exit Do
                                        ElseIf indicateurdeparcours(facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed) = True Then
                                            absent = True
                                            Exit Do
                                        End If
                                    Else
                                        If facfse.prest(saisiefse(ind).prestfac(j)).presta_Renamed = rec.Fields("associe").Value Or compinterroacte(facfse.prest(saisiefse(ind).prestfac(j)).presta_Renamed, videsinull(rec.Fields("associe"))) Then
                                            absent = True
                                            Exit Do
                                        End If
                                    End If
                                End If
                                j = j + 1
                            Loop While j <= 201
                        End If
                        rec.MoveNext()
                    Loop
                    ' Returns at the first non-HCS act whose rows in prestaass find no partner;
                    ' otherwise the acts further down the list are looked up too.
                    If absent = False Then
                        controle_actes_obligatoirement_associes = -1
                        rec.Close()
                        rec = Nothing
                        Exit Function
                    End If
                    ' Cleared so the next act starts its search without a carried-over match.
                    absent = False
                End If
                rec.Close()
                rec = Nothing
            End If
            l = l + 1
        Loop While l <= 201
    End Function

    ''' <summary>
    ''' Returns -1 when the line holds a non-CCAM MPF together with MAF, or a non-CCAM CRS, VRS or
    ''' CRD together with MD, MDD, MDI, MDN, MCG, MCS or MCC; 0 otherwise. Only the first act's CCAM
    ''' flag is tested, and an entry index is never paired with itself.
    ''' </summary>
    Public Function controle_actes_non_cumulables(ByRef ind As Object) As Integer
        Dim j, l As Integer
        Dim code As String
        controle_actes_non_cumulables = 0
        j = 0
        Do
            If saisiefse(ind).prestfac(j) = 0 Then Exit Do
            code = facfse.prest(saisiefse(ind).prestfac(j)).presta_Renamed
            If code = "MPF" Then
                If facfse.prest(saisiefse(ind).prestfac(j)).prestaCCAM = False Then
                    l = 0
                    Do
                        If saisiefse(ind).prestfac(l) = 0 Then Exit Do
                        If l <> j Then
                            If facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed = "MAF" Then
                                controle_actes_non_cumulables = -1
                                Exit Function
                            End If
                        End If
                        l = l + 1
                    Loop While l <= 201
                End If
            ElseIf code = "CRS" Or code = "VRS" Or code = "CRD" Then
                If facfse.prest(saisiefse(ind).prestfac(j)).prestaCCAM = False Then
                    l = 0
                    Do
                        If saisiefse(ind).prestfac(l) = 0 Then Exit Do
                        If l <> j Then
                            If facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed = "MD" Or facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed = "MDD" Or facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed = "MDI" Or facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed = "MDN" Or facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed = "MCG" Or facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed = "MCS" Or facfse.prest(saisiefse(ind).prestfac(l)).presta_Renamed = "MCC" Then
                                controle_actes_non_cumulables = -1
                                Exit Function
                            End If
                        End If
                        l = l + 1
                    Loop While l <= 201
                End If
            End If
            j = j + 1
        Loop While j <= 201
    End Function

    ''' <summary>
    ''' True for the pathway codes. HCS is in the set, but controle_actes_obligatoirement_associes
    ''' leaves HCS out of both of its checks.
    ''' </summary>
    Public Function indicateurdeparcours(ByRef acte As Object) As Boolean
        Select Case acte
            Case "HCS", "MTN", "MTO", "MTU", "MTD", "MTR", "MTH"
                indicateurdeparcours = True
            Case Else
                indicateurdeparcours = False
        End Select
    End Function

    ''' <summary>
    ''' Because of Option Compare Text, lower-case codes such as "crd" also match.
    ''' </summary>
    Public Function majorationpermanence(ByRef acte As Object) As Boolean
        Select Case acte
            Case "CRD", "CRM", "CRN", "VRD", "VRM", "VRN"
                majorationpermanence = True
            Case Else
                majorationpermanence = False
        End Select
    End Function

    ''' <summary>
    ''' The result comes only from horsparcours, so this function and onestdansleparcours always
    ''' return opposite values.
    ''' </summary>
    Public Function onesthorsparcours(ByRef noligne As Short) As Boolean
        onesthorsparcours = horsparcours()
    End Function

    Public Function onestdansleparcours(ByRef noligne As Short) As Boolean
        onestdansleparcours = Not horsparcours()
    End Function

    ''' <summary>
    ''' Looks up each act code in prestations, in list order; an empty code ends the scan. An
    ''' unknown code sets True and the scan goes on. A Type of A or blank sets True and stops. Type
    ''' S on the first act stops with the result unchanged. Any other type continues, so a later S
    ''' never resets an earlier True.
    ''' </summary>
    Public Function controle_actes_secondaires(ByRef noligne As Short) As Boolean
        Dim j As Integer
        Dim rec As DAO.Recordset
        Dim cmde As String
        controle_actes_secondaires = False

        j = 0
        Do
            If saisiefse(noligne).prestfac(j) = 0 Then Exit Do
            If facfse.prest(saisiefse(noligne).prestfac(j)).presta_Renamed = "" Then Exit Do
            cmde = "select * from prestations where code='" & Replace(Trim(facfse.prest(saisiefse(noligne).prestfac(j)).presta_Renamed), "'", "''") & "'"
            rec = bdd.OpenRecordset(cmde, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If rec.EOF = True And rec.BOF = True Then
                controle_actes_secondaires = True
            ElseIf videsinull(rec.Fields("Type")) = "A" Or Trim(videsinull(rec.Fields("Type"))) = "" Then
                controle_actes_secondaires = True
                rec.Close()
                rec = Nothing
                Exit Do
            ElseIf j = 0 And (videsinull(rec.Fields("Type")) = "S" Or videsinull(rec.Fields("Type")) = "S") Then
                rec.Close()
                rec = Nothing
                Exit Do
            End If
            rec.Close()
            rec = Nothing
            j = j + 1
        Loop While j <= 201

    End Function

    ''' <summary>
    ''' Under convention "0", acts starting ID, IK or IF leave at once with the default 0. Other
    ''' acts call traitB2 with fields 13 and 14 of the current situcps entry and with the function's
    ''' own return value as last argument, and the result is that value as traitB2 leaves it. Any
    ''' other convention returns baseremb unchanged.
    ''' </summary>
    Public Function calculbaserembthAMO_NGAP(ByVal convention As Object, ByVal baseremb As Double, ByVal acte As String, ByVal datact As Object) As Double
        Dim tt As Short
        If convention = "0" Then
            Select Case Left(acte, 2)
                'IFxx : code radiologie NGAP avec convention, mais hors CCAM
                Case "ID", "IK", "IF"
                    Exit Function
            End Select
            tt = traitB2(datact, situcps(situec).Fields(13), "1", acte, situcps(situec).Fields(14), calculbaserembthAMO_NGAP)
        Else
            calculbaserembthAMO_NGAP = baseremb
        End If
    End Function

#End Region

End Module
