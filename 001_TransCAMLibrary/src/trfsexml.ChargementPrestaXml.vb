' Prepares and checks the XML-fed data of a care sheet before billing. razfsexml resets the shared
' patient record, invoice header and line counters to defaults, and controlefsexml validates
' header and line values, reporting each problem through erreurcontrolexml. The three load
' routines copy per-line XML values onto the facfse prestations listed in
' saisiefse(indice).prestfac. saisiefse is indexed from 0, while the matching XML line is
' saisiexml(indice + 1) and a prestation's XML value sits at position indprest + 1. All of this
' state is module-level, so values from a previous sheet remain until razfsexml clears them.
Imports TransCAM_Library.structures_publiques_xml
Imports structures_publiques_cartevitale
Imports structures_publiques_cps
Imports TransCAM_Library.structures_publiques_librairie
Imports TransCAM_Library.interface_entree_generale_librairie
Imports TransCAM_Library.mdetailCCAM
Imports TransCAM_Library.mControlesCCAM

Partial Module trfsexml


    ''' <summary>
    ''' Empties every listed patient field and puts the invoice header back to its defaults: "N"
    ''' flags, False booleans, empty strings, and the current time as the sheet date.
    ''' </summary>
    Public Sub razfsexml()
        With patientnvxml
            .assuresecu = ""
            .assureadherent = ""
            .assureadresse = ""
            .assurecaisse = ""
            .assurecentre = ""
            .assureclesecu = ""
            .assurecp = ""
            .assurefindroits = ""
            .assuregestion = ""
            .assuremutuelle = ""
            .assurenom = ""
            .assureprenom = ""
            .assureregime = ""
            .assureville = ""
            .beneficiaireadresse = ""
            .beneficiairecp = ""
            .beneficiairedatenaissance = ""
            .beneficiairelibellevitale = ""
            .beneficiairenom = ""
            .beneficiaireprenom = ""
            .beneficiairequalite = ""
            .beneficiaireranggem = ""
            .beneficiairetypeimmat = ""
            .beneficiaireville = ""
        End With
        With facxml.ident
            .DateFSE = Now
            ' actserie is True only when option che10 in the tcecini file reads 1; a missing key
            ' yields the default 0, which gives False.
            If (GetPrivateProfileint("options", "che10", 0, tcecini) = 1) Then .actserie = True Else .actserie = False
            ' controlefsexml runs its complementary-date and situation checks only when this mode
            ' equals 2, so the reset to 0 turns them off.
            forcermodeXML = 0

            .aldfse = "N"
            .matfse = "N"
            .accfse = "N"
            .acctfse = "N"
            .dateaccmat = ""
            .cleacct = ""
            .tpamo = "N"      'Type FSE A pour une FSE tiers payant ou N si preuves papier à fournir
            .tpcomp = "N"
            .lieuexec = 0
            .carnetm = ""
            .atnbjours = ""
            .atdatefin = ""
            .datpres = ""
            .idprescripteur = ""
            .idprescription = ""
            .nomprescrip = ""
            .attcmu = False
            .datepj = ""
            .natpj = 0
            .origpj = ""

            .contratcomp = ""
            .codeentente = ""
            .dateentente = ""
            .topcomp = False
            .adhcomp = ""
            .routagecomp = ""
            .domainecomp = ""
            .traitementcomp = ""
            .assurecomp = ""
            .codests = ""
            .debvalidcomp = ""
            .finvalidcomp = ""
            .attestationcomp = False
            .pccomp = False
            .nopccomp = ""
            .entdefcomp = False
            .noacct = ""
            .cleacct = ""
            .regacct = ""
            .caiacct = ""
            .centacct = ""
            .prescsal = False
            .prescspecia = ""
            .desynchro = False
            .DRE = False
            .dressfse = False
            .actionprev = False
            .actenn = False
            .exohorsfact = False
            .stsformule = ""

            ' With no lines counted, the date loop in controlefsexml runs zero times; ReDim to (0)
            ' drops previous XML lines and leaves only the unused index 0.
            nblignesxml = 0
            ReDim saisiexml(0)
            ReDim inddetailxml(0)
            ReDim indprixxml(0)
            facfse.ident.stsFormuleXML = ""
            facfse.ident.attCmuXML = False
            facfse.ident.contratCompXML = ""
        End With
    End Sub

    ''' <summary>
    ''' Logs the message before showing it, then returns normally, so the calling check goes on
    ''' unless it exits by itself.
    ''' </summary>
    Public Sub erreurcontrolexml(ByRef message As String)

        Log(message)
        MsgBox(message)
    End Sub
    ''' <summary>
    ''' Returns -1 only when a line date is invalid; every other problem is reported but leaves the
    ''' result at 0, the default for an unassigned Integer function.
    ''' </summary>
    Public Function controlefsexml() As Integer
        Dim indsai As Integer
        indsai = 0
        ' In mode 2 with complementary third-party payment "O", both validity dates must parse as
        ' dates; each failure is reported separately.
        If (forcermodeXML = "2" And facxml.ident.tpcomp = "O") Then
            If Not IsDate(facxml.ident.debvalidcomp) Then
                erreurcontrolexml("Date début de validité complémentaire invalide " & facxml.ident.debvalidcomp)
            End If
            If Not IsDate(facxml.ident.finvalidcomp) Then
                erreurcontrolexml("Date fin de validité complémentaire invalide " & facxml.ident.finvalidcomp)
            End If
        End If
        ' Forcing routing to "RO" for either CMU contract number happens before the next check, so
        ' such sheets never raise the missing-routing error.
        If (facxml.ident.contratcomp = NO_CONTRAT_CMU) Or (facxml.ident.contratcomp = NO_CONTRAT_CMU_BIS) Then
            facxml.ident.routagecomp = "RO"
        End If
        If (facxml.ident.DRE = True Or facxml.ident.tpcomp = "O") And facxml.ident.routagecomp = "" Then
            erreurcontrolexml("Routage complémentaire absent ")
        End If
        ' In mode 2, an empty or non-numeric situation ends the function at once, returning 0 and
        ' skipping the pathway-indicator and line-date checks below.
        If (forcermodeXML = "2") Then
            If Trim(patientxml.situationssvitale) = "" Then
                erreurcontrolexml("situation absente en sans vitale ")
                Exit Function
            ElseIf Not IsNumeric(patientxml.situationssvitale) Then
                erreurcontrolexml("situation invalide en sans vitale " & patientxml.situationssvitale)
                Exit Function
            ElseIf ((Left(patientxml.situationssvitale, 1) = "0") And (facxml.ident.aldfse = "O")) Then
                erreurcontrolexml("situation invalide si ALD en sans vitale " & patientxml.situationssvitale & " ")
            End If

        End If
        ' The pathway indicator must be one character or empty: empty or a null char passes, "S"
        ' and "H" pass, "O", "D" and "R" pass only when AUTMT is set, and anything else is
        ' reported.
        If Len(facxml.ident.IPS) > 1 Then
            erreurcontrolexml("Indicateur de parcours de soin invalide : " & facxml.ident.IPS)
        Else
            Select Case facxml.ident.IPS
                Case "", vbNullChar
                Case "O", "D", "R"
                    If Not facxml.ident.AUTMT Then
                        erreurcontrolexml("Indicateur de parcours de soin invalide (pas de MT) : " & facxml.ident.IPS)
                    End If
                Case "S", "H"
                Case Else
                    erreurcontrolexml("Indicateur de parcours de soin invalide : " & facxml.ident.IPS)
            End Select
        End If
        ' Lines run from 1 to nblignesxml; the first date that does not parse sets -1 and stops
        ' the loop, so later bad dates go unreported.
        For indsai = 1 To nblignesxml
            If Not IsDate(saisiexml(indsai).datesaisie) Then
                erreurcontrolexml("Date de soin non numérique ... abandon " & saisiexml(indsai).datesaisie)
                controlefsexml = -1
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' For each prestation of line indice that needs prior agreement, sets its agreement code and
    ''' date from the XML line, the invoice header or the configuration.
    ''' </summary>
    Public Sub chargeententexml(ByRef indice)
        Dim indprest As Short
        indprest = 0
        ' Stops at the first zero entry in prestfac or after index 201, so at most 202 prestations
        ' are handled.
        Do
            If saisiefse(indice).prestfac(indprest) = 0 Then
                Exit Do
            End If

            Dim retour As Short
            ' Only a negative result leads to code and date being filled; otherwise the prestation
            ' keeps its current ep and datep.
            retour = controle_entente_prealable(facfse.prest(saisiefse(indice).prestfac(indprest)).presta_Renamed, situcps(situec).Fields(13), facfse.prest(saisiefse(indice).prestfac(indprest)).coefficient)
            If retour < 0 Then
                ' Priority for the code: the line's own XML code, then the header code, then a
                ' value computed from dates and options.
                If saisiexml(indice + 1).codeentente = "" Then
                    If facxml.ident.codeentente <> "" Then
                        facfse.prest(saisiefse(indice).prestfac(indprest)).ep = facxml.ident.codeentente
                    Else
                        Dim varcheep As Boolean
                        varcheep = IsDate(facfse.ident.datpres) And IsDate(saisiefse(indice).datesaisie)
                        ' Option ep5siurgent defaults to 1 when missing, so the date rule applies
                        ' unless it is set to another value.
                        If varcheep And GetPrivateProfileint("options", "ep5siurgent", 1, tcecini) = 1 Then

                            Dim nbj As Short
                            ' Days from prescription to care; a prescription dated two days after
                            ' the care gives -2, which selects code "5", while zero or more gives
                            ' the configured default.
                            nbj = DateDiff(DateInterval.Day, CDate(facfse.ident.datpres), CDate(saisiefse(indice).datesaisie))
                            If nbj < 0 Then
                                facfse.prest(saisiefse(indice).prestfac(indprest)).ep = "5"
                            Else
                                ' The defautcodeep option is formatted as a single digit, so a
                                ' missing key gives "0".
                                facfse.prest(saisiefse(indice).prestfac(indprest)).ep = Format(GetPrivateProfileint("options", "defautcodeep", 0, tcecini), "0")
                            End If
                        Else
                            facfse.prest(saisiefse(indice).prestfac(indprest)).ep = Format(GetPrivateProfileint("options", "defautcodeep", 0, tcecini), "0")
                        End If
                    End If
                Else
                    facfse.prest(saisiefse(indice).prestfac(indprest)).ep = saisiexml(indice + 1).codeentente
                End If
                ' The date follows the same line-then-header priority; when both are empty, datep
                ' is left unchanged.
                If saisiexml(indice + 1).dateentente <> "" Then
                    facfse.prest(saisiefse(indice).prestfac(indprest)).datep = saisiexml(indice + 1).dateentente
                ElseIf facxml.ident.dateentente <> "" Then
                    facfse.prest(saisiefse(indice).prestfac(indprest)).datep = facxml.ident.dateentente
                End If
            End If
            indprest = indprest + 1
            If indprest > 201 Then
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Copies the XML prices of line indice onto its prestations, using the same loop bounds as
    ''' chargeententexml.
    ''' </summary>
    Public Sub chargeprixxml(ByRef indice)
        Dim indprest As Short
        indprest = 0
        Do
            If saisiefse(indice).prestfac(indprest) = 0 Then
                Exit Do
            End If
            ' indprixxml holds how many prices the XML line supplied; with a count of 2, only
            ' prestations 0 and 1 receive prix(1) and prix(2).
            If (indprixxml(indice + 1) > 0) Then
                If indprest < indprixxml(indice + 1) Then
                    ' A zero or negative price keeps the amount already on the prestation.
                    If (saisiexml(indice + 1).prix(indprest + 1) > 0) Then
                        facfse.prest(saisiefse(indice).prestfac(indprest)).montantpaye = saisiexml(indice + 1).prix(indprest + 1)
                    End If
                End If
            End If

            indprest = indprest + 1
            If indprest > 201 Then
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Copies every per-prestation XML field of line indice onto facfse, each bounded by its own
    ''' count array in the same way as the prices, then runs the per-line processing and raises the
    ''' paid amount to the reimbursement base.
    ''' </summary>
    Public Sub chargedetailxml(ByRef indice As Object)
        Dim indprest As Short
        indprest = 0
        Do
            If saisiefse(indice).prestfac(indprest) = 0 Then
                Exit Do
            End If

            If (inddetailxml(indice + 1) > 0) Then
                If indprest < inddetailxml(indice + 1) Then
                    ' A detail rejected by controleprestadetCCAM is shown to the user and stored
                    ' as empty instead of being kept.
                    If controleprestadetCCAM(saisiexml(indice + 1).detail(indprest + 1)) Then
                        facfse.prest(saisiefse(indice).prestfac(indprest)).detaildent = saisiexml(indice + 1).detail(indprest + 1)

                    Else
                        MsgBox("Prestation Détaillée invalide : " & saisiexml(indice + 1).detail(indprest + 1) & " ... supprimée ...")
                        facfse.prest(saisiefse(indice).prestfac(indprest)).detaildent = ""
                    End If
                End If
            End If
            If (indqdxml(indice + 1) > 0) Then
                If indprest < indqdxml(indice + 1) Then
                    ' Unlike prices, qualifier, complement, agreement code, agreement date and
                    ' quantity are copied as they are, including empty or zero values, so they
                    ' override anything chargeententexml set earlier.
                    facfse.prest(saisiefse(indice).prestfac(indprest)).qualifdep = saisiexml(indice + 1).qd(indprest + 1)
                End If
            End If
            If (indcpxml(indice + 1) > 0) Then
                If indprest < indcpxml(indice + 1) Then
                    facfse.prest(saisiefse(indice).prestfac(indprest)).complementp = saisiexml(indice + 1).cp(indprest + 1)
                End If
            End If

            If (indprixxml(indice + 1) > 0) Then
                If indprest < indprixxml(indice + 1) Then
                    If (saisiexml(indice + 1).prix(indprest + 1) > 0) Then
                        facfse.prest(saisiefse(indice).prestfac(indprest)).montantpaye = saisiexml(indice + 1).prix(indprest + 1)
                    End If
                End If
            End If

            If (indepxml(indice + 1) > 0) Then
                If indprest < indepxml(indice + 1) Then
                    facfse.prest(saisiefse(indice).prestfac(indprest)).ep = saisiexml(indice + 1).ep(indprest + 1)
                End If
            End If
            If (inddatepxml(indice + 1) > 0) Then
                If indprest < inddatepxml(indice + 1) Then
                    facfse.prest(saisiefse(indice).prestfac(indprest)).datep = saisiexml(indice + 1).datep(indprest + 1)
                End If
            End If

            If (indqtexml(indice + 1) > 0) Then
                If indprest < indqtexml(indice + 1) Then
                    facfse.prest(saisiefse(indice).prestfac(indprest)).quantite = saisiexml(indice + 1).qte(indprest + 1)
                End If
            End If

            If (indjustxml(indice + 1) > 0) Then
                If indprest < indjustxml(indice + 1) Then
                    ' An empty justification is skipped; otherwise it goes to the CCAM field or
                    ' the general field depending on the prestation type.
                    If saisiexml(indice + 1).just(indprest + 1) <> "" Then
                        If facfse.prest(saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                            facfse.prest(saisiefse(indice).prestfac(indprest)).codjustifCCAM = saisiexml(indice + 1).just(indprest + 1)
                        Else
                            facfse.prest(saisiefse(indice).prestfac(indprest)).codjustif = saisiexml(indice + 1).just(indprest + 1)
                        End If
                    End If
                End If
            End If
            ' Activity, treatment phase, association and exceptional reimbursement are stored only
            ' on CCAM prestations and are ignored for the others.
            If (indactccamxml(indice + 1) > 0) Then
                If indprest < indactccamxml(indice + 1) Then
                    If facfse.prest(saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                        facfse.prest(saisiefse(indice).prestfac(indprest)).activiteCCAM = saisiexml(indice + 1).actccam(indprest + 1)

                    End If

                End If
            End If
            If (indptccamxml(indice + 1) > 0) Then
                If indprest < indptccamxml(indice + 1) Then
                    If facfse.prest(saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                        facfse.prest(saisiefse(indice).prestfac(indprest)).phasetraitementCCAM = saisiexml(indice + 1).ptccam(indprest + 1)

                    End If

                End If
            End If
            If (indassccamxml(indice + 1) > 0) Then
                If indprest < indassccamxml(indice + 1) Then
                    If facfse.prest(saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                        facfse.prest(saisiefse(indice).prestfac(indprest)).associationCCAM = saisiexml(indice + 1).assccam(indprest + 1)

                    End If

                End If
            End If
            If (indreccamxml(indice + 1) > 0) Then
                If indprest < indreccamxml(indice + 1) Then
                    If facfse.prest(saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                        facfse.prest(saisiefse(indice).prestfac(indprest)).remboursementexceptionnelCCAM = saisiexml(indice + 1).reccam(indprest + 1)

                    End If

                End If
            End If
            If (indmodccamxml(indice + 1) > 0) Then
                If indprest < indmodccamxml(indice + 1) Then
                    If facfse.prest(saisiefse(indice).prestfac(indprest)).prestaCCAM Then
                        Dim i As Integer
                        Dim nbmod As Integer
                        ' The modifier string is split one character per slot, so "FU" fills
                        ' modAMO(1) with "F" and modAMO(2) with "U" before CC13 receives the care
                        ' date, the modifiers and 4.
                        nbmod = Len(saisiexml(indice + 1).modCCAM(indprest + 1))
                        For i = 1 To nbmod
                            facfse.prest(saisiefse(indice).prestfac(indprest)).modCCAM.modAMO(i) = Mid(saisiexml(indice + 1).modCCAM(indprest + 1), i, 1)
                        Next
                        CC13(saisiefse(indice).datesaisie, facfse.prest(saisiefse(indice).prestfac(indprest)).modCCAM, 4)

                    End If

                End If
            End If

            ' Called once per prestation inside the loop, always with the same line index, CPS
            ' field 12 and care date.
            BC99_XML(indice, situcps(situec).Fields(12), CDate(saisiefse(indice).datesaisie))
            ' Reads baseremb after BC99_XML has run; a paid amount of 20 against a base of 25
            ' becomes 25, while a higher paid amount is kept.
            If (facfse.prest(saisiefse(indice).prestfac(indprest)).montantpaye < facfse.prest(saisiefse(indice).prestfac(indprest)).baseremb) Then
                facfse.prest(saisiefse(indice).prestfac(indprest)).montantpaye = facfse.prest(saisiefse(indice).prestfac(indprest)).baseremb
            End If



            indprest = indprest + 1

            ' Same 202-prestation limit as the other load routines.
            If indprest > 201 Then
                Exit Do
            End If
        Loop
    End Sub

End Module
