' Entry points for two teleservices, the treating-doctor declaration and the reimbursement
' history. Each one first checks the demo mode or licence and the patient selection, and then
' hands off to DMTiService or a modal HRForm. initialiser_librairie has to run first, because it
' sets the shared factory, teleservices_librairie and TLSI_librairie that these services use.
' Option Compare Text makes the string comparisons below case-insensitive.
Option Compare Text

Imports System.IO
Imports LordeRia
Imports TLSi_Interface_WSDL.WSDL_V2

Public Module interface_entree_TLSI

    Public Sub declarationMedecinTraitant(avecAPCV As Boolean)
        Dim identifiant = teleservices_librairie.getIdentifiantPraticienCourant(identtableprat)
        If G_modedemonstration Then
            ' In demo mode, only practitioner identifiers starting with "99" or "00" may continue.
            If Left(identifiant, 2) <> "99" And Left(identifiant, 2) <> "00" Then
                teleservices_librairie.afficherPopUp("Version de démonstration : vous ne pouvez pas accéder à la déclaration médecin traitant.", PopupErreurType.type_erreur, "")
                Exit Sub
            End If
        Else
            ' Outside demo mode, a negative licence-check result blocks access with the same
            ' message.
            If Flic32c_VerifLicence(2, 6, 1, 0) < 0 Then
                teleservices_librairie.afficherPopUp("Version de démonstration : vous ne pouvez pas accéder à la déclaration médecin traitant.", PopupErreurType.type_erreur, "")
                Exit Sub
            End If
        End If
        ' A benec of 0 means no beneficiary is selected, and a Vitale card must also be present.
        If benec = 0 Or vitale_presente = False Then
            teleservices_librairie.afficherPopUp("Choisissez d'abord un patient en lisant sa carte VITALE avant d'accéder à la déclaration médecin traitant", PopupErreurType.type_erreur, "")
            Exit Sub
        End If
        DMTiService.AppelerDMT(bloc1cps.Fields(CPS_NOM), bloc1cps.Fields(CPS_PRENOM), Nothing, avecAPCV)
    End Sub

    Public Sub historiqueDesRemboursements(avecAPCV As Boolean)
        Dim identifiant = teleservices_librairie.getIdentifiantPraticienCourant(identtableprat)
        ' The Vitale card may be absent only when encoursagrement is 1 and the call came through
        ' the APCV path.
        If benec = 0 Or (vitale_presente = False And Not (encoursagrement = 1 And avecAPCV)) Then
            teleservices_librairie.afficherPopUp("Choisissez d'abord un patient en lisant sa carte VITALE avant de demander l'historique", PopupErreurType.type_erreur, "")
            Exit Sub
        End If
        If benec <> 1 Then
            ' The cutoff is today minus 16 years, formatted as fixed-width digits, so the string
            ' comparison orders it like a date. A birth value that sorts below the cutoff means
            ' the beneficiary is older than 16.
            Dim datepourcomp = DateAdd(DateInterval.Year, -16, Now).ToString("yyyyMMdd0000")
            If VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE) < datepourcomp Then
                teleservices_librairie.afficherPopUp("Bénéficiaire invalide pour accès à l'historique" & vbCrLf & "Accès réservé au propriétaire de la carte et aux moins de 16 ans", PopupErreurType.type_erreur, "")
                Exit Sub
            End If
        End If

        Dim nCaracteres As Integer
        Dim instance_transcam = Space(255)
        ' Reads into a 255-space buffer and returns the number of characters copied, which is 0
        ' when the key is absent or empty.
        nCaracteres = GetPrivateProfileString("general", "instanceTranscam", "", instance_transcam, 255, tcecini)

        If nCaracteres = 0 Then
            ' Generates and stores a GUID on first use, so later calls reuse the same instance
            ' identifier.
            instance_transcam = Guid.NewGuid().ToString()
            WritePrivateProfileString("general", "instanceTranscam", instance_transcam, tcecini)
        Else
            ' Trims the buffer to the characters actually read.
            instance_transcam = Left(instance_transcam, nCaracteres)
        End If
        ' Major and minor are each padded to two digits, so version 3.7 gives "0307".
        Dim identifiant_referent As String = String.Concat(My.Application.Info.Version.Major.ToString.PadLeft(2, "0"c), My.Application.Info.Version.Minor.ToString.PadLeft(2, "0"c))
        If Not Directory.Exists(My.Application.Info.DirectoryPath & "\TLSI\") Then
            Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\TLSI\")
        End If
        Dim fh = New HRForm
        fh.avecAPCV = avecAPCV
        ' The form opens modally, and it is disposed only after it closes.
        fh.ShowDialog()
        fh.Dispose()
    End Sub

#Region "initialisation"

    Public Function initialiser_librairie(interfaceParente As Teleservices_interface) As Boolean
        ' The factory is created only once, so later calls keep the existing one and its APCV
        ' callback.
        If CommonServices.factory Is Nothing Then
            CommonServices.factory = New TLSi_AssertionLibrary.AssertionFactory
            ' Card reads needing APCV go to appelAUTH_APCV with the received value, two Nothing
            ' arguments and both flags False.
            CommonServices.factory.cardReader.lireVitaleAPCV = Sub(dtb) accesAPCV.appelAUTH_APCV(dtb, Nothing, Nothing, False, False)
        End If
        teleservices_librairie = interfaceParente
        TLSI_librairie = New Interface_TLSI
        recupererCheminFisisv32Ini()
        ' The upper-case letters' table that ucasejc reads (the names the services send).
        chgconvc()
        ' The services write their logs there (TLSI/FisiADR.log…).
        Directory.CreateDirectory(Application.StartupPath + "/TLSI")
        ' Every path returns True.
        Return True
    End Function

    Public Function initialiser_acces_dmp(interfaceParente As Teleservice_interface_acces_dmp) As Boolean
        teleservices_lib_dmp = interfaceParente
        Return True
    End Function
#End Region
End Module
