' Builds diagnostic text lists describing the installation: application version, Windows folders,
' INI settings, database paths, mailbox paths, versions reported by the SESAM-Vitale access
' library for the reader, SRT, STS, TLA and CPS parts, and table versions stored in the database.
' INI values come from GetPrivateProfileint and GetPrivateProfileString, mostly against the file
' named by tcecini. Library data follows a fixed pattern: call a read function such as
' FISISV_LireConfiguration, then fetch numbered blocks with FISISV_RecupStruct into a
' 32000-character buffer, and parse a block with InterfaceSSV.SSVBuffer2Bloc only when the
' returned group code matches. getInfos produces section-tagged lines; getInfosLecteur produces a
' reader-only report and uses SpecDate to format timestamps.
Imports Microsoft.VisualBasic.Compatibility

Module mInfos
	''' <summary>
	''' Returns one line per fact, each prefixed by a bracketed section tag, with empty strings
	''' between sections. It reads shared state (tcecini, G_modedemonstration, icompression,
	''' modecentredesante, situcps/situec, optioncoordination, modeTLA, G_resVitale, bdd) and
	''' assigns the module-level RSStest as a side effect.
	''' </summary>
	Public Function getInfos() As List(Of String)
		Dim j As Short
		Dim res As Integer
		' The same 32000-character buffer is reused for every FISISV_RecupStruct call, and the
		' length passed to each call matches this size.
		Dim bloc As VB6.FixedLengthString = New VB6.FixedLengthString(32000)
		Dim fds As SSVBloc
		Dim vers As String
		' Reused for every INI string read and for the Windows folder. Each call returns the
		' number of characters written, so only Left(value, res) is used; characters past res may
		' still hold an earlier, longer value.
		Dim nomdll As VB6.FixedLengthString = New VB6.FixedLengthString(255)
		Dim temp As String
		Dim nbcomposant As Integer
		Dim protocole As String
		Dim echap As String
		Dim entry As String
		Dim mListe As New List(Of String)
		Dim vTemp As String
		Dim i As Integer
		Dim Dll As String
		Dim monrec As DAO.Recordset

		' Any nonzero encoursagrement adds this suffix to the version line, but the debug block
		' further down appears only when the value is exactly 1.
		If GetPrivateProfileint("general", "encoursagrement", 0, tcecini) = 0 Then
			echap = ""
		Else
			echap = " [Mode développement - Ctrl+F12=Mode utilisateur]"
		End If

		If G_modedemonstration Then
			'Version démonstration -- spécifique pour ne pas signer
			mListe.Add("[STR] TransCAM version " & VB6.Format(My.Application.Info.Version.Major, "00") & "." & VB6.Format(My.Application.Info.Version.Minor, "00") & "." & VB6.Format(My.Application.Info.Version.Build, "00") & "." & VB6.Format(My.Application.Info.Version.Revision, "00") & " (Démonstration)" & echap)
		Else
			mListe.Add("[STR] TransCAM version " & VB6.Format(My.Application.Info.Version.Major, "00") & "." & VB6.Format(My.Application.Info.Version.Minor, "00") & "." & VB6.Format(My.Application.Info.Version.Build, "00") & "." & VB6.Format(My.Application.Info.Version.Revision, "00") & echap)
		End If
		mListe.Add("[STR] Cahier des charges SESAM-Vitale :  - CdC 1.40.12")
		If Len("1.40.12.2") > 0 Then
			mListe.Add("[STR] Socle Technique de Référence : 1.40.12.2")
		End If
		mListe.Add("[STR] Type d'O.S. : 7 (Windows 32/64 bits)")
		mListe.Add("")

		mListe.Add("[SYS] Dossier Windows : " & GetWindowsDir())
		mListe.Add("[SYS] Dossier Système : " & GetWindowsSystemDir())
		mListe.Add("[SYS] Dossier Temporaire : " & GetWindowsTempDir())
		mListe.Add("[SYS] Fichier galss.ini : c:\windows\galss.ini")

		' The date line is added only when Dir finds this file, which is built from the
		' application folder, the assembly name and ".EXE".
		entry = My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".EXE"
		mListe.Add("[SYS] Application : " & entry)
		If Dir(entry) <> "" Then
			If IsDate(FileDateTime(entry)) Then
				mListe.Add("[SYS] Date de génération : " & FileDateTime(entry))
			End If
		End If

		res = GetPrivateProfileint("general", "paslect", 0, tcecini)
		If res <> 0 Then
			mListe.Add("[SYS] Mode ""sans lecteur SESAM-Vitale""")
		End If

		res = FISISV_VersionNumber()
		' Str puts a leading space before a positive number, and Trim removes it. The digits are
		' then split by position: the first two give the bitness, the third the major number and
		' the fourth and fifth the minor number. For example, 32105 becomes "1.05 (32 bits)".
		vers = Trim(Str(res))
		mListe.Add("[SYS] Bibliothèque interne d'accès SESAM-Vitale : version " & Mid(vers, 3, 1) & "." & Mid(vers, 4, 2) & " (" & Left(vers, 2) & " bits)")

		res = fisuti32_VersionNumber()
		' Here the first digit is the major number and the last two are the minor number, so 305
		' is shown as "3.05".
		vers = Trim(Str(res))
		mListe.Add("[SYS] Bibliothèque d'outils FISUTI32 version " & Left(vers, 1) & "." & Right(vers, 2) & " (32 bits)")

		' The protocol defaults to 1 when the key is absent. Codes 0 and 4 both map to Xmodem, and
		' any value outside 0–4 maps to the last label.
		res = GetPrivateProfileint("ParamEnv", "protocole", 1, tcecini)
		' The test centre number defaults to 999 and is only printed when RSS test mode is on.
		nbcomposant = GetPrivateProfileint("RSS", "centretest", 999, tcecini)
		Select Case res
			Case 0 : protocole = "Xmodem"
			Case 1 : protocole = "Réseau Santé Social"
			Case 2 : protocole = "Internet"
			Case 3 : protocole = "Wanadoo santé"
			Case 4 : protocole = "Xmodem"
			Case Else : protocole = "Liberalis"
		End Select
		' RSStest is not declared locally, so this read also updates the shared value used
		' elsewhere.
		RSStest = GetPrivateProfileint("RSS", "test", 0, tcecini)
		If RSStest = 0 Then
			mListe.Add("[SYS] Télétransmission par : " & protocole)
		Else
			mListe.Add("[SYS] Télétransmission par : " & protocole & " (MODE TEST centre " & nbcomposant & ")")
		End If
		If icompression = 0 Then
			mListe.Add("[SYS] Compression des flux : Désactivée")
		Else
			mListe.Add("[SYS] Compression des flux : Activée")
		End If
		If modecentredesante Then
			mListe.Add("[SYS] Mode Centre de Santé : Activé")
		Else
			mListe.Add("[SYS] Mode Centre de Santé : Désactivé")
		End If

		mListe.Add("")
		' The raw flags are dumped only when encoursagrement is exactly 1. Each flag reads as 0
		' when its key is missing.
		If GetPrivateProfileint("general", "encoursagrement", 0, tcecini) = 1 Then
			mListe.Add("[DBG] tcsoin.ini/general/encoursagrement : " & GetPrivateProfileint("general", "encoursagrement", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/general/codepinlecteur : " & GetPrivateProfileint("general", "codepinlecteur", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/general/TestCNDA : " & GetPrivateProfileint("general", "TestCNDA", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/general/simulTLA : " & GetPrivateProfileint("general", "simulTLA", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/general/toutTLA : " & GetPrivateProfileint("general", "toutTLA", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/general/cartevirtuelle : " & GetPrivateProfileint("general", "cartevirtuelle", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/general/afficheconventionunique : " & GetPrivateProfileint("general", "afficheconventionunique", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/general/Afficheerreurparcours : " & GetPrivateProfileint("general", "Afficheerreurparcours", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/general/gestionparcours : " & GetPrivateProfileint("general", "gestionparcours", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/options/LogErreurSV : " & GetPrivateProfileint("options", "LogErreurSV", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/options/cartevirtuelle : " & GetPrivateProfileint("options", "cartevirtuelle", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/RSS/test : " & GetPrivateProfileint("RSS", "test", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/RSS/centretest : " & GetPrivateProfileint("RSS", "centretest", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/FORCAGE_DEBUG/typeflux : " & GetPrivateProfileint("FORCAGE_DEBUG", "typeflux", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/FORCAGE_DEBUG/forcage_type : " & GetPrivateProfileint("FORCAGE_DEBUG", "forcage_type", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/FORCAGE_DEBUG/destinataire : " & GetPrivateProfileint("FORCAGE_DEBUG", "destinataire", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/FORCAGE_DEBUG/typeTLA : " & GetPrivateProfileint("FORCAGE_DEBUG", "typeTLA", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/FORCAGE_DEBUG/agrementradio : " & GetPrivateProfileint("FORCAGE_DEBUG", "agrementradio", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/FORCAGE_DEBUG/STSMotifAppel : " & GetPrivateProfileint("FORCAGE_DEBUG", "STSMotifAppel", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/FORCAGE_DEBUG/STSNoPresta : " & GetPrivateProfileint("FORCAGE_DEBUG", "STSNoPresta", 0, tcecini))
			mListe.Add("[DBG] tcsoin.ini/FORCAGE_DEBUG/entete_fichier : " & GetPrivateProfileint("FORCAGE_DEBUG", "entete_fichier", 0, tcecini))
			' A file name given without a folder is looked up by the Windows profile functions in
			' the Windows directory.
			mListe.Add("[DBG] fisisv32.ini/Options/DumpAll : " & GetPrivateProfileint("Options", "DumpAll", 0, "fisisv32.ini"))
			mListe.Add("[DBG] fisisv32.ini/Options/DumpLast : " & GetPrivateProfileint("Options", "DumpLast", 0, "fisisv32.ini"))
		End If

		mListe.Add("")
		' An absent key yields res = 0 and an empty path.
		res = GetPrivateProfileString("general", "transcamini", "", nomdll.Value, 255, tcecini)
		temp = Left(nomdll.Value, res)
		mListe.Add("[INI] Fichier de paramétrage général : " & temp)

		' From here on, temp holds the Windows folder, which is used to build the next two paths.
		res = GetWindowsDirectory(nomdll.Value, 255)
		temp = Left(nomdll.Value, res)
		' A tcecini value starting with "TCS" (in any case) is treated as a bare file name and
		' shown inside the Windows folder. Any other value is shown as it stands.
		If Left(UCase(tcecini), 3) = "TCS" Then
			mListe.Add("[INI] Fichier de paramétrage local : " & temp & "\" & tcecini)
		Else
			mListe.Add("[INI] Fichier de paramétrage local : " & tcecini)
		End If

		mListe.Add("[INI] Fichier de paramétrage FISISV32 : " & temp & "\FISIsv32.ini")

		res = GetPrivateProfileString("general", "basefactu", "", nomdll.Value, 255, tcecini)
		temp = Left(nomdll.Value, res)
		mListe.Add("")
		mListe.Add("[BD] Base facturation : " & temp)

		res = GetPrivateProfileString("general", "basepatient", "", nomdll.Value, 255, tcecini)
		temp = Left(nomdll.Value, res)
		mListe.Add("[BD] Base patients : " & temp)

		res = GetPrivateProfileString("general", "baseenvoi", "", nomdll.Value, 255, tcecini)
		temp = Left(nomdll.Value, res)
		mListe.Add("[BD] Base d'envoi : " & temp)

		' The CCAM path is looked up first in FISIccam.ini with an empty default. Only when that
		' gives nothing is it read from tcecini, where the default is the application folder plus
		' \bd\CCAM.mdb.
		res = GetPrivateProfileString("general", "baseccam", "", nomdll.Value, 255, "FISIccam.ini")
		If res = 0 Then
			res = GetPrivateProfileString("general", "baseccam", My.Application.Info.DirectoryPath & "\bd\CCAM.mdb", nomdll.Value, 255, tcecini)
		End If
		temp = Left(nomdll.Value, res)
		mListe.Add("[BD] Base CCAM : " & temp)

		res = GetPrivateProfileString("general", "basedetail", "", nomdll.Value, 255, tcecini)
		temp = Left(nomdll.Value, res)
		mListe.Add("[BD] Base détail : " & temp)

		' The billing identification returned here is the key for every mailbox path listed below.
		vTemp = Transmit.TransRecupererIdentFacturation()
		mListe.Add("")
		mListe.Add("[BAL] Identification de facturation : " & vTemp)
		mListe.Add("[BAL] Boites aux lettres : " & TransRecupererCheminBAL(vTemp, Transmit.eBAL.racine_))
		mListe.Add("[BAL] Boite aux lettres praticien : " & TransRecupererCheminBAL(vTemp, Transmit.eBAL.racine_medecin))
		mListe.Add("[BAL] Boite aux lettres d'entrée : " & TransRecupererCheminBAL(vTemp, Transmit.eBAL.in_))
		mListe.Add("[BAL] Boite aux lettres de sortie : " & TransRecupererCheminBAL(vTemp, Transmit.eBAL.out_))
		mListe.Add("[BAL] Boite aux lettres des erreurs : " & TransRecupererCheminBAL(vTemp, Transmit.eBAL.err_))
		mListe.Add("[BAL] Boite aux lettres des conventions : " & TransRecupererCheminBAL(vTemp, Transmit.eBAL.conv_))
		mListe.Add("[BAL] Boite aux lettres (divers) : " & TransRecupererCheminBAL(vTemp, Transmit.eBAL.div_))

		' Lets the UI handle pending messages before the reader queries that follow.
		System.Windows.Forms.Application.DoEvents()

		' A nonzero result skips every [SSV] block and adds a single "no response" line instead.
		res = FISISV_LireConfiguration()
		If res = 0 Then
			bloc.Value = New String(" "c, 32000)
			' Each index returns a group code, and a block is parsed only when the code is the one
			' expected (60, 61, 62 or 63). In the version fields, the first two and last two
			' characters become major and minor, so "1402" is shown as "14.02".
			res = FISISV_RecupStruct(0, bloc.Value, 32000)
			If res = 60 Then
				fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
				mListe.Add("")
				mListe.Add("[SSV] Version SSV : " & Left(fds.Fields(0), 2) & "." & Right(fds.Fields(0), 2))
				mListe.Add("[SSV] Version GALSS : " & Left(fds.Fields(1), 2) & "." & Right(fds.Fields(1), 2))
				mListe.Add("[SSV] Version PSS : " & Left(fds.Fields(2), 2) & "." & Right(fds.Fields(2), 2))
			End If
			res = FISISV_RecupStruct(1, bloc.Value, 32000)
			If res = 61 Then
				fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
				mListe.Add("[SSV] Constructeur Lecteur : " & fds.Fields(0))
				mListe.Add("[SSV] Type Lecteur : " & fds.Fields(1))
				mListe.Add("[SSV] No Série Lecteur : " & fds.Fields(2))
				mListe.Add("[SSV] OS Lecteur : " & fds.Fields(3))
				mListe.Add("[SSV] Nbre Logiciels Lecteur : " & fds.Fields(4))
				mListe.Add("[SSV] Nom Logiciel Lecteur : " & fds.Fields(5))
				mListe.Add("[SSV] No Version Logiciel Lecteur : " & fds.Fields(6))
				mListe.Add("[SSV] Date et Heure Lecteur : " & fds.Fields(7))
				mListe.Add("[SSV] Checksum Logiciel Lecteur : " & fds.Fields(8))
			End If
			res = FISISV_RecupStruct(2, bloc.Value, 32000)
			If res = 62 Then
				fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
				mListe.Add("[SSV] Version Bibliothèque SSV : " & fds.Fields(0))
				mListe.Add("[SSV] Libellé fichier tables SSV : " & fds.Fields(1))
				mListe.Add("[SSV] Version fichier tables SSV : " & fds.Fields(2))
				mListe.Add("[SSV] Nbre fichiers tables : " & fds.Fields(3))
				mListe.Add("[SSV] Code régime des orga.dest.: " & fds.Fields(4))
				mListe.Add("[SSV] Numéro de version RUF: " & fds.Fields(5))
			End If
			res = FISISV_RecupStruct(3, bloc.Value, 32000)
			If res = 63 Then
				fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
				mListe.Add("[SSV] Version Bibliothèque GALSS : " & fds.Fields(0))
				mListe.Add("[SSV] Version Serveur GALSS : " & fds.Fields(1))
				mListe.Add("[SSV] Version Client GALSS : " & fds.Fields(2))
				mListe.Add("[SSV] Version Bibliothèque gestion GALSS.INI : " & fds.Fields(3))
			End If
			mListe.Add("")

			' This scan restarts at index 2 and lists only blocks returning code 64 (field 1 as
			' label, field 2 as version). It stops at the first negative return or after index 99.
			For i = 2 To 99
				res = FISISV_RecupStruct(i, bloc.Value, 32000)
				If res < 0 Then Exit For
				If res = 64 Then
					fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
					mListe.Add("[SSV] " & fds.Fields(1) & " : " & fds.Fields(2))
				End If
			Next i
		Else
			mListe.Add("[SSV] (Pas de réponse du lecteur)")
		End If

		'************** partie CPS **************

		If situcps(situec).Fields(12) = "1" Or (situcps(situec).Fields(12) = "2" Or situcps(situec).Fields(12) = "3") And optioncoordination.Value = "O" Then
			res = GetPrivateProfileString("options", "sesamini", "sesam.ini", nomdll.Value, 255, "fisisv32.ini")
		Else
			res = GetPrivateProfileString("options", "sesamini2", "sesam.ini", nomdll.Value, 255, "fisisv32.ini")
		End If

		mListe.Add("")
		mListe.Add("[SRT] Sesam.ini : " & Left(nomdll.Value, res))
		' The SRT folder is read from whichever sesam.ini file was chosen above.
		mListe.Add("[SRT] Chemin SRT : " & getjcprivateprofilestring("SRT", "Repertoiretable", "", 255, Left(nomdll.Value, res)))

		' repdll defaults to c:\windows and is the folder where srtw32.dll is looked up for its
		' version.
		res = GetPrivateProfileString("options", "repdll", "c:\windows", nomdll.Value, 255, "fisisv32.ini")
		Dll = Mid(nomdll.Value, 1, res)

		res = FISISV_SRT_LireVersion()
		If res = 0 Then
			res = FISISV_RecupStruct(0, bloc.Value, 32000)
			' SRT data comes back as a single block with code 3600. Field 6, the software version,
			' is listed ahead of fields 0–5.
			If res = 3600 Then
				fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
				mListe.Add("")
				mListe.Add("[SRT] Version partie logicielle : " & fds.Fields(6))
				mListe.Add("[SRT] Version Référentiel : " & fds.Fields(0))
				mListe.Add("[SRT] Version base CCAM : " & fds.Fields(1))
				mListe.Add("[SRT] Date Modif Référentiel : " & fds.Fields(2))
				mListe.Add("[SRT] Variante Référentiel : " & fds.Fields(3))
				mListe.Add("[SRT] Commentaire Référentiel : " & fds.Fields(4))
				mListe.Add("[SRT] Révision Référentiel : " & fds.Fields(5))
				mListe.Add("[SRT] Version SRTW32.DLL : " & VersionToString(VersionInfo(Dll & "\srtw32.dll")))
			End If
		End If

		res = FISISV_STS_LireVersion()
		If res = 0 Then
			j = 0
			' Indexes are fetched from 0 upward while the return stays positive. Only blocks with
			' code 3780 are listed, one group of lines per STS module.
			Do
				res = FISISV_RecupStruct(j, bloc.Value, 32000)
				If res = 3780 Then
					fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
					mListe.Add("")
					mListe.Add("[STS] Identification module : " & fds.Fields(0))
					mListe.Add("[STS] Variante : " & fds.Fields(3))
					mListe.Add("[STS]     Version module : " & fds.Fields(1))
					mListe.Add("[STS]     Version Fichier Tables : " & fds.Fields(2))
					mListe.Add("[STS]     Commentaire : " & fds.Fields(4))
				End If
				j = j + 1
			Loop While res > 0
		End If

		' TLA identification runs only in TLA mode, using the shared G_resVitale, and its block is
		' expected with code 65.
		If modeTLA Then
			mListe.Add("")
			res = FISISV_TLA_IdentifierTLA(G_resVitale, "SV140200")
			If res = 0 Then
				res = FISISV_RecupStruct(0, bloc.Value, 32000)
				If res = 65 Then
					fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
					mListe.Add("[TLA] Identification : " & fds.Fields(0))
					mListe.Add("[TLA] Version Logiciel : " & fds.Fields(1))
					mListe.Add("[TLA] Numéro de Série : " & fds.Fields(2))
					mListe.Add("[TLA] Type fonctionnel : " & fds.Fields(3))
					mListe.Add("[TLA] Entête No FSE : " & fds.Fields(4))
					mListe.Add("[TLA] Nbre Identifications de Facturation: " & fds.Fields(5))
				End If
			Else
				mListe.Add("[TLA] (Pas de réponse du lecteur)")
			End If
		End If

		mListe.Add("")
		' The CPS DLL versions are read from the folder in the windir environment variable.
		mListe.Add("[CPS] Version SSCASW32.DLL : " & VersionToString(VersionInfo(Environ("windir") & "\sscasw32.dll")))
		mListe.Add("[CPS] Version CPTABW32.DLL : " & VersionToString(VersionInfo(Environ("windir") & "\cptabw32.dll")))

		mListe.Add("")
		' The table version is stored as an orgadest row whose label, compared in upper case, is
		' "VERSION DE LA TABLE".
		monrec = bdd.OpenRecordset("select * from orgadest where UCASE(libelle)='VERSION DE LA TABLE'", DAO.RecordsetTypeEnum.dbOpenSnapshot)
		' EOF and BOF are both true only for an empty snapshot, meaning no version row exists.
		If monrec.EOF And monrec.BOF Then
			mListe.Add("[ORGADEST] Version de la table : inconnue")
		Else
			' regime and caisse are converted to numbers, which drops leading zeros, and Str adds
			' a leading space. Values "01", "002" and "5" therefore print as " 1. 2.5".
			mListe.Add("[ORGADEST] Version de la table : " & Str(CDbl(videsinull(monrec.Fields("regime")))) & "." & Str(CDbl(videsinull(monrec.Fields("caisse")))) & "." & videsinull(monrec.Fields("centre")))
		End If
		monrec.Close()

		mListe.Add("")
		mListe.Add("[AMC] Table des conventions : " & LireParametre(bdd, "VER_CONVENTIONS", ""))
		mListe.Add("[AMC] Table des correspondances : " & LireParametre(bdd, "VER_CORRESPONDANCE", ""))
		mListe.Add("[AMC] Table des regroupements : " & LireParametre(bdd, "VER_REGROUPEMENTS", ""))

		mListe.Add("")
		' In Jet SQL, * is the LIKE wildcard, so every parametres row whose name starts with
		' FORCAGE is listed, sorted by name, as nom=valeur.
		monrec = bdd.OpenRecordset("select * from parametres where nom like 'FORCAGE*' order by nom", DAO.RecordsetTypeEnum.dbOpenSnapshot)
		If Not (monrec.EOF And monrec.BOF) Then
			Do While Not monrec.EOF
				mListe.Add(monrec.Fields("nom").Value & "=" & Trim(Str(monrec.Fields("valeur").Value)))
				monrec.MoveNext()
			Loop
		End If
		monrec.Close()

		Return mListe

	End Function
	''' <summary>
	''' Reads a compact timestamp by position: characters 1–4 are the year, 5–6 the month, 7–8 the
	''' day, 9–10 the hour and 11–12 the minutes. It outputs day/month/year hour:minute. Parts
	''' beyond the end of a shorter input come out empty, because Mid returns "" there.
	''' </summary>
	Public Function SpecDate(ByRef p As String) As String
		Dim res As String
		res = Mid(p, 7, 2) & "/" & Mid(p, 5, 2) & "/" & Mid(p, 1, 4) & " " & Mid(p, 9, 2) & ":" & Mid(p, 11, 2)
		Return res
	End Function
	''' <summary>
	''' Returns the reader report, with entries separated by "**********" lines. The reader date and
	''' time are read only when VerDLL is at least 32270. strDateHeure and constructeur are outputs
	''' that are assigned only when their data is obtained; otherwise they keep the caller's values.
	''' </summary>
	Public Function getInfosLecteur(ByVal VerDLL As Integer, ByRef strDateHeure As String, ByRef constructeur As String) As List(Of String)

		Dim res As Integer
		Dim fds As SSVBloc
		Dim bloc As VB6.FixedLengthString = New VB6.FixedLengthString(32000)
		Dim nomdll As VB6.FixedLengthString = New VB6.FixedLengthString(255)

		Dim l As Short
		Dim k As Short
		Dim nblogiciels As Short
		Dim nbcodes As Short
		Dim pos As Short

		Dim mListe As New List(Of String)

		res = FISISV_LireConfiguration()
		If res = 0 Then
			If VerDLL >= 32270 Then
				res = FISISV_LireDateLecteur(G_resVitale, nomdll.Value, 255)
				mListe.Add("Date et heure : " & SpecDate(Trim(nomdll.Value)))
				' The displayed date uses the trimmed value, but the caller receives the raw
				' 255-character buffer content.
				strDateHeure = nomdll.Value
				mListe.Add("**********")
			End If

			bloc.Value = New String(" "c, 32000)
			res = FISISV_RecupStruct(0, bloc.Value, 32000)
			If res = 60 Then
				fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
				mListe.Add("Numéro de version des SSV : " & fds.Fields(0))
				mListe.Add("Numéro de version du GALSS : " & fds.Fields(1))
				mListe.Add("Numéro de version du PSS   : " & fds.Fields(2))
				mListe.Add("**********")
			End If
			' pos is incremented before each fetch, so the scan starts at index 1. It repeats
			' while code 61 comes back, and constructeur ends up holding the last reader's
			' manufacturer.
			pos = 0
			Do
				pos += 1
				res = FISISV_RecupStruct(pos, bloc.Value, 32000)
				If res = 61 Then
					fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
					constructeur = fds.Fields(0)
					mListe.Add("Constructeur : " & fds.Fields(0))
					mListe.Add("Type de lecteur : " & fds.Fields(1))
					mListe.Add("Numéro de série : " & fds.Fields(2))
					mListe.Add("OS lecteur : " & fds.Fields(3))
					mListe.Add("Nombre de logiciels : " & fds.Fields(4))
					' Field 4 gives the number of software entries, each taking four fields from
					' field 5 onward. With two entries, fields 5–8 and 9–12 are read.
					nblogiciels = CShort(Trim(fds.Fields(4)))
					k = 1
					l = 5
					Do While k <= nblogiciels
						mListe.Add("Logiciel numéro " & CStr(k) & " : ")
						mListe.Add("     Nom du logiciel : " & fds.Fields(l))
						mListe.Add("     Numéro de version du logiciel : " & fds.Fields(l + 1))
						mListe.Add("     Date de création du logiciel : " & SpecDate(Trim(fds.Fields(l + 2))))
						mListe.Add("     Checksum du logiciel : " & fds.Fields(l + 3))
						l = l + 4
						k = k + 1
					Loop
					mListe.Add("**********")
				End If
			Loop While res = 61
			' pos was not advanced after the loop, so it points at the first index that did not
			' return 61. That index is fetched again here in the hope of code 62.
			res = FISISV_RecupStruct(pos, bloc.Value, 32000)
			If res = 62 Then
				fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
				mListe.Add("N° de version DLL SSV : " & fds.Fields(0))
				mListe.Add("Libellé du ficher des tables : " & fds.Fields(1))
				mListe.Add("N° de version des tables : " & fds.Fields(2))
				mListe.Add("Nombre de fichiers de tables : " & fds.Fields(3))
				' Field 3 gives the number of table entries, each a pair of fields from field 4
				' onward. With three entries, fields 4–5, 6–7 and 8–9 are read.
				nbcodes = CShort(Trim(fds.Fields(3)))
				k = 1
				l = 4
				Do While k <= nbcodes
					mListe.Add("Table numéro " & CStr(k) & " : ")
					mListe.Add("     Code régime : " & fds.Fields(l))
					mListe.Add("     Version de fichier org. dest. : " & fds.Fields(l + 1))
					l = l + 2
					k = k + 1
				Loop
				mListe.Add("**********")
			End If

			' The GALSS block is fetched from the next index whether or not code 62 was found.
			pos = pos + 1
			res = FISISV_RecupStruct(pos, bloc.Value, 32000)
			If res = 63 Then
				fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
				mListe.Add("N° de version du GALSS : " & fds.Fields(0))
				mListe.Add("N° de version du GALSS serveur : " & fds.Fields(1))
				mListe.Add("N° de version du GALSS client : " & fds.Fields(2))
				mListe.Add("N° de version du GALSS information : " & fds.Fields(3))
				mListe.Add("**********")
			End If

			' Component blocks are read from the following indexes until a code other than 64
			' comes back.
			Do
				pos = pos + 1
				res = FISISV_RecupStruct(pos, bloc.Value, 32000)
				If res = 64 Then
					fds = InterfaceSSV.SSVBuffer2Bloc(bloc.Value)
					mListe.Add("Identifiant du composant : " & fds.Fields(0))
					mListe.Add("Libellé : " & fds.Fields(1))
					mListe.Add("N° de version : " & fds.Fields(2))
					mListe.Add("**********")
				End If
			Loop While res = 64

		Else
			' With no reader response, placeholder lines are returned and the ByRef outputs are
			' left unchanged.
			mListe.Add("Date et heure : pas de réponse du lecteur")
			mListe.Add("Numéro de version des SSV   : pas de réponse du lecteur")
			mListe.Add("Numéro de version du GALSS : pas de réponse du lecteur")
			mListe.Add("Numéro de version du PSS   : pas de réponse du lecteur")
			mListe.Add("Constructeur : pas de réponse du lecteur")
			mListe.Add("Type de lecteur : pas de réponse du lecteur")
			mListe.Add("Numéro de série : pas de réponse du lecteur")
			mListe.Add("Système d'exploitation : pas de réponse du lecteur")
			mListe.Add("Nombre de logiciels : pas de réponse du lecteur")
			mListe.Add("**********")
		End If
		Return mListe

	End Function
End Module
