Option Compare Text
Imports System.IO
Imports System.Security.Permissions
Imports Microsoft.Win32


Partial Public Module Fisisv32


    ' nombre de périodes de droits AMO d'un bénéficiaire
    Public Const NB_MAX_PERIODES_DROITS_AMO As Short = 12

    ' le lecteur n'a pas rendu de ressource pour la carte (GetDefaultCards)
    Public cpsNonTrouvee As Boolean = False
    Public vitaleNonTrouvee As Boolean = False

    Public Sub TrapError(ByRef l As Integer)
        If l < 0 And l <> -4 Then
            MsgBox("La fonction a renvoyé la valeur " & l)
        End If
    End Sub

    ''' <summary>
    ''' Ressources par défaut des deux fentes du lecteur ("CPS" et "Log_SV") quand sa configuration se
    ''' lit et que son numéro de série (bloc 61, champ 2) est celui demandé, ou qu'aucun n'est
    ''' demandé. Sinon la ressource reste vide et la carte est marquée non trouvée.
    ''' </summary>
    Public Sub GetDefaultCards(ByRef resCPS As String, ByRef resVitale As String, ByVal serialCPS As String, ByVal serialVitale As String)
        Dim serieLecteur As String = Nothing
        If FISISV_LireConfiguration() = 0 Then
            For index As Integer = 0 To 300
                Dim tampon As String = New String(Chr(0), SSVTAILLEBUFFER)
                Dim ret As Integer = FISISV_RecupStruct(index, tampon, SSVTAILLEBUFFER)
                If ret < 0 Then Exit For
                If ret = 61 Then serieLecteur = SSVBuffer2Bloc(tampon).Fields(2)
            Next
        End If
        cpsNonTrouvee = serieLecteur Is Nothing OrElse (serialCPS <> "" AndAlso serialCPS <> serieLecteur)
        vitaleNonTrouvee = serieLecteur Is Nothing OrElse (serialVitale <> "" AndAlso serialVitale <> serieLecteur)
        resCPS = If(cpsNonTrouvee, "", "CPS")
        resVitale = If(vitaleNonTrouvee, "", "Log_SV")
    End Sub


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
