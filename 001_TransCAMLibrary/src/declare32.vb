Option Strict Off
Option Explicit On
Imports System.Windows.Forms

''' <summary>
''' Win32, licence and help entry points, plus project-wide state. The A aliases call the ANSI
''' variants, so strings are converted to the system code page.
''' </summary>
Public Module declare32
    'API Windows nécessaires
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function GetPrivateProfileint Lib "kernel32" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Passing Nothing as the key removes the whole section. Passing Nothing as the value removes
    ''' only that key.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpKeyName As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpString As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' The buffer must be pre-sized. The return value is the path length, or 0 on failure.
    ''' </summary>
    Public Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Handles and results are 32-bit Integer here, so these declarations assume a 32-bit process.
    ''' ShellExecute reports success with a value above 32.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpOperation As String, ByVal lpFile As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpParameters As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Const SW_SHOWNORMAL As Integer = 1

    Public Declare Function Flic32c_VerifLicence Lib "Flic32c.DLL" (ByVal lProduit As Integer, ByVal lModule As Integer, ByVal bDemander As Integer, ByVal bPremiereExecUniquement As Integer) As Integer
    ''' <summary>
    ''' Only the low 32 bits are returned; the high part comes back in lpFileSizeHigh. A low part of
    ''' -1 as Integer means 4294967295 unsigned, which is also the failure value, so check the last
    ''' error before trusting it.
    ''' </summary>
    Public Declare Function GetFileSize Lib "kernel32" (ByVal hFile As Integer, ByRef lpFileSizeHigh As Integer) As Integer
    ''' <summary>
    ''' This returns -1 on failure. Every other handle must be released with CloseHandle.
    ''' </summary>
    Public Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
    Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    ''' <summary>
    ''' Free bytes are SectorsPerCluster × BytesPerSector × FreeClusters. For example, 8 × 512 ×
    ''' 1000000 = 4096000000, which exceeds Integer.MaxValue (2147483647), so multiply as Long.
    ''' </summary>
    Public Declare Function GetDiskFreeSpace Lib "kernel32" Alias "GetDiskFreeSpaceA" (ByVal lpRootPathName As String, ByRef lpSectorsPerCluster As Integer, ByRef lpBytesPerSector As Integer, ByRef lpNumberOfFreeClusters As Integer, ByRef lpTotalNumberOfClusters As Integer) As Integer
    ''' <summary>
    ''' The returned path ends with a backslash. A return above nBufferLength means the buffer was
    ''' too small.
    ''' </summary>
    Public Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
    '
    ' Pour l'aide HTML MASTER
    Public Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
    ' 0 = l'aide est appelée par son nom. 15 = appel par le numéro de référence de ('l'aide
    Public Const HH_DISPLAY_TOPIC As Integer = 0

    Public Const HH_HELP_CONTEXT As Integer = 15
    '
    '
    Public Structure OFSTRUCT
        Dim cBytes As Byte
        Dim fFixedDisk As Byte
        Dim nErrCode As Short
        Dim Reserved1 As Short
        Dim Reserved2 As Short
        ''' <summary>
        ''' Call Initialize before using szPathName. VBFixedArray(128) is an upper bound, so the
        ''' array has 129 bytes.
        ''' </summary>
        <VBFixedArray(OFS_MAXPATHNAME)> Public szPathName() As Byte
        Public Sub Initialize()
            ReDim szPathName(OFS_MAXPATHNAME)
        End Sub
    End Structure
    Public Const OFS_MAXPATHNAME As Short = 128
    Public Const OF_READ As Integer = &H0
    ''' <summary>
    ''' As a signed Integer this is -2147483648, the same bit pattern the API expects.
    ''' </summary>
    Public Const GENERIC_READ As Integer = &H80000000
    Public Const FILE_SHARE_READ As Integer = &H1
    ''' <summary>
    ''' OPEN_EXISTING makes CreateFile fail instead of creating the file when it is missing.
    ''' </summary>
    Public Const OPEN_EXISTING As Short = 3
    Public Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    '
    'pour la gestion des licences
    Public Structure SECURITY_ATTRIBUTES
        ''' <summary>
        ''' Set nLength to the structure size, 12 bytes for three Integers, before passing it to
        ''' CreateFile.
        ''' </summary>
        Dim nLength As Integer
        Dim lpSecurityDescriptor As Integer
        Dim bInheritHandle As Integer
    End Structure
    '
    '
    ' POUR LA SOUS-TRAITANCE
    '
    Public vbnormal As Cursor = Cursors.Default

    'Déclaration des variables publiques à l'échelle du projet
    Public fsetatcurseur As Short
    Public typpar As Short
    Public controleorigine As Control
    Public soinsdentaires As Boolean

    Public hauteur1liste As Single
    Public devisepaiement As Short 'gestion de la devise de paiement en agf et AF (1=euros, 2 = autre)
    Public devisetarif As Short     ' tarif en euros ou en optics ?
    Public posteuro As String
    Public typemajbaseref As Short  ' experte ou full-web
    Public gestiontopm As Boolean
    Public testCNDA As Boolean
    Public gestionxml As Boolean
    Public siteinternet As String
    Public saisiedetaillee As Boolean
    Public retoursreglement As Boolean ' date par dt, decompte, pas payé, payé, quelle banque, quel code rejet
    '                                   si 1 et si pas fichier paiement, est ce que ds listfacture existe champs banque
    '                                   où doit on aller chercher les dernieres pages de login et mdp
    '                                   sous access ou  txt ou xml
    Public widentrsp As Integer
    Public choixatencours As Boolean
    Public moinsnumerique As Boolean
    ' pour etre compatible avec compta non auto envoie de pav à kine ou zzz
    ' si pas envoyée sur zzz, plus gros caser kine * 60/70, si modif, créer l'icone 
    ' pour pas avoir à envoyer tt le pav
    Public Const coefkkckepav As Short = 60
    Public Const coefzznpav As Short = 70

    Public abandonsortie As Short
End Module
