' Keeps the shared state of a care-sheet entry consistent. Each entry row saisiefse(r) lists, in
' prestfac(0..201), indexes of act slots in facfse.prest, and a zero ends that list. A slot counts
' as free while its presta_Renamed is empty, so every allocation loop here searches slots 1 to 201
' for an empty code. initnoufds and initSTSfds reset this state for a new sheet; chgdetfds and
' mvpresta turn a decomposition held in DecSP1 into linked act slots; the recopie routines copy
' acts, or their agreement and justification data, between rows; and calcultotfds walks the same
' links to total the sheet into mttotal and mtdu. Act attributes, tariff history and routing data
' come from DAO queries on the shared database bdd, and chorgadest picks the card holder's
' destination organism from the regime, caisse and centre read on the card.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports DAO

Public Module donfds
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'ajout variables vision majoration
    Public wmajornuitferie As Double
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public ValSP2 As String, DecSP2() As structures_publiques_librairie.SP_decSais, vorientimp As Short
    ''' <summary>
    ''' Declared here but not read by any routine in this module.
    ''' </summary>
    Public NDecSP2 As Short
    Public vmargeh As Short, vmargeg As Short, vordodef As String, vpkmdef As Short, vfdatedef As String, vzadef As String, vpresdef As String
    Public policenom As String, policetaille As Single
    ''' <summary>
    ''' Print layout names filled by initparfds, from tcecini when situec is 0 and otherwise from
    ''' the speciality section of fisisoinini; wsnouf is set only in the second case.
    ''' </summary>
    Public wsrecto As String, wsverso As String, wsnouf As String
    ''' <summary>
    ''' Module-level recordset used only by autorisenuitferie, which opens and closes it within each
    ''' call, so it holds nothing open between calls.
    ''' </summary>
    Public rscontrolepresta As DAO.Recordset

    'retourne le groupe fonctionnel général de la prestation correspondante dans la table des prestations
    Public Function groupefonctionnelgeneral(ByRef presta As String) As String
        Dim sqlstr1 As String
        Dim rs1 As DAO.Recordset
        ' Apostrophes in the code are doubled so they stay inside the SQL literal. Only the first
        ' matching row is read, and the field goes through videsinull before it is returned.
        sqlstr1 = "select groupefonctgeneral from prestations where code='" & Replace(presta, "'", "''") & "'"
        rs1 = bdd.OpenRecordset(sqlstr1, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' EOF and BOF both true means the query returned no row; an unknown act code therefore
        ' gives an empty string rather than an error.
        If rs1.EOF And rs1.BOF Then
            groupefonctionnelgeneral = ""
        Else
            groupefonctionnelgeneral = videsinull(rs1.Fields("groupefonctgeneral"))
        End If
        rs1.Close()
        rs1 = Nothing
    End Function

    'retourne le groupe fonctionnel detail  de la prestation correspondante dans la table des prestations
    Public Function groupefonctionneldetail(ByRef presta As String) As String
        Dim sqlstr1 As String
        Dim rs1 As DAO.Recordset
        ' Same lookup as groupefonctionnelgeneral, but on the detail group column; unknown codes
        ' also give an empty string.
        sqlstr1 = "select groupefonctdetail from prestations where code='" & Replace(presta, "'", "''") & "'"
        rs1 = bdd.OpenRecordset(sqlstr1, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs1.EOF And rs1.BOF Then
            groupefonctionneldetail = ""
        Else
            groupefonctionneldetail = videsinull(rs1.Fields("groupefonctdetail"))
        End If
        rs1.Close()
        rs1 = Nothing
    End Function

    ''' <summary>
    ''' Reads the typenomenclature column of the act's row in prestations, returning an empty string
    ''' when the code is not in the table.
    ''' </summary>
    Public Function typenomenclature(ByRef presta As String) As String
        Dim sqlstr1 As String
        Dim rs1 As DAO.Recordset

        sqlstr1 = "select typenomenclature from prestations where code='" & Replace(presta, "'", "''") & "'"
        rs1 = bdd.OpenRecordset(sqlstr1, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs1.EOF And rs1.BOF Then
            typenomenclature = ""
        Else
            typenomenclature = videsinull(rs1.Fields("typenomenclature"))
        End If
        rs1.Close()
        rs1 = Nothing

    End Function
    Public Function estsoinsdentaires(ByRef presta As String) As Boolean
        '****Selon le referenciel du 26 juillet 2010
        '*Les prestations F, FC et FCMU ne sont pas prises en charge par le regime
        'Lorsque les indemnités sont calculées sur base des prix forfaitaire dentaires hors CMU, on peut se satisfaire du groupe fonctionnel
        Dim sqlst As String, rs As DAO.Recordset

        ' Starts as False, so an unknown code counts as non-dental. mvpresta calls this with the
        ' CCAM grouping code for CCAM acts and with the act code for NGAP acts, and it sets the
        ' module flag soinsdentaires on a True result.
        estsoinsdentaires = False

        sqlst = "select groupefonctgeneral from prestations where code='" & Replace(presta, "'", "''") & "'"
        rs = bdd.OpenRecordset(sqlst, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF And rs.BOF Then
            'dans le cas contraire (mention spéciale), donc il s'agit d'un acte classique
        Else
            ' Only the exact stored value "DENT" in the general group matches; no trimming or case
            ' folding is applied before the comparison.
            If videsinull(rs.Fields("groupefonctgeneral")) = "DENT" Then estsoinsdentaires = True

        End If
        rs.Close()
        rs = Nothing

    End Function

    Public Function estforfaitdentaireCMU(ByRef presta As String) As Boolean
        '****Selon le referenciel du 26 juillet 2010
        Dim sqlst As String, rs As DAO.Recordset

        ' False unless the act's row exists and both of its group columns match; a dental act
        ' whose detail group is not "FCMU" gives False.
        estforfaitdentaireCMU = False

        sqlst = "select groupefonctgeneral, groupefonctdetail from prestations where code='" & Replace(presta, "'", "''") & "'"
        rs = bdd.OpenRecordset(sqlst, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF And rs.BOF Then
            'dans le cas contraire (mention spéciale), donc il s'agit d'un acte classique
        Else
            ' Both columns are tested in one expression. For example, general "DENT" with detail
            ' "FC" gives False, and general "DENT" with detail "FCMU" gives True.
            If videsinull(rs.Fields("groupefonctgeneral")) = "DENT" And videsinull(rs.Fields("groupefonctdetail")) = "FCMU" Then estforfaitdentaireCMU = True
        End If
        rs.Close()
        rs = Nothing

    End Function

    ''' <summary>
    ''' Returns True only if the user accepts a tariff change whose old-price end date lies strictly
    ''' inside the period from datemin to datemax, for at least one act of row indicesaisie. Tariffs
    ''' come from saisie_actes (suffixed by posteuro), matching either the given speciality or
    ''' "ALL". If the user answers No, the scan goes on, so the question can be asked again for
    ''' later tariff rows or acts.
    ''' </summary>
    Public Function gererchangementdetarif(ByRef datemin As System.DateTime, ByRef datemax As System.DateTime, ByRef indicesaisie As Short, ByRef speciaps As String) As Boolean
        Dim ijc As Integer
        gererchangementdetarif = False
        ' A row with no entered act text is skipped entirely and the result stays False.
        If saisiefse(indicesaisie).prestasaisie <> "" Then
            ' Walks the act links of the row; the first zero link marks the end of the row's acts.
            For ijc = 0 To 201
                'On sort si aucune prestation n'est saisie
                If saisiefse(indicesaisie).prestfac(ijc) = 0 Then Exit For
                'On analyse car cela signifie qu'il y a des prestations
                'rechecher dans l'enregistrement un tarif relatif au code saisie connu

                sqlstr = "select * from saisie_actes" & posteuro & " where (specialite='" & Replace(speciaps, "'", "''") & "' or specialite ='" & "ALL" & "') and acte_saisi='" & Replace(facfse.prest(saisiefse(indicesaisie).prestfac(ijc)).presta_Renamed, "'", "''") & "' order by specialite"

                Dim Template0 As DAO.Recordset
                Template0 = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If Not (Template0.EOF And Template0.EOF) Then
                    Do While Not Template0.EOF
                        ' Tariff rows without both an old-price end date and an old price carry no
                        ' change to report and are skipped.
                        If Not (IsDBNull(Template0.Fields("ANCIEN_PRIX_DATE_FIN").Value) Or IsDBNull(Template0.Fields("ANCIEN_PRIX_ACTE").Value)) Then
                            ' Strict test on whole days, datemin < end date < datemax. Example:
                            ' datemin 1 March, end date 15 March, datemax 31 March gives DateDiff
                            ' values -14 and 16, so the user is asked; an end date equal to either
                            ' bound is not asked about.
                            If DateDiff(DateInterval.Day, CDate(Template0.Fields("ANCIEN_PRIX_DATE_FIN").Value), datemin) < 0 And DateDiff(DateInterval.Day, CDate(Template0.Fields("ANCIEN_PRIX_DATE_FIN").Value), datemax) > 0 Then
                                If MsgBox("Un changement de tarif intervient dans la période de dates" & vbCrLf & _
                           "Voulez vous le prendre en compte", vbYesNo) = MsgBoxResult.Yes Then
                                    gererchangementdetarif = True
                                    ' The recordset is closed here because Exit For leaves the
                                    ' outer act loop directly, skipping the Close that follows the
                                    ' Do loop.
                                    Template0.Close()
                                    Template0 = Nothing
                                    Exit For
                                End If
                            End If
                        End If
                        Template0.MoveNext()
                    Loop
                End If
                Template0.Close()
                Template0 = Nothing

            Next ijc
        End If

    End Function

    ''' <summary>
    ''' Widens the range held by the two ByRef dates so that it includes dateavoir, and always
    ''' returns True. Example: range 10 to 20 with dateavoir 5 becomes 5 to 20; with dateavoir 25 it
    ''' becomes 10 to 25; a date inside the range changes nothing.
    ''' </summary>
    Public Function dateminmax(ByRef dateavoir As System.DateTime, ByRef datemin As System.DateTime, ByRef datemax As System.DateTime) As Boolean
        If DateDiff(DateInterval.Day, dateavoir, datemin) > 0 Then
            datemin = dateavoir
        End If
        If DateDiff(DateInterval.Day, dateavoir, datemax) < 0 Then
            datemax = dateavoir
        End If
        dateminmax = True
    End Function
    Public Function autorisenuitferie(ByRef presta As Object) As Boolean
        'verifie si la prestation saisie est une prestation nocturne et si elle est autorisée en nocturne
        Dim sqlstr1 As String

        ' Concatenating an empty string turns a Nothing argument into "" before the quotes are
        ' doubled. The flag is read from prestadiv, not from prestations.
        sqlstr1 = "select majnuit from prestadiv where codeprestation='" & Replace(presta & "", "'", "''") & "'"
        rscontrolepresta = bdd.OpenRecordset(sqlstr1, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' A code missing from prestadiv is treated as not allowed at night or on holidays; only
        ' the stored value "O" allows it.
        If rscontrolepresta.EOF And rscontrolepresta.BOF Then
            autorisenuitferie = False
        Else
            If rscontrolepresta.Fields("majnuit").Value = "O" Then
                autorisenuitferie = True
            Else
                autorisenuitferie = False
            End If
        End If
        rscontrolepresta.Close()
        rscontrolepresta = Nothing

    End Function
    ''' <summary>
    ''' Duplicates every act of row indiceorigine into newly allocated slots, and links each copy
    ''' into row indicedest at the same position. The destination therefore gets its own slots, and
    ''' later edits to one row do not touch the other's acts.
    ''' </summary>
    Public Sub recopieprestation(ByRef indiceorigine As Object, ByRef indicedest As Object)
        Dim indic1, indic2 As Integer

        ' The source list ends at its first zero link; positions beyond that in the destination
        ' row are left as they were.
        For indic1 = 0 To 201
            If saisiefse(indiceorigine).prestfac(indic1) = 0 Then
                Exit For
            End If
            ' Searches from slot 1; slot 0 is never handed out as an act slot.
            For indic2 = 1 To 201
                If facfse.prest(indic2).presta_Renamed = "" Then
                    saisiefse(indicedest).prestfac(indic1) = indic2
                    Exit For
                End If
            Next indic2
            ' When the For loop runs out without finding a free slot, indic2 ends at 202. The copy
            ' then stops with a message, keeping the acts already copied and leaving this position
            ' of the destination unlinked.
            If indic2 > 201 Then
                MsgBox(" Rien ne va plus dans les prestations")
                Exit Sub
            End If
            ' Writing the code first marks the slot as taken, so the next search moves past it.
            ' datep and the CCAM fields are not copied by this routine.
            facfse.prest(indic2).presta_Renamed = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).presta_Renamed
            facfse.prest(indic2).complementp = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).complementp
            facfse.prest(indic2).quantite = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).quantite
            facfse.prest(indic2).coefficient = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).coefficient
            facfse.prest(indic2).prixunitaire = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).prixunitaire
            facfse.prest(indic2).qualifdep = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).qualifdep
            facfse.prest(indic2).naturemajo = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).naturemajo
            facfse.prest(indic2).montantpaye = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).montantpaye
            facfse.prest(indic2).codjustif = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).codjustif
            facfse.prest(indic2).denombrement = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).denombrement
            facfse.prest(indic2).rmo = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).rmo
            facfse.prest(indic2).ep = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).ep
            facfse.prest(indic2).diviseur = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).diviseur
            facfse.prest(indic2).actedetail = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).actedetail
            facfse.prest(indic2).detaildent = facfse.prest(saisiefse(indiceorigine).prestfac(indic1)).detaildent
        Next indic1


    End Sub
    ''' <summary>
    ''' Returns False when the source row has no act at all or when no free slot is left; otherwise
    ''' returns True. Unlike recopieprestation, it copies CCAM acts with their CCAM data. For NGAP
    ''' acts it can re-price each copy from saisie_actes, using the destination row's entry date.
    ''' </summary>
    Public Function recopieprestation140(ByVal indiceorigine As Integer, ByVal indicedest As Integer, ByVal changerletarif As Boolean) As Boolean
        Dim indic1, indic2, i As Integer

        recopieprestation140 = True

        For indic1 = 0 To 201
            If saisiefse(indiceorigine).prestfac(indic1) = 0 Then
                ' An empty first link means there is nothing to copy, which the caller sees as
                ' False.
                If indic1 = 0 Then recopieprestation140 = False
                Exit For
            End If

            For indic2 = 1 To 201
                If facfse.prest(indic2).presta_Renamed = "" Then
                    saisiefse(indicedest).prestfac(indic1) = indic2
                    Exit For
                End If
            Next indic2

            ' No free slot among 1 to 201: the copy stops with False, keeping the acts copied
            ' before this one.
            If indic2 > 201 Then
                recopieprestation140 = False
                MsgBox("Nombre maximum de prestations atteint pour une feuille de soins")
                Exit For
            End If

            With facfse
                .prest(indic2).prestaCCAM = .prest(saisiefse(indiceorigine).prestfac(indic1)).prestaCCAM
                ' prestaCCAM is copied first because it decides which set of fields the copy
                ' needs.
                If .prest(indic2).prestaCCAM Then

                    .prest(indic2).presta_Renamed = .prest(saisiefse(indiceorigine).prestfac(indic1)).presta_Renamed
                    .prest(indic2).qualifdep = .prest(saisiefse(indiceorigine).prestfac(indic1)).qualifdep
                    .prest(indic2).complementp = .prest(saisiefse(indiceorigine).prestfac(indic1)).complementp
                    .prest(indic2).montantpaye = .prest(saisiefse(indiceorigine).prestfac(indic1)).montantpaye
                    .prest(indic2).rmo = .prest(saisiefse(indiceorigine).prestfac(indic1)).rmo
                    .prest(indic2).detaildent = .prest(saisiefse(indiceorigine).prestfac(indic1)).detaildent

                    .prest(indic2).activiteCCAM = .prest(saisiefse(indiceorigine).prestfac(indic1)).activiteCCAM
                    .prest(indic2).associationCCAM = .prest(saisiefse(indiceorigine).prestfac(indic1)).associationCCAM
                    .prest(indic2).DonneesCCAM = .prest(saisiefse(indiceorigine).prestfac(indic1)).DonneesCCAM
                    .prest(indic2).extensionCCAM = .prest(saisiefse(indiceorigine).prestfac(indic1)).extensionCCAM
                    .prest(indic2).modCCAM = .prest(saisiefse(indiceorigine).prestfac(indic1)).modCCAM
                    .prest(indic2).phasetraitementCCAM = .prest(saisiefse(indiceorigine).prestfac(indic1)).phasetraitementCCAM
                    .prest(indic2).regroupementCCAM = .prest(saisiefse(indiceorigine).prestfac(indic1)).regroupementCCAM
                    .prest(indic2).remboursementexceptionnelCCAM = .prest(saisiefse(indiceorigine).prestfac(indic1)).remboursementexceptionnelCCAM
                    .prest(indic2).supplementchargeCCAM = .prest(saisiefse(indiceorigine).prestfac(indic1)).supplementchargeCCAM
                    .prest(indic2).montantpersonnelpresta = .prest(saisiefse(indiceorigine).prestfac(indic1)).montantpersonnelpresta
                    .prest(indic2).quantite = .prest(saisiefse(indiceorigine).prestfac(indic1)).quantite
                    .prest(indic2).coefficient = .prest(saisiefse(indiceorigine).prestfac(indic1)).coefficient

                    ' donneeforcee has indexes 0 to 5 once initnoufds has sized it with ReDim, so
                    ' both slots must have been through that initialisation.
                    For i = 0 To 5
                        .prest(indic2).donneeforcee(i) = .prest(saisiefse(indiceorigine).prestfac(indic1)).donneeforcee(i)
                    Next i

                    ' The copied CCAM act starts with no forcing entries: the count is zero and
                    ' the array holds a single unused element.
                    .prest(indic2).nbforcageCCAM = 0
                    facfse.prest(indic2).forcageCCAM = New String(0) {}
                Else
                    .prest(indic2).presta_Renamed = .prest(saisiefse(indiceorigine).prestfac(indic1)).presta_Renamed
                    .prest(indic2).complementp = .prest(saisiefse(indiceorigine).prestfac(indic1)).complementp
                    .prest(indic2).quantite = .prest(saisiefse(indiceorigine).prestfac(indic1)).quantite
                    .prest(indic2).coefficient = .prest(saisiefse(indiceorigine).prestfac(indic1)).coefficient
                    .prest(indic2).prixunitaire = .prest(saisiefse(indiceorigine).prestfac(indic1)).prixunitaire
                    .prest(indic2).qualifdep = .prest(saisiefse(indiceorigine).prestfac(indic1)).qualifdep
                    .prest(indic2).naturemajo = .prest(saisiefse(indiceorigine).prestfac(indic1)).naturemajo
                    .prest(indic2).montantpaye = .prest(saisiefse(indiceorigine).prestfac(indic1)).montantpaye
                    .prest(indic2).codjustif = .prest(saisiefse(indiceorigine).prestfac(indic1)).codjustif
                    .prest(indic2).denombrement = .prest(saisiefse(indiceorigine).prestfac(indic1)).denombrement
                    .prest(indic2).rmo = .prest(saisiefse(indiceorigine).prestfac(indic1)).rmo
                    .prest(indic2).ep = .prest(saisiefse(indiceorigine).prestfac(indic1)).ep
                    .prest(indic2).diviseur = .prest(saisiefse(indiceorigine).prestfac(indic1)).diviseur
                    .prest(indic2).actedetail = .prest(saisiefse(indiceorigine).prestfac(indic1)).actedetail
                    .prest(indic2).detaildent = .prest(saisiefse(indiceorigine).prestfac(indic1)).detaildent

                    ' Re-pricing reads the speciality from field 13 of situcps(situec) through Val
                    ' and Trim, so a stored "07" is matched as '7'. Only the first tariff row,
                    ' ordered by specialite, is used, and rows lacking an old price or end date
                    ' leave the copied price unchanged.
                    If changerletarif Then

                        sqlstr = "select * from saisie_actes" & posteuro & " where (specialite='" & Trim(Val(situcps(situec).Fields(13))) & "' or specialite ='" & "ALL" & "') and acte_saisi='" & Replace(.prest(saisiefse(indiceorigine).prestfac(indic1)).presta_Renamed, "'", "''") & "' order by specialite"

                        Dim Template0 As DAO.Recordset
                        Template0 = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

                        If Not (Template0.EOF And Template0.EOF) Then

                            If Not (IsDBNull(Template0.Fields("ANCIEN_PRIX_DATE_FIN").Value) Or IsDBNull(Template0.Fields("ANCIEN_PRIX_ACTE").Value)) Then
                                ' DateDiff is at most zero when the destination date is on or
                                ' before the old-price end date, so the old price applies.
                                ' Example: end date 31 December with an entry dated 31 December
                                ' gives 0, so the old price is used; an entry dated 1 January
                                ' gives 1, so the next test switches to PRIX_ACTE.
                                If DateDiff(DateInterval.Day, CDate(Template0.Fields("ANCIEN_PRIX_DATE_FIN").Value), CDate(saisiefse(indicedest).datesaisie)) <= 0 Then
                                    ' montantpaye is recomputed from the new unit price. Example:
                                    ' price 10, quantity 2, coefficient 1.5 and divisor 1 give 10
                                    ' × arrondi1(3) = 30.
                                    .prest(indic2).prixunitaire = CDbl(Template0.Fields("ANCIEN_PRIX_ACTE").Value)
                                    .prest(indic2).montantpaye = .prest(indic2).prixunitaire * arrondi1(facfse.prest(indic2).quantite * facfse.prest(indic2).coefficient / facfse.prest(indic2).diviseur)
                                End If

                                If DateDiff(DateInterval.Day, CDate(Template0.Fields("ANCIEN_PRIX_DATE_FIN").Value), CDate(saisiefse(indicedest).datesaisie)) > 0 Then
                                    .prest(indic2).prixunitaire = CDbl(Template0.Fields("PRIX_ACTE").Value)
                                    '--- Correction bug 06665 ---
                                    .prest(indic2).montantpaye = .prest(indic2).prixunitaire * arrondi1(facfse.prest(indic2).quantite * facfse.prest(indic2).coefficient / facfse.prest(indic2).diviseur)
                                End If

                            End If
                        End If
                        Template0.Close()
                        Template0 = Nothing
                    End If

                End If

            End With

        Next indic1

    End Function

    '-------------------------------------------------------
    'chgdetfds va traiter la demande de saisie detaillée
    Public Sub chgdetfds(ByVal indlig As Integer)

        ' Rebuilds the acts of row indlig from the decomposition entries 0 to NDecSP1-1. Each
        ' entry reuses the slot already linked at its position, or takes the first free slot,
        ' before mvpresta fills it. Links beyond NDecSP1 are then freed. With NDecSP1 = 0 no entry
        ' is filled and every act of the row is released. The slot index is kept in the shared
        ' variable indpfse.
        Dim indjinc As Integer
        For indjinc = 0 To NDecSP1 - 1

            'on recherche une ligne de saisie correspondant à la prestation
            If saisiefse(indlig).prestfac(indjinc) <> 0 Then
                'on a trouvé la prestation (ligne existante)
                indpfse = saisiefse(indlig).prestfac(indjinc)
            Else
                'pas trouvé, il faut ajouter
                indpfse = 1
                ' Slots are searched from 1 to 201. If none is free, indpfse ends at 202, which
                ' the test below turns into the abort message.
                Do While indpfse < 202 ' On cherche la première prestation disponible
                    If facfse.prest(indpfse).presta_Renamed = "" Then
                        'trouvée (ligne de saisie non occupée ... cf init)
                        saisiefse(indlig).prestfac(indjinc) = indpfse
                        Exit Do
                    End If
                    indpfse = indpfse + 1
                Loop
            End If

            ' Si on est arrivé à la fin du tableau...
            If indpfse > 201 Then
                ' Leaves the routine before the clean-up loop, so acts already filled stay linked
                ' and later links of the row are not released.
                MsgBox("Nombre maximum de prestations atteint pour une feuille de soins ... La saisie est ignorée")
                Exit Sub
            End If

            'recopie de la prestation de la ligne existante ou vide sur la ligne voulue
            If DecSP1 Is Nothing Then
                'pas de décomposition
            Else
                ' mvpresta receives the slot index, the decomposition index and the row, and reads
                ' the entry from DecSP1 itself.
                Call mvpresta(saisiefse(indlig).prestfac(indjinc), indjinc, indlig)
            End If
        Next indjinc
        'Here, we set as empty (prestation) the boxes passed
        indjinc = NDecSP1
        ' Frees the surplus acts. Example: the row had 3 acts and the decomposition now has 2, so
        ' the slot linked at position 2 gets an empty code (marking it free) and the link is
        ' zeroed; the loop stops at the first zero link.
        Do While indjinc <= 201
            If saisiefse(indlig).prestfac(indjinc) = 0 Then Exit Do
            facfse.prest(saisiefse(indlig).prestfac(indjinc)).presta_Renamed = "" ' au niveau facfse
            saisiefse(indlig).prestfac(indjinc) = 0 ' niveau saisie
            indjinc = indjinc + 1
        Loop

    End Sub
    ''' <summary>
    ''' Copies the agreement period and date (ep, datep) from the acts of row indice2 into the acts
    ''' of row indice1. Acts are matched by position in the two lists, not by searching, and only
    ''' when both positions hold the same act code; the walk ends at the first zero link of row
    ''' indice2.
    ''' </summary>
    Sub recopieentente(ByVal indice1 As Object, ByVal indice2 As Object)
        Dim index As Short

        'cette sub sert à recopier les données d'entente préalable d'un tarif existant au niveau des prestations qui correspondent

        For index = 0 To 201
            'on s'arrete dès que la prestation est vide
            If saisiefse(indice2).prestfac(index) = 0 Then
                Exit For
            Else
                If facfse.prest(saisiefse(indice2).prestfac(index)).presta_Renamed = facfse.prest(saisiefse(indice1).prestfac(index)).presta_Renamed Then
                    'dans le cas ou les codes prestas sont les mêmes, on recopie la periode et les datesep
                    facfse.prest(saisiefse(indice1).prestfac(index)).ep = facfse.prest(saisiefse(indice2).prestfac(index)).ep
                    facfse.prest(saisiefse(indice1).prestfac(index)).datep = facfse.prest(saisiefse(indice2).prestfac(index)).datep
                End If
            End If
        Next index

    End Sub
    ''' <summary>
    ''' Same walk as recopieentente, copying the justification code from row indice2 to row indice1
    ''' for acts with the same code at the same position. CCAM acts take codjustifCCAM, the text
    ''' code, and other acts take the numeric codjustif.
    ''' </summary>
    Sub recopiejustif(ByVal indice1 As Object, ByVal indice2 As Object)
        Dim index As Short

        'cette sub sert à recopier les données de justification d'un tarif existant au niveau des prestations qui correspondent

        For index = 0 To 201
            'on s'arrete dès que la prestation est vide
            If saisiefse(indice2).prestfac(index) = 0 Then
                Exit For
            Else
                If facfse.prest(saisiefse(indice2).prestfac(index)).presta_Renamed = facfse.prest(saisiefse(indice1).prestfac(index)).presta_Renamed Then

                    'dans le cas ou les codes prestas sont les mêmes, on recopie le code justificatif
                    If facfse.prest(saisiefse(indice2).prestfac(index)).prestaCCAM Then
                        facfse.prest(saisiefse(indice1).prestfac(index)).codjustifCCAM = facfse.prest(saisiefse(indice2).prestfac(index)).codjustifCCAM
                    Else
                        facfse.prest(saisiefse(indice1).prestfac(index)).codjustif = facfse.prest(saisiefse(indice2).prestfac(index)).codjustif
                    End If
                End If
            End If
        Next index

    End Sub
    ''' <summary>
    ''' Adds the Sunday/holiday supplement (complementp "F") to the acts of row indice1, as
    ''' ajoutenuitxml adds the night one: on the first act or an act of divisor 1 whose code allows
    ''' it, where no supplement is set yet. The supplement rests on row indice1 alone; indice2, the
    ''' row it was copied from (0 for an imported row), is not read.
    ''' </summary>
    Sub ajoutenuitferie(ByVal indice1 As Object, ByVal indice2 As Object)
        ' Because the supplement is added only while complementp is blank, and setting it writes
        ' "F", a second call on the same row adds no further amount.
        Dim index As Short

        For index = 0 To 201
            If saisiefse(indice1).prestfac(index) = 0 Then
                Exit For
            End If
            If facfse.prest(saisiefse(indice1).prestfac(index)).diviseur = 1 Or index = 0 Then
                If autorisenuitferie(facfse.prest(saisiefse(indice1).prestfac(index)).presta_Renamed) Then
                    If Trim(facfse.prest(saisiefse(indice1).prestfac(index)).complementp) = "" Then
                        facfse.prest(saisiefse(indice1).prestfac(index)).complementp = "F"
                        ' The act code "SFI" takes its own supplement amount,
                        ' complementprestationferiesfi; every other allowed act adds
                        ' complementprestationferie to montantpaye.
                        If facfse.prest(saisiefse(indice1).prestfac(index)).presta_Renamed = "SFI" Then
                            facfse.prest(saisiefse(indice1).prestfac(index)).montantpaye = facfse.prest(saisiefse(indice1).prestfac(index)).montantpaye + complementprestationferiesfi
                        Else
                            facfse.prest(saisiefse(indice1).prestfac(index)).montantpaye = facfse.prest(saisiefse(indice1).prestfac(index)).montantpaye + complementprestationferie
                        End If
                    End If
                End If
            End If
        Next index

    End Sub

    Private Sub Command1_Click()
    End Sub

    Private Sub Command2_Click()
    End Sub

    Private Sub Label10_Click()
    End Sub

    Private Sub Label9_Click(ByRef Index As Short)
    End Sub

    Private Sub optfds_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short)
    End Sub

    ''' <summary>
    ''' Clears only the STS-related parts of the sheet (formula blocks, choice lists, AMC forcing,
    ''' module identity) and the complementary reimbursement of every slot 0 to 201. Act codes,
    ''' links and other amounts are left as they are. The Vitale reading flags are reset first.
    ''' </summary>
    Sub initSTSfds()

        Dim ind As Integer

        'd'abord la partie de qualification de la lecture de la Vitale
        STS.b_test629_fonc_rev25 = False
        STS.STS_DernierMotifAppel = "P"

        'ensuite la partie de qualification de la fse, propre à l'initialisation d'une nouvelle feuille

        For ind = 0 To 201
            ' rembcompforce is cleared with the amount, so a forced complementary reimbursement
            ' does not survive the reset.
            facfse.prest(ind).rembcomp = 0
            facfse.prest(ind).rembcompforce = False
        Next ind
        '**************************************************************
        ' Informations "facture"
        '**************************************************************

        'Bloc FormuleSTSfacture
        facfse.ident.FormuleSTSfacture.Type = 0

        'Bloc DescFormuleSTSfacture
        facfse.ident.DescFormuleSTSfacture.Type = 0

        'Bloc LibFormuleSTSfacture
        facfse.ident.LibFormuleSTSfacture.Type = 0

        'Bloc ChoixFormuleSTSfacture type SSVBloc
        facfse.ident.nbChoixFormuleSTSfacture = 0
        ' The choice arrays shrink to one element while their counts go to zero, so readers must
        ' rely on the count rather than on the array length.
        ReDim facfse.ident.ChoixFormuleSTSfacture(0)

        '**************************************************************
        ' Informations "prestations"
        '**************************************************************

        For ind = 0 To 201

            'Bloc FormuleSTSacte
            facfse.prest(ind).FormuleSTSacte.Type = 0

            'Bloc DescFormuleSTSacte
            facfse.prest(ind).DescFormuleSTSacte.Type = 0

            'Bloc LibFormuleSTSacte
            facfse.prest(ind).LibFormuleSTSacte.Type = 0

            'Bloc forcageAMC
            facfse.prest(ind).nbforcageAMC = 0
            ReDim facfse.prest(ind).forcageAMC(0)


            'Bloc ChoixFormuleSTSacte type SSVBloc
            facfse.prest(ind).nbChoixFormuleSTSacte = 0
            ReDim facfse.prest(ind).ChoixFormuleSTSacte(0)

        Next ind

        'Bloc STSidentModule
        facfse.ident.STSidentModule = ""

        'Bloc STSversionModule
        facfse.ident.STSversionModule = ""

    End Sub
    ''' <summary>
    ''' Resets the whole module and sheet state before a new care sheet is entered: options read
    ''' from the ini files, question and warning flags, the facfse header, every entry row and act
    ''' slot from 0 to 201, and any amount carried over for settlement. It ends by calling
    ''' interface_librairie.initNouFds_formsoin.
    ''' </summary>
    Sub initnoufds()
        Dim rang, afaire As Short
        Dim indinc, indligj, i As Integer
        Dim valin As String
        Dim lnggroup As Integer
        Dim clef, defaut, groupe As String
        'Initialisation de la variable de détection de l'affichage du message dadm à une valeur gloable
        messagedadm = False

        '****PAV
        questionpav = False

        ' The level defaults to 1 when the key is missing from tcecini.
        niveaupav = declare32.GetPrivateProfileint("options", "niveauPAV", 1, tcecini)
        valin = Space(255)
        groupe = "options"
        clef = "montantPAV"
        defaut = "24,00"
        ' GetPrivateProfileString returns the number of characters copied, so Left(valin,
        ' lnggroup) drops the padding of the 255-space buffer. A value that is empty or not
        ' numeric falls back to 24.0; the default text "24,00" uses a comma as decimal separator.
        lnggroup = declare32.GetPrivateProfileString(groupe, clef, defaut, valin, 255, tcecini)
        If lnggroup > 0 And IsNumeric(Left(valin, lnggroup)) Then
            montantPAV = Left(valin, lnggroup)
        Else
            montantPAV = 24.0
        End If

        facfse.ident.dateDeReferencePartComplementaire = identfse.typeDateReferenceComplementaire.standard

        dernieremiseenforme = False

        specialwarning140 = False
        enrmut.nocontrat = ""

        soinsdentaires = False
        fsesansvitale = False

        facfse.ident.patientmedecinreferent = False
        datelecturesiperime1 = System.DateTime.FromOADate(0)
        datelecturesiperime2 = System.DateTime.FromOADate(0)
        validpasprescrippoursf = 0

        valin = Space(255)
        defaut = "boot"
        groupe = "delordo"
        clef = "0 "
        ' The variable names are crossed here: the section read is "boot", the key "delordo" and
        ' the default "0 ". After Trim, the last remaining character is cut off before Val.
        lnggroup = declare32.GetPrivateProfileString(defaut, groupe, clef, valin, 250, fisisoinini)
        valin = Trim(valin)
        valin = Val(Left(valin, Len(valin) - 1))
        ' 0 leaves the prescription flag of row 1 empty, 1 gives "N" and 2 gives "O"; any other
        ' value leaves saisiefse(1).ordo as it was.
        Select Case valin
            Case 0
                saisiefse(1).ordo = ""
            Case 1
                saisiefse(1).ordo = "N"
            Case 2
                saisiefse(1).ordo = "O"
        End Select
        facfse.ident.natop = 1

        questionentente_Renamed = 0
        '===========================================================

        ' 26776/CH37569 : on a plusieurs questions pour ne plus être idiot
        questionARMATEUR = 0
        questionTPAMO = 0
        questionTPAMOFINDROITS = 0
        questionserieSMG = 0
        questionDA = 0
        questionDM = 0
        'Bloc FormuleSTSfacture
        facfse.ident.FormuleSTSfacture.Type = 0

        'Bloc DescFormuleSTSfacture
        facfse.ident.DescFormuleSTSfacture.Type = 0

        'Bloc LibFormuleSTSfacture
        facfse.ident.LibFormuleSTSfacture.Type = 0

        'Bloc ChoixFormuleSTSfacture type SSVBloc
        facfse.ident.nbChoixFormuleSTSfacture = 0
        ReDim facfse.ident.ChoixFormuleSTSfacture(0)

        STS.STS_DernierMotifAppel = "P"

        'Bloc STSidentModule
        facfse.ident.STSidentModule = ""

        'Bloc STSversionModule
        facfse.ident.STSversionModule = ""

        WARNING_BC99 = False
        WARNING_BC1 = False

        'initialisation avant prise en compte de la FSE
        facfse.Initialize()

        ' The sheet date is set to the current moment; mvpresta later uses datfse to check whether
        ' CCAM act codes exist at that date.
        facfse.ident.datfse = Now
        With facfse.ident
            .fsevalid = ""
            .nbprest = 0
            .aldfse = ""
            .matfse = ""
            .accfse = ""
            .acctfse = ""
            .dateaccmat = ""
            .noacc = ""
            .cleacct = ""
            .tpamo = ""
            .tpcomp = ""
            .carnetm = ""
            .atnbjours = ""
            .atdatefin = ""
            .datpres = ""
            .idprescripteur = ""
            .idprescription = ""
            .nomprescrip = ""
            .mttotal = 0
            .mtdu = 0
            .mutuelleforcee = False
            .actenouveaune = False
            .abandonpatient = False
            .actionprevention = False
            .acteexoneranthorsfact = False
            .cc.nonaccordAMO = " "
            .cc.piecejustif = " "
            .cc.aiguillage = ""
            .cc.contrat = ""
            .cc.referencejustif = "                "
            .nbforcageFACAMO = 0
            ReDim .forcageFACAMO(0)
            .nbforcageFACAMC = 0
            ReDim .forcageFACAMC(0)
            .topMT = ""
            .IPS = ""
            .majorationok = False                               '++
            .signalementmaj = False                             '++
            .depassementok = False                          '++
            .signalementdep = False                             '++
            .modulationtaux = False
            .nomorienteur = ""
            .prenomorienteur = ""
            .ACS = False
            .ACScontratTPI = ""
            .SMGfse = "N"
            .mttotsmg = 0
            '09/11/2016 début ajout modif Attentats Cicas et Alsace-Moselle
            .victimeAttentat = False
            .fseAnonyme = False
            '09/11/2016 fin ajout modif Attentats Cicas et Alsace-Moselle

            For indinc = 1 To 10
                ' The header arrays nofse and couvfse are reset for indexes 1 to 10 only.
                .nofse(indinc) = 0
                .couvfse(indinc).ald = ""
                .couvfse(indinc).situation = ""
            Next indinc


        End With
        '===========================================================
        '----------------------------------------NOUVELLE FSE
        'initialisation de la saisie des prestations
        For indligj = 0 To 201

            ' Entry rows and act slots share the index range 0 to 201, so one loop resets a row
            ' and the slot with the same index.
            With saisiefse(indligj)
                .Initialize()
                .prestasaisie = ""
                .executantligne.numident = ""
                .executantligne.cleident = ""
                .executantligne.zonetarif = ""
                .executantligne.specia = ""
                .executantligne.condexer = ""
                .executantligne.codeconv = ""
                .preventioncommune = False
                .cpreventionc = ""

            End With
            With facfse.prest(indligj)
                .presta_Renamed = ""
                .complementp = ""
                .codjustif = 0
                ' A fresh slot gets divisor 1, so the montantpaye formulas, which divide by
                ' diviseur, never divide by zero on an untouched slot.
                .diviseur = 1
                .qualifdep = ""
                .naturemajo = ""
                .montantpaye = 0
                .ep = ""
                .datep = ""
                .rmo = ""
                .detaildent = ""
                .rembamo = 0
                .rembcomp = 0
                .baseremb = 0
                .tauxremb = 0
                .coefficient = 0
                .prixunitaire = 0
                saisiefse(indligj).appasaisi = 0
                .rembcompforce = False
                saisiefse(indligj).identreseau = ""
                saisiefse(indligj).lieuexercice = ""
                .activiteCCAM = ""
                .associationCCAM = ""
                .codjustifCCAM = ""
                .DonneesCCAM = ""
                .extensionCCAM = ""
                ReDim .forcageCCAM(0)
                ' The modifier arrays get indexes 0 to 4; mvpresta writes positions 1 to 4.
                ReDim .modCCAM.modAMC(4)
                ReDim .modCCAM.modAMO(4)
                For rang = 0 To 4
                    .modCCAM.modAMC(rang) = ""
                    .modCCAM.modAMO(rang) = ""
                Next rang

                .nbforcageCCAM = 0
                .phasetraitementCCAM = ""
                .prestaCCAM = False
                .regroupementCCAM = ""
                .remboursementexceptionnelCCAM = ""
                .supplementchargeCCAM = ""
                .baserembthAMO = 0
                .baserembhorsforfait = 0
                .montantpersonnelpresta = 0
                '-- TICK 656319 Le 05/06/2020 ------------------------------------------------------------------------------------------------------------------------------------------
                .topexofacture = ""
                '-- TICK 650816 Le 12/02/2020 -----------------------------------------------------------------------------------------------------------------------------------------
                .nbforcageCCAM = 0
                ' Sized 0 to 5, which is the range that mvpresta and recopieprestation140 read and
                ' write.
                ReDim .donneeforcee(5)
                For afaire = 0 To 5

                    .donneeforcee(afaire) = False
                Next afaire
                .forcagePlafondDesHonoraires = False
                '------------------------------------------------------------------------------------------------------------------------------------------------------------------------
                .nbforcageAMO = 0
                .nbforcageAMC = 0

                ' Initialisation des variables STS

                'Bloc FormuleSTSacte
                .FormuleSTSacte.Type = 0

                'Bloc DescFormuleSTSacte
                .DescFormuleSTSacte.Type = 0

                'Bloc LibFormuleSTSacte
                .LibFormuleSTSacte.Type = 0

                'Bloc ChoixFormuleSTSacte type SSVBloc
                .nbChoixFormuleSTSacte = 0
                ReDim .ChoixFormuleSTSacte(0)

                '++ donne l'exemption de l'acte par rapport aux éventuels parcours de soins
                .soumisparcours = False

                .denombrement = 0
                .mtm = 0

                ' Clears each act linked from this row through its link before zeroing the link.
                ' Links that are already zero point at slot 0, which the allocation searches
                ' (starting at 1) never hand out, so those writes only reset slot 0.
                For i = 0 To 201
                    facfse.prest(saisiefse(indligj).prestfac(i)).presta_Renamed = ""
                    facfse.prest(saisiefse(indligj).prestfac(i)).actedetail = ""
                    facfse.prest(saisiefse(indligj).prestfac(i)).prestaCCAM = False
                    facfse.prest(saisiefse(indligj).prestfac(i)).activiteCCAM = ""
                    facfse.prest(saisiefse(indligj).prestfac(i)).associationCCAM = ""
                    facfse.prest(saisiefse(indligj).prestfac(i)).codjustif = 0
                    facfse.prest(saisiefse(indligj).prestfac(i)).codjustifCCAM = ""
                    facfse.prest(saisiefse(indligj).prestfac(i)).SMGRMT = 0
                    facfse.prest(saisiefse(indligj).prestfac(i)).rsmg = False
                    saisiefse(indligj).prestfac(i) = 0
                Next i

            End With
        Next indligj

        ' The option defaults to 1, so devisepaiement becomes 1 unless the key is explicitly 0;
        ' with 0 it keeps its previous value.
        If declare32.GetPrivateProfileint("options", "deviserecettes", 1, structures_publiques_librairie.tcecini) <> 0 Then
            devisepaiement = 1
        End If

        ' Any nonzero value of che12 counts as true and marks the sheet "O".
        If declare32.GetPrivateProfileint("options", "che12", 0, structures_publiques_librairie.tcecini) Then
            facfse.ident.alsacemoselle = "O"
        Else
            facfse.ident.alsacemoselle = "N"
        End If
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'ajout de la reprise des montants en instance de remboursement 2035 avant le lancement de la saisie de la fse
        If montantareporter = 0 Then

            ' With nothing to carry over, the settled total starts at zero.
            facfse.ident.montanttotalregle = 0
            reportmontant2035 = False

        Else

            ' A carried-over amount is stored as a negative settled total. Example:
            ' montantareporter 15 gives montanttotalregle -15 and reportmontant2035 True.
            facfse.ident.montanttotalregle = -montantareporter
            reportmontant2035 = True

        End If
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        patient(1).nom = ""
        patient(1).prenom = ""
        ' Error suppression stays active for the rest of the routine, so a failure in the form
        ' initialisation or in the following lines does not stop the reset.
        On Error Resume Next
        interface_librairie.initNouFds_formsoin()
        indfsessv = 0
        ' The list fsessv goes back to a single element with its index at 0.
        ReDim fsessv(0)

    End Sub
    ''' <summary>
    ''' Sets the speciality wspecia and the print layout names. With situec 0 they come from the
    ''' "defaut" section of tcecini; otherwise the speciality comes from the card situation and the
    ''' names come from that speciality's section of fisisoinini.
    ''' </summary>
    Sub initparfds()
        Dim valin As String
        Dim lnggroup As Integer
        Dim clef, defaut, groupe As String

        'cette procedure a pour but d'initialiser le titre des boutons operationnels à partir du mot cle

        'init selon technicien en cabinet , situation possible  0
        If situec = 0 Then
            ' A fresh 255-space buffer is used for each read, so text from the previous read
            ' cannot remain in it.
            valin = Space(255)
            defaut = "defaut"
            clef = "specia"
            groupe = "specia01"
            ' Reads key "specia" of section "defaut", with default "specia01". Example: "specia12"
            ' gives wspecia "12"; a value not starting with "specia" gives "36".
            lnggroup = declare32.GetPrivateProfileString(defaut, clef, groupe, valin, 250, tcecini)
            If Left(valin, 6) = "specia" Then
                wspecia = Mid(valin, 7, 2)
            Else
                wspecia = "36"
            End If

            'title des imprimes
            valin = Space(255)
            groupe = "defaut"
            clef = "recto"
            defaut = "recto01"
            lnggroup = declare32.GetPrivateProfileString(groupe, clef, defaut, valin, 250, tcecini)
            wsrecto = Trim(Left(valin, lnggroup))

            valin = Space(255)
            defaut = "defaut"
            groupe = "verso"
            clef = "verso01"
            ' Names are crossed again: section "defaut", key "verso", default "verso01".
            lnggroup = declare32.GetPrivateProfileString(defaut, groupe, clef, valin, 250, tcecini)
            wsverso = Trim(Left(valin, lnggroup))
        Else
            ' Field 13 is left-padded to two characters. Example: "7" becomes "07", and "12" stays
            ' "12".
            wspecia = Right("00" & situcps(situec).Fields(13), 2)

            'title des imprimes
            valin = Space(255)
            groupe = "specia" & wspecia
            clef = "recto"
            defaut = "recto01"
            ' The section is built from the speciality, for example "specia07", with key "recto"
            ' and default "recto01".
            lnggroup = declare32.GetPrivateProfileString(groupe, clef, defaut, valin, 250, fisisoinini)
            wsrecto = Trim(Left(valin, lnggroup))

            valin = Space(255)
            defaut = "specia" & wspecia
            groupe = "verso"
            clef = "verso01"
            lnggroup = declare32.GetPrivateProfileString(defaut, groupe, clef, valin, 250, fisisoinini)
            wsverso = Trim(Left(valin, lnggroup))

            valin = Space(255)
            groupe = "specia" & wspecia
            clef = "fse"
            defaut = "fse01"
            lnggroup = declare32.GetPrivateProfileString(groupe, clef, defaut, valin, 250, fisisoinini)
            wsnouf = Trim(Left(valin, lnggroup))

            'verfication que wspecia est de longueur 2 numerique
            defaut = "specia" & wspecia
            groupe = "specia"
            clef = ""
            ' Reads key "specia" of the speciality section, with an empty default, and reuses
            ' valin without refilling it with spaces.
            lnggroup = declare32.GetPrivateProfileString(defaut, groupe, clef, valin, 250, fisisoinini)
            ' Only a value starting with "specia" replaces wspecia, taking the two characters
            ' after it; otherwise the padded speciality is kept. Example: "specia05" gives "05".
            If Left(valin, 6) = "specia" Then wspecia = Mid(valin, 7, 2)

        End If

    End Sub
    '----------------------------------------------
    Sub chorgadest(ByVal enSMG As Boolean)
        ' Attention; Nécessaire de tester indrg  car si regime libre (regime temporaire de la cabine)
        ' alors indrg sera à zéro

        If benec > 0 Then
            ' Each rejection below shows a message, sets vitale_presente to False and benec to 0,
            ' and leaves the routine, so callers can detect failure through benec.
            Dim rs As DAO.Recordset, regime As Integer
            ' Val turns the card's regime text into a number. Example: "01" gives 1, and text that
            ' is not numeric gives 0, which the final Case Else rejects.
            regime = Val(VITALE.assure.Fields(VITALE_CODE_REGIME))
            ' The ElseIf order matters. SMG routing overrides everything; then fixed caisse or
            ' centre pairs are tested before any regime rule. Example: regime 2 with caisse "352"
            ' and centre "3491" is routed to "352" by the fixed pair and never reaches Case 2.
            If enSMG Then
                VITALE.orgadest = "835"
                VITALE.centreinfo = "000"
            ElseIf VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "349" Then
                VITALE.orgadest = "349"
                VITALE.centreinfo = "000"
            ElseIf VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0349" Then
                VITALE.orgadest = "349"
                VITALE.centreinfo = "000"
            ElseIf regime = 1 And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "999" And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "9999" Then
                VITALE.orgadest = "999"
                VITALE.centreinfo = "999"
            ElseIf regime = 2 And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "352" And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "3491" Then
                VITALE.orgadest = "352"
                VITALE.centreinfo = "000"
            ElseIf regime = 3 And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "311" And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "1300" Then
                'les Douanes, c'est un peu spécial
                VITALE.orgadest = "390"
                VITALE.centreinfo = "000"
            ElseIf regime = 3 And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "354" And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "1300" Then
                VITALE.orgadest = "391"
                VITALE.centreinfo = "000"
            ElseIf regime = 4 And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "3490" Then
                VITALE.orgadest = "349"
                VITALE.centreinfo = "000"
            Else
                'Il n'y a plus qu'à identifier l'organisme destinataire dans orgadest

                Select Case regime
                    Case 1, 5, 6, 7, 8, 9, 10, 14, 15, 16, 90, 92, 95
                        '09/11/2016 début ajout modif Attentats Cicas et Alsace-Moselle ajout des regimes 90, 92 et 95
                        ' dans le traitement général
                        ' Régimes spéciaux : -Conversion par modulo 1000 par le SESAM VITALE
                        '                    -Conversion spéciale sur certains points
                        '09/11/2016 fin ajout modif Attentats Cicas et Alsace-Moselle
                        If IsNumeric(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) Then
                            ' Regime 1 with caisse 0 is rejected. Other numeric caisses are
                            ' written on three digits, for example "75" gives "075".
                            If regime = 1 And Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) = 0 Then
                                MsgBox("Caisse gestionnaire invalide (" & Str(regime) & " / " & VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) & ")")
                                vitale_presente = False
                                benec = 0
                                Exit Sub
                            Else
                                VITALE.orgadest = VB6.Format(Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), "000")
                                VITALE.centreinfo = "000"
                            End If

                        Else
                            MsgBox("Caisse gestionnaire invalide (" & Str(regime) & " / " & VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) & ")")
                            vitale_presente = False
                            benec = 0
                            Exit Sub
                        End If

                    Case 2
                        If IsNumeric(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) Then
                            ' A three-digit caisse ending in 5 has that digit replaced by 1.
                            ' Example: 125 gives "121", while 124 stays "124".
                            If Right(VB6.Format(Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), "000"), 1) = "5" Then
                                VITALE.orgadest = Left(VB6.Format(Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), "000"), 2) & "1"
                                VITALE.centreinfo = "000"
                            Else
                                ' Cas ou l'organisme peut avoir plusieurs clef lors de sa mise à jour
                                ' dans ce cas il existera d'autres régimes que 2 pour les organismes de type  caisse gestionnaire
                                VITALE.orgadest = VB6.Format(Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), "000")
                                VITALE.centreinfo = "000"
                            End If
                        Else
                            MsgBox("Caisse gestionnaire invalide (" & Str(regime) & " / " & VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) & ")")
                            vitale_presente = False
                            benec = 0
                            Exit Sub
                        End If

                    ' Regimes 4 and 12 get a fixed destination whatever caisse the card shows.
                    Case 4
                        ' Idem la carte est sur une borne d'information
                        VITALE.orgadest = "110"
                        VITALE.centreinfo = "000"

                    Case 12
                        ' Idem la carte est sur la ROC
                        VITALE.orgadest = "001"
                        VITALE.centreinfo = "000"

                    Case 91
                        'Régimes special cpam particulier qui donne la clé de routage à partir de la cle centre gestionnaire
                        If IsNumeric(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) And IsNumeric(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) Then
                            ' In regime 91, only the pair caisse 751 with centre 501 goes to
                            ' "999"; every other numeric pair is routed by caisse.
                            If Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) = 751 And Val(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) = 501 Then
                                ' Cas particulier Faux CMUC Nanterre
                                VITALE.orgadest = "999"
                                VITALE.centreinfo = "000"
                            Else
                                VITALE.orgadest = VB6.Format(Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), "000")
                                VITALE.centreinfo = "000"
                            End If
                        Else
                            MsgBox("Couple Caisse gestionnaire / centre gestionnaire invalide (" & Str(regime) & " / " & VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) & "/" & VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) & ")")
                            vitale_presente = False
                            benec = 0
                            Exit Sub
                        End If

                    Case 93
                        'Régimes special cpam particulier qui donne la clé de routage à partir de la cle centre gestionnaire
                        If IsNumeric(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) And IsNumeric(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) Then
                            ' For the listed caisses the destination comes from the centre instead
                            ' of the caisse. Example: centre "0512" gives "512".
                            Select Case Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE))
                                Case 751, 781, 911, 921, 931, 941, 951
                                    VITALE.orgadest = VB6.Format(Val(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)), "000")
                                    VITALE.centreinfo = "000"
                                Case Else
                                    VITALE.orgadest = VB6.Format(Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), "000")
                                    VITALE.centreinfo = "000"
                            End Select
                        Else
                            MsgBox("Couple Caisse gestionnaire / centre gestionnaire invalide (" & Str(regime) & " / " & VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) & "/" & VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) & ")")
                            vitale_presente = False
                            benec = 0
                            Exit Sub
                        End If

                    Case 94
                        'Régimes special cpam particulier qui donne la clé de routage à partir de la cle centre gestionnaire
                        'et qui a des exceptions particulières
                        If IsNumeric(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) And IsNumeric(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) Then
                            Select Case Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE))
                                Case 751, 781, 911, 921, 931, 941, 951
                                    ' As in regime 93, except that centre 511 is sent to "514"
                                    ' instead of "511".
                                    If Val(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) = 511 Then
                                        VITALE.orgadest = "514"
                                        VITALE.centreinfo = "000"
                                    Else
                                        VITALE.orgadest = VB6.Format(Val(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)), "000")
                                        VITALE.centreinfo = "000"
                                    End If

                                Case Else
                                    VITALE.orgadest = VB6.Format(Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), "000")
                                    VITALE.centreinfo = "000"
                            End Select
                        Else
                            MsgBox("Couple Caisse gestionnaire / centre gestionnaire invalide (" & Str(regime) & " / " & VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) & "/" & VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) & ")")
                            vitale_presente = False
                            benec = 0
                            Exit Sub
                        End If

                    Case 96
                        'Régimes special cpam particulier qui donne la clé de routage à partir de la cle centre gestionnaire
                        If IsNumeric(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) And IsNumeric(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) Then
                            ' In regime 96 every listed caisse is routed to "751"; other caisses
                            ' are routed by their own number.
                            Select Case Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE))
                                Case 751, 781, 911, 921, 931, 941, 951
                                    VITALE.orgadest = "751"
                                    VITALE.centreinfo = "000"
                                Case Else
                                    VITALE.orgadest = VB6.Format(Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), "000")
                                    VITALE.centreinfo = "000"
                            End Select
                        Else
                            MsgBox("Couple Caisse gestionnaire / centre gestionnaire invalide (" & Str(regime) & " / " & VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) & "/" & VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) & ")")
                            vitale_presente = False
                            benec = 0
                            Exit Sub
                        End If

                    Case Else
                        ' La on est dans le cas ou il faut extraire la clef de routage
                        If regime = 0 Then
                            ' Regime 0 cannot be looked up and abandons the current patient.
                            MsgBox("Régime inconnu : " & regime & "  Abandon du patient en cours")
                            vitale_presente = False
                            benec = 0
                            Exit Sub
                        Else
                            Dim caisse As Integer
                            ' For other regimes the triplet regime, caisse and centre is looked up
                            ' in the orgadest table, with the centre written on four digits.
                            caisse = Convert.ToInt32(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE))
                            sqlstr = "select * from orgadest where regime=" & Str(regime) & " and caisse=" & Str(caisse) & " and centre='" & Replace(VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "0000"), "'", "''") & "'"
                            rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                            If Not (rs.EOF And rs.BOF) Then
                                VITALE.orgadest = VB6.Format(rs.Fields("destinataire").Value, "000")
                                ' A row without centreinfo defaults to "000", like the computed
                                ' routes above.
                                If Not IsDBNull(rs.Fields("centreinfo").Value) Then
                                    VITALE.centreinfo = VB6.Format(rs.Fields("centreinfo").Value, "000")
                                Else
                                    VITALE.centreinfo = "000"
                                End If
                            Else
                                MsgBox("Triplet régime/caisse/centre gestionnaire invalide (" & Str(regime) & " / " & Str(caisse) & " / " & VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "0000") & ")")
                                vitale_presente = False
                                benec = 0
                                ' The recordset is closed before the early exit, because the Close
                                ' after the If is skipped.
                                rs.Close()
                                rs = Nothing
                                Exit Sub

                            End If
                            rs.Close()
                            rs = Nothing
                        End If

                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills act slot ijc1 from decomposition entry DecSP1(DECSPijc1) for row indligj, taking the
    ''' CCAM path when the code exists in the CCAM reference and the NGAP path otherwise. Nothing is
    ''' done unless date_fse_ok is set. A slot that already holds the same code, quantity,
    ''' coefficient and divisor is left untouched, so values set on it after an earlier call survive
    ''' a new pass of chgdetfds.
    ''' </summary>
    Sub mvpresta(ByVal ijc1 As Short, ByVal DECSPijc1 As Integer, ByVal indligj As Integer)
        Dim coef As Single
        Dim p As Short
        Dim inds As Double
        Dim indexforcage As Short
        Dim qte, divcoef As Double
        'La sous-prog. va recopier dans le tableau des prestations les prestations avec leur quantite pour qu'on
        'ne multiplie pas les prestations dans le tableau des prestations.

        'initialisation

        p = InStr(1, DecSP1(DECSPijc1).coef, "/")
        'SOL  si tuacte est la total coef = qté * coef*diviseur/diviseur
        If p <> 0 Then
            ' A coefficient written as "a/b" is split at the slash. Example: "3/2" gives p = 2,
            ' and Mid(coef, 1, 2) is "3/", whose Val is 3, with divisor 2. Without a slash, as in
            ' "1.5", the divisor is 1.
            coef = Val(Mid(DecSP1(DECSPijc1).coef, 1, p))
            qte = DecSP1(DECSPijc1).qte
            divcoef = Val(Mid(DecSP1(DECSPijc1).coef, p + 1, Len(DecSP1(DECSPijc1).coef)))
            ' qte * coef / diviseur
        Else
            coef = Val(DecSP1(DECSPijc1).coef)
            qte = DecSP1(DECSPijc1).qte
            divcoef = 1
        End If

        'on a trouvé la prestation ou pas !
        If facfse.ident.date_fse_ok = True Then

            'ajout juillet 2011
            'ajout avril 2012 suite à corrections bloquantes
            Dim p_TarifActeCCAM As Decimal = 0

            'ajout février 2014
            Dim donnees As String = ""
            ' The compatible modifiers are fetched with Now rather than the sheet date.
            Dim lstModificateur As List(Of Interface_entree_librairie.tModificateurs)

            'DONNEES SECU  Test sur le code acte de decomposition
            If (DecSP1(DECSPijc1).acte_equiv <> "" And CCAMmod.CCAM_ActeExiste(facfse.ident.datfse, DecSP1(DECSPijc1).acte_equiv)) _
                Or (DecSP1(DECSPijc1).acte_equiv = "" And (CCAMmod.CCAM_ActeExiste(facfse.ident.datfse, DecSP1(DECSPijc1).acte) _
                   Or CCAMmod.CCAM_ActeExisteHorsReferentiel(DecSP1(DECSPijc1).acte))) Then
                '=========================================================
                If DecSP1(DECSPijc1).acte_equiv <> "" Then

                    ' The CCAM path first checks acte_equiv and then acte. It returns early when
                    ' nothing relevant has changed; otherwise it stores the code and sets activity
                    ' "1".
                    If facfse.prest(ijc1).presta_Renamed = DecSP1(DECSPijc1).acte_equiv _
                    And facfse.prest(ijc1).quantite = qte _
                    And facfse.prest(ijc1).coefficient = coef _
                    And facfse.prest(ijc1).diviseur = divcoef Then Exit Sub

                    facfse.prest(ijc1).presta_Renamed = DecSP1(DECSPijc1).acte_equiv
                    facfse.prest(ijc1).activiteCCAM = "1"
                Else

                    If facfse.prest(ijc1).presta_Renamed = DecSP1(DECSPijc1).acte _
                    And facfse.prest(ijc1).quantite = qte _
                    And facfse.prest(ijc1).coefficient = coef _
                    And facfse.prest(ijc1).diviseur = divcoef Then Exit Sub

                    facfse.prest(ijc1).presta_Renamed = DecSP1(DECSPijc1).acte
                    facfse.prest(ijc1).activiteCCAM = "1"
                End If

                Call CC7(facfse.ident.datfse, facfse.prest(ijc1).presta_Renamed, facfse.prest(ijc1).activiteCCAM, facfse.prest(ijc1).regroupementCCAM, 0)

                ' The grouping code, trimmed, is looked up as an act code in prestations. The flag
                ' soinsdentaires is only ever set to True here; initnoufds clears it.
                If estsoinsdentaires(Trim(facfse.prest(ijc1).regroupementCCAM)) Then soinsdentaires = True

                ' Every CCAM detail of the slot goes back to blanks, so data from a previous act
                ' in the same slot does not carry over.
                facfse.prest(ijc1).nbforcageCCAM = 0
                facfse.prest(ijc1).forcageCCAM = New String(0) {}
                facfse.prest(ijc1).prestaCCAM = True

                facfse.prest(ijc1).associationCCAM = ""
                facfse.prest(ijc1).DonneesCCAM = "    "
                facfse.prest(ijc1).extensionCCAM = ""

                facfse.prest(ijc1).modCCAM.modAMO(1) = " "
                facfse.prest(ijc1).modCCAM.modAMO(2) = " "
                facfse.prest(ijc1).modCCAM.modAMO(3) = " "
                facfse.prest(ijc1).modCCAM.modAMO(4) = " "
                facfse.prest(ijc1).modCCAM.modAMC(1) = " "
                facfse.prest(ijc1).modCCAM.modAMC(2) = " "
                facfse.prest(ijc1).modCCAM.modAMC(3) = " "
                facfse.prest(ijc1).modCCAM.modAMC(4) = " "
                facfse.prest(ijc1).phasetraitementCCAM = "0"
                facfse.prest(ijc1).remboursementexceptionnelCCAM = " "
                facfse.prest(ijc1).supplementchargeCCAM = " "

                '----------------------------------------------------------------------------------------------------------
                '-- CMu mutuelle seulement donc pas de justif ni codepe ni 5 forcage AMO...
                '-- cf doc TACCAM V1.18
                facfse.prest(ijc1).codjustif = 0
                ' Justification, agreement and RMO data are cleared; the pasdelecteur rule further
                ' down may set codjustif to 4.
                facfse.prest(ijc1).codjustifCCAM = "0"
                facfse.prest(ijc1).ep = ""
                facfse.prest(ijc1).datep = ""
                facfse.prest(ijc1).rmo = ""
                '----------------------------------------------------------------------------------------------------------

                facfse.prest(ijc1).coefficient = coef
                facfse.prest(ijc1).quantite = qte
                facfse.prest(ijc1).diviseur = divcoef

                ' The price, expense qualifier and supplement come from the decomposition entry;
                ' for AME, qualifdep is then forced to "N".
                facfse.prest(ijc1).prixunitaire = DecSP1(DECSPijc1).prix_acte
                facfse.prest(ijc1).qualifdep = DecSP1(DECSPijc1).qualif_depense
                facfse.prest(ijc1).complementp = DecSP1(DECSPijc1).complement_prest
                facfse.prest(ijc1).rembcomp = 0
                '26952 - Bootanomalie 13490 : La denombrement était toujours à 0 dans le cas d'un code acte
                facfse.prest(ijc1).denombrement = 1

                If facfse.ident.en_AME Then facfse.prest(ijc1).qualifdep = "N"
                For indexforcage = 0 To 5
                    facfse.prest(ijc1).donneeforcee(indexforcage) = False
                Next indexforcage

                ' A positive price from SP_RecupererPrixActe replaces the computed amount and is
                ' marked as forced in donneeforcee(1). Otherwise: price 10, quantity 1,
                ' coefficient 3 and divisor 2 give 10 × arrondi1(1.5) = 15.
                inds = SPrestLib.SP_RecupererPrixActe(facfse.prest(ijc1).presta_Renamed)
                If inds > 0 Then
                    facfse.prest(ijc1).montantpaye = inds
                    facfse.prest(ijc1).donneeforcee(1) = True
                Else
                    facfse.prest(ijc1).montantpaye = facfse.prest(ijc1).prixunitaire * arrondi1(facfse.prest(ijc1).quantite * facfse.prest(ijc1).coefficient / facfse.prest(ijc1).diviseur)
                End If
                facfse.prest(ijc1).montantpersonnelpresta = 0

                ' The row's ALD flag is taken from the sheet only on the first decomposition
                ' entry; the place of execution is set on every entry.
                If DECSPijc1 = 0 Then saisiefse(indligj).ald = facfse.ident.aldfse

                saisiefse(indligj).lieuexec = facfse.ident.lieuexecfse

                '-- Correction Tick 628967
                'Commentaire ajout de la récupération du supplément si CCAM
                lstModificateur = mControlesCCAM.getModificateursCompatibles(Now, facfse.prest(ijc1).presta_Renamed, facfse.prest(ijc1).activiteCCAM)

                '!!Récupération supplémentaire!! si "modificateur=1" dans le fichier TCE pour modificateur nommes Y possible en CCAM(SCP)
                If declare32.GetPrivateProfileint("options", "modificateurz", 0, structures_publiques_librairie.tcecini) = 1 Then
                    ' Both options write position 1 of modAMO. When Z and Y are both enabled and
                    ' allowed, Y is written last and replaces Z.
                    If mdetailCCAM.modificateur_autoriseCCAM("Z", donnees) And mControlesCCAM.RC3(lstModificateur, "Z", donnees) Then
                        facfse.prest(ijc1).modCCAM.modAMO(1) = "Z"
                        Call CC13(saisiefse(indligj).datesaisie, facfse.prest(ijc1).modCCAM, 4)
                    End If
                End If
                If declare32.GetPrivateProfileint("options", "modificateury", 0, structures_publiques_librairie.tcecini) = 1 Then
                    If mdetailCCAM.modificateur_autoriseCCAM("Y", donnees) And mControlesCCAM.RC3(lstModificateur, "Y", donnees) Then
                        facfse.prest(ijc1).modCCAM.modAMO(1) = "Y"
                        Call CC13(saisiefse(indligj).datesaisie, facfse.prest(ijc1).modCCAM, 4)
                    End If
                End If
                'FIN Correction 628967

                If Not CCAMmod.CCAM_RecupRemboursementExceptionnel(facfse.prest(ijc1).presta_Renamed, facfse.prest(ijc1).activiteCCAM, facfse.prest(ijc1).phasetraitementCCAM, facfse.ident.datfse, p_TarifActeCCAM) Then
                    ' "O" when a special reimbursement is found for the act, activity, phase and
                    ' sheet date, otherwise a blank.
                    facfse.prest(ijc1).remboursementexceptionnelCCAM = " "
                Else
                    facfse.prest(ijc1).remboursementexceptionnelCCAM = "O"
                End If

                ' The charge supplement "C" is set only when a positive amount exists and the
                ' row's place of execution is 0.
                If CCAMmod.CCAM_RecupSupplementCharge(facfse.prest(ijc1).presta_Renamed, facfse.prest(ijc1).activiteCCAM, facfse.prest(ijc1).phasetraitementCCAM, facfse.ident.datfse) > 0 And saisiefse(indligj).lieuexec = 0 Then
                    facfse.prest(ijc1).supplementchargeCCAM = "C"
                Else
                    facfse.prest(ijc1).supplementchargeCCAM = ""
                End If

                ' When acte itself is not in the CCAM reference for the sheet date, the slot was
                ' reached through acte_equiv or as an act outside the reference. The grouping and
                ' amount then come from the HR functions and force montantpaye, baseremb and
                ' prixunitaire (donneeforcee 1 to 3).
                If True = CCAMmod.CCAM_ActeExiste(facfse.ident.datfse, DecSP1(DECSPijc1).acte) Then
                Else
                    facfse.prest(ijc1).regroupementCCAM = CCAMmod.CCAM_RecupCodeRegroupementHR(DecSP1(DECSPijc1).acte)
                    '-- Correction Bug 14733 : La CCAM sert juste au cas où il n'existe pas de code NGAP dans l'AB
                    Dim montant_ccam As Decimal
                    montant_ccam = CCAMmod.CCAM_RecupMontantHR(DecSP1(DECSPijc1).acte)
                    facfse.prest(ijc1).donneeforcee(1) = True
                    facfse.prest(ijc1).montantpaye = montant_ccam

                    facfse.prest(ijc1).donneeforcee(2) = True
                    facfse.prest(ijc1).baseremb = montant_ccam

                    facfse.prest(ijc1).donneeforcee(3) = True
                    facfse.prest(ijc1).prixunitaire = montant_ccam
                    '-- Bug 14733 -------------------------------------------------------------------
                    '-- Correction Bug 15600 : Isolation des actes de frais de déplacement du signe C
                    If montant_ccam > 120 Then
                        ' Only amounts strictly above 120 get "C" and donneeforcee(0). Example:
                        ' 150 does, while exactly 120 does not.
                        facfse.prest(ijc1).codjustifCCAM = "C"
                        facfse.prest(ijc1).donneeforcee(0) = True
                        '-- L'acte a été traité hors NGAP donc grace au donnee forcee(0) on a pas besoin
                        '-- d'aller dans CCAMmod car toute les données ont été remplies dans le code pres
                    End If
                End If

                '---- Correction Tick 656319 ----
                '--- Le 05/06/2020 ----
                'CODE JUSTIF = 4 pour les CCAM aux AME avec cotation ASH ou FRFD
                If Not pasdelecteur = 0 AndAlso facfse.ident.aldfse = "O" Then facfse.prest(ijc1).codjustif = 4
            Else

                ' NGAP path: in detailed entry the slot gets the equivalent code with the detailed
                ' act kept in actedetail; otherwise it gets acte_equiv when set, or else acte.
                ' Each branch returns early when nothing relevant has changed.
                facfse.prest(ijc1).prestaCCAM = False
                'Ajout du else pour la saisie détaillée
                '//TOP Saisie CCAM détaillée
                If saisiedetaillee Then
                    If facfse.prest(ijc1).presta_Renamed = DecSP1(DECSPijc1).acte_equiv _
                    And facfse.prest(ijc1).actedetail = DecSP1(DECSPijc1).acte _
                    And facfse.prest(ijc1).quantite = qte _
                    And facfse.prest(ijc1).coefficient = coef _
                    And facfse.prest(ijc1).diviseur = divcoef Then Exit Sub

                    facfse.prest(ijc1).presta_Renamed = DecSP1(DECSPijc1).acte_equiv
                    facfse.prest(ijc1).actedetail = DecSP1(DECSPijc1).acte

                ElseIf DecSP1(DECSPijc1).acte_equiv <> "" Then
                    If facfse.prest(ijc1).presta_Renamed = DecSP1(DECSPijc1).acte_equiv _
                    And facfse.prest(ijc1).quantite = qte _
                    And facfse.prest(ijc1).coefficient = coef _
                    And facfse.prest(ijc1).diviseur = divcoef Then Exit Sub

                    facfse.prest(ijc1).presta_Renamed = DecSP1(DECSPijc1).acte_equiv
                Else
                    If facfse.prest(ijc1).presta_Renamed = DecSP1(DECSPijc1).acte _
                    And facfse.prest(ijc1).quantite = qte _
                    And facfse.prest(ijc1).coefficient = coef _
                    And facfse.prest(ijc1).diviseur = divcoef Then Exit Sub

                    facfse.prest(ijc1).presta_Renamed = DecSP1(DECSPijc1).acte
                End If
                ' 01/09/2005 - cf TCE
                rmpforcageacteNGAP(ijc1)
                ' Bootanomalie 15299
                If estsoinsdentaires(facfse.prest(ijc1).presta_Renamed) Then soinsdentaires = True
                '------------------------------------------------------------------------------------------------------------------------
                '18/05/2020 mise en place de la version IR-ARM-413.V01 de la table de TACCAM
                '----------------------------------------------------------------------------------------------
                '-- Le code justif pour les dossiers AME, CMU, CMU-C et CME donc AT/MP ne doit pas être modi-
                '-- -fiable, pas de justifcatif. C'est donc le code justif sans spécificité qui est utilisé ;
                '----------------------------------------------------------------------------------------------
                facfse.prest(ijc1).codjustif = 0
                '---- Correction Tick 656319 ----
                '------------------------------------------------------------------------------------------------------------------------
                facfse.prest(ijc1).ep = ""
                ' datep is cleared here, so the test further down that copies the prescription
                ' date into it always finds it empty.
                facfse.prest(ijc1).datep = ""
                facfse.prest(ijc1).rmo = ""
                facfse.prest(ijc1).denombrement = 1
                facfse.prest(ijc1).coefficient = coef
                facfse.prest(ijc1).quantite = qte
                facfse.prest(ijc1).diviseur = divcoef
                facfse.prest(ijc1).prixunitaire = DecSP1(DECSPijc1).prix_acte
                facfse.prest(ijc1).qualifdep = DecSP1(DECSPijc1).qualif_depense
                facfse.prest(ijc1).complementp = DecSP1(DECSPijc1).complement_prest
                ' The same amount formula as the CCAM path, without the price override. Example:
                ' price 20, quantity 2, coefficient 1 and divisor 1 give 40.
                facfse.prest(ijc1).montantpaye = facfse.prest(ijc1).prixunitaire * arrondi1(facfse.prest(ijc1).quantite * facfse.prest(ijc1).coefficient / facfse.prest(ijc1).diviseur)
                If DECSPijc1 = 0 Then saisiefse(indligj).ald = facfse.ident.aldfse
                saisiefse(indligj).lieuexec = facfse.ident.lieuexecfse
                ' exclusion de la majoration AME pour les actes effectués à l'hopital

                If facfse.ident.en_AME Then facfse.prest(ijc1).qualifdep = "N"
                ' The complementary reimbursement is reset so calcultotfds does not count a value
                ' left from the slot's previous act.
                facfse.prest(ijc1).rembcomp = 0

                ' With a card reader state other than 0, an ALD sheet gets justification 4 on both
                ' paths. On the NGAP path, a negative result from the prior-agreement check also
                ' sets ep to the defautcodeep option formatted as one digit, and, when
                ' dateepcommeprescription is 1, copies a valid prescription date into datep.
                If pasdelecteur <> 0 Then
                    '---- Correction Tick 656319 ----
                    '--- Le 05/06/2020 ----
                    'CODE JUSTIF = 4 pour les NGAP aux AME avec cotation ASH ou FRFD
                    If facfse.ident.aldfse = "O" Then facfse.prest(ijc1).codjustif = 4
                    'periode et date d'entente prealable
                    If ssvfse.controle_entente_prealable(facfse.prest(ijc1).presta_Renamed, situcps(situec).Fields(13), facfse.prest(ijc1).coefficient) < 0 Then
                        facfse.prest(ijc1).ep = VB6.Format(declare32.GetPrivateProfileint("options", "defautcodeep", 0, structures_publiques_librairie.tcecini), "0")
                        If declare32.GetPrivateProfileint("options", "dateepcommeprescription", 0, structures_publiques_librairie.tcecini) = 1 Then
                            'la potentielle date de prescription est sauvegardee dans fds (n°prest dans feuille de soins) -> on la reporte dans le .datep de l'acte si celui-ci peut encore etre modifie cad donc non saisi
                            If IsDate(facfse.ident.datpres) And facfse.prest(ijc1).datep = "" Then facfse.prest(ijc1).datep = facfse.ident.datpres
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Totals the sheet: mttotal is the sum of the rounded paid amounts, mtdu is what the patient
    ''' still owes after the AMO share (when tpAmo) and the complementary share (when tpComp), and
    ''' the AMO total is kept in globtotalao. For SMG sheets, or AT sheets with regimeAt08, the SMG
    ''' amounts are computed first and their lines are deducted at the end.
    ''' </summary>
    Sub calcultotfds(ByVal tpAmo As Boolean, ByVal tpComp As Boolean, ByVal regimeAt08 As Boolean)
        'ajout de la possibilité de calcuter le total AMO et le total AMC 17/08/2006
        ' bug candidat 691 : distinguer le calcul / si elle est AT-MP (tpComp sera porté à 0)
        'ajout suite à corrections bloquante avril 2012
        '********************************
        'correction 491
        '********************************
        If facfse.ident.SMGfse = "O" Or (facfse.ident.acctfse = "O" And regimeAt08) Then
            calcul_montants_smg(True)
        End If
        '********************************
        indsto = -1
        ' indsto, indsto1 and indsto2 are not declared in this routine, so they keep their last
        ' values after the call.
        indsto1 = 0
        facfse.ident.mttotal = 0
        facfse.ident.mtdu = 0
        Dim totalamo As Double = 0
        Dim totalcomp As Double = 0
        totalcompfac = 0
        ' Rows are read until the first row with no entered act text, and at most rows 0 to 201.
        Do
            If saisiefse(indsto1).prestasaisie = "" Then Exit Do
            indsto2 = 0
            Do
                ' A zero link points at slot 0, whose code initnoufds leaves empty, so it also
                ' ends the inner loop.
                If facfse.prest(saisiefse(indsto1).prestfac(indsto2)).presta_Renamed = "" Then Exit Do
                facfse.ident.mttotal = facfse.ident.mttotal + arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).montantpaye)
                If tpAmo Then
                    ' An AMO rate above 100 with an AMO reimbursement covering the whole paid
                    ' amount leaves nothing to the patient: mtdu is unchanged and the full paid
                    ' amount counts as AMO.
                    If facfse.prest(saisiefse(indsto1).prestfac(indsto2)).tauxremb > 100 And facfse.prest(saisiefse(indsto1).prestfac(indsto2)).rembamo >= facfse.prest(saisiefse(indsto1).prestfac(indsto2)).montantpaye Then
                        facfse.ident.mtdu = facfse.ident.mtdu
                        totalamo = totalamo + arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).montantpaye)
                    Else
                        ' With forcing code 5 or donneeforcee(4), the stored rembamo is taken as
                        ' the AMO share. Example: paid 30 and rembamo 21 add 9 to mtdu and 21 to
                        ' the AMO total.
                        If forcagerembamoacteNGAP(saisiefse(indsto1).prestfac(indsto2)) Or facfse.prest(saisiefse(indsto1).prestfac(indsto2)).donneeforcee(4) Then
                            facfse.ident.mtdu = facfse.ident.mtdu + arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).montantpaye) - arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).rembamo)
                            totalamo = totalamo + arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).rembamo)
                        Else
                            '  CHANGEMENT IMPACT FIN DE VIE , mtm reduit de la base AMO

                            facfse.ident.mtdu = facfse.ident.mtdu + arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).montantpaye) - arrondi1(arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).baseremb) * facfse.prest(saisiefse(indsto1).prestfac(indsto2)).tauxremb / 100) _
                                          + arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).mtm)
                            ' Otherwise the AMO share is computed as base × rate / 100, less mtm.
                            ' Example: paid 30, base 25, rate 70 and mtm 0 give an AMO share of
                            ' 17.5 and add 12.5 to mtdu.
                            totalamo = totalamo + arrondi1(arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).baseremb) * facfse.prest(saisiefse(indsto1).prestfac(indsto2)).tauxremb / 100) - arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).mtm)
                        End If
                    End If
                    ' The complementary share is subtracted from mtdu per act here; the final step
                    ' below replaces this per-act sum with the sheet-level figure.
                    If tpComp Then
                        facfse.ident.mtdu = facfse.ident.mtdu - arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).rembcomp)
                        totalcomp = totalcomp + arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).rembcomp)
                    End If
                Else
                    ' Without AMO third-party payment the patient owes the full paid amount, less
                    ' the complementary share when tpComp is set.
                    facfse.ident.mtdu = facfse.ident.mtdu + arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).montantpaye)
                    If tpComp Then
                        facfse.ident.mtdu = facfse.ident.mtdu - arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).rembcomp)
                        totalcomp = totalcomp + arrondi1(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).rembcomp)
                    End If
                End If
                ' MODIFICATION SUITE CORRECTION BLOQUANTE
                ' ajout des montants des prestations auto
                If facfse.prest(saisiefse(indsto1).prestfac(indsto2)).prestaauto IsNot Nothing Then
                    ' Automatic entries are read from index 1 up to UBound; index 0 is not used.
                    ' Each base, rounded to cents, is added to the AMO total and deducted from
                    ' mtdu.
                    If VB.Information.UBound(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).prestaauto) > 0 Then
                        Dim autoPresta As Short
                        For autoPresta = 1 To VB.Information.UBound(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).prestaauto)
                            totalamo = totalamo + Math.Round(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).prestaauto(autoPresta).baseremb * 100) / 100
                            totalamo = Math.Round(totalamo * 100) / 100
                            facfse.ident.mtdu = facfse.ident.mtdu - (Math.Round(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).prestaauto(autoPresta).baseremb * 100) / 100)
                            facfse.ident.mtdu = Math.Round(facfse.ident.mtdu * 100) / 100
                        Next
                    End If
                End If
                indsto2 = indsto2 + 1
            Loop While indsto2 <= 201
            indsto1 = indsto1 + 1
        Loop While indsto1 <= 201
        'indsto1 ---> prestation
        'indsto2 ----> detail acte

        majcsv.sqlstr = enrmut.nocontrat
        ' DI-13526 ne pas calculer le remboursement complémentaire si dossier STS
        If utilisationSTS Then
            ' With STS the complementary total stays the per-act sum; otherwise totalrembcomp
            ' computes it from the contract, the per-act sum, the sheet total and the AMO total.
            totalcompfac = totalcomp
        Else
            ' enrmut carries the contract data that was read just above.
            totalcompfac = totalrembcomp(enrmut, totalcomp, facfse.ident.mttotal, totalamo)
        End If

        ' The SMG lines are deducted from mtdu, with a floor of zero. Example: mtdu 10 with a DAP
        ' base of 15 gives 0, and the AMO total still grows by 15.
        If facfse.ident.SMGfse = "O" Or (facfse.ident.acctfse = "O" And regimeAt08) Then
            If facfse.ident.SMGfse = "O" Then
                'DAP
                If facfse.prestSMGR.presta_Renamed = "DAP" Then
                    totalamo = totalamo + facfse.prestSMGR.baseremb
                    If facfse.ident.mtdu > facfse.prestSMGR.baseremb Then
                        facfse.ident.mtdu = facfse.ident.mtdu - facfse.prestSMGR.baseremb
                    Else
                        facfse.ident.mtdu = 0
                    End If
                End If
                'FPC
                If facfse.prestSMGNR.presta_Renamed = "SGA" Then
                    totalamo = totalamo + (facfse.prestSMGNR.montantpaye)
                    If facfse.ident.mtdu > facfse.prestSMGNR.montantpaye Then
                        facfse.ident.mtdu = facfse.ident.mtdu - (facfse.prestSMGNR.montantpaye)
                    Else
                        facfse.ident.mtdu = 0
                    End If
                End If
            Else
                ' For AT sheets only a DAT line on prestSMGR is counted; the SGA line is not
                ' checked in this case.
                If facfse.prestSMGR.presta_Renamed = "DAT" Then
                    totalamo = totalamo + facfse.prestSMGR.baseremb
                    If facfse.ident.mtdu > facfse.prestSMGR.baseremb Then
                        facfse.ident.mtdu = facfse.ident.mtdu - facfse.prestSMGR.baseremb
                    Else
                        facfse.ident.mtdu = 0
                    End If
                End If
            End If
        End If

        ' totalcomp was already subtracted per act, so adding it back and subtracting totalcompfac
        ' applies the sheet-level figure instead. Example: mtdu 20 after subtracting totalcomp 8,
        ' with totalcompfac 10, gives 20 - 10 + 8 = 18.
        facfse.ident.mtdu = arrondi1(facfse.ident.mtdu - totalcompfac + totalcomp)
        interface_librairie.miseAJourTotal_Fse()
        globtotalao = totalamo

    End Sub

    ''' <summary>
    ''' Rebuilds the NGAP forcing list of slot indice from the forcage column of the act's row in
    ''' prestations. Only the first character is kept, stored at index 1 (index 0 is unused). An
    ''' unknown code or an empty column leaves the count at 0 without resizing the array.
    ''' </summary>
    Public Sub rmpforcageacteNGAP(ByVal indice As Object)
        ' 01/09/2005 - cf TCE

        'ajout false suite correction bloquante avril 2012
        'REINITIALISATION DU NOMBRE DE FORCAGE
        facfse.prest(indice).nbforcageacteNGAP = 0

        'LECTURE DES DONNEES
        Dim Template0 As DAO.Recordset

        ' The act code must already be stored in the slot; mvpresta calls this right after setting
        ' presta_Renamed.
        Template0 = bdd.OpenRecordset("select * from prestations where code='" & Replace(facfse.prest(indice).presta_Renamed, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If Not (Template0.EOF And Template0.BOF) Then
            'PREMIER ENREGISTREMENT
            'CONTRAINTE DE 1 CARACTERE DANS LE ENR
            If videsinull(Template0.Fields("forcage")) <> "" Then
                facfse.prest(indice).nbforcageacteNGAP = facfse.prest(indice).nbforcageacteNGAP + 1
                ' ReDim without Preserve drops any earlier entries, so the list holds at most this
                ' one entry after the call.
                ReDim facfse.prest(indice).forcageacteNGAP(facfse.prest(indice).nbforcageacteNGAP)
                facfse.prest(indice).forcageacteNGAP(facfse.prest(indice).nbforcageacteNGAP) = Left(Template0.Fields("forcage").Value, 1)
            End If
        End If

        Template0.Close()
        Template0 = Nothing

    End Sub

    'Ajout suite aux corrections bloquantes avril 2012
    Public Sub rmp5forcageacteNGAP(ByVal indice As Object)
        ' Adds forcing code "5" to slot indice unless it is already listed. Example: count 1
        ' holding "A" becomes count 2 holding "A" then "5".
        Dim indic As Integer

        'Recherche de la forcage 5 dans la tables des prestations

        For indic = 1 To facfse.prest(indice).nbforcageacteNGAP
            If facfse.prest(indice).forcageacteNGAP(indic) = "5" Then
                Exit Sub
            End If
        Next indic

        'Ajout d'un forcage 5 supplementaire

        facfse.prest(indice).nbforcageacteNGAP = facfse.prest(indice).nbforcageacteNGAP + 1
        ' Preserve keeps the existing entries at indexes 1 to the old count; the new "5" takes the
        ' next index.
        ReDim Preserve facfse.prest(indice).forcageacteNGAP(facfse.prest(indice).nbforcageacteNGAP)
        facfse.prest(indice).forcageacteNGAP(facfse.prest(indice).nbforcageacteNGAP) = "5"

    End Sub

    'Ajout suite aux corrections bloquantes avril 2012
    Public Sub enleve5forcageacteNGAP(ByVal indice As Object)
        ' Removes the first "5" from the forcing list of slot indice by shifting later entries
        ' down one place and shrinking the array. Example: "5", "A" with count 2 becomes "A" with
        ' count 1. Any further "5" stays.
        Dim indic1 As Integer
        Dim indic2 As Integer

        'suppression du marqueur forcage 5 présent dans la feuille de soins précédente

        If facfse.prest(indice).nbforcageacteNGAP > 0 Then
            For indic1 = 1 To facfse.prest(indice).nbforcageacteNGAP
                If facfse.prest(indice).forcageacteNGAP(indic1) = "5" Then
                    ' Each entry after the removed one moves one index down before the last
                    ' position is cut off by the ReDim.
                    For indic2 = indic1 To facfse.prest(indice).nbforcageacteNGAP - 1
                        facfse.prest(indice).forcageacteNGAP(indic2) = facfse.prest(indice).forcageacteNGAP(indic2 + 1)
                    Next indic2
                    facfse.prest(indice).nbforcageacteNGAP = facfse.prest(indice).nbforcageacteNGAP - 1
                    ReDim Preserve facfse.prest(indice).forcageacteNGAP(facfse.prest(indice).nbforcageacteNGAP)
                    Exit Sub
                End If
            Next indic1
        End If

    End Sub

    'Ajout suite aux corrections bloquantes avril 2012
    Public Function forcagerembamoacteNGAP(ByVal indice As Object) As Boolean
        ' True when any entry from 1 to the count is "5"; a count of 0 gives False. calcultotfds
        ' uses this to take the stored rembamo as the AMO share.
        Dim indconst As Integer

        forcagerembamoacteNGAP = False

        For indconst = 1 To facfse.prest(indice).nbforcageacteNGAP
            If facfse.prest(indice).forcageacteNGAP(indconst) = "5" Then forcagerembamoacteNGAP = True
        Next indconst

    End Function

    'correction bug 65 script 702 du 08/03/2002 pour conversion comma
    Public Function arrondi1(ByVal montantentree As Object) As Double
        ' The amount is written with three decimals. A third decimal of 5 gets 0.001 added before
        ' rounding to two decimals, so a halfway case no longer depends on the formatter's tie
        ' rule. Example: 2.345 becomes 2.346 and gives 2.35, while 2.344 gives 2.34. Only the
        ' third formatted digit is tested, so 2.3449 is first shown as 2.345 and also gives 2.35.
        If Val(Right(VB6.Format(montantentree, "000000000000.000"), 1)) = 5 Then
            arrondi1 = VB6.Format(montantentree + 0.001, "000000000000.00")
        Else
            arrondi1 = VB6.Format(montantentree, "000000000000.00")
        End If
    End Function
    'correction bug 65 script 702 du 08/03/2002 pour conversion comma
    Public Function arrondi5(ByVal montantentree As Object) As Object
        ' DI-13526 ne peut pas convertir DBNULL en double
        If IsDBNull(montantentree) = False Then

            ' The same method one level finer: six decimals are checked and five are kept.
            ' Example: 1.0000005 becomes 1.0000015 and gives 1.00001. DBNull is returned unchanged
            ' instead of being converted.
            If Val(Right(VB6.Format(montantentree, "000000000000.000000"), 1)) = 5 Then
                arrondi5 = CDbl(VB6.Format(montantentree + 0.000001, "000000000000.00000"))
            Else
                arrondi5 = CDbl(VB6.Format(montantentree, "000000000000.00000"))
            End If

        Else
            arrondi5 = DBNull.Value
        End If
    End Function

    ''' <summary>
    ''' Rounds to cents by scaling by 100, formatting with no decimals and dividing back. Example:
    ''' 2.3449 becomes 234.49, then 234, then 2.34. Val reads the digit-only text whatever the
    ''' decimal separator of the current culture.
    ''' </summary>
    Public Function arrondi0(ByVal montantentree As Object) As Double
        arrondi0 = Val(VB6.Format(montantentree * 100, "00000000000")) / 100
    End Function
End Module
