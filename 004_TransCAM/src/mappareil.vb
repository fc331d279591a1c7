' Validates the device entry form fapprad before a device is saved, and returns True only when
' every check passes. The checks run in a fixed order, and the first failure shows a message and
' returns False, so only one problem is reported at a time. The flag appnouveau adds a
' duplicate-name check for new devices. The discipline field decides whether the class or power,
' zone, treatment mode and installation date are checked at all.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Module mappareil
    ''' <summary>
    ''' When True, controleappareil rejects a name that the library reports as already existing.
    ''' </summary>
    Public appnouveau As Boolean 'donne le type de mode de modif/nouveau/lecture

    Function controleappareil() As Boolean
        Dim cpt As Integer
        If fapprad.libelle.Text = "" Then
            MsgBox("Champ nom de l'appareil invalide")
            ' Assigning 0 to the Boolean result gives False.
            controleappareil = 0
            Exit Function
        End If
        If appnouveau Then
            If TransCAM_Library.Interface_entree_librairie.appareilExiste(fapprad.libelle.Text) Then
                MsgBox("Cet appareil a déjà été créé")
                controleappareil = 0
                Exit Function
            End If
        End If
        If fapprad.identification.Text = "" Then
            MsgBox("Identification de l'appareil invalide")
            controleappareil = 0
            Exit Function
        End If
        ' IsNumeric accepts separator characters, so a value such as 12.5 passes here and is
        ' rejected by the loop below.
        If Not IsNumeric(fapprad.identification.Text) Then
            MsgBox("Identification de l'appareil invalide (champ numérique)")
            controleappareil = 0
            Exit Function
        End If
        For cpt = 1 To Len(fapprad.identification.Text)
            If Mid(fapprad.identification.Text, cpt, 1) = "/" Or Mid(fapprad.identification.Text, cpt, 1) = "." Or Mid(fapprad.identification.Text, cpt, 1) = "," Then
                MsgBox("Identification appareil invalide (pas de / ni de , ni de . dans le numéro)")
                controleappareil = 0
                Exit Function
            End If
        Next cpt
        ' An empty discipline is allowed and skips every later check, so the function returns True
        ' as soon as this check passes.
        If fapprad.discipline.Text <> "035" And fapprad.discipline.Text <> "753" And fapprad.discipline.Text <> "" Then
            MsgBox("Champ discipline invalide (indiquer 035 ou 753 ou vide)")
            controleappareil = 0
            Exit Function
        End If
        If fapprad.discipline.Text = "035" Or fapprad.discipline.Text = "753" Then
            If Not IsNumeric(fapprad.Puissance.Text) Then
                MsgBox("Champ classe/puissance invalide (doit être numérique)")
                controleappareil = 0
                Exit Function
            End If
            If fapprad.discipline.Text = "035" Then
                ' Val reads the number from the text. For example, 7 fails, while 2.5 passes the
                ' IsNumeric check above and lies between 1 and 6, so it is accepted.
                If Val(fapprad.Puissance.Text) < 1 Or Val(fapprad.Puissance.Text) > 6 Then
                    MsgBox("Champ classe invalide (doit être compris entre 1 et 6)")
                    controleappareil = 0
                    Exit Function
                End If
            End If
            ' Under Option Compare Text, lowercase entries such as paris or rp also pass.
            If fapprad.zoneimplantation.Text <> "PARIS" And fapprad.zoneimplantation.Text <> "RP" And fapprad.zoneimplantation.Text <> "PROVINCE" Then
                MsgBox("Zone d'implantation invalide (indiquer PARIS, RP ou PROVINCE)")
                controleappareil = 0
                Exit Function
            End If
            If fapprad.modetraitement.Text <> "19" Then
                MsgBox("Champ mode de traitement invalide (indiquer 19)")
                controleappareil = 0
                Exit Function
            End If
            If Not IsDate(fapprad.Dateinstallation.Text) Then
                MsgBox("Date d'installation invalide")
                controleappareil = False
                Exit Function
            End If
            ' Now includes the time of day, so a date entered without a time counts as midnight
            ' and today's date passes, while any later day fails.
            If CDate(fapprad.Dateinstallation.Text) > Now Then
                MsgBox("Date d'installation invalide")
                controleappareil = False
                Exit Function
            End If
        End If
        Return True
    End Function
End Module
