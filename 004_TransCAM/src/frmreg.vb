' Shows the recorded settlement details in List1, or a single placeholder line when there are
' none, and remembers the window placement in the reglements section of tcecini. Load places the
' form from stored twip values, fills the list through affregl and disables Command2. Closing
' stores size and position back in twips. Option Compare Text makes this module's string
' comparisons ignore case.
Option Compare Text
Imports TransCAM_Library

Friend Class frmreg
	Inherits System.Windows.Forms.Form
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.Close()
	End Sub

    ''' <summary>
    ''' Appends without clearing List1, so each call adds the details again; Load calls it once.
    ''' </summary>
    Public Sub affregl()
        Dim listeReglements As List(Of String)
        Dim pos As Short

        listeReglements = interface_entree_reglement.getListeReglementDetails()

        If listeReglements.Count > 0 Then
            For pos = 0 To listeReglements.Count - 1
                List1.Items.Add(listeReglements.Item(pos))
            Next pos
        Else
            ' This placeholder is what List1_SelectedIndexChanged detects by its first five
            ' letters.
            List1.Items.Add("Aucun règlement enregistré")
        End If

    End Sub

    Private Sub frmreg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Stored values are in twips and are converted to pixels; a missing key gives 0.
        Top = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsY(GetPrivateProfileInt("reglements", "top", 0, tcecini)))
        Left = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsX(GetPrivateProfileInt("reglements", "left", 0, tcecini)))
        affregl()
        Command2.Enabled = False

    End Sub

    Private Sub frmreg_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim valeur As String

        ' Only a Normal window is saved, so minimized or maximized bounds never overwrite the
        ' stored ones.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ' Str puts a leading space before positive numbers, which Trim removes before writing.
            valeur = Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.Width)))
            Dim resultat As Integer = WritePrivateProfileString("reglements", "width", valeur, tcecini)

            valeur = Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.Height)))
            resultat = WritePrivateProfileString("reglements", "height", valeur, tcecini)

            valeur = Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.Top)))
            resultat = WritePrivateProfileString("reglements", "top", valeur, tcecini)

            valeur = Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.Left)))
            resultat = WritePrivateProfileString("reglements", "left", valeur, tcecini)
        End If

    End Sub

    Private Sub List1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.SelectedIndexChanged

        ' And evaluates both sides, so Items(0) is read even with no selection. That read works
        ' because affregl always leaves at least one item in the list.
        If List1.SelectedIndex > -1 And Microsoft.VisualBasic.Left(List1.GetItemText(List1.Items(0)), 5) <> "Aucun" Then

        End If

    End Sub


End Class
