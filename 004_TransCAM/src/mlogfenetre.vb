' Shows a log window that restores its position and size from an INI file, appends messages and
' can block until the user confirms. The Boolean fields share this state between calls and the
' window's own code. The first displaying call loads the window's geometry. A call with validation
' set saves the geometry, shows Command1 and waits. A call with affichage False closes the window.
Option Compare Text
Option Strict Off
Option Explicit On

Module mlogfenetre
    ''' <summary>
    ''' True while the log window is shown; it stops geometry from being reloaded on later calls and
    ''' ends the wait loop once it turns False.
    ''' </summary>
    Public logfenaffichee As Boolean
    ''' <summary>
    ''' Reset by every non-validation call, so each validation wait needs a new confirmation.
    ''' </summary>
    Public logfenvalide As Boolean
    Public logfenoption As Boolean

    Public Sub logfenetre(ByRef captionfenetre As String, ByRef message As String, ByRef appliappelante As String, ByRef affichage As Boolean, ByRef validation As Boolean, ByRef inifile As String)
        Dim Retour As Integer
        Dim positiontexte As String
        If affichage Then
            If logfenaffichee = False Then
                fenetrelog.Text = captionfenetre

                ' Values come from section appliappelante & "fenlog"; a missing key gives 0, 0,
                ' 280 and 533. A saved left of 2500 on a 1920-wide screen becomes 0.
                fenetrelog.Left = GetPrivateProfileint(appliappelante & "fenlog", "leftn", 0, inifile)
                'si la position sauvegardée dans le parametrage n'esr plus affichable, on place la fenetre en 0,0
                If fenetrelog.Left > Screen.PrimaryScreen.Bounds.Width Then fenetrelog.Left = 0
                fenetrelog.Top = GetPrivateProfileint(appliappelante & "fenlog", "topn", 0, inifile)
                'si la position sauvegardée dans le parametrage n'esr plus affichable, on place la fenetre en 0,0
                If fenetrelog.Top > Screen.PrimaryScreen.Bounds.Height Then fenetrelog.Top = 0
                fenetrelog.Height = GetPrivateProfileint(appliappelante & "fenlog", "heightn", 280, inifile)
                fenetrelog.Width = GetPrivateProfileint(appliappelante & "fenlog", "widthn", 533, inifile)
                fenetrelog.Show()
                logfenaffichee = True
            End If
            'affichage des messages
            fenetrelog.Text1.Text = fenetrelog.Text1.Text & message & Chr(13) & Chr(10)

            ' Moves the caret to the end so ScrollToCaret brings the newest line into view.
            fenetrelog.Text1.SelectionStart = Len(fenetrelog.Text1.Text)

            fenetrelog.Text1.ScrollToCaret()
            Application.DoEvents()
            Application.DoEvents()
            If validation Then
                Retour = WritePrivateProfileString(appliappelante & "fenlog", "leftn", Trim(Str(fenetrelog.Left)), inifile)
                Retour = WritePrivateProfileString(appliappelante & "fenlog", "Topn", Trim(Str(fenetrelog.Top)), inifile)
                Retour = WritePrivateProfileString(appliappelante & "fenlog", "Heightn", Trim(Str(fenetrelog.Height)), inifile)
                Retour = WritePrivateProfileString(appliappelante & "fenlog", "Widthn", Trim(Str(fenetrelog.Width)), inifile)
                fenetrelog.Command1.Visible = True
                ' Pumps messages so the window stays responsive, and returns only when
                ' logfenvalide turns True or logfenaffichee turns False.
                While ((logfenvalide = False) And logfenaffichee)
                    Application.DoEvents()
                End While
            Else
                logfenvalide = False
            End If
        Else
            ' Clearing the flag makes the next display reload the geometry from the INI file.
            If logfenaffichee = True Then
                fenetrelog.Close()
                logfenaffichee = False
            End If

        End If
        Application.DoEvents()
        Application.DoEvents()
    End Sub
End Module
