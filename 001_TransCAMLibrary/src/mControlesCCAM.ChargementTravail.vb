' Splits the services of the current entry saisiefse(indc) into two working arrays before checks
' run. Acts flagged as CCAM go to facfse.wprestCCAM along with their control table and forced
' rules; all other services go to facfse.wprest. Both arrays are rebuilt from scratch on each
' call, and slot 0 is left as a blank entry, so filled lines run from 1 to wmaxLignCCAM or
' wmaxlign. The entered text can first be cut at an error position, with the cut part handed back
' in selCCAM.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module mControlesCCAM
    Public Sub DET_ChargementTravail(ByRef selCCAM As String, ByVal posErreurDebut As Short, ByVal posErreurFin As Short)
        Dim m As Integer
        Dim i As Integer, k As Integer, J As Short

        ' Counters and arrays are reset so that a call never keeps lines from an earlier entry;
        ' index 0 of each array holds no service.
        ReDim facfse.wprest(0)
        wmaxlign = 0
        wmaxLignCCAM = 0
        ReDim facfse.wprest(wmaxlign)
        ReDim facfse.wprestCCAM(wmaxLignCCAM)
        'init tableau des controles dans la struture wprestCCAM
        facfse.wprestCCAM(wmaxLignCCAM).Initialize()

        ' A negative posErreurDebut skips all trimming of the entered text, while zero skips the
        ' cut but still strips trailing plus signs.
        If posErreurDebut >= 0 Then
            If posErreurDebut > 0 Then
                ' Mid takes posErreurFin as a length, not an end position. For example, with text
                ' "AB+CD", posErreurDebut 4 and posErreurFin 2, selCCAM gets "CD" and the entry
                ' keeps "AB+", which the loop below turns into "AB".
                selCCAM = VB.Mid(saisiefse(indc).prestasaisie, posErreurDebut, posErreurFin)
                saisiefse(indc).prestasaisie = Left(saisiefse(indc).prestasaisie, posErreurDebut - 1)
            End If
            Do While Right(saisiefse(indc).prestasaisie, 1) = "+"
                saisiefse(indc).prestasaisie = Left(saisiefse(indc).prestasaisie, VB.Len(saisiefse(indc).prestasaisie) - 1)
            Loop
        End If
        saisiefse(indc).wald = saisiefse(indc).ald
        ' prestfac lists indexes into facfse.prest. The first zero ends the list, and at most 202
        ' slots are read.
        For k = 0 To 201
            If saisiefse(indc).prestfac(k) = 0 Then Exit For

            ' Each CCAM act is appended with ReDim Preserve after the counter is raised, so the
            ' first one lands at index 1 and slot 0 stays blank.
            If facfse.prest(saisiefse(indc).prestfac(k)).prestaCCAM = True Then
                wmaxLignCCAM = wmaxLignCCAM + 1
                ReDim Preserve facfse.wprestCCAM(wmaxLignCCAM)
                'init tableau des controles dans la struture wprestCCAM
                facfse.wprestCCAM(wmaxLignCCAM).Initialize()

                facfse.wprestCCAM(wmaxLignCCAM).wacteCCAM = facfse.prest(saisiefse(indc).prestfac(k)).presta_Renamed
                facfse.wprestCCAM(wmaxLignCCAM).wnoprestfac = saisiefse(indc).prestfac(k)
                facfse.wprestCCAM(wmaxLignCCAM).wqualifdep = facfse.prest(saisiefse(indc).prestfac(k)).qualifdep
                facfse.wprestCCAM(wmaxLignCCAM).wcomplementp = facfse.prest(saisiefse(indc).prestfac(k)).complementp
                facfse.wprestCCAM(wmaxLignCCAM).wmontantpaye = facfse.prest(saisiefse(indc).prestfac(k)).montantpaye
                facfse.wprestCCAM(wmaxLignCCAM).wrmo = facfse.prest(saisiefse(indc).prestfac(k)).rmo
                facfse.wprestCCAM(wmaxLignCCAM).wcodjustifccam = facfse.prest(saisiefse(indc).prestfac(k)).codjustifCCAM
                facfse.wprestCCAM(wmaxLignCCAM).wep = facfse.prest(saisiefse(indc).prestfac(k)).ep
                facfse.wprestCCAM(wmaxLignCCAM).wdatep = facfse.prest(saisiefse(indc).prestfac(k)).datep
                facfse.wprestCCAM(wmaxLignCCAM).wdetaildent = facfse.prest(saisiefse(indc).prestfac(k)).detaildent
                facfse.wprestCCAM(wmaxLignCCAM).wactiviteCCAM = facfse.prest(saisiefse(indc).prestfac(k)).activiteCCAM
                facfse.wprestCCAM(wmaxLignCCAM).wassociationCCAM = facfse.prest(saisiefse(indc).prestfac(k)).associationCCAM
                facfse.wprestCCAM(wmaxLignCCAM).wDonneesCCAM = facfse.prest(saisiefse(indc).prestfac(k)).DonneesCCAM
                facfse.wprestCCAM(wmaxLignCCAM).wextensionCCAM = facfse.prest(saisiefse(indc).prestfac(k)).extensionCCAM
                facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM = facfse.prest(saisiefse(indc).prestfac(k)).modCCAM
                facfse.wprestCCAM(wmaxLignCCAM).wphasetraitementCCAM = facfse.prest(saisiefse(indc).prestfac(k)).phasetraitementCCAM
                facfse.wprestCCAM(wmaxLignCCAM).wregroupementCCAM = facfse.prest(saisiefse(indc).prestfac(k)).regroupementCCAM
                facfse.wprestCCAM(wmaxLignCCAM).wremboursementexceptionnelCCAM = facfse.prest(saisiefse(indc).prestfac(k)).remboursementexceptionnelCCAM
                facfse.wprestCCAM(wmaxLignCCAM).wsupplementchargeCCAM = facfse.prest(saisiefse(indc).prestfac(k)).supplementchargeCCAM
                facfse.wprestCCAM(wmaxLignCCAM).wprixunitaire = facfse.prest(saisiefse(indc).prestfac(k)).prixunitaire
                facfse.wprestCCAM(wmaxLignCCAM).wbaseremb = facfse.prest(saisiefse(indc).prestfac(k)).baseremb
                facfse.wprestCCAM(wmaxLignCCAM).wbaserembhorsforfait = facfse.prest(saisiefse(indc).prestfac(k)).baserembhorsforfait
                facfse.wprestCCAM(wmaxLignCCAM).wbaserembthAMO = facfse.prest(saisiefse(indc).prestfac(k)).baserembthAMO
                facfse.wprestCCAM(wmaxLignCCAM).wtauxremb = facfse.prest(saisiefse(indc).prestfac(k)).tauxremb
                facfse.wprestCCAM(wmaxLignCCAM).wmontantpersonnelpresta = facfse.prest(saisiefse(indc).prestfac(k)).montantpersonnelpresta
                facfse.wprestCCAM(wmaxLignCCAM).wrembamoforce = facfse.prest(saisiefse(indc).prestfac(k)).rembamo
                ' The six forced-data flags are copied one by one into the working line.
                For J = 0 To 5
                    facfse.wprestCCAM(wmaxLignCCAM).wdonneeforcee(J) = facfse.prest(saisiefse(indc).prestfac(k)).donneeforcee(J)
                Next J
                ' The control table for the new line is prepared before forced rules are marked on
                ' it. Each of the nbforcageCCAM stored rules is then compared with all 42
                ' controls, and every control whose Regle matches is set to Force.
                InitTableauControlesDansWork(wmaxLignCCAM, False)
                With facfse.prest(saisiefse(indc).prestfac(k))
                    For m = 1 To .nbforcageCCAM
                        For i = 0 To 41
                            If facfse.wprestCCAM(wmaxLignCCAM).tControles_Renamed(i).Regle = .forcageCCAM(m) Then
                                facfse.wprestCCAM(wmaxLignCCAM).tControles_Renamed(i).Force = True
                            End If
                        Next i
                    Next m
                End With
            Else
                ' Non-CCAM services take the simpler wprest layout, which has no control table and
                ' no forced rules.
                wmaxlign = wmaxlign + 1
                ReDim Preserve facfse.wprest(wmaxlign)
                facfse.wprest(wmaxlign).wnoprestfac = saisiefse(indc).prestfac(k)
                facfse.wprest(wmaxlign).wqualifdep = facfse.prest(saisiefse(indc).prestfac(k)).qualifdep
                facfse.wprest(wmaxlign).wcomplementp = facfse.prest(saisiefse(indc).prestfac(k)).complementp
                facfse.wprest(wmaxlign).wmontantpaye = facfse.prest(saisiefse(indc).prestfac(k)).montantpaye
                facfse.wprest(wmaxlign).wrmo = facfse.prest(saisiefse(indc).prestfac(k)).rmo
                facfse.wprest(wmaxlign).wcodjustif = facfse.prest(saisiefse(indc).prestfac(k)).codjustif
                facfse.wprest(wmaxlign).wep = facfse.prest(saisiefse(indc).prestfac(k)).ep
                facfse.wprest(wmaxlign).wdatep = facfse.prest(saisiefse(indc).prestfac(k)).datep
                facfse.wprest(wmaxlign).wdetaildent = facfse.prest(saisiefse(indc).prestfac(k)).detaildent
                ' A count of zero is written back as 1 in facfse.prest itself, not only in the
                ' working copy, so the source line changes as well.
                If facfse.prest(saisiefse(indc).prestfac(k)).denombrement = 0 Then
                    facfse.prest(saisiefse(indc).prestfac(k)).denombrement = 1
                End If
                facfse.wprest(wmaxlign).wdenombrement = facfse.prest(saisiefse(indc).prestfac(k)).denombrement
            End If
        Next k
        ' The counts reached here are kept as the number of lines loaded from the entry, apart
        ' from the running counters wmaxlign and wmaxLignCCAM.
        wmaxLign_origine = wmaxlign
        wmaxLignCCAM_origine = wmaxLignCCAM
    End Sub

End Module
