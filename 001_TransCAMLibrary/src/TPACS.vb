Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.DirectoryServices.Protocols
Public Module TPACS
    Public optionTPACS As Short '0 = message CONTRAT ACS uniquement / 1 (faire tp même hors parcours de soins)
    ''' <summary>
    ''' The values of optionTPACS as trtpremierchoixACS stores them: 0 for the payment coordinated
    ''' by the AMO (the ACS contract replaces the complementary one), 1 for the standard procedure
    ''' (the complementary part is paid by its own body).
    ''' </summary>
    Public Enum OptionTPCoodonne
        DELIMITEA30E = 0
        REMBAVECACS = 1
    End Enum
    ''' <summary>
    ''' Service codes 12, 13 and 14 take precedence over the contract number: service "13" with
    ''' NO_CONTRAT_ACS_A gives "B". Returns "" when neither matches.
    ''' </summary>
    Public Function estcontratcompACS_general(ByVal code_service_AMO As String, ByVal no_contrat_complementaire As String) As String
        estcontratcompACS_general = ""
        If code_service_AMO = "12" Then
            estcontratcompACS_general = "A"
        ElseIf code_service_AMO = "13" Then
            estcontratcompACS_general = "B"
        ElseIf code_service_AMO = "14" Then
            estcontratcompACS_general = "C"
        ElseIf no_contrat_complementaire = Declarat.NO_CONTRAT_ACS_A Then
            estcontratcompACS_general = "A"
        ElseIf no_contrat_complementaire = Declarat.NO_CONTRAT_ACS_B Then
            estcontratcompACS_general = "B"
        ElseIf no_contrat_complementaire = Declarat.NO_CONTRAT_ACS_C Then
            estcontratcompACS_general = "C"
        End If
    End Function

    Public Function estcontratcompACS(ByVal indbenef As Short, ByVal en_AME As Boolean) As String
        Dim code_service_AMO As String = VITALE.benef(indbenef).Fields(VITALE_SERVICE_AMO)
        estcontratcompACS = estcontratcompACS_general(code_service_AMO, vbcartevitale.nocontratcomp(indbenef, date_de_reference_AMO, en_AME))
    End Function

    Public Sub determinecontratACS(ByVal indbenef As Short, ByVal en_AME As Boolean, Optional ByVal check5checked As Boolean = False)
        ' Reset first so an ACS mark from an earlier call never stays on the invoice.
        facfse.ident.ACS = False
        If VITALE.benef(indbenef).Fields(VITALE_SERVICE_AMO) = "11" Or check5checked Then
            facfse.ident.ACS = True
            facfse.ident.ACScontratTPI = ""
        ElseIf VITALE.benef(indbenef).Fields(VITALE_SERVICE_AMO) = "12" Then 'ACS A
            facfse.ident.ACS = True
            facfse.ident.ACScontratTPI = "A"
            facfse.ident.topcmu = True
            facfse.ident.cc.modegestion = 1
            facfse.ident.cc.typecontrat = "91"
            facfse.ident.cc.contrat = NO_CONTRAT_ACS_A
            facfse.ident.cc.Routage = "RO"
        ElseIf VITALE.benef(indbenef).Fields(VITALE_SERVICE_AMO) = "13" Then 'ACS B
            facfse.ident.ACS = True
            facfse.ident.ACScontratTPI = "B"
            facfse.ident.topcmu = True
            facfse.ident.cc.typecontrat = "92"
        ElseIf VITALE.benef(indbenef).Fields(VITALE_SERVICE_AMO) = "14" Then 'ACS C
            facfse.ident.ACS = True
            facfse.ident.ACScontratTPI = "C"
            facfse.ident.topcmu = True
        Else
            ' The complementary contract number is read only when the service code names no ACS
            ' level.
            Dim no_contrat As String = vbcartevitale.nocontratcomp(indbenef, date_de_reference_AMO, en_AME)
            If no_contrat = NO_CONTRAT_ACS_A Then
                facfse.ident.ACS = True
                facfse.ident.ACScontratTPI = "A"
                facfse.ident.topcmu = True
            ElseIf no_contrat = NO_CONTRAT_ACS_B Then
                facfse.ident.ACS = True
                facfse.ident.ACScontratTPI = "B"
                facfse.ident.topcmu = True
            ElseIf no_contrat = NO_CONTRAT_ACS_C Then
                facfse.ident.ACS = True
                facfse.ident.ACScontratTPI = "C"
                facfse.ident.topcmu = True
            End If
        End If
    End Sub
    Public Sub determineTPACS(ByRef tpAMO As Boolean, ByRef tpAMC As Boolean)
        If facfse.ident.ACS Then
            ' Third-party payment is forced only for a known path other than hors parcours; a
            ' value of 0 leaves both flags as they were passed in.
            If facfse.ident.parcours_de_soins <> 0 And facfse.ident.parcours_de_soins <> ParcoursDeSoin.horsparcours Then
                If Not tpAMO Then
                    tpAMO = True 'bénéficiaire hors accident du travail : on force le tp car il existe d un contrat ACS
                    ' Records that the AMO side was forced here, so a later hors-parcours call can
                    ' undo it.
                    tpforceparparcours = True
                End If
                ' An empty contract letter (service "11" or check5checked) forces only the AMO
                ' side.
                If facfse.ident.ACScontratTPI <> "" Then
                    If Not tpAMC Then tpAMC = True
                End If

            End If
            'choix exceptionnel d'annulation du tp hors parcours de soins quand il existe un contrat ACS
            If tpforceparparcours Then
                ' Undoes the forcing only while tpforceparparcours is still set from an earlier
                ' call. Both flags are cleared only if tpAMC is on, and resetting the flag means
                ' the warning shows only once.
                If facfse.ident.parcours_de_soins <> 0 And facfse.ident.parcours_de_soins = ParcoursDeSoin.horsparcours Then
                    If tpAMC Then
                        MsgBox("Pas de Tiers payant hors parcours pour les bénéficiaires de contrat ACS")
                        tpAMC = False
                        If tpAMO Then
                            tpAMO = False
                        End If
                        tpforceparparcours = False
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub TPACS_positionnecontratCB(ByVal contrat As String, ByVal routage As String, ByVal wsnapmut As DAO.Recordset, ByVal forcagetopm As Boolean)
        ' Option 0 or forcagetopm routes the contract in coordinated third-party mode with routing
        ' RO. Option 1 keeps the caller's routing and turns coordinated mode off.
        If optionTPACS = 0 Or forcagetopm Then 'on ne change pas les données AMO de la feuille de soins
            facfse.ident.cc.contrat = RTrim(contrat)
            facfse.ident.cc.aiguillage = "U"
            facfse.ident.cc.modegestion = 1
            facfse.ident.cc.Routage = "RO"
            facfse.ident.tpcoordonne = True
        Else 'optionTPACS = 1 on laisse tout en l'état
            facfse.ident.cc.Routage = routage 'mais on conserve le positionnement AMO
            facfse.ident.tpcoordonne = False
        End If

    End Sub
End Module
