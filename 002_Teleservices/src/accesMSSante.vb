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

    ''' <summary>
    ''' Le patient courant du logiciel hôte comme destinataire (nom, prénom, adresse) ; l'appelant y
    ''' met son adresse de messagerie.
    ''' </summary>
    Public Function getDestinataireFromPatientCourant() As DMPLibrary.Tools.CDAReader.annuaireSante
        Dim patient As structures_publiques_cartevitale.donnpatass = teleservices_librairie.getInfosPatientCourant()
        Dim dest As New DMPLibrary.Tools.CDAReader.annuaireSante
        If patient IsNot Nothing Then
            dest.nom = fonctionsCommunes.videsinothing(patient.nom)
            dest.prenom = fonctionsCommunes.videsinothing(patient.prenom)
            dest.rue = fonctionsCommunes.videsinothing(patient.adresse)
            dest.cp = fonctionsCommunes.videsinothing(patient.cp)
            dest.ville = fonctionsCommunes.videsinothing(patient.ville)
            dest.adresse = Trim(dest.rue & " " & dest.cp & " " & dest.ville)
        End If
        Return dest
    End Function

    ''' <summary>
    ''' Les adresses de messagerie sécurisée d'un professionnel, par son identifiant national (RPPS).
    ''' </summary>
    Public Function rechercherMailsMedecinParId(identifiantNational As String) As List(Of DMPLibrary.Tools.CDAReader.annuaireSante)
        Return rechercherAnnuaire("(&(uid=" & echapperLDAP(identifiantNational) & ")(mail=*))")
    End Function

    ''' <summary>
    ''' Les professionnels de l'annuaire dont le nom complet commence par « nom prénom ».
    ''' </summary>
    Public Function rechercherMedecin(nomPrenom As String) As List(Of DMPLibrary.Tools.CDAReader.annuaireSante)
        Return rechercherAnnuaire("(cn=" & echapperLDAP(Trim(nomPrenom)) & "*)")
    End Function

    ''' <summary>
    ''' Recherche dans l'annuaire national des professionnels de santé, sur le serveur LDAP que la
    ''' configuration MSSanté nomme ([MsSante] annuaireLDAP) ; sans serveur configuré, rien n'est
    ''' trouvé. Chaque entrée donne nom, prénom, identifiant national, adresse et messagerie.
    ''' </summary>
    Public Function rechercherAnnuaire(filtre As String) As List(Of DMPLibrary.Tools.CDAReader.annuaireSante)
        Dim liste As New List(Of DMPLibrary.Tools.CDAReader.annuaireSante)
        Dim serveur As String = Space(255)
        Dim l As Integer = GetPrivateProfileString("MsSante", "annuaireLDAP", "", serveur, 255, teleservices_dossier_patient.getConfigIniMsSante())
        serveur = Left(serveur, l)
        If serveur.Length = 0 Then Return liste
        ' le serveur (hôte:port), sans base de recherche : celle que le serveur donne par défaut
        Dim racine As New System.DirectoryServices.DirectoryEntry("LDAP://" & serveur)
        Try
            racine.AuthenticationType = System.DirectoryServices.AuthenticationTypes.Anonymous
            Dim requete As New System.DirectoryServices.DirectorySearcher(racine, filtre)
            requete.SearchScope = System.DirectoryServices.SearchScope.Subtree
            For Each entree As System.DirectoryServices.SearchResult In requete.FindAll()
                Dim ps As New DMPLibrary.Tools.CDAReader.annuaireSante
                ps.nom = valeurLDAP(entree, "sn")
                ps.prenom = valeurLDAP(entree, "givenName")
                ps.IdentificationNationalePP = valeurLDAP(entree, "uid")
                ps.mailMsSante = valeurLDAP(entree, "mail")
                ps.rue = valeurLDAP(entree, "street")
                ps.cp = valeurLDAP(entree, "postalCode")
                ps.ville = valeurLDAP(entree, "l")
                ps.adresse = Trim(ps.rue & " " & ps.cp & " " & ps.ville)
                ps.tel = valeurLDAP(entree, "telephoneNumber")
                ps.raisonSociale = valeurLDAP(entree, "o")
                ps.specialite = valeurLDAP(entree, "title")
                liste.Add(ps)
            Next
        Catch ex As Exception
            OutilsCommunication.Log("annuaire : " & ex.Message)
        Finally
            racine.Dispose()
        End Try
        Return liste
    End Function

    Private Function valeurLDAP(entree As System.DirectoryServices.SearchResult, attribut As String) As String
        If entree.Properties.Contains(attribut) AndAlso entree.Properties(attribut).Count > 0 Then Return CStr(entree.Properties(attribut)(0))
        Return ""
    End Function

    ' une valeur dans un filtre LDAP : les caractères spéciaux en \xx
    Public Function echapperLDAP(valeur As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In fonctionsCommunes.videsinothing(valeur)
            If "*()\".IndexOf(c) >= 0 OrElse c = ChrW(0) Then sb.Append("\" & AscW(c).ToString("x2")) Else sb.Append(c)
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Envoie par la messagerie sécurisée du praticien (serveur SMTP lu dans fisisv32.ini ou rss.ini)
    ''' le message HTML et ses pièces jointes : en réponse au message messageIdOrigine quand il est
    ''' donné, avec demande d'accusé de lecture et priorité haute quand elles sont demandées.
    ''' </summary>
    Public Function envoyerPJVersMsSante(numMedecin As Integer, typeDocument As String, destinataire As String, objet As String, piecesJointes As List(Of pieceJointe), accuseDeReception As Boolean, corpsHtml As String, messageIdOrigine As String, prioritaire As Boolean) As Boolean
        SMTPUtil.initialiserClientSMTPDeFISISV32_Ini()
        Dim appel As New SMTPUtil.appelSmtpStructure
        appel.adresseDestinataire = destinataire
        appel.sujetMessage = objet
        appel.bodyMessage = corpsHtml
        appel.bodyhtml = True
        appel.typeFichier = fonctionsCommunes.videsinothing(typeDocument)
        appel.piecesJointes = piecesJointes
        appel.accuseDeReception = accuseDeReception
        If fonctionsCommunes.videsinothing(messageIdOrigine).Length > 0 Then
            appel.enTetes("In-Reply-To") = messageIdOrigine
            appel.enTetes("References") = messageIdOrigine
        End If
        If prioritaire Then
            appel.enTetes("Importance") = "high"
            appel.enTetes("X-Priority") = "1"
        End If
        Return SMTPUtil.envoyerSMTP(appel)
    End Function


End Module
