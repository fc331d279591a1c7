' Provides the manual purge dialog: the user picks a data category in cItem and an age threshold
' in cDuree, and each category's auto-purge settings are read from and written to the AutoPurge
' section of the tcecini profile file as the selection changes. On confirmation, bPurger_Click
' zeroes the shared counters Purge_EnrDeleted and Purge_FilesDeleted, runs PurgeAuto for one
' category or for categories 0 to 13 in turn, and shows the counters through Timer1_Tick. Optional
' compaction then closes the databases, rebuilds the transmission database through a temporary
' copy and ends the program. All work runs on the UI thread, which DoEvents calls keep responsive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class AutoPurg
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Runs a manual purge after two confirmations, both defaulting to No through DefaultButton2.
    ''' The first message is built from two lookups: the cItem index picks the category phrase and
    ''' the cDuree index picks the age. For example, item 3 with duration 4 gives "tous les lots
    ''' acceptés ou traités manuellement depuis plus de 2 ans".
    ''' </summary>
    Private Sub bPurger_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bPurger.Click
        Dim i As Short
        Dim Ret As Integer
        Dim Duree As String = ""

        ' The chosen duration index goes to PurgeLog before any confirmation, so this call runs
        ' even when the user then answers No.
        PurgeLog(cDuree.SelectedIndex)

        Dim Reponse, Style As Object
        Dim Intitule As Object = "Purge manuelle"

        Style = MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2

        ' Index 14 is the run-all entry. Its phrase is used only in the dialog and the log,
        ' because the purge step below expands it into indices 0 to 13.
        Select Case cItem.SelectedIndex

            Case 0

                Duree &= "toutes les Feuilles de Soins Electroniques acceptées depuis plus de "

            Case 2

                Duree &= "toutes les FSE SESAM sans Vitale créées depuis plus de "

            Case 1

                Duree &= "toutes les Feuilles de Soins IRIS acceptées depuis plus de "

            Case 4

                Duree &= "toutes les Feuilles de Soins Electroniques annulées depuis plus de "

            Case 3

                Duree &= "tous les lots acceptés ou traités manuellement depuis plus de "

            Case 5

                Duree &= "toutes les Feuilles de Soins Electroniques non signées ou refusées créées depuis plus de "

            Case 6

                Duree &= "tous les accusés de réception non rapprochés reçus depuis plus de "

            Case 7

                Duree &= "tous les RSP (Rejets/Signalement/Paiements) reçus depuis plus de "

            Case 8

                Duree &= "toutes les erreurs de traitement corrigées depuis plus de "

            Case 9

                Duree &= "tous les avis de non remise et les messages de service reçus depuis plus de "

            Case 10

                Duree &= "tous les retours NOEMIE traités reçus depuis plus de "

            Case 11

                Duree &= "tous les retours NOEMIE reçus depuis plus de "

            Case 12

                Duree &= "tous les paiements et tiers payants reçus depuis plus de "

            Case 13

                Duree &= "tous les actes réalisés depuis puis plus de "

            Case 14

                Duree &= "toutes les données dont le traitement est terminé depuis plus de "

        End Select

        ' Indices 0 to 7 map to 90 days up to 5 years. PositionnerLibelle uses the same mapping,
        ' and LoadParam clamps stored intervals to 7 to stay within it.
        Select Case cDuree.SelectedIndex

            Case 0

                Duree += "90 jours"

            Case 1

                Duree += "6 mois"

            Case 2

                Duree += "1 an"

            Case 3

                Duree += "18 mois"

            Case 4

                Duree += "2 ans"

            Case 5

                Duree += "3 ans."

            Case 6

                Duree += "4 ans."

            Case 7

                Duree += "5 ans."

        End Select

        Reponse = MsgBox("Voulez vous purger " & Duree & " ?", Style, Intitule)

        If Reponse = MsgBoxResult.Yes Then

            If MsgBox("ATTENTION : ce traitement peut durer plusieurs heures et ne doit pas être interrompu." & vbNewLine & vbNewLine & "De plus, vous devez avoir fait une sauvegarde complète de TransCAM avant de lancer une purge." & vbNewLine & vbNewLine & "Avez-vous fait une sauvegarde ?", Style, Intitule) = MsgBoxResult.Yes Then

                ' Enlarges the form from the collapsed 3300 twips set in AutoPurg_Load to show the
                ' progress labels traitec and comptec. The buttons are disabled so that no second
                ' purge or close can start while DoEvents lets events through during this handler.
                Height = VB6.TwipsToPixelsY(6495)

                bPurger.Enabled = False : Command2.Enabled = False : CheckCompact.Enabled = False

                Log("Lancement d'une purge de " & Duree)

                ' Any state other than Unchecked counts as on, so Indeterminate also stores 1.
                ' LoadParam reads this key back with a default of 1.
                If Not CheckCompact.CheckState = CheckState.Unchecked Then

                    Ret = WritePrivateProfileString("AutoPurge", "CompactDB", "1", tcecini)

                Else

                    Ret = WritePrivateProfileString("AutoPurge", "CompactDB", "0", tcecini)

                End If

                ' The counters are zeroed once before the loop, so in the run-all case they hold
                ' the total deletions of all fourteen categories, not just the last one.
                If cItem.SelectedIndex = 14 Then

                    Purge_EnrDeleted = 0

                    Purge_FilesDeleted = 0

                    For i = 0 To 13

                        PositionnerLibelle(i)

                        PurgeAuto(i, cDuree.SelectedIndex)

                    Next i

                Else

                    Purge_EnrDeleted = 0

                    Purge_FilesDeleted = 0

                    PositionnerLibelle(cItem.SelectedIndex)

                    PurgeAuto(cItem.SelectedIndex, cDuree.SelectedIndex)

                End If

                traitec.Text = ""

                ' Called directly rather than waiting for the timer, so the final counts appear
                ' before the summary message.
                Timer1_Tick(Timer1, New System.EventArgs())

                Log("Fin de la purge (Enregistrement(s) supprimé(s) : " & Purge_EnrDeleted & ", Fichiers(s) supprimé(s) : " & Purge_FilesDeleted & ")")

                Duree = "La purge s'est terminée correctement :" & vbNewLine & vbNewLine & "Enregistrement(s) supprimé(s) : " & Purge_EnrDeleted _
                & vbNewLine & "Fichiers(s) supprimé(s) : " & Purge_FilesDeleted

                ' Purge_CompactDatabase closes the databases and never reopens them. That is why
                ' this path saves settings and stops the program with End whatever the compaction
                ' result.
                If Not CheckCompact.CheckState = CheckState.Unchecked Then

                    traitec.Text = "Compactage de la base de données '" & baseenvoi & "'" & vbNewLine & "--- VEUILLEZ PATIENTER ---"

                    Timer1_Tick(Timer1, New System.EventArgs())

                    If Purge_CompactDatabase() Then

                        Duree &= vbNewLine & vbNewLine & "La base de données de télétransmission a été compactée." & vbNewLine

                    Else

                        Duree &= vbNewLine & vbNewLine & "La base de données de télétransmission n'a pas été compactée." & vbNewLine

                    End If

                    Duree &= "TransCAM doit maintenant être arrêté..."

                    MsgBox(Duree, vbInformation, "TransCAM")

                    WriteParam()

                    End

                Else

                    MsgBox(Duree, vbInformation, "TransCAM")

                End If

                ' Reached only without compaction: restores the collapsed height and re-enables
                ' the controls.
                Height = VB6.TwipsToPixelsY(3300)

                bPurger.Enabled = True : Command2.Enabled = True : CheckCompact.Enabled = True

            End If

        End If

    End Sub

    ''' <summary>
    ''' Saves the new duration at once. LoadParam also sets this control from code, which fires this
    ''' handler too.
    ''' </summary>
    Private Sub cDuree_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cDuree.SelectedIndexChanged

        WriteParam()

    End Sub

    ''' <summary>
    ''' Selecting an item re-enables the controls that AutoPurg_Load disables when there is no valid
    ''' default, then loads that item's saved settings.
    ''' </summary>
    Private Sub cItem_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cItem.SelectedIndexChanged

        tDuree.Enabled = True : cDuree.Enabled = True : cPurgeAuto.Enabled = True : bPurger.Enabled = True : LoadParam()

    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Saves the auto-purge flag at once. Like cDuree, this control is also set from LoadParam,
    ''' which fires this handler.
    ''' </summary>
    Private Sub cPurgeAuto_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cPurgeAuto.CheckStateChanged

        WriteParam()

    End Sub
    ''' <summary>
    ''' Restores the saved position, stored in twips and converted to pixels, collapses the form to
    ''' 3300 twips and appends the run-all entry to cItem.
    ''' </summary>
    Private Sub AutoPurg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Top = VB6.TwipsToPixelsY(GetPrivateProfileint("AutoPurge", "top", 0, tcecini))
        Left = VB6.TwipsToPixelsX(GetPrivateProfileint("AutoPurge", "left", 0, tcecini))
        Height = VB6.TwipsToPixelsY(3300)
        cItem.Items.Add("Effectuer toutes les purges de cette liste")


        ' iAutoPurge selects the starting category. Setting SelectedIndex fires
        ' cItem_SelectedIndexChanged, which loads that item's settings. Outside 0 to 14 the list
        ' starts unselected and every purge control stays disabled until the user picks an item.
        If iAutoPurge >= 0 And iAutoPurge <= 14 Then
            'default De liste
            cItem.SelectedIndex = iAutoPurge

        Else


            cItem.SelectedIndex = -1
            tDuree.Enabled = False : cDuree.Enabled = False : cPurgeAuto.Enabled = False : bPurger.Enabled = False

        End If

        ' Repeats the load when an item is selected; LoadParam does nothing when none is.
        LoadParam()

    End Sub
    ''' <summary>
    ''' Saves geometry only in the Normal state, since minimized or maximized bounds are not the
    ''' user's window placement. Values are converted back to twips to match what AutoPurg_Load
    ''' reads. Str puts a leading space before positive numbers, and Trim removes it.
    ''' </summary>
    Private Sub AutoPurg_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim Ret As Integer
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            Ret = WritePrivateProfileString("AutoPurge", "width", Trim(Str(VB6.PixelsToTwipsX(Width))), tcecini)
            Ret = WritePrivateProfileString("AutoPurge", "height", Trim(Str(VB6.PixelsToTwipsY(Height))), tcecini)
            Ret = WritePrivateProfileString("AutoPurge", "top", Trim(Str(VB6.PixelsToTwipsY(Top))), tcecini)
            Ret = WritePrivateProfileString("AutoPurge", "left", Trim(Str(VB6.PixelsToTwipsX(Left))), tcecini)
        End If

    End Sub
    ''' <summary>
    ''' Reads the per-category keys Item&lt;n&gt; and Interval&lt;n&gt; of the AutoPurge section,
    ''' where n is the cItem index. Missing keys give 0 (auto-purge unchecked) and 2 (1 year). For
    ''' example, Interval5=9 in the file is clamped to 7, which selects 5 years.
    ''' </summary>
    Public Sub LoadParam()
        Dim Value As Object
        Dim Ret As Short
        Dim temp As String
        Dim temp1 As String

        If cItem.SelectedIndex <> -1 Then

            temp = "AutoPurge"
            temp1 = "Item" & cItem.SelectedIndex

            Value = GetPrivateProfileint(temp, temp1, 0, tcecini)

            If Value > 12 Then Value = 12

            temp = "AutoPurge"
            temp1 = "Interval" & cItem.SelectedIndex
            Ret = GetPrivateProfileint(temp, temp1, 2, tcecini)

            If Ret > 7 Then Ret = 7

            cPurgeAuto.CheckState = Value

            cDuree.SelectedIndex = Ret

            ' CompactDB is shared by all categories. It defaults to 1, which is
            ' CheckState.Checked.
            CheckCompact.CheckState = GetPrivateProfileint("AutoPurge", "CompactDB", 1, tcecini)

        End If

    End Sub
    ''' <summary>
    ''' Writes back the two per-category keys for the current cItem index and does nothing when no
    ''' item is selected. Both values are stored as plain integers. For example, a checked box with
    ''' the 18-month entry stores Item&lt;n&gt;=1 and Interval&lt;n&gt;=3.
    ''' </summary>
    Public Sub WriteParam()
        Dim Ret As Integer
        Dim temp As String, temp1 As String

        If cItem.SelectedIndex <> -1 Then

            temp = Trim(Str(cPurgeAuto.CheckState))

            temp1 = "Item" & cItem.SelectedIndex

            Ret = WritePrivateProfileString("AutoPurge", (temp1), temp, tcecini)

            ' Under Option Strict Off, the integer index converts implicitly to its string form.
            temp = cDuree.SelectedIndex

            temp1 = "Interval" & cItem.SelectedIndex

            Ret = WritePrivateProfileString("AutoPurge", (temp1), temp, tcecini)

        End If

    End Sub
    ''' <summary>
    ''' Shows in traitec which category is being purged. It has no case 14, and it is called only
    ''' with 0 to 13 from the run-all loop or with a single selected index other than 14.
    ''' </summary>
    Public Sub PositionnerLibelle(ByRef i As Short)

        Dim j As Short
        Dim Position As Short

        Dim Libelle As String = "Traitement en cours : purge de "

        Select Case i

            Case 0

                Libelle &= "toutes les Feuilles de Soins Electroniques acceptées depuis plus de "

            Case 2

                Libelle &= "toutes les FSE SESAM sans Vitale créées depuis plus de "

            Case 1

                Libelle &= "toutes les Feuilles de Soins IRIS acceptées depuis plus de "

            Case 4

                Libelle &= "toutes les Feuilles de Soins Electroniques annulées depuis plus de "

            Case 3

                Libelle &= "tous les lots acceptés ou traités manuellement depuis plus de "

            Case 5

                Libelle &= "toutes les Feuilles de Soins Electroniques non signées ou refusées créées depuis plus de "

            Case 6

                Libelle &= "tous les accusés de réception non rapprochés reçus depuis plus de "

            Case 7

                Libelle &= "tous les RSP (Rejets/Signalement/Paiements) reçus depuis plus de "

            Case 8

                Libelle &= "toutes les erreurs de traitement corrigées depuis plus de "

            Case 9

                Libelle &= "tous les avis de non remise et les messages de service reçus depuis plus de "

            Case 10

                Libelle &= "tous les retours NOEMIE traités reçus depuis plus de "

            Case 11

                Libelle &= "tous les retours NOEMIE reçus depuis plus de "

            Case 12

                Libelle &= "tous les paiements et tiers payants reçus depuis plus de "

            Case 13

                Libelle &= "tous les actes réalisés depuis plus de "

        End Select

        Select Case cDuree.SelectedIndex

            Case 0

                Libelle &= "90 jours."
            Case 1

                Libelle &= "6 mois."
            Case 2

                Libelle &= "1 an."
            Case 3

                Libelle &= "18 mois."
            Case 4

                Libelle &= "2 ans."
            Case 5

                Libelle &= "3 ans."
            Case 6

                Libelle &= "4 ans."
            Case 7

                Libelle &= "5 ans."

        End Select

        traitec.Text = Libelle

        ' The purge runs on the UI thread, so pumping messages several times lets the label
        ' repaint before PurgeAuto holds the thread again.
        For j = 1 To 10

            System.Windows.Forms.Application.DoEvents()

        Next j

    End Sub

    ''' <summary>
    ''' Also called directly from bPurger_Click to refresh comptec between steps. It reads the
    ''' shared counters that the purge updates.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick

        comptec.Text = "Enregistrement(s) supprimé(s) : " & Purge_EnrDeleted & vbNewLine & "Fichiers(s) supprimé(s) : " & Purge_FilesDeleted

    End Sub

    ''' <summary>
    ''' Compacts the transmission database at path baseenvoi in four steps: copy it to tmp.mdb in
    ''' the Windows temp folder, delete the original, let the DAO engine compact the copy back to
    ''' the original path, then delete the copy. Returns True on success and False if the copy
    ''' fails.
    ''' </summary>
    Public Function Purge_CompactDatabase() As Boolean

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor : System.Windows.Forms.Application.DoEvents()

        Log("Début du compactage") : System.Windows.Forms.Application.DoEvents()

        With Mmain.fMainForm

            ' Stops the main form's timers so none of them reaches the databases while they are
            ' closed or being replaced.
            .timervitale.Enabled = False : .timercps.Enabled = False : .TimerEnvoiAuto.Enabled = False : .TimerSignalerRejets.Enabled = False : .Timxml.Enabled = False : .Timercps2.Enabled = False

        End With

        Log(vbTab & "Fermeture des bases de données")

        ' The connections must be closed before the file can be copied, deleted and recreated.
        ' They are not reopened here, so the caller ends the program afterwards.
        base_patient.Close() : bdd.Close() : base_envoi.Close() : base_brouillon.Close()

        ' A failure up to and including the copy leaves the original file untouched, so it gets
        ' its own handler that returns False.
        On Error GoTo CompactErrset

        Log(vbTab & "Copie de " & baseenvoi & " vers " & GetWindowsTempDir() & "tmp.mdb")

        FileCopy(baseenvoi, GetWindowsTempDir() & "tmp.mdb")

        ' From here on the original is being deleted or is already gone, so any later failure goes
        ' to CompactError, which keeps tmp.mdb.
        On Error GoTo CompactError

        Log(vbTab & "Suppression de " & baseenvoi)

        Kill(baseenvoi)

        Log(vbTab & "Compactage de " & GetWindowsTempDir() & "tmp.mdb vers " & baseenvoi)

        ' DAO CompactDatabase requires a destination file that does not exist yet, which is why
        ' the original is deleted first.
        DAODBEngine_definst.CompactDatabase(GetWindowsTempDir() & "tmp.mdb", baseenvoi)

        Log(vbTab & "Suppression de " & GetWindowsTempDir() & "tmp.mdb")

        Kill(GetWindowsTempDir() & "tmp.mdb")

        Me.Cursor = System.Windows.Forms.Cursors.Default

        Purge_CompactDatabase = True

        Log("Fin du compactage")

        Exit Function

CompactErrset:

        Log("ERREUR " & Err.Number & " (" & ErrorToString() & ")")

        Log("ERREUR : impossible de copier la base sous " & GetWindowsTempDir() & "tmp.mdb")

        Me.Cursor = System.Windows.Forms.Cursors.Default

        MsgBox("Erreur " & Err.Number & " (" & ErrorToString() & ")" & vbNewLine & vbNewLine _
        & "Une erreur s'est produite avant le compactage de la base de données TransCAM." & vbNewLine _
        & "Cette erreur a peut-être été provoquée par un manque de place sur le disque dur C:" & vbNewLine & vbNewLine _
        & "Votre base de donnée n'a pas été compactée mais vous pouvez utiliser TransCAM normalement...", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "TransCAM")

        Me.Cursor = System.Windows.Forms.Cursors.Default

        Purge_CompactDatabase = False

        Exit Function

' Reached when the original may already be gone. The log and the message point the user to
' tmp.mdb, and End stops the program without returning to the caller.
CompactError:

        Log("ERREUR " & Err.Number & " (" & ErrorToString() & ")")
        Log("ERREUR : Erreur pendant le compactage")
        Log("Il faut copier le fichier " & GetWindowsTempDir() & "tmp.mdb sous " & baseenvoi)

        Me.Cursor = System.Windows.Forms.Cursors.Default

        MsgBox("Erreur " & Err.Number & " (" & ErrorToString() & ")" & vbNewLine & vbNewLine _
        & "Une erreur s'est produite pendant le compactage de la base de données TransCAM." & vbNewLine _
        & "TransCAM ne pourra sans doute pas fonctionner correctement." & vbNewLine _
        & "Une copie de votre base de données après la purge et avant compactage a été effectuée dans le fichier " & GetWindowsTempDir() & "tmp.mdb" & vbNewLine & vbNewLine _
        & "Contactez le support technique TransCAM...", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "TransCAM")

        End

    End Function

End Class
