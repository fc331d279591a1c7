Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports TransCAM_Library.interface_entree_generale_librairie

Partial Module Transmit

#Region "Déclaration des variables propres au module Transmit.bas"
'Test related
#End Region

#Region "Traitement des fichiers complémentaires reçus"

  Public Sub TransTraiterTousFichiersConvention_BALconv()
    'Recherche de tous les fichiers complémentaires normés dans la boite
    'de réception des fichiers complémentaires (cela est en effet
    'indispensable car il arrive bien souvent qu'il reste des fichiers
    'n'ayant pas pu être traités lors des tours précédents car ceux-ci
    'n'avaient pas encore été livrés lors de l'appel à la banque (ou la
    'banque n'en a pas envoyé).
    '
    'Cette procédure se déclenche chaque fois qu'un fichier complémentaire
    'normé est reçu par TransCAM, mais également lorsque l'utilisateur
    'clique sur le bouton 'C' de la barre d'icônes dans FrmDemarrage.
    'Cela peut être nécessaire si un fichier remonté de la banque par
    'mail croise un fichier complémentaire : le fichier est alors
    'perdu. Il nous faut alors le remettre manuellement l'intégration
    'pour récupérer le fichier.
    '
    On Error Resume Next
    Dim tret As Integer
    Dim tcheminBAL As String
    Dim tcheminBALconv As String
    Dim tdirtcheminBAL() As String
    Dim tdirnbrtcheminBAL As Short
    Dim tdirtfichiersBALconv() As String
    Dim tdirnbrtfichiersBALconv As Short
    Dim tcarconv_nomfichier As String
    Dim ti As Integer
    'Je commence par récupérer le chemin de la BAL
    Cursor.Current = Cursors.WaitCursor
    tcheminBAL = New String(" ", 255)
    tret = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", tcheminBAL, 255, tcecini)
    tcheminBAL = Trim(Left(tcheminBAL, tret))
    ' Paths are concatenated directly below, so a trailing backslash is enforced.
    If Right(tcheminBAL, 1) <> "\" Then tcheminBAL = tcheminBAL & "\"
    'Et je récupère aussi le chemin de la boite d'entrée pour les conventions
    tcheminBALconv = New String(" ", 255)
    tret = GetPrivateProfileString("RSS", "balconvpath", "Conv\", tcheminBALconv, 255, tcecini)
    tcheminBALconv = Trim(Left(tcheminBALconv, tret))
    If Right(tcheminBALconv, 1) <> "\" Then tcheminBALconv = tcheminBALconv & "\"
    'Je vais maintenant lister tous les répertoires de la boite aux lettres
    tdirnbrtcheminBAL = 0
    ' The Directory attribute also returns plain files. The check below discards them, because
    ' they have no conventions subfolder.
    tcarconv_nomfichier = Dir(tcheminBAL & "*.*", FileAttribute.Directory)
    Do While Len(tcarconv_nomfichier) > 0
      If Left(tcarconv_nomfichier, 1) <> "." Then
        tdirnbrtcheminBAL = tdirnbrtcheminBAL + 1
        ' Both arrays are used from index 1, so slot 0 stays empty.
        ReDim Preserve tdirtcheminBAL(tdirnbrtcheminBAL)
        tdirtcheminBAL(tdirnbrtcheminBAL) = tcarconv_nomfichier
      End If
      tcarconv_nomfichier = Dir()
    Loop
    'Je vire les répertoires qui n'ont pas de sous-répertoire conv
    For ti = 1 To tdirnbrtcheminBAL
      If Dir(tcheminBAL & tdirtcheminBAL(ti) & "\" & tcheminBALconv, FileAttribute.Directory) = "" Then tdirtcheminBAL(ti) = ""
    Next ti
    'Je liste maintenant tous les fichiers présents dans tous les sous-répertoires
    'de la boite aux lettres
    tdirnbrtfichiersBALconv = 0
    For ti = 1 To tdirnbrtcheminBAL
      If Len(tdirtcheminBAL(ti)) > 0 Then
        tcarconv_nomfichier = Dir(tcheminBAL & tdirtcheminBAL(ti) & "\" & tcheminBALconv & "*.*", FileAttribute.Normal)
        Do While Len(tcarconv_nomfichier) > 0
          ' Imported files are renamed with ".old" below. This filter keeps them from being
          ' offered again.
          If UCase(Right(tcarconv_nomfichier, 3)) <> "OLD" Then
            tdirnbrtfichiersBALconv = tdirnbrtfichiersBALconv + 1
            ReDim Preserve tdirtfichiersBALconv(tdirnbrtfichiersBALconv)
            tdirtfichiersBALconv(tdirnbrtfichiersBALconv) = tcheminBAL & tdirtcheminBAL(ti) & "\" & tcheminBALconv & tcarconv_nomfichier
          End If
          tcarconv_nomfichier = Dir()
        Loop
      End If
    Next ti
    'Et si j'en ai trouvé, je les traite automatiquement
    If tdirnbrtfichiersBALconv > 0 Then
      ' The wait message is hidden before the modal question so it does not cover it.
      interface_librairie.montrerMessageAttente(False)
      If MsgBox("Des fichiers normés (Conventions complémentaires) sont en attente de traitement." & vbCrLf & vbCrLf & "Voulez-vous les traiter maintenant ?", vbYesNo + vbQuestion, "TransCAM") = vbYes Then
        For ti = 1 To tdirnbrtfichiersBALconv
          resultat_frmimptab = 0
          TransTraiterUnFichierConvention_BALconv(tdirtfichiersBALconv(ti))
          If resultat_frmimptab > 0 Then
            FileCopy(tdirtfichiersBALconv(ti), tdirtfichiersBALconv(ti) & ".old")
            Kill(tdirtfichiersBALconv(ti))
          End If
        Next ti
      Else
        ' Declining only adds every listed file to the waiting count. The files stay in place and
        ' are offered again on the next run.
        For ti = 1 To tdirnbrtfichiersBALconv
          trans_nbficenattentedansconv = trans_nbficenattentedansconv + 1
        Next ti
      End If
    End If
    Cursor.Current = Cursors.Default
  End Sub
  Public Sub TransTraiterUnFichierConvention_BALconv(ByRef fic As String)
    'Permet de récupérer toutes les informations contenues dans
    'un fichier de convention reçu par mail, et sauvegarde ces
    'informations dans la table en DAO.
    '
    Dim tracine As String
    Dim tdirectory As String
    Dim tnomfic As String
    Dim tconv As String
    Dim tDiffuse As String
    Dim tchamp() As String
    '-----
    Log("Traitement du fichier normé " & fic)
    '
    Try '2018-03-14
      DecomposerChemin(fic, tracine, tnomfic, tdirectory)
      ' Names starting with "CNV", or starting with neither C nor R, are classified by the field
      ' count of their first line. Other names are classified by their first letter.
      If Left$(UCase$(tnomfic), 3) = "CNV" Or (Left$(UCase$(tnomfic), 1) <> "C" And Left$(UCase$(tnomfic), 1) <> "R") Then
        '----- Ancienne format directionnel CNVaayymmjj.in des convention envoyées par YPTO
        FileOpen(222, fic, OpenMode.Input)
        Try
          tDiffuse = LineInput(222)
        Finally
          FileClose(222)
        End Try
        tchamp = Split(tDiffuse, ";")
        ' UBound is the field count minus one. So 22, 23, 18 or 19 fields mean conventions, and 10
        ' or 11 fields mean groupings.
        Select Case UBound(tchamp)
          Case 21, 22, 17, 18
            tconv = "C"
          Case 9, 10
            tconv = "R"
          Case Else
            tconv = " "
        End Select
      Else
        '----- Nouveau format omnidirectionnel CNVaaaammjj_hhmmss.in des convention envoyées par TPSNet
        tconv = Left$(UCase$(tnomfic), 1)
      End If
      '-----
      Select Case tconv
        Case "C"
          Log("Traitement du fichier normé de conventions : " & fic)
          interface_librairie.fenetre_importation_fichier_complementaire(fic, True)
          ' resultat_frmimptab is read after the import window closes. Only a positive value
          ' counts as imported; anything else counts as still waiting.
          If resultat_frmimptab > 0 Then
            trans_nbconvtraites = trans_nbconvtraites + 1
          Else
            trans_nbficenattentedansconv = trans_nbficenattentedansconv + 1
          End If
        Case "R"
          Log("Traitement du fichier normé de regroupements : " & fic)
          interface_librairie.fenetre_importation_fichier_complementaire(fic, False)
          If resultat_frmimptab > 0 Then
            trans_nbregrouptraites = trans_nbregrouptraites + 1
          Else
            trans_nbficenattentedansconv = trans_nbficenattentedansconv + 1
          End If
        Case Else
          MsgBox("La structure du fichier de convention complémentaire" & vbCrLf & fic & vbCrLf & "semble incorrecte (" & UBound(tchamp) + 1 & " champs)." & vbCrLf & vbCrLf & "Ce fichier va être ignoré.", vbInformation, "TransCAM")
          Log("La structure du fichier de convention complémentaire " & fic & " semble incorrecte (" & UBound(tchamp) + 1 & " champs). Ce fichier a été ignoré.")
          trans_nbficnormesrejetes = trans_nbficnormesrejetes + 1
      End Select
    Catch ex As Exception
      If ex.InnerException Is Nothing Then
        Log(ex.Message & " stack : " & vbCrLf & ex.StackTrace)
      Else
        Log(ex.Message & "->" & ex.InnerException.Message & vbCrLf & " stack : " & vbCrLf & ex.StackTrace)
      End If
    End Try
  End Sub
  Public Function TransTraiterUnFichierConvention_BALin(ByRef fic As String) As Boolean
    'Cette procédure enregistre dans la BAL de réception des fichiers
    'complémentaires (par exemple, ans le sous-répertoire \BAL\EOPF\CONV,
    'un fichier complémentaire transmis par mail par un organisme complémentaire.
    '
    On Error Resume Next
    trans_nbficnormesrecus = trans_nbficnormesrecus + 1
    Dim tret As Integer
    Dim tficBAL As String
    Dim tcheminBALin As String
    Dim tnomfic As String
    Dim tcheminBALconv As String
    Dim tcheminrcpt As String
    Dim tchaine As String
    Dim tchmp() As String
    Dim tnomfic_ori As String
    Dim temetteur As String
    Dim tcorrespondant As String
    '
    tficBAL = Left(fic, Len(fic) - 8) & "ETC" & Right(fic, 5)
    '----- Vérification que l'expéditeur est connu
    tchaine = New String(" ", 1024)
    ' The companion file's path swaps the 3 characters just before the last 5 for "ETC". For
    ' example, a name ending "3456.TXT" becomes one ending "ETC6.TXT". The sender and subject are
    ' read from that companion file.
    tret = GetPrivateProfileString("TransCAM", "Emetteur", "", tchaine, 1024, tficBAL)
    ' A True result means the incoming file needs no further handling. Here it is not copied to
    ' the mailbox, because no sender is recorded.
    If tret = 0 Then
      Return True
    End If
    '----- Recherche du mail de l'expéditeur
    temetteur = Left(tchaine, tret)
    tcorrespondant = ""
    tchmp = Split(temetteur, "@")
    If tchmp.Length > 1 Then
      '----- On récupère le côté droit du mail (à droite du @)
      tcorrespondant = tchmp(1)
      '----- On Valide en prenant ce qui se trouve avant le premier caractère qui n'est ni lettre, ni chiffre, ni point
      For ti As Integer = 0 To tcorrespondant.Length - 1
        If Not Char.IsLetter(tcorrespondant(ti)) And Not Char.IsDigit(tcorrespondant(ti)) And tcorrespondant(ti) <> "." Then
          tcorrespondant = Left(tcorrespondant, ti)
          Exit For
        End If
      Next ti
    End If
    '----- Recherche du sujet utilisé pour ces échanges
    tchaine = New String(" ", 1024)
    tret = GetPrivateProfileString("TransCAM", "Sujet", "", tchaine, 1024, tficBAL)
    ' Subjects shorter than 20 characters are dropped the same way, since the key below needs the
    ' 8 characters starting at position 11.
    If tret < 20 Then
      Return True
    End If
    tnomfic = Left(Mid(tchaine, 11), 8)
    '----- Rechercher les informations sur cet organisme
    tchaine = New String(" ", 1024)
    ' The trusted-sender list is keyed per organisation by those 8 subject characters. A missing
    ' key gives an empty list, but one fixed sender is always prepended to it.
    tret = GetPrivateProfileString("Conventions", "EmetteursDeConfiance" & tnomfic, "", tchaine, 1024, "fisisv32.ini")
    Dim tliste As String = Left(tchaine, tret)
    tliste = "diffusion@services.tpcomplementaire.fr," & tliste
    Dim tl As String = "," & Replace(tliste, " ", "") & ","
    ' The full sender is tried first, then the cleaned domain. Both must match a whole entry of
    ' the comma list; the domain may also match the domain part of a listed address.
    If InStr(tl, "," & temetteur & ",") = 0 Then
      If tcorrespondant.Length = 0 Or (InStr(tl, "," & tcorrespondant & ",") = 0 And InStr(tl, "@" & tcorrespondant & ",") = 0) Then
        '----- L'émetteur ne fait pas partie des émetteurs de confiance : on rapporte un message d'erreur
        '----- en demandant à l'utilisateur s'il souhaite que l'on garde ce fichier. (2008-02-14)
        Dim message As String = ""
        message &= "Vous avez reçu un fichier normé en provenance de" & vbCrLf
        message &= "l'organisme complémentaire '" & temetteur & "'." & vbCrLf
        message &= vbCrLf
        message &= "Ce fichier n'a pas été traité car vous n'avez pas déclaré " & vbCrLf
        message &= "cet émetteur dans la liste des émetteurs de confiance." & vbCrLf
        message &= vbCrLf
        message &= "(Voir les procédures de mise à jour des tables de conventions," & vbCrLf
        message &= "accessibles par le menu 'Paramètres/Tables/Conventions" & vbCrLf
        message &= "complémentaires et Mutuelles' pour plus de détail)" & vbCrLf
        message &= vbCrLf
        message &= "Voulez-vous conserver ce fichier pour le retraiter lors" & vbCrLf
        message &= "de votre prochaine télétransmission ?" & vbCrLf
        message &= vbCrLf
        If MsgBox(message, vbYesNo + vbQuestion, "TransCAM") = vbYes Then
          trans_nbficnormesnontraites = trans_nbficnormesnontraites + 1
          ' False leaves the file in place for the next transmission, as does a failed copy below.
          ' Every other outcome returns True.
          Return False
        Else
          Log("Rejet du fichier normé " & fic & " (l'émetteur ne fait pas partie de la liste des émetteurs de confiance)")
          trans_nbficnormesrejetes = trans_nbficnormesrejetes + 1
          Return True
        End If
      End If
    End If
    '----- Vérifier si le fichier existe déjà dans la BAL de réception des conventions complémentaires
    tchaine = New String(" ", 255)
    tret = GetPrivateProfileString("inbox", "balinpath", "In\", tchaine, 255, tcecini)
    tcheminBALin = Left(tchaine, tret)
    tchaine = New String(" ", 255)
    tret = GetPrivateProfileString("RSS", "balconvpath", "Conv\", tchaine, 255, tcecini)
    tcheminBALconv = Left(tchaine, tret)
    '
    tnomfic_ori = TransChercherNomOriginalCSV(tficBAL, "Type")
    If tnomfic_ori = "" Then tnomfic_ori = TransChercherNomOriginalCSV(tficBAL, "Disposition")
    If tnomfic_ori = "" Then tnomfic_ori = TransChercherNomOriginalCSV(tficBAL, "Contenu")
    tnomfic_ori = Replace(tnomfic_ori, """", "")
    tnomfic_ori = Mid(tnomfic_ori, InStrRev(Replace(tnomfic_ori, "/", "\"), "\") + 1)
    If tnomfic_ori = "" Then
      tcheminrcpt = Replace(fic, "\" & tcheminBALin, "\" & tcheminBALconv)
    Else
      ' The last 8 characters of the incoming path are replaced by the original name. The inbox
      ' folder segment is then swapped for the conventions one.
      tcheminrcpt = Left(fic, Len(fic) - 8) & tnomfic_ori
      tcheminrcpt = Replace(tcheminrcpt, "\" & tcheminBALin, "\" & tcheminBALconv)
    End If
    If Dir(tcheminrcpt, FileAttribute.Normal) <> "" Then
      '----- Le fichier complémentaire existe déjà dans la BAL : on previent l'utilisateur
      Dim message As String = ""
      message &= "Vous avez reçu le fichier '" & tnomfic_ori & "'" & vbCrLf
      message &= "en provenance de l'organisme complémentaire" & vbCrLf
      message &= "'" & temetteur & "'." & vbCrLf
      message &= vbCrLf
      message &= "Ce fichier existe déjà sur votre système." & vbCrLf
      message &= vbCrLf
      message &= "Voulez-vous remplacer le fichier existant par ce nouveau fichier ?" & vbCrLf
      message &= vbCrLf
      If MsgBox(message, vbYesNo + vbQuestion, "TransCAM") = vbNo Then
        Log("Rejet du fichier normé " & fic & " (l'utilisateur n'a pas confirmé le remplacement)")
        trans_nbficnormesnontraites = trans_nbficnormesnontraites + 1
        Return True
      End If
    End If
    '----- On enregistre le fichier dans la BAL de réception des conventions complémentaires
    Err.Clear()
    FileCopy(fic, tcheminrcpt)
    If Err.Number <> 0 Then
      Log("Echec de la copie du fichier normé " & fic & " vers " & tcheminrcpt & " : " & Err.Description)
      Return False
    End If
    Log("Réception du fichier normé " & fic)
    Return True
  End Function
  Private Function TransChercherNomOriginalCSV(ByRef id As String, ByRef section As String) As String
    ' Any runtime error, including a position too large for Short, yields "". The caller then
    ' falls back to the Type/Disposition/Contenu chain.
    On Error GoTo TCNO_err
    Dim tret As Integer
    Dim tsubj As String = New String(" ", 255)
    tret = GetPrivateProfileString("TransCAM", section, "", tsubj, 255, id)
    tsubj = Left(tsubj, tret)
    Dim tf As Short = InStr(tsubj.ToLower, ".csv")
    If tf = 0 Then Return ""
    Dim ti As Short = tf + 1
    tf = tf + 3 'Longueur de l'extention
    Dim tcar As String
    ' The loop walks back from the start of the first ".csv" to a space, ";", ":" or "=". For
    ' example, "name=CONVMUT.csv" returns "CONVMUT.csv". A name with no such delimiter before it
    ' returns "".
    Do
      ti = ti - 1
      tcar = Mid$(tsubj, ti, 1)
    Loop While (ti > 0 And tcar <> " " And tcar <> ";" And tcar <> ":" And tcar <> "=")
    If ti > 0 Then
      Return Trim(Mid$(tsubj, ti + 1, tf - ti))
    Else
      Return ""
    End If
TCNO_err:
    Return ""
  End Function
  Public Function TransRecupAdressDest(ByRef pReg As String, ByRef pOrgaDest As String) As String
    ' A nonzero RSStest sends everything to RSScentretest instead of pOrgaDest. In that mode,
    ' regime "08" is addressed as "01".
    If RSStest <> 0 Then
      If pReg = "08" Then
        TransRecupAdressDest = "01" & RSScentretest & "@" & RSScentretest & ".01." & domainedefaut
      Else
        TransRecupAdressDest = pReg & RSScentretest & "@" & RSScentretest & "." & pReg & "." & domainedefaut
      End If
    Else
      TransRecupAdressDest = pReg & pOrgaDest & "@" & pOrgaDest & "." & pReg & "." & domainedefaut
    End If
  End Function


#End Region

End Module
