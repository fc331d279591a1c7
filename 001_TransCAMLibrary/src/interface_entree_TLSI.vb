' Launches two external teleservice programs for the beneficiary chosen from a Vitale card: one
' for the treating-doctor declaration and one for the reimbursement history. Each procedure runs
' the same series of gates: the demonstration or licence check, the beneficiary choice, an age
' rule, the teleservice flag in the ini file, and the card presence and read counter. It stops
' with a message box at the first gate that fails. Otherwise it gets or creates a stored instance
' identifier, writes a request XML in a TLSI folder next to the application, and starts the
' matching executable with that file path. Both depend on module-level state filled elsewhere: the
' beneficiary index, the card and CPS data, the card counter and the reader resources.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Xml
Imports System.IO
Public Module interface_entree_TLSI
    ''' <summary>
    ''' Checks every condition before any file is written, then builds fisiDT.xml and hands it to
    ''' FisiDMT.exe; any early Exit Sub leaves the previous request file untouched.
    ''' </summary>
    Public Sub declarationMedecinTraitant()
        Dim structureFacturation As String = ""
        Dim r As Integer

        ' Reads the billing number and key of the current practitioner; their concatenation is
        ' used only by the demonstration-mode gate below, and stays empty when no row matches.
        Dim tmprst As DAO.Recordset = bdd.OpenRecordset("select noidentfac, cleidentfac from praticien where idps = " & identtableprat & " and noidentfac <> null and cleidentfac <> null",
                                                        DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If tmprst.EOF Then
            structureFacturation = ""
        Else
            structureFacturation = tmprst.Fields("noidentfac").Value & tmprst.Fields("cleidentfac").Value
        End If

        tmprst.Close()
        tmprst = Nothing

        ' In demonstration mode only billing structures starting with "99" or "00" get through; an
        ' empty structure gives "" from Left and is refused. Outside demonstration mode the
        ' licence call must return zero or more.
        If G_modedemonstration = True Then
            If Left(structureFacturation, 2) <> "99" And Left(structureFacturation, 2) <> "00" Then
                Cursor.Current = Cursors.Default
                MsgBox("Version de démonstration : vous ne pouvez pas accéder à la déclaration médecin traitant.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "TransCAM - Version de démonstration")
                Exit Sub
            End If
        Else
            r = Flic32c_VerifLicence(2, 6, 1, 0)
            If r < 0 Then
                MsgBox("Version de démonstration : vous ne pouvez pas accéder à la déclaration médecin traitant.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "TransCAM - Version de démonstration")
                Exit Sub
            End If
        End If

        ' A benec of 0 means no beneficiary has been chosen; a card must also still be flagged
        ' present.
        If benec = 0 Or vitale_presente = False Then
            MsgBox("Choisissez d'abord un patient en lisant sa carte VITALE avant d'accéder à la déclaration médecin traitant")
            Exit Sub
        End If

        ' Beneficiary 1 is exempt from the age rule and is written as porteur 1 below. For others,
        ' mindt is today's date minus 16 years in the same text layout as the card birth date, and
        ' the two are compared as strings, so a later birth string means under 16 and is refused.
        If benec <> 1 Then
            Dim mindt As String = VB6.Format(DateAdd(DateInterval.Year, -16, Now()), "yyyymmdd0000")
            If VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE) > mindt Then
                MsgBox("Bénéficiaire invalide pour accès à la déclaration de médecin traitant :" + vbCrLf + "La déclaration de médecin traitant ne s'applique pas aux assurés de moins de 16 ans", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
        End If

        Dim compteurCarte As Integer
        Dim r_teleservices As Integer

        ' The teleservice switch is read from the tcecini file with a default of 0; any value
        ' other than 1 refuses access.
        r_teleservices = GetPrivateProfileint("general", "teleservices", 0, tcecini)

        If r_teleservices = 1 Then
            ' lecture du compteur de la carte vitale
            r = LireCompteurCarte(G_resVitale, 2, compteurCarte, CVetatpresence, CVetattension)
            ' A presence state other than 1 stops here. The counter read now must then equal
            ' CVcompteur, the counter recorded when the beneficiary was chosen; a different value
            ' means the card was read again since, so the VITALE data may no longer match the card
            ' in the reader.
            If CVetatpresence <> 1 Then
                ' carte absente
                MsgBox("La carte VITALE n'est plus présente dans le lecteur" + vbCrLf + "Relisez la carte VITALE avant de demander l'historique")
                Exit Sub
            End If
            If compteurCarte <> CVcompteur Then
                ' la carte a changé
                MsgBox("La carte VITALE a été relue depuis le choix du bénéficiaire" + vbCrLf + "Relisez la carte VITALE avant de demander l'historique")
                Exit Sub
            End If
        Else
            MsgBox("L'accès au téléservice déclaration de médecin traitant n'a pas été paramétré correctement sur votre poste" + vbCrLf + "Consultez votre installateur")
            Exit Sub
        End If

        ' The API copies into a 255-space buffer and returns the number of characters copied. A
        ' result of 0 means the key is missing or empty, so a new GUID is made and written back,
        ' and later calls of either procedure reuse it. Otherwise the buffer is cut to the
        ' returned length to drop the padding.
        Dim NumeroDInstanceLps As String = Space(255)
        r = GetPrivateProfileString("general", "instanceTranscam", "", NumeroDInstanceLps, 255, tcecini)
        If r = 0 Then
            ' le numero d'instance n'a jamais ete declare
            'on en fabrique un
            NumeroDInstanceLps = System.Guid.NewGuid().ToString()
            Call WritePrivateProfileString("general", "instanceTranscam", NumeroDInstanceLps, tcecini)
        Else
            NumeroDInstanceLps = Left$(NumeroDInstanceLps, r)
        End If

        Dim nomAssure As String
        Dim prenomAssure As String
        nomAssure = ""
        prenomAssure = ""
        ' The first filled beneficiary slot whose quality is "00" is taken as the insured person.
        ' If no slot has that quality, both insured-person names stay empty.
        For id As Short = 1 To 19
            If VITALE.benef(id).FieldsCount > 0 Then
                If VITALE.benef(id).Fields(VITALE_QUALITE) = "00" Then
                    ' ce beneficiaire est l'assure
                    nomAssure = VITALE.benef(id).Fields(VITALE_NOM_PATRO)
                    ' When the patronymic name on the insured slot is empty, the usual name is
                    ' used instead.
                    If nomAssure = "" Then
                        nomAssure = VITALE.benef(id).Fields(VITALE_NOM_USUEL)
                    End If
                    prenomAssure = VITALE.benef(id).Fields(VITALE_PRENOM)
                    Exit For
                End If
            End If
        Next

        ' Major and minor versions are padded to two digits, so version 3.2 gives "03.02".
        Dim lversionTC As String = VB6.Format(Val(My.Application.Info.Version.Major), "00") & "." & VB6.Format(Val(My.Application.Info.Version.Minor), "00")


        ' The TLSI folder is created on first use so that FileOpen below does not fail on a
        ' missing path.
        If Not Directory.Exists(My.Application.Info.DirectoryPath & "\TLSI\") Then
            Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\TLSI\")
        End If

        ' File number 98 is fixed, and Output mode replaces any earlier request. Every value is
        ' inserted as-is between the tags, with no escaping.
        FileOpen(98, My.Application.Info.DirectoryPath & "\TLSI\fisiDT.xml", OpenMode.Output)
        PrintLine(98, "<?xml version=""1.0"" encoding=""UTF-8"" ?>")
        PrintLine(98, "<requests>")
        PrintLine(98, "    <request>")
        PrintLine(98, "        <donnes_Session>")
        ' The card counter checked above is sent along, so the external program can tell whether
        ' the card has been read again since.
        PrintLine(98, "            <compteur>" & VB6.Format(CVcompteur, "####0") & "</compteur>")
        PrintLine(98, "            <resCPS>" & G_resCPS & "</resCPS>")
        PrintLine(98, "            <resvitale>" & G_resVitale & "</resvitale>")
        PrintLine(98, "            <versionTC>" & lversionTC & "</versionTC>")
        PrintLine(98, "            <pointini>" & tcecini & "</pointini>")
        PrintLine(98, "            <numeroDInstanceLps>" & NumeroDInstanceLps & "</numeroDInstanceLps>")
        PrintLine(98, "        </donnes_Session>")
        PrintLine(98, "        <donnes_Vitale>")
        PrintLine(98, "            <nature>" & VITALE.assure.Fields(VITALE_TYPE_CARTE) & "</nature>")
        PrintLine(98, "            <numserie>" & VITALE.assure.Fields(VITALE_NUMERO_SERIE) & "</numserie>")
        PrintLine(98, "            <NIR_Assure>" & VITALE.assure.Fields(VITALE_NUMERO_IMMAT) & "</NIR_Assure>")
        PrintLine(98, "            <cle_NIR_Assure>" & VITALE.assure.Fields(VITALE_CLE_MATRICULE) & "</cle_NIR_Assure>")
        PrintLine(98, "            <code_Regime>" & VITALE.assure.Fields(VITALE_CODE_REGIME) & "</code_Regime>")
        PrintLine(98, "            <code_Caisse>" & VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) & "</code_Caisse>")
        PrintLine(98, "            <code_Centre>" & VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) & "</code_Centre>")
        ' The beneficiary fields come from the selected slot benec, while the card-level fields
        ' above come from VITALE.assure.
        PrintLine(98, "            <nom_Usuel>" & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & "</nom_Usuel>")
        PrintLine(98, "            <nom_Famille>" & VITALE.benef(benec).Fields(VITALE_NOM_USUEL) & "</nom_Famille>")
        PrintLine(98, "            <prenom>" & VITALE.benef(benec).Fields(VITALE_PRENOM) & "</prenom>")
        PrintLine(98, "            <nom_assure>" & nomAssure & "</nom_assure>")
        PrintLine(98, "            <prenom_assure>" & prenomAssure & "</prenom_assure>")
        PrintLine(98, "            <NIR_Beneficiaire>" & VITALE.benef(benec).Fields(VITALE_NIR_CERTIFIE) & "</NIR_Beneficiaire>")
        PrintLine(98, "            <cle_NIR_Beneficiaire>" & VITALE.benef(benec).Fields(VITALE_CLE_NIR_CERTIFIE) & "</cle_NIR_Beneficiaire>")
        PrintLine(98, "            <date_Certification_NIR>" & VITALE.benef(benec).Fields(VITALE_DATE_NIR_CERTIFIE) & "</date_Certification_NIR>")
        PrintLine(98, "            <date_Naissance>" & VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE) & "</date_Naissance>")
        PrintLine(98, "            <rang>" & VITALE.benef(benec).Fields(VITALE_RANG_GEMELLAIRE) & "</rang>")
        ' porteur is 1 only for beneficiary slot 1, the only slot exempt from the age rule.
        If benec = 1 Then
            PrintLine(98, "            <porteur>1</porteur>")
        Else
            PrintLine(98, "            <porteur>0</porteur>")
        End If
        PrintLine(98, "        </donnes_Vitale>")
        PrintLine(98, "        <donnes_CPS>")
        ' CPS fields are taken by position: fields 0 to 3, 5 and 6 of bloc1cps, plus fields 8 and
        ' 9 of the CPS situation chosen by situec; field 4 is not written.
        PrintLine(98, "            <type_Carte>" & bloc1cps.Fields(0) & "</type_Carte>")
        PrintLine(98, "            <type_Id_National>" & bloc1cps.Fields(1) & "</type_Id_National>")
        PrintLine(98, "            <id_National>" & bloc1cps.Fields(2) & "</id_National>")
        PrintLine(98, "            <cle_Id_National>" & bloc1cps.Fields(3) & "</cle_Id_National>")
        PrintLine(98, "            <nom_Patronymique>" & bloc1cps.Fields(5) & "</nom_Patronymique>")
        PrintLine(98, "            <prenom_Usuel>" & bloc1cps.Fields(6) & "</prenom_Usuel>")
        PrintLine(98, "            <identifiant_Type>" & situcps(situec).Fields(8) & "</identifiant_Type>")
        PrintLine(98, "            <cle_Identifiant_Type>" & situcps(situec).Fields(9) & "</cle_Identifiant_Type>")
        PrintLine(98, "        </donnes_CPS>")
        PrintLine(98, "    </request>")
        PrintLine(98, "</requests>")
        ' The file is closed before Shell so the launched program reads a complete request.
        FileClose(98)

        ' The program starts only if its executable exists next to the application; if it does
        ' not, the request file stays on disk and no message is shown. Both paths are quoted so
        ' that spaces in the folder name survive, and the Shell result is not used afterwards.
        If Dir(My.Application.Info.DirectoryPath & "\FisiDMT.exe") <> "" Then
            r = Shell("""" & My.Application.Info.DirectoryPath & "\FisiDMT.exe"" """ & My.Application.Info.DirectoryPath & "\TLSI\fisiDT.xml""", AppWinStyle.NormalFocus)
        End If

    End Sub

    ''' <summary>
    ''' Runs the same gates and request layout as declarationMedecinTraitant. The differences are
    ''' licence feature 5, an inverted age rule, no insured-person or porteur tags, and fisiHRI.xml
    ''' with FisiHR.exe.
    ''' </summary>
    Public Sub historiqueDesRemboursements()
        Dim structureFacturation As String = ""
        Dim r As Integer

        ' Same practitioner lookup as above; the result only matters when demonstration mode is
        ' on.
        Dim tmprst As DAO.Recordset = bdd.OpenRecordset("select noidentfac, cleidentfac from praticien where idps = " & identtableprat & " and noidentfac <> null and cleidentfac <> null",
                                                        DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If tmprst.EOF Then
            structureFacturation = ""
        Else
            structureFacturation = tmprst.Fields("noidentfac").Value & tmprst.Fields("cleidentfac").Value
        End If

        tmprst.Close()
        tmprst = Nothing

        ' Same demonstration rule: a structure starting with "99" or "00" is required. Otherwise
        ' the licence call for feature 5 must not return a negative value.
        If G_modedemonstration = True Then
            If Left(structureFacturation, 2) <> "99" And Left(structureFacturation, 2) <> "00" Then
                Cursor.Current = Cursors.Default
                MsgBox("Version de démonstration : vous ne pouvez pas accéder à l'historique des remboursements.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "TransCAM - Version de démonstration")
                Exit Sub
            End If
        Else
            r = Flic32c_VerifLicence(2, 5, 1, 0)
            If r < 0 Then
                MsgBox("Version de démonstration : vous ne pouvez pas accéder à l'historique des remboursements", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "TransCAM - Version de démonstration")
                Exit Sub
            End If
        End If

        ' The caller must have picked a beneficiary from a card that is still flagged present.
        If benec = 0 Or vitale_presente = False Then
            MsgBox("Choisissez d'abord un patient en lisant sa carte VITALE avant de demander l'historique")
            Exit Sub
        End If

        ' The age rule is the reverse of the one above. A beneficiary other than slot 1 gets
        ' through only when the birth string is later than mindt, that is under 16, and anyone
        ' older is refused.
        If benec <> 1 Then
            Dim mindt As String = VB6.Format(DateAdd(DateInterval.Year, -16, Now()), "yyyymmdd0000")
            If VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE) < mindt Then
                MsgBox("Bénéficiaire invalide pour accès à l'historique" + vbCrLf + "Accès réservé au propriétaire de la carte et aux moins de 16 ans")
                Exit Sub
            End If
        End If

        Dim compteurCarte As Integer
        Dim r_teleservices As Integer

        r_teleservices = GetPrivateProfileint("general", "teleservices", 0, tcecini)

        ' The same teleservice switch and card counter checks apply: the card must be present and
        ' not read again since the beneficiary was chosen.
        If r_teleservices = 1 Then
            ' lecture du compteur de la carte vitale
            r = LireCompteurCarte(G_resVitale, 2, compteurCarte, CVetatpresence, CVetattension)
            If CVetatpresence <> 1 Then
                ' carte absente
                MsgBox("La carte VITALE n'est plus présente dans le lecteur" + vbCrLf + "Relisez la carte VITALE avant d'accéder à la déclaration médecin traitant")
                Exit Sub
            End If
            If compteurCarte <> CVcompteur Then
                ' la carte a changé
                MsgBox("La carte VITALE a été relue depuis le choix du bénéficiaire" + vbCrLf + "Relisez la carte VITALE avant d'accéder à la déclaration médecin traitant")
                Exit Sub
            End If
        Else
            MsgBox("L'accès au téléservice déclaration de médecin traitant n'a pas été paramétré correctement sur votre poste" + vbCrLf + "Consultez votre installateur")
            Exit Sub
        End If

        ' The same instance key in tcecini is shared with the declaration procedure, so both send
        ' the same identifier once it has been created.
        Dim NumeroDInstanceLps As String = Space(255)
        r = GetPrivateProfileString("general", "instanceTranscam", "", NumeroDInstanceLps, 255, tcecini)
        If r = 0 Then
            ' le numero d'instance n'a jamais ete declare
            'on en fabrique un
            NumeroDInstanceLps = System.Guid.NewGuid().ToString()
            Call WritePrivateProfileString("general", "instanceTranscam", NumeroDInstanceLps, tcecini)
        Else
            NumeroDInstanceLps = Left$(NumeroDInstanceLps, r)
        End If

        ' Same two-digit version text as above, for example "03.02".
        Dim lversionTC As String = VB6.Format(Val(My.Application.Info.Version.Major), "00") & "." & VB6.Format(Val(My.Application.Info.Version.Minor), "00")
        If Not Directory.Exists(My.Application.Info.DirectoryPath & "\TLSI\") Then
            Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\TLSI\")
        End If

        ' Written to its own file name so that the two kinds of request never overwrite each
        ' other.
        FileOpen(98, My.Application.Info.DirectoryPath & "\TLSI\fisiHRI.xml", OpenMode.Output)
        PrintLine(98, "<?xml version=""1.0"" encoding=""UTF-8"" ?>")
        PrintLine(98, "<requests>")
        PrintLine(98, "    <request>")
        PrintLine(98, "        <donnes_Session>")
        PrintLine(98, "            <compteur>" & VB6.Format(CVcompteur, "####0") & "</compteur>")
        PrintLine(98, "            <resCPS>" & G_resCPS & "</resCPS>")
        PrintLine(98, "            <resvitale>" & G_resVitale & "</resvitale>")
        PrintLine(98, "            <versionTC>" & lversionTC & "</versionTC>")
        PrintLine(98, "            <pointini>" & tcecini & "</pointini>")
        PrintLine(98, "            <numeroDInstanceLps>" & NumeroDInstanceLps & "</numeroDInstanceLps>")
        PrintLine(98, "        </donnes_Session>")
        PrintLine(98, "        <donnes_Vitale>")
        PrintLine(98, "            <nature>" & VITALE.assure.Fields(VITALE_TYPE_CARTE) & "</nature>")
        PrintLine(98, "            <numserie>" & VITALE.assure.Fields(VITALE_NUMERO_SERIE) & "</numserie>")
        PrintLine(98, "            <NIR_Assure>" & VITALE.assure.Fields(VITALE_NUMERO_IMMAT) & "</NIR_Assure>")
        PrintLine(98, "            <cle_NIR_Assure>" & VITALE.assure.Fields(VITALE_CLE_MATRICULE) & "</cle_NIR_Assure>")
        PrintLine(98, "            <code_Regime>" & VITALE.assure.Fields(VITALE_CODE_REGIME) & "</code_Regime>")
        PrintLine(98, "            <code_Caisse>" & VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) & "</code_Caisse>")
        PrintLine(98, "            <code_Centre>" & VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) & "</code_Centre>")
        PrintLine(98, "            <nom_Usuel>" & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & "</nom_Usuel>")
        PrintLine(98, "            <nom_Famille>" & VITALE.benef(benec).Fields(VITALE_NOM_USUEL) & "</nom_Famille>")
        PrintLine(98, "            <prenom>" & VITALE.benef(benec).Fields(VITALE_PRENOM) & "</prenom>")
        PrintLine(98, "            <NIR_Beneficiaire>" & VITALE.benef(benec).Fields(VITALE_NIR_CERTIFIE) & "</NIR_Beneficiaire>")
        PrintLine(98, "            <cle_NIR_Beneficiaire>" & VITALE.benef(benec).Fields(VITALE_CLE_NIR_CERTIFIE) & "</cle_NIR_Beneficiaire>")
        PrintLine(98, "            <date_Certification_NIR>" & VITALE.benef(benec).Fields(VITALE_DATE_NIR_CERTIFIE) & "</date_Certification_NIR>")
        PrintLine(98, "            <date_Naissance>" & VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE) & "</date_Naissance>")
        PrintLine(98, "            <rang>" & VITALE.benef(benec).Fields(VITALE_RANG_GEMELLAIRE) & "</rang>")
        PrintLine(98, "        </donnes_Vitale>")
        PrintLine(98, "        <donnes_CPS>")
        PrintLine(98, "            <type_Carte>" & bloc1cps.Fields(0) & "</type_Carte>")
        PrintLine(98, "            <type_Id_National>" & bloc1cps.Fields(1) & "</type_Id_National>")
        PrintLine(98, "            <id_National>" & bloc1cps.Fields(2) & "</id_National>")
        PrintLine(98, "            <cle_Id_National>" & bloc1cps.Fields(3) & "</cle_Id_National>")
        PrintLine(98, "            <nom_Patronymique>" & bloc1cps.Fields(5) & "</nom_Patronymique>")
        PrintLine(98, "            <prenom_Usuel>" & bloc1cps.Fields(6) & "</prenom_Usuel>")
        PrintLine(98, "            <identifiant_Type>" & situcps(situec).Fields(8) & "</identifiant_Type>")
        PrintLine(98, "            <cle_Identifiant_Type>" & situcps(situec).Fields(9) & "</cle_Identifiant_Type>")
        PrintLine(98, "        </donnes_CPS>")
        PrintLine(98, "    </request>")
        PrintLine(98, "</requests>")
        ' The file is closed before the external program is started so that its content is
        ' complete.
        FileClose(98)
        ' FisiHR.exe is launched only if it exists, with the quoted request path as its single
        ' argument; otherwise nothing more happens.
        If Dir(My.Application.Info.DirectoryPath & "\FisiHR.exe") <> "" Then
            r = Shell("""" & My.Application.Info.DirectoryPath & "\FisiHR.exe"" """ & My.Application.Info.DirectoryPath & "\TLSI\fisiHRI.xml""", AppWinStyle.NormalFocus)
        End If

    End Sub

End Module
