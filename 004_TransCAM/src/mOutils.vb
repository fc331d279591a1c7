' Helper routines that open web pages through the shell and start a remote-assistance executable
' shipped beside the application. Two subs pass a URL to ShellExecute with the "Open" verb, using
' a form's window handle as owner. The third looks for running processes with a given name and
' offers to kill them. It then launches the bundled executable and, if that fails or throws,
' offers to open the website instead.
Imports Teleservices.declare32

Module mOutils
    Public Sub SiteDALNERIA(ByRef frm As Form)
        Dim r As Integer = ShellExecute(CInt(frm.Handle.ToInt32()), "Open", siteinternet, vbNullString, vbNullString, 1)

    End Sub

    Public Sub Plangoogle(ByRef frm As Form, ByRef chaine As String)
        ' The search text is percent-escaped so that spaces and symbols survive in the query
        ' string; for example, "10 rue X" becomes "10%20rue%20X".
        Dim r As Integer = ShellExecute(CInt(frm.Handle.ToInt32()), "Open", "http://maps.google.fr/maps?f=q&hl=fr&geocode=&q=" & Uri.EscapeDataString(chaine), vbNullString, vbNullString, 1)

    End Sub


    Public Sub lancerTeleassistance()
        Try
            ' Each Process returned holds a handle, so each is disposed on both branches.
            Dim temp As Process() = Process.GetProcessesByName("Teamviewer")
            Dim i As Integer
            If temp.Count > 0 Then
                If DialogResult.OK = MessageBox.Show("D'autres instances de teamviewer sont en cours d'execution, celles -ci vont être fermées?", "", MessageBoxButtons.OKCancel) Then
                    For i = 0 To temp.Count - 1
                        temp(i).Kill()
                        temp(i).Dispose()
                    Next
                Else
                    For i = 0 To temp.Count - 1
                        temp(i).Dispose()
                    Next
                    ' Choosing Cancel leaves the running instances alone and launches nothing.
                    Exit Sub
                End If

            End If
            Using instance As New Process
            instance.StartInfo.FileName = Application.StartupPath & "/Tele_Assistance_Dalneria.exe"
            instance.StartInfo.Arguments = "" 'passer le nom si besoin

            instance.EnableRaisingEvents = False

            ' A missing executable normally raises an exception, which the Catch answers with the
            ' same prompt.
            If Not instance.Start Then
                If MessageBox.Show("Impossible de Lancer la Teleassistance, veuillez la télécharger sur le site Web de DALNERIA" & Chr(13) & Chr(10) &
                        "Voulez vous ouvrir le Site Web ?", "Lancement Impossible", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    SiteDALNERIA(frmMain)
                End If

            End If
            End Using

        Catch ex As Exception
            If MessageBox.Show("Impossible de Lancer la Teleassistance, veuillez la télécharger sur le site Web de DALNERIA" & Chr(13) & Chr(10) &
                    "Voulez vous ouvrir le Site Web ?", "Lancement Impossible", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                SiteDALNERIA(frmMain)
            End If

        End Try

    End Sub

End Module
