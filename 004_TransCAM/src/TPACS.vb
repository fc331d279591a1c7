' Classifies a beneficiary's complementary cover as contract letter A, B or C and drives
' third-party payment from that result. The letter comes from the beneficiary's AMO service code
' ("12", "13" or "14") in VITALE.benef, or else from matching the contract number returned by
' nocontratcomp against NO_CONTRAT_ACS_A/B/C. determinecontratACS stores the outcome in
' facfse.ident, and determineTPACS later reads it to set the Formsoin payment boxes, sharing the
' tpforceparparcours flag. The display and positioning routines branch on optionTPACS. Option
' Compare Text makes every "=" string test here case-insensitive.
Option Compare Text
Imports DAO
Module TPACS
    ''' <summary>
    ''' A value of 0 selects the fixed-contract path in TPACS_AffichecontratCB and
    ''' TPACS_positionnecontratCB; any other value clears the fields or passes the routing through.
    ''' </summary>
    Public optionTPACS As Short

    ''' <summary>
    ''' The service code wins over the contract number: code "12" with a contract equal to
    ''' NO_CONTRAT_ACS_C still gives "A". The result is "" when neither test matches, for example
    ''' code "11" with an unrelated contract.
    ''' </summary>
    Public Function estcontratcompACS_general(ByVal code_service_AMO As String, ByVal no_contrat_complementaire As String) As String
        estcontratcompACS_general = ""

        If code_service_AMO = "12" Then
            estcontratcompACS_general = "A"
        Else
            If code_service_AMO = "13" Then
                estcontratcompACS_general = "B"
            Else
                If code_service_AMO = "14" Then
                    estcontratcompACS_general = "C"
                Else
                    If no_contrat_complementaire = NO_CONTRAT_ACS_A Then
                        estcontratcompACS_general = "A"
                    Else
                        If no_contrat_complementaire = NO_CONTRAT_ACS_B Then
                            estcontratcompACS_general = "B"
                        Else
                            If no_contrat_complementaire = NO_CONTRAT_ACS_C Then
                                estcontratcompACS_general = "C"
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the contract number as of date_de_reference_AMO, so the result follows the same
    ''' precedence as estcontratcompACS_general.
    ''' </summary>
    Public Function estcontratcompACS(ByVal indbenef As Short) As String
        Dim code_service_AMO As String
        Dim no_contrat_complementaire As String

        code_service_AMO = VITALE.benef(indbenef).Fields(VITALE_SERVICE_AMO)
        no_contrat_complementaire = nocontratcomp(indbenef, VITALE.benef(indbenef).Fields(VITALE_COMPL_MUTUELLE), date_de_reference_AMO)
        estcontratcompACS = estcontratcompACS_general(code_service_AMO, no_contrat_complementaire)
    End Function

    ''' <summary>
    ''' ACS is reset first, so a beneficiary matching no branch ends with ACS False, but the other
    ''' ident fields keep any earlier values. Code "11" or check5checked sets ACS with an empty
    ''' letter, which determineTPACS treats as having no complementary box. Only code "12" fills the
    ''' cc contract, routing and management mode. Code "13" sets only typecontrat "92". The
    ''' remaining branches set just the letter and topcmu.
    ''' </summary>
    Public Sub determinecontratACS(ByVal indbenef As Short, Optional ByVal check5checked As Boolean = False)
        facfse.ident.ACS = False
        If VITALE.benef(indbenef).Fields(VITALE_SERVICE_AMO) = "11" Or check5checked Then
            facfse.ident.ACS = True
            facfse.ident.ACScontratTPI = ""
        Else
            If VITALE.benef(indbenef).Fields(VITALE_SERVICE_AMO) = "12" Then
                facfse.ident.ACS = True
                facfse.ident.ACScontratTPI = "A"
                facfse.ident.topcmu = True
                facfse.ident.cc.modegestion = 1
                facfse.ident.cc.typecontrat = "91"
                facfse.ident.cc.contrat = NO_CONTRAT_ACS_A
                facfse.ident.cc.Routage = "RO"
            Else
                If VITALE.benef(indbenef).Fields(VITALE_SERVICE_AMO) = "13" Then
                    facfse.ident.ACS = True
                    facfse.ident.ACScontratTPI = "B"
                    facfse.ident.topcmu = True
                    facfse.ident.cc.typecontrat = "92"
                Else
                    If VITALE.benef(indbenef).Fields(VITALE_SERVICE_AMO) = "14" Then
                        facfse.ident.ACS = True
                        facfse.ident.ACScontratTPI = "C"
                        facfse.ident.topcmu = True
                    Else
                        ' This is reached only when check5checked is False and the service code is
                        ' not 11 to 14. The contract number is then compared with each constant in
                        ' turn.
                        If nocontratcomp(indbenef, VITALE.benef(indbenef).Fields(VITALE_COMPL_MUTUELLE), date_de_reference_AMO) = NO_CONTRAT_ACS_A Then
                            facfse.ident.ACS = True
                            facfse.ident.ACScontratTPI = "A"
                            facfse.ident.topcmu = True
                        Else
                            If nocontratcomp(indbenef, VITALE.benef(indbenef).Fields(VITALE_COMPL_MUTUELLE), date_de_reference_AMO) = NO_CONTRAT_ACS_B Then
                                facfse.ident.ACS = True
                                facfse.ident.ACScontratTPI = "B"
                                facfse.ident.topcmu = True
                            Else
                                If nocontratcomp(indbenef, VITALE.benef(indbenef).Fields(VITALE_COMPL_MUTUELLE), date_de_reference_AMO) = NO_CONTRAT_ACS_C Then
                                    facfse.ident.ACS = True
                                    facfse.ident.ACScontratTPI = "C"
                                    facfse.ident.topcmu = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless facfse.ident.ACS is set, so determinecontratACS must run first. Inside
    ''' the care pathway, tpamo is forced on and tpforceparparcours records that the box was forced.
    ''' tpcomp is checked as well only when a contract letter exists.
    ''' </summary>
    Public Sub determineTPACS()
        If facfse.ident.ACS Then
            If choixparcoursfait() And Not horsparcours() Then
                If Not Formsoin.tpamo.Checked Then
                    Formsoin.tpamo.Checked = True
                    tpforceparparcours = True
                End If
                If facfse.ident.ACScontratTPI <> "" Then
                    If Not Formsoin.tpcomp.Checked Then
                        Formsoin.tpcomp.Checked = True
                    End If
                End If
            End If
            ' Unchecking happens only for boxes this routine forced. If the pathway turns out to
            ' be outside, both boxes are cleared with one message and the flag is reset. If tpamo
            ' was already checked by the user, the flag was never set, so nothing is undone.
            If tpforceparparcours Then
                If choixparcoursfait() And horsparcours() Then
                    If Formsoin.tpcomp.Checked Or Formsoin.tpamo.Checked Then
                        If Formsoin.tpcomp.Checked Then
                            MsgBox("Pas de Tiers payant hors parcours pour les bénéficiaires de contrat ACS")
                            Formsoin.tpcomp.Checked = False
                            If Formsoin.tpamo.Checked Then
                                Formsoin.tpamo.Checked = False
                            End If
                            tpforceparparcours = False
                        Else
                            If Formsoin.tpamo.Checked Then
                                MsgBox("Pas de Tiers payant hors parcours pour les bénéficiaires de contrat ACS")
                                Formsoin.tpamo.Checked = False
                                tpforceparparcours = False
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' When seulementtexte is True, only the two captions change. A type other than "A", "B" or "C"
    ''' leaves Text2 and contratcarte unchanged. The service start and end dates are formatted by
    ''' cvdatejjmmaaaa.
    ''' </summary>
    Public Sub TPACS_AffichecontratCB(ByVal f As choixbenvit, ByVal ind As Short, ByVal type As String, Optional ByVal seulementtexte As Boolean = False)
        f.LabCMU.Text = "TPI ACS Contrat " & type
        f.Frame2.Text = "TPI ACS Contrat " & type

        If Not seulementtexte Then
            If optionTPACS = 0 Then
                f.Frame2.Visible = True

                facfse.ident.mutuelleforcee = False
                f.Text3.Text = "RO"
                Select Case type
                    Case "A"
                        f.Text2.Text = NO_CONTRAT_ACS_A
                        contratcarte = NO_CONTRAT_ACS_A
                    Case "B"
                        f.Text2.Text = NO_CONTRAT_ACS_B
                        contratcarte = NO_CONTRAT_ACS_B
                    Case "C"
                        f.Text2.Text = NO_CONTRAT_ACS_C
                        contratcarte = NO_CONTRAT_ACS_C
                    Case Else
                End Select
                f.Text1.Text = ""
                f.Text7.Text = ""
                f.Text10.Text = "U"
                f.Text8.Text = cvdatejjmmaaaa(VITALE.benef(ind).Fields(VITALE_DEBUT_SERVICE_AMO))
                f.Text9.Text = cvdatejjmmaaaa(VITALE.benef(ind).Fields(VITALE_FIN_SERVICE_AMO))
            Else
                ' With a non-zero optionTPACS, the contract fields are emptied and the frame is
                ' hidden instead of being filled.
                f.Text1.Text = ""
                f.Text7.Text = ""
                f.Text3.Text = ""
                f.Text4.Text = ""
                f.Text5.Text = ""
                f.Text6.Text = ""
                f.Frame2.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' forcagetopm applies the fixed ACS values even when optionTPACS is non-zero. These are the
    ''' right-trimmed contract, aiguillage "U", modegestion 1, routing "RO" and coordinated
    ''' third-party payment. Otherwise only the given routage is stored and tpcoordonne is cleared,
    ''' so the existing cc contract stays as it was.
    ''' </summary>
    Public Sub TPACS_positionnecontratCB(ByVal contrat As String, ByVal routage As String, ByVal wsnapmut As Recordset, ByVal forcagetopm As Boolean)
        If optionTPACS = 0 Or forcagetopm Then
            facfse.ident.cc.contrat = RTrim(contrat)
            facfse.ident.cc.aiguillage = "U"
            facfse.ident.cc.modegestion = 1
            facfse.ident.cc.Routage = "RO"
            facfse.ident.tpcoordonne = True
        Else
            facfse.ident.cc.Routage = routage
            facfse.ident.tpcoordonne = False
        End If
    End Sub
End Module
