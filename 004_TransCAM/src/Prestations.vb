' Checks what the user types in a prestation entry field and colours the mistakes red. VerifSaisie
' takes the segment that starts at the last "+" before the typing position and clears its old
' errors. It then looks the whole text up as a shortcut for the current practitioner, or tries
' accelerated entries and runs VerifSaisieSyntax. The error ranges end up in SP_TposErr, which
' AfficherChampSaisie paints. verifierSaisie re-runs the check on every prefix once typing ends,
' and SP_Init must run first to set the check levels. Option Compare Text makes every string
' comparison here case-insensitive.
Option Compare Text
Imports TransCAM_Library

Module SPrest
    'Difference prestation / accéléré ....[12-18]
    'Difference prestation / accéléré / Lettre clé
    Public Const SP_NOVERIF As Short = 0
    ''' <summary>
    ''' The check levels are ordered, so callers test them with &gt;=: syntax checking runs at
    ''' SP_VERIFSYNTAX or above, and the prestation lookup runs only at SP_VERIFPRESTA.
    ''' </summary>
    Public Const SP_VERIFSYNTAX As Short = 1
    Public Const SP_VERIFPRESTA As Short = 3
    Dim SP_VerifPendantSaisie As Short
    Public SP_VerifApresSaisie As Short
    Dim SP_SaveCS As Short
    Public Sub SP_Init()
        'recuperer les options VerifSaisie
        If SP_SaveCS = 0 Or CShort(situcps(situec).Fields(13)) <> SP_SaveCS Then
            If InitialiserListeSaisieActes() = False Then Exit Sub
        End If
        ' This turns off any active error handler, so errors raised below go to the caller.
        On Error GoTo 0 'Appel au niveau Materiel
        ' Both levels are set to the highest value, so every check runs during and after typing.
        SP_VerifPendantSaisie = SP_VERIFPRESTA
        SP_VerifApresSaisie = SP_VERIFPRESTA
        SP_SaveCS = CShort(situcps(situec).Fields(13))
    End Sub

    'Permet de verifier la validite d'une prestation selon des regles de syntaxes
    Public Sub VerifSaisieSyntax(ByRef SP_Value As String, ByRef posDeb As Short, ByRef posFin As Short)

        Dim i As Short
        Dim numChar As Integer

        ' Positions are 1-based, as Mid expects. Each rule marks a range with PositionnerErreurs,
        ' and overlapping marks can repeat: in "A++B" both plus signs mark positions 2 to 3.
        For i = posDeb To posFin

            numChar = Asc(Mid(SP_Value, i, 1))
            Select Case numChar
                ' A "+" is wrong at the start, after another "+", or before a "+". When it follows
                ' a "*", only the "*" is marked.
                Case 43
                    If i = 1 Then
                        PositionnerErreurs(i, i)
                    Else
                        If Mid(SP_Value, i - 1, 1) = "+" Then
                            PositionnerErreurs(CShort(i - 1), i)
                        End If
                        If Mid(SP_Value, i - 1, 1) = "*" Then
                            PositionnerErreurs(CShort(i - 1), CShort(i - 1))
                        End If

                        If Mid(SP_Value, i + 1, 1) = "+" Then
                            PositionnerErreurs(i, CShort(i + 1))
                        End If
                    End If
                Case 42
                    If i > 1 Then
                        If Mid(SP_Value, i - 1, 1) = "*" Then
                            PositionnerErreurs(CShort(i - 1), i)
                        End If
                    End If
                    If Mid(SP_Value, i + 1, 1) = "+" Or Mid(SP_Value, i + 1, 1) = "*" Then
                        PositionnerErreurs(i, CShort(i + 1))
                    End If

                ' ".", "," and "/" must have a digit on each side. A missing digit marks the
                ' separator together with its neighbour.
                Case 46
                    If i = 1 Then
                        PositionnerErreurs(i, i)
                    Else
                        If Not IsNumeric(Mid(SP_Value, i - 1, 1)) Then PositionnerErreurs(CShort(i - 1), i)
                        If Not IsNumeric(Mid(SP_Value, i + 1, 1)) Then PositionnerErreurs(i, CShort(i + 1))
                    End If
                Case 44
                    If i = 1 Then
                        PositionnerErreurs(i, i)
                    Else
                        If Not IsNumeric(Mid(SP_Value, i - 1, 1)) Then PositionnerErreurs(CShort(i - 1), i)
                        If Not IsNumeric(Mid(SP_Value, i + 1, 1)) Then PositionnerErreurs(i, CShort(i + 1))
                    End If
                Case 47
                    If i = 1 Then
                        PositionnerErreurs(i, i)
                    Else
                        If Not IsNumeric(Mid(SP_Value, i - 1, 1)) Then PositionnerErreurs(CShort(i - 1), i)
                        If Not IsNumeric(Mid(SP_Value, i + 1, 1)) Then PositionnerErreurs(i, CShort(i + 1))
                    End If
                Case 48 To 57
                    'si c'est un chiffre, pas de verif syntaxique à ce niveau
                Case 65 To 90 'majuscules
                    'cas a verifier
                Case 97 To 122 'minuscules
                    'idem
                Case Else
                    'Tout autre caractere
                    PositionnerErreurs(i, i)
            End Select
        Next i

    End Sub


    'met dans le tableau SP_tposErr les positions des erreurs pour chaque cellule
    Public Sub VerifSaisie(ByRef SP_Value As String, ByRef posDeb As Short, ByRef indicesaisie As Short)

        Dim i As Short
        Dim postmp As Short
        ' A "+" at the typing position, while the caret is not at the end, is skipped, so the
        ' backward scan finds the "+" that comes before it.
        If posDeb > 1 Then
            If Mid(SP_Value, posDeb, 1) = "+" And saisiePrestation.SP_posCurseur < Len(SP_Value) Then
                postmp = CShort(posDeb - 1)
            Else
                postmp = posDeb
            End If
        Else
            postmp = posDeb
        End If
        ' If a "+" is found at position k, i ends at k after the increment below. For "AB+CD" with
        ' posDeb 5, the segment starts at 3. Without any "+", the loop leaves i at 0, so the
        ' segment starts at 1.
        For i = postmp To 1 Step -1
            If Mid(SP_Value, i, 1) = "+" Then
                i = CShort(i - 1)
                Exit For
            End If
        Next i
        i = CShort(i + 1)

        If Len(SP_Value) >= i Then
            SupprimerErreurs(i)
            If SP_VerifPendantSaisie >= SP_VERIFPRESTA Then
                SupprimerDecSais(i)
                Dim rqlcsai As String
                ' The whole text, not just the segment, is matched as a shortcut for the
                ' practitioner, with quotes doubled for the SQL literal.
                rqlcsai = "Select * FROM CCAM_Saisie WHERE idps = " & identtableprat & " and raccourci = '" & Replace(SP_Value, "'", "''") & "'"
                Dim rst As DAO.Recordset = CCAM_db.OpenRecordset(rqlcsai, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                If Not rst.EOF Then
                    Dim idPrestationSaisie As Integer = rst.Fields("id").Value
                    rst.Close()
                    ' A known shortcut fills the current line (pfds.ligec) directly, and no syntax
                    ' check follows.
                    miseAJourPrestationSaisiesLigne(idPrestationSaisie, pfds.ligec, Formsoin.FormSoin_Instance.CASAME.Checked)
                Else
                    rst.Close()
                    ' Trouver un accéléré possible  
                    VerifSaisiePrestations(i, CShort(Len(SP_Value)), i, CShort(Len(SP_Value)), SP_Value, 1, 0, indicesaisie)
                    If SP_VerifPendantSaisie >= SP_VERIFSYNTAX Then VerifSaisieSyntax(SP_Value, i, CShort(Len(SP_Value)))
                End If
            Else
                ' Below the prestation level, all errors and entries are cleared instead of
                ' rechecked.
                SupprimerErreurs(0)
                SupprimerDecSais(0)
            End If
        Else
            SupprimerErreurs(0)
            SupprimerDecSais(0)
        End If
    End Sub

    ''' <summary>
    ''' Repaints the whole text black, then paints each recorded error range red, and finally puts
    ''' the caret back at SP_posCurseur.
    ''' </summary>
    Public Sub AfficherChampSaisie(ByVal SP_Value As String, ByVal pBox As System.Windows.Forms.RichTextBox, ByVal bDisplayCurseur As Short, ByVal couleur As Integer)

        Dim Font As New System.Drawing.Font("Arial", 10, FontStyle.Regular)
        Dim pen As New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(couleur))
        Dim postmp As Short
        Dim i As Short

        If Len(SP_Value) = 7 Then
            SP_Value = SP_Value
        End If

        pBox.Text = SP_Value 'aj
        pBox.SelectionStart = 0
        pBox.SelectionLength = Len(pBox.Text)
        pBox.SelectionColor = System.Drawing.Color.Black

        If SP_TposErr IsNot Nothing Then
            For i = 0 To SP_NposErr - 1
                'mise en couleur des erreurs
                'definit l'interval ou l'on veut appliquer le formatage des lettres
                pBox.SelectionStart = SP_TposErr(i).posDeb - 1                          'aj
                pBox.SelectionLength = (SP_TposErr(i).posFin - SP_TposErr(i).posDeb) + 1
                'formate la couleur des lettres de cette interval
                If pBox.SelectionLength > 0 And SP_TposErr(i).posFin > 0 Then pBox.SelectionColor = System.Drawing.ColorTranslator.FromOle(vbRed)
            Next i
        End If


        pBox.SelectionStart = saisiePrestation.SP_posCurseur
        Font.Dispose()
        pen.Dispose()

    End Sub

    ''' <summary>
    ''' Turns typed characters into the codes the entry expects. For example, "é" gives 50 (the
    ''' digit "2"), "&amp;" gives 49, "=" gives "+", ";" and "," give ".", and ":" gives "/". Any
    ''' other key is returned as its own code.
    ''' </summary>
    Function conv_keyascii2(ByRef KeyAscii As Object) As Short

        conv_keyascii2 = CShort(KeyAscii)
        If KeyAscii = Asc("=") Then conv_keyascii2 = 43
        If KeyAscii = Asc("à") Then conv_keyascii2 = 48
        If KeyAscii = Asc("ç") Then conv_keyascii2 = 57
        If KeyAscii = Asc("_") Then conv_keyascii2 = 56
        If KeyAscii = Asc("è") Then conv_keyascii2 = 55
        If KeyAscii = Asc("-") Then conv_keyascii2 = 54
        If KeyAscii = Asc("(") Then conv_keyascii2 = 53
        If KeyAscii = Asc("'") Then conv_keyascii2 = 52
        If KeyAscii = Asc("""") Then conv_keyascii2 = 51

        If KeyAscii = Asc("""") Then conv_keyascii2 = 51
        If KeyAscii = Asc("&") Then conv_keyascii2 = 49

        If KeyAscii = Asc(";") Then conv_keyascii2 = 46
        If KeyAscii = Asc(":") Then conv_keyascii2 = 47
        If KeyAscii = Asc(",") Then conv_keyascii2 = 46

        If KeyAscii = Asc("é") Then conv_keyascii2 = 50
    End Function

    Sub verifierSaisie(ByRef SP_Value As String, ByRef indicesaisie As Short)

        Dim npos As Short
        Dim SP_CMP As String

        ' Trailing separators are stripped one at a time, so "AB+." becomes "AB". The caret is
        ' pulled back whenever it falls past the new end.
        For npos = Len(SP_Value) To 0 Step -1
            If Right(SP_Value, 1) = "+" Or _
               Right(SP_Value, 1) = "." Or _
               Right(SP_Value, 1) = "," Or _
               Right(SP_Value, 1) = "/" Then

                SP_Value = Left(SP_Value, Len(SP_Value) - 1)

                If saisiePrestation.SP_posCurseur > Len(SP_Value) Then saisiePrestation.SP_posCurseur = CShort(Len(SP_Value))

            Else
                Exit For
            End If
        Next

        'recalculer les erreurs du texte
        If Len(SP_Value) > 0 Then

            If SP_VerifApresSaisie >= SP_VERIFPRESTA Then 'remise a jour des erreurs
                ' Clears the entries from position 1 before they are rebuilt below.
                SupprimerDecSais(1)

                If Len(SP_Value) > 0 Then
                    'ajout d'un nouveau caractere
                    For npos = 1 To Len(SP_Value)
                        VerifSaisie(Left(SP_Value, npos), CShort(npos), indicesaisie)
                    Next npos
                End If

                ' The final pass checks the syntax of the whole text, whatever branches
                ' VerifSaisie took.
                If SP_VerifApresSaisie >= SP_VERIFSYNTAX Then VerifSaisieSyntax(SP_Value, 1, CShort(Len(SP_Value)))

            End If

        End If


    End Sub
End Module
Module structures_variables_globales_interface

    ''' <summary>
    ''' VBFixedArray only describes the arrays, so Initialize must be called before pan, pan1 or
    ''' pan2 is used. ReDim pan(10) gives indices 0 to 10.
    ''' </summary>
    Public Structure paramfds
        Dim specia As String
        Dim couleurpg As Integer
        Dim couleurpp As Integer
        Dim couleurzs As Integer
        Dim couleurpl As Integer
        Dim titregeneral As String
        <VBFixedArray(10)> Public pan() As pannel
        <VBFixedArray(4)> Public pan1() As pannel
        <VBFixedArray(5)> Public pan2() As pannel
        Dim nbligs1 As Short
        Dim premlig As Short
        ''' <summary>
        ''' This is the current line, which VerifSaisie passes on when a shortcut is applied.
        ''' </summary>
        Dim ligec As Short
        Dim oligec As Short
        Dim enkey As Boolean

        Public Sub Initialize()
            ReDim pan(10)
            ReDim pan1(4)
            ReDim pan2(5)
        End Sub
    End Structure

    Public Structure pannel
        Dim prespan As String
        Dim titpan As String
        Dim gauche As Short
        Dim hauteur As Short
        Dim largeur As Short
        Dim haut As Short
    End Structure

    ''' <summary>
    ''' The colours of VB6 that the screens give as OLE colours: red, and the system colour of
    ''' window text.
    ''' </summary>
    Public Const vbRed As Integer = &HFF
    Public Const vbWindowText As Integer = &H80000008
    Public enCoursEcranLectureCarteVitale As Boolean
    Public Const RESULTAT_OK As Short = 1
    Public Const CCAM_TITRE As String = "FISI - Gestion de la CCAM"
    Public Const SP_CAR_BOUTON As String = ""
    Public CCAM_ReferentielAsauver As Boolean
    Public valactuelle As String
    Public largeurrfsoin As Integer
    Public hauteurrfsoin As Integer
    Public largeurvfsoin As Integer
    Public hauteurvfsoin As Integer
    Public enFermetureApplication As Boolean = False
    Public fdsrecto As Boolean
    Public hautdispo As Integer
    Public largdispo As Integer
    Public repssvitale As Short
    ''' <summary>
    ''' These are shared screen parameters, and the entry checks read ligec from here.
    ''' </summary>
    Public pfds As paramfds
    Public changertarif As Boolean

    Public maxieligec As Short
    ''' <summary>
    ''' These form instances are created when the module is first used, and every caller shares
    ''' them.
    ''' </summary>
    Public choixConventionFrm As New choixconvention
    Public casParticuliersFrm As New TransCAM_Library.CasParticuliers
    Public differencesAdrFrm As New frmDifferencesAdr
    Public patFrm As New frmpatient
    Public modifcomboprescripteur As Boolean
End Module
