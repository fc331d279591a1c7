Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports Teleservices.VariablesGlobales
Imports Teleservices.StaticDB
Imports Teleservices.ImprimanteUtil
Imports Teleservices.interface_generale
Imports TransCAM_Library.Interface_entree_cps
Imports Teleservices.fonctionsCommunes
Imports TransCAM_Library.Strfse
Imports LordeRia
Imports TransCAM_Library.Interface_entree
Imports TransCAM_Library.Interface_entree_librairie

Partial Friend Class frmpatient
	Inherits System.Windows.Forms.Form
	Public WithEvents _Text_18 As System.Windows.Forms.TextBox
	Public WithEvents _Text_16 As System.Windows.Forms.TextBox
	Public WithEvents _Text_15 As System.Windows.Forms.TextBox
	Public WithEvents List1 As System.Windows.Forms.ListBox
	Public WithEvents _Text_8 As System.Windows.Forms.TextBox
	Public WithEvents modifier As System.Windows.Forms.Button
	Public WithEvents Text_Renamed As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents _Text_31 As System.Windows.Forms.TextBox
	Public WithEvents _Text_30 As System.Windows.Forms.TextBox
	Public WithEvents _Text_29 As System.Windows.Forms.TextBox
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents _Text_28 As System.Windows.Forms.TextBox
	Public WithEvents _Text_24 As System.Windows.Forms.TextBox
	Public WithEvents _Text_25 As System.Windows.Forms.TextBox
	Public WithEvents aiguillageSTS As System.Windows.Forms.TextBox
	Public WithEvents Text6 As System.Windows.Forms.TextBox
	Public WithEvents Text5 As System.Windows.Forms.TextBox
	Public WithEvents Text4 As System.Windows.Forms.TextBox
	Public WithEvents Text3 As System.Windows.Forms.TextBox
	Public WithEvents _Text_23 As System.Windows.Forms.TextBox
	Public WithEvents _Label2_8 As System.Windows.Forms.Label
	Public WithEvents Label27 As System.Windows.Forms.Label
	Public WithEvents _Label2_7 As System.Windows.Forms.Label
	Public WithEvents _Label2_6 As System.Windows.Forms.Label
	Public WithEvents _Label2_4 As System.Windows.Forms.Label
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents _Label2_1 As System.Windows.Forms.Label
	Public WithEvents _Label2_5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Handles key presses for every box in the Text_Renamed control array, and the index from
    ''' GetIndex picks the treatment. Indexes 6, 8, 12, 15 to 22, 28 and 29 pass the event through
    ''' conv_keyascii. The five date indexes 8, 21, 22, 28 and 29 are all in that list too, and
    ''' their text is then replaced with what trtpmdate returns for the same sender and event.
    ''' Writing through eventSender.text is a late-bound call, which Option Strict Off allows.
    ''' </summary>
    Private Sub Text_Renamed_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text_Renamed.KeyPress
        Dim keyascii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = Text_Renamed.GetIndex(eventSender)
        Select Case Index
            Case 6, 8, 12, 15, 16, 17, 18, 19, 20, 21, 22, 28, 29
                conv_keyascii(eventArgs)
        End Select
        ' Runs after conv_keyascii, so trtpmdate receives the event as conv_keyascii left it.
        If Index = 8 Or Index = 21 Or Index = 22 Or Index = 28 Or Index = 29 Then
            eventSender.text = trtpmdate(eventSender, eventArgs)
        End If
    End Sub
    ''' <summary>
    ''' Only a right button press on box 27 has an effect; a press on any other box, or with any
    ''' other button, changes nothing.
    ''' </summary>
    Private Sub Text_Renamed_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Text_Renamed.MouseDown
        ' MouseButtons values are Left &H100000, Right &H200000 and Middle &H400000, so dividing
        ' gives the 1, 2 and 4 codes. Button = 2 means right click.
        Dim Button As Short = eventArgs.Button \ &H100000


        ' Keys.Shift, Control and Alt are &H10000, &H20000 and &H40000, which gives 1, 2 and 4
        ' here.
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000

        Dim X As Single = _PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = _PixelsToTwipsY(eventArgs.Y)
        Dim Index As Short = Text_Renamed.GetIndex(eventSender)
        If Index = 27 Then
            If Button = 2 Then
                ' For example, with box 27 at top 300 and height 20, and List1 120 high, the list
                ' top becomes 300 - 120 + 20 = 200, so the list spans 200 to 320 and ends level
                ' with the box's bottom edge.
                Text_Renamed.Item(27).Enabled = False
                ' Places List1 so its bottom lines up with the bottom of box 27: top = box.Top -
                ' List1.Height + box.Height. The twips round trip cancels out.
                List1.Top = CInt(_TwipsToPixelsY((_PixelsToTwipsY(Text_Renamed.Item(27).Top) - _PixelsToTwipsY(List1.Height)) + _PixelsToTwipsY(Text_Renamed.Item(27).Height)))
                List1.Visible = True
                Text_Renamed.Item(27).Enabled = True
            End If
        End If
    End Sub
    Private Sub nouveau_Click_1(ByVal sender As Object, ByVal e As System.EventArgs)

	End Sub
	''' <summary>
	''' Any user edit enables modifier, and loads do not.
	''' </summary>
	Private Sub _Text_9_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_9.TextChanged
        ' The handlers for _Text_10 through _Text_14 below use the same one-line guard.
        ' isLoadingPatientInfos must be True while a record is being filled in, or the loading
        ' itself would enable modifier.
        If Not isLoadingPatientInfos Then modifier.Enabled = True
    End Sub
    Private Sub _Text_10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_10.TextChanged
        If Not isLoadingPatientInfos Then modifier.Enabled = True
    End Sub
    Private Sub _Text_11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_11.TextChanged
        If Not isLoadingPatientInfos Then modifier.Enabled = True
    End Sub
    Private Sub _Text_12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_12.TextChanged
        If Not isLoadingPatientInfos Then modifier.Enabled = True
    End Sub
    Private Sub _Text_13_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_13.TextChanged
        If Not isLoadingPatientInfos Then modifier.Enabled = True
    End Sub
    Private Sub _Text_14_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_14.TextChanged
        If Not isLoadingPatientInfos Then modifier.Enabled = True
    End Sub

    ''' <summary>
    ''' Number box: reformats as typed and, when no anonymous entry is active, records the value as
    ''' the patient's own.
    ''' </summary>
    Private Sub _Text_15_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_15.TextChanged

        ' Marking the record changed is skipped while loading, but the reformatting and saving
        ' below are not, so a loaded number is also reformatted and kept as the original.
        If Not isLoadingPatientInfos Then modifier.Enabled = True

        ' SelectedIndex is -1 when no anonymous entry is chosen. While one is chosen, the box
        ' holds a standard number written by cbNirFictif_SelectedIndexChanged and is neither
        ' reformatted nor saved here.
        If cbNirFictif.SelectedIndex < 0 Then
            ' Setting Text to a different string raises this handler again, which repeats these
            ' steps on the reformatted text.
            _Text_15.Text = trtNIRChange(_Text_15.Text)
            ' Assigning Text moves the caret to the start, so it is put back at the end to let
            ' typing continue.
            _Text_15.SelectionStart = _Text_15.Text.Length

            ' Saved after reformatting, so the restore in cbNirFictif_SelectedIndexChanged puts
            ' back the formatted number.
            nirOriginalPatient = _Text_15.Text

            ' Unlike the other boxes, these flags are cleared here even while loading.
            differencesAdrFrm.useDifferencesAssuranceMaladie = False
            differencesAdrFrm.useDifferencesMutuelle = False
        End If
    End Sub
    ''' <summary>
    ''' An edit to the key, fund, birth date or other identity and insurance boxes also turns off
    ''' both differencesAdrFrm flags, not just marks the record changed.
    ''' </summary>
    Private Sub _Text_16_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_16.TextChanged

        If Not isLoadingPatientInfos Then
            modifier.Enabled = True
            differencesAdrFrm.useDifferencesAssuranceMaladie = False
            differencesAdrFrm.useDifferencesMutuelle = False
        End If

        If cbNirFictif.SelectedIndex < 0 Then
            ' Saved even while loading, so the key of a freshly loaded record becomes the value
            ' restored when the anonymous entry is cleared.
            cleNirOriginalPatient = _Text_16.Text
        End If

    End Sub
    ''' <summary>
    ''' Box 17 has no saved original, so choosing or clearing an anonymous entry never changes it.
    ''' </summary>
    Private Sub _Text_17_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_17.TextChanged

        If Not isLoadingPatientInfos Then
            modifier.Enabled = True
            differencesAdrFrm.useDifferencesAssuranceMaladie = False
            differencesAdrFrm.useDifferencesMutuelle = False
        End If

    End Sub

    Private Sub _Text_18_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_18.TextChanged

        If Not isLoadingPatientInfos Then
            modifier.Enabled = True
            differencesAdrFrm.useDifferencesAssuranceMaladie = False
            differencesAdrFrm.useDifferencesMutuelle = False
        End If

        If cbNirFictif.SelectedIndex < 0 Then
            ' The fund is saved only here. cbNirFictif_SelectedIndexChanged overwrites box 18 with
            ' getCaisseExecutant(), and its Else branch puts this value back.
            caisseOriginalPatient = _Text_18.Text
        End If
    End Sub

    ''' <summary>
    ''' Box 20 gets the same treatment as box 17: the change is marked and both flags are dropped,
    ''' with no saved original.
    ''' </summary>
    Private Sub _Text_20_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_20.TextChanged

        If Not isLoadingPatientInfos Then
            modifier.Enabled = True
            differencesAdrFrm.useDifferencesAssuranceMaladie = False
            differencesAdrFrm.useDifferencesMutuelle = False
        End If

    End Sub
    ''' <summary>
    ''' Box 19 follows the same pattern as boxes 17 and 20.
    ''' </summary>
    Private Sub _Text_19_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_19.TextChanged

        If Not isLoadingPatientInfos Then
            modifier.Enabled = True
            differencesAdrFrm.useDifferencesAssuranceMaladie = False
            differencesAdrFrm.useDifferencesMutuelle = False
        End If

    End Sub

    ''' <summary>
    ''' Shows or hides the whole supplementary insurance block at once. ServiceADRLbl always takes
    ''' the opposite state, so it appears only when the block is hidden.
    ''' </summary>
    Private Sub setMutuelleVisible(ByVal visible As Boolean)

        ' All 24 controls of the block take the same value. A control added to the block must also
        ' be listed here, or it would stay on screen when the block is hidden.
        _Text_31.Visible = visible
        _Text_30.Visible = visible
        _Text_29.Visible = visible
        _Text_28.Visible = visible
        _Text_24.Visible = visible
        _Text_25.Visible = visible
        aiguillageSTS.Visible = visible

        Text6.Visible = visible
        Text5.Visible = visible
        Text4.Visible = visible
        Text3.Visible = visible

        _Text_23.Visible = visible
        _Label2_8.Visible = visible
        Label27.Visible = visible
        _Label2_7.Visible = visible
        _Label2_6.Visible = visible
        _Label2_4.Visible = visible
        Label26.Visible = visible
        Label25.Visible = visible
        Label24.Visible = visible
        Label23.Visible = visible
        Label22.Visible = visible
        _Label2_1.Visible = visible
        _Label2_5.Visible = visible

        ServiceADRLbl.Visible = Not visible

    End Sub

    ''' <summary>
    ''' Check1 drives the block: checked shows the 24 controls and hides ServiceADRLbl, and
    ''' unchecked does the reverse.
    ''' </summary>
    Private Sub Check1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged

        If Not isLoadingPatientInfos Then
            modifier.Enabled = True
        End If

        ' Runs even while loading so the block matches the loaded checkbox state.
        setMutuelleVisible(Check1.Checked)

    End Sub

    ''' <summary>
    ''' isLoadingPatientinfos differs only in case from isLoadingPatientInfos, and Visual Basic
    ''' identifiers ignore case, so both name the same flag. The supplementary insurance boxes from
    ''' here to aiguillageSTS only enable modifier and leave the differencesAdrFrm flags as they
    ''' are.
    ''' </summary>
    Private Sub _Text_29_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_29.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub
    Private Sub _Text_28_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_28.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub
    Private Sub _Text_23_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_23.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub
    Private Sub _Text_24_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_24.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub
    Private Sub _Text_30_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_30.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub
    Private Sub _Text_31_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_31.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub
    Private Sub Text4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text4.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub
    Private Sub _Text_25_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_25.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub
    Private Sub Text3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text3.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub
    Private Sub Text5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text5.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub
    Private Sub Text6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text6.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub
    Private Sub aiguillageSTS_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles aiguillageSTS.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub

    ''' <summary>
    ''' Boxes 0 to 7 follow the same pattern: they mark the record changed and do not touch the
    ''' differencesAdrFrm flags.
    ''' </summary>
    Private Sub _Text_0_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_0.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub

    Private Sub _Text_1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_1.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub

    Private Sub _Text_2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_2.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub

    Private Sub _Text_3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_3.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub

    Private Sub _Text_4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_4.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub

    Private Sub _Text_5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_5.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub

    Private Sub _Text_6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_6.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub

    Private Sub _Text_7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_7.TextChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub

    ''' <summary>
    ''' Box 8 is also one of the date boxes in Text_Renamed_KeyPress, whose assignment of
    ''' trtpmdate's result raises this handler again whenever it changes the text.
    ''' </summary>
    Private Sub _Text_8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_8.TextChanged

        If Not isLoadingPatientinfos Then
            modifier.Enabled = True
            differencesAdrFrm.useDifferencesAssuranceMaladie = False
            differencesAdrFrm.useDifferencesMutuelle = False
        End If

        ' Kept as the patient's own birth date only while no anonymous entry is selected.
        ' Anonymous entry 5 writes its own date here.
        If cbNirFictif.SelectedIndex < 0 Then
            dateNaissanceOriginalPatient = _Text_8.Text
        End If
    End Sub
    ''' <summary>
    ''' Check2 only marks the record changed; unlike Check1, it shows or hides nothing.
    ''' </summary>
    Private Sub Check2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check2.CheckedChanged
        If Not isLoadingPatientinfos Then modifier.Enabled = True
    End Sub

    ''' <summary>
    ''' Boxes 21 and 22 are also date boxes in Text_Renamed_KeyPress, and an edit in either one
    ''' drops both differencesAdrFrm flags.
    ''' </summary>
    Private Sub _Text_21_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_21.TextChanged
        If Not isLoadingPatientinfos Then
            modifier.Enabled = True
            differencesAdrFrm.useDifferencesAssuranceMaladie = False
            differencesAdrFrm.useDifferencesMutuelle = False
        End If
    End Sub

    Private Sub _Text_22_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_22.TextChanged
        If Not isLoadingPatientinfos Then
            modifier.Enabled = True
            differencesAdrFrm.useDifferencesAssuranceMaladie = False
            differencesAdrFrm.useDifferencesMutuelle = False
        End If
    End Sub

    ''' <summary>
    ''' Only a change of location raises Move. A resize that keeps the top-left corner fixed
    ''' therefore leaves differencesAdrFrm where it was, even though its X depends on Width.
    ''' </summary>
    Private Sub frmpatient_Move(sender As Object, e As EventArgs) Handles Me.Move
        ' Keeps differencesAdrFrm against the right edge of this form, top aligned. For example, a
        ' form at (100, 50) with width 600 puts it at (700, 50).
        differencesAdrFrm.Location = New System.Drawing.Point(Me.Location.X + Me.Width, Me.Location.Y)
    End Sub

    ''' <summary>
    ''' Box 27 is the one that opens List1 on a right click. Typing in it counts as an identity edit
    ''' and drops both flags.
    ''' </summary>
    Private Sub _Text_27_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text_27.TextChanged
        If Not isLoadingPatientinfos Then
            modifier.Enabled = True
            differencesAdrFrm.useDifferencesAssuranceMaladie = False
            differencesAdrFrm.useDifferencesMutuelle = False
        End If
    End Sub


    ''' <summary>
    ''' Text10 is outside the Text_Renamed array but gets the identity box treatment: modifier is
    ''' enabled and both flags are dropped.
    ''' </summary>
    Private Sub Text10_TextChanged(sender As Object, e As EventArgs) Handles Text10.TextChanged
        If Not isLoadingPatientinfos Then
            modifier.Enabled = True
            differencesAdrFrm.useDifferencesAssuranceMaladie = False
            differencesAdrFrm.useDifferencesMutuelle = False
        End If
    End Sub

    ''' <summary>
    ''' One tooltip is kept for the whole form, so the text set on cbNirFictif when an entry is
    ''' chosen can be replaced through the same instance when the choice is cleared.
    ''' </summary>
    Private tooltipNirFictif As New ToolTip

    Private Sub ProgressADR_VisibleChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Picking an anonymous entry swaps in a standard number, its key and the executing fund, and
    ''' locks both number boxes in red. Setting these boxes fires their TextChanged handlers, but
    ''' SelectedIndex is already &gt;= 0, so they skip saving the originals and the patient's real
    ''' values stay intact for the Else branch.
    ''' </summary>
    Private Sub cbNirFictif_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbNirFictif.SelectedIndexChanged
        If cbNirFictif.SelectedIndex >= 0 Then
            ' Zero InitialDelay and ReshowDelay show the tip at once, and ShowAlways shows it even
            ' when the form is not the active window. The tip's text is the selected entry's
            ' display text.
            Dim tooltip1 As ToolTip = tooltipNirFictif
            tooltip1.AutoPopDelay = 0
            tooltip1.InitialDelay = 0
            tooltip1.ReshowDelay = 0
            tooltip1.ShowAlways = True
            tooltip1.SetToolTip(cbNirFictif, cbNirFictif.Items.Item(cbNirFictif.SelectedIndex).ToString)
            ' Restores the saved birth date for every entry except 5, so moving from entry 5 to
            ' another entry does not keep 31/12/1955. The assignment raises _Text_8_TextChanged,
            ' which leaves dateNaissanceOriginalPatient alone because SelectedIndex is already
            ' set.
            If cbNirFictif.SelectedIndex <> 5 Then _Text_8.Text = dateNaissanceOriginalPatient
            ' An index above 6 matches no case, so the number keeps its text while the key,
            ' colours, lock and fund below still change.
            Select Case cbNirFictif.SelectedIndex
                ' In cases 0 to 2, 5 and 6, an empty box 15 makes Left return an empty string, so
                ' the new number starts with the space.
                Case 0 To 2
                    ' Keeps the first digit already in the number and builds the rest from the
                    ' executing fund. For example, "1..." becomes "1 55 55 55 " &
                    ' getCaisseExecutant() & " 042".
                    _Text_15.Text = Microsoft.VisualBasic.Left(_Text_15.Text, 1) & " 55 55 55 " & getCaisseExecutant() & " 042"
                ' Entries 3 and 4 force the first digit instead of keeping the current one.
                Case 3
                    _Text_15.Text = "2 55 55 55 " & getCaisseExecutant() & " 030"
                Case 4
                    _Text_15.Text = "1 55 55 55 " & getCaisseExecutant() & " 026"
                Case 5
                    _Text_15.Text = Microsoft.VisualBasic.Left(_Text_15.Text, 1) & " 55 55 55 " & getCaisseExecutant() & " 147"
                    ' Only entry 5 also replaces the birth date.
                    _Text_8.Text = "31/12/1955"
                ' Entry 6 follows the pattern of entries 0 to 2 with its own last group, and it
                ' keeps the birth date restored above.
                Case 6
                    _Text_15.Text = Microsoft.VisualBasic.Left(_Text_15.Text, 1) & " 55 55 55 " & getCaisseExecutant() & " 333"
            End Select
            ' The key is recomputed from the new number rather than kept, so number and key always
            ' match.
            _Text_16.Text = getCleNir(_Text_15.Text)
            ' Red text and disabled boxes mark the number and key as standard values the user
            ' cannot edit; the Else branch turns both back to black and enabled.
            _Text_15.ForeColor = Color.Red
            _Text_16.ForeColor = Color.Red
            _Text_15.Enabled = False
            _Text_16.Enabled = False
            ' The fund box is overwritten as well. Its handler keeps caisseOriginalPatient because
            ' an entry is selected, but like boxes 8 and 16 it drops both differencesAdrFrm flags
            ' when not loading.
            _Text_18.Text = getCaisseExecutant()
        Else
            tooltipNirFictif.SetToolTip(cbNirFictif, "")
            ' With SelectedIndex now -1, each assignment below raises its box's handler, which
            ' saves the value again as the original and drops both flags when not loading. Box
            ' 15's value also passes through trtNIRChange again.
            _Text_15.Text = nirOriginalPatient
            _Text_16.Text = cleNirOriginalPatient
            _Text_8.Text = dateNaissanceOriginalPatient
            _Text_15.ForeColor = Color.Black
            _Text_16.ForeColor = Color.Black
            _Text_15.Enabled = True
            _Text_16.Enabled = True
            _Text_18.Text = caisseOriginalPatient
        End If
        ' Stores the selected entry, or -1 when no anonymous number is in use.
        facfse.ident.fseAnonyme = cbNirFictif.SelectedIndex
    End Sub

    ''' <summary>
    ''' Delete is the only key acted on here, and it gives a way back from an anonymous entry
    ''' without picking another one.
    ''' </summary>
    Private Sub cbNirFictif_KeyDown(sender As Object, e As KeyEventArgs) Handles cbNirFictif.KeyDown

        If e.KeyCode = Keys.Delete Then
            ' Going back to -1 raises SelectedIndexChanged, which restores the patient's own
            ' number, key and fund.
            cbNirFictif.SelectedIndex = -1
        End If

    End Sub
End Class
