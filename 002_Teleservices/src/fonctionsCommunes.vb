' Collects the module-level helpers the application shares: null and empty conversions for DAO
' fields and strings, SQL fragment building, text normalization, form placement, and launching
' external programs while waiting for them. It also checks keys on social security numbers (NIR).
' The INSC path chains several of them: calculer_insc validates the NIR key with controlecleassure
' and normalizes the first name through normalizepourinsc and normalizeSansAccent. It then hashes
' the joined seed with Modsha256.SHA256 and turns the hash into a 20-digit number and a two-digit
' key. ouvrirCheminDansListe parses a list box line, splits it with DecomposerChemin and opens it
' through execution_synchrone. Shared state sits in public fields: convc stays all zero until
' chgconvc runs, and FrequenceClock must be set before CalculTempsEnMs is used.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Web.Services

Imports System.Drawing.Printing
Imports Microsoft.SqlServer.Server

Imports Teleservices.DonneesMaitreServices


Public Module fonctionsCommunes

    ''' <summary>
    ''' Counter ticks per second, used as the divisor in CalculTempsEnMs; nothing in this module
    ''' assigns it, so it must be filled before timings are computed.
    ''' </summary>
    Public FrequenceClock As Decimal

    Public Declare Function QueryPerformanceCounter Lib "kernel32" (ByRef lpPerformanceCount As Long) As Integer

    Public Declare Function QueryPerformanceFrequency Lib "kernel32" (ByRef lpFrequency As Long) As Integer

    Public Const id_arret As Short = 1

    Public Const id_arreTMessage As Short = 2

    Public Const id_arret_continue As Short = 3

    Private Const GW_HWNDPREV As Short = 3
    Private Const GW_CHILD As Short = 5

    ' taille d'affichage
    Public FlgDev As Boolean


    Declare Function GetWindowRect Lib "user32" (ByVal hWnd As IntPtr, ByRef rect As Drawing.Rectangle) As Boolean
    Declare Function GetWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal uCmd As Integer) As IntPtr
    Declare Function IsWindowVisible Lib "user32" (ByVal hWnd As IntPtr) As Boolean
    Declare Function IntersectRect Lib "user32" (ByRef lprcDst As Drawing.Rectangle, ByRef lprcSrc1 As Drawing.Rectangle, ByRef lprcSrc2 As Drawing.Rectangle) As Boolean

    ''' <summary>
    ''' ANSI entry points used by GetCaption, which sizes its buffer from GetWindowTextLength and
    ''' then reads the caption through GetWindowText.
    ''' </summary>
    Declare Function GetWindowText Lib "user32.dll" Alias "GetWindowTextA" (ByVal hWnd As IntPtr, ByVal lpString As String, ByVal cch As Integer) As Integer
    Declare Function GetWindowTextLength Lib "user32.dll" Alias "GetWindowTextLengthA" (ByVal hWnd As IntPtr) As Integer
    Declare Function GetForegroundWindow Lib "user32" () As IntPtr

    Public Fso As New Scripting.FileSystemObject

    ''' <summary>
    ''' Character-code lookup indexed 0 to 255; every entry stays 0 until chgconvc fills it, so
    ''' chgconvc must run before any code reads it.
    ''' </summary>
    Public convc(255) As Short


    ''' <summary>
    ''' Converts a counter tick count into whole milliseconds: ticks divided by FrequenceClock,
    ''' times 1000, then rounded by the implicit Decimal-to-Integer conversion, so 5000 ticks at
    ''' 1,000,000 ticks per second give 5.
    ''' </summary>
    Public Function CalculTempsEnMs(ByRef TempsPerformanceCount As Decimal) As Integer
        ' on suppose que c'est une petite période
        ' ne pas utiliser pour des simple en seconde, min, heure...
        ' idem pour le format de retour
        On Error Resume Next
        ' A zero FrequenceClock makes the division throw; On Error Resume Next then skips the
        ' assignment, and the function returns 0.
        CalculTempsEnMs = (TempsPerformanceCount / FrequenceClock) * 1000
    End Function

    ''' <summary>
    ''' Prepares a progress bar for a run from NumMin to NumMax, shows it at its minimum and
    ''' repaints both the bar and its form at once.
    ''' </summary>
    Public Sub InitProgressBar(ByVal NumMax As Integer, ByRef ProgressBar As ProgressBar, Optional ByVal NumMin As Integer = 0)
        With ProgressBar
            On Error Resume Next
            ' The range is first reset to 0..1, so the new Maximum and Minimum are applied from a
            ' known small range whatever the previous settings were. On Error Resume Next lets the
            ' remaining properties still be set when one assignment is rejected, for example a
            ' negative value.
            .Minimum = 0
            .Maximum = 1
            .Maximum = NumMax
            .Minimum = NumMin
            .Visible = True
            .Value = .Minimum

            .Refresh()
            .FindForm().Refresh()

        End With
    End Sub

    ''' <summary>
    ''' Writes a diagnostic line to the application log naming the active form, its active control
    ''' and TexteJournal, with "???" in place of an empty text; nothing is logged when no form is
    ''' active.
    ''' </summary>
    Public Sub StopDev(Optional ByRef TexteJournal As String = "")
        Dim sChaine As String = "stopdev - "
        Try
            Dim nomForm As String
            Dim nomControl As String
            Dim texteJournalperso As String

            nomForm = "???"

            If Not Form.ActiveForm Is Nothing Then
                nomForm = Form.ActiveForm.Name
                nomControl = ""
                If Not Form.ActiveForm.ActiveControl Is Nothing Then
                    nomControl = Form.ActiveForm.ActiveControl.Name
                End If
                sChaine = sChaine & "Form active: " & nomForm & " - "
                texteJournalperso = "???"

                ' nomForm is reused here to carry the control name into the message.
                nomForm = nomControl

                sChaine = sChaine & "Control actif: " & nomForm & " - "

                If TexteJournal = "" Then
                    texteJournalperso = "???"
                Else
                    texteJournalperso = TexteJournal
                End If

                sChaine = sChaine & "Libelle: " & texteJournalperso
                sChaine = sChaine & vbCrLf
                If teleservices_librairie IsNot Nothing Then
                    teleservices_librairie.ajouteLogApplication(sChaine)
                End If
            End If


            If FlgDev Then
            End If

        Catch ex As Exception
            ' On any failure while building the message, the part of sChaine built so far is still
            ' logged, and a failure of the log call itself is swallowed.
            Try
                If teleservices_librairie IsNot Nothing Then
                    teleservices_librairie.ajouteLogApplication(sChaine)
                End If
            Catch ex2 As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Grows a parenthesized WHERE fragment across repeated calls. The first non-null condition
    ''' opens it with " (", later ones are joined with pOperator, and passing DBNull as
    ''' pWhereClauseToAdd closes it with ")". For example "" plus "a=1" gives " (a=1", adding "b=2"
    ''' with AND gives " (a=1 AND b=2", and a DBNull call gives " (a=1 AND b=2)". The caller must
    ''' make that closing call; a DBNull on an empty clause returns "".
    ''' </summary>
    Public Function AddWhereClause(ByRef pWhereClause As String, ByRef pOperator As Object, ByRef pWhereClauseToAdd As Object) As String

        Dim ligne As String
        Dim lchaine As String

        If IsDBNull(pWhereClauseToAdd) Then
            If Len(pWhereClause) = 0 Or IsDBNull(pWhereClause) Then
                lchaine = ""
            Else
                lchaine = pWhereClause & ")"
            End If
        Else
            If Len(pWhereClause) = 0 Or IsDBNull(pWhereClause) Then
                lchaine = " ("
            Else
                lchaine = pWhereClause & " " & pOperator & " "
            End If
            lchaine = lchaine & pWhereClauseToAdd
        End If
        ligne = lchaine

        AddWhereClause = ligne

    End Function

    ''' <summary>
    ''' Turns a value into a string. Numeric, boolean and byte values go through implicit
    ''' conversion, dates through CStr, and Nothing and every other type give "". Strings are shaped
    ''' by idModif read as stacked flags: 40 or more cuts at the first null character, 20 or more
    ''' keeps trailing spaces (otherwise they are trimmed), and 10 or more turns underscores into
    ''' spaces. The remainder 0 to 4 then picks unchanged, upper case, lower case, initial capital
    ''' or accent removal; any other remainder returns "".
    ''' </summary>
    Public Function Reduc(ByVal t As Object, Optional ByRef idModif As Short = 0) As String

        Dim temp As String
        Dim i As Short
        Dim posNul As Short

        If t Is Nothing Then
            Reduc = ""
            Exit Function
        End If

        Select Case VB.VarType(t)
            Case vbInteger, vbLong, vbSingle, vbDouble, vbBoolean, vbDecimal, vbByte
                Reduc = t
                Exit Function
            Case vbDate
                Reduc = CStr(t)
                Exit Function
            Case vbString

                temp = CStr(t)
                ' idModif is ByRef, so the caller's variable ends up holding only the remainder.
                ' Trace 31: it is under 40; it is at least 20, so trailing spaces stay and it
                ' becomes 11; it is at least 10, so underscores become spaces and it becomes 1.
                ' The text is returned upper case.
                If idModif >= 40 Then
                    posNul = InStr(temp, vbNullChar)
                    If posNul > 0 Then
                        temp = VB.Left(temp, posNul - 1)
                    End If
                    ' retre -=40
                    idModif = idModif - 40

                End If

                If idModif >= 20 Then
                    ' retre -=20
                    idModif = idModif - 20
                Else
                    'supprimer les espaces en fin de chaine
                    temp = VB.RTrim(temp)
                End If

                If idModif >= 10 Then
                    ' retrer - =10
                    idModif = idModif - 10
                    'remmplacer les _ par des blancs
                    For i = 1 To Len(temp)
                        ' Each replacement keeps the length unchanged, so the loop bound fixed
                        ' when the loop starts stays valid.
                        If Mid(temp, i, 1) = "_" Then
                            temp = Mid(temp, 1, i - 1) & " " & Mid(temp, i + 1)
                        End If
                    Next
                End If

                Select Case idModif
                    Case 0
                        Reduc = temp
                        Exit Function
                    Case 1
                        Reduc = UCase(temp)
                        Exit Function
                    Case 2
                        Reduc = LCase(temp)
                        Exit Function
                    Case 3
                        ' Only the first character is raised and the rest is lowered, so "jEAN"
                        ' becomes "Jean".
                        Reduc = UCase(Mid(temp, 1, 1)) + LCase(Mid(temp, 2))
                        Exit Function
                    Case 4
                        Reduc = StringUtil.EffaceAccent(temp)
                        Exit Function
                    Case Else
                        Reduc = ""
                        Exit Function
                End Select
            Case Else
                Reduc = ""
                Exit Function
        End Select

    End Function


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' RECUP DES VALEUR DES CHAMPS SOUS TOUTES LEUR FORMES
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function remplaceChaineSiNull(ByVal champbdd As DAO.Field, ByVal ValeurSiNull As String) As String
        ' Only a null value is replaced by ValeurSiNull.
        If IsDBNull(champbdd.Value) Then
            remplaceChaineSiNull = ValeurSiNull
        Else
            remplaceChaineSiNull = CStr(champbdd.Value)
        End If
    End Function
    ''' <summary>
    ''' Unlike remplaceChaineSiNull, a non-numeric value also falls back to ValeurSiNull; CInt
    ''' rounds fractional values, and a numeric value outside Integer range throws.
    ''' </summary>
    Public Function remplaceEntierSiNull(ByVal champbdd As DAO.Field, ByVal ValeurSiNull As Integer) As Integer
        If IsDBNull(champbdd.Value) Or Not IsNumeric(champbdd.Value) Then
            remplaceEntierSiNull = ValeurSiNull
        Else
            remplaceEntierSiNull = CInt(champbdd.Value)
        End If
    End Function
    ''' <summary>
    ''' Null or non-numeric field values read as 0; anything else goes through CSng.
    ''' </summary>
    Public Function zerosinullSng(ByVal champbdd As DAO.Field) As Single
        If IsDBNull(champbdd.Value) Or Not IsNumeric(champbdd.Value) Then
            zerosinullSng = 0
        Else
            zerosinullSng = CSng(champbdd.Value)
        End If
    End Function

    Public Function zerosinull(ByVal champbdd As DAO.Field) As Integer
        If IsDBNull(champbdd.Value) Or Not IsNumeric(champbdd.Value) Then
            zerosinull = 0
        Else
            zerosinull = CInt(champbdd.Value)
        End If
    End Function
    ''' <summary>
    ''' falsesinull and truesinull differ only in their fallback for null or non-numeric values; a
    ''' numeric value becomes False only when it is zero.
    ''' </summary>
    Public Function falsesinull(ByVal champbdd As DAO.Field) As Boolean
        If IsDBNull(champbdd.Value) Or Not IsNumeric(champbdd.Value) Then
            falsesinull = False
        Else
            falsesinull = CBool(champbdd.Value)
        End If
    End Function
    Public Function truesinull(ByVal champbdd As DAO.Field) As Boolean
        If IsDBNull(champbdd.Value) Or Not IsNumeric(champbdd.Value) Then
            truesinull = True
        Else
            truesinull = CBool(champbdd.Value)
        End If
    End Function

    ''' <summary>
    ''' An empty string gives 0, and so does Nothing, which VB compares equal to "". Any other text
    ''' goes to Convert.ToInt32, which throws when the text is not a valid integer.
    ''' </summary>
    Public Function zerosivideInt(mt As String) As Integer
        If mt = "" Then
            zerosivideInt = 0
        Else
            zerosivideInt = Convert.ToInt32(mt)
        End If

    End Function

    ''' <summary>
    ''' Uses the same empty-or-Nothing test as zerosivideInt but keeps the text, returning "0" in
    ''' place of an empty value.
    ''' </summary>
    Public Function zerosivide(mt As String) As String
        If mt = "" Then
            zerosivide = "0"
        Else
            zerosivide = mt
        End If

    End Function
    ''' <summary>
    ''' Reads the field as text through videsinull and converts it only when IsDate accepts it; a
    ''' null or unparsable field gives Nothing, which is the default Date value.
    ''' </summary>
    Public Function videsinulldate(entree As DAO.Field) As Date
        Dim s_ As String = videsinull(entree)
        If (IsDate(s_)) Then
            videsinulldate = CDate(s_)
        Else
            videsinulldate = Nothing
        End If

    End Function

    Public Function videsinull(ByVal entree As DAO.Field) As String
        If IsDBNull(entree.Value) Then
            videsinull = ""
        Else
            videsinull = CStr(entree.Value)
        End If
    End Function

    ''' <summary>
    ''' Nothing or non-numeric text gives 0; numeric text is converted implicitly to Integer, which
    ''' rounds fractions and throws when the number is outside Integer range.
    ''' </summary>
    Public Function zerosinothing(entree As String) As Integer
        If IsNothing(entree) Then
            zerosinothing = 0
        Else
            If IsNumeric(entree) Then
                zerosinothing = entree
            Else
                zerosinothing = 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps Nothing to "" and returns any other string unchanged.
    ''' </summary>
    Public Function videsinothing(entree As String) As String
        If IsDBNull(entree) Then videsinothing = ""
        If IsNothing(entree) Then
            videsinothing = ""
        Else
            videsinothing = entree
        End If
    End Function


    ''' <summary>
    ''' Values within 0.01 of zero, either sign, give an empty string, so 0.004 and -0.009 show
    ''' blank while 0.01 is formatted with formats.
    ''' </summary>
    Public Function formatvidesizero(ByVal entree As Double, ByVal formats As String) As String
        If System.Math.Abs(entree) < 0.01 Then
            formatvidesizero = ""
        Else
            formatvidesizero = entree.ToString(formats)
        End If
    End Function

    ''' <summary>
    ''' An empty string comes back as vbNullString, which is Nothing; non-empty text is returned as
    ''' is.
    ''' </summary>
    Public Function NullSiVide(ByVal entree As String) As String
        If IsDBNull(entree) = True Or Len(entree) = 0 Then
            NullSiVide = vbNullString
        Else
            NullSiVide = entree
        End If

    End Function

    ''' <summary>
    ''' Turns a search text into an accent-tolerant SQL LIKE pattern built from bracket character
    ''' sets, then doubles apostrophes so the text can sit inside a quoted SQL literal. For "cote"
    ''' the result is "[cç][oôö]t[eéèêë]".
    ''' </summary>
    Public Function PrepaSQLaccents(ByVal l_str As String) As String
        Dim texte As String
        Dim newtext As String
        '----------------------------
        ' vérifie si le string contient des ' (apostrophe) et les double             |
        ' avant d'être envoyé à SQL                                                   |
        '------------------------------------------------------------------------------
        ' qui peut avoir 'e é è ê ë c ç o ô ö et tiret! ou juste oubli                   |
        '------------------------------------------------------------------------------

        texte = l_str.Replace("e", "[eéèêë]").Replace("c", "[cç]").Replace("o", "[oôö]").Replace("-", "[ -]")
        ' Each inserted set contains only its own key character, so later replacements never
        ' rewrite an earlier set. String.Replace is case-sensitive, so only lowercase e, c and o
        ' are widened.
        newtext = Replace(texte, Chr(39), "''")

        PrepaSQLaccents = newtext

    End Function

    ''' <summary>
    ''' Fills convc so that each code 0 to 255 maps to an uppercase letter or digit code, or to 32.
    ''' Codes 48 to 57 and 65 to 90 map to themselves, and 97 to 122 drop by 32 (97 becomes 65).
    ''' Codes from 192 up are folded onto plain letter codes, except 215, 222, 247 and 254, which go
    ''' to 32.
    ''' </summary>
    Public Sub chgconvc()
        Dim i As Short

        'copy des caracteres de control avec un blanc
        For i = 0 To 47
            convc(i) = 32
        Next i
        For i = 48 To 57
            convc(i) = i
        Next i
        For i = 58 To 64
            convc(i) = 32
        Next i
        For i = 65 To 90
            convc(i) = i
        Next i
        For i = 91 To 96
            convc(i) = 32
        Next i
        For i = 97 To 122
            convc(i) = i - 32
        Next i
        For i = 123 To 191
            convc(i) = 32
        Next i
        For i = 192 To 197
            convc(i) = 65
        Next i
        convc(198) = 65
        convc(199) = 67
        For i = 200 To 203
            convc(i) = 69
        Next i
        For i = 204 To 207
            convc(i) = 73
        Next i
        convc(208) = 68
        convc(209) = 78
        For i = 210 To 214
            convc(i) = 79
        Next i
        convc(215) = 32
        convc(216) = 79
        For i = 217 To 220
            convc(i) = 85
        Next i
        convc(221) = 89
        convc(222) = 32
        convc(223) = 66

        ' chars accentues minuscules
        For i = 224 To 230
            convc(i) = 65
        Next i

        convc(231) = 67 '// c cedille

        For i = 232 To 235
            convc(i) = 69
        Next i

        For i = 236 To 239
            convc(i) = 73
        Next i

        convc(240) = 68
        convc(241) = 78

        For i = 242 To 246
            convc(i) = 79
        Next i

        convc(247) = 32
        convc(248) = 79

        For i = 249 To 252
            convc(i) = 85
        Next i

        convc(253) = 89
        convc(254) = 32
        convc(255) = 89
    End Sub


    ''' <summary>
    ''' Reads a window's caption: the buffer is pre-filled with as many spaces as
    ''' GetWindowTextLength reports, and GetWindowText is given one more character to leave room for
    ''' its terminating null.
    ''' </summary>
    Public Function GetCaption(ByVal hWnd As Long) As String

        Dim lngLen As Long, strTitle As String

        lngLen = GetWindowTextLength(hWnd)

        strTitle = Space(lngLen)

        GetWindowText(hWnd, strTitle, lngLen + 1)

        GetCaption = strTitle
    End Function

    ''' <summary>
    ''' Treats the form as obscured whenever the foreground window's trimmed caption differs from
    ''' its MDI parent's Text; a form without a created handle, or not visible, counts as not
    ''' obscured. The form must have an MdiParent, because that parent's Text is read
    ''' unconditionally.
    ''' </summary>
    Function IsWindowObscured(ByRef frm As Form) As Boolean
        If Not frm.IsHandleCreated Or (frm.Visible = False) Then
            IsWindowObscured = False
            Exit Function
        End If
        Dim rect As New System.Drawing.Rectangle


        If Trim(GetCaption(GetForegroundWindow)) = frm.MdiParent.Text Then
            IsWindowObscured = False
            Exit Function
        Else
            IsWindowObscured = True
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Centers the form on the working area of the screen under the mouse cursor, not on the cursor
    ''' itself. With a working area starting at left 1920 and 1920 wide, an 800-wide form gets Left
    ''' = 1920 + 960 - 400 = 2480.
    ''' </summary>
    Sub CenterFormScreenSouris(ByRef frm As Form)
        Dim screenRect As System.Drawing.Rectangle
        screenRect = Screen.FromPoint(Cursor.Position).WorkingArea
        frm.Top = System.Math.Round(screenRect.Top + (screenRect.Height / 2) - (frm.Height / 2))
        frm.Left = System.Math.Round(screenRect.Left + (screenRect.Width / 2) - (frm.Width / 2))

    End Sub

    ''' <summary>
    ''' Centers the form on the cursor, then pulls it back inside the working area of the cursor's
    ''' screen.
    ''' </summary>
    Public Sub CenterFormSouris(ByRef frm As Form)
        ' Position curseur
        Dim curPos As Point = Cursor.Position

        ' Écran utilisable
        Dim screenRect As Rectangle = Screen.FromPoint(curPos).WorkingArea

        ' Form
        Dim formWidth As Integer = frm.Width
        Dim formHeight As Integer = frm.Height

        ' Centrage par rapport au curseur (option 2)
        Dim x As Integer = curPos.X - formWidth \ 2
        Dim y As Integer = curPos.Y - formHeight \ 2

        ' Clamp pour rester dans l’écran
        If x < screenRect.Left Then x = screenRect.Left
        ' With the cursor at x 100 and a form 800 wide, x starts at -300 and is clamped to the
        ' screen's left edge.
        If y < screenRect.Top Then y = screenRect.Top
        ' The right and bottom clamps run after the left and top ones, so a form larger than the
        ' working area ends up aligned to the right or bottom edge and overhangs on the left or
        ' top.
        If x + formWidth > screenRect.Right Then x = screenRect.Right - formWidth
        If y + formHeight > screenRect.Bottom Then y = screenRect.Bottom - formHeight

        ' Forcer WinForms à utiliser les coordonnées absolues
        frm.StartPosition = FormStartPosition.Manual

        ' Déplacer la fenêtre
        frm.Location = New Point(x, y)
    End Sub
    ''' <summary>
    ''' Splits a path on its last backslash and its last dot. path keeps the trailing backslash,
    ''' FileName has no extension and ext has no dot. "C:\dir\file.txt" gives "C:\dir\", "file" and
    ''' "txt"; "a.tar.gz" gives FileName "a.tar" and ext "gz".
    ''' </summary>
    Public Sub DecomposerChemin(ByVal filepath As String, ByRef path As String, ByRef FileName As String, ByRef ext As String)
        Dim ris1, ris2 As Short

        ' cette procédure a pour but de décomposer un path d'un fichier en : FILECHEMIN, FILENAM) (sans les ext), FILEEXTENSION

        ' Gestion d'erreur
        On Error GoTo GestErr


        ' --- > Path seul
        ris1 = InStrRev(filepath, "\")
        If ris1 = 0 Then
            path = ""
        Else
            path = Left(filepath, ris1)
        End If

        'extension
        ris2 = InStrRev(filepath, ".")
        If ris2 = 0 Then
            ext = ""
        Else
            ' A dot before the last backslash belongs to a folder name, so "C:\x.d\file" has no
            ' extension and FileName "file".
            If ris2 < ris1 Then
                ris2 = 0
                ext = ""
            Else
                ext = Right(filepath, Len(filepath) - ris2)
            End If
        End If

        ' --> nom du fichier seul
        If ris1 = 0 And ris2 = 0 Then
            FileName = filepath
            Exit Sub
        End If
        If ris1 = 0 Then
            FileName = Left(filepath, ris2 - 1)
            Exit Sub
        End If

        If ris2 = 0 Then
            FileName = Mid(filepath, ris1 + 1)
            Exit Sub
        End If
        FileName = Mid(filepath, ris1 + 1, (ris2 - ris1) - 1)

        Exit Sub

' Any runtime error leaves all three outputs empty.
GestErr:
        path = ""
        FileName = ""
        ext = ""

    End Sub


    ''' <summary>
    ''' Runs a program through the shell and blocks until it exits. It returns False only when an
    ''' .exe file is missing or the user picks Abort after a failure. An empty l_exe is looked up
    ''' from l_param through OutilsCommunication.findexename.
    ''' </summary>
    Public Function execution_synchrone(ByVal l_exe As String, ByVal l_param As String, Optional ByVal parentControl As Control = Nothing) As Boolean
        Dim message As Object
        Dim lerrorlevel As Integer
        Dim exploration_process As Process
        Dim res As Boolean

        If l_exe = "" Then
            l_exe = OutilsCommunication.findexename(l_param)
        End If

        ' Only names ending in EXE are checked for existence; other targets go straight to
        ' Process.Start.
        If UCase(Right(l_exe, 3)) = "EXE" Then
            If Not My.Computer.FileSystem.FileExists(l_exe) Then
                res = False
                message = "Erreur execution : " & Trim(l_exe)
                OutilsCommunication.Log(message)
                MsgBox("Erreur,  Fichier '" & l_exe & "' non trouvé.", MsgBoxStyle.Critical)
                Return res
            End If
        End If

        message = "Execution de : " & l_exe & " en mode synchrone"
        OutilsCommunication.Log(message)

        ' Each pass starts a new process. The loop repeats only after a non-zero exit code
        ' answered with Retry; Abort sets lerrorlevel to -1 and Ignore sets it to 0, counting the
        ' run as a success.
        Do
            exploration_process = Nothing
            exploration_process = New Process
            exploration_process.StartInfo.FileName = l_exe
            exploration_process.StartInfo.UseShellExecute = True
            exploration_process.StartInfo.Arguments = l_param
            exploration_process.Start()

            ' When a parent control is given and the program has a main window, that window is
            ' centered horizontally on the parent's screen and placed near the middle of 85
            ' percent of that screen's height.
            exploration_process.WaitForInputIdle()
            If exploration_process.MainWindowHandle <> IntPtr.Zero And parentControl IsNot Nothing Then
                Dim rc As New System.Drawing.Rectangle
                GetWindowRect(exploration_process.MainWindowHandle, rc)

                ' GetWindowRect renvoie gauche, haut, droite, bas
                Dim currentScreen As Screen = Screen.FromControl(parentControl)
                ' rc.Width and rc.Height actually hold right and bottom, so subtracting X and Y
                ' gives the size. For left 100, top 50, right 900, bottom 650 on a 1920 by 1080
                ' screen at the origin: w = 800, h = 600, l = 960 - 400 = 560, t = 459 - 300 =
                ' 159.
                Dim w As Double = rc.Width - rc.X
                Dim h As Double = (rc.Height - rc.Y)
                Dim l As Double = currentScreen.WorkingArea.Left + ((currentScreen.Bounds.Width) / 2) - (w / 2)
                Dim t As Double = currentScreen.WorkingArea.Top + ((currentScreen.Bounds.Height * 0.85) / 2) - (h / 2)
                TLB_Outils.SetWindowPos(CInt(exploration_process.MainWindowHandle), CInt(IntPtr.Zero), CInt(l), CInt(t), 0, 0, 5)
            End If

            ' WaitForExit(1000) returns every second until the process ends, and Refresh drops
            ' cached process data on each turn.
            Do
                If Not exploration_process.HasExited Then
                    exploration_process.Refresh()
                End If
            Loop While Not exploration_process.WaitForExit(1000)

            lerrorlevel = 0
            If exploration_process.ExitCode <> 0 Then
                message = "Erreur installation : " & Trim(Str(exploration_process.ExitCode))
                OutilsCommunication.Log(message)
                Dim resultat_erreur_install_annee As MsgBoxResult = MsgBox("Erreur " & Trim(Str(exploration_process.ExitCode)) & " pendant l'exécution de " & l_exe, MsgBoxStyle.AbortRetryIgnore)
                If resultat_erreur_install_annee = MsgBoxResult.Retry Then
                    lerrorlevel = exploration_process.ExitCode
                    message = "Erreur installation : retry"
                    OutilsCommunication.Log(message)
                End If
                If resultat_erreur_install_annee = MsgBoxResult.Abort Then
                    lerrorlevel = -1
                    message = "Erreur installation : abort"
                    OutilsCommunication.Log(message)
                End If
                If resultat_erreur_install_annee = MsgBoxResult.Ignore Then
                    lerrorlevel = 0
                    message = "Erreur installation : ignore"
                    OutilsCommunication.Log(message)
                End If
            End If

            If Not exploration_process Is Nothing Then
                ' Close releases this Process object's resources before a possible retry creates a
                ' new one.
                exploration_process.Close()
            End If

        Loop Until lerrorlevel = 0 Or lerrorlevel = -1

        If lerrorlevel <> -1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Opens the path found in the selected list box line: a folder with explorer.exe, an ini file
    ''' with fisiniadmin.exe or notepad. Each goes through execution_synchrone, so the caller waits
    ''' until the program closes. Other extensions are left alone, and exceptions end in a message
    ''' box.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2100:Réviser les requêtes SQL pour les vulnérabilités de sécurité", Justification:="<En attente>")>
    Public Sub ouvrirCheminDansListe(ByRef List1 As ListBox, Optional ByVal parentControl As Control = Nothing)
        Dim lpath As String
        Dim mydoc_chem As String
        Dim FileName As String
        Dim ext As String
        Dim deb As Short
        Dim repertoire_windows As String


        Try
            lpath = ""
            mydoc_chem = ""
            FileName = ""
            ext = ""

            ' The path start is found by ":\", then "\\", then " : ". For "Log C:\x\a.txt", ":\"
            ' is at 6, and Right(text, 14 - 6 + 2) keeps "C:\x\a.txt", drive letter included. For
            ' "Fichier : win.ini", " : " is at 8, deb becomes 12, and Right(text, 17 - 12 + 2)
            ' keeps "win.ini".
            deb = InStr(List1.Text, ":\")
            If deb = 0 Then
                deb = InStr(List1.Text, "\\")
            End If

            If deb = 0 Then
                deb = InStr(List1.Text, " : ")
                If deb > 0 Then deb = deb + 4
            End If

            If deb > 0 Then
                repertoire_windows = System.Environment.GetFolderPath(Environment.SpecialFolder.Windows)

                lpath = Trim(Right(List1.Text, Len(List1.Text) - deb + 2))
                DecomposerChemin(lpath, mydoc_chem, FileName, ext)

                If ext = "" Then
                    If Dir(lpath, Microsoft.VisualBasic.FileAttribute.Directory) <> "" Then
                        execution_synchrone(repertoire_windows + "\explorer.exe", lpath, parentControl)
                    End If
                Else
                    If LCase(ext) = "ini" Then

                        ' A name with no folder part is looked up in the Windows folder.
                        ' fisiniadmin.exe is chosen only when that folder's path is exactly 10
                        ' characters long; otherwise notepad.exe is used.
                        If mydoc_chem = "" Then
                            If Dir(repertoire_windows + "\" + lpath, FileAttribute.Normal) <> "" Then
                                If Len(repertoire_windows) = 10 Then
                                    execution_synchrone(repertoire_windows + "\fisiniadmin.exe", repertoire_windows + "\" + lpath, parentControl)
                                Else
                                    execution_synchrone("notepad.exe", repertoire_windows + "\" + lpath, parentControl)
                                End If
                            Else
                                MsgBox("fichier : " & repertoire_windows & "\" & lpath & " non existant.", MsgBoxStyle.Exclamation, "Attention")
                                Exit Sub
                            End If
                        Else
                            ' With a folder part, fisiniadmin.exe from the Windows folder is used
                            ' only when that folder part is 10 characters long and contains
                            ' "windows"; otherwise notepad.exe from the Windows folder is used.
                            If Dir(lpath, Microsoft.VisualBasic.FileAttribute.Normal) <> "" Then
                                ' cas windows
                                If Len(mydoc_chem) = 10 And InStr(mydoc_chem.ToLower, "windows".ToLower) > 0 Then
                                    execution_synchrone(repertoire_windows + "\fisiniadmin.exe", lpath, parentControl)
                                Else
                                    execution_synchrone(repertoire_windows + "\notepad.exe", lpath, parentControl)
                                End If
                            Else
                                MsgBox("fichier : " & lpath & " non existant.", MsgBoxStyle.Exclamation, "Attention")
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            Else
                If Dir(mydoc_chem, Microsoft.VisualBasic.FileAttribute.Directory) <> "" Then
                    Shell("explorer.exe " & mydoc_chem, AppWinStyle.NormalFocus)
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Converts a character code to a hexadecimal digit value: codes from 48 give the digit (48
    ''' gives 0), and codes 97 to 102 give 10 to 15 (99 gives 12). Any other code, uppercase letters
    ''' included, leaves the default 0.
    ''' </summary>
    Public Function hextoint(ByRef entree As Short) As Short

        Select Case entree
            Case 48 To 59
                hextoint = entree - 48
            Case 97 To 102
                hextoint = entree - 87
        End Select

    End Function

    ''' <summary>
    ''' calcul du NIR
    ''' </summary>
    ''' <param name="nir"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' si la clé ne peut être calculée, un clé vide est retournée
    ''' </remarks>
    Public Function getCleNir(ByVal nir As String) As String
        ' Spaces are removed, and every "2A" and "2B" becomes "19" and "18", before the number is
        ' read as Int64. The key is 97 minus the remainder by 97, written on two digits, so it
        ' lies between 01 and 97. For "98" the remainder is 1 and the key "96"; for "97" the
        ' remainder is 0 and the key "97".
        Dim nirCalcul As Int64
        Dim nirCopy As String
        nirCopy = nir
        nirCopy = nirCopy.Replace(" ", "")

        nirCopy = nirCopy.Replace("2A", "19")
        nirCopy = nirCopy.Replace("2B", "18")

        If IsNumeric(nirCopy) Then
            nirCalcul = Convert.ToInt64(nirCopy)
            getCleNir = CInt(97 - (nirCalcul Mod 97)).ToString("00")
        Else
            getCleNir = ""
        End If

    End Function
    ''' <summary>
    ''' vérification du couple NIR et clé. 
    ''' seule la vérification est faite.
    ''' </summary>
    ''' <param name="nir"></param>
    ''' <param name="cle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isNirEtCleValide(ByVal nir As String, ByVal cle As String) As Boolean
        Dim uneCle As String

        ' The supplied key must be two numeric characters; it is compared with the computed key as
        ' integers, and a NIR whose key cannot be computed makes the pair invalid.
        If cle.Length <> 2 Then
            Return False
        End If

        If Not IsNumeric(cle) Then
            Return False
        End If

        uneCle = getCleNir(nir)

        If uneCle.Length = 0 Then
            Return False
        End If

        If Convert.ToInt32(cle) = Convert.ToInt32(uneCle) Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' controle de la concordance entre un numero de SS et la clé SS correspondante 
    ''' parametre matricule =>	numero du SS
    ''' parametre cle =>	cle associee au numero
    ''' retourne la valeur 0 si numero et clé concordants, -1 sinon.
    ''' </summary>
    ''' <param name="matricule"></param>
    ''' <param name="cle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function controlecleassure(ByVal matricule As String, ByRef cle As Short) As Short
        Dim lmatricule, quotient As String
        Dim ltcquotient, reste As Double

        ' Starts from -1 so every early exit reports a mismatch; only a matricule of at least 13
        ' characters is checked.
        controlecleassure = -1

        If Len(matricule) < 13 Then
            Exit Function
        End If

        If Not IsNumeric(matricule) Then
            ' A non-numeric matricule is accepted only when "2A" or "2B" first appears at
            ' character 6. It is rebuilt from the first five characters, "19" or "18", and the
            ' last six, so "185012A123456" becomes "1850119123456".
            If InStr(1, matricule, "2A", CompareMethod.Text) = 6 Then
                lmatricule = Left(matricule, 5) & "19" & Right(matricule, 6)
            ElseIf InStr(1, matricule, "2B", CompareMethod.Text) = 6 Then
                lmatricule = Left(matricule, 5) & "18" & Right(matricule, 6)
            Else
                ' matricule qui n'est ni un entier ni un numero insee concerné par la 2A ou la 2B
                ' exemple un numero INSEE à 13 chiffre
                controlecleassure = -1
                Exit Function
            End If
        Else
            lmatricule = matricule
        End If

        '  calcul de la cle --->      la cle est complementaire (97 modulo 97 du NIR)
        ltcquotient = CDbl(lmatricule) / 97 - 0.5

        ' CLng rounds half to even, so subtracting 0.5 first usually yields the integer quotient.
        ' At an exact multiple it can land one below: 97 gives 0.5, rounded to 0, leaving reste =
        ' 97, while 194 gives 1.5, rounded to 2, leaving 0; both produce the key 97. For 195 the
        ' quotient is 2, reste 1 and the key 96.
        quotient = CLng(ltcquotient)
        reste = CDbl(lmatricule) - CDbl(quotient) * 97

        Dim lcle As Short
        If reste = 97 Then
            lcle = 97
        Else
            lcle = 97 - reste
        End If

        ' verification de la cle fourni par rapport a la cle calcule -->
        If cle = lcle Then
            controlecleassure = 0
        Else
            controlecleassure = -1
            ' On a mismatch, the computed key is written back through the ByRef cle.
            cle = lcle
        End If

    End Function

    ''' <summary>
    ''' Computes insc and its key only when NIR has 13 characters, clenir two digits, Datenaissance
    ''' six digits, and the NIR key checks out. Otherwise it returns False, and insc is cleared only
    ''' on a failed key check.
    ''' </summary>
    Public Function calculer_insc(ByRef prenom As String, ByRef NIR As String, ByRef clenir As String, ByRef Datenaissance As String, ByRef insc As String, ByRef cle As String) As Boolean
        Dim temp As String
        Dim Seed, prefixenir As String
        Dim dateNaissanceSeed As String
        Dim nirSeed As String
        Dim ChaineHex As String
        Dim rexp As Integer
        Dim b As Short
        Dim puis As Object
        Dim inter As Object
        Dim flg_ok As Boolean
        Dim res As Integer
        Dim cleficticve As String

        Dim HexVal(16) As Short


        Dim result As Object

        cleficticve = Space(29)

        prefixenir = Space(10)
        dateNaissanceSeed = Space(6)
        nirSeed = Space(13)



        inter = 0D
        result = 0D

        'si le NIR ne comporte que 13 chiffres et que le rang de naissance  et ES disponibles    on calcul la clé

        flg_ok = False
        calculer_insc = flg_ok

        If (Len(NIR) = 13 And Len(clenir) = 2 And Len(Datenaissance) = 6 And IsNumeric(Datenaissance) And IsNumeric(clenir)) Then
            ' controle de la validité et de la concordance du NIR et de la clé associé
            res = controlecleassure(NIR, Val(clenir))
            If res = -1 Then
                insc = ""
                flg_ok = False
                GoTo evt_finprocedure
            End If

            ' The seed is the normalized first name cut to 10 characters (not padded), followed by
            ' the birth date and the NIR; "Marie-Christine" contributes "MARIECHRIS".
            temp = Left(normalizepourinsc(prenom), 10)

            prefixenir = temp

            dateNaissanceSeed = Datenaissance
            nirSeed = NIR
            Seed = prefixenir & dateNaissanceSeed & nirSeed

            temp = Seed

            ChaineHex = Modsha256.SHA256(temp)
            Seed = temp
            ' retour de la chaine hexadécimale en entier long
            insc = (0)
            ' The first 16 characters of the hash string are read as hexadecimal digits, the first
            ' weighted 16^15 and the last 16^0. puis and inter hold Decimal values, which keep the
            ' sum exact up to 16^16 - 1, beyond the Int64 range.
            For rexp = 1 To 16

                puis = 1D

                ' 16-b, evite une erreur la lib VB retourne un entier et non une valeur exact si multiplication par 16
                For b = 1 To 16 - rexp

                    puis = puis * 16
                Next b
                HexVal(rexp) = hextoint(Asc(Mid(ChaineHex, rexp, 1)))
                inter += puis * CDec(HexVal(rexp))
            Next

            ' The value is left-padded to 20 digits; the largest possible value,
            ' 18446744073709551615, already has 20.
            insc = Right("00000000000000000000" & inter, 20)


            ' controle de la cle
            'si modulo 97 de  insc = 97
            '    cle = 97  sinon
            '    soustraire 97au resultat du modulo

            result = 97L * CDec(Int(inter / 97))
            ' result is the largest multiple of 97 not above inter, so res is inter mod 97 and the
            ' key 97 - res runs from 01 to 97; inter = 195 gives res 1 and key "96".
            res = CInt(CDec(inter - result))
            ' retour de la clé sur 2 caracteres
            cle = CDec(97 - res).ToString("00")
            flg_ok = True

        End If
evt_finprocedure:
        calculer_insc = flg_ok

    End Function


    ''' <summary>
    ''' Upper-cases the text, maps the listed accented capitals to plain letters, turns hyphens into
    ''' spaces, and then keeps only letters A to Z, digits and spaces.
    ''' </summary>
    Public Function normalizeSansAccent(ByRef entree As String) As String
        ' retour d'un String convertie \Font a conserver
        ' suppression des accents par AINSI Ë > E, È > E, Ê > E, Î > I...
        ' tous les blancs
        ' en majuscule
        ' accents non separables, caracteres interdis
        Dim temp As String
        Dim temp0 As String
        Dim caract As String
        Dim i As Integer


        temp = entree.ToUpper()


        '''''''''''''''''''''''''''''''''''''''''''
        ' chars accentues
        '''''''''''''''''''''''''''''''''''''''''''

        temp = temp.Replace("È", "E")
        temp = temp.Replace("É", "E")
        temp = temp.Replace("Ê", "E")
        temp = temp.Replace("Ë", "E")


        temp = temp.Replace("À", "A")
        temp = temp.Replace("Á", "A")
        temp = temp.Replace("Â", "A")
        temp = temp.Replace("Ã", "A")
        temp = temp.Replace("Ä", "A")
        temp = temp.Replace("Å", "A")
        temp = temp.Replace("Æ", "A")

        temp = temp.Replace("Ð", "D")

        temp = temp.Replace("ð", "D")

        temp = temp.Replace("Ò", "O")
        temp = temp.Replace("Ó", "O")
        temp = temp.Replace("Ô", "O")

        temp = temp.Replace("Õ", "O")
        temp = temp.Replace("Ö", "O")
        temp = temp.Replace("Ø", "O")

        temp = temp.Replace("Ý", "Y")

        temp = temp.Replace("Ç", "C")

        temp = temp.Replace("Ì", "I")
        temp = temp.Replace("Í", "I")
        temp = temp.Replace("Î", "I")
        temp = temp.Replace("Ï", "I")

        temp = temp.Replace("Ñ", "N")

        temp = temp.Replace("Ù", "U")
        temp = temp.Replace("Ú", "U")
        temp = temp.Replace("Û", "U")
        temp = temp.Replace("Ü", "U")

        temp = temp.Replace("ß", "B")

        temp = temp.Replace("Š", "S")

        temp = temp.Replace("Ÿ", "Y")

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' conversiion du tiret pour ne pas le supprimer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        temp = temp.Replace("-", " ")

        ''''''''''''''''''
        ' suppression des autres accents et chars non conservé par ailere
        ''''''''''''''''''''
        temp0 = ""
        ' Every other character is dropped. The "A" To "Z" range test follows the module's Option
        ' Compare Text, so it is a text comparison rather than a raw character-code range.
        For i = 1 To Len(temp)
            caract = Mid(temp, i, 1)

            Select Case caract
                Case "A" To "Z", "0" To "9", " "
                    temp0 = temp0 & caract
                Case Else
                    temp0 = temp0
            End Select
        Next i
        normalizeSansAccent = temp0

        Return normalizeSansAccent
    End Function

    ''' <summary>
    ''' Removes spaces both before and after normalization, so hyphens, which normalizeSansAccent
    ''' turns into spaces, disappear too: "Jean-Éric" gives "JEANERIC".
    ''' </summary>
    Public Function normalizepourinsc(ByRef entree As String) As String
        Dim temp As String
        Dim temp0 As String

        temp0 = Replace(entree, " ", "")

        temp = normalizeSansAccent(temp0)
        normalizepourinsc = temp.Replace(" ", "")
        Return normalizepourinsc
    End Function

End Module
