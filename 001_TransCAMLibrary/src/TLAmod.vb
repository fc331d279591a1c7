' Registers, checks and exchanges data with a TLA reader through Fisisv32 calls, keeping the TLA,
' stockage_des, stockage_fse and patient tables of bdd in step with the device. Most reads run
' FISISV_TLA_IdentifierTLA, usually retried once after a 1024 result, then FISISV_RecupStruct(0,
' ...) into a GroupeSV whose numbered fields hold the device data. Writes go through
' CommencerZoneEntree, then CompleterZoneEntree, then a load or unload call. retour_de_visite
' drives TLA_RetourVisite, which unloads beneficiaries, PdT invoices and TLA invoices in that
' order and adds to module counters. Each device erase is preceded by an EchangeCPSok check.
Imports DAO
Imports TLSi_AssertionLibrary
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module TLAmod
    ' ****************************************
    '  DEFINITIONS
    Const TLA_TITRE As String = "TransCAM - Identification TLA"
    ''' <summary>
    ''' Value written to SDES_ETAT_TLA once an invoice has been unloaded. chargerLesFacturesTLA
    ''' writes 1 when it loads an invoice onto the device, and TLA_DechargerFacturesPdT only picks
    ''' up rows in state 1. Rows the device no longer holds are put back to 0, and invoices created
    ''' from TLA invoices are stored with 0 directly.
    ''' </summary>
    Public Const TLA_ETAT_DECHARGEE As Short = 2
    ''' <summary>
    ''' Passed as the version argument of every FISISV_TLA_IdentifierTLA call in this module, so it
    ''' governs how each identification here is requested.
    ''' </summary>
    Public Const TLA_VERSIONCDC As String = "SV140200"

    ' ****************************************
    '  ENUMERATIONS
    Enum eConfigTLA
        ''' <summary>
        ''' TLA_ConfigTLA yields NADA, 130 or 140 for one registered device. Only TLA_Config, which
        ''' looks at every non-deleted device, can yield 130_140. The value comes from the first
        ''' four upper-cased characters of identTLA compared with SV13 and SV14; any other prefix
        ''' leaves NADA.
        ''' </summary>
        eConfigTLA_NADA = 0
        eConfigTLA_130 = 1
        eConfigTLA_130_140 = 2
        eConfigTLA_140 = 3
    End Enum

    ' ****************************************
    '  TYPES
    Class fseStructure
        ''' <summary>
        ''' Filled from a structure of type 72 by TLA_RecupererFactures. Field 2 is the invoice
        ''' number used for the duplicate check, and fields 4 to 6 feed the orgadest lookup. Fields
        ''' 0 and 1 are copied into the group 73 sent back to the device, and field 0 also goes into
        ''' the group 150 reference block.
        ''' </summary>
        Public s72 As GroupeSV
        ''' <summary>
        ''' orgadest and centreInfo come from TLA_RechercheOrgadest. If either is empty,
        ''' TLA_StockerFacturesBdd marks the stored invoice as cancelled and to be handled by hand,
        ''' and "000" is sent or stored in place of the empty value.
        ''' </summary>
        Public orgadest As String
        Public centreInfo As String
        ''' <summary>
        ''' Stays 0 until TLA_StockerFacturesBdd creates the invoice row.
        ''' TLA_StockerBlocsFacturesBdd, mag2035.savfse2035 and mreglement.enregregfsetla read it
        ''' afterwards. An invoice found to be a duplicate keeps 0.
        ''' </summary>
        Public noStockage As Integer    ' Numéro de FSE interne (clé primaire dans la table stockage_des)
        ''' <summary>
        ''' groupesFse and typeGroupesFse are filled side by side: entry n of one is the group, and
        ''' entry n of the other is the RecupStruct return value it came with.
        ''' TLA_StockerFacturesBdd therefore reads both by the same index.
        ''' </summary>
        Public groupesFse As List(Of GroupeSV)  ' Groupes de la facture
        Public typeGroupesFse As List(Of Integer)   ' Types des groupes de la facture

        ''' <summary>
        ''' Creating the group and both lists here lets TLA_RecupererFactures assign s72.Buffer and
        ''' append groups straight away.
        ''' </summary>
        Public Sub New()
            s72 = New GroupeSV
            groupesFse = New List(Of GroupeSV)
            typeGroupesFse = New List(Of Integer)
        End Sub
    End Class

    ' ****************************************
    '  LOCAL VARIABLES
    Dim TLA_RetourVisite_fse_pdt_secur As Integer
    ''' <summary>
    ''' Totals of one unload run, shared by TLA_RetourVisite, TLA_DechargementBeneficiaires and the
    ''' three unload routines. The drivers reset them to 0, the routines add to them, each routine
    ''' zeroes its own totals on failure, and the drivers print them in the closing message. Calling
    ''' an unload routine on its own leaves earlier totals in place.
    ''' </summary>
    Dim TLA_RetourVisite_fse_pdt_part_secur As Integer
    Dim TLA_RetourVisite_dre_pdt_secur As Integer
    Dim TLA_RetourVisite_dre_pdt_part_secur As Integer
    Dim TLA_RetourVisite_fse_tla_secur As Integer
    Dim TLA_RetourVisite_dre_tla_secur As Integer
    Dim TLA_RetourVisite_fse_pdt_a_recharger As Integer
    Dim TLA_RetourVisite_dre_pdt_a_recharger As Integer
    Dim TLA_RetourVisite_beneficiaires As Integer

    ''' <summary>
    ''' Returns the device's functional type, read as a number from field 3 of structure 0, or 0
    ''' when identification fails. When field 3 holds "5", the result is 5. TLA_RetourVisite then
    ''' skips TLA invoices, and TLA_AfficherInfo reports everything allowed except TLA invoices.
    ''' </summary>
    Function TLA_LireType() As Integer
        Dim retour_tla As Integer
        Dim buffer As String
        Dim donn As New GroupeSV

        ' Lecture du type de la carte connectée
        retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        ' A 1024 result gets one pause and one retry; the retry's result is final. Any other
        ' non-zero result goes straight to TrapSSVError below.
        If retour_tla = 1024 Then
            Wait(tempsattentelongapreslecteur)
            Call Log("Erreur 1024 dans FISISV_TLA_IdentifierTLA dans liretype")
            retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        End If
        ' This pause runs whatever the identification returned, before structure 0 is read.
        Wait(tempsattentelongapreslecteur)

        If retour_tla = 0 Then
            ' FISISV_RecupStruct fills the 1000-space buffer with structure 0. SupprimerChamps
            ' clears the earlier fields before the GroupeSV splits the new buffer into numbered
            ' fields.
            buffer = New String(" "c, 1000)
            retour_tla = Fisisv32.FISISV_RecupStruct(0, buffer, 1000)
            donn.SupprimerChamps()
            donn.Buffer = buffer
            ' When the FORCAGE_DEBUG/typeTLA key in tcecini reads as a non-zero integer, the user
            ' may replace field 3 by hand. The device value is offered as the default, so pressing
            ' OK keeps it. Cancelling returns an empty string, which Val then turns into 0.
            If GetPrivateProfileint("FORCAGE_DEBUG", "typeTLA", 0, tcecini) <> 0 Then
                donn(3) = InputBox("FORCAGE : entrez le type de TLA" + vbCrLf + "[Défaut : " + donn(3) + "]", "FORCAGE", donn(3))
            End If
            ' Val reads the leading number of field 3, so " 5" gives 5 and non-numeric text gives
            ' 0.
            TLA_LireType = Val(donn(3))
            Exit Function
        Else
            ' TrapSSVError reports the failing code; the caller only sees 0.
            Call Fisisv32.TrapSSVError(retour_tla)
            TLA_LireType = 0
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Returns 0, 1 or 2 from three checks in turn: the module's TLA mode flag, an optional
    ''' TLA_Verifier call, and the practitioner's specialite. When bAvecVerifPraticien is set and
    ''' the result so far is above 0, the connected device's type can then lower it to 0. Each call
    ''' with bAvecVerifPraticien set identifies the device again, so callers that call this function
    ''' several times pay the reader pause each time.
    ''' </summary>
    Function TLA_FonctionsAutorisees(ByVal idprat As Integer, ByVal bAvecVerifTLA As Boolean, ByVal bAvecVerifPraticien As Boolean) As Short
        ' Valeurs retournées :
        ' 0 = Aucune fonction autorisée
        ' 1 = Toutes les fonctions sauf FSE+DRE pour PdT
        ' 2 = Intégralité des fonctions autorisées
        Dim pratRs As DAO.Recordset
        Dim rr As String
        Dim specialite As Object
        Dim retour_tla As Integer
        Dim buffer As String

        Dim donn As New GroupeSV

        ' Si le mode TLA est débrayé, on sort de suite
        If modeTLA = False Then
            TLA_FonctionsAutorisees = 0
            Exit Function
        End If

        ' Vérification du TLA connecté
        If bAvecVerifTLA = True Then
            ' TLA_Verifier shows its own messages for an unknown or changed device; this function
            ' only passes its 0 on.
            If TLA_Verifier() = 0 Then
                TLA_FonctionsAutorisees = 0 : Exit Function
            End If
        End If

        ' idprat is concatenated straight into the query. A missing row gives 0, and the recordset
        ' is still closed below, before the device check.
        pratRs = bdd.OpenRecordset("select specialite from praticien where idps = " & idprat)
        If pratRs.EOF Then
            TLA_FonctionsAutorisees = 0
        ElseIf GetPrivateProfileint("general", "toutTLA", 0, tcecini) <> 0 Then
            ' Si l'option 'toutTLA' est spécifiée, on retourne 2 systématiquement
            TLA_FonctionsAutorisees = 2
        Else
            ' Détermine si la spécialité du praticien interdit l'utilisation du TLA
            specialite = pratRs.Fields("specialite").Value
            ' These specialite codes give 0 before any other rule is tried, and 21 gives 2. Every
            ' other code goes through vbcartecps.dettypps. The 'toutTLA' option above is checked
            ' first and overrides this list.
            If specialite = "06" _
                OrElse specialite = "18" _
                OrElse specialite = "19" _
                OrElse specialite = "36" _
                OrElse specialite = "37" _
                OrElse specialite = "38" _
                OrElse specialite = "44" _
                OrElse specialite = "45" _
                OrElse specialite = "74" _
                OrElse specialite = "76" _
                OrElse specialite = "78" _
            Then
                TLA_FonctionsAutorisees = 0
            ElseIf specialite = "21" Then
                TLA_FonctionsAutorisees = 2
            Else
                ' The letter returned by dettypps is mapped as follows: A gives 2, R gives 1, and
                ' H, B or anything else give 0.
                rr = vbcartecps.dettypps(pratRs.Fields("specialite").Value)

                Select Case rr
                    Case "H"
                        TLA_FonctionsAutorisees = 0
                    Case "A"
                        TLA_FonctionsAutorisees = 2
                    Case "B"
                        TLA_FonctionsAutorisees = 0
                    Case "R"
                        TLA_FonctionsAutorisees = 1
                    Case Else
                        TLA_FonctionsAutorisees = 0
                End Select
            End If
        End If
        pratRs.Close()
        pratRs = Nothing

        ' On continue à déterminer le type de la carte connectée
        If bAvecVerifPraticien And TLA_FonctionsAutorisees > 0 Then
            ' This second phase is reached only when the practitioner check has left 1 or 2. The
            ' device's functional type, taken from field 3 of structure 0, may cut the result to
            ' 0. An identification failure here also gives 0.
            retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
            If retour_tla = 1024 Then
                Wait(tempsattentelongapreslecteur)
                Call Log("Erreur " & CStr(retour_tla) & " lors de FISISV_TLA_IdentifierTLA")
                retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
            End If
            Wait(tempsattentelongapreslecteur)
            If retour_tla = 0 Then
                buffer = New String(" "c, 1000)
                retour_tla = Fisisv32.FISISV_RecupStruct(0, buffer, 1000)
                donn.SupprimerChamps()
                donn.Buffer = buffer
                If GetPrivateProfileint("FORCAGE_DEBUG", "typeTLA", 0, tcecini) <> 0 Then
                    donn(3) = InputBox("FORCAGE : entrez le type de TLA" + vbCrLf + "[Défaut : " + donn(3) + "]", "FORCAGE", donn(3))
                End If
                ' Type 1 keeps only a result of 1, types 2 and 5 keep only 2, and type 4 gives 0.
                ' Type 3, or any unlisted type, leaves the result unchanged. For example,
                ' specialite 21 gives 2; a device of type 1 then turns it into 0, while a device
                ' of type 3 keeps 2.
                Select Case Val(donn(3))
                    Case 1
                        If TLA_FonctionsAutorisees <> 1 Then
                            TLA_FonctionsAutorisees = 0
                        End If
                    Case 2
                        If TLA_FonctionsAutorisees <> 2 Then
                            TLA_FonctionsAutorisees = 0
                        End If
                    Case 3
                    Case 4
                        TLA_FonctionsAutorisees = 0
                    Case 5
                        If TLA_FonctionsAutorisees <> 2 Then
                            TLA_FonctionsAutorisees = 0
                        End If
                End Select
            Else
                ' A failed identification returns 0 at once, after TrapSSVError has reported the
                ' code.
                Call Fisisv32.TrapSSVError(retour_tla)
                TLA_FonctionsAutorisees = 0
                Exit Function
            End If
        End If
    End Function

    ''' <summary>
    ''' Registers the connected device as a new TLA row. If the device reports 61522, the FSE header
    ''' is first offered and written, then the device is identified again. Structure 0 supplies
    ''' identTLA (field 0), versionLogiciel (1), numeroSerie (2), typeFonct (3), enteteNumeroFse (4)
    ''' and nbreIdentFact (5). Checks run in this order: serial present, serial not registered,
    ''' range unused, version prefix at least SV13. The first check to fail sets the return code
    ''' listed above.
    ''' </summary>
    Function TLA_CreerNouveau() As Integer
        ' Retour :  0 = Configuration réussie
        '           1 = Une configuration similaire est déjà enregistrée
        '           2 = Annulation par l'utilisateur
        '           3 = Erreur de lecture du numéro de série
        '           4 = Tranche de numérotation FSE déjà utilisée
        '           5 = Changement du logiciel lecteur TLA
        '           6 = Logiciel lecteur TLA trop ancien
        '           7 = TLA non connecté
        Dim retour_tla As Integer
        Dim TLArs As DAO.Recordset

        Dim donn As New GroupeSV
        Dim buffer As String
        Dim nfse As Short
        Dim cpt As Integer

        ' Lecture du type de la carte connectée
        retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        ' 61569 is reported as a reader that isn't a TLA reader and ends with code 7, before any
        ' database access.
        If retour_tla = 61569 Then
            MsgBox("Impossible de prendre en compte ce TLA : " & vbCrLf & "le lecteur connecté ne semble pas être un lecteur TLA.", MsgBoxStyle.Exclamation, TLA_TITRE)
            TLA_CreerNouveau = 7
            Exit Function
        End If
        If retour_tla = 61522 Then
            ' 61522 leads to the header offer. The proposed range is one above the highest
            ' enteteNumeroFse in the TLA table, deleted rows included, so a table whose highest
            ' range is 7 proposes 008000001-008999999.
            nfse = TLA_RechercherEnteteNoFseMax()
            If MsgBox("L'entête FSE n'a pas été initialisée sur ce TLA." & vbCrLf & vbCrLf & _
                      "Voulez-vous attribuer à ce TLA la tranche de " & vbCrLf & _
                      "numérotation [" & VB6.Format(nfse, "000") & "000001-" & VB6.Format(nfse, "000") & "999999] ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, TLA_TITRE) = MsgBoxResult.Yes Then
                donn.SupprimerChamps()
                donn.TypeDeGroupe = 200
                ' Group 200 carries one field: a fixed byte prefix followed by the three-digit
                ' range, so nfse 8 ends the field with "008". TLA_DefinirTrancheFSE builds exactly
                ' the same field.
                donn.AjouterChamp(Chr(0) & Chr(0) & _
                                  Chr(160) & Chr(5) & _
                                  Chr(128) & Chr(3) & _
                                  VB6.Format(nfse, "000"))

                ' Writing to the device takes three calls in this order: open the entry zone, add
                ' the group buffer, then load. Each result goes to TrapSSVError, but only the load
                ' result decides between going on and returning 2.
                retour_tla = Fisisv32.FISISV_TLA_CommencerZoneEntree()
                Call Fisisv32.TrapSSVError(retour_tla)
                retour_tla = Fisisv32.FISISV_TLA_CompleterZoneEntree(donn.Buffer, donn.Taillebuffer)
                Call Fisisv32.TrapSSVError(retour_tla)
                retour_tla = Fisisv32.FISISV_TLA_ChargerDonneesTLA(G_resVitale)
                Call Fisisv32.TrapSSVError(retour_tla)
                If retour_tla <> 0 Then
                    MsgBox("TransCAM n'a pas pu initialiser l'entête FSE sur ce TLA." & vbCrLf & _
                           "Essayez de procéder à cette initialisation manuellement." & vbCrLf & vbCrLf & _
                           "Il est conseillé d'utiliser la valeur : " & VB6.Format(nfse, "000"), MsgBoxStyle.Exclamation, TLA_TITRE)
                    ' A failed header write returns 2, the same code as a refusal by the user, and
                    ' asks for a manual setup with the proposed value.
                    TLA_CreerNouveau = 2
                    Exit Function
                End If
            Else
                TLA_CreerNouveau = 2
                Exit Function
            End If
        End If

        ' The device is identified again so that structure 0 reflects a header just written. On
        ' 1024, the pause here is 10000 DoEvents calls instead of Wait.
        retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        If retour_tla = 1024 Then
            For cpt = 1 To 10000
                System.Windows.Forms.Application.DoEvents()
            Next
            Call Log("Erreur 1024 sur FISISV_TLA_IdentifierTLA")
            retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        End If
        If retour_tla = 0 Then
            buffer = New String(" "c, 1000)
            retour_tla = Fisisv32.FISISV_RecupStruct(0, buffer, 1000)
            donn.SupprimerChamps()
            donn.Buffer = buffer
            ' Debug override of the serial number, shared with TLA_Verifier, TLA_IdentifierCourant
            ' and TLA_RecupererNoSerie. It applies when the device serial is empty or
            ' ForcageSerieMemeSiPasVide is 1, and only if the SerieTLA value reads as a non-zero
            ' integer. GetPrivateProfileString returns the count of characters copied, so Left
            ' keeps exactly that value: SerieTLA=12345 yields a count of 5 and the serial 12345.
            If donn(2) = "" Or GetPrivateProfileint("FORCAGE_DEBUG", "ForcageSerieMemeSiPasVide", 0, tcecini) = 1 Then
                If GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini) <> 0 Then
                    Dim lpRes As New VB6.FixedLengthString(255)
                    retour_tla = GetPrivateProfileString("FORCAGE_DEBUG", "SerieTLA", "", lpRes.Value, 255, tcecini)
                    donn(2) = Left(lpRes.Value, retour_tla)
                End If
            End If
            ' A serial made only of spaces counts as no serial and returns 3 without touching the
            ' database.
            If Len(Trim(donn(2))) = 0 Then
                MsgBox("Impossible de prendre en compte ce TLA : " & vbCrLf & _
                       "Son numéro de série n'est pas défini.", MsgBoxStyle.Exclamation, TLA_TITRE)
                TLA_CreerNouveau = 3
                Exit Function
            End If
            ' The serial is matched against non-deleted rows only, with single quotes doubled for
            ' the SQL literal. A match is never registered again: a changed identTLA or
            ' versionLogiciel returns 5, and otherwise the result is 1.
            TLArs = bdd.OpenRecordset("select * from TLA where supprime = false and numeroSerie = '" & Replace(donn(2), "'", "''") & "'")
            If TLArs.EOF = False Then
                If TLArs.Fields("identTLA").Value <> donn(0) Or TLArs.Fields("versionLogiciel").Value <> donn(1) Then
                    MsgBox("Le logiciel lecteur de ce TLA a changé." & vbCrLf & _
                           "Vous devez supprimer l'ancien TLA de votre système " & vbCrLf & _
                           "avant d'ajouter le nouveau.", MsgBoxStyle.Exclamation, TLA_TITRE)
                    TLArs.Close()
                    TLA_CreerNouveau = 5
                    Exit Function
                Else
                    MsgBox("Un TLA avec le même numéro de série (" & donn(2) & ") a déjà été configuré.", MsgBoxStyle.Exclamation, TLA_TITRE)
                    TLArs.Close()
                    TLA_CreerNouveau = 1
                    Exit Function
                End If
            Else
                ' Field 4 is trimmed and turned into a number, so a device field of "012" searches
                ' for enteteNumeroFse = 12. This query has no supprime filter, so a range held by
                ' a deleted TLA still blocks registration with code 4.
                Dim noEnteteFse As String = Val(Trim(donn(4)))
                TLArs.Close()
                TLArs = bdd.OpenRecordset("select * from TLA where enteteNumeroFse = " & noEnteteFse)
                If TLArs.EOF = False Then
                    MsgBox("Impossible de prendre en compte ce TLA : " & vbCrLf & _
                           "La tranche de numérotation [" & VB6.Format(noEnteteFse, "000") & "000001-" & VB6.Format(noEnteteFse, "000") & "999999]" & vbCrLf & _
                           "est déjà utilisée par un autre TLA.", MsgBoxStyle.Exclamation, TLA_TITRE)
                    TLArs.Close()
                    TLA_CreerNouveau = 4
                    Exit Function
                End If
                ' This is a plain string comparison on the first four characters. SV12 sorts below
                ' SV13 and returns 6; SV13 passes this test but triggers the warning below; SV14
                ' passes both. TLA_ConfigTLA and TLA_Config test the same prefixes.
                If Left(donn(0), 4) < "SV13" Then
                    MsgBox("Impossible de prendre en compte ce TLA : " & vbCrLf & _
                           "Cette version de TransCAM nécessite un TLA de version 1.40 ou supérieure.", MsgBoxStyle.Exclamation, TLA_TITRE)
                    TLArs.Close()
                    TLA_CreerNouveau = 6
                    Exit Function
                End If
                ' This only warns and registration continues. A device with prefix SV13 is later
                ' classed 130 by TLA_ConfigTLA, which makes chargerLesFacturesTLA refuse DRE
                ' loads.
                If Left(donn(0), 4) < "SV14" Then
                    MsgBox("La version du logiciel de ce TLA est inférieure à 1.40." & vbCrLf & _
                           vbCrLf & _
                           "TransCAM peut utiliser ce TLA, mais il ne vous sera pas possible de " & vbCrLf & _
                           "réaliser des Demandes de Remboursement Electroniques (DRE)." & vbCrLf & _
                           vbCrLf & _
                           "Nous vous recommandons d'effectuer la mise à jour de votre TLA" & vbCrLf & _
                           "en version 1.40. Contactez le fournisseur de votre matériel" & vbCrLf & _
                           "pour savoir comment effectuer cette mise à jour.", MsgBoxStyle.Exclamation, TLA_TITRE)
                End If
                ' The new row takes its six values straight from structure 0, with field 4 stored
                ' as a number. A return of 0 marks success.
                TLArs.AddNew()
                TLArs.Fields("identTLA").Value = donn(0)
                TLArs.Fields("versionLogiciel").Value = donn(1)
                TLArs.Fields("numeroSerie").Value = donn(2)
                TLArs.Fields("typeFonct").Value = donn(3)
                TLArs.Fields("enteteNumeroFse").Value = Val(Trim(donn(4)))
                TLArs.Fields("nbreIdentFact").Value = donn(5)
                TLArs.Update()
                TLArs.Close()
                TLArs = Nothing
                TLA_CreerNouveau = 0
                Exit Function
            End If
        Else
            ' On identification failure the result is whatever TrapSSVError returns for the code,
            ' which need not be one of the codes listed above.
            TLA_CreerNouveau = Fisisv32.TrapSSVError(retour_tla)
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Returns one more than the highest enteteNumeroFse in the TLA table, deleted rows included. A
    ''' MAX over an empty table still yields one row holding Null, so that case goes through
    ''' NullDonneZero rather than the EOF branch. With a highest range of 7, the result is 8.
    ''' </summary>
    Function TLA_RechercherEnteteNoFseMax() As Short
        Dim rr As DAO.Recordset

        rr = bdd.OpenRecordset("select max(enteteNumeroFse) as MAXFSE from TLA")
        If rr.EOF = True Then
            TLA_RechercherEnteteNoFseMax = 1
        Else
            TLA_RechercherEnteteNoFseMax = NullDonneZero(rr.Fields("MAXFSE")) + 1
        End If
        rr.Close()
        rr = Nothing
    End Function

    ''' <summary>
    ''' Marks the row as deleted instead of removing it. TLA_Verifier, TLA_IdentifierCourant,
    ''' TLA_Config and the serial check of TLA_CreerNouveau then ignore it, while its
    ''' enteteNumeroFse still blocks reuse of the same range. An unknown codeTLA changes nothing.
    ''' </summary>
    Sub TLA_Supprimer(ByVal notla As Integer)
        Dim TLArs As DAO.Recordset

        TLArs = bdd.OpenRecordset("select * from tla where codeTLA = " & notla)
        If TLArs.EOF = False Then
            TLArs.Edit()
            TLArs.Fields("supprime").Value = True
            TLArs.Update()
        End If
        TLArs.Close()
        TLArs = Nothing
    End Sub

    ''' <summary>
    ''' Identifies the device after a two-second wait and matches it to a non-deleted TLA row by
    ''' serial. The row's codeTLA is returned only when identTLA, versionLogiciel and
    ''' enteteNumeroFse all still match the device. Every other outcome returns 0, and all but the
    ''' silent codes below show a message.
    ''' </summary>
    Function TLA_Verifier() As Integer
        ' Retour :  0  =  TLA non vérifié
        '           >0 =  Code du TLA
        Dim retour_tla As Integer
        Dim TLArs As DAO.Recordset
        Dim donn As New GroupeSV
        Dim buffer As String

        ' Si le mode TLA est débrayé, on sort de suite
        If modeTLA = False Then
            TLA_Verifier = 0
            Exit Function
        End If

        ' Lecture du type de la carte connectée
        Wait(2)
        retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        If retour_tla = 1024 Then
            Wait(tempsattentelongapreslecteur)
            Call Log("Erreur 1024 lors de FISISV_TLA_IdentifierTLA dans verifier")
            retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        End If
        Wait(tempsattentelongapreslecteur)

        If retour_tla <> 0 Then
            Select Case retour_tla
                ' 1024 (still failing after the retry) and 61569 return 0 with no message of their
                ' own. 61522 and every other code are explained to the user.
                Case 1024, 61569
                Case 61522
                    MsgBox("TransCAM ne peut pas prendre en compte ce TLA car son entête FSE n'a pas été initialisée.", MsgBoxStyle.Exclamation, TLA_TITRE)
                Case Else
                    Call Fisisv32.TrapSSVError(retour_tla)
                    MsgBox("Impossible de prendre en compte ce TLA : une erreur SESAM-Vitale a été rencontrée.", MsgBoxStyle.Exclamation, TLA_TITRE)
            End Select

            TLA_Verifier = 0
            Exit Function
        End If

        buffer = New String(" "c, 1000)
        retour_tla = Fisisv32.FISISV_RecupStruct(0, buffer, 1000)
        donn.SupprimerChamps()
        donn.Buffer = buffer
        If donn(2) = "" Or GetPrivateProfileint("FORCAGE_DEBUG", "ForcageSerieMemeSiPasVide", 0, tcecini) = 1 Then
            If GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini) <> 0 Then
                Dim lpRes As New VB6.FixedLengthString(255)
                retour_tla = GetPrivateProfileString("FORCAGE_DEBUG", "SerieTLA", "", lpRes.Value, 255, tcecini)
                donn(2) = Left(lpRes.Value, retour_tla)
            End If
        End If
        ' Uses the same serial override and quoting as TLA_CreerNouveau, so a forced serial must
        ' match the one registered.
        TLArs = bdd.OpenRecordset("select * from TLA where supprime = false and numeroSerie = '" & Replace(donn(2), "'", "''") & "'")
        If TLArs.EOF = False Then
            If TLArs.Fields("identTLA").Value <> donn(0) Or TLArs.Fields("versionLogiciel").Value <> donn(1) Then
                MsgBox("TransCAM ne peut pas prendre en compte ce TLA car le logiciel lecteur de ce TLA a changé.", MsgBoxStyle.Exclamation, TLA_TITRE)
                TLA_Verifier = 0
            Else
                ' Val(donn(4)) is compared numerically with the stored range, so "012" on the
                ' device matches 12 in the table.
                If TLArs.Fields("enteteNumeroFse").Value <> Val(donn(4)) Then
                    MsgBox("TransCAM ne peut pas prendre en compte ce TLA car sa tranche de numérotation FSE a été modifiée depuis sa configuration.", MsgBoxStyle.Exclamation, TLA_TITRE)
                    TLA_Verifier = 0
                Else
                    ' On a trouvé un TLA en base de données et rien n'a changé
                    TLA_Verifier = TLArs.Fields("codeTLA").Value
                End If
            End If
        Else
            MsgBox("TransCAM ne peut pas prendre en compte ce TLA car il n'a pas été configuré.", MsgBoxStyle.Exclamation, TLA_TITRE)
            TLA_Verifier = 0
        End If
        TLArs.Close()
        TLArs = Nothing
    End Function

    ''' <summary>
    ''' Builds a multi-line text describing the device and, for each practitioner slot counted in
    ''' field 5, the counts held in structures 1 to n. It returns an empty string when
    ''' identification fails. For practitioners found in the praticien table it also calls
    ''' TLA_FonctionsAutorisees and, when that gives 2, TLA_LireType; each of these identifies the
    ''' device again.
    ''' </summary>
    Function TLA_AfficherInfo() As String
        Dim i As Short
        Dim donn As New GroupeSV, Retour_infos As String, ss As String
        Dim sRet As Integer
        Dim buffer As String, prats As DAO.Recordset

        buffer = ""
        Retour_infos = ""

        ' Unlike the other readers, there is no retry on 1024 here: any non-zero code is reported
        ' and gives an empty string.
        sRet = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        Call Fisisv32.TrapSSVError(sRet)
        If sRet <> 0 Then
            TLA_AfficherInfo = ""
            Exit Function
        End If
        buffer = New String(" "c, 1000)
        sRet = Fisisv32.FISISV_RecupStruct(0, buffer, 1000)
        donn.SupprimerChamps()
        donn.Buffer = buffer
        Retour_infos = Retour_infos + "Informations sur le TLA : " + vbCrLf
        Retour_infos = Retour_infos + vbTab + "Numéro d'identification du TLA : " + donn(0) + vbCrLf
        Retour_infos = Retour_infos + vbTab + "Numéro de version du logiciel TLA : " + donn(1) + vbCrLf
        Retour_infos = Retour_infos + vbTab + "Numéro de série : " + donn(2) + vbCrLf
        Retour_infos = Retour_infos + vbTab + "Type fonctionnel : " + donn(3)
        Retour_infos = Retour_infos + " (" + TLA_LibelleTypeFonctionnel(donn(3)) + ")"
        Retour_infos = Retour_infos + vbCrLf
        Dim entfse As Short = CShort(Val(donn(4)))
        ' The range is shown as its three-digit prefix followed by 000001 and 999999, so a field 4
        ' of "8" prints [008000001-008999999].
        Retour_infos = Retour_infos + vbTab + "Tranche de numérotation FSE : [" + VB6.Format(donn(4), "000") + "000001-" + VB6.Format(donn(4), "000") + "999999]" + vbCrLf
        Retour_infos = Retour_infos + vbTab + "Nombre de praticiens mémorisés : " + donn(5) + vbCrLf

        ss = donn(5)
        ' Structures 1 up to the count in field 5 are read. A read returning 0 or less is skipped
        ' silently, and a count of 0 leaves the loop empty.
        For i = 1 To CShort(Val(ss))
            buffer = New String(" "c, 1000)
            If Fisisv32.FISISV_RecupStruct(i, buffer, 1000) > 0 Then
                donn.SupprimerChamps()
                donn.Buffer = buffer
                Retour_infos = Retour_infos + vbCrLf
                ' Practitioners are matched on noidentfac and cleidentfac, taken from fields 0 and
                ' 1. An unknown pair is labelled with its slot number and both fields.
                prats = bdd.OpenRecordset("select * from praticien where noidentfac = '" & Replace(donn(0), "'", "''") & "' and cleidentfac = '" & Replace(donn(1), "'", "''") & "'")
                If prats.EOF = True Then
                    Retour_infos = Retour_infos + "Praticien " & CStr(i) & " (" & donn(0) & donn(1) & ") : " & vbCrLf
                Else
                    Retour_infos = Retour_infos & prats.Fields("nomps").Value & " " & prats.Fields("prenomps").Value & " (" & donn(0) & donn(1) & ") : " & vbCrLf
                    ' The allowed-function line appears only for known practitioners. A result of
                    ' 2 is refined by the device type: type 5 reads as everything except TLA
                    ' invoices.
                    Select Case TLA_FonctionsAutorisees(prats.Fields("idps").Value, False, True)
                        Case 2
                            If TLA_LireType() <> 5 Then
                                Retour_infos = Retour_infos & vbTab + "Fonctions TLA autorisées  : Toutes" & vbCrLf
                            Else
                                Retour_infos = Retour_infos & vbTab + "Fonctions TLA autorisées  : Toutes sauf factures TLA" & vbCrLf
                            End If
                        Case 1
                            Retour_infos = Retour_infos & vbTab + "Fonctions TLA autorisées  : Toutes sauf fonctions PdT" & vbCrLf
                        Case 0 : Retour_infos = Retour_infos & vbTab + "Fonctions TLA autorisées  : Aucune" & vbCrLf
                    End Select
                End If
                prats.Close()
                prats = Nothing

                ' Fields 2 to 10 of the practitioner structure are printed, except field 7;
                ' TLA_CompterInfosStockees adds fields 3 and 7 together.
                Retour_infos = Retour_infos + vbTab + "Données bénéficiaires stockées : " + donn(2) + vbCrLf
                Retour_infos = Retour_infos + vbTab + "FSE créées sur le TLA : " + donn(3) + vbCrLf
                Retour_infos = Retour_infos + vbTab + "FSE PdT (Poste de Travail) : " + donn(4) + vbCrLf
                Retour_infos = Retour_infos + vbTab + "FSE PdT sécurisées : " + donn(5) + vbCrLf
                Retour_infos = Retour_infos + vbTab + "FSE PdT partiellement sécurisées : " + donn(6) + vbCrLf

                Retour_infos = Retour_infos + vbTab + "DRE PdT : " + donn(8) + vbCrLf
                Retour_infos = Retour_infos + vbTab + "DRE PdT sécurisées : " + donn(9) + vbCrLf
                Retour_infos = Retour_infos + vbTab + "DRE PdT partiellement sécurisées : " + donn(10) + vbCrLf
            End If
        Next
        TLA_AfficherInfo = Retour_infos
    End Function

    ''' <summary>
    ''' Writes tranche to the device header using the same group 200 and three-call sequence as
    ''' TLA_CreerNouveau. On a non-zero load result it only shows a message, so callers get no
    ''' status back. tranche is passed ByRef but not changed.
    ''' </summary>
    Sub TLA_DefinirTrancheFSE(ByRef tranche As Short)
        Dim donn As New GroupeSV
        Dim sRet As Integer

        donn.SupprimerChamps()
        donn.TypeDeGroupe = 200
        donn.AjouterChamp(Chr(0) & Chr(0) & _
                          Chr(160) & Chr(5) & _
                          Chr(128) & Chr(3) & _
                          VB6.Format(tranche, "000"))

        sRet = Fisisv32.FISISV_TLA_CommencerZoneEntree()
        Call Fisisv32.TrapSSVError(sRet)
        sRet = Fisisv32.FISISV_TLA_CompleterZoneEntree(donn.Buffer, donn.Taillebuffer)
        Call Fisisv32.TrapSSVError(sRet)
        sRet = Fisisv32.FISISV_TLA_ChargerDonneesTLA(G_resVitale)
        Call Fisisv32.TrapSSVError(sRet)
        If sRet <> 0 Then
            MsgBox("TransCAM n'a pas pu initialiser l'entête FSE sur ce TLA." & vbCrLf & _
                   "Essayez de procéder à cette initialisation manuellement." & vbCrLf & vbCrLf & _
                   "Il est conseillé d'utiliser la valeur : " & VB6.Format(tranche, "000"), MsgBoxStyle.Exclamation, TLA_TITRE)
        End If
    End Sub

    ''' <summary>
    ''' Maps the numeric value of typefonct to a label; anything else, such as "5" or plain text, is
    ''' returned as given. Val reads leading digits, so " 2" and "2x" both give the label for 2.
    ''' </summary>
    Function TLA_LibelleTypeFonctionnel(ByVal typefonct As String) As String
        Select Case Val(typefonct)
            Case 1 : TLA_LibelleTypeFonctionnel = "Prescripteurs"
            Case 2 : TLA_LibelleTypeFonctionnel = "Auxilliaires Médicaux"
            Case 3 : TLA_LibelleTypeFonctionnel = "Prescripteurs & Auxilliaires Médicaux"
            Case 4 : TLA_LibelleTypeFonctionnel = "Pharmaciens"
            Case Else : TLA_LibelleTypeFonctionnel = typefonct
        End Select
    End Function

    ''' <summary>
    ''' Returns -1 when the device can't be identified or its data breaks the lookup. It returns 0
    ''' when no non-deleted row matches all four of identTLA, versionLogiciel, numeroSerie and
    ''' enteteNumeroFse, and the row's codeTLA otherwise. Unlike TLA_Verifier, it shows nothing for
    ''' a missing row and only logs it.
    ''' </summary>
    Function TLA_IdentifierCourant() As Integer
        ' Retourne le codeTLA du TLA connecté
        Dim retour_tla As Integer
        Dim buffer As String
        Dim donn As New GroupeSV
        Dim TLArs As DAO.Recordset = Nothing

        retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        If retour_tla = 0 Then
            buffer = New String(" "c, 1000)
            retour_tla = Fisisv32.FISISV_RecupStruct(0, buffer, 1000)
            donn.SupprimerChamps()
            donn.Buffer = buffer
            If donn(2) = "" Or GetPrivateProfileint("FORCAGE_DEBUG", "ForcageSerieMemeSiPasVide", 0, tcecini) = 1 Then
                If GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini) <> 0 Then
                    Dim lpRes As New VB6.FixedLengthString(255)
                    retour_tla = GetPrivateProfileString("FORCAGE_DEBUG", "SerieTLA", "", lpRes.Value, 255, tcecini)
                    donn(2) = Left(lpRes.Value, retour_tla)
                End If
            End If

            ' The error handler covers only the query and the reads after it; errors from the
            ' device calls above are not routed there. When it is reached, its message lists the
            ' four values used, so the device setup can be corrected.
            On Error GoTo erreur
            ' enteteNumeroFse is matched on Val(donn(4)), so the device field must start with its
            ' digits. The text fields have their single quotes doubled.
            TLArs = bdd.OpenRecordset("select * from tla where supprime = false " & _
                    "and identTLA = '" & Replace(donn(0), "'", "''") & "' " & _
                    "and versionLogiciel = '" & Replace(donn(1), "'", "''") & "' " & _
                    "and numeroSerie = '" & Replace(donn(2), "'", "''") & "' " & _
                    "and enteteNumeroFse = " & Val(donn(4)))

            If TLArs.EOF Then
                TLA_IdentifierCourant = 0
                Call Log("TLA non trouvé : '" & donn(0) & "' versionlog : '" & donn(1) & "'  numeroSerie = '" & donn(2) & "'  enteteNumeroFse = '" & Val(donn(4)) & "'")
            Else
                TLA_IdentifierCourant = TLArs.Fields("codeTLA").Value
            End If

            TLArs.Close()
            TLArs = Nothing

            Exit Function
        Else
            ' An identification failure returns -1 without TrapSSVError, so nothing is shown to
            ' the user.
            TLA_IdentifierCourant = -1
            Exit Function
        End If

' Reached only from errors raised after On Error GoTo erreur; both normal paths above leave with
' Exit Function.
erreur:
        Dim txt As String = ""

        txt = txt & "Erreur : impossible d'identifier le TLA connecté, il a probablement renvoyé des informations incorrectes." & vbCrLf
        txt = txt & "Vous devez impérativement corrigez le paramétrage de ce TLA avant de l'utiliser." & vbCrLf & vbCrLf
        txt = txt & "Identification : " & donn(0) & vbCrLf
        txt = txt & "Version logiciel : " & donn(1) & vbCrLf
        txt = txt & "Numéro de série : " & donn(2) & vbCrLf
        txt = txt & "Entête FSE : " & donn(4) & vbCrLf
        MsgBox(txt, MsgBoxStyle.Critical)
        TLA_IdentifierCourant = -1
    End Function

    ''' <summary>
    ''' Classes one registered device by the first four upper-cased characters of identTLA, whatever
    ''' its supprime flag. A codeTLA with no row is logged and gives NADA. chargerLesFacturesTLA
    ''' stores the result in the module value typeTLA, which retour_de_visite also reads.
    ''' </summary>
    Function TLA_ConfigTLA(ByRef id As Integer) As eConfigTLA
        Dim TLArs As DAO.Recordset
        Dim result As eConfigTLA = eConfigTLA.eConfigTLA_NADA

        TLArs = bdd.OpenRecordset("select * from TLA where codeTLA =" & id)

        If TLArs.EOF = False Then
            ' SV13 and SV14 can't both match, so at most one of the two assignments applies.
            If Left(UCase(TLArs.Fields("identtla").Value), 4) = "SV13" Then
                result = eConfigTLA.eConfigTLA_130
            End If

            If Left(UCase(TLArs.Fields("identtla").Value), 4) = "SV14" Then
                result = eConfigTLA.eConfigTLA_140
            End If
        Else
            Call Log("CONFIG TLA NON TROUVE : " & Trim(Str(id)))
        End If

        TLArs.Close()
        TLArs = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Adds fields 3 and 7 of each practitioner structure, for structures 1 up to the count in
    ''' field 5 of structure 0. With two practitioners holding 10+4 and 3+0, the result is 17. The
    ''' identification result is not used to stop early.
    ''' </summary>
    Function TLA_CompterInfosStockees() As Integer
        ' Retourne le nombre total d'informations stockées dans un TLA (contrôle d'épuisement)
        Dim i As Short
        Dim donn As New GroupeSV
        Dim buffer As String
        Dim retour_tla As Integer

        retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)

        buffer = New String(" "c, 1000)
        retour_tla = Fisisv32.FISISV_RecupStruct(0, buffer, 1000)
        donn.SupprimerChamps()
        donn.Buffer = buffer
        TLA_CompterInfosStockees = 0
        For i = 1 To CShort(Val(donn(5)))
            buffer = New String(" "c, 1000)
            If Fisisv32.FISISV_RecupStruct(i, buffer, 1000) > 0 Then
                donn.SupprimerChamps()
                donn.Buffer = buffer
                TLA_CompterInfosStockees = CInt(TLA_CompterInfosStockees + Val(donn(3)))
                TLA_CompterInfosStockees = CInt(TLA_CompterInfosStockees + Val(donn(7)))
            End If
        Next
    End Function

    ''' <summary>
    ''' Runs a full return visit. It resets the run counters, clears the loaded card data and
    ''' unloads beneficiaries. It then unloads PdT invoices if the practitioner is allowed
    ''' everything, and TLA invoices unless the device type is 5, before showing the counters. The
    ''' practitioner row is read through the global identtableprat, not through nops, so that global
    ''' must point at the same practitioner. regime, caisse and centre are only passed on to
    ''' TLA_DechargerFacturesTLA.
    ''' </summary>
    Sub TLA_RetourVisite(ByVal nops As Integer, ByVal nofact As String, ByVal noserietla As String, ByVal bAvecSuppression As Boolean, _
                         ByVal regime As String, ByVal caisse As String, ByVal centre As String)
        ' Procédure principale de retour de visite TLA qui :
        '  - Décharge et traite les données bénéficiaires contenues dans le TLA
        '  - Décharge les factures PdT depuis le TLA
        '  - Décharge les factures TLA
        '  - Affiche un bilan du traitement

        Dim pratRs As DAO.Recordset

        ' Ouverture du recordset de Praticien pour déterminer si chargement PdT
        pratRs = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat)
        ' Each counter starts from 0, so the closing message reports this run only.
        TLA_RetourVisite_fse_pdt_secur = 0
        TLA_RetourVisite_fse_pdt_part_secur = 0
        TLA_RetourVisite_dre_pdt_secur = 0
        TLA_RetourVisite_dre_pdt_part_secur = 0
        TLA_RetourVisite_fse_tla_secur = 0
        TLA_RetourVisite_dre_tla_secur = 0
        TLA_RetourVisite_fse_pdt_a_recharger = 0
        TLA_RetourVisite_dre_pdt_a_recharger = 0
        TLA_RetourVisite_beneficiaires = 0

        Cursor.Current = Cursors.WaitCursor
        ' enleve_vitale and benec = 0 drop any card data held before the unload. The same pair
        ' runs again at the end, so no device data stays loaded in VITALE.
        enleve_vitale() : benec = 0
        vbcartevitale.chargerconstcommedroitsvitaleunquarante()
        Call Log("Démarrage de la procédure de retour visite TLA, PS =" + nofact + ", NoSérie=" + noserietla)
        ' Beneficiaries come first and unconditionally. A failure there zeroes the beneficiary
        ' counter but doesn't stop the invoice steps.
        TLA_DechargerDonneesBeneficiaires(nofact, bAvecSuppression)

        ' Si il faut charger les PdT
        If TLA_FonctionsAutorisees(pratRs.Fields("idps").Value, False, True) = 2 Then
            ' The PdT step needs a result of exactly 2. That call identifies the device again, and
            ' the summary below repeats the call twice more to decide which lines to show.
            TLA_DechargerFacturesPdT(nops, nofact, noserietla, bAvecSuppression)
        End If

        ' Si ce TLA produit des factures réelles
        If TLA_LireType() <> 5 Then
            On Error GoTo 0
            ' TLA invoices are skipped for type 5 devices. TLA_LireType returns 0 on
            ' identification failure, which still lets this step run.
            TLA_DechargerFacturesTLA(nops, nofact, noserietla, bAvecSuppression, regime, caisse, centre)
        End If

        Call Log("Fin de la procédure de retour visite TLA")
        ' initnoufds runs only here, not in TLA_DechargementBeneficiaires. The cursor is restored
        ' before the summary box appears.
        enleve_vitale() : benec = 0 : initnoufds() : Cursor.Current = vbnormal
        ' FIN CHARGEMENT DES BENEFICIAIRES ET FACTURES
        '***************************************************
        '***************************************************

        Dim mssg As String = ""

        mssg = "Traitement de retour visite terminé : " & vbCrLf & vbCrLf
        If TLA_FonctionsAutorisees(pratRs.Fields("idps").Value, False, True) = 2 Then
            mssg = mssg + "FSE PdT signées : " & TLA_RetourVisite_fse_pdt_secur & vbCrLf
            mssg = mssg + "DRE PdT signées : " & TLA_RetourVisite_dre_pdt_secur & vbCrLf
            mssg = mssg + vbCrLf
            mssg = mssg + "FSE PdT pré-signées : " & TLA_RetourVisite_fse_pdt_part_secur & vbCrLf
            mssg = mssg + "DRE PdT pré-signées : " & TLA_RetourVisite_dre_pdt_part_secur & vbCrLf
            mssg = mssg + vbCrLf
        End If
        mssg = mssg + "FSE TLA signées : " & TLA_RetourVisite_fse_tla_secur & vbCrLf
        mssg = mssg + vbCrLf
        If TLA_FonctionsAutorisees(pratRs.Fields("idps").Value, False, True) = 2 Then
            mssg = mssg + "FSE PdT à recharger dans le TLA : " & TLA_RetourVisite_fse_pdt_a_recharger & vbCrLf
            mssg = mssg + "DRE PdT à recharger dans le TLA : " & TLA_RetourVisite_dre_pdt_a_recharger & vbCrLf
            mssg = mssg + vbCrLf
        End If
        mssg = mssg + "Données bénéficiaires : " & TLA_RetourVisite_beneficiaires & vbCrLf
        mssg = mssg + vbCrLf
        MsgBox(mssg, MsgBoxStyle.Information, "TransCAM")

        pratRs.Close()
    End Sub

    ''' <summary>
    ''' Beneficiary-only variant of TLA_RetourVisite: it resets only the beneficiary counter and
    ''' leaves the invoice tables alone. nops and noserietla are used only in the log line.
    ''' </summary>
    Sub TLA_DechargementBeneficiaires(ByVal nops As Integer, ByRef nofact As String, ByRef noserietla As String, ByRef bAvecSuppression As Boolean)
        ' Procédure qui effectue le déchargement des bénéficiaires sans charger les PS

        TLA_RetourVisite_beneficiaires = 0

        Cursor.Current = Cursors.WaitCursor
        enleve_vitale() : benec = 0
        vbcartevitale.chargerconstcommedroitsvitaleunquarante()
        Call Log("Démarrage de la procédure de déchargement des bénéficiaires, PS =" + nofact + ", NoSérie=" + noserietla)
        TLA_DechargerDonneesBeneficiaires(nofact, bAvecSuppression)

        Call Log("Fin de la procédure de déchargement des bénéficiaires")
        enleve_vitale() : benec = 0 : Cursor.Current = vbnormal

        Dim mssg As String = ""
        mssg = "Traitement de déchargement des bénéficiaires terminé : " & vbCrLf & vbCrLf
        mssg = mssg + "Données bénéficiaires : " & TLA_RetourVisite_beneficiaires & vbCrLf
        mssg = mssg + vbCrLf
        MsgBox(mssg, MsgBoxStyle.Information, "TransCAM")
    End Sub

    ''' <summary>
    ''' Unloads beneficiary data from the device, then walks the returned structures from index 0
    ''' until RecupStruct returns -4. Each structure of group type 101 or 40 starts a set that
    ''' TLA_TraiterUnBeneficiaire loads into the global VITALE. Every beneficiary in that set with
    ''' more than ten fields is then created or updated. The device's beneficiary zone is erased
    ''' only when bAvecSuppression is set and the CPS check passes.
    ''' </summary>
    Sub TLA_DechargerDonneesBeneficiaires(ByVal nofact As String, ByVal bAvecSuppression As Boolean)
        ' Procédure qui décharge les données bénéficiaires présentes dans le TLA et les fait prendre en compte par TransCAM :
        '       - Création de la fiche bénéficiaire dans le logiciel s'il n'existe pas
        '       - Mise à jour de la fiche bénéficiaire dans le logiciel s'il existe
        Dim i As Integer
        Dim cpt As Short
        Dim retour_tla As Integer
        Dim retour_struct As Short
        Dim buffer As String
        Dim donn As New GroupeSV
        Dim donneesCompTLA() As SSVBloc

        Dim nbPB As Short

        ' Errors outside the per-patient section jump to errBeneficiaire, which reports them and
        ' zeroes the beneficiary count.
        On Error GoTo errBeneficiaire

        ' Déchargement des bénéficiaires depuis le TLA
        retour_tla = Fisisv32.FISISV_TLA_DechargerBeneficiaires(G_resCPS, G_resVitale, codepin, nofact)
        ' On 1024 the unload is retried once after 10000 DoEvents calls. Any other non-zero
        ' result, or a failed retry, ends the procedure with nothing counted.
        If retour_tla = 1024 Then
            For i = 1 To 10000
                System.Windows.Forms.Application.DoEvents()
            Next
            retour_tla = Fisisv32.FISISV_TLA_DechargerBeneficiaires(G_resCPS, G_resVitale, codepin, nofact)
        End If
        Call Fisisv32.TrapSSVError(retour_tla)
        Wait(tempsattentelongapreslecteur)

        If retour_tla <> 0 Then
            Exit Sub
        End If

        retour_struct = 0

        Do
            ' Lecture des données contenues dans chaque structure retournée par le TLA
            buffer = New String(" "c, 32000)
            retour_tla = Fisisv32.FISISV_RecupStruct(retour_struct, buffer, 32000)

            ' Structure 0 also selects which rights constants are loaded. A return of 40 calls
            ' chargerconstcommedroitsvitale; any other value calls
            ' vbcartevitale.chargerconstcommedroitsvitaleunquarante again.
            If retour_struct = 0 Then
                If retour_tla = 40 Then
                    chargerconstcommedroitsvitale()
                Else
                    vbcartevitale.chargerconstcommedroitsvitaleunquarante()
                End If
            End If

            ' A -4 ends the walk, and that last index is not examined.
            If retour_tla <> -4 Then
                donn.Buffer = buffer
                ' On regarde si la fiche patient contient un bloc '0101' ou '40'
                If donn.TypeDeGroupe = 101 Or donn.TypeDeGroupe = 40 Then
                    ' On décharge
                    nbPB = 0 : ReDim donneesCompTLA(0)
                    ' TLA_TraiterUnBeneficiaire reads forward from retour_struct on its own copy
                    ' of the index, so this loop then revisits the structures it has consumed.
                    ' Only those of type 101 or 40 start another set. nbPB and donneesCompTLA are
                    ' reset first because the function appends to them.
                    If TLA_TraiterUnBeneficiaire(retour_struct, donneesCompTLA, nbPB) = True Then
                        For cpt = 1 To indbvit
                            ' pour chaque patient récupéré dans ce bloc
                            On Error GoTo 0
                            ' Error handling is switched off around each patient, so failures
                            ' inside interface_librairie reach the caller directly; it is restored
                            ' below. Only beneficiaries with more than ten fields are processed.
                            If VITALE.benef(cpt).FieldsCount > 10 Then
                                ' TDR ou pas, .. c'est pris en compte
                                VITALE_MODE_TLA = True
                                ' VITALE_MODE_TLA is true only while the patient is searched for
                                ' and created or updated. It is cleared before the extra TLA data
                                ' is applied.
                                If interface_librairie.rechercher_patient_vitale(cpt) = True Then
                                    ' Le patient existe déjà
                                    benec = 1
                                    With interface_librairie.getInfosPatientBase()
                                        Call Log("Déchargement bénéficiaire : " & .nomass & " " & .prenomass & " (Mise à jour)")
                                    End With
                                    interface_librairie.misajour_patient(cpt)
                                Else
                                    ' Le patient n'existe pas
                                    Call Log("Déchargement bénéficiaire : " & VITALE.benef(cpt).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(cpt).Fields(VITALE_PRENOM) & " (Création)")
                                    Call interface_librairie.creer_patient(cpt)
                                End If
                                ' Dans tous les cas (création ou mise à jour), les données complémentaires TLA sont prises en compte ici
                                VITALE_MODE_TLA = False
                                ' The same donneesCompTLA set is applied after each beneficiary of
                                ' the set, whether that beneficiary was created or updated.
                                Call interface_librairie.TLA_MAJ_DonneesComp(donneesCompTLA, nbPB)
                            End If
                            On Error GoTo errBeneficiaire
                        Next
                    End If
                    ' This counts sets, not patients, and it counts a set even when
                    ' TLA_TraiterUnBeneficiaire returns False.
                    TLA_RetourVisite_beneficiaires = TLA_RetourVisite_beneficiaires + 1

                End If
            End If

            ' On fait avancer l'indice de la boucle
            retour_struct = retour_struct + 1
        Loop While retour_tla <> -4

        ' Effacement des bénéficiaires du TLA
        If bAvecSuppression Then
            ' The erase needs an unchanged CPS. A result of -1 or -2 from EchangeCPSok jumps to
            ' errBeneficiaire with Err.Number at 0, so no error is reported. The count is still
            ' reset, although patients have already been saved.
            Wait(tempsattentelongapreslecteur)
            Select Case EchangeCPSok()
                Case -1
                    MsgBox("La CPS a été retirée du lecteur", MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo errBeneficiaire
                Case -2
                    MsgBox("Impossible de prendre en compte le changement de CPS :" & vbCrLf & _
                               "Veuillez réintroduire la bonne carte", MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo errBeneficiaire
                Case Else
                    ' Suppression des données chargées dans le TLA
                    retour_tla = Fisisv32.FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "BEN")
                    Wait(tempsattentelongapreslecteur)
            End Select
        Else
            ' Without suppression, the data stays on the device and a warning is shown, but
            ' patients already created or updated are kept.
            MsgBox("ATTENTION : Pas d'effacement du TLA dans TLA_DechargerDonneesBeneficiaires", MsgBoxStyle.OkOnly, Nothing)
        End If

        Exit Sub
errBeneficiaire:
        ' Err.Number is 0 when this label is reached by GoTo after a CPS problem, so erreur is
        ' called only for runtime errors.
        If Err.Number <> 0 Then
            Call erreur("Erreur rencontrée dans la fonction TLA_DechargerDonneesBeneficiaires")
        End If
        TLA_RetourVisite_beneficiaires = 0
    End Sub

    ''' <summary>
    ''' Unloads the PdT invoices previously loaded onto this device for practitioner nops. For each
    ''' stockage_des row in state 1 with this serial, the signed blocks of group 156 or 166 are sent
    ''' back to the device. The device's reply decides whether the row becomes an unloaded invoice
    ''' (state 2, location PDT) or returns to state 0 to be reloaded. Everything runs in one DAO
    ''' transaction, committed only when the device is to be erased. Any error rolls back and zeroes
    ''' the PdT counters.
    ''' </summary>
    Sub TLA_DechargerFacturesPdT(ByRef nops As Integer, ByRef nofact As String, ByRef noserietla As String, ByRef bAvecSuppression As Boolean)
        Dim retour_tla As Integer
        Dim buffer As String
        Dim Fse As New GroupeSV
        Dim LaDre As New GroupeSV
        Dim stockagefseRs As DAO.Recordset
        Dim stockagedesRs2 As DAO.Recordset = Nothing
        Dim dre_liee() As Integer
        Dim cpt As Integer

        ReDim dre_liee(0)

        ' Every database change below belongs to this transaction until the commit or a rollback.
        DAODBEngine_definst.BeginTrans()

        On Error GoTo errPdT
        ' Candidate rows belong to this practitioner, sit at location TLA in state 1 with this
        ' serial, and are not cancelled. The serial is quoted, and nops is concatenated directly.
        stockagefseRs = bdd.OpenRecordset("select * from stockage_des where SDES_CODE_PRATICIEN = " & nops & " and SDES_EMPLACEMENT_FACTURE = 'TLA' and SDES_ETAT_TLA = 1 and SDES_NO_SERIE_TLA = '" & Replace(noserietla, "'", "''") & "' and SDES_ANNULEE = False")
        While Not stockagefseRs.EOF
            ' Signed blocks are read in sfse_code order. Only groups 156 and 166 are sent back;
            ' other blocks are passed over.
            stockagedesRs2 = bdd.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & stockagefseRs.Fields("SDES_CODE").Value & " and SFSE_SIGNEE = true order by sfse_code")
            While Not stockagedesRs2.EOF
                Fse.Buffer = stockagedesRs2.Fields("SFSE_SSVBLOC").Value
                If Fse.TypeDeGroupe = 156 Or Fse.TypeDeGroupe = 166 Then
                    ' Each block gets its own entry zone and its own unload call, so one device
                    ' reply maps to one stored invoice.
                    retour_tla = Fisisv32.FISISV_TLA_CommencerZoneEntree()
                    retour_tla = Fisisv32.FISISV_TLA_CompleterZoneEntree(Fse.Buffer, Fse.Taillebuffer)
                    ' PDT Non signées : zone d'envoi vers le SVI_Carte
                    ' zone de réception depuis le SVI_Carte
                    retour_tla = Fisisv32.FISISV_TLA_DechargerFacturesPdT(G_resCPS, G_resVitale, codepin, nofact)
                    If retour_tla = 1024 Then
                        For cpt = 1 To 10000
                            System.Windows.Forms.Application.DoEvents()
                        Next
                        retour_tla = Fisisv32.FISISV_TLA_DechargerFacturesPdT(G_resCPS, G_resVitale, codepin, nofact)
                    End If
                    Call Fisisv32.TrapSSVError(retour_tla)
                    Wait(tempsattentelongapreslecteur)
                    ' A non-zero unload result, even after the retry, rolls back the whole run
                    ' through errPdT, including invoices already handled in this loop.
                    If retour_tla = 0 Then
                        buffer = New String(" "c, 32000)
                        retour_tla = Fisisv32.FISISV_RecupStruct(0, buffer, 32000)
                        ' A -4 from index 0 is handled by the else branch below, which resets the
                        ' row.
                        If retour_tla <> -4 Then
                            Select Case retour_tla
                                ' 153 and 163 produce a type E invoice. Old stored groups are
                                ' removed, then the lot (field 1, upper-cased) and the number (Val
                                ' of field 3) are written. A new block of group 150 or 160 is
                                ' built from the reply; 153 counts as an FSE and 163 as a DRE.
                                Case 153, 163
                                    Fse.Buffer = buffer

                                    ' Mise à jour du stockage des
                                    stockagefseRs.Edit()
                                    Call StockageSupprimerGroupe(bdd, "stockage", stockagefseRs.Fields("sdes_code").Value, True, 0)
                                    stockagefseRs.Fields("SDES_REGROUP_LOT").Value = UCase(Fse(1))
                                    stockagefseRs.Fields("SDES_NO_FACT_TLA").Value = Val(Fse(3))
                                    stockagefseRs.Fields("SDES_ETAT_TLA").Value = TLA_ETAT_DECHARGEE
                                    stockagefseRs.Fields("SDES_EMPLACEMENT_FACTURE").Value = "PDT"
                                    stockagefseRs.Fields("SDES_TYPE_FSE").Value = "E"
                                    stockagefseRs.Update()
                                    LaDre.SupprimerChamps()
                                    If retour_tla = 153 Then
                                        LaDre.TypeDeGroupe = 150
                                        TLA_RetourVisite_fse_pdt_secur = TLA_RetourVisite_fse_pdt_secur + 1
                                        Call Log("Déchargement FSE PdT sécurisée : " & Val(Fse(3)))
                                    Else
                                        LaDre.TypeDeGroupe = 160
                                        TLA_RetourVisite_dre_pdt_secur = TLA_RetourVisite_dre_pdt_secur + 1
                                        Call Log("Déchargement DRE PdT sécurisée : " & Val(Fse(3)))
                                    End If

                                    ' The new block holds field 1 of the reply, then field 0, in
                                    ' that order.
                                    LaDre.AjouterChamp(Fse(1))
                                    LaDre.AjouterChamp(Fse(0))
                                    stockagedesRs2.AddNew()
                                    stockagedesRs2.Fields("SFSE_CODE_STOCK").Value = stockagefseRs.Fields("SDES_CODE").Value
                                    stockagedesRs2.Fields("SFSE_SIGNEE").Value = True
                                    stockagedesRs2.Fields("SFSE_SSVBLOC").Value = Trim(LaDre.Buffer)
                                    stockagedesRs2.Update()

                                    ReDim Preserve dre_liee(UBound(dre_liee) + 1)
                                    dre_liee(UBound(dre_liee)) = stockagefseRs.Fields("SDES_CODE").Value

                                ' 154 and 164 produce a type D invoice and store the reply buffer
                                ' itself, trimmed, as the new signed block. Any other reply code
                                ' leaves the row untouched.
                                Case 154, 164
                                    Fse.Buffer = buffer
                                    ' Mise à jour du stockage des
                                    stockagefseRs.Edit()
                                    Call StockageSupprimerGroupe(bdd, "stockage", stockagefseRs.Fields("sdes_code").Value, True, 0)
                                    stockagefseRs.Fields("SDES_REGROUP_LOT").Value = UCase(Fse(1))
                                    stockagefseRs.Fields("SDES_NO_FACT_TLA").Value = Val(Fse(3))
                                    stockagefseRs.Fields("SDES_ETAT_TLA").Value = TLA_ETAT_DECHARGEE
                                    stockagefseRs.Fields("SDES_EMPLACEMENT_FACTURE").Value = "PDT"
                                    stockagefseRs.Fields("SDES_TYPE_FSE").Value = "D"
                                    stockagefseRs.Update()
                                    If retour_tla = 154 Then
                                        Call Log("Déchargement FSE PdT partiellement sécurisée : " & Val(Fse(3)))
                                        TLA_RetourVisite_fse_pdt_part_secur = TLA_RetourVisite_fse_pdt_part_secur + 1
                                    Else
                                        Call Log("Déchargement DRE PdT partiellement sécurisée : " & Val(Fse(3)))
                                        TLA_RetourVisite_dre_pdt_part_secur = TLA_RetourVisite_dre_pdt_part_secur + 1
                                    End If
                                    stockagedesRs2.AddNew()
                                    stockagedesRs2.Fields("SFSE_CODE_STOCK").Value = stockagefseRs.Fields("SDES_CODE").Value
                                    stockagedesRs2.Fields("SFSE_SIGNEE").Value = True
                                    stockagedesRs2.Fields("SFSE_SSVBLOC").Value = Trim(buffer)
                                    stockagedesRs2.Update()

                                    ReDim Preserve dre_liee(UBound(dre_liee) + 1)
                                    dre_liee(UBound(dre_liee)) = stockagefseRs.Fields("SDES_CODE").Value

                            End Select
                        Else
                            ' State 0, an empty serial and number 0 make the row loadable again,
                            ' and stored groups 156 and 166 are then removed. Which counter is
                            ' raised depends on the type of the block that was sent.
                            stockagefseRs.Edit()
                            stockagefseRs.Fields("SDES_ETAT_TLA").Value = 0
                            stockagefseRs.Fields("SDES_NO_SERIE_TLA").Value = ""
                            stockagefseRs.Fields("SDES_NO_FACT_TLA").Value = 0
                            stockagefseRs.Update()
                            Call StockageSupprimerGroupe(bdd, "stockage", stockagefseRs.Fields("sdes_code").Value, True, 156)
                            Call StockageSupprimerGroupe(bdd, "stockage", stockagefseRs.Fields("sdes_code").Value, True, 166)
                            If Fse.TypeDeGroupe = 156 Then
                                Call Log("FSE non sécurisée à recharger : " & stockagefseRs.Fields("SDES_CODE").Value)
                                TLA_RetourVisite_fse_pdt_a_recharger = TLA_RetourVisite_fse_pdt_a_recharger + 1
                            Else
                                Call Log("DRE non sécurisée à recharger : " & stockagefseRs.Fields("SDES_CODE").Value)
                                TLA_RetourVisite_dre_pdt_a_recharger = TLA_RetourVisite_dre_pdt_a_recharger + 1

                            End If
                        End If
                    Else
                        GoTo errPdT
                    End If
                End If
                stockagedesRs2.MoveNext()
            End While
            stockagedesRs2.Close()
            stockagedesRs2 = Nothing
            stockagefseRs.MoveNext()
        End While

        ' The commit happens only here, after the CPS check. The PDT zone is erased after the
        ' commit and its result is not used to undo anything, so the database keeps its changes
        ' whatever the erase returns.
        If bAvecSuppression = True Then
            Select Case EchangeCPSok()
                Case -1
                    MsgBox("La CPS a été retirée du lecteur", MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo errPdT
                Case -2
                    MsgBox("Impossible de prendre en compte le changement de CPS :" & vbCrLf & _
                               "vous devez saisir un code porteur valide", MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo errPdT
                Case Else
                    ' PdT signées : effacement de la zone
                    DAODBEngine_definst.CommitTrans()
                    retour_tla = Fisisv32.FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "PDT")
                    If retour_tla = 1024 Then
                        For cpt = 1 To 10000
                            System.Windows.Forms.Application.DoEvents()
                        Next
                        retour_tla = Fisisv32.FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "PDT")
                    End If
                    Wait(tempsattentelongapreslecteur)
            End Select
        Else
            ' Without suppression the run is rolled back, so nothing read from the device is kept
            ' and the rows stay in state 1 for the next run.
            MsgBox("ATTENTION : Pas d'effacement du TLA dans TLA_DechargerFacturesPdT", MsgBoxStyle.OkOnly, Nothing)
            DAODBEngine_definst.Rollback()                ' Pas de modification si pas d'effacement du TLA
        End If

        ' stockagedesRs2 is normally closed and cleared at the end of each outer pass; the check
        ' covers paths where it is still open.
        stockagefseRs.Close()
        stockagefseRs = Nothing
        If stockagedesRs2 Is Nothing = False Then
            stockagedesRs2.Close()
            stockagedesRs2 = Nothing
        End If
        Exit Sub
errPdT:
        ' This label is reached by runtime errors, by a failed unload call or by a CPS problem.
        ' Err.Number is 0 in the last two cases, so only runtime errors are reported. The PdT
        ' counters are zeroed to match the rollback.
        If Err.Number <> 0 Then
            Call erreur("Erreur rencontrée dans la fonction TLA_DechargerFacturesPdT")
        End If
        DAODBEngine_definst.Rollback()
        TLA_RetourVisite_fse_pdt_a_recharger = 0
        TLA_RetourVisite_dre_pdt_a_recharger = 0
        TLA_RetourVisite_fse_pdt_secur = 0
        TLA_RetourVisite_dre_pdt_secur = 0
        TLA_RetourVisite_fse_pdt_part_secur = 0
        TLA_RetourVisite_dre_pdt_part_secur = 0
    End Sub

    ''' <summary>
    ''' Returns the connected device's serial number, with the same debug override as
    ''' TLA_CreerNouveau, or an empty string if identification still fails after one retry. Callers
    ''' show it in confirmation boxes and store it on loaded invoices.
    ''' </summary>
    Function TLA_RecupererNoSerie() As String
        ' La fonction retourne le numero de série du tla connecté

        Dim i As Integer
        Dim retour_tla As Integer
        Dim buffer As String
        Dim donn As New GroupeSV

        ' A busy loop of 10000 DoEvents calls is the pause before identification; it keeps the
        ' window responsive and does not measure time.
        For i = 1 To 10000
            System.Windows.Forms.Application.DoEvents()
        Next
        retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        If retour_tla = 1024 Then
            For i = 1 To 10000
                System.Windows.Forms.Application.DoEvents()
            Next
            retour_tla = Fisisv32.FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        End If
        Call Fisisv32.TrapSSVError(retour_tla)
        If retour_tla <> 0 Then
            TLA_RecupererNoSerie = ""
            Exit Function
        End If

        Wait(tempsattentelongapreslecteur)

        buffer = New String(" "c, 1000)
        retour_tla = Fisisv32.FISISV_RecupStruct(0, buffer, 1000)
        donn.SupprimerChamps()
        donn.Buffer = buffer
        If donn(2) = "" Or GetPrivateProfileint("FORCAGE_DEBUG", "ForcageSerieMemeSiPasVide", 0, tcecini) = 1 Then
            If GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini) <> 0 Then
                Dim lpRes As New VB6.FixedLengthString(255)
                retour_tla = GetPrivateProfileString("FORCAGE_DEBUG", "SerieTLA", "", lpRes.Value, 255, tcecini)
                donn(2) = Left(lpRes.Value, retour_tla)
            End If
        End If

        TLA_RecupererNoSerie = donn(2)
    End Function

    ''' <summary>
    ''' Unloads the device's TLA invoices, either chiffrees through FISISV_TLA_DechargerFseTLA or
    ''' not through its _NC variant, and returns one fseStructure per structure of type 72. Each
    ''' invoice is then given its orgadest and its header is sent back as group 73;
    ''' FISISV_TLA_TraduireFSE then yields the invoice's groups. Any exception, including the one
    ''' thrown for a non-zero unload result, empties the list, so callers can't tell a failure from
    ''' a device without invoices.
    ''' </summary>
    Function TLA_RecupererFactures(ByVal nofact As String, ByVal chiffrees As Boolean) As List(Of fseStructure)
        Dim factures As New List(Of fseStructure)

        Try
            ' Cette fonction retourne une liste de factures récupérées depuis le TLA

            Dim retour_tla As Integer
            Dim buffer As String
            Dim compteurFse As Short
            Dim compteurGroupes As Short
            Dim bufferGroupe As String

            ' Récupération des FSE de TLA
            If chiffrees Then
                retour_tla = Fisisv32.FISISV_TLA_DechargerFseTLA(G_resCPS, G_resVitale, codepin, nofact)
                Call Fisisv32.TrapSSVError(retour_tla)
            Else
                retour_tla = Fisisv32.FISISV_TLA_DechargerFseTLA_NC(G_resCPS, G_resVitale, codepin, nofact)
                Call Fisisv32.TrapSSVError(retour_tla, 0)
            End If
            Wait(tempsattentelongapreslecteur)
            If retour_tla = 0 Then
                compteurFse = 0
                ' Structures are read from index 0 until -4. Only type 72 becomes an invoice, with
                ' its buffer trimmed; other types are passed over.
                Do
                    buffer = New String(" "c, 64000)
                    retour_tla = Fisisv32.FISISV_RecupStruct(compteurFse, buffer, 64000)
                    If retour_tla = 72 Then
                        Dim f As New fseStructure
                        f.s72.Buffer = Trim(buffer)
                        factures.Add(f)
                    End If
                    compteurFse = compteurFse + 1
                Loop While retour_tla <> -4

                Call Log("Déchargement factures TLA pour le praticien " & nofact & " : " & factures.Count & " factures récupérées")

                If factures.Count > 0 Then
                    For compteurFse = 0 To factures.Count - 1
                        ' Recherche de l'orgadest à partir du triplet régime/caisse/centre
                        Dim groupeFse As GroupeSV = factures(compteurFse).s72

                        Dim orgadest As String = ""
                        Dim centreinfo As String = ""
                        ' CInt on field 4 throws on non-numeric text, and the Catch turns that
                        ' into an empty list. The outputs come back through the two ByRef strings.
                        TLA_RechercheOrgadest(CInt(groupeFse(4)), groupeFse(5), groupeFse(6), orgadest, centreinfo)
                        factures(compteurFse).orgadest = orgadest
                        factures(compteurFse).centreInfo = centreinfo

                        ' Envoi de l'entête de la facture au TLA
                        Dim groupeFse1226 As New GroupeSV
                        ' Group 73 carries field 1, then the orgadest (or "000" when none was
                        ' found), then field 0. It is pushed through a fresh entry zone before the
                        ' translation call.
                        groupeFse1226.SupprimerChamps()
                        groupeFse1226.TypeDeGroupe = 73
                        groupeFse1226.AjouterChamp(groupeFse(1))
                        If Len(orgadest) = 0 Then
                            groupeFse1226.AjouterChamp("000")
                        Else
                            groupeFse1226.AjouterChamp(orgadest)
                        End If
                        groupeFse1226.AjouterChamp(groupeFse(0))
                        retour_tla = Fisisv32.FISISV_TLA_CommencerZoneEntree()
                        retour_tla = Fisisv32.FISISV_TLA_CompleterZoneEntree(groupeFse1226.Buffer, groupeFse1226.Taillebuffer)

                        ' Traduction de la facture et récupération de ses groupes
                        retour_tla = Fisisv32.FISISV_TLA_TraduireFSE()
                        ' The translation result is only reported; the group loop below runs
                        ' either way.
                        Call Fisisv32.TrapSSVError(retour_tla)
                        compteurGroupes = 0
                        ' Groups are read from index 0 until -4, and each is stored with its
                        ' return value as its type. Type 1610 has NUL characters removed from its
                        ' buffer before it is stored.
                        Do
                            bufferGroupe = New String(" "c, 64000)
                            retour_tla = Fisisv32.FISISV_RecupStruct(compteurGroupes, bufferGroupe, 64000)
                            If retour_tla <> -4 Then
                                Dim donnees As New GroupeSV
                                donnees.Buffer = bufferGroupe

                                ' CORRECTIFS
                                If retour_tla = 1610 Then
                                    ' Patch sur l'identifiant plan
                                    donnees.Buffer = donnees.Buffer.Replace(Chr(0), "")
                                End If
                                factures(compteurFse).groupesFse.Add(donnees)
                                factures(compteurFse).typeGroupesFse.Add(retour_tla)
                            End If
                            compteurGroupes = compteurGroupes + 1
                        Loop While retour_tla <> -4
                    Next
                End If
            Else
                Throw New Exception("Erreur retour de FISISV_TLA_DechargerFseTLA : " & retour_tla)
            End If
        Catch ex As Exception
            ' Partly filled results are discarded too, so a failure on one invoice loses all of
            ' them.
            factures.Clear()
        End Try

        Return factures
    End Function

    ''' <summary>
    ''' Creates one stockage_des row for each TLA invoice whose number is not yet known, fills it
    ''' from the practitioner row and the invoice's groups, and appends a signed reference block of
    ''' group 150 to stockage_fse. It runs inside the transaction opened by TLA_DechargerFacturesTLA
    ''' and sets noStockage on each new invoice for TLA_StockerBlocsFacturesBdd.
    ''' </summary>
    Sub TLA_StockerFacturesBdd(ByVal fseTLA As List(Of fseStructure), ByVal nops As Integer, ByVal noserietla As String)
        ' Cette procédure :
        '  - déclare les factures décodées dans stockage_des
        '  - associe leur noStockage depuis la table stockage_des

        Dim stockagedesRs As DAO.Recordset = Nothing
        Dim pratRs As DAO.Recordset = Nothing
        Dim stockagefseRs As DAO.Recordset = Nothing
        Dim stockagedesRs2 As DAO.Recordset = Nothing

        ' SFSE_CODE = 0 with dbAppendOnly opens stockage_fse for adding rows only. Every block
        ' written below goes through this one recordset.
        stockagefseRs = bdd.OpenRecordset("select * from stockage_fse where SFSE_CODE = 0", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
        For nFse As Short = 0 To fseTLA.Count - 1
            ' Duplicates are detected on SDES_NO_FACT_TLA = Val of field 2 alone, across all
            ' practitioners and serials. A match skips the invoice with a message.
            stockagedesRs2 = bdd.OpenRecordset("select * from stockage_des where SDES_NO_FACT_TLA = " & Val(fseTLA(nFse).s72(2)), DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If stockagedesRs2.EOF = True Then       ' Pas de doublon de FSE TLA en BDD
                ' Création de la facture TLA en BDD
                Dim infosStockage As New descsto
                infosStockage.cleidentps = "0"
                ' CreerStockage returns the new SDES_CODE, which is opened again below after a
                ' fixed three-second wait.
                fseTLA(nFse).noStockage = CreerStockage(bdd, "stockage", infosStockage)

                ' Attente de la création de la facture TLA
                Wait(3)

                ' Mise à jour de la facture TLA en BDD
                stockagedesRs = bdd.OpenRecordset("select * from stockage_des where SDES_CODE = " & CStr(fseTLA(nFse).noStockage))
                ' The row is typed E, signed, not cancelled, of type 1, at location PDT and in
                ' state 0, with a zero load count and this serial. TLA_DechargerFacturesPdT, which
                ' looks for state 1 at location TLA, therefore never picks it up.
                stockagedesRs.Edit()
                stockagedesRs.Fields("SDES_CODE_PRATICIEN").Value = nops
                stockagedesRs.Fields("SDES_TYPE_FSE").Value = "E"
                stockagedesRs.Fields("SDES_FSE_SIGNEE").Value = True
                stockagedesRs.Fields("SDES_ANNULEE").Value = False
                stockagedesRs.Fields("SDES_TYPE_FACTURE").Value = "1"
                stockagedesRs.Fields("SDES_EMPLACEMENT_FACTURE").Value = "PDT"    ' Facture sur le poste de travail
                stockagedesRs.Fields("SDES_ETAT_TLA").Value = 0
                stockagedesRs.Fields("SDES_NO_FACT_TLA").Value = Val(fseTLA(nFse).s72(2))
                Call Log("Déchargement FSE TLA sécurisée : " & Val(fseTLA(nFse).s72(2)))
                stockagedesRs.Fields("SDES_NO_SERIE_TLA").Value = noserietla
                stockagedesRs.Fields("SDES_NB_CHARG_TLA").Value = 0
                If Len(fseTLA(nFse).centreInfo) = 0 Then
                    stockagedesRs.Fields("SDES_CENTREINFO").Value = "000"
                Else
                    stockagedesRs.Fields("SDES_CENTREINFO").Value = fseTLA(nFse).centreInfo
                End If

                ' Informations du praticien
                pratRs = bdd.OpenRecordset("select * from praticien where idps = " & nops, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                ' Without a praticien row for nops, the identity fields stay unset but the invoice
                ' is still stored. A numerosituation that NullDonneZero gives as 0 is written as
                ' 1.
                If pratRs.EOF = False Then
                    stockagedesRs.Fields("SDES_IDENT_PS").Value = pratRs.Fields("noidentfac").Value
                    stockagedesRs.Fields("SDES_CLE_IDENT_PS").Value = pratRs.Fields("cleidentfac").Value
                    ' de meme pour les structures ..
                    If NullDonneZero(pratRs.Fields("numerosituation")) = 0 Then
                        ' pour les anciennes bases ..
                        stockagedesRs.Fields("SDES_NO_SITU").Value = 1
                    Else
                        stockagedesRs.Fields("SDES_NO_SITU").Value = pratRs.Fields("numerosituation").Value
                    End If
                    ' When moderemplacement is non-zero, the emitter is identremplace followed by
                    ' cleidentremplace; otherwise it is the practitioner's noidentfac followed by
                    ' cleidentfac.
                    If moderemplacement <> 0 Then
                        stockagedesRs.Fields("SDES_NO_EMETTEUR").Value = identremplace & cleidentremplace
                    Else
                        stockagedesRs.Fields("SDES_NO_EMETTEUR").Value = pratRs.Fields("noidentfac").Value & pratRs.Fields("cleidentfac").Value
                    End If
                    stockagedesRs.Fields("SDES_NOM_PRAT").Value = pratRs.Fields("nomps").Value
                    stockagedesRs.Fields("SDES_RAISON_SOCIALE").Value = pratRs.Fields("raisonsocstruc").Value
                    stockagedesRs.Fields("SDES_TYPE_IDENT_STRUCTURE").Value = pratRs.Fields("typidentstruc").Value
                    stockagedesRs.Fields("SDES_IDENT_STRUCTURE").Value = pratRs.Fields("noidentstruc").Value
                    stockagedesRs.Fields("SDES_CLE_IDENT_STRUCTURE").Value = pratRs.Fields("cleidentstruc").Value
                End If
                pratRs.Close()
                pratRs = Nothing

                ' An empty orgadest or centreInfo cancels the invoice and sets SDES_ATRAITERMAN,
                ' but the invoice is still stored and counted, and it is later erased from the
                ' device with the rest.
                If Len(fseTLA(nFse).orgadest) = 0 Or Len(fseTLA(nFse).centreInfo) = 0 Then      ' On n'a pas trouvé d'orgadest à afficher
                    MsgBox("Un triplet régime/caisse/centre gestionnaire invalide" & _
                           " (" & fseTLA(nFse).s72(4) & " / " & fseTLA(nFse).s72(5) & " / " & fseTLA(nFse).s72(6) & ")" & _
                           " a été rencontré pendant le déchargement de la FSE numéro " & stockagedesRs.Fields("sdes_code").Value & _
                           ". Cette FSE doit être traitée manuellement.", MsgBoxStyle.Exclamation, "TransCAM")
                    stockagedesRs.Fields("SDES_ANNULEE").Value = True
                    stockagedesRs.Fields("SDES_ATRAITERMAN").Value = True
                End If

                ' Déclaration du lot, de la date et du patient de la facture TLA dans le stockage_des
                Dim numeroLot As String = ""
                ' Groups are read by their stored return values: 1310 is passed over, 6 gives the
                ' lot, 1110 the date and 1130 the patient. Other types set nothing.
                For cptGroupe As Short = 0 To fseTLA(nFse).groupesFse.Count - 1
                    Dim groupe As GroupeSV = fseTLA(nFse).groupesFse.Item(cptGroupe)
                    Dim typeGroupe As Integer = fseTLA(nFse).typeGroupesFse.Item(cptGroupe)
                    Select Case typeGroupe
                        Case 1310
                            ' Groupe non traité
                        Case 6
                            numeroLot = UCase(groupe(0))
                            stockagedesRs.Fields("SDES_REGROUP_LOT").Value = numeroLot
                            ' Character 21 of the lot field becomes SDES_TYPE_FLUX.
                            stockagedesRs.Fields("SDES_TYPE_FLUX").Value = Mid(groupe(0), 21, 1)
                        Case 1110
                            ' Field 2 is read as yyyymmdd and rebuilt as dd/mm/yyyy for CDate, so
                            ' the conversion follows the machine's current date settings.
                            stockagedesRs.Fields("SDES_DATFSE").Value = CDate(Mid(groupe(2), 7, 2) & "/" & Mid(groupe(2), 5, 2) & "/" & Left(groupe(2), 4))
                        Case 1130
                            ' FSE de Type BENEFICIAIRE
                            Dim dDateNaiss As String = Left(groupe(3), 8)
                            ' The patient is looked up by field 1, the first eight characters of
                            ' field 3, and field 4. No match stores patient number 0 and leaves
                            ' the name fields unset.
                            Dim infosPatient As donnpatass = interface_librairie.getInfosPatientBaseSelection(groupe(1), dDateNaiss, groupe(4))
                            If infosPatient Is Nothing = False Then
                                stockagedesRs.Fields("SDES_NOPATIENT").Value = infosPatient.identPatient
                                stockagedesRs.Fields("SDES_NOMPATIENT").Value = infosPatient.nom
                                stockagedesRs.Fields("SDES_PRENOMPATIENT").Value = infosPatient.prenom
                                stockagedesRs.Fields("SDES_NOSECU").Value = infosPatient.numeroimm
                            Else
                                stockagedesRs.Fields("SDES_NOPATIENT").Value = 0
                            End If
                    End Select
                Next

                ' Enregistrement du bloc de référence de la facture
                Dim Fse As New GroupeSV
                ' The reference block holds the lot from group 6 (empty if no group 6 came) and
                ' field 0 of the type-72 structure.
                Fse.SupprimerChamps()
                Fse.TypeDeGroupe = 150
                Fse.AjouterChamp(numeroLot)
                Fse.AjouterChamp(fseTLA(nFse).s72(0))
                stockagefseRs.AddNew()
                stockagefseRs.Fields("SFSE_CODE_STOCK").Value = fseTLA(nFse).noStockage
                stockagefseRs.Fields("SFSE_SIGNEE").Value = True
                stockagefseRs.Fields("SFSE_SSVBLOC").Value = Fse.Buffer
                stockagefseRs.Update()

                ' The stockage_des row is saved only after its reference block is added, so every
                ' field set above, the cancellation flags included, is written in this one update.
                stockagedesRs.Update()

                TLA_RetourVisite_fse_tla_secur += 1

            Else        ' Doublon de FSE TLA en BDD
                ' A duplicate is only reported: it gets no row, keeps noStockage 0 and is not
                ' counted.
                MsgBox("La facture numéro " & Val(fseTLA(nFse).s72(2)) & " existe déjà sur votre poste de travail." & vbCrLf & _
                       "Cette facture ne peut pas être prise en compte et sera effacée du TLA." & vbCrLf & vbCrLf & _
                       "(Si la tranche de numérotation de votre TLA a été entièrement utilisée," & vbCrLf & _
                       "Vous devez paramétrer votre TLA pour utiliser une autre tranche de numérotation)", MsgBoxStyle.Exclamation, "TransCAM")
            End If

            stockagedesRs2.Close()
            stockagedesRs2 = Nothing
        Next
        stockagefseRs.Close()
    End Sub

    ''' <summary>
    ''' Appends every group of each non-chiffrees invoice as an unsigned block, under the
    ''' stockage_des row created for the invoice at the same position in fseTLA. The two lists are
    ''' paired by index, so fseTLA_NC must not have more entries than fseTLA. An out-of-range index
    ''' throws into the Catch of TLA_DechargerFacturesTLA, which rolls back.
    ''' </summary>
    Sub TLA_StockerBlocsFacturesBdd(ByVal fseTLA_NC As List(Of fseStructure), ByVal fseTLA As List(Of fseStructure))
        '  Cette procédure :
        ' - met à jour les blocs dans stockage_fse
        Dim stockagefseRs As DAO.Recordset = Nothing

        stockagefseRs = bdd.OpenRecordset("select * from stockage_fse where SFSE_CODE = 0", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
        For nFse As Short = 0 To fseTLA_NC.Count - 1
            For nGroupe As Short = 0 To fseTLA_NC(nFse).groupesFse.Count - 1
                stockagefseRs.AddNew()
                ' When TLA_DechargerFacturesTLA has used fseTLA in place of an empty fseTLA_NC,
                ' the chiffrees groups are stored here as unsigned blocks.
                stockagefseRs.Fields("SFSE_CODE_STOCK").Value = fseTLA(nFse).noStockage
                stockagefseRs.Fields("SFSE_SIGNEE").Value = False
                stockagefseRs.Fields("SFSE_SSVBLOC").Value = Trim(fseTLA_NC(nFse).groupesFse.Item(nGroupe).Buffer)
                stockagefseRs.Update()
            Next nGroupe
        Next nFse
        stockagefseRs.Close()
    End Sub

    ''' <summary>
    ''' Returns True when EchangeCPSok reports an active or re-authenticated CPS (0 or 1). For -1 or
    ''' -2 it shows a message and returns False. The million-iteration DoEvents loop is only a pause
    ''' before the check.
    ''' </summary>
    Function TLA_VerificationsAvantCommit() As Boolean
        Dim i As Integer

        For i = 1 To 1000000
            System.Windows.Forms.Application.DoEvents()
        Next
        Select Case EchangeCPSok()
            Case -1
                MsgBox("La CPS a été retirée du lecteur", MsgBoxStyle.Exclamation, "TransCAM")
                TLA_VerificationsAvantCommit = False
            Case -2
                MsgBox("Impossible de prendre en compte le changement de CPS :" & vbCrLf & _
                           "vous devez saisir un code porteur valide", MsgBoxStyle.Exclamation, "TransCAM")
                TLA_VerificationsAvantCommit = False
            Case Else
                Wait(tempsattentelongapreslecteur)
                TLA_VerificationsAvantCommit = True
        End Select
    End Function

    ''' <summary>
    ''' Unloads TLA invoices twice, chiffrees first and then not, and stores them in one
    ''' transaction. The transaction is committed only when the device is to be erased and the CPS
    ''' check passes, and the TLA zone is erased only after a successful commit. After a zero erase
    ''' result, each stored invoice is passed to mag2035.savfse2035 and, when the enregregfsetla
    ''' option is set, to mreglement.enregregfsetla.
    ''' </summary>
    Sub TLA_DechargerFacturesTLA(ByVal nops As Integer, ByVal nofact As String, ByVal noserietla As String, ByVal bAvecSuppression As Boolean, _
                                 ByVal regime As String, ByVal caisse As String, ByVal centre As String)
        ' Cette procédure :
        ' - Décharge les factures TLA
        ' - Stocke les factures en base
        ' - Stocke les blocs non chiffrés des factures
        ' - Efface les factures TLA du TLA

        Dim fseTLA As List(Of fseStructure)
        Dim fseTLA_NC As List(Of fseStructure)

        ' Récupère les factures TLA chiffrées
        fseTLA = TLA_RecupererFactures(nofact, True)    ' Chiffrées

        ' Récupère les facture TLA non chiffrées
        fseTLA_NC = TLA_RecupererFactures(nofact, False)    ' Non chiffrées
        ' With no non-chiffrees invoices, the chiffrees list serves both roles. An empty chiffrees
        ' list ends the step with nothing stored, even if non-chiffrees invoices exist.
        If fseTLA_NC.Count = 0 And fseTLA.Count > 0 Then
            ' A défaut de factures non chiffrées, on utilise les factures chiffrées
            fseTLA_NC = fseTLA
        End If

        If fseTLA.Count = 0 Then
            ' Pas de facture TLA à décharger
            Call Log("FISISV_TLA_DechargerFseTLA : rien à décharger")
            TLA_RetourVisite_fse_tla_secur = 0
            TLA_RetourVisite_dre_tla_secur = 0
            Exit Sub
        End If

        Try
            DAODBEngine_definst.BeginTrans()

            ' Mise en base des factures TLA qu'on vient de déchiffrer
            TLA_StockerFacturesBdd(fseTLA, nops, noserietla)
            ' Blocks are stored after the invoices because they need the noStockage values set by
            ' TLA_StockerFacturesBdd.
            TLA_StockerBlocsFacturesBdd(fseTLA_NC, fseTLA)

            ' Si on commit avec succès, on efface le TLA, sinon on rollback
            If bAvecSuppression = True Then
                ' A failed CPS check throws into the Catch below, so the transaction is rolled
                ' back and the device is not erased.
                If TLA_VerificationsAvantCommit() = False Then
                    Throw New Exception("Erreur TLA_VerificationsAvantCommit")
                End If

                Call Log("Effacement des factures du TLA ... avant commit")
                DAODBEngine_definst.CommitTrans()
                Call Log("Effacement des factures du TLA ... après commit")
            Else
                Call Log("ATTENTION : Pas d'effacement du TLA dans TLA_DechargerFacturesTLA")
                MsgBox("ATTENTION : Pas d'effacement du TLA dans TLA_DechargerFacturesTLA", MsgBoxStyle.OkOnly, Nothing)
                ' Without suppression everything is rolled back, while the counter raised by
                ' TLA_StockerFacturesBdd keeps its value for the summary.
                DAODBEngine_definst.Rollback()                ' Pas de modification si pas d'effacement du TLA
            End If
        Catch ex As Exception
            ' Any exception, from storage or from the CPS check, is reported with its message and
            ' stack trace. The transaction is then rolled back and the TLA counters zeroed before
            ' leaving without an erase.
            Call erreur("Erreur rencontrée dans la fonction TLA_DechargerFacturesTLA : " & ex.Message & vbCrLf & ex.StackTrace)
            DAODBEngine_definst.Rollback()
            TLA_RetourVisite_fse_tla_secur = 0
            TLA_RetourVisite_dre_tla_secur = 0
            Exit Sub
        End Try

        If bAvecSuppression = True Then
            Dim retour_tla As Integer
            retour_tla = Fisisv32.FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "TLA")
            ' A 1024 gets one retry after a pause. Any final non-zero result leaves the stored
            ' invoices in the database, reports the code and zeroes the counter; the commit is not
            ' undone.
            If retour_tla = 1024 Then
                Call Log("Erreur au retour de EffacerTLA : " & CStr(retour_tla))
                Wait(tempsattentelongapreslecteur)
                retour_tla = Fisisv32.FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "TLA")
            End If

            If retour_tla <> 0 Then
                Call Log("Erreur au retour de EffacerTLA : " & CStr(retour_tla))
                MsgBox("Erreur au retour de EffacerTLA : " & CStr(retour_tla) & vbCrLf & "Les feuilles de soins sont conservées")
                TLA_RetourVisite_fse_tla_secur = 0
            Else
                Call Log("Mise à jour vers Ag2035")
                ' These follow-up calls run only after a zero erase result, once for each entry of
                ' fseTLA, and that includes duplicates whose noStockage is 0.
                For i As Integer = 0 To fseTLA.Count - 1
                    mag2035.savfse2035(fseTLA(i).noStockage, 2, regime, caisse, centre)
                Next

                If GetPrivateProfileint("general", "enregregfsetla", 0, tcecini) <> 0 Then
                    For i As Integer = 0 To fseTLA.Count - 1
                        mreglement.enregregfsetla(fseTLA(i).noStockage)    ' Affectation du REGLEMENT pour FSE-TLA
                    Next
                End If
            End If
            Wait(tempsattentelongapreslecteur)
        End If
    End Sub

    ''' <summary>
    ''' Looks up orgadest and centreinfo for a regime/caisse/centre triple. It loads the triple into
    ''' a temporary VITALE.assure, calls chorgadest, and reads VITALE.orgadest and
    ''' VITALE.centreinfo. enleve_vitale runs before and after, so any card data already held in
    ''' VITALE is lost when this is called.
    ''' </summary>
    Sub TLA_RechercheOrgadest(ByRef code_regime As Integer, ByRef caisse_gestionnaire As String, ByRef centre_gestionnaire As String, ByRef output_orgadest As String, ByRef output_centreinfo As String)
        ' The field array is sized to the largest of the three index constants, so each assignment
        ' below stays in range; if those indexes were 3, 5 and 4, the array would be sized 5.
        Dim regimall As Short = VITALE_CODE_REGIME
        If VITALE_CAISSE_GESTIONNAIRE > regimall Then regimall = VITALE_CAISSE_GESTIONNAIRE
        If VITALE_CENTRE_GESTIONNAIRE > regimall Then regimall = VITALE_CENTRE_GESTIONNAIRE
        enleve_vitale() : benec = 1
        VITALE.assure.FieldsCount = regimall
        ReDim VITALE.assure.Fields(VITALE.assure.FieldsCount)
        VITALE.assure.Fields(VITALE_CODE_REGIME) = CStr(code_regime)
        VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = caisse_gestionnaire
        VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = centre_gestionnaire
        VITALE.orgadest = ""
        VITALE.centreinfo = ""
        ' Both outputs are cleared just before this call, so empty strings come back unless
        ' chorgadest sets them. Callers then send "000" or treat the invoice as invalid.
        chorgadest(Strfse.facfse.ident.en_SMG)

        output_orgadest = VITALE.orgadest
        output_centreinfo = VITALE.centreinfo
        enleve_vitale() : benec = 0
    End Sub

    ''' <summary>
    ''' Loads one beneficiary set into the global VITALE, reading structures from noStruct onwards.
    ''' The first assurance block is accepted, and the loop stops at a second one or at -4. Blocks
    ''' 102 to 111 fill VITALE or the current beneficiary's parts in VITALE.cbenef(indbvit). Groups
    ''' 106, 42 and 110 are also appended to donneesCompTLA, counted by nbdonneesCompTLA from index
    ''' 1. Any runtime error returns False and leaves VITALE partly filled.
    ''' </summary>
    Function TLA_TraiterUnBeneficiaire(ByRef noStruct As Short, ByRef donneesCompTLA() As SSVBloc, ByRef nbdonneesCompTLA As Short) As Boolean
        Dim i As Short, unGroupe As New GroupeSV

        On Error GoTo erreur

        ' indbvit and VITALE are reset so that beneficiaries are numbered from 1 within this set;
        ' the caller then walks 1 to indbvit.
        indbvit = 0
        VITALE.Initialize()

        i = noStruct
        Dim acour As Integer
        Dim buffer2 As String
        Dim deja0101 As Boolean = False
        Do
            buffer2 = New String(" "c, 64000)
            acour = Fisisv32.FISISV_RecupStruct(i, buffer2, 64000)

            ' A second assurance block ends the set before it is stored, so that block can start
            ' the next set in the caller.
            If acour = VITALE_NO_BLOC_ASSURE And deja0101 Then
                Exit Do
            End If

            If acour <> -4 Then
                unGroupe.Buffer = buffer2
                Select Case unGroupe.TypeDeGroupe
                    Case VITALE_NO_BLOC_ASSURE
                        VITALE.assure = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                    Case 102
                        VITALE.amofamille = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                    Case 103
                        VITALE.accidenttravail = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                    Case VITALE_NO_BLOC_BENEFICIAIRE
                        indbvit = indbvit + 1
                        VITALE.benef(indbvit) = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                        VITALE.cbenef(indbvit).nbperdamo = 0
                        VITALE.cbenef(indbvit).nbpercc = 0
                        VITALE.cbenef(indbvit).nbpermutuelle = 0
                        VITALE.cbenef(indbvit).nbdonneescomp = 0
                        VITALE.cbenef(indbvit).nbrufcomp = 0
                        If unGroupe.TypeDeGroupe = 41 Then
                            nbdonneesCompTLA += 1
                            ReDim Preserve donneesCompTLA(nbdonneesCompTLA)
                            donneesCompTLA(nbdonneesCompTLA) = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                        End If
                    Case 105
                        ' A trimmed buffer of exactly 11 characters resets the period count to 0
                        ' instead of adding a period; group 108 below follows the same rule.
                        If Len(Trim(buffer2)) = 11 Then
                            VITALE.cbenef(indbvit).nbperdamo = 0
                        Else
                            VITALE.cbenef(indbvit).nbperdamo = VITALE.cbenef(indbvit).nbperdamo + 1
                            ReDim Preserve VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo)
                            VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo) = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                        End If
                    Case 106
                        ' Group 106 is both added to the beneficiary's periods and copied into the
                        ' extra TLA data.
                        VITALE.cbenef(indbvit).nbpercc = VITALE.cbenef(indbvit).nbpercc + 1
                        ReDim Preserve VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc)
                        VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc) = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                        nbdonneesCompTLA += 1
                        ReDim Preserve donneesCompTLA(nbdonneesCompTLA)
                        donneesCompTLA(nbdonneesCompTLA) = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                    Case 107
                        VITALE.cbenef(indbvit).nbmutuelle = VITALE.cbenef(indbvit).nbmutuelle + 1
                        ReDim Preserve VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle)
                        VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle) = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                    Case 108
                        If Len(Trim(buffer2)) = 11 Then
                            VITALE.cbenef(indbvit).nbpermutuelle = 0
                        Else
                            VITALE.cbenef(indbvit).nbpermutuelle = VITALE.cbenef(indbvit).nbpermutuelle + 1
                            ReDim Preserve VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle)
                            VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle) = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                        End If
                    Case 109
                        VITALE.cbenef(indbvit).nbdonneescomp = VITALE.cbenef(indbvit).nbdonneescomp + 1
                        ReDim Preserve VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp)
                        VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp) = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                    Case 42
                        nbdonneesCompTLA += 1
                        ReDim Preserve donneesCompTLA(nbdonneesCompTLA)
                        donneesCompTLA(nbdonneesCompTLA) = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                    Case 110
                        nbdonneesCompTLA += 1
                        ReDim Preserve donneesCompTLA(nbdonneesCompTLA)
                        donneesCompTLA(nbdonneesCompTLA) = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                    Case 111
                        VITALE.cbenef(indbvit).rufcomp = InterfaceSSV.SSVBuffer2Bloc(buffer2)
                End Select
            End If

            ' acour is set to 0 after the first assurance block, so the loop condition doesn't
            ' stop on it. Later assurance blocks keep their value and end the loop.
            If deja0101 = False And acour = VITALE_NO_BLOC_ASSURE Then
                deja0101 = True
                acour = 0
            End If

            i += 1
        Loop While acour <> -4 And acour <> VITALE_NO_BLOC_ASSURE

        TLA_TraiterUnBeneficiaire = True
        Exit Function
erreur:
        ' Reached only through On Error; indbvit and VITALE keep whatever was loaded before the
        ' error.
        TLA_TraiterUnBeneficiaire = False
    End Function

    ''' <summary>
    ''' Summarises all non-deleted registered devices: SV13 alone gives 130, SV14 alone gives 140,
    ''' both give 130_140, and neither gives NADA. Devices with other prefixes don't count.
    ''' </summary>
    Function TLA_Config() As eConfigTLA
        Dim pasrs As DAO.Recordset
        Dim tla130, tla140 As Boolean

        pasrs = bdd.OpenRecordset("select * from TLA where supprime = false")
        tla130 = False : tla140 = False
        While Not pasrs.EOF
            If Left(UCase(pasrs.Fields("identtla").Value), 4) = "SV13" Then tla130 = True
            If Left(UCase(pasrs.Fields("identtla").Value), 4) = "SV14" Then tla140 = True
            pasrs.MoveNext()
        End While
        pasrs.Close()

        If tla130 = True And tla140 = False Then
            TLA_Config = eConfigTLA.eConfigTLA_130
        ElseIf tla130 = True And tla140 = True Then
            TLA_Config = eConfigTLA.eConfigTLA_130_140
        ElseIf tla140 = True And tla130 = False Then
            TLA_Config = eConfigTLA.eConfigTLA_140
        Else
            TLA_Config = eConfigTLA.eConfigTLA_NADA
        End If
    End Function

    ''' <summary>
    ''' Checks the CPS before a sensitive step. It returns 0 when the CPS is active, with codepin2
    ''' taking codepin, and -1 when it has changed or is absent. Otherwise it asks for the PIN
    ''' through interface_librairie.demandeCodePinTLA and returns 1 if codepin2OK is set, or -2 if
    ''' not. Callers abort on -1 and -2 and go on with 0 or 1. The cursor in use on entry is
    ''' restored at the end.
    ''' </summary>
    Function EchangeCPSok() As Short
        Dim oldCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        Select Case ServiceCommon.getCPS_Status()
            Case AssertionFactory.CPS_Status.CPS_ACTIVE
                codepin2 = codepin : EchangeCPSok = 0
            Case AssertionFactory.CPS_Status.CPS_CHANGED, AssertionFactory.CPS_Status.CPS_NON_PRESENTE
                EchangeCPSok = -1
            Case Else
                Wait(tempsattentelongapreslecteur)
                Cursor.Current = vbnormal
                interface_librairie.demandeCodePinTLA()
                If codepin2OK = False Then
                    EchangeCPSok = -2
                Else
                    EchangeCPSok = 1
                End If
        End Select
        ' The reader pause runs on every path before returning.
        Wait(tempsattentelongapreslecteur)
        Cursor.Current = oldCursor
    End Function

    ''' <summary>
    ''' Returns True without any check unless the CENTREDESANTE parameter is "1". In that mode the
    ''' CPS must pass EchangeCPSok and then CPS_Praticiens_OK, and each failure shows its own
    ''' message.
    ''' </summary>
    Public Function CPSCS_EstOK() As Boolean
        ' Revérifie que la CPS insérée est bien un Centre de Santé autorisé
        If LireParametre(bdd, "CENTREDESANTE", "") = "1" Then
            Select Case EchangeCPSok()
                Case 0, 1
                    If CPS_Praticiens_OK() = True Then
                        CPSCS_EstOK = True
                    Else
                        MsgBox("Mode Centre de Santé :" & vbCrLf & vbCrLf & _
                                       "Cette CPS n'est pas définie dans la liste des praticiens : " & vbCrLf & _
                                       "L'opération demandée est impossible avec cette CPS.", MsgBoxStyle.Exclamation, "TransCAM")
                        CPSCS_EstOK = False
                    End If
                Case Else
                    MsgBox("Mode Centre de Santé :" & vbCrLf & vbCrLf & _
                                   "Impossible de vérifier la CPS présente dans le lecteur : " & vbCrLf & _
                                   "Abandon de l'opération.", MsgBoxStyle.Exclamation, "TransCAM")
                    CPSCS_EstOK = False
            End Select
        Else
            CPSCS_EstOK = True
        End If
    End Function

    ''' <summary>
    ''' Reads the CPS with PIN codepin2 and scans its structures. Type 1 gives the two names from
    ''' fields 5 and 6. A type 2 structure whose fields 12 to 15, and the third character of field
    ''' 8, match the tested values gives ident and stops the scan. Without such a structure the card
    ''' is accepted; with one, a praticien row must match ident and both names. A read that still
    ''' fails after one retry gives False.
    ''' </summary>
    Function CPS_Praticiens_OK() As Boolean
        Dim compteOK As Boolean
        Dim rspraticien As DAO.Recordset
        Dim InfConv As String = ""
        Dim retour_vitale As Integer
        Dim chaine_vitale As String
        Dim transfert_cps2 As New GroupeSV
        Dim ident As String = ""
        Dim Nom1 As String = ""
        Dim Nom2 As String = ""

        retour_vitale = Fisisv32.FISISV_LireCartePS(G_resCPS, G_resVitale, CStr(codepin2))
        If retour_vitale = 0 Then
            ' lireCartePS runs after a successful first read; after a 1024, it runs whatever the
            ' retry returns.
            Call lireCartePS(G_resCPS, G_resVitale, CStr(codepin2))
        End If

        If retour_vitale = 1024 Then
            Wait(tempsattentelongapreslecteur)
            retour_vitale = Fisisv32.FISISV_LireCartePS(G_resCPS, G_resVitale, CStr(codepin2))
            Call lireCartePS(G_resCPS, G_resVitale, CStr(codepin2))
        End If

        Call Fisisv32.TrapSSVError(retour_vitale, , "CPS_Praticiens_OK")
        If retour_vitale = 0 Then
            Dim indexstruct As Short = 0
            Do

                chaine_vitale = New String(" "c, 65000)
                retour_vitale = Fisisv32.FISISV_RecupStruct(indexstruct, chaine_vitale, 65000)
                Select Case retour_vitale

                    Case 1
                        transfert_cps2.Buffer = chaine_vitale
                        Nom1 = ucasejc(transfert_cps2(5))
                        Nom2 = ucasejc(transfert_cps2(6))

                    Case 2
                        transfert_cps2.Buffer = chaine_vitale
                        ' Setting -4 here reuses the loop's end marker to stop at the first
                        ' matching structure.
                        If transfert_cps2(13) = "99" And _
                           transfert_cps2(14) = "99" And _
                           transfert_cps2(12) = "9" And _
                           transfert_cps2(15) = "09" And _
                           Mid(transfert_cps2(8), 3, 1) = "0" Then
                            ident = transfert_cps2(8)
                            retour_vitale = -4
                        End If

                End Select
                indexstruct = indexstruct + 1

            Loop While retour_vitale <> -4
            If ident = "" Then
                compteOK = True
            Else
                ' Single quotes are doubled in all three values before they go into the SQL
                ' literals.
                InfConv = "SELECT  * From praticien WHERE noidentfac='" & Replace(ident, "'", "''") & "' and nomps='" & Replace(Nom1, "'", "''") & "' and prenomps='" & Replace(Nom2, "'", "''") & "'"
                rspraticien = bdd.OpenRecordset(InfConv)
                If rspraticien.EOF = True Then
                    compteOK = False 'CPS non reconnue comme étant valide pour un praticien existant
                Else
                    compteOK = True 'CPS reconnue pour un praticien existant
                End If
                rspraticien.Close()
            End If
        Else
            compteOK = False ' mauvaise carte pour un TLA ou autre
        End If

        Wait(tempsattentelongapreslecteur)

        CPS_Praticiens_OK = compteOK
    End Function

    ''' <summary>
    ''' Loads the selected stored invoices onto the connected device as PdT invoices. rsfse advances
    ''' one row per entry of listeSelected, so entry n must describe the n-th row from the
    ''' recordset's current position. An invoice with an associated DRE is sent together with it; an
    ''' FSE or DRE without an association is sent alone. Each successful load sets state 1 and this
    ''' device's serial, adds one to the load count, and stores the block the device returns.
    ''' </summary>
    Sub chargerLesFacturesTLA(ByRef rsfse As DAO.Recordset, ByVal idPraticien As Integer, ByVal listeSelected As List(Of Boolean))
        Dim retour_tla As Integer
        Dim Fse As New GroupeSV
        Dim stockagefseRs As DAO.Recordset = Nothing
        Dim LaDre As DAO.Recordset = Nothing
        Dim stockagedesRs As DAO.Recordset = Nothing
        Dim buffer As String
        Dim pointeur_facture As Integer
        Dim numtla As Integer

        ' typeTLA is a module-wide value that retour_de_visite also reads. It is set here from the
        ' connected device; an identification result of -1 or 0 gives NADA.
        numtla = TLA_IdentifierCourant()
        typeTLA = TLA_ConfigTLA(numtla)

        ' Alerte pour conserver les DRE en stock si TLA-1.3x
        If typeTLA = eConfigTLA.eConfigTLA_130 Then
            ' On a device classed eConfigTLA_130, any selected row of type 2 or with an associated
            ' DRE stops the load before anything is sent. rsfse is moved back to its first row
            ' only when this scan completes.
            For pointeur_facture = 0 To listeSelected.Count - 1
                If listeSelected(pointeur_facture) = True Then
                    If rsfse.Fields("SDES_TYPE_FACTURE").Value = 2 Or NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                        MsgBox("Le TLA connecté est un TLA 1.3x et ne permet pas de charger des DRE." & vbCrLf & vbCrLf & _
                               "Vous devez désélectionner les FSE+DRE et les DRE seules pour effectuer le chargement.", MsgBoxStyle.Exclamation, "TransCAM")
                        Exit Sub
                    End If
                End If
                rsfse.MoveNext()
            Next
            rsfse.MoveFirst()
        End If

        ' Interdiction de chargement si le TLA ne permet pas les fonctions PdT
        If TLA_FonctionsAutorisees(idPraticien, True, True) < 2 Then
            ' Loading needs a result of exactly 2, with both the device check and the practitioner
            ' check enabled.
            MsgBox("Le TLA connecté ne permet pas d'effectuer cette opération.", MsgBoxStyle.Exclamation, "TransCAM")
            Exit Sub
        End If

        ' An empty serial means identification failed, so nothing is loaded.
        Dim noSerieHorsTLA As String = TLA_RecupererNoSerie()
        If Len(noSerieHorsTLA) = 0 Then
            MsgBox("Impossible d'effectuer cette opération : une erreur s'est produite pendant la lecture du numéro de série du TLA.", MsgBoxStyle.Exclamation, "TransCAM")
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        For pointeur_facture = 0 To listeSelected.Count - 1
            If listeSelected(pointeur_facture) = True Then
                ' Rows with an associated DRE are handled first, whatever their own type.
                If NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                    ' Cas classique d'un TLA-1.4 : FSE associée à une DRE
                    stockagefseRs = base_envoi.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & rsfse.Fields("SDES_CODE").Value & " and sfse_signee = true order by sfse_code", DAO.RecordsetTypeEnum.dbOpenDynaset)
                    LaDre = base_envoi.OpenRecordset("select * from stockage_des where SDES_CODE = " & rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    stockagedesRs = base_envoi.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value & " and sfse_signee = true  order by sfse_code", DAO.RecordsetTypeEnum.dbOpenDynaset)
                    ' The FSE block and the DRE block go into one entry zone, each being the first
                    ' signed block in sfse_code order, and a single load call sends both. All
                    ' three recordsets must have rows, or the pair is skipped without a message.
                    If stockagefseRs.EOF = False And stockagedesRs.EOF = False And LaDre.EOF = False Then
                        retour_tla = Fisisv32.FISISV_TLA_CommencerZoneEntree()
                        Fse.SupprimerChamps()
                        Fse.Buffer = stockagefseRs.Fields("SFSE_SSVBLOC").Value
                        retour_tla = Fisisv32.FISISV_TLA_CompleterZoneEntree(Fse.Buffer, Fse.Taillebuffer)
                        Fse.SupprimerChamps()
                        Fse.Buffer = stockagedesRs.Fields("SFSE_SSVBLOC").Value
                        retour_tla = Fisisv32.FISISV_TLA_CompleterZoneEntree(Fse.Buffer, Fse.Taillebuffer)
                        ' In replacement mode, identremplacant followed by cleidentremplacant is
                        ' sent as the emitter instead of the stored SDES_NO_EMETTEUR.
                        If moderemplacement <> 0 Then
                            retour_tla = Fisisv32.FISISV_TLA_ChargerFacturesPdT(G_resVitale, identremplacant & cleidentremplacant)
                        Else
                            retour_tla = Fisisv32.FISISV_TLA_ChargerFacturesPdT(G_resVitale, CStr(rsfse.Fields("SDES_NO_EMETTEUR").Value))
                        End If
                        Call Fisisv32.TrapSSVError(retour_tla)
                        Wait(tempsattentelongapreslecteur)
                        ' Only a zero load result updates the rows. Structure 0 of type 156 is
                        ' stored under the FSE and structure 1 of type 166 under the DRE, each as
                        ' a new signed block. The state, serial and count change even when those
                        ' blocks are absent.
                        If retour_tla = 0 Then
                            rsfse.Edit()
                            rsfse.Fields("SDES_ETAT_TLA").Value = CShort(1)
                            rsfse.Fields("SDES_NO_SERIE_TLA").Value = noSerieHorsTLA
                            rsfse.Fields("SDES_NB_CHARG_TLA").Value = NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) + 1
                            buffer = New String(" "c, 32000)
                            retour_tla = Fisisv32.FISISV_RecupStruct(0, buffer, 32000)
                            If retour_tla = 156 Then
                                stockagefseRs.AddNew()
                                stockagefseRs.Fields("SFSE_CODE_STOCK").Value = rsfse.Fields("SDES_CODE").Value
                                stockagefseRs.Fields("SFSE_SIGNEE").Value = True
                                stockagefseRs.Fields("SFSE_SSVBLOC").Value = Trim(buffer)
                                stockagefseRs.Update()
                            End If
                            rsfse.Update()

                            LaDre.Edit()
                            LaDre.Fields("SDES_ETAT_TLA").Value = CShort(1)
                            LaDre.Fields("SDES_NO_SERIE_TLA").Value = noSerieHorsTLA
                            LaDre.Fields("SDES_NB_CHARG_TLA").Value = NullDonneZero(LaDre.Fields("SDES_NB_CHARG_TLA")) + 1
                            buffer = New String(" "c, 32000)
                            retour_tla = Fisisv32.FISISV_RecupStruct(1, buffer, 32000)
                            If retour_tla = 166 Then
                                stockagefseRs.AddNew()
                                stockagefseRs.Fields("SFSE_CODE_STOCK").Value = LaDre.Fields("SDES_CODE").Value
                                stockagefseRs.Fields("SFSE_SIGNEE").Value = True
                                stockagefseRs.Fields("SFSE_SSVBLOC").Value = Trim(buffer)
                                stockagefseRs.Update()
                            End If
                            LaDre.Update()
                        End If
                    End If
                    LaDre.Close()
                    LaDre = Nothing
                    stockagedesRs.Close()
                    stockagedesRs = Nothing
                ElseIf (rsfse.Fields("SDES_TYPE_FACTURE").Value = 1 And NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) = 0) _
                Or (rsfse.Fields("SDES_TYPE_FACTURE").Value = 2 And NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) = 0) Then
                    'FSE-ou-DRE sans association
                    stockagefseRs = base_envoi.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & rsfse.Fields("SDES_CODE").Value & " and sfse_signee = true order by sfse_code", DAO.RecordsetTypeEnum.dbOpenDynaset)
                    ' A lone invoice is marked, and its block stored, only when structure 0 is of
                    ' type 156 or 166. This path sends SDES_NO_EMETTEUR even in replacement mode.
                    If stockagefseRs.EOF = False Then
                        Fse.SupprimerChamps()
                        Fse.Buffer = stockagefseRs.Fields("SFSE_SSVBLOC").Value
                        retour_tla = Fisisv32.FISISV_TLA_CommencerZoneEntree()
                        retour_tla = Fisisv32.FISISV_TLA_CompleterZoneEntree(Fse.Buffer, Fse.Taillebuffer)
                        retour_tla = Fisisv32.FISISV_TLA_ChargerFacturesPdT(G_resVitale, CStr(rsfse.Fields("SDES_NO_EMETTEUR").Value))
                        Call Fisisv32.TrapSSVError(retour_tla)
                        If retour_tla = 0 Then
                            buffer = New String(" "c, 32000)
                            retour_tla = Fisisv32.FISISV_RecupStruct(0, buffer, 32000)
                            If retour_tla = 156 Or retour_tla = 166 Then
                                rsfse.Edit()
                                rsfse.Fields("SDES_ETAT_TLA").Value = CShort(1)
                                rsfse.Fields("SDES_NO_SERIE_TLA").Value = noSerieHorsTLA
                                rsfse.Fields("SDES_NB_CHARG_TLA").Value = NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) + 1
                                stockagefseRs.AddNew()
                                stockagefseRs.Fields("SFSE_CODE_STOCK").Value = rsfse.Fields("SDES_CODE").Value
                                stockagefseRs.Fields("SFSE_SIGNEE").Value = True
                                stockagefseRs.Fields("SFSE_SSVBLOC").Value = Trim(buffer)
                                stockagefseRs.Update()
                                rsfse.Update()
                            End If
                        End If
                    End If
                End If
                ' stockagefseRs is closed once per selected row. LaDre and stockagedesRs are
                ' closed inside the paired branch, so the checks after the loop find them already
                ' cleared.
                If stockagefseRs IsNot Nothing Then
                    stockagefseRs.Close()
                    stockagefseRs = Nothing
                End If
            End If
            rsfse.MoveNext()
        Next

        If Not LaDre Is Nothing Then
            LaDre.Close()
            LaDre = Nothing
        End If

        If Not stockagedesRs Is Nothing Then
            stockagedesRs.Close()
            stockagedesRs = Nothing
        End If

        ' On a device classed eConfigTLA_130 this warning follows any load that got past the DRE
        ' check, whether or not something was actually loaded.
        If typeTLA = eConfigTLA.eConfigTLA_130 Then
            MsgBox("ATTENTION : Le TLA connecté est un TLA 1.3x : " & vbCrLf & vbCrLf & _
                   "Le chargement s'est effectué correctement mais certaines données confidentielles n'ont pas pu être chiffrées.", MsgBoxStyle.Exclamation, "TransCAM")
        End If
    End Sub

    ''' <summary>
    ''' Sends the selected invoices to the device in the same way as chargerLesFacturesTLA, but
    ''' records nothing: no state, serial or block is written back. rsfse advances one row per entry
    ''' of listeSelected. Unlike chargerLesFacturesTLA, the paired branch here sends
    ''' SDES_NO_EMETTEUR and the single branch honours replacement mode.
    ''' </summary>
    Sub chargerDansSimulateurTLA(ByRef rsfse As DAO.Recordset, ByVal listeSelected As List(Of Boolean))
        Dim retour_tla As Integer
        Dim Fse As New GroupeSV
        Dim stockagefseRs As DAO.Recordset = Nothing
        Dim stockagedesRs As DAO.Recordset = Nothing

        Dim pointeur_facture As Integer

        For pointeur_facture = 0 To listeSelected.Count - 1
            If listeSelected(pointeur_facture) = True Then
                ' The blocks here are read without an order clause, so which signed block comes
                ' first is up to the database.
                If NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                    stockagefseRs = base_envoi.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & rsfse.Fields("SDES_CODE").Value & " and sfse_signee = true", DAO.RecordsetTypeEnum.dbOpenDynaset)
                    stockagedesRs = base_envoi.OpenRecordset("select * from stockage_des where SDES_CODE = " & rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    Dim laDreRs As DAO.Recordset = base_envoi.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value & " and sfse_signee = true", DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If stockagefseRs.EOF = False And laDreRs.EOF = False And stockagedesRs.EOF = False Then
                        retour_tla = Fisisv32.FISISV_TLA_CommencerZoneEntree()

                        Fse.SupprimerChamps()
                        Fse.Buffer = stockagefseRs.Fields("SFSE_SSVBLOC").Value
                        retour_tla = Fisisv32.FISISV_TLA_CompleterZoneEntree(Fse.Buffer, Fse.Taillebuffer)

                        Fse.SupprimerChamps()
                        Fse.Buffer = laDreRs.Fields("SFSE_SSVBLOC").Value
                        retour_tla = Fisisv32.FISISV_TLA_CompleterZoneEntree(Fse.Buffer, Fse.Taillebuffer)

                        retour_tla = Fisisv32.FISISV_TLA_ChargerFacturesPdT(G_resVitale, CStr(rsfse.Fields("SDES_NO_EMETTEUR").Value))
                        Call Fisisv32.TrapSSVError(retour_tla)
                        Wait(tempsattentelongapreslecteur)
                    End If
                    stockagedesRs.Close()
                    stockagedesRs = Nothing
                    laDreRs.Close()
                    laDreRs = Nothing
                ElseIf (rsfse.Fields("SDES_TYPE_FACTURE").Value = 1 And NullDonneZero(rsfse.Fields("SDES_NO_DRE_ASSOCIEE")) = 0) _
                Or (rsfse.Fields("SDES_TYPE_FACTURE").Value = 2 And NullDonneZero(rsfse.Fields("SDES_NO_FSE_ASSOCIEE")) = 0) _
                Then
                    ' FSE ou DRE sans association, chargée dans le simulateur
                    stockagefseRs = base_envoi.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & rsfse.Fields("SDES_CODE").Value & " and sfse_signee = true", DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If stockagefseRs.EOF = False Then
                        Fse.SupprimerChamps()
                        Fse.Buffer = stockagefseRs.Fields("SFSE_SSVBLOC").Value
                        retour_tla = Fisisv32.FISISV_TLA_CommencerZoneEntree()
                        retour_tla = Fisisv32.FISISV_TLA_CompleterZoneEntree(Fse.Buffer, Fse.Taillebuffer)
                        If moderemplacement <> 0 Then
                            retour_tla = Fisisv32.FISISV_TLA_ChargerFacturesPdT(G_resVitale, identremplacant & cleidentremplacant)
                        Else
                            retour_tla = Fisisv32.FISISV_TLA_ChargerFacturesPdT(G_resVitale, CStr(rsfse.Fields("SDES_NO_EMETTEUR").Value))
                        End If
                        Call Fisisv32.TrapSSVError(retour_tla)
                        Wait(tempsattentelongapreslecteur)
                    End If
                End If
                If stockagefseRs IsNot Nothing Then
                    stockagefseRs.Close()
                    stockagefseRs = Nothing
                End If
            End If
            rsfse.MoveNext()
        Next
    End Sub

    ''' <summary>
    ''' Starts a return visit for the practitioner at position idPraticien of rsPraticien. It first
    ''' checks the CPS and the allowed functions and, for a fully allowed practitioner on a device
    ''' classed eConfigTLA_130, asks for confirmation. It returns True only when the user confirms
    ''' and TLA_RetourVisite runs, and that call always has erasure enabled.
    ''' </summary>
    Function retour_de_visite(ByVal idPraticien As Integer, ByVal nom_complet_praticien As String, ByVal regime As String, ByVal caisse As String, ByVal centre As String) As Boolean
        retour_de_visite = False

        ' Move counts from the first row, so idPraticien is a zero-based position, not an idps.
        rsPraticien.MoveFirst()
        rsPraticien.Move(idPraticien)

        Dim rpraticien As DAO.Recordset
        ' rpraticien is read through identtableprat, while the checks below use rsPraticien. Both
        ' must refer to the same practitioner for the 130 warning to concern the right one.
        rpraticien = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' Only -1 and -2 stop here; 0 and 1 fall through to the checks.
        Select Case EchangeCPSok()
            Case -1
                MsgBox("Vous devez insérer votre CPS avant de lancer ce traitement", MsgBoxStyle.Exclamation, "TransCAM")
                rpraticien.Close()
                Exit Function
            Case -2
                MsgBox("Impossible de prendre en compte le changement de CPS :" & vbCrLf & _
                       "vous devez saisir un code porteur valide", MsgBoxStyle.Exclamation, "TransCAM")
                rpraticien.Close()
                Exit Function
        End Select

        ' Vérification des conditions nécessaires au traitement
        If TLA_FonctionsAutorisees(rsPraticien.Fields("idps").Value, True, True) < 1 Then
            MsgBox("Le TLA connecté ne permet pas d'effectuer cette opération.", MsgBoxStyle.Exclamation, "TransCAM")
            rpraticien.Close()
            Exit Function
        End If

        ' typeTLA is read as it stands; within this module only chargerLesFacturesTLA sets it, so
        ' it is not read from the device at this point.
        If TLA_FonctionsAutorisees(rpraticien.Fields("idps").Value, False, True) = 2 And typeTLA = eConfigTLA.eConfigTLA_130 Then
            If MsgBox("ATTENTION : le TLA connecté est en version 1.3x" & vbCrLf & vbCrLf & _
                      "Si votre TLA contient des FSE partiellement sécurisées," & vbCrLf & _
                      "elles ne pourront pas être déchargées et risquent d'être" & vbCrLf & _
                      "rechargées de nouveau dans le TLA." & vbCrLf & vbCrLf & _
                      "Vous devez certifier entièrement ces FSE sur le TLA" & vbCrLf & _
                      "en mode 'déconnecté' avant de continuer." & vbCrLf & vbCrLf & _
                      "Voulez-vous continuer ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "TransCAM") = MsgBoxResult.No Then
                rpraticien.Close()
                rpraticien = Nothing
                Exit Function
            End If
        End If

        rpraticien.Close()
        rpraticien = Nothing

        Dim noserietla As String = TLA_RecupererNoSerie()

        ' The question defaults to No. The serial shown is empty if identification failed, and the
        ' visit still runs if the user confirms.
        If MsgBox("Voulez-vous commencer la procédure de retour de visite" & vbCrLf & "pour le praticien " & nom_complet_praticien & " ?" & vbCrLf & vbCrLf & _
                  "Numéro de série du TLA connecté : " & noserietla, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "TransCAM") = MsgBoxResult.Yes Then
            ' The practitioner number passed on is noidentfac followed by cleidentfac, the same
            ' value the unload calls send to the device.
            TLA_RetourVisite(rsPraticien.Fields("idps").Value, rsPraticien.Fields("noidentfac").Value & rsPraticien.Fields("cleidentfac").Value, noserietla, True, regime, caisse, centre)
            retour_de_visite = True
        End If
    End Function

    ''' <summary>
    ''' Unloads beneficiaries only, for the practitioner at position idPraticien. It runs the same
    ''' CPS check as retour_de_visite but no TLA function check, and returns True once the user
    ''' confirms and the unload has run.
    ''' </summary>
    Function decharger_beneficiaires(ByVal idPraticien As Integer) As Boolean
        rsPraticien.MoveFirst()
        rsPraticien.Move(idPraticien)

        Select Case EchangeCPSok()
            Case -1
                MsgBox("Vous devez insérer votre CPS avant de lancer ce traitement", MsgBoxStyle.Exclamation, "TransCAM")
                Return False
            Case -2
                MsgBox("Impossible de prendre en compte le changement de CPS :" & vbCrLf & _
                       "vous devez saisir un code porteur valide", MsgBoxStyle.Exclamation, "TransCAM")
                Return False
        End Select

        Dim prat As String = rsPraticien.Fields("nomps").Value & " " & rsPraticien.Fields("prenomps").Value & " (" & rsPraticien.Fields("noidentfac").Value & ")"
        Dim noserietla As String = TLA_RecupererNoSerie()

        If MsgBox("Voulez-vous commencer la procédure de déchargement des bénéficiaires" & vbCrLf & "pour le praticien " & prat & " ?" & vbCrLf & vbCrLf & _
                  "Numéro de série du TLA connecté : " & noserietla, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "TransCAM") = MsgBoxResult.Yes Then
            ' Erasure is always requested, so the device's beneficiary zone is cleared after a
            ' successful CPS recheck inside the unload.
            TLA_DechargementBeneficiaires(rsPraticien.Fields("idps").Value, rsPraticien.Fields("noidentfac").Value & rsPraticien.Fields("cleidentfac").Value, noserietla, True)
            Return True
        End If

        Return False
    End Function
End Module
