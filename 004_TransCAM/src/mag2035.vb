Option Compare Text
Option Explicit On
Option Strict Off

Imports DAO
Module mag2035
	Public reportmontant2035 As Boolean ' sert à savoir si le montant de la piese a ete modifie donc recalculer les analytiques
	Public varag2035b, varag2035c, varag2035n As String
	Public codbqe() As String
	Public tb2035 As DAO.Recordset
	Public qteact2035 As Short
	Public qtepai2035 As Short
	'20070730
	Public ag_comptee2035, ag_tiers2035, ag_mut2035, ag_prf2035 As String
	Public traiterretours As Boolean
    Public ag_optccam2035 As Short



	'**********************************************************************
	'si lien trouvé on le remet à jour
	'si pas de lien on l'ajoute dans l'agfpar

	'le msgbox sert à dire que l'on ajoute un lien.
	'le lien sert à choisir une banque déjà utilisée
	'Le 30 mai 2007
    'modif le 9 avril 2008
    'modif le 25 novembre 2013 pour qui le lien ne soit pas deja present mais en suplement
	Sub majlienag2035(ByRef lienbanque, ByRef nomimport, ByRef nomfichierlien)
		Dim bdd2035 As DAO.Database
		Dim result_msgbox As Integer

        ' An empty path does nothing.
        If (lienbanque) <> "" Then
            ' An MDB path is only checked for existence; agfpar is not updated for it.
            If Right(UCase(lienbanque), 3) = "MDB" Then
                If Dir(lienbanque) = "" Then
                    'si le fichier n'est pas aux bons endroits
                    MsgBox("Impossible de trouver le fichier  " & lienbanque & vbCrLf & "Vérifiez s'il n'a pas été supprimé ou déplacé." & vbCrLf & "Les banques émettrices ne correspondront pas à celles de votre comptabilité. ", MsgBoxStyle.Critical, "Attention")
                    Cursor.Current = Cursors.Default
                End If
            Else
                If Dir(lienbanque) = "" Then
                    'si le fichier n'est pas aux bons endroits
                    MsgBox("Impossible de trouver le fichier  " & lienbanque & "  vérifiez s'il n'a pas été supprimé ou déplacé." & Chr(10) & Chr(13) & "Les banques émettrices ne correspondront pas à celles de votre comptabilité. ", MsgBoxStyle.Critical, "Attention")
                    Cursor.Current = Cursors.Default
                Else
                    ' Errors before this line are not caught by rtn2035.
                    On Error GoTo rtn2035
                    ' Dropping the last 10 characters turns the file path into its folder, which
                    ' the FoxPro driver opens as the database; "C:\AG\agfpar.dbf" gives "C:\AG\".
                    ' A path under 10 characters raises an error that the handler below reports.
                    bdd2035 = DAODBEngine_definst.OpenDatabase(Left(lienbanque, Len(lienbanque) - 10), False, False, "FoxPro 2.0;")
                    tb2035 = bdd2035.OpenRecordset("agfpar", RecordsetTypeEnum.dbOpenTable)
                    If Not (tb2035.BOF And tb2035.EOF) Then
                        tb2035.MoveFirst()

                        While Not tb2035.EOF
                            ' The code match ignores case, and only the first matching row is
                            ' used; then the routine leaves without adding a row.
                            If UCase(videsinull(tb2035.Fields("code"))) = UCase(nomimport) Then
                                ' An identical entry is left as it is, without asking.
                                If videsinull(tb2035.Fields("libelle")) = Trim(nomfichierlien) Then
                                Else
                                    result_msgbox = MsgBox("Voulez-vous remplacer le lien " & videsinull(tb2035.Fields("libelle")) & " par " & Trim(nomfichierlien), MsgBoxStyle.YesNo)
                                    If result_msgbox = vbYes Then
                                        tb2035.Edit()
                                        tb2035.Fields("libelle").Value = Trim(nomfichierlien)
                                        tb2035.Update(UpdateCriteriaEnum.dbUpdateRegular)
                                    End If
                                End If
                                ' Closed here because Exit Sub skips the closing done after
                                ' AddNew.
                                tb2035.Close()
                                bdd2035.Close()

                                Exit Sub
                            End If
                            tb2035.MoveNext()
                        End While
                    End If
                    ' Reached only when no row has this code, including an empty table.
                    tb2035.AddNew()
                    tb2035.Fields("code").Value = nomimport
                    tb2035.Fields("libelle").Value = Trim(nomfichierlien)
                    tb2035.Fields("mswin").Value = 2
                    tb2035.Fields("delirien").Value = 1
                    tb2035.Update(UpdateCriteriaEnum.dbUpdateRegular)

                    tb2035.Close()
                    tb2035 = Nothing
                    bdd2035.Close()
                    bdd2035 = Nothing
                    MsgBox("Pour terminer le paramétrage du lien, lancer une réindexation des tables dans Ag2035")
                End If
            End If
        End If

        ' Keeps the normal path from falling into the error handler.
        Exit Sub
        'une session 2035 est ouverte donc on ne peut pas mettre a jour le fichier lié
rtn2035:
        Select Case Err.Number

            Case 3051
                MsgBox("Une session d'AG2035 est ouverte !" & vbCrLf & "Fermer cette session pour paramétrer le lien.", MsgBoxStyle.Critical, "Attention")
            Case 3027
                MsgBox("Le lien Ag2035 est en place dans TransCAM" & vbCrLf & "Vous devez paramétrer le lien dans Ag2035 en ajoutant le fichier de recettes que vous venez d'indiquer " & vbCrLf & "comme fichier dans le menu tables/fichiers d'import/export dans Ag2035", MsgBoxStyle.Critical, "Attention")
            Case Else
                MsgBox(" Erreur n° " & Err.Number & ". Impossible de paramétrer le lien avec Ag2035. Vérifiez votre configuration.", MsgBoxStyle.Critical, "Attention")
        End Select
        ' Either object may never have been opened, so close errors are ignored here; bdd2035 is
        ' Nothing if OpenDatabase failed.
        On Error Resume Next
        If Not tb2035 Is Nothing Then
            tb2035.Close()
        End If
        bdd2035.Close()

    End Sub


End Module
