Imports System.Threading
Imports System.Xml
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
''' <summary>
''' Finds the updates that apply to this install and applies them on request. rechercherMaj starts a
''' background thread. That thread loads the descriptor XML from the update server into
''' listeDescription, keeps in listeApplicables the entries that pass majApplicable, and then
''' marshals a callback onto the caller's form with Invoke. appliquerMaj dispatches on the entry's
''' type. File, CD and program packages are downloaded on their own thread, then saved, unpacked or
''' launched by retourChargerFichier. NGAP files are run line by line as calls on majbaseref, and
''' CCAM files are saved as table_v2.srt. Each success adds a HistoriqueMAJ row, which makes
''' majApplicable reject that type and version afterwards.
''' </summary>
Public Module mAssistantMaj
#Region "Déclaration"
#Region "Enumetaration"
    ''' <summary>
    ''' Built from the XML "type" attribute by an exact, case-sensitive match in getTypeMajFromXML;
    ''' any other text gives INCONNU, and chargerFichierMaj drops those entries.
    ''' </summary>
    Public Enum typeMaj
        Fichiers
        NGAP
        CCAM
        CD
        Logiciel
        INCONNU
    End Enum
    ''' <summary>
    ''' The numeric values act as ascending thresholds in getPriorite, so their order matters.
    ''' </summary>
    Public Enum tPriorite
        Mineure = 10
        Intermediaire = 20
        Majeure = 30
        Critique = 40
    End Enum
#End Region
#Region "Déclaration des structures"
    ''' <summary>
    ''' One Maj element of the descriptor, filled attribute by attribute in chargerFichierMaj;
    ''' attributes that are absent become empty strings unless a default is given there.
    ''' </summary>
    Public Class descriptionMaj
        Public type As typeMaj
        Public titre As String = ""
        Public description As String = ""
        Public logicielConcerne As String
        ''' <summary>
        ''' Range text handed to majbaseref.getListeSpecialites; the list it returns must contain
        ''' the CPS specialty. It is "1-99" when the attribute is missing.
        ''' </summary>
        Public specialite As String
        Public num_version As String
        Public versionMinLogiciel As String
        Public versionMaxLogiciel As String
        Public priorite As tPriorite
        ''' <summary>
        ''' Resolved to a folder by getInstallPath: a % token, an absolute path, or a path relative
        ''' to the application folder.
        ''' </summary>
        Public destination As String
        ''' <summary>
        ''' Relative to the server's Maj/ folder, or to the server root when it starts with ../ or
        ''' ..\ (see getUrlFichier).
        ''' </summary>
        Public cheminFichier As String
        ''' <summary>
        ''' Content-Length of the remote file for Fichiers, CD and Logiciel entries; 0 for NGAP and
        ''' CCAM.
        ''' </summary>
        Public taille As Long
    End Class
#End Region
#Region "Déclaration des procédures et fonctions"
    ''' <summary>
    ''' Makes one HTTP request per file-type entry while the descriptor is loading, so a missing
    ''' remote file fails the whole load.
    ''' </summary>
    Private Function getSizeMaj(desc As descriptionMaj) As Long
        If desc.type = typeMaj.CD Or desc.type = typeMaj.Logiciel Or desc.type = typeMaj.Fichiers Then
            Return getFileSize(getUrlFichier(desc))
        End If
        Return 0
    End Function
    Private Function getTypeMajFromXML(valXML As String) As typeMaj
        Select Case valXML
            Case "Logiciel" : Return typeMaj.Logiciel
            Case "Fichiers" : Return typeMaj.Fichiers
            Case "NGAP" : Return typeMaj.NGAP
            Case "CCAM" : Return typeMaj.CCAM
            Case "CD" : Return typeMaj.CD
            Case Else : Return typeMaj.INCONNU
        End Select
    End Function
    ''' <summary>
    ''' Reverse mapping used when writing HistoriqueMAJ; CD, Logiciel and every other value are
    ''' written as "Fichiers".
    ''' </summary>
    Private Function getTypeStringMajFromType(valType As typeMaj) As String
        Select Case valType
            Case typeMaj.Fichiers, typeMaj.Logiciel : Return "Fichiers"
            Case typeMaj.NGAP : Return "NGAP"
            Case typeMaj.CCAM : Return "CCAM"
            Case Else : Return "Fichiers"
        End Select
    End Function
    ''' <summary>
    ''' Returns the first level whose value is at least the number. Enum.GetValues lists them in
    ''' ascending order 10, 20, 30, 40, so 15 gives Intermediaire, 10 gives Mineure, and anything
    ''' above 40 falls through to Intermediaire. Non-numeric text throws FormatException, which
    ''' fails the whole load in chargerFichierMaj.
    ''' </summary>
    Private Function getPriorite(valXML As String) As tPriorite
        If valXML = "" Then Return tPriorite.Intermediaire
        Dim xPrior As Integer = Convert.ToInt32(valXML)
        For Each prior As tPriorite In [Enum].GetValues(GetType(tPriorite))
            If xPrior <= prior Then Return CType(prior, tPriorite)
        Next
        Return tPriorite.Intermediaire
    End Function



    ''' <summary>
    ''' Rebuilt on each search thread; the caller reads it in the callback, and appliquerMaj removes
    ''' each entry it applies successfully.
    ''' </summary>
    Public listeApplicables As List(Of descriptionMaj)
    ''' <summary>
    ''' True when the descriptor could not be loaded or parsed.
    ''' </summary>
    Public erreurMaj As Boolean
    Public questionMajPosee As Boolean
    ''' <summary>
    ''' Lets optional XML attributes fall back to an empty string instead of throwing on a missing
    ''' attribute.
    ''' </summary>
    Public Function videSiNothingAtt(ByVal att As XmlAttribute) As String
        If att Is Nothing Then Return ""
        Return att.Value
    End Function
    ''' <summary>
    ''' Every recognized entry from the last load, before filtering by majApplicable.
    ''' </summary>
    Private listeDescription As List(Of descriptionMaj)
    ' Si le service est inaccessible page de mise à jour,
    ' Si il n'y a pas de fichier xml associé,
    ' Si le fichier xml est vide,
    ' Si le fichier xml n'est pas valide
    ' Retour false
    Private Function chargerFichierMaj() As Boolean
        ' Any failure returns False: network or HTTP error, malformed XML, a missing type or num
        ' attribute, a bad priority, or a failed size request. listeDescription then holds only
        ' the entries added before the failure.
        Try
            listeDescription = New List(Of descriptionMaj)
            ' Chargement du fichier XML de description
            Dim resXML As HttpWebResponse = WebRequest.Create("http://www.serveur-maj.example/Maj/mainMaj.xml").GetResponse()
            Dim stream As Stream = resXML.GetResponseStream()
            Dim mem As New MemoryStream
            StreamUtil.CopyTo(stream, mem)
            mem.Position = 0
            Dim data As Byte() = getBytesFromStream(mem)
            Dim strXML As String = Text.Encoding.UTF8.GetString(data)
            Dim xDoc As New XmlDocument
            xDoc.LoadXml(strXML)
            Dim nodes As XmlNodeList = xDoc.ChildNodes()
            ' GetElementsByTagName finds Maj elements at any depth under the root, in document
            ' order.
            nodes = xDoc.DocumentElement.GetElementsByTagName("Maj")

            For Each n As XmlNode In nodes
                Dim desc As New descriptionMaj
                ' Récupération du type de la mise à jour
                ' Si le type n'est reconnu, c'est que le fichier xml a été enrichi
                desc.type = getTypeMajFromXML(n.Attributes("type").Value)
                If desc.type <> typeMaj.INCONNU Then
                    ' Récupération des attributs
                    ' Si l'attribut n'est pas présent dans le fichier XML, affectation des valeurs par défaut

                    ' Récupération du logiciel concerné
                    desc.logicielConcerne = videSiNothingAtt(n.Attributes("logiciel"))

                    ' Récupération de la specialite
                    desc.specialite = videSiNothingAtt(n.Attributes("specialite"))
                    If desc.specialite = "" Then desc.specialite = "1-99"
                    desc.destination = videSiNothingAtt(n.Attributes("destination"))

                    ' Version mini du prog pour la maj
                    desc.versionMinLogiciel = videSiNothingAtt(n.Attributes("versionMin"))

                    ' Version maxi du prog pour la maj
                    desc.versionMaxLogiciel = videSiNothingAtt(n.Attributes("versionMax"))

                    ' Récupération de la version
                    ' Si la version n'est pas présente, fichier invalide
                    desc.num_version = n.Attributes("num").Value

                    ' Récupération de la priorité
                    ' Si elle n'est pas présente, prio intermédiaire par défaut
                    desc.priorite = getPriorite(videSiNothingAtt(n.Attributes("priorite")))

                    ' Récupération du titre
                    desc.titre = videSiNothingAtt(n.Attributes("titre"))

                    ' Récupération de la description
                    desc.description = videSiNothingAtt(n.Attributes("description"))

                    ' Récupération du chemin d'accès au fichier
                    desc.cheminFichier = Trim(n.InnerText)
                    ' VB Trim strips only spaces at the ends, so line breaks and tabs are removed
                    ' separately; for "setup.zip" & vbCrLf the result is "setup.zip".
                    desc.cheminFichier = desc.cheminFichier.Replace(vbCrLf, "")
                    desc.cheminFichier = desc.cheminFichier.Replace(vbLf, "")
                    desc.cheminFichier = desc.cheminFichier.Replace(vbTab, "")

                    ' Récupération de la taille du fichier 
                    desc.taille = getSizeMaj(desc)

                    ' Si le titre est vide prendre le nom du fichier
                    If desc.titre = "" Then desc.titre = desc.cheminFichier

                    ' Ajout dans la liste
                    listeDescription.Add(desc)
                End If
            Next
            mem.Close()
            resXML.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ' Transformation du numéro de version en valeur de comparaison
    Private Function getLongVersion(version As String) As Long
        Dim vers As String = ""
        Dim numeros As String() = version.Split(".")
        For i As Integer = 0 To numeros.Count - 1
            ' Si le rang i < 2
            If i < 2 And numeros.Count > 1 Then
                vers &= numeros(i).PadLeft(2, "0")
            Else
                vers &= numeros(i)
            End If
        Next
        ' Right padding lines the value up with versionCourrante in majApplicable, whose last part
        ' is five digits.
        vers = vers.PadRight(9, "0")
        getLongVersion = Convert.ToInt64(vers)
    End Function
    ' Vérifie si la maj est applicable dans cette bdd
    ' La maj est applicable:
    '   si elle n'a pas déjà été effectuée
    '       ET
    '   si la spécialité de la maj ou * correspond à la spécialité de la bdd
    '       ET
    '   si la version actuelle du logiciel entre la version min déclarée pour la maj et max déclarée pour la maj
    Private Function majApplicable(desc As descriptionMaj) As Boolean
        ' When situec is 0, nothing is applicable.
        If situec = 0 Then Return False
        ' CInt then CStr normalises the value, so "05" becomes "5" before it is looked up in the
        ' specialty list.
        Dim specialiteCPS As String = CStr(CInt(situcps(situec).Fields(13)))
        Dim listeSpecialiteMaj As List(Of String) = majbaseref.getListeSpecialites(desc.specialite)
        Dim histos As DAO.Recordset = bdd.OpenRecordset("select * from HistoriqueMAJ")
        ' An empty logicielConcerne matches every application; otherwise the name is compared
        ' case-insensitively with nomApplication.
        If listeSpecialiteMaj.Contains(specialiteCPS) AndAlso (desc.logicielConcerne = "" Or desc.logicielConcerne.ToUpper = nomApplication.ToUpper) Then
            Dim versionCourrante As Long = Convert.ToInt64(VB6.Format(My.Application.Info.Version.Major, "00") & VB6.Format(My.Application.Info.Version.Minor, "00") & VB6.Format(My.Application.Info.Version.Revision, "00000"))

            Dim verifVersionMin As Boolean = False
            ' An empty bound is unbounded; both bounds are inclusive.
            If desc.versionMinLogiciel = "" Then
                verifVersionMin = True
            Else
                Dim versionMin As Long = getLongVersion(desc.versionMinLogiciel)
                If versionCourrante >= versionMin Then
                    verifVersionMin = True
                End If
            End If
            If verifVersionMin Then
                Dim verifVersionMax As Boolean = False
                If desc.versionMaxLogiciel = "" Then
                    verifVersionMax = True
                Else
                    Dim versionMax As Long = getLongVersion(desc.versionMaxLogiciel)
                    If versionCourrante <= versionMax Then
                        verifVersionMax = True
                    End If
                End If
                If verifVersionMax Then

                    ' The update is rejected if any history row has the same type, read back
                    ' through getTypeMajFromXML, and exactly the same num text; "1.0" and "1.00"
                    ' count as different versions.
                    If Not histos.EOF Then
                        histos.MoveFirst()
                        While Not histos.EOF
                            If getTypeMajFromXML(videsinull(histos.Fields("TYPE"))) = desc.type Then
                                If videsinull(histos.Fields("Version")) = desc.num_version Then
                                    histos.Close()
                                    Return False
                                End If
                            End If
                            histos.MoveNext()
                        End While
                    End If
                    Return True
                End If
            End If
        End If
        histos.Close()
        Return False
    End Function

    ''' <summary>
    ''' Runs on the form's thread through Invoke; the Boolean passed by synchroniser is not used
    ''' here.
    ''' </summary>
    Private Sub mAssistant_thread_exited_on_form_thread()
        If retourMethode IsNot Nothing Then
            retourMethode()
        End If
    End Sub
    ''' <summary>
    ''' At most one search thread is tracked; rechercherMaj aborts the previous one before starting
    ''' another.
    ''' </summary>
    Private assistantMajThread As Thread = Nothing
    ''' <summary>
    ''' Signature for the download thread's hand-off to retourChargerFichier, called on that
    ''' background thread.
    ''' </summary>
    Delegate Sub StreamParameterCallbackMethode(ByRef param As MemoryStream, destination As String, cheminFichier As String, desc As descriptionMaj)
    Private retourMethode As structures_publiques_librairie.BasicCallbackMethode
    Private retourMethodeMajFichiers As StreamParameterCallbackMethode
    ''' <summary>
    ''' Each download thread is added before it starts and removes itself when it finishes normally.
    ''' </summary>
    Public assistantMajFichierThreads As New List(Of Thread)
    ''' <summary>
    ''' Size of the updates being applied and the part of it done, that ProgressBarPercent shows as a
    ''' percentage (nothing is drawn while the size is 0).
    ''' </summary>
    Public tailleMajTot As Long
    Public etatMajTot As Long
    ''' <summary>
    ''' Without a form nothing is invoked, so the caller is never called back.
    ''' </summary>
    Private assistantMajSynchronizingObject As Form = Nothing

    ''' <summary>
    ''' Invoke blocks the worker thread until the callback returns on the UI thread. Exceptions
    ''' raised by Invoke or by the callback are only logged.
    ''' </summary>
    Private Sub synchroniser(res As Boolean)
        If assistantMajSynchronizingObject IsNot Nothing Then
            Try
                mAssistant_thread_exited_on_form_thread_callback = AddressOf mAssistant_thread_exited_on_form_thread
                assistantMajSynchronizingObject.Invoke(mAssistant_thread_exited_on_form_thread_callback, {res})
            Catch ex As Exception
                interface_entree_generale_librairie.Log(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' After a failed load, the form is notified with False, the loop still runs over whatever
    ''' entries were parsed, and the form is notified again with True; erreurMaj tells the two cases
    ''' apart.
    ''' </summary>
    Private Sub rechercherMajThread()
        listeApplicables = New List(Of descriptionMaj)
        erreurMaj = Not chargerFichierMaj()
        If erreurMaj Then
            synchroniser(False)
        End If
        ' An exception from majApplicable, such as a malformed version string, stops the loop;
        ' entries already accepted stay in listeApplicables.
        Try
            For i As Integer = 0 To listeDescription.Count - 1
                If majApplicable(listeDescription(i)) Then
                    listeApplicables.Add(listeDescription(i))
                End If
            Next
        Catch ex As Exception
            interface_entree_generale_librairie.Log(ex.Message)
        End Try
        synchroniser(True)
    End Sub
    Private mAssistant_thread_exited_on_form_thread_callback As structures_publiques_librairie.BooleanParameterCallbackMethode
    ''' <summary>
    ''' Entry point: stores the callback and the form, replaces any running search, and returns at
    ''' once. Results are read from listeApplicables and erreurMaj when the callback runs.
    ''' </summary>
    Public Sub rechercherMaj(retourMethodeParam As structures_publiques_librairie.BasicCallbackMethode, assistantMajSynchronizingObjectParam As Form)
        Try
            retourMethode = retourMethodeParam
            assistantMajSynchronizingObject = assistantMajSynchronizingObjectParam
            If assistantMajThread IsNot Nothing Then
                assistantMajThread.Abort()
                ' Gives the aborted thread time to unwind before the shared lists are reset by the
                ' new one.
                Thread.Sleep(200)
            End If
            assistantMajThread = New Thread(AddressOf rechercherMajThread)
            ' A background thread does not keep the process alive on exit.
            assistantMajThread.IsBackground = True
            assistantMajThread.Start()
        Catch ex As Exception
            interface_entree_generale_librairie.Log(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hand-off fields set by appliquerMajFichiers just before it starts chargerFichierThread; the
    ''' thread copies them into locals as its first step.
    ''' </summary>
    Private descChargerFichier As descriptionMaj
    Private chargerFichierUrl As String = ""
    Private chargerFichierDestination As String = ""
    Private chargerFichierCheminFichier As String = ""

    ''' <summary>
    ''' Reads the whole response into memory, then gives it to retourMethodeMajFichiers on this same
    ''' thread with the copied destination, file name and entry.
    ''' </summary>
    Private Sub chargerFichierThread()
        Dim url As String = chargerFichierUrl
        Dim destination As String = chargerFichierDestination
        Dim cheminFichier As String = chargerFichierCheminFichier
        Dim desc As descriptionMaj = descChargerFichier
        Dim res As HttpWebResponse = WebRequest.Create(url).GetResponse()
        Dim stream As Stream = res.GetResponseStream()
        Dim mem As New MemoryStream
        StreamUtil.CopyTo(stream, mem)
        If retourMethodeMajFichiers IsNot Nothing Then
            retourMethodeMajFichiers(mem, destination, cheminFichier, desc)
        End If

        ' Libération des ressources
        res.Close()
        assistantMajFichierThreads.Remove(Thread.CurrentThread)
    End Sub
    ''' <summary>
    ''' Only CD and Logiciel entries do anything here; after the user confirms, an external program
    ''' is started and the application is closed. It is called from the download thread, so the
    ''' message boxes come from that thread.
    ''' </summary>
    Private Sub lancerMajFichier(destination As String, cheminFichier As String, descChargerFichierLoc As descriptionMaj)
        Dim folderInstall As String = getInstallPath(destination)

        ' Cas d'une mise à jour de la base CD
        If descChargerFichierLoc.type = typeMaj.CD Then
            If MsgBox("Attention pour faire la mise à jour, " & nomApplication & " va être fermé" & vbCrLf & "Etes vous sûr de vouloir continuer ?", MsgBoxStyle.YesNo) = vbNo Then Return
            Dim procCD As New Process
            procCD.StartInfo.FileName = folderInstall & "\_CDTC2019\fisinet8.exe"
            procCD.StartInfo.Arguments = ""
            procCD.EnableRaisingEvents = False
            ' Démarrage de l'application
            If procCD.Start() Then
                interface_librairie.fermerApplication()
            End If
        ElseIf descChargerFichierLoc.type = typeMaj.Logiciel Then
            If MsgBox("Attention pour faire la mise à jour, " & nomApplication & " va être fermé" & vbCrLf & "Etes vous sûr de vouloir continuer ?", MsgBoxStyle.YesNo) = vbNo Then Return
            Dim MAJ As New Process
            MAJ.StartInfo.FileName = folderInstall & "\" & cheminFichier
            ' Self-extracting .7z.exe packages get "-y -gm2"; any other file is started with no
            ' arguments.
            If Right(cheminFichier, 7) = ".7z.exe" Then
                MAJ.StartInfo.Arguments = "-y -gm2"
            Else
                MAJ.StartInfo.Arguments = ""
            End If
            MAJ.EnableRaisingEvents = False
            ' Démarrage de l'application
            MAJ.Start()
            interface_librairie.fermerApplication()
        End If
    End Sub


#Region "Package d'images disque C"
    ''' <summary>
    ''' Shell folder id used as the fallback in GetlocalappdataDir when LOCALAPPDATA is not set.
    ''' </summary>
    Private Const CSIDL_LOCAL_APPDATA As Integer = &H1C
    Public Function GetSpecialFolderPath(ByVal dossier As Integer, ByVal hwnd As Integer) As String
        Dim Folder As String
        Folder = Space(256)
        SHGetSpecialFolderPath(hwnd, Folder, dossier, 0)
        ' Keeps the text before the first null character that the API wrote into the 256-character
        ' buffer.
        GetSpecialFolderPath = Left$(Folder, InStr(Folder, Chr(0), vbBinaryCompare) - 1)
    End Function
    Public Function GetlocalappdataDir() As String
        Dim ld As String = ""
        Dim sdchaine As String
        Dim icr As Long
        sdchaine = Space(32000)
        ' A return above 0 is taken as the length of the value copied into the buffer; otherwise
        ' the shell folder is used.
        icr = GetEnvironmentVariable("LOCALAPPDATA", sdchaine, 32000)
        If icr > 0 Then
            ld = Left(sdchaine, icr)
        Else
            ld = GetSpecialFolderPath(CSIDL_LOCAL_APPDATA, 0)
        End If
        GetlocalappdataDir = ld
    End Function
    Public Function GetallusersprofileDir() As String
        Dim au As String = ""
        Dim rc As String = ""
        Dim sdchaine As String
        Dim icr As Long
        sdchaine = Space(32000)
        icr = GetEnvironmentVariable("ALLUSERSPROFILE", sdchaine, 32000)
        If icr > 0 Then
            au = Left(sdchaine, icr)
        End If
        rc = ""
        ' au is kept only when Dir$(au) returns an empty string; any non-empty result from Dir$
        ' replaces it with "".
        If Dir$(au) <> rc Then au = rc
        GetallusersprofileDir = au
    End Function
    Public Function GetProgramFilesDir() As String
        GetProgramFilesDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
    End Function

    ''' <summary>
    ''' Replaces a leading % token, matched case-insensitively, with a folder and appends the rest
    ''' of p. For example, "%PROGRAMFILES\App" gives GetProgramFilesDir() &amp; "\App". Without a
    ''' known token, p is returned unchanged. The token lengths 8, 7, 13, 16, 19 and 21 are the
    ''' character counts of the tokens tested.
    ''' </summary>
    Public Function Chemin(ByRef p As Object) As String
        Chemin = p
        If UCase(Left(p, 8)) = "%WINDOWS" Then
            Chemin = GetWindowsDir()
            Chemin = Chemin & Right(p, Len(p) - 8)
        End If
        If UCase(Left(p, 7)) = "%SYSTEM" Then
            Chemin = GetWindowsSystemDir()
            Chemin = Chemin & Right(p, Len(p) - 7)
        End If
        If UCase(Left(p, 13)) = "%PROGRAMFILES" Then
            Chemin = GetProgramFilesDir()
            Chemin = Chemin & Right(p, Len(p) - 13)
        End If
        If UCase(Left(p, 16)) = "%ALLUSERSPROFILE" Then
            Chemin = GetallusersprofileDir()
            Chemin = Chemin & Right(p, Len(p) - 16)
        End If
        If UCase(Left(p, 8)) = "%APPDATA" Then
            Chemin = GetlocalappdataDir()
            Chemin = Chemin & Right(p, Len(p) - 8)
        End If
        Dim ax As Long
        Dim cc As String
        Dim ccc As String
        Dim c2 As String
        Dim c3 As String
        Dim c4 As String
        Dim c5 As Integer
        If UCase(Left(p, 19)) = "%REPERTOIRETABLESRT" Then
            cc = Space(255)
            c2 = "SRT"
            c3 = "RepertoireTable"
            c4 = ""
            c5 = 255   'definition 2005
            ccc = "sesam.ini"
            ' Reads key RepertoireTable of section SRT from sesam.ini with an empty default; ax is
            ' the number of characters copied into cc.
            ax = GetPrivateProfileString(c2, c3, c4, cc, c5, ccc)

            Chemin = Left$(cc, ax)
            Chemin = Chemin & Right(p, Len(p) - 19)
        End If
        If UCase(Left(p, 19)) = "%REPERTOIRETABLESTS" Then
            cc = Space(255)
            c4 = "STS"
            c5 = 255   'definition 2005
            c3 = "RepertoireTable"
            c2 = ""
            ccc = "sesam.ini"
            ' Same lookup for section STS; the argument order is the same as above, only the
            ' variables are swapped.
            ax = GetPrivateProfileString(c4, c3, c2, cc, c5, ccc)

            Chemin = Left$(cc, ax)
            Chemin = Chemin & Right(p, Len(p) - 19)
        End If
        If UCase(Left(p, 21)) = "%REPERTOIREVSTABLESRT" Then
            cc = Space(255)
            c2 = "SRT"
            c3 = "RepertoireTable"
            c4 = ""
            c5 = 255   'definition 2005
            ccc = "sesam.ini"
            ax = GetPrivateProfileString(c2, c3, c4, cc, c5, ccc)
            Chemin = Left$(cc, ax)
            ' Mid(Chemin, 3) drops the drive letter and colon, so "C:\Tables" gives LocalAppData &
            ' "\VirtualStore\Tables" followed by the rest of p.
            Chemin = GetlocalappdataDir() & "\VirtualStore" & Mid(Chemin, 3) & Right(p, Len(p) - 21)
        End If
        If UCase(Left(p, 21)) = "%REPERTOIREVSTABLESTS" Then
            cc = Space(255)
            c4 = "STS"
            c5 = 255   'definition 2005
            c3 = "RepertoireTable"
            c2 = ""
            ccc = "sesam.ini"
            ax = GetPrivateProfileString(c4, c3, c2, cc, c5, ccc)
            Chemin = Left$(cc, ax)
            Chemin = GetlocalappdataDir() & "\VirtualStore" & Mid(Chemin, 3) & Right(p, Len(p) - 21)
        End If
    End Function

    ' Retourne un chemin complet à partir de la destination
    ' à partir de sa clé de registre ou de son emplacement relatif
    Public Function getInstallPath(destination As String) As String
        Dim installFolder As String = ""
        If Strings.Left(destination, 1) = "%" Then
            installFolder = Chemin(destination)
        ElseIf Mid(destination, 2, 1) = ":" Then
            installFolder = destination
        Else
            installFolder = My.Application.Info.DirectoryPath & "\" & destination
        End If
        Return installFolder
    End Function

#End Region


    ' Méthode pour lancer le programme ou l'installeur mis à jour via téléchargement
    Private Sub retourChargerFichier(ByRef mem As MemoryStream, destination As String, cheminFichier As String, desc As descriptionMaj)
        Try
            ' Enregistrement du fichier téléchargé 
            mem.Position = 0
            Dim data As Byte() = getBytesFromStream(mem)
            Dim folderInstall As String = getInstallPath(destination)
            If Not Directory.Exists(folderInstall) Then
                Directory.CreateDirectory(folderInstall)
            End If
            exporterDataDansFichier(data, folderInstall & "\" & cheminFichier)
            mem.Close()

            If Path.GetExtension(cheminFichier) = ".zip" Then
                ' ZipFile.ExtractToDirectory throws when an extracted file already exists, which
                ' ends this method through the Catch.
                ZipFile.ExtractToDirectory(folderInstall & "\" & cheminFichier, folderInstall)
            ElseIf Right(cheminFichier, 7) = ".7z.exe" Then
                Dim MAJ As New Process
                MAJ.StartInfo.FileName = folderInstall & "\" & cheminFichier
                ' The folder is passed to the self-extractor so that it unpacks into the install
                ' folder.
                MAJ.StartInfo.Arguments = "-y -gm2 -InstallPath=" & folderInstall
                MAJ.EnableRaisingEvents = False
                MAJ.Start()
            End If


            ' A downloaded CD package is only saved here; appliquerMajFichiers starts the CD
            ' installer on a later call, once the file exists in the install folder.
            If desc.type <> typeMaj.CD Then
                lancerMajFichier(destination, cheminFichier, desc)
            End If
        Catch ex As Exception
            ' On ne fait rien
        End Try
    End Sub

    ''' <summary>
    ''' "setup.zip" becomes the server's Maj/setup.zip; "../Commun/x.zip" becomes Commun/x.zip at
    ''' the server root.
    ''' </summary>
    Private Function getUrlFichier(desc As descriptionMaj) As String
        Dim cheminFichier As String = desc.cheminFichier
        Dim url As String = "http://www.serveur-maj.example/"
        If Left(cheminFichier, 3) <> "../" And Left(cheminFichier, 3) <> "..\" Then
            url &= "Maj/"
        Else
            cheminFichier = Right(cheminFichier, cheminFichier.Length - 3)
        End If
        url &= cheminFichier
        Return url
    End Function
    ''' <summary>
    ''' Returns True as soon as the download thread is started, so appliquerMaj records the history
    ''' row before the file arrives. A CD package that still has to be downloaded returns False, so
    ''' it stays applicable and unrecorded.
    ''' </summary>
    Private Function appliquerMajFichiers(desc As descriptionMaj) As Boolean
        Try

            Dim destination As String = desc.destination
            Dim cheminFichier As String = desc.cheminFichier

            Dim installFolder As String = getInstallPath(destination)
            ' Récupération de l'url du fichier à télécharger
            chargerFichierUrl = getUrlFichier(desc)


            chargerFichierDestination = destination
            descChargerFichier = desc
            ' Only "/" is split: "sub/setup.zip" is saved as "setup.zip"; backslashes stay in the
            ' name.
            Dim chemin() As String = cheminFichier.Split("/")
            chargerFichierCheminFichier = chemin(chemin.Length - 1)

            ' Must be set before the thread starts, because chargerFichierThread only calls back
            ' when it is set.
            retourMethodeMajFichiers = AddressOf retourChargerFichier

            If desc.type = typeMaj.CD And File.Exists(installFolder & "\" & cheminFichier) Then
                lancerMajFichier(destination, cheminFichier, desc)
            Else
                Try
                    ' Téléchargement des fichiers
                    ' Thread de download
                    Dim charg As New Thread(AddressOf chargerFichierThread)
                    assistantMajFichierThreads.Add(charg)
                    charg.IsBackground = True
                    charg.Start()
                Catch ex As Exception
                    interface_entree_generale_librairie.Log(ex.Message)
                End Try
                If desc.type = typeMaj.CD Then Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Fonction qui analyse les paramètres d'une ligne et les retournent sous forme d'un tableau, fonction des "
    Friend Function getParametres(ligneParametres As String) As String()
        Dim res As New List(Of String)
        Dim trouveTextMode As Boolean = False
        res.Add("")
        For i As Integer = 0 To ligneParametres.Length - 1
            If ligneParametres(i) = "," And Not trouveTextMode Then
                res.Add("")
            ElseIf ligneParametres(i) = """" Then
                trouveTextMode = Not trouveTextMode
            Else
                res(res.Count - 1) &= ligneParametres(i)
            End If
        Next
        Return res.ToArray
    End Function
    ''' <summary>
    ''' Treats a line as name(arg, ...). The text after the first "(" is rejoined without its "("
    ''' characters before being split. An unknown name is ignored and a blank name returns at once.
    ''' Too few arguments throw IndexOutOfRangeException, which stops appliquerMajNGAP at that line.
    ''' </summary>
    Private Function appliquerLigneNGAP(ligne As String) As Boolean
        Dim slignetest As String()
        ' Découpage de la ligne suivant les (, le premier élément contient le nom de la fonction, le reste contient les paramètres


        slignetest = ligne.Split("(")
        Dim nomFonction As String = Trim(slignetest(0))
        If nomFonction.Length = 0 Then Return True
        Dim parametres As String = ""
        For i As Integer = 1 To slignetest.Count - 1
            parametres = parametres & slignetest(i)
        Next
        ' Cleaning trace: `f("C", CSng(23.00))` rejoins as `"C", CSng23.00))`, then the loop below
        ' gives "C" and "23,00".
        Dim p() As String = getParametres(parametres)
        If p.Count > 0 Then
            For i As Integer = 0 To p.Count - 1
                ' The dot becomes a comma in every argument, text included, and CSng and CDate
                ' wrappers are stripped as plain text.
                p(i) = p(i).Replace(".", ",")
                p(i) = p(i).Replace(")", "")
                p(i) = p(i).Replace("CSng", "")
                p(i) = p(i).Replace("CDate", "")
                p(i) = Trim(p(i))
            Next
        End If
        Select Case nomFonction
            Case "supprimerPrestationSaisieActes" : majbaseref.supprimerPrestationSaisieActes(p(0))
            ' The Date conversion follows the current culture's parsing rules.
            Case "nettoyerPrixprestation" : majbaseref.nettoyerPrixprestation(p(0), CType(p(1), Date))
            Case "majbase_majprestation" : majbaseref.majbase_majprestation(p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7), p(8), p(9))
            ' Eight or more arguments select the eight-argument call; otherwise seven are passed.
            Case "majbase_majsaisieactes" : If p.Length > 7 Then majbaseref.majbase_majsaisieactes(p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7)) Else majbaseref.majbase_majsaisieactes(p(0), p(1), p(2), p(3), p(4), p(5), p(6))
            Case "majbase_majprixprest" : majbaseref.majbase_majprixprest(p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7), p(8), p(9), p(10))
            Case "majbase_majprestadiv" : majbaseref.majbase_majprestadiv(p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7), p(8), p(9), p(10), p(11), p(12), p(13), p(14), p(15), p(16))
            Case "majbase_majprestaqual" : majbaseref.majbase_majprestaqual(p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7), p(8), p(9), p(10), p(11), p(12), p(13), p(14), p(15), p(16), p(17), p(18), p(19), p(20), p(21), p(22))
            Case "majbase_majPrixActeListeSpecialites" : majbaseref.majbase_majPrixActeListeSpecialites(p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7), p(8), p(9), p(10))
            Case "majbase_majprestaassListe" : majbaseref.majbase_majprestaassListe(p(0), p(1), p(2), p(3))
            Case "majbase_majCompatibilitePrestation" : majbaseref.majbase_majCompatibilitePrestation(p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7))
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Lines run in file order and the changes are not rolled back. An exception returns False, so
    ''' no history row is written and the entry stays in listeApplicables. The URL is always under
    ''' Maj/, so a ../ prefix is not handled here.
    ''' </summary>
    Private Function appliquerMajNGAP(cheminFichier As String) As Boolean
        Try

            Dim url As String = "http://www.serveur-maj.example/Maj/" & cheminFichier

            Dim res As HttpWebResponse = WebRequest.Create(url).GetResponse()
            Dim stream As Stream = res.GetResponseStream()
            Dim memFichier As New MemoryStream
            StreamUtil.CopyTo(stream, memFichier)

            ' Libération des ressources
            ' 1: lecture du contenu du fichier
            memFichier.Position = 0
            Dim fileContent As Byte() = getBytesFromStream(memFichier)
            ' Splitting on LF alone leaves a trailing CR on each line of a CRLF file.
            Dim contenu As String() = Text.Encoding.UTF8.GetString(fileContent).Split(vbLf)
            For i As Integer = 0 To contenu.Length - 1
                appliquerLigneNGAP(contenu(i))
            Next
            memFichier.Close()
            res.Close()

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Writes the download as table_v2.srt in the application folder, whatever the remote file is
    ''' named.
    ''' </summary>
    Private Function appliquerMajCCAM(cheminFichier As String) As Boolean
        Try
            Dim url As String = "http://www.serveur-maj.example/Maj/" & cheminFichier
            Dim res As HttpWebResponse = WebRequest.Create(url).GetResponse()
            Dim stream As Stream = res.GetResponseStream()
            Dim memFichier As New MemoryStream
            StreamUtil.CopyTo(stream, memFichier)

            ' Libération des ressources
            ' 1: lecture du contenu du fichier
            memFichier.Position = 0
            exporterDataDansFichier(getBytesFromStream(memFichier), My.Application.Info.DirectoryPath & "\table_v2.srt")
            memFichier.Close()
            res.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' INCONNU matches no case and returns False. On success, the entry is removed by reference and
    ''' a HistoriqueMAJ row with the type text and num_version is added; that row is what
    ''' majApplicable later checks.
    ''' </summary>
    Public Function appliquerMaj(desc As descriptionMaj) As Boolean
        Dim res As Boolean = False
        Select Case desc.type
            Case typeMaj.Fichiers, typeMaj.CD, typeMaj.Logiciel : res = appliquerMajFichiers(desc)
            Case typeMaj.NGAP : res = appliquerMajNGAP(desc.cheminFichier)
            Case typeMaj.CCAM : res = appliquerMajCCAM(desc.cheminFichier)
        End Select
        If res Then
            listeApplicables.Remove(desc)
            ' Enregistrement de la mise à jour dans la bdd
            Dim histo As DAO.Recordset = bdd.OpenRecordset("select * from HistoriqueMAJ")
            histo.AddNew()
            histo.Fields("TYPE").Value = getTypeStringMajFromType(desc.type)
            histo.Fields("Version").Value = desc.num_version
            histo.Update()
            histo.Close()
        End If
        Return res
    End Function

    ''' <summary>
    ''' Opening the stream fills ResponseHeaders; without a Content-Length header the ToString call
    ''' throws, failing the descriptor load.
    ''' </summary>
    Private Function getFileSize(ByVal url As String) As Long
        Using ws As New WebClient()
            Using ws.OpenRead(url)
                Return Long.Parse(ws.ResponseHeaders("Content-Length").ToString)
            End Using
        End Using
    End Function
#End Region
#End Region
End Module
