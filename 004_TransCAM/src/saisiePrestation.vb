' Drives a hand-made entry field for act codes in a RichTextBox, keeping the text in a string
' passed by reference and the caret position in the shared SP_posCurseur, which counts the
' characters before the cursor, from 0 to the text length. SP_Gotfocus must run first when the
' field is entered: it clears the library's decoding and error arrays, replays the validation over
' every prefix of the existing text and puts the cursor at the end. SP_KeyDown then handles
' navigation and Delete, and SP_KeyPress handles Backspace and typed characters. After each change
' they call SPrest.VerifSaisie and SPrest.AfficherChampSaisie, so the stored checks and the
' display follow the text.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module saisiePrestation
    '=========================================================
    'description = gestion "maison" de la police de saisie d'acte
    'date de création : 20/07/2004
    'dernière modif : 05/01/2005
    '=========================================================


    'position du curseur par rapport au début du champ = SP_posCurseur
    Public SP_posCurseur As Short
    ''' <summary>
    ''' ASCII control code for backspace, compared with typed characters in SP_KeyPress.
    ''' </summary>
    Public Const SP_KEYBACKSPACE As Short = 8
    Public Const SP_KEYTAB As Short = 9
    ''' <summary>
    ''' Left, Right, Home, End and Delete are virtual key codes, matched against KeyCode in
    ''' SP_KeyDown rather than against typed characters.
    ''' </summary>
    Public Const SP_KEYLEFT As Short = Keys.Left
    Public Const SP_KEYRIGHT As Short = Keys.Right

    ''' <summary>
    ''' Keys.Space is 32, the same as the ASCII space, so SP_KeyPress uses it as the upper bound of
    ''' the codes it treats as non-printing.
    ''' </summary>
    Public Const SP_KEYSPACE As Short = Keys.Space
    Public Const SP_KEYHOME As Short = Keys.Home
    Public Const SP_KEYEND As Short = Keys.End
    Public Const SP_KEYDELETE As Short = Keys.Delete
    ''' <summary>
    ''' 42, 43 and 47 are the ASCII codes of star, plus and slash.
    ''' </summary>
    Public Const SP_KEYSTAR As Short = 42
    Public Const SP_KEYPLUS As Short = 43
    Public Const SP_KEYSLASH As Short = 47
    ''' <summary>
    ''' Bounds of the digit, uppercase letter and lowercase letter ranges, as character codes.
    ''' </summary>
    Public Const SP_KEY0 As Short = Asc("0")
    Public Const SP_KEY9 As Short = Asc("9")
    Public Const SP_KEYAm As Short = Asc("A")
    Public Const SP_KEYZm As Short = Asc("Z")
    Public Const SP_KEYA As Short = Asc("a")
    Public Const SP_KEYZ As Short = Asc("z")
    Public Const SP_KEYPOINT As Short = Asc(".")
    Public Const SP_KEYVIRGULE As Short = Asc(",")
    Public Const SP_KEYETOILE As Short = Asc("*")
    Public Const SP_KEYGASP As Short = Asc("'")




    ''' <summary>
    ''' Colours are OLE values in BGR order, so &amp;H0 is black and &amp;HFF below is pure red.
    ''' </summary>
    Public Const SP_NORMAL_COLOR As Integer = &H0
    'la police employée est "Fisi1" qui a la toute dernière mise en forme inclue
    'elle est donc de taille (SP_NORMAL_FONTSIZE = 8)
    Public Const SP_NORMAL_FONTSIZE As Short = 8
    Public Const SP_ERROR_COLOR As Integer = &HFF

    ''' <summary>
    ''' Prepares the field on entry; nols is the line index passed to each validation call, and
    ''' SansChangerFond set to True keeps the current background.
    ''' </summary>
    Public Function SP_Gotfocus(ByRef pBox As RichTextBox, ByRef SP_Value As String, ByRef nols As Short, Optional ByRef SansChangerFond As Boolean = False) As Object

        'raz structures pour la fonction "VerifSaisie"
        Interface_pour_library_transCAM_sortie.set_parametres_recherche_acte()
        ' Counters go back to zero and each ReDim leaves a one-element array (index 0), so no
        ' decoding or error state from a previous field survives.
        TransCAM_Library.structures_publiques_librairie.SP_NdecSais = 0
        TransCAM_Library.structures_publiques_librairie.SP_NmaxDecSais = 0
        ReDim TransCAM_Library.structures_publiques_librairie.SP_TdecSais(TransCAM_Library.structures_publiques_librairie.SP_NdecSais)
        TransCAM_Library.structures_publiques_librairie.SP_NposErr = 0
        TransCAM_Library.structures_publiques_librairie.SP_NbrErr = 0
        TransCAM_Library.structures_publiques_librairie.SP_NmaxPosErr = 0
        ReDim TransCAM_Library.structures_publiques_librairie.SP_TposErr(TransCAM_Library.structures_publiques_librairie.SP_NposErr)

        Dim i As Short
        If Len(SP_Value) > 0 Then
            ' Replays validation as if the text were typed one character at a time: for "AB" it
            ' checks "A" with cursor 1, then "AB" with cursor 2, rebuilding the state each
            ' keystroke would have left.
            For i = 1 To Len(SP_Value)
                SPrest.VerifSaisie((Left(SP_Value, i)), i, nols)
            Next i
            SP_posCurseur = Len(SP_Value)
        Else
            SP_posCurseur = 0
        End If

        If Not SansChangerFond Then
            ' couleurzs is an OLE colour and must be translated before it can serve as a .NET
            ' background colour.
            pBox.BackColor = ColorTranslator.FromOle(pfds.couleurzs)
        End If

        SPrest.AfficherChampSaisie(SP_Value, pBox, -1, pfds.couleurzs)

    End Function

    ''' <summary>
    ''' Handles keys that insert no character, keeping the cursor within 0 to Len(SP_Value). Moving
    ''' keys only redraw, while Delete also revalidates with indicesaisie.
    ''' </summary>
    Public Function SP_KeyDown(ByRef SPField As RichTextBox, ByRef KeyCode As Short, ByRef Shift As Short, ByRef SP_Value As String, ByRef indicesaisie As Short) As Object

        Interface_pour_library_transCAM_sortie.set_parametres_recherche_acte()

        Select Case KeyCode
            Case SP_KEYLEFT
                If SP_posCurseur > 0 Then SP_posCurseur = SP_posCurseur - 1
                SPrest.AfficherChampSaisie(SP_Value, SPField, -1, pfds.couleurzs)
            Case SP_KEYRIGHT
                If SP_posCurseur < Len(SP_Value) Then SP_posCurseur = SP_posCurseur + 1
                SPrest.AfficherChampSaisie(SP_Value, SPField, -1, pfds.couleurzs)
            Case SP_KEYHOME
                SP_posCurseur = 0
                SPrest.AfficherChampSaisie(SP_Value, SPField, -1, pfds.couleurzs)
            Case SP_KEYEND
                SP_posCurseur = Len(SP_Value)
                SPrest.AfficherChampSaisie(SP_Value, SPField, -1, pfds.couleurzs)
            Case SP_KEYDELETE
                If SP_posCurseur < Len(SP_Value) Then
                    ' Removes the character just after the cursor, which stays put: "ABCD" with
                    ' cursor 1 gives "A" & "CD" = "ACD". The guard above keeps the Right length at
                    ' zero or more.
                    SP_Value = VB.Left(SP_Value, SP_posCurseur) & VB.Right(SP_Value, Len(SP_Value) - SP_posCurseur - 1)
                    SPrest.VerifSaisie(SP_Value, SP_posCurseur, indicesaisie)
                    SPrest.AfficherChampSaisie(SP_Value, SPField, -1, pfds.couleurzs)
                End If

            Case 38 'UP (Flèche haut)


        End Select
    End Function

    ''' <summary>
    ''' Handles typed characters; KeyAscii is read from e only after the library conversion call on
    ''' it.
    ''' </summary>
    Public Function SP_KeyPress(ByRef SPField As RichTextBox, ByVal e As System.Windows.Forms.KeyPressEventArgs, ByRef SP_Value As String, ByRef indicesaisie As Short) As Object


        'initialisation interface-librairie
        Interface_pour_library_transCAM_sortie.set_parametres_recherche_acte()
        TransCAM_Library.Interface_entree_librairie.conv_keyascii(e)

        Dim KeyAscii As Integer
        KeyAscii = Asc(e.KeyChar)

        Select Case KeyAscii
            Case SP_KEYBACKSPACE
                If SP_posCurseur > 0 Then

                    ' When the current line's entry ends in PAV, erasing clears the justification
                    ' code and forced flag 4 of the entry just before each PAV found among the
                    ' line's first 202 billed entries. A PAV in slot 0 has no predecessor and ends
                    ' the scan. Option Compare Text makes the PAV test case-insensitive.
                    If SP_posCurseur > 3 Then
                        If VB.Right(TransCAM_Library.Strfse.saisiefse(pfds.ligec).prestasaisie, 3) = "PAV" Then
                            Dim iprest2 As Integer
                            For iprest2 = 0 To 201
                                If TransCAM_Library.Strfse.facfse.prest(TransCAM_Library.Strfse.saisiefse(pfds.ligec).prestfac(iprest2)).presta_Renamed = "PAV" Then
                                    'en cas de supression d'un acte de PAV,
                                    'il faut aussi supprimer le code justificatif de PAV, s'il existe
                                    If iprest2 >= 1 Then
                                        TransCAM_Library.Strfse.facfse.prest(TransCAM_Library.Strfse.saisiefse(pfds.ligec).prestfac(iprest2 - 1)).codjustifCCAM = ""
                                        TransCAM_Library.Strfse.facfse.prest(TransCAM_Library.Strfse.saisiefse(pfds.ligec).prestfac(iprest2 - 1)).donneeforcee(4) = False
                                    Else
                                        Exit For
                                    End If
                                End If
                            Next iprest2
                        End If
                    End If

                    ' gestion d'effacement en "bloc"
                    If SPField.SelectedText = SP_Value And SPField.SelectionStart = 0 And SPField.SelectionLength = Len(SP_Value) Then
                        ' Whole text selected, so everything is erased. The cursor is left at 1,
                        ' and the insertion branches reset it to 0 while the value is empty.
                        SP_Value = ""
                        SP_posCurseur = 1
                    ElseIf Len(SP_Value) > 0 Then
                        'position curseur interne à la chaine
                        If Len(SP_Value) - SP_posCurseur = 0 Then
                            ' Cursor at the end: the last character is dropped.
                            SP_Value = VB.Left(SP_Value, SP_posCurseur - 1)
                        ElseIf Len(SP_Value) - SP_posCurseur > 0 Then
                            ' Cursor inside the text: the character before it goes, e.g. "ABCD"
                            ' with cursor 2 gives "A" & "CD" = "ACD" and the cursor moves to 1.
                            SP_Value = VB.Left(SP_Value, (SP_posCurseur - 1)) & VB.Right(SP_Value, Len(SP_Value) - SP_posCurseur)
                        End If
                        SP_posCurseur = SP_posCurseur - 1
                    End If
                End If

            ' Codes up to space, the apostrophe, codes above 255 and lowercase "w" insert nothing, but
            ' the field is still rechecked and redrawn below.
            Case Is <= SP_KEYSPACE, SP_KEYGASP, Is > 255, Asc("w")

            ' Code 187 inserts a plus sign at the cursor, in the same way as any other accepted
            ' character.
            Case 187
                If SP_Value = "" And SP_posCurseur > 0 Then SP_posCurseur = 0
                SP_Value = VB.Left(SP_Value, SP_posCurseur) & "+" & VB.Right(SP_Value, Len(SP_Value) - SP_posCurseur)
                SP_posCurseur = SP_posCurseur + 1

            Case Else
                If SP_Value = "" And SP_posCurseur > 0 Then SP_posCurseur = 0
                ' Inserts the uppercased character at the cursor: "AC" with cursor 1 and "b" gives
                ' "ABC" and cursor 2. Digits and symbols pass through UCase unchanged.
                SP_Value = VB.Left(SP_Value, SP_posCurseur) & UCase(Chr(KeyAscii)) & VB.Right(SP_Value, Len(SP_Value) - SP_posCurseur)
                SP_posCurseur = SP_posCurseur + 1

        End Select
        ' Every branch, including the ignored codes, ends here, so the checks and the display
        ' follow the current value and cursor.
        SPrest.VerifSaisie(SP_Value, SP_posCurseur, indicesaisie)

        SPrest.AfficherChampSaisie(SP_Value, SPField, -1, pfds.couleurzs)


    End Function


End Module
