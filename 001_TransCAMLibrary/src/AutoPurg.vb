' Purges old records by category and age: the user picks a category in cItem and an age in cDuree.
' Each category's settings (auto-purge flag and interval) live in the INI file tcecini, in the
' AutoPurge section, keyed by the category's list index. LoadParam reads those keys whenever the
' category changes, and WriteParam writes them back as soon as the age or the auto-purge box
' changes. The purge button asks twice for confirmation, disables the controls and runs the
' library purge, then either compacts the database or shows the deleted counts.
' signalerAvancementPurge rewrites the progress labels and pumps window messages while long work
' runs. Option Strict Off lets combo indices and integers pass where enums and strings are
' expected.
Option Strict Off
Option Explicit On
Partial Public Class AutoPurg
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Category index to preselect on load; only 0 through 14 selects an item, and any other value
    ''' leaves the list unselected with the purge controls disabled.
    ''' </summary>
    Public iAutoPurge As Short


    ''' <summary>
    ''' Builds the French description used in confirmations, logs and progress text by appending a
    ''' category phrase and then an age phrase. A value matching no case adds nothing, so two
    ''' unmatched values give an empty string. Example: PURGEAUTO_FSE_ACC with PURGEAUTO_DUREE_90j
    ''' gives "toutes les Feuilles de Soins Electroniques acceptées depuis plus de 90 jours."
    ''' </summary>
    Function getMessagePurge(ByVal iType As structures_publiques_librairie.PURGEAUTO_TYPE, ByVal iduree As structures_publiques_librairie.PURGEAUTO_DUREE) As String
        Dim msg As String = ""


        Select Case iType
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_FSE_ACC
                msg &= "toutes les Feuilles de Soins Electroniques acceptées depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_FS_SANSVITALE
                msg &= "toutes les FSE SESAM sans Vitale créées depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_FS_IRIS
                msg &= "toutes les Feuilles de Soins IRIS acceptées depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_FSE_ANN
                msg &= "toutes les Feuilles de Soins Electroniques annulées depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_LOT_ACC
                msg &= "tous les lots acceptés ou traités manuellement depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_FSE_NON_SIGNEES
                msg &= "toutes les Feuilles de Soins Electroniques non signées ou refusées créées depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_ARL_NR
                msg &= "tous les accusés de réception non rapprochés reçus depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_RSP
                msg &= "tous les RSP (Rejets/Signalement/Paiements) reçus depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_ERREURS_TRAIT
                msg &= "toutes les erreurs de traitement corrigées depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_ANR_SERVICE
                msg &= "tous les avis de non remise et les messages de service reçus depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_RETOURS_TRAIT
                msg &= "tous les retours NOEMIE traités reçus depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_RETOURS
                msg &= "tous les retours NOEMIE reçus depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_TIERS
                msg &= "tous les paiements et tiers payants reçus depuis plus de "
            Case structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_ACTES
                msg &= "tous les actes réalisés depuis plus de "
        End Select

        Select Case iduree
            Case structures_publiques_librairie.PURGEAUTO_DUREE.PURGEAUTO_DUREE_90j
                msg &= "90 jours."
            Case structures_publiques_librairie.PURGEAUTO_DUREE.PURGEAUTO_DUREE_6m
                msg &= "6 mois."
            Case structures_publiques_librairie.PURGEAUTO_DUREE.PURGEAUTO_DUREE_1a
                msg &= "1 an."
            Case structures_publiques_librairie.PURGEAUTO_DUREE.PURGEAUTO_DUREE_18m
                msg &= "18 mois."
            Case structures_publiques_librairie.PURGEAUTO_DUREE.PURGEAUTO_DUREE_2a
                msg &= "2 ans."
            Case structures_publiques_librairie.PURGEAUTO_DUREE.PURGEAUTO_DUREE_3a
                msg &= "3 ans."
            Case structures_publiques_librairie.PURGEAUTO_DUREE.PURGEAUTO_DUREE_4a
                msg &= "4 ans."
            Case structures_publiques_librairie.PURGEAUTO_DUREE.PURGEAUTO_DUREE_5a
                msg &= "5 ans."
        End Select

        Return msg
    End Function

    Private Sub bPurger_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bPurger.Click
        Dim nbEnrConserve As Object
        Dim s, titre As String 's : message, titre fenetre
        Dim enrDeleted, filesDeleted As Integer
        s = ""

        Interface_entree_librairie.PurgeLog(cDuree.SelectedIndex)

        titre = "Purge manuelle"
        ' This value is passed as the buttons/style argument of both confirmations; each answer is
        ' compared with Yes, so any other answer ends the click with nothing changed.
        nbEnrConserve = 292


        ' GROSSE ATTENTION AU POINT SUIVANT :
        ' il est plus simple de faire un seul compactage après la purge
        ' mais vous devez être certain de la gestion de TOUTES les purges par la méthode "compactBaseDeDonneePurge"


        s &= getMessagePurge(cItem.SelectedIndex, cDuree.SelectedIndex)

        ' The combo indices are passed as enum values, so the list orders of cItem and cDuree must
        ' line up with PURGEAUTO_TYPE and PURGEAUTO_DUREE.
        If MsgBox("Voulez vous purger " & s & " ?", nbEnrConserve, titre) = MsgBoxResult.Yes Then

            If MsgBox("ATTENTION : ce traitement peut durer plusieurs heures et ne doit pas être interrompu." & vbCrLf & vbCrLf _
                        & "De plus, vous devez avoir fait une sauvegarde complète de TransCAM avant de lancer une purge." & vbCrLf & vbCrLf _
                        & "Avez-vous fait une sauvegarde ?", nbEnrConserve, titre) = MsgBoxResult.Yes Then


                ' The form is enlarged while the purge runs, and the buttons are disabled so that
                ' neither a second purge nor closing can start during it.
                Me.Height = mimpgrid._TwipsToPixelsY(6495)

                bPurger.Enabled = False
                Command2.Enabled = False
                CheckCompact.Enabled = False


                interface_entree_generale_librairie.Log("Lancement d'une purge de " & s)

                ' The compact choice is written to the INI before the purge starts.
                If CheckCompact.CheckState Then
                    WritePrivateProfileString("AutoPurge", "CompactDB", "1", tcecini)
                Else
                    WritePrivateProfileString("AutoPurge", "CompactDB", "0", tcecini)
                End If


                'purge des informations historisées
                Interface_entree_librairie.purger(cItem.SelectedIndex, cDuree.SelectedIndex, enrDeleted, filesDeleted)
                ' enrDeleted and filesDeleted start at zero and are read after purger, so the log
                ' and the summary show whatever counts the call left in them.
                s = "Fin de la purge (Enregistrement(s) supprimé(s) : " & enrDeleted & ", Fichiers(s) supprimé(s) : " & filesDeleted & ")"
                interface_entree_generale_librairie.Log(s)

                s = "La purge s'est terminée correctement :" & vbCrLf & vbCrLf & "Enregistrement(s) supprimé(s) : " & enrDeleted & vbCrLf & "Fichiers(s) supprimé(s) : " & filesDeleted


                ' When compacting, the summary in s is not shown: the label asks the user to wait,
                ' WriteParam saves the settings, and compaction runs synchronously inside this
                ' click handler.
                If CheckCompact.CheckState Then
                    traitec.Text = "Compactage de la base de données '" & baseenvoi & "'" & vbCrLf & "--- VEUILLEZ PATIENTER ---"
                    WriteParam()
                    structures_publiques_librairie.interface_librairie.compacterBaseDeDonneePurge()
                Else
                    MsgBox(s, MsgBoxStyle.Information, "TransCAM")
                End If

                ' The height and the controls are restored only on this path; declining either
                ' prompt returns before anything was changed.
                Me.Height = mimpgrid._TwipsToPixelsY(3300)
                bPurger.Enabled = True
                Command2.Enabled = True
                CheckCompact.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves at once; this also fires when LoadParam sets the index.
    ''' </summary>
    Private Sub cDuree_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cDuree.SelectedIndexChanged
        WriteParam()
    End Sub

    Private Sub cItem_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cItem.SelectedIndexChanged

        ' Re-enables what AutoPurg_Load disabled when no category was preselected, then shows the
        ' saved settings for this category.
        tDuree.Enabled = True
        cDuree.Enabled = True
        cPurgeAuto.Enabled = True
        bPurger.Enabled = True
        LoadParam()
    End Sub


    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves at once; this also fires when LoadParam sets the check state.
    ''' </summary>
    Private Sub cPurgeAuto_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cPurgeAuto.CheckStateChanged
        WriteParam()
    End Sub

    Private Sub AutoPurg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The position is stored in twips (0 when the key is missing) and converted to pixels.
        Me.Top = mimpgrid._TwipsToPixelsY(GetPrivateProfileint("AutoPurge", "top", 0, tcecini))
        Me.Left = mimpgrid._TwipsToPixelsX(GetPrivateProfileint("AutoPurge", "left", 0, tcecini))

        Me.Height = mimpgrid._TwipsToPixelsY(3300)

        ' The "all purges" entry is appended after the list's existing items, so its index comes
        ' after theirs.
        cItem.Items.Add("Effectuer toutes les purges de cette liste")

        If iAutoPurge >= 0 And iAutoPurge <= 14 Then
            cItem.SelectedIndex = iAutoPurge
        Else
            cItem.SelectedIndex = -1
            tDuree.Enabled = False
            cDuree.Enabled = False
            cPurgeAuto.Enabled = False
            bPurger.Enabled = False
        End If

        LoadParam()
    End Sub

    Private Sub AutoPurg_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Bounds are saved only in the normal window state, so minimized or maximized bounds never
        ' overwrite the stored ones; they are converted back to twips to match what Load reads.
        If Me.WindowState = FormWindowState.Normal Then
            WritePrivateProfileString("AutoPurge", "width", Trim(Str(mimpgrid._PixelsToTwipsX(Me.Width))), tcecini)
            WritePrivateProfileString("AutoPurge", "height", Trim(Str(mimpgrid._PixelsToTwipsY(Me.Height))), tcecini)

            WritePrivateProfileString("AutoPurge", "top", Trim(Str(mimpgrid._PixelsToTwipsY(Me.Top))), tcecini)
            WritePrivateProfileString("AutoPurge", "left", Trim(Str(mimpgrid._PixelsToTwipsX(Me.Left))), tcecini)
        End If
    End Sub


    ''' <summary>
    ''' Reads the selected category's settings. Item&lt;n&gt; defaults to 0 and is capped at 12, and
    ''' Interval&lt;n&gt; defaults to 2 and is capped at 7. CompactDB is shared by all categories
    ''' and defaults to 1. Example: with no keys for index 3, the auto box is cleared and the
    ''' duration at index 2 is selected. Setting these controls raises their change handlers, which
    ''' call WriteParam.
    ''' </summary>
    Sub LoadParam()

        Dim iAuto As Object, iInterval As Short

        ' Without a selection there is no key suffix, so nothing is read.
        If cItem.SelectedIndex = -1 Then Exit Sub

        iAuto = GetPrivateProfileint("AutoPurge", "Item" & cItem.SelectedIndex, 0, tcecini)
        If iAuto > 12 Then iAuto = 12

        iInterval = GetPrivateProfileint("AutoPurge", "Interval" & cItem.SelectedIndex, 2, tcecini)
        If iInterval > 7 Then iInterval = 7

        cPurgeAuto.CheckState = iAuto
        cDuree.SelectedIndex = iInterval
        CheckCompact.CheckState = GetPrivateProfileint("AutoPurge", "CompactDB", 1, tcecini)

    End Sub


    ''' <summary>
    ''' Writes Item&lt;n&gt; and Interval&lt;n&gt; for the selected index; the interval index is
    ''' converted to a string implicitly.
    ''' </summary>
    Sub WriteParam()

        If cItem.SelectedIndex = -1 Then Exit Sub

        WritePrivateProfileString("AutoPurge", "Item" & cItem.SelectedIndex, Trim(Str(cPurgeAuto.CheckState)), tcecini)
        WritePrivateProfileString("AutoPurge", "Interval" & cItem.SelectedIndex, cDuree.SelectedIndex, tcecini)


    End Sub

    ''' <summary>
    ''' Progress report: PURGEAUTO_MAX clears the task line and any other type shows its
    ''' description; the counts line is rewritten on every call.
    ''' </summary>
    Sub signalerAvancementPurge(ByVal type As structures_publiques_librairie.PURGEAUTO_TYPE, ByVal duree As structures_publiques_librairie.PURGEAUTO_DUREE, ByVal enrDeleted As Integer, ByVal filesDeleted As Integer)

        If type = structures_publiques_librairie.PURGEAUTO_TYPE.PURGEAUTO_MAX Then
            traitec.Text = ""
        Else
            traitec.Text = "Traitement en cours : purge de " & getMessagePurge(type, duree)
        End If
        comptec.Text = "Enregistrement(s) supprimé(s) : " & enrDeleted & vbCrLf & "Fichiers(s) supprimé(s) : " & filesDeleted

        'ne pas supprimer la boucle ci dessous : elle permet d'entretenir la fenetre !
        Dim i As Short
        ' The ten DoEvents calls let pending paint and input messages run, so the labels repaint
        ' while the purge blocks the UI thread.
        For i = 1 To 10
            Application.DoEvents()
        Next
    End Sub

End Class
