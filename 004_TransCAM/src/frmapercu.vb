' Shows a print preview whose picture box repaints by asking the library to draw lines starting at
' the row held in mi_lignehaute. The vertical scrollbar changes that row and forces a repaint.
' Loading clears the library's shared abort flag. Clicking the picture sets the next-page flag,
' and closing sets both next-page and abort.
Option Strict Off
Option Explicit On
Friend Class frmapercu
    Inherits System.Windows.Forms.Form
#Region "Déclarations de variables"
    ''' <summary>
    ''' First line shown at the top of the preview, passed to imprimerLignesApercu on every paint
    ''' and changed only by the scroll handlers.
    ''' </summary>
    Public mi_lignehaute As Short
#End Region

#Region "Procédures - Evènements spécifiques à la fenêtre"

    Private Sub frmapercu_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyAscii As Short = eventArgs.KeyCode
        Dim Shift As Short = (eventArgs.KeyData \ &H10000)
        Dim Cancel As Object = True
    End Sub

    Private Sub frmapercu_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'Positionne la fenêtre à gauche et en haut de l'écran -->
        Me.Top = 0
        Me.Left = 0
        ' Reset on each load so a preview reopened after a close does not start in the abandoned
        ' state.
        TransCAM_Library.structures_publiques_librairie.mi_abandon = False
        Me.Show()
    End Sub

    Private Sub frmapercu_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' Closing counts as both next page and abort, so both flags are raised together.
        TransCAM_Library.structures_publiques_librairie.mi_pagesuivante = True
        TransCAM_Library.structures_publiques_librairie.mi_abandon = True
        ' Cancel is written back unchanged, so this handler never blocks the close.
        eventArgs.Cancel = Cancel
    End Sub
#End Region
#Region "Procédures - Evènements sur les composants de la fenêtre"

    Private Sub Picapercu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Picapercu.Click
        TransCAM_Library.structures_publiques_librairie.mi_pagesuivante = True
    End Sub

    Private Sub Picapercu_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Picapercu.Paint
        ' Redraws from the current top line, so any Refresh after a scroll shows the new position.
        TransCAM_Library.Interface_entree_librairie.imprimerLignesApercu(mi_lignehaute)
    End Sub

    Private Sub VScroll1_Change(ByVal newScrollValue As Integer)
        mi_lignehaute = newScrollValue
        Picapercu.Refresh()
    End Sub

    Private Sub VScroll1_Scroll_Renamed(ByVal newScrollValue As Integer)
        mi_lignehaute = newScrollValue
        Picapercu.Refresh()
    End Sub

    Private Sub Text1_Change()
        ' NE PAS EFFACER, <> DRAG AND DROP
    End Sub

    Private Sub Text1_Click()
        ' NE PAS EFFACER, <> DRAG AND DROP
        TransCAM_Library.structures_publiques_librairie.mi_pagesuivante = True
    End Sub

    Private Sub VScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll1.Scroll
        ' ThumbTrack updates live while dragging. Arrow and page moves are handled by the
        ' EndScroll event that follows them.
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                VScroll1_Scroll_Renamed(eventArgs.NewValue)
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VScroll1_Change(eventArgs.NewValue)
        End Select
    End Sub
#End Region

End Class
