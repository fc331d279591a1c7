''' <summary>
''' Manages stored claims, which are stockage_DES header rows with their stockage_FSE SSV blocks,
''' through the shared DAO database bdd. It clears the in-transmission flag, builds cancellation
''' DREs, signs or secures a claim together with its linked FSE or DRE, cancels, restores or deletes
''' claims, and exports or filters them by block content. SignerFSEUnique and supprimerFSE work on
''' the module-level recordset rsfse, which must already be open and hold the target SDES_CODE,
''' because both position it with FindFirst before reading it. EV79genererDREannulation feeds each
''' matching storage code into EV79DRE_Annul, which copies that DRE into a new type G storage and
''' signs the copy straight away. fseOkConvention2016 is the per-block test that the advanced filter
''' applies to every unsigned block, and exportFSE_CSV reads the same block groups to write one CSV
''' line.
''' </summary>
Module mGestionFse

    ''' <summary>
    ''' Clears SDES_TRANS_EN_COURS on every storage row where it is set, so that no claim stays
    ''' marked as currently being transmitted.
    ''' </summary>
    Public Sub miseAJourTransEnCours()
        Dim rs As DAO.Recordset
        Dim valData As Integer
        Dim sChaine As String
        Dim sSection As String
        Dim valInterval As Integer
        Dim i As Integer
        Dim nbessais As Integer
        Dim essais As Integer
        Dim sconflit As Boolean

        ' The dynaset selects only flagged rows, so setting each one to False walks the whole set
        ' exactly once.
        rs = bdd.OpenRecordset("select SDES_TRANS_EN_COURS from stockage_DES where SDES_TRANS_EN_COURS = true", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbSeeChanges)

        ' Each debug message is written only when the INI key options/debuglog reads 1, and the
        ' key is read again before every message.
        sSection = "options"
        sChaine = "debuglog"
        valData = GetPrivateProfileint(sSection, sChaine, Nothing, tcecini)
        If valData = 1 Then
            sChaine = "Envoyerfseselection : apres selection trans en cours"
            Log(sChaine)
        End If

        ' On a freshly opened DAO dynaset, RecordCount is 0 only when no row matched, so here it
        ' serves as an emptiness test rather than a full count.
        If rs.RecordCount > 0 Then
            sChaine = "options"
            sSection = "debuglog"
            ' The two variables are filled the other way round here, but the call still reads
            ' section options and key debuglog.
            valData = GetPrivateProfileint(sChaine, sSection, Nothing, tcecini)
            If valData = 1 Then
                sSection = "Envoyerfseselection : avant update trans en cours"
                Log(sSection)
            End If
            While Not rs.EOF
                rs.Edit()
                rs.Fields("SDES_TRANS_EN_COURS").Value = False
                ' Because Force is False, DAO fails the update instead of overwriting it when
                ' another user has changed the row since it was read.
                rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                rs.MoveNext()
            End While

            sSection = "options"
            sChaine = "debuglog"
            valData = GetPrivateProfileint(sSection, sChaine, Nothing, tcecini)
            If valData = 1 Then
                sChaine = "Envoyerfseselection : apres update trans en cours"
                Log(sChaine)
            End If
            ' DBEngine.Idle lets the DAO engine complete pending tasks before the recordset is
            ' closed.
            DAODBEngine_definst.Idle()
            sSection = "options"
            sChaine = "debuglog"
            valData = GetPrivateProfileint(sSection, sChaine, Nothing, tcecini)
            If valData = 1 Then
                sSection = "Envoyerfseselection : apres idle"
                Log(sSection)
            End If
        End If

        rs.Close()
        rs = Nothing
    End Sub

    Sub EV79genererDREannulation()
        ' Nothing happens unless rsp_dre_annulation_a_generer is set. Each entry of
        ' rsp_courant.RSPtabdre is then looked up as a linked FSE number.
        If rsp_dre_annulation_a_generer Then
            Dim i As Integer
            Dim rs As DAO.Recordset
            ' UBound of an empty array is -1, so no pass runs. Each entry is concatenated into the
            ' SQL as it stands, so it must be numeric.
            For i = 0 To UBound(rsp_courant.RSPtabdre)
                rs = bdd.OpenRecordset("select * from stockage_des where SDES_no_fse_associee=" & rsp_courant.RSPtabdre(i), DAO.RecordsetTypeEnum.dbOpenSnapshot)
                ' Only the first matching row is used, and a code of 0 or less is ignored.
                If Not (rs.EOF And rs.BOF) Then
                    If rs.Fields("sdes_code").Value > 0 Then _
                        Call EV79DRE_Annul(rs.Fields("sdes_code").Value) ' Comparé à T24 le 04/03/2016
                End If
                rs.Close()
                rs = Nothing
            Next
        End If
    End Sub

    'EV79 : Génération des demandes de rectifications et d'annulation de noemie
    Public Sub EV79DRE_Annul(ByVal dre As Integer) ' Comparé à T24 le 04/03/2016
        ' Builds a cancellation copy of a transmitted DRE and signs it. The copy is a new storage
        ' of type G with its transmission state cleared and its 1321 group blocks rewritten. Every
        ' early return closes both recordsets first.
        Dim rs As DAO.Recordset
        Dim rsident As DAO.Recordset
        Dim sdre As String
        Dim dreAnnulReplaceIdent As Integer
        Dim exportFSEGroupeSV As New GroupeSV
        Dim codeStockAnnul As Integer
        Dim modeAnnulationExceptionnel As Boolean
        Dim dos As String

        ' rsident is the current practitioner's row, found through the card's identtableprat. Its
        ' noidentfac is compared below with the identifier of the practitioner who created the
        ' DRE.
        rsident = bdd.OpenRecordset("select * from praticien where idps =" & structures_publiques_cps.identtableprat, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Recherche les index des champs
        Call initnoufds()
        sdre = dre

        ' Val turns the string back into a number. If no DRE has that code, the user sees a
        ' message and the method stops.
        rs = bdd.OpenRecordset("select * from stockage_des where sdes_code = " & Val(sdre) & "", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs.EOF Then
            MsgBox("ERREUR : La DRE numéro " & Val(sdre) & " n'a pas été trouvée.", vbExclamation Or vbOKOnly, "TransCAM")
            rs.Close()
            rsident.Close()
            Exit Sub
        End If

        ' Pour la la DRE d'annulation, il faut remplacer l'identifiant du médecin (Sauf si l'utilisateur le demande de facon interactive au cas par cas)
        If NullDonneZero(rs.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
            dreAnnulReplaceIdent = NullDonneZero(rs.Fields("SDES_NO_FSE_ASSOCIEE"))
        Else
            dreAnnulReplaceIdent = sdre
        End If
        ' Because of OrElse, the question appears only when the DRE's creator differs from the
        ' current practitioner. Any answer other than No continues in desynchronised mode. No
        ' skips all the work, and the method only closes its recordsets.
        If rs.Fields("sdes_ident_ps").Value = rsident.Fields("noidentfac").Value OrElse MsgBox("ATTENTION : Cette DRE a été créée par le praticien " & rs.Fields("sdes_ident_ps").Value & " (" & rs.Fields("sdes_nom_prat").Value & ")" & vbCrLf & vbCrLf & "Voulez-vous créer la DRE d'annulation ou de rectification en mode désynchronisé ?", vbQuestion Or vbYesNo Or vbCritical, "TransCAM") <> vbNo Then
            ' Only an invoice of type 2 is handled as a DRE; any other type is refused.
            If rs.Fields("sdes_type_facture").Value <> 2 Then
                MsgBox("ERREUR : La facture numéro " & Val(sdre) & " n'est pas une DRE.", vbExclamation Or vbOKOnly, "TransCAM")
                rs.Close()
                rsident.Close()
                Exit Sub
            End If

            ' A DRE must have been transmitted before it can be cancelled, unless the INI key
            ' FORCAGE_DEBUG/DRE_RA_NE is non-zero, which lifts this check.
            If (rs.Fields("sdes_transmise").Value = False) And (GetPrivateProfileint("FORCAGE_DEBUG", "DRE_RA_NE", 0, tcecini) = 0) Then
                MsgBox("ERREUR : La DRE numéro " & Val(sdre) & " n'a pas été transmise.", vbExclamation Or vbOKOnly, "TransCAM")
                rs.Close()
                rsident.Close()
                Exit Sub
            End If

            ' Passe en mode exceptionnel : on supprime les informations de paiement
            ' Ceci pour empécher que l'assurance maladie exige un justificatif
            rs.Close()
            ' Setting rs to Nothing stops the final cleanup from closing it a second time when no
            ' copy is created.
            rs = Nothing
            ' The DRE is copied into a new storage whose code is returned. A result of 0 skips
            ' everything that follows.
            codeStockAnnul = DupliquerStockageversdegrade(bdd, "stockage", Val(sdre), True, False)


            If codeStockAnnul <> 0 Then
                rs = bdd.OpenRecordset("select * from stockage_des where sdes_code = " & codeStockAnnul, DAO.RecordsetTypeEnum.dbOpenDynaset)
                ' The copy starts clean: unsigned, outside any lot, not requested, transmitted,
                ' acknowledged, accepted or cancelled, and not linked to any DRE or invoice. It
                ' therefore goes through the whole transmission cycle as a new claim.
                rs.Edit()
                rs.Fields("sdes_fse_signee").Value = False
                rs.Fields("sdes_regroup_lot").Value = ""
                rs.Fields("sdes_no_lot").Value = 0
                rs.Fields("sdes_trans_en_cours").Value = False
                rs.Fields("sdes_trans_demandee").Value = False
                rs.Fields("sdes_date_demande").Value = System.DBNull.Value
                rs.Fields("sdes_transmise").Value = False
                rs.Fields("sdes_date_trans").Value = System.DBNull.Value
                rs.Fields("sdes_arl").Value = False
                rs.Fields("sdes_date_arl").Value = System.DBNull.Value
                rs.Fields("sdes_acceptee").Value = False
                rs.Fields("sdes_transmise").Value = False
                rs.Fields("sdes_annulee").Value = False
                rs.Fields("sdes_ancien_no_lot").Value = System.DBNull.Value
                rs.Fields("sdes_no_dre_associee").Value = 0
                rs.Fields("sdes_no_facture_associee").Value = 0
                ' Il reste cette facture à signer avant de la télétransmettre
                rs.Fields("SDES_TYPE_FSE").Value = "G"
                rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                rs.Close()
                rs = Nothing

                ' Modifie les entêtes pour dire qu'il n'y a pas de facture d'origine
                rs = bdd.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & codeStockAnnul, DAO.RecordsetTypeEnum.dbOpenDynaset)
                ' Every block of the copy is read, but only group 1321 is rewritten.
                While Not rs.EOF

                    exportFSEGroupeSV.Buffer = rs.Fields("SFSE_SSVBLOC").Value
                    If exportFSEGroupeSV.TypeDeGroupe = 1321 Then
                        ' Field 3 is blanked to 16 spaces. Field 4 keeps its first three
                        ' characters and gets 2 appended, so for example "1230" becomes "1232".
                        exportFSEGroupeSV(3) = New String(" "c, 16)
                        exportFSEGroupeSV(4) = Mid(exportFSEGroupeSV(4), 1, 3) & "2" ' Code annulation
                        rs.Edit()
                        ' Trim removes leading and trailing spaces from the rebuilt buffer before
                        ' it is stored.
                        rs.Fields("SFSE_SSVBLOC").Value = Trim(exportFSEGroupeSV.Buffer)
                        rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                    End If
                    rs.MoveNext()
                End While
                rs.Close()
                rs = Nothing
                ' The wait cursor is set and DoEvents lets the window repaint before the blocking
                ' signing call. The default cursor is restored afterwards.
                Cursor.Current = Cursors.WaitCursor
                Application.DoEvents()
                ' The copy is signed here at once. Otherwise SignerFSEUnique would treat its type
                ' G as still waiting to be signed.
                Call SignerFSEStockee(bdd, "stockage", codeStockAnnul)
                Cursor.Current = Cursors.Default
            End If

        End If ' demande de création (en mode dégradé)
        ' rs is still open only when the user answered No at the creator check. Every other path
        ' reaching this point has already closed it and set it to Nothing.
        If Not rs Is Nothing Then rs.Close()
        rsident.Close()
    End Sub

    ''' <summary>
    ''' Signe la facture indiquée ainsi que sa facture associée (FSE ou DRE).
    ''' <para></para>
    ''' Pour une facture désynchronisée, propose aussi de sécuriser les autres
    ''' factures désynchronisées du même praticien.
    ''' </summary>
    ''' <param name="idFse">Clé primaire du stockage.</param>
    ''' <param name="proposerSignerToutes">Propose de traiter les autres factures
    ''' désynchronisées du praticien.</param>
    Public Function SignerFSEUnique(ByVal idFse As Integer, ByVal proposerSignerToutes As Boolean) As Short ' Comparé à T24 le 04/03/2016
        Dim codeDreAssocieOuFse As Integer
        Dim numFseEnCours As Integer
        Dim execinsertgroupesv As Boolean
        Dim typefact As String
        Dim rs As DAO.Recordset
        Dim i As Integer
        Dim strEnonce As String
        Dim strTitre As String
        Dim strMessage As Object
        Dim nSignatureOK As Boolean
        Dim autreOK As Boolean
        Dim rsautres As DAO.Recordset
        Dim sreq As String
        Dim nTempoSignatureFse As Integer
        Dim sSection As String
        Dim sChaine As String

        ' Any runtime error jumps to errsignerfse, which reports it and returns 0. The Short
        ' result is 0 on failure, and the True assigned on success converts to -1. rsfse must
        ' already contain idFse, since FindFirst below only positions it.
        On Error GoTo errsignerfse

        ' MODE DE FONCTIONNMENT : SIGNER la TLA PUIS CEUX CLAIR DE LA TLA
        ' PUIS CEUX DEGRADE DE LA TLA

        ' Les données sont ré-ouvertes après la GESTION DES RJ : cet appel a pour seul objectif de se positionner sur la fse traitée actuellement
        rsfse.FindFirst("SDES_CODE = " & Format(idFse, "0"))

        'Si Carte vitale, tester la validite de la carte vitale :
        'Ne teste que pour un source dégradée

        Dim formerTypeOK As Boolean = False

        ' Stage one: a signed claim of type D is secured rather than signed. Its linked claim is
        ' then secured the same way if it is also signed and of type D. The link comes from
        ' SDES_NO_FSE_ASSOCIEE, and from SDES_NO_DRE_ASSOCIEE only when the first is null or zero.
        If rsfse.Fields("SDES_FSE_SIGNEE").Value And rsfse.Fields("SDES_TYPE_FSE").Value = "D" Then
            ' déterminer s'il existe une facture d'origine"
            numFseEnCours = rsfse.Fields("SDES_CODE").Value
            typefact = "D"
            execinsertgroupesv = False
            formerTypeOK = SecuriserFactureStockee(bdd, "stockage", rsfse.Fields("SDES_CODE").Value)
            If formerTypeOK Then
                ' From here on, numFseEnCours names the linked claim, so a failure below is
                ' reported under that claim's number. With no link it stays 0, which is never
                ' reported because formerTypeOK is then True.
                numFseEnCours = 0
                If NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                    numFseEnCours = NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE"))
                Else
                    If NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                        numFseEnCours = NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE"))
                    End If
                End If
                If numFseEnCours <> 0 Then
                    rs = bdd.OpenRecordset("select SDES_CODE, SDES_TYPE_FSE, SDES_FSE_SIGNEE from Stockage_DES where SDES_CODE=" & numFseEnCours, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If Not rs.EOF Then
                        ' A linked claim that is not both signed and of type D is left alone, and
                        ' formerTypeOK keeps the main claim's result.
                        If rs.Fields("SDES_FSE_SIGNEE").Value And rs.Fields("SDES_TYPE_FSE").Value = "D" Then
                            formerTypeOK = SecuriserFactureStockee(bdd, "stockage", numFseEnCours)
                        End If
                    End If
                    rs.Close()
                    rs = Nothing
                End If

                ' Each other signed D claim of the same practitioner is secured, followed by its
                ' linked claim. Their results do not change the outcome reported for this claim.
                If proposerSignerToutes Then
                    Dim sselect As String
                    ' Str puts a leading space before a positive number, so Trim is needed before
                    ' the value goes into the SQL.
                    sselect = "select * from Stockage_DES where SDES_FSE_SIGNEE=true AND SDES_TYPE_FSE='D' AND SDES_CODE_PRATICIEN=" & Trim(Str(rsfse.Fields("SDES_CODE_PRATICIEN").Value))
                    rsautres = bdd.OpenRecordset(sselect, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    ' The question is asked whenever at least one row matches. EOF and BOF both
                    ' True means the set is empty.
                    If Not (rsautres.EOF And rsautres.BOF) Then
                        strEnonce = "Il existe d'autres factures désynchronisées non signées" + vbCrLf + "Voulez-vous les signer maintenant ?"
                        If MsgBox(strEnonce, MsgBoxStyle.YesNo, "TransCAM") = MsgBoxResult.Yes Then
                            While Not rsautres.EOF

                                ' Lecture de la tempo entre 2 signatures de FSE
                                sSection = "general"
                                sChaine = "tempoSignatureFseMs"
                                ' The pause in milliseconds is read again for each claim. A value
                                ' of 0 or less, including a missing key, means no pause.
                                nTempoSignatureFse = GetPrivateProfileint(sSection, sChaine, Nothing, tcecini)
                                'attente tempo
                                If nTempoSignatureFse > 0 Then
                                    Threading.Thread.Sleep(nTempoSignatureFse)
                                End If


                                ' numFseEnCours is reused for each batch claim and its link, so
                                ' after the loop it holds the last number processed here.
                                numFseEnCours = rsautres.Fields("SDES_CODE").Value
                                autreOK = SecuriserFactureStockee(bdd, "stockage", rsautres.Fields("SDES_CODE").Value)
                                If autreOK Then
                                    numFseEnCours = 0
                                    If NullDonneZero(rsautres.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                                        numFseEnCours = NullDonneZero(rsautres.Fields("SDES_NO_FSE_ASSOCIEE"))
                                    Else
                                        If NullDonneZero(rsautres.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                                            numFseEnCours = NullDonneZero(rsautres.Fields("SDES_NO_DRE_ASSOCIEE"))
                                        End If
                                    End If
                                    If numFseEnCours <> 0 Then
                                        rs = bdd.OpenRecordset("select SDES_CODE, SDES_TYPE_FSE, SDES_FSE_SIGNEE from Stockage_DES where SDES_CODE=" & numFseEnCours, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                                        If Not rs.EOF Then
                                            If rs.Fields("SDES_FSE_SIGNEE").Value And rs.Fields("SDES_TYPE_FSE").Value = "D" Then
                                                autreOK = SecuriserFactureStockee(bdd, "stockage", numFseEnCours)
                                            End If
                                        End If
                                        rs.Close()
                                        rs = Nothing
                                    End If
                                End If
                                rsautres.MoveNext()
                            End While
                        End If
                    End If
                    rsautres.Close()
                    rsautres = Nothing
                End If
            End If
        End If

        ' Etape 3
        If rsfse.Fields("SDES_FSE_SIGNEE").Value = 0 And (rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "G") Then

            ' Stage three: an unsigned claim of type E, I, S or G is signed, and a non-zero result
            ' from SignerFSEStockee counts as success. Its linked claim is then signed only if it
            ' is still unsigned, whatever its type. A claim that matches neither stage leaves
            ' formerTypeOK False. For example, a signed claim of type E is reported as not signed
            ' with number 0.
            numFseEnCours = rsfse.Fields("SDES_CODE").Value

            formerTypeOK = (SignerFSEStockee(bdd, "stockage", rsfse.Fields("SDES_CODE").Value) <> 0)
            If formerTypeOK Then
                numFseEnCours = 0
                If NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                    numFseEnCours = NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE"))
                Else
                    If NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                        numFseEnCours = NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE"))
                    End If
                End If
                If numFseEnCours <> 0 Then
                    rs = bdd.OpenRecordset("select SDES_FSE_SIGNEE from Stockage_DES where SDES_CODE=" & numFseEnCours, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If Not rs.EOF Then
                        If Not rs.Fields("SDES_FSE_SIGNEE").Value Then
                            formerTypeOK = (SignerFSEStockee(bdd, "stockage", numFseEnCours) <> 0)
                        End If
                    End If
                    rs.Close()
                    rs = Nothing
                End If
            End If
        End If

        ' Example: claim 120 of type D is secured, and its linked FSE 118 is signed and of type D
        ' but fails to be secured. formerTypeOK is then False and the message names 118.
        If Not formerTypeOK Then ' Sauf cas ou fse = personne physique
            strEnonce = "La facture N° " & numFseEnCours & " n'a pas été signée."
            strTitre = "TransCAM"
            strMessage = MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly
            MsgBox(strEnonce, strMessage, strTitre)
            SignerFSEUnique = False
            Exit Function
        Else
            ' La feuille de soins est signée
            ' Elle peut être transmise
            SignerFSEUnique = True
        End If
        Exit Function

errsignerfse:
        ' erreur receives a fixed text, and the function then returns 0 just like an ordinary
        ' failure.
        erreur("Impossible de signer la facture")
        SignerFSEUnique = 0
        Exit Function
    End Function

    ''' <summary>
    ''' Writes one CSV line for storage numFse to outStream, built from its unsigned stockage_FSE
    ''' blocks, and returns True once the line is written. DAO and stream errors reach the caller.
    ''' The stream is neither rewound nor closed, so lines for several claims can be appended one
    ''' after another.
    ''' </summary>
    Public Function exportFSE_CSV(numFse As Integer, ByRef outStream As IO.Stream) As Boolean
        Dim sqldre As String = "select * from stockage_DES where SDES_CODE = " & numFse
        Dim rsdre As DAO.Recordset = bdd.OpenRecordset(sqldre)

        ' Blocks are read in SFSE_CODE order. When a group repeats, the last one wins for the
        ' single-value columns, while acts keep their stored order.
        Dim sqlfse As String = "select * from stockage_FSE where (SFSE_SIGNEE = false AND SFSE_CODE_STOCK = " & numFse & ") order by SFSE_CODE"

        Dim rsfse As DAO.Recordset = bdd.OpenRecordset(sqlfse)

        Dim idPharma As String = ""
        Dim idPatient As String = ""
        Dim RattUrssaf As String = ""
        Dim identifiantPS As String = ""
        Dim nomPrenomPS As String = ""
        Dim nirAyantDroit As String = ""
        Dim rangNaissance As String = ""
        Dim regime As String = ""
        Dim caisse As String = ""
        Dim centre As String = ""

        ' Each tPresta entry takes its act code and date from one 1610 block.
        Dim listActesInBloc1130 As New List(Of structures_publiques_fse.tPresta) 'contient des couples (code acte, date acte)


        Dim ssvBloc As SSVBloc
        While Not rsfse.EOF
            ' Fields are picked by their position within each group.
            ssvBloc = SSVBuffer2Bloc(rsfse.Fields("sfse_ssvbloc").Value)
            If ssvBloc.Type = "1110" Then
                idPharma = ssvBloc.Fields(0)
                idPatient = ssvBloc.Fields(2)
            ElseIf ssvBloc.Type = "1130" Then
                ' The two fields are joined without a separator. The result fills its own column
                ' and also stands in for the billing PS identifier.
                RattUrssaf = ssvBloc.Fields(1) + ssvBloc.Fields(2)
                nirAyantDroit = ssvBloc.Fields(3)
                rangNaissance = ssvBloc.Fields(4)
            ElseIf ssvBloc.Type = "1160" Then
                identifiantPS = ssvBloc.Fields(0) + ssvBloc.Fields(1)
            ElseIf ssvBloc.Type = "1310" Then
                regime = ssvBloc.Fields(0)
                caisse = ssvBloc.Fields(1)
                centre = ssvBloc.Fields(2)
            ElseIf ssvBloc.Type = "1610" Then
                Dim acte As New structures_publiques_fse.tPresta
                acte.codePresta = ssvBloc.Fields(3)
                acte.dateActe = ssvBloc.Fields(1)
                listActesInBloc1130.Add(acte)
            End If
            rsfse.MoveNext()
        End While

        ' With no 1160 block, the billing PS column repeats the 1130 value instead of staying
        ' empty.
        If identifiantPS.Length = 0 Then
            identifiantPS = RattUrssaf
        End If


        'on ecrit une ligne (si on veut ajouter d'autres informations, il faut les mettre a la fin sinon les indices sont moches)
        'pour ouvrir dans ex preferer utiliser des ; plutot que des virgules

        Dim ligne As String = idPharma ' Identifiant pharmacien AVEC code clef
        ligne &= "," & idPatient 'identifiant patient par le pharmacien AVEC code contrôle
        ligne &= "," & RattUrssaf 'identifiant médecin traitant AVEC code cqlef
        ligne &= "," & identifiantPS 'identifiant du PS facturant
        ligne &= "," & nirAyantDroit ' NIR Ayant droit SANS CLEF (le numéro que l'on trouve sur la carte vitale
        ligne &= "," & rangNaissance ' Rang naissance (0 = inconnu 1 = premier 2 = deuxieme ...
        ligne &= "," & regime
        ligne &= "," & caisse
        ligne &= "," & centre

        Dim i As Integer
        For i = 0 To listActesInBloc1130.Count - 1
            ligne &= "," & listActesInBloc1130(i).codePresta  'AVRIL 2016 - Suite avenant convention 2016
            ligne &= "," & getActeAnonymise(listActesInBloc1130(i).codePresta) 'acte anonymisé
            ligne &= "," & listActesInBloc1130(i).dateActe ' date actes
        Next

        ' ASCII encoding replaces each non-ASCII character, such as an accented letter, with "?".
        ' The line ends with CRLF.
        Dim data() As Byte = Text.Encoding.ASCII.GetBytes(ligne & vbCrLf)
        outStream.Write(data, 0, data.Length)

        rsdre.Close()
        rsdre = Nothing
        rsfse.Close()
        rsfse = Nothing

        Return True
    End Function
    'renvoit:
    'vrai si traitement effectue

    Public Function supprimerFSE(numFse As Integer, ByRef traitementManuel As Boolean) As Boolean
        ' Positions rsfse on numFse, then does one of four things: confirms manual processing,
        ' restores a cancelled claim, cancels a signed one, or deletes an unsigned one together
        ' with its linked claim. traitementManuel is True only when manual processing was
        ' confirmed. The result is False whenever the user declines.
        traitementManuel = False
        ' Les données sont ré-ouvertes après la GESTION DES RJ : cet appel a pour seul objectif de se positionner sur la fse traitée actuellement
        rsfse.FindFirst("SDES_CODE = " & Format(numFse, "0"))


        ' ATTENTION, seules des fses spéciales peuvent être annulées
        If rsfse.Fields("SDES_ARL").Value And Not rsfse.Fields("SDES_ANNULEE").Value And Not rsfse.Fields("SDES_ACCEPTEE").Value And Not rsfse.Fields("SDES_ATRAITERMAN").Value And Not rsfse.Fields("SDES_TRAITEMAN").Value And RecupEtatLot(bdd, rsfse.Fields("sdes_no_lot").Value) = EtatLot.ETATLOT_ARLRECU Then
            rsfse.Edit()
            rsfse.Fields("SDES_ANNULEE").Value = True
            rsfse.Fields("SDES_ATRAITERMAN").Value = True
            rsfse.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
        End If

        Dim titre As Object
        Dim messageBoite As Object
        Dim texteBoite As Object
        Dim reponse As Object
        Dim rstr As DAO.Recordset

        ' A cancelled claim is never deleted here; it is only printed, closed out or restored.
        If rsfse.Fields("SDES_ANNULEE").Value Then
            ' A claim already processed by hand is only printed again. The method then leaves
            ' through Exit Function and returns False.
            If rsfse.Fields("SDES_TRAITEMAN").Value Then
                TransImpressionTraitementManuel(rsfse.Fields("SDES_CODE").Value, 0)
            Else

                If rsfse.Fields("SDES_ATRAITERMAN").Value Then
                    TransImpressionTraitementManuel(rsfse.Fields("SDES_CODE").Value, 0)
                    ' DefaultButton2 makes No the default answer, so pressing Enter does not
                    ' confirm.
                    Dim rep = MsgBox("Confirmez-vous que le traitement manuel de la facture N° " & rsfse.Fields("SDES_CODE").Value & " est terminé ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "TransCAM")
                    If Not rep = MsgBoxResult.Yes Then
                        Return False
                    End If
                    rsfse.Edit()
                    rsfse.Fields("SDES_TRAITEMAN").Value = True
                    rsfse.Update()
                    traitementManuel = True
                    Return True
                End If

                titre = "TransCAM"
                messageBoite = MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2
                ' The wording depends on which link exists, and the FSE link is checked first.
                If NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                    texteBoite = "Vous allez restaurer la DRE N° " & rsfse.Fields("SDES_CODE").Value & " et sa FSE associée. Les informations de réglement et de paiement seront restaurées si elles n'ont pas été supprimées lors de l'annulation." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                ElseIf NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                    texteBoite = "Vous allez restaurer la FSE N° " & rsfse.Fields("SDES_CODE").Value & " et sa DRE associée. Les informations de réglement et de paiement seront restaurées si elles n'ont pas été supprimées lors de l'annulation." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                Else
                    texteBoite = "Vous allez restaurer la facture N° " & rsfse.Fields("SDES_CODE").Value & ". Les informations de réglement et de paiement seront restaurées si elles n'ont pas été supprimées lors de l'annulation." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
                End If
                reponse = MsgBox(texteBoite, messageBoite, titre)
                If reponse <> MsgBoxResult.Yes Then Return False
                rsfse.Edit()
                rsfse.Fields("SDES_ANNULEE").Value = False
                rsfse.Update()
                ' Restoration also clears SDES_ANNULEE on the linked claim, which is reached
                ' through base_envoi rather than bdd. A linked row that is missing is skipped.
                ' Payments and acts removed at cancellation are not rebuilt here.
                If zerosinull(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) Then
                    rstr = base_envoi.OpenRecordset("select * from stockage_des where SDES_CODE = " & rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If Not rstr.EOF Then
                        rstr.Edit()
                        rstr.Fields("SDES_ANNULEE").Value = False
                        rstr.Update()
                    End If
                    rstr.Close()
                ElseIf zerosinull(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) Then
                    rstr = base_envoi.OpenRecordset("select * from stockage_des where SDES_CODE = " & rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If Not rstr.EOF Then
                        rstr.Edit()
                        rstr.Fields("SDES_ANNULEE").Value = False
                        rstr.Update()
                    End If
                    rstr.Close()
                End If
                Return True
            End If
            Exit Function
        End If


        titre = "TransCAM"

        ' A signed claim is cancelled and can be restored later. An unsigned claim is deleted for
        ' good.
        If zerosinull(rsfse.Fields("SDES_FSE_SIGNEE")) Then
            ' Facture signée : elle sera annulée
            If zerosinull(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) Then
                texteBoite = "Vous allez annuler la DRE N° " & rsfse.Fields("SDES_CODE").Value & " et sa FSE associée. Cette feuille pourra éventuellement être restaurée." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
            ElseIf zerosinull(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) Then
                texteBoite = "Vous allez annuler la FSE N° " & rsfse.Fields("SDES_CODE").Value & " et sa DRE associée. Cette feuille pourra éventuellement être restaurée." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
            Else
                texteBoite = "Vous allez annuler la facture N° " & rsfse.Fields("SDES_CODE").Value & ". Cette feuille pourra éventuellement être restaurée." & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
            End If
        Else
            ' FACTURE NON SIGNEE : suppression pure et simple (autorisée seulement pour raison de "choix du praticien"
            '                       ou "facturation immédiate pour regroupement")
            If zerosinull(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) Then
                texteBoite = "Vous allez supprimer la DRE N° " & rsfse.Fields("SDES_CODE").Value & " et sa FSE associée. Cette feuille ne pourra pas être restaurée. " & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
            ElseIf rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value <> 0 Then
                texteBoite = "Vous allez supprimer la FSE N° " & rsfse.Fields("SDES_CODE").Value & " et sa DRE associée. Cette feuille ne pourra pas être restaurée. " & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
            Else
                texteBoite = "Vous allez supprimer la facture N° " & rsfse.Fields("SDES_CODE").Value & ". Cette feuille ne pourra pas être restaurée. " & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
            End If
        End If

        messageBoite = MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2

        reponse = MsgBox(texteBoite, messageBoite, titre)

        If Not reponse = MsgBoxResult.Yes Then Return False

        Dim relancerCertificat As Boolean

        ' Cancellation keeps the storage row and only sets SDES_ANNULEE. A second question decides
        ' whether payments, acts and the accounting link entry are also removed.
        If rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 Then

            rsfse.Edit()
            rsfse.Fields("SDES_ANNULEE").Value = True
            rsfse.Update()


            titre = "TransCAM"
            messageBoite = MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2
            texteBoite = "Voulez-vous supprimer les informations de réglement et de paiement concernant cette facture ?"
            reponse = MsgBox(texteBoite, messageBoite, titre)
            If reponse = vbYes Then
                supprimerreglement(bdd, rsfse.Fields("SDES_CODE").Value)
                supprimeractes(bdd, rsfse.Fields("SDES_CODE").Value)

                ' When the general/lienag2035 INI key is 1, the matching accounting entry is
                ' deleted. It is keyed by SDES_NO_FACT_TLA when that is positive, and by SDES_CODE
                ' otherwise.
                If GetPrivateProfileint("general", "lienag2035", Nothing, tcecini) = 1 Then
                    'Mag Evol 1796 3 Erreur révélée sur la numérotation de la facture
                    If rsfse.Fields("SDES_NO_FACT_TLA").Value > 0 Then
                        delfseag2035(rsfse.Fields("SDES_NO_FACT_TLA").Value)
                    Else
                        delfseag2035(rsfse.Fields("SDES_CODE").Value)
                    End If
                End If
            End If

            If zerosinull(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) Then
                rstr = base_envoi.OpenRecordset("select * from stockage_des where SDES_CODE = " & rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If Not rstr.EOF Then
                    rstr.Edit()
                    rstr.Fields("SDES_ANNULEE").Value = True
                    rstr.Update()
                    ' reponse still holds the answer to the payment question, so the linked claim
                    ' gets the same cleanup as the main one.
                    If reponse = vbYes Then
                        supprimerreglement(bdd, rstr.Fields("SDES_CODE").Value)
                        supprimeractes(bdd, rstr.Fields("SDES_CODE").Value)

                        If GetPrivateProfileint("general", "lienag2035", Nothing, tcecini) = 1 Then
                            delfseag2035(rstr.Fields("SDES_CODE").Value)
                        End If
                    End If
                End If
                rstr.Close()
            ElseIf zerosinull(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) Then
                rstr = base_envoi.OpenRecordset("select * from stockage_des where SDES_CODE = " & rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If Not rstr.EOF Then
                    rstr.Edit()
                    rstr.Fields("SDES_ANNULEE").Value = True
                    rstr.Update()
                    If reponse = vbYes Then
                        supprimerreglement(bdd, rstr.Fields("SDES_CODE").Value)
                        supprimeractes(bdd, rstr.Fields("SDES_CODE").Value)

                        If GetPrivateProfileint("general", "lienag2035", Nothing, tcecini) = 1 Then
                            delfseag2035(rstr.Fields("SDES_CODE").Value)
                        End If
                    End If
                End If
                rstr.Close()
            End If

            Return True
        End If

        ' FACTURE NON SIGNEE // SUPPRESSION PURE ET SIMPLE

        supprimerreglement(bdd, rsfse.Fields("SDES_CODE").Value)
        ' The ordering matters: payments and acts go first, then the linked claim with its own
        ' cleanup, and the main storage is removed last, after every field needed from rsfse has
        ' been read.
        supprimeractes(bdd, rsfse.Fields("SDES_CODE").Value)


        If GetPrivateProfileint("general", "lienag2035", Nothing, tcecini) = 1 Then
            delfseag2035(rsfse.Fields("SDES_CODE").Value)
        End If

        If zerosinull(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) Then
            supprimerreglement(bdd, rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value)
            supprimeractes(bdd, rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value)
            If GetPrivateProfileint("general", "lienag2035", Nothing, tcecini) = 1 Then
                delfseag2035(rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value)
            End If

            SupprimerStockage(bdd, "stockage", rsfse.Fields("SDES_NO_FSE_ASSOCIEE").Value)
        ElseIf zerosinull(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) Then
            supprimerreglement(bdd, rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value)
            supprimeractes(bdd, rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value)
            If GetPrivateProfileint("general", "lienag2035", Nothing, tcecini) = 1 Then
                delfseag2035(rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value)
            End If
            SupprimerStockage(bdd, "stockage", rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value)
        End If

        SupprimerStockage(bdd, "stockage", rsfse.Fields("SDES_CODE").Value)
        Return True
    End Function

    ''' <summary>
    ''' Tests one SSV block against the advanced search criteria. It returns False only when the
    ''' block's group has a criterion that the block fails. Blocks of other groups, and groups whose
    ''' criterion is empty, pass.
    ''' </summary>
    Public Function fseOkConvention2016(params As structures_publiques_fse.parametresAvancesRecherche, bloc As SSVBloc) As Boolean
        ' For group 1160, the first two fields joined must equal nirBenef exactly. For example,
        ' fields "12345" and "678" match only "12345678".
        If bloc.Type = 1160 And params.nirBenef.Length > 0 Then
            If bloc.Fields(0) + bloc.Fields(1) <> params.nirBenef Then
                Return False
            End If
        ElseIf bloc.Type = 1130 And params.rangNaissance > 0 Then
            If params.rangNaissance <> Convert.ToInt32(bloc.Fields(4)) Then Return False
        ElseIf bloc.Type = 1310 Then
            ' Regime, caisse and centre are each checked only when non-empty, so any combination
            ' of them can be given.
            If params.regime.Length > 0 And params.regime <> bloc.Fields(0) Then Return False
            If params.caisse.Length > 0 And params.caisse <> bloc.Fields(1) Then Return False
            If params.centre.Length > 0 And params.centre <> bloc.Fields(2) Then Return False
        ElseIf bloc.Type = 1610 And (params.debutSoins <> Nothing Or params.finSoins <> Nothing) Then
            ' Field 1 is read as YYYYMMDD and rebuilt as DD/MM/YYYY for CDate, which parses it
            ' under the current culture. For example, "20160415" becomes "15/04/2016".
            Dim dateActe As Date = CDate(Mid(bloc.Fields(1), 7, 2) & "/" & Mid(bloc.Fields(1), 5, 2) & "/" & Mid(bloc.Fields(1), 1, 4))

            ' Both bounds are inclusive. With only debutSoins set to 15/04/2016, an act dated that
            ' same day passes.
            If params.finSoins = Nothing Then
                'recherche entre debutSoins et infini
                If params.debutSoins <= dateActe Then Return True Else Return False
            ElseIf params.debutSoins = Nothing Then
                'rechrche entre moins infini et finSoins
                If params.finSoins >= dateActe Then Return True Else Return False
            ElseIf params.finSoins >= dateActe And params.debutSoins <= dateActe Then
                Return True
            Else
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the storage codes of claims whose unsigned blocks all pass fseOkConvention2016. An
    ''' empty list comes back when regime is Nothing, when every criterion is empty, when no
    ''' unsigned block exists, or when the user stops before any match is found.
    ''' </summary>
    Public Function filtreAvanceToutPourriPourLaRechercheDeLaConvention2016(params As structures_publiques_fse.parametresAvancesRecherche) As List(Of Integer)
        Dim listfse As New List(Of Integer)

        If params.regime Is Nothing Then Return listfse

        If params.regime.Length = 0 And params.caisse.Length = 0 And params.centre.Length = 0 _
            And params.nirBenef.Length = 0 And params.rangNaissance = 0 _
            And params.debutSoins = Nothing And params.finSoins = Nothing Then

            Return listfse
        End If


        Dim numFse As Integer = -1
        Dim okFse As Boolean = True
        Dim nblues As Integer = 0
        Dim nbluesAverti As Integer = 0

        Dim rs As DAO.Recordset
        ' Rows are read in SFSE_CODE order. A claim is a run of consecutive rows sharing
        ' SFSE_CODE_STOCK, and the run ends when that code changes.
        Dim sreq As String = "select * from stockage_FSE where (SFSE_SIGNEE = false) order by SFSE_CODE"

        rs = bdd.OpenRecordset(sreq)

        ' The first row sets numFse and counts as the first claim, so the change test in the loop
        ' does not fire on it.
        If Not rs.EOF Then
            numFse = rs.Fields("SFSE_CODE_STOCK").Value
            nblues = 1
        End If

        Dim ssvBloc As SSVBloc

        While Not rs.EOF

            Dim currNumFse As Integer = rs.Fields("SFSE_CODE_STOCK").Value

            ' A new code closes the previous run, which is kept only if none of its blocks failed;
            ' the flag then resets. For example, codes 5, 5, 7 add 5 at the third row and add 7
            ' after the loop.
            If currNumFse <> numFse Then
                If okFse Then
                    listfse.Add(numFse)
                End If
                okFse = True
                numFse = currNumFse
                nblues += 1
            ElseIf Not okFse Then
                rs.MoveNext()
                Continue While
            End If

            ssvBloc = SSVBuffer2Bloc(rs.Fields("sfse_ssvbloc").Value)

            If Not fseOkConvention2016(params, ssvBloc) Then
                okFse = False
            End If

            'cette fonction est trop longue
            If nblues Mod 2000 = 0 AndAlso nblues <> nbluesAverti Then
                nbluesAverti = nblues
                If MessageBox.Show("Attention un grand nombre de fse sont présentes, voulez vous continuer ?", "Attention", MessageBoxButtons.YesNo) = DialogResult.No Then
                    rs.Close()
                    rs = Nothing
                    Return listfse
                End If
            End If

            rs.MoveNext()
        End While


        rs.Close()
        rs = Nothing

        ' The last run has no following change of code, so it is kept here.
        If okFse And nblues > 0 Then
            listfse.Add(numFse)
        End If

        ' A finished search that saw claims but matched none returns 999999 alone, so the list is
        ' not empty.
        If listfse.Count = 0 And nblues > 0 Then
            listfse.Add(999999)
        End If

        Return listfse
    End Function

End Module
