' Pop-up month calendar that picks a date for another control and remembers its own window size
' and state in the "minical" section of an INI file. The caller sets D_Control, then calls
' RefreshCalendar to seed the selection from that control's text, or from today if the text is
' empty. Clicking a date writes it back to D_Control and closes the form. Load restores the window
' through ChargerFenetre, and closing saves it through DechargerFenetre.
Option Compare Text
Option Strict Off
Option Explicit On
Friend Class minical
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the latest selection; UpdateCalendar sets it and the date handler formats it.
    ''' </summary>
    Public D_datecourante As Date
    ''' <summary>
    ''' Must be set before a date is clicked, because the selection handler writes to it with no
    ''' error handler.
    ''' </summary>
    Public D_Control As System.Windows.Forms.Control

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    Private Sub minical_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ChargerFenetre(Me)
    End Sub

    Private Sub minical_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.LostFocus
        ' Losing focus closes the form, so clicking elsewhere dismisses the calendar.
        Me.Close()
    End Sub

    Private Sub minical_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        DechargerFenetre(Me)
    End Sub

    Private Sub UpdateCalendar()
        Static CurVar As Date
        If Monthview1.SelectionStart <> CurVar Then CurVar = Monthview1.SelectionStart
        CurVar = Monthview1.SelectionStart
        D_datecourante = Monthview1.SelectionStart
    End Sub

    Public Sub ChargerFenetre(ByRef wnd As Object)
        Dim valeur As Short
        ' Any failing step is skipped, so the form keeps its designer size for that value.
        On Error Resume Next
        valeur = GetPrivateProfileInt("minical", "WindowState", 0, tcecini)
        wnd.WindowState = valeur
        ' If Widthn is absent, the older Width key divided by 15 is used; the default 5220 gives
        ' 348.
        valeur = GetPrivateProfileInt("minical", "Widthn", GetPrivateProfileInt("minical", "Width", 5220, tcecini) / 15, tcecini)
        ' Width has a floor of 250 and height a floor of 270.
        If valeur > 250 Then wnd.Width = valeur Else wnd.width = 250
        valeur = GetPrivateProfileInt("minical", "Heightn", GetPrivateProfileInt("minical", "Height", 3720, tcecini) / 15, tcecini)
        If valeur = 248 Then valeur = 254
        If valeur > 270 Then wnd.Height = valeur Else wnd.height = 270
    End Sub

    Public Sub DechargerFenetre(ByRef wnd As Object)
        Dim valeur As String
        Dim temp As Integer
        On Error Resume Next
        valeur = Trim$(Str(wnd.WindowState))
        temp = WritePrivateProfileString("minical", "WindowState", valeur, tcecini)
        ' Size is saved only in the Normal state, so maximized or minimized dimensions do not
        ' replace the restored size.
        If wnd.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            valeur = Str(wnd.Width)
            temp = WritePrivateProfileString("minical", "Widthn", valeur, tcecini)
            valeur = Str(wnd.Height)
            temp = WritePrivateProfileString("minical", "Heightn", valeur, tcecini)
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Sub RefreshCalendar()
        On Error GoTo L0
        ' Non-empty text that is not a date leaves the selection unchanged. Errors jump to L0, so
        ' D_datecourante is still refreshed.
        If Len(D_Control.Text) > 0 Then
            If IsDate(D_Control.Text) Then
                Monthview1.SelectionStart = CDate(D_Control.Text).Date
            End If
        Else
            Monthview1.SelectionStart = Today
        End If
L0:
        UpdateCalendar()
    End Sub

    Private Sub Monthview1_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles Monthview1.DateSelected
        Monthview1.SelectionStart = e.Start
        UpdateCalendar()
        ' Writes the date as day/month/year with a four-digit year.
        D_Control.Text = D_datecourante.ToString("dd/MM/yyyy")
        Me.Close()
    End Sub
End Class
