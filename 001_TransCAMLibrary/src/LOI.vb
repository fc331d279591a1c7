Imports fisisv32
Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports System.IO.Compression

Module LOI
    Dim LOI_NB_JOUR_MAX As Short = 7
    Public serveur_distribution As String = "opposition-loi.sesam-vitale.fr"
    Dim Adresse_distributeur As String = "oppv-loi@opposition.sesam-vitale.rss.fr"
    Dim Adresse_distributeur_cnda As String = "cnda.loi@opposition.cnda.rss.fr"
    Dim bal_opposition As String = "boite-opposition@messagerie.example"
    Dim code_resultat As String = "0"
    Dim donnees_LOI As Byte() = Nothing
    Dim reference_loi_precedente As String = ""
    Dim reference_loi_actuelle As String = ""
    Dim signature_loi As Byte() = Nothing
    Sub charger_LOI()

        Call charger_Fichier_LOI("200804111007.loi", donnees_LOI)
    End Sub
    ''' <summary>
    ''' Reads a list file made of ASCII decimal length fields, each followed by that many bytes: a
    ''' 4-char header length, a 20-char space-padded type, a 2-char version, a 12-char and a 4-char
    ''' field, then, for "DLOI" only, two 12-char references and a length-prefixed block, then an
    ''' 8-char data length and the data, and finally length-prefixed signature and certificate
    ''' bytes. An unknown type returns with donnees_chargees left as it was.
    ''' </summary>
    Sub charger_Fichier_LOI(ByVal pathLoi As String, ByRef donnees_chargees As Byte())
        ' The file is opened before the Try, so a missing file throws without reaching Finally;
        ' once opened, every exit path, including the Exit Sub below, closes it in Finally.
        Dim mon_flux_fichier As FileStream = File.Open(pathLoi, FileMode.Open)
        Try
        Dim mon_lecteur As BinaryReader

        ' The comparison is exact and case-sensitive: "x.loi.gz" is decompressed, "x.loi.GZ" is
        ' read raw.
        If Path.GetExtension(pathLoi) = ".gz" Then
            Dim mon_dezippeur As New GZipStream(mon_flux_fichier, CompressionMode.Decompress)
            mon_lecteur = New BinaryReader(mon_dezippeur)
        Else
            mon_lecteur = New BinaryReader(mon_flux_fichier)
        End If

        ' The digits are ASCII, so each char is one byte and "0042" yields 42; a non-numeric field
        ' makes Convert throw, and the exception leaves through Finally.
        Dim longueur_entete As Integer = Convert.ToInt32(New String(mon_lecteur.ReadChars(4)))

        Dim TypeMsg As Char() = mon_lecteur.ReadChars(20)
        TypeMsg.ToString()
        Dim type_LOI As String
        type_LOI = Trim(New String(TypeMsg))
        Dim type_diff_LOI As Boolean = False

        ' Trim drops the padding, so "DLOI" followed by 16 spaces matches "DLOI".
        If type_LOI = "LOI" Then
            type_diff_LOI = False
        ElseIf type_LOI = "DLOI" Then
            type_diff_LOI = True
        Else
            mon_flux_fichier.Close()
            Exit Sub
        End If


        ' These header fields are read only to move the reader forward; their values are not used
        ' afterwards.
        Dim Version As Integer = Convert.ToInt16(New String(mon_lecteur.ReadChars(2)))
        Dim Millesime As Char() = mon_lecteur.ReadChars(12)
        Millesime.ToString()
        Dim Incremental As Char() = mon_lecteur.ReadChars(4)
        Incremental.ToString()


        ' Only a diff file carries references. Loading a full "LOI" leaves the module-level
        ' references from the last diff untouched.
        If type_diff_LOI Then
            reference_loi_precedente = New String(mon_lecteur.ReadChars(12))
            reference_loi_actuelle = New String(mon_lecteur.ReadChars(12))
            Dim longueur_certificat As Integer = Convert.ToInt32(New String(mon_lecteur.ReadChars(4)))
            signature_loi = mon_lecteur.ReadBytes(longueur_certificat)
        End If
        Dim longueur_fichier As Long = Convert.ToInt64(New String(mon_lecteur.ReadChars(8)))

        ' ReadBytes returns a shorter array, not an error, if the stream ends before
        ' longueur_fichier bytes.
        donnees_chargees = mon_lecteur.ReadBytes(longueur_fichier)

        ' The block length is read only to skip the field; the signature and certificate that
        ' follow carry their own lengths.
        Dim longueur_bloc As Integer = Convert.ToInt32(New String(mon_lecteur.ReadChars(4)))
        Dim controle_signature As Byte()
        Dim controle_certificat As Byte()

        Dim longueur_signature As Integer = Convert.ToInt32(New String(mon_lecteur.ReadChars(4)))
        controle_signature = mon_lecteur.ReadBytes(longueur_signature)
        Dim longueur_certificat1 As Integer = Convert.ToInt32(New String(mon_lecteur.ReadChars(4)))
        controle_certificat = mon_lecteur.ReadBytes(longueur_certificat1)


        ' On a failed check the output becomes Nothing, which verifier_carte_vitale treats as no
        ' list and mettre_a_jour_LOI treats as no update.
        If Not verifier_signature_loi(controle_signature, controle_certificat) Then
            donnees_chargees = Nothing
        End If


        Finally
        mon_flux_fichier.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Builds the certificate from the trailer bytes and returns True only when the first CN
    ''' component of its Subject equals serveur_distribution. If no CN is found, nom_distributeur
    ''' stays empty and the result is False.
    ''' </summary>
    Private Function verifier_signature_loi(ByRef controle_signature As Byte(), ByRef controle_certificat As Byte()) As Boolean
        Dim certificat As New X509Certificate2(controle_certificat)

        Dim date_validite As String = certificat.GetExpirationDateString()
        Dim date_debut_validite As String = certificat.GetEffectiveDateString()
        Dim date_fin_validite_date As Date = CDate(date_validite)
        Dim date_debut_validite_date As Date = CDate(date_debut_validite)

        Dim nom_distributeur As String = ""
        Dim distributeurtrouve As Boolean = False
        Dim tableauDistributeur() As String = certificat.Subject.Split(","c)
        For i As Integer = 0 To tableauDistributeur.Length - 1
            ' A component containing a second '=' splits into three parts and is skipped rather
            ' than matched.
            Dim infosDistributeur() As String = (Trim(tableauDistributeur(i)).Split("="c))
            If infosDistributeur.Length = 2 Then
                If infosDistributeur(0) = "CN" Then

                    nom_distributeur = infosDistributeur(1)
                    distributeurtrouve = True
                    Exit For
                End If
            End If
        Next
        If (nom_distributeur <> serveur_distribution) Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Each card number maps to one bit, least significant first: 19 gives byte 19 \ 8 = 2 and mask
    ''' 1 &lt;&lt; 3 = 8. A clear bit returns False and a set bit returns True. With no list loaded,
    ''' or a byte index past the end, the result is True.
    ''' </summary>
    Function verifier_carte_vitale(ByVal num_serie_vitale As Integer) As Boolean
        Dim position_octet As Integer = num_serie_vitale \ 8
        If donnees_LOI Is Nothing OrElse (position_octet >= donnees_LOI.Length) Then Return True
        If (donnees_LOI(position_octet) And (1 << (num_serie_vitale Mod 8))) = 0 Then
            Return False
        Else
            Return True
        End If

    End Function
    Sub reception_dloi()
        Dim message As String = ""
        Dim code_ret As String = ""

        ' message and code_ret stay local, so nothing received is kept or returned by this Sub.
        Fisisv32.FISISV_INTERNETreceive(bal_opposition, message, code_ret)
    End Sub
    ''' <summary>
    ''' Builds a demande_dLOI XML document from the current time, reference_loi_actuelle,
    ''' bal_opposition and code_resultat, and sends it as text to serveur_distribution.
    ''' </summary>
    Sub envoi_demande_dloi()
        Dim doc As New XmlDocument
        ' A new XmlDocument has no element yet, so nodeRoot is Nothing and InsertBefore places the
        ' declaration as the document's first child.
        Dim nodeRoot As XmlElement = doc.DocumentElement
        Dim declaration As XmlDeclaration = doc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        doc.InsertBefore(declaration, nodeRoot)
        ' creation de la racine
        Dim root As XmlElement = doc.CreateElement(String.Empty, "demande_dLOI", String.Empty)
        doc.AppendChild(root)

        ' date envoi
        Dim date_envoi As XmlElement = doc.CreateElement(String.Empty, "date_envoi", String.Empty)
        ' ToShortDateString follows the current culture, so the date format depends on the
        ' machine's settings.
        Dim valeur_date_envoi As XmlText = doc.CreateTextNode(Date.Today.ToShortDateString())
        date_envoi.AppendChild(valeur_date_envoi)
        root.AppendChild((date_envoi))

        ' heure_envoi
        Dim heure_envoi As XmlElement = doc.CreateElement(String.Empty, "heure_envoi", String.Empty)
        Dim maintenant As Date = Date.Now
        ' Hour and minute are not zero-padded: 9:05 is sent as "9:5".
        Dim valeur_heure_envoi As XmlText = doc.CreateTextNode(maintenant.Hour & ":" & maintenant.Minute)
        heure_envoi.AppendChild(valeur_heure_envoi)
        root.AppendChild((heure_envoi))

        'ref_LOI
        Dim ref_LOI As XmlElement = doc.CreateElement(String.Empty, "ref_LOI", String.Empty)
        Dim valeur_ref_LOI As XmlText = doc.CreateTextNode(reference_loi_actuelle)
        ref_LOI.AppendChild(valeur_ref_LOI)
        root.AppendChild(ref_LOI)

        'bal_LOI
        Dim bal_LOI As XmlElement = doc.CreateElement(String.Empty, "bal_LOI", String.Empty)
        Dim valeur_bal_LOI As XmlText = doc.CreateTextNode(bal_opposition)
        bal_LOI.AppendChild(valeur_bal_LOI)
        root.AppendChild(bal_LOI)

        'code_resultat_incr_prec
        Dim code_resultat_incr_prec As XmlElement = doc.CreateElement(String.Empty, "code_resultat_incr_prec", String.Empty)
        Dim valeur_code_resultat As XmlText = doc.CreateTextNode(code_resultat)
        code_resultat_incr_prec.AppendChild(valeur_code_resultat)
        root.AppendChild(code_resultat_incr_prec)

        Dim stream As New MemoryStream()
        Dim sw As New StreamWriter(stream)
        doc.Save(sw)
        Dim donnees As Byte() = stream.ToArray()
        ' ASCII decoding turns any byte above 127 into '?'.
        Dim donnees_chars As Char() = System.Text.Encoding.ASCII.GetChars(donnees)
        Dim donneesTexte As String = New String(donnees_chars)

        Dim typeMsg As String = "DEMANDE/dLOI"
        ' The sender identifier is resolved from the concatenation of fields 2 and 3 of bloc1cps.
        Dim Adresse_compostage As String = bloc1cps.Fields(2) & bloc1cps.Fields(3)

        Fisisv32.FISISV_INTERNETsend(RSS.RecupRSSid(Adresse_compostage), serveur_distribution, "dLOI/compostage", typeMsg, donneesTexte)
    End Sub
    ''' <summary>
    ''' Applies a diff by XORing it byte by byte onto the loaded list, so a full list must be loaded
    ''' first. The shorter array is padded with zeros; for example, a list byte 0b1010 with a diff
    ''' byte 0b0110 gives 0b1100, and a 3-byte list with a 5-byte diff gives 5 bytes.
    ''' </summary>
    Sub mettre_a_jour_LOI()
        If donnees_LOI Is Nothing Then
            MessageBox.Show("Erreur, pas de LOI chargée!")
            Exit Sub
        End If
        Dim chemin_loi = "200804111007.loi"
        Dim chemin_diff_loi = "190001011000_200804101001.dloi"
        Dim donnees_diff_loi As Byte() = Nothing
        charger_Fichier_LOI(chemin_diff_loi, donnees_diff_loi)
        If donnees_diff_loi IsNot Nothing Then
            Dim longueur_fichier As Long = Math.Max(donnees_LOI.Length, donnees_diff_loi.Length)
            Dim nouvelle_loi As Byte() = New Byte(longueur_fichier - 1) {}
            For i As Long = 0 To longueur_fichier - 1
                Dim octet_loi As Byte = If(i < donnees_LOI.Length, donnees_LOI(i), CByte(0))
                Dim octet_diff As Byte = If(i < donnees_diff_loi.Length, donnees_diff_loi(i), CByte(0))
                nouvelle_loi(i) = octet_loi Xor octet_diff
            Next
            ' The result is written from offset 0 of the existing file. donnees_LOI is replaced
            ' only after the write returns, so an exception during writing leaves the in-memory
            ' list unchanged.
            Dim flux As FileStream = File.Open(chemin_loi, FileMode.Open)
            flux.Write(nouvelle_loi, 0, nouvelle_loi.Length)
            flux.Close()
            donnees_LOI = nouvelle_loi
        End If

    End Sub


End Module
