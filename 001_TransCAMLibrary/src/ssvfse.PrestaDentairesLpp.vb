' Classifies one billed act, found through saisiefse(ind1).prestfac(ind2) in facfse.prest, as
' dental or LPP, and adds CCAM modifier amounts to a unit price. Both classifiers call
' chargeprestadivqual before reading prescont.groupefonctgeneral. CCAM acts are judged by that
' group, and only when regroupementCCAM is non-empty; other acts are judged by their
' presta_Renamed code.
Imports TransCAM_Library.Strfse
Partial Public Module ssvfse

    Public Function prestasoinsdentairesat(ByVal ind1 As Short, ByVal ind2 As Short) As Boolean
        Dim result As Boolean = False

        '   d’une part, les actes et consultations dentaires
        Call chargeprestadivqual(ind1, ind2)
        If Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).prestaCCAM = True Then
            ' A CCAM act with an empty regroupement stays False, whatever the group.
            If Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).regroupementCCAM <> "" Then
                If prescont.groupefonctgeneral = "DENT" Then
                    result = True
                End If
            End If
        Else
            ' Non-CCAM acts are dental only for codes PRO or SPR; an empty code returns False.
            If Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).presta_Renamed <> "" Then
                If Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).presta_Renamed = "PRO" Or Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).presta_Renamed = "SPR" Then
                    result = True
                End If
            End If
        End If

        Return result
    End Function

    Public Function prestaLPPat(ByVal ind1 As Short, ByVal ind2 As Short) As Boolean
        Dim result As Boolean = False

        Call chargeprestadivqual(ind1, ind2)
        If Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).prestaCCAM = True Then
            If Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).regroupementCCAM <> "" Then
                If prescont.groupefonctgeneral = "LPP" Then
                    result = True
                End If
            End If
        Else
            If Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).presta_Renamed <> "" Then
                ' Non-CCAM acts are LPP only for codes PA, COR, DVO or PAN.
                If Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).presta_Renamed = "PA" Or Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).presta_Renamed = "COR" Or Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).presta_Renamed = "DVO" Or Strfse.facfse.prest(Strfse.saisiefse(ind1).prestfac(ind2)).presta_Renamed = "PAN" Then
                    result = True
                End If
            End If
        End If

        Return result
    End Function

    Public Function appliqueModificateursManuel(ByVal tableauModifsCCAM As tableaumodificateursCCAM, ByVal prixUnitaire As Double) As Double

        ' Keeps the original price so each rate applies to the base act, not to amounts added by
        ' earlier modifiers.
        Dim montantTauxModificateurManuel As Double = prixUnitaire
        '   Contrôle et affichage des montants des modificateurs (forfait ou taux)

        Dim modificateurActif As String
        Dim montantForfaitModificateur As Decimal
        Dim montantTauxModificateur As Integer
        ' Reads modAMO slots 1 to 4 and skips blank ones. One modifier adds both a flat amount and
        ' a rate when both lookups succeed.
        For ii As Integer = 1 To 4
            modificateurActif = Trim(tableauModifsCCAM.modAMO(ii))
            If modificateurActif.Length > 0 And modificateurActif <> " " Then
                ' Flat amounts are in cents, so 500 adds 5.00.
                If CCAM_getForfaitModificateur(facfse.ident.datfse, modificateurActif, montantForfaitModificateur) Then
                    '   Ajout du prix du modificateur en euros
                    prixUnitaire += Convert.ToDouble(montantForfaitModificateur) / 100
                End If
                ' Rates are in thousandths: with a base of 50, a rate of 1200 adds 50 × 0.2 = 10,
                ' and a further 500 flat amount gives 65.
                If CCAM_getTauxModificateur(facfse.ident.datfse, modificateurActif, montantTauxModificateur) Then
                    '   Ajout du taux de majoration à l'acte par rapport au montant de l'acte de base
                    prixUnitaire += montantTauxModificateurManuel * ((montantTauxModificateur - 1000) / 1000)
                End If
            End If
        Next ii

        ' With no active modifier, the input price comes back unchanged.
        Return prixUnitaire
    End Function



End Module
