' Builds a plain-text report on the acknowledgment (ARL) received for one invoice and opens it in
' a text viewer. ImprimerARL runs a single query that joins the invoice row with its sending
' batch, practitioner, ARL and reception record. It writes the first returned row, section by
' section, to Log\ARL_<number>.log under the application folder. It then appends the raw sent
' batch file and the received ARL file when they exist on disk, passing each 50-character chunk
' through ConvertirARLpourImpression to keep the log's layout. When the query returns nothing, an
' earlier report is reopened instead, or a message box explains why nothing can be shown.
Imports DAO
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Partial Public Class SignFSE
    Inherits System.Windows.Forms.Form
#Region "Déclarations"


    ''' <summary>
    ''' nofse is the SDES_CODE of the row to report on. It is used both in the query filter and in
    ''' the log name, padded to eight digits, so 42 gives ARL_00000042.log. With On Error Resume
    ''' Next, a failing statement is skipped and execution continues, so an unreadable field or file
    ''' only leaves its line blank or missing.
    ''' </summary>
    Public Sub ImprimerARL(nofse As Integer)
        ' cette procédure doit afficher un rapport clair sur le traitement effectué sur l'ARL
        On Error Resume Next
        Dim rechercheFSE As DAO.Recordset
        Dim requeteEnvoi As String = "", typelotaffichage As String = "", NomRepLog As String = ""
        Dim EtatARL As String = "", TypeARLModifier As String = "", DescARL As String = "", SQLARL As String = ""
        ' The backslash is added only when the path lacks one, so both "C:\App" and "C:\App\" give
        ' "C:\App\Log".
        NomRepLog = My.Application.Info.DirectoryPath
        If VB.Right(NomRepLog, 1) <> "\" Then
            NomRepLog = NomRepLog & "\"
        End If
        NomRepLog = NomRepLog & "Log"
        ' Dir with the Directory attribute returns an empty string when the folder is absent. The
        ' folder is created then so that the FileOpen below can write into it.
        If Dir(NomRepLog, VB.FileAttribute.Directory) = "" Then
            MkDir(NomRepLog)
        End If

        ' The LEFT JOINs keep the invoice row even when it has no batch, practitioner, ARL or
        ' reception record yet. The columns from those tables then come back as Null, and the code
        ' below tests them with IsDBNull or reads them through NullDonneVide and NullDonneZero.
        requeteEnvoi = "SELECT DISTINCTROW stockage_DES.*, ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_RSS_DEST, ENVOI_LOT.ENV_RSS_SUJET, " & _
            "ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ARL_NO_LOT_DRE, praticien.nomps, praticien.prenomps, praticien.noidentnat, " & _
            "praticien.noidentfac, praticien.cleidentfac, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_DATE_ENVOI, ENVOI_LOT.ENV_DATE_ARL, " & _
            "ENVOI_LOT.ENV_DATE_RECEPT_ARL, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER, ARL.ARL_TYPE_CODE_TRAIT, ARL.ARL_CODE_TRAIT, " & _
            "ARL.ARL_LIBELLE_TRAIT, RECEPTION_ARL.REC_CHEMIN_FICHIER " & _
            "FROM (((stockage_DES LEFT JOIN ENVOI_LOT ON stockage_DES.SDES_NO_LOT = ENVOI_LOT.ENV_CODE) LEFT JOIN praticien ON stockage_DES.SDES_CODE_PRATICIEN = praticien.idps) LEFT JOIN ARL ON ENVOI_LOT.ENV_CODE_ARL = ARL.ARL_CODE) LEFT JOIN RECEPTION_ARL ON ARL.ARL_CODE_RECEPTION = "
        ' nofse is concatenated as a number into the WHERE clause. Only the first row of the
        ' snapshot is read.
        requeteEnvoi = requeteEnvoi & "RECEPTION_ARL.REC_CODE Where (((stockage_DES.SDES_CODE) = " & nofse & "))"
        rechercheFSE = bdd.OpenRecordset(requeteEnvoi, RecordsetTypeEnum.dbOpenSnapshot)
        If Not rechercheFSE.EOF Then

            ' File number 1 holds the report for the rest of the method. Output mode replaces any
            ' earlier report for the same invoice number.
            FileOpen(1, NomRepLog & "\ARL_" & VB6.Format(nofse, "00000000") & ".log", OpenMode.Output)
            PrintLine(1, "TransCAM " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision & " : Compte-rendu de réception d'un ARL")
            PrintLine(1, "Compte-rendu généré le : " & Now)

            ' A non-empty SDES_TYPE_FLUX is used as the suffix. Otherwise character 21 of
            ' SDES_REGROUP_LOT decides: a 21st character of "d" or "D" gives "D", "t" or "T" gives
            ' "T", and anything else, including a shorter value, gives no suffix.
            If Len(rechercheFSE.Fields("SDES_TYPE_FLUX").Value) > 0 Then
                typelotaffichage = rechercheFSE.Fields("SDES_TYPE_FLUX").Value
            Else
                Select Case UCase(Mid(NullDonneVide(rechercheFSE.Fields("SDES_REGROUP_LOT")), 21, 1))
                    Case "D"
                        typelotaffichage = "D"
                    Case "T"
                        typelotaffichage = "T"
                    Case Else
                        typelotaffichage = ""
                End Select
            End If

            PrintLine(1, vbCrLf & "Praticien")
            PrintLine(1, "     Praticien : " & Trim(NullDonneVide(rechercheFSE.Fields("nomps"))) & " " & Trim(NullDonneVide(rechercheFSE.Fields("prenomps"))))
            PrintLine(1, "     No praticien : " & Trim(NullDonneVide(rechercheFSE.Fields("noidentnat"))))
            PrintLine(1, "     No de facturation praticien : " & Trim(NullDonneVide(rechercheFSE.Fields("noidentfac"))) & Trim(NullDonneVide(rechercheFSE.Fields("cleidentfac"))))

            PrintLine(1, vbCrLf & "Facture  ")
            ' A nonzero ENV_ARL_NO_LOT marks an FSE batch. Failing that, a non-empty
            ' ENV_ARL_NO_LOT_DRE marks a DRE. When neither holds, no Type line is written.
            If NullDonneZero(rechercheFSE.Fields("ENV_ARL_NO_LOT")) <> 0 Then
                PrintLine(1, "     Type : Feuille de Soins Electronique (FSE)")
            ElseIf NullDonneVide(rechercheFSE.Fields("ENV_ARL_NO_LOT_DRE")) <> "" Then
                PrintLine(1, "     Type : Demande de Remboursement Electronique (DRE)")
            End If
            ' A nonzero SDES_NO_FACT_TLA replaces SDES_CODE as the displayed number, and the
            ' suffix is appended either way, so 1234 with "T" prints as 1234T.
            If NullDonneZero(rechercheFSE.Fields("SDES_NO_FACT_TLA")) = 0 Then
                PrintLine(1, "     Numéro de facture : " & rechercheFSE.Fields("SDES_CODE").Value & typelotaffichage)
            Else
                PrintLine(1, "     Numéro de facture : " & rechercheFSE.Fields("SDES_NO_FACT_TLA").Value & typelotaffichage)
            End If
            PrintLine(1, "     Date de la facture : " & VB6.Format(NullDonneVide(rechercheFSE.Fields("SDES_DATFSE")), "dd/mm/yyyy"))

            ' A mode code outside the listed letters is printed as is, trimmed and upper-cased.
            Select Case Trim(UCase(NullDonneVide(rechercheFSE.Fields("SDES_TYPE_FSE"))))
                Case "E"
                    PrintLine(1, "     Mode : Electronique")
                Case "S"
                    PrintLine(1, "     Mode : SESAM sans Vitale")
                Case "I"
                    PrintLine(1, "     Mode : Non Sécurisé")
                Case "G"
                    PrintLine(1, "     Mode : Dégradé")
                Case "D"
                    PrintLine(1, "     Mode : Désynchronisé")
                Case "T"
                    PrintLine(1, "     Mode : A sécuriser TLA")
                Case Else
                    PrintLine(1, "     Mode : " & Trim(UCase(NullDonneVide(rechercheFSE.Fields("SDES_TYPE_FSE")))))
            End Select


            PrintLine(1, "     Patient : " & Trim(rechercheFSE.Fields("SDES_NOMPATIENT").Value) & " " & Trim(rechercheFSE.Fields("SDES_PRENOMPATIENT").Value))
            PrintLine(1, "     Numéro de sécurité sociale : " & Trim(rechercheFSE.Fields("SDES_NOSECU").Value))

            PrintLine(1, vbCrLf & "Lot")
            ' This uses the same FSE/DRE test as the Type line above. The TransCAM batch number is
            ' printed in all three branches.
            If NullDonneZero(rechercheFSE.Fields("ENV_ARL_NO_LOT")) <> 0 Then
                PrintLine(1, "     Numéro de lot de FSE : " & NullDonneVide(rechercheFSE.Fields("ENV_ARL_NO_LOT")))
                PrintLine(1, "     Numéro de lot TransCAM : " & NullDonneZero(rechercheFSE.Fields("ENV_CODE")) & typelotaffichage)
            ElseIf NullDonneVide(rechercheFSE.Fields("ENV_ARL_NO_LOT_DRE")) <> "" Then
                PrintLine(1, "     Numéro de lot de DRE : " & NullDonneVide(rechercheFSE.Fields("ENV_ARL_NO_LOT_DRE")))
                PrintLine(1, "     Numéro de lot TransCAM : " & NullDonneZero(rechercheFSE.Fields("ENV_CODE")) & typelotaffichage)
            Else
                PrintLine(1, "     Numéro de lot TransCAM : " & NullDonneZero(rechercheFSE.Fields("ENV_CODE")) & typelotaffichage)
            End If
            PrintLine(1, vbCrLf & "Envoi du lot")

            PrintLine(1, "     Date envoi du lot : " & NullDonneVide(rechercheFSE.Fields("ENV_DATE_ENVOI")))
            PrintLine(1, "     Fichier contenant le lot : " & NullDonneVide(rechercheFSE.Fields("ENV_BAL")) & NullDonneVide(rechercheFSE.Fields("ENV_FICHIER")))
            PrintLine(1, "     Sujet du message envoyé : ")
            PrintLine(1, "          " & NullDonneVide(rechercheFSE.Fields("ENV_RSS_SUJET")))
            PrintLine(1, "     Destinataire du message envoyé : " & NullDonneVide(rechercheFSE.Fields("ENV_RSS_DEST")))

            PrintLine(1, vbCrLf & "ARL")
            PrintLine(1, "     Date de constitution de l'ARL : " & NullDonneVide(rechercheFSE.Fields("ENV_DATE_ARL")))
            PrintLine(1, "     Date de réception de l'ARL : " & NullDonneVide(rechercheFSE.Fields("ENV_DATE_RECEPT_ARL")))
            PrintLine(1, "     Fichier contenant l'ARL : " & NullDonneVide(rechercheFSE.Fields("REC_CHEMIN_FICHIER")))

            ' traduction des états (accepté, rejeté), puis des types, codes et libelles de traitement
            If IsDBNull(rechercheFSE.Fields("ARL_TYPE_CODE_TRAIT").Value) Then
                EtatARL = "Accepté"
            Else
                ' A Null type counts as accepted, "999" is also shown as accepted, and "9" is
                ' printed as is. Any other code leaves EtatARL empty, so "Etat :" is printed with
                ' nothing after it.
                Select Case rechercheFSE.Fields("ARL_TYPE_CODE_TRAIT").Value
                    Case "1"
                        EtatARL = "Structure lot incorrecte"
                    Case "2"
                        EtatARL = "Problème d'intégrité"
                    Case "3"
                        EtatARL = "Carte PS en opposition"
                    Case "4"
                        EtatARL = "Agrément ou homologation TLA incorrect"
                    Case "9"
                        EtatARL = "9"
                    Case "999"
                        EtatARL = "Accepté"
                End Select
            End If
            If IsDBNull(rechercheFSE.Fields("ARL_CODE_TRAIT").Value) Then
                TypeARLModifier = "Accepté"
            Else
                ' The detailed code follows the same pattern. Null means accepted, and a listed
                ' code gets its label appended. An unlisted code leaves the type line empty.
                Select Case rechercheFSE.Fields("ARL_CODE_TRAIT").Value
                    Case "1001"
                        TypeARLModifier = "1001 (Structure lot incorrecte)"
                    Case "1002"
                        TypeARLModifier = "1002 (Structure FSE incorrecte)"
                    Case "2001"
                        TypeARLModifier = "2001 (Certificat lot incorrect)"
                    Case "2002"
                        TypeARLModifier = "2002 (Contenu lot incorrect)"
                    Case "2003"
                        TypeARLModifier = "2003 (Enregistrement fin de lot non intègre)"
                    Case "2004"
                        TypeARLModifier = "2004 (Fin de lot incorrecte)"
                    Case "2501"
                        TypeARLModifier = "2501 (FSE ou DRE avec chiffrement erroné)"
                    Case "3001"
                        TypeARLModifier = "3001 (Contenu de FSE incorrect)"
                    Case "3002"
                        TypeARLModifier = "3002 (CPS en opposition)"
                    Case "4001"
                        TypeARLModifier = "4001 (Agrément logiciel non précisé)"
                    Case "4002"
                        TypeARLModifier = "4002 (Progiciel de santé non agréé)"
                    Case "4003"
                        TypeARLModifier = "4003 (Agrément logiciel périmé)"
                    Case "4004"
                        TypeARLModifier = "4004 (Date de validité du logiciel non atteinte)"
                    Case "4005"
                        TypeARLModifier = "4005 (TLA non homologué)"
                    Case "4006"
                        TypeARLModifier = "4006 (Date de validité du TLA dépassée)"
                    Case "4007"
                        TypeARLModifier = "4007 (Date de validité du TLA non atteinte)"
                    Case "5001"
                        TypeARLModifier = "5001 (Lot créé depuis plus de 90 jours)"
                    Case "5002"
                        TypeARLModifier = "5002 (Lot postdaté de plus de 2 jours)"
                End Select
            End If
            ' The free-text description from the ARL is printed untranslated, on its own indented
            ' line.
            DescARL = NullDonneVide(rechercheFSE.Fields("ARL_LIBELLE_TRAIT"))

            PrintLine(1, "     Etat : " & EtatARL)
            PrintLine(1, "     Type de traitement : " & TypeARLModifier)
            PrintLine(1, "     Description du traitement : ")
            PrintLine(1, "          " & DescARL)

            ' The sent file's path is ENV_BAL and ENV_FICHIER joined with no separator between
            ' them. The section is written only when that path is non-empty and Dir finds the
            ' file.
            If Len(NullDonneVide(rechercheFSE.Fields("ENV_BAL")) & NullDonneVide(rechercheFSE.Fields("ENV_FICHIER"))) > 0 And Dir(NullDonneVide(rechercheFSE.Fields("ENV_BAL")) & NullDonneVide(rechercheFSE.Fields("ENV_FICHIER")), FileAttribute.Normal) <> "" Then
                PrintLine(1, vbCrLf & "Détail du fichier envoyé")
                ' File number 2 is used for both raw files and closed after each one, so the
                ' second FileOpen(2) does not collide with the first.
                FileOpen(2, NullDonneVide(rechercheFSE.Fields("ENV_BAL")) & NullDonneVide(rechercheFSE.Fields("ENV_FICHIER")), OpenMode.Input)
                Do
                    SQLARL = ""
                    ' Each pass reads at most 50 characters, capped by what remains: the file
                    ' length minus the current position plus one. For a 120-byte file, the reads
                    ' are 50, 50 and 20 characters, giving three indented log lines.
                    SQLARL = InputString(2, CInt(Math.Min(50, LOF(2) - Seek(2) + 1)))
                    If Len(SQLARL) > 0 Then
                        PrintLine(1, "     " & ConvertirARLpourImpression(SQLARL))
                    End If
                Loop Until EOF(2)
                FileClose(2)
            End If
            ' The received ARL section follows the same rule, using the path stored in the
            ' reception record.
            If Len(NullDonneVide(rechercheFSE.Fields("REC_CHEMIN_FICHIER"))) > 0 And Dir(NullDonneVide(rechercheFSE.Fields("REC_CHEMIN_FICHIER")), FileAttribute.Normal) <> "" Then
                PrintLine(1, vbCrLf & "Détail de l'ARL reçu")
                FileOpen(2, NullDonneVide(rechercheFSE.Fields("REC_CHEMIN_FICHIER")), OpenMode.Input)
                Do
                    SQLARL = ""
                    SQLARL = InputString(2, CInt(Math.Min(50, LOF(2) - Seek(2) + 1)))
                    If Len(SQLARL) > 0 Then
                        PrintLine(1, "     " & ConvertirARLpourImpression(SQLARL))
                    End If
                Loop Until EOF(2)
                FileClose(2)
            End If
            ' The report is closed before the viewer starts, so its contents are written to disk
            ' by the time the viewer opens it.
            FileClose(1)
            ' FISIpad.exe in the application folder is preferred when present, with notepad.exe as
            ' the fallback. Both paths are wrapped in double quotes so that folders with spaces
            ' pass as a single argument. Shell starts the viewer without waiting for it to close.
            If Dir(My.Application.Info.DirectoryPath & "\FISIpad.exe", FileAttribute.Normal) <> "" Then
                Shell("""" & My.Application.Info.DirectoryPath & "\FISIpad.exe"" """ & NomRepLog & "\ARL_" & VB6.Format(nofse, "00000000") & ".log""", AppWinStyle.MaximizedFocus)
            Else
                Shell("notepad.exe """ & NomRepLog & "\ARL_" & VB6.Format(nofse, "00000000") & ".log""", AppWinStyle.MaximizedFocus)
            End If
        Else
            ' When no row matches, an earlier report for the same number is shown if it still
            ' exists on disk.
            If Dir(NomRepLog & "\ARL_" & VB6.Format(nofse, "00000000") & ".log", FileAttribute.Normal) <> "" Then
                If Dir(My.Application.Info.DirectoryPath & "\FISIpad.exe", FileAttribute.Normal) <> "" Then
                    Shell("""" & My.Application.Info.DirectoryPath & "\FISIpad.exe"" """ & NomRepLog & "\ARL_" & VB6.Format(nofse, "00000000") & ".log""", AppWinStyle.MaximizedFocus)
                Else
                    Shell("notepad.exe """ & NomRepLog & "\ARL_" & VB6.Format(nofse, "00000000") & ".log""", AppWinStyle.MaximizedFocus)
                End If
            Else
                ' A zero number gets its own message, separate from the one for an invoice that no
                ' longer exists.
                If nofse <> 0 Then
                    MsgBox("Impossible d'imprimer le détail de l'accusé de réception :" & vbCr & "La facture numéro " & lFSEvisuARL & " n'existe plus dans votre base TransCAM.", vbExclamation, "TransCAM")
                Else
                    MsgBox("Informations de la base de données insuffisantes pour imprimer le détail de l'accusé de réception.", vbExclamation, "TransCAM")
                End If
            End If
        End If
        ' This runs after either branch, releasing the snapshot whether or not a row was found.
        rechercheFSE.Close()
        rechercheFSE = Nothing
    End Sub


    ''' <summary>
    ''' Every character with a code below 32, such as tab, CR or LF, is replaced by a space and all
    ''' other characters are kept, so the output is as long as the input. For example, "AB" &amp;
    ''' vbCrLf &amp; "C" becomes "AB  C". The chunks read above can then never break the report's
    ''' line layout.
    ''' </summary>
    Public Shared Function ConvertirARLpourImpression(ByRef p As String) As String
        Dim i As Short
        ConvertirARLpourImpression = ""
        For i = 1 To Len(p)
            If Asc(Mid(p, i, 1)) < 32 Then
                ConvertirARLpourImpression = ConvertirARLpourImpression & " "
            Else
                ConvertirARLpourImpression = ConvertirARLpourImpression & Mid(p, i, 1)
            End If
        Next
    End Function
#End Region
End Class
