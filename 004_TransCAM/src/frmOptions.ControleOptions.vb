' Checks the values typed on the options form before they are accepted. controle_options tests the
' fields in a fixed order and stops at the first failure, shows a message box and returns False;
' it returns True only when every check passes. It may also rewrite the montantPAV box and write
' two INI entries into the bank-link file. ControleCaissePraticien is its helper for the fund
' number. Option Compare Text makes string equality and InStr case-insensitive.
Option Compare Text

Partial Friend Class frmOptions
    Inherits System.Windows.Forms.Form

    '==========================================================================================                        
    ' Fonction ControleCaissePraticien : contrôle la construction du no CFE du praticien
    '==========================================================================================
    Function ControleCaissePraticien(ByRef no As String) As Boolean

        ' Valid means numeric, non-zero and exactly three characters. The "e" test is needed
        ' because IsNumeric accepts exponent notation: "1e2" is numeric and three long but is
        ' rejected here. "012" passes, and "000" fails because Val gives 0.
        If Not IsNumeric(no) Or Val(no) = 0 Or Not Len(no) = 3 Or InStr(1, no, "e", CompareMethod.Text) <> 0 Then
            Return False
        Else : Return True
        End If

    End Function

    '===============================================================================
    Function controle_options() As Boolean
    '    'Procedure qui verifie le bien fondé des options saisies
    '===============================================================================
        Dim res As MsgBoxResult
        Dim fichier As String
        Dim chemin As String

        ' Whichever button the user clicks, the result is ignored and the function returns False.
        If Not IsNumeric(depass.Text) Then
            res = MsgBox("Entrez un montant numerique pour le dépassement", MsgBoxStyle.OkCancel)
            Return False
        ElseIf Val(depass.Text) > 999999 Then
            res = MsgBox("Montant de dépassement trop élévé", MsgBoxStyle.OkCancel)
            Return False
        End If

        If Not Text1.Text = "" Then
            ' From here on, runtime errors are recorded in Err instead of being raised. A
            ' malformed path given to Dir therefore shows up as a non-zero Err.Number.
            On Error Resume Next
            fichier = Dir(Text1.Text, FileAttribute.Normal)
            If Err.Number Then
                res = MsgBox("Le fichier de lien banque est invalide.", MsgBoxStyle.Exclamation, "TransCAM")
                Return False
            Else
                ' An empty Dir result means the file is missing. Creation is offered only when the
                ' path does not end in MDB.
                If fichier = "" Then
                    If Not Strings.Right(UCase(Text1.Text), 3) = "MDB" Then
                        res = MsgBox("Le fichier de lien banques Ag2035 n'existe pas ... Voulez-vous le créer ?", MsgBoxStyle.YesNo)
                        If res = MsgBoxResult.Yes Then
                            ' The last ten characters, taken to be the file name, are replaced
                            ' with the index name. For example, "D:\X\ABCDEF.INI" becomes
                            ' "D:\X\AGFRUB.CDX". That path is then written as MDX1 under the
                            ' FoxPro 2.0 section of the file named in Text1.
                            chemin = Strings.Left(Text1.Text, Len(Text1.Text) - 10) + "AGFRUB.CDX"
                            res = DeclareCS32.WritePrivateProfileString("FoxPro 2.0", "MDX1", chemin, Me.Text1.Text())
                            chemin = Strings.Left(Text1.Text, Len(Text1.Text) - 10) + "AGFSYS.CDX"
                            res = DeclareCS32.WritePrivateProfileString("FoxPro 2.0", "MDX2", chemin, Me.Text1.Text())
                        Else
                            MsgBox("Vous devrez le créer avant la prochaine utilisation de Transcam")
                        End If
                    End If
                End If
            End If
        End If


        '----------Controle le numéro de la caisse-----------------------------------
        If Not ControleCaissePraticien(nocaiss.Text) Then
            res = MsgBox("Le numéro de caisse est invalide", MsgBoxStyle.Exclamation, "TransCAM")
            Return False
        End If

        ' The amount passes through the library's point-to-comma helper. If the result is numeric,
        ' the box is rewritten with two decimals before the check below runs.
        If IsNumeric(TransCAM_Library.interface_entree_generale_librairie.MontantPoint2Virgule(montantPAV.Text)) Then
            montantPAV.Text = CDbl(TransCAM_Library.interface_entree_generale_librairie.MontantPoint2Virgule(montantPAV.Text)).ToString("0.00")
        End If

        '----------Contrôle du montant de la participation assuré en ville-------------
        If Not montantPAV.Text = "" Then
            If Not IsNumeric(montantPAV.Text) Then
                res = MsgBox("Le montant Participation Assuré en ville est invalide", MsgBoxStyle.Exclamation, "TransCAM")
                Return False
            End If
        End If
        '----------Controle validité saisie plafond ss-------------------------------
        If Not IsNumeric(PMSS.Text) Or InStr(PMSS.Text, ",") Or InStr(PMSS.Text, ".") Then
            ' The ceiling must be a whole number of cents, so any comma or period is rejected.
            ' "1500" passes and "15.00" fails.
            MsgBox("Saisie du Plafond Mensuel de la Sécurité Sociale incorrecte. " _
                       & "Vous devez saisir le montant en centimes d'Euros.")
            Return False
        End If

        '----------Controle du nombre de lignes de saisie-------------------------------
        If Val(nbsaisie.Text) < 1 Or Val(nbsaisie.Text) > 20 Then
            ' Val returns 0 for non-numeric text, so an empty or text entry also fails this range
            ' check.
            res = MsgBox("Le nombre de lignes de saisie doit être compris entre 1 et 20.", MsgBoxStyle.Exclamation, "TransCAM")
            Return False
        End If

        '----------Contrôle du numéro de contrat AME-----------------------------------
        If Len(nocontratAME.Text) < 8 Then
            ' Only the length is checked here, with eight characters as the minimum; the content
            ' is not tested.
            res = MsgBox("Le numéro de contrat AME est invalide", MsgBoxStyle.Exclamation, "TransCAM")
            Return False
        End If

        ' A floppy drive is refused as the backup target, whether given as "A:" or after a "/F "
        ' prefix.
        If Passauver.CheckState = CheckState.Unchecked Then
            If UCase(Strings.Left(Text17.Text, 2)) = "A:" Then
                res = MsgBox("La sauvegarde ne peut être effectuée sur A:", MsgBoxStyle.Exclamation, "TransCAM")
                Return False
            ElseIf UCase(Strings.Left(Text17.Text, 5)) = "/F A:" Then
                res = MsgBox("La sauvegarde ne peut être effectuée sur A: Indiquez une unité valide", MsgBoxStyle.Exclamation, "TransCAM")
                Return False
            End If
        End If

        If Me.pascompressfc.Checked Then
            If Me.Text17.Text = "" Then
                res = MsgBox("Entrez un dossier de destination pour la sauvegarde", MsgBoxStyle.Exclamation, "TransCAM")
                Return False
            End If
            ' Robocopy is looked for first in the application folder. The Windows folders are
            ' searched only when the application runs from drive C:, so elsewhere no warning
            ' appears. Answering Yes keeps the option.
            If Dir(My.Application.Info.DirectoryPath + "\robocopy.exe") = "" Then
                If UCase(Strings.Left(My.Application.Info.DirectoryPath, 2)) = "C:" Then
                    If Dir("c:\windows\robocopy.exe") = "" And Dir("c:\windows\System32\robocopy.exe") = "" And Dir("c:\windows\SysWOW64\robocopy.exe") = "" Then
                        res = MsgBox("Attention vous devez disposer du programme robocopy pour choisir cette option de sauvegarde" & vbCrLf &
                           "Confirmez-vous votre choix?", MsgBoxStyle.YesNo)
                        If res = MsgBoxResult.No Then
                            Return False
                        End If
                    End If
                End If
            End If
        End If


        If Me.CheckBoxOM.Checked = True Then
            ' An index of -1 means no overseas tariff has been chosen in the list.
            If Me.ComboOM.SelectedIndex = -1 Then
                res = MsgBox("Tarifs Outre-mer : choisissez un tarif dans la liste", MsgBoxStyle.Exclamation, "TransCAM")
                Return False
            End If

        End If
        Return True

    End Function

End Class
