' Maps the TLSI_Interface contract onto the host application's objects. Popup calls are forwarded
' to teleservices_librairie, which initialiser_librairie assigns just before it creates this
' class. Patient-file calls go to teleservices_dossier_patient, and the bearer code comes from the
' CodePin of a newly created SaisieCodePorteur.
Imports TLSi_AssertionLibrary

Public Class Interface_TLSI
    Implements TLSI_Interface

    Public Sub AfficherPopUp(message As String, Optional type As PopupErreurType = PopupErreurType.type_erreur, Optional titre As String = "") Implements TLSI_Interface.AfficherPopUp
        teleservices_librairie.afficherPopUp(message, type, titre)
    End Sub

    Public Function AfficherPopUpWithStyle(message As String, Optional type As PopupErreurType = PopupErreurType.type_erreur, Optional style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional titre As String = "") As Integer Implements TLSI_Interface.AfficherPopUpWithStyle
        Return teleservices_librairie.AfficherPopUpWithStyle(message, type, style, titre)
    End Function

    Public Sub chargerInformationsMedecinDeIni() Implements TLSI_Interface.chargerInformationsMedecinDeIni
        ' When no patient-file object is set, the call does nothing instead of raising an error.
        If teleservices_dossier_patient IsNot Nothing Then teleservices_dossier_patient.chargerInformationsMedecinDeIni()
    End Sub

    Public Function demanderSaisieCodePorteur() As String Implements TLSI_Interface.demanderSaisieCodePorteur
        Return (New TLSi_AssertionLibrary.SaisieCodePorteur).CodePin
    End Function

    Public Function LireCPS_DossierPatient() As Boolean Implements TLSI_Interface.LireCPS_DossierPatient
        ' Passes an empty string as the argument and returns its Boolean result unchanged.
        Return teleservices_dossier_patient.LireCPS_DossierPatient("")
    End Function
End Class
