Option Compare Text
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility

Public Class TLB_Outils

    ' Constantes 
    Const VER_PLATFORM_WIN32s As Short = 0
    Const VER_PLATFORM_WIN32_WINDOWS As Short = 1
    Const VER_PLATFORM_WIN32_NT As Short = 2
    Const CSIDL_PERSONAL = &H5
    Const conHwndTopmost As Short = -1
    Const conHwndNoTopmost As Short = -2
    Const conSwpNoActivate = &H10
    Const conSwpShowWindow = &H40
    Const conSwpNoSize = &H1
    Const conSwpNoMove = &H2

    ' Structures
    Private Structure ITEMIDLIST
        Dim mkid As SHITEMID
    End Structure
    Private Structure OSVERSIONINFO
        Dim dwOSVersionInfoSize As Integer
        Dim dwMajorVersion As Integer
        Dim dwMinorVersion As Integer
        Dim dwBuildNumber As Integer
        Dim dwPlatformId As Integer
        <VBFixedString(128), MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> Dim szCSDVersion() As Char
        Dim wServicePackMajor As Short
        Dim wServicePackMinor As Short
        Dim wSuiteMask As Short
        Dim wProductType As Byte
        Dim wReserved As Byte
    End Structure
    Private Structure PROCESSENTRY32
        Dim dwSize As Integer
        Dim cntUsage As Integer
        Dim th32ProcessID As Integer
        Dim th32DefaultHeapID As Integer
        Dim th32ModuleID As Integer
        Dim cntThreads As Integer
        Dim th32ParentProcessID As Integer
        Dim pcPriClassBase As Integer
        Dim dwFlags As Integer
        <VBFixedString(260), MarshalAs(UnmanagedType.ByValArray, SizeConst:=260)> Dim szexeFile() As Char
    End Structure
    Private Structure SHITEMID
        Dim cb As Integer
        Dim abID As Byte
    End Structure
    Private Structure SYSTEMTIME
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure


    ' API 
    Private Declare Sub GetSystemTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME)
    Private Declare Function GetTickCount Lib "kernel32" Alias "GetTickCount" () As Integer
    Private Declare Function OpenProcess Lib "kernel32.dll" (ByVal dwDesiredAccess As Integer, ByVal blnheritHandle As Integer, ByVal dwAppProcessId As Integer) As Integer
    Private Declare Function ProcessFirst Lib "kernel32.dll" Alias "Process32First" (ByVal hSnapshot As Integer, ByRef uProcess As PROCESSENTRY32) As Integer
    Private Declare Function ProcessNext Lib "kernel32.dll" Alias "Process32Next" (ByVal hSnapshot As Integer, ByRef uProcess As PROCESSENTRY32) As Integer
    Private Declare Function CreateToolhelpSnapshot Lib "kernel32.dll" Alias "CreateToolhelp32Snapshot" (ByVal lFlags As Integer, ByRef lProcessID As Integer) As Integer
    Private Declare Function TerminateProcess Lib "kernel32.dll" (ByVal ApphProcess As Integer, ByVal uExitCode As Integer) As Integer
    Private Declare Function CloseHandle Lib "kernel32.dll" (ByVal hObject As Integer) As Integer
    Private Declare Function GetVersionExA Lib "kernel32" (ByRef lpVersionInformation As OSVERSIONINFO) As Short
    Private Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByRef pidl As ITEMIDLIST) As Integer
    Private Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias "SHGetPathFromIDListA" (ByVal pidl As Integer, ByVal pszPath As String) As Integer

    Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Sub AfficherErreur()
        'affiche l'erreur en cours selectionn‚e.
        If Err.Number <> 0 Then
            MsgBox("Erreur " & CStr(Err.Number) & " : " & ErrorToString(), MsgBoxStyle.Exclamation, "Une erreur s'est produite")
        End If
    End Sub

    Sub AjouterAuJournal(ByRef msg As String, ByRef LogFile As String, ByRef AjouterHeure As Boolean, ByRef FileNoToUse As Short)
        'objet : ajouter une ligne au journal de l'application.
        'si ajouterheure = TRUE alors la ligne est pr‚fix‚e par la date et l'heure.
        On Error Resume Next
        Dim txtdate As String
        Dim f As Object

        If AjouterHeure Then txtdate = Now() Else txtdate = ""

        f = FileNoToUse
        FileOpen(f, LogFile, OpenMode.Append)
        If Len(msg) <> 0 Then
            PrintLine(f, txtdate & msg)
        Else
            PrintLine(f, "")
        End If
        FileClose(f)
    End Sub

    Function AjouterClauseWhere(ByRef pWhereClause As String, ByRef pOperator As Object, ByRef pWhereClauseToAdd As Object) As String

        Dim ClauseWhereOut As String

        If IsDBNull(pWhereClauseToAdd) Then
            If (Len(pWhereClause) = 0) Or IsDBNull(pWhereClause) Then
                ClauseWhereOut = ""
            Else
                ClauseWhereOut = pWhereClause & ")"
            End If
        Else
            If (Len(pWhereClause) = 0) Or IsDBNull(pWhereClause) Then
                ClauseWhereOut = " ("
            Else
                ClauseWhereOut = pWhereClause & " " & pOperator & " "
            End If
            ClauseWhereOut = ClauseWhereOut & pWhereClauseToAdd
        End If
        AjouterClauseWhere = ClauseWhereOut
    End Function

    Sub Attendre(ByRef sec As Short)
        'objet : attendre X secondes
        Dim finboucle As Date
        finboucle = DateAdd(Microsoft.VisualBasic.DateInterval.Second, sec, Now())
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until Now() >= finboucle

    End Sub

    Function Buffer2String(ByRef buffer As String) As String
        'convertit en chaine un buffer provenant d'un DllCall par ex.
        Dim pos As Integer

        pos = InStr(buffer, vbNullChar, CompareMethod.Text)
        If pos > 0 Then
            Buffer2String = Left(buffer, pos - 1)
        Else
            Buffer2String = buffer
        End If
    End Function

    Function CalculerEspaceLibre(ByRef lettredisque As String, ByRef Klibre As Double, ByRef Mlibre As Double, ByRef Glibre As Double, ByRef Ktotal As Double, ByRef Mtotal As Double, ByRef Gtotal As Double) As Boolean
        Dim ClusterSize As Integer
        Dim BytesSector As Integer
        Dim sectorsCluster As Integer
        Dim lTotalClusters As Integer
        Dim r As Integer
        Dim drive As String

        'Ok maintenant on peut calcule l'espace libre
        'on jouera sur StrFormat pour afficher le resultat
        'sous la forme qui nous plait
        'je peut afficher le resultat en
        'octets , kilooctets en mega ou en giga

        On Error GoTo CnMiscfailure 'si erreur sauter à la ligne CnMiscfailure et retourner false
        drive = Left(lettredisque, 1) & ":\"
        r = GetDiskFreeSpace(drive, ClusterSize, BytesSector, sectorsCluster, lTotalClusters)
        Klibre = Format$(((BytesSector * ClusterSize) * (sectorsCluster / 1024)), "0")

        'KoTotal
        Ktotal = Format$(((BytesSector * ClusterSize) * (lTotalClusters / 1024)), "0")

        'Octet libre
        'MoLibre
        Mlibre = Format(Klibre / 1024, "0.00")

        'Mo Total
        Mtotal = Format(Ktotal / 1024, "0.00")

        'Go Libre
        Glibre = Format(Mlibre / 1024, "0.00")

        'Go Total
        Gtotal = Format(Mtotal / 1024, "0.00")
        CalculerEspaceLibre = (r)
        Exit Function
CnMiscfailure:
        CalculerEspaceLibre = False
        Exit Function

    End Function

    Sub CentrerForm(ByRef frm As Form)
        frm.Top = ImprimanteUtil._TwipsToPixelsY((ImprimanteUtil._PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) * 0.85) \ 2 - ImprimanteUtil._PixelsToTwipsY(frm.Height) \ 2)
        frm.Left = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) \ 2 - ImprimanteUtil._PixelsToTwipsX(frm.Width) \ 2)
    End Sub

    Sub CompterFichiers(ByRef p As String, ByRef nbfic As Integer, ByRef nbdir As Integer)
        'recherche r‚cursive dans l'arborescence.
        'met dans nbfic le nombre de fichiers trouv‚s
        'met dans nbdir le nombre de dossiers visit‚s

        Dim arsousrep(0) As String
        Dim path As String
        Dim filename As String
        Dim nbrepsousrep As Integer

        On Error GoTo cnerreur

        If Dir(p, FileAttribute.Directory) = "" Then Exit Sub

        path = p
        If Right(path, 1) <> "\" Then path = path & "\" 'si le path ne finit pas par \, lui en ajouter un

        nbrepsousrep = 0

        filename = Dir(path, FileAttribute.Directory)
        Do While Len(filename) > 0
            If filename <> "." And filename <> ".." AndAlso (GetAttr(path & filename) And FileAttribute.Directory) = FileAttribute.Directory Then
                nbrepsousrep = nbrepsousrep + 1
                ReDim Preserve arsousrep(nbrepsousrep)
                arsousrep(nbrepsousrep) = filename
            End If
            filename = Dir()
        Loop

        'maintenant, parcourir tous les sous-rep et y repeter l'operation
        Dim i As Integer

        For i = 1 To nbrepsousrep
            nbdir = nbdir + 1
            CompterFichiers(path & arsousrep(i), nbfic, nbdir)
        Next

        'compter les fichiers du repertoire en cours
        filename = Dir(path, FileAttribute.ReadOnly + FileAttribute.Hidden + FileAttribute.System + FileAttribute.Archive)
        Do While Len(filename) > 0
            nbfic = nbfic + 1
            filename = Dir()
        Loop

        Exit Sub

cnerreur:
        If Err.Number = 52 Then 'nom incorrect (souligné..) mais pb géré.....
            nbdir = nbdir - 1
        End If
    End Sub

    Sub DecomposerChemin(ByRef filepath As String, ByRef Path As String, ByRef FileName As String, ByRef ext As String)
        'decomposer un chemin (anciennement fileParse()).

        Dim pathPos As Short
        Dim extPos As Short

        pathPos = InStrRev(filepath, "\", -1, CompareMethod.Text)
        If pathPos = 0 Then
            Path = ""
        Else
            Path = Left(filepath, pathPos)
        End If

        extPos = InStrRev(filepath, ".", -1, CompareMethod.Text)
        If extPos = 0 Then
            ext = ""
        ElseIf extPos < pathPos Then
            extPos = 0
            ext = ""
        Else
            ext = Right(filepath, Len(filepath) - extPos)
        End If

        If pathPos = 0 And extPos = 0 Then 'pas de path et pas d'ext
            FileName = filepath
        ElseIf pathPos = 0 Then 'pas de path
            FileName = Left(filepath, extPos - 1)
        ElseIf extPos = 0 Then
            FileName = Mid(filepath, pathPos + 1)
        Else
            FileName = Mid(filepath, pathPos + 1, extPos - pathPos - 1)
        End If

    End Sub

    Function DossierMesDocuments() As String
        'retourne le dossier de mes documents
        Dim pidl As ITEMIDLIST
        Dim pszPath As String
        Dim ret As Integer

        ret = SHGetSpecialFolderLocation(100, CSIDL_PERSONAL, pidl)
        If ret = 0 Then
            pszPath = New String(Chr(0), 512)
            ret = SHGetPathFromIDList(pidl.mkid.cb, pszPath)
            Marshal.FreeCoTaskMem(New IntPtr(pidl.mkid.cb))
            DossierMesDocuments = Left(pszPath, InStr(pszPath, Chr(0), CompareMethod.Text) - 1)
        Else
            DossierMesDocuments = Nothing
        End If


    End Function

    Function EnCoursUtilisation(ByRef fichier As Object, ByRef FileNoToUse As Integer) As Boolean
        'retourne VRAI si un fichier est en cours d'utilisation.

        Dim f As Object
        On Error GoTo erreur

        f = FileNoToUse
        FileOpen(f, fichier, OpenMode.Append)
        FileClose(f)

        EnCoursUtilisation = False
        Exit Function

erreur:
        EnCoursUtilisation = True
    End Function

    Sub FormAuPremierPlan(ByRef w As Form, ByRef ToujoursAuPremierPlan As Boolean)
        'cette procedure est utilisee dans la procedure Form_Load pour maintenir une window en premier plan.
        SetWindowPos(w.Handle.ToInt32, conHwndTopmost, ImprimanteUtil._PixelsToTwipsX(w.Left) / ImprimanteUtil._TwipsPerPixelX(), ImprimanteUtil._PixelsToTwipsY(w.Top) / Microsoft.VisualBasic.Compatibility.VB6.TwipsPerPixelY(), ImprimanteUtil._PixelsToTwipsX(w.Width) / ImprimanteUtil._TwipsPerPixelX(), ImprimanteUtil._PixelsToTwipsY(w.Height) / Microsoft.VisualBasic.Compatibility.VB6.TwipsPerPixelY(), conSwpNoActivate Or conSwpShowWindow)
        If ToujoursAuPremierPlan = False Then
            SetWindowPos(w.Handle.ToInt32, conHwndNoTopmost, ImprimanteUtil._PixelsToTwipsX(w.Left) / ImprimanteUtil._TwipsPerPixelX(), ImprimanteUtil._PixelsToTwipsY(w.Top) / Microsoft.VisualBasic.Compatibility.VB6.TwipsPerPixelY(), ImprimanteUtil._PixelsToTwipsX(w.Width) / ImprimanteUtil._TwipsPerPixelX(), ImprimanteUtil._PixelsToTwipsY(w.Height) / Microsoft.VisualBasic.Compatibility.VB6.TwipsPerPixelY(), conSwpNoActivate Or conSwpShowWindow)
        End If
    End Sub

    Function NullSiVide(ByRef entree As Object) As Object
        'retourne @null si l'entree est vide ainsi que tous ses sous-espaces.
        If IsDBNull(entree) Or Len(entree) = 0 Then
            NullSiVide = System.DBNull.Value
        Else
            NullSiVide = entree
        End If
    End Function

    Function PreparerPourSQL(ByRef chaine As String) As String
        'prepare une chaine a l'insertion en SQL
        'retire les apostrophes et guillemets
        Dim i As Short
        Dim cc As String
        Dim resultat As String

        resultat = ""

        For i = 1 To Len(chaine)
            cc = Mid(chaine, i, 1)
            Select Case cc
                Case "'" : resultat = resultat & " "
                Case Chr(34) : resultat = resultat & " "
                Case Else : resultat = resultat & Mid(chaine, i, 1)
            End Select
        Next i

        PreparerPourSQL = resultat
    End Function

    Function ProgrammeAssocie(ByRef filesource As String) As String
        'retourne le programme associe à un fichier.
        Dim progname As String
        Dim ret As Integer
        Dim r As String

        progname = "" 'au cas ou rien n'est associe.

        r = Space(128)
        ret = FindExecutable(Trim(filesource), "", r)
        If ret > 32 Then
            'extraire le programme de la string... ca ne se passe pas là.
            Dim s As String
            Dim i As Integer
            Dim c As String

            s = Trim(r)
            i = Len(s)
            For j As Short = 1 To i
                c = Mid(s, j, 1)
                If Asc(c) = 0 Or c = "" Then
                    progname = Left(s, j - 1)
                    j = i
                End If
            Next j
        Else
            progname = ""
        End If

        ProgrammeAssocie = progname
    End Function

    Function RemplacerCRLFparBlanc(ByRef p As String) As String
        'remplace un CR ou LF par un espace

        Dim i As Short
        Dim j As Integer
        Dim s As String

        s = ""

        For i = 1 To Len(p)
            j = Asc(Mid(p, i, 1))
            Select Case j
                Case 0
                Case 10 : s = s & " " 'LF
                Case 13 : s = s & " " 'CR
                Case Else : s = s & Mid(p, i, 1)
            End Select
        Next i

        RemplacerCRLFparBlanc = s

    End Function

    Function ExecutionSynchrone(ByRef pathname As String, ByRef windowsstyle As Integer) As Integer
        'lancer un process et attendre que ce process ait termine avant de rendre la main.
        'retourne le hpid du programme en param‚tre
        Dim pid As Integer
        Dim hproc As Integer

        pid = Shell(pathname, windowsstyle)

        Do
            System.Windows.Forms.Application.DoEvents()
            hproc = OpenProcess(&H400, 1, pid)
            If hproc Then
                CloseHandle(hproc)
            End If
        Loop While hproc
        ExecutionSynchrone = pid
    End Function

    Sub SuppressionDossier(ByRef Dossier As String)
        '"Nettoyer" tout un dossier et ses sous dossier.

        Dim TailleTabSousDossier As Integer
        Dim tabsousdossier() As String
        Dim NomDossier As String

        On Error Resume Next

        If Right(Dossier, 1) <> "\" Then
            Dossier = Dossier & "\"
        End If

        'inventorier les sous dossier dans tabsousdossier
        NomDossier = Dir(Dossier, FileAttribute.Directory)
        Do While Len(NomDossier) > 0
            If NomDossier <> "." And NomDossier <> ".." Then
                TailleTabSousDossier = TailleTabSousDossier + 1
                ReDim Preserve tabsousdossier(TailleTabSousDossier)
                tabsousdossier(TailleTabSousDossier) = NomDossier
            End If
            NomDossier = Dir()
        Loop

        'Maintenant parcourir tous les sous-rep et appeler recursivement la procedure SuppressionDossier
        Dim ii As Integer
        For ii = 1 To TailleTabSousDossier
            SuppressionDossier(Dossier & tabsousdossier(ii))
        Next

        'Ensuite, supprimer tous les fichiers du r‚pertoire en cours
        'et le r‚pertoire lui-mˆme
        NomDossier = Dir(Dossier, FileAttribute.ReadOnly + FileAttribute.Hidden + FileAttribute.System + FileAttribute.Archive)
        Do While Len(NomDossier) > 0
            SetAttr(Dossier & NomDossier, FileAttribute.Normal)
            NomDossier = Dir()
        Loop
        If Dir(Dossier, FileAttribute.Normal) <> "" Then
            Kill(Dossier & "*.*")
        End If
        RmDir(Dossier)
    End Sub

    Function ZeroSiNull(ByVal entree) As Object
        'retourne 0 si l'entree est @null.
        If IsDBNull(entree.value) Then
            ZeroSiNull = "0"
        Else
            ZeroSiNull = entree.value
        End If
    End Function

    Function AAAAMMJJ2Date(ByRef p As String) As Date
        Dim d As String
        Dim m As String
        Dim a As String

        If Len(videsinull(CObj(p))) = 8 Then
            d = Right(p, 2)
            m = Mid(p, 5, 2)
            a = Left(p, 4)

            AAAAMMJJ2Date = CDate(d & "/" & m & "/" & a)
        Else
            AAAAMMJJ2Date = System.DateTime.FromOADate(0)
        End If

    End Function

    Sub JCdecomposerchainerange(ByRef tableau() As String, ByRef nombre As Short, ByRef chaine As String)
        Dim Delimiteur As String
        Dim resultat() As String
        Dim i As Short
        Delimiteur = "-"

        resultat = Split(chaine, Delimiteur)

        If UBound(resultat) = 1 And IsNumeric(resultat(0)) And IsNumeric(resultat(1)) Then
            If Val(resultat(0)) < Val(resultat(1)) Then
                If Val(resultat(1)) - Val(resultat(0)) > 0 Then
                    nombre = nombre - 1
                    For i = resultat(0) To resultat(1)
                        nombre = nombre + 1
                        tableau(nombre) = Trim(Str(i))
                        'ajout anti erreur si plus de 100 (bateau!!) dans la chaine
                        If i >= (resultat(0) + 99) And Not ((resultat(0) + 99) = resultat(1)) Then
                            MsgBox("Limite à 100 de l'intervalle " & chaine)
                            Exit Sub
                        End If
                    Next
                Else
                    tableau(nombre) = chaine
                End If
            Else
                tableau(nombre) = chaine
            End If
        Else
            tableau(nombre) = chaine
        End If

    End Sub

    Sub DecomposerChaine(ByRef chaine As String, ByRef delimiteur As String, ByRef resultat() As String, Optional ByRef accepterrange As Boolean = False)
        'remplit resultat avec les elements composant la chaine separee par delimiteur.
        'l'element 0 du tableau resultat contient le nb d'elements.

        Dim chemp As String
        Dim pos As Short
        Dim cc As Short

        chemp = chaine
        cc = 0
        Do
            pos = InStr(chemp, delimiteur, CompareMethod.Text)

            If pos = 0 Then
                If Len(chemp) > 0 Then
                    cc = cc + 1
                    If accepterrange = False Or InStr(1, chemp, "-") = 0 Then
                        resultat(cc) = chemp
                    Else
                        ' si chemp contient un tiret alors range au lieu d'une valeur constante
                        JCdecomposerchainerange(resultat, cc, chemp)
                    End If
                End If
            Else
                cc = cc + 1
                If accepterrange = False Or InStr(1, Left(chemp, pos - 1), "-") = 0 Then
                    resultat(cc) = Left(chemp, pos - 1)
                Else
                    JCdecomposerchainerange(resultat, cc, Left(chemp, pos - 1))
                End If

                chemp = Right(chemp, Len(chemp) - pos - Len(delimiteur) + 1)
            End If
        Loop Until pos = 0
        resultat(0) = cc
    End Sub

    Function RemplacerChaine(ByRef chaine As String, ByRef ancien As String, ByRef nouveau As String) As String
        'Remplace une chaine par une autre dans une plus grande et retourne la result.
        'recopier la source un caractère à la fois
        'si tu trouves une sous-source, remplace-la par new.

        Dim pos As Integer
        Dim charsource As String

        charsource = chaine
        RemplacerChaine = ""

        Do
            pos = InStr(charsource, ancien, CompareMethod.Text)
            If pos Then
                RemplacerChaine = RemplacerChaine & Left(charsource, pos - 1)
                RemplacerChaine = RemplacerChaine & nouveau
                charsource = Right(charsource, Len(charsource) - pos + 1 - Len(ancien))
            Else
                RemplacerChaine = RemplacerChaine & charsource
            End If
        Loop While pos > 0

    End Function

    Function LireFichierBinaire(ByRef FileName As String, ByRef FileHandle As Short) As String
        'lecture binaire de tout un fichier en une commande.

        Dim j As Integer

        j = FileLen(FileName)
        FileOpen(FileHandle, FileName, OpenMode.Binary)
        LireFichierBinaire = InputString(FileHandle, j)
        FileClose(FileHandle)
    End Function

    Function DateHeureEnMillisecondes() As String
        Dim ds As SYSTEMTIME
        GetSystemTime(ds)
        DateHeureEnMillisecondes = "" & VB6.Format(ds.wDay, "00") & "/" & VB6.Format(ds.wMonth, "00") & "/" & VB6.Format(ds.wYear, "0000") & " " & VB6.Format(ds.wHour, "00") & ":" & VB6.Format(ds.wMinute, "00") & ":" & VB6.Format(ds.wSecond, "00") & ":" & VB6.Format(ds.wMilliseconds, "000")
    End Function

    Sub WaitEnMsec(ByVal attente_globale_ms As Integer, ByRef arret_a_chaque_boucle_ms As Integer)
        'execute une sequence d'attente de XX millisecondes avec la possibilité d'executer régulièrement une instruction.
        'en evitant le deadlock sur un ordinateur distant lorsqu'il y a +40,000,000 de temps CPU.
        'Sinon appeler dodelay_ms qui appelle indirectement waitinmsec avec le bon nombre 
        'd'arguments.
        ' 
        'attente_globale_ms       combien de milliseconds doit durer l'attente
        ' 
        'arret_a_chaque_boucle_ms le nombre de millisecondes où le programme est arrete de maniere a
        '                         peut etre dire a Windows de traiter les autres messages dans la queue
        '                         memoire. Ainsi les caracteres entres au clavier, les ordres recus par
        '                         DDE, .. ne restent pas bloques en memoire trop longtemps. Donc toujours
        '                         mettre une valeur non nulle a arret_a_chaque_boucle_ms. Valeur suggeree 
        '                         : 50 
        ' 
        '   dodelay_ms(1000, 50)   attends durant 1000 milliseconds (1seconde) et arrete-toi toutes
        '                          les 50 millisecondes.
        '

        On Error GoTo ErrorHandler

        Dim non_fini As Integer
        Dim temps_a_arreter As Integer


        'la ligne suivante donnera un temps de retard d'environ 'attente_globale_ms'
        temps_a_arreter = GetTickCount() + attente_globale_ms

        Do
            'tests separes en 2 injectant un test non signe
            non_fini = temps_a_arreter - GetTickCount()
            If non_fini > attente_globale_ms Then
                'Prevu pour corriger le bug ou le GetTickCount en arrive a deborder.
                'passer 496 jours avec l'ordinateur sans le redemarrer et        HAPPY LUCK.
                temps_a_arreter = (GetTickCount() + attente_globale_ms)
            End If
            'endprevu

            System.Windows.Forms.Application.DoEvents()

            'Arret du process en cours pendant 50 ms.
            'La plupart des OS maintiennent un bloc par process de 40 ms.
            'Ainsi l'on donnera le temps au process launcher d'autres interrupts

            If arret_a_chaque_boucle_ms > 0 Then
                System.Threading.Thread.Sleep(arret_a_chaque_boucle_ms)
            End If
        Loop While Not (non_fini <= 0)

        Exit Sub

ErrorHandler:

    End Sub

    Function LireChampTable(ByRef bd As DAO.Database, ByRef table As String, ByRef clauseselect As String, ByRef champ As String) As Object
        'lire un enregistrement dans une table via DAO. 
        'les donnees sont retournees dans 'champ'
        '
        'exemple : timezone=LireChampTable(gdbbase, "configuration", "param='Timezone'", "valeurstr")

        Dim ss As String
        Dim rs As DAO.Recordset

        ss = "select * from " & table
        If clauseselect <> "" Then ss = ss & " where " & clauseselect

        rs = bd.OpenRecordset(ss)
        If Not rs.EOF Then
            LireChampTable = rs.Fields(champ).Value
        Else
            LireChampTable = System.DBNull.Value
        End If
        rs.Close()
    End Function

    Function VersionWindows() As String
        'retourne la version de Windows.

        Dim versionos As String 'contiendra le texte du retour
        Dim versioninfo As OSVERSIONINFO

        versionos = ""

        versioninfo.dwOSVersionInfoSize = 156 ' Taille de la Structure (sinon plantage de la fonction Windows)
        versioninfo.szCSDVersion = Space(128) ' Allouer de la mémoire
        GetVersionExA(versioninfo) ' Exécuter la fonction

        Select Case versioninfo.dwPlatformId
            Case VER_PLATFORM_WIN32s
                versionos = "Windows 3.1"
            Case VER_PLATFORM_WIN32_WINDOWS
                Select Case versioninfo.dwMinorVersion
                    Case 0
                        versionos = "Windows 95"
                    Case 10
                        If (versioninfo.dwBuildNumber And &HFFFF) = 2222 Then
                            versionos = "Windows 98SE"
                        Else
                            versionos = "Windows 98"
                        End If
                    Case 90
                        versionos = "Windows Me"
                End Select
            Case VER_PLATFORM_WIN32_NT
                Select Case versioninfo.dwMajorVersion
                    Case 3
                        versionos = "Windows NT 3.51"
                    Case 4
                        versionos = "Windows NT 4.0"
                    Case 5
                        Select Case versioninfo.dwMinorVersion
                            Case 0
                                versionos = "Windows 2000"
                            Case 1
                                versionos = "Windows XP"
                            Case 2
                                versionos = "Windows Server 2003"
                        End Select
                    Case 6
                        versionos = "Windows Vista"
                End Select
            Case Else : versionos = "Inconnu"
        End Select

        'Ajouter le service pack.
        If versionos <> "Failed" And versioninfo.wServicePackMajor <> 0 Then
            versionos = versionos & " Service Pack " & Trim(Str(versioninfo.wServicePackMajor)) & "." & Trim(Str(versioninfo.wServicePackMinor))
        End If
        VersionWindows = versionos

    End Function

End Class
