' Authenticates the Vitale application (APCV) and signs invoices with the resulting context.
' appelAUTH_APCV checks the ini switch, keeps the token in _tokenVitale and starts
' ApcvService.AuthentifierAPCV. appel_signatureAPCV builds a FactureAPCV and signs it through
' SignerAPCV. When signing cannot go ahead or is refused, it offers a re-authentication dialog
' that reuses the stored token, then signs once more. Both routines prepare the shared teleservice
' structure for benec and refresh Numerodinstancelps from tcecini before calling the service.
Imports Teleservices.ServiceCommon


Public Module accesAPCV
    ''' <summary>
    ''' Values follow declaration order from 0, so OK is 0 and NombreMaximalDeFactureAtteint is 4;
    ''' appel_signatureAPCV compares result.CodeStatut against these numbers.
    ''' </summary>
    Public Enum CodeStatutSignerVitaleTypeComprehensible
        OK
        ContexteNonValide
        NIR_OD_Incoherent
        MarquageIncoherent
        NombreMaximalDeFactureAtteint
    End Enum

    ''' <summary>
    ''' Holds the token from the last appelAUTH_APCV so that re-authentication inside
    ''' appel_signatureAPCV can run again without asking the caller for it.
    ''' </summary>
    Public _tokenVitale As String = ""


    Public Sub appelAUTH_APCV(tokenVitale As String, Optional parentForm As Form = Nothing, Optional retour_apcv As BasicCallbackMethode = Nothing, Optional sansRetour As Boolean = False, Optional reconnect As Boolean = False)
        ' A missing key defaults to 1, so APCV is refused only when the ini explicitly sets
        ' appel_APCV to 0.
        Dim appel_apcv As Integer = GetPrivateProfileInt("general", "appel_APCV", 1, tcecini)
        If System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\TLSI") = False Then System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\TLSI")
        If appel_apcv = 0 Then
            teleservices_librairie.afficherPopUp("APCV non Activé, veuillez activer l'APCV avec le support technique avant de l'utiliser", PopupErreurType.information)
            Exit Sub
        End If
        _tokenVitale = tokenVitale
        ' Authentication always works on beneficiary 1, and this global is also what
        ' appel_signatureAPCV later passes to InitialiserStructureTeleservice.
        benec = 1
        Dim parametresAPCV As New AppelTeleserviceStructure

        InitialiserServiceDeStructure(ServiceCommon.InitialiserStructureTeleservice(benec, False))
        Numerodinstancelps = getInstanceTransCAM(tcecini)
        ApcvService.AuthentifierAPCV(tokenVitale, sansRetour, reconnect)


    End Sub
    ''' <summary>
    ''' Returns Nothing when there is no result or the user declines the re-authentication dialog.
    ''' Otherwise it returns the SignatureFacture of the last signing attempt, even when that
    ''' attempt ended with a status other than OK.
    ''' </summary>
    Public Function appel_signatureAPCV(dateFac As Date, montantFac As Decimal, montantPaye As Decimal, numeroFac As Integer, numeroAMC As String, donneeFSE As Byte(), donneeDRE As Byte(), prest As List(Of Tuple(Of String, Double, Date))) As SignatureFactureType
        Dim parametresAPCV As New AppelTeleserviceStructure
        Dim fact As FactureAPCV
        Dim result As SignerVitaleRepType = Nothing

        InitialiserServiceDeStructure(ServiceCommon.InitialiserStructureTeleservice(benec, False))
        Numerodinstancelps = getInstanceTransCAM(tcecini)
        fact = New FactureAPCV

        fact.dateFacture = dateFac
        fact.montantFacture = montantFac
        fact.montantPaye = montantPaye
        ' Str puts a leading space before positive numbers, which Trim removes before zero
        ' padding, so 1234 becomes "000001234"; values already longer than nine characters are
        ' kept as they are.
        fact.numeroFacture = Trim(Str(numeroFac)).PadLeft(9, "0"c)
        fact.numeroAMC = numeroAMC
        fact.donneeDRE = donneeDRE
        fact.donneeFSE = donneeFSE
        fact.prest = prest
        Dim reconnect As Boolean = False
        ' Signing is attempted only while a context is stored and its end of validity is still
        ' ahead of the current UTC time, measured in whole seconds. Otherwise the user is asked to
        ' re-authenticate first.
        If lastContextAPCV IsNot Nothing AndAlso DateDiff(DateInterval.Second, DateTime.UtcNow, lastContextAPCV.DateFinValidite) > 0 Then
            result = SignerAPCV(fact)
            If result Is Nothing Then
                If MsgBox("Erreur Inconnue, voulez vous recommencer l'authentification ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then reconnect = True
            Else
                ' Only these two statuses prompt for re-authentication; NIR_OD_Incoherent and
                ' MarquageIncoherent fall through and their result is returned as is.
                If result.CodeStatut = CodeStatutSignerVitaleTypeComprehensible.NombreMaximalDeFactureAtteint Then
                    If MsgBox("Nombre de signatures maximales autorisées atteint, voulez vous recommencer l'authentification ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then reconnect = True
                End If

                If result.CodeStatut = CodeStatutSignerVitaleTypeComprehensible.ContexteNonValide Then
                    If MsgBox("Contexte Non valide, voulez vous recommencer l'authentification ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then reconnect = True
                End If

            End If
        Else
            If MsgBox("Données de l'ApCV périmées, voulez vous recommencer l'authentification ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then reconnect = True
        End If

        ' A second signature is attempted only after the dialog reports success, and its result is
        ' not checked again for the statuses above.
        If reconnect Then
            Dim fenetreAuthentification As FrmAuthentificationAppliCarteVitale
            fenetreAuthentification = New FrmAuthentificationAppliCarteVitale
            fenetreAuthentification.ShowDialog()
            If fenetreAuthentification.succes Then
                ' sansRetour is passed as True here, so this authentication is started without the
                ' caller's usual return handling.
                appelAUTH_APCV(_tokenVitale, , , True)
                result = SignerAPCV(fact)
            Else
                Return Nothing
            End If


        End If

        If result Is Nothing Then Return Nothing


        Return result.SignatureFacture


    End Function

End Module
