' Reconciles the payment returns of one RSP against the amounts owed on each invoice. The RSP's
' return rows are read in invoice order, and each distinct invoice is handled once. For that
' invoice, the return rows are summed and their status codes are turned into flags. Its payment
' rows are then summed by payer type. The two sets of totals are compared to decide whether
' mGestionRetour marks the return "P", marks it "N", leaves it alone, or queues the invoice in
' rsp_courant.RSPtabdre with RSP_dre_annulation_a_generer set. The wait cursor is shown during the
' work, and the function returns 0 when it finishes.
Imports System.Reflection
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Security.Cryptography.Xml
Imports System.ServiceModel
Imports System.Windows.Forms
Imports tlsiLib
Imports DAO
Imports System.Math
Imports System


Partial Module Transmit
    ''' <summary>
    ''' norsp is the RSP identifier, and it is concatenated directly into the SQL text.
    ''' </summary>
    Function EV79TRTRSP(ByVal norsp As Integer) As Integer
        Dim retLot As DAO.Recordset
        ' dre holds the last invoice handled and starts at 0. Because retLot is ordered by
        ' fsecreation, rows of the same invoice are adjacent, so only the first row of each
        ' invoice triggers a reconciliation.
        Dim dre As Long
        Dim rs As DAO.Recordset
        Dim paie As DAO.Recordset
        ' These are the amounts the returns report as paid: mandatory cover, supplement,
        ' complementary and mtalsace. mtals is summed but never compared.
        Dim mtacf, mtfra, mtcpn, mtals As Single
        ' These are the amounts owed according to paiements: CPAM rows go to mtact and COMP rows
        ' go to mtcomp.
        Dim mtact, mtcomp As Single
        Dim differe, diffrejptcm, pasrappro, autredif As Boolean

        Log("Traitement de rapprochement du RSP : " & norsp)

        Cursor.Current = Cursors.WaitCursor

        retLot = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & norsp & " order by fsecreation")

        If Not (retLot.EOF And retLot.BOF) Then
            Do While Not retLot.EOF
                ' Rows with invoice 0 are not reconciled; each such row is marked "N" on its own.
                ' The ElseIf below could never match them anyway, because dre starts at 0.
                If retLot!fsecreation = 0 Then
                    updateretoursunrspunefse(retLot!fsecreation, norsp, "N")
                ElseIf retLot!fsecreation <> dre Then
                    dre = retLot!fsecreation
                    '*************************************
                    'récup montant payé dans le RSP
                    '*************************************
                    mtacf = 0
                    mtfra = 0
                    mtcpn = 0
                    mtals = 0

                    mtact = 0
                    mtcomp = 0

                    differe = False
                    diffrejptcm = False
                    pasrappro = False
                    autredif = False

                    ' This query selects by invoice only, so it also sums return rows of that
                    ' invoice that belong to other RSPs.
                    rs = bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & retLot!fsecreation & " order by ident", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If Not (rs.EOF And rs.BOF) Then
                        Do While Not rs.EOF
                            mtacf = mtacf + rs!montantact
                            mtfra = mtfra + rs!montantsup
                            mtcpn = mtcpn + rs!mtcomp
                            mtals = mtals + rs!mtalsace

                            ' Status code meanings: "D" means deferred, "R" or "S" sets
                            ' diffrejptcm, and "R" additionally sets pasrappro. "P" with a
                            ' positive complementary amount sets autredif.
                            If videsinull(rs.Fields("retourtraite")) = "D" Then
                                differe = True
                            End If

                            If videsinull(rs.Fields("retourtraite")) = "R" Or videsinull(rs.Fields("retourtraite")) = "S" Then
                                diffrejptcm = True
                                If videsinull(rs.Fields("retourtraite")) = "R" Then
                                    pasrappro = True
                                End If
                            End If

                            If videsinull(rs.Fields("retourtraite")) = "P" Then
                                If rs!mtcomp > 0 Then
                                    autredif = True
                                End If
                            End If

                            rs.MoveNext()
                        Loop
                    End If

                    rs.Close()
                    rs = Nothing

                    '*************************************
                    'récup montant dû dans la facture
                    '*************************************

                    paie = bdd.OpenRecordset("select * from paiements where nofse = " & retLot!fsecreation & " order by identpaiement", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If Not (paie.EOF And paie.BOF) Then
                        Do While Not paie.EOF
                            ' Payer types other than CPAM and COMP are not counted in either
                            ' total.
                            If videsinull(paie.Fields("typetierspayant")) = "CPAM" Then
                                mtact = mtact + paie.Fields("montantdu").Value
                            ElseIf videsinull(paie.Fields("typetierspayant")) = "COMP" Then
                                mtcomp = mtcomp + paie.Fields("montantdu").Value
                            End If

                            paie.MoveNext()
                        Loop
                    End If

                    paie.Close()
                    paie = Nothing

                    '*************************************
                    'gestion des écarts ou différé
                    '*************************************

                    If mtacf = mtact And mtcpn = mtcomp Then
                        'si l'acf = acf et la complémentaire = complémentaire alors c'est tout rapproché donc retour traité
                        Log("Traitement de rapprochement du RSP : " & norsp & " tout est rapproché pour ce RSP")

                        ' Even with an exact match, the invoice is marked "P" only if none of its
                        ' rows is "D", "R" or "S"; otherwise nothing changes.
                        If Not differe And Not diffrejptcm Then
                            mGestionRetour.selectionRetourPaiement(retLot!fsecreation, "", True)
                            mGestionRetour.setRetourCourantTraite("P", False)
                            mGestionRetour.fermerRetourPaiement()
                        End If
                    ElseIf arrondi1(mtacf + mtcpn) = arrondi1(mtact + mtcomp) Then
                        'différence mais tout rapproché
                        Log("Traitement de rapprochement du RSP : " & norsp & " différence mais tout est rapproché pour ce RSP")

                        ' Only the totals have to match after arrondi1. For example, paid 10 + 5
                        ' against owed 12 + 3 gives 15 on both sides and is accepted.
                        mGestionRetour.selectionRetourPaiement(retLot!fsecreation, "", True)
                        mGestionRetour.setRetourCourantTraite("P", False)
                        mGestionRetour.fermerRetourPaiement()
                    ElseIf arrondi1(mtacf + mtcpn + mtfra) = arrondi1(mtact + mtcomp) Then
                        'différence mais tout rapproché
                        Log("Traitement de rapprochement du RSP : " & norsp & " différence+regul mais tout est rapproché pour ce RSP")
                        ' The supplement is included here: paid 10 + 5 + 2 against owed 12 + 5
                        ' gives 17 = 17.
                        mGestionRetour.selectionRetourPaiement(retLot!fsecreation, "", True)
                        mGestionRetour.setRetourCourantTraite("P", False)
                        mGestionRetour.fermerRetourPaiement()

                        ' A second selection by the RSP number, with an empty invoice, is also
                        ' marked "P".
                        mGestionRetour.selectionRetourPaiement("", norsp, True)
                        mGestionRetour.setRetourCourantTraite("P", False)
                        mGestionRetour.fermerRetourPaiement()
                    ElseIf differe Then
                        ' A deferred invoice is logged only, and its return is left as it is.
                        Log("Traitement de rapprochement du RSP : " & norsp & " ce RSP est différé")
                    ElseIf pasrappro And mtacf < mtact And mtcomp > 0 And autredif Then
                        Log("Traitement de rapprochement du RSP : " & norsp & " ce RSP est rejeté par l'amo et payé par la complementaire")
                        ' The array grows by one element per qualifying invoice. ReDim (0) creates
                        ' a one-element array when none exists yet.
                        If rsp_courant.RSPtabdre Is Nothing Then
                            ReDim rsp_courant.RSPtabdre(0)
                        Else
                            ReDim Preserve rsp_courant.RSPtabdre(UBound(rsp_courant.RSPtabdre) + 1)
                        End If

                        ' This flag signals that at least one invoice was queued in RSPtabdre.
                        RSP_dre_annulation_a_generer = True
                        rsp_courant.RSPtabdre(UBound(rsp_courant.RSPtabdre)) = retLot!fsecreation
                    ElseIf diffrejptcm Then
                        Log("Traitement de rapprochement du RSP : " & norsp & " ce RSP est différé")
                    Else
                        ' This is the fallback branch, reached when no total matches and no flag
                        ' applies; the return is marked "N".
                        Log("Traitement de rapprochement du RSP : " & norsp & " non rapproché pour ce RSP")

                        mGestionRetour.selectionRetourPaiement(retLot!fsecreation, "", True)
                        mGestionRetour.setRetourCourantTraite("N", False)
                        mGestionRetour.fermerRetourPaiement()
                    End If
                End If
                ' The cursor advances for every row, including invoice 0 and repeated rows of an
                ' invoice already handled.
                retLot.MoveNext()
            Loop
        End If
        retLot.Close()
        retLot = Nothing

        ' The cursor is restored only on the normal path; an exception earlier would leave the
        ' wait cursor shown.
        Cursor.Current = Cursors.Default

        Return 0
    End Function

End Module
