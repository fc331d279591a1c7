' Shows the user differences between two sets of insured-person data and lets them choose which
' categories to apply, reporting each choice back through delegate callbacks. The owner fills the
' public flags, texts and callbacks, then shows the form. Each time it becomes visible, the
' selections and colours are reset and refreshText builds the displayed text. Buttons and check
' boxes then toggle the use flags and call the matching callbacks. The label Paint handlers read
' those same flags to draw each category as selected (green) or not (silver).
Option Compare Text

Public Class frmDifferencesAdr
    ''' <summary>
    ''' Whether each category has differences, set by the owner before showing. The flags decide
    ''' which sections refreshText builds and which categories "all differences" may select.
    ''' </summary>
    Public differencesCritiques As Boolean
    Public differencesGenerales As Boolean
    Public differencesAssuranceMaladie As Boolean
    Public differencesMutuelle As Boolean
    Public differencesAt As Boolean
    Public differencesCouverture As Boolean
    ''' <summary>
    ''' Raw text shown in the main box when differencesCb is unchecked.
    ''' </summary>
    Public donneesADRAMOText As String
    Public donneesADRAMCText As String
    Public differencesCritiquesText As String
    Public differencesGeneralesText As String
    Public differencesAssuranceMaladieText As String
    Public differencesMutuelleText As String
    Public differencesAtText As String
    Public differencesCouvertureText As String
    ''' <summary>
    ''' The user's current selection per category. Paint handlers read these flags, and they are
    ''' passed as the avecAdr argument to the callbacks.
    ''' </summary>
    Public useToutesDifferences As Boolean
    Public useDifferencesGenerales As Boolean
    Public useDifferencesAssuranceMaladie As Boolean
    Public useDifferencesMutuelle As Boolean
    Public useDifferencesAt As Boolean
    Public useDifferencesCouverture As Boolean
    Public differencesToolTip As ToolTip = New ToolTip
    ''' <summary>
    ''' Signatures for the owner's hooks. The Boolean says whether the owner should apply the data
    ''' for that category or revert.
    ''' </summary>
    Public Delegate Sub CallbackMethode()
    Public Delegate Sub MiseAJourCallbackMethode(ByVal avecAdr As Boolean)


    ''' <summary>
    ''' Optional: every call site first checks it against Nothing, so it may be left unset.
    ''' </summary>
    Public miseAJourEcranPourBeneficiaire As CallbackMethode
    ''' <summary>
    ''' These five are invoked without a Nothing check, so the owner must assign all of them before
    ''' any button or check box on the form is used.
    ''' </summary>
    Public miseAJourCodeCouverture As MiseAJourCallbackMethode
    Public miseAJourComplementaireSante As MiseAJourCallbackMethode
    Public miseAJourGeneraleAvecAdr As MiseAJourCallbackMethode
    Public miseAJourAT As MiseAJourCallbackMethode
    Public miseAJourPeriodesAMO As MiseAJourCallbackMethode

    Private Sub frmDifferencesAdr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Keeps a tooltip up for 30000 ms (30 s) and shows it after 10 ms, so the long warning
        ' text on AmoButton can be read.
        differencesToolTip.AutoPopDelay = 30000
        differencesToolTip.InitialDelay = 10
        differencesToolTip.ReshowDelay = 10
        differencesToolTip.ShowAlways = True
        Me.Height = 445
    End Sub

    ''' <summary>
    ''' Runs on every show, not only the first, so a form that was hidden and shown again starts
    ''' with no category selected.
    ''' </summary>
    Private Sub frmDifferencesAdr_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If (Me.Visible) Then
            useToutesDifferences = False
            useDifferencesGenerales = False
            useDifferencesAssuranceMaladie = False
            useDifferencesMutuelle = False
            useDifferencesAt = False
            useDifferencesCouverture = False
            ToutesDifferencesBt.FlatAppearance.BorderColor = Color.Black
            choixbenvit.ProgressADR.Visible = False
            ' Critical differences turn the form orange and attach the warning text as AmoButton's
            ' tooltip. The check box captions go goldenrod, and AMO_CB_CheckedChanged leaves that
            ' colour alone while the flag holds.
            If (differencesCritiques) Then

                AmoButton.BackColor = Color.Orange
                differencesToolTip.SetToolTip(AmoButton, differencesCritiquesText)
                Me.BackColor = Color.Orange
                AMO_CB.ForeColor = Color.Goldenrod
                Mutuelle_CB.ForeColor = Color.Goldenrod
            Else
                Me.BackColor = Color.PaleGreen
                AMO_CB.ForeColor = Color.Green
                Mutuelle_CB.ForeColor = Color.Green
                AmoButton.BackColor = Color.Gray

            End If
            refreshText()
        End If
    End Sub

    ''' <summary>
    ''' Fills the main box with either sectioned differences or raw data, then sizes it depending on
    ''' whether the complementary panel is shown.
    ''' </summary>
    Private Sub refreshText()
        AMO_TB.Text = ""
        ' Sections always appear in the order Générales, Assurance Maladie, Couverture, Arrêts de
        ' Travail, Avertissement. A blank-line pair goes before a header only when text already
        ' exists. So with only AT and critical set, the text starts directly with the AT header,
        ' with no leading blank lines.
        If (differencesCb.Checked) Then
            AMO_TB.ScrollBars = ScrollBars.None
            If (differencesGenerales) Then
                AMO_TB.Text = "........................ Générales ......................."
                AMO_TB.Text = AMO_TB.Text + vbNewLine + vbNewLine + differencesGeneralesText
            End If
            If (differencesAssuranceMaladie) Then
                If (AMO_TB.Text <> "") Then
                    AMO_TB.Text = AMO_TB.Text + vbNewLine + vbNewLine
                End If
                AMO_TB.Text = AMO_TB.Text + "................. Assurance Maladie ................"
                AMO_TB.Text = AMO_TB.Text + vbNewLine + vbNewLine + differencesAssuranceMaladieText
            End If
            If (differencesCouverture) Then
                If (AMO_TB.Text <> "") Then
                    AMO_TB.Text = AMO_TB.Text + vbNewLine + vbNewLine
                End If
                AMO_TB.Text = AMO_TB.Text + "....................... Couverture ......................."
                AMO_TB.Text = AMO_TB.Text + vbNewLine + vbNewLine + differencesCouvertureText
            End If
            If (differencesAt) Then
                If (AMO_TB.Text <> "") Then
                    AMO_TB.Text = AMO_TB.Text + vbNewLine + vbNewLine
                End If
                AMO_TB.Text = AMO_TB.Text + "................... Arrêts de Travail ..................."
                AMO_TB.Text = AMO_TB.Text + vbNewLine + vbNewLine + differencesAtText
            End If
            If (differencesCritiques) Then
                If (AMO_TB.Text <> "") Then
                    AMO_TB.Text = AMO_TB.Text + vbNewLine + vbNewLine
                End If
                AMO_TB.Text = AMO_TB.Text + "................... Avertissement ..................."
                AMO_TB.Text = AMO_TB.Text + vbNewLine + vbNewLine + differencesCritiquesText
            End If
        Else
            ' Raw mode shows one block of text and gets a vertical scroll bar. Sectioned mode has
            ' none.
            AMO_TB.ScrollBars = ScrollBars.Vertical
            AMO_TB.Text = donneesADRAMOText
        End If
        Mutuelle_TB.Text = ""
        ' The complementary text has its own box whatever differencesCb says. Showing that panel
        ' shrinks the main panel from 404 to 305 px (99 px freed), with the text box always 32 px
        ' shorter than its panel (372 versus 273).
        If (differencesMutuelle) Then
            Mutuelle_TB.Text = differencesMutuelleText
            AMO_P.Height = 305
            AMO_TB.Height = 273
            Mutuelle_P.Visible = True
        Else
            Mutuelle_P.Visible = False
            AMO_P.Height = 404
            AMO_TB.Height = 372
        End If


    End Sub

    ''' <summary>
    ''' Toggles a select-all mode. Turning it on selects only categories whose differences flag is
    ''' set, leaving the rest at their current value. Turning it off clears all five.
    ''' </summary>
    Private Sub ToutesDifferencesBt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToutesDifferencesBt.Click
        useToutesDifferences = Not useToutesDifferences
        If (useToutesDifferences) Then
            ToutesDifferencesBt.FlatAppearance.BorderColor = Color.Green
            If (differencesCouverture) Then
                useDifferencesCouverture = True
            End If
            If (differencesMutuelle) Then
                useDifferencesMutuelle = True
            End If
            If (differencesGenerales) Then
                useDifferencesGenerales = True
            End If
            If (differencesAssuranceMaladie) Then
                useDifferencesAssuranceMaladie = True
            End If
            If (differencesAt) Then
                useDifferencesAt = True
            End If

        Else
            ToutesDifferencesBt.FlatAppearance.BorderColor = Color.Black
            useDifferencesCouverture = False
            useDifferencesMutuelle = False
            useDifferencesGenerales = False
            useDifferencesAssuranceMaladie = False
            useDifferencesAt = False

        End If
        ' All five callbacks run in a fixed order after every toggle, each with the category's
        ' current flag, so the owner sees False for categories that are not selected.
        miseAJourPeriodesAMO(useDifferencesAssuranceMaladie)
        miseAJourCodeCouverture(useDifferencesCouverture)
        miseAJourGeneraleAvecAdr(useDifferencesGenerales)
        miseAJourAT(useDifferencesAt)
        miseAJourComplementaireSante(useDifferencesMutuelle)
        If (Not miseAJourEcranPourBeneficiaire Is Nothing) Then
            miseAJourEcranPourBeneficiaire()
        End If

    End Sub

    ''' <summary>
    ''' Draws a category label's frame with a pen of that colour.
    ''' </summary>
    Private Sub EncadrerLabel(ByVal g As Graphics, ByVal lbl As Control, ByVal couleur As Color, ByVal borderWidth As Integer)
        ' With a pen 3 px wide centred on the outline, drawing to Width-3 and Height-3 keeps the
        ' right and bottom strokes inside the control. For a 100×30 label the rectangle spans
        ' 0..97 by 0..27.
        Using p As New Pen(couleur, borderWidth)
            g.DrawRectangle(p, 0, 0, lbl.Width - 3, lbl.Height - 3)
        End Using
    End Sub

    ''' <summary>
    ''' The colours follow useDifferencesGenerales only when the label repaints. updateAMO's
    ''' Me.Refresh is what forces that after a change. The four handlers below follow the same
    ''' pattern for their own flags.
    ''' </summary>
    Private Sub GeneralesLbl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GeneralesLbl.Paint
        Dim borderWidth As Integer = 3
        Dim g As Graphics = e.Graphics
        If (useDifferencesGenerales) Then
            GeneralesLbl.BackColor = Color.Green
            EncadrerLabel(g, GeneralesLbl, Color.Green, borderWidth)
        Else

            GeneralesLbl.BackColor = Color.Silver
            EncadrerLabel(g, GeneralesLbl, Color.Black, borderWidth)
        End If
        g = Nothing
    End Sub

    Private Sub ATLbl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ATLbl.Paint
        Dim borderWidth As Integer = 3
        Dim g As Graphics = e.Graphics
        If (useDifferencesAt) Then
            ATLbl.BackColor = Color.Green
            EncadrerLabel(g, ATLbl, Color.Green, borderWidth)
        Else
            ATLbl.BackColor = Color.Silver
            EncadrerLabel(g, ATLbl, Color.Black, borderWidth)
        End If
        g = Nothing
    End Sub

    Private Sub AMLbl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles AMLbl.Paint
        Dim borderWidth As Integer = 3
        Dim g As Graphics = e.Graphics
        If (useDifferencesAssuranceMaladie) Then
            AMLbl.BackColor = Color.Green
            EncadrerLabel(g, AMLbl, Color.Green, borderWidth)
        Else
            AMLbl.BackColor = Color.Silver
            EncadrerLabel(g, AMLbl, Color.Black, borderWidth)
        End If
        g = Nothing
    End Sub

    Private Sub CouvertureLbl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles CouvertureLbl.Paint
        Dim borderWidth As Integer = 3
        Dim g As Graphics = e.Graphics
        If (useDifferencesCouverture) Then
            CouvertureLbl.BackColor = Color.Green
            EncadrerLabel(g, CouvertureLbl, Color.Green, borderWidth)
        Else
            CouvertureLbl.BackColor = Color.Silver
            EncadrerLabel(g, CouvertureLbl, Color.Black, borderWidth)
        End If
        g = Nothing
    End Sub

    Private Sub MutuelleLbl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MutuelleLbl.Paint
        Dim borderWidth As Integer = 3
        Dim g As Graphics = e.Graphics
        If (useDifferencesMutuelle) Then
            MutuelleLbl.BackColor = Color.Green
            EncadrerLabel(g, MutuelleLbl, Color.Green, borderWidth)
        Else
            MutuelleLbl.BackColor = Color.Silver
            EncadrerLabel(g, MutuelleLbl, Color.Black, borderWidth)
        End If
        g = Nothing
    End Sub


    ''' <summary>
    ''' Sets the four basic-insurance categories (general, AM, coverage, AT) to one value and
    ''' notifies each callback. The complementary category is never touched here, so it can stay
    ''' selected while these change.
    ''' </summary>
    Private Sub updateAMO(ByVal useAmo As Boolean)
        useDifferencesAssuranceMaladie = useAmo

        useDifferencesCouverture = useAmo

        useDifferencesGenerales = useAmo

        useDifferencesAt = useAmo

        miseAJourPeriodesAMO(useAmo)

        miseAJourCodeCouverture(useAmo)

        miseAJourGeneraleAvecAdr(useAmo)

        miseAJourAT(useAmo)
        If (Not miseAJourEcranPourBeneficiaire Is Nothing) Then
            miseAJourEcranPourBeneficiaire()
        End If
        ' Repaints the whole form so the category labels pick up the new flags through their Paint
        ' handlers.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The AM flag is flipped first, then passed to updateAMO, so the other three basic categories
    ''' end up with the same value as AM.
    ''' </summary>
    Private Sub AmoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AmoButton.Click
        useDifferencesAssuranceMaladie = Not useDifferencesAssuranceMaladie
        updateAMO(useDifferencesAssuranceMaladie)
    End Sub

    Private Sub AmcButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AmcButton.Click
        useDifferencesMutuelle = Not useDifferencesMutuelle
        miseAJourComplementaireSante(useDifferencesMutuelle)
        ' Selecting the complementary category forces all basic categories on and disables
        ' AmoButton, so they cannot be turned off while it stays selected. Deselecting re-enables
        ' the button but leaves the basic flags as they were.
        If (useDifferencesMutuelle) Then
            updateAMO(True)
            AmoButton.Enabled = False
        Else
            AmoButton.Enabled = True
            If (Not miseAJourEcranPourBeneficiaire Is Nothing) Then
                miseAJourEcranPourBeneficiaire()
            End If
            Me.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Clicking anywhere in the text or its panel toggles the matching check box. This goes through
    ''' that box's CheckedChanged handler, so the flags and callbacks follow.
    ''' </summary>
    Private Sub AMO_TB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMO_TB.Click
        AMO_CB.Checked = Not AMO_CB.Checked
    End Sub

    Private Sub AMO_TB_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMO_TB.MouseEnter
        AMO_TB.BackColor = Color.PaleGoldenrod
    End Sub

    Private Sub AMO_TB_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMO_TB.MouseLeave
        AMO_TB.BackColor = Color.Beige
    End Sub

    Private Sub AMO_P_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMO_P.Click
        AMO_CB.Checked = Not AMO_CB.Checked
    End Sub

    ''' <summary>
    ''' Same hover highlight as the text box's own MouseEnter and MouseLeave, applied to AMO_TB.
    ''' </summary>
    Private Sub AMO_GB_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        AMO_TB.BackColor = Color.PaleGoldenrod
    End Sub

    Private Sub AMO_GB_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        AMO_TB.BackColor = Color.Beige
    End Sub


    Private Sub Mutuelle_TB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mutuelle_TB.Click
        Mutuelle_CB.Checked = Not Mutuelle_CB.Checked
    End Sub

    Private Sub Mutuelle_TB_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mutuelle_TB.MouseEnter
        Mutuelle_TB.BackColor = Color.PaleGoldenrod
    End Sub

    Private Sub Mutuelle_TB_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mutuelle_TB.MouseLeave
        Mutuelle_TB.BackColor = Color.Beige
    End Sub


    Private Sub Mutuelle_P_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mutuelle_P.Click
        Mutuelle_CB.Checked = Not Mutuelle_CB.Checked
    End Sub

    Private Sub Mutuelle_P_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mutuelle_P.MouseEnter
        Mutuelle_TB.BackColor = Color.PaleGoldenrod
    End Sub


    Private Sub Mutuelle_P_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mutuelle_P.MouseLeave
        Mutuelle_TB.BackColor = Color.Beige
    End Sub

    ''' <summary>
    ''' Copies the flag from Checked, so it stays in step with the box whatever its value
    ''' before the change.
    ''' </summary>
    Private Sub Mutuelle_CB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mutuelle_CB.CheckedChanged
        ' Checking the box runs updateAMO(True) here. Setting AMO_CB.Checked below then fires
        ' AMO_CB_CheckedChanged if that box was unchecked, which calls updateAMO(True) a second
        ' time.
        useDifferencesMutuelle = Mutuelle_CB.Checked

        miseAJourComplementaireSante(useDifferencesMutuelle)
        If (useDifferencesMutuelle) Then
            updateAMO(True)
        Else
            If (Not miseAJourEcranPourBeneficiaire Is Nothing) Then
                miseAJourEcranPourBeneficiaire()
            End If
            Me.Refresh()
        End If

        ' Unchecking the complementary box never unchecks AMO_CB, so the basic categories stay
        ' selected.
        If (Mutuelle_CB.Checked) Then
            AMO_CB.Checked = True
            Mutuelle_P.BackColor = Color.Green
            Mutuelle_CB.ForeColor = Color.White
        Else
            Mutuelle_P.BackColor = Color.White
            Mutuelle_CB.ForeColor = Color.Green
        End If

    End Sub

    Private Sub Mutuelle_CB_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mutuelle_CB.MouseEnter
        Mutuelle_TB.BackColor = Color.PaleGoldenrod
    End Sub

    Private Sub Mutuelle_CB_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mutuelle_CB.MouseLeave
        Mutuelle_TB.BackColor = Color.Beige
    End Sub

    ''' <summary>
    ''' Like the Mutuelle box, the flag is copied from Checked, so repeated events cannot make it
    ''' drift.
    ''' </summary>
    Private Sub AMO_CB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AMO_CB.CheckedChanged
        useDifferencesAssuranceMaladie = AMO_CB.Checked
        ' updateAMO receives the box state, so ticking or clearing it selects or clears all four
        ' basic categories at once.
        updateAMO(useDifferencesAssuranceMaladie)
        If (AMO_CB.Checked) Then
            AMO_P.BackColor = Color.Green
            ' The white or green caption colour applies only without critical differences.
            ' Otherwise the goldenrod set on show is kept.
            If (Not differencesCritiques) Then
                AMO_CB.ForeColor = Color.White
            End If
        Else
            AMO_P.BackColor = Color.White
            If (Not differencesCritiques) Then
                AMO_CB.ForeColor = Color.Green
            End If
        End If
    End Sub

    Private Sub AMO_CB_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMO_CB.MouseEnter
        AMO_TB.BackColor = Color.PaleGoldenrod

    End Sub

    Private Sub AMO_CB_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AMO_CB.MouseLeave
        AMO_TB.BackColor = Color.Beige

    End Sub

    ''' <summary>
    ''' Re-sends True to the callbacks for each ticked box. Unticked boxes trigger no callback at
    ''' all, so nothing is reverted from here.
    ''' </summary>
    Private Sub Utiliser_B_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Utiliser_B.Click
        If (AMO_CB.Checked) Then
            miseAJourPeriodesAMO(True)

            miseAJourCodeCouverture(True)

            miseAJourGeneraleAvecAdr(True)

            miseAJourAT(True)

        End If
        If (Mutuelle_CB.Checked) Then
            miseAJourComplementaireSante(True)
        End If
    End Sub

    Private Sub xmlBt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xmlBt.Click
        ' Opens the response file under the application's startup folder with whatever program the
        ' shell associates with .xml files.
        System.Diagnostics.Process.Start(Application.StartupPath & "/TLSI/ADRResponse.xml")
    End Sub

    ''' <summary>
    ''' Switches the main box between sectioned differences and raw data by rebuilding its text.
    ''' </summary>
    Private Sub differencesCb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles differencesCb.CheckedChanged
        refreshText()
    End Sub


End Class
