Option Compare Text
Imports System.IO
Imports System.Security.Permissions
Imports Microsoft.Win32


Module Fisisv32


    ''' <summary>
    ''' Returns a full path when the file exists or was copied from the Windows folder. If the copy
    ''' fails, the bare file name comes back. An existing file is never overwritten.
    ''' </summary>
    Public Function recupererCheminIni(ByVal nomIni As String) As String
        Dim fichini As String = Space(255)
        Dim monIni As String = nomIni
        Dim repertoireCourant As String = Application.StartupPath
        ' TALMERA uses this fixed folder instead of the startup folder.
        If nomApplication = "TALMERA" Then : repertoireCourant = "c:\teltarex" : End If
        If nomApplication = "TELTAREX" Or nomApplication = "TALMERA" Then
            If Not IO.File.Exists(repertoireCourant & "\" & monIni) Then
                Try
                    IO.File.Copy(Environment.GetFolderPath(Environment.SpecialFolder.Windows) & "\" & monIni, repertoireCourant & "\" & monIni)
                    monIni = repertoireCourant & "\" & monIni
                Catch ex As Exception
                End Try
            Else
                monIni = repertoireCourant & "\" & monIni
            End If
        ElseIf nomApplication = "FISIWEB" AndAlso IO.File.Exists(repertoireCourant & "\" & monIni) Then
                ' FISIWEB only uses the startup folder when the file is already there. Otherwise
                ' it falls through to c:\DALNERIA.
                monIni = repertoireCourant & "\" & monIni
                Return monIni

        ElseIf Not IO.File.Exists("c:\DALNERIA\" & monIni) Then
            Try
                IO.File.Copy(Environment.GetFolderPath(Environment.SpecialFolder.Windows) & "\" & monIni, "c:\DALNERIA\" & monIni)
                monIni = "c:\DALNERIA\" & monIni
            Catch ex As Exception

            End Try
        Else
            monIni = "c:\DALNERIA\" & monIni
        End If
        Return monIni
    End Function
    Public Sub recupererCheminFisisv32Ini()
        fisisv32ini = recupererCheminIni("fisisv32.ini")
    End Sub

    Public Sub recupererCheminTcSoinIni()

        Dim fichini As String = Space(255)
        ' A non-empty command line, except under FISIWEB, is taken as the tcsoin.ini path
        ' unchanged.
        If Command() = "" Or nomApplication = "FISIWEB" Then
            'Recherche du chemin du soft de gestion teleservice de ce medecin
            ' et du fichier tcsoin.ini associe

            tcecini = "tcsoin.ini"



            ' TELTAREX looks in the startup folder and everyone else in c:\DALNERIA. A failed copy
            ' leaves tcecini as the bare name.
            If nomApplication = "TELTAREX" Then
                'c'est un medecin d'TELTAREX
                If Not IO.File.Exists(Application.StartupPath & "\" & tcecini) Then

                    Try
                        IO.File.Copy(Environment.GetFolderPath(Environment.SpecialFolder.Windows) & "\" & tcecini, Application.StartupPath & "\" & tcecini)
                        tcecini = Application.StartupPath & "\" & tcecini
                    Catch ex As Exception
                    End Try
                Else
                    tcecini = Application.StartupPath & "\" & tcecini
                    Exit Sub
                End If
            Else
                'c 'est un utilisateur de DALNERIA
                If Not IO.File.Exists("c:\DALNERIA\" & tcecini) Then
                    Try
                        IO.File.Copy(Environment.GetFolderPath(Environment.SpecialFolder.Windows) & "\" & tcecini, "c:\DALNERIA\" & tcecini)
                        tcecini = "c:\DALNERIA\" & tcecini
                    Catch ex As Exception

                    End Try
                Else
                    tcecini = "c:\DALNERIA\" & tcecini
                    Exit Sub
                End If

            End If


        Else
            tcecini = Command() 'Fisibase ou DalneriaBox
        End If


    End Sub

End Module
