' Binds the native FISISV32.DLL for the rest of the program. Each Declare maps a VB name to a DLL
' entry point, mostly through an Alias, grouped by area: data blocs, GZIP and ZIP compression,
' CRC, the referential, secure messaging, access readers, card reading, FSE lots, and the RSS,
' Internet and Wanadoo transports. Data goes out as strings or byte arrays, often with a separate
' length, and every Declare returns a 32-bit Integer status; one managed wrapper widens the GZIP
' decompression result to Long. The module also holds two shared fields, SSV_LibelleDerniereErreur
' and fisisvdossierlog, both typed String by their single As clause. Nothing here enforces an
' order of calls, so any sequence the library needs is kept by the callers.
Option Strict Off

Partial Public Module Fisisv32
    '------------------------------------------------------------------------------
    ' Description des codes erreurs retournées par la DLL
    ' - code erreur 0 : OK
    ' - code erreur < 0 : erreur => Description de l'erreur accessible par la 
    '   fonction FISISV_LibelleDerniereErreur()
    ' - code erreur > 0 : warning => Aucun message associé; le code erreur doit 
    '   être testé directement par l'IHM
    '------------------------------------------------------------------------------

    '------------------------------------------------
    ' Fonctions generiques
    '------------------------------------------------
    Public SSV_LibelleDerniereErreur, fisisvdossierlog As String

    ''' <summary>
    ''' A VB Boolean goes to a Declare as a 4-byte Win32 BOOL by default, so the native side
    ''' receives a 32-bit value, zero for False and nonzero for True, not a single byte.
    ''' </summary>
    Declare Function FISISV_Test Lib "FISISV32.DLL" Alias "FISISV_Test" (ByVal b As Boolean) As Integer

    ''' <summary>
    ''' With no Ansi, Unicode or Auto modifier, a Declare uses the ANSI character set. Each String
    ''' is converted to the system code page and zero-terminated, so a path or name holding
    ''' characters outside that page reaches the DLL with those characters replaced.
    ''' </summary>
    Declare Function FISISV_ChargerApplication Lib "FISISV32.DLL" Alias "FISISV_ChargerApplication" (ByVal pResLecteur As String, ByVal pTypeAppli As String, ByVal pVersionAppli As String, ByVal pFileName As String) As Integer

    '------------------------------------------------
    ' Fonctions pour la gestion des DataBlocs
    '------------------------------------------------
    Declare Function FISISV_DATABLOC_Creer Lib "FISISV32.DLL" Alias "FISISV_DATABLOC_Creer" (ByVal lTypeStructure As Integer) As Integer

    ''' <summary>
    ''' pChamp carries no length, so the native side has only the terminating zero to find the end
    ''' of the field.
    ''' </summary>
    Declare Function FISISV_DATABLOC_AjouterChamp Lib "FISISV32.DLL" Alias "FISISV_DATABLOC_AjouterChamp" (ByVal pChamp As String) As Integer

    ''' <summary>
    ''' lLongChamp tells the native side how many characters of pChamp to take. A terminating zero
    ''' cannot give that when the field itself holds Chr(0).
    ''' </summary>
    Declare Function FISISV_DATABLOC_AjouterChampBinaire Lib "FISISV32.DLL" Alias "FISISV_DATABLOC_AjouterChampBinaire" (ByVal pChamp As String, ByVal lLongChamp As Integer) As Integer

    ''' <summary>
    ''' pbuf reaches the DLL as a pointer to an ANSI copy, and lbuf is the only size the native side
    ''' learns. lbuf should therefore not exceed the length of the string passed.
    ''' </summary>
    Declare Function FISISV_DATABLOC_RecupererBufferSSV Lib "FISISV32.DLL" Alias "FISISV_DATABLOC_RecupererBufferSSV" (ByVal pbuf As String, ByVal lbuf As Integer) As Integer

    ''' <summary>
    ''' Same pbuf and lbuf pairing as the SSV variant above; only the entry point differs.
    ''' </summary>
    Declare Function FISISV_DATABLOC_RecupererBufferVB Lib "FISISV32.DLL" Alias "FISISV_DATABLOC_RecupererBufferVB" (ByVal pbuf As String, ByVal lbuf As Integer) As Integer

    ''' <summary>
    ''' Unlike the two Recuperer calls, no length goes with pbuf here, so the terminating zero alone
    ''' marks where the buffer ends.
    ''' </summary>
    Declare Function FISISV_DATABLOC_ChargerBufferSSV Lib "FISISV32.DLL" Alias "FISISV_DATABLOC_ChargerBufferSSV" (ByVal pbuf As String) As Integer

    '------------------------------------------------
    ' Fonctions pour la gestion des fichiers compresses avec ZLIB
    '------------------------------------------------
    Declare Function FISISV_ZLIB_Compresser_buffer_GZIP Lib "FISISV32.DLL" Alias "FISISV_ZLIB_Compresser_buffer_GZIP" (ByVal dest() As Byte, ByRef destLen As Integer, ByVal source() As Byte, ByVal sourceLen As Integer) As Integer

    ''' <summary>
    ''' Same byte buffers and lengths as the call above, with pName added as one more ANSI string
    ''' after them.
    ''' </summary>
    Declare Function FISISV_ZLIB_Compresser_buffer_GZIP_Name Lib "FISISV32.DLL" Alias "FISISV_ZLIB_Compresser_buffer_GZIP_Name" (ByVal dest() As Byte, ByRef destLen As Integer, ByVal source() As Byte, ByVal sourceLen As Integer, ByVal pName As String) As Integer

    ''' <summary>
    ''' Has no output parameter, so the returned Integer is the whole answer. The compressed bytes
    ''' and their count are its only inputs.
    ''' </summary>
    Declare Function FISISV_ZLIB_Get_Taille_Decompressee_buffer_GZIP Lib "FISISV32.DLL" Alias "FISISV_ZLIB_Get_Taille_Decompressee_buffer_GZIP" (ByVal source() As Byte, ByVal sourceLen As Integer) As Integer
    Declare Function FISISV_ZLIB_Decompresser_buffer_GZIP Lib "FISISV32.DLL" Alias "FISISV_ZLIB_Decompresser_buffer_GZIP" (ByVal dest() As Byte, ByRef destLen As Integer, ByVal source() As Byte, ByVal sourceLen As Integer) As Integer

    ''' <summary>
    ''' Returns a status code, which its one caller (SMTPUtil.CompressZLIB_FisiSV32_fichier) keeps
    ''' without reading it: that caller opens outFile after the call.
    ''' </summary>
    Declare Function FISISV_ZLIB_Compresser_GZIP Lib "FISISV32.DLL" Alias "FISISV_ZLIB_Compresser_GZIP" (ByVal pFile As String, ByVal outFile As String) As Integer

    ''' <summary>
    ''' Returns Long, which is 64 bits in VB.NET, while the native entry returns a 32-bit Integer that
    ''' is read at its own width and then widened. Test the result for 0, a negative error or
    ''' a positive warning.
    ''' </summary>
    Public Function FISISV_ZLIB_Decompresser_GZIP(ByVal pZipFile As String) As Long
        ' Widening from Integer to Long keeps the sign: a native -3 comes back as -3L and 0 as 0L,
        ' so the same zero, negative and positive tests apply.
        Return FISISV_ZLIB_Decompresser_GZIP_Natif(pZipFile)
    End Function

    ''' <summary>
    ''' Private and aliased to the same native entry, so the wrapper above is the only public route
    ''' to it. Two members with the same parameters cannot share the name
    ''' FISISV_ZLIB_Decompresser_GZIP, hence the suffix.
    ''' </summary>
    Private Declare Function FISISV_ZLIB_Decompresser_GZIP_Natif Lib "FISISV32.DLL" Alias "FISISV_ZLIB_Decompresser_GZIP" (ByVal pZipFile As String) As Integer

    ''' <summary>
    ''' Arguments run source file first, then archive, while the decompression below takes the
    ''' archive first. Swapping them passes the paths in the wrong roles without any build error.
    ''' </summary>
    Declare Function FISISV_ZLIB_Compresser_ZIP Lib "FISISV32.DLL" Alias "FISISV_ZLIB_Compresser_ZIP" (ByVal pFile As String, ByVal pZipFile As String) As Integer

    Declare Function FISISV_ZLIB_Decompresser_ZIP Lib "FISISV32.DLL" Alias "FISISV_ZLIB_Decompresser_ZIP" (ByVal pZipFile As String, ByVal pFile As String) As Integer

    '------------------------------------------------
    ' Fonctions pour le CRC
    '------------------------------------------------
    Declare Function FISISV_CalculCRCFichier Lib "FISISV32.DLL" Alias "FISISV_CalculCRCFichier" (ByVal pFile As String) As Integer

    '------------------------------------------------
    ' Fonctions pour la gestion du référentiel
    '------------------------------------------------
    Declare Function FISISV_InitLIB Lib "FISISV32.DLL" Alias "FISISV_InitLIB" () As Integer

    Declare Function FISISV_TermLIB Lib "FISISV32.DLL" Alias "FISISV_TermLIB" () As Integer

    ''' <summary>
    ''' convention goes by value as a 32-bit Integer, the only argument the referential
    ''' initialisation takes here, unlike FISISV_InitLIB.
    ''' </summary>
    Declare Function FISISV_SRT_InitLIB Lib "FISISV32.DLL" Alias "FISISV_SRT_InitLIB" (ByVal convention As Integer) As Integer

    Declare Function FISISV_SRT_TermLIB Lib "FISISV32.DLL" Alias "FISISV_SRT_TermLIB" () As Integer

    Declare Function FISISV_SRT_LireVersion Lib "FISISV32.DLL" Alias "FISISV_SRT_LireVersion" () As Integer

    Declare Function FISISV_SRT_SauvegarderReferentiel Lib "FISISV32.DLL" Alias "FISISV_SRT_SauvegarderReferentiel" (ByVal pCommentaire As String) As Integer

    ''' <summary>
    ''' The keyword travels as an ANSI string and lCadreRecherche as a 32-bit value, in that order.
    ''' </summary>
    Declare Function FISISV_SRT_RechercherParMotCle Lib "FISISV32.DLL" Alias "FISISV_SRT_RechercherParMotCle" (ByVal pMotCle As String, ByVal lCadreRecherche As Integer) As Integer

    Declare Function FISISV_SRT_RechercherParFiltre Lib "FISISV32.DLL" Alias "FISISV_SRT_RechercherParFiltre" (ByVal pFiltre As String) As Integer

    Declare Function FISISV_SRT_CommencerZoneEntree Lib "FISISV32.DLL" Alias "FISISV_SRT_CommencerZoneEntree" () As Integer

    ''' <summary>
    ''' pBloc goes as ANSI here: one byte per character in a single-byte code page. The TLA variant
    ''' sends UTF-16, two bytes per character, so the same text differs in encoding and byte width
    ''' between the two.
    ''' </summary>
    Declare Function FISISV_SRT_CompleterZoneEntree Lib "FISISV32.DLL" Alias "FISISV_SRT_CompleterZoneEntree" (ByVal pBloc As String, ByVal pBlocLen As Integer) As Integer

    Declare Function FISISV_SRT_AfficherZoneEntree Lib "FISISV32.DLL" Alias "FISISV_SRT_AfficherZoneEntree" () As Integer

    ''' <summary>
    ''' Identifier and date travel as two separate ANSI strings with no length, each ending at its
    ''' terminating zero.
    ''' </summary>
    Declare Function FISISV_SRT_ConsulterDonnee Lib "FISISV32.DLL" Alias "FISISV_SRT_ConsulterDonnee" (ByVal pIdentifiant As String, ByVal pDateReferenceAAAAMMJJ As String) As Integer

    Declare Function FISISV_SRT_ModifierDonnee Lib "FISISV32.DLL" Alias "FISISV_SRT_ModifierDonnee" (ByVal pIdentifiant As String, ByVal pDateEffetAAAAMMJJ As String) As Integer

    Declare Function FISISV_SRT_AnnulerModification Lib "FISISV32.DLL" Alias "FISISV_SRT_AnnulerModification" (ByVal pIdentifiant As String) As Integer

    Declare Function FISISV_SRT_ControlerDonnees Lib "FISISV32.DLL" Alias "FISISV_SRT_ControlerDonnees" (ByVal pIdentifiant As String, ByVal pDateReferenceAAAAMMJJ As String) As Integer

    Declare Function FISISV_SRT_AppliquerRegle Lib "FISISV32.DLL" Alias "FISISV_SRT_AppliquerRegle" (ByVal pIdentifiant As String) As Integer

    Declare Function FISISV_SRT_ControleComplet Lib "FISISV32.DLL" Alias "FISISV_SRT_ControleComplet" () As Integer

    '------------------------------------------------
    ' Fonctions pour le Système de Messagerie Sécurisée
    '------------------------------------------------
    Declare Function FISISV_STS_InitLIB Lib "FISISV32.DLL" Alias "FISISV_STS_InitLIB" () As Integer

    Declare Function FISISV_STS_TermLIB Lib "FISISV32.DLL" Alias "FISISV_STS_TermLIB" () As Integer

    Declare Function FISISV_STS_LireVersion Lib "FISISV32.DLL" Alias "FISISV_STS_LireVersion" () As Integer

    Declare Function FISISV_STS_CommencerZoneEntree Lib "FISISV32.DLL" Alias "FISISV_STS_CommencerZoneEntree" () As Integer

    ''' <summary>
    ''' Declared exactly like the referential's CompleterZoneEntree. Only the entry point differs,
    ''' so a block and its length are passed the same way to both.
    ''' </summary>
    Declare Function FISISV_STS_CompleterZoneEntree Lib "FISISV32.DLL" Alias "FISISV_STS_CompleterZoneEntree" (ByVal pBloc As String, ByVal pBlocLen As Integer) As Integer

    Declare Function FISISV_STS_AfficherZoneEntree Lib "FISISV32.DLL" Alias "FISISV_STS_AfficherZoneEntree" () As Integer

    Declare Function FISISV_STS_Assistance Lib "FISISV32.DLL" Alias "FISISV_STS_Assistance" (ByVal pMotifAppel As String, ByVal lPorteeAppel As Integer) As Integer

    Declare Function FISISV_STS_Tarification Lib "FISISV32.DLL" Alias "FISISV_STS_Tarification" (ByVal pMotifAppel As String) As Integer

    '------------------------------------------------
    ' Fonctions pour la gestion des Tablettes Lecteurs d'Acces
    '------------------------------------------------
    Declare Function FISISV_TLA_IdentifierTLA Lib "FISISV32.DLL" Alias "FISISV_TLA_IdentifierTLA" (ByVal pResLecteur As String, ByVal pNumVersionCDC As String) As Integer

    Declare Function FISISV_TLA_DechargerFseTLA Lib "FISISV32.DLL" Alias "FISISV_TLA_DechargerFseTLA" (ByVal pResCPS As String, ByVal pResLecteur As String, ByVal pCodePorteur As String, ByVal pNumFacturation As String) As Integer

    ''' <summary>
    ''' Takes the same four string arguments as FISISV_TLA_DechargerFseTLA, in the same order, but
    ''' binds to the separate _NC entry point.
    ''' </summary>
    Declare Function FISISV_TLA_DechargerFseTLA_NC Lib "FISISV32.DLL" Alias "FISISV_TLA_DechargerFseTLA_NC" (ByVal pResCPS As String, ByVal pResLecteur As String, ByVal pCodePorteur As String, ByVal pNumFacturation As String) As Integer

    Declare Function FISISV_TLA_DechargerBeneficiaires Lib "FISISV32.DLL" Alias "FISISV_TLA_DechargerBeneficiaires" (ByVal pResCPS As String, ByVal pResLecteur As String, ByVal pCodePorteur As String, ByVal pNumFacturation As String) As Integer

    ''' <summary>
    ''' Adds pTypeDonnees as a fifth string after the four arguments that the TLA unloading calls
    ''' share.
    ''' </summary>
    Declare Function FISISV_TLA_EffacerTLA Lib "FISISV32.DLL" Alias "FISISV_TLA_EffacerTLA" (ByVal pResCPS As String, ByVal pResLecteur As String, ByVal pCodePorteur As String, ByVal pNumFacturation As String, ByVal pTypeDonnees As String) As Integer

    Declare Function FISISV_TLA_CommencerZoneEntree Lib "FISISV32.DLL" Alias "FISISV_TLA_CommencerZoneEntree" () As Integer

    ' The group may hold bytes (the FSE header's group 200 begins with two Chr(0)), which an ANSI
    ' string would cut: it goes whole, as UTF-16.
    Declare Function FISISV_TLA_CompleterZoneEntree Lib "FISISV32.DLL" Alias "FISISV_TLA_CompleterZoneEntree" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pBloc As String, ByVal pBlocLen As Integer) As Integer

    Declare Function FISISV_TLA_ChargerDonneesTLA Lib "FISISV32.DLL" Alias "FISISV_TLA_ChargerDonneesTLA" (ByVal pResLecteur As String) As Integer

    ''' <summary>
    ''' Needs only the reader and the billing number, unlike the unloading calls, which also take
    ''' pResCPS and pCodePorteur.
    ''' </summary>
    Declare Function FISISV_TLA_ChargerFacturesPdT Lib "FISISV32.DLL" Alias "FISISV_TLA_ChargerFacturesPdT" (ByVal pResLecteur As String, ByVal pNumFacturation As String) As Integer

    Declare Function FISISV_TLA_DechargerFacturesPdT Lib "FISISV32.DLL" Alias "FISISV_TLA_DechargerFacturesPdT" (ByVal pResCPS As String, ByVal pResLecteur As String, ByVal pCodePorteur As String, ByVal pNumFacturation As String) As Integer

    Declare Function FISISV_TLA_TraduireFSE Lib "FISISV32.DLL" Alias "FISISV_TLA_TraduireFSE" () As Integer

    Declare Function FISISV_TLA_SecuriserFacture Lib "FISISV32.DLL" Alias "FISISV_TLA_SecuriserFacture" (ByVal pResCPS As String, ByVal pResLecteur As String, ByVal pCodePorteur As String, ByVal pNoLogSituation As String, ByVal pNumFacturation As String) As Integer

    '------------------------------------------------
    ' Fonction de gestion des Facturettes dans les TLA
    '------------------------------------------------
    Declare Function FISISV_TerminerFSE Lib "FISISV32.DLL" Alias "FISISV_TerminerFSE" (ByVal pLecteurCPS As String, ByVal pLecteurVIT As String, ByVal pCodePorteur As String, ByVal mFactureACreer As Integer, ByVal lModeSecur As Integer) As Integer

    '------------------------------------------------
    ' Fonctions pour la gestion des lectures sur borne TLA ou douchette
    '------------------------------------------------
    Declare Function FISISV_LireCarteVITALE Lib "FISISV32.DLL" Alias "FISISV_LireCarteVITALE" (ByVal pLecteur As String, ByVal pDateJour As String, ByVal pDatePres As String) As Integer

    ''' <summary>
    ''' pResLecteur and pFileName both go as ANSI, so a file name outside the system code page
    ''' arrives altered.
    ''' </summary>
    Declare Function FISISV_ChargerLecteur Lib "FISISV32.DLL" Alias "FISISV_ChargerLecteur" (ByVal pResLecteur As String, ByVal pFileName As String) As Integer

    Declare Function FISISV_LireDroitsVitale Lib "FISISV32.DLL" Alias "FISISV_LireDroitsVitale" (ByVal pRessourcePS As String, ByVal pRessourceLecteur As String, ByVal pCodePorteur As String, ByVal pDateJourAAAAMMJJ As String) As Integer

    ''' <summary>
    ''' Follows the same pbuf and lbuf pattern as the data bloc buffers, for the reader named by
    ''' pLecteur.
    ''' </summary>
    Declare Function FISISV_LireDateLecteur Lib "FISISV32.DLL" Alias "FISISV_LireDateLecteur" (ByVal pLecteur As String, ByVal pbuf As String, ByVal lbuf As Integer) As Integer

    Declare Function FISISV_MajDateLecteur Lib "FISISV32.DLL" Alias "FISISV_MajDateLecteur" (ByVal pLecteur As String, ByVal pbuf As String, ByVal lbuf As Integer) As Integer

    ''' <summary>
    ''' Takes only the reader, so the result is conveyed solely by the returned Integer.
    ''' </summary>
    Declare Function FISISV_TestPresenceCPS Lib "FISISV32.DLL" Alias "FISISV_TestPresenceCPS" (ByVal pLecteur As String) As Integer

    '------------------------------------------------
    ' Fonctions de verifications 
    '------------------------------------------------
    Declare Function FISISV_VerifCRCFichier Lib "FISISV32.DLL" Alias "FISISV_VerifCRCFichier" (ByVal pFile As String) As Integer

    '------------------------------------------------
    ' Fonctions d'écriture du fichier de traces
    '------------------------------------------------
    Declare Function FISISV_ActiverTrace Lib "FISISV32.DLL" Alias "FISISV_ActiverTrace" () As Integer

    '------------------------------------------------
    ' Fonctions d'utilitaires
    '------------------------------------------------
    Declare Function FISISV_VersionNumber Lib "FISISV32.DLL" Alias "FISISV_VersionNumber" () As Integer

    Declare Function FISISV_VersionString Lib "FISISV32.DLL" Alias "FISISV_VersionString" (ByVal pbuf As String, ByVal lbuf As Integer) As Integer

    ''' <summary>
    ''' iIndex picks the group and lbuf gives the room in pbuf. For a table answer or card group,
    ''' that room is SSVTAILLEBUFFER, so pbuf is a 64000-character string and lbuf is 64000.
    ''' </summary>
    Declare Function FISISV_RecupStruct Lib "FISISV32.DLL" Alias "FISISV_RecupStruct" (ByVal iIndex As Integer, ByVal pbuf As String, ByVal lbuf As Integer) As Integer

    '------------------------------------------------
    ' Fonction obligatoires pour la FSV
    '------------------------------------------------
    Declare Function FISISV_LireCartePS Lib "FISISV32.DLL" (ByVal pLecteurCPS As String, ByVal pLecteurVIT As String, ByVal pCodePorteur As String) As Integer

    Declare Function FISISV_CommencerFSE Lib "FISISV32.DLL" Alias "FISISV_CommencerFSE" () As Integer

    ''' <summary>
    ''' Same block and length shape as the other CompleterZoneEntree declarations, sent as ANSI.
    ''' </summary>
    Declare Function FISISV_CompleterFSE Lib "FISISV32.DLL" Alias "FISISV_CompleterFSE" (ByVal pBloc As String, ByVal pBlocLen As Integer) As Integer

    Declare Function FISISV_CommencerLot Lib "FISISV32.DLL" Alias "FISISV_CommencerLot" () As Integer

    Declare Function FISISV_CompleterLot Lib "FISISV32.DLL" Alias "FISISV_CompleterLot" (ByVal pBloc As String, ByVal pBlocLen As Integer) As Integer

    ''' <summary>
    ''' This declaration and the next two have no Alias, so the entry point looked up is the VB name
    ''' itself. Renaming one of them breaks the binding only when it is first called at run time,
    ''' not at build time.
    ''' </summary>
    Declare Function FISISV_TerminerLot Lib "FISISV32.DLL" (ByVal pLecteurCPS As String, ByVal pLecteurVIT As String, ByVal pCodePorteur As String) As Integer

    Declare Function FISISV_TraduireARL Lib "FISISV32.DLL" (ByVal pBufferARL As String, ByVal lBufARLLen As Integer) As Integer

    Declare Function FISISV_RecupererLot Lib "FISISV32.DLL" (ByVal pBuffer As String, ByVal lBufLen As Integer) As Integer

    Declare Function FISISV_LireConfiguration Lib "FISISV32.DLL" Alias "FISISV_LireConfiguration" () As Integer

    ''' <summary>
    ''' Three buffers, each followed by its own length. The six arguments are matched by position,
    ''' so each length must stay right after its buffer.
    ''' </summary>
    Declare Function FISISV_FormaterFichier Lib "FISISV32.DLL" Alias "FISISV_FormaterFichier" (ByVal pBuffer10 As String, ByVal lBuf10Len As Integer, ByVal pBuffer12 As String, ByVal lBuf12Len As Integer, ByVal pBuffer14 As String, ByVal lBuf14Len As Integer) As Integer

    '------------------------------------------------
    ' Fonctions pour les dialogues logiciel - Transports RSS normalisés
    '------------------------------------------------
    Declare Function FISISV_RSSinit Lib "FISISV32.DLL" Alias "FISISV_RSSinit" () As Integer

    Declare Function FISISV_RSSlogin Lib "FISISV32.DLL" Alias "FISISV_RSSlogin" (ByVal pIdNatPS As String) As Integer

    ''' <summary>
    ''' Five ANSI strings passed by position, matching the Internet and Wanadoo send declarations
    ''' argument for argument.
    ''' </summary>
    Declare Function FISISV_RSSsend Lib "FISISV32.DLL" Alias "FISISV_RSSsend" (ByVal pAdExp As String, ByVal pAdDest As String, ByVal pSujet As String, ByVal pTypeFichier As String, ByVal pfichier As String) As Integer

    Declare Function FISISV_RSSlogout Lib "FISISV32.DLL" Alias "FISISV_RSSlogout" () As Integer

    Declare Function FISISV_RSSclose Lib "FISISV32.DLL" Alias "FISISV_RSSclose" () As Integer

    ''' <summary>
    ''' pInPath, pErrPath and pSelectSujet go as three ANSI strings. The same three-string shape is
    ''' declared for the Internet and Wanadoo receives.
    ''' </summary>
    Declare Function FISISV_RSSreceive Lib "FISISV32.DLL" Alias "FISISV_RSSreceive" (ByVal pInPath As String, ByVal pErrPath As String, ByVal pSelectSujet As String) As Integer

    '------------------------------------------------
    ' Fonctions pour les dialogues logiciel - Transports INTERNET sécursiés
    '------------------------------------------------
    Declare Function FISISV_INTERNETinit Lib "FISISV32.DLL" Alias "FISISV_INTERNETinit" () As Integer

    ''' <summary>
    ''' The Internet transport declares separate SMTP and POP logins, and separate logouts below.
    ''' RSS and Wanadoo each declare a single login and logout, so callers of this transport have
    ''' two sessions to open and close.
    ''' </summary>
    Declare Function FISISV_INTERNETloginSMTP Lib "FISISV32.DLL" Alias "FISISV_INTERNETloginSMTP" (ByVal pIdNatPS As String) As Integer

    Declare Function FISISV_INTERNETloginPOP Lib "FISISV32.DLL" Alias "FISISV_INTERNETloginPOP" (ByVal pIdNatPS As String) As Integer

    Declare Function FISISV_INTERNETsend Lib "FISISV32.DLL" Alias "FISISV_INTERNETsend" (ByVal pAdExp As String, ByVal pAdDest As String, ByVal pSujet As String, ByVal pTypeFichier As String, ByVal pfichier As String) As Integer

    Declare Function FISISV_INTERNETlogoutSMTP Lib "FISISV32.DLL" Alias "FISISV_INTERNETlogoutSMTP" () As Integer

    Declare Function FISISV_INTERNETlogoutPOP Lib "FISISV32.DLL" Alias "FISISV_INTERNETlogoutPOP" () As Integer

    Declare Function FISISV_INTERNETclose Lib "FISISV32.DLL" Alias "FISISV_INTERNETclose" () As Integer

    Declare Function FISISV_INTERNETreceive Lib "FISISV32.DLL" Alias "FISISV_INTERNETreceive" (ByVal pInPath As String, ByVal pErrPath As String, ByVal pSelectSujet As String) As Integer

    '------------------------------------------------
    ' Fonctions pour les dialogues logiciel - Transports WANADOO sécursiés
    '------------------------------------------------
    Declare Function FISISV_WANADOOinit Lib "FISISV32.DLL" Alias "FISISV_WANADOOinit" () As Integer

    ''' <summary>
    ''' Takes the same single pIdNatPS string as FISISV_RSSlogin.
    ''' </summary>
    Declare Function FISISV_WANADOOlogin Lib "FISISV32.DLL" Alias "FISISV_WANADOOlogin" (ByVal pIdNatPS As String) As Integer

    Declare Function FISISV_WANADOOsend Lib "FISISV32.DLL" Alias "FISISV_WANADOOsend" (ByVal pAdExp As String, ByVal pAdDest As String, ByVal pSujet As String, ByVal pTypeFichier As String, ByVal pfichier As String) As Integer

    Declare Function FISISV_WANADOOlogout Lib "FISISV32.DLL" Alias "FISISV_WANADOOlogout" () As Integer

    Declare Function FISISV_WANADOOclose Lib "FISISV32.DLL" Alias "FISISV_WANADOOclose" () As Integer

    Declare Function FISISV_WANADOOreceive Lib "FISISV32.DLL" Alias "FISISV_WANADOOreceive" (ByVal pInPath As String, ByVal pErrPath As String, ByVal pSelectSujet As String) As Integer

    '------------------------------------------------
    ' Référentiel (SRT) : tables TB consultées par le CCAM
    '------------------------------------------------
    ''' <summary>
    ''' Room given to FISISV_RecupStruct for one group of an answer, as the CCAM search reads a table
    ''' answer and the card readings read the card's groups (64000 characters).
    ''' </summary>
    Public Const SSVTAILLEBUFFER As Integer = 64000
    ''' <summary>The last slot of facfse.prest that a care line can take.</summary>
    Public Const SSVMAXPRESTA As Integer = 202
    ''' <summary>
    ''' Group types of the table consultations (TB): the practitioner context sent with a request, and
    ''' the regrouping codes, their modifications and the search result read back. The numbers are
    ''' those the FISISV32 stand-in gives these groups; its referential is empty (a search gives a
    ''' 3920 group with no act).
    ''' </summary>
    Public Const SSVTypTB_Intervenant As Integer = 3901
    ''' <summary>
    ''' Plain Integer constants that reach the library only as numbers. A mistyped value asks for a
    ''' different group type without any build error.
    ''' </summary>
    Public Const SSVTypTB_CodeRegroupementActeCCAM As Integer = 3911
    Public Const SSVTypTB_Modifications As Integer = 3912
    Public Const SSVTypTB_Resultat_Recherche As Integer = 3920
End Module
