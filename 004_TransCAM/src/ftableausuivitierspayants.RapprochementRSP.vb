' Reconciles payment returns (retourpaiements rows) of an RSP against expected payments per FSE
' and records the outcome as a retourtraite code. EV79TRTRSP is the core: the button handler runs
' it for one RSP or a range, and the manual reattachment menu runs it after moving unassigned
' lines to a chosen invoice. When a return shows the AMO refusing while the complementary pays,
' the fsecreation is pushed into the form-level RSPtabdre array and RSPdreannulagenere is set.
' EV79genererDREannulation later walks that array and calls EV79DRE_Annul for each matching stored
' DRE. Option Compare Text makes every string comparison here case-insensitive, including the
' "CPAM", "COMP" and single-letter code tests.
Option Compare Text

Partial Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes codetraite into retourtraite for the RSP's rows whose code is null, N, D or R, whose
    ''' detlibelle is not empty and whose typeretour is not "03". Recordset type 2 is a DAO dynaset,
    ''' which is what allows Edit/Update.
    ''' </summary>
    Private Sub updateretourunlotuneref(ByVal norsp As Integer, ByVal codetraite As String)
        Dim rr As DAO.Recordset
        rr = bdd.OpenRecordset("select * from retourpaiements where (retourtraite is null or retourtraite='N' or retourtraite='D' or retourtraite='R') and identrsp = " & norsp & " order by ident", 2)
        ' EOF and BOF both true means the query returned no rows, so nothing is touched.
        If rr.EOF And rr.BOF Then
        Else
            While Not rr.EOF
                If videsinull(rr.Fields("detlibelle")) <> "" And videsinull(rr.Fields("typeretour")) <> "03" Then
                    rr.Edit()
                    rr.Fields("retourtraite").Value = codetraite
                    rr.Update()
                End If
                rr.MoveNext()
            End While
        End If
        rr.Close()
        rr = Nothing
    End Sub
    ''' <summary>
    ''' Rows come ordered by fsecreation, so all returns of one FSE are adjacent. mindatear
    ''' remembers the last FSE handled, so each FSE is reconciled once, on its first row, and the
    ''' rows that follow are skipped.
    ''' </summary>
    Public Function EV79TRTRSP(ByVal norsp As Integer) As Integer
        Dim erreurr As DAO.Recordset, mindatear As Long
        Dim intervenant As String, partiemedicale As String, nbuntraitement As Integer = 0
        Dim mtactr As Single, mtalstr As Single, mtadtr As Single, mtalcar As Single
        Dim mtrt As Single, mtrc As Single, mttr As Single, mttc As Single, critiqueamo As Boolean
        Dim differe As Boolean, differetout As Boolean, regle As Boolean
        Log("Traitement de rapprochement du RSP : " & norsp)
        Me.Cursor = Cursors.WaitCursor
        erreurr = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & norsp & " order by fsecreation")
        intervenant = "" : partiemedicale = ""
        If erreurr.EOF And erreurr.BOF Then
        Else
            While Not erreurr.EOF
                ' A zero fsecreation means the return is not attached to an FSE;
                ' updateretoursunrspunefse is called with "N" once for each such row.
                If erreurr.Fields("fsecreation").Value = 0 Then
                    updateretoursunrspunefse(erreurr.Fields("fsecreation").Value, norsp, "N")
                Else
                    If erreurr.Fields("fsecreation").Value = mindatear Then
                    Else
                        mindatear = erreurr.Fields("fsecreation").Value
                        ' Accumulators and flags are reset per FSE, so totals from one FSE never
                        ' leak into the next.
                        mtactr = 0 : mtalstr = 0 : mtadtr = 0 : mtalcar = 0 : mtrc = 0 : mttr = 0 : mttc = 0 : mtrt = 0
                        regle = False : differe = False : differetout = False : critiqueamo = False
                        ' This query filters on fsecreation only, so the sums include that FSE's
                        ' return rows from every RSP, not just norsp. Type 4 is a read-only
                        ' snapshot.
                        Dim rettrtr As DAO.Recordset = bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & erreurr.Fields("fsecreation").Value & " order by ident", 4)
                        If rettrtr.EOF And rettrtr.BOF Then
                        Else
                            While Not rettrtr.EOF
                                mtactr = mtactr + rettrtr.Fields("montantact").Value
                                mtalstr = mtalstr + rettrtr.Fields("montantsup").Value
                                mtadtr = mtadtr + rettrtr.Fields("mtcomp").Value
                                mtalcar = mtalcar + rettrtr.Fields("mtalsace").Value
                                ' D on any row marks the FSE as settled later; R or S marks it
                                ' deferred, and R alone also sets differetout.
                                If videsinull(rettrtr.Fields("retourtraite")) = "D" Then
                                    regle = True
                                End If
                                If videsinull(rettrtr.Fields("retourtraite")) = "R" Or videsinull(rettrtr.Fields("retourtraite")) = "S" Then
                                    differe = True
                                    If videsinull(rettrtr.Fields("retourtraite")) = "R" Then
                                        differetout = True
                                    End If
                                End If
                                ' critiqueamo needs a row already coded P that still carries a
                                ' positive complementary amount.
                                If videsinull(rettrtr.Fields("retourtraite")) = "P" Then
                                    If rettrtr.Fields("mtcomp").Value > 0 Then
                                        critiqueamo = True
                                    End If
                                End If
                                rettrtr.MoveNext()
                            End While
                        End If
                        rettrtr.Close()
                        rettrtr = Nothing

                        ' Expected amounts: CPAM lines sum into mtrc and COMP lines into mttc; any
                        ' other typetierspayant is ignored.
                        Dim ettr As DAO.Recordset = bdd.OpenRecordset("select * from paiements where nofse = " & erreurr.Fields("fsecreation").Value & " order by identpaiement", 4)
                        If ettr.EOF And ettr.BOF Then
                        Else
                            While Not ettr.EOF
                                If videsinull(ettr.Fields("typetierspayant")) = "CPAM" Then
                                    mtrc = mtrc + ettr.Fields("montantdu").Value
                                ElseIf videsinull(ettr.Fields("typetierspayant")) = "COMP" Then
                                    mttc = mttc + ettr.Fields("montantdu").Value
                                End If
                                ettr.MoveNext()
                            End While
                        End If
                        ettr.Close()
                        ettr = Nothing
                        ' Example: returned AMO 30 and complementary 10 against expected 30 and 10
                        ' matches here. Returned 28 and 12 fails this exact test but reaches 40 =
                        ' 40 in the next branch after arrondi1. Returned 25 and 10 plus montantsup
                        ' 5 matches only in the third branch, which also marks the qualifying rows
                        ' of the whole RSP with P.
                        If mtactr = mtrc And mtadtr = mttc Then
                            Log("Traitement de rapprochement du RSP : " & norsp & " tout est rapproché pour ce RSP")
                            updateretoursunefse(erreurr.Fields("fsecreation").Value, "P")
                        ElseIf arrondi1(mtactr + mtadtr) = arrondi1(mtrc + mttc) Then
                            Log("Traitement de rapprochement du RSP : " & norsp & " différence mais tout est rapproché pour ce RSP")
                            updateretoursunefse(erreurr.Fields("fsecreation").Value, "P")
                        ElseIf arrondi1(mtactr + mtadtr + mtalstr) = arrondi1(mtrc + mttc) Then
                            Log("Traitement de rapprochement du RSP : " & norsp & " différence+regul mais tout est rapproché pour ce RSP")
                            updateretoursunefse(erreurr.Fields("fsecreation").Value, "P")
                            updateretourunlotuneref(norsp, "P")
                        Else
                            ' The order of tests matters: a D row wins over the AMO-reject case,
                            ' and in both deferred branches the return codes are left as they are.
                            If regle = True Then
                                Log("Traitement de rapprochement du RSP : " & norsp & " ce RSP est différé")
                            ElseIf differetout = True And mtactr < mtrc And mttc > 0 And critiqueamo = True Then
                                Log("Traitement de rapprochement du RSP : " & norsp & " ce RSP est rejeté par l'amo et payé par la complementaire")
                                If RSPtabdre Is Nothing Then
                                    ReDim RSPtabdre(0)
                                Else
                                    ReDim Preserve RSPtabdre(UBound(RSPtabdre) + 1)
                                End If
                                RSPdreannulagenere = True
                                RSPtabdre(UBound(RSPtabdre)) = erreurr.Fields("fsecreation").Value
                            ElseIf differe = True Then
                                Log("Traitement de rapprochement du RSP : " & norsp & " ce RSP est différé")
                            Else
                                Log("Traitement de rapprochement du RSP : " & norsp & " non rapproché pour ce RSP")
                                ' Only this fallback writes N to the FSE's returns.
                                updateretoursunefse(erreurr.Fields("fsecreation").Value, "N")
                            End If
                        End If
                    End If

                End If
                erreurr.MoveNext()
            End While
        End If
        erreurr.Close()
        erreurr = Nothing
        Me.Cursor = Cursors.Default
    End Function


    ''' <summary>
    ''' "12" processes RSP 12 and "10-12" processes 10, 11 and 12. A start above the end runs no
    ''' iteration, and any input with two or more dashes only shows the error message. Val turns
    ''' non-numeric text into 0.
    ''' </summary>
    Private Sub BtnTRT_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnTRT.Click
        Dim nombre As String, ret As Integer, tabnombre() As String, nb As Integer, nba As Integer
        nombre = InputBox("Numéro de RSP ou plage")
        If nombre = "" Then Exit Sub
        If InStr(nombre, "-") = 0 Then
            ret = EV79TRTRSP(Val(nombre))
        Else
            tabnombre = Split(nombre, "-")
            If UBound(tabnombre) = 1 Then
                Dim nbd As Integer = Val(tabnombre(0))
                Dim nbf As Integer = Val(tabnombre(1))
                For nb = nbd To nbf
                    ret = EV79TRTRSP(nb)
                Next
                ' The selection refresh flag is raised only after a range, not after a single
                ' number.
                bSelectChange = True
            Else
                MsgBox("Entrez un nombre valide " & nombre)
            End If
        End If


    End Sub

    ''' <summary>
    ''' The menu is cleared and shown on every button press. The manual item is added only on a
    ''' right click while Nonaffectes has a selected row and Listefs a selected cell; otherwise the
    ''' menu shown is empty.
    ''' </summary>
    Private Sub Nonaffectes_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles Nonaffectes.CellMouseDown
        ContextMenunonrapproches.Items.Clear()
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Nonaffectes.SelectedRows.Count > 0 Then
                If Listefs.SelectedCells.Count > 0 Then
                    ContextMenunonrapproches.Items.Add("Rapprocher manuellement le RSP", Nothing, AddressOf rapprochementmanuel)
                End If
            End If
        End If
        ContextMenunonrapproches.Show(System.Windows.Forms.Cursor.Position)
    End Sub

    ''' <summary>
    ''' Manually attaches the selected unassigned return to the invoice selected in Listefs, after a
    ''' confirmation that shows expected amounts (Listefs columns 7 and 8) against paid amounts
    ''' (Nonaffectes columns 5 and 6).
    ''' </summary>
    Sub rapprochementmanuel(ByVal sender As Object, ByVal e As Object)
        Dim versDRE As Long, montantlf As Double, montantlr As Double, montantif As Double, montantir As Double, retmsg As MsgBoxResult
        Dim rr As DAO.Recordset
        If grilledonnefacture(Listefs, Listefs.SelectedCells(0).RowIndex, versDRE) Then
            montantlf = Listefs.Rows(Listefs.SelectedCells(0).RowIndex).Cells(7).Value
            montantif = Listefs.Rows(Listefs.SelectedCells(0).RowIndex).Cells(8).Value
            montantlr = Nonaffectes.Rows(Nonaffectes.SelectedRows(0).Index).Cells(5).Value
            montantir = Nonaffectes.Rows(Nonaffectes.SelectedRows(0).Index).Cells(6).Value
            retmsg = MsgBox("Confirmez-vous le rapprochement manuel des lignes sélectionnées" & Chr(13) & Chr(10) & "vers la facture : " & versDRE & Chr(13) & Chr(10) & _
                           "Montants attendu : " & montantlf & " / " & montantif & Chr(13) & Chr(10) & "Montants réglés : " & montantlr & " / " & montantir, MsgBoxStyle.YesNo)
            If retmsg = vbYes Then
                ' Column 1 holds the return's fsecreation and column 12 its RSP number. Only when
                ' the fsecreation is "0" are that RSP's type "01" lines with fsecreation 0 moved
                ' onto versDRE.
                If Nonaffectes.Rows(Nonaffectes.SelectedRows(0).Index).Cells(1).Value = "0" Then
                    rr = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & Nonaffectes.Rows(Nonaffectes.SelectedRows(0).Index).Cells(12).Value & " and fsecreation=" & Nonaffectes.Rows(Nonaffectes.SelectedRows(0).Index).Cells(1).Value & " order by ident", 2)
                    If rr.EOF And rr.BOF Then
                    Else
                        While Not rr.EOF
                            If videsinull(rr.Fields("typeretour")) = "01" Then
                                rr.Edit()
                                rr.Fields("fsecreation").Value = CInt(versDRE)
                                rr.Update()
                            End If
                            rr.MoveNext()
                        End While
                    End If

                    rr.Close()
                    rr = Nothing
                End If
                ' The whole RSP is reconciled again whether or not lines were moved, so the new
                ' attachment gets its P, N or deferred outcome.
                EV79TRTRSP(Nonaffectes.Rows(Nonaffectes.SelectedRows(0).Index).Cells(12).Value)
                bSelectChange = True
                ' Turning the timer off then on restarts its interval from zero.
                Timer1.Enabled = False : Timer1.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the state left by EV79TRTRSP. Each stored fsecreation is looked up as
    ''' SDES_no_fse_associee, only the first matching row is read, and a cancellation is built only
    ''' when its sdes_code is positive.
    ''' </summary>
    Public Sub EV79genererDREannulation()
        If RSPdreannulagenere = True Then
            Dim Buffer As String, n As Integer
            Dim rstock As DAO.Recordset
            For n = 0 To UBound(RSPtabdre)
                rstock = bdd.OpenRecordset("select * from stockage_des where SDES_no_fse_associee=" & RSPtabdre(n), 4)
                If rstock.EOF And rstock.BOF Then
                Else
                    If rstock.Fields("sdes_code").Value > 0 Then
                        EV79DRE_Annul(rstock.Fields("sdes_code").Value)
                    End If
                End If
                rstock.Close()
                rstock = Nothing
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds a cancellation copy of a transmitted DRE. It checks that the record exists, is type 2
    ''' and has been transmitted. If another practitioner created it, the user must confirm. It then
    ''' duplicates it, resets its lot and transmission state, rewrites its 1321 groups and signs the
    ''' copy.
    ''' </summary>
    Public Sub EV79DRE_Annul(ByVal dre As Integer)
        Dim ssopr As New GroupeSV, certifie As Boolean
        Dim resultat As Integer, foncrendu As Integer, Laterre As String
        Dim nofse As Integer, objetrs As DAO.Recordset, prat As DAO.Recordset
        Dim listeoperation As String, Premierenregistrement As Integer
        ' The current practitioner row supplies noidentfac for the ownership check against
        ' sdes_ident_ps.
        prat = bdd.OpenRecordset("select * from praticien where idps =" & vbcartecps.identtableprat, 2)
        listeoperation = ""
        initnoufds()
        certifie = False
        Laterre = CStr(dre)
        objetrs = bdd.OpenRecordset("select * from stockage_des where sdes_code = " & Val(Laterre), 2)
        If objetrs.EOF Then
            MsgBox("ERREUR : La DRE numéro " & Val(Laterre) & " n'a pas été trouvée.", MsgBoxStyle.Exclamation, "TransCAM")
        Else
            If Mmain.NullDonneZero(objetrs.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                nofse = Mmain.NullDonneZero(objetrs.Fields("SDES_NO_FSE_ASSOCIEE"))
            Else
                nofse = Laterre
            End If
            certifie = False
            ' Answering No closes both recordsets and abandons the cancellation; Yes continues
            ' with certifie set.
            If objetrs.Fields("sdes_ident_ps").Value <> prat.Fields("noidentfac").Value Then
                If MsgBox("ATTENTION : Cette DRE a été créée par le praticien " & objetrs.Fields("sdes_ident_ps").Value _
                                & " (" & objetrs.Fields("sdes_nom_prat").Value & ")" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                              "Voulez-vous créer la DRE d'annulation ou de rectification en mode désynchronisé ?", _
                               MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, "TransCAM") = MsgBoxResult.No Then
                    objetrs.Close()
                    prat.Close()
                    Exit Sub
                End If
                certifie = True
            End If

            If objetrs.Fields("sdes_type_facture").Value <> 2 Then
                MsgBox("ERREUR : La facture numéro " & Val(Laterre) & " n'est pas une DRE.", MsgBoxStyle.Exclamation, "TransCAM")
            Else
                ' A nonzero DRE_RA_NE value in the FORCAGE_DEBUG section of the ini file lets an
                ' untransmitted DRE through.
                If objetrs.Fields("sdes_transmise").Value = False And GetPrivateProfileint("FORCAGE_DEBUG", "DRE_RA_NE", 0, tcecini) = 0 Then
                    MsgBox("ERREUR : La DRE numéro " & Val(Laterre) & " n'a pas été transmise.", MsgBoxStyle.Exclamation, "TransCAM")
                    objetrs.Close()
                    prat.Close()
                    Exit Sub
                End If
                ' The duplicate's sdes_code becomes resultat; zero means no copy was made, so the
                ' routine stops before editing anything.
                foncrendu = Stockage.DupliquerStockageversdegrade(bdd, "stockage", Val(Laterre), True, False)

                resultat = foncrendu
                If resultat = 0 Then
                    objetrs.Close()
                    prat.Close()
                    Exit Sub
                End If

                'Resigner la DRE en correction de l'annulation
                objetrs.Close()
                ' The copy is reopened as a dynaset so that its lot, transmission,
                ' acknowledgement, acceptance and association fields can be reset, leaving it
                ' unsigned with type G.
                objetrs = bdd.OpenRecordset("select * from stockage_des where sdes_code = " & resultat, 2)
                objetrs.Edit()
                objetrs.Fields("sdes_fse_signee").Value = False

                objetrs.Fields("sdes_regroup_lot").Value = ""
                objetrs.Fields("sdes_no_lot").Value = 0
                objetrs.Fields("sdes_trans_en_cours").Value = False
                objetrs.Fields("sdes_trans_demandee").Value = False
                objetrs.Fields("sdes_date_demande").Value = DBNull.Value

                objetrs.Fields("sdes_transmise").Value = False
                objetrs.Fields("sdes_date_trans").Value = DBNull.Value

                objetrs.Fields("sdes_arl").Value = False
                objetrs.Fields("sdes_date_arl").Value = DBNull.Value

                objetrs.Fields("sdes_acceptee").Value = False

                objetrs.Fields("sdes_transmise").Value = False

                objetrs.Fields("sdes_annulee").Value = False

                objetrs.Fields("sdes_ancien_no_lot").Value = DBNull.Value

                objetrs.Fields("sdes_no_dre_associee").Value = 0

                objetrs.Fields("sdes_no_facture_associee").Value = 0

                objetrs.Fields("SDES_TYPE_FSE").Value = "G"

                objetrs.Update()

                objetrs.Close()
                objetrs = Nothing
                ' Each SSV block of the copy is loaded into GroupeSV. Only groups of type 1321 are
                ' changed: field 3 becomes 16 spaces and field 4 keeps its first three characters
                ' and gets "2" as the fourth, so "ABCD" becomes "ABC2".
                objetrs = bdd.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & resultat, 2)
                While Not objetrs.EOF
                    ssopr.Buffer = objetrs.Fields("SFSE_SSVBLOC").Value
                    If ssopr.TypeDeGroupe = 1321 Then
                        ssopr(3) = Space(16)
                        ssopr(4) = Mid(ssopr(4), 1, 3) & "2" 'TypeActe test inversion
                        objetrs.Edit()
                        ' The rebuilt buffer is trimmed before it is stored back.
                        objetrs.Fields("SFSE_SSVBLOC").Value = Trim(ssopr.Buffer)
                        objetrs.Update()
                    End If
                    objetrs.MoveNext()
                End While

                'On signe la FSE
                objetrs.Close()
                objetrs = Nothing
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ' DoEvents lets the wait cursor appear before signing blocks the interface.
                Application.DoEvents()
                resultat = Stockage.SignerFSEStockee(bdd, "stockage", resultat)
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default


            End If
        End If
        ' objetrs is still open only on the not-found and not-a-DRE paths; the normal path has
        ' already released it.
        If Not objetrs Is Nothing Then objetrs.Close()
        prat.Close()
        prat = Nothing
    End Sub
End Class
