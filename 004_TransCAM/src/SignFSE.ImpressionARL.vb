' Builds a plain-text report of one invoice's acknowledgement of receipt from the database and
' opens it in a text viewer. ImprimerARL reads a single joined row keyed by the invoice code and
' writes it to a log file under the application's Log folder. It covers the practitioner, invoice,
' lot, sending and acknowledgement sections, then appends the raw sent file and received
' acknowledgement when they exist on disk. If the row is missing, an earlier report for the same
' invoice is reopened instead. Option Compare Text makes every string comparison in the file
' case-insensitive, including the Select Case letter and code tests.
Option Compare Text

#Region "Imports"

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.PowerPacks

#End Region

Partial Friend Class SignFSE
    Inherits System.Windows.Forms.Form

#Region "Méthodes"

    ''' <summary>
    ''' nofse is matched against stockage_DES.SDES_CODE and also names the report file, so a given
    ''' invoice always maps to the same log path.
    ''' </summary>
    Public Sub ImprimerARL(ByVal nofse As Integer)
        ' Errors never abort the report: a failing read, write or file operation is skipped and
        ' the method continues with the next statement.
        On Error Resume Next
        Dim strsql As String
        Dim strtype_lot As String
        Dim strcode_traitement As String
        Dim strlibelle_traitement As String
        Dim strrep As String
        Dim strcorps As String
        Dim strEtat As String
        strsql = "" : strtype_lot = "" : strrep = "" : strEtat = "" : strcode_traitement = "" : strlibelle_traitement = "" : strcorps = ""
        strrep = My.Application.Info.DirectoryPath
        ' Adds a trailing backslash only when missing, so "C:\App" and "C:\App\" both become
        ' "C:\App\Log".
        If VB.Right(strrep, 1) <> "\" Then strrep = strrep & "\"
        strrep = strrep & "Log"
        ' Dir returns an empty string when the folder is absent, so the Log folder is created on
        ' first use.
        If Dir(strrep, vbDirectory) = "" Then
            MkDir(strrep)
        End If
        ' LEFT JOINs keep the invoice row even when it has no lot, practitioner, acknowledgement
        ' or reception record yet; those columns then come back null. nofse is an Integer, so it
        ' is concatenated unquoted.
        strsql = _
        "SELECT DISTINCTROW stockage_DES.*, ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_RSS_DEST, ENVOI_LOT.ENV_RSS_SUJET, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ARL_NO_LOT_DRE, praticien.nomps, praticien.prenomps, praticien.noidentnat, praticien.noidentfac, praticien.cleidentfac, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_DATE_ENVOI, ENVOI_LOT.ENV_DATE_ARL, ENVOI_LOT.ENV_DATE_RECEPT_ARL, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER, ARL.ARL_TYPE_CODE_TRAIT, ARL.ARL_CODE_TRAIT, ARL.ARL_LIBELLE_TRAIT, RECEPTION_ARL.REC_CHEMIN_FICHIER FROM (((stockage_DES LEFT JOIN ENVOI_LOT ON stockage_DES.SDES_NO_LOT = ENVOI_LOT.ENV_CODE) LEFT JOIN praticien ON stockage_DES.SDES_CODE_PRATICIEN = praticien.idps) LEFT JOIN ARL ON ENVOI_LOT.ENV_CODE_ARL = ARL.ARL_CODE) LEFT JOIN RECEPTION_ARL ON ARL.ARL_CODE_RECEPTION = " & _
        "RECEPTION_ARL.REC_CODE" & _
        " Where (((stockage_DES.SDES_CODE) = " & nofse & "))"
        ' A snapshot recordset is a read-only static copy; only the first row is read.
        Dim rs2 As DAO.Recordset = bdd.OpenRecordset(strsql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs2.EOF = False Then
            ' File number 1 is the report, opened in Output mode so any earlier report for the
            ' same invoice is overwritten. The number is zero-padded to eight digits, e.g. 1234
            ' gives ARL_00001234.log.
            FileOpen(1, strrep & "\ARL_" & VB6.Format(nofse, "00000000") & ".log", OpenMode.Output)
            PrintLine(1, "TransCAM " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision & " : Compte-rendu de réception d'un ARL")
            PrintLine(1, "Compte-rendu généré le : " & Now)
            ' The lot type suffix comes from SDES_TYPE_FLUX when it is filled. Otherwise it is the
            ' 21st character of SDES_REGROUP_LOT, kept only if it is D or T and left empty for any
            ' other value.
            If Len(rs2.Fields("SDES_TYPE_FLUX").Value) > 0 Then
                strtype_lot = rs2.Fields("SDES_TYPE_FLUX").Value
            Else
                Select Case UCase(Mid(NullDonneVide(rs2.Fields("SDES_REGROUP_LOT")), 21, 1))
                    Case "D"
                        strtype_lot = "D"
                    Case "T"
                        strtype_lot = "T"
                    Case Else
                        strtype_lot = ""
                End Select
            End If
            PrintLine(1, vbNewLine & "Praticien")
            PrintLine(1, "     " & "Praticien : " & Trim(NullDonneVide(rs2.Fields("nomps"))) & " " & Trim(NullDonneVide(rs2.Fields("prenomps"))))
            PrintLine(1, "     " & "No praticien : " & Trim(NullDonneVide(rs2.Fields("noidentnat"))))
            PrintLine(1, "     " & "No de facturation praticien : " & Trim(NullDonneVide(rs2.Fields("noidentfac"))) & Trim(NullDonneVide(rs2.Fields("cleidentfac"))))
            PrintLine(1, vbNewLine & "Facture  ")
            ' The invoice counts as FSE when ENV_ARL_NO_LOT is non-zero, and as DRE only otherwise
            ' when the DRE lot number is filled; with neither, no Type line is written.
            If NullDonneZero(rs2.Fields("ENV_ARL_NO_LOT")) <> 0 Then
                PrintLine(1, "     " & "Type : Feuille de Soins Electronique (FSE)")
            Else
                If NullDonneVide(rs2.Fields("ENV_ARL_NO_LOT_DRE")) <> "" Then
                    PrintLine(1, "     " & "Type : Demande de Remboursement Electronique (DRE)")
                End If
            End If
            ' SDES_NO_FACT_TLA takes precedence when non-zero, else SDES_CODE is used; the lot
            ' type is appended, so code 152 with type D prints 152D.
            If NullDonneZero(rs2.Fields("SDES_NO_FACT_TLA")) = 0 Then
                PrintLine(1, "     " & "Numéro de facture : " & rs2.Fields("SDES_CODE").Value & strtype_lot)
            Else
                PrintLine(1, "     " & "Numéro de facture : " & rs2.Fields("SDES_NO_FACT_TLA").Value & strtype_lot)
            End If
            PrintLine(1, "     " & "Date de la facture : " & VB6.Format(NullDonneVide(rs2.Fields("SDES_DATFSE")), "dd/mm/yyyy"))
            ' Known mode letters get a label; any other value is printed as stored, trimmed and
            ' upper-cased.
            Select Case Trim(UCase(NullDonneVide(rs2.Fields("SDES_TYPE_FSE"))))
                Case "E"
                    PrintLine(1, "     " & "Mode : Electronique")
                Case "S"
                    PrintLine(1, "     " & "Mode : SESAM sans Vitale")
                Case "I"
                    PrintLine(1, "     " & "Mode : Non Sécurisé")
                Case "G"
                    PrintLine(1, "     " & "Mode : Dégradé")
                Case "D"
                    PrintLine(1, "     " & "Mode : Désynchronisé")
                Case "T"
                    PrintLine(1, "     " & "Mode : A sécuriser TLA")
                Case Else
                    PrintLine(1, "     " & "Mode : " & Trim(UCase(NullDonneVide(rs2.Fields("SDES_TYPE_FSE")))))
            End Select
            PrintLine(1, "     " & "Patient : " & Trim(rs2.Fields("SDES_NOMPATIENT").Value) & " " & Trim(rs2.Fields("SDES_PRENOMPATIENT").Value))
            PrintLine(1, "     " & "Numéro de sécurité sociale : " & Trim(rs2.Fields("SDES_NOSECU").Value))
            PrintLine(1, vbNewLine & "Lot")
            ' Same FSE/DRE precedence as the Facture section; the TransCAM lot number is printed
            ' in all three branches, with the lot type suffix.
            If NullDonneZero(rs2.Fields("ENV_ARL_NO_LOT")) <> 0 Then
                PrintLine(1, "     " & "Numéro de lot de FSE : " & NullDonneVide(rs2.Fields("ENV_ARL_NO_LOT")))
                PrintLine(1, "     " & "Numéro de lot TransCAM : " & NullDonneZero(rs2.Fields("ENV_CODE")) & strtype_lot)
            Else
                If NullDonneVide(rs2.Fields("ENV_ARL_NO_LOT_DRE")) <> "" Then
                    PrintLine(1, "     " & "Numéro de lot de DRE : " & NullDonneVide(rs2.Fields("ENV_ARL_NO_LOT_DRE")))
                    PrintLine(1, "     " & "Numéro de lot TransCAM : " & NullDonneZero(rs2.Fields("ENV_CODE")) & strtype_lot)
                Else
                    PrintLine(1, "     " & "Numéro de lot TransCAM : " & NullDonneZero(rs2.Fields("ENV_CODE")) & strtype_lot)
                End If
            End If
            PrintLine(1, vbNewLine & "Envoi du lot")
            PrintLine(1, "     " & "Date envoi du lot : " & NullDonneVide(rs2.Fields("ENV_DATE_ENVOI")))
            ' The sent file's full path is ENV_BAL and ENV_FICHIER concatenated with no separator;
            ' the same concatenation locates the file for the appendix below.
            PrintLine(1, "     " & "Fichier contenant le lot : " & NullDonneVide(rs2.Fields("ENV_BAL")) & NullDonneVide(rs2.Fields("ENV_FICHIER")))
            PrintLine(1, "     " & "Sujet du message envoyé : ")
            PrintLine(1, "          " & NullDonneVide(rs2.Fields("ENV_RSS_SUJET")))
            PrintLine(1, "     " & "Destinataire du message envoyé : " & NullDonneVide(rs2.Fields("ENV_RSS_DEST")))
            PrintLine(1, vbNewLine & "ARL")
            PrintLine(1, "     " & "Date de constitution de l'ARL : " & NullDonneVide(rs2.Fields("ENV_DATE_ARL")))
            PrintLine(1, "     " & "Date de réception de l'ARL : " & NullDonneVide(rs2.Fields("ENV_DATE_RECEPT_ARL")))
            PrintLine(1, "     " & "Fichier contenant l'ARL : " & NullDonneVide(rs2.Fields("REC_CHEMIN_FICHIER")))
            ' A null processing type means the lot was accepted, as does "999"; "9" is printed as
            ' is. Any other unmatched value leaves strEtat at its initial empty string, so the
            ' Etat line ends blank.
            If IsDBNull(rs2.Fields("ARL_TYPE_CODE_TRAIT").Value) = True Then
                strEtat = "Accepté"
            Else
                Select Case rs2.Fields("ARL_TYPE_CODE_TRAIT").Value
                    Case "1"
                        strEtat = "Structure lot incorrecte"
                    Case "2"
                        strEtat = "Problème d'intégrité"
                    Case "3"
                        strEtat = "Carte PS en opposition"
                    Case "4"
                        strEtat = "Agrément ou homologation TLA incorrect"
                    Case "9"
                        strEtat = "9"
                    Case "999"
                        strEtat = "Accepté"
                End Select
            End If
            ' Null also means accepted here; a code not in this table leaves strcode_traitement
            ' empty rather than printing the raw code.
            If IsDBNull(rs2.Fields("ARL_CODE_TRAIT").Value) = True Then
                strcode_traitement = "Accepté"
            Else
                Select Case rs2.Fields("ARL_CODE_TRAIT").Value
                    Case "1001"
                        strcode_traitement = "1001 (Structure lot incorrecte)"
                    Case "1002"
                        strcode_traitement = "1002 (Structure FSE incorrecte)"
                    Case "2001"
                        strcode_traitement = "2001 (Certificat lot incorrect)"
                    Case "2002"
                        strcode_traitement = "2002 (Contenu lot incorrect)"
                    Case "2003"
                        strcode_traitement = "2003 (Enregistrement fin de lot non intègre)"
                    Case "2004"
                        strcode_traitement = "2004 (Fin de lot incorrecte)"
                    Case "2501"
                        strcode_traitement = "2501 (FSE ou DRE avec chiffrement erroné)"
                    Case "3001"
                        strcode_traitement = "3001 (Contenu de FSE incorrect)"
                    Case "3002"
                        strcode_traitement = "3002 (CPS en opposition)"
                    Case "4001"
                        strcode_traitement = "4001 (Agrément logiciel non précisé)"
                    Case "4002"
                        strcode_traitement = "4002 (Progiciel de santé non agréé)"
                    Case "4003"
                        strcode_traitement = "4003 (Agrément logiciel périmé)"
                    Case "4004"
                        strcode_traitement = "4004 (Date de validité du logiciel non atteinte)"
                    Case "4005"
                        strcode_traitement = "4005 (TLA non homologué)"
                    Case "4006"
                        strcode_traitement = "4006 (Date de validité du TLA dépassée)"
                    Case "4007"
                        strcode_traitement = "4007 (Date de validité du TLA non atteinte)"
                    Case "5001"
                        strcode_traitement = "5001 (Lot créé depuis plus de 90 jours)"
                    Case "5002"
                        strcode_traitement = "5002 (Lot postdaté de plus de 2 jours)"
                End Select
            End If
            strlibelle_traitement = NullDonneVide(rs2.Fields("ARL_LIBELLE_TRAIT"))
            PrintLine(1, "     " & "Etat : " & strEtat)
            PrintLine(1, "     " & "Type de traitement : " & strcode_traitement)
            PrintLine(1, "     " & "Description du traitement : ")
            PrintLine(1, "          " & strlibelle_traitement)
            ' The raw sent file is appended only when its path is non-empty and Dir finds it; And
            ' does not short-circuit, so both tests are always evaluated.
            If Len(NullDonneVide(rs2.Fields("ENV_BAL")) & NullDonneVide(rs2.Fields("ENV_FICHIER"))) > 0 And Dir(NullDonneVide(rs2.Fields("ENV_BAL")) & NullDonneVide(rs2.Fields("ENV_FICHIER")), vbNormal) <> "" Then
                PrintLine(1, vbNewLine & "Détail du fichier envoyé")
                FileOpen(2, NullDonneVide(rs2.Fields("ENV_BAL")) & NullDonneVide(rs2.Fields("ENV_FICHIER")), OpenMode.Input)
                ' The file is copied in 50-character chunks, each on its own indented line after
                ' conversion, so 120 characters give lines of 50, 50 and 20 characters.
                Do
                    ' Clearing strcorps before each read means a read that errors leaves it empty,
                    ' so the length test stops the previous chunk from being printed twice.
                    strcorps = ""
                    strcorps = InputString(2, 50)
                    If Len(strcorps) > 0 Then
                        PrintLine(1, "     " & ConvertirARLpourImpression(strcorps))
                    End If
                Loop Until EOF(2)
                ' Releasing file number 2 lets the acknowledgement section below reuse it.
                FileClose(2)
            End If
            ' Same chunked copy as the sent file, applied to the received acknowledgement's stored
            ' path.
            If Len(NullDonneVide(rs2.Fields("REC_CHEMIN_FICHIER"))) > 0 And Dir(NullDonneVide(rs2.Fields("REC_CHEMIN_FICHIER")), vbNormal) <> "" Then
                PrintLine(1, vbNewLine & "Détail de l'ARL reçu")
                FileOpen(2, NullDonneVide(rs2.Fields("REC_CHEMIN_FICHIER")), OpenMode.Input)
                Do
                    strcorps = ""
                    strcorps = InputString(2, 50)
                    If Len(strcorps) > 0 Then
                        PrintLine(1, "     " & ConvertirARLpourImpression(strcorps))
                    End If
                Loop Until EOF(2)
                FileClose(2)
            End If
            ' The report is closed before the viewer starts, so its content is fully written when
            ' the viewer opens it.
            FileClose(1)
            ' An FISIpad.exe in the application folder is preferred, with Notepad as the fallback.
            ' Both paths are quoted so folders with spaces work, and window style 3 opens the
            ' viewer maximized with focus.
            If Dir(My.Application.Info.DirectoryPath & "\" & "FISIpad.exe", vbNormal) <> "" Then
                Call Shell("""" & My.Application.Info.DirectoryPath & "\" & "FISIpad.exe"" """ & strrep & "\ARL_" & VB6.Format(nofse, "00000000") & ".log""", 3)
            Else
                Call Shell("notepad.exe """ & strrep & "\ARL_" & VB6.Format(nofse, "00000000") & ".log""", 3)
            End If
        Else
            ' With no matching row, a report produced on an earlier run for the same invoice is
            ' shown again when it exists.
            If Dir(strrep & "\ARL_" & VB6.Format(nofse, "00000000") & ".log", vbNormal) <> "" Then
                If Dir(My.Application.Info.DirectoryPath & "\" & "FISIpad.exe", vbNormal) <> "" Then
                    Call Shell("""" & My.Application.Info.DirectoryPath & "\" & "FISIpad.exe"" """ & strrep & "\ARL_" & VB6.Format(nofse, "00000000") & ".log""", 3)
                Else
                    Call Shell("notepad.exe """ & strrep & "\ARL_" & VB6.Format(nofse, "00000000") & ".log""", 3)
                End If
            Else
                ' A non-zero nofse converts to True, so a real invoice number gets the
                ' no-longer-in-database message; zero gets the insufficient-data message.
                If nofse Then
                    MsgBox("Impossible d'imprimer le détail de l'accusé de réception :" & vbCr & "La facture numéro " & lFSEvisuARL & " n'existe plus dans votre base TransCAM.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "TransCAM")
                Else
                    MsgBox("Informations de la base de données insuffisantes pour imprimer le détail de l'accusé de réception.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "TransCAM")
                End If
            End If
        End If
        ' The recordset is closed on both the found and not-found paths.
        rs2.Close()
        rs2 = Nothing
    End Sub

#End Region

End Class
