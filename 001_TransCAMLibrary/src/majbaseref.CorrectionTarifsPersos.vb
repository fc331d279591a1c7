' Maintains reference data through DAO: mutual-insurance contract rows, dated price periods in
' prixprest, and a rewrite of personal act codes in saisie_actesE. The act-code correction fills
' the shared old-to-new table aCorrigerV2BIS and then makes two passes over saisie_actesE. Each
' pass calls VerifierActePersoV2BIS, which appends to the shared list CorrectionsV2BIS and its
' counter nbCorrectionsV2BIS, so the table must be filled before any check and the list is reset
' before each pass. Option Compare Text makes every string =, <>, Left and InStr comparison in
' this file case-insensitive, so a presta of "fd12" still counts as starting with "FD".
Option Compare Text

Partial Module majbaseref

    ''' <summary>
    ''' Ensures one row exists in table tb for a contract, prestation type and prestation. A missing
    ''' row is created with default rates. An existing row only has its typecontrat brought into
    ''' line with the argument.
    ''' </summary>
    Public Sub majmutuelle(ByRef db As DAO.Database, ByVal tb As String, ByVal contratmut As String, ByVal typepresta As String, ByVal presta As String, ByVal typecontrat As Integer, Optional ByVal aiguillage As String = "")
        Dim rs As DAO.Recordset
        Dim sqlstr As String

        ' A blank prestation, either empty or exactly four spaces, also matches rows whose presta
        ' is Null, so a row stored without a prestation is found again.
        If presta = "    " Or presta = "" Then
            sqlstr = "select * from " & tb & " where numcontrat = '" & Replace(contratmut, "'", "''") & "  ' and typepresta = '" & Replace(typepresta, "'", "''") & "' and (presta is null or presta = '" & Replace(presta, "'", "''") & "')"
        Else
            sqlstr = "select * from " & tb & " where numcontrat = '" & Replace(contratmut, "'", "''") & "  ' and typepresta = '" & Replace(typepresta, "'", "''") & "' and presta = '" & Replace(presta, "'", "''") & "'"
        End If

        rs = db.OpenRecordset(sqlstr)

        ' BOF and EOF together mean the query returned no row.
        If rs.BOF And rs.EOF Then
            rs.AddNew()
            rs.Fields("numcontrat").Value = contratmut
            rs.Fields("typecontrat").Value = typecontrat
            rs.Fields("typepresta").Value = typepresta
            rs.Fields("aiguillagests").Value = aiguillage

            ' Only exactly four spaces take the Else branch, so an empty presta comes here and is
            ' stored as an empty string by Trim.
            If presta <> "    " Then
                rs.Fields("presta").Value = Trim(presta)
                rs.Fields("stmalpres").Value = 3
                rs.Fields("malpres").Value = 100
                ' Left is applied to the untrimmed value, so "FD12", "FPC" and "FPO" get stnrpres
                ' 1 and nrres 100, but " FD" does not.
                If Left(presta, 2) = "FD" Or presta = "FPC" Or presta = "FPO" Then
                    rs.Fields("stnrpres").Value = 1
                    rs.Fields("nrres").Value = 100
                End If
                ' This one contract number gets the same stnrpres and nrres defaults whatever its
                ' prestation.
                If contratmut = "75500017" Then
                    rs.Fields("stnrpres").Value = 1
                    rs.Fields("nrres").Value = 100
                End If
            Else
                rs.Fields("stmalpres").Value = 3
                rs.Fields("malpres").Value = 100
                If contratmut = "75500017" Then
                    rs.Fields("stnrpres").Value = 1
                    rs.Fields("nrres").Value = 100
                End If
            End If

            ' Every new row ends with stmalpres 3 and malpres 100, whichever branch ran above.
            rs.Fields("stmalpres").Value = 3
            rs.Fields("malpres").Value = 100
            rs.Update()
        Else
            ' When a matching row exists, only the first one returned is examined, and only
            ' typecontrat is changed. The other fields are left as they are.
            If rs.Fields("typecontrat").Value <> typecontrat Then
                rs.Edit()
                rs.Fields("typecontrat").Value = typecontrat
                rs.Update()
            End If
        End If

        rs.Close()
        rs = Nothing

    End Sub

    ''' <summary>
    ''' Converts an amount by dividing it by the module's tauxeuro and passing the result to
    ''' arrondi5. A database Null gives 0 instead of raising an error.
    ''' </summary>
    Public Function F2Euro(ByRef mt As Object) As Decimal
        If Not IsDBNull(mt) Then
            F2Euro = arrondi5(mt / tauxeuro)
        Else
            F2Euro = 0
        End If
    End Function

#Region "Société de secours Minière"

    Public Sub CorrectionTarifsPersosV2BIS(ByRef bd As DAO.Database, ByRef AppelDepuisInstallation As Boolean, ByRef CheminApplication As String)

        ' Counts the saisie_actesE key combinations that were deleted or updated during the
        ' correction pass. Its value is shown in the closing message.
        Dim i As Integer
        Dim ii As Integer
        Dim sqlPourLaBD As String
        Dim ListeErreurs As String = ""
        Dim Message As String
        Dim MsgCompl As String
        Dim MsgAvert As String
        Dim RetourSaisie As String
        Dim sqlActeX As String
        Dim RsActeX As DAO.Recordset
        Dim CleDevantActe As String = ""
        Dim CleDevantEquiv As String = ""
        Dim MsgListeIntegrale As String

        ' Any runtime error ends the sub with a message, and statements already executed stay
        ' applied to the database.
        On Error GoTo L1

        ' Adds a trailing backslash, so the Notepad path built from CheminApplication and the file
        ' name points at the application folder.
        If Microsoft.VisualBasic.Right(CheminApplication, 1) <> "\" Then
            CheminApplication &= "\"
        End If

        ' Row 0 holds a code that is no longer accepted and row 1 its replacement. An empty
        ' replacement drops the code, and an acte left empty is deleted. A longer code comes
        ' before any shorter code that is its prefix.
        aCorrigerV2BIS(0, 0) = "MTO" : aCorrigerV2BIS(1, 0) = ""
        aCorrigerV2BIS(0, 1) = "MTN" : aCorrigerV2BIS(1, 1) = ""
        aCorrigerV2BIS(0, 2) = "MTD" : aCorrigerV2BIS(1, 2) = ""
        aCorrigerV2BIS(0, 3) = "MTU" : aCorrigerV2BIS(1, 3) = ""
        aCorrigerV2BIS(0, 4) = "MTH" : aCorrigerV2BIS(1, 4) = ""
        aCorrigerV2BIS(0, 5) = "MTR" : aCorrigerV2BIS(1, 5) = ""
        aCorrigerV2BIS(0, 6) = "HCS" : aCorrigerV2BIS(1, 6) = ""

        aCorrigerV2BIS(0, 7) = "LCS" : aCorrigerV2BIS(1, 7) = "CS"
        aCorrigerV2BIS(0, 8) = "LCC" : aCorrigerV2BIS(1, 8) = "KCC"
        aCorrigerV2BIS(0, 9) = "LCM" : aCorrigerV2BIS(1, 9) = "SCM"
        aCorrigerV2BIS(0, 10) = "LC" : aCorrigerV2BIS(1, 10) = "C"
        aCorrigerV2BIS(0, 11) = "LDD" : aCorrigerV2BIS(1, 11) = "MDD"
        aCorrigerV2BIS(0, 12) = "LDE" : aCorrigerV2BIS(1, 12) = "MDE"
        aCorrigerV2BIS(0, 13) = "LDI" : aCorrigerV2BIS(1, 13) = "MDI"
        aCorrigerV2BIS(0, 14) = "LDN" : aCorrigerV2BIS(1, 14) = "MDN"
        aCorrigerV2BIS(0, 15) = "LES" : aCorrigerV2BIS(1, 15) = "SES"
        aCorrigerV2BIS(0, 16) = "LFA" : aCorrigerV2BIS(1, 16) = "KFA"
        aCorrigerV2BIS(0, 17) = "LFB" : aCorrigerV2BIS(1, 17) = "KFB"
        aCorrigerV2BIS(0, 18) = "LFD" : aCorrigerV2BIS(1, 18) = "KFD"
        aCorrigerV2BIS(0, 19) = "LFH" : aCorrigerV2BIS(1, 19) = "STH"
        aCorrigerV2BIS(0, 20) = "LHR" : aCorrigerV2BIS(1, 20) = "THR"
        aCorrigerV2BIS(0, 21) = "LID" : aCorrigerV2BIS(1, 21) = "ID"
        aCorrigerV2BIS(0, 22) = "LKC" : aCorrigerV2BIS(1, 22) = "KC"
        aCorrigerV2BIS(0, 23) = "LKE" : aCorrigerV2BIS(1, 23) = "KE"
        aCorrigerV2BIS(0, 24) = "LK" : aCorrigerV2BIS(1, 24) = "K"
        aCorrigerV2BIS(0, 25) = "LMD" : aCorrigerV2BIS(1, 25) = "MD"
        aCorrigerV2BIS(0, 26) = "LMN" : aCorrigerV2BIS(1, 26) = "MM"
        aCorrigerV2BIS(0, 27) = "LMO" : aCorrigerV2BIS(1, 27) = "KMO"
        aCorrigerV2BIS(0, 28) = "LNP" : aCorrigerV2BIS(1, 28) = "CNP"
        aCorrigerV2BIS(0, 29) = "LPC" : aCorrigerV2BIS(1, 29) = "MPC"
        aCorrigerV2BIS(0, 30) = "LP" : aCorrigerV2BIS(1, 30) = "P"
        aCorrigerV2BIS(0, 31) = "LRA" : aCorrigerV2BIS(1, 31) = "PRA"
        aCorrigerV2BIS(0, 32) = "LRO" : aCorrigerV2BIS(1, 32) = "PRO"
        aCorrigerV2BIS(0, 33) = "LRT" : aCorrigerV2BIS(1, 33) = "ORT"
        aCorrigerV2BIS(0, 34) = "LSC" : aCorrigerV2BIS(1, 34) = "CSC"
        aCorrigerV2BIS(0, 35) = "LST" : aCorrigerV2BIS(1, 35) = "CST"
        aCorrigerV2BIS(0, 36) = "LTC" : aCorrigerV2BIS(1, 36) = "MTC"
        aCorrigerV2BIS(0, 37) = "LTH" : aCorrigerV2BIS(1, 37) = "KTH"
        aCorrigerV2BIS(0, 38) = "LVS" : aCorrigerV2BIS(1, 38) = "VS"
        aCorrigerV2BIS(0, 39) = "LVA" : aCorrigerV2BIS(1, 39) = "VA"
        aCorrigerV2BIS(0, 40) = "LVP" : aCorrigerV2BIS(1, 40) = "VNP"
        aCorrigerV2BIS(0, 41) = "LV" : aCorrigerV2BIS(1, 41) = "V"
        aCorrigerV2BIS(0, 42) = "LZN" : aCorrigerV2BIS(1, 42) = "ZN"
        aCorrigerV2BIS(0, 43) = "LZM" : aCorrigerV2BIS(1, 43) = "ZM"
        aCorrigerV2BIS(0, 44) = "LZ" : aCorrigerV2BIS(1, 44) = "Z"

        ' DISTINCT makes each combination of the four key columns a single row, and one statement
        ' later acts on every table row sharing it. A snapshot is a static copy, so the deletes
        ' and updates run during the second pass do not change the rows being read.
        sqlActeX = "SELECT DISTINCT ACTE_SAISI, ACTE, ACTE_EQUIV, COEF_AUTORISE" & _
                        " FROM saisie_actesE order by COEF_AUTORISE DESC"
        RsActeX = bd.OpenRecordset(sqlActeX, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' With an empty table there is nothing to check. The message is shown only when the
        ' routine is not called from installation.
        If RsActeX.EOF Then
            If Not AppelDepuisInstallation Then
                MsgBox("Aucune correction n'est nécessaire dans" & vbCrLf & _
                              "vos tarifs personnels TransCAM.", MsgBoxStyle.Information)
            End If
            RsActeX.Close()
            Exit Sub
        End If

        ' First pass: it only collects the corrections to show the user. The return values are
        ' ignored and nothing is written.
        nbCorrectionsV2BIS = 0
        ReDim CorrectionsV2BIS(0)

        RsActeX.MoveFirst()
        Do While Not RsActeX.EOF
            Call VerifierActePersoV2BIS(UCase(videsinull(RsActeX("acte_saisi"))), UCase(videsinull(RsActeX("acte"))), RsActeX.Fields("coef_autorise").Value)
            RsActeX.MoveNext()
        Loop

        MsgAvert = ""
        Message = ""
        MsgCompl = ""
        ListeErreurs = ""
        MsgListeIntegrale = ""

        MsgListeIntegrale &= "ATTENTION : la correction automatique ne peut pas " & vbCrLf
        MsgListeIntegrale &= "traiter tous les cas de figures : il est recommandé de " & vbCrLf
        MsgListeIntegrale &= "vérifier manuellement lors de la saisie des prochaines" & vbCrLf
        MsgListeIntegrale &= "feuilles de soins que le résultat obtenu est correct (à " & vbCrLf
        MsgListeIntegrale &= "l'aide de la fenêtre 'Saisie détaillée')." & vbCrLf & vbCrLf

        If nbCorrectionsV2BIS > 0 Then

            MsgAvert &= "Le nouveau Cahier des Charges SESAM-Vitale n'autorise plus les actes " & vbCrLf
            MsgAvert &= "de parcours de soins MTO, MTN, MTD, MTU, MTH, MTR, HCS ni les actes " & vbCrLf
            MsgAvert &= "en L (LC, LCS, LK, ...)." & vbCrLf
            MsgAvert &= vbCrLf
            MsgAvert &= "L'indicateur de Parcours de Soins doit maintenant, s'il est nécessaire, " & vbCrLf
            MsgAvert &= "être indiqué directement sur l'écran principal de TransCAM." & vbCrLf
            MsgAvert &= vbCrLf
            MsgAvert &= "Les actes personnels suivants, détectés dans votre configuration," & vbCrLf
            MsgAvert &= "ne sont donc plus valides et doivent être corrigés :" & vbCrLf
            MsgAvert &= vbCrLf

            ' Shows at most the first five corrections in the dialog, then a count of the rest.
            ' For example, 8 corrections show five lines and "(+ 3 correction(s))".
            For ii = 1 To Math.Min(5, nbCorrectionsV2BIS)
                Message &= "- " & CorrectionsV2BIS(ii) & vbCrLf
            Next

            If nbCorrectionsV2BIS > 5 Then
                Message &= "-  ...    (+ " & CStr(nbCorrectionsV2BIS - 5) & " correction(s))" & vbCrLf
            End If

            MsgCompl &= vbCrLf
            MsgCompl &= "Désirez-vous visualiser la liste de ces actes dans le bloc-notes de façon " & vbCrLf
            MsgCompl &= "à l'imprimer ou l'enregistrer (Recommandé) ?" & vbCrLf

            If MsgBox(MsgAvert & Message & MsgCompl, MsgBoxStyle.Information Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' File number 123 is fixed. The full list, not just five lines, is written into
                ' the application folder and then opened in Notepad for printing or saving.
                FileOpen(123, CheminApplication & "\CorrectionsActesV2Bis.txt", OpenMode.Output)
                Message = ""

                For ii = 1 To nbCorrectionsV2BIS
                    Message &= "- " & CorrectionsV2BIS(ii) & vbCrLf
                Next

                PrintLine(123, MsgAvert & Message & vbCrLf & vbCrLf & MsgListeIntegrale)
                FileClose(123)
                Shell("Notepad.exe """ & CheminApplication & "CorrectionsActesV2Bis.txt""", AppWinStyle.MaximizedFocus)

            End If

            MsgAvert = ""
            MsgAvert &= "Voulez-vous effectuer une correction automatique" & vbCrLf
            MsgAvert &= "de vos tarifs personnels (Recommandé) ?" & vbCrLf & vbCrLf
            MsgAvert &= "Si vous répondez non à cette question, " & vbCrLf
            MsgAvert &= "vous devrez effectuer manuellement l'ensemble" & vbCrLf
            MsgAvert &= "des modifications nécessaires." & vbCrLf & vbCrLf

            If MsgBox(MsgAvert & MsgListeIntegrale, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' Second pass: the list and the counter are reset because VerifierActePersoV2BIS
                ' appends to them again.
                nbCorrectionsV2BIS = 0
                ReDim CorrectionsV2BIS(0)

                RsActeX.MoveFirst()
                Do While Not RsActeX.EOF

                    RetourSaisie = VerifierActePersoV2BIS(UCase(videsinull(RsActeX("acte_saisi"))), UCase(videsinull(RsActeX("acte"))), RsActeX.Fields("coef_autorise").Value)

                    ' Empty and Null are treated as the same value in the key, so the WHERE clause
                    ' below still finds rows whose ACTE or ACTE_EQUIV is Null.
                    If videsinull(RsActeX("acte")) = "" Then
                        CleDevantActe = "(ACTE = '' or ACTE is NULL)"
                    Else
                        CleDevantActe = "ACTE = '" & RsActeX("acte").Value & "'"
                    End If
                    If videsinull(RsActeX("acte_equiv")) = "" Then
                        CleDevantEquiv = "(ACTE_EQUIV = '' or ACTE_EQUIV is NULL)"
                    Else
                        CleDevantEquiv = "ACTE_EQUIV = '" & RsActeX("acte_equiv").Value & "'"
                    End If

                    ' The result decides the action: "<DELETE>" removes the rows, an empty string
                    ' means no old code was found, and any other value is the corrected code.
                    Select Case RetourSaisie

                        ' Il a fallu supprimer l'acte
                        Case "<DELETE>"

                            ' Deletes every row with the same four key values as the snapshot row,
                            ' with COEF_AUTORISE written as a True/False literal.
                            sqlPourLaBD = "delete from saisie_actesE where ACTE_SAISI = '" & RsActeX("acte_saisi").Value & _
                                                "' and " & CleDevantActe & " and " & CleDevantEquiv & _
                                                " and COEF_AUTORISE = " & IIf(RsActeX.Fields("coef_autorise").Value, "True", "False")

                            bd.Execute(sqlPourLaBD)

                            i += 1

                        ' Rien à faire car tout est OK
                        Case ""

                        Case Else

                            ' Writes the corrected code into both ACTE and ACTE_EQUIV for all rows
                            ' matching the original key, so the equivalent code follows the
                            ' entered act.
                            sqlPourLaBD = "update saisie_actesE set ACTE = '" & RetourSaisie & _
                                                "', ACTE_EQUIV = '" & RetourSaisie & "' where ACTE_SAISI = '" & RsActeX("acte_saisi").Value & _
                                                "' and " & CleDevantActe & " and " & CleDevantEquiv & " and COEF_AUTORISE = " & IIf(RsActeX.Fields("coef_autorise").Value, "True", "False")

                            bd.Execute(sqlPourLaBD)

                            i += 1

                    End Select

                    RsActeX.MoveNext()

                Loop

                If Not AppelDepuisInstallation Then
                    MsgBox("Mise à jour terminée : " & vbCrLf & CStr(i) & " tarif(s) personnel(s) ont été corrigés.", MsgBoxStyle.Information)
                End If

            End If

        Else

            If Not AppelDepuisInstallation Then
                MsgBox("Aucune correction n'est nécessaire dans" & vbCrLf & _
                          "les tarifs personnels TransCAM.", MsgBoxStyle.Information)
            End If
            RsActeX.Close()
            Exit Sub
        End If

' Reached on an error, and also by falling through after a completed or declined correction.
' Err.Number is 0 in the last two cases, so the message appears only for a real error, and the
' snapshot is closed in all three.
L1:
        If Err.Number <> 0 Then
            MsgBox("La correction des tarifs personnels s'est interrompue :" & vbCrLf & _
                      Err.Description, MsgBoxStyle.Critical)
        End If
        If RsActeX IsNot Nothing Then RsActeX.Close()

    End Sub

    ''' <summary>
    ''' Looks for an old code in the act, either as the whole act or as one part of a "+"-joined
    ''' combination, and builds its replacement. It records one message in CorrectionsV2BIS per
    ''' matching act. It returns "&lt;DELETE&gt;" when nothing is left, the new code otherwise, and
    ''' "" when no entry matches.
    ''' </summary>
    Private Function VerifierActePersoV2BIS(ByVal saisie As String, ByVal acte As String, ByVal LettreCle As Boolean) As String

        ' Any runtime error in the scan jumps to L0. The result is still the empty string set
        ' below, so the act is treated as needing no change.
        On Error GoTo L0

        Dim Corr As String
        Dim i As Integer
        Dim ii As Integer

        VerifierActePersoV2BIS = ""

        For i = 0 To 100

            ' The scan ends at the first empty old code, so the filled entries of aCorrigerV2BIS
            ' must be contiguous from index 0.
            If aCorrigerV2BIS(0, i) = "" Then
                ' Pas trouvé de correction
                Exit For
            End If

            ' Matches "MTD" alone, "C+MTD" through "+MTD", and "MTD+C" through "MTD+". A plain
            ' substring such as "XMTDY" does not match.
            If acte = aCorrigerV2BIS(0, i) Or _
                InStr(acte, "+" & aCorrigerV2BIS(0, i)) > 0 Or _
                    InStr(acte, aCorrigerV2BIS(0, i) & "+") > 0 Then

                nbCorrectionsV2BIS += 1
                ReDim Preserve CorrectionsV2BIS(nbCorrectionsV2BIS)

                Corr = Trim(acte)

                ' Applies every entry in order, not just the one that matched, so "LC+LK" becomes
                ' "C+LK" at LC and then "C+K" at LK. Entry order matters: for "X+LCC", LCC must be
                ' applied before LC, or "+LC" would already have turned it into "X+CC" instead of
                ' "X+KCC".
                For ii = 0 To 100

                    If aCorrigerV2BIS(0, ii) = "" Then
                        Exit For
                    Else
                        ' An empty replacement drops the separator together with the code, so
                        ' "C+MTD" becomes "C" instead of "C+".
                        Corr = Replace(Corr, "+" & aCorrigerV2BIS(0, ii), IIf(aCorrigerV2BIS(1, ii) = "", "", "+" & aCorrigerV2BIS(1, ii)), 1, -1, CompareMethod.Text)
                        Corr = Replace(Corr, aCorrigerV2BIS(0, ii) & "+", IIf(aCorrigerV2BIS(1, ii) = "", "", aCorrigerV2BIS(1, ii) & "+"), 1, -1, CompareMethod.Text)
                    End If

                    ' After the replacements, a whole act equal to an old code is swapped and the
                    ' loop stops. For example, "MTD+MTO" loses "+MTO" at entry 0, is left as
                    ' "MTD", and becomes empty at entry 2.
                    If Corr = aCorrigerV2BIS(0, ii) Then
                        Corr = aCorrigerV2BIS(1, ii)
                        Exit For
                    End If

                Next

                If Trim(Corr) = "" Then

                    ' For rows with COEF_AUTORISE set, the message names only the entered act and
                    ' leaves out the stored code.
                    If LettreCle Then
                        CorrectionsV2BIS(nbCorrectionsV2BIS) = "L'acte " & saisie & " n'existe plus et doit être supprimé"
                    Else
                        CorrectionsV2BIS(nbCorrectionsV2BIS) = "L'acte " & saisie & " (" & acte & ") doit être supprimé"
                    End If

                    Return "<DELETE>"

                Else

                    CorrectionsV2BIS(nbCorrectionsV2BIS) = "L'acte " & saisie & " (" & acte & ") doit être corrigé en " & Corr

                    Return Corr

                End If

            End If

        Next
L0:

    End Function

#End Region

    ''' <summary>
    ''' Keeps dated price periods per prestation and specia. A matching start date updates the
    ''' prices in place. Any other start date ends the current period the day before and adds a new
    ''' row. The current period is looked for within the zone, within the convention, or among the
    ''' periods that hold the start date, when asked.
    ''' </summary>
    Public Sub majbase_majprixprest(ByVal prestation As String, ByVal sup As Boolean, ByVal specia As Integer, ByVal zonetarif As Integer, ByVal prixconv As Double, ByVal prixauto As Double, ByVal convention As Integer, ByVal majornuit As Double, ByVal majordjf As Double, ByVal debutvalid As Date, ByVal finvalid As Date, Optional ByVal selectionZoneTarifaire As Boolean = False, Optional ByVal selectionConvention As Boolean = False, Optional ByVal dansIntervalleDate As Boolean = False)
        ' Each path selects the rows for this prestation and specia with the latest start date
        ' first, so rs is positioned on the current period.
        Dim rs As DAO.Recordset
        Dim nums As DAO.Recordset
        Dim numpp As Integer
        If selectionZoneTarifaire Or selectionConvention Or dansIntervalleDate Then
            ' The PARAMETERS clause declares all five parameters, so each one can be assigned
            ' below even when its filter is not added to the WHERE clause.
            Dim qdf As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pprest Text ( 255 ), pspecia Long, pzone Long, pconv Long, pdate DateTime; select * from prixprest" & posteuro & " where prestation=[pprest] and specia=[pspecia]" &
                IIf(selectionZoneTarifaire, " and zonetarif=[pzone]", "") & IIf(selectionConvention, " and convention=[pconv]", "") & IIf(dansIntervalleDate, " and debutvalid<=[pdate] and finvalid>=[pdate]", "") & " order by debutvalid desc")
            qdf.Parameters("pprest").Value = prestation
            qdf.Parameters("pspecia").Value = specia
            qdf.Parameters("pzone").Value = zonetarif
            qdf.Parameters("pconv").Value = convention
            qdf.Parameters("pdate").Value = debutvalid
            rs = qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
        Else
            sqlstr = "select * from prixprest" & posteuro & " where prestation='" & Replace(prestation, "'", "''") & "' and specia=" & specia & " order by debutvalid desc"
            rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If
        ' The new row number is the largest existing numero plus one. An empty table gives Null,
        ' so the first row is numbered 1.
        sqlstr = "select max(numero) as maxnum from prixprest" & posteuro
        nums = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If IsDBNull(nums.Fields("maxnum").Value) Then
            numpp = 0
        Else
            numpp = nums.Fields("maxnum").Value
        End If
        If Not (rs.EOF And rs.BOF) Then
            ' Only the first row, the period that starts last, is compared and, if needed, closed.
            If rs.Fields("debutvalid").Value = Format(debutvalid, "dd/MM/yyyy") Then
                rs.Edit()
                rs.Fields("prixconv").Value = prixconv
                rs.Fields("majornuit").Value = majornuit
                rs.Fields("majordjf").Value = majordjf
                rs.Update()
            Else
                rs.Edit()
                ' Ends the current period on the day before the new start. For example, a start of
                ' 01/03/2024 gives a finvalid of 29/02/2024 on the previous row.
                rs.Fields("finvalid").Value = DateAdd(DateInterval.Day, -1, debutvalid)
                rs.Update()
                rs.AddNew()
                rs.Fields("numero").Value = numpp + 1
                rs.Fields("specia").Value = specia
                rs.Fields("Prestation").Value = prestation
                rs.Fields("zonetarif").Value = zonetarif
                rs.Fields("prixconv").Value = prixconv
                ' prixauto is stored as 0 in both insert paths, whatever value was passed in.
                rs.Fields("prixauto").Value = 0
                rs.Fields("convention").Value = convention
                rs.Fields("majornuit").Value = majornuit
                rs.Fields("majordjf").Value = majordjf
                rs.Fields("debutvalid").Value = debutvalid
                rs.Fields("finvalid").Value = finvalid
                rs.Update()
            End If
        Else
            ' With no earlier period, the new row is added with the given start and end dates and
            ' no other row is closed.
            rs.AddNew()
            rs.Fields("numero").Value = numpp + 1
            rs.Fields("specia").Value = specia
            rs.Fields("Prestation").Value = prestation
            rs.Fields("zonetarif").Value = zonetarif
            rs.Fields("prixconv").Value = prixconv
            rs.Fields("prixauto").Value = 0
            rs.Fields("convention").Value = convention
            rs.Fields("majornuit").Value = majornuit
            rs.Fields("majordjf").Value = majordjf
            rs.Fields("debutvalid").Value = debutvalid
            rs.Fields("finvalid").Value = finvalid
            rs.Update()
        End If
        rs.Close()
        rs = Nothing
        nums.Close()
        nums = Nothing
    End Sub

End Module
