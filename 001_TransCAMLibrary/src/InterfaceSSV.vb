' Splits a text buffer into a typed record of fields, rebuilds such a buffer from a record, and
' uses the parser to write the workstation configuration into a file. The writers share one path:
' call Fisisv32.FISISV_LireConfiguration, fetch structure 0 and then structure 1 into a
' 32000-character buffer, and parse each one with SSVBuffer2Bloc. They then write either a
' fixed-width "FC" text file or a MIF component file through file number 1. If any call returns an
' unexpected code, the writer falls through to a single warning box. Both writers show a wait
' cursor and set it back to declare32.vbnormal on every exit path shown.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Windows.Forms
Public Module InterfaceSSV
	
    ''' <summary>
    ''' Field delimiter used both to split and to build buffers. The code measures it with Len, so
    ''' its four-character length is not hard-wired anywhere.
    ''' </summary>
    Public Const FISISV_SEPAR As String = "<#F>"

    ''' <summary>
    ''' The FCC_ values go straight into the fixed-width FC0, FC1 and FC2 lines, so changing their
    ''' lengths shifts every column that follows.
    ''' </summary>
    Public Const FCC_EMETTEUR As String = "000000"
    Public Const FCC_VERSION As String = "01.01"
    Public Const FCC_OS As String = "07"
    Public Const FCC_QUANTITE1 As String = "00000001"

    Public Const MIF_EMETTEUR As String = "000000"
    Public Const MIF_VERSION As String = "02.00"
    Public Const MIF_OS As String = "07"
    Public Const MIF_QUANTITE1 As String = "00000001"

    Public Const TABUL As String = "    "

    ''' <summary>
    ''' Reads the first six characters as the numeric type, then takes each piece of text that lies
    ''' between two consecutive separators as one field. For example,
    ''' "000060&lt;#F&gt;AB&lt;#F&gt;CD&lt;#F&gt;" gives Type 60, Fields {"AB","CD"} and FieldsCount
    ''' 2. The first separator is found at 7, the next search starts at 11 and finds 13, and Mid(11,
    ''' 2) gives "AB".
    ''' </summary>
    Public Function SSVBuffer2Bloc(ByVal buf As String) As SSVBloc
		
		Dim B As SSVBloc
        Dim PosDeb As Integer
        Dim PosFin As Integer
		
		' The record starts with a one-element Fields array, so even a buffer with no separator
		' returns a record whose Fields(0) can be indexed and whose FieldsCount is 0.
		B.Type = 0
		ReDim B.Fields(0)
		B.FieldsCount = 0
		
		' Val stops at the first non-numeric character, so a non-numeric prefix gives type 0 and
		' no type-specific cleanup below.
		B.Type = Val(Microsoft.VisualBasic.Left(buf, 6))
		' Any text between the type prefix and the first separator is ignored. With no separator
		' at all, the record holds only the type.
		PosDeb = InStr(buf, FISISV_SEPAR)
		If PosDeb Then
			Do 
				' Searching starts just past the current separator, so two adjacent separators
				' produce an empty field rather than being skipped.
				PosFin = InStr(PosDeb + Len(FISISV_SEPAR), buf, FISISV_SEPAR)
				' Text after the last separator is dropped. For the space-filled 32000-character
				' buffers used below, this discards the trailing padding.
				If PosFin = 0 Then
					Exit Do
				Else
					' Grows the array by one slot per field, keeping the upper bound of Fields
					' equal to FieldsCount before the increment.
					ReDim Preserve B.Fields(B.FieldsCount)
					B.Fields(B.FieldsCount) = Mid(buf, PosDeb + Len(FISISV_SEPAR), PosFin - (PosDeb + Len(FISISV_SEPAR)))
					B.FieldsCount = B.FieldsCount + 1
					PosDeb = PosFin
				End If
			Loop 
			
			' Per-type cleanup addresses fixed indices. Type 1 expects at least seven fields, type
			' 2 at least eight and type 105 at least two, or indexing fails.
			Select Case B.Type
				
				Case 1 ' Message FRAMEWORK
					B.Fields(2) = Trim(B.Fields(2))
					B.Fields(5) = Trim(B.Fields(5))
					B.Fields(6) = Trim(B.Fields(6))
				Case 2 'Message SERVICE GRF vers GRF
					B.Fields(7) = Trim(B.Fields(7))
				Case 105 'Message SERVICE GALSS
					' Pads an 11-character value to 12 by appending "0". For example, a value of
					' 11 digits becomes those digits followed by "0". Any other length is left
					' unchanged.
					If Len(B.Fields(1)) = 11 Then 'pour lire le num d'ass dans ordo
						B.Fields(1) = B.Fields(1) & "0"
					End If
			End Select
		End If
		
		SSVBuffer2Bloc = B
		
	End Function
	
	''' <summary>
	''' Inverse of SSVBuffer2Bloc: writes the type as six digits and then each of the first
	''' FieldsCount fields preceded by a separator. Parsing the result gives back the same fields,
	''' unless a field itself contains the separator or is changed by the per-type trimming.
	''' </summary>
	Public Function SSVBloc2Buffer(ByRef pBloc As SSVBloc) As String
		
		Dim B As String
		Dim i As Short
		
		' Type 60 becomes "000060". A type above 999999 would produce more than six digits, and
		' the parser reads back only the first six.
		B = VB6.Format(pBloc.Type, "000000")
		For i = 0 To pBloc.FieldsCount - 1
			B = B & FISISV_SEPAR & pBloc.Fields(i)
		Next i
		' The closing separator is required, because SSVBuffer2Bloc only keeps text that a
		' separator closes. Without it, the last field would be lost. With FieldsCount 0, the
		' result is "000060<#F>", which parses back to no fields.
		B = B & FISISV_SEPAR
		
		SSVBloc2Buffer = B
		
	End Function
    Public Sub CréerFichierConfigurationTexte(ByRef pFileName As String)

    End Sub

    ''' <summary>
    ''' Writes a four-line fixed-width configuration file. It draws on the reader values from
    ''' structure 0, and on the software, Agrement and first "EI" entry from structure 1.
    ''' </summary>
    Public Sub CréerFichierConfiguration(ByRef pFileName As String)

        Dim B As String
        Dim i As Short

        ' FixedLengthString pads assigned text with spaces or truncates it to its declared length.
        ' This keeps every value below at an exact column width in the output lines.
        Dim pConfiguration As New Compatibility.VB6.FixedLengthString(32000)
        Dim pBloc As SSVBloc

        Dim LecteurPhysiqueConstructeur As New Compatibility.VB6.FixedLengthString(5)
        Dim LecteurPhysiqueTypeLecteur As New Compatibility.VB6.FixedLengthString(5)
        Dim LecteurPhysiqueNoSerieLecteur As New Compatibility.VB6.FixedLengthString(5)

        Dim LogicielNomLogicielLecteur As New Compatibility.VB6.FixedLengthString(15)
        Dim LogicielVersionLogicielLecteur As New Compatibility.VB6.FixedLengthString(30)

        Dim Agrement As New Compatibility.VB6.FixedLengthString(2)
        Dim EmplacementID As New Compatibility.VB6.FixedLengthString(30)
        Dim CPS As New Compatibility.VB6.FixedLengthString(5)

        ' DoEvents lets the wait cursor be shown before the library calls, which may take a while.
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        ' Only a return of 0 here, followed by 60 and then 61 from the two RecupStruct calls,
        ' reaches the file-writing code. Every other outcome ends at the warning box after the
        ' nested Ifs.
        If Fisisv32.FISISV_LireConfiguration() = 0 Then
            ' Description du poste de travail
            pConfiguration.Value = New String(" ", 32000)
            ' The buffer is passed with its size. The return value is compared with the expected
            ' structure number before any field is read.
            If Fisisv32.FISISV_RecupStruct(0, pConfiguration.Value, 32000) = 60 Then 'MCONFIG1 - Version 1.00
                pBloc = SSVBuffer2Bloc(pConfiguration.Value)
                ' Rewrites a four-character field as two characters, a dot and two characters. For
                ' example, "0102" becomes "01.02", filling the five-character string exactly.
                LecteurPhysiqueConstructeur.Value = VB.Left(pBloc.Fields(0), 2) & "." & VB.Right(pBloc.Fields(0), 2)
                LecteurPhysiqueTypeLecteur.Value = VB.Left(pBloc.Fields(1), 2) & "." & VB.Right(pBloc.Fields(1), 2)
                LecteurPhysiqueNoSerieLecteur.Value = VB.Left(pBloc.Fields(2), 2) & "." & VB.Right(pBloc.Fields(2), 2)

                ' The same buffer is reused for structure 1 without being refilled with spaces
                ' first.
                If Fisisv32.FISISV_RecupStruct(1, pConfiguration.Value, 32000) = 61 Then 'MCONFIG2 - Version 1.01
                    pBloc = SSVBuffer2Bloc(pConfiguration.Value)
                    LogicielNomLogicielLecteur.Value = pBloc.Fields(0)
                    LogicielVersionLogicielLecteur.Value = pBloc.Fields(1)

                    ' Only two characters of field 3 are kept, because Agrement is two characters
                    ' long.
                    Agrement.Value = pBloc.Fields(3)

                    ' Both values are reset to blanks, so when no "EI" entry is found the FC2 line
                    ' still keeps its width, with 30 plus 5 spaces.
                    EmplacementID.Value = ""
                    CPS.Value = ""
                    ' Field 4 holds a count of name/value pairs that start at field 5. Pair i uses
                    ' fields 3+2i and 4+2i, so i=1 reads fields 5 and 6 and i=2 reads fields 7 and
                    ' 8. The loop stops at the first name that starts with "EI" in any letter
                    ' case. A count larger than the pairs present fails on indexing, and a
                    ' non-numeric count skips the loop.
                    For i = 1 To Val(pBloc.Fields(4))
                        If VB.Left(UCase(pBloc.Fields(3 + 2 * i)), 2) = "EI" Then
                            EmplacementID.Value = pBloc.Fields(3 + 2 * i)
                            CPS.Value = VB.Left(pBloc.Fields(4 + 2 * i), 2) & "." & VB.Right(pBloc.Fields(4 + 2 * i), 2)
                            Exit For
                        End If
                    Next i
                    ' File number 1 is fixed, so it must not already be open elsewhere.
                    ' OpenMode.Output replaces any existing file.
                    FileSystem.FileOpen(1, pFileName, OpenMode.Output)
                    ' Entête

                    ' En-tête de connaissance 
                    B = "FC0" & FCC_EMETTEUR & VB6.Format(Today, "yyyymmdd") & FCC_VERSION
                    ' FC0 line: 3 + 6 + 8 + 5 = 22 characters, with today's date as yyyymmdd.
                    PrintLine(1, B)
                    ' En-tête des lecteurs
                    B = "FC1" & "TRNW3E0J021207" & LecteurPhysiqueConstructeur.Value & LecteurPhysiqueTypeLecteur.Value & LecteurPhysiqueNoSerieLecteur.Value & FCC_QUANTITE1
                    ' FC1 line: the literal, then three five-character reader values, then the
                    ' eight-digit quantity.
                    PrintLine(1, B)
                    ' En-tête des applications
                    B = "FC2" & LogicielNomLogicielLecteur.Value & LogicielVersionLogicielLecteur.Value & Agrement.Value & EmplacementID.Value & CPS.Value & FCC_QUANTITE1
                    ' FC2 line: 3 + 15 + 30 + 2 + 30 + 5 + 8 = 93 characters, with each padded
                    ' value in a fixed column.
                    PrintLine(1, B)
                    ' Constant closing record, written unchanged.
                    B = "FC90004000100010000"
                    PrintLine(1, B)
                    ' Clôture
                    FileSystem.FileClose(1)

                    Microsoft.VisualBasic.MsgBox("La configuration de ce poste a été enregistrée au format 01.01 dans le fichier " & pFileName & ".", MsgBoxStyle.Information, "TransCAM")
                    ' The cursor is restored before Exit Sub, because the shared restore at the
                    ' end is skipped on success.
                    Windows.Forms.Cursor.Current = declare32.vbnormal
                    Exit Sub
                End If
            End If
        End If
        ' Reached when reading the configuration fails or when either structure returns an
        ' unexpected number.
        Microsoft.VisualBasic.MsgBox("Impossible d'accéder au lecteur SESAM-Vitale :" & vbNewLine & "Le fichier de configuration n'a pas été généré...", MsgBoxStyle.Exclamation, "TransCAM")
        Windows.Forms.Cursor.Current = declare32.vbnormal
    End Sub

    ''' <summary>
    ''' Writes the same configuration as a MIF component text file. It holds header attributes, the
    ''' groups with their attribute declarations, and three value tables filled from structures 0
    ''' and 1.
    ''' </summary>
    Public Sub CréerFichierMIF(ByRef pFileName As String)

        Dim i As Short

        Dim pConfiguration As New Compatibility.VB6.FixedLengthString(32000)
        Dim pBloc As SSVBloc

        Dim LecteurPhysiqueConstructeur As New Compatibility.VB6.FixedLengthString(5)
        Dim LecteurPhysiqueTypeLecteur As New Compatibility.VB6.FixedLengthString(5)
        Dim LecteurPhysiqueNoSerieLecteur As New Compatibility.VB6.FixedLengthString(5)
        Dim NumAgrement As New Compatibility.VB6.FixedLengthString(15)
        Dim NomProgiciel As New Compatibility.VB6.FixedLengthString(30)
        Dim CodeOSProgiciel As New Compatibility.VB6.FixedLengthString(2)
        Dim NomProgicielLecteur As New Compatibility.VB6.FixedLengthString(30)
        Dim NumOrdreProglec As New Compatibility.VB6.FixedLengthString(5)
        Dim DesNomProglec As New Compatibility.VB6.FixedLengthString(20)

        Dim LecteurPhysiqueOSLectteur As Short


        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        If Fisisv32.FISISV_LireConfiguration() = 0 Then
            ' Description du poste de travail
            pConfiguration.Value = New String(" ", 32000)
            ' The reader values are formatted as in CréerFichierConfiguration, as two characters,
            ' a dot and two characters.
            If Fisisv32.FISISV_RecupStruct(0, pConfiguration.Value, 32000) = 60 Then 'MCONFIG1 - Version 1.00
                pBloc = SSVBuffer2Bloc(pConfiguration.Value)
                LecteurPhysiqueConstructeur.Value = VB.Left(pBloc.Fields(0), 2) & "." & VB.Right(pBloc.Fields(0), 2)
                LecteurPhysiqueTypeLecteur.Value = VB.Left(pBloc.Fields(1), 2) & "." & VB.Right(pBloc.Fields(1), 2)
                LecteurPhysiqueNoSerieLecteur.Value = VB.Left(pBloc.Fields(2), 2) & "." & VB.Right(pBloc.Fields(2), 2)

                If Fisisv32.FISISV_RecupStruct(1, pConfiguration.Value, 32000) = 61 Then 'MCONFIG2 - Version 1.01
                    pBloc = SSVBuffer2Bloc(pConfiguration.Value)
                    ' Structure 1 fields are mapped here as 0, 1, 2 and 3 into the agreement,
                    ' software, name and OS values used by the Lecteur Physique table row.
                    NumAgrement.Value = pBloc.Fields(0)
                    NomProgiciel.Value = pBloc.Fields(1)
                    CodeOSProgiciel.Value = pBloc.Fields(3)
                    DesNomProglec.Value = pBloc.Fields(2)
                    ' CShort raises an error if field 3 is not numeric, which would stop the
                    ' method after the structure is read but before the file is opened.
                    LecteurPhysiqueOSLectteur = CShort(pBloc.Fields(3))
                    NomProgicielLecteur.Value = ""
                    NumOrdreProglec.Value = ""
                    ' Uses the same pair layout and first "EI" match as CréerFichierConfiguration.
                    ' When no entry matches, the padded blanks go into the Logiciel Lecteur table
                    ' row.
                    For i = 1 To Val(pBloc.Fields(4))
                        If VB.Left(UCase(pBloc.Fields(3 + 2 * i)), 2) = "EI" Then
                            NomProgicielLecteur.Value = pBloc.Fields(3 + 2 * i)
                            NumOrdreProglec.Value = VB.Left(pBloc.Fields(4 + 2 * i), 2) & "." & VB.Right(pBloc.Fields(4 + 2 * i), 2)
                            Exit For
                        End If
                    Next i
                    ' Uses fixed file number 1 in Output mode, replacing any existing file.
                    FileSystem.FileOpen(1, pFileName, OpenMode.Output)

                    ' En-tête de connaissance 
                    PrintLine(1, "Start Component")
                    PrintLine(1, "Name= ""MIF SESAM-Vitale""")
                    PrintLine(1, "Description= ""Ce composant decrit une configuration SESAM-Vitale.""")
                    PrintLine(1, "")

                    PrintLine(1, "Start Group")
                    PrintLine(1, "Name = ""Entete MIF""")
                    PrintLine(1, "ID = 1")
                    PrintLine(1, "Class = ""MIF SESAM-Vitale|Entete MIF|1000""")
                    PrintLine(1, "Description = ""Ce groupe decrit les attributs techniques du fichier MIF.""")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""VersionMIF""")
                    PrintLine(1, "ID = 1")
                    PrintLine(1, "Description = ""Version de la MIF.""")
                    PrintLine(1, "Type = String(4)")
                    PrintLine(1, "Value = ""2.00""")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""DateHeureMIF""")
                    PrintLine(1, "ID = 2")
                    PrintLine(1, "Description = ""Date et heure de creation du fichier MIF""")
                    PrintLine(1, "Type = String(12)")
                    ' The VB6 format "yyyymmddhhnn" uses nn for minutes and yields twelve digits,
                    ' which matches the String(12) type declared just above.
                    PrintLine(1, "Value = """ & VB6.Format(Now, "yyyymmddhhnn") & """")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""IdEmetteurMIF""")
                    PrintLine(1, "ID = 3")
                    PrintLine(1, "Description = ""Identifiant emetteur du fichier de configuration""")
                    PrintLine(1, "Type = Integer(6)")
                    PrintLine(1, "Value = 000000")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""IdProprietaire""")
                    PrintLine(1, "ID = 4")
                    PrintLine(1, "Description = ""Identifiant du proprietaire du fichier de configuration""")
                    PrintLine(1, "Type = String(20)")
                    PrintLine(1, "Value = ""FISI TransCAM 1.00  """)
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""TypeOS""")
                    PrintLine(1, "ID = 5")
                    PrintLine(1, "Description = ""Code du systeme d'exploitation du poste de travail""")
                    PrintLine(1, "Type = Start Enum")
                    PrintLine(1, "0 = ""Autre""")
                    PrintLine(1, "1 = "" DOS à partir de la version 3.3""")
                    PrintLine(1, "2 = "" MAC OS versions 7 pour Mac 68000 et PowerPC """)
                    PrintLine(1, "3 = "" OS/2, de la version 2 à Warp 4""")
                    PrintLine(1, "4 = "" SCO version 5 et compatibles """)
                    PrintLine(1, "5 = "" AiX version 4 et compatibles """)
                    PrintLine(1, "6 = "" Win16 : Windows 3.1, Windows 3.11 et Windows pour WorkGroup """)
                    PrintLine(1, "7 = "" Win32 : Windows 95, Windows NT 3.5, Windows NT 4.0""")
                    PrintLine(1, "8 = ""PROLOGUE TwinServer """)
                    PrintLine(1, "End Enum")
                    PrintLine(1, "Value = 7")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "End Group")
                    PrintLine(1, "")

                    PrintLine(1, "Start Group")
                    PrintLine(1, "Name = ""Progiciel de Sante""")
                    PrintLine(1, "Id = 2")
                    PrintLine(1, "Class = ""MIF SESAM-Vitale|Progiciel de Sante|2000""")
                    PrintLine(1, "Description = "" Ce groupe decrit les attributs identifiant le progiciel implanté sur le poste de travail utilisant les modules SESAM-Vitale.""")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""AgrementProgiciel""")
                    PrintLine(1, "ID = 1")
                    PrintLine(1, "Description = ""Numero d'agrement du progiciel du professionnel de sante implante sur le poste de travail""")
                    PrintLine(1, "Type = String(12)")
                    PrintLine(1, "Value = ""TRNW3E0J0212""")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "End Group")
                    PrintLine(1, "")

                    PrintLine(1, "Start Group")
                    PrintLine(1, "Name = ""Bibliotheque SV""")
                    PrintLine(1, "Key = 1")
                    PrintLine(1, "Class = ""Progiciel de Sante|Bibliotheque SV|2100""")
                    PrintLine(1, "Description = ""Ce groupe decrit les attributs d'une bibliotheque SESAM-Vitale.""")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""NomModuleSV""")
                    PrintLine(1, "ID = 1")
                    PrintLine(1, "Description = ""Nom du module de la bibliotheque SESAM-Vitale.""")
                    PrintLine(1, "Type = Start Enum")
                    PrintLine(1, "1 = ""SSV""")
                    PrintLine(1, "2 = ""GALSS""")
                    PrintLine(1, "3 = ""PSS""")
                    PrintLine(1, "End Enum")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""VersionModuleSV""")
                    PrintLine(1, "ID = 2")
                    PrintLine(1, "Description = ""Version du module de la bibliotheque SESAM-Vitale.""")
                    PrintLine(1, "Type = String(5)")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "End Group")
                    PrintLine(1, "")

                    PrintLine(1, "Start Table")
                    PrintLine(1, "Name = ""Table Bibliotheque SV""")
                    PrintLine(1, "ID =3")
                    PrintLine(1, "Class = ""Progiciel de Sante|Bibliotheque SV|2100""")
                    ' Each row pairs an index with a quoted value. The values come padded to five
                    ' characters by their FixedLengthString.
                    PrintLine(1, "{1,""" & LecteurPhysiqueConstructeur.Value & """}")
                    PrintLine(1, "{2,""" & LecteurPhysiqueTypeLecteur.Value & """}")
                    PrintLine(1, "{3,""" & LecteurPhysiqueNoSerieLecteur.Value & """}")
                    PrintLine(1, "End Table")
                    PrintLine(1, "")

                    PrintLine(1, "Start Group")
                    PrintLine(1, "Name = ""Lecteur Physique""")
                    PrintLine(1, "Key = 1, 3")
                    PrintLine(1, "Class = ""Progiciel de Sante|Lecteur Physique|2200""")
                    PrintLine(1, "Description = ""Ce groupe decrit les attributs d'un lecteur physique.""")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""Constructeur""")
                    PrintLine(1, "ID = 1")
                    PrintLine(1, "Description = ""Constructeur du lecteur physique.""")
                    PrintLine(1, "Type = String(15)")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""TypeLecteur""")
                    PrintLine(1, "ID = 2")
                    PrintLine(1, "Description = ""Libelle du type de lecteur physique.""")
                    PrintLine(1, "Type = String(30)")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""NoSerieLecteur""")
                    PrintLine(1, "ID = 3")
                    PrintLine(1, "Description = ""Numero de serie du lecteur physique.""")
                    PrintLine(1, "Type = String(20)")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""NoLecteur""")
                    PrintLine(1, "ID = 4")
                    PrintLine(1, "Description = ""Numero d'ordre identifiant le lecteur physique au sein du poste de travail.""")
                    PrintLine(1, "Type = Integer(2)")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""OSLecteur""")
                    PrintLine(1, "ID = 5")
                    PrintLine(1, "Description = ""OS du lecteur physique.""")
                    PrintLine(1, "Type = Integer(2)")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "End Group")
                    PrintLine(1, "")

                    PrintLine(1, "Start Table")
                    PrintLine(1, "Name = ""Table Lecteur Physique""")
                    PrintLine(1, "ID  =4")
                    PrintLine(1, "Class = ""Progiciel de Sante|Lecteur Physique|2200""")
                    ' The single table row quotes the padded strings and writes the OS code with
                    ' at least two digits, so 7 becomes "07".
                    PrintLine(1, "{""" & NumAgrement.Value & """,""" & NomProgiciel.Value & """, """ & DesNomProglec.Value & """,01," & VB6.Format(LecteurPhysiqueOSLectteur, "00") & "}")
                    PrintLine(1, "End Table")
                    PrintLine(1, "")

                    PrintLine(1, "Start Group")
                    PrintLine(1, "Name = ""Logiciel Lecteur""")
                    PrintLine(1, "Class = ""Lecteur Physique|Logiciel Lecteur|2210""")
                    PrintLine(1, "Key = 1,2")
                    PrintLine(1, "Description = ""Ce groupe decrit les attributs d'identification du logiciel SESAM-Vitale implante dans le lecteur physique.""")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""NoLecteurLog""")
                    PrintLine(1, "ID = 1")
                    PrintLine(1, "Description = ""Numero d'ordre identifiant le lecteur physique au sein du poste de travail.""")
                    PrintLine(1, "Type = Integer(2)")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""NomLogicielLecteur""")
                    PrintLine(1, "ID = 2")
                    PrintLine(1, "Description = ""Nom du logiciel implante dans le lecteur physique.""")
                    PrintLine(1, "Type = String(30)")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")

                    PrintLine(1, "Start Attribute")
                    PrintLine(1, "Name = ""VersionLogicielLecteur""")
                    PrintLine(1, "ID = 3")
                    PrintLine(1, "Description = ""Version du logiciel implante dans le lecteur physique.""")
                    PrintLine(1, "Type = String(5)")
                    PrintLine(1, "End Attribute")
                    PrintLine(1, "")


                    PrintLine(1, "End Group")
                    PrintLine(1, "")

                    PrintLine(1, "Start Table")
                    PrintLine(1, "Name = ""Logiciel Lecteur""")
                    PrintLine(1, "ID  = 5")
                    PrintLine(1, "Class = ""Lecteur Physique|Logiciel Lecteur|2210""")
                    ' Values inside the quotes keep their FixedLengthString padding, so an empty
                    ' match still writes 30 and 5 spaces.
                    PrintLine(1, "{01,""" & NomProgicielLecteur.Value & """,""" & NumOrdreProglec.Value & """}")
                    PrintLine(1, "End Table")
                    PrintLine(1, "")

                    PrintLine(1, "End Component")

                    ' Clôture
                    FileSystem.FileClose(1)

                    vb.MsgBox("La configuration de ce poste a été enregistrée au format MIF version 02.00 dans le fichier " & pFileName & ".", MsgBoxStyle.Information, "TransCAM")
                    ' Restores the cursor before Exit Sub, because the restore after the warning
                    ' box runs only on failure.
                    System.Windows.Forms.Cursor.Current = declare32.vbnormal
                    Exit Sub
                End If
            End If
        End If
        ' Reached when reading the configuration fails or when either structure returns an
        ' unexpected number. No file is created in that case.
        Microsoft.VisualBasic.MsgBox("Impossible d'accéder au lecteur SESAM-Vitale :" & vbNewLine & "Le fichier de configuration n'a pas été généré...", MsgBoxStyle.Exclamation, "TransCAM")
        System.Windows.Forms.Cursor.Current = declare32.vbnormal

    End Sub

End Module
