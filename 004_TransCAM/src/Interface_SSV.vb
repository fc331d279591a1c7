' Reads the reader configuration through Fisisv32 and writes it to disk, either as a fixed-width
' FC0/FC1/FC2/FC9 text file or as a MIF component description. SSVBuffer2Bloc splits each raw
' buffer from FISISV_RecupStruct into an SSVBloc: a six-digit type plus the fields between
' separators. SSVBloc2Buffer builds the same layout back. Both writers follow one order:
' FISISV_LireConfiguration must return 0, then structures 0 and 1 are fetched into one
' 32000-character buffer and decoded, and only then is file number 1 opened. Option Compare Text
' makes the string equality tests and the separator search ignore case.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module InterfaceSSV
'=== Constantes FSV
Public Const FISISV_SEPAR = "<#F>"

'=== Constantes liées au fichier FCC
Public Const FCC_EMETTEUR = "000000"
''' <summary>
''' FCC_VERSION goes into the FC0 header and the success message; FCC_OS and FCC_QUANTITE1 go into
''' the FC1 and FC2 lines, so their widths of 2 and 8 characters fix those lines' layout.
''' </summary>
Public Const FCC_VERSION = "01.01"
Public Const FCC_OS = "07"
Public Const FCC_QUANTITE1 = "00000001"

'=== Constantes liées au fichier MIF
Public Const MIF_EMETTEUR = "000000"
''' <summary>
''' MIF_VERSION appears only in the success message; the VersionMIF attribute in the file is a
''' separate literal "2.00", so both must be changed together.
''' </summary>
Public Const MIF_VERSION = "02.00"
Public Const MIF_OS = "07"
Public Const MIF_QUANTITE1 = "00000001"
'=== Structures SSV
Public Structure SSVBloc
   ''' <summary>
   ''' Numeric value of the first six characters of the buffer; Val gives 0 when they are not a
   ''' number, and no type-specific trim then applies.
   ''' </summary>
   Dim Type As Integer
   ''' <summary>
   ''' Zero-based; after parsing, entries 0 to FieldsCount - 1 hold the fields in order of
   ''' appearance.
   ''' </summary>
   Dim Fields() As String
   ''' <summary>
   ''' Number of decoded fields; when it is 0 the Fields array still has one empty slot, so loops
   ''' must be bounded by this count, not by the array length.
   ''' </summary>
   Dim FieldsCount As Integer
End Structure
'=== Constante pour l'indentation
Public Const TABUL = "    " 'D'Où les 4 espaces


''' <summary>
''' Only text lying between two consecutive separators becomes a field, so anything between the type
''' and the first separator and anything after the last one is dropped. Example:
''' "000060&lt;#F&gt;A&lt;#F&gt;B&lt;#F&gt;" gives Type 60, Fields "A" and "B", FieldsCount 2.
''' </summary>
Function SSVBuffer2Bloc(ByVal buf As String) As SSVBloc
   Dim sepPos As Integer
   Dim newSepPos As Integer
   Dim idxField As Short

   '=== On initialise SSVBlock
   SSVBuffer2Bloc.Type = 0
   ' Allocating one slot up front means a buffer without any separator still returns an allocated,
   ' empty array.
   ReDim SSVBuffer2Bloc.Fields(0)
   SSVBuffer2Bloc.FieldsCount = 0

   '=== On recupere le type et on commence la recherche du 1er separateur
   SSVBuffer2Bloc.Type = Val(Left(buf, 6))
   idxField = 0
   ' InStr follows Option Compare Text here, so the separator is matched regardless of case.
   sepPos = InStr(buf, FISISV_SEPAR)

   '=== Tant qu'il reste des separateurs dans le buffer, on decode
   If sepPos <> 0 Then
      Do While True
           ' The search starts just past the current separator: in the example above the first
           ' separator is at 7, the search starts at 11 and finds the next one at 12, so Mid takes
           ' 12 - 11 = 1 character, "A".
           newSepPos = InStr(sepPos + Len(FISISV_SEPAR), buf, FISISV_SEPAR)
           If newSepPos = 0 Then Exit Do
           ' The array grows by one slot per field; Preserve keeps the fields already stored.
           ReDim Preserve SSVBuffer2Bloc.Fields(SSVBuffer2Bloc.FieldsCount)
           SSVBuffer2Bloc.Fields(SSVBuffer2Bloc.FieldsCount) = Mid$(buf, sepPos + Len(FISISV_SEPAR), newSepPos - (sepPos + Len(FISISV_SEPAR)))
           SSVBuffer2Bloc.FieldsCount = SSVBuffer2Bloc.FieldsCount + 1
           sepPos = newSepPos
      Loop
     
      '=== Corrections specifiques (cf doc. FisiSV)
      Select Case SSVBuffer2Bloc.Type
         ' Type 1 trims fields 2, 5 and 6 and type 2 trims field 7; the buffer must therefore hold
         ' at least that many fields for these types.
         Case 1
            SSVBuffer2Bloc.Fields(2) = Trim$(SSVBuffer2Bloc.Fields(2))
            SSVBuffer2Bloc.Fields(5) = Trim$(SSVBuffer2Bloc.Fields(5))
            SSVBuffer2Bloc.Fields(6) = Trim$(SSVBuffer2Bloc.Fields(6))
         Case 2
            SSVBuffer2Bloc.Fields(7) = Trim$(SSVBuffer2Bloc.Fields(7))
         Case 105
            ' An 11-character field 1 gets a trailing "0" to reach 12 characters; any other length
            ' is left unchanged.
            If Len(SSVBuffer2Bloc.Fields(1)) = 11 Then SSVBuffer2Bloc.Fields(1) = SSVBuffer2Bloc.Fields(1) & "0"
      End Select
   End If
End Function
''' <summary>
''' Inverse layout: the type as six digits, then each of the first FieldsCount fields preceded by
''' the separator, then a closing separator. Type 60 with fields "A" and "B" gives
''' "000060&lt;#F&gt;A&lt;#F&gt;B&lt;#F&gt;", which SSVBuffer2Bloc parses back to the same fields,
''' except where its trims and padding alter types 1, 2 and 105. A type above 999999 yields more
''' than six digits and is not read back as the same number.
''' </summary>
Function SSVBloc2Buffer(ByRef pBloc As SSVBloc) As String
   Dim idx As Short
   
   '=== Le buffer commence par le type du bloc
   SSVBloc2Buffer = VB6.Format(pBloc.Type, "000000")

   '=== Puis on rajoute les champs séparés par FISISV_SEPAR
   For idx = 0 To pBloc.FieldsCount - 1
      SSVBloc2Buffer = SSVBloc2Buffer & FISISV_SEPAR & pBloc.Fields(idx)
   Next idx

   '=== On termine par FISISV_SEPAR
   SSVBloc2Buffer = SSVBloc2Buffer & FISISV_SEPAR
End Function
Public Sub CréerFichierConfigurationTexte(ByRef pFileName As String)

End Sub
''' <summary>
''' Writes the four-line fixed-width file; every value is held in a FixedLengthString, which pads
''' with spaces or cuts to its declared width, so each line keeps a constant length whatever the
''' structures return.
''' </summary>
Public Sub CréerFichierConfiguration(ByRef pFileName As String)
   ' The 32000 passed to each FISISV_RecupStruct call is this buffer's length, so the two numbers
   ' must stay equal.
   Dim vBuffer As New VB6.FixedLengthString(32000)
   Dim vIdx As Short
   Dim vSSVStatus As Integer
   Dim vSSVBloc As SSVBloc, Buffer As String
   Dim vSiteCDF As New VB6.FixedLengthString(5)
   Dim vSiteCProc As New VB6.FixedLengthString(5)
   Dim vSitePremierSoin As New VB6.FixedLengthString(5)
   Dim vNumeroSerieLecteur As New VB6.FixedLengthString(15)
   Dim vNomPremierSoin As New VB6.FixedLengthString(30)
   Dim vCodeProfession As New VB6.FixedLengthString(2)
   Dim vNomComplet As New VB6.FixedLengthString(30)
   Dim vExpertiseComplementaire As New VB6.FixedLengthString(5)

   Cursor.Current = Cursors.WaitCursor
   ' DoEvents lets the wait cursor appear before the following calls block the interface thread.
   System.Windows.Forms.Application.DoEvents()

   ' Any nonzero result skips both structure reads and goes straight to the error message, so no
   ' file is created on that path.
   vSSVStatus = Fisisv32.FISISV_LireConfiguration()
   If vSSVStatus = 0 Then
      '=== Lecture des informations "Constructeur"
      vBuffer.Value = Space(32000)
      ' Structure 0 is read first into the blank-filled buffer; only a result of 60 is accepted.
      vSSVStatus = Fisisv32.FISISV_RecupStruct(0, vBuffer.Value, 32000)
      If vSSVStatus = 60 Then
         '=== Affichage des informations du constructeur
         vSSVBloc = SSVBuffer2Bloc(vBuffer.Value)
         ' Each version keeps its first two and last two characters around a dot, exactly filling
         ' the five-character width: a field "0123" becomes "01.23".
         vSiteCDF.Value = Left$(vSSVBloc.Fields(0), 2) & "." & Right$(vSSVBloc.Fields(0), 2)
         vSiteCProc.Value = Left$(vSSVBloc.Fields(1), 2) & "." & Right$(vSSVBloc.Fields(1), 2)
         vSitePremierSoin.Value = Left$(vSSVBloc.Fields(2), 2) & "." & Right$(vSSVBloc.Fields(2), 2)
      Else
         GoTo ImpossibleAcceuillirLeLecteur
      End If
      '=== Lecture des informations "CPS"
      vSSVStatus = Fisisv32.FISISV_RecupStruct(1, vBuffer.Value, 32000)
      If vSSVStatus = 61 Then
         '=== Affichage des informations "CPS/CPE"
         vSSVBloc = SSVBuffer2Bloc(vBuffer.Value)
         vNumeroSerieLecteur.Value = vSSVBloc.Fields(0)
         vNomPremierSoin.Value = vSSVBloc.Fields(1)
         vCodeProfession.Value = vSSVBloc.Fields(3)
         ' Clearing these first means the FC2 line still receives 30 and 5 spaces when no entry
         ' matches.
         vNomComplet.Value = ""
         vExpertiseComplementaire.Value = ""
         ' Field 4 counts the name/version pairs that follow: pair 1 sits in fields 5 and 6, pair
         ' 2 in fields 7 and 8, hence 3 + 2 * vIdx and 4 + 2 * vIdx; the loop stops at the first
         ' match.
         For vIdx = 1 To Val(vSSVBloc.Fields(4))
            ' Only an entry whose name starts with "EI", in any case, is kept.
            If Left(UCase(vSSVBloc.Fields(3 + 2 * vIdx)), 2) = "EI" Then
               vNomComplet.Value = vSSVBloc.Fields(3 + 2 * vIdx)
               vExpertiseComplementaire.Value = Left$(vSSVBloc.Fields(4 + 2 * vIdx), 2) & "." & Right$(vSSVBloc.Fields(4 + 2 * vIdx), 2)
               Exit For
            End If
         Next
      Else
         GoTo ImpossibleAcceuillirLeLecteur
      End If
   Else
      GoTo ImpossibleAcceuillirLeLecteur
   End If
   ' File number 1 is fixed, so no other file may be open under that number; Output mode replaces
   ' any existing file.
   FileOpen(1, pFileName, OpenMode.Output)
   
   '=== Entete du fichier
   Buffer = "FC0" & FCC_EMETTEUR & VB6.Format(Today, "yyyymmdd") & FCC_VERSION
   PrintLine(1, Buffer)

   '=== Paragraphe technique
   Buffer = "FC1" & "TRNW3C020209" & FCC_OS & vSiteCDF.Value & vSiteCProc.Value & vSitePremierSoin.Value & FCC_QUANTITE1
   PrintLine(1, Buffer)

   '=== Ligne d'identification du premier soin
   Buffer = "FC2" & vNumeroSerieLecteur.Value & vNomPremierSoin.Value & vCodeProfession.Value & vNomComplet.Value & vExpertiseComplementaire.Value & FCC_QUANTITE1
   PrintLine(1, Buffer)

   '=== Dernière ligne de fin de fichier
   Buffer = "FC9" & "0004000" & "1" & "00010000"
   PrintLine(1, Buffer)

   FileClose(1)
   
   MsgBox("La configuration de ce poste a été enregistrée au format " & FCC_VERSION & " dans le fichier " & pFileName & ".", MsgBoxStyle.Information, "TransCAM")
   Cursor.Current = declare32.vbnormal
   ' Leaving here keeps the success path from falling into the error label below.
   Exit Sub
ImpossibleAcceuillirLeLecteur:
   ' Reached from every failed status check; the cursor is reset here as well so it is not left
   ' busy.
   MsgBox("Impossible d'accéder au lecteur SESAM-Vitale :" + vbCrLf + "Le fichier de configuration n'a pas été généré...", MsgBoxStyle.Exclamation, "TransCAM")
   Cursor.Current = declare32.vbnormal
End Sub
''' <summary>
''' Gathers the same readings as CréerFichierConfiguration, plus field 2 as vNumeroAMC and field 3
''' as a number for the OS column, and writes them as MIF text in which each group declares
''' attributes and the table after it supplies their values.
''' </summary>
Public Sub CréerFichierMIF(ByRef pFileName As String)
   Dim vBuffer As New VB6.FixedLengthString(32000)
   Dim vIdx As Short
   Dim vSSVStatus As Integer
   Dim vSSVBloc As SSVBloc, vCodeOS As Short
   Dim vSiteCDF As New VB6.FixedLengthString(5)
   Dim vSiteCProc As New VB6.FixedLengthString(5)
   Dim vSitePremierSoin As New VB6.FixedLengthString(5)
   Dim vNumeroSerieLecteur As New VB6.FixedLengthString(15)
   Dim vNomPremierSoin As New VB6.FixedLengthString(30)
   Dim vCodeProfession As New VB6.FixedLengthString(2)
   Dim vNomComplet As New VB6.FixedLengthString(30)
   Dim vExpertiseComplementaire As New VB6.FixedLengthString(5)
   Dim vNumeroAMC As New VB6.FixedLengthString(20)

   Cursor.Current = Cursors.WaitCursor
   System.Windows.Forms.Application.DoEvents()

   vSSVStatus = Fisisv32.FISISV_LireConfiguration()
   If vSSVStatus = 0 Then
      '=== Lecture des informations "Constructeur"
      vBuffer.Value = Space(32000)
      vSSVStatus = Fisisv32.FISISV_RecupStruct(0, vBuffer.Value, 32000)
      If vSSVStatus = 60 Then
         '=== Affichage des informations du constructeur
         vSSVBloc = SSVBuffer2Bloc(vBuffer.Value)
         vSiteCDF.Value = Left$(vSSVBloc.Fields(0), 2) & "." & Right$(vSSVBloc.Fields(0), 2)
         vSiteCProc.Value = Left$(vSSVBloc.Fields(1), 2) & "." & Right$(vSSVBloc.Fields(1), 2)
         vSitePremierSoin.Value = Left$(vSSVBloc.Fields(2), 2) & "." & Right$(vSSVBloc.Fields(2), 2)
      Else
         GoTo ImpossibleAcceuillirLeLecteur
      End If
      '=== Lecture des informations "CPS"
      vSSVStatus = Fisisv32.FISISV_RecupStruct(1, vBuffer.Value, 32000)
      If vSSVStatus = 61 Then
         '=== Affichage des informations "CPS/CPE"
         vSSVBloc = SSVBuffer2Bloc(vBuffer.Value)
         vNumeroSerieLecteur.Value = vSSVBloc.Fields(0)
         vNomPremierSoin.Value = vSSVBloc.Fields(1)
         vCodeProfession.Value = vSSVBloc.Fields(3)
         vNumeroAMC.Value = vSSVBloc.Fields(2)
         ' vCodeOS comes from the same field 3 as vCodeProfession; CShort needs that field to be
         ' numeric, and it is later written as two digits, 7 giving "07".
         vCodeOS = CShort(vSSVBloc.Fields(3))
         vNomComplet.Value = ""
         vExpertiseComplementaire.Value = ""
         For vIdx = 1 To Val(vSSVBloc.Fields(4))
            If Left(UCase(vSSVBloc.Fields(3 + 2 * vIdx)), 2) = "EI" Then
               vNomComplet.Value = vSSVBloc.Fields(3 + 2 * vIdx)
               vExpertiseComplementaire.Value = Left$(vSSVBloc.Fields(4 + 2 * vIdx), 2) & "." & Right$(vSSVBloc.Fields(4 + 2 * vIdx), 2)
               Exit For
            End If
         Next
      Else
         GoTo ImpossibleAcceuillirLeLecteur
      End If
   Else
      GoTo ImpossibleAcceuillirLeLecteur
   End If
   ' As in the text writer, file number 1 must be free and an existing file is overwritten.
   FileOpen(1, pFileName, OpenMode.Output)
   '=== On écrit la racine du langage MIF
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
   ' In the compatibility Format, nn means minutes, so the value has exactly the 12 characters
   ' declared by String(12).
   PrintLine(1, "Value = """ & VB6.Format(Now(), "yyyymmddhhnn") & """")
   PrintLine(1, "End Attribute")
   PrintLine(1, "")

   PrintLine(1, "Start Attribute")
   PrintLine(1, "Name = ""IdEmetteurMIF""")
   PrintLine(1, "ID = 3")
   PrintLine(1, "Description = ""Identifiant emetteur du fichier de configuration""")
   PrintLine(1, "Type = Integer(6)")
   ' Written without quotes because the attribute is declared Integer(6).
   PrintLine(1, "Value = " & MIF_EMETTEUR)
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
   ' This value is a literal of its own, independent of MIF_OS.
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
   PrintLine(1, "Value = ""TRNW3C020209""")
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
   ' Rows pair keys 1 to 3 of the NomModuleSV enum with the five-character versions read from
   ' structure 0, matching the declared String(5).
   PrintLine(1, "{1,""" & vSiteCDF.Value & """}")
   PrintLine(1, "{2,""" & vSiteCProc.Value & """}")
   PrintLine(1, "{3,""" & vSitePremierSoin.Value & """}")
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
   ' Values are matched to the Lecteur Physique attributes by position, so reordering that group
   ' means reordering this row; the literal 01 fills the fourth position, NoLecteur.
   PrintLine(1, "{""" & vNumeroSerieLecteur.Value & """,""" & vNomPremierSoin.Value & """, """ & vNumeroAMC.Value & """,01," & VB6.Format(vCodeOS, "00") & "}")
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
   ' The same positional rule applies to the Logiciel Lecteur group: 01, then the 30-character
   ' name and five-character version of the first "EI" entry, both blank when none was found.
   PrintLine(1, "{01,""" & vNomComplet.Value & """,""" & vExpertiseComplementaire.Value & """}")
   PrintLine(1, "End Table")
   PrintLine(1, "")

   PrintLine(1, "End Component")

   FileClose(1)
   
   MsgBox("La configuration de ce poste a été enregistrée au format MIF version " & MIF_VERSION & " dans le fichier " & pFileName & ".", MsgBoxStyle.Information, "TransCAM")
   Cursor.Current = declare32.vbnormal

   Exit Sub
ImpossibleAcceuillirLeLecteur:
   ' Shared failure exit, the same as in the text writer: the message is shown and the cursor
   ' reset without any file having been opened.
   MsgBox("Impossible d'accéder au lecteur SESAM-Vitale :" + vbCrLf + "Le fichier de configuration n'a pas été généré...", MsgBoxStyle.Exclamation, "TransCAM")
   Cursor.Current = declare32.vbnormal
End Sub
End Module
