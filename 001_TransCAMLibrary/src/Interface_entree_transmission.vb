' Entry points for transmission work, mostly passed straight through to TLAmod, mGestionFse,
' mGestionLot, mGestionRetour, Transmit and NotesTLB. The rest is done here with DAO queries on
' the shared bdd and base_envoi databases: payment returns, the RSP error list, stored invoice
' groups, INI settings, certificates and printing. Two module-level recordsets carry state between
' calls. rsretour is filled by selectionRetour or selectionRetourRetRSP, then read by
' selectionRetourDetailRSP, ValiderRetour and traiterRetoursSelectionnes, whose Boolean selection
' arrays follow its row order. rsListeErreur is opened by charger_liste_erreurs and serves every
' other error method until fermer_liste_erreurs closes it.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module interface_entree_Transmission
    '*************************************************************************************
    '*************************************************************************************
    'Librairie
    '*************************************************************************************
    '*************************************************************************************

    Private rsretour As DAO.Recordset
    ''' <summary>The lot builder that EnvoyerFSE initialises and sends the chosen FSEs through.</summary>
    Private creationLot As New clCreationLot

    '*************************************************************************************
    '*** TLA
    '*************************************************************************************
    Public Function retour_de_visite(idPraticien As Integer, nom_complet_praticien As String, regime As String, caisse As String, centre As String) As Boolean
        ' The TLA methods down to TLA_RecupererNoSerie add no checks of their own, so each result
        ' is exactly what TLAmod returns.
        Return TLAmod.retour_de_visite(idPraticien, nom_complet_praticien, regime, caisse, centre)
    End Function

    Public Function decharger_beneficiaires(idPraticien As Integer) As Boolean
        Return TLAmod.decharger_beneficiaires(idPraticien)
    End Function

    'Charger les factures en attente de transfert vers TLA
    Public Sub chargerLesFacturesTLA(ByRef rsfse As DAO.Recordset, ByVal idPraticien As Integer, ByVal listeSelected As List(Of Boolean))
        ' rsfse is ByRef, so anything TLAmod assigns to it replaces the caller's recordset
        ' variable.
        TLAmod.chargerLesFacturesTLA(rsfse, idPraticien, listeSelected)
    End Sub

    'Charger les factures en attente de transfert vers TLA dans le simulateur
    Public Sub chargerDansSimulateurTLA(ByRef rsfse As DAO.Recordset, ByVal listeSelected As List(Of Boolean))
        TLAmod.chargerDansSimulateurTLA(rsfse, listeSelected)
    End Sub

    'retourne le modèle et la version du lecteur
    Public Function TLA_AfficherInfo() As String
        Return TLAmod.TLA_AfficherInfo()
    End Function

    'permet de récuperer le no de série du lecteur
    Public Function TLA_RecupererNoSerie() As String
        Return TLAmod.TLA_RecupererNoSerie()
    End Function
    '*************************************************************************************
    '******** transmission
    '*************************************************************************************

    Public Sub fermer_gestion_fse()
        ' Setting rsPraticien to Nothing after Close lets a second call skip the Close instead of
        ' closing a closed recordset.
        If (rsPraticien IsNot Nothing) Then
            rsPraticien.Close()
            rsPraticien = Nothing
        End If

    End Sub

    ''' <summary>
    ''' traitementManuel is ByRef so mGestionFse can report back through the caller's variable; the
    ''' Boolean result is passed on unchanged.
    ''' </summary>
    Public Function supprimerFSE(ByVal numFse As Integer, ByRef traitementManuel As Boolean) As Boolean
        Return mGestionFse.supprimerFSE(numFse, traitementManuel)
    End Function

    Public Sub miseAJourTransEnCours()
        mGestionFse.miseAJourTransEnCours()
    End Sub

    Public Function exportFSE_CSV(ByVal numFse As Integer, ByRef outStream As System.IO.Stream) As Boolean
        Return mGestionFse.exportFSE_CSV(numFse, outStream)
    End Function

    Public Function SignerFSEUnique(ByVal idFse As Integer, ByVal proposerSignerToutes As Boolean) As Short
        Return mGestionFse.SignerFSEUnique(idFse, proposerSignerToutes)
    End Function

    ''' <summary>
    ''' The four lot actions pass the caller's lot-list recordset ByRef, so mGestionLot can requery
    ''' or replace it after changing the lot.
    ''' </summary>
    Public Function accepter_manuellementLot(ByVal numLot As Integer, ByRef rsListeLot As DAO.Recordset) As Boolean
        Return mGestionLot.accepter_manuellementLot(numLot, rsListeLot)
    End Function
    Public Function refuser_manuellementLot(ByVal numLot As Integer, ByRef rsListeLot As DAO.Recordset) As Boolean
        Return mGestionLot.refuser_manuellementLot(numLot, rsListeLot)
    End Function
    Public Function supprimerLot(ByVal numLot As Integer, ByRef rsListeLot As DAO.Recordset) As Boolean
        Return mGestionLot.supprimerLot(numLot, rsListeLot)
    End Function
    Public Function traitementManuelLot(ByVal numLot As Integer, ByRef rsListeLot As DAO.Recordset) As Boolean
        Return mGestionLot.traitementManuelLot(numLot, rsListeLot)
    End Function
    ''' <summary>
    ''' Optionally links the unlinked lines of one RSP to an invoice, then always reprocesses that
    ''' RSP.
    ''' </summary>
    Public Sub rapprochementManuelRSP(ByVal noRSP As Integer, ByVal nofact As Long, ByVal pas_de_fse_indiquee As Boolean)
        Dim rsrspvf As DAO.Recordset

        ' Linking happens only when the caller has no FSE given on the return; otherwise the RSP
        ' is reprocessed as it stands.
        If (pas_de_fse_indiquee) Then
            ' fsecreation=0 keeps only lines of this RSP that are not yet tied to any FSE, in
            ' ident order.
            rsrspvf = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & noRSP & " and fsecreation=0 order by ident", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Not (rsrspvf.EOF And rsrspvf.BOF) Then
                While Not rsrspvf.EOF
                    ' Only lines whose typeretour reads "01" receive the invoice number; other
                    ' line types of the same RSP stay at 0.
                    If (videsinull(rsrspvf.Fields("typeretour")) = "01") Then
                        rsrspvf.Edit()
                        ' CInt narrows the Long: a number above 2147483647 raises an overflow
                        ' before the line is written.
                        rsrspvf.Fields("fsecreation").Value = CInt(nofact)
                        rsrspvf.Update()
                    End If
                    rsrspvf.MoveNext()
                End While
            End If
            rsrspvf.Close()
            rsrspvf = Nothing
        End If

        ' Runs after the links are written, so the reprocessing sees the new fsecreation values.
        EV79TRTRSP(noRSP)
    End Sub

    '**************************************************************************************************************************
    '********** LECTURE DES RSP
    '**************************************************************************************************************************

    '******************************
    '*     chargement RSP

    Public Function traitementRSP() As Boolean
        '***** traitement des retours vers les logiciels utilisateurs

        Dim wSaisie As String
        ' Asks for one RSP number or an inclusive range "start-end" and reprocesses each with
        ' EV79TRTRSP.
        Dim ident As Integer

        Dim tabSaisie() As String
        Dim iDeb As Integer
        Dim iFin As Integer

        Dim I As Integer

        wSaisie = InputBox("Numéro de RSP ou plage")

        ' InputBox returns "" on Cancel as well as on empty input, and both end here with False.
        If (wSaisie = "") Then
            Return False
        End If

        ' No dash means one RSP: Val reads leading digits, so "42x" gives 42 and "abc" gives 0.
        ' This path still returns False after processing.
        If (InStr(wSaisie, "-") = 0) Then
            ident = Val(wSaisie)

            EV79TRTRSP((ident))
        Else

            ' "10-12" splits into {"10","12"}, so UBound is 1.
            tabSaisie = Split(wSaisie, "-")

            ' "10-12-14" gives UBound 2 and is refused; "10-" passes with an empty second part
            ' that Val turns into 0.
            If (UBound(tabSaisie) <> 1) Then
                MsgBox("Entrez un nombre valide " & wSaisie)
                Return False
            End If

            iDeb = Val(tabSaisie(0))
            iFin = Val(tabSaisie(1))

            ' Both bounds are included: "10-12" processes 10, 11 and 12. A reversed range such as
            ' "12-10" processes nothing but still returns True.
            For I = iDeb To iFin
                EV79TRTRSP((I))
            Next

            Return True
        End If

        ' Reached only by the single-number path.
        Return False

    End Function

    Public Sub selectionRetourPaiement(ByVal nofse As String, ByVal noRSP As String, Optional nonTraiteSeulement As Boolean = True)
        mGestionRetour.selectionRetourPaiement(nofse, noRSP, nonTraiteSeulement)
    End Sub

    Public Sub setRetourTraite(ByVal identRsp As String)
        ' Val then Str then Trim turns the text into a bare number: " 42 " becomes 42, Str gives "
        ' 42", Trim gives "42". Non-numeric text becomes 0.
        sqlstr = "select * from retourpaiements where identrsp=" & Trim(Str(Val(identRsp)))
        Dim rs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' Every line of the RSP, of any type, gets "T", the value the return lists exclude with
        ' retourtraite<>'T'.
        If Not (rs.EOF And rs.BOF) Then
            While Not rs.EOF

                rs.Edit()
                rs.Fields("retourtraite").Value = "T"
                rs.Update()

                rs.MoveNext()
            End While
        End If

        rs.Close()
        rs = Nothing

    End Sub

    Public Sub setRetourCourantTraite(ByVal codetraite As String, Optional ByVal refSeulement As Boolean = False)
        mGestionRetour.setRetourCourantTraite(codetraite, refSeulement)
    End Sub

    Public Sub fermerRetourPaiement()
        mGestionRetour.fermerRetourPaiement()
    End Sub

    Public Sub Transmission(ByRef bJeCause As Short)
        Transmit.Transmission(bJeCause)
    End Sub

    'retourne les informations de l'état d'un lot via son identifiant 
    Public Function getEtatLot(ByVal NoLot As Integer) As EtatLot
        ' Passes the shared bdd database so Transmit reads the lot state from the same base as the
        ' rest of the module.
        Return Transmit.RecupEtatLot(bdd, NoLot)
    End Function

    Public Sub TransmissionAuto()
        Transmit.TransmissionAuto()
    End Sub

    Public Sub ExporterB2Facture(ByRef inofacture As Integer)
        Transmit.ExporterB2Facture(inofacture)
    End Sub

    ''' <summary>
    ''' Shows each unsigned stored group of one invoice in sfse_code order, loading its bytes into
    ''' one reused GroupeSV.
    ''' </summary>
    Public Sub afficherGroupesFacture(ByVal indiceFacture As Integer)
        Dim GrpSV As New GroupeSV
        Dim retour As Short
        Dim nSeq As Integer = 1
        Dim nSeq_grp As Integer = 1
        Dim rsFacture As DAO.Recordset
        Const STYPEBLOC_VIDE As String = "Type "
        Const CODEBLOC_VIDE As Short = 65

        rsFacture = bdd.OpenRecordset("select * from " & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "_FSE " & _
            "where SFSE_CODE_STOCK = " & indiceFacture & " and SFSE_SIGNEE = false" & _
            " order by sfse_code")

        ' retour starts at the default 0, so the first group is always shown. The loop ends at the
        ' last row or once the display returns 2.
        While (rsFacture.EOF = False) And (retour <> 2)
            GrpSV.Buffer = rsFacture.Fields.Item("SFSE_SSVBLOC").Value
            retour = GrpSV.AfficherPourDebug(STYPEBLOC_VIDE, CODEBLOC_VIDE, "Facture " & rsFacture.Fields.Item("SFSE_CODE_STOCK").Value & ", Groupe N°" & nSeq_grp, nSeq)
            ' Groups are numbered from 1 in the caption, for example "Facture 7, Groupe N°1", then
            ' N°2.
            nSeq_grp = nSeq_grp + 1
            rsFacture.MoveNext()
        End While
        rsFacture.Close()
    End Sub

    Public Function afficherGroupesSTSFacture(ByVal indiceFacture As Integer) As Boolean
        Dim GrpSV As New GroupeSV
        Dim retour As Short
        Dim nSeq As Integer = 1
        Dim nSeq_grp As Integer = 1
        Dim rsFacture As DAO.Recordset
        Const STYPEBLOC_VIDE As String = "Type "
        Const CODEBLOC_VIDE As Short = 65

        rsFacture = bdd.OpenRecordset("select * from stockage_STS " & _
            "where SSTS_CODE_STOCK = " & indiceFacture & "  order by ssts_code")

        ' No STS group stored for this invoice: returns False without showing anything.
        If rsFacture.EOF Then
            rsFacture.Close()
            Return False
        End If

        While (rsFacture.EOF = False) And (retour <> 2)
            GrpSV.Buffer = rsFacture.Fields.Item("SSTS_SSVBLOC").Value
            ' SSTS_TYPE "E" is labelled as entry; any other value, including an empty one, is
            ' labelled as exit.
            If (rsFacture.Fields.Item("SSTS_TYPE").Value = "E") Then
                retour = GrpSV.AfficherPourDebug("En ENTREE ", CODEBLOC_VIDE, "Facture " & rsFacture.Fields.Item("SSTS_CODE_STOCK").Value & ", Groupe STS N°" & nSeq_grp, nSeq)
            Else
                retour = GrpSV.AfficherPourDebug("En SORTIE ", CODEBLOC_VIDE, "Facture " & rsFacture.Fields.Item("SSTS_CODE_STOCK").Value & ", Groupe STS N°" & nSeq_grp, nSeq)
            End If
            nSeq_grp = nSeq_grp + 1
            rsFacture.MoveNext()
        End While
        rsFacture.Close()
        Return True
    End Function

    ''' <summary>
    ''' Cancelling only sets SDES_ANNULEE on the stock row; no row is deleted. False means the code
    ''' matched no row.
    ''' </summary>
    Public Function annulerFacture(ByVal indiceFacture As Integer) As Boolean
        Dim rsFacture As DAO.Recordset

        rsFacture = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & indiceFacture)

        If Not rsFacture.EOF Then
            rsFacture.Edit()
            rsFacture.Fields.Item("SDES_ANNULEE").Value = True
            rsFacture.Update()
            rsFacture.Close()
            Return True
        End If

        rsFacture.Close()
        Return False
    End Function      '11-01-12

    Public Function exporterGroupesSTSFacture(ByVal indiceFacture As Integer) As Boolean
        Dim GrpSV As New GroupeSV
        Dim retour As Short
        Dim nSeq As Integer = 1
        Dim rsFacture As DAO.Recordset

        ' The previous export of this invoice is deleted before the query, so no old file remains
        ' even when the method then returns False for lack of groups.
        If Dir(GetTCLogDir() + "TC_STS_" & indiceFacture & ".txt") <> "" Then
            Kill(GetTCLogDir() + "TC_STS_" & indiceFacture & ".txt")
        End If
        rsFacture = bdd.OpenRecordset("select * from stockage_STS " & _
            "where SSTS_CODE_STOCK = " & indiceFacture & "  order by ssts_code")

        If rsFacture.EOF Then
            rsFacture.Close()
            Return False
        End If

        While Not rsFacture.EOF And retour <> 2
            GrpSV.Buffer = rsFacture.Fields.Item("SSTS_SSVBLOC").Value

            If (rsFacture.Fields.Item("SSTS_TYPE").Value = "E") Then
                ' Entry and exit groups go to the same TC_STS_<invoice>.txt file in ssts_code
                ' order, each under a heading that names its direction.
                GrpSV.ExporterPourDebug("Groupe en ENTREE des STS : ", GetTCLogDir() + "TC_STS_" & indiceFacture & ".txt", nSeq)
            Else
                GrpSV.ExporterPourDebug("Groupe en SORTIE des STS : ", GetTCLogDir() + "TC_STS_" & indiceFacture & ".txt", nSeq)
            End If

            rsFacture.MoveNext()
        End While
        rsFacture.Close()
        Return True

    End Function

    Public Sub ExporterBlocsFacture(ByRef inofacture As Integer)
        Transmit.ExporterBlocsFacture(inofacture)
    End Sub

    Public Sub RSPAfficherRejets()
        Transmit.RSPAfficherRejets()
    End Sub

    ''' <summary>
    ''' Uses the shared rsfse recordset; when it is empty nothing is searched or shown.
    ''' </summary>
    Public Sub visualiserARL(ByVal noFse As Integer)
        If Not (rsfse.EOF And rsfse.BOF) Then
            'correction ticket 916 (fse non retrouvée par le visualiseur ARL)
            rsfse.FindFirst("SDES_CODE = " & Format$(noFse, "0"))
            ' NoMatch leaves the viewer closed when the invoice is not in the loaded FSE list.
            If Not rsfse.NoMatch Then Transmit.TransVisuARL(rsfse.Fields("SDES_CODE").Value, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' One row of the error list as shown to the user. Text fields stay Nothing when the column is
    ''' null, and identifiant carries ERSP_IDENT for selectionnerErreur and visualiserDetail_Erreur.
    ''' </summary>
    Public Structure erreursFseStr
        Dim libelleType As String
        Dim dateErreur As String
        Dim libelle As String
        Dim corrigee As Boolean
        Dim dateCorrection As String
        Dim remarques As String
        Dim dateSignature As String
        Dim identifiant As Integer
    End Structure

    ''' <summary>
    ''' Builds a filtered query on ERREURS_RSP in base_envoi and leaves its recordset open in
    ''' rsListeErreur. The returned list has the same row order, which setErreurTraitee relies on
    ''' when it moves by position.
    ''' </summary>
    Public Function charger_liste_erreurs(ByVal seulement_non_traitees As Boolean, ByVal dateDebutErreur As String, ByVal dateFinErreur As String, ByVal noFse As String, ByVal noLot As String, ByVal NoLotInterneUniquement As Boolean) As List(Of erreursFseStr)
        Dim sqlstr As String
        Dim wSql As String

        Dim sChamp As Object
        Dim wStr As Object

        wSql = ""

        sqlstr = "SELECT DISTINCTROW ERREURS_RSP.* From ERREURS_RSP "

        ' Jet stores false as 0, so this keeps only errors not yet marked corrected.
        If (seulement_non_traitees) Then
            sChamp = "AND"
            wStr = "(ERREURS_RSP.ERSP_CORRIGEE=0)"
            wSql = AddWhereClause(wSql, sChamp, wStr)
        End If

        ' With no end date and a start that is not a valid date, the start text is a prefix
        ' pattern: "03/2012" becomes like '03/2012*'.
        If dateFinErreur = "" And (Not IsDate(dateDebutErreur)) Then
            If Len(dateDebutErreur) > 0 Then
                sChamp = "AND"
                wStr = "(ERREURS_RSP.ERSP_DATE_RSP like '" & PrepareForSQL(dateDebutErreur) & "*')"
                wSql = AddWhereClause(wSql, sChamp, wStr)
            End If
        Else
            If (Len(dateDebutErreur) > 0) And IsDate(dateDebutErreur) Then
                sChamp = "AND"
                ' The start bound is the day before, written month first for Jet: 15/03/2012
                ' becomes ERSP_DATE_RSP > #03/14/2012#.
                wStr = "(ERREURS_RSP.ERSP_DATE_RSP > #" & PrepareForSQL(VB6.Format(DateAdd(DateInterval.Day, -1, CDate(dateDebutErreur)), "mm/dd/yyyy")) & "#)"
                wSql = AddWhereClause(wSql, sChamp, wStr)
            End If

            If (Len(dateFinErreur) > 0) And IsDate(dateFinErreur) Then
                sChamp = "AND"
                ' The end bound is the day after: 20/03/2012 becomes ERSP_DATE_RSP < #03/21/2012#,
                ' so errors dated the 20th are kept.
                wStr = "(ERREURS_RSP.ERSP_DATE_RSP < #" & PrepareForSQL(VB6.Format(DateAdd(DateInterval.Day, 1, CDate(dateFinErreur)), "mm/dd/yyyy")) & "#)"
                wSql = AddWhereClause(wSql, sChamp, wStr)
            End If

        End If

        If (Len(noFse) > 0) Then
            sChamp = "AND"
            ' The FSE number is a prefix match: "123" also matches 1234 and 12300.
            wStr = "(ERREURS_RSP.ERSP_NO_FSE like '" & PrepareForSQL(noFse) & "*')"
            wSql = AddWhereClause(wSql, sChamp, wStr)
        End If

        If (Len(noLot) > 0) Then
            ' With NoLotInterneUniquement only ERSP_NO_LOT is compared; otherwise a match on the
            ' transmission lot column ERSP_NO_LOT_TRANS is also accepted.
            If (NoLotInterneUniquement) Then
                sChamp = "AND"
                wStr = "(ERREURS_RSP.ERSP_NO_LOT = '" & PrepareForSQL(noLot) & "')"
                wSql = AddWhereClause(wSql, sChamp, wStr)
            Else
                sChamp = "AND"
                wStr = "(ERREURS_RSP.ERSP_NO_LOT = '" & PrepareForSQL(noLot) & "' or ERREURS_RSP.ERSP_NO_LOT_TRANS = '" & PrepareForSQL(noLot) & "')"
                wSql = AddWhereClause(wSql, sChamp, wStr)
            End If
        End If

        wStr = System.DBNull.Value
        sChamp = System.DBNull.Value
        ' One more AddWhereClause call is made with DBNull arguments, and its result is the text
        ' used as the WHERE clause.
        wSql = AddWhereClause(wSql, wStr, sChamp)


        If (Len(wSql) > 0) Then sqlstr = sqlstr & " WHERE " & wSql

        ' Newest errors come first; errors with the same date are ordered by FSE number.
        sqlstr = sqlstr & " ORDER BY ERREURS_RSP.ERSP_DATE_RSP DESC , ERREURS_RSP.ERSP_NO_FSE "

        rsListeErreur = base_envoi.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)


        Dim retour As List(Of erreursFseStr) = New List(Of erreursFseStr)
        While Not (rsListeErreur.EOF)
            Dim erreurFse As erreursFseStr
            erreurFse = New erreursFseStr()


            ' When lot, transmission lot and FSE number all come back as "?", the row is labelled
            ' by the first three letters of its file name. Otherwise the label is "lot/lotTrans
            ' [fse]", for example "12/345 [678]".
            If (PointInterro(rsListeErreur.Fields("ERSP_NO_LOT")) = "?") And (PointInterro(rsListeErreur.Fields("ERSP_NO_LOT_TRANS")) = "?") And (PointInterro(rsListeErreur.Fields("ERSP_NO_FSE")) = "?") Then
                'cas bizarre où on n'a pas de lot
                Select Case Left(rsListeErreur.Fields("ERSP_NOM_FICHIER").Value, 3)
                    Case "FIC"
                        erreurFse.libelleType = "(Fichier)"
                    Case "MES"
                        erreurFse.libelleType = "(Message)"
                    Case "VIR"
                        erreurFse.libelleType = "(Virus)"
                    Case "ARP"
                        erreurFse.libelleType = "(ARL provisoire)"
                    Case "XXX"
                        erreurFse.libelleType = "(Service?)"
                    ' An unknown file prefix falls back to the same label format as ordinary rows.
                    Case Else
                        erreurFse.libelleType = PointInterro(rsListeErreur.Fields("ERSP_NO_LOT")) & "/" & PointInterro(rsListeErreur.Fields("ERSP_NO_LOT_TRANS")) & " [" & PointInterro(rsListeErreur.Fields("ERSP_NO_FSE")) & "]"
                End Select
            Else
                erreurFse.libelleType = PointInterro(rsListeErreur.Fields("ERSP_NO_LOT")) & "/" & PointInterro(rsListeErreur.Fields("ERSP_NO_LOT_TRANS")) & " [" & PointInterro(rsListeErreur.Fields("ERSP_NO_FSE")) & "]"

            End If

            If (Not IsDBNull(rsListeErreur.Fields("ERSP_DATE_RSP").Value)) Then
                erreurFse.dateErreur = NullDonneVide(rsListeErreur.Fields("ERSP_DATE_RSP"))
            End If

            If (Not IsDBNull(rsListeErreur.Fields("ERSP_LIBELLE").Value)) Then
                erreurFse.libelle = NullDonneVide(rsListeErreur.Fields("ERSP_LIBELLE"))
            End If

            ' The stored value is tested as a Boolean, so any true value in ERSP_CORRIGEE gives
            ' corrigee = True.
            If (rsListeErreur.Fields("ERSP_CORRIGEE").Value) Then
                erreurFse.corrigee = True
            Else
                erreurFse.corrigee = False
            End If

            If (Not IsDBNull(rsListeErreur.Fields("ERSP_DATE_CORR").Value)) Then
                erreurFse.dateCorrection = NullDonneVide(rsListeErreur.Fields("ERSP_DATE_CORR"))
            End If

            If (Not IsDBNull(rsListeErreur.Fields("ERSP_REMARQUES").Value)) Then
                erreurFse.remarques = NullDonneVide(rsListeErreur.Fields("ERSP_REMARQUES"))
            End If

            'ajout factures signées
            If (Not IsDBNull(rsListeErreur.Fields("ERSP_DATE_SIGN").Value)) Then
                erreurFse.dateSignature = NullDonneVide(rsListeErreur.Fields("ERSP_DATE_SIGN"))
            End If

            ' ERSP_IDENT is read without a null test and is the key every later lookup uses.
            erreurFse.identifiant = rsListeErreur.Fields("ERSP_IDENT").Value
            retour.Add(erreurFse)
            rsListeErreur.MoveNext()
        End While
        Return retour
    End Function

    ''' <summary>
    ''' The return value reports only whether the list has rows. On a non-empty list the cursor
    ''' moves to the row with this identifier when FindFirst finds one.
    ''' </summary>
    Public Function selectionnerErreur(ByVal identifiant As Integer) As Boolean
        If (rsListeErreur.EOF = True) And (rsListeErreur.BOF = True) Then
            Return False
        Else
            rsListeErreur.FindFirst("ERSP_IDENT = " & identifiant)
            Return True
        End If
    End Function

    ''' <summary>
    ''' After this the other error methods have no recordset until charger_liste_erreurs runs again.
    ''' </summary>
    Public Sub fermer_liste_erreurs()
        If (rsListeErreur IsNot Nothing) Then
            rsListeErreur.Close()
            rsListeErreur = Nothing
        End If

    End Sub

    Public Sub visualiserDetail_Erreur(ByVal identRSP As Integer)

        ' Any runtime error below, such as a failed lookup or launch, jumps to visuParDefaut.
        On Error GoTo visuParDefaut
        rsListeErreur.FindFirst("ERSP_IDENT = " & identRSP)
        ' With no stored file path the ARL viewer is used; with a path the file itself is opened
        ' in an external viewer.
        If (Len(NullDonneVide(rsListeErreur.Fields("ERSP_CHEMIN_FICHIER"))) = 0) Then
            If (rsListeErreur.Fields("ERSP_NO_FSE").Value < 1000000) Then
                ' c'est une ARL provisoire
                Transmit.TransVisuARL(rsListeErreur.Fields("ERSP_NO_FSE").Value, rsListeErreur.Fields("ERSP_NO_LOT"))
            Else
                Dim rsFse2 As DAO.Recordset
                ' FSE numbers from 1000000 up are looked up in SDES_NO_FACT_TLA to get the stock
                ' code the viewer expects. For example, 1000005 maps to SDES_CODE of the row
                ' holding that value.
                rsFse2 = bdd.OpenRecordset("select * from stockage_DES where SDES_NO_FACT_TLA=" & Trim(Str(rsListeErreur.Fields("ERSP_NO_FSE").Value)), DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If ((rsFse2.EOF = True) And (rsFse2.BOF = True)) Then
                    ' With no matching stock row, the raw number from the error row is passed
                    ' instead.
                    Transmit.TransVisuARL(rsListeErreur.Fields("ERSP_NO_FSE").Value, rsListeErreur.Fields("ERSP_NO_LOT"))
                Else
                    Transmit.TransVisuARL(rsFse2.Fields("SDES_CODE").Value, rsListeErreur.Fields("ERSP_NO_LOT"))
                End If
                rsFse2.Close()
                rsFse2 = Nothing

            End If

        Else
            ' The program path and the file path are each wrapped in Chr(34) quotes so paths with
            ' spaces stay one argument. The window opens maximised with focus.
            Shell(Chr(34) & My.Application.Info.DirectoryPath & "\FISIpad.exe" & Chr(34) & " " & Chr(34) & rsListeErreur.Fields("ERSP_CHEMIN_FICHIER").Value & Chr(34), AppWinStyle.MaximizedFocus)
        End If

        Exit Sub

' The fallback shows the ARL by FSE number alone, passing Nothing for the lot.
visuParDefaut:
        ' on tente d'afficher l'ARL par défaut même s'il n'existe pas. 
        Transmit.TransVisuARL(rsListeErreur.Fields("ERSP_NO_FSE").Value, Nothing)     '12-01-12
    End Sub

    ''' <summary>
    ''' Marks every row loaded by the last charger_liste_erreurs as corrected, with the current date
    ''' and time, not only the row under the cursor.
    ''' </summary>
    Public Sub considererErreursCommeTraitees()

        ' Restarts from the first row wherever the cursor was left.
        rsListeErreur.MoveFirst()

        While (rsListeErreur.EOF = False)
            'Marquer la ligne courante comme traitée
            rsListeErreur.Edit()
            rsListeErreur.Fields("ERSP_CORRIGEE").Value = True
            rsListeErreur.Fields("ERSP_DATE_CORR").Value = Now()
            rsListeErreur.Update()
            rsListeErreur.MoveNext()
        End While

    End Sub

    ''' <summary>
    ''' indexErreur is a zero-based position in the loaded list: Move(0) stays on the first row and
    ''' Move(2) lands on the third, in the order charger_liste_erreurs returned.
    ''' </summary>
    Public Sub setErreurTraitee(ByVal indexErreur As Integer, ByVal traitee As Boolean, ByVal dateCorrection As Date, ByVal remarques As String)
        rsListeErreur.MoveFirst()
        rsListeErreur.Move(indexErreur)

        rsListeErreur.Edit()
        rsListeErreur.Fields("ERSP_CORRIGEE").Value = traitee
        ' Unmarking writes DBNull to the correction date rather than keeping the old one.
        If (traitee) Then
            rsListeErreur.Fields("ERSP_DATE_CORR").Value = dateCorrection
        Else
            rsListeErreur.Fields("ERSP_DATE_CORR").Value = System.DBNull.Value
        End If
        ' The remarks replace the stored text; they are not appended.
        rsListeErreur.Fields("ERSP_REMARQUES").Value = remarques
        rsListeErreur.Update()
    End Sub

    Public Sub verifierBoiteAuxLettresTransmission()
        Transmit.TransVerifBAL()
    End Sub

    Public Function getMessagePraticien(ByRef noPrat As String, ByRef renvoyerdefaut As Boolean) As String
        Return Transmit.TransLireMessagePraticien(noPrat, renvoyerdefaut)
    End Function

    ''' <summary>
    ''' Show opens the form modelessly, so this returns before the user closes the report.
    ''' </summary>
    Public Sub lancerRapportDeReclamation(ByVal noFact As Integer, ByVal partAmo As Boolean, ByVal erreur As RapportDeReclamation.typeErreurPourReclamation)
        Dim rapport As RapportDeReclamation = New RapportDeReclamation()
        rapport.noFse = noFact
        rapport.partAmo = partAmo
        rapport.erreur = erreur
        rapport.Show()
    End Sub

    Public Function TransRecupererIdentFacturation() As String
        Return Transmit.TransRecupererIdentFacturation()
    End Function

    Public Sub TransTraiterTousFichiersConvention_BALconv()
        Transmit.TransTraiterTousFichiersConvention_BALconv()
    End Sub

    ''' <summary>
    ''' Builds the convention folder as base BAL folder + practitioner BAL root + convention
    ''' subfolder, each forced to end with "\". With parts "B", "R" and "Conv\" the result is
    ''' "B\R\Conv\".
    ''' </summary>
    Public Function getDossierConvention(ByVal noCps As String) As String
        Dim kfi As String
        Const LongTab As Integer = 255
        Dim laBalpath As String

        Dim racineConv As String
        Dim repBal As New String(" "c, LongTab)
        Dim wLenRacineBal As Integer

        Dim wKkey4 As String
        Dim wKkey3 As String
        Dim wKkey5 As String

        kfi = New String(" "c, LongTab)


        wKkey4 = "RSS"
        wKkey3 = "balconvpath"

        wKkey5 = "Conv\"    'L'intérieur des racines ? bal recoit les conv par convdestpath
        ' GetPrivateProfileString returns the number of characters written. Left cuts the
        ' space-padded buffer to that length, and "Conv\" is used when the key is missing.
        wLenRacineBal = GetPrivateProfileString(wKkey4, wKkey3, wKkey5, kfi, LongTab, tcecini)
        racineConv = Trim(Left(kfi, wLenRacineBal))

        ' The trailing "\" lets the three parts be joined by plain concatenation.
        If (Microsoft.VisualBasic.Right(racineConv, 1) <> "\") Then
            racineConv = racineConv + "\"
        End If

        wKkey4 = "general"
        wKkey3 = "balpath"

        wKkey5 = "C:\TransCAM\BAL\"
        ' Same read-and-cut pattern for the general balpath key, reusing the repBal buffer.
        wLenRacineBal = GetPrivateProfileString(wKkey4, wKkey3, wKkey5, repBal, LongTab, tcecini)
        repBal = Trim(Left(repBal, wLenRacineBal))

        If (Microsoft.VisualBasic.Right(repBal, 1) <> "\") Then
            repBal = repBal + "\"
        End If
        Dim nbbal As Integer = 1 '(TC-2068) la balpath ? récupérer est toujours celle du 2AP
        laBalpath = TransGetRacineBAL(noCps, nbbal)

        If (Microsoft.VisualBasic.Right(laBalpath, 1) <> "\") Then
            laBalpath = laBalpath + "\"
        End If

        'gérer les pbs de conventions dans d'autres bals si besoin, rajouter un paramètre ?

        Return repBal & laBalpath & racineConv

    End Function

    Public Function getBoiteAuxLettreTransmission() As Object

        ' Passes the practitioner held in the shared identtableprat to Transmit.
        Return Transmit.GetBALSesamVitale(identtableprat)

    End Function

    'renvoie le numéro d'erreur ou 0 si ok
    Public Function setBaseEnvoi(ByVal cheminBase As String) As Integer
        ' Returns 0 on success or the VB error number; the INI is written only after the database
        ' has been opened and tested.
        Dim txt As String
        Dim res As Integer
        Dim dbTest As DAO.Database = Nothing
        Dim rsTest As DAO.Recordset

        On Error GoTo erreur_setBaseEnvoi

        ' Opening the file and selecting env_code from envoi_lot shows it is a database with the
        ' expected send table before its path is stored.
        dbTest = UpgradeSupport.DAODBEngine_definst.OpenDatabase(cheminBase)
        rsTest = dbTest.OpenRecordset("select env_code from envoi_lot")
        rsTest.Close()
        dbTest.Close()
        dbTest = Nothing

        'ok
        txt = Trim(cheminBase)
        ' The return value of WritePrivateProfileString is kept in res but not checked.
        res = WritePrivateProfileString("general", "baseenvoi", txt, tcecini)

        Return 0

' Any failure, including an open or query failure, lands here. The error number is returned and
' the stored path is not written.
erreur_setBaseEnvoi:
        res = Err.Number
        If dbTest IsNot Nothing Then dbTest.Close()
        Return res

    End Function

    ''' <summary>
    ''' Loads the send settings from tcecini into module-wide variables that getParamsEnvoi copies
    ''' out.
    ''' </summary>
    Public Sub majParamsEnvoi()
        Dim fWitheur As VB6.FixedLengthString
        Dim res As Integer

        'Charger les paramètres concernant les RSS
        RSStest = GetPrivateProfileint("RSS", "test", 0, tcecini)

        fWitheur = New VB6.FixedLengthString(255)
        fWitheur.Value = Space(255)
        ' The 255-space buffer is cut to the returned length; "999" is used when the centretest
        ' key is absent.
        res = GetPrivateProfileString("RSS", "centretest", "999", fWitheur.Value, 255, tcecini)
        RSScentretest = Left(fWitheur.Value, res)

        iDelaiRetransSiPasARL = GetPrivateProfileint("ParamEnv", "delairetranssipasarl", 2, tcecini)

        ' A value outside 2 to 10 falls back to 2 instead of the nearest bound: 0 gives 2 and 15
        ' also gives 2.
        If (iDelaiRetransSiPasARL < 2) Or (iDelaiRetransSiPasARL > 10) Then
            iDelaiRetransSiPasARL = 2
        End If

    End Sub

    ''' <summary>
    ''' Snapshot of the three send settings returned by getParamsEnvoi. Its fields are value copies,
    ''' so changing them does not change the module variables.
    ''' </summary>
    Public Class paramsEnvoiStr
        Public RSStest As Integer
        Public RSScentretest As String
        Public iDelaiRetransSiPasARL As Short
    End Class


    ''' <summary>
    ''' Returns the values as last loaded, so majParamsEnvoi has to run first for them to reflect
    ''' the INI.
    ''' </summary>
    Public Function getParamsEnvoi() As paramsEnvoiStr
        Dim retour As paramsEnvoiStr
        retour = New paramsEnvoiStr
        retour.RSStest = RSStest
        retour.RSScentretest = RSScentretest
        retour.iDelaiRetransSiPasARL = iDelaiRetransSiPasARL
        Return retour
    End Function

    ''' <summary>
    ''' Reads a certificate file and, when it parses, puts it in the certificate store. On invalid
    ''' data a message is shown and Nothing is returned.
    ''' </summary>
    Public Function chargerCertificat(ByVal path As String) As System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim certif As System.Security.Cryptography.X509Certificates.X509Certificate2 = Nothing
        ' File.Open is outside the Try, so a missing or locked file raises to the caller instead
        ' of showing the message.
        Dim fileCert As System.IO.FileStream = System.IO.File.Open(path, System.IO.FileMode.Open)

        Dim bytesFile() As Byte = StreamUtil.getBytesFromStream(fileCert)
        '1) verifier la validité du fichier 
        Try
            ' The X509Certificate2 constructor raises on bytes that are not a certificate; the
            ' Catch turns that into the message and leaves certif as Nothing.
            certif = New System.Security.Cryptography.X509Certificates.X509Certificate2(bytesFile)
            If (certif IsNot Nothing) Then
                '2) importer si possible dans le magasin de certificats 
                CertificateUtil.PutCertificateToStore(certif)
            Else
                System.Windows.Forms.MessageBox.Show("Certificat Invalide!")
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Certificat Invalide!")
        End Try
        ' Reached after both success and a caught failure, so the file is closed in both cases.
        fileCert.Close()
        Return certif
    End Function

    ''' <summary>
    ''' Returns the text content of every received file whose name starts with ART, oldest reception
    ''' first.
    ''' </summary>
    Public Function getMessagesOct() As List(Of String)
        Dim retour As List(Of String) = New List(Of String)
        ' In Jet SQL * is the like wildcard, so 'ART*' matches any file name beginning with ART.
        Dim sqlstr = "SELECT * From RECEPTION_ARL Where RECEPTION_ARL.REC_NOM_FICHIER like 'ART*' ORDER BY REC_DATE_RECEPT"
        Dim rs = base_envoi.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        Dim content As String
        Dim contenu As Byte()
        While Not rs.EOF
            contenu = StreamUtil.getBytesFromStream(System.IO.File.Open(videsinull(rs.Fields("REC_CHEMIN_FICHIER")), System.IO.FileMode.Open))
            ' Encoding.Default decodes with the system ANSI code page, not UTF-8.
            content = System.Text.Encoding.Default.GetString(contenu)
            retour.Add(content)
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        Return retour
    End Function

    Public Function filtreRechercheConvention2016(ByVal params As parametresAvancesRecherche) As List(Of Integer)
        Return mGestionFse.filtreAvanceToutPourriPourLaRechercheDeLaConvention2016(params)
    End Function

    Public Sub genererDREannulation(ByVal noFse As Integer)
        mGestionFse.EV79DRE_Annul(noFse)
    End Sub

    ''' <summary>
    ''' Passes the FSE number and sheet index to reimpressionfse_new through module globals, then
    ''' prints with the caller's printer settings.
    ''' </summary>
    Public Function imprimerFse(ByVal noFse As Integer, ByVal settings As System.Drawing.Printing.PrinterSettings, ByVal indexImpression As Integer, ByVal pas_de_lecture_vitale As Boolean) As Boolean
        Dim impFse As System.Drawing.Printing.PrintDocument

        If (pas_de_lecture_vitale) Then
            ' oklirevitale is zeroed only when asked; otherwise its current value is left for the
            ' print handler.
            oklirevitale = 0
        End If

        impnofse = noFse

        impFse = New System.Drawing.Printing.PrintDocument()
        ' Printing happens only when choix_imprimante returns -1. Otherwise the result is False,
        ' though impnofse has already been set.
        If (interface_librairie.choix_imprimante() = -1) Then
            ' A negative index keeps the sheet index left by the previous print.
            If indexImpression >= 0 Then
                impnfimp_i = indexImpression
            End If
            impFse.PrinterSettings = settings
            AddHandler impFse.PrintPage, AddressOf reimpressionfse_new
            ' Print raises PrintPage synchronously, so the handler has read the globals before
            ' this returns True.
            impFse.Print()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Resets the cursor so the dialog is usable, then restores the wait cursor. Cancel or any
    ''' error returns Nothing, which callers take as "do not print".
    ''' </summary>
    Public Function choix_imprimanteLoc() As System.Drawing.Printing.PrinterSettings
        On Error GoTo erreur_choix
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim d = New System.Windows.Forms.PrintDialog()
        Dim retour = d.ShowDialog()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If retour = System.Windows.Forms.DialogResult.Cancel Then
            Return Nothing
        Else
            Return d.PrinterSettings
        End If

erreur_choix:
        Return Nothing
    End Function

    Public Sub impressionNouvelleFeuilleLib()
        Dim imprimante As System.Drawing.Printing.PrinterSettings = Nothing
        Dim impressionNouvelleFeuille As System.Drawing.Printing.PrintDocument
        ' With xmlimprimauto=1 no dialog is shown and the PrintDocument keeps its default printer.
        If GetPrivateProfileint("options", "xmlimprimauto", 0, tcecini) <> 1 Then
            imprimante = choix_imprimanteLoc()
            If imprimante Is Nothing Then
                Exit Sub
            End If
        End If
        ' The current beneficiary's names go into impfds for imp_nou_feuille to print.
        impfds.nomimpfds = VITALE.benef(benec).Fields(VITALE_NOM_PATRO)    '18-01-12
        impfds.prenomimpfds = VITALE.benef(benec).Fields(VITALE_PRENOM)

        impnfimp_i = 0    '09-11-11    (fseorg = impnfimp_i)
        impressionNouvelleFeuille = New System.Drawing.Printing.PrintDocument
        If (imprimante IsNot Nothing) Then
            impressionNouvelleFeuille.PrinterSettings = imprimante
        End If
        AddHandler impressionNouvelleFeuille.PrintPage, AddressOf imp_nou_feuille
        impressionNouvelleFeuille.Print()
        ' Disposing right after Print is possible because printing has already finished
        ' synchronously.
        impressionNouvelleFeuille.Dispose()

    End Sub

    ''' <summary>
    ''' Values within 0.01 of zero print as blank; others use the given format. With "######0.00",
    ''' 0.004 and -0.005 give "" while 12.5 gives "12.50".
    ''' </summary>
    Private Function formatvidesizero(ByVal entree As Object, ByVal formats As Object) As String
        'utiliser pour vérifier qu'un truc vaut bien zero || vide
        If Math.Abs(entree) < 0.01 Then
            Return ""
        Else
            Return VB6.Format(entree, formats)
        End If
    End Function

    ''' <summary>
    ''' Turns a "regime/caisse" code into a readable payer name. "01/751" splits at position 3;
    ''' Val("01/") is 1, so the label found for ("01","751") gets the prefix for code 1.
    ''' </summary>
    Public Function getNomLisibleOrganisme(ByVal wregim As String) As Object
        Dim wst As Integer = InStr(1, wregim, "/")
        Dim Regime As String
        If wst <> 0 Then
            'vignette 448
            If Val(Left$(wregim, wst)) = 0 Then
                Return wregim
            Else
                Regime = getLibelleOrganismeDestinataire(Trim(Left$(wregim, wst - 1)), Trim(Right$(wregim, Len(wregim) - wst)))
                ' An empty label from getLibelleOrganismeDestinataire falls through to return the
                ' input unchanged.
                If Regime.Length > 0 Then
                    ' Regime codes 1, 2, 4 and 90 each add their own prefix; any other code
                    ' returns the bare label.
                    Select Case Val(Left$(wregim, wst))
                        Case 1
                            Return "CPAM " & Regime
                        Case 2
                            Return "MSA " & Regime
                        Case 4
                            Return "SNCF " & Regime
                        Case 90
                            Return "CAVIMAC " & Regime
                        Case Else
                            Return Regime

                    End Select
                End If
            End If

        End If

        Return wregim
    End Function


    ''' <summary>
    ''' Reading a field at EOF raises, so 0 is returned there instead. Since the compared identrsp
    ''' is nonzero, that ends the skip loop in selectionRetourDetailRSP.
    ''' </summary>
    Private Function zerosinulloufin(ByVal v As Object, ByVal rs As DAO.Recordset) As Integer
        zerosinulloufin = 0
        If Not rs.EOF Then
            zerosinulloufin = zerosinull(v)
        End If
    End Function

    ''' <summary>
    ''' Expands the RSP groups of rsretour, as left by selectionRetourRetRSP, into header entries
    ''' (memeRsp False) and detail entries (memeRsp True). When optionselection is set, tabsel(k)
    ''' ticks the (k+1)-th identrsp group in rsretour order and only the first maxSel groups are
    ''' considered.
    ''' </summary>
    Public Function selectionRetourDetailRSP(ByRef optionselection As Boolean, ByRef tropDEnregistrements As Boolean, ByRef tabsel() As Boolean, ByVal maxSel As Integer) As List(Of infosRetourReglement)

        Dim retour As List(Of infosRetourReglement) = New List(Of infosRetourReglement)
        Dim identDecourant As Integer = -1

        Dim fsecreation As Integer
        Dim devisecourant As String
        Dim archivage As String
        Dim nomFichierRsp As String
        Dim payeurcourant As String
        Dim montantTotalAct As Double
        Dim montantTotalComp As Double
        Dim montantTotalFse As Double
        Dim totalRegleFseCourant As Double
        Dim totalfseregle As Double
        Dim differenceFse As Double
        Dim DernDate As Date

        Dim i As Integer
        Dim ident2 As Integer
        Dim rsPaiement As DAO.Recordset
        Dim rsRspLot As DAO.Recordset
        Dim premierRetour As Boolean

        Dim identRSP As Integer

        Dim dateFSE As Date     '25-11-11

        ' Marks that the next header is the first one; it is placed at index 0 of the list.
        premierRetour = True

        ' No rows in rsretour gives an empty list.
        If ((rsretour.BOF = True) And (rsretour.EOF = True)) Then
            Return retour
        Else
            rsretour.MoveFirst()
            ident2 = zerosinull(rsretour.Fields("identrsp"))
            i = 1
            ' When selecting, each unticked group is skipped by moving past all its consecutive
            ' rows with the same identrsp; reaching EOF during a skip returns what has been built.
            If (optionselection) Then
                'Ce ne doit pas être parce que OK il n'y a pas de lot que l'on ne va pas récupérer les retours.!!!
                Do While Not tabsel(i - 1) And i <= maxSel
                    i = i + 1
                    Do
                        rsretour.MoveNext()
                        If rsretour.EOF Then
                            Return retour
                        End If
                    Loop While ident2 = zerosinull(rsretour.Fields("identrsp"))
                    ident2 = zerosinull(rsretour.Fields("identrsp"))
                Loop
                ' Past maxSel without finding a ticked group, nothing is returned.
                If i > maxSel Then
                    ' si nombre d'éléments sélectionnés dépasse ce qui est affiché    07-03-13
                    Return retour
                End If
            End If
            ' Captures the first group's id, label, payer and file details, later used for its
            ' header.
            identRSP = zerosinull(rsretour.Fields("identrsp"))
            devisecourant = videsinull(rsretour.Fields("libellevir1"))
            If (devisecourant.Length = 0) Then
                devisecourant = videsinull(rsretour.Fields("archivage"))
            End If
            archivage = videsinull(rsretour.Fields("libellevir2"))

            ' The payer is the payeur column when set, otherwise "regime/caisse", which
            ' getNomLisibleOrganisme turns into a name.
            If videsinull(rsretour.Fields("payeur")) <> "" Then
                payeurcourant = videsinull(rsretour.Fields("payeur"))
            Else
                payeurcourant = videsinull(rsretour.Fields("regimeemetteur")) & "/" & _
                    videsinull(rsretour.Fields("caisseemetteur"))
            End If
            'la suite modifiée pour récupérer le no de l'ARL si il est différent de l'identRSP  Le No du fichier Rejeté est meilleur que le No identifiant (Monnaie)
            If (IsDBNull(rsretour.Fields("identrsp").Value) = False) Then
                ' The reception_arl row with the same code supplies the file name and reception
                ' date. With no such row these become "" and the OLE zero date.
                sqlstr = "select * from reception_arl where rec_code=" & Trim(Str(identRSP))
                rsRspLot = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If ((rsRspLot.EOF = True) And (rsRspLot.BOF = True)) Then
                    nomFichierRsp = ""    '06-01-12
                    dateFSE = System.DateTime.FromOADate(0)

                Else
                    nomFichierRsp = videsinull(rsRspLot.Fields("rec_nom_fichier"))
                    dateFSE = rsRspLot.Fields("rec_date_recept").Value
                End If
                rsRspLot.Close()
            Else
                nomFichierRsp = ""    '06-01-12
                dateFSE = System.DateTime.FromOADate(0)
            End If
            ' Beyond 25000 entries, scanning stops and tropDEnregistrements tells the caller the
            ' list is cut short.
            tropDEnregistrements = False
            Do While Not (rsretour.EOF)
                If ((retour.Count < 25000)) Then
                    ' A row whose identrsp reads as 0 ends the scan.
                    If (zerosinull(rsretour.Fields.Item("identrsp")) <> 0) Then
                        ' A row of the current group becomes a detail entry.
                        If zerosinull(rsretour.Fields.Item("identrsp")) = identRSP Then
                            Dim rspRetour As infosRetourReglement
                            rspRetour = New infosRetourReglement()

                            '************** Facture retournée par l'AMO et la/les mutuelles ***************
                            rspRetour.identRsp = 0     ' le numéro d'id: Bug dans le cas d'un RSP dont l'identifiant est nul
                            rspRetour.memeRsp = True
                            rspRetour.identFse = rsretour.Fields("fsecreation").Value
                            rspRetour.dateDesSoins = videsinull(rsretour.Fields.Item("datedessoins"))
                            rspRetour.organisme = Trim(videsinull(rsretour.Fields.Item("nompatient"))) & " " & Trim(videsinull(rsretour.Fields.Item("prenompatient")))

                            rspRetour.totalAttendu = rsretour.Fields("depense").Value '/!\Attendu sur cette ligne?  
                            rspRetour.regleSansRefFse = False
                            ' totalDepense adds all four paid amounts of the row: act 30, comp 10,
                            ' sup 0 and alsace 5 give 45.
                            rspRetour.totalDepense = (rsretour.Fields("montantact").Value + zerorsinull(rsretour.Fields.Item("mtcomp")) + zerorsinull(rsretour.Fields.Item("montantsup")) + zerorsinull(rsretour.Fields.Item("mtalsace")))

                            ' Near-zero rates and amounts are shown blank through
                            ' formatvidesizero.
                            rspRetour.tauxAlsace = formatvidesizero(rsretour.Fields("tcalsace").Value, "######0.00")
                            rspRetour.libelle1 = formatvidesizero(rsretour.Fields("mtalsace").Value, "######0.00")
                            rspRetour.libelle2 = formatvidesizero(rsretour.Fields("mtcomp").Value, "######0.00")


                            ' Running group totals of paid amounts, used by the header fields.
                            montantTotalAct = montantTotalAct + zerorsinull(rsretour.Fields.Item("montantact")) + zerorsinull(rsretour.Fields.Item("montantsup")) + zerorsinull(rsretour.Fields.Item("mtalsace"))
                            montantTotalComp = montantTotalComp + zerorsinull(rsretour.Fields.Item("mtcomp"))


                            DernDate = rsretour.Fields("dernieredate").Value
                            ' With no FSE reference, the expected amount is the row's depense and
                            ' the difference is depense minus paid: 50 expected and 45 paid give
                            ' 5.
                            If ((rsretour.Fields("fsecreation").Value = 0)) Then ' on considère ici qu'il n'y a pas de réponse de la mutuelle
                                totalfseregle = totalfseregle + zerorsinull(rsretour.Fields.Item("depense"))
                                totalRegleFseCourant = totalRegleFseCourant + zerorsinull(rsretour.Fields.Item("depense"))
                                montantTotalFse = montantTotalFse + zerorsinull(rsretour.Fields("montantact")) + zerorsinull(rsretour.Fields("montantsup")) + zerorsinull(rsretour.Fields("mtalsace")) + zerorsinull(rsretour.Fields.Item("mtcomp"))
                                rspRetour.totalAttendu = totalRegleFseCourant
                                rspRetour.regleSansRefFse = True
                                rspRetour.difference = totalRegleFseCourant - (zerorsinull(rsretour.Fields("montantact")) + zerorsinull(rsretour.Fields("montantsup")) + zerorsinull(rsretour.Fields("mtalsace")) + zerorsinull(rsretour.Fields.Item("mtcomp")))
                                totalRegleFseCourant = 0
                                differenceFse = 0
                            Else
                                ' A second row for the same FSE lowers the remaining difference.
                                ' With 100 expected, a first row paying 60 leaves 40, and a second
                                ' row paying 30 leaves 10.
                                If (fsecreation = rsretour.Fields("fsecreation").Value) Then ' il existe deux retour(des mutuelles) qui retourne deux montant pour le meme patient
                                    differenceFse = differenceFse - (zerorsinull(rsretour.Fields("montantact")) + zerorsinull(rsretour.Fields("montantsup")) + zerorsinull(rsretour.Fields("mtalsace")) + zerorsinull(rsretour.Fields("mtcomp")))
                                    rspRetour.difference = differenceFse
                                Else ' si c'est la réponse d'une mutuelle différente
                                    fsecreation = rsretour.Fields("fsecreation").Value
                                    ' For a new FSE, the expected amount is the sum of montantdu
                                    ' of its paiements rows that have a non-empty tiers payant
                                    ' type.
                                    sqlstr = "select * from paiements where typetierspayant is not null and typetierspayant <>''" & _
                                             " and nofse=" & VB6.Format(rsretour.Fields("fsecreation").Value, "#####0")
                                    rsPaiement = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                                    While Not rsPaiement.EOF
                                        totalRegleFseCourant = totalRegleFseCourant + rsPaiement.Fields.Item("montantdu").Value
                                        totalfseregle = totalfseregle + rsPaiement.Fields.Item("montantdu").Value
                                        rsPaiement.MoveNext()
                                    End While
                                    rsPaiement.Close()
                                    rspRetour.totalAttendu = totalRegleFseCourant
                                    differenceFse = totalRegleFseCourant - (zerorsinull(rsretour.Fields("montantact")) + zerorsinull(rsretour.Fields("montantsup")) + zerorsinull(rsretour.Fields("mtalsace")) + zerorsinull(rsretour.Fields.Item("mtcomp")))
                                    rspRetour.difference = differenceFse
                                    totalRegleFseCourant = 0
                                End If
                            End If


                            retour.Add(rspRetour)

                            ' Only detail rows advance the cursor. A row starting a new group is
                            ' processed again on the next pass as that group's first detail.
                            rsretour.MoveNext()
                        Else ' si il existe plusieurs RSP qui correspond à cette fse.
                            ' et on change donc d'identrsp c-a-d qu'il y a un bordereau de télétransmission différent
                            i = i + 1
                            ' i counts groups. When selecting, unticked groups are skipped as at
                            ' the start, and the loop ends once i passes maxSel.
                            ident2 = zerosinull(rsretour.Fields("identrsp"))
                            If optionselection Then
                                If i > maxSel Then
                                    Exit Do
                                End If
                                Do While Not tabsel(i - 1) And i < maxSel
                                    'recherche de la première ligne non cochée
                                    i = i + 1
                                    ' Skips every row of the unticked group; zerosinulloufin is
                                    ' used because MoveNext can reach EOF here.
                                    Do
                                        rsretour.MoveNext()
                                    Loop While ident2 = zerosinulloufin(rsretour.Fields("identrsp"), rsretour)
                                    If Not rsretour.EOF Then
                                        ident2 = zerosinull(rsretour.Fields("identrsp"))
                                    End If
                                Loop
                                ' The scan also stops when the skipping ended on an unticked group
                                ' at the maxSel limit.
                                If ((i > maxSel) Or (Not tabsel(i - 1))) Then
                                    Exit Do
                                End If
                            End If
                            identRSP = zerosinull(rsretour.Fields("identrsp"))

                            Dim enteteRsp As infosRetourReglement
                            enteteRsp = New infosRetourReglement()
                            enteteRsp.identRsp = identRSP
                            enteteRsp.memeRsp = False
                            enteteRsp.dateReceptionRsp = DernDate
                            enteteRsp.dateEmissionRsp = dateFSE
                            enteteRsp.numRsp = nomFichierRsp
                            enteteRsp.totalAttendu = montantTotalAct + montantTotalComp
                            enteteRsp.regleSansRefFse = False
                            enteteRsp.totalDepense = totalfseregle
                            enteteRsp.difference = totalfseregle - (montantTotalAct + montantTotalComp)
                            enteteRsp.organisme = getNomLisibleOrganisme(payeurcourant)
                            enteteRsp.libelle1 = devisecourant
                            enteteRsp.libelle2 = archivage
                            If videsinull(rsretour.Fields("payeur")) <> "" Then
                                payeurcourant = videsinull(rsretour.Fields("payeur"))
                            Else
                                payeurcourant = videsinull(rsretour.Fields("regimeemetteur")) & "/" & _
                                    videsinull(rsretour.Fields("caisseemetteur"))
                            End If
                            devisecourant = videsinull(rsretour.Fields("libellevir1"))
                            If (devisecourant.Length = 0) Then
                                devisecourant = videsinull(rsretour.Fields("archivage"))
                            End If
                            archivage = videsinull(rsretour.Fields("libellevir2"))
                            If (IsDBNull(rsretour.Fields("identrsp").Value) = False) Then
                                sqlstr = "select * from reception_arl where rec_code=" & Trim(Str(identRSP))
                                rsRspLot = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                                If ((rsRspLot.EOF = True) And (rsRspLot.BOF = True)) Then
                                    nomFichierRsp = ""    '06-01-12
                                    dateFSE = System.DateTime.FromOADate(0)
                                Else
                                    nomFichierRsp = videsinull(rsRspLot.Fields("rec_nom_fichier"))
                                    dateFSE = rsRspLot.Fields("rec_date_recept").Value

                                End If
                                rsRspLot.Close()
                                rsRspLot = Nothing
                            Else
                                nomFichierRsp = ""    '06-01-12
                                dateFSE = System.DateTime.FromOADate(0)
                            End If

                            ' Totals restart at zero so the new group accumulates only its own
                            ' rows.
                            montantTotalAct = 0
                            montantTotalComp = 0
                            totalfseregle = 0
                            montantTotalFse = 0
                        End If
                    Else
                        'identrsp = 0
                        Exit Do
                    End If

                    ' A header is emitted once, when an identrsp first becomes current. Its totals
                    ' are the group totals accumulated when it is built, and the payer, labels and
                    ' file details are those last captured.
                    If identRSP <> identDecourant Then
                        Dim enteteRsp As infosRetourReglement
                        enteteRsp = New infosRetourReglement()
                        enteteRsp.identRsp = identRSP
                        enteteRsp.memeRsp = False
                        enteteRsp.dateReceptionRsp = DernDate
                        enteteRsp.dateEmissionRsp = dateFSE
                        enteteRsp.numRsp = nomFichierRsp
                        enteteRsp.totalAttendu = montantTotalAct + montantTotalComp
                        enteteRsp.regleSansRefFse = False
                        enteteRsp.totalDepense = totalfseregle
                        enteteRsp.difference = totalfseregle - (montantTotalAct + montantTotalComp)
                        enteteRsp.organisme = getNomLisibleOrganisme(payeurcourant)
                        enteteRsp.libelle1 = devisecourant
                        enteteRsp.libelle2 = archivage
                        ' The first header is inserted at index 0, above the detail row already
                        ' added. Later headers are appended before their group's rows, because the
                        ' row that changed the group has not been added yet.
                        If premierRetour Then
                            ' comme on fait un insert à la fin, alors les résultats sont inversés
                            retour.Insert(0, enteteRsp)
                            premierRetour = False
                        Else
                            ' comme ce n'est pas le premier, donc l'insert est fait à la suite
                            retour.Add(enteteRsp)

                        End If
                        identDecourant = identRSP
                    End If

                Else
                    tropDEnregistrements = True
                    Exit Do
                End If
            Loop
        End If


        Return retour

    End Function

    ''' <summary>
    ''' Builds one summary entry per identrsp from returns received between dateDebut and dateFin,
    ''' and leaves the query open in rsretour for the detail and validation methods.
    ''' </summary>
    Public Function selectionRetourRetRSP(ByVal tousPs As Boolean, ByVal avecRetoursDejaTraites As Boolean, ByVal dateDebut As String, ByVal dateFin As String, ByRef tropDEnregistrements As Boolean) As List(Of infosRetourReglement)
        ' The previous rsretour is closed before it is replaced.
        If (Not (rsretour Is Nothing)) Then
            rsretour.Close()
            rsretour = Nothing
        End If
        Dim identRspCourant As Integer
        Dim montantTotalAct As Double
        Dim montantTotalComp As Double
        Dim montantTotalDepense As Double
        Dim dernieredate As Date
        Dim fsecreationcourante As Integer

        ' Jet reads date literals between # signs month first, hence the mm/dd/yyyy format. The
        ' end bound is the day after dateFin with <, so returns received on dateFin are kept:
        ' 31/01/2012 gives rec_date_recept < #02/01/2012#.
        If (tousPs = True) Then
            'pas de sélection par patient
            sqlstr = "select * from retourpaiements inner join reception_arl on retourpaiements.identrsp =reception_arl.rec_code" & _
                        " where rec_date_recept>=#" & VB6.Format(dateDebut, "mm/dd/yyyy") & "# and rec_date_recept<#" & VB6.Format(DateAdd(DateInterval.Day, 1, CDate(dateFin)), "mm/dd/yyyy") & "#"
        Else
            ' Limits rows to the practitioner held in the current situcps entry: fields 8 and 9
            ' are joined and passed through the fifteen-zero format mask before comparison with
            ' destinataire.
            sqlstr = "select * from retourpaiements inner join reception_arl on retourpaiements.identrsp =reception_arl.rec_code" & _
                        " where rec_date_recept>=#" & VB6.Format(dateDebut, "mm/dd/yyyy") & "# and rec_date_recept<#" & VB6.Format(DateAdd(DateInterval.Day, 1, CDate(dateFin)), "mm/dd/yyyy") & "# and destinataire='" & _
            VB6.Format(situcps(situec).Fields(8) & situcps(situec).Fields(9), "000000000000000") & "'"
        End If
        ' In Jet SQL a null retourtraite does not satisfy <> 'T', so rows with a null retourtraite
        ' are kept by an explicit null test.
        If (avecRetoursDejaTraites = False) Then
            sqlstr = sqlstr & " and (retourtraite is null or retourtraite<>'T')"
        End If
        ' note: le numero d'identrsp n'est pas unique. Ceci explique pour quoi il apparait plusieurs fois sur des dates différentes.
        sqlstr = sqlstr & " order by destinataire, identrsp desc, fsecreation desc, datecreation desc, nompatient, prenompatient, datedessoins"

        ' Rows come sorted by destinataire then identrsp descending, so each group's rows are
        ' consecutive. selectionRetourDetailRSP walks the same order.
        rsretour = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        Dim traiteCourant As String = ""
        Dim regimeEmetteur As String
        Dim devisecourant, archivage As String
        Dim nomFichierRsp As String
        Dim montantTotalFse As Double

        Dim montantTotalActCumul As Double

        Dim retour As List(Of infosRetourReglement) = New List(Of infosRetourReglement)



        If (rsretour.BOF = True) And (rsretour.EOF = True) Then
            Return retour
        Else
            Dim dateFSE As Date

            Dim rsFacture As DAO.Recordset
            Dim rsRspLot As DAO.Recordset
            Dim rsrspvariables As DAO.Recordset

            'premier enregistrement pour lire le bordereau
            identRspCourant = zerosinull(rsretour.Fields("identrsp"))    '03-12-12

            ' The group label is libellevir1, or archivage when libellevir1 is empty.
            devisecourant = videsinull(rsretour.Fields("libellevir1"))
            If (devisecourant.Length = 0) Then
                devisecourant = videsinull(rsretour.Fields("archivage"))
            End If
            archivage = videsinull(rsretour.Fields("libellevir2"))    '05-12-12

            If videsinull(rsretour.Fields("payeur")) <> "" Then
                regimeEmetteur = videsinull(rsretour.Fields("payeur"))
            Else
                regimeEmetteur = videsinull(rsretour.Fields("regimeemetteur")) & "/" & _
                    videsinull(rsretour.Fields("caisseemetteur"))
            End If

            If (IsDBNull(rsretour.Fields("identrsp").Value) = False) Then
                sqlstr = "select * from reception_arl where rec_code=" & Trim(Str(identRspCourant))
                rsRspLot = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If ((rsRspLot.EOF = True) And (rsRspLot.BOF = True)) Then
                    nomFichierRsp = ""
                    dateFSE = System.DateTime.FromOADate(0)
                Else
                    nomFichierRsp = videsinull(rsRspLot.Fields("rec_nom_fichier"))
                    dateFSE = rsRspLot.Fields("rec_date_recept").Value

                End If
            Else
                nomFichierRsp = ""
                dateFSE = System.DateTime.FromOADate(0)
            End If

            ' Cleared here and set only if the 25000 cap stops the loop.
            tropDEnregistrements = False
            While Not rsretour.EOF
                ' Caps the scan at 25000 entries across all RSPs.
                If (retour.Count() < 25000) Then

                    If (zerosinull(rsretour.Fields("identrsp")) <> 0) Then
                        If (zerosinull(rsretour.Fields("identrsp")) = identRspCourant) Then
                            ' The group is marked "T" as soon as any of its rows is treated.
                            If (traiteCourant = "") AndAlso (videsinull(rsretour.Fields("retourtraite")) = "T") Then
                                traiteCourant = "T"
                            End If
                            montantTotalAct = montantTotalAct + zerorsinull(rsretour.Fields.Item("montantact")) + zerorsinull(rsretour.Fields.Item("montantsup")) + zerorsinull(rsretour.Fields.Item("mtalsace"))
                            montantTotalComp = montantTotalComp + zerorsinull(rsretour.Fields.Item("mtcomp"))
                            dernieredate = rsretour.Fields.Item("dernieredate").Value    '09-02-12
                            ' For rows with no FSE, depense adds to the expected total and the
                            ' paid amounts go into montantTotalDepense.
                            If (rsretour.Fields.Item("fsecreation").Value = 0) Then
                                montantTotalFse = montantTotalFse + zerorsinull(rsretour.Fields.Item("depense"))
                                montantTotalDepense = montantTotalDepense + zerorsinull(rsretour.Fields.Item("montantact")) + zerorsinull(rsretour.Fields.Item("montantsup")) + zerorsinull(rsretour.Fields.Item("mtalsace")) + zerorsinull(rsretour.Fields.Item("mtcomp"))
                            Else
                                ' The paiements sum is read only when the FSE number changes, so
                                ' two consecutive rows for FSE 42 count its montantdu total once.
                                If (fsecreationcourante <> rsretour.Fields.Item("fsecreation").Value) Then
                                    fsecreationcourante = rsretour.Fields("fsecreation").Value
                                    sqlstr = "select * from paiements where typetierspayant is not null and typetierspayant <>''" & _
                                               " and nofse=" & VB6.Format(rsretour.Fields.Item("fsecreation").Value, "#####0")
                                    rsFacture = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                                    While Not rsFacture.EOF
                                        montantTotalFse = montantTotalFse + rsFacture.Fields("montantdu").Value
                                        rsFacture.MoveNext()
                                    End While
                                    rsFacture.Close()
                                    rsFacture = Nothing
                                End If
                            End If

                        Else
                            ' totalRegle rereads every row of the finished identrsp from
                            ' retourpaiements, ignoring the date and treated filters, and sums its
                            ' four paid amounts.
                            montantTotalActCumul = 0
                            rsrspvariables = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & identRspCourant & " order by ident")
                            If Not (rsrspvariables.EOF And rsrspvariables.BOF) Then
                                While Not rsrspvariables.EOF
                                    montantTotalActCumul = montantTotalActCumul + rsrspvariables.Fields("montantact").Value + rsrspvariables.Fields("mtcomp").Value + rsrspvariables.Fields("mtalsace").Value + rsrspvariables.Fields("montantsup").Value
                                    rsrspvariables.MoveNext()
                                End While
                            End If
                            rsrspvariables.Close()
                            rsrspvariables = Nothing

                            Dim RspRetour As infosRetourReglement
                            RspRetour = New infosRetourReglement()
                            RspRetour.identRsp = identRspCourant
                            RspRetour.rspTraite = traiteCourant
                            RspRetour.dateReceptionRsp = dernieredate    '09-02-12
                            RspRetour.dateEmissionRsp = dateFSE
                            RspRetour.numRsp = nomFichierRsp
                            RspRetour.totalAttendu = montantTotalAct + montantTotalComp
                            RspRetour.totalDepense = montantTotalFse
                            RspRetour.totalDepassementFSE = montantTotalDepense
                            RspRetour.totalRegle = montantTotalActCumul
                            ' difference is expected minus paid: 120 expected against 80 act plus
                            ' 30 comp gives 10.
                            RspRetour.difference = montantTotalFse - (montantTotalAct + montantTotalComp)
                            RspRetour.organisme = getNomLisibleOrganisme(regimeEmetteur)
                            RspRetour.libelle1 = devisecourant
                            RspRetour.libelle2 = archivage   '05-12-12 modif faite en fonction de la nécessité pour avoir le No du fichier
                            retour.Add(RspRetour)

                            ' After the summary is stored, the accumulators are reset and seeded
                            ' from the current row, which is the first row of the new group.
                            montantTotalFse = 0
                            traiteCourant = ""
                            If videsinull(rsretour.Fields("retourtraite")) = "T" Then
                                traiteCourant = "T"
                            End If

                            identRspCourant = zerosinull(rsretour.Fields("identrsp"))
                            devisecourant = videsinull(rsretour.Fields("libellevir1"))
                            If (devisecourant.Length = 0) Then
                                devisecourant = videsinull(rsretour.Fields("archivage"))
                            End If

                            'modif faite en fonction de la nécessité pour avoir le No du fichier     'TC1756
                            archivage = videsinull(rsretour.Fields("libellevir2"))

                            If videsinull(rsretour.Fields("payeur")) <> "" Then
                                regimeEmetteur = videsinull(rsretour.Fields("payeur"))
                            Else
                                regimeEmetteur = videsinull(rsretour.Fields("regimeemetteur")) & "/" & _
                                    videsinull(rsretour.Fields("caisseemetteur"))
                            End If

                            'la suite modifiée pour récupérer le no de l'ARL si il est différent de l'identRSP
                            'vignette 1404
                            If (IsDBNull(rsretour.Fields("identrsp").Value) = False) Then
                                sqlstr = "select * from reception_arl where rec_code=" & Trim(Str(identRspCourant))
                                rsRspLot = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                                If ((rsRspLot.EOF = True) And (rsRspLot.BOF = True)) Then
                                    nomFichierRsp = ""
                                    dateFSE = System.DateTime.FromOADate(0)
                                Else
                                    nomFichierRsp = videsinull(rsRspLot.Fields("rec_nom_fichier"))
                                    dateFSE = rsRspLot.Fields("rec_date_recept").Value
                                End If
                                rsRspLot.Close()
                                rsRspLot = Nothing
                            Else
                                nomFichierRsp = ""
                                dateFSE = System.DateTime.FromOADate(0)
                            End If

                            ' The new group's totals start from this row's amounts instead of
                            ' zero.
                            montantTotalAct = zerorsinull(rsretour.Fields.Item("montantact")) + zerorsinull(rsretour.Fields.Item("montantsup")) + zerorsinull(rsretour.Fields.Item("mtalsace"))
                            montantTotalComp = zerorsinull(rsretour.Fields.Item("mtcomp"))
                            If (rsretour.Fields.Item("fsecreation").Value = 0) Then
                                montantTotalDepense = zerorsinull(rsretour.Fields.Item("montantact")) + zerorsinull(rsretour.Fields.Item("montantsup")) + zerorsinull(rsretour.Fields.Item("mtalsace")) + zerorsinull(rsretour.Fields.Item("mtcomp"))
                                montantTotalFse = zerorsinull(rsretour.Fields.Item("depense"))
                            Else
                                ' For an FSE-linked first row, montantTotalDepense starts at 0 and
                                ' fsecreationcourante is set, so following rows of the same FSE do
                                ' not re-read paiements.
                                montantTotalDepense = 0
                                fsecreationcourante = rsretour.Fields.Item("fsecreation").Value
                                sqlstr = "select * from paiements where typetierspayant is not null and typetierspayant <>'' and nofse=" & VB6.Format(rsretour.Fields.Item("fsecreation").Value, "#####0")
                                rsFacture = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                                While Not rsFacture.EOF
                                    montantTotalFse = montantTotalFse + rsFacture.Fields("montantdu").Value
                                    rsFacture.MoveNext()
                                End While
                                rsFacture.Close()
                                rsFacture = Nothing
                            End If
                        End If
                        ' The cursor advances for both same-group and group-change rows.
                        rsretour.MoveNext()

                    Else
                        'retour sans RSP
                        Exit While

                    End If
                Else
                    'si on dépasse 25000 retours toutes RSP confondues
                    tropDEnregistrements = True
                    Exit While
                End If
            End While

            ' The loop emits a summary only on a group change, so the last group is summarised
            ' here the same way.
            montantTotalActCumul = 0
            rsrspvariables = bdd.OpenRecordset("select * from retourpaiements where identrsp = " & identRspCourant & " order by ident")
            If Not (rsrspvariables.EOF And rsrspvariables.BOF) Then
                While Not rsrspvariables.EOF
                    montantTotalActCumul = montantTotalActCumul + rsrspvariables.Fields("montantact").Value + rsrspvariables.Fields("mtcomp").Value + rsrspvariables.Fields("mtalsace").Value + rsrspvariables.Fields("montantsup").Value
                    rsrspvariables.MoveNext()
                End While
            End If
            rsrspvariables.Close()
            rsrspvariables = Nothing

            Dim RspRetour2 As infosRetourReglement
            RspRetour2 = New infosRetourReglement()
            RspRetour2.identRsp = identRspCourant
            RspRetour2.rspTraite = traiteCourant
            RspRetour2.dateReceptionRsp = dernieredate    '09-02-12
            RspRetour2.dateEmissionRsp = dateFSE
            RspRetour2.numRsp = nomFichierRsp
            RspRetour2.totalAttendu = montantTotalAct + montantTotalComp
            RspRetour2.totalDepense = montantTotalFse
            RspRetour2.totalDepassementFSE = montantTotalDepense
            RspRetour2.totalRegle = montantTotalActCumul
            RspRetour2.difference = montantTotalFse - (montantTotalAct + montantTotalComp)
            RspRetour2.organisme = getNomLisibleOrganisme(regimeEmetteur)
            RspRetour2.libelle1 = devisecourant
            RspRetour2.libelle2 = archivage   '05-12-12 modif faite en fonction de la nécessité pour avoir le No du fichier
            retour.Add(RspRetour2)
            Return retour
        End If

    End Function

    ''' <summary>
    ''' Returns one entry per retourpaiements row and leaves the query open in rsretour. The grid
    ''' built from this list follows the same row order, and ValiderRetour and
    ''' traiterRetoursSelectionnes index their arrays by it.
    ''' </summary>
    Public Function selectionRetour(ByVal tousPs As Boolean, ByVal triParFse As Boolean, ByVal amo As Boolean, ByVal amc As Boolean, ByVal retoursNonFSE As Boolean, ByVal avecRetoursDejaTraites As Boolean, ByVal dateDebut As String, ByVal dateFin As String, ByVal regime As String, ByVal caisse As String, ByVal centre As String, ByVal nomPatient As String) As List(Of infosRetour)


        Dim premierEnr As Boolean
        Dim sqlstr As String
        premierEnr = True

        sqlstr = ""
        ' When the shared retoursreglement flag is set, every other filter is ignored and only the
        ' rows of the RSP in widentrsp are listed.
        If (retoursreglement = False) Then
            If (tousPs = True) Then

                If (retoursNonFSE = False) Then
                    ' For all practitioners and FSE returns only, rows are joined to paiements,
                    ' keeping FSE-linked lines that have a tiers payant type.
                    sqlstr = "select " & _
                                " * from retourpaiements inner join paiements on retourpaiements.fsecreation=paiements.nofse " & _
                                " where fsecreation > 0 and typetierspayant is not null and " & _
                            "dernieredate>=#" & VB6.Format(dateDebut, "mm/dd/yyyy") & "# and dernieredate<#" & VB6.Format(DateAdd(DateInterval.Day, 1, CDate(dateFin)), "mm/dd/yyyy") & "#"

                Else
                    sqlstr = "select * from retourpaiements" & _
                            " where dernieredate>=#" & VB6.Format(dateDebut, "mm/dd/yyyy") & "# and dernieredate<#" & VB6.Format(DateAdd(DateInterval.Day, 1, CDate(dateFin)), "mm/dd/yyyy") & "#"
                End If
            Else

                ' afficher uniquement retours dont le destinataire est dans la liste des cps de la tablette du PS
                If (retoursNonFSE = False) Then
                    ' sqlstr contient ici le destinataire
                    sqlstr = situcps(situec).Fields(9)
                    ' For one practitioner, only FSE-linked rows addressed to the current
                    ' practitioner's fifteen-character destinataire are kept.
                    sqlstr = "select * from retourpaiements" & _
                        " where fsecreation > 0 and" & _
                            " dernieredate>=#" & VB6.Format(dateDebut, "mm/dd/yyyy") & "# and dernieredate<#" & VB6.Format(DateAdd(DateInterval.Day, 1, CDate(dateFin)), "mm/dd/yyyy") & "# and destinataire='" & _
                    VB6.Format(situcps(situec).Fields(8) & situcps(situec).Fields(9), "000000000000000") & "'"
                Else
                    ' sqlstr contient ici le destinataire
                    sqlstr = "select * from retourpaiements" & _
                            " where dernieredate>=#" & VB6.Format(dateDebut, "mm/dd/yyyy") & "# and dernieredate<#" & VB6.Format(DateAdd(DateInterval.Day, 1, CDate(dateFin)), "mm/dd/yyyy") & "# and destinataire='" & _
                    VB6.Format(situcps(situec).Fields(8) & situcps(situec).Fields(9), "000000000000000") & "'"
                End If
            End If
            ' AMO and AMC form one OR group. Both give " and (montantact<>0 or montantsup<>0 or
            ' mtcomp<>0)", and neither adds no amount filter.
            If (amo = True) Or (amc = True) Then
                sqlstr = sqlstr & " and (" ' decembre '11
                If (amo = True) Then
                    sqlstr = sqlstr & "montantact<>0 or montantsup<>0"    '08-02-12
                    premierEnr = False    '<- 25-01-12
                End If
                If (amc = True) Then
                    If (premierEnr = False) Then
                        sqlstr = sqlstr & " or "
                    End If
                    sqlstr = sqlstr & "mtcomp<>0"    '08-02-12
                    premierEnr = False    '<- 25-01-12
                End If
                sqlstr = sqlstr & ")"
            End If

            If (avecRetoursDejaTraites = False) Then
                sqlstr = sqlstr & " and (retourtraite is null or retourtraite<>'T')"
            End If
            If (regime <> "") Then
                ' The regime is compared as two digits: "1" becomes '01'.
                sqlstr = sqlstr & " and regimeemetteur='" & VB6.Format(Val(regime), "00") & "'"
            End If
            If (caisse <> "") Then
                ' Quotes are doubled, and the caller's text is used as a like pattern, so Jet
                ' wildcards in it still match.
                sqlstr = sqlstr & " and caisseemetteur like '" & Replace(Trim(caisse), "'", "''") & "'"
            End If
            If (centre <> "") Then
                sqlstr = sqlstr & " and centreemetteur like '" & Replace(Trim(centre), "'", "''") & "'"
            End If
            If (nomPatient <> "") Then
                ' The patient name is normalised by normalizenomprenom and matched as a prefix.
                sqlstr = sqlstr & " and nompatient like '" & Replace(Trim(normalizenomprenom(nomPatient)), "'", "''") & "*'"
            End If
            ' triParFse sorts by FSE number, newest first; otherwise rows are sorted by last date,
            ' newest first, then lot.
            If (triParFse = True) Then
                sqlstr = sqlstr & " order by destinataire, fsecreation desc, datecreation desc, nompatient, prenompatient, datedessoins"
            Else
                sqlstr = sqlstr & " order by destinataire, dernieredate desc, archivage, facture, fsecreation, nompatient, prenompatient, datedessoins"
            End If
        Else
            ' Listing for one RSP sorted by FSE, with no date, practitioner or treated filter.
            sqlstr = "select * from retourpaiements where " & _
            "identrsp=" & Trim(Str(widentrsp))
            sqlstr = sqlstr & " order by fsecreation desc, datecreation desc, nompatient, prenompatient, datedessoins"
        End If

        ' rsretour now holds these rows in the order given above.
        rsretour = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        Dim ident_ps As String
        Dim nom_ps As String

        Dim rsps As DAO.Recordset

        Dim retour As List(Of infosRetour) = New List(Of infosRetour)
        Dim tmpretour As infosRetour

        If (rsretour.BOF = True) And (rsretour.EOF = True) Then
            Return retour
        Else
            ident_ps = ""
            nom_ps = ""
            While Not rsretour.EOF

                'charger un enregistrement retour dans le collector de retour
                tmpretour = New infosRetour()

                tmpretour.identRetour = zerosinull(rsretour.Fields.Item("ident"))
                ' Dates are reformatted day first for display.
                tmpretour.dateFacturation = VB6.Format(videsinull(rsretour.Fields.Item("Datedessoins")), "dd/mm/yyyy")
                tmpretour.numFse = videsinull(rsretour.Fields.Item("fsecreation"))
                tmpretour.regleAMO = zerorsinull(rsretour.Fields.Item("Montantact")) + zerorsinull(rsretour.Fields.Item("Montantsup"))
                tmpretour.regleComplementaire = zerorsinull(rsretour.Fields.Item("Mtcomp"))
                tmpretour.factureTotale = zerorsinull(rsretour.Fields.Item("depense"))
                tmpretour.regime = videsinull(rsretour.Fields.Item("regimeemetteur"))
                tmpretour.caisse = (videsinull(rsretour.Fields.Item("caisseemetteur")))
                tmpretour.centre = (videsinull(rsretour.Fields.Item("centreemetteur")))
                tmpretour.numLot = videsinull(rsretour.Fields.Item("Facture"))
                tmpretour.numeroArchivage = videsinull(rsretour.Fields.Item("Archivage"))
                tmpretour.retourTraite = videsinull(rsretour.Fields.Item("retourtraite"))
                'ajout pour récup du NOM PRENOM  PATIENT
                tmpretour.nomPatient = (videsinull(rsretour.Fields.Item("nompatient")))
                tmpretour.prenomPatient = (videsinull(rsretour.Fields.Item("prenompatient")))

                tmpretour.remarques = (videsinull(rsretour.Fields.Item("remarques")))


                tmpretour.dateRetour = (VB6.Format(videsinull(rsretour.Fields.Item("derniereDate")), "dd/mm/yyyy"))    '09-02-12
                tmpretour.datePrescription = (VB6.Format(videsinull(rsretour.Fields.Item("Dateprescription")), "dd/mm/yyyy"))
                tmpretour.dateFinDesSoins = (VB6.Format(videsinull(rsretour.Fields.Item("Datefinsoins")), "dd/mm/yyyy"))
                tmpretour.tauxAlsace = (VB6.Format(zerorsinull(rsretour.Fields.Item("tcalsace")), "#####0"))
                tmpretour.montantAlsace = (VB6.Format(zerorsinull(rsretour.Fields.Item("mtalsace")), "#######0.00"))

                ' The last 9 characters of destinataire identify the practitioner, and its first 8
                ' are looked up as noidentfac: "...123456789" is searched as '12345678'.
                If (Len(videsinull(rsretour.Fields.Item("destinataire"))) >= 9) Then
                    If (ident_ps = Microsoft.VisualBasic.Right(rsretour.Fields.Item("destinataire").Value, 9)) Then
                        tmpretour.psDestinataire = (nom_ps)
                    Else
                        rsps = bdd.OpenRecordset("select nomps, prenomps from praticien " & _
                                    "where noidentfac='" & Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(rsretour.Fields.Item("destinataire").Value, 9), 8) & "'", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                        If (rsps.EOF = True) And (rsps.BOF = True) Then
                            tmpretour.psDestinataire = ("")
                        Else
                            ' The cache is refreshed only on a hit, so consecutive rows for the
                            ' same practitioner skip the query.
                            nom_ps = Trim(videsinull(rsps.Fields.Item("nomps"))) & " " & Trim(videsinull(rsps.Fields.Item("prenomps")))
                            ident_ps = Microsoft.VisualBasic.Right(rsretour.Fields.Item("destinataire").Value, 9)
                            tmpretour.psDestinataire = nom_ps
                        End If
                        rsps.Close()
                    End If
                Else
                    tmpretour.psDestinataire = ("")
                End If

                ' The devise column fills both currency fields.
                tmpretour.retourPaiementDevise = videsinull(rsretour.Fields("devise"))
                tmpretour.devise = videsinull(rsretour.Fields("devise"))
                'ajout collector dans retour
                retour.Add(tmpretour)
                rsretour.MoveNext()
            End While
            Return retour

        End If

    End Function

    ''' <summary>
    ''' Confirms, then processes the rsretour rows ticked in tabSel. False means nothing was
    ''' processed.
    ''' </summary>
    Public Function ValiderRetour(ByRef tabSel() As Boolean) As Boolean

        Dim nombreRSPDefaut As Short
        Dim rsrspvf As DAO.Recordset
        Dim RspLot As Boolean

        ' Answering No skips all processing and the method still returns True.
        nombreRSPDefaut = 0
        'on commence par rechercher si il y a un retour
        If (MsgBox("Confirmez-vous le traitement des retours sélectionnés (Traitement définitif)", MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then

            If ((rsretour.BOF = True) And (rsretour.EOF = True)) Then
                MsgBox("Aucun retour à traiter")
                Return False
            End If


            Dim Index As Object  'index de la grille
            Dim numeroFse As Integer

            Dim montantact As Double
            Dim montantsup As Double
            Dim montantdu As Double
            Dim montantComp As Double

            Index = 0
            rsretour.MoveFirst()
            While Not (rsretour.EOF)
                ' update fait dans le grid.
                Index = Index + 1
                ' Index is raised before use, so the first row reads tabSel(1) and tabSel(0) is
                ' never read.
                If (tabSel(Index)) Then
                    ' on ne traite pas les fse qui ont une réponse de mutuelle.
                    If (zerosinull(rsretour.Fields.Item("fsecreation")) = 0) Then
                        ' A row with no FSE is marked treated on its own and counted.
                        nombreRSPDefaut = nombreRSPDefaut + 1
                        rsrspvf = bdd.OpenRecordset("select * from retourpaiements where ident=" & VB6.Format(rsretour.Fields("ident").Value, "######0"), DAO.RecordsetTypeEnum.dbOpenDynaset)
                        If Not (rsrspvf.EOF And rsrspvf.BOF) Then
                            rsrspvf.Edit()
                            rsrspvf.Fields("retourtraite").Value = "T"
                            rsrspvf.Update()
                            rsrspvf.Close()
                        End If
                    Else
                        ' For an untreated FSE-linked row, every untreated row for the same FSE
                        ' and destinataire is gathered and summed.
                        If (videsinull(rsretour.Fields.Item("retourtraite")) <> "T") AndAlso (zerosinull(rsretour.Fields.Item("fsecreation")) <> 0) Then

                            sqlstr = "select * from retourpaiements where fsecreation=" & Trim(Str(rsretour.Fields("fsecreation").Value)) & _
                            " and destinataire='" & Replace(videsinull(rsretour.Fields("destinataire")), "'", "''") & "' and (retourtraite is null or retourtraite<>'T')"
                            rsrspvf = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                            numeroFse = rsrspvf.Fields("fsecreation").Value
                            montantact = 0
                            montantComp = 0
                            montantdu = 0
                            montantsup = 0

                            While Not rsrspvf.EOF
                                ' Alsace amounts are folded into montantact: rows with act 20 plus
                                ' alsace 5, and act 10, pass 35.
                                montantact = montantact + zerorsinull(rsrspvf.Fields("montantact")) + zerorsinull(rsrspvf.Fields("mtalsace"))
                                montantsup = montantsup + zerorsinull(rsrspvf.Fields("montantsup"))
                                montantdu = montantdu + zerorsinull(rsrspvf.Fields("depense"))
                                montantComp = montantComp + zerorsinull(rsrspvf.Fields("mtcomp"))
                                rsrspvf.MoveNext()
                            End While


                            ' traitementretour decides. Only when it returns True are the gathered
                            ' rows marked "T" and counted.
                            RspLot = traitementretour(numeroFse, montantact, montantsup, montantdu, montantComp)

                            If (RspLot) Then
                                nombreRSPDefaut = nombreRSPDefaut + 1

                                rsrspvf.MoveFirst()
                                While Not rsrspvf.EOF
                                    rsrspvf.Edit()
                                    rsrspvf.Fields("retourtraite").Value = "T"
                                    rsrspvf.Update()
                                    rsrspvf.MoveNext()
                                End While

                            End If
                            rsrspvf.Close()
                            rsrspvf = Nothing

                        Else
                            'pas de traitement si c'est au bien déjà traités ou que les fse n'existe pas.
                        End If

                    End If
                End If
                rsretour.MoveNext()
            End While
            ' Nothing counted: the user is told to select returns and the method returns False.
            If (nombreRSPDefaut = 0) Then
                MsgBox("Aucun retour traité : sélectionnez les retours à traiter")
                Return False
            End If

        End If

        Return True

    End Function


    ''' <summary>
    ''' Marks ticked rsretour rows as treated without calling traitementretour; rows already marked
    ''' "T" are left out.
    ''' </summary>
    Public Sub traiterRetoursSelectionnes(ByRef tabSel() As Boolean)
        Dim nombreRSPDefaut As Short = 0
        Dim strsql As String
        If ((rsretour.BOF = True) And (rsretour.EOF = True)) Then
            MsgBox("Aucun retour à traiter!")
            Exit Sub
        End If
        ' Starting at -1 makes the first row read tabSel(0): zero-based, unlike ValiderRetour.
        Dim index As Integer = -1

        rsretour.MoveFirst()

        While Not (rsretour.EOF)
            ' update fait dans le grid.
            index = index + 1
            If (tabSel(index)) Then
                'on teste le ième élément : on peut cocher et décocher au fil du chemin. il se peut donc que l'on traite
                ' un retour non sélectionné. on vérifie donc coche = true

                If (zerosinull(rsretour.Fields.Item("fsecreation")) = 0) Then
                    ' A row with no FSE is marked treated on its own.
                    nombreRSPDefaut = nombreRSPDefaut + 1
                    strsql = "select * from retourpaiements where ident=" & VB6.Format(rsretour.Fields("ident").Value, "######0")
                    Dim rsretr As DAO.Recordset = bdd.OpenRecordset(strsql, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If Not ((rsretr.EOF = True) And (rsretr.BOF = True)) Then
                        rsretr.Edit()
                        rsretr.Fields("retourtraite").Value = "T"
                        rsretr.Update()
                        rsretr.Close()
                    End If
                ElseIf (videsinull(rsretour.Fields.Item("retourtraite")) <> "T") Then
                    'traitement du cas ou le RSP lui meme  offrait une FSE en retour: cas du RSP  deja traité : on ne lance pas le traitement
                    nombreRSPDefaut = nombreRSPDefaut + 1
                    ' For an untreated FSE-linked row, only this row is marked, not the other rows
                    ' of the same FSE.
                    strsql = "select * from retourpaiements where ident=" & VB6.Format(rsretour.Fields("ident").Value, "######0")
                    Dim rsretr As DAO.Recordset = bdd.OpenRecordset(strsql, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If Not ((rsretr.EOF = True) And (rsretr.BOF = True)) Then
                        rsretr.Edit()
                        rsretr.Fields("retourtraite").Value = "T"
                        rsretr.Update()
                        rsretr.Close()
                    End If
                End If
            End If
            rsretour.MoveNext()
        End While
    End Sub


    Public Sub DumpFacture(ByRef AvecVisu As Boolean, ByRef NomAvecDateHeure As Boolean)
        NotesTLB.DumpFacture(AvecVisu, NomAvecDateHeure)
    End Sub

    ' côté wizard
    Public Function EnvoyerFSE(ByRef rsFSenv As DAO.Recordset) As Boolean
        ' initialiser is called on the shared creationLot before each send.
        Call creationLot.initialiser()
        Return creationLot.EnvoyerFSESelection(rsFSenv)
    End Function


    ''' <summary>
    ''' Flags are tested in a fixed order and the first true one wins. The iris mode sets both
    ''' mode_normal and mode_degrade, and reads back as iris because mode_degrade is tested first.
    ''' With no flag set, the result is en attente; mode_securisee is not read.
    ''' </summary>
    Public Function getModeFseEnCours() As eMode_fse

        If (Strfse.facfse.ident.mode_en_attente) Then
            Return eMode_fse.id_mode_en_attente
        ElseIf (Strfse.facfse.ident.mode_papier) Then
            Return eMode_fse.id_mode_fse_papier
        ElseIf (Strfse.facfse.ident.fseTLA) Then
            Return eMode_fse.id_mode_fse_tla
        ElseIf (Strfse.facfse.ident.mode_degrade) Then
            Return eMode_fse.id_mode_fse_iris
        ElseIf (Strfse.facfse.ident.mode_desynchro) Then
            Return eMode_fse.id_mode_fse_desynchro
        ElseIf (Strfse.facfse.ident.mode_sansVitale) Then
            Return eMode_fse.id_mode_fse_sans_vitale
        ElseIf (Strfse.facfse.ident.mode_normal) Then
            Return eMode_fse.id_mode_fse_secu
        Else
            Return eMode_fse.id_mode_en_attente
        End If

    End Function

    Public Sub setModeFseEnCours(ByVal mode As eMode_fse)
        ' Every flag is cleared first so only the chosen mode's flags remain. fsevalid becomes "O"
        ' unless the mode sets "N".
        Strfse.facfse.ident.mode_en_attente = False
        Strfse.facfse.ident.mode_papier = False
        Strfse.facfse.ident.fseTLA = False
        Strfse.facfse.ident.mode_degrade = False
        Strfse.facfse.ident.mode_desynchro = False
        Strfse.facfse.ident.mode_sansVitale = False
        Strfse.facfse.ident.mode_normal = False
        Strfse.facfse.ident.mode_securisee = False
        Strfse.facfse.ident.fsevalid = "O"

        Select Case (mode)
            Case eMode_fse.id_mode_en_attente
                Strfse.facfse.ident.mode_en_attente = True
            Case eMode_fse.id_mode_fse_papier
                Strfse.facfse.ident.mode_papier = True
            Case eMode_fse.id_mode_fse_desynchro
                Strfse.facfse.ident.mode_desynchro = True
            Case eMode_fse.id_mode_fse_iris
                'pour retro-compatibilite.
                'cf code SIGNATURECDF (ticket 13696: baisse des FSE papier).
                Strfse.facfse.ident.mode_normal = True
                Strfse.facfse.ident.mode_degrade = True
                Strfse.facfse.ident.fsevalid = "N"
            Case eMode_fse.id_mode_fse_sans_vitale
                Strfse.facfse.ident.mode_sansVitale = True
                Strfse.facfse.ident.fsevalid = "N"
            ' The secu mode sets mode_normal and mode_securisee. A value matching no Case leaves
            ' every flag false, which getModeFseEnCours reads back as en attente.
            Case eMode_fse.id_mode_fse_secu
                Strfse.facfse.ident.mode_normal = True
                Strfse.facfse.ident.mode_securisee = True
            Case eMode_fse.id_mode_fse_tla
                Strfse.facfse.ident.fseTLA = True
                Strfse.facfse.ident.fsevalid = "N"
        End Select
    End Sub

    ''' <summary>
    ''' Treats the text as groups of three decimal digits. Each group's value, minus an offset that
    ''' depends on its position, becomes one character code.
    ''' </summary>
    Public Function DecodeMotDePasseTeltarex(ByVal mdp As String) As String
        Dim LCle, I As Integer
        Dim DecodeMDP As String
        DecodeMDP = ""
        For I = 1 To Len(mdp) / 3
            LCle = Val(Mid(mdp, 3 * I - 2, 3)) - (3 * I * I + 5 * I + Len(mdp) / 3)
            ' Codes are wrapped into 0..255 by adding or subtracting 256: -4 becomes 252 and 300
            ' becomes 44.
            While LCle < 0
                LCle = LCle + 256
            End While
            While LCle >= 256
                LCle = LCle - 256
            End While
            DecodeMDP = DecodeMDP & Chr(LCle)
        Next

        Return DecodeMDP
    End Function

End Module
