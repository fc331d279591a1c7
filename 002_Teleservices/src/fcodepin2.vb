' Collects a card PIN and passes it to ServiceCommon.lireCartePS_CodePin. The result is reported
' through the shared flags lectureOK and annuleCPS rather than a return value. The PIN box accepts
' only digits and backspace, and the confirm button unlocks at four characters. When the ini
' options allow it, two extra buttons offer a PSC sign-in instead: an RPPS number is read from
' configuration, a companion window is polled until it picks a mode, and accesPSC performs the
' authentication.
Option Compare Text
Imports LordeRia

Public Class fcodepin2
    Public autoriseMdp As Boolean = True
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim codeCPS As System.String = ""
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' A blank or whitespace-only entry is passed as Nothing rather than as text.
        If Trim(Text1.Text) = "" Then
            codeCPS = Nothing
        Else
            codeCPS = Text1.Text
        End If
        lectureOK = ServiceCommon.lireCartePS_CodePin(codeCPS)
        ' annuleCPS is cleared only on a successful read; a failed read keeps its previous value,
        ' and the form closes with OK either way.
        If lectureOK Then
            annuleCPS = False
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Command1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Command1.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000

        If Me.Cursor <> Cursors.Arrow Then
            Me.Cursor = Cursors.Arrow
        End If
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        lectureOK = False
        annuleCPS = True
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub fcodepin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Closing through the window frame gives Cancel, which is treated the same as the cancel
        ' button.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            annuleCPS = True
        End If
        MyBase.Dispose()
    End Sub
    Private Sub fcodepin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Command1.Enabled = False
        lectureOK = False
        Label3.Text = Now.ToString("dddd dd MMMM yyyy")
        If autoriseMdp = False Then
            Command2.Visible = False
        End If
        ' 0 : option inactif, 1 : option actif
        If DeclareCS32.GetPrivateProfileInt("option", "PSC", 0, structures_publiques_generales.Filenameini) <> 0 AndAlso DeclareCS32.GetPrivateProfileInt("option", "CIBA", 1, structures_publiques_generales.Filenameini) = 1 Then
            btPSC.Visible = True
            btCGU_PSC.Visible = True
        End If
    End Sub
    Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
        ' Example: "123" keeps the confirm button disabled, while "1234" enables it.
        If Len(Text1.Text) > 3 Then Command1.Enabled = True Else Command1.Enabled = False
    End Sub
    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only codes 48 to 57 (the digits) and 8 pass. For example, "a" (97) beeps and is
        ' swallowed: KeyChar becomes Chr(0) and Handled is set.
        If (KeyAscii > 57 Or KeyAscii < 48) And KeyAscii <> 8 Then
            ' 8=BACK SPACE
            Beep()
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Text1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Text1.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If Me.Cursor <> Cursors.Arrow Then
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    Private Sub btCGU_PSC_Click(sender As Object, e As EventArgs) Handles btCGU_PSC.Click
        openCGU()
    End Sub
    ''' <summary>
    ''' The document opened depends on nomApplication, and any failure to start it is ignored.
    ''' </summary>
    Public Shared Sub openCGU()
        Try
            Dim ouvrirpdf As New Process()
            If nomApplication = "TELTAREX" Then
                ouvrirpdf.StartInfo.FileName = "https://industriels.esante.gouv.fr/sites/default/files/media/document/202109_CGU_ProSanteConnect_FS.pdf"
            Else
                ouvrirpdf.StartInfo.FileName = "https://www.editeur-logiciel.example/download/contratLogicielPSC.pdf"
            End If

            ouvrirpdf.StartInfo.Arguments = ""
            ouvrirpdf.EnableRaisingEvents = False
            ouvrirpdf.Start()
        Catch exp As Exception
        End Try
    End Sub

    Public Shared Sub authentifierProSanteConnectOuverture()
        Dim numRPPS As String = Space(255)
        ' GetPrivateProfileString returns the number of characters copied, so Left trims the
        ' 255-space buffer down to the value. The MsSante config is tried first, then the licence
        ' section of the main ini.
        Dim res As Integer = GetPrivateProfileString("MsSante", "nationalId", "", numRPPS, 255, structures_publiques_generalesVB.teleservices_dossier_patient.getConfigIniMsSante)
        numRPPS = Strings.Left(numRPPS, res)
        If numRPPS.Length = 0 Then
            numRPPS = Space(255)
            res = GetPrivateProfileString("licence", "RPPS", "", numRPPS, 255, structures_publiques_generales.Filenameini)
            numRPPS = Strings.Left(numRPPS, res)
        End If
        ' A 13-character number keeps its first 12 characters; any other length is passed
        ' unchanged.
        If numRPPS.Length = 13 Then
            numRPPS = Strings.Left(numRPPS, 12)
        End If

        Dim fenOuverturePSC As OuverturePSC
        fenOuverturePSC = New OuverturePSC
        fenOuverturePSC.TopMost = True
        fenOuverturePSC.Show()
        ' DoEvents keeps the window responsive while this polls every 200 ms until the window sets
        ' mode.
        Do While fenOuverturePSC.mode = ""
            Application.DoEvents()
            Threading.Thread.Sleep(200)
        Loop

        accesPSC.AuthentifierProSanteConnect(CStr(fenOuverturePSC.codeAffiche), fenOuverturePSC.mode, numRPPS, "")
        fenOuverturePSC.Close()
    End Sub

    Private Sub btPSC_Click(sender As Object, e As EventArgs) Handles btPSC.Click
        ' The flags are set to a cancelled state before signing in, so a failed sign-in leaves the
        ' form open with no card read recorded.
        lectureOK = False
        annuleCPS = True
        authentifierProSanteConnectOuverture()
        If accesPSC.connectePSC Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
        Dim token As String = accesPSC._tokenPrincipalPSC?.AccessTokenPSCBase64

    End Sub
End Class
