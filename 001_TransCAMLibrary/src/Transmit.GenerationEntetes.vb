' Builds the opening and closing header records for one practitioner transmission file, using the
' lot row in rslot. It first reads the file's sequence number and packet count from the grouping
' key. It then fills three SSV blocks: types 90/92/94 when pCurType is "2", or types 10/12/14
' otherwise. These blocks are serialised and passed to Fisisv32.FISISV_FormaterFichier. The
' formatted results are read back with FISISV_RecupStruct at indices 0 and 1, and their first
' fields are returned through enteteDebut and enteteFin. On any failure the cursor is reset and
' False is returned, and enteteDebut and enteteFin are left untouched, since they are only
' assigned at the end.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Module Transmit

	
	' GENERATION D'UNE ENTETE POUR LE FICHIER DU PRATICIEN (Ameli et Mutuelle)
	' Ds le cas du fichier unique, on ne regroupe pas les caisses pour un praticien.
	' Chaque fichier est constitué par le regroupement d'un lot pour une caisse.
	Function generationEntetes(ByVal pCurType As String, ByRef rslot As DAO.Recordset, ByVal pFile As String, ByRef destinataire As String, ByRef enteteDebut As String, ByRef enteteFin As String, ByVal fichierUnique As Boolean) As Boolean
		Dim NumeroSequence As Integer
		Dim NombreDePaquets As Integer
		' The sequence number and packet count come back by reference for the ENV_REGROUP_FIC key.
		' A sequence number of zero is treated as the block not being found.
		Call recupererStatistiquesLots(rslot.Fields("ENV_REGROUP_FIC").Value, fichierUnique, NumeroSequence, NombreDePaquets)
		' On verifie la cohérence des infos avec ce qu'on trouve sur le bloc
		If NumeroSequence = 0 Then
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			MsgBox("Erreur interne : bloc non retrouvés", MsgBoxStyle.OkOnly, "TransCAM")
			generationEntetes = False
			Exit Function
		End If

		Dim pNumMedecin As String = ""
		' Mid is 1-based, so this takes characters 8 to 16 of the grouping key. In a key
		' "ABCDEFG123456789XX", that gives "123456789".
		pNumMedecin = Mid(rslot.Fields("ENV_REGROUP_FIC").Value, 8, 9)
		
		
		' Re formate les entetes
		If pCurType = "2" Then ' Entete des fichiers 1390
			Dim SSV_Blocs As SSVBloc
			destinataire = ""
			
			' ReDim with upper bound n allocates n+1 slots (0..n). Only the slots below
			' FieldsCount are filled below.
			SSV_Blocs.FieldsCount = 1
			ReDim SSV_Blocs.Fields(1)
			Dim SSV_Blocs_92 As SSVBloc
			SSV_Blocs_92.FieldsCount = 4
			ReDim SSV_Blocs_92.Fields(4)
			Dim SSV_Blocs_94 As SSVBloc
			SSV_Blocs_94.FieldsCount = 3
			ReDim SSV_Blocs_94.Fields(3)
			Dim Altered_SSV_Bloc As SSVBloc
			
			Dim SSVBloc1_Buffer As String
			Dim SSVBloc2_Buffer As String
			Dim SSVBloc3_Buffer As String
			
			Dim SSV_ResultBuffer As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(32001)
			Dim SSV_FichierBuffer As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(32001)
			Dim EnteteSSV As SSVBloc
			EnteteSSV = InterfaceSSV.SSVBuffer2Bloc(rslot.Fields("ENV_IDENT_LOT").Value)
			Dim FinSSV As SSVBloc
			' Bloc de regroupement de fichier
			SSV_Blocs.Type = 90 ' id = 90
			SSV_Blocs.Fields(0) = rslot.Fields("ENV_REGROUP_FIC").Value
			
			SSV_Blocs_92.Type = 92 ' Bloc définissant la contenance du fichier
			' This is an eight-digit date followed by "0000" as the time, so the value is always
			' twelve characters long.
			SSV_Blocs_92.Fields(0) = VB6.Format(Today, "yyyymmdd") & "0000" 'date heure du fichier
			' This keeps the last six characters of the file path. If pFile is shorter than six,
			' the whole string is kept.
			SSV_Blocs_92.Fields(1) = Right$(pFile, 6) 'nom du fichier
			SSV_Blocs_92.Fields(2) = NumeroSequence 'extension
			SSV_Blocs_92.Fields(3) = NombreDePaquets 'NOMBRE D'ENREGISTREMENTS 0000 pas de 0 devant
			
			SSV_Blocs_94.Type = 94 'champ type fichier
			' An emitter type starting with "SI" keeps its emitter number unchanged. Any other
			' type gets "00000" prepended to the number.
			SSV_Blocs_94.Fields(0) = Mid(rslot.Fields("ENV_TYPE_EMETTEUR").Value, 1, 2)
			If SSV_Blocs_94.Fields(0) = "SI" Then
				SSV_Blocs_94.Fields(1) = rslot.Fields("ENV_NO_EMETTEUR").Value
			Else
				SSV_Blocs_94.Fields(1) = "00000" & rslot.Fields("ENV_NO_EMETTEUR").Value
			End If
			SSV_Blocs_94.Fields(2) = TransLireMessagePraticien(pNumMedecin, True)

			SSVBloc1_Buffer = InterfaceSSV.SSVBloc2Buffer(SSV_Blocs)
			SSVBloc2_Buffer = InterfaceSSV.SSVBloc2Buffer(SSV_Blocs_92)
			SSVBloc3_Buffer = InterfaceSSV.SSVBloc2Buffer(SSV_Blocs_94)
			
			' The three serialised blocks are passed with their lengths. TrapSSVError decides
			' whether the shared ret value means failure.
			ret = Fisisv32.FISISV_FormaterFichier(SSVBloc1_Buffer, Len(SSVBloc1_Buffer), SSVBloc2_Buffer, Len(SSVBloc2_Buffer), SSVBloc3_Buffer, Len(SSVBloc3_Buffer))
			
			If Fisisv32.TrapSSVError(ret) Then
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				generationEntetes = False
				Exit Function
			End If
			
			' The output buffer is pre-filled with 32000 spaces before the library writes into it.
			' For this file type, structure 0 must return 25 or the header is reported missing.
			SSV_ResultBuffer.Value = New String(" ", 32000)
			ret = Fisisv32.FISISV_RecupStruct(0, SSV_ResultBuffer.Value, 32000)
			If ret <> 25 Then
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				MsgBox("Erreur interne : pas d'entete de fichier", MsgBoxStyle.OkOnly, "TransCAM")
				generationEntetes = False
				Exit Function
			End If
			
			Altered_SSV_Bloc = InterfaceSSV.SSVBuffer2Bloc(SSV_ResultBuffer.Value)
			
			SSV_FichierBuffer.Value = New String(" ", 32000)
			' Structure 1 holds the trailer. Here it must return 26.
			ret = Fisisv32.FISISV_RecupStruct(1, SSV_FichierBuffer.Value, 32000)
			If ret <> 26 Then
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				MsgBox("Erreur interne : pas de fin de fichier", MsgBoxStyle.OkOnly, "TransCAM")
				generationEntetes = False
				Exit Function
			End If
			
			FinSSV = New SSVBloc
			
			FinSSV = InterfaceSSV.SSVBuffer2Bloc(SSV_FichierBuffer.Value)
			
			' Only the first field of each decoded block is kept as the header or trailer text.
			enteteDebut = Altered_SSV_Bloc.Fields(0)
			enteteFin = FinSSV.Fields(0)
			
		Else
			
			Dim Organisme As String
			
			Dim SSV_Blocs As SSVBloc
			SSV_Blocs.FieldsCount = 1
			ReDim SSV_Blocs.Fields(1)
			Dim SSV_Blocs_12 As SSVBloc
			SSV_Blocs_12.FieldsCount = 7
			ReDim SSV_Blocs_12.Fields(7)
			Dim SSV_Blocs_14 As SSVBloc
			SSV_Blocs_14.FieldsCount = 3
			ReDim SSV_Blocs_14.Fields(3)
			Dim Altered_SSV_Bloc As SSVBloc
			
			Dim SSVBloc1_Buffer As String = ""
			Dim SSVBloc2_Buffer As String = ""
			Dim SSVBloc3_Buffer As String = ""
			
			Dim SSV_ResultBuffer As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(32001)
			Dim SSV_FichierBuffer As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(32001)
			Dim regime As Integer
			Dim EnteteSSV As SSVBloc
			' The regime is read from characters 17 and 18 of the grouping key. CInt raises an
			' error if they are not numeric.
			regime = CInt(Mid(rslot.Fields("ENV_REGROUP_FIC").Value, 17, 2))
			EnteteSSV = InterfaceSSV.SSVBuffer2Bloc(rslot.Fields("ENV_IDENT_LOT").Value)
			Organisme = ""
			' Organisme is characters 9 to 11 of the fourth field of the decoded lot
			' identification.
			Organisme = Mid(EnteteSSV.Fields(3), 9, 3)
			
			Dim centreInfo As String
			' Centre informatique (pour entete CNEE)
			centreInfo = interface_entree_generale_librairie.NullDonneVide(rslot.Fields("ENV_CENTREINFO"))
			' An empty ENV_CENTREINFO triggers a lookup in orgadest by destinataire and regime.
			' Finding no row aborts, after closing the recordset and query.
			If (Len(centreInfo) = 0) Then
				Dim qdCentre As DAO.QueryDef = base_envoi.CreateQueryDef("", "PARAMETERS pDestinataire Long, pRegime Long; SELECT DISTINCTROW orgadest.centreinfo From orgadest WHERE (((orgadest.destinataire)=[pDestinataire]) AND ((orgadest.Regime)=[pRegime]));")
				qdCentre.Parameters("pDestinataire").Value = Organisme
				qdCentre.Parameters("pRegime").Value = regime
				Dim rs As DAO.Recordset = qdCentre.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
				If rs.EOF Then
					rs.Close()
					qdCentre.Close()
					System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
					MsgBox("Erreur interne : centre informatique non trouvé (regime='" & regime & "', Orgadest='" & Organisme & "')", MsgBoxStyle.OkOnly, "TransCAM")
					generationEntetes = False
					Exit Function
				End If
				' The centre is padded to three digits, so 7 becomes "007". This keeps the
				' destination number at a fixed width.
				centreInfo = VB6.Format(rs.Fields("centreinfo").Value, "000")
				rs.Close()
				rs = Nothing
				qdCentre.Close()
			End If
			
			' Bloc de regroupement de fichier
			SSV_Blocs.Type = 10 ' id = 10
			SSV_Blocs.Fields(0) = rslot.Fields("ENV_REGROUP_FIC").Value
			
			SSV_Blocs_12.Type = 12 ' Bloc définissant la contenance du fichier
			SSV_Blocs_12.Fields(0) = VB6.Format(Today, "yyyymmdd") & "0000" 'date heure du fichier
			SSV_Blocs_12.Fields(1) = Right$(pFile, 6) 'nom du fichier
			SSV_Blocs_12.Fields(2) = NumeroSequence 'extension
			SSV_Blocs_12.Fields(3) = NombreDePaquets 'NOMBRE D'ENREGISTREMENTS 0000 pas de 0 devant
			
			Dim SocieteOCT As String = ""
			Dim FichierConfiguration As String = ""
			' These calls fill in the section name and configuration file path that the profile
			' reads below use.
			Call SMTPUtil.retrieveConnectionIniInfos(SocieteOCT, FichierConfiguration)
			
			Dim Valeur As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(255)
			'VERIFICATION DE L'EXISTENCE DE LA PARTIE 3eme SOCIETE DE L'IDENTIFICATION DE LA CDC
			Dim ValeurRetournee As Integer
			' The OCT fields are only used when both useOct and octType equal 1 in that section.
			' In every other case the standard "TR" routing is applied.
			If GetPrivateProfileint(SocieteOCT, "useOct", 0, FichierConfiguration) = 1 And GetPrivateProfileint(SocieteOCT, "octType", 0, FichierConfiguration) = 1 Then
				'SELECT DU TYPE
				ValeurRetournee = GetPrivateProfileString(SocieteOCT, "octApplication", "", Valeur.Value, 255, FichierConfiguration)
				' GetPrivateProfileString returns the number of characters copied. Left cuts the
				' padded fixed-length buffer down to the real value. An empty read falls back to
				' "TO", and likewise to "OT" for the next field, but octNumeroDuDestinataire has
				' no fallback.
				SSV_Blocs_12.Fields(4) = Left(Valeur.Value, ValeurRetournee)
				If SSV_Blocs_12.Fields(4) = "" Then SSV_Blocs_12.Fields(4) = "TO"
				ValeurRetournee = GetPrivateProfileString(SocieteOCT, "octTypeDestinataire", "", Valeur.Value, 255, FichierConfiguration)
				SSV_Blocs_12.Fields(5) = Left(Valeur.Value, ValeurRetournee)
				If SSV_Blocs_12.Fields(5) = "" Then SSV_Blocs_12.Fields(5) = "OT"
				ValeurRetournee = GetPrivateProfileString(SocieteOCT, "octNumeroDuDestinataire", "", Valeur.Value, 255, FichierConfiguration)
				SSV_Blocs_12.Fields(6) = Left(Valeur.Value, ValeurRetournee)
			Else
				SSV_Blocs_12.Fields(4) = "TR"
				' GetTypeDestinataire signals failure with the text "ERREUR". The function then
				' exits with no message of its own here.
				SSV_Blocs_12.Fields(5) = GetTypeDestinataire(regime, True)
				If SSV_Blocs_12.Fields(5) = "ERREUR" Then
					System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
					generationEntetes = False
					Exit Function
				End If
				' For regime 1, centre "007" and organisme "123", this gives "00000001007123".
				' That value is also returned through destinataire.
				SSV_Blocs_12.Fields(6) = "000000" & VB6.Format(regime, "00") & centreInfo & Organisme
			End If
			'fin oct
			
			destinataire = SSV_Blocs_12.Fields(6)
			
			SSV_Blocs_14.Type = 14 'champ type fichier
			' This applies the same emitter-number rule as the type 94 block, now in the type 14
			' block.
			SSV_Blocs_14.Fields(0) = Mid(rslot.Fields("ENV_TYPE_EMETTEUR").Value, 1, 2)
			If SSV_Blocs_14.Fields(0) = "SI" Then
				SSV_Blocs_14.Fields(1) = rslot.Fields("ENV_NO_EMETTEUR").Value
			Else
				SSV_Blocs_14.Fields(1) = "00000" & rslot.Fields("ENV_NO_EMETTEUR").Value
			End If
			SSV_Blocs_14.Fields(2) = TransLireMessagePraticien(pNumMedecin, True)
			
			SSVBloc1_Buffer = InterfaceSSV.SSVBloc2Buffer(SSV_Blocs)
			SSVBloc2_Buffer = InterfaceSSV.SSVBloc2Buffer(SSV_Blocs_12)
			SSVBloc3_Buffer = InterfaceSSV.SSVBloc2Buffer(SSV_Blocs_14)
			
			ret = Fisisv32.FISISV_FormaterFichier(SSVBloc1_Buffer, Len(SSVBloc1_Buffer), SSVBloc2_Buffer, Len(SSVBloc2_Buffer), SSVBloc3_Buffer, Len(SSVBloc3_Buffer))
			
			If Fisisv32.TrapSSVError(ret) Then
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				generationEntetes = False
				Exit Function
			End If
			
			SSV_ResultBuffer.Value = New String(" ", 32000)
			ret = Fisisv32.FISISV_RecupStruct(0, SSV_ResultBuffer.Value, 32000)
			' For this file type, structure 0 must return 20 and structure 1 must return 21. These
			' differ from the type "2" branch.
			If ret <> 20 Then
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				MsgBox("Erreur interne : pas d'entete de fichier", MsgBoxStyle.OkOnly, "TransCAM")
				generationEntetes = False
				Exit Function
			End If
			
			Altered_SSV_Bloc = InterfaceSSV.SSVBuffer2Bloc(SSV_ResultBuffer.Value)
			
			SSV_FichierBuffer.Value = New String(" ", 32000)
			ret = Fisisv32.FISISV_RecupStruct(1, SSV_FichierBuffer.Value, 32000)
			If ret <> 21 Then
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				MsgBox("Erreur interne : pas de fin de fichier", MsgBoxStyle.OkOnly, "TransCAM")
				generationEntetes = False
				Exit Function
			End If
			
			Dim FinSSV As SSVBloc
			FinSSV = New SSVBloc
			
			FinSSV = InterfaceSSV.SSVBuffer2Bloc(SSV_FichierBuffer.Value)
			
			enteteDebut = Altered_SSV_Bloc.Fields(0)
			enteteFin = FinSSV.Fields(0)
			
		End If
		
		' True is reached only once both header and trailer have been produced.
		generationEntetes = True
	End Function
	
End Module
