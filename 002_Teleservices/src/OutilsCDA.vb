' Pulls patient identity and attached documents out of received CDA and IHE XDM health messages.
' visualiserCDA finds a message's extracted folder, unpacks nested ZIP archives into temporary
' folders and opens the PDFs, or the XML documents in SUBSET01, with their associated
' applications. getInformationsPatient reads the birth name, first name and birth date from the
' message currently being handled, if there is one. Otherwise it reads them from the header lines,
' choosing a parser from the sender or the subject. Most of those paths end in
' getInformationsPatientStandard, which parses the subject line. Under Option Compare Text, plain
' string comparisons ignore case, so the uppercase tests below pass CompareMethod.Binary.
Option Compare Text
Imports System
Imports System.Diagnostics.Process
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports DMPLibrary.Tools.CDAReader
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.VisualBasic.Compatibility

Public Module OutilsCDA

    ''' <summary>
    ''' Returns a birth date as dd/mm/yyyy. Dates that contain "/" are reformatted as they are. Any
    ''' other input is read as yyyymmdd, and a string shorter than 8 characters throws in Substring.
    ''' </summary>
    Function formatDateDeNaissanceCDA(dateNaissanceCDA As String) As String
        formatDateDeNaissanceCDA = ""
        If dateNaissanceCDA.Contains("/") Then
            ' Both sides are 8-digit yyyymmdd strings, so comparing them as text gives
            ' chronological order. A date that parsed into the future has its century forced to
            ' 19, so a year read as 20yy becomes 19yy.
            If VB6.Format(dateNaissanceCDA, "yyyymmdd") > VB6.Format(Today, "yyyymmdd") Then
                formatDateDeNaissanceCDA = VB6.Format(dateNaissanceCDA, "dd/mm/19yy")
            Else
                formatDateDeNaissanceCDA = VB6.Format(dateNaissanceCDA, "dd/mm/yyyy")
            End If
        Else
            ' For example, "19850312" gives "12/03/1985".
            formatDateDeNaissanceCDA = dateNaissanceCDA.Substring(6, 2) & "/" & dateNaissanceCDA.Substring(4, 2) & "/" & dateNaissanceCDA.Substring(0, 4)
        End If
    End Function


    ''' <summary>
    ''' Returns True when the path is recognized as a received message folder, or as an XDM ZIP
    ''' archive, even if nothing could be opened. It returns False otherwise.
    ''' </summary>
    Function visualiserCDA(ByVal nomFichier As String) As Boolean
        Dim est_IHE_XDM As Boolean = False
        If Path.GetExtension(nomFichier).ToUpper = ".ZIP" Then
            If System.IO.File.Exists(nomFichier) Then
                ' Each ZIP is extracted into one fixed folder under the instance path. The folder
                ' is deleted first because ExtractToDirectory throws if a file already exists
                ' there.
                Dim nomRepDezip As String = CommonServices.cheminInstanceApplication & "/temp/IHE_XDM_ZIP"
                If Directory.Exists(nomRepDezip) Then
                    Directory.Delete(nomRepDezip, True)
                End If
                ZipFile.ExtractToDirectory(nomFichier, nomRepDezip)
                nomFichier = nomRepDezip
                est_IHE_XDM = True
            End If
        End If

        If Not Directory.Exists(nomFichier) Then
            ' A file path is mapped to its extracted folder: a sibling folder with the same name
            ' prefixed by "__".
            nomFichier = Directory.GetParent(nomFichier).FullName & "/__" & Path.GetFileName(nomFichier)
        End If
        If File.Exists(nomFichier & "/Entete.txt") Or est_IHE_XDM Then
            Dim ouvert_PDF As Boolean = False
            ' Only PDFs directly inside the folder are opened here. If none starts, the XDM subset
            ' is tried instead.
            For Each f As String In Directory.GetFiles(nomFichier)
                If Path.GetExtension(f).ToUpper = ".PDF" Then
                    Dim p As New System.Diagnostics.Process()
                    p.StartInfo.FileName = f
                    p.StartInfo.Arguments = ""
                    p.EnableRaisingEvents = False
                    If Not p.Start Then
                        MessageBox.Show("Impossible d'ouvrir le fichier " & f)
                    Else
                        ouvert_PDF = True
                    End If
                End If
            Next
            If Not ouvert_PDF Then
                ' The nested IHE_XDM.ZIP is unpacked only when SUBSET01 is not already on disk, so
                ' a later call reuses the earlier extraction.
                If Not Directory.Exists(nomFichier & "/IHE_XDM/SUBSET01") Then
                    If File.Exists(nomFichier & "/IHE_XDM.ZIP") Then
                        ZipFile.ExtractToDirectory(nomFichier & "/IHE_XDM.ZIP", nomFichier)
                    End If
                End If
                If Directory.Exists(nomFichier & "/IHE_XDM/SUBSET01") Then
                    For Each f As String In Directory.GetFiles(nomFichier & "/IHE_XDM/SUBSET01")
                        ' The metadata and signature files of the XDM subset are skipped, and
                        ' every other file in SUBSET01 is treated as an XML document.
                        If Path.GetFileName(f.ToUpper) <> "METADATA.XML" And Path.GetFileName(f.ToUpper) <> "SIGN.XML" Then
                            Dim xmlF As New XmlDocument
                            ' With no resolver, the XML is loaded without fetching any external
                            ' DTD or entity.
                            xmlF.XmlResolver = Nothing
                            xmlF.Load(f)
                            Dim stylesheet_Present As Boolean = False
                            For Each c_n As XmlNode In xmlF.ChildNodes
                                ' Under Option Compare Text, this processing-instruction name
                                ' matches in any case.
                                If c_n.Name = "xml-stylesheet" Then
                                    stylesheet_Present = True
                                    Exit For
                                End If
                            Next
                            ' Without a top-level xml-stylesheet instruction, the embedded file is
                            ' pulled out of the CDA and opened in place of the XML.
                            If Not stylesheet_Present Then
                                ' The document is copied to a fixed temporary name before it is
                                ' read, and any copy left by an earlier call is replaced.
                                Dim nv_fic As String = structures_publiques_generales.cheminRessourcesApplication & "\temp\DOC00001.XML"
                                If IO.File.Exists(nv_fic) Then
                                    IO.File.Delete(nv_fic)
                                End If
                                IO.File.Copy(f, nv_fic)
                                f = nv_fic
                                Dim fs As New FileStream(f, FileMode.Open)
                                Dim cda As CDAFile
                                ' The stream is closed even if extraction throws, so the temporary
                                ' copy is not left locked.
                                Try
                                    cda = getBinaryFileFromCDA(fs)
                                Finally
                                    fs.Close()
                                End Try
                                ' The output file extension comes from the type recorded in the
                                ' CDA, so the associated application is chosen by document type.
                                Dim nomFichierSortie As String = structures_publiques_generales.cheminRessourcesApplication & "/temp/" & "Fic" & DMPLibrary.ServicesDMP.XDSDocumentBaseService.getExtensionFromType(cda.typeFichier)
                                StreamUtil.ExporterDataDansFichier(cda.contenuFichier, nomFichierSortie)
                                f = nomFichierSortie
                            End If
                            Dim p As New System.Diagnostics.Process()
                            p.StartInfo.FileName = f
                            p.StartInfo.Arguments = ""
                            p.EnableRaisingEvents = False
                            If Not p.Start Then
                                MessageBox.Show("Impossible d'ouvrir le fichier " & f)
                            Else
                                ouvert_PDF = True
                            End If
                        End If
                    Next
                End If
            End If
            visualiserCDA = True
        Else
            visualiserCDA = False
        End If
    End Function

    ''' <summary>
    ''' Parses a subject line of the form "… NAME Firstnames date". Tokens are split on "_" and on
    ''' spaces, and read from the end backwards. The last token is taken as the date if IsDate
    ''' accepts it, or if it is 8 digits that form a valid yyyymmdd date. Otherwise the date is left
    ''' empty and that token stays available as a name part.
    ''' </summary>
    Function getInformationsPatientStandard(ByRef splEntete() As String) As Structures_publiques_services.INDIVIDU_INS
        Dim Nom_Naissance As String = ""
        Dim Prenom As String = ""
        Dim DateNaissance As String = ""
        Dim tbl() As String = splEntete(2).Split(New Char() {"_"c, " "c})
        Dim indice_Tab As Integer = tbl.Length - 1
        DateNaissance = tbl(indice_Tab)
        If Not IsDate(DateNaissance) Then
            If IsNumeric(DateNaissance) And DateNaissance.Length = 8 Then
                Dim dateconv As String = Right(DateNaissance, 2) & "/" & Mid(DateNaissance, 5, 2) & "/" & Left(DateNaissance, 4)
                If IsDate(dateconv) Then
                    DateNaissance = dateconv
                    indice_Tab = indice_Tab - 1
                Else
                    DateNaissance = ""
                End If
            Else
                DateNaissance = ""
            End If
        Else
            indice_Tab = indice_Tab - 1
        End If
        ' For example, "DUPONT_Jean_19850312" gives DUPONT, Jean and 12/03/1985.
        Dim tmp As String = If(indice_Tab >= 0, tbl(indice_Tab), "")

        ' The token just before the date is always taken into the first name. Earlier tokens are
        ' prepended until the next token to the left is entirely uppercase. That token is left in
        ' tmp to start the birth name.
        Do
            indice_Tab = indice_Tab - 1
            If indice_Tab < 0 Then
                Exit Do
            End If
            Prenom = tmp & " " & Prenom
            Prenom = Prenom.Trim()
            tmp = tbl(indice_Tab)
        Loop While StrComp(tmp, tmp.ToUpper, CompareMethod.Binary) <> 0
        ' When the collected tokens were empty, for example from consecutive separators, the
        ' uppercase token becomes the first name instead.
        If indice_Tab >= 0 And Prenom.Length = 0 Then
            indice_Tab = indice_Tab - 1
            Prenom = tmp
        End If
        Prenom = Trim(Prenom)
        If indice_Tab >= 0 Then
            tmp = tbl(indice_Tab)

            ' Consecutive all-uppercase tokens to the left form the birth name. Empty and numeric
            ' tokens also count as uppercase.
            Do
                indice_Tab = indice_Tab - 1
                Nom_Naissance = tmp & " " & Nom_Naissance
                If indice_Tab < 0 Then
                    Exit Do
                End If
                tmp = tbl(indice_Tab)
            Loop While StrComp(tmp, tmp.ToUpper, CompareMethod.Binary) = 0
            Nom_Naissance = Trim(Nom_Naissance)
        Else
            ' If no token is left for a birth name, the first name is used for both fields.
            Nom_Naissance = Prenom
        End If
        Dim Avant_Nom As String = "Document De"
        ' If "Document De" appears after position 0 and fewer than 5 characters remain beyond the
        ' name parts, both names are cleared. For example: subject length 60, "Document De" at 40,
        ' name 6 and first name 4 give 60-6-4-11-2-40 = -3, so both are cleared.
        If splEntete(2).Length > Nom_Naissance.Length + Prenom.Length + 2 + Avant_Nom.Length + 2 Then
            Dim pos_avant_nom As Integer = splEntete(2).IndexOf(Avant_Nom, System.StringComparison.InvariantCultureIgnoreCase)
            If pos_avant_nom > 0 And splEntete(2).Length - Nom_Naissance.Length - Prenom.Length - Avant_Nom.Length - 2 - pos_avant_nom < 5 Then
                Nom_Naissance = ""
                Prenom = ""
            End If
        End If
        Dim result As New Structures_publiques_services.INDIVIDU_INS
        result.nom_naissance = Nom_Naissance
        result.Prenom = Prenom
        result.DateNaissance = DateNaissance
        Return result
    End Function
    ''' <summary>
    ''' splEntete is passed ByRef, and its subject entry is changed in place: line feeds and the
    ''' HNET prefix are removed. The caller sees those changes.
    ''' </summary>
    Function getInformationsPatient(ByRef splEntete() As String) As Structures_publiques_services.INDIVIDU_INS
        Dim Nom_Naissance As String = ""
        Dim Prenom_Naissance As String = ""
        Dim DateNaissance As String = ""
        Dim nom_utilise As String = ""
        Dim Sexe As String = ""
        Dim lieu As String = ""

        ' When a parsed CDA is in progress, its patient fields are used, and they are the only
        ' source of use name, sex and birthplace.
        If Not traiterMessage.CDAEnCours Is Nothing Then
            'récupérer l'entete en passant par la classe du doc...
            Nom_Naissance = traiterMessage.CDAEnCours.patient.nom
            Prenom_Naissance = traiterMessage.CDAEnCours.patient.prenom
            DateNaissance = traiterMessage.CDAEnCours.patient.dateNaissanceStr
            nom_utilise = traiterMessage.CDAEnCours.patient.nomUtilise
            Sexe = traiterMessage.CDAEnCours.patient.sexe
            lieu = fonctionsCommunes.videsinothing(traiterMessage.CDAEnCours.patient.adresseNaissance?.lieuInsee)
        Else
            ' For a patient mailbox whose local part is numeric, the identity is looked up by that
            ' INS. A non-numeric local part falls through and returns empty fields.
            If splEntete(1).ToUpper.Contains("PATIENT.MSSANTE.FR") Then
                Dim tbl() As String = splEntete(1).Split("@")
                If IsNumeric(tbl(0)) Then
                    Dim patient = structures_publiques_generalesVB.teleservices_lib_dmp.getIndividusINSDeINS(tbl(0))
                    patient.prenom = patient.prenoms
                    Return patient
                End If
            Else
                splEntete(2) = splEntete(2).Replace(ChrW(10), "")
                If splEntete(2).Contains("HNET.1/MSG/") Then
                    splEntete(2) = splEntete(2).Replace("HNET.1/MSG/", "")
                    ' Text in front of the XDM marker is cut away only when the marker is past
                    ' position 0. Both branches then parse the subject the same way.
                    Dim indx = splEntete(2).IndexOf("XDM/1.0/DDM+")
                    If indx > 0 Then
                        splEntete(2) = splEntete(2).Substring(indx)
                        Return getInformationsPatientStandard(splEntete)
                    Else
                        Return getInformationsPatientStandard(splEntete)
                    End If
                ElseIf splEntete(1).ToUpper.Contains("@APHP.MSSANTE.FR") Then
                    ' Scans the body lines from index 4 onward for labelled fields. A later match
                    ' overwrites an earlier one.
                    For index As Integer = 4 To splEntete.Length - 1
                        Dim NomPatient As String = "Nom du patient : "
                        Dim EntetePrenomPatient As String = "Prénom du patient"
                        Dim EnteteDateNaissance As String = "Date de naissance :"
                        splEntete(index) = splEntete(index).Replace(ChrW(10), "")
                        ' The length test covers the longest label, 19 characters, so each prefix
                        ' Substring stays in range. Under Option Compare Text, the label matches
                        ' in any case.
                        If splEntete(index).Length >= EnteteDateNaissance.Length Then
                            If splEntete(index).Substring(0, NomPatient.Length) = NomPatient Then
                                Nom_Naissance = splEntete(index).Substring(NomPatient.Length, splEntete(index).Length - NomPatient.Length)
                                ' "=09" is a quoted-printable encoded tab. Literal tabs are
                                ' removed after the loop.
                                Nom_Naissance = Nom_Naissance.Replace("=09", "")
                            ElseIf splEntete(index).Substring(0, EntetePrenomPatient.Length) = EntetePrenomPatient Then
                                Prenom_Naissance = splEntete(index).Substring(EntetePrenomPatient.Length, splEntete(index).Length - EntetePrenomPatient.Length)
                                Prenom_Naissance = Trim(Prenom_Naissance)
                                If Prenom_Naissance.Length > 0 AndAlso Prenom_Naissance(0) = ":" Then
                                    Prenom_Naissance = Prenom_Naissance.Substring(1, Prenom_Naissance.Length - 1)
                                    Prenom_Naissance = Trim(Prenom_Naissance)
                                End If
                                Prenom_Naissance = Prenom_Naissance.Replace("=09", "")
                            ElseIf splEntete(index).Substring(0, EnteteDateNaissance.Length) = EnteteDateNaissance Then
                                DateNaissance = splEntete(index).Substring(EnteteDateNaissance.Length, splEntete(index).Length - EnteteDateNaissance.Length)
                                DateNaissance = DateNaissance.Replace("=09", "")
                            End If
                        End If

                    Next
                    Nom_Naissance = Nom_Naissance.Replace(ChrW(9), "") 'caractere tab
                    Prenom_Naissance = Prenom_Naissance.Replace(ChrW(9), "") 'caractere tab
                    DateNaissance = DateNaissance.Replace(ChrW(9), "") 'caractere tab

                ElseIf splEntete(2).Contains("XDM/1.0/DDM+") Then
                    Return getInformationsPatientStandard(splEntete)
                ElseIf splEntete(1).ToUpper.Contains("@LIFEN.MSSANTE.FR") Or splEntete(1).ToUpper.Contains("NOREPLY_LIFEN@") Then
                    ' The birth name is made of the leading all-uppercase words before the first
                    ' "-", and the first name is the rest. For example, "DUPONT Jean - CR" gives
                    ' DUPONT and Jean. If every word is uppercase, the first name is empty.
                    Dim ObjetMessage() As String = splEntete(2).Split("-")
                    Dim sousEntete As String = ObjetMessage(0).Replace(vbLf, "")
                    Dim tbl() As String = sousEntete.Split(" ")
                    Dim index_Tab As Integer = 0
                    Do
                        If StrComp(tbl(index_Tab).ToUpper, tbl(index_Tab), CompareMethod.Binary) <> 0 Then
                            Exit Do
                        Else
                            Nom_Naissance = Nom_Naissance & " " & tbl(index_Tab)
                        End If
                        index_Tab = index_Tab + 1
                        If index_Tab >= tbl.Length Then
                            Exit Do
                        End If
                    Loop While True
                    Do While index_Tab < tbl.Length
                        Prenom_Naissance = Prenom_Naissance & " " & tbl(index_Tab)
                        index_Tab = index_Tab + 1
                    Loop
                    Nom_Naissance = Trim(Nom_Naissance)
                    Prenom_Naissance = Trim(Prenom_Naissance)
                Else
                    Return getInformationsPatientStandard(splEntete)
                End If
            End If
        End If
        Dim result As New Structures_publiques_services.INDIVIDU_INS
        result.nom_naissance = Nom_Naissance
        result.Prenom = Prenom_Naissance
        result.DateNaissance = DateNaissance
        result.nom_utilise = nom_utilise
        result.sexe = Sexe
        result.LieuNaissance = lieu
        Return result
    End Function

End Module
