' Keeps a local Access (DAO) index of the CCAM referential and wraps lookups against the
' referential library reached through the FISISV_SRT functions. CCAM_Init opens the database once
' into the shared CCAM_db, and everything else that touches CCAM_db needs it. CCAM_Indexation
' compares the library's version with the versions stored in ccam_parametres and, when they
' differ, rebuilds the act, tree and keyword tables through the shared CCAM_acte and CCAM_arbo
' recordsets. Most lookups follow one sequence: begin an input zone, append one or more GroupeSV
' groups, call ConsulterDonnee with a data code and a yyyymmdd date, then read numbered results
' with RecupStruct into a GroupeSV to pick out fields. Practitioner settings are loaded from and
' stored to CCAM_InfosPraticien, and dernierIdPS carries the last stored IdPS between calls.
Imports DAO
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms

Public Module CCAMmod
    ''' <summary>
    ''' Practitioner settings as held in the CCAM_InfosPraticien table. The attributes declare
    ''' widths of 1, 8, 1 and 3 characters for VB file I/O and marshalling, but plain .NET
    ''' assignment does not enforce them, so callers truncate where needed (IdentificationPS is cut
    ''' with Left(...,8) when loaded from the praticien table).
    ''' </summary>
    Public Structure CCAM_InfosPraticien
        Public IdPS As Integer
        Public NomPrenom As String
        Public specialite As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
          Public codeconvention As String
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
          Public IdentificationPS As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
          Public CleIdentificationPS As String
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
          Public CaisseExecutant As String
        Public OptionParDefaut As Short
        Public CadreRecherche As Short
        Public NombreMinimumLettres As Short
        Public DefautActivite As String
        Public DefautPhase As String
    End Structure

    ''' <summary>
    ''' Shared database handle. CCAM_Init sets it once and returns at once on later calls, so every
    ''' function here that uses CCAM_db expects CCAM_Init to have succeeded first.
    ''' </summary>
    Public CCAM_db As Database
    ''' <summary>
    ''' Set only after the database opened without error.
    ''' </summary>
    Public CCAM_ini As String
    ''' <summary>
    ''' Open only while CCAM_Indexation runs: CCAM_CreerActe and CCAM_CreerArborescence search and
    ''' append through these two recordsets, so they must be opened before those helpers are called.
    ''' Both are closed at the end of the rebuild or at ABANDON.
    ''' </summary>
    Public CCAM_acte As Recordset
    Public CCAM_arbo As Recordset
    ''' <summary>
    ''' Sizes of the space-filled strings handed to FISISV_RecupStruct; the string is pre-filled to
    ''' this length so that the call has room to write into it.
    ''' </summary>
    Public Const CCAM_TAILLE_BUFFER_LISTE_ACTE As Integer = 100000, _
                 CCAM_TAILLE_BUFFER_LISTE_MC As Integer = 100000, _
                 CCAM_TAILLE_BUFFER_LECTURE_ACTE As Short = 20000, _
                 CCAM_TAILLE_BUFFER_LECTURE_NOTES As Short = 30000, _
                 CCAM_TITRE As String = "Gestion de la CCAM"

    ''' <summary>
    ''' Returns True when the index is already current, when the user declines the rebuild, or when
    ''' the rebuild completes. It returns False when the library cannot load, when a library call
    ''' fails, or on a runtime error. bForcerReindexation skips both the version comparison and the
    ''' prompt; bAvecFenetre shows a CCAMreindex progress window.
    ''' </summary>
    Public Function CCAM_Indexation(ByVal bForcerReindexation As Boolean, ByVal bAvecFenetre As Boolean) As Boolean
        Dim i As Integer, j As Integer, buffer As String
        Dim avant_dernier As New GroupeSV, structure_combo As New GroupeSV, arbo As New GroupeSV, racine As New GroupeSV, versions As New GroupeSV
        Dim blanc255 As String = Space(255)
        Dim idcourante As Integer
        Dim libtmp As String, libtmp2 As String, notetmp As String
        Dim VersionReferentielLocale As String
        Dim VersionsccamLocale As String
        Dim DateModificationLocale As String
        Dim ComboVersionReferentiel As String, ComboVersion As String, ComboDateModification As String
        Dim laMessage As CCAMreindex = Nothing
        Dim acte As GroupeSV, mc As Recordset, ifin As Integer

        ' Until the rebuild starts, runtime errors go straight to ERREUR1, which only shows the
        ' message, since no progress window exists yet.
        On Error GoTo ERREUR1

        ' Chargement de la librairie CCAM
        i = FISISV_SRT_LireVersion()
        ' This return value gets its own explanatory message and is handled before it reaches
        ' TrapSSVError.
        If i = &HDF00 Then
            MsgBox("Erreur SESAM Vitale DF00 : Impossible de charger le référentiel CCAM" & vbCrLf & vbCrLf & "Causes possibles : " & vbCrLf & vbCrLf & "- Le référentiel CCAM (table_v2.srt) a été mis à jour sur votre ordinateur et le fichier des modifications (modrefv2.srt) n'est plus compatible. Ce fichier doit être supprimé." & vbCrLf & vbCrLf & "- Le référentiel CCAM n'est pas installé correctement." & vbCrLf & vbCrLf, MsgBoxStyle.Critical, CCAM_TITRE)
            Cursor.Current = Cursors.Default
            Return False
        End If
        ' As throughout this module, a nonzero result from TrapSSVError is treated as failure.
        If TrapSSVError(i, -1, "") <> 0 Then
            Cursor.Current = Cursors.Default
            Return False
        End If

        ' Détermination de la version courante du référentiel
        buffer = New String(" ", 500)
        ' The version group's field 0, 1 and 2 are the referential version, the CCAM version and
        ' the modification date, the same order CCAM_AffichageVersionReferentiel labels.
        i = FISISV_RecupStruct(0, buffer, 500)
        If i < 0 Then TrapSSVError(i, -1, "")
        versions.Buffer = buffer
        VersionReferentielLocale = versions.Champ(0)
        VersionsccamLocale = versions.Champ(1)
        DateModificationLocale = versions.Champ(2)

        If Not bForcerReindexation Then

            ' Vérification de l'indexation
            ComboVersionReferentiel = CCAM_LireParametre("VersionReferentiel")
            ComboVersion = CCAM_LireParametre("VersionCCAM")
            ComboDateModification = CCAM_LireParametre("DateModification")
            ' Only the referential version and the CCAM version are compared; the modification
            ' date is rewritten after a rebuild but does not by itself trigger one.
            If VersionReferentielLocale = ComboVersionReferentiel And VersionsccamLocale = ComboVersion Then Return True ' pas besoin de réindexer 

            ' Proposition de démarrage de la réindexation
            If MsgBox("Le référentiel CCAM a été mis à jour sur votre ordinateur." & vbCrLf & "TransCAM doit procéder à une réindexation de la base de données CCAM." & vbCrLf & "Ce traitement peut durer de 1 à 5 minutes selon la puissance de votre ordinateur." & vbCrLf & vbCrLf & "Voulez-vous démarrer l'indexation maintenant ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, CCAM_TITRE) = MsgBoxResult.No Then Return True

        End If

        Cursor.Current = Cursors.WaitCursor
        If bAvecFenetre Then
            laMessage = New CCAMreindex
            laMessage.Show()
            laMessage.Label1.Text = "Préparation de l'indexation..."
            ' The progress window is placed 20 pixels right of and below parentRect.
            laMessage.Left = parentRect.Left + 20
            laMessage.Top = parentRect.Top + 20
            laMessage.Activate()
        End If
        ' DoEvents lets the window paint; the wait cursor is set again afterwards because
        ' processing messages lets controls restore their own cursor.
        System.Windows.Forms.Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        '  L'indexation est lancée
        ' ------------------------
        ' On supprime temporairement les informations de version du référentiel qui ont été enregistrées dans la table des paramètres afin de forcer la réindexation en cas de plantage pendant le processus d'indexation
        On Error GoTo ERREUR0
        ' From here on, the stored versions are empty, so they match nothing the library reports
        ' until the final writes succeed.
        i = CCAM_EcrireParametre("VersionReferentiel", "")
        i = CCAM_EcrireParametre("VersionCCAM", "")
        i = CCAM_EcrireParametre("DateModification", "")

        ' La table Arborescence et acte sont vidés
        CCAM_db.Execute("delete from CCAM_Arborescence")
        CCAM_db.Execute("delete from CCAM_Acte")

        ' Les recordsets permettant de manipuler ces tables sont créés
        CCAM_arbo = CCAM_db.OpenRecordset("select * from CCAM_Arborescence")
        CCAM_acte = CCAM_db.OpenRecordset("select * from CCAM_Acte")

        ' Récupération des actes
        i = FISISV_SRT_RechercherParFiltre("")
        If TrapSSVError(i, -1, "") <> 0 Then GoTo ABANDON
        buffer = New String(" ", CCAM_TAILLE_BUFFER_LISTE_ACTE)
        i = FISISV_RecupStruct(0, buffer, CCAM_TAILLE_BUFFER_LISTE_ACTE)
        If i < 0 Then TrapSSVError(i, -1, "")
        avant_dernier.Buffer = buffer
        buffer = ""

        If bAvecFenetre Then
            laMessage.Gauge1.Minimum = 0
            ' CShort overflows above 32767; the resulting runtime error would go to ERREUR0.
            laMessage.Gauge1.Maximum = CShort(avant_dernier.Champ(0))
            laMessage.Label1.Text = ""
        End If
        System.Windows.Forms.Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        ' One type-3100 group with a single field is reused for every act; only its field 0 is
        ' replaced on each pass.
        structure_combo.SupprimerChamps()
        structure_combo.TypeDeGroupe = 3100
        structure_combo.AjouterChamp("")

        For j = 1 To CInt(avant_dernier.Champ(0))
            If bAvecFenetre Then
                laMessage.Gauge1.Value = j
                laMessage.Label1.Text = "Indexation de la CCAM en cours, acte " & laMessage.Gauge1.Value & "/" & laMessage.Gauge1.Maximum
                laMessage.Activate()
            End If
            System.Windows.Forms.Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor

            ' Each act needs its own input zone: CommencerZoneEntree resets it, the group carrying
            ' the act code is appended, and only then can CCAM-16a be consulted for today's date.
            structure_combo.Champ(0) = avant_dernier.Champ(j)
            i = FISISV_SRT_CommencerZoneEntree()
            If TrapSSVError(i, -1, "") <> 0 Then GoTo ABANDON
            i = FISISV_SRT_CompleterZoneEntree(structure_combo.Buffer, structure_combo.Taillebuffer)
            If TrapSSVError(i, -1, "") <> 0 Then GoTo ABANDON
            i = FISISV_SRT_ConsulterDonnee("CCAM-16a", VB6.Format(Now, "yyyymmdd"))
            ' An act whose CCAM-16a lookup returns &HD003 is skipped silently and gets no
            ' CCAM_Acte row; any other result goes through TrapSSVError.
            If i <> &HD003 Then
                ' Le référentiel récupéré correctement, on continue
                ' --------------------------------------------------
                If TrapSSVError(i, -1, "") <> 0 Then GoTo ABANDON
                buffer = New String(" ", CCAM_TAILLE_BUFFER_LECTURE_ACTE)
                i = FISISV_RecupStruct(0, buffer, CCAM_TAILLE_BUFFER_LECTURE_ACTE)
                If i < 0 Then TrapSSVError(i, -1, "")
                arbo.Buffer = buffer
                ' On a la longue arborescence...
                ' On décompose l'arborescence des notes
                idcourante = CCAM_CreerArborescence(arbo, 1)
                ' On récupère le libellé court
                i = FISISV_SRT_ConsulterDonnee("CCAM-7", VB6.Format(Now, "yyyymmdd"))
                If TrapSSVError(i, -1, "") <> 0 Then GoTo ABANDON
                buffer = New String(" ", CCAM_TAILLE_BUFFER_LECTURE_ACTE)
                i = FISISV_RecupStruct(0, buffer, CCAM_TAILLE_BUFFER_LECTURE_ACTE)
                If i < 0 Then TrapSSVError(i, -1, "")
                racine.Buffer = buffer
                ' The short label is cut at 70 characters.
                libtmp = Left(racine.Champ(0), 70) ' on limite le libellé court à 70 lettres
                ' On récupère le libellé long
                i = FISISV_SRT_ConsulterDonnee("CCAM-8", VB6.Format(Now, "yyyymmdd"))
                If TrapSSVError(i, -1, "") <> 0 Then GoTo ABANDON
                buffer = New String(" ", CCAM_TAILLE_BUFFER_LECTURE_ACTE)
                i = FISISV_RecupStruct(0, buffer, CCAM_TAILLE_BUFFER_LECTURE_ACTE)
                If i < 0 Then TrapSSVError(i, -1, "")
                racine.Buffer = buffer
                libtmp2 = racine.Champ(0)
                ' On récupère le contenu de la note
                i = FISISV_SRT_ConsulterDonnee("CCAM-11", VB6.Format(Now, "yyyymmdd"))
                If TrapSSVError(i, -1, "") <> 0 Then GoTo ABANDON
                ' Notes get the larger 30000-character buffer, while labels use 20000.
                buffer = New String(" ", CCAM_TAILLE_BUFFER_LECTURE_NOTES)
                i = FISISV_RecupStruct(0, buffer, CCAM_TAILLE_BUFFER_LECTURE_NOTES)
                If i < 0 Then TrapSSVError(i, -1, "")
                racine.Buffer = buffer
                notetmp = racine.Champ(0)
                ' On crée l'enregistrement
                CCAM_CreerActe(avant_dernier.Champ(j), libtmp, libtmp2, notetmp, idcourante)
            End If
        Next

        ' Récupération des Mots-Clés
        acte = New GroupeSV
        i = FISISV_SRT_CommencerZoneEntree()
        If TrapSSVError(i, -1, "") <> 0 Then GoTo ABANDON
        acte.SupprimerChamps()
        i = FISISV_SRT_ConsulterDonnee("TB21-1", VB6.Format(Now, "yyyymmdd"))
        If TrapSSVError(i, -1, "") <> 0 Then GoTo ABANDON
        blanc255 = New String(" ", CCAM_TAILLE_BUFFER_LISTE_MC)
        ' The RecupStruct result is not checked here; whatever lands in the buffer is parsed.
        i = FISISV_RecupStruct(0, blanc255, CCAM_TAILLE_BUFFER_LISTE_MC)
        acte.Buffer = blanc255
        If bAvecFenetre Then
            laMessage.Label1.Text = "Indexation de la CCAM en cours, récupération de la liste des mots-clés"
            laMessage.Activate()
            System.Windows.Forms.Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor
        End If

        ' The keyword table is rebuilt from scratch on every indexation.
        CCAM_db.Execute("delete from CCAM_MotsCles")
        mc = CCAM_db.OpenRecordset("select * from CCAM_MotsCles")
        ' Field 0 is skipped; fields 1 through NombreDeChamps - 1 each become one row, cut to 50
        ' characters.
        For ifin = 1 To acte.NombreDeChamps - 1
            mc.AddNew()
            mc.Fields("mc").Value = Left(acte.Champ(ifin), 50)
            mc.Update()
        Next
        mc.Close()

        ' The versions are written back only after all three tables are rebuilt; an interrupted
        ' run leaves them blank, which makes the next call offer a rebuild.
        i = CCAM_EcrireParametre("VersionReferentiel", VersionReferentielLocale)
        i = CCAM_EcrireParametre("VersionCCAM", VersionsccamLocale) ' Rédaction de la version de la base CCAM en cours
        i = CCAM_EcrireParametre("DateModification", DateModificationLocale) ' Rédaction de la date de modif en cours

        If bAvecFenetre Then
            laMessage.Close()
        End If
        CCAM_arbo.Close()
        CCAM_acte.Close()
        Cursor.Current = Cursors.Default
        Return True

' A failed SESAM-Vitale call closes the progress window and the recordsets and returns False.
ABANDON:
        ' The stored version parameters stay blank on this path, so the next non-forced call sees
        ' a mismatch and offers the rebuild again.
        If bAvecFenetre Then laMessage.Close()
        CCAM_arbo.Close()
        CCAM_acte.Close()
        Cursor.Current = Cursors.Default
        Return False

' ERREUR0 closes the progress window and then falls through to the ERREUR1 message.
ERREUR0:
        If bAvecFenetre Then
            laMessage.Close()
        End If
' Errors raised before the rebuild started land here directly.
ERREUR1:
        Cursor.Current = Cursors.Default
        MsgBox("Une erreur " & Err.Number & " a été rencontrée pendant l'indexation de la base CCAM :" & vbCrLf & ErrorToString() & vbCrLf & vbCrLf & "L'indexation n'a pas été effectuée.", MsgBoxStyle.Critical, CCAM_TITRE)
        Return False
    End Function

    ''' <summary>
    ''' Copies characters up to, but not including, the first CR or LF. For example, "Titre" CR LF
    ''' "Suite" gives "Titre". The input must be non-empty, because the first character is read
    ''' before the length is tested.
    ''' </summary>
    Private Function CCAM_RecupererPremiereLigne(ByRef p As String) As String
        Dim ret As String, i As Integer, car As Short
        ret = ""
        i = 1
        Do
            car = Asc(Mid(p, i, 1))
            If car <> 10 And car <> 13 Then
                ret = ret & Chr(car)
            End If
            i = i + 1
        Loop While i <= Len(p) And car <> 10 And car <> 13
        Return ret
    End Function

    ''' <summary>
    ''' Keeps only ASCII letters and digits, with their case unchanged; spaces, punctuation and
    ''' accented letters are dropped. For example, "Oeil, Paupière" gives "OeilPaupire". The result
    ''' is the search key stored in libelle_recherche.
    ''' </summary>
    Private Function CCAM_Compress(ByRef p As String) As String
        Dim ret As String, i As Integer, car As Short
        ret = ""
        For i = 1 To Len(p)
            car = Asc(Mid(p, i, 1))
            If car >= 65 And car <= 90 Or car >= 97 And car <= 122 Or car >= 48 And car <= 57 Then
                ret = ret & Chr(car)
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Adds one CCAM_Acte row per act code through the shared CCAM_acte recordset. When the code is
    ''' already present in this run, only parent is changed, and only when it differs; labels and
    ''' notes of the existing row are kept. The return value is always an empty string.
    ''' </summary>
    Private Function CCAM_CreerActe(ByRef acte As String, ByRef libelle_court As String, ByRef libelle As String, ByRef notes As String, ByRef parent As Integer) As Object
        Dim fin As Object = ""

        CCAM_acte.FindFirst("acte = '" & acte & "'")
        If CCAM_acte.NoMatch Then
            CCAM_acte.AddNew()
            CCAM_acte.Fields("acte").Value = acte
            CCAM_acte.Fields("libelle_court").Value = libelle_court
            CCAM_acte.Fields("libelle").Value = libelle
            CCAM_acte.Fields("notes").Value = notes
            CCAM_acte.Fields("parent").Value = parent
            CCAM_acte.Update()
        Else
            If CCAM_acte.Fields("parent").Value <> parent Then
                CCAM_acte.Edit()
                CCAM_acte.Fields("parent").Value = parent
                CCAM_acte.Update()
            End If
        End If

        Return fin
    End Function

    ''' <summary>
    ''' DebugTailleBufferMax keeps in taillemax the largest trimmed length passed to it.
    ''' </summary>
    Dim taillemax As Integer
    Private Sub DebugTailleBufferMax(ByRef p As String)
        If Len(Trim(p)) > taillemax Then
            taillemax = Len(Trim(p))
        End If
    End Sub

    ''' <summary>
    ''' Field 0 of gsvarbo holds the number of levels N. Fields N down to 1 run from the broadest
    ''' heading to the most specific. The function returns the CCAM_Arborescence id for field Index,
    ''' creating rows as needed.
    ''' </summary>
    Private Function CCAM_CreerArborescence(ByRef gsvarbo As GroupeSV, ByRef Index As Integer) As Integer
        Dim nouvelindex As Integer, libtmp As String, libtmp2 As String, csym As String

        ' On continue toujours récursivement jusqu'à ce que Index soit supérieur au dernier niveau
        If Index < Val(gsvarbo.Champ(0)) Then
            nouvelindex = CCAM_CreerArborescence(gsvarbo, Index + 1)
        Else
            nouvelindex = 0
        End If

        ' on simplifie le nom du niveau afin de faciliter la recherche en le compressant (supprime accents,minuscules,....)
        ' et on ne conserve que la première ligne versée dans le nom du libellé

        libtmp = CCAM_RecupererPremiereLigne(gsvarbo.Champ(Index))
        ' The search key is built from the already truncated label, so two headings that differ
        ' only after character 255, or only in dropped characters, share one key.
        libtmp = Left(libtmp, 255)  'on limite à 255 le libellé
        libtmp2 = CCAM_Compress(libtmp)

        ' la 2eme partie du libellé qui est constituée par les notes qui doivent être conservées avec leurs sauts de ligne
        csym = Trim(Right(gsvarbo.Champ(Index), Len(gsvarbo.Champ(Index)) - Len(libtmp)))
        csym = CCAM_EnleverPremiersCRLF(csym)

        ' A node is identified by its compressed label together with its parent. The same heading
        ' under another parent gets its own row, while acts under the same heading reuse one row.
        CCAM_arbo.FindFirst("libelle_recherche = '" & libtmp2 & "' and parent = " & nouvelindex)
        If CCAM_arbo.NoMatch Then
            ' création de l'enregistrement
            CCAM_arbo.AddNew()
            CCAM_arbo.Fields("libelle").Value = libtmp
            CCAM_arbo.Fields("libelle_recherche").Value = libtmp2
            CCAM_arbo.Fields("notes").Value = csym
            ' niveau counts from the top: N - Index + 1, so field N gets 1 and field 1 gets N.
            CCAM_arbo.Fields("niveau").Value = CDbl(gsvarbo.Champ(0)) - Index + 1
            CCAM_arbo.Fields("parent").Value = nouvelindex
            ' The id is read between AddNew and Update; this relies on the table supplying it as
            ' soon as AddNew runs.
            nouvelindex = CCAM_arbo.Fields("id").Value
            CCAM_arbo.Update()
        Else
            nouvelindex = CCAM_arbo.Fields("id").Value
        End If
        Return nouvelindex
    End Function

    ''' <summary>
    ''' Removes leading CR and LF characters. p is ByRef, so the caller's variable is shortened too.
    ''' </summary>
    Private Function CCAM_EnleverPremiersCRLF(ByRef p As String) As String
        If Len(p) = 0 Then Return ""
        While Asc(Left(p, 1)) = 10 Or Asc(Left(p, 1)) = 13
            p = Right(p, Len(p) - 1)
        End While
        Return p
    End Function

    ''' <summary>
    ''' Lookup order for the database path: the key in FISIccam.ini, then in tcsoin.ini, then in
    ''' fichierini, where the application's bd\CCAM.mdb is the fallback. The first two are bare file
    ''' names, which GetPrivateProfileString looks for in the Windows directory.
    ''' </summary>
    Public Function CCAM_Init(ByRef fichierini As String, ByRef section As String, ByRef Champ As String) As Boolean
        ' ouverture de la base de données CCAM
        Dim p As String, rep As Integer

        p = New String(" ", 255)
        ' Once a database is open, later calls return True without reading any ini file again.
        If CCAM_db IsNot Nothing Then Return True

        ' tcsoin.ini pour contourner le pb de virtual store
        rep = GetPrivateProfileString(section, Champ, "", p, 255, "FISIccam.ini")
        ' GetPrivateProfileString returns the number of characters copied; 0 means the key gave
        ' nothing in that file.
        If rep = 0 Then
            rep = GetPrivateProfileString(section, Champ, "", p, 255, "tcsoin.ini")
            ' Si le paramètre BaseCCAM n'apparait pas dans tcsoin.ini, on met la base par défaut
            If rep = 0 Then
                ' When the key is missing here, p gets the default path and rep its length, so
                ' Left(p, rep) still gives a usable path.
                rep = GetPrivateProfileString(section, Champ, My.Application.Info.DirectoryPath & "\bd\CCAM.mdb", p, 255, fichierini)
            End If
        End If

        On Error GoTo erreur1
        ' rep trims p back to the copied characters and drops the padding spaces.
        CCAM_db = DAODBEngine_definst.OpenDatabase(Left(p, rep))
        CCAM_ini = fichierini
        Return True

erreur1:
        ' For these two DAO error numbers, the message names the path and the ini key to check;
        ' any other error gets the generic message.
        If Err.Number = 3044 Or Err.Number = 3024 Then
            MsgBox("Erreur " & Err.Number & " : " & ErrorToString() & vbCrLf & vbCrLf & "Impossible d'ouvrir la base de données CCAM (" & Left(p, rep) & ")" & vbCrLf & "Vérifiez la présence de la base et le paramètre [" & section & "/" & Champ & "] du fichier '" & fichierini & "'", MsgBoxStyle.Critical, CCAM_TITRE)
        Else
            MsgBox("Erreur " & Err.Number & " : " & ErrorToString() & vbCrLf & vbCrLf & "Impossible d'initialiser les fonctions CCAM", MsgBoxStyle.Critical, CCAM_TITRE)
        End If
        Return False

    End Function

    ''' <summary>
    ''' Returns the valeur of the named row, or an empty string when no row exists.
    ''' </summary>
    Private Function CCAM_LireParametre(ByRef param As String) As String
        Dim rs As Recordset
        rs = CCAM_db.OpenRecordset("select * from ccam_parametres where parametre = '" & param & "'")
        If rs.EOF Then CCAM_LireParametre = "" Else CCAM_LireParametre = rs.Fields("valeur").Value
        rs.Close()
    End Function

    ''' <summary>
    ''' Updates the row when it exists and adds it otherwise. It always returns True; a database
    ''' error propagates to the caller's error handler.
    ''' </summary>
    Private Function CCAM_EcrireParametre(ByRef param As String, ByRef valeur As String) As Boolean
        Dim rs As Recordset
        rs = CCAM_db.OpenRecordset("select * from ccam_parametres where parametre = '" & param & "'")
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("parametre").Value = param
            rs.Fields("valeur").Value = valeur
            rs.Update()
        Else
            rs.Edit()
            rs.Fields("valeur").Value = valeur
            rs.Update()
        End If
        rs.Close()
        Return True
    End Function

    ''' <summary>
    ''' Shows the version group's fields 0 to 5. A 12-character date value is shown as characters
    ''' 7-8 / 5-6 / 1-4, so its last four characters are dropped; any other length is shown as is.
    ''' </summary>
    Public Sub CCAM_AffichageVersionReferentiel()
        Dim buf As String, trouvergroupe As GroupeSV
        trouvergroupe = New GroupeSV
        TrapSSVError(FISISV_SRT_LireVersion(), -1, "")
        buf = New String(" ", 10000)
        FISISV_RecupStruct(0, buf, 10000)
        trouvergroupe.Buffer = buf
        buf = "Version de la CCAM utilisée : " & vbCrLf & vbCrLf
        buf = buf & "Version du réferentiel : " & trouvergroupe.Champ(0) & vbCrLf
        buf = buf & "Version base CCAM : " & trouvergroupe.Champ(1) & vbCrLf
        If Len(trouvergroupe.Champ(2)) = 12 Then
            buf = buf & "Date de modification : " & Mid(trouvergroupe.Champ(2), 7, 2) & "/" & Mid(trouvergroupe.Champ(2), 5, 2) & "/" & Left(trouvergroupe.Champ(2), 4) & vbCrLf
        Else
            buf = buf & "Date de modification : " & trouvergroupe.Champ(2) & vbCrLf
        End If
        buf = buf & "Variante référentiel : " & trouvergroupe.Champ(3) & vbCrLf
        buf = buf & "Commentaire : " & trouvergroupe.Champ(4) & vbCrLf
        buf = buf & "Version partie logicielle : " & trouvergroupe.Champ(5) & vbCrLf
        MsgBox(buf, MsgBoxStyle.Information, CCAM_TITRE)
    End Sub

    ''' <summary>
    ''' Returns the trimmed text before the first space, or the whole trimmed string when there is
    ''' no space. For example, "ABCD001 libellé" gives "ABCD001". A leading space makes the result
    ''' empty.
    ''' </summary>
    Public Function CCAM_RenvoyerCodeCombo(ByRef p As String) As String
        Dim i As Short
        i = InStr(1, p, " ")
        If i = 0 Then
            Return Trim(p)
        Else
            Return Trim(Left(p, i - 1))
        End If
    End Function

    ''' <summary>
    ''' Sends a type-3101 group (act, activity) and consults CCAM-32a. It then reads occurrences 0,
    ''' 1, 2 and so on while RecupStruct returns 3110, and returns True on the first occurrence
    ''' whose field 0, formatted on two digits, equals pSpecialite (field 5 compares as "05"). Any
    ''' non-zero consult result returns False.
    ''' </summary>
    Public Function OBSOLETE_CCAM_ActeCompatibleSpecialite(ByRef pDate As Date, ByRef pActe As String, ByRef pSpecialite As String, ByRef pActivite As String) As Boolean
        Dim rep As Integer, ifin As Integer, buffer As String, pcr As GroupeSV
        pcr = New GroupeSV
        pcr.SupprimerChamps()
        pcr.TypeDeGroupe = 3101
        pcr.AjouterChamp(pActe)
        pcr.AjouterChamp(pActivite)
        rep = FISISV_SRT_CommencerZoneEntree()
        If TrapSSVError(rep, -1, "") <> 0 Then Return False
        rep = FISISV_SRT_CompleterZoneEntree(pcr.Buffer, pcr.Taillebuffer)
        If TrapSSVError(rep, -1, "") <> 0 Then Return False
        buffer = "CCAM-32a"
        rep = FISISV_SRT_ConsulterDonnee(buffer, VB6.Format(pDate, "yyyymmdd"))
        If rep = 0 Then
            ifin = 0
            Do
                buffer = New String(" ", 1000)
                rep = FISISV_RecupStruct(ifin, buffer, 1000)
                If rep = 3110 Then
                    pcr.Buffer = buffer
                    If VB6.Format(pcr.Champ(0), "00") = pSpecialite Then
                        Return True
                    End If
                End If
                ifin = ifin + 1
            Loop While rep = 3110
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Converts an amount in hundredths to a Decimal: "12345" gives 123.45. Val stops at the first
    ''' non-numeric character, so an empty string gives 0.
    ''' </summary>
    Public Function CCAM_Montant2Currency(ByRef mt As String) As Decimal
        Return Val(mt) / 100
    End Function

    ''' <summary>
    ''' Reads the price from the ActesCCAM table in bdd, not from the referential, and returns 0
    ''' when the code is absent. Quotes in the code are doubled before the query.
    ''' </summary>
    Public Function CCAM_RecupMontantHR(ByVal acte As String) As Decimal
        Dim rs As Recordset
        rs = bdd.OpenRecordset("select PrixUnitaire from ActesCCAM where CodeActeCCAM = '" & Replace(acte, "'", "''") & "'")
        If rs.EOF Then
            Return 0
        Else
            Return rs.Fields("PrixUnitaire").Value
        End If
    End Function

    ''' <summary>
    ''' Same lookup in bdd ActesCCAM for the label, returning an empty string when the code is
    ''' absent.
    ''' </summary>
    Public Function CCAM_RecupLibelleHR(ByVal acte As String) As String
        Dim rs As Recordset
        rs = bdd.OpenRecordset("select Libelle from ActesCCAM where CodeActeCCAM = '" & Replace(acte, "'", "''") & "'")
        If rs.EOF Then
            Return ""
        Else
            Return videsinull(rs.Fields("Libelle"))
        End If
    End Function

    ''' <summary>
    ''' Same lookup for CodeRegroupement, returning an empty string when the code is absent.
    ''' </summary>
    Public Function CCAM_RecupCodeRegroupementHR(ByVal acte As String) As String
        Dim rs As Recordset
        rs = bdd.OpenRecordset("select CodeRegroupement from ActesCCAM where CodeActeCCAM = '" & Replace(acte, "'", "''") & "'")
        If rs.EOF Then
            Return ""
        Else
            Return videsinull(rs.Fields("CodeRegroupement"))
        End If
    End Function

    ''' <summary>
    ''' Two groups go into one input zone: type 3102 (act, activity, phase), then type 3103 with the
    ''' PS and BS tariff contexts for pDateRef. CCAM-37 is then consulted. Occurrence 0 of type 3117
    ''' gives the amount through CCAM_Montant2Currency. Occurrence 1 returning 3130 sets
    ''' outActeModifie. A failed consult returns 0 with outActeModifie False.
    ''' </summary>
    Public Function CCAM_RecupMontant(ByVal acte As String, ByVal activite As String, ByVal phase As String, ByVal pDateRef As Date, ByRef outActeModifie As Boolean) As Decimal
        Dim pcr As GroupeSV, rep As Integer, pcr2 As String
        pcr = New GroupeSV
        CCAM_RecupMontant = 0

        pcr.SupprimerChamps()
        pcr.TypeDeGroupe = 3102
        pcr.AjouterChamp(acte)
        pcr.AjouterChamp(activite)
        pcr.AjouterChamp(phase)
        ' Only the second CompleterZoneEntree is checked with TrapSSVError; the first two calls'
        ' results are not looked at.
        FISISV_SRT_CommencerZoneEntree()
        FISISV_SRT_CompleterZoneEntree(pcr.Buffer, pcr.Taillebuffer)

        pcr.SupprimerChamps()
        pcr.TypeDeGroupe = 3103
        pcr.AjouterChamp(contextetarifairePS(pDateRef))
        pcr.AjouterChamp(contextetarifaireBS(pDateRef))

        rep = FISISV_SRT_CompleterZoneEntree(pcr.Buffer, pcr.Taillebuffer)
        TrapSSVError(rep, -1, "")

        pcr2 = "CCAM-37"
        If FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(pDateRef, "yyyymmdd")) = 0 Then
            pcr2 = New String(" ", 30000)
            If FISISV_RecupStruct(0, pcr2, 30000) = 3117 Then
                pcr.Buffer = pcr2
                CCAM_RecupMontant = CCAM_Montant2Currency(pcr.Champ(0))
            End If
            If FISISV_RecupStruct(1, pcr2, 30000) = 3130 Then
                outActeModifie = True
            Else
                outActeModifie = False
            End If
        Else
            CCAM_RecupMontant = 0
            outActeModifie = False
        End If
    End Function

    ''' <summary>
    ''' libLong selects CCAM-8 (long label) over CCAM-7 (short label), consulted for today. Only a
    ''' type-3112 occurrence 0 yields a label; every other outcome leaves the initial empty string.
    ''' </summary>
    Public Function CCAM_RecupLibelle(ByRef libLong As Boolean, ByRef acte As String) As String
        Dim pcr As GroupeSV, rep As Integer, pcr2 As String
        pcr = New GroupeSV
        CCAM_RecupLibelle = ""
        If libLong = False Then
            pcr2 = "CCAM-7"
        Else
            pcr2 = "CCAM-8"
        End If

        pcr.SupprimerChamps()
        pcr.TypeDeGroupe = 3100
        pcr.AjouterChamp(acte)
        FISISV_SRT_CommencerZoneEntree()
        FISISV_SRT_CompleterZoneEntree(pcr.Buffer, pcr.Taillebuffer)

        rep = FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(Today, "yyyymmdd"))
        If rep = 0 Then
            pcr2 = New String(" ", 30000)
            If FISISV_RecupStruct(0, pcr2, 30000) = 3112 Then
                pcr.Buffer = pcr2
                Return pcr.Champ(0)
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Scans listeCCAM_HorsCabinet for the code with activity "1". The first match opens
    ''' FormCreateActeCCAM modally and returns its okRetour. No list or no match returns False.
    ''' </summary>
    Public Function CCAM_ActeExiste_HorsCabinet(ByRef acte As String) As Boolean
        If listeCCAM_HorsCabinet Is Nothing Then Return False

        For i As Integer = 0 To listeCCAM_HorsCabinet.Count - 1
            If listeCCAM_HorsCabinet.Item(i).code = acte And listeCCAM_HorsCabinet.Item(i).codeActivite = "1" Then
                Dim f As New FormCreateActeCCAM
                f.creationALaVolee = True
                f.ligneActe = listeCCAM_HorsCabinet.Item(i)
                f.ShowDialog()
                Return f.okRetour
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when bdd's ActesCCAM table has a row for the code.
    ''' </summary>
    Public Function CCAM_ActeExisteHorsReferentiel(ByRef acte As String) As Boolean
        Dim resultats As Recordset
        resultats = bdd.OpenRecordset("select * from ActesCCAM where CodeActeCCAM = '" & Replace(acte, "'", "''") & "'")
        CCAM_ActeExisteHorsReferentiel = Not resultats.EOF
        resultats.Close()
    End Function

    ''' <summary>
    ''' Uses the shared gsvmotcle group, so its previous content is overwritten by each call.
    ''' &amp;HD002 and &amp;H9001 return False; other consult results still go on to read occurrence
    ''' 0.
    ''' </summary>
    Public Function CCAM_ActeExiste(ByVal DateReference As Date, ByVal acte As String) As Boolean
        Dim buffer As New VB6.FixedLengthString(10000)
        Dim rep As Integer, index As Integer

        rep = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(rep, -1, "")

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3100
        gsvmotcle.AjouterChamp(acte)
        rep = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        TrapSSVError(rep, -1, "")

        rep = FISISV_SRT_ConsulterDonnee("CCAM-1", VB6.Format(DateReference, "yyyymmdd"))
        If rep = &HD002 Or rep = &H9001 Then Return False
        rep = FISISV_RecupStruct(0, buffer.Value, 10000)
        gsvmotcle.Buffer = buffer.Value
        ' index is never assigned, so field 0 is tested; only a type-3116 group whose field 0 is
        ' "O" gives True.
        If gsvmotcle.TypeDeGroupe = 3116 Then
            If gsvmotcle.Champ(index) = "O" Then
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Keeps a usage counter per combination of practitioner, act, amount, activity and phase.
    ''' Amounts of zero or less are ignored. The first use inserts a row with frequence 1 and both
    ''' labels fetched from the referential; each later use adds 1.
    ''' </summary>
    Public Sub CCAM_AugmenterFrequenceActe(ByRef db As Database, ByRef IdPS As Integer, ByRef act As String, ByRef montant As Decimal, ByRef activite As String, ByRef phase As String)
        Dim rs As Recordset = Nothing
        If montant > 0 Then
            ' Mt2SQl puts a dot in the amount so the SQL literal parses whatever the current
            ' culture's decimal separator is.
            rs = db.OpenRecordset("select * from CCAM_Praticien  where idps = " & IdPS & " and code_acte = '" & Replace(act, "'", "''") & "' and montant = " & Mt2SQl(montant) & " and activite = '" & Replace(activite, "'", "''") & "' and phase = '" & Replace(phase, "'", "''") & "' ")
            If rs.EOF Then
                rs.AddNew()
                rs.Fields("idps").Value = IdPS
                rs.Fields("code_acte").Value = act
                rs.Fields("activite").Value = activite
                rs.Fields("phase").Value = phase
                rs.Fields("libelle").Value = CCAM_RecupLibelle(False, act)
                rs.Fields("libelle_long").Value = CCAM_RecupLibelle(True, act)
                rs.Fields("montant").Value = montant
                rs.Fields("acteperso").Value = False
                rs.Fields("frequence").Value = 1
                rs.Update()
            Else
                rs.Edit()
                rs.Fields("frequence").Value = rs.Fields("frequence").Value + 1
                rs.Update()
            End If
            rs.Close()
            rs = Nothing
        End If
    End Sub

    ''' <summary>
    ''' CStr follows the current culture; every comma is replaced with a dot. For example, 12,5
    ''' under a French culture gives "12.5".
    ''' </summary>
    Public Function Mt2SQl(ByRef mt As Decimal) As String
        Dim p As String, i As Short
        Mt2SQl = ""
        p = CStr(mt)
        For i = 1 To Len(p)
            If Mid(p, i, 1) = "," Then
                Mt2SQl = Mt2SQl + "."
            Else
                Mt2SQl = Mt2SQl + Mid(p, i, 1)
            End If
        Next
        Return Mt2SQl
    End Function

    ''' <summary>
    ''' Sends a type-3101 group (act, activity) and consults CCAM-42 for pDateRef. Field 0 of a
    ''' type-3118 occurrence 0 is returned trimmed; every other outcome gives an empty string.
    ''' </summary>
    Public Function CCAM_RecupCodeRegroupement(ByRef pActe As String, ByRef activite As String, ByRef pDateRef As Date) As String
        Dim pcr As GroupeSV, pcr2 As String
        pcr = New GroupeSV

        pcr.SupprimerChamps()
        pcr.TypeDeGroupe = 3101
        pcr.AjouterChamp(pActe)
        pcr.AjouterChamp(activite)
        FISISV_SRT_CommencerZoneEntree()
        FISISV_SRT_CompleterZoneEntree(pcr.Buffer, pcr.Taillebuffer)

        pcr2 = "CCAM-42"
        If FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(pDateRef, "yyyymmdd")) = 0 Then
            pcr2 = New String(" ", 30000)
            If FISISV_RecupStruct(0, pcr2, 30000) = 3118 Then
                pcr.Buffer = pcr2
                Return Trim(pcr.Champ(0))
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Same input as CCAM_RecupMontant without the tariff contexts, consulting CCAM-39. Only a
    ''' type-3117 occurrence 0 gives an amount; otherwise the initial 0 is returned.
    ''' </summary>
    Public Function CCAM_RecupSupplementCharge(ByRef acte As String, ByRef activite As String, ByRef phase As String, ByRef pDateRef As Date) As Decimal
        Dim pcr As GroupeSV, pcr2 As String
        pcr = New GroupeSV
        CCAM_RecupSupplementCharge = 0

        pcr.SupprimerChamps()
        pcr.TypeDeGroupe = 3102
        pcr.AjouterChamp(acte)
        pcr.AjouterChamp(activite)
        pcr.AjouterChamp(phase)
        FISISV_SRT_CommencerZoneEntree()
        FISISV_SRT_CompleterZoneEntree(pcr.Buffer, pcr.Taillebuffer)

        pcr2 = "CCAM-39"
        If FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(pDateRef, "yyyymmdd")) = 0 Then
            pcr2 = New String(" ", 30000)
            If FISISV_RecupStruct(0, pcr2, 30000) = 3117 Then
                pcr.Buffer = pcr2
                Return CCAM_Montant2Currency(pcr.Champ(0))
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Works in two steps. CCAM-22 is consulted for the act alone: a type-3118 answer whose field 0
    ''' is not "3" stops with False, while a non-3118 answer lets the check pass. CCAM-39 is then
    ''' consulted for act, activity and phase. True with oMontant set is returned only for a
    ''' type-3117 answer; otherwise False with oMontant left at 0.
    ''' </summary>
    Public Function CCAM_RecupRemboursementExceptionnel(ByRef acte As String, ByRef activite As String, ByRef phase As String, ByRef pDateRef As Date, ByRef oMontant As Decimal) As Boolean
        Dim pcr As GroupeSV, pcr2 As String
        pcr = New GroupeSV
        CCAM_RecupRemboursementExceptionnel = False : oMontant = 0
        ' Vérification des supports tarifaires d'associations donnant lieu à un remboursement exceptionnel par la sécu...
        pcr.SupprimerChamps()
        pcr.TypeDeGroupe = 3100
        pcr.AjouterChamp(acte)
        FISISV_SRT_CommencerZoneEntree()
        FISISV_SRT_CompleterZoneEntree(pcr.Buffer, pcr.Taillebuffer)

        pcr2 = "CCAM-22"
        If FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(pDateRef, "yyyymmdd")) = 0 Then
            pcr2 = New String(" ", 30000)
            If FISISV_RecupStruct(0, pcr2, 30000) = 3118 Then
                pcr.Buffer = pcr2
                If pcr.Champ(0) <> "3" Then Return False
            End If
        Else
            Return False
        End If

        ' Récupération du montant
        pcr.SupprimerChamps()
        pcr.TypeDeGroupe = 3102
        pcr.AjouterChamp(acte)
        pcr.AjouterChamp(activite)
        pcr.AjouterChamp(phase)
        FISISV_SRT_CommencerZoneEntree()
        FISISV_SRT_CompleterZoneEntree(pcr.Buffer, pcr.Taillebuffer)
        pcr2 = "CCAM-39"
        If FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(pDateRef, "yyyymmdd")) = 0 Then
            pcr2 = New String(" ", 30000)
            If FISISV_RecupStruct(0, pcr2, 30000) = 3117 Then
                pcr.Buffer = pcr2
                oMontant = CCAM_Montant2Currency(pcr.Champ(0))
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' mod1 is ByRef and trimmed in place, so the caller sees the trimmed value. An empty modifier
    ''' gives False. Otherwise a type-3121 group is sent, TB10-2 is consulted, and True is returned
    ''' only for a type-3116 answer whose field 0 is "O".
    ''' </summary>
    Public Function CCAM_ModificateurMultiple(ByRef mod1 As String, ByRef pDateRef As Date) As Boolean
        Dim retour_cons As GroupeSV, pcr2 As String
        retour_cons = New GroupeSV
        mod1 = Trim(mod1)
        If Len(mod1) = 0 Then Return False

        FISISV_SRT_CommencerZoneEntree()
        retour_cons.SupprimerChamps()
        retour_cons.TypeDeGroupe = 3121
        retour_cons.AjouterChamp(mod1)
        FISISV_SRT_CompleterZoneEntree(retour_cons.Buffer, retour_cons.Taillebuffer)

        pcr2 = "TB10-2"
        If FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(pDateRef, "yyyymmdd")) = 0 Then
            pcr2 = New String(" ", 30000)
            If FISISV_RecupStruct(0, pcr2, 30000) = 3116 Then
                retour_cons.Buffer = pcr2
                If retour_cons.Champ(0) = "O" Then Return True Else Return False
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The parameters are ByVal, so trimming stays local. An empty modifier on either side counts
    ''' as compatible. Two type-3121 groups are appended in the order mod1, mod2 before TB09-1 is
    ''' consulted; True needs a type-3116 answer with "O".
    ''' </summary>
    Public Function CCAM_ModificateursCompatibles(ByVal mod1 As String, ByVal mod2 As String, ByVal pDateRef As Date) As Boolean
        Dim retour_cons As GroupeSV, pcr2 As String
        retour_cons = New GroupeSV
        mod1 = Trim(mod1) : mod2 = Trim(mod2)
        If Len(mod1) = 0 Or Len(mod2) = 0 Then Return True

        FISISV_SRT_CommencerZoneEntree()
        retour_cons.SupprimerChamps()
        retour_cons.TypeDeGroupe = 3121
        retour_cons.AjouterChamp(mod1)
        FISISV_SRT_CompleterZoneEntree(retour_cons.Buffer, retour_cons.Taillebuffer)

        retour_cons.SupprimerChamps()
        retour_cons.TypeDeGroupe = 3121
        retour_cons.AjouterChamp(mod2)
        FISISV_SRT_CompleterZoneEntree(retour_cons.Buffer, retour_cons.Taillebuffer)

        pcr2 = "TB09-1"
        If FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(pDateRef, "yyyymmdd")) = 0 Then
            pcr2 = New String(" ", 30000)
            If FISISV_RecupStruct(0, pcr2, 30000) = 3116 Then
                retour_cons.Buffer = pcr2
                If retour_cons.Champ(0) = "O" Then Return True Else Return False
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' An empty code counts as valid; a trimmed code longer than one character is invalid.
    ''' Otherwise the activities of the act are listed with CCAM-2 and read occurrence by occurrence
    ''' until RecupStruct returns -4. True is returned on the first field 0 equal to the trimmed
    ''' code, False when the list ends.
    ''' </summary>
    Public Function CCAM_CodeActiviteExiste(ByRef dateref As Date, ByRef code As String, ByRef acte As String) As Boolean
        Dim parcours_csv As GroupeSV, pcr As Integer, idx As Short, pcr3 As String
        parcours_csv = New GroupeSV
        CCAM_CodeActiviteExiste = False
        If Len(code) = 0 Then Return True
        If Len(Trim(code)) > 1 Then Exit Function

        parcours_csv.SupprimerChamps()
        parcours_csv.TypeDeGroupe = 3100
        parcours_csv.AjouterChamp(acte)
        pcr = FISISV_SRT_CommencerZoneEntree()
        pcr = FISISV_SRT_CompleterZoneEntree(parcours_csv.Buffer, parcours_csv.Taillebuffer)

        pcr3 = "CCAM-2"
        pcr = FISISV_SRT_ConsulterDonnee(pcr3, VB6.Format(dateref, "yyyymmdd"))
        If TrapSSVError(pcr, 0, "") <> 0 Then Exit Function

        idx = 0
        ' The loop tests -4 both before and just after each read, so the end marker is never
        ' parsed as data.
        While pcr <> -4
            pcr3 = New String(" ", 1000)
            pcr = FISISV_RecupStruct(idx, pcr3, 1000)
            If pcr <> -4 Then
                parcours_csv.Buffer = pcr3
            Else
                Exit While
            End If
            If parcours_csv.Champ(0) = Trim(code) Then Return True
            idx = idx + 1
        End While
    End Function

    ''' <summary>
    ''' Same length rules as CCAM_CodeActiviteExiste, with a type-3101 group (act, activity) and
    ''' CCAM-4a. idx is never assigned, so only occurrence 0 is read. True needs its field 0 to
    ''' compare greater than the trimmed code: with field 0 "3", code "2" passes and code "3" does
    ''' not.
    ''' </summary>
    Public Function CCAM_CodePhaseExiste(ByRef dateref As Date, ByRef code As String, ByRef acte As String, ByRef activite As String) As Boolean
        Dim parcours_csv As GroupeSV, pcr As Integer, idx As Short, pcr3 As String
        parcours_csv = New GroupeSV
        CCAM_CodePhaseExiste = False
        If Len(code) = 0 Then Return True
        If Len(Trim(code)) > 1 Then Exit Function

        parcours_csv.SupprimerChamps()
        parcours_csv.TypeDeGroupe = 3101
        parcours_csv.AjouterChamp(acte)
        parcours_csv.AjouterChamp(activite)
        FISISV_SRT_CommencerZoneEntree()
        FISISV_SRT_CompleterZoneEntree(parcours_csv.Buffer, parcours_csv.Taillebuffer)

        pcr3 = "CCAM-4a"
        pcr = FISISV_SRT_ConsulterDonnee(pcr3, VB6.Format(dateref, "yyyymmdd"))
        If TrapSSVError(pcr, 0, "") <> 0 Then Exit Function

        pcr3 = New String(" ", 1000)
        If FISISV_RecupStruct(idx, pcr3, 1000) <> -4 Then
            parcours_csv.Buffer = pcr3
            If parcours_csv.Champ(0) > (Trim(code)) Then Return True
        End If
    End Function

    ''' <summary>
    ''' An empty code counts as valid. TB13-1 is consulted with an empty input zone, and its
    ''' occurrences are scanned for a field 0 equal to the trimmed code, stopping at -4.
    ''' </summary>
    Public Function CCAM_CodeRegroupementExiste(ByRef code As String, ByRef dateref As Date) As Boolean
        Dim parcours_csv As GroupeSV, pcr As Integer, idx As Short, pcr3 As String
        parcours_csv = New GroupeSV
        CCAM_CodeRegroupementExiste = False
        If Len(code) = 0 Then Return True

        pcr = FISISV_SRT_CommencerZoneEntree()
        pcr3 = "TB13-1"
        pcr = FISISV_SRT_ConsulterDonnee(pcr3, VB6.Format(dateref, "yyyymmdd"))
        If TrapSSVError(pcr, -1, "") <> 0 Then Exit Function

        idx = 0
        While pcr <> -4
            pcr3 = New String(" ", 1000)
            pcr = FISISV_RecupStruct(idx, pcr3, 1000)
            If pcr <> -4 Then
                parcours_csv.Buffer = pcr3
            Else
                Exit While
            End If
            If parcours_csv.Champ(0) = Trim(code) Then Return True
            idx = idx + 1
        End While
    End Function

    ''' <summary>
    ''' An empty code counts as valid. The zone carries only the type-3103 tariff contexts for
    ''' dateref; TB02-2's occurrences are then scanned like the other lists. Clearing parcours_csv
    ''' after the append does not affect what was already sent.
    ''' </summary>
    Public Function CCAM_CodeAssociationExiste(ByRef code As String, ByRef dateref As Date) As Boolean
        Dim parcours_csv As GroupeSV, pcr As Integer, idx As Short, pcr3 As String
        parcours_csv = New GroupeSV
        CCAM_CodeAssociationExiste = False
        If Len(code) = 0 Then Return True

        pcr = FISISV_SRT_CommencerZoneEntree()

        parcours_csv.SupprimerChamps()
        parcours_csv.TypeDeGroupe = 3103
        parcours_csv.AjouterChamp(contextetarifairePS(dateref))
        parcours_csv.AjouterChamp(contextetarifaireBS(dateref))
        pcr = FISISV_SRT_CompleterZoneEntree(parcours_csv.Buffer, parcours_csv.Taillebuffer)
        parcours_csv.SupprimerChamps()

        pcr3 = "TB02-2"
        pcr = FISISV_SRT_ConsulterDonnee(pcr3, VB6.Format(dateref, "yyyymmdd"))
        If TrapSSVError(pcr, -1, "") <> 0 Then Exit Function

        idx = 0
        While pcr <> -4
            pcr3 = New String(" ", 1000)
            pcr = FISISV_RecupStruct(idx, pcr3, 1000)
            If pcr <> -4 Then
                parcours_csv.Buffer = pcr3
            Else
                Exit While
            End If
            If parcours_csv.Champ(0) = Trim(code) Then Return True
            idx = idx + 1
        End While
    End Function

    ''' <summary>
    ''' Sends the modifier (type 3121) and the tariff contexts (type 3103), then consults TB11-1.
    ''' ToString("yyyyMMdd") gives the same eight digits as VB6.Format(..., "yyyymmdd") elsewhere,
    ''' where mm means the month. On a zero result, forfait is field 0 of occurrence 0 (idx stays 0)
    ''' read with Val, without checking the group type.
    ''' </summary>
    Public Function CCAM_getForfaitModificateur(ByVal DateReference As Date, ByVal modif As String, ByRef forfait As Decimal) As Boolean
        Dim pcr As Integer, pcr2 As String, idx As Integer, donnee As New VB6.FixedLengthString(1000), buffer_gsv As GroupeSV
        buffer_gsv = New GroupeSV
        pcr = FISISV_SRT_CommencerZoneEntree()

        buffer_gsv.SupprimerChamps()
        buffer_gsv.TypeDeGroupe = 3121
        buffer_gsv.AjouterChamp(modif)
        pcr = FISISV_SRT_CompleterZoneEntree(buffer_gsv.Buffer, buffer_gsv.Taillebuffer)

        buffer_gsv.SupprimerChamps()
        buffer_gsv.TypeDeGroupe = 3103
        buffer_gsv.AjouterChamp(contextetarifairePS(DateReference))
        buffer_gsv.AjouterChamp(contextetarifaireBS(DateReference))
        pcr = FISISV_SRT_CompleterZoneEntree(buffer_gsv.Buffer, buffer_gsv.Taillebuffer)

        pcr2 = DateReference.ToString("yyyyMMdd")
        pcr = FISISV_SRT_ConsulterDonnee("TB11-1", pcr2)
        TrapSSVError(pcr, 0, "")
        If pcr = 0 Then
            pcr = FISISV_RecupStruct(idx, donnee.Value, 1000)
            buffer_gsv.Buffer = donnee.Value
            forfait = Val(buffer_gsv.Champ(0))
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same sequence as CCAM_getForfaitModificateur with TB11-2; taux is field 0 read with Val and
    ''' converted with CInt.
    ''' </summary>
    Public Function CCAM_getTauxModificateur(ByVal DateReference As Date, ByVal modif As String, ByRef taux As Integer) As Boolean
        Dim pcr As Integer, pcr2 As String, idx As Integer, donnee As New VB6.FixedLengthString(1000), buffer_gsv As GroupeSV
        buffer_gsv = New GroupeSV
        pcr = FISISV_SRT_CommencerZoneEntree()

        buffer_gsv.SupprimerChamps()
        buffer_gsv.TypeDeGroupe = 3121
        buffer_gsv.AjouterChamp(modif)
        pcr = FISISV_SRT_CompleterZoneEntree(buffer_gsv.Buffer, buffer_gsv.Taillebuffer)

        buffer_gsv.SupprimerChamps()
        buffer_gsv.TypeDeGroupe = 3103
        buffer_gsv.AjouterChamp(contextetarifairePS(DateReference))
        buffer_gsv.AjouterChamp(contextetarifaireBS(DateReference))
        pcr = FISISV_SRT_CompleterZoneEntree(buffer_gsv.Buffer, buffer_gsv.Taillebuffer)

        pcr2 = "TB11-2"
        pcr = FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(DateReference, "yyyymmdd"))
        TrapSSVError(pcr, 0, "")
        If pcr = 0 Then
            pcr = FISISV_RecupStruct(idx, donnee.Value, 1000)
            buffer_gsv.Buffer = donnee.Value
            taux = CInt(Val(buffer_gsv.Champ(0)))
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' False when either lookup fails, and False when forfait is 0 and taux is 1000 together; any
    ''' other pair gives True.
    ''' </summary>
    Public Function CCAM_ModificateurTarifant(ByVal DateReference As Date, ByRef modif As String) As Boolean
        Dim forfait As Decimal, taux As Integer

        If Not CCAM_getForfaitModificateur(DateReference, modif, forfait) Then
            Return False
        ElseIf CCAM_getTauxModificateur(DateReference, modif, taux) Then
            If forfait = 0 And taux = 1000 Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Consults TB15-2 with an empty zone. The count is field 0 of a type-3111 occurrence 0; every
    ''' other outcome returns 0.
    ''' </summary>
    Public Function CCAM_NbreModificateursAMC(ByRef ref As Date) As Short
        Dim pcr As Integer, pcr2 As String, idx As Short, donnee As New VB6.FixedLengthString(1000), buffer_gsv As GroupeSV
        buffer_gsv = New GroupeSV
        CCAM_NbreModificateursAMC = 0
        FISISV_SRT_CommencerZoneEntree()

        pcr2 = "TB15-2"
        pcr = FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(ref, "yyyymmdd"))
        TrapSSVError(pcr, -1, "")
        If pcr = 0 Then
            pcr = FISISV_RecupStruct(idx, donnee.Value, 1000)
            If pcr = 3111 Then
                buffer_gsv.Buffer = donnee.Value
                CCAM_NbreModificateursAMC = CShort(Val(buffer_gsv.Champ(0)))
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads dent as up to 16 slots of three characters: two digits, then a separator from , ; +
    ''' space - /. The first digit must be 0-8. The second must be 1-8, or 0 only when the first
    ''' digit is at most 4. A pair may appear once. Slots past the end of the string read as empty
    ''' and pass. For example, "11,12" is True, "11,11" is False because of the repeat, and "50" is
    ''' False. Characters past position 48 are not checked.
    ''' </summary>
    Public Function CCAM_DentOK(ByRef dent As String) As Boolean
        Dim i As Integer, c1 As String, tmp As String, j As Short
        ' cardent is filled from index 1, and index 0 stays empty; cardentInsere counts the pairs
        ' stored.
        Dim cardent(0) As String, cardentInsere As Short
        cardentInsere = 0 : CCAM_DentOK = True
        For i = 1 To 16
            c1 = Mid(dent, (i - 1) * 3 + 1, 1)
            Select Case c1
                Case "0" To "8", ""
                Case Else
                    Return False ' 1er caractère de la dent ou séparateur d'actes incorrect
            End Select
            tmp = Mid(dent, (i - 1) * 3 + 2, 1)
            Select Case tmp
                Case "1" To "8", ""
                Case "0"
                    If Convert.ToInt32(c1) > 4 Then
                        Return False
                    End If
                Case Else
                    Return False ' 2eme caractère de la dent incorrect
            End Select

            If Mid(dent, (i - 1) * 3 + 1, 2) <> "" Then
                For j = 1 To cardentInsere
                    If cardent(j) = Mid(dent, (i - 1) * 3 + 1, 2) Then
                        Return False ' dent saisie plusieurs fois
                    End If
                Next
                cardentInsere = cardentInsere + 1
                ReDim Preserve cardent(cardentInsere)
                cardent(cardentInsere) = Mid(dent, (i - 1) * 3 + 1, 2)
            End If

            tmp = Mid(dent, (i - 1) * 3 + 3, 1)
            Select Case tmp
                Case ",", ";", "+", " ", "-", "/", ""
                Case Else
                    Return False
            End Select
        Next
    End Function

    ''' <summary>
    ''' Returns 1 when assoc is empty or when the lookup yields nothing. Otherwise the association
    ''' (type 3122) and the tariff contexts (type 3103) are sent, TB02-1 is consulted, and field 0
    ''' of occurrence 0 is divided by 1000: "1000" gives 1 and "500" gives 0.5.
    ''' </summary>
    Public Function CCAM_RecupTauxAssociation(ByRef dateref As Date, ByRef assoc As String) As Double
        Dim pcr2 As String, gsv As GroupeSV, rep As Integer
        gsv = New GroupeSV
        CCAM_RecupTauxAssociation = 1
        If Len(assoc) = 0 Then Exit Function

        FISISV_SRT_CommencerZoneEntree()
        gsv.SupprimerChamps()
        gsv.TypeDeGroupe = 3122
        gsv.AjouterChamp(assoc)
        FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)
        gsv.SupprimerChamps()
        gsv.TypeDeGroupe = 3103
        gsv.AjouterChamp(contextetarifairePS(dateref))
        gsv.AjouterChamp(contextetarifaireBS(dateref))
        FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

        pcr2 = "TB02-1"
        rep = FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(dateref, "yyyymmdd"))
        If TrapSSVError(rep, -1, "") = 0 Then
            pcr2 = New String(" ", 1000)
            If FISISV_RecupStruct(0, pcr2, 1000) <> -4 Then
                gsv.Buffer = pcr2
                Return CDbl(gsv.Champ(0)) / 1000
            End If
        End If
    End Function

    ''' <summary>
    ''' On Error Resume Next means a missing column or failed conversion leaves that member at its
    ''' default and carries on. When no row matches, every member stays at its default, with IdPS 0.
    ''' </summary>
    Public Function CCAM_ChargerPraticien(ByRef id As Integer) As CCAM_InfosPraticien
        ' charge les informations contenues dans ccam_InfosPraticien pour un praticien donné
        Dim rs As Recordset
        On Error Resume Next
        rs = CCAM_db.OpenRecordset("select * from CCAM_InfosPraticien where idps = " & id)
        If Not rs.EOF Then
            CCAM_ChargerPraticien.CadreRecherche = rs.Fields("CadreRecherche").Value
            CCAM_ChargerPraticien.IdPS = rs.Fields("IdPS").Value
            CCAM_ChargerPraticien.NomPrenom = rs.Fields("NomPrenom").Value
            CCAM_ChargerPraticien.specialite = rs.Fields("specialite").Value
            CCAM_ChargerPraticien.codeconvention = rs.Fields("codeconvention").Value
            CCAM_ChargerPraticien.IdentificationPS = rs.Fields("identps").Value
            CCAM_ChargerPraticien.CleIdentificationPS = rs.Fields("cleidentps").Value
            CCAM_ChargerPraticien.CaisseExecutant = rs.Fields("CaisseExecutant").Value
            CCAM_ChargerPraticien.OptionParDefaut = rs.Fields("OptionParDefaut").Value
            CCAM_ChargerPraticien.CadreRecherche = rs.Fields("CadreRecherche").Value
            CCAM_ChargerPraticien.NombreMinimumLettres = rs.Fields("NombreMinimumLettres").Value
            CCAM_ChargerPraticien.DefautActivite = rs.Fields("DefautActivite").Value
            CCAM_ChargerPraticien.DefautPhase = rs.Fields("DefautPhase").Value
        End If
    End Function

    ''' <summary>
    ''' specialite falls back to "01" when identtableprat has no praticien row. The function returns
    ''' False only when CCAM_Init fails; otherwise ip is filled from the praticien row and from
    ''' vbcartecps.
    ''' </summary>
    Public Function CCAM_ChargerPraticienCourantDeTablePraticien(ByRef specialite As String, ByRef ip As CCAM_InfosPraticien) As Boolean
        ' charge les informations contenues dans la table praticien 
        Dim rs As Recordset
        rs = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat)
        If rs.EOF Then
            specialite = "01"
        Else
            specialite = rs.Fields("specialite").Value
        End If

        If Not CCAM_Init(tcecini, "general", "baseccam") Then
            MsgBox("Erreur d'ouverture de la base CCAM.", MsgBoxStyle.Critical, "TransCAM")
            Return False
        End If
        ip.IdPS = identtableprat
        ip.NomPrenom = videsinull(rs.Fields("nomps")) & " " & videsinull(rs.Fields("prenomps"))
        ip.specialite = specialite
        ip.codeconvention = videsinull(rs.Fields("codconventionnel"))
        ip.IdentificationPS = Left(rs.Fields("noidentnat").Value, 8)
        ip.CleIdentificationPS = videsinull(rs.Fields("cleidentnat"))
        ip.CaisseExecutant = vbcartecps.CaisseExecutant
        ip.OptionParDefaut = zerosinull(rs.Fields("detailOptionRechCCAM"))
        ip.CadreRecherche = zerosinull(rs.Fields("detailCadreRechCCAM"))
        ip.NombreMinimumLettres = zerosinull(rs.Fields("detailMinLettresRechCCAM"))
        ip.DefautActivite = videsinull(rs.Fields("defautCodeActivite"))
        ip.DefautPhase = videsinull(rs.Fields("defautCodePhase"))
        Return True
    End Function

    ''' <summary>
    ''' Returns False when VerifierDernier is set and IdPS equals the previous call's IdPS, or when
    ''' the write fails.
    ''' </summary>
    Public Function CCAM_StockerPraticien(ByRef infosprat As CCAM_InfosPraticien, ByRef SeulementSiPasExiste As Boolean, ByRef VerifierDernier As Boolean) As Boolean
        ' stocke un praticien donnée dans ccam_praticienadapte. Renvoi TRUE si l'enregistrement doit être enregistré, FALSE sinon
        Dim rs As Recordset
        On Error GoTo ERREURSTOCKAGE
        If VerifierDernier And infosprat.IdPS = dernierIdPS Then Return False
        ' A new row takes blank DefautActivite as "1" and blank DefautPhase as "0"; the update
        ' branch applies the same defaults.
        rs = CCAM_db.OpenRecordset("select * from CCAM_InfosPraticien where idps = " & infosprat.IdPS)
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("CadreRecherche").Value = infosprat.CadreRecherche
            rs.Fields("IdPS").Value = infosprat.IdPS
            rs.Fields("NomPrenom").Value = infosprat.NomPrenom
            rs.Fields("specialite").Value = infosprat.specialite
            rs.Fields("codeconvention").Value = infosprat.codeconvention
            rs.Fields("identps").Value = infosprat.IdentificationPS
            rs.Fields("cleidentps").Value = infosprat.CleIdentificationPS
            rs.Fields("CaisseExecutant").Value = infosprat.CaisseExecutant
            rs.Fields("OptionParDefaut").Value = infosprat.OptionParDefaut
            rs.Fields("CadreRecherche").Value = infosprat.CadreRecherche
            rs.Fields("NombreMinimumLettres").Value = infosprat.NombreMinimumLettres
            rs.Fields("DefautActivite").Value = IIf(Trim(infosprat.DefautActivite) = "", "1", infosprat.DefautActivite)
            rs.Fields("DefautPhase").Value = IIf(Trim(infosprat.DefautPhase) = "", "0", infosprat.DefautPhase)
            rs.Update()
        ElseIf Not SeulementSiPasExiste Then
            rs.Edit()
            rs.Fields("CadreRecherche").Value = infosprat.CadreRecherche
            rs.Fields("NomPrenom").Value = infosprat.NomPrenom
            rs.Fields("specialite").Value = infosprat.specialite
            rs.Fields("codeconvention").Value = infosprat.codeconvention
            rs.Fields("identps").Value = infosprat.IdentificationPS
            rs.Fields("cleidentps").Value = infosprat.CleIdentificationPS
            rs.Fields("CaisseExecutant").Value = infosprat.CaisseExecutant
            rs.Fields("OptionParDefaut").Value = infosprat.OptionParDefaut
            rs.Fields("CadreRecherche").Value = infosprat.CadreRecherche
            rs.Fields("NombreMinimumLettres").Value = infosprat.NombreMinimumLettres
            rs.Fields("DefautActivite").Value = IIf(Trim(infosprat.DefautActivite) = "", "1", infosprat.DefautActivite)
            rs.Fields("DefautPhase").Value = IIf(Trim(infosprat.DefautPhase) = "", "0", infosprat.DefautPhase)
            rs.Update()
        End If
        rs.Close()
        ' dernierIdPS is updated only once the row is written.
        dernierIdPS = infosprat.IdPS
        Return True

ERREURSTOCKAGE:
        ' rs is still Nothing when the error happens before OpenRecordset.
        If Not rs Is Nothing Then rs.Close()
        Return False
    End Function

    ''' <summary>
    ''' Last IdPS recorded by CCAM_StockerPraticien. It starts at 0, so a first call with
    ''' VerifierDernier and IdPS 0 returns False.
    ''' </summary>
    Private dernierIdPS As Integer
    ''' <summary>
    ''' Refills the combo with the keywords that start with its current text, using the Jet *
    ''' wildcard, and puts the typed text back afterwards. Empty text, or any error, leaves the list
    ''' empty.
    ''' </summary>
    Public Sub CCAM_ChargerMC(ByRef c As ComboBox)
        Dim rs As Recordset, s1 As String, s2 As String

        On Error GoTo L1
        If Len(c.Text) > 0 Then
            Cursor.Current = Cursors.WaitCursor

            s2 = PrepareForSQL(c.Text)
            s1 = c.Text
            rs = CCAM_db.OpenRecordset("select * from CCAM_MotsCles where mc like '" & s2 & "*'")
            c.Items.Clear()
            While Not rs.EOF
                c.Items.Add(Trim(rs.Fields("mc").Value))
                rs.MoveNext()
            End While
            rs.Close()
            c.Text = s1

            Cursor.Current = Cursors.Default
        Else
            c.Items.Clear()
        End If
        Exit Sub

L1:
        c.Items.Clear()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Consults CCAM-10 for the act on today's date and returns field 0 of a type-3112 occurrence
    ''' 0; every other outcome gives an empty string.
    ''' </summary>
    Public Function CCAM_Rembourse(ByRef acte As String) As String
        Dim pcr As GroupeSV, rep As Integer, pcr2 As String
        pcr = New GroupeSV
        CCAM_Rembourse = ""

        pcr2 = "CCAM-10"
        pcr.SupprimerChamps()
        pcr.TypeDeGroupe = 3100
        pcr.AjouterChamp(acte)
        FISISV_SRT_CommencerZoneEntree()
        FISISV_SRT_CompleterZoneEntree(pcr.Buffer, pcr.Taillebuffer)

        rep = FISISV_SRT_ConsulterDonnee(pcr2, VB6.Format(Today, "yyyymmdd"))
        If rep = 0 Then
            pcr2 = New String(" ", 30000)
            If FISISV_RecupStruct(0, pcr2, 30000) = 3112 Then
                pcr.Buffer = pcr2
                Return pcr.Champ(0)
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' CCAM_Init with tcecini, section "general" and key "baseccam", the same arguments
    ''' CCAM_ChargerPraticienCourantDeTablePraticien uses.
    ''' </summary>
    Public Function initialiserCCAM() As Boolean
        If CCAM_Init(tcecini, "general", "baseccam") Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Rebuilds the act text from a row. Grouped rows give the bare act code. Otherwise the text is
    ''' the quantity when it is above 1, the code, the coefficient through MontantVirgule2Point when
    ''' it is positive and not 1, and "/" plus the divisor when it is not 1. Null columns are left
    ''' out. For example, qte 3, acte "ABC", coefficient 1 and diviseur 2 give "3ABC/2".
    ''' </summary>
    Public Function ReconstituerActe(ByRef rs As Recordset) As String
        Dim r As String
        r = ""
        If Trim(NullDonneVide(rs.Fields("regroupement"))) = "" Then
            If Not IsDBNull(rs.Fields("qte").Value) Then
                If rs.Fields("qte").Value > 1 Then r = r & rs.Fields("qte").Value
            End If
            r = r & rs.Fields("acte").Value
            If Not IsDBNull(rs.Fields("coefficient").Value) Then
                If rs.Fields("coefficient").Value > 0 And rs.Fields("coefficient").Value <> 1 Then r = r & MontantVirgule2Point(rs.Fields("coefficient").Value)
            End If
            If Not IsDBNull(rs.Fields("diviseur").Value) Then
                If rs.Fields("diviseur").Value <> 1 Then r = r & "/" & rs.Fields("diviseur").Value
            End If

        Else
            r = rs.Fields("acte").Value
        End If
        Return r
    End Function


End Module
