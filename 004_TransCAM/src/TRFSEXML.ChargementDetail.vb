' Copies the per-prestation values read from the XML input into the billing engine's prestation
' records, and sets the no-card VITALE situation. For one FSE line, chargedetailxml walks the
' positions listed in Strfse.saisiefse(indice).prestfac. For each sub-field whose XML count is
' positive and covers that position, it writes the XML value into Strfse.facfse.prest, then calls
' BC99_XML and raises the paid amount to at least the reimbursement base. XML-side arrays are
' offset by one from the engine side: line indice reads saisiexml(indice + 1), and position
' indprest reads element indprest + 1. chargerssvitalexml returns 0 on success or shows a message
' and returns -1, taking the situation code either straight from the XML or building it from the
' libellevitale table and the card's regime code.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module trfsexml

    ''' <summary>
    ''' Procédure détaillée de chargement des informations de la saisie XML dans le moteur de facturation
    ''' </summary>
    ''' <param name="indice">ligne de la fse pour laquelle on charge les prestations</param>
    Public Sub chargedetailxml(ByRef indice)
        ' indprest counts positions on the FSE line from 0, and prestfac(indprest) gives the
        ' matching entry in Strfse.facfse.prest, so every write below goes through that mapping.
        Dim indprest As Short
        indprest = 0
        ' i is used only by the modifier loop further down.
        Dim i As Integer
        ' Stops at the first zero in prestfac or after position 201, whichever comes first.
        ' AndAlso keeps prestfac from being read past 201, and a line whose prestfac(0) is 0
        ' leaves the engine untouched.
        While indprest <= 201 AndAlso Strfse.saisiefse(indice).prestfac(indprest) <> 0



            '**************************************************************************
            '***                     Sous indice DETAIL                             ***
            '**************************************************************************
            If inddetailxml(indice + 1) > 0 Then
                ' Each sub-field follows this pattern: the count array at indice + 1 holds how
                ' many values the XML gave for the line, and only positions below it are copied.
                ' With a count of 2, positions 0 and 1 get XML values and position 2 keeps what
                ' the engine already holds.
                If indprest < inddetailxml(indice + 1) Then
                    ' The detail value is stored only if controleprestadetCCAM accepts it.
                    If controleprestadetCCAM(saisiexml(indice + 1).detail(indprest + 1)) Then
                        Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).detaildent = saisiexml(indice + 1).detail(indprest + 1)
                    Else
                        ' A rejected value is reported and the field is blanked rather than left
                        ' with earlier content, and loading carries on with the other sub-fields.
                        MsgBox("Prestation Détaillée invalide : " & saisiexml(indice + 1).detail(indprest + 1) & " ... supprimée ...")
                        Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).detaildent = ""
                    End If
                End If
            End If
            '***********************************************************
            '****    Sous-indice QD Qualificatif de la dent        ****
            '***********************************************************
            If indqdxml(indice + 1) > 0 Then
                If indprest < indqdxml(indice + 1) Then
                    ' Copied as given, like the cp, ep, datep and qte values below, with no check
                    ' in this method.
                    Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).qualifdep = saisiexml(indice + 1).qd(indprest + 1)
                End If
            End If
            '***********************************************************
            '****    Sous-indice CP Complement de prestation       ****
            '***********************************************************
            If indcpxml(indice + 1) > 0 Then
                If indprest < indcpxml(indice + 1) Then
                    Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).complementp = saisiexml(indice + 1).cp(indprest + 1)
                End If
            End If
            '***********************************************************
            '****    Sous-indice PRIX Prix des prestations         ****
            '***********************************************************
            If indprixxml(indice + 1) > 0 Then
                If indprest < indprixxml(indice + 1) Then
                    ' Only a strictly positive price overrides montantpaye. A zero or negative
                    ' price leaves the amount as it was, and the amount may still be raised to
                    ' baseremb at the end of the loop.
                    If saisiexml(indice + 1).prix(indprest + 1) > 0 Then
                        Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).montantpaye = saisiexml(indice + 1).prix(indprest + 1)
                    End If
                End If
            End If
            '***********************************************************
            '****    Sous-indice Complement de Prestation          ****
            '***********************************************************
            If indepxml(indice + 1) > 0 Then
                If indprest < indepxml(indice + 1) Then
                    Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).ep = saisiexml(indice + 1).ep(indprest + 1)
                End If
            End If
            '***********************************************************
            '****    Sous-indice DatePrestation                    ****
            '***********************************************************
            If inddatepxml(indice + 1) > 0 Then
                If indprest < inddatepxml(indice + 1) Then
                    Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).datep = saisiexml(indice + 1).datep(indprest + 1)
                End If
            End If
            '***********************************************************
            '****    Sous-indice QT Quantité des prestations       ****
            '***********************************************************
            If indqtexml(indice + 1) > 0 Then
                If indprest < indqtexml(indice + 1) Then
                    Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).quantite = saisiexml(indice + 1).qte(indprest + 1)
                End If
            End If
            '***********************************************************
            '****    Sous-indice Justificatif de la prestation     ****
            '***********************************************************
            If indjustxml(indice + 1) > 0 Then
                If indprest < indjustxml(indice + 1) Then
                    ' An empty justification is skipped, so it never clears an existing code.
                    If saisiexml(indice + 1).just(indprest + 1) <> "" Then
                        ' The same XML value goes to codjustifCCAM for a CCAM prestation and to
                        ' codjustif otherwise.
                        If Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                            'on doit mettre le justifcaticf
                            Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).codjustifCCAM = saisiexml(indice + 1).just(indprest + 1)
                        Else
                            Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).codjustif = saisiexml(indice + 1).just(indprest + 1)
                        End If
                    End If
                End If
            End If
            '***********************************************************
            '****    Sous-indice CCAM activite CCAM                ****
            '***********************************************************
            If indactccamxml(indice + 1) > 0 Then
                ' Activity, treatment phase, association, exceptional reimbursement and modifiers
                ' are applied only to prestations flagged prestaCCAM. For other prestations, the
                ' XML values at these positions are ignored without any message.
                If indprest < indactccamxml(indice + 1) Then
                    'gestion activite ccam
                    If Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                        'nouvelle activite ccam
                        Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).activiteCCAM = saisiexml(indice + 1).actccam(indprest + 1)
                    End If
                End If
            End If
            '***********************************************************
            '****    Sous-indice CCAM phase de traitement CCAM     ****
            '***********************************************************
            If indptccamxml(indice + 1) > 0 Then
                If indprest < indptccamxml(indice + 1) Then
                    'gestion phase de traitement ccam
                    If Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                        Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).phasetraitementCCAM = saisiexml(indice + 1).ptccam(indprest + 1)
                    End If
                End If
            End If
            '***********************************************************
            '****    Sous-indice CCAM association CCAM             ****
            '***********************************************************
            If indassccamxml(indice + 1) > 0 Then
                If indprest < indassccamxml(indice + 1) Then
                    'gestion association ccam
                    If Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                        Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).associationCCAM = saisiexml(indice + 1).assccam(indprest + 1)
                    End If
                End If
            End If
            '***********************************************************
            '****    Sous-indice CCAM remboursement exceptionnel  ****
            '***********************************************************
            If indreccamxml(indice + 1) > 0 Then
                If indprest < indreccamxml(indice + 1) Then
                    'gestion remboursement exceptionnel
                    If Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                        Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).remboursementexceptionnelCCAM = saisiexml(indice + 1).reccam(indprest + 1)
                    End If
                End If
            End If
            '***********************************************************
            '****    Sous-indice CCAM  Modificateur               ****
            '***********************************************************
            If indmodccamxml(indice + 1) > 0 Then
                If indprest < indmodccamxml(indice + 1) Then
                    'gestion modificateur
                    If Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                        'il y a un modificateur a traiter
                        With Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest))

                            ' Each character of the modifier string fills one slot, starting at
                            ' modAMO(1), so "AB" puts "A" in slot 1 and "B" in slot 2. Slots
                            ' beyond the string's length are not touched, and an empty string
                            ' skips the loop.
                            For i = 1 To Len(saisiexml(indice + 1).modCCAM(indprest + 1))

                                'remplissage mod par mod
                                .modCCAM.modAMO(i) = Mid(saisiexml(indice + 1).modCCAM(indprest + 1), i, 1)
                            Next i

                            ' CC13 receives the line's entry date and the filled modifier
                            ' structure, and it is called even when no character was copied.
                            CC13(Strfse.saisiefse(indice).datesaisie, .modCCAM, 4)

                        End With
                    End If
                End If
            End If
            ' Runs once per prestation, after all of its XML sub-fields are in place, with field
            ' 12 of the current situcps record and the entry date converted by CDate. A datesaisie
            ' that CDate cannot convert raises an exception and ends the loading.
            BC99_XML(indice, situcps(situec).Fields(12), CDate(Strfse.saisiefse(indice).datesaisie))
            ' Floors the paid amount at the reimbursement base, checked after BC99_XML so it sees
            ' the values left by that call. With montantpaye 20 and baseremb 23 the amount becomes
            ' 23, while 30 against 23 stays 30.
            If Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).montantpaye < Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).baseremb Then
                Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).montantpaye = Strfse.facfse.prest(Strfse.saisiefse(indice).prestfac(indprest)).baseremb
            End If
            ' Moves to the next position, and the XML arrays follow through indprest + 1.
            indprest = indprest + 1
        End While

    End Sub
    ''' <summary>
    ''' Gestion de la situation vitale en mode sans carte : on utilise directement le solde du fichier
    ''' </summary>
    Public Function chargerssvitalexml() As Integer
        ' A situation code given directly in the XML takes precedence over the label lookup.
        If patientxml.situationssvitale <> "" Then
            ' Only a numeric code is accepted. Anything else is reported, and the function returns
            ' -1 without changing ssvfse.situationsansvitale or the form.
            If IsNumeric(patientxml.situationssvitale) Then
                ssvfse.situationsansvitale = patientxml.situationssvitale
            Else
                MsgBox("Situation invalide en mode sans VITALE")
                Return -1
            End If
        Else
            ' Otherwise, the code is derived from the libellevitale row whose libelle matches the
            ' XML label.
            sqlstr = "PARAMETERS plibelle Text ( 255 ); select * from libellevitale" _
                & " where libelle=[plibelle]"


            Dim libellevitalerec As DAO.Recordset
            Dim libellequery As DAO.QueryDef = bdd.CreateQueryDef("", sqlstr)
            ' The trimmed label is bound as a query parameter instead of being concatenated into
            ' the SQL text.
            libellequery.Parameters("plibelle").Value = Trim(patientxml.libellevitale)
            libellevitalerec = libellequery.OpenRecordset()

            ' EOF and BOF both true means no row matched. The recordset and query are closed
            ' before returning -1.
            If libellevitalerec.EOF And libellevitalerec.BOF Then
                MsgBox(" libellé vitale inconnu en mode sans VITALE")
                libellevitalerec.Close()
                libellequery.Close()
                Return -1
            End If

            ' Only the first matching row is read. When couvertequiv is filled, the five-character
            ' code keeps its first digit, inserts the card's regime as two digits, and ends with
            ' its last two digits, dropping the middle two. For example, 345 formats as "00345"
            ' and, with regime 1, gives "0" & "01" & "45" = "00145".
            If videsinull(libellevitalerec.Fields("couvertequiv")) = "" Then
                'pas de couverture ald
                ssvfse.situationsansvitale = "00100"
            Else
                'couverture amo du regime de la vitale
                ssvfse.situationsansvitale = Left(Support.Format(libellevitalerec.Fields("couvertequiv").Value, "00000"), 1) _
                                        & Support.Format(VITALE.assure.Fields(VITALE_CODE_REGIME), "00") _
                                        & Right(Support.Format(libellevitalerec.Fields("couvertequiv").Value, "00000"), 2)
            End If
            ' The recordset and query are closed on this path as well as on the not-found path.
            libellevitalerec.Close()
            libellequery.Close()
        End If
        ' Reached only on the success paths. When attcmu is false, Combonpj on Formsoin is set to
        ' index 3.
        If facxml.ident.attcmu Then
            'pas d'affichage du mode puisque dans xml
        Else
            'on force la dg en mode normal
            Formsoin.Combonpj.SelectedIndex = 3
        End If
        ' 0 tells the caller the situation was set, since both failure paths have already returned
        ' -1.
        Return 0
    End Function

End Module
