Option Compare Text

#Region "Imports"

Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.Sql
Imports TransCAM.VitaleWebService
Imports TransCAM.ServiceCAM
Imports TLS_Connector
#End Region

Partial Module ssvfse

#Region "variable relatives aux SSV"
    'Champs de la carte vitale enregistrés dans les variables
#End Region 'variable relatives aux SSV

#Region "module CCAM"

    Public Function prestasoinsdentairesat(ByVal ind1 As Short, ByVal ind2 As Short) As Boolean
        prestasoinsdentairesat = False
        'si case pour identifier la presta en a rentrée
        chargeprestadivqual(ind1, ind2)

        'si c'est une presta CCAM
        If facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaCCAM = True Then
            'si on a sélectionne un regroupement CCAM 
            If facfse.prest(saisiefse(ind1).prestfac(ind2)).regroupementCCAM <> "" Then
                If prescont.groupefonctgeneral = "DENT" Then
                    prestasoinsdentairesat = True
                End If
            End If
        Else
            If facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed <> "" Then
                'Acte PRO, SPR
                If facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed = "PRO" Or _
                    facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed = "SPR" Then
                    prestasoinsdentairesat = True
                End If
            End If
        End If
    End Function

    Public Function prestaLPPat(ByVal ind1 As Short, ByVal ind2 As Short) As Boolean
        prestaLPPat = False
        'si case pour identifier la presta en a rentrée
        chargeprestadivqual(ind1, ind2)

        'si c'est une presta CCAM
        If facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaCCAM = True Then
            'si on a sélectionne un regroupement CCAM 
            If facfse.prest(saisiefse(ind1).prestfac(ind2)).regroupementCCAM <> "" Then
                If prescont.groupefonctgeneral = "LPP" Then
                    prestaLPPat = True
                End If
            End If
        Else
            If facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed <> "" Then
                'Acte PA, COR, DVO, PAN
                If facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed = "PA" Or _
                    facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed = "COR" Or _
                    facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed = "DVO" Or _
                    facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed = "PAN" Then
                    prestaLPPat = True
                End If
            End If
        End If
    End Function

#Region "formule de remb CCAM"

    Sub CalculBaseTauxRembW_140_CCAM(ByRef ligneWork As Integer)
        Dim syndic As String
        Dim specet As String
        Dim zoneta As String
        Dim mutuaist As String
        Dim mutaccidentt As String
        Dim patientcmut As String = ""
        Dim funauto As Boolean


        'formule commune Base de remboursement x Taux de remboursement pour les actes
        'appel de la fonction Tauremb uniquement si mode avec vitale ou mode manuel avec saisie d'un ald
        If benec <> 0 Then
            funauto = Not Formsoin.actserie.CheckState = CheckState.Checked

            If Trim(saisiefse(indc).executantligne.numident) = "" Then
                'spécialité du médecin traitant
                specet = situcps(situec).Fields(13)
                zoneta = situcps(situec).Fields(14)
            Else
                specet = saisiefse(indc).executantligne.specia
                zoneta = saisiefse(indc).executantligne.zonetarif
            End If

            mutaccidentt = "N"
            mutuaist = "N"

            If facfse.wprestCCAM(ligneWork).wcodjustifccam = "3" Then
                mutuaist = "O"
            Else
                mutuaist = "N"
            End If

            If Formsoin.Check4.CheckState = CheckState.Checked Then
                syndic = "O"
            Else
                syndic = "N"
            End If

            BC99_Work(situcps(situec).Fields(12), CDate(frmdetailCCAM.datprest(0).Text))

            '-------------------------------------------------------------------
            'CCAM
            Dim numRegCCAM As Short
            Dim typeps As String
            Dim categservice As String   'Code catégorie de service (K16 du PS)
            Dim ald As String            'code alld pour la ccam
            Dim sitfamili As String      'code situation familiale pour la ccam
            Dim datenaissance As String  'date de naissance pour la ccam

            If facfse.ident.fsesansvitale = True Or (Formsoin.mdfse(2).Checked = True And vitpresente = False) Then
                numRegCCAM = CShort(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)))

                typeps = CStr(Val(specet))
                datenaissance = Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & _
                                Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & _
                                Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)

                tauxrembCCAM(numRegCCAM, _
                             typps, _
                             typeps, _
                             situationsansvitale, _
                             saisiefse(indc).wald, _
                             facfse.ident.accfse, _
                             CDate(saisiefse(indc).datesaisie), _
                             datenaissance, _
                             facfse.ident.datpres, _
                             facfse.ident.datfse, _
                             date_de_reference_AMO, _
                             funauto, _
                             facfse.wprestCCAM(ligneWork).wacteCCAM, True, _
                             facfse.wprestCCAM(ligneWork).wbaseremb, _
                             facfse.wprestCCAM(ligneWork).wbaserembhorsforfait, _
                             facfse.wprestCCAM(ligneWork).wbaserembthAMO, 1, _
                             VITALE.assure.Fields(VITALE_CODE_GESTION), _
                             mutaccidentt, mutuaist, syndic, _
                             facfse.wprestCCAM(ligneWork).wtauxremb, patientcmut, _
                             facfse.wprestCCAM(ligneWork).wcodjustifccam, ligneWork, indc, _
                             facfse.wprestCCAM(ligneWork).wdonneeforcee(0), facfse.wprestCCAM(ligneWork).wregroupementCCAM, facfse.wprestCCAM(ligneWork).wdonneeforcee(4))
            Else
                numRegCCAM = CShort(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)))

                typeps = CStr(Val(specet))
                datenaissance = Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & _
                                Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & _
                                Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)

                ald = voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), date_de_reference_AMO, CDate(saisiefse(indc).datesaisie))
                sitfamili = voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), date_de_reference_AMO, CDate(saisiefse(indc).datesaisie))
                categservice = ald & VB6.Format(sitfamili, "0000")


                tauxrembCCAM(numRegCCAM, _
                             typps, _
                             typeps, _
                             categservice, _
                             saisiefse(indc).wald, _
                             facfse.ident.accfse, _
                             CDate(saisiefse(indc).datesaisie), _
                             datenaissance, _
                             facfse.ident.datpres, _
                             facfse.ident.datfse, _
                             date_de_reference_AMO, _
                             funauto, _
                             facfse.wprestCCAM(ligneWork).wacteCCAM, True, _
                             facfse.wprestCCAM(ligneWork).wbaseremb, _
                             facfse.wprestCCAM(ligneWork).wbaserembhorsforfait, _
                             facfse.wprestCCAM(ligneWork).wbaserembthAMO, 1, _
                             VITALE.assure.Fields(VITALE_CODE_GESTION), _
                             mutaccidentt, mutuaist, syndic, _
                             facfse.wprestCCAM(ligneWork).wtauxremb, patientcmut, _
                             facfse.wprestCCAM(ligneWork).wcodjustifccam, ligneWork, indc, _
                             facfse.wprestCCAM(ligneWork).wdonneeforcee(0), facfse.wprestCCAM(ligneWork).wregroupementCCAM, facfse.wprestCCAM(ligneWork).wdonneeforcee(4))
            End If

            'RBDSP pour ne pas écraser base remb car ajout ligne creation str provenant de la ligne 249 du sourde DO tout ce mm
            If facfse.wprestCCAM(ligneWork).wremboursementexceptionnelCCAM = "N" Then ' FB 178
                facfse.wprestCCAM(ligneWork).wbaseremb = 0
                facfse.wprestCCAM(ligneWork).wtauxremb = 0
            End If
            TC4TC5_LigneWork(ligneWork - 1, CDate(frmdetailCCAM.datprest(0).Text), "N", situcps(situec).Fields(12))
        Else
            If Not facfse.wprestCCAM(ligneWork).wdonneeforcee(2) Then
                facfse.wprestCCAM(ligneWork).wbaseremb = 0
            End If
            facfse.wprestCCAM(ligneWork).wtauxremb = 0
        End If

    End Sub

#End Region

#End Region 'module CCAM

End Module
