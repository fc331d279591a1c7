' Message window that restores its last position from the [messages] section of tcecini on load
' and writes it back when closed. Command2 prints the caption and Text1 on one page. Cmderreur
' passes strfse's message and flag to a modal ErreursTrans dialog.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmmessage
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The ini file whose [impressions] section gives the printer the message is printed on.
    ''' </summary>
    Public mi_fichierini As String
    Private Sub Cmderreur_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmderreur.Click
        Dim erreurs As New ErreursTrans
        erreurs.cFSE.Text = strfse.messagenofse
        If strfse.messagetraitefse Then
            erreurs.CKNCORN.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            erreurs.CKNCORN.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        ' Closing first raises FormClosed, so the position is saved before the error dialog opens.
        Me.Close()
        erreurs.ShowDialog()
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim r_buffer As String
        r_buffer = Space(255)
        ' Reads polimp from [impressions] of mi_fichierini into r_buffer, up to 250 characters,
        ' defaulting to Lineprinter.
        Dim result As Integer = GetPrivateProfileString("impressions", "polimp", "Lineprinter", r_buffer, 250, mi_fichierini)
        ' A new PrintDocument goes into the shared modimp.pd on each click, so the handler is
        ' attached only to this instance.
        modimp.pd = New Printing.PrintDocument
        AddHandler modimp.pd.PrintPage, AddressOf imprimer_zone_texte
        modimp.pd.Print()
    End Sub
    Public Sub imprimer_zone_texte(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim mafont As Font
        mafont = New Font("Arial", 10)
        ' Draws the caption, a blank line, then Text1, 10 units inside the mimpgrid offsets;
        ' HasMorePages is never set, so only one page prints.
        e.Graphics.DrawString(Me.Text + ControlChars.CrLf + ControlChars.CrLf + Me.Text1.Text, mafont, Brushes.Black, mimpgrid.mi_margegauche + 10, mimpgrid.mi_nlpage + 10)
        mafont.Dispose()
    End Sub

    Private Sub frmmessage_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Top = GetPrivateProfileint("messages", "topn", 0, tcecini)
        Me.Left = GetPrivateProfileint("messages", "leftn", 0, tcecini)

        ' An offset past the screen's height is reset to 0; for example, a Top of 2000 on a
        ' 1080-pixel screen becomes 0.
        If VB6.PixelsToTwipsY(Me.Top) > VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) Then
            Me.Top = 0
        End If
        If VB6.PixelsToTwipsX(Me.Left) > VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) Then
            Me.Left = 0
        End If

        Text1.SelectionStart = 0
    End Sub
    Private Sub frmmessage_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim R As Integer
        ' Trim strips the leading space Str gives non-negative numbers: Str(120) is " 120".
        R = WritePrivateProfileString("messages", "topn", Trim(Str(Me.Top)), tcecini)
        R = WritePrivateProfileString("messages", "leftn", Trim(Str(Me.Left)), tcecini)
    End Sub
End Class
