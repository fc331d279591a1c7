' Saves the current care sheet invoice through a fixed chain of checks, then signs the stored
' sheets, produces receipts, offers to delete the draft, shows an end message and saves prices.
' enregistrement_fse works on shared state, mainly Strfse.facfse and module-level variables. It
' first revalidates the ADR data, the patient, the invoice date and urgency third-party payment.
' It then runs the entry check, the pre-formatting verification and meffsee, stopping with False
' at the first negative result. Signing and the later steps run only after reglementpartiel
' succeeds, looping over sheets 1 to nombrefse.
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Module ssvfse

    ''' <summary>
    ''' Plain data holder pairing a quantity with per-unit amounts named base, amo, comp and mtm; no
    ''' logic is attached.
    ''' </summary>
    Public Class appel_1630
        Public quantite As Integer
        Public baseRembUnitaire As Double
        Public rembamoUnitaire As Double
        Public rembcompUnitaire As Double
        Public mtmUnitaire As Double
    End Class
    ''' <summary>
    ''' Fields declared with Dim in a Structure are public, so acte and coefficient are readable
    ''' from outside.
    ''' </summary>
    Public Structure questionentente
        Dim acte As String
        Dim coefficient As Single
    End Structure

    ''' <summary>
    ''' dateActe0 is ByRef because it may be rewritten to today's date. Returns False as soon as a
    ''' check, the formatting or reglementpartiel fails. A failed signature only offers a retry and
    ''' does not change the return value.
    ''' </summary>
    Public Function enregistrement_fse(ByRef dateActe0 As String, ByVal indiceSaisie As Short, ByVal montantPaye As String, ByRef timer_vitale As Timer) As Boolean
        Dim i, l As Object
        Dim res As Integer
        Dim nomrecu As String
        Dim nofic As Integer
        Dim il As Object
        Dim dep, lon As Object
        Dim tamponmessage, dossierrecu As String

        If Strfse.facfse.ident.avecAdr Then
            ' ADR results are kept for one day only. Example: queried yesterday at 09:00 and saved
            ' today at 09:01, so both ADR flags are cleared and piecejustif becomes "2".
            If dateInterrogationADR.AddDays(1).CompareTo(DateTime.Now) < 0 Then
                Strfse.facfse.ident.avecAdr = False
                Strfse.facfse.ident.avecAdrMutuelle = False
                Strfse.facfse.ident.cc.piecejustif = "2"
            End If
        End If
        ' benec = 0 means no patient was chosen and no card was read.
        If benec = 0 Then
            res = MsgBox("Il faut au moins choisir un patient" + vbLf + Chr(13) + "Ou bien lire une carte VITALE")
            enregistrement_fse = False
            Exit Function
        Else
            ' Cards under regime "09" are refused before anything is changed.
            If VITALE.assure.Fields(VITALE_CODE_REGIME) = "09" Then
                MsgBox("Les spécificités du régime 09 (Banque de France) ont disparu" + vbCrLf + "(bénéficiaires rattachés au régime des fonctionnaires)" + vbCrLf + "Vous ne pouvez pas facturer avec cette carte")
                Return False
            End If
        End If
        ' If either ini key equals 1, the invoice date is kept as entered; otherwise the empty
        ' Then branch falls through to the check that forces today's date.
        If (GetPrivateProfileint("general", "autoriserdatedifferente", 0, "tcsoin.ini") = 1) Or (GetPrivateProfileint("general", "encoursagrement", 0, "tcsoin.ini") = 1) Then
        Else
            ' The date is reset when it was never validated or falls on another day than today.
            If Strfse.facfse.ident.date_fse_ok = False Or Strfse.facfse.ident.datfse.ToString("dd/MM/yyyy") <> Now.ToString("dd/MM/yyyy") Then
                res = MsgBox("La date de la facture est modifiée par la date du jour : " & Now.ToString("dd/MM/yyyy"),, "ATTENTION")

                ' The act date follows only if it equalled the old invoice date, so an act date
                ' entered separately is left as is.
                If dateActe0 = Strfse.facfse.ident.datfse.ToString("dd/MM/yyyy") Then
                    dateActe0 = Now.ToString("dd/MM/yyyy")
                End If
                Strfse.facfse.ident.datfse = Now
            End If
        End If

        ' Urgency without AMO third-party payment: MsgBox returns 2 for Cancel, which aborts, and
        ' 6 for Yes, which enables it. No continues unchanged.
        If Strfse.facfse.ident.parcours_de_soins = Strfse.ParcoursDeSoin.choixurgence AndAlso Strfse.facfse.ident.tpAmo_b = False Then
            res = MsgBox("Acte effectué en urgence : vous pouvez faire du tiers payant." + vbCrLf + "Voulez-vous faire du tiers payant ?", MsgBoxStyle.YesNoCancel)
            If res = 2 Then
                Return False
            Else
                If res = 6 Then
                    Strfse.facfse.ident.tpAmo_b = True
                    Strfse.facfse.ident.tpamo = "O"
                    ' After switching to third-party payment, the parcours state, base rates and
                    ' totals are recomputed in this order, and only then redisplayed. The totals
                    ' use the regime "08" flag for work accidents.
                    interface_librairie.geretopparcours()
                    calculbasetauxremb()
                    calcultotfds(Strfse.facfse.ident.tpAmo_b, Strfse.facfse.ident.tpAmc_b, Strfse.facfse.ident.regime_accident_de_travail = "08")

                    interface_librairie.voirenregpartiel()
                End If
            End If
        End If

        Declarat.prescont.presta_Renamed = ""

        ' The card status is checked only for a valid sheet ("O") outside desynchronised mode.
        If Strfse.facfse.ident.fsevalid = "O" And Strfse.facfse.ident.mode_desynchro = False Then
            If verifierStatutCps() = False Then
                ' ce qui suis ne devrait rien faire car on est dans le cadre d'une lecture immatriculation
                ' mais la fonction verifierStatutCps n'a pas resussi a lire la carte.
                Return False
            End If
        End If
        Cursor.Current = Cursors.WaitCursor

        oklirevitale = 0
        oklirecps = 0

        ' concerneparcours ends True unless the parcours choice is choixnonconcerne; the first
        ' False assignment is always overwritten.
        Dim concerneparcours As Boolean
        If psconcerneparcours = True Then
            concerneparcours = False
            If Strfse.facfse.ident.parcours_de_soins = Strfse.ParcoursDeSoin.choixnonconcerne Then
                concerneparcours = False
            Else
                concerneparcours = True
            End If
            positionneparcourslignes(concerneparcours)
        End If

        ' For SMG sheets with a positive total, each linked prestation without qualifdep gets "L".
        ' The outer loop stops at the first empty entry line.
        If Strfse.facfse.ident.SMGfse = "O" Then
            If Strfse.facfse.ident.mttotsmg > 0! Then
                If Strfse.saisiefse(0).prestasaisie <> "" Then
                    For l = 0 To 200
                        If Strfse.saisiefse(l).prestasaisie = "" Then
                            Exit For
                        End If
                        For i = 0 To 200
                            ' The inner loop visits all 201 prestfac slots of the line, not only
                            ' those filled in.
                            If Trim(Strfse.facfse.prest(Strfse.saisiefse(l).prestfac(i)).qualifdep) = "" Then
                                Strfse.facfse.prest(Strfse.saisiefse(l).prestfac(i)).qualifdep = "L"
                            End If
                        Next i

                    Next l
                End If
            End If
        End If

        forclost = -1

        res = 0
        ' SP_LostFocus_lib returns True when the entry is wrong; res = -1 then skips verification
        ' and formatting.
        If SP_LostFocus_lib(Strfse.saisiefse(indiceSaisie).prestasaisie, DecSP1, NDecSP1, indiceSaisie) = True Then
            Cursor.Current = Cursors.Default
            MsgBox("Pas d'enregistrement possible : saisie actes incorrecte")
            res = -1
        End If
        If res >= 0 Then
            ' The verification receives the invoice date as a dd/MM/yyyy string. On success,
            ' chgdetfds runs before the parcours recomputation, and the meffsee result decides
            ' whether saving goes on.
            If verifier_fse_avant_mise_en_forme(timer_vitale, Strfse.facfse.ident.datfse.ToString("dd/MM/yyyy")) = True Then
                Cursor.Current = Cursors.WaitCursor
                chgdetfds(indiceSaisie)
                If psconcerneparcours = True Then
                    interface_librairie.gereaffichageparcours(0, False)
                    interface_librairie.geretopparcours()
                    calculbasetauxremb()
                    calcultotfds(Strfse.facfse.ident.tpAmo_b, Strfse.facfse.ident.tpAmc_b, Strfse.facfse.ident.regime_accident_de_travail = "08")
                    interface_librairie.voirenregpartiel()
                End If
                res = meffsee()
            Else
                res = -1
            End If
        End If
        ' Cleared whatever the outcome, before the early exit.
        dernieremiseenforme = False
        If res < 0 Then
            Cursor.Current = Cursors.Default
            enregistrement_fse = False
            Exit Function
        End If
        Cursor.Current = Cursors.WaitCursor
        ' The settlement result is stored in the shared res through CShort; a negative value stops
        ' the save.
        structures_publiques_librairie.res = CShort(interface_librairie.reglementpartiel())
        If structures_publiques_librairie.res < 0 Then
            Cursor.Current = Cursors.Default
            enregistrement_fse = False
            Exit Function
        End If
        '*****************************************************
        'signer les FSE du traitement
        If Strfse.facfse.ident.mode_normal Or Strfse.facfse.ident.mode_desynchro Then
            Cursor.Current = Cursors.WaitCursor
            ' Each sheet is signed from the "stockage" store. Archiving runs for any nonzero sheet
            ' number before the signature result is checked. Answering Yes jumps back to
            ' resesayeFSE and signs the same sheet again.
            For indicefse = 1 To nombrefse
resesayeFSE:
                Dim sig As Object = SignerFSEStockee(bdd, "stockage", Strfse.facfse.ident.nofse(indicefse))
                If Strfse.facfse.ident.nofse(indicefse) Then
                    STS_ArchiverGroupes(CInt(Strfse.facfse.ident.nofse(indicefse)))
                End If
                If Not sig Then
                    Cursor.Current = Cursors.Default
                    res = MsgBox("Signature impossible pour la Feuille de soins " & Str(Strfse.facfse.ident.nofse(indicefse)) & " Voulez-vous réessayer ?", MsgBoxStyle.YesNo Or  _
                        MsgBoxStyle.Critical)
                    If res = vbYes Then
                        GoTo resesayeFSE
                    End If
                End If
            Next indicefse
        End If
        '*****************************************************
        'traiter en recu pour les fse payees partiellement ou totalement

        If Strfse.facfse.ident.mttotal > 0.0# Then
            ' Receipts are handled only when the total is above zero. oprecu defaults to 2: 0
            ' edits, 1 asks, 2 generates without editing, 3 uses edit_rtf_direct.
            For indicefse = 1 To nombrefse
                il = GetPrivateProfileint("options", "oprecu", 2, tcecini)
                Select Case il
                    Case 0
                        edit_rtf(False, "modlrecu.rtf", My.Application.Info.DirectoryPath & "\recu.rtf")
                    Case 1
                        Cursor.Current = Cursors.Default
                        res = MsgBox("Voulez-vous éditer un reçu pour la feuille de soins " & Str(Strfse.facfse.ident.nofse(indicefse)) & " ?", MsgBoxStyle.YesNo)
                        If res = vbYes Then
                            edit_rtf(False, "modlrecu.rtf", My.Application.Info.DirectoryPath & "\recu.rtf")
                        Else
                            non_edit_rtf("modlrecu.rtf", My.Application.Info.DirectoryPath & "\recu.rtf")
                        End If
                    Case 2
                        non_edit_rtf("modlrecu.rtf", My.Application.Info.DirectoryPath & "\recu.rtf")
                    Case 3
                        edit_rtf_direct(False, "modlrecu.rtf", My.Application.Info.DirectoryPath & "\recu.rtf")
                End Select

                ' The copy is kept only when the receipt was not edited interactively: modes 2 and
                ' 3, or mode 1 answered No. Mode 0 never saves a copy.
                If il = 3 Or il = 2 Or (il = 1 And res <> vbYes) Then
                    If GetPrivateProfileint("options", "sauvegarderecu", 0, tcecini) = 1 Then
                        nomrecu = Space(255)
                        ' The API writes into the 255-space buffer and returns the length copied,
                        ' so Left keeps only the path. A trailing backslash is added, for example
                        ' "D:\recus" becomes "D:\recus\".
                        dep = GetPrivateProfileString("options", "cheminsauvegarderecu", My.Application.Info.DirectoryPath & "\factures\", nomrecu, 250, tcecini)
                        dossierrecu = VB.Left(nomrecu, dep)
                        If VB.Right(dossierrecu, 1) <> "\" Then
                            dossierrecu = dossierrecu & "\"
                        End If
                        ' Copying needs both recu.rtf and the target folder to exist. Sheet 42 is
                        ' saved as fse000042.rtf.
                        If (Dir(My.Application.Info.DirectoryPath & "\recu.rtf") <> "") And (Dir(dossierrecu, FileAttribute.Directory) <> "") Then
                            FileCopy(My.Application.Info.DirectoryPath & "\recu.rtf", dossierrecu & "fse" & VB6.Format(Strfse.facfse.ident.nofse(indicefse), "000000") & ".rtf")
                        End If
                    End If
                End If
            Next
        End If
        If gestionbrouillon Then
            nofic = interface_librairie.getIdentifiantPatientCourantBase()
            ' A patient id of 0 or less skips the draft lookup. EOF and BOF both True means no
            ' draft row for this practitioner and patient; 6 is the Yes answer.
            If nofic > 0 Then
                sqlstr = "select * from " & ractable & "_DES where SDES_code_praticien=" & Trim(identtableprat) & " and SDES_nopatient=" & nofic & ""
                rsbr = base_brouillon.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If Not (rsbr.EOF And rsbr.BOF) Then
                    res = MsgBox("Suppression de la feuille en préparation dans le brouillon ?", MsgBoxStyle.YesNo)
                    If res = 6 Then
                        suppression_brouillon()
                    End If
                End If
            End If
        End If

        pMontantEnregistreCB = montantPaye ' doit etre renseigne seulement au moment du passage du RC

        ' Any nonzero opapfse shows the end message. The default card-return text applies only
        ' with a reader and a valid sheet.
        If GetPrivateProfileint("options", "opapfse", 0, tcecini) Then
            tamponmessage = Space(255)
            If Not pasdelecteur And Strfse.facfse.ident.fsevalid = "O" Then
                dep = GetPrivateProfileString("general", "messagefin", "Vous pouvez rendre la carte VITALE à votre patient.", tamponmessage, 250, tcecini)
            Else
                dep = GetPrivateProfileString("general", "messagefin", "", tamponmessage, 250, tcecini)
            End If
            ' dep is the length returned by the API; with 0 the message tail stays empty.
            If dep > 0 Then
                lon = Left(tamponmessage, dep)
            Else
                lon = ""
            End If
            Cursor.Current = Cursors.Default
            Dim Lastword As String
            ' Str puts a leading space before positive numbers. Sheets 12 and 13 give "La création
            ' des feuilles de soins  12   13  ".
            If nombrefse = 1 Then
                Lastword = "La création de la feuille de soins "
            Else
                Lastword = "La création des feuilles de soins "
            End If
            For indicefse = 1 To nombrefse
                Lastword = Lastword & Str(Strfse.facfse.ident.nofse(indicefse)) & "  "
            Next

            MsgBox(Lastword & vbLf & Chr(13) & "est terminée." & vbLf & Chr(13) & vbLf & Chr(13) & lon)
        End If
        '*****************************************************
        'Sauvegarder le Prix ixranix en base
        ' avant chaque fse
        For indicefse = 1 To nombrefse
            ' Called once for each sheet, with no argument telling which sheet.
            interface_librairie.savprixixranix()
        Next
        Return True
    End Function
End Module
