' Checks patient and insured-person data, computes the modulo-97 key of a 13-character social
' security number, and produces and opens RTF receipts from templates. controle_patient checks the
' frmpatient controls and controle_patient_base checks the current dyna_patient record. Both rely
' on controlecleassure for the key, and clenir returns the same key without comparing it. Option
' Compare Text makes the "=" and "<>" string tests case-insensitive, so a lowercase "a" or "b"
' passes the immatriculation-type checks.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module gmanuelle
	
    ''' <summary>
    ''' ANSI entry point of the Win32 call; lpResult must be a preallocated string buffer that the
    ''' API fills with the executable path.
    ''' </summary>
    Public Declare Function FindExecutable Lib "shell32.dll" Alias "FindExecutableA" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As String) As Integer

    Public Const maxrowsel As Short = 25000
	Public enchargementdetail As Boolean ' indique si la page de detail doit etre actualisé a l affichage maj bd one patient ou encore rafraichiemnt 402
	Public modpatient As Short
	Public noupatient As Short
	Public suppatient As Short
	Public typrpat As Short
	Public cpsmanuelle, ccpsmanuelle As Short
	Public pratinouveau As Boolean
	''' <summary>
	''' Builds the result one character at a time and drops only the space character, so tabs and
	''' other whitespace are kept; an empty input returns "".
	''' </summary>
	Public Function EnleveBlancs(ByRef str_Renamed As String) As String
		Dim result, i, longueur As Short
		EnleveBlancs = ""
		result = 1
		longueur = Len(str_Renamed)
		For i = result To longueur
			If Mid(str_Renamed, i, 1) <> " " Then EnleveBlancs = EnleveBlancs & Mid(str_Renamed, i, 1)
		Next 
	End Function
	
	''' <summary>
	''' Checks only the shape DD/MM/YYYY (digits and slashes at fixed positions), not day or month
	''' ranges, so "31/02/1980" or "00/13/1980" passes; characters after the tenth are ignored.
	''' </summary>
	Public Function controle_date_lunaire(ByRef entree As String) As Boolean
		Dim result As Boolean
		result = True
		If Len(entree) < 10 Then
			result = False
		Else
			If Not IsNumeric(Mid(entree, 7, 4)) Then result = False
			If Not IsNumeric(Mid(entree, 4, 2)) Then result = False
			If Not IsNumeric(Mid(entree, 1, 2)) Then result = False
			If Mid(entree, 3, 1) <> "/" Then result = False
			If Mid(entree, 6, 1) <> "/" Then result = False
		End If
		controle_date_lunaire = result
	End Function
	
	''' <summary>
	''' Reorders by position with no validation, e.g. "05/00/1975" gives "19750005"; the input is
	''' expected to have passed controle_date_lunaire.
	''' </summary>
	Public Function mef_date_lunaire(ByVal entree As String) As String
		mef_date_lunaire = Mid(entree, 7, 4) & Mid(entree, 4, 2) & Left(entree, 2)
	End Function
	
	
	''' <summary>
	''' Runs the checks in a fixed order; the first failure shows a message and returns -1, and 0
	''' means every check passed. Control 19 may be changed even when validation later fails.
	''' </summary>
	Public Function controle_patient() As Short
		Dim cle As Short
		Dim matricule As String
		' When control 17 is numerically 3 and control 19 holds three characters, a "0" is
		' appended, e.g. "123" becomes "1230".
		If Val(frmpatient.Text_Renamed(17).Text) = 3 Then
			If Len(frmpatient.Text_Renamed(19).Text) = 3 Then
				frmpatient.Text_Renamed(19).Text = frmpatient.Text_Renamed(19).Text & "0"
			End If
		End If
		If frmpatient.Text_Renamed(17).Text = "01" Then
			If frmpatient.Text_Renamed(18).Text = "000" Then
				MsgBox("Caisse invalide pour le régime général")
				controle_patient = -1
				Exit Function
			End If
		End If
		
		If frmpatient._Text_9.Text = "" Then
			MsgBox("Nom de l'assuré obligatoire")
			controle_patient = -1
			Exit Function
		End If
		
		If frmpatient._Text_10.Text = "" Then
			MsgBox("Prénom de l'assuré obligatoire")
			controle_patient = -1
			Exit Function
		End If
		
		If frmpatient.Text_Renamed(2).Text = "" Then
			MsgBox("Nom du patient obligatoire")
			controle_patient = -1
			Exit Function
		End If
		
		' The birth date passes if IsDate accepts it or, failing that, if it has the DD/MM/YYYY
		' shape.
		If Not IsDate(frmpatient.Text_Renamed(8).Text) Then
			If Not controle_date_lunaire(frmpatient.Text_Renamed(8).Text) Then
				MsgBox("Date de naissance invalide entrez une date sous la forme JJ/MM/AAAA")
				controle_patient = -1
				Exit Function
			End If
		End If
		
		If Not IsNumeric(frmpatient.Text10.Text) Then
			MsgBox("Rang gemmellaire non numérique")
			controle_patient = -1
			Exit Function
		End If
		
		
		' Spaces are removed only from the local copy used for the length and key checks; the text
		' box itself keeps them.
		matricule = frmpatient._Text_15.Text
		matricule = matricule.Replace(" ", "")
		If Len(matricule) <> 13 Then
			MsgBox("Numéro SS invalide")
			controle_patient = -1
			Exit Function
		End If
		
		If frmpatient.Text_Renamed(28).Text <> "" Then
			If Not IsDate(frmpatient.Text_Renamed(28).Text) Then
				MsgBox("Date de fin droits mutuelle invalide")
				controle_patient = -1
				Exit Function
			End If
		End If
		
		If frmpatient.Text_Renamed(21).Text <> "" Then
			If Not IsDate(frmpatient.Text_Renamed(21).Text) Then
				MsgBox("Date de fin droits invalide")
				controle_patient = -1
				Exit Function
			End If
		End If
		
		If frmpatient.Text_Renamed(22).Text <> "" Then
			If Not IsDate(frmpatient.Text_Renamed(22).Text) Then
				MsgBox("Date de fin droits 100% invalide")
				controle_patient = -1
				Exit Function
			End If
		End If
		
		If Len(frmpatient._Text_16.Text) <> 2 Then
			MsgBox("Clé Numéro SS invalide")
			controle_patient = -1
			Exit Function
		End If
		If Not IsNumeric(frmpatient._Text_16.Text) Then
			MsgBox("Clé Numéro SS non numérique")
			controle_patient = -1
			Exit Function
		End If
		
		' cle is passed ByRef, so a failed check overwrites it with the computed key, but this
		' local value is then discarded.
		cle = Val(frmpatient._Text_16.Text)
		
		If controlecleassure(matricule, cle) < 0 Then
			MsgBox("Clé Numéro SS non valide")
			controle_patient = -1
			Exit Function
		End If
		
		
		If frmpatient.Text_Renamed(26).Text = "" Or (frmpatient.Text_Renamed(26).Text <> "A" And frmpatient.Text_Renamed(26).Text <> "B") Then
			MsgBox("Type immatriculation invalide")
			controle_patient = -1
			Exit Function
		End If
		If frmpatient.Text_Renamed(27).Text = "" Or Not IsNumeric(frmpatient.Text_Renamed(27).Text) Then
			MsgBox("Qualité du beneficiaire invalide")
			controle_patient = -1
			Exit Function
		End If
		' IsNumeric has already passed, so only the range is tested: 0 to 9, excluding 7.
		If Val(frmpatient.Text_Renamed(27).Text) < 0 Or Val(frmpatient.Text_Renamed(27).Text) > 9 Or Val(frmpatient.Text_Renamed(27).Text) = 7 Then
			MsgBox("Qualité du beneficiaire invalide")
			controle_patient = -1
			Exit Function
		End If
		controle_patient = 0
	End Function
	
	
	''' <summary>
	''' Applies similar rules to the current dyna_patient record; most failures return -1 silently,
	''' and only the twin-rank and immatriculation-type failures show a message. A birth date in
	''' either dnaiss or datelunaire is enough.
	''' </summary>
	Public Function controle_patient_base() As Short
		Dim cleassu As Short
		If videsinull(dyna_patient.Fields("nomassu")) = "" Then
			controle_patient_base = -1
			Exit Function
		End If
		If videsinull(dyna_patient.Fields("dnaiss")) = "" And videsinull(dyna_patient.Fields("datelunaire")) = "" Then
			controle_patient_base = -1
			Exit Function
		End If
		If videsinull(dyna_patient.Fields("ranggem")) = "" Then
			MsgBox("Contrôle patient : rang gemmellaire non renseigné")
			controle_patient_base = -1
			Exit Function
		End If
		' secuassu is not stripped of spaces here, so it must already be exactly 13 characters.
		If Len(videsinull(dyna_patient.Fields("secuassu"))) <> 13 Then
			controle_patient_base = -1
			Exit Function
		End If
		If Not IsNumeric(videsinull(dyna_patient.Fields("qualite"))) Then
			controle_patient_base = -1
			Exit Function
		End If
		If Len(videsinull(dyna_patient.Fields("clesecuassu"))) < 1 Then
			controle_patient_base = -1
			Exit Function
		End If
		If Not IsNumeric(videsinull(dyna_patient.Fields("clesecuassu"))) Then
			controle_patient_base = -1
			Exit Function
		End If
		cleassu = Val(videsinull(dyna_patient.Fields("clesecuassu")))
		If controlecleassure(videsinull(dyna_patient.Fields("secuassu")), cleassu) < 0 Then
			controle_patient_base = -1
			Exit Function
		End If
		If videsinull(dyna_patient.Fields("typeimmat")) = "" Or (videsinull(dyna_patient.Fields("typeimmat")) <> "A" And videsinull(dyna_patient.Fields("typeimmat")) <> "B") Then
			MsgBox("Type immatriculation invalide")
			controle_patient_base = -1
			Exit Function
		End If
		
		controle_patient_base = 0
	End Function
	
	' Vérifie la clé d'un numéro de sécurité sociale
	' si la clé est bonne le retour est 0 sinon -1 et la clé est corrigée.
	Public Function controlecleassure(ByVal matricule As String, ByRef cle As Short) As Short
		Dim resultat As String
		Dim matriculeasc As String
		Dim resu As Short
		Dim result, dep As Double
		' Only a minimum length is enforced; longer strings continue to the key computation.
		If Len(matricule) < 13 Then
			controlecleassure = -1
			Exit Function
		End If
        matriculeasc = matricule
		' A non-numeric number is accepted only when "2A" or "2B" first appears at position 6. It
		' is replaced by 19 or 18, e.g. "185052A123456" becomes "1850519123456"; any other letters
		' give -1.
		If Not IsNumeric(matricule) Then
			If InStr(1, matricule, "2A", CompareMethod.Text) = 6 Then
				matriculeasc = Left(matricule, 5) & "19" & Right(matricule, 6)
			ElseIf InStr(1, matricule, "2B", CompareMethod.Text) = 6 Then 
				matriculeasc = Left(matricule, 5) & "18" & Right(matricule, 6)
			Else
				controlecleassure = -1
				Exit Function 
			End If
		End If
		
		' Subtracting 0.5 before the integer Format rounding yields the integer quotient, and dep
		' is the remainder. For the arithmetic, n = 200 gives 2.06 - 0.5 = 1.56, rounded to 2, so
		' dep = 200 - 194 = 6 and the key is 97 - 6 = 91. A 13-digit value fits exactly in a
		' Double.
		result = CDbl(matriculeasc) / 97 - 0.5
		resultat = VB6.Format(result, "############")
		dep = CDbl(matriculeasc) - CDbl(resultat) * 97
		' For a multiple of 97, n/97 - 0.5 lands on a .5 and may round either way, giving dep = 0
		' or dep = 97; both paths yield the key 97, so keys range from 1 to 97.
		If dep = 97 Then
			resu = 97
		Else
			resu = 97 - dep
		End If
		If cle = resu Then
			controlecleassure = 0
		Else
			controlecleassure = -1
			' On a mismatch the caller's variable receives the correct key while the result is
			' still -1.
			cle = resu
		End If
	End Function
	
	
	''' <summary>
	''' Same computation as controlecleassure but returns the key itself; -1 signals unusable input
	''' and can never be a real key, since keys are 1 to 97.
	''' </summary>
	Public Function clenir(ByRef matricule As String) As Short
		Dim resultat As String
		Dim matriculeasc As String
		Dim resu2 As Short
		Dim result, dep As Double
		If Len(matricule) < 13 Then
			clenir = -1
			Exit Function
		End If
		If Not IsNumeric(matricule) Then
			If InStr(1, matricule, "2A", CompareMethod.Text) = 6 Then
				matriculeasc = Left(matricule, 5) & "19" & Right(matricule, 6)
			ElseIf InStr(1, matricule, "2B", CompareMethod.Text) = 6 Then 
				matriculeasc = Left(matricule, 5) & "18" & Right(matricule, 6)
			Else
				clenir = -1
				Exit Function 
			End If
		Else
			matriculeasc = matricule
		End If
		
		result = CDbl(matriculeasc) / 97 - 0.5
		resultat = VB6.Format(result, "############")
		
		dep = CDbl(matriculeasc) - CDbl(resultat) * 97
		If dep = 97 Then
			resu2 = 97
		Else
			resu2 = 97 - dep
		End If
		clenir = resu2
	End Function

    ''' <summary>
    ''' With EditerModele set, opens the practitioner's template for editing. Otherwise it fills
    ''' nomfichier from the template through replace_rtf, optionally archives it, opens it and waits
    ''' until the polling loop no longer finds its name.
    ''' </summary>
    Public Sub edit_rtf(ByRef EditerModele As Boolean, ByRef nommodele As String, ByRef nomfichier As String)
        Dim destination As String
        Dim Ik As Integer
        Dim sindex As Object
        Dim idfac As String
        Dim cheminkine As String
        Dim tche As New VB6.FixedLengthString(30000)
        ' Any runtime error jumps to the end, where a message is shown.
        On Error GoTo ERREUR

        Dim titrefen, lpapp As String

        ' Only a practitioner row with both parts of the billing identifier present yields a
        ' prefix for the template name.
        Dim dyn As DAO.Recordset = bdd.OpenRecordset("select * from praticien where idps = " & vbcartecps.identtableprat & " and noidentfac is not null and cleidentfac is not null")
        If Not dyn.EOF Then
            idfac = (dyn.Fields("noidentfac").Value & dyn.Fields("cleidentfac").Value)
        Else
            idfac = ""
        End If
        dyn.Close()
        ' An identifier shorter than 9 characters is dropped, so the plain template name is used.
        If Len(idfac) < 9 Then
            idfac = ""
        End If


        cheminkine = My.Application.Info.DirectoryPath & "\"
        cheminkine = cheminkine & idfac & nommodele

        ' A missing per-practitioner copy is created from the shared template in the application
        ' folder; without that template the sub stops.
        If Dir(cheminkine) = "" Then
            If Dir(My.Application.Info.DirectoryPath & "\" & nommodele) <> "" Then
                FileCopy(My.Application.Info.DirectoryPath & "\" & nommodele, cheminkine)
            Else
                MsgBox("Impossible de trouver le modèle de reçu")
                Exit Sub
            End If

        End If

        Dim chaine As String
        Dim taille As Object

        If EditerModele Then
            ' The ini option utittx = 1 opens the file with the program findexename returns;
            ' otherwise fisipad.exe from the application folder is used, or from c:\Transcam when
            ' it is absent there.
            If GetPrivateProfileint("options", "utittx", 0, tcecini) = 1 Then
                lpapp = findexename(cheminkine)
                If Dir(lpapp) <> "" Then taille = Shell("""" & lpapp & """ """ & cheminkine & """", AppWinStyle.MaximizedFocus)
            Else
                If Dir(My.Application.Info.DirectoryPath & "\fisipad.exe") = "" Then
                    taille = Shell("c:\Transcam\fisipad.exe """ & cheminkine & """", AppWinStyle.MaximizedFocus)
                Else
                    taille = Shell("""" & My.Application.Info.DirectoryPath & "\fisipad.exe"" """ & cheminkine & """", AppWinStyle.MaximizedFocus)
                End If
            End If
        Else
            replace_rtf(cheminkine, nomfichier, "")
            ' copie du rtf avant envoi
            If GetPrivateProfileint("options", "sauvegarderecu", 0, tcecini) = 1 Then
                ' The buffer holds 255 spaces but the API is limited to 250 characters, and its
                ' return value, the count written, trims the path.
                chaine = Space(255)
                taille = GetPrivateProfileString("options", "cheminsauvegarderecu", My.Application.Info.DirectoryPath & "\factures\", chaine, 250, tcecini)
                destination = Left(chaine, taille)
                If Right(destination, 1) <> "\" Then destination = destination & "\"
                If Dir(nomfichier) <> "" And Dir(destination, FileAttribute.Directory) <> "" Then
                    ' Archive name is "fse" plus the current FSE number padded to six digits, e.g.
                    ' 42 gives fse000042.rtf; copying happens only when both the file and the
                    ' destination folder exist.
                    FileCopy(nomfichier, destination & "fse" & VB6.Format(facfse.ident.nofse(indicefse), "000000") & ".rtf")
                End If
            End If

            If GetPrivateProfileint("options", "utittx", 0, tcecini) = 1 Then
                lpapp = findexename(nomfichier)
                If Dir(lpapp) <> "" Then taille = Shell("""" & lpapp & """ """ & nomfichier & """", AppWinStyle.MaximizedFocus)
            Else
                If Dir(My.Application.Info.DirectoryPath & "\fisipad.exe") = "" Then
                    taille = Shell("c:\Transcam\fisipad.exe """ & nomfichier & """", AppWinStyle.MaximizedFocus)
                Else
                    taille = Shell("""" & My.Application.Info.DirectoryPath & "\fisipad.exe"" """ & nomfichier & """", AppWinStyle.MaximizedFocus)
                End If
            End If
            ' Pumps messages so the launched program can start before polling begins.
            For Ik = 1 To 10
                System.Windows.Forms.Application.DoEvents()
            Next Ik


            ' Each pass pumps messages and reads text into tche, using the returned value as its
            ' length. The loop repeats while nomfichier appears in that text, so the sub returns
            ' once it is gone, or after one pass if it never appears.
            Do
                For Ik = 1 To 1000
                    System.Windows.Forms.Application.DoEvents()
                Next Ik
                sindex = fisuti32_ListeFenetres(tche.Value, 30000, 0, 0)
                titrefen = Trim(Left(tche.Value, sindex))


                sindex = InStr(titrefen, nomfichier, CompareMethod.Text)

            Loop While sindex <> 0
        End If
        Exit Sub
' Any runtime error in the sub lands here and reports Err.Description.
ERREUR:
        MsgBox("Erreur lors de l'édition du reçu : " & Err.Description)
    End Sub
End Module
