' Keeps a local DAO copy of the CCAM referential (act list, category tree and keywords) and
' answers act questions through the FISISV_SRT_* library calls. Every referential query follows
' the same order. CommencerZoneEntree opens an input zone and CompleterZoneEntree adds one or more
' GroupeSV buffers to it. ConsulterDonnee then runs a query code for a yyyymmdd date, and
' FISISV_RecupStruct copies reply structures, by index, into a string that a GroupeSV parses into
' fields. CCAM_Init must open CCAM_db before indexing or any parameter, practitioner or keyword
' access. The public entry points store their options in module globals, reindex only when the
' referential version changed, then show a modal form. Option Compare Text makes string
' comparisons, Select Case ranges and InStr in this module case-insensitive.
Option Compare Text


Imports DAO
Imports Microsoft.VisualBasic.Compatibility


Module CCAMmod

    ''' <summary>
    ''' Practitioner settings, stored as one row per idps in CCAM_InfosPraticien by
    ''' CCAM_StockerPraticien and read back by CCAM_ChargerPraticien.
    ''' </summary>
    Public Structure CCAM_InfosPraticien
        Public IdPS As Integer
        Public NomPrenom As String
        Public specialite As String
        ''' <summary>
        ''' VBFixedString and MarshalAs ByValArray give codeconvention, IdentificationPS,
        ''' CleIdentificationPS and CaisseExecutant fixed widths of 1, 8, 1 and 3 characters for VB
        ''' file I/O and marshalling.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1), VBFixedString(1)> _
        Public codeconvention As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8), VBFixedString(8)> _
        Public IdentificationPS As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1), VBFixedString(1)> _
        Public CleIdentificationPS As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3), VBFixedString(3)> _
        Public CaisseExecutant As String
        Public OptionParDefaut As Short
        Public CadreRecherche As Short
        Public NombreMinimumLettres As Short
        ''' <summary>
        ''' When blank, CCAM_StockerPraticien stores "1" for DefautActivite and "0" for DefautPhase.
        ''' </summary>
        Public DefautActivite As String
        Public DefautPhase As String
    End Structure

    ''' <summary>
    ''' One selected act, with activity, phase, short and long labels and amount; CCAM_Recherche
    ''' returns it through oCCAM_ActeSelect.
    ''' </summary>
    Public Structure CCAM_ActeSelect
	Public code As String
	Public activite As String
	Public phase As String
	Public libelle As String
	Public libellelong As String
	Public montant As Decimal
End Structure

''' <summary>
''' CCAM_Recherche returns this value after its dialog closes; nothing in this module resets it, so
''' a call that shows no dialog returns whatever the previous selection left here.
''' </summary>
Public oCCAM_ActeSelect As CCAMmod.CCAM_ActeSelect

''' <summary>
''' Capacities, in characters, of the Space$ strings handed to FISISV_RecupStruct: whole act list,
''' keyword list, one act's data, and one act's notes.
''' </summary>
Public Const CCAM_TAILLE_BUFFER_LISTE_ACTE As Integer = 100000
Public Const CCAM_TAILLE_BUFFER_LISTE_MC As Integer = 100000
Public Const CCAM_TAILLE_BUFFER_LECTURE_ACTE As Short = 20000
Public Const CCAM_TAILLE_BUFFER_LECTURE_NOTES As Short = 30000
Public Const CCAM_TITRE As String = "FISI - Gestion de la CCAM"
''' <summary>
''' Opened once by CCAM_Init and kept open; every later CCAM_Init returns True at once without
''' reading the ini files again.
''' </summary>
Public CCAM_db As Database
Public CCAM_ini As String
''' <summary>
''' Open only while CCAM_Indexation runs; CCAM_CreerActe and CCAM_CreerArborescence write through
''' them, and CCAM_FermerIndexation closes them and sets them to Nothing.
''' </summary>
Public CCAM_acte As Recordset
Public CCAM_arbo As Recordset
Public CCAM_ReferentielAsauver As Boolean

''' <summary>
''' Options from the latest CCAM_Recherche, CCAM_Detail or CCAM_Donnees call; each entry point
''' overwrites only the ones it takes, so CCAM_Detail, for example, leaves CCAM_bAvecSelection and
''' CCAM_DefautSpecialite as an earlier call set them.
''' </summary>
Public CCAM_TcsoinIni As String
Public CCAM_CodeActe As String
Public CCAM_bAvecSelection As Boolean
Public CCAM_bAvecModification As Boolean
Public CCAM_bAvecAutresDonnees As Boolean
Public CCAM_DefautCodeActivite As String
Public CCAM_DefautCodePhase As String
Public CCAM_DefautNoCaisseExecutant As String
Public CCAM_DateReference As Date
Public CCAM_DefautSpecialite As String

''' <summary>
''' Rebuilds CCAM_Arborescence, CCAM_Acte and CCAM_MotsCles from the referential when its version
''' differs from the versions stored in ccam_parametres, or always when bForcerReindexation is set;
''' returns False on a library or runtime error, True when up to date, declined or finished.
''' </summary>
Public Function CCAM_Indexation(ByRef bForcerReindexation As Boolean, ByRef bAvecFenetre As Boolean) As Boolean
    ' les codes retour
    Dim iret As Integer
    Dim buf As String
    Dim sVersionReferentiel As String
    Dim sVersionCCAM As String
    Dim sDateModificationReferentiel As String
    Dim sVersionReferentielBin As String
    Dim sVersionCCAMBin As String
    Dim sDateModificationReferentielBin As String

    ' chaines a zunnuler
    Dim sLibelleCourt As String
    Dim sLibelle As String
    Dim sNotes As String
    Dim gsvreference As String

    ' groupes
    Dim gsvIndexation As New GroupeSV       ' groupe de reponse d'indexation : liste des actes
    Dim gsvActeApprofondi As New GroupeSV   ' groupe de reponse d'approfondissement d'un acte
    Dim gsvNotesActe As New GroupeSV        ' notes portees a un acte
    Dim gsvMotsCles As GroupeSV             ' mots cles
    Dim gsvVersion As New GroupeSV          ' version du referentiel
    Dim gsvtmp As New GroupeSV

    ' vars index
    Dim i As Integer
    Dim idParent As Integer
    Dim rsMotsCles As Recordset
    Dim bufVersion As New VB6.FixedLengthString(255)

    ' Before the progress window appears, runtime errors go straight to the message at TRAPERREUR.
    On Error GoTo TRAPERREUR

    ' The version read must come first: the FISISV_RecupStruct(0, ...) below reads its reply.
    iret = FISISV_SRT_LireVersion()

    Select Case iret

        ' DF00 gets its own message pointing at tablebin.srt and modifref.srt; any other return
        ' goes through TrapSSVError, and a True result there ends indexing with False.
        Case &HDF00  ' référentiel autre

            MsgBox("Erreur SESAM Vitale DF00 : Impossible de charger le référentiel CCAM" & vbCrLf & _
                    vbCrLf & _
                    "Causes possibles : " & vbCrLf & _
                    vbCrLf & _
                    "- Le référentiel CCAM (tablebin.srt) a été mis à jour sur votre ordinateur et le fichier des modifications (modifref.srt) n'est plus compatible. Ce fichier doit être supprimé." & vbCrLf & _
                    vbCrLf & _
                    "- Le référentiel CCAM n'est pas installé correctement." & vbCrLf & _
                    vbCrLf, _
                    MsgBoxStyle.Critical, CCAM_TITRE)

            Cursor.Current = System.Windows.Forms.Cursors.Default
            CCAM_Indexation = False

            Exit Function

        Case Else   ' tout va bien

            If TrapSSVError(iret) Then

                Cursor.Current = System.Windows.Forms.Cursors.Default
                CCAM_Indexation = False
                Exit Function

            End If

    End Select

    ' The version reply is parsed as field 0 referential version, field 1 CCAM version, field 2
    ' modification date, the same order CCAM_AffichageVersionReferentiel shows.
    buf = Space$(500)

    iret = FISISV_RecupStruct(0, buf, 500)

    If iret < 0 Then

        Call TrapSSVError(iret)

    End If

    gsvVersion.Buffer = buf

    sVersionReferentielBin = gsvVersion.Champ(0)
    sVersionCCAMBin = gsvVersion.Champ(1)
    sDateModificationReferentielBin = gsvVersion.Champ(2)

    If Not bForcerReindexation Then

        sVersionReferentiel = CCAM_LireParametre("VersionReferentiel")
        sVersionCCAM = CCAM_LireParametre("VersionCCAM")
        sDateModificationReferentiel = CCAM_LireParametre("DateModification")

        ' Only the two versions decide; the modification date is read and later stored but does
        ' not take part in the test. When both match, the tables are left untouched and True is
        ' returned.
        If sVersionReferentielBin = sVersionReferentiel And _
            sVersionCCAMBin = sVersionCCAM Then

            CCAM_Indexation = True

            Exit Function

        End If


        ' Answering No returns True with the old tables; the stored versions still differ, so the
        ' next entry point asks again.
        If MsgBox("Le référentiel CCAM a été mis à jour sur votre ordinateur." & vbCrLf & _
            "TransCAM doit procéder à une réindexation de la base de données CCAM." & vbCrLf & _
            "Ce traitement peut durer de 1 à 5 minutes selon la puissance de votre ordinateur." & vbCrLf & vbCrLf & _
            "Voulez-vous démarrer l'indexation maintenant ?", vbYesNo + vbInformation, CCAM_TITRE) = vbNo Then

            CCAM_Indexation = True
            Exit Function

        End If

    End If

    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

    If bAvecFenetre Then

        CCAMreindex.Show()
        CCAMreindex.Label1.Text = "Préparation de l'indexation..."
        ' The progress window is placed 20 pixels inside frmMain, below the top of Formsoin.
        CCAMreindex.Left = frmMain.Left + 20
        CCAMreindex.Top = frmMain.Top + Formsoin.Top + 20
        CCAMreindex.Activate()

    End If

    Application.DoEvents()

    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

    ' From here on an error closes the progress window at ANNULERREINDEXCAM and then falls through
    ' into the message at TRAPERREUR.
    On Error GoTo ANNULERREINDEXCAM

    ' The stored versions are blanked before any table is emptied and written again only at the
    ' very end, so a run that stops midway leaves empty values that differ from the referential's
    ' versions, and the next call reindexes.
    iret = CCAM_EcrireParametre("VersionReferentiel", "")
    iret = CCAM_EcrireParametre("VersionCCAM", "")
    iret = CCAM_EcrireParametre("DateModification", "")

    ' Both tables are emptied and then refilled through the two shared recordsets opened next,
    ' which the act and tree helpers need open.
    CCAM_db.Execute("delete from CCAM_Arborescence")
    CCAM_db.Execute("delete from CCAM_Acte")

    CCAM_arbo = CCAM_db.OpenRecordset("select * from CCAM_Arborescence")
    CCAM_acte = CCAM_db.OpenRecordset("select * from CCAM_Acte")

    ' An empty filter returns every act: field 0 of the reply holds the count and fields 1 to
    ' count the act codes, which is how the loop below reads it.
    iret = FISISV_SRT_RechercherParFiltre("")

    If TrapSSVError(iret) Then

        Call CCAM_FermerIndexation(bAvecFenetre)
        Cursor.Current = System.Windows.Forms.Cursors.Default

        CCAM_Indexation = False

        Exit Function

    End If

    buf = Space$(CCAM_TAILLE_BUFFER_LISTE_ACTE)

    iret = FISISV_RecupStruct(0, buf, CCAM_TAILLE_BUFFER_LISTE_ACTE)

    If iret < 0 Then

        Call TrapSSVError(iret)

    End If

    gsvIndexation.Buffer = buf

    buf = ""

    If bAvecFenetre Then

        CCAMreindex.Gauge1.Minimum = 0
        ' Gauge maximum is the act count from field 0, so Gauge1.Value = i runs from 1 to the
        ' count.
        CCAMreindex.Gauge1.Maximum = CShort(gsvIndexation.Champ(0))
        CCAMreindex.Label1.Text = ""


    End If

    Application.DoEvents()
    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

    ' One group of type 3100 with a single field is built once; each pass only replaces field 0
    ' with the current act code and sends its buffer again.
    gsvtmp.SupprimerChamps()
    gsvtmp.TypeDeGroupe = 3100
    gsvtmp.AjouterChamp("")

    For i = 1 To CInt(gsvIndexation.Champ(0))

        If bAvecFenetre Then

            CCAMreindex.Gauge1.Value = i
            CCAMreindex.Label1.Text = "Indexation de la CCAM en cours, acte " & _
                                        CStr(CCAMreindex.Gauge1.Value) & "/" & _
                                        CStr(CCAMreindex.Gauge1.Maximum)
            CCAMreindex.Activate()

        End If

        Application.DoEvents()
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        gsvtmp.Champ(0) = gsvIndexation.Champ(i)

        ' A fresh input zone per act: CompleterZoneEntree appends to the current zone
        ' (CCAM_ModificateursCompatibles sends two groups into one), so reusing a zone would stack
        ' earlier act codes.
        iret = FISISV_SRT_CommencerZoneEntree()

        If TrapSSVError(iret) Then

            Call CCAM_FermerIndexation(bAvecFenetre)
            Cursor.Current = System.Windows.Forms.Cursors.Default
            CCAM_Indexation = False
            Exit Function

        End If

        iret = FISISV_SRT_CompleterZoneEntree(gsvtmp.Buffer, gsvtmp.Taillebuffer)

        If TrapSSVError(iret) Then

            Call CCAM_FermerIndexation(bAvecFenetre)
            Cursor.Current = System.Windows.Forms.Cursors.Default
            CCAM_Indexation = False
            Exit Function

        End If

        ' CCAM-16a is queried at today's date; a D003 return skips the act completely, with no
        ' tree node and no CCAM_Acte row, while other non-zero returns go through TrapSSVError.
        iret = FISISV_SRT_ConsulterDonnee("CCAM-16a", VB6.Format(Now, "yyyymmdd"))

        If iret <> &HD003 Then

            If TrapSSVError(iret) Then

                Call CCAM_FermerIndexation(bAvecFenetre)
                Cursor.Current = System.Windows.Forms.Cursors.Default
                CCAM_Indexation = False
                Exit Function

            End If

            buf = Space$(CCAM_TAILLE_BUFFER_LECTURE_ACTE)

            iret = FISISV_RecupStruct(0, buf, CCAM_TAILLE_BUFFER_LECTURE_ACTE)

            If iret < 0 Then

                Call TrapSSVError(iret)

            End If

            gsvActeApprofondi.Buffer = buf

            ' Builds or reuses the chain of tree nodes described by the reply and returns the id
            ' of the deepest one, which becomes the act's parent.
            idParent = CCAM_CreerArborescence(gsvActeApprofondi, 1)

            ' les libelles, courts et longs
            iret = FISISV_SRT_ConsulterDonnee("CCAM-7", VB6.Format(Now, "yyyymmdd"))

            If TrapSSVError(iret) Then

                Call CCAM_FermerIndexation(bAvecFenetre)
                Cursor.Current = System.Windows.Forms.Cursors.Default
                CCAM_Indexation = False
                Exit Function

            End If

            buf = Space$(CCAM_TAILLE_BUFFER_LECTURE_ACTE)

            iret = FISISV_RecupStruct(0, buf, CCAM_TAILLE_BUFFER_LECTURE_ACTE)

            If iret < 0 Then

                Call TrapSSVError(iret)

            End If

            gsvNotesActe.Buffer = buf

            sLibelleCourt = Left$(gsvNotesActe.Champ(0), 70)

            iret = FISISV_SRT_ConsulterDonnee("CCAM-8", VB6.Format(Now, "yyyymmdd"))

            If TrapSSVError(iret) Then

                Call CCAM_FermerIndexation(bAvecFenetre)
                Cursor.Current = System.Windows.Forms.Cursors.Default
                CCAM_Indexation = False
                Exit Function

            End If

            buf = Space$(CCAM_TAILLE_BUFFER_LECTURE_ACTE)
            iret = FISISV_RecupStruct(0, buf, CCAM_TAILLE_BUFFER_LECTURE_ACTE)

            If iret < 0 Then

                Call TrapSSVError(iret)
            End If

            ' gsvNotesActe is reparsed from each new reply, so only field 0 of the latest query is
            ' read each time.
            gsvNotesActe.Buffer = buf

            sLibelle = gsvNotesActe.Champ(0)

            ' les notes
            iret = FISISV_SRT_ConsulterDonnee("CCAM-11", VB6.Format(Now, "yyyymmdd"))

            If TrapSSVError(iret) Then

                Call CCAM_FermerIndexation(bAvecFenetre)
                Cursor.Current = System.Windows.Forms.Cursors.Default
                CCAM_Indexation = False
                Exit Function

            End If

            ' Notes get the larger 30000-character buffer.
            buf = Space$(CCAM_TAILLE_BUFFER_LECTURE_NOTES)
            iret = FISISV_RecupStruct(0, buf, CCAM_TAILLE_BUFFER_LECTURE_NOTES)

            If iret < 0 Then

                Call TrapSSVError(iret)

            End If

            gsvNotesActe.Buffer = buf

            sNotes = gsvNotesActe.Champ(0)

            ' Stores the act with its labels, notes and the tree node id found above.
            Call CCAM_CreerActe(gsvIndexation.Champ(i), sLibelleCourt, sLibelle, _
                                  sNotes, idParent)

        End If

    Next i

    ' les mots cles
    gsvMotsCles = New GroupeSV

    ' The keyword query sends no input group: the zone is opened and TB21-1 is consulted directly.
    iret = FISISV_SRT_CommencerZoneEntree()

    If TrapSSVError(iret) Then

        Call CCAM_FermerIndexation(bAvecFenetre)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        CCAM_Indexation = False
        Exit Function

    End If

    gsvMotsCles.SupprimerChamps()

    iret = FISISV_SRT_ConsulterDonnee("TB21-1", VB6.Format(Now, "yyyymmdd"))

    If TrapSSVError(iret) Then

        Call CCAM_FermerIndexation(bAvecFenetre)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        CCAM_Indexation = False
        Exit Function

    End If

    gsvreference = Space$(CCAM_TAILLE_BUFFER_LISTE_MC)
    iret = FISISV_RecupStruct(0, gsvreference, CCAM_TAILLE_BUFFER_LISTE_MC)

    gsvMotsCles.Buffer = gsvreference

    If bAvecFenetre Then

        CCAMreindex.Label1.Text = "Indexation de la CCAM en cours, récupération de la liste des mots-clés"
        CCAMreindex.Activate()
        Application.DoEvents()
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

    End If

    ' nettoyage des mots cles
    CCAM_db.Execute("delete from CCAM_MotsCles")
    rsMotsCles = CCAM_db.OpenRecordset("select * from CCAM_MotsCles")

    ' Field 0 is skipped and the last index is NombreDeChamps - 1; with 4 fields, keywords come
    ' from fields 1, 2 and 3. Each is cut to 50 characters.
    For i = 1 To gsvMotsCles.NombreDeChamps - 1

        rsMotsCles.AddNew()
        rsMotsCles.Fields("mc").Value = Left$(gsvMotsCles.Champ(i), 50)
        rsMotsCles.Update()


    Next i

    ' Writing the versions last is what marks the index as current for the test above.
    iret = CCAM_EcrireParametre("VersionReferentiel", sVersionReferentielBin)
    iret = CCAM_EcrireParametre("VersionCCAM", sVersionCCAMBin)
    iret = CCAM_EcrireParametre("DateModification", sDateModificationReferentielBin)

    rsMotsCles.Close()
    Call CCAM_FermerIndexation(bAvecFenetre)

    Cursor.Current = System.Windows.Forms.Cursors.Default

    CCAM_Indexation = True

    Exit Function

' Reached only for errors raised after the progress window may be open; it closes the window and
' continues into TRAPERREUR, which shows the error number and text and returns False.
ANNULERREINDEXCAM:

    If bAvecFenetre Then

        CCAMreindex.Close()

    End If

TRAPERREUR:

    Cursor.Current = System.Windows.Forms.Cursors.Default

    MsgBox("Une erreur " & Err.Number & " a été rencontrée pendant " & _
            "l'indexation de la base CCAM :" & vbCrLf & _
            ErrorToString() & _
            vbCrLf & vbCrLf & _
            "L'indexation n'a pas été effectuée.", MsgBoxStyle.Critical, CCAM_TITRE)
    CCAM_Indexation = False

End Function

''' <summary>
''' Closes the progress window when one was shown and releases the two indexing recordsets; the
''' Nothing checks let it run again after they are already cleared.
''' </summary>
Private Sub CCAM_FermerIndexation(ByVal bAvecFenetre As Boolean)

    ' ferme la fenetre de progression et les recordsets d'indexation
    If bAvecFenetre Then

        CCAMreindex.Close()

    End If

    If Not CCAM_acte Is Nothing Then

        CCAM_acte.Close()
        CCAM_acte = Nothing

    End If

    If Not CCAM_arbo Is Nothing Then

        CCAM_arbo.Close()
        CCAM_arbo = Nothing

    End If

End Sub

''' <summary>
''' Returns the text before the first CR or LF, without that character; "Chapitre" &amp; vbCrLf
''' &amp; "Notes" gives "Chapitre", and text with no line break is returned whole.
''' </summary>
Private Function CCAM_RecupererPremiereLigne(ByRef p As String) As String

    ' retourne la premiere ligne d'un texte multi lignes
    Dim i As Integer
    Dim c As Short
    Dim ok As Boolean
    Dim res As String

    i = 1
    res = ""

    Do

        c = Asc(Mid$(p, i, 1))

        ok = c <> 10 And c <> 13

        If ok Then

            res = res & Chr$(c)

        End If

        i += 1

        ' The loop also ends once the end of p is passed.
        ok = i <= Len(p) And c <> 10 And c <> 13

    Loop While ok

    CCAM_RecupererPremiereLigne = res

End Function

''' <summary>
''' Keeps only ASCII letters and digits in their order, dropping spaces, punctuation, quotes and
''' accented letters: "Acte 12-B" gives "Acte12B". The result is the search key for tree nodes.
''' </summary>
Private Function CCAM_Compress(ByRef p As String) As String

    Dim i As Integer
    Dim c As Short

    CCAM_Compress = ""

    For i = 1 To Len(p)

        c = Asc(Mid$(p, i, 1))

        If (c >= 65 And c <= 90) Or (c >= 97 And c <= 122) _
            Or (c >= 48 And c <= 57) Then

            CCAM_Compress = CCAM_Compress & Chr$(c)

        End If

    Next i

End Function

''' <summary>
''' Adds an act row with its labels, notes and parent, or, when the code is already present, only
''' updates its parent; the return value is always "".
''' </summary>
Private Function CCAM_CreerActe(ByRef acte As String, ByRef libelle_court As String, _
                                ByRef libelle As String, ByRef notes As String _
                                , ByRef parent As Integer)

    CCAM_CreerActe = ""

    ' Single quotes are doubled so the code fits inside the quoted FindFirst criteria.
    CCAM_acte.FindFirst("acte = '" & Replace(acte, "'", "''") & "'")

    If CCAM_acte.NoMatch Then

        CCAM_acte.AddNew()

        CCAM_acte.Fields("acte").Value = acte
        CCAM_acte.Fields("libelle_court").Value = libelle_court
        CCAM_acte.Fields("libelle").Value = libelle
        CCAM_acte.Fields("notes").Value = notes
        CCAM_acte.Fields("parent").Value = parent
        CCAM_acte.Update()

    Else

        ' For an existing act the labels and notes from the first insertion are kept; only a
        ' different parent id is written.
        If CCAM_acte.Fields("parent").Value <> parent Then

            CCAM_acte.Edit()
            CCAM_acte.Fields("parent").Value = parent
            CCAM_acte.Update()

        End If

    End If

End Function

''' <summary>
''' Keeps in the static toto the longest trimmed length passed in across calls; the value stays
''' inside this procedure.
''' </summary>
Private Sub DebugTailleBufferMax(ByRef p As String)

    ' pour debug
    Static toto As Integer
    If Len(Trim$(p)) > toto Then

        toto = Len(Trim$(p))

    End If

End Sub

''' <summary>
''' Field 0 of gsvarbo holds the number of levels and fields 1 to that number one tree label each,
''' the last field being the top. Recursion reaches the last field first and stores it with parent
''' 0, then each earlier field becomes a child of the node returned below it. With 3 levels, field 3
''' gets niveau 1, field 1 niveau 3, and the id of field 1's node is returned.
''' </summary>
Private Function CCAM_CreerArborescence(ByRef gsvarbo As GroupeSV, ByRef Index As Integer) As Integer

    '  retourne le column id du noeud créé ou mis à jour
    ' cette fonction est récursive

    ' vars
    Dim libelle As String
    Dim libelle_r As String
    Dim notes As String
    Dim id As Integer

    ' Val turns field 0 into the level count; when Index reaches it, the node is a root with
    ' parent 0.
    If Index < Val(gsvarbo.Champ(0)) Then

        id = CCAM_CreerArborescence(gsvarbo, Index + 1)

    Else

        id = 0

    End If

    ' Label is the first line of the field cut to 255 characters, and libelle_r its compressed
    ' search key.
    libelle = CCAM_RecupererPremiereLigne(gsvarbo.Champ(Index))
    libelle = Left$(libelle, 255)
    libelle_r = CCAM_Compress(libelle)

    ' Notes are what follows the label; for "Titre" & vbCrLf & "Note", Right$ leaves vbCrLf &
    ' "Note", Trim$ removes only spaces, and the CR/LF strip gives "Note".
    notes = Trim$(Right$(gsvarbo.Champ(Index), Len(gsvarbo.Champ(Index)) - Len(libelle)))
    notes = CCAM_EnleverPremiersCRLF(notes)

    ' Nodes are matched on the compressed label and parent, so labels under one parent that differ
    ' only in spacing, punctuation or accented letters share one node. libelle_r cannot contain a
    ' quote, so the criteria literal needs no escaping.
    CCAM_arbo.FindFirst("libelle_recherche = '" & libelle_r & "' and parent = " & id)

    If Not CCAM_arbo.NoMatch Then

        ' noeud déjà existant
        id = CCAM_arbo.Fields("id").Value

    Else

        ' noeud pré-inexistant
        CCAM_arbo.AddNew()

        CCAM_arbo.Fields("libelle").Value = libelle
        CCAM_arbo.Fields("libelle_recherche").Value = libelle_r
        CCAM_arbo.Fields("notes").Value = notes
        ' niveau counts from the top: count 3 and Index 3 give 1, Index 1 gives 3.
        CCAM_arbo.Fields("niveau").Value = gsvarbo.Champ(0) - Index + 1
        CCAM_arbo.Fields("parent").Value = id
        ' The new row's id is read after AddNew and before Update, and that value is what the
        ' function returns.
        id = CCAM_arbo.Fields("id").Value

        CCAM_arbo.Update()

    End If

    CCAM_CreerArborescence = id

End Function

''' <summary>
''' Removes leading CR and LF characters only; p is ByRef and reassigned, so the caller's variable
''' is stripped as well.
''' </summary>
Private Function CCAM_EnleverPremiersCRLF(ByRef p As String) As String

    If Len(p) = 0 Then
        Return ""
    End If

    While Len(p) > 0 AndAlso (Asc(Left$(p, 1)) = 10 Or Asc(Left$(p, 1)) = 13)

        p = Right$(p, Len(p) - 1)

    End While

    CCAM_EnleverPremiersCRLF = p

End Function

''' <summary>
''' Opens CCAM_db once per process and keeps it; the database path comes from [section] Champ in
''' FISIccam.ini, or from the same key in fichierini when the first file gives nothing.
''' </summary>
Public Function CCAM_Init(ByRef fichierini As String, ByRef section As String, ByRef Champ As String) As Boolean

    Dim c As Integer
    Dim s As String

    s = Space$(255)

    If Not CCAM_db Is Nothing Then

        CCAM_Init = True
        Exit Function

    End If

    ' ouverture du fichier TCam
    c = GetPrivateProfileString(section, Champ, "", s, 255, "FISIccam.ini")

    If c = 0 Then

        ' In fichierini a missing key falls back to bd\CCAM.mdb under the application folder.
        c = GetPrivateProfileString(section, Champ, My.Application.Info.DirectoryPath & "\bd\CCAM.mdb", s, 255, fichierini)

    End If

    On Error GoTo BASEINVALIDE

    ' Left$(s, c) drops the padding that Space$ put in the 255-character buffer.
    CCAM_db = DAODBEngine_definst.OpenDatabase(Left$(s, c))

    CCAM_ini = fichierini

    CCAM_Init = True

    Exit Function
BASEINVALIDE:

    ' For these two error numbers the message names the path tried and the ini key to check; any
    ' other error gets a generic message. Both cases return False with CCAM_db still Nothing, so
    ' the next call tries again.
    If Err.Number = 3044 Or Err.Number = 3024 Then

        MsgBox("Erreur " & Err.Number & " : " & ErrorToString() & _
                vbCrLf & vbCrLf & _
                "Impossible d'ouvrir la base de données CCAM (" & Left$(s, c) & ")" & _
                vbCrLf & _
                "Vérifiez la présence de la base et le paramètre [" & section & "/" & Champ & "]" & _
                " du fichier '" & fichierini & "'", MsgBoxStyle.Critical, CCAM_TITRE)

    Else

        MsgBox("Erreur " & Err.Number & " : " & ErrorToString() & vbCrLf & _
                    vbCrLf & _
                    "Impossible d'initialiser les fonctions CCAM", MsgBoxStyle.Critical, CCAM_TITRE)

    End If

    CCAM_Init = False

End Function

''' <summary>
''' Reads one value from the ccam_parametres key/value table; a missing key gives "".
''' </summary>
Private Function CCAM_LireParametre(ByRef param As String) As String

    Dim rs As Recordset

    rs = CCAM_db.OpenRecordset("select * from ccam_parametres where parametre = '" & Replace(param, "'", "''") & "'")

    If rs.EOF Then

        CCAM_LireParametre = ""

    Else

        CCAM_LireParametre = rs.Fields("valeur").Value

    End If

    rs.Close()

End Function

''' <summary>
''' Inserts the key when absent, otherwise overwrites its value; it returns True whenever it
''' returns, and a DAO error is left to the caller's handler.
''' </summary>
Private Function CCAM_EcrireParametre(ByRef param As String, ByRef valeur As String) As Boolean

    Dim rs As Recordset

    rs = CCAM_db.OpenRecordset("select * from ccam_parametres where parametre = '" & Replace(param, "'", "''") & "'")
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

    CCAM_EcrireParametre = True

End Function

''' <summary>
''' Stores the search options in the module globals, opens the database, reindexes if the
''' referential version changed (after the user agrees), then shows the search dialog modally and
''' returns oCCAM_ActeSelect.
''' </summary>
Public Function CCAM_Recherche(ByRef TCsoinIni As String, ByRef bAvecSelection As Boolean, _
                                ByRef bAvecModification As Boolean, ByRef bAvecAutresDonnees As Boolean, _
                                ByRef DefautCodeActivite As String, ByRef DefautCodePhase As String, _
                                ByRef DefautNoCaisseExecutant As String, ByRef DateReference As Date, ByRef specialite As String, ByRef bAvecFenetreReindex As Boolean, Optional ByRef PremieresLettresActe As String = "") As CCAM_ActeSelect

    CCAM_TcsoinIni = TCsoinIni
    CCAM_bAvecSelection = bAvecSelection
    CCAM_bAvecModification = bAvecModification
    CCAM_bAvecAutresDonnees = bAvecAutresDonnees
    CCAM_DefautCodeActivite = DefautCodeActivite
    CCAM_DefautCodePhase = DefautCodePhase
    CCAM_DefautNoCaisseExecutant = DefautNoCaisseExecutant
    CCAM_DateReference = DateReference
    CCAM_DefautSpecialite = specialite

    If CCAM_Init(TCsoinIni, "general", "baseccam") Then

        ' The indexing result is not checked: the dialog opens even when indexing was declined or
        ' failed.
        Call CCAM_Indexation(False, bAvecFenetreReindex)

        ' Non-blank starting letters are trimmed and placed in the act code box before the dialog
        ' opens.
        If Len(Trim$(PremieresLettresActe)) > 0 Then

            CCAMrecherche.rcodeacte.Text = Trim$(PremieresLettresActe)

        End If

        CCAMrecherche.ShowDialog()
        CCAMrecherche = Nothing


    End If

    ' Runs even when CCAM_Init failed, returning the previous selection.
    CCAM_Recherche = oCCAM_ActeSelect

End Function

''' <summary>
''' Stores the act code and options, ensures the database and index are current without a progress
''' window, then shows the detail form modally.
''' </summary>
Public Sub CCAM_Detail(ByVal TCsoinIni As String, ByVal CodeActe As String, _
                        ByVal bAvecModification As Boolean, ByVal DefautCodeActivite As String, ByVal DefautCodePhase As String, _
                        ByVal DefautNoCaisseExecutant As String, ByVal DateReference As Date)

    CCAM_TcsoinIni = TCsoinIni
    CCAM_CodeActe = CodeActe
    CCAM_bAvecModification = bAvecModification
    CCAM_DefautCodeActivite = DefautCodeActivite
    CCAM_DefautCodePhase = DefautCodePhase
    CCAM_DefautNoCaisseExecutant = DefautNoCaisseExecutant
    CCAM_DateReference = DateReference

    If CCAM_Init(TCsoinIni, "general", "baseccam") Then

        Call CCAM_Indexation(False, False)

        CCAMdetail.ShowDialog()
        CCAMdetail = Nothing

    End If

End Sub
''' <summary>
''' Stores its options, ensures the database and index are current without a progress window, sets
''' CCAMdonnees.enchargement to True, then shows the form modally.
''' </summary>
Public Sub CCAM_Donnees(ByRef TCsoinIni As String, ByRef bAvecModification As Boolean, _
                        ByRef DefautNoCaisseExecutant As String, ByRef DateReference As Date)

    CCAM_TcsoinIni = TCsoinIni
    CCAM_bAvecModification = bAvecModification
    CCAM_DefautNoCaisseExecutant = DefautNoCaisseExecutant
    CCAM_DateReference = DateReference

    If CCAM_Init(TCsoinIni, "general", "baseccam") Then

        Call CCAM_Indexation(False, False)

        CCAMdonnees.enchargement = True
        CCAMdonnees.ShowDialog()
        CCAMdonnees = Nothing

    End If

End Sub

''' <summary>
''' Shows the fields of the version reply in one message box; the library return codes are passed to
''' TrapSSVError once and otherwise not checked.
''' </summary>
Public Sub CCAM_AffichageVersionReferentiel()

    ' affiche les version du referentiel utilisé

    Dim gsv As New GroupeSV
    Dim s As String
    Dim ii As Integer

    ii = FISISV_SRT_LireVersion()

    Call TrapSSVError(ii)

    s = Space$(10000)
    ii = FISISV_RecupStruct(0, s, 10000)

    gsv.Buffer = s

    s = "Version de la CCAM utilisée : " & vbCrLf & vbCrLf
    s = s & "Version du réferentiel : " & gsv.Champ(0) & vbCrLf
    s = s & "Version base CCAM : " & gsv.Champ(1) & vbCrLf

    ' A 12-character date is shown as day/month/year from its first 8 characters, read as
    ' YYYYMMDD; any other length is shown unchanged.
    If Len(gsv.Champ(2)) = 12 Then

        s = s & "Date de modification : " & Mid(gsv.Champ(2), 7, 2) & "/" & Mid(gsv.Champ(2), 5, 2) & "/" & Left(gsv.Champ(2), 4) & vbCrLf

    Else

        s = s & "Date de modification : " & gsv.Champ(2) & vbCrLf

    End If

    s = s & "Variante référentiel : " & gsv.Champ(3) & vbCrLf
    s = s & "Commentaire : " & gsv.Champ(4) & vbCrLf
    s = s & "Version partie logicielle : " & gsv.Champ(5) & vbCrLf

    MsgBox(s, MsgBoxStyle.Information, CCAM_TITRE)

End Sub


''' <summary>
''' Returns the text before the first space, trimmed, or all of p trimmed when there is no space;
''' with a leading space InStr returns 1 and the result is "".
''' </summary>
Public Function CCAM_RenvoyerCodeCombo(ByRef p As String) As String

    ' renvoit le mot avant le premier espace dans p
    Dim i As Short

    i = InStr(1, p, " ", CompareMethod.Text)

    If i = 0 Then

        CCAM_RenvoyerCodeCombo = Trim$(p)

    Else

        CCAM_RenvoyerCodeCombo = Trim$(Left$(p, i - 1))

    End If

End Function


''' <summary>
''' Returns True when any reply structure of CCAM-32a for the act and activity has a first field
''' that, formatted with "00", equals pSpecialite.
''' </summary>
Public Function OBSOLETE_CCAM_ActeCompatibleSpecialite(ByRef pDate As Date, ByRef pActe As String, ByRef pSpecialite As String, ByRef pActivite As String) As Boolean

    Dim gsv As GroupeSV
    Dim s As String
    Dim ii As Integer
    Dim i As Integer

    gsv = New GroupeSV

    gsv.SupprimerChamps()

    gsv.TypeDeGroupe = 3101

    gsv.AjouterChamp(pActe)
    gsv.AjouterChamp(pActivite)

    ii = FISISV_SRT_CommencerZoneEntree()


    If TrapSSVError(ii) Then

        OBSOLETE_CCAM_ActeCompatibleSpecialite = False
        Exit Function

    End If

    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    If TrapSSVError(ii) Then

        OBSOLETE_CCAM_ActeCompatibleSpecialite = False
        Exit Function

    End If

    ii = FISISV_SRT_ConsulterDonnee("CCAM-32a", VB6.Format(pDate, "yyyymmdd"))

    ' Any non-zero return from the query gives False, without going through TrapSSVError.
    If ii <> 0 Then

        OBSOLETE_CCAM_ActeCompatibleSpecialite = False
        Exit Function

    End If

    i = 0

    ' Structures are read by increasing index while their type is 3110; the first other return
    ' ends the loop with False.
    Do


        s = Space$(1000)

        ii = FISISV_RecupStruct(i, s, 1000)

        If ii = 3110 Then

            gsv.Buffer = s

            If VB6.Format(gsv.Champ(0), "00") = pSpecialite Then

                OBSOLETE_CCAM_ActeCompatibleSpecialite = True
                Exit Function

            End If

        End If

        i += 1

    Loop Until ii <> 3110

    OBSOLETE_CCAM_ActeCompatibleSpecialite = False

End Function

''' <summary>
''' Val reads the leading number and the result is divided by 100: "1234" gives 12.34, "" gives 0.
''' </summary>
Public Function CCAM_Montant2Currency(ByRef mt As String) As Decimal

    CCAM_Montant2Currency = CDec(Val(mt) / 100)

End Function

''' <summary>
''' Reads PrixUnitaire from ActesCCAM in bdd, the acts kept outside the referential; a missing code
''' gives 0.
''' </summary>
Public Function CCAM_RecupMontantHR(ByVal acte As String) As Decimal

    Dim rs As Recordset

    rs = bdd.OpenRecordset("select PrixUnitaire from ActesCCAM where CodeActeCCAM = '" & Replace(acte, "'", "''") & "'")

    If rs.EOF Then

        CCAM_RecupMontantHR = 0

    Else

        CCAM_RecupMontantHR = rs.Fields("PrixUnitaire").Value

    End If

    rs.Close()

End Function

''' <summary>
''' Reads Libelle from ActesCCAM in bdd; a missing code gives "", and videsinull handles the field
''' value.
''' </summary>
Public Function CCAM_RecupLibelleHR(ByVal acte As String) As String

    Dim rs As Recordset

    rs = bdd.OpenRecordset("select Libelle from ActesCCAM where CodeActeCCAM = '" & Replace(acte, "'", "''") & "'")

    If rs.EOF Then

        CCAM_RecupLibelleHR = ""

    Else

        CCAM_RecupLibelleHR = videsinull(rs.Fields("Libelle"))

    End If

End Function

Public Function CCAM_RecupCodeRegroupementHR(ByVal acte As String) As String

    Dim rs As Recordset

    rs = bdd.OpenRecordset("select CodeRegroupement from ActesCCAM where CodeActeCCAM = '" & Replace(acte, "'", "''") & "'")

    If rs.EOF Then

        CCAM_RecupCodeRegroupementHR = ""

    Else

        CCAM_RecupCodeRegroupementHR = videsinull(rs.Fields("CodeRegroupement"))

    End If

End Function


''' <summary>
''' Sends a 3102 group (act, activity, phase) and queries CCAM-37 at pDateRef. Structure 0 of type
''' 3117 gives the amount through CCAM_Montant2Currency; otherwise the result stays 0.
''' outActeModifie is True only when structure 1 has type 3130.
''' </summary>
Public Function CCAM_RecupMontant(ByVal acte As String, ByVal activite As String, ByVal phase As String, ByVal pDateRef As Date, ByRef outActeModifie As Boolean) As Decimal

    Dim sb As String
    Dim gsv As GroupeSV
    Dim ii As Integer

    gsv = New GroupeSV
    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3102
    gsv.AjouterChamp(acte)
    gsv.AjouterChamp(activite)
    gsv.AjouterChamp(phase)

    ' Return codes of the two input-zone calls are not tested; only the query's return decides.
    ii = FISISV_SRT_CommencerZoneEntree()
    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("CCAM-37", VB6.Format(pDateRef, "yyyymmdd"))

    If ii = 0 Then

        sb = Space$(30000)

        If FISISV_RecupStruct(0, sb, 30000) = 3117 Then

            gsv.Buffer = sb
            CCAM_RecupMontant = CCAM_Montant2Currency(gsv.Champ(0))

        End If

        If FISISV_RecupStruct(1, sb, 30000) = 3130 Then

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
''' libLong False queries CCAM-7 (short label), True queries CCAM-8 (long label), always at today's
''' date; a reply whose structure 0 is not of type 3112 gives "".
''' </summary>
Public Function CCAM_RecupLibelle(ByRef libLong As Boolean, ByRef acte As String) As String

    Dim gsv As GroupeSV
    Dim ii As Integer
    Dim sb As String
    Dim mynotetype As String

    gsv = New GroupeSV
    CCAM_RecupLibelle = ""

    If Not libLong Then

        mynotetype = "CCAM-7"

    Else

        mynotetype = "CCAM-8"

    End If

    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3100
    gsv.AjouterChamp(acte)

    ii = FISISV_SRT_CommencerZoneEntree()
    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee(mynotetype, VB6.Format(Today, "yyyymmdd"))

    If ii = 0 Then

        sb = Space$(30000)

        If FISISV_RecupStruct(0, sb, 30000) = 3112 Then

            gsv.Buffer = sb
            CCAM_RecupLibelle = gsv.Champ(0)

        End If

    Else

        CCAM_RecupLibelle = ""

    End If

End Function

''' <summary>
''' True when ActesCCAM in bdd has a row for this code.
''' </summary>
Public Function CCAM_ActeExisteHorsReferentiel(ByRef acte As String) As Boolean

    Dim rs As Recordset

    rs = bdd.OpenRecordset("select * from ActesCCAM where CodeActeCCAM = '" & Replace(acte, "'", "''") & "'")

    CCAM_ActeExisteHorsReferentiel = Not rs.EOF
    rs.Close()

    rs = Nothing

End Function

''' <summary>
''' True only when CCAM-1 at DateReference answers with a 3116 group whose first field is "O"; the
''' two return codes tested below, or any other reply, give False.
''' </summary>
Public Function CCAM_ActeExiste(ByVal DateReference As Date, ByVal acte As String) As Boolean

    Dim ii As Integer


    Dim bufMotCle As New VB6.FixedLengthString(10000)


    ii = FISISV_SRT_CommencerZoneEntree()
    Call TrapSSVError(ii)

    ' Uses the shared gsvmotcle group rather than a local one, so its fields and type are replaced
    ' by this call.
    gsvmotcle.SupprimerChamps()

    gsvmotcle.TypeDeGroupe = 3100
    gsvmotcle.AjouterChamp(acte)
    ii = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)

    Call TrapSSVError(ii)

    ii = FISISV_SRT_ConsulterDonnee("CCAM-1", VB6.Format(DateReference, "yyyymmdd"))

    If ii = 53250 Or ii = 36865 Then

        CCAM_ActeExiste = False
        Exit Function

    End If

    ii = FISISV_RecupStruct(0, bufMotCle.Value, 10000)

    gsvmotcle.Buffer = bufMotCle.Value

    ' TypeDeGroupe is read back after the Buffer assignment, so the reply's own group type is
    ' tested, not the 3100 set above.
    If gsvmotcle.TypeDeGroupe = 3116 Then

        If gsvmotcle.Champ(0) = "O" Then

            CCAM_ActeExiste = True
            Exit Function

        End If

    End If

    CCAM_ActeExiste = False

End Function

''' <summary>
''' Counts how often a practitioner bills one act, activity, phase and amount in CCAM_Praticien: the
''' first use adds a row with frequence 1, later uses add 1. Amounts of 0 or less are not counted.
''' </summary>
Public Sub CCAM_AugmenterFrequenceActe(ByRef db As Database, ByRef IdPS As Integer, ByRef act As String, ByRef montant As Decimal, ByRef activite As String, ByRef phase As String)


    Dim rs As Recordset

    rs = Nothing

    If montant > 0 Then

        ' The amount is written with Mt2SQl so the SQL literal has a dot decimal separator.
        rs = db.OpenRecordset("select * from CCAM_Praticien  where idps = " & CStr(IdPS) & " and code_acte = '" & Replace(act, "'", "''") & "' and montant = " & Mt2SQl(montant) & " and activite = '" & Replace(activite, "'", "''") & "' and phase = '" & Replace(phase, "'", "''") & "' ")


        If rs.EOF Then

            rs.AddNew()

            rs.Fields("idps").Value = IdPS
            rs.Fields("code_acte").Value = act
            rs.Fields("activite").Value = activite
            rs.Fields("phase").Value = phase
            ' Labels are fetched from the referential at today's date, only when the row is
            ' created.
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
''' Copies CStr(mt) and replaces each comma with a dot, so a value that CStr writes as "12,5"
''' becomes "12.5" for SQL; other characters pass unchanged.
''' </summary>
Public Function Mt2SQl(ByRef mt As Decimal) As String

    Dim i As Short
    Dim s As String
    Dim cr As String

    Mt2SQl = ""
    s = CStr(mt)

    For i = 1 To Len(s)

        cr = Mid$(s, i, 1)

        If CStr(cr) = "," Then

            Mt2SQl = Mt2SQl & "."

        Else

            Mt2SQl = Mt2SQl & Mid$(s, i, 1)

        End If

    Next i

End Function

''' <summary>
''' Sends a 3101 group (act, activity), queries CCAM-42 at pDateRef and returns the trimmed first
''' field of a 3118 reply, or "" for any other outcome.
''' </summary>
Public Function CCAM_RecupCodeRegroupement(ByRef pActe As String, ByRef activite As String, ByRef pDateRef As Date) As String

    Dim gsv As New GroupeSV
    Dim sb As String
    Dim ii As Integer

    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3101
    gsv.AjouterChamp(pActe)
    gsv.AjouterChamp(activite)

    ii = FISISV_SRT_CommencerZoneEntree()
    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("CCAM-42", VB6.Format(pDateRef, "yyyymmdd"))

    If ii = 0 Then

        sb = Space$(30000)

        If FISISV_RecupStruct(0, sb, 30000) = 3118 Then

            gsv.Buffer = sb
            CCAM_RecupCodeRegroupement = Trim$(gsv.Champ(0))

        Else

            CCAM_RecupCodeRegroupement = ""

        End If

    Else

        CCAM_RecupCodeRegroupement = ""

    End If


End Function


''' <summary>
''' Sends a 3102 group (act, activity, phase) and queries CCAM-39; a 3117 reply gives the amount
''' divided by 100, any other outcome gives 0.
''' </summary>
Public Function CCAM_RecupSupplementCharge(ByRef acte As String, ByRef activite As String, ByRef phase As String, ByRef pDateRef As Date) As Decimal

    Dim sb As String
    Dim gsv As GroupeSV
    Dim ii As Integer

    gsv = New GroupeSV
    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3102
    gsv.AjouterChamp(acte)
    gsv.AjouterChamp(activite)
    gsv.AjouterChamp(phase)

    ii = FISISV_SRT_CommencerZoneEntree()
    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("CCAM-39", VB6.Format(pDateRef, "yyyymmdd"))

    If ii = 0 Then

        sb = Space$(30000)

        If FISISV_RecupStruct(0, sb, 30000) = 3117 Then

            gsv.Buffer = sb
            CCAM_RecupSupplementCharge = CCAM_Montant2Currency(gsv.Champ(0))

        End If

    Else

        CCAM_RecupSupplementCharge = 0

    End If

End Function

''' <summary>
''' Two steps: CCAM-22 for the act must not answer with a 3118 group whose first field differs from
''' "3"; then CCAM-39 for act, activity and phase must answer with type 3117, whose amount goes into
''' oMontant and the result is True. Every other path returns False with oMontant at 0.
''' </summary>
Public Function CCAM_RecupRemboursementExceptionnel(ByRef acte As String, ByRef activite As String, ByRef phase As String, ByRef pDateRef As Date, ByRef oMontant As Decimal) As Boolean

    Dim sb As String
    Dim gsv As GroupeSV
    Dim ii As Integer

    oMontant = 0

    gsv = New GroupeSV
    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3100
    gsv.AjouterChamp(acte)

    ii = FISISV_SRT_CommencerZoneEntree()

    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("CCAM-22", VB6.Format(pDateRef, "yyyymmdd"))

    If ii = 0 Then

        sb = Space$(30000)

        ' A first reply of another type does not stop the function; only a 3118 reply with a field
        ' other than "3" ends it early.
        If FISISV_RecupStruct(0, sb, 30000) = 3118 Then

            gsv.Buffer = sb

            If gsv.Champ(0) <> "3" Then

                CCAM_RecupRemboursementExceptionnel = False
                Exit Function

            End If

        End If

    Else

        CCAM_RecupRemboursementExceptionnel = False

        Exit Function

    End If

    ' The group is rebuilt as type 3102 with activity and phase added for the amount query.
    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3102
    gsv.AjouterChamp(acte)
    gsv.AjouterChamp(activite)
    gsv.AjouterChamp(phase)

    ii = FISISV_SRT_CommencerZoneEntree()

    ' délégué à complétrr la zone d'entree 
    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("CCAM-39", VB6.Format(pDateRef, "yyyymmdd"))

    If ii = 0 Then

        sb = Space$(30000)

        If FISISV_RecupStruct(0, sb, 30000) = 3117 Then

            gsv.Buffer = sb
            oMontant = CCAM_Montant2Currency(gsv.Champ(0))
            CCAM_RecupRemboursementExceptionnel = True
            Exit Function

        End If

    Else

        CCAM_RecupRemboursementExceptionnel = False

    End If

End Function

''' <summary>
''' True only when TB10-2 at pDateRef answers with a 3116 group whose first field is "O"; a blank
''' modifier gives False. mod1 is ByRef, so the caller's string is trimmed too.
''' </summary>
Public Function CCAM_ModificateurMultiple(ByRef mod1 As String, ByRef pDateRef As Date) As Boolean

    Dim gsv As New GroupeSV
    Dim sb As String
    Dim ii As Integer

    mod1 = Trim$(mod1)

    If Len(mod1) = 0 Then

        CCAM_ModificateurMultiple = False
        Exit Function

    End If

    ii = FISISV_SRT_CommencerZoneEntree()

    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3121
    gsv.AjouterChamp(mod1)

    ' délégué à complétrr la zone d'entree 
    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("TB10-2", VB6.Format(pDateRef, "yyyymmdd"))

    If ii = 0 Then

        sb = Space$(30000)

        If FISISV_RecupStruct(0, sb, 30000) = 3116 Then

            gsv.Buffer = sb

            If gsv.Champ(0) = "O" Then

                CCAM_ModificateurMultiple = True

            Else

                CCAM_ModificateurMultiple = False

            End If

        Else

            CCAM_ModificateurMultiple = False

        End If

    Else

        CCAM_ModificateurMultiple = False

    End If

End Function

''' <summary>
''' Blank modifiers count as compatible; otherwise both are sent in one input zone as two 3121
''' groups, and the pair is compatible only when TB09-1 answers with a 3116 group whose first field
''' is "O".
''' </summary>
Public Function CCAM_ModificateursCompatibles(ByVal mod1 As String, _
                                                    ByVal mod2 As String, _
                                                    ByVal pDateRef As Date) As Boolean


    ' vérifie si deux modificateurs sont compatibles entre eux

    Dim gsv As New GroupeSV
    Dim sb As String
    Dim ii As Integer

    mod1 = Trim$(mod1)
    mod2 = Trim$(mod2)

    If Len(mod1) = 0 Or Len(mod2) = 0 Then

        CCAM_ModificateursCompatibles = True
        Exit Function

    End If

    ii = FISISV_SRT_CommencerZoneEntree()

    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3121
    gsv.AjouterChamp(mod1)

    ' délégué à complétrr la zone d'entree 
    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ' The same group object is emptied and reused for the second modifier after its first buffer
    ' was sent.
    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3121
    gsv.AjouterChamp(mod2)

    ' délégué à complétrr la zone d'entree 
    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("TB09-1", VB6.Format(pDateRef, "yyyymmdd"))

    If ii = 0 Then

        sb = Space$(30000)

        If FISISV_RecupStruct(0, sb, 30000) = 3116 Then

            gsv.Buffer = sb

            If gsv.Champ(0) = "O" Then

                CCAM_ModificateursCompatibles = True

            Else

                CCAM_ModificateursCompatibles = False

            End If

        Else

            CCAM_ModificateursCompatibles = False

        End If

    Else

        CCAM_ModificateursCompatibles = False

    End If


End Function


''' <summary>
''' Empty code is accepted as True; a code longer than one character after trimming is False.
''' Otherwise CCAM-2 lists the act's activities and the code must equal the first field of one of
''' them.
''' </summary>
Public Function CCAM_CodeActiviteExiste(ByRef dateref As Date, ByRef code As String, ByRef acte As String) As Boolean

    'vérifier si une activité existe bien

    Dim gsv As New GroupeSV
    Dim buf As String
    Dim ii As Integer
    Dim i As Short

    CCAM_CodeActiviteExiste = False

    If Len(code) = 0 Then

        'autorisation de laisser le champ vide car possibilité de converger avec les multiples activités
        CCAM_CodeActiviteExiste = True
        Exit Function

    End If

    If Len(Trim$(code)) > 1 Then

        Exit Function

    End If

    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3100
    gsv.AjouterChamp(acte)
    ii = FISISV_SRT_CommencerZoneEntree()

    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("CCAM-2", VB6.Format(dateref, "yyyymmdd"))

    If TrapSSVError(ii, 0) Then

        Exit Function

    End If

    i = 0

    ' Structures are read by increasing index until FISISV_RecupStruct returns -4, stopping early
    ' on the first match.
    Do While ii <> -4

        buf = Space$(1000)
        ii = FISISV_RecupStruct(i, buf, 1000)

        If ii <> -4 Then

            gsv.Buffer = buf

            If gsv.Champ(0) = Trim$(code) Then

                CCAM_CodeActiviteExiste = True
                Exit Function
            End If

            i += 1

        End If

    Loop

End Function

''' <summary>
''' Same empty-code and length guards as CCAM_CodeActiviteExiste, but the query is CCAM-4a for act
''' and activity, and only one reply structure is read.
''' </summary>
Public Function CCAM_CodePhaseExiste(ByRef dateref As Date, ByRef code As String, ByRef acte As String, ByRef activite As String) As Boolean

    'vérifier si une phase existe bien


    Dim gsv As New GroupeSV
    Dim cha As String
    Dim ii As Integer
    Dim i As Short

    CCAM_CodePhaseExiste = False

    If Len(code) = 0 Then

        'autorisation de laisser le champ vide car possibilité de converger avec les multiples activités
        CCAM_CodePhaseExiste = True
        Exit Function

    End If

    If Len(Trim$(code)) > 1 Then

        Exit Function

    End If

    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3101
    gsv.AjouterChamp(acte)
    gsv.AjouterChamp(activite)
    ii = FISISV_SRT_CommencerZoneEntree()

    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("CCAM-4a", VB6.Format(dateref, "yyyymmdd"))

    If TrapSSVError(ii, 0) Then

        Exit Function

    End If

    cha = Space$(1000)
    ii = FISISV_RecupStruct(i, cha, 1000)

    If ii <> -4 Then

        gsv.Buffer = cha

        If gsv.Champ(0) > Trim$(code) Then

            CCAM_CodePhaseExiste = True

        Else


        End If

    Else


    End If

End Function

''' <summary>
''' Empty code is True; otherwise TB13-1 at dateref is read with no input group, and the trimmed
''' code must equal the first field of one reply structure, read until -4.
''' </summary>
Public Function CCAM_CodeRegroupementExiste(ByRef code As String, ByRef dateref As Date) As Boolean

    'vérifier si un code regroupement exista

    Dim gsv As New GroupeSV
    Dim buf As String
    Dim ii As Integer
    Dim i As Short

    CCAM_CodeRegroupementExiste = False

    If Len(code) = 0 Then

        'autorisation de laisser le champ vide car possibilité de converger avec les multiples activités
        CCAM_CodeRegroupementExiste = True
        Exit Function

    End If


    ii = FISISV_SRT_CommencerZoneEntree()

    ii = FISISV_SRT_ConsulterDonnee("TB13-1", VB6.Format(dateref, "yyyymmdd"))

    If TrapSSVError(ii, -1) Then

        Exit Function

    End If

    i = 0

    Do While ii <> -4

        buf = Space$(1000)
        ii = FISISV_RecupStruct(i, buf, 1000)

        If ii <> -4 Then

            gsv.Buffer = buf

            If gsv.Champ(0) = Trim$(code) Then

                CCAM_CodeRegroupementExiste = True
                Exit Function
            End If

            i += 1

        End If

    Loop

End Function

''' <summary>
''' Empty code is True; otherwise TB02-2 at dateref is read with no input group, and the trimmed
''' code must equal the first field of one reply structure, read until -4.
''' </summary>
Public Function CCAM_CodeAssociationExiste(ByRef code As String, ByRef dateref As Date) As Boolean

    'vérifier si un code association existe

    Dim gsv As New GroupeSV
    Dim buf As String
    Dim ii As Integer
    Dim i As Short


    CCAM_CodeAssociationExiste = False

    If Len(code) = 0 Then

        'autorisation de laisser le champ vide car possibilité de converger avec les multiples activités
        CCAM_CodeAssociationExiste = True
        Exit Function

    End If


    ii = FISISV_SRT_CommencerZoneEntree()

    ii = FISISV_SRT_ConsulterDonnee("TB02-2", VB6.Format(dateref, "yyyymmdd"))

    If TrapSSVError(ii, -1) Then

        Exit Function

    End If

    i = 0

    Do While ii <> -4

        buf = Space$(1000)
        ii = FISISV_RecupStruct(i, buf, 1000)

        If ii <> -4 Then

            gsv.Buffer = buf

            If gsv.Champ(0) = Trim$(code) Then

                CCAM_CodeAssociationExiste = True
                Exit Function
            End If

            i += 1

        End If

    Loop

End Function

''' <summary>
''' Queries TB11-1 and TB11-2 for the modifier, each in its own input zone. A failed query gives
''' False. The modifier is reported as non-tarifying only when the first value is 0 and the second
''' is 1000; any other pair gives True.
''' </summary>
Public Function CCAM_ModificateurTarifant(ByVal DateReference As Date, ByRef modif As String) As Boolean

    Dim gsv As New GroupeSV
    Dim bm1 As New VB6.FixedLengthString(1000)
    Dim ii As Integer
    Dim c1 As Decimal
    Dim c2 As Integer
    Dim ss As String

    ii = FISISV_SRT_CommencerZoneEntree()

    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3121
    gsv.AjouterChamp(modif)

    ' délégué à complétrr la zone d'entree 
    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ' ToString("yyyyMMdd") gives the same text as VB6.Format with "yyyymmdd" used by the second
    ' query.
    ss = DateReference.ToString("yyyyMMdd")
    ii = FISISV_SRT_ConsulterDonnee("TB11-1", ss)

    Call TrapSSVError(ii, 0)

    If ii = 0 Then

        ii = FISISV_RecupStruct(0, bm1.Value, 1000)

        gsv.Buffer = bm1.Value

        c1 = Val(gsv.Champ(0))

    Else

        Return False

    End If

    ii = FISISV_SRT_CommencerZoneEntree()

    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3121
    gsv.AjouterChamp(modif)

    ' délégué à complétrr la zone d'entree 
    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("TB11-2", VB6.Format(DateReference, "yyyymmdd"))

    Call TrapSSVError(ii, 0)

    If ii = 0 Then

        ii = FISISV_RecupStruct(0, bm1.Value, 1000)

        gsv.Buffer = bm1.Value
        c2 = Val(gsv.Champ(0))

        If c1 = 0 And c2 = 1000 Then

            Return False

        End If

        Return True

    Else

        Return False

    End If

End Function

''' <summary>
''' Reads TB15-2 at the given date with no input group; a 3111 reply gives Val of its first field,
''' any other outcome gives 0.
''' </summary>
Public Function CCAM_NbreModificateursAMC(ByRef ref As Date) As Short

    Dim gsv As New GroupeSV
    Dim bm1 As New VB6.FixedLengthString(1000)
    Dim ii As Integer

    CCAM_NbreModificateursAMC = 0

    ii = FISISV_SRT_CommencerZoneEntree()

    ii = FISISV_SRT_ConsulterDonnee("TB15-2", VB6.Format(ref, "yyyymmdd"))

    Call TrapSSVError(ii)

    If ii = 0 Then

        ii = FISISV_RecupStruct(0, bm1.Value, 1000)

        If ii = 3111 Then

            gsv.Buffer = bm1.Value
            CCAM_NbreModificateursAMC = Val(gsv.Champ(0))

        End If

    End If

End Function

''' <summary>
''' Checks a list of up to 16 tooth codes laid out in 3-character slots, two digits then a
''' separator. The first digit must be 0 to 8, the second 1 to 8, or 0 when the first is 4 or less;
''' separators may be , ; + space - /; a repeated code fails. "11,21" passes, "11,11" fails.
''' </summary>
Public Function CCAM_DentOK(ByRef dent As String) As Boolean

    Dim i As Integer
    Dim c As String
    Dim c1 As String
    Dim c2 As String
    Dim j As Short
    Dim k As Short
    Dim tab(0) As String

    CCAM_DentOK = True
    k = 0

    For i = 1 To 16

        ' Mid$ past the end of dent gives "", which every Select accepts, so shorter strings pass
        ' once their real slots are valid.
        c = Mid$(dent, (i - 1) * 3 + 1, 1)

        Select Case c

            Case "0" To "8"

            Case ""

            Case Else

                CCAM_DentOK = False
                Exit Function

        End Select

        c1 = Mid$(dent, (i - 1) * 3 + 2, 1)

        Select Case c1

            Case "1" To "8"

            Case "0"

                If Convert.ToInt32(c) > 4 Then

                    CCAM_DentOK = False
                    Exit Function

                End If

            Case ""

            Case Else

                CCAM_DentOK = False
                Exit Function

        End Select

        ' Seen codes are kept in tab from index 1 upward; tab(0) is never compared, and k counts
        ' the stored codes.
        If Mid$(dent, (i - 1) * 3 + 1, 2) <> "" Then

            For j = 1 To k

                If tab(j) = Mid$(dent, (i - 1) * 3 + 1, 2) Then

                    CCAM_DentOK = False

                    Exit Function


                End If


            Next j

            k = k + 1
            ReDim Preserve tab(k)

            tab(k) = Mid$(dent, (i - 1) * 3 + 1, 2)

        End If

        c2 = Mid$(dent, (i - 1) * 3 + 3, 1)

        Select Case c2

            Case ",", ";", "+", " ", "-", "/", ""

            Case Else

                CCAM_DentOK = False

                Exit Function

        End Select

    Next i

End Function

''' <summary>
''' Returns the association rate as the first field of the TB02-1 reply divided by 1000, so "500"
''' gives 0.5; a blank code, a trapped error or a -4 reply leave the default 1.
''' </summary>
Public Function CCAM_RecupTauxAssociation(ByRef dateref As Date, ByRef assoc As String) As Double

    Dim gsv As New GroupeSV
    Dim buf As String
    Dim ii As Integer


    CCAM_RecupTauxAssociation = 1

    If Len(assoc) = 0 Then

        Exit Function

    End If

    ii = FISISV_SRT_CommencerZoneEntree()

    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3122
    gsv.AjouterChamp(assoc)
    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("TB02-1", VB6.Format(dateref, "yyyymmdd"))

    If TrapSSVError(ii, -1) Then

        Exit Function

    End If

    buf = Space$(1000)
    ii = FISISV_RecupStruct(0, buf, 1000)

    If ii <> -4 Then

        gsv.Buffer = buf
        CCAM_RecupTauxAssociation = gsv.Champ(0) / 1000

    End If

End Function

''' <summary>
''' Loads the practitioner row for id; with no row every member keeps its default, IdPS included.
''' </summary>
Public Function CCAM_ChargerPraticien(ByRef id As Integer) As CCAM_InfosPraticien

    Dim rs As Recordset

    ' With Resume Next, a failing field assignment is skipped and that member keeps its default
    ' while the others are still filled.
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
''' With VerifierDernier set, a call for the same IdPS as the previous call returns False without
''' touching the table. dernierIdPS is static and is updated only after a successful write.
''' </summary>
Public Function CCAM_StockerPraticien(ByRef infosprat As CCAM_InfosPraticien, ByRef SeulementSiPasExiste As Boolean, ByRef VerifierDernier As Boolean) As Boolean

    Dim rs As Recordset
    Static dernierIdPS As Integer

    ' An error stops the write and the function returns False.
    On Error GoTo ERREURSTOCKAGE

    If VerifierDernier And infosprat.IdPS = dernierIdPS Then

        CCAM_StockerPraticien = False
        Exit Function

    End If

    ' Existing rows are found by idps; the Edit branch below does not rewrite IdPS, since it is
    ' the lookup key.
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
        ' Blank default activity and phase are stored as "1" and "0".
        rs.Fields("DefautActivite").Value = IIf(Trim$(infosprat.DefautActivite) = "", "1", infosprat.DefautActivite)
        rs.Fields("DefautPhase").Value = IIf(Trim$(infosprat.DefautPhase) = "", "0", infosprat.DefautPhase)


        rs.Update()

    Else

        ' With SeulementSiPasExiste set, an existing row is left unchanged, yet the function still
        ' returns True and records the IdPS as last stored.
        If Not SeulementSiPasExiste Then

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
            rs.Fields("DefautActivite").Value = IIf(Trim$(infosprat.DefautActivite) = "", "1", infosprat.DefautActivite)
            rs.Fields("DefautPhase").Value = IIf(Trim$(infosprat.DefautPhase) = "", "0", infosprat.DefautPhase)

            rs.Update()

        End If

    End If

    dernierIdPS = infosprat.IdPS
    CCAM_StockerPraticien = True

    Exit Function

ERREURSTOCKAGE:

    CCAM_StockerPraticien = False

End Function

''' <summary>
''' Refills the combo's list with CCAM_MotsCles keywords starting with the typed text; empty text
''' only clears the list, and any error also ends with an empty list.
''' </summary>
Public Sub CCAM_ChargerMC(ByRef c As System.Windows.Forms.ComboBox)

    Dim sql As String
    Dim oldtext As String
    Dim rs As Recordset

    On Error GoTo TRAPERREUR

    If Len(c.Text) > 0 Then

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        sql = PrepareForSQL(c.Text)
        oldtext = c.Text
        ' The trailing "*" is the DAO/Jet wildcard, so this is a prefix match.
        rs = CCAM_db.OpenRecordset("select * from CCAM_MotsCles where mc like '" & sql & "*'")

        c.Items.Clear()

        While Not rs.EOF

            c.Items.Add(Trim$(rs.Fields("mc").Value))
            rs.MoveNext()

        End While

        rs.Close()

        ' Text is saved and put back after the list is rebuilt so the user's typing stays in the
        ' box.
        c.Text = oldtext

        Cursor.Current = System.Windows.Forms.Cursors.Default

    Else
        c.Items.Clear()

    End If


    Exit Sub

TRAPERREUR:

    c.Items.Clear()

End Sub

''' <summary>
''' Sends a 3100 group for the act, queries CCAM-10 at today's date and returns the first field of a
''' 3112 reply, or "" for any other outcome.
''' </summary>
Public Function CCAM_Rembourse(ByRef acte As String) As String

    Dim gsv As New GroupeSV
    Dim cha As String
    Dim ii As Integer

    CCAM_Rembourse = ""

    gsv.SupprimerChamps()
    gsv.TypeDeGroupe = 3100
    gsv.AjouterChamp(acte)

    ii = FISISV_SRT_CommencerZoneEntree()

    ii = FISISV_SRT_CompleterZoneEntree(gsv.Buffer, gsv.Taillebuffer)

    ii = FISISV_SRT_ConsulterDonnee("CCAM-10", VB6.Format(Today, "yyyymmdd"))

    If ii = 0 Then

        cha = Space$(30000)

        If FISISV_RecupStruct(0, cha, 30000) = 3112 Then

            gsv.Buffer = cha
            CCAM_Rembourse = gsv.Champ(0)

        End If

    Else

        CCAM_Rembourse = ""

    End If


End Function

End Module
