' Runs the library's diagnostic checks and writes every step to the text log named by DiagFichier
' through DiagLog. The checks cover the card-reader software versions and clock, the SMTP and POP3
' mail servers, and the mailbox folders, temporary folder and free disk space. Each Diag function
' starts with a truncating DiagLog call, so a log holds one diagnostic run, and returns True
' unless one of its checks fails. The mail checks share one module-level socket: Connecter opens
' it, SMTPSend writes to it, and SMTPResponse reads it and hands each chunk to traitedata.
' traitedata advances the shared DiagEtat from the reply text, so a caller first sets DiagEtat to
' the state that matches its command and then compares it with the state expected next.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Net.Sockets
Imports System.Net
Imports System.Text

Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms

Module mDiagnostic

    ''' <summary>
    ''' Resolved address and end point of the mail server under test; DiagSMTP and DiagPOP set them
    ''' before Connecter uses ipEndPoint.
    ''' </summary>
    Private ipAddress As IPAddress
    Private ipEndPoint As IPEndPoint
    ''' <summary>
    ''' The one socket shared by Connecter, SMTPSend, SMTPResponse and both mail checks, so only one
    ''' mail diagnostic can run at a time.
    ''' </summary>
    Private ipsocket As Socket
    ''' <summary>
    ''' Reply state machine: a mail check sets it before each command, traitedata moves it forward
    ''' when the reply matches, and an unchanged value means the reply was refused or never arrived.
    ''' </summary>
    Public DiagEtat As Short
    ''' <summary>
    ''' Message count that traitedata reads from a POP3 reply and that DiagPOP uses as the upper
    ''' bound of its RETR loop.
    ''' </summary>
    Public DiagNbMsg As Integer
    Public DiagBuffer As New VB6.FixedLengthString(65000)
    ''' <summary>
    ''' Path of the diagnostic log; it must be set before any DiagLog call, because every check
    ''' writes through it.
    ''' </summary>
    Public DiagFichier As String
    ''' <summary>
    ''' Optional progress callback that CompterFichiers calls with a text for each folder it visits;
    ''' when it is Nothing, no progress is reported.
    ''' </summary>
    Public texteProgressionMethode As Interface_entree_debug.texteProgressionCallbackMethode = Nothing

    ''' <summary>
    ''' Recursively adds the files under p to nbfic and its subfolders to nbdir. Both are running
    ''' totals, so the caller must zero them first. A path that is a file, lists nothing or raises
    ''' an error takes one off nbdir. A top-level call on such a path therefore returns nbdir = -1
    ''' when started at 0.
    ''' </summary>
    Public Sub CompterFichiers(ByRef p As String, ByRef nbfic As Integer, ByRef nbdir As Integer)

        Dim ad As String
        Dim nomfic As String
        Dim tab_sousdir() As String
        Dim nsousdir As Integer
        Dim ib As Integer

        ' Pumps pending window messages and shows the wait cursor, so the interface stays
        ' responsive during a long recursive scan.
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        On Error GoTo L2

        ' Vérifie si p est un fichier
        If System.IO.File.Exists(p) Then
            ' A path that names an existing file, rather than a folder, is backed out of the
            ' folder count here.
            If Not (New System.IO.FileInfo(p).Attributes And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then
                ' Soit p contient un *, soit c'est un fichier
                nbdir = nbdir - 1
                Exit Sub
            End If
        End If

        'Passage du paramètre par valeur pour éviter de modifier le
        'paramètre original
        ad = p

        ' Ajoute un antislash si p n'en est pas terminée
        If Right$(ad, 1) <> "\" Then ad = ad & "\"

        If Not (texteProgressionMethode Is Nothing) Then
            texteProgressionMethode("Comptage des fichier du dossier " & p)
        End If

        ' Première boucle (répertoires)
        nsousdir = 0
        ' The whole listing is first copied into tab_sousdir, because the recursive calls below
        ' issue their own Dir calls, which would restart the enumeration of this folder. Dir with
        ' the Directory attribute also returns plain files. When such a name is recursed on, the
        ' file check above takes back the folder counted for it, so only real folders stay in
        ' nbdir.
        nomfic = Dir(ad, FileAttribute.Directory)
        If Len(nomfic) = 0 Then
            nbdir = nbdir - 1
            Exit Sub
        End If
        ' Each entry except "." and ".." is stored at index 1 upward, and the array is grown by
        ' one slot each time.
        Do While Len(nomfic) > 0
            If nomfic <> "." And nomfic <> ".." Then
                nsousdir = nsousdir + 1
                ReDim Preserve tab_sousdir(nsousdir)
                tab_sousdir(nsousdir) = nomfic
            End If
            nomfic = Dir
        Loop

        ' Worked example: folder A holds one file f and a subfolder B holding two files. Starting
        ' from 0 and 0, B adds 1 to nbdir and 2 to nbfic. f adds 1 to nbdir and the recursion on
        ' it takes 1 back. The file loop for A then adds f, which gives nbfic = 3 and nbdir = 1.
        For ib = 1 To nsousdir
            nbdir = nbdir + 1
            CompterFichiers((ad & tab_sousdir(ib)), nbfic, nbdir)
        Next ib

        ' Deuxième boucle (fichiers)
        nomfic = Dir(ad, FileAttribute.Archive + FileAttribute.ReadOnly + _
            FileAttribute.Hidden + FileAttribute.System)
        ' Counts the entries that the attribute filter just above returns for this folder;
        ' subfolders are not returned by this listing, so folders are only counted by the first
        ' loop.
        Do While Len(nomfic) > 0
            nbfic = nbfic + 1
            nomfic = Dir
        Loop

        Exit Sub

' Any runtime error in the scan, such as an access failure, lands here and takes one off nbdir,
' the same way an unlisted path does.
L2:
        nbdir = nbdir - 1

    End Sub

    ''' <summary>
    ''' Writes msg to the log file, either replacing the file (effacer) or appending to it, and adds
    ''' a line break only when crlf is set. The file number 1 is fixed, so no other file may hold
    ''' number 1 open while the log is written.
    ''' </summary>
    Public Sub DiagLog(ByRef effacer As Boolean, ByRef msg As String, ByRef crlf As Boolean)

        On Error GoTo L0

        ' Output mode truncates the file, which is how each diagnostic starts a fresh log; Append
        ' keeps earlier lines.
        If effacer Then
            FileOpen(1, DiagFichier, OpenMode.Output)
        Else
            FileOpen(1, DiagFichier, OpenMode.Append)
        End If

        If crlf Then
            PrintLine(1, msg)
        Else
            Print(1, msg)
        End If

' Both normal completion and any error pass through this label, so the file is always closed
' before the Sub returns, even when the open or the write failed.
L0:
        FileClose(1)

    End Sub

    ''' <summary>
    ''' Checks the versions of the reader libraries and of the software inside the reader, lists
    ''' each reader configuration block, and compares the reader clock with the computer clock.
    ''' Every failed or impossible check sets the result to False but does not stop the checks that
    ''' follow.
    ''' </summary>
    Public Function DiagLecteur() As Boolean

        Dim res As Short
        Dim ssvbloc As SSVBloc
        Dim param As New VB6.FixedLengthString(32000)
        Dim Nbconfig As Integer
        Dim ss As Integer
        Dim typeres As Short
        Dim nbsousvers As Short
        Dim i1 As Short, i9 As Short
        Dim DiagLecteurTLA As Boolean
        Dim typelecteur As New VB6.FixedLengthString(255)
        Dim DSS As Integer, DGALSS As Integer, DPSS As Integer, DVlecteur As Integer
        Dim DVvitale As Integer
        Dim DVslash3 As Integer
        Dim VersionSSV As Integer, VersionGALSS As Integer, VersionPSS As Integer

        ssvbloc = New SSVBloc
        DiagLecteurTLA = False

        ' Resume Next lets a failure in any external call or conversion fall through to the next
        ' statement, so a partial result is still logged.
        On Error Resume Next

        DiagLecteur = True

        System.Windows.Forms.Application.DoEvents()

        '*********************************************************************************************************
        ' DIAG DES APIs
        '*********************************************************************************************************

        DiagLog(True, ("Vérification du lecteur SESAM-Vitale"), True)

        ' Minimum versions that the library and reader-software checks below compare against; a
        ' value below its minimum is logged as incorrect.
        DSS = 318
        DGALSS = 310
        DPSS = 310
        DVvitale = 210
        DVslash3 = 330

        ' Structure 0, read after the configuration, must come back with type 60. Its first three
        ' fields are then the three library versions. On any failure the versions stay 0, so all
        ' three are later reported as incorrect.
        res = Fisisv32.FISISV_LireConfiguration()

        If res = 0 Then
            param.Value = New String(" ", 32000)
            ' The buffer is filled with 32000 spaces before each call, so the external function
            ' writes into a buffer of the announced size.
            nbsousvers = Fisisv32.FISISV_RecupStruct(0, param.Value, 32000)

            If nbsousvers = 60 Then
                ssvbloc = InterfaceSSV.SSVBuffer2Bloc(param.Value)
                VersionSSV = Val(ssvbloc.Fields(0))
                VersionGALSS = Val(ssvbloc.Fields(1))
                VersionPSS = Val(ssvbloc.Fields(2))
            Else
                DiagLog(False, "     Impossible de vérifier la version des API (erreur " & nbsousvers & ")", True)
                DiagLecteur = False
            End If
        Else
            DiagLog(False, "     Impossible de vérifier la version des API (erreur " & res & ")", True)
            DiagLecteur = False
        End If

        ' This comparison runs even when the configuration could not be read; VersionSSV is then
        ' 0, so the library is logged as incorrect.
        If VersionSSV < DSS Then
            DiagLog(False, "     Bibliothèque SSV : " & VersionSSV & " (Version incorrecte)", True)
            DiagLecteur = False
        Else
            DiagLog(False, "     Bibliothèque SSV : " & VersionSSV & " (OK)", True)
        End If

        If VersionGALSS < DGALSS Then
            DiagLog(False, "     Bibliothèque GALSS : " & VersionGALSS & " (Version incorrecte)", True)
            DiagLecteur = False
        Else
            DiagLog(False, "     Bibliothèque GALSS : " & VersionGALSS & " (OK)", True)
        End If

        If VersionPSS < DPSS Then
            DiagLog(False, "     Bibliothèque PSS : " & VersionPSS & " (Version incorrecte)", True)
            DiagLecteur = False
        Else
            DiagLog(False, "     Bibliothèque PSS : " & VersionPSS & " (OK)", True)
        End If

        '*********************************************************************************************************
        ' DIAG LOGICIEL LECTEUR
        '*********************************************************************************************************

        If res = 0 Then ' cad si diag des apis effectué sans problème
            Nbconfig = 0

            ' Walks the configuration blocks from index 1 for as long as each call returns type
            ' 61; the first other return ends the loop, so Nbconfig is one past the last block
            ' found.
            Do
                Nbconfig = Nbconfig + 1
                param.Value = New String(" ", 32000)

                typeres = Fisisv32.FISISV_RecupStruct(Nbconfig, param.Value, 32000)

                ' Fields 0 to 4 of a block are its header: maker, reader type, serial number,
                ' reader OS and software count. Each software then takes four fields from field 5:
                ' name, version, creation date and checksum.
                If typeres = 61 Then
                    ssvbloc = InterfaceSSV.SSVBuffer2Bloc(param.Value)

                    DiagLog(False, "Constructeur : " & ssvbloc.Fields(0), True)
                    DiagLog(False, "Type de lecteur : " & ssvbloc.Fields(1), True)
                    DiagLog(False, "Numéro de série : " & ssvbloc.Fields(2), True)
                    DiagLog(False, "OS lecteur : " & ssvbloc.Fields(3), True)
                    DiagLog(False, "Nombre de logiciels : " & ssvbloc.Fields(4), True)

                    ' Worked example: with a count of 2, the first software is read from fields 5
                    ' to 8 and the second from fields 9 to 12, since i9 moves forward by 4 on each
                    ' pass.
                    nbsousvers = CShort(Trim(ssvbloc.Fields(4)))
                    i1 = 1
                    i9 = 5

                    ' If the count field does not convert, the error is skipped under Resume Next
                    ' and nbsousvers keeps its earlier value, so the loop may read a different
                    ' number of groups.
                    Do While i1 <= nbsousvers
                        DiagLog(False, "Logiciel numéro " & i1 & " : ", True)
                        DiagLog(False, "     Nom du logiciel : " & ssvbloc.Fields(i9), True)
                        DiagLog(False, "     Numéro de version du logiciel : " & ssvbloc.Fields(i9 + 1), True)
                        DiagLog(False, "     Date de création du logiciel : " & SpecDate(Trim(ssvbloc.Fields(i9 + 2))), True)
                        DiagLog(False, "     Checksum du logiciel : " & ssvbloc.Fields(i9 + 3), True)

                        ' A software whose name contains "TLA" marks the reader as such. The
                        ' version of the last software named "TLA" or "EI96" is the one kept in
                        ' DVlecteur for the checks below.
                        If InStr(ssvbloc.Fields(i9), "TLA") <> 0 Then
                            DiagLecteurTLA = True
                            DVlecteur = Val(ssvbloc.Fields(i9 + 1))
                        End If

                        If InStr(ssvbloc.Fields(i9), "EI96") <> 0 Then
                            DVlecteur = Val(ssvbloc.Fields(i9 + 1))
                        End If

                        i9 = i9 + 4 ' on passe au sous-bloc suivant
                        i1 = i1 + 1
                    Loop

                    DiagLog(False, "**********", True)
                End If

            Loop While typeres = 61

            ' Nbconfig = 1 means the very first call already failed to return type 61, so no
            ' reader block was read at all.
            If Nbconfig = 1 Then
                DiagLog(False, "     Impossible de vérifier la version du logiciel lecteur", True)
                DiagLecteur = False
            End If
        Else
            DiagLog(False, "     Impossible de vérifier la version du logiciel lecteur", True)
            DiagLecteur = False
        End If

        If res = 0 Then
            param.Value = New String(" ", 32000)
            ' Block 1 is read again so the test below can look at the first software name (field
            ' 5) and the software count (field 4) of the first configuration.
            ss = Fisisv32.FISISV_RecupStruct(1, param.Value, 32000)
            If ss = 61 Then ssvbloc = InterfaceSSV.SSVBuffer2Bloc(param.Value)
            ' si le logiciel n'est pas TLA alors on passe ...
            If UCase$(Left(ssvbloc.Fields(5), 3)) <> "TLA" And Val(ssvbloc.Fields(4)) = 1 Then
                If DVlecteur < DVslash3 Then
                    DiagLog(False, "     Logiciel lecteur : " & DVlecteur & " (Version incorrecte)", True)
                    DiagLecteur = False
                Else
                    DiagLog(False, "     Logiciel lecteur : " & DVlecteur & " (OK)", True)
                End If
            Else
                ' DVlecteur stays 0 when no software named "TLA" or "EI96" was found. This case
                ' only logs a request to check the versions by hand and does not set the result to
                ' False.
                If DVlecteur = 0 Then
                    DiagLog(False, "     Logiciel lecteur : impossible de vérifier le logiciel lecteur", True)
                    DiagLog(False, "                        sur un lecteur TLA ou multi-applicatif.", True)
                    DiagLog(False, "                        Vous devez vérifier manuellement les numéros de", True)
                    DiagLog(False, "                        versions des logiciels installés dans le lecteur.", True)
                Else
                    ' Reader software found under a "TLA" name is held to the DVvitale minimum;
                    ' software found only under "EI96" is held to the DVslash3 minimum.
                    If DiagLecteurTLA Then
                        If DVlecteur < DVvitale Then
                            DiagLog(False, "     Logiciel lecteur : " & DVlecteur & " (Version incorrecte)", True)
                            DiagLecteur = False
                        Else
                            DiagLog(False, "     Logiciel lecteur : " & DVlecteur & " (OK)", True)
                        End If
                    Else
                        If DVlecteur < DVslash3 Then
                            DiagLog(False, "     Logiciel lecteur : " & DVlecteur & " (Version incorrecte)", True)
                            DiagLecteur = False
                        Else
                            DiagLog(False, "     Logiciel lecteur : " & DVlecteur & " (OK)", True)
                        End If
                    End If
                End If
            End If

        End If

        '*********************************************************************************************************
        ' dIAG DE LA DATE DU LECTEUR
        '*********************************************************************************************************
        DiagLog(False, "Vérification de la date et de l'heure du lecteur", True)
        ' SpecDate turns the 12-character YYYYMMDDhhnn form into a readable date and time, and the
        ' reader date is expected in the same form.
        DiagLog(False, "     Ordinateur : " & SpecDate(VB6.Format(Now, "YYYYMMDDhhnn")), True)

        res = Fisisv32.FISISV_LireDateLecteur(G_resVitale, typelecteur.Value, 255)
        If res = 0 Then
            DiagLog(False, "     Lecteur : " & SpecDate(Trim$(typelecteur.Value)), True)

            ' Only the first 8 characters, the year, month and day, are compared, so any time of
            ' day on the same calendar day passes and the hour and minute are only shown.
            If Left(typelecteur.Value, 8) <> Left(VB6.Format(Now, "YYYYMMDDhhnn"), 8) Then
                DiagLog(False, "     Il y a trop une trop grande différence entre la date de votre lecteur et la date de votre ordinateur.", True)
                DiagLecteur = False
            Else
                DiagLog(False, "     (OK)", True)
            End If
        Else
            DiagLog(False, "     Impossible de vérifier la date et l'heure du lecteur", True)
            DiagLecteur = False
        End If

    End Function

    ''' <summary>
    ''' Computes a drive's free and total space from the Windows GetDiskFreeSpace call and returns
    ''' its result, nonzero on success. The sizes are returned through the ByRef arguments in three
    ''' units, each rounded from the unit below it.
    ''' </summary>
    Public Function CalculerEspaceLibre(ByRef lettredisque As String, ByRef Klibre As Double, ByRef Mlibre As Double, ByRef Glibre As Double, ByRef Ktotal As Double, ByRef Mtotal As Double, ByRef Gtotal As Double) As Boolean

        Dim disque As String
        Dim secteurparcluster As Integer
        Dim octetsparsecteur As Integer
        Dim nclusterlibre As Integer
        Dim nclustertotal As Integer
        Dim res As Integer

        On Error GoTo L0

        ' Only the first character of lettredisque is used. It becomes a root path such as "D:\",
        ' the form GetDiskFreeSpace expects.
        disque = Left(lettredisque, 1) & ":\"

        ' GetDiskFreeSpace fills sectors per cluster, bytes per sector, free clusters and total
        ' clusters.
        res = GetDiskFreeSpace(disque, secteurparcluster, octetsparsecteur, nclusterlibre, nclustertotal)

        ' Worked example: 512 bytes per sector and 8 sectors per cluster make 4096 bytes per
        ' cluster. Then 262144 free clusters give 4096 × 262144 / 1024 = 1048576 in the K unit,
        ' formatted with no decimals.
        Klibre = VB6.Format(octetsparsecteur * secteurparcluster * (nclusterlibre / 1024), "0")
        Ktotal = VB6.Format(octetsparsecteur * secteurparcluster * (nclustertotal / 1024), "0")

        ' Each larger unit is derived from the already rounded smaller one. In the example,
        ' 1048576 / 1024 gives 1024.00 and then 1.00 in the largest unit.
        Mlibre = VB6.Format((Klibre / 1024), "0.00")
        Mtotal = VB6.Format((Ktotal / 1024), "0.00")

        Glibre = VB6.Format((Mlibre / 1024), "0.00")
        Gtotal = VB6.Format((Mtotal / 1024), "0.00")

        ' The nonzero success value becomes True when it is converted to the Boolean return.
        CalculerEspaceLibre = res
        Exit Function

' Any runtime error returns False and leaves the ByRef sizes as far as they had been filled.
L0:
        CalculerEspaceLibre = 0

    End Function

    ''' <summary>
    ''' Connects the socket to the server's end point. A refused connection is logged, the socket
    ''' closed, and False returned.
    ''' </summary>
    Private Function Connecter(ByVal serveur As String) As Boolean
        ' The connection is tried only once, with the socket and end point that the calling check
        ' has just created.
        Try
            ipsocket.Connect(ipEndPoint)
        Catch ex As Exception
            DiagLog(False, "ERREUR : Impossible de se connecter au serveur " & serveur & vbCrLf & ex.Message, True)
            ipsocket.Close()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Tests the SMTP settings of one account without sending a message. It opens the session,
    ''' optionally sends EHLO and AUTH LOGIN, and then sends MAIL FROM and RCPT TO, checking each
    ''' reply through DiagEtat. Problems are logged and set the result to False, but most of them
    ''' let the test go on so that several can be reported in one run.
    ''' </summary>
    Public Function DiagSMTP(ByRef codeps As String, ByRef cleps As String) As Boolean
        Dim ini As String = ""
        Dim section As String
        Dim keyword As String
        Dim smtpserveur As String
        Dim dfaut As String
        Dim texte As New VB6.FixedLengthString(255)
        Dim retval As Integer
        Dim adresseretour As String
        Dim nomutilisateur As String
        Dim motpasse As String
        Dim prefixeProtocole As String = ""
        Dim i As Integer
        Dim k0 As String
        Dim k1 As String
        Dim k2 As String

        DiagSMTP = True

        ' The protocol selects the settings file and the section prefix. A value other than 1, 2
        ' or 3 leaves both empty.
        Select Case iprotocole
            Case 1
                ini = "rss.ini"
                prefixeProtocole = ""
            Case 2
                ini = "fisisv32.ini"
                prefixeProtocole = ""
            Case 3
                ini = "fisisv32.ini"
                prefixeProtocole = "WS_"
        End Select

        ' Section names are prefix + "0" + codeps + cleps. For example, protocol 3 with codeps
        ' "123" and cleps "4" gives "WS_01234". Protocol 1 falls back to the "8" section when the
        ' "0" section has no SmtpServer.
        If (iprotocole = 1) Then
            ' Pour RSS (ipotocole = 1), il existe un cas particulier, on consulte d'abord le SMTP spécifique, sinon, on prend le SMTP standard
            section = prefixeProtocole + "0" + codeps + cleps
            keyword = "SmtpServer"
            dfaut = ""
            retval = GetPrivateProfileString(section, keyword, dfaut, texte.Value, 255, ini)
            If (retval = 0) Then
                section = prefixeProtocole + "8" + codeps + cleps ' SMTP RNM_SANTE
            End If
        Else
            ' Tous les autres protocoles, sauf RSS
            section = prefixeProtocole + "0" + codeps + cleps
        End If

        ' GetPrivateProfileString returns the number of characters it copied, so Left$ by that
        ' count cuts the value out of the space-padded buffer; an absent key gives an empty
        ' string.
        keyword = "SmtpServer"
        dfaut = ""
        retval = GetPrivateProfileString(section, keyword, dfaut, texte.Value, 255, ini)
        i = retval
        smtpserveur = Left$(texte.Value, i)

        keyword = "MailAddr"
        dfaut = ""
        retval = GetPrivateProfileString(section, keyword, dfaut, texte.Value, 255, ini)
        i = retval
        adresseretour = Left$(texte.Value, i)

        DiagEtat = -1
        DiagLog(True, ("Connexion au serveur : " & smtpserveur), True)

        If Len(Trim$(smtpserveur)) = 0 Then
            DiagLog(False, "ERREUR : serveur non défini", True)
            DiagSMTP = False
            Exit Function
        End If

        Try
            If (Dns.GetHostEntry(smtpserveur) Is Nothing) Then
                DiagLog(False, ("ERREUR : Impossible de se connecter au serveur (non connecte) " & smtpserveur), True)
                DiagSMTP = False
                Exit Function
            End If
        Catch ex As Exception
            DiagLog(False, "ERREUR : Impossible de se connecter au serveur : " + ex.Message + " pour " + smtpserveur, True)
            DiagSMTP = False
            Exit Function
        End Try

        ' The host is resolved a second time and the first address in the list is kept, whatever
        ' its family. The socket below is then built for that family.
        ipAddress = Dns.GetHostEntry(smtpserveur).AddressList(0) ' on prend la 1ère IP
        ' The port comes from the smtpport key of the account section, read from fisisv32.ini even
        ' for protocol 1, with 25 as the default.
        ipEndPoint = New IPEndPoint(ipAddress, GetPrivateProfileint(section, "smtpport", 25, "fisisv32.ini"))

        ipsocket = New Socket(ipAddress.AddressFamily, SocketType.Stream, ProtocolType.Tcp)

        ' Receives give up after 10000 ms, so a silent server makes SMTPResponse fail instead of
        ' blocking the interface.
        ipsocket.ReceiveTimeout = 10000

        If Not Connecter(smtpserveur) Then
            DiagSMTP = False
            Exit Function
        End If

        System.Windows.Forms.Application.DoEvents()

        If Not ipsocket.Connected Then
            DiagLog(False, ("ERREUR : Impossible de se connecter au serveur (non connecte) " & smtpserveur), True)
            DiagSMTP = False
            Exit Function
        End If

        ' DiagEtat was set to -1 before the log was cleared, and traitedata moves any first reply
        ' from -1 to 0. A value other than 0 here therefore means no greeting was received.
        SMTPResponse()

        If (DiagEtat <> 0) Then
            DiagLog(False, ("ERREUR : Impossible de se connecter au serveur " & smtpserveur), True)
            If (ipsocket.Connected) Then
                ipsocket.Shutdown(SocketShutdown.Both)
                ipsocket.Close()
            End If
            DiagSMTP = False
            Exit Function
        End If

        ' The three host names listed here skip this block and are tested with the plain HELO
        ' sequence further down instead.
        If UCase$(smtpserveur) <> "SMTP.SANTE.WANADOO.FR" And UCase$(smtpserveur) <> "SMTP.SANTE.ORANGE.FR" And UCase$(smtpserveur) <> "MFSE.LIBERALIS.ORG" Then

            ' EHLO is sent unless the Internet/EHLO setting is 0. The domain comes from the
            ' section's Domain key and falls back to localhost when the key is empty.
            If (GetPrivateProfileint("Internet", "EHLO", 1, "fisisv32.ini")) Then

                DiagEtat = 10
                texte.Value = Space$(255)
                k0 = "Domain"
                k1 = "localhost"
                k2 = "fisisv32.ini"
                retval = GetPrivateProfileString(section, k0, k1, texte.Value, 255, k2)
                i = retval
                If (i > 0) Then
                    dfaut = Left$(texte.Value, i)
                Else
                    dfaut = "localhost"
                End If
                DiagLog(False, "EHLO " + dfaut, True)

                SMTPSend("EHLO " + dfaut + vbCrLf)

                SMTPResponse()

                ' State 10 moves to 11 only if the EHLO reply mentions DSN. A missing DSN counts
                ' as a failure only when NOTIFY is enabled, because only then does RCPT TO depend
                ' on it.
                If (DiagEtat <> 11) Then
                    If (GetPrivateProfileint("Internet", "NOTIFY", 0, "fisisv32.ini")) Then
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ATTENTION *** Ce serveur ne supporte pas les avis de non remise (DSN - Delivery Status Notification)", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If
                End If
            End If

            ' Checks that the socket is still open before the optional login. A closed socket here
            ' ends the test with False.
            Try
                If (Not ipsocket.Connected) Then
                    DiagSMTP = False
                    ipsocket.Shutdown(SocketShutdown.Both)
                    ipsocket.Close()
                    Exit Function
                End If
            Catch ex As Exception
                ipsocket.Close()
                Exit Function
            End Try

            ' AUTH LOGIN is tried only for protocol 2 with smtplogin set. The expected replies
            ' move DiagEtat from 20 to 21 on the first 334, from 21 to 22 on the second 334, and
            ' from 22 to 23 on 235. Each step sets the state it expects, so one refused step does
            ' not block the checks of the next.
            If (iprotocole = 2) Then
                If (GetPrivateProfileint(section, "smtplogin", 0, ini)) Then
                    DiagEtat = 20
                    DiagLog(False, "AUTH LOGIN", True)
                    SMTPSend("AUTH LOGIN" + vbCrLf)

                    SMTPResponse()

                    If (DiagEtat <> 21) Then
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ATTENTION *** Ce serveur ne supporte pas le login SMTP simple", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If

                    DiagEtat = 21
                    retval = GetPrivateProfileString(section, "Smtpuser", "", texte.Value, 255, ini)
                    i = retval
                    nomutilisateur = Left$(texte.Value, i)
                    ' The log shows the stored user name passed through Base64Decode, while the
                    ' socket receives the stored value unchanged; the password is masked in the
                    ' log.
                    DiagLog(False, Base64Decode(nomutilisateur), True)
                    SMTPSend(nomutilisateur + vbCrLf)

                    SMTPResponse()

                    If (DiagEtat <> 22) Then
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ATTENTION *** Ce serveur ne supporte pas le login SMTP simple", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If

                    DiagEtat = 22
                    retval = GetPrivateProfileString(section, "Smtppassword", "", texte.Value, 255, ini)
                    i = retval
                    motpasse = Left$(texte.Value, i)
                    DiagLog(False, "********", True)

                    SMTPSend(motpasse + vbCrLf)

                    SMTPResponse()

                    If (DiagEtat <> 23) Then
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ATTENTION *** Ce serveur ne supporte pas le login SMTP simple", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If

                End If
            End If

            ' State 11 moves to 12 on any reply that starts with "2", the only check made on the
            ' MAIL FROM answer.
            DiagEtat = 11

            ' With Internet/ENVID enabled, MAIL FROM carries ENVID=TEST; otherwise the plain
            ' command is sent.
            If (GetPrivateProfileint("Internet", "ENVID", 0, "fisisv32.ini")) Then
                DiagLog(False, "MAIL FROM: <" + adresseretour + "> ENVID=TEST", True)
                SMTPSend("MAIL FROM: <" + adresseretour + "> ENVID=TEST" + vbCrLf)
            Else
                DiagLog(False, "MAIL FROM: <" + adresseretour + ">", True)
                SMTPSend("MAIL FROM: <" + adresseretour + ">" + vbCrLf)
            End If

            SMTPResponse()

            ' If MAIL FROM with ENVID is refused, a warning is logged and the command is sent
            ' again without ENVID. The result is set to False, as an error, only if that plain
            ' command is refused too.
            If (DiagEtat <> 12) Then
                If (GetPrivateProfileint("Internet", "ENVID", 0, "fisisv32.ini")) Then

                    DiagLog(False, "", True)
                    DiagLog(False, "*** ATTENTION *** Vous n'êtes pas autorisé à envoyer des messages avec ce serveur", True)
                    DiagLog(False, "*** ATTENTION *** ou ce serveur ne supporte pas l'option ENVID - Modifiez vos paramètres SMTP avancés", True)
                    DiagLog(False, "", True)

                    DiagSMTP = False
                End If

                ' This second ENVID check is the same test as the one just above. The retry only
                ' runs when ENVID was used the first time.
                If (GetPrivateProfileint("Internet", "ENVID", 0, "fisisv32.ini")) Then
                    DiagEtat = 11
                    DiagLog(False, "MAIL FROM: <" + adresseretour + ">", True)
                    SMTPSend("MAIL FROM: <" + adresseretour + ">" + vbCrLf)
                    SMTPResponse()
                    If (DiagEtat <> 12) Then
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ERREUR *** Vous n'êtes pas autorisé à envoyer des messages avec ce serveur", True)
                        DiagLog(False, "*** ERREUR *** Vérifiez votre adresse de retour", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If
                End If
            End If

            If (Not ipsocket.Connected) Then
                DiagLog(False, "Connexion Fermée", True)
                DiagSMTP = False
                Exit Function
            End If

            ' RCPT TO follows the same rules as MAIL FROM: a reply starting with "2" moves the
            ' state from 11 to 12.
            DiagEtat = 11

            ' The recipient is a fixed local part joined to domainedefaut. NOTIFY=FAILURE is added
            ' only when Internet/NOTIFY is enabled.
            If (GetPrivateProfileint("Internet", "NOTIFY", 0, "fisisv32.ini")) Then
                DiagLog(False, "RCPT TO: <01349@349.01." + domainedefaut + "> NOTIFY=FAILURE", True)
                SMTPSend("RCPT TO: <01349@349.01." + domainedefaut + "> NOTIFY=FAILURE" + vbCrLf)
            Else
                DiagLog(False, "RCPT TO: <01349@349.01." + domainedefaut + ">", True)
                SMTPSend("RCPT TO: <01349@349.01." + domainedefaut + ">" + vbCrLf)
            End If

            SMTPResponse()

            ' As with ENVID, a refusal with NOTIFY logs a warning and retries without the option.
            ' Only a refusal of the plain command is logged as an error.
            If (DiagEtat <> 12) Then
                If (GetPrivateProfileint("Internet", "NOTIFY", 0, "fisisv32.ini")) Then
                    DiagLog(False, "", True)
                    DiagLog(False, "*** ATTENTION *** Vous n'êtes pas autorisé à envoyer des messages vers le RSS avec ce serveur", True)
                    DiagLog(False, "*** ATTENTION *** ou ce serveur ne supporte pas l'option NOTIFY - Modifiez vos paramètres SMTP avancés", True)
                    DiagLog(False, "", True)
                    DiagSMTP = False
                End If

                If (Not ipsocket.Connected) Then
                    DiagLog(False, "Connexion Fermée", True)
                    DiagSMTP = False
                    Exit Function
                End If

                If (GetPrivateProfileint("Internet", "NOTIFY", 0, "fisisv32.ini")) Then
                    DiagEtat = 11
                    DiagLog(False, "RCPT TO: <01349@349.01." + domainedefaut + ">", True)
                    SMTPSend("RCPT TO: <01349@349.01." + domainedefaut + ">" + vbCrLf)
                    SMTPResponse()
                    If (DiagEtat <> 12) Then
                        DiagLog(False, "", True)
                        DiagLog(False, "*** ERREUR *** Vous n'êtes pas autorisé à envoyer des messages vers le RSS avec ce serveur", True)
                        DiagLog(False, "", True)
                        DiagSMTP = False
                    End If
                End If
            End If

        End If

        ' For the three listed host names the session is HELO, MAIL FROM and RCPT TO, with no
        ' settings-driven options. The HELO reply must contain "250", which moves state 12 to 13.
        If UCase$(smtpserveur) = "SMTP.SANTE.WANADOO.FR" Or UCase$(smtpserveur) = "SMTP.SANTE.ORANGE.FR" Or UCase$(smtpserveur) = "MFSE.LIBERALIS.ORG" Then

            ' DiagEtat is set to 12 rather than 11 so that traitedata applies its "250" test to
            ' the HELO reply.
            DiagEtat = 12
            DiagLog(False, "HELO localhost", True)
            SMTPSend("HELO localhost" & vbCrLf)
            SMTPResponse()
            If (DiagEtat <> 13) Then
                DiagLog(False, "", True)
                DiagLog(False, "*** ERREUR *** Réponse du serveur incorrecte", True)
                DiagLog(False, "", True)
                DiagSMTP = False
            End If

            DiagEtat = 11
            DiagLog(False, "MAIL FROM: <" + adresseretour + ">", True)
            SMTPSend("MAIL FROM: <" + adresseretour + ">" + vbCrLf)
            SMTPResponse()
            If (DiagEtat <> 12) Then
                DiagLog(False, "", True)
                DiagLog(False, "*** ERREUR *** Vous n'êtes pas autorisé à envoyer des messages avec ce serveur", True)
                DiagLog(False, "*** ERREUR *** Vérifiez votre adresse de retour", True)
                DiagLog(False, "", True)
                DiagSMTP = False
            End If

            DiagEtat = 11
            DiagLog(False, "RCPT TO: <01349@349.01." + domainedefaut + ">", True)
            SMTPSend("RCPT TO: <01349@349.01." + domainedefaut + ">" + vbCrLf)
            SMTPResponse()
            If (DiagEtat <> 12) Then
                DiagLog(False, "", True)
                DiagLog(False, "*** ERREUR *** Vous n'êtes pas autorisé à envoyer des messages vers le RSS avec ce serveur", True)
                DiagLog(False, "", True)
                DiagSMTP = False
            End If

        End If

        ' A socket already closed by a failed send or receive is reported and sets the result to
        ' False. Otherwise the session is shut down here with no QUIT and no message data sent.
        If (Not ipsocket.Connected) Then
            DiagLog(False, "Connexion Fermée", True)
            DiagSMTP = False
        Else
            ipsocket.Shutdown(SocketShutdown.Both)
            ipsocket.Close()
        End If

    End Function

    ''' <summary>
    ''' Tests the POP3 settings of one account: it logs in with USER and PASS, asks for LIST, then
    ''' fetches each message with RETR until DiagNbMsg. Unlike the SMTP test, any refused step
    ''' closes the socket and returns False at once.
    ''' </summary>
    Public Function DiagPOP(ByRef codeps As String, ByRef cleps As String) As Boolean
        Dim ini As String = ""
        Dim section As String
        Dim keyword As String
        Dim smtpserveur As String
        Dim dfaut As String
        Dim texte As New VB6.FixedLengthString(255)
        Dim retval As Integer
        Dim nomutilisateur As String
        Dim motpasse As String
        Dim i As Integer
        Dim prefixeprotocole As String = ""

        DiagPOP = True

        ' Settings file and section are chosen as in DiagSMTP; protocol 1 again falls back to the
        ' "8" section when no Pop3Server is set in the "0" section.
        Select Case iprotocole
            Case 1
                ini = "rss.ini"
                prefixeprotocole = ""
            Case 2
                ini = "fisisv32.ini"
                prefixeprotocole = ""
            Case 3
                ini = "fisisv32.ini"
                prefixeprotocole = "WS_"
        End Select

        If (iprotocole = 1) Then
            ' Pour RSS (ipotocole = 1), il existe un cas particulier, on consulte d'abord le POP3 spécifique, sinon, on prend le POP3 standard
            section = prefixeprotocole + "0" + codeps + cleps
            keyword = "Pop3Server"
            dfaut = ""
            retval = GetPrivateProfileString(section, keyword, dfaut, texte.Value, 255, ini)
            If (retval = 0) Then
                section = prefixeprotocole + "8" + codeps + cleps ' SMTP RNM_SANTE
            End If
        Else
            ' Tous les autres protocoles, sauf RSS
            section = prefixeprotocole + "0" + codeps + cleps
        End If
        keyword = "Pop3Server"
        dfaut = ""
        retval = GetPrivateProfileString(section, keyword, dfaut, texte.Value, 255, ini)
        i = retval
        smtpserveur = Left$(texte.Value, i)

        ' When Pop3Login is absent, the user name is read from the Pop3Login.Inactif key of the
        ' same section instead.
        keyword = "Pop3Login"
        dfaut = ""
        retval = GetPrivateProfileString(section, keyword, dfaut, texte.Value, 255, ini)
        i = retval
        If (i = 0) Then
            keyword = "Pop3Login.Inactif"
            dfaut = ""
            retval = GetPrivateProfileString(section, keyword, dfaut, texte.Value, 255, ini)
            i = retval
        End If
        nomutilisateur = Left$(texte.Value, i)

        keyword = "Pop3Password"
        dfaut = ""
        retval = GetPrivateProfileString(section, keyword, dfaut, texte.Value, 255, ini)
        i = retval
        motpasse = Left$(texte.Value, i)

        DiagEtat = -1
        DiagLog(True, ("Connexion au serveur : " & smtpserveur), True)

        If Len(Trim$(smtpserveur)) = 0 Then
            DiagLog(False, "ERREUR : serveur non défini", True)
            DiagPOP = False
            Exit Function
        End If

        Try
            ipAddress = Dns.GetHostEntry(smtpserveur).AddressList(0) ' on prend la 1ère IP
        Catch ex As Exception
            DiagLog(False, "ERREUR : serveur invalide " + ex.Message, True)
            DiagPOP = False
            Exit Function
        End Try

        ' The POP3 port is fixed at 110; unlike SMTP, it is not read from the settings.
        ipEndPoint = New IPEndPoint(ipAddress, 110)

        ' The socket family follows the first resolved address, IPv4 or IPv6.
        If (ipAddress.AddressFamily = AddressFamily.InterNetwork) Then
            ipsocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        ElseIf (ipAddress.AddressFamily = AddressFamily.InterNetworkV6) Then
            ipsocket = New Socket(AddressFamily.InterNetworkV6, SocketType.Stream, ProtocolType.Tcp)
        End If

        ipsocket.ReceiveTimeout = 10000

        If Not Connecter(smtpserveur) Then
            DiagPOP = False
            Exit Function
        End If

        System.Windows.Forms.Application.DoEvents()

        If Not ipsocket.Connected Then

            DiagLog(False, ("ERREUR : Impossible de se connecter au serveur (non connecte) " & smtpserveur), True)
            DiagPOP = False

        Else

            ' The greeting moves DiagEtat from -1 to 0 whatever its text. The next "+OK" (USER)
            ' moves it to 1 and the one after that (PASS) to 2.
            SMTPResponse()

            If (DiagEtat <> 0) Then
                DiagLog(False, ("ERREUR : Impossible de se connecter au serveur " & smtpserveur), True)
                If (ipsocket.Connected) Then ipsocket.Shutdown(SocketShutdown.Both)
                ipsocket.Close()
                DiagPOP = False
                Exit Function
            End If

            ' The user name is logged in clear and the password is masked with asterisks.
            DiagLog(False, "USER " + nomutilisateur, True)

            SMTPSend("USER " + nomutilisateur + vbCrLf)

            SMTPResponse()

            ' With protocol 1, traitedata also takes the message count from the digits after "+OK
            ' " in the reply to PASS.
            If (DiagEtat <> 1) Then
                If (ipsocket.Connected) Then ipsocket.Shutdown(SocketShutdown.Both)
                ipsocket.Close()
                DiagPOP = False
                Exit Function
            End If

            DiagLog(False, "PASS ********", True)

            SMTPSend("PASS " + motpasse + vbCrLf)

            SMTPResponse()

            If (DiagEtat <> 2) Then
                If (ipsocket.Connected) Then ipsocket.Shutdown(SocketShutdown.Both)
                ipsocket.Close()
                DiagPOP = False
                Exit Function
            End If

            DiagLog(False, "LIST", True)

            SMTPSend("LIST" + vbCrLf)

            ' The LIST reply may arrive in several chunks. traitedata moves state 2 to 3 only on a
            ' chunk ending with ".", so up to 10 more receives are tried before giving up.
            SMTPResponse()
            Dim Cpt As Integer = 0
            ' Worked example: a LIST reply split into 3 segments is read with 1 receive plus 2
            ' loop passes. A reply in more than 11 segments ends in state 2 and the test fails.
            While (DiagEtat = 2) And (Cpt < 10)
                SMTPResponse()
                Cpt = Cpt + 1
            End While

            ' State 3 means the whole LIST reply, closed by its final "." line, was read.
            If (DiagEtat <> 3) Then
                If (ipsocket.Connected) Then ipsocket.Shutdown(SocketShutdown.Both)
                ipsocket.Close()
                DiagPOP = False
                Exit Function
            End If

            ' With a count of 0, no RETR is sent and the test ends as a success. Messages are only
            ' read, since no other command is sent after RETR.
            For i = 1 To DiagNbMsg

                ' Each RETR reply is read until a chunk ends with "." or no more data arrives
                ' before the receive timeout.
                DiagEtat = 3
                DiagLog(False, "RETR " + CStr(i), True)

                SMTPSend("RETR " + CStr(i) + vbCrLf)

                SMTPResponse()

                ' Poll takes microseconds, so ReceiveTimeout × 1000 waits the same 10000 ms as a
                ' receive. Each further chunk is read only if data is waiting.
                While (DiagEtat = 3) AndAlso ipsocket.Connected AndAlso ipsocket.Poll(ipsocket.ReceiveTimeout * 1000, SelectMode.SelectRead) AndAlso (ipsocket.Available > 0)
                    SMTPResponse()
                End While

                If (DiagEtat <> 4) Then
                    If (ipsocket.Connected) Then ipsocket.Shutdown(SocketShutdown.Both)
                    ipsocket.Close()
                    DiagPOP = False
                    Exit Function
                End If

            Next i

            ' The socket is released and set to Nothing only on this success path; the failure
            ' paths above close it without clearing the reference.
            ipsocket.Shutdown(SocketShutdown.Both)
            ipsocket.Close()
            ipsocket = Nothing
            DiagPOP = True
        End If

    End Function

    ''' <summary>
    ''' Waits until etat is reached in DiagEtat or nsec seconds have passed, whichever comes first,
    ''' and pumps window messages so that other code can update DiagEtat meanwhile.
    ''' </summary>
    Public Sub DiagWait(ByRef nsec As Short, ByRef etat As Short)

        Dim cpt As Date

        ' The deadline is computed once from the current time. For example, nsec = 5 stops the
        ' loop 5 seconds later even if etat was never reached.
        cpt = DateAdd(DateInterval.Second, CDbl(nsec), Now)

        Do
            System.Windows.Forms.Application.DoEvents()
        Loop While (Now < cpt) And (DiagEtat <> etat)

    End Sub

    ''' <summary>
    ''' Rearranges a YYYYMMDDhhnn string into DD/MM/YYYY hh:nn.
    ''' </summary>
    Public Function SpecDate(ByRef p As String) As String

        ' Mid returns an empty string past the end of p, so shorter input leaves gaps. For
        ' example, an 8-character date gives "DD/MM/YYYY :" with no time.
        SpecDate = Mid(p, 7, 2) & "/" & Mid(p, 5, 2) & "/" & Mid(p, 1, 4) & " " & Mid(p, 9, 2) & ":" & Mid(p, 11, 2)

    End Function

    ''' <summary>
    ''' Checks the mailbox folder tree, the Windows temporary folder and the free space of four
    ''' drives: mailboxes, databases, system and temp. Each finding is logged with a timestamp, and
    ''' any threshold crossed sets the result to False.
    ''' </summary>
    Public Function DiagDisque() As Boolean

        Dim param As New VB6.FixedLengthString(1000)
        Dim longueur As Integer
        Dim valeur As String
        Dim clef As String
        Dim section As String
        Dim dfaut As String
        Dim nomfic As String
        Dim tab_sousdir() As String
        Dim nsousdir As Integer
        Dim ib As Integer
        Dim nbfic As Integer
        Dim nbdir As Integer
        Dim Klibre As Double, Mlibre As Double, Glibre As Double
        Dim Ktotal As Double, Mtotal As Double, Gtotal As Double
        Dim wbool As Boolean

        ' Under Resume Next a failing folder scan, settings read or size calculation does not stop
        ' the remaining checks.
        On Error Resume Next

        DiagDisque = True

        System.Windows.Forms.Application.DoEvents()

        '************************************************************************************************************************************
        ' Vérification des dossiers de TransCAM et des dossiers BAL
        '************************************************************************************************************************************
        DiagLog(True, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Vérification du système de fichiers", True)

        ' The mailbox root comes from the balpath key of the general section in tcecini; the value
        ' given as dfaut applies when the key is absent.
        clef = "balpath"
        section = "general"
        dfaut = "C:\TransCAM\BAL\"
        longueur = GetPrivateProfileString(section, clef, dfaut, param.Value, 1000, tcecini)
        valeur = Left$(param.Value, longueur)
        If Right$(valeur, 1) <> "\" Then valeur = valeur & "\"
        nbfic = 0
        nbdir = 0
        ' Both counters are zeroed first because CompterFichiers only adds to them. The totals
        ' cover the whole tree below the mailbox root.
        CompterFichiers(valeur, nbfic, nbdir)

        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Répertoire " & valeur & " : " & nbfic & " fichier(s), " & nbdir & " dossier(s)", True)

        ' Each immediate entry of the mailbox root is treated as one mailbox and counted on its
        ' own below.
        nomfic = Dir(valeur, FileAttribute.Directory)

        Do While Len(nomfic) > 0
            If nomfic <> "." And nomfic <> ".." Then
                nsousdir = nsousdir + 1
                ReDim Preserve tab_sousdir(nsousdir)
                tab_sousdir(nsousdir) = nomfic
            End If
            nomfic = Dir
        Loop

        For ib = 1 To nsousdir
            nbfic = 0
            nbdir = 0
            CompterFichiers(valeur & tab_sousdir(ib), nbfic, nbdir)
            ' An entry that is a file, or a folder that cannot be listed, comes back with nbdir =
            ' -1 and is left out of the mailbox list.
            If Not (nbdir = -1) Then
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "    Boîte aux lettres " & tab_sousdir(ib) & " : " & nbfic & " fichier(s)", True)
            End If
        Next ib

        '************************************************************************************************************************************
        ' Diag du répertoire temporaire de Windows
        '************************************************************************************************************************************
        GetTempPath(1000, param.Value)

        nbfic = 0
        nbdir = 0
        ' StringFromBuffer turns the buffer filled by GetTempPath into the path string. It is
        ' counted like the mailbox root.
        CompterFichiers(StringFromBuffer(param.Value), nbfic, nbdir)

        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Répertoire temporaire " & StringFromBuffer(param.Value) & " : " & nbfic & " fichier(s), " & nbdir & " dossier(s)", True)

        ' The temporary folder is flagged once it holds more than 1000 files or more than 50
        ' folders.
        If Not (nbfic <= 1000 And nbdir <= 50) Then
            DiagLog(False, "    ATTENTION : le répertoire temporaire de Windows contient trop de fichiers", True)
            DiagLog(False, "                ce qui risque de diminuer les performances du système.", True)
            DiagLog(False, "                Ce répertoire doit être nettoyé.", True)
            DiagDisque = False
        End If

        ' Affichage des informations concernant le disque dur des données
        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Répertoire " & valeur, True)

        ' Only the drive letter of the mailbox path is used for the size check; the Boolean result
        ' is stored but the checks below only look at the sizes.
        wbool = CalculerEspaceLibre(Left$(valeur, 1), Klibre, Mlibre, Glibre, Ktotal, Mtotal, Gtotal)
        longueur = wbool

        ' A total of exactly 2.00 in the largest unit is reported as above that size, and no
        ' percentage line is written. Free space equal to 2.00 is shown the same way.
        If Gtotal = 2 Then
            If Glibre = 2 Then
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : Supérieur à 2 Go", True)
            Else
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & Mlibre & " Mo (" & Glibre & " Go)", True)
            End If
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : Supérieur à 2 Go", True)
        Else
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & Mlibre & " Mo (" & Glibre & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : " & Mtotal & " Mo (" & Gtotal & " Go)", True)
            ' Percentage free is Mlibre × 100 / Mtotal, rounded to a whole number. For example,
            ' 512 free out of 2048 gives 25%.
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Pourcentage libre : " & VB6.Format(Mlibre * 100 / Mtotal, "0") & "%", True)
        End If

        ' Free space is compared in the middle unit. Below 100 the drive is flagged and the result
        ' becomes False.
        If Mlibre < 100 Then
            DiagLog(False, "      ATTENTION : espace libre insuffisant", True)
            DiagDisque = False
        End If

        '************************************************************************************************************************************
        ' Vérification de la localisation des bases de données
        '************************************************************************************************************************************

        clef = "basefactu"
        section = "general"
        dfaut = "c:\TransCAM\bd\sesam32.mdb"
        ' The basefactu value is left in the buffer, and only its first character, the drive
        ' letter, is passed to CalculerEspaceLibre.
        longueur = GetPrivateProfileString(section, clef, dfaut, param.Value, 1000, tcecini)

        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Répertoire des bases de données TransCAM", True)

        wbool = CalculerEspaceLibre(Left$(param.Value, 1), Klibre, Mlibre, Glibre, Ktotal, Mtotal, Gtotal)
        longueur = wbool

        If Gtotal = 2 Then
            If Glibre = 2 Then
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : Supérieur à 2 Go", True)
            Else
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & Mlibre & " Mo (" & Glibre & " Go)", True)
            End If
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : Supérieur à 2 Go", True)
        Else
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & Mlibre & " Mo (" & Glibre & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : " & Mtotal & " Mo (" & Gtotal & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Pourcentage libre : " & VB6.Format(Mlibre * 100 / Mtotal, "0") & "%", True)
        End If

        If Mlibre < 100 Then
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      ATTENTION : espace libre insuffisant", True)
            DiagDisque = False
        End If

        '************************************************************************************************************************************
        ' Répertoire et disque systèmes
        '************************************************************************************************************************************
        longueur = GetWindowsDirectory(param.Value, 100)

        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Disque SYSTEME " & Left$(param.Value, 1) & ": ", True)

        ' The system drive is the first character of the Windows folder path from
        ' GetWindowsDirectory, and it is held to a higher minimum of 200.
        wbool = CalculerEspaceLibre(Left$(param.Value, 1), Klibre, Mlibre, Glibre, Ktotal, Mtotal, Gtotal)
        longueur = wbool

        If Gtotal = 2 Then
            If Glibre = 2 Then
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : Supérieur à 2 Go", True)
            Else
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & Mlibre & " Mo (" & Glibre & " Go)", True)
            End If
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : Supérieur à 2 Go", True)
        Else
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & Mlibre & " Mo (" & Glibre & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : " & Mtotal & " Mo (" & Gtotal & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Pourcentage libre : " & VB6.Format(Mlibre * 100 / Mtotal, "0") & "%", True)
        End If

        If Mlibre < 200 Then
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      ATTENTION : l'espace libre sur votre disque système est insuffisant", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "                  ce qui risque de diminuer les performances du système.", True)
            DiagDisque = False
        End If

        ' Affichage des informations concernant le disque TEMP
        GetTempPath(1000, param.Value)

        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Répertoire temporaire " & StringFromBuffer(param.Value), True)

        ' The temp drive is taken from the first character of GetTempPath, read again here, and
        ' uses the same minimum of 100 as the data drives.
        wbool = CalculerEspaceLibre(Left$(param.Value, 1), Klibre, Mlibre, Glibre, Ktotal, Mtotal, Gtotal)
        longueur = wbool

        If Gtotal = 2 Then
            If Glibre = 2 Then
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : Supérieur à 2 Go", True)
            Else
                DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & Mlibre & " Mo (" & Glibre & " Go)", True)
            End If
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : Supérieur à 2 Go", True)
        Else
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace libre      : " & Mlibre & " Mo (" & Glibre & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Espace total      : " & Mtotal & " Mo (" & Gtotal & " Go)", True)
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      Pourcentage libre : " & VB6.Format(Mlibre * 100 / Mtotal, "0") & "%", True)
        End If

        If Mlibre < 100 Then
            DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "      ATTENTION : espace libre insuffisant", True)
            DiagDisque = False
        End If

        DiagLog(False, " ", True)
        DiagLog(False, VB6.Format(Now, "dd/mm/yyyy hh:MM:ss  ") & "Fin vérification du système de fichiers", True)

        Exit Function

    End Function

    ''' <summary>
    ''' Sends strMsg on the shared socket. On an exception it closes the socket and returns False.
    ''' Callers here do not read the result, so a failed send shows up as the next SMTPResponse
    ''' failing on the closed socket.
    ''' </summary>
    Private Function SMTPSend(ByVal strMsg As String) As Boolean
        Try
            ' ASCII encoding turns any character outside that range into "?", so commands and
            ' settings values must be ASCII to reach the server as written.
            Dim response As Byte() = Encoding.ASCII.GetBytes(strMsg.ToCharArray)
            ipsocket.Send(response, response.Length, SocketFlags.None)
            SMTPSend = True
        Catch ex As Exception
            If ipsocket.Connected Then ipsocket.Shutdown(SocketShutdown.Both)
            ipsocket.Close()
            SMTPSend = False
        End Try

    End Function

    ''' <summary>
    ''' Reads one chunk of reply, at most the size of Data, and passes it to traitedata. A reply
    ''' longer than one chunk needs more calls, which is why DiagPOP loops on LIST and RETR.
    ''' </summary>
    Private Sub SMTPResponse()

        ' Data(20000) declares 20001 bytes, since VB arrays run from 0 to the given upper bound.
        Dim Data(20000) As Byte
        Dim Bytes As Integer
        Dim Buffer As String

        Try
            'Receive Response
            Bytes = ipsocket.Receive(Data, Data.Length, SocketFlags.None)
            ' Only the bytes actually received are decoded, so old buffer content never reaches
            ' traitedata.
            Buffer = Encoding.ASCII.GetString(Data, 0, Bytes)
            traitedata(Buffer, Len(Buffer))

        Catch ex As Exception
            ' A timeout or socket error is logged and the socket is closed. DiagEtat is left
            ' unchanged, so the caller's next state check fails.
            DiagLog(False, "SMTPResponse Error: " & ex.ToString, True)
            If ipsocket.Connected Then ipsocket.Shutdown(SocketShutdown.Both)
            ipsocket.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Logs the raw reply without a line break, then advances DiagEtat according to the current
    ''' state and the reply text. A reply that does not match leaves the state as it was, which the
    ''' callers read as a refusal.
    ''' </summary>
    Public Sub traitedata(ByVal buffer As String, ByVal size As Integer)

        Dim walen As Integer
        Dim waresp As String

        If (size > 65000) Then
            walen = 65000
        Else
            walen = size
        End If

        ' Trim removes leading and trailing spaces only. Trailing CR and LF are removed by the
        ' loop below, so that tests on the last character see the text itself.
        waresp = Trim(buffer)

        DiagLog(False, waresp, False)

        walen = Len(waresp)

        ' Strips CR and LF one at a time from the end. For example, "...\r\n.\r\n" ends on "."
        ' after two passes, which is what the LIST and RETR tests rely on.
        Do While (walen >= 1)
            Select Case Asc(Right$(waresp, 1))
                Case 10
                    waresp = Left$(waresp, Len(waresp) - 1)
                Case 13
                    waresp = Left$(waresp, Len(waresp) - 1)
                Case Else
                    Exit Do
            End Select
            walen = walen - 1
        Loop

        ' State -1 is set just before connecting, so the first reply, the greeting, always moves
        ' to 0 whatever it says.
        If (DiagEtat = -1) Then
            DiagEtat = 0
            Exit Sub
        End If

        ' States 0 and 1 follow the POP3 login: "+OK" to USER gives 1, then "+OK" to PASS gives 2.
        If (DiagEtat = 0) Then
            If Left$(waresp, 3) = "+OK" Then
                DiagEtat = 1
                Exit Sub
            Else
                GoTo L2
            End If
        End If

        ' The count is the numeric value of the text after "+OK ", so "+OK 3 messages" gives 3.
        ' Only protocol 1 takes it here, from the reply to PASS.
        If ((DiagEtat = 1)) Then
            If Left$(waresp, 3) = "+OK" Then
                If iprotocole = 1 Then
                    DiagNbMsg = CInt(Val(Mid$(waresp, 5)))
                End If
                DiagEtat = 2
                Exit Sub
            Else
                GoTo L2
            End If
        End If

        ' The count is read from any chunk in state 2 that starts with "+OK", but the state only
        ' moves to 3 on a chunk ending with ".". Until then the state stays 2, and DiagPOP keeps
        ' reading.
        If ((DiagEtat = 2)) Then
            ' For the other protocols the count comes from the first LIST line, from the digits
            ' right after "+OK ". "+OK 3" and "+OK 3 messages (120 octets)" both give 3.
            If ((Left$(waresp, 3) = "+OK")) AndAlso iprotocole <> 1 Then
                If (IsNumeric(Mid$(waresp, 5))) Then
                    DiagNbMsg = CInt(Val(Mid$(waresp, 5)))
                Else
                    DiagNbMsg = CInt(Val(System.Text.RegularExpressions.Regex.Match(Mid$(waresp, 5), "^\d+").Value))
                End If
            End If
            ' A LIST reply is complete only when its last character, after CR and LF are removed,
            ' is the terminating ".".
            If Right$(waresp, 1) = "." Then
                DiagEtat = 3
                Exit Sub
            Else
                GoTo L2
            End If
        End If

        ' A RETR reply ends the same way; reaching 4 tells DiagPOP that the current message was
        ' read in full.
        If (DiagEtat = 3) Then
            If Right$(waresp, 1) = "." Then
                DiagEtat = 4
                Exit Sub
            Else
                GoTo L2
            End If
        End If

        ' State 10 follows EHLO: only a reply that contains "DSN" anywhere moves it to 11.
        If (DiagEtat = 10) Then
            If (InStr(UCase$(waresp), "DSN") <> 0) Then
                DiagEtat = 11
                Exit Sub
            Else
                GoTo L2
            End If
        End If

        ' A positive completion reply, one starting with "2", is accepted as success for MAIL FROM
        ' or RCPT TO.
        If (DiagEtat = 11) Then
            If (Left$(waresp, 1) = "2") Then
                DiagEtat = 12
                Exit Sub
            Else
                GoTo L2
            End If
        End If

        ' State 12 follows HELO, and a "250" anywhere in the reply moves it to 13.
        If (DiagEtat = 12) Then
            If (InStr(UCase$(waresp), "250") <> 0) Then
                DiagEtat = 13
                Exit Sub
            Else
                GoTo L2
            End If
        End If

        ' States 20 to 22 follow AUTH LOGIN: 334 to the command and 334 to the user name move the
        ' state on, and 235 to the password completes the login as 23.
        If (DiagEtat = 20) Then
            If (InStr(UCase$(waresp), "334") <> 0) Then
                DiagEtat = 21
                Exit Sub
            Else
                GoTo L2
            End If
        End If

        If (DiagEtat = 21) Then
            If (InStr(UCase$(waresp), "334") <> 0) Then
                DiagEtat = 22
                Exit Sub
            Else
                GoTo L2
            End If
        End If

        ' Unlike the other states, a reply without 235 falls through to the common exit instead of
        ' jumping to it; the effect is the same, the state stays 22.
        If (DiagEtat = 22) Then
            If (InStr(UCase$(waresp), "235") <> 0) Then
                DiagEtat = 23
                Exit Sub
            End If
        End If

' Common exit for replies that match nothing. DiagEtat keeps its value so the caller's comparison
' with the expected state fails.
L2:
        Exit Sub
    End Sub

End Module
