' Rebuilds a WinForms ToolStrip from an INI description and writes an edited strip back to that
' description. Both routines first look for tbtranscam\fisim32.ini under the current directory,
' then under the application startup folder. From that file they read the path of the actual
' toolbar INI file, and a leading ".\" in that path or in icon paths is expanded to the tbtranscam
' folder. load_toolbar applies the global [toolbar] settings, then creates one item per [stripNN]
' section, with NN running from 00 up to the [toolstrip] nbrs count minus one. save_toolbar writes
' the dialog's settings and every item back into those same sections, then reloads the dialog's
' sample strip so it shows what was stored.
Option Compare Text
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports TransCAM_Library


Module ToolStripButton_Module

    ''' <summary>
    ''' Section of fisim32.ini that holds the inifile, inifile_ref and inifile_def keys; the toolbar
    ''' INI itself is read with the literal "toolbar", which is the same text.
    ''' </summary>
    Public g_lpApplicationName As String = "toolbar"

    ''' <summary>
    ''' l_param "Ref" or "Def" selects the inifile_ref or inifile_def key, falling back to TBref.ini
    ''' or TBdef.ini in the tbtranscam folder without checking that they exist; any other value uses
    ''' the inifile key and leaves the strip untouched when that key is empty or names a missing
    ''' file. The sub also sets ComboBox1 and checkbox1 on ToolStripButton_Dialog, so that form's
    ''' controls follow whichever file was loaded.
    ''' </summary>
    Public Sub load_toolbar(ByVal my_toolstrip As ToolStrip, Optional ByRef l_param As String = "")

        Dim chemin_fichier_init As String = ""
        chemin_fichier_init = System.IO.Directory.GetCurrentDirectory()
        ' The current directory is tried first and the startup folder second; if neither holds
        ' fisim32.ini, nothing is changed.
        If VB.Dir(chemin_fichier_init & "\tbtranscam\fisim32.ini") = "" Then
            'cas ou certains postes ont des executables TCAM 6.1 ailleurs que dans C:\TC61
            chemin_fichier_init = Application.StartupPath
            If VB.Dir(chemin_fichier_init & "\tbtranscam\fisim32.ini") = "" Then
                Exit Sub
            End If
        End If
        Dim lpFichier As String = chemin_fichier_init & "\tbtranscam\fisim32.ini" 'stocke le nom du fichier des parametres

        Dim lpStr1 As String, lpStr2 As String, lReturnCode As Long
        Dim lpStr0 As String

        ' Buffers hold 255 spaces but only 250 is passed as the size, so at most 249 characters
        ' come back; the returned count is then used with Left to cut away the padding.
        lpStr1 = VB.Space(255) : lpStr2 = VB.Space(255)


        ' Option Compare Text makes these string matches case-insensitive, so "ref" takes the same
        ' branch as "Ref"; the same holds for the position and type matches below.
        Select Case l_param
            Case "Ref"
                lReturnCode = GetPrivateProfileString(g_lpApplicationName, "inifile_ref", chemin_fichier_init & "\tbtranscam\TBref.ini", lpStr1, 250, lpFichier)
                lpStr1 = VB.Left(lpStr1, CInt(lReturnCode))
            Case "Def"
                lReturnCode = GetPrivateProfileString(g_lpApplicationName, "inifile_def", chemin_fichier_init & "\tbtranscam\TBdef.ini", lpStr1, 250, lpFichier)
                lpStr1 = VB.Left(lpStr1, CInt(lReturnCode))
            Case Else
                lReturnCode = GetPrivateProfileString(g_lpApplicationName, "inifile", "", lpStr1, 250, lpFichier)
                'probleme d'init du fichier ini sous comisie
                lpStr1 = Replace(VB.Left(lpStr1, CInt(lReturnCode)), ".\", chemin_fichier_init & "\tbtranscam\")
                ' Exiting here, before the old items are cleared, leaves the current strip as it
                ' was when no usable file is configured.
                If lpStr1 = "" Then
                    Exit Sub
                Else
                    If VB.Dir(lpStr1) = "" Then
                        Exit Sub
                    End If
                End If
        End Select


        ' With the key absent the default -1 is used, and Color.FromArgb(-1) is 0xFFFFFFFF, opaque
        ' white; a stored 0 skips the assignment and keeps the current BackColor.
        Dim lpStr0_int As Integer = GetPrivateProfileInt("toolbar", "color", -1, lpStr1)        'OK
        If lpStr0_int <> 0 Then
            my_toolstrip.BackColor = Color.FromArgb(lpStr0_int)
        End If

        ' Each image is detached and then disposed after its item so the bitmap from
        ' Image.FromFile releases its file; walking down from the last index keeps k valid even if
        ' disposing removes the item from the collection.
        For k As Integer = my_toolstrip.Items.Count - 1 To 0 Step -1
            Dim old_item As ToolStripItem = my_toolstrip.Items(k)
            Dim old_image As Image = old_item.Image
            old_item.Image = Nothing
            old_item.Dispose()
            If old_image IsNot Nothing Then old_image.Dispose()
        Next
        my_toolstrip.Items.Clear()

        ' Only 32 and 48 are accepted; any other stored value, for example 24, falls back to 16
        ' pixels.
        lReturnCode = GetPrivateProfileInt("toolbar", "ImageSize", 16, lpStr1)        'OK
        Select Case lReturnCode
            Case 32
                my_toolstrip.ImageScalingSize = New Size(32, 32)
                ToolStripButton_Dialog.ComboBox1.Text = "32"
            Case 48
                my_toolstrip.ImageScalingSize = New Size(48, 48)
                ToolStripButton_Dialog.ComboBox1.Text = "48"
            Case Else
                my_toolstrip.ImageScalingSize = New Size(16, 16)
                ToolStripButton_Dialog.ComboBox1.Text = "16"
        End Select

        lReturnCode = GetPrivateProfileInt("toolbar", "text", 0, lpStr1)              'OK

        ' Only the value 1 counts as "show text"; 0, 2 or a missing key leave the box unchecked.
        If lReturnCode = 1 Then
            ToolStripButton_Dialog.checkbox1.Checked = True
        Else
            ToolStripButton_Dialog.checkbox1.Checked = False
        End If

        lpStr2 = VB.Space(255)
        ' Position values are the French labels the dialog offers; any unrecognised text docks the
        ' strip at the top.
        lReturnCode = GetPrivateProfileString("toolbar", "position", "En haut", lpStr2, 250, lpStr1)           'OK
        Select Case VB.Left(lpStr2, CInt(lReturnCode))
            Case "A droite"
                my_toolstrip.Dock = DockStyle.Right
            Case "En bas"
                my_toolstrip.Dock = DockStyle.Bottom
            Case "A gauche"
                my_toolstrip.Dock = DockStyle.Left
            Case Else   '"En haut"
                my_toolstrip.Dock = DockStyle.Top
        End Select

        ' A count of 0 returns with the strip already cleared, so the result is an empty toolbar.
        lReturnCode = GetPrivateProfileInt("toolstrip", "nbrs", 0, lpStr1)

        If lReturnCode = 0 Then
            Exit Sub
        End If

        Dim clef As String
        Dim fichier_ico As String
        Dim lValue As Long
        ' The upper bound is evaluated once when the loop starts, so reusing lReturnCode inside
        ' the body does not shorten the loop; nbrs = 3 visits strip00, strip01 and strip02.
        For lValue = 0 To lReturnCode - 1
            lpStr2 = VB.Space(255)
            ' Two-digit key: 7 gives "07", 12 gives "12", and 100 would give "100".
            clef = VB.Format(lValue, "00")
            lReturnCode = GetPrivateProfileString("strip" & clef, "type", "", lpStr2, 250, lpStr1)
            lpStr2 = VB.Left(lpStr2, CInt(lReturnCode))


            ' An empty or unknown type adds nothing, but its index is still consumed, so later
            ' sections keep their numbers.
            Select Case lpStr2
                Case "Separator"
                    ' In Ref mode separators are skipped entirely.
                    If l_param <> "Ref" Then  'les separateurs ne s'affichent pas en reference
                        Dim Tool_Separator As New ToolStripSeparator
                        my_toolstrip.Items.Add(Tool_Separator)
                    End If

                Case "DropDownButton"
                    Dim Tool_DropDownButton As New ToolStripDropDownButton

                    lpStr2 = VB.Space(255)
                    lReturnCode = GetPrivateProfileString("strip" & clef, "text", "", lpStr2, 250, lpStr1)
                    Tool_DropDownButton.Text = VB.Left(lpStr2, CInt(lReturnCode))

                    lpStr2 = VB.Space(255)
                    ' The default "error" is not normally an existing file, so Dir returns "" and
                    ' the button simply has no image.
                    lReturnCode = GetPrivateProfileString("strip" & clef, "ico", "error", lpStr2, 250, lpStr1)

                    ' Replace expands every ".\" occurrence, not only a leading one.
                    fichier_ico = Replace(VB.Left(lpStr2, CInt(lReturnCode)), ".\", chemin_fichier_init & "\tbtranscam\")
                    ' A file that exists but fails to load is logged and the button is kept
                    ' without an image.
                    Try
                        If VB.Dir(fichier_ico) <> "" Then
                            Tool_DropDownButton.Image = Image.FromFile(fichier_ico)
                        End If
                    Catch ex As Exception
                        Call interface_entree_generale_librairie.Log("Erreur au chargement de " & fichier_ico)
                    End Try

                    Tool_DropDownButton.TextImageRelation = TextImageRelation.ImageAboveText
                    ' The Tag temporarily stores the raw ico value from before the ".\" expansion,
                    ' so saving writes the relative form back.
                    Tool_DropDownButton.Tag = VB.Left(lpStr2, CInt(lReturnCode))


                    lpStr2 = VB.Space(255)
                    lReturnCode = GetPrivateProfileString("strip" & clef, "tooltip", "", lpStr2, 250, lpStr1)
                    Tool_DropDownButton.ToolTipText = VB.Left(lpStr2, CInt(lReturnCode))

                    ' In Ref mode text and tooltip are swapped: the tooltip takes the button text,
                    ' and the text takes the tooltip string still held in lpStr2.
                    Select Case l_param
                        Case "Def"
                        Case "Ref"
                            Tool_DropDownButton.ToolTipText = Tool_DropDownButton.Text
                            Tool_DropDownButton.Text = VB.Left(lpStr2, CInt(lReturnCode))
                            'en reference les textes des boutons sont affiches l'un au dessous de l'autre
                            Tool_DropDownButton.ImageAlign = ContentAlignment.MiddleLeft
                            Tool_DropDownButton.TextAlign = ContentAlignment.MiddleRight
                            Tool_DropDownButton.TextImageRelation = TextImageRelation.ImageBeforeText
                        Case Else
                            'les textes des boutons sont affiches l'un au dessous de l'autre
                            Select Case my_toolstrip.Dock
                                ' For vertical docking the image sits to the left of the text, so
                                ' labels stack one under another; horizontal docking keeps the
                                ' image above the text.
                                Case DockStyle.Left, DockStyle.Right
                                    Tool_DropDownButton.ImageAlign = ContentAlignment.MiddleLeft
                                    Tool_DropDownButton.TextAlign = ContentAlignment.MiddleRight
                                    Tool_DropDownButton.TextImageRelation = TextImageRelation.ImageBeforeText
                                Case Else
                            End Select

                    End Select

                    lpStr2 = VB.Space(255)
                    lReturnCode = GetPrivateProfileString("strip" & clef, "code", "", lpStr2, 250, lpStr1)
                    ' The Tag becomes "key,code,ico", for example "03,OPEN,.\open.ico";
                    ' save_toolbar splits on commas and reads parts 1 and 2, so code and ico must
                    ' be comma-free to round-trip.
                    Tool_DropDownButton.Tag = clef & "," & VB.Left(lpStr2, CInt(lReturnCode)) & "," & Tool_DropDownButton.Tag

                    lpStr0 = Tool_DropDownButton.Name

                    ' The text flag is re-read for each item and matches the value that set
                    ' checkbox1 above.
                    If GetPrivateProfileInt("toolbar", "text", 0, lpStr1) = 0 Then
                        Tool_DropDownButton.DisplayStyle = ToolStripItemDisplayStyle.Image
                    Else
                        Tool_DropDownButton.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    End If

                    Dim taille_items As Integer = 255
                    lpStr2 = VB.Space(taille_items)
                    lReturnCode = GetPrivateProfileString("strip" & clef, "items", "", lpStr2, taille_items, lpStr1)
                    ' When the value is truncated the call returns size minus 1, so the buffer
                    ' doubles from 255 to 510 to 1020 and so on until the whole list fits.
                    Do While lReturnCode >= taille_items - 1
                        taille_items = taille_items * 2
                        lpStr2 = VB.Space(taille_items)
                        lReturnCode = GetPrivateProfileString("strip" & clef, "items", "", lpStr2, taille_items, lpStr1)
                    Loop
                    Dim ListeDesItems As String()
                    Dim ItemDropDown
                    ListeDesItems = Split(VB.Left(lpStr2, CInt(lReturnCode)), ",")
                    ' Split of an empty string still yields one empty element, so the guard stops
                    ' a blank item from being added when the items key is missing.
                    If lReturnCode > 0 Then
                        For Each ItemDropDown In ListeDesItems
                            ' Each comma-separated piece becomes a plain text drop-down entry;
                            ' "A,B" gives two entries.
                            Tool_DropDownButton.DropDownItems.Add(ItemDropDown)
                        Next
                    End If

                    my_toolstrip.Items.Add(Tool_DropDownButton)


                ' Built the same way as the drop-down button, minus the items list.
                Case "Button"
                    Dim Tool_Button As New ToolStripButton

                    lpStr2 = VB.Space(255)
                    lReturnCode = GetPrivateProfileString("strip" & clef, "text", "", lpStr2, 250, lpStr1)
                    Tool_Button.Text = VB.Left(lpStr2, CInt(lReturnCode))

                    lpStr2 = VB.Space(255)
                    lReturnCode = GetPrivateProfileString("strip" & clef, "ico", "error", lpStr2, 250, lpStr1)

                    fichier_ico = Replace(VB.Left(lpStr2, CInt(lReturnCode)), ".\", chemin_fichier_init & "\tbtranscam\")
                    Try
                        If VB.Dir(fichier_ico) <> "" Then
                            Tool_Button.Image = Image.FromFile(fichier_ico)
                        End If
                    Catch ex As Exception
                        Call interface_entree_generale_librairie.Log("Erreur au chargement de " & fichier_ico)
                    End Try


                    Tool_Button.TextImageRelation = TextImageRelation.ImageAboveText
                    Tool_Button.Tag = VB.Left(lpStr2, CInt(lReturnCode))

                    lpStr2 = VB.Space(255)
                    lReturnCode = GetPrivateProfileString("strip" & clef, "tooltip", "", lpStr2, 250, lpStr1)
                    Tool_Button.ToolTipText = VB.Left(lpStr2, CInt(lReturnCode))

                    Select Case l_param
                        Case "Def"

                        Case "Ref"
                            Tool_Button.ToolTipText = Tool_Button.Text
                            Tool_Button.Text = VB.Left(lpStr2, CInt(lReturnCode))
                            'en reference les textes des boutons sont affiches l'un au dessous de l'autre
                            Tool_Button.ImageAlign = ContentAlignment.MiddleLeft
                            Tool_Button.TextAlign = ContentAlignment.MiddleRight
                            Tool_Button.TextImageRelation = TextImageRelation.ImageBeforeText
                        Case Else
                            'les textes des boutons sont affiches l'un au dessous de l'autre
                            Select Case my_toolstrip.Dock
                                Case DockStyle.Left, DockStyle.Right
                                    Tool_Button.ImageAlign = ContentAlignment.MiddleLeft
                                    Tool_Button.TextAlign = ContentAlignment.MiddleRight
                                    Tool_Button.TextImageRelation = TextImageRelation.ImageBeforeText
                                Case Else
                            End Select
                    End Select



                    lpStr2 = VB.Space(255)
                    lReturnCode = GetPrivateProfileString("strip" & clef, "code", "", lpStr2, 250, lpStr1)
                    ' Same "key,code,ico" Tag layout as for drop-down buttons, relied on by
                    ' save_toolbar.
                    Tool_Button.Tag = clef & "," & VB.Left(lpStr2, CInt(lReturnCode)) & "," & Tool_Button.Tag

                    If GetPrivateProfileInt("toolbar", "text", 0, lpStr1) = 0 Then
                        Tool_Button.DisplayStyle = ToolStripItemDisplayStyle.Image
                    Else
                        Tool_Button.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    End If

                    my_toolstrip.Items.Add(Tool_Button)

            End Select
        Next

    End Sub

    ''' <summary>
    ''' Always writes to the file named by the inifile key, never the Ref or Def files, and exits
    ''' without writing if that file is missing.
    ''' </summary>
    Sub save_toolbar(ByVal my_toolstrip As ToolStrip)

        Dim chemin_fichier_init As String = ""
        chemin_fichier_init = System.IO.Directory.GetCurrentDirectory()
        If VB.Dir(chemin_fichier_init & "\tbtranscam\fisim32.ini") = "" Then
            'cas ou certains postes ont des executables TCAM 6.1 ailleurs que dans C:\TC61
            chemin_fichier_init = Application.StartupPath
            If VB.Dir(chemin_fichier_init & "\tbtranscam\fisim32.ini") = "" Then
                Exit Sub
            End If
        End If
        Dim lpFichier As String = chemin_fichier_init & "\tbtranscam\fisim32.ini" 'stocke le nom du fichier des parametres
        Dim lpStr1 As String, lpStr2 As String, lReturnCode As Long

        lpStr1 = VB.Space(255) : lpStr2 = VB.Space(255)

        Dim i As Long
        Dim j As Integer = 0

        ' Store some data in the private INI file.
        lReturnCode = GetPrivateProfileString(g_lpApplicationName, "inifile", "", lpStr1, 250, lpFichier)
        lpStr1 = Replace(VB.Left(lpStr1, CInt(lReturnCode)), ".\", chemin_fichier_init & "\tbtranscam\")

        If VB.Dir(lpStr1) = "" Then
            Exit Sub
        End If

        ' The dialog values are stored as text; a position other than the four French labels
        ' reloads as top, and a size other than 32 or 48 reloads as 16.
        lReturnCode = WritePrivateProfileString("toolbar", "ImageSize", ToolStripButton_Dialog.ComboBox1.Text, lpStr1)
        lReturnCode = WritePrivateProfileString("toolbar", "position", ToolStripButton_Dialog.CBancrage.Text, lpStr1)
        ' The check state is written as a number; load_toolbar shows text only when that number is
        ' 1, that is, Checked.
        lReturnCode = WritePrivateProfileString("toolbar", "text", Trim(CStr(Val(ToolStripButton_Dialog.checkbox1.CheckState))), lpStr1)

        lpStr2 = VB.Space(255)
        Dim clef As String = VB.Format(i, "00")
        lReturnCode = GetPrivateProfileString("strip" & clef, "type", "", lpStr2, 250, lpStr1)
        lpStr2 = VB.Left(lpStr2, CInt(lReturnCode))

        ' l'enregistrement se fait car l'inversion de sens de lecture concerne l'affichage, l'enregistrement garde le meme ordre
        'carreau vertical = strip00..strip06 gauche / droite (image / texte), on garde ce sens meme si l'affichage a lieu dans l'ordre inverse
        'carreau horizontal = strip00..strip06 haut / bas,on garde ce sens meme si l'affichage se fait de bas en haut

        i = -1
        ' i starts at -1, so the first item is written to strip00; sections follow the Items order
        ' regardless of the docking side.
        For Each item As ToolStripItem In my_toolstrip.Items

            i += 1
            clef = VB.Format(i, "00")

            Dim t() As String
            ' Separators carry no Tag, and t is only indexed in the button branches.
            t = Split(item.Tag, ",")

            Dim typeButton As String
            Dim typeButton_Texte As String
            Dim typeButton_Ico As String
            Dim typeButton_ToolTip As String
            Dim typeButton_Code As String
            Dim typeButton_Items As String
            Dim avant_parametre_Clef As String

            ' The item kind is chosen by its full type name; any type other than these two goes
            ' through the Button branch and then needs a three-part Tag.
            Select Case item.GetType().ToString()
                Case "System.Windows.Forms.ToolStripSeparator"
                    typeButton = "Separator"
                    typeButton_Texte = ""
                    typeButton_Ico = ""
                    typeButton_ToolTip = ""
                    typeButton_Code = ""
                    typeButton_Items = ""
                    avant_parametre_Clef = "strip" & clef

                Case "System.Windows.Forms.ToolStripDropDownButton"
                    typeButton = "DropDownButton"
                    typeButton_Texte = item.Text
                    typeButton_Ico = t(2)
                    typeButton_ToolTip = item.ToolTipText
                    typeButton_Code = t(1)
                    avant_parametre_Clef = "strip" & clef
                    Dim Tool_DropDownButton As ToolStripDropDownButton = item
                    typeButton_Items = ""
                    ' Drop-down entry texts are joined with commas, the inverse of the Split in
                    ' load_toolbar, so an entry whose text contains a comma reloads as two
                    ' entries.
                    For j = 0 To Tool_DropDownButton.DropDownItems.Count - 1
                        If typeButton_Items <> "" Then
                            typeButton_Items = typeButton_Items & ","
                        End If
                        typeButton_Items = typeButton_Items & Tool_DropDownButton.DropDownItems.Item(j).Text
                    Next

                Case Else
                    typeButton = "Button"
                    typeButton_Texte = item.Text
                    typeButton_Ico = t(2)
                    typeButton_ToolTip = item.ToolTipText
                    typeButton_Code = t(1)
                    avant_parametre_Clef = "strip" & clef
                    typeButton_Items = ""
            End Select

            ' All six keys are written even for separators, with empty strings, so values left by
            ' an earlier item at the same index are overwritten.
            lReturnCode = WritePrivateProfileString(avant_parametre_Clef, "type", typeButton, lpStr1)
            lReturnCode = WritePrivateProfileString(avant_parametre_Clef, "text", typeButton_Texte, lpStr1)
            lReturnCode = WritePrivateProfileString(avant_parametre_Clef, "ico", typeButton_Ico, lpStr1)
            lReturnCode = WritePrivateProfileString(avant_parametre_Clef, "tooltip", typeButton_ToolTip, lpStr1)
            lReturnCode = WritePrivateProfileString(avant_parametre_Clef, "code", typeButton_Code, lpStr1)
            lReturnCode = WritePrivateProfileString(avant_parametre_Clef, "items", typeButton_Items, lpStr1)
        Next

        ' nbrs is written after the items; any higher-numbered sections left from a longer toolbar
        ' stay in the file but are never read, because loading stops at nbrs.
        lReturnCode = WritePrivateProfileString("toolstrip", "nbrs", CStr(my_toolstrip.Items.Count), lpStr1)

        ' Reloading with the default empty l_param reads the inifile key, so the sample strip is
        ' rebuilt from the file just written.
        load_toolbar(ToolStripButton_Dialog.ToolStripExemple)


    End Sub

End Module
