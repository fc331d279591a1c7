Public Module structures_publiques_dmp


    Public Enum etat_dmp
        NonPresent = 0
        Accessible = 1
        Archive = 2
        Supprime = 3
        Obsolete = 4
        Erreur = 5
        AEnvoyer = 6
        Integre = 7
    End Enum
    Public Const appnameiniDMP As String = "DMP"

    ' table du dossier patient d'où vient un document envoyé au DMP
    Public Enum typeDocumentDMP
        Ordonnance = 1
        Courrier = 2
        Correspondance = 3
        VSM = 4
    End Enum

    ' état INS qu'un service DMP simule pour ses essais
    Public Enum EtatIns
        Provisoire = Structures_publiques_services.statutIdentite.Provisoire
        Qualifiee = Structures_publiques_services.statutIdentite.Qualifiee
        Validee = Structures_publiques_services.statutIdentite.Validee
        Recuperee = Structures_publiques_services.statutIdentite.Recuperee
        Douteuse = Structures_publiques_services.statutIdentite.Douteuse
        Fictive = Structures_publiques_services.statutIdentite.Fictive
    End Enum

    ' état du dossier DMP d'un patient, tel que le service le rend au logiciel
    Public Class infosDMPVB
        Public etat As Structures_publiques_services.DMP_PATIENT_ETAT
        Public nirPatient As String = ""
        Public oidNirPatient As String = ""
    End Class


    'constante globale par patient 

    Public oidNirPatient As String = ""

    Public dbaseDMP As DAO.Database
    Public nom As String
    Public nomNaissance As String
    Public prenom As String
    Public nirPatient As String
    Public rang_gemellaire As String
    Public telMobile As String = ""
    Public email As String = ""
    Public paysNaissance As String = ""
    Public villeNaissance As String = ""
    Public codePostalNaissance As String = ""
    Public codeLieuDeNaissance As String = ""

End Module
