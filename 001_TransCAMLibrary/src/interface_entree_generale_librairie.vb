' Utility module for the library's callers. It passes start-up and shutdown on to Mmain, opens web
' pages and files through ShellExecute, and reads or writes settings in INI files and in the DAO
' "parametres" table. It also converts amounts, dates, NIR and names between display and storage
' formats, and writes a log file. Most helpers are stateless. Log, erreur, Wait, commonLectureCPS
' and the INI readers depend on module-level state held elsewhere, such as tcecini, situcps,
' situec, ligneAnalysee and Transmit.logfenoption.
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices

Public Module interface_entree_generale_librairie
    ''' <summary>
    ''' ANSI entry points: the caller passes a space-filled String as the buffer together with its
    ''' size. A zero return means the call failed.
    ''' </summary>
    Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    Declare Function GetEnvironmentVariable Lib "kernel32" Alias "GetEnvironmentVariableA" (ByVal lpName As String, ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    Declare Function SHGetSpecialFolderPath Lib "shell32.dll" Alias "SHGetSpecialFolderPathA" (ByVal hwndOwner As Int32, ByVal lpszPath As String, ByVal nFolder As Int32, ByVal fCreate As Int32) As Int32

    ''' <summary>
    ''' Stores the publisher and application names in structures_publiques_librairie before calling
    ''' Mmain.initialiser_librairie, and returns that call's Boolean result unchanged.
    ''' </summary>
    Public Function initialiser_librairie(ByVal interfaceParente As Formsoin_interface, ByVal nomEditeur As String, ByVal nomApplication As String) As Boolean
        Dim retour As Boolean
        structures_publiques_librairie.nomEditeur = nomEditeur
        structures_publiques_librairie.nomApplication = nomApplication
        retour = Mmain.initialiser_librairie(interfaceParente)
        initialiser_librairie = retour
    End Function
    Public Sub fermerLibrairie()
        LibererResourcesAvantFermeture()
    End Sub
    ''' <summary>
    ''' Keeps the parent form's rectangle in the shared parentRect so that other code can place its
    ''' windows against it.
    ''' </summary>
    Public Sub initialiser_surface_parent(ByVal parentFormRect As Rectangle)
        parentRect = parentFormRect
    End Sub
    Public Function GetLibelleSpecialite(ByVal codespecia As Integer) As String
        GetLibelleSpecialite = LibelleSpecialite(codespecia)
    End Function
    Public Sub SiteDALNERIA(ByRef frm As System.Windows.Forms.Form)
        ShellExecute(frm.Handle.ToInt32(), "Open", siteinternet, vbNullString, vbNullString, SW_SHOWNORMAL)
    End Sub
    ''' <summary>
    ''' The search text goes through Uri.EscapeDataString, so spaces, ampersands and accented
    ''' letters cannot break or end the query string of the map search page opened in the default
    ''' browser.
    ''' </summary>
    Public Sub Plangoogle(ByRef frm As System.Windows.Forms.Form, ByRef chaine As String)
        ShellExecute(frm.Handle.ToInt32(), "Open", "http://maps.google.fr/maps?f=q&hl=fr&geocode=&q=" & Uri.EscapeDataString(chaine), vbNullString, vbNullString, SW_SHOWNORMAL)
    End Sub
    ''' <summary>
    ''' Version strings returned to the caller. They are filled in by getInfosLibrairie, not at
    ''' declaration.
    ''' </summary>
    Public Structure infosLibrairie
        'pas de variables entièrement connues apres compilation
        Dim versionSTR As String
        Dim VerCDC As String
        Dim sujet_message As String
    End Structure
    ''' <summary>
    ''' Returns a fresh copy with fixed literal values each time. Change the literals here to
    ''' publish a new library version.
    ''' </summary>
    Public Function getInfosLibrairie() As infosLibrairie
        Dim infosDLL As New infosLibrairie
        With infosDLL
            .versionSTR = "1.40.12.2"
            .VerCDC = " - CdC 1.40.12"
            .sujet_message = "SV140700/"
        End With
        getInfosLibrairie = infosDLL
    End Function
    ''' <summary>
    ''' Passes a 255-space buffer to the API. If the API returns 0, the result is an empty string;
    ''' otherwise StringFromBuffer extracts the path.
    ''' </summary>
    Public Function GetWindowsDir() As String
        Dim WinDir As String
        Dim slength As Integer
        WinDir = ""
        Dim TString As String
        TString = Space(255)
        slength = GetWindowsDirectory(TString, 255)
        If slength <> 0 Then
            WinDir = StringFromBuffer(TString)
        End If
        GetWindowsDir = WinDir
    End Function

    Public Function GetWindowsSystemDir() As String
        Dim LR As Integer
        Dim WinSysDir As String
        WinSysDir = ""
        Dim TFile As String
        TFile = Space(255)
        LR = GetSystemDirectory(TFile, 255)
        If LR <> 0 Then
            WinSysDir = StringFromBuffer(TFile)
        End If
        GetWindowsSystemDir = WinSysDir
    End Function

    ''' <summary>
    ''' If GetTempPath fails, path stays empty and the trailing-separator step below turns it into a
    ''' lone backslash.
    ''' </summary>
    Public Function GetWindowsTempDir() As String
        ' Obtains the path to the Windows temporary directory.
        Dim path As String
        Dim length As Integer

        path = ""
        Dim TFile As String
        TFile = Space(1000)
        length = GetTempPath(1000, TFile)
        If length <> 0 Then
            path = StringFromBuffer(TFile)
        End If

        ' Add a trailing path character if missing.
        If Right(path, 1) <> "\" Then
            path = path & "\"
        End If
        Return path
    End Function
    ''' <summary>
    ''' Builds "&lt;application folder&gt;\Log\", creating the Log folder on the first call. A
    ''' backslash is added before "Log" and again at the end, so callers can append a file name
    ''' directly.
    ''' </summary>
    Public Function GetTCLogDir() As String
        ' Obtains the path to the application's log directory.
        Dim strpath As String


        strpath = My.Application.Info.DirectoryPath


        If Right(strpath, 1) <> "\" Then strpath = strpath & "\"

        strpath = strpath & "Log"
        If Dir(strpath, vbDirectory) = "" Then
            MkDir(strpath)
        End If

        If Right(strpath, 1) <> "\" Then
            strpath = strpath & "\"
        End If

        GetTCLogDir = strpath

    End Function

    ''' <summary>
    ''' Reads one value from the parametres table, with names matched in trimmed upper case. A
    ''' missing row returns ValeurDefaut. A DAO error returns an empty string, not the default.
    ''' </summary>
    Public Function LireParametre(ByRef db As DAO.Database, ByRef nom As String, Optional ByRef ValeurDefaut As String = "") As String

        On Error GoTo erreur_dao
        Dim rs As DAO.Recordset

        ' nom is ByRef, so the caller's variable is normalised too. EcrireParametre applies the
        ' same rule, which keeps names stored and looked up in the same form.
        nom = Trim(UCase(nom))


        ' Doubling single quotes keeps a name such as O'X inside the SQL literal.
        rs = db.OpenRecordset("select * from parametres where nom = '" & Replace(nom, "'", "''") & "'")
        If rs.EOF Then
            LireParametre = ValeurDefaut
            rs.Close()
            Exit Function
        End If

        LireParametre = rs.Fields("valeur").Value
        rs.Close()

        Exit Function

erreur_dao:
        LireParametre = ""

        Exit Function
    End Function
    ''' <summary>
    ''' Upsert: it adds a row when the name is absent and edits the existing row otherwise. Returns
    ''' True on success and False on any DAO error.
    ''' </summary>
    Public Function EcrireParametre(ByRef db As DAO.Database, ByRef nom As String, ByRef valeur As Object) As Boolean

        On Error GoTo erreur_dao
        Dim rs As DAO.Recordset

        nom = Trim(UCase(nom))

        rs = db.OpenRecordset("select * from parametres where nom = '" & Replace(nom, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("nom").Value = nom
            ' Only the first 255 characters of the value are kept, whether inserting or updating.
            rs.Fields("valeur").Value = Left(valeur, 255)
            rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
            rs.Close()
            EcrireParametre = True
            Exit Function
        Else
            rs.Edit()
            rs.Fields("valeur").Value = Left(valeur, 255)
            rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
            rs.Close()
            EcrireParametre = True
            Exit Function
        End If

erreur_dao:
        EcrireParametre = False
        Exit Function
    End Function
    ''' <summary>
    ''' Copies one INI key from ini_origine to ini_destination. "#NULL#" is the lookup default and
    ''' marks a key that is absent from the source.
    ''' </summary>
    Public Sub TransfererParametre(ByRef section As String, ByRef nomparam As String, ByRef ini_origine As String, ByRef ini_destination As String)

        Dim laTextValue As New VB6.FixedLengthString(1024)
        Dim Length As Integer
        Dim Chn As String

        Length = GetPrivateProfileString(section, nomparam, "#NULL#", laTextValue.Value, 1024, ini_origine)
        Chn = Left(laTextValue.Value, Length)
        ' When the source lacks the key, writing a null value removes that key from the
        ' destination, so the destination ends up matching the source.
        If Chn = "#NULL#" Then
            Length = WritePrivateProfileString(section, nomparam, vbNullString, ini_destination)
        Else
            Length = WritePrivateProfileString(section, nomparam, Chn, ini_destination)
        End If

    End Sub
    ''' <summary>
    ''' A dot becomes a comma only if the result passes IsNumeric, which judges by the current
    ''' culture. With a comma decimal separator, "12.50" becomes "12,50". A comma becomes a dot only
    ''' when the text fails IsNumeric as written but passes once converted.
    ''' </summary>
    Public Function MontantPoint2Virgule(ByVal mt As String) As String
        If InStr(1, mt, ".") <> 0 Then
            If IsNumeric(Replace(mt, ".", ",")) Then
                MontantPoint2Virgule = Replace(mt, ".", ",")
            Else
                MontantPoint2Virgule = mt
            End If
        Else
            If InStr(1, mt, ",") <> 0 Then
                If IsNumeric(Replace(mt, ",", ".")) And Not IsNumeric(mt) Then
                    MontantPoint2Virgule = Replace(mt, ",", ".")
                Else
                    MontantPoint2Virgule = mt
                End If
            Else
                MontantPoint2Virgule = mt
            End If
        End If

    End Function
    Public Function zerosivide(ByVal mt As String) As String
        '29/11/2006 modif transcam 2:(ou 3 selon les avis)
        '           initialisation à 0 du montant reglé par l'org. c.o
        'si datas montants vide alors inintialiser à zero.

        If mt = "" Then
            zerosivide = "0"
        Else
            zerosivide = mt
        End If

    End Function
    ''' <summary>
    ''' Replaces every comma, not just the first: "1,234,5" becomes "1.234.5".
    ''' </summary>
    Public Function MontantVirgule2Point(ByVal mt As String) As String
        Dim i As Short
        MontantVirgule2Point = ""
        For i = 1 To Len(mt)
            If Mid(mt, i, 1) = "," Then
                MontantVirgule2Point = MontantVirgule2Point & "."
            Else
                MontantVirgule2Point = MontantVirgule2Point & Mid(mt, i, 1)
            End If
        Next i

    End Function
    ''' <summary>
    ''' The amount is held in hundredths: "1250" gives 12.5. Val reads digits only up to the first
    ''' character that is not numeric.
    ''' </summary>
    Public Function MontantSSV2Double(ByVal mt As String) As Double
        MontantSSV2Double = Val(mt) / 100
    End Function
    ''' <summary>
    ''' Removes every double-quote character (Chr(34)) and keeps the rest in order.
    ''' </summary>
    Public Function enlevequotes(ByVal entree) As String
        Dim i As Integer
        enlevequotes = ""
        For i = 1 To Len(entree)
            If Mid(entree, i, 1) <> Chr(34) Then
                enlevequotes = enlevequotes & Mid(entree, i, 1)
            End If
        Next
    End Function
    ' Aide à la vérification que les caractères Null sont gérés 
    ' fonctions utilisées pour le traitement de la LOT
    Public Function NullDonneVide(ByVal p) As String
        ' p is late-bound and must expose a value member, such as a recordset field. A DBNull
        ' value gives an empty string.
        NullDonneVide = ""
        If Not IsDBNull(p.value) Then
            NullDonneVide = p.value
        End If
    End Function
    ''' <summary>
    ''' Unlike NullDonneVide, this also accepts Nothing, and returns 0 for Nothing or DBNull.
    ''' </summary>
    Public Function NullDonneZero(ByVal p)
        If p Is Nothing Then
            NullDonneZero = 0
        ElseIf IsDBNull(p.value) Then
            NullDonneZero = 0
        Else
            NullDonneZero = p.value
        End If
    End Function
    ''' <summary>
    ''' Replaces each single or double quote with a space. Length and positions are kept, so the
    ''' loop bound taken from Len(p) stays valid. The caller's string is changed too, because p is
    ''' ByRef.
    ''' </summary>
    Public Function PrepareForSQL(ByRef p As String) As String
        ' Remove unwanted characters before an SQL
        On Error GoTo ERROR_PrepareForSQL

        Dim i As Short
        Dim kar As String

        For i = 1 To Len(p)
            kar = Mid(p, i, 1)
            If kar = "'" Then
                p = Left(p, i - 1) & " " & Mid(p, i + 1)
            ElseIf kar = """" Then
                p = Left(p, i - 1) & " " & Mid(p, i + 1)
            End If
        Next

ERROR_PrepareForSQL:
        PrepareForSQL = p
    End Function

    ''' <summary>
    ''' Builds a bracketed condition step by step. "" plus "a=1" gives " (a=1". Adding "b=2" with
    ''' AND gives " (a=1 AND b=2". Passing DBNull as the clause to add then closes it as " (a=1 AND
    ''' b=2)".
    ''' </summary>
    Public Function AddWhereClause(ByRef pWhereClause As String, ByRef pOperator As Object, ByRef pWhereClauseToAdd As Object) As String
        ' Adds a where clause to an existing SQL
        Dim WhereClause As String
        Dim tmp As String

        ' DBNull means the clause is finished: add the closing bracket, or return "" when nothing
        ' was started.
        If IsDBNull(pWhereClauseToAdd) Then
            If Len(pWhereClause) = 0 Or IsDBNull(pWhereClause) Then
                tmp = ""
            Else
                tmp = pWhereClause & ")"
            End If
            Return tmp
        End If

        If Len(pWhereClause) = 0 Or IsDBNull(pWhereClause) Then
            WhereClause = " ("
        Else
            WhereClause = pWhereClause & " " & pOperator & " "
        End If
        WhereClause = WhereClause & pWhereClauseToAdd
        AddWhereClause = WhereClause
    End Function
    ''' <summary>
    ''' textedate is a late-bound control with Text and ForeColor. It returns a reformatted date
    ''' string, and colours the control black for a valid date after 1/1/2001 and up to 31/12/3999,
    ''' red otherwise.
    ''' </summary>
    Public Function trtdatechange(ByVal textedate) As String
        trtdatechange = textedate.text

        ' Eight digits with no slash are read as JJMMAAAA and returned as JJ/MM/AAAA when that
        ' forms a valid date.
        If Len(textedate.text) = 8 And IsNumeric(textedate.text) AndAlso InStr(1, textedate.text, "/") = 0 Then
            If IsDate(Mid(textedate.text, 1, 2) & "/" & Mid(textedate.text, 3, 2) & "/" & Mid(textedate.text, 5, 4)) Then
                trtdatechange = Mid(textedate.text, 1, 2) & "/" & Mid(textedate.text, 3, 2) & "/" & Mid(textedate.text, 5, 4)
            End If
        End If

        ' Six digits are read as JJMMAA and expanded through CDate to a four-digit year. This is
        ' skipped when the first pair is 19 or the last pair is 20.
        If Len(textedate.text) = 6 And IsNumeric(textedate.text) AndAlso InStr(1, textedate.text, "/") = 0 Then
            If Val(Mid(textedate.text, 1, 2)) <> 19 And Val(Mid(textedate.text, 5, 2)) <> 20 Then
                If IsDate(Mid(textedate.text, 1, 2) & "/" & Mid(textedate.text, 3, 2) & "/" & Mid(textedate.text, 5, 2)) Then
                    trtdatechange = Format(CDate(Mid(textedate.text, 1, 2) & "/" & Mid(textedate.text, 3, 2) & "/" & Mid(textedate.text, 5, 2)), "dd/MM/yyyy")
                End If
            End If
        End If

        ' The colour is judged on the control's current Text. The string returned above is not
        ' written back into the control.
        If IsDate(textedate.Text) Then
            If CDate(textedate.Text) > #1/1/2001# And CDate(textedate.Text) <= #12/31/3999# Then
                textedate.ForeColor = System.Drawing.Color.Black
            Else
                textedate.ForeColor = System.Drawing.Color.Red
            End If
        Else
            textedate.ForeColor = System.Drawing.Color.Red
        End If
    End Function
    ''' <summary>
    ''' Accepts AAAAMMJJ or AAAAMMJJhhmm, all digits, and returns JJ/MM/AAAA. The time part is
    ''' ignored, and any other input gives "".
    ''' </summary>
    Public Function affichedatesv(ByRef entree As String) As String
        Dim x As String
        x = ""

        If Len(entree) = 8 Or Len(entree) = 12 Then
            If IsNumeric(entree) Then
                x = Mid(entree, 7, 2) & "/" & Mid(entree, 5, 2) & "/" & Left(entree, 4)
            End If
        End If
        affichedatesv = x
    End Function
    ''' <summary>
    ''' Rearranges AAAAMMJJhhmm into "JJ/MM/AAAA hh:mm" by position only, with no check of length or
    ''' digits.
    ''' </summary>
    Public Function DateSSVToDateDB(ByRef pDateSSV As String) As String
        Dim gvatemp As String = Mid(pDateSSV, 7, 2) & "/" & Mid(pDateSSV, 5, 2) & "/" & Mid(pDateSSV, 1, 4) & " " & Mid(pDateSSV, 9, 2) & ":" & Mid(pDateSSV, 11, 2)
        DateSSVToDateDB = gvatemp
    End Function
    ''' <summary>
    ''' Removes spaces, upper-cases the text and regroups it in blocks of 1, 2, 2, 2, 3 and 3
    ''' characters. "ABCDEFGHIJKLM" becomes "A BC DE FG HIJ KLM". Characters after the thirteenth
    ''' are dropped.
    ''' </summary>
    Public Function trtNIRChange(ByVal nir As String) As String
        Dim newnir As String

        newnir = ""

        nir = nir.Replace(" ", "")
        nir = nir.ToUpper

        newnir = newnir & Left(nir, 1)

        If nir.Length > 1 Then
            newnir = newnir & " "
            newnir = newnir & Mid(nir, 2, 2)
        End If
        If nir.Length > 3 Then
            newnir = newnir & " "
            newnir = newnir & Mid(nir, 4, 2)
        End If
        If nir.Length > 5 Then
            newnir = newnir & " "
            newnir = newnir & Mid(nir, 6, 2)
        End If
        If nir.Length > 7 Then
            newnir = newnir & " "
            newnir = newnir & Mid(nir, 8, 3)
        End If
        If nir.Length > 10 Then
            newnir = newnir & " "
            newnir = newnir & Mid(nir, 11, 3)
        End If
        trtNIRChange = newnir
    End Function
    ''' <summary>
    ''' Registers each of the three listed codes twice through majmutuelle, once with type "M" and
    ''' once with type "D", in the mutuelles4 table of bdd.
    ''' </summary>
    Public Sub charger_donnees_complementaires()
        majmutuelle(bdd, "mutuelles4", "11111119", "M", "    ", 91, "")
        majmutuelle(bdd, "mutuelles4", "22222228", "M", "    ", 92, "")
        majmutuelle(bdd, "mutuelles4", "33333337", "M", "    ", 93, "")

        majmutuelle(bdd, "mutuelles4", "11111119", "D", "    ", 91, "")
        majmutuelle(bdd, "mutuelles4", "22222228", "D", "    ", 92, "")
        majmutuelle(bdd, "mutuelles4", "33333337", "D", "    ", 93, "")

    End Sub
    ''' <summary>
    ''' The program path comes from the [simulateur] program key of tcecini, with a built-in
    ''' default. Shell starts it minimised with focus and does not wait for it to end.
    ''' </summary>
    Public Sub demarrersimulateur()
        Dim csim As String

        Dim TString As New VB6.FixedLengthString(200)
        Dim Length As Integer
        csim = ""
        Length = GetPrivateProfileString("simulateur", "program", "s:\projet\projet.v1\simul\TC_Simul.exe", TString.Value, 200, tcecini)
        If Length > 0 Then
            csim = Left(TString.Value, Length)
        End If
        Shell(csim, AppWinStyle.MinimizedFocus, False)

    End Sub

    ''' <summary>
    ''' SMTPUtil.retrieveConnectionIniInfos fills both ByRef strings. The result is True only when
    ''' the setting reads exactly 1, and the default is 0.
    ''' </summary>
    Public Function useOct() As Boolean
        Dim iniPath As String = ""
        Dim iniFile As String = ""
        SMTPUtil.retrieveConnectionIniInfos(iniPath, iniFile)
        If GetPrivateProfileint(iniPath, "useOct", 0, iniFile) = 1 Then
            useOct = True
        Else
            useOct = False
        End If

    End Function

    ''' <summary>
    ''' The five trt* steps run first and are not guarded, so their exceptions reach the caller.
    ''' After them, each loading step is isolated so that one failure does not stop the rest.
    ''' </summary>
    Public Sub commonLectureCPS()

        trtccammultiples()
        trtpremierchoixACS()
        trtPremierChoixTiersPayantAMO()
        trtActivationAutoTiersPayantAMO()
        trtPremierChoixRegion()
        Try
            Try
                ' A failure here is ignored silently and does not prevent the steps below.
                chargerListeCodesAnnexe10RSP()
            Catch ex As Exception
            End Try

            Try
                ' Field 13 of the current situcps record decides what else loads: "27" loads the
                ' LPP list, and "19", "53" or "54" load the ceiling table. Errors are logged with
                ' ligneAnalysee, and the CCAM load still runs.
                If situcps(situec).Fields(13) = "27" Then
                    chargerListeLpp()
                End If
                If situcps(situec).Fields(13) = "19" Or situcps(situec).Fields(13) = "53" Or situcps(situec).Fields(13) = "54" Then
                    chargerTableDesPlafonds()
                End If
            Catch ex As Exception
                Log(ex.Message & " ligneAnalysee =" & ligneAnalysee)
            End Try

            chargerListeCCAM()

        Catch ex2 As Exception
            Log(ex2.Message & " ligneAnalysee =" & ligneAnalysee)
        End Try
    End Sub

    ''' <summary>
    ''' Splits a path into folder (with its trailing backslash), base name and extension without the
    ''' dot. "C:\d\f.txt" gives "C:\d\", "f" and "txt". A dot before the last backslash is not an
    ''' extension: "C:\a.b\f" gives extension "" and name "f".
    ''' </summary>
    Public Sub DecomposerChemin(ByRef filepath As String, ByRef path As String, ByRef FileName As String, ByRef ext As String)

        ' renvoie les 3 parties de filepath
        Dim i As Short
        Dim j As Short

        On Error GoTo erreur

        ' recherche du path
        i = InStrRev(filepath, "\")
        If i = 0 Then
            path = ""
        Else
            path = Left(filepath, i)
        End If

        ' recherche de l'extension
        j = InStrRev(filepath, ".")
        If j = 0 Then
            ext = ""
        Else
            ' Setting j to 0 makes the name steps below treat the path as having no extension.
            If j < i Then
                j = 0
                ext = ""
            Else
                ext = Right(filepath, Len(filepath) - j)
            End If
        End If

        ' recherche du filename
        If i = 0 And j = 0 Then
            FileName = filepath

            Exit Sub
        End If
        If i = 0 Then
            FileName = Left(filepath, j - 1)
            Exit Sub
        End If
        If j = 0 Then
            FileName = Mid(filepath, i + 1)
            Exit Sub
        End If
        ' The name lies strictly between the last backslash and the last dot.
        FileName = Mid(filepath, i + 1, j - i - 1)
        Exit Sub

erreur:
        path = ""
        FileName = ""
        ext = ""
    End Sub

    ''' <summary>
    ''' With no vexe, vdoc is opened with the default verb of its file type. Otherwise vexe is
    ''' launched with vdoc as its arguments. Both cases use c:\ as the working folder.
    ''' </summary>
    Public Sub executefichier(ByRef vexe As String, ByRef vdoc As String, ByRef vhwnd As Integer)

        Dim mbrc As Object
        If vexe = "" Then
            mbrc = ShellExecute(vhwnd, vbNullString, vdoc, vbNullString, "c:\", SW_SHOWNORMAL)
        Else
            mbrc = ShellExecute(vhwnd, "Open", vexe & Chr(0), vdoc & Chr(0), "c:\" & Chr(0), SW_SHOWNORMAL)
        End If
        ' ShellExecute returns a value above 31 on success. The listed error codes show a message.
        ' Codes not listed show nothing, and the later assignments to mbrc have no effect outside
        ' this routine.
        If mbrc <= 31 Then
            Select Case mbrc
                Case 0
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Mémoire saturée.", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 2
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Fichier exécutable non trouvé.", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 3
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Chemin invalide", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 5
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 6
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 8
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Le fichier exécutable est inconnu.", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 10
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Mauvaise version de windows ", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 11
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Le fichier exécutable est invalide.", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 12
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 13
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 14
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Le fichier exécutable est inconnu.", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 15
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Mauvaise version de windows (Real-mode).", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 16
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Le fichier exécutable est déjà ouvert.", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 19
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Le fichier exécutable est compressé.", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 20
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "DLL invalide.", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 21
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Cette application fonctionne sous MS.Windows 32 bit.", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
                Case 31
                    MsgBox("Erreur lors du shell de " & vexe & " " & vdoc & " !" & Chr(13) & Chr(10) & "Ces deux fichiers ne sont pas associés.", MsgBoxStyle.Critical, "Attention  Erreur n° " & mbrc)
                    mbrc = True
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Waits nsec seconds while still processing window messages. A value of 0 returns at once, and
    ''' a negative value exits after one pass.
    ''' </summary>
    Public Sub Wait(ByRef nsec As Integer)
        Dim svCursor As Cursor

        svCursor = Windows.Forms.Cursor.Current

        If nsec <> 0 Then
            Try
                Dim dtFin As Date
                dtFin = DateAdd(DateInterval.Second, nsec, Now)
                ' The cursor saved on entry is restored on every pass, so message processing
                ' cannot leave a different cursor showing during the wait.
                Do
                    Application.DoEvents()
                    Cursor.Current = svCursor
                Loop Until Now >= dtFin
            Catch expTP As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Appends a timestamped line to TransCAM.log in the application folder. The same line is
    ''' echoed to the transmission window when the logfenetre option in tcecini is 1 and
    ''' Transmit.logfenoption is set. Any error, including a failure to open the file, is ignored.
    ''' </summary>
    Public Sub Log(ByRef msg As String)
        On Error GoTo erreur_log
        Dim nomfichiertxt As String
        Dim strPath As String


        strPath = My.Application.Info.DirectoryPath
        If Right(strPath, 1) <> "\" Then strPath = strPath & "\"
        nomfichiertxt = strPath & "TransCAM.log"

        ' File number 1 is fixed, so the file is opened, written and closed in one step.
        FileOpen(1, nomfichiertxt, OpenMode.Append)
        PrintLine(1, Today & " " & TimeOfDay & " : " & msg)
        FileClose(1)

        If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 1 And Transmit.logfenoption Then
            interface_librairie.montrerLogTransmission(Today & " " & TimeOfDay & " : " & msg, Transmit.logfenoption)
        End If

erreur_log:

    End Sub
    ''' <summary>
    ''' Message format: p, or "ERREUR" when p is empty, then " : ", the error number and its
    ''' description in brackets. It is both logged and shown in a critical message box.
    ''' </summary>
    Public Sub erreur(ByRef p As String)

        ' The error is read before Log, which clears it.
        Dim message As String = If(Len(p) > 0, p, "ERREUR") & " : " & Err.Number & " (" & ErrorToString() & ")"
        Log(message)
        MsgBox(message, MsgBoxStyle.Critical, "TransCAM")

    End Sub
    ''' <summary>
    ''' Maps each character through the convc table, indexed by the character's Asc code, and
    ''' rebuilds the string from the results.
    ''' </summary>
    Public Function ucasejc(ByRef entree) As String

        Dim outime As String = ""
        Dim k As Integer
        For k = 1 To Len(entree)
            outime = outime & Chr(convc(Asc(Mid(entree, k, 1))))
        Next k
        ucasejc = outime

    End Function
    ''' <summary>
    ''' Doubles every apostrophe. "O'X" becomes "O''X", and a trailing apostrophe gets a second one
    ''' added before the function returns.
    ''' </summary>
    Public Function normalizenomprenom(ByVal entree As String) As String

        Dim i As Short
        Dim temp As String

        temp = entree
        i = 1

        Do While InStr(i, temp, "'") <> 0
            i = InStr(i, temp, "'")
            If i = Len(temp) Then
                normalizenomprenom = temp & "'"
                Exit Function
            Else
                Dim Left As String
                Dim Right As String
                Left = Microsoft.VisualBasic.Left(temp, i)
                Right = Microsoft.VisualBasic.Right(temp, Len(temp) - i)
                temp = Left & "'" & Right
            End If
            ' Skipping two places moves past the pair just made, so the same apostrophe is not
            ' doubled again.
            i = i + 2
        Loop
        normalizenomprenom = temp

    End Function

    ''' <summary>
    ''' Returns True for an impossible AAAAMMJJ date: month above 12, or a day above that month's
    ''' maximum. Any other length returns False. Month or day "00" is not flagged, and non-numeric
    ''' parts make CDbl raise an error.
    ''' </summary>
    Public Function isdatelunaire(ByVal dateaaaammjj As String) As Boolean
        isdatelunaire = False
        If Len(dateaaaammjj) = 8 Then
            If CDbl(Mid(dateaaaammjj, 5, 2)) > 12 Then
                isdatelunaire = True
            Else
                Select Case Mid(dateaaaammjj, 5, 2)
                    Case "01", "03", "05", "07", "08", "10", "12"
                        If CDbl(Mid(dateaaaammjj, 7, 2)) > 31 Then
                            isdatelunaire = True
                        End If
                        Exit Function
                    ' February allows 29 days in every year, because no leap-year check is made.
                    Case "02"
                        If CDbl(Mid(dateaaaammjj, 7, 2)) > 29 Then
                            isdatelunaire = True
                        End If
                        Exit Function
                    Case Else
                        If CDbl(Mid(dateaaaammjj, 7, 2)) > 30 Then
                            isdatelunaire = True
                        End If
                        Exit Function
                End Select
            End If
        End If
    End Function

End Module
