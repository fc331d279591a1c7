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
