''' <summary>
''' Accès à la messagerie sécurisée de santé : les pièces jointes d'un envoi et les médecins
''' trouvés dans l'annuaire.
''' </summary>
Public Module accesMSSante

    ' pièce jointe d'un message : son nom et son contenu
    Public Class pieceJointe
        Public nomPiece As String = ""
        Public contenu As Byte()
    End Class

    Public Class adresseMedecin
        Public nom As String = ""
        Public rue As String = ""
        Public cp As String = ""
        Public ville As String = ""
    End Class

    ' médecin trouvé dans l'annuaire, avec ses adresses d'exercice et sa messagerie
    Public Class medecinRecherche
        Public nom As String = ""
        Public prenom As String = ""
        Public mail As String = ""
        Public adresses As New List(Of adresseMedecin)
    End Class

End Module
