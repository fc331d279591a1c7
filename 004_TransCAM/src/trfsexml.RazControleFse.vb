' Resets and validates the shared invoice-capture state in this module. razfsexml clears the
' patient fields in patientnvxml, restores the facxml.ident flags to their defaults and empties
' the line arrays, so it must run before a new invoice is entered. controlefsexml then checks that
' captured state. Each failed check goes through erreurcontrolexml, which logs and displays the
' message. Option Compare Text makes every string comparison here case-insensitive, so "o" matches
' "O" in the flag tests and the Select Case.
Option Compare Text

Partial Module trfsexml

    'Structure de saisie 

    Public Sub razfsexml()

        patientnvxml.assuresecu = ""
        patientnvxml.assureadherent = ""
        patientnvxml.assureadresse = ""
        patientnvxml.assurecaisse = ""
        patientnvxml.assurecentre = ""
        patientnvxml.assureclesecu = ""
        patientnvxml.assurecp = ""
        patientnvxml.assurefindroits = ""
        patientnvxml.assuregestion = ""
        patientnvxml.assuremutuelle = ""
        patientnvxml.assurenom = ""
        patientnvxml.assureprenom = ""
        patientnvxml.assureregime = ""
        patientnvxml.assureville = ""
        patientnvxml.beneficiaireadresse = ""
        patientnvxml.beneficiairecp = ""
        patientnvxml.beneficiairedatenaissance = ""
        patientnvxml.beneficiairelibellevitale = ""
        patientnvxml.beneficiairenom = ""
        patientnvxml.beneficiaireprenom = ""
        patientnvxml.beneficiairequalite = ""
        patientnvxml.beneficiaireranggem = ""
        patientnvxml.beneficiairetypeimmat = ""
        patientnvxml.beneficiaireville = ""
        ' The FSE date is stamped with the current date and time at reset, not at validation.
        facxml.ident.DateFSE = Now
        ' Series-act mode is read from key "che10" of section "options" in the INI file tcecini,
        ' defaulting to 0. Only a stored value of 1 turns it on.
        If GetPrivateProfileint("options", "che10", 0, tcecini) = 1 Then
            facxml.ident.actserie = True
        Else
            facxml.ident.actserie = False
        End If
        facxml.ident.forcermode = 0
        facxml.ident.aldfse = "N"
        facxml.ident.matfse = "N"
        facxml.ident.accfse = "N"
        facxml.ident.acctfse = "N"
        facxml.ident.dateaccmat = ""
        facxml.ident.cleacct = ""
        facxml.ident.tpamo = "N"
        facxml.ident.tpcomp = "N"
        facxml.ident.lieuexec = 0
        facxml.ident.carnetm = ""
        facxml.ident.atnbjours = ""
        facxml.ident.atdatefin = ""
        facxml.ident.datpres = ""
        facxml.ident.idprescripteur = ""
        facxml.ident.idprescription = ""
        facxml.ident.nomprescrip = ""
        facxml.ident.attcmu = False
        facxml.ident.datepj = ""
        facxml.ident.natpj = 0
        facxml.ident.origpj = ""
        facxml.ident.contratcomp = ""
        facxml.ident.codeentente = ""
        facxml.ident.dateentente = ""
        facxml.ident.topcomp = False
        facxml.ident.adhcomp = ""
        facxml.ident.routagecomp = ""
        facxml.ident.domainecomp = ""
        facxml.ident.traitementcomp = ""
        facxml.ident.assurecomp = ""
        facxml.ident.codests = ""
        facxml.ident.debvalidcomp = ""
        facxml.ident.finvalidcomp = ""
        facxml.ident.attestationcomp = False
        facxml.ident.pccomp = False
        facxml.ident.nopccomp = ""
        facxml.ident.entdefcomp = False
        facxml.ident.noacct = ""
        facxml.ident.cleacct = ""
        facxml.ident.regacct = ""
        facxml.ident.caiacct = ""
        facxml.ident.centacct = ""
        facxml.ident.prescsal = False
        facxml.ident.prescspecia = ""
        facxml.ident.desynchro = False
        facxml.ident.DRE = False
        facxml.ident.dressfse = False
        facxml.ident.actionprev = False
        facxml.ident.actenn = False
        facxml.ident.exohorsfact = False
        facxml.ident.stsformule = ""

        ' The line arrays are used from index 1 up to nblignesxml, so element 0 is never filled.
        ' With the count at 0, the loop in controlefsexml runs no iterations.
        nblignesxml = 0
        ' ReDim without Preserve discards every previously captured line and its detail and price
        ' indexes.
        ReDim saisiexml(0)
        ReDim inddetailxml(0)
        ReDim indprixxml(0)

    End Sub

    ''' <summary>
    ''' The message is written to the log before the modal box appears, so it is recorded even if
    ''' the user dismisses the box.
    ''' </summary>
    Public Sub erreurcontrolexml(ByRef message As String)
        Log(message)

        MsgBox(message)
    End Sub

    ''' <summary>
    ''' Returns -1 only when a line date is invalid. Every other failure is reported but leaves the
    ''' result at its default of zero.
    ''' </summary>
    Public Function controlefsexml() As Integer
        Dim indr As Integer = 0
        Dim i As Integer
        Dim message As String
        Dim acontroler As Char()

        'Facture
        If facxml.ident.forcermode = "2" Then
            If facxml.ident.tpcomp = "O" Then 'TP est une complémentaire TP
                If Not IsDate(facxml.ident.debvalidcomp) Then
                    message = "Date début de validité complémentaire invalide " & facxml.ident.debvalidcomp
                    erreurcontrolexml(message)
                End If
                If Not IsDate(facxml.ident.finvalidcomp) Then
                    message = "Date fin de validité complémentaire invalide " & facxml.ident.finvalidcomp
                    erreurcontrolexml(message)
                End If
            End If
        End If

        ' The CMU contract numbers force routing "RO". This runs before the routing check below,
        ' so those contracts never raise "Routage complémentaire absent".
        If facxml.ident.contratcomp = NO_CONTRAT_CMU Or facxml.ident.contratcomp = NO_CONTRAT_CMU_BIS Then
            facxml.ident.routagecomp = "RO"
        End If

        'Code routage complémentaire
        If facxml.ident.DRE Or facxml.ident.tpcomp = "O" Then
            If facxml.ident.routagecomp = "" Then
                message = "Routage complémentaire absent "
                erreurcontrolexml(message)
            End If
        End If

        'Situation sans vitale
        If facxml.ident.forcermode = "2" Then
            If Trim(patientxml.situationssvitale) = "" Then
                message = "situation absente en sans vitale "
                erreurcontrolexml(message)
                ' Returning here skips the IPS and line checks entirely.
                Exit Function
            ElseIf Not IsNumeric(patientxml.situationssvitale) Then
                message = "situation invalide en sans vitale " & patientxml.situationssvitale
                erreurcontrolexml(message)
                Exit Function
            ElseIf Left(patientxml.situationssvitale, 1) = "0" Then         'Cas des droits ouverts seulement     
                If facxml.ident.aldfse = "O" Then
                    message = "situation invalide si ALD en sans vitale " & patientxml.situationssvitale & " "
                    erreurcontrolexml(message)
                End If
            End If
        End If

        'parcours de soins (IPS)
        If Len(facxml.ident.IPS) > 1 Then
            message = "Indicateur de parcours de soin invalide : " & facxml.ident.IPS
            erreurcontrolexml(message)
        Else
            acontroler = facxml.ident.IPS
            Select Case CStr(acontroler)
                ' An empty indicator or a null character means no pathway indicator and is
                ' accepted.
                Case "", Chr(0)
                Case "O", "D", "R"
                    ' "O", "D" and "R" are valid only when AUTMT is set. For example, "O" with
                    ' AUTMT False raises the "pas de MT" message.
                    If facxml.ident.AUTMT Then
                    Else
                        message = "Indicateur de parcours de soin invalide (pas de MT) : " & facxml.ident.IPS
                        erreurcontrolexml(message)
                    End If
                ' "S" and "H" are accepted without further conditions.
                Case "S"
                Case "H"
                Case Else
                    message = "Indicateur de parcours de soin invalide : " & facxml.ident.IPS
                    erreurcontrolexml(message)
            End Select
        End If

        'Ligne
        For i = 1 To nblignesxml
            ' Lines are scanned from 1, and the first undated line stops the whole check with -1.
            If Not IsDate(saisiexml(i).datesaisie) Then
                message = "Date de soin non numérique ... abandon " & saisiexml(i).datesaisie
                erreurcontrolexml(message)
                controlefsexml = -1
                Exit Function
            End If

        Next

    End Function

End Module
